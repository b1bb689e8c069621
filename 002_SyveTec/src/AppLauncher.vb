' Starts or brings forward companion programs and makes sure only one copy of the current program
' runs. The process list comes from the form object cast to FormLocalOrOp, and SetForegroundWindow
' from user32 raises an existing window. Launch adds the same name suffix as the running program,
' so the variant that is started matches the current one. A program installed over the network is
' started through its deployment manifest, and any other program through its exe name.
Option Strict On
Option Explicit On 

Imports System.IO
Imports System.Deployment.Application
Imports System.Diagnostics

Public Class AppLauncher
    Public Declare Function SetForegroundWindow Lib "USER32.DLL" (ByVal hWnd As IntPtr) As Boolean
    Private Shared __MySufix As String = Nothing

    ''' <summary>
    ''' When another copy is found, its window is raised and this copy exits at once through
    ''' EmergencyExit. A list of exactly one process is taken to be this process.
    ''' </summary>
    Public Shared Sub SwitchRunningProcess(ByVal FB As LansaTix.WorkFrame.FormBase)
        '--- 先に起動されていたプロセスがある場合、そのウインドウをアクティブにする
        Dim ThisApp As String = Application.ExecutablePath
        Dim AppName As String = System.IO.Path.GetFileNameWithoutExtension(ThisApp)
        Dim myPsList As Process() = CType(FB, LansaTix.WorkFrame.FormLocalOrOp).GetProcesses(AppName)
        If myPsList.Length = 1 Then
            ' Its me! me is the first one!
            Exit Sub
        End If

        Dim me2 As Process = Process.GetCurrentProcess
        Dim myId As Integer = me2.Id
        For Each myPs As Process In myPsList
            If myId <> myPs.Id Then
                Dim hWnd As IntPtr = myPs.MainWindowHandle
                Dim rv As Boolean = SetForegroundWindow(hWnd)

                CType(FB, LansaTix.WorkFrame.FormLocalOrOp).EmergencyExit()
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' When the program is already running, no new process starts; the first match is raised and
    ''' returned. A failed start shows the error and the target, then returns Nothing.
    ''' </summary>
    Public Shared Function Launch(ByVal AppName As String, ByVal FB As LansaTix.WorkFrame.FormBase) As Process
        Dim myName As String = AppName & GetSufix()
        Dim ThisApp As String = myName & ".exe"

        '--- すでに起動されている場合、そのウインドウをアクティブにする
        Dim myPsList As Process() = CType(FB, LansaTix.WorkFrame.FormLocalOrOp).GetProcesses(myName)
        If myPsList.Length = 0 Then
            Dim WinFormName As String
            If System.Deployment.Application.ApplicationDeployment.IsNetworkDeployed Then
                WinFormName = GetClickOnceUri(myName)
            Else
                WinFormName = ThisApp
            End If
            Try
                Return Process.Start(WinFormName)
            Catch e As Exception
                FB.MessageBoxShow(e.Message & System.Environment.NewLine & WinFormName, "アプリケーション起動失敗")
                Return Nothing
            End Try
        Else
            Dim hWnd As IntPtr = myPsList(0).MainWindowHandle
            Dim rv As Boolean = SetForegroundWindow(hWnd)
            Return myPsList(0)
        End If
    End Function

    ''' <summary>
    ''' Replaces the last path segment of the deployment's update location with AppName plus
    ''' ".application", so the companion program is looked for in the same folder as this program's
    ''' manifest.
    ''' </summary>
    Private Shared Function GetClickOnceUri(ByVal AppName As String) As String
        Dim uri As System.Uri = ApplicationDeployment.CurrentDeployment.UpdateLocation
        Dim path As String = uri.AbsoluteUri
        Dim idx As Integer = path.LastIndexOf("/")
        If idx < 0 Then
            Return AppName
        Else
            Return path.Substring(0, idx) & "/" & AppName & ".application"
        End If
    End Function

    ''' <summary>
    ''' The result is worked out once and cached. The check ignores case, and "LCL" is tested before
    ''' "JC", so a program named "SalesLcl" gives "Lcl" and a name with neither ending gives an
    ''' empty suffix.
    ''' </summary>
    Public Shared Function GetSufix() As String
        If __MySufix Is Nothing Then
            Dim ThisApp As String = Application.ExecutablePath
            Dim AppName As String = System.IO.Path.GetFileNameWithoutExtension(ThisApp)
            Dim UpperName As String = AppName.ToUpper
            If UpperName.EndsWith("LCL") Then
                __MySufix = "Lcl"
            ElseIf UpperName.EndsWith("JC") Then
                __MySufix = "JC"
            Else
                __MySufix = ""
            End If
        End If

        Return __MySufix
    End Function
End Class
