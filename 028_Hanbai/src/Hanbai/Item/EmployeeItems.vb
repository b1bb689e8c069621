Namespace Hanbai.Item

    ''' <summary>
    ''' The staff code (従業員マスタ's key), as the staff and customer masters enter it.
    ''' </summary>
    Public Class 従業員コード
        Inherits SyveTec.InteractiveItem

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
