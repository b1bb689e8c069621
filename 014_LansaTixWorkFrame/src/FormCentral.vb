' Runs the central side of a form that answers binary requests from a local client. `request` is
' the entry point and must be called on the root instance. Codes 62 and 64, and every code once
' the worker thread is gone or 孕 is false, are handled inline by `standingUp`. Other codes go to a
' background thread (`BGThreadProcess`) through the `bgStage` state, which both threads guard with
' `SyncLock baseFB` and `Monitor.Wait`/`Pulse`. When hook code calls back to the client (`贇`, `贅`,
' `贊`, `譽`, `invokeLocalHelper`), `invokeLocalSide` parks the worker. `request` then returns a
' central-lead response with code 92–96, and the client's follow-up codes 82–86 resume the worker.
' `standingUp` decodes a request, positions the focus row from Px, runs `invokeHookMethod` or a
' row manager, and serializes the reply.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Threading

Public MustInherit Class FormCentral

    Inherits DriverCentral

    Public ClientInfo As String = String.Empty

    ''' <summary>
    ''' Grace period in minutes added to watchAliveInterval by IsLocalAlive. With an interval of 10,
    ''' the local side still counts as alive while its last request was under 15 minutes ago.
    ''' </summary>
    Public Const WATCH_ALIVE_DELAY As Integer = 5

    Protected parmWLE As Object = Nothing
    ''' <summary>
    ''' Read from the stream as the first value of each follow-up code 82–86. Once true, 譽 returns 猯
    ''' without contacting the client, and invokeLocalSide and invokeLocalHelper refuse to start.
    ''' </summary>
    Friend ifFinishing As Boolean = False
    ''' <summary>
    ''' Stamped by request only while watchAliveInterval is positive, and compared against the
    ''' current time in IsLocalAlive.
    ''' </summary>
    Private lastLocalAccessTime As DateTime
    ''' <summary>
    ''' Set once through InformAssembly. Request code 63 in 豕 creates the new instance from it by
    ''' name (PieceKey2) and then passes it on to that instance.
    ''' </summary>
    Private informedAssembly As System.Reflection.Assembly
    ''' <summary>
    ''' Becomes true only in initializeCentralSideCtl. Until then invokeLocalSide throws, so
    ''' callbacks to the client need that setup first.
    ''' </summary>
    Private centralLeadReady As Boolean = False
    ''' <summary>
    ''' Created lazily by request and read through baseFB by the worker and by KillThread, so the
    ''' value held on the root instance is the one that counts.
    ''' </summary>
    Friend centralSideBGThread As Thread = Nothing
    ''' <summary>
    ''' Set by KillThread after a successful Abort. From then on request stops handing work to the
    ''' worker and processes every code inline.
    ''' </summary>
    Friend ifTerminatedCentralSideBGThread As Boolean = False
    ''' <summary>
    ''' Worker hand-off state, read and written only under SyncLock baseFB. It starts idle, becomes
    ''' requested when request hands over a code, and either becomes finished when standingUp
    ''' returns or a hook stage when invokeLocalSide calls out. A hook stage becomes local-done when
    ''' the matching follow-up arrives, then goes back to requested. request resets finished to
    ''' idle.
    ''' </summary>
    Friend bgStage As Integer = BG_IDLE

    ''' <summary>
    ''' Values of bgStage. BG_DEFINE_CENTRAL_HOOK through BG_SET_THREAD_PRIORITY each pair one
    ''' central-lead response (92–96) with one accepted follow-up code (82–86), in the same order.
    ''' </summary>
    Private Const BG_IDLE As Integer = 1
    Private Const BG_REQUESTED As Integer = 11
    Private Const BG_LOCAL_DONE As Integer = 22
    Private Const BG_FINISHED As Integer = 111
    Private Const BG_DEFINE_CENTRAL_HOOK As Integer = 222
    Private Const BG_JUMP_TO_CLIENT_HOOK As Integer = 333
    Private Const BG_INVOKE_LOCAL As Integer = 444
    Private Const BG_SET_REAL_SESSION_ID As Integer = 555
    Private Const BG_SET_THREAD_PRIORITY As Integer = 666

    ''' <summary>
    ''' The five Friend fields below are hand-off slots. request fills them on the caller's thread
    ''' under the lock, and the worker and invokeLocalSide read them back through baseFB.
    ''' </summary>
    Friend centralSideRequestCode As Byte
    Friend centralSideUpstream As MemoryStream
    Friend asyn_reader As BinaryReader
    Friend centralResponseBuff As Byte()
    Friend centralSideBgFB As FormBase
    ''' <summary>
    ''' Session id passed to the three-argument request; the two-argument overload passes -1. 豐
    ''' appends it to a response only when it is zero or more, and invokeLocalSide clears it to -1
    ''' before processing a follow-up.
    ''' </summary>
    Private requestSessionId As Integer
    ''' <summary>
    ''' Applied to the worker thread only when request first creates it. Later changes do not affect
    ''' a running worker.
    ''' </summary>
    Public ThreadPriority As System.Threading.ThreadPriority = System.Threading.ThreadPriority.Normal
    ''' <summary>
    ''' The three saved_ fields are captured by 贅 and 贊 and written back out by 豐 for service codes
    ''' 95 and 96.
    ''' </summary>
    Private saved_prevow As Boolean
    Private saved_priority As Byte
    Private saved_myId As Integer
    ''' <summary>
    ''' Service code passed to 猊 when standingUp builds a response. invokeHookMethod lowers it to
    ''' 90, 89 or 88 for certain hooks, and standingUp sets it back to 91 after each response, so an
    ''' override lasts for one answer only.
    ''' </summary>
    Private responseServiceCode As Byte = 91
    ''' <summary>
    ''' Set by getTargetFB: the wire value minus one, or -1 for code 65. For code 63, 豕 requires the
    ''' newly created instance's FormBaseId to equal it.
    ''' </summary>
    Private targetFBId As Integer
    ''' <summary>
    ''' Count and total milliseconds for hook codes 2300 and 100, accumulated in standingUp.
    ''' GetSystemInfo exposes only the two counts.
    ''' </summary>
    Private countOfCheck As Long = 0
    Private durationOfCheck As Long = 0
    Private countOfAppend As Long = 0
    Private durationOfAppend As Long = 0
    Private fStopw As New Stopwatch()
    ''' <summary>
    ''' Makes the exit handling of hooks 4400 and 4500 run at most once per instance, even if the
    ''' client repeats the request.
    ''' </summary>
    Private exitProcessed As Boolean = False
    ''' <summary>
    ''' Set after hook 2300 runs. 豐 appends 宀 to the next code-91 serialization and then clears the
    ''' flag.
    ''' </summary>
    Private sendHookValue As Boolean = False
    ''' <summary>
    ''' Filled from the code-78 stream, with the E copies given the same values. 跋 uses these to
    ''' choose the row and kind to restore.
    ''' </summary>
    Private oldBeforePxDe As Integer
    Private oldBeforePxDeE As Integer
    Private oldBeforePxDeKind As Integer = 0
    Private oldBeforePxDeKindE As Integer = 0
    ''' <summary>
    ''' The only kind 跋 accepts. Any other recorded kind makes the undo throw.
    ''' </summary>
    Private Const PX_KIND_BODY As Integer = 2
    ''' <summary>
    ''' Also serves as its own lock object, so adding, removing and raising never overlap across
    ''' threads.
    ''' </summary>
    Private handleAppEvents As New List(Of IAppEventHandler)

    ''' <summary>
    ''' Default check for an instance created through request code 63. It receives the rest of the
    ''' upstream. Nothing or an empty string means success, and any other text becomes part of the
    ''' exception 豕 throws.
    ''' </summary>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Overridable Function VerifyAndInitialize(ByVal pm_stream As MemoryStream) As String
        Return Nothing
    End Function

    ''' <summary>
    ''' When nonzero, standingUp sleeps this many milliseconds before handling each request.
    ''' </summary>
    Protected Shared DelayForTest As Integer = 0

    Protected Sub New( _
        ByVal p_fBase As FormBase, _
        ByVal p_Form As Form, _
        ByVal p_components As System.ComponentModel.IContainer, _
        ByVal p_ctl As System.Windows.Forms.Control, _
        ByVal p_baseMarginCtl As System.Windows.Forms.Control, _
        ByVal p_baseVScrollCtl As System.Windows.Forms.VScrollBar, _
        ByVal p_baseHScrollCtl As System.Windows.Forms.VScrollBar)
        ' Beyond the base setup, the new form takes the session id of the FormBase it is built
        ' from, when one is given.
        MyBase.New(p_fBase, p_Form, p_components, _
            p_ctl, p_baseMarginCtl, p_baseVScrollCtl, p_baseHScrollCtl)
        If p_fBase IsNot Nothing Then
            SessionId = p_fBase.SessionId
        End If
    End Sub

    ' Central 画面と Local 画面との間の初期設定処理
    Friend Sub setParentFB(ByVal p_fBase As FormBase)
        ' Attaches this form under p_fBase, sharing its base form, 孰 and WL. A null parent is
        ' rejected first because its members are read next. It then requires this form and the
        ' base to be central, and the base to be a root with no parent of its own, before running
        ' 崑.
        If p_fBase Is Nothing Then
            Throw New WorkFrameException("846650,setParentFB")
        End If
        '
        parentFB = p_fBase
        baseFB = p_fBase.baseFB
        孰 = p_fBase.getCommon()
        WL = p_fBase.WL
        '
        If Not (IsCentralFormBase()) Then
            Throw New WorkFrameException("846660,setParentFB")
        End If
        If Not (baseFB.IsCentralFormBase()) Then
            Throw New WorkFrameException("846670,setParentFB")
        End If
        If baseFB Is Nothing Then
            Throw New WorkFrameException("846680,setParentFB")
        End If
        If baseFB.parentFB IsNot Nothing Then
            Throw New WorkFrameException("846685,setParentFB")
        End If

        崑()
    End Sub

    ' ローカル画面による watchAlive 監視が正常であることを確認する
    Public Function IsLocalAlive() As Boolean
        '
        If watchAliveInterval <= 0 Then
            ' A zero or negative interval disables the watch, so the local side always counts as
            ' alive.
            Return True
        End If
        ' Duration removes the sign, so it does not matter whether the last access is subtracted
        ' from now or the reverse. The value is whole elapsed minutes, checked against interval
        ' plus grace.
        Dim ts As TimeSpan = lastLocalAccessTime.Subtract(DateTime.Now)
        Return ts.Duration.TotalMinutes < (watchAliveInterval + WATCH_ALIVE_DELAY)
        '
    End Function

    Protected Overrides Sub InitializeWatchAlive()
        ' Reads the interval from the WatchAliveInterval application setting. A missing value, or
        ' one DOPL.纜 rejects, gives 0 (off). Values above 1440, which is 24 hours in minutes, also
        ' turn the watch off.
        Dim sval As String = System.Configuration.ConfigurationManager.AppSettings("WatchAliveInterval")
        If Not sval Is Nothing AndAlso DOPL.纜(sval) Then
            watchAliveInterval = DOPL.誦(sval)
        Else
            watchAliveInterval = 0
        End If
        If watchAliveInterval > (1440) Then
            watchAliveInterval = 0
        End If
    End Sub

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Sub InformAssembly(ByVal pm_Assembly As System.Reflection.Assembly)
        ' One-shot setter. A second call throws, so the assembly used for creating instances
        ' cannot be swapped later.
        If Not informedAssembly Is Nothing Then
            Throw New WorkFrameException("｢システム内部向けなので使用できません (InformAssembly)｣")
        End If
        informedAssembly = pm_Assembly
    End Sub

    Friend Overrides Sub 貳(ByVal p_ssg As String)
        If Not IsCentralFormBase() Then MyBase.貳(p_ssg) : Exit Sub
        ' Collects messages newest first, separated by a blank line. The text is sent and cleared
        ' by 豎, or by the error path of standingUp.
        If CentralHookException Is Nothing OrElse _
            CentralHookException.Length = 0 Then
            CentralHookException = p_ssg
        Else
            CentralHookException = p_ssg + DOPL.CrLf + DOPL.CrLf + CentralHookException
        End If
    End Sub

    Friend Overrides Sub 讀(ByVal p_ItemNumber As Integer, ByVal p_PointVal As Short)
        If Not IsCentralFormBase() Then MyBase.讀(p_ItemNumber, p_PointVal) : Exit Sub
        nb(p_ItemNumber).哘(Nothing, p_PointVal)
    End Sub

    Friend Overrides Function 譽(ByVal p_onlyMsg As String) As Boolean
        If Not IsCentralFormBase() Then Return MyBase.譽(p_onlyMsg)
        ' Without central-lead support, or once finishing, the current 猯 is returned without
        ' asking the client. Otherwise the message goes out as response 93 and this call blocks
        ' until the client's code-83 reply refills 猯.
        If Not 孕 Then
            Return 猯
        End If
        If ifFinishing Then
            Return 猯
        End If
        猩 = p_onlyMsg
        baseFB.CentralLeadResponse = True
        baseFB.RequestResponseCode = 93
        invokeLocalSide(BG_JUMP_TO_CLIENT_HOOK)
        Return 猯
    End Function

    ' アプリケーションを停止するメソッド
    Public Overrides Sub EmergencyExit()
        ' 痙 is set before throwing. Inside standingUp the exception is caught and turned into an
        ' error response carrying CentralHookException.
        If Not IsCentralFormBase() Then MyBase.EmergencyExit() : Exit Sub
        疚("EmergencyExit")
        痙 = True
        Throw New WorkFrameException("EmergencyExit")
    End Sub

    ' item の再計算
    ' RecalcAll

    Public Overrides Sub RecalcAll()
        ' All the Recalc overrides share one pattern. A call made in Recalc mode throws unless 孀
        ' is set, in which case it only warns when DebugConfig is on. now_recalc_AllHdBdEd rejects
        ' nesting one of these calls inside another. The work runs only if a given character of
        ' upper-cased zc is 'R': index 0 for All, 1 for Hd, 2 for Tl, 3 for Bd and BdDe, 4 for Ed
        ' and EdDe.
        If Not IsCentralFormBase() Then MyBase.RecalcAll() : Exit Sub
        疚("RecalcAll")
        If RecalcMode Then
            If Not 孀 Then
                Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (RecalcAll)｣")
            Else
                If DebugConfig Then
                    CType(Me, FormBase).MsgBox(DOPL.舂() + "セントラル側でメソッド RecalcAll が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
                End If
            End If
        End If
        '
        If now_recalc_AllHdBdEd Then
            Throw New WorkFrameException("43810,RecalcAll")
        End If
        ' The flag is set only after the nesting check passes, and cleared again after the
        ' recalculation returns.
        now_recalc_AllHdBdEd = True
        '
        If DOPL.祕(zc.ToUpper(), 0) = "R"c Then
            甍(False)
        End If
        '
        now_recalc_AllHdBdEd = False
    End Sub

    ' RecalcHd

    Public Overrides Sub RecalcHd()
        If Not IsCentralFormBase() Then MyBase.RecalcHd() : Exit Sub
        疚("RecalcHd")
        If RecalcMode Then
            If Not 孀 Then
                Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (RecalcHd)｣")
            Else
                If DebugConfig Then
                    CType(Me, FormBase).MsgBox(DOPL.舂() + "セントラル側でメソッド RecalcHd が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
                End If
            End If
        End If
        '
        If now_recalc_AllHdBdEd Then
            Throw New WorkFrameException("43820,RecalcHd")
        End If
        now_recalc_AllHdBdEd = True
        '
        If DOPL.祕(zc.ToUpper(), 1) = "R"c Then
            RecalcBaseInitCall()
        End If
        '
        now_recalc_AllHdBdEd = False
    End Sub

    ' RecalcBd

    Public Overrides Sub RecalcBd()
        If Not IsCentralFormBase() Then MyBase.RecalcBd() : Exit Sub
        疚("RecalcBd")
        If RecalcMode Then
            If Not 孀 Then
                Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (RecalcBd)｣")
            Else
                If DebugConfig Then
                    CType(Me, FormBase).MsgBox(DOPL.舂() + "セントラル側でメソッド RecalcBd が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
                End If
            End If
        End If
        '
        If now_recalc_AllHdBdEd Then
            Throw New WorkFrameException("43830,RecalcBd")
        End If
        now_recalc_AllHdBdEd = True
        '
        If DOPL.祕(zc.ToUpper(), 3) = "R"c Then
            RecalcBaseCall()
        End If
        '
        now_recalc_AllHdBdEd = False
    End Sub

    ' RecalcBdDe

    Public Overrides Sub RecalcBdDe()
        If Not IsCentralFormBase() Then MyBase.RecalcBdDe() : Exit Sub
        疚("RecalcBdDe")
        If RecalcMode Then
            If Not 孀 Then
                Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (RecalcBdDe)｣")
            Else
                If DebugConfig Then
                    CType(Me, FormBase).MsgBox(DOPL.舂() + "セントラル側でメソッド RecalcBdDe が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
                End If
            End If
        End If
        '
        If now_recalc_AllHdBdEd Then
            Throw New WorkFrameException("43840,RecalcBdDe")
        End If
        ' Acts only while Px lies in the body range [BodyPx, EBodyPx). Outside it the call returns
        ' quietly, before the nesting flag is set.
        If Not (Px >= BodyPx AndAlso Px < EBodyPx) Then
            Exit Sub
        End If
        now_recalc_AllHdBdEd = True
        '
        If DOPL.祕(zc.ToUpper(), 3) = "R"c Then
            RecalcBdDeCall()
        End If
        '
        now_recalc_AllHdBdEd = False
    End Sub

    ' RecalcEd

    Public Overrides Sub RecalcEd()
        If Not IsCentralFormBase() Then MyBase.RecalcEd() : Exit Sub
        疚("RecalcEd")
        If RecalcMode Then
            If Not 孀 Then
                Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (RecalcEd)｣")
            Else
                If DebugConfig Then
                    CType(Me, FormBase).MsgBox(DOPL.舂() + "セントラル側でメソッド RecalcEd が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
                End If
            End If
        End If
        '
        If now_recalc_AllHdBdEd Then
            Throw New WorkFrameException("43850,RecalcEd")
        End If
        now_recalc_AllHdBdEd = True
        '
        If DOPL.祕(zc.ToUpper(), 4) = "R"c Then
            RecalcEBaseCall()
        End If
        '
        now_recalc_AllHdBdEd = False
    End Sub

    ' RecalcEdDe
    Public Overrides Sub RecalcEdDe()
        If Not IsCentralFormBase() Then MyBase.RecalcEdDe() : Exit Sub
        疚("RecalcEdDe")
        If RecalcMode Then
            If Not 孀 Then
                Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (RecalcEdDe)｣")
            Else
                If DebugConfig Then
                    CType(Me, FormBase).MsgBox(DOPL.舂() + "セントラル側でメソッド RecalcEdDe が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
                End If
            End If
        End If
        '
        If now_recalc_AllHdBdEd Then
            Throw New WorkFrameException("43860,RecalcEdDe")
        End If
        ' Acts only while Px lies in the E body range [EBodyPx, TailPx), and otherwise returns
        ' before touching the nesting flag.
        If Not (Px >= EBodyPx AndAlso Px < TailPx) Then
            Exit Sub
        End If
        now_recalc_AllHdBdEd = True
        '
        If DOPL.祕(zc.ToUpper(), 4) = "R"c Then
            RecalcEdDeCall()
        End If
        '
        now_recalc_AllHdBdEd = False
    End Sub

    ' RecalcTl
    Public Overrides Sub RecalcTl()
        If Not IsCentralFormBase() Then MyBase.RecalcTl() : Exit Sub
        疚("RecalcTl")
        If RecalcMode Then
            If Not 孀 Then
                Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (RecalcTl)｣")
            Else
                If DebugConfig Then
                    CType(Me, FormBase).MsgBox(DOPL.舂() + "セントラル側でメソッド RecalcTl が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
                End If
            End If
        End If
        '
        If now_recalc_AllHdBdEd Then
            Throw New WorkFrameException("43870,RecalcTl")
        End If
        now_recalc_AllHdBdEd = True
        '
        If DOPL.祕(zc.ToUpper(), 2) = "R"c Then
            RecalcEndCall()
        End If
        '
        now_recalc_AllHdBdEd = False
    End Sub

    ' systemException

    Protected Friend Overrides Sub ni(ByVal e As Exception)
        If Not IsCentralFormBase() Then MyBase.ni(e) : Exit Sub
        ' Rewrites a message of the form "digits,text". When DOPL.秕 finds a comma position i, the
        ' loop walks characters 1..i through DOPL.祓. It stops at the first non-digit, and on
        ' reaching the comma it builds the parenthesised tail and the remaining text from DOPL.秬
        ' and DOPL.諠. Text ending in "。" gets only a prefix, while other text is wrapped together
        ' with the tail.
        Dim tail As String = String.Empty
        Dim msg As String = e.Message
        Dim msg2 As String = e.Message
        If Not msg Is Nothing Then
            '
            Dim i As Integer = DOPL.秕(e.Message, ",")
            If i > 0 Then
                For j As Integer = 1 To i
                    Dim ch As Char = DOPL.祓(e.Message, j)
                    If ch = ","c Then
                        tail = " (" + DOPL.秬(e.Message, i - 1) + ")"
                        msg = DOPL.諠(e.Message, i + 1)
                        If msg.EndsWith("。") Then
                            msg2 = "セントラル側で発生した異常ですが､ " + msg
                        Else
                            msg2 = "セントラル側で異常状態 " + msg + " が発生しました" + tail + "。"
                        End If
                        Exit For
                    End If
                    If DOPL.IsDigitChar(ch) Then
                        Continue For
                    End If
                    Exit For
                Next
            End If
        End If
        '
        If 瓊(3, e, msg2 + DOPL.CrLf + DOPL.StackTraceOf(e)) = 0 Then
            Console.WriteLine(msg2)
            Console.WriteLine(DOPL.StackTraceOf(e))
        End If
        '
        msg2 = msg2 + DOPL.CrLf + DOPL.CrLf + DOPL.StackTraceOf(e)
        If CentralHookException Is Nothing OrElse _
            CentralHookException.Length = 0 Then
            CentralHookException = msg2
        Else
            CentralHookException = msg2 + DOPL.CrLf + DOPL.CrLf + CentralHookException
        End If
    End Sub

    Protected Overrides Function n1() As String
        If Not IsCentralFormBase() Then Return MyBase.n1()
        ' On the central side this records the executable and binary paths, then returns the
        ' DOPL.碵 value.
        myPath = DOPL.ExecutableDirectory()
        MyBinPath = DOPL.硴()
        Dim gn As String = DOPL.碵()
        Return gn
    End Function

    Protected Overrides Sub nj(ByVal p_modeDe As Integer, _
        ByVal p_maxBodyDe As Integer, _
        ByVal p_maxEBodyDe As Integer, _
        ByVal p_BodyV As Integer, _
        ByVal p_EBodyV As Integer, _
        ByVal p_BodY As Integer, _
        ByVal p_EBodY As Integer, _
        ByVal p_TailY As Integer)
        ' メソッドの中身はセントラルとローカルの場合で異なる
        If Not IsCentralFormBase() Then
            MyBase.nj(p_modeDe, p_maxBodyDe, p_maxEBodyDe, p_BodyV, p_EBodyV, p_BodY, p_EBodY, p_TailY)
            Return
        End If
        婀(p_EBodyV, p_BodY, p_EBodY, p_TailY)
        ' Layout check: the tail must start right after the last E body row. For example, EBodyPx
        ' 40, EBodyV 3 and MaxEDe 9 require TailPx to be 40 + 3 × 10 = 70.
        If (TailPx <> (EBodyPx + (EBodyV * (MaxEDe + 1)))) Then
            Throw New WorkFrameException("81795,nj")
        End If
    End Sub

    ' Central 画面が行う同期機能群

    Protected Sub initializeCentralSideCtl(ByVal p_takeOverLocalPiece As Boolean)
        ' Must run before any callback to the client, because invokeLocalSide checks
        ' centralLeadReady. It also seeds the pending result as a Boolean.
        setResultToShowMessage(p_takeOverLocalPiece)
        '
        watchAliveFlag = True
        centralLeadReady = True
        InitializeWatchAlive()
    End Sub

    ' DeSerializePostHelper

    Friend Overrides Sub 豕( _
        ByVal pm_RequestCode As Byte, _
        ByVal pm_reader As BinaryReader, _
        ByVal pm_upStream As MemoryStream)
        ' Decodes the request-specific fields that follow the target id. Codes 62 and 63 are
        ' accepted only on the instance whose FormBaseId is -1. Every accepted code makes this
        ' form the base's current form.
        If Not IsCentralFormBase() Then MyBase.豕(pm_RequestCode, pm_reader, pm_upStream) : Exit Sub
        '
        Select Case pm_RequestCode
            Case 62, 63
                If FormBaseId <> -1 Then
                    Throw New WorkFrameException("76811,DeSerializePostHelper")
                End If
            Case Else
                If FormBaseId <> baseFB.CurrentFormBaseId Then
                End If
        End Select
        baseFB.CurrentFormBaseId = FormBaseId
        baseFB.CurrentFormBase = Me
        Select Case pm_RequestCode
            Case 61
                Throw New WorkFrameException("76815,DeSerializePostHelper")
            Case 63
                If Not informedAssembly Is Nothing Then
                End If
                If informedAssembly Is Nothing Then
                    Throw New WorkFrameException("｢アセンブリが見つからないか､ またはロードエラーです｣")
                End If
                ' Code 63 creates a new form by the name in PieceKey2. A wire PieceNo of 0 becomes
                ' -1 and attaches it directly under baseFB. Larger values attach it under the
                ' matching descendant's 墻, and anything below -1 throws.
                Dim newFB As FormBase = CType(informedAssembly.CreateInstance(PieceKey2), FormBase)
                '
                If newFB Is Nothing Then
                    Throw New WorkFrameException("｢インスタンス """ + PieceKey2 + """ の作成ができません｣")
                End If
                '
                PieceNo = ReadUsInt29(pm_reader) - 1
                If PieceNo >= 0 Then    ' セントラル画面側
                    newFB.setParentFB(getTheDescendantAtTheTime(PieceNo).墻)
                ElseIf PieceNo = -1 Then       ' ローカル画面側
                    newFB.setParentFB(baseFB)
                Else
                    Throw New WorkFrameException("76816,DeSerializePostHelper")
                End If
                '
                If newFB.FormBaseId <> targetFBId Then
                    Throw New WorkFrameException("76814,DeSerializePostHelper")
                End If
                '
                Dim vcm As String = newFB.VerifyAndInitialize(pm_upStream)
                If Not (vcm Is Nothing OrElse vcm.Length = 0) Then
                    Throw New WorkFrameException("｢インスタンス '" + PieceKey2 + "' の VerifyAndInitialize でエラー " + _
                        "(" + vcm + ")｣")
                End If
                ' 後処理
                newFB.盡()
                newFB.InformAssembly(informedAssembly)

            ' Hook codes arrive scaled down. readHookCode multiplies by 100, so a wire 23 becomes
            ' 2300, the code standingUp counts into countOfCheck. Each code then reads its own
            ' fixed list of fields, in order.
            Case 62
                狆 = readHookCode(pm_reader)
            Case 64
                狆 = readHookCode(pm_reader)
            Case 11
                狆 = readHookCode(pm_reader)
            Case 12
                狆 = readHookCode(pm_reader)
                犲 = ReadStreamShort(pm_reader)
                犢 = 熄(pm_reader)
            Case 16
                狆 = readHookCode(pm_reader)
                狃 = 燼(pm_reader)
                牀 = ReadStreamBoolean(pm_reader)
                爿 = ReadStreamShort(pm_reader)
            Case 13
                狆 = readHookCode(pm_reader)
                犲 = ReadStreamShort(pm_reader)
                犹 = ReadStreamBoolean(pm_reader)
                犒 = ReadStreamBoolean(pm_reader)
            Case 17
                狆 = readHookCode(pm_reader)
                狃 = 燼(pm_reader)
            Case 14
                狆 = readHookCode(pm_reader)
                犹 = ReadStreamBoolean(pm_reader)
            Case 15
                狆 = readHookCode(pm_reader)
                犲 = ReadStreamShort(pm_reader)
                犖 = 爬(pm_reader)
            Case 71
                犲 = ReadStreamShort(pm_reader)
            Case 72
                牋 = 燧(pm_reader)
                牆 = ReadStreamShort(pm_reader)
                牀 = ReadStreamBoolean(pm_reader)
                爿 = ReadStreamShort(pm_reader)
                爼 = ReadUsInt29(pm_reader)
            Case 73
                犹 = ReadStreamBoolean(pm_reader)
                犧 = ReadStreamBoolean(pm_reader)
            Case 74
                牋 = 燧(pm_reader)
                牆 = ReadStreamShort(pm_reader)
                牀 = ReadStreamBoolean(pm_reader)
                爿 = ReadStreamShort(pm_reader)
                婉 = ReadStreamBoolean(pm_reader)
                If FormLclCnt.論理ラインの実行を1行ずつ詳細に表示する Then
                    DOPL.碪("  recalcingBunch=" + DOPL.誥(CInt(牋)))
                End If
                If FormLclCnt.論理ラインの実行を1行ずつ詳細に表示する Then
                    DOPL.碪("  *(lineno)=" + DOPL.誥(CInt(牆)))
                End If
            Case 66
                爻 = 熄(pm_reader)
            ' Codes 82 to 86 are the client's replies to central-lead responses. Each begins with
            ' the finishing flag, and 82, 83 and 84 then carry the value that 贇, 譽 and
            ' invokeLocalHelper return.
            Case 82
                ifFinishing = ReadStreamBoolean(pm_reader)
                猥 = ReadUsInt29(pm_reader)
            Case 83
                ifFinishing = ReadStreamBoolean(pm_reader)
                猯 = ReadStreamBoolean(pm_reader)
            Case 84
                ifFinishing = ReadStreamBoolean(pm_reader)
                猖 = 爬(pm_reader)
            Case 85
                ifFinishing = ReadStreamBoolean(pm_reader)
            Case 86
                ifFinishing = ReadStreamBoolean(pm_reader)
            Case 76
            Case 77
            Case 78
                ' The same row and kind are stored for the body and for the E body, because 跋 may
                ' undo in either region.
                oldBeforePxDe = ReadStreamShort(pm_reader)
                oldBeforePxDeE = oldBeforePxDe
                oldBeforePxDeKind = ReadStreamShort(pm_reader)
                oldBeforePxDeKindE = oldBeforePxDeKind
            Case 79
            Case Else
                Throw New WorkFrameException("76817,DeSerializePostHelper")
        End Select
        ' Decoding must leave DOPL.碚 and DOPL.碌 of the upstream equal. Otherwise the request is
        ' rejected.
        If DOPL.碚(pm_upStream) <> DOPL.碌(pm_upStream) Then
            Throw New WorkFrameException("76819,DeSerializePostHelper")
        End If
    End Sub

    Private Function readHookCode(ByVal pm_reader As BinaryReader) As Short
        ' Wire value times 100, for example 47 → 4700. Wire values above 327 would exceed the
        ' Short range.
        Dim code As Short = CShort(ReadUsInt15(pm_reader) * 100)
        Return code
    End Function

    ' SerializeLclCnt

    Friend Overrides Sub 豎( _
        ByVal pm_RequestCode As Byte, _
        ByVal pm_writer As BinaryWriter)
        ' The pending exception text is written and then cleared, so each message reaches the
        ' client once.
        If Not IsCentralFormBase() Then MyBase.豎(pm_RequestCode, pm_writer) : Exit Sub
        If pm_RequestCode = 61 Then
            Throw New WorkFrameException("83810,SerializeLclCnt")
        End If
        WriteStreamString(pm_writer, CentralHookException)
        CentralHookException = String.Empty
    End Sub

    ' SerializePostHelper

    Friend Overrides Sub 豐( _
        ByVal pm_RequestCode As Byte, _
        ByVal pm_writer As BinaryWriter)
        ' Codes 88 to 91 first send the result kind plus one, so "no result" (-1) goes out as 0
        ' and an integer result (1) as 2. A payload follows only for kinds 1, 4, 10, 3 and 20.
        ' Codes 92 to 96 send the values stored before the matching invokeLocalSide call.
        If Not IsCentralFormBase() Then MyBase.豐(pm_RequestCode, pm_writer) : Exit Sub
        Select Case pm_RequestCode
            Case 88, 89, 90, 91
                WriteUsInt15(pm_writer, CShort(岾 + 1))         ' 情報の種類の送信
                Select Case 岾
                    Case 1
                        爐(pm_writer, 峅)
                    Case 4
                        WriteStreamLong(pm_writer, 岷)
                    Case 10
                        WriteStreamString(pm_writer, 岶)
                    Case 11
                    Case 3
                        燠(pm_writer, 岼)
                    Case -1
                    Case 21
                    Case 20
                        爰(pm_writer, 岻)
                    Case Else
                        Throw New WorkFrameException("76886,SerializePostHelper")
                End Select
            Case 92
                WriteStreamString(pm_writer, 默)
                WriteUsInt29(pm_writer, 獏)
                WriteStreamString(pm_writer, 獎)
                爰(pm_writer, 猾)
            Case 93
                WriteStreamString(pm_writer, 猩)
            Case 94
                WriteUsInt29(pm_writer, 猴 + 1)
                爰(pm_writer, 猝)
            Case 95
                燠(pm_writer, saved_prevow)
            Case 96
                燬(pm_writer, saved_priority)
                WriteUsInt29(pm_writer, saved_myId)
            Case Else
                Throw New WorkFrameException("76887,SerializePostHelper")
        End Select
        ' Only a code-91 answer carries the hook value, and only once after hook 2300.
        If sendHookValue AndAlso (pm_RequestCode = 91) Then
            sendHookValue = False
            爰(pm_writer, 宀)
        End If
        '
        WriteUsInt15(pm_writer, 崋)
        崋 = 0
        ' Each block from 堊 is written as its 埆 byte followed by its 埒 string, until 堊 returns
        ' Nothing. The closing zero byte lets the reader stop.
        Dim pb As FormSuper.PropertyBlock = 堊()
        Do While (Not pb Is Nothing)
            WriteStreamByte(pm_writer, pb.埆)
            WriteStreamString(pm_writer, pb.埒)
            pb = 堊()
        Loop
        WriteStreamByte(pm_writer, 0)   ' None を書く
        '
        If requestSessionId >= 0 Then
            WriteStreamInteger(pm_writer, requestSessionId)
        End If
        '
    End Sub

    Public Sub SetEnabled(ByVal ps_ControlName As String, _
        ByVal pm_Enabled As Boolean)
        ' A name is required. The change is queued through 埖 as a block of kind 16, while
        ' SetVisible uses kind 32.
        If ps_ControlName Is Nothing OrElse ps_ControlName.Length = 0 Then
            Throw New WorkFrameException("｢パラメタのコントロール名が指定されていません (SetEnabled)｣")
        End If
        Dim pb As FormSuper.PropertyBlock = New FormSuper.PropertyBlock(ps_ControlName, pm_Enabled, 16)
        埖(pb)
    End Sub

    Public Sub SetVisible(ByVal ps_ControlName As String, _
        ByVal pm_Visible As Boolean)
        If ps_ControlName Is Nothing OrElse ps_ControlName.Length = 0 Then
            Throw New WorkFrameException("｢パラメタのコントロール名が指定されていません (SetVisible)｣")
        End If
        Dim pb As FormSuper.PropertyBlock = New FormSuper.PropertyBlock(ps_ControlName, pm_Visible, 32)
        埖(pb)
    End Sub

    ''' <summary>
    ''' Marks every item for the next answer, so the client redraws the whole form from it.
    ''' </summary>
    Friend Sub syncDisplay()
        Dim i As Integer
        For i = 0 To PrpC - 1
            nb(i).Incoherent = True
        Next i
    End Sub

    Friend Sub setNoToShowMessage()
        岾 = -1
    End Sub

    ''' <summary>
    ''' These overloads record the result kind in 岾 and its value, which 豐 serializes: 1 for an
    ''' Integer, 3 for a Boolean, 10 for a string or 11 when it is null, 20 for an object or 21 when
    ''' it is null. setNoToShowMessage records -1, meaning no value.
    ''' </summary>
    Friend Sub setResultToShowMessage(ByVal p_Pointx As Integer)
        岾 = 1
        峅 = p_Pointx
    End Sub

    Friend Sub setResultToShowMessage(ByVal p_Visible As Boolean)
        岾 = 3
        岼 = p_Visible
    End Sub

    Friend Sub setResultToShowMessage(ByVal pm_str As String)
        If pm_str Is Nothing Then
            岾 = 11
        Else
            岾 = 10
            岶 = pm_str
        End If
    End Sub

    Friend Sub setJumpTargetToShowMessage(ByVal pm_target As Object)
        If pm_target Is Nothing Then
            岾 = 21
        Else
            岾 = 20
            岻 = pm_target
        End If
    End Sub

    ' Central 用のメソッド群
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Overloads Function request(ByVal pm_RequestCode As Byte, ByVal pm_upStream As MemoryStream) As Byte()
        ' When Prohibited, both overloads return Nothing without reading the stream. This overload
        ' sends no session id.
        If Prohibited Then
            Return Nothing
        End If
        Return request(pm_RequestCode, pm_upStream, -1)
    End Function

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Overloads Function request(ByVal pm_RequestCode As Byte, ByVal pm_upStream As MemoryStream, ByVal pm_SessionId As Integer) As Byte()
        ' Must be called on the root form (no parent, baseFB is itself), otherwise it throws.
        ' watchAliveFlag stays false while a request is processed and is set back to true before
        ' each normal return and before the explicit throws.
        If Prohibited Then
            Return Nothing
        End If
        DebugOut("request")
        watchAliveFlag = False
        If Not (parentFB Is Nothing) Then
            watchAliveFlag = True
            Throw New WorkFrameException("676403,request")
        End If
        If Not (baseFB Is Me) Then
            watchAliveFlag = True
            Throw New WorkFrameException("676404,request")
        End If
        requestSessionId = pm_SessionId
        ' ローカル画面側で watchAlive を監視しているかを知るために必要
        If watchAliveInterval > 0 Then
            lastLocalAccessTime = DateTime.Now
        End If
        Dim tgtFB As FormBase
        ' Code 62 first stops the worker, so this and every later request is handled inline. Code
        ' 64 is also handled inline but leaves the worker in place.
        If 孕 AndAlso (pm_RequestCode = 62) Then
            KillThread()
            asyn_reader = New BinaryReader(pm_upStream)
            tgtFB = getTargetFB(pm_RequestCode, asyn_reader)
            CurrentFormBaseId = tgtFB.FormBaseId
            CurrentFormBase = tgtFB
            CentralLeadResponse = False
            RequestResponseCode = pm_RequestCode
            Dim rtns As Byte() = tgtFB.standingUp(pm_RequestCode, pm_upStream, asyn_reader)
            '
            watchAliveFlag = True
            Return rtns
        ElseIf 孕 AndAlso (pm_RequestCode = 64) Then
            asyn_reader = New BinaryReader(pm_upStream)
            tgtFB = getTargetFB(pm_RequestCode, asyn_reader)
            CurrentFormBaseId = tgtFB.FormBaseId
            CurrentFormBase = tgtFB
            CentralLeadResponse = False
            RequestResponseCode = pm_RequestCode
            Dim rtns2 As Byte() = tgtFB.standingUp(pm_RequestCode, pm_upStream, asyn_reader)
            watchAliveFlag = True
            Return rtns2
        Else
            ' Worker path, used only while central-lead support is on and the worker has not been
            ' stopped. The thread is started on the first such request.
            If 孕 AndAlso Not ifTerminatedCentralSideBGThread Then
                If centralSideBGThread Is Nothing Then
                    Dim bgf As New ThreadStart(AddressOf BGThreadProcess)
                    centralSideBGThread = New Thread(bgf)
                    centralSideBGThread.Priority = ThreadPriority
                    centralSideBGThread.Start()
                End If

                Dim focusRcv As Integer
                Dim ifOneMore As Boolean
                Dim ms As MemoryStream
                Dim wr As BinaryWriter

                ' Follow-up codes 82–86 are accepted only while the worker is parked at the
                ' matching hook stage (82 with BG_DEFINE_CENTRAL_HOOK, and so on). They set
                ' BG_LOCAL_DONE, which releases invokeLocalSide. Any other code needs an idle
                ' worker and marks the stage as requested. A mismatch throws.
                Select Case pm_RequestCode
                    Case 82
                        SyncLock baseFB
                            If bgStage = BG_DEFINE_CENTRAL_HOOK Then
                                centralSideRequestCode = pm_RequestCode
                                centralSideUpstream = pm_upStream
                                asyn_reader = New BinaryReader(pm_upStream)
                                bgStage = BG_LOCAL_DONE
                                Monitor.Pulse(baseFB)
                            Else
                                watchAliveFlag = True
                                Throw New WorkFrameException("676405,request")
                            End If
                        End SyncLock
                    Case 83
                        SyncLock baseFB
                            If bgStage = BG_JUMP_TO_CLIENT_HOOK Then
                                centralSideRequestCode = pm_RequestCode
                                centralSideUpstream = pm_upStream
                                asyn_reader = New BinaryReader(pm_upStream)
                                bgStage = BG_LOCAL_DONE
                                Monitor.Pulse(baseFB)
                            Else
                                watchAliveFlag = True
                                Throw New WorkFrameException("676410,request")
                            End If
                        End SyncLock
                    Case 84
                        SyncLock baseFB
                            If bgStage = BG_INVOKE_LOCAL Then
                                centralSideRequestCode = pm_RequestCode
                                centralSideUpstream = pm_upStream
                                asyn_reader = New BinaryReader(pm_upStream)
                                bgStage = BG_LOCAL_DONE
                                Monitor.Pulse(baseFB)
                            Else
                                watchAliveFlag = True
                                Throw New WorkFrameException("676415,request")
                            End If
                        End SyncLock
                    Case 85
                        SyncLock baseFB
                            If bgStage = BG_SET_REAL_SESSION_ID Then
                                centralSideRequestCode = pm_RequestCode
                                centralSideUpstream = pm_upStream
                                asyn_reader = New BinaryReader(pm_upStream)
                                bgStage = BG_LOCAL_DONE
                                Monitor.Pulse(baseFB)
                            Else
                                watchAliveFlag = True
                                Throw New WorkFrameException("676420,request")
                            End If
                        End SyncLock
                    Case 86
                        SyncLock baseFB
                            If bgStage = BG_SET_THREAD_PRIORITY Then
                                centralSideRequestCode = pm_RequestCode
                                centralSideUpstream = pm_upStream
                                asyn_reader = New BinaryReader(pm_upStream)
                                bgStage = BG_LOCAL_DONE
                                Monitor.Pulse(baseFB)
                            Else
                                watchAliveFlag = True
                                Throw New WorkFrameException("676425,request")
                            End If
                        End SyncLock
                    Case Else
                        SyncLock baseFB
                            If bgStage = BG_IDLE Then
                                centralSideRequestCode = pm_RequestCode
                                centralSideUpstream = pm_upStream
                                asyn_reader = New BinaryReader(pm_upStream)
                                bgStage = BG_REQUESTED
                                Monitor.Pulse(baseFB)
                            Else
                                watchAliveFlag = True
                                Throw New WorkFrameException("676430,request")
                            End If
                        End SyncLock
                End Select

                ' 結果を待つ
                focusRcv = 0
                ' Waits until the worker either finishes, which resets the stage to idle, or parks
                ' at a hook stage. A hook stage is left in place so the client's follow-up can
                ' match it.
                ifOneMore = True
                Do While ifOneMore
                    SyncLock baseFB
                        Select Case bgStage
                            Case BG_FINISHED
                                focusRcv = bgStage
                                bgStage = BG_IDLE
                                ifOneMore = False
                            Case BG_DEFINE_CENTRAL_HOOK, BG_JUMP_TO_CLIENT_HOOK, BG_INVOKE_LOCAL, _
                                    BG_SET_REAL_SESSION_ID, BG_SET_THREAD_PRIORITY
                                focusRcv = bgStage
                                ifOneMore = False
                            Case Else
                                Monitor.Wait(baseFB)
                        End Select
                    End SyncLock
                Loop
                ' On completion the worker's buffer is returned as a normal answer, not a
                ' central-lead one.
                If focusRcv = BG_FINISHED Then
                    watchAliveFlag = True
                    CentralLeadResponse = False
                    RequestResponseCode = pm_RequestCode
                    Return centralResponseBuff
                Else
                    ' On a hook stage the form that called invokeLocalSide builds the reply, using
                    ' service code 92–96 for the stage in the same order, flagged as a
                    ' central-lead response.
                    ms = New MemoryStream(1024)
                    wr = New BinaryWriter(ms)
                    Select Case focusRcv
                        Case BG_DEFINE_CENTRAL_HOOK
                            centralSideBgFB.猊(92, centralSideRequestCode, wr)
                        Case BG_JUMP_TO_CLIENT_HOOK
                            centralSideBgFB.猊(93, centralSideRequestCode, wr)
                        Case BG_INVOKE_LOCAL
                            centralSideBgFB.猊(94, centralSideRequestCode, wr)
                        Case BG_SET_REAL_SESSION_ID
                            centralSideBgFB.猊(95, centralSideRequestCode, wr)
                        Case BG_SET_THREAD_PRIORITY
                            centralSideBgFB.猊(96, centralSideRequestCode, wr)
                        Case Else
                            watchAliveFlag = True
                            Throw New WorkFrameException("676435,request")
                    End Select
                    wr.Close()
                    watchAliveFlag = True
                    CentralLeadResponse = True
                    RequestResponseCode = pm_RequestCode
                    Return ms.ToArray
                End If
            Else
                ' Inline path for when there is no worker: the target form processes the request
                ' on the caller's thread.
                asyn_reader = New BinaryReader(pm_upStream)
                tgtFB = getTargetFB(pm_RequestCode, asyn_reader)
                CentralLeadResponse = False
                RequestResponseCode = pm_RequestCode
                centralSideRequestCode = pm_RequestCode
                Dim rtns3 As Byte() = tgtFB.standingUp(pm_RequestCode, pm_upStream, asyn_reader)
                watchAliveFlag = True
                Return rtns3
            End If
        End If
    End Function

    ''' <summary>
    ''' Runs on the worker thread and uses only baseFB's fields. Each round it waits for a requested
    ''' stage and picks the target: itself for code 65, otherwise the form named in the stream. It
    ''' then runs standingUp, stores the buffer, marks the stage finished and wakes request. Any
    ''' invokeLocalSide call made inside standingUp blocks this same thread. The loop never exits on
    ''' its own and ends only through KillThread.
    ''' </summary>
    Private Sub BGThreadProcess()
        ' このメソッドが終了すると， スレッドは停止する
        Dim byCdSt As Boolean = True
        Dim tgtFB As FormBase
        Do    ' メインループ
            byCdSt = True
            Do While byCdSt
                SyncLock baseFB
                    If baseFB.bgStage = BG_REQUESTED Then
                        byCdSt = False
                    Else
                        Monitor.Wait(baseFB)
                    End If
                End SyncLock
            Loop

            If baseFB.centralSideRequestCode = 65 Then
                tgtFB = Me
            Else
                tgtFB = getTargetFB(baseFB.centralSideRequestCode, baseFB.asyn_reader)
            End If
            baseFB.CurrentFormBaseId = tgtFB.FormBaseId
            baseFB.CurrentFormBase = tgtFB
            baseFB.CentralLeadResponse = False
            baseFB.RequestResponseCode = baseFB.centralSideRequestCode
            baseFB.centralResponseBuff = tgtFB.standingUp(baseFB.centralSideRequestCode, baseFB.centralSideUpstream, baseFB.asyn_reader)

            SyncLock baseFB
                baseFB.bgStage = BG_FINISHED
                Monitor.Pulse(baseFB)
            End SyncLock
        Loop
    End Sub

    Friend Overrides Function 贇(ByVal hn As String, ByVal p_ItemNumber As Integer, ByVal p_PieceId As String, ByVal p_Piece As Object) As Integer
        '
        默 = hn
        獏 = p_ItemNumber
        獎 = p_PieceId
        猾 = p_Piece
        '
        baseFB.CentralLeadResponse = True
        baseFB.RequestResponseCode = 92
        invokeLocalSide(BG_DEFINE_CENTRAL_HOOK)
        Return 猥
    End Function

    Friend Overrides Sub 贅(ByVal p_prevow As Boolean)
        ' Sent as service code 95. The call returns once the client's code-85 reply has been
        ' processed.
        saved_prevow = p_prevow
        '
        baseFB.CentralLeadResponse = True
        baseFB.RequestResponseCode = 95
        invokeLocalSide(BG_SET_REAL_SESSION_ID)
    End Sub

    Friend Overrides Sub 贊(ByVal p_priority As Byte, ByVal p_myId As Integer)
        ' Sent as service code 96, with a code-86 reply expected from the client.
        saved_priority = p_priority
        saved_myId = p_myId
        '
        baseFB.CentralLeadResponse = True
        baseFB.RequestResponseCode = 96
        invokeLocalSide(BG_SET_THREAD_PRIORITY)
    End Sub

    Private Sub invokeLocalSide(ByVal etnum As Integer)
        ' Runs on the worker thread from inside standingUp. The focus rows are saved first because
        ' processing the client's reply repositions them, and they are restored at the end.
        Dim sFocusBak As Integer = De
        Dim sFocusBak2 As Integer = De2
        If Not 孕 Then
            Throw New WorkFrameException("｢セントラル側主導機能が使用できません (LocalHelper)｣")
        End If
        If Not centralLeadReady Then
            Throw New WorkFrameException("｢セントラル側主導機能のセットアップが未完 (LocalHelper)｣")
        End If
        If ifFinishing Then
            Throw New WorkFrameException("｢すでに終了処理を実施中なので､ このメソッドは使用できません (LocalHelper)｣")
        End If
        '
        setInProcess(False)
        Dim ifOneMore As Boolean
        Dim tgtFB As FormBase
        Dim rtn As Byte()
        '
        SyncLock baseFB
            ' Only a form that is processing a handed-over request may call out. It registers
            ' itself as the responder and moves the stage to etnum, which releases request to send
            ' the central-lead response.
            If baseFB.bgStage = BG_REQUESTED Then
                baseFB.centralSideBgFB = Me
                baseFB.bgStage = etnum
                Monitor.Pulse(baseFB)
            Else
                Throw New WorkFrameException("676450,LocalHelper")
            End If
        End SyncLock
        ' 結果を待つ
        ifOneMore = True
        ' Any stage other than etnum or local-done means the hand-off got out of step, so it
        ' throws instead of waiting forever.
        Do While ifOneMore
            SyncLock baseFB
                If baseFB.bgStage = BG_LOCAL_DONE Then
                    ifOneMore = False
                    baseFB.bgStage = BG_REQUESTED
                ElseIf baseFB.bgStage = etnum Then
                    Monitor.Wait(baseFB)
                Else
                    Throw New WorkFrameException("676460,LocalHelper")
                End If
            End SyncLock
        Loop
        ' The client's reply is decoded through the normal path. For codes 82–86, standingUp
        ' returns Nothing, and any buffer means a wrong request arrived.
        tgtFB = getTargetFB(baseFB.centralSideRequestCode, baseFB.asyn_reader)
        ' Cleared so that responses built after this callback do not append the session id again.
        requestSessionId = -1
        baseFB.CurrentFormBaseId = tgtFB.FormBaseId
        baseFB.CurrentFormBase = tgtFB
        rtn = tgtFB.standingUp(baseFB.centralSideRequestCode, baseFB.centralSideUpstream, baseFB.asyn_reader)
        If Not rtn Is Nothing Then
            Throw New WorkFrameException("676470,LocalHelper")
        End If
        De = sFocusBak
        De2 = sFocusBak2
        ' Both offsets are derived from De. For example, De 2 with BodyV 3 and EBodyV 4 gives PxDe
        ' 6 and PxEDe 8.
        PxDe = BodyV * De
        PxEDe = EBodyV * De

    End Sub

    ' KillThread

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Sub KillThread()
        ' Stops the worker at most once. If Abort throws, the exception is only logged through
        ' DOPL.碪 and the terminated flag stays false, so request keeps using the worker path.
        If Not (baseFB.centralSideBGThread Is Nothing) AndAlso Not baseFB.ifTerminatedCentralSideBGThread Then
            Try
                baseFB.centralSideBGThread.Abort()
                baseFB.ifTerminatedCentralSideBGThread = True
            Catch ex As Exception
                DOPL.碪(ex.ToString())
            End Try
        End If
    End Sub

    Private Function getTargetFB(ByVal pm_RequestCode As Byte, ByVal pm_reader As BinaryReader) As FormBase
        ' Code 63 carries two piece keys ahead of the id, and code 65 carries no id. The wire id
        ' is one higher than the form id, so 0 on the wire selects -1, this form.
        If pm_RequestCode = 63 Then
            PieceKey1 = 熄(pm_reader)
            PieceKey2 = 熄(pm_reader)
        End If
        targetFBId = -1
        If pm_RequestCode <> 65 Then
            targetFBId = ReadUsInt29(pm_reader) - 1
        End If
        If FormLclCnt.論理ラインの実行を1行ずつ詳細に表示する Then
            DOPL.碪("  FormBaseId=" + DOPL.誥(FormBaseId))
        End If
        Dim tgtFB As FormBase
        ' An id of -1, or any code 63, targets this form. Code 61 is always rejected, and other
        ' codes need the id to equal this form's FormBaseId.
        If targetFBId = -1 OrElse pm_RequestCode = 63 Then
            tgtFB = Me
            Select Case pm_RequestCode
                Case 61
                    Throw New WorkFrameException("576402,getTargetFB")
                Case 63, 65
                Case Else
                    If targetFBId <> tgtFB.FormBaseId Then
                        Throw New WorkFrameException("576405,getTargetFB")
                    End If
            End Select
        ElseIf Not getTheDescendantAtTheTime(targetFBId) Is Nothing AndAlso Not getTheDescendantAtTheTime(targetFBId).墻 Is Nothing Then
            tgtFB = getTheDescendantAtTheTime(targetFBId).墻
            If targetFBId <> tgtFB.FormBaseId Then
                Throw New WorkFrameException("576415,getTargetFB")
            End If
        Else
            Throw New WorkFrameException("576425,getTargetFB")
        End If
        Return tgtFB
    End Function

    Public Function GetSystemInfo(ByVal pm_key As Object) As Object
        ' Only the exact, case-sensitive keys "CountOfCheck" and "CountOfAppend" give a value,
        ' returned as a Long. Any other key, a non-string key or Nothing gives Nothing.
        If pm_key Is Nothing Then
            Return Nothing
        End If
        If TypeOf (pm_key) Is String Then
            Dim key As String = CStr(pm_key)
            If key.Equals("CountOfCheck") Then
                Return countOfCheck
            End If
            If key.Equals("CountOfAppend") Then
                Return countOfAppend
            End If
        End If
        Return Nothing
    End Function

    ' request body
    Friend Function standingUp _
        (ByVal pm_RequestCode As Byte, ByVal pm_upStream As MemoryStream, ByVal pm_reader As BinaryReader) As Byte()
        '
        If DelayForTest <> 0 Then
            Thread.Sleep(DelayForTest)       ' wait some
        End If
        崋 = 0
        ' Every outcome except codes 82–86 returns a response buffer. Failures are caught and
        ' turned into an error payload instead of propagating.
        Dim bufferStream As MemoryStream
        Try
            Dim writer As BinaryWriter
            ' Code 65 reads nothing from the stream. It moves the focus to the top, marks every
            ' item for redraw and runs 盡.
            If pm_RequestCode = 65 Then
                De = 0
                De2 = -1
                PxDe = 0
                PxEDe = 0
                Qx = 0
                setInProcess(True)
                syncDisplay()
                盡()
            Else
                猗(pm_RequestCode, centralSideRequestCode, pm_upStream, pm_reader)
                pm_reader.Close()
                ' The focus row is derived from Px. With BodyPx 10 and BodyV 3, Px 17 gives row
                ' (17 − 10) \ 3 = 2. The E body works the same way from EBodyPx and EBodyV. A Px
                ' of -1, in the header, or in the tail resets De to 0 and De2 to -1.
                If pm_RequestCode <> 63 Then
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
                '
                ' 戻り値の設定
                '
                If pm_RequestCode < 19 Then
                    ' For hook requests the reported code combines the request and the hook.
                    ' Request 11 with hook 2300 reports 2311.
                    baseFB.RequestResponseCode = CShort(pm_RequestCode + 狆)
                Else
                    baseFB.RequestResponseCode = pm_RequestCode
                End If
                '
                setInProcess(True)
                setNoToShowMessage()
                '
                Select Case pm_RequestCode
                    Case 61
                        Throw New WorkFrameException("576435,requestHelper")
                    Case 63
                    ' Hook calls are timed with fStopw, but only hooks 2300 and 100 add to the
                    ' counters.
                    Case 11, 12, 13, 14, 15, 16, 17, 62, 64
                        fStopw.Reset()
                        fStopw.Start()
                        invokeHookMethod(pm_RequestCode)
                        If 狆 = 2300 Then
                            countOfCheck += 1
                            durationOfCheck += fStopw.ElapsedMilliseconds
                        ElseIf 狆 = 100 Then
                            countOfAppend += 1
                            durationOfAppend += fStopw.ElapsedMilliseconds
                        End If
                        fStopw.Stop()
                    Case 71
                        ' 犲 packs two flags: values of 2 or more turn recOn on, and odd values
                        ' turn recoverMode on. So 3 sets both, 2 only recOn, and 1 only
                        ' recoverMode.
                        Dim recOn As Boolean = (犲 >= 2)
                        Dim recoverMode As Boolean = ((犲 Mod 2) = 1)
                        跂(recOn, recoverMode)
                    Case 72
                        Select Case 牋
                            Case 2
                                當(牆)
                                屐(爼, 爿)
                                畭()
                            Case 3
                                當(牆)
                                屓(爼, 爿)
                                畭()
                            Case 12
                                孱()
                            Case 13
                                屏()
                            Case Else
                                Throw New WorkFrameException("576437,requestHelper")
                        End Select
                    Case 73
                        ' Unlike RecalcAll, this check does not upper-case zc, so only an
                        ' upper-case 'R' at position 0 allows it.
                        If DOPL.祕(zc, 0) <> "R"c Then
                            Throw New WorkFrameException("576438,requestHelper")
                        End If
                        Dim tmp26 As Integer = 甍(犹)
                        If 犧 Then
                            syncDisplay()
                        End If
                        setResultToShowMessage(tmp26)
                    Case 74
                        Dim tmp27 As Integer = 0
                        ' 牋 selects the region. Values 2 and 3 first move to row 牆, recalculate
                        ' that single row and then run 畭.
                        Select Case 牋
                            Case 1
                                tmp27 = RecalcBaseInitCall()
                                setResultToShowMessage(tmp27)
                            Case 4
                                tmp27 = RecalcEndCall()
                                setResultToShowMessage(tmp27)
                            Case 2
                                當(牆)
                                tmp27 = RecalcBdDeCall()
                                setResultToShowMessage(tmp27)
                                畭()
                            Case 3
                                當(牆)
                                tmp27 = RecalcEdDeCall()
                                setResultToShowMessage(tmp27)
                                畭()
                            Case 12
                                tmp27 = RecalcBaseCall()
                                setResultToShowMessage(tmp27)
                            Case 13
                                tmp27 = RecalcEBaseCall()
                                setResultToShowMessage(tmp27)
                            Case Else
                                Throw New WorkFrameException("576439,requestHelper")
                        End Select
                        婉 = False
                    Case 76
                        跌()
                        setResultToShowMessage(0)
                    Case 77
                        Dim tmp29 As Integer = 跛()
                        setResultToShowMessage(tmp29)
                    Case 78
                        跋()
                        setResultToShowMessage(0)
                    Case 79
                        跪()
                        setResultToShowMessage(0)
                    Case 66
                        Dim tmp20 As Boolean = 盒()
                        setResultToShowMessage(tmp20)
                    Case 65
                    ' Client replies to central-lead responses produce no buffer. invokeLocalSide
                    ' depends on this and throws if one comes back.
                    Case 82, 83, 84, 85, 86
                        Return Nothing
                    Case Else
                        Throw New WorkFrameException("576445,requestHelper")
                End Select
                '
            End If
            '
            baseFB.CentralLeadResponse = False
            ' Normal answers use code 91. Service code overrides set by invokeHookMethod apply to
            ' this one write and are then cleared.
            baseFB.RequestResponseCode = 91
            setInProcess(False)
            '
            bufferStream = New MemoryStream(1024)
            writer = New BinaryWriter(bufferStream)
            猊(responseServiceCode, centralSideRequestCode, writer)
            responseServiceCode = 91
            If ShowTransferDataSize Then
                DebugOut("■■ 転送バイト数 (下り) : " + DOPL.誥(DOPL.硼(bufferStream)))
            End If
            writer.Close()
        Catch e As Exception
            ' ni records the exception in CentralHookException. The client receives byte 91
            ' followed by that text, which is then cleared.
            ni(e)
            bufferStream = New MemoryStream(1024)
            Dim errWriter As New BinaryWriter(bufferStream)
            燬(errWriter, 91)
            WriteStreamString(errWriter, CentralHookException)
            CentralHookException = String.Empty
            errWriter.Close()
        End Try
        '
        If Not (Me Is Nothing) Then
            學 = 0
            孵 = 0
        End If
        '
        Return bufferStream.ToArray()
    End Function

    Private Function getTheDescendantAtTheTime(ByVal i As Integer) As FormSuper.descendantList
        ' Linear walk of the base's descendant list through 墮, matching 墸 against the id. It
        ' returns Nothing when no entry matches.
        Dim dscnd As FormSuper.descendantList = baseFB.壓
        Do While dscnd IsNot Nothing
            If dscnd.墸 = i Then
                Return dscnd
            End If
            dscnd = dscnd.墮
        Loop
        Return Nothing
    End Function

    Private Sub invokeHookMethod(ByVal p_code As Byte)
        ' Dispatches on the scaled hook code in 狆. Qx and the row offsets are refreshed from the
        ' current Px and De first, so each hook sees a consistent position.
        Qx = GetQxFromPx(Px)
        PxDe = BodyV * De
        PxEDe = EBodyV * De
        Dim hookCode As Short = 狆
        If hookCode = 2300 Then
            Dim hookNo As Short = 犲
            Dim flag1 As Boolean = False
            ' Bits 8192 and 4096 of 犲 are stripped into two flags. For example, 12291 = 8192 +
            ' 4096 + 3 leaves num 3 with both flags true.
            If (hookNo And 8192) <> 0 Then
                hookNo = CShort(hookNo - 8192)
                flag1 = True
            End If
            Dim flag2 As Boolean = False
            If (hookNo And 4096) <> 0 Then
                hookNo = CShort(hookNo - 4096)
                flag2 = True
            End If
            Dim num As Short = hookNo
            ' This hook needs a focused item whose zn kind character at Qx is not '='.
            If Px = -1 Then
                Throw New WorkFrameException("76411,invokeHookMethod")
            End If
            Dim kindChar As Char = DOPL.祕(zn, GetQxFromPx(Px))
            If kindChar = "="c Then
                Throw New WorkFrameException("76412,invokeHookMethod")
            End If
            Dim value As Object
            ' The text in 犢 is converted according to item kind 嚆. Kinds 10, 12, 14 and 21 turn
            ' empty text into Nothing. Kind 21 accepts only exactly "True" or "False", and kind 31
            ' records no result.
            Select Case nb(Px).嚆
                Case 1, 3, 5, 6, 7
                    value = na(犢)
                    setResultToShowMessage(妛(Px, value, num, flag1, flag2))
                Case 10
                    If 犢 Is Nothing OrElse 犢.Length = 0 Then
                        value = Nothing
                    Else
                        value = WrpInteger.valueOf(DOPL.誦(犢))
                    End If
                    setResultToShowMessage(妛(Px, value, num, flag1, flag2))
                Case 12, 14
                    If 犢 Is Nothing OrElse 犢.Length = 0 Then
                        value = Nothing
                    Else
                        value = New WrpDecimal(犢)
                    End If
                    setResultToShowMessage(妛(Px, value, num, flag1, flag2))
                Case 21
                    If 犢 Is Nothing OrElse 犢.Length = 0 Then
                        value = Nothing
                    ElseIf 犢.Equals("True") Then
                        value = New WrpBoolean(True)
                    ElseIf 犢.Equals("False") Then
                        value = New WrpBoolean(False)
                    Else
                        Throw New WorkFrameException("76414,invokeHookMethod")
                    End If
                    setResultToShowMessage(妛(Px, value, num, flag1, flag2))
                Case 31
                Case Else
                    Throw New WorkFrameException("76415,invokeHookMethod")
            End Select
            ' The hook value is appended to the next code-91 response by 豐.
            sendHookValue = True
        ElseIf hookCode = 4700 Then
        ElseIf hookCode = 4100 Then
            ' Hooks 4100, 4600 and 3600 run with Qx, 寫 and RecalcMode taken from the request, and
            ' put the previous RecalcMode back afterwards.
            Qx = 犲
            寫 = 犹
            Dim saveMode As Boolean = RecalcMode
            RecalcMode = 犒
            盧()
            RecalcMode = saveMode
            setResultToShowMessage(0)
        ElseIf hookCode = 4600 Then
            Qx = 犲
            寫 = 犹
            Dim saveMode As Boolean = RecalcMode
            RecalcMode = 犒
            盥()
            RecalcMode = saveMode
            setResultToShowMessage(0)
        ElseIf hookCode = 3600 Then
            Qx = 犲
            寫 = 犹
            Dim saveMode As Boolean = RecalcMode
            RecalcMode = 犒
            盥()
            RecalcMode = saveMode
            setResultToShowMessage(0)
        ElseIf hookCode = 2500 Then
            讒()
        ElseIf hookCode = 2600 Then
            ' The row for item 狃 is computed the same way standingUp does it, only for the
            ' duration of the call. The item is marked for redraw and the previous focus is put
            ' back.
            Qx = GetQxFromPx(狃)
            Dim saveDe As Integer = De
            Dim saveDe2 As Integer = De2
            Dim savePxDe As Integer = PxDe
            Dim savePxEDe As Integer = PxEDe
            If 狃 < BodyPx Then
                De = 0
                De2 = -1
            ElseIf 狃 < EBodyPx Then
                De = (狃 - BodyPx) \ BodyV
                De2 = De
            ElseIf 狃 < TailPx Then
                De = (狃 - EBodyPx) \ EBodyV
                De2 = De
            Else
                De = 0
                De2 = -1
            End If
            PxDe = BodyV * De
            PxEDe = EBodyV * De
            Dim itm As ItemBase = nb(狃)
            甞(itm, 爿)
            nb(狃).Incoherent = True
            踈()
            De = saveDe
            De2 = saveDe2
            PxDe = savePxDe
            PxEDe = savePxEDe
        ElseIf hookCode = 2800 Then
            盖()
        ElseIf hookCode = 3000 Then
            Dim msg_hint As String = 讙()
            If msg_hint Is Nothing Then
                setResultToShowMessage(String.Empty)
            Else
                setResultToShowMessage(msg_hint)
            End If
        ElseIf hookCode = 3100 Then
            讚()
        ElseIf hookCode = 3400 Then
            Dim hintText As String = 谺(CInt(犲), De)
            If hintText Is Nothing Then
                setResultToShowMessage(String.Empty)
            Else
                setResultToShowMessage(hintText)
            End If
        ElseIf hookCode = 300 Then
            Throw New WorkFrameException("76455,invokeHookMethod")
        ElseIf hookCode = 400 Then
            譫()
        ElseIf hookCode = 1200 Then
            Throw New WorkFrameException("74755,invokeHookMethod")
        ElseIf hookCode = 1500 Then
            譚()
        ElseIf hookCode = 1900 Then
            盍()
        ElseIf hookCode = 5100 Then
            讌(犹)
        ElseIf hookCode = 5200 Then
            譟()
        ElseIf hookCode = 5000 Then
            讎()
        ElseIf hookCode = 100 Then
            Dim tmp10 As Integer = 鯲()
            setResultToShowMessage(tmp10)
        ElseIf hookCode = 200 Then
            Dim tmp11 As Boolean = 鰺(犹, p_code)
            setResultToShowMessage(tmp11)
            ' Unless 崋 has become 106, the answer goes out with service code 90.
            If 崋 = 106 Then
            Else
                responseServiceCode = 90
            End If
        ElseIf hookCode = 600 Then
            Dim tmp12 As Integer = 鯡()
            setResultToShowMessage(tmp12)
        ElseIf hookCode = 4300 Then
            Dim tmp13 As Boolean = 鯔()
            setResultToShowMessage(tmp13)
        ElseIf hookCode = 700 Then
            讓()
        ElseIf hookCode = 1000 Then
            Dim tmp15 As Boolean = 鯤(犹)
            ' Code 104 in 崋 sends only the Boolean. Otherwise, with zero rows or with
            ' I_TransitCntSaver off, only the code in 崋 is sent. If rows exist and the saver is
            ' on, the row count goes out with a full redraw. The same rule follows hooks 900,
            ' 1400, 500, 1600, 1300 and 2100, each with its own 崋 code.
            If 崋 = 104 Then
                setResultToShowMessage(tmp15)
            Else
                鯢()
                If LastDe = 0 OrElse Not I_TransitCntSaver Then
                    崋 = 120
                Else
                    setResultToShowMessage(getRowsForTransit())
                    syncDisplay()
                End If
                responseServiceCode = 89
            End If
        ElseIf hookCode = 4900 Then
            Dim tmp16 As Boolean = 鯣()
            崋 = 104
            setResultToShowMessage(tmp16)
        ElseIf hookCode = 1100 Then
            Dim tmp17 As Integer = 鯒()
            setResultToShowMessage(tmp17)
        ElseIf hookCode = 900 Then
            皺()
            If LastDe = 0 OrElse Not I_TransitCntSaver Then
                崋 = 116
            Else
                setResultToShowMessage(getRowsForTransit())
                syncDisplay()
            End If
        ElseIf hookCode = 1400 Then
            鯰()
            If LastDe = 0 OrElse Not I_TransitCntSaver Then
                崋 = 118
            Else
                setResultToShowMessage(getRowsForTransit())
                syncDisplay()
            End If
        ElseIf hookCode = 500 Then
            盂()
            If LastDe = 0 OrElse Not I_TransitCntSaver Then
                崋 = 120
            Else
                setResultToShowMessage(getRowsForTransit())
                syncDisplay()
            End If
        ElseIf hookCode = 1600 Then
            鯱()
            If LastDe = 0 OrElse Not I_TransitCntSaver Then
                崋 = 119
            Else
                setResultToShowMessage(getRowsForTransit())
                syncDisplay()
            End If
        ElseIf hookCode = 1300 Then
            鰕()
            If LastDe = 0 OrElse Not I_TransitCntSaver Then
                崋 = 117
            Else
                setResultToShowMessage(getRowsForTransit())
                syncDisplay()
            End If
        ElseIf hookCode = 1700 Then
            Dim tmp18 As Integer = 鯑()
            setResultToShowMessage(tmp18)
        ElseIf hookCode = 1800 Then
            Dim tmp19 As Integer = 鯏()
            setResultToShowMessage(tmp19)
        ElseIf hookCode = 2000 Then
            Dim tmp21 As Integer = 鯆()
            setResultToShowMessage(tmp21)
        ElseIf hookCode = 4800 Then
            Dim tmp22 As Integer = 鮹()
            If 崋 = 105 Then
                setResultToShowMessage(tmp22)
            Else
                Dim tmp23 As Boolean = 鯊()
                setResultToShowMessage(tmp23)
            End If
        ElseIf hookCode = 2100 Then
            Dim tmp24 As Boolean = 闖(犹)
            If 崋 = 121 Then
                setResultToShowMessage(tmp24)
            Else
                闔()
                If LastDe = 0 OrElse Not I_TransitCntSaver Then
                    崋 = 120
                Else
                    setResultToShowMessage(getRowsForTransit())
                    syncDisplay()
                End If
                responseServiceCode = 88
            End If
        ElseIf hookCode = 4200 Then
            ' The 42nd character of za (index 41) is passed to 譯 together with 犖 and 犲, and the
            ' returned object is reported as a jump target.
            Dim optChar As Char = DOPL.祕(za, 41)
            Dim hookRtn As Object = 譯(optChar, 犖, CInt(犲))
            setJumpTargetToShowMessage(hookRtn)
        ElseIf hookCode = 3500 Then
            ' Focus moves to item 狃 for the call. De comes from 娑 and is clamped to 0 when
            ' negative. The previous Qx, Px and rows are restored afterwards.
            Dim tgtPx As Integer = 狃
            Dim tgtQx As Integer = GetQxFromPx(tgtPx)
            Dim saveQx As Integer = Qx
            Dim savePx As Integer = Px
            Dim saveDe As Integer = De
            Dim saveDe2 As Integer = De2
            Qx = tgtQx
            Px = tgtPx
            De2 = 娑(Px)
            If De2 < 0 Then
                De = 0
            Else
                De = De2
            End If
            PxDe = BodyV * De
            PxEDe = EBodyV * De
            讖(tgtQx)
            Qx = saveQx
            Px = savePx
            De = saveDe
            De2 = saveDe2
            PxDe = BodyV * De
            PxEDe = EBodyV * De
        ElseIf hookCode = 4400 Then
            ' Hook 4400 ends the application only on the form with FormBaseId -1, while 4500
            ' always does. Both run 屎 and then answer with an empty string.
            If Not exitProcessed Then
                exitProcessed = True
                If FormBaseId = -1 Then
                    DOPL.EndApplication()
                End If
                屎()
            End If
            setResultToShowMessage(String.Empty)
        ElseIf hookCode = 4500 Then
            If Not exitProcessed Then
                exitProcessed = True
                DOPL.EndApplication()
                屎()
            End If
            setResultToShowMessage(String.Empty)
        Else
            ' Unknown hook codes throw, as do 300 and 1200.
            Throw New WorkFrameException("76457,invokeHookMethod")
        End If
    End Sub

    ' Central 用の RecalcMode 
    Protected Overrides Sub SetMode(ByVal p_me As Integer)
        If Not IsCentralFormBase() Then MyBase.SetMode(p_me) : Exit Sub
        ' Only modes 1 to 4 are accepted, and any other value throws.
        Select Case p_me
            Case 1
                If Mode <> 1 Then
                    Mode = 1
                End If
            Case 2
                If Mode <> 2 Then
                    Mode = 2
                End If
            Case 3
                If Mode <> 3 Then
                    Mode = 3
                End If
            Case 4
                If Mode <> 4 Then
                    Mode = 4
                End If
            Case Else
                Throw New WorkFrameException("80120,SetMode")
        End Select
    End Sub

    Friend Overrides Sub 贔(ByVal p_FocusDe As Integer, ByVal p_BodY As Byte, ByVal p_diffDe As Integer)
        If Not IsCentralFormBase() Then MyBase.贔(p_FocusDe, p_BodY, p_diffDe) : Exit Sub
        ' A diff of 0 does nothing. Otherwise the items of one row are visited from p_FocusDe:
        ' BodyV items for kind 2 and EBodyV items for kind 3. With p_FocusDe 20 and BodyV 3 that
        ' is items 20..22. A diff of 1 calls 啣, 2 calls 啌, and any other value leaves the items
        ' untouched.
        If p_diffDe = 0 Then
            Exit Sub
        End If
        Dim j As Integer = p_FocusDe
        Dim loopTo As Integer
        Select Case p_BodY
            Case 2
                loopTo = p_FocusDe + BodyV
            Case 3
                loopTo = p_FocusDe + EBodyV
            Case Else
                Throw New WorkFrameException("17190,PerformSetDeInO")
        End Select
        '
        Do While j < loopTo
            Dim itm As ItemBase = nb(j)
            Select Case p_diffDe
                Case 3
                Case 1
                    itm.啣()
                Case 2
                    itm.啌()
                Case Else
            End Select
            j = (j + 1)
        Loop
    End Sub

    Public Function invokeLocal(ByVal pm_RmObject As Object) As Object
        疚("invokeLocal")
        ' Public entry point. It refuses to run inside the navigation hooks when I_TransitCntSaver
        ' and 寳 are set, and passes -1 as the item number.
        If I_TransitCntSaver AndAlso 寳 Then
            Throw New WorkFrameException("｢転送回数最少化の指定がされているので､ フックメソッド Current, Nexth, Prev, First, Last の中では使用できません (invokeLocal)｣")
        End If
        Dim rtn As Object = invokeLocalHelper(pm_RmObject, -1)
        Return rtn
    End Function

    Friend Function invokeLocalHelper(ByVal rm_item As Object, ByVal p_no As Integer) As Object
        ' This form must be the base's current form, outside the Central hook and outside
        ' initial-value or Recalc processing unless 媽 is set.
        If ifFinishing Then
            Throw New WorkFrameException("｢すでに終了処理を実施中なので使用できません (invokeLocal)｣")
        End If
        If baseFB.CurrentFormBaseId <> FormBaseId Then
            Throw New WorkFrameException("｢他の画面または他の画面の項目なので使用できません (invokeLocal)｣")
        End If
        If 瘠 Then
            Throw New WorkFrameException("｢フックメソッド Central の中なので使用できません (invokeLocal)｣")
        End If
        If Not 媽 Then
            If RecalcMode OrElse DerivedByInitVal Then
                Throw New WorkFrameException("｢I/R 処理中 (初期値派生処理中または Recalc モード) なので使用できません (invokeLocal)｣")
            End If
        End If
        Dim rtn As Object
        If 孕 Then
            ' 猴 and 猝 go out with service code 94; the item number is sent plus one, so -1 becomes
            ' 0. The result 猖 is filled by the client's code-84 reply.
            Qx = GetQxFromPx(p_no)
            PxDe = BodyV * De
            PxEDe = EBodyV * De
            '
            猴 = p_no
            猝 = rm_item
            baseFB.CentralLeadResponse = True
            baseFB.RequestResponseCode = 94
            invokeLocalSide(BG_INVOKE_LOCAL)

            rtn = 猖
        Else
            Throw New WorkFrameException("｢セントラル側主導機能が使用できません (invokeLocal)｣")
        End If
        Return rtn
    End Function

    Friend Overrides Sub 跌()
        If Not IsCentralFormBase() Then MyBase.跌() : Exit Sub
        ' Mode 3 forbids row deletion. The body is handled when Px is in the body, and the E body
        ' when Px is in the E body.
        If Mode = 3 Then
            Throw New WorkFrameException("63110,DeleteDeManager")
        End If
        If 跫() Then
            塒(De)
            If Not (崔 AndAlso Not RunOptionLocalPiece AndAlso 嫂) Then
                Throw New WorkFrameException("63120,DeleteDeManager")
            End If
            If 墫(De) Then
                崗 = -1
            End If
            Dim irf As Boolean = 塰(De)
            塢()
            ' When 塰 reports it, the last row slot is marked for redraw. With BodyPx 10, BodyV 3
            ' and MaxDe 4 that is items 22, 23 and 24.
            If irf Then
                Dim tgtLn As Integer = BodyPx + (BodyV * MaxDe)
                Dim k As Integer
                For k = 0 To BodyV - 1 Step 1
                    nb(tgtLn + k).Incoherent = True
                Next k
            End If
            崗 = 墹(-1)
            ' With no rows left, only the current row is recalculated. Otherwise the whole body is
            ' recalculated, and LastDe shrinks by one when 墫 holds for the old last row.
            If LastDe = 0 Then      ' 0 行の場合
                DerivedOrigin = String.Empty
                PxDe = BodyV * De
                PxEDe = EBodyV * De
                recalcBdDeWithTrigger(True)
            Else
                DerivedOrigin = String.Empty
                recalcBdWithTrigger(True)
                If 墫(LastDe - 1) Then
                    LastDe = LastDe - 1
                    If De < 壞 Then
                        壞 = 壞 - 1
                    End If
                End If
            End If
            跚()
        End If
        If 跣() Then
            塒(De)
            If Not (崔 AndAlso Not RunOptionLocalPiece AndAlso 嫂) Then
                Throw New WorkFrameException("63130,DeleteDeManager")
            End If
            If 墟(De) Then
                崕 = -1
            End If
            Dim irf As Boolean = 塰(De)
            塢()
            If irf Then
                Dim tgtLn As Integer = EBodyPx + (EBodyV * MaxEDe)
                Dim k As Integer
                For k = 0 To EBodyV - 1 Step 1
                    nb(tgtLn + k).Incoherent = True
                Next k
            End If
            崕 = 墅(-1)
            ' Mirror of the body case, using the E body bounds, row counts and recalculation.
            If LastEDe = 0 Then      ' 0 行の場合
                DerivedOrigin = String.Empty
                PxDe = BodyV * De
                PxEDe = EBodyV * De
                recalcEdDeWithTrigger(True)
            Else
                DerivedOrigin = String.Empty
                recalcEdWithTrigger(True)
                If 墟(LastEDe - 1) Then
                    LastEDe = LastEDe - 1
                    If De < 墺 Then
                        墺 = 墺 - 1
                    End If
                End If
            End If
            跖()
        End If
        InitValStatus = 0
    End Sub

    Friend Overrides Function 跛() As Integer
        If Not IsCentralFormBase() Then Return MyBase.跛()
        ' Insert runs in the body and in the E body under the same conditions as delete. Mode 3 is
        ' again rejected.
        If Mode = 3 Then
            Throw New WorkFrameException("63210,InsertDeManager")
        End If
        If 跫() Then
            If 墹(-1) <> 崗 Then
                崗 = 墹(-1)
            End If
            畸()
            If Not (崔 AndAlso Not RunOptionLocalPiece AndAlso 嫂) Then
                Throw New WorkFrameException("63220,InsertDeManager")
            End If
            ' When 崗 is negative and LastDe already exceeds MaxDe, the insert is refused.
            If 崗 >= 0 Then
                塰(崗)
                If 崗 < De Then
                    疆(De - 1)
                End If
            ElseIf LastDe > MaxDe Then
                畭()
                Throw New WorkFrameException("63224,InsertDeManager")
            End If
            塹(De)
            塢()
            疇 = True
            PxDe = BodyV * De
            PxEDe = EBodyV * De
            ' Before 賚 runs, an item whose StatusC lies outside 1..5 must match its 嚔, or the
            ' insert fails.
            If nb(Px).StatusC < 1 OrElse nb(Px).StatusC >= 6 Then
                If nb(Px).StatusC <> nb(Px).嚔 Then
                    Throw New WorkFrameException("23,StatusF")
                End If
            End If
            賚(2, nb(Px).嚔)
            疇 = False
            ' Inserting at or beyond 壞 counts as an append, and the new row becomes 崗.
            If De >= 壞 Then   ' 新しい行の挿入 (追加に等しい)
                崗 = De
            End If
            畭()
            跚()
        End If
        If 跣() Then
            If 墅(-1) <> 崕 Then
                崕 = 墅(-1)
            End If
            畸()
            If Not (崔 AndAlso Not RunOptionLocalPiece AndAlso 嫂) Then
                Throw New WorkFrameException("63230,InsertDeManager")
            End If
            If 崕 >= 0 Then
                塰(崕)
                If 崕 < De Then
                    疆(De - 1)
                End If
            ElseIf LastEDe > MaxEDe Then
                畭()
                Throw New WorkFrameException("63234,InsertDeManager")
            End If
            塹(De)
            塢()
            疇 = True
            PxDe = BodyV * De
            PxEDe = EBodyV * De
            If nb(Px).StatusC < 1 OrElse nb(Px).StatusC >= 6 Then
                If nb(Px).StatusC <> nb(Px).嚔 Then
                    Throw New WorkFrameException("33,StatusF")
                End If
            End If
            賽(2, nb(Px).嚔)
            疇 = False
            If De >= 墺 Then   ' 新しい行の挿入 (追加に等しい)
                崕 = De
            End If
            畭()
            跖()
        End If
        InitValStatus = 0
        Return 0
    End Function

    Friend Overrides Sub 跋()
        ' Restores the row recorded by request code 78. Only body-kind rows are supported, for
        ' both the body and the E body.
        If Not IsCentralFormBase() Then MyBase.跋() : Exit Sub

        If Mode = 3 Then
            Throw New WorkFrameException("63310,UndoDeManager")
        End If
        If 跟() Then
            If 墹(-1) <> 崗 Then
                崗 = 墹(-1)
            End If
            當(oldBeforePxDe)
            If oldBeforePxDeKind = PX_KIND_BODY Then   ' Body の場合
                If Not (崔 AndAlso Not RunOptionLocalPiece AndAlso 嫂) Then
                    Throw New WorkFrameException("63320,UndoDeManager")
                End If
                If 崗 >= 0 Then
                    塰(崗)
                    If 崗 < De Then
                        疆(De - 1)
                    End If
                End If
                塹(oldBeforePxDe)
                崗 = 墹(-1)
                塢()
                堽(oldBeforePxDe)
                ' If 墫 holds for the restored row it becomes 崗 again. Otherwise its derivations
                ' are recalculated.
                If 墫(oldBeforePxDe) Then
                    崗 = oldBeforePxDe
                Else
                    DerivedOrigin = String.Empty
                    recalcBdDeWithTrigger(True)
                End If
                崗 = 墹(-1)
            Else
                Throw New WorkFrameException("63324,UndoDeManager")
            End If
            畭()
            跚()
        End If
        If 跼() Then
            If 墅(-1) <> 崕 Then
                崕 = 墅(-1)
            End If
            當(oldBeforePxDeE)
            If oldBeforePxDeKindE = PX_KIND_BODY Then
                If Not (崔 AndAlso Not RunOptionLocalPiece AndAlso 嫂) Then
                    Throw New WorkFrameException("63330,UndoDeManager")
                End If
                If 崕 >= 0 Then
                    塰(崕)
                    If 崕 < De Then
                        疆(De - 1)
                    End If
                End If
                塹(oldBeforePxDeE)
                崕 = 墅(-1)
                塢()
                堽(oldBeforePxDeE)
                If 墟(oldBeforePxDeE) Then
                    崕 = oldBeforePxDeE
                Else
                    DerivedOrigin = String.Empty
                    recalcEdDeWithTrigger(True)
                End If
                崕 = 墅(-1)
            Else
                Throw New WorkFrameException("63334,UndoDeManager")
            End If
            畭()
            跖()
        End If
    End Sub

    Friend Overrides Sub 跪()
        ' Copying needs a row above the current one (De > 0), and 墫 must be false for that row.
        If Not IsCentralFormBase() Then MyBase.跪() : Exit Sub
        If Mode = 3 Then
            Throw New WorkFrameException("63410,CopyDeManager")
        End If
        If 跫() Then
            If De = 0 OrElse 墫(De - 1) Then
                Throw New WorkFrameException("63420,CopyDeManager")
            End If
            畸()
            If 墹(-1) <> 崗 Then
                崗 = 墹(-1)
            End If
            If Not (崔 AndAlso Not RunOptionLocalPiece AndAlso 嫂) Then
                Throw New WorkFrameException("63424,CopyDeManager")
            End If
            If 崗 >= 0 Then
                塰(崗)
                If 崗 < De Then
                    疆(De - 1)
                End If
            ElseIf LastDe > MaxDe Then
                Throw New WorkFrameException("63426,CopyDeManager")
            End If
            塹(De)
            塒(De - 1)
            堽(De)
            塢()
            ' Each item of the new row gets 咼. With BodyPx 10, BodyV 3 and De 2 that is items
            ' 16..18.
            Dim spx As Integer = BodyPx + (BodyV * De)
            Dim j As Integer
            For j = 0 To BodyV - 1 Step 1
                Dim tgtLn As Integer = spx + j
                nb(tgtLn).咼()
            Next j

            崗 = -1
            DerivedOrigin = String.Empty
            PxDe = BodyV * De
            PxEDe = EBodyV * De
            recalcBdDeWithTrigger(True)
            畭()
            ' When the rows now exceed MaxDe, the method returns before 跚 and without resetting
            ' InitValStatus.
            If LastDe > MaxDe Then
                Exit Sub
            End If
            跚()
        End If
        If 跣() Then
            If De = 0 OrElse 墟(De - 1) Then
                Throw New WorkFrameException("63430,CopyDeManager")
            End If
            畸()
            If 墅(-1) <> 崕 Then
                崕 = 墅(-1)
            End If
            If Not (崔 AndAlso Not RunOptionLocalPiece AndAlso 嫂) Then
                Throw New WorkFrameException("63434,CopyDeManager")
            End If
            If 崕 >= 0 Then
                塰(崕)
                If 崕 < De Then
                    疆(De - 1)
                End If
            ElseIf LastEDe > MaxEDe Then
                Throw New WorkFrameException("63436,CopyDeManager")
            End If
            塹(De)
            塒(De - 1)
            堽(De)
            塢()
            Dim spx As Integer = EBodyPx + (EBodyV * De)
            Dim j As Integer
            For j = 0 To EBodyV - 1 Step 1
                Dim tgtLn As Integer = spx + j
                nb(tgtLn).咼()
            Next j

            崕 = -1
            DerivedOrigin = String.Empty
            PxDe = BodyV * De
            PxEDe = EBodyV * De
            recalcEdDeWithTrigger(True)
            畭()
            If LastEDe > MaxEDe Then
                Exit Sub
            End If
            跖()
        End If
        InitValStatus = 0
    End Sub

    Friend Overrides Function 跫() As Boolean
        If Not IsCentralFormBase() Then Return MyBase.跫()
        ' True while Px lies in the body range.
        If Px >= BodyPx AndAlso Px < EBodyPx Then
            Return True
        End If
        Return False
    End Function

    Friend Overrides Function 跟() As Boolean
        If Not IsCentralFormBase() Then Return MyBase.跟()
        ' Also true when there is no E body, so undo acts on the body wherever the focus is.
        If ((Px >= BodyPx AndAlso Px < EBodyPx) OrElse (EBodyV = 0)) Then
            Return True
        End If
        Return False
    End Function

    Friend Overrides Function 跣() As Boolean
        If Not IsCentralFormBase() Then Return MyBase.跣()
        ' True while Px lies in the E body range.
        If (Px >= EBodyPx AndAlso Px < TailPx) Then
            Return True
        End If
        Return False
    End Function

    Friend Overrides Function 跼() As Boolean
        If Not IsCentralFormBase() Then Return MyBase.跼()
        ' Also true when there is no body, letting undo act on the E body wherever the focus is.
        If ((Px >= EBodyPx AndAlso Px < TailPx) OrElse (BodyV = 0)) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' 婉 is on only while the recalculation runs, and the recalculation result is passed back.
    ''' </summary>
    Private Function recalcBdWithTrigger(ByVal p_f As Boolean) As Integer
        婉 = p_f
        Dim Rtn As Integer
        Rtn = RecalcBaseCall()
        婉 = False
        Return Rtn
    End Function

    Private Function recalcEdWithTrigger(ByVal p_f As Boolean) As Integer
        婉 = p_f
        Dim Rtn As Integer
        Rtn = RecalcEBaseCall()
        婉 = False
        Return Rtn
    End Function

    Private Function recalcBdDeWithTrigger(ByVal p_f As Boolean) As Integer
        婉 = p_f
        Dim Rtn As Integer
        Rtn = RecalcBdDeCall()
        婉 = False
        Return Rtn
    End Function

    Private Function recalcEdDeWithTrigger(ByVal p_f As Boolean) As Integer
        婉 = p_f
        Dim Rtn As Integer
        Rtn = RecalcEdDeCall()
        婉 = False
        Return Rtn
    End Function

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Sub AddAppEventHandler(ByVal pm_handler As IAppEventHandler)
        ' Registration shares the list's lock with RaiseAppEvent, so it waits while an event is
        ' being delivered on another thread.
        SyncLock handleAppEvents
            handleAppEvents.Add(pm_handler)
        End SyncLock
    End Sub

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Sub RemoveAppEventHandler(ByVal pm_handler As IAppEventHandler)
        SyncLock handleAppEvents
            handleAppEvents.Remove(pm_handler)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Handlers run in registration order on the caller's thread, while the lock is held. A handler
    ''' that adds or removes handlers from inside the call changes the list during enumeration,
    ''' which the List enumerator rejects with an exception. An exception from one handler stops
    ''' delivery to the rest.
    ''' </summary>
    Public Sub RaiseAppEvent(ByVal pm_args As Object)
        Dim ehdl As IAppEventHandler
        SyncLock handleAppEvents
            For Each ehdl In handleAppEvents
                ehdl.AppEventOccured(Me, pm_args)
            Next ehdl
        End SyncLock
    End Sub

End Class
