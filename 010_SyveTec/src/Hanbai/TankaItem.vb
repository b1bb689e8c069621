' Supplies help pages and a prompt for an input item whose rank text comes from the subclass's
' Getランク. Help and Prompt both cast their FormBase to DriverSuper, which throws
' InvalidCastException for any other type.
Option Strict On
Option Explicit On
Imports SyveTec
Imports LansaTix.WorkFrame
Namespace Hanbai
Public MustInherit Class TankaItem
    Protected MustOverride Function Getランク() As String
    Private HelpMessages() As String = Nothing
    Private PromptMessage As String = Nothing
    Public Function Help(ByVal FB As FormBase) As Boolean
        HelpWindow.ShowPage(CType(FB, DriverSuper).myForm, GetHelpMessages())
        Return True
    End Function
    Public Function Prompt(ByVal FB As FormBase) As String
        HelpWindow.ShiftPage(CType(FB, DriverSuper).myForm, GetHelpMessages())
        Return GetPromptMessage()
    End Function
    Private Function GetHelpMessages() As String()
        ' Both message fields are built on first use and then cached, so a later change in
        ' Getランク's result is not reflected in them.
        If HelpMessages Is Nothing Then
            HelpMessages = New String() {"ランク " + Getランク() + " 単価を入力して下さい。", _
                                         "ランク " + Getランク() + " 得意先への売上単価を設定します。"}
        End If
        Return HelpMessages
    End Function
    Private Function GetPromptMessage() As String
        If PromptMessage Is Nothing Then
            PromptMessage = "ランク " + Getランク() + " 単価を入力してください"
        End If
        Return PromptMessage
    End Function
End Class
End Namespace
