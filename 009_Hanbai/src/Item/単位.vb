Option Strict On
Option Explicit On


Namespace Item
    Public Class 単位
        Inherits SyveTec.InteractiveItem

        ''' <summary>
        ''' Sets the two-line help text for this item and always reports success.
        ''' </summary>
        Public Function Open(ByVal FB As LansaTix.WorkFrame.FormBase) As Boolean
            Me.HelpSentence = New String() {"単位を入力して下さい。", _
                                            "計数単位の名称を入力して下さい。全角文字で２文字、いわゆる半角文字で 4 文字まで入力できます。"}
            Return True
        End Function

        ''' <summary>
        ''' Returns Nothing when the code matches no product; otherwise the unit stored on that
        ''' product.
        ''' </summary>
        Public Function Derived(ByVal FB As LansaTix.WorkFrame.FormBase, _
                                ByVal 商品コード As String) As String

            ' CType throws an InvalidCastException unless the form's common object implements the
            ' nested Common interface.
            Dim commonS As Common = CType(FB.getCommon, Common)
            Dim 商品 As 商品マスタ = commonS.商品マスタ
            If 商品.FetchQuick(商品コード) = False Then
                Return Nothing
            Else
                Return 商品.Data.Get単位
            End If

        End Function

        ''' <summary>
        ''' Gives this item access to the product master through whatever object the form's
        ''' getCommon returns, so Derived can look up a product by its code.
        ''' </summary>
        Public Interface Common
            ReadOnly Property 商品マスタ() As 商品マスタ
        End Interface
    End Class
End Namespace
