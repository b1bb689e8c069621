''' <summary>
''' Abstract item layer that only passes the owning form to ItemLocalOrOp.
''' </summary>
Public MustInherit Class ItemCentral

    Inherits ItemLocalOrOp

    Friend Sub New(ByVal pm_FBSC As FormBase)
        MyBase.New(pm_FBSC)
    End Sub

End Class
