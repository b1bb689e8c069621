' Runs a form's overridable hook methods inside guarded driver calls. Most drivers first return
' early when AfterLastReached is set, then raise in-hook flags, call the hook in Try/Catch and
' route any exception to HookException with a kind number, and finally reset or check the cursor
' guard. Recalculation goes from RecalcAllDriver through head, body rows, extra body rows and
' tail. The row loops move the De row pointer with a small save/restore stack, so a hook must
' leave De, Qx and Px as it found them. Status-bar text is held in fields that StatusOut and
' StatusClear set only after CheckCurrentFormBase confirms this driver is the current form base.
Option Explicit On

Imports System
Imports System.Collections.Generic
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.input
Imports System.Windows.Media

''' <summary>
''' Derived classes supply the MustOverride hooks and the message, error-summary and exception
''' reporting; every Overridable hook has a do-nothing or fixed default, so a form overrides only
''' what it uses.
''' </summary>
Public MustInherit Class DriverSuper

    '＊定数
    '──────────────────────────────────
    Public Shared ReadOnly _
      STATUSCLEAR_AllClear As SolidColorBrush = Nothing  'StatusClear
    '──────────────────────────────────

    '＊変数
    '──────────────────────────────────
    Public ReadOnly myWin32Window As System.Windows.Forms.IWin32Window = Nothing
    ''' <summary>
    ''' Set once in the constructor; a Nothing window is what IsCentralFormBase reports as the
    ''' central form base.
    ''' </summary>
    Public ReadOnly myForm As Window
    '──────────────────────────────────
    Public MainForm As String = String.Empty     'MainForm 名（Window名なので大文字英数字）
    '──────────────────────────────────
    Public Px As Integer = -1                    '現在のレコードポインタ

    ''' <summary>
    ''' Its CurrentFormBaseId is compared with FormBaseId in CheckCurrentFormBase to decide whether
    ''' status calls are allowed.
    ''' </summary>
    Public baseFB As FormBase                    ' FormBase Ref
    ''' <summary>
    ''' Only read in CheckCurrentFormBase: a parent that is hiding this form base lets it pass the
    ''' current-form check.
    ''' </summary>
    Public parentFB As FormBase
    Public FormBaseId As Integer

    ''' <summary>
    ''' The Head, Body, EBody and Tail counts gate each recalculation section in RecalcAllDriver,
    ''' where zero skips that section. BodyV and EBodyV also scale De into PxDe and PxEDe.
    ''' </summary>
    Public HeadV As Integer                      'Head セクションの有効な行数
    '──────────────────────────────────
    Public BodyV As Integer                      'Body セクションの有効な行数
    '──────────────────────────────────
    Public EBodyV As Integer                     'EBody セクションの有効な行数
    '──────────────────────────────────
    Public TailV As Integer                      'Tail セクションの有効な行数
    '──────────────────────────────────
    Friend ItemTotal As Integer                  '明細総数(確実なのは Runtime)
    '──────────────────────────────────
    Public LastDe As Integer = 0                 'BodySection 終端位置
    ''' <summary>
    ''' LastDe and LastEDe are exclusive ends of the body row loops, so a value of 0 runs no rows.
    ''' </summary>
    Public LastEDe As Integer = 0                'EBodySection 終端位置
    '──────────────────────────────────
    Public MaxDe As Integer
    ''' <summary>
    ''' MaxDe and MaxEDe are inclusive caps on De in the same loops; whichever of Last or Max is
    ''' reached first ends the walk.
    ''' </summary>
    Public MaxEDe As Integer
    '──────────────────────────────────
    Friend InCheckHookMethod As Boolean = False  'この期間中は禁止/許容される明細移動 (存在 Check)
    '──────────────────────────────────
    Protected InRelCheckHookMethod As Boolean = False
    ''' <summary>
    ''' Each in-hook flag is set True just before a hook call and set False after it, both on return
    ''' and in the Catch path.
    ''' </summary>
    Friend HookState1 As Boolean = False
    Friend InRecalcHookMethod As Boolean = False
    Friend HookState2 As Boolean = False
    Friend InCompletionHookMethod As Boolean = False
    Friend HookState3 As Boolean = False
    '──────────────────────────────────
    Friend Shared StatusBrush1 As SolidColorBrush
    ''' <summary>
    ''' Shared by all drivers; StatusBrush8 is the colour HelpRequest3 uses for its no-help message.
    ''' </summary>
    Friend Shared StatusBrush2 As SolidColorBrush
    Friend Shared StatusBrush3 As SolidColorBrush
    Friend Shared StatusBrush4 As SolidColorBrush
    Friend Shared StatusBrush5 As SolidColorBrush
    Friend Shared StatusBrush6 As SolidColorBrush
    Friend Shared StatusBrush7 As SolidColorBrush
    Friend Shared StatusBrush8 As SolidColorBrush
    Friend Shared StatusBrush9 As SolidColorBrush
    ''' <summary>
    ''' Carries the Boolean result of CompletionDriver, which is a Sub, and the result of
    ''' ShowErrorSummary.
    ''' </summary>
    Protected WorkBool As Boolean
    ''' <summary>
    ''' When True, the derived-value drivers return without work and KeyDriver skips the hook for
    ''' item option "I".
    ''' </summary>
    Protected Friend RunOptionLocalPiece As Boolean = False
    Friend ItemsDefined As Boolean
    Friend ItemsFlag As Boolean = False
    Friend SimpleRecalcEnabled As Boolean
    Friend InItemHookMove As Boolean = False     '明細移動 ItemHook 内で禁止/許容される明細移動
    ''' <summary>
    ''' Once set, the drivers return 0 or do nothing, CheckDriver returns 1, and CompletionDriver
    ''' leaves WorkBool False.
    ''' </summary>
    Friend AfterLastReached As Boolean = False   '明細移動 Last 到達後の実行を許容
    '────────────────────
    ' Recalculation driver control switch
    '────────────────────
    Friend Const RecalcControl1 As Integer = 1
    Friend Const RecalcControl2 As Integer = 2
    Friend Const RecalcControl3 As Integer = 3
    '────────────────────
    Protected FormOptionA As String = String.Empty
    ''' <summary>
    ''' Both option strings are read in CompletionDriver with 13 to get a Char that chooses which
    ''' completion hooks run.
    ''' </summary>
    Protected FormOptionB As String = String.Empty
    ''' <summary>
    ''' Read with the current Qx to get the item's option Char, which steers KeyDriver and
    ''' KeyDefaultDriver.
    ''' </summary>
    Protected Friend ItemOptions As String = String.Empty
    '──────────────────────────────────
    Public RecalcMode As Boolean = False
    Public DerivedByInitVal As Boolean = False
    ''' <summary>
    ''' True only while RecalcBdDirect or RecalcEdDirect is running its row loop.
    ''' </summary>
    Friend InDirectRecalc As Boolean = False
    Friend InDerivedInit As Boolean = False
    ''' <summary>
    ''' Indexed by item number through getRI; valid indices run from 0 to ItemTotal - 1.
    ''' </summary>
    Friend RepItems As RepItem()
    '──────────────────────────────────
    Protected Friend DebugConfig As Boolean = False
    Public DebugFormHook As Boolean = False
    Public DebugItemHook As Boolean = False
    Public DebugRelCheck As Boolean = False
    Public ShowTransferDataSize As Boolean = False
    '──────────────────────────────────
    'FormHook パラメータ
    Friend ActiveFormHookOption As Long
    ''' <summary>
    ''' FormHookOption and ActiveFormHookOption are bit masks. FormHookTrace ANDs the active one
    ''' with FormHookBits(kind - 101), so kind 111 uses FormHookBits(10).
    ''' </summary>
    Public FormHookOption As Long
    ''' <summary>
    ''' Indices 0 to 50, so only form hook kinds 101 to 151 map to a bit.
    ''' </summary>
    Friend FormHookBits(50) As Long
    'ItemHook パラメータ
    Public ItemHookOption As Long
    ''' <summary>
    ''' Indices 0 to 43; ItemHookTrace reads ItemHookBits(kind - 1), so kind 14 uses
    ''' ItemHookBits(13).
    ''' </summary>
    Friend ItemHookBits(43) As Long
    '──────────────────────────────────
    Friend CursorGuard As Integer = -1           '-1 / FormBaseConst = 受入中
    ''' <summary>
    ''' A driver copies CursorGuard here just before a hook, and CheckCursorGuard then requires the
    ''' hook to have left it unchanged or at -1.
    ''' </summary>
    Friend CursorGuardSaved As Integer
    '────────────────────
    Protected Qx As Integer
    ''' <summary>
    ''' The row loops save this, force it True for their duration, and restore it in Finally.
    ''' </summary>
    Friend HookMoveAllowed As Boolean = True     'フック内で移動不可は Runtime error とする (必ず初期値 True とする)
    Public De, De2 As Integer
    ''' <summary>
    ''' Row offsets kept in step with De by SetDe and RestoreDes: with BodyV 3 and De 2, PxDe is 6.
    ''' </summary>
    Protected PxDe, PxEDe As Integer             'VW 合成 Pointer 数字
    '────────────────────
    Private Const DeStackMax As Integer = 10     'DeStack最大値
    ''' <summary>
    ''' Number of saved De/De2 pairs; SaveDes allows at most DeStackMax (10) nested saves before it
    ''' throws.
    ''' </summary>
    Private DeStackPos As Integer = 0
    Private DeStack(DeStackMax) As Integer
    Private De2Stack(DeStackMax) As Integer
    '────────────────────
    Friend StatusChanged As Boolean = False
    Friend StatusMessage As String
    Friend StatusCleared As Boolean = False
    Friend StatusForeColor As SolidColorBrush
    Friend StatusBeep As Boolean
    Friend StatusDirty As Boolean = True
    Friend StatusOutCalled As Boolean
    '──────────────────────────────────
    Public ErrorC As Integer
    '──────────────────────────────────
    Public DerivedOrigin As String = String.Empty
    ''' <summary>
    ''' True while a row loop still has rows after the current one; set False on the last row and
    ''' again in Finally.
    ''' </summary>
    Friend MoreRowsPending As Boolean
    '──────────────────────────────────
    Protected hidingSubFormBaseId As Nullable(Of Integer) = Nothing
    '──────────────────────────────────
    Protected formBaseIdSavedOnSubFormHiding As Nullable(Of Integer) = Nothing

    '＊定数（定数型のため副作用なし）
    '──────────────────────────────────
    ' ── 関数戻り値定数
    Friend Const RetNg As Boolean = False,
    RetOk As Boolean = True,
    RetYes As Boolean = True,
    RetNo As Boolean = False,
    RetDone As Boolean = True

    ''' <summary>
    ''' Only RelKind1 and RelKind3 are acted on in DerivedRelCheckDriver; any other kind calls no
    ''' hook there.
    ''' </summary>
    Friend Const RelKind1 As Integer = 1,
                 RelKind2 As Integer = 2,
                 RelKind3 As Integer = 3,
                 RelKind4 As Integer = 4,
                 RelKind5 As Integer = 5
    Friend Const ModeKind0 As Integer = 0,
                 ModeKind1 As Integer = 1,
                 ModeKind2 As Integer = 2
    '──────────────────────────────────

    Protected Sub New(ByVal pm_Window As Window)
        ' The window may be Nothing, which creates a central form base with no Win32 owner handle.
        myForm = pm_Window
        If pm_Window IsNot Nothing Then
            myWin32Window = New Win32Window(pm_Window)
        End If
    End Sub

    ''' <summary>
    ''' True when no window was given to the constructor; several status and help paths skip
    ''' window-side callbacks in that case.
    ''' </summary>
    Public Function IsCentralFormBase() As Boolean
        Return (myForm Is Nothing)
    End Function 'IsCentralFormBase

    ''' <summary>
    ''' Uses kind 218 for the trace, for the exception report and for the exit, so a HelpHook
    ''' failure is reported rather than thrown to the caller.
    ''' </summary>
    Friend Sub HelpDriver()
        Try
            ItemHookTrace(218)
            HelpHook()
        Catch ex As Exception
            HookException(218, ex)
        End Try
        HookExit(218)
    End Sub

    ''' <summary>
    ''' Bounds are checked against ItemTotal rather than the array length: with ItemTotal 5, indices
    ''' 0 to 4 return an item and 5 throws.
    ''' </summary>
    Public Function getRI(ByVal pm_Qx As Integer) As RepItem
        If (pm_Qx >= 0 AndAlso pm_Qx < ItemTotal) Then
            Return RepItems(pm_Qx)
        Else
            Throw New WorkFrameException("85385,rIsArray")
        End If
    End Function

    ''' <summary>
    ''' Does nothing unless DebugConfig is set; an exception from DebugOut is passed to
    ''' HookException with kind 217 instead of reaching the caller.
    ''' </summary>
    Friend Sub DebugMessage(ByVal ps_DebugMessage As String)
        If (DebugConfig) Then
            Try
                DebugOut(ps_DebugMessage)
            Catch ex As Exception
                HookException(217, ex)
            End Try
            HookExit(217)
        End If
    End Sub

    Friend Sub EventHookTrace(ByVal EventHookKind As Integer)
    End Sub

    ''' <summary>
    ''' Traces only when DebugItemHook is on, the ComLib check passes and the kind's bit is set in
    ''' ItemHookOption. The kinds listed in the first Case print a placeholder for the item name;
    ''' other kinds print the name of item Qx, or only the kind when Qx is out of range.
    ''' </summary>
    Friend Sub ItemHookTrace(ByVal ItemHookKind As Integer)
        If (DebugItemHook AndAlso ComLib.舊(ItemHookKind)) Then
            If ((ItemHookOption And ItemHookBits(ItemHookKind - 1)) > 0) Then
                Select Case ItemHookKind
                    Case 1, 11, 12, 13, 14, 33, 34, 35
                        DebugMessage("ItemHook: " & MainForm & "_********_" & ComLib.舍(ItemHookKind))
                    Case Else
                        If (Qx >= 0 AndAlso Qx < ItemTotal) Then
                            DebugMessage("ItemHook: " & MainForm & "_" & ComLib.蓚(getRI(Qx).RepItemName) & "_" & ComLib.舍(ItemHookKind))
                        Else
                            DebugMessage("ItemHook: " & ComLib.舍(ItemHookKind))
                        End If
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Kinds 111 and 137 are gated by DebugRelCheck and all other kinds by DebugFormHook. The mask
    ''' bit comes from kind - 101, so kind 137 reads FormHookBits(36).
    ''' </summary>
    Protected Sub FormHookTrace(ByVal RelCheckHookKind As Integer)
        If (ComLib.舅(RelCheckHookKind)) Then
            If ((ActiveFormHookOption And FormHookBits(RelCheckHookKind - 101)) > 0) Then
                If (RelCheckHookKind = 111) OrElse (RelCheckHookKind = 137) Then
                    If (DebugRelCheck) Then
                        DebugMessage("RelCheck: " & MainForm & "_" & ComLib.舍(RelCheckHookKind))
                    End If
                Else
                    If (DebugFormHook) Then
                        DebugMessage("FormHook: " & MainForm & "_" & ComLib.舍(RelCheckHookKind))
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' FormHookBits(8) is the same bit that kind 109 maps to through kind - 101, which matches the
    ''' 109 printed in the message.
    ''' </summary>
    Friend Sub StuffBreakTrace(ByVal ps_StuffBreakMethodId As String)
        If (DebugFormHook) Then
            If ((ActiveFormHookOption And FormHookBits(8)) > 0) OrElse ((ActiveFormHookOption And FormHookBits(8)) > 0) Then
                DebugMessage("FormHook: " & MainForm & "_" & ps_StuffBreakMethodId & "_" & ComLib.舍(109))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Throws unless this is the current form base or the parent is hiding it. If
    ''' hidingSubFormBaseId is Nothing, the comparison gives Nothing and GetValueOrDefault turns it
    ''' into False.
    ''' </summary>
    Friend Sub CheckCurrentFormBase(ByVal pm_StatementId As String)
        If (baseFB.CurrentFormBaseId <> FormBaseId) Then
            If Not (parentFB IsNot Nothing AndAlso (parentFB.hidingSubFormBaseId = FormBaseId).GetValueOrDefault()) Then
                Throw New WorkFrameException("｢現 FormBase でないので使用できません (" & pm_StatementId & ")｣")
            End If
        End If
    End Sub

    ''' <summary>
    ''' A guard of -1 always passes. Any other value must still equal the copy saved before the
    ''' hook, so a hook that moved the cursor to another form base position fails.
    ''' </summary>
    Friend Sub CheckCursorGuard(ByVal HookKind As Integer)
        If (CursorGuard = -1) Then       'if In frm getting input by layer Hook then Exit Sub
        Else
            If (CursorGuard = CursorGuardSaved) Then           'FrmBase 出力中なら OK
            Else                            'FrmBase 出力中でない
                ' Reset before throwing so that the following check or driver call does not fail
                ' again on the same stale guard.
                CursorGuard = -1
                Throw New WorkFrameException("｢フックメソッド " & ComLib.舍(HookKind) & " の中で禁止されているカーソル移動が見つかりました｣")
            End If
        End If
    End Sub

    ''' <summary>
    ''' The kind is ignored; every caller simply drops the guard back to -1.
    ''' </summary>
    Friend Sub ResetCursorGuard(ByVal HookKind As Integer)
        CursorGuard = -1
    End Sub

    Friend Sub HookExit(ByVal HookKind As Integer)
    End Sub

    ''' <summary>
    ''' Keeps De, De2 and both row offsets consistent; code that sets De directly would leave PxDe
    ''' and PxEDe stale.
    ''' </summary>
    Friend Sub SetDe(ByVal pm_NewDe As Integer)
        De = pm_NewDe
        De2 = pm_NewDe
        PxDe = BodyV * De
        PxEDe = EBodyV * De
    End Sub

    ''' <summary>
    ''' Saves before it moves, so each call must be matched by one RestoreDes, as the Finally blocks
    ''' in the row loops do.
    ''' </summary>
    Friend Sub PushAndSetDe(ByVal pm_NewDe As Integer)
        SaveDes()
        SetDe(pm_NewDe)
    End Sub

    ''' <summary>
    ''' Checks before writing, so the stack holds at most DeStackMax entries even though the arrays
    ''' have one spare slot.
    ''' </summary>
    Friend Sub SaveDes()
        If (DeStackPos >= DeStackMax) Then
            Throw New WorkFrameException("｢スタックオーバフロー (SaveDes)｣")
        End If
        DeStack(DeStackPos) = De
        De2Stack(DeStackPos) = De2
        DeStackPos += 1
    End Sub

    ''' <summary>
    ''' Pops the last saved pair and recomputes PxDe and PxEDe from the restored De; an unmatched
    ''' call throws.
    ''' </summary>
    Friend Sub RestoreDes()
        DeStackPos -= 1
        If (DeStackPos < 0) Then
            Throw New WorkFrameException("71690,RestoreDes")
        Else               'LET RE-CALCULATE PER PX WITH ORIGINAL DE
            De = DeStack(DeStackPos)
            De2 = De2Stack(DeStackPos)
            PxDe = BodyV * De
            PxEDe = EBodyV * De
        End If
    End Sub

    Friend Function IsAllClear(ByVal pm_ForeColor As SolidColorBrush) As Boolean
        Return (pm_ForeColor Is STATUSCLEAR_AllClear)
    End Function
    ''' <summary>
    ''' Calls the window-side OnStatusClear even when nothing is cleared. The message is cleared
    ''' only for the all-clear marker or a colour equal to the current one: after StatusOut(msg, X),
    ''' StatusClear(X) clears, but StatusClear(Y) leaves msg in place.
    ''' </summary>
    Public Sub StatusClear(ByVal pm_ForeColor As SolidColorBrush)
        CheckCurrentFormBase("StatusClear")
        If Me.IsCentralFormBase() = False Then
            OnStatusClear(pm_ForeColor)
        End If
        StatusCleared = IsAllClear(pm_ForeColor)
        If StatusCleared OrElse pm_ForeColor.Equals(StatusForeColor) Then
            StatusMessage = String.Empty
            StatusForeColor = pm_ForeColor
            StatusDirty = True
            StatusBeep = False
            StatusChanged = True
        End If
    End Sub
    Public Sub StatusOut(ByVal ps_Message As String, ByVal pm_ForeColor As SolidColorBrush)
        StatusOut(ps_Message, pm_ForeColor, False)
    End Sub
    ''' <summary>
    ''' Throws through CheckCurrentFormBase if this is not the current form base, before any field
    ''' changes. Unlike StatusClear, it always replaces the message and resets StatusCleared.
    ''' </summary>
    Public Sub StatusOut(ByVal ps_Message As String, ByVal pm_ForeColor As System.Windows.Media.SolidColorBrush, _
                         ByVal pm_WithBeep As Boolean)
        CheckCurrentFormBase("StatusOut")
        StatusOutCalled = True
        If Me.IsCentralFormBase() = False Then
            OnStatusOut(ps_Message, pm_ForeColor, pm_WithBeep)
        End If
        ' A Nothing or empty message is stored as String.Empty, so StatusMessage is never Nothing
        ' after this call.
        If (ps_Message Is Nothing OrElse ps_Message.Length = 0) Then
            StatusMessage = String.Empty
        Else
            StatusMessage = ps_Message
        End If
        StatusForeColor = pm_ForeColor
        StatusDirty = True
        StatusCleared = False
        StatusBeep = pm_WithBeep
        StatusChanged = True
    End Sub

    Protected Overridable Sub HelpHook()
    End Sub
    Protected Overridable Sub ItemKindHook(ByVal ItemHookKind As Integer)
    End Sub
    ''' <summary>
    ''' Hooks each derived form must provide: error handling, debug output, item placement,
    ''' exception reporting and the four section recalculations.
    ''' </summary>
    Protected MustOverride Function ErrorHook(ByVal ErrCode As Integer, ByVal ex As System.Exception, ByVal pm_Origin As String) As Integer
    Protected MustOverride Sub DebugOut(ByVal ps_Message As String)
    Protected MustOverride Sub SetItemPlacement(ByVal Qx As Integer, ByVal Px As Integer, ByVal Row As Integer, ByVal Col As Integer, ByVal L As Integer, ByVal Width As Integer, ByVal cp_Space As Integer, ByVal tp_Space As Integer)
    Protected Friend MustOverride Sub ReportException(ByVal pm_Ex As System.Exception)
    Protected MustOverride Function RecalcHeadHook() As Integer
    Protected MustOverride Function RecalcBodyHook() As Integer
    Protected MustOverride Function RecalcEBodyHook() As Integer
    Protected MustOverride Function RecalcTailHook() As Integer
    ''' <summary>
    ''' No saved state by default; GetStateStream returns Nothing and SetStateStream ignores its
    ''' stream.
    ''' </summary>
    Protected Overridable Function GetStateStream() As System.IO.MemoryStream
        Return Nothing
    End Function
    Protected Overridable Sub SetStateStream(ByVal pm_MemStream As System.IO.MemoryStream)
    End Sub
    ''' <summary>
    ''' Each DoRecalc method only forwards to its Recalc hook, so a subclass can wrap the call
    ''' without changing the drivers.
    ''' </summary>
    Protected Overridable Function DoRecalcHead() As Integer
        Return RecalcHeadHook()
    End Function
    Protected Overridable Function DoRecalcBody() As Integer
        Return RecalcBodyHook()
    End Function
    Protected Overridable Function DoRecalcEBody() As Integer
        Return RecalcEBodyHook()
    End Function
    Protected Overridable Function DoRecalcTail() As Integer
        Return RecalcTailHook()
    End Function
    Protected Overridable Sub DeriveHeadHook()
    End Sub
    Protected Overridable Sub DeriveTailHook()
    End Sub
    Protected Overridable Sub DeriveBodyHook()
    End Sub
    Protected Overridable Sub DeriveEBodyHook()
    End Sub
    ''' <summary>
    ''' AcceptHook, FormCheckHook, ItemCheckHook1 and ItemCheckHook2 default to True, so
    ''' CompletionDriver passes when a form does not override them.
    ''' </summary>
    Protected Overridable Function AcceptHook(ByVal pm_Flag As Boolean) As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Settings with fixed defaults, such as 5 for SettingValue1 and 15 for SettingValue5, that a
    ''' derived form can override.
    ''' </summary>
    Protected Overridable Function SettingFlag1() As Boolean
        Return True
    End Function
    Protected Overridable Function SettingFlag2() As Boolean
        Return True
    End Function
    Protected Overridable Function SettingValue1() As Integer
        Return 5
    End Function
    Protected Overridable Function SettingFlag3() As Boolean
        Return True
    End Function
    Protected Overridable Function SettingValue2() As Integer
        Return 0
    End Function
    Protected Overridable Function SettingValue3() As Integer
        Return 0
    End Function
    Protected Overridable Function SettingFlag4() As Boolean
        Return True
    End Function
    Protected Overridable Function SettingFlag5() As Boolean
        Return True
    End Function
    Protected Overridable Function SettingValue4() As Integer
        Return 0
    End Function
    Protected Overridable Function SettingFlag6() As Boolean
        Return True
    End Function
    Protected Overridable Function SettingValue5() As Integer
        Return 15
    End Function
    Protected Overridable Function FormCheckHook() As Boolean
        Return True
    End Function
    Protected Overridable Function SettingValue6() As Integer
        Return 0
    End Function
    Protected Overridable Function SettingValue7() As Integer
        Return 0
    End Function
    Protected Overridable Function SettingValue8() As Integer
        Return 0
    End Function

    Protected Overridable Function SettingValue9() As Integer
        Return 2
    End Function
    Protected Overridable Function SettingValue10() As Integer
        Return 2
    End Function
    Protected Overridable Function SettingFlag7() As Boolean
        Return True
    End Function
    Protected Overridable Function SettingValue11() As Integer
        Return 0
    End Function
    Protected Overridable Function SettingFlag8() As Boolean
        Return True
    End Function
    Protected Overridable Sub ItemKeyHook(ByVal pm_ItemId As Integer, ByVal pm_KeyKind As Short)
    End Sub
    ''' <summary>
    ''' The check hooks default to 0, the same value CheckDriver returns for action "-"; CheckDriver
    ''' itself returns 1 when a hook throws.
    ''' </summary>
    Protected Overridable Function CheckHookK() As Integer
        Return 0
    End Function
    Protected Overridable Function CheckHookC() As Integer
        Return 0
    End Function
    Protected Overridable Function CheckHookR() As Integer
        Return 0
    End Function
    ''' <summary>
    ''' Item and relation hooks default to False, 0 or Nothing.
    ''' </summary>
    Protected Overridable Function ItemTestHook(ByVal pm_Index As Integer) As Boolean
        Return False
    End Function
    Protected Overridable Function RelChangeHook(ByVal pm_Kind As Integer) As Integer
        Return 0
    End Function
    Protected Overridable Function ItemCheckHook1() As Boolean
        Return True
    End Function
    Protected Overridable Function ItemCheckHook2() As Boolean
        Return True
    End Function
    Protected Overridable Function TextHook() As String
        Return Nothing
    End Function
    Protected Overridable Sub SubHook()
    End Sub
    Protected Overridable Function ItemTextHook(ByVal pm_Index As Integer) As String
        Return Nothing
    End Function
    ''' <summary>
    ''' The central form base has no window, so it skips HelpDriver and the help hook.
    ''' </summary>
    Protected Overridable Sub HelpRequest1()
        If Not Me.IsCentralFormBase() Then
            HelpDriver()
        End If
    End Sub
    Protected Overridable Sub HelpRequest2()
        If Not Me.IsCentralFormBase() Then
            HelpDriver()
        End If
    End Sub
    Protected Overridable Sub HelpRequest3()
        If Not Me.IsCentralFormBase() Then
            HelpDriver()
        End If
        ' Always runs, even for the central form base, so it throws when this is not the current
        ' form base.
        StatusOut("この項目にヘルプはありません。", StatusBrush8, True)
    End Sub
    ''' <summary>
    ''' Walks body rows from De 0 with De saved and HookMoveAllowed forced True. With LastDe 3 and
    ''' MaxDe 10 it visits De 0, 1 and 2 and clears MoreRowsPending on De 2. With LastDe 20 and
    ''' MaxDe 4 it stops after De 4. A non-zero row status overwrites any earlier one, so the last
    ''' non-zero row status is returned.
    ''' </summary>
    Protected Function RecalcBodyRows() As Integer
        Dim RecalcStatus As Integer = 0,
            W_HookIsAllowedAction As Boolean = HookMoveAllowed,
            CurrentDe As Integer

        HookMoveAllowed = True
        ErrorC = 0
        MoreRowsPending = True
        PushAndSetDe(0)
        Try
            Do While (De < LastDe AndAlso De <= MaxDe)
                If (De + 1 = LastDe) OrElse (De = MaxDe) Then
                    MoreRowsPending = False
                End If
                CurrentDe = RecalcBdDeDriver()
                ' Comparing with the Boolean RetNg converts False to 0, so this test means the row
                ' returned a non-zero status.
                If (CurrentDe <> RetNg) Then
                    RecalcStatus = CurrentDe
                End If
                SetDe(De + 1)
            Loop
        Finally
            MoreRowsPending = False
            RestoreDes()
            HookMoveAllowed = W_HookIsAllowedAction
        End Try
        If (ErrorC <> 0) Then
            WorkBool = ShowErrorSummary("Recalc")
        End If
        Return RecalcStatus
    End Function
    ''' <summary>
    ''' Same walk as RecalcBodyRows over the extra body section, bounded by LastEDe and MaxEDe and
    ''' driving RecalcEdDeDriver for each row.
    ''' </summary>
    Protected Function RecalcEBodyRows() As Integer
        Dim RecalcStatus As Integer = 0,
            W_HookIsAllowedAction As Boolean = HookMoveAllowed,
            CurrentDe As Integer

        HookMoveAllowed = True
        ErrorC = 0
        MoreRowsPending = True
        PushAndSetDe(0)
        Try
            Do While (De < LastEDe AndAlso De <= MaxEDe)
                If (De + 1 = LastEDe) OrElse (De = MaxEDe) Then
                    MoreRowsPending = False
                End If
                CurrentDe = RecalcEdDeDriver()
                If (CurrentDe <> RetNg) Then
                    RecalcStatus = CurrentDe
                End If
                SetDe(De + 1)
            Loop
        Finally
            MoreRowsPending = False
            RestoreDes()
            HookMoveAllowed = W_HookIsAllowedAction
        End Try
        If (ErrorC <> 0) Then
            WorkBool = ShowErrorSummary("Recalc")
        End If
        Return RecalcStatus
    End Function
    Friend Overridable Sub NotifyHook1()
    End Sub
    Friend Overridable Sub NotifyHook2()
    End Sub
    Friend Overridable Sub NotifyHook3()
    End Sub
    Friend Overridable Function StuffBreakHook(ByVal pm_ParamClass As Char, ByVal pm_ParamData As Object, ByVal pm_StuffBreakKind As Integer) As Object
        Return Nothing
    End Function
    ''' <summary>
    ''' Window-side callbacks, called by StatusClear and StatusOut only when this is not the central
    ''' form base; they do nothing by default.
    ''' </summary>
    Friend Overridable Sub OnStatusClear(ByVal pm_ForeColor As SolidColorBrush)
    End Sub
    Friend Overridable Sub OnStatusOut(ByVal ps_Message As String, ByVal pm_ForeColor As SolidColorBrush, ByVal pm_WithBeep As Boolean)
    End Sub
    Protected Friend Overridable Sub RefreshHook()
    End Sub
    ''' <summary>
    ''' Both ShowMessage defaults show nothing and answer Yes, so a form that does not override them
    ''' acts as if the user agreed.
    ''' </summary>
    Friend Overridable Function ShowMessage(ByVal pm_WinId As Window, ByVal ps_Message As String, ByVal vbIcon As Microsoft.VisualBasic.MsgBoxStyle, ByVal ps_Title As String, ByVal pm_DefaultValue As Object) As System.Windows.MessageBoxResult
        Return MessageBoxResult.Yes
    End Function
    Friend Overridable Function ShowMessage(ByVal vbWin32Window As System.Windows.Forms.IWin32Window, ByVal ps_Message As String, ByVal style As Microsoft.VisualBasic.MsgBoxStyle, ByVal ps_Title As String, ByVal pm_DefaultValue As Object) As Microsoft.VisualBasic.MsgBoxResult
        Return Microsoft.VisualBasic.MsgBoxResult.Yes
    End Function
    ''' <summary>
    ''' Chooses the check hook from the action Char. "K" and "C" set InCheckHookMethod during the
    ''' hook, "R" does not, "-" returns 0 without a hook, and "=" and unknown Chars throw different
    ''' codes. Any hook exception is reported and turned into status 1.
    ''' </summary>
    Friend Function CheckDriver(ByVal pm_Action As Char) As Integer
        Dim RetStatus As Integer
        If (AfterLastReached) Then
            Return 1
        End If
        Select Case pm_Action
            Case "K"c
                Try
                    ItemHookTrace(9)
                    InCheckHookMethod = True
                    RetStatus = CheckHookK()
                    InCheckHookMethod = False
                Catch ex As Exception
                    HookException(9, ex)
                    RetStatus = 1
                    InCheckHookMethod = False
                End Try
                HookExit(9)
            Case "C"c
                Try
                    ItemHookTrace(18)
                    InCheckHookMethod = True
                    RetStatus = CheckHookC()
                    InCheckHookMethod = False
                Catch ex As Exception
                    HookException(18, ex)
                    RetStatus = 1
                    InCheckHookMethod = False
                End Try
                HookExit(18)
            Case "R"c
                Try
                    ItemHookTrace(23)
                    RetStatus = CheckHookR()
                Catch ex As Exception
                    HookException(23, ex)
                    RetStatus = 1
                End Try
                HookExit(23)
            Case "-"c
                RetStatus = 0
            Case "="c
                Throw New WorkFrameException("71915,CheckDriver")
            Case Else
                Throw New WorkFrameException("71910,CheckDriver")
        End Select
        Return RetStatus
    End Function
    ''' <summary>
    ''' Puts its result in WorkBool. The first phase runs FormCheckHook for option "L" on a windowed
    ''' form base or "C" on the central one, and otherwise gives True. The second phase runs for "L"
    ''' on a windowed base, "C" on the central one, or "M" on either.
    ''' </summary>
    Friend Sub CompletionDriver(ByVal pm_SkipPreCheck As Boolean)
        Dim L As Char = DOPL.碎(FormOptionA, 13)
        Dim T As Char = DOPL.碎(FormOptionB, 13)
        If (AfterLastReached) Then
            WorkBool = False
        Else
            If (IsCentralFormBase() = False AndAlso L = "L"c) OrElse (IsCentralFormBase() AndAlso L = "C"c) Then
                ' Saving the guard just before the hook lets CheckCursorGuard detect a cursor move
                ' made inside it.
                CursorGuardSaved = CursorGuard
                Try
                    FormHookTrace(114)
                    InCompletionHookMethod = True
                    WorkBool = FormCheckHook()
                    InCompletionHookMethod = False
                Catch ex As Exception
                    HookException(114, ex)
                    InCompletionHookMethod = False
                    WorkBool = False
                End Try
                CheckCursorGuard(114)
            Else
                WorkBool = True
            End If
        End If
        If (AfterLastReached) Then
            WorkBool = False
        Else
            If (IsCentralFormBase() = False AndAlso T = "L"c) OrElse (T = "M"c) OrElse _
               (IsCentralFormBase() AndAlso T = "C"c) Then
                CursorGuardSaved = CursorGuard
                Try
                    ItemHookTrace(14)
                    ' pm_SkipPreCheck skips only ItemCheckHook1; ItemCheckHook2 still runs and
                    ' sets WorkBool.
                    If (pm_SkipPreCheck = False) Then
                        InCompletionHookMethod = True
                        WorkBool = ItemCheckHook1()
                        InCompletionHookMethod = False
                    End If
                    InCompletionHookMethod = True
                    WorkBool = ItemCheckHook2()
                    InCompletionHookMethod = False
                Catch ex As Exception
                    HookException(14, ex)
                    InCompletionHookMethod = False
                    WorkBool = False
                End Try
                CheckCursorGuard(14)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reads the option for the current Qx. "i" always calls ItemKeyHook, "I" calls it unless
    ''' RunOptionLocalPiece is set, "=" does nothing, and any other Char goes to DefaultKeyAction.
    ''' The hook receives the item's CpPx rather than Qx.
    ''' </summary>
    Friend Sub KeyDriver(ByVal pm_Item As ItemBase, ByVal pm_KeyKind As Short)
        Dim ItemOption As Char = DOPL.碎(ItemOptions, Qx)
        If (AfterLastReached) Then
        ElseIf (ItemOption = "i"c) Then
            CursorGuardSaved = CursorGuard
            Try
                ItemHookTrace(40)
                ItemKeyHook(pm_Item.CpPx, pm_KeyKind)
            Catch ex As Exception
                HookException(40, ex)
            End Try
            CheckCursorGuard(40)
        ElseIf (ItemOption = "I"c) Then
            If (RunOptionLocalPiece = False) Then
                CursorGuardSaved = CursorGuard
                Try
                    ItemHookTrace(2)
                    ItemKeyHook(pm_Item.CpPx, pm_KeyKind)
                Catch ex As Exception
                    HookException(2, ex)
                End Try
                CheckCursorGuard(2)
            End If
        ElseIf (ItemOption = "="c) Then
        Else
            DefaultKeyAction(pm_Item.CpPx, pm_KeyKind)
        End If
    End Sub
    ''' <summary>
    ''' Does nothing after AfterLastReached or for option "="; any other option hands the key kind
    ''' to the item itself.
    ''' </summary>
    Friend Sub KeyDefaultDriver(ByVal pm_Item As ItemBase, ByVal pm_KeyKind As Short)
        Dim ItemOption As Char = DOPL.碎(ItemOptions, Qx)
        If (AfterLastReached) Then
        ElseIf (ItemOption = "="c) Then
        Else
            pm_Item.吩(Nothing, pm_KeyKind)
        End If
    End Sub
    ''' <summary>
    ''' RelKind3 runs the hook as a recalculation with InRecalcHookMethod set, and RelKind1 runs it
    ''' without the flag. A change to Px throws inside the Try, so it is reported through
    ''' HookException like any hook failure.
    ''' </summary>
    Friend Sub DerivedRelCheckDriver(ByVal pm_Kind As Integer)
        Try
            ItemHookTrace(202)
            Dim w_SaveDePx As Integer = Px
            If (pm_Kind = RelKind3) Then
                InRecalcHookMethod = True
                RelChangeHook(RelKind3)
                InRecalcHookMethod = False
            ElseIf (pm_Kind = RelKind1) Then
                RelChangeHook(RelKind1)
            End If
            If (Px <> w_SaveDePx) Then
                Throw New WorkFrameException("6180,DerivedRelCheckDriver")
            End If
        Catch ex As Exception
            HookException(202, ex)
        End Try
        HookExit(202)
    End Sub

    ''' <summary>
    ''' The SimpleRecalcEnabled check sits outside the Try, so it throws to the caller. The first
    ''' non-zero section status wins: head 0, body 3 and tail 5 return 3. Simple mode skips the head
    ''' section, and an exception in any section returns 0 after it is reported.
    ''' </summary>
    Friend Function RecalcAllDriver(ByVal pm_SimpleMode As Boolean) As Integer
        Dim RecalcStatus As Integer = 0
        If (pm_SimpleMode) AndAlso (Not SimpleRecalcEnabled) Then
            Throw New WorkFrameException("81505,RecalcAllDriver")
        End If
        If (AfterLastReached) Then
            Return 0
        End If
        DerivedOrigin = String.Empty
        Dim St As Boolean = RecalcMode
        Try
            ItemHookTrace(213)
            DerivedOrigin = String.Empty
            If (pm_SimpleMode = False AndAlso HeadV > 0) Then
                RecalcMode = True
                InRecalcHookMethod = True
                Dim Status As Integer = DoRecalcHead()
                InRecalcHookMethod = False
                RecalcMode = St
                If (Status <> 0) Then
                    RecalcStatus = Status
                End If
            End If
            If (BodyV > 0) Then
                Dim Status As Integer = RecalcBodyRows()
                If (Status <> 0 AndAlso RecalcStatus = 0) Then
                    RecalcStatus = Status
                End If
            End If
            If (EBodyV > 0) Then
                Dim Status As Integer = RecalcEBodyRows()
                If (Status <> 0 AndAlso RecalcStatus = 0) Then
                    RecalcStatus = Status
                End If
            End If
            If (TailV > 0) Then
                RecalcMode = True
                InRecalcHookMethod = True
                Dim Status As Integer = DoRecalcTail()
                InRecalcHookMethod = False
                RecalcMode = St
                If (Status <> 0 AndAlso RecalcStatus = 0) Then
                    RecalcStatus = Status
                End If
            End If
        Catch ex As Exception
            RecalcMode = St
            HookException(213, ex)
            RecalcStatus = 0
        End Try
        ResetCursorGuard(213)
        Return RecalcStatus
    End Function

    ''' <summary>
    ''' Recalculates the head section once with RecalcMode forced True; an exception is reported and
    ''' gives status 0.
    ''' </summary>
    Friend Function RecalcHeadDriver() As Integer
        Dim Status As Integer

        If (AfterLastReached) Then
            Return 0
        End If

        Dim St As Boolean = RecalcMode
        Try
            ItemHookTrace(203)
            RecalcMode = True
            InRecalcHookMethod = True
            Status = DoRecalcHead()
            InRecalcHookMethod = False
            RecalcMode = St
        Catch ex As Exception
            RecalcMode = St
            HookException(203, ex)
            Status = 0
        End Try
        ResetCursorGuard(203)
        Return Status
    End Function
    ''' <summary>
    ''' Runs DeriveHeadHook only when items are defined and RunOptionLocalPiece is off, with
    ''' InDerivedInit and DerivedByInitVal raised for the duration of the call.
    ''' </summary>
    Friend Sub DerivedHeadDriver(ByVal pm_PxHeadPrames As Integer)
        If (AfterLastReached) Then Return
        If (ItemsDefined) Then                     '明細項目が定義されている
            If (RunOptionLocalPiece) Then Return
            InDerivedInit = True
            Try
                Dim SavePx As Integer = pm_PxHeadPrames
                DerivedByInitVal = True          'statusbar 禁止
                InRecalcHookMethod = True
                ItemHookTrace(203)
                DeriveHeadHook()
                InRecalcHookMethod = False
                DerivedByInitVal = False
                If (pm_PxHeadPrames <> SavePx) Then                     'if Px value amended then error
                    Throw New WorkFrameException("6200,DerivedPx")
                End If
            Catch ex As Exception
                DerivedByInitVal = False
                HookException(203, ex)
            End Try
            ResetCursorGuard(203)
            InDerivedInit = False
        End If
    End Sub
    ''' <summary>
    ''' Guarded wrapper over RecalcBodyRows: an exception from the loop, including a moved De or Qx,
    ''' is reported and gives status 0.
    ''' </summary>
    Friend Function RecalcBdDriver() As Integer
        Dim Status As Integer
        If (AfterLastReached) Then
            Return 0
        End If
        Try
            ItemHookTrace(204)
            Status = RecalcBodyRows()
        Catch ex As Exception
            HookException(204, ex)
            Status = 0
        End Try
        ResetCursorGuard(204)
        Return Status
    End Function
    ''' <summary>
    ''' Unlike RecalcBdDriver, it runs even after AfterLastReached, marks InDirectRecalc, and ends
    ''' with HookExit, so CursorGuard is not reset.
    ''' </summary>
    Friend Function RecalcBdDirect() As Integer
        Dim Status As Integer
        Try
            ItemHookTrace(204)
            InDirectRecalc = True
            Status = RecalcBodyRows()
            InDirectRecalc = False
        Catch ex As Exception
            InDirectRecalc = False
            HookException(204, ex)
            Status = 0
        End Try
        HookExit(204)
        Return Status
    End Function
    ''' <summary>
    ''' Recalculates the row at the current De. The De and Qx checks come after the Try, so a hook
    ''' that moves either one throws out to RecalcBodyRows, whose Finally still restores De.
    ''' </summary>
    Friend Function RecalcBdDeDriver() As Integer
        Dim SaveDe As Integer = De
        Dim c_Qx As Integer = Qx
        Dim Status As Integer
        If (AfterLastReached) Then Return 0

        Dim St As Boolean = RecalcMode
        Try
            ItemHookTrace(205)
            RecalcMode = True
            InRecalcHookMethod = True
            Status = DoRecalcBody()
            InRecalcHookMethod = False
            RecalcMode = St
        Catch ex As Exception
            RecalcMode = St
            HookException(205, ex)
            Status = 0
        End Try
        ResetCursorGuard(205)
        If (De <> SaveDe) Then
            Throw New WorkFrameException("43710,RecalcBdDeDriver")
        End If
        If (Qx <> c_Qx) Then
            Throw New WorkFrameException("43711,RecalcBdDeDriver")
        End If
        Return Status
    End Function

    ''' <summary>
    ''' DerivedBdDriver and DerivedBdDriver2 run the same DeriveBodyHook sequence and differ only in
    ''' the code text of the exception they raise.
    ''' </summary>
    Friend Sub DerivedBdDriver(ByVal pm_PxBdParams As Integer)
        If (AfterLastReached) Then Return
        If (ItemsDefined = False OrElse RunOptionLocalPiece) Then
            Return          'nothing to do
        Else
            InDerivedInit = True
            Try
                Dim SavePx As Integer = pm_PxBdParams
                DerivedByInitVal = True          'statusbar 禁止
                InRecalcHookMethod = True
                ItemHookTrace(205)
                DeriveBodyHook()
                InRecalcHookMethod = False
                DerivedByInitVal = False
                If (pm_PxBdParams <> SavePx) Then
                    Throw New WorkFrameException("6240,DerivedPx")
                End If
            Catch ex As Exception
                DerivedByInitVal = False
                HookException(205, ex)
            End Try
            ResetCursorGuard(205)
            InDerivedInit = False
        End If
    End Sub
    Friend Sub DerivedBdDriver2(ByVal pm_PxBdParams As Integer)
        If (AfterLastReached) Then Return
        If (ItemsDefined = False OrElse RunOptionLocalPiece) Then
            Return          'nothing to do
        Else
            InDerivedInit = True
            Try
                Dim w_SavePx As Integer = pm_PxBdParams
                DerivedByInitVal = True          'statusbar 禁止
                InRecalcHookMethod = True
                ItemHookTrace(205)
                DeriveBodyHook()
                InRecalcHookMethod = False
                DerivedByInitVal = False
                If (pm_PxBdParams <> w_SavePx) Then
                    Throw New WorkFrameException("6220,DerivedPx")
                End If
            Catch ex As Exception
                DerivedByInitVal = False
                HookException(205, ex)
            End Try
            ResetCursorGuard(205)
            InDerivedInit = False
        End If
    End Sub
    ''' <summary>
    ''' Guarded wrapper over RecalcEBodyRows, mirroring RecalcBdDriver for the extra body section.
    ''' </summary>
    Friend Function RecalcEdDriver() As Integer
        Dim Status As Integer
        If (AfterLastReached) Then Return 0
        Try
            ItemHookTrace(206)
            Status = RecalcEBodyRows()
        Catch ex As Exception
            HookException(206, ex)
            Status = 0
        End Try
        ResetCursorGuard(206)
        Return Status
    End Function
    ''' <summary>
    ''' Mirrors RecalcBdDirect for the extra body section: it has no AfterLastReached check and ends
    ''' with HookExit instead of resetting the guard.
    ''' </summary>
    Friend Function RecalcEdDirect() As Integer
        Dim Status As Integer
        Try
            ItemHookTrace(206)
            InDirectRecalc = True
            Status = RecalcEBodyRows()
            InDirectRecalc = False
        Catch ex As Exception
            InDirectRecalc = False
            HookException(206, ex)
            Status = 0
        End Try
        HookExit(206)
        Return Status
    End Function
    ''' <summary>
    ''' Extra body counterpart of RecalcBdDeDriver; it throws to RecalcEBodyRows if the hook leaves
    ''' De or Qx changed.
    ''' </summary>
    Friend Function RecalcEdDeDriver() As Integer
        Dim SaveDe As Integer = De
        Dim c_Qx As Integer = Qx
        Dim Status As Integer

        If (AfterLastReached) Then Return 0

        Dim St As Boolean = RecalcMode
        Try
            ItemHookTrace(207)
            RecalcMode = True
            InRecalcHookMethod = True
            Status = DoRecalcEBody()
            InRecalcHookMethod = False
            RecalcMode = St
        Catch ex As Exception
            RecalcMode = St
            HookException(207, ex)
            Status = 0
        End Try
        ResetCursorGuard(207)
        If (De <> SaveDe) Then
            Throw New WorkFrameException("43720,RecalcEdDeDriver")
        End If
        If (Qx <> c_Qx) Then
            Throw New WorkFrameException("43721,RecalcEdDeDriver")
        End If
        Return Status
    End Function

    ''' <summary>
    ''' DerivedEdDriver and DerivedEdDriver2 both run DeriveEBodyHook under the same flags and
    ''' differ only in their exception code text.
    ''' </summary>
    Friend Sub DerivedEdDriver(ByVal pm_PxEBdParams As Integer)
        If (AfterLastReached) Then Return
        If (ItemsDefined = False OrElse RunOptionLocalPiece) Then
            Return          'nothing to do
        Else
            InDerivedInit = True
            Try
                Dim SavePx As Integer = pm_PxEBdParams
                DerivedByInitVal = True          'statusbar 禁止
                InRecalcHookMethod = True
                ItemHookTrace(207)
                DeriveEBodyHook()
                InRecalcHookMethod = False
                DerivedByInitVal = False
                If (pm_PxEBdParams <> SavePx) Then
                    Throw New WorkFrameException("6250,DerivedPx")
                End If
            Catch ex As Exception
                DerivedByInitVal = False
                HookException(207, ex)
            End Try
            ResetCursorGuard(207)
            InDerivedInit = False
        End If
    End Sub
    Friend Sub DerivedEdDriver2(ByVal pm_PxEDParams As Integer)
        If (AfterLastReached) Then Return
        If (ItemsDefined = False OrElse RunOptionLocalPiece) Then
            Return          'nothing to do
        Else
            InDerivedInit = True
            Try
                Dim w_SavePx As Integer = pm_PxEDParams
                DerivedByInitVal = True          'statusbar 禁止
                InRecalcHookMethod = True
                ItemHookTrace(207)
                DeriveEBodyHook()
                InRecalcHookMethod = False
                DerivedByInitVal = False
                If (pm_PxEDParams <> w_SavePx) Then
                    Throw New WorkFrameException("6230,DerivedPx")
                End If
            Catch ex As Exception
                DerivedByInitVal = False
                HookException(207, ex)
            End Try
            ResetCursorGuard(207)
            InDerivedInit = False
        End If
    End Sub
    ''' <summary>
    ''' Tail counterpart of RecalcHeadDriver, using kind 208 for the trace, the exception report and
    ''' the guard reset.
    ''' </summary>
    Friend Function RecalcTailDriver() As Integer
        Dim Status As Integer
        If (AfterLastReached) Then Return 0

        Dim St As Boolean = RecalcMode
        Try
            ItemHookTrace(208)
            RecalcMode = True
            InRecalcHookMethod = True
            Status = DoRecalcTail()
            InRecalcHookMethod = False
            RecalcMode = St
        Catch ex As Exception
            RecalcMode = St
            HookException(208, ex)
            Status = 0
        End Try
        ResetCursorGuard(208)
        Return Status
    End Function
    ''' <summary>
    ''' Runs DeriveTailHook under the same conditions and flags as the body and extra body derived
    ''' drivers.
    ''' </summary>
    Friend Sub DerivedTailDriver(ByVal pm_PxTailPrames As Integer)
        If (AfterLastReached) Then Return
        If (ItemsDefined = False OrElse RunOptionLocalPiece) Then
            Return          'nothing to do
        Else
            InDerivedInit = True
            Try
                Dim SavePx As Integer = pm_PxTailPrames
                DerivedByInitVal = True          'statusbar 禁止
                InRecalcHookMethod = True
                ItemHookTrace(208)
                DeriveTailHook()
                InRecalcHookMethod = False
                DerivedByInitVal = False
                If (pm_PxTailPrames <> SavePx) Then
                    Throw New WorkFrameException("6210,DerivedPx")
                End If
            Catch ex As Exception
                DerivedByInitVal = False
                HookException(208, ex)
            End Try
            ResetCursorGuard(208)
            InDerivedInit = False
        End If
    End Sub
    ''' <summary>
    ''' An exception thrown inside ErrorHook is reported under kind 215 and the driver then returns
    ''' 0.
    ''' </summary>
    Friend Function ErrorDriver(ByVal ErrCode As Integer, ByVal ex As System.Exception, ByVal pm_Origin As String) As Integer
        Dim RetStatus As Integer = 0
        Try
            ItemHookTrace(215)
            RetStatus = ErrorHook(ErrCode, ex, pm_Origin)
        Catch ex2 As Exception
            HookException(215, ex2)
        End Try
        ResetCursorGuard(215)
        Return RetStatus
    End Function
    ''' <summary>
    ''' ShowErrorSummary is called by the row loops when ErrorC is non-zero, and DefaultKeyAction by
    ''' KeyDriver for options it does not handle itself.
    ''' </summary>
    Friend MustOverride Function ShowErrorSummary(ByVal ps_Origin As String) As Boolean
    Friend MustOverride Sub DefaultKeyAction(ByVal pm_ItmId As Integer, ByVal pm_KeyKind As Short)
    ''' <summary>
    ''' Every caught hook exception in this class arrives here together with the kind number that
    ''' was also passed to the trace.
    ''' </summary>
    Protected MustOverride Sub HookException(ByVal pm_HookKind As Integer, ByVal pm_Exception As Exception)
    Friend MustOverride Sub RunDriver1(ByVal pm_Flag As Boolean)
    Friend MustOverride Sub RunDriver2()
    Friend MustOverride Sub RunDriver3()
    Friend MustOverride Sub RunDriver4()
    Friend MustOverride Sub RunDriver5(ByVal pm_Value As Integer)
    Friend MustOverride Function GetDriverText() As String
    Friend MustOverride Sub RunDriver6()
    Friend MustOverride Function GetDriverText2(ByVal pm_Index1 As Integer, ByVal pm_Index2 As Integer) As String
End Class
