''' <summary>
''' Carries a single offset, with one sealed subclass per value kind: Boolean, Decimal, Integer,
''' Object and String. Each constructor only copies its argument into the inherited public field, so
''' the kinds differ by runtime type alone.
''' </summary>
Public MustInherit Class IdentifierHdTl
    Public Offset As Integer
End Class

Public NotInheritable Class BooleanHdTl
    Inherits IdentifierHdTl

    Public Sub New(ByVal pm_Offset As Integer)
        Offset = pm_Offset
    End Sub
End Class

Public NotInheritable Class DecimalHdTl
    Inherits IdentifierHdTl

    Public Sub New(ByVal pm_Offset As Integer)
        Offset = pm_Offset
    End Sub
End Class

Public NotInheritable Class IntegerHdTl
    Inherits IdentifierHdTl

    Public Sub New(ByVal pm_Offset As Integer)
        Offset = pm_Offset
    End Sub
End Class

Public NotInheritable Class ObjectHdTl
    Inherits IdentifierHdTl

    Public Sub New(ByVal pm_Offset As Integer)
        Offset = pm_Offset
    End Sub
End Class

Public NotInheritable Class StringHdTl
    Inherits IdentifierHdTl

    Public Sub New(ByVal pm_Offset As Integer)
        Offset = pm_Offset
    End Sub
End Class
