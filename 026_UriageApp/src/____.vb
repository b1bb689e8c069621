''' <summary>
''' No members of its own; all behaviour comes from InteractiveItem.
''' </summary>
Public Class 売上数量
    Inherits SyveTec.InteractiveItem

End Class
