''' <summary>
''' Holds the item classes that copy, assign, serialize and restore a field's value and state.
''' ItemBase's setValue checks the value's type against the item's kind, then hands it to 速. 速
''' either stores the value in cuVal and updates the item's status, or diverts it to 喜.sy when 喜.秉
''' names this item. ItemLclCnt's 像 and 糟 write and read the same byte layout, so each write added
''' to one needs a matching read at the same point in the other. Both branch the same way on 喜.涙, on
''' 栢 and on 喜.評.
''' </summary>
Friend Class IOPL
End Class

Partial Public NotInheritable Class ItemBase
	Inherits ItemCentral
	Public Const CHECK_OK = 0
	Public Const CHECK_NG = 1
	Public Shared ReadOnly PROMPT_NoValue As String = Nothing
	Public Shared ReadOnly UNPROMPT_NoValue As String = Nothing
	Protected Friend Sub New(ByVal form As FormBase)
		MyBase.New(form)
	End Sub
	''' <summary>
	''' Copies layout and type settings to target and places it at position. Runtime state is reset
	''' instead of copied: status 0, ExStatus 0, exVal Nothing, 獲 0, 歌 0 and Incoherent False.
	''' </summary>
	Friend Sub 他(ByVal target As ItemBase, ByVal position As Integer)
		喜.餅("CopyIB")
		target.畢 = 畢
		target.MaxLength = MaxLength
		target.AutoEnter = AutoEnter
		target.KeyInOkClass = KeyInOkClass
		target.款 = 款
		target.堪 = 堪
		target.栢 = 栢
		target.肝(0)
		target.ExStatus = 0
		target.譟(豈())
		target.鵜 = 鵜
		target.緯(TypeA)
		target.exVal = Nothing
		target.褐 = 褐
		target.獲 = 0
		target.FormatChr = FormatChr
		target.餓 = 餓
		target.溢(position)
		target.Incoherent = False
		target.歌 = 0
	End Sub

	''' <summary>
	''' Each branch accepts a value only when the matching predicate allows that type for this item.
	''' String input goes through 喜.na and 沍 before it is stored. Nothing is always passed straight
	''' through.
	''' </summary>
	Public Sub setValue(ByVal value As Object)
		喜.餅("setValue")
		If value Is Nothing Then
			速(Nothing)
		ElseIf TypeOf value Is String AndAlso 櫚() Then
			速(沍(喜.na(CStr(value))))
		ElseIf TypeOf value Is WrpDecimal AndAlso 槊() Then
			速(value)
		ElseIf TypeOf value Is WrpInteger AndAlso 權() Then
			速(value)
		ElseIf TypeOf value Is WrpBoolean AndAlso 楙() Then
			速(value)
		ElseIf 椪() Then
			速(value)
		Else
			' Reached when no predicate accepts the runtime type of value, including a String on
			' an item where 櫚() is False.
			Throw New WorkFrameException("｢パラメタの型に誤りがあります (setValue)｣")
		End If
	End Sub

	''' <summary>
	''' 喜.枕 stays True while the value is applied, and is cleared again at the end. It is not
	''' cleared if 喜.ng, 喜.nl or 柩 throws.
	''' </summary>
	Friend Sub 速(ByVal newValue As Object)

		If 喜.呰 Then
			Throw New WorkFrameException("｢Init フックメソッドの中なので使用できません (setValue)｣")
		End If
		喜.枕 = True

		Dim ov As Object
		If 樌() AndAlso 喜.們 AndAlso DOPL.謹(喜.流) = "1"c Then
			Dim sp As Integer = DOPL.馬(FormatChr, ".")
		End If

		' The formatted-string path through 柩 needs every condition here: the 喜.流 flag, a String
		' value, a non-empty FormatChr and 款. Any other value goes through 喜.ng when 喜.俐 is set.
		If 喜.們 AndAlso DOPL.謹(喜.流) = "1"c AndAlso TypeOf newValue Is String AndAlso FormatChr IsNot Nothing AndAlso FormatChr.Length <> 0 AndAlso 款 Then
			ov = 柩(CStr(newValue))
		Else
			ov = newValue
			If 喜.俐 Then
				ov = 喜.ng(Me, ov)
			End If
		End If

		' When 喜.秉 is non-negative and equals this item's CpPx, the value goes to 喜.sy, and cuVal,
		' TpStr and the status stay unchanged.
		Dim fitg As Boolean = 喜.秉 >= 0 AndAlso 喜.秉 = CpPx
		If fitg Then
			喜.sy = ov
		Else
			' Calls 肝(6) unless 猫 finds the value unchanged and StatusC is already 6, so an
			' unchanged value does not repeat the call.
			If Not (猫(cuVal, ov) AndAlso StatusC = 6) Then
				肝(6)
			End If
			cuVal = ov
			TpStr = 賺(cuVal)
			' The 喜.nl notification is skipped only for TypeA 86.
			If TypeA <> 86 Then
				喜.nl(Me)
			End If
		End If

		Incoherent = True
		喜.枕 = False
		喜.InitValStatus = 0

	End Sub

End Class


Public MustInherit Class ItemCentral
	Inherits ItemLocalOrOp
	Friend Sub New(ByVal form As FormBase)
		MyBase.New(form)

	End Sub
End Class


Partial Public MustInherit Class ItemLclCnt
	Inherits ItemSuper

	'**************************************************************************************************************
	' ｼﾘｱﾗｲｽﾞ用
	'**************************************************************************************************************
	Private Const D_IA2 As Byte = 0
	Private Const D_IA3 As Byte = 1
	Private Const D_IAX As Byte = 2
	Private Const D_IA4 As Byte = 4

	Friend Sub New(ByVal form As FormBase)
		MyBase.New(form)
	End Sub

	Friend Sub 像(ByVal writer As IO.BinaryWriter)
		Dim coVal As String
		Dim exString As String
		喜.筆(writer, CpPx + 1)
		If Not 喜.涙 Then

			' Bit 1 of 歌 mirrors bit 1 of AutoEnter. Bits 2, 4 and 8 decide which optional fields
			' follow the flag byte. 糟 reads them in the same order.
			If (AutoEnter And 1) = 1 Then
				歌 = 歌 Or 1
			Else
				歌 = 歌 And Not 1
			End If
			喜.脳(writer, CByte(歌))
			If (歌 And 2) = 2 Then
				喜.躱(writer, EmptyIfNothing(FormatChr))
			End If
			If (歌 And 4) = 4 Then
				喜.被(writer, CShort(MaxLength + 1))
			End If
			If (歌 And 8) = 8 Then
				喜.庇(writer, KeyInOkClass)
			End If
			歌 = 0

		End If

		' 栢 selects the value encoding. 1, 3, 5, 6 and 7 are written as strings, 12 and 14 through
		' 範, 10 as an integer, 21 as a boolean and 31 as an object. Any other code throws.
		Select Case 栢
			Case 1, 3, 5, 6, 7

				If cuVal Is Nothing Then
					coVal = String.Empty
				Else
					coVal = CStr(cuVal)
				End If
				喜.躱(writer, EmptyIfNothing(coVal))

				If exVal Is Nothing Then
					exString = String.Empty
				Else
					exString = CStr(exVal)
				End If
				喜.躱(writer, EmptyIfNothing(exString))
			Case 12, 14
				coVal = "数値"
				喜.範(writer, cuVal)
				exString = "数値"
				喜.範(writer, exVal)
			' A presence byte of 0 means Nothing. A byte of 4 is followed by the 4-byte integer.
			Case 10
				If cuVal Is Nothing Then
					coVal = String.Empty
					喜.脳(writer, 0)
				Else
					coVal = DOPL.冩(CType(cuVal, WrpInteger).intValue)
					喜.脳(writer, 4)
					喜.庇(writer, CType(cuVal, WrpInteger).intValue)
				End If
				If exVal Is Nothing Then
					喜.脳(writer, 0)
				Else
					喜.脳(writer, 4)
					喜.庇(writer, CType(exVal, WrpInteger).intValue)
				End If
			' Each value is one byte: 0 for Nothing, 1 for True, 2 for False.
			Case 21
				If cuVal Is Nothing Then
					coVal = String.Empty
					喜.脳(writer, 0)
				Else
					If CType(cuVal, WrpBoolean).booleanValue Then
						coVal = "True"
						喜.脳(writer, 1)
					Else
						coVal = "False"
						喜.脳(writer, 2)
					End If
				End If
				If exVal Is Nothing Then
					喜.脳(writer, 0)
				Else
					If CType(exVal, WrpBoolean).booleanValue Then
						喜.脳(writer, 1)
					Else
						喜.脳(writer, 2)
					End If
				End If
			Case 31
				coVal = "Object"
				喜.偰(writer, cuVal)
				喜.偰(writer, exVal)

			Case Else
				Throw New WorkFrameException("1511,SerializeItem")
		End Select

		' These range checks keep each packed field below 9 (Modified below 5), so the base-9
		' packing below cannot overflow.
		If StatusC >= 9 OrElse StatusC < 0 Then Throw New WorkFrameException("1512,SerializeItem")
		If 含 >= 9 OrElse 含 < 0 Then Throw New WorkFrameException("1513,SerializeItem")
		If ExStatus >= 9 OrElse ExStatus < 0 Then Throw New WorkFrameException("1514,SerializeItem")
		If Modified >= 5 OrElse Modified < 0 Then Throw New WorkFrameException("1515,SerializeItem")

		Dim iE As Integer = 0
		If 喜.評 Then
			If Me.TpStr <> 賺(cuVal) Then iE += 1 << 14
			If Me.莫 IsNot Nothing AndAlso (Me.莫.Length <> 0) Then iE += 1 << 13
			If Me.獲 <> 0 Then iE += 1 << 12
			' Packs four base-9 digits under three flag bits. The largest packed value is
			' 4*729+8*81+8*9+8 = 3644, below 4096 (bit 12). With all flags set the total is 32316,
			' which still fits the Short.
			iE = iE + (729 * Modified + 81 * StatusC + 9 * 含 + ExStatus)

			喜.被(writer, CShort(iE))
			' The optional payloads follow in flag order, bit 14 then 13 then 12. Each flag is
			' subtracted after it is tested.
			If iE >= 1 << 14 Then
				喜.躱(writer, EmptyIfNothing(TpStr))
				iE -= 1 << 14
			End If
			If iE >= 1 << 13 Then
				喜.躱(writer, EmptyIfNothing(莫))
				iE -= 1 << 13
			End If
			If iE >= 1 << 12 Then
				喜.庇(writer, 獲)
				iE -= 1 << 12
			End If

		Else
			喜.鈍(writer, StatusC)
			喜.鈍(writer, 含)
			喜.鈍(writer, ExStatus)
			喜.躱(writer, EmptyIfNothing(TpStr))
			喜.躱(writer, EmptyIfNothing(莫))
			喜.庇(writer, 獲)
		End If

		' Only the high byte of iri.朖 and the low byte of 畢 go into this value. 糟 splits it back
		' the same way.
		Dim iri As RepItem = 喜.溜(喜.有(CpPx))

		喜.筆(writer, (iri.朖 And &HFF00I) + (畢 And &HFFI))

		If FormLclCnt.匇 Then DOPL.斟("  iH(" & DOPL.冩(CpPx) & ")=" & DescribeItem(coVal))
	End Sub

	Friend Sub 糟(ByVal reader As IO.BinaryReader)

		Dim coVal As String = String.Empty
		If Not 喜.涙 Then
			歌 = 喜.芭(reader)
			If (歌 And 1) = 1 Then
				瑛(1)
			Else
				噂(&HFFFEI)
			End If

			If (歌 And 2) = 2 Then
				FormatChr = 喜.洒(reader)
			End If
			If (歌 And 4) = 4 Then
				MaxLength = CShort(喜.発(reader) - 1)
			End If
			If (歌 And 8) = 8 Then
				KeyInOkClass = CShort(喜.駁(reader))
			End If
			歌 = 0

		End If

		Select Case 栢
			Case 1, 3, 5, 6, 7
				coVal = 喜.洒(reader)
				' String kinds are rebuilt through 喜.na, the same conversion setValue applies to
				' String input.
				cuVal = 喜.na(coVal)
				Dim exString As String = 喜.洒(reader)
				exVal = 喜.na(exString)
			Case 12, 14
				cuVal = 喜.剥(reader)
				exVal = 喜.剥(reader)
			Case 10
				Select Case 喜.芭(reader)
					Case 0
						coVal = String.Empty
						cuVal = Nothing
					Case Else
						Dim iVal As Integer = 喜.駁(reader)
						coVal = DOPL.冩(iVal)
						cuVal = New WrpInteger(iVal)
				End Select
				Select Case 喜.芭(reader)
					Case 0
						exVal = Nothing
					Case Else
						exVal = New WrpInteger(喜.駁(reader))
				End Select
			Case 21
				Select Case 喜.芭(reader)
					Case 0
						coVal = String.Empty
						cuVal = Nothing
					Case 1
						coVal = "True"
						cuVal = New WrpBoolean(True)
					Case 2
						coVal = "False"
						cuVal = New WrpBoolean(False)
				End Select
				Select Case 喜.芭(reader)
					Case 0
						exVal = Nothing
					Case 1
						exVal = New WrpBoolean(True)
					Case 2
						exVal = New WrpBoolean(False)
				End Select
			Case 31
				coVal = "Object"
				cuVal = 喜.仡(reader)
				exVal = 喜.仡(reader)

			Case Else
				Throw New WorkFrameException("1510,DeSerializeItem")
		End Select

		If 喜.評 Then
			Dim iE As Integer = 喜.発(reader)
			' If bit 14 is absent, TpStr is recomputed from the value just read, matching the
			' writer, which sets that bit only when TpStr differs from 賺(cuVal).
			If iE >= 1 << 14 Then
				TpStr = 喜.洒(reader)
				iE -= 1 << 14
			Else
				TpStr = 賺(cuVal)
			End If
			If iE >= 1 << 13 Then
				莫 = 喜.洒(reader)
				iE -= 1 << 13
			Else
				莫 = String.Empty
			End If
			If iE >= 1 << 12 Then
				獲 = 喜.駁(reader)
				iE -= 1 << 12
			Else
				獲 = 0
			End If
			' Worked example: a packed 3616 gives Modified 4 (3616\729), remainder 700, StatusC 8
			' (700\81), remainder 52, 含 5 (52\9) and ExStatus 7.
			Modified = CShort(iE \ 729)
			iE = iE - 729 * Modified

			StatusC = CShort(iE \ 81)
			含 = CShort((iE - 81 * StatusC) \ 9)
			ExStatus = CShort(iE Mod 9)

		Else
			StatusC = 喜.渤(reader)
			含 = 喜.渤(reader)
			ExStatus = 喜.渤(reader)

			TpStr = 喜.洒(reader)
			莫 = 喜.洒(reader)
			獲 = 喜.駁(reader)
		End If

		Dim ilo As Integer = 喜.反(reader)
		Dim iri As RepItem = 喜.溜(喜.有(CpPx))

		' The stream's high byte replaces the high byte of iri.朖, whose own low byte is kept. The
		' stream's low byte becomes 畢.
		iri.朖 = (ilo And &HFF00I) + (iri.朖 And &HFFI)
		畢 = (ilo And &HFFI)


		謠()

		If FormLclCnt.匇 Then DOPL.斟("  ItemHolder(" & DOPL.冩(CpPx) & ")=" & DescribeItem(coVal))

		' A restored item is marked coherent, while 速 marks an item incoherent after assignment.
		Incoherent = False
	End Sub

	''' <summary>
	''' Builds the trace text written when FormLclCnt.匇 is set.
	''' </summary>
	Private Function DescribeItem(ByVal valueText As String) As String
		DescribeItem = " CpPx=" & DOPL.冩(CpPx) & _
			", cuValString=""" & valueText & """" & _
			",StatusC=" & DOPL.冩(CInt(StatusC))
	End Function
	''' <summary>
	''' Keeps Nothing out of the string writes. The reader then gets back an empty string, not
	''' Nothing.
	''' </summary>
	Private Shared Function EmptyIfNothing(ByVal text As String) As String
		If text Is Nothing Then
			EmptyIfNothing = String.Empty
		Else
			EmptyIfNothing = text
		End If
	End Function

End Class
