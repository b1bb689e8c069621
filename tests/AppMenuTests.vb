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
                Dim window As String = Nothing
                ' xdotool's search matches names in ASCII only: the menu's window among the shown ones.
                Assert.True(SpinWait.SpinUntil(Function()
                                                   window = Xdotool("search --maxdepth 1 --onlyvisible --name .").Split(ChrW(10)).FirstOrDefault(
                                                       Function(w) w <> "" AndAlso Xdotool("getwindowname " & w) = "販売管理メニュー" & vbLf)
                                                   Return window IsNot Nothing
                                               End Function, 30000))
                Xdotool("mousemove --window " & window & " 144 166 click 1")
                Assert.True(SpinWait.SpinUntil(Function() Started(exe) IsNot Nothing, 10000))
            Finally
                Started(exe)?.Kill()
                shell.Kill()
                shell.WaitForExit()
            End Try
        End Using
    End Sub

    Private Shared Function Xdotool(args As String) As String
        Using p = Process.Start(New ProcessStartInfo("xdotool", args) With {
                .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True,
                .StandardOutputEncoding = Text.Encoding.UTF8})
            Return p.StandardOutput.ReadToEnd()
        End Using
    End Function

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
