' Opens, reads, writes and closes text files through OpenedInputFile and OpenedOutputFile records.
' Every successfully opened record stays in a shared linked list until CloseInputFile,
' CloseOutputFile or CloseAllFiles unlinks it. Open failures are not thrown: the open functions
' return Nothing and leave the exception in LastFileError. Reading is line-based: ReadLineText
' uses the StreamReader until the underlying stream is fully buffered, then serves the rest from
' RemainingText, and IsEndOfFile is checked before each read. GetProfileString builds on these to
' look up a key in an ini file, and the remaining helpers cover paths, encodings, the clipboard,
' version text and dispatcher pumping.
Option Strict On


Imports LansaTix.WorkFrame
Imports System.IO
Imports System.Security
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Threading

Namespace Global.LansaTix
    Partial Class DOPL

#Region " ファイル制御ライブラリ "

        ''' <summary>
        ''' Opens for reading with FileMode.Open and TextFileEncoding, the culture-dependent
        ''' default.
        ''' </summary>
        Friend Shared Function OpenInputFile(ByVal filePath As String) As OpenedInputFile
            Return OpenInputFile(filePath, ModeOpen, TextFileEncoding)
        End Function

        ''' <summary>
        ''' Opens read-only with FileShare.Read, so other readers may open the file but writers may
        ''' not. The StreamReader detects a byte order mark, which then overrides the given
        ''' encoding. The record joins the head of openedInputFiles only after both steps succeed;
        ''' any exception is stored in LastFileError and Nothing is returned.
        ''' </summary>
        Friend Shared Function OpenInputFile(ByVal filePath As String, ByVal mode As IO.FileMode, ByVal encoding As System.Text.Encoding) As OpenedInputFile
            Dim inputFile As New OpenedInputFile(filePath, mode)
            Try
                inputFile.BaseStream = IO.File.Open(filePath, mode, IO.FileAccess.Read, IO.FileShare.Read)
                inputFile.Reader = New IO.StreamReader(inputFile.BaseStream, encoding, True)
                inputFile.NextFile = openedInputFiles
                openedInputFiles = inputFile
                ' Test hook: with FileErrorTestText set, a successful open still records a
                ' synthetic error.
                If FileErrorTestText.Length > 0 Then
                    LastFileError = New Exception("File Input Open Error Test")
                End If
                Return inputFile
            Catch ex As Exception
                LastFileError = ex
                Return Nothing
            End Try
        End Function

        Friend Shared Function OpenOutputFile(ByVal filePath As String) As OpenedOutputFile
            ' Defaults to FileMode.Create, which truncates an existing file, and to
            ' CurrentEncoding.
            Return OpenOutputFile(filePath, ModeCreate, CurrentEncoding, False)
        End Function

        Friend Shared Function OpenOutputFile(ByVal filePath As String, ByVal createFolder As Boolean) As OpenedOutputFile
            Return OpenOutputFile(filePath, ModeCreate, CurrentEncoding, createFolder)
        End Function

        Friend Shared Function OpenOutputFile(ByVal filePath As String, ByVal mode As IO.FileMode, ByVal encoding As System.Text.Encoding) As OpenedOutputFile
            Return OpenOutputFile(filePath, mode, encoding, False)
        End Function

        ''' <summary>
        ''' Before opening, .resx paths (and their names ending in "~") require an encoding whose
        ''' BodyName is "utf-8", and throw 77920 otherwise. .vbproj and .csproj paths get the same
        ''' check, with 77922, but only when AssemblyMajorVersion is 8, 9 or 10. The Shift_JIS
        ''' default fails both checks, so such files need an explicit UTF-8 encoding.
        ''' </summary>
        Friend Shared Function OpenOutputFile(ByVal filePath As String, ByVal mode As IO.FileMode, ByVal encoding As System.Text.Encoding, ByVal createFolder As Boolean) As OpenedOutputFile
            Dim lowerPath As String = filePath.ToLower
            If lowerPath.EndsWith(".resx") OrElse lowerPath.EndsWith(".resx~") Then
                If Not encoding.BodyName.ToLower.Equals("utf-8") Then
                    Throw New WorkFrame.WorkFrameException("77920,FileOutputOpen")
                End If
            ElseIf (AssemblyMajorVersion = 10 OrElse AssemblyMajorVersion = 9 OrElse AssemblyMajorVersion = 8) AndAlso _
                   (lowerPath.EndsWith(".vbproj") OrElse lowerPath.EndsWith(".vbproj~") OrElse _
                    lowerPath.EndsWith(".csproj") OrElse lowerPath.EndsWith(".csproj~")) Then
                If Not encoding.BodyName.ToLower.Equals("utf-8") Then
                    Throw New WorkFrame.WorkFrameException("77922,FileOutputOpen")
                End If
            End If
            ' With createFolder set, the folder part of the path is created first, missing parents
            ' included; for "C:\out\a\b.txt" that is "C:\out\a\".
            If createFolder AndAlso Not DirectoryExists(GetDirectoryPart(filePath)) Then
                CreateDirectory(GetDirectoryPart(filePath))
            End If
            Dim outputFile As New OpenedOutputFile(filePath, mode)
            Try
                ' Write-only access with FileShare.Write. As in OpenInputFile, open failures land
                ' in LastFileError and give Nothing.
                outputFile.BaseStream = IO.File.Open(filePath, mode, IO.FileAccess.Write, IO.FileShare.Write)
                ' In Append mode the stream starts at its end, and StreamWriter writes the
                ' encoding's byte order mark only at position 0, so appending does not insert a
                ' second mark.
                If mode.Equals(ModeAppend) Then
                    outputFile.Writer = New IO.StreamWriter(outputFile.BaseStream, encoding)
                Else
                    outputFile.Writer = New IO.StreamWriter(outputFile.BaseStream, encoding)
                End If
                outputFile.NextFile = openedOutputFiles
                openedOutputFiles = outputFile
                If FileErrorTestText.Length > 0 Then
                    LastFileError = New Exception("File Output Open Error Test")
                End If
                Return outputFile
            Catch ex As Exception
                LastFileError = ex
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Nothing throws 77810, and a record whose Reader is already cleared throws 77811, so a
        ''' second close is caught. After closing, the record is unlinked from openedInputFiles:
        ''' directly when it is the head, otherwise by walking to its predecessor. Its own NextFile
        ''' link is left intact, which CloseAllFiles relies on.
        ''' </summary>
        Friend Shared Sub CloseInputFile(ByVal inputFile As OpenedInputFile)
            If inputFile Is Nothing Then
                Throw New WorkFrame.WorkFrameException("77810,FileInputClose")
            End If
            If inputFile.Reader Is Nothing Then
                Throw New WorkFrame.WorkFrameException("77811,FileInputClose")
            End If
            inputFile.Reader.Close()
            inputFile.BaseStream.Close()
            inputFile.Reader = Nothing
            inputFile.BaseStream = Nothing
            If openedInputFiles Is inputFile Then
                openedInputFiles = inputFile.NextFile
            Else
                Dim previous As OpenedInputFile = openedInputFiles
                While previous.NextFile IsNot inputFile
                    previous = previous.NextFile
                End While
                previous.NextFile = inputFile.NextFile
            End If
        End Sub

        ''' <summary>
        ''' Output counterpart of CloseInputFile, with codes 77820 and 77821; closing the writer
        ''' flushes its buffered text to the file before the stream is closed.
        ''' </summary>
        Friend Shared Sub CloseOutputFile(ByVal outputFile As OpenedOutputFile)
            If outputFile Is Nothing Then
                Throw New WorkFrame.WorkFrameException("77820,FileOutputClose")
            End If
            If outputFile.Writer Is Nothing Then
                Throw New WorkFrame.WorkFrameException("77821,FileOutputClose")
            End If
            outputFile.Writer.Close()
            outputFile.BaseStream.Close()
            outputFile.Writer = Nothing
            outputFile.BaseStream = Nothing
            If openedOutputFiles Is outputFile Then
                openedOutputFiles = outputFile.NextFile
            Else
                Dim previous As OpenedOutputFile = openedOutputFiles
                While previous.NextFile IsNot outputFile
                    previous = previous.NextFile
                End While
                previous.NextFile = outputFile.NextFile
            End If
        End Sub

        Friend Shared Function GetLastWriteTime(ByVal filePath As String) As Date
            Return IO.File.GetLastWriteTime(filePath)
        End Function

        ''' <summary>
        ''' A closed record or a zero-length file is at its end. Until ReadLineText has taken over
        ''' the buffered remainder, RemainingText is Nothing and the answer is False. After that,
        ''' the file is at its end only when RemainingText is empty.
        ''' </summary>
        Friend Shared Function IsEndOfFile(ByVal inputFile As OpenedInputFile) As Boolean
            If inputFile.BaseStream Is Nothing OrElse inputFile.BaseStream.Length = 0 Then
                Return True
            ElseIf inputFile.RemainingText Is Nothing Then
                Return False
            ElseIf inputFile.RemainingText.Length > 0 Then
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' First phase: while RemainingText is Nothing, lines come from StreamReader.ReadLine. The
        ''' reader buffers ahead, so the stream position can reach its length while lines are still
        ''' unread; at that point ReadToEnd moves the buffered rest into RemainingText. Second
        ''' phase: each call cuts one line from RemainingText, and a call with RemainingText already
        ''' empty throws 77410.
        ''' </summary>
        Friend Shared Function ReadLineText(ByVal inputFile As OpenedInputFile) As String
            If inputFile.RemainingText Is Nothing Then
                Dim line As String = inputFile.Reader.ReadLine()
                If inputFile.BaseStream.Position >= inputFile.BaseStream.Length Then
                    Dim rest As String = inputFile.Reader.ReadToEnd()
                    ' The trailing line break is kept, so a file ending in a blank line still
                    ' yields it. Example: a rest of "a\r\nb\r\n" gives "a" and then "b".
                    If rest.EndsWith(CrLfText) Then
                        inputFile.RemainingText = rest
                    ElseIf rest.EndsWith(LfText) Then
                        inputFile.RemainingText = rest
                    Else
                        inputFile.RemainingText = rest
                    End If
                End If
                Return line
            ElseIf inputFile.RemainingText.Length > 0 Then
                Dim text As String = inputFile.RemainingText
                Dim crLfPosition As Integer = InStrText(text, CrLfText)
                Dim lfPosition As Integer = InStrText(text, LfText)
                ' CRLF is used only when it comes before the first LF; a bare LF earlier in the
                ' text is taken first. Trace for a remainder of "b" + CRLF + "c": CRLF is at 2 and
                ' LF at 3, so "b" is returned and "c" kept. The next call finds no break, returns
                ' "c" and leaves an empty remainder, which IsEndOfFile reports as the end.
                If crLfPosition > 0 AndAlso crLfPosition < lfPosition Then
                    inputFile.RemainingText = MidText(text, crLfPosition + 2)
                    Return LeftText(text, crLfPosition - 1)
                ElseIf lfPosition > 0 Then
                    inputFile.RemainingText = MidText(text, lfPosition + 1)
                    Return LeftText(text, lfPosition - 1)
                Else
                    inputFile.RemainingText = String.Empty
                    Return text
                End If
            Else
                Throw New WorkFrame.WorkFrameException("77410,LineInput")
            End If
        End Function

        ''' <summary>
        ''' StreamWriter.WriteLine appends Environment.NewLine; the text stays buffered until
        ''' CloseOutputFile flushes it.
        ''' </summary>
        Friend Shared Sub WriteLineText(ByVal outputFile As OpenedOutputFile, ByVal text As String)
            outputFile.Writer.WriteLine(text)
        End Sub

        ''' <summary>
        ''' File.Move throws when the destination already exists.
        ''' </summary>
        Friend Shared Sub MoveFile(ByVal sourcePath As String, ByVal destinationPath As String)
            IO.File.Move(sourcePath, destinationPath)
        End Sub

        ''' <summary>
        ''' Throws when the destination exists; CopyFileOverwrite below replaces it instead.
        ''' </summary>
        Friend Shared Sub CopyFile(ByVal sourcePath As String, ByVal destinationPath As String)
            IO.File.Copy(sourcePath, destinationPath)
        End Sub

        Friend Shared Sub CopyFileOverwrite(ByVal sourcePath As String, ByVal destinationPath As String)
            IO.File.Copy(sourcePath, destinationPath, True)
        End Sub

        Friend Shared Sub DeleteFile(ByVal filePath As String)
            IO.File.Delete(filePath)
        End Sub

        ''' <summary>
        ''' Returns Nothing when the file is deleted, or when its file or folder is missing. For any
        ''' other failure, such as access denied or the file being in use, it returns the exception
        ''' message.
        ''' </summary>
        Friend Shared Function TryDeleteFile(ByVal filePath As String) As String
            Dim message As String = Nothing
            Try
                IO.File.Delete(filePath)
            Catch ex As IO.FileNotFoundException
                WriteTrace(ex.ToString)
            Catch ex As IO.DirectoryNotFoundException
                WriteTrace(ex.ToString)
            Catch ex As Exception
                message = ex.Message
            End Try
            Return message
        End Function

        ''' <summary>
        ''' Reads the current attributes and adds or removes only the read-only bit, keeping the
        ''' others; errors go to WriteTrace and are not rethrown.
        ''' </summary>
        Friend Shared Sub SetReadOnly(ByVal filePath As String, ByVal readOnlyFlag As Boolean)
            Try
                If readOnlyFlag Then
                    IO.File.SetAttributes(filePath, IO.File.GetAttributes(filePath) Or IO.FileAttributes.ReadOnly)
                Else
                    IO.File.SetAttributes(filePath, IO.File.GetAttributes(filePath) And Not IO.FileAttributes.ReadOnly)
                End If
            Catch ex As Exception
                WriteTrace(ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Also gives False when the attributes cannot be read, for example for a missing file.
        ''' </summary>
        Friend Shared Function IsReadOnly(ByVal filePath As String) As Boolean
            Dim result As Boolean = False
            Try
                result = (IO.File.GetAttributes(filePath) And IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly
            Catch ex As Exception
                WriteTrace(ex.ToString)
            End Try
            Return result
        End Function

        Friend Shared Function GetFileLength(ByVal inputFile As OpenedInputFile) As Long
            Return inputFile.BaseStream.Length
        End Function

        ''' <summary>
        ''' Closes every open input file, then every output file. The loop reads NextFile after
        ''' CloseInputFile returns, which works because closing leaves that link in place. An
        ''' exception stops the loop; if any file is still listed afterwards, 77193 or 77194 is
        ''' thrown, and a failure among the input files is thrown before the output files are
        ''' touched.
        ''' </summary>
        Friend Shared Sub CloseAllFiles()
            Try
                Dim inputFile As OpenedInputFile = openedInputFiles
                While inputFile IsNot Nothing
                    CloseInputFile(inputFile)
                    inputFile = inputFile.NextFile
                End While
            Catch ex As Exception
                WriteTrace(ex.ToString)
            End Try
            If openedInputFiles IsNot Nothing Then
                Throw New WorkFrame.WorkFrameException("77193,Reset")
            End If
            Try
                Dim outputFile As OpenedOutputFile = openedOutputFiles
                While outputFile IsNot Nothing
                    CloseOutputFile(outputFile)
                    outputFile = outputFile.NextFile
                End While
            Catch ex As Exception
                WriteTrace(ex.ToString)
            End Try
            If openedOutputFiles IsNot Nothing Then
                Throw New WorkFrame.WorkFrameException("77194,Reset")
            End If
        End Sub

#End Region

        Friend Shared Function GetEncodingName() As String
            ' Reports a UTF-8 encoding by the short name "UTF-8" and any other encoding by its
            ' EncodingName.
            If CurrentEncoding.EncodingName.ToLower.Equals("unicode (utf-8)") Then
                Return "UTF-8"
            Else
                Return CurrentEncoding.EncodingName
            End If
        End Function

        ''' <summary>
        ''' The names "MS932" and "Windows-31J", in any case, map to the shared Shift_JIS encoding.
        ''' Other names go to Encoding.GetEncoding, which throws ArgumentException for an unknown
        ''' name.
        ''' </summary>
        Friend Shared Function GetEncodingByName(ByVal encodingName As String) As System.Text.Encoding
            Dim lowerName As String = encodingName.ToLower
            If lowerName.Equals("ms932") OrElse lowerName.Equals("windows-31j") Then
                Return ShiftJisEncoding
            Else
                Return System.Text.Encoding.GetEncoding(encodingName)
            End If
        End Function

        Friend Shared Function GetDefaultEncoding() As System.Text.Encoding
            Return System.Text.Encoding.Default
        End Function

        ' 設定ファイル (ini) から文字列を読みます。
        Friend Shared Function GetProfileString(ByVal key As String, ByVal defaultValue As String, ByVal folderPath As String) As String

            Dim inputFile As OpenedInputFile
            Dim iniPath As String

            ' Candidate order: a path remembered from an earlier call, otherwise folderPath +
            ' "MANDALA.ini", and after that folderPath + "TRIPLEE.ini". folderPath is joined by
            ' plain concatenation, so it must end with a separator, as in "C:\app\".
            If IniFilePath IsNot Nothing AndAlso IniFilePath.Length <> 0 Then
                iniPath = IniFilePath
            Else
                iniPath = folderPath + "MANDALA.ini"
            End If

            inputFile = Nothing

            While True
                inputFile = OpenInputFile(iniPath)
                If inputFile IsNot Nothing Then
                    IniFilePath = iniPath
                    Exit While
                End If

                ' A leftover "~2" copy of the candidate is closed, renamed to the candidate name
                ' and reopened. A rename that throws goes to WriteTrace, and the search moves on.
                inputFile = OpenInputFile(iniPath + "~2")
                If inputFile IsNot Nothing Then
                    ' ~2 のファイルが見つかったら元の名前にリネームする。
                    CloseInputFile(inputFile)
                    Try
                        MoveFile(iniPath + "~2", iniPath)
                        inputFile = OpenInputFile(iniPath)
                        If inputFile IsNot Nothing Then
                            IniFilePath = iniPath
                            Exit While
                        End If
                    Catch ex As Exception
                        WriteTrace(ex.ToString)
                    End Try
                End If

                ' 見つからない場合は既定値を返します。
                If iniPath.Equals(folderPath + "TRIPLEE.ini") Then
                    ' The remembered path is cleared and the default returned only after the
                    ' second candidate also fails, so the next call searches again.
                    IniFilePath = String.Empty
                    Return defaultValue
                End If
                ' ini ファイルを探す2番目のパスを設定します。
                iniPath = folderPath + "TRIPLEE.ini"
            End While

            ' Keys before the first section header are ignored, because matching starts switched
            ' off. A header equal to the ini file's own base name, [MANDALA] or [TRIPLEE] (in any
            ' case) switches matching on, and any other header switches it off.
            Dim inSection As Boolean = False
            ' Key matching ignores case but needs "=" directly after the key. With key "Path", the
            ' line Path="C:\a b" gives C:\a b without the quotes, while "Path = x" does not match
            ' because of the space.
            Dim keyPrefix As String = key.ToUpper + "="

            While Not IsEndOfFile(inputFile)

                Dim line As String = TrimText(ReadLineText(inputFile))
                Dim upperLine As String = line.ToUpper

                ' The section name is the ini file's name without folder and extension, for
                ' example "MANDALA" for "C:\app\MANDALA.ini".
                Dim sectionName As String = RemoveExtension(GetFileNamePart(IniFilePath)).ToUpper
                If upperLine.Equals("[" + sectionName + "]") Then
                    inSection = True
                ElseIf upperLine.Equals("[MANDALA]") OrElse upperLine.Equals("[TRIPLEE]") Then
                    inSection = True
                ElseIf upperLine.StartsWith("[") Then
                    inSection = False
                ElseIf inSection Then
                    Dim prefixLength As Integer = keyPrefix.Length
                    If upperLine.StartsWith(keyPrefix) Then
                        ' The value is cut from the original line, so its case is kept even though
                        ' matching used the upper-case copy.
                        Dim value As String = MidText(line, prefixLength + 1)
                        value = RemoveQuotes(value)
                        ' The file is closed before returning, so no record stays in
                        ' openedInputFiles.
                        CloseInputFile(inputFile)
                        Return value
                    End If
                End If

            End While

            CloseInputFile(inputFile)
            Return defaultValue

        End Function

        ''' <summary>
        ''' Takes the process name without ".exe". An empty array means no match, and Nothing means
        ''' the lookup threw.
        ''' </summary>
        Friend Shared Function GetProcesses(ByVal processName As String) As Process()

            Try
                Return Process.GetProcessesByName(processName)
            Catch ex As Exception
                WriteTrace(ex.ToString())
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' Letters of any script, or the underscore, may start an identifier; digits may not.
        ''' </summary>
        Friend Shared Function IsIdentifierStartChar(ByVal ch As Char) As Boolean

            Dim category As System.Globalization.UnicodeCategory = Char.GetUnicodeCategory(ch)
            Return category.Equals(System.Globalization.UnicodeCategory.UppercaseLetter) OrElse _
                   category.Equals(System.Globalization.UnicodeCategory.LowercaseLetter) OrElse _
                   category.Equals(System.Globalization.UnicodeCategory.TitlecaseLetter) OrElse _
                   category.Equals(System.Globalization.UnicodeCategory.ModifierLetter) OrElse _
                   category.Equals(System.Globalization.UnicodeCategory.OtherLetter) OrElse _
                   ch.Equals("_"c)

        End Function

        ''' <summary>
        ''' Adds letter numbers, decimal digits, connector punctuation such as the underscore,
        ''' combining marks and format characters to the start set.
        ''' </summary>
        Friend Shared Function IsIdentifierPartChar(ByVal ch As Char) As Boolean

            Dim category As System.Globalization.UnicodeCategory = Char.GetUnicodeCategory(ch)
            Return category.Equals(System.Globalization.UnicodeCategory.UppercaseLetter) OrElse _
                   category.Equals(System.Globalization.UnicodeCategory.LowercaseLetter) OrElse _
                   category.Equals(System.Globalization.UnicodeCategory.TitlecaseLetter) OrElse _
                   category.Equals(System.Globalization.UnicodeCategory.ModifierLetter) OrElse _
                   category.Equals(System.Globalization.UnicodeCategory.OtherLetter) OrElse _
                   category.Equals(System.Globalization.UnicodeCategory.LetterNumber) OrElse _
                   category.Equals(System.Globalization.UnicodeCategory.DecimalDigitNumber) OrElse _
                   category.Equals(System.Globalization.UnicodeCategory.ConnectorPunctuation) OrElse _
                   category.Equals(System.Globalization.UnicodeCategory.NonSpacingMark) OrElse _
                   category.Equals(System.Globalization.UnicodeCategory.SpacingCombiningMark) OrElse _
                   category.Equals(System.Globalization.UnicodeCategory.Format)

        End Function

        Friend Shared Function GetStreamPosition(ByVal stream As IO.MemoryStream) As Long
            Return stream.Position
        End Function

        ''' <summary>
        ''' Pushes a nested dispatcher frame and queues ExitFrame at Background priority. The
        ''' dispatcher first runs all pending work of higher priority, such as input and rendering;
        ''' then ExitFrame ends the frame and PushFrame returns. It uses the dispatcher of the
        ''' calling thread, so it must be called on a UI thread.
        ''' </summary>
        Friend Shared Sub DoEvents()
            Dim frame As New DispatcherFrame

            Dispatcher.CurrentDispatcher.BeginInvoke(DispatcherPriority.Background, New DispatcherOperationCallback(AddressOf ExitFrame), frame)

            Dispatcher.PushFrame(frame)
        End Sub

        Friend Shared Sub ProcessPendingEvents()
            DoEvents()
        End Sub

        ''' <summary>
        ''' Setting Continue to False makes the nested PushFrame loop in DoEvents return.
        ''' </summary>
        Private Shared Function ExitFrame(ByVal frame As Object) As Object

            DirectCast(frame, DispatcherFrame).Continue = False
            Return Nothing

        End Function

        ''' <summary>
        ''' Seeds one Random from the clock ticks reduced modulo 67108864, so the seed fits in an
        ''' Integer. It returns a value from 0 up to maxValue - 1; maxValue 0 gives 0, and a
        ''' negative value throws ArgumentOutOfRangeException.
        ''' </summary>
        Friend Shared Function RandomNumber(ByVal maxValue As Integer) As Integer

            If randomGenerator Is Nothing Then
                Dim nowTicks As Long = DateTime.Now.Ticks Mod 67108864
                randomGenerator = New Random(CInt(nowTicks))
            End If
            Return randomGenerator.Next(maxValue)

        End Function

        Friend Shared Sub WriteTrace(ByVal message As String)
        End Sub

        Friend Shared Function GetVersionText() As String
            Dim assemblyVersion As Version = Nothing
            Try
                assemblyVersion = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version
            Catch ex As SecurityException
                WriteTrace(ex.ToString)
            End Try
            If assemblyVersion Is Nothing Then
                Return Nothing
            End If
            Return "V" + ToText(assemblyVersion.Major) + "." + ToText(assemblyVersion.Minor) + "." + ToText(assemblyVersion.Build)
        End Function

        Friend Shared Function GetFullVersionText() As String
            Dim assemblyVersion As Version = Nothing
            Try
                assemblyVersion = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version
            Catch ex As SecurityException
                WriteTrace(ex.ToString)
            End Try
            If assemblyVersion Is Nothing Then
                Return Nothing
            End If
            Return "V" + ToText(assemblyVersion.Major) + "." + ToText(assemblyVersion.Minor) + "." + ToText(assemblyVersion.Build) + "." + ToText(assemblyVersion.Revision)
        End Function

        Friend Shared Function GetStreamLength(ByVal stream As IO.MemoryStream) As Long

            Return stream.Length

        End Function

        Friend Shared Function GetStreamSize(ByVal stream As IO.MemoryStream) As Long

            Return stream.Length

        End Function

        ''' <summary>
        ''' Returns the folder of the executing assembly with its trailing backslash, for example
        ''' "C:\app\bin\Debug\" for "C:\app\bin\Debug\x.exe". Gives an empty string when the
        ''' location cannot be read.
        ''' </summary>
        Friend Shared Function GetAssemblyDirectory() As String
            Try
                Dim location As String = System.Reflection.Assembly.GetExecutingAssembly().Location
                Return GetDirectoryPart(location)
            Catch ex As Exception
                WriteTrace(ex.ToString())
                Return String.Empty
            End Try
        End Function

        ''' <summary>
        ''' Matches the build-output suffix without regard to case on a lowered copy, but cuts the
        ''' original text. Six characters ("Debug\") or eight ("Release\") are removed, so
        ''' "C:\app\bin\Debug\" gives "C:\app\bin\". Any other folder is returned unchanged.
        ''' </summary>
        Friend Shared Function GetProjectDirectory() As String
            Dim folder As String = GetAssemblyDirectory()
            Dim lowerFolder As String = folder.ToLower
            If lowerFolder.EndsWith("\bin\debug\") Then
                Return LeftText(folder, folder.Length - 6)
            ElseIf lowerFolder.EndsWith("\bin\release\") Then
                Return LeftText(folder, folder.Length - 8)
            Else
                Return folder
            End If
        End Function

        Friend Shared Function GetStackTrace(ByVal ex As Exception) As String

            Return ex.StackTrace

        End Function

        ''' <summary>
        ''' Only a SolidColorBrush has a single colour; other brushes throw 25640 in
        ''' GetColorFromBrush.
        ''' </summary>
        Friend Shared Function GetRed(ByVal targetBrush As Brush) As Integer
            Return GetColorFromBrush(targetBrush).R
        End Function

        Friend Shared Function GetGreen(ByVal targetBrush As Brush) As Integer
            Return GetColorFromBrush(targetBrush).G
        End Function

        Friend Shared Function GetBlue(ByVal targetBrush As Brush) As Integer
            Return GetColorFromBrush(targetBrush).B
        End Function

        ' 前後の二重引用符を取り除きます。
        Friend Shared Function RemoveQuotes(ByVal text As String) As String

            If text Is Nothing OrElse text.Length = 0 Then
                Return text
            ElseIf text.Length >= 2 AndAlso text.StartsWith("""") AndAlso text.EndsWith("""") Then
                Return MidText(text, 2, text.Length - 2)
            Else
                Return text
            End If

        End Function

        Friend Shared Sub SetComboItems(ByVal ct_comboBox As ComboBox, ByVal items As String())

            ' Clearing first makes each call replace the list rather than extend it.
            ct_comboBox.Items.Clear()
            For index As Integer = 0 To items.Length - 1
                ct_comboBox.Items.Add(items(index))
            Next

        End Sub

        Friend Shared Function GetAppPath() As String

            Return GetProjectDirectory()

        End Function

        Friend Shared Function EqualsIgnoreCase(ByVal text1 As String, ByVal text2 As String) As Boolean
            ' Lower-cases both texts with the current culture before comparing; a Nothing argument
            ' throws.
            Return (text1.ToLower.Equals(text2.ToLower))
        End Function

        Friend Shared Function CombinePath(ByVal folderPath As String, ByVal fileName As String) As String
            ' Path.Combine ignores folderPath when fileName is itself rooted, and adds a separator
            ' only when folderPath lacks one.
            Return IO.Path.Combine(folderPath, fileName)
        End Function

        ''' <summary>
        ''' Scans from the end and cuts at the last period, unless a backslash comes first, so a dot
        ''' in a folder name is never taken. "x.tar.gz" gives "x.tar", "C:\a.b\file" is unchanged,
        ''' and ".gitignore" becomes an empty string.
        ''' </summary>
        Friend Shared Function RemoveExtension(ByVal text As String) As String
            For index As Integer = text.Length To 1 Step -1
                Dim ch As Char = CharAtCheckLess(text, index)
                Select Case ch
                    Case "."c
                        Return LeftText(text, index - 1)
                    Case "\"c
                        Return text
                End Select
            Next
            Return text
        End Function

        ''' <summary>
        ''' Reads the digits after a final underscore, so "Item_12" gives 12. It gives -1 when a
        ''' non-digit is reached before the underscore, when the underscore is first or last, or
        ''' when the text is shorter than three characters; "Item12", "_12" and "ab_" all give -1.
        ''' </summary>
        Friend Shared Function GetTrailingNumber(ByVal text As String) As Integer

            Dim length As Integer = text.Length

            If length < 3 Then
                Return -1
            End If

            For index As Integer = length To 1 Step -1
                Dim ch As Char = CharAt(text, index)
                If ch = "_"c AndAlso index < length AndAlso index > 1 Then
                    Return ToInteger(RightText(text, length - index))
                ElseIf IsDigitChar(ch) Then
                    Continue For
                Else
                    Return -1
                End If
            Next

            Return -1

        End Function

        ' 最後の "\" より後ろの文字列
        Friend Shared Function GetFileNamePart(ByVal text As String) As String
            ' Repeatedly cuts the text after the next backslash and adds the cut length to offset.
            ' For "a\b\c.txt" the offset grows to 2, then 4, so the result starts at character 5
            ' and is "c.txt". Text without a backslash is returned whole, and text ending in a
            ' backslash gives an empty string.
            Dim position As Integer = 0
            Dim offset As Integer = 0
            Dim rest As String = text
            While True
                rest = MidText(rest, position + 1)
                offset = offset + position
                position = InStrText(rest, BackslashText)
                If position = 0 Then
                    Exit While
                End If
            End While
            Return MidText(text, offset + 1)
        End Function

        Friend Shared Function GetDirectoryPart(ByVal text As String) As String
            ' Returns everything up to and including the last backslash, such as "a\b\" for
            ' "a\b\c.txt", or an empty string when there is no backslash.
            Dim fileName As String = GetFileNamePart(text)
            Return LeftText(text, text.Length - fileName.Length)
        End Function

        ' "_" 区切りの最後の文字列
        Friend Shared Function GetLastUnderscorePart(ByVal text As String) As String
            ' Same loop as GetFileNamePart with "_" as the separator: "A_B_C" gives "C".
            Dim position As Integer = 0
            Dim offset As Integer = 0
            Dim rest As String = text
            While True
                rest = MidText(rest, position + 1)
                offset = offset + position
                position = InStrText(rest, "_")
                If position = 0 Then
                    Exit While
                End If
            End While
            Return MidText(text, offset + 1)
        End Function

#Region " クリップボードの操作 "

        Friend Shared Function GetClipboardText() As String
            ' Mode 1 keeps only characters that come back unchanged after a Shift_JIS encode and
            ' decode, dropping those Shift_JIS cannot represent. Mode 2 keeps the Latin ranges
            ' tested by IsLatinChar unconditionally and applies the same round trip to everything
            ' else. Any other mode returns the clipboard text as it is.
            If ClipboardFilterMode = ClipboardFilterShiftJis Then
                Dim builder As New System.Text.StringBuilder
                Dim index As Integer
                Dim clipText As String = Clipboard.GetText()
                Dim length As Integer = clipText.Length
                Dim chars As Char() = clipText.ToCharArray()
                For index = 0 To length - 1
                    Dim bytes As Byte() = ShiftJisEncoding.GetBytes(String.Empty & chars(index))
                    Dim converted As Char() = ShiftJisEncoding.GetChars(bytes)
                    If converted(0) = chars(index) Then
                        builder.Append(converted(0))
                    End If
                Next
                Return builder.ToString
            ElseIf ClipboardFilterMode = ClipboardFilterLatin Then
                Dim builder As New System.Text.StringBuilder
                Dim clipText As String = Clipboard.GetText()
                Dim length As Integer = clipText.Length
                Dim chars As Char() = clipText.ToCharArray()
                For index As Integer = 0 To length - 1
                    If IsLatinChar(chars(index)) Then
                        builder.Append(chars(index))
                    Else
                        Dim bytes As Byte() = ShiftJisEncoding.GetBytes(String.Empty & chars(index))
                        Dim converted As Char() = ShiftJisEncoding.GetChars(bytes)
                        If converted(0) = chars(index) Then
                            builder.Append(converted(0))
                        End If
                    End If
                Next
                Return builder.ToString
            Else
                Return Clipboard.GetText()
            End If
        End Function

        ''' <summary>
        ''' A character passes when encoding it to Shift_JIS and decoding the bytes gives the same
        ''' character back.
        ''' </summary>
        Friend Shared Function IsShiftJisChar(ByVal ch As Char) As Boolean
            Dim bytes As Byte() = ShiftJisEncoding.GetBytes(String.Empty & ch)
            Dim converted As Char() = ShiftJisEncoding.GetChars(bytes)
            Return ch = converted(0)
        End Function

        ''' <summary>
        ''' Accepts U+0020 through U+024F and U+1E00 through U+1EFF; control characters below the
        ''' space fall outside.
        ''' </summary>
        Friend Shared Function IsLatinChar(ByVal ch As Char) As Boolean
            If ch >= " "c AndAlso ch <= ChrW(591) Then
                Return True
            ElseIf ch >= ChrW(7680) AndAlso ch <= ChrW(7935) Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Checks the clipboard's data object for the Text format.
        ''' </summary>
        Friend Shared Function ClipboardHasText() As Boolean
            Return Clipboard.GetDataObject().GetDataPresent(DataFormats.Text)
        End Function

        ''' <summary>
        ''' Copies the control's trimmed text; passing True to SetDataObject keeps the data on the
        ''' clipboard after the application exits.
        ''' </summary>
        Friend Shared Sub CopyToClipboard(ByVal target As Control)
            Dim data As New DataObject
            data.SetData(DataFormats.Text, TrimText(GetControlText(target)))
            Clipboard.SetDataObject(data, True)
        End Sub

        Friend Shared Sub CopyToClipboard(ByVal text As String)
            Dim data As New DataObject
            data.SetData(DataFormats.Text, text)
            Clipboard.SetDataObject(data, True)
        End Sub

        ''' <summary>
        ''' Copies only the selected part of the text box.
        ''' </summary>
        Friend Shared Sub CopySelectionToClipboard(ByVal box As TextBox)
            Dim data As New DataObject
            data.SetData(DataFormats.Text, box.SelectedText)
            Clipboard.SetDataObject(data, True)
        End Sub

        ''' <summary>
        ''' Uses the template's inner TextBox, so it fails in the same cases as
        ''' GetTextBoxInComboBox.
        ''' </summary>
        Friend Shared Sub CopySelectionToClipboard(ByVal combo As ComboBox)
            Dim data As New DataObject
            data.SetData(DataFormats.Text, GetTextBoxInComboBox(combo).SelectedText)
            Clipboard.SetDataObject(data, True)
        End Sub

#End Region

        Friend Shared Function GetThree() As Integer
            Return 3
        End Function

        Friend Shared Function GetArrayLength(ByVal values As Array) As Integer
            Return values.Length
        End Function

        ''' <summary>
        ''' Bitwise complement, equal to -value - 1: 5 gives -6.
        ''' </summary>
        Friend Shared Function BitNot(ByVal value As Integer) As Integer
            Return Not value
        End Function

        ''' <summary>
        ''' Only a SolidColorBrush has one colour to return; gradient or image brushes throw 25640.
        ''' </summary>
        Private Shared Function GetColorFromBrush(ByVal targetBrush As Brush) As Color

            If Not TypeOf targetBrush Is SolidColorBrush Then
                Throw New WorkFrame.WorkFrameException("25640,GetColorFromBrush")
            End If
            Return CType(targetBrush, SolidColorBrush).Color

        End Function

    End Class
End Namespace
