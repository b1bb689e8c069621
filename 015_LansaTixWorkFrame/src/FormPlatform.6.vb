' Handles key-down, key-press, key-up, focus-leave, mouse-button, mouse-move and wheel events for
' the form's input controls. For each control type it decides whether input passes on, is
' swallowed, or leads to item checks, cursor moves and status output. Every handler returns at
' once when 絃 is set; otherwise it saves 現 in myLevel, raises it by one and puts it back before
' leaving. Each handler sends any exception, including the WorkFrameException errors it throws for
' unexpected senders or out-of-range indexes, to ni. Keyboard input flows from KeyDown, which
' resets 巛 and sets 濬, to KeyPress, which counts accepted characters into 巛; both hand rejected
' event args to DOPL.窿 or DOPL.竄 with True. Mouse state passes from MouseDown to MouseUp through
' 娯, 跨 and 嶐, and 構 holds the last pressed control until Leave sets it to -1.
Imports System.ComponentModel

Partial Public MustInherit Class FormPlatform
    Inherits DriverLocalOrOp

#Region "プロパティ"

#Region "内容属性"
    '================================================================================
    '   00.内容属性  
    '================================================================================
    Private 跨 As Boolean
    ''' <summary>
    ''' Cleared by KeyDown just before 貉 and read right after it; when 貉 leaves it True, the key
    ''' args go to DOPL.窿.
    ''' </summary>
    Friend 濛 As Boolean
    ''' <summary>
    ''' Set only by 濱: 0 when 鍼 is set or Mode is 3, otherwise 1.
    ''' </summary>
    Friend 濮 As Integer
    ''' <summary>
    ''' True from MouseDown until MouseUp or ClearMouseIsDownStatus; while it is True and Mode is
    ''' not 3, KeyDown discards every key.
    ''' </summary>
    Private 娯 As Boolean
    ''' <summary>
    ''' True only while MouseUp runs the radio-button cursor calls, and False again once they
    ''' return.
    ''' </summary>
    Private 御 As Boolean
    ''' <summary>
    ''' Written on each KeyDown from a Control sender before 控 is tested, so even ignored keys
    ''' update it.
    ''' </summary>
    Friend 濬 As Integer
    ''' <summary>
    ''' Lets a line feed (10) into a focused text box through the KeyPress control-character filter;
    ''' cleared by every character that gets past that filter.
    ''' </summary>
    Friend 巖 As Boolean
    ''' <summary>
    ''' When False, KeyDown returns right after setting 濬 and the cursor flags, before any
    ''' key-specific handling.
    ''' </summary>
    Private 控 As Boolean
    ''' <summary>
    ''' Consumed by Leave for a control between BodyTx and TailTx, skipping the incomplete-item
    ''' check for that one leave.
    ''' </summary>
    Friend 嶷 As Boolean
    ''' <summary>
    ''' Set by Leave when it ran the item check, read to decide on refocusing, and reset at the end
    ''' of that Leave.
    ''' </summary>
    Private 校 As Boolean
    ''' <summary>
    ''' MouseDown stores DOPL.繖 of the pressed text box here under 嫐 or 鍮; MouseUp puts -1 back
    ''' after 嵳.
    ''' </summary>
    Friend 嶐 As Integer
    ''' <summary>
    ''' DOPL.稾 value of the last text box or list box pressed; MouseDown compares against it to set
    ''' 跨, and Leave resets it to -1.
    ''' </summary>
    Private 構 As Integer
    ''' <summary>
    ''' KeyPress swallows exactly one character when Tx equals this value and then resets it to -1.
    ''' </summary>
    Friend 嶢 As Integer = -1
#End Region '内容属性

#End Region 'プロパティ

    ' 回避用

#Region "DEL EventProc"

