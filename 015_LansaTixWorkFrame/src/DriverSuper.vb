' Holds the per-form state that every driver shares: the cursor position Px, the current row De
' and its derived offsets, the row limits, run options, debug switches and a buffered status
' message. It also wraps each overridable hook method in one call pattern. Most wrappers skip
' their hook when 痙 is True, emit a trace line through 疥 or nz, and raise flags such as InDriver,
' RecalcMode or ZeroFlag around the hook. They hand any exception to k1 with the hook's code, then
' check that the hook left De, Qx, Px or the 疔 cursor snapshot unchanged. Recalculation runs as
' head, body rows, extended-body rows and tail; the row loops push De on a fixed-depth stack, step
' it from 0, and pop it in Finally. Status output goes to an overridable method when myForm is
' set, and into buffer fields flagged by StatusPending on the central FormBase.
Imports System.Drawing

''' <summary>
''' Derived drivers supply the MustOverride members and may override any hook below; the defaults
''' here return fixed values or do nothing.
''' </summary>
Public MustInherit Class DriverSuper

    Public myForm As System.Windows.Forms.Form = Nothing

    Public MainForm As String = String.Empty

    ''' <summary>
    ''' 甕 compares Px before and after its hook and throws when the hook moved it.
    ''' </summary>
    Public Px As Integer = -1   ' Current cursor px (-1 = None)

    ''' <summary>
    ''' 疚 reads CurrentFormBaseId from baseFB, so baseFB has to be set before StatusClear or
    ''' StatusOut is called.
    ''' </summary>
    Public baseFB As FormBase

    Public parentFB As FormBase

    ''' <summary>
    ''' Must equal baseFB.CurrentFormBaseId for StatusClear and StatusOut to proceed; otherwise 疚
    ''' throws with the API name in the message.
    ''' </summary>
    Public FormBaseId As Integer

    ''' <summary>
    ''' 甍 runs each recalculation stage only when its count is above zero: HeadV gates the head
    ''' hook, BodyV the row loop, EBodyV the extended row loop and TailV the tail hook. BodyV and
    ''' EBodyV also scale De into PxDe and PxEDe.
    ''' </summary>
    Public HeadV As Integer
    Public BodyV As Integer
    Public EBodyV As Integer
    Public TailV As Integer

    ''' <summary>
    ''' getRI and 疥 use 瘴, not the length of 疽, as the exclusive upper bound for an index, so getRI
    ''' never returns an entry of 疽 at or beyond 瘴.
    ''' </summary>
    Friend 瘴 As Integer    'Actual number of RepItems in the FormBase

    ''' <summary>
    ''' RecalcBaseLoop stops when De reaches LastDe or passes MaxDe, whichever comes first; with
    ''' LastDe 0 no row runs.
    ''' </summary>
    Public LastDe As Integer = 0    ' Last De

    Public LastEDe As Integer = 0   ' Last EDe

    ''' <summary>
    ''' Inclusive bound: the body loop still processes the row whose De equals MaxDe, so with MaxDe
    ''' 2 and LastDe 10, rows 0, 1 and 2 run.
    ''' </summary>
    Public MaxDe As Integer

    Public MaxEDe As Integer

    ''' <summary>
    ''' Set True only while 畉 runs the 'K' or 'C' hook, and reset on both the normal and the
    ''' exception path.
    ''' </summary>
    Friend InCursorHook As Boolean = False
    Protected InRelCheckHookMethod As Boolean = False

    Friend 瘢 As Boolean = False

    ' True: inside a Driver
    Friend InDriver As Boolean = False

    Friend 瘠 As Boolean = False

    ''' <summary>
    ''' 甦 sets ZeroFlag True for the duration of each hook call it makes (PrintDriver, iv,
    ''' DisplaySubDriver).
    ''' </summary>
    Friend ZeroFlag As Boolean = False

    Friend 瘟 As Boolean = False

    ' StatusColor
    Friend Shared 瘉 As Color
    Friend Shared 瘍 As Color
    Friend Shared 瘋 As Color
    Friend Shared 痳 As Color
    Friend Shared 痲 As Color
    Friend Shared 痺 As Color
    Friend Shared 痰 As Color
    ''' <summary>
    ''' j3 uses 瘁 as the color of its status message; being Shared, these colors are one set for
    ''' every driver instance.
    ''' </summary>
    Friend Shared 瘁 As Color
    Friend Shared 痼 As Color

    ' Run option
    Protected WorkBool As Boolean

    ''' <summary>
    ''' When True, the init-value wrappers (甌, 甄, 谿, 瓱, 豈, 瓲) skip their hooks and 甞 ignores the 'I'
    ''' item code.
    ''' </summary>
    Protected Friend RunOptionLocalPiece As Boolean = False

    ''' <summary>
    ''' Must be True for any init-value wrapper to run its hook.
    ''' </summary>
    Friend RunOptionInitValue As Boolean
    Friend 痾 As Boolean = False
    ''' <summary>
    ''' 甍 throws when called with headSkipped True while 痞 is False.
    ''' </summary>
    Friend 痞 As Boolean
    Friend 痣 As Boolean = False
    ''' <summary>
    ''' When True, most wrappers bypass their hook: recalculation calls return NORMAL, 畉 returns 1,
    ''' and 甦 ends with WorkBool False.
    ''' </summary>
    Friend 痙 As Boolean = False

    ' Process code on Deny
    Friend Const DENY_ERROR As Integer = 1
    Friend Const DENY_SKIP As Integer = 2
    Friend Const DENY_JUMP As Integer = 3
    ''' <summary>
    ''' 甦 takes the character DOPL.祕 returns for za with 13 to decide whether hook 114 runs, and the
    ''' same for zb to decide whether hook 14 runs.
    ''' </summary>
    Protected za As String = String.Empty
    Protected zb As String = String.Empty
    ''' <summary>
    ''' 甞 and 甓 take their per-item driver code from zp through DOPL.祕 with Qx.
    ''' </summary>
    Protected Friend zp As String = String.Empty

    ''' <summary>
    ''' Forced True while any recalculation hook runs and put back to its saved value afterwards, in
    ''' the catch too, so the caller sees its own mode again.
    ''' </summary>
    Public RecalcMode As Boolean = False
    ''' <summary>
    ''' True only while an init-value hook (m5, m6, m7 or RecalcEdDeDriverInit) runs; the catch
    ''' clears it as well.
    ''' </summary>
    Public DerivedByInitVal As Boolean = False

    ''' <summary>
    ''' True only while 甃 or 瓸 runs its row loop; RecalcBaseCall and RecalcEBaseCall run the same
    ''' loops with it False.
    ''' </summary>
    Friend InRecalcInit As Boolean = False
    ''' <summary>
    ''' Raised for the span of each init-value wrapper, from before its hook until after
    ''' ResetForbiddenCursor.
    ''' </summary>
    Friend 疼 As Boolean = False

    ''' <summary>
    ''' Read through getRI, which bounds the index by 瘴.
    ''' </summary>
    Friend 疽() As RepItem

    ' Debug option with config file
    Protected Friend DebugConfig As Boolean = False
    Public DebugFormHook As Boolean = False     'Output the calling condition of the form's hook method
    Public DebugItemHook As Boolean = False     'Output the calling condition of the item's hook method
    Public DebugRelCheck As Boolean = False     'Output the calling condition of the relcheck's hook method
    Public ShowTransferDataSize As Boolean = False     'Output the transfer data size
    ''' <summary>
    ''' nz and 疝 trace a form hook only when the bit that FormHookBits selects is set in
    ''' FormOptionCode.
    ''' </summary>
    Friend FormOptionCode As Long
    Public FormHookOption As Long
    ''' <summary>
    ''' 51 entries (0 to 50) addressed by code minus 101, so hook codes 101 through 151 map onto it;
    ''' code 114, for example, reads entry 13.
    ''' </summary>
    Friend FormHookBits() As Long = New Long(50) {}
    Public ItemHookOption As Long
    ''' <summary>
    ''' 44 entries (0 to 43) addressed by code minus 1 in 疥, so code 14 reads entry 13.
    ''' </summary>
    Friend ItemHookBits() As Long = New Long(43) {}
    ''' <summary>
    ''' -1 means no forbidden-cursor tracking. 甦 and 甞 copy it into 疂 before a hook, and 疉 throws
    ''' afterwards if it then holds a value other than -1 that differs from the copy.
    ''' </summary>
    Friend 疔 As Integer = -1
    ''' <summary>
    ''' Snapshot of 疔 taken right before a hook; 疉 compares against it.
    ''' </summary>
    Friend 疂 As Integer
    Protected Qx As Integer

    ''' <summary>
    ''' The row loops force 疇 True for their duration and restore the caller's value in Finally.
    ''' </summary>
    Friend 疇 As Boolean = True

    ' Derived Operation
    Public De As Integer
    ''' <summary>
    ''' 疆 sets it to the same value as De, and it is saved next to De on the stack, so 畭 restores
    ''' both together.
    ''' </summary>
    Public De2 As Integer
    ''' <summary>
    ''' Recomputed from De whenever 疆 or 畭 changes it: PxDe is BodyV times De and PxEDe is EBodyV
    ''' times De.
    ''' </summary>
    Protected PxDe As Integer
    Protected PxEDe As Integer

    ''' <summary>
    ''' VB array bounds are inclusive, so the arrays below get DE_STACK_MAX + 1 slots. 畸 refuses a
    ''' push once the pointer reaches DE_STACK_MAX, so at most 10 saves can be outstanding.
    ''' </summary>
    Private Const DE_STACK_MAX As Integer = 10      ' Depth of De stack
    Private DeStackPointer As Integer = 0        ' De stack pointer
    Private DeStack(DE_STACK_MAX) As Integer     ' De stack for SaveDe / RestoreDe
    Private De2Stack(DE_STACK_MAX) As Integer    ' De2 stack for SaveDe / RestoreDe

    ''' <summary>
    ''' Set by StatusOut on the central FormBase and by StatusClear whenever it resets the buffered
    ''' text, marking that 畤, 畩 or 畚 changed.
    ''' </summary>
    Friend StatusPending As Boolean = False

    ' StatusClear
    Friend 畤 As String

    ''' <summary>
    ''' Color of the last buffered message; a StatusClear with this same color blanks the text.
    ''' </summary>
    Friend 畩 As Color

    ''' <summary>
    ''' Beep request kept by StatusOut on the central FormBase.
    ''' </summary>
    Friend 畚 As Boolean

    ''' <summary>
    ''' Set True on every StatusOut call, whatever the form type; nothing in this class clears it.
    ''' </summary>
    Friend 畆 As Boolean

    ''' <summary>
    ''' Reset to 0 at the start of each row loop. A nonzero value after the loop makes the loop call
    ''' 譽 with "Recalc" and keep its answer in WorkBool.
    ''' </summary>
    Public ErrorC As Integer

    ''' <summary>
    ''' 甍 clears it before running any stage.
    ''' </summary>
    Public DerivedOrigin As String = String.Empty
    ''' <summary>
    ''' During a row loop, True while more rows follow the current one, and False for the last row,
    ''' after the loop and when a row throws.
    ''' </summary>
    Friend 畛 As Boolean


    ''' <summary>
    ''' Boolean direction flags; RECALC, RELVAL and TRANSFER_RECEIVE all hold True, so a value alone
    ''' does not tell which pair it came from.
    ''' </summary>
    Friend Const TRANSFER_SEND As Boolean = False
    Friend Const TRANSFER_RECEIVE As Boolean = True
    Friend Const RECALC As Boolean = True
    Friend Const VALIDATE As Boolean = False
    Friend Const RELVAL As Boolean = True

    Friend Const INIT As Integer = 1
    Friend Const RECALCALL As Integer = 2
    Friend Const PM As Integer = 3
    Friend Const CHECK As Integer = 4
    Friend Const RECALCALLPXBASE As Integer = 5

    ''' <summary>
    ''' The recalculation wrappers return NORMAL (0) when 痙 is set or their hook throws, and 甍
    ''' treats a result equal to NORMAL as not yet filled.
    ''' </summary>
    Friend Const NORMAL As Integer = 0
    Friend Const ERR_DATA_EXIST As Integer = 1
    Friend Const ERR_DATA_REQUIRED As Integer = 2

    Protected MustOverride Function k2(ByVal code As Integer, ByVal ex As System.Exception, ByVal text As String) As Integer
    Protected MustOverride Sub k3(ByVal message As String)
    Protected MustOverride Sub k6()
    Protected MustOverride Sub nj(ByVal value1 As Integer, ByVal value2 As Integer, ByVal value3 As Integer, ByVal value4 As Integer, ByVal value5 As Integer, ByVal value6 As Integer, ByVal value7 As Integer, ByVal value8 As Integer)
    Protected Friend MustOverride Sub ni(ByVal ex As System.Exception)
    Protected MustOverride Function m1() As Integer
    Protected MustOverride Function m2() As Integer
    Protected MustOverride Function m3() As Integer
    Protected MustOverride Function m4() As Integer
    ''' <summary>
    ''' The row loops call this with "Recalc" when ErrorC is nonzero and store its answer in
    ''' WorkBool.
    ''' </summary>
    Friend MustOverride Function 譽(ByVal source As String) As Boolean
    ''' <summary>
    ''' 甞 falls back to this for item codes other than 'i', 'I' and '='.
    ''' </summary>
    Friend MustOverride Sub 讀(ByVal targetPx As Integer, ByVal code As Short)
    ''' <summary>
    ''' Every exception caught around a hook in this class arrives here together with that hook's
    ''' code.
    ''' </summary>
    Protected MustOverride Sub k1(ByVal code As Integer, ByVal ex As System.Exception)
    Friend MustOverride Sub 讌(ByVal value As Boolean)
    Friend MustOverride Sub 讎()
    Friend MustOverride Sub 讒()
    Friend MustOverride Sub 讓()
    Friend MustOverride Sub 讖(ByVal targetPx As Integer)
    Friend MustOverride Function 讙() As String
    Friend MustOverride Sub 讚()
    Friend MustOverride Function 谺(ByVal targetPx As Integer, ByVal targetDe As Integer) As String

    ''' <summary>
    ''' Color.Empty serves as the clear-all value that IsStatusClearColor tests for.
    ''' </summary>
    Public Shared ReadOnly STATUSCLEAR_AllClear As Color = Color.Empty

    '**************************************************
    '*    Is this your central FormBase(True)?     *
    '**************************************************
    Public Function IsCentralFormBase() As Boolean
        ' A FormBase without a window (myForm Nothing) counts as central; the status calls then
        ' buffer instead of forwarding to 譴 and 譬.
        Return (myForm Is Nothing)
    End Function

    '**************************************************
    '*    Vbl_Hook_Status
    '**************************************************
    Friend Sub HookStatus()
        ' Traces with item-hook code 218 and runs k6. Any exception goes to k1 with the same code
        ' rather than escaping to the PF wrapper that called this.
        Try
            疥(218)

            k6()

        Catch ex As Exception
            k1(218, ex)

        End Try
        畴(218)
    End Sub

    '**************************************************
    '*    RepItem pointer
    '**************************************************
    Public Function getRI(ByVal pm_Qx As Integer) As RepItem

        Dim a_RepItem As RepItem

        ' The bound is 瘴, not the array length. With 瘴 = 5 the valid indices are 0 to 4, and 5 or
        ' -1 throws WorkFrameException.
        If pm_Qx >= 0 AndAlso pm_Qx < 瘴 Then
            a_RepItem = Me.疽(pm_Qx)
        Else
            Throw New WorkFrameException("85385,rIsArray")
        End If

        Return a_RepItem

    End Function


    '**************************************************
    '*    Debug information output (P_Debug)
    '**************************************************
    Friend Sub DebugOut(ByVal message As String)
        ' Nothing is written unless DebugConfig is True, so 疥, nz and 疝 stay silent without it
        ' even when their own switches are on.
        If DebugConfig = True Then
            Try
                k3(message)
            Catch ex As Exception
                ' A failure inside k3 goes to k1 with code 217 and does not interrupt the caller.
                k1(217, ex)
            End Try
            畴(217)
        End If
    End Sub

    '**************************************************
    '*    debug
    '**************************************************
    Friend Sub DebugHook(ByVal code As Integer)

    End Sub
    '**************************************************
    '*    ItemHook debug    *
    '**************************************************
    Friend Sub 疥(ByVal code As Integer)

        ' Three conditions must hold: the item-hook switch, ComLib.艫 returning True for the code,
        ' and the ItemHookOption bit chosen by ItemHookBits(code - 1). Code 14, for example, tests
        ' ItemHookOption And ItemHookBits(13).
        If DebugItemHook = True AndAlso ComLib.艫(code) = True AndAlso (ItemHookOption And ItemHookBits(code - 1)) > 0 Then
            Select Case code
                ' For these codes the trace line carries a fixed placeholder instead of an item
                ' name.
                Case 1, 11, 12, 13, 14, 33, 34, 35
                    DebugOut("ItemHook: " & MainForm & "_********_" & ComLib.舮(code))

                Case Else
                    ' Other codes name the item at Qx, or fall back to the bare code text when Qx
                    ' is outside 0 to 瘴 - 1, so the lookup through getRI cannot throw here.
                    If (Qx >= 0 AndAlso Qx < 瘴) Then
                        DebugOut("ItemHook: " & MainForm & "_" & ComLib.蕘(getRI(Qx).RepItemName) & "_" & ComLib.舮(code))
                    Else
                        DebugOut("ItemHook: " & ComLib.舮(code))
                    End If
            End Select
        End If
    End Sub

    '**************************************************
    '*    RelCheckHook debug    *
    '**************************************************
    Protected Sub nz(ByVal code As Integer)

        ' The code must pass ComLib.艨 and have its FormOptionCode bit set, chosen by
        ' FormHookBits(code - 101).
        If ComLib.艨(code) = True AndAlso (FormOptionCode And FormHookBits(code - 101)) > 0 Then
            ' Codes 111 and 137 are traced under the RelCheck switch; every other accepted code is
            ' traced under the FormHook switch.
            If (code = 111 OrElse code = 137) Then
                If DebugRelCheck = True Then
                    DebugOut("RelCheck: " & MainForm & "_" & ComLib.舮(code))
                End If
            Else
                ' FormHook
                If DebugFormHook = True Then
                    DebugOut("FormHook: " & MainForm & "_" & ComLib.舮(code))
                End If
            End If
        End If
    End Sub

    '**************************************************
    '*    FormHook debug    *
    '**************************************************
    Friend Sub 疝(ByVal hookName As String)

        If DebugFormHook = True Then
            ' Entry 8 is the slot that nz's offset of 101 assigns to code 109, the code whose text
            ' this line appends.
            If (FormOptionCode And FormHookBits(8)) > 0 OrElse (FormOptionCode And FormHookBits(8)) > 0 Then
                DebugOut("FormHook: " & MainForm & "_" & hookName & "_" & ComLib.舮(109))
            End If
        End If
    End Sub

    '**************************************************
    '*    FormBase verification of validity    *
    '**************************************************
    Friend Sub 疚(ByVal apiName As String)

        ' StatusClear and StatusOut call this first, so they fail before touching any status field
        ' when this FormBase is not baseFB's current one.
        If baseFB.CurrentFormBaseId <> FormBaseId Then
            Throw New WorkFrameException("｢現 FormBase でないので使用できません (" & apiName & ")｣")
        End If
    End Sub

    '**************************************************
    '*    Forbidden cursor check    *
    '**************************************************
    Friend Sub 疉(ByVal code As Integer)

        ' Tracking is off while 疔 is -1. Otherwise a value different from the snapshot 疂 means it
        ' moved during the hook; it is reset to -1 before throwing, so the next check starts
        ' untracked.
        If 疔 <> -1 Then
            If 疔 <> 疂 Then
                疔 = -1
                Throw New WorkFrameException("｢フックメソッド " & ComLib.舮(code) & " の中で禁止されているカーソル移動が見つかりました｣")
            End If
        End If
    End Sub

    '**************************************************
    '*    Non-Forbidden cursor moving check(互換性 #13828)  *
    '**************************************************
    Friend Sub ResetForbiddenCursor(ByVal code As Integer)

        疔 = -1
    End Sub

    '**************************************************
    '*    Enter Forbidden cursor check    *
    '**************************************************
    Friend Sub 畴(ByVal code As Integer)

    End Sub

    '**************************************************
    '*    Share Sub of De Setting
    '**************************************************
    Friend Sub 疆(ByVal newDe As Integer)
        ' Keeps De, De2 and both offsets consistent: with BodyV 4, EBodyV 2 and newDe 3, PxDe
        ' becomes 12 and PxEDe becomes 6.
        De = newDe
        De2 = newDe
        PxDe = BodyV * De
        PxEDe = EBodyV * De
    End Sub

    '**************************************************
    '*    Key DeSave and set
    '**************************************************
    Friend Sub 當(ByVal newDe As Integer)
        畸()
        疆(newDe)
    End Sub

    '**************************************************
    '*    Key De Save
    '**************************************************
    Friend Sub 畸()
        ' Each push must be matched by one 畭; with DE_STACK_MAX 10, the eleventh outstanding push
        ' throws before writing anything.
        If DeStackPointer >= DE_STACK_MAX Then
            Throw New WorkFrameException("｢スタックオーバフロー (SaveDes)｣")
        End If
        DeStack(DeStackPointer) = De
        De2Stack(DeStackPointer) = De2
        DeStackPointer += 1
    End Sub

    '**************************************************
    '*    De Pointer Restore
    '**************************************************
    Friend Sub 畭()
        ' Pops first and checks afterwards, so a pop without a matching push throws. The restored
        ' De also recomputes PxDe and PxEDe as 疆 does.
        DeStackPointer -= 1
        If DeStackPointer < 0 Then
            Throw New WorkFrameException("71690,RestoreDes")
        End If
        De = DeStack(DeStackPointer)
        De2 = De2Stack(DeStackPointer)
        PxDe = BodyV * De
        PxEDe = EBodyV * De
    End Sub


    '**************************************************
    '*    Does color symbolize StatusClear ?
    '**************************************************
    Friend Function IsStatusClearColor(ByVal foreColor As Color) As Boolean

        Return (foreColor.Equals(STATUSCLEAR_AllClear))    ' 'Equals' method must be used.
    End Function

    '**************************************************
    '*    StatusClear
    '**************************************************
    Public Sub StatusClear(ByVal pm_ForeColor As System.Drawing.Color)

        疚("StatusClear")

        ' VblHookStatusColor sees every color passed in, including ones that then clear nothing; on a
        ' central FormBase (no status control) only the buffer below is set, as StatusOut does.
        If IsCentralFormBase() = False Then 譬(pm_ForeColor)

        ' A clear takes effect only for the clear-all color or the buffered color. After
        ' StatusOut(..., Red) on the central form, StatusClear(Red) blanks the buffer to a single
        ' space, while StatusClear(Blue) leaves it alone.
        If IsStatusClearColor(pm_ForeColor) OrElse pm_ForeColor.Equals(畩) Then
            畤 = " "
            畩 = pm_ForeColor
            StatusPending = True
        End If
    End Sub

    '**************************************************
    '*    StatusOut
    '**************************************************
    Public Sub StatusOut(ByVal ps_Message As String, ByVal pm_ForeColor As System.Drawing.Color)
        ' Shorthand for the three-argument overload without a beep.
        StatusOut(ps_Message, pm_ForeColor, False)
    End Sub

    Public Sub StatusOut(ByVal ps_Message As String, ByVal pm_ForeColor As System.Drawing.Color _
                       , ByVal pm_WithBeep As Boolean)

        疚("StatusOut")
        畆 = True

        ' Forms with a window pass the message straight to 譴, which does nothing in this class;
        ' only the central FormBase fills the buffer fields.
        If IsCentralFormBase() = False Then
            譴(ps_Message, pm_ForeColor, pm_WithBeep)
        Else
            ' A null or empty message is stored as a single space, the same value StatusClear
            ' stores.
            If ps_Message Is Nothing OrElse ps_Message.Length = 0 Then
                畤 = " "
            Else
                畤 = ps_Message
            End If
            畩 = pm_ForeColor
            畚 = pm_WithBeep
            StatusPending = True
        End If
    End Sub

    '**************************************************
    '*    FormInitDriver
    '**************************************************
    Protected Overridable Sub kl(ByVal mode As Integer)
    End Sub

    '**************************************************
    '*    DisplayDriver
    '**************************************************
    Protected Overridable Function k4() As System.IO.MemoryStream
        ' Returns Nothing unless a derived class overrides it.
        Return Nothing
    End Function
    '**************************************************
    '*    ImportDriver
    '**************************************************
    Protected Overridable Sub k5(ByVal stream As System.IO.MemoryStream)

    End Sub
    '**************************************************
    '*    RecalcAllDriver-Init
    '**************************************************
    Protected Overridable Function ic() As Integer
        ' ic, ie, RecalcEdDeDriver and ih forward to m1, m2, m3 and m4, so a derived class can
        ' supply the result by overriding either the forwarding function or the MustOverride one.
        Return m1()
    End Function
    '**************************************************
    '*    RecalcBdDeDriver
    '**************************************************
    Protected Overridable Function ie() As Integer
        Return m2()
    End Function

    '**************************************************
    '*    RecalcEdDeDriver
    '**************************************************
    Protected Overridable Function RecalcEdDeDriver() As Integer
        Return m3()
    End Function
    '**************************************************
    '*    RecalcEndDriver
    '**************************************************
    Protected Overridable Function ih() As Integer
        Return m4()
    End Function
    '**************************************************
    '*    RecalcBaseDriver-Init
    '**************************************************
    Protected Overridable Sub m5()
    End Sub

    '**************************************************
    '*    RecalcEndDriver-Init
    '**************************************************
    Protected Overridable Sub m6()
    End Sub

    '**************************************************
    '*    RecalcBdDeDriver-Init
    '**************************************************
    Protected Overridable Sub m7()
    End Sub

    '**************************************************
    '*    RecalcEdDeDriver-Init
    '**************************************************
    Protected Overridable Sub RecalcEdDeDriverInit()
    End Sub

    '**************************************************
    '*    InputDriver
    '**************************************************
    Protected Overridable Function jg(ByVal reinput As Boolean) As Boolean
        ' The overridable hooks from here on have fixed defaults: True for the Boolean ones except
        ' it, 0 for most Integer ones, with gh, gp, gu and gv returning 5, 15, 2 and 2.
        Return True
    End Function

    '**************************************************
    '*    InitValueAllDriver
    '**************************************************
    Protected Overridable Function gn() As Boolean
        Return True
    End Function

    '**************************************************
    '*    AccumulateDriver
    '**************************************************
    Protected Overridable Function gg() As Boolean
        Return True
    End Function

    '**************************************************
    '*    SetStatusColorDriver (非推奨)
    '**************************************************
    Protected Overridable Function gh() As Integer
        Return 5
    End Function

    '**************************************************
    '*    Tablet Select Driver
    '**************************************************
    Protected Overridable Function gw() As Boolean
        Return True
    End Function

    '**************************************************
    '*    TabletNextDriver
    '**************************************************
    Protected Overridable Function gs() As Integer
        Return 0
    End Function

    '**************************************************
    '*    TabletPrevDriver
    '**************************************************
    Protected Overridable Function gt() As Integer
        Return 0
    End Function

    '**************************************************
    '*    RightButtonDriver
    '**************************************************
    Protected Overridable Function gz() As Boolean
        Return True
    End Function

    '**************************************************
    '*    OkButtonDriver
    '**************************************************
    Protected Overridable Function gj() As Boolean
        Return True
    End Function

    '**************************************************
    '*    ReturnDriver
    '**************************************************
    Protected Overridable Function gl() As Integer
        Return 0
    End Function

    '**************************************************
    '*    PrepareStatusDriver
    '**************************************************
    Protected Overridable Function gk() As Boolean
        Return True
    End Function

    '**************************************************
    '*    MoreJustSliderDriver
    '**************************************************
    Protected Overridable Function gp() As Integer
        Return 15
    End Function

    '**************************************************
    '*    PrintDriver
    '**************************************************
    Protected Overridable Function PrintDriver() As Boolean
        Return True
    End Function
    '**************************************************
    '*    Control of the first relcheck in the RDBase in the explorer option (検索専用）
    '**************************************************
    Protected Overridable Function gf() As Integer
        Return 0
    End Function

    '**************************************************
    '*    Control of the second relcheck in the RDBase in the explorer option (検索専用）
    '**************************************************
    Protected Overridable Function gi() As Integer
        Return 0
    End Function

    '**************************************************
    '*    Control of the first relcheck in the EDBase in the explorer option (検索専用)
    '**************************************************
    Protected Overridable Function gy() As Integer
        Return 0
    End Function

    '**************************************************
    '*    Control of the first relcheck in the BdYes in the explorer option (検索専用)
    '**************************************************
    Protected Overridable Function gu() As Integer
        Return 2
    End Function

    '**************************************************
    '*    Control of the first relcheck in the BdNo in the explorer option (検索専用)
    '**************************************************
    Protected Overridable Function gv() As Integer
        Return 2
    End Function
    '**************************************************
    '*    CheckDriver with Allecho at 1stPiece of the driver end.
    '**************************************************
    Protected Overridable Function gb() As Boolean
        Return True
    End Function

    '**************************************************
    '*    MenuDriver (BdAux)
    '**************************************************
    Protected Overridable Function gr() As Integer
        Return 0
    End Function
    '**************************************************
    '*    Process of disable ReturnKey
    '**************************************************
    Protected Overridable Function DisableReturnKeyDriver() As Boolean
        Return True
    End Function

    '**************************************************
    '*    InputDriver (item)
    '**************************************************
    Protected Overridable Sub ik(ByVal targetPx As Integer, ByVal code As Short)

    End Sub

    '**************************************************
    '*  MoveCursorDriver
    '**************************************************
    Protected Overridable Function il() As Integer
        Return 0
    End Function

    '**************************************************
    '*  CursorMoveNextDriver
    '**************************************************
    Protected Overridable Function CursorMoveNextDriver() As Integer
        Return 0
    End Function

    '**************************************************
    '*  UpDownArrowDriver
    '**************************************************
    Protected Overridable Function UpDownArrowDriver() As Integer
        Return 0
    End Function

    '**************************************************
    '*    PermitCursorMoveDriver
    '**************************************************
    Protected Overridable Function it(ByVal targetPx As Integer) As Boolean
        ' Unlike the other Boolean hooks, the default answer here is False.
        Return False
    End Function
    '**************************************************
    '*    MoveCursorSubDriver
    '**************************************************
    Protected Overridable Function iu(ByVal mode As Integer) As Integer
        Return 0
    End Function
    '**************************************************
    '*    PostInputDriver
    '**************************************************
    Protected Overridable Function iv() As Boolean
        Return True
    End Function

    '**************************************************
    '*    DisplaySubDriver
    '**************************************************
    Protected Overridable Function DisplaySubDriver() As Boolean
        Return True
    End Function

    '**************************************************
    '*    ServerProcessingDriver
    '**************************************************
    Protected Overridable Function ix() As String
        ' Returns Nothing by default, as iz does.
        Return Nothing
    End Function

    '**************************************************
    '*    ServerProcessingEndDriver
    '**************************************************
    Protected Overridable Sub iy()

    End Sub

    '**************************************************
    '*    PFDriver
    '**************************************************
    Protected Overridable Function iz(ByVal keyNo As Integer) As String
        Return Nothing
    End Function
    '**************************************************
    '*    PF1Driver
    '**************************************************
    Protected Overridable Sub j1()
        ' j1, j2 and j3 run the status hook only on forms with a window, and skip it on the
        ' central FormBase.
        If IsCentralFormBase() = False Then
            HookStatus()
        End If
    End Sub

    '**************************************************
    '*    PF2Driver
    '**************************************************
    Protected Overridable Sub j2()
        If IsCentralFormBase() = False Then
            HookStatus()
        End If
    End Sub

    '**************************************************
    '*    PF3Driver
    '**************************************************
    Protected Overridable Sub j3()
        If IsCentralFormBase() = False Then
            HookStatus()
        End If
        ' j3 also posts a fixed message in color 瘁 with a beep, through 譴 on a window form or into
        ' the buffer on the central one. StatusOut checks 疚 first, so this throws when this
        ' FormBase is not the current one.
        StatusOut("この項目にヘルプはありません。", 瘁, True)
    End Sub

    '****************************************************************
    '*     Loop procedure of the recalcbasedriver overall             *
    '****************************************************************
    Protected Function RecalcBaseLoop() As Integer

        ' Keeps the last nonzero row result, because If recalcBaseItem Then treats any nonzero
        ' Integer as True; rows returning 0, 3, 0, 1 give 1.
        Dim i_RcB0 As Integer = 0
        ' The caller's 疇 is saved here and put back in Finally, after being forced True for the
        ' loop.
        Dim bl_PrePostCopy As Boolean = 疇

        疇 = True

        ' Starting from 0 means only changes to ErrorC during these rows lead to the 譽 call below.
        ErrorC = 0
        畛 = True

        當(0)

        ' 當(0) pushed the caller's De and started at row 0. The Finally pops it with 畭 even when a
        ' row throws, keeping the De stack balanced.
        Try
            ' Runs rows from 0 upward until De reaches LastDe or exceeds MaxDe; LastDe 3 and MaxDe
            ' 5 give rows 0, 1 and 2.
            While De < LastDe AndAlso De <= MaxDe
                ' 畛 drops to False before the final row: in the example above it is True for rows
                ' 0 and 1 and False for row 2.
                If (De + 1 = LastDe) OrElse (De = MaxDe) Then 畛 = False
                ' RecalcBdDeCall catches hook exceptions itself, but it throws when the hook
                ' changed De or Qx, which ends the loop through Finally.
                Dim recalcBaseItem As Integer = RecalcBdDeCall()

                If recalcBaseItem Then i_RcB0 = recalcBaseItem
                疆(De + 1)
            End While
        Finally
            畛 = False

            畭()
            疇 = bl_PrePostCopy
        End Try

        ' Any nonzero ErrorC asks 譽 with "Recalc" and keeps the answer in WorkBool; the value
        ' returned below is not affected.
        If ErrorC Then
            WorkBool = 譽("Recalc")
        End If

        Return (i_RcB0)
    End Function

    '****************************************************************
    '*     Loop procedure of the recalcedriver overall         *
    '****************************************************************
    Protected Function RecalcEBaseLoop() As Integer

        ' Mirrors RecalcBaseLoop for the extended rows: it is bounded by LastEDe and MaxEDe and
        ' calls RecalcEdDeCall per row, with De still the row counter, so PxEDe follows it.
        Dim i_ReE0 As Integer = 0
        Dim bl_PrePostCopy As Boolean = 疇

        疇 = True

        ErrorC = 0
        畛 = True

        當(0)

        Try
            ' LastEDe 4 with MaxEDe 1 stops after rows 0 and 1, because the MaxEDe bound is
            ' reached first.
            While De < LastEDe AndAlso De <= MaxEDe
                ' With those bounds, 畛 is True for row 0 and False for row 1.
                If (De + 1 = LastEDe) OrElse (De = MaxEDe) Then 畛 = False
                Dim RecalcEBaseItem As Integer = RecalcEdDeCall()

                If RecalcEBaseItem Then i_ReE0 = RecalcEBaseItem
                疆(De + 1)
            End While
        Finally
            畛 = False

            畭()
            疇 = bl_PrePostCopy
        End Try

        If ErrorC Then
            WorkBool = 譽("Recalc")
        End If

        Return (i_ReE0)
    End Function

    '**************************************************
    '*    TextUp
    '**************************************************
    Friend Overridable Sub 譫()

    End Sub
    '**************************************************
    '*    TextDown
    '**************************************************
    Friend Overridable Sub 譚()

    End Sub
    '**************************************************
    '*    TextPut
    '**************************************************
    Friend Overridable Sub 譟()

    End Sub
    '**************************************************
    '*    Vbl_Hook_StatusColor
    '**************************************************
    Friend Overridable Sub 譬(ByVal foreColor As System.Drawing.Color)

    End Sub

    '**************************************************
    '*    GetTextEx
    '**************************************************
    Friend Overridable Function 譯(ByVal kind As Char, ByVal value As Object, ByVal index As Integer) As Object

        Return Nothing
    End Function
    '**************************************************
    '*    StatusOut
    '**************************************************
    Friend Overridable Sub 譴(ByVal message As String, ByVal foreColor As System.Drawing.Color, ByVal withBeep As Boolean)

    End Sub

    '**************************************************
    '*    Balloon message box
    '**************************************************
    Friend Overridable Function 豁(ByVal owner As System.Windows.Forms.IWin32Window, ByVal prompt As String, ByVal style As MsgBoxStyle, ByVal title As String, ByVal extra As Object) As MsgBoxResult
        Return MsgBoxResult.Yes
    End Function

    '*******************************************************
    '*     Driver status reference (CheckDriver)             *
    '*******************************************************
    Friend Function 畉(ByVal kind As Char) As Integer

        ' Each kind selects one hook. The result is 1 when 痙 is set or the hook throws, and 0 for
        ' "-" without calling anything.
        Dim i_Result As Integer

        If 痙 = True Then
            i_Result = 1
        Else
            Select Case kind
                ' 'K' and 'C' mark the cursor hooks with InCursorHook; the flag is reset on both
                ' paths before 畴.
                Case "K"c
                    Try
                        疥(9)
                        InCursorHook = True
                        i_Result = il()
                        InCursorHook = False
                    Catch ex As Exception
                        k1(9, ex)
                        i_Result = 1
                        InCursorHook = False
                    End Try
                    畴(9)

                Case "C"c
                    Try
                        疥(18)
                        InCursorHook = True
                        i_Result = CursorMoveNextDriver()
                        InCursorHook = False
                    Catch ex As Exception
                        k1(18, ex)
                        i_Result = 1
                        InCursorHook = False
                    End Try
                    畴(18)

                ' 'R' runs its hook without raising InCursorHook.
                Case "R"c
                    Try
                        疥(23)
                        i_Result = UpDownArrowDriver()
                    Catch ex As Exception
                        k1(23, ex)
                        i_Result = 1
                    End Try
                    畴(23)

                Case "-"c
                    i_Result = 0
                ' '=' and any unknown kind both throw, with different codes, instead of returning
                ' a status.
                Case "="c
                    Throw New WorkFrameException("71915,CheckDriver")
                Case Else
                    Throw New WorkFrameException("71910,CheckDriver")
            End Select
        End If

        Return i_Result
    End Function

    '**************************************************
    '*       Driver state of FormBase (Before InputDriver)
    '**************************************************
    Friend Sub 甦(ByVal skipPostInput As Boolean)

        ' byc_ChkDrv0 decides the first section (hook 114, PrintDriver), and byc_ChkDrv1 decides
        ' the second (hook 14, iv and DisplaySubDriver).
        Dim byc_ChkDrv0 As Char = DOPL.祕(za, 13)
        Dim byc_ChkDrv1 As Char = DOPL.祕(zb, 13)

        ' With 痙 set, both sections are skipped and WorkBool ends False.
        If 痙 = True Then
            WorkBool = False
            GoTo Section_End
        End If

        ' The empty branches are the cases that run the hook: 'L' on a window form or 'C' on the
        ' central one. Any other code leaves WorkBool True and jumps to the second section.
        If IsCentralFormBase() = False AndAlso byc_ChkDrv0 = "L"c Then
        ElseIf IsCentralFormBase() = True AndAlso byc_ChkDrv0 = "C"c Then
        Else
            WorkBool = True
            GoTo Section_End
        End If

        疂 = 疔
        ' 疂 keeps 疔 from before the hook so that 疉(114) can spot a forbidden cursor move; a hook
        ' exception goes to k1 and turns WorkBool False.
        Try
            nz(114)
            ZeroFlag = True
            WorkBool = PrintDriver()
            ZeroFlag = False
        Catch ex As Exception
            k1(114, ex)
            WorkBool = False
        End Try
        疉(114)

' The second section is reached even when the first was skipped, and when its hook runs, its
' WorkBool replaces the first section's.
Section_End:

        If 痙 = True Then
            WorkBool = False
            GoTo Section_End1
        End If

        ' 'M' runs on either form type, 'L' only on a window form and 'C' only on the central one;
        ' any other code leaves WorkBool as the first section set it.
        If IsCentralFormBase() = False AndAlso byc_ChkDrv1 = "L"c Then
        ElseIf byc_ChkDrv1 = "M"c Then
        ElseIf IsCentralFormBase() = True AndAlso byc_ChkDrv1 = "C"c Then
        Else
            GoTo Section_End1
        End If

        疂 = 疔
        Try
            疥(14)
            ' When skipPostInput is False, iv runs first, but WorkBool ends with
            ' DisplaySubDriver's answer whether or not iv ran.
            If skipPostInput = False Then
                ZeroFlag = True
                WorkBool = iv()
                ZeroFlag = False
            End If
            ZeroFlag = True
            WorkBool = DisplaySubDriver()
            ZeroFlag = False
        Catch ex As Exception
            k1(14, ex)
            WorkBool = False
        End Try
        疉(14)
Section_End1:
    End Sub

    '**************************************************
    '*        Driver(Various code)
    '**************************************************
    Friend Sub 甞(ByVal item As ItemBase, ByVal code As Short)

        ' The per-item code at Qx picks the dispatch: 'i' runs ik under trace code 40, 'I' runs it
        ' under code 2 unless RunOptionLocalPiece is set, '=' does nothing, and any other code
        ' goes to 讀. 痙 suppresses all of them.
        Dim byc_Drv1 As Char = DOPL.祕(zp, Qx)

        If 痙 = True Then
        ElseIf byc_Drv1 = "i"c Then
            疂 = 疔
            ' Exceptions from ik reach k1 and are not rethrown; 疉 then still compares the cursor
            ' snapshot.
            Try
                疥(40)
                ik(item.CpPx, code)
            Catch ex As Exception
                k1(40, ex)
            End Try
            疉(40)

        ElseIf byc_Drv1 = "I"c Then
            If RunOptionLocalPiece = False Then
                疂 = 疔
                Try
                    疥(2)
                    ik(item.CpPx, code)
                Catch ex As Exception
                    k1(2, ex)
                End Try
                疉(2)
            End If
        ElseIf byc_Drv1 = "="c Then
        Else
            讀(item.CpPx, code)
        End If
    End Sub

    '**************************************************
    '*    Driver(Touch screen)
    '**************************************************
    Friend Sub 甓(ByVal item As ItemBase, ByVal code As Short)

        ' Only '=' or 痙 suppress the call. Every other code, including 'i' and 'I', goes to item.哘
        ' with Nothing as the first argument.
        Dim byc_Drv1 As Char = DOPL.祕(zp, Qx)

        If 痙 = True Then
        ElseIf byc_Drv1 = "="c Then
        Else
            item.哘(Nothing, code)
        End If
    End Sub

    '**************************************************
    '*    Refresh processing of RelCheckSubDriver
    '**************************************************
    Friend Sub 甕(ByVal mode As Integer)
        ' Mode 3 runs iu(3) with InDriver raised, mode 1 runs iu(1), and any other mode only
        ' traces. A changed Px throws inside the Try, so it reaches k1 with code 202 instead of
        ' the caller.
        Try

            疥(202)

            Dim i_CurrentPx As Integer = Px
            If mode = 3 Then
                InDriver = True
                iu(3)
                InDriver = False
            ElseIf mode = 1 Then
                iu(1)
            End If
            If Px <> i_CurrentPx Then
                Throw New WorkFrameException("6180,DerivedRelCheckDriver")
            End If
        Catch ex As Exception
            k1(202, ex)

        End Try
        畴(202)
    End Sub

    '**************************************************
    '*    Driver of ReCalcAll (Total number of process)
    '**************************************************
    Friend Function 甍(ByVal headSkipped As Boolean) As Integer

        ' A skipped head is accepted only when 痞 is set, and this check runs before the 痙 bypass.
        If headSkipped = True AndAlso 痞 = False Then
            Throw New WorkFrameException("81505,RecalcAllDriver")
        End If

        Dim i_RcA1 As Integer = 0
        If 痙 = True Then
            Return (i_RcA1)
        End If

        DerivedOrigin = String.Empty

        ' recalcMode0 lets each stage force RecalcMode True and then restore the caller's mode, in
        ' the catch as well.
        Dim recalcMode0 As Boolean = RecalcMode
        Try
            疥(213)

            DerivedOrigin = String.Empty

            ' The head stage runs unless the caller already ran it (headSkipped) or HeadV is 0; a
            ' nonzero head result becomes the starting result.
            If headSkipped = False AndAlso HeadV > 0 Then
                RecalcMode = True
                InDriver = True
                Dim rec_A_RcA1 As Integer = ic()
                InDriver = False
                RecalcMode = recalcMode0
                If rec_A_RcA1 Then i_RcA1 = rec_A_RcA1
            End If

            If BodyV > 0 Then
                Dim rec_A_RcA1 As Integer = RecalcBaseLoop()
                ' Later stages fill the result only while it is still NORMAL, so the first nonzero
                ' stage wins: head 0, body 2, tail 1 gives 2.
                If rec_A_RcA1 <> 0 AndAlso i_RcA1 = NORMAL Then
                    i_RcA1 = rec_A_RcA1
                End If
            End If

            If EBodyV > 0 Then
                Dim recE_A_RcA1 As Integer = RecalcEBaseLoop()
                If recE_A_RcA1 <> 0 AndAlso i_RcA1 = NORMAL Then
                    i_RcA1 = recE_A_RcA1
                End If
            End If

            If TailV > 0 Then
                RecalcMode = True
                InDriver = True
                Dim rec_A_RcA1 As Integer = ih()
                InDriver = False
                RecalcMode = recalcMode0
                If rec_A_RcA1 <> 0 AndAlso i_RcA1 = NORMAL Then
                    i_RcA1 = rec_A_RcA1
                End If
            End If

        Catch ex As Exception
            ' Any exception, including the De and Qx checks thrown out of the row loops, goes to
            ' k1 with code 213, and the call returns NORMAL, dropping any stage results gathered
            ' so far.
            RecalcMode = recalcMode0
            k1(213, ex)
            i_RcA1 = NORMAL

        End Try
        ' Clears forbidden-cursor tracking once the whole recalculation is done, whereas 甦 and 甞
        ' check it with 疉.
        ResetForbiddenCursor(213)
        Return (i_RcA1)
    End Function
    '**************************************************
    '*    Driver of ReCalcBase-Init （非推奨）
    '**************************************************
    Friend Function RecalcBaseInitCall() As Integer
        ' Runs only the head hook (ic, and so m1) under trace code 203, without consulting HeadV;
        ' an exception gives NORMAL.
        If 痙 = True Then
            Return (NORMAL)
        End If

        Dim r_A_RcA2 As Integer
        Dim recalcMode0 As Boolean = RecalcMode
        Try
            疥(203)
            RecalcMode = True
            InDriver = True
            r_A_RcA2 = ic()
            InDriver = False
            RecalcMode = recalcMode0
        Catch ex As Exception
            RecalcMode = recalcMode0
            k1(203, ex)
            r_A_RcA2 = NORMAL
        End Try
        ResetForbiddenCursor(203)
        Return (r_A_RcA2)
    End Function
    '**************************************************
    '*    Driver of ReCalcBase  (Initialize start item)
    '**************************************************
    Friend Sub 甌(ByVal startPx As Integer)
        If 痙 = True Then
            Return
        End If

        ' The init-value wrappers share one shape: they run only with RunOptionInitValue True and
        ' RunOptionLocalPiece False, 疼, DerivedByInitVal and InDriver bracket the hook, exceptions
        ' go to k1, and forbidden-cursor tracking is cleared afterwards.
        If RunOptionInitValue = True AndAlso RunOptionLocalPiece = False Then
            疼 = True
            Try
                ' Once the hook returns, startPx is compared with the copy kept here, and a
                ' difference raises the DerivedPx error inside the Try.
                Dim px_keep As Integer = startPx
                DerivedByInitVal = True
                InDriver = True
                疥(203)
                m5()
                InDriver = False
                DerivedByInitVal = False
                If startPx <> px_keep Then
                    Throw New WorkFrameException("6200,DerivedPx")     'Derived Px Error
                End If
            Catch ex As Exception
                DerivedByInitVal = False
                k1(203, ex)
            End Try
            ResetForbiddenCursor(203)
            疼 = False
        End If
    End Sub
    '**************************************************
    '*    ReCalcBase
    '**************************************************
    Friend Function RecalcBaseCall() As Integer
        ' Runs the body row loop on its own, under trace code 204; the loop's De and Qx check
        ' failures are caught here and give NORMAL.
        If 痙 = True Then
            Return (NORMAL)
        End If

        Dim baseReCalc As Integer
        Try
            疥(204)
            baseReCalc = RecalcBaseLoop()
        Catch ex As Exception
            k1(204, ex)
            baseReCalc = NORMAL
        End Try
        ResetForbiddenCursor(204)
        Return (baseReCalc)
    End Function
    '**************************************************
    '*     Driver(Initial case) of ReCalc
    '**************************************************
    Friend Function 甃() As Integer
        ' Same loop with InRecalcInit raised. Unlike RecalcBaseCall it does not consult 痙, and it
        ' ends with 畴 rather than clearing the forbidden-cursor state.
        Dim baseReCalc As Integer
        Try
            疥(204)

            InRecalcInit = True
            baseReCalc = RecalcBaseLoop()
            InRecalcInit = False

        Catch ex As Exception
            InRecalcInit = False
            k1(204, ex)
            baseReCalc = NORMAL
        End Try
        畴(204)
        Return (baseReCalc)
    End Function
    '**************************************************
    '*    RecalcBdDeDriver
    '**************************************************
    Friend Function RecalcBdDeCall() As Integer

        ' De and Qx are captured before the hook. The comparison after it sits outside the Try, so
        ' a hook that moved either makes this method throw to its caller rather than to k1.
        Dim i_De As Integer = De
        Dim i_Qx As Integer = Qx
        Dim r_A_RcA7 As Integer

        ' With 痙 set, the row yields NORMAL, but the De and Qx checks still run.
        If 痙 = True Then
            r_A_RcA7 = NORMAL
        Else
            Dim recalcMode0 As Boolean = RecalcMode
            Try
                疥(205)
                RecalcMode = True
                InDriver = True
                r_A_RcA7 = ie()
                InDriver = False
                RecalcMode = recalcMode0

            Catch ex As Exception
                RecalcMode = recalcMode0
                k1(205, ex)
                r_A_RcA7 = NORMAL
            End Try
            ResetForbiddenCursor(205)
        End If

        If De <> i_De Then
            Throw New WorkFrameException("43710,RecalcBdDeDriver")
        End If

        If Qx <> i_Qx Then
            Throw New WorkFrameException("43711,RecalcBdDeDriver")
        End If

        Return (r_A_RcA7)
    End Function

    '**************************************************
    '*    Driver of RecalcBdDe   (Initialize start item)
    '**************************************************
    Friend Sub 甄(ByVal startPx As Integer)
        ' Runs m7 under trace code 205, as 谿 does; the two differ only in the DerivedPx code they
        ' throw.
        If 痙 = True Then
            Return
        End If

        If RunOptionInitValue = True AndAlso RunOptionLocalPiece = False Then
            疼 = True
            Try
                Dim px_keep As Integer = startPx
                DerivedByInitVal = True
                InDriver = True
                疥(205)
                m7()
                InDriver = False
                DerivedByInitVal = False
                If startPx <> px_keep Then
                    Throw New WorkFrameException("6240,DerivedPx")     'Derived Px Error
                End If
            Catch ex As Exception
                DerivedByInitVal = False
                k1(205, ex)
            End Try
            ResetForbiddenCursor(205)
            疼 = False
        End If
    End Sub

    '**************************************************
    '*     Driver(Initial case) of RecalcBlDe (Initial start item)
    '**************************************************
    Friend Sub 谿(ByVal startPx As Integer)
        If 痙 = True Then
            Return
        End If

        If RunOptionInitValue = True AndAlso RunOptionLocalPiece = False Then
            疼 = True
            Try
                Dim px_keep As Integer = startPx
                DerivedByInitVal = True
                InDriver = True
                疥(205)
                m7()
                InDriver = False
                DerivedByInitVal = False
                If startPx <> px_keep Then
                    Throw New WorkFrameException("6220,DerivedPx")     'Derived Px Error
                End If
            Catch ex As Exception
                DerivedByInitVal = False
                k1(205, ex)
            End Try
            ResetForbiddenCursor(205)
            疼 = False
        End If
    End Sub
    '**************************************************
    '*     Driver of Edrecalcbase (Loop procedure of whole number)
    '**************************************************
    Friend Function RecalcEBaseCall() As Integer
        ' Extended-row counterpart of RecalcBaseCall, traced with code 206.
        If 痙 = True Then
            Return (NORMAL)
        End If

        Dim eBaseReCalc As Integer
        Try
            疥(206)
            eBaseReCalc = RecalcEBaseLoop()
        Catch ex As Exception
            k1(206, ex)
            eBaseReCalc = NORMAL
        End Try
        ResetForbiddenCursor(206)
        Return (eBaseReCalc)
    End Function
    '**************************************************
    '*      Initial driver of EdRecalcBase  (Loop procedure of whole number)
    '**************************************************
    Friend Function 瓸() As Integer
        ' Extended-row counterpart of 甃: InRecalcInit is raised for the loop and reset in the
        ' catch, and 痙 is not checked.
        Dim eBaseReCalcBase As Integer
        Try
            疥(206)
            InRecalcInit = True
            eBaseReCalcBase = RecalcEBaseLoop()

            InRecalcInit = False

        Catch ex As Exception
            InRecalcInit = False
            k1(206, ex)
            eBaseReCalcBase = NORMAL
        End Try
        畴(206)
        Return (eBaseReCalcBase)
    End Function
    '**************************************************
    '*    RecalcEdDeDriver
    '**************************************************
    Friend Function RecalcEdDeCall() As Integer

        ' Per-row wrapper for the extended body, mirroring RecalcBdDeCall with trace code 207 and
        ' its own check codes.
        Dim i_De As Integer = De
        Dim i_Qx As Integer = Qx
        Dim rec_A_RcA8 As Integer

        If 痙 = True Then
            rec_A_RcA8 = NORMAL
        Else
            Dim recalcMode0 As Boolean = RecalcMode
            Try
                疥(207)
                RecalcMode = True
                InDriver = True
                rec_A_RcA8 = RecalcEdDeDriver()
                InDriver = False
                RecalcMode = recalcMode0

            Catch ex As Exception
                RecalcMode = recalcMode0
                k1(207, ex)
                rec_A_RcA8 = NORMAL
            End Try
            ResetForbiddenCursor(207)
        End If

        If De <> i_De Then
            Throw New WorkFrameException("43720,RecalcEdDeDriver")
        End If

        If Qx <> i_Qx Then
            Throw New WorkFrameException("43721,RecalcEdDeDriver")
        End If

        Return (rec_A_RcA8)
    End Function

    '**************************************************
    '*     Driver(Optional case) of ReCalcEdDe (Initialize start item)
    '**************************************************
    Friend Sub 瓱(ByVal startPx As Integer)
        ' Runs RecalcEdDeDriverInit under code 207; 豈 follows the same path and differs only in
        ' its DerivedPx code.
        If 痙 = True Then
            Return
        End If

        If RunOptionInitValue = True AndAlso RunOptionLocalPiece = False Then
            疼 = True
            Try
                Dim px_keep As Integer = startPx
                DerivedByInitVal = True
                InDriver = True
                疥(207)
                RecalcEdDeDriverInit()
                InDriver = False
                DerivedByInitVal = False
                If startPx <> px_keep Then
                    Throw New WorkFrameException("6250,DerivedPx")     'Derived Px Error
                End If
            Catch ex As Exception
                DerivedByInitVal = False
                k1(207, ex)
            End Try
            ResetForbiddenCursor(207)
            疼 = False
        End If
    End Sub
    '**************************************************
    '*     Driver(Initial case) of ReCalcElDe (Initial start item)
    '**************************************************
    Friend Sub 豈(ByVal startPx As Integer)
        If 痙 = True Then
            Return
        End If

        If RunOptionInitValue = True AndAlso RunOptionLocalPiece = False Then
            疼 = True
            Try
                Dim px_keep As Integer = startPx
                DerivedByInitVal = True
                InDriver = True
                疥(207)
                RecalcEdDeDriverInit()
                InDriver = False
                DerivedByInitVal = False
                If startPx <> px_keep Then
                    Throw New WorkFrameException("6230,DerivedPx")     'Derived Px Error
                End If
            Catch ex As Exception
                DerivedByInitVal = False
                k1(207, ex)
            End Try
            ResetForbiddenCursor(207)
            疼 = False
        End If
    End Sub
    '**************************************************
    '*     Driver of ReCalcEnd   (Loop procedure of whole number)
    '**************************************************
    Friend Function RecalcEndCall() As Integer
        ' Runs the tail stage on its own: ih, and so m4, with RecalcMode forced True, trace code
        ' 208 and NORMAL on failure.
        If 痙 = True Then
            Return (NORMAL)
        End If

        Dim r_A_RcA6 As Integer
        Dim recalcMode0 As Boolean = RecalcMode
        Try
            疥(208)
            RecalcMode = True  'Force ReCalcMode Setting True
            InDriver = True
            r_A_RcA6 = ih()
            InDriver = False
            RecalcMode = recalcMode0
        Catch ex As Exception
            RecalcMode = recalcMode0
            k1(208, ex)
            r_A_RcA6 = NORMAL
        End Try
        ResetForbiddenCursor(208)
        Return (r_A_RcA6)
    End Function
    '**************************************************
    '*     Driver(Optional case) of ReCalcEnd  (Initialize start item)
    '**************************************************
    Friend Sub 瓲(ByVal startPx As Integer)
        ' Init-value wrapper for the tail, running m6 under code 208.
        If 痙 = True Then
            Return
        End If

        If RunOptionInitValue = True AndAlso RunOptionLocalPiece = False Then
            疼 = True
            Try
                Dim px_keep As Integer = startPx
                DerivedByInitVal = True
                InDriver = True
                疥(208)
                m6()
                InDriver = False
                DerivedByInitVal = False
                If startPx <> px_keep Then
                    Throw New WorkFrameException("6210,DerivedPx")     'Derived Px Error
                End If
            Catch ex As Exception
                DerivedByInitVal = False
                k1(208, ex)
            End Try
            ResetForbiddenCursor(208)
            疼 = False
        End If
    End Sub

    '**************************************************
    '*  ReCalcBase-Error  Driver
    '**************************************************
    Friend Function 瓊(ByVal code As Integer, ByVal ex As System.Exception, ByVal text As String) As Integer

        ' The result starts at 0, so a failing k2 yields 0 after its exception goes to k1 with
        ' code 215; otherwise k2's answer is returned unchanged.
        Dim i_RBaseError As Integer = 0

        Try
            疥(215)

            i_RBaseError = k2(code, ex, text)
        Catch hookEx As Exception
            k1(215, hookEx)
        End Try
        ResetForbiddenCursor(215)
        Return (i_RBaseError)
    End Function

End Class
