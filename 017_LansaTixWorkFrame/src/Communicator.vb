Imports System.IO
Imports System.Net

Public Class Communicator
    Private serverUrl As String, setCookieHeader As String, closed As Boolean
    Private sessionCookie As Net.Cookie
    Private proxy As Net.IWebProxy = Nothing
    Sub New(ByVal pm_ServerURL As String)
        serverUrl = pm_ServerURL : closed = False : sessionCookie = Nothing
        Return
    End Sub
    Public Function UpdownBytes(ByVal InData() As Byte) As Byte()
        UpdownBytes = PostBytes(InData)
        Return UpdownBytes
    End Function
    Sub SetProxy(ByVal pm_Proxy As Net.IWebProxy)
        proxy = pm_Proxy : Return
    End Sub
    Private Function PostBytes(ByVal pm_Data() As Byte) As Byte()
        Dim hwq As Net.HttpWebRequest, response As Net.WebResponse, hwp As Net.HttpWebResponse
        hwq = Net.WebRequest.Create(serverUrl)
        If (proxy IsNot Nothing) Then hwq.Proxy = proxy
        hwq.Timeout = 1800000000
        hwq.Method = "POST"
        hwq.CookieContainer = New Net.CookieContainer(5)
        If (sessionCookie IsNot Nothing) Then
            hwq.CookieContainer.Add(sessionCookie)
        End If
        Dim requestStream As Stream
        requestStream = hwq.GetRequestStream() : requestStream.Write(pm_Data, 0, pm_Data.Length) : requestStream.Close()
        response = hwq.GetResponse() : hwp = CType(response, Net.HttpWebResponse)
        If (hwp.StatusCode = Net.HttpStatusCode.OK) Then
            setCookieHeader = hwp.Headers("Set-Cookie")
            DOPL.斟("Set-Cookie:" & If(setCookieHeader Is Nothing, "(none)", "(received)"))
            Dim rs As Stream : rs = hwp.GetResponseStream()
            Dim buffer As New MemoryStream(CommConstants.BUFFER_LENGTH)
            Dim nextByte As Integer : nextByte = rs.ReadByte()
            While (nextByte >= 0) : buffer.WriteByte(nextByte) : nextByte = rs.ReadByte() : End While
            Dim cs As Net.CookieCollection = hwp.Cookies
            Dim index As Integer
            For index = 0 To cs.Count - 1
                Dim cookieName As String = cs.Item(index).Name
                If (String.Compare(cookieName, "JSESSIONID", True) = 0) Then
                    sessionCookie = cs.Item(index) : Exit For
                End If
            Next
            rs.Close() : PostBytes = buffer.ToArray()
        Else
            PostBytes = Nothing
        End If : Return PostBytes
    End Function
End Class
