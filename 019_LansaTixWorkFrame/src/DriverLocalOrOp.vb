' Holds a screen's control layout as a head, a repeated body, an outer repeated body and a tail,
' and converts between control indexes (Tx) and item positions (Px) using the current top data
' elements TopDe and TopEDe. Hook calls pass through wrappers that check a marker character,
' bracket the call with tracking calls and send any exception to k1, which builds a report, shows
' the exception dialog and may end the program through nn. Cursor moves go through MoveCursor,
' which consults the optional I8 hook and the input-enabled state before handing the target to
' MoveFocus. CursorNext, CursorPrev, CursorDown, CursorUp and CursorTop walk Tx section by
' section, calling 貶 or 賈 at a displayed edge and checking whether TopDe or TopEDe changed.
' SetCursor and CursorSetDelayed pick among these from a CURSOR_ code, CursorControlMethod and
' CursorDirection, and kz decodes the options integer into the OptBit flags the walks read.
Option Explicit On
Option Strict On

Imports Microsoft.VisualBasic
Imports System
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Threading
Imports System.Windows.Forms
Imports System.Threading

''' <summary>
''' フレーム本体処理を受け持つ DriverLocal クラス、DriverOp クラス、
''' DriverLocalDynamic クラス のベースとなるクラス
''' </summary>
Public MustInherit Class DriverLocalOrOp
    Inherits FormLclCnt

    ''' <summary>
    ''' コントロールポインターの配列です。
    ''' </summary>
    Friend Ctrls() As System.Windows.Controls.Control 'コントロールポインター(生成後不変)

#Region "クラス変数"

    ''' <summary>
    ''' ボディー部先頭コントロール位置(txで管理)
    ''' </summary>
    Public BodyTx As Integer
    '
    ''' <summary>ボディー外部反復部先頭コントロール位置(txで管理)</summary>
    Public EBodyTx As Integer 'ボディー外部反復部先頭コントロール位置(txで管理)
    '
    ''' <summary>テイル部先頭コントロール位置(txで管理)</summary>
    Public TailTx As Integer 'テイル部先頭コントロール位置(txで管理)
    '
    ''' <summary>ヘッド部コントロール数</summary>
    Public HeadN As Integer 'ヘッド部コントロール数
    '
    ''' <summary>テイル部コントロール数</summary>
    Public TailN As Integer 'テイル部コントロール数
    '
    ''' <summary>ボディ部横列数</summary>
    Public BodyN As Integer 'ボディ部横列数
    '
    ''' <summary>ボディー外部反復部横列数</summary>
    Public EBodyN As Integer 'ボディー外部反復部横列数
    '
    ''' <summary>
    ''' コントロール個数
    ''' </summary>
    Public ControlsC As Integer 'コントロール個数
    '
    ''' <summary>現在のボディ部先頭データエレメント番号</summary>
    Public TopDe As Integer = 0 '現在のボディ部先頭データエレメント番号
    '
    ''' <summary>現在のボディ外部反復部先頭データエレメント番号</summary>
    Public TopEDe As Integer = 0 '現在のボディ外部反復部先頭データエレメント番号
    '
    Friend BodyPartialDiv As Integer = 0
    '
    Friend EBodyPartialDiv As Integer = 0
    '
    ''' <summary>部分表示モード中ならば true</summary>
    Public PartialDisplayMode As Boolean = False '部分表示モード中ならば true
    '
    ''' <summary>現在のカーソル位置(txで管理)、無い場合は -1</summary>
    Public Tx As Integer = -1 '現在のカーソル位置(txで管理)、無い場合は -1
    '
    Friend SavedTx As Integer
    '
    ''' <summary>直前に退避したコントロール位置(txで管理)</summary>
    Public ExTx As Integer '直前に退避したコントロール位置(txで管理)
    '
    Friend ReturnTx As Integer
    '
    Friend BodyEndTx As Integer
    '
    Friend EBodyEndTx As Integer

    Protected AppType As String = String.Empty
    ''' <summary>
    ''' NormarizeItemMapHelper passes z3 to z6 through 寥; the wrappers compare DOPL.碎(z3, Qx),
    ''' DOPL.碎(z5, Qx) and DOPL.碎(z6, ...) against marker characters to decide whether a hook runs.
    ''' </summary>
    Protected z3 As String = String.Empty
    Protected z4 As String = String.Empty
    Protected Friend z5 As String = String.Empty
    Protected z6 As String = String.Empty

    ''' <summary>
    ''' True only while dlg.豈 shows the exception dialog in ShowExceptionDialog.
    ''' </summary>
    Public ModalFlag As Boolean

    ''' <summary>
    ''' -1 means no pending request; 譴 resets it to -1 before it calls kc.
    ''' </summary>
    Friend PendingRequest As Integer = -1

    ''' <summary>
    ''' Receives each KInvokeFDL result inside CallFdlLoop, so after the loop it holds the last
    ''' completed answer.
    ''' </summary>
    Friend FdlAnswer As Integer

    ''' <summary>
    ''' Both IsClosing and IsClosed stop k1 from reporting and RequestClose from closing again.
    ''' </summary>
    Friend IsClosing As Boolean = False
    Friend ExtFlag0 As Boolean = False
    Friend IsClosed As Boolean = False
    Friend AuxValue As Integer

    ''' <summary>
    ''' Codes for SetCursor. 0 to 5 name a strategy, 10 to 12 move to ExTx, ReturnTx or PendingTx,
    ''' and -1 and 100 do nothing. Any other code makes SetCursor throw. CURSOR_ExTx is also
    ''' compared with CursorControlMethod in CursorSetDelayed.
    ''' </summary>
    Public Const CURSOR_IncompletePx As Integer = -2
    Friend Const CURSOR_Nothing As Integer = -1
    Public Const CURSOR_CurrentPosition As Integer = 0
    Public Const CURSOR_InitialPosition As Integer = 1
    Friend Const CURSOR_Clear As Integer = 2
    Friend Const CURSOR_SavedPx As Integer = 3
    Public Const CURSOR_Next As Integer = 4
    Public Const CURSOR_Prev As Integer = 5
    Public Const CURSOR_ExTx As Integer = 10
    Friend Const CURSOR_ReturnTx As Integer = 11
    Friend Const CURSOR_PendingTx As Integer = 12
    Friend Const CURSOR_NoOperation As Integer = 100
    '
    ''' <summary>現在既に実行中なら True</summary>
    Protected Executing As Boolean = False '現在既に実行中なら True

    Public Presentation As Presentation

    ''' <summary>
    ''' While True, Fadeout returns before any fade and CallCycleStart skips its opacity and
    ''' visibility changes.
    ''' </summary>
    Protected Friend SilentBatch As Boolean

    Friend Const FLAG_On As Boolean = True
    Friend Const FLAG_Off As Boolean = False

    ''' <summary>
    ''' KSetControlText raises nowKSettingControlText around a qualifying TextBox write. It clears
    ''' textChangedWhileSetting first and reads it afterwards.
    ''' </summary>
    Friend nowKSettingControlText As Boolean = False
    Friend textChangedWhileSetting As Boolean = False

    ''' <summary>
    ''' Filled by kz from one bit each of the options integer. OptBit00 turns off the FindInputPx
    ''' look-ahead in the walks, OptBit04 allows navigation in Mode 3, OptBit11 enables
    ''' IsEnteringBody, OptBit14 drives ExtMode and part of CursorFirstIncomplete, and OptBit28
    ''' enables the direction fallback in CursorSetDelayed.
    ''' </summary>
    Friend OptBit00 As Boolean
    Friend OptBit01 As Boolean
    Friend OptBit02 As Boolean
    Friend OptBit03 As Boolean
    Friend OptBit04 As Boolean
    Friend OptBit05 As Boolean
    Friend OptBit06 As Boolean
    Friend OptBit07 As Boolean
    Friend OptBit08 As Boolean
    Friend OptBit09 As Boolean
    Friend OptBit10 As Boolean
    Friend OptBit11 As Boolean
    Friend OptBit12 As Boolean
    Friend OptBit13 As Boolean
    Friend OptBit14 As Boolean
    Friend OptBit15 As Boolean
    Friend OptBit16 As Boolean
    Friend OptBit17 As Boolean
    Friend OptBit18 As Boolean
    Friend OptBit19 As Boolean
    Friend OptBit20 As Boolean
    Friend OptBit21 As Boolean
    Friend OptBit22 As Boolean
    Friend OptBit23 As Boolean
    Friend OptBit24 As Boolean
    Friend OptBit25 As Boolean
    Friend OptBit26 As Boolean
    Friend OptBit27 As Boolean
    Friend OptBit28 As Boolean
    Friend OptBit30 As Boolean

    ''' <summary>
    ''' UseFadeEffect makes Fadeout lower opacity in steps and CallCycleStart raise it in steps.
    ''' KeepInvisible overrides both: Fadeout does nothing and cycle start sets opacity to 0.
    ''' </summary>
    Friend UseFadeEffect As Boolean = False
    Private KeepInvisible As Boolean = False
    Friend ExtFlagA As Boolean = False
    Friend ExtFlagB As Boolean = True
    Friend ExtFlagC As Boolean = False
    Friend ExtFlagD As Boolean = False
    ''' <summary>
    ''' kz sets ExtMode to 1 when OptBit14 is set and to 0 otherwise.
    ''' </summary>
    Friend ExtMode As Integer
    ''' <summary>
    ''' kz copies 姙 into this on every call.
    ''' </summary>
    Friend BlockModeActive As Boolean
    Friend NcsFlag1 As Boolean = False
    Friend NcsFlag2 As Boolean = False
    Friend NcsFlag3 As Boolean = False
    Friend ExtFlagE As Boolean = True
    Friend ExtFlagF As Boolean = False
    Friend ExtFlagG As Boolean = False
    Friend ExtFlagH As Boolean = True

    ''' <summary>
    ''' IsDeAppendable and IsEDeAppendable return these unless Mode is 3. CursorNext reads them
    ''' directly when MoveCursor leaves Tx unchanged.
    ''' </summary>
    Public DeAppendable As Boolean = True
    Public EDeAppendable As Boolean = True

    ''' <summary>
    ''' CallKm, CallKo and CallKp run their hooks only while HookRequestEnabled is True.
    ''' InKeyTypeHook is True for the duration of CallI6. SkipNextHook makes the next MoveCursor
    ''' skip the I8 hook, and that call clears it.
    ''' </summary>
    Friend HookRequestEnabled As Boolean = False
    Friend InKeyTypeHook As Boolean = False
    Friend SkipNextHook As Boolean

    ''' <summary>
    ''' One of the DIRECTION_ values. CursorSetDelayed uses it to choose the first move to try, then
    ''' restores or flips it.
    ''' </summary>
    Public CursorDirection As Integer = DIRECTION_Next

    Public Const DIRECTION_ByMouse As Integer = 0
    Public Const DIRECTION_Next As Integer = 1
    Public Const DIRECTION_Prev As Integer = 2
    Public Const DIRECTION_Down As Integer = 3
    Public Const DIRECTION_Up As Integer = 4

    ''' <summary>
    ''' CURSOR_Outside and CURSOR_Auto share 10000. AutoCursorTx starts at the same value, and
    ''' CursorInitial and the Mode 3 checks pass it to FocusOut. CURSOR_Undefined equals
    ''' CURSOR_Nothing.
    ''' </summary>
    Friend Const CURSOR_Outside As Integer = 10000
    Friend Const CURSOR_Undefined As Integer = -1
    Friend Const CURSOR_Auto As Integer = 10000

    ''' <summary>
    ''' FocusOut resets this to -1 for a -1 request made while the dummy text box has focus, outside
    ''' Mode 3.
    ''' </summary>
    Public ActivatedCursorPosition As Integer = -1

    Friend AuxCursor As Integer
    '
    ''' <summary>実行中のカーソル制御メソッド番号</summary>
    Friend CursorControlMethod As Integer = 0 '実行中のカーソル制御メソッド番号
    '
    Friend InVerticalMove As Boolean
    '
    ''' <summary>カーソル順連続実行なら True</summary>
    Friend SequentialRun As Boolean = False '遅延セット・カーソル順連続実行なら True
    '
    ''' <summary>カーソルセット指示</summary>
    Public CursorSet As Boolean = False 'カーソルセット指示
    '
    ''' <summary>
    ''' 自動切替中のカーソル位置です。
    ''' </summary>
    Friend AutoCursorTx As Integer = 10000

    ''' <summary>
    ''' Target for SetCursor(CURSOR_PendingTx), which moves there and then resets this to -1.
    ''' </summary>
    Friend PendingTx As Integer = -1

    ''' <summary>
    ''' furiganaString プロパティを実現する変数宣言です。
    ''' </summary>
    Protected furiganaString As String = String.Empty

#End Region

    ''' <summary>
    ''' Derived drivers supply closing, the ka, kc and ke calls, the input-enabled test and the real
    ''' focus changes. MoveCursor calls MoveFocus for an actual move, and FocusOut always ends in
    ''' FocusAway.
    ''' </summary>
    Friend MustOverride Sub DoClose(ByVal e As System.ComponentModel.CancelEventArgs, ByVal pa_Force As Boolean)

    Protected MustOverride Function KInvokeF() As Integer

    Protected MustOverride Function ka(ByVal pa_KeyChar As Char, ByVal pa_Shift As Short) As Boolean

    Protected MustOverride Function kc(ByVal pa_RequestID As String) As Boolean

    Protected MustOverride Sub ke()

    Friend MustOverride Function IsInputEnabled(ByVal pa_Tx As Integer) As Boolean

    Friend MustOverride Sub MoveFocus(ByVal pa_Tx As Integer)

    Friend MustOverride Function GetDummyTextBox() As System.Windows.Controls.TextBox

    Friend MustOverride Sub FocusAway(ByVal pa_Tx As Integer)

    ''' <summary>
    ''' Passes the base form and the WPF window through to FormLclCnt.
    ''' </summary>
    Protected Sub New(ByVal pa_BaseForm As FormBase, ByVal pa_Window As System.Windows.Window)
        MyBase.New(pa_BaseForm, pa_Window)
    End Sub

    ''' <summary>
    ''' Replaces each of z3 to z6 with its 寥 result, so later DOPL.碎 lookups see the normalized
    ''' strings.
    ''' </summary>
    Protected Overrides Sub NormarizeItemMapHelper()
        z3 = 寥(z3)
        z4 = 寥(z4)
        z5 = 寥(z5)
        z6 = 寥(z6)
    End Sub

#Region "コード系入力後のカーソル制御にて用いられる下請けメソッド"

    ''' <summary>
    ''' True only when a control has the cursor (Tx at least 0), Px is valid and the ItemBase from
    ''' nb(Px) has StatusC 1.
    ''' </summary>
    Public Function IsCurrentItemIncomplete() As Boolean
        瓲("IsCurrentItemIncomplete")
        Return (Tx >= 0 AndAlso Px >= 0 AndAlso nb(Px).StatusC = 1)
    End Function

    ''' <summary>
    ''' Form for an explicit pair. Only pa_Tx is range-checked here, so pa_Px must already be a
    ''' valid index for nb.
    ''' </summary>
    Friend Function IsCurrentItemIncomplete(ByVal pa_Tx As Integer, _
                                            ByVal pa_Px As Integer) As Boolean
        Return (pa_Tx >= 0 _
         AndAlso nb(pa_Px).StatusC = 1)
    End Function

#End Region

#Region "サイレントバッチ"

    ''' <summary>
    ''' サイレントバッチフラグへのアクセサです。
    ''' </summary>
    ''' <returns>サイレントバッチフラグの値</returns>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Public Function IsSilentBatch() As Boolean
        Return SilentBatch
    End Function

    ''' <summary>
    ''' サイレントバッチフラグへのアクセサです。
    ''' </summary>
    ''' <param name="pm_Flag">サイレントバッチフラグの値</param>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Public Sub SetSilentBatch(ByVal pm_Flag As Boolean)
        ' Changes the behaviour of Fadeout and CallCycleStart, which skip their window effects
        ' while the flag is True.
        SilentBatch = pm_Flag
    End Sub
#End Region

#Region "その他スクラッチテストに追加"

    ''' <summary>
    ''' カスタムメッセージボックス呼び出し要求です。
    ''' </summary>
    Protected Overridable Function KCallCustomMessageBox(ByVal owner As System.Windows.Forms.IWin32Window, _
                                                         ByVal strText As String, _
                                                         ByVal buttons As MsgBoxStyle, _
                                                         ByVal title As String, _
                                                         ByVal defaultResult As Object) As MsgBoxResult
        ' The first 谺 overload calls this and passes its answer back to the caller. An override
        ' can show its own box.
        Dim intReturn As MsgBoxResult = MsgBoxResult.Ok

        '' デフォルトではカスタムメッセージボックスは使わないので、常に OK が返されるようになっている。

        Return intReturn
    End Function

    ''' <summary>
    ''' カスタムメッセージボックス呼び出し要求です。
    ''' </summary>
    Protected Overridable Function KCallCustomMessageBox(ByVal win As Window, _
                                                                        ByVal strText As String, _
                                                                        ByVal buttons As MessageBoxButton, _
                                                                        ByVal img As MessageBoxImage, _
                                                                        ByVal defaultResult As MessageBoxResult, _
                                                                        ByVal options As System.Windows.MessageBoxOptions, _
                                                                        ByVal helpFilePath As String, _
                                                                        ByVal defaultResponse As Object) _
                         As MessageBoxResult
        ' The second 谺 overload calls this after splitting a MsgBoxStyle into button, image,
        ' option and default-result values.
        Dim intReturn As MessageBoxResult = MessageBoxResult.OK

        '' デフォルトではカスタムメッセージボックスは使わないので、常に OK が返されるようになっている。

        Return intReturn
    End Function
#End Region

#Region "実行文法要素に対応するフックメソッドの呼び出し"

    ''' <summary>
    ''' 判断行のフックメソッド呼び出しを担当するメソッドです。
    ''' </summary>
    Protected Overridable Function KInvokeFDL() As Integer
        ' Reentrancy guard: Executing is True while KInvokeF runs, so a nested KInvokeFDL returns
        ' 0 without a second call. Finally clears the flag even when KInvokeF throws.
        Dim Answer As Integer = 0
        If Not Executing Then
            Executing = True
            Try
                Answer = KInvokeF()
            Finally
                Executing = False
            End Try
        End If
        Return Answer
    End Function

    ''' <summary>
    ''' カーソル順連続実行の開始時点で呼ばれます。
    ''' </summary>
    Protected Overridable Sub G3(ByVal e As System.Windows.Input.KeyEventArgs)

    End Sub

    ''' <summary>
    ''' 各サイクルの開始時点で呼ばれます。
    ''' </summary>
    Protected Overridable Function G4() As Boolean
        ' The default lets the cycle continue; CallCycleStart stores the result in WorkBool.
        Return True
    End Function

    ''' <summary>
    ''' キータイプされた時点で呼ばれます。
    ''' </summary>
    Protected Overridable Sub I6(ByVal pa_Tx As Integer, ByVal pa_KeyChar As Char)

    End Sub

    Protected Overridable Sub I7(ByVal e As System.Windows.Input.KeyEventArgs)

    End Sub

    ''' <summary>
    ''' 画面全体対象の Next フックメソッドの呼び出しの前に呼ばれます。
    ''' </summary>
    Protected Overridable Function I8(ByVal pa_ExTx As Integer) As Integer
        ' -1 tells MoveCursor to keep the requested target, -2 keeps the cursor where it is, and
        ' any other value becomes the new target.
        Return -1
    End Function

    ''' <summary>
    ''' 各リクエストの終了時点で呼ばれます。
    ''' </summary>
    Protected Overridable Function I9() As Boolean
        ' Called from CallCycleStart only when DOPL.碎(zb, 0) is 'L'; the result goes to WorkBool.
        Return True
    End Function

    ''' <summary>
    ''' 親画面未処理なら True 
    ''' </summary>
    Protected Overridable Function IA() As Boolean
        ' CallIa calls this only when the z3 marker at Qx is 's' and returns False otherwise.
        Return False
    End Function

    ''' <summary>
    ''' 一連のカーソル順連続実行の終了時点にて呼ばれます。
    ''' </summary>
    Protected Overridable Sub JL(ByVal e As System.Windows.Input.KeyEventArgs)

    End Sub

    ''' <summary>
    ''' 項目定義の補正のための O に対応するフックメソッド呼び出しメソッドです。
    ''' </summary>
    Protected Overridable Function KH() As Boolean
        Return True
    End Function

    Protected Overridable Sub KJ()
    End Sub

    Protected Overridable Sub KM(ByVal pa_RequestItemID As String)
    End Sub

    Protected Overridable Sub KO(ByVal pa_sender As Object)
    End Sub

    Protected Overridable Function KP(ByVal pa_keytype As Integer, ByVal pa_modifier As Integer) As Boolean
        ' The default reports the key as not handled. CallKp also returns False when hooks are
        ' disabled or the override throws.
        Return False
    End Function


    ''' <summary>
    ''' 設定メソッドの呼び出しメソッドです。
    ''' </summary>
    Protected Overridable Function T1(ByVal pa_Ans As Boolean) As Boolean
        Return False
    End Function

    Protected Overridable Function H6(ByVal org As Object) As Object
        ' No matching screen-level Local hook. It beeps, shows a debug message through 谺 when
        ' DebugConfig is set, then always throws WorkFrameException, so the call never returns a
        ' value.
        Beep()
        If DebugConfig Then
            谺(myForm, DOPL.膵() & "画面対応の invokeLocal の呼び出しに対応する Local フックメソッドが見つかりません。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
        End If
        Throw New WorkFrameException("｢Local フックメソッドが見つかりません (invokeLocal)｣")
    End Function

    ''' <summary>
    ''' 画面全体対象の Change フックメソッドの呼び出しの前に呼ばれます。
    ''' </summary>
    Protected Overridable Function I3(ByVal pa_Tx As Integer, ByVal pa_Value As Object) As Boolean
        ' CallI3 calls this with CheckCode and 嫂 while 畴 is True. True lets processing continue,
        ' and True is also the fallback when it throws.
        Return True
    End Function

    ''' <summary>
    ''' 項目選択完了時に呼ばれます。
    ''' </summary>
    Protected Overridable Function I4() As Boolean
        Return True
    End Function

    Protected Overridable Function I5() As Boolean
        ' CallI5 stores this in WorkBool and uses False when the override throws.
        Return False
    End Function

    ''' <summary>
    ''' カスタムダイアログからの戻り時のフックメソッド呼び出し
    ''' </summary>
    Protected Overridable Sub ZU(ByVal pa_Tx As Integer, ByVal pa_Ans As Object)
    End Sub

    ''' <summary>
    ''' エスケープ・コントロール投入要求時に呼ばれます。
    ''' </summary>
    Protected Overridable Function IJ() As Object
        ' Nothing means no escape control. CallIj also returns Nothing when the override throws.
        Dim Answer As Object = Nothing
        Return Answer
    End Function

    Protected Overridable Function G1(ByVal pa_Arg As Integer) As Boolean
        Return True
    End Function

    Protected Overridable Function G2() As Boolean
        Return True
    End Function

    Protected Overridable Function G5() As Boolean
        Return True
    End Function

    Protected Overridable Function G6() As Boolean
        Return True
    End Function

    Protected Overridable Function G7() As Boolean
        Return True
    End Function

    Protected Overridable Function G8() As Boolean
        Return True
    End Function

    Protected Overridable Function G9() As Boolean
        ' Unlike most defaults this returns False. This matches CallG9, which also leaves WorkBool
        ' False when its marker is not 'L'.
        Return False
    End Function

    Protected Overridable Function GA() As Boolean
        Return True
    End Function

    Protected Overridable Function GD() As Boolean
        ' With False, the Do While in CallFdlLoop ends before any KInvokeFDL call. An override
        ' returning True repeats the decision call until it returns False.
        Return False
    End Function

    Protected Overridable Function HI() As Boolean
        Return True
    End Function

    Protected Overridable Function HQ() As Boolean
        Return True
    End Function

    Protected Overridable Function GE() As Integer
        Return -1
    End Function

    Protected Overridable Function H7() As Boolean
        Return True
    End Function

    Protected Overridable Function JH() As Boolean
        Return True
    End Function

    Protected Friend Overridable Function JD(ByVal org As Object) As Object
        ' Item-level counterpart of H6: the debug message names the item through getRI(Qx), and
        ' the method always ends by throwing WorkFrameException.
        Beep()
        If DebugConfig Then
            谺(myForm, DOPL.膵() & "項目 '" & getRI(Qx).RepItemName & "' に関する invokeLocal の呼び出しに対応する Local フックメソッドが見つかりません。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
        End If
        Throw New WorkFrameException("｢Local フックメソッドが見つかりません (invokeLocal)｣")
    End Function

#End Region

    ''' <summary>
    ''' Default bodies that do nothing or return 0 or Nothing, for derived drivers to override.
    ''' </summary>
    Friend Overridable Sub k9(ByVal pa_end As Short, ByVal pa_TV As Boolean)

    End Sub

    Friend Overridable Sub ma(ByVal pa_arg1 As Short)

    End Sub

    Friend Overridable Sub mb(ByVal pa_arg1 As Short)

    End Sub

    Friend Overridable Sub md(ByVal pa_size_t As Short)

    End Sub

    Friend Overridable Function [me](ByVal pa_arg1 As Short, ByVal pa_num_t As Short, _
                                    ByVal pa_str As String) As Integer
        Return 0
    End Function

    Friend Overridable Sub mf(ByVal pa_arg1 As Short, ByVal pa_bool As Boolean)

    End Sub

    Friend Overridable Sub mg(ByVal pa_screen_boolean As Boolean, ByVal pa_screen_archive_boolean As Boolean)

    End Sub

    Friend Overridable Function mh(ByVal pa_c_ptr As Byte, ByVal pa_short As Short, _
                    ByVal pa_boolean As Boolean, ByVal pa_num_t As Short, ByVal pa_int As Integer) As Integer
        Return 0
    End Function

    Friend Overridable Function mi(ByVal pa_c_ptr As Byte, ByVal pa_short As Short, _
                                    ByVal pa_boolean As Boolean) As Integer
        Return 0
    End Function

    Friend Overridable Function mk(ByVal pa_V_ptr As Short, ByVal pa_arg1 As Short, _
                                    ByVal pa_arg2 As Object) As Object
        Return Nothing
    End Function

    Friend Overridable Function ml(ByVal pa_show_toolbar As Boolean, ByVal pa_show_methodbar As Boolean) As Integer
        Return 0
    End Function

    Friend Overridable Function mm() As Integer
        Return 0
    End Function

    Friend Overridable Function mn() As Integer
        Return 0
    End Function

    Friend Overridable Function mo(ByVal pa_Arg1 As Integer, ByVal pa_Arg2 As Integer) As Integer
        Return 0
    End Function

    Friend Overridable Function mp() As Integer
        Return 0
    End Function

    ''' <summary>
    ''' Writes the text through DOPL.諚. For a TextBox that FormPlatform.巫 accepts, it first clears
    ''' textChangedWhileSetting and raises nowKSettingControlText around the write.
    ''' </summary>
    Friend Sub KSetControlText(ByVal c As System.Windows.Controls.Control, ByVal newText As String)
        Dim tbb As Boolean = False
        If TypeOf c Is System.Windows.Controls.TextBox AndAlso FormPlatform.巫(c) Then
            tbb = True
            textChangedWhileSetting = False
            nowKSettingControlText = True
        End If
        DOPL.諚(c, newText)
        ' The flag is lowered here only when a text change was recorded during the write.
        ' Otherwise nowKSettingControlText is still True on return.
        If tbb AndAlso textChangedWhileSetting Then
            nowKSettingControlText = False
        End If
    End Sub

    Friend Sub KSetControlText(ByVal pa_Tx As Integer, ByVal newText As String)
        ' Indexes Ctrls directly, so pa_Tx must lie in 0 to ControlsC - 1.
        KSetControlText(Ctrls(pa_Tx), newText)
    End Sub

