#If TargetFramework <> "2.0" Then
Imports System.Configuration
#End If
Imports System.Collections.Generic
Imports System.IO
Imports System.Reflection
Imports System.Security.Principal
Imports System.Threading
Imports System.Timers
Imports System.Web

''' WebServerCommunicator
'''
''' @version $Name$ $Revision$ $Date$
Public Class WebServerCommunicator
    ' 同時アクティブ最大数
    Private Const MAX_INSTANCES As Integer = 9999

    ''' <summary>
    ''' Created eagerly when the type is first used. The constructor is Private, so GetInstance
    ''' always returns this one object and every handler shares its slot tables.
    ''' </summary>
    Private Shared sm_instance As New WebServerCommunicator()
    Public Shared Function GetInstance() As WebServerCommunicator

        Return sm_instance
    End Function


    ''' 各インスタンス毎の、ロード元となったアセンブリオブジェクトの配列
    Private loadedAssemblies(MAX_INSTANCES) As Assembly

    ''' 各インスタンス毎の、FormBase を継承したオブジェクトの配列
    Friend formBases(MAX_INSTANCES) As FormBase

    ''' 各インスタンス毎の、FormBase 継承クラス のクラス名を格納する文字列配列
    Friend formBaseClassNames(MAX_INSTANCES) As String

    ''' 各インスタンス毎の残寿命を保持する配列
    Private remainingLives(MAX_INSTANCES) As Integer

    ''' 各インスタンス毎の FormBase にセットされているユーザ情報を保持する配列
    ''' @since 10.12.01
    Friend userNames(MAX_INSTANCES) As String

    ''' インスタンスの残寿命を減じていくためのタイマオブジェクト
    Private sweepTimer As System.Timers.Timer

    ''' 死んでいる FormBase オブジェクトを掃除するためのタイマオブジェクト
    Private watchAliveTimer As System.Timers.Timer

    ''' 生存監視タイマー間隔: 分　0: 停止中
    Private watchAliveMinutes As Integer

    ''' 現在アクティブになっているインスタンス数
    Private activeCount As Integer

    ''' 同時アクティブ最大数
    Private activeMax As Integer

    ''' Web サーバプログラムのバージョン情報。
    ''' FHTTPServer.aspx をリクエストされた初期状態のリクエストイベントで設定される。
    '''
    ''' @version 10.27.01
    Private serverVersion As String = Nothing

    ''' <summary>
    ''' Receives the Notify callbacks and also serves as their lock object; the slot arrays are
    ''' guarded by locking formBases instead.
    ''' </summary>
    Private callBackHandlers As New List(Of ICommHandler)

    ''' <summary>
    ''' While True, start requests are refused with an error response, and existing sessions keep
    ''' working.
    ''' </summary>
    Private rejectMode As Boolean = False
    ''' <summary>
    ''' Gates only the watch-alive timer: when False its ticks do nothing, but the timer keeps
    ''' running.
    ''' </summary>
    Private autoKillMode As Boolean = True

    Private Sub New()
        Dim li_i As Integer

        ' All per-session arrays share one index, the session id, which is the slot number from 0
        ' to MAX_INSTANCES, giving 10000 slots. Class names start as String.Empty rather than
        ' Nothing.
        For li_i = 0 To MAX_INSTANCES
            loadedAssemblies(li_i) = Nothing
            formBases(li_i) = Nothing
            formBaseClassNames(li_i) = String.Empty
            remainingLives(li_i) = 0
            userNames(li_i) = Nothing   ' @since 10.12.01
            HttpClientHostsArray(li_i) = Nothing   ' @since 10.22.16
        Next

        activeCount = 0

        ' activeMax is the highest slot index that start requests may use, so it is the configured
        ' count minus one: MaxSessions "50" gives 49, which means slots 0 to 49. If DOPL.誦 throws,
        ' all slots up to MAX_INSTANCES are allowed.
        Dim ls_MaxSvc As String = ConfigurationManager.AppSettings("MaxSessions")
        Try
            Dim li_MaxSvc As Integer = DOPL.誦(ls_MaxSvc)
            activeMax = li_MaxSvc - 1
        Catch ex As Exception
            activeMax = MAX_INSTANCES
        End Try

        ' Ticks every 1000 ms on a thread-pool thread, so the countdown values in remainingLives
        ' are roughly seconds, and Sweep runs concurrently with requests.
        sweepTimer = New System.Timers.Timer(CType(1000, Double))
        AddHandler sweepTimer.Elapsed, New ElapsedEventHandler(AddressOf OnSweepTimerElapsed)

        sweepTimer.Start()

        ' @since 10.12.03
        Dim ls_TimerMinute As String = ConfigurationManager.AppSettings("WatchAliveInterval")
        Dim li_TimerMinute As Integer = -1

        ' The configured value is used only when present and when DOPL.纜 returns True; otherwise
        ' the watch-alive timer stays stopped with interval 0.
        If ls_TimerMinute IsNot Nothing AndAlso DOPL.纜(ls_TimerMinute) Then
            ' ユーザ指定値を優先して採用する
            li_TimerMinute = DOPL.誦(ls_TimerMinute)

            SetWatchAliveInterval(li_TimerMinute)
        Else
            ' デフォルト値の設定
            li_TimerMinute = -1

            SetWatchAliveInterval(0)
        End If
    End Sub

    ''' 指定されたインスタンスを破棄すべき状態にセットする
    Public Sub DisposeInstance(ByVal pm_Id As Integer)
        ' Empty slots are ignored. A live slot (0) gets 5 and a negative value gets 10, and Sweep
        ' then counts down by one per tick. Example from 5: 4, 3, 2, then the thread is killed
        ' (1), then the slot is cleared (0), about five seconds in all. A positive value means a
        ' countdown is already running, and it is left alone.
        If formBases(pm_Id) Is Nothing Then
            ' Nothing であれば何もしないで OK
        Else
            If remainingLives(pm_Id) = 0 Then
                ' was: 2
                remainingLives(pm_Id) = 5
                ' give the DISCONNECT operation a chance by this magic number
            ElseIf remainingLives(pm_Id) < 0 Then
                ' was: 1
                remainingLives(pm_Id) = 10
                ' give the DISCONNECT operation a chance by this magic number
            Else
                ' 0 より大きい値が入っていた場合は何もしない。
            End If
        End If
    End Sub


    ''' 指定されたインスタンスがアクティブであるかを返す
    '''
    ''' @return アクティブであればＴｒｕｅ，アクティブでなければＦａｌｓｅ。
    Public Function IsActive(ByVal pm_Id As Integer) As Boolean
        ' Checks only for a FormBase, so a slot still counting down to disposal reports True.
        Return Not (formBases(pm_Id) Is Nothing)
    End Function

    ''' 現在のアクティブ数を返す。
    '''
    ''' @return アクティブ数
    Public Function GetActiveCount() As Integer
        Return activeCount
    End Function


    ''' 最大アクティブ数をセットする:
    ''' （現在のアクティブ数がこの値を超えている場合，リクエストにエラーが返される）
    '''
    ''' @param pm_ActiveNoMax 同時アクティブ最大数
    Public Sub SetActiveMax(ByVal pm_ActiveNoMax As Integer)
        ' Values above MAX_INSTANCES allow every slot; any other value becomes the highest index,
        ' one less than the count. Example: 100 gives activeMax 99 (slots 0 to 99), while 20000
        ' gives 9999 and an error notification.
        If pm_ActiveNoMax > MAX_INSTANCES Then
            activeMax = MAX_INSTANCES

            ReportError(-1, "最大アクティブ数の指定が許容範囲を超えています。最大アクティブ数は {0} に設定されました。", MAX_INSTANCES)
        Else
            activeMax = pm_ActiveNoMax - 1
        End If
    End Sub


    ''' インスタンステーブル内の死んだインスタンスを掃除する。
    Public Sub Sweep()
        ' Each slot is in one of these states: 0 means live or free, 3 and above means counting
        ' down, 2 means the worker thread is killed next, 1 means the slot is detached next, and
        ' negative means terminated and left alone here. Holding the formBases lock keeps start
        ' requests from taking a slot while it is half cleared.
        SyncLock formBases
            For li_i As Integer = 0 To MAX_INSTANCES
                If remainingLives(li_i) >= 3 Then
                    '-- ここは生きている場所
                    remainingLives(li_i) -= 1
                ElseIf remainingLives(li_i) = 2 Then
                    '-- ここが DISCONNECT にした場所
                    formBases(li_i).KillThread()
                    remainingLives(li_i) = 1
                ElseIf remainingLives(li_i) = 1 Then
                    '-- ここがスレッドを KILL して，デタッチした場所
                    formBases(li_i) = Nothing
                    ' Handlers are told before the class name is wiped, so they still receive it.
                    NotifyFormBaseDestroyed(li_i, formBaseClassNames(li_i))
                    formBaseClassNames(li_i) = String.Empty
                    userNames(li_i) = Nothing  ' @since 10.12.01
                    ' The name is read before the slot is cleared, and the slot is cleared before
                    ' ReleaseAssembly runs, because ReleaseAssembly reports an unload only when no
                    ' other slot still holds an assembly of that name.
                    Dim asmName As String = loadedAssemblies(li_i).GetName().Name
                    loadedAssemblies(li_i) = Nothing
                    ReleaseAssembly(asmName)
                    ' Each teardown path, this one and the two in the terminate case, decrements
                    ' once, and the start path increments only when creation succeeded.
                    activeCount -= 1
                    remainingLives(li_i) = 0
                End If
            Next
        End SyncLock
    End Sub


    ''' バイト配列からバイト配列を創り出す。
    '''
    ''' @param pm_upBytes リクエストの HttpRequest のバイトストリームを格納したバイト配列
    ''' @return ＨＴＴＰレスポンスに書き込むべきバイト配列
    Public Function UpDownBytes(ByVal pm_upBytes() As Byte) As Byte()
        ' Set once, on the first call, to the current local time formatted as text.
        If serverVersion Is Nothing Then
            serverVersion = DOPL.FormatDate(DateTime.Now, "yyyy/MM/dd HH:mm:ss")
        End If

        Dim down() As Byte
        Dim upStream As New MemoryStream(pm_upBytes)
        Dim upReader As New BinaryReader(upStream)

        ' Every request begins with a mode byte and an op code byte. Mode 3 reads through
        ' Serializer, whose primitive readers call the same BinaryReader methods, so the byte
        ' layout is the same in both modes.
        Dim opemode As Byte = Serializer.readByte(upReader)
        Dim opecode As Byte

        If (opemode = 3) Then
            ' @since 10.54.04
            ' .NET Serialization (Internal use)
            opecode = Serializer.readByte(upReader)

        Else
            opecode = upReader.ReadByte()

        End If

        Select Case (opecode)
            Case (CommConstants.OPE_START_INSTANCE)  ' 61
                Dim statements As String = Nothing
                Dim moved As Boolean = False
                Dim i As Integer = 0

                ' In reject mode no slot is taken, moved stays False, and only the error response
                ' below is built.
                If (rejectMode) Then
                    ' リジェクトモード時は、応答に statements をつけてエラーにする。
                    ReportError(-1, "現在リジェクトモードなので､ アプリケーションは起動できません。")
                    statements = "現在リジェクトモードなので､ アプリケーションは起動できません。"
                Else
                    SyncLock formBases
                        ' Takes the lowest empty slot up to activeMax, and the lock keeps two
                        ' concurrent starts from claiming the same one. A slot whose session was
                        ' terminated (-1) counts as empty, since only formBases is checked.
                        Do While i <= activeMax
                            If formBases(i) Is Nothing Then
                                moved = True
                                statements = CreateFormBase(i, opecode, upStream, upReader, opemode)
                                ' CreateFormBase reports success with Nothing or an empty string.
                                ' Any other text is an error message, and activeCount then stays
                                ' unchanged.
                                If (statements Is Nothing OrElse statements.Length = 0) Then
                                    activeCount += 1 ' increment only when the instance creation was success.
                                End If
                                Exit Do
                            End If
                            i += 1
                        Loop
                    End SyncLock

                    ' No free slot was found. For example, activeMax 1 with slots 0 and 1 taken
                    ' gives moved False and a message naming the limit 2.
                    If Not moved Then
                        '-- 最大数を超えるので、KILL する
                        ReportError(-1, "最大同時アクティブ数 ""{0}"" を超えることになるので､ これを起動することができません。", activeMax + 1)
                        statements = "最大同時アクティブ数 " + DOPL.誥(activeMax + 1) + " を超えることになるので､ これを起動することができません。"
                    End If
                End If

                If (moved) Then
                    If statements Is Nothing OrElse statements.Length = 0 Then
                        ' On success the new FormBase answers op code 65 from the same stream,
                        ' positioned after what CreateFormBase consumed, and its bytes become the
                        ' whole response. The slot index is passed as the session id.
                        down = formBases(i).request(CommConstants.OPE_CODE_65, upStream, i)

                        Return down
                    End If
                End If

                ' The error response is the RESPONSE_ERROR byte followed by the length-prefixed
                ' message; both modes write identical bytes.
                Dim upOS As New MemoryStream(CommConstants.BUFFER_SIZE)
                Dim upOW As New BinaryWriter(upOS)

                If (opemode = 3) Then
                    ' @since 10.54.04
                    ' .NET Serialization (Internal use)
                    Serializer.write(upOW, CommConstants.RESPONSE_ERROR)  ' 99
                    Serializer.write(upOW, "起動時のエラー: " + statements)

                Else
                    upOW.Write(CommConstants.RESPONSE_ERROR)  ' 99
                    upOW.Write("起動時のエラー: " + statements)

                End If

                ' A failed start that had claimed a slot is rolled back under the lock. The
                ' assembly is released only if it had been loaded, and activeCount needs no change
                ' because it was never incremented.
                If (moved) Then
                    If statements IsNot Nothing AndAlso statements.Length > 0 Then
                        SyncLock formBases
                            formBaseClassNames(i) = String.Empty
                            userNames(i) = Nothing ' @since 10.12.01
                            formBases(i) = Nothing
                            remainingLives(i) = 0

                            ' modified.
                            ' @since 10.46.05
                            If loadedAssemblies(i) IsNot Nothing Then
                                Dim asmName As String = loadedAssemblies(i).GetName().Name
                                loadedAssemblies(i) = Nothing
                                ReleaseAssembly(asmName)
                            End If
                        End SyncLock
                    End If
                End If

                upOW.Close()
                down = upOS.ToArray()

                Return down

            Case (CommConstants.OPE_TERMINATE)  ' 62
                Dim sessionId As Integer

                If (opemode = 3) Then
                    ' @since 10.54.04
                    ' .NET Serialization (Internal use)
                    sessionId = Serializer.readInteger(upReader)

                Else
                    ' An id outside 0 to MAX_INSTANCES throws IndexOutOfRangeException to the
                    ' caller.
                    sessionId = upReader.ReadInt32()

                End If

                ' A countdown of 3 or more has not reached the kill step yet, so the session is
                ' terminated at once. The FormBase handles the request, handlers are notified, and
                ' the slot is cleared immediately instead of waiting for Sweep.
                If remainingLives(sessionId) >= 3 Then
                    Dim ret() As Byte = formBases(sessionId).request(opecode, upStream)
                    NotifyFormBaseDestroyed(sessionId, formBaseClassNames(sessionId))
                    formBaseClassNames(sessionId) = String.Empty
                    userNames(sessionId) = Nothing ' @since 10.12.01
                    formBases(sessionId) = Nothing
                    ' -1 marks the slot as terminated rather than free. Sweep ignores negative
                    ' values, and a later start resets the slot to 0.
                    remainingLives(sessionId) = -1

                    '-- remove assembly from internal list if need
                    Dim asmName As String = loadedAssemblies(sessionId).GetName().Name
                    loadedAssemblies(sessionId) = Nothing
                    ReleaseAssembly(asmName)

                    SyncLock formBases
                        activeCount -= 1
                    End SyncLock

                    Return ret

                ElseIf remainingLives(sessionId) >= 1 OrElse formBases(sessionId) Is Nothing Then
                    Return Nothing

                Else
                    ' Reached for a live slot (0), or for a negative value with a FormBase
                    ' present; the teardown is the same as in the first branch.
                    Dim ret() As Byte = formBases(sessionId).request(opecode, upStream)
                    NotifyFormBaseDestroyed(sessionId, formBaseClassNames(sessionId))
                    formBaseClassNames(sessionId) = String.Empty
                    userNames(sessionId) = Nothing ' @since 10.12.01
                    formBases(sessionId) = Nothing
                    remainingLives(sessionId) = -1

                    '-- remove assembly from internal list if need
                    Dim asmName As String = loadedAssemblies(sessionId).GetName().Name
                    loadedAssemblies(sessionId) = Nothing
                    ReleaseAssembly(asmName)

                    SyncLock formBases
                        activeCount -= 1
                    End SyncLock

                    Return ret
                End If

            Case Else
                Dim sessionId As Integer

                If (opemode = 3) Then
                    ' @since 10.54.04
                    ' .NET Serialization (Internal use)
                    sessionId = Serializer.readInteger(upReader)

                Else
                    sessionId = upReader.ReadInt32()

                End If

                ' Other op codes go to the FormBase only while its slot is live; a pending
                ' countdown or an empty slot yields Nothing. Unlike op code 65 at start, no
                ' session id is passed to request.
                Dim fb As FormBase = formBases(sessionId)
                If remainingLives(sessionId) > 0 OrElse fb Is Nothing Then
                    Return Nothing
                Else
                    Dim ret() As Byte = fb.request(opecode, upStream)
                    Return ret
                End If

        End Select

        Return Nothing
    End Function

    ' statements を返す
    Private Function CreateFormBase(ByVal pm_sessionId As Integer, ByVal pm_opecode As Byte, ByVal pm_upStream As MemoryStream, ByVal pm_upReader As BinaryReader, ByVal pm_opemode As Byte) As String
        Dim asmName As String
        Dim className As String

        ' The start payload holds the assembly name and then the class name as length-prefixed
        ' strings. A malformed payload is reported to handlers and returned as the error text.
        Try
            If (pm_opemode = 3) Then
                ' @since 10.54.04
                ' .NET Serialization (Internal use)
                asmName = Serializer.readString(pm_upReader)
                className = Serializer.readString(pm_upReader)

            Else
                asmName = pm_upReader.ReadString()
                className = pm_upReader.ReadString()

            End If

        Catch ex As Exception
            NotifyException(pm_sessionId, ex)
            Return ("セントラル側で検出した例外: " + ex.GetBaseException().Message)
        End Try


        Try
            ' Load failures, including exceptions from Assembly.Load, end in an error string. The
            ' caller then releases whatever was stored in loadedAssemblies for this slot.
            loadedAssemblies(pm_sessionId) = LoadAssembly(asmName)
            If loadedAssemblies(pm_sessionId) Is Nothing Then
                ReportError(pm_sessionId, "アセンブリ ""{0}"" をロードできませんでした。", asmName)
                Return ("アセンブリ """ + asmName + """ をロードできませんでした。")
            End If


            Dim formType As Type = loadedAssemblies(pm_sessionId).GetType(className)
            ' The type must exist in the loaded assembly and derive from FormBase.
            ' Activator.CreateInstance also needs a public parameterless constructor, and its
            ' exceptions reach the catch below.
            If formType IsNot Nothing AndAlso GetType(FormBase).IsAssignableFrom(formType) Then
                formBases(pm_sessionId) = CType(Activator.CreateInstance(formType), FormBase)
            Else
                formBases(pm_sessionId) = Nothing
            End If
            If formBases(pm_sessionId) Is Nothing Then
                ReportError(pm_sessionId, "クラス ""{0}"" のインスタンスを作成できませんでした。", className)
                Return ("クラス """ + className + """ のインスタンスを作成できませんでした。")
            End If

            formBases(pm_sessionId).SessionId = pm_sessionId
            ' The countdown is reset before VerifyAndInitialize, so a reused slot carrying -1
            ' becomes live again. VerifyAndInitialize reads its own data from the rest of the
            ' stream, and a non-empty result is returned as the error text.
            remainingLives(pm_sessionId) = 0       ' empty result !
            Dim li_verify As String = formBases(pm_sessionId).VerifyAndInitialize(pm_upStream)
            If li_verify IsNot Nothing AndAlso li_verify.Length > 0 Then
                Return (li_verify)
            End If

            formBaseClassNames(pm_sessionId) = className
            ' Recorded from the principal of the request thread that started the session.
            userNames(pm_sessionId) = GetCurrentUserName()  ' @since 10.12.01
            formBases(pm_sessionId).InformAssembly(loadedAssemblies(pm_sessionId))

            ' 起動メソッドを呼ばないように変更
            ' @since 10.46.05
            NotifyFormBaseCreated(pm_sessionId, formBases(pm_sessionId))

            ' An empty string is the success signal the caller tests for.
            Return (String.Empty)

        Catch ex As Exception
            NotifyException(pm_sessionId, ex)
            Return (ex.GetBaseException().Message)
        End Try
    End Function

    Private Function LoadAssembly(ByVal pm_asmName As String) As Assembly
        '-- パラメタとして渡される名前のアセンブリを指定した名前でロードする。
        '-- 引数で渡されるアセンブリ名は、LansaTix.WorkFrame-10.10.03.dll のような
        ' .dll を含めたアセンブリ名である。

        '-- すでにロード済みであれば、それをリターンする。
        For li_i As Integer = 0 To activeMax
            ' Reuses an assembly already held by any slot up to activeMax, matching the simple
            ' name case-insensitively: "Sample" finds a loaded "sample".
            If loadedAssemblies(li_i) IsNot Nothing Then
                If loadedAssemblies(li_i).GetName().Name.ToLower() = pm_asmName.ToLower() Then
                    Return loadedAssemblies(li_i)
                End If
            End If
        Next

        '-- アセンブリをロードする
        '-- この時点で、visual studio で参照設定されていないアセンブリは、
        '-- FileNotFoundException が発生してしまう。
        '-- これを回避するためには、AssemblyResolve イベントをフックする事も考えられるが、
        '-- 実際の処理の大半をリフレクション手法で行うため、参照設定を現状該当 dll を...
        '-- 参照設定にしているときには、全部に参照設定しておかないとエラーが出る。
        '-- つまり、ヘルプ関連等は使用されないが、VS 上必要なアセンブリを作業中以外の顧客に
        '-- 展開することになるため動作には支障ないが、迷惑。from 10.09.01
        Dim asm As Assembly = Assembly.Load(pm_asmName)
        ' Handlers are told about every load that reaches this point, even when the runtime
        ' already had the assembly loaded in the AppDomain.
        NotifyAssemblyLoaded(asm)

        Return (asm)

    End Function

    Private Sub ReleaseAssembly(ByVal pm_asmName As String)
        '-- パラメタとして渡される名前のアセンブリが使われていないか調べて、
        '-- 使われていなければアンロードを通知する。
        For li_i As Integer = 0 To activeMax
            ' This must run after the caller has cleared its own slot; otherwise the slot being
            ' released would count as a remaining user, and no unload would be reported.
            If loadedAssemblies(li_i) IsNot Nothing Then
                If loadedAssemblies(li_i).GetName().Name.ToLower() = pm_asmName.ToLower() Then
                    Exit Sub
                End If
            End If
        Next

        ' remove method is added.
        NotifyAssemblyUnloaded(pm_asmName)

        '-- アセンブリアンロードの仕組みはまだないようだ.

    End Sub


    Public Sub AddCallBackHandler(ByVal pm_handler As ICommHandler)
        SyncLock callBackHandlers
            ' Adding the same handler twice has no effect, and removing one that is absent is
            ' harmless.
            If Not callBackHandlers.Contains(pm_handler) Then
                callBackHandlers.Add(pm_handler)
            End If
        End SyncLock
    End Sub

    Public Sub RemoveCallBackHandler(ByVal pm_handler As ICommHandler)
        SyncLock callBackHandlers
            callBackHandlers.Remove(pm_handler)
        End SyncLock
    End Sub

    Private Sub NotifyAssemblyLoaded(ByVal pm_assembly As Assembly)
        Dim handler As ICommHandler
        ' Callbacks run while the list is locked and being enumerated, so a callback must not add
        ' or remove handlers: the lock is reentrant on the same thread, and the change would break
        ' the enumeration. An exception from a handler skips the remaining handlers and reaches
        ' the caller.
        SyncLock callBackHandlers
            For Each handler In callBackHandlers
                handler.AssemblyLoaded(pm_assembly.GetName().Name)
            Next
        End SyncLock
    End Sub

    Private Sub NotifyAssemblyUnloaded(ByVal pm_asmName As String)
        Dim handler As ICommHandler
        SyncLock callBackHandlers
            For Each handler In callBackHandlers
                handler.AssemblyUnloaded(pm_asmName)
            Next
        End SyncLock
    End Sub

    Private Sub NotifyFormBaseCreated(ByVal pm_sessionId As Integer, ByVal pm_formBase As FormBase)
        Dim handler As ICommHandler
        SyncLock callBackHandlers
            For Each handler In callBackHandlers
                handler.FormBaseCreated(pm_sessionId)
            Next
        End SyncLock
    End Sub

    Private Sub NotifyFormBaseDestroyed(ByVal pm_sessionId As Integer, ByVal pm_className As String)
        Dim handler As ICommHandler
        SyncLock callBackHandlers
            For Each handler In callBackHandlers
                handler.FormBaseDestroyed(pm_sessionId, pm_className)
            Next
        End SyncLock
    End Sub

    Private Sub NotifyException(ByVal pm_sessionId As Integer, ByVal pm_exception As Exception)
        Dim handler As ICommHandler
        SyncLock callBackHandlers
            For Each handler In callBackHandlers
                handler.ExceptionOccured(pm_sessionId, pm_exception)
            Next
        End SyncLock
    End Sub

    Private Sub ReportError(ByVal pm_sessionId As Integer, ByVal pm_format As String, ByVal ParamArray pm_args() As Object)
        ' The error is only formatted and passed to handlers as a WorkFrameException, never
        ' thrown; -1 is used as the session id when no slot is involved.
        Dim ss As String = String.Format(pm_format, pm_args)
        NotifyException(pm_sessionId, New WorkFrameException(ss))
    End Sub

    ''' 現在のスレッド上のユーザ名を返します。
    ''' エラー発生時、現在のスレッド上で認証を行っていない場合は Nothing が返されます。
    '''
    ''' @return ユーザ名
    ''' @since 10.12.01
    ''' @version 10.12.09
    Public Function GetCurrentUserName() As String
        ' Returns Nothing when either the principal or its identity is missing.
        Dim prin As IPrincipal = Thread.CurrentPrincipal
        If (prin Is Nothing) Then Return (Nothing)

        Dim ident As IIdentity = prin.Identity
        If (ident Is Nothing) Then Return (Nothing)

        Return (ident.Name)
    End Function

    ''' リジェクトモード中かどうか検査する。
    '''
    ''' @return 判定結果
    Public Function IsRejectMode() As Boolean
        Return (rejectMode)
    End Function

    ''' リジェクトモード状態をセットする。
    Public Sub SetRejectMode(ByVal pm_mode As Boolean)
        rejectMode = pm_mode
    End Sub


    ''' 全てのインスタンスを破棄すべき状態にセットする。
    '''
    ''' @since 10.03.02
    Public Sub DisposeAllInstances()
        ' Applies the same countdown rules as DisposeInstance to every slot up to activeMax.
        For i As Integer = 0 To activeMax
            If formBases(i) Is Nothing Then
                ' 何もしない
            Else
                If remainingLives(i) = 0 Then
                    '-- was: 2
                    remainingLives(i) = 5

                ElseIf remainingLives(i) < 0 Then
                    '-- was: 1
                    remainingLives(i) = 10

                Else
                    ' Don't do anything. Because I don't know how to operate already zero'ed
                    ' instance.
                    ' 0 より大きい値が入っていた場合は何もしない。

                End If
            End If
        Next
    End Sub

    ''' 指定されたセッションID の FormBase のクラス名を返す。
    ''' 該当するものが無い場合、Nothing を返す。
    '''
    ''' @param pm_sessionId セッションID
    ''' @return クラス名
    Public Function GetFormBaseClassName(ByVal pm_sessionId As Integer) As String
        ' Out-of-range ids and empty slots give Nothing. The name returned is the runtime type's
        ' full name, not the text stored in formBaseClassNames.
        If 0 <= pm_sessionId AndAlso pm_sessionId < formBases.Length Then
            Dim sm As FormBase = formBases(pm_sessionId)
            If sm Is Nothing Then
                Return (Nothing)
            End If

            Return (sm.GetType.FullName)
        End If

        Return (Nothing)
    End Function

    ''' セッションID に対応する保持されているユーザ情報を返す
    ''' エラーの発生した場合、null および文字列を返す
    '''
    ''' @since 10.12.01
    Public Function GetUserName(ByVal pm_sessionId As Integer) As String
        ' This is only bounds-checked, so an empty slot yields whatever is stored there, which is
        ' Nothing after teardown.
        If 0 <= pm_sessionId AndAlso pm_sessionId < userNames.Length Then
            Return (userNames(pm_sessionId))
        End If

        Return (Nothing)
    End Function


    Public Function IsLocalFormBaseAlive(ByVal pm_sessionId As Integer) As Boolean
        If 0 <= pm_sessionId AndAlso pm_sessionId < formBases.Length Then
            Dim sm As FormBase = formBases(pm_sessionId)
            If sm Is Nothing Then
                Return (False)
            End If

            ' Liveness is decided by the FormBase itself; empty or out-of-range slots give False.
            Return formBases(pm_sessionId).IsLocalAlive()
        End If

        Return (False)
    End Function

    ''' アクティブな全てのセッションのセッションId をリターンする。
    '''
    ''' @return アクティブなセッションのセッションId の配列
    Public Function GetAllSessionId() As Integer()
        Dim lo_list As New List(Of Integer)
        Dim li_i As Integer = 0

        ' Lists only live sessions, meaning a FormBase is present with no countdown; slots pending
        ' disposal are left out.
        Do While li_i <= MAX_INSTANCES - 1
            If formBases(li_i) Is Nothing Then
                ' nop
            ElseIf remainingLives(li_i) = 0 Then
                lo_list.Add(li_i)
            End If
            li_i += 1
        Loop

        Return (lo_list.ToArray)
    End Function

    ''' 中身が何か調べてそれを文字列で返す。
    '''
    ''' @param pm_sessionId セッションID
    ''' @return クライアント情報
    Public Function GetClientInfo(ByVal pm_sessionId As Integer) As String
        If 0 <= pm_sessionId AndAlso pm_sessionId < formBases.Length Then
            Dim sm As FormBase = formBases(pm_sessionId)
            If sm Is Nothing Then
                Return (Nothing)
            End If

            Return (sm.ClientInfo)
        End If

        Return (Nothing)
    End Function

    ''' クライアントから接続が無いが、生存しているFormBase を破棄する。
    Public Sub DisposeRemainedInstances()
        Dim i As Integer

        ' Only live slots whose FormBase reports that it is not locally alive are scheduled. Slots
        ' already counting down or terminated are skipped, and the actual removal happens in
        ' Sweep.
        For i = 0 To activeMax
            Dim sm As FormBase = formBases(i)

            If sm Is Nothing Then
                ' nop
            ElseIf remainingLives(i) <> 0 Then
                ' nop
            ElseIf sm.IsLocalAlive() Then
                ' nop
            Else
                DisposeInstance(i)
            End If
        Next
    End Sub


    ' 生存監視タイマー間隔を設定する: 分単位
    '  0 は停止をあらわす
    Private Sub SetWatchAliveInterval(ByVal pm_minutes As Integer)
        ' Accepts 0 to 1440 minutes. An out-of-range value is only reported, and the timer and
        ' watchAliveMinutes keep their previous values.
        If (pm_minutes < 0 OrElse pm_minutes > 1440) Then
            ReportError(-1, "生存監視タイマ間隔として指定された値が正しくありません。({0})", pm_minutes)

        ElseIf (pm_minutes = 0) Then
            ' 0 stops an existing timer but keeps the object, so a later positive value reuses it
            ' without adding a second handler.
            If Not (watchAliveTimer Is Nothing) AndAlso watchAliveTimer.Enabled Then
                watchAliveTimer.Stop()
            End If
            watchAliveMinutes = pm_minutes

        Else
            ' The timer and its handler are created once. The interval is the requested minutes
            ' plus 5, in milliseconds: 10 gives 900000 ms, and 1440 gives 86700000 ms.
            If watchAliveTimer Is Nothing Then
                watchAliveTimer = New System.Timers.Timer()
                AddHandler watchAliveTimer.Elapsed, AddressOf OnWatchAliveTimerElapsed
            End If

            ' 指定時刻より、5分オーバーしてみるか。
            watchAliveTimer.Interval = (pm_minutes + 5) * 60000

            watchAliveTimer.Start()
            watchAliveMinutes = pm_minutes

        End If
    End Sub

    ' 生存監視のためのタイマー間隔を返す：　単位　分　のはず
    ' ゼロなら休止中
    Public Function GetWatchAliveInterval() As Integer
        Return (watchAliveMinutes)
    End Function

    ' Web サーバタイマーイベントハンドラ
    Private Sub OnSweepTimerElapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Sweep()
    End Sub

    ' System.Timer イベントハンドラ
    Private Sub OnWatchAliveTimerElapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        If autoKillMode Then
            ' When auto-kill is off, the timer keeps ticking but nothing is disposed.
            DisposeRemainedInstances()
        End If
    End Sub

    Public Function IsAutoKillMode() As Boolean
        Return (autoKillMode)
    End Function

    Public Sub SetAutoKillMode(ByVal pm_mode As Boolean)
        autoKillMode = pm_mode
    End Sub

    Public Function GetActiveMax() As Integer
        ' Returns the highest usable slot index, which is one less than the configured session
        ' count below the limit.
        Return (activeMax)
    End Function

    Public Sub AddAppEventHandler(ByVal pm_formBaseId As Integer, ByVal pm_handler As IAppEventHandler)
        ' The slot must hold a FormBase: an empty slot raises NullReferenceException, and an id
        ' outside the table raises IndexOutOfRangeException.
        formBases(pm_formBaseId).AddAppEventHandler(pm_handler)
    End Sub

    Public Sub RemoveAppEventHandler(ByVal pm_formBaseId As Integer, ByVal pm_handler As IAppEventHandler)
        formBases(pm_formBaseId).RemoveAppEventHandler(pm_handler)
    End Sub

    ''' <summary>
    ''' Uses the same slot layout as the other per-session arrays. Field initializers run before the
    ''' constructor body, so the constructor can reset this array even though it is declared last.
    ''' </summary>
    Public HttpClientHostsArray(MAX_INSTANCES) As String   ' @since 10.22.16

End Class
