Public MustInherit Class IdentifierHdTl
    Public Offset As Integer
End Class
