' Drives entry confirmation for a form and the insertion, deletion and cancellation of detail
' rows. mw is the entry point. According to Mode (1 to 4) it runs an entry hook and gets a choice
' code from a local event process, a dialog or a default. It then moves a 1000 offset into
' ServerCheck and routes the code to IndicateManager, UpdateChkManager, DisplayEntryManager,
' AppendManager or SelectEEVSet. IndicateManager and UpdateChkManager store their target mode in
' ObjectRecursionDepth, run a check, call SetMode and restore OldMode when the switch does not
' take, then close with EntryEndProcess, a reset of ObjectRecursionDepth to 0 and kj. CancelPoint,
' DeleteDeManager and InsertDeManager repeat their work for two row sets: the body rows tracked by
' ActiveDe and LastDe, and the E rows tracked by ActiveEDe and LastEDe, both addressed by the
' current row De.
Imports System.Math
Imports LansaTix.Repository

Partial Public MustInherit Class FormLocalOrOp
    Inherits FormPlatform

    ''' <summary>
    ''' Private flag for InsertDeManager in body-data mode. It is cleared just before
    ''' ReplicateBodyData and read straight afterwards; when found True, the insert returns -2
    ''' instead of 0.
    ''' </summary>
    Private BodyReplicated As Boolean


    ''' <summary>
    ''' Entry point for confirming the current entry. In mode 3 it returns SelectManager's code. In
    ''' the other modes it returns 0 when an entry hook handled the request, -2 when CompleteCheck
    ''' reports a problem, 1 when the choice is cancelled (code 0), and otherwise the result of the
    ''' manager chosen by the code.
    ''' </summary>
    Protected Overrides Function mw() As Integer
        ' Raised for the whole run. Each Return and each Throw written in this method lowers it
        ' first, so callers see it set only while the confirmation is in progress.
        DummyDisplayFlag = True

        Dim wref As Integer
        Dim firstValue As String = String.Empty

        ' Captured before any processing changes the controls. Mode 4 later compares it with a
        ' fixed label. With no controls it stays empty and that comparison fails.
        If ControlsC > 0 Then firstValue = ComLib.RightTrim(ControlValue(0))

        ' Finish the item being edited before any hook or dialog sees the form's values.
        If IsCurrentItemIncomplete() Then
            MakeCurrentItemComplete()
        End If
        If NoInitialIndication = False Then
            InitialIndicate()
        End If

        ' Mode 3 has its own dispatcher and skips CompleteCheck and the entry hooks below.
        If Mode = 3 Then
            DummyDisplayFlag = False
            wref = SelectManager()
            Return wref
        Else

            ' A positive count from CompleteCheck stops the confirmation with -2.
            ' NeglectLostFocusCheck22 is raised so the following focus change is not checked
            ' again.
            If DirectCast(CObj(Me), FormBase).CompleteCheck(False) > 0 Then
                DummyDisplayFlag = False
                NeglectLostFocusCheck22 = True
                Return -2
            End If


            ' Default result for the branches that do not assign ret, such as the ExecEDVProcessX
            ' cases and the mode 4 loop.
            Dim ret As Integer = 1

            ' Mode 1: a registered "Append" hook takes over the whole confirmation and the method
            ' returns 0.
            If Mode = 1 Then   '%%20140903 
                DoAppendKey()
                If InvokeEntry("Append") = True Then
                    NeglectLostFocusCheck22 = True
                    DummyDisplayFlag = False
                    Return 0
                End If

                ' Option character 6 of OptionFlagsA picks the source of the choice code. "C"
                ' (only with RunOptionLocalPiece) asks event 100. "L" opens the dialog. Anything
                ' else, including "C" without the local piece, yields 5, which lands in Case Else.
                Dim opt As Char = DOPL.GetOptionChar(OptionFlagsA, 6)
                If RunOptionLocalPiece AndAlso opt = "C"c Then
                    EventProcessAS(100)
                    wref = EventResultValue
                ElseIf opt = "L"c Then
                    ' Snapshot of WorkInteger taken before the dialog runs. If the dialog throws,
                    ' ApiErrorProcess handles the exception and code 0 cancels the confirmation.
                    SavedWorkInteger = WorkInteger
                    Try
                        BeforeApiProcess(107)
                        wref = OpenDialog()
                    Catch Ex As Exception
                        ApiErrorProcess(107, Ex)
                        wref = 0
                    End Try
                    ' Outside the Try, so it runs after both a normal return and a handled
                    ' exception.
                    AfterApiProcess(107)
                Else
                    wref = 5
                End If
                NeglectLostFocusCheck22 = True  '%%20170417a NeglectLostFocusCheck の立上げ位置の調整

                ' Codes 1000 to 1005 carry a flag in the offset. For example, 1002 becomes wref 2
                ' with ServerCheck kept at 1000, while a plain 2 leaves ServerCheck 0. The
                ' managers receive ServerCheck as Kw.
                ServerCheck = 1000
                If wref >= ServerCheck AndAlso wref <= ServerCheck + 5 Then
                    wref = wref - ServerCheck
                Else
                    ServerCheck = 0
                End If

                ' Code 0, from a cancelled dialog or a failed one, ends with 1 and never calls
                ' PrepareEntryProcess.
                If wref = 0 Then    '%%20170417a NeglectLostFocusCheck の立上げ位置調整のため
                    DummyDisplayFlag = False

                    Return 1
                End If

                ' Offsets of the current row in the body and E item lists, recomputed because De
                ' may have moved. For example, BodyV 6 and De 2 give PxDe 12.
                PxDe = BodyV * De
                PxEDe = EBodyV * De
                PrepareEntryProcess()
                ' Mode 1 routing: 1 appends; 2 checks for update on "U"/"EU" applications and
                ' indicates otherwise; 3 indicates; 4 checks for update; 55 and every other code
                ' run ExecEDVProcessX, with the second argument True only for 55.
                Select Case wref
                    Case 1
                        ret = AppendManager(1, False, False)
                    Case 2
                        If AppType.Equals("U") OrElse AppType.Equals("EU") Then
                            ret = UpdateChkManager(1, ServerCheck, False)
                        Else
                            ret = IndicateManager(1, ServerCheck, False)
                        End If
                    Case 3
                        ret = IndicateManager(1, ServerCheck, False)
                    Case 4
                        ret = UpdateChkManager(1, ServerCheck, False)
                    Case 55
                        ExecEDVProcessX(False, True)
                        ret = 1
                    Case Else
                        ExecEDVProcessX(False, False)
                        ret = 1
                End Select


            ElseIf Mode = 2 Then   '%%20170417a
                ' Mode 2: a registered "SelectE" hook takes over and the method returns 0.
                If InvokeEntry("SelectE") = True Then
                    NeglectLostFocusCheck22 = True
                    DummyDisplayFlag = False
                    Return 0
                End If

                ' Same selection as mode 1, using option character 24, event 1800 and OpenDialogE.
                ' Here both a failed dialog and the default give code 2, so mode 2 proceeds
                ' instead of cancelling.
                Dim opt As Char = DOPL.GetOptionChar(OptionFlagsA, 24)
                If RunOptionLocalPiece AndAlso opt = "C"c Then
                    EventProcessAS(1800)
                    wref = EventResultValue
                ElseIf opt = "L"c Then
                    SavedWorkInteger = WorkInteger
                    Try
                        BeforeApiProcess(125)
                        wref = OpenDialogE()
                    Catch Ex As Exception
                        ApiErrorProcess(125, Ex)
                        wref = 2
                    End Try
                    AfterApiProcess(125)
                Else
                    wref = 2
                End If
                NeglectLostFocusCheck22 = True  '%%20170417a NeglectLostFocusCheck の立上げ位置の調整

                ServerCheck = 1000
                If wref >= ServerCheck AndAlso wref <= ServerCheck + 5 Then
                    wref = wref - ServerCheck
                Else
                    ServerCheck = 0
                End If

                If wref = 0 Then    '%%20170417a NeglectLostFocusCheck の立上げ位置調整のため
                    DummyDisplayFlag = False

                    Return 1
                End If

                PxDe = BodyV * De
                PxEDe = EBodyV * De
                PrepareEntryProcess()
                ' Mode 2 routing: 1 runs DisplayEntryManager; 2 to 4 follow the mode 1 rules with
                ' OldMode 2; 15 calls SelectEEVSet with True; any other code calls it with False.
                If wref = 1 Then
                    ret = DisplayEntryManager(2, ServerCheck, False)
                ElseIf wref = 2 Then
                    If AppType.Equals("U") OrElse AppType.Equals("EU") Then
                        ret = UpdateChkManager(2, ServerCheck, False)
                    Else
                        ret = IndicateManager(2, ServerCheck, False)
                    End If
                ElseIf wref = 3 Then
                    ret = IndicateManager(2, ServerCheck, False)
                ElseIf wref = 4 Then
                    ret = UpdateChkManager(2, ServerCheck, False)
                ElseIf wref = 15 Then
                    ret = SelectEEVSet(2, True)
                Else
                    ret = SelectEEVSet(2, False)
                End If

            ElseIf Mode = 4 Then
                ' Mode 4: the hook name depends on whether InitValStatus already equals Mode
                ' ("Update2") or not ("Update"). Either hook returning True ends the method with
                ' 0.
                DoAppendKey()

                If InitValStatus <> Mode Then
                    If InvokeEntry("Update") = True Then    '%%20170417a NeglectLostFocusCheck の立上げ位置調整のため 
                        NeglectLostFocusCheck22 = True
                        DummyDisplayFlag = False
                        Return 0
                    End If
                Else
                    If InvokeEntry("Update2") = True Then   '%%20170417a NeglectLostFocusCheck の立上げ位置調整のため
                        NeglectLostFocusCheck22 = True
                        DummyDisplayFlag = False
                        Return 0
                    End If
                End If

                ' Option character 4 selects the source. Under "C", event 4800 is used only when
                ' all five further option characters and the flags below match; otherwise event
                ' 2000 supplies the code.
                Dim opt As Char = DOPL.GetOptionChar(OptionFlagsA, 4)
                If RunOptionLocalPiece AndAlso opt = "C"c Then
                    Dim w344 As Char = DOPL.GetOptionChar(OptionFlagsA, 5)
                    Dim w345 As Char = DOPL.GetOptionChar(OptionFlagsA, 14)
                    Dim w346 As Char = DOPL.GetOptionChar(OptionFlagsB, 10)
                    Dim w347 As Char = DOPL.GetOptionChar(OptionFlagsA, 13)
                    Dim w348 As Char = DOPL.GetOptionChar(OptionFlagsB, 13)
                    If SlipNoRecordDataBase AndAlso w344 = "C"c AndAlso w345 = "-"c AndAlso w346 = "-"c AndAlso w347 <> "L"c AndAlso w348 <> "L"c AndAlso Mode = 4 AndAlso ObjectRecursionDepth = 0 Then
                        ' After event 4800, WorkIntegerAS tells how it ended. 105 gives a normal
                        ' choice code; 106 and 214 end the entry here; any other value throws.
                        EventProcessAS(4800)
                        If WorkIntegerAS = 105 Then
                            wref = EventResultValue
                        Else
                            ' Brings the form's window back to the front after the event, except
                            ' in silent batch runs. A failure is only logged so the confirmation
                            ' can go on.
                            If SilentBatch = False Then
                                Try
                                    DOPL.ActivateWindow(DOPL.GetWindowHandle(myForm))
                                Catch ex As Exception
                                    DOPL.WriteLog(ex.ToString)
                                End Try
                            End If
                            ' The event finished the entry itself: close the entry, reset the
                            ' depth to 0, run kj and return 0 without routing.
                            If WorkIntegerAS = 106 Then  '%%20141017 
                                EntryEndProcess()
                                ObjectRecursionDepth = 0
                                kj()    '%%20170419
                                NeglectLostFocusCheck22 = True
                                DummyDisplayFlag = False
                                Return 0
                            Else
                                If WorkIntegerAS = 214 Then  '%%20141017 
                                    ' Mode may have been changed by the event. Only when it is 1
                                    ' does the ending sequence below run and return 1; otherwise
                                    ' the method throws.
                                    ObjectRecursionDepth = 1
                                    If Mode <> 1 Then  '%%20180919
                                        DummyDisplayFlag = False
                                        Throw New WorkFrameException("74897,mw")
                                    End If
                                    SpecialDummyEndProcess(False, False, False, False)  '%%20180919
                                    EntryEndProcess()
                                    ObjectRecursionDepth = 0
                                    kj()    '%%20170419
                                    If Mode = 1 Then
                                        RefreshCurrentItem()
                                    End If
                                    NeglectLostFocusCheck22 = True
                                    DummyDisplayFlag = False
                                    Return 1
                                Else
                                    DummyDisplayFlag = False
                                    Throw New WorkFrameException("74898,mw")
                                End If
                            End If
                        End If
                    Else
                        EventProcessAS(2000)
                        wref = EventResultValue
                    End If
                ElseIf opt = "L"c Then
                    SavedWorkInteger = WorkInteger
                    Try
                        BeforeApiProcess(105)
                        wref = OpenDialogU()
                    Catch Ex As Exception
                        ApiErrorProcess(105, Ex)
                        wref = 0
                    End Try
                    AfterApiProcess(105)
                Else
                    wref = 0
                End If

                NeglectLostFocusCheck22 = True  '%%20170417a NeglectLostFocusCheck の立上げ位置の調整

                ServerCheck = 1000
                If wref >= ServerCheck AndAlso wref <= ServerCheck + 5 Then
                    wref = wref - ServerCheck
                Else
                    ServerCheck = 0
                End If

                If wref = 0 Then    '%%20170417a NeglectLostFocusCheck の立上げ位置調整のため
                    DummyDisplayFlag = False

                    Return 1
                End If


                PxDe = BodyV * De
                PxEDe = EBodyV * De
                PrepareEntryProcess()
                ' Mode 4 routing: 1 appends with OldMode 4; 2 runs UpdateDcheck5 on "U"/"EU"
                ' applications, but only when ServerCheck is 0, leaving ret at 1 otherwise; non-U
                ' applications and code 3 indicate; the remaining codes go through the Case Else
                ' rules.
                Select Case wref
                    Case 1
                        ret = AppendManager(4, False, False)
                    Case 2
                        If AppType.Equals("U") OrElse AppType.Equals("EU") Then
                            If ServerCheck = 0 Then  '%%20150907
                                ret = UpdateDcheck5(True)
                            End If
                        Else
                            ret = IndicateManager(4, ServerCheck, False)    '%%20150907

                        End If
                    Case 3
                        ret = IndicateManager(4, ServerCheck, False)
                    Case Else
                        ' Special case for codes 4 and 5 when the first control value equals the
                        ' fixed label and RunOptionSpecSubID is "sgk". The status bits of every
                        ' item are rebuilt and checked, and ret stays 1.
                        If (wref = 4 OrElse wref = 5) AndAlso firstValue.Equals("確認指示区分") AndAlso RunOptionSpecSubID.Equals("sgk") Then
                            Dim wx As Integer
                            Dim wb As ItemBase
                            Dim ri As RepItem
                            Dim Qz As Integer
                            For wx = 0 To PrpC - 1
                                wb = ItemAt(wx)

                                ' The item's repository entry is found through its Qx index, not
                                ' its Px index.
                                Qz = GetQxFromPx(wx)
                                ri = getRI(Qz)
                                If ServerCheck = -1 AndAlso wref = 4 Then
                                    If wx = 0 Then
                                        wb.StatusBits = &HF3
                                    Else
                                        ' And &H55 keeps only bits 0, 2, 4 and 6 of the current
                                        ' status.
                                        wb.StatusBits = wb.StatusBits And &H55
                                    End If
                                ElseIf ServerCheck = -1 AndAlso wref = 5 Then
                                    wb.StatusBits = wb.StatusBits And &H55
                                Else
                                    ' Integer division by 256 keeps the bits above the low byte of
                                    ' the saved status. For example, &H1234 gives &H12.
                                    wb.StatusBits = ri.SavedStatus \ 256
                                End If

                                ' Any item that fails the change restriction aborts the
                                ' confirmation. Old values are reset only for items that pass.
                                If wb.CheckRestrictC_Changedness() = False Then
                                    DummyDisplayFlag = False
                                    Throw New WorkFrameException("74899,mw")
                                End If
                                wb.ResetOldValuesC()
                            Next
                        ElseIf firstValue.Equals("確認指示区分") AndAlso RunOptionSpecSubID.Equals("sgk") Then
                            ret = SelectEEVSet(4, False)
                        ElseIf wref = 4 Then
                            If ServerCheck = 0 Then  '%%20150907
                                ret = UpdateDcheck5(True)
                            End If
                            If SubtotalBase Then

                            ElseIf wref = 104 AndAlso ServerCheck = 0 Then   '%%20161221
                                ret = SubtotalCommand()
                            End If

                        Else
                            ret = SelectEEVSet(4, False)
                        End If
                End Select
            End If

            DummyDisplayFlag = False
            Return ret '%%20170419
        End If
    End Function

    ''' <summary>
    ''' Switches to mode 3 after an indicate check and runs the follow-up chosen by Kw. It returns 0
    ''' when the hook handled it or the switch failed, 1 or 3 from the event endings, and otherwise
    ''' the follow-up's result. The opening hook shortcut applies only when VariableHostXVFlag is
    ''' True, Mode is not 2, InitValStatus differs from Mode, Kw is not 1000 and no manager is
    ''' active.
    ''' </summary>
    Private Function IndicateManager(OldMode As Integer, Kw As Integer, VariableHostXVFlag As Boolean) As Integer
        Dim ok As Boolean

        Dim ret As Integer

        If VariableHostXVFlag _
                AndAlso Mode <> 2 _
                AndAlso InitValStatus <> Mode _
                AndAlso Kw <> 1000 _
                AndAlso ObjectRecursionDepth = 0 _
                AndAlso InvokeEntry("Indicate") = True Then
            ret = 0
            Return ret
        Else


            ' ObjectRecursionDepth doubles as the target mode. SetMode and the check after it read
            ' it, so it must be set before the check runs.
            ObjectRecursionDepth = 3


            Dim opt As Char = DOPL.GetOptionChar(OptionFlagsA, 3)
            If RunOptionLocalPiece AndAlso opt = "C"c Then
                ' The event learns whether Kw is nonzero. WorkIntegerAS 104 means a plain yes/no
                ' answer; 120 and 213 mean the event wants the entry closed here.
                EventProcessES(1000, Kw <> 0)
                If WorkIntegerAS = 104 Then
                    ok = EventBoolResult
                ElseIf WorkIntegerAS = 120 Then
                    ' Saved before the "Current" hook or ExecEDVProcessX can change WorkInteger.
                    ' If it is not -1, it is put back and 3 is returned instead of 1.
                    Dim savedIndex As Integer = WorkInteger
                    If InvokeEntry("Current") = False Then
                        ExecEDVProcessX(EdvFlag, False)
                    Else
                        RestoreCurrentValues()
                        CurrentItemComplete()
                    End If
                    EntryEndProcess()
                    ObjectRecursionDepth = 0
                    kj()
                    RefreshCurrentItem()
                    If savedIndex <> -1 Then
                        WorkInteger = savedIndex
                        Return 3
                    End If
                    Return 1
                ElseIf WorkIntegerAS = 213 Then
                    ' Values are restored with False and the current item is completed. The result
                    ' is 3 when WorkInteger still holds an index and 1 when it is -1.
                    RestoreCurrentValues(False)
                    CurrentItemComplete()
                    EntryEndProcess()
                    ObjectRecursionDepth = 0
                    kj()
                    RefreshCurrentItem()
                    If WorkInteger <> -1 Then
                        Return 3
                    End If
                    Return 1
                Else
                    Throw New WorkFrameException("17820,IndicateManager")
                End If
            ElseIf opt = "L"c Then
                SavedWorkInteger = WorkInteger
                Try
                    BeforeApiProcess(104)
                    ok = IndicateT()
                Catch Ex As Exception
                    ApiErrorProcess(104, Ex)
                    ' A failing check is handled and then counted as passed, so the mode switch
                    ' still happens.
                    ok = True
                End Try
                AfterApiProcess(104)
            Else
                ok = True
            End If
            If ok Then
                ' SetMode may refuse the switch. Comparing Mode with the target afterwards detects
                ' that, and OldMode is restored.
                SetMode(ObjectRecursionDepth)
                If Mode = ObjectRecursionDepth Then
                    ' Kw is the ServerCheck from mw: 1000 only refreshes the display and gives 1;
                    ' -1 runs UpdateDcheck5(False); 0 runs SubtotalCommand; any other value gives
                    ' 0.
                    If Kw = 1000 Then
                        DisplayUpdate(False, False)
                        ret = 1
                    ElseIf Kw = -1 Then
                        ret = UpdateDcheck5(False)
                    ElseIf Kw = 0 Then
                        ret = SubtotalCommand()
                    Else
                        ret = 0
                    End If
                    CurrentItemComplete()
                Else
                    SetMode(OldMode)
                    ret = 0
                End If
            Else
                SetMode(OldMode)
                ret = 0
            End If

            ' Closing sequence reached by every path except the hook shortcut and the event
            ' endings that return early.
            EntryEndProcess()
            ObjectRecursionDepth = 0
            kj()
            RefreshCurrentItem()


            Return ret
        End If
    End Function

    ''' <summary>
    ''' Dispatcher for mode 3. The choice code comes from event 1100, SelectDialog or the default: 3
    ''' when DefaultIndicate is set, otherwise 0. Codes are used as they are, with no 1000 offset
    ''' stripped, so 1002 lands in Case Else.
    ''' </summary>
    Private Function SelectManager() As Integer
        Dim wz As Integer

        Dim opt As Char = DOPL.GetOptionChar(OptionFlagsA, 23)
        If RunOptionLocalPiece AndAlso opt = "C"c Then
            EventProcessAS(1100)
            wz = EventResultValue
        ElseIf opt = "L"c Then
            SavedWorkInteger = WorkInteger
            Try
                BeforeApiProcess(124)
                wz = SelectDialog()
            Catch Ex As Exception
                ApiErrorProcess(124, Ex)
                ' A failed dialog gives 15, which selects the E value set through Case Else.
                wz = 15
            End Try
            AfterApiProcess(124)
        ElseIf DefaultIndicate Then
            wz = 3
        Else
            wz = 0
        End If

        Select Case wz
            Case 0
                Return 0
            Case 1
                ' An append that returns 0 is reported as -1; any other result as 1.
                If AppendManager(3, False, True) = 0 Then Return -1
                Return 1
            Case 2
                If AppType.Equals("U") OrElse AppType.Equals("EU") Then
                    Return UpdateChkManager(3, 0, False)
                Else
                    ' Non-U applications run UpdateDcheck5 directly, keep its result in
                    ' LastUpdateResult and report 1 whatever it returned.
                    LastUpdateResult = UpdateDcheck5(True)
                    Return 1
                End If
            Case 3
                LastUpdateResult = UpdateDcheck5(True)
                Return 1
            Case 4
                Return UpdateChkManager(3, 0, False)
            Case Else
                Return SelectEEVSet(3, False)
        End Select
    End Function


    ''' <summary>
    ''' Indicate switch used for undo: it runs only when UndoIndicate is set and has no follow-up
    ''' step. It uses event 4900 and the same "L" check as IndicateManager, then tries mode 3 and
    ''' falls back to OldMode, closing like the other managers.
    ''' </summary>
    Private Sub SelectIndicateSP(ByVal OldMode As Integer)
        If UndoIndicate Then
            ObjectRecursionDepth = 3

            Dim ok As Boolean
            Dim opt As Char = DOPL.GetOptionChar(OptionFlagsA, 3)
            If RunOptionLocalPiece AndAlso opt = "C"c Then
                EventProcessAS(4900)
                ok = EventBoolResult
            ElseIf opt = "L"c Then
                SavedWorkInteger = WorkInteger
                Try
                    BeforeApiProcess(104)
                    ok = IndicateT()
                Catch Ex As Exception
                    ApiErrorProcess(104, Ex)
                    ok = True
                End Try
                AfterApiProcess(104)
            Else
                ok = True
            End If
            If ok Then
                SetMode(ObjectRecursionDepth)
                ' If the switch took, nothing more is done; only a refused switch restores
                ' OldMode.
                If Mode = ObjectRecursionDepth Then
                Else
                    SetMode(OldMode)
                End If
            Else
                SetMode(OldMode)
            End If

            EntryEndProcess()
            ObjectRecursionDepth = 0
            kj()
            RefreshCurrentItem()

        End If

    End Sub

    ''' <summary>
    ''' Switches to mode 4 after an update check. The flow matches IndicateManager, with option 20,
    ''' event 2100 (WorkIntegerAS 121 for a plain answer) and UpdateCheckT. On "L" in option 27, ga
    ''' runs before the entry is closed and its result goes to WorkBool; a failure there counts as
    ''' True. The result is set through the function name and returned at End Function.
    ''' </summary>
    Private Function UpdateChkManager(ByVal OldMode As Integer, Kw As Integer, ByVal VariableHostXVFlag As Boolean) As Integer


        If VariableHostXVFlag = True _
                AndAlso Mode <> 2 _
                AndAlso InitValStatus <> Mode _
                AndAlso Kw <> 1000 _
                AndAlso ObjectRecursionDepth = 0 _
                AndAlso InvokeEntry("UpdateC") = True Then
            Return 0
        End If

        ' Target mode 4, read later by SetMode and by the comparison with Mode.
        ObjectRecursionDepth = 4


        Dim ok As Boolean
        Dim opt As Char = DOPL.GetOptionChar(OptionFlagsA, 20)   '20150904
        If RunOptionLocalPiece AndAlso opt = "C"c Then
            EventProcessES(2100, Kw <> 0)
            If WorkIntegerAS = 121 Then
                ok = EventBoolResult
            ElseIf WorkIntegerAS = 120 Then
                Dim savedIndex As Integer = WorkInteger
                If InvokeEntry("Current") = False Then
                    ExecEDVProcessX(EdvFlag, False)
                Else
                    RestoreCurrentValues()
                    CurrentItemComplete()
                End If
                ' The event ending still runs the option 27 step before closing, as the normal
                ' path does.
                If DOPL.GetOptionChar(OptionFlagsA, 27) = "L"c Then
                    SavedWorkInteger = WorkInteger
                    Try
                        BeforeApiProcess(128)
                        WorkBool = ga()
                    Catch Ex As Exception
                        ApiErrorProcess(128, Ex)
                        WorkBool = True
                    End Try
                    AfterApiProcess(128)
                Else
                    WorkBool = True
                End If
                EntryEndProcess()
                ObjectRecursionDepth = 0
                kj()
                ' The current item is refreshed only when the form is actually in mode 4 after the
                ' closing steps.
                If Mode = 4 Then
                    RefreshCurrentItem()
                End If
                If savedIndex <> -1 Then
                    WorkInteger = savedIndex
                    Return 3
                End If
                Return 1
            ElseIf WorkIntegerAS = 213 Then
                RestoreCurrentValues(False)
                CurrentItemComplete()
                ' Ending 213 requires the form to be in mode 4; otherwise it throws before the
                ' option 27 step runs.
                If Mode <> 4 Then
                    Throw New WorkFrameException("17710,UpdateChkManager")
                End If
                If DOPL.GetOptionChar(OptionFlagsA, 27) = "L"c Then
                    SavedWorkInteger = WorkInteger
                    Try
                        BeforeApiProcess(128)
                        WorkBool = ga()
                    Catch Ex As Exception
                        ApiErrorProcess(128, Ex)
                        WorkBool = True
                    End Try
                    AfterApiProcess(128)
                Else
                    WorkBool = True
                End If
                EntryEndProcess()
                ObjectRecursionDepth = 0
                kj()
                If Mode = 4 Then
                    RefreshCurrentItem()
                End If
                If WorkInteger <> -1 Then
                    Return 3
                End If
                Return 1
            Else
                Throw New WorkFrameException("17720,UpdateChkManager")
            End If
        ElseIf opt = "L"c Then
            SavedWorkInteger = WorkInteger
            Try
                BeforeApiProcess(121)
                ' A failed UpdateCheckT is handled and counted as passed, as in IndicateManager.
                ok = UpdateCheckT()
            Catch Ex As Exception
                ApiErrorProcess(121, Ex)
                ok = True
            End Try
            AfterApiProcess(121)
        Else
            ok = True
        End If
        If ok Then
            SetMode(ObjectRecursionDepth)
            If Mode = ObjectRecursionDepth Then
                ' Same Kw follow-ups as IndicateManager: 1000 gives 1 after refreshing the
                ' display, -1 runs UpdateDcheck5(False), 0 runs SubtotalCommand, anything else
                ' gives 0.
                If Kw = 1000 Then
                    DisplayUpdate(False, False)
                    UpdateChkManager = 1
                ElseIf Kw = -1 Then
                    UpdateChkManager = UpdateDcheck5(False)
                ElseIf Kw = 0 Then
                    UpdateChkManager = SubtotalCommand()
                Else
                    UpdateChkManager = 0
                End If
                CurrentItemComplete()
            Else
                SetMode(OldMode)
                UpdateChkManager = 0
            End If
        Else
            SetMode(OldMode)
            UpdateChkManager = 0
        End If

        ' Final option 27 step. It closes with AfterApiProcessEnd rather than AfterApiProcess.
        If DOPL.GetOptionChar(OptionFlagsA, 27) = "L"c Then
            Try
                BeforeApiProcess(128)
                WorkBool = ga()
            Catch Ex As Exception
                ApiErrorProcess(128, Ex)
                WorkBool = True
            End Try
            AfterApiProcessEnd(128)
        Else
            WorkBool = True
        End If
        EntryEndProcess()
        ObjectRecursionDepth = 0
        kj()
        If Mode = 4 Then
            RefreshCurrentItem()
        End If

    End Function

    ''' <summary>
    ''' Mode 2 step for code 1. It does not call SetMode: SubtotalCommand runs only if the form is
    ''' already in mode 2, otherwise the result is 0. It closes like the other managers and
    ''' refreshes the current item only in mode 2.
    ''' </summary>
    Private Function DisplayEntryManager(OldMode As Integer, Kw As Integer, VariableHostXVFlag As Boolean) As Integer


        ObjectRecursionDepth = 2


        If Mode = ObjectRecursionDepth Then
            DisplayEntryManager = SubtotalCommand()
            CurrentItemComplete()
        Else
            DisplayEntryManager = 0
        End If

        EntryEndProcess()
        ObjectRecursionDepth = 0
        kj()
        If Mode = 2 Then
            RefreshCurrentItem()
        End If

    End Function

    ''' <summary>
    ''' Cancels the current row, first in the body set and then in the E set. In mode 3 it only
    ''' beeps and moves the cursor to 0.
    ''' </summary>
    Private Sub CancelPoint()
        If Mode = 3 Then
            Beep()
            SetCursor(0)
        Else


            If GodtDeManaged() = True Then


                ' When the active row lies before the current one, the "ClearDe" hook handles the
                ' cancel. The whole method then exits, skipping the E set and the InitValStatus
                ' reset.
                If ActiveDe <> -1 AndAlso ActiveDe < De Then
                    WorkBool = InvokeEntry("ClearDe")
                    Exit Sub
                End If

                Dim ok As Boolean
                ' Option character 26 decides whether the cancel is confirmed. A False answer
                ' leaves every row untouched; a failing "L" check counts as confirmed.
                Dim opt As Char = DOPL.GetOptionChar(OptionFlagsA, 26)
                If RunOptionLocalPiece AndAlso opt = "C"c Then
                    EventProcessAS(4300)
                    ok = EventBoolResult
                ElseIf opt = "L"c Then
                    SavedWorkInteger = WorkInteger
                    Try
                        BeforeApiProcess(127)
                        ok = CancelPointCnow()
                    Catch Ex As Exception
                        ApiErrorProcess(127, Ex)
                        ok = True
                    End Try
                    AfterApiProcess(127)
                Else
                    ok = True
                End If


                If ok = False Then Exit Sub

                ' A cancel leaves nothing to undo.
                UndoDeOp = 0


                CheckItemR(De)
                ' A row that now checks as complete is no longer the active one. SearchDe(-1) then
                ' picks the new active row.
                If ItemComplete(De) Then
                    ActiveDe = -1
                End If
                CheckBoxIndicated(De)
                ActiveDe = SearchDe(-1)
                ' With no rows left, the body is rebuilt from record 1, the row offsets are
                ' recomputed and the dummy row at De is cleared.
                If LastDe = 0 Then
                    InitializeByDeRecord(1)
                    DerivedOrigin = String.Empty

                    PxDe = BodyV * De
                    PxEDe = EBodyV * De
                    ClearDummyAtDe(True)
                    LastDe = 0

                    SetCursor(0)
                Else
                    DerivedOrigin = String.Empty
                    DoINITialize(True)

                    ' If the row before the last one is complete, the row count shrinks by one and
                    ' the cursor moves on. For example, LastDe 3 with row 2 complete gives LastDe
                    ' 2.
                    If ItemComplete(LastDe - 1) Then
                        LastDe = LastDe - 1
                        CursorDirection = 4
                        WorkBool = TheEndOfAppendable(Tx)
                    Else
                        SetCursor(0)
                    End If
                End If

                RefreshDeState()
            End If


            ' Same cancel for the E rows, using ActiveEDe, LastEDe, SEItemComplete and the E
            ' variants of the reset calls.
            If GodtEDeManaged() = True Then


                If ActiveEDe <> -1 AndAlso ActiveEDe < De Then
                    WorkBool = InvokeEntry("ClearDe")
                    Exit Sub
                End If

                Dim ok As Boolean
                Dim opt As Char = DOPL.GetOptionChar(OptionFlagsA, 26)
                If RunOptionLocalPiece AndAlso opt = "C"c Then
                    EventProcessAS(4300)
                    ok = EventBoolResult
                ElseIf opt = "L"c Then
                    SavedWorkInteger = WorkInteger
                    Try
                        BeforeApiProcess(127)
                        ok = CancelPointCnow()
                    Catch Ex As Exception
                        ApiErrorProcess(127, Ex)
                        ok = True
                    End Try
                    AfterApiProcess(127)
                Else
                    ok = True
                End If


                If ok = False Then Exit Sub


                UndoEDeOp = 0


                CheckItemR(De)
                If SEItemComplete(De) Then
                    ActiveEDe = -1
                End If
                CheckBoxIndicated(De)
                ActiveEDe = SearchEDe(-1)
                If LastEDe = 0 Then
                    InitializeByDeRecordEDe(1)
                    DerivedOrigin = String.Empty

                    PxDe = BodyV * De
                    PxEDe = EBodyV * De
                    ClearDummyAtDeE(True)
                    LastEDe = 0

                    SetCursor(0)
                Else
                    DerivedOrigin = String.Empty
                    SCT_DoINITialize(True)

                    If SEItemComplete(LastEDe - 1) Then
                        LastEDe = LastEDe - 1
                        CursorDirection = 4
                        WorkBool = TheEndOfAppendable(Tx)
                    Else
                        SetCursor(0)
                    End If
                End If

                RefreshEDeState()

            End If


            '-----------------------------------------------------------------------------
            InitValStatus = 0       '%%20131129

        End If

    End Sub

    ''' <summary>
    ''' Deletes the current row from the body set and then from the E set, recording it for undo.
    ''' The active-row and undo state is logged before and after.
    ''' </summary>
    Friend Overrides Sub DeleteDeManager()
        DOPL.WriteLog("DeleteDeManager1:  ActiveDe=" & ActiveDe.ToString _
                & ", UndoDeOp=" & UndoDeOp.ToString _
                & ", UndoDeNo=" & UndoDeNo.ToString)
        If Mode = 3 Then
            Beep()
            SetCursor(0)
        Else


            If GodtDeManaged() = True Then


                Dim lastFlag As Integer

                ' Marks the deletion as hitting the last row. For example, LastDe 4 with De 3 and
                ' an active row gives isLast True; with ActiveDe -1 it is always False.
                If ActiveDe < 0 OrElse De <> LastDe - 1 Then
                    lastFlag = 0
                Else
                    lastFlag = 1
                End If

                Dim isLast As Boolean = lastFlag <> 0
                ' Recorded so a later undo knows a delete (2) of row De happened.
                UndoDeOp = 2
                UndoDeNo = De
                CheckItemR(De)

                ' Body-data mode: only the safeguard and the row count are adjusted; the data
                ' rewrite steps below are skipped.
                If RepeatBlock AndAlso RunOptionLocalPiece AndAlso BodyDataMode Then    '%%20140515 ' BODYデータモード対応

                    SCT_SafeGuard()

                    ActiveDe = SearchDe(-1)
                    If LastDe = 0 Then
                        DerivedOrigin = String.Empty

                        PxDe = BodyV * De
                        PxEDe = EBodyV * De

                        SetCursor(0)
                    Else
                        DerivedOrigin = String.Empty

                        If ItemComplete(LastDe - 1) Then

                            LastDe = LastDe - 1
                            ' OriginalLastDe is shifted too when the deleted row lay before it, so
                            ' it keeps pointing at the same original row.
                            If De < OriginalLastDe Then  '%%20141029 
                                OriginalLastDe = OriginalLastDe - 1
                            End If

                            CursorDirection = 4
                            WorkBool = TheEndOfAppendable(Tx)
                        Else
                            SetCursor(0)
                        End If
                    End If

                Else

                    If ItemComplete(De) Then ActiveDe = -1

                    CheckBoxIndicated(De)


                    ActiveDe = SearchDe(-1)
                    If LastDe = 0 Then
                        DerivedOrigin = String.Empty

                        PxDe = BodyV * De
                        PxEDe = EBodyV * De
                        ClearDummyAtDe(True)

                        SetCursor(0)
                    Else
                        DerivedOrigin = String.Empty
                        DoINITialize(True)

                        ' Row data is written for the active row by temporarily pointing De and
                        ' De2 at it. Both are restored afterwards so the checks below still refer
                        ' to the deleted row.
                        If ActiveDe >= 0 Then
                            Dim Rc As Integer = De
                            Dim Rd As Integer = De2
                            De = ActiveDe
                            De2 = ActiveDe
                            SetDeData(False)
                            De = Rc
                            De2 = Rd

                        End If

                        ' The cursor and count adjustment depend on the case. At the end of a set
                        ' that cannot grow, only the cursor moves. When an inner row was deleted
                        ' and the new last row is complete, the count shrinks. When the last row
                        ' was deleted, the cursor moves and, if that row is still active, its data
                        ' is written, the count shrinks and the active marker is cleared.
                        If De = LastDe AndAlso DeAppendable = False Then
                            WorkBool = TheEndOfAppendable(Tx)
                        ElseIf isLast = False AndAlso ItemComplete(LastDe - 1) Then
                            LastDe = LastDe - 1
                            If De < OriginalLastDe Then  '%%20141029 
                                OriginalLastDe = OriginalLastDe - 1
                            End If

                            CursorDirection = 4
                            WorkBool = TheEndOfAppendable(Tx)
                        ElseIf isLast = True Then
                            CursorDirection = 4
                            WorkBool = TheEndOfAppendable(Tx)
                            If De = ActiveDe Then
                                SetDeData(False)
                                LastDe = LastDe - 1
                                ActiveDe = -1
                            End If
                        Else
                            SetCursor(0)
                        End If
                    End If

                End If
                RefreshDeState()
            End If


            ' Same deletion for the E rows, with their own undo fields, OriginalLastEDe and
            ' EDeAppendable.
            If GodtEDeManaged() = True Then

                Dim lastFlag As Integer

                If ActiveEDe < 0 OrElse De <> LastEDe - 1 Then
                    lastFlag = 0
                Else
                    lastFlag = 1
                End If

                Dim isLast As Boolean = lastFlag <> 0
                UndoEDeOp = 2
                UndoEDeNo = De
                CheckItemR(De)

                If RepeatBlock AndAlso RunOptionLocalPiece AndAlso BodyDataMode Then    '%%20140515 ' BODYデータモード対応

                    SCT_SafeGuard()

                    ActiveEDe = SearchEDe(-1)
                    If LastEDe = 0 Then
                        DerivedOrigin = String.Empty

                        PxDe = BodyV * De
                        PxEDe = EBodyV * De

                        SetCursor(0)
                    Else
                        DerivedOrigin = String.Empty

                        If SEItemComplete(LastEDe - 1) Then

                            LastEDe = LastEDe - 1
                            If De < OriginalLastEDe Then  '%%20141029 
                                OriginalLastEDe = OriginalLastEDe - 1
                            End If

                            CursorDirection = 4
                            WorkBool = TheEndOfAppendable(Tx)
                        Else
                            SetCursor(0)
                        End If
                    End If

                Else

                    If SEItemComplete(De) Then ActiveEDe = -1

                    CheckBoxIndicated(De)


                    ActiveEDe = SearchEDe(-1)
                    If LastEDe = 0 Then
                        DerivedOrigin = String.Empty

                        PxDe = BodyV * De
                        PxEDe = EBodyV * De
                        ClearDummyAtDeE(True)

                        SetCursor(0)
                    Else
                        DerivedOrigin = String.Empty
                        SCT_DoINITialize(True)

                        If ActiveEDe >= 0 Then
                            Dim Rc As Integer = De
                            Dim Rd As Integer = De2
                            De = ActiveEDe
                            De2 = ActiveEDe
                            SetDeData(False)
                            De = Rc
                            De2 = Rd

                        End If

                        If De = LastEDe AndAlso EDeAppendable = False Then   '%%20151002
                            WorkBool = TheEndOfAppendable(Tx)
                        ElseIf isLast = False AndAlso SEItemComplete(LastEDe - 1) Then
                            LastEDe = LastEDe - 1
                            If De < OriginalLastEDe Then  '%%20141029 
                                OriginalLastEDe = OriginalLastEDe - 1
                            End If

                            CursorDirection = 4
                            WorkBool = TheEndOfAppendable(Tx)
                        ElseIf isLast = True Then
                            CursorDirection = 4
                            WorkBool = TheEndOfAppendable(Tx)
                            If De = ActiveEDe Then
                                SetDeData(False)
                                LastEDe = LastEDe - 1
                                ActiveEDe = -1
                            End If
                        Else
                            SetCursor(0)
                        End If
                    End If

                End If
                RefreshEDeState()
            End If

            '-----------------------------------------------------------------------------
            InitValStatus = 0       '%%20131129
            DOPL.WriteLog("DeleteDeManager2:  ActiveDe=" & ActiveDe.ToString _
                    & ", UndoDeOp=" & UndoDeOp.ToString _
                    & ", UndoDeNo=" & UndoDeNo.ToString)


        End If

    End Sub


    ''' <summary>
    ''' Light delete step: the active marker is dropped if the row checks as complete and the view
    ''' is refreshed. No undo state or row count is changed.
    ''' </summary>
    Friend Sub DeleteDeManagerL()

        If GodtDeManaged() = True Then
            If ItemComplete(De) Then
                ActiveDe = -1
            End If
            CheckBoxIndicated(De)
            UpdateDeView()
        End If

        If GodtEDeManaged() = True Then
            If SEItemComplete(De) Then
                ActiveEDe = -1
            End If
            CheckBoxIndicated(De)
            UpdateDeView()
        End If

    End Sub

    ''' <summary>
    ''' Inserts a row at De in the body set and then in the E set. It returns -2 when a row was
    ''' replicated from the one before it (or by ReplicateBodyData) and 0 otherwise, including in
    ''' mode 3, where it only beeps.
    ''' </summary>
    Friend Overrides Function InsertDeManager() As Integer
        Dim wref As Integer = 0     '%%20140519 追加 

        If Mode = 3 Then
            Beep()
            SetCursor(0)
        Else
            If GodtDeManaged() = True Then


                ' Aligns ActiveDe with the row that SearchDe(-1) reports before guarding the
                ' insert.
                If SearchDe(-1) <> ActiveDe Then
                    ActiveDe = SearchDe(-1)
                End If


                InsertSafeGuard()

                ' With an active row the insert proceeds. Without one, a full set (for example,
                ' LastDe 11 with MaxDe 10) goes to the "InsertDe" hook and returns at once,
                ' skipping the E set.
                If ActiveDe >= 0 Then
                ElseIf LastDe > MaxDe Then
                    WorkBool = InvokeEntry("InsertDe")
                    ColorizeDownArrowBODY()
                    Return wref
                End If


                If RepeatBlock AndAlso RunOptionLocalPiece AndAlso BodyDataMode Then    '%%20140515 'BODYデータモード対応

                    BodyReplicated = False

                    ReplicateBodyData()

                    If BodyReplicated = True Then wref = -2   '%%20140324 Plural Dialog

                    ZKFlag = True   '%%20140515

                    PxDe = BodyV * De

                    PxEDe = EBodyV * De
                    ' The item at Px must have a status from 1 to 5 or still hold its initial
                    ' status; any other value throws.
                    If ItemAt(Px).StatusC < 1 OrElse ItemAt(Px).StatusC >= 6 Then
                        If ItemAt(Px).StatusC <> ItemAt(Px).InitialStatus Then
                            Throw New WorkFrameException("23,StatusF")
                        End If
                    End If

                    ' ZKFlag is raised only for the status check and ValidateChangedItemCoveredC
                    ' and lowered afterwards.
                    ValidateChangedItemCoveredC(2, ItemAt(Px).InitialStatus)
                    ZKFlag = False   '%%20140515

                Else

                    If ActiveDe >= 0 Then
                        CheckBoxIndicated(ActiveDe)
                        ' When the active row lies before De, the preceding row is copied in and
                        ' OrigPx points one body width back. For example, Px 20 with BodyV 5 gives
                        ' OrigPx 15.
                        If ActiveDe < De Then    '%%20130604
                            ReplicateDeData(De - 1)
                            OrigPx = Px - BodyV
                            wref = -2       '%%20140324 Plural Dialog
                        End If
                    End If

                    UndoDeOp = 0
                    ' A new insert clears the pending undo, and the slot at De is reserved before
                    ' its items are validated.
                    ReserveDeData(De)

                    ZKFlag = True
                    PxDe = BodyV * De
                    PxEDe = EBodyV * De
                    If ItemAt(Px).StatusC < 1 OrElse ItemAt(Px).StatusC >= 6 Then
                        If ItemAt(Px).StatusC <> ItemAt(Px).InitialStatus Then
                            Throw New WorkFrameException("23,StatusF")
                        End If
                    End If

                    ValidateChangedItemCoveredC(2, ItemAt(Px).InitialStatus)
                    ZKFlag = False

                End If
                ' A row inserted at or beyond the original end becomes the active row.
                If De >= OriginalLastDe Then ActiveDe = De   '%%20130604
                ColorizeDownArrowBODY()
                RefreshDeState()
            End If

            ' Same insert for the E rows, with MaxEDe, EBodyV for OrigPx,
            ' ValidateChangedItemCoveredE and its own error code.
            If GodtEDeManaged() = True Then


                If SearchEDe(-1) <> ActiveEDe Then
                    ActiveEDe = SearchEDe(-1)
                End If


                InsertSafeGuard()

                If ActiveEDe >= 0 Then
                ElseIf LastEDe > MaxEDe Then
                    WorkBool = InvokeEntry("InsertDe")
                    ColorizeDownArrowBODY()
                    Return wref
                End If


                If RepeatBlock AndAlso RunOptionLocalPiece AndAlso BodyDataMode Then    '%%20140515 'BODYデータモード対応

                    BodyReplicated = False

                    ReplicateBodyData()

                    If BodyReplicated = True Then wref = -2   '%%20140324 Plural Dialog

                    ZKFlag = True   '%%20140515

                    PxDe = BodyV * De

                    PxEDe = EBodyV * De
                    If ItemAt(Px).StatusC < 1 OrElse ItemAt(Px).StatusC >= 6 Then
                        If ItemAt(Px).StatusC <> ItemAt(Px).InitialStatus Then
                            Throw New WorkFrameException("33,StatusF")
                        End If
                    End If

                    ValidateChangedItemCoveredE(2, ItemAt(Px).InitialStatus)
                    ZKFlag = False   '%%20140515

                Else

                    If ActiveEDe >= 0 Then
                        CheckBoxIndicated(ActiveEDe)
                        If ActiveEDe < De Then    '%%20130604
                            ReplicateDeData(De - 1)
                            OrigPx = Px - EBodyV
                            wref = -2       '%%20140324 Plural Dialog
                        End If
                    End If

                    UndoEDeOp = 0
                    ReserveDeData(De)

                    ZKFlag = True
                    PxDe = BodyV * De
                    PxEDe = EBodyV * De
                    If ItemAt(Px).StatusC < 1 OrElse ItemAt(Px).StatusC >= 6 Then
                        If ItemAt(Px).StatusC <> ItemAt(Px).InitialStatus Then
                            Throw New WorkFrameException("33,StatusF")
                        End If
                    End If

                    ValidateChangedItemCoveredE(2, ItemAt(Px).InitialStatus)
                    ZKFlag = False

                End If
                If De >= OriginalLastEDe Then ActiveEDe = De   '%%20130604
                ColorizeDownArrowBODY()
                RefreshEDeState()
            End If


            '-----------------------------------------------------------------------------
            InitValStatus = 0       '%%20131129

        End If

        Return wref '%%20140519
    End Function

End Class
