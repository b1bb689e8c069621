Imports System.IO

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
End Module