#Region "KeyPress"
    '================================================================================
    '  DOKeyDown() KeyDown ｲﾍﾞﾝﾄ処理 EhKeyDown()
    '================================================================================
    Private Sub 伍(ByVal QSoc As Object, ByVal QKey As KeyEventArgs)


        ' When 絃 is set the key args go straight to DOPL.窿 and the handler returns before 現 is
        ' touched.
        If 絃 Then
            ' 回避
            DOPL.窿(QKey, True)
            Exit Sub
        End If
        ' The saved level is written back on every Exit Sub path and after the Try, so nested
        ' calls see 現 one higher only while this handler runs.
        Dim myLevel As Integer = 現
        現 = 現 + 1

        ' A key press clears 跨 and 雇; with 雇 False, the next MouseDown on a different text box
        ' sets 跨 to True without timing.
        Try
            跨 = False
            鈷 = True
            雇 = False

            Dim CTL As Control          'コントロール
            Dim TBfocused As Boolean = False

            '-------------------------------------
            '   入力可否制御
            If Mode <> 3 AndAlso 娯 Then
                ' While a mouse button is held (娯), keys are discarded unless Mode is 3.
                DOPL.窿(QKey, True)
                現 = myLevel
                Exit Sub
            End If
            '-------------------------------------

            SettingText = False

            '     カーソル移動を行わない場合の処理-->
            If Tx < 0 Then
                ' A negative Tx discards the key before any control-type handling.
                DOPL.窿(QKey, True)
                現 = myLevel
                Exit Sub
            End If

            巛 = 0
            CursorSet = False
            ' A sender that is not a Control throws 88751, which the Catch hands to ni instead of
            ' letting it leave the event.
            If TypeOf QSoc Is Control Then                  '【活動】
                CTL = CType(QSoc, Control)
                ' Only a TextBox can give 濬 = 4. Other TextBoxBase controls get 2 here, although
                ' EhKeyPress checks for TextBoxBase.
                ' A typed key's last TextChanged finds 濬 at 2, where the item places the cursor
                ' (past a date's "-"): a multiline box counts two per key from 4, Mono raises one.
                If TypeOf CTL Is TextBox Then
                    If 向(CType(QSoc, TextBox)) Then
                        TBfocused = True
                        濬 = If(Type.GetType("Mono.Runtime") Is Nothing, 4, 3)
                    Else
                        濬 = 2
                    End If
                Else
                    濬 = 2
                End If
            Else
                '-----------------------------------------
                ' ERROR :Err88751
                Throw New WorkFrameException("88751,EH_KeyDown")
                '-----------------------------------------
            End If

            ' Stopping here still leaves 濬, 巛 and CursorSet reset, so those side effects happen
            ' even for ignored keys.
            If 控 = False Then
                現 = myLevel
                Exit Sub
            End If


            'シフト状態の取得
            Dim myShift As Integer = CInt(QKey.KeyData) \ &H10000

            '--------------------------------------------
            '   Emulation --------------------------- Start
            If 嫐 Then
                ' Under emulation (嫐), a False result from DOPL.繿 for myForm discards the key.
                If Not DOPL.繿(myForm) Then
                    DOPL.窿(QKey, True)         ' Keyコントロール
                    現 = myLevel
                    Exit Sub
                End If
            End If
            '   Emulation --------------------------- End
            '--------------------------------------------

            If QKey.KeyCode = Keys.F4 AndAlso (myShift And &H6) = &H4 Then
                現 = myLevel
                ' myShift is KeyData's modifier bits divided by &H10000: Shift gives 1, Control 2,
                ' Alt 4. Masking with &H6 and comparing with &H4 selects Alt without Control, so
                ' Alt+F4 (4 And 6 = 4) returns here without DOPL.窿, while Ctrl+Alt+F4 (6) does
                ' not.
                Exit Sub
            End If
            '################################################################
            '### ラジオボタン用
            '################################################################
            If TypeOf CTL Is RadioButton Then
                '--------------------------------------------------------------
                '---   更新可能 かつ 入力可能
                If CBool(Operable) = True AndAlso Prohibited = False Then
                    ' A radio button never keeps a key. When operable and not prohibited, F1–F12
                    ' (and F13 under 嫐) first go to 鉚 and then 嵶(109); every key then goes to
                    ' DOPL.窿 at the end of this branch.
                    If (QKey.KeyCode >= Keys.F1 AndAlso QKey.KeyCode <= Keys.F12) _
                     OrElse (嫐 AndAlso QKey.KeyCode = Keys.F13) Then
                        ' PxDe and PxEDe are updated from De before 鉚 runs, so 鉚 already sees the
                        ' new values; the combo-box branch does the same.
                        PxDe = BodyV * De
                        PxEDe = EBodyV * De
                        鉚(CInt(QKey.KeyCode), myShift)
                        嵶(109)
                    End If
                End If
                DOPL.窿(QKey, True)       ' Keyコントロール
                現 = myLevel
                Exit Sub
            End If

            '################################################################
            '### コンボBOXのとき
            '################################################################
            If TypeOf CTL Is ComboBox Then
                Dim cmb As ComboBox = CType(CTL, ComboBox)       ' WF拡張用に定義
                ' Read once for the Up/Down branches, which call 喀 on it.
                Dim myPItm As ItemBase = nb(Px)
                '--------------------------------------------------------------
                '   更新可能 かつ 入力可能
                If CBool(Operable) = True AndAlso Prohibited = False Then
                    '--------------------------------------------------------------
                    If (QKey.KeyCode >= Keys.F1 AndAlso QKey.KeyCode <= Keys.F12) _
                     OrElse (嫐 AndAlso QKey.KeyCode = Keys.F13) Then
                        'ファンクションキー または エミュレーション かつ F13 の場合
                        PxDe = BodyV * De
                        PxEDe = EBodyV * De

                        ' WF拡張
                        If 鉚(CInt(QKey.KeyCode), myShift) = True Then

                            '--------------------------------------------------------------
                            '   F4 かつ Alt押下なし
                            If 鏗 AndAlso QKey.KeyCode = Keys.F4 AndAlso
                                (myShift And &H4) = 0 Then
                                ' When 鉚 accepts the key and 鏗 is set, F4 without Alt calls DOPL.續
                                ' if 澀(cmb) is True, or else 虎 when 鐔 is set, then returns without
                                ' 嵶 or DOPL.窿. Only the Alt bit is masked, so Shift+F4 and Ctrl+F4
                                ' take this path too.
                                If 澀(cmb) Then
                                    DOPL.續(cmb, DriverSuper.瘉)

                                ElseIf 鐔 Then
                                    虎(cmb)
                                End If
                                現 = myLevel
                                Exit Sub
                            End If

                            嵶(109)

                            ' Other function keys accepted by 鉚 run 嵶(109) and are then discarded.
                            DOPL.窿(QKey, True)       ' Keyコントロール
                            現 = myLevel
                            Exit Sub
                        End If

                        '--------------------------------------------------------------
                        ' F4ドロップボタン
                        If QKey.KeyCode = Keys.F4 AndAlso (myShift And &H4) = 0 Then
                            ' Reached when 鉚 returns False: F4 without Alt still does the same 續
                            ' or 虎 step and returns without calling DOPL.窿.
                            If 澀(cmb) Then
                                DOPL.續(cmb, DriverSuper.瘉)

                            ElseIf 鐔 Then
                                虎(cmb)

                            End If
                            現 = myLevel
                            Exit Sub
                        End If
                    Else
                        'ファンクションキーでない
                        If QKey.KeyCode = Keys.Escape Then
                            'Escape キーの クローズ
                            If 鐔 Then
                                ' Escape calls DOPL.續 only when 鐔 is set, and always returns, so
                                ' Escape never reaches 貉.
                                DOPL.續(cmb, DriverSuper.瘉)
                            End If
                            現 = myLevel
                            Exit Sub
                        End If

                        If QKey.KeyCode = Keys.Up OrElse QKey.KeyCode = Keys.Down Then
                            ' Alt+Up or Alt+Down (Alt without Control) calls 續 and then 喀 when 澀
                            ' is True, otherwise 虎, and returns.
                            If (myShift And &H6) = &H4 Then
                                ' Alt のとき
                                If 澀(cmb) Then
                                    DOPL.續(cmb, DriverSuper.瘉)
                                    myPItm.喀()
                                Else
                                    虎(cmb)
                                End If
                                現 = myLevel
                                Exit Sub
                            End If
                        End If
                        If QKey.KeyCode = Keys.Up OrElse QKey.KeyCode = Keys.Down Then
                            ' Plain Up or Down is handled here only when 澀 is True; otherwise it
                            ' falls through to 貉 like other non-function keys.
                            If myShift = 0 Then
                                ' Up Down
                                If 澀(cmb) Then
                                    虎(cmb)
                                    myPItm.喀()
                                    現 = myLevel
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If
                Else
                    ' On a form that is not operable, or is prohibited, a combo box discards every
                    ' key.
                    DOPL.窿(QKey, True)       ' Keyコントロール
                    現 = myLevel
                    Exit Sub
                End If

            ElseIf TypeOf CTL Is TextBox AndAlso QKey.Alt AndAlso QKey.Control Then
                ' Ctrl+Alt on a TextBox opens input assist (瘰) only when IsInputAssistTarget and 啖
                ' both agree; other TextBoxes with these modifiers go on to 貉.
                Dim myTxb As TextBox = CType(CTL, TextBox)
                Dim myPItm As ItemBase = nb(Px)
                If IsInputAssistTarget(myTxb, myPItm) AndAlso myPItm.啖() Then
                    '-----------------------------------------
                    '   ポストマスターの実行
                    Dim pm As DialogResult = 瘰(myTxb)
                    ' On OK, the text of InputAssistList.txtInput becomes TpStr, 嚴 is set to 2 and
                    ' 發 to 6, and the item is then re-evaluated through 贏, 踵 and 豢.
                    If pm = Windows.Forms.DialogResult.OK Then
                        發 = 6
                        myPItm.TpStr = DOPL.諍(CType(InputAssistList.txtInput, Control))
                        myPItm.嚴 = 2
                        ' 疇 is forced to True only for the 贏 call and then restored to its earlier
                        ' value.
                        Dim mySave As Boolean = 疇
                        疇 = True
                        贏(Tx, myPItm)
                        疇 = mySave
                        Dim mySug As Object = myPItm.踵(潼(Tx))
                        myPItm.咆 = myPItm.咐
                        豢(Px, mySug, True)
                    End If
                    現 = myLevel
                    ' Returns whatever the dialog result, so a Ctrl+Alt key on an assist target
                    ' never reaches 貉.
                    Exit Sub
                End If
            End If
            '################################################################
            '### ---
            '################################################################
            濛 = False
            ' Both branches call DOPL.窿 exactly when 貉 left 濛 True, so 貉's return value does not
            ' change the outcome here.
            If 貉(QKey, myShift, CTL, TBfocused) Then
                If 濛 Then                            ' 拡張モードのとき
                    DOPL.窿(QKey, True)               ' Keyコントロール
                End If
            ElseIf 濛 Then
                DOPL.窿(QKey, True)
            End If
        Catch ex As Exception
            ni(ex)
        End Try
        現 = myLevel
    End Sub

    ''' <summary>
    ''' 鍼 takes precedence over Mode; only the case where neither 鍼 nor Mode 3 applies gives 1.
    ''' </summary>
    Friend Sub 濱()
        If 鍼 Then
            濮 = 0
        ElseIf Mode = 3 Then
            濮 = 0
        Else
            濮 = 1
        End If
    End Sub

    '================================================================================
    '   DOKeyPress() KeyPress ｲﾍﾞﾝﾄ処理
    '================================================================================
    ''' <summary>
    ''' 文字キーが押されたときに発生するイベント
    ''' </summary>
    Private Sub 午(ByVal QSoc As Object, ByVal QKey As KeyPressEventArgs)
        ' Unlike KeyDown and KeyUp, the 絃 case returns without passing the args on to DOPL.竄.
        If 絃 Then
            Exit Sub
        End If
        Dim myLevel As Integer = 現
        現 = 現 + 1
        Try
            ' The same emulation gate as in KeyDown, using DOPL.竄 for KeyPressEventArgs.
            If 嫐 AndAlso Not DOPL.繿(myForm) Then
                DOPL.竄(QKey, True)
                現 = myLevel
                Exit Sub
            End If
            ' Check boxes, list boxes and radio buttons never receive typed characters.
            If TypeOf QSoc Is CheckBox OrElse TypeOf QSoc Is ListBox OrElse TypeOf QSoc Is RadioButton Then
                DOPL.竄(QKey, True)
                現 = myLevel
                Exit Sub
            End If

            Dim CTL As Control          'コントロール
            If TypeOf QSoc Is TextBoxBase Then
                ' For any TextBoxBase, a True result from 滷 discards the character before the
                ' sender is compared with Tx.
                If 滷(CType(QSoc, TextBoxBase)) Then
                    DOPL.竄(QKey, True)
                    現 = myLevel
                    Exit Sub
                End If
                CTL = CType(QSoc, Control)
            ElseIf TypeOf QSoc Is Control Then
                CTL = CType(QSoc, Control)
            Else
                ' ERROR :Err88714
                Throw New WorkFrameException("88714,EH_KeyPress")
            End If
            ' A character from a control whose DOPL.稾 value differs from Tx is discarded.
            If Tx <> DOPL.稾(CTL) Then
                DOPL.竄(QKey, True)
                現 = myLevel
                Exit Sub
            End If
            Dim pitm As ItemBase = nb(Px)
            Dim myKeyChar As Integer = DOPL.謔(QKey.KeyChar)
            Dim TBfocused As Boolean
            ' DOPL.舩 chooses a filter. With 1, the character must come back unchanged from DOPL.秡
            ' applied to its code. With 2, DOPL.矇 or DOPL.瞻 must accept it. Other values apply no
            ' filter.
            If DOPL.舩 = 1 Then
                Dim myChar As Char = DOPL.秡(myKeyChar)
                If QKey.KeyChar <> myChar Then
                    DOPL.竄(QKey, True)
                    現 = myLevel
                    Exit Sub
                End If
            ElseIf DOPL.舩 = 2 Then
                If Not DOPL.矇(QKey.KeyChar) AndAlso Not DOPL.瞻(QKey.KeyChar) Then
                    DOPL.竄(QKey, True)
                    現 = myLevel
                    Exit Sub
                End If
            End If
            If TypeOf CTL Is ComboBox Then
                ' In a combo box, Enter (13) returns without DOPL.竄. Escape (27) does the same
                ' unless 錮 accepts ChrW(27) for the item's KeyInOkClass, in which case it goes on
                ' to the checks below.
                If myKeyChar = 13 OrElse (myKeyChar = 27 AndAlso Not 錮(ChrW(27), pitm.KeyInOkClass)) Then
                    現 = myLevel
                    Exit Sub
                End If
            End If
            ' Tx must lie between 0 and ControlsC - 1 or 95210 is thrown; since this runs before
            ' the 嶢 test, an 嶢 of -1 can never match.
            If Tx < 0 OrElse Tx >= ControlsC Then
                ' ERROR :Err95210
                Throw New WorkFrameException("95210,EH_KeyPress")
            End If
            ' Swallows one character for the matching Tx and resets 嶢, so the following character
            ' is processed normally.
            If Tx = 嶢 Then
                嶢 = -1
                DOPL.竄(QKey, True)
                現 = myLevel
                Exit Sub
            End If
            TBfocused = False
            If TypeOf CTL Is TextBoxBase Then
                Dim myTB As TextBoxBase = CType(CTL, TextBoxBase)
                If 向(myTB) Then
                    TBfocused = True
                End If
            End If
            '   制御文字
            If myKeyChar = 8 OrElse myKeyChar = 13 Then
                ' BS, CR
            ElseIf (myKeyChar >= 1 AndAlso myKeyChar <= 29) OrElse myKeyChar = 127 Then
                ' Backspace (8) and CR (13) pass. Other codes from 1 to 29, and 127, beep and are
                ' discarded, except LF (10) in a focused text box while 巖 is True and 孀 is False.
                ' LF with 孀 True beeps at this inner test. Codes 30 and 31 fall outside the range
                ' and pass.
                If myKeyChar = 10 Then
                    If TBfocused AndAlso 孀 Then
                        Beep()
                        DOPL.竄(QKey, True)
                        現 = myLevel
                        Exit Sub
                    End If
                End If
                If Not (myKeyChar = 10 AndAlso TBfocused AndAlso 巖) Then
                    Beep()
                    DOPL.竄(QKey, True)
                    現 = myLevel
                    Exit Sub
                End If
            End If
            巖 = False
            ' 巛 counts characters accepted in a focused text box since KeyDown last set it to 0.
            If TBfocused Then
                巛 = 巛 + 1
            End If
            ' A True result from 貅 discards the character after 貅 has processed it.
            If 貅(QKey.KeyChar, myKeyChar, pitm, CTL, TBfocused) Then
                DOPL.竄(QKey, True)
            End If
        Catch ex As Exception
            ni(ex)
        End Try
        現 = myLevel
    End Sub

    '================================================================================
    '   DOKeyUp() KeyUp ｲﾍﾞﾝﾄ処理
    '================================================================================
    ''' <summary>
    ''' キーが離されたときに発生するイベント
    ''' </summary>
    Private Sub 呉(ByVal QSoc As Object, ByVal QKey As KeyEventArgs)
        ' Under 絃 the key goes to DOPL.窿, as in KeyDown, without touching 現.
        If 絃 Then
            DOPL.窿(QKey, True)
            Exit Sub
        End If
        Dim myLevel As Integer = 現
        現 = 現 + 1
        Try
            ' A negative Tx, a RadioButton sender and a non-Control sender each throw a distinct
            ' error for ni; for other controls only CursorSet is cleared.
            If Tx < 0 Then
                Throw New WorkFrameException("88767,EH_KeyUp")
            End If
            CursorSet = False
            If TypeOf QSoc Is RadioButton Then                  ' ラジオボタンのとき
                '------------------------------------------
                Throw New WorkFrameException("88768,EH_KeyUp")
                '------------------------------------------
            ElseIf TypeOf QSoc Is Control Then
                '
            Else
                ' Err88771
                Throw New WorkFrameException("88771,EH_KeyUp")
            End If
        Catch ex As Exception
            ni(ex)
        End Try
        現 = myLevel
    End Sub

#End Region 'KeyPress

#Region "Leave"
    '================================================================================
    '  DOLeave() Leave ｲﾍﾞﾝﾄ処理
    '================================================================================
    ''' <summary>
    ''' フォーカスが失われる時に発生するイベント
    ''' </summary>
    ''' 
    Private Sub 吾(ByVal QSoc As Object, ByVal e As EventArgs)
        If 絃 Then
            Exit Sub
        End If
        Dim myLevel As Integer = 現
        現 = 現 + 1
        Try
            '----------- 
            '   CTL, Px(Item),Tx(Cntl)取得 
            Dim CTL As Control
            Dim CMB As ComboBox
            ' A sender that is not a Control throws 88719, which goes to ni.
            If TypeOf QSoc Is Control Then                   '【活動】
                CTL = CType(QSoc, Control)                   ' WF拡張用に定義
            Else
                '-----------------------------------------
                ' ERROR :Err88719:
                Throw New WorkFrameException("88719,EH_Leave")
                '-----------------------------------------
            End If
            巍 = False
            Dim myTx As Integer
            If TypeOf CTL Is RadioButton Then
                myTx = DOPL.稾(CTL)
            Else
                myTx = DOPL.稾(CTL)
            End If
            ' myPx and nb(myPx) come from the control that lost focus, not from Tx or Px, so the
            ' work below applies to that control.
            Dim myPx As Integer = 鑷(myTx)
            If Px <> -1 AndAlso Px <> myPx AndAlso Not nb(myPx).啗() Then
            End If

            ' When DOPL.祕 returns 'F' for this item's Qx, hIMC is released with the Win32
            ' ImmReleaseContext for this control's handle and then zeroed. This runs before the
            ' suppression test, so it happens on suppressed leaves too.
            If DOPL.祕(z5, GetQxFromPx(myPx)) = "F"c Then
                Call DOPL.ImmReleaseContext(CTL.Handle, hIMC)
                hIMC = 0
            End If

            ' A value of 2 skips the rest of this Leave once; any value is reset to 0, so only one
            ' Leave is affected.
            If SuppressGotLostFocus = 2 Then
                SuppressGotLostFocus = 0
                現 = myLevel
                Exit Sub
            End If
            SuppressGotLostFocus = 0

            Dim pitm As ItemBase = nb(myPx)
            If TypeOf CTL Is TextBoxBase Then
                Dim CntlTxB As TextBoxBase = CType(CTL, TextBoxBase)
                ' Unless MaskFurigana is set, each text-box leave hands 澹 of the box to the item's
                ' 嚥.
                If Not MaskFurigana Then
                    pitm.嚥(澹(CntlTxB))
                End If
            End If

            ' Outside the BodyTx to TailTx range, 嶷 stays set and the incomplete-item check may
            ' still run.
            If 嶷 = True AndAlso myTx >= BodyTx AndAlso myTx < TailTx Then
                嶷 = False
            ElseIf IsCurrentItemIncomplete(myTx, myPx) AndAlso Not ModalFlag _
             AndAlso Not NeglectLostFocusCheck AndAlso Not NeglectLostFocusCheck22 Then

                ' ラジオボタンの場合
                If TypeOf CTL Is RadioButton Then
                    ' For a radio button, DOPL.矣 of its name gives an offset, and the item lies
                    ' that far before myPx. For example, myPx 12 with offset 2 updates item 10
                    ' with the value 2.
                    Dim myRbIdx As Integer = DOPL.矣(DOPL.GetControlName(CTL))
                    pitm = nb(myPx - myRbIdx)
                    豢(myPx - myRbIdx, WrpInteger.valueOf(myRbIdx), False)
                    校 = True                            ' DOLeave項目チェック 済 
                Else
                    '   その他の項目の場合
                    Dim mySug As Object = pitm.踵(潼(myTx))
                    pitm.咆 = pitm.咐
                    豢(myPx, mySug, False)
                    校 = True                            ' DOLeave項目チェック 済 
                    ' A non-zero CheckCode after 豢 runs 證 for this control.
                    If CheckCode <> 0 Then
                        證(myTx)
                    End If
                End If
            End If  ' IsCurrentItemIncomplete(myTx, myPx)

            If TypeOf CTL Is ComboBox Then                        ' コンボボックスの時
                CMB = CType(CTL, ComboBox)
                ' When 澁 holds for the combo box, SetCtSelectionLenisTx is called with length 0
                ' for myTx.
                If 澁(CMB) Then
                    SetCtSelectionLenisTx(myTx, 0)
                End If
            End If
            '   拡張動作のとき

            If 鐔 Then
                ' With 鐔 set, 囈 runs for text boxes, combo boxes, check boxes and list boxes;
                ' radio buttons and other controls skip it.
                If TypeOf CTL Is TextBoxBase Then
                    pitm.囈(myTx)
                ElseIf TypeOf CTL Is ComboBox Then
                    pitm.囈(myTx)
                ElseIf TypeOf CTL Is CheckBox Then
                    pitm.囈(myTx)
                ElseIf TypeOf CTL Is ListBox Then
                    pitm.囈(myTx)
                End If
            End If
            ' myPytDe is (myTx - BodyTx) \ BodyN in the body or (myTx - EBodyTx) \ EBodyN in the
            ' extended body, and -1 elsewhere. For example, BodyTx 10, BodyN 4 and myTx 19 give 9
            ' \ 4 = 2; a value at or past ControlsC throws 88930.
            Dim myPytDe As Integer
            If myTx < 0 Then
                Throw New WorkFrameException("88920,EH_Leave")
            ElseIf myTx < BodyTx Then
                myPytDe = -1
            ElseIf myTx < EBodyTx Then
                myPytDe = (myTx - BodyTx) \ BodyN
            ElseIf myTx < TailTx Then
                myPytDe = (myTx - EBodyTx) \ EBodyN
            ElseIf myTx < ControlsC Then
                myPytDe = -1
            Else
                ' Err88930:不正ソケットです.
                Throw New WorkFrameException("88930,EH_Leave")
            End If
            Qx = 鑽(myTx)                                ' システムアイテムＱｘ格納

            ' With TopDe 5 and myPytDe 2, PxDe is BodyV * 7; a control before BodyTx or past
            ' TailTx (myPytDe -1) gives BodyV * 4.
            PxDe = BodyV * (TopDe + myPytDe)
            PxEDe = EBodyV * (TopEDe + myPytDe)

            ' 'U' with RunOptionLocalPiece calls 賺(3400, …) and takes na(岶), and 'u' takes 谺 for
            ' Qx and the row. Any other character leaves 梗 as it was, so an earlier value can be
            ' shown again.
            Dim myMCq As Char = DOPL.祕(zz, Qx)

            If RunOptionLocalPiece AndAlso myMCq = "U"c Then                ' Localオペレーティング
                賺(3400, CShort(Qx), 寫, RecalcMode)
                梗 = na(岶)
            ElseIf myMCq = "u"c Then                                        '入力項目のとき
                梗 = 谺(Qx, myPytDe)
            End If

            ' A non-Nothing 梗 clears the 瘁 status, and is written out again only when 軒() is
            ' Nothing or empty, or 鍵() equals 痼.
            If 梗 IsNot Nothing Then
                StatusClear(DriverSuper.瘁)
                Dim RemoteWkClass As String = 軒()
                If (RemoteWkClass Is Nothing _
                 OrElse RemoteWkClass.Length = 0 _
                 OrElse 鍵().Equals(DriverSuper.痼)) Then
                    StatusOut(梗, DriverSuper.瘁, False)
                End If
            End If

            ' Focus goes back to the control only when the item check ran here (校) and ModalFlag
            ' is True afterwards; the check itself runs only while ModalFlag is False.
            If 校 = True Then
                If ModalFlag Then
                    FocusTx(myTx)
                End If
            End If
            校 = False                                   ' 項目チェックリセット
            構 = -1
            ' With 構 at -1, the next MouseDown even on the same text box takes the new-control
            ' path; ModalFlag is cleared after each completed Leave.
            ModalFlag = False
        Catch ex As Exception
            ni(ex)
        End Try
        現 = myLevel
    End Sub

#End Region 'Leave

#Region "MouseProc"

#Region "MouseDown"
    '================================================================================
    '  DOMouseDown() MouseDown ｲﾍﾞﾝﾄ処理
    '================================================================================
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Sub ClearMouseIsDownStatus()
        娯 = False
    End Sub

    ''' <summary>
    ''' コントロール上でマウスのボタンが押されたときに発生するイベント
    ''' </summary>
    Private Sub 後(ByVal QSoc As Object, ByVal QEvent As MouseEventArgs)

        If 絃 Then
            Exit Sub
        End If
        Dim myLevel As Integer = 現
        現 = 現 + 1
        Try
            娯 = True
            Dim CTL As Control          'コントロール
            ' 娯 is set before this sender check, so it is True even when the check throws.
            If TypeOf QSoc Is Control Then                   '【活動】
                CTL = CType(QSoc, Control)                   ' WF拡張用に定義
            Else
                '-----------------------------------------
                ' ERROR :Err88729:
                Throw New WorkFrameException("88729,EH_MouseDown")
                '-----------------------------------------
            End If
            If TypeOf CTL Is TextBoxBase Then
                疂 = 疔
                Dim myC As TextBoxBase = CType(CTL, TextBoxBase)

                ' 疥(44) and 疉(44) bracket the jl call; a failure in jl goes to k1 with the same
                ' 44, so 疉(44) still runs.
                Try
                    疥(44)
                    jl(Nothing)
                Catch exx As Exception
                    k1(44, exx)
                End Try
                疉(44)

                ' A text box named Ed_ItemAbbr_… or Bd_ItemAbbr_… with non-empty text (by DOPL.禹)
                ' starts a Move/Scroll drag of DOPL.齋 of that text. DoDragDrop returns only when
                ' the drag ends, and handling then goes on to the operability checks.
                If DOPL.GetControlName(myC).StartsWith("Ed_ItemAbbr_") AndAlso DOPL.諍(CType(myC, Control)) IsNot Nothing AndAlso DOPL.禹(DOPL.諍(CType(myC, Control))).Length <> 0 Then '項目の項目名称
                    myC.DoDragDrop(DOPL.齋(DOPL.諍(CType(myC, Control))), DragDropEffects.Move Or DragDropEffects.Scroll)
                ElseIf DOPL.GetControlName(myC).StartsWith("Bd_ItemAbbr_") AndAlso DOPL.諍(CType(myC, Control)) IsNot Nothing AndAlso DOPL.禹(DOPL.諍(CType(myC, Control))).Length <> 0 Then '行見出しTextBox
                    myC.DoDragDrop(DOPL.齋(DOPL.諍(CType(myC, Control))), DragDropEffects.Move Or DragDropEffects.Scroll)
                End If

            End If
            '' -------------------------
            '   更新不可 or 入力不能コントロール
            If Operable = False OrElse Prohibited Then
                現 = myLevel
                Exit Sub
            ElseIf TypeOf CTL Is TextBoxBase Then
                Dim myTB As TextBoxBase = CType(CTL, TextBoxBase)
                ' Pressing the text box matching 構 clears 跨. On any other box 跨 becomes True,
                ' unless 雇 is set and the DOPL.礬() difference from 顧 is 0.1 or more. For example,
                ' 12.30 to 12.35 gives 0.05 and True, while 12.30 to 12.50 gives 0.2 and False.
                If 構 = DOPL.稾(myTB) Then
                    跨 = False
                Else
                    If 雇 Then
                        '   Beep間の時間測定
                        Dim t As Double = DOPL.礬() - 顧
                        If t < 0.1 Then
                            跨 = True
                        Else
                            跨 = False
                        End If
                    Else
                        跨 = True
                    End If
                End If
                '------------------------------------
                If 嫐 OrElse 鍮 Then
                    嶐 = DOPL.繖(myTB)
                Else
                    ' With neither 嫐 nor 鍮 set, 幎(myTB, 0) runs only when 孀 is False and Mode is
                    ' 3.
                    If 孀 = True Then

                    Else
                        If Mode = 3 Then
                            幎(myTB, 0)
                        End If
                    End If
                End If
                構 = DOPL.稾(myTB)
            ElseIf TypeOf CTL Is ListBox Then
                ' A list box only records its DOPL.稾 value in 構, so a later text-box press is
                ' compared against it.
                Dim myLb As ListBox = CType(CTL, ListBox)
                構 = DOPL.稾(myLb)
            ElseIf TypeOf CTL Is RadioButton Then       '拡張オペレーティング用
                ' A radio-button press copies ExTx into SavedTx.
                SavedTx = ExTx
            End If
        Catch ex As Exception
            ni(ex)
        End Try
        現 = myLevel
    End Sub
