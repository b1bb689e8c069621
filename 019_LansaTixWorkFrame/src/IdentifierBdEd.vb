' Defines descriptor objects that each carry an Offset and a Coefficient. The abstract base holds
' both public fields, and five sealed subclasses add no members, so only the runtime type tells
' which kind a descriptor is. Each constructor copies its two arguments straight into the
' inherited fields, and holders can still change them afterwards.
Option Explicit On
Option Strict On

''' <summary>
''' MustInherit, so instances come only from the sealed subclasses below, and a TypeOf check on an
''' instance selects the kind.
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
