' Turns an operation index into form actions and commits entered data according to the current
' Mode. mv dispatches indexes 1 to 50 to cursor moves, section and scalar edits, printing,
' clearing and closing, and hands commits to mw. mw takes a per-mode return code from a local
' piece, a remote call or a default, and maps it to indicate, shift or cancel routines; mode 3
' goes to FunctionMWModeC13. DoIndicate moves to mode 3 through the shared InternalInsert field
' and sets it back to 0 on its normal exits. The routines share Mode, the cursor indexes Tx and
' Px, CommitDone, ServerCheck and InternalInsert, and most entry points call Call0u once, guarded
' by Call0Ed, before acting.
Option Strict Off
Option Explicit On

Partial Public MustInherit Class FormLocalOrOp
	Inherits FormPlatform
#Region "Dim"
#End Region
#Region "FunctionA"
	''' <summary>
	''' Returns the chosen handler's status. Most branches return 0, section edits that ran return
	''' 1, and commit-like branches pass on the value of mw or a Do routine. Every index from 1 to
	''' 50 has a branch, and any other index throws WorkFrameException.
	''' </summary>
	Protected Overrides Function mv(ByVal OpKeyIndex As Integer) As Integer
		Dim ctl As Control
		Dim ct As TextBoxBase
		Dim Status As Integer
		Select Case OpKeyIndex
			Case 1
				If Not Call0Ed Then
					Call0u()
				End If
				' In mode 1 this key beeps and is refused until CommitDone is set. Otherwise it
				' shifts out of the current mode with a False flag.
				If Mode = 1 And Not CommitDone Then
					Beep()
					Return 0
				Else
					Return DoShiftM(Mode, (0 <> 0))
				End If
			Case 2	' Cancel
				' Cancel beeps when nothing was modified and the form is still in the mode
				' recorded in InitValStatus. A True result from 嶂("Cancel") also abandons the
				' cancel with 0.
				If (Not ItemModified) And InitValStatus = Mode Then
					Beep()
					Return 0
				ElseIf 嶂("Cancel") Then
					Return 0
				Else
					If Not Call0Ed Then
						Call0u()
					End If
					' Modes 1 and 2 both cancel through DoCancel01, but only mode 1 also clears
					' all status. Mode 4 takes its status from DoCancel12, and any other mode
					' reports 1.
					If Mode = 1 Then
						DoCancel01((0 <> 0), (0 <> 0))
						StatusClear(DriverSuper.STATUSCLEAR_AllClear)
						Status = 1
					ElseIf Mode = 2 Then
						DoCancel01((0 <> 0), (0 <> 0))
						Status = 1
					ElseIf Mode = 4 Then
						Status = DoCancel12()
					Else
						Status = 1
					End If
					Return Status
				End If
			Case 3
				' The closing branches (3, 16, 21, 40, 41) differ only in the CloseCode stored
				' before 鑰(Nothing) is called, so the code must be set first.
				CloseCode = 39
				鑰(Nothing)
				Return 0
			Case 4
				' Tx is checked against two adjacent ranges: [BodyTx, EBodyTx) for the body and
				' [EBodyTx, TailTx) for the extended body. The row is the offset, integer-divided
				' by the controls per row, plus the top row. Example: BodyTx 10, BodyN 5, Tx 22
				' and TopDe 3 give 12 \ 5 + 3 = 5, which is accepted only when 5 < LastDe.
				If Tx >= BodyTx And Tx < EBodyTx Then
					If (Tx - BodyTx) \ BodyN + TopDe < LastDe Then
						' A locked line gives no beep; the branch falls through to return 0.
						If Not IsBodyLineLocked(De) Then
							DoLocalItemTF()
							Return 1
						End If
					End If
				ElseIf Tx >= EBodyTx And Tx < TailTx Then
					If (Tx - EBodyTx) \ EBodyN + TopEDe < LastEDe Then
						If Not IsEBodyLineLocked(De) Then
							DoLocalItemTF()
							Return 1
						End If
					End If
				Else
					Beep()
				End If
				Return 0
			Case 5
				If Not Call0Ed Then
					Call0u()
				End If
				SingleItemInitialBack((0 <> 0), (0 <> 0))
				Return 0
			Case 6
				ctl = GetFocusV(myForm)
				If (TypeOf ctl Is TextBoxBase) Then
					ct = ctl
					' Blank or whitespace-only text prints nothing and skips the line redisplay.
					If getText(ct) IsNot Nothing AndAlso getText(ct).Trim.Length <> 0 Then
						Try
							If CommitDone Then
								' After commit, a caret at 0 or 1 prints with PrintL and any later
								' caret with PrintI; before commit PrintI is always used. Errors
								' are only reported through ErrMessage, so the redisplay below
								' still runs.
								If getSelectionStart(ct) <= 1 Then	' 先頭にカーソル
									DOPL.PrintL(ct)
								Else
									DOPL.PrintI(ct)
								End If
							Else
								DOPL.PrintI(ct)
							End If
						Catch e As Exception
							DOPL.ErrMessage(e.ToString)
						End Try
						' Both indexes must be non-negative because they index BodyItem and
						' EBodyItem.
						If Px >= 0 And Tx >= 0 Then
							OneLineDisplay(BodyItem(Px), EBodyItem(Tx))
						End If
					End If
				End If
				Return 0
			Case 7
				If Not Call0Ed Then
					Call0u()
				End If
				If Tx >= BodyTx And Tx < EBodyTx Then
					' Adding and deleting sections also accept a row equal to LastDe. The local
					' item, scalar delete, scalar insert and modify branches use a strict <.
					If (Tx - BodyTx) \ BodyN + TopDe <= LastDe Then
						DoModifyAddSection()
						SetCursor(0)
						Return 1
					End If
				ElseIf Tx >= EBodyTx And Tx < TailTx Then
					If (Tx - EBodyTx) \ EBodyN + TopEDe <= LastEDe Then
						DoModifyAddSection()
						SetCursor(0)
						Return 1
					End If
				Else
					Beep()
				End If
				Return 0
			Case 8
				If Tx >= BodyTx And Tx < EBodyTx Then
					If (Tx - BodyTx) \ BodyN + TopDe <= LastDe Then
						DoDeleteSection()
						If Px >= 0 And Tx >= 0 Then
							OneLineDisplay(BodyItem(Px), EBodyItem(Tx))
						End If
						Return 1
					End If
				ElseIf Tx >= EBodyTx And Tx < TailTx Then
					If (Tx - EBodyTx) \ EBodyN + TopEDe <= LastEDe Then
						DoDeleteSection()
						If Px >= 0 And Tx >= 0 Then
							OneLineDisplay(BodyItem(Px), EBodyItem(Tx))
						End If
						Return 1
					End If
				Else
					Beep()
				End If
				Return 0
			Case 9
				kq()
				Return 0
			Case 10
				If Not Call0Ed Then
					Call0u()
				End If
				ctl = GetFocusV(myForm)
				If (TypeOf ctl Is TextBoxBase) Then
					ct = ctl
					' Editing goes ahead only when the current item accepts input in this mode and
					' its block matches ActiveBlockNo.
					With BodyItem(Px)
						If .IsInputOk(Mode) AndAlso FormSuper.BlockMatch(.BlockNo, ActiveBlockNo) Then
							Try
								If CommitDone Then
									DOPL.PrintL(ct)
									SingleItemInitialBack((0 <> 0), (0 <> 0))
								Else
									' Before commit, the text is rebuilt from GetLeftV up to the
									' display start and GetRightV from the display start plus the
									' caret plus one. A caret at 0 changes nothing, and a blank
									' result is followed by SingleItemInitialBack.
									Dim p As Integer = getSelectionStart(ct)
									If p > 0 Then
										DOPL.PrintI(ct)
										setText(ct, DOPL.GetLeftV(getText(ct), getDisplayStartPosition(ct)) & DOPL.GetRightV(getText(ct), getDisplayStartPosition(ct) + p + 1))
										If getText(ct) Is Nothing OrElse getText(ct).Trim.Length = 0 Then
											SingleItemInitialBack((0 <> 0), (0 <> 0))
										End If
									End If
								End If
							Catch e As Exception
								DOPL.ErrMessage(e.ToString)
							End Try
						End If
					End With
				End If
				SetCursor(0)
				Return 0
			Case 11
				kq()
				Return 0
			Case 12
				If Not Call0Ed Then
					Call0u()
				End If
				' Adding a scalar is refused with a beep below mode 4.
				If Mode < 4 Then
					Beep()
					Return 0
				Else
					Return DoModifyAddScalar()
				End If
			Case 13
				If Not Call0Ed Then
					Call0u()
				End If
				If Tx >= BodyTx And Tx < EBodyTx Then
					If (Tx - BodyTx) \ BodyN + TopDe < LastDe Then
						DoDeleteScalar()
					End If
				ElseIf Tx >= EBodyTx And Tx < TailTx Then
					If (Tx - EBodyTx) \ EBodyN + TopEDe < LastEDe Then
						DoDeleteScalar()
					End If
				Else
					Beep()
				End If
				Return 0
			Case 14
				If Not Call0Ed Then
					Call0u()
				End If
				If Tx >= BodyTx And Tx < EBodyTx Then
					If (Tx - BodyTx) \ BodyN + TopDe < LastDe Then
						DoInsertScalar()
					End If
				ElseIf Tx >= EBodyTx And Tx < TailTx Then
					If (Tx - EBodyTx) \ EBodyN + TopEDe < LastEDe Then
						DoInsertScalar()
					End If
				Else
					Beep()
				End If
				Return 0
			Case 15
				kq()
				Return 0
			Case 16
				CloseCode = 1
				鑰(Nothing)
				Return 0
			Case 17
				If Px >= 0 And Tx >= 0 Then
					Dim itm As ItemBase = BodyItem(Px)
					If itm.IsClearable() AndAlso Not itm.IsLocked Then
						' Events stay suppressed while the value and back colour are rewritten,
						' and are turned back on before AfterClear runs.
						SuppressEvents = (1 <> 0)
						' The text left of the cursor is kept, and the rest is replaced by spaces
						' of equal display width, so the field keeps its width. For example, if
						' the part after the cursor is 4 wide, the result is the left part
						' followed by 4 spaces.
						itm.TpStr = DOPL.GetLeftV(itm.TpStr, GetCursorPos(Tx)) & DOPL.SpaceV(" "c, FormSuper.LenWid(DOPL.GetRightV(itm.TpStr, GetCursorPos(Tx) + 1)))
						itm.StatusC = 1
						' The item's CpPx must equal Px; a mismatch throws before any value is
						' stored.
						If itm.CpPx <> Px Then
							Throw New WorkFrameException("72802,mv")
						End If
						SetItemValue(Px, itm.TpStr, itm.TypeA, (1 <> 0))
						SetBackColorAt(Tx, ColorSet(1))
						SuppressEvents = (0 <> 0)
						itm.AfterClear()
					End If
				End If
				' Mode 3 leaves the cursor where it is; other modes move to the next field, as
				' branch 30 does.
				If Mode <> 3 Then
					CursorDirection = 1
					SkipFlag = (0 <> 0)
					WorkBool = MoveCursorNext(Tx)
				End If
				Return 0
			Case 18
				' Branch 18 commits through mw. When the character at Ba position 21 is 'L', it
				' then calls ki repeatedly while gd returns True, with Operable false throughout.
				' The status is mw's unless ki ran, in which case it is the last ki result;
				' Operable is set True afterwards in every case.
				Status = mw()
				Executing = (0 <> 0)
				If DOPL.GetOperationV(Ba, 21) = "L"c Then
					Dim Ecode As Integer = 122
					Try
						' The same Ecode goes to RemoteMwS, to k1 on failure, and to
						' ExitProcessing, which runs whether or not the call threw.
						RemoteMwS(Ecode)
						Operable = (0 <> 0)
						While gd()
							Status = ki()
						End While
					Catch e As Exception
						k1(Ecode, e)
					End Try
					ExitProcessing(Ecode)
				End If
				Operable = (1 <> 0)
				Return Status
			Case 19
				myForm.Hide()
				Return 0
			Case 20
				If Not Call0Ed Then
					Call0u()
				End If
				' The previous, next, back and last indication shifts (20, 27, 29, 34) require
				' mode 3 or higher.
				If Mode >= 3 Then
					Return DoIndicateShiftPrev((1 <> 0))
				Else
					Beep()
					Return 0
				End If
			Case 21
				CloseCode = 19
				鑰(Nothing)
				Return 0
			Case 22	' Hardcopy
				If 嶂("Hardcopy") Then
					Return 0
				Else
					Try
						DOPL.StartDoWriteU()
						myForm.Cursor = Cursors.WaitCursor
						DoHardcopy()
					Catch e As Exception
						DOPL.ErrMessage(e.ToString)
					Finally
						myForm.Cursor = Cursors.Default
					End Try
					Return 0
				End If
			Case 23
				' Branches 23, 28, 37 and 42 refresh Qx, PxDe and PxEDe from Tx and De before
				' acting. Here Qx selects the character in Bq: an upper-case 'H' runs GoDummyMW
				' only under RunOptionLocalPiece, while a lower-case 'h' calls 濱 whether or not
				' that option is set.
				Qx = GetLenV(Tx)
				PxDe = BodyV * De
				PxEDe = EBodyV * De
				Dim OperationH As Char = DOPL.GetOperationV(Bq, Qx)
				If RunOptionLocalPiece AndAlso OperationH = "H"c Then
					GoDummyMW(2500)
				ElseIf OperationH = "h"c Then
					濱()
				End If
				Return 0
			Case 24
				If Not Call0Ed Then
					Call0u()
				End If
				If Mode <> 4 Then
					Beep()
					Return 0
				Else
					Return DoIndicate(Mode, 0, (1 <> 0))
				End If
			Case 25
				If Not Call0Ed Then
					Call0u()
				End If
				If Tx >= BodyTx And Tx < EBodyTx Then
					If (Tx - BodyTx) \ BodyN + TopDe < LastDe Then
						Return DoModify()
					End If
				ElseIf Tx >= EBodyTx And Tx < TailTx Then
					If (Tx - EBodyTx) \ EBodyN + TopEDe < LastEDe Then
						Return DoModify()
					End If
				Else
					Beep()
				End If
				Return 0
			Case 47
				ctl = GetFocusV(myForm)
				' Unlike branch 6, this prints from any focused control, not only text boxes, and
				' always uses PrintL.
				If getText(ctl) IsNot Nothing AndAlso getText(ctl).Trim.Length <> 0 Then
					Try
						DOPL.PrintL(ctl)
					Catch e As Exception
						DOPL.ErrMessage(e.ToString)
					End Try
					If Px >= 0 And Tx >= 0 Then
						OneLineDisplay(BodyItem(Px), EBodyItem(Tx))
					End If
				End If
				Return 0
			Case 48
				If Not Call0Ed Then
					Call0u()
				End If
				ctl = GetFocusV(myForm)
				If (TypeOf ctl Is TextBoxBase) Then
					ct = ctl
					With BodyItem(Px)
						If .IsInputOk(Mode) AndAlso FormSuper.BlockMatch(.BlockNo, ActiveBlockNo) Then
							If getText(ct) IsNot Nothing AndAlso getText(ct).Trim.Length <> 0 Then
								Try
									DOPL.PrintL(ct)
									SingleItemInitialBack((0 <> 0), (0 <> 0))
								Catch e As Exception
									DOPL.ErrMessage(e.ToString)
								End Try
							End If
						End If
					End With
				End If
				SetCursor(0)
				Return 0
			Case 49
				ctl = GetFocusV(myForm)
				If (TypeOf ctl Is TextBoxBase) Then
					ct = ctl
					' The reset only happens when DOPL.Hankaku() is True. A control whose index is
					' below ControlsC is reset through the BodyItem found by SrchLocal; any other
					' control gets SetInitText with DOPL.M1C().
					If DOPL.Hankaku() Then
						With BodyItem(Px)
							If .IsInputOk(Mode) AndAlso FormSuper.BlockMatch(.BlockNo, ActiveBlockNo) Then
								Dim CtlIdx As Integer = GetControlIndex(ct)
								Dim XofsLocal As Integer = SrchLocal(CtlIdx)
								If CtlIdx < ControlsC Then
									BodyItem(XofsLocal).DisplayInit(ct)
								Else
									SetInitText(ct, DOPL.M1C())
								End If
							End If
						End With
					End If
				End If
				Return 0
			Case 26
				Return mw()
			Case 27
				If Not Call0Ed Then
					Call0u()
				End If
				If Mode >= 3 Then
					Return DoIndicateShiftNext((1 <> 0))
				Else
					Beep()
					Return 0
				End If
			Case 28
				Qx = GetLenV(Tx)
				PxDe = BodyV * De
				PxEDe = EBodyV * De
				Dim OperationM As Char = DOPL.GetOperationV(Br, Qx)
				If RunOptionLocalPiece AndAlso OperationM = "M"c Then
					GoDummyMW(2800)
				ElseIf OperationM = "m"c Then
					Try
						RemoteOpS(8)
						j1()
					Catch e As Exception
						k1(8, e)
					End Try
					ExitProcessing(8)
				End If
				Return 0
			Case 29
				If Not Call0Ed Then
					Call0u()
				End If
				If Mode >= 3 Then
					Return DoIndicateShiftBack((1 <> 0))
				Else
					Beep()
					Return 0
				End If
			Case 30
				If Mode <> 3 Then
					CursorDirection = 1
					SkipFlag = (0 <> 0)
					WorkBool = MoveCursorNext(Tx)
				End If
				Return 0
			Case 31
				CursorDirection = 1
				SkipFlag = (0 <> 0)
				' A negative NextTabIndex leaves the cursor where it is.
				WorkIndex = NextTabIndex(Tx)
				If WorkIndex >= 0 Then
					WorkBool = MoveCursorNext(WorkIndex)
				End If
				Return 0
			Case 32
				kq()
				Return 0
			Case 33
				ctl = GetFocusV(myForm)
				If (TypeOf ctl Is TextBox) Then
					Dim tb As TextBox = ctl
					Dim itm As ItemBase = BodyItem(Px)
					' Branch 33 needs a focused TextBox, an input-enabled item in the active
					' block, and Hankaku. After commit it only resets the field; before commit the
					' M1C text is filtered and fitted to the field.
					If itm.IsInputOk(Mode) AndAlso FormSuper.BlockMatch(itm.BlockNo, ActiveBlockNo) AndAlso DOPL.Hankaku() Then
						Dim XofsLocal As Integer
						Dim CtlIdx As Integer = GetControlIndex(tb)
						XofsLocal = SrchLocal(CtlIdx)
						If CommitDone Then
							If CtlIdx >= ControlsC Then
								SetInitText(tb, DOPL.M1C())
							Else
								BodyItem(XofsLocal).DisplayInit(tb)
							End If
						Else
							Dim NewText As String = DOPL.M1C()
							Dim MaxLen As Integer = GetMaxLength(tb)
							' With no maximum length, or a control at or past ControlsC, the text
							' is set unchanged.
							If MaxLen = 0 OrElse CtlIdx >= ControlsC Then
								SetInitText(tb, NewText)
							Else
								Dim Work As String = NewText
								NewText = String.Empty
								Dim TextWid As Integer
								Dim FieldWid As Integer
								' Each character must pass IsKeyInOk for the item's KeyInOkClass.
								' One rejected character beeps and returns 0, leaving the field
								' untouched. Characters with code 0 are dropped, and
								' GetRightV(Work, 2) removes the first character on each pass.
								Do While Work IsNot Nothing AndAlso Work.Length <> 0
									Dim ch As Char = DOPL.FirstChar(Work)
									If Not IsKeyInOk(ch, BodyItem(XofsLocal).KeyInOkClass) Then
										Beep()
										Return 0
									End If
									If AscW(ch) <> 0 Then
										NewText &= ch
									End If
									Work = DOPL.GetRightV(Work, 2)
								Loop
								' The usable width is four less than the maximum length; for
								' example, MaxLen 14 gives 10. A right-aligned value 6 wide gets 4
								' leading spaces and the caret at 10, while left-aligned text is
								' padded with trailing spaces.
								FieldWid = MaxLen - 4
								If GetTextAlign(tb) = HorizontalAlignment.Right Then
									Work = FormSuper.RightWid(NewText, FieldWid)
									TextWid = FormSuper.LenWid(Work)
									If TextWid < FieldWid Then
										Work = DOPL.SpaceV(" "c, FieldWid - TextWid) & Work
									End If
									' EditMode 2 is set on the item before its text is written.
									BodyItem(SrchLocal(CtlIdx)).EditMode = 2
									setText(tb, Work)
									SetCaret(tb, FieldWid)
									SetInputState(tb, AddIndI)
								Else
									Work = FormSuper.LeftWid(NewText, FieldWid)
									TextWid = FormSuper.LenWid(Work)
									If TextWid < FieldWid Then
										Work &= DOPL.SpaceV(" "c, FieldWid - TextWid)
									End If
									BodyItem(SrchLocal(CtlIdx)).EditMode = 2
									setText(tb, Work)
								End If
							End If
						End If
					End If
				End If
				Return 0
			Case 34
				If Not Call0Ed Then
					Call0u()
				End If
				If Mode >= 3 Then
					Return DoIndicateShiftLast((1 <> 0))
				Else
					Beep()
					Return 0
				End If
			Case 35
				If Mode <> 3 Then
					CursorDirection = 2
					WorkBool = MoveCursorPrev(Tx)
				End If
				Return 0
			Case 36
				CursorDirection = 2
				WorkIndex = PrevTabIndex(Tx)
				If WorkIndex >= 0 Then
					' One less than the previous tab stop is passed to MoveCursorNext; a negative
					' index leaves the cursor alone.
					WorkBool = MoveCursorNext(WorkIndex - 1)
				End If
				Return 0
			Case 37
				Qx = GetLenV(Tx)
				PxDe = BodyV * De
				PxEDe = EBodyV * De
				Dim OperationR As Char = DOPL.GetOperationV(Bt, Qx)
				If RunOptionLocalPiece AndAlso OperationR = "R"c Then
					GoDummyMW(3100)
				ElseIf OperationR = "r"c Then
					牘()
				End If
				Return 0
			Case 38
				' Branch 38 commits only in mode 2. Branches 50 and 39 refuse mode 2 and differ
				' only in the second DoIndicateShift argument.
				If Mode = 2 Then
					Return mw()
				Else
					Beep()
					Return 0
				End If
			Case 50
				If Not Call0Ed Then
					Call0u()
				End If
				If Mode = 2 Then
					Beep()
					Return 0
				Else
					Return DoIndicateShift(Mode, (0 <> 0), (1 <> 0))
				End If
			Case 39
				If Not Call0Ed Then
					Call0u()
				End If
				If Mode = 2 Then
					Beep()
					Return 0
				Else
					Return DoIndicateShift(Mode, (1 <> 0), (1 <> 0))
				End If
			Case 40
				CloseCode = 29
				鑰(Nothing)
				Return 0
			Case 41
				CloseCode = 39
				鑰(Nothing)
				Return 0
			Case 42
				Qx = GetLenV(Tx)
				PxDe = BodyV * De
				PxEDe = EBodyV * De
				' A reference needs a current item, so a negative Px skips it.
				If Px >= 0 Then
					DoReference()
				End If
				Return 0
			Case 43
				If Not Call0Ed Then
					Call0u()
				End If
				' A section jump is allowed from either section. When EBodyN or BodyN is 0, the
				' first or second test passes regardless of Tx.
				If (Tx >= BodyTx AndAlso Tx < EBodyTx) OrElse EBodyN = 0 Then
					DoSectionJump()
				ElseIf (Tx >= EBodyTx AndAlso Tx < TailTx) OrElse BodyN = 0 Then
					DoSectionJump()
				Else
					Beep()
				End If
				Return 0
			Case 44
				DoAuxDisplay()
				Return 0
			Case 45
				If Not Call0Ed Then
					Call0u()
				End If
				' Branch 45 works only in mode 3.
				If Mode = 3 Then
					Return DoIndicateU(Mode, 0, (1 <> 0))
				Else
					Beep()
					Return 0
				End If
			Case 46
				kq()
				Return 0
			Case Else
				Throw New WorkFrameException("72810,mv")
		End Select
	End Function
#End Region
#Region "FunctionMW"
	''' <summary>
	''' Returns -2 when CompleteCheck reports problems, 0 when 嶂 vetoes, 1 when the mode's return
	''' code is 0, and otherwise the follow-up routine's status. A partial item is completed and
	''' Call0u is run before the mode is examined.
	''' </summary>
	Protected Overrides Function mw() As Integer
		Dim i As Integer
		Dim bx As Integer
		Dim CommitStatus As Integer
		Dim RetCode As Integer
		Dim tmp As String = String.Empty
		Const SG As String = "確認指示区分"
		' tmp holds the trimmed name of the first control, or stays empty when there are no
		' controls. It is compared with SG later to choose the special path.
		If ControlsC > 0 Then
			tmp = ComLib.TrimV(GetControlName(0))
		End If
		If IsCurrentItemIncomplete() Then
			MakeCurrentItemComplete()
		End If
		If Not Call0Ed Then
			Call0u()
		End If
		If Mode = 3 Then	' screen indicate
			Return FunctionMWModeC13()
		ElseIf DirectCast(CObj(Me), FormBase).CompleteCheck((0 <> 0)) > 0 Then
			Return -2
		Else
			CommitStatus = 1
			' Each mode takes its return code from one of three sources, chosen by a character in
			' Ba. With RunOptionLocalPiece and 'C', it comes from GoDummyMW and then
			' LocalReturnCode; with 'L', from the remote call; otherwise from a fixed default (5
			' here, 2 in mode 2, 0 in mode 4).
			If Mode = 1 Then
				DsmU()
				If 嶂("Append") Then
					Return 0
				End If
				Dim OperationA As Char = DOPL.GetOperationV(Ba, 6)
				If RunOptionLocalPiece AndAlso OperationA = "C"c Then
					GoDummyMW(100)
					RetCode = LocalReturnCode
				ElseIf OperationA = "L"c Then
					Dim Ecode As Integer = 107
					Try
						RemoteMwS(Ecode)
						RetCode = gf()
					Catch e As Exception
						k1(Ecode, e)
						' A failed remote call counts as code 0, which ends the commit with 1
						' below.
						RetCode = 0
					End Try
					ExitProcessing(Ecode)
				Else
					RetCode = 5
				End If
				' Codes 1000 to 1005 are reduced by 1000 and leave ServerCheck at 1000; any other
				' code sets ServerCheck to 0. Example: 1003 becomes 3 with ServerCheck 1000, while
				' a plain 3 gives ServerCheck 0. ServerCheck is then passed on as the PriorityFlag
				' of DoIndicate.
				ServerCheck = 1000
				If RetCode >= ServerCheck AndAlso RetCode <= ServerCheck + 5 Then
					RetCode -= ServerCheck
				Else
					ServerCheck = 0
				End If
				If RetCode = 0 Then
					Return 1
				End If
				' PxDe and PxEDe are refreshed and uD is called before any follow-up routine runs.
				PxDe = BodyV * De
				PxEDe = EBodyV * De
				uD()
				Select Case RetCode
					Case 1 : CommitStatus = DoIndicateShift(1, (0 <> 0), (0 <> 0))
					Case 2
						' Code 2 uses DoIndicateU for AppType "U" or "EU" and DoIndicate
						' otherwise. Code 55 clears everything, and any unlisted code cancels.
						If AppType.Equals("U") OrElse AppType.Equals("EU") Then
							CommitStatus = DoIndicateU(1, ServerCheck, (0 <> 0))
						Else
							CommitStatus = DoIndicate(1, ServerCheck, (0 <> 0))
						End If
					Case 3 : CommitStatus = DoIndicate(1, ServerCheck, (0 <> 0))
					Case 4 : CommitStatus = DoIndicateU(1, ServerCheck, (0 <> 0))
					Case 55 : DoCancel01((0 <> 0), (1 <> 0)) : CommitStatus = 1 ' AllClear
					Case Else : DoCancel01((0 <> 0), (0 <> 0)) : CommitStatus = 1 ' Cancel
				End Select
			ElseIf Mode = 2 Then
				If 嶂("SelectE") Then
					Return 0
				End If
				Dim OperationS As Char = DOPL.GetOperationV(Ba, 24)
				If RunOptionLocalPiece AndAlso OperationS = "C"c Then
					GoDummyMW(1800)
					RetCode = LocalReturnCode
				ElseIf OperationS = "L"c Then
					Dim Ecode As Integer = 125
					Try
						RemoteMwS(Ecode)
						RetCode = gv()
					Catch e As Exception
						k1(Ecode, e)
						' In mode 2, a failed remote call and the default both give code 2, the
						' indicate path, rather than 0.
						RetCode = 2
					End Try
					ExitProcessing(Ecode)
				Else
					RetCode = 2
				End If
				ServerCheck = 1000
				If RetCode >= ServerCheck AndAlso RetCode <= ServerCheck + 5 Then
					RetCode -= ServerCheck
				Else
					ServerCheck = 0
				End If
				If RetCode = 0 Then
					Return 1
				End If
				PxDe = BodyV * De
				PxEDe = EBodyV * De
				uD()
				' Code 15 is the only one that passes True to DoShiftM.
				If RetCode = 1 Then
					CommitStatus = DoIndicateSelect(2, ServerCheck, (0 <> 0))
				ElseIf RetCode = 2 Then
					If AppType.Equals("U") OrElse AppType.Equals("EU") Then
						CommitStatus = DoIndicateU(2, ServerCheck, (0 <> 0))
					Else
						CommitStatus = DoIndicate(2, ServerCheck, (0 <> 0))
					End If
				ElseIf RetCode = 3 Then
					CommitStatus = DoIndicate(2, ServerCheck, (0 <> 0))
				ElseIf RetCode = 4 Then
					CommitStatus = DoIndicateU(2, ServerCheck, (0 <> 0))
				ElseIf RetCode = 15 Then
					CommitStatus = DoShiftM(2, (1 <> 0))
				Else
					CommitStatus = DoShiftM(2, (0 <> 0))
				End If
			ElseIf Mode = 4 Then	' Update
				DsmU()
				' The veto name depends on the initial-value mode: "Update" once the form has left
				' the mode in InitValStatus, "Update2" while it is still in it.
				If InitValStatus <> Mode Then
					If 嶂("Update") Then
						Return 0
					End If
				ElseIf 嶂("Update2") Then
					Return 0
				End If
				Dim OperationU As Char = DOPL.GetOperationV(Ba, 4)
				If RunOptionLocalPiece AndAlso OperationU = "C"c Then
					Dim opc As Char = DOPL.GetOperationV(Ba, 5)
					Dim ope As Char = DOPL.GetOperationV(Ba, 14)
					Dim opi As Char = DOPL.GetOperationV(Bb, 10)
					Dim opM As Char = DOPL.GetOperationV(Ba, 13)
					Dim opU As Char = DOPL.GetOperationV(Bb, 13)
					' The batch path applies only when every listed operation character matches,
					' the mode is 4 and InternalInsert is 0. Otherwise GoDummyMW(2000) supplies
					' the code.
					If BatchMode AndAlso opc = "C"c AndAlso ope = "-"c AndAlso opi = "-"c AndAlso Not opM = "L"c AndAlso Not opU = "L"c AndAlso Mode = 4 AndAlso InternalInsert = 0 Then
						GoDummyMW(4800)
						' LocalStatusCode 105 continues with the local code. 106 clears parameters
						' and returns 0, 214 re-enters item entry and returns 1, and any other
						' status throws.
						If LocalStatusCode = 105 Then
							RetCode = LocalReturnCode
						Else
							If Not SilentBatch Then
								Try
									' This write is skipped when SilentBatch is set, and a failure
									' is only reported.
									DOPL.WriteLr(GetPrgId(myForm))
								Catch e As Exception
									DOPL.ErrMessage(e.ToString)
								End Try
							End If
							If LocalStatusCode = 106 Then
								ClearParam()
								InternalInsert = 0
								kj()
								Return 0
							End If
							If LocalStatusCode = 214 Then
								' InternalInsert is 1 during GoLocalItemTF and set back to 0
								' afterwards. Mode must be 1 at this point or an exception is
								' thrown.
								InternalInsert = 1
								If Mode <> 1 Then
									Throw New WorkFrameException("74897,mw")
								End If
								GoLocalItemTF((0 <> 0), (0 <> 0), (0 <> 0))
								ClearParam()
								InternalInsert = 0
								kj()
								If Mode = 1 Then
									AddIndI = 1
								End If
								Return 1
							End If
							Throw New WorkFrameException("74898,mw")
						End If
					Else
						GoDummyMW(2000)
						RetCode = LocalReturnCode
					End If
				ElseIf OperationU = "L"c Then
					Dim Ecode As Integer = 105
					Try
						RemoteMwS(Ecode)
						RetCode = gy()
					Catch e As Exception
						k1(Ecode, e)
						RetCode = 0
					End Try
					ExitProcessing(Ecode)
				Else
					RetCode = 0
				End If
				ServerCheck = 1000
				If RetCode >= ServerCheck AndAlso RetCode <= ServerCheck + 5 Then
					RetCode -= ServerCheck
				Else
					ServerCheck = 0
				End If
				If RetCode = 0 Then
					Return 1
				End If
				PxDe = BodyV * De
				PxEDe = EBodyV * De
				uD()
				If RetCode = 1 Then
					CommitStatus = DoIndicateShift(4, (0 <> 0), (0 <> 0))
				ElseIf RetCode = 2 Then
					If AppType.Equals("U") OrElse AppType.Equals("EU") Then
						If ServerCheck = 0 Then
							CommitStatus = DoIndicateShiftBack((1 <> 0))
						End If
					Else
						CommitStatus = DoIndicate(4, ServerCheck, (0 <> 0))
					End If
				ElseIf RetCode = 3 Then
					CommitStatus = DoIndicate(4, ServerCheck, (0 <> 0))
				Else
					If RetCode = 4 OrElse RetCode = 5 Then
						' Codes 4 and 5 on the special path (first control named SG under spec
						' "sgk") reset each item's ValueStatus, by default to the high byte of its
						' RepItem Attr (Attr &H1234 gives &H12). They then re-enable or deny its
						' body control, and the method returns the initial status 1.
						If tmp.Equals(SG) AndAlso RunOptionSpecSubID.Equals("sgk") Then
							For i = 0 To PrpC - 1
								Dim bn As ItemBase = BodyItem(i)
								Dim tp As RepItem = REPV(PrpImage(i))
								If ServerCheck = -1 AndAlso RetCode = 4 Then
									If i = 0 Then
										bn.ValueStatus = &HF3
									Else
										bn.ValueStatus = bn.ValueStatus And &H55
									End If
								ElseIf ServerCheck = -1 AndAlso RetCode = 5 Then
									bn.ValueStatus = bn.ValueStatus And &H55
								Else
									bn.ValueStatus = tp.Attr \ &H100
								End If
								bx = GetBodyX(i)
								If bx >= 0 Then
									' Items of type 'O' are left alone. Types 'R', 'r' and 'K' go
									' through SetDeniedCorB; all other types go through
									' SetEnabledCorB, which also requires a matching block.
									If bn.TypeA = "O"c Then
										Continue For
									ElseIf bn.TypeA = "R"c OrElse bn.TypeA = "r"c Then
										SetDeniedCorB(bx, bn.IsSlipField(Mode))
									ElseIf bn.TypeA = "K"c Then
										SetDeniedCorB(bx, bn.IsSlipField(Mode))
									Else
										SetEnabledCorB(bx, bn.IsSlipField(Mode) AndAlso FormSuper.BlockMatch(bn.BlockNo, ActiveBlockNo))
									End If
								End If
							Next
							Return CommitStatus
						End If
					End If
					' The special path, and codes other than 1 to 4, end in DoShiftM for mode 4.
					' Code 4 otherwise shifts back only when the code was not in the 1000 range.
					If tmp.Equals(SG) AndAlso RunOptionSpecSubID.Equals("sgk") Then
						CommitStatus = DoShiftM(4, (0 <> 0))
					ElseIf RetCode = 4 Then
						If ServerCheck = 0 Then
							CommitStatus = DoIndicateShiftBack((1 <> 0))
						End If
						If CommitDone Then
						ElseIf RetCode = 104 AndAlso ServerCheck = 0 Then
							CommitStatus = DoCancel12()
						End If
					Else
						CommitStatus = DoShiftM(4, (0 <> 0))
					End If
				End If
			End If
			Return CommitStatus
		End If
	End Function
