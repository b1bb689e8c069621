<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LoginForm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.UsernameLabel = New System.Windows.Forms.Label
        Me.PasswordLabel = New System.Windows.Forms.Label
        Me.Hd_UsernameTextBox = New System.Windows.Forms.TextBox
        Me.Hd_PasswordTextBox = New System.Windows.Forms.TextBox
        Me.Cm_OKButton = New System.Windows.Forms.Button
        Me.Cm_CancelButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.UsernameLabel.Location = New System.Drawing.Point(12, 15)
        Me.UsernameLabel.Size = New System.Drawing.Size(90, 20)
        Me.UsernameLabel.Text = "ユーザー名"
        Me.PasswordLabel.Location = New System.Drawing.Point(12, 45)
        Me.PasswordLabel.Size = New System.Drawing.Size(90, 20)
        Me.PasswordLabel.Text = "パスワード"
        Me.Hd_UsernameTextBox.Location = New System.Drawing.Point(105, 12)
        Me.Hd_UsernameTextBox.Size = New System.Drawing.Size(180, 20)
        Me.Hd_PasswordTextBox.Location = New System.Drawing.Point(105, 42)
        Me.Hd_PasswordTextBox.Size = New System.Drawing.Size(180, 20)
        Me.Hd_PasswordTextBox.UseSystemPasswordChar = True
        Me.Cm_OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Cm_OKButton.Enabled = False
        Me.Cm_OKButton.Location = New System.Drawing.Point(105, 75)
        Me.Cm_OKButton.Size = New System.Drawing.Size(85, 26)
        Me.Cm_OKButton.Text = "OK"
        Me.Cm_CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cm_CancelButton.Location = New System.Drawing.Point(200, 75)
        Me.Cm_CancelButton.Size = New System.Drawing.Size(85, 26)
        Me.Cm_CancelButton.Text = "キャンセル"
        Me.AcceptButton = Me.Cm_OKButton
        Me.CancelButton = Me.Cm_CancelButton
        Me.ClientSize = New System.Drawing.Size(300, 113)
        Me.Controls.Add(Me.UsernameLabel)
        Me.Controls.Add(Me.PasswordLabel)
        Me.Controls.Add(Me.Hd_UsernameTextBox)
        Me.Controls.Add(Me.Hd_PasswordTextBox)
        Me.Controls.Add(Me.Cm_OKButton)
        Me.Controls.Add(Me.Cm_CancelButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ログイン"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents UsernameLabel As System.Windows.Forms.Label
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents Hd_UsernameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Hd_PasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Cm_OKButton As System.Windows.Forms.Button
    Friend WithEvents Cm_CancelButton As System.Windows.Forms.Button
End Class
