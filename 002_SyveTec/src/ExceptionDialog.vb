''' <summary>
''' Shows an exception in a modal dialog. The shorter overloads supply default main and detail texts
''' and pass them on to the full form, which fills the controls with the messages and e.ToString(),
''' then disposes the dialog once ShowDialog returns.
''' </summary>
Public Class ExceptionDialog

    Shared Sub ShowException(ByVal e As Exception, ByVal MainMessage As String, ByVal DetailMessage As String)
        Dim dialog As ExceptionDialog = CreateDialog()
        dialog.MainMessage.Text = MainMessage
        dialog.DetailMessage.Text = DetailMessage
        dialog.StackTraceBox.Text = e.ToString()
        dialog.ShowDialog()
        dialog.Dispose()
    End Sub

    Shared Sub ShowException(ByVal e As Exception, ByVal DetailMessage As String)
        ShowException(e, "アプリケーション例外が発生しました。", DetailMessage)
    End Sub

    Shared Sub ShowException(ByVal e As Exception)
        ShowException(e, "内容を確認して下さい。")
    End Sub

    Shared Function CreateDialog() As ExceptionDialog
        Return New ExceptionDialog
    End Function

End Class
