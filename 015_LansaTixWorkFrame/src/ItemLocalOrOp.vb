' Re-checks an item's text each time the bound control's text changes, then writes the corrected
' text back and reports whether input should advance. It also chooses the position value for entry
' and sets the item's colours. 囑 is the text-change entry point; it either runs a width and
' decimal check or hands off to jpUpdateVitalArea. That method first cleans the text in a branch
' chosen by the field 嚴, then enforces the length limit in a branch chosen by 嚀. It stores the
' result in TpStr, and the next call compares against TpStr. The colour methods resolve the item's
' index from CpPx through 嚏.贄 and share setColorHelper, which splits a palette value into
' foreground and background indexes.
Option Strict Off
Option Explicit On

''' <summary>
''' Abstract class holding the processing shared by the item classes that inherit it:
''' text change handling, cursor placement and coloring of the item.
''' </summary>
Public MustInherit Class ItemLocalOrOp
    Inherits ItemPlatform

    'Public constants; open for other classes of this library because these constants are used as interface of common process of them
    Public Const OPEN_Allow As Boolean = True
    Public Const OPEN_Deny As Boolean = False
    Public Const CLOSE_Allow As Boolean = True
    Public Const CLOSE_Deny As Boolean = False
    Public Const BEGINPRG_Allow As Boolean = True
    Public Const BEGINPRG_Deny As Boolean = False
    ''' <summary>
    ''' The two next-control selectors are negative and distinct from each other.
    ''' </summary>
    Public Const NEXTCTRL_Current As Integer = -2
    Public Const NEXTCTRL_Next As Integer = -1
    Public Const SKIP_True As Boolean = True
    Public Const SKIP_False As Boolean = False
    Public Const SLIST_NoValue As Object = Nothing

    'Unmanaged inner constants
    Friend Const SKIPAUTOENTER As Boolean = True
    Friend Const NO_SKIPAUTOENTER As Boolean = False

    Friend BlankOK As Boolean = False
    ''' <summary>
    ''' Last value that passed both checks in 囑; it is written back to the control when a later
    ''' value fails them.
    ''' </summary>
    Private DcValue As String = String.Empty

    '******************************************************************************
    Friend Sub New(ByVal argFm As FormBase)
        MyBase.New(argFm)
    End Sub

    ''' <summary>
    ''' True for TypeA 67 or 86 only. This gates the text write-back in jpUpdateVitalArea, the extra
    ''' 續 call after an update, and the position choice in 囎.
    ''' </summary>
    Friend Function 囹() As Boolean
        If TypeA = 67 Then
            Return True
        ElseIf TypeA = 86 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns oaFlag, True when the input should advance. The control text is read once into
    ''' DcOLD/DcVW. The position evaDcLen is moved through every edit, so later writes through 嚏.貪
    ''' keep it aligned with the rebuilt string.
    ''' </summary>
    Friend Function jpUpdateVitalArea(ByVal argCTL As System.Windows.Forms.Control, ByVal argGyouseki As Boolean) As Boolean
        Dim argVW As String
        Dim oaError, defaultLenEva, oaFlag As Boolean
        Dim DcOLD, DcVW As String
        Dim Tx, DcLen, orgCsr, evaTxLen, EnDePx As Integer
        Dim JmpRetHakken As Boolean = False
        Dim AuchExec As Boolean = False
        Dim lngTp1 As Integer = 0
        Dim EnDeLenMaxLength As Integer = 0
        Dim evaDcLen As Integer = 0

        咼()
        defaultLenEva = False
        oaFlag = False

        'Dc
        '-----------------
        DcOLD = DOPL.諍(argCTL)
        DcVW = DcOLD
        DcLen = FormSuper.LenWid(DcVW)
        orgCsr = DOPL.繖(argCTL)
        evaTxLen = FormSuper.LenWid(DOPL.秬(DcOLD, orgCsr))
        Tx = 嚏.Tx
        EnDePx = 嚏.濮
        Dim throEnflg As Boolean = False
        Dim queryEntryOver As Integer = 0
        Dim tmpDcVW As String = String.Empty
        Dim evaDcLenBak As Integer = 0
        Dim zenSpcFlg As Boolean = False
        EnDeLenMaxLength = MaxLength
        Dim preProcessFLag As Integer
        If KeyInOkClass <> 77 AndAlso KeyInOkClass <> 78 AndAlso KeyInOkClass <> 86 AndAlso KeyInOkClass <> 75 Then
            preProcessFLag = AutoEnter And 1
        Else
            preProcessFLag = 0
        End If
        tmpDcVW = DcVW
        Dim i, tmpDcLen As Integer
        Dim DcLenZ As Boolean
        Dim chIdx As Integer
        Dim oaEnableElement As Boolean
        Dim tmpObj As Object
        Dim tmpGrIndex As Integer
        Dim evaDcVW As String
        Dim chA, chB As Char
        Dim tailVW As String
        Dim padLen As Integer
        Dim curCh As Char
        Dim dotPos As Integer
        Dim tmpGrWordNo As String
        Dim decLen As Integer
        Dim imeMd As System.Windows.Forms.ImeMode
        Dim savePos As Integer
        Dim nextCh As Char

        ' When 嚴 is 0, the text is normalised without the fixed-width padding used by the other
        ' branch.
        If 嚴 = 0 Then
            If argGyouseki Then
                evaDcLen = DOPL.繖(argCTL)

                i = 1
                If Not 嚊 Then
                    ' A character rejected by 嚏.錮 is removed without advancing i, because the
                    ' next character moves into position i. The cursor moves back by one
                    ' character only when the removal was before it.
                    Do While i <= DcVW.Length
                        If Not (嚏.錮(DOPL.祓(DcVW, i), KeyInOkClass)) Then
                            tmpDcLen = FormSuper.LenWid(DOPL.諠(DcVW, i, 1))
                            DcVW = DOPL.秬(DcVW, i - 1) + DOPL.諠(DcVW, i + 1)
                            If evaDcLen > i Then
                                evaDcLen = evaDcLen - 1
                            End If
                        Else
                            i = i + 1
                        End If
                    Loop
                End If

                ' For key class 78, each U+3000 is replaced by two ASCII spaces, and i steps past
                ' both. A position after the replacement moves right by one: if evaDcLen is 5 and
                ' the U+3000 sits at 2, it becomes 6.
                i = 1
                Do While i <= DcVW.Length
                    If DOPL.祓(DcVW, i) = ChrW(&H3000) AndAlso KeyInOkClass = 78 Then
                        DcVW = DOPL.秬(DcVW, i - 1) + "  " + DOPL.諠(DcVW, i + 1)
                        If evaDcLen > i Then evaDcLen = evaDcLen + 1
                        i = i + 1
                    End If
                    i = i + 1
                Loop

                ' Trims by width. When 嚀 is 1 the right end is kept, otherwise the left end. With
                ' no positive MaxLength, evaDcLen is only pulled back by one.
                If MaxLength > 0 Then
                    If 嚀 = 1 Then
                        DcVW = FormSuper.RightWid(DcVW, MaxLength)
                    Else
                        DcVW = FormSuper.LeftWid(DcVW, MaxLength)
                    End If
                Else
                    evaDcLen = evaDcLen - 1
                End If
            Else
                ' Runs only when the text differs from the value stored by the previous call.
                ' DcLenZ stays True until some correction is applied.
                If Not (DcVW.Equals(TpStr)) Then
                    DcLenZ = True
                    If Tx <> DOPL.稾(argCTL) Then
                        If 嚏.DebugConfig Then 'デバッグ時のみ
                            Throw New WorkFrameException("｢" & DOPL.舂() & "項目 (" & 嚏.getRI(嚏.鑽(Tx)).RepItemName & ") の値が不正な手段で変更されたように見受けられます｣")
                        End If
                    ElseIf KeyInOkClass = 78 Then
                        ' Class 78: the search starts one past DOPL.繖 and expands only the first
                        ' U+3000 it finds. If none is found, the text is accepted unchanged and
                        ' control jumps to set_cursor.
                        evaDcLen = DOPL.繖(argCTL) + 1
                        Do While evaDcLen <= DcVW.Length
                            If DOPL.祓(DcVW, evaDcLen) = ChrW(&H3000) Then
                                DcVW = DOPL.秬(DcVW, evaDcLen - 1) + "  " + DOPL.諠(DcVW, evaDcLen + 1)
                                evaDcLen = evaDcLen + 1
                                DcLenZ = False
                                Exit Do
                            End If
                            evaDcLen = evaDcLen + 1
                        Loop
                        If DcLenZ Then
                            evaDcLen = DOPL.繖(argCTL)
                            TpStr = DcVW
                            GoTo set_cursor
                        End If
                    Else
                        ' Classes 77 and 86 accept the changed text as it is.
                        If KeyInOkClass = 77 OrElse KeyInOkClass = 86 Then
                            evaDcLen = DOPL.繖(argCTL)
                            TpStr = DcVW
                            GoTo set_cursor
                        End If
                        ' Other classes: the first position whose DOPL.禀 piece is 2 wide is
                        ' replaced by the piece at the same position in TpStr, with a beep.
                        ' evaDcLen is then left one before that position.
                        evaDcLen = 1
                        Do While evaDcLen <= DcVW.Length
                            If FormSuper.LenWid(DOPL.禀(DcVW, evaDcLen)) = 2 Then
                                嚏.Beep()
                                defaultLenEva = True
                                DcVW = DOPL.秬(DcVW, evaDcLen - 1) + DOPL.禀(TpStr, evaDcLen) + DOPL.諠(DcVW, evaDcLen + 1)
                                evaDcLen = evaDcLen - 1
                                DcLenZ = False
                                Exit Do
                            End If
                            evaDcLen = evaDcLen + 1
                        Loop
                        If DcLenZ Then
                            evaDcLen = DOPL.繖(argCTL)
                            TpStr = DcVW
                            GoTo set_cursor
                        End If
                    End If
                    TpStr = DcVW
                    嚏.貪(argCTL, DcVW, evaDcLen)
                Else
                    evaDcLen = DOPL.繖(argCTL)
                End If
