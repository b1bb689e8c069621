''' <summary>
''' Serves as the base for data-entry screens. Each mode handler (append check, select, indicate,
''' update check) paints the frame's form in its own shared color and reports success. Begin, close,
''' about and file-launch requests go to AppLauncher, HelpWindow or AboutDialog. Each frame must be
''' a DriverSuper, because the code casts to that type to reach its form. SetServerURL should come
''' before AboutDialog_GetEvent, or the dialog receives Nothing.
''' </summary>
Public Class DataApp


End Class

Public MustInherit Class DataInputApp
    Inherits DataApp

    Public Overridable Function BeginPrg(ByVal FB As LansaTix.WorkFrame.FormBase) As Boolean
        AppLauncher.SwitchRunningProcess(FB)
        Return True
    End Function

    Private Shared ReadOnly AppendBackground As Color = Color.FromArgb(240, 240, 240)
    Public Overridable Function AppendChk(ByVal fb As LansaTix.WorkFrame.FormBase) As Boolean
        SetBackground(fb, AppendBackground)
        Return True
    End Function

    Private Shared ReadOnly SelectBackground As Color = Color.FromArgb(200, 200, 240)
    ''' <summary>
    ''' Unlike the Boolean handlers, this returns the Integer 1 after recoloring.
    ''' </summary>
    Public Overridable Function SelectFh(ByVal fb As LansaTix.WorkFrame.FormBase) As Integer
        SetBackground(fb, SelectBackground)
        Return 1
    End Function

    Private Shared ReadOnly IndicateBackground As Color = Color.FromArgb(220, 220, 220)
    Public Overridable Function Indicate(ByVal fb As LansaTix.WorkFrame.FormBase) As Boolean
        SetBackground(fb, IndicateBackground)
        Return True
    End Function

    Private Shared ReadOnly UpdateBackground As Color = Color.FromArgb(240, 240, 200)
    Public Overridable Function UpdateChk(ByVal fb As LansaTix.WorkFrame.FormBase) As Boolean
        SetBackground(fb, UpdateBackground)
        Return True
    End Function

    ''' <summary>
    ''' Disposes the shared help window that TankaItem opens through HelpWindow.
    ''' </summary>
    Public Overridable Function Close() As Integer
        HelpWindow.DisposeWindow()
        Return 1
    End Function

    ''' <summary>
    ''' All four mode handlers share this helper, so a change here affects each of them.
    ''' </summary>
    Private Sub SetBackground(ByVal fb As LansaTix.WorkFrame.FormBase, ByVal color As Color)
        CType(fb, LansaTix.WorkFrame.DriverSuper).myForm.BackColor = color
    End Sub

    Private ServerURL As String
    Public Function AboutDialog_GetEvent(ByVal FB As LansaTix.WorkFrame.FormBase) As Boolean
        ' Using disposes the dialog once the modal ShowDialog returns, and the frame's form is its
        ' owner.
        Using Dialog As New AboutDialog
            Dialog.SetServerURL(ServerURL)
            Dialog.ShowDialog(CType(FB, LansaTix.WorkFrame.DriverSuper).MyForm)
        End Using
        Return True
    End Function

    Public Sub SetServerURL(ByVal sUrl As String)
        ServerURL = sUrl
    End Sub

    ''' <summary>
    ''' Passes back AppLauncher's Process unchanged, and only subclasses can call it.
    ''' </summary>
    Protected Function ExecuteFile(ByVal FB As LansaTix.WorkFrame.FormBase, ByVal FileName As String) As System.Diagnostics.Process
        Return AppLauncher.Launch(FileName, FB)

    End Function

End Class
