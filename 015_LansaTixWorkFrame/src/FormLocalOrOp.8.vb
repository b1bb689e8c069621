' Handles typed characters, navigation keys and paging for a form whose items fall into Px ranges
' that start at BodyPx, EBodyPx and TailPx, with two row-indexed regions counted by BodyN and
' EBodyN. 貅 checks each typed character against the item's KeyInOkClass through 錮, edits the
' control text through 貪 and stores the result in item.TpStr. 貊 dispatches the other keys: in Mode
' 3 it scrolls both regions through 貶 and 賈, and otherwise it moves the cursor. PgUp and PgDn (貍,
' 貎) read bit flags in 諺 to choose which region moves, while 限 and AdjustScrlCount derive scroll
' offsets from TopDe, LastDe, MaxDspC and 玄. Several Mode 3 paths share one step when 鑢 is set:
' unless 譽("IndicateE") holds, 巓 becomes 9 and myTimer is restarted through 帚 and 帋.
Partial Public MustInherit Class FormLocalOrOp
    Inherits FormPlatform

#Region "コマンドキー処理"

    ''' <summary>
    ''' The Tab key, which a form's ProcessTabKey hands to its FormBase first (Tab option 鑁): when
    ''' the focused control is the current item's, its text is taken as Enter takes it and True
    ''' tells the form the focus is set; on the focus sink in mode 3 only the timer restarts.
    ''' </summary>
    Protected Function tk(ByVal forward As Boolean) As Boolean
        ' Every path outside this branch returns False, so with 鑁 clear the form handles Tab on
        ' its own.
        If 鑁 Then
            ' The focused control from DOPL.龝 is compared by reference, first with CursorRest and
            ' then with 闌(Tx).
            Dim active As Control = DOPL.龝(myForm)
            If active Is CursorRest Then
                ' Only a forward Tab on CursorRest, with 鑒 and 鑢 set in Mode 3, restarts the
                ' timer. This branch still returns False, so the form's own Tab handling continues
                ' afterwards.
                If 鑒 AndAlso forward AndAlso 鑢 AndAlso Mode = 3 Then
                    If 譽("IndicateE") Then
                        Return False
                    End If
                    巓 = 9
                    帚(myTimer, 10)
                    帋(myTimer)
                End If
            ElseIf 0 <= Tx AndAlso Tx < ControlsC AndAlso 闌(Tx) Is active Then
                ' 舷 is called with padDisplay False, so the text is not padded to MaxLength on
                ' this path.
                Try
                    舷(nb(Px), False)
                Catch ex As Exception
                    ' An exception from 舷 is passed to ni and is not rethrown. True is still
                    ' returned, so the form treats focus as set even after a failure.
                    ni(ex)
                End Try
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Writes the current item's value back the way Enter does. The direct update runs only when
    ''' three things hold: DOPL.齋 gives equal results for TpStr and 噤, StatusC is not 8, and the row
    ''' De passes 墫 for a body Px or 墟 for an EBody Px. Every other case falls through to
    ''' displayRecord1.
    ''' </summary>
    Private Sub 舷(ByVal item As ItemBase, ByVal padDisplay As Boolean)

        If DOPL.齋(item.TpStr).Equals(DOPL.齋(item.噤)) AndAlso _
            item.StatusC <> 8 Then
            ' The empty Then blocks mean a passing row test falls through to the update below. Any
            ' other Px, or a failing test, jumps to displayRecord1.
            If ((Px >= BodyPx) AndAlso (Px < EBodyPx)) AndAlso 墫(De) Then
            ElseIf ((Px >= EBodyPx) AndAlso (Px < TailPx)) AndAlso 墟(De) Then
            Else
                GoTo displayRecord1
            End If

            研(True, True)

            ' The value shown is rebuilt from 潼(Tx) through item.踵, not taken from the control
            ' text.
            Dim ws_From As Object = item.踵(潼(Tx))

            item.咆 = item.咐
            豢(Px, ws_From, True)

        Else
            GoTo displayRecord1
        End If

        ' Without this exit, the successful path would run on into displayRecord1 and display the
        ' value a second time.
        Exit Sub

displayRecord1:

        ' In Mode 3 no value is written back; the cursor only moves on through CursorNext(Tx).
        ' Only a failed move with 鑢 set leads to the IndicateE check and the timer restart.
        If Mode = 3 Then
            '入力モードで前レコード表示の場合

            If CursorNext(Tx) = False AndAlso 鑢 Then
                If 譽("IndicateE") Then
                Else
                    巓 = 9
                    帚(myTimer, 10)
                    ' Timerの再開
                    帋(myTimer)
                End If
            End If

        Else

            '項目ブランクのときフォーマットがあれば表示する
            Dim ws_From As Object = item.踵(潼(Tx))
            item.咆 = item.咐

            ' Padding happens only when the caller passes padDisplay True and 嬖 is False; tk
            ' always passes False.
            If (padDisplay AndAlso (嬖 = False)) Then
                If (item.MaxLength > 0) AndAlso (ws_From IsNot Nothing) Then
                    If TypeOf ws_From Is String Then
                        Dim ws_String As String = CStr(ws_From)
                        ' Example: MaxLength 8 and the string "ABC" give space 5, so five spaces
                        ' are added. A string at or beyond MaxLength is left unchanged.
                        Dim space As Integer = item.MaxLength - ws_String.Length
                        If space > 0 Then
                            ' When 嚀 is 0 the spaces go after the text; any other value puts them
                            ' in front.
                            If item.嚀 = 0 Then
                                '左寄せ
                                ws_From = item.踵(ws_String + DOPL.諢(" "c, space))
                            Else
                                '右寄せ
                                ws_From = item.踵(DOPL.諢(" "c, space) + ws_String)
                            End If
                        End If
                    End If

                ElseIf ws_From Is Nothing AndAlso (item.MaxLength > 0) Then
                    ' A null value with a positive MaxLength becomes MaxLength spaces passed
                    ' through item.踵, so the field still gets its full width.
                    ws_From = item.踵(DOPL.諢(" "c, item.MaxLength))
                End If
            End If

            豢(Px, ws_From, True)
        End If

    End Sub

    ''' <summary>
    ''' 文字キーが押されたときの処理
    ''' </summary>
    ''' <param name="keyChar">入力された文字</param>
    ''' <param name="keyAscii">キーコード(Asc値)</param>
    ''' <param name="item">コントロールに対応する項目オブジェクト</param>
    ''' <param name="ctrl">コントロール</param>
    ''' <param name="handled">PreViewKeyDownイベントが処理ずみ</param>
    ''' <returns>原則 True</returns>
    ''' <remarks></remarks>
    Friend Overrides Function 貅(ByVal keyChar As Char, _
                               ByVal keyAscii As Integer, _
                               ByVal item As ItemBase, _
                               ByVal ctrl As Control, _
                               ByVal handled As Boolean) As Boolean

        濕 = 99999999
        ' 濕 starts at 99999999, and only the ImeMode section at the end overwrites it. retsw1 is
        ' the return value; it is set True for Enter, Backspace, unrecognised keys, and a
        ' right-aligned replacement while 鍮 is False. Most early exits return True directly.
        Dim retsw1 As Boolean = False

        ' CursorDirection 1 and 癶 False are set for every key, before any filtering.
        CursorDirection = 1
        癶 = False

        ' Escape returns True at once, before any other check.
        If keyAscii = 27 Then             'ESC

            Return True

        ElseIf item.囹() = False Then
            '出力のみの項目

            Beep()
            ' An item that fails 囹 rejects every remaining key, Enter included.
            Return True

        ElseIf item.啖() = False OrElse item.啜() = False Then

            'Enter 以外はエラービープ

            If keyAscii <> 13 Then
                ' When 啖 or 啜 fails, only Enter (13) goes on to the checks below.
                Beep()
                Return True
            End If

        End If


        '現在のテキスト
        Dim tdata As String = DOPL.諍(ctrl)

        '#文字位置
        Dim tx As Integer = DOPL.繝(ctrl)

        '.カーソル位置
        Dim hx As Integer = DOPL.繖(ctrl)

        ' When 挿入無効 is True, an accepted key takes the DOPL.禀 rebuild at hx+1 instead of the
        ' overwrite or sign paths. It is set in three cases: always for KeyInOkClass 49, under the
        ' hx/tx condition below for 50 and 51, and for the full-width case when 鍼 is False.
        Dim 挿入無効 As Boolean = False


        ' The chain is checked in order and only the first match applies. Because the class tests
        ' come first, classes 49, 50 and 51 never reach 濱 here.
        If item.KeyInOkClass = 49 Then

            挿入無効 = True

        ElseIf item.KeyInOkClass = 50 Then

            ' For classes 50 and 51 the flag is set only when hx is 0 and tx is at least the
            ' length of DOPL.齋(tdata).
            If hx = 0 AndAlso tx >= DOPL.齋(tdata).Length Then
                '挿入無効
                挿入無効 = True
            End If

        ElseIf item.KeyInOkClass = 51 Then

            If hx = 0 AndAlso tx >= DOPL.齋(tdata).Length Then
                '挿入無効
                挿入無効 = True
            End If

        ElseIf hx = 0 AndAlso _
            FormSuper.LenWid(DOPL.秬(tdata, tx)) = item.MaxLength AndAlso _
            tx > 0 Then
            '全選択されていると見なす

            濱()
            挿入無効 = Not 鍼

        ElseIf tx > 1 Then

            ' With tx above 1, a beep sounds unless 鍮 is set or 嚆 is 5 or 6 with 孀. The key is
            ' still processed afterwards.
            If 鍮 Then

            ElseIf (item.嚆 = 6 OrElse item.嚆 = 5) AndAlso 孀 Then

            Else
                Beep()
            End If

            ' For tx above 1, 濱 is called only when 嚊 is False.
            If item.嚊 = False Then
                濱()
            End If


        ElseIf tx = 1 Then

            ' 濮 is set to 1 only here and cleared to 0 only in the tx 0 branch. In every other
            ' case it keeps its earlier value, which then chooses between the overwrite path and
            ' the sign checks below.
            If 鍼 = False Then
                濮 = 1
            End If

        ElseIf tx = 0 Then

            If hx < tdata.Length Then

                ' 濮 is left unchanged when 澆(ctrl) is True or when hx has reached the end of
                ' tdata.
                If 澆(ctrl) Then
                Else
                    濮 = 0
                End If

            End If

        End If

        If keyAscii = 32 Then

            ' For class 77, keyAscii becomes the code of U+3000, but ch1 still holds the typed
            ' space. An accepted key later recomputes keyAscii from ch1, so this value survives
            ' only when 錮 rejects the key; it then reaches the Select Case and the ImeMode
            ' bookkeeping.
            If item.KeyInOkClass = 77 Then

                '全角スペース

                keyAscii = DOPL.謔(ChrW(&H3000))
            End If
        End If

        '入力された文字
        Dim ch1 As Char = keyChar


        ' The whole accept path below depends on 錮 with this item's KeyInOkClass. Characters it
        ' rejects are handled as control keys instead.
        Dim k_s As Boolean = 錮(ch1, item.KeyInOkClass) '入力可能な文字？

        If k_s Then

            ' tx_max and tx_maxE shorten the usable rows. Typing is refused on De above LastDe -
            ' tx_max in the body, or above LastEDe - tx_maxE in EBody. Example: LastDe 10 and
            ' tx_max 1 refuse De 10 and higher.
            Dim tx_max As Integer = GetDeCompensation()

            Dim tx_maxE As Integer = GetEDeCompensation()

            ' This test repeats because Enter can reach here. An accepted character on such an
            ' item goes to 譽("OutputOnly") rather than a plain beep.
            If item.啖() = False OrElse item.啜() = False Then
                WorkBool = 譽("OutputOnly")
                Return True
            ElseIf (BodyPx <= Px) AndAlso (Px < EBodyPx) AndAlso _
                (De > LastDe - tx_max) Then
                WorkBool = 譽("InActiveDe")
                Return True
            ElseIf ((EBodyPx <= Px) AndAlso (Px < TailPx)) AndAlso (De > LastEDe - tx_maxE) Then
                WorkBool = 譽("InActiveDe")
                Return True
            End If

            ' Char.MinValue leaves strCh empty, and that empty string is what the DOPL lookups
            ' below receive.
            Dim strCh As String = String.Empty
            If ch1 <> Char.MinValue Then
                strCh = String.Empty + ch1
            End If

            ' For class 87 at hx 0, the typed character is mapped through fixed lookup strings and
            ' written in place of the first character; hx then advances by one and the method
            ' returns. A character outside the checked set beeps. Away from hx 0, characters in
            ' that set are refused.
            If item.KeyInOkClass = 87 AndAlso ch1 <> Char.MinValue Then
                '年号

                If hx = 0 Then

                    If DOPL.秕("01234", strCh) > 0 Then
                        strCh = DOPL.禀("平昭大明平", DOPL.誦(strCh) + 1)
                    Else

                        If DOPL.秕("MTSH", strCh.ToUpper) > 0 Then
                            strCh = DOPL.禀("明大昭平", DOPL.秕("MTSH", strCh.ToUpper))

                        ElseIf DOPL.秕("Mm明Tt大Ss昭Hh平", strCh) = 0 Then
                            Beep()
                            Return True
                        End If
                    End If

                    hx += 1
                    貪(ctrl, strCh + DOPL.諠(tdata, 2), hx)
                    Return True

                Else
                    If DOPL.秕("Mm明Tt大Ss昭Hh平", strCh) > 0 Then
                        Beep()
                        Return True
                    End If

                End If

            End If

            ' With 嚊 set, the character under the cursor must itself pass 錮 or be a half-width or
            ' full-width space, or the key beeps. When 濮 is 1 and tx is not 1, the key is dropped
            ' silently.
            If item.嚊 Then
                'NULL禁止

                Dim tch1 As Char = DOPL.祚(tdata, hx + 1)
                If 濮 = 1 AndAlso tx <> 1 Then
                    Return True
                ElseIf 錮(tch1, item.KeyInOkClass) = False AndAlso tch1 <> " "c AndAlso tch1 <> "　"c Then
                    Beep()
                    Return True
                End If
            End If

            'この時点でキー押下は有効とする

            keyAscii = DOPL.謔(ch1)

            ' strCh is rebuilt from ch1 because the class 87 handling above may have replaced it
            ' with a mapped character.
            strCh = String.Empty
            If ch1 <> Char.MinValue Then
                strCh = String.Empty + ch1
            End If

            ' The text from DOPL.禀(tdata, hx+1) is written back, with the cursor left at hx.
            If 挿入無効 Then
                tdata = DOPL.禀(tdata, hx + 1)

                貪(ctrl, tdata, hx)

            ElseIf 濮 >= 1 Then

                ' The character under the cursor may be empty, a space, a full-width space or a
                ' backslash. Anything else must pass 錮; a rejected character beeps only when tx is
                ' 0 or 1, but it always ends the key.
                Dim ch As Char = DOPL.祚(tdata, hx + 1)

                If ch = Char.MinValue OrElse ch = " "c OrElse _
                    ch = "\"c OrElse ch = "　"c Then

                ElseIf 錮(ch, item.KeyInOkClass) = False Then
                    If tx <= 1 Then
                        Beep()
                    End If
                    Return True
                End If

                ' On numeric items (咬), a non-digit typed over a different character follows sign
                ' rules. + is allowed only over -, a blank or nothing, and - only over a blank or
                ' nothing. A . passes unless 咸 holds and either tdata already contains . or
                ' FormatChr has none. Anything else beeps.
                If item.咬() Then
                    ch = DOPL.祚(tdata, hx + 1)

                    If ch1 <> ch AndAlso ch1 <> Char.MinValue AndAlso _
                        DOPL.秕("0123456789 ", strCh) = 0 Then

                        Select Case ch1
                            Case "+"c
                                If ch <> "-"c AndAlso ch <> Char.MinValue AndAlso ch <> " "c Then
                                    Beep()
                                    Return True
                                End If

                            Case "-"c
                                If ch <> Char.MinValue AndAlso ch <> " "c Then
                                    Beep()
                                    Return True
                                End If

                            Case "."c
                                If item.咸() Then
                                    If 0 < DOPL.秕(tdata, ".") OrElse DOPL.秕(item.FormatChr, ".") = 0 Then
                                        Beep()
                                        Return True
                                    End If
                                End If

                            Case Else
                                Beep()
                                Return True
                        End Select
                    End If
                End If

                ' Precedence makes this 鍮 OrElse ((嚆 5 or 6) AndAlso 孀), the same test as the
                ' earlier beep check.
                If tx > 1 AndAlso (鍮 OrElse (item.嚆 = 6 OrElse item.嚆 = 5) AndAlso 孀) Then
                    ' ●　すでに選択されている場合

                    If item.嚀 = 0 Then
                        '左寄せ

                        Dim lenCh As Integer = FormSuper.LenWid(DOPL.諢(DOPL.秡(keyAscii), 1))
                        Dim lenSt As Integer = FormSuper.LenWid(String.Empty + DOPL.秡(keyAscii))

                        ' The width of DOPL.諢(char, 1) and of the single character must agree. A
                        ' mismatch throws WorkFrameException 88720 before any text is built.
                        If lenCh <> lenSt Then
                            Throw New WorkFrameException("88720,EH_KeyPress")
                        End If

                        ' The typed character goes between DOPL.秬(tdata, hx) and DOPL.諠(tdata,
                        ' hx+tx+1). 堡 receives the width of the tx characters read from the
                        ' control minus lenCh; for example, removing width 3 for a width-1
                        ' character passes 2.
                        tdata = DOPL.秬(tdata, hx) + _
                        CStr(DOPL.秡(keyAscii)) + _
                        DOPL.諠(tdata, hx + tx + 1) + _
                        堡(FormSuper.LenWid(DOPL.諠(DOPL.諍(ctrl), hx + 1, tx)) - lenCh)
                    Else
                        '右寄せ

                        Dim lenCh As Integer = FormSuper.LenWid(DOPL.諢(DOPL.秡(keyAscii), 1))
                        Dim lenSt As Integer = FormSuper.LenWid(String.Empty + DOPL.秡(keyAscii))

                        If lenCh <> lenSt Then
                            Throw New WorkFrameException("88730,EH_KeyPress")
                        End If

                        ' In the right-aligned case the 堡 part goes in front of the text instead
                        ' of behind it; 88730 marks the same width check.
                        tdata = 堡(FormSuper.LenWid(DOPL.諠(DOPL.諍(ctrl), hx + 1, tx)) - lenCh) + _
                        DOPL.秬(tdata, hx) + _
                        CStr(DOPL.秡(keyAscii)) + _
                        DOPL.諠(tdata, hx + tx + 1)

                        ' Only this right-aligned replacement, with 鍮 False, makes an accepted
                        ' character return True.
                        If 鍮 = False Then retsw1 = True

                    End If

                ElseIf tdata.Length >= hx + 1 Then
                    ' When the tx test fails, the character at the cursor is replaced, provided
                    ' tdata reaches position hx+1.
                    tdata = DOPL.秬(tdata, hx) + _
                    CStr(DOPL.秡(keyAscii)) + _
                    DOPL.諠(tdata, hx + 2)
                End If

                ' The control is written only when handled is False and 鍮 is False.
                If handled Then

                ElseIf 鍮 = False Then
                    貪(ctrl, tdata, hx)
                End If

            ElseIf item.咬() AndAlso ch1 <> Char.MinValue AndAlso _
                DOPL.秕("0123456789 ", strCh) = 0 Then
                '数字項目で符号・小数点かどうか


                Dim before_c As Char = Char.MinValue
                ' At hx 0, before_c stays Char.MinValue, so a sign at the start is judged by
                ' after_s alone.
                If 0 < hx Then
                    before_c = DOPL.祓(tdata, hx)
                End If

                Dim after_s As String = DOPL.禹(DOPL.秬(tdata, hx))

                Select Case ch1
                    Case "+"c
                        ' A + or - is allowed when after_s is empty or the character before the
                        ' cursor is a backslash; otherwise it beeps.
                        If after_s IsNot Nothing AndAlso 0 < after_s.Length Then
                            If before_c <> "\"c Then
                                Beep()
                                Return True
                            End If
                        End If

                    Case "-"c
                        If after_s IsNot Nothing AndAlso 0 < after_s.Length Then
                            If before_c <> "\"c Then
                                Beep()
                                Return True
                            End If
                        End If

                    Case "."c
                        If item.咸() Then
                            'フォーマットに "." がないまたは、小数点が既に存在するとき

                            If 0 < DOPL.秕(tdata, ".") OrElse DOPL.秕(item.FormatChr, ".") = 0 Then
                                Beep()
                                Return True
                            End If

                        End If

                    Case Else
                        Beep()
                        Return True
                End Select
            End If

            ' 嚴 is set to 2 for every accepted character that gets this far.
            item.嚴 = 2

        Else
            'k_sではない場合

            Select Case keyAscii

                Case 13     'RETURN

                    ' Enter does no editing here; it only makes the method return True.
                    retsw1 = True


                Case 8      'BS (BackSpace or CTRL + h)

                    retsw1 = True

                    ' Backspace returns True without any edit in Mode 3, for KeyInOkClass 45, for
                    ' TypeA 73 or 75, for TypeA 76 with 鐵, and for items failing 啖 or 啜.
                    If Mode = 3 Then
                        '入力モード

                        Return True

                    ElseIf item.KeyInOkClass = 45 OrElse item.TypeA = 73 OrElse item.TypeA = 75 Then
                        Return True

                    ElseIf 鐵 AndAlso item.TypeA = 76 Then
                        Return True
                    ElseIf item.啖() = False OrElse item.啜() = False Then

                        Return True

                    ElseIf item.嚊 Then
                        'NULL禁止のとき
                        'BS（後退）をしたとき表示を空白で埋める

                        If 鍮 AndAlso tx > 1 Then
                            Return True
                        End If

                        ' When a space is an accepted character, the character at hx+1 is replaced
                        ' by 堡 of its own width, so the field width does not change.
                        If 錮(" "c, item.KeyInOkClass) Then
                            tdata = DOPL.秬(tdata, hx) + _
                                堡(FormSuper.LenWid(DOPL.禀(tdata, hx + 1))) + DOPL.諠(tdata, hx + 2)
                        End If

                        Dim flg1 As Boolean = True
                        Dim ch2 As Char
                        ' hx steps back until the character DOPL.祓 returns passes 錮, decrementing
                        ' before each test. Example: starting at hx 4, with the characters at 4
                        ' and 3 rejected and the one at 2 accepted, the loop ends at hx 1. If
                        ' nothing passes, hx is reset from DOPL.繖(ctrl).
                        While hx > 0
                            ch2 = DOPL.祓(tdata, hx)

                            hx -= 1

                            If 錮(ch2, item.KeyInOkClass) Then
                                flg1 = False
                                Exit While
                            End If
                        End While
                        If flg1 Then
                            hx = DOPL.繖(ctrl)
                        End If

                        item.TpStr = tdata
                        ' When 鍼 is set, 貪 receives an extra argument 1.
                        If 鍼 Then
                            貪(ctrl, item.TpStr, hx, 1)
                        Else
                            貪(ctrl, item.TpStr, hx)
                        End If
                        ' 咼 and 喀 run after TpStr is stored. 纈 then receives 灣(1), and TypeA 75
                        ' items also get 續 with 巒.
                        item.咼()
                        item.喀()

                        DOPL.纈(ctrl, 灣(1))
                        If item.囹() OrElse _
                            item.TypeA = 73 Then

                        ElseIf item.TypeA = 75 Then

                            DOPL.續(ctrl, 巒)

                        End If

                        Return True

                    Else

                        ' With 鍮 set and tx at least 1, Backspace becomes a Delete through 貉 with
                        ' a synthetic KeyEventArgs, so both keys share one deletion path.
                        If 1 <= tx AndAlso 鍮 Then
                            '選択中に BS のときは Delete キーとして処理する

                            Dim e0 As New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.Delete)

                            貉(e0, 0, ctrl, False)

                            Return True

                        ElseIf item.MaxLength = 0 Then
                            '表示領域＝０の項目

                            If hx = 0 Then
                                ' For MaxLength 0 items, the text is rebuilt around hx without 堡
                                ' filler. TpStr then comes from 蹂 of the converted value, not from
                                ' the raw text.
                                If tdata.Length > 0 Then

                                    tdata = DOPL.秧(tdata, tdata.Length - 1)
                                End If
                            Else
                                tdata = DOPL.秬(tdata, hx - 1) + _
                                    DOPL.諠(tdata, hx + 1)

                                hx = hx - 1
                            End If

                            '内部データにする

                            Dim data_to As Object = item.踵(tdata)

                            item.TpStr = item.蹂(data_to, item.咐, False)

                        ElseIf item.嚀 = 1 Then
                            'データは右寄せ

                            Dim tdata_len As Integer = tdata.Length

                            If item.咬() Then
                                If hx = 0 Then
                                ElseIf DOPL.祓(tdata, hx) = "."c AndAlso item.咸() Then

                                    '小数点削除後の文字列に変換
                                    Dim to_data2 As Object = item.踵(DOPL.秬(tdata, hx - 1) + _
                                        DOPL.諠(tdata, hx + 1))

                                    ' Removing a decimal point is blocked when the reformatted
                                    ' value would be wider than MaxLength, or, for 嚆 14 with no -
                                    ' in the text, wider than MaxLength - 1. Example: MaxLength 6,
                                    ' 嚆 14, no - and width 6 give 6 > 5, so the key beeps.
                                    Dim LenWid2 As Integer = DOPL.禹(item.蹂(to_data2, item.咐, True)).Length

                                    If LenWid2 > item.MaxLength OrElse _
                                        (LenWid2 > (item.MaxLength - 1) AndAlso _
                                        item.嚆 = 14 AndAlso _
                                        DOPL.秕(tdata, "-") = 0) Then
                                        '桁数が超過するときブロック

                                        Beep()
                                        Return True
                                    End If

                                End If
                            End If

                            If hx > 0 Then
                                ' With OptNoCursorLookahead set, a comma before the cursor is
                                ' skipped by moving hx back one. Reaching 0 ends the key without
                                ' any change.
                                If OptNoCursorLookahead AndAlso DOPL.祓(tdata, hx) = ","c Then
                                    hx = hx - 1
                                    If hx <= 0 Then
                                        Return True
                                    End If
                                End If

                                ' When the character before the cursor passes 錮, the text is
                                ' rebuilt from the part before hx. Otherwise, with hx above 1, the
                                ' rebuild starts one position further back. Both rebuilds put 堡 in
                                ' front, and an empty DOPL.齋 result becomes 堡(MaxLength).
                                If 錮(DOPL.祓(tdata, hx), item.KeyInOkClass) Then
                                    '置き換え

                                    Dim prev_text As String = DOPL.秬(tdata, hx)

                                    If DOPL.齋(tdata).Length Then
                                        tdata = 堡(FormSuper.LenWid(DOPL.禀(prev_text, 1))) + _
                                        DOPL.秬(prev_text, prev_text.Length - 1) + _
                                        DOPL.秧(tdata, tdata_len - hx)
                                    Else
                                        tdata = 堡(item.MaxLength)
                                    End If

                                ElseIf hx > 1 Then

                                    Dim prev_text As String = DOPL.秬(tdata, hx - 1)

                                    If DOPL.齋(tdata).Length Then
                                        tdata = 堡(FormSuper.LenWid(DOPL.禀(prev_text, 1))) + _
                                        DOPL.秬(prev_text, prev_text.Length) + _
                                        DOPL.秧(tdata, tdata_len - hx)
                                    Else
                                        tdata = 堡(item.MaxLength)
                                    End If
                                End If
                            Else
                                Return True
                            End If

                            ' A numeric result of zero empties tdata. A null or zero result also
                            ' puts hx at tdata_len, the length before this key.
                            If item.咬() Then

                                '内部データに変換

                                Dim num_data As Object = item.踵(tdata)

                                If item.咥() Then

                                    If num_data Is Nothing Then
                                        hx = tdata_len

                                    ElseIf CType(num_data, WrpInteger).intValue = 0 Then
                                        tdata = String.Empty
                                        hx = tdata_len
                                    End If
                                Else

                                    If num_data Is Nothing Then
                                        hx = tdata_len

                                    ElseIf CType(num_data, WrpDecimal).equals(WrpDecimal.valueOf(0D)) Then
                                        tdata = String.Empty
                                        hx = tdata_len
                                    End If
                                End If
                            End If

                            Dim to_data As Object = item.踵(tdata)
                            ' This 蹂 call also receives 0 and tdata, unlike the other reformat
                            ' calls in this method.
                            item.TpStr = item.蹂(to_data, item.咐, False, 0, tdata)

                            '右寄せが可能な位置までカーソル移動

                            While hx < tdata_len
                                ' After reformatting, hx advances until the next character of
                                ' TpStr passes 錮. With 鍮 set on a numeric item, it also stops when
                                ' the character at hx passes.
                                If (鍮) AndAlso item.咬() AndAlso
                                    0 < hx AndAlso 錮(DOPL.祓(item.TpStr, hx), item.KeyInOkClass) Then

                                    Exit While
                                End If

                                If 錮(DOPL.祓(item.TpStr, hx + 1), item.KeyInOkClass) Then

                                    Exit While

                                End If

                                hx = hx + 1
                            End While


                        ElseIf item.咬() AndAlso 嫐 Then
                            ' すべて消去する。
                            tdata = DOPL.秬(tdata, hx)

                            ' With 嫐 set on a numeric item, Backspace keeps only DOPL.秬(tdata, hx)
                            ' and puts hx at 0.
                            Dim to_data As Object = item.踵(tdata)
                            item.TpStr = item.蹂(to_data, item.咐, False)

                            hx = 0

                        Else         '左寄せの場合

                            ' In the left-aligned case at hx 0 with 鍮 False, the text becomes
                            ' DOPL.秧 of length minus one plus 堡 of the width of DOPL.禀(tdata, 1).
                            ' It becomes 堡(MaxLength) when DOPL.齋 is empty. With 鍮 set, nothing
                            ' changes.
                            If hx = 0 Then
                                If 鍮 = False Then

                                    If DOPL.齋(tdata).Length Then
                                        tdata = DOPL.秧(tdata, tdata.Length - 1) + _
                                        堡(FormSuper.LenWid(DOPL.禀(tdata, 1)))
                                    Else
                                        tdata = 堡(item.MaxLength)
                                    End If
                                End If
                            Else
                                ' Elsewhere the text is rebuilt around positions hx-1 and hx+1, 堡
                                ' receives the width of DOPL.禀(tdata, hx), and hx moves back one.
                                tdata = DOPL.秬(tdata, hx - 1) + _
                                    DOPL.諠(tdata, hx + 1) + _
                                    堡(FormSuper.LenWid(DOPL.禀(tdata, hx)))

                                hx = hx - 1
                            End If

                            If item.咬() Then

                                '内部データを求める

                                Dim to_data As Object = item.踵(tdata)

                                If item.咥() Then

                                    If to_data Is Nothing Then
                                        ' A null conversion skips the zero test. L0 follows right
                                        ' after, so only the zero case changes tdata.
                                        GoTo L0

                                    ElseIf CType(to_data, WrpInteger).intValue = 0 Then
                                        tdata = String.Empty
                                    End If
                                Else

                                    If to_data Is Nothing Then
                                        GoTo L0

                                    ElseIf CType(to_data, WrpDecimal).equals(WrpDecimal.valueOf(0D)) Then
                                        tdata = String.Empty
                                    End If
                                End If
                            End If
L0:

                            Dim to_data2 As Object = item.踵(tdata)

                            item.TpStr = item.蹂(to_data2, item.咐, False)
                        End If

                        ' retc is False when the control already shows TpStr. In that case 喀 is
                        ' skipped, while 咼 still runs.
                        Dim retc As Boolean = True
                        If DOPL.諍(ctrl) = item.TpStr Then
                            retc = False
                        End If

                        貪(ctrl, item.TpStr, hx)
                        item.咼()

                        If retc Then
                            item.喀()
                        End If

                        DOPL.纈(ctrl, 灣(1))

                        If item.囹() OrElse _
                            item.TypeA = 73 Then

                        ElseIf item.TypeA = 75 Then

                            DOPL.續(ctrl, 巒)

                        End If

                    End If

                Case 27     'ESC

                Case Else

                    ' Any other control key beeps and returns True.
                    retsw1 = True

                    Beep()
            End Select

        End If

        ' Visual Basic names are case-insensitive, so Tx here is the local tx declared above,
        ' which hides the member of the same name. 鑽 therefore receives the tx read from the
        ' control.
        Qx = 鑽(Tx)
        ' PxDe and PxEDe are recomputed from the current De for every key that reaches this point.
        PxDe = BodyV * De
        PxEDe = EBodyV * De

        Dim wc As Control = ctrl

        ' The 濕 bookkeeping applies only to TextBox controls; for any other control it stays
        ' 99999999.
        If TypeOf wc Is System.Windows.Forms.TextBox Then
            Dim mode1 As System.Windows.Forms.ImeMode = CType(wc, System.Windows.Forms.TextBox).ImeMode

            If handled = False Then
                ' With ImeMode Off or Disable, 濕 becomes keyAscii plus 500000; for example, 65
                ' gives 500065. In other non-Alpha modes, codes above 255 outside the
                ' DOPL.謔("｡")..DOPL.謔("ﾟ") range go to 皹 with "p".
                If (mode1.Equals(System.Windows.Forms.ImeMode.Off)) OrElse _
                    (mode1.Equals(System.Windows.Forms.ImeMode.Disable)) Then
                    濕 = keyAscii + 500000
                ElseIf mode1.Equals(System.Windows.Forms.ImeMode.Alpha) = False Then
                    If mode1.Equals(System.Windows.Forms.ImeMode.Off) Then
                        皹(keyAscii, "p"c)
                    ElseIf (keyAscii < DOPL.謔("｡"c)) OrElse (keyAscii > DOPL.謔("ﾟ"c)) Then
                        If (mode1.Equals(System.Windows.Forms.ImeMode.Off)) AndAlso (keyAscii >= 0) Then
                        ElseIf keyAscii > 255 Then
                            皹(keyAscii, "p"c)
                        End If
                    End If
                End If
                ' GoTo L1 goes straight to the return, skipping the handled branch.
                GoTo L1
            Else
                ' When handled is True and DOPL.禹 of the control text is empty, keyAscii is
                ' recorded in 濕: plus 500000 for Off or Disable, and left untouched for Alpha.
                ' Non-empty text reaches 皹 under the same rules as the unhandled case.
                Dim ws_Data As String = DOPL.禹(DOPL.諍(ctrl))
                If ws_Data.Length = 0 Then
                    If mode1.Equals(System.Windows.Forms.ImeMode.Alpha) Then
                    ElseIf (mode1.Equals(System.Windows.Forms.ImeMode.Off)) OrElse (mode1.Equals(System.Windows.Forms.ImeMode.Disable)) Then
                        濕 = keyAscii + 500000
                    Else
                        濕 = keyAscii
                    End If
                Else
                    If mode1.Equals(System.Windows.Forms.ImeMode.Alpha) Then
                        GoTo L1
                    ElseIf mode1.Equals(System.Windows.Forms.ImeMode.Off) Then
                        皹(keyAscii, "p"c)
                    ElseIf (keyAscii < DOPL.謔("｡"c)) OrElse (keyAscii > DOPL.謔("ﾟ"c)) Then
                        If (mode1.Equals(System.Windows.Forms.ImeMode.Off)) AndAlso (keyAscii >= 0) Then
                        ElseIf keyAscii > 255 Then
                            皹(keyAscii, "p"c)
                        End If
                    End If
                End If
            End If
        End If
L1:
        ' retsw1 is False unless one of the branches above set it.
        Return retsw1
    End Function

    ''' <summary> ↓キー ↑キー →キー ←キー ENDキー HOMEキー などが押されたときの処理 </summary>
    ''' <param name="keyCode"></param>
    ''' <param name="shiftState"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Overrides Function 貊(ByVal keyCode As Keys, ByVal shiftState As Integer) As Boolean

        ' Arrow keys act only with shiftState 0. In Mode 3 they scroll rather than move the
        ' cursor: Up and Left pass the top row minus one to 貶 and 賈, and Down and Right pass plus
        ' one, for each region with a positive count. In other modes, CursorDirection is set to 4,
        ' 3, 1 or 2 before 癆, CursorDown, CursorNext or CursorPrev.
        If keyCode = Keys.Up AndAlso shiftState = 0 Then
            '↑キー

            If Mode = 3 Then
                If BodyN > 0 Then
                    貶(TopDe - 1, False)
                End If
                If EBodyN > 0 Then
                    賈(TopEDe - 1, False)
                End If
            Else
                CursorDirection = 4
                WorkBool = 癆(ControlsC)
            End If

        ElseIf keyCode = Keys.Down AndAlso shiftState = 0 Then
            '↓キー

            If Mode = 3 Then
                If BodyN > 0 Then
                    貶(TopDe + 1, False)
                End If
                If EBodyN > 0 Then
                    賈(TopEDe + 1, False)
                End If
            Else
                CursorDirection = 3
                WorkBool = CursorDown(-1)
            End If

        ElseIf keyCode = Keys.Right AndAlso shiftState = 0 Then
            '→キー

            If Mode = 3 Then
                If BodyN > 0 Then
                    貶(TopDe + 1, False)
                End If
                If EBodyN > 0 Then
                    賈(TopEDe + 1, False)
                End If
            Else
                CursorDirection = 1
                癶 = False
                WorkBool = CursorNext(-1)
            End If

        ElseIf keyCode = Keys.Left AndAlso shiftState = 0 Then
            '←キー

            If Mode = 3 Then
                If BodyN > 0 Then
                    貶(TopDe - 1, False)
                End If
                If EBodyN > 0 Then
                    賈(TopEDe - 1, False)
                End If
            Else
                CursorDirection = 2
                WorkBool = CursorPrev(ControlsC)
            End If

        Else

            ' F16 with 鑁 and 鑒 set throws WorkFrameException 33710.
            If 鑁 AndAlso 鑒 AndAlso keyCode = Keys.F16 Then

                Throw New WorkFrameException("33710,EH_CursorRestKeyDown")

            End If

            ' Return, Execute, and Tab when 鑁 and 鑒 are set, share the timer step used by tk and
            ' 舷. This happens only when 鑢 is set and KeyDownMode, not Mode, is 3; otherwise these
            ' keys return True with no action.
            If (keyCode = System.Windows.Forms.Keys.Execute OrElse keyCode = Keys.Return OrElse _
                (鑁 AndAlso 鑒 AndAlso keyCode = Keys.Tab)) AndAlso shiftState = 0 Then
                'RETURN キー / ENTER キー / TAB キー

                If 鑢 AndAlso KeyDownMode = 3 Then ' 入力モード時
                    If 譽("IndicateE") Then
                        Return True '処理終了
                    Else
                        巓 = 9
                        帚(myTimer, 10)

                        ' Timerの再開
                        帋(myTimer)
                    End If
                End If

            ElseIf keyCode = Keys.End _
                AndAlso (shiftState = 0 OrElse (shiftState And 2) = 2) Then

                ' End accepts shiftState 0 or any value with bit 2 set. In Mode 3 it scrolls each
                ' region to MaxDe or MaxEDe; in other modes it calls 言.
                CursorDirection = 2

                If BodyN > 0 AndAlso Mode = 3 Then
                    貶(MaxDe, False)
                End If
                If EBodyN > 0 AndAlso Mode = 3 Then
                    賈(MaxEDe, False)
                End If
                If Mode <> 3 Then

                    '項目の最後へ移動
                    言()
                End If

            ElseIf keyCode = Keys.Home _
                AndAlso (shiftState = 0 OrElse (shiftState And 2) = 2) Then

                ' Home mirrors End, scrolling to row 0 in Mode 3 and calling 癈 otherwise.
                CursorDirection = 1
                癶 = False

                If BodyN > 0 AndAlso Mode = 3 Then
                    貶(0, False)
                End If
                If EBodyN > 0 AndAlso Mode = 3 Then
                    賈(0, False)
                End If
                If Mode <> 3 Then
                    '項目の先頭へ移動
                    癈()
                End If

            ElseIf keyCode = Keys.PageDown AndAlso shiftState = 0 Then
                '次ページ

                貎(True)

            ElseIf keyCode = Keys.PageUp AndAlso shiftState = 0 Then
                '前ページ

                貍(True)

            ElseIf keyCode = Keys.ShiftKey Then
                ' SHIFTキー単独

            ElseIf keyCode = Keys.ControlKey Then
                ' CTRLキー単独

            ElseIf keyCode = Keys.Menu Then
                ' ALTキー単独

            ElseIf (CInt(Keys.F1) <= CInt(keyCode) AndAlso CInt(keyCode) <= CInt(Keys.F12)) OrElse _
                (嫐 AndAlso keyCode = Keys.F13) Then
                'ファンクションキー

                If keyCode = Keys.F4 AndAlso (shiftState And 6) = 4 Then

                    ' F4 returns False when shiftState has bit 4 set and bit 2 clear; this is the
                    ' only False result here. For example, shiftState 4 or 5 returns False, but 6
                    ' does not.
                    Return False
                End If

                ' PxDe and PxEDe are refreshed before 鉚, so the function-key handler sees the
                ' current De.
                PxDe = BodyV * De
                PxEDe = EBodyV * De

                ' 鉚 runs only when Operable is True and Prohibited is False, while 嵶(109) runs
                ' either way.
                If Operable AndAlso Not Prohibited Then
                    'ファンクションキーの処理

                    鉚(CInt(keyCode), shiftState)
                End If

                嵶(109)

                If keyCode = Keys.F10 AndAlso shiftState = 0 Then
                    ' After an unshifted F10 is processed, an Escape keystroke is posted through
                    ' SendKeys.
                    System.Windows.Forms.SendKeys.Send("{ESC}")
                End If

            Else
                ' その他のキー
                If shiftState <> 4 Then
                    ' Unknown keys beep unless shiftState is exactly 4.
                    Beep()
                End If

            End If

        End If

        ' Every path that does not throw returns True, except the F4 case above.
        Return True

    End Function

    '------------------------------------
    '機能説明
    '    最後の項目へ移動する。
    '------------------------------------
    Private Sub 言()

        ' Moves to the last index below ControlsC for which 癪 holds. In Mode 3 without
        ' OptCursorInBatch, it passes 10000 to FocusTx instead.
        Dim tx1 As Integer

        If Mode = 3 AndAlso OptCursorInBatch = False Then
            FocusTx(10000)
        Else

            tx1 = ControlsC

            ' If the loop runs below 0 without finding an item, FocusTx receives -1.
            While tx1 >= 0

                ' The jumps happen before the decrement. Reaching EBodyTx with a body jumps to
                ' BodyEndTx, and reaching TailTx with an EBody jumps to EBodyEndTx. Example: with
                ' EBodyTx 20 and BodyEndTx 12, the index after 20 is 11.
                If (BodyN > 0) AndAlso (tx1 = EBodyTx) Then
                    tx1 = BodyEndTx '明細へ
                End If

                If (EBodyN > 0) AndAlso (tx1 = TailTx) Then
                    tx1 = EBodyEndTx '後部へ
                End If

                tx1 = tx1 - 1

                ' tx1 is checked first because the decrement can reach -1; nb is indexed through
                ' 鑷(tx1).
                If tx1 >= 0 AndAlso 癪(nb(鑷(tx1)).TypeA, tx1) Then
                    MoveCursorTo(tx1)
                    Exit Sub
                End If

            End While

            '移動できる項目がないとき
            FocusTx(-1)
        End If

    End Sub

