' Handles the change, text, scroll, timer and key events of a work-frame form, turns them into
' updates of the current item, and adds thin accessors that read or write one WinForms property on
' a given control or on the control 闌 returns for an index. Each handler returns at once while 絃
' is set. Otherwise it raises 現 by one, restores the saved value on every way out, and routes
' exceptions to ni. A value change usually ends with CursorDirection = 1, 癶 = False, 發 = 9 and a
' call to 豢. 語 arms 碁 for 瑚 to consume, 疇 suppresses handling while code changes controls, and 醐
' leaves 護, 誤 and 巓 for the timer handler nk.
Imports LansaTix.Controls
Imports System.Drawing
Imports System.Windows.Forms

Partial Public MustInherit Class FormPlatform
    Inherits DriverLocalOrOp

#Region "変数"
#Region "パブリック変数"

#End Region

#Region "プライベート・フレンド変数"
    '巻き戻し用保存変数
    Friend 濔 As Boolean  'SelectValue内でSelectedIndexChangedイベントを発生させない為（SetFocusするだけ）の変数。
    ''' <summary>
    ''' 醐 reads 濕 after a text change in a TextBox. 99999999 is its resting value, values from
    ''' 500000 up carry an offset of 500000, and 醐 resets it to 99999999 once it has been used.
    ''' </summary>
    Friend 濕 As Integer  'WRAP_RBUTTONDOWN
    ''' <summary>
    ''' 誤 holds the multiline box that 醐 hands over so that nk can pass it to 幟.
    ''' </summary>
    Private 誤 As TextBoxBase
    ''' <summary>
    ''' 護 records Tx when 醐 arms the timer. nk calls 幟 only if Tx still equals it, and then sets it
    ''' to -1.
    ''' </summary>
    Private 護 As Integer
    ''' <summary>
    ''' 巓 selects the deferred action for nk: 9 calls SetCursor with ki() and 11 runs the 幟 step. nk
    ''' clears it to 0 before acting.
    ''' </summary>
    Friend 巓 As Integer
    ''' <summary>
    ''' 嶝 is the value 醐 passes to 豢 whenever 囑 returns True.
    ''' </summary>
    Friend 嶝 As Object
