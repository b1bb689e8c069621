' Gathers the shared runtime helpers the WorkFrame code calls: settings chosen once by the shared
' constructor (language flag, assembly major number, input and output encodings), character and
' dialog constants, VB-style 1-based string functions that raise WorkFrameException with numeric
' codes instead of .NET exceptions, date formatting with Japanese era support, OS detection, and
' thin wrappers around WinForms members. Text files are opened through OpenInputFile and the
' OpenOutputFile family, which return Nothing and record LastFileError on failure. Each opened
' handle is pushed on one of two shared linked lists and must be released through CloseInputFile
' or 羣 to be unlinked; ResetAll closes whatever remains. Lines are read with 羞 until IsEndOfFile
' reports True.
Option Explicit On

Imports LansaTix.WorkFrame
Imports System.IO
Imports System.Text

Namespace Global.LansaTix
	'***************************************************************
	'Workframe機能の共通サポートモジュール.
	'***************************************************************
	Partial Friend Class DOPL

		'実行環境の言語名(ThreeLetterISOLanguageName)
		Friend Shared LanguageName As String

		'日本語版/英語版スタイル切り替え
		Friend Const EnglishStyle As Boolean = False
		''' <summary>
		''' Set only by the shared constructor: False when the current culture's three-letter
		''' language is "jpn", True for every other culture. It picks the language of text such as
		''' that in 舂, ShortPathName and NowString.
		''' </summary>
		Friend Shared IsEnglish As Boolean = False

		'文字列の入出力に使う文字コード.
		Friend Shared OutputEncoding As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
		''' <summary>
		''' Stays Nothing until the shared constructor runs. It then holds Shift_JIS for a Japanese
		''' culture and the invariant culture's ANSI code page otherwise, and it is the default
		''' encoding of the one-argument OpenInputFile.
		''' </summary>
		Friend Shared InputEncoding As System.Text.Encoding
		Friend Shared ReadOnly EncodingShiftJis As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
		''' <summary>
		''' Uses the invariant culture's ANSI code page, so the value does not follow the user's
		''' current culture.
		''' </summary>
		Friend Shared ReadOnly EncodingAnsi As System.Text.Encoding = System.Text.Encoding.GetEncoding(System.Globalization.CultureInfo.InvariantCulture.TextInfo.ANSICodePage)
		Friend Shared ReadOnly EncodingUtf16Le As System.Text.Encoding = System.Text.Encoding.GetEncoding(1200)
		Friend Shared ReadOnly EncodingUtf16Be As System.Text.Encoding = System.Text.Encoding.GetEncoding(1201)
		''' <summary>
		''' Holds UTF-8 (code page 65001), the encoding OpenOutputFile demands for .resx targets.
		''' </summary>
		Friend Shared ReadOnly 舫 As System.Text.Encoding = System.Text.Encoding.GetEncoding(65001)

		'クリップボード
		Friend Shared 舩 As Integer = 0 'デフォルト.変換せず.
		''' <summary>
		''' Mode values compared with 舩 in 矍; the default 0 and any other value return clipboard
		''' text unconverted.
		''' </summary>
		Friend Const ClipboardToMbcs As Integer = 1 'MBCSで表せる文字のみ取り込む.
		Friend Const ClipboardToUnicode As Integer = 2 'ラテン文字とMBCSで表せる文字のみ取り込む.

		'アセンブリバージョンのメジャー番号
		Friend Shared ReadOnly AssemblyMajorVersion As Integer = -1
		Friend Shared OptionFlag1 As Boolean = True
		Friend Shared OptionFlag2 As Boolean = False

		Friend Shared OptionValue As Integer = &H34

		''' <summary>
		''' Nothing until LoadOsVersion succeeds; afterwards it caches the Environment.OSVersion
		''' text next to osVersionInfo for OsName and the Windows-version tests.
		''' </summary>
		Private Shared osVersionString As String = Nothing
		Private Shared osVersionInfo As OSVERSIONINFOEX

		''' <summary>
		''' Compared with osVersionInfo.wProductType in OsName to tell a workstation edition from a
		''' server edition of the same NT version.
		''' </summary>
		Private Const NtWorkstation As Byte = 1

		'文字定数
		Friend Const NullChar As Char = ControlChars.NullChar
		Friend Const SpaceCode As Integer = 32
		Friend Const SpaceChar As Char = " "c
		Friend Const WideSpaceChar As Char = ChrW(&H3000)
		Friend Const CrCode As Integer = 13
		Friend Const CrChar As Char = ControlChars.Cr
		Friend Const BackspaceCode As Integer = 8
		Friend Const BackspaceChar As Char = ControlChars.Back
		Friend Const LfCode As Integer = 10
		Friend Const LfChar As Char = ControlChars.Lf
		Friend Const TabChar As Char = ControlChars.Tab
		Friend Const EscapeChar As Char = ChrW(&H1B)
		Friend Const FormFeedChar As Char = ControlChars.FormFeed
		Friend Const BackslashChar As Char = "\"c
		Friend Const SeparatorChar As Char = "\"c
		Friend Const ApostropheChar As Char = "'"c
		Friend Const DoubleQuoteChar As Char = """"c
		Friend Const PeriodChar As Char = "."c
		Friend Const CommaChar As Char = ","c
		Friend Const EmptyChar As Char = ControlChars.NullChar
		Friend Const SingleSpace As String = " "
		Friend Const DoubleSpace As String = "  "
		Friend Const QuadSpace As String = "    "
		Friend Const OctSpace As String = "        "
		''' <summary>
		''' Holds CR followed by LF, built with 諢 at type initialization, which is why it is a
		''' ReadOnly field rather than a Const; 羞 searches saved file text for it.
		''' </summary>
		Friend Shared ReadOnly 脣 As String = 諢(ControlChars.Cr, 1) & 諢(ControlChars.Lf, 1)
		Friend Shared ReadOnly CrLf As String = 諢(ControlChars.Cr, 1) & 諢(ControlChars.Lf, 1)
		Friend Shared ReadOnly LfString As String = 諢(ControlChars.Lf, 1)
		Friend Shared ReadOnly TabString As String = 諢(ControlChars.Tab, 1)
		Friend Const BackslashString As String = "\"
		Friend Const SeparatorString As String = "\"

		'メッセージボックス関連定数
		Friend Const MsgExclamation As MsgBoxStyle = MsgBoxStyle.Exclamation
		Friend Const MsgInformation As MsgBoxStyle = MsgBoxStyle.Information
		Friend Const MsgYesNo As MsgBoxStyle = MsgBoxStyle.YesNo
		Friend Const MsgOkOnly As MsgBoxStyle = MsgBoxStyle.OkOnly
		Friend Const MsgResultOk As MsgBoxResult = MsgBoxResult.Ok
		Friend Const MsgResultYes As MsgBoxResult = MsgBoxResult.Yes
		Friend Const DialogNone As DialogResult = DialogResult.None
		Friend Const DialogOk As DialogResult = DialogResult.OK
		Friend Const DialogCancel As DialogResult = DialogResult.Cancel
		Friend Const DialogAbort As DialogResult = DialogResult.Abort
		Friend Const DialogRetry As DialogResult = DialogResult.Retry
		Friend Const DialogYes As DialogResult = DialogResult.Yes
		Friend Const DialogNo As DialogResult = DialogResult.No
		Friend Const ButtonsOk As MessageBoxButtons = MessageBoxButtons.OK
		Friend Const ButtonsOkCancel As MessageBoxButtons = MessageBoxButtons.OKCancel
		Friend Const ButtonsYesNo As MessageBoxButtons = MessageBoxButtons.YesNo
		Friend Const IconHand As MessageBoxIcon = MessageBoxIcon.Hand
		Friend Const IconQuestion As MessageBoxIcon = MessageBoxIcon.Question
		Friend Const IconExclamation As MessageBoxIcon = MessageBoxIcon.Exclamation
		Friend Const IconAsterisk As MessageBoxIcon = MessageBoxIcon.Asterisk
		Friend Const DefaultButton2 As MessageBoxDefaultButton = MessageBoxDefaultButton.Button2

		'コントロール関連定数
		Friend Shared ReadOnly 翡 As Integer = SystemInformation.MouseWheelScrollLines
		Friend Shared ReadOnly 翔 As ScrollEventType = ScrollEventType.EndScroll
		Friend Shared ReadOnly ImeOn As ImeMode = ImeMode.On
		Friend Shared ReadOnly ImeOff As ImeMode = ImeMode.Off
		Friend Shared ReadOnly CasingNormal As CharacterCasing = CharacterCasing.Normal
		Friend Shared ReadOnly CasingUpper As CharacterCasing = CharacterCasing.Upper
		Friend Shared ReadOnly CasingLower As CharacterCasing = CharacterCasing.Lower

		'ファイルモード
		Friend Shared ReadOnly FileModeAppend As FileMode = FileMode.Append
		Friend Shared ReadOnly FileModeCreate As FileMode = FileMode.Create
		Friend Shared ReadOnly FileModeOpen As FileMode = FileMode.Open

		'ファイルオープン時の例外
		Friend Shared LastFileError As Exception
		''' <summary>
		''' While this is non-empty, both open functions store a test exception in LastFileError
		''' even after a successful open, yet still return the opened file.
		''' </summary>
		Friend Shared FileOpenErrorTest As String = String.Empty

		'オープン中のファイルのリスト
		Private Shared inputFileList As OpenedInputFile = Nothing
		''' <summary>
		''' Heads of the two singly linked lists of open files, chained through NextFile. Opening
		''' pushes a handle at the head, the close functions unlink it, and ResetAll walks both
		''' lists; Nothing means no file of that kind is open.
		''' </summary>
		Private Shared outputFileList As OpenedOutputFile = Nothing

		''' <summary>
		''' Runs once before any shared member is used. InputEncoding depends on the language test,
		''' while OutputEncoding is set to Shift_JIS afterwards whatever the language.
		''' </summary>
		Shared Sub New()

			'実行時の環境内のアセンブリからバージョンメジャー番号を取得
			Try
				' If reading the version raises SecurityException, the major number becomes 9
				' instead of staying -1; BeepSound and OpenOutputFile branch on this value.
				AssemblyMajorVersion = Reflection.Assembly.GetExecutingAssembly.GetName.Version.Major
			Catch ex As System.Security.SecurityException
				碪(ex.ToString)
				AssemblyMajorVersion = 9
			End Try

			'言語を判別して日本語か否かをフラグにセット
			LanguageName = System.Globalization.CultureInfo.CurrentCulture.ThreeLetterISOLanguageName
			' String.Equals is ordinal and case-sensitive, so only the exact code "jpn" selects
			' Japanese; every other culture, including the invariant one, is treated as English.
			If LanguageName.Equals("jpn") Then
				IsEnglish = False
				InputEncoding = EncodingShiftJis
			Else
				IsEnglish = True
				InputEncoding = EncodingAnsi
			End If

			' Output stays Shift_JIS even under an English culture unless a caller later replaces
			' OutputEncoding.
			OutputEncoding = EncodingShiftJis

		End Sub

		''' <summary>
		''' Returns the debug-support caption in the language chosen by IsEnglish.
		''' </summary>
		Friend Shared Function 舂() As String
			'デバッグ支援情報
			If IsEnglish Then
				Return "X  Debug support info: "
			Else
				Return "■ デバッグ支援情報: "
			End If
		End Function

		'■短い形式のパス名を取得します。
		Friend Shared Function ShortPathName(ByVal longPath As String) As String
			' A 300-character buffer of NUL characters (秡(0)) receives the short path; the API
			' leaves the unused tail as NUL, which OmitTerminator cuts off.
			Dim buffer As String = 諢(秡(0), 300)
			Dim result As Integer
			Dim shortPath As String

			result = OSGetShortPathName(longPath, buffer, 300)
			' A zero result means the API failed. When IsEnglish is set the English message is
			' thrown first, so the Japanese Throw below is reached only for Japanese.
			If result = 0 Then
				If IsEnglish Then
					Throw New WorkFrameException("""" & "File " & longPath & " not found." & """")
				End If
				Throw New WorkFrameException("｢ファイル " & longPath & " が見つかりません (GetShortPathName)｣")
			End If

			shortPath = OmitTerminator(buffer)
			Return shortPath
		End Function

		''' <summary>
		''' Returns the text before the first NUL, or the whole text when it has none; e.g. a buffer
		''' holding 11 path characters followed by NULs has its first NUL at index 11 and yields
		''' those 11 characters.
		''' </summary>
		Private Shared Function OmitTerminator(ByVal text As String) As String
			Dim index As Integer
			index = text.IndexOf(秡(0))
			' The character search and an ordinal string search must point at the same first
			' NUL (a culture search finds NUL at 0). Any disagreement raises 77598.
			If index <> text.IndexOf(諢(秡(0), 1), StringComparison.Ordinal) Then
				Throw New WorkFrameException("77598,OmitTerminator")
			End If

			If index >= 0 Then
				' The 0-based index of the NUL equals the number of characters before it, so it
				' can be passed straight to 秬 as a length; a NUL at index 0 gives an empty string.
				Return 秬(text, index)
			End If
			Return text
		End Function

		'■指定題名のアプリケーションウィンドウを最前面に表示します。
		Friend Shared Sub 誄(ByVal title As String)
			Dim handle As IntPtr
			' Passing Nothing as the class name matches a top-level window of any class by exact
			' title; when none matches the handle is zero, and the foreground call's result is not
			' checked.
			handle = FindWindow(Nothing, title) 'ウィンドウ クラス名=NULL
			SetForegroundWindow(handle)
		End Sub

		''' <summary>
		''' Overload by process ID that uses AppActivate instead of a title lookup.
		''' </summary>
		Friend Shared Sub 誄(ByVal processId As Integer)
			AppActivate(processId)
		End Sub

		''' <summary>
		''' Fills osVersionInfo and osVersionString on the first successful call and then answers
		''' True from the cache. If GetVersionEx fails the string stays Nothing, so the next call
		''' tries again.
		''' </summary>
		Private Shared Function LoadOsVersion() As Boolean

			If osVersionString Is Nothing Then
				osVersionInfo = New OSVERSIONINFOEX
				' GetVersionEx reads dwOSVersionInfoSize to know which structure it was given, so
				' the marshaled size must be stored before the call.
				osVersionInfo.dwOSVersionInfoSize = Runtime.InteropServices.Marshal.SizeOf(osVersionInfo)
				If Not GetVersionEx(osVersionInfo) Then Return False
				osVersionString = Environment.OSVersion.ToString
			End If

			Return True
		End Function

		'■Windowsフォルダのフル パス名を返します。
		Friend Shared Function WindowsDirectory() As String
			' The API fills a 256-character NUL buffer, with 255 passed as its size. The
			' terminator is cut off and a trailing backslash removed, so callers can append
			' "\Media\..." without doubling it; e.g. a root "C:\" becomes "C:".
			Dim windowsDir As String = 諢(秡(0), 256)
			GetWindowsDirectory(windowsDir, 255)
			windowsDir = OmitTerminator(windowsDir)

			If windowsDir.EndsWith("\") Then
				Return 秬(windowsDir, windowsDir.Length - 1)
			End If

			Return windowsDir
		End Function

		'■ビープ音を鳴らします.
		Friend Shared Sub BeepSound()
			' Major number 10 or 9 uses the VB Interaction.Beep; any other value, including the
			' initial -1, calls the Win32 Beep with 440 Hz for 200 ms.
			If AssemblyMajorVersion = 10 Then
				Interaction.Beep()
			ElseIf AssemblyMajorVersion = 9 Then
				Interaction.Beep()
			Else
				Beep(440, 200)
			End If
		End Sub

		'■オペレーティング システムを示す文字列を返します.
		Friend Shared Function OsName() As String
			' Matches prefixes of the Environment.OSVersion text; for NT 6.0 and 6.1 the product
			' type separates client from server names. Returns Nothing when version loading fails
			' or the prefix is none of the five listed.
			If LoadOsVersion() = False Then
				Return Nothing
			ElseIf osVersionString.StartsWith("Microsoft Windows NT 6.1") Then
				If osVersionInfo.wProductType = NtWorkstation Then Return "Windows 7"
				Return "Windows Server 2008 R2"
			ElseIf osVersionString.StartsWith("Microsoft Windows NT 6.0") Then
				If osVersionInfo.wProductType = NtWorkstation Then Return "Windows Vista"
				Return "Windows Server 2008"
			ElseIf osVersionString.StartsWith("Microsoft Windows NT 5.0") Then
				Return "Windows 2000"
			ElseIf osVersionString.StartsWith("Microsoft Windows NT 5.1") Then
				Return "Windows XP"
			ElseIf osVersionString.StartsWith("Microsoft Windows NT 5.2") Then
				Return "Windows 2003"
			Else
				Return Nothing
			End If
		End Function

		'■Windows 7/Server 2008 R2またはそれより後のOS上で実行されているか否かを返します.
		Friend Shared Function IsWindows7OrLater() As Boolean
			' True only for the prefixes NT 7.0, 6.2 and 6.1; NT 6.0, any other prefix and a
			' failed version load give False.
			If LoadOsVersion() = False Then
				Return False
			ElseIf osVersionString.StartsWith("Microsoft Windows NT 7.0") Then
				Return True
			ElseIf osVersionString.StartsWith("Microsoft Windows NT 6.2") Then 'Windows 8
				Return True
			ElseIf osVersionString.StartsWith("Microsoft Windows NT 6.1") Then 'Windows 7, Windows Server 2008 R2
				Return True
			ElseIf osVersionString.StartsWith("Microsoft Windows NT 6.0") Then 'Windows Vista, Windows Server 2008
				Return False
			Else
				Return False
			End If
		End Function

		'■Windows Vista/Server 2008またはそれより後のOS上で実行されているか否かを返します.
		Friend Shared Function IsPlainMode() As Boolean
			' Same prefix test as IsWindows7OrLater except that NT 6.0 also counts, so it is True
			' for 6.0, 6.1, 6.2 and 7.0 only.
			If LoadOsVersion() = False Then
				Return False
			ElseIf osVersionString.StartsWith("Microsoft Windows NT 7.0") Then
				Return True
			ElseIf osVersionString.StartsWith("Microsoft Windows NT 6.2") Then 'Windows 8
				Return True
			ElseIf osVersionString.StartsWith("Microsoft Windows NT 6.1") Then 'Windows 7, Windows Server 2008 R2
				Return True
			ElseIf osVersionString.StartsWith("Microsoft Windows NT 6.0") Then 'Windows Vista, Windows Server 2008
				Return True
			Else
				Return False
			End If
		End Function

		'■標準の「起動」音を鳴らします.
		Friend Shared Sub PlayStartupSound()
			' Looks for the sound first under the Media subfolder of the Windows directory and
			' then directly in it. SND_ASYNC (flag 1) returns at once, so the 1200 ms sleep holds
			' the caller while the sound plays; when neither file exists there is no sound and no
			' delay.
			Dim soundPath As String = WindowsDirectory() & "\Media\tada.wav"
			If FileExists(soundPath) Then
				sndPlaySound(soundPath, 1) 'SND_ASYNC
				System.Threading.Thread.Sleep(1200)
				Return
			End If

			soundPath = WindowsDirectory() & "\tada.wav"
			If FileExists(soundPath) Then
				sndPlaySound(soundPath, 1) 'SND_ASYNC
				System.Threading.Thread.Sleep(1200)
				Return
			End If

			Return
		End Sub

		'■このプロセスを終了します.
		Friend Shared Sub ExitProcess(ByVal exitCode As Integer)
			' Environment.Exit ends the whole process with exitCode, whatever forms or threads are
			' still running.
			System.Environment.Exit(exitCode)
		End Sub

		'■このアプリケーションを終了します. プロセスは終了しません: セントラル側では, 終了要求に
		' 応答したあとでサーバ (Communicator) がこのセッションを破棄し, 他のセッションを続けます.
		Friend Shared Sub EndApplication()
		End Sub

		'■数字列のデータを指定された書式に従った文字列に変換します.
		Friend Shared Function FormatText(ByVal value As String, ByVal pattern As String) As String
			' value is parsed as Decimal in the current culture, so non-numeric input throws
			' FormatException. A pattern ending in "." is applied without that period, which is
			' then appended; e.g. value "1234" with "#,##0." gives "1,234." under a culture whose
			' group separator is a comma.
			If pattern.EndsWith(".") Then
				'書式末尾の小数点を除いて変換し, 小数点を付け直す.
				Return Decimal.Parse(value).ToString(秬(pattern, pattern.Length - 1)) & "."
			End If

			Return Decimal.Parse(value).ToString(pattern)
		End Function

		Friend Shared Function Integer_Format_Round(ByVal value As Integer, ByVal pattern As String) As String
			Return value.ToString(pattern)
		End Function

		''' <summary>
		''' Rewrites VB-style tokens into .NET ones before formatting: the first YYYY becomes yyyy,
		''' an "mm" right after it (with or without one separator) becomes month MM, and the first
		''' DD becomes dd. For "YYYY/mm/DD", yyyy goes in at position 1, "mm" at 6 gives
		''' "yyyy/MM/DD", and DD at 9 gives "yyyy/MM/dd"; searching an upper-cased copy keeps
		''' positions valid because each replacement has the same length.
		''' </summary>
		Friend Shared Function FormatDate(ByVal value As Date, ByVal pattern As String) As String
			Dim pos As Integer
			'日付書式を変換する.
			pos = 秕(pattern.ToUpper, "YYYY")
			If pos > 0 Then
				pattern = 秬(pattern, pos - 1) & "yyyy" & 諠(pattern, pos + 4)
			End If
			' .NET reads lowercase mm as minutes, so only the lowercase pair directly after the
			' year is turned into the month.
			If pos > 0 AndAlso 諠(pattern, pos + 5, 2).Equals("mm") Then
				pattern = 秬(pattern, pos + 4) & "MM" & 諠(pattern, pos + 7)
			ElseIf pos > 0 AndAlso 諠(pattern, pos + 4, 2).Equals("mm") Then
				pattern = 秬(pattern, pos + 3) & "MM" & 諠(pattern, pos + 6)
			End If
			pos = 秕(pattern.ToUpper, "DD")

			If pos > 0 Then
				pattern = 秬(pattern, pos - 1) & "dd" & 諠(pattern, pos + 2)
			End If

			Dim result As String
			' Patterns starting with "ggee" print one era character chosen by
			' JapaneseCalendar.GetEra's number, then the era year as two digits, then the pattern
			' after its first four characters applied with "yyyy" in front and those four year
			' digits dropped; e.g. era 4 and era year 7 give the fourth character followed by
			' "07".
			If pattern.ToLower.StartsWith("ggee") Then
				Dim calendar As New System.Globalization.JapaneseCalendar
				Dim text As String
				text = 諠("明大昭平令", calendar.GetEra(value), 1) & calendar.GetYear(value).ToString("D2") & 諠(value.ToString("yyyy" & 諠(pattern, 5)), 5)
				result = text
			ElseIf pattern.ToLower.StartsWith("gggee") Then
				' "gggee" does not begin with "ggee", so this branch is reachable. It takes the
				' two-character era name starting at 2 × era − 1 (era 3 starts at 5) and applies
				' the pattern after its first five characters.
				Dim calendar As New System.Globalization.JapaneseCalendar
				Dim text As String
				text = 諠("明治大正昭和平成令和", 2 * calendar.GetEra(value) - 1, 2) & calendar.GetYear(value).ToString("D2") & 諠(value.ToString("yyyy" & 諠(pattern, 6)), 5)
				result = text
			Else
				result = value.ToString(pattern)
			End If
			Return result

		End Function

		'■日付を表す文字列を書式を指定して日付型の文字列に変換します.
		'(例)
		''DOPL.FormatDateString("20001224", "YYYY/MM/DD", True) 'return "2000/12/24"
		'(備考)
		'(1)日付として解釈できない文字列はそのまま返します.
		Friend Shared Function EditDate(ByVal value As String, ByVal pattern As String, ByVal sortable As Boolean) As String
			Dim pos As Integer
			' Nothing or empty input gives an empty string. Tokens are converted as in FormatDate,
			' which leaves an already converted pattern as it is. Text that IsDateString rejects,
			' or that ToDate or FormatDate fails on, comes back unchanged.
			If value Is Nothing OrElse value.Length = 0 Then Return String.Empty

			pos = 秕(pattern.ToUpper, "YYYY")
			If pos > 0 Then
				pattern = 秬(pattern, pos - 1) & "yyyy" & 諠(pattern, pos + 4)
			End If
			If pos > 0 AndAlso 諠(pattern, pos + 5, 2).Equals("mm") Then
				pattern = 秬(pattern, pos + 4) & "MM" & 諠(pattern, pos + 7)
			ElseIf pos > 0 AndAlso 諠(pattern, pos + 4, 2).Equals("mm") Then
				pattern = 秬(pattern, pos + 3) & "MM" & 諠(pattern, pos + 6)
			End If
			pos = 秕(pattern.ToUpper, "DD")

			If pos > 0 Then
				pattern = 秬(pattern, pos - 1) & "dd" & 諠(pattern, pos + 2)
			End If

			If IsDateString(value) Then
				Try
					Dim parsed As Date = ToDate(value)
					Return FormatDate(parsed, pattern)
				Catch ex As System.Exception
					碪(ex.ToString)
					Return value
				End Try
			Else
				Return value
			End If
		End Function

		'■入力ファイルをオープンします.
		'(備考) (1)その後の読み込みは、この関数の戻り値である開かれたファイルの
		'情報を示すデータオブジェクトを利用して行います.
		Friend Shared Function OpenInputFile(ByVal path As String) As OpenedInputFile
			' Opens for reading with FileMode.Open and InputEncoding; because the reader also
			' detects byte-order marks, a file starting with a BOM is read in the encoding that
			' BOM names.
			Return OpenInputFile(path, FileModeOpen, InputEncoding)
		End Function

		'■入力ファイルをオープンします.
		Friend Shared Function OpenInputFile(ByVal path As String, ByVal mode As FileMode, ByVal encoding As System.Text.Encoding) As OpenedInputFile
			' Any failure while opening is caught: the exception goes to LastFileError and Nothing
			' is returned, so callers must test the result rather than expect an exception.
			' FileShare.Read lets other readers in but refuses writers while the file is open.
			Dim opened As New OpenedInputFile(path, mode)
			Try
				opened.BaseStream = IO.File.Open(path, mode, FileAccess.Read, FileShare.Read)
				opened.Reader = New StreamReader(opened.BaseStream, encoding, True)
				' The handle is pushed on inputFileList only after the stream and reader exist, so
				' a failed open never appears in the list.
				opened.NextFile = inputFileList
				inputFileList = opened
				If FileOpenErrorTest.Length > 0 Then
					LastFileError = New Exception("File Input Open Error Test")
				End If
				Return opened
			Catch ex As Exception
				LastFileError = ex
				Return Nothing
			End Try
		End Function

		'■出力ファイルをオープンします.
		'(備考) (1)その後の書き込みは、この関数の戻り値である開かれたファイルの情報を
		'示すデータオブジェクトを利用して行います.
		Friend Shared Function 誡(ByVal path As String) As OpenedOutputFile
			' Creates or truncates the file and writes in OutputEncoding; the parent directory is
			' not created.
			Return OpenOutputFile(path, FileModeCreate, OutputEncoding, False)
		End Function

		'■出力ファイルをオープンします.
		Friend Shared Function OpenOutputFile(ByVal path As String, ByVal createDirectory As Boolean) As OpenedOutputFile
			Return OpenOutputFile(path, FileModeCreate, OutputEncoding, createDirectory)
		End Function

		'■出力ファイルをオープンします.
		Friend Shared Function OpenOutputFile(ByVal path As String, ByVal mode As FileMode, ByVal encoding As System.Text.Encoding) As OpenedOutputFile
			Return OpenOutputFile(path, mode, encoding, False)
		End Function

		'■出力ファイルをオープンします.
		'(備考)
		'(1).resxおよびプロジェクトファイルはUTF-8で出力しなければなりません.
		Friend Shared Function OpenOutputFile(ByVal path As String, ByVal mode As FileMode, ByVal encoding As System.Text.Encoding, ByVal createDirectory As Boolean) As OpenedOutputFile
			' Encoding rules are checked before anything touches the disk, and they raise
			' WorkFrameException rather than returning Nothing. .resx files and their "~" copies
			' always need an encoding whose BodyName is "utf-8"; VB or C# project files need it
			' only when AssemblyMajorVersion is 8, 9 or 10.
			Dim lowerPath As String = path.ToLower
			If lowerPath.EndsWith(".resx") OrElse lowerPath.EndsWith(".resx~") Then
				If Not encoding.BodyName.ToLower.Equals("utf-8") Then
					Throw New WorkFrameException("77920,FileOutputOpen")
				End If
			ElseIf AssemblyMajorVersion = 10 OrElse AssemblyMajorVersion = 9 OrElse AssemblyMajorVersion = 8 Then
				If lowerPath.EndsWith(".vbproj") OrElse lowerPath.EndsWith(".vbproj~") OrElse lowerPath.EndsWith(".csproj") OrElse lowerPath.EndsWith(".csproj~") Then
					If Not encoding.BodyName.ToLower.Equals("utf-8") Then
						Throw New WorkFrameException("77922,FileOutputOpen")
					End If
				End If
			End If

			'ファイル出力ディレクトリが存在しなければ作る.
			If createDirectory AndAlso Not DirectoryExists(DirectoryOf(path)) Then Me_CreateDirectory(DirectoryOf(path))

			' Mode is kept on the handle. The stream and writer are attached inside the Try, so a
			' failure leaves LastFileError set and returns Nothing, as on the input side.
			Dim opened As New OpenedOutputFile(path, mode)
			Try
				' FileShare.Write admits other writers but no readers. Create truncates an
				' existing file and Append starts at its end. A StreamWriter writes the encoding's
				' preamble only at stream position 0, so appending to a non-empty UTF-8 file adds
				' no second byte-order mark.
				opened.BaseStream = IO.File.Open(path, mode, FileAccess.Write, FileShare.Write)
				If mode.Equals(FileModeAppend) Then
					opened.Writer = New StreamWriter(opened.BaseStream, encoding)
				Else
					opened.Writer = New StreamWriter(opened.BaseStream, encoding)
				End If
				opened.NextFile = outputFileList
				outputFileList = opened

				If FileOpenErrorTest.Length > 0 Then
					LastFileError = New Exception("File Output Open Error Test")
				End If

				Return opened
			Catch ex As Exception
				LastFileError = ex
				Return Nothing
			End Try
		End Function

		Private Shared Function Me_CreateDirectory(ByVal path As String) As Boolean
			Return CreateDirectory(path)
		End Function

		'■入力ファイルをクローズします.
		Friend Shared Sub CloseInputFile(ByVal file As OpenedInputFile)
			' Raises 77810 for Nothing and 77811 for a handle already closed, since closing clears
			' Reader. The reader is closed before its stream and both references are dropped. The
			' handle is then unlinked from inputFileList; when it is not the head, the walk looks
			' for its predecessor, so the handle must still be on the list.
			Dim current As OpenedInputFile
			If file Is Nothing Then
				Throw New WorkFrameException("77810,FileInputClose")
			End If
			If file.Reader Is Nothing Then
				Throw New WorkFrameException("77811,FileInputClose")
			End If
			file.Reader.Close()
			file.BaseStream.Close()
			file.Reader = Nothing
			file.BaseStream = Nothing
			' The handle's own NextFile is left untouched, which lets ResetAll step to the next
			' handle after closing this one.
			If inputFileList Is file Then
				inputFileList = file.NextFile
			Else
				current = inputFileList
				While current.NextFile IsNot file
					current = current.NextFile
				End While
				current.NextFile = file.NextFile
			End If
		End Sub

		'■出力ファイルをクローズします.
		Friend Shared Sub 羣(ByVal file As OpenedOutputFile)
			' Mirror of CloseInputFile for output: Nothing raises 77820 and a handle already
			' closed raises 77821. Closing the writer first flushes its buffered text into the
			' stream before the stream itself is closed.
			Dim current As OpenedOutputFile
			If file Is Nothing Then
				Throw New WorkFrameException("77820,FileOutputClose")
			End If
			If file.Writer Is Nothing Then
				Throw New WorkFrameException("77821,FileOutputClose")
			End If
			file.Writer.Close()
			file.BaseStream.Close()
			file.Writer = Nothing
			file.BaseStream = Nothing
			If outputFileList Is file Then
				outputFileList = file.NextFile
			Else
				current = outputFileList
				While current.NextFile IsNot file
					current = current.NextFile
				End While
				current.NextFile = file.NextFile
			End If
		End Sub

		Friend Shared Function GetLastWriteTime(ByVal path As String) As Date
			Return System.IO.File.GetLastWriteTime(path)
		End Function

		'■入力ファイルの終わりを検出します.
		Friend Shared Function IsEndOfFile(ByVal file As OpenedInputFile) As Boolean
			' True for a closed handle or an empty file. Otherwise the answer comes from
			' Remainder: Nothing means 羞 has not yet drained the stream, so more text remains, and
			' an empty Remainder means every line has been returned.
			If file.BaseStream Is Nothing OrElse file.BaseStream.Length = 0 Then
				Return True
			End If

			If file.Remainder Is Nothing Then
				Return False
			Else
				If file.Remainder.Length > 0 Then
					Return False
				Else
					Return True
				End If
			End If
		End Function

		'■テキストファイルのデータを「改行」までの長さまで読み込んで返します.
		'(備考)
		'(1)改行は読み込み動作の結果の文字列には現れない.
		Friend Shared Function 羞(ByVal file As OpenedInputFile) As String
			'CRLFとLFの2つの改行に対応する.
			If file.Remainder Is Nothing Then
				' First phase: lines come straight from the reader while Remainder is Nothing.
				Dim line As String = file.Reader.ReadLine
				' StreamReader reads ahead in blocks, so Position reaching Length only means every
				' byte is buffered, not that every line was returned. The buffered rest is moved
				' into Remainder; later calls split lines from it, and IsEndOfFile learns the end
				' from it.
				If file.BaseStream.Position >= file.BaseStream.Length Then
					'ストリームの読み込みがすべて終わった場合, 残りを保持する.
					Dim rest As String = file.Reader.ReadToEnd
					' The final line break is kept: splitting it off below already yields no extra
					' empty line, and a blank last line still comes back as one.
					file.Remainder = rest
				End If
				Return line
			ElseIf file.Remainder.Length > 0 Then
				'保持した残りから1行を取り出す.
				Dim rest As String = file.Remainder
				' Second phase: the line ends at the earlier of a CRLF or a bare LF in the saved
				' text. For "b" CR LF "c" LF, CRLF at 2 and LF at 3 return "b" and keep "c" LF;
				' then CRLF at 0 and LF at 2 return "c" and leave an empty Remainder, which ends
				' the file.
				Dim crLfPos As Integer = 秕(rest, 脣)
				Dim lfPos As Integer = 秕(rest, LfString)
				' A CRLF found before any bare LF always has its LF one place after it, so crLfPos
				' is then less than lfPos; a bare LF earlier in the text makes lfPos smaller and
				' takes the LF branch.
				If crLfPos > 0 AndAlso crLfPos < lfPos Then
					file.Remainder = 諠(rest, crLfPos + 2)
					Return 秬(rest, crLfPos - 1)
				ElseIf lfPos > 0 Then
					file.Remainder = 諠(rest, lfPos + 1)
					Return 秬(rest, lfPos - 1)
				Else
					' Text without any line break is returned whole as the last line.
					file.Remainder = String.Empty
					Return rest
				End If
			Else
				' Reading after Remainder has been used up raises 77410, so callers test
				' IsEndOfFile before each call.
				Throw New WorkFrameException("77410,LineInput")
			End If
		End Function

		''' <summary>
		''' WriteLine appends the writer's NewLine, CR LF by default, after the text.
		''' </summary>
		Friend Shared Sub 誑(ByVal file As OpenedOutputFile, ByVal text As String)
			file.Writer.WriteLine(text)
		End Sub

		'■ファイル移動.
		Friend Shared Sub MoveFile(ByVal source As String, ByVal destination As String)
			IO.File.Move(source, destination)
		End Sub

		Friend Shared Sub CopyFile(ByVal source As String, ByVal destination As String)
			' Without the overwrite flag, an existing destination makes File.Copy throw
			' IOException; CopyFileOverwrite passes True instead.
			IO.File.Copy(source, destination)
		End Sub

		'■上書きコピー.
		Friend Shared Sub CopyFileOverwrite(ByVal source As String, ByVal destination As String)
			IO.File.Copy(source, destination, True)
		End Sub

		'■ファイルを1つ削除します.
		Friend Shared Sub DeleteFile(ByVal path As String)
			IO.File.Delete(path)
		End Sub

		''' <summary>
		''' Returns Nothing when the file was deleted or when the file or its directory is missing,
		''' both counting as nothing to delete; any other failure returns the exception's message
		''' instead of throwing.
		''' </summary>
		Friend Shared Function TryDeleteFile(ByVal path As String) As String
			Dim message As String = Nothing
			Try
				System.IO.File.Delete(path)
			Catch ex As System.IO.FileNotFoundException
				碪(ex.ToString)
			Catch ex As System.IO.DirectoryNotFoundException
				碪(ex.ToString)
			Catch ex As System.Exception
				message = ex.Message
			End Try
			Return message
		End Function

		''' <summary>
		''' Sets or clears only the ReadOnly bit and keeps the other attributes. Any failure, such
		''' as a missing file, goes to 碪 and is otherwise ignored.
		''' </summary>
		Friend Shared Sub SetReadOnly(ByVal path As String, ByVal readOnlyFlag As Boolean)
			Try
				If readOnlyFlag Then
					System.IO.File.SetAttributes(path, System.IO.File.GetAttributes(path) Or FileAttributes.ReadOnly)
				Else
					System.IO.File.SetAttributes(path, System.IO.File.GetAttributes(path) And Not System.IO.FileAttributes.ReadOnly)
				End If
			Catch ex As System.Exception
				碪(ex.ToString)
			End Try
		End Sub

		'■ひとつのファイルが読み取り専用として存在するかどうかを返します.
		Friend Shared Function IsReadOnlyFile(ByVal path As String) As Boolean
			' False is returned when the attributes cannot be read, so a missing path reads as not
			' read-only.
			Dim result As Boolean = False
			Try
				result = (System.IO.File.GetAttributes(path) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly
			Catch ex As System.Exception
				碪(ex.ToString)
			End Try
			Return result
		End Function

		'■カレントドライブを変更します.
		Friend Shared Sub ChangeDrive(ByVal path As String)
			' Uses the first two characters as the new current directory, e.g. "D:\work" becomes
			' "D:"; 秬 passes a shorter path whole.
			Directory.SetCurrentDirectory(秬(path, 2))
			Return
		End Sub

		'■カレントディレクトリを変更します.
		Friend Shared Sub ChangeDirectory(ByVal path As String)
			Directory.SetCurrentDirectory(path)
			Return
		End Sub

		'■ファイルの存在を判別します.
		Friend Shared Function FileExists(ByVal path As String) As Boolean
			Return IO.File.Exists(path)
		End Function

		'■入力ファイルのバイト数の取得
		Friend Shared Function InputFileLength(ByVal file As OpenedInputFile) As Long
			' Counts bytes of the underlying stream, not characters.
			Return file.BaseStream.Length
		End Function

		'■全ファイルをクローズします.
		Friend Shared Sub ResetAll()
			' Closes every file still open. Exceptions inside the loops are swallowed, but a list
			' that is not empty afterwards raises 77193 or 77194, so an input failure throws
			' before any output file is closed. Each loop reads NextFile after closing, which
			' works because closing leaves that link in place.
			Try
				Dim inputFile As OpenedInputFile = inputFileList
				While inputFile IsNot Nothing
					CloseInputFile(inputFile)
					inputFile = inputFile.NextFile
				End While
			Catch ex As System.Exception
				碪(ex.ToString)
			End Try
			If inputFileList IsNot Nothing Then Throw New WorkFrameException("77193,Reset")

			Try
				Dim outputFile As OpenedOutputFile = outputFileList
				While outputFile IsNot Nothing
					羣(outputFile)
					outputFile = outputFile.NextFile
				End While
			Catch ex As System.Exception
				碪(ex.ToString)
			End Try
			If outputFileList IsNot Nothing Then Throw New WorkFrameException("77194,Reset")

			Return
		End Sub

		'■外部プロセスの実行.
		Friend Shared Function 罘(ByVal fileName As String, ByVal arguments As String, ByVal style As DoplWindowStyle) As Integer
			'起動時のウィンドウスタイルの指定は起動先が窓を開く場合のみ有効.
			Dim startInfo As New System.Diagnostics.ProcessStartInfo(fileName)
			' Starts the program and returns only its process ID. The style value is cast straight
			' to ProcessWindowStyle, so 0 in DoplWindowStyle maps to Normal.
			startInfo.WindowStyle = CType(style, ProcessWindowStyle)
			startInfo.Arguments = arguments
			Dim started As System.Diagnostics.Process = System.Diagnostics.Process.Start(startInfo)
			Return started.Id
		End Function

		'■外部プロセスの実行.
		Friend Shared Function StartProcess(ByVal fileName As String, ByVal arguments As String, ByVal style As DoplWindowStyle) As System.Diagnostics.Process
			'起動時のウィンドウスタイルの指定は起動先が窓を開く場合のみ有効.
			Dim startInfo As New System.Diagnostics.ProcessStartInfo(fileName)
			' Same start-up as 罘 but returns the Process object, so callers can wait on it or read
			' its exit code.
			startInfo.WindowStyle = CType(style, ProcessWindowStyle)
			startInfo.Arguments = arguments
			Dim started As System.Diagnostics.Process = System.Diagnostics.Process.Start(startInfo)
			Return started
		End Function

		'■外部プロセスの実行.
		Friend Shared Sub StartShell(ByVal fileName As String)
			' Starts fileName with default settings and no arguments, discarding the Process
			' object.
			System.Diagnostics.Process.Start(fileName)
		End Sub

		'■日付として解釈できる文字列か否かを返します.
		Friend Shared Function IsDateString(ByVal text As String) As Boolean
			' Nothing gives False. Seven-character text is first tested for two year-month shapes
			' and answered directly when one matches. Otherwise the text goes through IsDate on
			' its era-expanded form and a trial ToDate, and any exception means False.
			Dim invalid As Boolean
			Dim month As String

			If text Is Nothing Then Return False

			'長さ7の時はyyyy/mm形式か否かを判定する.
			If text.Length = 7 Then
				invalid = False

				' A separator at the end means a shape such as "平21/10/": characters 2 and 3 are
				' digits, character 4 is a separator and characters 5-6 are the month. The first
				' character is not checked.
				Select Case RightChar(text)
					Case "-"c, "."c, "/"c
						If Not IsDigitChar(祓(text, 2)) Then
							invalid = True
						ElseIf Not IsDigitChar(祓(text, 3)) Then
							invalid = True
						Else
							Select Case 祓(text, 4)
								Case "/"c, "-"c, "."c
									month = 諠(text, 5, 2)
									' The month is compared as text against "01" and "12", so "10"
									' passes and "13" returns False at once, without the general
									' test.
									Return month.CompareTo("01") >= 0 AndAlso month.CompareTo("12") <= 0
								Case Else
									invalid = True
							End Select
						End If

					Case Else
						' Otherwise the shape is four digits, a separator and a two-character
						' month: "1234/05" is True and "1234/13" is False.
						For i As Integer = 1 To 4
							If Not IsDigitChar(祓(text, i)) Then invalid = True
						Next
						If Not invalid Then
							Select Case 祓(text, 5)
								Case "/"c, "-"c, "."c
									month = 諠(text, 6, 2)
									Return month.CompareTo("01") >= 0 AndAlso month.CompareTo("12") <= 0
								Case Else
									invalid = True
							End Select
						End If
				End Select
			End If

			Try
				' IsDate sees the raw text with its era written out, and ToDate is then tried as
				' well, so text that IsDate accepts but ToDate cannot convert still yields False.
				If IsDate(EraWritten(text)) Then
					Dim parsed As Date = ToDate(text)
					Return True
				End If
				Return False
			Catch ex As System.Exception
				碪(ex.ToString)
				Return False
			End Try
		End Function

		'■識別子として使える文字列か否かを返します.
		Friend Shared Function IsIdentifier(ByVal text As String) As Boolean
			' The first character must pass IsLetterChar, and each later one Char.IsLetterOrDigit
			' or IsLetterChar. An underscore passes neither, so "a_b" is False while "名前1" is
			' True.
			If text Is Nothing OrElse text.Length = 0 Then Return False
			If Not IsLetterChar(祟(text)) Then Return False

			For i As Integer = 2 To text.Length
				Dim ch As Char = 祓(text, i)
				If Char.IsLetterOrDigit(ch) Then Continue For
				If IsLetterChar(ch) Then Continue For
				Return False
			Next
			Return True
		End Function

		''' <summary>
		''' Characters below 256 follow Char.IsLetter. Above that, anything not classed as
		''' whitespace, separator, punctuation, symbol, digit or control counts as a letter, so
		''' marks and surrogate halves pass too.
		''' </summary>
		Friend Shared Function IsLetterChar(ByVal ch As Char) As Boolean
			Dim code As Integer = AscW(ch)
			If code >= 0 AndAlso code < 256 Then
				Return Char.IsLetter(ch)
			End If
			If IsWhiteSpaceChar(ch) Then Return False
			If Char.IsSeparator(ch) Then Return False
			If Char.IsPunctuation(ch) Then Return False
			If Char.IsSymbol(ch) Then Return False
			If Char.IsDigit(ch) Then Return False
			If Char.IsControl(ch) Then Return False
			Return True
		End Function

		''' <summary>
		''' Only ASCII 0 to 9; full-width and other Unicode digits give False.
		''' </summary>
		Friend Shared Function IsDigitChar(ByVal ch As Char) As Boolean
			Return "0"c <= ch AndAlso ch <= "9"c
		End Function

		Friend Shared Function IsAsciiLetter(ByVal ch As Char) As Boolean
			Return ("A"c <= ch AndAlso ch <= "Z"c) OrElse ("a"c <= ch AndAlso ch <= "z"c)
		End Function

		''' <summary>
		''' The trimmed line must start with lowercase "#region " and the untrimmed line must
		''' contain one of the phrases. All matching is case-sensitive, so "#Region" matches only if
		''' the caller lowered the line first.
		''' </summary>
		Friend Shared Function IsDesignerRegionStart(ByVal line As String) As Boolean
			If 禹(line).StartsWith("#region ") Then
				If 秕(line, "windows フォーム デザイナ") > 0 Then Return True
				If 秕(line, "windows form デザイナ") > 0 Then Return True
				If 秕(line, "windows form designer") > 0 Then Return True
				If 秕(line, "デザイナで生成されたコード") > 0 Then Return True
			End If
			Return False
		End Function

		Friend Shared Function IsEndRegion(ByVal line As String) As Boolean
			' Compares the line exactly as given, without trimming, and accepts both the spaced
			' and the joined lowercase spelling.
			If line.Equals("#end region") OrElse line.StartsWith("#end region ") Then Return True
			If line.Equals("#endregion") OrElse line.StartsWith("#endregion ") Then Return True
			Return False
		End Function

		''' <summary>
		''' Same test as IsDesignerRegionStart, with a different phrase list.
		''' </summary>
		Friend Shared Function IsUpgradeRegionStart(ByVal line As String) As Boolean
			If 禹(line).StartsWith("#region ") Then
				If 秕(line, "アップグレード ウィザード") > 0 Then Return True
				If 秕(line, "upgrade support") > 0 Then Return True
			End If
			Return False
		End Function

		'半角数字だけの文字列か? "123456" => True. "a"/"-123"/"127.23" => False
		Friend Shared Function 纜(ByVal text As String) As Boolean
			' Reading Length makes Nothing throw. The index is incremented before each check, so 祓
			' gets the 1-based positions 1 to length.
			Dim length As Integer = text.Length
			Dim index As Integer

			If length = 0 Then Return False

			index = 0
			While index < length
				index += 1
				If Not IsDigitChar(祓(text, index)) Then Return False
			End While

			Return True
		End Function

		''' <summary>
		''' Seven characters are taken as year and month and given day 01: a trailing separator gets
		''' "01", anything else "/01". Eight ASCII digits are split as year/month/day, e.g.
		''' "12345678" becomes "1234/56/78". The era is written out and CDate parses under the
		''' current culture, throwing on text it cannot read.
		''' </summary>
		Friend Shared Function ToDate(ByVal value As String) As Date
			Dim text As String
			If value.Length = 7 Then
				'この長さの時はyyyy/mmの形とみなして日を補う.
				Select Case RightChar(value)
					Case "-"c, "."c, "/"c
						text = value & "01"
					Case Else
						text = value & "/01"
				End Select
			Else
				text = value
			End If

			If text.Length = 8 AndAlso 纜(text) Then
				text = 秬(text, 4) & "/" & 諠(text, 5, 2) & "/" & 秧(text, 2)
			End If

			Return CDate(EraWritten(text))
		End Function

		' Mono parses era names written out (平成21-10-07) but not the one-character ones the framework's
		' era dates use (平21-10-07): a leading one is written out before parsing.
		Private Shared Function EraWritten(ByVal text As String) As String
			' The first character's 1-based place in the one-character era string is the era
			' number. Only when a digit follows is it replaced by the two-character name starting
			' at 2 × era − 1, e.g. era 4 takes the name at 7.
			Dim era As Integer = 秕("明大昭平令", 禀(text, 1))
			If era > 0 AndAlso text.Length > 1 AndAlso IsDigitChar(祓(text, 2)) Then
				Return 諠("明治大正昭和平成令和", 2 * era - 1, 2) & 諠(text, 2)
			End If
			Return text
		End Function

		'■整数を16進数表現に変換します.
		'(例)
		''"FF" = DOPL.ToHex(255)
		Friend Shared Function ToHex(ByVal value As Integer) As String
			' Uppercase hex without padding; negative values come out in 32-bit two's complement,
			' e.g. -1 gives "FFFFFFFF".
			Return value.ToString("X")
		End Function

		'■現在時刻の秒(0～59)を取得します.
		Friend Shared Function CurrentSecond() As Integer
			' The two-digit seconds text is parsed back, giving 0 to 59.
			Return 誦(Date.Now.ToString("ss"))
		End Function

		'■数字を文字列に変換します.
		Friend Shared Function 誥(ByVal value As Integer) As String
			Return value.ToString
		End Function

		Friend Shared Function 誥(ByVal value As Long) As String
			Return value.ToString
		End Function

		''' <summary>
		''' Fixed English words, whatever the culture.
		''' </summary>
		Friend Shared Function 誥(ByVal value As Boolean) As String
			Dim result As String
			If value Then
				result = "True"
			Else
				result = "False"
			End If
			Return result
		End Function

		'■文字列を数字に変換します.
		'(例)
		''256 = DOPL.ToInt("256")
		Friend Shared Function 誦(ByVal text As String) As Integer
			' Integer.Parse under the current culture; empty, non-numeric or out-of-range text
			' throws.
			Return Integer.Parse(text)
		End Function

		Friend Shared Function 誦(ByVal ch As Char) As Integer
			' The character becomes a one-character string for Integer.Parse, so "7"c gives 7 and
			' a non-digit throws.
			Return Integer.Parse(ch)
		End Function

		Friend Shared Function ToLong(ByVal text As String) As Long
			Return Long.Parse(text)
		End Function

		Friend Shared Sub AddDynamicMenuItemTo(ByVal menu As ContextMenu, ByVal item As MenuItem)
			menu.MenuItems.Add(item)
			Return
		End Sub

		Friend Shared Function GetControlName(ByVal ctl As Control) As String 'コントロールの名前を返す.
			Dim name As String = ctl.Name
			' Maps a Nothing name to an empty string.
			If name Is Nothing Then Return String.Empty
			Return name
		End Function

		Friend Shared Function 纐(ByVal red As Integer, ByVal green As Integer, ByVal blue As Integer) As Color '色を取得する.
			Return Color.FromArgb(red, green, blue)
		End Function

		Friend Shared Function GetBackColor(ByVal ctl As Control) As Color
			Return ctl.BackColor
		End Function

		Friend Shared Sub 續(ByVal ctl As Control, ByVal value As Color)
			ctl.BackColor = value
		End Sub

		'前景色を設定.
		Friend Shared Sub SetForeColor(ByVal ctl As Control, ByVal value As Color)
			ctl.ForeColor = value
		End Sub

		Friend Shared Sub 纈(ByVal ctl As Control, ByVal value As Color)
			ctl.ForeColor = value
		End Sub

		Friend Shared Sub SetEnabled(ByVal ctl As Control, ByVal value As Boolean)
			ctl.Enabled = value
		End Sub

		Friend Shared Sub SetEnabled(ByVal item As MenuItem, ByVal value As Boolean)
			item.Enabled = value
		End Sub

		Friend Shared Sub SetEnabled(ByVal tmr As Timer, ByVal value As Boolean)
			tmr.Enabled = value
		End Sub

		Friend Shared Function 繿(ByVal ctl As Control) As Boolean
			Return ctl.Enabled
		End Function

		Friend Shared Sub setEvent(ByVal ctl As Control)
			ctl.BringToFront()
		End Sub

		Friend Shared Function HasShortcut(ByVal item As MenuItem, ByVal value As Shortcut) As Boolean
			Return item.Shortcut = value
		End Function

		Friend Shared Sub AddControl(ByVal frm As Form, ByVal ctl As Control)
			frm.Controls.Add(ctl)
		End Sub

		Friend Shared Function GetMainMenu(ByVal frm As Form) As MainMenu
			Return frm.Menu
		End Function

		Friend Shared Sub CloseForm(ByVal frm As Form)
			frm.Close()
		End Sub

		Friend Shared Function getVisible(ByVal frm As Form) As Boolean
			Return frm.Visible
		End Function

		Friend Shared Function getVI(ByVal ctl As Control) As Boolean
			Return ctl.Visible
		End Function

		'■コントロールの可視設定を行います.
		Friend Shared Sub SetVisible(ByVal ctl As Control, ByVal value As Boolean)
			ctl.Visible = value
		End Sub

		Friend Shared Sub SetVisible(ByVal item As MenuItem, ByVal value As Boolean)
			item.Visible = value
		End Sub

		Friend Shared Sub SetWidth(ByVal ctl As Control, ByVal value As Integer)
			ctl.Width = value
		End Sub

		Friend Shared Sub 繹(ByVal ctl As Control, ByVal value As Integer)
			ctl.Height = value
		End Sub

		Friend Shared Function 諍(ByVal ctl As Control) As String
			Return ctl.Text
		End Function

		Friend Shared Function 諍(ByVal item As MenuItem) As String
			Return item.Text
		End Function

		Friend Shared Function 繚(ByVal frm As Form) As String
			Return frm.Text
		End Function

		Friend Shared Sub 諂(ByVal ctl As Control, ByVal value As String)
			ctl.Text = value
		End Sub

		Friend Shared Sub 諂(ByVal item As MenuItem, ByVal value As String)
			item.Text = value
		End Sub

		Friend Shared Sub SetFormText(ByVal frm As Form, ByVal value As String)
			frm.Text = value
		End Sub

		Friend Shared Function GetListItem(ByVal list As ListBox, ByVal index As Integer) As Object
			Return list.Items.Item(index)
		End Function

		Friend Shared Sub ClearList(ByVal list As ListBox)
			list.Items.Clear()
		End Sub

		''' <summary>
		''' TextBox is tested before its base TextBoxBase, then ComboBox; any other control raises
		''' 63810.
		''' </summary>
		Friend Shared Function 繖(ByVal ctl As Control) As Integer 'カーソルのポジション.
			If TypeOf ctl Is TextBox Then
				Return CType(ctl, TextBox).SelectionStart
			ElseIf TypeOf ctl Is TextBoxBase Then
				Return CType(ctl, TextBoxBase).SelectionStart
			ElseIf TypeOf ctl Is ComboBox Then
				Return CType(ctl, ComboBox).SelectionStart
			Else
				Throw New WorkFrameException("63810,GetCtSelectionStart")
			End If
		End Function

		''' <summary>
		''' Same dispatch as 繖, for the selection length; other controls raise 63610.
		''' </summary>
		Friend Shared Function 繝(ByVal ctl As Control) As Integer
			If TypeOf ctl Is TextBox Then
				Return CType(ctl, TextBox).SelectionLength
			ElseIf TypeOf ctl Is TextBoxBase Then
				Return CType(ctl, TextBoxBase).SelectionLength
			ElseIf TypeOf ctl Is ComboBox Then
				Return CType(ctl, ComboBox).SelectionLength
			Else
				Throw New WorkFrameException("63610,GetCtSelectionLength")
			End If
		End Function

		Friend Shared Sub SetSelection(ByVal box As TextBoxBase, ByVal start As Integer, ByVal length As Integer)
			box.SelectionStart = start
			box.SelectionLength = length
		End Sub

		Friend Shared Sub SetSelection(ByVal combo As ComboBox, ByVal start As Integer, ByVal length As Integer)
			combo.SelectionStart = start
			combo.SelectionLength = length
		End Sub

		Friend Shared Function GetImage(ByVal btn As Button) As Image
			Return btn.Image
		End Function

		Friend Shared Function GetImage(ByVal picture As PictureBox) As Image
			Return picture.Image
		End Function

		Friend Shared Sub SetImage(ByVal btn As Button, ByVal value As Image)
			btn.Image = value
		End Sub

		Friend Shared Sub SetImage(ByVal picture As PictureBox, ByVal value As Image)
			picture.Image = value
		End Sub

		Friend Shared Sub SetLeft(ByVal ctl As Control, ByVal value As Integer)
			ctl.Left = value
		End Sub

		Friend Shared Sub SetTop(ByVal ctl As Control, ByVal value As Integer)
			ctl.Top = value
		End Sub

		Friend Shared Sub SetContextMenu(ByVal ctl As Control, ByVal menu As ContextMenu)
			ctl.ContextMenu = menu
			Return
		End Sub

		Friend Shared Sub SetSelectionStart(ByVal box As TextBoxBase, ByVal value As Integer)
			box.SelectionStart = value
			Return
		End Sub

		Friend Shared Sub SetSelectionStart(ByVal combo As ComboBox, ByVal value As Integer)
			combo.SelectionStart = value
			Return
		End Sub

		Friend Shared Sub SetSelectionLength(ByVal box As TextBoxBase, ByVal value As Integer)
			box.SelectionLength = value
			Return
		End Sub

		Friend Shared Sub SetSelectionLength(ByVal combo As ComboBox, ByVal value As Integer)
			combo.SelectionLength = value
			Return
		End Sub

		Friend Shared Function GetDialogFileName(ByVal dialog As FileDialog) As String
			Return dialog.FileName
		End Function

		Friend Shared Function GetCheckState(ByVal box As CheckBox) As CheckState
			Return box.CheckState
		End Function

		Friend Shared Sub SetCheckState(ByVal box As CheckBox, ByVal value As CheckState)
			box.CheckState = value
		End Sub

		Friend Shared Sub 竚(ByVal ctl As Control)
			ctl.Focus()
		End Sub

		Friend Shared Sub 站(ByVal frm As Form, ByVal value As DialogResult)
			frm.DialogResult = value
		End Sub

		Friend Shared Sub SetSelectedIndex(ByVal list As ListBox, ByVal value As Integer)
			list.SelectedIndex = value
		End Sub

		Friend Shared Function GetSelectedIndex(ByVal list As ListBox) As Integer
			Return list.SelectedIndex
		End Function

		Friend Shared Function GetListCount(ByVal list As ListBox) As Integer
			Return list.Items.Count
		End Function

		Friend Shared Function GetItemCount(ByVal list As ListBox) As Integer
			Return list.Items.Count
		End Function

		Friend Shared Function GetItem(ByVal list As ListBox, ByVal index As Integer) As Object
			Return list.Items.Item(index)
		End Function

		Friend Shared Sub AddListItem(ByVal list As ListBox, ByVal item As Object)
			list.Items.Add(item)
		End Sub

		Friend Shared Sub SetListItem(ByVal list As ListBox, ByVal index As Integer, ByVal item As Object)
			list.Items.Item(index) = item
			Return
		End Sub

		Friend Shared Sub 窿(ByVal e As KeyEventArgs, ByVal value As Boolean)
			e.Handled = value
			Return
		End Sub

		Friend Shared Sub 竄(ByVal e As KeyPressEventArgs, ByVal value As Boolean)
			e.Handled = value
			Return
		End Sub

		Friend Shared Sub SetTabStop(ByVal ctl As Control, ByVal value As Boolean)
			ctl.TabStop = value
			Return
		End Sub

		Friend Shared Sub AddComboItem(ByVal combo As ComboBox, ByVal item As Object)
			combo.Items.Add(item)
			Return
		End Sub

		Friend Shared Sub SetFont(ByVal ctl As Control, ByVal value As Font)
			ctl.Font = value
			Return
		End Sub

		Friend Shared Function GetSourceControl(ByVal menu As ContextMenu) As Control
			Return menu.SourceControl
		End Function

		Friend Shared Sub SetLocation(ByVal ctl As Control, ByVal left As Integer, ByVal top As Integer)
			ctl.Left = left
			ctl.Top = top
			Return
		End Sub

		Friend Shared Function GetHeight(ByVal ctl As Control) As Integer
			Return ctl.Height
		End Function

		Friend Shared Function GetWidth(ByVal ctl As Control) As Integer
			Return ctl.Width
		End Function

		Friend Shared Sub RemoveListItem(ByVal list As ListBox, ByVal index As Integer)
			list.Items.RemoveAt(index)
			Return
		End Sub

		Friend Shared Function IsChecked(ByVal radio As RadioButton) As Boolean
			Return radio.Checked
		End Function

		Friend Shared Sub SetChecked(ByVal radio As RadioButton, ByVal value As Boolean)
			radio.Checked = value
		End Sub

		Friend Shared Function GetLeft(ByVal ctl As Control) As Integer 'x座標を返す
			Return ctl.Left
		End Function

		Friend Shared Function GetTop(ByVal ctl As Control) As Integer
			Return ctl.Top
		End Function

		Friend Shared Sub ShowForm(ByVal frm As Form, ByVal visible As Boolean)
			If visible Then
				frm.Show()
			Else
				frm.Hide()
			End If
		End Sub

		Friend Shared Function 龝(ByVal frm As Form) As Control
			Return frm.ActiveControl
		End Function

		Friend Shared Sub SetDialogTitle(ByVal dialog As FileDialog, ByVal value As String)
			dialog.Title = value
			Return
		End Sub

		Friend Shared Sub SetDialogFileName(ByVal dialog As FileDialog, ByVal value As String)
			dialog.FileName = value
			Return
		End Sub

		''' <summary>
		''' Builds a single-entry filter, e.g. ("Text", "txt") gives "Text|*.txt" with default
		''' extension "txt".
		''' </summary>
		Friend Shared Sub SetDialogFilter(ByVal dialog As FileDialog, ByVal description As String, ByVal extension As String)
			dialog.Filter = description & "|*." & extension
			dialog.DefaultExt = extension
			Return
		End Sub

		Friend Shared Function ShowFileDialog(ByVal dialog As FileDialog, ByVal owner As Form) As DialogResult
			Return dialog.ShowDialog(owner)
		End Function

		Friend Shared Function GetSelectedFileName(ByVal dialog As FileDialog) As String
			Return dialog.FileName
		End Function

		Friend Shared Function IndexOfListItem(ByVal list As ListBox, ByVal item As Object) As Integer
			Return list.Items.IndexOf(item)
		End Function

		'tabIndexを設定.
		Friend Shared Sub AssignTx(ByVal ctl As Control, ByVal value As Integer)
			ctl.TabIndex = value
			Return
		End Sub

		'tabIndexを取得.
		Friend Shared Function 稾(ByVal ctl As Control) As Integer
			Return ctl.TabIndex
		End Function

		Friend Shared Function GetSelectedItem(ByVal list As ListBox) As Object
			Return list.SelectedItem
		End Function

		''' <summary>
		''' True when Shift_JIS encodes the character in one byte.
		''' </summary>
		Friend Shared Function 稱(ByVal ch As Char) As Boolean
			Dim chars As Char()
			Dim result As Boolean
			chars = New Char() {ch}
			result = EncodingShiftJis.GetByteCount(chars) = 1
			Return result
		End Function

		''' <summary>
		''' Returns the 1-based single character as a string. Nothing raises 77161 and a position of
		''' 0 or less raises 77162; a position past the end returns empty instead of failing.
		''' </summary>
		Friend Shared Function 禀(ByVal text As String, ByVal position As Integer) As String
			If text Is Nothing Then
				Throw New WorkFrameException("77161,L1StringAt")
			End If
			If position <= 0 Then
				Throw New WorkFrameException("77162,L1StringAt")
			End If
			If position > text.Length Then
				Return String.Empty
			ElseIf position < text.Length Then
				Return text.Substring(position - 1, 1)
			End If
			Return text.Substring(position - 1)
		End Function

		Friend Shared Function CharToString(ByVal ch As Char) As String
			Return ch.ToString
		End Function

		''' <summary>
		''' String.Compare with the current culture: negative, zero or positive as text1 sorts
		''' before, equal to or after text2.
		''' </summary>
		Friend Shared Function CompareString(ByVal text1 As String, ByVal text2 As String, ByVal ignoreCase As Boolean) As Integer
			Return String.Compare(text1, text2, ignoreCase)
		End Function

		Friend Shared Function IsWhiteSpaceChar(ByVal ch As Char) As Boolean
			Return Char.IsWhiteSpace(ch)
		End Function

		''' <summary>
		''' Returns the 1-based position of the first space or tab, or 0 when neither occurs. For
		''' "ab", a tab, then "c d", the tab is at 3 and the space at 5, so the result is 3.
		''' </summary>
		Friend Shared Function InStrDelimiter(ByVal text As String) As Integer
			Dim spacePos As Integer
			Dim tabPos As Integer

			If text Is Nothing Then
				Throw New WorkFrameException("77291,InStrDelimiter")
			End If

			Try
				spacePos = text.IndexOf(" ") + 1 '0-Baseから1-Baseに変換する.
				tabPos = text.IndexOf(TabString) + 1

				If spacePos = 0 Then
					Return tabPos
				End If
				If tabPos = 0 Then
					Return spacePos
				End If
				If tabPos < spacePos Then
					Return tabPos
				End If
				Return spacePos

			Catch ex As System.Exception
				Throw New WorkFrameException("77292,InStrDelimiter (" & StackTraceOf(ex) & ")")
			End Try

		End Function

		''' <summary>
		''' Returns the earlier of InStrDelimiter's position and the first "{", e.g. "if{ x" gives
		''' 3; when either search returns 0, the other's result stands.
		''' </summary>
		Friend Shared Function InStrDelimiterOrLeftBrace(ByVal text As String) As Integer
			Dim delimiterPos As Integer
			Dim bracePos As Integer

			If text Is Nothing Then
				Throw New WorkFrameException("77293,InStrDelimiterOrLeftBrace")
			End If

			Try
				delimiterPos = InStrDelimiter(text)
				bracePos = text.IndexOf("{") + 1

				If delimiterPos = 0 Then
					Return bracePos
				End If
				If bracePos = 0 Then
					Return delimiterPos
				End If
				If bracePos < delimiterPos Then
					Return bracePos
				End If
				Return delimiterPos

			Catch ex As System.Exception
				Throw New WorkFrameException("77294,InStrDelimiterOrLeftBrace (" & StackTraceOf(ex) & ")")
			End Try
		End Function

		''' <summary>
		''' 1-based: a position past the end reads NUL and gives False, while a position of 0 or
		''' less raises 77173 from CharAtHelper.
		''' </summary>
		Friend Shared Function IsDelimiterCharAt(ByVal text As String, ByVal position As Integer) As Boolean
			If text Is Nothing Then
				Throw New WorkFrameException("77299,IsDelimiterCharAt")
			End If
			Dim ch As Char = CharAtHelper(text, position - 1)
			If ch = " "c OrElse ch = TabChar Then
				Return True
			Else
				Return False
			End If
		End Function

		Friend Shared Function IsDelimiterChar(ByVal ch As Char) As Boolean '区切り文字ならTrue.
			If ch = " "c OrElse ch = TabChar Then Return True
			Return False
		End Function

		''' <summary>
		''' Returns the Shift_JIS code of the character. One byte gives 0 to 255; two bytes give a
		''' signed 16-bit value with the lead byte high. A lead byte of 128 or more makes it
		''' negative, e.g. bytes 130 and 160 give 256 × (130 − 256) + 160 = −32096. NUL raises 77101
		''' and any other byte count raises 77104.
		''' </summary>
		Friend Shared Function 謔(ByVal ch As Char) As Short
			If ch = ControlChars.NullChar Then
				Throw New WorkFrameException("77101,Asc")
			End If
			Dim chars As Char()
			Dim count As Integer
			Dim bytes As Byte()
			Dim result As Short
			Dim code As Integer
			chars = New Char() {ch}
			count = EncodingShiftJis.GetByteCount(chars)
			ReDim bytes(count)
			bytes = EncodingShiftJis.GetBytes(chars)
			Select Case bytes.Length
				Case 1
					result = bytes(0)
				Case 2
					If bytes(0) >= 128 Then
						code = 256 * (bytes(0) - 256) + bytes(1)
					Else
						code = 256 * bytes(0) + bytes(1)
					End If
					result = CShort(code)
				Case Else
					Throw New WorkFrameException("77104,Asc")
			End Select
			Return result
		End Function

		''' <summary>
		''' Inverse of 謔: accepts −32768 to 65535 and raises 77660 outside. 0 to 255 is decoded as
		''' one Shift_JIS byte. A negative code gets 65536 added (−32096 becomes 33440), is split
		''' into bytes 130 and 160, and is decoded as a pair. Only the first decoded character is
		''' returned.
		''' </summary>
		Friend Shared Function 秡(ByVal code As Integer) As Char
			If code >= &H10000 OrElse code < Short.MinValue Then
				Throw New WorkFrameException("77660,Chr")
			End If
			If code >= 0 AndAlso code < 256 Then
				Dim singleByte(0) As Byte
				singleByte(0) = CByte(code)
				Return EncodingShiftJis.GetChars(singleByte)(0)
			End If
			If code < 0 Then
				code += &H10000
			End If
			Dim doubleByte(1) As Byte
			doubleByte(0) = CByte(code \ 256)
			doubleByte(1) = CByte(code Mod 256)
			Return EncodingShiftJis.GetChars(doubleByte)(0)
		End Function

		''' <summary>
		''' Returns the first length characters, or the whole text when it is shorter. Many callers
		''' pass a 0-based index here as the length of the prefix before it. A negative length makes
		''' Substring throw and surfaces as 77124.
		''' </summary>
		Friend Shared Function 秬(ByVal text As String, ByVal length As Integer) As String
			If text Is Nothing Then
				Throw New WorkFrameException("77121,Left")
			End If
			Try
				If text.Length > length Then
					Return text.Substring(0, length)
				Else
					Return text
				End If
			Catch ex As System.Exception
				Throw New WorkFrameException("77124,Left (" & StackTraceOf(ex) & ")")
			End Try
		End Function

		''' <summary>
		''' Returns the last length characters, or the whole text when it is shorter; a negative
		''' length surfaces as 77134.
		''' </summary>
		Friend Shared Function 秧(ByVal text As String, ByVal length As Integer) As String
			If text Is Nothing Then
				Throw New WorkFrameException("77131,Right")
			End If
			Try
				If text.Length > length Then
					Return text.Substring(text.Length - length, length)
				Else
					Return text
				End If
			Catch ex As System.Exception
				Throw New WorkFrameException("77134,Right (" & StackTraceOf(ex) & ")")
			End Try
		End Function

		''' <summary>
		''' Returns the 1-based rest from start. A start past the end gives an empty string, while a
		''' start of 0 or less makes Substring throw and surfaces as 77144.
		''' </summary>
		Friend Shared Function 諠(ByVal text As String, ByVal start As Integer) As String
			If text Is Nothing Then
				Throw New WorkFrameException("77141,Mid")
			End If
			Try
				If start > text.Length Then
					Return String.Empty
				Else
					Return text.Substring(start - 1)
				End If
			Catch ex As System.Exception
				Throw New WorkFrameException("77144,Mid (" & StackTraceOf(ex) & ")")
			End Try
		End Function

		''' <summary>
		''' 1-based slice: 諠("abcdef", 2, 3) is "bcd", and 諠("abc", 2, 5) stops at the end with
		''' "bc". Nothing, a start of 0 or less and a negative length raise 77151, 77152 and 77153;
		''' a start past the end gives empty.
		''' </summary>
		Friend Shared Function 諠(ByVal text As String, ByVal start As Integer, ByVal length As Integer) As String
			If text Is Nothing Then
				Throw New WorkFrameException("77151,Mid")
			End If
			If start <= 0 Then
				Throw New WorkFrameException("77152,Mid")
			End If
			If length < 0 Then
				Throw New WorkFrameException("77153,Mid")
			End If
			Try
				If start > text.Length Then
					Return String.Empty
				ElseIf text.Length > start + length - 1 Then
					Return text.Substring(start - 1, length)
				Else
					Return text.Substring(start - 1)
				End If
			Catch ex As System.Exception
				Throw New WorkFrameException("77157,Mid (" & StackTraceOf(ex) & ")")
			End Try
		End Function

		''' <summary>
		''' Returns count copies of ch; a count of 0 gives an empty string and a negative count
		''' throws.
		''' </summary>
		Friend Shared Function 諢(ByVal ch As Char, ByVal count As Integer) As String
			Return New String(ch, count)
		End Function

		'■文字列の中で指定の文字列が現れる位置(1-Base)を返します. 見つからなければ0.
		Friend Shared Function 秕(ByVal text As String, ByVal value As String) As Integer
			' String.IndexOf(String) compares with the current culture, which is why
			' OmitTerminator checks its NUL search ordinally. A Nothing value surfaces as 77203.
			If text Is Nothing Then
				Throw New WorkFrameException("77201,InStr")
			End If
			Try
				Return text.IndexOf(value) + 1 '0-Baseから1-Baseに変換する.
			Catch ex As System.Exception
				Throw New WorkFrameException("77203,InStr (" & StackTraceOf(ex) & ")")
			End Try
		End Function

		'■指定位置以降で指定の文字列が現れる位置(1-Base)を返します.
		Friend Shared Function 秉(ByVal start As Integer, ByVal text As String, ByVal value As String) As Integer
			' start is 1-based; a start more than one past the end makes IndexOf throw and
			' surfaces as 77214.
			If text Is Nothing Then
				Throw New WorkFrameException("77211,InStrFrom")
			End If
			If start <= 0 Then
				Throw New WorkFrameException("77212,InStrFrom")
			End If
			Try
				Return text.IndexOf(value, start - 1) + 1 '0-Baseから1-Baseに変換する.
			Catch ex As System.Exception
				Throw New WorkFrameException("77214,InStrFrom (" & StackTraceOf(ex) & ")")
			End Try
		End Function

		''' <summary>
		''' Gives 0 when ch does not occur.
		''' </summary>
		Friend Shared Function FindLastChar(ByVal text As String, ByVal ch As Char) As Integer
			Return text.LastIndexOf(ch) + 1 '0-Baseから1-Baseに変換する.
		End Function

		'■文字列の左右両端の空白文字を取り除きます.
		Friend Shared Function 禹(ByVal text As String) As String
			' String.Trim removes every Unicode whitespace character at both ends, full-width
			' spaces included.
			If text Is Nothing Then
				Throw New WorkFrameException("63350,Trim")
			End If
			Return text.Trim
		End Function

		''' <summary>
		''' Removes leading whitespace only; Nothing raises 77261.
		''' </summary>
		Friend Shared Function Decimal_Spacing(ByVal text As String) As String
			If text Is Nothing Then
				Throw New WorkFrameException("77261,TrimLeft")
			End If
			Return text.TrimStart()
		End Function

		''' <summary>
		''' Removes zeros at both ends, e.g. "00120" gives "12".
		''' </summary>
		Friend Shared Function 禮(ByVal text As String) As String
			Return text.Trim("0"c)
		End Function

		''' <summary>
		''' Removes leading zeros only: "00120" gives "120" and "000" gives an empty string.
		''' </summary>
		Friend Shared Function TrimLeadingZeros(ByVal text As String) As String
			Return text.TrimStart("0"c)
		End Function

		Friend Shared Function 齋(ByVal text As String) As String
			If text Is Nothing Then
				Throw New WorkFrameException("77271,TrimRight")
			End If
			Return text.TrimEnd()
		End Function

		Friend Shared Function TrimEquals(ByVal text As String) As String
			Return text.Trim("="c)
		End Function

		Friend Shared Function TrimHyphens(ByVal text As String) As String
			Return text.Trim("-"c)
		End Function

		Friend Shared Function TrimChars(ByVal text As String, ByVal ParamArray chars As Char()) As String
			Return text.Trim(chars)
		End Function

		Friend Shared Function TrimRightHyphens(ByVal text As String) As String
			If text Is Nothing Then
				Throw New WorkFrameException("77272,TrimRightHyphen")
			End If
			Return text.TrimEnd("-"c)
		End Function

		'■文字列内の'\'を区切り文字に置換します.
		Friend Shared Function NormalizeSeparator(ByVal text As String) As String
			Return text.Replace(BackslashChar, SeparatorChar)
		End Function

		'■文字列の指定位置(1-Base)の文字を取得します.
		Friend Shared Function 祓(ByVal text As String, ByVal position As Integer) As Char
			' 1-based: Nothing or empty raises 77171 and a position of 0 or less raises 77173; a
			' position past the end returns NUL instead of failing.
			If text Is Nothing OrElse text.Length = 0 Then
				Throw New WorkFrameException("77171,CharAt")
			End If
			Return CharAtHelper(text, position - 1)
		End Function

		'■文字列の指定位置(0-Base)の文字を取得します.
		Friend Shared Function 祕(ByVal text As String, ByVal index As Integer) As Char
			' 0-based with a strict range: an index outside the text raises 77177 instead of
			' returning NUL.
			If text Is Nothing OrElse text.Length = 0 Then
				Throw New WorkFrameException("77176,CharAtMap")
			End If
			If index < 0 OrElse index >= text.Length Then
				Throw New WorkFrameException("77177,CharAtMap")
			End If
			Return CharAtHelper(text, index)
		End Function

		'■文字列の指定位置(1-Base)の文字を取得します.
		Friend Shared Function 祚(ByVal text As String, ByVal position As Integer) As Char
			' Like 祓 but accepts an empty string, where every position of 1 or more reads NUL.
			If text Is Nothing Then
				Throw New WorkFrameException("77172,CharAtCheckLess")
			End If
			Return CharAtHelper(text, position - 1)
		End Function

		''' <summary>
		''' Shared by the character readers: a negative index raises 77173, and an index past the
		''' end gives NUL, which matches none of the delimiters or digits the callers test for.
		''' </summary>
		Private Shared Function CharAtHelper(ByVal text As String, ByVal index As Integer) As Char
			If index < 0 Then
				Throw New WorkFrameException("77173,CharAtHelper")
			End If
			If index >= text.Length Then
				Return ControlChars.NullChar
			End If
			If index < text.Length Then
				Return text(index)
			End If
			Throw New WorkFrameException("77175,CharAtHelper")
		End Function

		''' <summary>
		''' Returns the first character, or NUL for an empty string; Nothing raises 77181.
		''' </summary>
		Friend Shared Function 祟(ByVal text As String) As Char
			If text Is Nothing Then
				Throw New WorkFrameException("77181,LeftChar")
			End If
			If text.Length = 0 Then
				Return ControlChars.NullChar
			End If
			If 1 <= text.Length Then
				Return text(0)
			Else
				Throw New WorkFrameException("77183,LeftChar")
			End If
		End Function

		''' <summary>
		''' Returns the last character; unlike 祟, an empty string raises 77192.
		''' </summary>
		Friend Shared Function RightChar(ByVal text As String) As Char
			If text Is Nothing Then
				Throw New WorkFrameException("77191,RightChar")
			End If
			If text.Length = 0 Then
				Throw New WorkFrameException("77192,RightChar")
			End If
			Return text(text.Length - 1)
		End Function

		Friend Shared Function AddDays(ByVal value As Date, ByVal days As Integer) As Date
			Return value.AddDays(days)
		End Function

		''' <summary>
		''' English output formats the month as two digits first and then swaps them for the
		''' invariant abbreviated name; e.g. month "03" picks element 2 of AbbreviatedMonthNames
		''' from a new, culture-independent DateTimeFormatInfo. Japanese output uses a fixed pattern
		''' with 年月日時分秒 markers and hundredths of a second.
		''' </summary>
		Friend Shared Function NowString() As String
			If IsEnglish Then
				Dim pattern As String = "MM dd, yyyy HH:mm:ss.ff"
				Dim stamp As String = Date.Now.ToString(pattern)
				Dim info As New System.Globalization.DateTimeFormatInfo
				Return info.AbbreviatedMonthNames(誦(秬(stamp, 2)) - 1) & 諠(stamp, 3)
			Else
				Dim pattern As String = "yyyy年MM月dd日HH時mm分ss秒ff"
				Return Date.Now.ToString(pattern)
			End If
		End Function

		Friend Shared Function NowString(ByVal pattern As String) As String
			Return Date.Now.ToString(pattern)
		End Function

		Friend Shared Function GetToday() As Date
			Return Date.Today
		End Function

		''' <summary>
		''' Date's constructor throws ArgumentOutOfRangeException for an impossible day, such as
		''' month 2, day 30.
		''' </summary>
		Friend Shared Function MakeDate(ByVal year As Integer, ByVal month As Integer, ByVal day As Integer) As Date
			Dim result As New Date(year, month, day)
			Return result
		End Function

		'■現在時刻を0時からの秒数で返します.
		Friend Shared Function 礬() As Double
			' DateAndTime.Timer gives seconds since midnight with a fractional part, starting
			' again at 0 each midnight.
			Return DateAndTime.Timer
		End Function

		Friend Shared Function GetFiles(ByVal path As String) As String()
			Return Directory.GetFiles(path)
		End Function

		Friend Shared Function GetDirectories(ByVal path As String) As String()
			Return Directory.GetDirectories(path)
		End Function

		Friend Shared Function DirectoryExists(ByVal path As String) As Boolean
			Return Directory.Exists(path)
		End Function

		''' <summary>
		''' Directory.CreateDirectory also creates missing parent folders and does nothing for an
		''' existing one. The result is always True, and failures surface as exceptions.
		''' </summary>
		Friend Shared Function CreateDirectory(ByVal path As String) As Boolean
			Directory.CreateDirectory(path)
			Return True
		End Function

		Friend Shared Function IsPathRooted(ByVal path As String) As Boolean
			Return IO.Path.IsPathRooted(path)
		End Function

		''' <summary>
		''' Replaces the platform separator with "/" one character at a time, so on Windows
		''' backslashes become slashes; an empty path yields an empty string.
		''' </summary>
		Friend Shared Function ToSlashPath(ByVal path As String) As String
			Dim builder As New StringBuilder
			Dim i As Integer
			Dim ch As Char
			For i = 0 To path.Length - 1
				ch = 祓(path, i + 1)
				If ch = IO.Path.DirectorySeparatorChar Then
					builder.Append("/")
				Else
					builder.Append(ch)
				End If
			Next
			Return builder.ToString
		End Function

		''' <summary>
		''' Inverse of ToSlashPath: each "/" becomes the platform separator.
		''' </summary>
		Friend Shared Function FromSlashPath(ByVal path As String) As String
			Dim builder As New StringBuilder
			Dim i As Integer
			Dim ch As Char
			For i = 0 To path.Length - 1
				ch = 祓(path, i + 1)
				If ch = "/"c Then
					builder.Append(IO.Path.DirectorySeparatorChar)
				Else
					builder.Append(ch)
				End If
			Next
			Return builder.ToString
		End Function

		'■出力用文字コードの名前を返します.
		Friend Shared Function OutputEncodingName() As String
			' EncodingName is compared case-insensitively; a UTF-8 output encoding is reported
			' with the short name, and any other by its full EncodingName.
			If OutputEncoding.EncodingName.ToLower.Equals("unicode (utf-8)") Then
				Return "UTF-8"
			Else
				Return OutputEncoding.EncodingName
			End If
		End Function

		Friend Shared Function GetEncoding(ByVal name As String) As System.Text.Encoding
			Dim lowerName As String = name.ToLower
			' "MS932" and "Windows-31J" in any case return the shared Shift_JIS instance. Other
			' names go to Encoding.GetEncoding, which throws ArgumentException for an unknown
			' name.
			If lowerName.Equals("ms932") OrElse lowerName.Equals("windows-31j") Then
				Return EncodingShiftJis
			Else
				Return System.Text.Encoding.GetEncoding(name)
			End If
		End Function

		Friend Shared Function DefaultEncoding() As System.Text.Encoding
			Return System.Text.Encoding.Default
		End Function

	End Class
End Namespace
