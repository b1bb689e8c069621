' Implements undo, copy and clear for body rows, plus item-level clear, restore and
' copy-from-above, group focus movement, selection-list input, and the delete, select and append
' managers. The row operations run twice: once when 跟/跫 is true, using LastDe, MaxDe, BodyV,
' UndoDeNo and 崗, and once when 跼/跣 is true, using the E-prefixed counterparts. Both blocks can
' run in a single call. The 疇 flag is set True around control updates and False after them, and
' PxDe and PxEDe are recomputed from De after row changes. The delete, select and append managers
' read an entry-type character from za, call a local or event handler, and dispatch on the integer
' code it returns.
Option Strict Off
Option Explicit On

Imports LansaTix.Base
Imports LansaTix.Base.BaseUtil

'Namespace の定義
Partial Public MustInherit Class FormLocalOrOp
	Inherits FormPlatform


	''' <summary> UNDO処理 </summary>
	Friend Overrides Sub 跋() '3.0B
		' Mode 3 rejects the undo with a beep and a cursor reset; the copy, copy-item and clear
		' handlers open with the same guard.
		If Me.Mode = 3 Then
			Beep()
			SetCursor(0)
			Exit Sub
		End If

		' Holds LastDe (LastEDe in the second block) so that a temporary increment can be
		' reverted.
		Dim SaveLastDe As Integer
		If 跟() Then
			' 崗 is resynchronised with 墹(-1) before any branch compares it with 0 or with
			' UndoDeNo.
			If 墹(-1) <> 崗 Then 崗 = 墹(-1)
			當(UndoDeNo)
			' Op 1 proceeds only when 墫(UndoDeNo) is true and UndoDeNo does not pass LastDe;
			' otherwise it beeps.
			If UndoDeOp = 1 Then '追加をUndoする場合はまずDe操作を行う必要がある。
				If 墫(UndoDeNo) AndAlso UndoDeNo <= LastDe Then
					SaveLastDe = LastDe
					' With De = LastDe = 5, LastDe becomes 6 for the 堽 call so that row 5 can be
					' shown.
					If De = LastDe Then LastDe = LastDe + 1
					堽(UndoDeNo)  '一時的にこのDeを表示する。 
					' If 墫 still holds after the redisplay, the increment is reverted. Otherwise
					' LastDe keeps it and DerivedOrigin is cleared.
					If 墫(UndoDeNo) Then
						LastDe = SaveLastDe
					Else
						DerivedOrigin = ""
						験(True) '3.0C
					End If
					崗 = 墹(-1) '3.0C
				Else
					Beep()
				End If
			ElseIf UndoDeOp = 2 Then '削除をUndoする場合
				' The limits differ by case. When 崗 is non-negative, UndoDeNo equal to LastDe is
				' refused. When 崗 is negative, capacity is checked first and UndoDeNo equal to
				' LastDe is allowed.
				If 崗 >= 0 Then
					If UndoDeNo >= LastDe Then
						Beep()
						畭()
						Exit Sub
					End If
				Else
					If LastDe > MaxDe Then '3.0B
						WorkBool = 譽("InsertDe")
						畭()
						Exit Sub
					End If
					If UndoDeNo > LastDe Then '3.0B
						Beep()
						畭()
						Exit Sub
					End If
				End If
				' When 崔, RunOptionLocalPiece and 嫂 all hold, the undo is handed to 譌 and the
				' local 塰/塹 sequence is skipped.
				If 崔 AndAlso RunOptionLocalPiece AndAlso 嫂 Then
					譌(UndoDeNo, UndoDeOp) '3.1
					堽(UndoDeNo)
					If 墫(UndoDeNo) Then
						崗 = UndoDeNo
					Else
						DerivedOrigin = ""
					End If
				Else
					' This is the same 塰 and 疆(De - 1) pair used by 烙, 跪, 烝 and 献. 疆 runs only
					' when 崗 lies before De.
					If 崗 >= 0 Then
						塰(崗)
						If 崗 < De Then 疆(De - 1)
					End If
					塹(UndoDeNo)
					崗 = 墹(-1)
					堽(UndoDeNo)
					If 墫(UndoDeNo) Then
						崗 = UndoDeNo
					Else
						DerivedOrigin = ""
						験(True) '3.0C
					End If
				End If
				崗 = 墹(-1) '3.0C
			Else
				Beep()
			End If
			' Reached by every branch except the early Exit Subs above, which leave UndoDeOp
			' unchanged. A repeated undo therefore falls to the final Else and beeps.
			UndoDeOp = 0 '3.0C
			畭()
			跚()
		End If

		' Mirrors the first block for the E rows. It uses 墟, 墅, 崕 and 元, and ends with 跖 instead
		' of 跚.
		If 跼() Then
			If 墅(-1) <> 崕 Then 崕 = 墅(-1)
			當(UndoEDeNo)
			If UndoEDeOp = 1 Then '追加をUndoする場合はまずDe操作を行う必要がある。
				If 墟(UndoEDeNo) AndAlso UndoEDeNo <= LastEDe Then
					SaveLastDe = LastEDe
					If De = LastEDe Then LastEDe = LastEDe + 1
					堽(UndoEDeNo)  '一時的にこのDeを表示する。 
					If 墟(UndoEDeNo) Then
						LastEDe = SaveLastDe
					Else
						DerivedOrigin = ""
						元(True) '3.0C
					End If
					崕 = 墅(-1) '3.0C
				Else
					Beep()
				End If
			ElseIf UndoEDeOp = 2 Then '削除をUndoする場合
				If 崕 >= 0 Then
					If UndoEDeNo >= LastEDe Then
						Beep()
						畭()
						Exit Sub
					End If
				Else
					If LastEDe > MaxEDe Then
						WorkBool = 譽("InsertDe")
						畭()
						Exit Sub
					End If
					If UndoEDeNo > LastEDe Then
						Beep()
						畭()
						Exit Sub
					End If
				End If
				If 崔 AndAlso RunOptionLocalPiece AndAlso 嫂 Then
					譌(UndoEDeNo, UndoEDeOp) '3.1
					堽(UndoEDeNo)
					If 墟(UndoEDeNo) Then
						崕 = UndoEDeNo
					Else
						DerivedOrigin = ""
					End If
				Else
					If 崕 >= 0 Then
						塰(崕)
						If 崕 < De Then 疆(De - 1)
					End If
					塹(UndoEDeNo)
					崕 = 墅(-1)
					堽(UndoEDeNo)
					If 墟(UndoEDeNo) Then
						崕 = UndoEDeNo
					Else
						DerivedOrigin = ""
						元(True) '3.0C
					End If
				End If
				崕 = 墅(-1) '3.0C
			Else
				Beep()
			End If
			UndoEDeOp = 0 '3.0C
			畭()
			跖()
		End If
	End Sub


	''' <summary>
	'''   UNDOワークを確定し, ClrUndoWrk により再利用可能にする。
	''' </summary>
	Friend Sub 烙()
		' Any 塰 result of True aborts with an exception before 塹 and 塢 can run. The second block
		' uses code 54340.
		If 跫() Then
			If 崗 >= 0 Then
				Dim NotPossible As Boolean = 塰(崗)
				If NotPossible Then
					Throw New WorkFrameException("54330,UndoDeHelper") '3.1
				End If
				If 崗 < De Then 疆(De - 1)
			End If
			塹(UndoDeNo)
			崗 = 墹(-1)
			塢() 'UNDOワークを初期化可能にする。
		End If
		If 跣() Then
			If 崕 >= 0 Then
				Dim NotPossible As Boolean = 塰(崕)
				If NotPossible Then
					Throw New WorkFrameException("54340,UndoDeHelper") '3.1
				End If
				If 崕 < De Then 疆(De - 1)
			End If
			塹(UndoEDeNo)
			崕 = 墅(-1)
			塢() 'UNDOワークを初期化可能にする。
		End If
	End Sub


	''' <summary>Deコピーマネージャ</summary>
	Friend Overrides Sub 跪()
		If Mode = 3 Then
			Beep()
			SetCursor(0)
			Exit Sub
		End If
		' Copying needs a row above: De must be above 0 and 墫(De - 1) must be false. Otherwise
		' 譽("CopyDe") is called and the method returns.
		If 跫() Then
			If De = 0 OrElse 墫(De - 1) Then
				WorkBool = 譽("CopyDe")
				Exit Sub
			End If
			畸()
			If 墹(-1) <> 崗 Then 崗 = 墹(-1)
			' The Then branch is empty, so only a negative 崗 triggers the capacity check.
			If 崗 >= 0 Then
			Else
				If LastDe > MaxDe Then '3.0B
					WorkBool = 譽("InsertDe") '3.0C
					畭()
					Exit Sub
				End If
			End If
			If 崔 AndAlso RunOptionLocalPiece AndAlso 嫂 Then
				譏() '3.1
				' This is the first nb index of row De. With BodyPx = 10, BodyV = 4 and De = 2,
				' items 18 to 21 are reset.
				Dim DePx As Integer = BodyPx + BodyV * De
				Dim BV As Integer
				For BV = 0 To BodyV - 1
					Dim CPx As Integer = DePx + BV
					nb(CPx).SetInitialStatusX() '3.0B p
				Next BV
				UndoDeOp = 0
				崗 = -1
				DerivedOrigin = ""
				PxDe = BodyV * De
				PxEDe = EBodyV * De
			Else
				' The local path runs 塹(De) and 塒(De - 1), redisplays the row, then calls 咼 on
				' each item in it.
				If 崗 >= 0 Then
					塰(崗)
					If 崗 < De Then 疆(De - 1)
				End If
				塹(De)
				塒(De - 1)
				堽(De) '行を再表示する。
				Dim DePx As Integer = BodyPx + BodyV * De
				Dim BV As Integer
				For BV = 0 To BodyV - 1
					Dim CPx As Integer = DePx + BV
					nb(CPx).咼() '3.0B d
				Next BV
				UndoDeOp = 0
				崗 = -1
				DerivedOrigin = ""
				PxDe = BodyV * De
				PxEDe = EBodyV * De
				験(True)
			End If
			畭()
			' When the row count has passed its maximum, 跚 is skipped and no message is issued.
			If LastDe > MaxDe Then Exit Sub 'セーフティつき。
			跚()
		End If
		If 跣() Then
			If De = 0 OrElse 墟(De - 1) Then
				WorkBool = 譽("CopyDe")
				Exit Sub
			End If
			畸()
			If 墅(-1) <> 崕 Then 崕 = 墅(-1)
			If 崕 >= 0 Then
			Else
				If LastEDe > MaxEDe Then
					WorkBool = 譽("InsertDe") '3.0C
					畭()
					Exit Sub
				End If
			End If
			If 崔 AndAlso RunOptionLocalPiece AndAlso 嫂 Then
				譏()
				' E rows are addressed through EBodyPx and EBodyV, while PxDe is still derived
				' from BodyV.
				Dim DePx As Integer = EBodyPx + EBodyV * De
				Dim EBV As Integer
				For EBV = 0 To EBodyV - 1
					Dim CPx As Integer = DePx + EBV
					nb(CPx).SetInitialStatusX()
				Next EBV
				UndoEDeOp = 0
				崕 = -1
				DerivedOrigin = ""
				PxDe = BodyV * De
				PxEDe = EBodyV * De
			Else
				If 崕 >= 0 Then
					塰(崕)
					If 崕 < De Then 疆(De - 1)
				End If
				塹(De)
				塒(De - 1)
				堽(De) '行を再表示する。
				Dim DePx As Integer = EBodyPx + EBodyV * De
				Dim EBV As Integer
				For EBV = 0 To EBodyV - 1
					Dim CPx As Integer = DePx + EBV
					nb(CPx).咼()
				Next EBV
				UndoEDeOp = 0
				崕 = -1
				DerivedOrigin = ""
				PxDe = BodyV * De
				PxEDe = EBodyV * De
				元(True) '3.0C
			End If
			畭()
			If LastEDe > MaxEDe Then Exit Sub 'セーフティつき。 Msg不要
			跖()
		End If
		' Runs whichever blocks were entered, but not after an early Exit Sub.
		InitValStatus = 0
	End Sub


	''' <summary>Deコピーの補助処理</summary>
	Friend Sub 烝()
		' Follows the commit pattern of 烙 with the copy sequence (塹, 塒, 堽) in place of the undo
		' one. The exception codes are 54350 and 54360.
		If 跫() Then
			If 崗 >= 0 Then
				Dim NotPossible As Boolean = 塰(崗)
				If NotPossible Then
					Throw New WorkFrameException("54350,CopyDeHelper") '3.1
				End If
				If 崗 < De Then 疆(De - 1)
			End If
			塹(De)
			塒(De - 1)
			堽(De) '行を再表示する。
			塢()
		End If
		If 跣() Then
			If 崕 >= 0 Then
				Dim NotPossible As Boolean = 塰(崕)
				If NotPossible Then
					Throw New WorkFrameException("54360,CopyDeHelper") '3.1
				End If
				If 崕 < De Then 疆(De - 1)
			End If
			塹(De)
			塒(De - 1)
			堽(De) '行を再表示する。
			塢()
		End If
	End Sub

	''' <summary>Deクリアマネージャ</summary>
	Private Sub 献()
		If Mode = 3 Then
			Beep()
			SetCursor(0)
			Exit Sub
		End If
		' Recalculation mode exits silently, with no beep.
		If RecalcMode Then Exit Sub '3.0F
		If 跫() Then
			' 崗 is tested before the resync, so an already non-negative value blocks the clear.
			If 崗 >= 0 Then
				WorkBool = 譽("ClearDe") '既にDeを操作していたら,ClearDeは禁止
				Exit Sub
			End If
			If 墹(-1) <> 崗 Then 崗 = 墹(-1)
			畸()
			If 崗 >= 0 Then
				塰(崗)
				If 崗 < De Then 疆(De - 1)
			End If
			' Records op 1 and row De; 跋 reads these later.
			UndoDeOp = 1
			UndoDeNo = De
			塒(De)
			疇 = True '3.0C
			PxDe = BodyV * De
			PxEDe = EBodyV * De '3.0B
			' A StatusC outside 1 to 5 is accepted only if it equals 嚔. Otherwise
			' WorkFrameException 24 is raised (34 for E rows).
			If nb(Px).StatusC < 1 OrElse nb(Px).StatusC >= 6 Then
				If nb(Px).StatusC <> nb(Px).嚔 Then
					Throw New WorkFrameException("24,StatusF") '3.0B
				End If
			End If
			賚(2, nb(Px).嚔)
			疇 = False
			' Clearing the last row resets 崗 and shrinks LastDe only while it stays above 壞. For
			' example, LastDe = 6, De = 5 and 壞 = 3 gives LastDe = 5, and the cursor then moves
			' with direction 4.
			If De + 1 = LastDe Then
				崗 = -1
				If LastDe > 壞 Then LastDe = LastDe - 1
				CursorDirection = 4 '3.0C
				WorkBool = 癆(Tx)
			ElseIf De < 壞 Then
				崗 = -1
			Else
				崗 = De
			End If
			畭()
			AdjustScrlCount()
		End If
		If 跣() Then
			If 崕 >= 0 Then
				WorkBool = 譽("ClearDe")
				Exit Sub
			End If
			If 墅(-1) <> 崕 Then 崕 = 墅(-1)
			畸()
			If 崕 >= 0 Then
				塰(崕)
				If 崕 < De Then 疆(De - 1)
			End If
			UndoEDeOp = 1
			UndoEDeNo = De
			塒(De)
			疇 = True '3.0C
			PxDe = BodyV * De
			PxEDe = EBodyV * De '3.0B
			If nb(Px).StatusC < 1 OrElse nb(Px).StatusC >= 6 Then
				If nb(Px).StatusC <> nb(Px).嚔 Then
					Throw New WorkFrameException("34,StatusF") '3.0B
				End If
			End If
			賽(2, nb(Px).嚔)
			疇 = False
			If De + 1 = LastEDe Then
				崕 = -1
				If LastEDe > 墺 Then LastEDe = LastEDe - 1
				CursorDirection = 4 '3.0C
				WorkBool = 癆(Tx)
			ElseIf De < 墺 Then
				崕 = -1
			Else
				崕 = De
			End If
			畭()
			AdjustEScrlCount() '3.0B
		End If
		InitValStatus = 0
	End Sub

	''' <summary> FormLocalOrOpのみから呼ばれる </summary>
	''' <param name="Alt"></param>
	''' <param name="Help"></param>
	Private Sub 研(ByVal Alt As Boolean, ByVal Help As Boolean) '3.0B 3.0C
		If Me.Mode = 3 Then Exit Sub
		' Tx must lie in 0 to ControlsC - 1.
		If Tx < 0 OrElse Tx >= ControlsC Then Exit Sub
		Dim WorkControl As ItemBase = nb(Px)

		''-----* クリア処理
		疇 = True '3.0C
		If WorkControl.StatusC < 1 OrElse WorkControl.StatusC >= 6 Then
			If WorkControl.StatusC <> WorkControl.嚔 Then
				Throw New WorkFrameException("10,StatusF") '3.0B
			End If
		End If
		塋(Px, WorkControl.嚔)
		WorkControl.噬 = 0
		WorkControl.Modified = Me.Mode
		' Keeps the value in place before exVal overwrites cuVal, so that 蚫 receives the cleared
		' value with status 8.
		Dim WorkcuVal As Object = WorkControl.cuVal
		WorkControl.cuVal = WorkControl.exVal
		WorkControl.Incoherent = True '3.0H
		WorkControl.嚠(WorkControl.ExStatus) ' 3.0G Pta
		疇 = False
		StatusClear(DriverSuper.STATUSCLEAR_AllClear)
		' 咼 runs only when InitValStatus is 4 or above.
		If InitValStatus >= 4 Then
			WorkControl.咼()
		End If

		''-----* DeのUNDO処理
		Dim EmptyDe As Integer
		' Uses the same ladder as 献 to choose 崗, with an extra case for De = LastDe.
		If 跫() AndAlso 墫(De) Then
			UndoDeOp = 0
			If De + 1 = LastDe Then
				崗 = -1
				If LastDe > 壞 Then LastDe = LastDe - 1
			ElseIf De = LastDe Then
				崗 = -1
			ElseIf De < 壞 Then
				崗 = -1
			Else
				崗 = De
			End If
			' When 鑄 is set and 墹(De) finds a row before De, that row is processed and 崗 shifts
			' down by one (EmptyDe = 2, 崗 = 4 gives 3). The method then returns, skipping the E
			' block and 蚫.
			If 鑄 Then
				EmptyDe = 墹(De)
				If EmptyDe >= 0 Then
					塰(EmptyDe)
					If EmptyDe < De Then
						CursorDirection = 4
						WorkBool = 癆(Tx)
						If 崗 > EmptyDe Then 崗 = 崗 - 1
						AdjustScrlCount()
						Exit Sub
					End If
				End If
			End If
			AdjustScrlCount()
		End If

		''-----* 一覧De のUNDO処理
		If 跣() AndAlso 墟(De) Then
			UndoEDeOp = 0
			If De + 1 = LastEDe Then
				崕 = -1
				If LastEDe > 墺 Then LastEDe = LastEDe - 1
			ElseIf De = LastEDe Then
				崕 = -1
			ElseIf De < 墺 Then
				崕 = -1
			Else
				崕 = De
			End If
			If 鑄 Then
				EmptyDe = 墅(De)
				If EmptyDe >= 0 Then
					塰(EmptyDe)
					If EmptyDe < De Then
						CursorDirection = 4
						WorkBool = 癆(Tx)
						If 崕 > EmptyDe Then 崕 = 崕 - 1
						AdjustEScrlCount()
						Exit Sub
					End If
				End If
			End If
			AdjustEScrlCount()
		End If

		' Help calls skip 蚫, so the clear is not reported.
		If Help Then Exit Sub
		If LaterUpdateNoSet Then
			蚫(WorkcuVal, 8, Alt, False) '3.0E
		Else
			蚫(WorkcuVal, 8, Alt, True) '3.0E
		End If
	End Sub

	''' <summary>項目の入力値を直前の値に戻す</summary>
	Private Sub 硯()
		Dim UndoVal As Object
		Dim UndoStatus As Short
		Dim RestVal As Object
		Dim RestStatus As Short
		Dim WorkControl As ItemBase = nb(Px)
		' For StatusC of 2 or below, the values restored are cuVal and 嚔, and exVal and ExStatus
		' are kept. Otherwise the roles swap, and the method stops when ExStatus is 0.
		If WorkControl.StatusC <= 2 Then
			UndoVal = WorkControl.cuVal
			UndoStatus = WorkControl.嚔
			RestVal = WorkControl.exVal
			RestStatus = WorkControl.ExStatus
		Else
			UndoVal = WorkControl.exVal
			UndoStatus = WorkControl.ExStatus
			If UndoStatus = 0 Then Exit Sub
			RestVal = WorkControl.cuVal
			RestStatus = WorkControl.嚔
		End If
		' A target status of 8 goes through the full clear in 研.
		If UndoStatus = 8 Then
			研(False, False)
		Else
			疇 = True
			WorkControl.TpStr = WorkControl.蹂(UndoVal)
			煥(WorkControl, True)
			WorkControl.NotifyStatusChanged()
			疇 = False
			StatusClear(DriverSuper.STATUSCLEAR_AllClear)
			PxDe = BodyV * De
			PxEDe = EBodyV * De
			If LaterUpdateNoSet Then
				蚫(UndoVal, UndoStatus, False, False)
			Else
				蚫(UndoVal, UndoStatus, False, True)
			End If
		End If
		' Written after either path; 喙 is set to -1.
		WorkControl.exVal = RestVal
		WorkControl.喙 = -1
		WorkControl.ExStatus = RestStatus
		SetCursor(0)
	End Sub

	''' <summary>前行の同じ項目の値を複写する</summary>
	Private Sub 絹()
		If Mode = 3 Then
			Beep()
			SetCursor(0)
			Exit Sub
		End If
		If 跫() Then
			' Copies from nb(Px - BodyV), which is the same item one row up.
			If De = 0 OrElse 墫(De - 1) Then
				WorkBool = 譽("CopyItemManager")
				Exit Sub
			End If
			Dim ToItem As ItemBase = nb(Px)
			Dim FromItem As ItemBase = nb(Px - BodyV)
			' The source needs StatusC of 6 or more, and the target must pass both 啖 and 啜;
			' otherwise it beeps.
			If FromItem.StatusC >= 6 AndAlso ToItem.啖() AndAlso ToItem.啜() Then
				疇 = True
				ToItem.TpStr = FromItem.TpStr
				ToItem.喀()
				' After 喀, the target must still report Px as CpPx, or exception 72804 is raised.
				If ToItem.CpPx <> Px Then
					Throw New WorkFrameException("72804,CopyItemManager")
				End If
				煥(ToItem, True)
				' List items and TypeA 73 also call 廂 with ListSources(1).
				If ToItem.IsListItem() OrElse ToItem.TypeA = 73 Then
					廂(Tx, ListSources(1))
				End If
				疇 = False
				ToItem.咼()
			Else
				Beep()
			End If
		End If
		If 跣() Then
			' The E-row guard rejects De = 0, or De = 1 when 墟(0) is true. Other rows do not check
			' 墟(De - 1).
			If De = 0 OrElse (De = 1 AndAlso 墟(0)) Then
				WorkBool = 譽("CopyItemManager")
			Else
				Dim ToItem As ItemBase = nb(Px)
				Dim FromItem As ItemBase = nb(Px - EBodyV)
				If FromItem.StatusC >= 6 AndAlso ToItem.啖() AndAlso ToItem.啜() Then
					疇 = True
					ToItem.TpStr = FromItem.TpStr
					ToItem.喀()
					If ToItem.CpPx <> Px Then
						Throw New WorkFrameException("72805,CopyItemManager")
					End If
					煥(ToItem, True)
					If ToItem.IsListItem() OrElse ToItem.TypeA = 73 Then
						廂(Tx, ListSources(1))
					End If
					疇 = False
					ToItem.咼()
				Else
					Beep()
				End If
			End If
		End If
	End Sub

	''' <summary>次のグループの項目にフォーカスを移す</summary>
	''' <returns>移した場合 -1, それ以外はグループ末尾のTx</returns>
	Private Function 県(ByVal StartTx As Integer) As Integer
		Dim EndTx As Integer
		Dim ResultTx As Integer
		Dim WkTx As Integer = StartTx
		' Sets the scan range. Header items scan to ControlsC and return StartTx. For a body item
		' with BodyTx = 20, BodyN = 5 and WkTx = 27, the row is 1, EndTx is 30 and ResultTx is 29.
		If WkTx < BodyTx Then
			EndTx = ControlsC
			ResultTx = StartTx
		ElseIf BodyN > 0 AndAlso WkTx < EBodyTx Then
			EndTx = BodyTx + ((WkTx - BodyTx) \ BodyN + 1) * BodyN
			ResultTx = EndTx - 1
			' When the row is at or past LastDe, the scan moves to the E-body start and runs to
			' ControlsC.
			If (WkTx - BodyTx) \ BodyN >= LastDe Then
				WkTx = EBodyTx
				EndTx = ControlsC
			End If
		ElseIf EBodyN > 0 AndAlso WkTx < TailTx Then
			EndTx = EBodyTx + ((WkTx - EBodyTx) \ EBodyN + 1) * EBodyN
			ResultTx = EndTx - 1
			If (WkTx - EBodyTx) \ EBodyN >= LastEDe Then
				WkTx = TailTx
				EndTx = ControlsC
			End If
		Else
			EndTx = ControlsC
			ResultTx = StartTx
		End If
		' BaseLevel comes from the item where the scan starts.
		Dim WkPx As Integer = 鑷(WkTx)
		Dim BaseLevel As Integer = nb(WkPx).噫
		For WkTx = WkTx + 1 To EndTx - 1
			WkPx = 鑷(WkTx)
			Dim WkItem As ItemBase = nb(WkPx)
			Select Case WkItem.TypeA
				' Accepts the first later item of these types that passes 啅 and 啜 and has a 噫
				' above BaseLevel. It is focused and -1 is returned.
				Case 67, 73, 75, 86
					If WkItem.啅() AndAlso WkItem.啜() AndAlso WkItem.噫 > BaseLevel Then
						FocusTx(WkTx)
						Return -1
					End If
			End Select
		Next
		Return ResultTx
	End Function

	''' <summary>前のグループの項目にフォーカスを移す</summary>
	''' <returns>移した場合 -1, それ以外はグループ先頭のTx</returns>
	Private Function 肩(ByVal StartTx As Integer) As Integer
		Dim TopTx As Integer
		Dim WkTx As Integer = StartTx
		' In the tail, the tail group is tried first; then WkTx steps back into the last E-body
		' Tx.
		If TailN > 0 AndAlso WkTx >= TailTx Then
			If FocusUpperGroup(WkTx, TailTx) Then Return -1
			WkTx = TailTx - 1
		End If
		If EBodyN > 0 AndAlso WkTx >= EBodyTx AndAlso WkTx < TailTx Then
			' This is the first Tx of the current row. For example, EBodyTx = 40, EBodyN = 6 and
			' WkTx = 51 gives TopTx = 46.
			TopTx = EBodyTx + ((WkTx - EBodyTx) \ EBodyN) * EBodyN
			If FocusUpperGroup(WkTx, TopTx) Then Return -1
			Return TopTx
		ElseIf BodyN > 0 AndAlso WkTx >= BodyTx AndAlso WkTx < EBodyTx Then
			TopTx = BodyTx + ((WkTx - BodyTx) \ BodyN) * BodyN
			If FocusUpperGroup(WkTx, TopTx) Then Return -1
			Return TopTx
		ElseIf WkTx < BodyTx AndAlso FocusUpperGroup(WkTx, 0) Then
			Return -1
		End If
		' Returned when no focus moved and no body range matched.
		Return StartTx
	End Function

	Private Function FocusUpperGroup(ByVal StartTx As Integer, ByVal TopTx As Integer) As Boolean
		Dim WkTx As Integer = StartTx
		Dim WkPx As Integer = 鑷(WkTx)
		Dim BaseLevel As Integer = nb(WkPx).噫
		' If the preceding item has a lower 噫, BaseLevel drops to that level and the scan begins
		' one Tx earlier.
		If WkPx > 0 AndAlso nb(WkPx - 1).噫 < BaseLevel Then
			BaseLevel = nb(WkPx - 1).噫
			WkTx = WkTx - 1
		End If
		' Scans backward to TopTx. An eligible item is focused when the nb item before it has 噫
		' below BaseLevel, or when its index is 0 or less.
		For WkTx = WkTx To TopTx Step -1
			Dim IsTop As Boolean = False
			WkPx = 鑷(WkTx)
			Dim WkItem As ItemBase = nb(WkPx)
			Select Case WkItem.TypeA
				Case 67, 73, 75, 86
					If WkPx <= 0 Then
						If WkItem.啅() AndAlso WkItem.啜() Then
							FocusTx(WkTx)
							Return True
						End If
						IsTop = True
					ElseIf nb(WkPx - 1).噫 < BaseLevel AndAlso WkItem.啅() AndAlso WkItem.啜() Then
						FocusTx(WkTx)
						Return True
					End If
			End Select
			' An item of these types at index 0 or less that cannot take focus ends the scan.
			If IsTop Then Exit For
		Next
		Return False
	End Function

	''' <summary>SListManagerCom</summary>
	Private Sub 謙()
		' Runs only when the 祕 lookup for this item's Qx yields "S".
		If DOPL.祕(z4, GetQxFromPx(Px)) = "S"c Then
			SListCanceled = False
			sListCom = Nothing
			SListPx = Me.Px
			' Suppressed only while 銖 and ReformatValue run.
			NeglectLostFocusCheck = True

			Dim WorkObject As Object = 銖() '3.0E
			WorkObject = ReformatValue(SListPx, WorkObject) '3.0E
			NeglectLostFocusCheck = False
			CursorDirection = 1 '3.0C
			癶 = False
			' A cancelled or Nothing result instead sets 發 to 0 and 癲 to Tx.
			If Not SListCanceled AndAlso Not WorkObject Is Nothing Then '3.0C
				SListCanceled = False
				sListCom = Nothing
				發 = 9 '3.1
				SListPx = -1
				sListNow = True '3.0C
				If Me.Mode <> 3 Then
					Dim aTempItem As ItemBase = nb(Px)
					'----* Object を Valueに変換する
					If TypeOf WorkObject Is String Then
						aTempItem.TpStr = CType(WorkObject, String)
					ElseIf TypeOf WorkObject Is WrpDecimal Then '3.0G
						aTempItem.TpStr = CType(WorkObject, WrpDecimal).toString() '3.0
					ElseIf TypeOf WorkObject Is WrpInteger Then '3.0G
						aTempItem.TpStr = DOPL.誥(CType(WorkObject, WrpInteger).intValue()) '3.0
					ElseIf TypeOf WorkObject Is WrpBoolean Then '3.0G
						aTempItem.TpStr = DOPL.誥(CType(WorkObject, WrpBoolean).booleanValue()) '3.0
					Else
						Dim SysTypeName As String = WorkObject.GetType.ToString()
						Select Case SysTypeName
							Case "System.Decimal"
								aTempItem.TpStr = DirectCast(WorkObject, Decimal).ToString() '3.0
							Case "System.Int32"
								aTempItem.TpStr = DOPL.誥(DirectCast(WorkObject, Integer)) '3.0
							Case "System.Boolean"
								aTempItem.TpStr = DOPL.誥(DirectCast(WorkObject, Boolean)) '3.0
							Case Else
								Throw New WorkFrameException("31790,SListManager") '3.0A 3.1 Code
						End Select
					End If
					aTempItem.嚴 = 2
					If 鍼 Then aTempItem.圀 = True '3.0E

					' 疇 is restored to its earlier value rather than set to False, so an outer
					' setting survives.
					Dim PreNowControlClear As Boolean = 疇
					疇 = True
					贏(Tx, aTempItem)
					疇 = PreNowControlClear
					aTempItem.喀()
					焙()
					Dim VarObject As Object = aTempItem.踵(潼(Tx)) '3.0G
					aTempItem.咆 = aTempItem.咐 '3.0E

					' When 錻 is set, the third argument of 豢 follows AutoEnter = 1; otherwise it
					' is True.
					If 錻 Then
						If aTempItem.AutoEnter = 1 Then '3.0E
							豢(Px, VarObject, True)
						Else
							豢(Px, VarObject, False)
						End If
					Else
						豢(Px, VarObject, True)
					End If
					If 鍼 Then aTempItem.圀 = False '3.0E
				End If
			Else
				發 = 0
				癲 = Tx '3.0B
			End If
		Else
			' 3.0D S以外
			If TypeOf 闌(Tx) Is System.Windows.Forms.ComboBox Then
			Else
				' Beeps unless the control at Tx is a ComboBox.
				Beep()
			End If
		End If
	End Sub


	''' <summary>Deの消去</summary>
	''' <returns> 3.0G INTGeneralORSubReturn </returns>
	Private Function 賢() As Integer
		' Below mode 3 the method beeps and returns 1. It returns 0 when 譽("DeleteCm") is true.
		If Mode >= 3 Then
			If 譽("DeleteCm") Then Return 0
			Dim WkInt As Integer
			' Character 11 of za selects the handler. "C" with RunOptionLocalPiece uses 謖(600) and
			' 峅, and "L" calls gi(). An exception, or any other type, yields 0, which returns 1.
			Dim EntryType As Char = DOPL.祕(za, 11) '3.1
			''start 1.1.6A
			If RunOptionLocalPiece AndAlso EntryType = "C"c Then
				謖(600) '3.1
				WkInt = 峅
			ElseIf EntryType = "L"c Then
				Try
					nz(112)
					WkInt = gi() '3.1
				Catch Exp As System.Exception
					k1(112, Exp)
					WkInt = 0 '3.0G
				End Try
				畴(112)
			Else
				WkInt = 0 '3.0G
			End If
			''end 1.1.6A
			If WkInt = 0 Then Return 1
			PxDe = BodyV * De '3.0A
			PxEDe = EBodyV * De '3.0A
			If ClctImagLink Then '3.0D
				遣()
			End If
			' Dispatches on the code: 1 to 軒, 2 to 幻 for AppType U or EU and 蛔 otherwise, 3 to 蛔,
			' 4 to 幻, and anything else to 鍵.
			If WkInt = 1 Then
				Return 軒(Mode, False, False) '3.0G
			ElseIf WkInt = 2 Then
				If AppType.Equals("U") OrElse AppType.Equals("EU") Then Return 幻(False) Else Return 蛔(Mode, -1, False) '3.0G
			ElseIf WkInt = 3 Then
				Return 蛔(Mode, -1, False) '3.0G
			ElseIf WkInt = 4 Then
				Return 幻(False) '3.0G
			Else
				Return 鍵(Mode, False)
			End If
		Else
			Beep() '3.0.63 3.0G
			Return 1 '3.0G
		End If
	End Function


	''' <summary>選択マネージャ</summary>
	Private Function 軒(ByVal NewMode As Integer, ByVal SelectC As Boolean, ByVal Confirm As Boolean) As Integer
		Dim WkInt As Integer
		Dim EntryType As Char
		Dim Rtn As Integer
		If Mode = 2 Then Return 0
		' Asks for confirmation only when Confirm is set, InitValStatus differs from Mode and 寶 is
		' 0.
		If Confirm AndAlso InitValStatus <> Mode AndAlso 寶 = 0 AndAlso 譽("SelectCm") Then Return 0
		EntryType = DOPL.祕(za, 2)
		If RunOptionLocalPiece AndAlso EntryType = "C"c Then
			謖(1700)
			WkInt = 峅
		ElseIf EntryType = "L"c Then
			疂 = 疔
			Try
				nz(103)
				WkInt = gu()
			Catch Exp As System.Exception
				k1(103, Exp)
				WkInt = 2
			End Try
			疉(103)
		Else
			WkInt = 2
		End If
		' Failures here are passed to DOPL.碪 instead of propagating.
		If Not SilentBatch Then
			Try
				DOPL.誄(DOPL.繚(myForm))
			Catch Exp As System.Exception
				DOPL.碪(Exp.ToString)
			End Try
		End If
		' Code 1 sets 寶 to 2, switches to mode 2 and calls 跂. Codes 2 to 4 pick between 蛬 and 蛔.
		' Code 15 calls 鍵 with AppendC True. Other codes call 鍵, forcing Mode to 2 first when 炙 is
		' set and both modes are 1.
		If WkInt = 0 Then
			Rtn = 0
		ElseIf WkInt = 1 Then
			寶 = 2
			SetMode(2)
			If 孀 AndAlso 痞 Then
				跂(SelectC, False)
			Else
				跂(False, False)
			End If
			Rtn = 1
		ElseIf WkInt = 2 Then
			If AppType.Equals("U") OrElse AppType.Equals("EU") Then
				Rtn = 蛬(NewMode, 0, False)
			Else
				Rtn = 蛔(NewMode, 0, False)
			End If
		ElseIf WkInt = 3 Then
			Rtn = 蛔(NewMode, 0, False)
		ElseIf WkInt = 4 Then
			Rtn = 蛬(NewMode, 0, False)
		ElseIf WkInt = 15 Then
			Rtn = 鍵(NewMode, True)
		ElseIf 炙 AndAlso NewMode = 1 AndAlso Mode = 1 Then
			Mode = 2
			Rtn = 鍵(NewMode, False)
		Else
			Rtn = 鍵(NewMode, False)
		End If
		瀉()
		寶 = 0
		' 寶 has already been reset; 濱 runs only if the final Mode is 2.
		kj()
		If Mode = 2 Then 濱()
		Return Rtn
	End Function


	Private Sub 遣()
		' Two settings are read: character 10 of zb and character 14 of za.
		Dim LocCursor As Char = DOPL.祕(zb, 10) '3.0D
		Dim ReturnCodes As Char = DOPL.祕(za, 14) '3.0D
		If LocCursor = "L"c OrElse LocCursor = "M"c Then
			疂 = 疔
			Try
				疥(11)
				iy() '3.1
			Catch Exp As System.Exception
				k1(11, Exp)
			End Try
			疉(11)
		End If
		' With RunOptionLocalPiece, 謖(1900) is sent when either character is "C" or LocCursor is
		' "M"; other combinations jump past it.
		If RunOptionLocalPiece Then
			If ReturnCodes = "C"c OrElse LocCursor = "C"c Then
			ElseIf LocCursor = "M"c Then
			Else
				GoTo NoSendEventForC
			End If
			謖(1900) '3.1
		End If
