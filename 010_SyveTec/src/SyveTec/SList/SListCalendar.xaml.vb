' Date picker window that shows either as a borderless dropdown under a source control or as a
' fixed tool window. Callers pick the mode with SetDropdownMode or SetWindowMode, then call
' ShowDialog. Choosing a calendar date stores it and ends the modal loop, after which SelectedDate
' holds the result.
Imports System.Windows
Imports System.Windows.Controls
Imports LansaTix

Namespace SyveTec.SList
Partial Public Class SListCalendar
    'Privates
    Private dropdownMode As Boolean
    Private paddingOfDropdownMode As Thickness
    Private paddingOfWindowMode As Thickness
    Private buttonFontOfDropdownMode As Double
    Private buttonFontOfWindowMode As Double

    Private dropdownSource As Control
    Private selectedDateValue As Nullable(Of DateTime)

    Public Overloads Function ShowDialog(ByVal fB As WorkFrame.FormBase) As Nullable(Of Boolean)
        'If in dropdownMode, adjust position to align to control
        If dropdownMode Then AdjustPosition(CType(fB, WorkFrame.DriverSuper).myWin32Window)
        'Don't forget to set the owner so you can click it
        Me.Owner = CType(fB, WorkFrame.DriverSuper).myForm
        Return MyBase.ShowDialog()
    End Function

    Private Sub CalendarDateSelected(sender As Object, e As SelectionChangedEventArgs)
        Dim sDate As Nullable(Of DateTime)
        sDate = Calendar.SelectedDate
        ' Setting DialogResult to True closes the modal dialog, so the first non-empty selection
        ' ends it. A cleared selection is ignored.
        If sDate IsNot Nothing Then
            selectedDateValue = Calendar.SelectedDate
            DialogResult = True
        End If
    End Sub

    Public Sub SetDropdownMode(sourceControl As Control)
        ' The source control is kept for AdjustPosition, which ShowDialog calls only in this mode.
        dropdownMode = True
        dropdownSource = sourceControl
        WindowStyle = System.Windows.WindowStyle.None
        Padding = paddingOfDropdownMode
        CloseButton.Height = 20
        CloseButton.FontSize = buttonFontOfDropdownMode
    End Sub
    Public Sub SetWindowMode()
        dropdownMode = False
        WindowStyle = System.Windows.WindowStyle.ToolWindow
        ResizeMode = System.Windows.ResizeMode.NoResize
        Padding = paddingOfWindowMode
        CloseButton.Height = 24
        CloseButton.FontSize = buttonFontOfWindowMode
    End Sub

    Protected Sub AdjustPosition(ownerWindow As System.Windows.Forms.IWin32Window)
        ' A dropdown without a source control keeps its current position.
        If dropdownMode AndAlso dropdownSource Is Nothing Then Return
        Dim dx As Double
        Dim dy As Double
        Dim ownerScreen As System.Windows.Forms.Screen = System.Windows.Forms.Screen.FromHandle(ownerWindow.Handle)
        Dim rect As New Point(0, 0)
        Dim target As Point = dropdownSource.PointToScreen(rect)
        dx = target.X
        ' The default spot is directly below the source control, starting at its left edge. It is
        ' clamped to the working area only when a single screen exists.
        dy = target.Y + dropdownSource.Height
        'Is there only one screen?
        If System.Windows.Forms.Screen.AllScreens.Length = 1 Then
            'Yes. Adjust location as needed to fit within the confines of the screen.
            If dx < 0 Then
                dx = 0
            ElseIf dx + Me.Width > ownerScreen.WorkingArea.Width Then
                dx = ownerScreen.WorkingArea.Width - Me.Width
            End If
            If dy < 0 Then
                dy = 0
            ElseIf dy + Me.Height > ownerScreen.WorkingArea.Height Then
                ' A window that would run past the bottom flips above the control. With target Y
                ' 700, control height 25, window height 300 and an area 1000 high, Top moves from
                ' 725 to 400.
                dy = target.Y - Me.Height
            End If
        End If
        'Now set x and y location.
        Top = dy
        Left = dx

    End Sub

    'Properties
    '----------

    Public Property SelectedDate As Nullable(Of DateTime)
        Get
            Return selectedDateValue
        End Get
        Set(value As Nullable(Of DateTime))
            Me.selectedDateValue = value
        End Set
    End Property




End Class
End Namespace
