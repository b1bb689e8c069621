<Serializable()> _
Public NotInheritable Class WrpBoolean
    Public BooleanV As Boolean
    <NonSerialized()> _
    Public Shared ReadOnly TRUE_Value As New WrpBoolean(True)
    <NonSerialized()> _
    Public Shared ReadOnly FALSE_Value As New WrpBoolean(False)
    Public Sub New(ByVal pm_Boolean As Boolean)
        BooleanV = pm_Boolean
        Return
    End Sub
    Public Sub New(ByVal pm_String As String)
        BooleanV = getBoolean(pm_String)
        Return
    End Sub
    Public Function booleanValue() As Boolean
        Return BooleanV
    End Function
    Public Overloads Function equals(ByVal pm_Object As Object) As Boolean
        If (TypeOf pm_Object Is WrpBoolean) Then
            Return (BooleanV = CType(pm_Object, WrpBoolean).booleanValue())
        Else
            Throw New WorkFrameException("｢WrpBoolean にキャストできません (equals)｣")
        End If
    End Function
    Public Overloads Shared Function getBoolean(ByVal pm_String As String) As Boolean
        If (pm_String Is Nothing) Then
            Throw New WorkFrameException("｢パラメタの誤り (getBoolean)｣")
        End If
        If (pm_String.ToLower().Equals("true")) Then
            Return True
        ElseIf (pm_String.ToLower().Equals("false")) Then
            Return False
        Else
            Throw New WorkFrameException("｢パラメタの誤り (getBoolean)｣")
        End If
    End Function
    Public Overloads Function toString() As String
        If (BooleanV) Then
            Return "true"
        Else
            Return "false"
        End If
    End Function
    Public Overloads Shared Function toString(ByVal pm_Boolean As Boolean) As String
        If (pm_Boolean) Then
            Return "true"
        Else
            Return "false"
        End If
    End Function
    Public Shared Function valueOf(ByVal pm_Boolean As Boolean) As WrpBoolean
        If (pm_Boolean) Then
            Return TRUE_Value
        Else
            Return FALSE_Value
        End If
    End Function
    Public Shared Function valueOf(ByVal pm_String As String) As WrpBoolean
        If (pm_String Is Nothing) Then
            Throw New WorkFrameException("｢パラメタの誤り (valueOf)｣")
        End If
        If (pm_String.ToLower().Equals("true")) Then
            Return TRUE_Value
        ElseIf (pm_String.ToLower().Equals("false")) Then
            Return FALSE_Value
        Else
            Throw New WorkFrameException("｢パラメタの誤り (valueOf)｣")
        End If
    End Function
End Class
