Imports System.IO
Imports System.Threading
Imports Xunit

''' <summary>
''' Runs one of the suite's programs as its users do: a process under mono (on Windows the exe
''' itself), with arguments and standard input, and returns what it printed.
''' </summary>
Friend Module ProgramRunner
    Friend ReadOnly RepoRoot As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", ".."))

    Friend Function ExePath(ParamArray parts As String()) As String
        Return Path.Combine(RepoRoot, Path.Combine(parts))
    End Function

    Friend Function Run(exe As String, args As String, Optional input As String = "", Optional timeoutMs As Integer = 60000) As String
        Dim onWindows = Environment.OSVersion.Platform = PlatformID.Win32NT
        Dim psi As New ProcessStartInfo(If(onWindows, exe, "mono"), If(onWindows, args, """" & exe & """ " & args)) With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True,
            .RedirectStandardError = True, .WorkingDirectory = Path.GetDirectoryName(exe),
            .StandardOutputEncoding = Text.Encoding.UTF8}
        Using p = Process.Start(psi)
            Dim err = p.StandardError.ReadToEndAsync()
            p.StandardInput.Write(input)
            p.StandardInput.Close()
            Dim out = p.StandardOutput.ReadToEnd()
            If Not p.WaitForExit(timeoutMs) Then p.Kill()
            Return out & err.Result
        End Using
    End Function

    ''' <summary>A URL for CentralMain and the programs to meet at, on a free port of this machine.</summary>
    Friend Function FreeUrl() As String
        Dim free As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        free.Start()
        Dim port = CType(free.LocalEndpoint, Net.IPEndPoint).Port
        free.Stop()
        Return "http://localhost:" & port & "/REMOTING"
    End Function

    ''' <summary>
    ''' A copy of the built folder dir (in the temp folder, under url's port and name) whose programs
    ''' meet CentralMain at url (setting CentralServerURL).
    ''' </summary>
    Friend Function CopyWithUrl(dir As String, name As String, url As String) As String
        Dim copy = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "Hanbai" & New Uri(url).Port, name)).FullName
        For Each f In Directory.GetFiles(dir)
            Dim target = Path.Combine(copy, Path.GetFileName(f))
            File.Copy(f, target, True)
            If target.EndsWith(".exe.config") Then
                File.WriteAllText(target, Text.RegularExpressions.Regex.Replace(File.ReadAllText(target),
                                  "(""CentralServerURL"" value="")[^""]*", "${1}" & url))
            End If
        Next
        Return copy
    End Function

    ''' <summary>The windows shown on the display (xdotool's ids).</summary>
    Friend Function Windows() As String()
        Return Xdotool("search --onlyvisible --maxdepth 1 --name .").Split({ChrW(10)}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    ''' <summary>The shown window named name, once it is shown (xdotool's search matches names in ASCII only).</summary>
    Friend Function ShownWindow(name As String) As String
        Dim window As String = Nothing
        Assert.True(SpinWait.SpinUntil(Function()
                                           window = Windows().FirstOrDefault(Function(w) Xdotool("getwindowname " & w) = name & vbLf)
                                           Return window IsNot Nothing
                                       End Function, 30000), name)
        Return window
    End Function

    Friend Function Xdotool(args As String) As String
        Using p = Process.Start(New ProcessStartInfo("xdotool", args) With {
                .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True,
                .StandardOutputEncoding = Text.Encoding.UTF8})
            Return p.StandardOutput.ReadToEnd()
        End Using
    End Function

    ''' <summary>Reads the console of p (CentralMain) up to the line that holds text, for a minute at most.</summary>
    Friend Sub WaitFor(p As Process, text As String)
        Do
            Dim line = p.StandardOutput.ReadLineAsync()
            Assert.True(line.Wait(60000), text)
            Assert.NotNull(line.Result)
            If line.Result.Contains(text) Then Return
        Loop
    End Sub
End Module
