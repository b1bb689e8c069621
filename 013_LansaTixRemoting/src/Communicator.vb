Imports System.Reflection
Imports System.IO
Imports System.Text
Imports LansaTix.WorkFrame
Imports LansaTix.Remoting.CommConstants


Public Class Communicator
    Inherits MarshalByRefObject

    ''' <summary>
    ''' The arrays below are declared with this upper bound, so each holds 1000 slots, indexes 0 to
    ''' 999, and the slot index is the session id handed to callers.
    ''' </summary>
    Private Const SessionNoMax As Integer = 999 'ASP.NET と同等の999個まで

    'Assembly を一時キャッシュ
    Private assembliesArray(SessionNoMax) As Assembly
    'FormBase[] is the player of the session-state
    Private fBsArray(SessionNoMax) As FormBase
    ''' <summary>
    ''' Full class name of the instance in each slot, kept only for log lines; it is set only after
    ''' a load fully succeeds and reset to empty whenever the slot is cleared.
    ''' </summary>
    Private ClassNamesArray(SessionNoMax) As String
    ''' <summary>
    ''' Per-slot disposal countdown: 0 means live or free, a value of 3 or more is counted down by
    ''' Sweep, 2 means Sweep stops the instance's thread next, 1 means Sweep clears the slot next,
    ''' and -1 marks a slot just emptied by an Unload request, which Sweep leaves alone.
    ''' </summary>
    Private SweepCountsArray(SessionNoMax) As Integer
    ''' <summary>
    ''' Chooses the wire format for every read and write: True uses the big-endian Serializer with
    ''' Shift-JIS strings, False uses BinaryReader/BinaryWriter's own little-endian format.
    ''' </summary>
    Private RunOptionJavaDotNetFormatter As Boolean
    ''' <summary>
    ''' Number of occupied slots; it is raised only by a successful load and lowered by Sweep or
    ''' Unload.
    ''' </summary>
    Private ActiveCount As Integer
    ''' <summary>
    ''' Highest slot index a load may use, so the capacity is ActiveNoMax + 1; it stays 0, giving
    ''' one slot, until SetActiveMax is called.
    ''' </summary>
    Private ActiveNoMax As Integer

    Public Sub New()
        MyBase.New()
        ' Runs over all 1000 slots whatever ActiveNoMax is, so every slot starts free with a zero
        ' countdown.
        For i As Integer = 0 To SessionNoMax
            assembliesArray(i) = Nothing
            fBsArray(i) = Nothing
            ClassNamesArray(i) = String.Empty
            SweepCountsArray(i) = 0
        Next

        ActiveCount = 0
        Console.WriteLine("Communicator starts up. My Id: " & Me.GetHashCode().ToString)
    End Sub

    ' ライフタイムサービスを無効化 (MyBase.InitializeLifetimeService で戻り値 ILease を返すため)
    Public Overrides Function InitializeLifetimeService() As Object
        ' A Nothing lease tells .NET Remoting never to expire this object, so the session arrays
        ' stay alive for as long as the hosting process runs.
        Return Nothing
    End Function

    'Remove By ID
    Public Sub DisposeInstance(ByVal pm_Id As Integer)

        ' Disposal is only scheduled here; Sweep performs it later. A countdown that is already
        ' positive is left alone, so a repeated call does not restart it. Example: a live slot
        ' gets 5, and after five Sweep calls it goes 4, 3, 2, then its thread is killed (1), then
        ' it is cleared (0).
        If Not fBsArray(pm_Id) Is Nothing Then
            'cleaning up for the next Request (maybe Load)
            If SweepCountsArray(pm_Id) = 0 Then
                SweepCountsArray(pm_Id) = 5
            ElseIf SweepCountsArray(pm_Id) < 0 Then
                SweepCountsArray(pm_Id) = 10
            End If
        End If
    End Sub

    Public Function IsActive(ByVal pm_Id As Integer) As Boolean
        ' Still True while disposal is pending, because the instance stays in its slot until Sweep
        ' reaches the count-1 step.
        Return Not fBsArray(pm_Id) Is Nothing
    End Function

    Public Function GetActiveCount() As Integer
        Return ActiveCount
    End Function

    Public Sub SetActiveMax(ByVal pm_ActiveNoMax As Integer)
        ' Only the upper end is clamped; the load search then covers slots 0 to the stored value.
        If pm_ActiveNoMax > SessionNoMax Then
            ActiveNoMax = SessionNoMax
        Else
            ActiveNoMax = pm_ActiveNoMax
        End If
    End Sub

    Public Sub Sweep()
        Dim dllName As String
        ' This shares one lock with the slot search in the Load request, so a slot cannot be freed
        ' and claimed at the same moment.
        SyncLock fBsArray
            For i As Integer = 0 To SessionNoMax
                If SweepCountsArray(i) >= 3 Then
                    SweepCountsArray(i) -= 1
                ElseIf SweepCountsArray(i) = 2 Then
                    ' The thread is stopped one Sweep pass before the references are dropped.
                    CType(fBsArray(i), FormCentral).KillThread()
                    SweepCountsArray(i) = 1
                ElseIf SweepCountsArray(i) = 1 Then
                    fBsArray(i) = Nothing
                    Console.WriteLine(i & ": クラス """ & ClassNamesArray(i) & """ のインスタンスを破棄します。")
                    ClassNamesArray(i) = String.Empty
                    ' The name is read before the slot is cleared, and the slot is cleared before
                    ' UnLoadAssembly runs, so that its scan only finds other sessions that still
                    ' use the same assembly.
                    dllName = assembliesArray(i).GetName().Name
                    assembliesArray(i) = Nothing
                    UnLoadAssembly(dllName)
                    ActiveCount -= 1
                    SweepCountsArray(i) = 0
                End If
            Next
        End SyncLock
    End Sub

    Public Sub SetJavaDotNet(ByVal pm_JavaDotNet As Boolean)

        RunOptionJavaDotNetFormatter = pm_JavaDotNet
    End Sub

    Public Function UpDownBytes(ByVal upBytes As Byte()) As Byte()
        'deserialize
        Dim requestCode As Byte
        Dim sessionId As Integer
        Dim pm_upStream As New MemoryStream(upBytes)
        Dim pm_upReader As New BinaryReader(pm_upStream)

        If RunOptionJavaDotNetFormatter Then
            ' The first byte of every request is its code; what follows depends on that code.
            requestCode = Serializer.readByte(pm_upReader)
        Else
            requestCode = pm_upReader.ReadByte()
        End If

        Select Case requestCode
            Case REQUEST_Load
                Dim assemblyFound As Boolean
                Dim loadErrorMessage As String

                loadErrorMessage = String.Empty
                assemblyFound = False
                SyncLock fBsArray
                    ' Takes the lowest free slot in 0..ActiveNoMax. When the search succeeds,
                    ' sessionId keeps that index after Exit For and becomes the new session's id.
                    For sessionId = 0 To ActiveNoMax
                        If fBsArray(sessionId) Is Nothing Then
                            assemblyFound = True
                            ' LoadFormBase reads the assembly and class names from the same
                            ' stream, so the reader has moved past them when the begin request
                            ' below is forwarded.
                            loadErrorMessage = LoadFormBase(sessionId, requestCode, pm_upStream, pm_upReader)
                            If loadErrorMessage Is Nothing OrElse loadErrorMessage.Length = 0 Then
                                ActiveCount += 1
                            End If
                            Exit For
                        End If
                    Next
                End SyncLock
                ' With ActiveNoMax = 9 and all ten slots taken, the message reports a limit of 10.
                If Not assemblyFound Then
                    loadErrorMessage = "最大同時アクティブ数 " & ActiveNoMax + 1 & " を超えることになるので､ これを起動することができません。"
                End If
                If assemblyFound Then
                    If loadErrorMessage Is Nothing OrElse loadErrorMessage.Length = 0 Then
                        ' On success, the rest of the upload is passed on as a begin request
                        ' together with the new session id, and that reply is returned unchanged.
                        Return CType(fBsArray(sessionId), FormCentral).request(REQUEST_BeginPrgALcl, pm_upStream, sessionId)
                    End If
                End If

                ' The error reply is the error response code followed by the message, written in
                ' whichever format the client uses.
                Dim downStream As New MemoryStream(BUFFER_InitialSize)
                Dim downWriter As New BinaryWriter(downStream)
                If RunOptionJavaDotNetFormatter Then
                    Serializer.write(downWriter, SERVER_ErrorResponse)
                    Serializer.write(downWriter, "起動時のエラー: " & loadErrorMessage)
                Else
                    downWriter.Write(SERVER_ErrorResponse)
                    downWriter.Write("起動時のエラー: " & loadErrorMessage)
                End If
                ' A failed load may have left an assembly or instance in the chosen slot, so the
                ' slot is reset to free here. ActiveCount was not raised for it.
                If assemblyFound Then
                    ClassNamesArray(sessionId) = String.Empty
                    fBsArray(sessionId) = Nothing
                    SweepCountsArray(sessionId) = 0
                    If Not assembliesArray(sessionId) Is Nothing Then
                        Dim dllName As String
                        dllName = assembliesArray(sessionId).GetName().Name
                        assembliesArray(sessionId) = Nothing
                        UnLoadAssembly(dllName)
                    End If
                End If
                downWriter.Close()
                Return downStream.ToArray
            Case REQUEST_Unload
                If RunOptionJavaDotNetFormatter Then
                    sessionId = Serializer.readInteger(pm_upReader)
                Else
                    sessionId = pm_upReader.ReadInt32()
                End If
                ' A session whose disposal is scheduled but whose thread has not yet been stopped
                ' can still be unloaded directly. Setting the countdown to -1 keeps Sweep from
                ' acting on the emptied slot.
                If SweepCountsArray(sessionId) >= 3 Then
                    Dim rtrnByte() As Byte

                    rtrnByte = CType(fBsArray(sessionId), FormCentral).request(requestCode, pm_upStream)

                    Console.WriteLine(sessionId & ": クラス """ & ClassNamesArray(sessionId) & """ のインスタンスを破棄します。")
                    ClassNamesArray(sessionId) = String.Empty
                    fBsArray(sessionId) = Nothing
                    SweepCountsArray(sessionId) = -1
                    Dim dllName As String
                    dllName = assembliesArray(sessionId).GetName().Name
                    assembliesArray(sessionId) = Nothing
                    UnLoadAssembly(dllName)
                    SyncLock fBsArray
                        ActiveCount -= 1
                    End SyncLock
                    Return rtrnByte
                ElseIf SweepCountsArray(sessionId) >= 1 OrElse fBsArray(sessionId) Is Nothing Then
                    Return Nothing
                Else
                    Dim rtrnByte() As Byte

                    rtrnByte = CType(fBsArray(sessionId), FormCentral).request(requestCode, pm_upStream)

                    Console.WriteLine(sessionId & ": クラス """ & ClassNamesArray(sessionId) & """ のインスタンスを破棄します。")
                    ClassNamesArray(sessionId) = String.Empty
                    fBsArray(sessionId) = Nothing
                    SweepCountsArray(sessionId) = -1
                    Dim dllName As String
                    dllName = assembliesArray(sessionId).GetName().Name
                    assembliesArray(sessionId) = Nothing
                    UnLoadAssembly(dllName)
                    SyncLock fBsArray
                        ActiveCount -= 1
                    End SyncLock
                    Return rtrnByte
                End If

            Case Else

                If RunOptionJavaDotNetFormatter Then
                    sessionId = Serializer.readInteger(pm_upReader)
                Else
                    sessionId = pm_upReader.ReadInt32()
                End If
                ' Requests for a session that is being swept out or is empty return Nothing; only
                ' a live slot with a zero or negative countdown gets its request forwarded.
                If SweepCountsArray(sessionId) > 0 OrElse fBsArray(sessionId) Is Nothing Then
                    Return Nothing
                End If
                Dim rtrnByte() As Byte

                rtrnByte = CType(fBsArray(sessionId), FormCentral).request(requestCode, pm_upStream)

                Return rtrnByte
        End Select
    End Function

    Private Function LoadFormBase(ByVal pm_SessionId As Integer, ByVal pm_RequestCode As Byte, ByVal pm_upStream As MemoryStream, ByVal pm_upReader As BinaryReader) As String
        Dim loadError As String
        Dim assemblyName As String
        Dim classFullName As String

        'extract 2 params
        Try
            ' The assembly name must come first and the class full name second in both wire
            ' formats.
            If RunOptionJavaDotNetFormatter Then
                assemblyName = Serializer.readString(pm_upReader)
                classFullName = Serializer.readString(pm_upReader)
            Else
                assemblyName = pm_upReader.ReadString()
                classFullName = pm_upReader.ReadString()
            End If
        Catch ex As Exception
            ' A read failure (for example, a stream that ends early) is returned as a message. The
            ' slot is still untouched at this point.
            loadError = "セントラル側で検出した例外: " & ex.GetBaseException().Message
            Return loadError
        End Try

        Try
            ' The result is stored in the slot before it is checked, so the caller's cleanup can
            ' see it if a later step fails.
            assembliesArray(pm_SessionId) = LoadAssembly(assemblyName)
            If assembliesArray(pm_SessionId) Is Nothing Then
                loadError = "アセンブリ """ & assemblyName & """ をロードできませんでした。"
                Return loadError
            End If
            Dim formType As Type = assembliesArray(pm_SessionId).GetType(classFullName)
            ' The type is checked before CreateInstance, so a class name that does not resolve, or
            ' a class that is not a FormBase, is rejected without running any constructor.
            If formType Is Nothing OrElse Not GetType(FormBase).IsAssignableFrom(formType) Then
                loadError = "クラス """ & classFullName & """ のインスタンスを作成できませんでした。"
                Return loadError
            End If
            fBsArray(pm_SessionId) = CType(assembliesArray(pm_SessionId).CreateInstance(classFullName), FormBase)
            If fBsArray(pm_SessionId) Is Nothing Then
                loadError = "クラス """ & classFullName & """ のインスタンスを作成できませんでした。"
                Return loadError
            End If
            ' The countdown is reset to zero as soon as the instance exists, so Sweep does not
            ' treat the new session as pending disposal.
            SweepCountsArray(pm_SessionId) = 0

            ' VerifyAndInitialize reads further from the upload stream. A non-empty string means
            ' it failed, and the caller then discards the instance.
            loadError = CType(fBsArray(pm_SessionId), FormCentral).VerifyAndInitialize(pm_upStream)
            If Not loadError Is Nothing AndAlso loadError.Length <> 0 Then
                Return loadError
            End If

            ClassNamesArray(pm_SessionId) = classFullName
            CType(fBsArray(pm_SessionId), FormCentral).InformAssembly(assembliesArray(pm_SessionId))

            Console.WriteLine(pm_SessionId & ": クラス """ & classFullName & """ のインスタンスを作成しました。")
            ' An empty string means success. The caller accepts either Nothing or an empty string
            ' as success.
            loadError = String.Empty
            Return loadError

        Catch ex As Exception
            Console.WriteLine(pm_SessionId & ": 例外が発生しました。詳細: " & ex.GetBaseException().Message)
            loadError = ex.GetBaseException().Message
            Return loadError
        End Try
    End Function

    Private Function LoadAssembly(pm_AssemblyName As String) As Assembly
        Dim Id As Integer

        For Id = 0 To ActiveNoMax
            ' Assemblies are matched by simple name, ignoring case, against slots 0..ActiveNoMax,
            ' so sessions using the same assembly share one Assembly object instead of loading it
            ' again.
            If Not assembliesArray(Id) Is Nothing AndAlso assembliesArray(Id).GetName().Name.ToLower = pm_AssemblyName.ToLower Then
                Return assembliesArray(Id)
            End If
        Next
        Dim loadedAsm As System.Reflection.Assembly = System.Reflection.Assembly.Load(pm_AssemblyName)
        Console.WriteLine("アセンブリ """ & pm_AssemblyName & """ をロードしました (" & loadedAsm.Location & ")。")

        Return loadedAsm
    End Function

    Private Sub UnLoadAssembly(pm_AssemblyName As String)
        Dim Id As Integer

        For Id = 0 To ActiveNoMax
            ' This returns silently while any slot still refers to an assembly of that name.
            ' Otherwise it only writes the log line and leaves the assembly itself as it is.
            If Not assembliesArray(Id) Is Nothing AndAlso assembliesArray(Id).GetName().Name.ToLower = pm_AssemblyName.ToLower Then
                Return
            End If
        Next
        Console.WriteLine("アセンブリ """ & pm_AssemblyName & """ をアンロードします。")

    End Sub

End Class

Friend Class Serializer
    ''' <summary>
    ''' All multi-byte values are written and read most significant byte first, the reverse of
    ''' BinaryWriter's own order.
    ''' </summary>
    Private Const MASK_OneByte As Byte = 255
    Friend Shared ReadOnly ShiftJisEncoding As System.Text.Encoding = Encoding.GetEncoding(932)

    Friend Shared Sub write(ByVal pm_writer As BinaryWriter, ByVal pm_data As Byte)
        pm_writer.Write(pm_data)
    End Sub
    Friend Shared Sub write(ByVal pm_writer As BinaryWriter, ByVal pm_data As Short)
        ' Example: 0x1234 is written as 0x12 then 0x34.
        pm_writer.Write(CByte((pm_data >> 8) And MASK_OneByte))
        pm_writer.Write(CByte(pm_data And MASK_OneByte))
    End Sub
    Friend Shared Sub write(ByVal pm_writer As BinaryWriter, ByVal pm_data As Integer)
        ' Shifts of 24, 16, 8 and 0 bits, so 258 is written as 00 00 01 02.
        For i As Integer = 3 To 0 Step -1
            pm_writer.Write(CByte((pm_data >> (i * 8)) And MASK_OneByte))
        Next i
    End Sub
    Friend Shared Sub write(ByVal pm_writer As BinaryWriter, ByVal pm_data As Long)
        For i As Integer = 7 To 0 Step -1
            pm_writer.Write(CByte((pm_data >> (i * 8)) And MASK_OneByte))
        Next i
    End Sub
    Friend Shared Sub write(ByVal pm_writer As BinaryWriter, ByVal pm_data As String)
        ' Nothing and the empty string both become a zero length, so readString returns
        ' String.Empty for either.
        If pm_data Is Nothing OrElse pm_data.Length = 0 Then
            pm_writer.Write(CByte(0))
            pm_writer.Write(CByte(0))
            Return
        End If
        ' The length prefix counts Shift-JIS bytes, not characters. A string over 65535 bytes
        ' throws before anything is written, so no partial value reaches the stream.
        Dim bytesLength As Integer = ShiftJisEncoding.GetByteCount(pm_data)
        If bytesLength > 65535 Then
            Throw New IOException("文字列のバイト数が制限値(65535)を超えています。")
        End If
        Dim bytesArray() As Byte = ShiftJisEncoding.GetBytes(pm_data)
        pm_writer.Write(CByte((bytesLength >> 8) And MASK_OneByte))
        pm_writer.Write(CByte(bytesLength And MASK_OneByte))
        ' Example: "AB" is written as 00 02 41 42.
        pm_writer.Write(bytesArray)
    End Sub


    Friend Shared Function readByte(pm_reader As BinaryReader) As Byte
        Return pm_reader.ReadByte
    End Function
    Friend Shared Function readShort(pm_reader As BinaryReader) As Short
        Dim k As Integer
        Dim bytesValue As Integer
        bytesValue = 0
        For k = 0 To 1
            If (k > 0) Then
                bytesValue <<= 8
            End If
            bytesValue = bytesValue Or pm_reader.ReadByte()
        Next
        ' The two bytes give a value from 0 to 65535, which is folded back into the signed range:
        ' FF FE gives 65534, and 65534 - 65536 = -2.
        If bytesValue >= 32768 Then
            Return CType(bytesValue - 65536, Short)
        Else
            Return CType(bytesValue, Short)
        End If

    End Function
    Friend Shared Function readInteger(pm_reader As BinaryReader) As Integer
        Dim k As Integer
        Dim bytesValue As Integer
        bytesValue = 0
        For k = 0 To 3
            If (k > 0) Then
                bytesValue <<= 8
            End If
            ' VB's << on Integer does not check for overflow, so the fourth byte's top bit ends up
            ' in the sign bit: FF FF FF FE reads back as -2 with no extra step.
            bytesValue = bytesValue Or pm_reader.ReadByte()
        Next
        Return bytesValue
    End Function
    Friend Shared Function readLong(pm_reader As BinaryReader) As Long
        Dim k As Integer
        Dim bytesValue As Long
        bytesValue = 0
        For k = 0 To 7
            If (k > 0) Then
                bytesValue <<= 8
            End If
            ' The same method with eight bytes into a Long, so the first byte read supplies the
            ' sign.
            bytesValue = bytesValue Or pm_reader.ReadByte()
        Next

        Return bytesValue
    End Function
    Friend Shared Function readString(pm_reader As BinaryReader) As String
        Dim defaultValue As String
        Dim bytesLength As Integer
        Dim first As Integer = pm_reader.ReadByte()
        Dim second As Integer = pm_reader.ReadByte()
        ' << binds tighter than Or, so 01 00 gives 256.
        bytesLength = first << 8 Or second

        If (bytesLength = 0) Then
            'was not truncated but default value 
            '(this is cannot distinguish as cause 
            'it was an empty string or a sequence 
            'where the cause of the NULL)
            Return String.Empty
        End If
        ' BinaryReader.ReadBytes returns fewer bytes if the stream ends early, and that shorter
        ' array is decoded without raising an error.
        Dim bytesValue() As Byte = pm_reader.ReadBytes(bytesLength)
        defaultValue = ShiftJisEncoding.GetString(bytesValue)
        Return defaultValue
    End Function
End Class
