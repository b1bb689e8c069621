' Handles the product-name field: it sets the help text and derives the name by looking the
' product code up in the form's product master.
Namespace Item
    Public Class 商品名称
        Inherits SyveTec.InteractiveItem

        Public Function Open(ByVal FB As LansaTix.WorkFrame.FormBase) As Boolean
            Me.HelpSentence = New String() {"商品名称を入力して下さい。", _
                        "商品の名称を入力して下さい。いわゆる全角文字で 15 文字まで入力できます。"}
            Return True
        End Function

        Public Function Derived(ByVal FB As LansaTix.WorkFrame.FormBase, _
                                ByVal 商品コード As String) As String

            Dim commonS As Common = CType(FB.getCommon, Common)
            Dim 商品 As 商品マスタ = commonS.商品マスタ
            If 商品.FetchQuick(商品コード) = False Then
                ' An unknown product code yields Nothing, so no name is derived.
                Return Nothing
            Else
                Return 商品.Data.Get商品名称
            End If

        End Function

        Public Interface Common
            ReadOnly Property 商品マスタ() As 商品マスタ
        End Interface
    End Class
End Namespace
