Public MustInherit Class IdentifierBdEd
    Public Offset As Integer
    Public Coefficient As Integer

End Class
