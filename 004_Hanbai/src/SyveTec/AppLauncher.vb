' Starts related executables and switches focus between them. Launch adds the suffix from GetSufix
' to the requested name and asks FB.GetProcesses whether that process already runs. If it does,
' the first match is brought to the front; if not, a new process is started, either from the
' ClickOnce manifest found through GetClickOnceUri or from the bare exe name. SwitchRunningProcess
' works the same way for this program's own name: it focuses another running copy and closes the
' current one. The suffix is worked out once and then cached in a shared field.
Imports System.Deployment.Application

Namespace SyveTec
Public Class AppLauncher
    Public Declare Function SetForegroundWindow Lib "USER32.DLL" Alias _
            "SetForegroundWindow" (ByVal hWnd As IntPtr) As Boolean

    ''' <summary>
    ''' Nothing means the suffix has not been worked out yet; after the first GetSufix call it holds
    ''' "Lcl", "JC" or "".
    ''' </summary>
    Private Shared __MySufix As String = Nothing

    ' 現在のアプリケーションを前面に表示する
    Public Shared Sub SwitchRunningProcess(ByVal FB As LansaTix.WorkFrame.FormBase)
        Dim MyPath As String = Application.ExecutablePath
        Dim AppName As String = IO.Path.GetFileNameWithoutExtension(MyPath)

        ' 現在稼働中のアプリケーション一覧を取得する

        Dim ProcessList() As Process = FB.GetProcesses(AppName)

        ' If only one process matches, it is taken to be this one, so there is no other copy to
        ' switch to.
        If ProcessList.Length = 1 Then
            Return
        End If

        ' 自分自身のプロセスを取得する

        Dim mProcess As Process = Process.GetCurrentProcess()
        Dim MyId As Integer = mProcess.Id

        ' 現在稼働中のアプリケーション一覧の中から
        ' 自分以外のプロセスを見つけたら
        ' そいつを前面に移動させて終了する

        For Each p As Process In ProcessList
            ' The first process with a different Id gets the focus and this instance then exits;
            ' the result of SetForegroundWindow is not checked.
            If MyId <> p.Id Then
                Dim handle As IntPtr = p.MainWindowHandle
                Dim ret As Boolean = SetForegroundWindow(handle)
                FB.EmergencyExit()
                Return
            End If
        Next
    End Sub

    Public Shared Function Launch(ByVal AppName As String, ByVal FB As LansaTix.WorkFrame.FormBase) As Process
        ' For example, if this program's exe is "MenuLcl.exe", then Launch("Uriage") looks for the
        ' process "UriageLcl" and starts "UriageLcl.exe".
        Dim ProcessName As String = AppName + AppLauncher.GetSufix()
        Dim mExe As String = ProcessName + ".exe"
        ' 稼働プロセスのチェック
        Dim ProcessList() As Process = FB.GetProcesses(ProcessName)

        If ProcessList.Length = 0 Then
            Dim LaunchMoniker As String
            ' A ClickOnce-installed program is started through its .application manifest rather
            ' than a local exe path.
            If ApplicationDeployment.IsNetworkDeployed Then
                LaunchMoniker = GetClickOnceUri(ProcessName)
            Else
                LaunchMoniker = mExe
            End If

            Try
                ' 起動処理
                Dim pr As Process = Process.Start(LaunchMoniker)
                Return pr
            Catch ex As Exception
                ' A failed start shows the error with the moniker and returns Nothing, so callers
                ' must handle a Nothing result.
                FB.MessageBoxShow(ex.Message + Environment.NewLine + LaunchMoniker, "アプリケーション起動失敗")
                Return Nothing
            End Try
        Else
            ' 稼働中アプリケーションは前面に移動される
            Dim handle As IntPtr = ProcessList(0).MainWindowHandle
            SetForegroundWindow(handle)
            Return ProcessList(0) ' 稼働中のプロセス情報
        End If
    End Function

    Private Shared Function GetClickOnceUri(ByVal AppName As String) As String
        ' アプリケーションの最新バージョンからURIを取得する
        Dim ud As Uri = ApplicationDeployment.CurrentDeployment.UpdateLocation
        Dim BaseUri As String = ud.AbsoluteUri
        ' For example, an update location ending in ".../apps/Menu.application" is cut at the last
        ' slash, giving ".../apps/UriageLcl.application".
        Dim p As Integer = BaseUri.LastIndexOf("/")
        Dim Program As String
        If p < 0 Then
            Program = AppName
        Else
            Program = BaseUri.Substring(0, p) + "/" + AppName + ".application"
        End If

        Return Program
    End Function

    ' プロセス名末尾のサフィックスは毎回使用するので生成する。結果をキャッシュする。
    Public Shared Function GetSufix() As String
        If AppLauncher.__MySufix IsNot Nothing Then
            Return AppLauncher.__MySufix
        End If
        ' このアプリケーションの名前を取得する
        Dim MyPath As String = Application.ExecutablePath
        Dim AppName As String = IO.Path.GetFileNameWithoutExtension(MyPath)
        Dim UpperName As String = AppName.ToUpper
        ' The upper-cased name is checked for LCL first, so "menulcl" gives "Lcl"; the stored
        ' suffix always has fixed casing.
        If UpperName.EndsWith("LCL") Then
            AppLauncher.__MySufix = "Lcl"
        ElseIf UpperName.EndsWith("JC") Then
            AppLauncher.__MySufix = "JC"
        Else
            ' An empty suffix is cached as well, and because it is not Nothing, later calls return
            ' it without checking the name again.
            AppLauncher.__MySufix = ""
        End If
        Return AppLauncher.__MySufix
    End Function
End Class
End Namespace
