' Scrolls the two repeating row areas of the form, the body and the EBody, and checks each control
' as it takes focus. PerformScrl and PerformEScrl clamp the requested top row through GetScrlD or
' GetEScrlD and move TopDe or TopEDe. They then rewrite every visible row control from the item
' now at its position, run an optional user-code hook, reset the scrollbar maximum through
' AdjustScrlCount or AdjustEScrlCount, and move the cursor. Item positions run from header to body
' (BodyPx), EBody (EBodyPx) and tail (TailPx), and control indexes follow the same order from
' BodyTx, EBodyTx and TailTx. 貂 checks that Px agrees with the focused control under the current
' scroll offset, places the caret and returns a result code for the caller.
Imports LansaTix.Data
Imports LansaTix.Log
Imports LansaTix.Controls.Collections
Imports LansaTix.Controls.Primitives
Imports LansaTix.Automation.Peers

Partial Public MustInherit Class FormLocalOrOp
  Inherits FormPlatform

#Region "    Beginning of the Region Text to be saved into the File"
#Region "       "
#Region "   Designer variables  "
  ''' <summary>
  ''' Lower bound on EBody scrolling: GetEScrlD clamps the new top to the larger of MaxEScrlT and
  ''' this value, minus MaxEDspC, and AdjustEScrlCount never sets the scrollbar maximum below
  ''' TopEScrlTmax - MaxEDspC + LargeChange - 1.
  ''' </summary>
  Private TopEScrlTmax As Integer

  ' ##Doc : Vart: BodyBlockNo
  ' ##Doc : This variable indicates the Clblock number or the Body editor Block number.

  ' ##Doc : Vart: EBodyBlockNo
  ' ##Doc : This variable indicates the EBody editor Block number.
#End Region
#End Region
#End Region

#Region "  Beginning of the Region Text not to be saved into the File"
#Region "   PERFORMERS  "


  ''' ="PerformEScrl: begins"
  Friend Overrides Sub PerformEScrl(ByVal ValueD As Integer, ByVal SetCurs As Boolean)
    ' Moves the EBody area so that ValueD becomes its top row. ValueD is clamped first, then each
    ' visible control is repainted, and when SetCurs holds the cursor is placed again afterwards.
    Dim TopSave As Integer,      d As Integer, t As Integer
    Dim TxSave As Integer,       j As Integer
    Dim ScrlD As Integer,        LastEDeSave As Integer
    Dim p As Integer,            r As Integer
    Dim wItemBaseAtP As ItemBase
    Dim wItemBaseAtR As ItemBase
    Dim SaveRdy As Boolean
    Dim PerformPxC As Integer
    Dim CurPx As Integer
    Dim StartPx As Integer
    Dim Str As String

    Dim bFuri As Boolean

    LogKeyPAImp("PerformEScrl")

    ' Asking for the row already at the top does nothing, including no user hook and no scrollbar
    ' update.
    If ValueD = TopEDe Then
      Exit Sub
    End If

    ' With this option the cursor is moved only when the EBody block is the active block; a scroll
    ' requested from another block leaves the cursor where it is.
    If MakeBlockActiveWhenRequestsAreClicked = True Then
      If SetCurs = True AndAlso ActiveBlockNo = EBodyBlockNo Then
        SetCurs = True
      Else
        SetCurs = False
      End If
    End If

    ' The old top and cursor control are kept: TopSave gives the row each control showed before
    ' (StartPx), and TxSave is shifted by the rows scrolled to relocate the cursor.
    TopSave = TopEDe
    TxSave = Tx
    ' ScrlD is the clamped delta and may be smaller than ValueD - TopEDe or zero, so the early
    ' exit below compares the clamped result.
    ScrlD = GetEScrlD(ValueD)

    If TopEDe + ScrlD = TopSave Then
      Exit Sub
    End If

    If CanSavePa = True AndAlso _
      Tx >= 0 AndAlso _
      Px >= 0 Then
    End If

    ' A partly entered item is completed before its control is overwritten with another row's
    ' item.
    If NeedsAutoNextItem = False AndAlso _
      IsCurrentItemIncomplete() Then
      MakeCurrentItemComplete()
    End If

    If SetCurs = True Then
      D80(-1)
    End If

    ' TopEDe must change before the loop because CurPx is computed from the new top; the scrollbar
    ' thumb is moved to match.
    TopEDe += ScrlD
    SetDInt(LinkEscrlD, TopEDe)

    ' F42's value is kept and F42 is forced True while controls are rewritten, then restored after
    ' the loop.
    SaveRdy = F42 = True

    F42 = True

    PerformPxC = 0
    ' Covers MaxEDspC + 1 displayed rows, from 0 to MaxEDspC inclusive.
    Do While PerformPxC <= MaxEDspC
      ' First item of the row now shown in display row PerformPxC; for example, EBodyPx 100,
      ' EBodyV 5, TopEDe 3 and row 1 give 100 + 5 * 4 = 120.
      CurPx = EBodyPx + EBodyV * (PerformPxC + TopEDe)

      bFuri = False

      ' A row that would reach the tail items is mapped to the row at MaxEDe, and bFuri marks it
      ' so its controls get GetUvwIteNt(Nothing) text and no furigana.
      If CurPx >= TailPx Then
        CurPx = EBodyPx + EBodyV * MaxEDe
        bFuri = True
      End If

      ' Position of the item this control showed before the scroll, used only to decide whether
      ' attributes must be reapplied; it is capped the same way so IB is never indexed inside the
      ' tail.
      StartPx = EBodyPx + EBodyV * (PerformPxC + TopSave)
      ' overflow; STARTPX must not be > TAILPX
      If StartPx >= TailPx Then
        StartPx = EBodyPx + EBodyV * MaxEDe
      End If

      ' Control index of the row's first control. Control rows are EBodyN wide while item rows are
      ' EBodyV apart, and the inner loop walks EBodyN columns.
      d = EBodyTx + EBodyN * PerformPxC

      t = 0
      Do While t < EBodyN
        p = d + t
        r = CurPx + t
        wItemBaseAtR = IB(r)

        ' MaskFurigana stays True only while the control text is set, and is cleared before the
        ' enable and attribute steps.
        MaskFurigana = True

        ' Type 75 items only toggle furigana display, which is on when the template furigana is
        ' non-empty after RemoveFurigana and the row is not the capped one.
        If wItemBaseAtR.TypeA = 75 Then

          Str = DOPL.GetTemplateFurigana(wItemBaseAtR.TpStr)

          If Str Is Nothing OrElse Str.Length = 0 OrElse DOPL.RemoveFurigana(Str).Length = 0 Then
            SetCtFurigana(p, False)
          ElseIf bFuri = True Then
            SetCtFurigana(p, False)
          Else
            SetCtFurigana(p, True)
          End If

        Else

          ' Every other type receives its text and then has ClearUvw called.
          If bFuri = True Then
            SetCt(p, wItemBaseAtR.GetUvwIteNt(Nothing))
            wItemBaseAtR.ClearUvw()
          Else
            SetCt(p, wItemBaseAtR.TpStr)
            wItemBaseAtR.ClearUvw()
          End If

        End If

        MaskFurigana = False

        wItemBaseAtR.EnsureControlEnabled(p)

        j = StartPx + t
        wItemBaseAtP = IB(j)

        ' Attributes are reapplied only when GetUxxYp for the current Mode or PropMax differs
        ' between the new item and the item the control showed before.
        If wItemBaseAtR.GetUxxYp(Mode) = wItemBaseAtP.GetUxxYp(Mode) AndAlso _
          wItemBaseAtR.PropMax = wItemBaseAtP.PropMax Then
          ' The items attributes do not change; do not update them

        Else
          ' The switch uses the old item's type, which is the kind of control being reused. Types
          ' 67 and 75 take the enabled state from the new item, 111 needs nothing, and any other
          ' type throws a WorkFrameException naming this method, after TopEDe and the scrollbar
          ' already hold the new value.
          Select Case wItemBaseAtP.TypeA

            Case 67
              'updating the checkbox attributes
              SetCb(p, (wItemBaseAtR.IsKuvwNtClassA() AndAlso wItemBaseAtR.IsKeyInOkClassA()))

            Case 75
              MakeItemLooks(p, (wItemBaseAtR.IsKuvwNtClassA() AndAlso wItemBaseAtR.IsKeyInOkClassA()))

            Case 76
              Throw New WorkFrameException("88230,PerformEScrl")

            Case 79
              Throw New WorkFrameException("88250,PerformEScrl")

            Case 82, 114
              Throw New WorkFrameException("88240,PerformEScrl")

            Case 86
              Throw New WorkFrameException("88210,PerformEScrl")

            Case 111
              'Do Nothing

            Case Else
              Throw New WorkFrameException("88220,PerformEScrl")

          End Select

        End If

        t += 1
      Loop

      PerformPxC += 1
    Loop

    F42 = SaveRdy

    ' LastEDe is saved so a rise caused by the user hook can be detected.
    LastEDeSave = LastEDe
    ' Hook 131 runs only when flag 30 of UserCodeFlags is "L". An exception is reported and gives
    ' WorkBool False, and EndUserCode runs in both cases.
    If DOPL.FlagAt(UserCodeFlags, 30) = "L"c Then
      Try
        BeginUserCode(131)
        WorkBool = g2()
      Catch ex As Exception
        ReportUserCodeError(131, ex)
        WorkBool = False
      End Try
      EndUserCode(131)
    Else
      WorkBool = True
    End If

    ' ENSURING WE HAVE LAST EXECUTION DURING SEARCHING
    If LastEDe > LastEDeSave Then
      ' The scrollbar is not resized in Mode 1 even if LastEDe grew.
      If Mode = 1 Then
        ' DO NOTHING
      Else
        AdjustEScrlCount()
      End If
    End If


    ' A saved cursor before the EBody controls, or at or after Tx1, is restored at the same
    ' control. A negative TxSave, or one inside EBodyTx to Tx1 - 1, goes to the relocation code.
    If TxSave >= 0 AndAlso _
      TxSave < EBodyTx Then
    ElseIf TxSave < Tx1 Then
      GoTo Exit_From_PerformEScrl_0
    End If

    If SetCurs = True Then
      D152(TxSave)
    End If

    Exit Sub