#Region "バインディング実現のための機能[追加]"

    ''' <summary>
    ''' Tx から先頭行基準の Px へ変換します。
    ''' </summary>
    Friend Function KGetBasePxFromTx(ByVal pa_Tx As Integer) As Integer
        ' Maps a Tx to the Px of the first data element of its section and ignores TopDe. Body
        ' columns come after BodyPx, outer-body columns after BodyPx + BodyV, and the tail after
        ' BodyPx + BodyV + EBodyV. Example: BodyTx 3, BodyN 4, BodyPx 3, Tx 9 gives n = 6 and Px 3
        ' + 2 = 5. A Tx at or past ControlsC gives -1.
        If pa_Tx < BodyTx Then
            Return pa_Tx
        ElseIf pa_Tx < EBodyTx Then
            Dim n As Integer = pa_Tx - BodyTx
            Return BodyPx + n Mod BodyN
        ElseIf pa_Tx < TailTx Then
            Dim n As Integer = pa_Tx - EBodyTx
            Return BodyPx + BodyV + n Mod EBodyN
        ElseIf pa_Tx < ControlsC Then
            Return BodyPx + BodyV + EBodyV + pa_Tx - TailTx
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Tx から Px へ変換します。
    ''' </summary>
    ''' <param name="pa_Tx">変換対象の Tx</param>
    ''' <returns>変換結果</returns>
    Friend Function KGetPxFromTx(ByVal pa_Tx As Integer) As Integer
        ' The bounds are checked first: a Tx outside 0 to ControlsC - 1 throws instead of
        ' returning -1.
        If pa_Tx < 0 OrElse pa_Tx >= ControlsC Then
            Throw New WorkFrameException("81210,GetPxFromTx")
        End If
        If pa_Tx < BodyTx Then
            Return pa_Tx
        ElseIf pa_Tx < EBodyTx Then
            Dim n As Integer = pa_Tx - BodyTx
            ' Display row n \ BodyN plus TopDe gives the data element, each BodyV items wide, and
            ' n Mod BodyN gives the column. Example: BodyTx 3, BodyN 4, BodyV 5, BodyPx 3, TopDe
            ' 2, Tx 9: n = 6, element 1 + 2 = 3, 3 * 5 + 2 = 17, Px 20.
            Return BodyPx + (n \ BodyN + TopDe) * BodyV + n Mod BodyN
        ElseIf pa_Tx < TailTx Then
            Dim n As Integer = pa_Tx - EBodyTx
            ' Same arithmetic for the outer repeated part, using EBodyPx, EBodyV, EBodyN and
            ' TopEDe.
            Return EBodyPx + (n \ EBodyN + TopEDe) * EBodyV + n Mod EBodyN
        Else
            Dim i As Integer = pa_Tx - TailTx + TailPx
            ' A tail Tx whose Px would reach PrpC throws instead of returning a position past the
            ' item count.
            If i >= PrpC Then
                Throw New WorkFrameException("81211,GetPxFromTx")
            Else
                Return i
            End If
        End If
    End Function

    ''' <summary>
    ''' Px から Tx へ変換します。
    ''' </summary>
    ''' <param name="pa_Px">変換対象の Px</param>
    ''' <returns>変換結果(不明な場合は -1)</returns>
    Friend Overrides Function 贄(ByVal pa_Px As Integer) As Integer
        ' Inverse of KGetPxFromTx. It returns -1 for a Px without a control, such as a body item
        ' beyond the first BodyN of its element or one in an element scrolled out of view. Example
        ' with the values above: Px 20 gives po_Px 17, 17 Mod 5 = 2 < 4, element 3 - TopDe 2 = 1,
        ' Tx 3 + 2 + 1 * 4 = 9.
        If pa_Px < BodyPx Then
            ' In the head, only positions below BodyTx have controls; a head Px at or past BodyTx
            ' falls through to -1.
            If pa_Px < BodyTx Then
                Return pa_Px
            End If
        ElseIf pa_Px < EBodyPx Then
            Dim po_Px As Integer = pa_Px - BodyPx
            ' Items past the first BodyN of a data element have no grid control, so they fall
            ' through to -1.
            If po_Px Mod BodyV < BodyN Then
                Dim DE As Integer = (po_Px \ BodyV) - TopDe
                ' DE counts displayed rows from the top; a value below 0 or past MaxDsp is off
                ' screen.
                If DE >= 0 AndAlso DE <= MaxDsp Then
                    Return BodyTx + (po_Px Mod BodyV) + DE * BodyN
                End If
            End If
        ElseIf pa_Px < TailPx Then
            Dim eo_Px As Integer = pa_Px - EBodyPx
            If eo_Px Mod EBodyV < EBodyN Then
                Dim DE As Integer = (eo_Px \ EBodyV) - TopEDe
                If DE >= 0 AndAlso DE <= MaxEDsp Then
                    Return EBodyTx + (eo_Px Mod EBodyV) + DE * EBodyN
                End If
            End If
        Else
            Dim fo_Px As Integer = pa_Px - TailPx + TailTx
            ' A tail Px maps by its offset from TailPx. A result at or past ControlsC returns -1.
            If fo_Px < ControlsC Then
                Return fo_Px
            End If
        End If
        Return -1
    End Function

#End Region

#Region "例外処理"

    Protected Overrides Sub k1(ByVal pa_HookNo As Integer, ByVal pa_Ex As System.Exception)
        ' The report is built only while the form is open; once IsClosing or IsClosed is set,
        ' exceptions that reach here are dropped without a dialog.
        If Not IsClosing AndAlso Not IsClosed Then
            Dim msg As String = String.Empty
            If RunOptionLocalPiece Then
                msg = "ローカル側の"
            End If
            ' The hook number picks the wording: ComLib.舅 for screen-level hooks, ComLib.舊 for
            ' item-level hooks (naming the item at Px when Px is valid) and ComLib.與 for
            ' multi-item work. Other numbers get only the optional local prefix.
            If ComLib.舅(pa_HookNo) Then
                msg = msg & "画面対応のフックメソッド ｢" & MainForm & " の " & ComLib.舍(pa_HookNo) & "｣ の中で次の例外が発生しました。"
            ElseIf ComLib.舊(pa_HookNo) Then
                If Px >= 0 Then
                    msg = msg & "項目対応のフックメソッド ｢" & MainForm & " の " & getRI(GetQxFromPx(Px)).RepItemName & " の " & ComLib.舍(pa_HookNo) & "｣ の中で次の例外が発生しました。"
                Else
                    msg = msg & "項目対応のフックメソッド ｢" & ComLib.舍(pa_HookNo) & "｣ の中で次の例外が発生しました。"
                End If
            ElseIf ComLib.與(pa_HookNo) Then
                msg = msg & "複数の項目に関係する処理 " & ComLib.舍(pa_HookNo) & " の中で次の例外が発生しました。"
            End If
            ' Two DOPL.肄 separators go between the heading, the exception message and the DOPL.睚
            ' text.
            msg = msg & DOPL.肄 & DOPL.肄 & pa_Ex.Message
            msg = msg & DOPL.肄 & DOPL.肄 & DOPL.睚(pa_Ex)
            ShowExceptionDialog(pa_Ex, msg)
        End If
    End Sub

    ''' <summary>
    ''' Fills dialog a with the report and decides whether to end the program. 獎 is asked first, and
    ''' the dialog is shown only when 獎 returns 0.
    ''' </summary>
    Private Sub ShowExceptionDialog(ByVal pa_Ex As System.Exception, ByVal pa_Message As String)
        Dim dlg As a = New a(CType(Me, FormBase))
        ' For two specific main form files (compared case-insensitively) with matching titles
        ' (compared case-sensitively), the continue button is disabled and the path always ends
        ' the program.
        If MainFormFile.ToUpper().Equals("FR_SUMMARY.VB") OrElse MainFormFile.ToUpper().Equals("FR_FUNCKEYDEF.VB") Then
            If MyTitle.StartsWith("MANDALA.net") OrElse MyTitle.Equals("ｅｅｅ.net") OrElse MyTitle.StartsWith("各画面のファンクションキー") Then
                DOPL.諍(dlg.ContButton, False)
                KSetControlText(dlg.EscButton, "停止(_Q)")
                DOPL.諫(dlg, "")
                If RunOptionLocalPiece Then
                    KSetControlText(dlg.MainLabel, "ローカル側で異常状態が発生しました。調査のためにご連絡をお願いいたします。")
                Else
                    KSetControlText(dlg.MainLabel, "異常状態が発生しました。調査のためにご連絡をお願いいたします。")
                End If
                KSetControlText(dlg.TextArea, pa_Message)
                If 獎(2, pa_Ex, pa_Message) = 0 Then
                    ' If 獎 returns anything but 0, the dialog is not shown, but disposal, the
                    ' local-piece call and nn still run.
                    ModalFlag = True
                    dlg.豈(myForm)
                    ModalFlag = False
                End If
                dlg.猩()
                dlg = Nothing
                If RunOptionLocalPiece Then
                    baseFB.md(4500)
                End If
                nn()
                ' Reached only if nn returns. The throw keeps the caller of the failing hook from
                ' carrying on.
                Throw New WorkFrameException("AvoidJavaWarning")
            End If
        End If
        DOPL.諫(dlg, "例外発生 - " & MyTitle)
        If RunOptionLocalPiece Then
            KSetControlText(dlg.MainLabel, "処置のされていない例外がローカル側で発生しました。")
        Else
            KSetControlText(dlg.MainLabel, "処置のされていない例外が発生しました。")
        End If
        KSetControlText(dlg.TextArea, pa_Message)
        Dim doExit As Boolean = False
        ' 獎(4, ...) picks the outcome. 0 shows the dialog and takes dlg.猾 as the exit decision,
        ' and 1 continues without showing it. 2 and any other value end the program without
        ' showing it.
        Select Case 獎(4, pa_Ex, pa_Message)
            Case 0
                ModalFlag = True
                dlg.豈(myForm)
                ModalFlag = False
                doExit = dlg.猾
            Case 1
                doExit = False
            Case 2
                doExit = True
            Case Else
                doExit = True
        End Select
        dlg.猩()
        dlg = Nothing
        ' Exit path: RequestClose closes the form with CloseCode 12, the local piece gets
        ' baseFB.md(4500), then nn runs.
        If doExit Then
            RequestClose()
            If RunOptionLocalPiece Then
                baseFB.md(4500)
            End If
            nn()
        End If
    End Sub

    ''' <summary>
    ''' Calls ke inside the 209 tracking pair. If ke throws, the catch never leaves its loop: it
    ''' shows the failure and a request to stop the program by hand, waits three seconds and
    ''' repeats. Errors from the message box itself go to DOPL.睹, so the loop keeps running.
    ''' </summary>
    Protected Friend Sub nn()
        Try
            瓱(209)
            ke()
        Catch ex As Exception
            Dim msg As String = ex.Message & DOPL.肄 & DOPL.睚(ex)
            msg = msg & DOPL.肄 & "このプログラムを AE_Exit によって停止させようとしましたが､ 停止させることができません。"
            msg = msg & DOPL.肄 & "タスクマネージャなどを用いて､ 手動でプログラムを停止させてください。"
            Do
                Try
                    CType(Me, FormBase).MessageBoxShow(myWin32Window, msg, "異常状態 - " & MyTitle, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand)
                    Thread.Sleep(3000)
                Catch ex2 As Exception
                    DOPL.睹(ex2.ToString())
                End Try
            Loop
        End Try
        瓣(209)
    End Sub

