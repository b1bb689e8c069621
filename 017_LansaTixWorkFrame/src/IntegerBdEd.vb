Public NotInheritable Class IntegerBdEd
    Inherits IdentifierBdEd
    Public Sub New(ByVal pm_Offset As Integer, ByVal pm_Coefficient As Integer)
        Me.Offset = pm_Offset
        Me.Coefficient = pm_Coefficient
    End Sub
End Class
