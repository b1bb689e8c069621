' Checks, offers and resolves the code that sets the unit on which consumption tax is computed:
' per bill, per slip or per line, as 1, 2 and 3. CheckLC returns an error code that Response turns
' into a message, Slist lets the user pick from a fixed list, and Open sets the help text. Derived
' reads the value stored on a customer record. The separate 税期間区分名称 class maps a code back to its
' label through the same constants, so the two stay in step.
Imports SyveTec
Imports LansaTix.WorkFrame
Namespace Hanbai.Item

    Public Class 税期間区分
        Inherits SyveTec.InteractiveItem

        Public Const WRONG_TAX_KUBUN As Integer = 10010
        Public Const 請求単位 As Integer = 1, 伝票単位 As Integer = 2, 明細単位 As Integer = 3


        ''' <summary>
        ''' Built on the first Slist call and reused after that, so the three entries are added only
        ''' once.
        ''' </summary>
        Private SlistWindow As SyveTec.FixedSListBox2

#Region "税期間区分の項目自動処理"

        Public Function CheckLC(ByVal 税期間区分 As LansaTix.WorkFrame.WrpInteger) As Integer
            ' Nothing passes with 0, so an empty field is not reported here; a value such as 0 or
            ' 4 returns WRONG_TAX_KUBUN.
            If 税期間区分 Is Nothing Then Return 0
            'ローカルチェック項目
            Select Case 税期間区分.IntegerV
                Case 請求単位, 伝票単位, 明細単位
                    Return 0
                Case Else
                    Return WRONG_TAX_KUBUN
            End Select
        End Function

        Public Function Response(ByVal FB As FormBase, ByVal Cd_Error As Integer) As Boolean

            Select Case Cd_Error
                Case WRONG_TAX_KUBUN
                    Me.DisplayMessage(FB, "消費税区分が正しくありません。")
            End Select

            ' Always True; any code other than WRONG_TAX_KUBUN shows nothing.
            Return True
        End Function

#End Region
#Region "表示灯の menber"


        Public Function Slist(ByVal FB As FormBase, ByVal CT_税期間区分 As System.Windows.Forms.Control) _
                                                                    As WrpInteger


            If Me.SlistWindow Is Nothing Then
                '共通関数を呼び出し、表示する
                Me.SlistWindow = New SyveTec.FixedSListBox2(FB, "消費税区分", 5, 3)
                Me.SlistWindow.AddItem(請求単位.ToString & " 請求単位")
                Me.SlistWindow.AddItem(伝票単位.ToString & " 伝票単位")
                Me.SlistWindow.AddItem(明細単位.ToString & " 明細単位")
            End If
            Me.SlistWindow.SetTargetControl(CT_税期間区分)
            Me.SlistWindow.ShowDialog()
            Return Me.SlistWindow.GetSelectedAsInteger(1)


        End Function


        Public Function Open(ByVal FB As FormBase) As Boolean

            Me.HelpSentence = _
                 New String() {"消費税区分を入力して下さい。", _
                               "消費税の課税単位を入力して下さい。", _
                               "", _
                               "    * " & 請求単位.ToString & " : 請求単位（請求時にまとめて計算）", _
                               "    * " & 伝票単位.ToString & " : 伝票単位（伝票１件毎に計算）", _
                               "    * " & 明細単位.ToString & " : 明細単位（１点売上毎に計算） " _
                 }
            Return True
        End Function
#End Region

        ''' <summary>
        ''' The 税期間区分 stored on the customer, or Nothing when the code matches no customer.
        ''' </summary>
        Public Function Derived(ByVal FB As LansaTix.WorkFrame.FormBase, ByVal 得意先コード As String) As WrpInteger
            ' The form's common object must implement the nested Common interface, or CType throws
            ' an InvalidCastException.
            Dim commonS As Common = CType(FB.getCommon, Common)
            If commonS.得意先マスタ.FetchQuick(得意先コード) = False Then
                Return Nothing
            End If
            ' Reads from the record that FetchQuick has just loaded into Data, so the fetch has to
            ' come first.
            Return commonS.得意先マスタ.Data.Get税期間区分
        End Function

        ''' <summary>
        ''' Implemented by the form's common object to give Derived access to the customer master.
        ''' </summary>
        Public Interface Common
            ReadOnly Property 得意先マスタ() As 得意先マスタ
        End Interface

    End Class
    '*
    '* 消費税率マスタメンテの、消費税区分名称仮想Rule
    Public Class 税期間区分名称

        ''' <summary>
        ''' Maps a code to its label through the 税期間区分 constants; for example 2 gives 伝票単位, and any
        ''' unknown code, 0 included, gives an empty string.
        ''' </summary>
        Public Function DerivedLC(ByVal 税期間区分 As Integer) As String

            Select Case 税期間区分
                Case Hanbai.Item.税期間区分.請求単位
                    Return "請求単位"
                Case Hanbai.Item.税期間区分.伝票単位
                    Return "伝票単位"
                Case Hanbai.Item.税期間区分.明細単位
                    Return "明細単位"
                Case Else
                    Return String.Empty
            End Select

        End Function
    End Class

End Namespace
