' Keeps the shared state, constants and native Windows declarations of DOPL, plus helpers for the
' Windows folder, OS version tests, sounds, message boxes and number and date formatting. The
' shared constructor reads the assembly's major version and the current culture's three-letter
' language code. These decide the message language (IsEnglish), the default encoding for reading
' text files, and which beep routine PlayBeep uses. Native calls write into strings pre-filled
' with NUL characters, and OmitTerminator cuts each result at its first NUL. FormatDate and
' FormatDateText first rewrite upper-case year and day tokens into .NET patterns, and FormatDate
' can also print Japanese era notation.
Option Strict On
Imports LansaTix.WorkFrame
Imports System
Imports System.Diagnostics
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Threading
Imports Microsoft.Win32

Namespace Global.LansaTix
    Partial Class DOPL

#Region " 共有フィールド "

        ''' <summary>
        ''' Set by the shared constructor from
        ''' CultureInfo.CurrentCulture.ThreeLetterISOLanguageName; only the exact value "jpn"
        ''' selects Japanese mode.
        ''' </summary>
        Friend Shared LanguageName As String
        Friend Const DebugMode As Boolean = False
        ''' <summary>
        ''' True for every culture whose three-letter code is not "jpn"; it picks the message
        ''' language in DebugInfoPrefix, GetShortPath and NowText.
        ''' </summary>
        Friend Shared IsEnglish As Boolean = False

        ' テキストファイル用のエンコーディング
        Friend Shared CurrentEncoding As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
        ''' <summary>
        ''' Default encoding of OpenInputFile(path), chosen in the shared constructor: Shift_JIS
        ''' under a Japanese culture and the ANSI code page otherwise. Output files default to
        ''' CurrentEncoding instead, which the constructor sets to Shift_JIS in both cases.
        ''' </summary>
        Friend Shared TextFileEncoding As System.Text.Encoding
        Friend Shared ReadOnly ShiftJisEncoding As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
        ''' <summary>
        ''' Taken from the invariant culture rather than the current one, so the code page does not
        ''' depend on the user's regional settings.
        ''' </summary>
        Friend Shared ReadOnly AnsiEncoding As System.Text.Encoding = System.Text.Encoding.GetEncoding(System.Globalization.CultureInfo.InvariantCulture.TextInfo.ANSICodePage)
        Friend Shared ReadOnly Utf16LeEncoding As System.Text.Encoding = System.Text.Encoding.GetEncoding(1200)
        Friend Shared ReadOnly Utf16BeEncoding As System.Text.Encoding = System.Text.Encoding.GetEncoding(1201)
        Friend Shared ReadOnly Utf8TextEncoding As System.Text.Encoding = System.Text.Encoding.GetEncoding(65001)

        ' クリップボードから取得する文字の選別モード
        Friend Shared ClipboardFilterMode As Integer = 0
        ''' <summary>
        ''' Values of ClipboardFilterMode read by GetClipboardText. 1 keeps only characters that
        ''' survive a Shift_JIS round trip, and 2 also keeps Latin-range characters unconditionally.
        ''' Any other value, including the initial 0, returns the clipboard text unchanged.
        ''' </summary>
        Friend Const ClipboardFilterShiftJis As Integer = 1
        Friend Const ClipboardFilterLatin As Integer = 2

        ''' <summary>
        ''' Stays -1 only until the shared constructor replaces it with the executing assembly's
        ''' major version, or with 9 when reading the version raises a SecurityException. PlayBeep
        ''' and OpenOutputFile branch on it.
        ''' </summary>
        Friend Shared ReadOnly AssemblyMajorVersion As Integer = -1

        Friend Shared DefaultOnFlag As Boolean = True
        Friend Shared DefaultOffFlag As Boolean = False

        ' OS のバージョン
        Private Shared osVersionText As String = Nothing
        ''' <summary>
        ''' Filled by GetVersionEx through QueryOsVersion; its size field must be set before that
        ''' call, which the initialized flag below ensures.
        ''' </summary>
        Private Shared osVersionInfo As OSVERSIONINFOEX
        ''' <summary>
        ''' The uFlags value 1 of sndPlaySound requests asynchronous playback, as PlayTada uses it.
        ''' </summary>
        Private Const SoundAsyncFlag As Byte = 1
        ''' <summary>
        ''' osVersionInfoInitialized records that the structure and its size field are set up.
        ''' osVersionQueried records that GetVersionEx has been attempted, so the native call runs
        ''' at most once per process.
        ''' </summary>
        Private Shared osVersionInfoInitialized As Boolean = False
        Private Shared osVersionQueried As Boolean = False

        ''' <summary>
        ''' Computed by a field initializer during type initialization, before the Shared Sub New
        ''' body runs. ReadWindowsDirectory needs ChrCode and therefore ShiftJisEncoding, which is
        ''' declared earlier in this file and so is already set. The value has no trailing
        ''' backslash, so callers add their own "\".
        ''' </summary>
        Friend Shared WindowsDirectory As String = ReadWindowsDirectory()

