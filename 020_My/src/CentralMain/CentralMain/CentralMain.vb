Imports LansaTix.Remoting
Imports System.Timers

Namespace CentralMain.CentralMain
''' <summary>
''' Hosts a remoting server that publishes one Communicator and runs an operator command loop on the
''' console; it also receives the Communicator's ICommHandler callbacks and echoes them to the
''' console in color.
''' </summary>
Public Class CentralMain
    Implements ICommHandler

    ''' <summary>
    ''' Reprints the prompt one second after a callback has written to the console; its Elapsed
    ''' handler is attached only while the timer is running.
    ''' </summary>
    Private Shared PromptTimer As New Timer(1000)
    ''' <summary>
    ''' AdjustLength uses the byte count of each character in this encoding as its display width:
    ''' half-width characters count as one, full-width as two.
    ''' </summary>
    Private Shared ShiftJisEncoding As Text.Encoding = Text.Encoding.GetEncoding(932)
    ''' <summary>
    ''' Default endpoint, which GetConfiguration may replace: the scheme picks the channel type, the
    ''' port is the listening port and the path becomes the published object URI.
    ''' </summary>
    Private MyURI As New Uri("http://localhost:8080/REMOTING")
    ''' <summary>
    ''' Passed to RegisterChannel as its ensureSecurity argument.
    ''' </summary>
    Private EnsureSecurity As Boolean = False
    ''' <summary>
    ''' Upper bound for session identifiers; it is sent to the Communicator at startup and whenever
    ''' MAX raises it, and KILL and LIST refuse numbers above it.
    ''' </summary>
    Private ActiveMax As Integer = 999
    ''' <summary>
    ''' Shared so the callback handlers and ShowSession reach the single Communicator created in the
    ''' constructor.
    ''' </summary>
    Friend Shared comm As Communicator
    ''' <summary>
    ''' Input is split on single spaces only, so "kill  3" with two spaces yields an empty second
    ''' token and a parameter count of 2.
    ''' </summary>
    Private ReadOnly COMMAND_DELIMITER() As Char = {" "c}

    ''' <summary>
    ''' Entry point: the constructor starts the remoting server and publishes the Communicator, and
    ''' MainLoop then blocks on console input until an EXIT command is accepted.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        Dim cm As New CentralMain
        cm.MainLoop()
    End Sub

    ''' <summary>
    ''' GetConfiguration must run first because it can change MyURI and EnsureSecurity, which the
    ''' channel setup reads; the Communicator is then created, given this instance as its callback
    ''' handler and marshaled under the URI path.
    ''' </summary>
    Private Sub New()
        Dim mainServerUrl As String
        Dim remoteRef As Runtime.Remoting.ObjRef

        GetConfiguration()

        'リモーティングサーバを構成
        Try
            'チャンネル登録
            Dim prop As IDictionary = New Collections.Hashtable
            ' Only the URI's port is given to the channel; its host part is not used here.
            prop.Add("port", MyURI.Port)
            Dim channel As Runtime.Remoting.Channels.IChannel = Nothing
            ' tcp gets a TCP server channel, while http and https both get an HTTP server channel.
            If MyURI.Scheme.Equals("tcp") Then
                channel = New Runtime.Remoting.Channels.Tcp.TcpServerChannel(prop, Nothing)
            ElseIf MyURI.Scheme.Equals("http") OrElse MyURI.Scheme.Equals("https") Then
                channel = New Runtime.Remoting.Channels.Http.HttpServerChannel(prop, Nothing)
            Else
            End If
            'チャンネルを登録します。
            Runtime.Remoting.Channels.ChannelServices.RegisterChannel(channel, EnsureSecurity)
        Catch ex As Exception
            ' The exception is logged and the debugger is stopped before the rethrow, so
            ' construction fails and Main never reaches MainLoop.
            Debug.WriteLine(ex.Message)
            Debugger.Break()
            ' Without a channel nothing is served: the start fails here and does not report listening.
            Throw
        End Try

        '処理するコマンド
        comm = New Communicator    'クラスを作成します。
        Console.WriteLine("Communicator starts up. My Id: {0}", GetHashCode())
        comm.AddCallBackHandler(Me)
        'リモートオブジェクトとしてマーシャリングし登録します。
        mainServerUrl = MyURI.GetComponents(UriComponents.Path, UriFormat.UriEscaped)
        remoteRef = Runtime.Remoting.RemotingServices.Marshal(comm, mainServerUrl)

        'サーバーが起動されたことを告げる
        Console.WriteLine("◎ サーバが起動されました。(" & DateTime.Now.ToString("yyyy年MM月dd日HH時mm分ss秒") & ")")
        Console.ForegroundColor = ConsoleColor.Green
        Console.Write(MyURI)
        Console.ResetColor()
        Console.WriteLine(" で待ち受けます。")

        ' The limit is handed over only after the Communicator has been published.
        comm.SetActiveMax(ActiveMax)
    End Sub
    ''' <summary>
    ''' Each pass prints the prompt, reads one line, lowercases the first token as the command and
    ''' treats the remaining tokens as parameters; Continue Do skips a branch's trailing generic
    ''' error, and only an accepted EXIT leaves the loop.
    ''' </summary>
    Private Sub MainLoop()
        Do
            PromptCommand()
            Dim cmdInput As String = Console.ReadLine()
            Dim cmdInputSplited() As String = cmdInput.Split(COMMAND_DELIMITER)
            Dim cmd As String = cmdInputSplited(0).ToLower()
            ' For example "kill 3" splits into {"kill", "3"}, giving a parameter count of 1.
            Dim paraCount As Integer = cmdInputSplited.Length - 1

            If cmd.Equals("max") Then
                If paraCount = 0 Then
                    ShowMessage("識別番号の最大値は {0} です。", ActiveMax)
                Else
                    If paraCount = 1 Then
                        Dim newActiveMax As Integer = -1
                        ' With ActiveMax 999, "max 1500" raises the limit and sends it to the
                        ' Communicator; "max 500" is refused because the limit cannot be lowered;
                        ' an equal value is accepted and re-sent; a non-number or negative value
                        ' falls through to the parameter error.
                        If Integer.TryParse(cmdInputSplited(1), newActiveMax) And newActiveMax >= 0 Then
                            If newActiveMax < ActiveMax Then
                                ShowInputError("識別番号の最大値 {0} を下げることはできません。", ActiveMax)
                            Else
                                ActiveMax = newActiveMax
                                comm.SetActiveMax(ActiveMax)
                                ShowMessage("識別番号の最大値を {0} にしました。", ActiveMax)
                            End If
                            ' Reached after both a change and a refusal, so neither prints the
                            ' generic parameter error.
                            Continue Do
                        End If
                    End If
                    ShowInputError("タイプインされた MAX コマンドのパラメタに誤りがあります。")
                End If

            ElseIf cmd.Equals("exit") Then
                ' EXIT is accepted only when the Communicator reports no session identifiers.
                Dim activeCnt As Integer = comm.GetAllSessionId.Length
                If activeCnt = 0 Then
                    AcceptCommand(cmd)
                    Exit Sub
                Else
                    Console.WriteLine("アクティブなセッションが {0} 個あるので EXIT は有効に働きません。", activeCnt)
                End If

            ElseIf cmd.Equals("kill") Then
                ' KILL without a parameter is accepted only when ActiveMax is 0, because 0 is then
                ' the only possible identifier; otherwise it falls to the parameter checks.
                If paraCount = 0 AndAlso ActiveMax = 0 Then
                    AcceptCommand(cmd)
                    comm.DisposeInstance(0)
                Else
                    If paraCount = 1 Then
                        If cmdInputSplited(1).ToLower.Equals("all") Then
                            AcceptCommand(cmd)
                            ' AskYesNo blocks until the operator answers yes or no; only a yes
                            ' disposes every session.
                            If AskYesNo("すべてのセッションを強制終了します。よろしいですか? (y/n)") Then
                                AcceptCommand(cmd)
                                comm.DisposeAllInstances()
                            Else
                                ShowMessage("KILL コマンドは取り消されました。")
                            End If
                            Continue Do
                        Else
                            Dim sessionNo As Integer = -1
                            ' A session number must parse, be non-negative, be at most ActiveMax
                            ' and be active; only a successful kill continues the loop, so each
                            ' specific refusal is followed by the generic parameter error.
                            If Integer.TryParse(cmdInputSplited(1), sessionNo) AndAlso _
                            sessionNo >= 0 Then
                                If sessionNo <= ActiveMax Then
                                    If comm.IsActive(sessionNo) Then
                                        AcceptCommand(cmd)
                                        comm.DisposeInstance(sessionNo)
                                        Continue Do
                                    Else
                                        ShowInputError("指定の識別番号はアクティブでないので KILL できません。")
                                    End If
                                Else
                                    ShowInputError("KILL コマンドのパラメタは､ 識別番号の最大値 {0} 以下でなければなりません。", ActiveMax)
                                End If
                            End If
                        End If
                    End If
                    ShowInputError("タイプインされた KILL コマンドのパラメタに誤りがあります。")
                End If

            ElseIf cmd.Equals("reject") Then
                ' Without a parameter the current mode is reported; ON and OFF call SetRejectMode
                ' only when the mode actually changes, and otherwise just report the state.
                If paraCount = 0 Then
                    If comm.IsRejectMode Then
                        ShowMessage("現在 REJECT モードです。")
                    Else
                        ShowMessage("現在 REJECT モードではありません。")
                    End If
                Else
                    If paraCount = 1 Then
                        Dim paraString As String = cmdInputSplited(1).ToLower
                        If paraString.Equals("on") Then
                            If comm.IsRejectMode Then
                                ShowMessage("すでに REJECT モードです。")
                            Else
                                AcceptCommand(cmd)
                                comm.SetRejectMode(True)
                            End If
                            Continue Do
                        ElseIf paraString.Equals("off") Then
                            If comm.IsRejectMode Then
                                AcceptCommand(cmd)
                                comm.SetRejectMode(False)
                            Else
                                ShowMessage("現在 REJECT モードではありません。")
                            End If
                            Continue Do
                        End If
                    End If
                    ShowInputError("タイプインされた REJECT コマンドのパラメタに誤りがあります。")
                End If

            ElseIf cmd.Equals("list") Then
                ' Without a parameter, prints the header, one row per active session and the
                ' session count; with a parameter, shows a single session after the same parse,
                ' range and active checks as KILL.
                If paraCount = 0 Then
                    Dim activeSIDs() As Integer = comm.GetAllSessionId
                    ListHeader()
                    For Each sessionId As Integer In activeSIDs
                        ShowSession(sessionId)
                    Next
                    ShowMessage("アクティブなセッションの数は {0} です。", activeSIDs.Length)
                Else
                    Dim sessionNo As Integer = -1
                    If Integer.TryParse(cmdInputSplited(1), sessionNo) AndAlso _
                    sessionNo >= 0 Then
                        If sessionNo <= ActiveMax Then
                            If comm.IsActive(sessionNo) Then
                                ListHeader()
                                ShowSession(sessionNo)
                            Else
                                ShowInputError("指定の識別番号はアクティブでないので表示できません。")
                            End If
                        Else
                            ShowInputError("LIST コマンドのパラメタは､ 識別番号の最大値 {0} 以下でなければなりません。", ActiveMax)
                        End If
                    End If
                End If
            ElseIf cmd.Equals("timer") Then
                ' The Communicator's watch interval is reported as minutes.
                ShowMessage("現在の生存監視間隔は {0} 分です。", comm.GetWatchAliveInterval)

            ElseIf cmd.Equals("autokill") Then
                ' Follows the same pattern as REJECT: the mode is queried without a parameter and
                ' changed only when ON or OFF differs from the current mode.
                If paraCount = 0 Then
                    If comm.IsAutoKillMode Then
                        ShowMessage("現在 AUTOKILL モードです。")
                    Else
                        ShowMessage("現在 AUTOKILL モードではありません。")
                    End If
                Else
                    If paraCount = 1 Then
                        Dim paraString As String = cmdInputSplited(1).ToLower
                        If paraString.Equals("on") Then
                            If comm.IsAutoKillMode Then
                                ShowMessage("すでに AUTOKILL モードです。")
                            Else
                                AcceptCommand(cmd)
                                comm.SetAutoKillMode(True)
                            End If
                            Continue Do
                        ElseIf paraString.Equals("off") Then
                            If comm.IsAutoKillMode Then
                                AcceptCommand(cmd)
                                comm.SetAutoKillMode(False)
                            Else
                                ShowMessage("現在 AUTOKILL モードではありません。")
                            End If
                            Continue Do
                        End If
                    End If
                    ShowInputError("タイプインされた AUTOKILL コマンドのパラメタに誤りがあります。")
                End If

            ElseIf cmd.Equals("help") Then
                Console.WriteLine("[ コマンド一覧 ]")
                Console.WriteLine(" AUTOKILL ON  :自動強制終了モードにします。")
                Console.WriteLine(" AUTOKILL OFF :自動強制終了モードを解除します。")
                Console.WriteLine(" EXIT         :サーバを終了します。")
                Console.WriteLine(" LIST 数字    :数字で指定したセッションの情報を表示します。")
                Console.WriteLine(" LIST         :すべてのセッションの情報を表示します。")
                Console.WriteLine(" KILL 数字    :数字で指定したセッションを強制終了させます。")
                Console.WriteLine(" KILL ALL     :すべてのセッションを強制終了させます。")
                Console.WriteLine(" MAX          :最大セッション数を表示します。")
                Console.WriteLine(" MAX  数字    :最大セッション数を指定します。")
                Console.WriteLine(" REJECT ON    :アプリ起動を不許可にします。")
                Console.WriteLine(" REJECT OFF   :アプリ起動を許可するようにします。")
                Console.WriteLine(" TIMER        :生存監視タイマの監視間隔を表示します。")
                Console.WriteLine(" HELP         :この説明を表示します。")
            Else
                Console.WriteLine("タイプインされたコマンドは､ 無効です。")
            End If
        Loop While True
    End Sub
    ''' <summary>
    ''' Reads three appSettings keys; a missing key leaves the field's default in place.
    ''' </summary>
    Private Sub GetConfiguration()
        '構成ファイルからキーを取得する
        Dim cnfgServerURL As String = System.Configuration.ConfigurationManager.AppSettings("CentralServerURL")
        If (Not cnfgServerURL Is Nothing) Then
            ' This sits outside the constructor's Try, so a malformed URL in the configuration
            ' throws straight out of construction.
            MyURI = New Uri(cnfgServerURL)
            ShowMessage("Config より サーバ URL を {0} に設定しました。", cnfgServerURL)
        End If
        Dim cnfgEnsureSecurity As String = System.Configuration.ConfigurationManager.AppSettings("EnsureSecurity")
        If (Not cnfgEnsureSecurity Is Nothing) Then
            ' Case-insensitive, so "true" or "TRUE" give True and any other value gives False.
            EnsureSecurity = String.Compare(cnfgEnsureSecurity, "True", True) = 0
            ShowMessage("Config より セキュリティ使用を {0} に設定しました。", EnsureSecurity)
        End If
        Dim cnfgActiveMax As String = System.Configuration.ConfigurationManager.AppSettings("ActiveMax")
        If Not cnfgActiveMax Is Nothing AndAlso _
        Integer.TryParse(cnfgActiveMax, ActiveMax) Then
            ShowMessage("Config より ActiveMax を {0} に設定しました。", ActiveMax)
        End If
    End Sub
    ''' <summary>
    ''' Returns the tail of the string from a 1-based position: Mid2("ABCDE", 2) gives "BCDE", and a
    ''' position one or more past the last character gives an empty string; positions below 1 are
    ''' outside its range.
    ''' </summary>
    Friend Shared Function Mid2(ByVal pm_String As String, ByVal pm_Pos As Integer) As String
        If pm_Pos > pm_String.Length Then
            Return String.Empty
        Else
            Return pm_String.Substring(pm_Pos - 1)
        End If
    End Function
    ''' <summary>
    ''' Called by the Communicator; like the other callbacks, it moves to a fresh line if the
    ''' operator is mid-prompt, prints in its own color, then arms the delayed prompt so the
    ''' operator sees where to type again.
    ''' </summary>
    Public Sub AssemblyLoaded(ByVal loadedAssemblyName As String) Implements LansaTix.Remoting.ICommHandler.AssemblyLoaded
        If Console.CursorLeft <> 0 Then
            Console.WriteLine()
        End If
        Console.ForegroundColor = ConsoleColor.DarkGray
        Console.WriteLine("アセンブリ ""{0}"" をロードしました。", loadedAssemblyName)
        Console.ResetColor()
        PromptAfterOneSecond()
    End Sub
    Public Sub AssemblyUnloaded(ByVal unloadedAssemblyName As String) Implements LansaTix.Remoting.ICommHandler.AssemblyUnloaded
        If Console.CursorLeft <> 0 Then
            Console.WriteLine()
        End If
        Console.ForegroundColor = ConsoleColor.DarkGray
        Console.WriteLine("アセンブリ ""{0}"" をアンロードしました。", unloadedAssemblyName)
        Console.ResetColor()
        PromptAfterOneSecond()
    End Sub
    ''' <summary>
    ''' The user shown comes from GetCurrentUserName, not from the session id passed in.
    ''' </summary>
    Public Sub ExceptionOccured(ByVal sessionId As Integer, ByVal occuredException As Exception) Implements LansaTix.Remoting.ICommHandler.ExceptionOccured
        If Console.CursorLeft <> 0 Then
            Console.WriteLine()
        End If
        Console.ForegroundColor = ConsoleColor.Red
        Dim userName As String = comm.GetCurrentUserName
        Console.WriteLine("{0}:例外が発生しました。({1})", sessionId, userName)
        Console.WriteLine(occuredException.ToString)
        Console.ResetColor()
        PromptAfterOneSecond()
    End Sub

    Public Sub FormBaseCreated(ByVal sessionId As Integer) Implements LansaTix.Remoting.ICommHandler.FormBaseCreated
        If Console.CursorLeft <> 0 Then
            Console.WriteLine()
        End If
        Console.ForegroundColor = ConsoleColor.DarkGreen
        ' The user and class names are looked up in the Communicator by the session id of the
        ' event.
        Dim userName As String = comm.GetUserName(sessionId)
        Dim fBClassName As String = comm.GetFormBaseClassName(sessionId)
        Console.WriteLine("{0}: クラス ""{1}"" のインスタンスを作成しました。({2})", sessionId, fBClassName, userName)
        Console.ResetColor()
        PromptAfterOneSecond()
    End Sub

    Public Sub FormBaseDestroyed(ByVal sessionId As Integer, ByVal fBName As String) Implements LansaTix.Remoting.ICommHandler.FormBaseDestroyed
        If Console.CursorLeft <> 0 Then
            Console.WriteLine()
        End If
        Console.ForegroundColor = ConsoleColor.DarkGreen
        Dim userName As String = comm.GetUserName(sessionId)
        Console.WriteLine("{0}: クラス ""{1}"" のインスタンスを破棄します。({2})", sessionId, fBName, userName)
        Console.ResetColor()
        PromptAfterOneSecond()
    End Sub

    Private Shared Sub AcceptCommand(ByVal cmdName As String)
        Console.Out.WriteLine("{0} コマンドを受け取りました。", cmdName)
    End Sub

    ''' <summary>
    ''' Answers are compared in lowercase, so "Y" and "Yes" both count; any other answer writes a
    ''' hint to standard error and reads again without reprinting the question.
    ''' </summary>
    Private Shared Function AskYesNo(ByVal promptMessage As String) As Boolean
        Console.Out.Write(promptMessage)
        Dim answer As String
        Do
            answer = Console.In.ReadLine.ToLower
            If answer.Equals("y") OrElse answer.Equals("yes") Then
                Return True
            ElseIf answer.Equals("n") OrElse answer.Equals("no") Then
                Return False
            Else
                Console.Error.WriteLine("Y または N を入力してください。")
            End If
        Loop
    End Function

    ''' <summary>
    ''' Builds one LIST row aligned under ListHeader: the alive mark, a right-aligned three-digit
    ''' id, then the form, user and client columns, each padded to a width of 20.
    ''' </summary>
    Private Sub ShowSession(ByVal sessionId As Integer)
        Dim userName As String = comm.GetUserName(sessionId)
        Dim fBClassName As String = comm.GetFormBaseClassName(sessionId)
        ' Keeps only the text after the last dot, then drops a trailing "FormBase":
        ' "App.Forms.OrderFormBase" becomes "OrderFormBase" and then "Order"; a name that is
        ' exactly "FormBase" or ends with a dot is kept as it is.
        Dim kaigyoIndex As Integer = fBClassName.LastIndexOf("."c)
        If 0 <= kaigyoIndex AndAlso kaigyoIndex < fBClassName.Length - 1 Then
            fBClassName = fBClassName.Substring(kaigyoIndex + 1)
        End If
        If fBClassName.Length > 8 AndAlso fBClassName.ToLower.EndsWith("formbase") Then
            fBClassName = fBClassName.Substring(0, fBClassName.Length - 8)
        End If
        fBClassName = AdjustLength(fBClassName, 20)
        userName = AdjustLength(userName, 20)
        Dim remoteInfo As String = comm.GetClientInfo(sessionId)
        remoteInfo = AdjustLength(remoteInfo, 20)

        Dim watchInterval As Integer = comm.GetWatchAliveInterval
        Dim aliveStatus As String
        ' The mark is "+" when the watch interval is 0, "*" when the Communicator reports the
        ' session's form alive, and "-" otherwise.
        If watchInterval = 0 Then
            aliveStatus = "+"
        Else
            aliveStatus = If(comm.IsLocalFormBaseAlive(sessionId), "*", "-")
        End If
        ' The {1,3:D} item right-aligns the id in three places, so 7 prints as "  7".
        Console.WriteLine("{0}{1,3:D} {2} {3} {4}", aliveStatus, sessionId, fBClassName, userName, remoteInfo)
    End Sub

    ''' <summary>
    ''' The lock keeps concurrent callbacks from attaching the handler twice; while the timer is
    ''' running, later callbacks do nothing, so a burst of events yields one prompt a second after
    ''' the first.
    ''' </summary>
    Private Shared Sub PromptAfterOneSecond()
        SyncLock PromptTimer
            If Not PromptTimer.Enabled Then
                AddHandler PromptTimer.Elapsed, AddressOf PromptTimerElapsed
                PromptTimer.Start()
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Runs on a timer thread; stopping the timer and detaching the handler lets the next callback
    ''' arm it again.
    ''' </summary>
    Private Shared Sub PromptTimerElapsed(ByVal sender As Object, _
     ByVal ea As ElapsedEventArgs)
        PromptTimer.Stop()
        RemoveHandler PromptTimer.Elapsed, AddressOf PromptTimerElapsed
        PromptCommand()
    End Sub

    ''' <summary>
    ''' Used by the main loop before every read and by the timer after callbacks.
    ''' </summary>
    Private Shared Sub PromptCommand()
        Console.ForegroundColor = ConsoleColor.Yellow
        Console.WriteLine("コマンドを入力してください。(helpでコマンド一覧)")
        Console.Write(">")
        Console.ResetColor()
    End Sub
    ''' <summary>
    ''' Formats the message with the parameters through Console.WriteLine composite formatting, then
    ''' restores the console's default colors.
    ''' </summary>
    Private Sub ShowMessage(ByVal msgColor As ConsoleColor, ByVal message As String, ByVal ParamArray param() As Object)
        Console.ForegroundColor = ConsoleColor.White
        Console.WriteLine(message, param)
        Console.ResetColor()
    End Sub
    Private Sub ShowMessage(ByVal message As String, ByVal ParamArray param() As Object)
        ShowMessage(ConsoleColor.White, message, param)
    End Sub
    ''' <summary>
    ''' Same formatting as ShowMessage, but in red for rejected operator input.
    ''' </summary>
    Private Sub ShowInputError(ByVal message As String, ByVal ParamArray param() As Object)
        Console.ForegroundColor = ConsoleColor.Red
        Console.WriteLine(message, param)
        Console.ResetColor()
    End Sub
    Private Sub ListHeader()
        Console.ForegroundColor = ConsoleColor.Green
        ' The leading space leaves room for ShowSession's alive mark; the three 20-wide columns
        ' match the AdjustLength widths used for each row.
        Console.WriteLine(" {0,3} {1,-20} {2,-20} {3,-20}", "SID", "Form Name", "User Name", "Extension")
        Console.ResetColor()
    End Sub
    '長さを adjust する (日本語により幅できまる)
    Public Shared Function AdjustLength(ByVal pm_text As String, ByVal pm_length As Integer) As String
        ' A null text becomes a column of blanks of the requested width.
        If (pm_text Is Nothing) Then
            Return (New String(" "c, pm_length))
        End If

        ' The loop adds up each character's display width and stops before the first character
        ' that would overflow the width; temp ends as the number of characters that fit.
        Dim temp As Integer = 0
        Dim hankaku As Integer = 0
        Do While (temp < pm_text.Length)
            ' One character at a time, so the byte count measures only that character.
            Dim byteCount() As Byte = ShiftJisEncoding.GetBytes(New Char() {pm_text.Chars(temp)})
            If hankaku + byteCount.Length > pm_length Then
                '指定の長さを超えた場合、Loopを抜く
                Exit Do
            Else
                '１文字づつ半角の個数を計算する(半角の場合は１つ、全角は２つ )
                hankaku += byteCount.Length
                temp += 1
            End If
        Loop

        ' A full column is returned without padding: width 20 with eleven full-width characters
        ' keeps ten, filling 20 exactly.
        If hankaku >= pm_length Then
            Return (pm_text.Substring(0, temp))
        End If
        ' A shorter fit is padded with spaces: "ABC" at width 20 gets 17 spaces, and three
        ' full-width characters at width 5 keep two, which fill 4, plus one space.
        Return (pm_text & New String(" "c, pm_length - hankaku))
    End Function
End Class
End Namespace