#End Region 'MouseDown

#Region "MouseUp"
    ''' <summary>
    ''' コントロール上でマウスのボタンが解放されたときに発生するイベント
    ''' </summary>
    Private Sub 悟(ByVal QSoc As Object, ByVal QEvent As MouseEventArgs)

        If 絃 Then
            Exit Sub
        End If

        Dim myLevel As Integer = 現
        現 = 現 + 1
        Try

            Dim CTL As Control          'コントロール
            ' 跨 is taken into myBeep and cleared, along with 鈷 and 娯, before the sender check, so
            ' these flags reset even when that check throws.
            Dim myBeep As Boolean = 跨
            跨 = False
            鈷 = False
            娯 = False

            If TypeOf QSoc Is Control Then                   '【活動】
                CTL = CType(QSoc, Control)                   ' WF拡張用に定義
            Else
                '-----------------------------------------
                ' ERROR :Err88761:
                Throw New WorkFrameException("88761,EH_MouseUp")
                '-----------------------------------------
            End If
            '' -------------------------
            '   更新不可 or 入力不能コントロール
            If Operable = False OrElse Prohibited Then
                現 = myLevel
                Exit Sub
            End If
            Dim myTx As Integer
            If TypeOf CTL Is RadioButton Then
                myTx = DOPL.稾(CTL)
            Else
                myTx = DOPL.稾(CTL)
            End If

            ' Controls at or past ControlsC are ignored.
            If myTx >= ControlsC Then
                現 = myLevel
                Exit Sub
            End If
            Dim myPx As Integer = 鑷(myTx)
            Dim pitm As ItemBase = nb(myPx)
            If TypeOf CTL Is TextBoxBase Then
                Dim myTB As TextBoxBase = CType(CTL, TextBoxBase)
                Dim myEditable As Boolean

                ' Only 嚆 values 5 and 6 count as editable for the 孀 path below.
                If pitm.嚆 = 5 OrElse pitm.嚆 = 6 Then
                    myEditable = True
                Else
                    myEditable = False
                End If
                ' With 鎔 set, the release is ignored unless myBeep is True and DOPL.繝 of the box
                ' is below 2. Past that, only a box whose DOPL.稾 value equals Tx is handled.
                If 鎔 AndAlso (Not myBeep OrElse DOPL.繝(myTB) >= 2) Then
                ElseIf Tx = myTx Then
                    ' 濘 is cleared on use. SingleLineTB is fixed at False, so the test below
                    ' reduces to SelValid or (鐓 and 嚀 = 0).
                    If 濘 Then

                        濘 = False
                        Dim SingleLineTB As Boolean = False
                        If SelValid OrElse (Not SingleLineTB AndAlso 鐓 AndAlso pitm.嚀 = 0) Then
                            ' When 嚊 is False, 幃 gets the whole text range, from 0 to its length,
                            ' and the jump to LT_End skips 嵳 and the 嶐 reset.
                            If Not pitm.嚊 Then
                                幃(myTB, 0, DOPL.諍(CType(myTB, Control)).Length)
                                GoTo LT_End
                            End If
                        End If
                        '-------------------------------
                        嵳(pitm, myTB)
                        If 嫐 OrElse 鍮 Then
                            嶐 = -1
                        End If
LT_End:
                    ElseIf 孀 AndAlso myEditable Then
                        nb(myPx).囎(CTL, True)
                    Else
                        '-----------------------------------
                        嵳(pitm, myTB)
                        If 嫐 OrElse 鍮 Then
                            嶐 = -1
                        End If
                    End If
                End If
            ElseIf TypeOf CTL Is RadioButton Then
                御 = True
                ' After a ButtonClick, the cursor moves forward from myTx, then back from
                ' ControlsC, and FocusTx(-1) runs when both return False; without one,
                ' SetCursor(12) runs.
                If ButtonClick Then
                    ButtonClick = False
                    If CursorNext(myTx) = False AndAlso CursorPrev(ControlsC) = False Then
                        FocusTx(-1)
                    End If
                Else
                    SetCursor(12)
                End If

                御 = False
            End If
        Catch ex As Exception
            ni(ex)
        End Try
        現 = myLevel

    End Sub

#End Region 'MouseUp

    '================================================================================
    '  Private Sub EhMouseMove()
    '================================================================================
    ''' <summary>
    ''' コントロール上でマウスのポインタが動かされたときに発生するイベント
    ''' </summary>
    Private Sub 梧(ByVal QSoc As Object, ByVal QEvent As MouseEventArgs)

        If 絃 Then
            Exit Sub
        End If

        Dim myLevel As Integer = 現
        現 = 現 + 1

        Try
            Dim CTL As Control          'コントロール
            If TypeOf QSoc Is Control Then                   '【活動】
                CTL = CType(QSoc, Control)                   ' WF拡張用に定義
            Else
                '-----------------------------------------
                ' ERROR :Err88711:
                Throw New WorkFrameException("88711,EH_MouseMove")
                '-----------------------------------------
            End If

            If Operable = False OrElse Prohibited Then
                現 = myLevel
                Exit Sub
            End If
            Dim myTx As Integer
            If TypeOf CTL Is RadioButton Then
                myTx = DOPL.稾(CTL)
            Else
                myTx = DOPL.稾(CTL)
            End If

            If myTx >= ControlsC Then
                現 = myLevel
                Exit Sub
            End If

            ' Only a combo box matching Tx reacts: when 澀 is False and 鐔 is set, it gets the same
            ' DOPL.續 call with 瘉 that KeyDown makes on F4 or Escape.
            If myTx = Tx AndAlso TypeOf CTL Is ComboBox Then
                Dim cb As ComboBox = CType(CTL, ComboBox)
                If 澀(cb) Then
                Else
                    If 鐔 Then
                        DOPL.續(cb, DriverSuper.瘉)
                    End If
                End If
            End If

        Catch exx As Exception
            ni(exx)
        End Try
        現 = myLevel

    End Sub

