' Handles keyboard input and scrolling for a form, plus dispatch of Central hook calls. 矚 edits
' the item text for each typed character or Backspace and writes it back through 肯. 碌 handles
' key-down navigation and function keys, and passes page keys to 秬 and 祕 and End to 總. 黴 and
' AdjustScrlCount work out scroll positions from TopDe, LastDe, MaxDspC and 簑. invokeCentral
' passes through 枉, which checks the hook-state flags and then hands the call to 埀 or 岷. The
' methods share Mode, CursorDirection, Qx, PxDe, PxEDe and the top-row fields; when Mode is 3, the
' arrow, End and Home keys scroll rows instead of moving the cursor.
Imports LansaTix.Controls8

Partial Public MustInherit Class FormLocalOrOp
    Inherits FormPlatform

    ''' <summary>
    ''' Processes one typed character code for TargetItem. Every early exit returns True, while Stat
    ''' stays False for an accepted character that reaches the end, unless the right-to-left
    ''' multi-character replacement sets it. When IsCalcTargetDE is True, new text is computed but
    ''' not written to TargetControl, and the era and fixed-format paths that would have to write it
    ''' raise instead. The end of the method refreshes Qx, PxDe and PxEDe and passes the final
    ''' KeyAscii, which may have been converted, to 疥.
    ''' </summary>
    Friend Overrides Function 矚(ByVal KeyAscii As Integer, ByVal TargetItem As ItemBase, ByVal TargetControl As Control, ByVal IsCalcTargetDE As Boolean) As Boolean
        Dim Stat As Boolean = False

        ' Each key starts with CursorDirection 1 and 巛 cleared, before any early return, so a
        ' rejected key also leaves them set this way.
        CursorDirection = 1
        巛 = False

        Dim OrgText As String
        Dim SelStart, SelLength As Integer
        Dim IsFull As Boolean
        Dim KeyInChar As Char ' Keyed-In Character
        Dim AllInvalid, Valid As Boolean

        ' ESC is consumed before the output-only test, so it never beeps.
        If KeyAscii = 27 Then
            ''''''''''''''''''''''' 27 ESC
            Return True
        End If

        If Not TargetItem.鼠 Then ''''''''''''''''' Output only
            Beep()
            Return True
        End If

        ' For an item failing either editability test, every key except Enter is refused here;
        ' Enter continues and is handled later, either on the 硼 path or in the Enter case.
        If Not TargetItem.半(Mode) OrElse Not FormSuper.様(TargetItem.餓, ActiveBlockNo) Then
            If KeyAscii <> 13 Then ''''''''''''''' Only Enter is accepted here
                Beep()
                Return True
            End If
        End If

        ' Initialize other variables
        OrgText = FormPlatform.簣(TargetControl)                ' 原文 (old content)
        SelLength = FormPlatform.緡(TargetControl)              ' Select length
        SelStart = FormPlatform.絎(TargetControl)               ' selstart : Start position of selection

        '---------------------------------------
        ' Check whether the item is full-filled
        IsFull = False ' Initialized

        ' IsFull selects the whole-replacement path further down. Class 49 is always full; classes
        ' 50 and 51 are full only with the caret at 0 and a selection at least as long as
        ' 邇(OrgText). The later branches set 扨: 1 for any non-empty selection, 0 for an empty
        ' caret inside the text, and unchanged when there is no selection and the caret is at or
        ' past the end.
        If TargetItem.KeyInOkClass = 49 Then
            ' KeyType = 1 (Date)
            IsFull = True

        ElseIf TargetItem.KeyInOkClass = 50 Then
            ' KeyType = 2 (Month)
            If SelStart = 0 Then
                ' Caret position is zero
                If SelLength >= DOPL.邇(OrgText).Length Then
                    IsFull = True
                End If
            End If

        ElseIf TargetItem.KeyInOkClass = 51 Then
            ' KeyType = 3 (YYYYMM)
            If SelStart = 0 Then
                ' Caret position is zero
                If SelLength >= DOPL.邇(OrgText).Length Then
                    IsFull = True
                End If
            End If

        ElseIf SelStart = 0 AndAlso FormSuper.LenWid(DOPL.麦(OrgText, SelLength)) = TargetItem.MaxLength AndAlso SelLength > 0 Then
            ' Whole text is selected and full-filled MaxLength (item)
            扨 = 1
            IsFull = True
        ElseIf SelLength > 1 Then
            ' A selection longer than one character beeps unless the item is kind 5 or 6 with 勳
            ' set, which is the case the multi-character replacement below handles; the key still
            ' goes on with 扨 = 1.
            If Not ((TargetItem.栢 = 6 OrElse TargetItem.栢 = 5) AndAlso 勳) Then
                Beep()
            End If
            扨 = 1
        ElseIf SelLength = 1 Then
            扨 = 1
        ElseIf SelLength = 0 AndAlso SelStart < OrgText.Length Then
            扨 = 0
        End If

        '---------------------------------------

        If KeyAscii = 32 AndAlso TargetItem.KeyInOkClass = 77 Then
            ' For class 77 a typed space becomes the code of the full-width space, so every later
            ' check and the written text see that character.
            KeyAscii = DOPL.倚("　"c)
        End If

        KeyInChar = DOPL.釆(KeyAscii)

        ' Keys accepted by 硼 for the item's class take the editing path; all others, including
        ' Enter and Backspace, fall to the Select Case at the end.
        Valid = 硼(KeyInChar, TargetItem.KeyInOkClass)
        If Valid Then
            ' Inactive-row counts for the two regions; e.g. with LastDe = 10 and BodyInactive = 2,
            ' body row De = 9 is refused because 9 > 8.
            Dim BodyInactive As Integer = 秕()
            Dim EBodyInactive As Integer = 祟()

            ' Repeats the opening editability test. Other keys were already refused there, so this
            ' can only fire when Enter itself passes 硼, and then 嶂 receives "OutputOnly".
            If Not TargetItem.半(Mode) OrElse Not FormSuper.様(TargetItem.餓, ActiveBlockNo) Then
                WorkBool = 嶂("OutputOnly")
                Return True
            End If

            ' Check item active/inactive relation 
            If Px >= BodyPx AndAlso Px < EBodyPx AndAlso De > LastDe - BodyInactive Then
                WorkBool = 嶂("InActiveDe")
                Return True
            End If

            ' Same rule for the second region (EBodyPx up to TailPx), using LastEDe and its own
            ' inactive count.
            If Px >= EBodyPx AndAlso Px < TailPx AndAlso De > LastEDe - EBodyInactive Then
                WorkBool = 嶂("InActiveDe")
                Return True
            End If

            Dim KeyInStr As String = String.Empty '' This is for Chr$ function 
            ' KeyInStr mirrors KeyInChar as a string for the DOPL lookups below; a NUL character
            ' leaves it empty.
            If KeyInChar <> ChrW(0) Then
                KeyInStr = String.Empty & KeyInChar
            End If

            '' KeyType = 87: Japanese era item
            '' Number 0 - 4 or M/T/S/H is converted to the era character (明 大 昭 平)
            If TargetItem.KeyInOkClass = 87 AndAlso KeyInChar <> ChrW(0) Then

                ' Era input at caret 0: a digit 0–4 picks from the five-character table at
                ' position 椣(KeyInStr) + 1, M/T/S/H pick by their place in "MTSH", an era
                ' character typed directly is kept, and anything else beeps. The caret then
                ' advances one place, and the control receives the new first character followed by
                ' 假(OrgText, 2).
                If SelStart = 0 Then
                    ' Caret position is zero 
                    If DOPL.馬("01234", KeyInStr) > 0 Then
                        ' Number 0 - 4
                        KeyInStr = DOPL.醗("平昭大明平", DOPL.椣(KeyInStr) + 1)
                    ElseIf DOPL.馬("MTSH", KeyInStr.ToUpper()) > 0 Then
                        ' Character (MTSH) 
                        KeyInStr = DOPL.醗("明大昭平", DOPL.馬("MTSH", KeyInStr.ToUpper()))
                    ElseIf DOPL.馬("Mm明Tt大Ss昭Hh平", KeyInStr) = 0 Then
                        ' Not Number or not MTSH
                        Beep()
                        Return True
                    End If

                    ' Move caret to next position
                    SelStart = SelStart + 1
                    If IsCalcTargetDE Then
                        ' A multiline data-assign caller cannot take this edit, so the call raises
                        ' instead of updating the text.
                        Throw New WorkFrameException("｢項目 (" & 溜(譚(Tx)).杤 & ") は､ Multiline 指定の和暦項目なので､ 処理できません｣")
                    Else
                        肯(TargetControl, KeyInStr & DOPL.假(OrgText, 2), SelStart)
                    End If

                    Return True
                End If

                ' If caret position is more than one, cannot change
                If DOPL.馬("Mm明Tt大Ss昭Hh平", KeyInStr) > 0 Then
                    Beep()
                    Return True
                End If
            End If


            ' Fixed-format items: with 扨 = 1 and a selection other than exactly one character, the
            ' key is dropped without a beep. The character under the caret must itself pass 硼 or
            ' be a half- or full-width space, so positions holding characters 硼 rejects cannot be
            ' typed over.
            If TargetItem.款 Then ''''''''''''''''' Fixed Format
                Dim QuoKeyStrokeChar As Char

                ' Get original character at the caret
                QuoKeyStrokeChar = DOPL.駒(OrgText, SelStart + 1)

                If 扨 = 1 AndAlso SelLength <> 1 Then
                    Return True
                End If

                If Not 硼(QuoKeyStrokeChar, TargetItem.KeyInOkClass) AndAlso QuoKeyStrokeChar <> " "c AndAlso QuoKeyStrokeChar <> "　"c Then
                    Beep()
                    Return True
                End If
            End If

            ' KeyAscii and KeyInStr are rebuilt from KeyInChar so the overwrite code and the final
            ' 疥 call use the character that was validated.
            KeyAscii = DOPL.倚(KeyInChar)

            KeyInStr = String.Empty '' This is for Chr$ function
            If KeyInChar <> ChrW(0) Then
                KeyInStr = String.Empty & KeyInChar
            End If

            ' Full items: OrgText is replaced by 醗(OrgText, SelStart + 1) and written back with
            ' the caret unchanged; KeyInChar itself is not added on this path.
            If IsFull Then
                OrgText = DOPL.醗(OrgText, SelStart + 1)
                If IsCalcTargetDE Then ''''''''''''' A caller is DataAssign?
                Else
                    肯(TargetControl, OrgText, SelStart)
                End If

            ElseIf 扨 >= 1 Then
                Dim NextChar As Char

                NextChar = DOPL.駒(OrgText, SelStart + 1)
                If NextChar = ChrW(0) OrElse NextChar = " "c OrElse NextChar = "\"c OrElse NextChar = "　"c Then
                    ' Spaces or sign: go on
                ElseIf Not 硼(NextChar, TargetItem.KeyInOkClass) Then
                    If SelLength <= 1 Then
                        Beep()
                    End If
                    Return True
                End If

                ' Numeric items (樌): a non-digit key that differs from the character under the
                ' caret is checked against that character. '+' may replace '-', NUL or space; '-'
                ' may replace only NUL or space; '.' is refused when 槊 is set and the text already
                ' has a point or FormatChr has none; any other non-digit beeps.
                If TargetItem.樌 Then
                    NextChar = DOPL.駒(OrgText, SelStart + 1)

                    If KeyInChar <> NextChar AndAlso KeyInChar <> ChrW(0) AndAlso DOPL.馬("0123456789 ", KeyInStr) = 0 Then
                        Select Case KeyInChar
                            Case "+"c
                                If NextChar <> "-"c AndAlso NextChar <> ChrW(0) AndAlso NextChar <> " "c Then
                                    Beep()
                                    Return True
                                End If
                            Case "-"c
                                Select Case NextChar
                                    Case ChrW(0), " "c
                                        ' IGNORE
                                    Case Else
                                        Beep()
                                        Return True
                                End Select
                            Case "."c
                                If TargetItem.槊 Then
                                    If DOPL.馬(OrgText, ".") > 0 OrElse DOPL.馬(TargetItem.FormatChr, ".") = 0 Then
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

                ' Multi-character replacement for item kind 5 or 6 with 勳. The selection becomes
                ' one character, and spaces are added so that LenWid stays the same; e.g.
                ' replacing a selection of LenWid 3 with a character of LenWid 1 passes 2 to 儖.
                ' With 堪 = 0 the padding goes after the text; otherwise it goes before it and Stat
                ' becomes True. The exception fires when LenWid of 儖(character, 1) differs from
                ' LenWid of the character alone.
                If SelLength > 1 Then
                    If TargetItem.栢 = 6 OrElse TargetItem.栢 = 5 Then
                        If 勳 Then
                            ' Caret objects multi-char 
                            If TargetItem.堪 = 0 Then
                                ' LTR
                                If FormSuper.LenWid(DOPL.儖(DOPL.釆(KeyAscii), 1)) <> FormSuper.LenWid(String.Empty & DOPL.釆(KeyAscii)) Then
                                    Throw New WorkFrameException("88720,EH_KeyPress")
                                End If
                                OrgText = DOPL.麦(OrgText, SelStart) & DOPL.釆(KeyAscii) & DOPL.假(OrgText, SelStart + SelLength + 1) & DOPL.儖(" "c, FormSuper.LenWid(DOPL.假(FormPlatform.簣(TargetControl), SelStart + 1, SelLength)) - FormSuper.LenWid(DOPL.儖(DOPL.釆(KeyAscii), 1)))
                            Else
                                ' RTL
                                If FormSuper.LenWid(DOPL.儖(DOPL.釆(KeyAscii), 1)) <> FormSuper.LenWid(String.Empty & DOPL.釆(KeyAscii)) Then
                                    Throw New WorkFrameException("88730,EH_KeyPress")
                                End If
                                OrgText = DOPL.儖(" "c, FormSuper.LenWid(DOPL.假(FormPlatform.簣(TargetControl), SelStart + 1, SelLength)) - FormSuper.LenWid(DOPL.儖(DOPL.釆(KeyAscii), 1))) & DOPL.麦(OrgText, SelStart) & DOPL.釆(KeyAscii) & DOPL.假(OrgText, SelStart + SelLength + 1)
                                Stat = True
                            End If
                            ' Skips the single-character overwrite so the padded text is written
                            ' exactly as built.
                            GoTo EndOfInsOvr

                        End If
                    End If
                End If

                ' Overwrite the character at the caret
                If OrgText.Length >= SelStart + 1 Then
                    OrgText = DOPL.麦(OrgText, SelStart) & DOPL.釆(KeyAscii) & DOPL.假(OrgText, SelStart + 2)
                End If
