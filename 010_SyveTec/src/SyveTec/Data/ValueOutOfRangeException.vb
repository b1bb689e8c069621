' An application exception that carries only a caller-supplied message.
Namespace SyveTec.Data
Public Class ValueOutOfRangeException
    Inherits ApplicationException

    Public Sub New(ByVal Message As String)
		MyBase.New(message)
    End Sub
End Class
End Namespace
