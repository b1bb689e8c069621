''' <summary>
''' Abstract form that passes only the owner form and window to FormSuper.
''' </summary>
Public MustInherit Class FormLclCnt
    Inherits FormSuper

	Protected Sub New(ByVal ownerForm As FormBase    ,  ByVal window As System.Windows.Window)
		MyBase.New(            ownerForm, window)
    End Sub

End Class
