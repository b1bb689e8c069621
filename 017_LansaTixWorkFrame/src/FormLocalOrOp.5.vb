' Scrolls the form's two repeating row areas (the body and the E body) and handles focus entry and
' the Tab key for their controls. PerformScrl and PerformEScrl get a clamped row delta from
' AdjustDownCount or AdjustEDownCount and move TopDe or TopEDe. They repaint every visible row's
' controls from the item objects, run an optional logged adjust hook, and reset the scrollbar
' maximum through AdjustScrlCount or AdjustEScrlCount before moving the cursor. Item index Px and
' control index Tx are linked by Px = BodyPx + column + (row + TopDe) * BodyV, and EnterManager
' checks that link on focus. Tx, Px, TopDe, TopEDe, doBatch and CursorDirection are shared between
' these methods.
Option Strict Off
Option Explicit On 

Imports Microsoft.Win32

Partial Public MustInherit Class FormLocalOrOp
	Inherits FormPlatform
#Region "フォームグローバル変数"

	''' <summary>
	''' Set to zero whenever InitPerformScrl runs with the entry flag.
	''' </summary>
	Friend OpTopDe As Integer
	''' <summary>
	''' Set to zero whenever InitPerformEScrl runs with the entry flag.
	''' </summary>
	Friend OpTopEDe As Integer
	''' <summary>
	''' Read by AdjustEDownCount and AdjustEScrlCount as a second lower bound on how far the E body
	''' may scroll.
	''' </summary>
	Private DeLastWholeEScrlUp As Integer

	''' <summary>
	''' Returns the array from DOPL.Process unchanged, so callers still receive Nothing after the
	''' dialog and must test for it.
	''' </summary>
	Public Function GetProcesses(ByVal pm_exeName As String) As System.Diagnostics.Process()
		Dim PList As System.Diagnostics.Process() = DOPL.Process(pm_exeName)
		' A Nothing result is treated as an environment problem that blocks use of the Process
		' class, and the user is shown what to repair.
		If PList Is Nothing Then
			' このエラーは、コンピュータアカウント制御(UA)や、スケジューラーから実行している場合に発生していると思われる。
			Dim msg As String = "Process クラスに関する例外が発生しました"
			msg &= DOPL.NN & DOPL.NN & "もしも､ 動作環境が Windows 2000 にサービスパック (SP3 またはこれ以降) を適用したものならば､ "
			msg &= DOPL.NN & "Windows 2000 の ｢パフォーマンスデータの収集｣ に関する障害が原因していると思われます。"
			msg &= DOPL.NN & DOPL.NN & "なお､ マイクロソフト社は ｢パフォーマンスデータの収集｣ に関する障害だと説明していますが､ "
			msg &= DOPL.NN & "これは .NET の Process クラスの利用が阻害される影響の大きな障害です。"
			msg &= DOPL.NN & DOPL.NN & "下記を参照の上､ この障害に対する ●パッチを適用し､ かつ ●レジストリの修正をしてください。"
			msg &= DOPL.NN & DOPL.NN & "http://support.microsoft.com/default.aspx?scid=kb;ja;JP436445"
			'-> http://support.microsoft.com/kb/885778
			ShowException("動作環境の不具合", msg)
		End If
		Return PList
	End Function

#End Region

