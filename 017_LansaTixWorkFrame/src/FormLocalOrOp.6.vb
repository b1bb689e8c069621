' Turns a key press on the current item's control into caret moves, list-selection jumps, text
' deletion and insert-mode toggles. 睹 first resets per-key flags, reads the control's text and the
' item at Px, and then branches on keyCode and shift. Boundary and vertical moves set
' CursorDirection and a code in 潼, then jump to CheckEnd. CheckEnd passes the item to 絮 and
' returns True when item.StatusC is 1; otherwise it stores 娥() in WorkBool and returns False. 絮
' converts 篆(Tx) through 赱 and hands the value to 鐇, but in Mode 3 it may instead set 舷 and use
' myTimer.
Partial Public MustInherit Class FormLocalOrOp
	Inherits FormPlatform

	'Ç±ÇÃä÷êîÇÕå„ÇÕÉÇÅ[ÉhñàÇ…ï™êUÇ≥ÇπÇÈÇÃÇ…ÇµÇ»Ç¢Ç∆ÇµÇÒÇ«Ç™èıéÜÅB
	Friend Overrides Function 睹(ByVal keyCode As Keys, ByVal shift As Integer, ByVal ctl As Control) As Boolean
		Dim ch As Char = vbNullChar
		Dim pos As Integer
		Dim textLen As Integer
		Dim lenValue As Integer
		Dim itemText As String
		Dim notFoundRight As Boolean
		Dim moveOut As Boolean
		Dim notFoundLeft As Boolean
		Dim item As ItemBase
		Dim selLen As Integer
		Dim delPos As Integer
		Dim blnCheck As Boolean

		KeyDownMode = Mode
		itemText = FormPlatform.簣(ctl)
		' Every branch below reads and updates this one entry of nb, chosen by Px.
		item = nb(Px)
		EditText = False
		UnderFurigana = False
		UnderFurigana22 = False
		pos = 0
		' pos stays 0 for item types 73, 75, 76 and 79, so the caret position from 絎 is read only
		' for other types.
		Select Case item.TypeA
			Case 76, 75, 79, 73
			Case Else
				pos = FormPlatform.絎(ctl)
		End Select

		If Me.們 Then
			譛 = -1
		End If


		潼 = 0
		' With the item not operable, or prohibited, only 拆 is set and control falls through to
		' the final Return False, so the key changes nothing else.
		If (Operable = False OrElse Prohibited = True) Then
			' ì¸óÕâ
			Me.拆 = True
		ElseIf keyCode = Keys.Up AndAlso shift = 0 Then
			' ò‚òg
			If 謖 Then
				' When 謖 is set, the arrow and page keys return here before 拆, CursorDirection or
				' the caret change.
				Return False
			End If

			Me.拆 = True
			' ÅõÉäÉXÉgÇÃèoóÕ
			If (Me.蚓) Then
				' ÉäÉXÉg
				If Not ((item.TypeA = 76) = (TypeOf ctl Is ListBox)) Then
					' Item type 76 and a ListBox control must occur together; a mismatch in either
					' direction throws.
					Throw New WorkFrameException("75592,KeyDownManager")
				End If
				If TypeOf ctl Is ListBox Then
					Dim ctlList As ListBox = DirectCast(ctl, ListBox)
					item.StatusC = 1
					If FormPlatform.穉(ctlList) > 0 Then
						If FormPlatform.竢(ctlList) > 0 Then
							item.旧 = 3
							' This passes 竢 minus 浬, not below 0, and only when 竢 > 0. Example: 竢 5 and 浬 3
							' give 2.
							FormPlatform.罅(ctlList, Math.Max(FormPlatform.竢(ctlList) - item.浬, 0))
						End If
					End If
					' The ListBox path returns False directly, so CheckEnd is skipped and
					' CursorDirection and 潼 keep their earlier values.
					Return False
				End If
			End If
			' For a control that is not a ListBox, Up only records direction 4 and code 4;
			' CheckEnd then decides the result.
			CursorDirection = 4
			潼 = 4
			GoTo CheckEnd
		ElseIf keyCode = Keys.Up AndAlso shift = 2 Then
			' Ctrl + í∏è„
			' Ç±ÇÃÇ∆Ç´ÅAÇvÇoëÆê´Ç‡Çe

			CursorDirection = 1
			巛 = False

			潼 = 2
			Me.拆 = True
			GoTo CheckEnd

		ElseIf keyCode = Keys.Down AndAlso shift = 0 Then
			' â∫éO
			If 謖 Then
				Return False
			End If

			Me.拆 = True
			' ÅõÉäÉXÉgÇÃèoóÕ
			If 蚓 Then
				' ÉäÉXÉg
				If Not ((item.TypeA = 76) = (TypeOf ctl Is ListBox)) Then
					Throw New WorkFrameException("75594,KeyDownManager")
				End If
				If TypeOf ctl Is ListBox Then
					Dim ctlList As ListBox = DirectCast(ctl, ListBox)
					item.StatusC = 1
					If FormPlatform.穉(ctlList) > 0 Then
						' The selection moves only when 竢 is below 穉 - 1.
						If FormPlatform.竢(ctlList) < FormPlatform.穉(ctlList) - 1 Then
							item.旧 = 3
							' The target is 竢 + 2 × 浬 - 1, clamped to 穉 - 1. Example: 竢 2 and 浬 3
							' give 7; with 穉 10 that index is used, and with 穉 6 it becomes 5.
							If FormPlatform.竢(ctlList) + item.浬 + item.浬 - 1 < FormPlatform.穉(ctlList) Then
								FormPlatform.罅(ctlList, FormPlatform.竢(ctlList) + item.浬 + item.浬 - 1)
							Else
								FormPlatform.罅(ctlList, FormPlatform.穉(ctlList) - 1)
							End If
						End If
					End If
					Return False
				End If
			End If
			' For a control that is not a ListBox, Down records direction 3 and code 5 before
			' CheckEnd.
			CursorDirection = 3
			潼 = 5
			GoTo CheckEnd
		ElseIf keyCode = Keys.Down AndAlso shift = 2 Then
			' Ctrl + í∏â∫
			' Ç±ÇÃÇ∆Ç´ÅAÇuÇoëÆê´Ç‡Çe

			Me.CursorDirection = 2
			潼 = 3

			Me.拆 = True
			GoTo CheckEnd

		ElseIf keyCode = Keys.Right AndAlso shift = 0 Then
			' ñEêâ
			If 謖 Then
				Return False
			End If
			CursorDirection = 1
			巛 = False
			Me.拆 = True

			' Item types 73, 76 and 75, and Mode 3, skip all caret logic and leave through
			' CheckEnd with 潼 6.
			If item.TypeA = 73 OrElse item.TypeA = 76 OrElse item.TypeA = 75 Then
				潼 = 6
				GoTo CheckEnd
			ElseIf Mode = 3 Then
				潼 = 6
				GoTo CheckEnd
			Else
				selLen = FormPlatform.緡(ctl)
				' When 扨 is 1 and one character is selected, this chain does nothing and control
				' continues with the position checks below.
				If Me.扨 = 1 AndAlso selLen = 1 Then
					' ë÷Ç¶ÇÕTRUE 
				ElseIf Me.SelValid AndAlso selLen = itemText.Length _
				 AndAlso itemText.Length > 0 Then
					' With the whole text selected and 堪 0, the scan goes from Length - 扨 down
					' toward 1 for the rightmost non-blank character that 硼 accepts, and the caret
					' goes to 0 if none is found. With 堪 not 0, the caret goes straight to Length
					' - 扨.
					If item.堪 = 0 Then
						notFoundRight = True
						pos = itemText.Length - 扨
						While pos > 0
							ch = DOPL.型(itemText, pos)
							If ch <> " "c AndAlso 硼(ch, item.KeyInOkClass) Then

								鹿(ctl, pos)
								notFoundRight = False
								Exit While
							End If
							pos = pos - 1
						End While
						If notFoundRight Then
							鹿(ctl, 0)
						End If
					Else
						鹿(ctl, itemText.Length - Me.扨)
					End If
					爵(ctl, 扨)
					' This case returns False without going through CheckEnd.
					Return False
				End If

				textLen = itemText.Length
				' With the caret at the end of the text, Right leaves the item through 潼 6 unless
				' ArrowLimit or AL is set. In that case nothing moves and the final Return False
				' is reached.
				If (pos = textLen) Then
					' à⁄ìÆêÊÇ™çÅå„ÇÃï∂éöÇæÇ¡ÇΩÇÁ
					' èIóπ
					If ArrowLimit = False AndAlso Me.AL = False Then
						潼 = 6
						GoTo CheckEnd
					End If
				ElseIf pos <= textLen - 2 _
				 OrElse textLen <= 1 AndAlso item.MaxLength <> 0 Then
					' <ÇPāÇ≥å„ÇÃè∆âìÆçÏïîï™>
					' ÅõçÄñ⁄â∫å¿ê›íËñ≥
					' ÅõçÄñ⁄ÇÃç≈å„ÇÃï∂éöà íuílÇèâä˙âªÇÁÇ»Ç¢

					' â¢åÍÅF
					moveOut = True
					' The caret advances one step at a time while pos is at most textLen - 2. It
					' is placed at the first position that meets one of three rules: 硼 accepts the
					' checked character (a '.' is excluded when 們 and 樌() hold), a blank follows
					' an accepted character, or, with 款, a blank follows a non-blank. A blank that
					' 硼 rejects ends the scan without placing the caret.
					Do While pos <= textLen - 2
						pos = pos + 1
						' With 堪 1 and no selection, the character checked is the one at pos;
						' otherwise it is the one at pos + 1.
						If item.堪 = 1 _
						  AndAlso FormPlatform.緡(ctl) = 0 Then
							ch = DOPL.型(itemText, pos)
						Else
							ch = DOPL.型(itemText, pos + 1)
						End If
						If 硼(ch, item.KeyInOkClass) Then
							If Me.們 _
							 AndAlso item.樌() _
							 AndAlso ch = "."c Then

							Else
								鹿(ctl, pos)
								爵(ctl, 扨)
								moveOut = False
								Exit Do
							End If
						End If
						If ch = " "c _
						 AndAlso 硼(CType(DOPL.型(itemText, pos), Char), item.KeyInOkClass) Then
							鹿(ctl, pos)
							爵(ctl, 扨)
							moveOut = False
							Exit Do
						End If
						If ch = " "c _
						 AndAlso CType(DOPL.型(itemText, pos), Char) <> " "c _
						 AndAlso item.款 Then
							鹿(ctl, pos)
							爵(ctl, 扨)
							moveOut = False
							Exit Do
						End If
						If DOPL.型(itemText, pos) = " "c _
						 AndAlso Not 硼(CType(" ", Char), item.KeyInOkClass) Then
							Exit Do
						End If
					Loop
					' moveOut is still True only when the scan placed no caret, and then Right
					' leaves the item as at the end of the text.
					If moveOut Then
						If ArrowLimit = False AndAlso Me.AL = False Then
							潼 = 6
							GoTo CheckEnd
						End If
					End If
				Else
					' Reached when the caret is on the last character, or when the text has at
					' most one character and MaxLength is 0. With 堪 0 and a nonzero MaxLength, the
					' caret moves one step only while ArrowLimit or AL holds.
					If (item.堪 = 0 AndAlso item.MaxLength <> 0) OrElse Mode = 3 Then
						If ArrowLimit = False AndAlso Me.AL = False Then
							潼 = 6
							GoTo CheckEnd
						Else
							鹿(ctl, pos + 1)
							爵(ctl, Me.扨)
						End If
					Else
						鹿(ctl, pos + 1)
						爵(ctl, Me.扨)
					End If
				End If
			End If

		ElseIf keyCode = Keys.Right AndAlso shift = 2 Then
			If 謖 Then
				Return False
			End If

			' Once 謖 is clear, Ctrl+Right always leaves the item with 潼 6, whatever the caret
			' position.
			CursorDirection = 1
			巛 = False
			Me.拆 = True
			潼 = 6
			GoTo CheckEnd
		ElseIf keyCode = Keys.Left AndAlso shift = 0 Then
			' ç∂â¢
			If 謖 Then
				Return False
			End If

			Me.CursorDirection = 2
			Me.拆 = True

			' Left mirrors Right: item types 73, 76 and 75, and Mode 3, leave with 潼 7.
			If item.TypeA = 73 OrElse item.TypeA = 76 OrElse item.TypeA = 75 Then
				潼 = 7
				GoTo CheckEnd
			ElseIf Mode = 3 Then
				潼 = 7
				GoTo CheckEnd
			Else
				' blnCheck stays True so that the single-step logic below runs; only the
				' whole-selection case clears it.
				blnCheck = True
				selLen = FormPlatform.緡(ctl)
				If Me.扨 = 1 AndAlso selLen = 1 Then
					' ë÷Ç¶ÇÕTRUE 
				ElseIf Me.SelValid AndAlso selLen = itemText.Length _
				 AndAlso itemText.Length > 0 Then
					' This loop exits at the first match. The caret ends on the
					' leftmost accepted character below textLen, or at textLen if none is found.
					If item.堪 = 1 Then
						' âEÇ≤Ç®Ç≥Ç´ÉíÉFÉbÉN
						notFoundLeft = True
						pos = 0
						textLen = itemText.Length - Me.扨
						Do While pos < textLen
							ch = DOPL.型(itemText, pos + 1)
							If 硼(ch, item.KeyInOkClass) Then
								' With 們 and 樌(), an accepted blank is passed over, so the caret
								' stops only on another accepted character.
								If Not (Me.們 AndAlso item.樌() AndAlso ch = " "c) Then
									鹿(ctl, pos)
									notFoundLeft = False
									Exit Do
								End If
							End If
							pos = pos + 1
						Loop
						If notFoundLeft Then
							鹿(ctl, textLen)
						End If
					Else
						鹿(ctl, 0)
					End If
					爵(ctl, 扨)
					blnCheck = False
				End If
				If blnCheck Then
					' With the caret at the end of non-empty text, 扨 is forced to 1 and the caret
					' steps back one place. Example: length 5 and pos 5 give caret 4.
					If pos > 0 AndAlso pos = itemText.Length Then
						Me.扨 = 1
						鹿(ctl, pos - 1)
						爵(ctl, Me.扨)
					ElseIf pos = 0 Then
						' At position 0, Left leaves the item with 潼 7 unless ArrowLimit or AL is
						' set.
						If ArrowLimit = False AndAlso Me.AL = False Then
							潼 = 7
							GoTo CheckEnd
						End If
					Else
						' Íbëë•Ç©ÇÁ
						ch = vbNullChar
						' With 堪 1, no selection and pos above 1, the character checked is the one
						' at pos - 1; otherwise it is the one at pos.
						If item.堪 = 1 _
						  AndAlso FormPlatform.緡(ctl) = 0 _
						  AndAlso pos > 1 Then
							ch = DOPL.型(itemText, pos - 1)
						Else
							ch = DOPL.型(itemText, pos)
						End If
						' A blank here, with 樌() and 堪 1, leaves the item with 潼 7 even when
						' ArrowLimit or AL is set.
						If ch = " "c AndAlso item.樌() AndAlso item.堪 = 1 Then
							CursorDirection = 2
							Me.拆 = True
							潼 = 7
							GoTo CheckEnd
						Else
							blnCheck = True
							' Each pass reads a character, then decrements pos. The caret stops at
							' the first character 硼 accepts; blanks and '.' are skipped when 們 and
							' 樌() hold. With 堪 1 and no selection, the loop ends at pos 1 without
							' placing the caret.
							While pos > 0
								If item.堪 = 1 _
								  AndAlso FormPlatform.緡(ctl) = 0 Then
									If pos = 1 Then
										Exit While
									Else
										ch = DOPL.型(itemText, pos - 1)
									End If
								Else
									ch = DOPL.型(itemText, pos)
								End If
								pos = pos - 1
								If 硼(ch, item.KeyInOkClass) Then
									If Me.們 _
									 AndAlso item.樌() Then
										Select Case ch
										' ÉJÉìÉçÇè≥åÔÇ∑ÇÈ
											Case " "c
											Case "."c

											Case Else
												鹿(ctl, pos)
												爵(ctl, 扨)
												blnCheck = False
												Exit While
										End Select
									Else

										鹿(ctl, pos)
										爵(ctl, 扨)
										blnCheck = False
										Exit While
									End If
								End If

								' For 樌() items, the caret also stops at pos unless one of these
								' holds: DOPL.駒 at pos + 2 is blank, ch is ',', '.' or '\', or pos
								' is 0.
								If Not item.樌() _
								   OrElse DOPL.駒(itemText, pos + 2) = " "c _
								   OrElse ch = ","c _
								   OrElse ch = "."c _
								   OrElse ch = "\"c _
								   OrElse pos = 0 Then
								Else
									鹿(ctl, pos)
									爵(ctl, 扨)
									blnCheck = False
									Exit While
								End If
							End While
							' If the leftward scan placed no caret, Left leaves the item with 潼 7
							' unless ArrowLimit or AL is set.
							If blnCheck Then
								If ArrowLimit = False AndAlso Me.AL = False Then
									潼 = 7
									GoTo CheckEnd
								End If
							End If
						End If
					End If
				End If
			End If

		ElseIf keyCode = Keys.Left AndAlso shift = 2 Then
			If 謖 Then
				Return False
			End If

			' Ctrl+Left always leaves with 潼 7, matching Ctrl+Right's 潼 6.
			Me.CursorDirection = 2
			Me.拆 = True
			潼 = 7
			GoTo CheckEnd
		ElseIf keyCode = Keys.F15 AndAlso Me.遲 Then
			' When 遲 is set, F15 throws, and F16 throws one of two different codes depending on 鄂.
			Throw New WorkFrameException("79582,KeyDownManager")

		ElseIf keyCode = Keys.F16 AndAlso Me.遲 AndAlso Not Me.鄂 Then
			Throw New WorkFrameException("79584,KeyDownManager")

		ElseIf (keyCode = Keys.Return OrElse keyCode = Keys.Execute) AndAlso shift = 2 Then
			'  Ctrl + Enter

			互 = True
			' Ctrl+Enter sets 互 and 拆 only, then reaches the final Return False.
			Me.拆 = True
		ElseIf keyCode = Keys.F16 AndAlso Me.遲 AndAlso Me.鄂 Then
			Throw New WorkFrameException("79586,KeyDownManager")
		ElseIf (keyCode = Keys.Return OrElse keyCode = Keys.Execute) AndAlso shift = 0 _
		   OrElse 們 _
		   AndAlso (keyCode = Keys.Add OrElse keyCode = Keys.Back) _
		   AndAlso item.樌() _
		   AndAlso item.KeyInOkClass <> 45 Then
			' Because AndAlso binds tighter than OrElse, this branch runs for plain Return or
			' Execute, or for Add or Back when 們 and 樌() hold and KeyInOkClass is not 45.
			Dim BlnL As Boolean = False
			If 們 Then
				If keyCode = Keys.Add _
				  OrElse keyCode = Keys.Back Then
					If item.樌() _
					   AndAlso item.KeyInOkClass <> 45 Then
						彌 = Tx

						' For 鼠() items without 款, if TpStr differs from the value built from 麦 of
						' its first 粹(Tx) part and a 儖 blank run sized by LenWid, that value
						' replaces TpStr. 槹 and 陜 run while 枕 is True.
						If item.鼠() _
						   AndAlso item.款 = False _
						   AndAlso item.TpStr.Equals( _
						DOPL.麦(item.TpStr, 粹(Tx)) & _
						DOPL.儖(" "c, _
						FormSuper.LenWid(DOPL.假(item.TpStr, 粹(Tx) + 1)))) = False Then
							枕 = True
							item.TpStr = _
							DOPL.麦(item.TpStr, 粹(Tx)) & _
							DOPL.儖(" "c, _
							FormSuper.LenWid(DOPL.假(item.TpStr, 粹(Tx) + 1)))
							item.StatusC = 1
							If item.CpPx <> Px Then
								' The item's CpPx must match Px, or the rebuild throws before 槹 is
								' called.
								Throw New WorkFrameException("79530,KeyDownManager")
							End If

							槹(Px, item.TpStr, item.TypeA, True)

							陜(Tx, Me.撈(1))
							枕 = False
							item.涵()
						End If


					End If
				End If
			End If
			CursorDirection = 1
			巛 = True
			Me.拆 = True
			' With no body rows and no EBody rows, BlnL starts True.
			If BodyN = 0 AndAlso EBodyN = 0 Then
				BlnL = True
			End If
			If BodyN > 0 Then
				' á@ Tx Ç™ï\ÇÃéqÉfÅ[É^Çë§Ç∑Ç◊Çƒï\ é¶ó ÇÕ1Ç≈ÇÕÇ»Ç¢
				If Tx >= BodyTx AndAlso Tx < EBodyTx Then
					Dim WkTheDispNum As Integer = 秕()
					If De > LastDe - WkTheDispNum Then
						'  1.äÆëSÇ…âÊñ ÇÃç≈â∫çsÇ…Ç»ÇÁÇÒÇ∆Ç∑ÇÈãLêØå‰ÇÍëŒçÙ
						'  2.ç≈å„ÇÃÉÖÅ[ÉeÉBÉäÉeÉBëŒçÙ
						Me.CursorDirection = 4

						WorkBool = 塹(Tx)
					Else
						BlnL = True

						If 蓆 = De _
						   AndAlso 糊(De) = False Then
							蓆 = -1
							AdjustScrlCount()
						End If
					End If
				Else
					BlnL = True
				End If
			End If

			If EBodyN > 0 Then
				' á@ Tx Ç™ï\ÇÃéqÉfÅ[É^Çë§Ç∑Ç◊Çƒï\ é¶ó ÇÕ1Ç≈ÇÕÇ»Ç¢
				If Tx >= EBodyTx AndAlso Tx < TailTx Then
					Dim WkTheDispNum As Integer = 祟()
					If De > LastEDe - WkTheDispNum Then
						'  1.äÆëSÇ…âÊñ ÇÃç≈â∫çsÇ…Ç»ÇÁÇÒÇ∆Ç∑ÇÈãLêØå‰ÇÍëŒçÙ
						'  2.ç≈å„ÇÃÉÖÅ[ÉeÉBÉäÉeÉBëŒçÙ
						Me.CursorDirection = 4

						WorkBool = 塹(Tx)
					Else
						BlnL = True

						If 葆 = De _
						   AndAlso 呉(De) = False Then
							葆 = -1
							AdjustEScrlCount()
						End If


					End If
				Else
					BlnL = True
				End If
			End If
			' The method returns BlnL, and 絮 runs only when it is True.
			If BlnL Then
				絮(item)
			End If
			Return BlnL


		ElseIf keyCode = Keys.End AndAlso (shift And 1) <> 1 Then
			' End and Home, without the Shift bit, reuse codes 3 and 2, the same codes as
			' Ctrl+Down and Ctrl+Up. Only Home clears 巛.
			CursorDirection = 1
			潼 = 3
			Me.拆 = True
			GoTo CheckEnd
		ElseIf keyCode = Keys.Home AndAlso (shift And 1) <> 1 Then
			CursorDirection = 1
			巛 = False
			潼 = 2
			Me.拆 = True
			GoTo CheckEnd
		ElseIf keyCode = Keys.Next AndAlso shift = 0 Then
			' ÉyÅ[ÉWÉ_ÉEÉì
			If 謖 Then
				Return False
			End If

			Me.拆 = True
			' ÅõÉäÉXÉgÇÃèoóÕ
			If Me.蚓 Then
				' ÉäÉXÉg
				If Not ((item.TypeA = 76) = (TypeOf ctl Is ListBox)) Then
					Throw New WorkFrameException("75596,KeyDownManager")
				End If
				If TypeOf ctl Is ListBox Then
					Dim ctlList As ListBox = DirectCast(ctl, ListBox)
					item.StatusC = 1
					If FormPlatform.穉(ctlList) > 0 Then
						item.旧 = 3
						' PageDown on a non-empty ListBox selects index 穉 - 1 and returns, while
						' PageUp selects 0. Other controls, and empty lists, go on to 秬(False) or
						' 祕(False).
						FormPlatform.罅(ctlList, FormPlatform.穉(ctlList) - 1)
						Return False
					End If
				End If
			End If

			Me.秬(False)

		ElseIf keyCode = Keys.Prior AndAlso shift = 0 Then
			' ÉyÅ[ÉWÉAÉbÉv
			If 謖 Then
				Return False
			End If

			Me.拆 = True
			' ÅõÉäÉXÉgÇÃèoóÕ
			If Me.蚓 Then
				' ÉäÉXÉg
				If Not ((item.TypeA = 76) = (TypeOf ctl Is ListBox)) Then
					Throw New WorkFrameException("75598,KeyDownManager")
				End If
				If TypeOf ctl Is ListBox Then
					Dim ctlList As ListBox = DirectCast(ctl, ListBox)
					item.StatusC = 1
					If FormPlatform.穉(ctlList) > 0 Then
						item.旧 = 3
						FormPlatform.罅(ctlList, 0)
						Return False
					End If
				End If
			End If
			Me.祕(False)

		ElseIf keyCode = Keys.ProcessKey Then
			' ProcessKey only sets EditText, and the text is left untouched.
			Me.EditText = True
		ElseIf keyCode = Keys.Delete AndAlso shift <= 2 Then
			Me.拆 = True
			' In Mode 3, Delete only sets 拆 and returns.
			If Me.Mode = 3 Then
				Return False
			End If
			textLen = FormPlatform.簣(ctl).Length
			selLen = FormPlatform.緡(ctl)
			' Delete is ignored in these cases: KeyInOkClass 45, types 73 and 75, type 76 while 蚓
			' holds, or when 半(Mode) or 様(餓, ActiveBlockNo) is False.
			If item.KeyInOkClass = 45 _
					 OrElse item.TypeA = 73 _
					 OrElse item.TypeA = 75 _
					 OrElse Me.蚓 _
					 AndAlso item.TypeA = 76 _
					 OrElse Not item.半(Me.Mode) _
					 OrElse Not FormSuper.様(item.餓, Me.ActiveBlockNo) Then

				Return False
			End If
			Dim checkValue As Object

			' With 款, Delete works only if 硼 accepts a blank. The text is rebuilt around a 儖 blank
			' run, and pos then advances until 硼 accepts the character at pos + 1 or pos reaches
			' Length - 扨.
			If item.款 Then
				If 硼(CType(" ", Char), item.KeyInOkClass) Then
					itemText = DOPL.麦(itemText, pos) _
					  & DOPL.儖(" "c, FormSuper.LenWid(DOPL.醗(itemText, pos + 1))) _
					  & DOPL.假(itemText, pos + 2)

					textLen = itemText.Length - Me.扨
					pos = pos + 1
					While pos < textLen
						ch = DOPL.型(itemText, pos + 1)
						If 硼(ch, item.KeyInOkClass) Then
							Exit While
						End If
						pos = pos + 1
					End While
				Else
					Return False
				End If
			ElseIf selLen = textLen AndAlso textLen <> 0 Then
				' With the whole text selected, the text becomes MaxLength blanks; with 堪 1 the
				' caret goes to MaxLength.
				itemText = DOPL.儖(" "c, item.MaxLength)
				If item.堪 = 1 Then
					pos = item.MaxLength
				End If
			ElseIf item.MaxLength = 0 Then
				itemText = DOPL.麦(itemText, pos) & DOPL.假(itemText, pos + 2)
			ElseIf item.堪 = 0 Then

				' When 勳 is set and more than one character is selected on 栢 5 or 6, the removed
				' span is selLen long; otherwise it is a single position.
				If Not Me.勳 Then
					itemText = DOPL.麦(itemText, pos) _
					  & DOPL.假(itemText, pos + 2) _
					  & DOPL.儖(" "c, FormSuper.LenWid(DOPL.醗(FormPlatform.簣(ctl), pos + 1)))

				Else
					' âììÆçÏïîï™
					If selLen > 1 AndAlso (item.栢 = 6 OrElse item.栢 = 5) _
					   AndAlso Me.勳 Then
						itemText = DOPL.麦(itemText, pos) _
						   & DOPL.假(itemText, pos + selLen + 1) _
						   & DOPL.儖(" "c, FormSuper.LenWid(DOPL.假(FormPlatform.簣(ctl), pos + 1, selLen)))
					Else
						If itemText.Length >= pos + 1 Then
							itemText = DOPL.麦(itemText, pos) _
							  & DOPL.假(itemText, pos + 2) _
							  & DOPL.儖(" "c, FormSuper.LenWid(DOPL.醗(FormPlatform.簣(ctl), pos + 1)))
						End If
					End If
				End If
				' For 樌() items, a value of 赱 equal to zero (integer when 權(), otherwise decimal)
				' empties the text; a Nothing value leaves it unchanged.
				If item.樌() Then
					checkValue = item.赱(itemText)
					item.棡 = item.梃
					If item.權() Then
						If checkValue Is Nothing Then

						Else
							If CType(checkValue, WrpInteger).intValue() = 0 Then
								itemText = String.Empty
							End If
						End If
					Else
						If checkValue Is Nothing Then

						Else
							If CType(checkValue, WrpDecimal).equals(New WrpDecimal(Decimal.Zero)) Then
								itemText = String.Empty
							End If
						End If
					End If
				End If
			Else
				' With 堪 not 0, no selection, 樌() and pos above 0, the deletion targets pos - 1.
				' The blank run is prepended rather than appended.
				delPos = pos
				If selLen = 0 _
				 AndAlso item.堪 = 1 _
				 AndAlso item.樌() _
				 AndAlso pos > 0 Then
					delPos = pos - 1
				End If
				' Deleting a '.' in a 槊() item is refused with a beep in two cases: the
				' reformatted value is longer than MaxLength, or, with 栢 14 and no '-' found by 馬,
				' it is longer than MaxLength - 1.
				If DOPL.型(itemText, delPos + 1) = "."c _
				AndAlso item.槊() Then
					Dim dotValue As Object = item.赱(DOPL.麦(itemText, delPos) & DOPL.假(itemText, delPos + 2))
					Dim lenValue2 As Integer = item.賺(dotValue, CInt(item.梃), True).Trim().Length
					lenValue = lenValue2

					If (lenValue > item.MaxLength OrElse (lenValue > item.MaxLength - 1 AndAlso item.栢 = 14 AndAlso DOPL.馬(itemText, "-") = 0)) Then
						Beep()
						Return False
					End If
				End If
				If Not Me.勳 Then
					itemText = DOPL.儖(" "c, FormSuper.LenWid(DOPL.醗(FormPlatform.簣(ctl), delPos + 1))) _
					  & DOPL.麦(itemText, delPos) _
					  & DOPL.假(itemText, delPos + 2)
				Else
					' âììÆçÏïîï™
					If Me.勳 AndAlso selLen > 1 AndAlso (item.栢 = 6 OrElse item.栢 = 5) Then
						itemText = DOPL.儖(" "c, FormSuper.LenWid(DOPL.假(FormPlatform.簣(ctl), delPos + 1, selLen))) _
						  & DOPL.麦(itemText, delPos) _
						  & DOPL.假(itemText, delPos + selLen + 1)
					Else
						If itemText.Length >= delPos + 1 Then
							itemText = DOPL.儖(" "c, FormSuper.LenWid(DOPL.醗(FormPlatform.簣(ctl), delPos + 1))) _
							  & DOPL.麦(itemText, delPos) _
							  & DOPL.假(itemText, delPos + 2)
						End If
					End If
				End If
				' When the value here is Nothing or zero, the caret moves to textLen; a zero value
				' also empties the text.
				If item.樌() Then
					checkValue = item.赱(itemText)
					If item.權() Then
						If checkValue Is Nothing Then
							pos = textLen
						ElseIf CType(checkValue, WrpInteger).intValue() = 0 Then
							itemText = String.Empty
							pos = textLen
						End If
					Else
						If checkValue Is Nothing Then
							pos = textLen
						ElseIf CType(checkValue, WrpDecimal).equals(New WrpDecimal(Decimal.Zero)) Then
							itemText = String.Empty
							pos = textLen
						End If
					End If
				End If
			End If
			Dim newValue As Object


			' The edited text is parsed by 赱 and formatted back by 賺 using 梃, so TpStr holds the
			' formatted value. 枕 is True while the control text, caret and selection are updated.
			newValue = item.赱(itemText)


			item.棡 = item.梃

			item.TpStr = item.賺(newValue, CInt(item.棡), False)


			枕 = True


			FormPlatform.讃(ctl, item.TpStr)

			鹿(ctl, pos)

			If Me.們 Then
				爵(ctl, 扨)
			Else
				' The 畦 flag is True when SelValid holds, or when 菴 holds with 堪 0, and 款 is not
				' set.
				If (Me.SelValid _
				  OrElse (Me.菴 AndAlso item.堪 = 0)) _
				  AndAlso Not item.款 Then
					item.畦(ctl, True)
				Else
					item.畦(ctl, False)
				End If
			End If
			枕 = False
			item.涵()
			item.StatusC = 1
			FormPlatform.隴(ctl, 撈(1))
			' Item types 67, 73, 75 and 86 also pass 枯 to 駑.
			Select Case item.TypeA
				Case 67, 73, 75, 86
					FormPlatform.駑(ctl, 枯)
			End Select

		ElseIf keyCode = Keys.Insert Then
			' Insert
			If item.TypeA = 73 OrElse item.TypeA = 76 OrElse item.TypeA = 75 Then
				Return False
			End If
			If item.KeyInOkClass = 49 Then
				Return False
			End If

			If item.款 Then
				扨 = 1
				Return False
			End If
			textLen = itemText.Length
			' Insert toggles 扨 between 0 and 1. Turning it on with 堪 1 needs pos above 0 and moves
			' the caret back one; with 堪 0 it needs pos below textLen. Turning it off with 堪 1
			' moves the caret forward by the selection length, which must not pass textLen.
			If 扨 = 0 Then
				扨 = 1
				If item.堪 = 1 Then
					If pos <= 0 Then
						Throw New WorkFrameException("79540,KeyDownManager")
					End If
					鹿(ctl, pos - 1)
				Else
					If pos >= textLen Then

						Throw New WorkFrameException("79550,KeyDownManager")
					End If
				End If
			Else
				扨 = 0
				If item.堪 = 1 Then
					Dim newPos As Integer = pos + FormPlatform.緡(ctl)
					If newPos > textLen Then

						Throw New WorkFrameException("79560,KeyDownManager")
					End If
					鹿(ctl, newPos)
				End If

			End If
			爵(ctl, Me.扨)
		ElseIf Me.們 _
		  AndAlso Me.藪 _
		  AndAlso keyCode = Keys.F4 Then

			' ÉNÉäÉbÉNÇµÇΩÉOÉäÉbÉhÇÃçsÇä™ä◊

			If 擯 IsNot Nothing AndAlso FormPlatform.髱(擯) = False Then
				' F4 under 們 and 藪 beeps and stops when 擯 is set and 髱(擯) is False; otherwise it
				' simply returns False.
				Beep()
				Return False
			End If


		ElseIf (keyCode >= Keys.F1 AndAlso keyCode <= Keys.F12) _
		 OrElse (Me.們 AndAlso keyCode = Keys.F13) Then
			' PxDe and PxEDe are computed as BodyV × De and EBodyV × De before 鎬 and 鴈(109) run.
			PxDe = BodyV * De
			PxEDe = EBodyV * De
			鎬(CInt(keyCode), shift)


			鴈(109)

		ElseIf item.TypeA = 73 Then
			拆 = True
		End If
		' Keys with no branch, and branches that finish without a jump, return False.
		Return False

