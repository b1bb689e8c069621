' Checks a date input field. An empty mask counts as valid, any text Date.Parse accepts counts as
' valid, and everything else gives code 10, which Response turns into a status-bar message.
Option Strict Off
Option Explicit On 
Public MustInherit Class DateItem
    Inherits InteractiveItem
    
    Public Const WRONG_DATE_FORMAT As Integer = 10
    Protected Shared ReadOnly INIT_VAL As String = "    -  -  "
    Protected Shared ReadOnly TRIMMED_INIT_VAL As String = INIT_VAL.Trim
    
    ''' <summary>
    ''' INIT_VAL trimmed is "-  -", so an input equal to that blank mask counts as not entered and
    ''' passes. Date.Parse follows the current culture's date rules.
    ''' </summary>
    Public Function CheckLC(ByVal DI_This As String) As Integer
        '====================================================================
        '座標：年月日数入力
        '====================================================================
        If DI_This.Equals(TRIMMED_INIT_VAL) Then
            '未入力ならOK
            Return 0
        End If
        
        '妥当な日付なら OK
        Try
            Date.Parse(DI_This)
            CheckLC = 0
        Catch e As Exception
            e.ToString()
            CheckLC = WRONG_DATE_FORMAT
        End Try
        
    End Function
    
    Public Function InitValLC() As String
        Return INIT_VAL
    End Function
    
    ''' <summary>
    ''' The result is True for every code, and codes other than 10 show nothing.
    ''' </summary>
    Public Function Response(ByVal FB As LansaTix.WorkFrame.FormBase, ByVal Cd_Error As Integer) As Boolean
        '====================================================================
        '入力チェックエラー応答
        '====================================================================
        Select Case Cd_Error
            Case WRONG_DATE_FORMAT
                DisplayMessage(FB, "日付形式が正しくありません。")
        End Select
        Response = True
        
    End Function
    
End Class
