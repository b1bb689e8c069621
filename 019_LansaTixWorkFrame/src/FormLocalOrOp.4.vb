' Drives row-level edits on two repeating regions of a form, one sized by BodyV/BodyN and one by
' EBodyV/EBodyN: inserting, copying and clearing a row De, undoing that, and restoring or
' cancelling an item's value. Most handlers run a branch guarded by 跫() and a parallel branch
' guarded by 跣(), each with its own ActiveDe/ActiveEDe, LastDe/LastEDe, MaxDe/MaxEDe and
' UndoDeOp/UndoEDeOp fields. The clear handler 研 records UndoDeOp 1 with UndoDeNo = De, which the
' undo handler 跋 later replays and resets to 0. Tab helpers 肩, 見 and 謙 bound a search to the
' current row. 賢 handles a selection list, and 軒, 遣 and 鍵 dispatch commands on a character read
' through DOPL.碎, with "C" and "L" choosing different call paths.
Partial Public MustInherit Class FormLocalOrOp
    Inherits FormPlatform

    ''' <summary>
    ''' Set to True by 濟 in either branch whenever the active row lay below De, together with 孕.
    ''' </summary>
    Private 献 As Boolean

    ''' <summary>
    ''' Insert helper: an active row is passed to 圸 first, and a True result aborts with a
    ''' WorkFrameException whose code tells the branch apart (54310 for the ActiveDe branch, 54320
    ''' for the ActiveEDe branch).
    ''' </summary>
    Friend Sub 濟()

        If 跫() Then

            If ActiveDe >= 0 Then

                Dim delhlp As Boolean

                delhlp = 圸(ActiveDe)

                If delhlp = True Then
                    Throw New WorkFrameException("54310,InsertDeHelper")
                End If

                ' Only an active row with a smaller index than De triggers 瓔(De - 1), and 孕 then
                ' points one row width back from Px, e.g. Px 130 with BodyV 10 gives 孕 = 120.
                If ActiveDe < De Then
                    瓔(De - 1)
                    孕 = Px - BodyV
                    献 = True
                End If

            End If

            ' Resetting UndoDeOp here keeps a later 跋 from replaying an undo recorded before this
            ' insert.
            UndoDeOp = 0
            坏(De)
            圦()

        End If


        If 跣() Then

            If ActiveEDe >= 0 Then

                Dim delhlp As Boolean

                delhlp = 圸(ActiveEDe)

                If delhlp = True Then
                    Throw New WorkFrameException("54320,InsertDeHelper")
                End If

                ' Same step as above, but 孕 is offset by EBodyV, the row width of this region.
                If ActiveEDe < De Then
                    瓔(De - 1)
                    孕 = Px - EBodyV
                    献 = True
                End If

            End If

            UndoEDeOp = 0
            坏(De)
            圦()

        End If

    End Sub

    ''' <summary>
    ''' Undo handler; in Mode 3 it only beeps and resets the cursor, as the copy, clear and
    ''' item-copy handlers also do.
    ''' </summary>
    Friend Overrides Sub 跋()

        If Mode = 3 Then
            Beep()
            SetCursor(0)
            Return
        End If


        Dim i As Integer

        If 跟() Then

            ' ActiveDe is realigned with 埀(-1) before 瓏 and the replay, so the branches below
            ' start from that value.
            If ActiveDe <> 埀(-1) Then
                ActiveDe = 埀(-1)
            End If

            瓏(UndoDeNo)

            ' UndoDeOp 1 is the value 研 records, with UndoDeNo set to the cleared row.
            If UndoDeOp = 1 Then

                ' Replay needs 坡(UndoDeNo) and a row inside LastDe; LastDe is saved in i and
                ' raised by one while 址 runs when De is the last row, e.g. LastDe 4 and De 4 gives
                ' 5, then put back to 4 if 坡(UndoDeNo) still holds afterwards.
                If 坡(UndoDeNo) AndAlso UndoDeNo <= LastDe Then
                    i = LastDe
                    If De = LastDe Then
                        LastDe += 1
                    End If
                    址(UndoDeNo)
                    If 坡(UndoDeNo) Then
                        LastDe = i
                    Else
                        DerivedOrigin = String.Empty
                        鹸(True)
                    End If
                    ActiveDe = 埀(-1)
                Else
                    Beep()
                End If

            ElseIf UndoDeOp = 2 Then

                ' UndoDeOp 2: a full region ends the handler through 譴("InsertDe"); on this return
                ' UndoDeOp keeps the value 2 and 跚 is not called.
                If LastDe > MaxDe Then
                    WorkBool = 譴("InsertDe")
                    璧()
                    Return
                End If


                ' A row already inside LastDe needs no growth; one row past it grows LastDe by one
                ' only within MaxDe, e.g. LastDe 5, MaxDe 9, UndoDeNo 6 gives LastDe 6, while
                ' UndoDeNo 8 beeps.
                If UndoDeNo <= LastDe Then
                ElseIf UndoDeNo <= LastDe + 1 AndAlso UndoDeNo <= MaxDe AndAlso LastDe <= MaxDe Then
                    LastDe += 1
                Else
                    Beep()
                    璧()
                    Return
                End If

                ' With all three flags set the replay goes through 譁; otherwise 坏 runs first, and
                ' only that path calls 鹸(True) when 坡 turns false.
                If 屏 AndAlso RunOptionLocalPiece AndAlso 奬 Then
                    譁(UndoDeNo, UndoDeOp)
                    址(UndoDeNo)
                    If 坡(UndoDeNo) Then
                        ActiveDe = UndoDeNo
                    Else
                        DerivedOrigin = String.Empty
                    End If
                Else
                    坏(UndoDeNo)
                    ActiveDe = 埀(-1)
                    址(UndoDeNo)
                    If 坡(UndoDeNo) Then
                        ActiveDe = UndoDeNo
                    Else
                        DerivedOrigin = String.Empty
                        鹸(True)
                    End If
                End If

                ' Whatever the inner branches assigned, ActiveDe ends as 埀(-1).
                ActiveDe = 埀(-1)

            Else
                Beep()
            End If

            ' Reached after op 1, op 2 or a beep; UndoDeOp goes to 0 so the same undo cannot run
            ' twice.
            UndoDeOp = 0
            璧()
            跚()

        End If


        If 跼() Then

            If ActiveEDe <> 坩(-1) Then
                ActiveEDe = 坩(-1)
            End If

            瓏(UndoEDeNo)

            If UndoEDeOp = 1 Then

                If 垈(UndoEDeNo) AndAlso UndoEDeNo <= LastEDe Then
                    i = LastEDe
                    ' This test compares De, not UndoEDeNo, with LastEDe before raising LastEDe.
                    If De = LastEDe Then
                        LastEDe += 1
                    End If
                    址(UndoEDeNo)
                    If 垈(UndoEDeNo) Then
                        LastEDe = i
                    Else
                        DerivedOrigin = String.Empty
                        原(True)
                    End If
                    ActiveEDe = 坩(-1)
                Else
                    Beep()
                End If

            ElseIf UndoEDeOp = 2 Then

                If LastEDe > MaxEDe Then
                    WorkBool = 譴("InsertDe")
                    璧()
                    Return
                End If


                If UndoEDeNo <= LastEDe Then
                ElseIf UndoEDeNo <= LastEDe + 1 AndAlso UndoEDeNo <= MaxEDe AndAlso LastEDe <= MaxEDe Then
                    LastEDe += 1
                Else
                    Beep()
                    璧()
                    Return
                End If

                If 屏 AndAlso RunOptionLocalPiece AndAlso 奬 Then
                    譁(UndoEDeNo, UndoEDeOp)
                    址(UndoEDeNo)
                    If 垈(UndoEDeNo) Then
                        ActiveEDe = UndoEDeNo
                    Else
                        DerivedOrigin = String.Empty
                    End If
                Else
                    坏(UndoEDeNo)
                    ActiveEDe = 坩(-1)
                    址(UndoEDeNo)
                    If 垈(UndoEDeNo) Then
                        ActiveEDe = UndoEDeNo
                    Else
                        DerivedOrigin = String.Empty
                        原(True)
                    End If
                End If

                ActiveEDe = 坩(-1)

            Else
                Beep()
            End If

            UndoEDeOp = 0
            璧()
            跖()

        End If


    End Sub

    ''' <summary>
    ''' Undo helper: same guarded prelude as 濟 (codes 54330 and 54340), then 坏 acts on UndoDeNo
    ''' rather than De; 孕, 献 and UndoDeOp stay untouched.
    ''' </summary>
    Friend Sub 澪()

        If 跫() Then

            If ActiveDe >= 0 Then

                Dim delhlp As Boolean

                delhlp = 圸(ActiveDe)

                If delhlp = True Then
                    Throw New WorkFrameException("54330,UndoDeHelper")
                End If

                If ActiveDe < De Then
                    瓔(De - 1)
                End If

            End If

            坏(UndoDeNo)
            ' ActiveDe is reread from 埀(-1) after 坏 so 圦 sees the updated value.
            ActiveDe = 埀(-1)
            圦()

        End If

        If 跣() Then

            If ActiveEDe >= 0 Then

                Dim delhlp As Boolean

                delhlp = 圸(ActiveEDe)

                If delhlp = True Then
                    Throw New WorkFrameException("54340,UndoDeHelper")
                End If

                If ActiveEDe < De Then
                    瓔(De - 1)
                End If

            End If

            坏(UndoEDeNo)
            ActiveEDe = 坩(-1)
            圦()

        End If

    End Sub

    ''' <summary>
    ''' Copy-row handler: row De receives row De - 1, so InitValStatus is reset to 0 only when both
    ''' branches finish without an early return.
    ''' </summary>
    Friend Overrides Sub 跪()
        If Mode = 3 Then
            Beep()
            SetCursor(0)
            Return
        End If
        If 跫() Then
            ' Row 0 has no row above it, and a row above for which 坡 holds is refused the same
            ' way, through 譴("CopyDe").
            If De = 0 OrElse 坡(De - 1) Then
                WorkBool = 譴("CopyDe")
                Return
            End If
            瓊()
            If ActiveDe <> 埀(-1) Then
                ActiveDe = 埀(-1)
            End If
            ' The empty Then branch skips the capacity test when a row is active; only with no
            ' active row does LastDe beyond MaxDe stop the copy.
            If ActiveDe >= 0 Then
            ElseIf LastDe > MaxDe Then
                WorkBool = 譴("InsertDe")
                璧()
                Return
            End If
            ' Local path: after 譌, 吮 is called on each of the BodyV items of row De, starting at
            ' BodyPx + BodyV * De, e.g. BodyPx 40, BodyV 6 and De 3 cover items 58 to 63.
            If 屏 AndAlso RunOptionLocalPiece AndAlso 奬 Then
                譌()
                Dim i As Integer = BodyPx + (BodyV * De)
                For j As Integer = 0 To BodyV - 1
                    Dim k As Integer = i + j
                    nb(k).吮()
                Next
                UndoDeOp = 0
                ActiveDe = -1
                DerivedOrigin = String.Empty
                PxDe = BodyV * De
                PxEDe = EBodyV * De
            Else
                ' Other path: settle any active row the same way as 濟, run 坏(De), 圻(De - 1) and
                ' 址(De), then call 吶 on every item of row De.
                If ActiveDe >= 0 Then
                    圸(ActiveDe)
                    If ActiveDe < De Then
                        瓔(De - 1)
                    End If
                End If
                坏(De)
                圻(De - 1)
                址(De)
                Dim i As Integer = BodyPx + (BodyV * De)
                For j As Integer = 0 To BodyV - 1
                    Dim k As Integer = i + j
                    nb(k).吶()
                Next
                UndoDeOp = 0
                ActiveDe = -1
                DerivedOrigin = String.Empty
                PxDe = BodyV * De
                PxEDe = EBodyV * De
                鹸(True)
            End If
            璧()
            ' 璧 still runs when the region is over MaxDe, but 跚 is skipped.
            If LastDe > MaxDe Then
                Return
            End If
            跚()
        End If

        If 跣() Then
            If De = 0 OrElse 垈(De - 1) Then
                WorkBool = 譴("CopyDe")
                Return
            End If
            瓊()
            If ActiveEDe <> 坩(-1) Then
                ActiveEDe = 坩(-1)
            End If
            If ActiveEDe >= 0 Then
            ElseIf LastEDe > MaxEDe Then
                WorkBool = 譴("InsertDe")
                璧()
                Return
            End If
            If 屏 AndAlso RunOptionLocalPiece AndAlso 奬 Then
                譌()
                Dim i As Integer = EBodyPx + (EBodyV * De)
                For j As Integer = 0 To EBodyV - 1
                    Dim k As Integer = i + j
                    nb(k).吮()
                Next
                UndoEDeOp = 0
                ActiveEDe = -1
                DerivedOrigin = String.Empty
                ' Both offsets are recomputed from De in this branch too, so PxDe and PxEDe stay
                ' consistent with each other.
                PxDe = BodyV * De
                PxEDe = EBodyV * De
            Else
                If ActiveEDe >= 0 Then
                    圸(ActiveEDe)
                    If ActiveEDe < De Then
                        瓔(De - 1)
                    End If
                End If
                坏(De)
                圻(De - 1)
                址(De)
                Dim i As Integer = EBodyPx + (EBodyV * De)
                For j As Integer = 0 To EBodyV - 1
                    Dim k As Integer = i + j
                    nb(k).吶()
                Next
                UndoEDeOp = 0
                ActiveEDe = -1
                DerivedOrigin = String.Empty
                PxDe = BodyV * De
                PxEDe = EBodyV * De
                原(True)
            End If
            璧()
            If LastEDe > MaxEDe Then
                Return
            End If
            跖()
        End If
        InitValStatus = 0
    End Sub

    ''' <summary>
    ''' Copy helper: same guarded prelude as 濟 (codes 54350 and 54360), then 坏(De), 圻(De - 1) and
    ''' 址(De) before 圦; UndoDeOp is left as it is.
    ''' </summary>
    Friend Sub 濆()

        If 跫() Then

            If ActiveDe >= 0 Then

                Dim delhlp As Boolean

                delhlp = 圸(ActiveDe)

                If delhlp = True Then
                    Throw New WorkFrameException("54350,CopyDeHelper")
                End If

                If ActiveDe < De Then
                    瓔(De - 1)
                End If

            End If

            坏(De)
            圻(De - 1)
            址(De)
            圦()

        End If

        If 跣() Then

            If ActiveEDe >= 0 Then

                Dim delhlp As Boolean

                delhlp = 圸(ActiveEDe)

                If delhlp = True Then
                    Throw New WorkFrameException("54360,CopyDeHelper")
                End If

                If ActiveEDe < De Then
                    瓔(De - 1)
                End If

            End If

            坏(De)
            圻(De - 1)
            址(De)
            圦()

        End If

    End Sub

    ''' <summary>
    ''' Clear-row handler; it records the undo state that 跋 replays as operation 1.
    ''' </summary>
    Private Sub 研()

        If Mode = 3 Then
            Beep()
            SetCursor(0)
            Return
        End If

        ' While RecalcMode is set the handler returns with no beep.
        If RecalcMode Then
            Return
        End If

        If 跫() Then

            ' This test comes before ActiveDe is resynced from 埀(-1); an active row at this point
            ' ends the handler through 譴("ClearDe").
            If ActiveDe >= 0 Then
                WorkBool = 譴("ClearDe")
                Return
            End If

            If ActiveDe <> 埀(-1) Then
                ActiveDe = 埀(-1)
            End If

            瓊()

            If ActiveDe >= 0 Then

                圸(ActiveDe)

                If ActiveDe < De Then
                    瓔(De - 1)
                End If

            End If

            ' UndoDeNo = De lets 跋 replay the clear on the same row.
            UndoDeOp = 1
            UndoDeNo = De

            圻(De)

            珱 = True

            PxDe = BodyV * De
            PxEDe = EBodyV * De

            ' A status outside 1 to 5 is accepted only when StatusC equals 嗚; otherwise the code
            ' "24,StatusF" is thrown.
            If nb(Px).StatusC < 1 OrElse nb(Px).StatusC >= 6 Then
                If nb(Px).StatusC <> nb(Px).嗚 Then Throw New WorkFrameException("24,StatusF")
            End If
            賚(2, nb(Px).嗚)

            珱 = False

            ' Choosing the next active row: clearing the row just before LastDe lowers LastDe
            ' while it is above 垉, e.g. LastDe 5, De 4, 垉 3 gives 4, and moves the cursor with
            ' direction 4.
            If De + 1 = LastDe Then
                ActiveDe = -1
                If LastDe > 垉 Then
                    LastDe -= 1
                End If
                CursorDirection = 4
                WorkBool = 疝(Tx)
            ElseIf De < 垉 Then
                ActiveDe = -1
            Else
                ActiveDe = De
            End If

            璧()
            AdjustScrlCount()

        End If

        If 跣() Then

            If ActiveEDe >= 0 Then
                WorkBool = 譴("ClearDe")
                Return
            End If

            If ActiveEDe <> 坩(-1) Then
                ActiveEDe = 坩(-1)
            End If

            瓊()

            If ActiveEDe >= 0 Then

                圸(ActiveEDe)

                If ActiveEDe < De Then
                    瓔(De - 1)
                End If

            End If

            UndoEDeOp = 1
            UndoEDeNo = De

            圻(De)

            珱 = True

            PxDe = BodyV * De
            PxEDe = EBodyV * De

            If nb(Px).StatusC < 1 OrElse nb(Px).StatusC >= 6 Then
                If nb(Px).StatusC <> nb(Px).嗚 Then Throw New WorkFrameException("34,StatusF")
            End If
            賽(2, nb(Px).嗚)

            珱 = False

            If De + 1 = LastEDe Then
                ActiveEDe = -1
                If LastEDe > 坿 Then
                    LastEDe -= 1
                End If
                CursorDirection = 4
                WorkBool = 疝(Tx)
            ElseIf De < 坿 Then
                ActiveEDe = -1
            Else
                ActiveEDe = De
            End If

            璧()
            AdjustEScrlCount()

        End If

        ' Reached only when neither branch returned early.
        InitValStatus = 0

    End Sub

    ''' <summary>
    ''' Restores an item's previous value; flag and skipDisplay only affect the final 蛔 call.
    ''' </summary>
    Private Sub 硯(ByVal flag As Boolean, ByVal skipDisplay As Boolean)

        Dim i As Integer

        If Mode = 3 Then
            Return
        End If

        ' A Tx outside 0 to ControlsC - 1 returns before anything is changed.
        If Tx < 0 OrElse Tx >= ControlsC Then
            Return
        End If

        With nb(Px)

            珱 = True

            If .StatusC < 1 OrElse .StatusC >= 6 Then
                If .StatusC <> .嗚 Then Throw New WorkFrameException("10,StatusF")
            End If

            圷(Px, .嗚)

            ' The checked status goes to 圷, then 單 is cleared and Modified takes the current Mode.
            .單 = 0

            .Modified = Mode

            Dim viewval As Object
            ' viewval keeps the value from before the restore; 蛔 hands it on with status 8 at the end, as 015 does.
            viewval = .cuVal

            ' The current value is replaced by exVal, the item is marked Incoherent, and ExStatus
            ' is passed to 喨.
            .cuVal = .exVal
            .Incoherent = True
            .喨(.ExStatus)

            珱 = False

            StatusClear(LansaTix.WorkFrame.DriverSuper.STATUSCLEAR_AllClear)

            ' 吶 runs on the item only once InitValStatus has reached 4.
            If InitValStatus >= 4 Then
                .吶()
            End If

            If 跫() Then

                ' Row bookkeeping runs only when 坡 holds for row De, and it clears UndoDeOp.
                If 坡(De) Then

                    UndoDeOp = 0

                    ' Same choice as in 研, plus an extra case: De equal to LastDe also leaves no
                    ' active row.
                    If De + 1 = LastDe Then
                        ActiveDe = -1
                        If LastDe > 垉 Then
                            LastDe -= 1
                        End If
                    ElseIf De = LastDe Then
                        ActiveDe = -1
                    ElseIf De < 垉 Then
                        ActiveDe = -1
                    Else
                        ActiveDe = De
                    End If

                    ' When 錚 is set and 埀(De) finds a row i before De, an active row past i moves
                    ' down by one, e.g. i 2 and ActiveDe 5 give 4.
                    If 錚 Then
                        i = 埀(De)
                        If i >= 0 Then
                            圸(i)
                            If i < De Then
                                CursorDirection = 4
                                WorkBool = 疝(Tx)
                                If ActiveDe > i Then
                                    ActiveDe -= 1
                                End If
                                AdjustScrlCount()
                                ' This return skips the 蛔 call below even when skipDisplay is
                                ' False.
                                Return
                            End If
                        End If
                    End If

                    AdjustScrlCount()

                End If

            End If

            If 跣() Then

                If 垈(De) Then

                    UndoEDeOp = 0

                    If De + 1 = LastEDe Then
                        ActiveEDe = -1
                        If LastEDe > 坿 Then
                            LastEDe -= 1
                        End If
                    ElseIf De = LastEDe Then
                        ActiveEDe = -1
                    ElseIf De < 坿 Then
                        ActiveEDe = -1
                    Else
                        ActiveEDe = De
                    End If

                    If 錚 Then
                        i = 坩(De)
                        If i >= 0 Then
                            圸(i)
                            If i < De Then
                                CursorDirection = 4
                                WorkBool = 疝(Tx)
                                If ActiveEDe > i Then
                                    ActiveEDe -= 1
                                End If
                                AdjustEScrlCount()
                                Return
                            End If
                        End If
                    End If

                    AdjustEScrlCount()

                End If

            End If

            ' 蛔 gets the saved old value with status 8; 皴 picks False as the last argument,
            ' otherwise True.
            If Not (skipDisplay) Then
                If 皴 Then
                    蛔(viewval, 8, flag, False)
                Else
                    蛔(viewval, 8, flag, True)
                End If
            End If

        End With

    End Sub

    ''' <summary>
    ''' Cancel handler: picks one value/status pair to show and puts the other pair into the ex
    ''' slot.
    ''' </summary>
    Private Sub 絹()

        Dim viewval As Object
        Dim viewstatus As Short
        Dim exviewval As Object
        Dim exviewstatus As Short

        ' With StatusC at most 2 the current pair is shown and the ex pair kept; above 2 the ex
        ' pair is shown and the current pair goes to the ex slot.
        With nb(Px)

            '   Cancel the current value/status pair
            If .StatusC <= 2 Then
                viewval = .cuVal
                viewstatus = .嗚
                exviewval = .exVal
                exviewstatus = .ExStatus
            Else
                viewval = .exVal
                viewstatus = .ExStatus
                ' A zero ExStatus ends the method here, before SetCursor(0).
                If viewstatus = 0 Then
                    Return
                End If
                exviewval = .cuVal
                exviewstatus = .嗚
            End If

            ' Status 8 is handed to 硯 with both arguments False; any other status rebuilds TpStr
            ' from the value through 蹂, 濘 and 踉 and then displays it.
            If viewstatus = 8 Then
                硯(False, False)
            Else
                珱 = True
                .TpStr = .蹂(viewval)
                濘(nb(Px), True)
                .踉()
                珱 = False
                StatusClear(LansaTix.WorkFrame.DriverSuper.STATUSCLEAR_AllClear)
                PxDe = BodyV * De
                PxEDe = EBodyV * De
                If 皴 Then
                    蛔(viewval, viewstatus, False, False)
                Else
                    蛔(viewval, viewstatus, False, True)
                End If
            End If

            ' Written after either path, so the ex slot always ends with the pair that was not
            ' displayed, and 哄 is set to -1.
            .exVal = exviewval
            .哄 = -1
            .ExStatus = exviewstatus

        End With

        SetCursor(0)

    End Sub

    ''' <summary>
    ''' Item-copy handler: copies the text of the item one row above into the item at Px.
    ''' </summary>
    Private Sub 県()

        If Mode = 3 Then
            Beep()
            SetCursor(0)
            Return
        End If

        If 跫() Then

            ' As in 跪, row 0 and a row above for which 坡 holds are refused, here through
            ' 譴("CopyItemManager").
            If De = 0 OrElse 坡(De - 1) Then
                WorkBool = 譴("CopyItemManager")
                Return
            End If

            Dim topcmb As ItemBase
            Dim bottomcmb As ItemBase

            bottomcmb = nb(Px)
            ' One row width back reaches the same column of the previous row, e.g. Px 57 with
            ' BodyV 6 gives 51.
            topcmb = nb(Px - BodyV)

            ' The source needs StatusC of at least 6 and the target must pass both 哇 and 咐;
            ' otherwise the handler only beeps.
            If topcmb.StatusC >= 6 AndAlso _
               bottomcmb.哇() AndAlso _
               bottomcmb.咐() Then

                珱 = True

                bottomcmb.TpStr = topcmb.TpStr

                bottomcmb.哈()

                ' After 哈 the item must still report CpPx equal to Px, or the code 72804 is thrown
                ' (72805 in the other branch).
                If bottomcmb.CpPx <> Px Then
                    Throw New WorkFrameException("72804,CopyItemManager")
                End If

                濘(bottomcmb, True)

                ' 嶼 runs only for an item where 嘶 holds or for TypeA 73.
                If bottomcmb.嘶() OrElse bottomcmb.TypeA = 73 Then
                    嶼(Tx, 澂(1))
                End If

                珱 = False

                bottomcmb.吶()

            Else
                Beep()
            End If

        End If

        If 跣() Then

            If De = 0 OrElse 垈(De - 1) Then
                WorkBool = 譴("CopyItemManager")
                Return
            End If

            Dim topcmb As ItemBase
            Dim bottomcmb As ItemBase

            bottomcmb = nb(Px)
            topcmb = nb(Px - EBodyV)

            If topcmb.StatusC >= 6 AndAlso _
               bottomcmb.哇() AndAlso _
               bottomcmb.咐() Then

                珱 = True

                bottomcmb.TpStr = topcmb.TpStr

                bottomcmb.哈()

                If bottomcmb.CpPx <> Px Then
                    Throw New WorkFrameException("72805,CopyItemManager")
                End If

                濘(bottomcmb, True)

                If bottomcmb.嘶() OrElse bottomcmb.TypeA = 73 Then
                    嶼(Tx, 澂(1))
                End If

                珱 = False

                bottomcmb.吶()

            Else
                Beep()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Forward tab search: returns -1 after moving with 疵 to a later qualifying item, or else the
    ''' tab index held in first.
    ''' </summary>
    Private Function 肩(ByVal fromTab As Integer) As Integer

        Dim i As Integer
        Dim first As Integer
        Dim limit As Integer
        Dim startab As Integer

        startab = fromTab

        ' Before BodyTx the scan runs to ControlsC; inside a row it stops at that row's end, e.g.
        ' BodyTx 20, BodyN 5, startab 27 is row 1, so limit 30 and first 29.
        If startab < BodyTx Then
            limit = ControlsC
            first = fromTab
        ElseIf BodyN > 0 AndAlso startab < EBodyTx Then
            limit = BodyTx + ((startab - BodyTx) \ BodyN + 1) * BodyN
            first = limit - 1
            ' From a row at or past LastDe the scan restarts at EBodyTx and runs to ControlsC,
            ' while first keeps the row-end value computed just before.
            If (startab - BodyTx) \ BodyN >= LastDe Then
                startab = EBodyTx
                limit = ControlsC
            End If
        ElseIf EBodyN > 0 AndAlso startab < TailTx Then
            limit = EBodyTx + ((startab - EBodyTx) \ EBodyN + 1) * EBodyN
            first = limit - 1
            If (startab - EBodyTx) \ EBodyN >= LastEDe Then
                startab = TailTx
                limit = ControlsC
            End If
        Else
            limit = ControlsC
            first = fromTab
        End If

        i = 鍖(startab)

        Dim rid As Integer

        rid = nb(i).啾

        startab += 1

        ' An item counts only for TypeA 67, 73, 75 or 86 when 咢 and 咐 both hold and its 啾 exceeds
        ' rid, the 啾 of the starting item.
        While startab < limit

            i = 鍖(startab)

            With nb(i)

                Select Case .TypeA

                    Case 67, 73, 75, 86

                        If .咢() AndAlso .咐() AndAlso rid < .啾 Then

                            疵(startab)

                            Return -1

                        End If

                End Select

            End With

            startab += 1

        End While

        ' No qualifying item before limit: the caller gets first, not -1.
        Return first

    End Function

    ''' <summary>
    ''' Backward tab search: tries the tail, then the current row, then the area before BodyTx,
    ''' returning -1 once 謙 moved the focus.
    ''' </summary>
    Private Function 見(ByVal fromTab As Integer) As Integer

        Dim limit As Integer
        Dim startab As Integer

        startab = fromTab

        ' If nothing qualifies in the tail, startab becomes TailTx - 1 so the row search below
        ' starts at the last EBody tab.
        If TailN > 0 AndAlso startab >= TailTx Then
            If 謙(startab, TailTx) Then
                Return -1
            Else
                startab = TailTx - 1
            End If
        End If

        If EBodyN > 0 AndAlso startab >= EBodyTx AndAlso startab < TailTx Then
            ' Row start of startab, e.g. EBodyTx 50, EBodyN 4, startab 57 gives row 1 and limit
            ' 54, which is also returned when 謙 finds nothing.
            limit = EBodyTx + (((startab - EBodyTx) \ EBodyN) * EBodyN)
            If 謙(startab, limit) Then
                Return -1
            Else
                Return limit
            End If
        End If

        If BodyN > 0 AndAlso startab >= BodyTx AndAlso startab < EBodyTx Then
            limit = BodyTx + (((startab - BodyTx) \ BodyN) * BodyN)
            If 謙(startab, limit) Then
                Return -1
            Else
                Return limit
            End If
        End If

        ' Only a start before BodyTx searches back to tab 0; a failed search returns the original
        ' fromTab.
        If startab < BodyTx AndAlso 謙(startab, 0) Then
            Return -1
        End If

        Return fromTab

    End Function

    ''' <summary>
    ''' Walks tabs backward from fromTab down to stopTab and calls 疵 on the first qualifying item,
    ''' returning True; False means nothing qualified.
    ''' </summary>
    Private Function 謙(ByVal fromTab As Integer, ByVal stopTab As Integer) As Boolean

        Dim i As Integer
        Dim rid As Integer
        Dim filltop As Integer
        Dim fill As Boolean

        filltop = fromTab
        i = 鍖(filltop)

        rid = nb(i).啾

        ' If the item before the start in nb has a smaller 啾, that value becomes rid and the walk
        ' begins one tab earlier.
        If i > 0 AndAlso nb(i - 1).啾 < rid Then
            rid = nb(i - 1).啾
            filltop -= 1
        End If

        While filltop >= stopTab

            fill = False

            i = 鍖(filltop)

            With nb(i)

                Select Case .TypeA

                    Case 67, 73, 75, 86

                        ' At nb index 0 there is no earlier item to compare, so one of the listed
                        ' types either qualifies at once or ends the walk through fill.
                        If i <= 0 Then
                            If .咢() AndAlso .咐() Then
                                疵(filltop)
                                Return True
                            Else
                                fill = True
                            End If
                        ElseIf nb(i - 1).啾 < rid AndAlso _
                            .咢() AndAlso _
                            .咐() Then

                            疵(filltop)

                            Return True

                        End If

                End Select

            End With

            If fill Then
                Exit While
            End If

            filltop -= 1

        End While

        Return False

    End Function

    ''' <summary>
    ''' Selection-list handler: only when DOPL.碎 returns "S" for this item's Qx is a list opened and
    ''' its result written into the item.
    ''' </summary>
    Private Sub 賢()

        Dim lhobject As Object
        Dim lhstring As String

        If DOPL.碎(z4, GetQxFromPx(Px)) = "S"c Then

            SListCanceled = False
            sListCom = Nothing
            SListPx = Px

            ' LostFocus checking is suspended only while 瘧 and 廁 produce the result.
            NeglectLostFocusCheck = True

            lhobject = 瘧()
            lhobject = 廁(SListPx, lhobject)

            NeglectLostFocusCheck = False
            CursorDirection = 1

            痊 = False

            ' A cancelled list or a Nothing result sets 痙 to 0 and 痍 to Tx instead.
            If Not SListCanceled AndAlso Not (lhobject Is Nothing) Then

                SListCanceled = False
                sListCom = Nothing

                痙 = 9 '    IntraFieldOps item selection complete

                SListPx = -1  '    Suppress LostFocus logic for the SList control

                崔 = True

                If Mode <> 3 Then

                    With nb(Px)

                        .吶()

                        ' Wrapped values use their own conversions, boxed Decimal, Int32 and
                        ' Boolean are matched by type name, and any other type throws 31790.
                        If TypeOf lhobject Is String Then
                            .TpStr = CStr(lhobject)
                        ElseIf TypeOf lhobject Is WrpDecimal Then
                            .TpStr = DirectCast(lhobject, WrpDecimal).toString
                        ElseIf TypeOf lhobject Is WrpInteger Then
                            .TpStr = DOPL.誥(DirectCast(lhobject, WrpInteger).intValue)
                        ElseIf TypeOf lhobject Is WrpBoolean Then
                            .TpStr = DOPL.誥(DirectCast(lhobject, WrpBoolean).booleanValue)
                        Else
                            lhstring = lhobject.GetType.ToString
                            Select Case lhstring
                                Case "System.Decimal"
                                    .TpStr = DirectCast(lhobject, Decimal).ToString
                                Case "System.Int32"
                                    .TpStr = DOPL.誥(DirectCast(lhobject, Integer))
                                Case "System.Boolean"
                                    .TpStr = DOPL.誥(DirectCast(lhobject, Boolean))
                                Case Else
                                    Throw New WorkFrameException("31790,SListManager")
                            End Select
                        End If

                        ' 嘲 is True only between here and the end of the block, and only when 癶 is
                        ' set.
                        .嗔 = 2
                        If 癶 Then
                            .嘲 = True
                        End If
                        ' The previous 珱 value is restored instead of setting False, so a caller
                        ' that had it True keeps it.
                        Dim currentChecks As Boolean
                        currentChecks = 珱
                        珱 = True
                        贏(Tx, nb(Px))
                        珱 = currentChecks
                        .哈()
                        濔()
                        Dim viewval As Object
                        viewval = .踵(帛(Tx))
                        .曼 = .叟
                        ' When 癬 is set, the third argument of 豢 follows AutoEnter = 1; otherwise
                        ' it is always True.
                        If 癬 Then
                            '   If RUN, display new value then AutoReturn
                            If .AutoEnter = 1 Then
                                豢(Px, viewval, True)
                            Else
                                豢(Px, viewval, False)
                            End If
                        Else
                            豢(Px, viewval, True)
                        End If
                        If 癶 Then
                            .嘲 = False
                        End If
                    End With

                End If

            Else

                痙 = 0  '   Return to ComboBox context
                痍 = Tx '   Take return to ComboBox context

            End If

        Else

            ' Without a list, only a WPF ComboBox at Tx avoids the beep.
            If Not (TypeOf 鐺(Tx) Is System.Windows.Controls.ComboBox) Then
                Beep()
            End If

        End If

    End Sub


    ''' <summary>
    ''' Delete command: returns 1 outside Mode 3 and above, or when the check gives 0; 0 when
    ''' 譴("DeleteCm") is True; otherwise the result of the chosen handler.
    ''' </summary>
    Private Function 軒() As Integer

        Dim i As Integer

        If Mode >= 3 Then

            If 譴("DeleteCm") Then
                Return 0
            End If

            Dim testinfchar As Char

            ' "C" counts only with RunOptionLocalPiece; "C" without it falls to the last branch,
            ' so i is 0 and the method returns 1.
            testinfchar = DOPL.碎(za, 11)

            If RunOptionLocalPiece AndAlso testinfchar = "C"c Then
                諡(600)
                i = 尅
            ElseIf testinfchar = "L"c Then
                ' A failure in gi is passed to k1 with the same 112 as nz, and i = 0 then makes
                ' the method return 1; 瓠(112) runs in both cases.
                Try
                    nz(112)
                    i = gi()
                Catch ex As Exception
                    k1(112, ex)
                    i = 0
                End Try
                瓠(112)
            Else
                i = 0
            End If

            If i = 0 Then
                Return 1
            End If

            PxDe = BodyV * De
            PxEDe = EBodyV * De

            If 妣 Then
                鍵()
            End If

            ' Values 1 to 4 choose a handler, with 2 depending on AppType being "U" or "EU"; any
            ' other nonzero value, negative ones included, goes to 険.
            If i = 1 Then
                Return 遣(Mode, False, False)
            End If

            If i = 2 Then
                If AppType.Equals("U") OrElse AppType.Equals("EU") Then
                    Return 弦(False)
                Else
                    Return 蛞(Mode, -1, False)
                End If
            End If

            If i = 3 Then
                Return 蛞(Mode, -1, False)
            End If

            If i = 4 Then
                Return 弦(False)
            End If

            Return 険(Mode, False)

        Else

            Beep()

            Return 1

        End If


    End Function

    ''' <summary>
    ''' Select command: returns 0 in Mode 2 or when 譴("SelectCm") is True, otherwise the result of
    ''' the handler chosen by testinf.
    ''' </summary>
    Private Function 遣(ByVal callMode As Integer, _
                     ByVal displayFlag As Boolean, _
                     ByVal checkSelect As Boolean) As Integer

        Dim i As Char
        Dim result As Integer
        Dim testinf As Integer

        If Mode = 2 Then
            Return 0
        End If


        ' The SelectCm test runs only with checkSelect, an InitValStatus that differs from Mode,
        ' and 嬾 at 0.
        If checkSelect AndAlso InitValStatus <> Mode Then
            If 嬾 = 0 Then
                If 譴("SelectCm") Then
                    Return 0
                End If
            End If
        End If


        ' "C" needs RunOptionLocalPiece; "L" calls gu and falls back to 2 on an exception, as does
        ' any other character.
        i = DOPL.碎(za, 2)

        If RunOptionLocalPiece AndAlso i = "C"c Then
            諡(1700)
            testinf = 尅
        ElseIf i = "L"c Then
            瓩 = 瓮
            Try
                nz(103)
                testinf = gu()
            Catch ex As Exception
                k1(103, ex)
                testinf = 2
            End Try
            瓧(103)
        Else
            testinf = 2
        End If

        ' Skipped in SilentBatch; an exception here is only passed to DOPL.睹 as text and does not
        ' stop the command.
        If Not (SilentBatch) Then
            Try
                DOPL.恠(DOPL.窖(myForm))
            Catch ex As Exception
                DOPL.睹(ex.ToString)
            End Try
        End If

        ' 0 returns 0 and 1 switches to Mode 2, with 2 to 4 and 15 chosen as in 軒; in the last
        ' case, when 潼 is set and both callMode and Mode are 1, Mode becomes 2 before 険.
        If testinf = 0 Then
            result = 0
        ElseIf testinf = 1 Then
            嬾 = 2
            ' 跂 gets displayFlag only when 娉 and 畄 are both set; 嬾 stays 2 only until it is reset
            ' to 0 below.
            SetMode(2)
            If 娉 AndAlso 畄 Then
                跂(displayFlag, False)
            Else
                跂(False, False)
            End If
            result = 1
        ElseIf testinf = 2 Then
            If AppType.Equals("U") OrElse AppType.Equals("EU") Then
                result = 権(callMode, 0, False)
            Else
                result = 蛞(callMode, 0, False)
            End If
        ElseIf testinf = 3 Then
            result = 蛞(callMode, 0, False)
        ElseIf testinf = 4 Then
            result = 権(callMode, 0, False)
        ElseIf testinf = 15 Then
            result = 険(callMode, True)
        ElseIf 潼 AndAlso callMode = 1 AndAlso Mode = 1 Then
            Mode = 2
            result = 険(callMode, False)
        Else
            result = 険(callMode, False)
        End If

        庠()
        嬾 = 0
        ' 幺 runs only if Mode is 2 after dispatch, for example after testinf 1 or the 潼 case.
        kj()
        If Mode = 2 Then
            幺()
        End If

        Return result

    End Function

    ''' <summary>
    ''' Reads two characters, j from zb and mainproc from za, and uses them to choose which calls
    ''' run and how WorkBool is set.
    ''' </summary>
    Private Sub 鍵()

        Dim j As Char
        Dim mainproc As Char

        j = DOPL.碎(zb, 10)
        mainproc = DOPL.碎(za, 14)

        ' "M" takes both this path and the 諡(1900) call below when RunOptionLocalPiece is set; an
        ' exception in iy goes to k1(11) and 瓧(11) still runs.
        If j = "L"c OrElse j = "M"c Then

            瓩 = 瓮
            Try
                瓱(11)
                iy()
            Catch ex As Exception
                k1(11, ex)
            End Try
            瓧(11)

        End If

        If RunOptionLocalPiece Then
            If mainproc = "C"c OrElse j = "C"c OrElse j = "M"c Then
                諡(1900)
            End If
        End If

        ' "L" sets WorkBool from gw, or False on an exception; "C" leaves WorkBool unchanged.
        If mainproc = "L"c Then

            瓩 = 瓮
            Try
                nz(115)
                WorkBool = gw()
            Catch ex As Exception
                k1(115, ex)
                WorkBool = False
            End Try
            瓧(115)

        ElseIf mainproc <> "C"c Then
            ' Any mainproc other than "C" and "L" sets WorkBool to True.
            WorkBool = True
        End If

    End Sub

End Class
