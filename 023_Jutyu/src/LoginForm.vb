''' <summary>
''' The sign-in dialog Ae_MsgL0.AE_Login shows when the server asks for a user name and password
''' (EnsureSecurity on, UseDefaultCredentials off): the Windows Forms edition of the framework's
''' LoginForm.
''' </summary>
Public Class LoginForm

    Private Shared 形LoginForm As LoginForm = Nothing

    Public ReadOnly Property UserName() As String
        Get
            Return Hd_UsernameTextBox.Text
        End Get
    End Property

    Public ReadOnly Property Password() As String
        Get
            Return Hd_PasswordTextBox.Text
        End Get
    End Property

    ''' <summary>
    ''' One dialog is reused, so earlier entries stay in the boxes. Cancel returns Nothing.
    ''' </summary>
    Public Shared Function Login(ByVal pm_owner As IWin32Window) As LoginForm
        If 形LoginForm Is Nothing Then
            形LoginForm = New LoginForm()
        End If
        If 形LoginForm.ShowDialog(pm_owner) <> DialogResult.OK Then
            Return Nothing
        End If
        Return 形LoginForm
    End Function

    Private Sub UsernameTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Hd_UsernameTextBox.TextChanged
        ' OK needs a user name; an empty password is accepted.
        Cm_OKButton.Enabled = (Hd_UsernameTextBox.Text.Length > 0)
    End Sub
End Class