#End Region
#End Region

    ''' <summary>
    ''' Handles a change on a ComboBox, CheckBox, ListBox or RadioButton. A Label is accepted and
    ''' ignored. Each branch first checks the mode gate (嫐 with DOPL.繿 on myForm) and
    ''' Operable/Prohibited. It then updates curItem and, except for the ListBox, hands the new
    ''' value to 豢.
    ''' </summary>
    Private Sub 瑚(ByVal sender As Object, ByVal e As EventArgs)

        ' While 絃 is set nothing runs, not even the 現 bookkeeping.
        If 絃 Then Exit Sub

        ' 現 is saved and raised for the duration of the call. Every Exit Sub inside the Try
        ' restores it itself, because it skips the restore after End Try.
        Dim savedDepth As Integer = 現
        現 += 1

        Try

            ' Nothing is done unless 控 is set and Px is not negative, so curItem is read only for
            ' a non-negative Px.
            If Not 控 OrElse Px < 0 Then 現 = savedDepth : Exit Sub
            Dim curItem As ItemBase = nb(Px)

            ' A Label sender falls into this empty branch and only the depth bookkeeping runs.
            If TypeOf sender Is Label Then
            ElseIf TypeOf sender Is ComboBox Then
                '-----------ApplictiveMode
                If 嫐 AndAlso Not DOPL.繿(myForm) Then 現 = savedDepth : Exit Sub
                '-----------Operable
                If Not Operable OrElse Prohibited Then 現 = savedDepth : Exit Sub
                ' 濔 lets SelectValue move the selection without this handler applying it.
                If 濔 Then 現 = savedDepth : Exit Sub
                '------------マウス入力の有効性
                If Not 疇 Then
                    Dim comboCtl As ComboBox = CType(sender, ComboBox)
                    Dim newValue As Object
                    ' Both branches run the same steps whatever the DropDownStyle is.
                    If 澁(comboCtl) Then
                        curItem.咼()
                        ' A combo whose DOPL.稾 value differs from Tx only beeps and leaves the
                        ' item unchanged.
                        If DOPL.稾(comboCtl) <> Tx Then Beep() : 現 = savedDepth : Exit Sub
                        ' 碁 is set by 語 and cleared here, so one arming applies at most one
                        ' selection.
                        If 碁 Then
                            碁 = False
                            ' 嚴 is set to 2 here. The ListBox branch below resets a 嚴 of 3 to 0.
                            curItem.嚴 = 2
                            ' With no selected item, newValue stays Nothing and 豢 receives
                            ' Nothing.
                            If Not 公(comboCtl) Is Nothing Then
                                newValue = curItem.踵(公(comboCtl))
                            End If
                            curItem.咆 = curItem.咐
                            ' These three assignments come before each 豢 call in this file.
                            CursorDirection = 1
                            癶 = False
                            發 = 9
                            豢(Px, newValue, True)
                        End If
                    Else
                        curItem.咼()
                        If DOPL.稾(comboCtl) <> Tx Then Beep() : 現 = savedDepth : Exit Sub
                        If 碁 Then
                            碁 = False
                            curItem.嚴 = 2
                            If Not 公(comboCtl) Is Nothing Then
                                newValue = curItem.踵(公(comboCtl))
                            End If
                            curItem.咆 = curItem.咐
                            CursorDirection = 1
                            癶 = False
                            發 = 9
                            豢(Px, newValue, True)
                        End If
                    End If
                End If
            ElseIf TypeOf sender Is CheckBox Then

                '-----------ApplictiveMode
                If 嫐 AndAlso Not DOPL.繿(myForm) Then 現 = savedDepth : Exit Sub
                ' This file raises 疇 around changes made by code, and such changes are skipped
                ' here.
                If 疇 Then 現 = savedDepth : Exit Sub
                ' ButtonClick is set before the Operable test, so it stays True even when the
                ' click is then rejected.
                ButtonClick = True
                '-----------Operable
                If Not Operable OrElse Prohibited Then 現 = savedDepth : Exit Sub
                Dim checkCtl As CheckBox = CType(sender, CheckBox)
                ' A CheckBox whose DOPL.稾 value differs from Tx raises an error that tells the
                ' caller to use setValue instead. ni receives it.
                If DOPL.稾(checkCtl) <> Tx Then Throw New WorkFrameException("｢setValue などを用いてください (SelectedIndexChanged)｣")
                '-----------チェックボックスのスイッチング
                Dim checkValue As Object
                Dim stateText As String
                ' The state maps to item text the same way as in 潼: Checked gives "1", Unchecked
                ' gives "0" and Indeterminate gives the empty string.
                If 侯(checkCtl) = CheckState.Checked Then
                    stateText = "1"
                ElseIf 侯(checkCtl) = CheckState.Unchecked Then
                    stateText = "0"
                Else
                    stateText = String.Empty
                End If
                ' An unchanged state ends here, so setting the same CheckState again never reaches
                ' 豢.
                If DOPL.禹(curItem.TpStr).Equals(stateText) Then 現 = savedDepth : Exit Sub
                curItem.咼()
                curItem.TpStr = stateText
                CursorDirection = 1
                癶 = False
                發 = 9
                ' Unlike the combo branch, 踵 takes no argument here and is called after TpStr has
                ' been updated.
                checkValue = curItem.踵()
                豢(Px, checkValue, True)
            ElseIf TypeOf sender Is ListBox Then
                '-----------ApplictiveMode
                If 嫐 AndAlso Not DOPL.繿(myForm) Then 現 = savedDepth : Exit Sub
                '-----------Operable
                If Not Operable OrElse Prohibited Then
                ElseIf 疇 Then
                Else
                    疇 = True
                    ' 疇 was raised just before, so the SelectedIndexChanged events raised by
                    ' SetSelected and 戝 below land in the empty ElseIf 疇 branch.
                    Dim listCtl As ListBox = CType(sender, ListBox)
                    ' 疇 is lowered before throwing, so later list events are not blocked.
                    If DOPL.稾(listCtl) <> Tx Then 疇 = False : Throw New WorkFrameException("｢setValue などを用いてください (SelectedIndexChanged)｣")
                    ' SelectionMode values above None take the group loop. The Else branch only
                    ' moves SelectedIndex to the start of the group.
                    If listCtl.SelectionMode > 0 Then
                        ' The selected index is rounded down to the start of its group of 嘯 rows.
                        ' With SelectedIndex 7 and 嘯 3, 7 \ 3 = 2 and firstIndex is 6, so rows 6,
                        ' 7 and 8 take the selected state of row 7 and SelectedIndex becomes 6. A
                        ' 嘯 of 0 throws DivideByZeroException, which ni receives.
                        Dim firstIndex As Integer = (豼(listCtl) \ curItem.嘯) * curItem.嘯
                        Dim idx As Integer = firstIndex
                        ' The loop stops at the end of the group or at the last list row,
                        ' whichever comes first.
                        Do While idx < firstIndex + curItem.嘯 AndAlso idx < 貔(listCtl)
                            listCtl.SetSelected(idx, listCtl.GetSelected(豼(listCtl)))
                            idx += 1
                        Loop
                        戝(listCtl, firstIndex)
                    Else
                        戝(listCtl, (豼(listCtl) \ curItem.嘯) * curItem.嘯)
                    End If
                    '-----------v.1.3.4.5_2.58
                    Dim rowIndex As Integer = 鑽(Tx)
                    PxDe = BodyV * De
                    PxEDe = EBodyV * De
                    '----
                    Dim kind As Char = DOPL.祕(z7, rowIndex)
                    'EnterDesign
                    If RunOptionLocalPiece AndAlso kind = "G"c Then
                        賻(3500, 鑷(Tx))
                    ElseIf kind = "g"c Then
                        讖(rowIndex)
                        嵶(17)
                    End If
                    疇 = False
                    '-----データコピー(バンドル変数内に格納)
                    curItem.喀()
                    If curItem.嚴 = 3 Then curItem.嚴 = 0
                End If
            ElseIf TypeOf sender Is RadioButton Then
                If 嫐 AndAlso Not DOPL.繿(myForm) Then 現 = savedDepth : Exit Sub
                If 疇 Then 現 = savedDepth : Exit Sub
                ' As in the CheckBox branch, ButtonClick is set before the Operable test.
                ButtonClick = True
                '-----------Operable
                If Not Operable OrElse Prohibited Then 現 = savedDepth : Exit Sub
                ' Radio buttons get no same-value check, so every accepted event calls 咼 and
                ' passes 踵() to 豢.
                curItem.咼()
                CursorDirection = 1
                癶 = False
                發 = 9
                Dim radioValue As Object = curItem.踵()
                豢(Px, radioValue, True)
            End If

        Catch ex As Exception
            ' Exceptions from any branch, including the WorkFrameExceptions above, go to ni, and 現
            ' is then restored below.
            ni(ex)
        End Try

        現 = savedDepth

    End Sub

    ''' <summary>
    ''' Arms 碁 for 瑚 on a combo change. A DropDown-style combo always arms it, and any other style
    ''' arms it only when its DOPL.稾 value equals Tx. The mode, Operable and 疇 gates match those in
    ''' 瑚, and non-combo senders do nothing.
    ''' </summary>
    Private Sub 語(ByVal sender As Object, ByVal e As EventArgs)

        If 絃 Then Exit Sub

        Dim savedDepth As Integer = 現
        現 += 1

        Try

            ' This uses the same 控 and Px gate as 瑚, so 碁 is never changed while Px is negative.
            If Not 控 OrElse Px < 0 Then 現 = savedDepth : Exit Sub
            If TypeOf sender Is ComboBox Then
                '-----------ApplictiveMode
                If 嫐 AndAlso Not DOPL.繿(myForm) Then 現 = savedDepth : Exit Sub
                '-----------Operable
                If Not Operable OrElse Prohibited Then 現 = savedDepth : Exit Sub
                ' While 疇 is set, 碁 keeps its earlier value.
                If 疇 Then 現 = savedDepth : Exit Sub
                Dim comboCtl As ComboBox = CType(sender, ComboBox)
                If 澁(comboCtl) Then
                    碁 = True
                Else
                    ' A mismatch clears 碁, which drops an arming left from an earlier event.
                    If DOPL.稾(comboCtl) <> Tx Then
                        碁 = False
                    Else
                        碁 = True
                    End If
                End If
            End If

        Catch ex As Exception
            ni(ex)
        End Try

        現 = savedDepth

    End Sub

    ''' <summary>
    ''' Handles text changes. It records that a change happened and clears an empty text box through
    ''' 皹. It then either handles a multiline box on its own counted path or runs the general path,
    ''' which uses 濕 and, for open combos, checks the text through 鑼.
    ''' </summary>
    Private Sub 醐(ByVal sender As Object, ByVal e As EventArgs)

        If 絃 Then Exit Sub

        Dim savedDepth As Integer = 現
        現 += 1

        Try

            ' These three updates run before the 控 check, so they happen on every event while 絃 is
            ' clear, even when nothing else is done.
            NeglectLostFocusCheck22 = False
            TextChangedDuringSet = True
            濬 -= 1
            If Not 控 Then 現 = savedDepth : Exit Sub

            '-------------追加 v.1.20.26.6
            Dim ctl As Control
            ' A sender that is not a Control raises error 88781.
            If TypeOf sender Is Control Then
                ctl = CType(sender, Control)
            Else
                Throw New WorkFrameException("88781,EH_TextChanged")
            End If
            If TypeOf ctl Is ComboBox Then
                Dim listCombo As ComboBox = CType(ctl, ComboBox)
                ' A DropDownList combo has no editable text, so its text changes are ignored.
                If 口(listCombo) Then 現 = savedDepth : Exit Sub
            ElseIf TypeOf ctl Is TextBoxBase Then
                Dim textCtl As TextBoxBase = CType(ctl, TextBoxBase)
                ' An empty or Nothing text triggers 皹(0, "c"c) only when the form is Operable and
                ' 銜 is clear.
                If Operable AndAlso Not 銜 Then
                    If DOPL.諍(textCtl) Is Nothing OrElse DOPL.禹(DOPL.諍(textCtl)).Length = 0 Then
                        ' Qx, PxDe and PxEDe are switched to the sending control only for the 皹
                        ' call and are restored afterwards.
                        Dim savedQx As Integer = Qx
                        Dim savedPxDe As Integer = PxDe
                        Dim savedPxEDe As Integer = PxEDe

                        Qx = 鑽(DOPL.稾(ctl))
                        PxDe = BodyV * De
                        PxEDe = EBodyV * De

                        皹(0, "c"c)

                        Qx = savedQx
                        PxDe = savedPxDe
                        PxEDe = savedPxEDe
                    End If
                End If
            Else
                ' Any control other than a ComboBox or TextBoxBase raises error 88782.
                Throw New WorkFrameException("88782,EH_TextChanged")
            End If
            '-------------↑追加

            '-------------移動後 v.1.20.26.6
            Dim isMultiline As Boolean = False
            If TypeOf ctl Is TextBoxBase Then
                Dim multiCtl As TextBoxBase = CType(ctl, TextBoxBase)
                If 向(multiCtl) Then  'Multiline設定がTrueのコントロール
                    isMultiline = True
                    ' A multiline box is handled here only while 巛 is above zero. Each event
                    ' uses one count, and if SettingText is set that event is skipped and SettingText cleared.
                    ' With 巛 at zero the box falls through to the general path below.
                    If 巛 > 0 Then
                        巛 -= 1
                        If SettingText Then
                            SettingText = False
                        Else
                            Dim curItem As ItemBase = nb(Px)
                            ' A 嚀 of 1 skips the length check and goes straight to the commit
                            ' steps below.
                            If curItem.嚀 = 1 Then
                            Else
                                ' Both widths come from FormSuper.LenWid. headWidth measures
                                ' DOPL.秬 of the text at the caret position, and fullWidth measures
                                ' DOPL.齋 of the text.
                                Dim caretPos As Integer = DOPL.繖(multiCtl)
                                Dim headWidth As Integer = FormSuper.LenWid(DOPL.秬(DOPL.諍(multiCtl), caretPos))
                                Dim fullWidth As Integer = FormSuper.LenWid(DOPL.齋(DOPL.諍(multiCtl)))

                                ' Only the third branch clips. Text wider than MaxLength, or a
                                ' head part wider than it, is left as it is, and a MaxLength of 0
                                ' skips all three branches. With MaxLength 10 and text of width 8,
                                ' TpStr becomes FormSuper.LeftWid of the text at 10.
                                If curItem.MaxLength > 0 AndAlso fullWidth > curItem.MaxLength Then
                                ElseIf curItem.MaxLength > 0 AndAlso headWidth > curItem.MaxLength Then
                                ElseIf curItem.MaxLength > 0 Then

                                    ' 疇 is raised around the TpStr write and then restored, so
                                    ' handlers in this file that check it skip their work during
                                    ' the write.
                                    Dim savedFlag As Boolean = 疇
                                    疇 = True
                                    Dim clipped As String = FormSuper.LeftWid(DOPL.諍(multiCtl), curItem.MaxLength)
                                    If fullWidth > curItem.MaxLength Then Throw New WorkFrameException("88784,EH_TextChanged")  '031216 for WideChar
                                    curItem.TpStr = clipped
                                    疇 = savedFlag
                                    ' This runs only if 疇 was clear before. 皹 is called and, when
                                    ' 濮 is 1, the timer is armed for nk with 巓 11, this box in 誤
                                    ' and Tx in 護.
                                    If Not 疇 Then
                                        皹(0, "c"c)
                                        If 濮 = 1 Then
                                            護 = Tx
                                            誤 = multiCtl
                                            巓 = 11
                                            帚(myTimer, 10)
                                            帋(myTimer)
                                        End If
                                    End If
                                End If
                            End If
                            ' Every counted event that was not a SettingText one, clipped or not,
                            ' reaches 咼, 喀 and the 廂 colour call with 灣(1) on Tx.
                            curItem.咼()
                            curItem.喀()

                            廂(Tx, 灣(1))
                            ' The multiline path passes isMultiline as True to 囑.
                            If nb(Px).囑(ctl, isMultiline) Then
                                '-----------データセット処理
                                CursorDirection = 1
                                癶 = False
                                發 = 9
                                豢(Px, 嶝, True)
                            End If
                        End If
                        現 = savedDepth : Exit Sub
                    End If
                End If
            End If
            '-------------↓対象のコントロール以外
            Dim prevQx As Integer = Qx
            Dim prevPxDe As Integer = PxDe
            Dim prevPxEDe As Integer = PxEDe

            ' Qx, PxDe and PxEDe are switched to the sending control here. The 疇 branch and the
            ' TextBox branch restore the saved values, and the branch for other controls keeps the
            ' new ones.
            Qx = 鑽(DOPL.稾(ctl))
            PxDe = BodyV * De
            PxEDe = EBodyV * De

            Dim notTextBox As Boolean = False
            ' Only a plain TextBox counts here. A RichTextBox, a combo and any other control take
            ' the last branch.
            If TypeOf ctl Is TextBox Then
                '--------TextBoxは正常なコントロールなので右端まで入力可 (処理不要)
            Else
                notTextBox = True
            End If

            '-----------初回はプログラムからセットされたときのイベントなので、グレイ処理をすべきでない
            If 疇 Then  'グレイ処理は行0
                Qx = prevQx
                PxDe = prevPxDe
                PxEDe = prevPxEDe
            ElseIf Not notTextBox Then  'ComboBox,CheckBox,ContainerTextBoxを除く

                '-----------グレイ処理（右端に達した場合）
                If 濕 = 99999999 Then
                    皹(0, "c"c)
                ElseIf 濕 >= 500000 Then
                    ' From 500000 up, 濕 minus 500000 goes to 皹 with "p"c, but only once the text
                    ' is not empty. 濕 = 500003 with text "ab" gives 皹(3, "p"c). With empty text, 濕
                    ' is kept for a later event.
                    If DOPL.禹(DOPL.諍(ctl)).Length > 0 Then
                        皹(濕 - 500000, "p"c)
                        濕 = 99999999   '初期化
                    End If
                Else
                    ' Other values are passed unchanged: 0 to 255 go with "p"c and anything else,
                    ' negatives included, goes with "c"c. 濕 then returns to 99999999.
                    If 濕 >= 0 AndAlso 濕 < 256 Then
                        皹(濕, "p"c)
                    Else
                        皹(濕, "c"c)
                    End If
                    濕 = 99999999
                End If
                '-----------
                Qx = prevQx
                PxDe = prevPxDe
                PxEDe = prevPxEDe

                If TypeOf ctl Is ComboBox Then
                    Dim dropCombo As ComboBox = CType(ctl, ComboBox)
                    If 澁(dropCombo) Then 'DropDown
                        If 澀(dropCombo) Then  'DropDownStateの切り替えなど(プログラム中で実行されたもの)については、ReadOnly 加減処理が発生した場合にドロップダウンしていれば消すことが自然だが処理が大変な割にユーザーの体験上発生しない為、以下の処理は行わない
                            Dim savedFlag As Boolean = 疇
                            疇 = True   '次回 SelectValueChanged Event 時の 重複処理防止
                            '-----------値の有効確認処理
                            鑼(dropCombo, nb(鑷(DOPL.稾(ctl))).TpStr)
                            疇 = savedFlag
                            現 = savedDepth : Exit Sub
                        End If
                    Else
                        Throw New WorkFrameException("88783,EH_TextChanged") '031216 for WideChar
                    End If
                End If
                ' The TextBox path passes isMultiline, which is True only for a multiline TextBox
                ' whose 巛 count was 0.
                If nb(Px).囑(ctl, isMultiline) Then
                    '-----------データセット処理
                    CursorDirection = 1
                    癶 = False
                    發 = 9
                    豢(Px, 嶝, True)
                End If
            Else

                '-----------ComboBox,CheckBox,ContainerTextBoxについての処理
                If TypeOf ctl Is ComboBox Then
                    Dim dropCombo As ComboBox = CType(ctl, ComboBox)
                    If 澁(dropCombo) Then 'DropDown
                        If 澀(dropCombo) Then  'DropDownStateの切り替えなど(プログラム中で実行されたもの)については、ReadOnly 加減処理が発生した場合にドロップダウンしていれば消すことが自然だが処理が大変な割にユーザーの体験上発生しない為、以下の処理は行わない
                            Dim savedFlag As Boolean = 疇
                            疇 = True   '次回 SelectValueChanged Event 時の 重複処理防止

                            ' While the list is dropped down, the item text is taken from the
                            ' combo's SelectedText and checked through 鑼, and the event ends
                            ' without 囑.
                            Dim rowItem As ItemBase = nb(鑷(DOPL.稾(ctl)))
                            rowItem.TpStr = 澂(dropCombo)
                            鑼(dropCombo, rowItem.TpStr)

                            疇 = savedFlag
                            現 = savedDepth : Exit Sub
                        End If
                    Else
                        ' A Simple-style combo reaches this error, because DropDownList combos
                        ' exited earlier and DropDown ones took the branch above.
                        Throw New WorkFrameException("88783,EH_TextChanged") '031216 for WideChar
                    End If
                End If
                ' Here 囑 always gets False, even for a multiline RichTextBox whose 巛 count was 0.
                If nb(Px).囑(ctl, False) Then
                    '-----------データセット処理
                    CursorDirection = 1
                    癶 = False
                    發 = 9
                    豢(Px, 嶝, True)
                End If
            End If

        Catch ex As Exception
            ni(ex)
        End Try

        現 = savedDepth

    End Sub

    ' v.1.20.26.12_1.16 VerUp Request#0038
    Private Sub 乞(ByVal sender As Object, ByVal e As ScrollEventArgs)

        If 絃 Then Exit Sub

        Dim savedDepth As Integer = 現
        現 += 1

        Try
            ' The scroll bar is recognized by its name from DOPL.GetControlName, compared in lower
            ' case, so "VS_SCRL" also matches. Other scroll bars do nothing. A sender that is not
            ' a ScrollBar makes DirectCast throw, and ni receives the exception.
            If DOPL.GetControlName(DirectCast(sender, ScrollBar)).ToLower.Equals("vs_scrl") Then
                ' With ScrlEndScroll set, only events whose Type equals DOPL.翔 are acted on.
                ' Otherwise every scroll event is acted on.
                If Not ScrlEndScroll OrElse e.Type = DOPL.翔 Then
                    '未確定状態のアイテムを確定します。
                    If IsCurrentItemIncomplete() Then
                        MakeCurrentItemComplete()
                    End If
                    ' Bits of 鎰 are used once each: bit 2 makes 貶 get False and bit 4 makes 賈 get
                    ' False, and each bit is cleared after its call. With 鎰 = 7, 貶 gets False and
                    ' 鎰 becomes 5, then 賈 gets False and 鎰 becomes 1. With 鎰 = 0, both calls get
                    ' True.
                    If BodyN > 0 Then
                        貶(e.NewValue, (鎰 And 2) = 0)
                        鎰 = 鎰 And 5
                    End If
                    ' When 鐺 is set, the main scroll bar also drives 賈 with the same NewValue.
                    If 鐺 Then
                        賈(e.NewValue, (鎰 And 4) = 0)
                        鎰 = 鎰 And 3
                    End If
                End If
                '--------------------------
            ElseIf DOPL.GetControlName(DirectCast(sender, ScrollBar)).ToLower.Equals("vs_escrl") Then
                ' The second bar follows the same rule with EScrlEndScroll and drives only 賈.
                If Not EScrlEndScroll OrElse e.Type = DOPL.翔 Then
                    '未確定状態のアイテムを確定します。
                    If IsCurrentItemIncomplete() Then
                        MakeCurrentItemComplete()
                    End If
                    If EBodyN > 0 Then
                        賈(e.NewValue, (鎰 And 4) = 0)
                        鎰 = 鎰 And 3
                    End If
                End If
                '--------------------------
            End If
        Catch ex As Exception
            ni(ex)
        End Try

        現 = savedDepth

    End Sub

    ''' <summary>
    ''' Handles the timer tick. It turns the timer off, does the one-time start-up copy when
    ''' TimerStartUp is set, runs the action chosen by 巓, and always ends with 錏 unless something
    ''' throws first.
    ''' </summary>
    Protected Sub nk(ByVal sender As Object, ByVal e As EventArgs)

        If 絃 Then Exit Sub

        Dim savedDepth As Integer = 現
        現 += 1

        Try

            ' The timer is disabled on entry, so it ticks again only if something enables it
            ' again.
            myTimer.Enabled = False

            ' TimerStartUp is cleared before the work, so the copy is attempted only once even if
            ' it throws.
            If TimerStartUp Then '031416
                TimerStartUp = False '031416
                疇 = True
                Dim rowNo As Integer  '行目
                Dim colNo As Integer  '列目
                Dim errMessage As String
                If BodyN > 0 Then
                    For colNo = 1 To MaxDspC Step 1
                        For rowNo = 0 To BodyN - 1 Step 1
                            ' Columns 1 to MaxDspC take 喉 of the matching row in column 0, where
                            ' target = BodyTx + BodyN * colNo + rowNo. With BodyTx 20, BodyN 3 and
                            ' MaxDspC 2, targets 23 to 25 and 26 to 28 copy from 20 to 22.
                            Dim target As Integer = BodyTx + BodyN * colNo + rowNo
                            巵(target, 喉(BodyTx + rowNo))
                        Next
                    Next
                End If
                If EBodyN > 0 Then
                    For colNo = 1 To MaxEDspC Step 1
                        For rowNo = 0 To EBodyN - 1 Step 1
                            ' The EBody block uses the same layout, with EBodyTx, EBodyN and
                            ' MaxEDspC.
                            Dim target As Integer = EBodyTx + EBodyN * colNo + rowNo
                            巵(target, 喉(EBodyTx + rowNo))
                        Next
                    Next
                End If
                疇 = False
                errMessage = 豺()
                ' A message from 豺 that is not Nothing becomes a WorkFrameException, which ni
                ' receives. By then 疇 has already been lowered.
                If Not errMessage Is Nothing Then Throw New WorkFrameException(errMessage)
            End If
            ' 巓 is cleared before its action runs, so each arming runs once.
            If 巓 = 9 Then
                巓 = 0
                Dim caretIndex As Integer = ki()
                SetCursor(caretIndex)
            ElseIf 巓 = 11 Then
                巓 = 0
                ' 幟 runs only if 濮 is still 1 and Tx still equals the value 醐 stored in 護. 護 is
                ' reset to -1 in either case.
                If 濮 = 1 AndAlso 護 = Tx Then
                    幟(誤, 濮)
                End If
                護 = -1
            End If

            錏()

        Catch ex As Exception
            ni(ex)
        End Try

        現 = savedDepth

    End Sub

    Private Sub 鯉(ByVal sender As Object, ByVal e As EventArgs)

        If 絃 Then Exit Sub

        Dim savedDepth As Integer = 現
        現 += 1

        Try

            ' Beeps, then calls SetCursor with 0.
            Beep()
            SetCursor(0)

        Catch ex As Exception
            ni(ex)
        End Try

        現 = savedDepth

    End Sub

    Private Sub 交(ByVal sender As Object, ByVal e As KeyEventArgs)

        ' Unlike the other handlers, this one still calls DOPL.窿(e, True) while 絃 is set, before
        ' returning.
        If 絃 Then DOPL.窿(e, True) : Exit Sub

        Dim savedDepth As Integer = 現
        現 += 1

        Try
            ' CursorSet is cleared before SetCursor(1) is called.
            CursorSet = False
            DOPL.窿(e, True)
            SetCursor(1)

        Catch ex As Exception
            ni(ex)
        End Try

        現 = savedDepth

    End Sub

    Private Sub 佼(ByVal sender As Object, ByVal e As KeyPressEventArgs)

        ' The key-press counterpart calls DOPL.竄(e, True) and SetCursor(1), but does nothing at
        ' all while 絃 is set.
        If 絃 Then Exit Sub

        Dim savedDepth As Integer = 現
        現 += 1

        Try

            DOPL.竄(e, True)
            SetCursor(1)

        Catch ex As Exception
            ni(ex)
        End Try

        現 = savedDepth

    End Sub


#Region "車輪メソッド"

    ''' <summary>
    ''' Each Shared accessor below reads or writes one property of the control passed in. Each
    ''' instance version takes an index and gets the control from 闌 first.
    ''' </summary>
    Friend Shared Function 濟(ByVal ctl As System.Windows.Forms.Control) As System.Drawing.Color
        Dim b As System.Drawing.Color = ctl.BackColor
        Return b
    End Function

    Friend Function 澪(ByVal index As Integer) As System.Drawing.Color
        Dim b As System.Drawing.Color = 濟(闌(index))
        Return b
    End Function

    ''' <summary>
    ''' 侯 feeds the "1", "0" or empty-string mapping used in 瑚 and 潼.
    ''' </summary>
    Private Shared Function 侯(ByVal checkCtl As System.Windows.Forms.CheckBox) As System.Windows.Forms.CheckState
        Dim b As System.Windows.Forms.CheckState = checkCtl.CheckState
        Return b
    End Function

    Private Shared Function 候(ByVal ctl As System.Windows.Forms.Control) As System.Drawing.Color
        Dim b As System.Drawing.Color = ctl.ForeColor
        Return b
    End Function

    Friend Shared Function 濆(ByVal ctl As System.Windows.Forms.Control) As Integer
        Dim b As Integer = ctl.Height
        Return b
    End Function

    Private Function 倖(ByVal index As Integer) As Integer
        Dim b As Integer = 濆(闌(index))
        Return b
    End Function

    Friend Shared Function 澹(ByVal ctl As System.Windows.Forms.Control) As System.Windows.Forms.ImeMode
        Dim b As System.Windows.Forms.ImeMode = ctl.ImeMode
        Return b
    End Function

    Friend Function 澤(ByVal index As Integer) As System.Windows.Forms.ImeMode
        Dim b As System.Windows.Forms.ImeMode = 澹(闌(index))
        Return b
    End Function

    Friend Shared Function 貔(ByVal listCtl As System.Windows.Forms.ListBox) As Integer
        Dim b As Integer = listCtl.Items.Count
        Return b
    End Function

    Friend Shared Function 貔(ByVal comboCtl As System.Windows.Forms.ComboBox) As Integer
        Dim b As Integer = comboCtl.Items.Count
        Return b
    End Function

    ''' <summary>
    ''' Only ListBox and ComboBox report an item count here. Any other control at the index raises
    ''' error 86810.
    ''' </summary>
    Friend Function 澡(ByVal index As Integer) As Integer
        Dim b As Integer = 0
        If TypeOf 闌(index) Is ListBox Then
            b = 貔(CType(闌(index), ListBox))
        ElseIf TypeOf 闌(index) Is ComboBox Then
            b = 貔(CType(闌(index), ComboBox))
        Else
            Throw New WorkFrameException("86810,GetCtItemCountTx")
        End If
        Return b
    End Function

    Friend Shared Function 澣(ByVal ctl As System.Windows.Forms.Control) As Integer
        Dim b As Integer = ctl.Left
        Return b
    End Function

    Private Function 光(ByVal index As Integer) As Integer
        Dim b As Integer = 澣(闌(index))
        Return b
    End Function

    ''' <summary>
    ''' Returns the item at itemIndex converted to String with CType. An index outside the list
    ''' makes the Items indexer throw, and other control types raise 86710.
    ''' </summary>
    Friend Function 澳(ByVal index As Integer, ByVal itemIndex As Integer) As String
        Dim b As String = String.Empty
        If TypeOf 闌(index) Is ListBox Then
            b = CType(CType(闌(index), ListBox).Items(itemIndex), String)
        ElseIf TypeOf 闌(index) Is ComboBox Then
            b = CType(CType(闌(index), ComboBox).Items(itemIndex), String)
        Else
            Throw New WorkFrameException("86710,GetCtListBoxListTx")
        End If
        Return b
    End Function

    Friend Shared Function 潦(ByVal textCtl As System.Windows.Forms.TextBoxBase) As Integer
        Dim b As Integer = textCtl.MaxLength
        Return b
    End Function

    Friend Function 濂(ByVal index As Integer) As String
        Dim b As String = DOPL.GetControlName(闌(index))
        Return b
    End Function

    Friend Shared Function 澑(ByVal scrollCtl As System.Windows.Forms.VScrollBar) As Integer
        Dim b As Integer = scrollCtl.LargeChange
        Return b
    End Function

    ''' <summary>
    ''' 豼 supplies the index that 瑚 rounds to a group start. It is -1 when nothing is selected, and
    ''' -1 \ 3 is 0 in Visual Basic, so group 0 is then used.
    ''' </summary>
    Friend Shared Function 豼(ByVal listCtl As System.Windows.Forms.ListBox) As Integer
        Dim b As Integer = listCtl.SelectedIndex
        Return b
    End Function

    Friend Shared Function 豼(ByVal comboCtl As System.Windows.Forms.ComboBox) As Integer
        Dim b As Integer = comboCtl.SelectedIndex
        Return b
    End Function

    Private Shared Function 公(ByVal comboCtl As System.Windows.Forms.ComboBox) As Object
        Dim b As Object = comboCtl.SelectedItem
        Return b
    End Function

    ''' <summary>
    ''' Selection length goes through DOPL.繝 for text boxes and combos. Other controls raise 87110.
    ''' </summary>
    Friend Function 澎(ByVal index As Integer) As Integer
        Dim b As Integer = 0
        If TypeOf 闌(index) Is TextBoxBase Then
            b = DOPL.繝(CType(闌(index), TextBoxBase))
        ElseIf TypeOf 闌(index) Is ComboBox Then
            b = DOPL.繝(CType(闌(index), ComboBox))
        Else
            Throw New WorkFrameException("87110,GetCtSelectionLengthTx")
        End If
        Return b
    End Function

    ''' <summary>
    ''' Selection start goes through DOPL.繖 for text boxes and combos. Other controls raise 87210.
    ''' </summary>
    Friend Function 潘(ByVal index As Integer) As Integer
        Dim b As Integer = 0
        If TypeOf 闌(index) Is TextBoxBase Then
            b = DOPL.繖(CType(闌(index), TextBoxBase))
        ElseIf TypeOf 闌(index) Is ComboBox Then
            b = DOPL.繖(CType(闌(index), ComboBox))
        Else
            Throw New WorkFrameException("87210,GetCtSelectionStartTx")
        End If
        Return b
    End Function

    Friend Function 潼(ByVal index As Integer) As String
        Dim b As String
        If TypeOf 闌(index) Is CheckBox Then
            ' For a CheckBox, the item reached through nb(鑷(index)) must have TypeA 75, or error
            ' 89310 is raised. Every non-CheckBox control returns DOPL.諍 instead.
            If nb(鑷(index)).TypeA <> 75 Then
                Throw New WorkFrameException("89310,GetCtTextTx")
            End If
            Dim checkCtl As CheckBox = CType(闌(index), CheckBox)
            If 侯(checkCtl) = CheckState.Checked Then
                b = "1"
            ElseIf 侯(checkCtl) = CheckState.Unchecked Then
                b = "0"
            Else
                b = String.Empty
            End If
        Else
            b = DOPL.諍(闌(index))
        End If
        Return b
    End Function

    Friend Shared Function 澂(ByVal comboCtl As System.Windows.Forms.ComboBox) As String
        Dim b As String = comboCtl.SelectedText
        Return b
    End Function

    Friend Shared Function 潭(ByVal textCtl As System.Windows.Forms.TextBox) As System.Windows.Forms.HorizontalAlignment
        Dim b As System.Windows.Forms.HorizontalAlignment = textCtl.TextAlign
        Return b
    End Function

    Friend Shared Function 濳(ByVal frm As System.Windows.Forms.Form) As System.Windows.Forms.FormWindowState
        Dim b As System.Windows.Forms.FormWindowState = frm.WindowState
        Return b
    End Function

    Friend Shared Function 潛(ByVal ctl As System.Windows.Forms.Control) As Integer
        Dim b As Integer = ctl.Top
        Return b
    End Function

    Private Function 功(ByVal index As Integer) As Integer
        Dim b As Integer = 潛(闌(index))
        Return b
    End Function

    Friend Shared Function 潯(ByVal ctl As System.Windows.Forms.Control) As Integer
        Dim b As Integer = ctl.Width
        Return b
    End Function

