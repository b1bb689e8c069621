' Adds ini-file lookup, process and message-loop helpers, version strings, path and name
' splitting, Shift_JIS-filtered clipboard access and small wrappers to DOPL. GetIniValue reuses
' the file functions of the other part: OpenInputFile, 羞 and IsEndOfFile read the file, and
' CloseInputFile releases it on each way out. The path found is cached in IniFilePath for later
' calls. 矍 filters clipboard text according to the mode held in 舩, and 碪 returns at once, so every
' exception text passed to it is dropped.
Option Explicit On

Imports LansaTix.WorkFrame
Imports System.IO
Imports System.Text

Namespace Global.LansaTix
	Partial Friend Class DOPL
		'■iniファイルから値を取得します.
		'(備考)
		'(1)MANDALA.ini, なければTRIPLEE.iniを探し, 見つからなければ既定値を返します.
		Friend Shared Function GetIniValue(ByVal key As String, ByVal defaultValue As String, ByVal baseDir As String) As String
			Dim iniPath As String

			' A cached IniFilePath is tried first. Nothing or empty starts the search at
			' MANDALA.ini in baseDir, which is used as a plain prefix and so needs its trailing
			' separator.
			If IniFilePath IsNot Nothing AndAlso IniFilePath.Length <> 0 Then
				iniPath = IniFilePath
			Else
				iniPath = baseDir & "MANDALA.ini"
			End If

			'ファイルオープン制御.
			Dim iniFile As OpenedInputFile = Nothing
			Do
				iniFile = OpenInputFile(iniPath)
				If iniFile IsNot Nothing Then
					IniFilePath = iniPath
					Exit Do
				End If
				' When the main file cannot be opened but its "~2" work copy can, the copy is
				' closed, moved over the main name and reopened. A failed move is ignored and the
				' search goes on with the next name.
				iniFile = OpenInputFile(iniPath & "~2") '作業用ファイル
				If iniFile IsNot Nothing Then
					CloseInputFile(iniFile)
					Try
						MoveFile(iniPath & "~2", iniPath)
						iniFile = OpenInputFile(iniPath)
						If iniFile IsNot Nothing Then
							IniFilePath = iniPath
							Exit Do
						End If
					Catch ex As Exception
						碪(ex.ToString)
					End Try
				End If

				' After TRIPLEE.ini also fails, the cache is reset to empty and the default
				' returned, so a search starting from MANDALA.ini tries at most two names.
				If iniPath.Equals(baseDir & "TRIPLEE.ini") Then
					IniFilePath = String.Empty
					Return defaultValue
				End If
				iniPath = baseDir & "TRIPLEE.ini"
			Loop

			Dim inSection As Boolean = False
			' Keys match case-insensitively as "KEY=" at the start of a trimmed line, so a space
			' before "=" prevents a match. Only lines inside a section named like the ini file's
			' base name, [MANDALA] or [TRIPLEE] count, and lines before any header are skipped.
			' The first match wins; its value keeps its case, with one pair of surrounding quotes
			' removed, e.g. mode="abc" for key "Mode" gives abc.
			Dim prefix As String = key.ToUpper & "="
			While Not IsEndOfFile(iniFile)
				Dim line As String = 禹(羞(iniFile))
				Dim upperLine As String = line.ToUpper
				Dim sectionName As String = RemoveExtension(FileNameOf(IniFilePath)).ToUpper
				If upperLine.Equals("[" & sectionName & "]") Then
					inSection = True
				ElseIf upperLine.Equals("[MANDALA]") OrElse upperLine.Equals("[TRIPLEE]") Then
					inSection = True
				ElseIf upperLine.StartsWith("[") Then
					inSection = False
				ElseIf inSection Then
					Dim prefixLength As Integer = prefix.Length
					If upperLine.StartsWith(prefix) Then
						Dim value As String = 諠(line, prefixLength + 1)
						value = Unquote(value)
						CloseInputFile(iniFile)
						Return value
					End If
				End If
			End While
			CloseInputFile(iniFile)
			Return defaultValue

		End Function

		''' <summary>
		''' Returns Nothing instead of throwing when the process list cannot be read, so callers
		''' must check for Nothing as well as for an empty array.
		''' </summary>
		Friend Shared Function GetProcessesSafe(ByVal processName As String) As Process()
			Try
				Return Process.GetProcessesByName(processName)
			Catch ex As Exception
				碪(ex.ToString)
				Return Nothing
			End Try
		End Function

		Friend Shared Sub DoEvents()
			System.Windows.Forms.Application.DoEvents()
			Return
		End Sub

		Friend Shared Sub 磔()
			DoEvents()
		End Sub

		''' <summary>
		''' The generator is created on first use and then reused. Ticks mod &amp;H4000000 keeps the
		''' seed below 67108864, so CInt cannot overflow; the result lies from 0 up to maxValue − 1.
		''' </summary>
		Friend Shared Function RandomNext(ByVal maxValue As Integer) As Integer
			If randomGenerator Is Nothing Then
				Dim seed As Long = Date.Now.Ticks Mod &H4000000
				randomGenerator = New Random(CInt(seed))
			End If
			Return randomGenerator.Next(maxValue)
		End Function

		''' <summary>
		''' Accepts letters of any case, modifier and other letters, or an underscore; digits and
		''' marks give False, unlike IsWordChar.
		''' </summary>
		Friend Shared Function IsIdentifierStartChar(ByVal ch As Char) As Boolean
			Select Case Char.GetUnicodeCategory(ch)
				Case System.Globalization.UnicodeCategory.UppercaseLetter
					Return True
				Case System.Globalization.UnicodeCategory.LowercaseLetter
					Return True
				Case System.Globalization.UnicodeCategory.TitlecaseLetter
					Return True
				Case System.Globalization.UnicodeCategory.ModifierLetter
					Return True
				Case System.Globalization.UnicodeCategory.OtherLetter
					Return True
				Case Else
					If ch.Equals("_"c) Then Return True
					Return False
			End Select
		End Function

		'■記号や句読点以外の文字か否かを調べます.
		Friend Shared Function IsWordChar(ByVal ch As Char) As Boolean
			' Letters, letter numbers, decimal digits, connector punctuation such as the
			' underscore, combining marks and format characters count as word characters;
			' everything else, including spaces and symbols, gives False.
			Select Case Char.GetUnicodeCategory(ch)
				Case System.Globalization.UnicodeCategory.UppercaseLetter
					Return True
				Case System.Globalization.UnicodeCategory.LowercaseLetter
					Return True
				Case System.Globalization.UnicodeCategory.TitlecaseLetter
					Return True
				Case System.Globalization.UnicodeCategory.ModifierLetter
					Return True
				Case System.Globalization.UnicodeCategory.OtherLetter
					Return True
				Case System.Globalization.UnicodeCategory.LetterNumber
					Return True
				Case System.Globalization.UnicodeCategory.DecimalDigitNumber
					Return True
				Case System.Globalization.UnicodeCategory.ConnectorPunctuation
					Return True 'アンダーバー
				Case System.Globalization.UnicodeCategory.NonSpacingMark
					Return True
				Case System.Globalization.UnicodeCategory.SpacingCombiningMark
					Return True
				Case System.Globalization.UnicodeCategory.Format
					Return True
				Case Else
					Return False
			End Select
		End Function

		'■デバッグ用の情報出力.
		Friend Shared Sub 碪(ByVal message As String)
			' Returns at once, so every message handed here, including caught exception texts, is
			' discarded.
			Return
		End Sub

		''' <summary>
		''' Builds "V" followed by Major, Minor and Build joined by dots; gives Nothing when the
		''' version cannot be read.
		''' </summary>
		Friend Shared Function 碵() As String
			Dim version As Version = Nothing
			Try
				version = Reflection.Assembly.GetExecutingAssembly.GetName.Version
			Catch ex As System.Security.SecurityException
				碪(ex.ToString)
			End Try
			If version Is Nothing Then Return Nothing
			Return "V" & 誥(version.Major) & "." & 誥(version.Minor) & "." & 誥(version.Build)
		End Function

		''' <summary>
		''' Same as 碵 with the Revision appended.
		''' </summary>
		Friend Shared Function FullVersionString() As String
			Dim version As Version = Nothing
			Try
				version = Reflection.Assembly.GetExecutingAssembly.GetName.Version
			Catch ex As System.Security.SecurityException
				碪(ex.ToString)
			End Try
			If version Is Nothing Then Return Nothing
			Return "V" & 誥(version.Major) & "." & 誥(version.Minor) & "." & 誥(version.Build) & "." & 誥(version.Revision)
		End Function

		Friend Shared Function 碌(ByVal stream As MemoryStream) As Long
			Return stream.Length
		End Function

		Friend Shared Function 碚(ByVal stream As MemoryStream) As Long
			Return stream.Position
		End Function

		Friend Shared Function 硼(ByVal stream As MemoryStream) As Long
			Return stream.Length
		End Function

		'■実行ファイルのあるディレクトリパスを取得する.
		Friend Shared Function ExecutableDirectory() As String
			Try
				' DirectoryOf keeps the trailing separator, so the result ends in a backslash; any
				' failure gives an empty string.
				Dim location As String = Reflection.Assembly.GetExecutingAssembly.Location
				Return DirectoryOf(location)
			Catch ex As System.Exception
				碪(ex.ToString)
				Return String.Empty
			End Try
		End Function

		'■実行ファイルのディレクトリがbin\debug\, bin\release\ならbin\までのパスを取得する.
		Friend Shared Function ProjectDirectory() As String
			' Tests the trailing folders case-insensitively and cuts 6 characters (debug\) or 8
			' (release\), so the result ends in \bin\; any other directory is returned unchanged.
			Dim exeDir As String = ExecutableDirectory()
			Dim lowerDir As String = exeDir.ToLower
			If lowerDir.EndsWith("\bin\debug\") Then
				Return 秬(exeDir, exeDir.Length - 6)
			ElseIf lowerDir.EndsWith("\bin\release\") Then
				Return 秬(exeDir, exeDir.Length - 8)
			End If
			Return exeDir
		End Function

		Friend Shared Function StackTraceOf(ByVal ex As Exception) As String
			Return ex.StackTrace
		End Function

		Friend Shared Function 硅(ByVal value As Color) As Integer '赤の値を返す
			Return value.R
		End Function

		Friend Shared Function 礪(ByVal value As Color) As Integer '緑の値を返す.
			Return value.G
		End Function

		Friend Shared Function 砠(ByVal value As Color) As Integer '青の値を返す.
			Return value.B
		End Function

		'■文字列の両端の二重引用符を取り除きます.
		Friend Shared Function Unquote(ByVal text As String) As String
			' Nothing and empty come back as given. Exactly one pair of quotes is removed, and
			' only when the text both starts and ends with one; the length test leaves a lone
			' quote character alone.
			If text Is Nothing OrElse text.Length = 0 Then
				Return text
			End If
			If text.Length >= 2 AndAlso text.StartsWith("""") AndAlso text.EndsWith("""") Then
				Return 諠(text, 2, text.Length - 2)
			Else
				Return text
			End If
		End Function

		''' <summary>
		''' Replaces all existing items with the array's strings in order.
		''' </summary>
		Friend Shared Sub SetComboItems(ByVal ct_ComboBox As ComboBox, ByVal items() As String)
			Dim i As Integer
			ct_ComboBox.Items.Clear()
			For i = 0 To items.Length - 1
				ct_ComboBox.Items.Add(items(i))
			Next
		End Sub

		Friend Shared Function 硴() As String
			Return ProjectDirectory()
		End Function

		''' <summary>
		''' Both texts are lowered with the current culture before comparing; a Nothing text1
		''' throws.
		''' </summary>
		Friend Shared Function EqualsIgnoreCase(ByVal text1 As String, ByVal text2 As String) As Boolean
			If text1.ToLower.Equals(text2.ToLower) Then
				Return True
			Else
				Return False
			End If
		End Function

		Friend Shared Function CombinePath(ByVal path1 As String, ByVal path2 As String) As String
			Return Path.Combine(path1, path2)
		End Function

		'パスから拡張子を取り除く.
		Friend Shared Function RemoveExtension(ByVal filePath As String) As String
			Dim position As Integer
			Dim ch As Char

			' Scans from the end with 祚. The first "." cuts the extension, but reaching "\" first
			' means the name has none, so dots in folder names are ignored; e.g. "dir\f.txt" gives
			' "dir\f" and "a.b\c" stays as it is.
			position = filePath.Length
			While position > 0
				ch = 祚(filePath, position)
				If ch = "."c Then
					Return 秬(filePath, position - 1)
				ElseIf ch = "\"c Then
					Return filePath
				Else
					position -= 1
				End If
			End While

			Return filePath
		End Function

		'末尾の"_数字"の数字を返す. なければ-1.
		Friend Shared Function 矣(ByVal text As String) As Integer

			Dim length As Integer
			Dim position As Integer
			Dim ch As Char

			' Walks back from the end: digits continue, any other character gives -1, and an
			' underscore with at least one digit after it and one character before it ends the
			' walk. "item_12" finds the underscore at 5 and parses the last 2 characters as 12;
			' "_12", "123" and text shorter than 3 give -1. A digit run too long for Integer makes
			' the parse throw.
			length = text.Length
			If length < 3 Then
				Return -1
			End If

			position = length
			While position > 0
				ch = 祓(text, position)
				If ch = "_"c AndAlso position < length AndAlso position > 1 Then
					Return 誦(秧(text, length - position))
				End If
				If IsDigitChar(ch) = False Then
					Return -1
				End If
				position -= 1
			End While
			Return -1
		End Function

		'パスからファイル名部分を取り出す.
		Friend Shared Function FileNameOf(ByVal filePath As String) As String
			Dim found As Integer = 0
			Dim offset As Integer = 0
			Dim rest As String = filePath

			' Cuts past each separator in turn and sums the cut lengths in offset. For "a\b\c.txt"
			' separators are found at 2 and then at 2 again in the rest, so offset reaches 4 and
			' the name is the text from 5, "c.txt". With no separator the whole text is returned;
			' a trailing separator gives empty.
			Do
				rest = 諠(rest, found + 1)
				offset += found
				found = 秕(rest, Path.DirectorySeparatorChar)
				If found = 0 Then Exit Do
			Loop

			Return 諠(filePath, offset + 1)
		End Function

		'パスからディレクトリ部分を取り出す.
		Friend Shared Function DirectoryOf(ByVal filePath As String) As String
			' Returns everything before the file name, separator included, e.g. "a\b\c.txt" gives
			' "a\b\"; a path without a separator gives an empty string.
			Dim fileName As String = FileNameOf(filePath)
			Return 秬(filePath, filePath.Length - fileName.Length)
		End Function

		'最後の"_"より後ろの部分を取り出す.
		Friend Shared Function AfterLastUnderscore(ByVal text As String) As String

			Dim found As Integer = 0
			Dim offset As Integer = 0
			Dim rest As String = text

			' Same cutting loop as FileNameOf, using "_": "a_b_c" gives "c", text without an
			' underscore is returned whole, and a trailing underscore gives empty.
			Do
				rest = 諠(rest, found + 1)
				offset = offset + found
				found = 秕(rest, "_")
				If found = 0 Then Exit Do
			Loop

			Return 諠(text, offset + 1)
		End Function

		'■クリップボードのテキストを変換モードに従って取得します.
		Friend Shared Function 矍() As String
			' Mode ClipboardToMbcs keeps only characters that survive a Shift_JIS round trip.
			' ClipboardToUnicode keeps the Latin ranges tested by 瞻 directly and filters the rest
			' the same way. Any other mode returns the clipboard text as is.
			If 舩 = ClipboardToMbcs Then 'MBCS変換.
				Dim clipText As String
				Dim length As Integer
				Dim chars() As Char
				Dim i As Integer
				Dim builder As New System.Text.StringBuilder
				clipText = Clipboard.GetText
				length = clipText.Length
				chars = clipText.ToCharArray
				For i = 0 To length - 1
					'MBCSに変換できたものだけ追加
					Dim bytes() As Byte = EncodingShiftJis.GetBytes(String.Empty & chars(i))
					Dim converted() As Char = EncodingShiftJis.GetChars(bytes)
					If converted(0) = chars(i) Then builder.Append(converted(0))
				Next
				Return builder.ToString
			ElseIf 舩 = ClipboardToUnicode Then 'Unicode化.
				Dim clipText As String
				Dim builder As New System.Text.StringBuilder
				clipText = Clipboard.GetText
				Dim length As Integer = clipText.Length
				Dim chars() As Char = clipText.ToCharArray
				For i As Integer = 0 To length - 1
					'ラテン文字はそのまま取り込み, それ以外はMBCSに変換可能なものだけ取り込む
					If 瞻(chars(i)) Then
						builder.Append(chars(i))
					Else
						Dim bytes() As Byte = EncodingShiftJis.GetBytes(String.Empty & chars(i))
						Dim converted() As Char = EncodingShiftJis.GetChars(bytes)
						If converted(0) = chars(i) Then builder.Append(converted(0))
					End If
				Next
				Return builder.ToString
			Else
				Return Clipboard.GetText
			End If
		End Function

		'■指定された文字がMBCS(Shift_JIS)で表せる文字か否かを取得します.
		Friend Shared Function 矇(ByVal ch As Char) As Boolean
			' Same round-trip test as in 矍, for one character.
			Dim bytes() As Byte = EncodingShiftJis.GetBytes(String.Empty & ch)
			Dim converted() As Char = EncodingShiftJis.GetChars(bytes)
			Return ch = converted(0)
		End Function

		'基本ラテン文字～ラテン文字拡張B, およびラテン文字拡張追加の範囲か否か.
		Friend Shared Function 瞻(ByVal ch As Char) As Boolean
			' Covers the space (32) through 591, plus 7680 through 7935. Control characters below
			' the space fail, so in ClipboardToUnicode mode tabs and line breaks take the
			' Shift_JIS test instead.
			If ch >= " "c AndAlso AscW(ch) <= 591 Then Return True
			If AscW(ch) >= 7680 AndAlso AscW(ch) <= 7935 Then Return True
			Return False
		End Function

		Friend Shared Function canPaste() As Boolean
			' Under Mono (X11) an empty clipboard gives no data object at all; Windows gives an empty one.
			Dim data As IDataObject = Clipboard.GetDataObject
			If data IsNot Nothing AndAlso data.GetDataPresent(DataFormats.Text) Then Return True
			Return False
		End Function

		Friend Shared Sub 諛(ByVal ctl As Control)

			Dim data As New DataObject
			' The control's text is trimmed before copying; passing True to SetDataObject keeps
			' the data on the clipboard after the application exits.
			data.SetData(DataFormats.Text, 禹(諍(ctl)))
			Clipboard.SetDataObject(data, True)
			Return
		End Sub

		Friend Shared Sub 諛(ByVal text As String)
			Dim data As New DataObject
			data.SetData(DataFormats.Text, text)
			Clipboard.SetDataObject(data, True)
			Return
		End Sub

		Friend Shared Sub 謌(ByVal box As TextBoxBase)
			Dim data As New DataObject
			' Copies only the selected text, which may be empty.
			data.SetData(DataFormats.Text, box.SelectedText)
			Clipboard.SetDataObject(data, True)
			Return
		End Sub

		Friend Shared Sub 謌(ByVal combo As ComboBox)
			Dim data As New DataObject
			data.SetData(DataFormats.Text, combo.SelectedText)
			Clipboard.SetDataObject(data, True)
			Return
		End Sub

		'■マウスカーソルのスタイルを設定します.
		'(例)
		''DOPL.SetCursor(Me, DOPL.MouseCursor.WaitCursor)
		Friend Shared Sub SetCursor(ByVal frm As Form, ByVal style As MouseCursor)
			' Assigns the style's cursor to Cursor.Current.
			Cursor.Current = style.GetCursor()
			Return
		End Sub

		Friend Shared Function DigitGroupSize() As Integer
			Dim value As Integer = 3
			Return value
		End Function

		Friend Shared Function ArrayLength(ByVal values As Array) As Integer
			Return values.Length
		End Function

		''' <summary>
		''' Bitwise complement, e.g. 5 gives -6.
		''' </summary>
		Friend Shared Function BitNot(ByVal value As Integer) As Integer
			Return Not value
		End Function

	End Class
End Namespace
