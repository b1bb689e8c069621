' Handles the flag that tells whether a quantity is entered for a product, whose valid values are
' 1 (可) and 2 (否). CheckLC validates a value and Response shows the message for its error code.
' Slist offers a fixed two-row pick list, Open sets the help text, and Derived reads the flag from
' the product master by product code.
Namespace Item
    Public Class 数量入力可否区分
        Inherits SyveTec.InteractiveItem

        Public Const 可 As Integer = 1
        Public Const 否 As Integer = 2
        Public Const WRONG_COUNTABLE As Integer = 30010

        ''' <summary>
        ''' Built on the first Slist call with its two fixed rows and reused after that; unlike the
        ''' code lists, it is never refreshed.
        ''' </summary>
        Private SlistWindow As SyveTec.FixedSListBox2

        Public Function CheckLC(ByVal 数量入力可否区分 As LansaTix.WorkFrame.WrpInteger) As Integer
            ' An absent value passes; a present value other than 1 or 2 fails, so 3 returns
            ' WRONG_COUNTABLE (30010).
            If 数量入力可否区分 Is Nothing Then
                Return 0
            End If
            Select Case 数量入力可否区分.IntegerV
                Case 可, 否
                    Return 0
            End Select
            Return WRONG_COUNTABLE
        End Function

        Public Function Response(ByVal FB As LansaTix.WorkFrame.FormBase, _
                                 ByVal Cd_Error As Integer) As Boolean

            Select Case Cd_Error
                Case WRONG_COUNTABLE
                    MyBase.DisplayMessage(FB, _
                           "数量入力可否は " & 可.ToString & "（可）か " & 否.ToString & "（否)を指定してください。")
            End Select
            Return True
        End Function

        Public Function Slist(ByVal FB As LansaTix.WorkFrame.FormBase, _
              ByVal CT_数量入力可否区分 As System.Windows.Forms.Control) As LansaTix.WorkFrame.WrpInteger
            If SlistWindow Is Nothing Then
                SlistWindow = New SyveTec.FixedSListBox2(FB, "可否", 2, 2)
                With SlistWindow
                    ' Each row begins with the flag's number, for example "1 可".
                    .AddItem(可.ToString & " 可")
                    .AddItem(否.ToString & " 否")
                End With
            End If
            SlistWindow.SetTargetControl(CT_数量入力可否区分)
            SlistWindow.ShowDialog(FB.myForm)
            ' The chosen row comes back as a WrpInteger for the caller to place in the field.
            Return SlistWindow.GetSelectedAsInteger(1)
        End Function

        Public Function Open(ByVal FB As LansaTix.WorkFrame.FormBase) As Boolean
            Me.HelpSentence = New String() {"数量入力可否を入力して下さい。", _
                                            "売上時に数量を指定して金額を算出するタイプの商品であるかどうかを指定します。", _
                                            " * " & 可.ToString & " : 可（数量を入力できる）", _
                                            " * " & 否.ToString & " : 否（数量を入力しない） "}
            Return True
        End Function

        Public Function Derived(ByVal FB As LansaTix.WorkFrame.FormBase, _
                                ByVal 商品コード As String) As LansaTix.WorkFrame.WrpInteger

            Dim commonS As Common = CType(FB.getCommon, Common)
            Dim 商品 As 商品マスタ = commonS.商品マスタ
            If 商品.FetchQuick(商品コード) = False Then
                ' An unknown product code yields Nothing instead of a flag.
                Return Nothing
            Else
                Return 商品.Data.Get数量入力可否区分

            End If
        End Function

        ''' <summary>
        ''' The name shown beside the flag: 可 or 否; any other value has none.
        ''' </summary>
        Public Function DerivedLC(ByVal 数量入力可否区分 As Integer) As String
            Select Case 数量入力可否区分
                Case 可
                    Return "可"
                Case 否
                    Return "否"
            End Select
            Return Nothing
        End Function

        Public Interface Common
            ReadOnly Property 商品マスタ() As 商品マスタ
        End Interface

    End Class
End Namespace