CheckEnd:
		' All GoTo CheckEnd paths end here, after 潼 and CursorDirection have been set.
		If item.StatusC = 1 Then
			絮(item)
			Return True
		Else
			WorkBool = 娥()
			Return False
		End If
	End Function

	''' <summary>
	''' Chooses between three follow-ups to a key. When DOPL.邇 gives the same result for TpStr and
	''' 貝, StatusC is not 8, and the current row passes 糊 (body range) or 呉 (EBody range), 蛟(True,
	''' True) runs first. In that case, and in the final Else case, 赱(篆(Tx)) goes to 鐇 with 梃 copied
	''' into 棡. In Mode 3 the timer path below runs instead.
	''' </summary>
	Private Sub 絮(ByVal item As ItemBase)
		'Ç±Ç±Ç≈ìæÇÁÇÍÇÈî{ÅiÇ«Ç§Ç≥ÅHÅj
		If DOPL.邇(item.TpStr) = DOPL.邇(item.貝) _
		 AndAlso item.StatusC <> 8 _
		 AndAlso ((Px >= BodyPx AndAlso Px < EBodyPx AndAlso 糊(De)) _
		   OrElse (Px >= EBodyPx AndAlso Px < TailPx AndAlso 呉(De))) Then
			Dim StatusC_Save As Integer
			StatusC_Save = item.StatusC
			蛟(True, True)
			Dim o As Object = item.赱(篆(Tx))
			item.棡 = item.梃
			鐇(Px, o, True)
		ElseIf Mode = 3 Then
			'åªè¥Ç≈ÇÕçsÇÃç≈äOèÛë‘Ç≈ÇÕã≠êßçƒï`âÊÇæÇ™
			'è¨ç∑Ç¢ÇÃÇâÒîöÇ∑ÇÈÇΩÇﬂ
			If Not 嬶(Tx) AndAlso 鰡 Then
				'Ç‹ÇæÇ¬ÇŒÇÌÇ™àÍâÒë≈ÇΩÇÍÇÈñ‚ëŒçÙ
				If 嶂("IndicateE") Then
					' The timer path runs only when 嬶(Tx) is False and 鰡 is set. 嶂("IndicateE")
					' returning True stops it before 舷 changes.
					Return
				End If
				舷 = 9
				' 舷 is set to 9 before 栽 is called with 10 and 鎖 is called on myTimer.
				FormPlatform.栽(myTimer, 10)
				FormPlatform.鎖(myTimer)
			End If
		Else
			Dim o As Object = item.赱(篆(Tx))
			item.棡 = item.梃
			鐇(Px, o, True)
		End If
	End Sub
End Class
