' Implements the local side of a form's exchange with a central process, with the transport itself
' left to k7. Each request wrapper stores its arguments in fields, then calls RequestCentral with
' a request code. RequestCentral serializes the request, sends it through k7 and reads the
' response code. It then handles follow-up codes 92–96 by running a local step and sending 82–86,
' looping until a final code arrives. 豕 and 豐 decode and encode the code-specific payloads through
' shared fields such as 峅, 岻 and 岼, which the wrappers return after the call. The current FormBase
' on baseFB is switched to this form for the whole exchange and restored on normal exit.
Imports System.Threading
Imports System.Windows.Forms
Imports LansaTix.Controls.Design

''' <summary> FrameworkLayerの定義（Local専用）
''' <para>クライアントAPサーバ間通信専用）</para>
''' </summary>
Public MustInherit Class FormLocal
    Inherits FormOnePiece

    ''' <summary> CentralのFormBaseのインスタンスへの参照 </summary>
    Public baseComm As Object
    ''' <summary>
    ''' First argument of nv. 豎 writes it, then 煖 and 煌, as the whole payload of request 61, in
    ''' place of the session id.
    ''' </summary>
    Friend 煬 As String
    Friend 煖 As String
    Friend 煌 As String
    ''' <summary>
    ''' Created by StartWatchTimer, which runs only after the first accepted Watch response. Each
    ''' tick calls MakeItemsCoherent on the UI thread.
    ''' </summary>
    Private watchTimer As Windows.Forms.Timer
    ''' <summary>
    ''' Set only from the response to request 63, or to request 61 when the reply code is 99. nu and
    ''' nv return it after their request.
    ''' </summary>
    Private resultText As String
    ''' <summary>
    ''' Filled by 豕 from a 95 response and passed to 屮 in the 95 follow-up step.
    ''' </summary>
    Private postInputResult As Boolean
    ''' <summary>
    ''' Filled by 豕 from a 96 response. Values 2, 3, 12 and 13 select a step in the 96 follow-up;
    ''' any other value does nothing there.
    ''' </summary>
    Private postFileKind As Byte
    ''' <summary>
    ''' Line value read with postFileKind and passed to 屐 or 屓 for kinds 2 and 3.
    ''' </summary>
    Private postFileLine As Integer

    ''' <summary> 排他制御用予約変数 </summary>
    Friend 煢 As Thread = Nothing
    ''' <summary> (煕設定済み or データ転送処理開始指示が出ている) を表す値 </summary>
    Friend 煦 As Integer = TransferIdle
    ''' <summary> 煕設定済みを表す値 </summary>
    Private Const TransferIdle As Integer = 1
    ''' <summary> データ転送処理開始指示が出ている を表す値 </summary>
    Private Const TransferRequested As Integer = 11

    ''' <summary> ToCentralToGetResponse のセントラルへの転送データ（送信） </summary>
    Friend 熈 As Byte()

    ''' <summary> ToCentralToGetResponse のセントラルからの転送データ（受信） </summary>
    Friend 煕 As Byte()

    ''' <summary>
    ''' Raised by 謗 before request 12. 豕 then reads the extra value 宀 from the next 91 response and
    ''' clears the flag, so only one extra value is read per raise.
    ''' </summary>
    Private readExtraValue As Boolean = False
    ''' <summary> エンドコード (62) 送信済み </summary>
    Private 嵌 As Boolean

    ''' <summary>
    ''' Performs the round trip: receives the serialized request bytes and returns the response
    ''' bytes. The base returns Nothing, so a subclass must override it. RequestCentral wraps the
    ''' result in a MemoryStream, which throws on Nothing.
    ''' </summary>
    Protected Overridable Function k7(ByVal data As Byte()) As Byte()
        Return Nothing
    End Function

    ''' <summary>
    ''' With an owner, copies its central reference and SessionId so every form of the owner talks
    ''' to the same central session. Without an owner, both keep their current values.
    ''' </summary>
    Protected Sub New(ByVal ownerBase As FormBase, ByVal hostForm As Form, ByVal container As System.ComponentModel.IContainer, ByVal firstControl As Control, ByVal secondControl As Control, ByVal firstScrollBar As VScrollBar, ByVal secondScrollBar As VScrollBar)
        MyBase.New(ownerBase, hostForm, container, firstControl, secondControl, firstScrollBar, secondScrollBar)
        If ownerBase IsNot Nothing Then
            baseComm = ownerBase.baseFB.baseComm
            SessionId = ownerBase.SessionId
        End If
    End Sub

    ''' <summary> Watchのタイマプロシージャの起動 </summary>
    Private Sub StartWatchTimer()
        ' A zero or negative interval leaves the timer uncreated, so no ticks occur.
        If watchAliveInterval > 0 Then
            watchTimer = New System.Windows.Forms.Timer()
            AddHandler watchTimer.Tick, AddressOf WatchTimer_Tick
            watchTimer.Start()
        End If
    End Sub

    ''' <summary> Watchのタイマプロシージャ </summary>
    Private Sub WatchTimer_Tick(ByVal sender As Object, ByVal e As EventArgs)
        ' Runs on the UI thread because a Windows.Forms.Timer raises Tick through the message
        ' loop.
        MakeItemsCoherent()
    End Sub

    ''' <summary> データ転送処理(非同期) </summary>
    Private Sub TransferLoop()
        ' Worker side of a handshake guarded by baseFB's monitor. It waits until 煦 becomes
        ' TransferRequested, then runs k7 outside the lock so the requester can block in
        ' Monitor.Wait. It stores the reply in 煕, returns 煦 to TransferIdle and pulses the waiter.
        ' The inner loop re-checks the state after every wake-up, because a pulse only signals
        ' that the state may have changed.
        While True
            Dim waiting As Boolean = True
            While waiting
                SyncLock baseFB
                    If baseFB.煦 = TransferRequested Then
                        waiting = False
                    Else
                        Monitor.Wait(baseFB)
                    End If
                End SyncLock
            End While
            ' Runs without holding the lock, so the requester can wait in the meantime. 熈 must
            ' already hold the request, which the requester sets before switching to
            ' TransferRequested.
            baseFB.煕 = k7(baseFB.熈)
            SyncLock baseFB
                baseFB.煦 = TransferIdle
                Monitor.Pulse(baseFB)
            End SyncLock
        End While
    End Sub

    ''' <summary> セントラル処理結果待ちスレッド中断 </summary>
    Friend Overrides Sub 賤()
        If False AndAlso baseFB.煢 IsNot Nothing Then
            Try
                baseFB.煢.Abort()
                baseFB.煢 = Nothing
            Catch ex As Exception
                DOPL.碪(ex.ToString())
            End Try
        End If
    End Sub

    ''' <summary> セントラルへ処理を依頼し、その結果を得る
    '''         （コントローラ経由）
    ''' </summary>
    ''' <param name="requestCode">要求コード</param>
    Private Sub RequestCentral(ByVal requestCode As Byte)

        ' ┌────────────────┐
        ' │     抑制対応 (閭・閨専用)      │
        ' └────────────────┘
        If Prohibited Then
            ' Returns before any state changes, so the wrappers return whatever 峅, 岻 or 岼 held
            ' from an earlier call.
            Exit Sub
        End If

        ' ======================================================================
        ' 現在のFormBaseの保存
        ' ======================================================================
        Dim savedFormBaseId As Integer = baseFB.CurrentFormBaseId
        Dim savedFormBase As FormBase = baseFB.CurrentFormBase
        ' ======================================================================
        ' 自身のFormBaseを現在のFormBaseとする
        ' ======================================================================
        baseFB.CurrentFormBaseId = FormBaseId
        baseFB.CurrentFormBase = CType(Me, FormBase)

        ' 嶽 is raised around the local hook call in the 94 step, and 瘟 around the 92 and 93
        ' prompts. A central request made from inside those calls is therefore rejected here.
        If 嶽 OrElse 瘟 Then Throw New WorkFrameException("｢Local 処理中に Central 呼び出し (invokeCentral)｣")

        baseFB.CentralLeadResponse = False
        ' Codes below 19 carry the method code. For example, 謖(400) sends request 11, so
        ' RequestResponseCode becomes 411. Codes 19 and above are stored unchanged.
        If requestCode < 19 Then
            baseFB.RequestResponseCode = CShort(requestCode + 狆)
        Else
            baseFB.RequestResponseCode = requestCode
        End If

        ' Runs only when DOPL.祕(za, 44) yields "L". Any exception is routed to k1 with the same
        ' number 145, and 畴(145) runs either way. This pre-send block is repeated before every
        ' follow-up send.
        If DOPL.祕(za, 44) = "L"c Then
            Try
                nz(145)
                t1(False)
            Catch exception As Exception
                k1(145, exception)
            End Try
            畴(145)
        End If

        ' Starts at 1024 bytes and grows as needed. 猊 fills it with the request for this code.
        Dim sendStream As New IO.MemoryStream(1024)
        Dim writer As New IO.BinaryWriter(sendStream)
        猊(requestCode, requestCode, writer)

        If ShowTransferDataSize Then
            DebugOut("■■ 転送バイト数 (上り) : " & DOPL.誥(DOPL.硼(sendStream)))
        End If
        ' Closing the writer also closes the MemoryStream. ToArray still works on a closed
        ' MemoryStream, which is what the send below relies on.
        writer.Close()

        Dim receivedData As Byte()
        Dim rCode As Byte
        ' Each pass sends the current sendStream and processes one reply. Codes 92–96 build a new
        ' sendStream for 82–86 and loop again; every other code ends the loop.
        While True
            If False Then
                If baseFB.煢 Is Nothing Then
                    Dim ts As ThreadStart = New ThreadStart(AddressOf TransferLoop)
                    baseFB.煢 = New Thread(ts)
                    baseFB.煢.Start()
                End If
                SyncLock baseFB
                    ' 転送開始
                    If baseFB.煦 = TransferIdle Then
                        baseFB.熈 = sendStream.ToArray()
                        baseFB.煦 = TransferRequested
                        Monitor.Pulse(baseFB)
                    Else
                        Throw New WorkFrameException("76450,ToCentralToGetResponse")
                    End If
                End SyncLock
                If 嫂 Then
                    Select Case requestCode
                        Case 76
                            Thread.Sleep(1)
                            烽()
                        Case 77
                            Thread.Sleep(1)
                            焉()
                        Case 78
                            Thread.Sleep(1)
                            烙()
                        Case 79
                            Thread.Sleep(1)
                            烝()
                    End Select
                End If
                Dim waiting As Boolean = True
                While waiting
                    SyncLock baseFB
                        If baseFB.煦 = TransferIdle Then
                            waiting = False
                        Else
                            Monitor.Wait(baseFB)
                        End If
                    End SyncLock
                End While
                receivedData = baseFB.煕
            Else
                If 孚 Then
                    ' Both branches hand the same bytes to k7 and wait synchronously for its
                    ' reply.
                    receivedData = k7(sendStream.ToArray())
                Else
                    receivedData = k7(sendStream.ToArray())
                End If
                ' For requests 76–79, the matching local method runs right after the reply
                ' arrives, but only when 嫂 is set.
                If 嫂 Then
                    Select Case requestCode
                        Case 76
                            烽()
                        Case 77
                            焉()
                        Case 78
                            烙()
                        Case 79
                            烝()
                    End Select
                End If
            End If
            ' The request stream is no longer needed once k7 has returned.
            sendStream.Close()
            ' OKMSG500 応答時間 短縮処理
            If 閭 OrElse 閨 Then
                ' 焜 advances 1→2→3 across replies. Stage 1 issues 謖(400), a nested request 11.
                ' Stage 2 sends the end code through baseFB.謐, which sends it at most once. Stage
                ' 3 calls nn.
                Select Case 焜
                    Case 1
                        焜 = 2
                        謖(400)
                    Case 2
                        焜 = 3
                        baseFB.謐(4500)
                    Case 3
                        nn()
                End Select
            End If

            ' The response code comes first in the reply, and the rest is decoded from the same
            ' reader below.
            Dim ms As New IO.MemoryStream(receivedData)
            Dim brd As New IO.BinaryReader(ms)
            rCode = 燧(brd)
            ' Overwritten with the reply code, so after a nested call the value reflects the last
            ' reply received.
            baseFB.RequestResponseCode = rCode

            ' ======================================================================
            '   WatchAliveの開始
            ' ======================================================================
            If Not 孀 Then
                ' Watchの応答を受信した場合
                If requestCode = 61 Then
                    Select Case rCode
                        Case 91, 92, 93, 94, 95, 96
                            ' WatchAlive starts only once per form. It needs request 61, a reply
                            ' code from 91 to 96, and 孀 not set. The interval is the value that
                            ' directly follows the response code.
                            If Not watchAliveFlag Then
                                watchAliveFlag = True
                                watchAliveInterval = ReadUsInt15(brd)  ' WatchAlive発行間隔
                                StartWatchTimer()
                            End If
                    End Select
                End If
            End If

            ' Any code outside 88–96 and 99 is rejected. For 99, CentralLeadResponse keeps the
            ' False set before sending.
            Select Case rCode
                Case 92, 93, 94, 95, 96                    ' セントラルまで続き処理
                    ' Codes 92–96 announce a follow-up step. Each step checks that this flag is
                    ' still True before sending its 82–86 reply.
                    baseFB.CentralLeadResponse = True
                    嶮 = True
                Case 91                                    '  正常完了
                    baseFB.CentralLeadResponse = False
                Case 90
                    baseFB.CentralLeadResponse = False
                    SetMode(1)
                    屮(False, False, False, False)

                Case 89                                    '  類縁処理
                    baseFB.CentralLeadResponse = False
                    SetMode(3)
                    屮(痞, False, True, False)

                Case 88                                    '  類縁処理(中心的)
                    baseFB.CentralLeadResponse = False
                    SetMode(4)
                    屮(痞, False, True, False)
                Case 99

                Case Else
                    Throw New WorkFrameException("58474,ToCentralToGetResponse")
            End Select

            ' Same guarded hook as before sending, but called with True after a reply has been
            ' decoded.
            If DOPL.祕(za, 44) = "L"c Then
                Try
                    nz(145)
                    t1(True)
                Catch exception As Exception
                    k1(145, exception)
                End Try
                畴(145)
            End If

            ' Request 63 accepts only 91. An empty or missing result also switches baseFB to
            ' SingleInstanceMode.
            If requestCode = 63 Then  ' 変数値取得(変換)
                If rCode <> 91 Then
                    Throw New WorkFrameException("58475,ToCentralToGetResponse")
                End If
                resultText = 熄(brd)
                If resultText Is Nothing OrElse resultText.Length = 0 Then
                    baseFB.SingleInstanceMode = True
                End If
            ElseIf requestCode = 61 AndAlso rCode = 99 Then
                resultText = 熄(brd)
                baseFB.SingleInstanceReleased = True
            Else
                Select Case rCode
                    Case 99

                    ' A non-empty message here signals an error from central. An empty one means
                    ' normal completion.
                    Case 88, 89, 90, 91, 92, 93, 94, 95, 96
                        baseFB.SingleInstanceMode = True
                        Dim message As String = 熄(brd)
                        If message IsNot Nothing AndAlso message.Length <> 0 Then

                            ' When DOPL.秕 reports the marker text in the message, one value is
                            ' read and discarded, and the payload is passed to 猗. Except for 61,
                            ' the end code is sent, and nn follows in every case.
                            If DOPL.秕(message, "EmergencyExit") > 0 Then
                                ReadUsInt29(brd)
                                猗(rCode, requestCode, ms, brd)
                                Select Case requestCode
                                    Case 61
                                    Case 63
                                        baseFB.謐(4500)
                                    Case Else
                                        鑵()
                                        baseFB.謐(4500)
                                End Select
                                nn()
                                ' Leaves the response-code Select, so the dialogs are skipped but
                                ' the form id check and the second 猗 pass below still run.
                                Exit Select
                            End If

                            Dim errForm As New ExceptionForm(CType(Me, FormBase))
                            ' A leading "(" carries a code. The text up to the ")" found by DOPL.秕
                            ' becomes colcode, and the remainder becomes the message shown.
                            If message.StartsWith("(") Then
                                Dim colcode As String = String.Empty
                                Dim cpos As Integer = DOPL.秕(message, ")")
                                If cpos > 0 Then
                                    colcode = DOPL.諠(message, 2, cpos - 2)
                                    message = DOPL.諠(message, cpos + 1)
                                End If

                                FormPlatform.SetFmText(errForm, "例外発生 - " & MyTitle)
                                鑼(errForm.璞, "処置のされていない例外がセントラル側で発生しました。")
                                鑼(errForm.txtDetail, message)
                                Dim answer As DialogResult = DialogResult.None
                                ' 瓊 picks the outcome: 0 shows the dialog modally, 1 counts as OK
                                ' and 2 as Abort. Any other value leaves None.
                                Select Case 瓊(5, Nothing, message)
                                    Case 0
                                        ModalFlag = True
                                        answer = errForm.ShowDialog(CType(myForm, IWin32Window))
                                        ModalFlag = False
                                    Case 1
                                        answer = DialogResult.OK
                                    Case 2
                                        answer = DialogResult.Abort
                                End Select
                                errForm.Dispose()
                                errForm = Nothing
                                ' Only Abort ends the session. Even then, the two codes
                                ' DOPL.誥(140) and DOPL.誥(35) are exempt.
                                If answer = DialogResult.Abort _
                                AndAlso (colcode.Equals(DOPL.誥(140)) = False AndAlso _
                                         colcode.Equals(DOPL.誥(35)) = False) Then
                                    鑵()
                                    baseFB.謐(4500)
                                    nn()
                                End If
                            Else
                                ' Without a code prefix, the skip button is hidden. The dialog
                                ' appears only when 瓊(3, …) returns 0, and the end code and nn
                                ' follow whether or not it was shown.
                                DOPL.SetVisible(errForm.btnSkip, False)
                                鑼(errForm.btnStop, "停止(&Q)")
                                FormPlatform.SetFmText(errForm, "")
                                鑼(errForm.璞, "セントラル側で異常状態が発生しました。調査のためにご連絡をお願いいたします。")
                                鑼(errForm.txtDetail, message)
                                If 瓊(3, Nothing, message) = 0 Then
                                    ModalFlag = True
                                    errForm.ShowDialog(CType(myForm, IWin32Window))
                                    ModalFlag = False
                                End If
                                errForm.Dispose()
                                errForm = Nothing

                                baseFB.謐(4500)
                                nn()
                            End If
                        Else
                            ' A 61 request that completes with no message marks baseFB for
                            ' disposal.
                            If requestCode = 61 Then
                                baseFB.DisposePending = True
                            End If
                        End If
                    Case Else
                        Throw New WorkFrameException("58485,ToCentralToGetResponse")
                End Select

                ' The form id travels as value plus one, so a wire value of 1 means id 0. It must
                ' equal this form's id. A 99 reply that reaches this point, from a request other
                ' than 61 or 63, is rejected in the Case Else.
                Dim formBaseIdFromCentral As Integer = ReadUsInt29(brd) - 1
                Select Case rCode
                    Case 88, 89, 90, 91, 92, 93, 94, 95, 96
                        If formBaseIdFromCentral <> FormBaseId Then
                            Throw New WorkFrameException("58493,ToCentralToGetResponse")
                        End If
                    Case Else
                        Throw New WorkFrameException("58495,ToCentralToGetResponse")
                End Select
                '==========================================
                '★ OK Deserialize後処理
                '==========================================
                猗(rCode, requestCode, ms, brd)

                ' A negative Px with a non-negative Tx is first derived through 鑷. Px then selects
                ' a range. For example, with BodyPx 10 and BodyV 4, a Px of 19 calls 疆(2), while
                ' the ranges below BodyPx and from TailPx to PrpC reset De, De2, PxDe and PxEDe. A
                ' Px at or beyond PrpC leaves these values unchanged.
                If Tx >= 0 AndAlso Px < 0 Then
                    Px = 鑷(Tx)
                End If
                If Px = -1 Then
                    De = 0
                    De2 = -1
                    PxDe = 0
                    PxEDe = 0
                ElseIf Px < BodyPx Then
                    De = 0
                    De2 = -1
                    PxDe = 0
                    PxEDe = 0
                ElseIf Px < EBodyPx Then
                    疆((Px - BodyPx) \ BodyV)
                ElseIf Px < TailPx Then
                    疆((Px - EBodyPx) \ EBodyV)
                ElseIf Px < PrpC Then
                    De = 0
                    De2 = -1
                    PxDe = 0
                    PxEDe = 0
                End If
                Qx = GetQxFromPx(Px)
            End If
            ' Also closes ms, since BinaryReader.Close closes its stream.
            brd.Close()
            Dim done As Boolean = False
            Select Case rCode
                ' The prompt fields come from the 92 payload decoded by 豕. The choice is stored in
                ' 猥 and sent back as request 82. 瘟 blocks nested central calls while the prompt is
                ' open.
                Case 92 ' Needpostはセントラル処理結果を要求
                    ModalFlag = True
                    瘟 = True
                    猥 = CInt(豁(CType(myForm, IWin32Window), 默, CType(獏, MsgBoxStyle), 獎, 猾))
                    瘟 = False
                    ModalFlag = False

                    ' From here every follow-up step sends a code of its own: 82–86 for 92–96.
                    baseFB.RequestResponseCode = 82
                    If baseFB.CentralLeadResponse = False Then
                        Throw New WorkFrameException("58511,ToCentralToGetResponse")
                    End If
                    If DOPL.祕(za, 44) = "L"c Then
                        Try
                            nz(145)
                            t1(False)
                        Catch exception As Exception
                            k1(145, exception)
                        End Try
                        畴(145)
                    End If

                    ' The loop sends this new stream on its next pass.
                    sendStream = New IO.MemoryStream(1024)
                    writer = New IO.BinaryWriter(sendStream)
                    猊(82, 82, writer)
                    writer.Close()
                    嶮 = False

                ' Same pattern as 92: the text from the 93 payload goes to 譽, and the answer 猯 is
                ' sent with request 83.
                Case 93
                    ModalFlag = True
                    瘟 = True
                    猯 = 譽(猩)
                    瘟 = False
                    ModalFlag = False

                    baseFB.RequestResponseCode = 83
                    If baseFB.CentralLeadResponse = False Then
                        Throw New WorkFrameException("58512,ToCentralToGetResponse")
                    End If
                    If DOPL.祕(za, 44) = "L"c Then
                        Try
                            nz(145)
                            t1(False)
                        Catch exception As Exception
                            k1(145, exception)
                        End Try
                        畴(145)
                    End If

                    sendStream = New IO.MemoryStream(1024)
                    writer = New IO.BinaryWriter(sendStream)
                    猊(83, 83, writer)
                    writer.Close()
                    嶮 = False

                ' The Qx derived from 猴 chooses the hook. A negative value uses h6, provided
                ' DOPL.祕(za, 42) yields "L"; otherwise jd is used. A failure sets the result 猖 to
                ' Nothing and clears 嶽, so later central calls are not rejected.
                Case 94
                    Qx = GetQxFromPx(猴)
                    PxDe = BodyV * De
                    PxEDe = EBodyV * De
                    If Qx < 0 Then
                        If DOPL.祕(za, 42) = "L"c Then
                            疂 = 疔
                            Try
                                nz(143)
                                嶽 = True
                                猖 = h6(猝)
                                嶽 = False
                            Catch exception As Exception
                                k1(143, exception)
                                猖 = Nothing
                                嶽 = False
                            End Try
                            疉(143)
                        Else
                            ' 04/06/08 VB移植 ConversionError
                            '  処置：元VBのCallByName相当画面関数変換方法調査
                            Throw New WorkFrameException("｢存在しない画面フックメソッド Local の呼び出し (invokeLocal)｣")
                        End If
                    Else
                        疂 = 疔
                        Try
                            疥(38)
                            嶽 = True
                            猖 = jd(猝)
                            嶽 = False
                        Catch exception As Exception
                            k1(38, exception)
                            猖 = Nothing
                            嶽 = False
                        End Try
                        疉(38)
                    End If
                    baseFB.RequestResponseCode = 84
                    If baseFB.CentralLeadResponse = False Then
                        Throw New WorkFrameException("58513,ToCentralToGetResponse")
                    End If
                    If DOPL.祕(za, 44) = "L"c Then
                        Try
                            nz(145)
                            t1(False)
                        Catch exception As Exception
                            k1(145, exception)
                        End Try
                        畴(145)
                    End If

                    sendStream = New IO.MemoryStream(1024)
                    writer = New IO.BinaryWriter(sendStream)
                    猊(84, 84, writer)
                    writer.Close()
                    嶮 = False

                ' Applies the boolean from the 95 payload through 屮 before answering with 85.
                Case 95
                    Qx = GetQxFromPx(Px)
                    PxDe = BodyV * De
                    PxEDe = EBodyV * De
                    屮(postInputResult, False, False, False)

                    baseFB.RequestResponseCode = 85
                    If baseFB.CentralLeadResponse = False Then
                        Throw New WorkFrameException("58514,ToCentralToGetResponse")
                    End If
                    If DOPL.祕(za, 44) = "L"c Then
                        Try
                            nz(145)
                            t1(False)
                        Catch exception As Exception
                            k1(145, exception)
                        End Try
                        畴(145)
                    End If

                    sendStream = New IO.MemoryStream(1024)
                    writer = New IO.BinaryWriter(sendStream)
                    猊(85, 85, writer)
                    writer.Close()
                    嶮 = False

                ' The kind from the 96 payload selects the local step. Kinds 12 and 13 reload the
                ' range between BodyPx and EBodyPx, or between EBodyPx and TailPx.
                Case 96
                    Qx = GetQxFromPx(Px)
                    PxDe = BodyV * De
                    PxEDe = EBodyV * De
                    Select Case postFileKind
                        Case 2
                            If Px < BodyPx AndAlso Px >= EBodyPx Then Throw New WorkFrameException("58496,ToCentralToGetResponse")
                            屐(postFileLine, 0)
                            InitValStatus = 0
                        Case 3
                            If Px < EBodyPx AndAlso Px >= TailPx Then Throw New WorkFrameException("58497,ToCentralToGetResponse")
                            屓(postFileLine, 0)
                            InitValStatus = 0
                        Case 12
                            孱()
                            齎(BodyPx, EBodyPx)
                            貶(0, False)
                            疇 = True
                            赱(True, True)
                            疇 = False
                        Case 13
                            屏()
                            齎(EBodyPx, TailPx)
                            賈(0, False)
                            疇 = True
                            赳(True, True)
                            疇 = False
                    End Select

                    baseFB.RequestResponseCode = 86
                    If baseFB.CentralLeadResponse = False Then
                        Throw New WorkFrameException("58515,ToCentralToGetResponse")
                    End If
                    If DOPL.祕(za, 44) = "L"c Then
                        Try
                            nz(145)
                            t1(False)
                        Catch exception As Exception
                            k1(145, exception)
                        End Try
                        畴(145)
                    End If

                    sendStream = New IO.MemoryStream(1024)
                    writer = New IO.BinaryWriter(sendStream)
                    猊(86, 86, writer)
                    writer.Close()
                    嶮 = False
                ' Codes 88–91 and 99 end the exchange.
                Case Else
                    done = True
            End Select
            If done Then
                Exit While
            End If
        End While
        ' Nested requests must have restored this form as current before this point; otherwise the
        ' exchange is rejected.
        If baseFB.CurrentFormBaseId <> FormBaseId Then
            Throw New WorkFrameException("58499,ToCentralToGetResponse")
        End If
        baseFB.CurrentFormBaseId = savedFormBaseId
        baseFB.CurrentFormBase = savedFormBase
    End Sub


    ''' <summary>
    ''' Request 63 sends no method code, so the 300 only affects nothing beyond 狆 itself. Empty or
    ''' missing text from central also sets 屆.
    ''' </summary>
    Protected Function nu(ByVal name As String, ByVal index As Integer, ByVal defaultValue As String) As String
        狆 = 300
        PieceKey1 = String.Empty
        PieceKey2 = name
        PieceNo = index
        PieceName = defaultValue
        RequestCentral(63)
        If resultText Is Nothing OrElse resultText.Length = 0 Then
            屆 = True
        End If

        Return resultText
    End Function

    ''' <summary>
    ''' Same result handling as nu. The three strings become the payload of request 61.
    ''' </summary>
    Protected Function nv(ByVal first As String, ByVal second As String, ByVal third As String) As String
        狆 = 300
        煬 = first
        煖 = second
        煌 = third
        RequestCentral(61)
        If resultText Is Nothing OrElse resultText.Length = 0 Then
            屆 = True
        End If
        Return resultText
    End Function

    ''' <summary>
    ''' Px is shifted to the same column in row De only for the duration of the call, then restored.
    ''' With BodyPx 10, BodyV 4, Px 15 and De 2, cx is 1 and Px becomes 19. Values outside the body
    ''' ranges pass through unchanged.
    ''' </summary>
    Protected Sub np(ByVal funcCode As Integer)
        Dim RealPx As Integer = Px
        If Px < BodyPx Then
        ElseIf Px < EBodyPx Then
            Dim cx As Integer = (Px - BodyPx) Mod BodyV
            Px = cx + BodyPx + BodyV * De
        ElseIf Px < TailPx Then
            Dim cx As Integer = (Px - EBodyPx) Mod EBodyV
            Px = cx + EBodyPx + EBodyV * De
        End If
        賺(4600, CShort(funcCode), 寫, RecalcMode)
        Px = RealPx
    End Sub

    ''' <summary>
    ''' Request 11 is below 19, so the method code is added to the response code and also written by
    ''' WriteMethodCode.
    ''' </summary>
    Friend Overrides Sub 謖(ByVal methodCode As Short)
        狆 = methodCode
        RequestCentral(11)
    End Sub

    ''' <summary>
    ''' Returns 峅, which 豕 fills only when the reply's selector is 1. Otherwise the previous value
    ''' is returned.
    ''' </summary>
    Friend Overrides Function 謗(ByVal methodCode As Short, ByVal value As Short, ByVal text As String) As Integer
        readExtraValue = True
        狆 = methodCode
        犲 = value
        犢 = text
        RequestCentral(12)
        Return 峅
    End Function

    ''' <summary>
    ''' All of these wrappers follow the same pattern: store the arguments in the fields that 豐
    ''' writes for their code, call RequestCentral, and return 峅.
    ''' </summary>
    Friend Overrides Function 跏(ByVal methodCode As Short, ByVal interval As Integer, ByVal flag As Boolean, ByVal value As Short) As Integer
        狆 = methodCode
        狃 = interval
        牀 = flag
        爿 = value
        RequestCentral(16)
        Return 峅
    End Function

    Friend Overrides Function 賺(ByVal methodCode As Short, ByVal value As Short, ByVal flag1 As Boolean, ByVal flag2 As Boolean) As Integer
        狆 = methodCode
        犲 = value
        犹 = flag1
        犒 = flag2
        RequestCentral(13)
        Return 峅
    End Function

    Friend Overrides Function 賻(ByVal methodCode As Short, ByVal interval As Integer) As Integer
        狆 = methodCode
        狃 = interval
        RequestCentral(17)
        Return 峅
    End Function

    ''' <summary>
    ''' Same request 14 and payload as 謠.
    ''' </summary>
    Friend Overrides Sub 謚(ByVal methodCode As Short, ByVal flag As Boolean)
        狆 = methodCode
        犹 = flag
        RequestCentral(14)
    End Sub

    Friend Overrides Sub 謠(ByVal methodCode As Short, ByVal flag As Boolean)
        狆 = methodCode
        犹 = flag
        RequestCentral(14)
    End Sub

    ''' <summary>
    ''' Returns 岻, which 豕 sets from selector 20, or clears to Nothing for 21.
    ''' </summary>
    Friend Overrides Function 謫(ByVal methodCode As Short, ByVal value As Short, ByVal argument As Object) As Object
        狆 = methodCode
        犲 = value
        犖 = argument
        RequestCentral(15)
        Return 岻
    End Function

    Friend Overrides Sub 諡(ByVal methodCode As Short)
        狆 = methodCode
        ' Request 64 carries only the method code.
        RequestCentral(64)
    End Sub


    ' エンドコード送信済みの場合はデータ送信を行わない
    Friend Overrides Sub 謐(ByVal methodCode As Short)
        ' 嵌 is never cleared here, so each instance sends request 62 at most once. It is set
        ' before the call, so a nested call reaching this method returns at once.
        If 嵌 Then
            '既にエンドコードを転送済みなら何もしない
            Exit Sub
        End If
        嵌 = True

        狆 = methodCode
        RequestCentral(62)
    End Sub

    Friend Overrides Sub 謳(ByVal first As Boolean, ByVal second As Boolean)
        ' The two flags form a two-bit value: True/False gives 2, and True/True gives 3.
        Dim mode As Integer
        If first Then
            mode = 2
        Else
            mode = 0
        End If
        If second Then
            mode += 1
        End If
        犲 = CShort(mode)
        RequestCentral(71)
    End Sub

    ''' <summary>
    ''' The five values are written in this order for request 72.
    ''' </summary>
    Friend Overrides Function 鞫(ByVal bunch As Byte, ByVal lineNo As Short, ByVal flag As Boolean, ByVal value As Short, ByVal count As Integer) As Integer
        牋 = bunch
        牆 = lineNo
        牀 = flag
        爿 = value
        爼 = count
        RequestCentral(72)
        Return 峅
    End Function

    Friend Overrides Function 謾(ByVal first As Boolean, ByVal second As Boolean) As Integer
        犹 = first
        犧 = second
        RequestCentral(73)

        Return 峅
    End Function

    Friend Overrides Function 謦(ByVal bunch As Byte, ByVal lineNo As Short, ByVal flag As Boolean) As Integer
        牋 = bunch
        牆 = lineNo
        婉 = flag
        RequestCentral(74)

        Return 峅
    End Function

    ''' <summary>
    ''' With 嫂 set, RequestCentral also calls 烽 after the reply. Requests 77–79 do the same with
    ''' their own methods.
    ''' </summary>
    Friend Overrides Function 謨() As Integer
        RequestCentral(76)
        Return 峅
    End Function

    Friend Overrides Function 譁() As Integer
        RequestCentral(77)
        Return 峅
    End Function

    ''' <summary>
    ''' CShort throws OverflowException for values outside the Int16 range.
    ''' </summary>
    Friend Overrides Function 譌(ByVal first As Integer, ByVal second As Integer) As Integer
        犇 = CShort(first)
        犁 = CShort(second)
        RequestCentral(78)
        Return 峅
    End Function

    Friend Overrides Function 譏() As Integer
        RequestCentral(79)
        Return 峅
    End Function

    ''' <summary>
    ''' Returns 岼, which 豕 reads for selector 3.
    ''' </summary>
    Protected Function nw(ByVal logicalName As String) As Boolean
        爻 = logicalName
        RequestCentral(66)
        Return 岼
    End Function


    ''' <summary>
    ''' Decodes the code-specific part of a reply. For 88–91, a selector sent as value plus one
    ''' picks the result field: a wire 2 gives 1, which reads 峅. Codes 92–96 store the inputs for
    ''' the follow-up steps.
    ''' </summary>
    Friend Overrides Sub 豕(ByVal responseCode As Byte, ByVal reader As IO.BinaryReader, ByVal stream As IO.MemoryStream)

        Select Case responseCode
            Case 88, 89, 90, 91
                岾 = CShort((ReadUsInt15(reader) - 1))
                Select Case 岾
                    Case 1
                        峅 = 燼(reader)
                    Case 4
                        岷 = ReadStreamLong(reader)
                    Case 10
                        岶 = 熄(reader)
                    Case 11
                        岶 = Nothing
                    Case 3
                        岼 = ReadStreamBoolean(reader)
                    Case 21
                        岻 = Nothing
                    Case 20
                        岻 = 爬(reader)
                    Case -1
                        ' ここに来る場合は、 自身から自身を 呼び出した場合
                    Case Else
                        Throw New WorkFrameException("72885,DeSerializePostHelper")

                End Select
            Case 92
                默 = 熄(reader)
                獏 = ReadUsInt29(reader)
                獎 = 熄(reader)
                猾 = 爬(reader)
            Case 93
                猩 = 熄(reader)
            Case 94
                猴 = (ReadUsInt29(reader) - 1)
                猝 = 爬(reader)
            Case 95
                postInputResult = ReadStreamBoolean(reader)
            Case 96
                postFileKind = 燧(reader)
                postFileLine = ReadUsInt29(reader)
            Case Else
                Throw New WorkFrameException("72887,DeSerializePostHelper")

        End Select


        ' RECALC #0063_0064
        If readExtraValue AndAlso responseCode = 91 Then
            readExtraValue = False
            宀 = 爬(reader)
        End If

        崋 = ReadUsInt15(reader)
        ' A list of property entries ended by a zero byte. Each entry is a code byte followed by a
        ' name.
        Dim propertyCode As Byte = ReadStreamByte(reader)
        While propertyCode <> &H0
            Dim objectControlPair As String = 熄(reader)
            Dim ht_obj As Object = 灑(objectControlPair)
            Dim bf As Boolean = False
            ' The low bit carries the new state. For example, &H21 sets Visible to True and &H20
            ' sets it to False, while &H10 and &H11 do the same for Enabled.
            If (propertyCode Mod &H2) = 1 Then
                bf = True
                propertyCode = CByte((propertyCode - &H1))
            End If
            Dim seq As Integer = 0
            Dim objKey As String = objectControlPair & "_" & DOPL.誥(seq)
            Dim ht_ctrl As Object
            ' When the plain name yields nothing, keys name_0, name_1 and so on are tried in turn.
            ' Each hit is applied, stopping at the first miss.
            If ht_obj Is Nothing Then
                ht_ctrl = 灑(objKey)
            Else
                ht_ctrl = ht_obj
            End If
            If ht_ctrl Is Nothing Then
                ' Reports a missing control only for the Enabled and Visible codes. Unknown codes
                ' are skipped silently.
                If propertyCode = &H10 Then
                    豁(CType(myForm, IWin32Window), DOPL.舂() & "FormBase のメソッド SetEnabled で指定されたコントロール '" & objectControlPair & "' が見つかりません。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
                ElseIf propertyCode = &H20 Then
                    豁(CType(myForm, IWin32Window), DOPL.舂() & "FormBase のメソッド SetVisible で指定されたコントロール '" & objectControlPair & "' が見つかりません。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
                End If
            Else
                While ht_ctrl IsNot Nothing
                    ' With 濔 set, the change is queued as a PropertyBlock through 埖 instead of
                    ' being applied at once.
                    If 濔 Then
                        Dim pb As New FormSuper.PropertyBlock(ht_ctrl, bf, propertyCode)
                        埖(pb)
                    Else
                        If TypeOf ht_ctrl Is Control Then
                            If propertyCode = &H10 Then
                                DOPL.SetEnabled(CType(ht_ctrl, Control), bf)
                            ElseIf propertyCode = &H20 Then
                                DOPL.SetVisible(CType(ht_ctrl, Control), bf)
                            End If
                        ElseIf TypeOf ht_ctrl Is MenuItem Then
                            If propertyCode = &H10 Then
                                DOPL.SetEnabled(CType(ht_ctrl, MenuItem), bf)
                            ElseIf propertyCode = &H20 Then
                                DOPL.SetVisible(CType(ht_ctrl, MenuItem), bf)
                            End If
                        ElseIf TypeOf ht_ctrl Is ToolStripItem Then
                            If propertyCode = &H10 Then
                                CType(ht_ctrl, ToolStripItem).Enabled = bf
                            ElseIf propertyCode = &H20 Then
                                CType(ht_ctrl, ToolStripItem).Visible = bf
                            End If

                        End If
                    End If
                    ' A direct hit is applied only once. Only suffixed keys continue the search.
                    If ht_obj Is Nothing Then
                        seq += 1
                        objKey = objectControlPair & "_" & DOPL.誥(seq)
                        ht_ctrl = 灑(objKey)
                    Else
                        ht_ctrl = Nothing
                    End If
                End While
            End If
            propertyCode = ReadStreamByte(reader)
        End While

        ' When the two DOPL stream values differ, a session id follows. A negative id is rejected.
        If DOPL.碚(stream) <> DOPL.碌(stream) Then
            SessionId = ReadStreamInteger(reader)
            ' 04/03/08 VB移植
            '   38 LOGIC DEFECT
            '   処置：ロジック変更
            If SessionId < 0 Then
                Throw New WorkFrameException("72888,DeSerializePostHelper")
            End If
        End If
        ' Any difference left after the optional session id is treated as a malformed reply.
        If DOPL.碚(stream) <> DOPL.碌(stream) Then
            Throw New WorkFrameException("72889,DeSerializePostHelper")
        End If

    End Sub

    ''' <summary>
    ''' Request 61 sends the three nv strings instead of a session id. Otherwise, baseFB's id is
    ''' written when parentFB has a non-negative id, or else this form's own non-negative id. With
    ''' neither, nothing is written.
    ''' </summary>
    Friend Overrides Sub 豎(ByVal requestCode As Byte, ByVal writer As IO.BinaryWriter)

        If requestCode = 61 Then
            WriteStreamString(writer, 煬)
            WriteStreamString(writer, 煖)
            WriteStreamString(writer, 煌)
        Else
            If parentFB IsNot Nothing AndAlso parentFB.SessionId >= 0 Then
                WriteStreamInteger(writer, baseFB.SessionId)
            ElseIf SessionId >= 0 Then
                WriteStreamInteger(writer, SessionId)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the payload for each request code in a fixed field order that central must read the
    ''' same way. Codes 61, 63, 76, 77 and 79 carry nothing, and unknown codes throw.
    ''' </summary>
    Friend Overrides Sub 豐(ByVal requestCode As Byte, ByVal writer As IO.BinaryWriter)
        Select Case requestCode
            Case 61
            Case 63
            Case 62
                WriteMethodCode(writer)
            Case 64
                WriteMethodCode(writer)
            Case 11
                WriteMethodCode(writer)
            Case 12
                WriteMethodCode(writer)
                燔(writer, 犲)
                ' A missing text is sent as an empty string.
                If 犢 Is Nothing Then
                    WriteStreamString(writer, String.Empty)
                Else
                    WriteStreamString(writer, 犢)
                End If
            Case 16
                WriteMethodCode(writer)
                爐(writer, 狃)
                燠(writer, 牀)
                燔(writer, 爿)
            Case 13
                WriteMethodCode(writer)
                燔(writer, 犲)
                燠(writer, 犹)
                燠(writer, 犒)
            Case 17
                WriteMethodCode(writer)
                爐(writer, 狃)
            Case 14
                WriteMethodCode(writer)
                燠(writer, 犹)
            Case 15
                WriteMethodCode(writer)
                燔(writer, 犲)
                爰(writer, 犖)
            Case 71
                燔(writer, 犲)
            Case 72
                燬(writer, 牋)
                燔(writer, 牆)
                燠(writer, 牀)
                燔(writer, 爿)
                WriteUsInt29(writer, 爼)
            Case 73
                燠(writer, 犹)
                燠(writer, 犧)
            Case 74
                燬(writer, 牋)
                燔(writer, 牆)
                燠(writer, 牀)
                燔(writer, 爿)
                燠(writer, 婉)
                If FormLclCnt.論理ラインの実行を1行ずつ詳細に表示する Then DOPL.碪("  recalcingBunch=" & DOPL.誥(CInt(牋)))
                If FormLclCnt.論理ラインの実行を1行ずつ詳細に表示する Then DOPL.碪("  *(lineno)=" & DOPL.誥(CInt(牆)))
            Case 66
                WriteStreamString(writer, 爻)
            ' Each follow-up answer, 82–86, starts with the combined 閭/閨 flag, followed by its own
            ' result.
            Case 82
                燠(writer, 閭 OrElse 閨)
                WriteUsInt29(writer, 猥)
            Case 83
                燠(writer, 閭 OrElse 閨)
                燠(writer, 猯)
            Case 84
                燠(writer, 閭 OrElse 閨)
                爰(writer, 猖)
            Case 85
                燠(writer, 閭 OrElse 閨)
            Case 86
                燠(writer, 閭 OrElse 閨)
            Case 76
            Case 77
            Case 78
                燔(writer, 犇)
                燔(writer, 犁)
            Case 79
            Case Else
                Throw New WorkFrameException("76897,SerializePostHelper")
        End Select
    End Sub

    ''' <summary>
    ''' 狆 must be a whole multiple of 100, and only the quotient is sent: 4600 is written as 46,
    ''' while 4650 throws.
    ''' </summary>
    Private Sub WriteMethodCode(ByVal writer As IO.BinaryWriter)
        If 狆 Mod 100 <> 0 Then
            Throw New WorkFrameException("71810,WriteMethodCode")
        End If
        WriteUsInt15(writer, CShort((狆 \ 100)))
    End Sub

End Class
