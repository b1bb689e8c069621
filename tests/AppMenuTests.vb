Imports System.IO
Imports System.Threading
Imports Xunit

''' <summary>
''' The menu (004) as its users run it: a click on a program button starts that program's exe from
''' the current folder, named with the suffix of the menu's own exe name (SyveTec.AppLauncher). A
''' copy of ColorPause, which waits for Enter, stands in for the started program; xdotool clicks
''' under the tests' Xvfb.
''' </summary>
Public Class AppMenuTests
    Private ReadOnly MenuDir As String = ExePath("004_Hanbai", "src", "bin", "Debug")
    Private ReadOnly PauseDir As String = ExePath("021_LansaTixCommand", "src", "bin", "Debug")

    <Theory>
    <InlineData("AppMenuLcl", "UriageLcl")>
    <InlineData("MENUJC", "UriageJC")>
    <InlineData("AppMenu", "Uriage")>
    Public Sub UriageButtonStartsUriageWithTheMenusSuffix(menu As String, program As String)
        Dim dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "AppMenuTests", menu)).FullName
        For Each f In Directory.GetFiles(MenuDir)
            File.Copy(f, Path.Combine(dir, Path.GetFileName(f).Replace("AppMenuLcl", menu)), True)
        Next
        File.Copy(Path.Combine(PauseDir, "ColorPause.exe"), Path.Combine(dir, program & ".exe"), True)
        File.Copy(Path.Combine(PauseDir, "ColorPause.exe.config"), Path.Combine(dir, program & ".exe.config"), True)
        File.Copy(Path.Combine(PauseDir, "libkernel32stub.so"), Path.Combine(dir, "libkernel32stub.so"), True)
        Dim exe = Path.Combine(dir, program & ".exe")
        ' The started program shares the menu's standard input: held open, it keeps ColorPause waiting.
        Using shell = Process.Start(New ProcessStartInfo("mono", menu & ".exe") With {
                .WorkingDirectory = dir, .UseShellExecute = False, .RedirectStandardInput = True})
            Try
                ClickUriage()
                Assert.True(SpinWait.SpinUntil(Function() Started(exe) IsNot Nothing, 10000))
            Finally
                Started(exe)?.Kill()
                shell.Kill()
                shell.WaitForExit()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The menu and one CentralMain with only the menu's folder on its MONO_PATH, as the README starts
    ''' them (copies of both folders meet at a free port): 売上伝票入力 starts UriageLcl, whose central
    ''' half UriageCnt CentralMain loads from the menu's folder, and the slip's window is shown.
    ''' </summary>
    <Fact>
    Public Sub UriageButtonOpensTheSlipServedByCentralMainFromTheMenusFolder()
        Dim url = FreeUrl()
        Dim dir = CopyWithUrl(MenuDir, "Served", url)
        Dim central As New ProcessStartInfo("mono", "CentralMain.exe") With {
            .WorkingDirectory = CopyWithUrl(ExePath("020_My", "src", "bin", "Debug"), "Central", url),
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True,
            .StandardOutputEncoding = Text.Encoding.UTF8}
        central.EnvironmentVariables("MONO_PATH") = dir
        central.EnvironmentVariables("LANG") = "ja_JP.UTF-8"
        Dim exe = Path.Combine(dir, "UriageLcl.exe")
        Using server = Process.Start(central),
              shell = Process.Start(New ProcessStartInfo("mono", "AppMenuLcl.exe") With {
                .WorkingDirectory = dir, .UseShellExecute = False, .RedirectStandardInput = True})
            Try
                WaitFor(server, "で待ち受けます。")
                ClickUriage()
                WaitFor(server, "アセンブリ ""UriageCnt"" をロードしました。")
                WaitFor(server, "クラス ""UriageApp.UriageFormBase"" のインスタンスを作成しました。")
                ' The slip's window beside the menu, its program still running.
                Assert.True(SpinWait.SpinUntil(Function() Windows().Any(Function(w) Xdotool("getwindowname " & w) <> "販売管理メニュー" & vbLf), 10000))
                Assert.NotNull(Started(exe))
            Finally
                Started(exe)?.Kill()
                shell.Kill()
                server.Kill()
                shell.WaitForExit()
                server.WaitForExit()
            End Try
        End Using
    End Sub

    ''' <summary>Clicks 売上伝票入力 once the menu's window is shown.</summary>
    Private Shared Sub ClickUriage()
        Xdotool("mousemove --window " & ShownWindow("販売管理メニュー") & " 144 166 click 1")
    End Sub

    ''' <summary>The process running exe (mono names them all mono-sgen, but maps the exe it runs).</summary>
    Private Shared Function Started(exe As String) As Process
        For Each p In Process.GetProcesses()
            Try
                If File.ReadAllText("/proc/" & p.Id & "/cmdline").Contains(Path.GetFileName(exe)) AndAlso
                   File.ReadAllText("/proc/" & p.Id & "/maps").Contains(exe) Then Return p
            Catch ex As IOException
            End Try
        Next
        Return Nothing
    End Function
End Class
