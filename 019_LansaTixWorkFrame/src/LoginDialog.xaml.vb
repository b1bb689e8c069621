' Shows a modal WPF login dialog and returns the window itself, so callers read UserName and
' Password from its text boxes. Each Login call builds a new window, copies the title and both
' entries from the previous one held in a shared field, and shows it with ShowDialog. With no
' owner, the dialog appears in the taskbar. With an owner, it is attached to that window and
' hidden from the taskbar. Cancelling returns Nothing.
Option Explicit On
Option Strict On

Imports System
Imports System.Windows


'''<summary>
'''LoginFormコントロールです。
'''</summary>
Partial Public Class LoginForm
    Inherits System.Windows.Window

    ''' <summary>
    ''' The last dialog is kept and its entries are carried into the next Login call, so
    ''' earlier entries are kept in the boxes.
    ''' </summary>
    Private Shared 形LoginForm As LoginForm = Nothing
    Public Sub New()
        InitializeComponent()
    End Sub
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
    Public Property FormTitle() As String
        Get
            Return Me.Title
        End Get
        Set(ByVal value As String)
            ' A Nothing title is ignored, so the current title stays.
            If value Is Nothing = False Then
                Me.Title = value
            End If
        End Set
    End Property
    Public Shared Function Login() As LoginForm
        Return Login(Nothing)
    End Function
    Public Shared Function Login(ByVal pm_owner As System.Windows.Window) As LoginForm
        ' The shared field is replaced before the dialog is shown, so it ends up holding the most
        ' recent dialog even when that dialog is cancelled, and its entries prefill the next call.
        Dim prevForm As LoginForm = 形LoginForm
        形LoginForm = New LoginForm()
        If prevForm IsNot Nothing Then
            形LoginForm.Title = prevForm.Title
            形LoginForm.Hd_UsernameTextBox.Text = prevForm.Hd_UsernameTextBox.Text
            形LoginForm.Hd_PasswordTextBox.Text = prevForm.Hd_PasswordTextBox.Text
        End If
        Dim result As Nullable(Of Boolean)
        If pm_owner Is Nothing Then
            形LoginForm.ShowInTaskbar = True
            result = 形LoginForm.ShowDialog()
        Else
            形LoginForm.Owner = pm_owner
            形LoginForm.ShowInTaskbar = False
            result = 形LoginForm.ShowDialog()
        End If
        ' Result is Nullable(Of Boolean). Only an explicit False, from Cancel or from closing the
        ' window without OK, returns Nothing. If result were Nothing, the lifted comparison would
        ' give Nothing, the If would not run, and the form would be returned.
        If result = False Then
            Return Nothing
        End If
        Return 形LoginForm
    End Function

    Private Sub Cm_CancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cm_CancelButton.Click
        ' False makes ShowDialog in Login return False, so Login returns Nothing.
        Me.DialogResult = False
        Me.Close()
    End Sub

    Private Sub Cm_OKButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cm_OKButton.Click
        ' True makes Login return this form with its entries still in the boxes.
        Me.DialogResult = True
        Me.Close()
    End Sub

    Private Sub UsernameTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Hd_UsernameTextBox.TextChanged

        ' Setting Text in Login also raises this event, so a carried-over empty user name leaves
        ' OK disabled.
        Me.Cm_OKButton.IsEnabled = (Me.Hd_UsernameTextBox.Text.Length > 0)

    End Sub

    Private Sub LoginForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Leave focus alone when either box already has it, so reactivating the window does not
        ' pull the caret out of the password box. Otherwise the user name box gets the focus.
        If Me.Hd_UsernameTextBox.IsFocused OrElse Me.Hd_PasswordTextBox.IsFocused Then
            Exit Sub
        End If
        Me.Hd_UsernameTextBox.Focus()
    End Sub
End Class