#Region "IndicateBase"
	''' <summary>
	''' Moves the form toward mode 3 by setting InternalInsert to 3 and asking SetMode for it. On
	''' success, PriorityFlag chooses the follow-up; otherwise the mode returns to IndType with
	''' status 0.
	''' </summary>
	Private Function DoIndicate(ByVal IndType As Integer, ByVal PriorityFlag As Integer, ByVal AllClearOption As Boolean) As Integer
		Dim Indicate As Boolean
		Dim Status As Integer
		' The 嶂("Indicate") veto is checked only when AllClearOption is set, the mode is not 2,
		' the form has left its initial mode, PriorityFlag is not 1000 and InternalInsert is 0.
		If AllClearOption AndAlso Not Mode = 2 AndAlso Not InitValStatus = Mode AndAlso Not PriorityFlag = 1000 AndAlso InternalInsert = 0 AndAlso 嶂("Indicate") Then
			Return 0
		End If
		InternalInsert = 3
		Dim OperationI As Char = DOPL.GetOperationV(Ba, 3)
		If RunOptionLocalPiece AndAlso OperationI = "C"c Then
			GoDummyMWEx(1000, (PriorityFlag <> 0))
			' Local status 104 takes the decision from Fader. Statuses 120 and 213 cancel, show
			' the current indication and return early, and any other status throws.
			If LocalStatusCode = 104 Then
				Indicate = Fader
			ElseIf LocalStatusCode = 120 Then
				' UpLine is saved before cancelling and restored afterwards if it was not -1. The
				' return is 3 in that case and 1 otherwise.
				Dim tmpModel As Integer = UpLine
				If Not 嶂("Current") Then
					DoCancel01(PersistSection1, (0 <> 0))
				Else
					DoCancelIndicate()
					DoIndicateCurrent()
				End If
				ClearParam()
				InternalInsert = 0
				kj()
				If Mode = 3 Then
					AddIndI = 0
				End If
				If tmpModel <> -1 Then
					UpLine = tmpModel
					Return 3
				Else
					Return 1
				End If
			ElseIf LocalStatusCode = 213 Then
				DoCancelIndicate((0 <> 0))
				DoIndicateCurrent()
				ClearParam()
				InternalInsert = 0
				kj()
				If Mode = 3 Then
					AddIndI = 0
				End If
				If UpLine <> -1 Then
					Return 3
				Else
					Return 1
				End If
			Else
				Throw New WorkFrameException("17820,IndicateManager")
			End If
		ElseIf OperationI = "L"c Then
			Dim Ecode As Integer = 104
			Try
				RemoteMwS(Ecode)
				Indicate = gn()
			Catch e As Exception
				k1(Ecode, e)
				' A failed remote call still goes ahead as if indicated.
				Indicate = (1 <> 0)
			End Try
			ExitProcessing(Ecode)
		Else
			Indicate = (1 <> 0)
		End If
		If Indicate Then
			SetMode(InternalInsert)
			' SetMode may leave the mode unchanged, so Mode is checked afterwards to choose the
			' path.
			If Mode = InternalInsert Then
				' mw passes ServerCheck here, so 1000 means the code came from the 1000 range and
				' leads to DoCancel02. A flag of 0 leads to DoCancel12 and -1 to a shift back; any
				' other value gives status 0.
				If PriorityFlag = 1000 Then
					DoCancel02((0 <> 0))
					Status = 1
				ElseIf PriorityFlag = -1 Then
					Status = DoIndicateShiftBack((0 <> 0))
				ElseIf PriorityFlag = 0 Then
					Status = DoCancel12()
				Else
					Status = 0
				End If
				DoIndicateCurrent()
			Else
				SetMode(IndType)
				Status = 0
			End If
		Else
			SetMode(IndType)
			Status = 0
		End If
		ClearParam()
		InternalInsert = 0
		kj()
		If Mode = 3 Then
			AddIndI = 0
		End If
		Return Status
	End Function
#End Region
	''' <summary>
	''' Takes the mode 3 code from the local piece for 'C' at Ba position 23, or from the remote
	''' call for 'L'. Otherwise the code is 3 when IsScreenIndicate holds and 0 if not. A failed
	''' remote call gives 15, which falls through to DoShiftM.
	''' </summary>
	Private Function FunctionMWModeC13() As Integer
		Dim ScreenIndicateReturnCode As Integer
		Dim OperationC As Char = DOPL.GetOperationV(Ba, 23)
		If RunOptionLocalPiece AndAlso OperationC = "C"c Then
			GoDummyMW(1100)
			ScreenIndicateReturnCode = LocalReturnCode
		ElseIf OperationC = "L"c Then
			Dim Ecode As Integer = 124
			Try
				RemoteMwS(Ecode)
				ScreenIndicateReturnCode = gp()
			Catch e As Exception
				k1(Ecode, e)
				ScreenIndicateReturnCode = 15
			End Try
			ExitProcessing(Ecode)
		ElseIf IsScreenIndicate Then
			ScreenIndicateReturnCode = 3
		Else
			ScreenIndicateReturnCode = 0
		End If
		Select Case ScreenIndicateReturnCode
			Case 0	' cancel
				FunctionMWModeC13 = 0
			Case 1
				' Returns 1 when the shift reports non-zero and -1 otherwise.
				If DoIndicateShift(3, (0 <> 0), (1 <> 0)) <> 0 Then
					FunctionMWModeC13 = 1
				Else
					FunctionMWModeC13 = -1
				End If
			Case 2
				If AppType.Equals("U") OrElse AppType.Equals("EU") Then
					FunctionMWModeC13 = DoIndicateU(3, 0, (0 <> 0))
				Else
					' Other app types treat code 2 like code 3: the shift-back result goes into
					' WorkIndex and the method returns 1 regardless.
					WorkIndex = DoIndicateShiftBack((1 <> 0))
					FunctionMWModeC13 = 1
				End If
			Case 3
				WorkIndex = DoIndicateShiftBack((1 <> 0))
				FunctionMWModeC13 = 1
			Case 4
				FunctionMWModeC13 = DoIndicateU(3, 0, (0 <> 0))
			Case Else
				FunctionMWModeC13 = DoShiftM(3, (0 <> 0))
		End Select
	End Function
#End Region
End Class
