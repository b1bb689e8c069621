' Wraps WPF control access, string, date, file-system and process operations behind shared DOPL
' methods that report errors as numbered WorkFrameExceptions. Control helpers dispatch on the
' runtime control type, and for a ComboBox they reach its inner TextBox through
' GetTextBoxInComboBox. Layout helpers write Margin when the parent is a Grid and the Canvas
' attached properties when it is a Canvas. String helpers follow Visual Basic Left/Mid/InStr
' conventions: positions start at 1, a search result of 0 means not found, and reads past the end
' give an empty string or a NUL character rather than an exception. Character codes are computed
' through the shared Shift_JIS encoding, and date input accepts the seven-character year-month
' forms checked by IsDateText and completed by ToDate.
Option Strict On

Imports LansaTix.WorkFrame
Imports System
Imports System.Security
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Threading
Imports Microsoft.Win32

Namespace Global.LansaTix
    Partial Class DOPL

#Region " コントロール操作ライブラリ "

        ''' <summary>
        ''' Reads the displayed text by runtime type. TextBox and ComboBox return Text, any
        ''' ContentControl (button, label, check box and so on) returns Content through CStr, and
        ''' any HeaderedItemsControl such as a MenuItem returns Header through CStr. Other controls,
        ''' for example a ListBox, throw 82210 with the control's type name.
        ''' </summary>
        Friend Shared Function GetControlText(ByVal target As Control) As String

            If TypeOf target Is TextBox Then
                Return DirectCast(target, TextBox).Text
            ElseIf TypeOf target Is ComboBox Then
                Return DirectCast(target, ComboBox).Text
            ElseIf TypeOf target Is ContentControl Then
                Return CStr(DirectCast(target, ContentControl).Content)
            ElseIf TypeOf target Is HeaderedItemsControl Then
                Return CStr(DirectCast(target, HeaderedItemsControl).Header)
            Else
                Throw New WorkFrame.WorkFrameException("82210,GetCtText " + target.GetType.FullName)
            End If

        End Function

        Friend Shared Function GetWindowTitle(ByVal targetWindow As Window) As String

            Return targetWindow.Title

        End Function

        ''' <summary>
        ''' Writes text using the same type order as GetControlText. Reading accepts any
        ''' HeaderedItemsControl, but writing a header is done only for MenuItem; any other control
        ''' throws 59310.
        ''' </summary>
        Friend Shared Sub SetControlText(ByVal target As Control, ByVal text As String)
            If TypeOf target Is TextBox Then
                DirectCast(target, TextBox).Text = text
            ElseIf TypeOf target Is ComboBox Then
                DirectCast(target, ComboBox).Text = text
            ElseIf TypeOf target Is ContentControl Then
                DirectCast(target, ContentControl).Content = text
            ElseIf TypeOf target Is MenuItem Then
                DirectCast(target, MenuItem).Header = text
            Else
                Throw New WorkFrame.WorkFrameException("59310,SetCtText")
            End If
        End Sub

        Friend Shared Sub SetWindowTitle(ByVal targetWindow As Window, ByVal title As String)

            targetWindow.Title = title

        End Sub

        ''' <summary>
        ''' The index is zero-based here, unlike the 1-based string helpers; an index outside the
        ''' list makes the Items collection throw.
        ''' </summary>
        Friend Shared Function GetListItem(ByVal list As ListBox, ByVal index As Integer) As Object
            Return list.Items(index)
        End Function

        Friend Shared Sub ClearList(ByVal list As ListBox)
            list.Items.Clear()
        End Sub

        ''' <summary>
        ''' For a ComboBox, the caret position comes from the TextBox inside its template, found by
        ''' GetTextBoxInComboBox. That lookup throws if the template has not been applied or has a
        ''' different shape. Other control types throw 63810.
        ''' </summary>
        Friend Shared Function GetSelectionStart(ByVal target As Control) As Integer

            If TypeOf target Is TextBox Then
                Return DirectCast(target, TextBox).SelectionStart
            ElseIf TypeOf target Is ComboBox Then
                Return GetTextBoxInComboBox(DirectCast(target, ComboBox)).SelectionStart
            Else
                Throw New WorkFrame.WorkFrameException("63810,GetCtSelectionStart")
            End If

        End Function

        ''' <summary>
        ''' Same dispatch as GetSelectionStart; non-text controls throw 63610.
        ''' </summary>
        Friend Shared Function GetSelectionLength(ByVal target As Control) As Integer

            If TypeOf target Is TextBox Then
                Return DirectCast(target, TextBox).SelectionLength
            ElseIf TypeOf target Is ComboBox Then
                Return GetTextBoxInComboBox(DirectCast(target, ComboBox)).SelectionLength
            Else
                Throw New WorkFrame.WorkFrameException("63610,GetCtSelectionLength")
            End If

        End Function

        Friend Shared Sub SetSelection(ByVal box As TextBox, ByVal selectionStart As Integer, ByVal selectionLength As Integer)

            box.SelectionStart = selectionStart
            box.SelectionLength = selectionLength

        End Sub

        ''' <summary>
        ''' Same as the TextBox overload, but applied to the editable text box inside the ComboBox's
        ''' template.
        ''' </summary>
        Friend Shared Sub SetSelection(ByVal combo As ComboBox, ByVal selectionStart As Integer, ByVal selectionLength As Integer)

            With GetTextBoxInComboBox(combo)
                .SelectionStart = selectionStart
                .SelectionLength = selectionLength
            End With

        End Sub

        ''' <summary>
        ''' Horizontal placement depends on the parent panel. In a Grid the left margin is
        ''' rewritten; Thickness is a structure copy, so it must be assigned back. In a Canvas the
        ''' attached Canvas.Left is set, and any other parent throws with the parent's type name.
        ''' </summary>
        Friend Shared Sub SetLeft(ByVal target As Control, ByVal leftValue As Double)

            If TypeOf target.Parent Is Grid Then
                Dim margin As Thickness = target.Margin
                margin.Left = leftValue
                target.Margin = margin
            ElseIf TypeOf target.Parent Is Canvas Then
                target.SetValue(Canvas.LeftProperty, leftValue)
            Else
                Throw New WorkFrame.WorkFrameException("@@@@@,Canvas, Grid 以外の Window.Content はサポートしていません。(" + _
                                                target.Parent.GetType.FullName + ")")
            End If

        End Sub

        ''' <summary>
        ''' Vertical counterpart of SetLeft with the same parent rules: the top margin in a Grid,
        ''' Canvas.Top in a Canvas, otherwise an exception.
        ''' </summary>
        Friend Shared Sub SetTop(ByVal target As Control, ByVal topValue As Double)
            If TypeOf target.Parent Is Grid Then
                Dim margin As Thickness = target.Margin
                margin.Top = topValue
                target.Margin = margin
            ElseIf TypeOf target.Parent Is Canvas Then
                target.SetValue(Canvas.TopProperty, topValue)
            Else
                Throw New WorkFrame.WorkFrameException("@@@@@,Canvas, Grid 以外の Window.Content はサポートしていません。(" + _
                                                target.Parent.GetType.FullName + ")")
            End If
        End Sub

        ''' <summary>コントロールにコンテキストメニューを設定します。</summary>
        Friend Shared Sub SetContextMenu(ByVal target As Control, ByVal menu As ContextMenu)

            target.ContextMenu = menu

        End Sub

        ''' <summary>
        ''' Returns the full path held by a Microsoft.Win32 file dialog, which is whatever FileName
        ''' held before if the dialog was not confirmed.
        ''' </summary>
        Friend Shared Function GetDialogFileName(ByVal dialog As FileDialog) As String

            Return dialog.FileName

        End Function

        ''' <summary>
        ''' Nothing stands for the indeterminate state of a three-state check box.
        ''' </summary>
        Friend Shared Function GetChecked(ByVal check As CheckBox) As Boolean?

            Return check.IsChecked

        End Function

        Friend Shared Sub SetChecked(ByVal check As CheckBox, ByVal checkedValue As Boolean?)

            check.IsChecked = checkedValue

        End Sub

        Friend Shared Sub SetFocus(ByVal target As Control)

            target.Focus()

        End Sub

        ' WPF Window からダイアログの応答を返す。
        Friend Shared Sub SetDialogResult(ByVal targetWindow As Window, ByVal result As Boolean?)

            ' In WPF, assigning DialogResult closes a window opened with ShowDialog and makes
            ' ShowDialog return this value; on a window not shown as a dialog, the assignment
            ' throws.
            targetWindow.DialogResult = result

        End Sub

        Friend Shared Sub SetSelectedIndex(ByVal list As ListBox, ByVal index As Integer)

            ' An index of -1 clears the selection.
            list.SelectedIndex = index

        End Sub

        Friend Shared Function GetSelectedIndex(ByVal list As ListBox) As Integer

            Return list.SelectedIndex

        End Function

        ''' <summary>
        ''' GetListCount and GetItemCount below both return the number of items, not the number of
        ''' selected ones.
        ''' </summary>
        Friend Shared Function GetListCount(ByVal list As ListBox) As Integer

            Return list.Items.Count

        End Function

        Friend Shared Function GetItemCount(ByVal list As ListBox) As Integer

            Return list.Items.Count

        End Function

        Friend Shared Function GetListItemAt(ByVal list As ListBox, ByVal index As Integer) As Object

            Return list.Items(index)

        End Function

        Friend Shared Sub AddListItem(ByVal list As ListBox, ByVal item As Object)

            list.Items.Add(item)

        End Sub

        ''' <summary>
        ''' Replaces the item at a zero-based index in place, keeping the positions of the others.
        ''' </summary>
        Friend Shared Sub SetListItem(ByVal list As ListBox, ByVal index As Integer, ByVal item As Object)

            list.Items.Item(index) = item

        End Sub

        ''' <summary>
        ''' Setting Handled to True stops the key event from routing further; this is how a key
        ''' handler swallows a key.
        ''' </summary>
        Friend Shared Sub SetKeyHandled(ByVal e As KeyEventArgs, ByVal handled As Boolean)

            e.Handled = handled

        End Sub

        ''' <summary>
        ''' In a text input handler, Handled = True discards the typed text before it reaches the
        ''' control.
        ''' </summary>
        Friend Shared Sub SetTextHandled(ByVal e As TextCompositionEventArgs, ByVal handled As Boolean)

            e.Handled = handled

        End Sub

        Friend Shared Sub SetTabStop(ByVal target As Control, ByVal tabStop As Boolean)

            target.IsTabStop = tabStop

        End Sub

        Friend Shared Sub AddComboItem(ByVal combo As ComboBox, ByVal item As Object)

            combo.Items.Add(item)

        End Sub

        ''' <summary>
        ''' DirectCast fails when the menu was opened on an element that is not a Control; a menu
        ''' without a placement target gives Nothing.
        ''' </summary>
        Friend Shared Function GetPlacementTarget(ByVal menu As ContextMenu) As Control

            Return DirectCast(menu.PlacementTarget, Control)

        End Function

        ''' <summary>
        ''' Sets both coordinates with the same Grid and Canvas rules as SetLeft and SetTop, but
        ''' does nothing for any other parent instead of throwing.
        ''' </summary>
        Friend Shared Sub SetPosition(ByVal target As Control, ByVal leftValue As Double, ByVal topValue As Double)

            If TypeOf target.Parent Is Grid Then
                Dim margin As Thickness = target.Margin
                margin.Top = topValue
                margin.Left = leftValue
                target.Margin = margin
            ElseIf TypeOf target.Parent Is Canvas Then
                target.SetValue(Canvas.LeftProperty, leftValue)
                target.SetValue(Canvas.TopProperty, topValue)
            End If

        End Sub

        ''' <summary>
        ''' ActualHeight is the laid-out size and is 0 before the first layout pass, whereas Height
        ''' is the requested size.
        ''' </summary>
        Friend Shared Function GetActualHeight(ByVal target As Control) As Double

            Return target.ActualHeight

        End Function

        ''' <summary>
        ''' Converts the requested Height with CInt, which rounds halves to even, so 10.5 gives 10.
        ''' An Auto height is NaN and cannot be converted.
        ''' </summary>
        Friend Shared Function GetHeight(ByVal target As Control) As Integer

            Return CInt(target.Height)

        End Function

        Friend Shared Function GetActualWidth(ByVal target As Control) As Double

            Return target.ActualWidth

        End Function

        ''' <summary>
        ''' Returns the requested width, rounded the same way as in GetHeight.
        ''' </summary>
        Friend Shared Function GetWidth(ByVal target As Control) As Integer

            Return CInt(target.Width)

        End Function

        ''' <summary>
        ''' Removes by zero-based index; later items move up by one.
        ''' </summary>
        Friend Shared Sub RemoveListItemAt(ByVal list As ListBox, ByVal index As Integer)
            list.Items.RemoveAt(index)
        End Sub

        ''' <summary>
        ''' A Nothing radio button counts as unchecked; otherwise IsChecked.Value decides.
        ''' </summary>
        Friend Shared Function IsRadioChecked(ByVal radio As RadioButton) As Boolean
            If radio Is Nothing OrElse radio.IsChecked.Value = False Then
                Return False
            End If
            Return True
        End Function

        Friend Shared Sub SetRadioChecked(ByVal radio As RadioButton, ByVal checkedValue As Boolean)
            radio.IsChecked = checkedValue
        End Sub

        ''' <summary>
        ''' Inside a Grid the left margin is the position; for any other parent the attached
        ''' Canvas.Left is read, and an unset value (NaN) throws with the control's name. CInt
        ''' rounds halves to even, so 12.5 gives 12 and 13.5 gives 14.
        ''' </summary>
        Friend Shared Function GetLeft(ByVal target As Control) As Integer

            If TypeOf target.Parent Is Grid Then
                Return CInt(target.Margin.Left)
            Else
                Dim leftValue As Double = CDbl(target.GetValue(Canvas.LeftProperty))
                If Double.IsNaN(leftValue) Then
                    Throw New WorkFrame.WorkFrameException(target.Name + " の Canvas.Left プロパティが設定されていません。")
                Else
                    Return CInt(target.GetValue(Canvas.LeftProperty))
                End If
            End If

        End Function

        ''' <summary>
        ''' Same rules as GetLeft, using the top margin or Canvas.Top.
        ''' </summary>
        Friend Shared Function GetTop(ByVal target As Control) As Integer

            If TypeOf target.Parent Is Grid Then
                Return CInt(target.Margin.Top)
            Else
                Dim topValue As Double = CDbl(target.GetValue(Canvas.TopProperty))
                If Double.IsNaN(topValue) Then
                    Throw New WorkFrame.WorkFrameException(target.Name + " の Canvas.Top プロパティが設定されていません。")
                Else
                    Return CInt(target.GetValue(Canvas.TopProperty))
                End If
            End If

        End Function

        ''' <summary>WPF Window の表示/非表示を指定します。</summary>
        Friend Shared Sub SetWindowVisible(ByVal targetWindow As Window, ByVal visible As Boolean)

            If visible Then
                targetWindow.Show()
            Else
                targetWindow.Hide()
            End If

        End Sub

        ''' <summary>
        ''' Asks FocusManager for the logically focused element in the window's focus scope and
        ''' returns it only when it is a Control. No focus, or a non-Control element, gives Nothing.
        ''' </summary>
        Friend Shared Function GetFocusedControl(ByVal targetWindow As Window) As Control

            Dim element As IInputElement = FocusManager.GetFocusedElement(targetWindow)
            If TypeOf element Is Control Then
                Return CType(element, Control)
            Else
                Return Nothing
            End If

        End Function

        Friend Shared Sub SetDialogTitle(ByVal dialog As FileDialog, ByVal title As String)

            dialog.Title = title

        End Sub

        Friend Shared Sub SetDialogFileName(ByVal dialog As FileDialog, ByVal defaultFileName As String)

            dialog.FileName = defaultFileName

        End Sub

        ''' <summary>
        ''' Builds a single-entry filter, so name "Text" and extension "txt" give "Text|*.txt".
        ''' DefaultExt is set to the same extension, which is added when the user types a file name
        ''' without one.
        ''' </summary>
        Friend Shared Sub SetDialogFilter(ByVal dialog As FileDialog, ByVal filterName As String, ByVal filterExtension As String)

            dialog.Filter = filterName + "|*." + filterExtension
            dialog.DefaultExt = filterExtension

        End Sub

        ''' <summary>
        ''' Shows the dialog modally over owner; True means the user confirmed a file, and False
        ''' means the dialog was cancelled.
        ''' </summary>
        Friend Shared Function ShowFileDialog(ByVal dialog As FileDialog, ByVal owner As Window) As Boolean?

            Return dialog.ShowDialog(owner)

        End Function

        Friend Shared Function GetFileName(ByVal dialog As FileDialog) As String

            Return dialog.FileName

        End Function

        ''' <summary>
        ''' Returns the zero-based index of the item, or -1 when the list does not contain it.
        ''' </summary>
        Friend Shared Function IndexOfListItem(ByVal list As ListBox, ByVal item As Object) As Integer

            Return list.Items.IndexOf(item)

        End Function

        ''' <summary>
        ''' TabIndex decides the keyboard focus order within a focus scope; lower values are reached
        ''' first.
        ''' </summary>
        Friend Shared Sub SetTabIndex(ByVal target As Control, ByVal tabIndexValue As Integer)

            target.TabIndex = tabIndexValue

        End Sub

        Friend Shared Function GetTabIndex(ByVal target As Control) As Integer

            Return target.TabIndex

        End Function

        Friend Shared Function GetSelectedItem(ByVal list As ListBox) As Object

            Return list.SelectedItem

        End Function

        ''' <summary>
        ''' Rejects negative lengths with 66310 before touching the TextBox.
        ''' </summary>
        Friend Shared Sub SetSelectionLength(ByVal box As TextBox, ByVal selectionLength As Integer)

            If selectionLength < 0 Then
                Throw New WorkFrame.WorkFrameException("66310,SetCtSelectionLength")
            Else
                box.SelectionLength = selectionLength
            End If

        End Sub

        ''' <summary>
        ''' Rejects negative positions with 90010 before touching the TextBox.
        ''' </summary>
        Friend Shared Sub SetSelectionStart(ByVal box As TextBox, ByVal selectionStart As Integer)

            If selectionStart < 0 Then
                Throw New WorkFrame.WorkFrameException("90010,SetCtSelectionStart")
            Else
                box.SelectionStart = selectionStart
            End If

        End Sub

        Friend Shared Function IsEditable(ByVal combo As ComboBox) As Boolean

            Return combo.IsEditable

        End Function

        Friend Shared Sub SetToolTip(ByVal target As Control, ByVal tipText As String, ByVal placeholder As Object)

            target.ToolTip = tipText

        End Sub

#End Region

#Region " 文字列操作ライブラリ "

        ''' <summary>
        ''' A character counts as single-byte when Shift_JIS encodes it in one byte, so ASCII
        ''' letters give True and kanji, which take two bytes, give False.
        ''' </summary>
        Friend Shared Function IsSingleByteChar(ByVal ch As Char) As Boolean

            Dim chars As Char()
            chars = New Char(0) {}
            chars(0) = ch

            Return ShiftJisEncoding.GetByteCount(chars) = 1

        End Function

        ''' <summary>
        ''' Returns the one-character string at a 1-based position. Nothing text throws 77161, a
        ''' position of 0 or less throws 77162, and a position past the end gives an empty string.
        ''' For "abc", position 3 gives "c" and position 4 gives "".
        ''' </summary>
        Friend Shared Function CharStringAt(ByVal text As String, ByVal position As Integer) As String
            If text Is Nothing Then
                Throw New WorkFrame.WorkFrameException("77161,L1StringAt")
            End If
            If position <= 0 Then
                Throw New WorkFrame.WorkFrameException("77162,L1StringAt")
            End If
            If position > text.Length Then
                Return String.Empty
            ElseIf position < text.Length Then
                Return text.Substring(position - 1, 1)
            Else
                Return text.Substring(position - 1)
            End If
        End Function

        Friend Shared Function CharToString(ByVal ch As Char) As String
            Return ch.ToString
        End Function

        ''' <summary>
        ''' Uses String.Compare with the current culture's rules; the sign of the result orders the
        ''' texts, and 0 means equal.
        ''' </summary>
        Friend Shared Function CompareText(ByVal text1 As String, ByVal text2 As String, ByVal ignoreCase As Boolean) As Integer

            Return String.Compare(text1, text2, ignoreCase)

        End Function

        ''' <summary>
        ''' Char.IsWhiteSpace counts the full-width space as well as space, tab, CR and LF.
        ''' </summary>
        Friend Shared Function IsWhiteSpaceChar(ByVal ch As Char) As Boolean

            Return Char.IsWhiteSpace(ch)

        End Function

        ''' <summary>
        ''' Returns the 1-based position of the first space or tab, whichever comes first, or 0 when
        ''' there is neither. For "ab" + tab + "c d", the tab is at 3 and the space at 5, so 3 is
        ''' returned.
        ''' </summary>
        Friend Shared Function InStrDelimiter(ByVal text As String) As Integer

            If text Is Nothing Then
                Throw New WorkFrame.WorkFrameException("77291,InStrDelimiter")
            End If

            Try
                Dim spacePosition As Integer = text.IndexOf(" ") + 1
                Dim tabPosition As Integer = text.IndexOf(TabText) + 1
                If spacePosition = 0 Then
                    Return tabPosition
                ElseIf tabPosition = 0 Then
                    Return spacePosition
                ElseIf tabPosition < spacePosition Then
                    Return tabPosition
                Else
                    Return spacePosition
                End If
            Catch ex As Exception
                Throw New WorkFrame.WorkFrameException("77292,InStrDelimiter (" + GetStackTrace(ex) + ")")
            End Try

        End Function

        ''' <summary>
        ''' Like InStrDelimiter, but "{" also counts. For "key{x} y", the brace at 4 comes before
        ''' the space at 7, so 4 is returned.
        ''' </summary>
        Friend Shared Function InStrDelimiterOrLeftBrace(ByVal text As String) As Integer

            If text Is Nothing Then
                Throw New WorkFrame.WorkFrameException("77293,InStrDelimiterOrLeftBrace")
            End If

            Try
                Dim delimiterPosition As Integer = InStrDelimiter(text)
                Dim bracePosition As Integer = text.IndexOf("{") + 1
                If delimiterPosition = 0 Then
                    Return bracePosition
                ElseIf bracePosition = 0 Then
                    Return delimiterPosition
                ElseIf bracePosition < delimiterPosition Then
                    Return bracePosition
                Else
                    Return delimiterPosition
                End If
            Catch ex As Exception
                Throw New WorkFrame.WorkFrameException("77294,InStrDelimiterOrLeftBrace (" + GetStackTrace(ex) + ")")
            End Try

        End Function

        ''' <summary>
        ''' Tests the character at a 1-based position. A position past the end reads as NUL and
        ''' gives False, while 0 or less throws from CharAtHelper.
        ''' </summary>
        Friend Shared Function IsDelimiterCharAt(ByVal text As String, ByVal position As Integer) As Boolean

            If text Is Nothing Then
                Throw New WorkFrame.WorkFrameException("77299,IsDelimiterCharAt")
            End If
            Dim ch As Char = CharAtHelper(text, position - 1)
            If ch = SpaceChar OrElse ch = TabChar Then
                Return True
            Else
                Return False
            End If

        End Function

        Friend Shared Function IsDelimiterChar(ByVal ch As Char) As Boolean

            If ch = SpaceChar OrElse ch = TabChar Then
                Return True
            Else
                Return False
            End If

        End Function

        ' 文字のコード (Shift_JIS) を返します。
        Friend Shared Function AscCode(ByVal ch As Char) As Int16

            ' Returns the Shift_JIS code of a character as a signed 16-bit value. One-byte
            ' characters give 0-255, and two-byte characters whose lead byte is 128 or more come
            ' out negative. For bytes &H82 and &HA0, the value is 256 * (130 - 256) + 160 =
            ' -32096, which equals &H82A0 read as a signed 16-bit number. NUL throws 77101, and
            ' any other byte count throws 77104.
            If ch = Char.MinValue Then
                Throw New WorkFrame.WorkFrameException("77101,Asc")
            End If

            Dim chars As Char()
            chars = New Char(0) {}
            chars(0) = ch

            Dim byteCount As Integer = ShiftJisEncoding.GetByteCount(chars)
            Dim bytes As Byte() = New Byte(byteCount) {}
            bytes = ShiftJisEncoding.GetBytes(chars)

            Dim code As Int16

            Select Case bytes.Length
                Case 1
                    code = bytes(0)
                Case 2
                    Dim value As Integer

                    ' 2バイト文字コードから Int16 に値を変換します。
                    If bytes(0) >= 128 Then
                        value = 256 * (bytes(0) - 256) + bytes(1)
                    Else
                        value = 256 * bytes(0) + bytes(1)
                    End If
                    code = CType(value, Int16)
                Case Else
                    Throw New WorkFrame.WorkFrameException("77104,Asc")
            End Select

            Return code

        End Function

        ' コード (Shift_JIS) から文字を返します。
        Friend Shared Function ChrCode(ByVal code As Integer) As Char

            ' Inverse of AscCode: accepts -32768 through 65535 and throws 77660 outside that
            ' range. Values 0-255 decode as one Shift_JIS byte, so ChrCode(0) yields the NUL used
            ' to pre-fill native buffers. Negative values are first shifted by 65536, so -32096
            ' becomes 33440 and splits into bytes 130 and 160, the pair AscCode produced.
            If code >= &H10000 OrElse code < Int16.MinValue Then
                Throw New WorkFrame.WorkFrameException("77660,Chr")
            End If

            If code >= 0 AndAlso code < 256 Then
                Dim bytes As Byte() = New Byte(0) {}
                bytes(0) = CType(code, Byte)
                Return ShiftJisEncoding.GetChars(bytes)(0)
            Else
                If code < 0 Then
                    code = code + &H10000
                End If
                Dim bytes As Byte() = New Byte(1) {}
                bytes(0) = CType(code \ 256, Byte)
                bytes(1) = CType(code Mod 256, Byte)
                Return ShiftJisEncoding.GetChars(bytes)(0)
            End If

        End Function

        ''' <summary>
        ''' Keeps the first length characters and returns the whole text when it is shorter, so
        ''' LeftText("abc", 5) is "abc". A negative length makes Substring throw, which is reported
        ''' as 77124 with the stack trace.
        ''' </summary>
        Friend Shared Function LeftText(ByVal text As String, ByVal length As Integer) As String

            If text Is Nothing Then
                Throw New WorkFrame.WorkFrameException("77121,Left")
            End If
            Try
                If text.Length > length Then
                    Return text.Substring(0, length)
                Else
                    Return text
                End If
            Catch ex As Exception
                Throw New WorkFrame.WorkFrameException("77124,Left (" + GetStackTrace(ex) + ")")
            End Try

        End Function

        ''' <summary>
        ''' Keeps the last length characters; "abcdef" with 2 gives "ef", and a text no longer than
        ''' length is returned whole.
        ''' </summary>
        Friend Shared Function RightText(ByVal text As String, ByVal length As Integer) As String

            If text Is Nothing Then
                Throw New WorkFrame.WorkFrameException("77131,Right")
            End If
            Try
                If text.Length > length Then
                    Return text.Substring(text.Length - length, length)
                Else
                    Return text
                End If
            Catch ex As Exception
                Throw New WorkFrame.WorkFrameException("77134,Right (" + GetStackTrace(ex) + ")")
            End Try

        End Function

        ''' <summary>
        ''' Returns the text from a 1-based start to the end: "abcdef" from 3 gives "cdef", and a
        ''' start past the end gives "". A start of 0 or less makes Substring throw, which is
        ''' reported as 77144.
        ''' </summary>
        Friend Shared Function MidText(ByVal text As String, ByVal start As Integer) As String

            If text Is Nothing Then
                Throw New WorkFrame.WorkFrameException("77141,Mid")
            End If
            Try
                If start > text.Length Then
                    Return String.Empty
                Else
                    Return text.Substring(start - 1)
                End If
            Catch ex As Exception
                Throw New WorkFrame.WorkFrameException("77144,Mid (" + GetStackTrace(ex) + ")")
            End Try

        End Function

        ''' <summary>
        ''' Returns a 1-based substring of at most length characters. "abcdef" with start 2 and
        ''' length 3 gives "bcd", and start 5 with length 10 gives just "ef" because the request
        ''' runs past the end. Start must be at least 1 and length at least 0.
        ''' </summary>
        Friend Shared Function MidText(ByVal text As String, ByVal start As Integer, ByVal length As Integer) As String

            If text Is Nothing Then
                Throw New WorkFrame.WorkFrameException("77151,Mid")
            ElseIf start <= 0 Then
                Throw New WorkFrame.WorkFrameException("77152,Mid")
            ElseIf length < 0 Then
                Throw New WorkFrame.WorkFrameException("77153,Mid")
            End If

            Try
                If start > text.Length Then
                    Return String.Empty
                ElseIf text.Length > start + length - 1 Then
                    Return text.Substring(start - 1, length)
                Else
                    Return text.Substring(start - 1)
                End If
            Catch ex As Exception
                Throw New WorkFrame.WorkFrameException("77157,Mid (" + GetStackTrace(ex) + ")")
            End Try

        End Function

        ''' <summary>
        ''' Builds a string of count copies of ch, for example the 300 NULs of the GetShortPath
        ''' buffer.
        ''' </summary>
        Friend Shared Function RepeatChar(ByVal ch As Char, ByVal count As Integer) As String
            Return New String(ch, count)
        End Function

        ''' <summary>
        ''' Returns the 1-based position of searchText, or 0 when it is absent.
        ''' String.IndexOf(String) compares with the current culture, and an empty searchText is
        ''' found at position 1.
        ''' </summary>
        Friend Shared Function InStrText(ByVal text As String, ByVal searchText As String) As Integer

            If text Is Nothing Then
                Throw New WorkFrame.WorkFrameException("77201,InStr")
            End If

            Try
                Return text.IndexOf(searchText) + 1
            Catch ex As Exception
                Throw New WorkFrame.WorkFrameException("77203,InStr (" + GetStackTrace(ex) + ")")
            End Try

        End Function

        ''' <summary>
        ''' Searches from a 1-based position: in "abcabc" from 3, "a" is found at zero-based 3, so 4
        ''' is returned. A start beyond the text length plus one makes IndexOf throw, which is
        ''' reported as 77214.
        ''' </summary>
        Friend Shared Function InStrFrom(ByVal start As Integer, ByVal text As String, ByVal searchText As String) As Integer

            If text Is Nothing Then
                Throw New WorkFrame.WorkFrameException("77211,InStrFrom")
            ElseIf start <= 0 Then
                Throw New WorkFrame.WorkFrameException("77212,InStrFrom")
            End If

            Try
                Return text.IndexOf(searchText, start - 1) + 1
            Catch ex As Exception
                Throw New WorkFrame.WorkFrameException("77214,InStrFrom (" + GetStackTrace(ex) + ")")
            End Try

        End Function

        ''' <summary>
        ''' Returns the 1-based position of the last occurrence of ch, or 0 when it does not occur.
        ''' </summary>
        Friend Shared Function InStrRevChar(ByVal text As String, ByVal ch As Char) As Integer

            Return text.LastIndexOf(ch) + 1

        End Function

        ''' <summary>
        ''' String.Trim removes all Unicode white space at both ends, including the full-width
        ''' space.
        ''' </summary>
        Friend Shared Function TrimText(ByVal text As String) As String

            If text Is Nothing Then
                Throw New WorkFrame.WorkFrameException("63350,Trim")
            End If
            Return text.Trim

        End Function

        Friend Shared Function TrimLeftText(ByVal text As String) As String

            If text Is Nothing Then
                Throw New WorkFrame.WorkFrameException("77261,TrimLeft")
            End If
            Return text.TrimStart()

        End Function

        ''' <summary>
        ''' Removes zeros from both ends, so "00120" gives "12".
        ''' </summary>
        Friend Shared Function TrimZeros(ByVal text As String) As String

            Return text.Trim("0"c)

        End Function

        ''' <summary>
        ''' Removes only leading zeros; "0012" gives "12", and "000" gives an empty string.
        ''' </summary>
        Friend Shared Function TrimLeadingZeros(ByVal text As String) As String

            Return text.TrimStart("0"c)

        End Function

        Friend Shared Function TrimRightText(ByVal text As String) As String

            If text Is Nothing Then
                Throw New WorkFrame.WorkFrameException("77271,TrimRight")
            End If
            Return text.TrimEnd()

        End Function

        Friend Shared Function TrimEquals(ByVal text As String) As String

            Return text.Trim("="c)

        End Function

        Friend Shared Function TrimHyphens(ByVal text As String) As String

            Return text.Trim("-"c)

        End Function

        ''' <summary>
        ''' Removes any of the given characters from both ends; with no characters passed,
        ''' String.Trim removes white space instead.
        ''' </summary>
        Friend Shared Function TrimChars(ByVal text As String, ParamArray trimCharacters As Char()) As String

            Return text.Trim(trimCharacters)

        End Function

        Friend Shared Function TrimRightHyphens(ByVal text As String) As String

            If text Is Nothing Then
                Throw New WorkFrame.WorkFrameException("77272,TrimRightHyphen")
            End If
            Return text.TrimEnd("-"c)

        End Function

        Friend Shared Function NormalizeSeparators(ByVal text As String) As String

            Return text.Replace("\"c, PathSeparatorChar)

        End Function

        ''' <summary>
        ''' 1-based character access. Empty or Nothing text throws 77171, a position past the end
        ''' returns NUL, and a position of 0 or less throws 77173 from CharAtHelper.
        ''' </summary>
        Friend Shared Function CharAt(ByVal text As String, ByVal position As Integer) As Char

            If text Is Nothing OrElse text.Length = 0 Then
                Throw New WorkFrame.WorkFrameException("77171,CharAt")
            End If

            Dim ch As Char = CharAtHelper(text, position - 1)
            Return ch

        End Function

        ''' <summary>
        ''' Zero-based and strict: any index outside 0 to Length - 1 throws 77177 instead of
        ''' returning NUL.
        ''' </summary>
        Friend Shared Function CharAtMap(ByVal text As String, ByVal index As Integer) As Char

            If text Is Nothing OrElse text.Length = 0 Then
                Throw New WorkFrame.WorkFrameException("77176,CharAtMap")
            ElseIf index < 0 OrElse index >= text.Length Then
                Throw New WorkFrame.WorkFrameException("77177,CharAtMap")
            End If

            Dim ch As Char = CharAtHelper(text, index)
            Return ch

        End Function

        ''' <summary>
        ''' Like CharAt, but an empty text is allowed and reads as NUL at every position.
        ''' </summary>
        Friend Shared Function CharAtCheckLess(ByVal text As String, ByVal position As Integer) As Char

            If text Is Nothing Then
                Throw New WorkFrame.WorkFrameException("77172,CharAtCheckLess")
            End If

            Dim ch As Char = CharAtHelper(text, position - 1)
            Return ch

        End Function

        ''' <summary>
        ''' Bounds rule shared by the CharAt family: a negative index throws 77173, and an index at
        ''' or past the end yields EmptyChar (NUL).
        ''' </summary>
        Private Shared Function CharAtHelper(ByVal text As String, ByVal index As Integer) As Char

            If index < 0 Then
                Throw New WorkFrame.WorkFrameException("77173,CharAtHelper")
            End If

            If index >= text.Length Then
                Return EmptyChar
            ElseIf index < text.Length Then
                Return text.Chars(index)
            Else
                Throw New WorkFrame.WorkFrameException("77175,CharAtHelper")
            End If

        End Function

        ''' <summary>
        ''' Returns the first character, or NUL for an empty text; Nothing throws 77181.
        ''' </summary>
        Friend Shared Function LeftChar(ByVal text As String) As Char

            If text Is Nothing Then
                Throw New WorkFrame.WorkFrameException("77181,LeftChar")
            End If

            If text.Length = 0 Then
                Return EmptyChar
            ElseIf 1 <= text.Length Then
                Return text.Chars(0)
            Else
                Throw New WorkFrame.WorkFrameException("77183,LeftChar")
            End If

        End Function

        ''' <summary>
        ''' Returns the last character. Unlike LeftChar, an empty text throws 77192; IsDateText and
        ''' ToDate avoid this by checking the length first.
        ''' </summary>
        Friend Shared Function RightChar(ByVal text As String) As Char

            If text Is Nothing Then
                Throw New WorkFrame.WorkFrameException("77191,RightChar")
            End If

            If text.Length = 0 Then
                Throw New WorkFrame.WorkFrameException("77192,RightChar")
            End If

            Dim ch As Char = text.Chars(text.Length - 1)
            Return ch

        End Function

        ''' <summary>
        ''' Negative days move backwards; a result outside the DateTime range throws
        ''' ArgumentOutOfRangeException.
        ''' </summary>
        Friend Shared Function AddDays(ByVal value As Date, ByVal days As Integer) As Date

            Dim result As Date = value.AddDays(days)
            Return result

        End Function

#End Region

#Region " 日時操作ライブラリ "

        ''' <summary>
        ''' English mode formats the time with a numeric month first, then replaces those two digits
        ''' with the abbreviated name from a new DateTimeFormatInfo, which has invariant English
        ''' month names; month 03 becomes "Mar". Japanese mode uses a fixed pattern with a Japanese
        ''' unit character after each field.
        ''' </summary>
        Friend Shared Function NowText() As String

            Dim dateTimeText As String

            If IsEnglish Then

                Dim formatText As String = "MM dd, yyyy HH:mm:ss.ff"
                Dim stamp As String = DateTime.Now.ToString(formatText)

                Dim formatInfo As New System.Globalization.DateTimeFormatInfo

                dateTimeText = formatInfo.AbbreviatedMonthNames(ToInteger(LeftText(stamp, 2)) - 1) + MidText(stamp, 3)
            Else
                Dim formatText As String = "yyyy年MM月dd日HH時mm分ss秒ff"
                dateTimeText = DateTime.Now.ToString(formatText)
            End If

            Return dateTimeText

        End Function

        ''' <summary>
        ''' Formats the current local time with a caller-supplied .NET pattern under the current
        ''' culture.
        ''' </summary>
        Friend Shared Function NowText(ByVal formatText As String) As String
            Return DateTime.Now.ToString(formatText)
        End Function

        Friend Shared Function TodayDate() As Date

            Return DateTime.Today

        End Function

        ''' <summary>
        ''' Unlike Visual Basic DateSerial, an out-of-range month or day, such as month 13, throws
        ''' ArgumentOutOfRangeException instead of rolling over.
        ''' </summary>
        Friend Shared Function DateSerialValue(ByVal yearValue As Integer, ByVal monthValue As Integer, ByVal dayValue As Integer) As Date

            Dim value As New Date(yearValue, monthValue, dayValue)

            Return value

        End Function

#End Region

#Region " データ型・計算ライブラリ "

        ''' <summary>
        ''' Visual Basic Timer returns seconds elapsed since midnight with a fractional part, so the
        ''' value restarts from 0 at midnight.
        ''' </summary>
        Friend Shared Function TimerSeconds() As Double

            Return Timer

        End Function

#End Region

#Region " ファイル制御ライブラリ "

        ' 指定したフォルダ内の全てのファイルを取得します。
        Friend Shared Function GetFilesIn(ByVal folderPath As String) As String()

            ' Returns the full paths of the files directly in the folder, without subfolders; the
            ' order of the entries is not guaranteed.
            Return Directory.GetFiles(folderPath)

        End Function

        ' 指定したフォルダ内の全てのフォルダを取得します。
        Friend Shared Function GetDirectoriesIn(ByVal folderPath As String) As String()

            ' Returns the full paths of the immediate subfolders only.
            Return Directory.GetDirectories(folderPath)

        End Function

        ' 指定したフォルダが存在するか確認します。
        Friend Shared Function DirectoryExists(ByVal folderPath As String) As Boolean

            Return Directory.Exists(folderPath)

        End Function

        ' 指定したフォルダを作成します。
        Friend Shared Function CreateDirectory(ByVal folderPath As String) As Boolean

            ' Directory.CreateDirectory creates any missing parent folders and accepts an existing
            ' folder; failures throw, so True is the only value ever returned.
            Directory.CreateDirectory(folderPath)
            Return True

        End Function

        ' 指定したパスが絶対パスであるかどうかを返します。
        Friend Shared Function IsPathRooted(ByVal filePath As String) As Boolean

            ' True for paths with a drive or a leading separator, such as "C:\x" or "\x"; "x\y"
            ' gives False.
            Return Path.IsPathRooted(filePath)

        End Function

        ''' <summary>
        ''' Copies the path character by character through the 1-based CharAt (hence index + 1) and
        ''' replaces the platform directory separator with "/"; on Windows, "a\b\c" becomes "a/b/c".
        ''' An empty path never enters the loop and gives an empty string.
        ''' </summary>
        Friend Shared Function ToSlashPath(ByVal filePath As String) As String

            Dim builder As New System.Text.StringBuilder

            For index As Integer = 0 To filePath.Length - 1
                Dim ch As Char = CharAt(filePath, index + 1)
                If ch = Path.DirectorySeparatorChar Then
                    builder.Append("/")
                Else
                    builder.Append(ch)
                End If
            Next

            Return builder.ToString

        End Function

        ''' <summary>
        ''' Reverse of ToSlashPath: each "/" becomes the platform directory separator, so "a/b"
        ''' becomes "a\b" on Windows.
        ''' </summary>
        Friend Shared Function ToBackslashPath(ByVal filePath As String) As String

            Dim builder As New System.Text.StringBuilder

            For index As Integer = 0 To filePath.Length - 1
                Dim ch As Char = CharAt(filePath, index + 1)
                If ch = "/"c Then
                    builder.Append(Path.DirectorySeparatorChar)
                Else
                    builder.Append(ch)
                End If
            Next

            Return builder.ToString

        End Function

#End Region

#Region " プロセス制御ライブラリ "

        ''' <summary>
        ''' Sets the current directory to the first two characters of the path, such as "D:" for
        ''' "D:\work\x".
        ''' </summary>
        Friend Shared Sub ChangeDrive(ByVal filePath As String)
            Directory.SetCurrentDirectory(LeftText(filePath, 2))
        End Sub

        Friend Shared Sub ChangeDirectory(ByVal folderPath As String)
            Directory.SetCurrentDirectory(folderPath)
        End Sub

        ''' <summary>
        ''' File.Exists returns False rather than throwing for a missing file, a folder, an invalid
        ''' path or Nothing.
        ''' </summary>
        Friend Shared Function FileExists(ByVal filePath As String) As Boolean
            Return File.Exists(filePath)
        End Function

        ''' <summary>
        ''' Starts the program with the given arguments and window style and returns its process id.
        ''' 0 means Process.Start returned Nothing because no new process was started. The Using
        ''' block disposes only the Process object, not the running program.
        ''' </summary>
        Friend Shared Function StartProcessId(ByVal fileName As String, ByVal arguments As String, ByVal windowStyle As DoplWindowStyle) As Integer
            Dim startInfo As New System.Diagnostics.ProcessStartInfo(fileName)
            startInfo.WindowStyle = CType(windowStyle, System.Diagnostics.ProcessWindowStyle)
            startInfo.Arguments = arguments

            Using started As System.Diagnostics.Process = System.Diagnostics.Process.Start(startInfo)
                If started Is Nothing Then
                    Return 0
                End If
                Return started.Id
            End Using
        End Function

        ''' <summary>
        ''' Returns the Process object itself, which may be Nothing; the caller owns it and disposes
        ''' it when done.
        ''' </summary>
        Friend Shared Function StartProcess(ByVal fileName As String, ByVal arguments As String, ByVal windowStyle As DoplWindowStyle) As System.Diagnostics.Process
            Dim startInfo As New System.Diagnostics.ProcessStartInfo(fileName)
            startInfo.WindowStyle = CType(windowStyle, System.Diagnostics.ProcessWindowStyle)
            startInfo.Arguments = arguments

            Dim started As System.Diagnostics.Process = System.Diagnostics.Process.Start(startInfo)

            Return started
        End Function

        ''' <summary>
        ''' Starts fileName and disposes the returned Process object at once; Using also accepts a
        ''' Nothing result.
        ''' </summary>
        Friend Shared Sub OpenWithShell(ByVal fileName As String)
            Using opened As System.Diagnostics.Process = System.Diagnostics.Process.Start(fileName)
            End Using
        End Sub

#End Region

#Region " 入力チェックライブラリ "

        ''' <summary>
        ''' Seven-character input gets a fast path for year-month forms. When the last character is
        ''' "-", "." or "/", characters 2-3 must be digits, character 4 a separator and characters
        ''' 5-6 a month from 01 to 12, as in "X12/04/". Otherwise characters 1-4 must be digits,
        ''' character 5 a separator and characters 6-7 the month, so "1234/05" gives True and
        ''' "1234/13" False. Text that fails these checks, and text of any other length, falls
        ''' through to IsDate followed by ToDate.
        ''' </summary>
        Friend Shared Function IsDateText(ByVal text As String) As Boolean

            If text Is Nothing Then
                Return False
            End If

            If text.Length = 7 Then

                Dim invalid As Boolean = False
                Dim monthText As String
                Dim separator As Char

                Select Case RightChar(text)
                    Case "-"c, "."c, "/"c
                        If IsDigitChar(CharAt(text, 2)) = False Then
                            invalid = True
                        ElseIf IsDigitChar(CharAt(text, 3)) = False Then
                            invalid = True
                        Else
                            separator = CharAt(text, 4)
                            If separator = "/"c OrElse separator = "-"c OrElse separator = "."c Then
                                monthText = MidText(text, 5, 2)
                                ' The month is compared as text, so "01" through "12" pass and
                                ' "00" or "13" fail.
                                Return (monthText.CompareTo("01") >= 0 AndAlso monthText.CompareTo("12") <= 0)
                            Else
                                invalid = True
                            End If
                        End If
                    Case Else
                        For index As Integer = 1 To 4
                            If IsDigitChar(CharAt(text, index)) = False Then
                                invalid = True
                            End If
                        Next
                        If invalid = False Then
                            separator = CharAt(text, 5)
                            If separator = "/"c OrElse separator = "-"c OrElse separator = "."c Then
                                monthText = MidText(text, 6, 2)
                                Return (monthText.CompareTo("01") >= 0 AndAlso monthText.CompareTo("12") <= 0)
                            Else
                                invalid = True
                            End If
                        End If
                End Select
            End If

            Try
                ' Both Visual Basic IsDate and ToDate must accept the text; an exception from
                ' ToDate is swallowed and gives False.
                If IsDate(text) Then
                    Dim value As DateTime = ToDate(text)
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                WriteTrace(ex.ToString)
                Return False
            End Try

        End Function

        ''' <summary>
        ''' The first character must pass IsLetterChar, and each later one must be a letter or digit
        ''' by Char.IsLetterOrDigit or pass IsLetterChar. "a1" gives True and "1a" False; "a_b" also
        ''' gives False, because an underscore in the 0-255 range is not a letter.
        ''' </summary>
        Friend Shared Function IsIdentifier(ByVal text As String) As Boolean

            If text Is Nothing OrElse text.Length = 0 Then
                Return False
            End If

            If Not IsLetterChar(LeftChar(text)) Then
                Return False
            End If

            For index As Integer = 2 To text.Length
                Dim ch As Char = CharAt(text, index)
                If Char.IsLetterOrDigit(ch) OrElse IsLetterChar(ch) Then
                    Continue For
                Else
                    Return False
                End If
            Next

            Return True

        End Function

        ''' <summary>
        ''' Up to code 255 only Char.IsLetter counts, so "é" is a letter and "_" or "1" is not.
        ''' Above 255 a character counts unless it is white space, a separator, punctuation, a
        ''' symbol, a decimal digit or a control character, so kanji, kana and combining marks all
        ''' count.
        ''' </summary>
        Friend Shared Function IsLetterChar(ByVal ch As Char) As Boolean

            Select Case AscW(ch)
                Case 0 To 255
                    If Char.IsLetter(ch) Then
                        Return True
                    Else
                        Return False
                    End If

                Case Else
                    If IsWhiteSpaceChar(ch) OrElse Char.IsSeparator(ch) OrElse Char.IsPunctuation(ch) OrElse _
                       Char.IsSymbol(ch) OrElse Char.IsDigit(ch) OrElse Char.IsControl(ch) Then
                        Return False
                    Else
                        Return True
                    End If

            End Select

        End Function

        ''' <summary>
        ''' ASCII digits only; full-width digits give False.
        ''' </summary>
        Friend Shared Function IsDigitChar(ByVal ch As Char) As Boolean

            Return "0"c <= ch AndAlso ch <= "9"c

        End Function

        Friend Shared Function IsAsciiLetter(ByVal ch As Char) As Boolean

            Return ("A"c <= ch AndAlso ch <= "Z"c) OrElse ("a"c <= ch AndAlso ch <= "z"c)

        End Function

        ''' <summary>
        ''' Matches a trimmed line that starts with a lower-case "#region " and contains one of the
        ''' designer phrases. The comparisons are case-sensitive, so a line written "#Region"
        ''' matches only after it has been lower-cased.
        ''' </summary>
        Friend Shared Function IsDesignerRegionStart(ByVal line As String) As Boolean

            If TrimText(line).StartsWith("#region ") Then
                If InStrText(line, "windows フォーム デザイナ") > 0 Then
                    Return True
                End If
                If InStrText(line, "windows form デザイナ") > 0 Then
                    Return True
                End If
                If InStrText(line, "windows form designer") > 0 Then
                    Return True
                End If
                If InStrText(line, "デザイナで生成されたコード") > 0 Then
                    Return True
                End If
            End If
            Return False

        End Function

        ''' <summary>
        ''' No trimming is done: the line must be exactly "#end region" or "#endregion", or one of
        ''' them followed by a space and more text, all in lower case.
        ''' </summary>
        Friend Shared Function IsEndRegion(ByVal line As String) As Boolean

            If line.Equals("#end region") OrElse line.StartsWith("#end region ") Then
                Return True
            ElseIf line.Equals("#endregion") OrElse line.StartsWith("#endregion ") Then
                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' Same lower-case "#region " test as IsDesignerRegionStart, with the upgrade-related
        ''' phrases.
        ''' </summary>
        Friend Shared Function IsUpgradeRegionStart(ByVal line As String) As Boolean

            If TrimText(line).StartsWith("#region ") Then

                If InStrText(line, "アップグレード ウィザード") > 0 Then
                    Return True
                End If
                If InStrText(line, "upgrade support") > 0 Then
                    Return True
                End If
            End If
            Return False

        End Function

        ''' <summary>
        ''' True only for a non-empty text of ASCII digits: "0123" passes, while "" and "12a" fail.
        ''' </summary>
        Friend Shared Function IsAllDigits(ByVal text As String) As Boolean

            Dim length As Integer = text.Length
            Dim position As Integer

            If length = 0 Then
                Return False
            Else
                position = 0
            End If

            While position < length
                position = position + 1
                If IsDigitChar(CharAt(text, position)) = False Then
                    Return False
                End If
            End While

            Return True

        End Function

#End Region

#Region " データ型変換ライブラリ "

        ''' <summary>
        ''' Completes year-month text before conversion. Seven characters ending in "-", "." or "/"
        ''' get "01" appended ("X12/04/" becomes "X12/04/01"), and other seven-character text gets
        ''' "/01" ("1234/05" becomes "1234/05/01"). Eight digits are split, so "12340506" becomes
        ''' "1234/05/06". CDate then parses the result with the current culture and throws
        ''' InvalidCastException when it cannot.
        ''' </summary>
        Friend Shared Function ToDate(ByVal text As String) As System.DateTime

            Dim dateText As String
            If text.Length = 7 Then
                Select Case RightChar(text)
                    Case "-"c, "."c, "/"c
                        dateText = text + "01"
                    Case Else
                        dateText = text + "/01"
                End Select
            Else
                dateText = text
            End If

            If dateText.Length = 8 AndAlso IsAllDigits(dateText) Then
                dateText = LeftText(dateText, 4) + _
                     "/" + MidText(dateText, 5, 2) + _
                     "/" + RightText(dateText, 2)
            End If
            Return CDate(dateText)

        End Function

        ''' <summary>
        ''' Gives upper-case hexadecimal without leading zeros: 255 gives "FF", and -1 gives the
        ''' two's-complement "FFFFFFFF".
        ''' </summary>
        Friend Shared Function ToHex(ByVal value As Integer) As String

            Return value.ToString("X")

        End Function

        ''' <summary>
        ''' Seconds of the current local time, 0 to 59.
        ''' </summary>
        Friend Shared Function CurrentSecond() As Integer

            Dim now As Date = DateTime.Now
            Dim second As Integer = ToInteger(now.ToString("ss"))
            Return second

        End Function

        Friend Shared Function ToText(ByVal value As Integer) As String
            Return value.ToString()
        End Function

        Friend Shared Function ToText(ByVal value As Long) As String
            Return value.ToString()
        End Function

        ''' <summary>
        ''' Returns fixed English words whatever the culture.
        ''' </summary>
        Friend Shared Function ToText(ByVal value As Boolean) As String
            Dim booleanText As String
            If value Then
                booleanText = "True"
            Else
                booleanText = "False"
            End If
            Dim result As String = booleanText
            Return result
        End Function

        ''' <summary>
        ''' Integer.Parse with the current culture accepts surrounding white space and a leading
        ''' sign. Empty text, other characters or values beyond the Integer range throw.
        ''' </summary>
        Friend Shared Function ToInteger(ByVal text As String) As Integer
            Return Integer.Parse(text)
        End Function

        ''' <summary>
        ''' Converts one digit character to its value, for example "7" to 7; a non-digit throws
        ''' FormatException.
        ''' </summary>
        Friend Shared Function ToInteger(ByVal digit As Char) As Integer
            Return Integer.Parse(CStr(digit))
        End Function

        Friend Shared Function ToLong(ByVal text As String) As Long
            Return Long.Parse(text)
        End Function

#End Region

#Region " WPF プラットフォームライブラリ "

        Friend Shared Sub AddMenuItem(ByVal menu As ContextMenu, ByVal item As MenuItem)

            menu.Items.Add(item)

        End Sub

        Friend Shared Sub AddMenuItem(ByVal menu As ContextMenu, ByVal separatorItem As Separator)

            menu.Items.Add(separatorItem)

        End Sub

        ' WPF では名前の無いコントロールもあります。
        Friend Shared Function GetControlName(ByVal target As Control) As String

            ' A control without a name yields an empty string instead of Nothing, so the result
            ' can be concatenated or compared directly.
            Dim name As String = target.Name
            If name Is Nothing Then
                Return String.Empty
            Else
                Return name
            End If

        End Function

        ''' <summary>
        ''' CByte throws OverflowException for any component outside 0-255, such as 256.
        ''' </summary>
        Friend Shared Function CreateBrush(ByVal red As Integer, ByVal green As Integer, ByVal blue As Integer) As SolidColorBrush

            Return New SolidColorBrush(Color.FromRgb(CByte(red), CByte(green), CByte(blue)))

        End Function

        Friend Shared Function GetBackground(ByVal target As Control) As Brush

            Return target.Background

        End Function

        Friend Shared Sub SetBackground(ByVal target As Control, ByVal background As Brush)

            target.Background = background

        End Sub

        Friend Shared Sub SetForeground(ByVal target As Control, ByVal foreground As Brush)

            target.Foreground = foreground

        End Sub

        ''' <summary>
        ''' Disabling an element also disables its children, because WPF derives IsEnabled from the
        ''' parent.
        ''' </summary>
        Friend Shared Sub SetEnabled(ByVal element As UIElement, ByVal enabled As Boolean)

            element.IsEnabled = enabled

        End Sub

        ''' <summary>
        ''' For a DispatcherTimer, True starts the timer and False stops it.
        ''' </summary>
        Friend Shared Sub SetEnabled(ByVal targetTimer As DispatcherTimer, ByVal enabled As Boolean)

            targetTimer.IsEnabled = enabled

        End Sub

        Friend Shared Function GetEnabled(ByVal element As UIElement) As Boolean

            Return element.IsEnabled

        End Function

        ''' <summary>
        ''' Acts only when the visual parent is a Panel: it finds the highest ZIndex among all the
        ''' panel's children, the target included, and gives the target one more. With children at
        ''' 0, 0 and 3, the target becomes 4, and calling again on the same target raises it to 5.
        ''' Any other parent leaves the order unchanged.
        ''' </summary>
        Friend Shared Sub BringToFront(ByVal target As Control)

            Dim parentObject As DependencyObject = VisualTreeHelper.GetParent(target)
            If TypeOf parentObject Is Panel Then
                Dim maxZIndex As Integer = Integer.MinValue
                Dim childCount As Integer = VisualTreeHelper.GetChildrenCount(parentObject)
                For index As Integer = 0 To childCount - 1
                    Dim child As DependencyObject = VisualTreeHelper.GetChild(parentObject, index)
                    Dim zIndex As Integer = CInt(child.GetValue(Panel.ZIndexProperty))
                    If maxZIndex < zIndex Then
                        maxZIndex = zIndex
                    End If
                Next
                target.SetValue(Panel.ZIndexProperty, maxZIndex + 1)
            End If

        End Sub

        ''' <summary>
        ''' Walks InputBindings in order and decides on the first KeyBinding it meets, returning
        ''' whether that binding's key and modifiers both equal the requested ones. A menu item with
        ''' no KeyBinding gives False.
        ''' </summary>
        Friend Shared Function HasKeyBinding(ByVal item As MenuItem, ByVal targetKey As Key, ByVal targetModifiers As ModifierKeys) As Boolean

            For index As Integer = 0 To item.InputBindings.Count - 1
                If TypeOf item.InputBindings(index) Is KeyBinding Then
                    Dim binding As KeyBinding = DirectCast(item.InputBindings(index), KeyBinding)
                    Return binding.Key = targetKey AndAlso binding.Modifiers = targetModifiers
                End If
            Next
            Return False

        End Function

        Friend Shared Sub CloseWindow(ByVal targetWindow As Window)

            targetWindow.Close()

        End Sub

        ''' <summary>
        ''' IsVisible is True only while the window is actually shown.
        ''' </summary>
        Friend Shared Function IsWindowVisible(ByVal targetWindow As Window) As Boolean

            Return targetWindow.IsVisible

        End Function

        ''' <summary>
        ''' IsVisible also becomes False when any ancestor is hidden or collapsed, not only when
        ''' this control is.
        ''' </summary>
        Friend Shared Function IsControlVisible(ByVal target As Control) As Boolean

            Return target.IsVisible

        End Function

        ''' <summary>
        ''' Hidden keeps the control's layout space, unlike Collapsed, so the surrounding layout
        ''' does not shift.
        ''' </summary>
        Friend Shared Sub SetVisible(ByVal target As Control, ByVal visible As Boolean)

            If visible Then
                target.Visibility = Visibility.Visible
            Else
                target.Visibility = Visibility.Hidden
            End If

        End Sub

        Friend Shared Sub SetWidth(ByVal target As Control, ByVal width As Double)

            target.Width = width

        End Sub

        Friend Shared Sub SetHeight(ByVal target As Control, ByVal height As Double)

            target.Height = height

        End Sub

#End Region

    End Class
End Namespace
