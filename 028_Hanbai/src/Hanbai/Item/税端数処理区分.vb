' Checks and helps enter how fractions are rounded when tax is computed: 1 truncates, 2 rounds
' half up, 3 rounds up. CheckLC returns 0 or WRONG_TAX_HASU_SHORI, and Response shows the message
' for that code. Slist offers the three choices in a reused pick list and returns the pick. Open
' sets the help text. 税端数処理区分名称 turns a stored code back into its label.
Imports SyveTec
Imports LansaTix.WorkFrame
Namespace Hanbai.Item

    Public Class 税端数処理区分
        Inherits SyveTec.InteractiveItem

        ' 概要: 端数処理区分は、一旦、1:切り捨て、2:四捨五入、3:切り上げ、とする。
        '       名称を入力する項目で 切り捨て/四捨五入/切り上げ　と表示する。
        '-------------------------------------------------------------------------------
        ' 2000.05.22  VS2005 コメント追加。

        Public Const WRONG_TAX_HASU_SHORI As Integer = 10030
        Public Const 切り捨て As Integer = 1, 四捨五入 As Integer = 2, 切り上げ As Integer = 3

        ''' <summary>
        ''' Created on the first Slist call and kept, so the entries are added only once.
        ''' </summary>
        Private SlistWindow As SyveTec.FixedSListBox2

#Region "税端数処理区分の項目自動処理"
        Public Function CheckLC(ByVal 税端数処理区分 As LansaTix.WorkFrame.WrpInteger) As Integer
            ' An empty field passes with 0 and is not reported by this check.
            If 税端数処理区分 Is Nothing Then Return 0
            'ローカルチェック項目
            If 税端数処理区分.IntegerV = 切り捨て OrElse _
               税端数処理区分.IntegerV = 四捨五入 OrElse _
               税端数処理区分.IntegerV = 切り上げ Then
                Return 0
            Else
                ' Any value outside 1 to 3, for example 0 or 4, is rejected with this code.
                Return WRONG_TAX_HASU_SHORI
            End If
        End Function

        Public Function Response(ByVal FB As FormBase, ByVal Cd_Error As Integer) As Boolean

            Select Case Cd_Error
                Case WRONG_TAX_HASU_SHORI
                    Me.DisplayMessage(FB, "消費税端数処理区分が正しくありません。")
            End Select
            ' Always True; unknown codes show no message.
            Return True
        End Function
#End Region
#Region "表示灯の menber"


        Public Function Slist(ByVal FB As FormBase, ByVal CT_税端数処理区分 As System.Windows.Forms.Control) _
           As WrpInteger
            If SlistWindow Is Nothing Then
                SlistWindow = New SyveTec.FixedSListBox2(FB, "端数処理", 4, 3)
                ' These literal numbers equal 切り捨て, 四捨五入 and 切り上げ and have to stay equal to them.
                SlistWindow.AddItem("1 切り捨て")
                SlistWindow.AddItem("2 四捨五入")
                SlistWindow.AddItem("3 切り上げ")
            End If
            SlistWindow.SetTargetControl(CT_税端数処理区分)
            SlistWindow.ShowDialog()
            Return SlistWindow.GetSelectedAsInteger(1)
        End Function


        Public Function Open(ByVal FB As FormBase) As Boolean
            Me.HelpSentence = New String() {"消費税端数処理区分を入力して下さい。", _
                                            "消費税計算するときの端数処理方法を指定します。", _
                                            "", _
                                            "    * 1 : 切り捨て", _
                                            "    * 2 : 四捨五入", _
                                            "    * 3 : 切り上げ " _
            }
            Return True
        End Function


#End Region

    End Class
    '*
    '* 消費税率マスタメンテの消費税端数区分しょりRuleを返す。
    '*
    Public Class 税端数処理区分名称

        Public Function DerivedLC(ByVal 税端数処理区分 As Integer) As String

            ' Maps a code to its label; for example 3 gives 切り上げ, and anything outside 1 to 3
            ' gives an empty string.
            Select Case 税端数処理区分
                Case Hanbai.Item.税端数処理区分.切り捨て
                    Return "切り捨て"
                Case Hanbai.Item.税端数処理区分.四捨五入
                    Return "四捨五入"
                Case Hanbai.Item.税端数処理区分.切り上げ
                    Return "切り上げ"
                Case Else
                    Return String.Empty
            End Select


        End Function

    End Class

End Namespace
