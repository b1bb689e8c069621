' Modal pick list that shows the text column of a SimpleSListModel and returns the key or text of
' the chosen row by its index. Callers load it with SetItems, anchor it with SetTargetControl,
' show it modally, and read GetSelectedKey or GetSelectedText afterwards. Enter, OK or releasing
' the mouse on the selected item sets DialogResult to True, Escape sets it to False, and either
' closes the window.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input

Imports Serializables.SList

Namespace SyveTec.SList
Partial Public Class SimpleSListBox
    Private _Model As SimpleSListModel

    Private _Target As Control

    Private Const LIST_ITEM_HEIGHT As Integer = 16

    Protected fontInfo As System.Windows.Media.FormattedText


    Private previousPosition As Point

    '基本となるハンドラー
    '--------------------

    Public Sub SetSize(NewWidth As Double, NewHeight As Double)
        ' Width is measured in multiples of the fontInfo text width, and height in 16-pixel rows
        ' plus 4. For example, 10 rows give 164.
        DataBox.Width = fontInfo.Width * NewWidth
        DataBox.Height = LIST_ITEM_HEIGHT * NewHeight + 4
    End Sub

    Public Sub SetItems(ByVal Model As SimpleSListModel)
        ' Items are appended to whatever DataBox already holds, so list positions match model
        ' indexes only if it was empty first.
        _Model = Model

        Dim iItems As Integer = Model.GetItemCount

        For i As Integer = 0 To iItems - 1
            DataBox.Items.Add(Model.GetText(i))
        Next
    End Sub

    Public Sub Clear()
        DataBox.Items.Clear()
    End Sub

    Public Function GetSelectedIndex() As Integer
        Return DataBox.SelectedIndex
    End Function

    Public Sub SetTargetControl(ByVal Ctrl As Control)
        _Target = Ctrl
        ' The position is computed at once from the target's screen location, so the target must
        ' already be displayed.
        AdjustPosition()
    End Sub

    Public Sub SyncWidthToControl()
    End Sub

    Public Function GetSelectedKey() As Object
        ' Results exist only after acceptance. A cancelled or still-open list gives Nothing, and a
        ' missing selection (-1) also gives Nothing from the model.
        If DialogResult = True Then
            Return _Model.GetKey(DataBox.SelectedIndex)
        End If
        Return Nothing
    End Function
    Public Function GetSelectedText() As String
        If DialogResult = True Then
            Return _Model.GetText(DataBox.SelectedIndex)
        End If
        Return Nothing
    End Function
    Private Sub ListBoxItem_MouseUp(sender As Object, args As MouseButtonEventArgs)
        If TypeOf (sender) Is ListBoxItem Then
            Dim item As ListBoxItem = sender
            If item.IsSelected Then
                ' Setting DialogResult throws InvalidOperationException when the window wasn't
                ' shown with ShowDialog, and that case is ignored here.
                Try
                    DialogResult = True
                Catch ex As InvalidOperationException
                End Try
            End If
        End If

    End Sub
    Private Sub ListBoxItem_MouseMove(sender As Object, args As MouseEventArgs) Handles DataBox.MouseMove
        ' Remembered so MouseEnter can tell real pointer movement apart from items moving under a
        ' still pointer.
        previousPosition = args.GetPosition(DataBox)
    End Sub
    Private Sub ListBoxItem_MouseEnter(sender As Object, args As MouseEventArgs)
        'If mouse has not been moved since last event then break
        Dim currentPosition As Point = args.MouseDevice.GetPosition(DataBox)
        If currentPosition.Equals(previousPosition) Then
            Return
        Else
            previousPosition = currentPosition
        End If
        If TypeOf (sender) Is ListBoxItem Then
            ' Hovering selects and focuses the item, so Enter then accepts whatever the pointer is
            ' over.
            CType(sender, ListBoxItem).IsSelected = True
            CType(sender, ListBoxItem).Focus()
        End If
    End Sub
    Protected Sub AdjustPosition()
        Dim dx As Double
        Dim dy As Double
        Dim rect As New Point(0, _Target.ActualHeight)
        Dim target As Point = _Target.PointToScreen(rect)
        Dim targetScreen As System.Windows.Forms.Screen = System.Windows.Forms.Screen.FromPoint(New System.Drawing.Point(CInt(target.X), CInt(target.Y)))
        ' The list opens at the target's bottom-left corner, shifted up and left by 10. It is
        ' clamped to the working area only when there is a single screen.
        dx = target.X - 10
        dy = target.Y - 10

        'Is there only one screen?
        If System.Windows.Forms.Screen.AllScreens.Length = 1 Then
            'Yes. Adjust location as needed to fit within the confines of the screen.
            If dx < 0 Then
                dx = 0
            ElseIf dx + Me.Width > targetScreen.WorkingArea.Width Then
                dx = targetScreen.WorkingArea.Width - Me.ActualWidth
            End If
            If dy < 0 Then
                dy = 0
            ElseIf dy + Me.Height > targetScreen.WorkingArea.Height Then
                ' Overflowing the bottom flips the list above that corner. For example, corner Y
                ' 900 and ActualHeight 200 give Top 700.
                dy = target.Y - Me.ActualHeight
            End If
        End If
        'Now set x and y location.
        Top = dy
        Left = dx
    End Sub

    Private Shared ReadOnly __ScreenWidth As Integer = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
    Private Shared ReadOnly __ScreenHeight As Integer = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height

    Private Sub DataBox_KeyDown(sender As Object, e As KeyEventArgs) Handles DataBox.PreviewKeyDown
        If e.Key = Key.Escape Then
            e.Handled = True
            Me.DialogResult = False
        ElseIf e.Key = Key.Enter Then
            ' Enter with nothing selected is left unhandled, so the key continues as normal.
            If DataBox.SelectedIndex < 0 Then Return
            e.Handled = True
            DialogResult = True
        End If
    End Sub

    'ShowSListでのActivation処理(EventHandlerとして登録)
    Private Sub ActivatedHandler() Handles MyBase.Activated
        If DataBox.Items.Count = 0 Then
            DataBox.Focus()
            Return
        End If

        If DataBox.SelectedIndex < 0 Then
            ' The first row is preselected on activation so keyboard focus lands on an item.
            DataBox.SelectedIndex = 0
        End If

        Dim item As DependencyObject = DataBox.ItemContainerGenerator.ContainerFromIndex(DataBox.SelectedIndex)
        ' The item container may not be generated yet, in which case focus is left alone.
        If item Is Nothing Then Return
        If TypeOf (item) Is ListBoxItem Then
            CType(item, ListBoxItem).Focus()
        End If

    End Sub
    '設定された値に対応するアイテムを選択する(デフォルト値の設定のときなど)
    Public Sub SetSelectedValue(ByVal selectedValue As Object)
    End Sub

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        If DataBox.SelectedIndex >= 0 Then
            DialogResult = True
        End If
    End Sub

    Private Sub DataBox_Scroll(sender As Object, e As System.Windows.Controls.Primitives.ScrollEventArgs)

    End Sub

End Class
End Namespace
