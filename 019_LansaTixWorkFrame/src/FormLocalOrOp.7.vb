' Handles one key press for the current field of the form, overriding 貉 from FormPlatform. The key
' is first unwrapped from WPF's System and ImeProcessed forms, then dispatched on the key and the
' integer state. The outcomes are caret moves inside the text, jumps to another field, list-box
' selection changes, Insert-mode toggling, Delete and Backspace editing, Return handling and
' function-key dispatch. Editing paths rebuild the text, reparse it through the item (踵), reformat
' it (蹂) and write it back with 珱 held True. Field jumps only set 痙, CursorDirection and
' cursorMove; the shared tail then calls 言 when StatusC is 1, or stores 痂(True) in WorkBool.
Partial Public MustInherit Class FormLocalOrOp
	Inherits FormPlatform
	'------------------------------------------------------------------------------
	Friend Overrides Function 貉(ByVal e As System.Windows.Input.KeyEventArgs, ByVal state As Integer, ByVal [control] As System.Windows.Controls.Control, ByVal retour As Boolean) As Boolean
		Dim carInBox As Char
		Dim cursorMove As Boolean = False
		' WPF reports Alt combinations as Key.System and keys consumed by an input method as
		' Key.ImeProcessed. The real key is then taken from SystemKey or ImeProcessedKey, so every
		' test below sees the real key.
		Dim result As System.Windows.Input.Key = e.Key
		If e.Key = System.Windows.Input.Key.System Then
			result = e.SystemKey
		ElseIf e.Key = System.Windows.Input.Key.ImeProcessed Then
			result = e.ImeProcessedKey
			' A Return that an input method has handled is left alone, so it can never trigger the
			' Return/Execute branch further down.
			If result = System.Windows.Input.Key.Return Then
				Return False
			End If
		End If
		' This second check only matters when SystemKey itself came back as ImeProcessed.
		If result = System.Windows.Input.Key.ImeProcessed Then
			result = e.ImeProcessedKey
		End If
		' Mode is copied as it stands when the key arrives, before any branch below can change it.
		Me.KeyDownMode = Me.Mode
		Dim txString As String = DOPL.諂([control]) 'txString contient la valeur de [control] ici, pas la valeur saisie !
		Dim itemPx As ItemBase = Me.nb(Px)
		' These three flags are cleared on every key, so no value from a previous key survives
		' into this one.
		Me.EditText = False
		Me.UnderFurigana = False
		Me.UnderFurigana22 = False
		' For TypeA 73, 75, 76 and 79 no position is read from the control, so carPos stays 0 for
		' those items in every branch below.
		Dim carPos As Integer = 0 'carPos =0 : gauche, =L: droite
		Select Case itemPx.TypeA
			Case 73, 75, 76, 79
			Case Else
				carPos = DOPL.窗([control])
		End Select
		If Me.姙 OrElse Me.癸 Then
			Me.嶌 = -1
		End If
		' 痙 is reset so that only a branch that really requests a field move leaves a non-zero
		' code in it.
		Me.痙 = 0
		' When the form is not operable or is prohibited, every key is ignored: only 广 is set,
		' cursorMove stays False and the method returns False.
		If Not Me.Operable OrElse Me.Prohibited Then
			Me.广 = True
		Else
			' Insert with state 1 is caught here, before the general Insert branch further down,
			' which handles every other state.
			If result = System.Windows.Input.Key.Insert AndAlso state = 1 Then
				Me.广 = True
				Return False
			ElseIf (result = System.Windows.Input.Key.Up) AndAlso state = 0 Then
				If Me.峽 Then
					Return False
				End If
				Me.广 = True
				' When 鋺 is set, a TypeA 76 item must sit on a ListBox and any other item must
				' not. A mismatch in either direction throws WorkFrameException 75592.
				If Me.鋺 Then
					If (itemPx.TypeA = 76) <> (TypeOf [control] Is System.Windows.Controls.ListBox) Then
						Throw New WorkFrameException("75592,KeyDownManager")
					End If
					If TypeOf [control] Is System.Windows.Controls.ListBox Then
						Dim lb As System.Windows.Controls.ListBox = DirectCast([control], System.Windows.Controls.ListBox)
						itemPx.哈()
						If FormPlatform.貔(lb) > 0 Then
							If FormPlatform.豼(lb) > 0 Then
								itemPx.嗔 = 3
								' The selection moves back by 喞 and is clamped at 0. With 豼 at 5
								' and 喞 at 3, 戝 receives 2; with 豼 at 1 it receives 0. When 豼 is
								' already 0 nothing changes, yet the method still returns False.
								FormPlatform.戝(lb, Math.Max(FormPlatform.豼(lb) - itemPx.喞, 0))
							End If
						End If
						Return False
					End If
				End If
				' Outside list boxes, Up is turned into a move to the previous field, recorded as
				' code 4 with CursorDirection 4.
				CursorDirection = 4
				Me.痙 = 4 'shift+TAB
				cursorMove = True
			ElseIf result = System.Windows.Input.Key.Up AndAlso state = 2 Then
				CursorDirection = 1
				Me.痊 = False
				Me.痙 = 2
				Me.广 = True
				cursorMove = True
			ElseIf result = System.Windows.Input.Key.Down AndAlso state = 0 Then
				If Me.峽 Then
					Return False
				End If
				Me.广 = True
				If Me.鋺 Then
					If (itemPx.TypeA = 76) <> (TypeOf [control] Is System.Windows.Controls.ListBox) Then
						Throw New WorkFrameException("75594,KeyDownManager")
					End If
					If TypeOf [control] Is System.Windows.Controls.ListBox Then
						Dim lb As System.Windows.Controls.ListBox = DirectCast([control], System.Windows.Controls.ListBox)
						itemPx.哈()
						If FormPlatform.貔(lb) > 0 Then
							If FormPlatform.豼(lb) < FormPlatform.貔(lb) - 1 Then
								itemPx.嗔 = 3
								' The target is 豼 plus twice 喞 minus 1, clamped to 貔 - 1. With 豼
								' 2, 喞 3 and 貔 10 the target is 7; with 貔 6, 7 is not below 6, so
								' it becomes 5.
								If FormPlatform.豼(lb) + itemPx.喞 + itemPx.喞 - 1 < FormPlatform.貔(lb) Then
									FormPlatform.戝(lb, FormPlatform.豼(lb) + itemPx.喞 + itemPx.喞 - 1)
								Else
									FormPlatform.戝(lb, FormPlatform.貔(lb) - 1)
								End If
							End If
						End If
						Return False
					End If
				End If
				' Outside list boxes, Down becomes a move to the next field, with code 5 and
				' CursorDirection 3.
				CursorDirection = 3
				Me.痙 = 5 'TAB
				cursorMove = True
			ElseIf result = System.Windows.Input.Key.Down AndAlso state = 2 Then
				CursorDirection = 2
				Me.痙 = 3
				Me.广 = True
				cursorMove = True
			ElseIf (result = System.Windows.Input.Key.Right) AndAlso state = 0 Then
				Dim carPosRight As Integer
				If Me.峽 Then
					Return False
				End If
				CursorDirection = 1
				Me.痊 = False
				Me.广 = True
				' Items of TypeA 73, 75 and 76, and Mode 3, never move the caret inside the text:
				' Right always jumps to the next field.
				If itemPx.TypeA = 73 OrElse itemPx.TypeA = 76 Then
					Me.痙 = 6 'right
					cursorMove = True
				ElseIf itemPx.TypeA = 75 Then
					Me.痙 = 6 'right
					cursorMove = True
				ElseIf Me.Mode = 3 Then
					Me.痙 = 6 'right
					cursorMove = True
				Else
					Dim selLength As Integer = DOPL.窈([control])
					' This test applies when the whole non-empty text is selected, unless the
					' selection is a single character while 麼 is 1. The selection is collapsed
					' instead of moving the caret.
					If (Me.麼 <> 1 OrElse selLength <> 1) AndAlso Me.SelValid AndAlso (selLength = txString.Length) AndAlso (txString.Length > 0) Then
						' When 喩 is 0 the scan runs backwards from length minus 麼 and stops on the
						' last non-space character accepted by 癜 for KeyInOkClass. If nothing
						' matches, the caret falls back to 0.
						If itemPx.喩 = 0 Then
							Dim b As Boolean = True
							carPos = txString.Length - Me.麼
							While (carPos > 0)
								carInBox = DOPL.硴(txString, carPos)
								If Not carInBox = " "c Then
									If Me.癜(carInBox, itemPx.KeyInOkClass) Then
										Me.SetCtSelectionStart([control], carPos)
										b = False
										Exit While
									End If
								End If
								carPos = carPos - 1
							End While
							If b Then
								Me.SetCtSelectionStart([control], 0)
							End If
						Else
							Me.SetCtSelectionStart([control], txString.Length - Me.麼)
						End If
						Me.嶄([control], Me.麼)
					Else
						' carPosRight is the last reachable caret position. It is one past the
						' text length when both 癸 and 奐 are set.
						carPosRight = txString.Length
						If Me.癸 AndAlso Me.奐 Then
							carPosRight = carPosRight + 1
						End If
						' Example: text of length 5 with 癸 False gives carPosRight 5. A caret at 5
						' jumps to the next field, unless ArrowLimit or AL pins it in place.
						If carPos = carPosRight Then
							If Not Me.ArrowLimit AndAlso Not Me.AL Then
								Me.痙 = 6 'right
								cursorMove = True
							End If
						ElseIf (carPos <= carPosRight - 2) OrElse ((carPosRight <= 1) AndAlso (itemPx.MaxLength <> 0)) Then
							Dim b As Boolean = True
							' Each pass steps carPos forward once and then tests the stop rules in
							' order. An accepted character stops the scan, unless 姙 and 叺() hold
							' and it is a period. A backslash that is not followed by a space,
							' with carPos not 0, stops it. A space right after an accepted
							' character stops it, as does, when 喇 is set, a space right after any
							' non-space. The scan ends without a stop on a space that 癜 rejects.
							While (carPos <= carPosRight - 2)
								carPos = carPos + 1
								' When 喩 is 1 and 窈 gives 0, the character at carPos is tested;
								' otherwise the test uses the one after it.
								If (itemPx.喩 = 1) AndAlso (DOPL.窈([control]) = 0) Then
									carInBox = DOPL.硴(txString, carPos)
								Else
									carInBox = DOPL.硴(txString, carPos + 1)
								End If
								If Me.癜(carInBox, itemPx.KeyInOkClass) Then
									If Not Me.姙 OrElse Not itemPx.叺() OrElse carInBox <> "."c Then
										Me.嵬([control], carPos, Me.麼)
										b = False
										Exit While
									End If
								End If
								If itemPx.叺() AndAlso DOPL.硅(txString, carPos + 2) <> " "c AndAlso carInBox = "\"c AndAlso carPos <> 0 Then
									Me.嵬([control], carPos, Me.麼)
									b = False
									Exit While
								End If
								If (carInBox = " "c) AndAlso Me.癜(DOPL.硴(txString, carPos), itemPx.KeyInOkClass) Then
									Me.嵬([control], carPos, Me.麼)
									b = False
									Exit While
								End If
								If (carInBox = " "c) AndAlso (DOPL.硴(txString, carPos) <> " "c) AndAlso itemPx.喇 Then
									Me.嵬([control], carPos, Me.麼)
									b = False
									Exit While
								End If
								If (DOPL.硴(txString, carPos) = " "c) AndAlso Not Me.癜(" "c, itemPx.KeyInOkClass) Then
									Exit While
								End If
							End While
							' b still True means no stop was found, so the key falls through to a
							' field jump, again subject to ArrowLimit and AL.
							If b AndAlso Not Me.ArrowLimit AndAlso Not Me.AL Then
								Me.痙 = 6 'right
								cursorMove = True
							End If
						Else
							' This is reached when exactly one position remains before
							' carPosRight, or when a short text has MaxLength 0. If 喩 is 0 with a
							' non-zero MaxLength, or Mode is 3, the caret leaves the field;
							' otherwise it steps one place right.
							If ((itemPx.喩 = 0 AndAlso itemPx.MaxLength <> 0) OrElse Me.Mode = 3) AndAlso Not Me.ArrowLimit AndAlso Not Me.AL Then
								Me.痙 = 6 'right
								cursorMove = True
							Else
								Me.嵬([control], carPos + 1, Me.麼)
							End If
						End If
					End If
				End If
			ElseIf ((result = System.Windows.Input.Key.Right) AndAlso state = 2) OrElse (Me.錙 AndAlso Not Me.錢 AndAlso (result = System.Windows.Input.Key.Tab) AndAlso state = 0) Then
				If Me.峽 Then
					Return False
				End If
				CursorDirection = 1
				Me.痊 = False
				Me.广 = True
				Me.痙 = 6 'right
				cursorMove = True
			Else
				If result = System.Windows.Input.Key.Left AndAlso state = 0 Then
					Dim carPosSelection As Integer
					If Me.峽 Then
						Return False
					End If
					CursorDirection = 2
					Me.广 = True
					If itemPx.TypeA = 73 OrElse itemPx.TypeA = 76 Then
						Me.痙 = 7 'left
						cursorMove = True
					ElseIf itemPx.TypeA = 75 Then
						Me.痙 = 7 'left
						cursorMove = True
					ElseIf Me.Mode = 3 Then
						Me.痙 = 7 'left
						cursorMove = True
					Else
						Dim selLength As Integer = DOPL.窈([control])
						' This is the mirror of the Right collapse. When 喩 is 1, the scan runs
						' forward from 0 to length minus 麼 for the first accepted character. A
						' space is skipped when 姙 and 叺() hold. If nothing matches, the caret ends
						' at length minus 麼.
						If (Me.麼 <> 1 OrElse selLength <> 1) AndAlso Me.SelValid AndAlso (selLength = txString.Length) AndAlso (txString.Length > 0) Then
							If itemPx.喩 = 1 Then
								Dim b As Boolean = True
								carPos = 0
								carPosSelection = txString.Length - Me.麼
								While (carPos < carPosSelection)
									carInBox = DOPL.硴(txString, carPos + 1)
									If Me.癜(carInBox, itemPx.KeyInOkClass) Then
										If Not Me.姙 OrElse Not itemPx.叺() OrElse carInBox <> " "c Then
											Me.SetCtSelectionStart([control], carPos)
											b = False
											Exit While
										End If
									End If
									carPos = carPos + 1
								End While
								If (b) Then
									Me.SetCtSelectionStart([control], carPosSelection)
								End If
							Else
								Me.SetCtSelectionStart([control], 0)
							End If
							Me.嶄([control], Me.麼)
						ElseIf carPos > 0 AndAlso carPos = txString.Length AndAlso Me.癸 = False Then
							Me.幺()
							Me.嵬([control], carPos - 1, Me.麼)
						ElseIf carPos = 0 Then
							If Not Me.ArrowLimit AndAlso Not Me.AL Then
								Me.痙 = 7 'left
								cursorMove = True
							End If
						Else
							' For 喩 1 with 窈 at 0 and carPos above 1, the character tested is the
							' one at carPos - 1 when selLength is non-zero. Otherwise every case
							' tests the one at carPos.
							If (itemPx.喩 = 1) AndAlso (DOPL.窈([control]) = 0) AndAlso (carPos > 1) Then
								If selLength <> 0 Then
									carInBox = DOPL.硴(txString, carPos - 1)
								Else
									carInBox = DOPL.硴(txString, carPos) 'char precedant le curseur
								End If
							Else
								carInBox = DOPL.硴(txString, carPos) 'char precedant le curseur
							End If
							Dim signA As Boolean = False
							' signA is True only when a selection exists, "-" is an accepted key
							' and the character after the caret is neither "-" nor a space.
							If selLength <> 0 AndAlso txString.Length >= carPos Then
								Dim carInBoxAfter As Char = DOPL.硴(txString, carPos + 1)
								signA = Me.癜("-"c, itemPx.KeyInOkClass) AndAlso Not (carInBoxAfter = "-"c) AndAlso Not (carInBoxAfter = " "c)
							End If
							' With 叺() and 喩 1, a space before the caret jumps straight to the
							' previous field, unless signA holds.
							If Not signA AndAlso (carInBox = " "c) AndAlso itemPx.叺() AndAlso itemPx.喩 = 1 Then
								Me.CursorDirection = 2
								Me.广 = True
								Me.痙 = 7 'left
								cursorMove = True
							Else
								Dim b As Boolean = True
								Dim startcarpos As Integer = carPos
								' Each pass tests one character leftwards, then decrements carPos.
								' It stops on an accepted character, except a space or period
								' while 姙 and 叺() hold, or on a backslash that has a non-space
								' after it, with carPos not 0. defaultSign adds two more stops:
								' the first pass at carPos 1 when 癸 and 叺() hold, and, when 癸 is
								' set with 喩 1, a space that comes before an accepted character.
								While (carPos > 0)
									Dim defaultSign As Boolean = False
									If (itemPx.喩 = 1) AndAlso (DOPL.窈([control]) = 0) Then
										' When 喩 is 1 and 窈 gives 0, reaching carPos 1 ends the
										' scan without a stop. The exception is the starting
										' position under 癸 with 叺(), where defaultSign forces a
										' stop at 0.
										If carPos = 1 Then
											If (carPos = startcarpos AndAlso Me.癸) AndAlso itemPx.叺() Then
												defaultSign = True
											Else
												Exit While
											End If
										Else
											carInBox = DOPL.硴(txString, carPos - 1)
										End If
									Else
										carInBox = DOPL.硴(txString, carPos) 'char precedant le curseur
									End If
									carPos = carPos - 1
									If Me.癸 AndAlso itemPx.喩 = 1 Then
										defaultSign = defaultSign OrElse (carInBox = " "c AndAlso Me.癜(DOPL.硴(txString, carPos + 1), itemPx.KeyInOkClass))
									End If
									Dim stopHere As Boolean
									If Me.癜(carInBox, itemPx.KeyInOkClass) AndAlso Not (Me.姙 AndAlso itemPx.叺() AndAlso (carInBox = " "c OrElse carInBox = "."c)) Then
										stopHere = True
									ElseIf itemPx.叺() AndAlso DOPL.硅(txString, carPos + 2) <> " "c AndAlso carInBox <> ","c AndAlso carInBox <> "."c AndAlso carInBox = "\"c AndAlso carPos <> 0 Then
										stopHere = True
									Else
										stopHere = defaultSign
									End If
									If stopHere Then
										Me.嵬([control], carPos, Me.麼)
										b = False
										Exit While
									End If
								End While
								' When nothing stopped the scan, the caret was already at the left
								' edge of the editable part, so Left becomes a jump to the
								' previous field.
								If b AndAlso Not Me.ArrowLimit AndAlso Not Me.AL Then
									Me.痙 = 7 'left
									cursorMove = True
								End If
							End If
						End If
					End If
				ElseIf ((result = System.Windows.Input.Key.Left) AndAlso state = 2) OrElse (Me.錙 AndAlso (result = System.Windows.Input.Key.Tab) AndAlso state = 1) Then
					If Me.峽 Then
						Return False
					End If
					CursorDirection = 2
					Me.广 = True
					Me.痙 = 7 'left
					cursorMove = True
				ElseIf Me.錙 AndAlso result = System.Windows.Input.Key.F15 Then
					Throw New WorkFrameException("79582,KeyDownManager")
				ElseIf Me.錙 AndAlso Not Me.錢 AndAlso result = System.Windows.Input.Key.F16 Then
					Throw New WorkFrameException("79584,KeyDownManager")
				Else
					' Return or Execute with state 2 only sets 崛 and 广. cursorMove stays False, so
					' the method returns False.
					If (result = System.Windows.Input.Key.Execute OrElse result = System.Windows.Input.Key.Return) AndAlso state = 2 Then
						Me.崛 = True
						Me.广 = True
					ElseIf Me.錙 AndAlso Me.錢 AndAlso result = System.Windows.Input.Key.F16 Then
						Throw New WorkFrameException("79586,KeyDownManager")
					ElseIf ((result = System.Windows.Input.Key.Execute OrElse result = System.Windows.Input.Key.Return OrElse (Me.錙 AndAlso Me.錢 AndAlso result = System.Windows.Input.Key.Tab)) AndAlso state = 0) OrElse (Me.姙 AndAlso (result = System.Windows.Input.Key.Add OrElse result = System.Windows.Input.Key.Back) AndAlso itemPx.叺() AndAlso itemPx.KeyInOkClass <> 45) Then
						Dim b As Boolean = False

						If Me.姙 AndAlso (result = System.Windows.Input.Key.Add OrElse result = System.Windows.Input.Key.Back) AndAlso itemPx.叺() AndAlso itemPx.KeyInOkClass <> 45 Then
							Me.峙 = Me.Tx
							' TpStr is rebuilt as its first 帶(Tx) characters plus 圜 of the width
							' of the rest. The rewrite runs only when that result differs from the
							' current TpStr.
							If itemPx.嘶() AndAlso Not itemPx.喇 AndAlso Not itemPx.TpStr.Equals(DOPL.磅(itemPx.TpStr, Me.帶(Me.Tx)) & Me.圜(FormSuper.LenWid(DOPL.謔(itemPx.TpStr, Me.帶(Me.Tx) + 1)))) Then
								Me.珱 = True
								itemPx.TpStr = DOPL.磅(itemPx.TpStr, Me.帶(Me.Tx)) & Me.圜(FormSuper.LenWid(DOPL.謔(itemPx.TpStr, Me.帶(Me.Tx) + 1)))
								itemPx.哈()
								' After 哈, CpPx must still equal Px; otherwise WorkFrameException
								' 79530 is thrown, before 濘 and 嶼 run.
								If itemPx.CpPx <> Px Then
									Throw New WorkFrameException("79530,KeyDownManager")
								End If
								Me.濘(itemPx, True)
								Me.嶼(Me.Tx, Me.澂(1))
								Me.珱 = False
								itemPx.吶()
							End If
						End If
						Me.CursorDirection = 1
						Me.痊 = True
						Me.广 = True
						' b decides whether 言 runs and is also the return value. A form with
						' neither body rows (BodyN) nor EBodyN rows always passes.
						If Me.BodyN = 0 AndAlso Me.EBodyN = 0 Then
							b = True
						End If
						If Me.BodyN > 0 Then
							If Me.跫() Then
								Dim le As Integer = Me.癢()
								' Example: LastDe 10 and le 2 give a limit of 8. De 9 keeps b
								' False and sets CursorDirection 4 with WorkBool = 疝(Tx); De 8
								' sets b True.
								If Me.De > Me.LastDe - le Then
									Me.CursorDirection = 4
									Me.WorkBool = Me.疝(Me.Tx)
								Else
									b = True
									' When the active row is this row and 坡(De) is False, ActiveDe
									' is cleared to -1 and the scroll count is adjusted.
									If Me.ActiveDe = Me.De AndAlso Not Me.坡(Me.De) Then
										Me.ActiveDe = -1
										Me.AdjustScrlCount()
									End If
								End If
							Else
								b = True
							End If
						End If
						' This EBodyN block runs after the BodyN block and only ever sets b to
						' True. So if either part passes, 言 runs.
						If Me.EBodyN > 0 Then
							If Me.跣() Then
								Dim le As Integer = Me.GetEDeCompensation()
								If Me.De > Me.LastEDe - le Then
									Me.CursorDirection = 4
									Me.WorkBool = Me.疝(Me.Tx)
								Else
									b = True
									If Me.ActiveEDe = Me.De AndAlso Not Me.垈(Me.De) Then
										Me.ActiveEDe = -1
										Me.AdjustEScrlCount()
									End If
								End If
							Else
								b = True
							End If
						End If
						If b Then
							Me.言(itemPx, retour)
						End If
						Return b
					ElseIf result = System.Windows.Input.Key.End AndAlso (state And &H1) <> 1 Then
						If (state And &H2) = 2 OrElse Me.Mode = 3 Then
							Me.CursorDirection = 1
							Me.痙 = 3
							Me.广 = True
							cursorMove = True
						Else
							If TypeOf [control] Is System.Windows.Controls.TextBox OrElse (TypeOf [control] Is System.Windows.Controls.ComboBox AndAlso DOPL.礫(DirectCast([control], System.Windows.Controls.ComboBox))) Then
								Dim b As Integer, str0 As String, sInstrUT As String
								b = DOPL.窗([control])
								str0 = DOPL.諂([control])
								' sInstrUT is the text cut to MaxLength by LeftWid, so the caret
								' is never placed beyond the field's limit.
								sInstrUT = FormSuper.LeftWid(str0, itemPx.MaxLength)
								' With MaxLength 0 the caret goes to the end of the text. When b
								' already equals sInstrUT's length, nothing happens.
								If itemPx.MaxLength = 0 Then
									Me.SetCtSelectionStart([control], str0.Length)
									Me.嶄([control], Me.麼)
								ElseIf b = sInstrUT.Length Then
								ElseIf ((itemPx.喩 = 1) AndAlso (DOPL.磆(str0).Length = 0)) Then
									If Me.麼 = 0 Then
										Me.SetCtSelectionStart([control], sInstrUT.Length)
										Me.嶄([control], Me.麼)
									Else
										Me.SetCtSelectionStart([control], sInstrUT.Length - 1)
										Me.嶄([control], Me.麼)
									End If
								Else
									Dim i As Integer = sInstrUT.Length
									' i is scanned back from the end to the last non-blank
									' character accepted by 癜. The caret is moved only when that
									' position differs from the current one.
									While (i > 0)
										Dim ss As String
										ss = DOPL.謔(str0, i, 1)
										If (DOPL.磆(ss).Length > 0) AndAlso Me.癜(ss(0), itemPx.KeyInOkClass) Then
											Exit While
										End If
										i = i - 1
									End While
									If i <> b Then
										' When the text up to i already fills MaxLength and 麼 is
										' not 0, the caret sits one place before i.
										If ((FormSuper.LenWid(DOPL.磅(str0, i)) = itemPx.MaxLength) AndAlso (Me.麼 <> 0)) Then
											Me.SetCtSelectionStart([control], i - 1)
											Me.嶄([control], Me.麼)
										Else
											' Otherwise the caret moves forward from i to the next
											' accepted character or space. If it reaches the end
											' with 麼 0, it is placed at the end.
											While (i < sInstrUT.Length)
												Dim c As Char
												c = DOPL.硴(str0, i + 1)
												If (Me.癜(c, itemPx.KeyInOkClass)) OrElse (c = " "c) Then
													Me.SetCtSelectionStart([control], i)
													Me.嶄([control], Me.麼)
													Exit While
												End If
												i = i + 1
											End While
											If (i = sInstrUT.Length) AndAlso (Me.麼 = 0) Then
												Me.SetCtSelectionStart([control], i)
												Me.嶄([control], Me.麼)
											End If
										End If
									End If
								End If
							Else
								' Controls other than a TextBox, or a ComboBox that passes 礫, only
								' beep. This End branch always returns False.
								Beep()
							End If
							Me.广 = True
							Return False
						End If
					ElseIf result = System.Windows.Input.Key.Home AndAlso (state And &H1) <> 1 Then
						' Home mirrors End. Bit &H2 of state, or Mode 3, gives a field jump with
						' code 2 and 痊 cleared.
						If (state And &H2) = 2 OrElse Me.Mode = 3 Then
							Me.CursorDirection = 1
							Me.痊 = False
							Me.痙 = 2
							Me.广 = True
							cursorMove = True
						Else
							If TypeOf [control] Is System.Windows.Controls.TextBox OrElse (TypeOf [control] Is System.Windows.Controls.ComboBox AndAlso DOPL.礫(DirectCast([control], System.Windows.Controls.ComboBox))) Then
								Dim b As Integer, LongSel As Integer, str0 As String, j As Integer
								b = DOPL.窗([control])
								LongSel = DOPL.窈([control])
								str0 = DOPL.諂([control])
								' With a selection longer than 2, b is moved towards the
								' selection's far end. Example: position 3 with selection 4 gives
								' b 6.
								If LongSel > 2 Then
									b = b + (LongSel - 1)
								End If
								' b at 0 does nothing. When 磆 of the first b characters is empty,
								' nothing is done either.
								If b = 0 Then
								ElseIf ((itemPx.喩 = 1) AndAlso (DOPL.磆(str0).Length = 0)) Then
									Dim endPos As Integer
									If itemPx.MaxLength = 0 Then
										endPos = str0.Length
									Else
										endPos = FormSuper.LeftWid(str0, itemPx.MaxLength).Length
									End If
									If Me.麼 = 0 Then
										Me.SetCtSelectionStart([control], endPos)
										Me.嶄([control], Me.麼)
									Else
										Me.SetCtSelectionStart([control], endPos - 1)
										Me.嶄([control], Me.麼)
									End If
								ElseIf (b > 0) AndAlso (DOPL.磆(DOPL.磅(str0, b)).Length = 0) Then
								Else
									j = 0
									' j moves forward to the first non-blank accepted character,
									' or to a backslash for 叺() items. The caret moves there only
									' when that differs from b.
									While (j < b)
										Dim ss As String
										ss = DOPL.謔(str0, j + 1, 1)
										If DOPL.磆(ss).Length > 0 Then
											If Me.癜(ss(0), itemPx.KeyInOkClass) Then
												Exit While
											End If
											If (ss.Equals("\") AndAlso (itemPx.叺())) Then
												Exit While
											End If
										End If
										j = j + 1
									End While
									If j <> b Then
										Me.SetCtSelectionStart([control], j)
										Me.嶄([control], Me.麼)
									End If
								End If
							Else
								Beep()
							End If
							Me.广 = True
						End If
					ElseIf result = System.Windows.Input.Key.Next AndAlso state = 0 Then
						If Me.峽 Then
							Return False
						End If
						Me.广 = True
						' Under 鋺 with a ListBox, this key selects the last item via 戝 with 貔 - 1.
						' Otherwise, and for an empty list, 貎(False) runs.
						If Me.鋺 Then
							If (itemPx.TypeA = 76) <> (TypeOf [control] Is System.Windows.Controls.ListBox) Then
								Throw New WorkFrameException("75596,KeyDownManager")
							End If
							If TypeOf [control] Is System.Windows.Controls.ListBox Then
								Dim lb As System.Windows.Controls.ListBox = DirectCast([control], System.Windows.Controls.ListBox)
								itemPx.哈()
								If FormPlatform.貔(lb) > 0 Then
									itemPx.嗔 = 3
									FormPlatform.戝(lb, FormPlatform.貔(lb) - 1)
									Return False
								End If
							End If
						End If
						Me.貎(False)
					ElseIf result = System.Windows.Input.Key.Prior AndAlso state = 0 Then
						If Me.峽 Then
							Return False
						End If
						Me.广 = True
						' Under 鋺 with a ListBox, this key selects item 0. Otherwise, and for an
						' empty list, 貍(False) runs.
						If Me.鋺 Then
							If (itemPx.TypeA = 76) <> (TypeOf [control] Is System.Windows.Controls.ListBox) Then
								Throw New WorkFrameException("75598,KeyDownManager")
							End If
							If TypeOf [control] Is System.Windows.Controls.ListBox Then
								Dim lb As System.Windows.Controls.ListBox = DirectCast([control], System.Windows.Controls.ListBox)
								itemPx.哈()
								If FormPlatform.貔(lb) > 0 Then
									itemPx.嗔 = 3
									FormPlatform.戝(lb, 0)
									Return False
								End If
							End If
						End If
						Me.貍(False)
					ElseIf result = System.Windows.Input.Key.Delete AndAlso state <= 2 Then
						If TypeOf [control] Is System.Windows.Controls.CheckBox Then
							Me.广 = True
							Return False
						End If
						' charrec keeps TpStr as it was before the edit. It is compared afterwards
						' to detect a real change.
						Dim charrec As String = itemPx.TpStr
						Dim signaccef As Boolean = False
						Me.广 = True
						If Me.Mode = 3 Then
							Return False
						End If
						If TypeOf [control] Is System.Windows.Controls.TextBox AndAlso FormPlatform.巛(DirectCast([control], System.Windows.Controls.TextBox)) Then
							Me.广 = True
							Return False
						End If
						Dim b As Integer, LongSel As Integer, obj As Object
						Dim stop1 As Boolean
						b = DOPL.諂([control]).Length
						LongSel = DOPL.窈([control])
						' Items whose KeyInOkClass is 45, TypeA 73 or 75, TypeA 76 under 鋺, or
						' ones where 哇() or 咐() fails, are never edited here and the method
						' returns False.
						If itemPx.KeyInOkClass = 45 Then
							Return False
						ElseIf itemPx.TypeA = 73 OrElse itemPx.TypeA = 75 Then
							Return False
						ElseIf Me.鋺 AndAlso itemPx.TypeA = 76 Then
							Return False
						ElseIf Not (itemPx.哇() AndAlso itemPx.咐()) Then
							Return False
						ElseIf itemPx.喇 Then
							' For 喇 items, the character after the caret is replaced by 圜 of the
							' same width, so the length stays fixed. The caret then advances to
							' the next accepted character before length minus 麼.
							If Me.癜(" "c, itemPx.KeyInOkClass) Then
								txString = DOPL.磅(txString, carPos) & Me.圜(FormSuper.LenWid(DOPL.礑(txString, carPos + 1))) & DOPL.謔(txString, carPos + 2)
								b = txString.Length - Me.麼
								carPos = carPos + 1
								While (carPos < b)
									carInBox = DOPL.硴(txString, carPos + 1)
									If Me.癜(carInBox, itemPx.KeyInOkClass) Then
										Exit While
									End If
									carPos = carPos + 1
								End While
							Else
								Return False
							End If
						ElseIf (LongSel = b) AndAlso (b <> 0) Then
							txString = Me.圜(itemPx.MaxLength)
							If itemPx.喩 = 1 Then
								carPos = itemPx.MaxLength
							End If
						ElseIf (itemPx.MaxLength = 0) AndAlso Not Me.癸 Then
							txString = DOPL.磅(txString, carPos) & DOPL.謔(txString, carPos + 2)
						ElseIf itemPx.喩 = 0 Then
							If (Not (Me.娉) AndAlso Not (Me.癸)) Then
								txString = DOPL.磅(txString, carPos) & DOPL.謔(txString, carPos + 2) & Me.圜(FormSuper.LenWid(DOPL.礑(DOPL.諂([control]), carPos + 1)))
							Else
								If ((LongSel > 1) AndAlso (Me.癸 OrElse ((itemPx.喃 = 6 OrElse itemPx.喃 = 5) AndAlso Me.娉))) Then
									txString = DOPL.磅(txString, carPos) & DOPL.謔(txString, carPos + LongSel + 1) & Me.圜(FormSuper.LenWid(DOPL.謔(DOPL.諂([control]), carPos + 1, LongSel)))
								Else
									If txString.Length >= carPos + 1 Then
										txString = DOPL.磅(txString, carPos) & DOPL.謔(txString, carPos + 2) & Me.圜(FormSuper.LenWid(DOPL.礑(DOPL.諂([control]), carPos + 1)))
									End If
								End If
							End If
							' A 叺() value that parses to zero empties the text. A parse result of
							' Nothing keeps the text as it is.
							If itemPx.叺() Then
								obj = itemPx.踵(txString)
								itemPx.曼 = itemPx.叟
								If itemPx.叭() Then
									If obj Is Nothing Then
									ElseIf DirectCast(obj, WrpInteger).intValue() = 0 Then
										txString = String.Empty
									End If
								ElseIf obj Is Nothing Then
								ElseIf DirectCast(obj, WrpDecimal).equals(WrpDecimal.valueOf(0D)) Then
									txString = String.Empty
								End If
							End If
						Else
							Dim posSup As Integer
							Dim numLen As Integer
							posSup = carPos
							' For a right-aligned 叺() item with no selection and 癲 clear, the
							' character removed is the one before the caret. signaccef records
							' this for the caret adjustment further down.
							If (LongSel = 0) AndAlso (itemPx.喩 = 1) AndAlso (itemPx.叺()) AndAlso (carPos > 0) Then
								If Not (Me.癲) Then
									posSup = carPos - 1
									signaccef = True
								End If
							End If
							If Me.癲 AndAlso (DOPL.硴(txString, posSup + 1) = ","c) AndAlso itemPx.叺() Then
								posSup = posSup + 1
								carPos = carPos + 1
							End If
							' When a period would be removed from a 叨() item, the reformatted
							' length is checked first. The key is refused with a beep if it
							' exceeds MaxLength, or MaxLength - 1 when 喃 is 14 and 碾 of the text
							' and "-" gives 0.
							If (DOPL.硴(txString, posSup + 1) = "."c) AndAlso itemPx.叨() Then
								obj = itemPx.踵(DOPL.磅(txString, posSup) & DOPL.謔(txString, posSup + 2))
								numLen = DOPL.磆(itemPx.蹂(obj, itemPx.叟, True)).Length
								If numLen > itemPx.MaxLength OrElse (numLen > itemPx.MaxLength - 1 AndAlso itemPx.喃 = 14 AndAlso DOPL.碾(txString, "-") = 0) Then
									Beep()
									Return False
								End If
							End If
							' For 喩 1, padding goes on the left instead, so the digits to the left
							' of the deletion shift right.
							If Not (Me.癸) AndAlso Not (Me.娉) Then
								txString = Me.圜(FormSuper.LenWid(DOPL.礑(DOPL.諂([control]), posSup + 1))) & DOPL.磅(txString, posSup) & DOPL.謔(txString, posSup + 2)
							ElseIf (Me.娉 AndAlso LongSel > 1 AndAlso (itemPx.喃 = 6 OrElse itemPx.喃 = 5)) OrElse (Me.癸 AndAlso LongSel > 1) Then
								txString = Me.圜(FormSuper.LenWid(DOPL.謔(DOPL.諂([control]), posSup + 1, LongSel))) & DOPL.磅(txString, posSup) & DOPL.謔(txString, posSup + LongSel + 1)
							Else
								If txString.Length >= carPos + 1 OrElse (Me.癸 AndAlso txString.Length >= carPos) Then
									txString = Me.圜(FormSuper.LenWid(DOPL.礑(DOPL.諂([control]), posSup + 1))) & DOPL.磅(txString, posSup) & DOPL.謔(txString, posSup + 2)
								End If
							End If
							' A zero or unparsable value puts carPos at b, the old text length.
							' When 奐 is set, a zero value keeps its text.
							If itemPx.叺() Then
								obj = itemPx.踵(txString)
								If itemPx.叭() Then
									If obj Is Nothing Then
										carPos = b
									ElseIf Not (Me.奐) AndAlso DirectCast(obj, WrpInteger).intValue() = 0 Then
										txString = String.Empty
										carPos = b
									End If
								ElseIf obj Is Nothing Then
									carPos = b
								ElseIf Not (Me.奐) AndAlso DirectCast(obj, WrpDecimal).equals(WrpDecimal.valueOf(0D)) Then
									txString = String.Empty
									carPos = b
								End If
							End If
						End If
						' Every path that reaches here is parsed, formatted through 蹂 and written
						' to the control while 珱 is True.
						obj = itemPx.踵(txString)
						itemPx.曼 = itemPx.叟
						itemPx.TpStr = itemPx.蹂(obj, itemPx.曼, False, 0, txString)
						Me.珱 = True
						Me.鎭([control], itemPx.TpStr)
						' Under 癸, an unchanged TpStr returns False with 珱 reset. The caret,
						' selection and 哈 steps after this point are then skipped.
						If Me.癸 Then
							If charrec.Equals(itemPx.TpStr) Then
								Me.珱 = False
								Return False
							End If
							' For 喩 1 with 麼 0, the caret skips past the deleted span. It moves
							' one more place unless 奐 or signaccef is set, is recalculated by 岑
							' after a selection, and then runs on to the next non-space accepted
							' character. Past the end it is clamped and 麼 becomes 0.
							If itemPx.喩 = 1 AndAlso Me.麼 = 0 Then
								carPos = carPos + LongSel
								If Me.奐 Then
								ElseIf Not (signaccef) AndAlso LongSel = 0 Then
									carPos = carPos + 1
								End If
								If LongSel > 0 Then
									carPos = Me.岑(itemPx.TpStr, carPos)
								End If
								Dim tpLength As Integer = itemPx.TpStr.Length
								While (carPos < tpLength)
									Dim c As Char = DOPL.硴(itemPx.TpStr, carPos + 1)
									If c <> " "c AndAlso Me.癜(c, itemPx.KeyInOkClass) Then
										Exit While
									End If
									carPos = carPos + 1
								End While
								If carPos >= tpLength Then
									carPos = tpLength
									Me.麼 = 0
								End If
							End If
						End If
						Me.SetCtSelectionStart([control], carPos)
						stop1 = False
						If Me.姙 Then
							Me.嶄([control], Me.麼)
						ElseIf (Me.SelValid OrElse (Not (stop1) AndAlso Me.鉚 AndAlso itemPx.喩 = 0)) AndAlso Not itemPx.喇 Then
							itemPx.嗹([control], True)
						Else
							itemPx.嗹([control], False)
						End If
						Me.珱 = False
						itemPx.吶()
						' 哈 runs only when the edit actually changed TpStr.
						If Not charrec.Equals(itemPx.TpStr) Then
							itemPx.哈()
						End If
						DOPL.竍([control], Me.澂(1))
						' Only items of TypeA 67, 73, 75 and 86 pass 崟 to 誣 after the edit.
						Select Case itemPx.TypeA
							Case 67, 73, 75, 86
								DOPL.誣([control], Me.崟)
							Case Else
						End Select
					ElseIf result = System.Windows.Input.Key.Insert Then
						' Items of TypeA 73, 75 and 76, Mode 3, KeyInOkClass 49 and 喇 items do not
						' toggle. A 喇 item forces 麼 to 1 instead.
						If itemPx.TypeA = 73 OrElse itemPx.TypeA = 76 OrElse itemPx.TypeA = 75 Then
							Return False
						End If
						If Me.Mode = 3 Then
							Return False
						ElseIf itemPx.KeyInOkClass = 49 Then
							Return False
						ElseIf itemPx.喇 Then
							Me.麼 = 1 '1=insert mode
							Return False
						Else
							Dim LongSel As Integer = txString.Length
							If Me.麼 = 0 Then '=0 modo replace; 1=insert mode
								Me.麼 = 1
								' Switching to mode 1 on a right-aligned item moves the caret one
								' place left, and a negative carPos throws 79540. On other items a
								' caret past the text length throws 79550, and a caret exactly at
								' the end leaves 麼 at 0.
								If itemPx.喩 = 1 Then
									If carPos < 0 Then
										Throw New WorkFrameException("79540,KeyDownManager")
									End If
									If carPos = 0 Then
										Me.SetCtSelectionStart([control], 0)
									Else
										Me.SetCtSelectionStart([control], carPos - 1)
									End If
								ElseIf carPos > LongSel Then
									Throw New WorkFrameException("79550,KeyDownManager")
								ElseIf carPos = LongSel Then
									Me.麼 = 0
								End If
							Else
								Me.麼 = 0
								' Switching back to 0 on a right-aligned item moves the caret past
								' the selection, to carPos plus 窈.
								If itemPx.喩 = 1 Then
									Dim i As Integer
									i = carPos + DOPL.窈([control])
									Me.SetCtSelectionStart([control], i)
								End If
							End If
							Me.嶄([control], Me.麼)
						End If
					ElseIf Me.姙 AndAlso Me.鋩 AndAlso result = System.Windows.Input.Key.F4 Then
						If Me.ButtonSList IsNot Nothing AndAlso Not DOPL.竊(Me.ButtonSList) Then
							Beep()
							Return False
						End If
					ElseIf (result >= System.Windows.Input.Key.F1 AndAlso result <= System.Windows.Input.Key.F12) OrElse (Me.姙 AndAlso result = System.Windows.Input.Key.F13) Then
						' Before dispatch through 瘢, PxDe and PxEDe are set to the row offset:
						' BodyV or EBodyV multiplied by De.
						Me.PxDe = Me.BodyV * Me.De
						Me.PxEDe = Me.EBodyV * Me.De
						Me.瘢(result, state)
						Me.岷(109)
						' 广 is set for F10 only when state is 0, 1 or 3.
						If result = System.Windows.Input.Key.F10 AndAlso (state = 0 OrElse state = 1 OrElse state = 3) Then
							Me.广 = True
						End If
					ElseIf result = System.Windows.Input.Key.Back Then
						Dim LongSel As Integer
						Dim obj As Object
						Dim stop1 As Boolean
						LongSel = DOPL.窈([control])
						Me.广 = True
						' Backspace refuses the same cases as Delete, but returns True where
						' Delete returns False.
						If Me.Mode = 3 Then
							Return True
						ElseIf itemPx.KeyInOkClass = 45 Then
							Return True
						ElseIf itemPx.TypeA = 73 OrElse itemPx.TypeA = 75 Then
							Return True
						ElseIf Me.鋺 AndAlso itemPx.TypeA = 76 Then
							Return True
						ElseIf Not (itemPx.哇() AndAlso itemPx.咐()) Then
							Return True
						ElseIf itemPx.喇 Then
							' For 喇 items, a selection longer than one character under 癸 is
							' ignored. Otherwise the character at the caret is blanked, and the
							' caret moves back to the previous accepted character. If there is
							' none, the position is read from the control again.
							If Me.癸 AndAlso LongSel > 1 Then
								Return True
							ElseIf Me.癜(" "c, itemPx.KeyInOkClass) Then
								txString = DOPL.磅(txString, carPos) & Me.圜(FormSuper.LenWid(DOPL.礑(txString, carPos + 1))) & DOPL.謔(txString, carPos + 2)
							End If
							Dim b As Boolean = True
							While (carPos > 0)
								Dim c As Char = DOPL.硴(txString, carPos)
								carPos = carPos - 1
								If Me.癜(c, itemPx.KeyInOkClass) Then
									b = False
									Exit While
								End If
							End While
							If b = True Then
								carPos = DOPL.窗([control])
							End If
							itemPx.TpStr = txString
							If Me.癶 Then
								Me.貪([control], itemPx.TpStr, carPos, 1)
							Else
								Me.貪([control], itemPx.TpStr, carPos)
							End If
							itemPx.吶()
							itemPx.哈()
							DOPL.竍([control], Me.澂(1))
							If itemPx.嘶() OrElse itemPx.TypeA = 73 OrElse itemPx.TypeA = 75 Then
								DOPL.誣([control], Me.崟)
							End If
							Return True
						ElseIf LongSel >= 1 AndAlso Me.癸 Then
							Dim k As New System.Windows.Input.KeyEventArgs(System.Windows.Input.Keyboard.PrimaryDevice, System.Windows.PresentationSource.FromVisual(CType(Me.myForm, System.Windows.Media.Visual)), 0, System.Windows.Input.Key.Delete)
							Me.貉(k, 0, [control], False)
							Return True
						Else
							' With MaxLength 0 the character before the caret is removed and the
							' caret steps back. At carPos 0, 碼 is applied with the length minus 1.
							If itemPx.MaxLength = 0 Then
								If carPos = 0 Then
									If txString.Length > 0 Then
										txString = DOPL.碼(txString, txString.Length - 1)
									End If
								Else
									txString = DOPL.磅(txString, carPos - 1) & DOPL.謔(txString, carPos + 1)
									carPos = carPos - 1
								End If
								obj = itemPx.踵(txString)
								itemPx.TpStr = itemPx.蹂(obj, itemPx.叟, False)
							ElseIf itemPx.喩 = 1 Then
								Dim i As Integer = txString.Length
								If itemPx.叺() Then
									' This is the same period check as in Delete, applied to the
									' character before the caret. An over-long result beeps and
									' returns True.
									If carPos = 0 Then
									ElseIf DOPL.硴(txString, carPos) = "."c AndAlso itemPx.叨() Then
										obj = itemPx.踵(DOPL.磅(txString, carPos - 1) & DOPL.謔(txString, carPos + 1))
										Dim j As Integer = DOPL.磆(itemPx.蹂(obj, itemPx.叟, True)).Length
										If j > itemPx.MaxLength OrElse (j > itemPx.MaxLength - 1 AndAlso itemPx.喃 = 14 AndAlso DOPL.碾(txString, "-") = 0) Then
											Beep()
											Return True
										End If
									End If
								End If
								If carPos > 0 Then
									' Under 癲, a comma just before the caret is stepped over
									' first. If that leaves carPos at 0 or below, nothing is
									' deleted.
									If Me.癲 AndAlso DOPL.硴(txString, carPos) = ","c Then
										carPos = carPos - 1
										If carPos <= 0 Then
											Return True
										End If
									End If
									' Right-aligned deletion removes the character before the
									' caret and pads on the left, so the text keeps its length. A
									' 碵 result of length 0 resets the whole text to 圜(MaxLength).
									If Me.癜(DOPL.硴(txString, carPos), itemPx.KeyInOkClass) Then
										Dim prev As String = DOPL.磅(txString, carPos)
										If DOPL.碵(txString).Length <> 0 Then
											txString = Me.圜(FormSuper.LenWid(DOPL.礑(prev, 1))) & DOPL.磅(prev, prev.Length - 1) & DOPL.碼(txString, i - carPos)
										Else
											txString = Me.圜(itemPx.MaxLength)
										End If
									ElseIf carPos > 1 Then
										Dim prev As String = DOPL.磅(txString, carPos - 1)
										If DOPL.碵(txString).Length <> 0 Then
											txString = Me.圜(FormSuper.LenWid(DOPL.礑(prev, 1))) & DOPL.磅(prev, prev.Length) & DOPL.碼(txString, i - carPos)
										Else
											txString = Me.圜(itemPx.MaxLength)
										End If
									End If
								Else
									Return True
								End If
								' A zero or unparsable 叺() value empties the text and puts the
								' caret at i, the old text length.
								If itemPx.叺() Then
									obj = itemPx.踵(txString)
									If itemPx.叭() Then
										If obj Is Nothing Then
											carPos = i
										ElseIf DirectCast(obj, WrpInteger).intValue() = 0 Then
											txString = String.Empty
											carPos = i
										End If
									ElseIf obj Is Nothing Then
										carPos = i
									ElseIf DirectCast(obj, WrpDecimal).equals(WrpDecimal.valueOf(0D)) Then
										txString = String.Empty
										carPos = i
									End If
								End If
								obj = itemPx.踵(txString)
								itemPx.TpStr = itemPx.蹂(obj, itemPx.叟, False, 0, txString)
								' After reformatting, the caret moves right to the next accepted
								' character. Under 癸, for 叺() items, it also stops just after an
								' accepted character.
								While (carPos < i)
									If Me.癸 AndAlso itemPx.叺() AndAlso carPos > 0 AndAlso Me.癜(DOPL.硴(itemPx.TpStr, carPos), itemPx.KeyInOkClass) Then
										Exit While
									End If
									If Me.癜(DOPL.硴(itemPx.TpStr, carPos + 1), itemPx.KeyInOkClass) Then
										Exit While
									End If
									carPos = carPos + 1
								End While
							Else ' CursorAlignment=Gauche
								' For 叺() items under 姙, everything from the caret on is cut off
								' and the caret goes to 0.
								If itemPx.叺() AndAlso Me.姙 Then
									txString = DOPL.磅(txString, carPos)
									obj = itemPx.踵(txString)
									itemPx.TpStr = itemPx.蹂(obj, itemPx.叟, False)
									carPos = 0
								Else
									' At carPos 0, without 癸, the last character goes and 圜
									' padding keeps the length. Elsewhere the character before the
									' caret goes and the right end is padded.
									If carPos = 0 Then
										If Not (Me.癸) Then
											If DOPL.碵(txString).Length <> 0 Then
												txString = DOPL.碼(txString, txString.Length - 1) & Me.圜(FormSuper.LenWid(DOPL.礑(txString, 1)))
											Else
												txString = Me.圜(itemPx.MaxLength)
											End If
										End If
									Else
										txString = DOPL.磅(txString, carPos - 1) & DOPL.謔(txString, carPos + 1) & Me.圜(FormSuper.LenWid(DOPL.礑(txString, carPos)))
										carPos = carPos - 1
									End If
									If itemPx.叺() Then
										obj = itemPx.踵(txString)
										If itemPx.叭() Then
											If obj Is Nothing Then
											ElseIf DirectCast(obj, WrpInteger).intValue() = 0 Then
												txString = String.Empty
											End If
										ElseIf obj Is Nothing Then
										ElseIf DirectCast(obj, WrpDecimal).equals(WrpDecimal.valueOf(0D)) Then
											txString = String.Empty
										End If
									End If
									obj = itemPx.踵(txString)
									itemPx.TpStr = itemPx.蹂(obj, itemPx.叟, False)
								End If
							End If
							' stop1 is True only when the control's text differs from the new
							' TpStr, and only then does 哈 run.
							stop1 = True
							If DOPL.諂([control]).Equals(itemPx.TpStr) Then
								stop1 = False
							End If
							Me.貪([control], itemPx.TpStr, carPos)
							itemPx.吶()
							If stop1 Then
								itemPx.哈()
							End If
							DOPL.竍([control], Me.澂(1))
							If itemPx.嘶() OrElse itemPx.TypeA = 73 OrElse itemPx.TypeA = 75 Then
								DOPL.誣([control], Me.崟)
							End If
						End If
					ElseIf itemPx.TypeA = 73 Then
						Me.广 = True
					End If
				End If
			End If
		End If
		' Every field-jump branch ends here. When StatusC is 1, 言 runs and the method returns
		' True; otherwise WorkBool receives 痂(True) and the method returns False.
		If cursorMove Then
			If itemPx.StatusC = 1 Then
				Me.言(itemPx, retour)
				Return True
			End If
			Me.WorkBool = Me.痂(True)
		End If
		Return False
	End Function
	'------------------------------------------------------------------------------
End Class