EndOfInsOvr:
                ' With IsCalcTargetDE set, the result stays in OrgText only; the control is
                ' updated only for an ordinary key press.
                If IsCalcTargetDE Then ''''''''''''' A caller is DataAssign?
                Else
                    肯(TargetControl, OrgText, SelStart)
                End If

            ElseIf TargetItem.樌 AndAlso KeyInChar <> ChrW(0) AndAlso DOPL.馬("0123456789 ", KeyInStr) = 0 Then
                Dim LeftStr As String ' original string
                Dim PrevChar As Char = ChrW(0)

                If SelStart > 0 Then
                    PrevChar = DOPL.型(OrgText, SelStart)           '原文 (old content)
                End If

                LeftStr = DOPL.麦(OrgText, SelStart).Trim()

                Select Case KeyInChar
                    Case "+"c

                        If LeftStr IsNot Nothing AndAlso LeftStr.Length <> 0 AndAlso PrevChar <> "\"c Then
                            Beep()
                            Return True
                        End If

                    Case "-"c

                        If LeftStr IsNot Nothing AndAlso LeftStr.Length <> 0 AndAlso PrevChar <> "\"c Then
                            Beep()
                            Return True
                        End If

                    Case "."c
                        If TargetItem.槊 Then
                            If DOPL.馬(OrgText, ".") > 0 OrElse DOPL.馬(TargetItem.FormatChr, ".") = 0 Then
                                Beep()
                                Return True
                            End If
                        End If
                    Case Else
                        Beep()
                        Return True

                End Select
            End If

            ''' Set Draw Parameter
            ''' Set OthersChanged = 2     'Draw Acording OthersChanged Info
            TargetItem.旧 = 2


        Else  '' 分類不許可キー（modifier keys and function keys）
            ' Keys refused by 硼: Enter and Backspace set Stat to True, and any other key beeps.
            Select Case KeyAscii
                ''''''''''''''''''''''''''''''''''''''''''''''' 13 ENTER (return key)
                Case 13

                    Stat = True

                    ''''''''''''''''''''''''''''''''''''''''''' 08 BS (backspace key)
                Case 8

                    Stat = True

                    ' Backspace is ignored, without a beep, in Mode 3, for class 45, for TypeA 73
                    ' or 75, for TypeA 76 when 蚓 is set, and for items failing the editability
                    ' tests.
                    If Mode = 3 Then
                        Return True
                    End If

                    If TargetItem.KeyInOkClass = 45 Then
                        Return True
                    End If

                    If TargetItem.TypeA = 73 OrElse TargetItem.TypeA = 75 Then
                        Return True
                    End If

                    If 蚓 AndAlso TargetItem.TypeA = 76 Then
                        Return True
                    End If

                    If Not TargetItem.半(Mode) OrElse Not FormSuper.様(TargetItem.餓, ActiveBlockNo) Then
                        Return True
                    End If

                    ' Fixed-format Backspace: when 硼 accepts a space, the piece at SelStart + 1 is
                    ' replaced by 儖 of a space with that piece's LenWid, so the total width does
                    ' not change.
                    If TargetItem.款 Then
                        If 硼(" "c, TargetItem.KeyInOkClass) Then
                            OrgText = DOPL.麦(OrgText, SelStart) & DOPL.儖(" "c, FormSuper.LenWid(DOPL.醗(OrgText, SelStart + 1))) & DOPL.假(OrgText, SelStart + 2)
                        End If

                        AllInvalid = True
                        ' The loop moves SelStart left until it passes a valid character. SelStart returns to the
                        ' control's selection start only when no character before it was valid.
                        Do While SelStart > 0
                            Dim PrevChar As Char = DOPL.型(OrgText, SelStart)
                            SelStart = SelStart - 1
                            If 硼(PrevChar, TargetItem.KeyInOkClass) Then
                                AllInvalid = False
                                Exit Do
                            End If
                        Loop

                        If AllInvalid Then
                            SelStart = FormPlatform.絎(TargetControl)
                        End If

                        ' TpStr receives the new text before 肯 writes it with the moved caret;
                        ' multiline callers raise instead.
                        TargetItem.TpStr = OrgText
                        If IsCalcTargetDE Then
                            Throw New WorkFrameException("｢項目 (" & 溜(譚(Tx)).杤 & ") は､ Multiline 指定の固定フォーマット項目なので､ 処理できません｣")
                        Else
                            肯(TargetControl, TargetItem.TpStr, SelStart)
                        End If

                        ' After a Backspace edit the item gets StatusC = 1 and the control gets
                        ' 撈(1); items with 鼠 set or TypeA 73 or 75 also get 枯.
                        TargetItem.涵()
                        TargetItem.StatusC = 1
                        FormPlatform.隴(TargetControl, 撈(1))

                        If TargetItem.鼠 OrElse TargetItem.TypeA = 73 OrElse TargetItem.TypeA = 75 Then
                            FormPlatform.駑(TargetControl, 枯)
                        End If

                        Return True
                    End If
                    ' Variable-length items (MaxLength 0): at caret 0 the text goes through 博 with
                    ' Length − 1; otherwise the parts on either side of SelStart are joined and
                    ' the caret steps back one. The result is round-tripped through 赱 and 賺, so
                    ' TpStr holds the formatted value.
                    If TargetItem.MaxLength = 0 Then
                        ''''''''''''''''''''''''''' 可変長の項目の処理ルーチン
                        If SelStart = 0 Then
                            If OrgText.Length > 0 Then
                                OrgText = DOPL.博(OrgText, OrgText.Length - 1)
                            End If
                        Else
                            OrgText = DOPL.麦(OrgText, SelStart - 1) & DOPL.假(OrgText, SelStart + 1)
                            SelStart = SelStart - 1
                        End If
                        Dim Value As Object
                        Value = TargetItem.赱(OrgText)
                        TargetItem.TpStr = TargetItem.賺(Value, TargetItem.梃, False)

                    Else
                        '之後の文字列を左詰めし、右側にスペースを補填する
                        If TargetItem.堪 = 1 Then
                            Dim OrgLength As Integer
                            OrgLength = OrgText.Length
                            ' Deleting a decimal point can make the number too long. The text
                            ' without that point is parsed and formatted, and Backspace beeps if
                            ' the trimmed length exceeds MaxLength, or exceeds MaxLength − 1 for
                            ' kind 14 when the text has no '-'.
                            If TargetItem.樌 = True Then
                                If SelStart > 0 Then
                                    If DOPL.型(OrgText, SelStart) = "."c AndAlso TargetItem.槊 Then
                                        Dim CheckValue As Object
                                        Dim CheckedLength As Integer
                                        CheckValue = TargetItem.赱(DOPL.麦(OrgText, SelStart - 1) & DOPL.假(OrgText, SelStart + 1))
                                        CheckedLength = TargetItem.賺(CheckValue, TargetItem.梃, True).Trim.Length
                                        If CheckedLength > TargetItem.MaxLength OrElse (CheckedLength > TargetItem.MaxLength - 1 AndAlso TargetItem.栢 = 14 AndAlso DOPL.馬(OrgText, "-") = 0) Then
                                            Beep()
                                            Return True
                                        End If
                                    End If
                                End If
                            End If


                            Dim LeftPart As String '文字列の左部の分
                            ' The text is rebuilt around SelStart when the character before the
                            ' caret passes 硼; otherwise, for SelStart > 1, it is rebuilt around
                            ' SelStart − 1. Leading spaces of matching LenWid keep the length
                            ' fixed, and an empty 邇(OrgText) gives MaxLength spaces. With SelStart
                            ' = 1 and a rejected character OrgText is left as is, and at caret 0
                            ' nothing changes.
                            If SelStart > 0 Then
                                If 硼(DOPL.型(OrgText, SelStart), TargetItem.KeyInOkClass) Then
                                    LeftPart = DOPL.麦(OrgText, SelStart)
                                    If OrgText IsNot Nothing AndAlso DOPL.邇(OrgText).Length <> 0 Then
                                        OrgText = DOPL.儖(" "c, FormSuper.LenWid(DOPL.醗(LeftPart, 1))) & DOPL.麦(LeftPart, LeftPart.Length - 1) & DOPL.博(OrgText, OrgLength - SelStart)
                                    Else
                                        OrgText = DOPL.儖(" "c, TargetItem.MaxLength)
                                    End If
                                ElseIf SelStart > 1 Then
                                    ' この時点でPx>0が保証されている。
                                    Dim StringL As String '文字列の左部の分
                                    StringL = DOPL.麦(OrgText, SelStart - 1)
                                    If OrgText IsNot Nothing AndAlso DOPL.邇(OrgText).Length <> 0 Then
                                        OrgText = DOPL.儖(" "c, FormSuper.LenWid(DOPL.醗(StringL, 1))) & DOPL.麦(StringL, StringL.Length) & DOPL.博(OrgText, OrgLength - SelStart)
                                    Else
                                        OrgText = DOPL.儖(" "c, TargetItem.MaxLength)
                                    End If
                                End If
                            Else
                                Return True
                            End If
                            '' In case of zero suppress '0000' then replace to '    '
                            'Zero Suppresion 
                            If TargetItem.樌 Then
                                Dim TpPx As Object
                                TpPx = TargetItem.赱(OrgText)
                                If TargetItem.權 = True Then
                                    If TpPx Is Nothing Then
                                        '' Nothing converted: Px = original string length
                                        SelStart = OrgLength
                                    ElseIf CType(TpPx, WrpInteger).intValue() = 0 Then
                                        OrgText = String.Empty
                                        SelStart = OrgLength
                                    End If
                                Else
                                    If TpPx Is Nothing Then
                                        SelStart = OrgLength
                                    ElseIf CType(TpPx, WrpDecimal).equals(New WrpDecimal(Decimal.Zero)) Then
                                        OrgText = String.Empty
                                        SelStart = OrgLength
                                    End If

                                End If

                            End If

                            '値の表示

                            Dim Value As Object
                            Value = TargetItem.赱(OrgText)
                            TargetItem.TpStr = TargetItem.賺(Value, TargetItem.梃, False)

                            ' The caret then moves right, bounded by the old text length, until
                            ' the character after it in the formatted TpStr passes 硼, so it does
                            ' not stop on a character that 硼 rejects.
                            Do While SelStart < OrgLength
                                If 硼(DOPL.型(TargetItem.TpStr, SelStart + 1), TargetItem.KeyInOkClass) Then
                                    Exit Do
                                End If
                                SelStart = SelStart + 1
                            Loop

                        Else

                            ' With 樌 and 們 both set, OrgText becomes 麦(OrgText, SelStart); it is
                            ' then reformatted and the caret goes to 0.
                            If TargetItem.樌 AndAlso 們 = True Then
                                OrgText = DOPL.麦(OrgText, SelStart)
                                Dim Value As Object
                                Value = TargetItem.赱(OrgText)
                                TargetItem.TpStr = TargetItem.賺(Value, TargetItem.梃, False)
                                SelStart = 0
                            Else
                                ' Otherwise the text is rebuilt around the caret with trailing
                                ' spaces of matching LenWid, and the caret steps back one; at
                                ' caret 0 the padding uses the LenWid of 醗(OrgText, 1). The zero
                                ' check below empties the text but, unlike the other branch,
                                ' leaves the caret where it is.
                                If SelStart = 0 Then
                                    If OrgText IsNot Nothing AndAlso DOPL.邇(OrgText).Length <> 0 Then
                                        OrgText = DOPL.博(OrgText, OrgText.Length - 1) & DOPL.儖(" "c, FormSuper.LenWid(DOPL.醗(OrgText, 1)))
                                    Else
                                        OrgText = DOPL.儖(" "c, TargetItem.MaxLength)
                                    End If
                                Else
                                    OrgText = DOPL.麦(OrgText, SelStart - 1) & DOPL.假(OrgText, SelStart + 1) & DOPL.儖(" "c, FormSuper.LenWid(DOPL.醗(OrgText, SelStart)))
                                    SelStart = SelStart - 1
                                End If

                                'Zero Suppresion 
                                If TargetItem.樌 Then

                                    Dim TpPx As Object
                                    TpPx = TargetItem.赱(OrgText)
                                    If TargetItem.權 = True Then
                                        If TpPx Is Nothing Then
                                        ElseIf CType(TpPx, WrpInteger).intValue() = 0 Then
                                            OrgText = String.Empty
                                        End If
                                    Else
                                        If TpPx Is Nothing Then
                                        ElseIf CType(TpPx, WrpDecimal).equals(New WrpDecimal(Decimal.Zero)) Then
                                            OrgText = String.Empty
                                        End If
                                    End If

                                End If

                                '値の表示

                                Dim Value As Object
                                Value = TargetItem.赱(OrgText)
                                TargetItem.TpStr = TargetItem.賺(Value, TargetItem.梃, False)

                            End If
                        End If

                    End If
                    ' Both branches write TpStr with the new caret, so multiline callers are
                    ' updated here too, unlike on the fixed-format path, which raises.
                    If IsCalcTargetDE Then
                        肯(TargetControl, TargetItem.TpStr, SelStart)
                    Else
                        肯(TargetControl, TargetItem.TpStr, SelStart)
                    End If

                    TargetItem.涵()
                    TargetItem.StatusC = 1
                    FormPlatform.隴(TargetControl, 撈(1))

                    If TargetItem.鼠 OrElse TargetItem.TypeA = 73 OrElse TargetItem.TypeA = 75 Then
                        FormPlatform.駑(TargetControl, 枯)
                    End If

                    ''''''''''''''''''''''''''''''''''''''''''' 27ESC (Escape key)
                Case 27

                    ''''''''''''''''''''''''''''''''''''''''''''''''''' all other keys
                Case Else

                    Stat = True

                    Beep()

            End Select

        End If

        ' Refreshes the shared position state for every key that gets this far: PxDe and PxEDe are
        ' De scaled by BodyV and by EBodyV.
        Qx = 譚(Tx)
        PxDe = BodyV * De
        PxEDe = EBodyV * De

        疥(KeyAscii, "p"c)

        Return Stat

    End Function
#Region "TAB CURSOR"
    ''' <summary>
    ''' Handles key-down for cursor movement and function keys. In Mode 3 the arrows scroll each
    ''' non-empty region by one row without redraw (Up and Left back, Down and Right forward). In
    ''' other modes they set CursorDirection to 4, 3, 1 or 2 and call the matching move. It returns
    ''' True for every key except Alt+F4, which returns False.
    ''' </summary>
    Friend Overrides Function 碌(ByVal KeyCode As System.Windows.Forms.Keys, ByVal Shift As Integer) As Boolean

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''' KEY PROCESS

        ''''''''''''''''''''''''''''''''''''''''''''''' UP and DOWN ARRROW Key
        If KeyCode = Keys.Up AndAlso Shift = 0 Then
            If Mode = 3 Then
                If BodyN > 0 Then
                    胥(TopDe - 1, False)
                End If

                If EBodyN > 0 Then
                    膂(TopEDe - 1, False)
                End If

            Else
                CursorDirection = 4
                WorkBool = 塹(ControlsC)
            End If

        ElseIf KeyCode = Keys.Down AndAlso Shift = 0 Then

            If Mode = 3 Then
                If BodyN > 0 Then
                    胥(TopDe + 1, False)
                End If

                If EBodyN > 0 Then
                    膂(TopEDe + 1, False)

                End If

            Else
                CursorDirection = 3
                WorkBool = 壥(-1)

            End If

        ElseIf KeyCode = Keys.Right AndAlso Shift = 0 Then

            If Mode = 3 Then
                If BodyN > 0 Then
                    胥(TopDe + 1, False)
                End If

                If EBodyN > 0 Then
                    膂(TopEDe + 1, False)

                End If


            Else
                CursorDirection = 1
                巛 = False

                WorkBool = 嬶(-1)
            End If

        ElseIf KeyCode = Keys.Left AndAlso Shift = 0 Then
            If Mode = 3 Then
                If BodyN > 0 Then
                    胥(TopDe - 1, False)
                End If

                If EBodyN > 0 Then
                    膂(TopEDe - 1, False)

                End If


            Else
                CursorDirection = 2
                WorkBool = 嫋(ControlsC)
            End If

        Else
            ' F16 raises when both 遲 and 鄂 are set, before any other handling of the key.
            If 遲 AndAlso 鄂 AndAlso KeyCode = Keys.F16 Then
                Throw New WorkFrameException("33710,EH_CursorRestKeyDown")
            End If
            ' Execute or Return without modifiers is always consumed. When 鰡 is set, KeyDownMode
            ' is 3 and 嶂("IndicateE") returns False, 舷 becomes 9, and myTimer is given 10 and
            ' passed to 鎖. With modifiers held, these keys fall through to the checks below and
            ' beep unless Shift is 4.
            If KeyCode = Keys.Execute OrElse KeyCode = Keys.Return Then '' Execute KeyDown event handler
                If Shift = 0 Then
                    ''Return key was moved into here from the out line therefore
                    ''it becomes possible to use the ModifierKeys.
                    If 鰡 AndAlso KeyDownMode = 3 Then
                        If 嶂("IndicateE") Then
                            Return True
                        End If
                        舷 = 9 '9 = Max slide option
                        FormPlatform.栽(myTimer, 10)
                        FormPlatform.鎖(myTimer)
                    End If
                    Return True
                End If
            End If

            ' End and Home: in Mode 3 each non-empty region jumps to its last row (MaxDe, MaxEDe)
            ' or to row 0; in other modes the move goes through 總 or 埒.
            If KeyCode = Keys.End AndAlso Shift = 0 Then
                ' Y軸移動
                CursorDirection = 2
                If BodyN > 0 AndAlso Mode = 3 Then
                    胥(MaxDe, False)
                End If

                If EBodyN > 0 AndAlso Mode = 3 Then
                    膂(MaxEDe, False)
                End If

                If Mode <> 3 Then
                    ' X軸移動
                    總()
                End If

            ElseIf KeyCode = Keys.Home AndAlso Shift = 0 Then
                ' Y軸移動
                CursorDirection = 1
                巛 = False
                If BodyN > 0 AndAlso Mode = 3 Then
                    胥(0, False)
                End If


                If EBodyN > 0 AndAlso Mode = 3 Then
                    膂(0, False)

                End If

                If Mode <> 3 Then
                    ' X軸移動
                    埒()
                End If

            ElseIf KeyCode = Keys.Next AndAlso Shift = 0 Then

                秬(True)

            ElseIf KeyCode = Keys.Prior AndAlso Shift = 0 Then

                祕(True)

            Else
                ' Bare Shift, Ctrl and Alt presses are consumed silently.
                If KeyCode = Keys.ShiftKey OrElse KeyCode = Keys.ControlKey OrElse KeyCode = Keys.Menu Then
                    Return True
                End If

                ' Function keys F1–F12, plus F13 when 們 is set. Shift is read as the 1/2/4 mask,
                ' so (Shift And 6) = 4 means Alt without Ctrl. Otherwise PxDe and PxEDe are
                ' refreshed before 鎬, which runs only when Operable is set and Prohibited is not,
                ' and 鴈(109) follows in every case.
                If (KeyCode >= Keys.F1 AndAlso KeyCode <= Keys.F12) OrElse (們 AndAlso KeyCode = Keys.F13) Then
                    If KeyCode = Keys.F4 AndAlso (Shift And 6) = 4 Then
                        Return False
                    End If
                    PxDe = BodyV * De
                    PxEDe = EBodyV * De
                    If Operable AndAlso Not Prohibited Then
                        鎬(KeyCode, Shift)
                    End If
                    鴈(109)

                    ' Unmodified F10 also queues an ESC keystroke through SendKeys.
                    If KeyCode = Keys.F10 AndAlso Shift = 0 Then
                        System.Windows.Forms.SendKeys.Send("{ESC}")
                    End If
                    Return True
                End If

                ' Any other key beeps unless Shift is exactly 4.
                If Shift <> 4 Then
                    Beep()
                End If

            End If

        End If

        Return True

    End Function
    ''' <summary>
    ''' In Mode 3 without 鈿, this only calls 岶(10000). Otherwise it searches backwards from
    ''' ControlsC. Reaching EBodyTx, when the body has rows, jumps to 込, and reaching TailTx, when
    ''' the extra body has rows, jumps to 克, both before the decrement; e.g. starting at EBodyTx,
    ''' the first index tested is 込 − 1. The first index for which 屎 holds goes to 寫, and if none
    ''' does, 岶(-1) is called.
    ''' </summary>
    Private Sub 總()

        ''''''''''''''''''''''''''''''''''' Initialize  Px
        If Mode = 3 AndAlso Not 鈿 Then
            岶(10000)
            Exit Sub
        End If
        Dim TpTx As Integer

        TpTx = ControlsC

        Do While TpTx >= 0

            If BodyN > 0 Then
                If TpTx = EBodyTx Then
                    TpTx = 込
                End If
            End If
            If EBodyN > 0 Then
                If TpTx = TailTx Then
                    TpTx = 克
                End If
            End If
            TpTx = TpTx - 1
            If TpTx >= 0 Then
                If 屎(nb(謐(TpTx)).TypeA, TpTx) Then
                    寫(TpTx)
                    Exit Sub
                End If
            End If

        Loop

        ''''''''''''''''''''''''''' Set Block No
        岶(-1)

    End Sub
    ''' <summary>
    ''' Page-up. Bit 1 of 鸛 enables paging the body by 賣 rows, and bit 2 the extra body by 貍 rows.
    ''' From a key, redraw is requested only outside Mode 3; otherwise it is always requested. With
    ''' 逹 set, the extra body is not moved on its own: it only records PageUpDownObject 2 and
    ''' compares against the body's TopDe. Each check that finds the top row unchanged calls 睿.
    ''' </summary>
    Friend Overrides Sub 祕(ByVal FromKey As Boolean)
        Dim PreTopDe As Integer

        ''''PageUpKey in Tab  ''''Vantive[1241]
        If BodyN > 0 Then
            PreTopDe = TopDe
            If (鸛 And 1) > 0 Then
                If FromKey = True Then
                    胥(TopDe - 賣, Not Mode = 3)
                Else
                    胥(TopDe - 賣, True)
                End If
                PageUpDownObject = 1
                If PreTopDe = TopDe Then
                    睿()
                End If
            End If
            If 逹 Then
                If (鸛 And 2) > 0 Then
                    PageUpDownObject = 2
                    If PreTopDe = TopDe Then
                        睿()
                    End If
                End If
            End If
        End If

        If EBodyN > 0 Then
            If Not 逹 Then
                PreTopDe = TopEDe
                If (鸛 And 2) > 0 Then
                    If FromKey = True Then
                        膂(TopEDe - 貍, Not Mode = 3)
                    Else
                        膂(TopEDe - 貍, True)
                    End If
                    PageUpDownObject = 2
                    If PreTopDe = TopEDe Then
                        睿()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Page-down, mirroring 祕 with 賣 and 貍 added and 矍 called when the top row did not move. Rows
    ''' move only when MaxDspC, or MaxEDspC for the extra body, is positive, so with zero visible
    ''' rows the top stays put and 矍 is called.
    ''' </summary>
    Friend Overrides Sub 秬(ByVal FromKey As Boolean)
        Dim PreTopDe As Integer

        ''''PageDownKey in Tab
        If BodyN > 0 Then
            PreTopDe = TopDe
            If (鸛 And 1) > 0 Then
                If MaxDspC > 0 Then
                    If FromKey = True Then
                        胥(TopDe + 賣, Not Mode = 3)
                    Else
                        胥(TopDe + 賣, True)
                    End If
                End If
                PageUpDownObject = 1
                If PreTopDe = TopDe Then
                    矍()
                End If
            End If
            If 逹 Then
                If (鸛 And 2) > 0 Then
                    PageUpDownObject = 2
                    If PreTopDe = TopDe Then
                        矍()
                    End If
                End If
            End If
        End If

        If EBodyN > 0 Then
            If Not 逹 Then
                PreTopDe = TopEDe
                If (鸛 And 2) > 0 Then
                    If MaxEDspC > 0 Then
                        If FromKey = True Then
                            膂(TopEDe + 貍, Not Mode = 3)
                        Else
                            膂(TopEDe + 貍, True)
                        End If
                    End If
                    PageUpDownObject = 2
                    If PreTopDe = TopEDe Then
                        矍()
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the change to apply to TopDe so that TargetDe comes into view. Limit is LastDe − 1
    ''' when 蓖 is set, 竝() is False and Mode ≥ 3; otherwise it is MaxDe. Several cases return 0 when
    ''' the active rows already fit. The result is clamped: e.g. TopDe = 5 with a shift of −8 gives
    ''' −5 (top row 0), and NextReference 20, MaxDspC 10, TopDe 8 with a shift of 5 gives 2, so the
    ''' top stops at 10.
    ''' </summary>
    Private Function 黴(ByVal TargetDe As Integer) As Integer
        Dim ScrollShift As Integer
        Dim NextReference As Integer
        Dim Limit As Integer

        If 蓖 AndAlso Not 竝() AndAlso Mode >= 3 Then
            Limit = LastDe - 1
        Else
            Limit = MaxDe
        End If

        Dim InactiveCount As Integer

        ''''   入力表示の行数
        InactiveCount = 秕()

        If MaxDspC = 0 Then
            If LastDe - InactiveCount <= 0 Then
                ScrollShift = 0
            Else
                If TargetDe > LastDe - InactiveCount Then
                    ScrollShift = 0
                Else
                    ScrollShift = TargetDe - TopDe
                End If
            End If
        ElseIf MaxDspC >= MaxDe Then  ''''' Vantive [3502]
            ScrollShift = 0
        ElseIf TopDe = 0 AndAlso LastDe - InactiveCount <= MaxDspC AndAlso 簑 <= MaxDspC Then
            ScrollShift = 0

        ElseIf TargetDe < 簑 - MaxDspC AndAlso 簑 >= Limit Then
            ScrollShift = TargetDe - TopDe
        ElseIf TargetDe >= 簑 - MaxDspC AndAlso 簑 > LastDe Then
            ScrollShift = 簑 - MaxDspC - TopDe
        ElseIf TargetDe >= LastDe - InactiveCount AndAlso TargetDe >= 簑 - MaxDspC Then
            ''''' Vantive [3785]
            ScrollShift = LastDe - InactiveCount - 1 - TopDe
        ElseIf TopDe = 0 AndAlso LastDe - InactiveCount <= MaxDspC Then
            ScrollShift = 0
        Else
            ScrollShift = TargetDe - TopDe
        End If

        ' NextReference is the larger of Limit and 簑; the upper clamp applies only when
        ' NextReference − MaxDspC is positive.
        If Limit > 簑 Then
            NextReference = Limit
        Else
            NextReference = 簑
        End If

        If TopDe + ScrollShift < 0 Then
            黴 = 0 - TopDe
        ElseIf TopDe + ScrollShift > NextReference - MaxDspC AndAlso _
                NextReference - MaxDspC > 0 Then
            黴 = NextReference - MaxDspC - TopDe
        Else
            黴 = ScrollShift
        End If

    End Function

    ''' <summary>
    ''' Derives a scroll count from the active rows and passes it to 斛 through 塾 when 斛 exists. With
    ''' MaxDspC = 0 the count is LastDe minus 秕(); when all active rows fit from the top it is 0;
    ''' past Limit − MaxDspC it is capped there; otherwise it is one less than the active row count.
    ''' The value passed is the larger of that count and 簑 − MaxDspC, plus 麥(斛) − 1; e.g. count 12,
    ''' 簑 30, MaxDspC 10 passes 20 + 麥(斛) − 1.
    ''' </summary>
    Public Sub AdjustScrlCount()
        餅("AdjustScrlCount")

        Dim Px1 As Integer
        Dim ScrollCount As Integer
        Dim Limit As Integer

        If 蓖 AndAlso Not 竝() AndAlso Mode >= 3 Then
            Limit = LastDe - 1
        Else
            Limit = MaxDe
        End If
        ''''   入力表示の行数
        Px1 = 秕()

        If MaxDspC = 0 Then
            ScrollCount = LastDe - Px1
        ElseIf TopDe = 0 AndAlso LastDe - Px1 <= MaxDspC Then
            ScrollCount = 0

        ElseIf LastDe - Px1 > Limit - MaxDspC Then
            ScrollCount = Limit - MaxDspC

        Else
            ScrollCount = LastDe - Px1 - 1
        End If
        '''''''''''''''''''''''''''''''''' problemno 868
        ' Only change FreeCellOrigin scrlc here
        If 斛 Is Nothing Then
            ' IGNORE 
        Else
            If ScrollCount > 簑 - MaxDspC Then
                FormPlatform.塾(斛, ScrollCount + FormPlatform.麥(斛) - 1)
            Else
                FormPlatform.塾(斛, 簑 - MaxDspC + FormPlatform.麥(斛) - 1)
            End If
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Because MakeItemsCoherent_MustBeInvoked returns False, 听(4700) is called whenever
    ''' RunOptionLocalPiece is set.
    ''' </summary>
    Public Sub MakeItemsCoherent()
        餅("MakeItemsCoherent")
        If RunOptionLocalPiece AndAlso Not MakeItemsCoherent_MustBeInvoked() Then
            听(4700)
        End If
    End Sub

    ''' <summary>
    ''' Result is fixed at False, so both callers here take their not-invoked branch.
    ''' </summary>
    Friend Function MakeItemsCoherent_MustBeInvoked() As Boolean
        Dim Result As Boolean

        Result = False

        Return Result
    End Function

    ''' <summary>
    ''' Calls MakeItemsCoherent every time, since the guard returns False.
    ''' </summary>
    Friend Overrides Sub 鸚()
        If Not MakeItemsCoherent_MustBeInvoked() Then
            MakeItemsCoherent()
        End If
    End Sub

    ''' <summary>
    ''' Public entry point that calls 枉 with ItemIndex −1, its screen-level case.
    ''' </summary>
    Public Function invokeCentral(ByVal pm_Object As Object) As Object

        餅("invokeCentral")
        invokeCentral = 枉(pm_Object, -1)
    End Function

    ''' <summary>
    ''' Runs a Central hook for the screen (ItemIndex &lt; 0) or for item 有(ItemIndex). Guards are
    ''' checked in order. An unfinished BeginPrg raises; the flag tested is 皰 with
    ''' RunOptionLocalPiece and BeginPrgDone otherwise. After Close (康 or 伍) the call returns
    ''' Nothing. During initial-value or Recalc processing it raises unless 両 is set. Inside Local
    ''' (哺) or Central (咯) it raises. DebugConfig only adds a message box before each outcome.
    ''' </summary>
    Friend Function 枉(ByVal Arg As Object, ByVal ItemIndex As Integer) As Object
        Dim PrevOperationType As Char      ''原文 (old content) : 前の実績
        Dim カレント操作 As Char
        Dim CostCenterString As String              ''原文 (old content) : 個所文字列

        If ItemIndex < 0 Then
            CostCenterString = "画面対応 (" & MainForm & ") の"
        Else
            CostCenterString = "項目対応 (" & 溜(有(ItemIndex)).杤 & ") の"
        End If

        If (RunOptionLocalPiece AndAlso Not 皰) OrElse Not (RunOptionLocalPiece OrElse BeginPrgDone) Then
            If DebugConfig Then
                猾(myForm, "■ デバッグ支援情報: " & CostCenterString & " invokeCentral が呼び出されましたが､ まだ BeginPrg フックメソッドの処理が完了していないので受け付けることができません。", MsgBoxStyle.Exclamation, "デバッグ支援情報")
            End If
            Throw New WorkFrameException("｢BeginPrg フックメソッドの処理が未完了なので使用できません (invokeCentral)｣")
        End If

        If 康 OrElse 伍 Then
            If DebugConfig Then
                猾(myForm, "■ デバッグ支援情報: " & CostCenterString & " invokeCentral が呼び出されましたが､ すでに Close フックメソッドの処理が完了しているので受け付けることができません。", MsgBoxStyle.Exclamation, "デバッグ支援情報")
            End If
            Return Nothing
        End If
        If Not 両 Then
            If RecalcMode OrElse DerivedByInitVal Then
                If DebugConfig Then
                    猾(myForm, "■ デバッグ支援情報: " & CostCenterString & " invokeCentral が呼び出されましたが､ I/R 処理中 (初期値派生処理中または Recalc モード) なので受け付けることができません。", MsgBoxStyle.Exclamation, "デバッグ支援情報")
                End If
                Throw New WorkFrameException("｢I/R 処理中 (初期値派生処理中または Recalc モード) なので使用できません (invokeCentral)｣")
            End If
        End If
        If 哺 Then
            If DebugConfig Then
                猾(myForm, "■ デバッグ支援情報: " & CostCenterString & " invokeCentral が呼び出されましたが､ フックメソッド Local の中なので有効に機能しません。", MsgBoxStyle.Exclamation, "デバッグ支援情報")
            End If
            Throw New WorkFrameException("｢フックメソッド Local の中なので使用できません (invokeCentral)｣")
        End If
        If 咯 Then
            If DebugConfig Then
                猾(myForm, "■ デバッグ支援情報: " & CostCenterString & " invokeCentral が呼び出されましたが､ フックメソッド Central の中なので有効に機能しません。", MsgBoxStyle.Exclamation, "デバッグ支援情報")
            End If
            Throw New WorkFrameException("｢フックメソッド Central の中なので使用できません (invokeCentral)｣")
        End If

        PrevOperationType = DOPL.君(ba, 41)
        カレント操作 = DOPL.君(bb, 36)

        ' A screen call needs code 'C' with RunOptionLocalPiece or 'L' without it, while an item
        ' call uses カレント操作 alone. 'C' sets Qx and goes to 埀(4200, ...), 'L' goes to 岷, and any
        ' other combination returns Nothing.
        If (RunOptionLocalPiece AndAlso ItemIndex < 0 AndAlso PrevOperationType = "C"c) OrElse (ItemIndex >= 0 AndAlso カレント操作 = "C"c) Then

            Qx = 有(ItemIndex)

            Return 埀(4200, CShort(Qx), Arg)

        ElseIf (Not RunOptionLocalPiece AndAlso ItemIndex < 0 AndAlso PrevOperationType = "L"c) OrElse (ItemIndex >= 0 AndAlso カレント操作 = "L"c) Then

            ' Qx, PxDe and PxEDe are saved and put back after 岷, so the caller's position state is
            ' the same afterwards; the 'C' path leaves Qx set to the target.
            Dim restoreQx, restorePxDe, restorePxEDe As Integer

            restoreQx = Qx
            restorePxDe = PxDe
            restorePxEDe = PxEDe

            Dim RetVal As Object

            RetVal = 岷(PrevOperationType, Arg, 有(ItemIndex))

            Qx = restoreQx
            PxDe = restorePxDe
            PxEDe = restorePxEDe

            Return RetVal
        Else
            If DebugConfig Then
                猾(myForm, "■ デバッグ支援情報: " & CostCenterString & " invokeCentral が呼び出されましたが､ 呼び出すべき Central フックメソッドが見つかりません。", MsgBoxStyle.Exclamation, "デバッグ支援情報")
            End If
            Return Nothing
        End If

    End Function

    Public Function IsSilentBatch() As Boolean

        IsSilentBatch = SilentBatch

    End Function

    Public Sub SetSilentBatch(ByVal pm_Flag As Boolean)

        SilentBatch = pm_Flag

    End Sub

    ''' <summary>
    ''' 癲, 皹 and 鎔 pass their arguments straight to 膂, 祟 and ni.
    ''' </summary>
    Friend Sub 癲(ByVal TopIndex As Integer, ByVal Redraw As Boolean)
        膂(TopIndex, Redraw)
    End Sub

    Friend Function 皹() As Integer
        Return 祟()
    End Function
    Friend Sub 鎔(ByVal Ex As Exception)
        ni(Ex)
    End Sub
End Class