Exit_From_PerformEScrl_0:

    ' Din is raised only when F27 is False.
    If F27 = False Then
      Din = True
    End If


    ' j moves the cursor by the rows scrolled so it follows the same item. With EBodyN 4, TxSave
    ' 50 and two rows forward, j is 42. A j that leaves the area is clamped to the same column:
    ' with EBodyTx 40 and TxSave 45 (column 1), j below 40 becomes 41.
    j = TxSave - EBodyN * (TopEDe - TopSave)

    If TxSave < 0 Then
      ' DO NOTHING
    ElseIf j < EBodyTx Then
      j = EBodyTx + (TxSave - EBodyTx) Mod EBodyN
    ElseIf j >= Tx1 Then
      j = EBodyTx + EBodyN * MaxEDspC + (TxSave - EBodyTx) Mod EBodyN
    End If

    ' The scrollbar maximum is recomputed before the cursor search.
    AdjustEScrlCount()

    ' SET CURSOR POSITION ON THE CLBLOCK; J CONTAINS
    ' THE CURSOR POSITION BEFORE THE STARTPX CALCULATION
    If SetCurs = True Then
      ' Forward scroll: first the same column downward in steps of EBodyN below Tx1
      ' (CursorDirection 3), then every later control up to ControlsC (CursorDirection 1). The
      ' first index for which OB returns True is handed to D152.
      If ScrlD > 0 Then
        ' FORWARD SCROLL.
        If TopEDe < 0 AndAlso _
          TopEDe >= MaxEDe Then
          ' DO NOTHING
        ElseIf TxSave >= 0 Then

          t = j
          CursorDirection = 3
          Do While t < Tx1

            If OB(IB(GP(t)).TypeA, t) Then
              D152(t)
              Exit Sub
            End If

            t += EBodyN
          Loop

          CursorDirection = 1
          F109 = False
          Do While j < ControlsC

            If OB(IB(GP(j)).TypeA, j) Then
              D152(j)
              Exit Sub
            End If

            j += 1
          Loop

        End If

        ' Fallback scan from the first EBody control, run only while TopEDe lies in 0 to MaxEDe -
        ' 1.
        j = EBodyTx
        CursorDirection = 1
        F109 = False
        Do While j < ControlsC AndAlso _
          (TopEDe >= 0 AndAlso _
          TopEDe < MaxEDe)

          If OB(IB(GP(j)).TypeA, j) Then
            D152(j)
            Exit Sub
          End If

          j += 1
        Loop

      ElseIf ScrlD < 0 Then

        ' BACKWARD SCROLL
        If TopEDe < 0 AndAlso _
          TopEDe >= MaxEDe Then
          ' DO NOTHING
        ElseIf TxSave >= 0 Then

          ' Backward scroll mirrors the forward search: same column upward while t stays at or
          ' above EBodyN, then every earlier control down to 0 with CursorDirection 2.
          t = j
          Do While t >= EBodyN

            If OB(IB(GP(t)).TypeA, t) Then
              D152(t)
              Exit Sub
            End If

            t -= EBodyN
          Loop

          CursorDirection = 2
          Do While j >= 0

            If OB(IB(GP(j)).TypeA, j) Then
              D152(j)
              Exit Sub
            End If

            j -= 1
          Loop

        End If

        ' Fallback scan backward from the last EBody control, under the same TopEDe range check.
        j = Tx1 - 1
        CursorDirection = 2
        Do While j >= 0 AndAlso _
          (TopEDe >= 0 AndAlso _
          TopEDe < MaxEDe)

          If OB(IB(GP(j)).TypeA, j) Then
            D152(j)
            Exit Do
          End If

          j -= 1
        Loop

      End If

    End If

  End Sub


  ''' <summary>
  ''' Returns the allowed change to TopEDe for a requested top row. For example, TopEDe 0, MaxEDspC
  ''' 4, LastEDe 20, compensation 0, TopEScrlTmax 0 and a request of 30 reach the LastEDe branch and
  ''' give 19. The final clamp against 50 - 4 leaves 19.
  ''' </summary>
  Private Function GetEScrlD(ByVal LinkEscrlT As Integer) As Integer
    Dim LinkComp As Integer
    Dim MaxEScrlT As Integer
    Dim LastEScrlTmax As Integer

    ' With F5 set, F35 clear and Mode 3 or more, scrolling is limited to rows before LastEDe;
    ' otherwise it is limited to MaxEDe.
    If F5 = True AndAlso _
      F35 = False AndAlso _
      Mode >= 3 Then
      MaxEScrlT = LastEDe - 1
    Else
      MaxEScrlT = MaxEDe
    End If

    LinkComp = GetEDeCompensation()

    ' With a single displayed row, a move is allowed only up to LastEDe - LinkComp, and any
    ' request beyond that gives zero.
    If MaxEDspC = 0 Then
      If LastEDe - LinkComp <= 0 Then
        GetEScrlD = 0

      ElseIf LinkEscrlT > LastEDe - LinkComp Then
        GetEScrlD = 0

      Else
        GetEScrlD = LinkEscrlT - TopEDe
      End If

    ElseIf MaxEDspC >= MaxEDe Then
      GetEScrlD = 0

    ElseIf TopEDe = 0 AndAlso _
      LastEDe - LinkComp <= MaxEDspC AndAlso _
      TopEScrlTmax <= MaxEDspC Then
      GetEScrlD = 0

    ElseIf LinkEscrlT < TopEScrlTmax - MaxEDspC AndAlso _
      TopEScrlTmax >= MaxEScrlT Then

      GetEScrlD = LinkEscrlT - TopEDe

    ElseIf LinkEscrlT >= TopEScrlTmax - MaxEDspC AndAlso _
      TopEScrlTmax > LastEDe Then
      GetEScrlD = TopEScrlTmax - MaxEDspC - TopEDe

    ElseIf LinkEscrlT >= LastEDe - LinkComp AndAlso _
      LinkEscrlT >= TopEScrlTmax - MaxEDspC Then

      'determine whether LinkEscrlT is backward or follows LastEDe
      GetEScrlD = LastEDe - LinkComp - 1 - TopEDe

    ElseIf TopEDe = 0 AndAlso _
      LastEDe - LinkComp <= MaxEDspC Then
      GetEScrlD = 0

    Else
      GetEScrlD = LinkEscrlT - TopEDe

    End If


    ' Final clamp: the new top is never below 0 and, when the limit is positive, never above the
    ' larger of MaxEScrlT and TopEScrlTmax minus MaxEDspC.
    If MaxEScrlT > TopEScrlTmax Then
      LastEScrlTmax = MaxEScrlT
    Else
      LastEScrlTmax = TopEScrlTmax
    End If

    If TopEDe + GetEScrlD < 0 Then
      GetEScrlD = 0 - TopEDe

    ElseIf TopEDe + GetEScrlD > LastEScrlTmax - MaxEDspC AndAlso _
      LastEScrlTmax - MaxEDspC > 0 Then
      GetEScrlD = LastEScrlTmax - MaxEDspC - TopEDe

    End If

  End Function


  ''' <summary>
  ''' Sets the EBody scrollbar maximum to ScrlCount + LargeChange - 1, but never below the
  ''' TopEScrlTmax bound. For example, LastEDe 20, compensation 0, MaxEDspC 4, MaxEScrlT 50 and
  ''' LargeChange 5 give ScrlCount 19 and a maximum of 23.
  ''' </summary>
  Public Sub AdjustEScrlCount()
    Dim MaxEScrlT As Integer
    Dim LinkComp As Integer
    Dim ScrlCount As Integer

    LogKeyPAImp("")

    If F5 = True AndAlso _
      F35 = False AndAlso _
      Mode >= 3 Then
      MaxEScrlT = LastEDe - 1
    Else
      MaxEScrlT = MaxEDe
    End If

    LinkComp = GetEDeCompensation()

    If MaxEDspC = 0 Then
      ScrlCount = LastEDe - LinkComp

    ElseIf TopEDe = 0 AndAlso _
      LastEDe - LinkComp <= MaxEDspC Then
      ScrlCount = 0

    ElseIf LastEDe - LinkComp > MaxEScrlT - MaxEDspC Then
      ScrlCount = MaxEScrlT - MaxEDspC

    Else
      ScrlCount = LastEDe - LinkComp - 1

    End If

    ' Without an EBody scrollbar only ScrlCount is computed.
    If LinkEscrlD Is Nothing Then
      ' DO NOTHING
    ElseIf ScrlCount > TopEScrlTmax - MaxEDspC Then
      SetDMax(LinkEscrlD, ScrlCount + GetDLargeChange(LinkEscrlD) - 1)
    Else
      SetDMax(LinkEscrlD, TopEScrlTmax - MaxEDspC + GetDLargeChange(LinkEscrlD) - 1)
    End If

  End Sub


  ''' <summary>
  ''' Same steps as PerformEScrl for the body area, using TopDe, BodyPx, BodyV, BodyN and BodyTx.
  ''' Body rows end where EBody items begin, the cursor range ends at BodyTxEnd, and hook 129 runs
  ''' under flag 28.
  ''' </summary>
  Friend Overrides Sub PerformScrl(ByVal ValueD As Integer, ByVal SetCurs As Boolean)
    Dim TopSave As Integer,      d As Integer, t As Integer
    Dim TxSave As Integer,       j As Integer
    Dim ScrlD As Integer,        LastDeSave As Integer
    Dim p As Integer,            r As Integer
    Dim wItemBaseAtP As ItemBase
    Dim wItemBaseAtR As ItemBase
    Dim SaveRdy As Boolean
    Dim PerformPxC As Integer
    Dim CurPx As Integer
    Dim StartPx As Integer
    Dim Str As String

    Dim bFuri As Boolean

    LogKeyPAImp("PerformScrl")

    If ValueD = TopDe Then
      Exit Sub
    End If

    If MakeBlockActiveWhenRequestsAreClicked = True Then
      If SetCurs = True AndAlso ActiveBlockNo = BodyBlockNo Then
        SetCurs = True
      Else
        SetCurs = False
      End If
    End If

    TopSave = TopDe
    TxSave = Tx
    ScrlD = GetScrlD(ValueD)

    If TopDe + ScrlD = TopSave Then
      Exit Sub
    End If

    If CanSavePa = True AndAlso _
      Tx >= 0 AndAlso _
      Px >= 0 Then
    End If

    If NeedsAutoNextItem = False AndAlso _
      IsCurrentItemIncomplete() Then
      MakeCurrentItemComplete()
    End If

    If SetCurs = True Then
      D80(-1)
    End If

    TopDe += ScrlD
    SetDInt(LinkScrlD, TopDe)

    SaveRdy = F42

    F42 = True

    PerformPxC = 0
    Do While PerformPxC <= MaxDspC
      CurPx = BodyPx + BodyV * (PerformPxC + TopDe)

      bFuri = False

      ' A body row reaching the EBody items is mapped to row MaxDe and flagged like the tail case
      ' in the EBody scroll.
      If CurPx >= EBodyPx Then
        CurPx = BodyPx + BodyV * MaxDe
        bFuri = True
      End If

      StartPx = BodyPx + BodyV * (PerformPxC + TopSave)
      If StartPx >= EBodyPx Then
        StartPx = BodyPx + BodyV * MaxDe
      End If

      d = BodyTx + BodyN * PerformPxC

      t = 0
      Do While t < BodyN
        p = d + t
        r = CurPx + t
        wItemBaseAtR = IB(r)

        MaskFurigana = True

        If wItemBaseAtR.TypeA = 75 Then

          Str = DOPL.GetTemplateFurigana(wItemBaseAtR.TpStr)

          If Str Is Nothing OrElse Str.Length = 0 OrElse DOPL.RemoveFurigana(Str).Length = 0 Then
            SetCtFurigana(p, False)
          ElseIf bFuri = True Then
            SetCtFurigana(p, False)
          Else
            SetCtFurigana(p, True)
          End If

        Else

          If bFuri = True Then
            SetCt(p, wItemBaseAtR.GetUvwIteNt(Nothing))
            wItemBaseAtR.ClearUvw()
          Else
            SetCt(p, wItemBaseAtR.TpStr)
            wItemBaseAtR.ClearUvw()
          End If

        End If

        MaskFurigana = False

        wItemBaseAtR.EnsureControlEnabled(p)

        j = StartPx + t
        wItemBaseAtP = IB(j)

        If wItemBaseAtR.GetUxxYp(Mode) = wItemBaseAtP.GetUxxYp(Mode) AndAlso _
          wItemBaseAtR.PropMax = wItemBaseAtP.PropMax Then
          ' The items attributes do not change; do not update them

        Else
          Select Case wItemBaseAtP.TypeA

            Case 67
              'updating the checkbox attributes
              SetCb(p, (wItemBaseAtR.IsKuvwNtClassA() AndAlso wItemBaseAtR.IsKeyInOkClassA()))

            Case 75
              MakeItemLooks(p, (wItemBaseAtR.IsKuvwNtClassA() AndAlso wItemBaseAtR.IsKeyInOkClassA()))

            Case 76
              Throw New WorkFrameException("88230,PerformScrl")

            Case 79
              Throw New WorkFrameException("88250,PerformScrl")

            Case 82, 114
              Throw New WorkFrameException("88240,PerformScrl")

            Case 86
              Throw New WorkFrameException("88210,PerformScrl")

            Case 111
              'Do Nothing

            Case Else
              Throw New WorkFrameException("88220,PerformScrl")

          End Select

        End If

        t += 1
      Loop

      PerformPxC += 1
    Loop

    F42 = SaveRdy

    LastDeSave = LastDe
    If DOPL.FlagAt(UserCodeFlags, 28) = "L"c Then
      Try
        BeginUserCode(129)
        WorkBool = g7()
      Catch ex As Exception
        ReportUserCodeError(129, ex)
        WorkBool = False
      End Try
      EndUserCode(129)
    Else
      WorkBool = True
    End If

    If LastDe > LastDeSave Then
      If Mode = 1 Then
        ' DO NOTHING
      Else
        AdjustScrlCount()
      End If
    End If


    ' Only a cursor inside the body controls, or a negative one, goes through relocation; any
    ' other cursor is restored unchanged.
    If TxSave >= 0 AndAlso _
      TxSave < BodyTx Then
    ElseIf TxSave < BodyTxEnd Then
      GoTo Exit_From_PerformScrl_0
    End If

    If SetCurs = True Then
      D152(TxSave)
    End If

    Exit Sub


Exit_From_PerformScrl_0:

    If F27 = False Then
      Din = True
    End If


    ' Same column-preserving shift as in PerformEScrl, using BodyN, BodyTx and BodyTxEnd.
    j = TxSave - BodyN * (TopDe - TopSave)

    If TxSave < 0 Then
      ' DO NOTHING
    ElseIf j < BodyTx Then
      j = BodyTx + (TxSave - BodyTx) Mod BodyN
    ElseIf j >= BodyTxEnd Then
      j = BodyTx + BodyN * MaxDspC + (TxSave - BodyTx) Mod BodyN
    End If

    AdjustScrlCount()

    If SetCurs = True Then
      If ScrlD > 0 Then
        ' FORWARD SCROLL.
        If TopDe < 0 AndAlso _
          TopDe >= MaxDe Then
          ' DO NOTHING
        ElseIf TxSave >= 0 Then

          t = j
          CursorDirection = 3
          Do While t < BodyTxEnd

            If OB(IB(GP(t)).TypeA, t) Then
              D152(t)
              Exit Sub
            End If

            t += BodyN
          Loop

          CursorDirection = 1
          F109 = False
          Do While j < ControlsC

            If OB(IB(GP(j)).TypeA, j) Then
              D152(j)
              Exit Sub
            End If

            j += 1
          Loop

        End If

        j = BodyTx
        CursorDirection = 1
        F109 = False
        Do While j < ControlsC AndAlso _
          (TopDe >= 0 AndAlso _
          TopDe < MaxDe)

          If OB(IB(GP(j)).TypeA, j) Then
            D152(j)
            Exit Sub
          End If

          j += 1
        Loop

      ElseIf ScrlD < 0 Then

        ' BACKWARD SCROLL
        If TopDe < 0 AndAlso _
          TopDe >= MaxDe Then
          ' DO NOTHING
        ElseIf TxSave >= 0 Then

          t = j
          Do While t >= BodyN

            If OB(IB(GP(t)).TypeA, t) Then
              D152(t)
              Exit Sub
            End If

            t -= BodyN
          Loop

          CursorDirection = 2
          Do While j >= 0

            If OB(IB(GP(j)).TypeA, j) Then
              D152(j)
              Exit Sub
            End If

            j -= 1
          Loop

        End If

        j = BodyTxEnd - 1
        CursorDirection = 2
        Do While j >= 0 AndAlso _
          (TopDe >= 0 AndAlso _
          TopDe < MaxDe)

          If OB(IB(GP(j)).TypeA, j) Then
            D152(j)
            Exit Do
          End If

          j -= 1
        Loop

      End If

    End If

  End Sub


  ''' <summary>
  ''' Runs when a control gets focus and returns a result code: 100 while got/lost focus is
  ''' suppressed, -1 when entry is skipped or passed through, 2, 1, 10, or 11 after a rejected
  ''' cursor on the ExTx control.
  ''' </summary>
  Friend Overrides Function 貂(ByVal Item As ItemBase, ByVal Ct As System.Windows.Controls.Control) As Integer
    Dim CtIdx As Integer
    Dim TextLen As Integer
    Dim MaxLen As Integer
    Dim Result As Integer
    Dim Value As Object
    Dim Pos As Integer
    Dim Ch As Char
    Dim DeComp As Integer
    Dim EDeComp As Integer

    ' CaretOffset 1 puts the caret just before the last character whenever the caret goes to the
    ' end (length minus CaretOffset).
    If Item.EnterAtEnd Then
      CaretOffset = 1
    Else
      ResetCaretOffset()
    End If

    ' Run options are checked in this order and only the first match sets SelValid; under ncs or
    ' no option it keeps its value.
    If SelectAllOnEntry Then
      SelValid = Item.IsNumeric() OrElse Item.KeyInOkClass = 48 OrElse Item.KeyInOkClass = 67
    ElseIf MakeBlockActiveWhenRequestsAreClicked Then
      SelValid = Item.IsNumeric()
    ElseIf RunOptionSpecSubID.Equals("sdy") Then
      SelValid = Item.IsNumeric() AndAlso Item.Alignment = 1
    ElseIf RunOptionSpecSubID.Equals("ncs") Then
      ' DO NOTHING
    End If

    ' Checks that Px agrees with the control index. Header controls must match Px directly, except
    ' types 82 and 114. For body controls, BodyTx 10, BodyN 3, BodyV 3, BodyPx 20, TopDe 2 and
    ' control 14 give CtIdx 4, column 1, row 1, so Px must be 20 + 1 + 3 * 3 = 30.
    If Px < BodyTx Then
      If Px <> DOPL.GetCtIndex(Ct) AndAlso Item.TypeA <> 82 AndAlso Item.TypeA <> 114 Then
        Throw New WorkFrameException("78110,EnterManager")
      End If
    ElseIf Px < EBodyPx Then
      CtIdx = DOPL.GetCtIndex(Ct) - BodyTx
      If Px <> BodyPx + CtIdx Mod BodyN + (CtIdx \ BodyN + TopDe) * BodyV Then
        Throw New WorkFrameException("78120,EnterManager")
      End If
    ElseIf Px < TailPx Then
      CtIdx = DOPL.GetCtIndex(Ct) - EBodyTx
      If Px <> EBodyPx + CtIdx Mod EBodyN + (CtIdx \ EBodyN + TopEDe) * EBodyV Then
        Throw New WorkFrameException("78130,EnterManager")
      End If
    ElseIf Px - TailPx + TailTx >= ControlsC Then
      Throw New WorkFrameException("78140,EnterManager")
    End If

    ' In state 1 suppression is advanced to 2 and the caret and entry logic are skipped.
    If SuppressGotLostFocus = 1 Then
      SuppressGotLostFocus = 2
      SkipEnterOnce = False
      Result = 100
    Else
      ' A right-aligned numeric item whose template ends in a space has its control text
      ' reformatted from its value before measuring.
      If MakeBlockActiveWhenRequestsAreClicked AndAlso Item.IsNumeric() AndAlso Item.Alignment = 1 AndAlso Item.TpStr.EndsWith(" ") Then
        Value = Item.ToValue(Item.TpStr)
        SetCtText(Ct, Item.GetUvwIteNt(Value, CInt(Item.FormatKind), False))
      End If

      TextLen = FormSuper.LenWid(DOPL.GetCtText(Ct))
      MaxLen = Item.MaxLength

      ' Caret placement applies only to types 67 and 86. Left-aligned items, or select-all at the
      ' end, start at 0. Otherwise the text is left-padded to MaxLength so it sits right-aligned
      ' before the caret is placed.
      Select Case Item.TypeA
        Case 67, 86
          If SelValid AndAlso CaretOffset = 1 Then
            SetCtSelectionStart(Ct, 0)
          ElseIf Item.Alignment = 0 Then
            SetCtSelectionStart(Ct, 0)
          Else
            If MaxLen > TextLen Then
              SetCtText(Ct, SpaceWid(MaxLen - TextLen) & DOPL.GetCtText(Ct))
            End If

            If TextLen > 0 Then
              If MakeBlockActiveWhenRequestsAreClicked OrElse RestoreCaretMode Then
                ' With no saved position the caret goes to the end. A saved position moves right
                ' past characters that cannot be keyed (and spaces for numeric items) and is
                ' capped at the last character.
                If SavedCaretPos = -1 Then
                  SetCtSelectionStart(Ct, FormSuper.LeftWid(DOPL.GetCtText(Ct), Item.MaxLength).Length - CaretOffset)
                Else
                  Do While SavedCaretPos < FormSuper.LeftWid(DOPL.GetCtText(Ct), Item.MaxLength).Length
                    If IsKeyInOkChar(DOPL.MidChar(DOPL.GetCtText(Ct), SavedCaretPos + 1), Item.KeyInOkClass) AndAlso _
                      (Not Item.IsNumeric() OrElse DOPL.MidChar(DOPL.GetCtText(Ct), SavedCaretPos + 1) <> " "c) Then
                      Exit Do
                    End If
                    SavedCaretPos += 1
                  Loop

                  If SavedCaretPos >= FormSuper.LeftWid(DOPL.GetCtText(Ct), Item.MaxLength).Length Then
                    SavedCaretPos = FormSuper.LeftWid(DOPL.GetCtText(Ct), Item.MaxLength).Length - 1
                  End If

                  SetCtSelectionStart(Ct, SavedCaretPos)
                End If

              ElseIf Not RightAlignCaretAtEnd OrElse Item.Alignment <> 1 Then
                ' Finds the first character that can be keyed, skipping spaces for right-aligned
                ' numeric items, capped at the last character.
                Pos = 0
                Do While Pos < FormSuper.LeftWid(DOPL.GetCtText(Ct), Item.MaxLength).Length
                  If Not RightAlignCaretAtEnd AndAlso Item.Alignment = 1 AndAlso Item.IsNumeric() Then
                    Ch = DOPL.MidChar(DOPL.GetCtText(Ct), Pos + 1)
                    If IsKeyInOkChar(Ch, Item.KeyInOkClass) AndAlso Ch <> " "c Then
                      Exit Do
                    End If
                  ElseIf IsKeyInOkChar(DOPL.MidChar(DOPL.GetCtText(Ct), Pos + 1), Item.KeyInOkClass) Then
                    Exit Do
                  End If
                  Pos += 1
                Loop

                If Pos >= FormSuper.LeftWid(DOPL.GetCtText(Ct), Item.MaxLength).Length Then
                  Pos = FormSuper.LeftWid(DOPL.GetCtText(Ct), Item.MaxLength).Length - 1
                End If

                SetCtSelectionStart(Ct, Pos)

              Else
                SetCtSelectionStart(Ct, FormSuper.LeftWid(DOPL.GetCtText(Ct), Item.MaxLength).Length - CaretOffset)
              End If
            End If
          End If
      End Select

      ' A pending SkipEnterTx for this control, or an active sListCom, consumes the skip by
      ' resetting SkipEnterTx to 10000, and entry passes through.
      If SkipEnterTx = Tx OrElse sListCom IsNot Nothing Then
        SkipEnterTx = 10000
        SkipEnterOnce = False
        If MakeBlockActiveWhenRequestsAreClicked AndAlso Not Item.IsKeyInOkClassA() Then
          LastEnterMode = Mode
          Result = 2
        Else
          LastEnterMode = Mode
          Result = -1
        End If

      ElseIf SkipEnterOnce Then
        SkipEnterOnce = False
        LastEnterMode = Mode
        Result = -1

      Else
        If Not KeepCursorDirection Then
          CursorDirection = 0
        End If

        CursorEntered = True
        DeComp = GetDeCompensation()
        EDeComp = GetEDeCompensation()

        ' Editable, unlocked items return 10 when the mode matches the last entry or has just
        ' changed to Mode 3; any other mode change records the mode and returns 1.
        If Item.TypeA <> 82 AndAlso Item.TypeA <> 114 AndAlso Item.TypeA <> 75 AndAlso Not FormPlatform.IsCtLocked(Ct) Then
          If Mode = 3 AndAlso Mode <> LastEnterMode Then
            LastEnterMode = Mode
            Result = 10
          ElseIf Mode = LastEnterMode Then
            Result = 10
          Else
            LastEnterMode = Mode
            Result = 1
          End If

        ElseIf Px >= BodyTx AndAlso Px < EBodyPx AndAlso De > LastDe - DeComp Then
          Beep()
          WorkBool = ShowGuide("Cursor")
          CursorRejected = True
          If Tx = ExTx Then
            Result = 11
          Else
            Result = 10
          End If

        ElseIf Px >= EBodyPx AndAlso Px < TailPx AndAlso De > LastEDe - EDeComp Then
          Beep()
          WorkBool = ShowGuide("Cursor")
          CursorRejected = True
          If Tx = ExTx Then
            Result = 11
          Else
            Result = 10
          End If

        Else
          ' Any other non-editable control records the mode and passes entry through.
          LastEnterMode = Mode
          Result = -1
        End If
      End If
    End If

    Return Result
  End Function

#End Region
#End Region
End Class
