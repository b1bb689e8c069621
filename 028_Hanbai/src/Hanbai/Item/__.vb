Namespace Hanbai.Item
    ''' <summary>
    ''' Empty class with no members and no base type.
    ''' </summary>
    Public Class 税率


    End Class
End Namespace