NoSendEventForC:
		' "L" stores the gw() result, or False on an exception. "C" leaves WorkBool untouched, and
		' any other value sets it True.
		If ReturnCodes = "L"c Then
			疂 = 疔
			Try
				nz(115)
				WorkBool = gw() '3.1
			Catch Exp As System.Exception
				k1(115, Exp)
				WorkBool = False
			End Try
			疉(115)
		ElseIf ReturnCodes = "C"c Then
		Else
			WorkBool = True
		End If
	End Sub

	''' <summary>Appendマネージャ Modeに依らず使用可能</summary>
	''' <param name="NewMode">Appendしない場合に設定する Mode</param>
	''' <param name="AppendC">True: 再Appendのとき</param>
	''' <returns> 1 = FinishAppend </returns>
	Private Function 鍵(ByVal NewMode As Integer, ByVal AppendC As Boolean) As Integer
		''-----* Append 先行処理
		Dim AppendMode As Boolean
		Dim WkInt As Integer
		' Mode 1 without AppendC or 孀 returns 0 at once. Mode 4 may instead stop at the
		' 譽("AppendC") confirmation.
		If Mode = 1 AndAlso Not AppendC AndAlso Not 孀 Then
			Return 0
		ElseIf Mode = 4 AndAlso InitValStatus <> Mode AndAlso 寶 = 0 AndAlso 譽("AppendC") Then
			myForm.Activate()
			Return 0
		End If
		寶 = 1
		If Not SilentBatch Then '3.0H 3.0J
			Try
				DOPL.誄(DOPL.繚(myForm)) '3.0J
			Catch Exp As System.Exception
				DOPL.碪(Exp.ToString) '3.0J
			End Try
		End If
		If Mode <> 1 OrElse 孀 OrElse AppendC Then
			Dim EntryType As Char = DOPL.祕(za, 5) '3.1
			' On the event path, 岼 gives AppendMode and 崋 gives the outcome.
			If RunOptionLocalPiece AndAlso EntryType = "C"c Then
				謚(200, AppendC) '3.1
				AppendMode = 岼
				' Requires 崋 = 106 unless AppendMode and I_TransitCntSaver both hold without
				' AppendC and neither za nor zb has "L" at position 13. That case jumps to
				' CheckIntBR.
				If AppendMode AndAlso I_TransitCntSaver Then
					If AppendC Then GoTo NoCheckReturnCodesOrTypeX
				Else
					GoTo NoCheckReturnCodesOrTypeX
				End If
				If DOPL.祕(za, 13) <> "L"c _
							 AndAlso DOPL.祕(zb, 13) <> "L"c Then
					GoTo CheckIntBR
				End If
