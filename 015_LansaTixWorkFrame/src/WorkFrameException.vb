Imports System
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization.Formatters.Soap

''' <exclude />
<Serializable()> Public Class WorkFrameException
    Inherits ApplicationException

    ''' <summary>
    ''' Carries only a message; used by Serializer for unsupported type IDs and object construction
    ''' failures.
    ''' </summary>
    Public Sub New(ByVal ps_Message As String)
        MyBase.New(ps_Message)
    End Sub

End Class
