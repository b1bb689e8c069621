Imports Xunit

Public Class ColorPauseTests
    Private ReadOnly Exe As String = ExePath("021_LansaTixCommand", "src", "bin", "Debug", "ColorPause.exe")

    <Fact>
    Public Sub PrintsMessageInColourWithoutWaiting()
        Dim out = Run(Exe, "/NW /C:1E ""hello world"" plain")
        ' 1E: blue background, bright yellow text; the saved colours come back at the end.
        Assert.Equal(Chr(27) & "[93;44mhello world" & vbLf & "plain" & vbLf & Chr(27) & "[0m", out)
    End Sub

    <Fact>
    Public Sub ReportsBadColourAndBadSwitch()
        Dim out = Run(Exe, "/NW /C:ZZ /X")
        Assert.Contains("カラー引数が解釈できませんでした。(/C:ZZ).", out)
        Assert.Contains("引数が正しくありません。(/X)", out)
    End Sub

    <Fact>
    Public Sub HelpStopsTheRun()
        Dim out = Run(Exe, "/? msg")
        Assert.Contains("ColorPause [/NW] [/C:XX]", out)
        Assert.DoesNotContain("msg", out)
    End Sub
End Class
