' Handles a key press for control 古 as an override of 貉, branching on 乎.KeyCode and the integer 個
' to arrow, Tab, Return/Execute, End, Home, PageUp/PageDown, Delete, Insert and function-key
' paths. The current item is always nb(Px), and its TypeA, 嚀, 咬, KeyInOkClass and MaxLength steer
' each branch. Many branches either move the caret inside the text with 幎, 幟 and 幃, scanning
' characters from DOPL.祓 and testing them with 錮, or mark a move out of the field by setting
' CursorDirection, 發 and wStatus. The Delete branch rebuilds the text, runs it through wItem.踵 and
' wItem.蹂 into wItem.TpStr, and writes it with 鑼 while 疇 is held True. A final block turns wStatus
' into either a call to 舷 with a True result or a WorkBool update.
Imports LansaTix.Controls
Imports LansaTix.Tools
Imports System.Windows.Forms

Partial Public MustInherit Class FormLocalOrOp
	Inherits FormPlatform
#Disable Warning IDE1006 ' 命名スタイル
    ''' <summary>
    ''' Returns True only from the Return/Execute branch when wText30Deb is set, or from the final
    ''' block when wStatus is set and wItem.StatusC is 1. Every other path returns False. 個 is
    ''' compared with 0, 1, 2 and 3 and, for End and Home, tested by its 1 and 2 bits.
    ''' </summary>
    Friend Overrides Function 貉(ByVal 乎 As KeyEventArgs, ByVal 個 As Integer, _
        ByVal 古 As Control, ByVal 呼 As Boolean) As Boolean
#Enable Warning IDE1006 ' 命名スタイル
        ' Starts as ChrW(0), which is none of the literals ' ', '.', ',', '\' or '-' that the
        ' scans below compare against.
        Dim wretcode As Char = ChrW(0)
        Dim wLen As Integer
        Dim wI As Integer
        Dim wStr As String
        Dim wPos As Integer
        Dim wItem As ItemBase

        ' 本関数に与えられたKey情報の保存
        Dim wKeyCode As Keys = 乎.KeyCode
        ' KeyDownMode takes Mode before any branch can return, so it is recorded for every key.
        KeyDownMode = Mode
        wStr = DOPL.諍(古)
        wItem = nb(Px)
        ' These three flags are reset on every call. Only the Keys.ProcessKey branch sets EditText
        ' back to True.
        EditText = False
        UnderFurigana = False
        UnderFurigana22 = False
        wPos = 0
        ' For TypeA 73, 75, 76 and 79, wPos stays 0 and DOPL.繖 is not called. Every other type
        ' starts from DOPL.繖(古).
        Select Case wItem.TypeA
            Case 73, 75, 76, 79
            Case Else
                wPos = DOPL.繖(古)
        End Select

        If (嫐 OrElse 鍮) Then
            ' OKキー入力によるKeyDown再発行の場合
            嶐 = -1
        End If
        發 = 0
        Dim wCtx2 As Integer
        Dim wCtx As Boolean
        Dim wStatus As Boolean = False
        ' When the form is not Operable or is Prohibited, the key is swallowed with 濛 set before
        ' any other test. Insert with 個 = 1 takes the same early exit.
        If Not Operable OrElse Prohibited Then
            濛 = True
            Return False
        ElseIf wKeyCode = Keys.Insert AndAlso 個 = 1 Then
            濛 = True
            Return False
        ElseIf wKeyCode = Keys.Up AndAlso 個 = 0 Then
            '*2010/03/02
            If 嶬 Then

            Else
                濛 = True
                If 鐵 Then
                    ' Under 鐵, item TypeA 76 and a ListBox control must go together. A mismatch in
                    ' either direction raises WorkFrameException.
                    If (wItem.TypeA = 76) <> (TypeOf 古 Is ListBox) Then
                        Throw New WorkFrameException("75592,KeyDownManager")
                    End If
                    If TypeOf 古 Is ListBox Then
                        Dim wListBox As ListBox = DirectCast(古, ListBox)
                        wItem.喀()
                        If 貔(wListBox) > 0 Then
                            ' Only when 豼(wListBox) is above 0 does 戝 receive 豼 minus wItem.嘯,
                            ' e.g. 10 - 4 = 6.
                            If 豼(wListBox) > 0 Then
                                wItem.嚴 = 3
                                戝(wListBox, 豼(wListBox) - wItem.嘯)
                            End If
                        End If
                        ' A ListBox under 鐵 consumes Up here even when 貔 is 0, so 發 and wStatus
                        ' are never set for it.
                        Return False
                    End If
                End If
                ' Up with 個 = 0 outside a ListBox records direction 4 and 發 4. With 個 = 2 (next
                ' branch) it uses direction 1 and 發 2 and also clears 癶.
                CursorDirection = 4
                發 = 4
                wStatus = True
            End If

        ElseIf wKeyCode = Keys.Up AndAlso 個 = 2 Then
            CursorDirection = 1
            癶 = False
            發 = 2
            濛 = True
            wStatus = True
        ElseIf wKeyCode = Keys.Down AndAlso 個 = 0 Then
            '*2010/03/02
            If 嶬 Then

            Else
                濛 = True
                If 鐵 Then
                    If (wItem.TypeA = 76) <> (TypeOf 古 Is ListBox) Then
                        Throw New WorkFrameException("75594,KeyDownManager")
                    End If
                    If TypeOf 古 Is ListBox Then
                        Dim wListBox As ListBox = DirectCast(古, ListBox)
                        wItem.喀()
                        If 貔(wListBox) > 0 Then
                            If 豼(wListBox) < 貔(wListBox) - 1 Then
                                wItem.嚴 = 3
                                ' The target is 豼 + 2 × 嘯 - 1 when that is below 貔, otherwise 貔 -
                                ' 1. With 貔 = 20 and 嘯 = 4, 豼 = 5 gives 12, while 豼 = 15 gives 22,
                                ' so 19 is used. Nothing is done when 豼 is already 貔 - 1.
                                If 豼(wListBox) + wItem.嘯 + wItem.嘯 - 1 < 貔(wListBox) Then
                                    戝(wListBox, 豼(wListBox) + wItem.嘯 + wItem.嘯 - 1)
                                Else
                                    戝(wListBox, 貔(wListBox) - 1)
                                End If
                            End If
                        End If
                        Return False
                    End If
                End If
                ' Down with 個 = 0 records direction 3 and 發 5. With 個 = 2 (next branch) it records
                ' direction 2 and 發 3.
                CursorDirection = 3
                發 = 5
                wStatus = True
            End If
        ElseIf wKeyCode = Keys.Down AndAlso 個 = 2 Then
            CursorDirection = 2
            發 = 3
            濛 = True
            wStatus = True
        ElseIf wKeyCode = Keys.Right AndAlso 個 = 0 Then
            '*2010/03/02
            If 嶬 Then

            Else
                CursorDirection = 1
                癶 = False
                濛 = True
                ' TypeA 73, 75 and 76, and Mode 3, skip caret scanning and leave forward at once
                ' with 發 6.
                If wItem.TypeA = 73 OrElse wItem.TypeA = 76 OrElse wItem.TypeA = 75 Then
                    發 = 6
                    wStatus = True
                ElseIf Mode = 3 Then
                    發 = 6
                    wStatus = True
                Else
                    Dim wPos2 As Integer = DOPL.繝(古)

                    ' When 濮 is 1 and DOPL.繝 gives 1, neither inner branch runs and control falls
                    ' through to the wLen test below.
                    If 濮 = 1 AndAlso wPos2 = 1 Then
                    ElseIf SelValid AndAlso wPos2 = wStr.Length _
                    AndAlso wStr.Length > 0 Then
                        ' With SelValid and DOPL.繝 equal to the non-empty text length, the caret
                        ' is collapsed and the method returns False. For 嚀 = 0, wPos counts down
                        ' from wStr.Length - 濮 until DOPL.祓(wStr, wPos) is not a space and passes
                        ' 錮. If no such position exists, 0 is used.
                        If wItem.嚀 = 0 Then
                            wCtx = True
                            wPos = wStr.Length - 濮  '*08/12/03
                            Do While wPos > 0
                                wretcode = DOPL.祓(wStr, wPos)
                                If wretcode <> " "c _
                                AndAlso 錮(wretcode, wItem.KeyInOkClass) Then
                                    幎(古, wPos)
                                    wCtx = False
                                    Exit Do
                                End If
                                wPos = wPos - 1
                            Loop
                            If wCtx Then
                                幎(古, 0)
                            End If
                        Else
                            幎(古, wStr.Length - 濮)  '*08/12/03
                        End If
                        幟(古, 濮)
                        Return False
                    End If

                    ' wLen is one more than the text length when both 鍮 and 娶 are set, which
                    ' shifts the end test at wPos = wLen by one place.
                    wLen = wStr.Length
                    If 鍮 AndAlso 娶 Then
                        wLen = wLen + 1
                    End If

                    ' When wPos already equals wLen, Right leaves forward with 發 6. If ArrowLimit
                    ' or AL holds, nothing happens.
                    If wPos = wLen Then
                        If Not ArrowLimit AndAlso Not AL Then
                            發 = 6
                            wStatus = True
                        End If
                    ElseIf wPos <= wLen - 2 _
                    OrElse (wLen <= 1 AndAlso wItem.MaxLength <> 0) Then
                        ' This branch runs with at least two positions left, or with a text of 0
                        ' or 1 characters and a non-zero MaxLength. wPos is stepped forward, and
                        ' the first stop is passed to 幃. With wLen = 5 and wPos = 1, positions 2,
                        ' 3 and 4 are tried.
                        wCtx = True
                        Do While wPos <= wLen - 2
                            wPos = wPos + 1
                            ' With 嚀 = 1 and DOPL.繝 = 0, the character tested is at wPos.
                            ' Otherwise it is at wPos + 1.
                            If wItem.嚀 = 1 _
                            AndAlso DOPL.繝(古) = 0 Then
                                wretcode = DOPL.祓(wStr, wPos)
                            Else
                                wretcode = DOPL.祓(wStr, wPos + 1)
                            End If
                            If 錮(wretcode, wItem.KeyInOkClass) Then
                                ' A 錮-accepted character is a stop, except a period while both 嫐
                                ' and wItem.咬 are set.
                                If Not (嫐 AndAlso wItem.咬 AndAlso wretcode = "."c) Then
                                    幃(古, wPos, 濮)
                                    wCtx = False
                                    Exit Do
                                End If
                            End If
                            ' In a 咬 item, a backslash at a non-zero wPos also stops the scan when
                            ' DOPL.祚(wStr, wPos + 2) is not a space.
                            If wItem.咬 _
                            AndAlso DOPL.祚(wStr, wPos + 2) <> " "c _
                            AndAlso wretcode = "\"c _
                            AndAlso wPos <> 0 Then
                                幃(古, wPos, 濮)
                                wCtx = False
                                Exit Do
                            End If
                            ' A space stops the scan when DOPL.祓(wStr, wPos) passes 錮. With
                            ' wItem.嚊 set (next test), it also stops when that character is simply
                            ' not a space.
                            If wretcode = " "c _
                            AndAlso 錮(DOPL.祓(wStr, wPos), wItem.KeyInOkClass) Then
                                幃(古, wPos, 濮)
                                wCtx = False
                                Exit Do
                            End If
                            If wretcode = " "c _
                            AndAlso DOPL.祓(wStr, wPos) <> " "c _
                            AndAlso wItem.嚊 Then
                                幃(古, wPos, 濮)
                                wCtx = False
                                Exit Do
                            End If
                            ' The scan gives up, leaving wCtx True, when DOPL.祓(wStr, wPos) is a
                            ' space that 錮 rejects.
                            If DOPL.祓(wStr, wPos) = " "c _
                            AndAlso Not 錮(" "c, wItem.KeyInOkClass) Then
                                Exit Do
                            End If
                        Loop
                        ' If no stop was found, Right leaves forward with 發 6, unless ArrowLimit
                        ' or AL blocks it.
                        If wCtx AndAlso Not ArrowLimit AndAlso Not AL Then
                            發 = 6
                            wStatus = True
                        End If
                    Else  '*08/12/06
                        ' Reached when wPos is wLen - 1 or beyond wLen, outside the short-text
                        ' case above, e.g. wLen = 5 and wPos = 4. Right leaves the field when 嚀 is
                        ' 0 with a non-zero MaxLength, or in Mode 3. Otherwise 幃 gets wPos + 1.
                        If ((wItem.嚀 = 0 AndAlso wItem.MaxLength <> 0) OrElse Mode = 3) _
                        AndAlso Not ArrowLimit AndAlso Not AL Then
                            發 = 6
                            wStatus = True
                        Else
                            幃(古, wPos + 1, 濮)
                        End If
                    End If
                End If
            End If

        ElseIf (wKeyCode = Keys.Right AndAlso 個 = 2) _
        OrElse (鑁 AndAlso Not 鑒 AndAlso wKeyCode = Keys.Tab AndAlso 個 = 0) Then
            '*2010/03/02
            If 嶬 Then

            Else
                ' Right with 個 = 2, and Tab with 個 = 0 when 鑁 is set and 鑒 is not, move forward
                ' unconditionally with direction 1 and 發 6.
                CursorDirection = 1
                癶 = False
                濛 = True
                發 = 6
                wStatus = True
            End If

        ElseIf wKeyCode = Keys.Left AndAlso 個 = 0 Then
            '*2010/03/02
            If 嶬 Then
            Else  '*08/12/06*****
                ' Left uses direction 2 and 發 7, mirroring Right's 1 and 6, but it leaves 癶
                ' unchanged. TypeA 73, 75 and 76, and Mode 3, skip scanning.
                CursorDirection = 2
                濛 = True
                If wItem.TypeA = 73 OrElse wItem.TypeA = 76 OrElse wItem.TypeA = 75 Then
                    發 = 7
                    wStatus = True
                ElseIf Mode = 3 Then
                    發 = 7
                    wStatus = True
                Else
                    Dim wPos2 As Integer = DOPL.繝(古)

                    If 濮 = 1 AndAlso wPos2 = 1 Then
                    ElseIf SelValid AndAlso wPos2 = wStr.Length _
                    AndAlso wStr.Length > 0 Then
                        ' With SelValid and DOPL.繝 at the full length, the caret collapses toward
                        ' the front. For 嚀 = 1 it goes to the first wPos below wStr.Length - 濮
                        ' whose DOPL.祓(wStr, wPos + 1) passes 錮; a space is skipped while 嫐 and 咬
                        ' are set, and wLen is used if nothing matches. For other 嚀 values it goes
                        ' to 0.
                        If wItem.嚀 = 1 Then
                            wCtx = True
                            wPos = 0
                            wLen = wStr.Length - 濮
                            Do While wPos < wLen
                                wretcode = DOPL.祓(wStr, wPos + 1)
                                If 錮(wretcode, wItem.KeyInOkClass) Then
                                    If Not (嫐 AndAlso wItem.咬 AndAlso wretcode = " "c) Then
                                        幎(古, wPos)
                                        wCtx = False
                                        Exit Do
                                    End If
                                End If
                                wPos = wPos + 1
                            Loop
                            If wCtx Then
                                幎(古, wLen)
                            End If
                        Else
                            幎(古, 0)
                        End If
                        幟(古, 濮)
                        Return False
                    End If

                    ' When wPos is non-zero and equals wStr.Length with 鍮 clear, 濱 runs and 幃 gets
                    ' wPos - 1. At wPos 0, Left leaves backward unless ArrowLimit or AL holds.
                    If wPos > 0 AndAlso wPos = wStr.Length AndAlso Not 鍮 Then
                        濱()
                        幃(古, wPos - 1, 濮)
                    ElseIf wPos = 0 Then
                        If Not ArrowLimit AndAlso Not AL Then
                            發 = 7
                            wStatus = True
                        End If
                    Else
                        ' The sampled character depends on the mode. With 嚀 = 1, DOPL.繝 = 0 and
                        ' wPos above 1, it is at wPos - 1 when wPos2 is non-zero, else at wPos. In
                        ' all other cases it is at wPos.
                        wretcode = Nothing
                        If wItem.嚀 = 1 _
                        AndAlso DOPL.繝(古) = 0 AndAlso wPos > 1 Then
                            If wPos2 <> 0 Then
                                wretcode = DOPL.祓(wStr, wPos - 1)
                            Else
                                wretcode = DOPL.祓(wStr, wPos)
                            End If
                        Else
                            wretcode = DOPL.祓(wStr, wPos)
                        End If
                        ' wSign is True when wPos2 is non-zero, the text reaches wPos, 錮 accepts
                        ' '-', and DOPL.祓(wStr, wPos + 1) is neither '-' nor a space.
                        Dim wSign As Boolean = False
                        If wPos2 <> 0 AndAlso wStr.Length >= wPos Then
                            Dim WorkC As Char = DOPL.祓(wStr, wPos + 1)
                            If 錮("-"c, wItem.KeyInOkClass) _
                            AndAlso Not (WorkC = "-"c OrElse WorkC = " "c) Then '*01/10/01
                                wSign = True
                            End If
                        End If
                        ' Without wSign, a space sample in a 咬 item with 嚀 = 1 leaves the field
                        ' backward with 發 7 instead of scanning.
                        If Not wSign AndAlso wretcode = " "c _
                        AndAlso wItem.咬 _
                        AndAlso wItem.嚀 = 1 Then
                            'VERSION23
                            CursorDirection = 2
                            濛 = True
                            發 = 7
                            wStatus = True
                        Else
                            wCtx = True
                            ' wCtx2 keeps the starting wPos so the loop can tell whether it is
                            ' still on its first pass.
                            wCtx2 = wPos
                            Do While wPos > 0
                                Dim wEdit As Boolean = False
                                ' With 嚀 = 1 and DOPL.繝 = 0, the loop reads wPos - 1 and stops at
                                ' wPos 1. The exception is the first pass with 鍮 and 咬 set: there
                                ' wEdit is forced, so the caret lands on 0.
                                If wItem.嚀 = 1 _
                                AndAlso DOPL.繝(古) = 0 Then
                                    If wPos = 1 Then
                                        If wPos = wCtx2 _
                                        AndAlso 鍮 AndAlso wItem.咬 Then

                                            wEdit = True
                                        Else
                                            Exit Do
                                        End If
                                    Else
                                        wretcode = DOPL.祓(wStr, wPos - 1)
                                    End If
                                Else
                                    wretcode = DOPL.祓(wStr, wPos)
                                End If
                                wPos = wPos - 1
                                ' With 鍮 and 嚀 = 1, a space sample followed by a 錮-accepted
                                ' character at the position just left also counts as a stop.
                                If 鍮 AndAlso wItem.嚀 = 1 Then
                                    If Not wEdit AndAlso wretcode = " "c AndAlso 錮(DOPL.祓(wStr, wPos + 1), wItem.KeyInOkClass) Then
                                        wEdit = True
                                    End If
                                End If
                                ' wHit is a 錮 match, except that space and period are not hits
                                ' while 嫐 and 咬 are both set.
                                Dim wHit As Boolean = False
                                If 錮(wretcode, wItem.KeyInOkClass) Then
                                    wHit = True
                                    If 嫐 AndAlso wItem.咬 Then
                                        Select Case wretcode
                                            Case " "c, "."c
                                                wHit = False
                                        End Select
                                    End If
                                End If

                                ' The caret stops at wPos on a hit, or in a 咬 item on a backslash
                                ' at a non-zero wPos with DOPL.祚(wStr, wPos + 2) not a space, or
                                ' when wEdit is set. Anything else continues the loop.
                                If wHit Then
                                ElseIf wItem.咬 _
                                AndAlso DOPL.祚(wStr, wPos + 2) <> " "c _
                                AndAlso wretcode <> ","c _
                                AndAlso wretcode <> "."c _
                                AndAlso wretcode = "\"c _
                                AndAlso wPos <> 0 Then
                                ElseIf wEdit Then
                                Else
                                    Continue Do
                                End If
                                幃(古, wPos, 濮)
                                wCtx = False
                                Exit Do
                            Loop
                            ' If the loop ran down to 0 without a stop, Left leaves backward with
                            ' 發 7 unless ArrowLimit or AL holds.
                            If wCtx AndAlso Not ArrowLimit AndAlso Not AL Then
                                發 = 7
                                wStatus = True
                            End If
                        End If
                    End If
                End If
            End If

        ElseIf (wKeyCode = Keys.Left AndAlso 個 = 2) _
        OrElse (鑁 AndAlso wKeyCode = Keys.Tab AndAlso 個 = 1) Then
            '*2010/03/02
            If 嶬 Then
            Else
                ' Left with 個 = 2, and Tab with 個 = 1 under 鑁, move backward unconditionally
                ' whatever 鑒 is.
                CursorDirection = 2
                濛 = True
                發 = 7
                wStatus = True
            End If

        Else
            ' Under 鑁, F15 and F16 are rejected with WorkFrameException. F16 uses one code when 鑒
            ' is clear and another, after the Return test, when 鑒 is set.
            If 鑁 AndAlso wKeyCode = Keys.F15 Then
                Throw New WorkFrameException("79582,KeyDownManager")
            End If
            If 鑁 AndAlso Not 鑒 AndAlso wKeyCode = Keys.F16 Then
                Throw New WorkFrameException("79584,KeyDownManager")
            End If

            ' Return or Execute with 個 = 2 sets 巖 and 濛 and ends the call with False.
            If wKeyCode = Keys.Execute OrElse wKeyCode = Keys.Return Then
                If 個 = 2 Then
                    巖 = True
                    濛 = True

                    Return False
                End If
            End If

            If 鑁 AndAlso 鑒 AndAlso wKeyCode = Keys.F16 Then
                Throw New WorkFrameException("79586,KeyDownManager")
            End If

            ' This branch covers three cases: Return or Execute with 個 = 0; Tab with 個 = 0 when 鑁
            ' and 鑒 are both set; and, while 嫐 is set, Add or Back in a 咬 item whose KeyInOkClass
            ' is not 45.
            If ((wKeyCode = Keys.Execute OrElse wKeyCode = Keys.Return _
                OrElse (鑁 AndAlso 鑒 AndAlso wKeyCode = Keys.Tab)) AndAlso 個 = 0) _
            OrElse (嫐 AndAlso (wKeyCode = Keys.Add OrElse wKeyCode = Keys.Back) _
                AndAlso wItem.咬 AndAlso wItem.KeyInOkClass <> 45) Then
                Dim wText30Deb As Boolean = False
                If 嫐 Then '*2011/02/18
                    If wKeyCode = Keys.Add OrElse wKeyCode = Keys.Back Then '*2011/02/18
                        If wItem.咬 AndAlso wItem.KeyInOkClass <> 45 Then
                            嶢 = Tx
                            If wItem.囹 AndAlso Not wItem.嚊 Then
                                ' For Add or Back, when 囹 is set and 嚊 is not, TpStr is rebuilt as
                                ' DOPL.秬 up to 潘(Tx) followed by 堡 of the width of the rest. The
                                ' update runs only when that result differs from the current
                                ' TpStr.
                                If Not wItem.TpStr.Equals(DOPL.秬(wItem.TpStr, 潘(Tx)) & 堡(FormSuper.LenWid(DOPL.諠(wItem.TpStr, 潘(Tx) + 1)))) Then

                                    疇 = True
                                    wItem.TpStr = DOPL.秬(wItem.TpStr, 潘(Tx)) & 堡(FormSuper.LenWid(DOPL.諠(wItem.TpStr, 潘(Tx) + 1)))
                                    wItem.喀()
                                    ' 疇 stays True from before the TpStr write until after 廂.
                                    ' wItem.CpPx must still equal Px after 喀, or
                                    ' WorkFrameException is raised before 煥 and 廂 run.
                                    If wItem.CpPx <> Px Then
                                        Throw New WorkFrameException("79530,KeyDownManager")
                                    End If
                                    煥(wItem, True)
                                    廂(Tx, 灣(1))
                                    疇 = False
                                    wItem.咼()
                                End If
                            End If
                        End If
                    End If
                End If
                ' Enter-type keys set direction 1 and 癶 True. wText30Deb then decides whether 舷
                ' runs and what is returned, and it starts True only when BodyN and EBodyN are
                ' both 0.
                CursorDirection = 1
                癶 = True
                濛 = True
                If BodyN = 0 _
                AndAlso EBodyN = 0 Then
                    wText30Deb = True
                End If
                If BodyN > 0 Then
                    If 跫() Then
                        Dim wCompsp As Integer = GetDeCompensation()
                        ' When 跫 is true and De exceeds LastDe minus the compensation, the
                        ' direction becomes 4 and 癆(Tx) goes to WorkBool without setting
                        ' wText30Deb. With LastDe 10 and compensation 2, De 9 takes this path and
                        ' De 8 does not.
                        If De > LastDe - wCompsp Then ' 透け上下反応修正1/6
                            CursorDirection = 4
                            WorkBool = 癆(Tx)
                        Else
                            wText30Deb = True
                            ' In the other case wText30Deb is set. If 崗 equals De and 墫(De) is
                            ' false, 崗 is reset to -1 and AdjustScrlCount runs.
                            If 崗 = De Then
                                If Not 墫(De) Then
                                    崗 = -1
                                    AdjustScrlCount()
                                End If
                            End If
                        End If
                    Else
                        wText30Deb = True
                    End If
                End If
                ' The E body repeats the same test with 跣, GetEDeCompensation, LastEDe, 崕, 墟 and
                ' AdjustEScrlCount. Either body can set wText30Deb, and the later one can set
                ' direction 4 again.
                If EBodyN > 0 Then
                    If 跣() Then
                        Dim wECompsp As Integer = GetEDeCompensation()
                        If De > LastEDe - wECompsp Then ' 透け上下反応修正1/6
                            CursorDirection = 4
                            WorkBool = 癆(Tx)
                        Else
                            wText30Deb = True
                            If 崕 = De Then
                                If Not 墟(De) Then
                                    崕 = -1
                                    AdjustEScrlCount()
                                End If
                            End If
                        End If
                    Else
                        wText30Deb = True
                    End If
                End If
                If wText30Deb Then
                    舷(wItem, 呼)
                End If
                ' Returns directly, so this branch never reaches the final wStatus block.
                Return wText30Deb

            ElseIf wKeyCode = Keys.End _
            AndAlso (個 And 1) <> 1 Then
                ' End needs the 1 bit of 個 clear. With the 2 bit set, or in Mode 3, it leaves with
                ' direction 1 and 發 3. Otherwise it moves the caret inside a TextBox, or a
                ' ComboBox accepted by 澁, and beeps for any other control.
                If (個 And 2) = 2 _
                OrElse Mode = 3 Then
                    CursorDirection = 1
                    發 = 3
                    濛 = True
                    wStatus = True
                Else
                    If TypeOf 古 Is TextBox OrElse _
                    (TypeOf 古 Is ComboBox AndAlso 澁(古)) Then
                        Dim wStr2 As String
                        wPos = DOPL.繖(古)
                        wStr = DOPL.諍(古)
                        ' wLen is the length of FormSuper.LeftWid(wStr, wItem.MaxLength). When
                        ' MaxLength is 0, the caret goes to wStr.Length instead.
                        wLen = FormSuper.LeftWid(wStr, wItem.MaxLength).Length
                        If wItem.MaxLength = 0 Then
                            幎(古, wStr.Length)
                            幟(古, 濮)
                        ElseIf wPos = wLen Then
                        ElseIf wItem.嚀 = 1 _
                        AndAlso DOPL.禹(wStr).Length = 0 Then
                            ' For 嚀 = 1 with an empty DOPL.禹 result, the caret goes to wLen when 濮
                            ' is 0, and to wLen - 1 otherwise.
                            If 濮 = 0 Then
                                幎(古, wLen)
                                幟(古, 濮)
                            Else
                                幎(古, wLen - 1)
                                幟(古, 濮)
                            End If
                        Else
                            ' wI walks down from wLen to the last one-character DOPL.諠 slice that
                            ' is non-empty after DOPL.禹 and passes 錮. It ends at 0 if none does.
                            wI = wLen
                            Do While wI > 0
                                wStr2 = DOPL.諠(wStr, wI, 1)
                                If DOPL.禹(wStr2).Length > 0 _
                                AndAlso 錮(wStr2.Chars(0), wItem.KeyInOkClass) _
                                Then
                                    Exit Do
                                End If
                                wI = wI - 1
                            Loop
                            ' Nothing moves when wI already equals wPos. When
                            ' FormSuper.LenWid(DOPL.秬(wStr, wI)) equals MaxLength and 濮 is
                            ' non-zero, the caret goes to wI - 1.
                            If wI = wPos Then
                            ElseIf FormSuper.LenWid(DOPL.秬(wStr, wI)) = wItem.MaxLength _
                            AndAlso 濮 <> 0 Then
                                幎(古, wI - 1)
                                幟(古, 濮)
                            Else
                                ' Otherwise wI steps forward to the first later character that
                                ' passes 錮 or is a space. If wI reaches wLen, the caret goes there
                                ' only when 濮 is 0.
                                Do While wI < wLen
                                    wretcode = DOPL.祓(wStr, wI + 1)
                                    If 錮(wretcode, wItem.KeyInOkClass) _
                                    OrElse wretcode = " "c Then
                                        幎(古, wI)
                                        幟(古, 濮)
                                        Exit Do
                                    End If
                                    wI = wI + 1
                                Loop
                                If wI = wLen Then
                                    If 濮 = 0 Then
                                        幎(古, wI)
                                        幟(古, 濮)
                                    End If
                                End If
                            End If
                        End If
                    Else
                        Beep()
                    End If
                    濛 = True
                End If
            ElseIf wKeyCode = Keys.Home _
            AndAlso (個 And 1) <> 1 Then
                ' Home mirrors End. The 2 bit of 個 or Mode 3 leaves the field with direction 1 and
                ' 發 2 and clears 癶; otherwise the caret moves toward the front.
                If (個 And 2) = 2 OrElse Mode = 3 Then
                    CursorDirection = 1
                    癶 = False
                    發 = 2
                    濛 = True
                    wStatus = True
                Else
                    If TypeOf 古 Is TextBox OrElse _
                    (TypeOf 古 Is ComboBox AndAlso 澁(古)) Then
                        Dim wStr2 As String
                        wPos = DOPL.繖(古)
                        Dim wPos2 As Integer = DOPL.繝(古)
                        wStr = DOPL.諍(古)
                        ' When DOPL.繝 exceeds 2, wPos is advanced by DOPL.繝 - 1, e.g. wPos 3 with
                        ' 4 gives 6.
                        If wPos2 > 2 Then
                            wPos = wPos + (wPos2 - 1)
                        End If
                        ' At wPos 0 nothing happens. For 嚀 = 1 with an empty DOPL.禹(wStr), the
                        ' caret goes to wLen2, or wLen2 - 1 when 濮 is set; wLen2 falls back to
                        ' wStr.Length when MaxLength is 0.
                        If wPos = 0 Then
                        ElseIf wItem.嚀 = 1 _
                        AndAlso DOPL.禹(wStr).Length = 0 Then
                            Dim wLen2 As Integer
                            If wItem.MaxLength = 0 Then
                                wLen2 = wStr.Length
                            Else
                                wLen2 = FormSuper.LeftWid(wStr, wItem.MaxLength).Length
                            End If

                            If 濮 = 0 Then
                                幎(古, wLen2)
                                幟(古, 濮)
                            Else
                                幎(古, wLen2 - 1)
                                幟(古, 濮)
                            End If
                        ElseIf wPos > 0 _
                        AndAlso DOPL.禹(DOPL.秬(wStr, wPos)).Length = 0 Then
                        Else '*09/01/20
                            ' wI counts up from 0 to the first slice that is non-empty after
                            ' DOPL.禹 and either passes 錮 or is a backslash in a 咬 item. The caret
                            ' moves there unless that is wPos. If nothing matches, wI ends at wPos
                            ' + 1 and the caret is set there.
                            wI = 0
                            Do While wI <= wPos
                                wStr2 = DOPL.諠(wStr, wI + 1, 1)
                                If DOPL.禹(wStr2).Length > 0 Then
                                    If 錮(wStr2.Chars(0), wItem.KeyInOkClass) Then
                                        Exit Do
                                    ElseIf wStr2.Equals("\") AndAlso wItem.咬 Then
                                        Exit Do
                                    End If
                                End If
                                wI = wI + 1
                            Loop
                            If wI <> wPos Then
                                幎(古, wI)
                                幟(古, 濮)
                            End If
                        End If
                    Else
                        Beep()
                    End If
                    濛 = True
                End If
            ElseIf wKeyCode = Keys.PageDown AndAlso 個 = 0 Then
                ' PageDown with 個 = 0, when 嶬 is clear: a ListBox under 鐵 with entries has 戝
                ' called with 貔 - 1 and returns. An empty ListBox and every other control fall
                ' through to 貎(False).
                If 嶬 Then

                Else
                    濛 = True
                    If 鐵 Then
                        If (wItem.TypeA = 76) <> (TypeOf 古 Is ListBox) Then
                            Throw New WorkFrameException("75596,KeyDownManager")
                        End If
                        If TypeOf 古 Is ListBox Then
                            Dim wListBox As ListBox = DirectCast(古, ListBox)
                            wItem.喀()
                            If 貔(wListBox) > 0 Then
                                wItem.嚴 = 3
                                戝(wListBox, 貔(wListBox) - 1)
                                Return False
                            End If
                        End If
                    End If

                    貎(False)
                End If
                '20150520 VERSION40 START
            ElseIf wKeyCode = Keys.PageUp AndAlso 個 = 0 Then
                ' PageUp mirrors PageDown, using 戝(wListBox, 0) for a ListBox with entries and
                ' 貍(False) otherwise.
                If 嶬 Then

                Else
                    濛 = True
                    If 鐵 Then
                        If (wItem.TypeA = 76) <> (TypeOf 古 Is ListBox) Then '*2014/04/21
                            Throw New WorkFrameException("75598,KeyDownManager")
                        End If
                        If TypeOf 古 Is ListBox Then
                            Dim wListBox As ListBox = DirectCast(古, ListBox)
                            wItem.喀() '*2014/04/21
                            If 貔(wListBox) > 0 Then
                                wItem.嚴 = 3
                                戝(wListBox, 0)
                                Return False
                            End If
                        End If
                    End If
                    貍(False)
                End If
                '20150520 VERSION40 END
            ElseIf wKeyCode = Keys.ProcessKey Then
                ' Keys.ProcessKey only sets EditText, so wStatus stays False.
                EditText = True
            ElseIf wKeyCode = Keys.Delete AndAlso 個 <= 2 Then
                ' Delete with 個 up to 2 is swallowed by a CheckBox. After that 濛 is set, and Mode
                ' 3 ends the branch.
                If TypeOf 古 Is CheckBox Then 'VERSION27
                    濛 = True
                    Return False
                End If
                Dim value As Object
                Dim edFlg As Boolean
                ' beforeStr holds TpStr before editing. It later decides whether 喀 runs and
                ' whether the 鍮 path returns early.
                Dim beforeStr As String = wItem.TpStr ' 2005/01/18
                Dim delFlg As Boolean = False
                濛 = True
                If Mode = 3 Then
                    Return False
                End If

                If TypeOf 古 Is TextBoxBase AndAlso 滷(古) Then
                    濛 = True
                    Return False
                End If
                wLen = DOPL.諍(古).Length
                Dim wPos2 As Integer
                wPos2 = DOPL.繝(古)
                ' No edit is made for KeyInOkClass 45, TypeA 73 or 75, TypeA 76 under 鐵, or unless
                ' both 啖 and 啜 are set.
                If wItem.KeyInOkClass = 45 Then
                    Return False
                ElseIf wItem.TypeA = 73 OrElse wItem.TypeA = 75 Then
                    Return False
                ElseIf 鐵 AndAlso wItem.TypeA = 76 Then
                    Return False
                ElseIf Not (wItem.啖 AndAlso wItem.啜) Then
                    Return False
                    'v20.11
                ElseIf wItem.嚊 Then
                    ' For a 嚊 item, Delete is allowed only when 錮 accepts a space. The
                    ' DOPL.禀(wStr, wPos + 1) part is replaced by 堡 of its width. wPos then moves
                    ' past the next position to the first later character that 錮 accepts, stopping
                    ' at wStr.Length - 濮.
                    If 錮(" "c, wItem.KeyInOkClass) Then

                        wStr = DOPL.秬(wStr, wPos) & 堡(FormSuper.LenWid(DOPL.禀(wStr, wPos + 1))) & DOPL.諠(wStr, wPos + 2)
                        wLen = wStr.Length - 濮
                        wPos = wPos + 1
                        Do While wPos < wLen
                            wretcode = DOPL.祓(wStr, wPos + 1)
                            If 錮(wretcode, wItem.KeyInOkClass) Then
                                Exit Do
                            End If
                            wPos = wPos + 1
                        Loop
                    Else
                        Return False
                    End If
                ElseIf wPos2 = wLen _
                AndAlso wLen <> 0 Then
                    wStr = 堡(wItem.MaxLength)
                    If wItem.嚀 = 1 Then
                        wPos = wItem.MaxLength
                    End If
                ElseIf wItem.MaxLength = 0 AndAlso Not 鍮 Then
                    ' With MaxLength 0 and 鍮 clear, wStr is rebuilt from DOPL.秬(wStr, wPos) and
                    ' DOPL.諠(wStr, wPos + 2), skipping position wPos + 1 with no 堡 padding.
                    wStr = DOPL.秬(wStr, wPos) & DOPL.諠(wStr, wPos + 2)
                ElseIf wItem.嚀 = 0 Then

                    ' For 嚀 = 0, the text is rebuilt around wPos with 堡 padding after it. When 鍮
                    ' applies, or 孀 with 嚆 5 or 6, and DOPL.繝 exceeds 1, DOPL.繝 positions are
                    ' skipped and padded together; otherwise one position is. If neither inner
                    ' case applies, wStr is unchanged.
                    If Not 孀 AndAlso Not 鍮 Then
                        wStr = DOPL.秬(wStr, wPos) & DOPL.諠(wStr, wPos + 2) & 堡(FormSuper.LenWid(DOPL.禀(DOPL.諍(古), wPos + 1)))
                    Else
                        If wPos2 > 1 _
                        AndAlso (鍮 OrElse (wItem.嚆 = 6 OrElse wItem.嚆 = 5) AndAlso 孀) Then
                            wStr = DOPL.秬(wStr, wPos) & DOPL.諠(wStr, wPos + wPos2 + 1) & 堡(FormSuper.LenWid(DOPL.諠(DOPL.諍(古), wPos + 1, wPos2)))
                        ElseIf wStr.Length >= wPos + 1 _
                        Then
                            wStr = DOPL.秬(wStr, wPos) & DOPL.諠(wStr, wPos + 2) & 堡(FormSuper.LenWid(DOPL.禀(DOPL.諍(古), wPos + 1)))
                        End If
                    End If
                    ' For a 咬 item the rebuilt text is parsed with 踵. A zero result empties wStr:
                    ' WrpInteger is checked when 咥 is set, WrpDecimal otherwise. A Nothing result
                    ' leaves wStr as is.
                    If wItem.咬 Then

                        Dim wSvalue As Object
                        wSvalue = wItem.踵(wStr)
                        wItem.咆 = wItem.咐

                        If wItem.咥 Then
                            If wSvalue Is Nothing Then
                            ElseIf DirectCast(wSvalue, WrpInteger).intValue = 0 Then
                                wStr = String.Empty
                            End If
                        Else
                            If wSvalue Is Nothing Then
                            ElseIf DirectCast(wSvalue, WrpDecimal).equals(WrpDecimal.valueOf(0D)) Then
                                wStr = String.Empty
                            End If
                        End If
                    End If
                Else
                    ' For the remaining 嚀 values, wCtx2 is the position edited. With DOPL.繝 = 0 in
                    ' a 咬 item, it moves back one and sets delFlg, unless OptNoCursorLookahead is
                    ' set.
                    wCtx2 = wPos
                    If wPos2 = 0 AndAlso wItem.嚀 = 1 AndAlso wItem.咬 AndAlso wPos > 0 Then
                        If OptNoCursorLookahead Then
                        Else
                            wCtx2 = wPos - 1
                            delFlg = True
                        End If
                    End If
                    ' With OptNoCursorLookahead, a comma at wCtx2 + 1 in a 咬 item shifts both
                    ' wCtx2 and wPos one place on.
                    If OptNoCursorLookahead AndAlso DOPL.祓(wStr, wCtx2 + 1) = ","c AndAlso wItem.咬 Then
                        wCtx2 = wCtx2 + 1
                        wPos = wPos + 1
                    End If

                    ' When DOPL.祓(wStr, wCtx2 + 1) is a period and 咸 is set, the text without it
                    ' is parsed and formatted by 蹂. If its DOPL.禹 length exceeds MaxLength, or
                    ' exceeds MaxLength - 1 when 嚆 is 14 and DOPL.秕 finds no '-', the key beeps
                    ' and nothing changes.
                    If DOPL.祓(wStr, wCtx2 + 1) = "."c AndAlso wItem.咸 Then
                        Dim svalue As Object = wItem.踵(DOPL.秬(wStr, wCtx2) & DOPL.諠(wStr, wCtx2 + 2))
                        Dim tmpLen As Integer = DOPL.禹(wItem.蹂(svalue, CInt(wItem.咐), True)).Length
                        If tmpLen > wItem.MaxLength OrElse (tmpLen > wItem.MaxLength - 1 AndAlso wItem.嚆 = 14 AndAlso DOPL.秕(wStr, "-") = 0) Then
                            Beep()
                            Return False
                        End If
                    End If

                    ' Here the 堡 padding goes in front of the text rather than after it as in the
                    ' 嚀 = 0 branch. The multi-position form again needs 鍮, or 孀 with 嚆 5 or 6,
                    ' together with DOPL.繝 above 1.
                    If 鍮 = False AndAlso 孀 = False Then
                        wStr = 堡(FormSuper.LenWid(DOPL.禀(DOPL.諍(古), wCtx2 + 1))) & DOPL.秬(wStr, wCtx2) & DOPL.諠(wStr, wCtx2 + 2)
                    ElseIf (孀 AndAlso wPos2 > 1 AndAlso (wItem.嚆 = 6 OrElse wItem.嚆 = 5)) _
                    OrElse (鍮 AndAlso wPos2 > 1) Then
                        wStr = 堡(FormSuper.LenWid(DOPL.諠(DOPL.諍(古), wCtx2 + 1, wPos2))) & DOPL.秬(wStr, wCtx2) & DOPL.諠(wStr, wCtx2 + wPos2 + 1)
                    ElseIf wStr.Length >= wCtx2 + 1 _
                    OrElse 鍮 AndAlso wStr.Length >= wPos Then
                        wStr = 堡(FormSuper.LenWid(DOPL.禀(DOPL.諍(古), wCtx2 + 1))) & DOPL.秬(wStr, wCtx2) & DOPL.諠(wStr, wCtx2 + 2)
                    End If
                    ' For a 咬 item, Nothing from 踵 sends wPos to wLen, the control text length
                    ' read above. A zero value empties wStr and also sends wPos to wLen, unless 娶
                    ' is set.
                    If wItem.咬 Then
                        Dim wSvalue As Object
                        wSvalue = wItem.踵(wStr)
                        If wItem.咥 Then
                            If wSvalue Is Nothing Then
                                wPos = wLen
                            Else
                                If 娶 Then
                                ElseIf DirectCast(wSvalue, WrpInteger).intValue = 0 Then
                                    wStr = String.Empty
                                    wPos = wLen
                                End If
                            End If
                        Else
                            If wSvalue Is Nothing Then
                                wPos = wLen
                            Else
                                If 娶 Then
                                ElseIf DirectCast(wSvalue, WrpDecimal).equals(WrpDecimal.valueOf(0D)) Then
                                    wStr = String.Empty
                                    wPos = wLen
                                End If
                            End If
                        End If
                    End If
                End If
                ' Every Delete path that gets here reparses wStr with 踵, copies 咐 into 咆, and
                ' formats TpStr through 蹂 before 鑼 writes it to 古 with 疇 set.
                value = wItem.踵(wStr)
                wItem.咆 = wItem.咐
                wItem.TpStr = wItem.蹂(value, CInt(wItem.咆), False, 0, wStr)
                疇 = True
                鑼(古, wItem.TpStr)

                ' Under 鍮, an unchanged TpStr clears 疇 and returns False before the caret is
                ' touched.
                If 鍮 Then
                    If beforeStr.Equals(wItem.TpStr) Then '2006/08/01
                        疇 = False
                        Return False
                    End If
                    If wItem.嚀 = 1 _
                    AndAlso 濮 = 0 Then

                        ' With 嚀 = 1 and 濮 = 0, wPos moves on by DOPL.繝. It gains one more when
                        ' wPos2 is 0 and neither delFlg nor 娶 is set. It is passed through
                        ' AdjustCursorPosition when wPos2 is positive, then skips to the next
                        ' non-space character that passes 錮. Reaching the end sets wPos to the
                        ' length and clears 濮.
                        wPos = wPos + wPos2

                        If 娶 Then
                        ElseIf Not delFlg AndAlso wPos2 = 0 Then
                            wPos = wPos + 1
                        End If

                        If wPos2 > 0 _
                        Then
                            wPos = AdjustCursorPosition(wItem.TpStr, wPos)
                        End If

                        wLen = wItem.TpStr.Length
                        Do While wPos < wLen
                            wretcode = DOPL.祓(wItem.TpStr, wPos + 1)
                            If wretcode <> " "c _
                            AndAlso 錮(wretcode, wItem.KeyInOkClass) Then
                                Exit Do
                            End If
                            wPos = wPos + 1
                        Loop
                        If wPos >= wLen Then
                            wPos = wLen
                            濮 = 0
                        End If
                    End If
                End If
                幎(古, wPos)

                edFlg = False
                ' Under 嫐 the caret goes through 幟. Otherwise 囎 is called with True when SelValid
                ' holds, or 鐓 with 嚀 = 0, and 嚊 is not set; in every other case it is called with
                ' False.
                If 嫐 Then
                    幟(古, 濮)
                Else
                    If (SelValid OrElse Not edFlg AndAlso 鐓 AndAlso wItem.嚀 = 0) _
                    AndAlso Not wItem.嚊 Then
                        wItem.囎(古, True)
                    Else
                        wItem.囎(古, False)
                    End If
                End If
                '********追加2002/03/12
                疇 = False '*****GotFocusの処理順が入れ変わった時
                ' 疇 is cleared before 咼 runs. 喀 runs only when TpStr differs from beforeStr.
                wItem.咼()
                If Not beforeStr.Equals(wItem.TpStr) Then '2005/01/18
                    wItem.喀()
                End If
                DOPL.纈(古, 灣(1))

                ' TypeA 67, 73, 75 and 86 also get DOPL.續 with 巒 after the edit.
                Select Case wItem.TypeA
                    Case 67, 73, 75, 86
                        DOPL.續(古, 巒)
                End Select
            ElseIf wKeyCode = Keys.Insert Then
                ' Insert is ignored for TypeA 73, 75 and 76, in Mode 3, and for KeyInOkClass 49. A
                ' 嚊 item just sets 濮 to 1 and returns.
                If wItem.TypeA = 73 OrElse wItem.TypeA = 76 OrElse wItem.TypeA = 75 Then
                    Return False
                End If
                If Mode = 3 Then
                    Return False
                End If
                If wItem.KeyInOkClass = 49 Then
                    Return False
                ElseIf wItem.嚊 Then
                    濮 = 1
                    Return False
                End If

                wLen = wStr.Length
                ' Otherwise 濮 toggles between 0 and 1. Turning it on with 嚀 = 1 moves the caret to
                ' wPos - 1, with 0 staying 0. With other 嚀 values it turns straight back off when
                ' wPos equals the text length. A negative wPos, or one past the end, raises
                ' WorkFrameException.
                If 濮 = 0 Then
                    濮 = 1
                    If wItem.嚀 = 1 Then
                        If wPos < 0 Then
                            Throw New WorkFrameException("79540,KeyDownManager")
                        ElseIf wPos = 0 Then
                            幎(古, 0)
                        Else
                            幎(古, wPos - 1)
                        End If
                    Else
                        If wPos > wLen Then
                            Throw New WorkFrameException("79550,KeyDownManager")
                        ElseIf wPos = wLen Then
                            濮 = 0
                        End If
                    End If
                Else
                    濮 = 0
                    ' Turning 濮 off with 嚀 = 1 moves the caret forward by DOPL.繝, e.g. wPos 3 with
                    ' 2 gives 5.
                    If wItem.嚀 = 1 Then
                        Dim wPos2 As Integer
                        wPos2 = wPos + DOPL.繝(古)
                        幎(古, wPos2)
                    End If
                End If
                幟(古, 濮)
            ElseIf 嫐 AndAlso OptBit19 AndAlso wKeyCode = Keys.F4 Then
                ' F4 under 嫐 and OptBit19 beeps and returns False as soon as one of ButtonSList,
                ' ButtonSListToolStrip or ButtonSListPicture is present and fails its check. If
                ' all pass, nothing else is done here.
                If Not ButtonSList Is Nothing Then
                    If DOPL.繿(ButtonSList) = False Then
                        Beep()
                        Return False
                    End If
                End If
                If Not ButtonSListToolStrip Is Nothing Then
                    If 潸(ButtonSListToolStrip) = False Then
                        Beep()
                        Return False
                    End If
                End If
                If Not ButtonSListPicture Is Nothing Then
                    If DOPL.繿(ButtonSListPicture) = False Then
                        Beep()
                        Return False
                    End If
                End If
            ElseIf (wKeyCode >= Keys.F1 AndAlso wKeyCode <= Keys.F12) OrElse (嫐 AndAlso wKeyCode = Keys.F13) Then
                ' For F1 to F12, and F13 under 嫐, PxDe and PxEDe are set from BodyV and EBodyV
                ' times De before 鉚 and 嵶(109) run, e.g. BodyV 3 and De 4 give 12.
                PxDe = BodyV * De
                PxEDe = EBodyV * De
                鉚(wKeyCode, 個)
                '*Version9 2/5
                嵶(109)
                ' F10 also sets 濛, but only when 個 is 0, 1 or 3.
                If wKeyCode = Keys.F10 Then
                    If 個 = 0 OrElse 個 = 1 OrElse 個 = 3 Then
                        濛 = True
                    End If
                End If
            Else
                ' Any other key sets 濛 only for TypeA 73.
                If wItem.TypeA = 73 Then
                    濛 = True
                End If
            End If
        End If

        ' Only branches that set wStatus act here. With StatusC 1, 舷 runs and True is returned;
        ' otherwise 癡(True) is stored in WorkBool and False is returned.
        If wStatus Then
            If wItem.StatusC = 1 Then
                舷(wItem, 呼)
                Return True
            Else
                WorkBool = 癡(True)
            End If
        End If
        Return False
    End Function

End Class
