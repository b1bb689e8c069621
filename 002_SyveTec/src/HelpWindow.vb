''' <summary>
''' Keeps one shared help window that ShowPage creates on first use and fills from a string array:
''' element 0 becomes the heading and the rest become the body lines. Closing it by button, Escape
''' or title bar only hides it. SharedHelpWindow stays valid until DisposeWindow disposes it and
''' clears the field. ShiftPage refreshes the content only while the window is visible.
''' </summary>
Public Class HelpWindow

    Private Shared SharedHelpWindow As HelpWindow = Nothing

    Private Sub ShowPage(ByVal frm As Form)
        frm.AddOwnedForm(Me)

        '上のAddOwnedFormをコールするには、Me.Visible = Falseでなければならない
        Me.Show()

        frm.Activate()
    End Sub

    Protected Overrides Sub SetVisibleCore(ByVal v As Boolean)
        MyBase.SetVisibleCore(v)
    End Sub

    Public Shared Sub ShowPage(ByVal frm As Form, ByVal Messages() As String)
        ' Size and position are worked out only when the window is created, and later calls leave
        ' it where it is.
        If SharedHelpWindow Is Nothing Then
            Dim s As Size, s2 As Size
            Dim Loc As Point
            Dim sRect As Rectangle

            SharedHelpWindow = New HelpWindow
            Loc = frm.DesktopLocation()
            s = frm.Size()
            sRect = Screen.FromControl(frm).WorkingArea
            s2 = SharedHelpWindow.Size

            Dim x As Integer, y As Integer

            '基準位置を主画面の右に仮設定する
            x = Loc.X + s.Width
            y = Loc.Y

            '画面からはみ出れば、画面内に収める
            If x + s2.Width > sRect.Width Then
                x = sRect.Width - s2.Width
            End If

            SharedHelpWindow.StartPosition = FormStartPosition.Manual
            SharedHelpWindow.DesktopLocation = New Point(x, y)
        End If

        ' Messages needs at least one element. With three elements, LineArray gets bounds 0 to 1
        ' and receives Messages(1) and Messages(2). With one element, LineArray is empty.
        Dim LineArray(Messages.Length - 2) As String
        Array.Copy(Messages, 1, LineArray, 0, Messages.Length - 1)

        SharedHelpWindow.HeadText.Text = Messages(0)
        SharedHelpWindow.HelpText.Lines = LineArray
        SharedHelpWindow.ShowPage(frm)
    End Sub

    Public Shared Sub ShiftPage(ByVal frm As Form, ByVal Messages() As String)
        If SharedHelpWindow Is Nothing Then
            Exit Sub
        End If

        ' A hidden window is not reshown or updated here.
        If SharedHelpWindow.Visible = False Then
            Exit Sub
        End If

        ShowPage(frm, Messages)
    End Sub

    Public Shared Sub DisposeWindow()
        If SharedHelpWindow Is Nothing Then
            Exit Sub
        End If

        SharedHelpWindow.Dispose()
        SharedHelpWindow = Nothing
    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Hide()
    End Sub

    Private Sub HelpWindow_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The title-bar close box hides the window as the close button does, so the shared
        ' instance is not disposed while SharedHelpWindow still refers to it.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub

    Private Sub HelpWindow_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Activation is passed straight back to the owner, so the owning form keeps the focus.
    ''' </summary>
    Private Sub HelpWindow_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        If (Me.Owner IsNot Nothing) Then
            Me.Owner.Activate()
        End If
    End Sub

End Class