#Region "CheckBoxバリエーション"

    Private Shared Function 効(ByVal checkCtl As CheckBox) As Boolean
        Dim b As Boolean = (checkCtl.FlatStyle = FlatStyle.Standard)
        Return b
    End Function

    Private Shared Function 勾(ByVal checkCtl As CheckBox) As Boolean
        Dim b As Boolean = (checkCtl.FlatStyle = FlatStyle.Popup)
        Return b
    End Function

    Private Shared Function 厚(ByVal checkCtl As CheckBox) As Boolean
        Dim b As Boolean = (checkCtl.FlatStyle = FlatStyle.Flat)
        Return b
    End Function

#End Region

#Region "ComboBoxバリエーション"

    ''' <summary>
    ''' 醐 uses 澀 to decide whether an open list is checked through 鑼 instead of 囑.
    ''' </summary>
    Friend Shared Function 澀(ByVal comboCtl As System.Windows.Forms.ComboBox) As Boolean
        Dim b As Boolean = comboCtl.DroppedDown
        Return b
    End Function

    ''' <summary>
    ''' 澁 separates DropDown combos from the other styles in 瑚, 語 and 醐.
    ''' </summary>
    Friend Shared Function 澁(ByVal comboCtl As System.Windows.Forms.ComboBox) As Boolean
        Dim b As Boolean = (comboCtl.DropDownStyle = ComboBoxStyle.DropDown)
        Return b
    End Function

    ''' <summary>
    ''' 醐 uses 口 to ignore text changes on DropDownList combos.
    ''' </summary>
    Private Shared Function 口(ByVal comboCtl As System.Windows.Forms.ComboBox) As Boolean
        Dim b As Boolean = (comboCtl.DropDownStyle = ComboBoxStyle.DropDownList)
        Return b
    End Function

#End Region

#Region "ToolStripItemバリエーション"

    Friend Shared Function 潸(ByVal stripItem As System.Windows.Forms.ToolStripItem) As Boolean
        Dim b As Boolean = stripItem.Enabled
        Return b
    End Function

#End Region

#Region "Controlプロパティバリエーション"

    Friend Shared Function 潺(ByVal ctl As System.Windows.Forms.Control) As Boolean
        Dim flag As Integer
        ' The result is True only when DOPL.繿, TabStop and DOPL.getVI are all True. AndAlso stops
        ' at the first False, so 后 and getVI are not called once 繿 is False. The flag is built as
        ' 0 or 1, and 1 converts to True.
        If Not (DOPL.繿(ctl) AndAlso 后(ctl) AndAlso DOPL.getVI(ctl)) Then
            flag = 0
        Else
            flag = 1
        End If
        Dim b As Boolean = CType(flag, Boolean)
        Return b
    End Function

    Friend Overrides Function IsFocusable(ByVal index As Integer) As Boolean
        ' IsFocusable applies the 潺 rule to the control at the given index.
        Dim b As Boolean = 潺(闌(index))
        Return b
    End Function

#Region "TextBoxBaseバリエーション"

    Friend Shared Function 澆(ByVal ctl As System.Windows.Forms.Control) As Boolean
        ' Returns False for any control that is not a TextBoxBase, instead of throwing.
        Dim b As Boolean = False
        If TypeOf ctl Is TextBoxBase Then
            Dim textCtl As TextBoxBase = CType(ctl, TextBoxBase)
            b = textCtl.Multiline
        End If
        Return b
    End Function

    Private Shared Function 向(ByVal textCtl As System.Windows.Forms.TextBoxBase) As Boolean
        Dim b As Boolean = textCtl.Multiline
        Return b
    End Function

#End Region

#End Region

    Private Shared Function 后(ByVal ctl As System.Windows.Forms.Control) As Boolean
        Dim b As Boolean = ctl.TabStop
        Return b
    End Function

    Private Function 喉(ByVal index As Integer) As Boolean
        ' 喉 gives the value that nk copies from column 0 to the other columns.
        Dim b As Boolean = DOPL.getVI(闌(index))
        Return b
    End Function

    Friend Shared Function 滷(ByVal textCtl As System.Windows.Forms.TextBoxBase) As Boolean
        Dim b As Boolean = textCtl.ReadOnly
        Return b
    End Function

    Private Shared Function 坑(ByVal textCtl As System.Windows.Forms.TextBoxBase) As Boolean
        Dim b As Boolean = textCtl.WordWrap
        Return b
    End Function

    Private Shared Function 垢(ByVal checkCtl As System.Windows.Forms.CheckBox) As Boolean
        Dim b As Boolean = checkCtl.AutoCheck
        Return b
    End Function

    Private Shared Function 好(ByVal checkCtl As System.Windows.Forms.CheckBox) As Boolean
        Dim b As Boolean = checkCtl.Checked
        Return b
    End Function

    Private Shared Sub 孔(ByVal checkCtl As CheckBox, ByVal value As Boolean)
        checkCtl.Checked = value
    End Sub

    Friend Sub 漓(ByVal index As Integer, ByVal value As System.Drawing.Color)
        DOPL.續(闌(index), value)
    End Sub

    Friend Sub 漾(ByVal index As Integer, ByVal value As Boolean)
        ' Only a RadioButton can be set here. Other controls raise 89510.
        If TypeOf 闌(index) Is RadioButton Then
            CType(闌(index), RadioButton).Checked = value
        Else
            Throw New WorkFrameException("89510,SetCtCheckedRadioTx")
        End If
    End Sub

    Private Shared Sub 孝(ByVal checkCtl As CheckBox, ByVal value As CheckState)
        checkCtl.CheckState = value
    End Sub

    Friend Sub 廏(ByVal index As Integer, ByVal value As CheckState)
        ' Only a CheckBox can be set here. Other controls raise 89110.
        If TypeOf 闌(index) Is CheckBox Then
            孝(CType(闌(index), CheckBox), value)
        Else
            Throw New WorkFrameException("89110,SetCtCheckStateTx")
        End If
    End Sub

    Friend Shared Sub 廐(ByVal textCtl As System.Windows.Forms.TextBox, ByVal value As System.Windows.Forms.CharacterCasing)
        textCtl.CharacterCasing = value
    End Sub

    Friend Sub 廈(ByVal index As Integer, ByVal value As Boolean)
        DOPL.SetEnabled(闌(index), value)
    End Sub

    Friend Shared Sub 貘(ByVal stripItem As System.Windows.Forms.ToolStripItem, ByVal value As Boolean)
        stripItem.Enabled = value
    End Sub

    Friend Sub 廂(ByVal index As Integer, ByVal value As System.Drawing.Color)
        DOPL.纈(闌(index), value)
    End Sub

    Private Shared Sub 宏(ByVal ctl As System.Windows.Forms.Control, ByVal value As Integer)
        ctl.Height = value
    End Sub

    Private Sub 工(ByVal index As Integer, ByVal value As Integer)
        宏(闌(index), value)
    End Sub

    Friend Shared Sub 廁(ByVal ctl As System.Windows.Forms.Control, ByVal value As System.Windows.Forms.ImeMode)
        ctl.ImeMode = value
    End Sub

    Friend Sub 庠(ByVal index As Integer, ByVal value As System.Windows.Forms.ImeMode)
        廁(闌(index), value)
    End Sub

    Private Shared Sub 巧(ByVal ctl As System.Windows.Forms.Control, ByVal value As Integer)
        ctl.Left = value
    End Sub

    Private Sub 巷(ByVal index As Integer, ByVal value As Integer)
        巧(闌(index), value)
    End Sub

    Friend Shared Sub 广(ByVal ctl As System.Windows.Forms.Control, ByVal x As Integer, ByVal y As Integer)
        ctl.Location = New System.Drawing.Point(x, y)
    End Sub

    Private Shared Sub 幸(ByVal ctl As System.Windows.Forms.Control, ByVal value As Integer)
        ' Sets MaxLength on text boxes and combos. Other control types raise 66290.
        If TypeOf ctl Is TextBoxBase Then
            CType(ctl, TextBoxBase).MaxLength = value
        ElseIf TypeOf ctl Is ComboBox Then
            CType(ctl, ComboBox).MaxLength = value
        Else
            Throw New WorkFrameException("66290,SetCtMaxLength")
        End If
    End Sub

    Friend Shared Sub 麼(ByVal ctl As System.Windows.Forms.Control, ByVal value As String)
        ctl.Name = value
    End Sub

    Private Shared Sub 広(ByVal scrollCtl As System.Windows.Forms.VScrollBar, ByVal value As Integer)
        scrollCtl.LargeChange = value
    End Sub

    Friend Shared Sub 幺(ByVal scrollCtl As System.Windows.Forms.VScrollBar, ByVal value As Integer)
        scrollCtl.Maximum = value
    End Sub

    Friend Shared Sub 并(ByVal scrollCtl As System.Windows.Forms.VScrollBar, ByVal value As Integer)
        scrollCtl.Minimum = value
    End Sub

    Friend Shared Sub 幵(ByVal scrollCtl As System.Windows.Forms.VScrollBar, ByVal value As Integer)
        ' WinForms throws ArgumentOutOfRangeException when Value lies outside Minimum..Maximum, so
        ' 并 and 幺 need to run first when the range shrinks.
        scrollCtl.Value = value
    End Sub

    Private Shared Sub 庚(ByVal textCtl As System.Windows.Forms.TextBoxBase, ByVal value As Boolean)
        textCtl.ReadOnly = value
    End Sub

    Friend Shared Sub 戝(ByVal listCtl As System.Windows.Forms.ListBox, ByVal value As Integer)
        ' Setting SelectedIndex raises SelectedIndexChanged when the index changes, which is why 瑚
        ' raises 疇 before calling this.
        listCtl.SelectedIndex = value
    End Sub

    Friend Shared Sub 戝(ByVal comboCtl As System.Windows.Forms.ComboBox, ByVal value As Integer)
        comboCtl.SelectedIndex = value
    End Sub

    Friend Sub 幇(ByVal index As Integer, ByVal value As Integer)
        ' Only a ListBox or ComboBox can be set here. Other controls raise 89410.
        If TypeOf 闌(index) Is ListBox Then
            戝(CType(闌(index), ListBox), value)
        ElseIf TypeOf 闌(index) Is ComboBox Then
            戝(CType(闌(index), ComboBox), value)
        Else
            Throw New WorkFrameException("89410,SetCtSelectedIndexTx")
        End If
    End Sub

    Friend Shared Sub 貭(ByVal textCtl As System.Windows.Forms.TextBoxBase, ByVal value As String)
        ' Replaces the current selection with value, or inserts value at the caret when nothing is
        ' selected.
        textCtl.SelectedText = value
    End Sub

#End Region

End Class
