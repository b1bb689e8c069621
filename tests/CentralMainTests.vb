Imports System.IO
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Http
Imports LansaTix.Remoting
Imports Xunit

''' <summary>
''' CentralMain, the remoting server, run as its operator runs it: commands typed on standard input.
''' Each run ends with exit, which the server takes when no session is active.
''' </summary>
Public Class CentralMainTests
    Private ReadOnly Exe As String = ExePath("020_My", "src", "bin", "Debug", "CentralMain.exe")

    <Fact>
    Public Sub HelpListsTheCommands()
        Dim out = Run(Exe, "", "help" & vbLf & "exit" & vbLf)
        Assert.Contains(" KILL 数字    :数字で指定したセッションを強制終了させます。", out)
        Assert.Contains(" AUTOKILL OFF :自動強制終了モードを解除します。", out)
    End Sub

    <Fact>
    Public Sub MaxIsRaisedButNeverLowered()
        Dim out = Run(Exe, "", "max 5" & vbLf & "max 3" & vbLf & "max" & vbLf & "exit" & vbLf)
        Assert.Contains("識別番号の最大値を 5 にしました。", out)
        Assert.Contains("識別番号の最大値 5 を下げることはできません。", out)
        Assert.Contains("識別番号の最大値は 5 です。", out)
    End Sub

    <Fact>
    Public Sub ListShowsNoSession()
        Dim out = Run(Exe, "", "list" & vbLf & "exit" & vbLf)
        Assert.Contains("アクティブなセッションの数は 0 です。", out)
    End Sub

    <Fact>
    Public Sub ExitIsAcceptedWithNoSession()
        Dim out = Run(Exe, "", "exit" & vbLf)
        Assert.Contains("exit コマンドを受け取りました。", out)
        Assert.DoesNotContain("Exception", out)
    End Sub

    <Fact>
    Public Sub RemotingClientReachesTheCommunicatorTheConsoleDrives()
        ' The URL the server's own config names (setting CentralServerURL).
        Dim url = XDocument.Load(Exe & ".config").Descendants("add").
            First(Function(e) e.Attribute("key").Value = "CentralServerURL").Attribute("value").Value
        Dim psi As New ProcessStartInfo("mono", """" & Exe & """") With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True,
            .WorkingDirectory = Path.GetDirectoryName(Exe), .StandardOutputEncoding = Text.Encoding.UTF8}
        Using p = Process.Start(psi)
            Try
                WaitFor(p, "で待ち受けます。")
                p.StandardInput.WriteLine("max 6")
                WaitFor(p, "識別番号の最大値を 6 にしました。")
                If ChannelServices.GetChannel("http client") Is Nothing Then
                    ChannelServices.RegisterChannel(New HttpClientChannel(), False)
                End If
                Dim comm = CType(Activator.GetObject(GetType(Communicator), url), Communicator)
                Assert.Equal(6, comm.GetActiveMax())
                Assert.Empty(comm.GetAllSessionId())
                p.StandardInput.WriteLine("exit")
                Assert.True(p.WaitForExit(30000))
            Finally
                If Not p.HasExited Then p.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ProgramEndedByItsEndCommandLeavesTheServerServing()
        ' CentralMain serving ShoMasterMnt (README), the two meeting at a free port set in copies of
        ' their folders' configs.
        Dim url = FreeUrl()
        Dim server = CopyWithUrl(Path.GetDirectoryName(Exe), "CentralMain", url)
        Dim sho = CopyWithUrl(ExePath("001_ShoMasterMntApp", "src", "bin", "Debug"), "ShoMasterMnt", url)
        Dim psi As New ProcessStartInfo("mono", "CentralMain.exe") With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True,
            .WorkingDirectory = server, .StandardOutputEncoding = Text.Encoding.UTF8}
        psi.EnvironmentVariables("MONO_PATH") = sho
        Using p = Process.Start(psi)
            Try
                WaitFor(p, "で待ち受けます。")
                ' The program is served, ended with its end command, and served again.
                For served = 1 To 2
                    Dim start As New ProcessStartInfo("mono", "ShoMasterMntLcl.exe") With {.UseShellExecute = False, .WorkingDirectory = sho}
                    start.EnvironmentVariables("MONO_IOMAP") = "all"
                    Dim before = Windows()
                    Using program = Process.Start(start)
                        Try
                            WaitFor(p, "のインスタンスを作成しました。")
                            ' 終了 (the first command button) on the program's window, then OK on
                            ' 「終了します。」, its next one (Mono's windows carry no process id).
                            Dim main As String = Nothing, box As String = Nothing
                            Assert.True(Threading.SpinWait.SpinUntil(
                                Function()
                                    Dim shown = Windows().Except(before).ToArray()
                                    If shown.Length = 1 Then main = shown(0) : Xdotool("mousemove --window " & main & " 22 267 click 1") : Threading.Thread.Sleep(1000)
                                    box = shown.FirstOrDefault(Function(w) w <> main)
                                    Return main IsNot Nothing AndAlso box IsNot Nothing
                                End Function, 60000))
                            Xdotool("mousemove --window " & box & " 57 69 click 1")
                            Assert.True(program.WaitForExit(30000))
                            Assert.Equal(0, program.ExitCode)
                        Finally
                            If Not program.HasExited Then program.Kill()
                        End Try
                    End Using
                    WaitFor(p, "をアンロードしました。")
                Next
                p.StandardInput.WriteLine("list")
                WaitFor(p, "アクティブなセッションの数は 0 です。")
                p.StandardInput.WriteLine("exit")
                Assert.True(p.WaitForExit(30000))
            Finally
                If Not p.HasExited Then p.Kill()
                Directory.Delete(Path.GetDirectoryName(server), True)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub StartFailsWhenItsPortIsInUse()
        Dim url = FreeUrl()
        Dim server = CopyWithUrl(Path.GetDirectoryName(Exe), "CentralMain", url)
        Dim busy As New Net.Sockets.TcpListener(Net.IPAddress.Any, New Uri(url).Port)
        busy.Start()
        Try
            Dim out = Run(Path.Combine(server, "CentralMain.exe"), "", "exit" & vbLf)
            Assert.DoesNotContain("で待ち受けます。", out)
            Assert.Contains("Exception", out)
        Finally
            busy.Stop()
            Directory.Delete(Path.GetDirectoryName(server), True)
        End Try
    End Sub
End Class