#End Region 'MouseProc

#Region "MouseWheel"

    Private Sub 檎(ByVal QSoc As Object, ByVal e As MouseEventArgs)

        If 絃 Then
            Exit Sub
        End If

        Dim myLevel As Integer = 現
        現 = 現 + 1

        Try
            Dim CTL As Control          'コントロール
            If TypeOf QSoc Is Control Then             '【活動】
                CTL = CType(QSoc, Control)
                ' With Px negative, the wheel is ignored before nb(Px) is read.
                If Px < 0 Then
                    現 = myLevel
                    Exit Sub
                End If
            Else
                'ERROR :Err88890
                Throw New WorkFrameException("88890,EH_MouseWheel")
            End If

            ' Combo boxes never react to the wheel, whatever 澀 returns; other controls branch on
            ' the sign of DOPL.翡.
            Dim myPItm As ItemBase = nb(Px)

            '################################################################
            '### コンボBox
            '################################################################
            If TypeOf CTL Is ComboBox AndAlso 澀(CType(CTL, ComboBox)) Then
                ' ドロップダウン中
            ElseIf TypeOf CTL Is ComboBox Then
                ' コンボBox は対象外
            ElseIf DOPL.翡 < 0 Then
                ' Integer division truncates toward zero: one notch (Delta 120) gives 1, a Delta
                ' of 60 gives 0 and no action, and only the sign of myStep is used.
                Dim myStep As Integer = e.Delta \ 120
                If myStep > 0 Then
                    ''up
                    If 鐵 Then

                        ' With 鐵 set, the item's TypeA must be 76 exactly when the control is a
                        ' ListBox; each of the four wheel cases throws its own error otherwise.
                        If (myPItm.TypeA = 76) <> (TypeOf CTL Is ListBox) Then
                            Throw New WorkFrameException("88892,EH_MouseWheel")
                        End If
                        If TypeOf CTL Is ListBox Then
                            Dim lb As ListBox = CType(CTL, ListBox)
                            myPItm.喀()
                            ' Wheel up in a non-empty list box sets 嚴 to 3, calls 戝 with 0 and
                            ' returns; an empty list falls through to 貍(False).
                            If 貔(lb) > 0 Then
                                myPItm.嚴 = 3
                                戝(lb, 0)
                                現 = myLevel
                                Exit Sub
                            End If
                        End If
                    End If
                    貍(False)
                ElseIf myStep < 0 Then
                    ''down
                    If 鐵 Then
                        If (myPItm.TypeA = 76) <> (TypeOf CTL Is ListBox) Then
                            Throw New WorkFrameException("88894,EH_MouseWheel")
                        End If
                        If TypeOf CTL Is ListBox Then
                            Dim lb As ListBox = CType(CTL, ListBox)
                            myPItm.喀()
                            ' Wheel down does the same with the last index, 貔(lb) - 1, and
                            ' otherwise calls 貎(False).
                            If 貔(lb) > 0 Then
                                myPItm.嚴 = 3
                                戝(lb, 貔(lb) - 1)
                                現 = myLevel
                                Exit Sub
                            End If
                        End If
                    End If
                    貎(False)
                End If

            Else
                ' カーソルコンバートの場合
                Dim myStep As Integer = e.Delta * DOPL.翡 \ 120
                ' Here myStep is (Delta * DOPL.翡) \ 120, so 翡 0 gives 0 and no action, and 翡 3
                ' with Delta 40 gives 1. A positive step counts as down here, the reverse of the
                ' branch above.
                If myStep > 0 Then
                    ''down
                    If 鐵 Then
                        If (myPItm.TypeA = 76) <> (TypeOf CTL Is ListBox) Then
                            Throw New WorkFrameException("88896,EH_MouseWheel")
                        End If
                        If TypeOf CTL Is ListBox Then
                            Dim lb As ListBox = CType(CTL, ListBox)
                            myPItm.喀()
                            ' Stepping down in a list box with 豼 above 0 moves back by 嘯 but not
                            ' below 0: 豼 5 with 嘯 3 calls 戝 with 2, and 豼 2 calls it with 0. The
                            ' list-box case returns even when the list is empty.
                            If 貔(lb) > 0 AndAlso 豼(lb) > 0 Then
                                myPItm.嚴 = 3
                                If 豼(lb) - myPItm.嘯 > 0 Then
                                    戝(lb, 豼(lb) - myPItm.嘯)
                                Else
                                    戝(lb, 0)
                                End If
                            End If
                            現 = myLevel
                            Exit Sub
                        End If
                    End If
                    ' Other controls set CursorDirection 4 and 發 4 before 癡(True); the up case
                    ' below uses 3 and 5.
                    CursorDirection = 4
                    發 = 4
                    WorkBool = 癡(True)
                ElseIf myStep < 0 Then
                    ''up
                    If 鐵 Then
                        If (myPItm.TypeA = 76) <> (TypeOf CTL Is ListBox) Then
                            Throw New WorkFrameException("88898,EH_MouseWheel")
                        End If
                        If TypeOf CTL Is ListBox Then
                            Dim lb As ListBox = CType(CTL, ListBox)
                            myPItm.喀()
                            ' Stepping up moves to 豼 + 2 * 嘯 - 1, capped at the last index: 豼 5
                            ' with 嘯 3 gives 10 when there are 20 entries, and 8 when there are 9.
                            If 貔(lb) > 0 AndAlso 豼(lb) < 貔(lb) - 1 Then
                                myPItm.嚴 = 3
                                If 豼(lb) + myPItm.嘯 + myPItm.嘯 - 1 < 貔(lb) Then
                                    戝(lb, 豼(lb) + myPItm.嘯 + myPItm.嘯 - 1)
                                Else
                                    戝(lb, 貔(lb) - 1)
                                End If
                            End If
                            現 = myLevel
                            Exit Sub
                        End If
                    End If
                    CursorDirection = 3
                    發 = 5
                    WorkBool = 癡(True)
                End If
            End If
        Catch ex As Exception
            ni(ex)
        End Try
        現 = myLevel

    End Sub

#End Region 'MouseWheel

#End Region 'DEL EventProc

End Class
