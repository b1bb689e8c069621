''' <summary>
''' Abstract item layer that only passes the owning form to ItemSuper.
''' </summary>
Public MustInherit Class ItemLclCnt

    Inherits ItemSuper

    Friend Sub New(ByVal pm_FBSC As FormBase)
        MyBase.New(pm_FBSC)
        Return
    End Sub

End Class
