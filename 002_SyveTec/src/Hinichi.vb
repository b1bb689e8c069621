' Checks a day-of-month input. It passes no value, 99, or any day from 1 to 31, and returns 50
' otherwise. The month is not checked, so 31 passes for any month.
Option Strict Off
Option Explicit On 
Imports LansaTix.WorkFrame

Public MustInherit Class Hinichi
    Inherits InteractiveItem

    Public Const WRONG_HINICHI As Integer = 50
    Public Shared ReadOnly MATSUBI As Integer = 99

    Public Function Response(ByVal FB As FormBase, ByVal Cd_Error As Integer) As Boolean
        Select Case Cd_Error
            Case WRONG_HINICHI
                DisplayMessage(FB, "日が正しくありません。")
        End Select
        Response = True
    End Function

    Public Function CheckLC(ByVal di_this As WrpInteger) As Integer
        If di_this Is Nothing Then
            Return 0
        End If
        Dim Hi As Integer = di_this.IntegerV
        If Hi = MATSUBI Then
            Return 0
        End If
        If 0 < Hi And Hi <= 31 Then
            Return 0
        End If

        Return WRONG_HINICHI
    End Function
End Class