NoCheckReturnCodesOrTypeX:
				If 崋 = 106 Then
				Else
					Throw New WorkFrameException("18810,AppendChkManager") '3.0G
				End If
				GoTo CheckIntBRContinuing
CheckIntBR:
				' Code 214 finishes the append: it needs Mode 1 (else 18840), clears both row sets
				' and returns 1. Any other code raises 18820.
				If 崋 = 214 Then
					If Mode <> 1 Then
						Throw New WorkFrameException("18840,AppendChkManager") '3.0
					End If
					''-----* 各 De の Clear 処理
					If BodyV > 0 Then
						疇 = True '3.0C
						赱(True, True)
						疇 = False '3.0C
					End If
					If EBodyV > 0 Then
						疇 = True '3.0C
						赳(True, True) '3.0C
						疇 = False '3.0C
					End If
					瀉()
					寶 = 0
					kj()
					If Mode = 1 Then 濱()
					myForm.Activate()
					Return 1
				Else
					Throw New WorkFrameException("18820,AppendChkManager") '3.0
				End If
CheckIntBRContinuing:
			ElseIf EntryType = "L"c Then
				AppendMode = CallAlterCheck()
			Else
				AppendMode = True '3.0C
			End If
		Else
			AppendMode = True '3.0C
		End If
		myForm.Activate()
		' An append switches to mode 1. A re-append returns the result of 弦; a first append calls
		' 跂 and returns 1. Otherwise the method switches to NewMode and returns 0.
		If AppendMode Then
			SetMode(1) '3.0C
			If AppendC Then '3.0C
				WkInt = 弦() '3.0C
				娚() '3.0C
			Else
				跂(False, False)
				WkInt = 1 '3.0G
			End If
		Else
			SetMode(NewMode) '3.0C
			WkInt = 0 '3.0G
		End If
		瀉()
		寶 = 0
		kj() '3.1
		If Mode = 1 Then 濱()
		Return WkInt
	End Function

End Class
