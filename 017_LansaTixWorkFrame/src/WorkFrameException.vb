<Serializable()> _
Public Class WorkFrameException
    Inherits System.ApplicationException
    Public Sub New(ByVal pm_Message As String)
        MyBase.New(pm_Message)
    End Sub
End Class