#End Region

#Region " 定数 "

        Friend Const NullChar As Char = ChrW(0)
        Friend Const SpaceCode As Integer = 32
        Friend Const SpaceChar As Char = " "c
        Friend Const FullWidthSpaceChar As Char = ChrW(&H3000)
        Friend Const NumberSix As Integer = 6
        Friend Const TabChar As Char = ControlChars.Tab
        Friend Const CrChar As Char = ControlChars.Cr
        Friend Const BackslashChar As Char = "\"c
        Friend Const PathSeparatorChar As Char = "\"c
        Friend Const SingleQuoteChar As Char = "'"c
        Friend Const DoubleQuoteChar As Char = """"c
        Friend Const PeriodChar As Char = "."c
        Friend Const CommaChar As Char = ","c
        ''' <summary>
        ''' NUL returned by CharAtHelper and LeftChar when a position lies past the end of the text,
        ''' so callers compare against it instead of catching an exception.
        ''' </summary>
        Friend Const EmptyChar As Char = ChrW(0)
        Friend Const Space1 As String = " "
        Friend Const Space2 As String = "  "
        Friend Const Space4 As String = "    "
        Friend Const Space8 As String = "        "
        ''' <summary>
        ''' vbNewLine is CR followed by LF; ReadLineText searches for it and for LfText when it
        ''' splits buffered text into lines.
        ''' </summary>
        Friend Shared ReadOnly CrLfText As String = vbNewLine
        Friend Shared ReadOnly NewLineText As String = Environment.NewLine
        Friend Shared ReadOnly LfText As String = vbLf
        Friend Shared ReadOnly TabText As String = RepeatChar(ControlChars.Tab, 1)
        Friend Const BackslashText As String = "\"
        Friend Const PathSeparatorText As String = "\"
        Friend Const MsgExclamation As MsgBoxStyle = MsgBoxStyle.Exclamation
        Friend Const MsgInformation As MsgBoxStyle = MsgBoxStyle.Information
        Friend Const MsgYesNo As MsgBoxStyle = MsgBoxStyle.YesNo
        Friend Const MsgOkOnly As MsgBoxStyle = MsgBoxStyle.OkOnly
        Friend Const MsgResultOk As MsgBoxResult = MsgBoxResult.Ok
        Friend Const MsgResultYes As MsgBoxResult = MsgBoxResult.Yes
        Friend Shared ReadOnly NullResult1 As Boolean? = Nothing
        Friend Shared ReadOnly NullResult2 As Boolean? = Nothing
        Friend Shared ReadOnly NullResult3 As Boolean? = Nothing
        Friend Const ButtonsOk As System.Windows.Forms.MessageBoxButtons = System.Windows.Forms.MessageBoxButtons.OK
        Friend Const ButtonsOkCancel As System.Windows.Forms.MessageBoxButtons = System.Windows.Forms.MessageBoxButtons.OKCancel
        Friend Const ButtonsYesNo As System.Windows.Forms.MessageBoxButtons = System.Windows.Forms.MessageBoxButtons.YesNo
        ''' <summary>
        ''' Windows Forms names the red error (stop) icon Hand.
        ''' </summary>
        Friend Const IconError As System.Windows.Forms.MessageBoxIcon = System.Windows.Forms.MessageBoxIcon.Hand
        Friend Const IconQuestion As System.Windows.Forms.MessageBoxIcon = System.Windows.Forms.MessageBoxIcon.Question
        Friend Const IconWarning As System.Windows.Forms.MessageBoxIcon = System.Windows.Forms.MessageBoxIcon.Exclamation
        Friend Const IconAsterisk As System.Windows.Forms.MessageBoxIcon = System.Windows.Forms.MessageBoxIcon.Asterisk
        Friend Const DefaultButton2 As System.Windows.Forms.MessageBoxDefaultButton = System.Windows.Forms.MessageBoxDefaultButton.Button2

        ''' <summary>
        ''' Captured once when the type is initialized, so a later change to the system wheel
        ''' setting does not show in this value.
        ''' </summary>
        Friend Shared ReadOnly WheelScrollLines As Integer = SystemParameters.WheelScrollLines
        Friend Shared ReadOnly ScrollEnd As System.Windows.Controls.Primitives.ScrollEventType = System.Windows.Controls.Primitives.ScrollEventType.EndScroll
        Friend Shared ReadOnly CasingNormal As CharacterCasing = CharacterCasing.Normal
        Friend Shared ReadOnly CasingUpper As CharacterCasing = CharacterCasing.Upper
        Friend Shared ReadOnly CasingLower As CharacterCasing = CharacterCasing.Lower

        ''' <summary>
        ''' ModeOpen is the default for reading and ModeCreate, which truncates an existing file,
        ''' the default for writing. OpenOutputFile compares the requested mode with ModeAppend.
        ''' </summary>
        Friend Shared ReadOnly ModeAppend As System.IO.FileMode = IO.FileMode.Append
        Friend Shared ReadOnly ModeCreate As System.IO.FileMode = IO.FileMode.Create
        Friend Shared ReadOnly ModeOpen As System.IO.FileMode = IO.FileMode.Open

#End Region

#Region " ファイル管理 "

        ''' <summary>
        ''' Set by OpenInputFile and OpenOutputFile when opening fails, in which case they return
        ''' Nothing instead of throwing; callers inspect it after a Nothing result.
        ''' </summary>
        Friend Shared LastFileError As Exception
        ''' <summary>
        ''' When non-empty, every successful open also stores a synthetic exception in LastFileError
        ''' while still returning the opened file, so error handling can run without a real failure.
        ''' </summary>
        Friend Shared FileErrorTestText As String = String.Empty
        ''' <summary>
        ''' Heads of two singly linked lists chained through NextFile, newest file first. The open
        ''' routines push each opened record, CloseInputFile and CloseOutputFile unlink it, and
        ''' CloseAllFiles walks the lists.
        ''' </summary>
        Private Shared openedInputFiles As OpenedInputFile = Nothing
        Private Shared openedOutputFiles As OpenedOutputFile = Nothing
        Friend Const DefaultWindowStyle As DoplWindowStyle = DoplWindowStyle.DoplWinStyleNormalFocus
        ''' <summary>
        ''' Remembered by GetProfileString once an ini file has been opened, and set to an empty
        ''' string when no candidate exists. An empty or Nothing value makes the next call search
        ''' the candidates again.
        ''' </summary>
        Friend Shared IniFilePath As String
        ''' <summary>
        ''' Created on first use by RandomNumber and reused afterwards, so one seed serves the whole
        ''' process.
        ''' </summary>
        Private Shared randomGenerator As Random = Nothing

#End Region

#Region " API 宣言 "

        ''' <summary>
        ''' The input-context value from ImmGetContext is returned as Integer and must be handed
        ''' back through ImmReleaseContext with the same window handle.
        ''' </summary>
        Friend Declare Function ImmGetContext Lib "imm32.dll" (ByVal hWnd As IntPtr) As Integer
        Friend Declare Function ImmReleaseContext Lib "imm32.dll" (ByVal hWnd As IntPtr, ByVal hIMC As Integer) As Integer

        Friend Declare Function GetSystemMenu Lib "user32" _
                                (ByVal hWnd As IntPtr, ByVal bRevert As Integer) As Integer
        Friend Declare Function DeleteMenu Lib "user32" _
                                (ByVal hMenu As Integer, ByVal nPosition As Integer, ByVal wFlags As Integer) As Integer

        Private Declare Function Beep Lib "kernel32" (ByVal dwFreq As Integer, ByVal dwDuration As Integer) As Integer

        ''' <summary>
        ''' ANSI variant. The caller passes a string pre-filled to cchBuffer characters, which
        ''' receives the short path; a return of 0 means failure, and GetShortPath turns it into an
        ''' exception.
        ''' </summary>
        Private Declare Function OSGetShortPathName Lib "kernel32" Alias "GetShortPathNameA" (
            ByVal lpszLongPath As String, ByVal lpszShortPath As String, ByVal cchBuffer As Integer) As Integer

        ''' <summary>
        ''' Passing Nothing as the class name lets FindWindow match a top-level window by its exact
        ''' title, whatever its window class.
        ''' </summary>
        Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
        Private Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As IntPtr) As Integer

        Private Declare Function GetWindowsDirectory Lib "kernel32" Alias "GetWindowsDirectoryA" _
            (ByVal lpBuffer As String, ByVal nSize As Integer) As Integer

        ''' <summary>
        ''' GetVersionExA fills the structure in place through ByRef, and reads dwOSVersionInfoSize
        ''' to learn which layout it was given.
        ''' </summary>
        Private Declare Function GetVersionEx Lib "kernel32" Alias "GetVersionExA" (ByRef ByReflpVersionInfo As OSVERSIONINFOEX) As Boolean

        Private Declare Function sndPlaySound Lib "winmm" _
            Alias "sndPlaySoundA" (ByVal lpszSoundName As String, ByVal uFlags As Integer) As Integer

#End Region

        Shared Sub New()
            Try
                ' The major number drives PlayBeep and the project-file encoding check in
                ' OpenOutputFile.
                AssemblyMajorVersion = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Major
            Catch ex As System.Security.SecurityException
                WriteTrace(ex.ToString)
                ' Falls back to 9. PlayBeep treats 9 like 10 (Visual Basic Interaction.Beep), and
                ' OpenOutputFile counts it among the versions that require UTF-8 project files.
                AssemblyMajorVersion = 9
            End Try

            LanguageName = System.Globalization.CultureInfo.CurrentCulture.ThreeLetterISOLanguageName
            ' Only an exact "jpn" match gives Japanese mode; any other code, such as "eng" or
            ' "fra", selects English messages and ANSI text files.
            If LanguageName.Equals("jpn") Then
                IsEnglish = False
                TextFileEncoding = ShiftJisEncoding
            Else
                IsEnglish = True
                TextFileEncoding = AnsiEncoding
            End If
            ' The output encoding is Shift_JIS whatever the culture. English mode therefore reads
            ' with the ANSI code page but writes Shift_JIS, unless a caller passes another
            ' encoding.
            CurrentEncoding = ShiftJisEncoding
        End Sub

        ''' <summary>
        ''' Returns the lead-in for debug support messages in the language chosen by IsEnglish.
        ''' </summary>
        Friend Shared Function DebugInfoPrefix() As String
            If IsEnglish Then
                Return "X  Debug support info: "
            Else
                Return "■ デバッグ支援情報: "
            End If
        End Function

        ''' <summary>
        ''' Asks Windows for the short (8.3) form of an existing path through a 300-character NUL
        ''' buffer. A zero result, for example for a file that does not exist, becomes a localized
        ''' WorkFrameException naming the path; otherwise the buffer is cut at its first NUL.
        ''' </summary>
        Friend Shared Function GetShortPath(ByVal longPath As String) As String

            Dim buffer As String = RepeatChar(ChrCode(0), 300)
            Dim resultLength As Integer = OSGetShortPathName(longPath, buffer, 300)
            If resultLength <> 0 Then
                ' OK
            Else
                If IsEnglish Then
                    Throw New WorkFrame.WorkFrameException("""File " + longPath + " not found.""")
                Else
                    Throw New WorkFrame.WorkFrameException("｢ファイル " + longPath + " が見つかりません (GetShortPathName)｣")
                End If
            End If
            Return OmitTerminator(buffer)

        End Function

        ''' <summary>
        ''' Returns the text before the first NUL, or the whole text when it has none. For example,
        ''' "abc" followed by NULs gives "abc": the first NUL is at index 3, and LeftText(text, 3)
        ''' keeps three characters.
        ''' </summary>
        Private Shared Function OmitTerminator(ByVal text As String) As String

            Dim terminatorIndex As Integer = text.IndexOf(ChrCode(0))
            ' Cross-checks the Char search against an ordinal one-character string search; if the
            ' two positions ever differ, it throws 77598 rather than cut at an uncertain place.
            If terminatorIndex <> text.IndexOf(RepeatChar(ChrCode(0), 1), StringComparison.Ordinal) Then
                Throw New WorkFrame.WorkFrameException("77598,OmitTerminator")
            End If
            If terminatorIndex >= 0 Then
                Return LeftText(text, terminatorIndex)
            Else
                Return text
            End If

        End Function

        ''' <summary>
        ''' Finds a top-level window by its exact title and asks Windows to make it the foreground
        ''' window.
        ''' </summary>
        Friend Shared Sub ActivateWindow(ByVal windowTitle As String)
            Dim handle As IntPtr
            Dim className As String = Nothing
            handle = FindWindow(className, windowTitle)
            SetForegroundWindow(handle)
        End Sub

        ''' <summary>
        ''' Uses Visual Basic AppActivate, which activates the main window of the process with this
        ''' id.
        ''' </summary>
        Friend Shared Sub ActivateWindow(ByVal processId As Integer)

            AppActivate(processId)

        End Sub

        ''' <summary>
        ''' Lazily fills osVersionText from Environment.OSVersion and sets the structure's size
        ''' once. It calls GetVersionEx only on the first call and returns False only when that
        ''' first native call fails.
        ''' </summary>
        Private Shared Function QueryOsVersion() As Boolean
            If osVersionText Is Nothing Then
                osVersionText = Environment.OSVersion.ToString
            End If
            If Not osVersionInfoInitialized Then
                osVersionInfoInitialized = True
                osVersionInfo = New OSVERSIONINFOEX
                ' Marshal.SizeOf measures the marshalled layout, including the 128-element
                ' character array, so the size matches what the native function expects for this
                ' structure.
                osVersionInfo.dwOSVersionInfoSize = Marshal.SizeOf(osVersionInfo)
            End If
            If Not osVersionQueried Then
                osVersionQueried = True
                If Not GetVersionEx(osVersionInfo) Then
                    Return False
                End If
            End If
            Return True
        End Function

        ''' <summary>
        ''' Does the same lazy set-up as QueryOsVersion without calling the native function, so it
        ''' always returns True; the version tests below rely only on osVersionText.
        ''' </summary>
        Private Shared Function EnsureOsVersionText() As Boolean
            If osVersionText Is Nothing Then
                osVersionText = Environment.OSVersion.ToString
            End If
            If Not osVersionInfoInitialized Then
                osVersionInfoInitialized = True
                osVersionInfo = New OSVERSIONINFOEX
                osVersionInfo.dwOSVersionInfoSize = Marshal.SizeOf(osVersionInfo)
            End If
            Return True
        End Function

        ''' <summary>
        ''' Fills a 256-NUL buffer, allowing 255 characters to the API, and trims it at the first
        ''' NUL. It then drops one trailing backslash, so callers such as PlayTada can append
        ''' "\Media\tada.wav" without doubling the separator.
        ''' </summary>
        Private Shared Function ReadWindowsDirectory() As String
            Dim buffer As String = RepeatChar(ChrCode(0), 256)
            GetWindowsDirectory(buffer, 255)
            buffer = OmitTerminator(buffer)
            If buffer.EndsWith("\") Then
                Return LeftText(buffer, buffer.Length - 1)
            Else
                Return buffer
            End If
        End Function

        ''' <summary>
        ''' Major versions 10 and 9 use Visual Basic Interaction.Beep; every other value calls the
        ''' kernel32 Beep at 440 Hz for 200 ms.
        ''' </summary>
        Friend Shared Sub PlayBeep()
            If AssemblyMajorVersion = 10 Then
                Interaction.Beep()
            ElseIf AssemblyMajorVersion = 9 Then
                Interaction.Beep()
            Else
                Beep(440, 200)
            End If
        End Sub

        ''' <summary>
        ''' Tests prefixes of the Environment.OSVersion text, which has the form "Microsoft Windows
        ''' NT major.minor.build ...". NT 5.0, 5.1, 5.2, 6.0 and 6.1 give True, and any other text
        ''' gives False.
        ''' </summary>
        Friend Shared Function IsWindows2000To7() As Boolean
            If EnsureOsVersionText() = False Then
                Return False
            ElseIf osVersionText.StartsWith("Microsoft Windows NT 6.1") Then
                Return True
            ElseIf osVersionText.StartsWith("Microsoft Windows NT 6.0") Then
                Return True
            ElseIf osVersionText.StartsWith("Microsoft Windows NT 5.0") Then
                Return True ' Windows 2000
            ElseIf osVersionText.StartsWith("Microsoft Windows NT 5.1") Then
                Return True ' Windows XP
            ElseIf osVersionText.StartsWith("Microsoft Windows NT 5.2") Then
                Return True ' Windows 2003
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' True for texts starting with NT 7.0, 6.2 or 6.1; NT 6.0 and every other version text
        ''' give False.
        ''' </summary>
        Friend Shared Function IsWindows7Or8() As Boolean
            If EnsureOsVersionText() = False Then
                Return False
            ElseIf osVersionText.StartsWith("Microsoft Windows NT 7.0") Then
                Return True
            ElseIf osVersionText.StartsWith("Microsoft Windows NT 6.2") Then
                Return True ' Windows 8
            ElseIf osVersionText.StartsWith("Microsoft Windows NT 6.1") Then
                Return True
            ElseIf osVersionText.StartsWith("Microsoft Windows NT 6.0") Then
                Return False
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' True for texts starting with NT 6.0, 6.1, 6.2 or 7.0; every other version text gives
        ''' False.
        ''' </summary>
        Friend Shared Function IsVistaOrLater() As Boolean
            If EnsureOsVersionText() = False Then
                Return False
            ElseIf osVersionText.StartsWith("Microsoft Windows NT 7.0") Then
                Return True
            ElseIf osVersionText.StartsWith("Microsoft Windows NT 6.2") Then
                Return True ' Windows 8
            ElseIf osVersionText.StartsWith("Microsoft Windows NT 6.1") Then
                Return True
            ElseIf osVersionText.StartsWith("Microsoft Windows NT 6.0") Then
                Return True
            Else
                Return False
            End If
        End Function

#Region " 効果音の再生 "

        ''' <summary>
        ''' Plays tada.wav from the Windows Media folder, or from the Windows folder itself when the
        ''' first file is missing. Flag 1 makes playback asynchronous, so the 1.2-second sleep keeps
        ''' the caller waiting while the sound plays. If neither file exists, nothing plays and
        ''' there is no delay.
        ''' </summary>
        Friend Shared Sub PlayTada()
            Dim soundPath As String = WindowsDirectory + "\Media\tada.wav"
            If FileExists(soundPath) Then
                sndPlaySound(soundPath, 1)
                System.Threading.Thread.Sleep(1200)
            Else
                soundPath = WindowsDirectory + "\tada.wav"
                If FileExists(soundPath) Then
                    sndPlaySound(soundPath, 1)
                    System.Threading.Thread.Sleep(1200)
                End If
            End If
        End Sub

#End Region

        ''' <summary>
        ''' Ends the process at once with the given exit code; files still listed in
        ''' openedInputFiles or openedOutputFiles are not passed through CloseAllFiles here.
        ''' </summary>
        Friend Shared Sub ExitApplication(ByVal exitCode As Integer)
            Environment.Exit(exitCode)
        End Sub

#Region " メッセージボックス "

        Friend Shared Function ShowMessage(ByVal text As String, ByVal caption As String, ByVal buttons As System.Windows.Forms.MessageBoxButtons, ByVal icon As System.Windows.Forms.MessageBoxIcon) As System.Windows.Forms.DialogResult
            Return System.Windows.Forms.MessageBox.Show(text, caption, buttons, icon)
        End Function

        ''' <summary>
        ''' With an owner form, the message box is owned by that form and modal to it.
        ''' </summary>
        Friend Shared Function ShowMessage(ByVal owner As System.Windows.Forms.Form, ByVal text As String, ByVal caption As String, ByVal buttons As System.Windows.Forms.MessageBoxButtons, ByVal icon As System.Windows.Forms.MessageBoxIcon) As System.Windows.Forms.DialogResult
            Return System.Windows.Forms.MessageBox.Show(owner, text, caption, buttons, icon)
        End Function

        Friend Shared Function ShowMessage(ByVal owner As System.Windows.Forms.Form, ByVal text As String, ByVal caption As String, ByVal buttons As System.Windows.Forms.MessageBoxButtons, ByVal icon As System.Windows.Forms.MessageBoxIcon, ByVal defaultButton As System.Windows.Forms.MessageBoxDefaultButton) As System.Windows.Forms.DialogResult
            Return System.Windows.Forms.MessageBox.Show(owner, text, caption, buttons, icon, defaultButton)
        End Function

#End Region

#Region " 書式 "

        ''' <summary>
        ''' Parses valueText with the current culture's rules and formats it with formatText. A
        ''' trailing period is stripped before formatting and appended afterwards, so the result
        ''' always ends in a literal period. For example, "1234.4" with "#,##0." is formatted with
        ''' "#,##0" to "1,234" in a comma-grouping culture, and "1,234." is returned.
        ''' </summary>
        Friend Shared Function FormatDecimal(ByVal valueText As String, ByVal formatText As String) As String
            If formatText.EndsWith(".") Then
                Return Decimal.Parse(valueText).ToString(LeftText(formatText, formatText.Length - 1)) + "."
            Else
                Return Decimal.Parse(valueText).ToString(formatText)
            End If
        End Function

        Friend Shared Function FormatInteger(ByVal value As Integer, ByVal formatText As String) As String
            Return value.ToString(formatText)
        End Function

        ''' <summary>
        ''' Converts the first year token, in any case, to "yyyy". It then turns a lower-case "mm"
        ''' found directly after the year, or after one separator, into "MM", because in .NET
        ''' patterns "mm" means minutes. Finally the first day token, in any case, becomes "dd".
        ''' Trace for "YYYY/mm/DD": the year is at 1 and characters 6-7 are "mm", so the text
        ''' becomes "yyyy/MM/DD" and then "yyyy/MM/dd". Without a year token, "mm" is left alone.
        ''' </summary>
        Friend Shared Function FormatDate(ByVal value As Date, ByVal formatText As String) As String
            Dim position As Integer = InStrText(formatText.ToUpper, "YYYY")
            If position > 0 Then
                formatText = LeftText(formatText, position - 1) + "yyyy" + MidText(formatText, position + 4)
            End If
            If position > 0 AndAlso MidText(formatText, position + 5, 2).Equals("mm") Then
                formatText = LeftText(formatText, position + 4) + "MM" + MidText(formatText, position + 7)
            ElseIf position > 0 AndAlso MidText(formatText, position + 4, 2).Equals("mm") Then
                formatText = LeftText(formatText, position + 3) + "MM" + MidText(formatText, position + 6)
            End If
            position = InStrText(formatText.ToUpper, "DD")
            If position > 0 Then
                formatText = LeftText(formatText, position - 1) + "dd" + MidText(formatText, position + 2)
            End If
            ' Era notation. The era number from JapaneseCalendar picks the n-th character of the
            ' one-character era list, followed by the two-digit era year. The rest of the pattern
            ' is applied after a "yyyy" prefix whose four digits are then dropped. For
            ' "ggee/MM/dd", era 4 and era year 6 give the fourth list character, then "06", then
            ' "/03/01" for month 3, day 1, under a culture whose date separator is "/". The
            ' "gggee" branch works the same way with two-character names, taking characters 2n-1
            ' and 2n.
            If formatText.ToLower.StartsWith("ggee") Then
                Dim calendar As New System.Globalization.JapaneseCalendar
                Return MidText("明大昭平令", calendar.GetEra(value), 1) + calendar.GetYear(value).ToString("D2") + MidText(value.ToString("yyyy" + MidText(formatText, 5)), 5)
            ElseIf formatText.ToLower.StartsWith("gggee") Then
                Dim calendar As New System.Globalization.JapaneseCalendar
                Return MidText("明治大正昭和平成令和", 2 * calendar.GetEra(value) - 1, 2) + calendar.GetYear(value).ToString("D2") + MidText(value.ToString("yyyy" + MidText(formatText, 6)), 5)
            Else
                Return value.ToString(formatText)
            End If
        End Function

        ''' <summary>
        ''' Applies the same token rewrite as FormatDate, then formats the text only when IsDateText
        ''' accepts it. Nothing or empty input returns an empty string. Text that is not a date, or
        ''' that fails to convert or format, is returned unchanged; "1234/05", for example, becomes
        ''' the first of that month through ToDate before formatting.
        ''' </summary>
        Friend Shared Function FormatDateText(ByVal text As String, ByVal formatText As String, ByVal flag As Boolean) As String
            If text Is Nothing OrElse text.Length = 0 Then
                Return String.Empty
            End If
            Dim position As Integer = InStrText(formatText.ToUpper, "YYYY")
            If position > 0 Then
                formatText = LeftText(formatText, position - 1) + "yyyy" + MidText(formatText, position + 4)
            End If
            If position > 0 AndAlso MidText(formatText, position + 5, 2).Equals("mm") Then
                formatText = LeftText(formatText, position + 4) + "MM" + MidText(formatText, position + 7)
            ElseIf position > 0 AndAlso MidText(formatText, position + 4, 2).Equals("mm") Then
                formatText = LeftText(formatText, position + 3) + "MM" + MidText(formatText, position + 6)
            End If
            position = InStrText(formatText.ToUpper, "DD")
            If position > 0 Then
                formatText = LeftText(formatText, position - 1) + "dd" + MidText(formatText, position + 2)
            End If
            If IsDateText(text) Then
                Try
                    Dim value As Date = ToDate(text)
                    Return FormatDate(value, formatText)
                Catch ex As Exception
                    WriteTrace(ex.ToString)
                    Return text
                End Try
            Else
                Return text
            End If
        End Function

#End Region

        ''' <summary>
        ''' Sequential ANSI layout of the native version structure: four-byte integers, a
        ''' 128-character in-line array marshalled as single-byte characters, three two-byte values
        ''' and two single bytes. The field order and sizes decide Marshal.SizeOf, which
        ''' QueryOsVersion writes into dwOSVersionInfoSize.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> _
        Friend Structure OSVERSIONINFOEX
            <MarshalAs(UnmanagedType.U4)> _
            Friend dwOSVersionInfoSize As Integer
            <MarshalAs(UnmanagedType.U4)> _
            Friend dwMajorVersion As Integer
            <MarshalAs(UnmanagedType.U4)> _
            Friend dwMinorVersion As Integer
            <MarshalAs(UnmanagedType.U4)> _
            Friend dwBuildNumber As Integer
            <MarshalAs(UnmanagedType.U4)> _
            Friend dwPlatformId As Integer
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=128)> _
            Friend szCSDVersion As Char()
            <MarshalAs(UnmanagedType.U2)> _
            Friend wServicePackMajor As Short
            <MarshalAs(UnmanagedType.U2)> _
            Friend wServicePackMinor As Short
            <MarshalAs(UnmanagedType.U2)> _
            Friend wSuiteMask As Short
            Friend wProductType As Byte
            Friend wReserved As Byte
        End Structure

        ''' <summary>
        ''' StartProcess and StartProcessId cast these values directly to ProcessWindowStyle, so 0
        ''' corresponds to ProcessWindowStyle.Normal.
        ''' </summary>
        Public Enum DoplWindowStyle As Integer
            DoplWinStyleNormalFocus = 0
        End Enum

    End Class
End Namespace
