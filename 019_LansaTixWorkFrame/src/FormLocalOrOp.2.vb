' Supplies this form's overrides for four jobs: initializing an item from a control's tag,
' forwarding body and extended-body events to 謳 when RunOptionLocalPiece is on, running the
' closing and closed sequence, and dispatching numeric function codes in mv. The closing path 謌
' stores the hook outcome in 鏈, where 0 denies the close, 1 keeps the form and -1 disposes it. It
' also sets the flags 鐔, 鐚 and 鏤, which 豸 then reads. 謌 calls 豸 itself only when Proc is set and
' CloseCode is 11. Many cases in mv call 趾 first unless 妝 is set.
Option Strict Off
Option Explicit On
Imports System.Windows
Imports System.Windows.Controls

Partial Public MustInherit Class FormLocalOrOp
	Inherits FormPlatform

	''' <summary>
	''' Within this class part, only 謌 assigns this, setting it to 1 when the local piece runs, 峭 or
	''' 畸 holds, and neither 鐔 nor 鏤 is set.
	''' </summary>
	Friend 濬 As Integer

	''' <summary>
	''' Uses the tag path only when 皰 is set and Qx lies past zp or is marked "-" there. It converts
	''' Qx to a control index by segment. For example, with BodyPx=3, BodyV=4 and EBodyV=2, Qx=8
	''' falls in the third band (7 &lt;= 8 &lt; 9), so 贄 gets 8-3-4+EBodyPx. Otherwise the item gets
	''' 吩(Nothing, Mx).
	''' </summary>
	Friend Overrides Sub 譽(ByVal Px As Integer, ByVal Mx As Short)
		Dim Qx As Integer = GetQxFromPx(Px)
		Dim CpTx As Integer
		Dim ItemId As String
		Dim Itm As ItemBase

		If 皰 Then
			' OrElse keeps 碎 from being called when Qx is already past the end of zp.
			If Qx >= zp.Length OrElse DOPL.碎(zp, Qx) = "-"c Then
				If Qx < 0 Then
					Throw New WorkFrameException("88970,InitValTagOrNullHelper")
				ElseIf Qx < BodyPx Then
					CpTx = 贄(Qx)
				ElseIf Qx < BodyPx + BodyV Then
					CpTx = 贄(Qx)
				ElseIf Qx < BodyPx + BodyV + EBodyV Then
					CpTx = 贄(Qx - BodyPx - BodyV + EBodyPx)
				ElseIf Qx < 疉 Then
					CpTx = 贄(Qx - BodyPx - BodyV - EBodyV + TailPx)
				Else
					Throw New WorkFrameException("88980,InitValTagOrNullHelper")
				End If

				ItemId = String.Empty
				' A negative index or a control without a tag both produce an empty ItemId, so 踵
				' always receives a string.
				If CpTx < 0 OrElse 岶(CpTx).Tag Is Nothing Then
					ItemId = String.Empty
				Else
					ItemId = CStr(岶(CpTx).Tag)
				End If
				Itm = nb(Px)
				n4(Px, Itm.踵(ItemId), Mx)
				' Jumping to the end keeps the fallback 吩 call from also running, so exactly one
				' initialization reaches the item.
				GoTo InitValTagOrNullHelper_END
			End If
		End If

		Itm = nb(Px)
		Itm.吩(Nothing, Mx)
