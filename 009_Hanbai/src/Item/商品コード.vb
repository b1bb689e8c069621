' Handles the product-code input field. Open sets the help text, and Check looks the code up in
' the product master that the form's Common object supplies, returning an error number. Response
' turns that number into a message. Slist opens a candidate window bound to the given control and
' returns the code picked there.
Namespace Item
    Public Class 商品コード
        Inherits SyveTec.InteractiveItem

        Public Const SHO_CODE_NOT_FOUND As Integer = 1020

        ''' <summary>
        ''' Created on the first Slist call and then kept; later calls refresh its list with
        ''' UpdateList instead of building a new window.
        ''' </summary>
        Private SlistWindow As 商品コードSlist

        Public Function Response(ByVal FB As LansaTix.WorkFrame.FormBase, _
                                 ByVal Cd_Error As Integer) As Boolean

            Select Case Cd_Error
                Case SHO_CODE_NOT_FOUND
                    MyBase.DisplayMessage(FB, "商品コードが見つかりませんでした。")
            End Select
            Return True
        End Function

        Public Function Slist(ByVal FB As LansaTix.WorkFrame.FormBase, _
              ByVal CT_商品コード As System.Windows.Forms.Control) As String

            If SlistWindow Is Nothing Then
                SlistWindow = New 商品コードSlist(FB)
            Else
                SlistWindow.UpdateList(FB)
            End If
            SlistWindow.SetTargetControl(CT_商品コード)
            SlistWindow.ShowDialog()
            Return SlistWindow.GetSelectedValue
        End Function

        Public Function Open(ByVal FB As LansaTix.WorkFrame.FormBase) As Boolean
            Me.HelpSentence = New String() {"商品コードを入力して下さい。", _
                                            "販売した商品のコードを入力します。", _
                                            "コードがわからない時は、［ 候補 ］ボタンをクリックして一覧を表示してから選択して下さい。"}
            Return True
        End Function

        Public Function Check(ByVal FB As LansaTix.WorkFrame.FormBase, _
                              ByVal 商品コード As String) As Integer
            Dim commonS As Common = CType(FB.getCommon, Common)
            ' FB.getCommon must implement the nested Common interface, or this cast throws.
            If commonS.商品マスタ.FetchQuick(商品コード) = False Then
                ' 1020 is the only error code Check returns, and it is the one Response shows a
                ' message for; 0 means the product exists.
                Return SHO_CODE_NOT_FOUND
            End If
            Return 0
        End Function

        Public Interface Common
            ReadOnly Property 商品マスタ() As 商品マスタ
        End Interface
    End Class
End Namespace