' Reached both after a correction and by the jumps that accept text unchanged. Either way 嚏.幟 gets
' EnDePx, which was read from 嚏.濮 on entry.
set_cursor:
                嚏.幟(argCTL, EnDePx)
            End If
        Else
            ' When 嚴 is not 0 and the key class is 77, each ASCII space becomes U+3000. The result
            ' is then fitted to the original width DcLen: it is padded with 嚏.堡 of the shortfall
            ' (2 when DcLen is 6 and the converted text is 4 wide) or cut with MidWid.
            If KeyInOkClass = 77 Then
                evaDcLen = DOPL.繖(argCTL)
                tmpDcVW = String.Empty
                For chIdx = 1 To DOPL.齋(DcVW).Length
                    If DOPL.祓(DcVW, chIdx) = " "c Then
                        tmpDcVW = tmpDcVW & ChrW(&H3000)
                    Else
                        tmpDcVW = tmpDcVW & DOPL.禀(DcVW, chIdx)
                    End If
                Next

                If DcLen >= FormSuper.LenWid(tmpDcVW) Then
                    DcVW = tmpDcVW + 嚏.堡(DcLen - FormSuper.LenWid(tmpDcVW))
                Else
                    DcVW = FormSuper.MidWid(tmpDcVW, 1, DcLen)
                End If
                TpStr = DcVW
                ' Written to the control immediately only when argGyouseki is False.
                If Not (argGyouseki) Then
                    嚏.貪(argCTL, DcVW, evaDcLen)
                End If
            End If

            ' Tx must be a valid index below 嚏.ControlsC before the later steps use it.
            If Tx < 0 OrElse Tx >= 嚏.ControlsC Then
                Throw New WorkFrameException("93920,AfterChange")
            End If

            If KeyInOkClass <> 77 AndAlso KeyInOkClass <> 78 AndAlso KeyInOkClass <> 86 AndAlso KeyInOkClass <> 75 Then
                preProcessFLag = AutoEnter And 1
            Else
                preProcessFLag = 0
            End If

            ' TypeA 73 skips all editing and all length enforcement; only the AutoEnter bit
            ' decides the result.
            If TypeA = 73 Then
                oaFlag = (preProcessFLag = 1)
                throEnflg = True
                GoTo skip_change
            End If

            DcLen = FormSuper.LenWid(DcVW)
            evaDcLenBak = DOPL.繖(argCTL)
            evaDcLen = evaDcLenBak
            EnDeLenMaxLength = MaxLength
            ' When 嚴 is 1, it is reset and the text is padded to the full width. With 嚀 0 the
            ' padding goes on the right; otherwise it goes on the left and evaDcLen shifts by the
            ' padding (max 5, width 3 gives +2). throEnflg then bypasses all further checks.
            If 嚴 = 1 Then
                嚴 = 0
                If EnDeLenMaxLength > 0 Then
                    If 嚀 = 0 Then
                        DcVW = DcVW + 嚏.堡(EnDeLenMaxLength - DcLen)
                    Else
                        DcVW = 嚏.堡(EnDeLenMaxLength - DcLen) + DcVW
                        ' After left padding, text ending in a backslash is replaced entirely by
                        ' 嚏.堡 of the full width when FormatChr begins with two backslashes.
                        If DcVW.EndsWith("\") AndAlso FormatChr.StartsWith("\\") Then
                            DcVW = 嚏.堡(EnDeLenMaxLength)
                        End If
                        evaDcLen = evaDcLen + (EnDeLenMaxLength - DcLen) 'カーソル位置補正
                    End If
                End If
                throEnflg = True
            End If

            If throEnflg Then GoTo skip_change

            嚴 = 0
            ' Throws unless FormPlatform.潺 accepts the control or 嚏.孀 is set.
            If Not FormPlatform.潺(argCTL) AndAlso Not 嚏.孀 Then
                Throw New WorkFrameException("93930,AfterChange")
            End If

            oaEnableElement = True
            If EnDeLenMaxLength > 0 Then

                lngTp1 = DcVW.Length

                If Not 嚊 Then

                    ' The text is converted through 踵 and 蹂, and the width of the trimmed result
                    ' is compared with the limit. With 嚆 14 and no "-" present, one column less is
                    ' allowed: max 5 with a width of 5 is rejected.
                    tmpObj = 踵(DcVW)
                    tmpDcVW = 蹂(tmpObj)
                    queryEntryOver = FormSuper.LenWid(DOPL.禹(tmpDcVW))

                    If queryEntryOver > EnDeLenMaxLength OrElse (queryEntryOver > EnDeLenMaxLength - 1 AndAlso 嚆 = 14 AndAlso DOPL.秕(tmpDcVW, "-") = 0) Then
                        嚏.Beep()

                        '「入力が戻される」項目である
                        JmpRetHakken = True

                        ' Rejection: DcVW is rebuilt without position evaDcLen. If TpStr held "."
                        ' at that position, a "." is put back instead.
                        If evaDcLen > 0 AndAlso (evaDcLen + 1) <= lngTp1 Then
                            If DOPL.祓(TpStr, evaDcLen) = "."c Then
                                DcVW = DOPL.秬(DcVW, evaDcLen - 1) & "." & DOPL.諠(DcVW, evaDcLen + 1, lngTp1 - evaDcLen)
                            Else
                                DcVW = DOPL.秬(DcVW, evaDcLen - 1) & DOPL.諠(DcVW, evaDcLen + 1, lngTp1 - evaDcLen)
                            End If
                        ElseIf evaDcLen > 0 AndAlso evaDcLen = lngTp1 Then
                            If argGyouseki Then
                                DcVW = DOPL.秬(DcVW, evaDcLen - 1)
                                tmpObj = 踵(DcVW)
                                tmpDcVW = 蹂(tmpObj)
                            Else
                                DcVW = DOPL.秬(DcVW, evaDcLen - 1)
                            End If
                        End If

                        oaEnableElement = False
                    ElseIf lngTp1 > EnDeLenMaxLength AndAlso 嚀 = 1 Then
                        JmpRetHakken = True
                    End If
                ElseIf EnDePx = 0 Then
                    If evaDcLen > 0 AndAlso evaDcLen + 1 <= lngTp1 Then
                        DcVW = DOPL.秬(DcVW, evaDcLen - 1) & DOPL.諠(DcVW, evaDcLen + 1, lngTp1 - evaDcLen)
                    ElseIf evaDcLen > 0 AndAlso evaDcLen = lngTp1 Then
                        DcVW = DOPL.秬(DcVW, evaDcLen - 1)
                    End If
                End If
            End If

            If oaEnableElement AndAlso evaDcLen > 0 AndAlso Not KeyInOkClass = 77 AndAlso Not KeyInOkClass = 86 AndAlso DOPL.祓(DcVW, evaDcLen) = ChrW(&H3000) Then
                DcVW = DOPL.秬(DcVW, evaDcLen - 1) + "  " + DOPL.諠(DcVW, evaDcLen + 1)
                evaDcLen = evaDcLen + 1
                zenSpcFlg = True
            End If
        End If

skip_change:

        oaError = False

        ' The paths that set throEnflg (TypeA 73 and 嚴 equal to 1) skip length enforcement
        ' entirely.
        If throEnflg Then
        ElseIf EnDeLenMaxLength > 0 AndAlso 嚀 = 0 Then
            If argGyouseki Then
                ' Both the width of the text before the original position and the trimmed control
                ' text are checked against the limit, only for argGyouseki.
                If evaTxLen > EnDeLenMaxLength Then
                    嚏.Beep()
                    oaError = True
                ElseIf FormSuper.LenWid(DOPL.齋(DOPL.諍(argCTL))) > EnDeLenMaxLength Then
                    嚏.Beep()
                    oaError = True
                End If
            End If

            ' Shrinks until the width fits. A trailing space is dropped silently. Otherwise there
            ' is a beep, and position evaDcLen is removed when text follows it and EnDePx is 0; if
            ' not, the last character goes. For example, max 4 with "abcd " drops just the space.
            While FormSuper.LenWid(DcVW) > EnDeLenMaxLength
                If Not DcVW.EndsWith(" ") Then
                    嚏.Beep()
                    defaultLenEva = True
                    oaError = True
                    evaDcVW = DOPL.諠(DcVW, evaDcLen + 1)
                    If EnDePx = 0 AndAlso evaDcVW IsNot Nothing AndAlso evaDcVW.Length <> 0 Then
                        If zenSpcFlg Then
                            DcVW = DOPL.秬(DcVW, evaDcLen - 2) + DOPL.諠(DcVW, evaDcLen + 1)
                            evaDcLen = evaDcLen - 1
                        Else
                            DcVW = DOPL.秬(DcVW, evaDcLen - 1) + DOPL.諠(DcVW, evaDcLen + 1)
                        End If
                    Else
                        DcVW = DOPL.秬(DcVW, DcVW.Length - 1)
                    End If
                Else
                    DcVW = DOPL.秬(DcVW, DcVW.Length - 1)
                End If
            End While

            ' Pads back up to the full width so the later scans see a fixed-width string.
            DcLen = FormSuper.LenWid(DcVW)
            If DcLen < EnDeLenMaxLength Then DcVW = DcVW + 嚏.堡(EnDeLenMaxLength - DcLen)

            ' Moves evaDcLen past characters that are neither a space nor accepted by 嚏.錮.
            ' tmpGrIndex then marks the end of the following non-space run.
            lngTp1 = DcVW.Length
            While evaDcLen < lngTp1
                chA = DOPL.祓(DcVW, evaDcLen + 1)
                If chA = " "c OrElse 嚏.錮(chA, KeyInOkClass) Then Exit While
                evaDcLen = evaDcLen + 1
            End While

            tmpGrIndex = evaDcLen
            While tmpGrIndex < lngTp1
                chB = DOPL.祓(DcVW, tmpGrIndex + 1)
                If chB = " "c Then Exit While
                tmpGrIndex = tmpGrIndex + 1
            End While

            ' Auto-advance for 嚀 0 needs the AutoEnter bit and no overflow correction. It triggers
            ' when the width up to the run end or up to evaDcLen reaches the limit. Classes 49, 50
            ' and 51 instead need a trimmed width of 1, 2 or 3; classes 50 and 51 also need the
            ' saved position to be at least 2 or 3.
            If preProcessFLag = 1 AndAlso Not defaultLenEva Then
                If EnDePx = 0 AndAlso Not BlankOK AndAlso FormSuper.LenWid(DOPL.秬(DcVW, tmpGrIndex)) >= EnDeLenMaxLength AndAlso Not 嚊 Then
                    oaFlag = True
                ElseIf FormSuper.LenWid(DOPL.秬(DcVW, evaDcLen)) >= EnDeLenMaxLength Then
                    oaFlag = True
                Else
                    DcLen = FormSuper.LenWid(DOPL.禹(DcVW))
                    If KeyInOkClass = 49 AndAlso DcLen >= 1 Then
                        oaFlag = True
                    ElseIf KeyInOkClass = 50 AndAlso DcLen >= 2 AndAlso evaDcLenBak >= 2 Then
                        oaFlag = True
                    ElseIf KeyInOkClass = 51 AndAlso DcLen >= 3 AndAlso evaDcLenBak >= 3 Then
                        oaFlag = True
                    End If
                End If
            End If
        ElseIf EnDeLenMaxLength > 0 AndAlso 嚀 = 1 Then
            While evaDcLen > 0 AndAlso FormSuper.LenWid(DcVW) > EnDeLenMaxLength
                If DOPL.祟(DcVW) <> " "c Then
                    嚏.Beep()
                    defaultLenEva = True
                    oaError = True
                    tailVW = DOPL.諠(DcVW, evaDcLen + 1)
                    If EnDePx = 0 AndAlso tailVW IsNot Nothing AndAlso tailVW.Length <> 0 Then
                        DcVW = DOPL.秬(DcVW, evaDcLen - 1) + DOPL.諠(DcVW, evaDcLen + 1)
                    Else
                        DcVW = DOPL.秬(DcVW, DcVW.Length - 1)
                    End If
                Else
                    DcVW = DOPL.秧(DcVW, DcVW.Length - 1)
                End If
                evaDcLen = evaDcLen - 1
            End While

            ' Padding goes on the left only when 嚏.娶 is False. Max 6 with a width of 4 gives
            ' padLen 2 and moves evaDcLen by 2.
            If Not 嚏.娶 Then
                padLen = EnDeLenMaxLength - FormSuper.LenWid(DOPL.齋(DcVW))
                If padLen > 0 Then
                    DcVW = 嚏.堡(padLen) & DcVW
                    evaDcLen = evaDcLen + padLen 'カーソル位置補正
                End If
            End If

            ' AuchExec stays True only when the scan reaches the end without meeting a space or an
            ' accepted character. One case stops early but keeps True: evaDcLen 0 on a one-wide
            ' field.
            AuchExec = True
            lngTp1 = DcVW.Length
            While evaDcLen < lngTp1
                curCh = DOPL.祓(DcVW, evaDcLen + 1)
                ' In that mode, the character before the position is tested instead of the one
                ' after it.
                If 嚏.鍮 AndAlso 咬() AndAlso 嚀 = 1 AndAlso evaDcLen > 0 Then
                    curCh = DOPL.祓(DcVW, evaDcLen)
                End If

                If 嚏.嫐 AndAlso 咬() Then
                    ' AndAlso binds tighter than OrElse: a space always stops the scan, while an
                    ' accepted "." does not.
                    If curCh = " "c OrElse 嚏.錮(curCh, KeyInOkClass) AndAlso curCh <> "."c Then
                        AuchExec = False
                        Exit While
                    End If
                ElseIf curCh = " "c OrElse 嚏.錮(curCh, KeyInOkClass) Then
                    If evaDcLen = 0 AndAlso EnDeLenMaxLength = 1 Then
                    Else
                        AuchExec = False
                    End If
                    Exit While
                End If
                evaDcLen = evaDcLen + 1
            End While

            ' The conditions are tried in order. 嚏.娶 forbids advance, then a non-space last DOPL.祟
            ' piece allows it. Then the earlier overflow width queryEntryOver is used, now with >=
            ' so an exactly full field qualifies. Last comes the decimal-length rule.
            If AuchExec AndAlso preProcessFLag = 1 AndAlso Not defaultLenEva Then
                If 嚏.娶 Then
                    oaFlag = False
                ElseIf DOPL.祟(DcVW) <> " "c Then
                    oaFlag = True
                ElseIf DOPL.祟(tmpDcVW) <> " "c AndAlso (Not 嚏.孀 OrElse DOPL.祟(FormatChr) <> "0"c) AndAlso DOPL.秕(FormatChr, ".") = 0 Then
                    oaFlag = True
                ElseIf EnDeLenMaxLength > 0 AndAlso Not 嚊 AndAlso (queryEntryOver >= EnDeLenMaxLength OrElse (queryEntryOver >= EnDeLenMaxLength - 1 AndAlso 嚆 = 14 AndAlso DOPL.秕(tmpDcVW, "-") = 0)) Then
                    ' When the converted text holds ".", advance needs the "." at the same
                    ' position in DcVW.
                    If DOPL.秕(tmpDcVW, ".") > 0 Then
                        If DOPL.秕(DcVW, ".") = DOPL.秕(tmpDcVW, ".") Then
                            oaFlag = True
                        End If
                    ElseIf Not 嚏.孀 Then
                        ' 嚆 14 with a 2-wide field showing " -" or "  -" does not advance.
                        If 嚆 = 14 AndAlso EnDeLenMaxLength = 2 AndAlso (DOPL.諍(argCTL).Equals(" -") OrElse DOPL.諍(argCTL).Equals("  -")) Then
                        Else
                            oaFlag = True
                        End If
                    End If
                ElseIf DOPL.秕(FormatChr, ".") > 0 Then
                    ' Only the part of FormatChr before ";" is used. For "0.00;x", decLen is 2,
                    ' and "12.34" (dot at 3, length 5) also has 2 decimals, so input advances.
                    dotPos = DOPL.秕(FormatChr, ";")
                    If dotPos = 0 Then
                        tmpGrWordNo = FormatChr
                    Else
                        tmpGrWordNo = DOPL.秬(FormatChr, dotPos - 1)
                    End If
                    '小数点部分の長さが書式に一致する場合、入力処理に遷移する
                    dotPos = DOPL.秕(tmpGrWordNo, ".")
                    If dotPos > 0 Then
                        decLen = tmpGrWordNo.Length - dotPos
                        dotPos = DOPL.秕(DcVW, ".")
                        If dotPos > 0 AndAlso decLen = DcVW.Length - dotPos Then
                            oaFlag = True
                        End If
                    End If
                End If
            End If
        End If

        嚏.嶝 = 踵(DcVW)

        ' Class 86 keeps the raw text when there is no FormatChr, 嚆 is not 3 and 咬() is False.
        ' Otherwise the text is reformatted through 嚏.na and 蹂.
        If KeyInOkClass = 86 Then '数字入力
            If (FormatChr Is Nothing OrElse FormatChr.Length = 0) AndAlso 嚆 <> 3 AndAlso Not 咬() Then
                argVW = DcVW
            Else
                argVW = 蹂(嚏.na(DcVW), 0, False)
            End If
        Else
            argVW = 蹂(嚏.嶝, 咐, False, 0, DcVW)
        End If

        ' Final width clamp after formatting: the left end is kept when 嚀 is 0, the right end
        ' otherwise.
        If EnDeLenMaxLength > 0 AndAlso FormSuper.LenWid(argVW) > EnDeLenMaxLength Then
            '２バイト挿入を考慮して、LenWidをもとめて切る
            嚏.Beep()
            If 嚀 = 0 Then
                argVW = FormSuper.LeftWid(argVW, EnDeLenMaxLength)
            Else
                argVW = FormSuper.RightWid(argVW, EnDeLenMaxLength)
            End If
        End If

        If AuchExec AndAlso EnDeLenMaxLength > 0 AndAlso 嚀 = 1 AndAlso preProcessFLag = 1 AndAlso Not defaultLenEva Then
            If argGyouseki AndAlso 嚏.濬 = 1 AndAlso evaDcLen = lngTp1 AndAlso DOPL.祟(argVW) <> " "c Then
                oaFlag = True
            End If
        End If

        '--------------------------

        If 囹() Then
            If 嚀 = 0 Then
                ' Shifts the position by how much formatting changed the length: raw length 4 and
                ' formatted length 5 gives +1. The result is clamped at 0.
                evaDcLen = evaDcLen + (DOPL.齋(argVW).Length - DOPL.齋(DcVW).Length)
                If evaDcLen < 0 Then
                    evaDcLen = 0
                End If
            ElseIf 嚏.鍮 AndAlso 咬() AndAlso 嚀 = 1 AndAlso evaDcLen > 1 Then
                evaDcLen = 嚏.AdjustCursorPosition(argVW, evaDcLen)
            End If

            If Not argVW.Equals(DcOLD) Then
                DcOLD = argVW
            End If

            If argGyouseki Then
                ' An overflow correction always rewrites the control. With 嚏.濬 of 3 or more, a
                ' position short of the limit and no rejection, the control is left as typed.
                If oaError Then
                    嚏.貪(argCTL, DcOLD, evaDcLen)
                ElseIf 嚏.濬 >= 3 AndAlso evaDcLen < EnDeLenMaxLength AndAlso Not JmpRetHakken Then
                Else
                    ' The 嚊 path walks from DOPL.繖 over characters that are neither accepted nor
                    ' spaces, up to MaxLength. Reaching the full width sets oaFlag and re-reads
                    ' argVW from the control. The write-back then uses the earlier position kept
                    ' in savePos.
                    imeMd = FormPlatform.澹(argCTL)
                    If 嚊 Then
                        savePos = evaDcLen
                        evaDcLen = DOPL.繖(argCTL)
                        nextCh = DOPL.祓(DOPL.諍(argCTL), evaDcLen + 1)
                        Do While Not 嚏.錮(nextCh, KeyInOkClass) AndAlso nextCh <> " "c AndAlso evaDcLen < MaxLength
                            evaDcLen = evaDcLen + 1
                            nextCh = DOPL.祓(DOPL.諍(argCTL), evaDcLen + 1)
                        Loop
                        嚏.幃(argCTL, evaDcLen, 1)
                        If evaDcLen = EnDeLenMaxLength Then
                            oaFlag = True
                            argVW = DOPL.諍(argCTL)
                            嚏.嶝 = 踵(argVW)
                        End If
                        If Not DOPL.諍(argCTL).Equals(DcOLD) Then
                            嚏.貪(argCTL, DcOLD, savePos)
                        End If
                    ElseIf 嚀 = 1 Then
                        嚏.貪(argCTL, DcOLD, evaDcLen)
                    ElseIf imeMd = System.Windows.Forms.ImeMode.Hiragana OrElse imeMd = System.Windows.Forms.ImeMode.KatakanaHalf OrElse imeMd = System.Windows.Forms.ImeMode.Katakana OrElse imeMd = System.Windows.Forms.ImeMode.Alpha OrElse imeMd = System.Windows.Forms.ImeMode.AlphaFull Then
                    ElseIf DOPL.祕(嚏.z5, 嚏.GetQxFromPx(CpPx)) = "F"c Then
                    Else
                        嚏.幟(argCTL, 嚏.濮)
                    End If
                End If
            Else
                嚏.貪(argCTL, DcOLD, evaDcLen)
            End If
        End If

        TpStr = argVW
        喀()
        DOPL.纈(argCTL, 嚏.灣(1))
        ' The 續 call happens for the text-bearing types 67 and 86 and also for 73 and 75.
        If 囹() OrElse TypeA = 73 OrElse TypeA = 75 Then
            DOPL.續(argCTL, 嚏.巒)
        End If
        嚏.焙()

        ' oaFlag is False unless one of the advance rules above set it.
        Return oaFlag
    End Function

    ''' <summary>
    ''' When 嚏.娶 is set and 嚊 is not, the value is checked for width and decimal digits. If it
    ''' passes, the False-form conversion is shown and kept in DcValue; if not, DcValue is restored
    ''' with a beep. This path returns False. Otherwise the full update runs.
    ''' </summary>
    Friend Function 囑(ByVal argCTL As System.Windows.Forms.Control, ByVal argGyouseki As Boolean) As Boolean
        Dim cnvValue As String
        Dim CnVW As String
        Dim cnvObj As Object
        Dim evaEnDePx As Integer

        If 嚏.娶 AndAlso Not 嚊 Then
            CnVW = DOPL.諍(argCTL)
            cnvObj = 踵(CnVW)
            evaEnDePx = DOPL.繖(argCTL)
            Dim evaEnDePxB As Integer = evaEnDePx
            Dim beepFlg As Boolean = False

            ' Both conversions use the same cnvObj. The check uses the True form, and the control
            ' shows the False form.
            cnvValue = 蹂(cnvObj, 0, True, 0, CnVW)

            If jkTempImpl(cnvValue) AndAlso jlTempImpl(CnVW) Then

                Dim dcvwEnDeVW As String = 蹂(cnvObj, 0, False, 0, CnVW)
                ' The position moves by the length change: position 3, raw length 4 and formatted
                ' length 5 gives 4.
                evaEnDePxB = MSK_CLine_pk(evaEnDePx, CnVW, dcvwEnDeVW)
                嚏.貪(argCTL, dcvwEnDeVW, evaEnDePxB, 嚏.濮)
                DcValue = dcvwEnDeVW
                TpStr = dcvwEnDeVW
                喀()
                DOPL.纈(argCTL, 嚏.灣(1))
                If 囹() OrElse TypeA = 73 OrElse TypeA = 75 Then
                    DOPL.續(argCTL, 嚏.巒)
                End If

                嚏.焙()
            Else
                evaEnDePxB = MSK_CLine_pk(evaEnDePx, CnVW, DcValue)
                嚏.貪(argCTL, DcValue, evaEnDePxB, 嚏.濮)
                beepFlg = True
            End If

            If beepFlg Then
                嚏.Beep()
            End If
            Return False
        Else
            Return jpUpdateVitalArea(argCTL, argGyouseki)
        End If
    End Function

    ''' <summary>
    ''' Acts only for TypeA 67 and 86. It picks the value passed to 嚏.幟: 0, the text length or 嚏.濮.
    ''' </summary>
    Friend Sub 囎(ByVal gtItemIndex As System.Windows.Forms.Control, ByVal argGyouseki As Boolean)
        If 囹() Then
            Dim setOnly手動入力 As Boolean = False
            If 嚏.Mode = 3 AndAlso Not 嚏.孀 Then
                嚏.幟(gtItemIndex, 0)
            Else
                ' The early exit happens only when 嚊 is False; otherwise the per-class choice
                ' below still runs.
                If Not argGyouseki AndAlso (嚏.SelValid OrElse (Not setOnly手動入力 AndAlso 嚏.鐓 AndAlso 嚀 = 0)) Then
                    If Not 嚊 Then
                        嚏.幟(gtItemIndex, DOPL.諍(gtItemIndex).Length)
                        Exit Sub
                    End If
                End If

                ' The text length is used for the right-aligned "sdy" case and for key classes 49
                ' to 51.
                If 咬() AndAlso 嚀 = 1 AndAlso 嚏.RunOptionSpecSubID.Equals("sdy") Then
                    嚏.幟(gtItemIndex, DOPL.諍(gtItemIndex).Length)
                ElseIf KeyInOkClass = 49 Then
                    嚏.幟(gtItemIndex, DOPL.諍(gtItemIndex).Length)
                ElseIf KeyInOkClass = 50 Then
                    嚏.幟(gtItemIndex, DOPL.諍(gtItemIndex).Length)
                ElseIf KeyInOkClass = 51 Then
                    嚏.幟(gtItemIndex, DOPL.諍(gtItemIndex).Length)
                Else
                    嚏.幟(gtItemIndex, 嚏.濮)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Items with no index from 嚏.贄 (negative) are not recoloured.
    ''' </summary>
    Friend Overrides Sub NotifyStatusChanged()
        Dim setColorPk As Integer = 嚏.贄(CpPx)
        If setColorPk >= 0 Then
            囈(setColorPk)
        End If
    End Sub
    ''' <summary>
    ''' The argument must equal the current index and be non-negative, or it throws. Palettes are
    ''' used only when 嚏.鑛 is set; otherwise 0 selects index 0 for both colours.
    ''' </summary>
    Friend Sub 囈(ByVal setColorPk As Integer)
        If setColorPk <> 嚏.贄(CpPx) Then Throw New WorkFrameException("94160,SetColorTx")
        If setColorPk < 0 Then Throw New WorkFrameException("94170,SetColorTx")

        If 嚏.鑛 Then
            setColorHelper(Palettes, setColorPk)
        Else
            setColorHelper(0, setColorPk)
        End If
    End Sub
    Private Sub setColorHelper(ByVal bodyTailIndicate As Integer, ByVal setColorPk As Integer)
        ' The tens digit picks the foreground entry and the units digit the background entry: 37
        ' gives 3 and 7.
        Dim setColorIX As Integer = bodyTailIndicate \ 10
        Dim setColorCE As Integer = bodyTailIndicate Mod 10
        Dim modeS As Integer = GetInOutModeOfMode(嚏.Mode)

        ' Types 67, 73, 75 and 76 are coloured by StatusC. Type 79 is coloured only when 嚏.嫖 is
        ' set, and other types are left unchanged.
        If TypeA = 67 OrElse TypeA = 73 OrElse TypeA = 75 OrElse TypeA = 76 Then
            Dim readStrA As String = Nothing

            ' For status 2, an empty trimmed value, block layout or TypeA 75 keeps the palette
            ' foreground and uses the status colour as background. Otherwise the status colour
            ' becomes the foreground.
            Select Case StatusC
                Case 2
                    readStrA = DOPL.禹(嚏.潼(setColorPk))
                    If readStrA Is Nothing OrElse readStrA.Length = 0 OrElse 嚏.BlockLayoutMode OrElse TypeA = 75 Then
                        嚏.廂(setColorPk, 嚏.ForeColors(setColorIX))
                        嚏.漓(setColorPk, 嚏.灣(StatusC))
                    Else
                        嚏.廂(setColorPk, 嚏.灣(StatusC))
                        setColorCELine(setColorCE, setColorPk)
                    End If
                ' Same as status 2, but without the TypeA 75 exception.
                Case 3, 4, 5
                    readStrA = DOPL.禹(嚏.潼(setColorPk))
                    If readStrA Is Nothing OrElse readStrA.Length = 0 OrElse 嚏.BlockLayoutMode Then
                        嚏.廂(setColorPk, 嚏.ForeColors(setColorIX))
                        嚏.漓(setColorPk, 嚏.灣(StatusC))
                    Else
                        嚏.廂(setColorPk, 嚏.灣(StatusC))
                        setColorCELine(setColorCE, setColorPk)
                    End If
                ' Normal statuses use the palette foreground. The line background applies when 啗()
                ' is True, the mode is above 1 or a background index is given; otherwise a Yellow
                ' entry or the pane colour is used.
                Case 0, 1, 6, 7, 8
                    嚏.廂(setColorPk, 嚏.ForeColors(setColorIX))
                    If 啗() OrElse modeS > 1 OrElse setColorCE <> 0 Then
                        setColorCELine(setColorCE, setColorPk)
                    ElseIf 嚏.嫐 AndAlso 嚏.BackColors(setColorCE).Equals(System.Drawing.Color.Yellow) Then
                        嚏.漓(setColorPk, System.Drawing.Color.Yellow)
                    Else
                        setColorCEHelper(setColorPk)
                    End If
                Case Else
                    ' Any StatusC outside 0 to 8 is rejected.
                    Throw New WorkFrameException("94110,SetColorHelper")
            End Select
        ElseIf TypeA = 79 AndAlso 嚏.嫖 Then
            嚏.廂(setColorPk, 嚏.ForeColors(setColorIX))
            ' Grouped as BlockLayoutMode OrElse (Not 啗() AndAlso modeS <= 1 AndAlso setColorCE =
            ' 0).
            If 嚏.BlockLayoutMode OrElse Not 啗() AndAlso modeS <= 1 AndAlso setColorCE = 0 Then
                setColorCEHelper(setColorPk)
            Else
                setColorCELine(setColorCE, setColorPk)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Without 嚏.烋, the single colour DriverSuper.痺 is used; with it, the colour alternates by
    ''' pane.
    ''' </summary>
    Private Sub setColorCEHelper(ByVal setColorPk As Integer)
        If Not 嚏.烋 Then
            嚏.漓(setColorPk, DriverSuper.痺)
        ElseIf setColorCEPane1(setColorPk) Then
            嚏.漓(setColorPk, 嚏.ColorIndicate11) 'Pane1
        Else
            嚏.漓(setColorPk, 嚏.ColorIndicate22) 'Pane2
        End If
    End Sub
    ''' <summary>
    ''' A non-zero index selects BackColors directly. Index 0 with 嚏.烋 picks must-input, may-input
    ''' or indicate pane colours for modes 3 and up, 2 and others. Without 嚏.烋 it uses
    ''' BackColors(0).
    ''' </summary>
    Private Sub setColorCELine(ByVal setColorCE As Integer, ByVal setColorPk As Integer)
        If setColorCE = 0 Then
            If 嚏.烋 Then
                Dim modeS As Integer
                modeS = GetInOutModeOfMode(嚏.Mode)
                If modeS >= 3 Then
                    If setColorCEPane1(setColorPk) Then
                        嚏.漓(setColorPk, 嚏.ColorMustInput11) 'Pane1
                    Else
                        嚏.漓(setColorPk, 嚏.ColorMustInput22) 'Pane2
                    End If
                ElseIf modeS = 2 Then
                    If setColorCEPane1(setColorPk) Then
                        嚏.漓(setColorPk, 嚏.ColorMayInput11) 'Pane1
                    Else
                        嚏.漓(setColorPk, 嚏.ColorMayInput22) 'Pane2
                    End If
                Else
                    If setColorCEPane1(setColorPk) Then
                        嚏.漓(setColorPk, 嚏.ColorIndicate11) 'Pane1
                    Else
                        嚏.漓(setColorPk, 嚏.ColorIndicate22) 'Pane2
                    End If
                End If
            Else
                嚏.漓(setColorPk, 嚏.BackColors(0))
            End If
        Else
            嚏.漓(setColorPk, 嚏.BackColors(setColorCE))
        End If
    End Sub

    ''' <summary>
    ''' Head and tail items are always Pane1. Extended rows alternate by block: (index − start) \
    ''' rows-per-block, with parity flipped by TopDe or TopEDe. For BodyTx 10, BodyN 4, index 18 and
    ''' TopDe 1, block 2 is even and the result is False.
    ''' </summary>
    Private Function setColorCEPane1(ByVal setColorPk As Integer) As Boolean
        If setColorPk < 嚏.BodyTx Then '項目が HEAD 本体
            Return True
        ElseIf setColorPk >= 嚏.TailTx Then '項目が TAIL 本体
            Return True
        ElseIf setColorPk < 嚏.EBodyTx Then 'Body の拡張本体
            If (setColorPk - 嚏.BodyTx) \ 嚏.BodyN Mod 2 = 0 Then
                If 嚏.TopDe Mod 2 = 0 Then
                    Return True
                Else
                    Return False
                End If
            Else
                If 嚏.TopDe Mod 2 = 0 Then
                    Return False
                Else
                    Return True
                End If
            End If
        Else 'Tail の拡張本体
            If (setColorPk - 嚏.EBodyTx) \ 嚏.EBodyN Mod 2 = 0 Then
                If 嚏.TopEDe Mod 2 = 0 Then
                    Return True
                Else
                    Return False
                End If
            Else
                If 嚏.TopEDe Mod 2 = 0 Then
                    Return False
                Else
                    Return True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' The palette value is used as given, without the 嚏.鑛 switch or the precondition checks of 囈.
    ''' </summary>
    Friend Overrides Sub SetPalette(ByVal setColorCE As Integer)
        Dim setColorPk As Integer = 嚏.贄(CpPx)
        If setColorPk < 0 Then Exit Sub
        setColorHelper(setColorCE, setColorPk)
    End Sub
    Friend Overrides Sub RefreshEditor()
        Dim setColorPk As Integer = 嚏.贄(CpPx)
        If setColorPk < 0 Then Exit Sub
        嚏.煥(Me, False)

        ' Clears the value from GetCLs when its units digit is 9 (29 qualifies) and the first
        ' DOPL.祟 piece of 嚏.婬 is "1".
        If 嚏.嫐 AndAlso DOPL.祟(嚏.婬) = "1"c AndAlso GetCLs() Mod 10 = 9 Then
            SetCLs(0)
        End If
    End Sub

    Friend Overrides Sub 踝()
        Dim setInOutModePk As Integer = 嚏.贄(CpPx)
        If setInOutModePk >= 0 Then
            ' Types 67, 76 and 73 go to 帛 and types 75, 82 and 114 go to 廈. Types 79 and 111 do
            ' nothing, and 86 or unknown types throw. Incoherent is set even when the index is
            ' negative.
            Select Case TypeA
                Case 67, 76, 73
                    嚏.帛(setInOutModePk, 啗() AndAlso 啜())
                Case 75, 82, 114
                    嚏.廈(setInOutModePk, 啗() AndAlso 啜())
                Case 79, 111
                    '何もしない
                Case 86 '数字項目
                    Throw New WorkFrameException("88210,InOutModeHelperHelper")
                Case Else
                    Throw New WorkFrameException("88220,InOutModeHelperHelper")
            End Select
        End If
        Incoherent = True
    End Sub


    ''' <summary>
    ''' Backing setter for 嚴, which selects the branch in jpUpdateVitalArea.
    ''' </summary>
    Friend Overrides Sub setCT1(ByVal ct1 As Short)
        嚴 = ct1
    End Sub

    Friend Overrides Function getCT1() As Short
        Dim temp_CT1 As Short = 嚴
        getCT1 = temp_CT1
    End Function

    ''' <summary>
    ''' Runs only when 嚏.嫐 is set and the item has an index. Body items between BodyPx and TailPx
    ''' pass AutoEnter bit 512 to 巵 when 嚏.婬 has "1" at position 8.
    ''' </summary>
    Friend Sub 囀()
        If Not 嚏.嫐 Then Exit Sub

        Dim setCt22Pk As Integer = 嚏.贄(CpPx)
        If setCt22Pk < 0 Then Exit Sub

        Select Case TypeA
            Case 67, 73, 76
                嚏.帛(setCt22Pk, 啗() AndAlso 啜())
                If DOPL.祓(嚏.婬, 8) = "1"c AndAlso CpPx >= 嚏.BodyPx AndAlso CpPx < 嚏.TailPx Then
                    嚏.巵(setCt22Pk, (AutoEnter And 512) = 512)
                End If
            Case 75, 82, 114
            Case 79
                If DOPL.祓(嚏.婬, 8) = "1"c AndAlso CpPx >= 嚏.BodyPx AndAlso CpPx < 嚏.TailPx Then
                    嚏.巵(setCt22Pk, (AutoEnter And 512) = 512)
                End If
            Case 111
                '何もしない
            Case 86
                Throw New WorkFrameException("88210,SetCt22")
            Case Else
                Throw New WorkFrameException("88220,SetCt22")
        End Select
    End Sub

    ''' <summary>
    ''' Copies 嚴 to the target so PropertyPx can restore it later.
    ''' </summary>
    Friend Overrides Sub BackUpPropertyPx(ByVal _tgt As ItemBase)
        _tgt.嚴 = 嚴
    End Sub

    Friend Overrides Sub PropertyPx(ByVal _src As ItemBase)
        嚴 = _src.嚴
    End Sub

    ''' <summary>
    ''' Calls 嚏.疚 with the method name before forwarding the object with CpPx to 嚏.炳.
    ''' </summary>
    Public Function invokeCentral(ByVal pm_RmObject As Object) As Object
        嚏.疚("invokeCentral")

        invokeCentral = 嚏.炳(pm_RmObject, CpPx)
    End Function

    ''' <summary>
    ''' False only when MaxLength is non-zero and the width exceeds it: MaxLength 5 with width 6
    ''' fails, and MaxLength 0 never fails.
    ''' </summary>
    Private Function jkTempImpl(ByVal DcVW As String) As Boolean
        If MaxLength <> 0 AndAlso MaxLength < FormSuper.LenWid(DcVW) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Checks the digits after the first ".": "12.345" has the dot at 3, giving 3, which passes
    ''' when _NumberOfOmitedCharacters is at least 3. Text without "." or a format without a
    ''' separator passes.
    ''' </summary>
    Private Function jlTempImpl(ByVal DcVW As String) As Boolean

        If Not (_decimalSeparatorInFormat) Then
            Return True
        Else
            Dim blankOkPU As Integer = DOPL.秕(DcVW, ".")
            If blankOkPU > 0 Then
                Dim gyouseki As Integer = DcVW.Length - blankOkPU
                Return gyouseki <= _NumberOfOmitedCharacters
            Else
                Return True
            End If
        End If
    End Function

    Private Function MSK_CLine_pk(ByVal evaDcLen As Integer, ByVal oaDcOLD As String, ByVal DcVW As String) As Integer
        Dim tmpDcLen As Integer

        tmpDcLen = evaDcLen + (DcVW.Length - oaDcOLD.Length) 'カーソル位置補正
        Return tmpDcLen
    End Function

End Class 'ItemLocalOrOp
