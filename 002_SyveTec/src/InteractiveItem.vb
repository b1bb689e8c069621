' Base for input items. It shows status messages by severity and shows or pages the item's help
' text in HelpWindow. FB must be a DriverSuper, or the casts throw.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing

Public MustInherit Class InteractiveItem

    Protected HelpSentence() As String

#Region "Message Level Constants"
    Protected Const MESSAGE_INFORMATION As Integer = 10
    Protected Const MESSAGE_WARNING As Integer = 20
    Protected Const MESSAGE_ERROR As Integer = 30
    Protected Const MESSAGE_FATAL As Integer = 40
#End Region

#Region "Methos"
    Protected Sub DisplayMessage(ByVal FB As LansaTix.WorkFrame.FormBase, ByVal message As String)
        DisplayMessage(FB, message, MESSAGE_ERROR)
    End Sub

    ''' <summary>
    ''' Levels of 30 and above beep, and levels of 20 and above show in red. For example, a warning
    ''' (20) shows red with no beep, and information (10) shows black.
    ''' </summary>
    Protected Sub DisplayMessage(ByVal FB As LansaTix.WorkFrame.FormBase, ByVal message As String, ByVal level As Integer)
        If level >= MESSAGE_ERROR Then
            Beep()
        End If
        If level >= MESSAGE_WARNING Then
            CType(FB, LansaTix.WorkFrame.DriverSuper).StatusOut(message, Color.Red)
        Else
            CType(FB, LansaTix.WorkFrame.DriverSuper).StatusOut(message, Color.Black)
        End If
    End Sub
#End Region

    Public Overridable Function Help(ByVal FB As LansaTix.WorkFrame.FormBase) As Boolean
        '====================================================================
        'ヘルプメッセージの表示
        '====================================================================
        HelpWindow.ShowPage(CType(FB, LansaTix.WorkFrame.DriverSuper).myForm, HelpSentence)
        Help = True
        
    End Function
    
    ''' <summary>
    ''' The first help line goes back to the caller, or an empty string when there is no help text.
    ''' </summary>
    Public Overridable Function Prompt(ByVal FB As LansaTix.WorkFrame.FormBase) As String
        '====================================================================
        'ヘルプページ追加
        '====================================================================
        HelpWindow.ShiftPage(CType(FB, LansaTix.WorkFrame.DriverSuper).myForm, HelpSentence)
        '配列先頭項目を返す
        If HelpSentence IsNot Nothing AndAlso HelpSentence.Length > 0 Then
            Return HelpSentence(0)
        Else
            Return ""
        End If
        
    End Function
    
End Class