#End Region

    Public Sub Fadeout()
        ' KeepInvisible skips everything, and so does a False UseFadeEffect. Otherwise DOPL.瞑 runs
        ' 2001 times, opacity steps through 0.90, 0.75, 0.60, 0.45, 0.30 and 0.15, then it is set
        ' to 0 and DOPL.瞑 runs 11 more times.
        If KeepInvisible Then Return

        If UseFadeEffect Then
            If SilentBatch Then Return
            Dim i As Integer = 0
            For i = 0 To 2000
                DOPL.瞑()
            Next
            For n As Integer = 90 To 15 Step -15
                myForm.Opacity = CType(n, Double) / 100.0R
            Next
            myForm.Opacity = 0.0R
            For i = 0 To 10
                DOPL.瞑()
            Next
        End If
    End Sub

    Friend Sub RequestClose()
        ' Once closing has begun, repeated calls do nothing. CloseCode 12 is set before DoClose is
        ' called with no event args and pa_Force True.
        If Not IsClosing AndAlso Not IsClosed Then
            CloseCode = 12
            DoClose(Nothing, True)
        End If
    End Sub

    Friend Overrides Sub 趺()
        ' Equals is case-sensitive, so only the exact lowercase value turns on the three Ncs
        ' flags; nothing here clears them.
        If RunOptionSpecSubID.Equals("ncs") Then
            NcsFlag1 = True
            NcsFlag2 = True
            NcsFlag3 = True
        End If
    End Sub

    Protected Overrides Sub kz(ByVal pa_Arg1 As Integer, ByVal pa_Options As Integer, ByVal pa_Arg3 As Integer, ByVal pa_Arg4 As Integer)
        MyBase.kz(pa_Arg1, pa_Options, pa_Arg3, pa_Arg4)
        ' After the base call, pa_Options is read from its lowest bit: each step takes Mod 2 as
        ' the flag and then halves the value. Example: 5 (binary 101) sets OptBit00 and OptBit02
        ' and clears every other OptBit. Bit 29 sets no OptBit, and bit 30 goes to OptBit30.
        OptBit00 = (pa_Options Mod 2 = 1)
        pa_Options \= 2
        OptBit01 = (pa_Options Mod 2 = 1)
        pa_Options \= 2
        OptBit02 = (pa_Options Mod 2 = 1)
        pa_Options \= 2
        OptBit03 = (pa_Options Mod 2 = 1)
        pa_Options \= 2
        OptBit04 = (pa_Options Mod 2 = 1)
        pa_Options \= 2
        OptBit05 = (pa_Options Mod 2 = 1)
        pa_Options \= 2
        OptBit06 = (pa_Options Mod 2 = 1)
        pa_Options \= 2
        OptBit07 = (pa_Options Mod 2 = 1)
        pa_Options \= 2
        OptBit08 = (pa_Options Mod 2 = 1)
        pa_Options \= 2
        OptBit09 = (pa_Options Mod 2 = 1)
        pa_Options \= 2
        OptBit10 = (pa_Options Mod 2 = 1)
        pa_Options \= 2
        OptBit11 = (pa_Options Mod 2 = 1)
        pa_Options \= 2
        OptBit12 = (pa_Options Mod 2 = 1)
        pa_Options \= 2
        OptBit13 = (pa_Options Mod 2 = 1)
        pa_Options \= 2
        OptBit14 = (pa_Options Mod 2 = 1)
        pa_Options \= 2
        OptBit15 = (pa_Options Mod 2 = 1)
        pa_Options \= 2
        OptBit16 = (pa_Options Mod 2 = 1)
        pa_Options \= 2
        OptBit17 = (pa_Options Mod 2 = 1)
        pa_Options \= 2
        OptBit18 = (pa_Options Mod 2 = 1)
        pa_Options \= 2
        OptBit19 = (pa_Options Mod 2 = 1)
        pa_Options \= 2
        OptBit20 = (pa_Options Mod 2 = 1)
        pa_Options \= 2
        OptBit21 = (pa_Options Mod 2 = 1)
        pa_Options \= 2
        OptBit22 = (pa_Options Mod 2 = 1)
        pa_Options \= 2
        OptBit23 = (pa_Options Mod 2 = 1)
        pa_Options \= 2
        OptBit24 = (pa_Options Mod 2 = 1)
        pa_Options \= 2
        OptBit25 = (pa_Options Mod 2 = 1)
        pa_Options \= 2
        OptBit26 = (pa_Options Mod 2 = 1)
        pa_Options \= 2
        OptBit27 = (pa_Options Mod 2 = 1)
        pa_Options \= 2
        OptBit28 = (pa_Options Mod 2 = 1)
        pa_Options \= 2
        婬 = (pa_Options Mod 2 = 1)
        婬 = False
        pa_Options \= 2
        OptBit30 = (pa_Options Mod 2 = 1)
        ' BlockModeActive mirrors 姙, and ExtMode mirrors OptBit14 as 1 or 0. Both are recomputed
        ' on every kz call.
        If 姙 Then
            BlockModeActive = True
        Else
            BlockModeActive = False
        End If
        If OptBit14 Then
            ExtMode = 1
        Else
            ExtMode = 0
        End If
    End Sub

    Friend Function IsDeAppendable() As Boolean
        ' Mode 3 forbids appending whatever DeAppendable holds; IsEDeAppendable below follows the
        ' same rule.
        If Mode = 3 Then
            Return False
        Else
            Return DeAppendable
        End If
    End Function

    Friend Function IsEDeAppendable() As Boolean
        If Mode = 3 Then
            Return False
        Else
            Return EDeAppendable
        End If
    End Function

    Friend Function GetDeCompensation() As Integer
        ' Returns 1 when body rows exist and either ActiveDe is at least 0 or appending is off.
        ' CanEnter and the cursor walks subtract it from LastDe. Example: LastDe 5 with
        ' compensation 1 lets elements up to 4 take the cursor; with 0, element 5 is reachable
        ' too.
        If BodyN > 0 AndAlso (ActiveDe >= 0 OrElse Not IsDeAppendable()) Then
            Return 1
        End If
        Return 0
    End Function

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Public Function GetEDeCompensation() As Integer
        ' Same rule for the outer repeated part, using ActiveEDe and IsEDeAppendable.
        If EBodyN > 0 AndAlso (ActiveEDe >= 0 OrElse Not IsEDeAppendable()) Then
            Return 1
        End If
        Return 0
    End Function

