''' <summary>
''' Supplies a row's product name from the product record exposed by the form's common object, or an
''' empty string when no product code is entered.
''' </summary>
Friend Class 商品名称
    '----------------------------------------------------------------------------------------------------
    '                   派生値
    '----------------------------------------------------------------------------------------------------
    Friend Function 派生値(ByVal fB As LansaTix.WorkFrame.FormBase, ByVal 商品コード As String) As String
        If 商品コード = String.Empty Then
            Return String.Empty
        End If
        Dim saCommon As Common
        saCommon = CType(fB.getCommon, Common)
        ' The code is not looked up here; the name is whatever the record currently holds.
        Return saCommon.商品レコード.商品名称
    End Function

    Friend Interface Common
        ReadOnly Property 商品レコード() As 商品Table
    End Interface
End Class
