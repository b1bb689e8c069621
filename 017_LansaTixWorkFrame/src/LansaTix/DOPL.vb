' Collects platform-dependent helpers in one shared class: 1-based string functions, Shift-JIS
' character codes, date and number formatting, file and folder utilities, Win32 calls, INI lookup,
' and process, clipboard and version helpers. The shared constructor uses the current culture to
' pick Japanese or English messages and the default text encoding. FileInputOpen and
' FileOutputOpen push each opened text file onto a shared linked list. FileInputClose and
' FileOutputClose unlink it, and CloseAllFiles drains both lists. ReadLineFrom and IsEndOfFile
' share each input file's Remain buffer, and GetIniValue uses that pair to scan MANDALA.ini or
' TRIPLEE.ini.
Imports LansaTix.WorkFrame
Imports System.Globalization
Imports System.Reflection
Imports System.Text

Imports System.Drawing
Imports System.IO
Imports System.Security
Imports System.Windows.Forms


Namespace Global.LansaTix
Friend Class DOPL

	'------------------------------------------------------------
	' Dependent Of Platform Library
	' プラットフォームに依存したライブラリ
	'
	' 移植性の低い処理を一元化する
	'
	'------------------------------------------------------------
	' 実行環境上の言語
	Friend Shared LanguageName As String

	''' <summary>
	''' Digits in value order, 0-9 then a-z, so the character at zero-based index n is the base-36
	''' digit for n (index 10 is "a", 35 is "z").
	''' </summary>
	Friend Const Digits36 As String = "0123456789abcdefghijklmnopqrstuvwxyz"
	Friend Shared WidthValue As Integer = 52
	Friend Const NullChar As Char = Chr(0)
	Friend Const SpaceCode As Integer = 32
	Friend Const SpaceChar As Char = " "c
	Friend Const FullWidthSpaceChar As Char = ChrW(&H3000)
	Friend Const CrCode As Integer = 13
	Friend Const CrChar As Char = Chr(13)
	Friend Const BackSpaceCode As Integer = 8
	Friend Const BackSpaceChar As Char = Chr(8)
	Friend Const LfCode As Integer = 10
	Friend Const LfChar As Char = Chr(10)
	Friend Const TabChar As Char = Chr(9)
	Friend Const EscChar As Char = Chr(27)
	Friend Const BackslashChar As Char = "\"c
	Friend Const OneSpace As String = " "
	Friend Const TwoSpaces As String = "  "
	Friend Const EightSpaces As String = "        "

	''' <summary>
	''' Built during type initialization through RepeatChar; ReadLineFrom searches for these two
	''' strings when it splits buffered text into lines.
	''' </summary>
	Friend Shared ReadOnly NewLineCrLf As String = RepeatChar(CrChar, 1) + RepeatChar(LfChar, 1) ' 行末文字列 (C++ or C# or JAVA or Windows)
	Friend Shared ReadOnly NewLineLf As String = RepeatChar(LfChar, 1)                           ' 行末文字列 (Unix)
	Friend Shared ReadOnly TabString As String = RepeatChar(TabChar, 1)                          ' TAB

	Friend Const PathSeparator As String = "\"

	''' <summary>
	''' Assigned only by the shared constructor; it decides whether thrown messages such as the one
	''' in ShortPathName are English or Japanese.
	''' </summary>
	Friend Shared IsEnglish As Boolean = False        ' false:日本語 true:English

	''' <summary>
	''' Runs once before the class is first used. Visual Basic runs the shared field initializers
	''' before this body, so EncodingShiftJis and EncodingAnsi are already set here. A three-letter
	''' culture code of "jpn" selects Shift-JIS as EncodingDefault; every other culture gets the
	''' invariant culture's ANSI code page. EncodingInternal is Shift-JIS in both cases.
	''' </summary>
	Shared Sub New()
		Dim s As String = BaseFolder()
		LanguageName = System.Globalization.CultureInfo.CurrentCulture.ThreeLetterISOLanguageName
		If LanguageName.Equals("jpn") Then
			IsEnglish = False
			EncodingDefault = EncodingShiftJis
		Else
			IsEnglish = True
			EncodingDefault = EncodingAnsi
		End If
		EncodingInternal = EncodingShiftJis
	End Sub
	''' <summary>
	''' Encoding used by the shorter FileOutputOpen overloads; the one-argument FileInputOpen reads
	''' with EncodingDefault instead.
	''' </summary>
	Friend Shared EncodingInternal As System.Text.Encoding = System.Text.Encoding.GetEncoding(932) ' MANDALA内部文字列
	''' <summary>
	''' Has no initializer and is assigned only in the shared constructor.
	''' </summary>
	Friend Shared EncodingDefault As System.Text.Encoding                                          ' 入出力のデフォルトエンコーディング
	' CP932と等価のSHIFT-JIS
	Friend Shared ReadOnly EncodingShiftJis As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
	Friend Shared ReadOnly EncodingAnsi As System.Text.Encoding = System.Text.Encoding.GetEncoding(Globalization.CultureInfo.InvariantCulture.TextInfo.ANSICodePage)
	Friend Shared ReadOnly EncodingUtf16 As System.Text.Encoding = System.Text.Encoding.GetEncoding(1200)
	Friend Shared ReadOnly EncodingUtf8 As System.Text.Encoding = System.Text.Encoding.GetEncoding(65001)

	''' <summary>
	''' Read once at type initialization, so later changes to the system wheel setting are not seen.
	''' </summary>
	Friend Shared ReadOnly WheelScrollLines As Integer = SystemInformation.MouseWheelScrollLines
	Friend Shared ReadOnly ScrollEnd As ScrollEventType = ScrollEventType.EndScroll
	Friend Shared ReadOnly ImeOn As ImeMode = ImeMode.On
	Friend Shared ReadOnly CasingNormal As CharacterCasing = CharacterCasing.Normal
	Friend Shared ReadOnly CasingUpper As CharacterCasing = CharacterCasing.Upper
	Friend Shared ReadOnly CasingLower As CharacterCasing = CharacterCasing.Lower
	Friend Shared ReadOnly ModeAppend As FileMode = FileMode.Append
	Friend Shared ReadOnly ModeCreate As FileMode = FileMode.Create
	Friend Shared ReadOnly ModeOpen As FileMode = FileMode.Open

	''' <summary>
	''' Set by FileInputOpen and FileOutputOpen just before they return Nothing on failure. A later
	''' successful open does not clear it, so it holds the most recent failure.
	''' </summary>
	Friend Shared LastException As Exception                           ' FOR DEBUG LOOK UP !!

	'-------------------------------------------------------------------------
	' File Access
	'-------------------------------------------------------------------------
	Private Shared InputFileTop As OpenedInputFile = Nothing      ' Opend Read File Link List Top
	''' <summary>
	''' Heads of singly linked lists of open files. Each new entry is pushed at the head, so the
	''' lists run newest first. CloseAllFiles walks them to close whatever is still open.
	''' </summary>
	Private Shared OutputFileTop As OpenedOutputFile = Nothing    ' Opend Write File Link List Top

	''' <summary>
	''' Per-file state for reading text. Remain stays Nothing while lines still come through Reader.
	''' Once the stream position reaches its end, Remain holds the unread tail, which ReadLineFrom
	''' splits and IsEndOfFile inspects.
	''' </summary>
	Friend Class OpenedInputFile
		Friend Sub New(ByVal fileName As String, ByVal mode As FileMode)
			Me.FilePath = fileName
			Me.AccessMode = mode
		End Sub
		Friend NextFile As OpenedInputFile = Nothing         ' Next OpenedInputFile Link List
		Private ReadOnly FilePath As String
		Friend ReadOnly AccessMode As FileMode
		Friend BaseStream As Stream                          ' File Stream
		Friend Reader As StreamReader                        ' TextReader from the stream with enc.
		Friend Remain As String = Nothing                    ' Temporary
	End Class
	''' <summary>
	''' Per-file state for writing text; FileOutputClose closes both Writer and BaseStream.
	''' </summary>
	Friend Class OpenedOutputFile
		Friend Sub New(ByVal fileName As String, ByVal mode As FileMode)
			Me.FilePath = fileName
			Me.AccessMode = mode
		End Sub
		Friend NextFile As OpenedOutputFile = Nothing        ' Next OpenedOutputFile Link List
		Private ReadOnly FilePath As String
		Friend ReadOnly AccessMode As FileMode
		Friend BaseStream As Stream                          ' File Stream
		Friend Writer As StreamWriter                        ' TextWriter to the stream with enc.
	End Class

	Friend Const WindowNormal As ProcessWindowStyle = ProcessWindowStyle.Normal

	''' <summary>
	''' Caches the INI path that GetIniValue last opened. After a lookup that found neither file it
	''' is the empty string, which makes the next lookup search the given folder again.
	''' </summary>
	Friend Shared IniFilePath As String = Nothing		' inフォルダ中のmandala.ini file

	''' <summary>
	''' Win32 imports. The ANSI-aliased string functions write into caller-supplied String buffers,
	''' so ShortPathName and WindowsDirectory preallocate NUL-filled strings and cut them at the
	''' first NUL afterwards.
	''' </summary>
	Friend Declare Function ImmGetContext Lib "imm32.dll" (ByVal hWnd As Integer) As Integer
	Friend Declare Function ImmReleaseContext Lib "imm32.dll" (ByVal hWnd As Integer, ByVal hImc As Integer) As Integer
	Friend Declare Function GetSystemMenu Lib "user32" (ByVal hWnd As Integer, ByVal revert As Integer) As Integer
	Friend Declare Function DeleteMenu Lib "user32" (ByVal hMenu As Integer, ByVal position As Integer, ByVal flags As Integer) As Integer
	Private Declare Function Beep Lib "kernel32" (ByVal frequency As Integer, ByVal duration As Integer) As Integer
	Private Declare Function OSGetShortPathName Lib "kernel32" Alias "GetShortPathNameA" (ByVal longPath As String, ByVal shortPath As String, ByVal bufferSize As Integer) As Integer
	Private Declare Function GetWindowsDirectory Lib "kernel32" Alias "GetWindowsDirectoryA" (ByVal buffer As String, ByVal size As Integer) As Integer
	Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal className As String, ByVal windowName As String) As Integer
	Private Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Integer) As Integer

	'------------------------------------------------------------
	'  ダイアログボックスの属性
	'------------------------------------------------------------
	Friend Const MsgExclamation As MsgBoxStyle = MsgBoxStyle.Exclamation
	Friend Const MsgInformation As MsgBoxStyle = MsgBoxStyle.Information
	Friend Const MsgYesNo As MsgBoxStyle = MsgBoxStyle.YesNo
	Friend Const MsgOkOnly As MsgBoxStyle = MsgBoxStyle.OkOnly
	Friend Const ResultOk As MsgBoxResult = MsgBoxResult.Ok
	Friend Const ResultYes As MsgBoxResult = MsgBoxResult.Yes
	Friend Const DialogNone As DialogResult = DialogResult.None
	Friend Const DialogOK As DialogResult = DialogResult.OK
	Friend Const DialogCancel As DialogResult = DialogResult.Cancel
	Friend Const DialogAbort As DialogResult = DialogResult.Abort
	Friend Const DialogRetry As DialogResult = DialogResult.Retry
	Friend Const DialogYes As DialogResult = DialogResult.Yes
	Friend Const DialogNo As DialogResult = DialogResult.No
	Friend Const ButtonsOK As MessageBoxButtons = MessageBoxButtons.OK
	Friend Const ButtonsOKCancel As MessageBoxButtons = MessageBoxButtons.OKCancel
	Friend Const ButtonsYesNo As MessageBoxButtons = MessageBoxButtons.YesNo
	Friend Const IconError As MessageBoxIcon = MessageBoxIcon.Error             ' MessageBoxIcon.Stop and Hand
	Friend Const IconQuestion As MessageBoxIcon = MessageBoxIcon.Question
	Friend Const IconWarning As MessageBoxIcon = MessageBoxIcon.Warning         ' MessageBoxIcon.Exclamation
	Friend Const IconInformation As MessageBoxIcon = MessageBoxIcon.Information ' MessageBoxIcon.Asterisk
	Friend Const DefaultButton2 As MessageBoxDefaultButton = MessageBoxDefaultButton.Button2

	'------------------------------------------------------------
	'  文字列変換
	'------------------------------------------------------------
	Friend Shared Function ShortPathName(longPath As String) As String
		' Passes a 300-character NUL buffer to GetShortPathNameA. A zero return is reported as a
		' missing file, in the UI language, through WorkFrameException. Otherwise the text up to
		' the first NUL is the short path.
		Dim rtn As String
		Dim l1sp As String = RepeatChar(ChrShiftJis(0), 300)
		Dim ret As Integer = OSGetShortPathName(longPath, l1sp, 300)
		If ret = 0 Then
			If IsEnglish Then
				Throw New WorkFrame.WorkFrameException("""File " & longPath & " not found.""")
			Else
				Throw New WorkFrame.WorkFrameException("｢ファイル " & longPath & " が見つかりません (GetShortPathName)｣")
			End If
		End If
		rtn = TrimAtNull(l1sp)
		Return rtn
	End Function

	''' <summary>
	''' Returns the text before the first NUL, or the whole text when there is none. The char search
	''' and the ordinal string search must agree on that position, otherwise "77598,OmitTerminator"
	''' is thrown.
	''' </summary>
	Private Shared Function TrimAtNull(text As String) As String
		Dim rtn As String
		Dim pos As Integer = text.IndexOf(ChrShiftJis(0))
		If pos <> text.IndexOf(RepeatChar(ChrShiftJis(0), 1), StringComparison.Ordinal) Then
			Throw New WorkFrame.WorkFrameException("77598,OmitTerminator")
		End If
		If pos >= 0 Then
			rtn = LeftStr(text, pos)
		Else
			rtn = text
		End If
		Return rtn
	End Function

	''' <summary>
	''' Fills a 256-character NUL buffer through GetWindowsDirectoryA, cuts it at the first NUL and
	''' drops one trailing backslash. A root result "C:\" therefore comes back as "C:", and a folder
	''' comes back without a final separator.
	''' </summary>
	Friend Shared Function WindowsDirectory() As String ' C:\win もしくは C:
		Dim sp As String = RepeatChar(ChrShiftJis(0), 256)
		GetWindowsDirectory(sp, 255)
		sp = TrimAtNull(sp)
		If sp.EndsWith("\") Then
			Return LeftStr(sp, sp.Length - 1)
		Else
			Return sp
		End If
	End Function

	Friend Shared Sub BeepSound()
		' Win32 Beep plays a 440 Hz tone for 200 ms and returns only when the tone has finished.
		Beep(440, 200)
	End Sub

	'------------------------------------------------------------
	'  画面関連
	'------------------------------------------------------------
	Friend Shared Function FormatDecimal(value As String, pattern As String) As String
		Dim rval As String
		' For a pattern ending in ".", the point is removed before formatting and appended to the
		' result, so value "12" with "000." gives "012.". Other patterns go straight to
		' Decimal.ToString. Decimal.Parse uses the current culture and throws on non-numeric text.
		If pattern.EndsWith(".") Then
			rval = Decimal.Parse(value).ToString(LeftStr(pattern, pattern.Length - 1)) + "."
		Else
			rval = Decimal.Parse(value).ToString(pattern) ' "#####.##"とか"00000"
		End If
		Return rval
	End Function

	''' <summary>
	''' Standard .NET custom numeric format: 42 with "00000" gives "00042".
	''' </summary>
	Friend Shared Function FormatInteger(value As Integer, pattern As String) As String
		Return value.ToString(pattern)         ' "#####.##"とか"00000"
	End Function

	Friend Shared Function FormatDate(value As Date, pattern As String) As String
		' Converts upper-case tokens to .NET ones before formatting. YYYY becomes yyyy. A
		' lowercase mm directly after the year, or after one separator, becomes MM, because in
		' .NET mm means minutes. DD becomes dd. Trace "YYYY/mm/DD": ofs 1 gives "yyyy/mm/DD";
		' MidStr at position 6 is "mm", so the pattern becomes "yyyy/MM/DD", then "yyyy/MM/dd".
		' Only the first occurrence of each token is replaced.
		Dim ofs As Integer = InStrPos(pattern.ToUpper, "YYYY")
		If ofs > 0 Then
			pattern = LeftStr(pattern, ofs - 1) + "yyyy" + MidStr(pattern, ofs + 4)
		End If
		If ofs > 0 AndAlso MidStr(pattern, ofs + 5, 2).Equals("mm") Then ' "YYYY/MM/DD"
			pattern = LeftStr(pattern, ofs + 4) + "MM" + MidStr(pattern, ofs + 7)
		ElseIf ofs > 0 AndAlso MidStr(pattern, ofs + 4, 2).Equals("mm") Then ' "YYYY/MM/DD"
			pattern = LeftStr(pattern, ofs + 3) + "MM" + MidStr(pattern, ofs + 6)
		End If
		ofs = InStrPos(pattern.ToUpper, "DD")
		If ofs > 0 Then
			pattern = LeftStr(pattern, ofs - 1) + "dd" + MidStr(pattern, ofs + 2)
		End If
		' Japanese-era patterns are built by hand. JapaneseCalendar.GetEra numbers the eras from 1
		' (Meiji) upward, and that number indexes this one-character name list. The rest of the
		' pattern is formatted after a dummy "yyyy", whose four characters are then dropped.
		' Example: 2019-05-01 with "ggee/MM/dd" gives era 5, year "01" and tail "/05/01", so the
		' result is 令01/05/01.
		If pattern.ToLower.StartsWith("ggee") Then ' 元号（明治、大正、昭和、平成、令和）
			Dim cal As New JapaneseCalendar
			Dim prv As String = MidStr("明大昭平令", cal.GetEra(value), 1)
			Dim yn As String = cal.GetYear(value).ToString("D2")
			Dim tail As String = MidStr(value.ToString("yyyy" + MidStr(pattern, 5)), 5)
			Return prv + yn + tail
		ElseIf pattern.ToLower.StartsWith("gggee") Then ' 元号（明治、大正、昭和、平成、令和）
			Dim cal As New JapaneseCalendar
			Dim prv As String = MidStr("明治大正昭和平成令和", 2 * cal.GetEra(value) - 1, 2)
			Dim yn As String = cal.GetYear(value).ToString("D2")
			Dim tail As String = MidStr(value.ToString("yyyy" + MidStr(pattern, 6)), 5)
			Return prv + yn + tail
		Else
			Return value.ToString(pattern)         ' "yyyy/MM/dd"とか
		End If
	End Function
	''' <summary>
	''' Applies the same token conversion as FormatDate, then converts only text that IsDateString
	''' accepts. A seven-character year-month such as "2024/03" is completed to the first of the
	''' month by ToDateValue. Null or empty input gives an empty string. Text that is not a date, or
	''' that fails to convert, is returned unchanged.
	''' </summary>
	Friend Shared Function FormatDateString(text As String, pattern As String, flag As Boolean) As String  ' Date
		' 入力は YYYY/MM/DD か YYYYMMDD
		If text Is Nothing OrElse text.Length = 0 Then Return String.Empty

		Dim ofs As Integer = InStrPos(pattern.ToUpper, "YYYY")
		If ofs > 0 Then
			pattern = LeftStr(pattern, ofs - 1) + "yyyy" + MidStr(pattern, ofs + 4)
		End If
		If ofs > 0 AndAlso MidStr(pattern, ofs + 5, 2).Equals("mm") Then ' "YYYY/MM/DD"
			pattern = LeftStr(pattern, ofs + 4) + "MM" + MidStr(pattern, ofs + 7)
		ElseIf ofs > 0 AndAlso MidStr(pattern, ofs + 4, 2).Equals("mm") Then ' "YYYY/MM/DD"
			pattern = LeftStr(pattern, ofs + 3) + "MM" + MidStr(pattern, ofs + 6)
		End If
		ofs = InStrPos(pattern.ToUpper, "DD")
		If ofs > 0 Then
			pattern = LeftStr(pattern, ofs - 1) + "dd" + MidStr(pattern, ofs + 2)
		End If
		If IsDateString(text) Then
			Try
				Dim rval As Date = ToDateValue(text)
				Return FormatDate(rval, pattern)
			Catch ex As Exception
				WriteDebug(ex.ToString)
				Return text
			End Try
		Else
			Return text
		End If
	End Function

	'------------------------------------------------------------
	Friend Shared Function CharAt(text As String, position As Integer) As Char
		' Positions are 1-based, so position 1 is the first character. Null or empty text is
		' rejected here. A position past the end yields the NUL character rather than an error,
		' and a position below 1 throws from CharAtHelper.
		If text Is Nothing OrElse text.Length = 0 Then
			Throw New WorkFrame.WorkFrameException("77171,CharAt") ' Microsoft.VisualBasic.Strings.CharAt(string, int)
		End If
		CharAt = CharAtHelper(text, position - 1)
	End Function

	'------------------------------------------------------------
	Friend Shared Function CharAtMap(text As String, index As Integer) As Char
		' Zero-based variant that, unlike CharAt, also rejects an index past the end.
		If text Is Nothing OrElse text.Length = 0 Then
			Throw New WorkFrame.WorkFrameException("77176,CharAtMap") ' Microsoft.VisualBasic.Strings.CharAt(string, int)
		End If
		If index < 0 OrElse index >= text.Length Then
			Throw New WorkFrame.WorkFrameException("77177,CharAtMap") ' Microsoft.VisualBasic.Strings.CharAt(string, int)
		End If
		CharAtMap = CharAtHelper(text, index)
	End Function

	'------------------------------------------------------------
	Friend Shared Function CharAtCheckLess(text As String, position As Integer) As Char
		' Like CharAt but accepts an empty string, for which any position of 1 or more returns
		' NUL. RemoveExtension uses it.
		If text Is Nothing Then
			Throw New WorkFrame.WorkFrameException("77172,CharAtCheckLess") ' Microsoft.VisualBasic.Strings.CharAt(string, int)
		End If
		CharAtCheckLess = CharAtHelper(text, position - 1)
	End Function

	'------------------------------------------------------------
	Private Shared Function CharAtHelper(text As String, index As Integer) As Char
		' Shared bounds logic. A negative index throws. An index at or past the end returns
		' Nothing, which for a Char is NUL.
		If index < 0 Then
			Throw New WorkFrame.WorkFrameException("77173,CharAtHelper") ' Microsoft.VisualBasic.Strings.CharAt(string, int)
		ElseIf index >= text.Length Then
			CharAtHelper = Nothing
		ElseIf index < text.Length Then
			CharAtHelper = text.Chars(index)
		Else
			Throw New WorkFrame.WorkFrameException("77175,CharAtHelper")
		End If
	End Function

	''' <summary>
	''' Empty text gives NUL instead of an error, whereas RightChar below throws for empty text.
	''' </summary>
	Friend Shared Function LeftChar(text As String) As Char
		If text Is Nothing Then
			Throw New WorkFrame.WorkFrameException("77181,LeftChar") ' Microsoft.VisualBasic.Strings.LeftChar(string)
		End If
		If text.Length = 0 Then
			LeftChar = Nothing
		ElseIf 1 <= text.Length Then
			Return text.Chars(0)
		Else
			Throw New WorkFrame.WorkFrameException("77183,LeftChar")
		End If
	End Function

	Friend Shared Function RightChar(text As String) As Char
		If text Is Nothing Then
			Throw New WorkFrame.WorkFrameException("77191,RightChar") ' Microsoft.VisualBasic.Strings.RightChar(string)
		End If
		If text.Length = 0 Then
			Throw New WorkFrame.WorkFrameException("77192,RightChar") ' Microsoft.VisualBasic.Strings.RightChar(string)
		End If
		Return text.Chars(text.Length - 1)
	End Function

	''' <summary>
	''' Opens for reading with FileMode.Open and EncodingDefault: Shift-JIS on Japanese systems, the
	''' ANSI code page elsewhere.
	''' </summary>
	Friend Shared Function FileInputOpen(fileName As String) As OpenedInputFile
		Return FileInputOpen(fileName, DOPL.ModeOpen, EncodingDefault)         ' Read \LF
	End Function
	' FileOpen ReadMode
	Friend Shared Function FileInputOpen(fileName As String, mode As FileMode, enc As System.Text.Encoding) As OpenedInputFile

		' Opens the stream read-only with FileShare.Read. StreamReader is told to detect byte
		' order marks, so a BOM at the start of the file overrides enc. Any exception, for example
		' for a missing file, is kept in LastException and the method returns Nothing, so callers
		' must test for Nothing. Only successful opens are linked into InputFileTop.
		Dim op As New OpenedInputFile(fileName, mode)
		Try
			op.BaseStream = File.Open(fileName, mode, FileAccess.Read, FileShare.Read)
			op.Reader = New StreamReader(op.BaseStream, enc, True)
			'
			' 成功した場合、オープンされたファイルのリンクリストに追加する
			' 
			op.NextFile = InputFileTop
			InputFileTop = op
			FileInputOpen = op
		Catch exx As Exception
			LastException = exx
			Return Nothing
		End Try
	End Function

	' FileOpen OutputMode
	Friend Shared Function FileOutputOpen(fileName As String) As OpenedOutputFile
		' The shorter overloads write with EncodingInternal (Shift-JIS) in FileMode.Create, which
		' truncates an existing file.
		Return FileOutputOpen(fileName, ModeCreate, EncodingInternal, False)
	End Function
	' FileOpen OutputMode
	Friend Shared Function FileOutputOpen(fileName As String, createFolder As Boolean) As OpenedOutputFile
		Return FileOutputOpen(fileName, ModeCreate, EncodingInternal, createFolder)
	End Function
	' FileOpen OutputMode
	Friend Shared Function FileOutputOpen(fileName As String, mode As FileMode, enc As System.Text.Encoding) As OpenedOutputFile
		Return FileOutputOpen(fileName, mode, enc, False)
	End Function
	' FileOpen OutputMode
	Friend Shared Function FileOutputOpen(fileName As String, mode As FileMode, enc As System.Text.Encoding, createFolder As Boolean) As OpenedOutputFile

		' Files ending in .resx or .resx~ may only be written as UTF-8; any other encoding throws
		' "77920" before the file is touched. This check and the folder creation below are outside
		' the Try block, so their exceptions reach the caller instead of producing Nothing.
		Dim ext As String = fileName.ToLower
		If ext.EndsWith(".resx") OrElse ext.EndsWith(".resx~") Then
			If Not enc.BodyName.Equals("utf-8") Then
				Throw New WorkFrame.WorkFrameException("77920,FileOutputOpen")
			End If
		End If

		' FolderOf keeps the trailing backslash ("C:\out\a.txt" gives "C:\out\"), and
		' CreateDirectory also creates any missing parent folders.
		If createFolder AndAlso Not Directory.Exists(FolderOf(fileName)) Then
			Directory.CreateDirectory(FolderOf(fileName))
		End If

		Dim op As New OpenedOutputFile(fileName, mode)
		Try
			' Opens write-only with FileShare.Write; with ModeAppend, writing starts after the
			' existing content. Failures go to LastException and are reported as Nothing. Only
			' successful opens are pushed onto OutputFileTop.
			op.BaseStream = File.Open(fileName, mode, FileAccess.Write, FileShare.Write)
			If mode.Equals(ModeAppend) Then
				op.Writer = New StreamWriter(op.BaseStream, enc)
			Else
				op.Writer = New StreamWriter(op.BaseStream, enc)
			End If
			'
			' 成功した場合、オープンされたファイルのリンクリストに追加する
			' 
			op.NextFile = OutputFileTop
			OutputFileTop = op
			FileOutputOpen = op
		Catch exx As Exception
			LastException = exx
			Return Nothing
		End Try
	End Function


	''' <summary>
	''' Closes the reader and the stream, then unlinks the entry. Precondition: inFile must still be
	''' in the list, because the search loop has no end-of-list test. NextFile is left set, so
	''' CloseAllFiles can still step past the closed entry.
	''' </summary>
	Friend Shared Sub FileInputClose(inFile As OpenedInputFile)
		inFile.Reader.Close()
		inFile.BaseStream.Close()
		If InputFileTop Is inFile Then
			InputFileTop = inFile.NextFile
		Else
			Dim top As OpenedInputFile = InputFileTop
			Do While top.NextFile IsNot inFile
				top = top.NextFile
			Loop
			top.NextFile = inFile.NextFile
		End If
	End Sub

	''' <summary>
	''' Same as FileInputClose but for output. Closing the writer flushes its buffered text before
	''' the stream closes.
	''' </summary>
	Friend Shared Sub FileOutputClose(outFile As OpenedOutputFile)
		outFile.Writer.Close()
		outFile.BaseStream.Close()
		If OutputFileTop Is outFile Then
			OutputFileTop = outFile.NextFile
		Else
			Dim top As OpenedOutputFile = OutputFileTop
			Do While top.NextFile IsNot outFile
				top = top.NextFile
			Loop
			top.NextFile = outFile.NextFile
		End If
	End Sub

	Friend Shared Function LastWriteTimeOf(fileName As String) As DateTime
		LastWriteTimeOf = File.GetLastWriteTime(fileName)
	End Function

	Friend Shared Function IsEndOfFile(inFile As OpenedInputFile) As Boolean

		' A missing stream or a zero-length file counts as ended at once. Otherwise the answer
		' depends on Remain. Nothing means ReadLineFrom has not yet reached the end of the stream.
		' A non-empty string still holds lines. An empty string means every line has been
		' returned.
		If inFile.BaseStream Is Nothing OrElse inFile.BaseStream.Length = 0 Then
			Return True
		End If
		'
		' FILE SIZE < 2GB
		'
		If inFile.Remain Is Nothing Then
			Return False
		ElseIf inFile.Remain.Length > 0 Then
			Return False
		Else
			Return True
		End If
	End Function

	Friend Shared Function ReadLineFrom(inFile As OpenedInputFile) As String

		Dim rtn As String

		' Reads in two phases. While Remain is Nothing, lines come from StreamReader.ReadLine. As
		' soon as the stream position reaches its length, the rest is taken into Remain with
		' ReadToEnd; because StreamReader reads ahead in blocks, this can happen several lines
		' before the last line. Later calls split Remain at its first line end. Calling again once
		' Remain is empty throws "77410", so callers loop on IsEndOfFile.
		If inFile.Remain Is Nothing Then
			rtn = inFile.Reader.ReadLine
			If inFile.BaseStream.Position >= inFile.BaseStream.Length Then
				' 残りを読み込む
				Dim rremain As String = inFile.Reader.ReadToEnd
				' The trailing line end is kept, so a file ending in a blank line still
				' yields an empty last line.
				If rremain.EndsWith(NewLineCrLf) Then ' 最終行末を保持
					inFile.Remain = rremain
				ElseIf rremain.EndsWith(NewLineLf) Then
					inFile.Remain = rremain
				Else '　行末がない場合
					inFile.Remain = rremain
				End If
			End If
		ElseIf inFile.Remain.Length > 0 Then
			Dim wrk As String = inFile.Remain
			' A CRLF is used only when it comes before the first bare LF; a CRLF's own LF sits one
			' position after it, so ofs1 < ofs2 then holds. Trace "a\r\nb\n": ofs1 2 and ofs2 3
			' give "a" and leave "b\n". Next, ofs1 0 and ofs2 2 give "b" and leave "", after which
			' IsEndOfFile returns True. Text with no line end is returned whole and empties
			' Remain.
			Dim ofs1 As Integer = InStrPos(wrk, NewLineCrLf)
			Dim ofs2 As Integer = InStrPos(wrk, NewLineLf)
			If ofs1 > 0 AndAlso ofs1 < ofs2 Then
				inFile.Remain = MidStr(wrk, ofs1 + 2)
				rtn = LeftStr(wrk, ofs1 - 1)
			ElseIf ofs2 > 0 Then
				inFile.Remain = MidStr(wrk, ofs2 + 1)
				rtn = LeftStr(wrk, ofs2 - 1)
			Else
				inFile.Remain = String.Empty
				rtn = wrk
			End If
		Else
			Throw New WorkFrame.WorkFrameException("77410,LineInput")
		End If

		Return rtn
	End Function

	''' <summary>
	''' StreamWriter.WriteLine appends the writer's newline, which is Environment.NewLine by
	''' default.
	''' </summary>
	Friend Shared Sub WriteLineTo(outFile As OpenedOutputFile, text As String)
		outFile.Writer.WriteLine(text)
	End Sub

	'-------------------------------------------------------------------------
	' ファイル処理
	'-------------------------------------------------------------------------
	Friend Shared Sub FileRename(sourceName As String, destName As String)
		' File.Move throws when destName already exists or sourceName is missing; GetIniValue
		' catches that case.
		File.Move(sourceName, destName)
	End Sub

	Friend Shared Sub CopyFile(sourceName As String, destName As String)
		' Throws if destName exists; CopyFileOverwrite replaces the file instead.
		File.Copy(sourceName, destName)
	End Sub

	Friend Shared Sub CopyFileOverwrite(sourceName As String, destName As String)
		File.Copy(sourceName, destName, True)
	End Sub

	Friend Shared Sub DeleteFile(ByVal fileName As String)
		File.Delete(fileName)
	End Sub

	Friend Shared Function DeleteFileSafe(ByVal fileName As String) As String
		' Returns Nothing on success or when the folder is missing; File.Delete raises no error
		' for a missing file itself. Any other failure, such as a read-only or locked file,
		' returns the exception message instead of throwing.
		DeleteFileSafe = Nothing
		Try
			File.Delete(fileName)
		Catch exx As IO.FileNotFoundException
			WriteDebug(exx.ToString)	' maybe already deleted
		Catch exx As IO.DirectoryNotFoundException
			WriteDebug(exx.ToString)	' maybe already deleted
		Catch exx As Exception
			Return exx.Message
		End Try
	End Function

	Friend Shared Sub SetReadOnly(ByVal fileName As String, ByVal readOnlyOn As Boolean)
		' Sets or clears only the ReadOnly bit and keeps the other attributes. Errors such as a
		' missing file are swallowed.
		Try
			If readOnlyOn Then
				File.SetAttributes(fileName, File.GetAttributes(fileName) Or FileAttributes.ReadOnly)
			Else
				File.SetAttributes(fileName, File.GetAttributes(fileName) And Not FileAttributes.ReadOnly)
			End If
		Catch exx As Exception
			WriteDebug(exx.ToString)
		End Try
	End Sub

	Friend Shared Function IsReadOnlyFile(ByVal fileName As String) As Boolean
		' Any error while reading attributes, such as a missing file, gives False.
		Dim r As Boolean = False
		Try
			r = (File.GetAttributes(fileName) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly
		Catch exx As Exception
			WriteDebug(exx.ToString)
		End Try
		Return r
	End Function

	'------------------------------------------------------------
	' FILE SYSTEM OPERTATION
	' FILE DIR OPERTATION HERE
	'------------------------------------------------------------
	Friend Shared Sub SetCurrentDrive(ByVal folder As String)
		' Uses only the first two characters, so "D:\work" becomes "D:".
		IO.Directory.SetCurrentDirectory(LeftStr(folder, 2))
	End Sub

	Friend Shared Sub SetCurrentFolder(ByVal folder As String)
		IO.Directory.SetCurrentDirectory(folder)
	End Sub

	Friend Shared Function IsFileExists(ByVal fileName As String) As Boolean
		Return IO.File.Exists(fileName)
	End Function

	Friend Shared Function InputFileLength(inFile As OpenedInputFile) As Long
		' Length of the stream in bytes, not characters or lines.
		Return inFile.BaseStream.Length
	End Function

	Friend Shared Sub CloseAllFiles()
		' Closes every input file, then every output file. A close leaves NextFile intact, so
		' stepping to it afterwards still works. If a close throws, the loop stops and the error
		' is dropped. The list head is then not empty, which raises "77193" for inputs or "77194"
		' for outputs; an input failure therefore leaves the output files open.
		Try
			Dim inFile As OpenedInputFile = InputFileTop
			Do While inFile IsNot Nothing
				FileInputClose(inFile)
				inFile = inFile.NextFile
			Loop
		Catch exx As Exception
			' NOP
			WriteDebug(exx.ToString)
		End Try
		'
		If InputFileTop IsNot Nothing Then
			Throw New WorkFrame.WorkFrameException("77193,Reset") ' Unable to close open files.
		End If
		'
		Try
			Dim outFile As OpenedOutputFile = OutputFileTop
			Do While outFile IsNot Nothing
				FileOutputClose(outFile)
				outFile = outFile.NextFile
			Loop
		Catch exx As Exception
			' NOP
			WriteDebug(exx.ToString)
		End Try
		'
		If OutputFileTop IsNot Nothing Then
			Throw New WorkFrame.WorkFrameException("77194,Reset") ' Unable to close open files.
		End If
	End Sub

	''' <summary>
	''' Returns the Shift-JIS code of the character. A single-byte character gives its byte value. A
	''' double-byte character gives a 16-bit value with the lead byte taken as signed: bytes 0x82
	''' 0xA0 give 256*(0x82-256)+0xA0 = -32096. NUL, and encodings longer than two bytes, throw.
	''' </summary>
	Friend Shared Function AscShiftJis(ByVal ch As Char) As Short
		Dim r1 As Integer
		If ch.Equals(Chr(0)) Then
			Throw New WorkFrame.WorkFrameException("77101,Asc")
		End If
		Dim s As Char() = {ch}
		Dim rt(EncodingShiftJis.GetByteCount(s)) As Byte
		rt = EncodingShiftJis.GetBytes(s)
		Select Case rt.Length
			Case 1 : AscShiftJis = rt(0)
			Case 2
				If rt(0) >= &H80 Then
					r1 = 256 * (rt(0) - &H100S) + rt(1)
				Else
					r1 = 256 * rt(0) + rt(1)
				End If
				AscShiftJis = CShort(r1)
			Case Else
				Throw New WorkFrame.WorkFrameException("77104,Asc")
		End Select
	End Function

	Friend Shared Function ChrShiftJis(ByVal code As Integer) As Char
		' Inverse of AscShiftJis. Values 0-255 decode as one byte. Other values are split into
		' lead and trail bytes, with negatives first shifted by 65536: -32096 becomes 33440, which
		' is bytes 0x82 0xA0. Values outside -32768 to 65535 throw. ChrShiftJis(0) gives the NUL
		' character used to fill the Win32 buffers.
		Dim ir As Integer
		If code < -32768 OrElse code >= &H10000 Then
			Throw New WorkFrame.WorkFrameException("77660,Chr")
		End If
		If code >= 0 AndAlso code < &H100 Then
			Dim bytes1 As Byte() = {CByte(code)}
			Return EncodingShiftJis.GetChars(bytes1)(0)
		End If
		ir = code
		If ir < 0 Then
			ir += &H10000I
		End If
		Dim bytes2 As Byte() = {CByte(ir \ &H100S), CByte(ir Mod &H100S)}
		Return EncodingShiftJis.GetChars(bytes2)(0)
	End Function

	'------------------------------------------------------------
	'  SHIFT-JISで１バイトの文字か
	'------------------------------------------------------------
	Friend Shared Function IsSingleByte(ByVal ch As Char) As Boolean
		' True when Shift-JIS encodes the character in a single byte, as it does for ASCII.
		Return EncodingShiftJis.GetByteCount(New Char(0) {ch}) = 1
	End Function

	'------------------------------------------------------------
	'  指定された位置の１文字を返す。
	'  範囲外の場合は空文字列を返す。
	'------------------------------------------------------------
	Friend Shared Function StringAt(text As String, position As Integer) As String
		' 1-based like CharAt but returns a String. A position past the end gives an empty string
		' instead of NUL, and a position of 0 or less throws. The last two branches return the
		' same single character.
		If text Is Nothing Then
			Throw New WorkFrame.WorkFrameException("77161,L1StringAt")
		End If
		If position <= 0 Then
			Throw New WorkFrame.WorkFrameException("77162,L1StringAt")
		ElseIf position > text.Length Then
			Return String.Empty
		ElseIf position < text.Length Then
			Return text.Substring(position - 1, 1)
		Else
			Return text.Substring(position - 1)
		End If
	End Function

	'------------------------------------------------------------
	Friend Shared Function LeftStr(ByVal text As String, ByVal length As Integer) As String
		' A length equal to or greater than the text length returns the whole text. A negative
		' length makes Substring fail, and that failure is rethrown as "77124" with the stack
		' trace appended.
		If text Is Nothing Then
			Throw New WorkFrame.WorkFrameException("77121,Left") ' StrGetSubString
		End If
		If (text.Length > length) Then ' 元の長さより短い
			Try
				Return text.Substring(0, length)
			Catch exx As Exception
				Throw New WorkFrame.WorkFrameException("77124,Left (" + StackTraceOf(exx) + ")")
			End Try
		Else
			Return text
		End If
	End Function

	'------------------------------------------------------------
	Friend Shared Function RightStr(text As String, length As Integer) As String
		' Same rules taken from the right: RightStr("abcdef", 2) gives "ef", and a length covering
		' the whole text returns it unchanged.
		If text Is Nothing Then
			Throw New WorkFrame.WorkFrameException("77131,Right") ' StrGetSubString
		End If
		If (text.Length > length) Then ' 元の長さより短い
			Try
				Return text.Substring(text.Length - length, length)
			Catch exx As Exception
				Throw New WorkFrame.WorkFrameException("77134,Right (" + StackTraceOf(exx) + ")")
			End Try
		Else
			Return text
		End If
	End Function

	'------------------------------------------------------------
	Friend Shared Function MidStr(text As String, start As Integer) As String
		' Start is 1-based. A start past the end gives an empty string. A start of 0 or less fails
		' in Substring and is rethrown as "77144".
		If text Is Nothing Then
			Throw New WorkFrame.WorkFrameException("77141,Mid") ' StrGetSubString
		End If
		Try
			If start > text.Length Then
				Return String.Empty
			Else
				Return text.Substring(start - 1)
			End If
		Catch exx As Exception
			Throw New WorkFrame.WorkFrameException("77144,Mid (" + StackTraceOf(exx) + ")")
		End Try
	End Function

	'------------------------------------------------------------
	Friend Shared Function MidStr(text As String, start As Integer, length As Integer) As String
		' A count that runs past the end is clipped. MidStr("abcdef", 5, 3) tests 6 > 5+3-1 = 7,
		' which is false, and returns Substring(4) = "ef". A start below 1 or a negative length is
		' rejected before any substring is taken.
		If text Is Nothing Then
			Throw New WorkFrame.WorkFrameException("77151,Mid") ' StrGetSubString
		End If
		If start <= 0 Then
			Throw New WorkFrame.WorkFrameException("77152,Mid") ' StrSetSubString
		End If
		If length < 0 Then
			Throw New WorkFrame.WorkFrameException("77153,Mid") ' StrSetSubString
		End If
		Try
			If start > text.Length Then
				Return String.Empty
			ElseIf text.Length > start + length - 1 Then
				Return text.Substring(start - 1, length)
			Else
				Return text.Substring(start - 1)
			End If
		Catch exx As Exception
			Throw New WorkFrame.WorkFrameException("77157,Mid (" + StackTraceOf(exx) + ")")
		End Try
	End Function

	'------------------------------------------------------------
	Friend Shared Function RepeatChar(ByVal ch As Char, ByVal count As Integer) As String
		' A negative count throws from the String constructor.
		Return New String(ch, count)
	End Function

	'------------------------------------------------------------
	Friend Shared Function InStrPos(ByVal text As String, ByVal find As String) As Integer
		' IndexOf(String) compares with the current culture, not ordinally. An empty find returns
		' 1, and a find of Nothing is rethrown as "77203".
		If text Is Nothing Then
			Throw New WorkFrame.WorkFrameException("77201,InStr") ' StrFind
		End If
		'------------------------------------------------------------
		'  位置は０ではなく１から始まる。見つからない場合 0
		'------------------------------------------------------------
		Try
			Return (text.IndexOf(find) + 1)
		Catch exx As Exception
			Throw New WorkFrame.WorkFrameException("77203,InStr (" + StackTraceOf(exx) + ")")
		End Try
	End Function

	'------------------------------------------------------------
	Friend Shared Function InStrFrom(ByVal start As Integer, ByVal text As String, ByVal find As String) As Integer
		' Start is 1-based here too. Unlike InStrPos, empty text throws, and a start greater than
		' the text length + 1 is rethrown as "77214".
		If text Is Nothing OrElse text.Length = 0 Then
			Throw New WorkFrame.WorkFrameException("77211,InStrFrom") ' StrFind
		End If
		If start <= 0 Then
			Throw New WorkFrame.WorkFrameException("77212,InStrFrom") ' StrFind
		End If
		Try
			Return (text.IndexOf(find, start - 1) + 1)
		Catch exx As Exception
			Throw New WorkFrame.WorkFrameException("77214,InStrFrom (" + StackTraceOf(exx) + ")")
		End Try
	End Function

	'------------------------------------------------------------
	Friend Shared Function TrimLeftStr(ByVal text As String) As String
		If text Is Nothing Then
			Throw New WorkFrame.WorkFrameException("77261,TrimLeft") ' StrTrimLeft
		End If
		Return text.TrimStart()
	End Function

	''' <summary>
	''' Strips zeros from both ends: "00100" gives "1" and "000" gives "". TrimLeftZero below strips
	''' leading zeros only, so "00120" gives "120".
	''' </summary>
	Friend Shared Function TrimZero(ByVal text As String) As String
		Return text.Trim("0"c)
	End Function

	'------------------------------------------------------------
	Friend Shared Function TrimLeftZero(ByVal text As String) As String
		Return text.TrimStart("0"c)
	End Function

	'------------------------------------------------------------
	Friend Shared Function TrimRightStr(ByVal text As String) As String
		If text Is Nothing Then
			Throw New WorkFrame.WorkFrameException("77271,TrimRight")
		Else
			Return text.TrimEnd()
		End If
	End Function

	Friend Shared Function TrimHyphen(ByVal text As String) As String
		Return text.Trim("-"c)
	End Function

	Friend Shared Function TrimRightHyphen(ByVal text As String) As String
		If text Is Nothing Then
			Throw New WorkFrame.WorkFrameException("77272,TrimRightHyphen")
		Else
			Return text.TrimEnd("-"c)
		End If
	End Function

	'------------------------------------------------------------
	'  ウィンドウアクティブ化
	'------------------------------------------------------------
	' AppActivate
	Friend Shared Sub AppActivateWindow(ByVal title As String)
		' FindWindowA with a class name of Nothing matches a top-level window whose title equals
		' title exactly.
		Dim h_window As Integer = FindWindow(Nothing, title)
		SetForegroundWindow(h_window)
	End Sub

	Friend Shared Sub AppActivateWindow(ByVal processId As Integer)
		AppActivate(processId)
	End Sub

	''' <summary>
	''' Starts the program or document with the given window style and returns its process ID.
	''' ShellStartProcess returns the Process object instead, so the caller can query or wait on it.
	''' </summary>
	Friend Shared Function ShellStart(ByVal fileName As String, ByVal arguments As String, ByVal style As ProcessWindowStyle) As Integer
		'------------------------------------------------------------
		'  プロセスをスタートする
		'------------------------------------------------------------
		Dim psi As New ProcessStartInfo(fileName)
		psi.WindowStyle = style
		psi.Arguments = arguments

		Dim proc As Process = System.Diagnostics.Process.Start(psi)
		Return proc.Id
	End Function

	Friend Shared Function ShellStartProcess(ByVal fileName As String, ByVal arguments As String, ByVal style As ProcessWindowStyle) As Process
		'------------------------------------------------------------
		'  プロセスをスタートする
		'------------------------------------------------------------
		Dim psi As New ProcessStartInfo(fileName)
		psi.WindowStyle = style
		psi.Arguments = arguments

		Dim proc As Process = System.Diagnostics.Process.Start(psi)
		Return proc
	End Function

	Friend Shared Function IsDateString(ByVal text As String) As Boolean

		' Seven-character text gets a shape check before the general fallback. With a trailing
		' "-", "." or "/", characters 2 and 3 must be digits, character 4 a separator and
		' characters 5-6 a month 01-12, so "R01/05/" passes; character 1 is not checked. Otherwise
		' characters 1-4 must be digits, character 5 a separator and characters 6-7 a month, so
		' "2024/03" passes and "2024/13" fails. When one of these shapes decides the result, no
		' conversion is tried.
		If text Is Nothing Then Return False

		If text.Length = 7 Then ' 文字列長７に限定
			Dim last As Char = RightChar(text)
			Dim s7 As String
			Dim c7 As Char
			Dim yh7 As Boolean = False
			Select Case last
				Case "-"c, "."c, "/"c
					If DOPL.IsDigitChar(DOPL.CharAt(text, 2)) = False Then
						yh7 = True
					ElseIf DOPL.IsDigitChar(DOPL.CharAt(text, 3)) = False Then
						yh7 = True
					Else
						c7 = DOPL.CharAt(text, 4)
						If c7 = "/"c OrElse c7 = "-"c Then
						ElseIf c7 = "."c Then
						Else
							GoTo Title7error
						End If
						s7 = MidStr(text, 5, 2)
						Return (s7.CompareTo("01") >= 0 AndAlso s7.CompareTo("12") <= 0)
					End If
				Case Else
					For i7 As Integer = 1 To 4
						If DOPL.IsDigitChar(DOPL.CharAt(text, i7)) = False Then
							yh7 = True
						End If
					Next
					If yh7 = False Then
						c7 = DOPL.CharAt(text, 5)
						If c7 = "/"c OrElse c7 = "-"c Then
						ElseIf c7 = "."c Then
						Else
							GoTo Title7error
						End If
						s7 = MidStr(text, 6, 2)
						Return (s7.CompareTo("01") >= 0 AndAlso s7.CompareTo("12") <= 0)
					End If
			End Select
			If yh7 Then GoTo Title7error
		End If
' Text of any other length, and seven-character text that fails the shape test, lands here. IsDate
' and a ToDateValue conversion decide, both depending on the current culture, and any conversion
' error gives False.
Title7error:

		Try
			If IsDate(text) Then
				Dim dummy As Date = ToDateValue(text)
				Return True
			End If
		Catch exx As Exception
			WriteDebug(exx.ToString)
		End Try
		Return False

	End Function

	Friend Shared Function IsValidName(text As String) As Boolean    ' File Name Path
		' A name must start with an IsLetterChar letter and continue with letters or digits only.
		' "a_b" fails because the underscore is not a letter, while full-width letters pass.
		If text Is Nothing OrElse text.Length = 0 Then Return False
		If Not DOPL.IsLetterChar(DOPL.LeftChar(text)) Then Return False

		Dim lp As Integer = 0
		For lp = 2 To text.Length
			Dim ch As Char = DOPL.CharAt(text, lp)
			If Char.IsLetterOrDigit(ch) Then
			ElseIf IsLetterChar(ch) Then
			Else
				Return False
			End If
		Next
		Return True
	End Function

	Friend Shared Function IsLetterChar(ByVal ch As Char) As Boolean
		' Below code 256, only Char.IsLetter counts. Above it the test works by exclusion:
		' anything that is not whitespace, separator, punctuation, symbol, digit or control counts
		' as a letter, which includes kanji, kana and combining marks.
		Dim u As Integer = AscW(ch)
		If u >= 0 AndAlso u < 256 Then
			Return Char.IsLetter(ch)
		ElseIf Char.IsWhiteSpace(ch) Then
			Return False
		ElseIf Char.IsSeparator(ch) Then
			Return False
		ElseIf Char.IsPunctuation(ch) Then
			Return False
		ElseIf Char.IsSymbol(ch) Then
			Return False
		ElseIf Char.IsDigit(ch) Then
			Return False
		ElseIf Char.IsControl(ch) Then
			Return False
		Else
			Return True
		End If
	End Function

	Friend Shared Function IsDigitChar(ByVal ch As Char) As Boolean
		' ASCII 0-9 only; full-width digits give False.
		Return ("0"c <= ch AndAlso ch <= "9"c)
	End Function

	Friend Shared Function IsAlphaChar(ByVal ch As Char) As Boolean
		' ASCII A-Z and a-z only.
		Return ("A"c <= ch AndAlso ch <= "Z"c) OrElse ("a"c <= ch AndAlso ch <= "z"c)
	End Function

	Friend Shared Function IsDesignerRegionStart(ByVal line As String) As Boolean
		' Matches only lowercase text ("#region " and lowercase titles), so a line must already be
		' lowercased to match. The title may appear anywhere in the line. IsEndRegion compares the
		' untrimmed line exactly, so leading indentation prevents a match there.
		If line.Trim.StartsWith("#region ") Then
			If InStrPos(line, "windows フォーム デザイナ") > 0 Then Return True
			If InStrPos(line, "windows form デザイナ") > 0 Then Return True
			If InStrPos(line, "windows form designer") > 0 Then Return True
			If InStrPos(line, "デザイナで生成されたコード") > 0 Then Return True
		End If
		Return False
	End Function

	Friend Shared Function IsEndRegion(ByVal line As String) As Boolean
		If line.Equals("#end region") OrElse line.StartsWith("#end region ") Then Return True
		If line.Equals("#endregion") OrElse line.StartsWith("#endregion ") Then Return True
		Return False
	End Function

	Friend Shared Function IsUpgradeRegionStart(ByVal line As String) As Boolean
		' Same lowercase rule, for region titles naming an upgrade wizard or upgrade support.
		If line.Trim.StartsWith("#region ") Then
			If InStrPos(line, "アップグレード ウィザード") > 0 Then Return True
			If InStrPos(line, "upgrade support") > 0 Then Return True
		End If
		Return False
	End Function

	Friend Shared Function IsAllDigits(ByVal text As String) As Boolean
		' ASCII digits only. An empty string gives False, and Nothing throws when its Length is
		' read.
		Dim lp As Integer
		Dim len As Integer = text.Length
		If len = 0 Then Return False
		lp = 0
		Do While lp < len
			lp += 1
			If Not IsDigitChar(CharAt(text, lp)) Then Return False
		Loop
		Return True
	End Function

	Friend Shared Function ToDateValue(ByVal text As String) As Date
		' Seven-character year-month text is completed to the first day: "2024/03" becomes
		' "2024/03/01" and "R01/05/" becomes "R01/05/01". CDate then parses with the current
		' culture and throws if it cannot.
		Dim s As String
		If text.Length = 7 Then
			Select Case RightChar(text)
				Case "-"c, "."c, "/"c
					s = text + "01"
				Case Else
					s = text + "/01"
			End Select
		Else
			s = text
		End If
		ToDateValue = CDate(s)
	End Function

	''' <summary>
	''' Upper-case hex with no prefix or padding. Negative values come out in two's complement: -1
	''' gives "FFFFFFFF".
	''' </summary>
	Friend Shared Function ToHex(ByVal value As Integer) As String
		Return value.ToString("X")
	End Function

	Friend Shared Function CurrentSecond() As Integer
		' Seconds of the current local time, 0-59.
		Return (ParseInt(Date.Now.ToString("ss")))
	End Function

	'============================================================
	'  基本型に対するToStringは既存なので機能拡張としてこちらを定義する
	'============================================================
	Friend Shared Function ToStr(ByVal value As Integer) As String
		Return value.ToString()
	End Function
	Friend Shared Function ToStr(ByVal value As Long) As String
		Return value.ToString()
	End Function
	Friend Shared Function ToStr(ByVal value As Boolean) As String
		' Fixed English text, whatever the current culture.
		If value Then Return "True"

		Return "False"

	End Function

	'------------------------------------------------------------
	Friend Shared Function ParseInt(ByVal text As String) As Integer
		' Parses with the current culture and throws on empty, non-numeric or out-of-range text.
		Return Integer.Parse(text)
	End Function

	'------------------------------------------------------------
	' MANDALA.ini file
	'------------------------------------------------------------
	Friend Shared Function GetIniValue(ByVal key As String, ByVal defaultValue As String, ByVal folder As String) As String
		' Looks up a key in an INI file. The file is IniFilePath once it is cached, otherwise
		' folder + "MANDALA.ini"; folder must end with a separator, because nothing is inserted
		' between them. Each candidate is tried as is, then through a file of the same name plus
		' "~2", which is renamed over it and reopened. If MANDALA.ini cannot be opened,
		' TRIPLEE.ini in the same folder is tried. If that fails too, IniFilePath becomes empty
		' and defaultValue is returned.
		Dim sw_ As Boolean
		Dim s As String
		Dim item As String
		Dim leaf As String
		If Not IniFilePath Is Nothing AndAlso IniFilePath.Length <> 0 Then
			leaf = IniFilePath
		Else
			leaf = folder + "MANDALA.ini"
		End If
		Dim inf As OpenedInputFile = Nothing
		Do                                                 ' INデータのオープン２種類試行
			inf = FileInputOpen(leaf)
			If inf IsNot Nothing Then
				IniFilePath = leaf
				Exit Do
			End If
			inf = FileInputOpen(leaf + "~2")
			If inf IsNot Nothing Then
				' The "~2" file is closed before File.Move so that its open handle does not block
				' the rename. The move fails if the target already exists; that error is swallowed
				' and the search goes on to the next candidate.
				FileInputClose(inf)
				Try
					FileRename(leaf + "~2", leaf)              ' FLUSH or RENAME
					inf = FileInputOpen(leaf)
					If inf IsNot Nothing Then
						IniFilePath = leaf
						Exit Do
					End If
				Catch exx As Exception
					WriteDebug(exx.ToString)
				End Try
			End If
			If leaf.Equals(folder + "TRIPLEE.ini") Then
				IniFilePath = String.Empty
				Return defaultValue
			End If
			leaf = folder + "TRIPLEE.ini"
		Loop
		' ↓ フォーマット
		' [AAAAAAAAAA]
		' key1=
		' key2=
		' ↓
		sw_ = False
		' Lines count only inside the section named after the file (for example [MANDALA] for
		' MANDALA.ini) or inside [MANDALA] or [TRIPLEE]; any other header turns matching off. The
		' key matches case-insensitively at the start of the trimmed line with "=" directly after
		' it, so "width = 80" does not match "WIDTH=". The value keeps its original case and loses
		' one pair of quotes: width="80" gives 80. The first match wins, and the file is closed on
		' both ways out.
		item = key.ToUpper + "="
		Do While Not IsEndOfFile(inf)
			s = ReadLineFrom(inf).Trim
			Dim upper As String = s.ToUpper     ' [TRIPLEE]
			Dim section As String = RemoveExtension(FileNameOf(IniFilePath)).ToUpper
			If upper.Equals("[" + section + "]") Then
				sw_ = True
			ElseIf upper.Equals("[MANDALA]") OrElse upper.Equals("[TRIPLEE]") Then
				sw_ = True
			ElseIf upper.StartsWith("[") Then
				sw_ = False
			ElseIf sw_ Then
				Dim itemLength As Integer = item.Length
				If upper.StartsWith(item) Then
					Dim value As String = MidStr(s, itemLength + 1)
					value = Unquote(value)
					FileInputClose(inf)
					Return value
				End If
			End If
		Loop
		FileInputClose(inf)
		Return defaultValue
	End Function

	' Find Target Prosces name, Null on error
	Friend Shared Function FindProcesses(ByVal processName As String) As Process()
		' Returns an empty array when no process has that name, and Nothing only when the query
		' itself fails.
		Try
			Return Process.GetProcessesByName(processName)
		Catch exx As Exception
			WriteDebug(exx.ToString)
			Return Nothing
		End Try
	End Function

	' Allow GUI to Process
	Friend Shared Sub ProcessEvents()
		' Runs pending window messages, so event handlers can run re-entrantly inside the caller.
		Application.DoEvents()
	End Sub

	Private Shared Randomizer As Random = Nothing
	''' <summary>
	''' Seeded once, on first use, from the clock ticks taken modulo 67108864 so the seed fits CInt.
	''' Returns 0 to maxValue - 1. A maxValue of 0 gives 0, and a negative one throws.
	''' </summary>
	Friend Shared Function RandomNext(ByVal maxValue As Integer) As Integer

		If Randomizer Is Nothing Then
			Dim tiks As Long = DateTime.Now.Ticks Mod 67108864
			Randomizer = New Random(CInt(tiks))
		End If
		Return Randomizer.Next(maxValue)

	End Function

	''' <summary>
	''' A letter from any Unicode letter category, or an underscore, may start an identifier; digits
	''' may not.
	''' </summary>
	Friend Shared Function IsIdentifierStart(ByVal ch As Char) As Boolean
		Dim cat As Globalization.UnicodeCategory = Char.GetUnicodeCategory(ch)
		If _
			cat.Equals(Globalization.UnicodeCategory.UppercaseLetter) OrElse
			cat.Equals(Globalization.UnicodeCategory.LowercaseLetter) OrElse
			cat.Equals(Globalization.UnicodeCategory.TitlecaseLetter) OrElse
			cat.Equals(Globalization.UnicodeCategory.ModifierLetter) OrElse
			cat.Equals(Globalization.UnicodeCategory.OtherLetter) OrElse
			ch.Equals("_"c) Then
			Return True
		Else
			Return False
		End If
	End Function

	''' <summary>
	''' Extends the start set with letter numbers, decimal digits, connector punctuation (which
	''' covers the underscore), combining marks and format characters.
	''' </summary>
	Friend Shared Function IsIdentifierPart(ByVal ch As Char) As Boolean
		Dim cat As Globalization.UnicodeCategory = Char.GetUnicodeCategory(ch)
		If _
			cat.Equals(Globalization.UnicodeCategory.UppercaseLetter) OrElse
			cat.Equals(Globalization.UnicodeCategory.LowercaseLetter) OrElse
			cat.Equals(Globalization.UnicodeCategory.TitlecaseLetter) OrElse
			cat.Equals(Globalization.UnicodeCategory.ModifierLetter) OrElse
			cat.Equals(Globalization.UnicodeCategory.OtherLetter) OrElse
			cat.Equals(Globalization.UnicodeCategory.LetterNumber) OrElse
			cat.Equals(Globalization.UnicodeCategory.DecimalDigitNumber) OrElse
			cat.Equals(Globalization.UnicodeCategory.ConnectorPunctuation) OrElse
			cat.Equals(Globalization.UnicodeCategory.NonSpacingMark) OrElse
			cat.Equals(Globalization.UnicodeCategory.SpacingCombiningMark) OrElse
			cat.Equals(Globalization.UnicodeCategory.Format) Then
			Return True
		Else
			Return False
		End If

	End Function

	''' <summary>
	''' Discards its message, so every WriteDebug call in this class has no visible effect and the
	''' errors passed to it are dropped silently.
	''' </summary>
	Friend Shared Sub WriteDebug(ByVal message As String)
		' NOP
	End Sub

	' This assembly version
	Friend Shared Function VersionString() As String
		Dim vr As Version = Nothing
		Try
			vr = System.Reflection.Assembly.GetExecutingAssembly.GetName().Version
		Catch exx As System.Security.SecurityException
			WriteDebug(exx.ToString)
		End Try
		If vr Is Nothing Then	' 例外発生後
			Return Nothing
		Else
			Return "V" & ToStr(vr.Major) + "." + ToStr(vr.Minor) + "." + ToStr(vr.Build)
		End If
	End Function

	Friend Shared Function VersionStringFull() As String
		Dim vr As Version = Nothing
		Try
			vr = System.Reflection.Assembly.GetExecutingAssembly.GetName().Version
		Catch exx As System.Security.SecurityException
			WriteDebug(exx.ToString)
		End Try
		If vr Is Nothing Then	' 例外発生後
			Return Nothing
		Else
			Return "V" + ToStr(vr.Major) + "." + ToStr(vr.Minor) + "." + ToStr(vr.Build) + "." + ToStr(vr.Revision)
		End If
	End Function

	''' <summary>
	''' StreamLength and StreamSize both return the length in bytes; StreamPosition returns the
	''' current offset.
	''' </summary>
	Friend Shared Function StreamLength(ByVal stream As MemoryStream) As Long
		StreamLength = stream.Length
	End Function

	Friend Shared Function StreamPosition(ByVal stream As MemoryStream) As Long
		StreamPosition = stream.Position
	End Function

	Friend Shared Function StreamSize(ByVal stream As MemoryStream) As Long
		StreamSize = stream.Length
	End Function

	''' <summary>
	''' Folder of the running assembly, with its trailing backslash, taken through FolderOf; empty
	''' on SecurityException.
	''' </summary>
	Friend Shared Function AssemblyFolder() As String
		Try
			Dim wrk As String = System.Reflection.Assembly.GetExecutingAssembly.Location
			Return FolderOf(wrk)
		Catch exx As System.Security.SecurityException
			WriteDebug(exx.ToString)
			Return String.Empty
		End Try
	End Function

	Friend Shared Function ProjectFolder() As String
		' Cuts the build-configuration folder off an output path. "C:\p\bin\Debug\" loses "Debug\"
		' (6 characters) and becomes "C:\p\bin\"; "Release\" loses 8 characters in the same way.
		' The test ignores case, and any other folder is returned unchanged.
		Dim wrk As String = AssemblyFolder()
		Dim chk As String = wrk.ToLower
		If chk.EndsWith("\bin\debug\") Then
			Return LeftStr(wrk, wrk.Length - 6)
		ElseIf chk.EndsWith("\bin\release\") Then
			Return LeftStr(wrk, wrk.Length - 8)
		Else
			Return wrk
		End If
	End Function

	Friend Shared Function StackTraceOf(ByVal ex As Exception) As String
		' Stack trace only, without the message; Nothing for an exception that was never thrown.
		StackTraceOf = ex.StackTrace
	End Function

	Friend Shared Function RGBColor(ByVal red As Integer, ByVal green As Integer, ByVal blue As Integer) As Color
		' Alpha is 255. Each component must be 0-255, otherwise Color.FromArgb throws.
		RGBColor = Color.FromArgb(red, green, blue)
	End Function

	Friend Shared Function RedOf(ByVal value As Color) As Integer
		RedOf = value.R
	End Function

	Friend Shared Function GreenOf(ByVal value As Color) As Integer
		GreenOf = value.G
	End Function

	Friend Shared Function BlueOf(ByVal value As Color) As Integer
		BlueOf = value.B
	End Function


	Friend Shared Function Unquote(ByVal text As String) As String
		' Removes one pair of surrounding double quotes: "80" in quotes gives 80, and a pair of
		' quotes alone gives an empty string. A lone quote, or text quoted on one side only, is
		' returned as is.
		If text Is Nothing OrElse text.Length = 0 Then Return text
		If text.Length < 2 Then Return text
		If text.StartsWith("""") AndAlso text.EndsWith("""") Then Return MidStr(text, 2, text.Length - 2)
		Return text
	End Function

	Friend Shared Sub SetComboItems(ct_ComboBox As ComboBox, items() As String)
		' Replaces the whole item list, keeping array order. A Nothing array throws after the list
		' has already been cleared.
		ct_ComboBox.Items.Clear()
		For i As Integer = 0 To items.Length - 1
			ct_ComboBox.Items.Add(items(i))
		Next
	End Sub

	Friend Shared Function BaseFolder() As String
		' Same result as ProjectFolder; the shared constructor also calls it.
		Return ProjectFolder()
	End Function

	Friend Shared Function EqualsIgnoreCase(ByVal text1 As String, ByVal text2 As String) As Boolean
		' Lowercases both strings with the current culture before comparing. Either argument being
		' Nothing throws.
		If text1.ToLower.Equals(text2.ToLower) Then
			Return True
		Else
			Return False
		End If
	End Function

	Friend Shared Function PathCombine(ByVal folder As String, ByVal fileName As String) As String
		' Path.Combine adds a separator when needed and returns fileName alone when it is rooted.
		Return IO.Path.Combine(folder, fileName)
	End Function

	Friend Shared Function RemoveExtension(ByVal fileName As String) As String
		' Scans backwards and stops at the first "." or "\" it meets. "x.tar.gz" becomes "x.tar",
		' while a dot in a folder name is ignored, so "C:\a.b\file" is returned whole.
		Dim lp As Integer
		For lp = fileName.Length To 1 Step -1
			Select Case CharAtCheckLess(fileName, lp)
				Case "."c
					Return LeftStr(fileName, lp - 1)
				Case "\"c
					Return fileName
			End Select
		Next
		Return fileName
	End Function

	Friend Shared Function TrailingNumber(ByVal text As String) As Integer    ' XXXXX_12345
		' Returns the digits after the last underscore as a number. For "ABC_123" it scans
		' positions 7, 6 and 5, meets "_" at position 4 and parses RightStr(text, 3) = 123. It
		' returns -1 for text shorter than 3, a non-digit before any underscore, an underscore in
		' first or last position, or text made only of digits. A digit run too large for Integer
		' throws from ParseInt.
		Dim lp As Integer
		Dim len As Integer = text.Length
		If len < 3 Then Return -1
		For lp = len To 1 Step -1
			Dim ch As Char = CharAt(text, lp)
			If ch = "_"c AndAlso lp < len AndAlso lp > 1 Then
				Return ParseInt(RightStr(text, len - lp))
			ElseIf Not IsDigitChar(ch) Then
				Return -1
			End If
		Next
		Return -1
	End Function

	Friend Shared Function FileNameOf(ByVal fileName As String) As String
		' Keeps the text after the last backslash. For "C:\a\b.txt" the offsets 3 and 2 add up to
		' 5, so MidStr from position 6 gives "b.txt". A name with no backslash is returned whole,
		' and a trailing backslash gives "".
		Dim ofs_a As Integer = 0
		Dim ofs_b As Integer = 0
		Dim wrk As String = fileName
		Do
			wrk = MidStr(wrk, ofs_a + 1)
			ofs_b += ofs_a
			ofs_a = InStrPos(wrk, "\")
			If ofs_a = 0 Then Exit Do
		Loop
		Return MidStr(fileName, ofs_b + 1)
	End Function

	Friend Shared Function FolderOf(ByVal fileName As String) As String
		' Everything up to and including the last backslash: "C:\a\" for "C:\a\b.txt", and empty
		' when there is no backslash.
		Dim sp As String = FileNameOf(fileName)
		Return LeftStr(fileName, fileName.Length - sp.Length)
	End Function

	Friend Shared Function AfterLastUnderscore(ByVal text As String) As String
		' Same walk as FileNameOf but with "_": "a_b_c" gives "c", and text with no underscore is
		' returned whole.
		Dim ofs_a As Integer = 0
		Dim ofs_b As Integer = 0
		Dim wrk As String = text
		Do
			wrk = MidStr(wrk, ofs_a + 1)
			ofs_b += ofs_a
			ofs_a = InStrPos(wrk, "_")
			If ofs_a = 0 Then Exit Do
		Loop
		Return MidStr(text, ofs_b + 1)
	End Function

	Friend Shared Function ClipboardText() As String
		' Nothing when the clipboard holds no text, because GetData then returns Nothing and CStr
		' keeps it.
		Return CStr(Clipboard.GetDataObject.GetData(DataFormats.Text))
	End Function

	Friend Shared Function ClipboardHasText() As Boolean
		Return Clipboard.GetDataObject.GetDataPresent(DataFormats.Text)
	End Function

	Friend Shared Sub CopyControlText(ByVal source As Control)
		' Puts the trimmed control text on the clipboard; the True argument keeps it there after
		' the program exits.
		Dim data As New DataObject
		data.SetData(DataFormats.Text, source.Text.Trim())
		Clipboard.SetDataObject(data, True)
	End Sub
	Friend Shared Sub CopySelectedText(ByVal source As TextBoxBase)
		' Copies only the current selection, so an empty selection puts an empty string on the
		' clipboard; the ComboBox overload below does the same.
		Dim data As New DataObject
		data.SetData(DataFormats.Text, source.SelectedText)
		Clipboard.SetDataObject(data, True)
	End Sub
	Friend Shared Sub CopySelectedText(ByVal source As ComboBox)
		Dim data As New DataObject
		data.SetData(DataFormats.Text, source.SelectedText)
		Clipboard.SetDataObject(data, True)
	End Sub
End Class
End Namespace
'End of File