#Region "フックメソッドの呼び出し"

    ''' <summary>
    ''' Wrapper pattern used below: the hook runs only when DOPL.碎(za, n) is 'L' and is bracketed by
    ''' nz(id) and 瓠(id), with errors sent to k1 under the same id. WorkBool gets the hook result, a
    ''' fallback on error, or True when the marker is not 'L'. Here marker 46 and id 147 wrap
    ''' jg(pa_Flag) with fallback False.
    ''' </summary>
    Friend Overrides Sub 讀(ByVal pa_Flag As Boolean)
        If DOPL.碎(za, 46) = "L"c Then
            Try
                nz(147)
                WorkBool = jg(pa_Flag)
            Catch ex As Exception
                k1(147, ex)
                WorkBool = False
            End Try
            瓠(147)
        Else
            WorkBool = True
        End If
    End Sub

    Friend Sub CallHi()
        ' Marker 47 and id 148 wrap HI, with fallback False.
        If DOPL.碎(za, 47) = "L"c Then
            Try
                nz(148)
                WorkBool = HI()
            Catch ex As Exception
                k1(148, ex)
                WorkBool = False
            End Try
            瓠(148)
        Else
            WorkBool = True
        End If
    End Sub

    Friend Sub CallHq()
        ' Marker 48 and id 149 wrap HQ, with fallback False.
        If DOPL.碎(za, 48) = "L"c Then
            Try
                nz(149)
                WorkBool = HQ()
            Catch ex As Exception
                k1(149, ex)
                WorkBool = False
            End Try
            瓠(149)
        Else
            WorkBool = True
        End If
    End Sub

    Friend Overrides Sub 讌()
        ' Marker 43 and id 144 wrap gb, with fallback False.
        If DOPL.碎(za, 43) = "L"c Then
            Try
                nz(144)
                WorkBool = gb()
            Catch ex As Exception
                k1(144, ex)
                WorkBool = False
            End Try
            瓠(144)
        Else
            WorkBool = True
        End If
    End Sub

    Friend Function CallKa(ByVal pa_KeyChar As Char, ByVal pa_Shift As Short) As Boolean
        ' ka runs without a marker check inside the 210 pair. An exception is reported and the key
        ' counts as not handled (False).
        Dim ans As Boolean
        Try
            瓱(210)
            ans = ka(pa_KeyChar, pa_Shift)
        Catch ex As Exception
            k1(210, ex)
            ans = False
        End Try
        瓠(210)
        Return ans
    End Function

    Friend Overrides Function 谺(ByVal pa_Owner As System.Windows.Forms.IWin32Window, ByVal pa_Text As String, ByVal pa_Style As MsgBoxStyle, ByVal pa_Title As String, ByVal pa_Default As Object) As MsgBoxResult
        ' Routes the WinForms-style call to KCallCustomMessageBox. On an exception it reports
        ' through k1, answers Ok and clears 畸.
        Dim ans As MsgBoxResult
        Try
            瓱(211)
            ans = KCallCustomMessageBox(pa_Owner, pa_Text, pa_Style, pa_Title, pa_Default)
        Catch ex As Exception
            k1(211, ex)
            ans = MsgBoxResult.Ok
            畸 = False
        End Try
        瓠(211)
        Return ans
    End Function

    Friend Overrides Function 谺(ByVal pa_Window As System.Windows.Window, ByVal pa_Text As String, ByVal pa_Style As MsgBoxStyle, ByVal pa_Title As String, ByVal pa_Default As Object) As MessageBoxResult
        Dim ans As MessageBoxResult
        Try
            瓱(211)
            ' MsgBoxStyle packs several fields. The low three bits (mask 7) give the button set,
            ' mask 240 the icon, mask 1073739776 the option flags and mask 1792 the default-button
            ' field. Values 0, 256 and 512 in that field pick the first, second or third button.
            Dim buttons As MessageBoxButton = CType(CInt(pa_Style) And 7, MessageBoxButton)
            Dim image As MessageBoxImage = CType(CInt(pa_Style) And 240, MessageBoxImage)
            Dim options As System.Windows.MessageBoxOptions = CType(CInt(pa_Style) And 1073739776, System.Windows.MessageBoxOptions)
            Dim defaultButton As Integer = CInt(pa_Style) And 1792
            Dim defaultResult As MessageBoxResult = MessageBoxResult.None
            ' The default button becomes a MessageBoxResult for the chosen set. Example: YesNo
            ' with 256 gives No. Sets not listed, such as OK alone, and field values outside the
            ' listed ones keep MessageBoxResult.None.
            Select Case buttons
                Case MessageBoxButton.OKCancel
                    Select Case defaultButton
                        Case 0
                            defaultResult = MessageBoxResult.OK
                        Case 256
                            defaultResult = MessageBoxResult.Cancel
                    End Select
                Case MessageBoxButton.YesNo
                    Select Case defaultButton
                        Case 0
                            defaultResult = MessageBoxResult.Yes
                        Case 256
                            defaultResult = MessageBoxResult.No
                    End Select
                Case MessageBoxButton.YesNoCancel
                    Select Case defaultButton
                        Case 0
                            defaultResult = MessageBoxResult.Yes
                        Case 256
                            defaultResult = MessageBoxResult.No
                        Case 512
                            defaultResult = MessageBoxResult.Cancel
                    End Select
            End Select
            ans = KCallCustomMessageBox(pa_Window, pa_Text, buttons, image, defaultResult, options, pa_Title, pa_Default)
        Catch ex As Exception
            k1(211, ex)
            ans = MessageBoxResult.OK
            畸 = False
        End Try
        瓠(211)
        Return ans
    End Function

    Friend Overrides Function 譴(ByVal pa_RequestID As String) As Boolean
        ' PendingRequest is cleared before kc runs, so an earlier request does not outlast this
        ' call.
        PendingRequest = -1
        Dim ans As Boolean
        Try
            瓱(212)
            ans = kc(pa_RequestID)
        Catch ex As Exception
            k1(212, ex)
            ans = False
        End Try
        瓠(212)
        Return ans
    End Function

    Friend Sub CallG5()
        ' Wrapper variant that copies 瓮 into 瓩 first and closes with 瓧(id) instead of 瓠. Marker 34
        ' and id 135 wrap G5.
        If DOPL.碎(za, 34) = "L"c Then
            瓩 = 瓮
            Try
                nz(135)
                WorkBool = G5()
            Catch ex As Exception
                k1(135, ex)
                WorkBool = False
            End Try
            瓧(135)
        Else
            WorkBool = True
        End If
    End Sub

    Friend Sub CallG6()
        ' Marker 33 and id 134 wrap G6, shaped like CallG5.
        If DOPL.碎(za, 33) = "L"c Then
            瓩 = 瓮
            Try
                nz(134)
                WorkBool = G6()
            Catch ex As Exception
                k1(134, ex)
                WorkBool = False
            End Try
            瓧(134)
        Else
            WorkBool = True
        End If
    End Sub

    Friend Sub CallG9()
        ' When the marker is not 'L', WorkBool is False here, unlike the other gated wrappers,
        ' which set True.
        If DOPL.碎(za, 25) = "L"c Then
            瓩 = 瓮
            Try
                nz(126)
                WorkBool = G9()
            Catch ex As Exception
                k1(126, ex)
                WorkBool = False
            End Try
            瓧(126)
        Else
            WorkBool = False
        End If
    End Sub

    Friend Sub CallDerive()
        ' Runs iu with 疇 raised: iu(3) when 娥 or 竒 is set, otherwise iu(2). Px is saved first. If
        ' the derivation moved Px, the WorkFrameException thrown here is caught by the same
        ' handler and reported through k1 under id 202.
        Try
            瓱(202)
            Dim savedPx As Integer = Px
            疇 = True
            If 娥 OrElse 竒 Then
                iu(3)
            Else
                iu(2)
            End If
            疇 = False
            If Px <> savedPx Then
                Throw New WorkFrameException("6150,DerivedPx")
            End If
        Catch ex As Exception
            k1(202, ex)
        End Try
        瓠(202)
    End Sub

    Friend Overrides Sub 踈()
        ' Initial-value form: DerivedByInitVal is True during iu(3). A changed Px is reported in
        ' the same way with its own code.
        Try
            瓱(202)
            Dim savedPx As Integer = Px
            DerivedByInitVal = True
            疇 = True
            iu(3)
            疇 = False
            DerivedByInitVal = False
            If Px <> savedPx Then
                Throw New WorkFrameException("6160,DerivedPx")
            End If
        Catch ex As Exception
            k1(202, ex)
        End Try
        瓠(202)
    End Sub

    Friend Sub CallKm(ByVal pa_RequestItemID As String)
        ' Runs only with HookRequestEnabled. The ID goes through ComLib.蓚 to 瓰, and KM gets it
        ' upper-cased. A Nothing ID fails inside the Try and, like any other error, is reported
        ' under id 109.
        If HookRequestEnabled Then
            Try
                瓰(ComLib.蓚(pa_RequestItemID))
                KM(pa_RequestItemID.ToUpper())
            Catch ex As Exception
                k1(109, ex)
            End Try
        End If
    End Sub

    Friend Sub CallKo(ByVal pa_sender As Object)
        ' The menu and function-key hooks share id 109 and pass fixed labels to 瓰.
        If HookRequestEnabled Then
            Try
                瓰("Some*MenuItem")
                KO(pa_sender)
            Catch ex As Exception
                k1(109, ex)
            End Try
        End If
    End Sub

    Friend Function CallKp(ByVal pa_keytype As Integer, ByVal pa_modifier As Integer) As Boolean
        ' Returns False when hooks are disabled or KP throws, so a key is treated as handled only
        ' when KP says so.
        Dim ans As Boolean = False
        If HookRequestEnabled Then
            Try
                瓰("Some*FuncKey")
                ans = KP(pa_keytype, pa_modifier)
            Catch ex As Exception
                k1(109, ex)
            End Try
        End If
        Return ans
    End Function

    Friend Overrides Sub 讓(ByVal pa_Arg As Integer)
        ' it(pa_Arg) runs under id 17. An exception leaves WorkBool True, so processing continues.
        Try
            瓱(17)
            WorkBool = it(pa_Arg)
        Catch ex As Exception
            k1(17, ex)
            WorkBool = True
        End Try
    End Sub

    Friend Sub CallI5()
        ' I5 runs under id 20, and an exception gives WorkBool False.
        Try
            瓱(20)
            WorkBool = I5()
        Catch ex As Exception
            k1(20, ex)
            WorkBool = False
        End Try
    End Sub

    ''' <summary>
    ''' Returns its answer directly instead of through WorkBool. An exception from gg yields True.
    ''' </summary>
    Friend Function CallGg() As Boolean
        瓩 = 瓮
        Dim ans As Boolean
        Try
            nz(106)
            ans = gg()
        Catch ex As Exception
            k1(106, ex)
            ans = True
        End Try
        瓧(106)
        Return ans
    End Function

    ''' <summary>
    ''' 瓮 is saved before IJ runs. If the hook left 瓮 unchanged the call closes with 瓠(6), otherwise
    ''' with 瓧(6). An exception returns Nothing.
    ''' </summary>
    Friend Function CallIj() As Object
        瓩 = 瓮
        Dim ans As Object
        Dim savedPos As Integer = 瓮
        Try
            瓱(6)
            ans = IJ()
        Catch ex As Exception
            k1(6, ex)
            ans = Nothing
        End Try
        If savedPos = 瓮 Then
            瓠(6)
        Else
            瓧(6)
        End If
        Return ans
    End Function

    Friend Overrides Sub 讒()
        ' Marker 31 and id 132 wrap gk. Both the error fallback and the unmarked case give True.
        If DOPL.碎(za, 31) = "L"c Then
            Try
                nz(132)
                WorkBool = gk()
            Catch ex As Exception
                k1(132, ex)
                WorkBool = True
            End Try
            瓠(132)
        Else
            WorkBool = True
        End If
    End Sub

    Friend Sub CallI6(ByVal pa_Tx As Integer, ByVal pa_KeyChar As Char)
        ' InKeyTypeHook is True for the whole call, even when the z5 marker at Qx is not 'F' and
        ' I6 is skipped.
        InKeyTypeHook = True
        If DOPL.碎(z5, Qx) = "F"c Then
            瓩 = 瓮
            Try
                瓱(22)
                ' A negative pa_Tx is shifted by 65536 before I6 sees it: -1 becomes 65535 and
                ' -65536 becomes 0.
                If pa_Tx < 0 Then
                    pa_Tx = pa_Tx + 65536
                End If
                I6(pa_Tx, pa_KeyChar)
            Catch ex As Exception
                k1(22, ex)
            End Try
            瓧(22)
        End If
        InKeyTypeHook = False
    End Sub

    ''' <summary>
    ''' I7 always runs first under id 21. G3 then runs under id 133 only when marker 32 is 'L';
    ''' otherwise WorkBool is set True.
    ''' </summary>
    Friend Sub CallI7(ByVal e As System.Windows.Input.KeyEventArgs)
        瓩 = 瓮
        Try
            瓱(21)
            I7(e)
        Catch ex As Exception
            k1(21, ex)
        End Try
        瓧(21)
        If DOPL.碎(za, 32) = "L"c Then
            瓩 = 瓮
            Try
                nz(133)
                G3(e)
            Catch ex As Exception
                k1(133, ex)
            End Try
            瓧(133)
        Else
            WorkBool = True
        End If
    End Sub

    ''' <summary>
    ''' An exception yields -2, which MoveCursor treats as keeping the cursor where it is.
    ''' </summary>
    Friend Function CallI8(ByVal pa_ExTx As Integer) As Integer
        瓩 = 瓮
        Dim ans As Integer
        Try
            瓱(15)
            ans = I8(pa_ExTx)
        Catch ex As Exception
            k1(15, ex)
            ans = -2
        End Try
        瓧(15)
        Return ans
    End Function

    Friend Sub CallCycleStart()
        ' Order: OnCycleStart, then G4 (wrapped when marker 0 is 'L', called directly otherwise),
        ' then the window is shown unless SilentBatch is set, then I9 when DOPL.碎(zb, 0) is 'L'.
        OnCycleStart()
        If DOPL.碎(za, 0) = "L"c Then
            瓩 = 瓮
            Try
                nz(101)
                WorkBool = G4()
            Catch ex As Exception
                k1(101, ex)
                WorkBool = True
            End Try
            瓧(101)
        Else
            WorkBool = G4()
        End If
        If Not SilentBatch Then
            If KeepInvisible Then
                myForm.Opacity = 0.0R
            ElseIf UseFadeEffect Then
                ' The fade-in steps opacity through 0.10, 0.25, 0.40, 0.55, 0.70 and 0.85, then
                ' stops at 0.99 instead of 1.
                For n As Integer = 10 To 99 Step 15
                    myForm.Opacity = n / 100.0R
                Next
                myForm.Opacity = 0.99
            Else
                myForm.Opacity = 1.0R
            End If
            myForm.Visibility = Visibility.Visible
            ' A failure in the DOPL.恠 call is logged through DOPL.睹 and does not stop the cycle
            ' start.
            Try
                DOPL.恠(DOPL.窖(myForm))
            Catch ex As Exception
                DOPL.睹(ex.ToString())
            End Try
        End If
        If DOPL.碎(zb, 0) = "L"c Then
            瓩 = 瓮
            Try
                瓱(1)
                WorkBool = I9()
            Catch ex As Exception
                k1(1, ex)
                WorkBool = True
            End Try
            瓧(1)
        End If
    End Sub

    Friend Overrides Function 讖() As String
        ' ix runs under id 4. An exception returns Nothing, so callers must accept Nothing.
        Dim ans As String
        Try
            瓱(4)
            ans = ix()
        Catch ex As Exception
            k1(4, ex)
            ans = Nothing
        End Try
        瓠(4)
        Return ans
    End Function

    Friend Overrides Sub 讙()
        ' j2 runs under id 7; an exception is reported and then ignored.
        Try
            瓱(7)
            j2()
        Catch ex As Exception
            k1(7, ex)
        End Try
        瓠(7)
    End Sub

    Friend Function NeedsTextAdjust(ByVal pa_TextBox As System.Windows.Controls.TextBox, ByVal pa_Item As ItemBase) As Boolean
        ' Always False, so CallI3 never reaches AdjustText.
        Return False
    End Function

    Friend Sub CallI3()
        ' Reads Ctrls(Tx) and nb(Px) without range checks, so Tx and Px must be valid when this is
        ' called.
        Dim ctl As System.Windows.Controls.Control = Ctrls(Tx)
        If TypeOf ctl Is System.Windows.Controls.TextBox Then
            Dim tb As System.Windows.Controls.TextBox = CType(ctl, System.Windows.Controls.TextBox)
            Dim item As ItemBase = nb(Px)
            If CheckCode = 0 AndAlso NeedsTextAdjust(tb, item) Then
                AdjustText(item, tb)
            End If
        End If
        ' The Change hook runs only when the zw marker at Qx is 'R'. 畴 is True while I3 runs.
        If DOPL.碎(zw, Qx) = "R"c Then
            Try
                瓱(39)
                畴 = True
                WorkBool = I3(CheckCode, 嫂)
                畴 = False
            Catch ex As Exception
                k1(39, ex)
                WorkBool = True
            End Try
        End If
    End Sub

    Friend Overrides Function 讚(ByVal pa_Arg1 As Integer, ByVal pa_Arg2 As Integer) As String
        ' Passes pa_Arg2 to iz under id 16. An exception returns Nothing.
        Dim ans As String
        Try
            瓱(16)
            ans = iz(pa_Arg2)
        Catch ex As Exception
            k1(16, ex)
            ans = Nothing
        End Try
        瓠(16)
        Return ans
    End Function

    ''' <summary>
    ''' j3 runs under id 5, bracketed by 瓩 = 瓮 and 瓧(5). An exception is reported and then ignored.
    ''' </summary>
    Friend Overrides Sub 讎()
        瓩 = 瓮
        Try
            瓱(5)
            j3()
        Catch ex As Exception
            k1(5, ex)
        End Try
        瓧(5)
    End Sub

    Friend Function CallIa() As Boolean
        ' Returns False unless the z3 marker at Qx is 's' and IA answers True. An exception also
        ' gives False.
        Dim ans As Boolean = False
        Dim mark As Char = DOPL.碎(z3, Qx)
        If mark = "s"c Then
            Try
                瓱(3)
                ans = IA()
            Catch ex As Exception
                k1(3, ex)
                ans = False
            End Try
            瓠(3)
        End If
        Return ans
    End Function

    ''' <summary>
    ''' The whole loop sits in one Try: an exception from GD or KInvokeFDL ends the loop, is
    ''' reported under id 122 and leaves FdlAnswer at the last completed result.
    ''' </summary>
    Friend Sub CallFdlLoop()
        瓩 = 瓮
        Try
            nz(122)
            Do While GD()
                FdlAnswer = KInvokeFDL()
            Loop
        Catch ex As Exception
            k1(122, ex)
        End Try
        瓧(122)
    End Sub

#End Region

#Region "カーソル制御"

    Public Sub SetCursor(ByVal pm_Cursor As Integer)
        ' When 姙 is set and DOPL.竊(myForm) is False, cursor requests are ignored. The same guard
        ' opens the other SetCursor overload and CursorInitial.
        If 姙 AndAlso Not DOPL.竊(myForm) Then
            Return
        End If
        Select Case pm_Cursor
            Case CURSOR_IncompletePx
                ' Incomplete-item request with 孕 at -1: 孑 decides. A Px before the body or in the
                ' tail falls back to CursorCurrent. A Px in the body or outer body passes its
                ' element, for example (20 - 3) \ 5 = 3 with BodyPx 3 and BodyV 5, to 貶 or 賈 with
                ' True.
                If 孕 = -1 Then
                    If 孑 < 0 OrElse 孑 < BodyPx Then
                        CursorCurrent()
                    ElseIf 孑 < EBodyPx Then
                        貶((孑 - BodyPx) \ BodyV, True)
                    ElseIf 孑 < TailPx Then
                        賈((孑 - EBodyPx) \ EBodyV, True)
                    Else
                        CursorCurrent()
                    End If
                Else
                    Dim typeA As Short = nb(孕).TypeA
                    ' Items of TypeA 82, 114 or 75 do not receive the cursor; the cursor steps
                    ' backward from Tx instead.
                    If typeA = 82 OrElse typeA = 114 Then
                        CursorDirection = DIRECTION_Prev
                        WorkBool = CursorPrev(Tx)
                    ElseIf typeA = 75 Then
                        CursorDirection = DIRECTION_Prev
                        WorkBool = CursorPrev(Tx)
                    Else
                        ' Otherwise the item's Tx is used. If its element is not displayed, 貶 or 賈
                        ' gets the element and 贄 is asked again. With no body or outer body to
                        ' try, it throws.
                        Dim wkTx As Integer = 贄(孕)
                        If wkTx >= 0 Then
                            MoveCursor(wkTx)
                        ElseIf BodyN > 0 AndAlso 孕 < EBodyPx Then
                            貶((孕 - BodyPx) \ BodyV, False)
                            MoveCursor(贄(孕))
                        ElseIf EBodyN > 0 AndAlso 孕 >= EBodyPx Then
                            賈((孕 - EBodyPx) \ EBodyV, False)
                            MoveCursor(贄(孕))
                        Else
                            Throw New WorkFrameException("95810,SetCursor")
                        End If
                    End If
                End If
            Case CURSOR_CurrentPosition
                ' Current-position request: no Px or no Tx clears focus, TypeA 82 or 114 steps
                ' backward, and anything else goes to CursorCurrent.
                If Px < 0 Then
                    FocusOut(-1)
                Else
                    Dim item As ItemBase = nb(Px)
                    If Tx < 0 Then
                        FocusOut(-1)
                    ElseIf item.TypeA = 82 OrElse item.TypeA = 114 Then
                        CursorDirection = DIRECTION_Prev
                        WorkBool = CursorPrev(Tx)
                    Else
                        CursorCurrent()
                    End If
                End If
            Case CURSOR_InitialPosition
                CursorInitial()
            Case CURSOR_Clear
                FocusOut(-1)
            Case CURSOR_Next
                CursorNext(Tx)
            Case CURSOR_Prev
                CursorPrev(Tx)
            Case CURSOR_ExTx
                MoveCursor(ExTx)
            Case CURSOR_ReturnTx
                MoveCursor(ReturnTx)
            Case CURSOR_PendingTx
                ' PendingTx is used once: it is reset after the move.
                MoveCursor(PendingTx)
                PendingTx = -1
            Case CURSOR_SavedPx
                ' 瓮 holds a Px that 贄 converts to a Tx, and it is reset to -1 after use. An
                ' off-screen Px gives -1, which MoveCursor treats as out of range unless its hook
                ' redirects it.
                If 瓮 <> -1 Then
                    MoveCursor(贄(瓮))
                    瓮 = -1
                End If
            ' -1 and 100 are accepted and do nothing; unknown codes throw.
            Case CURSOR_Nothing, CURSOR_NoOperation
            Case Else
                Throw New WorkFrameException("95820,SetCursor")
        End Select
    End Sub

    ''' <summary>
    ''' Accepts only CURSOR_Next and CURSOR_Prev and returns whether the move succeeded; any other
    ''' code throws. Under the 姙 guard it returns False without moving.
    ''' </summary>
    Public Function SetCursor(ByVal pm_Cursor As Integer, ByVal pm_Tx As Integer) As Boolean
        If 姙 AndAlso Not DOPL.竊(myForm) Then
            Return False
        End If
        Select Case pm_Cursor
            Case CURSOR_Next
                Return CursorNext(pm_Tx)
            Case CURSOR_Prev
                Return CursorPrev(pm_Tx)
            Case Else
                Throw New WorkFrameException("95830,SetCursor")
        End Select
    End Function

    ''' <summary>
    ''' Resets the direction to Next and ends any sequential run before placing the cursor.
    ''' </summary>
    Private Sub CursorInitial()
        If 姙 AndAlso Not DOPL.竊(myForm) Then
            Return
        End If
        CursorDirection = DIRECTION_Next
        SequentialRun = False
        ' Mode 3 without OptBit04 allows no cursor, so focus is cleared.
        If Not OptBit04 AndAlso Mode = 3 Then
            FocusOut(-1)
        ElseIf Tx < 0 Then
            ' With no cursor, CursorNext(-1) is tried only when focus is on the dummy text box,
            ' compared through DOPL.祟. No focus, or focus elsewhere, gives FocusOut(10000).
            If DOPL.禧(myForm) Is Nothing Then
                FocusOut(10000)
            ElseIf DOPL.祟(DOPL.禧(myForm)) <> DOPL.祟(GetDummyTextBox()) Then
                FocusOut(10000)
            Else
                WorkBool = CursorNext(-1)
            End If
        ElseIf Not CursorFirstIncomplete() Then
            ' With a cursor, the first incomplete item is sought, and FocusOut(10000) runs when
            ' none qualifies.
            FocusOut(10000)
        End If
    End Sub

    ''' <summary>
    ''' Places the cursor on the first item that still needs input. When 姙 is set, it first calls 貶
    ''' or 賈 to bring the first StatusC 2 element into view, then scans every control in Tx order.
    ''' </summary>
    Friend Function CursorFirstIncomplete() As Boolean
        Dim wkPx As Integer
        ' 1000 marks that no StatusC 2 body element was found.
        Dim firstDe As Integer = 1000
        If 姙 AndAlso BodyN > 0 Then
            ' When 姙 is set, the first body item with StatusC 2 within LastDe elements sets
            ' firstDe. 貶 is called when that element is past MaxDspC or above TopDe.
            For wkPx = BodyPx To BodyPx + BodyV * LastDe - 1
                If nb(wkPx).StatusC = 2 Then
                    firstDe = (wkPx - BodyPx) \ BodyV
                    If firstDe > MaxDspC Then
                        貶(firstDe, False)
                    ElseIf firstDe < TopDe Then
                        貶(firstDe, False)
                    End If
                    Exit For
                End If
            Next
        End If
        ' Outer-body pass. With OptBit14, an element at or after firstDe stops the search, and
        ' otherwise the element goes to 貶. Without OptBit14, 賈 is used when the element is past
        ' MaxEDspC or above TopEDe.
        If 姙 AndAlso EBodyN > 0 Then
            For wkPx = EBodyPx To EBodyPx + EBodyV * LastEDe - 1
                If nb(wkPx).StatusC = 2 Then
                    Dim eDe As Integer = (wkPx - EBodyPx) \ EBodyV
                    If OptBit14 Then
                        If eDe >= firstDe Then
                            Exit For
                        End If
                        If eDe > MaxEDspC OrElse firstDe <> 1000 Then
                            貶(eDe, False)
                        ElseIf eDe < TopDe Then
                            貶(eDe, False)
                        End If
                    ElseIf eDe > MaxEDspC Then
                        賈(eDe, False)
                    ElseIf eDe < TopEDe Then
                        賈(eDe, False)
                    End If
                    Exit For
                End If
            Next
        End If
        Dim foundFirst As Boolean = False
        Dim candidate As Integer = -1
        ' Main pass. Only items with StatusC 2 to 5, TypeA 67, 73, 75 or 86, and both 咆 and 咐 True
        ' count. The first with StatusC 2 is taken at once; otherwise the first counted control is
        ' kept as a fallback.
        For wkTx As Integer = 0 To ControlsC - 1
            wkPx = KGetPxFromTx(wkTx)
            Dim item As ItemBase = nb(wkPx)
            ' With 姙 set and DOPL.礪(夾) equal to '1', items outside ActiveBlockNo are skipped.
            If 姙 AndAlso DOPL.礪(夾) = "1"c AndAlso item.啾 <> ActiveBlockNo Then
                Continue For
            End If
            If item.StatusC >= 2 AndAlso item.StatusC <= 5 Then
                Select Case item.TypeA
                    Case 67, 73, 75, 86
                    Case Else
                        Continue For
                End Select
                If item.咆() AndAlso item.咐() Then
                    If 姙 AndAlso DOPL.礪(夾) = "1"c Then
                        If item.StatusC < 1 OrElse item.StatusC >= 6 Then
                            If item.StatusC <> item.嗚 Then
                                Throw New WorkFrameException("55,StatusF")
                            End If
                        End If
                        ' In that mode, StatusC 2 with 嗚 other than 2 wins at once. The first
                        ' StatusC 2 with 嗚 equal to 2 replaces any earlier fallback, and later
                        ' items cannot replace it.
                        If item.StatusC = 2 AndAlso item.嗚 <> 2 Then
                            MoveCursor(wkTx)
                            Return True
                        End If
                        If Not foundFirst AndAlso item.StatusC = 2 AndAlso item.嗚 = 2 Then
                            foundFirst = True
                            candidate = wkTx
                        ElseIf Not foundFirst AndAlso candidate = -1 Then
                            candidate = wkTx
                        End If
                    Else
                        If item.StatusC = 2 Then
                            MoveCursor(wkTx)
                            Return True
                        End If
                        If candidate = -1 Then
                            candidate = wkTx
                        End If
                    End If
                End If
            End If
        Next
        ' Returns False only when no control qualified at all.
        If candidate >= 0 Then
            MoveCursor(candidate)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' While CursorSet is True nothing happens. A valid, enabled Tx is refocused through
    ''' FocusOut(Tx); otherwise the initial-position logic runs.
    ''' </summary>
    Private Sub CursorCurrent()
        If CursorSet Then
        ElseIf Tx >= 0 AndAlso Tx < ControlsC AndAlso IsInputEnabled(Tx) Then
            FocusOut(Tx)
        Else
            CursorInitial()
        End If
    End Sub

    ''' <summary>
    ''' Has no effect while CursorSet is True. Otherwise FocusAway(pa_Tx) always runs, after
    ''' ActivatedCursorPosition is reset for a -1 request made while the dummy text box has focus
    ''' outside Mode 3.
    ''' </summary>
    Friend Sub FocusOut(ByVal pa_Tx As Integer)
        If Not CursorSet Then
            If DOPL.禧(myForm) IsNot Nothing Then
                If DOPL.祟(DOPL.禧(myForm)) = DOPL.祟(GetDummyTextBox()) AndAlso pa_Tx = -1 Then
                    If Mode <> 3 Then
                        ActivatedCursorPosition = -1
                    End If
                End If
            End If
            FocusAway(pa_Tx)
        End If
    End Sub

    ''' <summary>
    ''' Refuses a body or outer-body Tx whose element (display row plus TopDe or TopEDe) exceeds
    ''' LastDe minus the compensation. Example: BodyTx 3, BodyN 4, TopDe 2, LastDe 4, compensation
    ''' 1: Tx 11 is row 2, element 4 &gt; 3, so it is refused.
    ''' </summary>
    Friend Function CanEnter(ByVal pa_TypeA As Integer, ByVal pa_Tx As Integer) As Boolean
        If pa_Tx < BodyTx Then
        ElseIf pa_Tx < EBodyTx Then
            Dim wkDe As Integer = (pa_Tx - BodyTx) \ BodyN
            Dim comp As Integer = GetDeCompensation()
            If wkDe + TopDe > LastDe - comp Then
                Return False
            End If
        ElseIf pa_Tx < TailTx Then
            Dim wkDe As Integer = (pa_Tx - EBodyTx) \ EBodyN
            Dim comp As Integer = GetEDeCompensation()
            If wkDe + TopEDe > LastEDe - comp Then
                Return False
            End If
        End If
        ' -2 passes once the section checks are done, before the type and enabled tests.
        If pa_Tx = -2 Then
            Return True
        End If
        ' TypeA 79, 82 and 114 never take the cursor; every other type, 75 included, depends on
        ' IsInputEnabled.
        If pa_TypeA = 79 OrElse pa_TypeA = 82 OrElse pa_TypeA = 114 Then
            Return False
        End If
        If pa_TypeA = 75 Then
            If IsInputEnabled(pa_Tx) Then
                Return True
            Else
                Return False
            End If
        ElseIf IsInputEnabled(pa_Tx) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Looks ahead for any item that 咢 accepts. It first scans the head and repeated parts with the
    ''' given step, then the tail one item at a time. TypeA 82 and 114 are skipped, and TypeA 75
    ''' depends on IsInputEnabled of the starting control pa_Tx.
    ''' </summary>
    Private Function HasEnterable(ByVal pa_Tx As Integer, ByVal pa_Step As Integer) As Boolean
        Dim wkPx As Integer
        ' -1 starts from the first item; otherwise the scan starts one step past the Px of pa_Tx.
        If pa_Tx = -1 Then
            pa_Tx = 0
            wkPx = 0
        Else
            wkPx = KGetPxFromTx(pa_Tx) + pa_Step
        End If
        Do While wkPx < TailPx
            Dim item As ItemBase = nb(wkPx)
            If item.咢() Then
                If item.TypeA = 82 OrElse item.TypeA = 114 Then
                ElseIf item.TypeA = 75 Then
                    If IsInputEnabled(pa_Tx) Then
                        Return True
                    End If
                Else
                    Return True
                End If
            End If
            wkPx += pa_Step
        Loop
        ' The tail scan starts at TailPx, or just after pa_Tx when that is already in the tail. A
        ' TypeA 75 tail item settles the answer either way.
        If pa_Tx < TailTx Then
            wkPx = TailPx
        Else
            wkPx = KGetPxFromTx(pa_Tx) + 1
        End If
        Do While wkPx < PrpC
            Dim tailItem As ItemBase = nb(wkPx)
            If tailItem.咢() Then
                If tailItem.TypeA = 82 OrElse tailItem.TypeA = 114 Then
                ElseIf tailItem.TypeA = 75 Then
                    If IsInputEnabled(pa_Tx) Then
                        Return True
                    End If
                    Return False
                Else
                    Return True
                End If
            End If
            wkPx += 1
        Loop
        Return False
    End Function

    ''' <summary>
    ''' Returns the Px of the next item that could take input. It filters types like HasEnterable
    ''' and adds a block check when 姙 is set. Forward, it returns PrpC when nothing is found;
    ''' backward, it returns -1. The walks compare the result with BodyPx, EBodyPx or TailPx to see
    ''' whether the next input lies past the current section.
    ''' </summary>
    Private Function FindInputPx(ByVal pa_Tx As Integer, ByVal pa_Step As Integer) As Integer
        Dim wkPx As Integer
        If pa_Step >= 0 Then
            If pa_Tx < ControlsC Then
                If pa_Tx < 0 Then
                    wkPx = 0
                Else
                    wkPx = KGetPxFromTx(pa_Tx) + pa_Step
                End If
                Do While wkPx < PrpC
                    Dim item As ItemBase = nb(wkPx)
                    If item.TypeA = 79 OrElse item.TypeA = 82 OrElse item.TypeA = 114 Then
                    ElseIf item.TypeA = 75 Then
                        If IsInputEnabled(pa_Tx) Then
                            Return wkPx
                        End If
                    ElseIf item.咢() Then
                        If 姙 Then
                            If item.啾 = ActiveBlockNo Then
                                Return wkPx
                            End If
                        Else
                            Return wkPx
                        End If
                    End If
                    wkPx += pa_Step
                    ' A zero step checks only the starting Px and then stops.
                    If pa_Step = 0 Then
                        Exit Do
                    End If
                Loop
            End If
            Return PrpC
        Else
            If pa_Tx >= 0 Then
                If pa_Tx < ControlsC Then
                    wkPx = KGetPxFromTx(pa_Tx) + pa_Step
                Else
                    ' A Tx at or past ControlsC starts the backward scan at the last item.
                    wkPx = PrpC - 1
                End If
                Do While wkPx >= 0
                    Dim item As ItemBase = nb(wkPx)
                    If item.TypeA = 79 OrElse item.TypeA = 82 OrElse item.TypeA = 114 Then
                    ElseIf item.TypeA = 75 Then
                        If IsInputEnabled(pa_Tx) Then
                            Return wkPx
                        End If
                    ElseIf item.咢() Then
                        If 姙 Then
                            If item.啾 = ActiveBlockNo Then
                                Return wkPx
                            End If
                        Else
                            Return wkPx
                        End If
                    End If
                    wkPx += pa_Step
                Loop
            End If
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Resolves the final target and asks MoveFocus to move there, returning Tx as it stands
    ''' afterwards. It returns -1 when it only cleared or refreshed focus.
    ''' </summary>
    Friend Function MoveCursor(ByVal pa_Tx As Integer) As Integer
        Dim target As Integer
        ' SkipNextHook bypasses the I8 hook once. Otherwise the hook runs only when the z6 marker
        ' of the current item is 'n'.
        If SkipNextHook Then
            target = pa_Tx
        ElseIf Tx >= 0 AndAlso Tx < ControlsC Then
            Dim mark As Char = DOPL.碎(z6, GetQxFromPx(KGetPxFromTx(Tx)))
            If mark = "n"c Then
                target = CallI8(Tx)
            Else
                target = pa_Tx
            End If
        Else
            target = pa_Tx
        End If
        SkipNextHook = False
        ' -2 from the hook cancels the move and returns the unchanged Tx; -1 means use the
        ' requested target.
        If target = -2 Then
            Return Tx
        End If
        If target = -1 Then
            target = pa_Tx
        End If
        ' An out-of-range target clears focus and returns -1, unless CursorSet is True, in which
        ' case nothing changes.
        If target < 0 OrElse target >= ControlsC Then
            If Not CursorSet Then
                FocusOut(-1)
                Return -1
            Else
                Return Tx
            End If
        End If
        Dim wkPx As Integer = KGetPxFromTx(target)
        ' A target in an element past LastDe, on an item 咢 rejects, or on a control IsInputEnabled
        ' refuses, falls back to pa_Tx, dropping any hook redirection.
        If wkPx < BodyPx Then
        ElseIf wkPx < EBodyPx Then
            Dim wkDe As Integer = (wkPx - BodyPx) \ BodyV
            If wkDe > LastDe Then
                target = pa_Tx
            End If
        ElseIf wkPx < TailPx Then
            Dim wkDe As Integer = (wkPx - EBodyPx) \ EBodyV
            If wkDe > LastEDe Then
                target = pa_Tx
            End If
        End If
        If Not nb(wkPx).咢() Then
            target = pa_Tx
        ElseIf Not IsInputEnabled(target) Then
            target = pa_Tx
        End If
        ' Landing on the current Tx refocuses it and returns -1; CursorSet suppresses that as
        ' well.
        If target = Tx Then
            If Not CursorSet Then
                FocusOut(target)
                Return -1
            Else
                Return Tx
            End If
        Else
            ' For a real move, DOPL.稙 is called on the dummy text box with False, the target is
            ' recorded in AutoCursorTx and MoveFocus is called. The returned Tx lets CursorNext
            ' see whether the cursor actually moved.
            DOPL.稙(GetDummyTextBox(), False)
            If Not CursorSet Then
                AutoCursorTx = target
                MoveFocus(target)
            End If
            Return Tx
        End If
    End Function

    ''' <summary>
    ''' Walks Tx forward from pa_Tx to the next control CanEnter accepts, through head, body, outer
    ''' body and tail in that order. At the bottom edge of a repeated part it asks 貶 or 賈 for the
    ''' next top element, and rows past the last usable element skip to the next section.
    ''' </summary>
    Friend Function CursorNext(ByVal pa_Tx As Integer) As Boolean
        瓲("CursorNext")
        ' The compensations are read once at the start and reused through the whole walk.
        Dim bodyComp As Integer = GetDeCompensation()
        Dim eBodyComp As Integer = GetEDeCompensation()
        If Not OptBit04 AndAlso Mode = 3 Then
            FocusOut(10000)
            Return True
        End If
        Dim wkTx As Integer = pa_Tx
        If BodyN > 0 OrElse EBodyN > 0 Then
            ' With repeated parts, HasEnterable stops early when nothing later could take input.
            If Not HasEnterable(wkTx, 1) Then
                Return False
            End If
        End If
        Dim nextPx As Integer = 0
        ' nextPx is refreshed at the start of each repeated part and tells whether the next input
        ' item lies inside it. OptBit00 turns the check off, so the edge logic always applies.
        If Not OptBit00 Then
            nextPx = FindInputPx(wkTx, 1)
        End If
        Do While wkTx < ControlsC
            ' Without repeated parts the step is made here; otherwise the body or outer-body
            ' branch advances wkTx, so each pass moves one control.
            If BodyN = 0 AndAlso EBodyN = 0 Then
                wkTx += 1
            End If
            If BodyN > 0 Then
                wkTx += 1
                ' Partial display under CursorControlMethod 6: at a row boundary, wkTx jumps a
                ' block of BodyN * (MaxDspC + 1) \ (BodyPartialDiv + 1) controls, one row of which
                ' was already stepped. Example: BodyN 3, MaxDspC 9, BodyPartialDiv 1 gives 15, so
                ' wkTx grows by 12 more. If the block would pass EBodyTx, the method returns True.
                If BodyPartialDiv > 0 AndAlso (wkTx - BodyTx) Mod BodyN = 0 AndAlso wkTx > BodyTx AndAlso CursorControlMethod = 6 Then
                    If wkTx + BodyN * (MaxDspC + 1) \ (BodyPartialDiv + 1) > EBodyTx Then
                        Return True
                    End If
                    wkTx = wkTx + (BodyN * (MaxDspC + 1) \ (BodyPartialDiv + 1) - BodyN)
                End If
                If Not OptBit00 AndAlso wkTx = BodyTx Then
                    nextPx = FindInputPx(wkTx, 1)
                End If
                ' At BodyEndTx, when the next input is still in the body and more elements exist
                ' than are shown, 貶 gets TopDe + 1. If TopDe rose by exactly one, the same data
                ' row now sits one display row higher, so wkTx steps back BodyN. Otherwise the
                ' walk moves to the outer body.
                If wkTx = BodyEndTx Then
                    If OptBit00 OrElse nextPx < EBodyPx Then
                        If TopDe < MaxDe - MaxDspC Then
                            ' The element number is the display row plus TopDe; above LastDe minus
                            ' the compensation there is nothing to enter.
                            If (wkTx - BodyTx) \ BodyN + TopDe > LastDe - bodyComp Then
                                wkTx = EBodyTx
                            Else
                                Dim oldTop As Integer = TopDe
                                貶(TopDe + 1, False)
                                If TopDe = oldTop + 1 Then
                                    wkTx -= BodyN
                                Else
                                    wkTx = EBodyTx
                                End If
                            End If
                        End If
                    End If
                End If
                ' A body Tx past the last usable element skips to the outer body. Example: BodyTx
                ' 2, BodyN 3, TopDe 0, LastDe 2, compensation 1: Tx 8 is row 2 > 1, so wkTx
                ' becomes EBodyTx.
                If wkTx >= BodyTx AndAlso wkTx < EBodyTx AndAlso (wkTx - BodyTx) \ BodyN + TopDe > LastDe - bodyComp Then
                    wkTx = EBodyTx
                End If
            End If
            ' The outer body repeats the body logic with its own counters. When both parts exist,
            ' the step was already made in the body branch.
            If EBodyN > 0 Then
                If BodyN = 0 Then
                    wkTx += 1
                End If
                If EBodyPartialDiv > 0 AndAlso (wkTx - EBodyTx) Mod EBodyN = 0 AndAlso wkTx > EBodyTx AndAlso CursorControlMethod = 6 Then
                    If wkTx + EBodyN * (MaxEDspC + 1) \ (EBodyPartialDiv + 1) > TailTx Then
                        Return True
                    End If
                    wkTx = wkTx + (EBodyN * (MaxEDspC + 1) \ (EBodyPartialDiv + 1) - EBodyN)
                End If
                If Not OptBit00 AndAlso wkTx = EBodyTx Then
                    nextPx = FindInputPx(wkTx, 1)
                End If
                If wkTx = EBodyEndTx Then
                    If OptBit00 OrElse nextPx < TailPx Then
                        If TopEDe < MaxEDe - MaxEDspC Then
                            If (wkTx - EBodyTx) \ EBodyN + TopEDe > LastEDe - eBodyComp Then
                                wkTx = TailTx
                            Else
                                Dim oldTop As Integer = TopEDe
                                賈(TopEDe + 1, False)
                                If TopEDe = oldTop + 1 Then
                                    wkTx -= EBodyN
                                Else
                                    wkTx = TailTx
                                End If
                            End If
                        End If
                    End If
                End If
                If wkTx >= EBodyTx AndAlso wkTx < TailTx AndAlso (wkTx - EBodyTx) \ EBodyN + TopEDe > LastEDe - eBodyComp Then
                    wkTx = TailTx
                End If
            End If
            ' A control CanEnter accepts goes to MoveCursor. If Tx did not change, the
            ' appendability of the old Tx's section decides the result.
            If wkTx < ControlsC AndAlso CanEnter(nb(KGetPxFromTx(wkTx)).TypeA, wkTx) Then
                Dim oldTx As Integer = Tx
                Dim newTx As Integer = MoveCursor(wkTx)
                If newTx <> oldTx Then
                    Return True
                End If
                If oldTx < EBodyTx AndAlso Not DeAppendable Then
                    Return False
                End If
                If oldTx >= EBodyTx AndAlso Not EDeAppendable Then
                    Return False
                End If
                Return True
            End If
        Loop
        Return False
    End Function

    ''' <summary>
    ''' Mirror of CursorNext walking backward. Entering a repeated part from below starts at the
    ''' first control of the last displayed row, clipped to the last usable element, and scans each
    ''' row left to right, bottom row first.
    ''' </summary>
    Friend Function CursorPrev(ByVal pa_Tx As Integer) As Boolean
        Dim bodyComp As Integer = GetDeCompensation()
        Dim eBodyComp As Integer = GetEDeCompensation()
        If Not OptBit04 AndAlso Mode = 3 Then
            FocusOut(10000)
            Return True
        End If
        Dim wkTx As Integer = pa_Tx
        Dim prevPx As Integer = 0
        If Not OptBit00 Then
            prevPx = FindInputPx(wkTx, -1)
        End If
        Do While wkTx >= 0
            If BodyN = 0 AndAlso EBodyN = 0 Then
                wkTx -= 1
            End If
            If EBodyN > 0 Then
                ' The walk goes from the tail into the outer body when the previous input lies in
                ' it or OptBit00 is set.
                If wkTx = TailTx AndAlso (OptBit00 OrElse prevPx >= EBodyPx) Then
                    wkTx = EBodyEndTx - EBodyN
                    Dim lastTx As Integer = EBodyTx + (LastEDe - eBodyComp - TopEDe) * EBodyN
                    If lastTx < wkTx Then
                        wkTx = lastTx
                    End If
                    If wkTx >= EBodyTx Then
                        Do
                            If CanEnter(nb(KGetPxFromTx(wkTx)).TypeA, wkTx) Then
                                MoveCursor(wkTx)
                                Return True
                            End If
                            wkTx += 1
                            ' After the last column of a row, subtracting two row widths lands on
                            ' the first column of the row above. Example: EBodyTx 10, EBodyN 2,
                            ' start 14: it checks 14 and 15, then 16 becomes 12.
                            If (wkTx - EBodyTx) Mod EBodyN = 0 Then
                                wkTx -= EBodyN + EBodyN
                            End If
                            ' Leaving the top displayed row with TopEDe above 0 calls 賈 with
                            ' TopEDe - 1 and rescans the same display row.
                            If wkTx < EBodyTx AndAlso TopEDe > 0 Then
                                賈(TopEDe - 1, False)
                                wkTx += EBodyN
                            End If
                        Loop Until wkTx < EBodyTx
                    End If
                    ' Nothing was enterable in the outer body, so the walk continues from just
                    ' before it.
                    wkTx = BodyEndTx - 1
                Else
                    ' Partial display stepping backward: at a row start, wkTx jumps back a block.
                    ' If the block would start before EBodyTx, the method returns True.
                    If EBodyPartialDiv > 0 AndAlso (wkTx - EBodyTx) Mod EBodyN = 0 AndAlso wkTx >= EBodyTx Then
                        If wkTx - EBodyN * (MaxEDspC + 1) \ (EBodyPartialDiv + 1) < EBodyTx Then
                            Return True
                        End If
                        wkTx = wkTx + (EBodyN - EBodyN * (MaxEDspC + 1) \ (EBodyPartialDiv + 1))
                    End If
                    wkTx -= 1
                End If
                ' Stepping above the first displayed outer row with TopEDe above 0 calls 賈 with
                ' TopEDe - 1 and returns to that display row.
                If wkTx = EBodyTx - 1 AndAlso TopEDe > 0 Then
                    If OptBit00 OrElse prevPx >= EBodyPx Then
                        賈(TopEDe - 1, False)
                        wkTx += EBodyN
                    End If
                End If
            End If
            If BodyN > 0 Then
                ' When the outer body exists, its branch already stepped back; adding 1 lets the
                ' body branch make the single step.
                If EBodyN > 0 Then
                    wkTx += 1
                End If
                ' Entering the body from the outer body uses the same bottom-row-first scan as
                ' above.
                If wkTx = EBodyTx AndAlso (OptBit00 OrElse prevPx >= BodyPx) Then
                    wkTx = BodyEndTx - BodyN
                    Dim lastTx As Integer = BodyTx + (LastDe - bodyComp - TopDe) * BodyN
                    If lastTx < wkTx Then
                        wkTx = lastTx
                    End If
                    If wkTx >= BodyTx Then
                        Do
                            If CanEnter(nb(KGetPxFromTx(wkTx)).TypeA, wkTx) Then
                                MoveCursor(wkTx)
                                Return True
                            End If
                            wkTx += 1
                            If (wkTx - BodyTx) Mod BodyN = 0 Then
                                wkTx -= BodyN + BodyN
                            End If
                            If wkTx < BodyTx AndAlso TopDe > 0 Then
                                貶(TopDe - 1, False)
                                wkTx += BodyN
                            End If
                        Loop Until wkTx < BodyTx
                    End If
                    wkTx = BodyTx - 1
                Else
                    If BodyPartialDiv > 0 AndAlso (wkTx - BodyTx) Mod BodyN = 0 AndAlso wkTx >= BodyTx Then
                        If wkTx - BodyN * (MaxDspC + 1) \ (BodyPartialDiv + 1) < BodyTx Then
                            Return True
                        End If
                        wkTx = wkTx + (BodyN - BodyN * (MaxDspC + 1) \ (BodyPartialDiv + 1))
                    End If
                    wkTx -= 1
                End If
                If wkTx = BodyTx - 1 AndAlso TopDe > 0 Then
                    If OptBit00 OrElse prevPx >= BodyPx Then
                        貶(TopDe - 1, False)
                        wkTx += BodyN
                    End If
                End If
            End If
            ' Whatever control the branches reach is tried with CanEnter. A hit calls MoveCursor
            ' and returns True, whether or not Tx changed.
            If wkTx >= 0 AndAlso CanEnter(nb(KGetPxFromTx(wkTx)).TypeA, wkTx) Then
                MoveCursor(wkTx)
                Return True
            End If
        Loop
        Return False
    End Function

    ''' <summary>
    ''' Places the cursor after a run according to CursorControlMethod. 2 goes to the first control,
    ''' 3 to the last, 4 up with fallback to the first, 5 down with fallback to the last, 6 next
    ''' with fallback to the last, and 7 previous with fallback to the first. In each of these,
    ''' focus is cleared if both fail and True is returned.
    ''' </summary>
    Friend Function CursorSetDelayed(ByVal pa_Flag As Boolean) As Boolean
        Dim moved As Boolean = True
        Select Case CursorControlMethod
            Case 2
                If Not CursorNext(-1) Then
                    FocusOut(-1)
                End If
                Return True
            Case 3
                If Not CursorPrev(ControlsC) Then
                    FocusOut(-1)
                End If
                Return True
            Case 4
                InVerticalMove = True
                If Not CursorUp(Tx) AndAlso Not CursorNext(-1) Then
                    FocusOut(-1)
                End If
                InVerticalMove = False
                Return True
            Case 5
                InVerticalMove = True
                If Not CursorDown(Tx) AndAlso Not CursorPrev(ControlsC) Then
                    FocusOut(-1)
                End If
                InVerticalMove = False
                Return True
            Case 6
                If Not CursorNext(Tx) AndAlso Not CursorPrev(ControlsC) Then
                    FocusOut(-1)
                End If
                Return True
            Case 7
                If Not CursorPrev(Tx) AndAlso Not CursorNext(-1) Then
                    FocusOut(-1)
                End If
                Return True
            Case Else
                ' With OptBit28 and the method equal to CURSOR_ExTx, the move follows
                ' CursorDirection and tries the opposite direction when blocked. CursorDirection
                ' is left on the direction that worked. If neither works, it returns to the
                ' starting direction (Next for a mouse move) and False is returned.
                If OptBit28 AndAlso CursorControlMethod = CURSOR_ExTx Then
                    Select Case CursorDirection
                        Case DIRECTION_ByMouse, DIRECTION_Next
                            If CursorNext(Tx) Then
                                CursorDirection = DIRECTION_Next
                                Return True
                            End If
                            CursorDirection = DIRECTION_Prev
                            If CursorPrev(Tx) Then
                                CursorDirection = DIRECTION_Prev
                                Return True
                            End If
                            CursorDirection = DIRECTION_Next
                            SequentialRun = False
                            Return False
                        Case DIRECTION_Prev
                            If CursorPrev(Tx) Then
                                CursorDirection = DIRECTION_Prev
                                Return True
                            End If
                            CursorDirection = DIRECTION_Next
                            SequentialRun = False
                            If CursorNext(Tx) Then
                                CursorDirection = DIRECTION_Next
                                SequentialRun = False
                                Return True
                            End If
                            CursorDirection = DIRECTION_Prev
                            Return False
                        Case DIRECTION_Down
                            If CursorDown(Tx) Then
                                CursorDirection = DIRECTION_Down
                                Return True
                            End If
                            CursorDirection = DIRECTION_Up
                            If CursorUp(Tx) Then
                                CursorDirection = DIRECTION_Up
                                Return True
                            End If
                            CursorDirection = DIRECTION_Down
                            Return False
                        Case DIRECTION_Up
                            If CursorUp(Tx) Then
                                CursorDirection = DIRECTION_Up
                                Return True
                            End If
                            CursorDirection = DIRECTION_Down
                            If CursorDown(Tx) Then
                                CursorDirection = DIRECTION_Down
                                Return True
                            End If
                            CursorDirection = DIRECTION_Up
                            Return False
                        Case Else
                            Throw New WorkFrameException("95290,CursorSetDelayed")
                    End Select
                End If
                moved = True
                Dim savedDirection As Integer
                ' Default path: move in CursorDirection, restoring it afterwards for the
                ' horizontal cases. Method 1 sends a failed forward move to the first control and
                ' a failed backward move to the last; method 0 sends a failed backward move to the
                ' first control.
                Select Case CursorDirection
                    Case DIRECTION_ByMouse, DIRECTION_Next
                        savedDirection = CursorDirection
                        moved = CursorNext(Tx)
                        If CursorControlMethod = 1 AndAlso Not moved Then
                            moved = CursorNext(-1)
                        End If
                        CursorDirection = savedDirection
                    Case DIRECTION_Prev
                        savedDirection = CursorDirection
                        moved = CursorPrev(Tx)
                        If CursorControlMethod = 0 AndAlso Not moved Then
                            moved = CursorNext(-1)
                        End If
                        If CursorControlMethod = 1 AndAlso Not moved Then
                            moved = CursorPrev(ControlsC)
                        End If
                        CursorDirection = savedDirection
                    Case DIRECTION_Down
                        moved = CursorDown(Tx)
                    Case DIRECTION_Up
                        moved = CursorUp(Tx)
                    Case Else
                        moved = False
                End Select
                ' A failed move returns False when there is no cursor or when 姙 is set under
                ' method 0. If the current control can no longer take input, focus is cleared and
                ' True is returned.
                If moved Then
                    Return True
                ElseIf Tx < 0 OrElse (姙 AndAlso CursorControlMethod = 0) Then
                    Return moved
                ElseIf Not IsInputEnabled(Tx) Then
                    FocusOut(-1)
                    Return True
                Else
                    Return moved
                End If
        End Select
    End Function

    ''' <summary>
    ''' True only with OptBit11 when the previous position ExTx was a head control and the cursor is
    ''' now in or after the body.
    ''' </summary>
    Friend Function IsEnteringBody() As Boolean
        If Not OptBit11 Then
            Return False
        End If
        If ExTx < BodyTx AndAlso ExTx >= 0 AndAlso Tx >= 0 AndAlso Tx >= BodyTx Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Moves to the same column one row down inside a repeated part, or to the next section at its
    ''' edge; head and tail advance one control at a time. At the bottom displayed row it calls 貶 or
    ''' 賈 and checks TopDe or TopEDe as CursorNext does.
    ''' </summary>
    Friend Function CursorDown(ByVal pa_Tx As Integer) As Boolean
        If Not OptBit04 AndAlso Mode = 3 Then
            FocusOut(10000)
            Return True
        End If
        Dim bodyComp As Integer = GetDeCompensation()
        Dim eBodyComp As Integer = GetEDeCompensation()
        Dim wkTx As Integer
        Dim nextPx As Integer = 0
        If Not OptBit00 Then
            wkTx = pa_Tx
            nextPx = FindInputPx(wkTx, 1)
        Else
            wkTx = pa_Tx
        End If
        Do While wkTx < ControlsC
            If BodyN = 0 AndAlso EBodyN = 0 Then
                wkTx += 1
            End If
            Dim oldTop As Integer
            If BodyN > 0 Then
                ' Outside the body, step one control.
                If wkTx < BodyTx - 1 OrElse wkTx >= EBodyTx Then
                    wkTx += 1
                ElseIf wkTx = BodyTx - 1 Then
                    If Not OptBit00 AndAlso nextPx >= EBodyPx Then
                        wkTx = EBodyTx
                    Else
                        If HasEnterable(wkTx, 1) Then
                            Do
                                wkTx += 1
                                If (wkTx - BodyTx) \ BodyN + TopDe > LastDe - bodyComp Then
                                    Exit Do
                                End If
                                Dim bodyItem As ItemBase = nb(KGetPxFromTx(wkTx))
                                If CanEnter(bodyItem.TypeA, wkTx) Then
                                    MoveCursor(wkTx)
                                    Return True
                                End If
                                If wkTx = BodyEndTx - 1 Then
                                    If Not 姙 OrElse bodyItem.啾 = ActiveBlockNo Then
                                        If TopDe < MaxDe - MaxDspC Then
                                            oldTop = TopDe
                                            貶(TopDe + 1, False)
                                            If TopDe = oldTop + 1 Then
                                                wkTx -= BodyN
                                            End If
                                        End If
                                    End If
                                End If
                            Loop Until wkTx >= BodyEndTx - 1
                        End If
                        wkTx = EBodyTx
                    End If
                ElseIf wkTx + BodyN < BodyEndTx Then
                    ' Inside the body, one row down is BodyN controls ahead; past the last usable
                    ' element the walk moves to the outer body.
                    wkTx += BodyN
                    If (wkTx - BodyTx) \ BodyN + TopDe > LastDe - bodyComp Then
                        wkTx = EBodyTx
                    End If
                ElseIf TopDe < MaxDe - MaxDspC Then
                    ' On the bottom displayed row with hidden elements below, the walk skips out
                    ' if the next input is outside the body. Otherwise 貶 gets TopDe + 1, and wkTx
                    ' steps back a row if TopDe rose by exactly one.
                    If Not OptBit00 AndAlso FindInputPx(wkTx, BodyV) >= EBodyPx Then
                        wkTx = EBodyTx
                    ElseIf HasEnterable(wkTx, BodyV) Then
                        wkTx += BodyN
                        If (wkTx - BodyTx) \ BodyN + TopDe > LastDe - bodyComp Then
                            wkTx = EBodyTx
                        Else
                            oldTop = TopDe
                            貶(TopDe + 1, False)
                            If TopDe = oldTop + 1 Then
                                wkTx -= BodyN
                            Else
                                wkTx = EBodyTx
                            End If
                        End If
                    Else
                        wkTx = EBodyTx
                    End If
                Else
                    wkTx = EBodyTx
                End If
            End If
            If EBodyN > 0 Then
                If BodyN > 0 Then
                    ' When the body exists, its branch already advanced. Stepping back one lets
                    ' this branch make the single step, and nextPx is recomputed from the new
                    ' position.
                    wkTx -= 1
                    If Not OptBit00 Then
                        nextPx = FindInputPx(wkTx, 1)
                    End If
                End If
                If wkTx < EBodyTx - 1 OrElse wkTx >= TailTx Then
                    wkTx += 1
                ElseIf wkTx = EBodyTx - 1 Then
                    If nextPx >= TailPx Then
                        wkTx = TailTx
                    Else
                        If HasEnterable(wkTx, 1) Then
                            Do
                                wkTx += 1
                                If (wkTx - EBodyTx) \ EBodyN + TopEDe > LastEDe - eBodyComp Then
                                    Exit Do
                                End If
                                Dim eBodyItem As ItemBase = nb(KGetPxFromTx(wkTx))
                                If CanEnter(eBodyItem.TypeA, wkTx) Then
                                    MoveCursor(wkTx)
                                    Return True
                                End If
                                If wkTx = EBodyEndTx - 1 Then
                                    If Not 姙 OrElse eBodyItem.啾 = ActiveBlockNo Then
                                        If TopEDe < MaxEDe - MaxEDspC Then
                                            oldTop = TopEDe
                                            賈(TopEDe + 1, False)
                                            If TopEDe = oldTop + 1 Then
                                                wkTx -= EBodyN
                                            End If
                                        End If
                                    End If
                                End If
                            Loop Until wkTx >= EBodyEndTx - 1
                        End If
                        wkTx = TailTx
                    End If
                ElseIf wkTx + EBodyN < EBodyEndTx Then
                    wkTx += EBodyN
                    If (wkTx - EBodyTx) \ EBodyN + TopEDe > LastEDe - eBodyComp Then
                        wkTx = TailTx
                    End If
                ElseIf TopEDe < MaxEDe - MaxEDspC Then
                    If Not OptBit00 AndAlso FindInputPx(wkTx, EBodyV) >= TailPx Then
                        wkTx = TailTx
                    ElseIf HasEnterable(wkTx, EBodyV) Then
                        wkTx += EBodyN
                        If (wkTx - EBodyTx) \ EBodyN + TopEDe > LastEDe - eBodyComp Then
                            wkTx = TailTx
                        Else
                            oldTop = TopEDe
                            賈(TopEDe + 1, False)
                            If TopEDe = oldTop + 1 Then
                                wkTx -= EBodyN
                            Else
                                wkTx = TailTx
                            End If
                        End If
                    Else
                        wkTx = TailTx
                    End If
                Else
                    wkTx = TailTx
                End If
            End If
            ' Whatever control the branches reach is tried with CanEnter, and a hit moves the
            ' cursor.
            If wkTx < ControlsC AndAlso CanEnter(nb(KGetPxFromTx(wkTx)).TypeA, wkTx) Then
                MoveCursor(wkTx)
                Return True
            End If
        Loop
        Return False
    End Function

    ''' <summary>
    ''' Mirror of CursorDown: one row up inside a repeated part, and the bottom-row-first scan when
    ''' entering from below. At the top displayed row it calls 貶 or 賈 with the top element minus
    ''' one.
    ''' </summary>
    Friend Function CursorUp(ByVal pa_Tx As Integer) As Boolean
        If Not OptBit04 AndAlso Mode = 3 Then
            FocusOut(10000)
            Return True
        End If
        Dim lastTx As Integer
        Dim bodyComp As Integer = GetDeCompensation()
        Dim eBodyComp As Integer = GetEDeCompensation()
        Dim prevPx As Integer
        Dim wkTx As Integer = pa_Tx
        prevPx = 0
        If Not OptBit00 Then
            prevPx = FindInputPx(wkTx, -1)
        End If
        Do While wkTx >= 0
            If BodyN = 0 AndAlso EBodyN = 0 Then
                wkTx -= 1
            End If
            If EBodyN > 0 Then
                If wkTx < EBodyTx OrElse wkTx > TailTx Then
                    wkTx -= 1
                ElseIf wkTx = TailTx Then
                    If Not OptBit00 AndAlso prevPx < EBodyPx Then
                        wkTx = EBodyTx - 1
                    Else
                        wkTx = EBodyEndTx - EBodyN
                        lastTx = EBodyTx + (LastEDe - eBodyComp - TopEDe) * EBodyN
                        If lastTx < wkTx Then
                            wkTx = lastTx
                        End If
                        Do While wkTx >= EBodyTx
                            If CanEnter(nb(KGetPxFromTx(wkTx)).TypeA, wkTx) Then
                                MoveCursor(wkTx)
                                Return True
                            End If
                            wkTx += 1
                            If (wkTx - EBodyTx) Mod EBodyN = 0 Then
                                wkTx -= EBodyN + EBodyN
                            End If
                            If wkTx < EBodyTx AndAlso TopEDe > 0 Then
                                賈(TopEDe - 1, False)
                                wkTx += EBodyN
                            End If
                        Loop
                        wkTx = EBodyTx - 1
                    End If
                ElseIf wkTx - EBodyN >= EBodyTx Then
                    wkTx -= EBodyN
                ElseIf Not OptBit00 AndAlso FindInputPx(wkTx, -EBodyV) < EBodyPx Then
                    ' At the top displayed outer row, the walk leaves when the previous input lies
                    ' before the outer body. Otherwise 賈 gets TopEDe - 1 and the same Tx is
                    ' retried, or the walk leaves when the first element is already shown.
                    wkTx = EBodyTx - 1
                ElseIf TopEDe > 0 Then
                    賈(TopEDe - 1, False)
                Else
                    wkTx = EBodyTx - 1
                End If
            End If
            If BodyN > 0 Then
                If EBodyN > 0 Then
                    ' Undoes the outer-body step so that only one step is made, and recomputes
                    ' prevPx from here.
                    wkTx += 1
                    If Not OptBit00 Then
                        prevPx = FindInputPx(wkTx, -1)
                    End If
                End If
                If wkTx < BodyTx OrElse wkTx > EBodyTx Then
                    wkTx -= 1
                ElseIf wkTx = EBodyTx Then
                    If Not OptBit00 AndAlso prevPx < BodyPx Then
                        wkTx = BodyTx - 1
                    Else
                        wkTx = BodyEndTx - BodyN
                        lastTx = BodyTx + (LastDe - bodyComp - TopDe) * BodyN
                        If lastTx < wkTx Then
                            wkTx = lastTx
                        End If
                        Do While wkTx >= BodyTx
                            If CanEnter(nb(KGetPxFromTx(wkTx)).TypeA, wkTx) Then
                                MoveCursor(wkTx)
                                Return True
                            End If
                            wkTx += 1
                            If (wkTx - BodyTx) Mod BodyN = 0 Then
                                wkTx -= BodyN + BodyN
                            End If
                            If wkTx < BodyTx AndAlso TopDe > 0 Then
                                貶(TopDe - 1, False)
                                wkTx += BodyN
                            End If
                        Loop
                        wkTx = BodyTx - 1
                    End If
                ElseIf wkTx - BodyN >= BodyTx Then
                    wkTx -= BodyN
                ElseIf Not OptBit00 AndAlso FindInputPx(wkTx, -BodyV) < BodyPx Then
                    wkTx = BodyTx - 1
                ElseIf TopDe > 0 Then
                    貶(TopDe - 1, False)
                Else
                    wkTx = BodyTx - 1
                End If
            End If
            If wkTx >= 0 AndAlso CanEnter(nb(KGetPxFromTx(wkTx)).TypeA, wkTx) Then
                MoveCursor(wkTx)
                Return True
            End If
        Loop
        Return False
    End Function

    ''' <summary>
    ''' Finds the first enterable control from Tx 0, jumping from BodyEndTx to EBodyTx and from
    ''' EBodyEndTx to TailTx to skip undisplayed positions. It clears focus when none is found.
    ''' Unlike CursorNext, it calls neither 貶 nor 賈.
    ''' </summary>
    Friend Sub CursorTop()
        If Mode = 3 AndAlso Not OptBit04 Then
            FocusOut(10000)
            Return
        End If
        Dim wkTx As Integer = -1
        Do While wkTx < ControlsC - 1
            wkTx += 1
            If BodyN > 0 AndAlso wkTx = BodyEndTx Then
                wkTx = EBodyTx
            End If
            If EBodyN > 0 AndAlso wkTx = EBodyEndTx Then
                wkTx = TailTx
            End If
            If wkTx < ControlsC AndAlso CanEnter(nb(KGetPxFromTx(wkTx)).TypeA, wkTx) Then
                MoveCursor(wkTx)
                Return
            End If
        Loop
        FocusOut(-1)
    End Sub

    Private Sub OnCycleStart()
    End Sub

    Friend Sub CursorHookReserved()
    End Sub

    Private Sub AdjustText(ByVal pa_Item As ItemBase, ByVal pa_TextBox As System.Windows.Controls.TextBox)
    End Sub

#End Region

End Class
