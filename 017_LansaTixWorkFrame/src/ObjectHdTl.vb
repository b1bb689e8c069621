Public NotInheritable Class ObjectHdTl
    Inherits IdentifierHdTl
    Public Sub New(ByVal pm_Offset As Integer)
        Me.Offset = pm_Offset
    End Sub
End Class
