''' <summary>
''' Handles pasting into a text box. The incoming text is filtered to accepted characters, fitted to
''' the field's width and written back. When 嚀 is 1 the text is formatted as a whole; otherwise it
''' is spliced in among the existing text. 嚴 holds a post-processing flag, taken from the constants
''' below, and is set to 中 just before each write. 嚮 and 嚥 convert between the stored numeric
''' iImeMode code and the Windows Forms ImeMode, so their pairs must match.
''' </summary>
Public MustInherit Class ItemPlatform
	Inherits ItemLclCnt
	' 自動FormatC用後処理フラグ
	Friend Const 無 As Short = 0
	Friend Const 有 As Short = 1
	Friend Const 中 As Short = 2
	Friend Const 十 As Short = 3

	''' <summary>
	''' Post-processing flag; it holds one of 無, 有, 中 or 十.
	''' </summary>
	Friend 嚴 As Short = 無

	Friend 圀 As Boolean = False

	Friend Sub New(ByVal itemForm As FormBase)
		MyBase.New(itemForm)
	End Sub

	'****************************************
	' 機能：自動FormatC ｲﾍﾞﾝﾄ : KeyPress               *
	' 引数：TextBox                                *
	' 戻値：なし                                   *
	' 機能：Leave時のﾌｫｰﾏｯﾄ                         *
	'****************************************
	Friend Sub 嚶(ByVal ctl As TextBoxBase)

		'処理には入らない
		If Not DOPL.canPaste() Then
			' When there is nothing to paste, the control's text is left untouched.
			Exit Sub
		End If

		'フォーマットクリア
		Dim framBuf As String = System.String.Empty 'SPC-B
		Dim tmp As String

		tmp = DOPL.矍()
		Do While ((tmp IsNot Nothing) AndAlso (tmp.Length <> 0))
			Dim ch As Char = DOPL.祟(tmp)
			' Null characters are dropped, as are characters that 嚏.錮 rejects for KeyInOkClass.
			' Under class 78 a full-width space is kept as two half-width spaces.
			If (嚏.錮(ch, KeyInOkClass) AndAlso (ch <> Chr(0))) Then
				If ((ch = "　"c) AndAlso (KeyInOkClass = 78)) Then
					framBuf += "  "
				Else
					framBuf += CStr(ch)
				End If
			End If
			tmp = DOPL.諠(tmp, 2)
		Loop

		Dim maxLengthPri As Integer = MaxLength
		If (maxLengthPri = 0) Then
			' With no MaxLength set, the limit becomes the width of the filtered text, so all of
			' it fits.
			maxLengthPri = FormSuper.LenWid(framBuf)
		End If

		' Nothing is written when the limit is still zero, for example when the filtered text is
		' empty and no MaxLength is set.
		If (maxLengthPri = 0) Then Exit Sub

		If (嚀 = 1) Then
			Dim lenCnt As Integer
			Dim PutData As String = System.String.Empty
			' Takes the rightmost lenCnt width of the text and shrinks it until the result fits
			' the limit. Example: with limit 5 and text "1234567", if the format turns "34567"
			' into "34,567" (width 6), the next pass tries "4567", which gives "4,567" (width 5)
			' and is kept.
			For lenCnt = maxLengthPri To 0 Step -1
				If ((FormatChr IsNot Nothing) AndAlso (FormatChr.Length <> 0)) Then
					Try
						If (咸() = True) Then
							'数値型の場合FORMAT
							Dim 桁あふれ監査結果 As WrpDecimal = New WrpDecimal(FormSuper.RightWid(framBuf, lenCnt))
							PutData = FormBase.FormatAndRound(桁あふれ監査結果, FormatChr)
						ElseIf (咥() = True) Then
							PutData = FormBase.FormatAndRound(DOPL.誦(FormSuper.RightWid(framBuf, lenCnt)), FormatChr)
						Else
							'数値型以外の場合FORMATしない
							If ((嚆 = 1) OrElse (嚆 = 6)) AndAlso ((FormatChr IsNot Nothing) AndAlso (FormatChr.Length <> 0)) Then
								PutData = FormatCHelper(DOPL.禹(FormSuper.RightWid(framBuf, lenCnt)))
							ElseIf (嚆 <> 31) Then
								' When 嚆 is 31 on this path, PutData keeps its value from the
								' previous pass, which is empty on the first pass.
								PutData = FormSuper.RightWid(framBuf, lenCnt)
							End If
						End If
					Catch ex As Exception
						'システムに起因する例外の場合、転記中止してエラーを記録
						DOPL.碪(ex.ToString)
						PutData = FormSuper.RightWid(framBuf, lenCnt)
					End Try
				Else
					PutData = FormSuper.RightWid(framBuf, lenCnt)
				End If

				' At lenCnt 0 the slice is empty, so the loop ends there at the latest.
				If (FormSuper.LenWid(PutData) <= maxLengthPri) Then Exit For
			Next

			嚴 = 中
			嚏.鑼(ctl, PutData)
			嚏.幃(ctl, maxLengthPri, 嚏.濮)
		Else
			'カンマや小数点の削除
			If ((FormatChr IsNot Nothing) AndAlso (FormatChr.Length <> 0)) Then
				' For 嚆 3 the text is cut to the width of FormatChr once its date separators are
				' removed.
				If (嚆 = 3) Then
					Dim lp1 As Integer = FormSuper.LenWid(FormBase.RemoveDateSeparators(FormatChr))
					framBuf = FormSuper.LeftWid(framBuf, lp1)
				End If
			End If

			Dim swBufFore As String
			Dim swBufRear As String = System.String.Empty
			Dim lenCnt As Integer
			If (嚏.孀 = True) Then
				If (嚆 = 1) OrElse (嚆 = 6) OrElse (嚆 = 5) Then
					Dim rearL As Integer = DOPL.繝(ctl)
					' Text after the insertion point is kept only for 嚆 1, 6 or 5, and only when
					' DOPL.繝 returns at least 2.
					If (rearL >= 2) Then
						swBufRear = DOPL.諠(DOPL.諍(CType(ctl, Control)), DOPL.繖(ctl) + rearL + 1)
					End If
				End If
			End If

			'開始位置形成
			If (嚏.孀 = True) Then
				swBufFore = DOPL.秬(DOPL.諍(CType(ctl, Control)), DOPL.繖(ctl))
			Else
				swBufFore = System.String.Empty
			End If

			Dim len As Integer = 0
			' wchar starts as Chr(0) on every pass, so the inner test always passes and one
			' character is taken per pass. Once the buffer is empty, the remaining positions are
			' padded with spaces.
			For lenCnt = DOPL.繖(ctl) + 1 To maxLengthPri
				Dim wchar As Char = Chr(0)
				If framBuf Is Nothing OrElse framBuf.Length = 0 Then
					wchar = " "c
				Else
					If (wchar = " "c) OrElse (wchar = Chr(0)) OrElse 嚏.錮(wchar, KeyInOkClass) Then
						wchar = DOPL.祟(framBuf)
						framBuf = DOPL.諠(framBuf, 2)
					End If
				End If
				If (wchar <> Chr(0)) Then
					len += FormSuper.LenWid(System.String.Empty & CStr(wchar))
				End If

				' len counts only the pasted characters. A character that would push past the
				' limit is not added, and the loop stops.
				If (len > maxLengthPri) Then
					Exit For
				Else
					If (wchar <> Chr(0)) Then
						swBufFore = swBufFore & CStr(wchar)
					End If
				End If

				If (len = maxLengthPri) Then
					Exit For
				End If
			Next
			嚴 = 中
			嚏.鑼(ctl, FormSuper.LeftWid(swBufFore & swBufRear, maxLengthPri))
			嚏.幃(ctl, 0, 嚏.濮)
		End If
	End Sub

	'****************************************
	' 機能：ImeModeプロパティをコードに変換する           *
	' 引数：なし                                   *
	' 戻値：ImeMode                                *
	' 機能：ImeModeプロパティをコマンドコードに変換       *
	'****************************************
	Friend Function 嚮() As ImeMode
		' Unknown codes throw. These pairs must match those in 嚥 so that a stored code reads back
		' as the same mode.
		Select Case (iImeMode)
			Case 65 : Return System.Windows.Forms.ImeMode.AlphaFull
			Case 97 : Return System.Windows.Forms.ImeMode.Alpha
			Case 75 : Return System.Windows.Forms.ImeMode.Katakana
			Case 107 : Return System.Windows.Forms.ImeMode.KatakanaHalf
			Case 72 : Return System.Windows.Forms.ImeMode.Hiragana
			Case 68 : Return System.Windows.Forms.ImeMode.Disable
			Case 78 : Return System.Windows.Forms.ImeMode.NoControl
			Case 79 : Return System.Windows.Forms.ImeMode.On
			Case 45 : Return System.Windows.Forms.ImeMode.Off
			Case Else
				Throw New WorkFrameException("937380,getImeMode")
		End Select
	End Function

	'****************************************
	' 機能：ImeCodeコードをプロパティに変換する           *
	' 引数：ImeMode                                *
	' 戻値：なし                                   *
	' 機能：ImeCodeコードをImeModeプロパティに変換       *
	'****************************************
	Friend Sub 嚥(ByVal imeModeValue As ImeMode)
		' Inverse of 嚮; any mode outside the nine listed throws.
		Select Case (imeModeValue)
			Case System.Windows.Forms.ImeMode.AlphaFull : iImeMode = 65
			Case System.Windows.Forms.ImeMode.Alpha : iImeMode = 97
			Case System.Windows.Forms.ImeMode.Katakana : iImeMode = 75
			Case System.Windows.Forms.ImeMode.KatakanaHalf : iImeMode = 107
			Case System.Windows.Forms.ImeMode.Hiragana : iImeMode = 72
			Case System.Windows.Forms.ImeMode.Disable : iImeMode = 68
			Case System.Windows.Forms.ImeMode.NoControl : iImeMode = 78
			Case System.Windows.Forms.ImeMode.On : iImeMode = 79
			Case System.Windows.Forms.ImeMode.Off : iImeMode = 45
			Case Else
				Throw New WorkFrameException("937390,setImeCode")
		End Select
	End Sub

End Class
