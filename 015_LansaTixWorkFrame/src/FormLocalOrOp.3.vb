' Runs the execute step and the row operations of a form that works in numbered modes. mw
' dispatches on Mode, and each mode reads one character of za through DOPL.祕 to choose where its
' action code comes from. "C" (only with RunOptionLocalPiece) sends a numbered request through 謖
' or 謚 and reads 峅, 崋 or 岼; "L" runs a local hook bracketed by nz, k1 and 疉; any other character
' takes a default. The action code picks a helper: 蛔 and 蛬 put the target mode in 寶, ask their own
' hook, call SetMode and finish with 瀉, 寶 = 0 and kj, while 権 and 蛞 serve Modes 2 and 3. The other
' methods change row De in two parallel row sets, chosen by 跫 and 跣, and keep the markers 崗/崕, the
' counts LastDe/LastEDe and the undo fields in step.
Imports System.Runtime.Serialization.Formatters.Soap
Imports LansaTix.Controls.ComDiag


Partial Public MustInherit Class FormLocalOrOp
    Inherits FormPlatform

    ''' <summary>
    ''' Returns -2 when CompleteCheck fails and 0 when a 譽 message stops the step. It returns 1 when
    ''' the action code is 0 or Mode is outside 1 to 4. Otherwise it returns the value of the helper
    ''' chosen for the action code. Mode 3 is handed wholly to 蛞 and skips CompleteCheck.
    ''' </summary>
    Protected Overrides Function mw() As Integer
        痣 = True
        ' Taken before the current item is completed, so the Mode 4 comparison further down sees
        ' control 0 as it was on entry. It stays empty when ControlsC is 0.
        Dim pvtstr As String = String.Empty
        If ControlsC > 0 Then
            pvtstr = ComLib.蕘(濂(0))
        End If

        If Me.IsCurrentItemIncomplete() Then
            Me.MakeCurrentItemComplete()
        End If

        If Not 嫦 Then
            趾()
        End If

        If Me.Mode = 3 Then
            痣 = False
            Return 蛞()
        End If

        'Complete Check
        If DirectCast(CObj(Me), FormBase).CompleteCheck(False) > 0 Then
            痣 = False
            ' A positive CompleteCheck result is the only way this method itself produces -2. The
            ' lost-focus flag is raised on this path, as on the other early exits.
            NeglectLostFocusCheck22 = True
            Return -2
        End If

        ' rtn keeps 1 when Mode is not 1, 2 or 4, and also when a chosen case does not assign it.
        Dim rtn As Integer = 1
        Dim f As Integer

        If Me.Mode = 1 Then

            蛄()

            ' A True answer from 譽 stops the step with 0 before any source is asked. Mode 2 uses
            ' the key "SelectE" and Mode 4 uses "Update"/"Update2" in the same way.
            If 譽("Append") Then
                NeglectLostFocusCheck22 = True
                痣 = False
                Return 0
            End If

            ' za position 6 chooses the source of the action code f. "C" sends request 100 and
            ' reads 峅, "L" runs local hook 107 (gf), and any other character gives 5, which falls
            ' into Case Else.
            Dim gc As Char = DOPL.祕(za, 6)
            If RunOptionLocalPiece AndAlso gc = "C"c Then
                謖(100)
                f = 峅
            ElseIf gc = "L"c Then
                疂 = 疔
                ' Every local hook follows the same pattern: 疂 takes 疔, nz opens the numbered
                ' hook, k1 receives any exception and 疉 runs after the Try block. Here a failure
                ' yields 0, which ends the step with 1.
                Try
                    nz(107)
                    f = gf()
                Catch ex As Exception
                    k1(107, ex)
                    f = 0
                End Try
                疉(107)
            Else
                f = 5
            End If

            NeglectLostFocusCheck22 = True

            ServerCheck = 1000
            ' Codes 1000 to 1005 carry a flag: they are reduced by 1000 and ServerCheck stays
            ' 1000; any other code sets ServerCheck to 0. For example f = 1002 becomes 2 with
            ' ServerCheck 1000, while f = 2 gives ServerCheck 0. The helpers receive ServerCheck
            ' as cmx, and 1000 makes them redraw with DspHdTl.
            If f >= ServerCheck AndAlso f <= ServerCheck + 5 Then f = f - ServerCheck Else ServerCheck = 0
            ' An action code of 0 means nothing to do, and the step still reports success with 1.
            If f = 0 Then
                痣 = False
                Return 1
            End If
            ' The offsets are refreshed for the current row before any helper runs. For example,
            ' BodyV 4 and De 3 give PxDe 12.
            PxDe = BodyV * De
            PxEDe = EBodyV * De

            遣()
            ' Code 2 splits on AppType: "U" and "EU" go to 蛬 (target mode 4) and every other type
            ' goes to 蛔 (target mode 3). Codes 3 and 4 force one helper or the other. Code 55
            ' passes True as 跂's second argument, and any other code passes False.
            Select Case f
                Case 1
                    rtn = 軒(1, False, False)
                Case 2
                    If AppType.Equals("U") OrElse AppType.Equals("EU") Then
                        rtn = 蛬(1, ServerCheck, False)
                    Else
                        rtn = 蛔(1, ServerCheck, False)
                    End If
                Case 3
                    rtn = 蛔(1, ServerCheck, False)
                Case 4
                    rtn = 蛬(1, ServerCheck, False)
                Case 55
                    跂(False, True)
                    rtn = 1
                Case Else
                    跂(False, False)
                    rtn = 1
            End Select
        ElseIf Me.Mode = 2 Then
            If 譽("SelectE") Then
                NeglectLostFocusCheck22 = True
                痣 = False
                Return 0
            End If

            ' Mode 2 reads za position 24 and hook 125 (gv). Unlike Mode 1, both the error path
            ' and the default give 2, so a failed or absent hook still routes to 蛬 or 蛔 by
            ' AppType.
            Dim gc As Char = DOPL.祕(za, 24)
            If RunOptionLocalPiece AndAlso gc = "C"c Then
                謖(1800)
                f = 峅
            ElseIf gc = "L"c Then
                疂 = 疔
                Try
                    nz(125)
                    f = gv()
                Catch ex As Exception
                    k1(125, ex)
                    f = 2
                End Try
                疉(125)
            Else
                f = 2
            End If
            NeglectLostFocusCheck22 = True
            ServerCheck = 1000
            If f >= ServerCheck AndAlso f <= ServerCheck + 5 Then f = f - ServerCheck Else ServerCheck = 0
            If f = 0 Then
                痣 = False
                Return 1
            End If
            PxDe = BodyV * De
            PxEDe = EBodyV * De

            遣()
            ' Code 1 goes to 権, which stays in Mode 2. Code 15 calls 鍵 with True, and any unlisted
            ' code calls it with False.
            Select Case f
                Case 1
                    rtn = 権(2, ServerCheck, False)
                Case 2
                    If AppType.Equals("U") OrElse AppType.Equals("EU") Then
                        rtn = 蛬(2, ServerCheck, False)
                    Else
                        rtn = 蛔(2, ServerCheck, False)
                    End If
                Case 3
                    rtn = 蛔(2, ServerCheck, False)
                Case 4
                    rtn = 蛬(2, ServerCheck, False)
                Case 15
                    rtn = 鍵(2, True)
                Case Else
                    rtn = 鍵(2, False)
            End Select
        ElseIf Me.Mode = 4 Then

            蛄()

            ' The message key depends on InitValStatus: "Update" when it differs from the current
            ' Mode and "Update2" when it matches.
            If Me.InitValStatus <> Me.Mode Then
                If 譽("Update") Then
                    NeglectLostFocusCheck22 = True
                    痣 = False
                    Return 0
                End If
            Else
                If 譽("Update2") Then
                    NeglectLostFocusCheck22 = True
                    痣 = False
                    Return 0
                End If
            End If

            ' za position 4 chooses the Mode 4 source. "C" has a narrower sub-path, tested next,
            ' and a general path that uses request 2000.
            Dim c4 As Char = DOPL.祕(za, 4)

            If RunOptionLocalPiece AndAlso c4 = "C"c Then
                Dim c5 As Char = DOPL.祕(za, 5)
                Dim cE As Char = DOPL.祕(za, 14)

                Dim cb10 As Char = DOPL.祕(zb, 10)
                Dim c13 As Char = DOPL.祕(za, 13)
                Dim cb13 As Char = DOPL.祕(zb, 13)

                ' The sub-path needs 嫩, these exact characters at za positions 5, 14 and 13 and zb
                ' positions 10 and 13, and 寶 = 0. 寶 = 0 is the value every helper restores after a
                ' mode switch.
                If 嫩 AndAlso _
                    c5 = "C"c AndAlso cE = "-"c AndAlso cb10 = "-"c AndAlso _
                    c13 <> "L"c AndAlso cb13 <> "L"c AndAlso _
                    Me.Mode = 4 AndAlso _
                    寶 = 0 Then

                    謖(4800)

                    ' After request 4800, result 105 takes the action code from 峅 as the other
                    ' paths do. Other results first write the form state through DOPL, unless
                    ' SilentBatch is set; a failure there is only passed to 碪. Then 106 or 214 end
                    ' the step here without reaching the Select below.
                    If 崋 = 105 Then
                        f = 峅
                    Else
                        If Not Me.SilentBatch Then
                            Try
                                DOPL.誄(DOPL.繚(myForm))
                            Catch ex As Exception
                                DOPL.碪(ex.ToString())
                            End Try
                        End If
                        ' Result 106 runs the standard cleanup and reports 0.
                        If 崋 = 106 Then
                            瀉()
                            寶 = 0
                            kj()
                            NeglectLostFocusCheck22 = True
                            痣 = False
                            Return 0
                        ElseIf 崋 = 214 Then
                            寶 = 1
                            If Me.Mode <> 1 Then
                                痣 = False
                                Throw New WorkFrameException("74897,mw")
                            End If
                            屮(False, False, False, False)

                            瀉()
                            寶 = 0
                            kj()
                            If Me.Mode = 1 Then
                                濱()
                            End If
                            NeglectLostFocusCheck22 = True
                            痣 = False
                            Return 1
                        Else
                            痣 = False
                            ' Any 崋 other than 105, 106 or 214 throws 74898 after 痣 is cleared.
                            Throw New WorkFrameException("74898,mw")
                        End If
                    End If

                Else
                    謖(2000)
                    ' When the sub-path conditions fail, request 2000 is sent and f comes from 峅.
                    f = 峅
                End If
            ElseIf c4 = "L"c Then
                疂 = 疔
                ' Local hook 105 (gy). A failure gives 0, as does any character other than "C" or
                ' "L", so Mode 4 does nothing unless a source supplies a code.
                Try
                    nz(105)

                    f = gy()
                Catch ex As Exception
                    k1(105, ex)
                    f = 0
                End Try
                疉(105)
            Else
                f = 0
            End If

            NeglectLostFocusCheck22 = True

            ServerCheck = 1000
            If f >= ServerCheck AndAlso f <= ServerCheck + 5 Then f = f - ServerCheck Else ServerCheck = 0
            If f = 0 Then
                痣 = False
                Return 1
            End If
            PxDe = BodyV * De
            PxEDe = EBodyV * De

            遣()
            ' In Mode 4, code 2 with AppType "U"/"EU" stays in the current mode and calls 幻(True)
            ' only when ServerCheck is 0. With ServerCheck 1000, rtn keeps its initial 1.
            Select Case f
                Case 1
                    rtn = 軒(4, False, False)
                Case 2
                    If AppType.Equals("U") OrElse AppType.Equals("EU") Then
                        If ServerCheck = 0 Then
                            rtn = 幻(True)
                        End If
                    Else
                        rtn = 蛔(4, ServerCheck, False)
                    End If
                Case 3
                    rtn = 蛔(4, ServerCheck, False)
                Case 4, 5
                    ' Codes 4 and 5 take the per-item path only when control 0's captured text
                    ' equals this literal and RunOptionSpecSubID is "sgk". Otherwise code 4 calls
                    ' 幻(True) when ServerCheck is 0, and code 5 goes to 鍵(4, False).
                    If pvtstr.Equals("確認指示区分") AndAlso RunOptionSpecSubID.Equals("sgk") Then

                        ' Each of the PrpC items receives a new 啝 value and is then checked by 啜
                        ' and passed to 踝. 啝 comes from the matching RepItem, unless ServerCheck
                        ' is -1, in which case fixed masks are applied instead.
                        For PR As Integer = 0 To PrpC - 1
                            Dim itm As ItemBase = nb(PR)

                            ' GetQxFromPx converts the item index PR into the index that getRI
                            ' takes.
                            Dim repi As RepItem = getRI(GetQxFromPx(PR))


                            If ServerCheck = -1 AndAlso f = 4 Then
                                If PR = 0 Then
                                    itm.啝 = &HF3
                                Else
                                    itm.啝 = itm.啝 And &H55
                                End If
                            ElseIf ServerCheck = -1 AndAlso f = 5 Then
                                itm.啝 = itm.啝 And &H55
                            Else
                                ' \ is integer division, so this keeps the high byte of 呰. For
                                ' example, 呰 = &H1234 gives 啝 = &H12.
                                itm.啝 = repi.呰 \ 256
                            End If

                            ' An item rejected by 啜 ends the loop with 74899. Items handled
                            ' earlier keep their new 啝 and have already been through 踝.
                            If Not itm.啜() Then
                                痣 = False
                                Throw New WorkFrameException("74899,mw")
                            End If

                            itm.踝()
                        Next

                    Else

                        If f = 4 Then
                            If ServerCheck = 0 Then
                                rtn = 幻(True)
                            End If

                            If 孀 Then
                                'Nothing
                            ElseIf f = 104 Then
                                If ServerCheck = 0 Then rtn = 弦()
                            End If
                        Else
                            rtn = 鍵(4, False)
                        End If
                    End If
                Case Else
                    ' Codes outside 1 to 5 go to 鍵 with Mode 4.
                    rtn = 鍵(4, False)
            End Select
        End If

        痣 = False
        ' The result is the chosen helper's value, or 1 when the case taken did not assign rtn.
        Return rtn
    End Function

    ''' <summary>
    ''' Switches to mode 3 after asking za position 3. It returns 0 when the switch is declined or
    ''' SetMode does not take effect. "C" results 120 and 213 give 3 or 1, depending on 疔. Otherwise
    ''' cmx decides: 1000 redraws with DspHdTl and gives 1, -1 returns 幻(False), 0 returns 弦(), and
    ''' any other value gives 0.
    ''' </summary>
    Private Function 蛔(ByVal Modeo As Integer, ByVal cmx As Integer, ByVal UpdateFlag As Boolean) As Integer
        Dim BreakOk As Boolean
        Dim rtn As Integer

        ' With UpdateFlag set, an "Indicate" message can veto the switch. This needs Mode other
        ' than 2, InitValStatus different from Mode, cmx other than 1000 and no switch in
        ' progress. 譽 is tested last, so the message is shown only when every other condition
        ' holds.
        If UpdateFlag AndAlso Me.Mode <> 2 AndAlso Me.InitValStatus <> Me.Mode AndAlso _
        cmx <> 1000 AndAlso 寶 = 0 AndAlso 譽("Indicate") Then
            Return 0
        End If

        寶 = 3

        Dim c3 As Char = DOPL.祕(za, 3)

        If RunOptionLocalPiece AndAlso c3 = "C"c Then
            謚(1000, cmx <> 0)
            If 崋 = 104 Then
                BreakOk = 岼
            ElseIf 崋 = 120 Then
                ' Result 120 completes the switch here. 疔 is saved before the redraw calls; a
                ' saved value other than -1 is put back and reported as 3, and a saved -1 gives 1.
                Dim Backupovx As Integer = 疔
                If 譽("Current") Then
                    AdjustScrlDsp()
                    娚()
                Else
                    跂(痞, False)
                End If
                瀉()
                寶 = 0
                kj()
                濱()
                If Backupovx <> -1 Then
                    疔 = Backupovx
                    Return 3
                Else
                    Return 1
                End If
            ElseIf 崋 = 213 Then
                ' Result 213 also completes the switch here, but it tests 疔 after the cleanup
                ' instead of a saved copy.
                AdjustScrlDsp(False)
                娚()
                瀉()
                寶 = 0
                kj()
                濱()
                If 疔 <> -1 Then
                    Return 3
                Else
                    Return 1
                End If
            Else
                ' Any other result code throws 17820 and leaves 寶 at 3.
                Throw New WorkFrameException("17820,IndicateManager")
            End If
        ElseIf c3 = "L"c Then
            疂 = 疔
            Try
                nz(104)
                ' Local hook 104 (gn). An exception counts as permission, and so does a za
                ' character other than "C" or "L".
                BreakOk = gn()
            Catch ex As Exception
                k1(104, ex)
                BreakOk = True
            End Try
            疉(104)
        Else
            BreakOk = True
        End If

        If BreakOk Then
            ' SetMode may not take effect, so Mode is read again. If the switch did not happen,
            ' the caller's mode Modeo is restored and the result is 0.
            SetMode(寶)
            If Me.Mode = 寶 Then
                If cmx = 1000 Then
                    DspHdTl(False, False)
                    rtn = 1
                ElseIf cmx = -1 Then
                    rtn = 幻(False)
                ElseIf cmx = 0 Then
                    rtn = 弦()
                Else
                    rtn = 0
                End If
                娚()
            Else
                SetMode(Modeo)
                rtn = 0
            End If
        Else
            SetMode(Modeo)
            rtn = 0
        End If

        瀉()
        寶 = 0
        ' The cleanup sequence 瀉, 寶 = 0, kj, 濱 runs on every path that gets here. The early
        ' returns for 120 and 213 repeat it themselves.
        kj()
        濱()

        Return rtn
    End Function

    ''' <summary>
    ''' Handles Mode 3 for mw and returns its result directly. The code q comes from za position 23:
    ''' "C" uses request 1100, "L" uses hook 124 (gp) with 15 on error, and with neither character
    ''' the flag 鑢 chooses 3 over 0.
    ''' </summary>
    Private Function 蛞() As Integer
        Dim q As Integer
        Dim rtn As Integer

        Dim h As Char = DOPL.祕(za, 23)
        If RunOptionLocalPiece AndAlso h = "C"c Then
            謖(1100)
            q = 峅
        ElseIf h = "L"c Then
            疂 = 疔
            Try
                nz(124)
                q = gp()
            Catch ex As Exception
                k1(124, ex)
                q = 15
            End Try
            疉(124)
        ElseIf 鑢 Then
            q = 3
        Else
            q = 0
        End If

        ' q = 0 returns 0. q = 1 turns a nonzero result of 軒 into 1 and zero into -1. q = 2 goes
        ' to 蛬 for "U"/"EU" and otherwise stores 幻(True) in 閼 and returns 1, as q = 3 always does.
        ' Any other code, including the error value 15, goes to 鍵(3, False).
        Select Case q
            Case 0
                rtn = 0
            Case 1
                If 軒(3, False, True) <> 0 Then
                    rtn = 1
                Else
                    rtn = -1
                End If
            Case 2
                If AppType.Equals("U") OrElse AppType.Equals("EU") Then
                    rtn = 蛬(3, 0, False)
                Else
                    閼 = 幻(True)
                    rtn = 1
                End If
            Case 3
                閼 = 幻(True)
                rtn = 1
            Case 4
                rtn = 蛬(3, 0, False)
            Case Else
                rtn = 鍵(3, False)
        End Select

        Return rtn
    End Function

    ''' <summary>
    ''' A mode-3 switch that returns nothing and does nothing unless 鈩 is set. It asks za position 3
    ''' (request 4900 or hook 104), keeps mode 3 when permitted and SetMode takes effect, otherwise
    ''' falls back to MahDo, and always runs the cleanup afterwards.
    ''' </summary>
    Private Sub 蛩(ByVal MahDo As Integer)
        If Not 鈩 Then
            Exit Sub
        End If

        寶 = 3

        Dim Gedung As Char = DOPL.祕(za, 3)

        Dim backupok As Boolean
        If RunOptionLocalPiece AndAlso Gedung = "C"c Then
            謖(4900)
            backupok = 岼
        ElseIf Gedung = "L"c Then
            疂 = 疔
            Try
                nz(104)
                backupok = gn()
            Catch ex As Exception
                k1(104, ex)
                backupok = True
            End Try
            疉(104)
        Else
            backupok = True
        End If

        If backupok Then
            SetMode(寶)
            If Me.Mode <> 寶 Then
                SetMode(MahDo)
            End If
        Else
            SetMode(MahDo)
        End If

        瀉()
        寶 = 0
        kj()

        濱()
    End Sub

    ''' <summary>
    ''' Counterpart of 蛔 with target mode 4, using za position 20, request 2100, hook 121 (gz) and
    ''' "UpdateC" as the veto message. It also runs hook 128 (ga) whenever za position 27 is "L",
    ''' storing the answer in WorkBool with True on error. It calls 濱 only when the form ends in
    ''' Mode 4.
    ''' </summary>
    Private Function 蛬(ByVal Modeo As Integer, ByVal cmx As Integer, ByVal UpdateFlag As Boolean) As Integer

        Dim BreakOk As Boolean
        Dim rtn As Integer

        If UpdateFlag AndAlso Me.Mode <> 2 AndAlso Me.InitValStatus <> Me.Mode AndAlso _
        cmx <> 1000 AndAlso 寶 = 0 AndAlso 譽("UpdateC") Then
            Return 0
        End If

        寶 = 4

        Dim InUpCanBreakOk As Char = DOPL.祕(za, 20)

        If RunOptionLocalPiece AndAlso InUpCanBreakOk = "C"c Then
            謚(2100, cmx <> 0)
            ' Result 121 reads the permission from 岼. Results 120 and 213 finish the switch here
            ' as in 蛔, and each runs hook 128 before the cleanup.
            If 崋 = 121 Then
                BreakOk = 岼
            ElseIf 崋 = 120 Then
                Dim backupovx As Integer
                backupovx = 疔
                If 譽("Current") Then
                    AdjustScrlDsp()
                    娚()
                Else
                    跂(痞, False)
                End If

                If DOPL.祕(za, 27) = "L"c Then
                    疂 = 疔
                    Try
                        nz(128)
                        WorkBool = ga()
                    Catch ex As Exception
                        k1(128, ex)
                        WorkBool = True
                    End Try

                    疉(128)
                Else
                    WorkBool = True
                End If

                瀉()
                寶 = 0
                kj()

                If Me.Mode = 4 Then
                    濱()
                End If

                If backupovx <> -1 Then
                    疔 = backupovx
                    Return 3
                Else
                    Return 1
                End If
            ElseIf 崋 = 213 Then
                AdjustScrlDsp(False)
                娚()
                ' Result 213 needs the form to be in Mode 4 after 娚; otherwise 17710 is thrown
                ' with 寶 still 4.
                If Me.Mode <> 4 Then
                    Throw New WorkFrameException("17710,UpdateChkManager")
                End If
                If DOPL.祕(za, 27) = "L"c Then
                    疂 = 疔
                    Try
                        nz(128)
                        WorkBool = ga()
                    Catch ex As Exception
                        k1(128, ex)
                        WorkBool = True
                    End Try

                    疉(128)
                Else
                    WorkBool = True
                End If

                瀉()
                寶 = 0
                kj()

                If Me.Mode = 4 Then
                    濱()
                End If

                If 疔 <> -1 Then
                    Return 3
                Else
                    Return 1
                End If
            Else
                ' Unknown result codes throw 17720.
                Throw New WorkFrameException("17720,UpdateChkManager")
            End If
        ElseIf InUpCanBreakOk = "L"c Then
            疂 = 疔
            Try
                nz(121)
                BreakOk = gz()
            Catch ex As Exception
                k1(121, ex)
                BreakOk = True
            End Try

            疉(121)
        Else
            BreakOk = True
        End If

        If BreakOk Then
            SetMode(寶)
            If Me.Mode = 寶 Then
                If cmx = 1000 Then
                    DspHdTl(False, False)
                    rtn = 1
                ElseIf cmx = -1 Then
                    rtn = 幻(False)
                ElseIf cmx = 0 Then
                    rtn = 弦()
                Else
                    rtn = 0
                End If
                娚()
            Else
                SetMode(Modeo)
                rtn = 0
            End If
        Else
            SetMode(Modeo)
            rtn = 0
        End If

        ' Hook 128 runs after the mode decision whether or not the switch succeeded. On this path
        ' it is closed with 畴.
        If DOPL.祕(za, 27) = "L"c Then

            Try
                nz(128)
                WorkBool = ga()
            Catch ex As Exception
                k1(128, ex)
                WorkBool = True
            End Try

            畴(128)
        Else
            WorkBool = True
        End If

        瀉()
        寶 = 0
        kj()

        If Me.Mode = 4 Then
            濱()
        End If

        Return rtn
    End Function

    ''' <summary>
    ''' Mode 2 helper that asks no hook and calls no SetMode. When Mode already equals 2 it returns
    ''' 弦()'s result after 娚, otherwise 0, and it always runs the cleanup.
    ''' </summary>
    Private Function 権(ByVal Modeo As Integer, ByVal cmx As Integer, ByVal UpdateFlag As Boolean) As Integer

        Dim UpdateCheck As Integer

        寶 = 2

        If Me.Mode = 寶 Then
            UpdateCheck = 弦()
            娚()
        Else
            UpdateCheck = 0
        End If

        瀉()
        寶 = 0
        kj()

        If Me.Mode = 2 Then
            濱()
        End If

        Return UpdateCheck
    End Function

    ''' <summary>
    ''' For each row set whose test holds (跫 for the set tracked by 崗, LastDe, 墫 and 墹; 跣 for the
    ''' set tracked by 崕, LastEDe, 墟 and 墅), runs 塒 and 塰 on row De. It then either rebuilds an
    ''' empty set or shortens LastDe. Both blocks can run in one call. In Mode 3 it only beeps and
    ''' resets the cursor.
    ''' </summary>
    Private Sub 牽()
        If Me.Mode = 3 Then
            Beep()
            Me.SetCursor(0)
            Return
        End If

        If 跫() Then
            ' A marker set on a row before De blocks the operation with "ClearDe"; -1 means no
            ' marker. For example, 崗 = 2 with De = 5 stops here, while 崗 = 7 continues. Returning
            ' here also skips the InitValStatus reset at the end.
            If 崗 <> -1 AndAlso 崗 < Me.De Then
                Me.WorkBool = 譽("ClearDe")
                Return
            End If

            Dim okgo As Boolean
            ' za position 26 gates the operation: "C" uses request 4300 and 岼, "L" uses hook 127
            ' (gj), and errors or other characters allow it.
            Dim pvtstr As Char = DOPL.祕(za, 26)
            If Me.RunOptionLocalPiece AndAlso pvtstr = "C"c Then
                謖(4300)
                okgo = 岼
            ElseIf pvtstr = "L"c Then
                疂 = 疔
                Try
                    nz(127)
                    okgo = gj()
                Catch ex As Exception
                    k1(127, ex)
                    okgo = True
                End Try
                疉(127)
            Else
                okgo = True
            End If

            If Not okgo Then
                Return
            End If

            ' UndoDeOp is set to 0 here, whereas 跌 records 2 and the row number.
            Me.UndoDeOp = 0

            塒(Me.De)

            ' When 墫(De) is True the marker is dropped before 塰 runs. The marker is then read
            ' again from 墹(-1).
            If 墫(Me.De) Then
                崗 = -1
            End If

            塰(Me.De)
            崗 = 墹(-1)

            ' With LastDe at 0, the set is rebuilt through 將(1) and 験(True). Otherwise 顕(True)
            ' runs, and when 墫 holds for the last row, LastDe drops by one and 癆 is called with
            ' cursor direction 4.
            If Me.LastDe = 0 Then
                將(1)
                Me.DerivedOrigin = String.Empty
                Me.PxDe = Me.BodyV * Me.De
                Me.PxEDe = Me.EBodyV * Me.De
                験(True)
                Me.LastDe = 0
                Me.SetCursor(0)
            Else
                Me.DerivedOrigin = String.Empty
                顕(True)
                If 墫(Me.LastDe - 1) Then
                    Me.LastDe = Me.LastDe - 1
                    Me.CursorDirection = 4
                    Me.WorkBool = 癆(Me.Tx)
                Else
                    Me.SetCursor(0)
                End If
            End If

            跚()
        End If


        ' Mirrors the block above for the 跣 set, using 崕, 墟, 墅, LastEDe, 尅, 元, 鹸 and 跖 with the
        ' same gate and hook.
        If 跣() Then
            If 崕 <> -1 AndAlso 崕 < Me.De Then
                Me.WorkBool = 譽("ClearDe")
                Return
            End If

            Dim okgo As Boolean
            Dim pvtstr As Char = DOPL.祕(za, 26)
            If Me.RunOptionLocalPiece AndAlso pvtstr = "C"c Then
                謖(4300)
                okgo = 岼
            ElseIf pvtstr = "L"c Then
                疂 = 疔
                Try
                    nz(127)
                    okgo = gj()
                Catch ex As Exception
                    k1(127, ex)
                    okgo = True
                End Try
                疉(127)
            Else
                okgo = True
            End If

            If Not okgo Then
                Return
            End If

            Me.UndoEDeOp = 0

            塒(Me.De)

            If 墟(Me.De) Then
                崕 = -1
            End If

            塰(Me.De)
            崕 = 墅(-1)

            If Me.LastEDe = 0 Then
                尅(1)
                Me.DerivedOrigin = String.Empty
                Me.PxDe = Me.BodyV * Me.De
                Me.PxEDe = Me.EBodyV * Me.De
                元(True)
                Me.LastEDe = 0
                Me.SetCursor(0)
            Else
                Me.DerivedOrigin = String.Empty
                鹸(True)
                If 墟(Me.LastEDe - 1) Then
                    Me.LastEDe = Me.LastEDe - 1
                    Me.CursorDirection = 4
                    Me.WorkBool = 癆(Me.Tx)
                Else
                    Me.SetCursor(0)
                End If
            End If

            跖()
        End If

        ' Reached only when neither block returned early.
        Me.InitValStatus = 0
    End Sub

    ''' <summary>
    ''' Variant of 牽 that records undo data (op 2 and row De) before 塒. In the case where 崔,
    ''' RunOptionLocalPiece and 嫂 all hold, it uses 謨() instead of the 墫/塰 steps and does not
    ''' rebuild an empty set.
    ''' </summary>
    Friend Overrides Sub 跌()
        If Me.Mode = 3 Then
            Beep()
            Me.SetCursor(0)
            Return
        End If

        If 跫() Then
            If 崗 <> -1 AndAlso 崗 < Me.De Then
                Me.WorkBool = 譽("ClearDe")
                Return
            End If

            Me.UndoDeOp = 2
            Me.UndoDeNo = Me.De
            塒(Me.De)

            If 崔 AndAlso Me.RunOptionLocalPiece AndAlso 嫂 Then

                謨()
                崗 = 墹(-1)

                If Me.LastDe = 0 Then
                    Me.DerivedOrigin = String.Empty
                    Me.PxDe = Me.BodyV * Me.De
                    Me.PxEDe = Me.EBodyV * Me.De
                    Me.SetCursor(0)
                Else
                    Me.DerivedOrigin = String.Empty
                    If 墫(Me.LastDe - 1) Then
                        Me.LastDe = Me.LastDe - 1
                        ' When LastDe shrinks, 壞 moves down by one if De lies below it. For
                        ' example, De 2 and 壞 5 give 壞 4.
                        If Me.De < 壞 Then 壞 = 壞 - 1
                        Me.CursorDirection = 4
                        Me.WorkBool = 癆(Me.Tx)
                    Else
                        Me.SetCursor(0)
                    End If
                End If
            Else
                If 墫(Me.De) Then
                    崗 = -1
                End If

                塰(Me.De)
                崗 = 墹(-1)

                If Me.LastDe = 0 Then
                    Me.DerivedOrigin = String.Empty
                    Me.PxDe = Me.BodyV * Me.De
                    Me.PxEDe = Me.EBodyV * Me.De
                    験(True)
                    Me.SetCursor(0)
                Else
                    Me.DerivedOrigin = String.Empty
                    顕(True)
                    ' On the last row of a set that DeAppendable marks as not appendable, LastDe
                    ' is kept and only 癆 runs.
                    If Me.De = Me.LastDe AndAlso Not Me.DeAppendable Then
                        Me.WorkBool = 癆(Me.Tx)
                    ElseIf 墫(Me.LastDe - 1) Then
                        Me.LastDe = Me.LastDe - 1
                        If Me.De < 壞 Then 壞 = 壞 - 1
                        Me.CursorDirection = 4
                        Me.WorkBool = 癆(Me.Tx)
                    Else
                        Me.SetCursor(0)
                    End If
                End If
            End If

            跚()
        End If

        If 跣() Then
            If 崕 <> -1 AndAlso 崕 < Me.De Then
                Me.WorkBool = 譽("ClearDe")
                Return
            End If

            Me.UndoEDeOp = 2
            Me.UndoEDeNo = Me.De
            塒(Me.De)

            If 崔 AndAlso Me.RunOptionLocalPiece AndAlso 嫂 Then

                謨()
                崕 = 墅(-1)

                If Me.LastEDe = 0 Then
                    Me.DerivedOrigin = String.Empty
                    Me.PxDe = Me.BodyV * Me.De
                    Me.PxEDe = Me.EBodyV * Me.De
                    Me.SetCursor(0)
                Else
                    Me.DerivedOrigin = String.Empty
                    If 墟(Me.LastEDe - 1) Then
                        Me.LastEDe = Me.LastEDe - 1
                        ' 墺 plays the role for the 跣 set that 壞 plays above.
                        If Me.De < 墺 Then 墺 = 墺 - 1
                        Me.CursorDirection = 4
                        Me.WorkBool = 癆(Me.Tx)
                    Else
                        Me.SetCursor(0)
                    End If
                End If
            Else
                If 墟(Me.De) Then
                    崕 = -1
                End If

                塰(Me.De)
                崕 = 墅(-1)

                If Me.LastEDe = 0 Then
                    Me.DerivedOrigin = String.Empty
                    Me.PxDe = Me.BodyV * Me.De
                    Me.PxEDe = Me.EBodyV * Me.De
                    元(True)
                    Me.SetCursor(0)
                Else
                    Me.DerivedOrigin = String.Empty
                    鹸(True)
                    If Me.De = Me.LastEDe AndAlso Not Me.EDeAppendable Then
                        Me.WorkBool = 癆(Me.Tx)
                    ElseIf 墟(Me.LastEDe - 1) Then
                        Me.LastEDe = Me.LastEDe - 1
                        If Me.De < 墺 Then 墺 = 墺 - 1
                        Me.CursorDirection = 4
                        Me.WorkBool = 癆(Me.Tx)
                    Else
                        Me.SetCursor(0)
                    End If
                End If
            End If

            跖()
        End If

        Me.InitValStatus = 0
    End Sub


    ''' <summary>
    ''' Reduced form of the row operation: for each active set it drops the marker when 墫/墟 hold for
    ''' De, then calls 塰(De) and 塢(). There are no mode checks, no za gate, no undo bookkeeping and
    ''' no LastDe changes.
    ''' </summary>
    Friend Sub 烽()
        If 跫() Then
            If 墫(Me.De) Then
                崗 = -1
            End If
            塰(Me.De)

            塢()

        End If

        If 跣() Then
            If 墟(Me.De) Then
                崕 = -1
            End If
            塰(Me.De)

            塢()
        End If
    End Sub

    ''' <summary>
    ''' For each active set, applies 塹 at row De, or 譁 in the 崔/RunOptionLocalPiece/嫂 case, then 賚
    ''' or 賽. It returns -2 when the marker lay before De or 譁 set 犬, and 0 otherwise, including in
    ''' Mode 3.
    ''' </summary>
    Friend Overrides Function 跛() As Integer
        Dim RowAppend As Integer = 0
        If Me.Mode = 3 Then
            Beep()
            Me.SetCursor(0)
            Return RowAppend
        End If

        If 跫() Then

            ' 崗 is resynchronised with 墹(-1) first, so every later check sees the current marker.
            If 墹(-1) <> 崗 Then
                崗 = 墹(-1)
            End If

            畸()

            ' A set with a marker always proceeds. Without one, the operation is refused once
            ' LastDe exceeds MaxDe, e.g. LastDe 11 with MaxDe 10. 畸 and 畭 bracket the body, so 畭
            ' also runs on this early return.
            If 崗 >= 0 Then
                'OK
            ElseIf Me.LastDe > Me.MaxDe Then
                Me.WorkBool = 譽("InsertDe")
                畭()
                Return RowAppend
            End If

            ' 犬 is cleared before 譁 and read afterwards. 焉 sets 犬 under the same condition that
            ' gives -2 in the other branch.
            If 崔 AndAlso Me.RunOptionLocalPiece AndAlso 嫂 Then
                犬 = False
                譁()
                If 犬 Then
                    RowAppend = -2
                End If
                疇 = True
                ' 疇 is True only while the offsets, the status guard and 賚 run. A throw from the
                ' guard leaves it True.
                Me.PxDe = Me.BodyV * Me.De
                Me.PxEDe = Me.EBodyV * Me.De

                ' A StatusC outside 1 to 5 must equal 嚔, or 23 is thrown. For example, StatusC 0
                ' with 嚔 0 passes, StatusC 6 with 嚔 3 throws, and StatusC 3 is not checked.
                If nb(Me.Px).StatusC < 1 OrElse nb(Me.Px).StatusC >= 6 Then
                    If nb(Me.Px).StatusC <> nb(Me.Px).嚔 Then
                        Throw New WorkFrameException("23,StatusF")
                    End If
                End If

                賚(2, nb(Me.Px).嚔)

                疇 = False

            Else
                ' With a marker, 塰 runs on it first. A marker before De also triggers 疆(De - 1),
                ' sets 對 one row back from Px and makes the result -2. For example, Px 40 with
                ' BodyV 8 gives 對 32.
                If 崗 >= 0 Then
                    塰(崗)
                    If 崗 < Me.De Then
                        疆(Me.De - 1)
                        對 = Me.Px - Me.BodyV
                        RowAppend = -2
                    End If
                End If

                Me.UndoDeOp = 0

                塹(Me.De)

                疇 = True
                Me.PxDe = Me.BodyV * Me.De
                Me.PxEDe = Me.EBodyV * Me.De
                If nb(Me.Px).StatusC < 1 OrElse nb(Me.Px).StatusC >= 6 Then
                    If nb(Me.Px).StatusC <> nb(Me.Px).嚔 Then
                        Throw New WorkFrameException("23,StatusF")
                    End If
                End If


                賚(2, nb(Me.Px).嚔)

                疇 = False
            End If

            ' The marker follows De once De has reached 壞. For example, 壞 3 with De 5 sets 崗 to 5.
            If Me.De >= 壞 Then
                崗 = Me.De
            End If

            畭()
            跚()
        End If


        ' Mirror of the block above for the 跣 set, using 崕, MaxEDe, EBodyV, 墺, 賽 and status code
        ' 33.
        If 跣() Then

            If 墅(-1) <> 崕 Then
                崕 = 墅(-1)
            End If

            畸()

            If 崕 >= 0 Then
                'OK
            ElseIf Me.LastEDe > Me.MaxEDe Then
                Me.WorkBool = 譽("InsertDe")
                畭()
                Return RowAppend
            End If

            If 崔 AndAlso Me.RunOptionLocalPiece AndAlso 嫂 Then
                犬 = False
                譁()
                If 犬 Then
                    RowAppend = -2
                End If
                疇 = True
                Me.PxDe = Me.BodyV * Me.De
                Me.PxEDe = Me.EBodyV * Me.De

                If nb(Me.Px).StatusC < 1 OrElse nb(Me.Px).StatusC >= 6 Then
                    If nb(Me.Px).StatusC <> nb(Me.Px).嚔 Then
                        Throw New WorkFrameException("33,StatusF")
                    End If
                End If

                賽(2, nb(Me.Px).嚔)

                疇 = False

            Else
                If 崕 >= 0 Then
                    塰(崕)
                    If 崕 < Me.De Then
                        疆(Me.De - 1)
                        對 = Me.Px - Me.EBodyV
                        RowAppend = -2
                    End If
                End If

                Me.UndoEDeOp = 0

                塹(Me.De)

                疇 = True
                Me.PxDe = Me.BodyV * Me.De
                Me.PxEDe = Me.EBodyV * Me.De
                If nb(Me.Px).StatusC < 1 OrElse nb(Me.Px).StatusC >= 6 Then
                    If nb(Me.Px).StatusC <> nb(Me.Px).嚔 Then
                        Throw New WorkFrameException("33,StatusF")
                    End If
                End If


                賽(2, nb(Me.Px).嚔)

                疇 = False
            End If

            If Me.De >= 墺 Then
                崕 = Me.De
            End If

            畭()
            跖()
        End If


        ' Skipped only by the Mode 3 return and the two "InsertDe" refusals.
        Me.InitValStatus = 0

        Return RowAppend
    End Function

    ''' <summary>
    ''' Repeats the non-local path of 跛 without the status guard or 賚. For each active set, 塰 on the
    ''' marker must return False, or 54310/54320 is thrown. A marker before De triggers 疆, moves 對
    ''' one row back and sets 犬, the flag 跛 checks after 譁; then 塹(De) and 塢() run.
    ''' </summary>
    Friend Sub 焉()
        If 跫() Then
            If 崗 >= 0 Then
                Dim wkBool As Boolean = 塰(崗)
                If wkBool Then
                    Throw New WorkFrameException("54310,InsertDeHelper")
                End If
                If 崗 < Me.De Then
                    疆(Me.De - 1)
                    對 = Me.Px - Me.BodyV
                    犬 = True
                End If
            End If
            'Execute OK
            Me.UndoDeOp = 0

            塹(Me.De)
            塢()
        End If

        If 跣() Then
            If 崕 >= 0 Then
                Dim blCurrentENote01 As Boolean = 塰(崕)
                If blCurrentENote01 Then
                    Throw New WorkFrameException("54320,InsertDeHelper")
                End If
                If 崕 < Me.De Then
                    疆(Me.De - 1)
                    對 = Me.Px - Me.EBodyV
                    犬 = True
                End If
            End If
            'Execute OK
            Me.UndoEDeOp = 0

            塹(Me.De)
            塢()
        End If
    End Sub

End Class
