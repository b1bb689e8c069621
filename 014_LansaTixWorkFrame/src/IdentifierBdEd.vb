''' <summary>
''' Carries an offset and a coefficient, with one sealed subclass per value kind: Boolean, Decimal,
''' Integer, Object and String. The subclasses add no members, and their constructors only copy both
''' arguments into the inherited public fields, so the runtime type is the only thing that tells the
''' kinds apart.
''' </summary>
Public MustInherit Class IdentifierBdEd
    Public Offset As Integer
    Public Coefficient As Integer
End Class

Public NotInheritable Class BooleanBdEd
    Inherits IdentifierBdEd

    Public Sub New(ByVal pm_Offset As Integer, ByVal pm_Coefficient As Integer)
        Offset = pm_Offset
        Coefficient = pm_Coefficient
    End Sub
End Class

Public NotInheritable Class DecimalBdEd
    Inherits IdentifierBdEd

    Public Sub New(ByVal pm_Offset As Integer, ByVal pm_Coefficient As Integer)
        Offset = pm_Offset
        Coefficient = pm_Coefficient
    End Sub
End Class

Public NotInheritable Class IntegerBdEd
    Inherits IdentifierBdEd

    Public Sub New(ByVal pm_Offset As Integer, ByVal pm_Coefficient As Integer)
        Offset = pm_Offset
        Coefficient = pm_Coefficient
    End Sub
End Class

Public NotInheritable Class ObjectBdEd
    Inherits IdentifierBdEd

    Public Sub New(ByVal pm_Offset As Integer, ByVal pm_Coefficient As Integer)
        Offset = pm_Offset
        Coefficient = pm_Coefficient
    End Sub
End Class

Public NotInheritable Class StringBdEd
    Inherits IdentifierBdEd

    Public Sub New(ByVal pm_Offset As Integer, ByVal pm_Coefficient As Integer)
        Offset = pm_Offset
        Coefficient = pm_Coefficient
    End Sub
End Class