#End Region 'コマンドキー処理

#Region "処理の大きな単位"

#Region "画面移動"

    ''' <summary> PgUpキープロセス </summary>
    ''' <param name="byKey">キー操作？</param>
    ''' <remarks></remarks>
    Friend Overrides Sub 貍(ByVal byKey As Boolean)

        ' Bit 1 of 諺 pages the body by 巉 rows, and bit 2 pages the EBody by 嶼 rows. A key press
        ' passes Mode <> 3 as the second argument to 貶 and 賈; other callers pass True. When the
        ' top row does not change, 鋺 is called.
        If BodyN > 0 Then
            '本体が１行以上あるとき

            Dim tde1 As Integer = TopDe

            If (諺 And 1) > 0 Then

                If byKey Then
                    貶(TopDe - 巉, Mode <> 3)
                Else
                    貶(TopDe - 巉, True)
                End If

                PageUpDownObject = 1
                If tde1 = TopDe Then
                    '画面移動がないとき
                    鋺()
                End If
            End If

            ' With 鐺 set, the EBody is not paged separately. Bit 2 instead sets PageUpDownObject
            ' to 2 and calls 鋺 when TopDe did not move, so 鋺 can run twice when both bits are set.
            If 鐺 Then

                If (諺 And 2) > 0 Then
                    PageUpDownObject = 2

                    If tde1 = TopDe Then
                        鋺()
                    End If
                End If
            End If

        End If

        ' This block runs only when 鐺 is False, the opposite of the branch above.
        If EBodyN > 0 AndAlso 鐺 = False Then

            Dim tede1 As Integer = TopEDe

            If (諺 And 2) > 0 Then

                If byKey Then
                    賈(TopEDe - 嶼, Mode <> 3)
                Else
                    賈(TopEDe - 嶼, True)
                End If

                PageUpDownObject = 2
                ' PageUpDownObject is assigned before 鋺 runs.
                If tede1 = TopEDe Then
                    '画面移動がないとき
                    鋺()
                End If
            End If

        End If

    End Sub

    ''' <summary> PgDnキープロセス </summary>
    ''' <param name="byKey">キー操作？</param>
    ''' <remarks></remarks>
    Friend Overrides Sub 貎(ByVal byKey As Boolean)

        ' Mirrors 貍, adding 巉 and 嶼 and calling 鍄 when nothing moved. 貶 and 賈 are called only
        ' while MaxDspC or MaxEDspC is positive; otherwise the top row stays put and 鍄 always
        ' runs.
        If BodyN > 0 Then
            '本体が１行以上あるとき

            Dim tde1 As Integer = TopDe

            If (諺 And 1) > 0 Then

                If MaxDspC > 0 Then
                    If byKey Then
                        貶(TopDe + 巉, Mode <> 3)
                    Else
                        貶(TopDe + 巉, True)
                    End If
                End If

                PageUpDownObject = 1
                If tde1 = TopDe Then
                    '画面移動がないとき
                    鍄()
                End If
            End If

            If 鐺 Then

                If (諺 And 2) > 0 Then

                    PageUpDownObject = 2
                    If tde1 = TopDe Then
                        鍄()
                    End If
                End If
            End If

        End If

        If EBodyN > 0 AndAlso 鐺 = False Then

            Dim tede1 As Integer = TopEDe


            If (諺 And 2) > 0 Then

                If MaxEDspC > 0 Then
                    If byKey Then
                        賈(TopEDe + 嶼, Mode <> 3)
                    Else
                        賈(TopEDe + 嶼, True)
                    End If
                End If

                PageUpDownObject = 2
                If tede1 = TopEDe Then
                    '画面移動がないとき
                    鍄()
                End If
            End If

        End If

    End Sub

    ''' <summary> 指定行を表示するための移動行数 </summary>
    ''' <returns>移動行数</returns>
    ''' <remarks></remarks>
    Private Function 限(ByVal targetDe As Integer) As Integer

        ' Returns how many rows TopDe must move to bring targetDe into view, clamped so the top
        ' stays between 0 and TopDeMax - MaxDspC. tMaxDe drops to LastDe - 1 when 鐐 is set, 錺
        ' fails and Mode is at least 3.
        Dim tMaxDe As Integer = MaxDe

        If 鐐 AndAlso (錺() = False) AndAlso (Mode >= 3) Then
            tMaxDe = LastDe - 1
        End If

        Dim itms As Integer = GetDeCompensation()


        Dim moveRow As Integer

        ' When MaxDspC is 0, the top moves straight to targetDe only while targetDe is within
        ' LastDe - itms; otherwise it moves by 0.
        If MaxDspC = 0 Then
            'スクロールできない場合


            If LastDe - itms <= 0 Then
                moveRow = 0
            ElseIf targetDe > LastDe - itms Then

                moveRow = 0
            Else
                moveRow = targetDe - TopDe
            End If

        Else
            'スクロールできる場合

            If MaxDspC >= MaxDe Then
                ' The scrolling cases are checked in order, and the first match wins. Nothing
                ' moves if everything fits, or if the top is already 0 with all rows and 玄
                ' fitting. Targets below 玄 - MaxDspC move straight there. Past that point, the top
                ' goes to 玄 - MaxDspC when 玄 exceeds LastDe. Targets at or past LastDe - itms put
                ' the top at LastDe - itms - 1.
                moveRow = 0

            ElseIf TopDe = 0 AndAlso LastDe - itms <= MaxDspC AndAlso 玄 <= MaxDspC Then
                moveRow = 0

            ElseIf targetDe < 玄 - MaxDspC AndAlso 玄 >= tMaxDe Then

                moveRow = targetDe - TopDe

            ElseIf targetDe >= 玄 - MaxDspC AndAlso 玄 > LastDe Then

                moveRow = 玄 - MaxDspC - TopDe

            ElseIf targetDe >= LastDe - itms AndAlso targetDe >= 玄 - MaxDspC Then

                ' Example: with LastDe 50, itms 1, TopDe 30 and targetDe 49, and no earlier case
                ' applying, moveRow is 50 - 1 - 1 - 30 = 18, so the top becomes 48.
                moveRow = LastDe - itms - 1 - TopDe

            Else

                If TopDe = 0 AndAlso LastDe - itms <= MaxDspC Then
                    moveRow = 0
                Else
                    moveRow = targetDe - TopDe
                End If

            End If
        End If


        Dim TopDeMax As Integer

        ' TopDeMax is the larger of tMaxDe and 玄.
        If tMaxDe > 玄 Then

            TopDeMax = tMaxDe

        Else

            TopDeMax = 玄
        End If


        Dim Move_DE As Integer

        ' Example: TopDe 3 with moveRow -10 gives -3, landing on row 0. TopDeMax 100, MaxDspC 10,
        ' TopDe 85 and moveRow 10 give 5, landing on 90. When TopDeMax - MaxDspC is 0 or less, the
        ' upper clamp is skipped.
        If TopDe + moveRow < 0 Then

            Move_DE = 0 - TopDe

        ElseIf TopDe + moveRow > TopDeMax - MaxDspC AndAlso _
            TopDeMax - MaxDspC > 0 Then

            Move_DE = TopDeMax - MaxDspC - TopDe
        Else
            Move_DE = moveRow
        End If

        Return Move_DE

    End Function

    ''' <summary>
    ''' Sets the scroll position of 炯 through 幺, using the same quantities as 限. newScrlCount is
    ''' LastDe - itms when MaxDspC is 0, and 0 when everything fits from row 0. It is tMaxDe -
    ''' MaxDspC when LastDe - itms exceeds that, and LastDe - itms - 1 otherwise.
    ''' </summary>
    Public Sub AdjustScrlCount()

        疚("AdjustScrlCount")

        Dim tMaxDe As Integer = MaxDe

        If 鐐 AndAlso (錺() = False) AndAlso (Mode >= 3) Then
            tMaxDe = LastDe - 1
        End If

        Dim itms As Integer = GetDeCompensation()

        Dim newScrlCount As Integer

        If MaxDspC = 0 Then
            'スクロールできない場合

            newScrlCount = LastDe - itms
        ElseIf TopDe = 0 AndAlso LastDe - itms <= MaxDspC Then
            newScrlCount = 0
        ElseIf LastDe - itms > tMaxDe - MaxDspC Then

            newScrlCount = tMaxDe - MaxDspC
        Else

            newScrlCount = LastDe - itms - 1
        End If

        ' Nothing happens while 炯 is Nothing. Otherwise 幺 receives the larger of newScrlCount and
        ' 玄 - MaxDspC, plus 澑(炯) - 1. Example: newScrlCount 20, 玄 - MaxDspC 15 and 澑 1 give 20.
        If 炯 Is Nothing Then
        ElseIf newScrlCount > 玄 - MaxDspC Then

            幺(炯, newScrlCount + 澑(炯) - 1)

        Else

            幺(炯, 玄 - MaxDspC + 澑(炯) - 1)
        End If


    End Sub

    ''' <summary>
    ''' 整合する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub MakeItemsCoherent()

        疚("MakeItemsCoherent")

        ' As shown, 炮 always returns False, so 謖(4700) runs whenever RunOptionLocalPiece is set.
        If Me.RunOptionLocalPiece AndAlso 炮() = False Then

            Me.謖(4700)
        End If

    End Sub

    Friend Function 炮() As Boolean

        Dim skip_flg As Boolean = False

        Return skip_flg
    End Function

    ''' <summary>
    ''' 趾 therefore always calls MakeItemsCoherent, which still checks RunOptionLocalPiece itself.
    ''' </summary>
    Friend Overrides Sub 趾()

        If 炮() = False Then

            MakeItemsCoherent()
        End If


    End Sub

#End Region '画面移動

#Region "スクリプト"

    ''' <summary>実行物の実行</summary>
    ''' <param name="pm_RmObject">実行物のオブジェクト</param>
    ''' <remarks></remarks>
    Public Function invokeCentral(ByVal pm_RmObject As Object) As Object

        疚("invokeCentral")

        ' The object is passed to 炳 together with -1, and 炳's result is returned unchanged.
        Return 炳(pm_RmObject, -1)

    End Function

#End Region 'スクリプト

#End Region '処理の大きな単位

End Class
