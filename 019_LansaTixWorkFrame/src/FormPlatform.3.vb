' Sets up a WPF form for a driver class: it wires window, function-key, message-box and scroll-bar
' events, measures the body, extended-body and tail areas, works out how many detail rows fit, and
' moves the template row's copies down (or across in columns) to lay out the repeated rows. It
' then walks the visual tree to build a name-to-control table that RefItem reads. The event
' handlers share EventNest, which each saves, increments and restores, and the shared
' NeglectEventsFlag, which NeglectEvents raises while it pumps queued messages so that handlers
' return at once. Form_Activated does the first-time fill of the copied rows (heights, visibility,
' auto-enter) once, and Focus_Targ_Item and Focus_Targ_ItemC set and undo the highlight on the
' label and button tied to the current item.
Imports System.ComponentModel

Partial Public MustInherit Class FormPlatform
    Inherits DriverLocalOrOp

    ''' <summary>
    ''' Lays out the form before it is shown. It expects ControlS, the BodyTx/BodyN, EBodyTx/EBodyN
    ''' and TailTx/TailN ranges and the row limits MaxDsp/MaxEDsp to be filled in already.
    ''' WorkDirectory "現状" keeps the designed row positions; any other value is passed to the
    ''' line-spacing lookup. WidthLongestId and WidthLongestLb are the column offsets used when the
    ''' body or extended body is laid out in several columns.
    ''' </summary>
    Protected Sub ns(ByVal WorkDirectory As String, ByVal WidthLongestId As Integer, ByVal WidthLongestLb As Integer)
        Dim TopPos As Double
        Dim ArrayB As Double()
        Dim ArrayE As Double()
        Dim EHeightSmallest As Double
        Dim ScaledValue As Double
        Dim Row As Integer
        Dim k As Integer
        Dim ControlHeight As Double
        Dim TailTop As Double
        Dim HeightSmallest As Double
        Dim RowNo As Integer

        ' ●はじめに
        '   フォームのピクセル数を計算します。ボディ部に複数行が定義されている場合は、
        ' 各行のコントロールの位置を求めておきます。
        Form_Load_OK = False
        ' The form stays fully transparent while controls are moved, so the user never sees the
        ' layout being built.
        myForm.Opacity = 0
        Dim ControlsCSave As Integer = ControlsC

        ' イベントハンドラを登録する
        AddHandler myForm.Activated, AddressOf Form_Activated
        AddHandler myForm.Deactivated, AddressOf Form_Deactivated
        AddHandler myForm.Closed, AddressOf Form_Closed
        ' Closing is handled only when at least one of the three usage flags is set; with none set
        ' the window closes with no check.
        If LocalPieceUse OrElse OperationUse Then
            AddHandler myForm.Closing, AddressOf Form_Closing
        ElseIf LocalPieceAndOpUse Then
            AddHandler myForm.Closing, AddressOf Form_Closing
        End If
        If LocalPieceAndOpUse OrElse KeyOperationUse Then
            AddHandler myForm.PreviewKeyDown, AddressOf Form_PreviewKeyDown
        End If
        ' A Canvas layout marks the form as fixed-aspect and gets no SizeChanged handler, so
        ' Form_SizeChanged never runs for such forms.
        If TypeOf myForm.Content Is System.Windows.Controls.Canvas Then
            Fixed_Aspect = True
        Else
            Fixed_Aspect = False
            AddHandler myForm.SizeChanged, AddressOf Form_SizeChanged
        End If
        AddHandler myForm.StateChanged, AddressOf Form_StateChanged
        ' All twelve function-key buttons share one handler, so Button_Click has to tell them
        ' apart by sender.
        AddHandler ButtonF1.Click, AddressOf Button_Click
        AddHandler ButtonF2.Click, AddressOf Button_Click
        AddHandler ButtonF3.Click, AddressOf Button_Click
        AddHandler ButtonF4.Click, AddressOf Button_Click
        AddHandler ButtonF5.Click, AddressOf Button_Click
        AddHandler ButtonF6.Click, AddressOf Button_Click
        AddHandler ButtonF7.Click, AddressOf Button_Click
        AddHandler ButtonF8.Click, AddressOf Button_Click
        AddHandler ButtonF9.Click, AddressOf Button_Click
        AddHandler ButtonF10.Click, AddressOf Button_Click
        AddHandler ButtonF11.Click, AddressOf Button_Click
        AddHandler ButtonF12.Click, AddressOf Button_Click

        ' A Nothing message control is skipped. A TextBox gets text-box setup, label properties
        ' and focus/key/text handlers; any other control type gets label properties only.
        If VarMessageControl Is Nothing Then

        ElseIf TypeOf VarMessageControl Is System.Windows.Controls.TextBox Then
            Dim MessageTextBox As System.Windows.Controls.TextBox = CType(VarMessageControl, System.Windows.Controls.TextBox)
            SetupTextBox(MessageTextBox, True)
            SetLabelProperty(MessageTextBox, LabelPropertySource)
            AddHandler MessageTextBox.GotKeyboardFocus, AddressOf VarMessageControl_GotKeyboardFocus
            AddHandler MessageTextBox.KeyDown, AddressOf VarMessageControl_KeyDown
            AddHandler MessageTextBox.PreviewTextInput, AddressOf VarMessageControl_PreviewTextInput
        Else
            SetLabelProperty(VarMessageControl, LabelPropertySource)
        End If

        ' Same treatment as the message control, and the same three handlers are reused, so those
        ' handlers must cope with either control as sender.
        If VarMjEnableControl Is Nothing Then

        ElseIf TypeOf VarMjEnableControl Is System.Windows.Controls.TextBox Then
            Dim MjTextBox As System.Windows.Controls.TextBox = CType(VarMjEnableControl, System.Windows.Controls.TextBox)
            SetupTextBox(MjTextBox, True)
            SetLabelProperty(MjTextBox, LabelPropertySource)
            AddHandler MjTextBox.GotKeyboardFocus, AddressOf VarMessageControl_GotKeyboardFocus
            AddHandler MjTextBox.KeyDown, AddressOf VarMessageControl_KeyDown
            AddHandler MjTextBox.PreviewTextInput, AddressOf VarMessageControl_PreviewTextInput
        Else
            SetLabelProperty(VarMjEnableControl, LabelPropertySource)
        End If

        ' Builds an extra text box to park keyboard focus on: IME is turned off, its tab index is
        ' ControlsC (one past the last real control index), and it sits at 3200,3200, well away
        ' from the visible layout.
        myCursorRest = New System.Windows.Controls.TextBox

        DOPL.Job_Control_SetBackColor(myCursorRest, System.Windows.SystemColors.WindowBrush)

        myCursorRest.Cursor = System.Windows.Input.Cursors.IBeam
        DOPL.Job_Control_SetForeColor(myCursorRest, System.Windows.SystemColors.ControlTextBrush)
        myCursorRest.SetValue(System.Windows.Input.InputMethod.IsInputMethodEnabledProperty, False)
        SetZIndex(myCursorRest, 0)
        SetName(myCursorRest, "Tx_CursorRest")
        myCursorRest.FlowDirection = System.Windows.FlowDirection.LeftToRight
        Job_Control_SetSize(myCursorRest, 17, 27)
        DOPL.SetTabIndex(myCursorRest, ControlsC)
        Job_Control_SetText(myCursorRest, String.Empty)
        ' The parking box joins the visual tree only when there is at least one control and the
        ' first control's parent is a Panel; otherwise it is created and wired but never placed.
        If ControlS.Length > 0 Then
            If TypeOf ControlS(0).Parent Is System.Windows.Controls.Panel Then
                CType(ControlS(0).Parent, System.Windows.Controls.Panel).Children.Add(myCursorRest)
                DOPL.Job_Control_SetLocation(myCursorRest, 3200, 3200)
            End If
        End If
        AddHandler myCursorRest.GotKeyboardFocus, AddressOf CursorRest_GotKeyboardFocus
        AddHandler myCursorRest.LostKeyboardFocus, AddressOf CursorRest_LostKeyboardFocus
        AddHandler myCursorRest.PreviewKeyDown, AddressOf CursorRest_PreviewKeyDown
        AddHandler myCursorRest.PreviewTextInput, AddressOf CursorRest_PreviewTextInput
        ' Scroll handlers are attached only for areas that have controls, because the scroll bars
        ' may be Nothing or unused otherwise.
        If BodyN > 0 Then
            AddHandler myScrollBarB.Scroll, AddressOf ScrollBar_Scroll
        End If
        If EBodyN > 0 Then
            AddHandler myScrollBarE.Scroll, AddressOf ScrollBar_Scroll
        End If

        myTimer = New System.Windows.Threading.DispatcherTimer
        SetTimerInterval(myTimer, 1)
        AddHandler myTimer.Tick, AddressOf MyTimer_Tick

        Date_Control_Start = True

        If AppType.Equals("E") OrElse AppType.Equals("EU") Then
            Mode = 3
            If VarMjEnableControl IsNot Nothing Then
                Job_Control_SetText(VarMjEnableControl, "")
            End If
        ElseIf AppType.Equals("U") OrElse AppType.Equals("I") Then
            Mode = 1
            If VarMjEnableControl IsNot Nothing Then
                Job_Control_SetText(VarMjEnableControl, "")
            End If
        End If

        SetBackgroundImage()

        ' One slot per template-row control holds its original top (index BodyTx + n goes to slot
        ' n); the upper bound BodyN leaves one spare slot, and this also keeps the arrays valid
        ' when a count is zero.
        ReDim ArrayB(0 To BodyN)
        ReDim ArrayE(0 To EBodyN)

        ' ボディ部の先頭位置と最小の高さを求めます。
        BodyTop = DOPL.Job_Control_GetHeight(myForm)
        HeightSmallest = BodyTop
        If BodyN > 0 Then

            k = BodyTx
            While k < BodyTx + BodyN
                TopPos = Targ_Control_GetTop(k)
                If TopPos < BodyTop Then
                    BodyTop = TopPos
                End If
                ArrayB(k - BodyTx) = TopPos
                If HeightSmallest > Targ_Control_GetHeight(k) Then
                    HeightSmallest = Targ_Control_GetHeight(k)
                End If
                k += 1
            End While
        End If

        ' 拡張ボディ部の先頭位置と最小の高さを求めます。
        EBodyTop = DOPL.Job_Control_GetHeight(myForm)
        EHeightSmallest = EBodyTop
        If EBodyN > 0 Then

            k = EBodyTx
            While k < EBodyTx + EBodyN
                TopPos = Targ_Control_GetTop(k)
                If TopPos < EBodyTop Then
                    EBodyTop = TopPos
                End If
                ArrayE(k - EBodyTx) = TopPos
                If EHeightSmallest > Targ_Control_GetHeight(k) Then
                    EHeightSmallest = Targ_Control_GetHeight(k)
                End If
                k += 1
            End While
        End If

        ' テール部の先頭位置を求めます。
        TailTop = DOPL.Job_Control_GetHeight(myForm)
        If TailN > 0 AndAlso TailCancel Then

            k = TailTx
            While k < ControlsC
                If k >= 0 AndAlso TypeOf GetControlS(k) Is System.Windows.Controls.RadioButton Then

                Else
                    TopPos = Targ_Control_GetTop(k)
                    If TopPos < TailTop Then
                        TailTop = TopPos
                    End If
                End If
                k += 1
            End While
        End If

        '  ボディ部があるか調べます。無ければ、スクロールバーを非表示にします。
        If BodyN = 0 Then
            MaxDspC = -1
            PxDeEffective = BodyTx
            PxDeAreaN = 1
            If myScrollBarB IsNot Nothing Then
                DOPL.Job_Control_SetVisible(myScrollBarB, False)
            End If

        Else
            Dim Margin As Integer
            Dim BottomMax As Double = 0
            k = BodyTx
            Row = 0
            While k < BodyTx + BodyN
                ControlHeight = Targ_Control_GetHeight(k)

                ' ボディ部の位置を行間の設定を基にして設定します。
                If SizeFixed OrElse WorkDirectory.Equals("現状") Then
                    TopPos = ArrayB(Row)
                Else
                    Dim DecimalNumber As Integer
                    DecimalNumber = DOPL.Parameter_Linespace_SelectDecimalNumber(WorkDirectory)
                    If LocalPieceAndOpUse Then
                        ScaledValue = (DecimalNumber * CInt(System.Windows.SystemParameters.PrimaryScreenHeight)) \ 9000
                        TopPos = BodyTop + (ScaledValue - 1) * ((ArrayB(Row) - BodyTop + ScaledValue / 2) / ScaledValue)
                    Else
                        TopPos = BodyTop + (DecimalNumber - 1) * CInt((ArrayB(Row) - BodyTop + DecimalNumber / 2) / DecimalNumber)
                    End If

                    ' ArrayB is updated as well as the control, so the row-copy pass below spaces
                    ' the copies from the snapped top.
                    If TopPos <> ArrayB(Row) Then
                        ArrayB(Row) = TopPos
                        Targ_Control_SetTop(k, TopPos)
                    End If
                End If

                If TopPos + ControlHeight > BottomMax Then
                    BottomMax = TopPos + ControlHeight
                End If

                k = k + 1
                Row = Row + 1
            End While

            ' 行当りの高さを求めます。
            BodyRowHeight = BottomMax - BodyTop - 1
            If BodyRowHeight = 0 Then BodyRowHeight = 1

            ' 表示行数を求める。
            Margin = 2
            ' MaxDspC is the index of the last displayed row (row 0 is the template). Example:
            ' TailTop 400, BodyTop 100, row height 24 gives CInt(298 / 24) - 1 = 12 - 1 = 11, that
            ' is 12 rows, then capped at MaxDsp. With the scroll-bar option or column mode the
            ' configured MaxDsp is used as is.
            If (Not VarScrollBar) AndAlso BodyModeFix = 0 Then
                MaxDspC = CInt((TailTop - Margin - BodyTop) / BodyRowHeight) - 1
                If MaxDspC < 0 Then MaxDspC = -1
                If MaxDspC > MaxDsp Then MaxDspC = MaxDsp
            Else
                MaxDspC = MaxDsp
            End If

            ' In debug configuration a warning is shown when fewer rows fit than were configured.
            If DebugConfig Then
                If MaxDspC <> MaxDsp Then
                    Newmsgbox(myForm, DOPL.MyDir() & "フォーム " & MainFormObj & " に十分なスペースがないために､ ボディ部の明細行の一部を展開できません。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
                End If
            End If
            ' PxDeEffective is the control index just past the last displayed body row. Example:
            ' BodyTx 10, BodyN 3, MaxDspC 11 gives 10 + 3 × 12 = 46.
            PxDeEffective = BodyTx + (BodyN * (MaxDspC + 1))
            ' The scroll page size is one row smaller when TowardBodyDirection is set; a result of
            ' 0 is raised to 1 so the scroll bar keeps a non-empty range.
            If TowardBodyDirection Then
                PxDeAreaN = CShort(MaxDspC)
            Else
                PxDeAreaN = CShort(MaxDspC + 1)
            End If
            If PxDeAreaN = 0 Then PxDeAreaN = 1

            ' ボディ部のスクロールバーを設定します。
            TopPos = BodyTop
            DOPL.Job_Control_SetTop(myScrollBarB, TopPos)
            ControlHeight = BodyRowHeight * (MaxDspC + 1)
            If BodyModeFix = 0 Then
                DOPL.Job_Control_SetHeight(myScrollBarB, ControlHeight + 1)
            Else
                DOPL.Job_Control_SetHeight(myScrollBarB, ControlHeight / (BodyModeFix + 1) + 1)
            End If
            DOPL.Job_Control_SetEnabled(myScrollBarB, False)
            SetScrollMinimum(myScrollBarB, 0)
            SetScrollMaximum(myScrollBarB, PxDeAreaN - 1)
            SetScrollViewportSize(myScrollBarB, PxDeAreaN)
            myScrollBarB.SmallChange = 1
            If MaxDspC = MaxDe Then DOPL.Job_Control_SetVisible(myScrollBarB, False)

        End If

        '  拡張ボディ部の高さとフォームの高さを求めます。
        If EBodyN = 0 Then
            MaxEDspC = -1
            PxEDeEffective = EBodyTx
            PxEDeAreaN = 1
            If myScrollBarE IsNot Nothing Then
                DOPL.Job_Control_SetVisible(myScrollBarE, False)
            End If

        Else

            ' When the extended body is expanded at start its scroll bar is hidden here, and the
            ' scroll-bar setup further down is skipped.
            If InitialExpand AndAlso myScrollBarE IsNot Nothing Then
                DOPL.Job_Control_SetVisible(myScrollBarE, False)
            End If

            Dim EBottomMax As Double = 0
            k = EBodyTx
            Row = 0
            Dim Margin As Integer
            While k < EBodyTx + EBodyN
                ControlHeight = Targ_Control_GetHeight(k)

                ' 拡張ボディ部の位置を行間の設定を基にして設定します。
                If SizeFixed OrElse WorkDirectory.Equals("現状") Then
                    TopPos = ArrayE(Row)
                Else
                    Dim DecimalNumber As Integer
                    DecimalNumber = DOPL.Parameter_Linespace_SelectDecimalNumber(WorkDirectory)
                    If LocalPieceAndOpUse Then
                        ScaledValue = (DecimalNumber * CInt(System.Windows.SystemParameters.PrimaryScreenHeight)) \ 9000
                        TopPos = EBodyTop + (ScaledValue - 1) * ((ArrayE(Row) - EBodyTop + ScaledValue / 2) / ScaledValue)
                    Else
                        TopPos = EBodyTop + (DecimalNumber - 1) * CInt((ArrayE(Row) - EBodyTop + DecimalNumber / 2) / DecimalNumber)
                    End If

                    If TopPos <> ArrayE(Row) Then
                        ArrayE(Row) = TopPos
                        Targ_Control_SetTop(k, TopPos)
                    End If
                End If

                If TopPos + ControlHeight > EBottomMax Then
                    EBottomMax = TopPos + ControlHeight
                End If

                k = k + 1
                Row = Row + 1
            End While

            ' 行当りの高さを求めます。
            EBodyRowHeight = EBottomMax - EBodyTop - 1
            If EBodyRowHeight = 0 Then EBodyRowHeight = 1

            ' 表示行数を求める。
            Margin = 2
            If (Not EVarScrollBar) AndAlso EBodyModeFix = 0 Then
                ' Unlike the body version, the 1 is subtracted before CInt rounds, so the result
                ' is rounded from a fractional value.
                MaxEDspC = CInt((TailTop - Margin - EBodyTop) / EBodyRowHeight - 1)
                If MaxEDspC < 0 Then MaxEDspC = -1
                If MaxEDspC > MaxEDsp Then MaxEDspC = MaxEDsp
            Else
                MaxEDspC = MaxEDsp
            End If

            If DebugConfig Then
                If MaxEDspC <> MaxEDsp Then
                    Newmsgbox(myForm, DOPL.MyDir() & "フォーム " & MainFormObj & " に十分なスペースがないために､ 拡張ボディ部の明細行の一部を展開できません。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
                End If
            End If
            PxEDeEffective = EBodyTx + (EBodyN * (MaxEDspC + 1))
            If TowardBodyDirection Then
                PxEDeAreaN = CShort(MaxEDspC)
            Else
                PxEDeAreaN = CShort(MaxEDspC + 1)
            End If
            If PxEDeAreaN = 0 Then PxEDeAreaN = 1

            ' 拡張ボディ部のスクロールバーは、初期状態で展開しない設定の場合に設定します。
            If InitialExpand = False Then
                TopPos = EBodyTop
                DOPL.Job_Control_SetTop(myScrollBarE, TopPos)
                ControlHeight = EBodyRowHeight * (MaxEDspC + 1)
                If EBodyModeFix = 0 Then
                    DOPL.Job_Control_SetHeight(myScrollBarE, ControlHeight + 1)
                Else
                    DOPL.Job_Control_SetHeight(myScrollBarE, ControlHeight / (EBodyModeFix + 1) + 1)
                End If
                If MaxEDspC = MaxEDe Then
                    DOPL.Job_Control_SetVisible(myScrollBarE, False)
                End If

                DOPL.Job_Control_SetEnabled(myScrollBarE, False)
                SetScrollMinimum(myScrollBarE, 0)
                SetScrollMaximum(myScrollBarE, PxEDeAreaN - 1)
                SetScrollViewportSize(myScrollBarE, PxEDeAreaN)
                myScrollBarE.SmallChange = 1

            End If

        End If

        ' コントロールの表示を一旦切り替える
        ChangeVisibleControlsFromTo(0, ControlsC - 1, 1)

        ' The parking box and the enable control start disabled; the message TextBox is disabled
        ' and the status area cleared only when a message control exists.
        DOPL.Job_Control_SetEnabled(myCursorRest, False)
        DOPL.Job_Control_SetEnabled(VarMjEnableControl, False)
        If VarMessageControl IsNot Nothing Then
            If TypeOf VarMessageControl Is System.Windows.Controls.TextBox Then
                DOPL.Job_Control_SetEnabled(CType(VarMessageControl, System.Windows.Controls.TextBox), False)
            End If
            StatusClear(DriverSuper.STATUSCLEAR_AllClear)
        End If

        ' ボディ部の明細行を配置します。
        If BodyN > 0 AndAlso BodyModeFix = 0 Then
            ' RowCount is how many smallest-height units the row spans, with +9 to round up.
            ' Example: row height 23 and smallest height 12 gives CInt(32 / 12) = 3, and SizeFixed
            ' then sets the row height to 11 × 3 + 1 = 34.
            Dim RowCount As Integer = CInt((BodyRowHeight + 9) / HeightSmallest)
            If SizeFixed Then BodyRowHeight = (HeightSmallest - 1) * RowCount + 1

            For RowNo = 1 To MaxDspC
                For Row = 0 To BodyN - 1
                    If SizeFixed Then
                        k = BodyTx + (BodyN * RowNo) + Row

                        ' With SizeFixed the template control's offset inside the row is snapped
                        ' to whole smallest heights. Example: offset 13 and smallest 12 gives
                        ' CInt(22 / 12) = 2, so GyoKake is BodyTop + 24; an offset that rounds to
                        ' 0 units stays at BodyTop.
                        Dim GyoKakeTemp As Integer = CInt((ArrayB(Row) - BodyTop + 9) / HeightSmallest)
                        Dim HeightVol As Double
                        Dim HeightTotalVol As Integer
                        Dim HeightTotal2 As Double
                        Dim GyoKake As Double
                        If GyoKakeTemp = 0 Then
                            GyoKake = BodyTop
                        Else
                            GyoKake = BodyTop + GyoKakeTemp * HeightSmallest
                        End If

                        Targ_Control_SetTop(k, GyoKake + (BodyRowHeight - 1) * RowNo)
                        ' The copy's height is also snapped to whole units plus one pixel.
                        ' Example: template height 23, smallest 12 gives 3 units, so 36 + 1 = 37;
                        ' a control that rounds to 0 units gets height 0.
                        HeightVol = Targ_Control_GetHeight(Row + BodyTx)
                        HeightTotalVol = CInt((HeightVol + 9) / HeightSmallest)
                        HeightTotal2 = HeightTotalVol * HeightSmallest
                        If HeightTotalVol = 0 Then
                            HeightTotal2 = 0
                        Else
                            HeightTotal2 = HeightTotal2 + 1
                        End If

                        Targ_Control_SetHeight(k, HeightTotal2)
                    Else
                        k = BodyTx + (BodyN * RowNo) + Row
                        ' Without SizeFixed the copy keeps the template's top plus whole row
                        ' heights.
                        Targ_Control_SetTop(k, ArrayB(Row) + (BodyRowHeight * RowNo))
                    End If
                Next Row
            Next RowNo

        ElseIf BodyN > 0 AndAlso BodyModeFix > 0 Then
            For Col As Integer = 0 To BodyModeFix

                Dim StartRow As Integer = 0
                If Col = 0 Then
                    StartRow = 1
                End If

                For RowNo = StartRow To (MaxDspC + 1) \ (BodyModeFix + 1) - 1
                    For Row = 0 To BodyN - 1
                        k = BodyTx + (BodyN * (RowNo + ((MaxDspC + 1) \ (BodyModeFix + 1)) * Col) + Row)
                        Targ_Control_SetTop(k, ArrayB(Row) + (BodyRowHeight * RowNo))
                        ' Each column is shifted right by the longest-id width per column index,
                        ' scaled by screen width / 800 when LocalPieceAndOpUse is set; the shift
                        ' is added to the control's current left.
                        If LocalPieceAndOpUse Then
                            ScaledValue = (WidthLongestId * CInt(System.Windows.SystemParameters.PrimaryScreenWidth)) \ 800
                            Targ_Control_SetLeft(k, Targ_Control_GetLeft(k) + (ScaledValue * Col))
                        Else
                            Targ_Control_SetLeft(k, Targ_Control_GetLeft(k) + (WidthLongestId * Col))
                        End If
                    Next Row
                Next RowNo
            Next Col
        End If

        ' 拡張ボディ部の明細行を配置します。
        If EBodyN > 0 AndAlso EBodyModeFix = 0 Then

            Dim ERowCount As Integer = CInt((EBodyRowHeight + 9) / EHeightSmallest)
            If SizeFixed Then EBodyRowHeight = EHeightSmallest * ERowCount + 1

            For ERowNo As Integer = 1 To MaxEDspC
                For Row = 0 To EBodyN - 1
                    If SizeFixed Then
                        k = EBodyTx + (EBodyN * ERowNo) + Row
                        Targ_Control_SetTop(k, ArrayE(Row) + (EBodyRowHeight * ERowNo))
                    Else
                        k = EBodyTx + (EBodyN * ERowNo) + Row
                        Targ_Control_SetTop(k, ArrayE(Row) + (EBodyRowHeight * ERowNo))
                    End If
                Next Row
            Next ERowNo
        ElseIf EBodyN > 0 AndAlso EBodyModeFix > 0 Then
            For ECol As Integer = 0 To EBodyModeFix

                Dim EStartRow As Integer = 0
                If ECol = 0 Then
                    EStartRow = 1
                End If

                For ERowNo As Integer = EStartRow To (MaxEDspC + 1) \ (EBodyModeFix + 1) - 1
                    For Row = 0 To EBodyN - 1
                        k = EBodyTx + (EBodyN * (ERowNo + ((MaxEDspC + 1) \ (EBodyModeFix + 1)) * ECol) + Row)
                        Targ_Control_SetTop(k, ArrayE(Row) + (EBodyRowHeight * ERowNo))
                        If LocalPieceAndOpUse Then
                            ScaledValue = (WidthLongestLb * CInt(System.Windows.SystemParameters.PrimaryScreenWidth)) \ 800
                            Targ_Control_SetLeft(k, Targ_Control_GetLeft(k) + (ScaledValue * ECol))
                        Else
                            Targ_Control_SetLeft(k, Targ_Control_GetLeft(k) + (WidthLongestLb * ECol))
                        End If
                    Next Row
                Next ERowNo
            Next ECol
        End If


        ' Only LocalPieceAndOpUse forms get the yellow entry in BackColors(9), the profile checks
        ' and the saved-size logic below.
        If LocalPieceAndOpUse Then
            BackColors(9) = System.Windows.Media.Brushes.Yellow

            ' Characters 0 and 4 of Parameter_VER gate a profile read. The blank strings of 10 and
            ' 15 characters are buffers handed to Get_Profile, and Launch_SmallHeight is set to 1
            ' after a successful read, so later forms skip it.
            If DOPL.GetFirstChar(Parameter_VER) = "1"c AndAlso
                DOPL.GetCharAt(Parameter_VER, 4) = "1"c AndAlso
                ForAi21.Launch_SmallHeight = 0 Then
                ForAi21.G_SystemMessage = DOPL.RepeatChar(" "c, 10)
                ForAi21.G_KeyName = DOPL.RepeatChar(" "c, 15)
                ForAi21.RetValNum = ForAi21.Get_Profile(ForAi21.G_SystemMessage, ForAi21.G_KeyName)
                ForAi21.Check_Get_Profile_ReturnCode(ForAi21.RetValNum, ForAi21.G_SystemMessage)
                If ForAi21.RetValNum = 0 Then
                    ForAi21.Launch_SmallHeight = 1
                End If
            End If

            ' フォームの最初のサイズを保存
            FormWidth = DOPL.Job_Control_GetWidth(myForm)
            FormHeight = DOPL.Job_Control_GetHeight(myForm)

            ' フォームの記憶サイズを復元する
            If DOPL.GetFirstChar(Parameter_VER) = "1"c AndAlso DOPL.GetCharAt(Parameter_VER, 5) = "1"c Then
                If ForAi21.SavedFormName Is Nothing OrElse DOPL.TrimString(ForAi21.SavedFormName).Length = 0 Then
                    ForAi21.Return_Value = ForAi21.Get_Profile_Section()
                    ForAi21.G_SystemMessage = DOPL.RepeatChar(" "c, 10)
                    ForAi21.RetValNum = ForAi21.Get_Window_Profile(ForAi21.G_SystemMessage, ForAi21.Return_Value, ForAi21.buf_x, ForAi21.buf_y, ForAi21.buf_w, ForAi21.buf_h)
                    ForAi21.Check_Get_Profile_ReturnCode(ForAi21.RetValNum, ForAi21.G_SystemMessage)
                    If ForAi21.RetValNum = 0 Then
                        ForAi21.SavedFormName = MainForm
                        DOPL.Job_Control_SetLocation(myForm, ForAi21.buf_x, ForAi21.buf_y)
                        Job_Control_SetSize(myForm, ForAi21.buf_w, ForAi21.buf_h)
                    End If
                End If
            End If

            If DOPL.GetCharAt(Parameter_VER, 7) = "1"c Then
            End If

        End If

        ' 補助コントロール
        CtrlObjTable = New DOPL.HashWrapper()
        CtrlCreateTable(myForm.Content)
    End Sub

    ''' <summary>
    ''' Walks the element tree from ContainerC. In a Panel, each named FrameworkElement child is
    ''' registered under its Name and then searched in turn. A Border registers itself when named
    ''' and continues into its single Child. Any other container type ends the walk on that branch,
    ''' so controls inside it are not registered.
    ''' </summary>
    Private Sub CtrlCreateTable(ByVal ContainerC As Object)
        Dim ContainerP As System.Windows.Controls.Panel
        Dim AControl As System.Windows.UIElement
        Dim Cf As System.Windows.FrameworkElement
        Dim Cb As System.Windows.Controls.Border
        If TypeOf ContainerC Is System.Windows.Controls.Panel Then
            ContainerP = CType(ContainerC, System.Windows.Controls.Panel)
            For Each AControl In ContainerP.Children
                ' 名前を持っていないと用を成しません。
                If TypeOf AControl Is System.Windows.FrameworkElement Then
                    Cf = CType(AControl, System.Windows.FrameworkElement)
                    If Cf.Name IsNot Nothing AndAlso Cf.Name.Length > 0 Then
                        CtrlObjTable.Add(Cf.Name, AControl)
                    End If
                    CtrlCreateTable(AControl)
                End If
            Next AControl
        ElseIf TypeOf ContainerC Is System.Windows.Controls.Border Then
            Cb = CType(ContainerC, System.Windows.Controls.Border)
            If Cb.Name IsNot Nothing AndAlso Cb.Name.Length > 0 Then
                CtrlObjTable.Add(Cb.Name, Cb)
            End If
            CtrlCreateTable(Cb.Child)
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing both before the table has been built and when the name has no entry.
    ''' </summary>
    Friend Function RefItem(ByVal name As String) As Object
        Dim WorkC As Object
        If CtrlObjTable Is Nothing Then
            Return Nothing
        Else
            WorkC = CtrlObjTable.GetItem(name)
            If WorkC Is Nothing Then
                Return Nothing
            Else
                Return WorkC
            End If
        End If
    End Function

    ''' <summary>
    ''' The flag is raised only while DoEvents pumps pending messages, so handlers that check it
    ''' return early for events delivered during the pump. Because the flag is Shared, this affects
    ''' every form.
    ''' </summary>
    Public Shared Sub NeglectEvents()
        NeglectEventsFlag = True
        DOPL.DoEvents()
        NeglectEventsFlag = False
    End Sub

    ''' <summary>
    ''' Option characters 46, 40 and 47 pick the path: "C" runs the CU numbered entry points, but
    ''' only with RunOptionLocalPiece, and "L" runs the operator routines. The second block runs
    ''' only while the form is not yet shown.
    ''' </summary>
    Private Sub Form_ContentRendered(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Int0 As Integer

        If NeglectEventsFlag Then
            Exit Sub
        End If
        ' EventNest is saved before the increment and restored after the Try, so the nesting level
        ' comes back to its old value even when the handler throws, because the Catch swallows the
        ' exception.
        Int0 = EventNest
        EventNest = EventNest + 1
        Try

            Dim Work0 As Char
            Work0 = DOPL.GetOptionChar(ZZZArray, 46)
            If RunOptionLocalPiece AndAlso Work0 = "C"c Then
                CUWithVisible(5100, DOPL.Job_Control_IsShown(myForm))
            ElseIf Work0 = "L"c Then
                Form_Activated_0(DOPL.Job_Control_IsShown(myForm))
            Else
                WorkBool = True
            End If

            If Not DOPL.Job_Control_IsShown(myForm) Then
                Dim Work1 As Char = DOPL.GetOptionChar(ZZZArray, 40)
                If RunOptionLocalPiece AndAlso Work1 = "C"c Then
                    CU(5200)
                ElseIf Work1 = "L"c Then
                    CallOperatorTemplates()
                End If
                Dim Work2 As Char = DOPL.GetOptionChar(ZZZArray, 47)
                If Work2 = "L"c Then
                    Processing()
                End If
            End If
        Catch ex As Exception
            ZZZException(ex)
        End Try

        RestoreEventNest(Int0)
    End Sub


    ''' <summary>
    ''' Remembers which control index was current when the form lost activation, or -1 when Tx is
    ''' out of range or the sender is not a Control.
    ''' </summary>
    Private Sub Form_Deactivated(ByVal sender As Object, ByVal e As System.EventArgs)
        If TypeOf sender Is System.Windows.Controls.Control Then
            If Tx >= 0 AndAlso Tx < ControlsC Then
                NP_Form_DeActive = Tx
            Else
                NP_Form_DeActive = -1
            End If
        Else
            NP_Form_DeActive = -1
        End If
    End Sub

    Private Sub Form_Activated(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Int0 As Integer

        If NeglectEventsFlag Then
            Exit Sub
        End If
        Int0 = EventNest
        EventNest = EventNest + 1
        Try
            Dim Work0 As Char
            ' The first activation copies the template row's height and visibility to every
            ' displayed copy of the body and extended body; later activations skip this.
            If Not ActivatedOnce Then
                ActivatedOnce = True

                ' ボディの部品を満たす
                Dim Col As Integer, RowNo As Integer
                If BodyN > 0 Then
                    For RowNo = 1 To MaxDspC
                        For Col = 0 To BodyN - 1
                            Dim WorkInt As Integer = BodyTx + (BodyN * RowNo) + Col
                            Targ_Control_SetHeight(WorkInt, Targ_Control_GetHeight(BodyTx + Col))
                            Targ_Control_SetVisible(WorkInt, Targ_Control_IsVisible(BodyTx + Col))
                        Next Col
                    Next RowNo
                End If

                If EBodyN > 0 Then
                    For RowNo = 1 To MaxEDspC
                        For Col = 0 To EBodyN - 1
                            Dim WorkInt As Integer = EBodyTx + (EBodyN * RowNo) + Col
                            Targ_Control_SetHeight(WorkInt, Targ_Control_GetHeight(EBodyTx + Col))
                            Targ_Control_SetVisible(WorkInt, Targ_Control_IsVisible(EBodyTx + Col))
                        Next Col
                    Next RowNo
                End If

                If LocalPieceAndOpUse Then
                    Dim WorkInt3 As Integer = 0
                    While WorkInt3 < ControlsC
                        Col = VariableNumberGet(WorkInt3)
                        ' Visible controls get flag bits 768 set; hidden ones are masked with
                        ' 64767, which is 65535 - 768, so exactly those two bits are cleared.
                        If Targ_Control_IsVisible(WorkInt3) Then
                            Ptr2Ctrl(Col).SetFlagBits(768)
                        Else
                            Ptr2Ctrl(Col).MaskFlagBits(64767)
                        End If
                        WorkInt3 = WorkInt3 + 1
                    End While

                    ' AutoEnter is copied from the template row using the BodyPx/BodyV indexing
                    ' and MaxDe, so it covers every configured row, not only the displayed ones.
                    If BodyN > 0 Then
                        For RowNo = 1 To MaxDe
                            For Col = 0 To BodyV - 1
                                WorkInt3 = BodyPx + (BodyV * RowNo) + Col
                                Ptr2Ctrl(WorkInt3).AutoEnter = Ptr2Ctrl(BodyPx + Col).AutoEnter
                            Next Col
                        Next RowNo
                    End If

                    If EBodyN > 0 Then
                        For RowNo = 1 To MaxEDe
                            For Col = 0 To EBodyV - 1
                                WorkInt3 = EBodyPx + (EBodyV * RowNo) + Col
                                Ptr2Ctrl(WorkInt3).AutoEnter = Ptr2Ctrl(EBodyPx + Col).AutoEnter
                            Next Col
                        Next RowNo
                    End If

                End If

            ElseIf Tx >= 0 AndAlso Tx < ControlsC Then
                If Tx = NP_Form_DeActive Then

                End If
            End If

            ' オペレーション定義処理への分岐
            Work0 = DOPL.GetOptionChar(ZZZArray, 43)
            If RunOptionLocalPiece AndAlso Work0 = "C"c Then
                CU(5000)
            ElseIf Work0 = "L"c Then
                CallMainOperators()
            Else
                WorkBool = True
            End If

            'Tx 初期化
            If Initialize Then
                Initialize = False
                RepIdxReset()
            End If

            'Tx 前回の回復操作
            If ActivatedCursorPosition >= 0 Then
                SetTx(ActivatedCursorPosition)
                ActivatedCursorPosition = -1
            End If

            ' If the current control is a ComboBox whose list is open, the saved selection and the
            ' NP_ComboSAF value are applied again after reactivation.
            If Tx >= 0 AndAlso Tx < ControlsC Then
                If TypeOf ControlS(Tx) Is System.Windows.Controls.ComboBox Then
                    Dim CBX As System.Windows.Controls.ComboBox = CType(ControlS(Tx), System.Windows.Controls.ComboBox)
                    If DOPL.Job_Control_IsDropDown(CBX) Then
                        Targ_Control_SetSelected(Tx, NP_ActiveCombo)
                        Targ_Control_SAF(Tx, NP_ComboSAF)
                    End If
                End If
            End If

        Catch ex As Exception
            ZZZException(ex)
        End Try

        RestoreEventNest(Int0)
    End Sub


    ''' <summary>
    ''' CloseCode 11 marks this close path; when StartHelper_flag is set the flag is cleared and the
    ''' help action runs instead.
    ''' </summary>
    Private Sub Form_Closed(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not StartHelper_flag Then
            CloseCode = 11
            謌(Nothing, True)
        Else
            StartHelper_flag = False
            Button_HelpF9Clicked()
        End If
    End Sub

    ''' <summary>
    ''' Closing from the window itself (not from a command button and not blocked by
    ''' PreventFromClosingFormManually) sets CloseCode 2 and cancels the close first, so the window
    ''' stays open unless a later call changes e.
    ''' </summary>
    Private Sub Form_Closing(ByVal sender As Object, ByVal e As CancelEventArgs)
        ZZZ("EH_FormClosing")

        If Not PreventFromClosingFormManually AndAlso Not ClosingFromCommandButton Then
            CloseCode = 2
            CancelEventArgs_Set_Cancel(e, True)
            If kh() Then
                CancelClosing(e)
            End If

            Focus_FirstControlInTheMainWindow(110)
        End If
    End Sub

    ''' <summary>
    ''' Undoes the highlight left by Focus_Targ_Item: a running blink is stopped, otherwise the
    ''' remembered label or button gets its normal colours back and the reference is cleared.
    ''' Foreground colours are restored only when VarRueInline is set. The attention step runs again
    ''' only if a highlight was on.
    ''' </summary>
    Friend Sub Focus_Targ_ItemC()
        If CursorUse AndAlso CursorVisible Then

            If Me.Presentation.Is_Blink_in_Progress_Target() Then
                Me.Presentation.Stop_Blink_Target()
            ElseIf LbControlYOii IsNot Nothing Then
                DOPL.Job_Control_SetBackColor(LbControlYOii, LbBackColor)
                If VarRueInline Then
                    DOPL.Job_Control_SetForeColor(LbControlYOii, LbForeColor)
                End If
                LbControlYOii = Nothing
            End If

            If Me.Presentation.Is_Blink_in_Progress_Other() Then
                Me.Presentation.Stop_Blink_Other()
            ElseIf CsControlYOii IsNot Nothing Then
                DOPL.Job_Control_SetBackColor(CsControlYOii, CsBackColor)
                If VarRueInline Then
                    DOPL.Job_Control_SetForeColor(CsControlYOii, CsForeColor)
                End If
                CsControlYOii = Nothing
            End If

            If BrightOn Then
                BrightOn = False
                Dim Vx As Char
                Vx = DOPL.GetOptionChar(ZZZArray, 48)
                If Vx = "L"c Then
                    AttentionItem()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves the cursor to control Idx1. The previous highlight is cleared first, then the item's
    ''' label and button are highlighted only if they exist, are visible and pass the enabled check.
    ''' Colours are written only when the "on" colour differs from the normal one. The controls are
    ''' remembered in LbControlYOii and CsControlYOii so Focus_Targ_ItemC can undo the change.
    ''' </summary>
    Friend Sub Focus_Targ_Item(ByVal Idx1 As Integer)
        If CursorUse Then
            Focus_Targ_ItemC()
            Targ_Control_SetBackColor(Idx1, DriverSuper.ActiveBackBrush)
            Me.Presentation.MoveCursor(Idx1)

            If CursorVisible Then
                ' 操作対象の確認操作
                Dim RI As RepItem = getRI(ItemNumberGet(Idx1))

                If RI.LbControl IsNot Nothing AndAlso DOPL.Job_Control_IsVisible(RI.LbControl) AndAlso DOPL.Job_CheckEnabled_BACK(RI.LbControl) Then
                    If Me.Presentation.Is_Blink_in_Progress_Target() Then
                        Me.Presentation.StartWinkControl_LB(RI.LbControl)
                    Else
                        If Not LbBackColorOn.Equals(LbBackColor) Then
                            DOPL.Job_Control_BeginUpdate(RI.LbControl)
                            DOPL.Job_Control_SetBackColor(RI.LbControl, LbBackColorOn)
                        End If

                        If VarRueInline Then
                            If Not LbForeColorOn.Equals(LbForeColor) Then
                                DOPL.Job_Control_BeginUpdate(RI.LbControl)
                                DOPL.Job_Control_SetForeColor(RI.LbControl, LbForeColorOn)
                            End If
                        End If

                        LbControlYOii = RI.LbControl
                    End If
                End If

                If RI.CsControl IsNot Nothing AndAlso DOPL.Job_Control_IsVisible(RI.CsControl) AndAlso DOPL.Job_CheckEnabled_BACK(RI.CsControl) Then
                    ' While a blink is running, the button blinks instead of being recoloured, and
                    ' with FlashButtons the whole button list also flashes.
                    If Me.Presentation.Is_Blink_in_Progress_Other() Then
                        If FlashButtons Then
                            Me.Presentation.BeginFlashControl(ButtonSList, FlashColorOn, FlashColorOff)
                            Me.Presentation.StartWinkControl_SB(RI.CsControl)
                        Else
                            Me.Presentation.StartWinkControl_SB(RI.CsControl)
                        End If
                    Else
                        If Not CsBackColorOn.Equals(CsBackColor) Then
                            DOPL.Job_Control_BeginUpdate(RI.CsControl)
                            DOPL.Job_Control_SetBackColor(RI.CsControl, CsBackColorOn)
                        End If

                        If VarRueInline Then
                            If Not CsForeColorOn.Equals(CsForeColor) Then
                                DOPL.Job_Control_BeginUpdate(RI.CsControl)
                                DOPL.Job_Control_SetForeColor(RI.CsControl, CsForeColorOn)
                            End If
                        End If

                        CsControlYOii = RI.CsControl
                    End If
                End If

                BrightOn = True

                ItemAbbreviation = RI.GetAbbreviation()

                LbLabel = RI.LbControl
                CsButton = RI.CsControl

                ' カーソルの移動
                Dim Vx As Char
                Vx = DOPL.GetOptionChar(ZZZArray, 48)
                If Vx = "L"c Then
                    AttentionItem()
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Returns True only when the current control is a ComboBox, toggling its drop-down: closing
    ''' restores the active back colour, opening calls the lost-focus routine for it.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Function IsComboBoxOperation() As Boolean

        Dim WorkCombo As System.Windows.Controls.ComboBox
        If Tx >= 0 AndAlso TypeOf GetControlS(Tx) Is System.Windows.Controls.ComboBox Then
            WorkCombo = CType(GetControlS(Tx), System.Windows.Controls.ComboBox)

            If WorkCombo.IsDropDownOpen Then
                WorkCombo.IsDropDownOpen = False
                DOPL.Job_Control_SetBackColor(WorkCombo, DriverSuper.ActiveBackBrush)
            Else
                WorkCombo.IsDropDownOpen = True
                SaControl_LostFocus(WorkCombo)
            End If
            Return True
        End If

        Return False

    End Function

    Friend Shared Sub CancelEventArgs_Set_Cancel(ByVal e As CancelEventArgs, ByVal value As Boolean)
        e.Cancel = value
    End Sub

    ''' <summary>
    ''' Unlike the other handlers, this one marks the key as handled while events are being ignored,
    ''' so keys pressed during a message pump are swallowed rather than passed on.
    ''' </summary>
    Private Sub Form_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs)

        If NeglectEventsFlag Then
            DOPL.KeyEventArgs_SetHandled(e, True)
            Exit Sub
        End If
        Dim Int0 As Integer

        Int0 = EventNest
        EventNest = EventNest + 1
        Try

            Command_Click = False
            ComboBoxOperation = True
            TextBoxOperation = False

            ' A hidden form swallows keys. EventNest is restored before Exit Sub because leaving
            ' from inside the Try skips the restore at the end of the handler.
            If LocalPieceAndOpUse AndAlso Not DOPL.Job_Control_IsVisible(myForm) Then
                DOPL.KeyEventArgs_SetHandled(e, True)
                RestoreEventNest(Int0)
                Exit Sub
            End If

            Qx = ItemNumberGet(Tx)

            ' The row-offset values are worked out from the current De before the key is handled,
            ' so the worker sees offsets for the current row.
            PxDe = BodyV * De
            PxEDe = EBodyV * De

            myForm_PreviewKeyDown_Work(e)

        Catch ex As Exception
            ZZZException(ex)
        End Try

        RestoreEventNest(Int0)
    End Sub

    ''' <summary>
    ''' SizeChangedFlag is set even for ignored events. NeglectEventsThisTime skips one event and
    ''' then clears itself, and the first event that gets past these checks only marks the form as
    ''' open.
    ''' </summary>
    Private Sub Form_SizeChanged(ByVal sender As Object, ByVal e As System.Windows.SizeChangedEventArgs)

        SizeChangedFlag = True

        If NeglectEventsFlag Then
            Exit Sub
        ElseIf NeglectEventsThisTime Then
            NeglectEventsThisTime = False
            Exit Sub
        End If

        Dim Int0 As Integer
        Int0 = EventNest
        EventNest = EventNest + 1

        Try
            If Not FormOpenCompleted Then

                FormOpenCompleted = True

            Else
                If Operable AndAlso Not Prohibited Then

                    ' With content scaling, the scale comes from whichever dimension changed more.
                    ' Example: width 800→900 and height 600→610 uses (900 - FormDifferenceWidth) /
                    ' BaseFormWidth for both axes. The resize timer is restarted only when the
                    ' width-to-height ratio moves more than 0.0075 from the base ratio.
                    If ScaleContentWithForm Then

                        Dim TargetFormElement As System.Windows.FrameworkElement = CType(myForm.Content, System.Windows.FrameworkElement)

                        Dim DifferenceWidth As Double =
                            e.NewSize.Width - FormDifferenceWidth
                        Dim DifferenceHeight As Double =
                            e.NewSize.Height - FormDifferenceHeight
                        Dim SizeRateMax As Double

                        If Math.Abs(e.NewSize.Width - e.PreviousSize.Width) >
                                Math.Abs(e.NewSize.Height - e.PreviousSize.Height) Then
                            SizeRateMax = DifferenceWidth / BaseFormWidth
                            ResizedByHeight = False
                        Else
                            SizeRateMax = DifferenceHeight / BaseFormHeight
                            ResizedByHeight = True
                        End If

                        Dim sTransform As New System.Windows.Media.ScaleTransform(SizeRateMax, SizeRateMax)

                        TargetFormElement.LayoutTransform = sTransform

                        If ResizeTimer.IsEnabled Then
                            ResizeTimer.Stop()
                        End If

                        Dim TotalRate As Double = DifferenceWidth / DifferenceHeight

                        If Math.Abs(BasePreviousFormSizeRate - TotalRate) > 0.0075 Then
                            ResizeTimer.Start()
                        End If
                    Else
                        ' サイズは最初のサイズを超えないようにする
                        If GetWindowState(myForm) = System.Windows.WindowState.Normal Then

                            Dim WorkWidth As Double = DOPL.Job_Control_GetWidth(myForm)
                            If WorkWidth > FormWidth Then
                                WorkWidth = FormWidth
                            End If
                            Dim WorkHeight As Double = DOPL.Job_Control_GetHeight(myForm)
                            If WorkHeight > FormHeight Then
                                WorkHeight = FormHeight
                            End If

                            Job_Control_SetSize(myForm, WorkWidth, WorkHeight)

                        ElseIf GetWindowState(myForm) = System.Windows.WindowState.Maximized Then
                            If LocalPieceAndOpUse Then
                                SetWindowState(myForm, System.Windows.WindowState.Normal)
                                Job_Control_SetSize(myForm, FormWidth, FormHeight)
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ZZZException(ex)
        End Try

        RestoreEventNest(Int0)
    End Sub

    ''' <summary>
    ''' Runs the command named after the clicked control, then moves focus back to the main window's
    ''' first control; nothing runs while the form is not operable or is prohibited.
    ''' </summary>
    Private Sub Control_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If NeglectEventsFlag Then
            Exit Sub
        End If
        Dim Int0 As Integer
        Int0 = EventNest
        EventNest = EventNest + 1
        Try
            If TypeOf sender Is System.Windows.Controls.Control Then
                PxDe = BodyV * De
                PxEDe = EBodyV * De
                If Operable AndAlso Not Prohibited Then
                    Dim CtrlName As String = DOPL.Job_Control_GetName(CType(sender, System.Windows.Controls.Control))
                    ExecuteNamedCommand(CtrlName)
                    Focus_FirstControlInTheMainWindow(109)
                End If
            End If
        Catch ex As Exception
            ZZZException(ex)
        End Try

        RestoreEventNest(Int0)
    End Sub

End Class
