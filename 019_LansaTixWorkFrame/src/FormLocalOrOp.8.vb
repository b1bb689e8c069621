' Handles keyboard input for a form made of a fixed area plus a Body and an EBody of repeated rows
' (De). 貅 checks and applies each typed character. 貊 handles cursor, paging and function keys.
' ProcessEnterKeyDown decides whether Enter commits the current item and then calls 言 to store its
' value. 貍, 貎, 乎 and AdjustScrlCount keep TopDe, TopEDe and the scroll bar in range, using the
' private fields 限 and 現. invokeCentral checks the form's lifecycle flags, then dispatches to a
' Central or Local hook chosen by characters in za and zb.
Imports System.ComponentModel
Imports System.Windows.Input

Partial Public MustInherit Class FormLocalOrOp

    Inherits FormPlatform

#Region "ワークエリア， 限定公開メソッド， プロパティ"

    ''' <summary>
    ''' Row bound used by 乎 and AdjustScrlCount next to maxDeLimit: the scroll bar value is based on
    ''' the larger of the computed count and 現 - MaxDspC, and 乎 caps the top row by the larger of 現
    ''' and maxDeLimit.
    ''' </summary>
    Private 現 As Integer
    ''' <summary>
    ''' Bit flags read by the paging routines: bit 1 lets Page Up/Down move the Body, and bit 2 lets
    ''' it move the EBody, or the Body when 錮 is set.
    ''' </summary>
    Private 限 As Integer

    '----------------------------------------------------------------------------------------
    ' 機能：Enter Key による確定時に項目の値を反映する (form)
    '----------------------------------------------------------------------------------------
    Private Sub 言(ByVal targetItem As ItemBase, ByVal padToMaxLength As Boolean)
        Dim itemValue As Object = Nothing
        Dim tpText As String

        ' TpStr and 喘 both pass through DOPL.碵 before they are compared, so the comparison below
        ' works on values handled the same way.
        tpText = DOPL.碵(targetItem.TpStr)

        ' The early commit, with 硯 called first, happens only for a Body row where 坡(De) holds or
        ' an EBody row where 垈(De) holds. Any other position, including the fixed area, jumps to
        ' L1. StatusC 8 also goes to L1.
        If tpText.Equals(DOPL.碵(targetItem.喘)) = True AndAlso targetItem.StatusC <> 8 Then
            If Px >= BodyPx AndAlso Px < EBodyPx AndAlso 坡(De) Then
                'do nothing
            ElseIf Px < EBodyPx OrElse Px >= TailPx OrElse 垈(De) = False Then
                GoTo L1
            End If

            硯(True, True)

            ' 踵 builds the value from 帛(Tx). 曼 is refreshed from 叟 before 豢 stores the value at
            ' Px.
            itemValue = targetItem.踵(帛(Tx))
            targetItem.曼 = targetItem.叟
            豢(Px, itemValue, True)
            ' Leaving here skips the padding branch, so values committed through the early path
            ' are never padded to MaxLength.
            Exit Sub
        End If
L1:
        '   メッセージ表示はしない。
        If Mode = 3 Then
            ' In Mode 3 no value is stored. Only when 痃(Tx) fails and 錵 is set does the IndicateE
            ' check run. If it does not stop the sequence, 嵜 becomes 9 and myTimer goes through 崘
            ' with 10 and then 崙.
            If 痃(Tx) = False Then
                If 錵 = True Then
                    If 譴("IndicateE") Then
                        Exit Sub
                    End If

                    嵜 = 9
                    崘(myTimer, 10)
                    崙(myTimer)
                End If
            End If
        Else
            ' Non-Mode-3 path: same value build as the early commit, followed by optional padding
            ' before 豢.
            itemValue = targetItem.踵(帛(Tx))
            targetItem.曼 = targetItem.叟

            ' Padding needs padToMaxLength, 姜 False and a positive MaxLength. Non-string,
            ' non-Nothing values are stored as they are.
            If padToMaxLength AndAlso 姜 = False AndAlso targetItem.MaxLength > 0 Then
                If itemValue Is Nothing Then
                    ' A Nothing value becomes a full MaxLength-wide run built by DOPL.諠 from a
                    ' space.
                    itemValue = targetItem.踵(DOPL.諠(" "c, targetItem.MaxLength))
                ElseIf TypeOf itemValue Is String Then
                    Dim padLength As Integer

                    ' Example: MaxLength 5 and "ab" give padLength 3. A string already at or over
                    ' MaxLength gives 0 or less and is left unchanged.
                    padLength = targetItem.MaxLength - DirectCast(itemValue, String).Length

                    If padLength > 0 Then
                        ' 喩 = 0 appends the padding after the text. Any other value puts it in
                        ' front, so "ab" becomes "   ab".
                        If targetItem.喩 = 0 Then
                            itemValue = targetItem.踵(DirectCast(itemValue, String) _
                                                    + DOPL.諠(" "c, padLength))
                        Else
                            itemValue = targetItem.踵(DOPL.諠(" "c, padLength) _
                                                    + DirectCast(itemValue, String))
                        End If
                    End If
                End If

            End If

            豢(Px, itemValue, True)
        End If
    End Sub

    '----------------------------------------------------------------------------------------
    ' 機能：1文字ずつの入力を処理する (form)
    '
    ' 機能説明：入力された文字が適正なものであれば、画面側の処理を行う。
    '----------------------------------------------------------------------------------------
    Friend Overrides Function 貅(ByVal keyChar As Char, _
                               ByVal keyCode As Integer, _
                               ByVal targetItem As ItemBase, _
                               ByVal inputControl As System.Windows.Controls.Control, _
                               ByVal fromIme As Boolean) As Boolean
        幤 = 99999999

        ' 幤 has just been reset to 99999999 and is overwritten only by the IME section near the
        ' end. handled becomes the return value unless an earlier branch jumps to Label80290 with
        ' result True.
        Dim handled As Boolean = False

        '!可変オプション Cursor Direction の初期設定
        CursorDirection = 1

        痊 = False

        Dim bufferText As String
        Dim selLength As Integer
        Dim selStart As Integer
        Dim replaceAll As Boolean
        Dim inputChar As Char
        Dim acceptable As Boolean
        Dim result As Boolean

        ' Enter returns True at once. CursorDirection, 痊 and 幤 have already been reset by then.
        If keyCode = 13 Then '   Enter Keyコード
            '   EnterKey が入った場合はスルー
            result = True
        ElseIf targetItem.嘶 = False Then
            ' When 嘶 is False, every key beeps and is reported as consumed.
            Beep()
            result = True
        Else
            '   編集可能か判定する
            If targetItem.哇 = False OrElse targetItem.咐 = False Then
                ' A read-only item (哇 or 咐 False) refuses every key except code 6. Code 6
                ' continues, and if its character is acceptable it reaches the OutputOnly check
                ' below.
                If keyCode <> 6 Then
                    Beep()
                    result = True

                    GoTo Label80290
                End If
            End If

            ' The text, selection length and selection start are read from the control once. Later
            ' edits work on these copies and write back through 貪.
            bufferText = DOPL.諂(inputControl)
            selLength = DOPL.窈(inputControl)
            selStart = DOPL.窗(inputControl)

            replaceAll = False

            ' Class 49 always replaces. Classes 50 and 51 replace only when the selection starts
            ' at 0 and spans the whole text after DOPL.碵.
            If targetItem.KeyInOkClass = 49 Then
                replaceAll = True
            ElseIf targetItem.KeyInOkClass = 50 Then
                If selStart = 0 AndAlso selLength >= DOPL.碵(bufferText).Length Then
                    replaceAll = True
                End If
            ElseIf targetItem.KeyInOkClass = 51 Then
                If selStart = 0 AndAlso selLength >= DOPL.碵(bufferText).Length Then
                    replaceAll = True
                End If
            ElseIf selStart = 0 AndAlso _
                   FormSuper.LenWid(DOPL.磅(bufferText, selLength)) = targetItem.MaxLength AndAlso _
                   selLength > 0 Then
                幺()
                ' VB reads this as an assignment of a comparison: replaceAll becomes True exactly
                ' when 癶 is False. The branch is reached when a selection starting at 0 has a
                ' LenWid width equal to MaxLength.
                replaceAll = 癶 = False
            ElseIf selLength > 1 Then
                ' A multi-character selection beeps unless 癸 is set, or 喃 is 5 or 6 while 娉 is
                ' set. 幺 runs afterwards only for items whose 喇 is False.
                If 癸 OrElse _
                   (targetItem.喃 = 6 OrElse targetItem.喃 = 5) AndAlso 娉 Then
                Else
                    Beep()
                End If

                If targetItem.喇 = False Then
                    幺()
                End If
            ElseIf selLength = 1 Then
                ' A one-character selection switches 麼 to 1 unless 癶 is set. A caret inside the
                ' text with nothing selected and 巫 False switches it to 0. In other cases 麼 keeps
                ' its earlier value.
                If 癶 = False Then
                    麼 = 1
                End If
            ElseIf selLength = 0 AndAlso _
                   selStart < bufferText.Length AndAlso _
                   FormPlatform.巫(inputControl) = False Then
                麼 = 0
            End If

            If keyCode = 32 AndAlso targetItem.KeyInOkClass = 77 Then
                keyCode = DOPL.諱("　"c)
            End If

            inputChar = keyChar
            acceptable = 癜(inputChar, targetItem.KeyInOkClass)

            If acceptable Then
                Dim bodyCompensation As Integer
                Dim eBodyCompensation As Integer
                Dim inputText As String
                Dim nextChar As Char
                Dim currentChar As Char

                ' These compensations are subtracted from LastDe and LastEDe to give the last row
                ' that takes input. For example, LastDe 10 with compensation 1 refuses typing on
                ' row 10 and above through 譴("InActiveDe").
                bodyCompensation = 癢()
                eBodyCompensation = GetEDeCompensation()

                ' Second read-only check. Only the code-6 keys let through above reach it, and
                ' they are answered with the OutputOnly message instead of a beep.
                If targetItem.哇 = False OrElse targetItem.咐 = False Then
                    WorkBool = 譴("OutputOnly")
                    result = True
                    GoTo Label80290
                End If

                If Px >= BodyPx AndAlso Px < EBodyPx AndAlso _
                   De > LastDe - bodyCompensation Then
                    WorkBool = 譴("InActiveDe")
                    result = True
                    GoTo Label80290
                End If

                If Px >= EBodyPx AndAlso Px < TailPx AndAlso _
                   De > LastEDe - eBodyCompensation Then
                    WorkBool = 譴("InActiveDe")
                    result = True
                    GoTo Label80290
                End If

                ' inputText is the typed character as a one-character string, or empty when
                ' inputChar is Nothing.
                inputText = String.Empty
                If inputChar <> Nothing Then
                    inputText = inputText & inputChar
                End If

                ' Class 87 treats the first position specially. A character found in "01234" or
                ' "MTSH" (case-insensitive) is swapped for one taken from the listed character
                ' strings. A character found in "Mm明Tt大Ss昭Hh平" is kept. Anything else beeps.
                If targetItem.KeyInOkClass = 87 AndAlso _
                   inputChar <> Nothing Then

                    If selStart = 0 Then
                        If DOPL.碾("01234", inputText) > 0 Then
                            inputText = DOPL.礑("平明大昭平", DOPL.誦(inputText) + 1)
                        Else
                            If DOPL.碾("MTSH", inputText.ToUpper) > 0 Then
                                inputText = DOPL.礑("明大昭平", DOPL.碾("MTSH", inputText.ToUpper))
                            Else
                                If DOPL.碾("Mm明Tt大Ss昭Hh平", inputText) = 0 Then
                                    Beep()
                                    result = True
                                    GoTo Label80290
                                End If
                            End If
                        End If

                        ' After a valid first character, the text becomes that character plus the
                        ' buffer from position 2 via DOPL.謔, and the caret moves one place right.
                        ' The key is then consumed.
                        selStart = selStart + 1
                        貪(inputControl, inputText & DOPL.謔(bufferText, 2), selStart)
                        result = True
                        GoTo Label80290
                    Else
                        ' At any later position, the characters accepted for the first position
                        ' are refused with a beep.
                        If DOPL.碾("Mm明Tt大Ss昭Hh平", inputText) > 0 Then
                            Beep()
                            result = True
                            GoTo Label80290
                        End If
                    End If
                End If

                ' For 喇 items the character at selStart + 1 is examined first. In overwrite mode
                ' (麼 = 1) the key is dropped silently unless exactly one character is selected. A
                ' following character that 癜 refuses and that is not a half- or full-width space
                ' makes the key beep.
                If targetItem.喇 Then
                    nextChar = DOPL.硅(bufferText, selStart + 1)
                    If 麼 = 1 AndAlso selLength <> 1 Then
                        result = True
                        GoTo Label80290
                    ElseIf Not 癜(nextChar, targetItem.KeyInOkClass) AndAlso _
                           nextChar <> " "c AndAlso _
                           nextChar <> "　"c Then
                        Beep()
                        result = True
                        GoTo Label80290
                    End If
                End If

                ' From here the key code is rebuilt from the accepted character, replacing the
                ' code received, except for the full-width space converted above for class 77.
                If Not (keyCode = DOPL.諱("　"c) AndAlso targetItem.KeyInOkClass = 77) Then
                    keyCode = DOPL.諱(inputChar)
                End If

                inputText = String.Empty
                If inputChar <> Nothing Then
                    inputText = inputText & inputChar
                End If

                ' Three cases follow. replaceAll cuts the text at the caret, 麼 >= 1 overwrites at
                ' the caret, and otherwise only numeric sign and decimal checks run before the
                ' control receives the key. In the replaceAll case the typed character is not
                ' written here and handled stays False.
                If replaceAll Then
                    bufferText = DOPL.礑(bufferText, selStart + 1)
                    貪(inputControl, bufferText, selStart)
                ElseIf 麼 >= 1 Then
                    currentChar = DOPL.硅(bufferText, selStart + 1)
                    ' Overwrite is refused when the character under the caret is not empty, a
                    ' space, "\" or a full-width space, and 癜 rejects it. The beep is given only
                    ' when at most one character is selected.
                    If currentChar <> Nothing AndAlso currentChar <> " "c AndAlso currentChar <> "\"c AndAlso currentChar <> "　"c AndAlso _
                       Not 癜(currentChar, targetItem.KeyInOkClass) Then
                        If selLength <= 1 Then
                            Beep()
                        End If

                        result = True
                        GoTo Label80290
                    End If

                    ' For numeric items (叺), a non-digit, non-space key that differs from the
                    ' character under it is checked. "+" may only replace "-", nothing or a space.
                    ' "-" may only replace nothing or a space. For 叨 items, "." is refused if the
                    ' text already has a "." or FormatChr has none. Any other character is
                    ' refused.
                    If targetItem.叺 Then
                        currentChar = DOPL.硅(bufferText, selStart + 1)
                        If inputChar <> currentChar AndAlso inputChar <> Nothing AndAlso _
                            DOPL.碾("0123456789 ", inputText) = 0 Then

                            Select Case inputChar
                                Case "+"c
                                    If currentChar <> "-"c AndAlso currentChar <> Nothing AndAlso currentChar <> " "c Then
                                        Beep()
                                        result = True
                                        GoTo Label80290
                                    End If

                                Case "-"c
                                    If currentChar <> Nothing AndAlso currentChar <> " "c Then
                                        Beep()
                                        result = True
                                        GoTo Label80290
                                    End If

                                Case "."c
                                    If targetItem.叨 Then
                                        If DOPL.碾(bufferText, ".") > 0 OrElse DOPL.碾(targetItem.FormatChr, ".") = 0 Then
                                            Beep()
                                            result = True
                                            GoTo Label80290
                                        End If
                                    End If
                                Case Else
                                    Beep()
                                    result = True
                                    GoTo Label80290
                            End Select
                        End If
                    End If

                    ' Replacing a multi-character selection: the character takes the place of the
                    ' selection, and 圜 fills the width lost, computed as the LenWid of the
                    ' selected text minus the character's width. 喩 = 0 puts the fill at the end,
                    ' otherwise at the front.
                    If selLength > 1 Then
                        If 癸 OrElse _
                           (targetItem.喃 = 6 OrElse targetItem.喃 = 5) AndAlso 娉 Then
                            If targetItem.喩 = 0 Then
                                If FormSuper.LenWid(DOPL.諠(DOPL.磊(keyCode), 1)) _
                                    <> FormSuper.LenWid(String.Empty & DOPL.磊(keyCode)) Then
                                    ' The exception is raised when the character's width measured
                                    ' through DOPL.諠 differs from its width as a plain string.
                                    Throw New WorkFrameException("88720,EH_KeyPress")
                                End If

                                bufferText = _
                                    DOPL.磅(bufferText, selStart) _
                                        & DOPL.磊(keyCode) & _
                                    DOPL.謔(bufferText, selStart + selLength + 1) & _
                                    圜(FormSuper.LenWid(DOPL.謔(DOPL.諂(inputControl), selStart + 1, selLength)) - _
                                          FormSuper.LenWid(DOPL.諠(DOPL.磊(keyCode), 1)))

                            Else
                                If FormSuper.LenWid(DOPL.諠(DOPL.磊(keyCode), 1)) <> FormSuper.LenWid(String.Empty & DOPL.磊(keyCode)) Then
                                    Throw New WorkFrameException("88730,EH_KeyPress")
                                End If
                                bufferText = _
                                    圜(FormSuper.LenWid(DOPL.謔(DOPL.諂(inputControl), selStart + 1, selLength)) - _
                                         FormSuper.LenWid(DOPL.諠(DOPL.磊(keyCode), 1))) & _
                                        DOPL.磅(bufferText, selStart) & DOPL.磊(keyCode) & DOPL.謔(bufferText, selStart + selLength + 1)
                                ' Only the front-fill variant marks the key handled, and only when
                                ' 癸 is False. Both variants jump past the single-character
                                ' overwrite.
                                If 癸 = False Then
                                    handled = True
                                End If
                            End If
                            GoTo Label13500
                        End If
                    End If

                    ' Single-character overwrite swaps the character at selStart. When the caret
                    ' is at or past the end, the buffer is left as it is.
                    If bufferText.Length >= selStart + 1 Then
                        bufferText = _
                            DOPL.磅(bufferText, selStart) & _
                            DOPL.磊(keyCode) & _
                            DOPL.謔(bufferText, selStart + 2)
                    End If
Label13500:
                    ' Input from the IME is never written back here. With 癸 set, the rebuilt text
                    ' is not written either.
                    If fromIme Then
                    ElseIf 癸 = False Then
                        貪(inputControl, bufferText, selStart)
                    End If
                ElseIf targetItem.叺 AndAlso _
                       inputChar <> Nothing AndAlso _
                       DOPL.碾("0123456789 ", inputText) = 0 Then

                    Dim prevChar As Char
                    Dim leadingText As String

                    prevChar = Nothing
                    If selStart > 0 Then
                        prevChar = DOPL.硴(bufferText, selStart)
                    End If
                    leadingText = DOPL.磆(DOPL.磅(bufferText, selStart))

                    Select Case inputChar
                        Case "+"c
                            If (leadingText IsNot Nothing AndAlso leadingText.Length <> 0) AndAlso prevChar <> "\"c Then
                                Beep()
                                result = True
                                GoTo Label80290
                            End If

                        Case "-"c
                            If (leadingText IsNot Nothing AndAlso leadingText.Length <> 0) AndAlso prevChar <> "\"c Then
                                Beep()
                                result = True
                                GoTo Label80290
                            End If
                        Case "."c
                            If targetItem.叨 Then
                                If DOPL.碾(bufferText, ".") > 0 OrElse DOPL.碾(targetItem.FormatChr, ".") = 0 Then
                                    Beep()
                                    result = True
                                    GoTo Label80290
                                End If
                            End If
                        Case Else
                            Beep()
                            result = True
                            GoTo Label80290
                    End Select

                End If

                ' 嗔 is set to 2 only for characters that passed every check above.
                targetItem.嗔 = 2

            Else
                ' For a refused character, code 6 is consumed silently, Enter passes with handled
                ' False, and every other key beeps and is consumed.
                Select Case keyCode
                    Case 6
                        handled = True
                    Case 13 '   Enter Keyコード
                        Exit Select
                    Case Else
                        handled = True
                        Beep()

                End Select
            End If

            ' Qx and the row offsets are recomputed from Tx and De. For example, BodyV 4 and De 3
            ' give PxDe 12.
            Qx = 鎰(Tx)
            PxDe = BodyV * De
            PxEDe = EBodyV * De

            ' The IME bookkeeping applies only to TextBox controls. In Alphanumeric conversion
            ' mode nothing is recorded.
            If TypeOf inputControl Is System.Windows.Controls.TextBox Then
                Dim imeEnabled As Boolean
                Dim imeState As InputMethodState
                Dim imeConversionMode As ImeConversionModeValues

                imeEnabled = InputMethod.GetIsInputMethodEnabled(inputControl)
                imeState = InputMethod.GetPreferredImeState(inputControl)
                imeConversionMode = InputMethod.GetPreferredImeConversionMode(inputControl)

                ' For keys typed directly, with IME off or disabled, the key is kept in 幤 as
                ' keyCode + 500000. With IME on, codes above 255 outside the "｡"–"ﾟ" range go to 瘉
                ' with "p".
                If Not fromIme Then
                    If imeState = InputMethodState.Off OrElse imeEnabled = False Then
                        ' TextBox 内での入力 Key を保持
                        幤 = keyCode + 500000
                    Else
                        If imeConversionMode = ImeConversionModeValues.Alphanumeric Then
                        ElseIf imeState = InputMethodState.Off Then
                            瘉(keyCode, "p"c)
                        ElseIf Not (keyCode >= DOPL.諱("｡"c) AndAlso keyCode <= DOPL.諱("ﾟ"c)) Then
                            If imeState = InputMethodState.Off AndAlso keyCode >= 0 Then
                            ElseIf keyCode > 255 Then
                                瘉(keyCode, "p"c)
                            End If
                        End If
                    End If
                Else
                    ' For IME input into an empty box (after DOPL.磆), 幤 holds keyCode + 500000
                    ' when the IME is off or disabled, otherwise the plain keyCode. A non-empty
                    ' box follows the same 瘉 rule as direct typing.
                    If DOPL.磆(DOPL.諂(inputControl)).Length = 0 Then
                        If imeConversionMode = ImeConversionModeValues.Alphanumeric Then
                        ElseIf imeState = InputMethodState.Off OrElse imeEnabled = False Then
                            ' TextBox 内での入力 Key を保持
                            幤 = keyCode + 500000
                        Else
                            幤 = keyCode
                        End If
                    Else
                        If imeConversionMode = ImeConversionModeValues.Alphanumeric Then
                        ElseIf imeState = InputMethodState.Off Then
                            瘉(keyCode, "p"c)
                        ElseIf Not (keyCode >= DOPL.諱("｡"c) AndAlso keyCode <= DOPL.諱("ﾟ"c)) Then
                            If imeState = InputMethodState.Off AndAlso keyCode >= 0 Then
                            ElseIf keyCode > 255 Then
                                瘉(keyCode, "p"c)
                            End If
                        End If
                    End If
                End If
            End If
            ' Reached only by paths that did not jump out early, so the return value here is
            ' handled and not the forced True.
            result = handled
        End If
Label80290:
        Return result
    End Function

    '----------------------------------------------------------------------------------------
    ' 機能：カーソル移動系の Key 入力を処理する (form)
    '
    ' 機能説明：
    '       上下左右の Key では Mode = 3 の場合スクロールし、そうでなければカーソルを移動する。
    '       End / Home Key では末尾 / 先頭へ移動する。
    '       PageDown / PageUp Key では Page 送りを行う。
    '       Function Key は操作処理へ渡す。
    '----------------------------------------------------------------------------------------
    Friend Overrides Function 貊(ByVal pressedKey As Key, _
                               ByVal shiftState As Integer) As Boolean
        ' Arrow keys act only without modifiers. In Mode 3, Up and Left pass TopDe - 1 and TopEDe
        ' - 1 to 貶 and 賈, and Down and Right pass + 1, for each area that has rows.
        If pressedKey = Key.Up AndAlso shiftState = 0 Then
            If Mode = 3 Then
                If BodyN > 0 Then
                    貶(TopDe - 1, False)
                End If

                If EBodyN > 0 Then
                    賈(TopEDe - 1, False)
                End If
            Else
                ' CursorDirection codes used in this file: 1 for Right, Home and Enter, 2 for Left
                ' and End, 3 for Down, 4 for Up.
                CursorDirection = 4
                WorkBool = 疝(ControlsC)

            End If

        ElseIf pressedKey = Key.Down AndAlso shiftState = 0 Then

            If Mode = 3 Then
                If BodyN > 0 Then
                    貶(TopDe + 1, False)
                End If

                If EBodyN > 0 Then
                    賈(TopEDe + 1, False)
                End If
            Else
                CursorDirection = 3
                WorkBool = 疥(-1)

            End If

        ElseIf pressedKey = Key.Right AndAlso shiftState = 0 Then

            If Mode = 3 Then
                If BodyN > 0 Then
                    貶(TopDe + 1, False)
                End If

                If EBodyN > 0 Then
                    賈(TopEDe + 1, False)
                End If
            Else
                CursorDirection = 1
                痊 = False
                WorkBool = 痃(-1)

            End If

        ElseIf pressedKey = Key.Left AndAlso shiftState = 0 Then

            If Mode = 3 Then
                If BodyN > 0 Then
                    貶(TopDe - 1, False)
                End If

                If EBodyN > 0 Then
                    賈(TopEDe - 1, False)
                End If
            Else
                CursorDirection = 2

                WorkBool = 疳(ControlsC)

            End If

        Else
            ' F16 raises an exception when both 錙 and 錢 are set.
            If 錙 AndAlso 錢 AndAlso pressedKey = Key.F16 Then
                Throw New WorkFrameException("33710,EH_CursorRestKeyDown")
            End If

            ' Execute and Return, or Tab when 錙 and 錢 are set, are accepted only without
            ' modifiers. They run the same IndicateE and timer steps as 言 when 錵 is set and
            ' KeyDownMode is 3, and return True in every case.
            If (pressedKey = Key.Execute OrElse pressedKey = Key.Return OrElse _
                錙 AndAlso 錢 AndAlso pressedKey = Key.Tab) AndAlso shiftState = 0 Then
                If 錵 AndAlso KeyDownMode = 3 Then
                    If 譴("IndicateE") Then
                        Return True
                    End If

                    嵜 = 9
                    崘(myTimer, 10)
                    崙(myTimer)
                End If
                GoTo End_Process
            End If

            ' End and Home act with no modifier or with bit 2 of shiftState set. In Mode 3, End
            ' passes MaxDe and MaxEDe to 貶 and 賈, and Home passes 0. Outside Mode 3, End calls 諺
            ' and Home calls 疚.
            If pressedKey = Key.End Then
                If shiftState = 0 OrElse _
                   (shiftState And 2) = 2 Then
                    CursorDirection = 2
                    If BodyN > 0 AndAlso Mode = 3 Then
                        貶(MaxDe, False)
                    End If

                    If EBodyN > 0 AndAlso Mode = 3 Then
                        賈(MaxEDe, False)
                    End If

                    If Mode <> 3 Then
                        Call 諺()
                    End If
                    GoTo End_Process
                End If
            End If

            If pressedKey = Key.Home Then
                If shiftState = 0 OrElse _
                   (shiftState And 2) = 2 Then
                    CursorDirection = 1
                    痊 = False

                    If BodyN > 0 AndAlso Mode = 3 Then
                        貶(0, False)
                    End If

                    If EBodyN > 0 AndAlso Mode = 3 Then
                        賈(0, False)
                    End If

                    If Mode <> 3 Then
                        Call 疚()
                    End If
                    GoTo End_Process
                End If
            End If

            ' Page keys without modifiers call 貎 and 貍 with fromKey True, so the cursor flag they
            ' pass on depends on Mode.
            If pressedKey = Key.PageDown AndAlso shiftState = 0 Then

                貎(True)

            ElseIf pressedKey = Key.PageUp AndAlso shiftState = 0 Then

                貍(True)

            ElseIf pressedKey = Key.LineFeed Then '   LF Keyコード
                ' LineFeed, Back and Cancel are consumed with no action and no beep.
                GoTo End_Process

            ElseIf pressedKey = Key.Back Then
                GoTo End_Process

            ElseIf pressedKey = Key.Cancel Then
                GoTo End_Process

            ElseIf pressedKey >= Key.F1 AndAlso pressedKey <= Key.F12 OrElse _
                   姙 AndAlso pressedKey = Key.F13 Then

                ' shiftState And 6 equal to 4 means Alt alone among bits 2 and 4. Alt+F4 is the
                ' only path that returns False.
                If pressedKey = Key.F4 AndAlso _
                   (shiftState And 6) = 4 Then '   Alt + F4 Keyコード
                    Return False
                End If

                ' The row offsets are refreshed before 瘢 runs the key operation. 瘢 runs only when
                ' the form is Operable and not Prohibited, but 岷(109) runs after every function
                ' key.
                PxDe = BodyV * De
                PxEDe = EBodyV * De

                If Operable AndAlso _
                   Prohibited = False Then
                    瘢(pressedKey, shiftState)
                End If
                岷(109)

                GoTo End_Process

            Else
                ' Any other key beeps unless shiftState is exactly 4.
                If shiftState <> 4 Then '   Alt Keyコード
                    Beep()
                End If
            End If
        End If

End_Process:
        Return True
    End Function

    '----------------------------------------------------------------------------------------
    ' 機能：最終項目へのカーソル移動 (form)
    '----------------------------------------------------------------------------------------
    Private Sub 諺()
        ' In Mode 3 with 錺 False, 疸 receives 10000 and no item search is made.
        If Mode = 3 AndAlso 錺 = False Then
            疸(10000)

        Else
            Dim itemIndex As Integer

            ' Searches backwards from ControlsC for the last item that passes 疽. When the index
            ' reaches EBodyTx (with Body rows) or TailTx (with EBody rows), it first jumps to 鐐 or
            ' 鐇. For example, ControlsC 20 with no repeated areas tests 19 down to 0. If no item
            ' passes, 疸 receives -1.
            itemIndex = ControlsC
            Do While itemIndex >= 0

                If BodyN > 0 AndAlso itemIndex = EBodyTx Then
                    itemIndex = 鐐
                End If

                If EBodyN > 0 AndAlso itemIndex = TailTx Then
                    itemIndex = 鐇
                End If

                itemIndex = itemIndex - 1

                If itemIndex >= 0 AndAlso _
                   疽(nb(鍖(itemIndex)).TypeA, itemIndex) Then
                    疵(itemIndex)
                    Exit Sub
                End If
            Loop

            疸(-1)
        End If
    End Sub

    '----------------------------------------------------------------------------------------
    ' 機能：Page 上送りの処理 (form)
    '----------------------------------------------------------------------------------------
    Friend Overrides Sub 貍(ByVal fromKey As Boolean)
        If BodyN > 0 Then
            Dim previousTopDe As Integer

            previousTopDe = TopDe

            ' With bit 1 of 限 set, TopDe moves back by 崕. Called from a key, the second argument
            ' to 貶 is True outside Mode 3; from other callers it is always True. When TopDe does
            ' not change, for example already at 0, 癈 runs.
            If (限 And 1) > 0 Then
                If fromKey Then
                    貶(TopDe - 崕, Mode <> 3)
                Else
                    貶(TopDe - 崕, True)
                End If

                PageUpDownObject = 1

                If previousTopDe = TopDe Then
                    癈()
                End If
            End If


            ' With 錮 set, bit 2 is also served by the Body scroll. PageUpDownObject becomes 2, and
            ' the unchanged-TopDe test is made against the Body again.
            If 錮 AndAlso (限 And 2) > 0 Then
                PageUpDownObject = 2

                If previousTopDe = TopDe Then
                    癈()
                End If
            End If
        End If

        ' The EBody is paged separately only when 錮 is False, using 崋 and TopEDe with the same
        ' rules.
        If EBodyN > 0 AndAlso 錮 = False Then
            Dim previousTopEDe As Integer

            previousTopEDe = TopEDe

            If (限 And 2) > 0 Then
                If fromKey Then
                    賈(TopEDe - 崋, Mode <> 3)
                Else
                    賈(TopEDe - 崋, True)
                End If

                PageUpDownObject = 2

                If previousTopEDe = TopEDe Then
                    癈()
                End If
            End If
        End If
    End Sub

    '----------------------------------------------------------------------------------------
    ' 機能：Page 下送りの処理 (form)
    '----------------------------------------------------------------------------------------
    Friend Overrides Sub 貎(ByVal fromKey As Boolean)
        If BodyN > 0 Then
            Dim previousTopDe As Integer

            previousTopDe = TopDe

            If (限 And 1) > 0 Then
                ' Paging down moves TopDe forward by 崕 only when MaxDspC is positive.
                ' PageUpDownObject is still set, and 癆 runs if TopDe stays put.
                If MaxDspC > 0 Then
                    If fromKey Then
                        貶(TopDe + 崕, Mode <> 3)
                    Else
                        貶(TopDe + 崕, True)
                    End If
                End If

                PageUpDownObject = 1

                If previousTopDe = TopDe Then
                    癆()
                End If
            End If

            If 錮 AndAlso (限 And 2) > 0 Then
                PageUpDownObject = 2

                If previousTopDe = TopDe Then
                    癆()
                End If
            End If
        End If

        If EBodyN > 0 AndAlso 錮 = False Then
            Dim previousTopEDe As Integer

            previousTopEDe = TopEDe

            If (限 And 2) > 0 Then
                ' For the EBody, MaxEDspC must be positive before TopEDe moves forward by 崋.
                If MaxEDspC > 0 Then
                    If fromKey Then
                        賈(TopEDe + 崋, Mode <> 3)
                    Else
                        賈(TopEDe + 崋, True)
                    End If
                End If

                PageUpDownObject = 2

                If previousTopEDe = TopEDe Then
                    癆()
                End If
            End If
        End If
    End Sub

    '----------------------------------------------------------------------------------------
    ' 機能：指定行を表示するためのスクロール量を求める (form)
    '----------------------------------------------------------------------------------------
    Private Function 乎(ByVal targetDe As Integer) As Integer
        ' Returns how far TopDe must move, positive or negative, so that targetDe is shown.
        Dim result As Integer '戻り値
        Dim maxDeLimit As Integer
        Dim compensation As Integer
        Dim offset As Integer
        Dim upperDe As Integer

        ' The row limit drops to LastDe - 1 when 銷 is set, 癩 returns False and Mode is at least 3.
        ' Otherwise it is MaxDe.
        If 銷 AndAlso _
           癩() = False AndAlso Mode >= 3 Then
            maxDeLimit = LastDe - 1
        Else
            maxDeLimit = MaxDe
        End If

        compensation = 癢()

        ' With no display count, no move is made when there are no active rows or the target lies
        ' past LastDe - compensation. Otherwise the move goes straight to the target.
        If MaxDspC = 0 Then
            If LastDe - compensation <= 0 Then
                offset = 0
            ElseIf targetDe > LastDe - compensation Then
                offset = 0
            Else
                offset = targetDe - TopDe
            End If
        ElseIf MaxDspC >= MaxDe Then
            offset = 0
        ElseIf TopDe = 0 AndAlso _
               LastDe - compensation <= MaxDspC AndAlso _
               現 <= MaxDspC Then
            offset = 0
        ElseIf targetDe < 現 - MaxDspC AndAlso _
               現 >= maxDeLimit Then
            offset = targetDe - TopDe
        ElseIf targetDe >= 現 - MaxDspC AndAlso _
               現 > LastDe Then
            ' When 現 exceeds LastDe and the target is within the last screen, the top is placed at
            ' 現 - MaxDspC. A target on or past the last active row instead places the top at
            ' LastDe - compensation - 1.
            offset = 現 - MaxDspC - TopDe
        ElseIf targetDe >= LastDe - compensation AndAlso _
               targetDe >= 現 - MaxDspC Then
            offset = LastDe - compensation - 1 - TopDe
        ElseIf TopDe = 0 AndAlso _
               LastDe - compensation <= MaxDspC Then
            offset = 0
        Else
            offset = targetDe - TopDe
        End If

        If maxDeLimit > 現 Then
            upperDe = maxDeLimit
        Else
            upperDe = 現
        End If

        ' The result is clamped so the new top is at least 0 and at most upperDe - MaxDspC. For
        ' example, TopDe 15, offset 10, upperDe 30 and MaxDspC 10 give 25 > 20, so the result is
        ' 5. TopDe 2 with offset -5 gives -2.
        If TopDe + offset < 0 Then
            result = 0 - TopDe
        ElseIf TopDe + offset > upperDe - MaxDspC AndAlso upperDe - MaxDspC > 0 Then
            result = upperDe - MaxDspC - TopDe
        Else
            result = offset
        End If

        Return result
    End Function

    Public Sub AdjustScrlCount()
        Dim maxDeLimit As Integer
        Dim compensation As Integer
        Dim scrollCount As Integer

        瓲("AdjustScrlCount")

        If 銷 AndAlso _
           癩() = False AndAlso Mode >= 3 Then
            maxDeLimit = LastDe - 1
        Else
            maxDeLimit = MaxDe
        End If

        compensation = 癢()

        ' Computes the Body scroll count with the same row limit as 乎. The count is LastDe -
        ' compensation without a display count, 0 when the active rows fit from the top, capped at
        ' maxDeLimit - MaxDspC, and otherwise LastDe - compensation - 1.
        If MaxDspC = 0 Then
            scrollCount = LastDe - compensation
        ElseIf TopDe = 0 AndAlso LastDe - compensation <= MaxDspC Then
            scrollCount = 0
        ElseIf LastDe - compensation > maxDeLimit - MaxDspC Then
            scrollCount = maxDeLimit - MaxDspC
        Else
            scrollCount = LastDe - compensation - 1
        End If

        ' With no scroll bar in 澑, nothing is set.
        If 澑 Is Nothing Then
            Exit Sub
        ElseIf scrollCount > 現 - MaxDspC Then
            FormPlatform.嶮(澑, scrollCount + FormPlatform.幄(澑) - 1)
        Else
            FormPlatform.嶮(澑, 現 - MaxDspC + FormPlatform.幄(澑) - 1)
        End If
    End Sub

    Public Sub MakeItemsCoherent()
        瓲("MakeItemsCoherent")

        ' 澡 returns False as written, so 諡(4700) runs whenever RunOptionLocalPiece is set.
        If RunOptionLocalPiece AndAlso 澡() = False Then
            諡(4700)
        End If
    End Sub
    Friend Function 澡() As Boolean
        Dim result As Boolean
        result = False

        Return result
    End Function
    Friend Overrides Sub 趾()
        ' 澡 is tested here and again inside MakeItemsCoherent, so RunOptionLocalPiece is the only
        ' condition that decides whether 諡 runs.
        If 澡() = False Then
            MakeItemsCoherent()
        End If
    End Sub

    Public Function invokeCentral(ByVal pm_RmObject As Object) As Object
        瓲("invokeCentral")
        ' -1 marks a screen-level call. The page-level flag in za is used and the messages name
        ' MainForm.
        invokeCentral = 澣(pm_RmObject, -1)
    End Function
    Friend Function 澣(ByVal argument As Object, ByVal itemPx As Integer) As Object
        Dim result As Object
        Dim messagePrefix As String

        If itemPx >= 0 Then
            '   項目対応のメッセージ
            messagePrefix = "項目対応 (" & getRI(GetQxFromPx(itemPx)).RepItemName & ") の"
        Else
            '   画面対応のメッセージ
            messagePrefix = "画面対応 (" & Me.MainForm & ") の"
        End If

        ' AndAlso binds tighter than OrElse. The call is refused with an exception when running as
        ' a local piece before 學 is set, or as neither a local piece nor after BeginPrgDone.
        If RunOptionLocalPiece AndAlso Not 學 OrElse _
           Not (RunOptionLocalPiece OrElse BeginPrgDone) Then
            ' BeginPrg フックメソッドの処理が完了していない
            If DebugConfig Then
                谺(myForm, _
                    DOPL.膵 & messagePrefix & " invokeCentral が呼び出されましたが､ まだ BeginPrg " & _
                    "フックメソッドの処理が完了していないので受け付けることができません。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
            End If
            Throw New WorkFrameException("｢BeginPrg フックメソッドの処理が未完了なので使用できません (invokeCentral)｣")
        End If

        ' After Close, the call returns Nothing without an exception, and only debug builds show a
        ' message.
        If 鐔 OrElse 鏤 Then
            ' エラーは検出せず メッセージの出力のみ
            If DebugConfig Then
                谺(myForm, _
                    DOPL.膵 & messagePrefix & " invokeCentral が呼び出されましたが､ すでに Close フックメソッドの処理が完了しているので受け付ける" & _
                    "ことができません。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
            End If
            Return Nothing

        ElseIf 奩 Then
        ElseIf RecalcMode OrElse DerivedByInitVal Then
            ' I/R処理中(初期値派生処理中または Recalc モード)の invokeCentral 実行はエラー
            If DebugConfig Then
                谺(myForm, _
                    DOPL.膵 & messagePrefix & " invokeCentral が呼び出されましたが､ I/R 処理中 " _
                    & "(初期値派生処理中または Recalc モード) なので受け付けることができません。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
            End If
            Throw New WorkFrameException("｢I/R 処理中 (初期値派生処理中または Recalc モード) なので使用できません (invokeCentral)｣")
        End If

        ' Calls made from inside the Local or Central hook, or while 峺 is set, are refused with an
        ' exception.
        If 峭 Then
            If DebugConfig Then
                谺(myForm, _
                    DOPL.膵 & messagePrefix & " invokeCentral が呼び出されましたが､ フックメソッド Local の中なので有効に機能しません。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
            End If
            Throw New WorkFrameException("｢フックメソッド Local の中なので使用できません (invokeCentral)｣")

        ElseIf 疆 Then
            If DebugConfig Then
                谺(myForm, _
                    DOPL.膵 & messagePrefix & " invokeCentral が呼び出されましたが､ フックメソッド Central の中なので有効に機能しません。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
            End If
            Throw New WorkFrameException("｢フックメソッド Central の中なので使用できません (invokeCentral)｣")

        ElseIf 峺 Then
            If DebugConfig Then
                谺(myForm, _
                    DOPL.膵 & messagePrefix & " invokeCentral が呼び出されましたが､ セントラル側主導機能の処理中なので有効に機能しません。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
            End If
            Throw New WorkFrameException("｢セントラル側主導機能の処理中なので使用できません (invokeCentral)｣")
        End If

        '   呼出し先のフックメソッドを決定する
        Dim PgmFlag_Qx As Char
        Dim SubFlag_Qx As Char

        ' The dispatch character for the screen is taken at position 41 of za, and for items at
        ' position 36 of zb. "C" selects the Central route and "L" the Local route.
        PgmFlag_Qx = DOPL.碎(za, 41)
        SubFlag_Qx = DOPL.碎(zb, 36)

        ' A screen-level "C" needs RunOptionLocalPiece, while an item-level "C" does not. Qx is
        ' changed to the item's value and stays changed after 謦 returns.
        If RunOptionLocalPiece AndAlso itemPx < 0 AndAlso PgmFlag_Qx = "C"c OrElse _
           itemPx >= 0 AndAlso SubFlag_Qx = "C"c Then
            Qx = GetQxFromPx(itemPx)
            Return 謦(4200, CShort(Qx), argument)
        End If

        ' A screen-level "L" needs RunOptionLocalPiece off. Qx, PxDe and PxEDe are saved and put
        ' back after 譟, so the caller's position survives the hook call.
        If Not RunOptionLocalPiece AndAlso itemPx < 0 AndAlso PgmFlag_Qx = "L"c OrElse _
           itemPx >= 0 AndAlso SubFlag_Qx = "L"c Then

            Dim L_PX As Integer
            Dim L_PxDe As Integer
            Dim L_PxEDe As Integer

            L_PX = Qx
            L_PxDe = PxDe
            L_PxEDe = PxEDe

            result = 譟(PgmFlag_Qx, argument, GetQxFromPx(itemPx))

            Qx = L_PX
            PxDe = L_PxDe
            PxEDe = L_PxEDe

            Return result
        End If

        ' When neither flag matches, Nothing is returned, with a message only in debug builds.
        If DebugConfig Then
            谺(myForm, _
                DOPL.膵 & messagePrefix & " invokeCentral が呼び出されましたが､ 呼び出すべき Central フックメソッドが見つかりません。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
        End If
        Return Nothing
    End Function

#Region "その他 Form/Class 種別で提供する Page 内移動関連の部品"

    '----------------------------------------------------------------------------------------
    ' 機能：Body の Page 移動指示 (form)
    '----------------------------------------------------------------------------------------
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub PerformScrlCaller(ByVal pm_DeNo As Integer, ByVal pm_DoSetCursor As Boolean)
        貶(pm_DeNo, pm_DoSetCursor)
    End Sub

    '----------------------------------------------------------------------------------------
    ' 機能：EBody の Page 移動指示 (form)
    '----------------------------------------------------------------------------------------
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub PerformEScrlCaller(ByVal pm_DeNo As Integer, ByVal pm_DoSetCursor As Boolean)
        賈(pm_DeNo, pm_DoSetCursor)
    End Sub

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub BaseExceptionHandlerCaller(ByVal pm_ex As System.Exception)
        ni(pm_ex)
    End Sub
#End Region

#End Region

    '----------------------------------------------------------------------------------------
    ' 機能：Enter Key が入力された際の処理を行う (form)
    '----------------------------------------------------------------------------------------
    Protected Overrides Function ProcessEnterKeyDown(ByVal keyCode As Integer, _
                                                     ByVal targetItem As ItemBase, _
                                                     ByVal padToMaxLength As Boolean) _
                            As Boolean
        Call DOPL.睹("ProcessEnterKeyDown")
        Dim WkJoNo As Boolean

        WkJoNo = False
        ' With 姙 set and keyCode 85 or 2, a numeric item other than class 45 whose text right of
        ' position 帶(Tx) is not already 圜-filled to its LenWid width gets that tail replaced. 珱 is
        ' held True during the update.
        If 姙 = True Then

            If keyCode = 85 OrElse _
               keyCode = 2 Then
                If targetItem.叺 AndAlso _
                   targetItem.KeyInOkClass <> 45 Then
                    峙 = Tx

                    If targetItem.嘶 = True AndAlso _
                       targetItem.喇 = False AndAlso _
                       targetItem.TpStr.Equals(DOPL.磅(targetItem.TpStr, 帶(Tx)) & 圜(FormSuper.LenWid(DOPL.謔(targetItem.TpStr, 帶(Tx) + 1)))) = False Then

                        珱 = True
                        targetItem.TpStr = DOPL.磅(targetItem.TpStr, 帶(Tx)) & 圜(FormSuper.LenWid(DOPL.謔(targetItem.TpStr, 帶(Tx) + 1)))

                        Call targetItem.哈()
                        ' After 哈, CpPx must still equal Px, or an exception is raised before 濘
                        ' and 嶼 run.
                        If targetItem.CpPx <> Px Then
                            Throw New WorkFrameException("79530,KeyDownManager")
                        End If

                        濘(targetItem, True)

                        嶼(Tx, 澂(1))
                        珱 = False
                        targetItem.吶()

                    End If
                End If
            End If
        End If

        CursorDirection = 1
        痊 = True
        广 = True

        ' A form with neither Body nor EBody rows always commits the value.
        If BodyN = 0 AndAlso EBodyN = 0 Then
            WkJoNo = True
        End If

        If BodyN > 0 Then
            If 跫() Then
                Dim compensation As Integer

                compensation = 癢()

                ' On a Body row past the active limit, the cursor moves up with 疝 instead of
                ' committing. Otherwise the value is committed, and when ActiveDe is this row and
                ' 坡(De) fails, ActiveDe becomes -1 and the scroll count is recomputed.
                If De > LastDe - compensation Then
                    '   不活性 De を越えているならば
                    CursorDirection = 4
                    WorkBool = 疝(Tx)
                Else
                    WkJoNo = True
                    If ActiveDe = De AndAlso 坡(De) = False Then
                        ActiveDe = -1
                        Call AdjustScrlCount()
                    End If

                End If

            Else
                ' An item outside the Body still commits when the form has Body rows.
                WkJoNo = True
            End If
        End If

        If EBodyN > 0 Then
            If 跣() Then
                Dim compensation As Integer

                compensation = GetEDeCompensation()

                ' Same rule for the EBody, using LastEDe, GetEDeCompensation, ActiveEDe, 垈 and
                ' AdjustEScrlCount.
                If De > LastEDe - compensation Then
                    '   不活性 De を越えているならば
                    CursorDirection = 4
                    WorkBool = 疝(Tx)
                Else
                    WkJoNo = True
                    If ActiveEDe = De AndAlso 垈(De) = False Then
                        ActiveEDe = -1
                        Call AdjustEScrlCount()
                    End If
                End If

            Else
                WkJoNo = True
            End If

        End If

        If WkJoNo Then
            Call 言(targetItem, padToMaxLength)
        End If

        ' True means 言 stored the item's value. False means the cursor moved instead.
        Return WkJoNo

    End Function

#Region " 項目所在確認用内部関数 "
    '----------------------------------------------------------------------------------------
    ' 機能：カレント項目が Body に属しているか確認する (form)
    '----------------------------------------------------------------------------------------
    Friend Overrides Function 跫() As Boolean
        ' The Body is the item range from BodyTx up to, but not including, EBodyTx.
        If Tx >= BodyTx AndAlso Tx < EBodyTx Then
            Return True
        Else
            Return False
        End If
    End Function

    '----------------------------------------------------------------------------------------
    ' 機能：カレント項目が Body に属しているか、 EBody がないか確認する (form)
    '----------------------------------------------------------------------------------------
    Friend Overrides Function 跟() As Boolean
        ' Also True when the form has no EBody rows, wherever Tx lies.
        If Tx >= BodyTx AndAlso Tx < EBodyTx OrElse _
            EBodyN = 0 Then
            Return True
        Else
            Return False
        End If
    End Function


    '----------------------------------------------------------------------------------------
    ' 機能：カレント項目が EBody に属しているか確認する (form)
    '----------------------------------------------------------------------------------------
    Friend Overrides Function 跣() As Boolean
        ' The EBody is the item range from EBodyTx up to, but not including, TailTx.
        If Tx >= EBodyTx AndAlso Tx < TailTx Then
            Return True
        Else
            Return False
        End If
    End Function

    '----------------------------------------------------------------------------------------
    ' 機能：カレント項目が EBody に属しているか、 Body がないか確認する (form)
    '----------------------------------------------------------------------------------------
    Friend Overrides Function 跼() As Boolean
        ' Also True when the form has no Body rows, wherever Tx lies.
        If Tx >= EBodyTx AndAlso Tx < TailTx OrElse _
            BodyN = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region

#Region "Scroll 移動量の再計算"

    '----------------------------------------------------------------------------------------
    ' 機能：Body の Scroll 移動量を再計算する (form)
    '----------------------------------------------------------------------------------------
    Friend Overrides Sub 跚()
        AdjustScrlCount()
    End Sub

    '----------------------------------------------------------------------------------------
    ' 機能：EBody の Scroll 移動量を再計算する (form)
    '----------------------------------------------------------------------------------------
    Friend Overrides Sub 跖()
        AdjustEScrlCount()
    End Sub
#End Region


End Class
