' Exception raised by the wrapper classes when a parameter check or a type check fails; it carries
' only a message.
Imports System

'**********************************************************************
'* システムの例外クラス
'**********************************************************************
<Serializable()> _
Public Class WorkFrameException
    Inherits System.ApplicationException

    Public Sub New(ByVal pm_Message As String)
        MyBase.New(pm_Message)
    End Sub

End Class
