' Deferred visibility and enabled changes for controls, menu items and tool strip items, scrolling
' of the two repeating row regions (Body and EBody) of the form, and checking and caret placement
' when an item control gets focus. SetVisible finds a control by its exact name or by the numbered
' names name_0, name_1 and so on. It applies the change at once, or, while 濔 is True, hands a
' PropertyBlock to 埖; 烟 applies the blocks that 堊 returns. 貶 and 賈 mirror each other: each clamps
' the requested top record, shifts TopDe or TopEDe, redraws every visible row from the nb items,
' runs a hook, recomputes the scroll range and moves the cursor into the region. 赱 and 赳 reset
' scroll and undo state for one region, and 貂 checks that Px matches the focused control before
' returning a status code.
Imports System.Windows.Forms

Partial Public MustInherit Class FormLocalOrOp
  Inherits FormPlatform

  '********
  '* Undo *
  '********

  Public Overloads Sub SetVisible(ByVal ps_ControlName As String, ByVal pm_Visible As Boolean)
    ' ico_Control keeps an exact-name match; when it is set the loop below runs once, otherwise
    ' loo_Temp walks name_0, name_1, ... until 灑 returns Nothing.
    Dim ico_Control As Object
    Dim li_ControlIndex As Integer
    Dim ls_ControlName As String
    Dim loo_Temp As Object

    ' A Nothing or empty name throws before any lookup is made.
    If ps_ControlName Is Nothing OrElse ps_ControlName.Length = 0 Then
      Throw New WorkFrameException("｢パラメタのコントロール名が指定されていません (SetVisible)｣")
    End If

    ' The exact name is tried first; only when it yields Nothing is the indexed name with
    ' DOPL.誥(0) looked up.
    ico_Control = 灑(ps_ControlName)

    li_ControlIndex = 0
    ls_ControlName = ps_ControlName & "_" & DOPL.誥(li_ControlIndex)

    If ico_Control Is Nothing Then
      loo_Temp = 灑(ls_ControlName)
    Else
      loo_Temp = ico_Control
    End If

    ' Neither the exact name nor index 0 was found, so nothing is changed and the call fails
    ' naming the control.
    If loo_Temp Is Nothing Then
      Throw New WorkFrameException("｢パラメタのコントロール '" & ps_ControlName & "' が見つかりません (SetVisible)｣")
    End If

    While Not (loo_Temp Is Nothing)
      ' While 濔 is True the change is not applied here but wrapped with kind 32 and passed to 埖; 烟
      ' treats kind 32 as visibility when such a block comes back from 堊.
      If 濔 Then
        Dim lpb_Temp As FormSuper.PropertyBlock
        lpb_Temp = New FormSuper.PropertyBlock(loo_Temp, pm_Visible, CByte(32))
        埖(lpb_Temp)
      Else
        ' Objects of any other type are skipped without error.
        If TypeOf loo_Temp Is Control Then
          DOPL.SetVisible(CType(loo_Temp, Control), pm_Visible)
        ElseIf TypeOf loo_Temp Is MenuItem Then
          DOPL.SetVisible(CType(loo_Temp, MenuItem), pm_Visible)
        ElseIf TypeOf loo_Temp Is ToolStripItem Then
          CType(loo_Temp, ToolStripItem).Visible = pm_Visible
        End If
      End If

      ' An exact-name match stands for a single object, so no indexed names are probed.
      If Not (ico_Control Is Nothing) Then
        Exit While
      End If

      ' The walk stops at the first missing index: if name_0 and name_2 exist but name_1 does not,
      ' only name_0 is changed.
      li_ControlIndex += 1
      ls_ControlName = ps_ControlName & "_" & DOPL.誥(li_ControlIndex)
      loo_Temp = 灑(ls_ControlName) ' Next
    End While
  End Sub

  ''' <summary>
  ''' Takes blocks from 堊 until it returns Nothing and decodes each 埆 value. An odd value means
  ''' True, and once that 1 is removed, 16 selects Enabled and 32 selects Visible. For example, 33
  ''' makes the object visible and 16 disables it. Any other value, or an object that is not a
  ''' Control, MenuItem or ToolStripItem, is ignored.
  ''' </summary>
  Friend Sub 烟()
    Dim lo_Ctl As Object
    Dim lpb_Temp As FormSuper.PropertyBlock
    Dim bo_Temp As Boolean
    Dim lb_Value As Byte

    '
    '   Ctrl.SetVisible/SetEnabled Value End Timing Routine
    '
    lpb_Temp = 堊()
    While Not (lpb_Temp Is Nothing)
      lo_Ctl = lpb_Temp.埔
      bo_Temp = False
      lb_Value = lpb_Temp.埆
      ' The low bit carries the Boolean; it is subtracted so the comparisons below see only the
      ' property kind.
      If (lb_Value Mod 2) = 1 Then
        bo_Temp = True
        lb_Value = lb_Value - 1
      End If
      If TypeOf lo_Ctl Is Control Then
        If lb_Value = 16 Then
          DOPL.SetEnabled(CType(lo_Ctl, Control), bo_Temp)
        ElseIf lb_Value = 32 Then
          DOPL.SetVisible(CType(lo_Ctl, Control), bo_Temp)
        End If
      ElseIf TypeOf lo_Ctl Is MenuItem Then
        If lb_Value = 16 Then
          DOPL.SetEnabled(CType(lo_Ctl, MenuItem), bo_Temp)
        ElseIf lb_Value = 32 Then
          DOPL.SetVisible(CType(lo_Ctl, MenuItem), bo_Temp)
        End If
      ElseIf TypeOf lo_Ctl Is ToolStripItem Then
        If lb_Value = 16 Then
          CType(lo_Ctl, ToolStripItem).Enabled = bo_Temp
        ElseIf lb_Value = 32 Then
          CType(lo_Ctl, ToolStripItem).Visible = bo_Temp
        End If
      End If
      lpb_Temp = 堊()
    End While
  End Sub

  ''' <summary>
  ''' Does nothing on the central form base. A scroll reset recomputes the range, moves the Body
  ''' region to record 0 and pushes that position to 炯 through 幵. An undo reset sets UndoDeOp to 0
  ''' and 崗 to -1. Either reset can be asked for without the other.
  ''' </summary>
  Friend Overrides Sub 赱(ByVal pb_ResetScroll As Boolean, ByVal pb_ResetUndo As Boolean)
    If IsCentralFormBase() Then Exit Sub
    If pb_ResetScroll Then
      AdjustScrlCount()
      壞 = 0 ' Reset start position for setting Grid Line
      TopDe = 0
      幵(炯, TopDe)
    End If

    If pb_ResetUndo Then
      UndoDeOp = 0
      崗 = -1
    End If
  End Sub

  ''' <summary>
  ''' EBody counterpart of 赱: the same steps using AdjustEScrlCount, 墺, TopEDe, 炒, UndoEDeOp and 崕.
  ''' </summary>
  Friend Overrides Sub 赳(ByVal pb_ResetScroll As Boolean, ByVal pb_ResetUndo As Boolean)
    If IsCentralFormBase() Then Exit Sub
    If pb_ResetScroll Then
      AdjustEScrlCount()
      墺 = 0 ' Reset start position for setting Grid Line
      TopEDe = 0
      幵(炒, TopEDe)
    End If

    If pb_ResetUndo Then
      UndoEDeOp = 0
      崕 = -1
    End If
  End Sub

  ''' <summary>
  ''' Scrolls the EBody region so its top record moves toward pi_NewTopEDe, redraws every visible
  ''' EBody row, then optionally moves the cursor back into the region. It is the EBody mirror of 貶.
  ''' </summary>
  Friend Overrides Sub 賈(ByVal pi_NewTopEDe As Integer, ByVal pb_SetCursor As Boolean)
    Dim li_Sign As Integer
    Dim li_OldTopEDe As Integer
    Dim li_OldEx As Integer
    Dim li_Delta As Integer
    Dim i, j As Integer
    Dim li_Row As Integer
    Dim li_Px, li_OldPx As Integer
    Dim lio_NewitemBase, lio_OlditemBase As ItemBase
    Dim bo_SaveMaskfurigana As Boolean
    Dim li_EDe As Integer
    Dim li_CurX As Integer

    疚("PerformEScrl")

    ' Asking for the current top is a no-op.
    If pi_NewTopEDe = TopEDe Then Exit Sub

    ' With 嫐 set, cursor placement is kept only when focus is already in the EBody block.
    If 嫐 Then
      pb_SetCursor = (pb_SetCursor AndAlso ActiveBlockNo = EBodyBlockNo) ' Use CursorPosIndep if current focus(Cursor) is at EBodyBlock.
    End If

    li_OldTopEDe = TopEDe
    li_OldEx = Tx

    ' CalcEScrlDelta may clamp the move; if clamping leaves the top unchanged, nothing is redrawn.
    li_Delta = CalcEScrlDelta(pi_NewTopEDe)
    If TopEDe + li_Delta = li_OldTopEDe Then Exit Sub

    ' This runs while Px and Tx still refer to the pre-scroll row, before TopEDe changes.
    If 巍 AndAlso Tx >= 0 AndAlso Px >= 0 Then
      nb(Px).嚥(澤(Tx))
    End If

    If Not 濔 AndAlso IsCurrentItemIncomplete() Then
      MakeCurrentItemComplete() ' Complete the string in the current item when scroll called with mouse click, etc.
    End If

    If pb_SetCursor Then ' Set CursorPosIndep (for Progress-debug )
      FocusTx(-1)
    End If

    ' TopEDe must change before the loop, because every row's item index below is derived from it.
    TopEDe += li_Delta
    幵(炒, TopEDe) ' Set TopEDe Position for Recover Screen.

    Dim bo_SaveAbsentMode As Boolean
    ' 疇 is forced True for the redraw and restored from bo_SaveAbsentMode once every row is drawn.
    bo_SaveAbsentMode = 疇
    疇 = True ' exec_aggregation_under_absent_for_print

    ' The loop runs to MaxEDspC inclusive, so MaxEDspC + 1 lines. Line j shows record j + TopEDe,
    ' whose first nb index is EBodyPx + EBodyV * (j + TopEDe). With EBodyPx 40, EBodyV 5, TopEDe 2
    ' and j 1, that is 55. Indexes at or past TailPx map to record MaxEDe and are flagged so they
    ' show 蹂(Nothing) and an unchecked box.
    For j = 0 To MaxEDspC ' Screen line
      li_EDe = EBodyPx + EBodyV * (j + TopEDe)
      If li_EDe >= TailPx Then
        li_EDe = EBodyPx + EBodyV * MaxEDe ' for data line, set maximum record no. at MaxEDe
        bo_SaveMaskfurigana = True
      Else
        bo_SaveMaskfurigana = False
      End If
      ' The old index is found the same way from li_OldTopEDe, so each control can be compared
      ' with the item it showed before.
      li_OldPx = EBodyPx + EBodyV * (j + li_OldTopEDe)
      If li_OldPx >= TailPx Then
        li_OldPx = EBodyPx + EBodyV * MaxEDe
      End If
      ' li_CurX is the first control index of screen line j. Field i uses control li_CurX + i and
      ' item li_Px = li_EDe + i.
      li_CurX = EBodyTx + EBodyN * j
      For i = 0 To EBodyN - 1 ' For every field in the current record
        li_Row = li_CurX + i ' Row in process control
        li_Px = li_EDe + i
        lio_NewitemBase = nb(li_Px)
        ' MaskFurigana is True only while the item's text and 嚮 value are written to the control.
        MaskFurigana = True
        ' A type 75 item is checked only when DOPL.禹 of TpStr is non-empty, DOPL.禮 of that is
        ' non-empty, and the line holds a real record.
        If lio_NewitemBase.TypeA = 75 Then
          Dim s_TpStr As String = DOPL.禹(lio_NewitemBase.TpStr)
          If Not s_TpStr Is Nothing AndAlso s_TpStr.Length <> 0 AndAlso DOPL.禮(s_TpStr).Length <> 0 AndAlso Not bo_SaveMaskfurigana = True Then
            廏(li_Row, System.Windows.Forms.CheckState.Checked)
          Else
            廏(li_Row, System.Windows.Forms.CheckState.Unchecked)
          End If
        ElseIf bo_SaveMaskfurigana Then
          鑚(li_Row, lio_NewitemBase.蹂(Nothing))
          lio_NewitemBase.囀()
        Else
          鑚(li_Row, lio_NewitemBase.TpStr)
          lio_NewitemBase.囀()
        End If
        庠(li_Row, lio_NewitemBase.嚮())
        MaskFurigana = False
        lio_NewitemBase.囈(li_Row)

        ' The control is reconfigured only when the in/out mode for the current Mode or 噫 differs
        ' between the new and old item. The old item's TypeA selects 帛 or 廈; 111 needs nothing,
        ' and every other type throws with its code.
        lio_OlditemBase = nb(li_OldPx + i)
        If lio_NewitemBase.GetInOutModeOfMode(Mode) <> lio_OlditemBase.GetInOutModeOfMode(Mode) OrElse _
         lio_NewitemBase.噫 <> lio_OlditemBase.噫 Then
          Select Case lio_OlditemBase.TypeA
            Case 67
              帛(li_Row, lio_NewitemBase.啗() AndAlso lio_NewitemBase.啜())
            Case 76
              Throw New WorkFrameException("88230,PerformEScrl")
            Case 82, 114
              Throw New WorkFrameException("88240,PerformEScrl")
            Case 75
              廈(li_Row, lio_NewitemBase.啗() AndAlso lio_NewitemBase.啜())
            Case 79
              Throw New WorkFrameException("88250,PerformEScrl")
            Case 111
            Case 86
              Throw New WorkFrameException("88210,PerformEScrl")
            Case Else
              Throw New WorkFrameException("88220,PerformEScrl")
          End Select
        End If
      Next
    Next

    疇 = bo_SaveAbsentMode

    ' li_Sign briefly holds LastEDe so the check after the hook can see whether the hook raised
    ' it.
    li_Sign = LastEDe

    ' The hook runs only when DOPL.祕(za, 30) is "L". 畴(131) runs whether or not g2 throws, and a
    ' throw goes to k1 and sets WorkBool False.
    If DOPL.祕(za, 30) = "L"c Then
      Try
        nz(131)
        WorkBool = g2()
      Catch lo_Ex As Exception
        k1(131, lo_Ex)
        WorkBool = False
      End Try
      畴(131)
    Else
      WorkBool = True
    End If
    ' If LastEDe grew and Mode is not 1, the scroll range is recomputed.
    If LastEDe > li_Sign Then ' when last data is changed from complete to uncomplete
      If Me.Mode <> 1 Then
        Call AdjustEScrlCount()
      End If
    End If

    ' A cursor that was on a control before EBodyTx or at or after EBodyEndTx is put back there. A
    ' Tx of -1 means no cursor and falls through.
    If (li_OldEx >= 0 AndAlso li_OldEx < EBodyTx) OrElse li_OldEx >= EBodyEndTx Then
      If pb_SetCursor Then
        MoveCursorTo(li_OldEx)
      End If
      GoTo PerformEScrl_Exit
    End If

    ' In absent mode, cursor do not move to BodyBlock
    If Not 癸 Then
      嶷 = True
    End If

    ' li_Sign is the same field in the shifted row. With EBodyTx 10, EBodyN 3, old Tx 16 and a
    ' scroll of +1, it is 13. Off the top, 10 + (16 - 10) Mod 3 gives 10, the same field on the
    ' first line; off the bottom it becomes that field on the last line.
    li_Sign = li_OldEx - EBodyN * (TopEDe - li_OldTopEDe)
    If li_OldEx < 0 Then
    ElseIf li_Sign < EBodyTx Then
      li_Sign = EBodyTx + ((li_OldEx - EBodyTx) Mod EBodyN)
    ElseIf li_Sign >= EBodyEndTx Then
      li_Sign = EBodyTx + EBodyN * MaxEDspC + ((li_OldEx - EBodyTx) Mod EBodyN)
    End If

    Call AdjustEScrlCount()

    ' Without cursor placement the redraw and range update are all that happens.
    If Not pb_SetCursor Then
      GoTo PerformEScrl_Exit
    End If

    ' Scrolling forward first searches the same column downward a row at a time (direction 3),
    ' then every control from li_Sign to the end (direction 1), then from EBodyTx. 癪 decides
    ' whether a control can take the cursor.
    If li_Delta > 0 Then
      If TopEDe < 0 AndAlso TopEDe >= MaxEDe Then
      ElseIf li_OldEx >= 0 Then
        CursorDirection = 3
        ' 癪 gets the TypeA of item nb(鑷(j)) together with the control index j.
        For i = li_Sign To EBodyEndTx - 1 Step EBodyN
          j = i
          If 癪(nb(鑷(j)).TypeA, j) Then
            MoveCursorTo(j)
            GoTo PerformEScrl_Exit
          End If
        Next
        CursorDirection = 1
        癶 = False
        For i = li_Sign To ControlsC - 1
          j = i
          If 癪(nb(鑷(j)).TypeA, j) Then
            MoveCursorTo(j)
            GoTo PerformEScrl_Exit
          End If
        Next
      End If
      CursorDirection = 1
      癶 = False
      ' The last scan stops at once if TopEDe is outside 0 to MaxEDe - 1.
      For i = EBodyTx To ControlsC - 1
        If TopEDe < 0 OrElse TopEDe >= MaxEDe Then
          Exit For
        End If
        If 癪(nb(鑷(i)).TypeA, i) Then
          MoveCursorTo(i)
          Exit For
        End If
      Next
    ElseIf li_Delta < 0 Then
      ' Scrolling back searches the same column upward to EBodyN, then every control down to 0
      ' (direction 2), then from EBodyEndTx - 1 down.
      If TopEDe < 0 AndAlso TopEDe >= MaxEDe Then
      ElseIf li_OldEx >= 0 Then
        For i = li_Sign To EBodyN Step -EBodyN
          j = i
          If 癪(nb(鑷(j)).TypeA, j) Then
            MoveCursorTo(j)
            GoTo PerformEScrl_Exit
          End If
        Next
        CursorDirection = 2
        For i = li_Sign To 0 Step -1
          If 癪(nb(鑷(i)).TypeA, i) Then
            MoveCursorTo(i)
            GoTo PerformEScrl_Exit
          End If
        Next
      End If
      CursorDirection = 2
      For i = EBodyEndTx - 1 To 0 Step -1
        If TopEDe < 0 OrElse TopEDe >= MaxEDe Then
          Exit For
        End If
        If 癪(nb(鑷(i)).TypeA, i) Then
          MoveCursorTo(i)
          Exit For
        End If
      Next
    End If
