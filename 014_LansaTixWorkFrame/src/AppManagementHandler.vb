#If TargetFramework <> "2.0" Then
#End If
Imports System.Collections.Generic
Imports System.IO
Imports System.Web

''' アプリケーション内蔵のＷｅｂサーバに固有のＨＴＴＰリクエストハンドラ
'''
''' @version $Name$ $Revision$ $Date$
Public Class AppManagementHandler
    Implements IHttpHandler

    ''' <summary>
    ''' Returns True because the handler keeps no per-request fields; everything it uses is local,
    ''' so one instance can serve any number of requests.
    ''' </summary>
    Public ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return (True)
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim rstm As Stream
        Dim wstm As Stream

        ' The first request stores the process-wide singleton in application state under
        ' "Communicator", and later requests take it from there, so both paths yield the same
        ' object.
        Dim wacObj As Object = context.Application("Communicator")
        Dim wac As WebServerCommunicator
        If wacObj Is Nothing Then
            wac = WebServerCommunicator.GetInstance()
            context.Application.Set("Communicator", wac)
        Else
            wac = CType(wacObj, WebServerCommunicator)
        End If

        rstm = context.Request.InputStream

        Dim reader As New BinaryReader(rstm)
        ' The request body starts with one opcode byte: 1 lists sessions, and 2 is followed by an
        ' Int32 session id to schedule for disposal. An empty body makes ReadByte throw.
        Dim opecode As Byte = reader.ReadByte()

        Dim down() As Byte

        Select Case (opecode)
            '  起動していうセッションのリストを返す。
            Case 1
                down = ListInstance(wac)

                ' セッションが終わったので、インスタンス破棄状態にセットする。
            Case 2
                Dim sessionId As Integer = reader.ReadInt32()
                down = DisposeInstance(wac, sessionId)

            Case Else
                ' Unknown opcodes return before the output stream is touched, so the response body
                ' stays empty.
                Return
        End Select

        wstm = context.Response.OutputStream
        Dim writer As New BinaryWriter(wstm)
        ' The array is written raw, with no length prefix; for opcode 2 that is zero bytes.
        writer.Write(down)

    End Sub


    ' アクティブなセッションの一覧を返す。
    Private Function ListInstance(ByVal communicator As WebServerCommunicator) As Byte()
        Dim li_list As New List(Of Integer)
        Dim bs As MemoryStream
        Dim bw As BinaryWriter
        Dim li_sessionId As Integer
        Dim sm As FormBase
        Dim ls_asmName As String
        Dim ls_userName As String   ' @since 10.12.01

        ' Scans every slot and keeps each one that still holds a FormBase, including slots already
        ' counting down to disposal.
        For li_i As Integer = 0 To communicator.formBases.Length - 1
            If communicator.formBases(li_i) Is Nothing Then
                ' nop
            Else
                li_list.Add(li_i)
            End If
        Next

        bs = New MemoryStream
        bw = New BinaryWriter(bs)
        ' The layout is an Int32 count, then for each session an Int32 id and three
        ' length-prefixed strings: short type name, user name and an empty string. Example:
        ' sessions 0 and 3 give count 2 followed by two such records.
        bw.Write(li_list.Count)
        For Each li_sessionId In li_list
            sm = communicator.formBases(li_sessionId)
            ls_asmName = sm.GetType().Name
            ls_userName = communicator.userNames(li_sessionId)	' @since 10.12.01

            bw.Write(li_sessionId)
            bw.Write(ls_asmName)
            bw.Write(ls_userName)
            bw.Write("")
        Next
        Return (bs.ToArray())
    End Function


    ' セッションが終わったので、常駐していたインスタンスを消す。
    Private Function DisposeInstance(ByVal communicator As WebServerCommunicator, ByVal sessionId As Integer) As Byte()
        ' This only starts the countdown; the slot is cleared later by the communicator's
        ' one-second sweep timer.
        communicator.DisposeInstance(sessionId)
        Dim rt(-1) As Byte
        Return (rt)
    End Function

End Class
