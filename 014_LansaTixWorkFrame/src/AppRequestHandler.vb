#If TargetFramework <> "2.0" Then
#End If
Imports System.IO
Imports System.Web

''' アプリケーション内蔵のＷｅｂサーバに固有のＨＴＴＰリクエストハンドラ
'''
''' @version $Name$ $Revision$ $Date$
Public Class AppRequestHandler
    Implements IHttpHandler, IAppEventHandler, ICommHandler

    ''' <summary>
    ''' Initialized once per AppDomain from the singleton, so every handler instance, subclasses
    ''' included, works on the same session table.
    ''' </summary>
    Public Shared sharedCommunicator As WebServerCommunicator = WebServerCommunicator.GetInstance()

    Public ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return (True)
        End Get
    End Property

    Public Overridable Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Try
            Dim tmpstream As Stream = context.Request.InputStream
            ' The body length is cast to Integer; a body too large for that throws
            ' OverflowException, which the catch below turns into status 500.
            Dim cntLength As Integer = CType(tmpstream.Length, Integer)
            Dim bfBytes(cntLength - 1) As Byte

            Dim cnt As Integer = 0
            ' Read may return fewer bytes than asked, so the loop repeats until the buffer is full
            ' or the stream ends. On an early end the tail stays zero.
            Do While cnt < cntLength
                Dim n As Integer = context.Request.InputStream.Read(bfBytes, cnt, cntLength - cnt)
                If n <= 0 Then Exit Do
                cnt += n
            Loop

            Dim afBytes() As Byte = sharedCommunicator.UpDownBytes(bfBytes)

            ' UpDownBytes returns Nothing for sessions that are gone or counting down;
            ' afBytes.Length then throws, and the request ends with status 500.
            context.Response.OutputStream.Write(afBytes, 0, afBytes.Length)

        Catch e As Exception
            Console.WriteLine(e.ToString())
            context.Response.StatusCode = 500
        End Try
    End Sub

    Public Overridable Sub AppEventOccured(ByVal pm_eventSender As Object, ByVal pm_args As Object) Implements IAppEventHandler.AppEventOccured
        ' 継承するクラス側でオーバーライドする
    End Sub

    ''' <summary>
    ''' The communicator's Notify methods call these ICommHandler callbacks while holding the lock
    ''' on its handler list. They are empty here, so subclasses override only the ones they need.
    ''' </summary>
    Public Overridable Sub AssemblyLoaded(ByVal loadedAssemblyName As String) Implements ICommHandler.AssemblyLoaded
    End Sub

    Public Overridable Sub AssemblyUnloaded(ByVal unloadedAssemblyName As String) Implements ICommHandler.AssemblyUnloaded
    End Sub

    Public Overridable Sub ExceptionOccured(ByVal sessionId As Integer, ByVal ex As System.Exception) Implements ICommHandler.ExceptionOccured
    End Sub

    Public Overridable Sub FormBaseCreated(ByVal sessionId As Integer) Implements ICommHandler.FormBaseCreated
    End Sub

    Public Overridable Sub FormBaseDestroyed(ByVal sessionId As Integer, ByVal fBName As String) Implements ICommHandler.FormBaseDestroyed
    End Sub

End Class    ' End of class AppRequestHandler