InitValTagOrNullHelper_END:
	End Sub


	''' <summary>
	''' Does nothing unless the local piece runs; it then forwards Ty with fixed placeholder
	''' arguments.
	''' </summary>
	Friend Overrides Sub 賣(ByVal Ty As Byte)
		If RunOptionLocalPiece Then
			謳(Ty, -1, False, 0, 0)
		End If
	End Sub


	''' <summary>
	''' 宀 always runs first, and only then is 謳 notified with code 2. CShort raises
	''' OverflowException if De exceeds the Short range.
	''' </summary>
	Friend Overrides Sub 賚(ByVal Px As Integer, ByVal Mx As Short)
		宀(Px, Mx)
		If RunOptionLocalPiece Then
			謳(2, CShort(De), True, Mx, Px)
		End If
	End Sub


	''' <summary>
	''' Mirrors 賚, but runs 孺 and notifies with code 3.
	''' </summary>
	Friend Overrides Sub 賽(ByVal Px As Integer, ByVal Mx As Short)
		孺(Px, Mx)
		If RunOptionLocalPiece Then
			謳(3, CShort(De), True, Mx, Px)
		End If
	End Sub


	''' <summary>
	''' Closing sequence. It first does a pre-step chosen by the local-piece option, then runs hook
	''' 12 and optionally hook 110, whose result becomes 鏈. It then settles a denial, hides the
	''' form, and either closes it or passes e on, depending on Proc and CloseCode.
	''' </summary>
	Friend Overrides Sub 謌(ByVal e As System.ComponentModel.CancelEventArgs, ByVal Proc As Boolean)
		If RunOptionLocalPiece Then
			If 峭 OrElse 畸 Then
				If Not 鐔 AndAlso Not 鏤 Then
					濬 = 1
				End If
			Else
				諡(400)
			End If
		Else
			譚()
		End If

		疔()
		' A failure in i4 is reported through k1 and counted as False, so closing continues
		' instead of propagating the exception.
		Try
			瓱(12)
			WorkBool = i4()
		Catch ex As Exception
			k1(12, ex)
			WorkBool = False
		End Try
		瓠(12)

		' Hook 110 runs only when 碎 yields "L" for za and 9; otherwise, or when it throws, 鏈
		' becomes -1.
		If DOPL.碎(za, 9) = "L"c Then
			Try
				nz(110)
				鏈 = ge()
			Catch ex As Exception
				k1(110, ex)
				鏈 = -1
			End Try
			If 鏈 = 0 Then
				瓠(110)
			Else
				瓣(110)
			End If
		Else
			鏈 = -1
			瓣(110)
		End If

		' A result of 0 is a denial. When Proc is set the denial cannot be honored, so 鏈 is forced
		' to 1. Otherwise e goes to 廈 with True, and the method stops at the next check.
		If 鏈 = 0 Then
			If Proc Then
				If DebugConfig AndAlso CloseCode = 11 Then
					谺(myForm, DOPL.膵() & "画面対応 (" & MainForm & ") の Close の戻り値が CLOSE_Deny ですが､" & " フォームは Closed 状態なので Close を拒否することはできません。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
				End If
				鏈 = 1
			Else
				If e IsNot Nothing Then
					FormPlatform.廈(e, True)
				End If
			End If
		End If

		If 鏈 = 0 Then
			Exit Sub
		End If

		' When FormBaseId is set, the -1 outcome is turned into 1, so a missing or failed hook
		' leaves 豸 on its case 1 path.
		If FormBaseId <> -1 AndAlso 鏈 = -1 Then
			鏈 = 1
		End If

		' Runs only when 姙 holds, both 夾 checks give "1", and 謔(MainFormObj, 4) equals ForAi21.猜.
		' The four values from myForm, plus 猴 and 猊, must be assigned before 狆 reads them.
		If 姙 AndAlso DOPL.礪(夾) = "1"c AndAlso DOPL.硴(夾, 5) = "1"c AndAlso DOPL.謔(MainFormObj, 4).Equals(ForAi21.猜) Then
			ForAi21.猗 = DOPL.禮(myForm)
			ForAi21.倏 = DOPL.禪(myForm)
			ForAi21.狷 = DOPL.秕(myForm)
			ForAi21.狹 = DOPL.秬(myForm)
			ForAi21.猴 = DOPL.諠(" "c, 10)
			ForAi21.猊 = ForAi21.狒()
			ForAi21.猖 = ForAi21.狆(ForAi21.猴, ForAi21.猊, ForAi21.猗, ForAi21.倏, ForAi21.狷, ForAi21.狹)
			ForAi21.狢(ForAi21.猖, ForAi21.猴)
		End If

		' Hiding happens before the Proc branch, so the form is already hidden even when an
		' unknown CloseCode throws below.
		Fadeout()
		myForm.Hide()

		' With Proc, CloseCode 11 runs 豸 directly, 12 sets both flags and calls Close, and any
		' other code throws.
		If Proc Then
			If CloseCode = 11 Then
				豸()
			ElseIf CloseCode = 12 Then
				鏈 = -1
				鐔 = True
				鐚 = True
				myForm.Close()
			Else
				Throw New WorkFrameException("35310,ClosingHelper")
			End If
		Else
			' With no event args, Close is called. With args, 鐔 is set only when 鏈 is not 1, and e
			' goes to 廈 with False.
			If e Is Nothing Then
				鐔 = True
				鐚 = True
				myForm.Close()
			Else
				If 鏈 <> 1 Then
					鐔 = True
				End If
				鐚 = True
				FormPlatform.廈(e, False)
			End If
		End If
	End Sub


	''' <summary>
	''' Acts on the 鏈 value left by 謌; any value other than 1 or -1 does nothing.
	''' </summary>
	Friend Overrides Sub 豸()
		Select Case 鏈
			Case 1
				' On 1 the form stays, so 鐔 is cleared. If 鏤 was already set, this pass conflicts
				' and the method throws.
				If 鐔 Then
					鐔 = False
				End If
				If 鏤 Then
					Throw New WorkFrameException("35360,ClosedHelper")
				End If
			' On -1, 鏤 is marked before Dispose(True). nn runs afterwards unless 峭 or 畸 holds.
			Case -1
				鏤 = True
				Dispose(True)

				If 鏈 = -1 OrElse FormBaseId = -1 Then
					If 峭 OrElse 畸 Then
						Exit Sub
					End If
					nn()
				End If
		End Select
	End Sub


	''' <summary>
	''' When Opr is nonzero, it walks one row of items starting at Px, whose width is BodyV for Ty 2
	''' or EBodyV for Ty 3. Each item gets 咀 for Opr 1 or 呶 for Opr 2; Opr 3 touches nothing.
	''' Example: Px=10 and BodyV=4 visit items 10 to 13. Then, if 贄(Px)=20 and BodyN=5, it calls
	''' 贍(20, 24, Opr).
	''' </summary>
	Friend Overrides Sub 贔(ByVal Px As Integer, ByVal Ty As Byte, ByVal Opr As Integer)
		Dim ItPX As Integer
		Dim ItEndPX As Integer
		Dim Itm As ItemBase
		Dim Qx As Integer

		If Opr <> 0 Then
			ItPX = Px
			Select Case Ty
				Case 2 : ItEndPX = Px + BodyV
				Case 3 : ItEndPX = Px + EBodyV
				' An unknown Ty throws before any item is touched.
				Case Else : Throw New WorkFrameException("17190,PerformSetDeInO")
			End Select
			Do While ItPX < ItEndPX
				Itm = nb(ItPX)
				Select Case Opr
					Case 3
					Case 1 : Itm.咀()
					Case 2 : Itm.呶()
				End Select
				ItPX = ItPX + 1
			Loop
		End If

		Qx = 贄(Px)
		' A negative control index skips both the range call and hook 123.
		If Qx < 0 Then
			Exit Sub
		End If

		Select Case Ty
			Case 2 : 贍(Qx, Qx + BodyN - 1, Opr)
			Case 3 : 贍(Qx, Qx + EBodyN - 1, Opr)
			Case Else : Throw New WorkFrameException("17190,PerformSetDeInO")
		End Select

		' Hook 123 runs only when 碎 yields "L" for za and 22. Its exceptions go to k1, and
		' WorkBool becomes False.
		If DOPL.碎(za, 22) = "L"c Then
			瓩 = 瓮
			Try
				nz(123)
				WorkBool = h7()
			Catch ex As Exception
				k1(123, ex)
				WorkBool = False
			End Try
			瓧(123)
		End If
	End Sub


	''' <summary>
	''' Only controls outside the ranges [鐐, EBodyTx) and [鐇, TailTx) with a nonnegative index reach
	''' 崚, and only for TypeA 79, 67 or 86. The flag passed is bit &amp;H100 of AutoEnter, so an
	''' AutoEnter of &amp;H104 gives True.
	''' </summary>
	Friend Overrides Sub 贖(ByVal Lx As ItemBase)
		Dim FirsTx As Integer

		FirsTx = 贄(Lx.CpPx)

		If FirsTx < 0 Then
		ElseIf FirsTx >= 鐐 AndAlso FirsTx < EBodyTx Then
			' NOP
		ElseIf FirsTx >= 鐇 AndAlso FirsTx < TailTx Then
			' NOP
		Else
			Select Case Lx.TypeA
				Case 79, 67
				Case 86
				Case Else
					Exit Sub
			End Select
			崚(FirsTx, (Lx.AutoEnter And &H100) = &H100)
		End If
	End Sub


	''' <summary>
	''' A nonnegative Tx needs no action. Otherwise the row index is derived from Px: with BodyPx=5,
	''' BodyV=4 and Px=14, 貶 receives (14-5)\4 = 2. Extended-body positions use EBodyPx and EBodyV
	''' instead.
	''' </summary>
	Friend Overrides Sub 赧(ByVal Px As Integer)
		Dim Tx As Integer

		Tx = 贄(Px)
		If Tx >= 0 Then
		ElseIf Tx >= 0 Then
			' NOP
		ElseIf BodyN > 0 AndAlso Px < EBodyPx Then
			貶((Px - BodyPx) \ BodyV, False)
		ElseIf EBodyN > 0 AndAlso Px >= EBodyPx Then
			賈((Px - EBodyPx) \ EBodyV, False)
		End If
	End Sub


	''' <summary>
	''' Shows a message only when DebugConfig is set. The 娉 variant lists one more group of hooks.
	''' </summary>
	Friend Overrides Sub 赭()
		If DebugConfig Then
			If 娉 Then
				谺(myForm, DOPL.膵() & "メソッド ChOprtLater は､" & " フックメソッド Response または Check 類または RelCheck 類または Derived 類の中でないと有効に機能しません。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
			Else
				谺(myForm, DOPL.膵() & "メソッド ChOprtLater は､" & " フックメソッド Response または Check 類または RelCheck 類の中でないと有効に機能しません。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
			End If
		End If
	End Sub


	''' <summary>
	''' With 姙, it resets block 1 and passes the whole control range to 贍 before clearing 嶌. With 癸,
	''' it only clears 嶌.
	''' </summary>
	Friend Overrides Sub 趁()
		If 姙 Then
			kl(5)
			ActiveBlockNo = 1
			贍(0, ControlsC - 1, 0)
			嶌 = -1
		ElseIf 癸 Then
			嶌 = -1
		End If
	End Sub


	''' <summary>
	''' Ty 1 covers controls from 0 up to BodyTx-1, Ty 4 covers TailTx up to ControlsC-1, and any
	''' other Ty throws.
	''' </summary>
	Friend Overrides Sub 贐(ByVal Ty As Byte)
		Select Case Ty
			Case 1
				贍(0, BodyTx - 1, 0)
			Case 4
				贍(TailTx, ControlsC - 1, 0)
			Case Else
				Throw New WorkFrameException("85710,ReInitializeTabStopLocalOrOp")
		End Select
	End Sub


	''' <summary>
	''' Dispatches function code Fk and returns Ｊ. Most cases return 0. Row moves that succeed
	''' return 1, and several cases pass on the result of a called routine. Row tests compute the
	''' current row: Tx=23, BodyTx=8, BodyN=5 and TopDe=10 give 15\5+10 = 13, which is then compared
	''' with LastDe.
	''' </summary>
	Protected Overrides Function mv(ByVal Fk As Integer) As Integer
		Dim Ｊ As Integer
		Dim Ｉ As Integer
		Dim c As Control
		Dim cc As TextBox
		Dim Ss As String


		Select Case Fk
			Case 1
				If Not 妝 Then
					趾()
				End If
				If Mode = 1 AndAlso Not 娉 Then
					Beep()
					Ｊ = 0
				Else
					Ｊ = 険(Mode, False)
				End If

			Case 2
				' Beeps when not 姙 and nothing has changed since the InitValStatus mode; a True
				' result from 譴("Cancel") also ends with 0.
				If (Not 姙 AndAlso InitValStatus = Mode) Then
					Beep()
					Ｊ = 0
				ElseIf 譴("Cancel") Then
					Ｊ = 0
				Else
					If Not 妝 Then
						趾()
					End If
					Select Case Mode
						Case 1
							跂(False, False)
							StatusClear(DriverSuper.STATUSCLEAR_AllClear)
							Ｉ = 1
						Case 2
							跂(False, False)
							Ｉ = 1
						Case 4
							Ｉ = 減()
						Case Else
							Ｉ = 1
					End Select
					Ｊ = Ｉ
				End If

			Case 3
				' Codes 3, 16, 21, 40 and 41 set CloseCode and call 豬; codes 3 and 41 share the
				' value 39.
				CloseCode = 39
				豬(Nothing)
				Ｊ = 0

			Case 4
				If IsCurrentItemIncomplete() Then
					MakeCurrentItemComplete()
				End If
				If 跫() Then
					' Strict < requires a row after the current one; codes 7 and 8 accept the last
					' row with <=.
					If (Tx - BodyTx) \ BodyN + TopDe < LastDe AndAlso Not 坡(De) Then
						研()
						Ｊ = 1
						Exit Select
					End If
				ElseIf 跣() Then
					If (Tx - EBodyTx) \ EBodyN + TopEDe < LastEDe AndAlso Not 垈(De) Then
						研()
						Ｊ = 1
						Exit Select
					End If
				Else
					Beep()
				End If
				Ｊ = 0

			Case 5
				If Not 妝 Then
					趾()
				End If
				硯(False, False)
				Ｊ = 0

			Case 6
				c = DOPL.禧(myForm)
				' Acts only on a focused TextBox with non-empty text. Exceptions are reported to 睹
				' rather than propagated.
				If TypeOf c Is TextBox Then
					cc = DirectCast(c, TextBox)
					Ss = DOPL.諂(cc)
					If DOPL.磆(Ss).Length <> 0 Then
						Try
							DOPL.諛(cc)
						Catch ex As Exception
							DOPL.睹(ex.ToString())
						End Try
					Else
						Beep()
					End If
				End If
				Ｊ = 0

			Case 7
				If IsCurrentItemIncomplete() Then
					MakeCurrentItemComplete()
				End If
				If Not 妝 Then
					趾()
				End If
				If 跫() Then
					If (Tx - BodyTx) \ BodyN + TopDe <= LastDe Then
						跪()
						SetCursor(0)
						Ｊ = 1
						Exit Select
					End If
				ElseIf 跣() Then
					If (Tx - EBodyTx) \ EBodyN + TopEDe <= LastEDe Then
						跪()
						SetCursor(0)
						Ｊ = 1
						Exit Select
					End If
				Else
					Beep()
				End If
				Ｊ = 0

			Case 8
				If 跫() Then
					If (Tx - BodyTx) \ BodyN + TopDe <= LastDe Then
						県()
						If Px >= 0 AndAlso Tx >= 0 Then
							岼(nb(Px), 岶(Tx))
						End If
						Ｊ = 1
						Exit Select
					End If
				ElseIf 跣() Then
					If (Tx - EBodyTx) \ EBodyN + TopEDe <= LastEDe Then
						県()
						If Px >= 0 AndAlso Tx >= 0 Then
							岼(nb(Px), 岶(Tx))
						End If
						Ｊ = 1
						Exit Select
					End If
				Else
					Beep()
				End If
				Ｊ = 0

			Case 9
				kq()
				Ｊ = 0

			Case 10
				If Not 妝 Then
					趾()
				End If
				c = DOPL.禧(myForm)
				If TypeOf c Is TextBox Then
					cc = DirectCast(c, TextBox)
					Ss = DOPL.諂(cc)
					If DOPL.磆(Ss).Length <> 0 Then
						Dim nn1 As ItemBase
						nn1 = nb(Px)
						If nn1.哇() AndAlso nn1.咐() Then
							' Needs 哇 and 咐 on the item, and either not 喇 or 娉 set. When Ix is
							' above zero, the text is rebuilt from the pieces before and after
							' 窗(cc), and 硯 runs if nothing is left.
							If Not nn1.喇 OrElse 娉 Then
								Try
									Dim Ix As Integer
									Ix = DOPL.窈(cc)
									If Ix > 0 Then
										DOPL.諛(cc)
										鎭(cc, DOPL.磅(DOPL.諂(cc), DOPL.窗(cc)) & DOPL.謔(DOPL.諂(cc), DOPL.窗(cc) + Ix + 1))
										If DOPL.諂(cc) Is Nothing OrElse DOPL.磆(DOPL.諂(cc)).Length = 0 Then
											硯(False, False)
										End If
									End If
								Catch ex As Exception
									DOPL.睹(ex.ToString())
								End Try
							Else
								Beep()
							End If
						Else
							Beep()
						End If
					Else
						Beep()
					End If
				End If
				SetCursor(0)
				Ｊ = 0

			Case 11
				kq()
				Ｊ = 0

			Case 12
				If Not 妝 Then
					趾()
				End If
				If Mode < 4 Then
					Beep()
					Ｊ = 0
				Else
					Ｊ = 軒()
				End If

			Case 13
				If IsCurrentItemIncomplete() Then
					MakeCurrentItemComplete()
				End If
				If Not 妝 Then
					趾()
				End If
				If 跫() Then
					If (Tx - BodyTx) \ BodyN + TopDe < LastDe Then
						跌()
					End If
				ElseIf 跣() Then
					If (Tx - EBodyTx) \ EBodyN + TopEDe < LastEDe Then
						跌()
					End If
				Else
					Beep()
				End If
				Ｊ = 0

			Case 14
				If Not 妝 Then
					趾()
				End If
				If 跫() Then
					If (Tx - BodyTx) \ BodyN + TopDe < LastDe Then
						犬()
					End If
				ElseIf 跣() Then
					If (Tx - EBodyTx) \ EBodyN + TopEDe < LastEDe Then
						犬()
					End If
				Else
					Beep()
				End If
				Ｊ = 0

			Case 15
				kq()
				Ｊ = 0

			Case 16
				CloseCode = 1
				豬(Nothing)
				Ｊ = 0

			Case 17
				If Px >= 0 AndAlso Tx >= 0 Then
					Dim nn1 As ItemBase
					nn1 = nb(Px)
					' 珱 stays True only during the rewrite. 哈 must leave the item at Px; otherwise
					' 72802 is thrown before 嶼 runs.
					If nn1.嘶() AndAlso Not nn1.喇 Then
						珱 = True

						nn1.TpStr = DOPL.磅(nn1.TpStr, 帶(Tx)) & 圜(FormSuper.LenWid(DOPL.謔(nn1.TpStr, 帶(Tx) + 1)))
						nn1.哈()
						If nn1.CpPx <> Px Then
							Throw New WorkFrameException("72802,mv")
						End If
						濘(nn1, True)

						嶼(Tx, 澂(1))
						珱 = False
						nn1.吶()
					End If
				End If

				If Mode <> 3 Then
					CursorDirection = 1
					痊 = False
					WorkBool = 痃(Tx)
				End If
				Ｊ = 0

			Case 18
				Ｉ = mw()
				' After mw, hook 122 repeats ki while gd returns True, with Operable False during
				' the loop. Operable is restored to True even after an exception or when the hook
				' is skipped.
				Executing = False
				If DOPL.碎(za, 21) = "L"c Then
					瓩 = 瓮
					Try
						nz(122)
						Operable = False
						Do While gd()
							Ｉ = ki()
						Loop
					Catch ex As Exception
						k1(122, ex)
					End Try
					瓧(122)
				End If
				Operable = True
				Ｊ = Ｉ

			Case 19
				Fadeout()
				myForm.Hide()
				Ｊ = 0

			Case 20
				If Not 妝 Then
					趾()
				End If
				If Mode >= 3 Then
					Ｊ = 幻(True)
				Else
					Beep()
					Ｊ = 0
				End If

			Case 21
				CloseCode = 19
				豬(Nothing)
				Ｊ = 0

			Case 22
				If 譴("Hardcopy") Then
					Ｊ = 0
				Else
					Try
						' Finally restores the Arrow cursor even if 峅 throws.
						myForm.Cursor = System.Windows.Input.Cursors.Wait
						峅()
					Catch ex As Exception
						DOPL.睹(ex.ToString())
					Finally
						myForm.Cursor = System.Windows.Input.Cursors.Arrow
					End Try
					Ｊ = 0
				End If

			Case 23
				If Tx >= 0 Then
					' Qx selects a mark in zq. PxDe and PxEDe are row offsets, so BodyV=4 with
					' De=3 gives 12. Uppercase "H" goes to 諡 only with the local piece, while
					' lowercase "h" runs 讎.
					Qx = 鎰(Tx)
					PxDe = BodyV * De
					PxEDe = EBodyV * De
					Dim ＣＭ As Char
					ＣＭ = DOPL.碎(zq, Qx)
					If RunOptionLocalPiece AndAlso ＣＭ = "H"c Then
						諡(2500)
					ElseIf ＣＭ = "h"c Then
						讎()
					End If
				End If
				Ｊ = 0

			Case 24
				If Not 妝 Then
					趾()
				End If
				If Mode <> 4 Then
					Beep()
					Ｊ = 0
				Else
					Ｊ = 蛞(Mode, 0, True)
				End If
			Case 25
				If IsCurrentItemIncomplete() Then
					MakeCurrentItemComplete()
				End If
				If Not 妝 Then
					趾()
				End If
				If 跫() Then
					If (Tx - BodyTx) \ BodyN + TopDe < LastDe Then
						Ｊ = 跛()
						Exit Select
					End If
				ElseIf 跣() Then
					If (Tx - EBodyTx) \ EBodyN + TopEDe < LastEDe Then
						Ｊ = 跛()
						Exit Select
					End If
				Else
					Beep()
				End If
				Ｊ = 0
			Case 47
				c = DOPL.禧(myForm)
				Ss = DOPL.諂(c)
				If DOPL.磆(Ss).Length <> 0 Then
					Try
						DOPL.諞(c)
					Catch ex As Exception
						DOPL.睹(ex.ToString())
					End Try
					If Px >= 0 AndAlso Tx >= 0 Then
						岼(nb(Px), 岶(Tx))
					End If
				Else
					Beep()
				End If
				Ｊ = 0

			Case 48
				If Not 妝 Then
					趾()
				End If
				c = DOPL.禧(myForm)
				If TypeOf c Is TextBox Then
					cc = DirectCast(c, TextBox)
					Ss = DOPL.諂(cc)
					If DOPL.磆(Ss).Length <> 0 Then
						Dim nn1 As ItemBase
						nn1 = nb(Px)
						If nn1.哇() AndAlso nn1.咐() AndAlso Not nn1.喇 Then
							Try
								DOPL.諞(c)
								硯(False, False)
							Catch ex As Exception
								DOPL.睹(ex.ToString())
							End Try
						Else
							Beep()
						End If
					Else
						Beep()
					End If
				End If
				SetCursor(0)
				Ｊ = 0


			Case 49
				c = DOPL.禧(myForm)
				If TypeOf c Is TextBox Then
					cc = DirectCast(c, TextBox)
					If DOPL.盧() Then
						Dim 四二 As ItemBase
						Dim n As Integer
						Dim Ix As Integer
						四二 = nb(Px)
						If 四二.哇() AndAlso 四二.咐() Then
							n = DOPL.祟(cc)
							' Indexes at or beyond ControlsC go to FormPlatform.貭; other indexes
							' go to the owning item's 嗤.
							If n >= ControlsC Then
								FormPlatform.貭(cc, DOPL.盻())
							Else
								Ix = 鍖(n)
								nb(Ix).嗤(cc)
							End If
						End If
					End If
				End If
				Ｊ = 0

			Case 26
				Ｊ = mw()

			Case 27
				If Not 妝 Then
					趾()
				End If
				If Mode >= 3 Then
					Ｊ = 玄(True)
				Else
					Beep()
					Ｊ = 0
				End If

			Case 28
				Qx = 鎰(Tx)
				PxDe = BodyV * De
				PxEDe = EBodyV * De
				Dim ＣＭ As Char
				ＣＭ = DOPL.碎(zv, Qx)
				If RunOptionLocalPiece AndAlso ＣＭ = "M"c Then
					諡(2800)
				ElseIf ＣＭ = "m"c Then
					瓩 = 瓮
					Try
						瓱(8)
						j1()
					Catch ex As Exception
						k1(8, ex)
					End Try
					瓧(8)
				End If
				Ｊ = 0

			Case 29
				If Not 妝 Then
					趾()
				End If
				If Mode >= 3 Then
					Ｊ = 弦(True)
				Else
					Beep()
					Ｊ = 0
				End If

			Case 30
				If Mode <> 3 Then
					CursorDirection = 1
					痊 = False

					WorkBool = 痃(Tx)
				End If

				Ｊ = 0

			Case 31
				CursorDirection = 1
				痊 = False

				鐓 = 肩(Tx)
				' A negative 肩 result leaves the cursor alone.
				If 鐓 >= 0 Then
					WorkBool = 痃(鐓)
				End If
				Ｊ = 0

			Case 32
				kq()
				Ｊ = 0

			Case 33
				c = DOPL.禧(myForm)
				If TypeOf c Is TextBox Then
					cc = DirectCast(c, TextBox)
					Dim 四二 As ItemBase
					Dim Ix As Integer
					Dim ix1 As Integer
					四二 = nb(Px)
					If 四二.哇() AndAlso 四二.咐() AndAlso DOPL.盧() Then
						Ix = DOPL.祟(cc)
						ix1 = 鍖(Ix)
						If 娉 Then
							If Ix >= ControlsC Then
								FormPlatform.貭(cc, DOPL.盻())
							Else
								nb(ix1).嗤(cc)
							End If
						Else
							Dim Left As String
							Dim LenCntrlSpc As Integer
							Left = DOPL.盻()
							LenCntrlSpc = FormPlatform.幀(cc)
							' A zero 幀 width or an index beyond the controls skips filtering.
							If LenCntrlSpc = 0 OrElse Ix >= ControlsC Then
								FormPlatform.貭(cc, Left)
							Else
								Dim Ss1 As String
								Ss1 = Left
								Left = String.Empty
								Dim Ｋ2 As Integer
								Do While Ss1 IsNot Nothing AndAlso Ss1.Length <> 0
									Dim c1 As Char
									c1 = DOPL.礪(Ss1)
									' The first character rejected by 癜 beeps and returns 0 at
									' once, so nothing is written; null characters are dropped.
									If Not 癜(c1, nb(ix1).KeyInOkClass) Then
										Beep()
										Ｊ = 0
										Return Ｊ
									Else
										If c1 <> ControlChars.NullChar Then
											Left = Left & c1
										End If
									End If
									Ss1 = DOPL.謔(Ss1, 2)
								Loop
								Ｋ2 = LenCntrlSpc - 4
								If FormPlatform.帙(cc) = System.Windows.HorizontalAlignment.Right Then
									Ss1 = FormSuper.RightWid(Left, Ｋ2)
									Dim 幅 As Integer
									幅 = FormSuper.LenWid(Ss1)
									If 幅 < Ｋ2 Then
										Ss1 = 圜(Ｋ2 - 幅) & Ss1
									End If
									' 嗔 is set to 2 before 鎭 writes the text, in both alignments.
									nb(鍖(Ix)).嗔 = 2
									鎭(cc, Ss1)
									嵬(cc, Ｋ2, 麼)
								Else
									Ss1 = FormSuper.LeftWid(Left, Ｋ2)
									Dim 幅 As Integer
									幅 = FormSuper.LenWid(Ss1)
									If 幅 < Ｋ2 Then
										Ss1 = Ss1 & 圜(Ｋ2 - 幅)
									End If
									nb(鍖(Ix)).嗔 = 2
									鎭(cc, Ss1)
								End If
							End If
						End If
					End If
				End If
				Ｊ = 0

			Case 34
				If Not 妝 Then
					趾()
				End If
				If Mode >= 3 Then
					Ｊ = 源(True)
				Else
					Beep()
					Ｊ = 0
				End If

			Case 35
				If Mode <> 3 Then
					CursorDirection = 2
					WorkBool = 疳(Tx)
				End If
				Ｊ = 0

			Case 36
				CursorDirection = 2
				鐓 = 見(Tx)
				If 鐓 >= 0 Then
					' Code 36 moves to one before the position found by 見.
					WorkBool = 痃(鐓 - 1)
				End If
				Ｊ = 0

			Case 37
				Qx = 鎰(Tx)
				PxDe = BodyV * De
				PxEDe = EBodyV * De
				Dim ＣＭ As Char
				ＣＭ = DOPL.碎(zt, Qx)
				If RunOptionLocalPiece AndAlso ＣＭ = "R"c Then
					諡(3100)
				ElseIf ＣＭ = "r"c Then
					讙()
				End If
				Ｊ = 0

			' Codes 51 and 53 change the form size by +10 and -10, and code 52 restores it.
			Case 51	' L.CTRL + ＋
				ResizeForm(10.0)
				Ｊ = 0

			Case 52 ' L.CTRL + ０
				ResetFormSize()
				Ｊ = 0

			Case 53	' L.CTRL + －
				ResizeForm(-10.0)
				Ｊ = 0

			Case 38
				If Mode = 2 Then
					Ｊ = mw()
				Else
					Beep()
					Ｊ = 0
				End If

			Case 50
				If Not 妝 Then
					趾()
				End If
				If Mode = 2 Then
					Beep()
					Ｊ = 0
				Else
					Ｊ = 遣(Mode, False, True)
				End If

			Case 39
				If Not 妝 Then
					趾()
				End If
				If Mode = 2 Then
					Beep()
					Ｊ = 0
				Else
					Ｊ = 遣(Mode, True, True)
				End If

			Case 40
				CloseCode = 29
				豬(Nothing)
				Ｊ = 0

			Case 41
				CloseCode = 39
				豬(Nothing)
				Ｊ = 0

			Case 42
				Qx = 鎰(Tx)
				PxDe = BodyV * De
				PxEDe = EBodyV * De
				If Px >= 0 Then
					賢()
				End If
				Ｊ = 0

			Case 43
				If Not 妝 Then
					趾()
				End If
				' Either 跟 or 跼 leads to the same 跋 call; otherwise the method beeps.
				If 跟() Then
					跋()
				ElseIf 跼() Then
					跋()
				Else
					Beep()
				End If
				Ｊ = 0

			Case 44
				絹()
				Ｊ = 0

			Case 45
				If Not 妝 Then
					趾()
				End If
				If Mode = 3 Then
					Ｊ = 権(Mode, 0, True)
				Else
					Beep()
					Ｊ = 0
				End If

			Case 46
				kq()
				Ｊ = 0

			' Any Fk without a case, such as 0, throws 72810 instead of returning.
			Case Else
				Throw New WorkFrameException("72810,mv")
		End Select
		Return Ｊ
	End Function
End Class
