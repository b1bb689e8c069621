Namespace Hanbai.Item
    ''' <summary>
    ''' The tax rate of a tax code, read from 税率マスタ.
    ''' </summary>
    Public Class 税率

        ''' <summary>
        ''' The rate of the tax code, or Nothing when there is no code or it matches no tax record.
        ''' </summary>
        Public Function Derived(ByVal FB As LansaTix.WorkFrame.FormBase, ByVal 税率コード As LansaTix.WorkFrame.WrpInteger) As LansaTix.WorkFrame.WrpDecimal
            Dim commonS As Common = CType(FB.getCommon, Common)
            If 税率コード Is Nothing OrElse commonS.税率マスタ.FetchQuick(税率コード) = False Then
                Return Nothing
            End If
            Return commonS.税率マスタ.Data.Get税率
        End Function

        Public Interface Common
            ReadOnly Property 税率マスタ() As 税率マスタ
        End Interface

    End Class
End Namespace
