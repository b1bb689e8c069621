' Implements the line and item editing commands of a form with a fixed part, two repeating line
' areas (BODY and EBODY) and a tail, along with update and add confirmation and arrow-key movement
' between stop positions. Most commands share one shape. They refuse in Mode 3, pick the area from
' the cursor position Tx, and may consult a hook chosen by a character from DOPL.君(DEFDefine, n):
' "C" runs a local piece, "L" runs a macro, and anything else approves. They then edit the line
' buffers and bring LastDe/LastEDe, OrgBodyDe/OrgEBodyDe and the scroll count back in step. CutDe
' and EraseItem record an undo kind and a line number, which RedoDeOp replays once; DeleteDe and
' InsertDe clear that record, and PercentageSign clears it on an active line. Whenever the update
' and add paths set PresentOperation to a pending mode, they reset it to 0 before returning
' normally.
Partial Public MustInherit Class FormLocalOrOp
    Inherits FormPlatform

#Region "変数"
    '*** UndoDeNo   削除行取消し用   2010/09/01

    '*** UndoDeOp  取消し区分 2010/09/01
#End Region

    ''' <summary>
    ''' Tries to switch into Mode 3, but only when ThisBlockOnly is set. The hook chosen by
    ''' DOPL.君(DEFDefine, 3) can veto the switch. A macro that throws is reported through k1 and
    ''' then counts as approval, so a failing script does not block the change.
    ''' </summary>
    Private Sub UpdateOption(ByVal PrevMode As Integer) '2771UpdateOption
        Dim WkRet As Boolean
        Dim DefChar As Char

        If ThisBlockOnly Then
            ' PresentOperation holds the target mode while the hook runs and is reset to 0 once
            ' the attempt is over.
            PresentOperation = 3
            DefChar = DOPL.君(DEFDefine, 3)
            If RunOptionLocalPiece AndAlso DefChar = "C"c Then
                RunLocalPiece(4900)
                ' ReturnBool carries the local piece's answer back after RunLocalPiece.
                WkRet = ReturnBool
            ElseIf DefChar = "L"c Then
                Try
                    ' SetStr, k1 and EndOfMacro all receive 104, so the macro call is bracketed
                    ' the same way whether gn returns or throws.
                    SetStr(104)
                    WkRet = gn()
                Catch ea As Exception
                    k1(104, ea)
                    WkRet = True
                End Try
                EndOfMacro(104)
            Else
                WkRet = True
            End If
            ' SetMode can refuse the change, and comparing Mode with PresentOperation afterwards
            ' detects that. The form is therefore left either in the requested mode or back in
            ' PrevMode.
            If WkRet Then
                SetMode(PresentOperation)
                If Mode <> PresentOperation Then
                    SetMode(PrevMode)
                End If
            Else
                SetMode(PrevMode)
            End If
            ScrlBarDisabled()
            PresentOperation = 0
            kj() '2010/07/20
            ' PrtDeNo is reset only when the switch to Mode 3 actually took effect.
            If Mode = 3 Then '訂正
                PrtDeNo = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Confirms and runs an update. It returns 0 when nothing was done, 1 after a finished or
    ''' piece-handled update, 3 when a saved KeepPx position is still set, or whatever
    ''' ExecUpdate/ExecUpdateBack return. UpdKind picks the work: 1000 updates everything, -1 uses
    ''' ExecUpdateBack, 0 uses ExecUpdate, and any other value runs the hooks but returns 0.
    ''' </summary>
    Private Function UpdateChkManager(ByVal PrevMode As Integer, ByVal UpdKind As Integer, ByVal CheckUpdate As Boolean) As Integer
        Dim Ret As Integer
        Dim CalcResult As Boolean
        Dim DefChar As Char
        Dim Result As Integer
        Dim SaveKeepPx As Integer

        ' Skips the update and returns 0 when all of these hold: checking is requested outside
        ' Mode 2, InitValStatus differs from Mode, this is not an update-all, no operation is
        ' pending, and 嶂("UpdateC") returns True. Because of AndAlso, 嶂 is called only after every
        ' earlier condition has held.
        If CheckUpdate AndAlso Mode <> 2 AndAlso InitValStatus <> Mode AndAlso UpdKind <> 1000 AndAlso PresentOperation = 0 AndAlso 嶂("UpdateC") Then
            Ret = 0
        Else
            ' Mode 4 is the pending operation for the whole update, and the hook at position 20
            ' decides whether it goes ahead.
            PresentOperation = 4
            DefChar = DOPL.君(DEFDefine, 20)
            If RunOptionLocalPiece AndAlso DefChar = "C"c Then
                ' The second argument is True for any UpdKind other than 0. PieceResult then
                ' selects one of three outcomes, and any other value throws.
                RunLocalPieceEx(2100, Not (UpdKind = 0))
                ' Result 121 means the piece only answered yes or no, and that answer continues
                ' through the normal SetMode path below.
                If PieceResult = 121 Then
                    CalcResult = ReturnBool
                Else
                    If PieceResult = 120 Then
                        ' Result 120 means the piece did the work itself. KeepPx is captured
                        ' before the current record is reloaded or redisplayed and written back
                        ' afterwards, so a saved position survives the refresh. For example,
                        ' KeepPx = 7 on entry ends as KeepPx = 7 with a return of 3.
                        SaveKeepPx = KeepPx
                        If Not 嶂("Current") Then
                            ReadCurrent(CurrentKey, False)
                        Else
                            ReDisplay()
                            ClearChanged()
                        End If
                        ' The post hook at position 27 runs after every outcome. A throwing macro
                        ' again counts as success, and WorkBool simply receives the answer.
                        If DOPL.君(DEFDefine, 27) = "L"c Then
                            Try
                                SetStr(128)
                                WorkBool = ga()
                            Catch ea As Exception
                                k1(128, ea)
                                WorkBool = True
                            End Try
                            EndOfMacro(128)
                        Else
                            WorkBool = True
                        End If
                        ScrlBarDisabled()
                        PresentOperation = 0
                        kj()
                        If Mode = 4 Then
                            PrtDeNo = 1
                        End If
                        If SaveKeepPx <> -1 Then
                            KeepPx = SaveKeepPx
                            Return 3
                        End If
                        Return 1
                    End If
                    If PieceResult = 213 Then
                        ' Result 213 redisplays with False and clears change tracking, then
                        ' requires Mode to already be 4; any other mode raises an exception.
                        ReDisplay(False)
                        ClearChanged()
                        If Mode <> 4 Then
                            Throw New WorkFrameException("17710,UpdateChkManager")
                        End If
                        If DOPL.君(DEFDefine, 27) = "L"c Then
                            Try
                                SetStr(128)
                                WorkBool = ga()
                            Catch ea As Exception
                                k1(128, ea)
                                WorkBool = True
                            End Try
                            EndOfMacro(128)
                        Else
                            WorkBool = True
                        End If
                        ScrlBarDisabled()
                        PresentOperation = 0
                        kj()
                        If Mode = 4 Then
                            PrtDeNo = 1
                        End If
                        ' Unlike the 120 branch, nothing is restored here, and the current KeepPx
                        ' alone decides between 3 and 1.
                        If KeepPx <> -1 Then
                            Return 3
                        End If
                        Return 1
                    End If
                    ' Reached only when PieceResult is none of 121, 120 or 213.
                    Throw New WorkFrameException("17720,UpdateChkManager")
                End If
            ElseIf DefChar = "L"c Then
                Try
                    SetStr(121)
                    ' A throwing macro is logged through k1 and treated as approval.
                    CalcResult = gz()
                Catch ea As Exception
                    k1(121, ea)
                    CalcResult = True
                End Try
                EndOfMacro(121)
            Else
                CalcResult = True
            End If
            If CalcResult Then
                ' The update runs only if SetMode really entered Mode 4; otherwise PrevMode is
                ' restored and the result is 0. For example, with UpdKind = -1, an approving hook
                ' and a successful SetMode(4), the result is whatever ExecUpdateBack(False)
                ' returns.
                SetMode(PresentOperation)
                If Mode = PresentOperation Then
                    If UpdKind = 1000 Then
                        ExecUpdateAll(False)
                        Result = 1
                    ElseIf UpdKind = -1 Then
                        Result = ExecUpdateBack(False)
                    ElseIf UpdKind = 0 Then
                        Result = ExecUpdate()
                    Else
                        Result = 0
                    End If
                    ' Change tracking is cleared only after an update was attempted in Mode 4.
                    ClearChanged()
                Else
                    SetMode(PrevMode)
                    Result = 0
                End If
            Else
                SetMode(PrevMode)
                Result = 0
            End If
            If DOPL.君(DEFDefine, 27) = "L"c Then
                Try
                    SetStr(128)
                    WorkBool = ga()
                Catch ea As Exception
                    k1(128, ea)
                    WorkBool = True
                End Try
                ' This common ending uses EndOfMacroEx, while the two piece branches above end
                ' with EndOfMacro.
                EndOfMacroEx(128)
            Else
                WorkBool = True
            End If
            ScrlBarDisabled()
            PresentOperation = 0
            kj()
            ' PrtDeNo becomes 1 only when the form ended up in Mode 4.
            If Mode = 4 Then
                PrtDeNo = 1
            End If
            Ret = Result
        End If
        Return Ret
    End Function

    ''' <summary>
    ''' Runs the add write only when Mode is already 2. Unlike UpdateChkManager, it consults no hook
    ''' and never calls SetMode. In any other mode it returns 0 and performs only the cleanup.
    ''' </summary>
    Private Function AddChkManager(ByVal PrevMode As Integer, ByVal UpdKind As Integer, ByVal CheckUpdate As Boolean) As Integer
        Dim Result As Integer

        ' PresentOperation is set to 2 and compared with Mode. For example, Mode = 2 runs
        ' ExecUpdate, while Mode = 4 returns 0 without writing.
        PresentOperation = 2
        If Mode = PresentOperation Then
            Result = ExecUpdate()
            ClearChanged()
        Else
            Result = 0
        End If
        ScrlBarDisabled()
        PresentOperation = 0
        kj()
        If Mode = 2 Then
            PrtDeNo = 1
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Deletes the cursor line in whichever repeating area holds Tx, once the hook at position 26
    ''' approves. In Mode 3 it beeps and moves the cursor to position 0.
    ''' </summary>
    Private Sub DeleteDe()
        Dim CalcResult As Boolean
        Dim DefChar As Char

        If Mode = 3 Then
            Beep()
            SetCursor(0)
        Else
            '*** BODY行削除   2012/08/09
            If Tx >= BodyTx AndAlso Tx < EBodyTx Then
                ' A pending line OrgBodyDe above the cursor line blocks the delete. 嶂("ClearDe")
                ' is called instead, and nothing else changes, including InitValStatus.
                If OrgBodyDe <> -1 AndAlso OrgBodyDe < De Then
                    WorkBool = 嶂("ClearDe")
                    Exit Sub
                End If
                DefChar = DOPL.君(DEFDefine, 26)
                If RunOptionLocalPiece AndAlso DefChar = "C"c Then
                    RunLocalPiece(4300)
                    CalcResult = ReturnBool
                ElseIf DefChar = "L"c Then
                    Try
                        SetStr(127)
                        CalcResult = gj()
                    Catch ea As Exception
                        k1(127, ea)
                        CalcResult = True
                    End Try
                    EndOfMacro(127)
                Else
                    CalcResult = True
                End If
                ' A vetoed delete leaves every buffer and counter untouched.
                If Not CalcResult Then Exit Sub
                ' Clearing the undo kind makes a later RedoDeOp beep instead of restoring a line
                ' from an earlier cut or erase.
                UndoDeOp = 0 'new 2010/09/02
                SetBTxscBto(De) '←削除対象
                ' If the removed line is the pending one, the marker is dropped before the buffers
                ' shift, and it is then recomputed from GetBodyDe(-1).
                If IsActiveBodyDe(De) Then OrgBodyDe = -1 '2010/09/07
                AvoidBodyLastDe(De)
                OrgBodyDe = GetBodyDe(-1)
                ' With no lines left, the area is reset and the cursor goes to position 0.
                ' Otherwise the last line is moved; if the new last line is active, LastDe shrinks
                ' by one and the cursor steps sideways in direction 4.
                If LastDe = 0 Then
                    ClearAllVar(1)
                    DerivedOrigin = String.Empty 'Tuning
                    ' These are the item indexes of the line start in each area. For example,
                    ' BodyV = 5 and De = 3 give PxDe = 15, and EBodyV = 4 gives PxEDe = 12.
                    PxDe = BodyV * De
                    PxEDe = EBodyV * De
                    ClearDerivedPG() 'Tuning 画面出力の文字がなくなった時
                    LastDe = 0
                    SetCursor(0)
                Else
                    DerivedOrigin = String.Empty 'Tuning
                    MoveBodyLastDe() 'Tuning
                    If IsActiveBodyDe(LastDe - 1) Then
                        LastDe = LastDe - 1
                        CursorDirection = 4
                        WorkBool = CursorLeftRight(Tx)
                    Else
                        SetCursor(0)
                    End If
                End If
                ' The scroll count is recomputed after every completed delete so the bar matches
                ' the new LastDe.
                AdjustScrlCount()
            End If
            '*** EBODY行削除   2012/08/09
            If Tx >= EBodyTx AndAlso Tx < TailTx Then
                ' This is the EBODY counterpart, using LastEDe, OrgEBodyDe, UndoEDeOp and the E
                ' variants of the clear and scroll calls. It shares AvoidBodyLastDe and
                ' SetBTxscBto with BODY. The two Tx ranges do not overlap, so at most one block
                ' runs.
                If OrgEBodyDe <> -1 AndAlso OrgEBodyDe < De Then
                    WorkBool = 嶂("ClearDe")
                    Exit Sub
                End If
                DefChar = DOPL.君(DEFDefine, 26)
                If RunOptionLocalPiece AndAlso DefChar = "C"c Then
                    RunLocalPiece(4300)
                    CalcResult = ReturnBool
                ElseIf DefChar = "L"c Then
                    Try
                        SetStr(127)
                        CalcResult = gj()
                    Catch ea As Exception
                        k1(127, ea)
                        CalcResult = True
                    End Try
                    EndOfMacro(127)
                Else
                    CalcResult = True
                End If
                If Not CalcResult Then Exit Sub
                UndoEDeOp = 0 'new 2010/09/02
                SetBTxscBto(De) '←削除対象
                If IsActiveEBodyDe(De) Then OrgEBodyDe = -1 '2010/09/07
                AvoidBodyLastDe(De)
                OrgEBodyDe = GetEBodyDe(-1)
                If LastEDe = 0 Then
                    ClearAllEVar(1)
                    DerivedOrigin = String.Empty 'Tuning
                    PxDe = BodyV * De
                    PxEDe = EBodyV * De
                    ClearDerivedEPG() 'Tuning 画面出力の文字がなくなった時
                    LastEDe = 0
                    SetCursor(0)
                Else
                    DerivedOrigin = String.Empty 'Tuning
                    MoveEBodyLastDe() 'Tuning
                    If IsActiveEBodyDe(LastEDe - 1) Then
                        LastEDe = LastEDe - 1
                        CursorDirection = 4
                        WorkBool = CursorLeftRight(Tx)
                    Else
                        SetCursor(0)
                    End If
                End If
                AdjustEScrlCount()
            End If
            ' Only a completed delete resets InitValStatus to 0, and UpdateChkManager's early skip
            ' compares that value with Mode.
            InitValStatus = 0
        End If
    End Sub

    ''' <summary>
    ''' Removes the cursor line like DeleteDe, but asks no hook and does not clear the remaining
    ''' variables when the area becomes empty. It records UndoDeOp = 2 with UndoDeNo = De (or the E
    ''' variants) so that RedoDeOp can reinsert the line once.
    ''' </summary>
    Private Sub CutDe()
        If Mode = 3 Then
            Beep()
            SetCursor(0)
        Else
            '*** BODY行削除   2012/08/09
            If Tx >= BodyTx AndAlso Tx < EBodyTx Then
                If OrgBodyDe <> -1 AndAlso OrgBodyDe < De Then 'TuneOK 2010/09/09
                    WorkBool = 嶂("ClearDe")
                    Exit Sub
                End If
                UndoDeOp = 2
                UndoDeNo = De    'TuneOK
                SetBTxscBto(De)
                If IsActiveBodyDe(De) Then OrgBodyDe = -1
                AvoidBodyLastDe(De)
                OrgBodyDe = GetBodyDe(-1)
                If LastDe = 0 Then
                    DerivedOrigin = String.Empty
                    PxDe = BodyV * De
                    PxEDe = EBodyV * De
                    ClearDerivedPG() 'TuneOK
                    SetCursor(0)
                Else
                    DerivedOrigin = String.Empty
                    MoveBodyLastDe() 'TuneOK
                    If IsActiveBodyDe(LastDe - 1) Then   'TuneOK
                        ' After LastDe shrinks, a 椰 past the cut line is lowered by one. For
                        ' example, De = 2 and 椰 = 5 give 椰 = 4, while De = 6 leaves 椰 at 5.
                        LastDe = LastDe - 1   'TuneOK
                        '*** 椰   2010/09/22
                        If De < 椰 Then
                            椰 = 椰 - 1
                        End If
                        CursorDirection = 4
                        WorkBool = CursorLeftRight(Tx)
                    Else
                        SetCursor(0)
                    End If
                End If
                AdjustScrlCount()    'TuneOK
            End If
            '*** EBODY行削除   2012/08/09
            If Tx >= EBodyTx AndAlso Tx < TailTx Then
                ' This is the EBODY counterpart, using LastEDe, OrgEBodyDe, UndoEDeOp/UndoEDeNo
                ' and 椚.
                If OrgEBodyDe <> -1 AndAlso OrgEBodyDe < De Then 'TuneOK 2010/09/09
                    WorkBool = 嶂("ClearDe")
                    Exit Sub
                End If
                UndoEDeOp = 2
                UndoEDeNo = De     'TuneOK
                SetBTxscBto(De)
                If IsActiveEBodyDe(De) Then OrgEBodyDe = -1
                AvoidBodyLastDe(De)
                OrgEBodyDe = GetEBodyDe(-1)
                If LastEDe = 0 Then
                    DerivedOrigin = String.Empty
                    PxDe = BodyV * De
                    PxEDe = EBodyV * De
                    ClearDerivedEPG() 'TuneOK
                    SetCursor(0)
                Else
                    DerivedOrigin = String.Empty
                    MoveEBodyLastDe() 'TuneOK
                    If IsActiveEBodyDe(LastEDe - 1) Then    'TuneOK
                        ' 椚 is adjusted by the same rule as 椰 in the BODY block.
                        LastEDe = LastEDe - 1   'TuneOK
                        '*** 椚   2010/09/22
                        If De < 椚 Then
                            椚 = 椚 - 1
                        End If
                        CursorDirection = 4
                        WorkBool = CursorLeftRight(Tx)
                    Else
                        SetCursor(0)
                    End If
                End If
                AdjustEScrlCount()    'TuneOK
            End If
            ' As in DeleteDe, only a completed cut resets InitValStatus.
            InitValStatus = 0
        End If
    End Sub

    ' 解説    : 行挿入（Ｆ５）
    Private Sub InsertDe()
        ' In Mode 3 it beeps and moves the cursor to position 0; otherwise a blank line is opened
        ' at De in the area holding Tx.
        If Mode = 3 Then
            Beep()
            SetCursor(0)
        Else
            '*** BODY行挿入   2010/09/01
            If Tx >= BodyTx AndAlso Tx < EBodyTx Then
                ' Insertion proceeds only when De > 0 and IsActiveBodyDe(De - 1) is False.
                ' Otherwise 嶂("CopyDe") is called. The OrElse guarantees that line -1 is never
                ' tested.
                If De = 0 OrElse IsActiveBodyDe(De - 1) Then    'TuneOK
                    WorkBool = 嶂("CopyDe")
                    Exit Sub
                End If
                CheckForItemBase() 'TuneOK
                ' The pending marker is refreshed from GetBodyDe(-1) so the checks below see the
                ' current state.
                If GetBodyDe(-1) <> OrgBodyDe Then
                    OrgBodyDe = GetBodyDe(-1)
                End If
                ' When a line is pending, it is moved out with AvoidBodyLastDe, and if it lies
                ' above the cursor, line De - 1 is copied as the new last line. When none is
                ' pending, a full area (LastDe > MaxDe) refuses the insert through 嶂("InsertDe").
                If OrgBodyDe >= 0 Then
                    AvoidBodyLastDe(OrgBodyDe)
                    If OrgBodyDe < De Then CopyBodyLastDe(De - 1) 'TuneOK
                ElseIf LastDe > MaxDe Then 'TuneOK
                    WorkBool = 嶂("InsertDe")
                    DelPutMsg() 'Tuning
                    Exit Sub
                End If
                ' 元のwBTxscB(De )を入れる
                CopyBTxscBto(De)  '2010/09/05
                ' 元のwBTxscB(De -1)を元のwBTxscB(De )に入れる
                SetBTxscBto(De - 1)
                ' SetBodyLastDe(De) completes the shift begun by the two buffer calls above.
                SetBodyLastDe(De)
                UndoDeOp = 0 'new 2010/09/02
                ' After an insert, the pending marker and the undo kind are both cleared, so
                ' RedoDeOp cannot replay an earlier cut or erase across an insert.
                OrgBodyDe = -1 'NextNextTuning かなり動きが変わった
                DerivedOrigin = String.Empty 'Tuning
                PxDe = BodyV * De
                PxEDe = EBodyV * De
                ClearDerivedPG() 'Tuning 画面出力の文字がなくなった時
                DelPutMsg() 'Tuning
                ' If the insert pushed LastDe past MaxDe, the method returns without recomputing
                ' the scroll count and without resetting InitValStatus.
                If LastDe > MaxDe Then 'Tuning
                    Exit Sub
                End If
                AdjustScrlCount()    'Tuning
            End If
            '*** EBODY行挿入   2010/09/08
            If Tx >= EBodyTx AndAlso Tx < TailTx Then
                If De = 0 OrElse (De = 1 AndAlso IsActiveEBodyDe(0)) Then    'TuneOK
                    WorkBool = 嶂("CopyDe")
                    Exit Sub
                End If 'TuneOK
                CheckForItemBase() 'TuneOK
                If GetEBodyDe(-1) <> OrgEBodyDe Then
                    OrgEBodyDe = GetEBodyDe(-1)
                End If
                ' The same pending and capacity rules as BODY apply, using OrgEBodyDe, LastEDe and
                ' MaxEDe.
                If OrgEBodyDe >= 0 Then
                    AvoidBodyLastDe(OrgEBodyDe)
                    If OrgEBodyDe < De Then CopyBodyLastDe(De - 1) 'TuneOK
                ElseIf LastEDe > MaxEDe Then 'TuneOK
                    WorkBool = 嶂("InsertDe")
                    DelPutMsg() 'Tuning
                    Exit Sub
                End If
                ' 元のwBTxscB(De )を入れる
                CopyBTxscBto(De)  '2010/09/05
                ' 元のwBTxscB(De -1)を元のwBTxscB(De )に入れる
                SetBTxscBto(De - 1)
                SetBodyLastDe(De)
                UndoEDeOp = 0 'new 2010/09/02
                OrgEBodyDe = -1 'NextNextTuning かなり動きが変わった
                DerivedOrigin = String.Empty 'Tuning
                PxDe = BodyV * De
                PxEDe = EBodyV * De
                ClearDerivedEPG() 'Tuning 画面出力の文字がなくなった時
                DelPutMsg() 'Tuning
                ' As in BODY, exceeding MaxEDe returns early, before the scroll count and
                ' InitValStatus are touched.
                If LastEDe > MaxEDe Then 'Tuning
                    Exit Sub
                End If
                AdjustEScrlCount()    'Tuning
            End If
            InitValStatus = 0
        End If
    End Sub

    ''' <summary>
    ''' Replays the last cut (kind 2) or erase (kind 1) one time. In Mode 3 it beeps and moves the
    ''' cursor to position 0.
    ''' </summary>
    Private Sub RedoDeOp() 'RedoDeOp
        Dim SaveLastDe As Integer
        Dim LastEDe9 As Integer

        If Mode = 3 Then
            Beep()
            SetCursor(0)
        Else
            ' The BODY block handles a cursor in BODY, and any cursor position when EBodyN is 0.
            If (Tx >= BodyTx AndAlso Tx < EBodyTx) OrElse EBodyN = 0 Then
                If GetBodyDe(-1) <> OrgBodyDe Then
                    OrgBodyDe = GetBodyDe(-1)
                End If
                ' GetNextRec is called with the recorded line before the undo kind is examined.
                GetNextRec(UndoDeNo)
                If UndoDeOp = 1 Then
                    ' Erase redo requires the recorded line to be active and no greater than
                    ' LastDe. If the cursor sits on the last line, LastDe is raised by one while
                    ' SetBodyLastDe runs. The raise is undone if the line is still active
                    ' afterwards; otherwise the derived output is cleared.
                    If IsActiveBodyDe(UndoDeNo) AndAlso UndoDeNo <= LastDe Then
                        SaveLastDe = LastDe
                        If De = LastDe Then
                            LastDe = LastDe + 1
                        End If
                        SetBodyLastDe(UndoDeNo)
                        If IsActiveBodyDe(UndoDeNo) Then
                            LastDe = SaveLastDe
                        Else
                            DerivedOrigin = String.Empty
                            ClearDerivedPG()
                        End If
                        OrgBodyDe = GetBodyDe(-1)
                    Else
                        Beep()
                    End If
                ElseIf UndoDeOp = 2 Then
                    ' Cut redo with a pending line beeps when the recorded line is at or past
                    ' LastDe; otherwise the pending line is moved out first. Without a pending
                    ' line, it refuses on a full area or when the line lies beyond LastDe. For
                    ' example, with LastDe = 4, UndoDeNo = 4 is refused in the first case and
                    ' accepted in the second.
                    If OrgBodyDe >= 0 Then
                        If UndoDeNo >= LastDe Then
                            ' These early exits return before UndoDeOp is cleared, so the redo can
                            ' be tried again.
                            Beep()
                            DelPutMsg() 'Tuning
                            Exit Sub
                        End If
                        AvoidBodyLastDe(OrgBodyDe)
                        If OrgBodyDe < De Then CopyBodyLastDe(De - 1)
                    Else
                        If LastDe > MaxDe Then
                            WorkBool = 嶂("InsertDe")
                            DelPutMsg() 'Tuning
                            Exit Sub
                        End If
                        If UndoDeNo > LastDe Then
                            Beep()
                            DelPutMsg() 'Tuning
                            Exit Sub
                        End If
                    End If
                    ' The saved buffers go back to the recorded line and SetBodyLastDe reinserts
                    ' it; after the active test, OrgBodyDe ends as GetBodyDe(-1).
                    CopyBTxscBto(UndoDeNo)
                    OrgBodyDe = GetBodyDe(-1)
                    SetBodyLastDe(UndoDeNo)
                    If IsActiveBodyDe(UndoDeNo) Then
                        OrgBodyDe = UndoDeNo
                    Else
                        DerivedOrigin = String.Empty
                        ClearDerivedPG()
                    End If
                    OrgBodyDe = GetBodyDe(-1)
                Else
                    Beep()
                End If
                ' A finished redo or an unknown kind clears the undo kind, so each recorded
                ' operation replays at most once.
                UndoDeOp = 0
                DelPutMsg() 'Tuning
                AdjustScrlCount()    'Tuning
            End If

            ' This is the EBODY counterpart. It handles a cursor in EBODY, and any cursor position
            ' when BodyN is 0.
            If (Tx >= EBodyTx AndAlso Tx < TailTx) OrElse BodyN = 0 Then
                If GetEBodyDe(-1) <> OrgEBodyDe Then
                    OrgEBodyDe = GetEBodyDe(-1)
                End If
                GetNextRec(UndoEDeNo)
                If UndoEDeOp = 1 Then
                    If IsActiveEBodyDe(UndoEDeNo) AndAlso UndoEDeNo <= LastEDe Then
                        ' LastEDe9 keeps LastEDe so the temporary raise can be undone, just as
                        ' SaveLastDe does for BODY.
                        LastEDe9 = LastEDe
                        If De = LastEDe Then
                            LastEDe = LastEDe + 1
                        End If
                        SetBodyLastDe(UndoEDeNo)
                        If IsActiveEBodyDe(UndoEDeNo) Then
                            LastEDe = LastEDe9
                        Else
                            DerivedOrigin = String.Empty
                            ClearDerivedEPG()
                        End If
                        OrgEBodyDe = GetEBodyDe(-1)
                    Else
                        Beep()
                    End If
                ElseIf UndoEDeOp = 2 Then
                    If OrgEBodyDe >= 0 Then
                        If UndoEDeNo >= LastEDe Then
                            Beep()
                            DelPutMsg() 'Tuning
                            Exit Sub
                        End If
                        AvoidBodyLastDe(OrgEBodyDe)
                        If OrgEBodyDe < De Then CopyBodyLastDe(De - 1)
                    Else
                        If LastEDe > MaxEDe Then
                            WorkBool = 嶂("InsertDe")
                            DelPutMsg() 'Tuning
                            Exit Sub
                        End If
                        If UndoEDeNo > LastEDe Then
                            Beep()
                            DelPutMsg() 'Tuning
                            Exit Sub
                        End If
                    End If
                    CopyBTxscBto(UndoEDeNo)
                    OrgEBodyDe = GetEBodyDe(-1)
                    SetBodyLastDe(UndoEDeNo)
                    If IsActiveEBodyDe(UndoEDeNo) Then
                        OrgEBodyDe = UndoEDeNo
                    Else
                        DerivedOrigin = String.Empty
                        ClearDerivedEPG()
                    End If
                    OrgEBodyDe = GetEBodyDe(-1) 'NextNextTuning
                Else
                    Beep()
                End If
                UndoEDeOp = 0
                DelPutMsg() 'Tuning
                AdjustEScrlCount()    'Tuning
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears the item under the cursor on a repeating line. It backs up the item's status and
    ''' records kind 1 with the line so that RedoDeOp can restore it. In Mode 3 it beeps; while
    ''' RecalcMode is set, nothing happens.
    ''' </summary>
    Private Sub EraseItem() '2771EraseItem
        If Mode = 3 Then
            Beep()
            SetCursor(0)
        Else
            If RecalcMode Then
            Else
                '*** BODY項目削除  2010/09/01
                If Tx >= BodyTx AndAlso Tx < EBodyTx Then
                    ' An erase is refused while a line is pending, and 嶂("ClearDe") is called
                    ' instead.
                    If OrgBodyDe >= 0 Then
                        WorkBool = 嶂("ClearDe")
                        Exit Sub
                    End If
                    ' The marker is recomputed from GetBodyDe(-1). If it now names a line, that
                    ' line is moved out and the line above the cursor is copied as the last line,
                    ' as InsertDe does.
                    If GetBodyDe(-1) <> OrgBodyDe Then
                        OrgBodyDe = GetBodyDe(-1)
                    End If
                    CheckForItemBase()
                    If OrgBodyDe >= 0 Then
                        AvoidBodyLastDe(OrgBodyDe)
                        If OrgBodyDe < De Then CopyBodyLastDe(De - 1) 'TuneOK
                    End If
                    UndoDeOp = 1 'new 2010/08/31
                    UndoDeNo = De
                    SetBTxscBto(De)
                    ' OperationFx is raised around the status change below and lowered after the
                    ' backup.
                    OperationFx = True 'NextTuning 弾く必要なし
                    PxDe = BodyV * De
                    PxEDe = EBodyV * De
                    ' StatusC must be 1 through 5 or equal to CuStatus; anything else throws
                    ' before the backup. For example, StatusC = 7 with CuStatus = 7 passes, while
                    ' StatusC = 7 with CuStatus = 2 throws.
                    If ItemBases(Px).StatusC >= 1 AndAlso ItemBases(Px).StatusC < 6 Then
                    ElseIf ItemBases(Px).StatusC = ItemBases(Px).CuStatus Then
                    Else
                        Throw New WorkFrameException("24,StatusF")
                    End If
                    StatusBackup_item(2, ItemBases(Px).CuStatus)
                    OperationFx = False
                    ' When De + 1 = LastDe, the marker is cleared, LastDe shrinks only while it
                    ' exceeds 椰, and the cursor moves sideways. For example, LastDe = 5, De = 4
                    ' and 椰 = 3 give LastDe = 4, while 椰 = 5 leaves it at 5. Lines below 椰 clear
                    ' the marker, and any other line becomes pending.
                    If De + 1 = LastDe Then
                        OrgBodyDe = -1
                        If LastDe > 椰 Then LastDe = LastDe - 1 'TuneOK
                        CursorDirection = 4
                        WorkBool = CursorLeftRight(Tx)
                    ElseIf De < 椰 Then
                        OrgBodyDe = -1
                    Else
                        OrgBodyDe = De
                    End If
                    DelPutMsg()
                    AdjustScrlCount()    'TuneOK
                End If

                '*** EBODY項目削除  2010/09/02
                If Tx >= EBodyTx AndAlso Tx < TailTx Then
                    ' EBODY follows the same steps with OrgEBodyDe, UndoEDeOp/UndoEDeNo, LastEDe,
                    ' 椚 and StatusBackup_Eitem.
                    If OrgEBodyDe >= 0 Then
                        WorkBool = 嶂("ClearDe")
                        Exit Sub
                    End If
                    If GetEBodyDe(-1) <> OrgEBodyDe Then
                        OrgEBodyDe = GetEBodyDe(-1)
                    End If
                    CheckForItemBase()
                    If OrgEBodyDe >= 0 Then
                        AvoidBodyLastDe(OrgEBodyDe)
                        If OrgEBodyDe < De Then CopyBodyLastDe(De - 1) 'TuneOK
                    End If
                    UndoEDeOp = 1 'new 2010/08/02
                    UndoEDeNo = De
                    SetBTxscBto(De)
                    OperationFx = True 'NextTuning 弾く必要なし
                    PxDe = BodyV * De
                    PxEDe = EBodyV * De
                    If ItemBases(Px).StatusC >= 1 AndAlso ItemBases(Px).StatusC < 6 Then
                    ElseIf ItemBases(Px).StatusC = ItemBases(Px).CuStatus Then
                    Else
                        Throw New WorkFrameException("34,StatusF")
                    End If
                    StatusBackup_Eitem(2, ItemBases(Px).CuStatus)
                    OperationFx = False
                    If De + 1 = LastEDe Then
                        OrgEBodyDe = -1
                        If LastEDe > 椚 Then LastEDe = LastEDe - 1
                        CursorDirection = 4
                        WorkBool = CursorLeftRight(Tx)
                    ElseIf De < 椚 Then
                        OrgEBodyDe = -1
                    Else
                        OrgEBodyDe = De
                    End If
                    DelPutMsg()
                    AdjustEScrlCount()    'TuneOK
                End If
                ' InitValStatus is reset only when not in RecalcMode and no refusal returned
                ' early.
                InitValStatus = 0
            End If
        End If

    End Sub

    ''' <summary>
    ''' Makes the previous value (exVal) the item's current value again and passes the value it
    ''' replaced to StringInit with status 8. WithCheck is passed through to StringInit, and
    ''' NoStringInit skips that call. Mode 3, or a Tx outside 0 through ControlsC - 1, does nothing.
    ''' </summary>
    Private Sub PercentageSign(ByVal WithCheck As Boolean, ByVal NoStringInit As Boolean) '2771PercentageSign
        Dim WkStr As Object     'Tuning
        Dim AbsLastDe As Integer
        Dim ItemBase_Px As ItemBase

        If Mode = 3 Then
        ElseIf Tx < 0 OrElse Tx >= ControlsC Then
        Else
            '*** 変換記述   2010/09/06
            ItemBase_Px = ItemBases(Px)
            OperationFx = True 'TuneOK
            ' This is the same status guard as in EraseItem: 1 through 5 or equal to CuStatus,
            ' otherwise throw.
            If ItemBase_Px.StatusC >= 1 AndAlso ItemBase_Px.StatusC < 6 Then
            ElseIf ItemBase_Px.StatusC = ItemBase_Px.CuStatus Then
            Else
                Throw New WorkFrameException("10,StatusF")
            End If

            StatusBackup(Px, ItemBase_Px.CuStatus)
            ' WkStr keeps the current value before it is overwritten, and it is what StringInit
            ' receives at the end.
            WkStr = ItemBase_Px.cuVal
            ItemBase_Px.cuVal = ItemBase_Px.exVal
            ItemBase_Px.Incoherent = True     'TuneOK
            ItemBase_Px.Reversal_and_Copy(ItemBase_Px.ExStatus)   'TuneOK
            OperationFx = False
            StatusClear(DriverSuper.STATUSCLEAR_AllClear)
            ' AdoptCopy runs only when InitValStatus is 4 or more.
            If InitValStatus >= 4 Then
                ItemBase_Px.AdoptCopy()     'TuneOK
            End If
            ' Line bookkeeping runs only when the cursor line is active, and it clears the undo
            ' kind. For example, with LastDe = 5 and 椰 = 2: De = 4 clears the marker and lowers
            ' LastDe to 4, De = 5 only clears it, and De = 3 becomes pending.
            If Tx >= BodyTx AndAlso Tx < EBodyTx AndAlso IsActiveBodyDe(De) Then
                UndoDeOp = 0
                If De + 1 = LastDe Then
                    OrgBodyDe = -1
                    If LastDe > 椰 Then LastDe = LastDe - 1
                ElseIf De = LastDe Then
                    OrgBodyDe = -1
                ElseIf De < 椰 Then
                    OrgBodyDe = -1
                Else
                    OrgBodyDe = De
                End If
                ' For combo box text, if GetBodyDe(De) finds a line before the cursor, that line
                ' is moved out, the cursor steps sideways, and a pending line after it shifts down
                ' by one. The method then returns without calling StringInit. For example,
                ' AbsLastDe = 2, De = 4 and OrgBodyDe = 4 give OrgBodyDe = 3.
                If CursorIsComboBoxText Then
                    AbsLastDe = GetBodyDe(De)
                    If AbsLastDe >= 0 Then
                        AvoidBodyLastDe(AbsLastDe)
                        If AbsLastDe < De Then
                            CursorDirection = 4
                            WorkBool = CursorLeftRight(Tx)
                            If OrgBodyDe > AbsLastDe Then OrgBodyDe = OrgBodyDe - 1
                            AdjustScrlCount()    'TuneOK
                            Exit Sub
                        End If
                    End If
                End If
                AdjustScrlCount()    'TuneOK
            End If
            ' This is the EBODY counterpart, using LastEDe, 椚, OrgEBodyDe and GetEBodyDe.
            If Tx >= EBodyTx AndAlso Tx < TailTx AndAlso IsActiveEBodyDe(De) Then
                UndoEDeOp = 0
                If De + 1 = LastEDe Then
                    OrgEBodyDe = -1
                    If LastEDe > 椚 Then LastEDe = LastEDe - 1
                ElseIf De = LastEDe Then
                    OrgEBodyDe = -1
                ElseIf De < 椚 Then
                    OrgEBodyDe = -1
                Else
                    OrgEBodyDe = De
                End If
                If CursorIsComboBoxText Then
                    AbsLastDe = GetEBodyDe(De)
                    If AbsLastDe >= 0 Then
                        AvoidBodyLastDe(AbsLastDe)
                        If AbsLastDe < De Then
                            CursorDirection = 4
                            WorkBool = CursorLeftRight(Tx)
                            If OrgEBodyDe > AbsLastDe Then OrgEBodyDe = OrgEBodyDe - 1
                            AdjustEScrlCount()
                            Exit Sub
                        End If
                    End If
                End If
                AdjustEScrlCount()    'TuneOK
            End If
            If NoStringInit Then 'NOP
            Else
                ' The last argument to StringInit is the negation of PrtaJpnData.
                If PrtaJpnData Then
                    StringInit(WkStr, 8, WithCheck, False)
                Else
                    StringInit(WkStr, 8, WithCheck, True)
                End If
            End If
        End If
    End Sub

    ' 解説    : 型変換
    Private Sub ConvertType()
        Dim wkStatus As Short
        Dim wkTp As Object
        Dim ItemBase_Px As ItemBase
        Dim wkExStatus As Short
        Dim wkStringOfFuncs As Object

        ' StatusC picks which pair to convert. At 2 or below, the current value and status are
        ' converted and the previous pair is kept. Above 2, the previous value is converted and
        ' the current pair is kept, and a previous status of 0 ends the method with nothing
        ' changed and the cursor left in place.
        ItemBase_Px = ItemBases(Px)
        If ItemBase_Px.StatusC <= 2 Then
            wkTp = ItemBase_Px.cuVal
            wkStatus = ItemBase_Px.CuStatus
            wkStringOfFuncs = ItemBase_Px.exVal
            wkExStatus = ItemBase_Px.ExStatus
        Else
            wkTp = ItemBase_Px.exVal
            wkStatus = ItemBase_Px.ExStatus
            If wkStatus = 0 Then Exit Sub
            wkStringOfFuncs = ItemBase_Px.cuVal
            wkExStatus = ItemBase_Px.CuStatus
        End If

        ' Status 8 is handled by PercentageSign. Any other status rebuilds TpStr from the chosen
        ' value, writes it to the control, resets the edit state, and reruns StringInit with that
        ' status.
        If wkStatus = 8 Then
            PercentageSign(False, False) 'false,trueは仮
        Else
            OperationFx = True
            ItemBase_Px.TpStr = ItemBase_Px.ToTpStr(wkTp)               '文字列を元の形に戻す
            PutStr(Px, ItemBase_Px.TpStr, ItemBase_Px.TypeA, True)
            ItemBase_Px.ClearEdit()
            ItemBase_Px.SetCurrentState(GetCLs(Px))
            OperationFx = False
            StatusClear(DriverSuper.STATUSCLEAR_AllClear)
            PxDe = BodyV * De
            PxEDe = EBodyV * De
            ' As in PercentageSign, the last argument is Not PrtaJpnData.
            If PrtaJpnData Then
                StringInit(wkTp, wkStatus, False, False)
            Else
                StringInit(wkTp, wkStatus, False, True)
            End If
        End If
        ' Both branches end by setting the previous value and status to the pair captured at
        ' entry, overwriting whatever the calls above left there. For example, with StatusC = 3,
        ' exVal becomes the entry cuVal.
        ItemBase_Px.exVal = wkStringOfFuncs
        ItemBase_Px.ExStatus = wkExStatus

        SetCursor(0)
    End Sub

    ''' <summary>
    ''' Copies the text of the item one line above, in the same column, into the item under the
    ''' cursor. In Mode 3 it beeps and moves the cursor to position 0.
    ''' </summary>
    Private Sub CopyItem() '2771CopyItem
        Dim ItemBase_Px As ItemBase
        Dim The_px_over_BodyN_item As ItemBase

        If Mode = 3 Then
            Beep()
            SetCursor(0)
        Else
            If Tx >= BodyTx AndAlso Tx < EBodyTx Then
                If De = 0 OrElse IsActiveBodyDe(De - 1) Then 'TuneOK
                    WorkBool = 嶂("CopyItemManager")
                    Exit Sub
                End If
                ItemBase_Px = ItemBases(Px)
                ' The source item sits one line width back. For example, BodyV = 4 and Px = 13
                ' give source index 9.
                The_px_over_BodyN_item = ItemBases(Px - BodyV) 'TuneOK
                ' The copy happens only when the source has StatusC of 6 or more, the target
                ' CanEdit in the current Mode, and 様 accepts the target's WorkSic for
                ' ActiveBlockNo; otherwise it beeps.
                If The_px_over_BodyN_item.StatusC >= 6 AndAlso ItemBase_Px.CanEdit(Mode) AndAlso FormSuper.様(ItemBase_Px.WorkSic, ActiveBlockNo) Then
                    OperationFx = True  'NextTuning
                    ItemBase_Px.TpStr = The_px_over_BodyN_item.TpStr
                    ' The target is given StatusC = 1. CpPx must equal Px, or an exception is
                    ' raised before PutStr draws anything.
                    ItemBase_Px.StatusC = 1
                    If ItemBase_Px.CpPx <> Px Then
                        Throw New WorkFrameException("72804,CopyItemManager")
                    End If
                    PutStr(Px, ItemBase_Px.TpStr, ItemBase_Px.TypeA, True)
                    ' Percent items and TypeA 73 are recoloured with ListForeColor(1) after the
                    ' text is written.
                    If ItemBase_Px.IsPercentItem() OrElse ItemBase_Px.TypeA = 73 Then    '2011/03/03 TuneOK
                        SetColors2(Tx, ListForeColor(1))
                    End If                    '2011/03/03 TuneOK
                    OperationFx = False
                    ItemBase_Px.AdoptCopy()   '別に直す必要なし 2010/09/04
                Else
                    Beep()
                End If
            End If
            '2010/09/14
            If Tx >= EBodyTx AndAlso Tx < TailTx Then
                ' This is the EBODY counterpart, using EBodyV as the line width and the same
                ' line-0 test as InsertDe's EBODY block.
                If De = 0 OrElse (De = 1 AndAlso IsActiveEBodyDe(0)) Then 'TuneOK
                    WorkBool = 嶂("CopyItemManager")
                Else
                    '*** EBODY項目Copy   2010/09/01
                    Dim wkCopyPxEitem_status6 As ItemBase
                    Dim Px_deBodyN_item_ItemBase As ItemBase

                    Px_deBodyN_item_ItemBase = ItemBases(Px)
                    wkCopyPxEitem_status6 = ItemBases(Px - EBodyV)  '2010/09/14,'TuneOK
                    If wkCopyPxEitem_status6.StatusC >= 6 AndAlso Px_deBodyN_item_ItemBase.CanEdit(Mode) AndAlso FormSuper.様(Px_deBodyN_item_ItemBase.WorkSic, ActiveBlockNo) Then
                        OperationFx = True     'TuneOK
                        Px_deBodyN_item_ItemBase.TpStr = wkCopyPxEitem_status6.TpStr
                        Px_deBodyN_item_ItemBase.StatusC = 1

                        If Px_deBodyN_item_ItemBase.CpPx <> Px Then
                            Throw New WorkFrameException("72805,CopyItemManager")
                        End If

                        PutStr(Px, Px_deBodyN_item_ItemBase.TpStr, Px_deBodyN_item_ItemBase.TypeA, True)
                        If Px_deBodyN_item_ItemBase.IsPercentItem() OrElse Px_deBodyN_item_ItemBase.TypeA = 73 Then    '2011/03/03 TuneOK
                            SetColors2(Tx, ListForeColor(1))    '2011/03/03 TuneOK
                        End If                    '2011/03/03 TuneOK
                        OperationFx = False
                        Px_deBodyN_item_ItemBase.AdoptCopy()   '別に直す必要なし 2010/09/04
                    Else
                        Beep()
                    End If
                End If
            End If
        End If
    End Sub

    ' 解説    : 下向き矢印キーを押した時の処理
    Private Function DownArrowTx(ByVal StartTx As Integer) As Integer
        ' Returns the Tx for the Down key from StartTx. It returns -1 after highlighting a stop
        ' found later in the row, or LimitTx when no stop is found.
        Dim CurLimit As Integer
        Dim LimitTx As Integer

        Dim CurPx As Integer
        Dim wCurWorkSic As Integer
        Dim wChkWorkSic As Integer
        Dim NxTx As Integer

        ' In the fixed and tail parts the scan runs to ControlsC and the fallback is StartTx. In
        ' BODY and EBODY it runs to the end of the row, and the fallback is the row's last
        ' position.
        NxTx = StartTx
        '---行またぎ制御
        If NxTx < BodyTx Then '固定部
            CurLimit = ControlsC
            LimitTx = StartTx
        ElseIf BodyN > 0 AndAlso NxTx < EBodyTx Then '可変部
            ' For example, BodyTx = 10, BodyN = 4 and NxTx = 17 give row (17 - 10) \ 4 = 1,
            ' CurLimit = 10 + 2 * 4 = 18 and LimitTx = 17.
            CurLimit = BodyTx + ((NxTx - BodyTx) \ BodyN + 1) * BodyN
            '現在位置が属している行の最後の項目の位置
            LimitTx = CurLimit - 1
            '最後の行ならば可変部先頭に
            If (NxTx - BodyTx) \ BodyN >= LastDe Then
                ' On a row at or past LastDe, the reference item and the scan start move to
                ' EBodyTx and the scan runs to ControlsC, while LimitTx keeps the row end.
                NxTx = EBodyTx
                CurLimit = ControlsC
            End If
        ElseIf EBodyN > 0 AndAlso NxTx < TailTx Then '可変部
            CurLimit = EBodyTx + ((NxTx - EBodyTx) \ EBodyN + 1) * EBodyN
            '現在位置が属している行の最後の項目の位置
            LimitTx = CurLimit - 1
            If (NxTx - EBodyTx) \ EBodyN >= LastEDe Then
                NxTx = TailTx
                CurLimit = ControlsC
            End If
        Else '固定部
            CurLimit = ControlsC
            LimitTx = StartTx
        End If
        CurPx = TxToPx(NxTx)
        ' A candidate must have a WorkSic larger than that of the reference item.
        wCurWorkSic = ItemBases(CurPx).WorkSic
        NxTx = NxTx + 1
        While NxTx < CurLimit
            CurPx = TxToPx(NxTx)
            With ItemBases(CurPx)
                Select Case .TypeA
                    ' Only these TypeA values can stop the cursor, and only when CanStop holds for
                    ' Mode and 様 accepts the WorkSic for ActiveBlockNo.
                    Case 67, 73, 75, 86
                        wChkWorkSic = .WorkSic
                        If .CanStop(Mode) AndAlso FormSuper.様(wChkWorkSic, ActiveBlockNo) Then
                            If wChkWorkSic > wCurWorkSic Then
                                DrwReverse(NxTx)
                                Return -1
                            End If
                        End If
                End Select
            End With
            NxTx = NxTx + 1
        End While

        Return LimitTx

    End Function

    ' 解説    : 上向き矢印キーを押した時の処理
    Private Function UpArrowTx(ByVal StartTx As Integer) As Integer
        ' Returns the Tx for the Up key. It returns -1 after highlighting an earlier stop;
        ' otherwise the first position of the cursor's row, or StartTx in the fixed part.
        Dim SaveTx As Integer
        Dim NxTx As Integer

        NxTx = StartTx
        '---行またぎ制御
        If TailN > 0 AndAlso NxTx >= TailTx Then '終端部
            ' In the tail, a stop is searched back to TailTx. If none is found, the search
            ' continues from TailTx - 1, the last EBODY position.
            If FindPrevStop(NxTx, TailTx) Then
                Return -1
            Else
                NxTx = TailTx - 1 '終端使用時は終端へ戻れない
            End If
        End If
        If EBodyN > 0 AndAlso NxTx >= EBodyTx AndAlso NxTx < TailTx Then '可変部
            '現在位置が属している行の最初の項目の位置
            SaveTx = EBodyTx + ((NxTx - EBodyTx) \ EBodyN) * EBodyN
            ' For example, EBodyTx = 30, EBodyN = 5 and NxTx = 37 give row 1 and SaveTx = 35.
            If FindPrevStop(NxTx, SaveTx) Then
                Return -1
            Else
                Return SaveTx
            End If
        ElseIf BodyN > 0 AndAlso NxTx >= BodyTx AndAlso NxTx < EBodyTx Then '可変部
            SaveTx = BodyTx + ((NxTx - BodyTx) \ BodyN) * BodyN
            If FindPrevStop(NxTx, SaveTx) Then
                Return -1
            Else
                Return SaveTx
            End If
        ElseIf NxTx < BodyTx Then '固定部
            If FindPrevStop(NxTx, 0) Then
                Return -1
            End If
            Return StartTx
        End If

        ' A position that falls in no area returns StartTx unchanged.
        Return StartTx
    End Function

    ''' <summary>
    ''' Scans backward from StartTx down to EndTx inclusive and highlights the first stop it finds,
    ''' returning True. It returns False when no stop is found.
    ''' </summary>
    Private Function FindPrevStop(ByVal StartTx As Integer, ByVal EndTx As Integer) As Boolean
        Dim CurPx As Integer
        Dim LimitWorkSic As Integer
        Dim NxTx As Integer

        NxTx = StartTx
        CurPx = TxToPx(NxTx)
        LimitWorkSic = ItemBases(CurPx).WorkSic
        ' If the item before the start has a lower WorkSic, that lower value becomes the limit and
        ' the scan begins one position earlier.
        If CurPx > 0 AndAlso ItemBases(CurPx - 1).WorkSic < LimitWorkSic Then
            LimitWorkSic = ItemBases(CurPx - 1).WorkSic
            NxTx = NxTx - 1
        End If
        While NxTx >= EndTx
            Dim StopScan As Boolean = False
            CurPx = TxToPx(NxTx)
            With ItemBases(CurPx)
                Select Case .TypeA
                    Case 67, 73, 75, 86
                        ' At item index 0 or below there is no predecessor. The item is taken if
                        ' it can stop; otherwise the scan ends.
                        If CurPx <= 0 Then
                            If .CanStop(Mode) AndAlso FormSuper.様(.WorkSic, ActiveBlockNo) Then
                                DrwReverse(NxTx)
                                Return True
                            End If
                            StopScan = True
                        ElseIf ItemBases(CurPx - 1).WorkSic < LimitWorkSic AndAlso .CanStop(Mode) AndAlso FormSuper.様(.WorkSic, ActiveBlockNo) Then
                            DrwReverse(NxTx)
                            Return True
                        End If
                End Select
            End With
            If StopScan Then Exit While
            NxTx -= 1
        End While
        Return False
    End Function

    ' 解説    : リストボックスのWrite処理
    Private Sub WriteListBox()
        ' Handles Write on a list item. When the definition character is "S", it runs
        ' SearchManager and writes a result that is neither cancelled nor Nothing into the item.
        ' For any other item it beeps, unless the control is a ComboBox.
        If DOPL.君(Blanconn, DefPos(Px)) = "S"c Then
            SListCanceled = False
            sListCom = Nothing
            SListPx = Px
            NeglectLostFocusCheck = True
            ' NeglectLostFocusCheck is raised only for the duration of the SearchManager call.
            Dim Ret As Object = SearchManager()
            NeglectLostFocusCheck = False
            CursorDirection = 1
            KRTO = False
            If SListCanceled = False AndAlso Ret IsNot Nothing Then
                SListCanceled = False
                sListCom = Nothing
                Conjunction = 9
                SListPx = -1
                WaiverOfPxSet = True
                ' In Mode 3 the result is accepted, but the item is not written.
                If Mode = 3 Then
                Else
                    With ItemBases(Px)
                        Dim ArrayData As Object
                        ' The result is converted as follows: a String is used as is; WrpDecimal
                        ' and Decimal go through ToString; WrpInteger, WrpBoolean, Int32 and
                        ' Boolean go through DOPL.冩. Any other type throws.
                        If TypeOf Ret Is String Then
                            .TpStr = CStr(Ret)    'itembaseに入れる
                        ElseIf TypeOf Ret Is WrpDecimal Then
                            .TpStr = CType(Ret, WrpDecimal).toString()
                        ElseIf TypeOf Ret Is WrpInteger Then
                            .TpStr = DOPL.冩(CType(Ret, WrpInteger).intValue())
                        ElseIf TypeOf Ret Is WrpBoolean Then
                            .TpStr = DOPL.冩(CType(Ret, WrpBoolean).booleanValue())
                        Else
                            Select Case Ret.GetType().ToString()
                                Case "System.Decimal"
                                    .TpStr = DirectCast(Ret, Decimal).ToString
                                Case "System.Int32"
                                    .TpStr = DOPL.冩(DirectCast(Ret, Integer))
                                Case "System.Boolean"
                                    .TpStr = DOPL.冩(DirectCast(Ret, Boolean))
                                Case Else
                                    Throw New WorkFrameException("31790,SListManager")
                            End Select
                        End If
                        .CtlColorC = 2
                        SetDESCRIPTIONOnl_Sel(Tx, ItemBases(Px))
                        ' The value for the index from chipat(Tx) and SelText are refreshed before
                        ' ArrayData is passed to 鐇.
                        ArrayData = .GetValueFromSelectedIndex(chipat(Tx))     'リストのindex設定 'TuneOK
                        .SelText = .GetSelectedString    'TuneOK
                        鐇(Px, ArrayData, True)
                    End With
                End If
            Else
                ' After a cancel or an empty result, Conjunction is set to 0 and SListRetTx
                ' records the cursor position.
                Conjunction = 0
                SListRetTx = Tx
            End If
        Else
            If TypeOf TP(Tx) Is System.Windows.Forms.ComboBox Then
            Else
                Beep()
            End If
        End If
    End Sub
End Class
