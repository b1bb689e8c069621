Namespace Hanbai.Item

    ''' <summary>
    ''' The staff code (従業員マスタ's key), as the staff and customer masters enter it.
    ''' </summary>
    Public Class 従業員コード
        Inherits SyveTec.InteractiveItem

        ' The staff candidate window, made on first use and refreshed on each later call.
        Private SlistWindow As 従業員コードSList

        Public Function Slist(ByVal FB As LansaTix.WorkFrame.FormBase, ByVal CT_従業員コード As System.Windows.Forms.Control) As LansaTix.WorkFrame.WrpInteger
            If SlistWindow Is Nothing Then
                SlistWindow = New 従業員コードSList(FB)
            Else
                SlistWindow.UpdateList(FB)
            End If
            SlistWindow.SetTargetControl(CT_従業員コード)
            SlistWindow.ShowDialog()
            Return SlistWindow.GetSelectedValue
        End Function

        Public Interface Common
            ReadOnly Property 従業員マスタ() As 従業員マスタ
        End Interface
    End Class

    Public Class 従業員氏名
        Inherits SyveTec.InteractiveItem

        Public Interface Common
            ReadOnly Property 従業員マスタ() As 従業員マスタ
        End Interface
    End Class

    Public Class 従業員氏名カナ
        Inherits SyveTec.InteractiveItem

        Public Interface Common
            ReadOnly Property 従業員マスタ() As 従業員マスタ
        End Interface
    End Class

    Public Class 得意先名称カナ
        Inherits SyveTec.InteractiveItem

        Public Interface Common
            ReadOnly Property 得意先マスタ() As 得意先マスタ
        End Interface
    End Class

End Namespace