' Every early exit after the redraw jumps here.
PerformEScrl_Exit:
  End Sub

  ''' <summary>
  ''' Returns how far TopEDe may move toward pi_NewTopEDe. The cases below cover a single-line view,
  ''' a view that holds all records, short data and requests past the last data. The result is then
  ''' clamped so the top never goes below 0 or past the larger of li_Max and 現, minus MaxEDspC.
  ''' </summary>
  Private Function CalcEScrlDelta(ByVal pi_NewTopEDe As Integer) As Integer
    Dim li_Max As Integer
    Dim li_Compensation As Integer
    Dim li_Return As Integer
    Dim li_Sign1 As Integer

    ' li_Max is LastEDe - 1 when 鐐 is set, 錣() is False and Mode is at least 3; otherwise it is
    ' MaxEDe.
    If 鐐 AndAlso Not 錣() AndAlso Mode >= 3 Then
      li_Max = LastEDe - 1
    Else
      li_Max = MaxEDe
    End If

    li_Compensation = GetEDeCompensation()

    ' With MaxEDspC 0 the single visible line may move to any record up to LastEDe minus the
    ' compensation, and otherwise stays put.
    If MaxEDspC = 0 Then
      If LastEDe - li_Compensation <= 0 Then
        li_Return = 0
      ElseIf pi_NewTopEDe > LastEDe - li_Compensation Then
        li_Return = 0
      Else
        li_Return = pi_NewTopEDe - TopEDe
      End If
    ElseIf MaxEDspC >= MaxEDe Then
      li_Return = 0
    ElseIf TopEDe = 0 AndAlso LastEDe - li_Compensation <= MaxEDspC AndAlso 現 <= MaxEDspC Then
      li_Return = 0
    ElseIf pi_NewTopEDe < 現 - MaxEDspC AndAlso 現 >= li_Max Then
      li_Return = pi_NewTopEDe - TopEDe
    ElseIf pi_NewTopEDe >= 現 - MaxEDspC AndAlso 現 > LastEDe Then
      li_Return = 現 - MaxEDspC - TopEDe
    ElseIf pi_NewTopEDe >= LastEDe - li_Compensation AndAlso pi_NewTopEDe >= 現 - MaxEDspC Then
      ' A request past the last data puts the last data record, LastEDe - compensation - 1, at the
      ' top.
      li_Return = LastEDe - li_Compensation - 1 - TopEDe
    ElseIf TopEDe = 0 AndAlso LastEDe - li_Compensation <= MaxEDspC Then
      li_Return = 0
    Else
      li_Return = pi_NewTopEDe - TopEDe
    End If

    If li_Max > 現 Then
      li_Sign1 = li_Max
    Else
      li_Sign1 = 現
    End If
    ' For example, TopEDe 4 with a request for -6 returns -4. With li_Max 20, 現 15 and MaxEDspC 5,
    ' a raw result of +6 from TopEDe 12 is cut to 15 - 5 - 12 = 3.
    If TopEDe + li_Return < 0 Then
      li_Return = -TopEDe
    ElseIf TopEDe + li_Return > li_Sign1 - MaxEDspC AndAlso li_Sign1 - MaxEDspC > 0 Then
      li_Return = li_Sign1 - MaxEDspC - TopEDe
    End If
    Return li_Return
  End Function

  ''' <summary>
  ''' Computes li_Max2, the highest top record, with the same li_Max and compensation rules as
  ''' CalcEScrlDelta. It then passes the larger of li_Max2 and 現 - MaxEDspC, offset by
  ''' FormPlatform.澑(炒) - 1, to 幺. For example, LastEDe 30, compensation 0, MaxEDspC 5 and li_Max 50
  ''' give 29 + 澑 - 1 when 現 is 10.
  ''' </summary>
  Public Sub AdjustEScrlCount()
    Dim li_Max As Integer
    Dim li_Compensation As Integer
    Dim li_Max2 As Integer

    疚("")

    If 鐐 AndAlso Not 錣() AndAlso Mode >= 3 Then
      li_Max = LastEDe - 1
    Else
      li_Max = MaxEDe
    End If

    li_Compensation = GetEDeCompensation()

    If MaxEDspC = 0 Then
      li_Max2 = LastEDe - li_Compensation
    ElseIf TopEDe = 0 AndAlso LastEDe - li_Compensation <= MaxEDspC Then
      li_Max2 = 0
    ElseIf LastEDe - li_Compensation > li_Max - MaxEDspC Then
      li_Max2 = li_Max - MaxEDspC
    Else
      li_Max2 = LastEDe - li_Compensation - 1
    End If

    ' Without 炒 there is nothing to update.
    If 炒 Is Nothing Then Exit Sub

    If li_Max2 > 現 - MaxEDspC Then
      幺(炒, li_Max2 + FormPlatform.澑(炒) - 1)
    Else
      幺(炒, 現 - MaxEDspC + FormPlatform.澑(炒) - 1)
    End If
  End Sub

  ''' <summary>
  ''' Body counterpart of 賈: it uses TopDe, BodyPx, BodyV, BodyN, MaxDspC, MaxDe and 限 for the
  ''' delta. Rows at or past EBodyPx map to MaxDe, and the hook uses index 28, g7 and 129.
  ''' </summary>
  Friend Overrides Sub 貶(ByVal pi_NewTopDe As Integer, ByVal pb_SetCursor As Boolean)
    Dim li_Sign As Integer
    Dim li_OldTopDe As Integer
    Dim li_OldEx As Integer
    Dim li_Delta As Integer
    Dim i, j As Integer
    Dim li_Row As Integer
    Dim li_Px, li_OldPx As Integer
    Dim lio_NewitemBase, lio_OlditemBase As ItemBase
    Dim bo_SaveMaskfurigana As Boolean
    Dim li_De As Integer
    Dim li_CurX As Integer

    疚("PerformScrl")

    If pi_NewTopDe = TopDe Then Exit Sub

    If 嫐 Then
      pb_SetCursor = (pb_SetCursor AndAlso ActiveBlockNo = BodyBlockNo) ' Use CursorPosIndep if current focus(Cursor) is at BodyBlock.
    End If

    li_OldTopDe = TopDe
    li_OldEx = Tx

    li_Delta = 限(pi_NewTopDe)
    If TopDe + li_Delta = li_OldTopDe Then Exit Sub

    If 巍 AndAlso Tx >= 0 AndAlso Px >= 0 Then
      nb(Px).嚥(澤(Tx))
    End If

    If Not 濔 AndAlso IsCurrentItemIncomplete() Then
      MakeCurrentItemComplete() ' Complete the string in the current item when scroll called with mouse click, etc.
    End If

    If pb_SetCursor Then ' Set CursorPosIndep (for Progress-debug )
      FocusTx(-1)
    End If

    TopDe += li_Delta
    幵(炯, TopDe) ' Set TopDe Position for Recover Screen.

    Dim bo_SaveAbsentMode As Boolean
    bo_SaveAbsentMode = 疇
    疇 = True ' exec_aggregation_under_absent_for_print

    For j = 0 To MaxDspC ' Screen line
      li_De = BodyPx + BodyV * (j + TopDe)
      ' Body item indices end where EBody's begin, so EBodyPx is the overflow bound here.
      If li_De >= EBodyPx Then
        li_De = BodyPx + BodyV * MaxDe ' for data line, set maximum record no. at MaxDe
        bo_SaveMaskfurigana = True
      Else
        bo_SaveMaskfurigana = False
      End If
      li_OldPx = BodyPx + BodyV * (j + li_OldTopDe)
      If li_OldPx >= EBodyPx Then
        li_OldPx = BodyPx + BodyV * MaxDe
      End If
      li_CurX = BodyTx + BodyN * j
      For i = 0 To BodyN - 1 ' For every field in the current record
        li_Row = li_CurX + i ' Row in process control
        li_Px = li_De + i
        lio_NewitemBase = nb(li_Px)
        MaskFurigana = True
        If lio_NewitemBase.TypeA = 75 Then
          Dim s_TpStr As String = DOPL.禹(lio_NewitemBase.TpStr)
          If Not s_TpStr Is Nothing AndAlso s_TpStr.Length <> 0 AndAlso DOPL.禮(s_TpStr).Length <> 0 AndAlso Not bo_SaveMaskfurigana = True Then
            廏(li_Row, System.Windows.Forms.CheckState.Checked)
          Else
            廏(li_Row, System.Windows.Forms.CheckState.Unchecked)
          End If
        ElseIf bo_SaveMaskfurigana Then
          鑚(li_Row, lio_NewitemBase.蹂(Nothing))
          lio_NewitemBase.囀()
        Else
          鑚(li_Row, lio_NewitemBase.TpStr)
          lio_NewitemBase.囀()
        End If
        庠(li_Row, lio_NewitemBase.嚮())
        MaskFurigana = False
        lio_NewitemBase.囈(li_Row)

        lio_OlditemBase = nb(li_OldPx + i)
        If lio_NewitemBase.GetInOutModeOfMode(Mode) <> lio_OlditemBase.GetInOutModeOfMode(Mode) OrElse _
         lio_NewitemBase.噫 <> lio_OlditemBase.噫 Then
          Select Case lio_OlditemBase.TypeA
            Case 67
              帛(li_Row, lio_NewitemBase.啗() AndAlso lio_NewitemBase.啜())
            Case 76
              Throw New WorkFrameException("88230,PerformScrl")
            Case 82, 114
              Throw New WorkFrameException("88240,PerformScrl")
            Case 75
              廈(li_Row, lio_NewitemBase.啗() AndAlso lio_NewitemBase.啜())
            Case 79
              Throw New WorkFrameException("88250,PerformScrl")
            Case 111
            Case 86
              Throw New WorkFrameException("88210,PerformScrl")
            Case Else
              Throw New WorkFrameException("88220,PerformScrl")
          End Select
        End If
      Next
    Next

    疇 = bo_SaveAbsentMode

    li_Sign = LastDe

    If DOPL.祕(za, 28) = "L"c Then
      Try
        nz(129)
        WorkBool = g7()
      Catch lo_Ex As Exception
        k1(129, lo_Ex)
        WorkBool = False
      End Try
      畴(129)
    Else
      WorkBool = True
    End If
    If LastDe > li_Sign Then ' when last data is changed from complete to uncomplete
      If Me.Mode <> 1 Then
        Call AdjustScrlCount()
      End If
    End If

    If (li_OldEx >= 0 AndAlso li_OldEx < BodyTx) OrElse li_OldEx >= BodyEndTx Then
      If pb_SetCursor Then
        MoveCursorTo(li_OldEx)
      End If
      GoTo PerformScrl_Exit
    End If

    ' In absent mode, cursor do not move to BodyBlock
    If Not 癸 Then
      嶷 = True
    End If

    ' Same field-preserving shift as in 賈, bounded by BodyTx and BodyEndTx.
    li_Sign = li_OldEx - BodyN * (TopDe - li_OldTopDe)
    If li_OldEx < 0 Then
    ElseIf li_Sign < BodyTx Then
      li_Sign = BodyTx + ((li_OldEx - BodyTx) Mod BodyN)
    ElseIf li_Sign >= BodyEndTx Then
      li_Sign = BodyTx + BodyN * MaxDspC + ((li_OldEx - BodyTx) Mod BodyN)
    End If

    AdjustScrlCount()

    If Not pb_SetCursor Then
      GoTo PerformScrl_Exit
    End If

    If li_Delta > 0 Then
      If TopDe < 0 AndAlso TopDe >= MaxDe Then
      ElseIf li_OldEx >= 0 Then
        CursorDirection = 3
        For i = li_Sign To BodyEndTx - 1 Step BodyN
          j = i
          If 癪(nb(鑷(j)).TypeA, j) Then
            MoveCursorTo(j)
            GoTo PerformScrl_Exit
          End If
        Next
        CursorDirection = 1
        癶 = False
        For i = li_Sign To ControlsC - 1
          j = i
          If 癪(nb(鑷(j)).TypeA, j) Then
            MoveCursorTo(j)
            GoTo PerformScrl_Exit
          End If
        Next
      End If
      CursorDirection = 1
      癶 = False
      For i = BodyTx To ControlsC - 1
        If TopDe < 0 OrElse TopDe >= MaxDe Then
          Exit For
        End If
        If 癪(nb(鑷(i)).TypeA, i) Then
          MoveCursorTo(i)
          Exit For
        End If
      Next
    ElseIf li_Delta < 0 Then
      If TopDe < 0 AndAlso TopDe >= MaxDe Then
      ElseIf li_OldEx >= 0 Then
        For i = li_Sign To BodyN Step -BodyN
          j = i
          If 癪(nb(鑷(j)).TypeA, j) Then
            MoveCursorTo(j)
            GoTo PerformScrl_Exit
          End If
        Next
        CursorDirection = 2
        For i = li_Sign To 0 Step -1
          If 癪(nb(鑷(i)).TypeA, i) Then
            MoveCursorTo(i)
            GoTo PerformScrl_Exit
          End If
        Next
      End If
      CursorDirection = 2
      For i = BodyEndTx - 1 To 0 Step -1
        If TopDe < 0 OrElse TopDe >= MaxDe Then
          Exit For
        End If
        If 癪(nb(鑷(i)).TypeA, i) Then
          MoveCursorTo(i)
          Exit For
        End If
      Next
    End If
PerformScrl_Exit:
  End Sub

  ''' <summary>
  ''' Runs when an item's control gets focus. It checks that Px matches the control, may pad the
  ''' text and place the caret, and returns a status code: 100, 2, 1, 10, 11 or -1.
  ''' </summary>
  Friend Overrides Function 貂(ByVal pio_Item As ItemBase, ByVal pc_Control As Control) As Integer
    Dim li_Row As Integer
    ' 濮 becomes 1 for an item with 嚊, which later shifts the caret one place left of the valid
    ' end.
    If pio_Item.嚊 Then
      濮 = 1
    Else
      濱()
    End If

    ' When none of these cases applies, as for "ncs", SelValid keeps its earlier value.
    If 孀 Then
      SelValid = pio_Item.咬() OrElse pio_Item.KeyInOkClass = 48 OrElse pio_Item.KeyInOkClass = 67
    ElseIf 嫐 Then
      SelValid = pio_Item.咬()
    ElseIf RunOptionSpecSubID.Equals("sdy") Then
      SelValid = (pio_Item.咬() AndAlso pio_Item.嚀 = 1)
    ElseIf RunOptionSpecSubID.Equals("ncs") Then
      ' [ NO ADDITIONAL PROCESSING ]
    End If

    ' Px must match the control index. A Body control row li_Row has field li_Row Mod BodyN on
    ' line li_Row \ BodyN. With BodyTx 10, BodyN 3, BodyV 4, BodyPx 20 and TopDe 2, control 14
    ' needs Px = 20 + 1 + 3 * 4 = 33.
    If Px < BodyTx Then
      If Px <> DOPL.稾(pc_Control) AndAlso pio_Item.TypeA <> 82 AndAlso pio_Item.TypeA <> 114 Then
        Throw New WorkFrameException("78110,EnterManager")
      End If
    ElseIf Px < EBodyPx Then
      li_Row = DOPL.稾(pc_Control) - BodyTx
      If Px <> BodyPx + li_Row Mod BodyN + (li_Row \ BodyN + TopDe) * BodyV Then
        Throw New WorkFrameException("78120,EnterManager")
      End If
    ElseIf Px < TailPx Then
      li_Row = DOPL.稾(pc_Control) - EBodyTx
      If Px <> EBodyPx + li_Row Mod EBodyN + (li_Row \ EBodyN + TopEDe) * EBodyV Then
        Throw New WorkFrameException("78130,EnterManager")
      End If
    Else
      If Px - TailPx + TailTx >= ControlsC Then ' (Under Enhanced Mode)
        Throw New WorkFrameException("78140,EnterManager")
      End If
    End If

    Dim li_WidAftExclCurBefIncl As Integer

    ' A focus event that arrives while SuppressGotLostFocus is 1 is swallowed. The value moves to
    ' 2, so only one event is swallowed.
    If SuppressGotLostFocus = 1 Then
      SuppressGotLostFocus = 2
      巫 = False
      Return 100
    End If

    ' Text with a trailing blank is rebuilt through 踵 and 蹂 and written back with 鑼.
    If 嫐 AndAlso pio_Item.咬() AndAlso pio_Item.嚀 = 1 AndAlso pio_Item.TpStr.EndsWith(" ") Then
      Dim lo_Temp As Object
      lo_Temp = pio_Item.踵(pio_Item.TpStr)
      Call 鑼(pc_Control, pio_Item.蹂(lo_Temp, pio_Item.咐, False))
    End If

    ' The width is measured before padding and drives both the padding amount and whether any
    ' caret placement happens.
    li_WidAftExclCurBefIncl = LenWid(DOPL.諍(pc_Control))

    Dim li_MaxLength As Integer = pio_Item.MaxLength
    Dim curPos As Integer
    Dim c As Char

    ' Only types 67 and 86 get caret placement; other types go straight to the status logic.
    Select Case pio_Item.TypeA
      Case 67, 86
        If SelValid AndAlso 濮 = 1 Then ' movement key with selValid has pushed at the outside of Base.Control
          幎(pc_Control, 0)
        ElseIf pio_Item.嚀 = 0 Then ' one item is seletable(SelValidの手続はItemUpdateとあわせて行え!)
          幎(pc_Control, 0)
        Else
          ' When the text is narrower than MaxLength, 堡 of the missing width is put before the
          ' current text.
          If li_MaxLength > li_WidAftExclCurBefIncl Then
            鑼(pc_Control, 堡(li_MaxLength - li_WidAftExclCurBefIncl) & DOPL.諍(pc_Control))
          End If
          If li_WidAftExclCurBefIncl > 0 Then
            If 嫐 OrElse 鍮 Then ' KeyDown(vbkeyRight) -> 0, KeyPressData -> SelStart
              ' A 嶐 of -1 puts the caret at the end of the valid text minus 濮. Otherwise 嶐 skips
              ' characters that 錮 rejects, or blanks for SelValid items, and is clamped to the
              ' last index.
              If 嶐 = -1 Then
                ' Setting Cursor to the valid head position of the data item.
                幎(pc_Control, LeftWid(DOPL.諍(pc_Control), pio_Item.MaxLength).Length - 濮)
              Else
                ' Setting Cursor for Consecutive Valid Head Position
                While 嶐 < LeftWid(DOPL.諍(pc_Control), pio_Item.MaxLength).Length AndAlso _
                 (錮(DOPL.祓(DOPL.諍(pc_Control), 嶐 + 1), pio_Item.KeyInOkClass) = False _
                  OrElse (pio_Item.咬() AndAlso DOPL.祓(DOPL.諍(pc_Control), 嶐 + 1) = " "c))
                  ' BlanksFillerOfSelValid is formed one-side blanks.
                  嶐 += 1
                End While
                If 嶐 >= LeftWid(DOPL.諍(pc_Control), pio_Item.MaxLength).Length Then ' ( '>=' in case Item.Length is 0, etc. )
                  嶐 = LeftWid(DOPL.諍(pc_Control), pio_Item.MaxLength).Length - 1
                End If
                幎(pc_Control, 嶐)
              End If
            ElseIf Not (鐃 AndAlso pio_Item.嚀 = 1) Then
              ' Setting Cursor for Valid Data Position under WinRPG
              For curPos = 0 To LeftWid(DOPL.諍(pc_Control), pio_Item.MaxLength).Length - 1
                If Not 鐃 AndAlso pio_Item.嚀 = 1 AndAlso pio_Item.咬() Then
                  ' BlanksFillerOfSelValid is formed one-side blanks.
                  c = DOPL.祓(DOPL.諍(pc_Control), curPos + 1)
                  If 錮(c, pio_Item.KeyInOkClass) AndAlso c <> " "c Then
                    Exit For ' Setting Cursor for Valid Head Position of Next Range
                  End If
                Else
                  If 錮(DOPL.祓(DOPL.諍(pc_Control), curPos + 1), pio_Item.KeyInOkClass) Then
                    Exit For
                  End If
                End If
              Next
              ' A full loop leaves curPos at the length, so it is pulled back to the last index;
              ' empty text gives length 0 and a caret of -1.
              If curPos >= LeftWid(DOPL.諍(pc_Control), pio_Item.MaxLength).Length Then ' ( '>=' in case of removed Key and so on under WinRPG )
                curPos = LeftWid(DOPL.諍(pc_Control), pio_Item.MaxLength).Length - 1
              End If
              幎(pc_Control, curPos)
            Else
              幎(pc_Control, LeftWid(DOPL.諍(pc_Control), pio_Item.MaxLength).Length - 濮)
            End If
          End If
        End If
    End Select

    ' Focus from auto-focus (癲 = Tx) or with a pending list command resets 癲 to 10000 and returns
    ' 2 or -1.
    If 癲 = Tx OrElse Not (sListCom Is Nothing) Then ' if from AutoSetFocusMode or Make ListOpen
      癲 = 10000
      巫 = False
      ' If called ItemUpdate for listbox when get Focused from AutoSetFocus or by Pressing Enter with Listbox.
      If 嫐 AndAlso Not pio_Item.啜() Then
        已 = Mode
        ' Enter Invalid Mode for Listbox
        Return 2
      Else
        已 = Mode
        Return -1
      End If
    Else
      ' When 巫 is set, it is cleared once and -1 is returned.
      If 巫 Then
        巫 = False
        已 = Mode
        Return -1
      End If

      If Not 濺 Then
        CursorDirection = 0
      End If
      濘 = True

      Dim li_De As Integer
      Dim li_EDe As Integer
      li_De = GetDeCompensation()
      li_EDe = GetEDeCompensation()
      If pio_Item.TypeA <> 82 AndAlso _
       pio_Item.TypeA <> 114 AndAlso _
       pio_Item.TypeA <> 75 AndAlso _
       Not FormPlatform.潺(pc_Control) Then
        ' For ordinary items, 1 is returned only when Mode differs from 已 and is not 3; otherwise
        ' 10 is returned. 已 always ends equal to Mode.
        If Mode = 3 AndAlso _
         Mode <> 已 Then
          已 = Mode
          Return 10
        ElseIf Mode = 已 Then
          Return 10
        Else
          已 = Mode
          Return 1
        End If
      ElseIf Px >= BodyPx AndAlso _
          Px < EBodyPx AndAlso _
          De > LastDe - li_De Then
        ' Focus on a row past the last data beeps, calls 譽("Cursor") and sets 皎. It returns 11
        ' when Tx equals ExTx and 10 otherwise.
        Beep()
        WorkBool = 譽("Cursor")
        皎 = True
        If Tx = ExTx Then
          Return 11
        Else
          Return 10
        End If
      ElseIf Px >= EBodyPx AndAlso _
          Px < TailPx AndAlso _
          De > LastEDe - li_EDe Then
        Beep()
        WorkBool = 譽("Cursor")
        皎 = True
        If Tx = ExTx Then
          Return 11
        Else
          Return 10
        End If
      Else
        已 = Mode
        ' Every remaining item type inside the data returns -1 with 已 synced to Mode.
        Return -1
      End If
    End If

  End Function
End Class