#Region "スクロール制御"

	''' <summary>
	''' The entry flag resets the scrollbar range and top row to zero. The operation flag clears
	''' undo state, where -1 means no row can be undone.
	''' </summary>
	Friend Overrides Sub InitPerformScrl(ByVal pm_ForEntry As Boolean, ByVal pm_ForOperation As Boolean)
		If pm_ForEntry Then			'-> ENTRY処理モジュールで実行するもの
			AdjustScrlCount()
			OpTopDe = 0
			TopDe = 0
			' Pushes the reset TopDe to the scrollbar so its position matches the first row.
			FormPlatform.SetMinMaxActionControl(DFWSCRL, TopDe)
		End If
		If pm_ForOperation Then		'-> OPERATION処理モジュールで実行するもの
			UndoDeOp = 0
			UndoableDe = -1
		End If
	End Sub

	''' <summary>
	''' Mirror of InitPerformScrl for the E body, resetting TopEDe, its scrollbar and the E-body
	''' undo state.
	''' </summary>
	Friend Overrides Sub InitPerformEScrl(ByVal pm_ForEntry As Boolean, ByVal pm_ForOperation As Boolean)
		If pm_ForEntry Then			'-> ENTRY処理モジュールで実行するもの
			AdjustEScrlCount()
			OpTopEDe = 0
			TopEDe = 0
			FormPlatform.SetMinMaxActionControl(DFWESCRL, TopEDe)
		End If
		If pm_ForOperation Then		'-> OPERATION処理モジュールで実行するもの
			UndoEDeOp = 0
			UndoableEDe = -1
		End If
	End Sub

	''' <summary>
	''' Scrolls the E body so that pm_NewTopEDe becomes the top row, after clamping, and repaints
	''' each visible E row. When pm_SetCrsr is true it then moves the cursor to a control that can
	''' take it.
	''' </summary>
	Friend Overrides Sub PerformEScrl(ByVal pm_NewTopEDe As Integer, ByVal pm_SetCrsr As Boolean)

		SetDParam("PerformEScrl")

		' A request for the current top row does nothing, including no autocomplete and no
		' repaint.
		If pm_NewTopEDe = TopEDe Then
			Exit Sub
		End If
		If OnUpdate Then
			' During update the cursor is only moved if the E-body block is the active one.
			pm_SetCrsr = pm_SetCrsr AndAlso ActiveBlockNo = EBodyBlockNo
		End If

		' The old top row and cursor control are kept to compare old and new items per slot and to
		' shift the cursor by the same number of rows.
		Dim sTopEDe As Integer = TopEDe
		Dim sTx As Integer = Tx
		'-> UPD ItemBaseを使用する(外字項目の場合 tbsANSIを外字文字列にする)
		If MaskError AndAlso Tx >= 0 AndAlso Px >= 0 Then
			' Writes the current control's masked text back into its item before the repaint
			' overwrites the controls.
			CastToItemBase(Px).SetValue(oItemTb(Tx))
		End If

		If Not NoAutoComplete Then
			If IsCurrentItemIncomplete() Then
				MakeCurrentItemComplete()
			End If
		End If

		Dim DownCount As Integer = AdjustEDownCount(pm_NewTopEDe)
		' The clamp can cancel the move entirely; exiting here keeps the cursor from being
		' released for no scroll.
		If TopEDe + DownCount = sTopEDe Then
			Exit Sub
		End If
		If CBool(pm_SetCrsr) Then
			ReleaseCursor(-1)
		End If
		TopEDe += DownCount
		FormPlatform.SetMinMaxActionControl(DFWESCRL, TopEDe)
		' doBatch is held true for the whole repaint and restored to its earlier value afterwards.
		Dim currentBatch As Boolean = doBatch
		doBatch = True
		Dim tmpDe As Integer
		Dim r As Integer
		Dim tmpPx As Integer
		Dim i As Integer
		Dim rowTx As Integer
		Dim bi As ItemBase
		Dim sb As ItemBase
		' The loop is inclusive, so MaxEDspC + 1 screen rows are repainted.
		For r = 0 To MaxEDspC
			' Item index of the first item in the new screen row; for example EBodyPx 100, EBodyV
			' 5, TopEDe 2 and r 1 give 115.
			tmpPx = EBodyPx + EBodyV * (r + TopEDe)
			Dim empty As Boolean = False
			' A row past TailPx lies beyond the last E row, so the items of row MaxEDe are used as
			' a template and the row is flagged empty.
			If tmpPx >= TailPx Then
				tmpPx = EBodyPx + EBodyV * MaxEDe
				empty = True
			End If
			' The item shown in this screen row before the scroll, used below to decide whether
			' access state must be re-applied.
			tmpDe = EBodyPx + EBodyV * (r + sTopEDe)
			If tmpDe >= TailPx Then
				tmpDe = EBodyPx + EBodyV * MaxEDe
			End If
			rowTx = EBodyTx + EBodyN * r
			For i = 0 To EBodyN - 1
				Dim tmpTx As Integer = rowTx + i
				Dim tmpsPx As Integer = tmpPx + i
				bi = CastToItemBase(tmpsPx)
				MaskFurigana = True
				' Type 75 is shown as a check box: checked only when the trimmed text is still
				' non-empty after DOPL.tbsIn and the row is not empty.
				If bi.TypeA = 75 Then
					Dim v As String = bi.TpStr.Trim()
					If v Is Nothing OrElse v.Length = 0 OrElse DOPL.tbsIn(v).Length = 0 OrElse empty Then
						Chk(tmpTx, CheckState.Unchecked)
					Else
						Chk(tmpTx, CheckState.Checked)
					End If
				Else
					If empty Then
						' Empty rows show the item's value for Nothing instead of its stored text.
						Tbs(tmpTx, bi.GetValue(Nothing))
						bi.InitDOC()
					Else
						Tbs(tmpTx, bi.TpStr)
						bi.InitDOC()
					End If
				End If
				Ebl(tmpTx, bi.IsEnabled())
				MaskFurigana = False
				bi.SetTurbidColor(GetCLs(tmpsPx), tmpTx)
				sb = CastToItemBase(tmpDe + i)
				' Access state is only re-applied when the action control or SnS value differs
				' from the old item in the same slot. Type 79 is left as is, types 82, 114 and 75
				' get ClickableRadio, and others must also belong to the active block.
				If bi.ActionControlExcludingActioncontrol(Mode) <> sb.ActionControlExcludingActioncontrol(Mode) OrElse bi.ActionContolSnS <> sb.ActionContolSnS Then
					If sb.TypeA = 79 Then
					ElseIf sb.TypeA = 82 OrElse sb.TypeA = 114 Then
						ClickableRadio(tmpTx, bi.EntryOKEx(Mode))
					ElseIf sb.TypeA = 75 Then
						ClickableRadio(tmpTx, bi.EntryOKEx(Mode))
					Else
						Accessible(tmpTx, bi.EntryOKEx(Mode) AndAlso FormSuper.ExistInVArray(bi.ActionContolSnS, ActiveBlockNo))
					End If
				End If
			Next
		Next
		doBatch = currentBatch

		Dim sLastEDe As Integer = LastEDe
		' The EScrollAdjust hook runs only when character 30 of ScrollValidLog is "L". A thrown
		' exception is logged under 131 and sets WorkBool False, and PopCSLog runs either way.
		If DOPL.CharAt(ScrollValidLog, 30) = "L"c Then
			Try
				PushCSLog(131)
				WorkBool = EScrollAdjust()
			Catch ex As System.Exception
				PutException(131, ex)
				WorkBool = False
			End Try
			PopCSLog(131)
		Else
			WorkBool = True
		End If

		' If the hook added E rows, the scrollbar maximum is recomputed, except in Mode 1.
		If LastEDe > sLastEDe AndAlso Mode <> 1 Then
			AdjustEScrlCount()
		End If

		Dim newDe As Integer
		' AndAlso binds tighter than OrElse, so a cursor before the E body or at or after its end
		' is put back on the same control and the method ends.
		If sTx >= 0 AndAlso sTx < EBodyTx OrElse sTx >= EBodyEndTx Then
			If CBool(pm_SetCrsr) Then
				SetCursor(sTx)
			End If
			Exit Sub
		End If
		If Not Me.DoIndication Then		'-> v23.00.22  上下スクロール時にme.DoEntryがＦはショートカットの時もBODYMARKを消す
			notBodyMark = True
		End If
		' Shifts the old cursor control up by the rows scrolled; for example EBodyN 3, two rows
		' down and sTx 40 give 34.
		newDe = sTx - EBodyN * (TopEDe - sTopEDe)
		' If the shift leaves the E body, the same column is kept in the first row (or in the last
		' row when below). For example EBodyTx 30, sTx 34 and EBodyN 3 give 30 + 4 Mod 3 = 31.
		If sTx >= 0 AndAlso newDe < EBodyTx Then
			'ページめくりする場合，Ｅボディーの1行目以外でページをめくって空き行にカーソルが
			'移動する時、ショートカットだったら次の行にカーソルを移します。この時、何かしかの
			'項目がある場合、その項目に移します。
			newDe = EBodyTx + (sTx - EBodyTx) Mod EBodyN
		ElseIf sTx >= 0 AndAlso newDe >= EBodyEndTx Then
			'（他にもボディーの空き行にカーソルがある場合はめくった最後の行は同じ項目位置にする
			' あとで項目指定する処理はスクロールの前に詰め替えなどをしている可能性があるので）
			newDe = EBodyTx + EBodyN * MaxEDspC + (sTx - EBodyTx) Mod EBodyN
		End If
		AdjustEScrlCount()
		If CBool(pm_SetCrsr) Then
			Dim newTmpTx As Integer
			' Scrolling down tries the same column in later rows first (direction 3), then every
			' later control up to ControlsC (direction 1). After that it falls back to a scan from
			' the first E-body control.
			If DownCount > 0 Then
				If Not (TopEDe < 0 AndAlso TopEDe >= MaxEDe) AndAlso sTx >= 0 Then
					newTmpTx = newDe
					CursorDirection = 3
					Do While newTmpTx < EBodyEndTx
						If CanCurrentlocateHere(CastToItemBase(tbsPntr(newTmpTx)).TypeA, newTmpTx) Then
							SetCursor(newTmpTx)	'-> 定型行ではTypeAによってカーソルの飛び先が異なる
							Exit Sub
						End If
						newTmpTx += EBodyN
					Loop
					CursorDirection = 1
					EndOfLoop = False
					Do While newDe < ControlsC
						If CanCurrentlocateHere(CastToItemBase(tbsPntr(newDe)).TypeA, newDe) Then
							SetCursor(newDe)	'-> 定型行ではTypeAによってカーソルの飛び先が異なる
							Exit Sub
						End If
						newDe += 1
					Loop
				End If
				newDe = EBodyTx
				CursorDirection = 1
				EndOfLoop = False
				' The fallback scan runs only while TopEDe is within 0 to MaxEDe - 1.
				Do While newDe < ControlsC AndAlso (TopEDe >= 0 AndAlso TopEDe < MaxEDe)
					If CanCurrentlocateHere(CastToItemBase(tbsPntr(newDe)).TypeA, newDe) Then
						SetCursor(newDe)	'-> 定型行ではTypeAによってカーソルの飛び先が異なる
						Exit Do
					End If
					newDe += 1
				Loop
			ElseIf DownCount < 0 Then
				' Scrolling up tries the same column in earlier rows, then every earlier control
				' backwards (direction 2), and finally scans back from the last E-body control.
				If Not (TopEDe < 0 AndAlso TopEDe >= MaxEDe) AndAlso sTx >= 0 Then
					newTmpTx = newDe
					Do While newTmpTx >= EBodyN
						If CanCurrentlocateHere(CastToItemBase(tbsPntr(newTmpTx)).TypeA, newTmpTx) Then
							SetCursor(newTmpTx)	'-> 定型行ではTypeAによってカーソルの飛び先が異なる
							Exit Sub
						End If
						newTmpTx -= EBodyN
					Loop
					CursorDirection = 2
					Do While newDe >= 0
						If CanCurrentlocateHere(CastToItemBase(tbsPntr(newDe)).TypeA, newDe) Then
							SetCursor(newDe)	'-> 定型行ではTypeAによってカーソルの飛び先が異なる
							Exit Sub
						End If
						newDe -= 1
					Loop
				End If
				newDe = EBodyEndTx - 1
				CursorDirection = 2
				Do While newDe >= 0 AndAlso (TopEDe >= 0 AndAlso TopEDe < MaxEDe)
					If CanCurrentlocateHere(CastToItemBase(tbsPntr(newDe)).TypeA, newDe) Then
						SetCursor(newDe)	'-> 定型行ではTypeAによってカーソルの飛び先が異なる
						Exit Do
					End If
					newDe -= 1
				Loop
			End If
		End If
	End Sub

	''' <summary>
	''' Turns a requested top row into a row delta. It first picks a raw delta from the display
	''' case, then clamps it so the new top stays between 0 and the last allowed top row.
	''' </summary>
	Private Function AdjustEDownCount(ByVal pm_DeToBeTopEDe As Integer) As Integer
		Dim tmpTagD, tmpLastEDe, tmpMaxEDe As Integer
		' With StC8 set, E scroll-up off and Mode 3 or more, the limit is one before LastEDe
		' instead of MaxEDe.
		If StC8 AndAlso Not IsEScrlUp() AndAlso Mode >= 3 Then
			tmpMaxEDe = LastEDe - 1
		Else
			tmpMaxEDe = MaxEDe
		End If
		' E領域がENTRY不可の場合に さらなるスクロールを防ぐ
		Dim tmpTailE As Integer = LastWholeEDspL()
		' With MaxEDspC 0, a move is allowed only while the target does not pass LastEDe minus the
		' last whole displayed row.
		If MaxEDspC = 0 Then
			'-> 全てのE行が表示されるが、現在表示中のE行が一番下の行であるとき
			If LastEDe - tmpTailE <= 0 Then
				tmpTagD = 0
			ElseIf pm_DeToBeTopEDe > LastEDe - tmpTailE Then
				tmpTagD = 0
			Else
				tmpTagD = pm_DeToBeTopEDe - TopEDe
			End If
		ElseIf MaxEDspC >= MaxEDe Then
			'-> 非表示なし  L
			tmpTagD = 0
		Else
			' If nothing is scrolled yet and all filled E rows and DeLastWholeEScrlUp fit on
			' screen, the delta is zero.
			If TopEDe = 0 AndAlso LastEDe - tmpTailE <= MaxEDspC AndAlso DeLastWholeEScrlUp <= MaxEDspC Then
				'-> スクロール移動なし E　用  L
				tmpTagD = 0
			Else
				If pm_DeToBeTopEDe < DeLastWholeEScrlUp - MaxEDspC AndAlso DeLastWholeEScrlUp >= tmpMaxEDe Then
					'-> 通常のスクロール(下) E　用  L
					tmpTagD = pm_DeToBeTopEDe - TopEDe
				Else
					' A target past the DeLastWholeEScrlUp window snaps the top to
					' DeLastWholeEScrlUp - MaxEDspC.
					If pm_DeToBeTopEDe >= DeLastWholeEScrlUp - MaxEDspC AndAlso DeLastWholeEScrlUp > LastEDe Then
						'-> 可視範囲外にある項目に対するスクロール 2
						tmpTagD = DeLastWholeEScrlUp - MaxEDspC - TopEDe
					Else
						If pm_DeToBeTopEDe >= LastEDe - tmpTailE AndAlso pm_DeToBeTopEDe >= DeLastWholeEScrlUp - MaxEDspC Then
							tmpTagD = LastEDe - tmpTailE - 1 - TopEDe
						Else
							If TopEDe = 0 AndAlso LastEDe - tmpTailE <= MaxEDspC Then
								tmpTagD = 0
							Else
								tmpTagD = pm_DeToBeTopEDe - TopEDe
							End If
						End If
					End If
				End If
			End If
		End If
		' The upper limit is the larger of tmpMaxEDe and DeLastWholeEScrlUp.
		If tmpMaxEDe > DeLastWholeEScrlUp Then
			tmpLastEDe = tmpMaxEDe
		Else
			tmpLastEDe = DeLastWholeEScrlUp
		End If

		Dim tmp As Integer
		' Clamp example: TopEDe 3 and delta -5 give -3. With limit 20, MaxEDspC 4, TopEDe 10 and
		' delta 8, the new top 18 exceeds 16, so 6 is returned.
		If TopEDe + tmpTagD < 0 Then
			tmp = -TopEDe
		ElseIf TopEDe + tmpTagD > tmpLastEDe - MaxEDspC AndAlso tmpLastEDe - MaxEDspC > 0 Then
			tmp = tmpLastEDe - MaxEDspC - TopEDe
		Else
			tmp = tmpTagD
		End If
		Return tmp
	End Function

	''' <summary>
	''' Sets the E scrollbar maximum to the last allowed top row plus SmallChange minus 1; for
	''' example last top 12 and SmallChange 1 give 12.
	''' </summary>
	Public Sub AdjustEScrlCount()
		SetDParam("")
		Dim tmpMaxEDe As Integer
		If StC8 AndAlso Not IsEScrlUp() AndAlso Mode >= 3 Then
			tmpMaxEDe = LastEDe - 1
		Else
			tmpMaxEDe = MaxEDe
		End If
		' E領域がENTRY不可の場合に さらなるスクロールを防ぐ
		Dim tmpTailE As Integer = LastWholeEDspL()
		Dim tmpLastEDe As Integer
		If MaxEDspC = 0 Then
			'-> 全てのE行が表示されるが、現在表示中のE行が一番下の行であるとき
			tmpLastEDe = LastEDe - tmpTailE
		ElseIf TopEDe = 0 AndAlso LastEDe - tmpTailE <= MaxEDspC Then
			tmpLastEDe = 0
		ElseIf LastEDe - tmpTailE > tmpMaxEDe - MaxEDspC Then
			tmpLastEDe = tmpMaxEDe - MaxEDspC
		Else
			tmpLastEDe = LastEDe - tmpTailE - 1
		End If
		' Without an E scrollbar control the computed limit is discarded.
		If DFWESCRL Is Nothing Then
			Exit Sub
		End If
		' The larger of the computed limit and DeLastWholeEScrlUp - MaxEDspC is used, so rows
		' reachable by scrolling up stay reachable.
		If tmpLastEDe > DeLastWholeEScrlUp - MaxEDspC Then
			FormPlatform.SetScrlMax(DFWESCRL, tmpLastEDe + FormPlatform.SmallChangeAmount(DFWESCRL) - 1)
		Else
			FormPlatform.SetScrlMax(DFWESCRL, DeLastWholeEScrlUp - MaxEDspC + FormPlatform.SmallChangeAmount(DFWESCRL) - 1)
		End If
	End Sub

	''' <summary>
	''' Body counterpart of PerformEScrl, using BodyPx, BodyV, BodyN and MaxDspC. It treats items at
	''' or past EBodyPx as blank rows and uses log character 28 and code 129.
	''' </summary>
	Friend Overrides Sub PerformScrl(ByVal pm_NewTopDe As Integer, ByVal pm_SetCrsr As Boolean)

		SetDParam("PerformScrl")

		If pm_NewTopDe = TopDe Then
			Exit Sub
		End If
		If OnUpdate Then
			pm_SetCrsr = pm_SetCrsr AndAlso ActiveBlockNo = BodyBlockNo
		End If
		Dim sTopDe As Integer = TopDe
		Dim sTx As Integer = Tx
		'-> UPD ItemBaseを使用する(外字項目の場合 tbsANSIを外字文字列にする)
		If MaskError AndAlso Tx >= 0 AndAlso Px >= 0 Then
			CastToItemBase(Px).SetValue(oItemTb(Tx))
		End If

		If Not NoAutoComplete Then
			If IsCurrentItemIncomplete() Then
				MakeCurrentItemComplete()
			End If
		End If

		Dim DownCount As Integer = AdjustDownCount(pm_NewTopDe)
		If TopDe + DownCount = sTopDe Then
			Exit Sub
		End If
		If CBool(pm_SetCrsr) Then
			ReleaseCursor(-1)
		End If
		TopDe += DownCount
		FormPlatform.SetMinMaxActionControl(DFWSCRL, TopDe)
		Dim currentBatch As Boolean = doBatch
		doBatch = True
		Dim tmpDe As Integer
		Dim r As Integer
		Dim tmpPx As Integer
		Dim i As Integer
		Dim rowTx As Integer
		Dim bi As ItemBase
		Dim sb As ItemBase
		For r = 0 To MaxDspC
			tmpPx = BodyPx + BodyV * (r + TopDe)
			Dim empty As Boolean = False
			' In the body, the E-body items begin where body rows end, so EBodyPx marks an empty
			' row.
			If tmpPx >= EBodyPx Then
				tmpPx = BodyPx + BodyV * MaxDe
				empty = True
			End If
			tmpDe = BodyPx + BodyV * (r + sTopDe)
			If tmpDe >= EBodyPx Then
				tmpDe = BodyPx + BodyV * MaxDe
			End If
			rowTx = BodyTx + BodyN * r
			For i = 0 To BodyN - 1
				Dim tmpTx As Integer = rowTx + i
				Dim tmpsPx As Integer = tmpPx + i
				bi = CastToItemBase(tmpsPx)
				MaskFurigana = True
				If bi.TypeA = 75 Then
					Dim v As String = bi.TpStr.Trim()
					If v Is Nothing OrElse v.Length = 0 OrElse DOPL.tbsIn(v).Length = 0 OrElse empty Then
						Chk(tmpTx, CheckState.Unchecked)
					Else
						Chk(tmpTx, CheckState.Checked)
					End If
				Else
					If empty Then
						Tbs(tmpTx, bi.GetValue(Nothing))
						bi.InitDOC()
					Else
						Tbs(tmpTx, bi.TpStr)
						bi.InitDOC()
					End If
				End If
				Ebl(tmpTx, bi.IsEnabled())
				MaskFurigana = False
				bi.SetTurbidColor(GetCLs(tmpsPx), tmpTx)
				sb = CastToItemBase(tmpDe + i)
				If bi.ActionControlExcludingActioncontrol(Mode) <> sb.ActionControlExcludingActioncontrol(Mode) OrElse bi.ActionContolSnS <> sb.ActionContolSnS Then
					If sb.TypeA = 79 Then
					ElseIf sb.TypeA = 82 OrElse sb.TypeA = 114 Then
						ClickableRadio(tmpTx, bi.EntryOKEx(Mode))
					ElseIf sb.TypeA = 75 Then
						ClickableRadio(tmpTx, bi.EntryOKEx(Mode))
					Else
						Accessible(tmpTx, bi.EntryOKEx(Mode) AndAlso FormSuper.ExistInVArray(bi.ActionContolSnS, ActiveBlockNo))
					End If
				End If
			Next
		Next
		doBatch = currentBatch

		Dim sLastDe As Integer = LastDe
		' The ScrollAdjust hook runs only when character 28 of ScrollValidLog is "L"; failures are
		' logged under 129.
		If DOPL.CharAt(ScrollValidLog, 28) = "L"c Then
			Try
				PushCSLog(129)
				WorkBool = ScrollAdjust()
			Catch ex As System.Exception
				PutException(129, ex)
				WorkBool = False
			End Try
			PopCSLog(129)
		Else
			WorkBool = True
		End If
		If LastDe > sLastDe AndAlso Mode <> 1 Then
			AdjustScrlCount()
		End If
		Dim newDe As Integer
		' A cursor outside the body rows is restored to its control and nothing further is moved.
		If sTx >= 0 AndAlso sTx < BodyTx OrElse sTx >= BodyEndTx Then
			If CBool(pm_SetCrsr) Then
				SetCursor(sTx)
			End If
			Exit Sub
		End If
		If Not Me.DoIndication Then		'-> v23.00.22  上下スクロール時にme.DoEntryがＦはショートカットの時もBODYMARKを消す
			notBodyMark = True
		End If
		newDe = sTx - BodyN * (TopDe - sTopDe)
		If sTx >= 0 AndAlso newDe < BodyTx Then
			'ページめくりする場合，Ｂボディーの1行目以外でページをめくって空き行にカーソルが
			'移動する時、ショートカットだったら次の行にカーソルを移します。この時、何かしかの
			'項目がある場合、その項目に移します。
			newDe = BodyTx + (sTx - BodyTx) Mod BodyN
		ElseIf sTx >= 0 AndAlso newDe >= BodyEndTx Then
			'（他にもボディーの空き行にカーソルがある場合はめくった最後の行は同じ項目位置にする
			' あとで項目指定する処理はスクロールの前に詰め替えなどをしている可能性があるので）
			newDe = BodyTx + BodyN * MaxDspC + (sTx - BodyTx) Mod BodyN
		End If
		AdjustScrlCount()
		If CBool(pm_SetCrsr) Then
			Dim newTmpTx As Integer
			If DownCount > 0 Then
				If Not (TopDe < 0 AndAlso TopDe >= MaxDe) AndAlso sTx >= 0 Then
					newTmpTx = newDe
					CursorDirection = 3
					Do While newTmpTx < BodyEndTx
						If CanCurrentlocateHere(CastToItemBase(tbsPntr(newTmpTx)).TypeA, newTmpTx) Then
							SetCursor(newTmpTx)	'-> 定型行ではTypeAによってカーソルの飛び先が異なる
							Exit Sub
						End If
						newTmpTx += BodyN
					Loop
					CursorDirection = 1
					EndOfLoop = False
					Do While newDe < ControlsC
						If CanCurrentlocateHere(CastToItemBase(tbsPntr(newDe)).TypeA, newDe) Then
							SetCursor(newDe)	'-> 定型行ではTypeAによってカーソルの飛び先が異なる
							Exit Sub
						End If
						newDe += 1
					Loop
				End If
				newDe = BodyTx
				CursorDirection = 1
				EndOfLoop = False
				Do While newDe < ControlsC AndAlso (TopDe >= 0 AndAlso TopDe < MaxDe)
					If CanCurrentlocateHere(CastToItemBase(tbsPntr(newDe)).TypeA, newDe) Then
						SetCursor(newDe)	'-> 定型行ではTypeAによってカーソルの飛び先が異なる
						Exit Do
					End If
					newDe += 1
				Loop
			ElseIf DownCount < 0 Then
				If Not (TopDe < 0 AndAlso TopDe >= MaxDe) AndAlso sTx >= 0 Then
					newTmpTx = newDe
					Do While newTmpTx >= BodyN
						If CanCurrentlocateHere(CastToItemBase(tbsPntr(newTmpTx)).TypeA, newTmpTx) Then
							SetCursor(newTmpTx)	'-> 定型行ではTypeAによってカーソルの飛び先が異なる
							Exit Sub
						End If
						newTmpTx -= BodyN
					Loop
					CursorDirection = 2
					Do While newDe >= 0
						If CanCurrentlocateHere(CastToItemBase(tbsPntr(newDe)).TypeA, newDe) Then
							SetCursor(newDe)	'-> 定型行ではTypeAによってカーソルの飛び先が異なる
							Exit Sub
						End If
						newDe -= 1
					Loop
				End If
				newDe = BodyEndTx - 1
				CursorDirection = 2
				Do While newDe >= 0 AndAlso (TopDe >= 0 AndAlso TopDe < MaxDe)
					If CanCurrentlocateHere(CastToItemBase(tbsPntr(newDe)).TypeA, newDe) Then
						SetCursor(newDe)	'-> 定型行ではTypeAによってカーソルの飛び先が異なる
						Exit Do
					End If
					newDe -= 1
				Loop
			End If
		End If
	End Sub

#End Region

	''' <summary>
	''' Runs when a control takes focus. It checks that Px matches the control and sets the caret
	''' position for types 67 and 86, then returns a code for the caller. It returns 100 when
	''' suppressed, -1 or 2 after a point list or normal entry, 1 or 10 when the control is not yet
	''' set, and 10 or 11 after a cursor error.
	''' </summary>
	Friend Overrides Function EnterManager(ByVal bi As ItemBase, ByVal iCtrl As Control) As Integer
		' AllowExtend is 1 in every mode except 3; it is later subtracted from the text length to
		' place the caret.
		If Mode <> 3 Then
			AllowExtend = 1
		End If
		If AllowClearOperation Then
			' SelValid decides below whether the caret starts at 0; a clear operation also accepts
			' key classes 48 and 67.
			SelValid = bi.Selected() OrElse bi.KeyInOkClass = 48 OrElse bi.KeyInOkClass = 67
		ElseIf OnUpdate Then
			SelValid = bi.Selected()
		ElseIf RunOptionSpecSubID.Equals("sdy") Then
			SelValid = bi.Selected() AndAlso bi.IsDefault = 1
		End If
		' Header items must sit on their own control index, except types 82 and 114, which may
		' share one.
		If Px < BodyTx Then
			If Px <> FormPlatform.GetPx(iCtrl) Then
				If bi.TypeA <> 82 AndAlso bi.TypeA <> 114 Then
					Throw New WorkFrameException("78110,EnterManager")
				End If
			End If
		ElseIf Px < EBodyPx Then
			Dim idx As Integer = FormPlatform.GetPx(iCtrl) - BodyTx
			' Example: BodyTx 20, control 25, BodyN 3, TopDe 4, BodyV 3 and BodyPx 50 give idx 5,
			' column 2, row 1 and an expected Px of 50 + 2 + 5 * 3 = 67.
			If Px <> BodyPx + idx Mod BodyN + (idx \ BodyN + TopDe) * BodyV Then
				Throw New WorkFrameException("78120,EnterManager")
			End If
		ElseIf Px < TailPx Then
			Dim idx As Integer = FormPlatform.GetPx(iCtrl) - EBodyTx
			If Px <> EBodyPx + idx Mod EBodyN + (idx \ EBodyN + TopEDe) * EBodyV Then
				Throw New WorkFrameException("78130,EnterManager")
			End If
		Else
			' Tail items map to control Px - TailPx + TailTx, which must exist.
			If Px - TailPx + TailTx >= ControlsC Then
				Throw New WorkFrameException("78140,EnterManager")
			End If
		End If
		' A pending suppression of 1 is consumed here by moving it to 2, and entry returns 100
		' without other processing.
		If SuppressGotLostFocus = 1 Then
			SuppressGotLostFocus = 2
			pop_up = False
			EnterManager = 100
			Exit Function
		End If
		' A selected default value ending in a space is reparsed and redrawn in its placement
		' format before the caret is placed.
		If OnUpdate AndAlso bi.Selected() AndAlso bi.IsDefault = 1 AndAlso bi.TpStr.EndsWith(" ") Then
			Dim defv As Object = bi.ParseValue(bi.TpStr)
			FormPlatform.SetItem(iCtrl, bi.GetValue(defv, CInt(bi.PlacementMode), False))
		End If
		' Widths come from LenWid and MaxLength rather than character counts so full-width and
		' half-width text line up.
		Dim lenW As Integer = FormSuper.LenWid(FormPlatform.GetItem(iCtrl))
		Dim MxLnWd As Integer = bi.MaxLength
		'-> 全角・半角に対応するためMaxLengthを使用する
		Dim si As Integer
		Select Case bi.TypeA
			Case 67, 86
				If SelValid AndAlso AllowExtend = 1 Then
					SetDeleteIndex(iCtrl, 0)
				Else
					If bi.IsDefault = 0 Then
						SetDeleteIndex(iCtrl, 0)
					Else
						' Pads the text on the left with spaces up to MaxLength width so the value
						' is right aligned.
						If MxLnWd > lenW Then
							FormPlatform.SetItem(iCtrl, DOPL.StrFill(" "c, MxLnWd - lenW) & FormPlatform.GetItem(iCtrl))
						End If
						If lenW > 0 Then
							If OnUpdate Then
								' An oi_delIdx of -1 means the whole value was selected, so the
								' caret goes to the end minus AllowExtend.
								If oi_delIdx = -1 Then '-> ENTRY時全選択の場合
									SetDeleteIndex(iCtrl, LeftWid(GetItem(iCtrl), bi.MaxLength).Length - AllowExtend)
								Else
									' Skips characters the item's key class rejects, and selected
									' blanks, then caps the index at the last character.
									Do While oi_delIdx < LeftWid(GetItem(iCtrl), bi.MaxLength).Length
										If KeyInOK(DOPL.MidChar(GetItem(iCtrl), oi_delIdx + 1), bi.KeyInOkClass) AndAlso (Not bi.Selected() OrElse DOPL.MidChar(GetItem(iCtrl), oi_delIdx + 1) <> " "c) Then
											Exit Do
										End If
										oi_delIdx += 1		'-> 非表示のコードキー入力も飛ばす。
									Loop
									If oi_delIdx >= LeftWid(GetItem(iCtrl), bi.MaxLength).Length Then
										oi_delIdx = LeftWid(GetItem(iCtrl), bi.MaxLength).Length - 1
									End If
									SetDeleteIndex(iCtrl, oi_delIdx) ' 自動改行した場合があっても、整合性が保てるよう / v23.00.02
								End If
							Else
								' Outside update the caret goes to the first keyable character,
								' unless b5Click is set on a default item, which puts it at the
								' end.
								If Not b5Click OrElse bi.IsDefault <> 1 Then
									si = 0
									Do While si < LeftWid(GetItem(iCtrl), bi.MaxLength).Length
										If KeyInOK(DOPL.MidChar(GetItem(iCtrl), si + 1), bi.KeyInOkClass) Then
											Exit Do
										End If '-> 非表示のコードキー入力も飛ばす。
										si += 1
									Loop
									If si >= LeftWid(GetItem(iCtrl), bi.MaxLength).Length Then
										si = LeftWid(GetItem(iCtrl), bi.MaxLength).Length - 1
									End If
									SetDeleteIndex(iCtrl, si)
								Else
									SetDeleteIndex(iCtrl, LeftWid(GetItem(iCtrl), bi.MaxLength).Length - AllowExtend)
								End If
							End If
						End If
					End If
				End If
		End Select
		' ポイント表示リストの表示
		If idxl_x = Tx OrElse sListCom IsNot Nothing Then
			' 10000 clears the pending point-list index so the list is shown only once.
			idxl_x = 10000
			pop_up = False
			If OnUpdate AndAlso Not FormSuper.ExistInVArray(bi.ActionContolSnS, ActiveBlockNo) Then
				OldMode = Mode
				EnterManager = 2
			Else
				OldMode = Mode
				EnterManager = -1
			End If
		Else
			' A pending pop-up flag is cleared and entry returns -1 at once.
			If pop_up Then
				pop_up = False
				OldMode = Mode
				EnterManager = -1
				Exit Function
			End If
			CursorDirection = 0	'-> SHIFT TAB などのカーソル方向を TAB に復元する
			KeyInStarted = True				'-> FormPlatformのkeydownで使用する
			Dim ln As Integer = LastWholeDspL()
			Dim le As Integer = LastWholeEDspL()

			' Types 82, 114 and 75 skip the HasBeenSet test.
			Select Case bi.TypeA
				Case 82, 114, 75	'-> ラジオ or 複数項目スペース or ラジオ(7.50.006)
				Case Else
					If Not FormPlatform.HasBeenSet(iCtrl) Then
						' An unset control returns 10 when Mode is 3 or unchanged, otherwise 1,
						' and records the mode in OldMode where it changes.
						If Mode = 3 AndAlso Mode <> OldMode Then
							OldMode = Mode
							EnterManager = 10
						ElseIf Mode = OldMode Then
							EnterManager = 10
						Else
							OldMode = Mode
							EnterManager = 1
						End If
						Exit Function
					End If
			End Select

			' Entering a body row past the last filled row beeps and reports a cursor error. It
			' returns 11 when Tx equals ExTx, otherwise 10.
			If Px >= BodyPx AndAlso Px < EBodyPx AndAlso De > LastDe - ln Then
				Beep()
				WorkBool = ErrorProc("Cursor")
				byGoobye = True
				If Tx = ExTx Then
					EnterManager = 11
				Else
					EnterManager = 10		'-> 再掲示してバック
				End If
			ElseIf Px >= EBodyPx AndAlso Px < TailPx AndAlso De > LastEDe - le Then
				Beep()
				WorkBool = ErrorProc("Cursor")
				byGoobye = True
				If Tx = ExTx Then
					EnterManager = 11
				Else
					EnterManager = 10
				End If
			Else
				OldMode = Mode
				EnterManager = -1
			End If
		End If
	End Function

	''' <summary>
	''' Handles Tab or Ctrl+Tab (ctlTabW) in operation mode. It throws unless bi is the item at Px,
	''' then sets NextLabel and CursorDirection for a block move. It returns True when the item's
	''' StatusC is 1, otherwise AllDis.
	''' </summary>
	Private Function TabKeyDownHelper(ByVal iCtrl As Control, ByVal ctlTabW As Boolean, ByVal bi As ItemBase) As Boolean
		KeyDownMode = Mode
		Dim AllDis As Boolean = False
		If bi IsNot CastToItemBase(Px) Then
			Throw New WorkFrameException("79590,TabKeyDownHelper")
		End If
		NextLabel = 0
		Dim moveBlock As Boolean = False
		If Operable AndAlso Not Prohibited Then
			If CanOpeAccessBlock AndAlso Not ctlTabW Then	' ブロック移動を可能とする
				CursorDirection = 2
				' Character 3 of KeyOptionLog set to "1" sends both Tab forms to label 1;
				' otherwise Tab uses 7 and Ctrl+Tab uses 6.
				If DOPL.MidChar(KeyOptionLog, 3) = "1"c Then
					NextLabel = 1
				Else
					NextLabel = 7
				End If
				moveBlock = True
			ElseIf CanOpeAccessBlock AndAlso Not OpeInhibitionFlag AndAlso ctlTabW Then
				CursorDirection = 1
				EndOfLoop = True
				If DOPL.MidChar(KeyOptionLog, 3) = "1"c Then
					NextLabel = 1
				Else
					NextLabel = 6
				End If
				moveBlock = True
			ElseIf CanOpeAccessBlock AndAlso OpeInhibitionFlag AndAlso ctlTabW Then
				CursorDirection = 1
				EndOfLoop = True
				' With operation inhibited, a form with no body and no E-body rows counts as all
				' disabled.
				If BodyN = 0 AndAlso EBodyN = 0 Then
					AllDis = True
				End If
				If BodyN > 0 Then
					If Tx >= BodyTx AndAlso Tx < EBodyTx Then
						Dim lastWhole As Integer = LastWholeDspL()
						' Past the last whole displayed row the cursor is moved down with
						' TabMDown. Otherwise the area is disabled, and an undo row without data
						' is dropped along with its scrollbar space.
						If De > LastDe - lastWhole Then
							CursorDirection = 4
							WorkBool = TabMDown(Tx)
						Else
							AllDis = True
							If UndoableDe = De AndAlso Not HasDeData(De) Then
								UndoableDe = -1
								AdjustScrlCount()
							End If
						End If
					Else
						AllDis = True
					End If
				End If
				If EBodyN > 0 Then
					If Tx >= EBodyTx AndAlso Tx < TailTx Then
						Dim lastWholeE As Integer = LastWholeEDspL()
						If De > LastEDe - lastWholeE Then
							CursorDirection = 4
							WorkBool = TabMDown(Tx)
						Else
							AllDis = True
							If UndoableEDe = De AndAlso Not HasEDeData(De) Then
								UndoableEDe = -1
								AdjustEScrlCount()
							End If
						End If
					Else
						AllDis = True
					End If
				End If
			ElseIf bi.TypeA = 73 Then
			End If
		End If
		' TabMoveNext runs only for a block move whose item StatusC is not 1.
		If moveBlock Then
			If bi.StatusC = 1 Then
				TabKeyDownHelper = True
			Else
				WorkBool = TabMoveNext()
				TabKeyDownHelper = AllDis
			End If
		Else
			TabKeyDownHelper = AllDis
		End If
	End Function

End Class
