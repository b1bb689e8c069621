' Builds and wires the input controls of a form and moves input focus among them. ControlLoad
' takes a template TextBox, ComboBox, Label, CheckBox or RadioButton. For index 0 it reuses that
' control in place. For a higher index it builds a new control of the same type, copies the
' template's look and input settings, names it with the index and adds it to the template's Panel,
' then attaches the form's shared focus, key, text and mouse handlers. nr picks an item by
' absolute or relative index and, when that item passes a check, replays the same focus-gained and
' focus-lost handlers on it, while MakeCurrentItemComplete and n1 work on the same instance state:
' the item list, the flag fields and the color arrays.
Option Strict Off
Option Explicit On

Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Controls
Imports System.Windows.Input
Imports LansaTix.Data

Partial Public MustInherit Class FormPlatform
    Inherits DriverLocalOrOp

    '>>>>> 操作可能かどうかの設定

    '>>>>> コントロール前景/背景色
    ''' <summary>
    ''' Shadows hides the base class's BackColors, so code that reaches this form through a base
    ''' type reads the other array.
    ''' </summary>
    Public Shadows BackColors() As Brush    '背景色

    '>>>>> ボタンがクリックされたかどうかのフラグ

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Function ControlLoad(ByVal pm_form As Window, ByVal pm_control As Control, ByVal pm_Index As Integer) As Control
        孳("ControlLoad")
        瓲("ControlLoad")
        ' Each branch returns the control to use for pm_Index: the passed control itself when
        ' pm_Index is 0, otherwise a new sibling. A ListBox yields Nothing, and any type not
        ' tested here raises the 63005 WorkFrameException, so a caller gets either a control,
        ' Nothing or an exception.
        If TypeOf pm_control Is TextBox Then
            Dim l_base_ctl1 As TextBox, l_new_ctl1 As TextBox
            ' Index 0 keeps the designer-placed control: only its context menu is replaced and its
            ' text cleared, so its position, name and styling stay as declared.
            If pm_Index = 0 Then
                ' Option Strict Off lets this Control-to-TextBox assignment compile without a
                ' cast; the TypeOf test above guarantees the conversion succeeds.
                l_new_ctl1 = pm_control
                l_new_ctl1.ContextMenu = 蚋
                l_new_ctl1.Text = String.Empty
            Else
                l_base_ctl1 = pm_control
                ' For a higher index the template is left untouched and a fresh TextBox receives
                ' the template's font, size, IME, color, border, alignment and scroll settings one
                ' property at a time; properties not listed here, such as Style, keep the new
                ' control's defaults.
                l_new_ctl1 = New TextBox
                l_new_ctl1.FontFamily = l_base_ctl1.FontFamily
                l_new_ctl1.FontSize = l_base_ctl1.FontSize
                l_new_ctl1.FontStretch = l_base_ctl1.FontStretch
                l_new_ctl1.FontStyle = l_base_ctl1.FontStyle
                l_new_ctl1.FontWeight = l_base_ctl1.FontWeight
                l_new_ctl1.TextWrapping = l_base_ctl1.TextWrapping
                l_new_ctl1.Height = l_base_ctl1.Height
                l_new_ctl1.Width = l_base_ctl1.Width
                ' The IME settings are attached properties of InputMethod, so they are copied with
                ' GetValue and SetValue rather than plain property assignment; without them the
                ' copy would not open in the template's input mode.
                l_new_ctl1.SetValue(InputMethod.IsInputMethodEnabledProperty, l_base_ctl1.GetValue(InputMethod.IsInputMethodEnabledProperty))
                l_new_ctl1.SetValue(InputMethod.PreferredImeStateProperty, l_base_ctl1.GetValue(InputMethod.PreferredImeStateProperty))
                l_new_ctl1.SetValue(InputMethod.PreferredImeConversionModeProperty, l_base_ctl1.GetValue(InputMethod.PreferredImeConversionModeProperty))
                l_new_ctl1.SetValue(InputMethod.PreferredImeSentenceModeProperty, l_base_ctl1.GetValue(InputMethod.PreferredImeSentenceModeProperty))
                l_new_ctl1.Margin = l_base_ctl1.Margin
                l_new_ctl1.MaxLength = l_base_ctl1.MaxLength
                l_new_ctl1.Background = l_base_ctl1.Background
                l_new_ctl1.IsEnabled = l_base_ctl1.IsEnabled
                l_new_ctl1.Foreground = l_base_ctl1.Foreground
                l_new_ctl1.IsReadOnly = l_base_ctl1.IsReadOnly
                l_new_ctl1.Cursor = l_base_ctl1.Cursor
                l_new_ctl1.FlowDirection = l_base_ctl1.FlowDirection
                l_new_ctl1.AcceptsReturn = l_base_ctl1.AcceptsReturn
                l_new_ctl1.HorizontalContentAlignment = l_base_ctl1.HorizontalContentAlignment
                l_new_ctl1.VerticalContentAlignment = l_base_ctl1.VerticalContentAlignment
                l_new_ctl1.VerticalScrollBarVisibility = l_base_ctl1.VerticalScrollBarVisibility
                l_new_ctl1.HorizontalScrollBarVisibility = l_base_ctl1.HorizontalScrollBarVisibility

                l_new_ctl1.IsTabStop = l_base_ctl1.IsTabStop
                l_new_ctl1.ContextMenu = 蚋
                l_new_ctl1.Text = String.Empty
                l_new_ctl1.Visibility = l_base_ctl1.Visibility
                l_new_ctl1.BorderBrush = l_base_ctl1.BorderBrush
                l_new_ctl1.BorderThickness = l_base_ctl1.BorderThickness
                l_new_ctl1.HorizontalAlignment = l_base_ctl1.HorizontalAlignment
                l_new_ctl1.VerticalAlignment = l_base_ctl1.VerticalAlignment
                l_new_ctl1.TextAlignment = l_base_ctl1.TextAlignment
                l_new_ctl1.Padding = l_base_ctl1.Padding

                ' The copy is named from the template: a name ending in "_0" is handed to DOPL.磅
                ' with its length minus two and the result becomes the base, otherwise the whole
                ' name is the base. For a template named Amount and pm_Index 3 the copy becomes
                ' Amount_3.
                Dim str_control_name1 As String = l_base_ctl1.Name
                If str_control_name1.EndsWith("_0") Then
                    str_control_name1 = DOPL.磅(str_control_name1, str_control_name1.Length - 2)
                End If
                l_new_ctl1.Name = str_control_name1 & "_" & CStr(pm_Index)
                ' The template's parent must be a Panel, or the WorkFrameException below is raised
                ' after the copy has been built but before it is attached anywhere. Only a Canvas
                ' parent gets the template's Left and Top copied, so there the copy starts exactly
                ' over the template; in other panels the copy is placed by that panel's layout
                ' using the copied Margin and alignment.
                If TypeOf l_base_ctl1.Parent Is Panel Then
                    CType(l_base_ctl1.Parent, Panel).Children.Add(l_new_ctl1)
                    If TypeOf l_base_ctl1.Parent Is Canvas Then
                        l_new_ctl1.SetValue(Canvas.LeftProperty, l_base_ctl1.GetValue(Canvas.LeftProperty))
                        l_new_ctl1.SetValue(Canvas.TopProperty, l_base_ctl1.GetValue(Canvas.TopProperty))
                    End If
                Else
                    Throw New WorkFrameException("｢要素 '" & str_control_name1 & "' の親が Panel クラスになっていません (ControlLoad)｣")
                End If
            End If
            ' Both the reused and the new control get the same handler set, and these lines run on
            ' every call, so calling ControlLoad twice for the same index-0 control attaches every
            ' handler twice.
            AddHandler l_new_ctl1.GotKeyboardFocus, AddressOf 鼓
            ' EH_PreviewKeyDown and EH_KeyDown are both attached to PreviewKeyDown, in that order,
            ' so both see each key before the TextBox itself processes it.
            AddHandler l_new_ctl1.PreviewKeyDown, AddressOf EH_PreviewKeyDown
            AddHandler l_new_ctl1.PreviewKeyDown, AddressOf EH_KeyDown
            AddHandler l_new_ctl1.PreviewTextInput, AddressOf 伍
            AddHandler l_new_ctl1.LostKeyboardFocus, AddressOf 呉
            AddHandler l_new_ctl1.PreviewMouseDown, AddressOf 娯
            AddHandler l_new_ctl1.PreviewMouseUp, AddressOf 御
            AddHandler l_new_ctl1.PreviewMouseWheel, AddressOf 梧
            AddHandler l_new_ctl1.TextChanged, AddressOf 護
            AddHandler l_new_ctl1.ContextMenuOpening, AddressOf 枯
            ' These three handlers follow IME composition start, update and final input. The last
            ' uses the same routed event as PreviewTextInput, so 伍 and 鵠 both run for each
            ' committed input.
            TextCompositionManager.AddPreviewTextInputStartHandler(l_new_ctl1, AddressOf 穀)
            TextCompositionManager.AddPreviewTextInputUpdateHandler(l_new_ctl1, AddressOf 酷)
            TextCompositionManager.AddPreviewTextInputHandler(l_new_ctl1, AddressOf 鵠)
            Return l_new_ctl1
        ElseIf TypeOf pm_control Is ComboBox Then
            Dim l_base_ctl2 As ComboBox, l_new_ctl2 As ComboBox
            ' As with TextBox, index 0 reuses the control. The copy below also carries IsEditable,
            ' which decides at the end whether a text-change handler is wired.
            If pm_Index = 0 Then
                l_new_ctl2 = pm_control
                l_new_ctl2.ContextMenu = 蚋
                l_new_ctl2.Text = String.Empty
            Else
                l_base_ctl2 = pm_control
                l_new_ctl2 = New ComboBox

                l_new_ctl2.IsEditable = l_base_ctl2.IsEditable
                l_new_ctl2.FontFamily = l_base_ctl2.FontFamily
                l_new_ctl2.FontSize = l_base_ctl2.FontSize
                l_new_ctl2.FontStretch = l_base_ctl2.FontStretch
                l_new_ctl2.FontStyle = l_base_ctl2.FontStyle
                l_new_ctl2.FontWeight = l_base_ctl2.FontWeight
                l_new_ctl2.Height = l_base_ctl2.Height
                l_new_ctl2.Width = l_base_ctl2.Width
                l_new_ctl2.SetValue(InputMethod.IsInputMethodEnabledProperty, l_base_ctl2.GetValue(InputMethod.IsInputMethodEnabledProperty))
                l_new_ctl2.SetValue(InputMethod.PreferredImeStateProperty, l_base_ctl2.GetValue(InputMethod.PreferredImeStateProperty))
                l_new_ctl2.SetValue(InputMethod.PreferredImeConversionModeProperty, l_base_ctl2.GetValue(InputMethod.PreferredImeConversionModeProperty))
                l_new_ctl2.SetValue(InputMethod.PreferredImeSentenceModeProperty, l_base_ctl2.GetValue(InputMethod.PreferredImeSentenceModeProperty))
                l_new_ctl2.Margin = l_base_ctl2.Margin
                l_new_ctl2.Background = l_base_ctl2.Background
                l_new_ctl2.IsEnabled = l_base_ctl2.IsEnabled
                l_new_ctl2.Foreground = l_base_ctl2.Foreground
                l_new_ctl2.Cursor = l_base_ctl2.Cursor
                l_new_ctl2.FlowDirection = l_base_ctl2.FlowDirection
                l_new_ctl2.IsTabStop = l_base_ctl2.IsTabStop
                l_new_ctl2.ContextMenu = 蚋
                l_new_ctl2.Text = String.Empty
                l_new_ctl2.Visibility = l_base_ctl2.Visibility

                l_new_ctl2.HorizontalAlignment = l_base_ctl2.HorizontalAlignment
                l_new_ctl2.VerticalAlignment = l_base_ctl2.VerticalAlignment

                Dim str_control_name2 As String = l_base_ctl2.Name
                If str_control_name2.EndsWith("_0") Then
                    str_control_name2 = DOPL.磅(str_control_name2, str_control_name2.Length - 2)
                End If
                l_new_ctl2.Name = str_control_name2 & "_" & CStr(pm_Index)
                If TypeOf l_base_ctl2.Parent Is Panel Then
                    CType(l_base_ctl2.Parent, Panel).Children.Add(l_new_ctl2)
                    If TypeOf l_base_ctl2.Parent Is Canvas Then
                        l_new_ctl2.SetValue(Canvas.LeftProperty, l_base_ctl2.GetValue(Canvas.LeftProperty))
                        l_new_ctl2.SetValue(Canvas.TopProperty, l_base_ctl2.GetValue(Canvas.TopProperty))
                    End If
                Else
                    Throw New WorkFrameException("｢要素 '" & str_control_name2 & "' の親が Panel クラスになっていません (ControlLoad)｣")
                End If
            End If
            AddHandler l_new_ctl2.GotKeyboardFocus, AddressOf 鼓
            AddHandler l_new_ctl2.PreviewKeyDown, AddressOf EH_PreviewKeyDown
            AddHandler l_new_ctl2.PreviewKeyDown, AddressOf EH_KeyDown
            AddHandler l_new_ctl2.PreviewTextInput, AddressOf 伍
            AddHandler l_new_ctl2.LostKeyboardFocus, AddressOf 呉
            AddHandler l_new_ctl2.MouseMove, AddressOf 悟
            AddHandler l_new_ctl2.DropDownClosed, AddressOf 轟
            ' Only an editable ComboBox gets 護 for text changes, and it is attached to the object
            ' DOPL.閻 returns for the ComboBox, not to the ComboBox itself. A ComboBox gets no
            ' context-menu-opening, mouse-button or wheel handlers, but does get MouseMove and
            ' DropDownClosed.
            If l_new_ctl2.IsEditable Then
                AddHandler DOPL.閻(l_new_ctl2).TextChanged, AddressOf 護
            End If
            Return l_new_ctl2
        ElseIf TypeOf pm_control Is Label Then
            Dim l_base_ctl3 As Label, l_new_ctl3 As Label
            ' A Label only displays text: its Content is cleared, a copy is given no context menu,
            ' and no event handlers are attached on either path.
            If pm_Index = 0 Then
                l_new_ctl3 = pm_control
                l_new_ctl3.Content = String.Empty
            Else
                l_base_ctl3 = pm_control
                l_new_ctl3 = New Label

                l_new_ctl3.FontFamily = l_base_ctl3.FontFamily
                l_new_ctl3.FontSize = l_base_ctl3.FontSize
                l_new_ctl3.FontStretch = l_base_ctl3.FontStretch
                l_new_ctl3.FontStyle = l_base_ctl3.FontStyle
                l_new_ctl3.FontWeight = l_base_ctl3.FontWeight
                l_new_ctl3.Height = l_base_ctl3.Height
                l_new_ctl3.Width = l_base_ctl3.Width
                l_new_ctl3.Margin = l_base_ctl3.Margin
                l_new_ctl3.Background = l_base_ctl3.Background
                l_new_ctl3.BorderBrush = l_base_ctl3.BorderBrush
                l_new_ctl3.BorderThickness = l_base_ctl3.BorderThickness
                l_new_ctl3.IsEnabled = l_base_ctl3.IsEnabled
                l_new_ctl3.Foreground = l_base_ctl3.Foreground
                l_new_ctl3.Cursor = l_base_ctl3.Cursor
                l_new_ctl3.FlowDirection = l_base_ctl3.FlowDirection
                l_new_ctl3.IsTabStop = l_base_ctl3.IsTabStop
                l_new_ctl3.Content = String.Empty
                l_new_ctl3.Visibility = l_base_ctl3.Visibility

                Dim str_control_name3 As String = l_base_ctl3.Name
                If str_control_name3.EndsWith("_0") Then
                    str_control_name3 = DOPL.磅(str_control_name3, str_control_name3.Length - 2)
                End If
                l_new_ctl3.Name = str_control_name3 & "_" & CStr(pm_Index)

                l_new_ctl3.HorizontalContentAlignment = l_base_ctl3.HorizontalContentAlignment
                l_new_ctl3.VerticalContentAlignment = l_base_ctl3.VerticalContentAlignment
                l_new_ctl3.HorizontalAlignment = l_base_ctl3.HorizontalAlignment
                l_new_ctl3.VerticalAlignment = l_base_ctl3.VerticalAlignment

                If TypeOf l_base_ctl3.Parent Is Panel Then
                    CType(l_base_ctl3.Parent, Panel).Children.Add(l_new_ctl3)
                    If TypeOf l_base_ctl3.Parent Is Canvas Then
                        l_new_ctl3.SetValue(Canvas.LeftProperty, l_base_ctl3.GetValue(Canvas.LeftProperty))
                        l_new_ctl3.SetValue(Canvas.TopProperty, l_base_ctl3.GetValue(Canvas.TopProperty))
                    End If
                Else
                    Throw New WorkFrameException("｢要素 '" & str_control_name3 & "' の親が Panel クラスになっていません (ControlLoad)｣")
                End If
            End If
            Return l_new_ctl3
        ElseIf TypeOf pm_control Is CheckBox Then
            Dim l_base_ctl4 As CheckBox, l_new_ctl4 As CheckBox
            ' Content is cleared on both paths, so any caption set in the template is dropped.
            ' Unlike the other copies, a CheckBox copy also takes the template's Style, Padding
            ' and FocusVisualStyle.
            If pm_Index = 0 Then
                l_new_ctl4 = pm_control
                l_new_ctl4.ContextMenu = 蚋
                l_new_ctl4.Content = String.Empty
            Else
                l_base_ctl4 = pm_control
                l_new_ctl4 = New CheckBox
                l_new_ctl4.FontFamily = l_base_ctl4.FontFamily
                l_new_ctl4.FontSize = l_base_ctl4.FontSize
                l_new_ctl4.FontStretch = l_base_ctl4.FontStretch
                l_new_ctl4.FontStyle = l_base_ctl4.FontStyle
                l_new_ctl4.FontWeight = l_base_ctl4.FontWeight
                l_new_ctl4.Height = l_base_ctl4.Height
                l_new_ctl4.Width = l_base_ctl4.Width
                l_new_ctl4.Margin = l_base_ctl4.Margin
                l_new_ctl4.Background = l_base_ctl4.Background
                l_new_ctl4.IsEnabled = l_base_ctl4.IsEnabled
                l_new_ctl4.BorderBrush = l_base_ctl4.BorderBrush
                l_new_ctl4.BorderThickness = l_base_ctl4.BorderThickness
                l_new_ctl4.Foreground = l_base_ctl4.Foreground
                l_new_ctl4.Cursor = l_base_ctl4.Cursor
                l_new_ctl4.FlowDirection = l_base_ctl4.FlowDirection
                l_new_ctl4.IsTabStop = l_base_ctl4.IsTabStop
                l_new_ctl4.ContextMenu = 蚋
                l_new_ctl4.Content = String.Empty
                l_new_ctl4.Visibility = l_base_ctl4.Visibility

                l_new_ctl4.HorizontalAlignment = l_base_ctl4.HorizontalAlignment
                l_new_ctl4.VerticalAlignment = l_base_ctl4.VerticalAlignment
                l_new_ctl4.HorizontalContentAlignment = l_base_ctl4.HorizontalContentAlignment
                l_new_ctl4.VerticalContentAlignment = l_base_ctl4.VerticalContentAlignment
                l_new_ctl4.Style = l_base_ctl4.Style
                l_new_ctl4.Padding = l_base_ctl4.Padding
                l_new_ctl4.FocusVisualStyle = l_base_ctl4.FocusVisualStyle

                Dim str_control_name4 As String = l_base_ctl4.Name
                If str_control_name4.EndsWith("_0") Then
                    str_control_name4 = DOPL.磅(str_control_name4, str_control_name4.Length - 2)
                End If
                l_new_ctl4.Name = str_control_name4 & "_" & CStr(pm_Index)
                If TypeOf l_base_ctl4.Parent Is Panel Then
                    CType(l_base_ctl4.Parent, Panel).Children.Add(l_new_ctl4)
                    If TypeOf l_base_ctl4.Parent Is Canvas Then
                        l_new_ctl4.SetValue(Canvas.LeftProperty, l_base_ctl4.GetValue(Canvas.LeftProperty))
                        l_new_ctl4.SetValue(Canvas.TopProperty, l_base_ctl4.GetValue(Canvas.TopProperty))
                    End If
                Else
                    Throw New WorkFrameException("｢要素 '" & str_control_name4 & "' の親が Panel クラスになっていません (ControlLoad)｣")
                End If
            End If

            AddHandler l_new_ctl4.GotKeyboardFocus, AddressOf 鼓
            AddHandler l_new_ctl4.PreviewKeyDown, AddressOf EH_PreviewKeyDown
            AddHandler l_new_ctl4.PreviewKeyDown, AddressOf EH_KeyDown
            ' A CheckBox also gets PreviewKeyUp, and wheel input is caught on the bubbling
            ' MouseWheel rather than the preview event used for TextBox.
            AddHandler l_new_ctl4.PreviewKeyUp, AddressOf 午
            AddHandler l_new_ctl4.PreviewTextInput, AddressOf 伍
            AddHandler l_new_ctl4.LostKeyboardFocus, AddressOf 呉
            AddHandler l_new_ctl4.MouseWheel, AddressOf 梧

            ' Checked and Unchecked share one handler, so 胡 runs on every state change. Click goes
            ' to 菰 only when 癰 is True at the moment this control is loaded; later changes to 癰
            ' neither add nor remove it.
            AddHandler l_new_ctl4.Checked, AddressOf 胡
            AddHandler l_new_ctl4.Unchecked, AddressOf 胡
            If 癰 Then
                AddHandler l_new_ctl4.Click, AddressOf 菰
            End If
            Return l_new_ctl4
        ElseIf TypeOf pm_control Is ListBox Then
            ' A ListBox is recognised but gets no setup; the caller receives Nothing for any
            ' index.
            Return Nothing
        ElseIf TypeOf pm_control Is RadioButton Then
            Dim l_new_ctl5 As RadioButton
            ' Only index 0 is supported for a RadioButton: a higher index constructs a RadioButton
            ' and then raises the 63003 WorkFrameException, so nothing is added to the form.
            If pm_Index = 0 Then
                l_new_ctl5 = pm_control
                l_new_ctl5.ContextMenu = 蚋
            Else
                l_new_ctl5 = New RadioButton
                Throw New WorkFrameException("63003,ControlLoad")
            End If
            ' Click goes to 菰 unconditionally here, unlike CheckBox, and mouse buttons and wheel
            ' use bubbling events instead of the preview events used for TextBox.
            AddHandler l_new_ctl5.Click, AddressOf 菰
            AddHandler l_new_ctl5.GotKeyboardFocus, AddressOf 鼓
            AddHandler l_new_ctl5.PreviewKeyDown, AddressOf EH_PreviewKeyDown
            AddHandler l_new_ctl5.PreviewKeyDown, AddressOf EH_KeyDown
            AddHandler l_new_ctl5.PreviewTextInput, AddressOf 伍
            AddHandler l_new_ctl5.LostKeyboardFocus, AddressOf 呉
            AddHandler l_new_ctl5.MouseDown, AddressOf 娯
            AddHandler l_new_ctl5.MouseUp, AddressOf 御
            AddHandler l_new_ctl5.MouseWheel, AddressOf 梧
            Return l_new_ctl5
        Else
            Throw New WorkFrameException("63005,ControlLoad")
        End If
    End Function

    ''' <summary>
    ''' Moves the cursor to an item on a button-driven request. ButtonClick and 峇 are set before any
    ''' check, so they stay True even when the call returns early: when 姙 is set and DOPL.竊(myForm)
    ''' is False, or when the form is not Operable or is Prohibited.
    ''' </summary>
    Protected Sub nr(ByVal pm_ItemIndex As Integer, ByVal pm_Relative As Boolean)

        ButtonClick = True
        峇 = True
        If 姙 AndAlso Not DOPL.竊(myForm) Then : Exit Sub : End If
        If Not (Operable) OrElse Prohibited Then : Exit Sub : End If
        ' True adds an offset that depends on which index band pm_ItemIndex falls in; False uses
        ' the index as given.
        Select Case pm_Relative
            Case True
                Dim l_Offset As Integer = 0
                ' Indices below BodyTx and from TailTx up get offset 0. For BodyTx <= index <
                ' EBodyTx the offset is BodyN * (De - TopDe), applied only when BodyN > 0, De2 >=
                ' 0 and Tx < EBodyTx. The EBodyTx to TailTx band uses EBodyN * (De - TopEDe) under
                ' EBodyN > 0, De2 >= 0 and Tx >= EBodyTx. Example: BodyN 3, De 5 and TopDe 2 give
                ' offset 9, so item 10 in the first band resolves to item 19.
                If pm_ItemIndex < BodyTx Then
                    '処理なし(初期設定との整合性とるためこのIF入れておく)
                ElseIf pm_ItemIndex < EBodyTx Then
                    If BodyN > 0 Then
                        If De2 >= 0 AndAlso Tx < EBodyTx Then
                            l_Offset = BodyN * (De - TopDe)
                        Else
                            l_Offset = 0
                        End If
                    End If
                ElseIf pm_ItemIndex < TailTx Then
                    If EBodyN > 0 Then
                        If De2 >= 0 AndAlso Tx >= EBodyTx Then
                            l_Offset = EBodyN * (De - TopEDe)
                        Else
                            l_Offset = 0
                        End If
                    End If
                End If
                Dim l_i As Integer = pm_ItemIndex + l_Offset
                ' The result of 鍖 for the target picks the nb entry whose TypeA is passed with the
                ' index to 疽; only a True result moves the cursor.
                Dim l_De As Integer = 鍖(l_i)
                If 疽(nb(l_De).TypeA, l_i) Then
                    鐃 = l_i
                    痊 = False
                    ' On success 鐃 takes the target index, and 鼓 then 呉, the focus-gained and
                    ' focus-lost handlers ControlLoad attaches, are called directly on 鐺(l_i) with
                    ' Nothing as event data. 岾 is True only for the span of those two calls.
                    CursorDirection = 0
                    并 = True
                    岾 = True
                    鼓(鐺(l_i), Nothing)
                    呉(鐺(l_i), Nothing)
                    岾 = False
                Else
                    ' A rejected target beeps and calls SetCursor(0) instead of moving.
                    Beep()
                    SetCursor(0)
                    Exit Sub
                End If
            ' This branch repeats the True branch's steps without an offset, so a change to the
            ' move sequence has to be made in both branches.
            Case False
                Dim l_i As Integer = pm_ItemIndex
                Dim l_De As Integer = 鍖(l_i)
                If 疽(nb(l_De).TypeA, l_i) Then
                    鐃 = l_i
                    痊 = False
                    CursorDirection = 0
                    并 = True
                    岾 = True
                    鼓(鐺(l_i), Nothing)
                    呉(鐺(l_i), Nothing)
                    岾 = False
                Else
                    Beep()
                    SetCursor(0)
                    Exit Sub
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Completes the entry at Px. The value from nb(Px).踵() is read before 曼 is overwritten with 叟,
    ''' then handed with Px and False to 豢. 瘻 runs only when CheckCode is 0, and 甍 is raised around
    ''' that point and cleared afterwards either way.
    ''' </summary>
    Public Sub MakeCurrentItemComplete()
        Dim l_obj As Object

        瓲("MakeCurrentItemComplete")
        l_obj = nb(Px).踵()
        nb(Px).曼 = nb(Px).叟
        豢(Px, l_obj, False)

        甍 = True
        If CheckCode = 0 Then 瘻()
        甍 = False
    End Sub

    ''' <summary>
    ''' Sets myPath and MyBinPath from DOPL, fills the color arrays with shared DriverSuper brushes
    ''' and returns the string from DOPL.睾(). Entries 3 to 5 of 澂 share one brush and entries 6 to 8
    ''' share another; 澂(0) is not written here.
    ''' </summary>
    Protected Overrides Function n1() As String
        myPath = DOPL.睫()
        MyBinPath = DOPL.睨()

        '>>>>> 前景色配列の初期化
        澂(1) = DriverSuper.畫    'ProtectForeColor
        澂(2) = DriverSuper.畧    '半角文字
        澂(3) = DriverSuper.畤
        澂(4) = DriverSuper.畤    '半角(全角方向)文字
        澂(5) = DriverSuper.畤    '全角文字
        澂(6) = DriverSuper.畩    'Protect後景
        澂(7) = DriverSuper.畩    'Pads後景
        澂(8) = DriverSuper.畩    'Padk後景
        ' ForeColors(0) gets the same brush as 澂(6) to 澂(8). BackColors(0), written next, is the
        ' Shadows array declared in this class, not the base class's.
        ForeColors(0) = DriverSuper.畩    'その他
        '>>>>> 後景色配列の初期化
        BackColors(0) = DriverSuper.畆 'ProtectBackColor
        ' The brush stored in 崟 depends on 銛 at the moment n1 runs; changing 銛 later does not
        ' update it.
        If 銛 Then
            崟 = DriverSuper.畭    '数字背景色
        Else
            崟 = DriverSuper.畆    '数字背景色
        End If
        Dim str As String = DOPL.睾()
        Return str
    End Function

End Class
