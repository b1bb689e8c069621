' Abstract per-form driver that converts between control indexes in tab order (Tx) and item
' positions (Px) over a head, a scrolling body, a scrolling extended body and a tail, and moves
' the keyboard cursor among them. Overridable hook methods with neutral defaults are reached
' through wrappers in this class that bracket each call with numbered enter and exit calls, catch
' exceptions and report them through k1, which can lead to the exception dialog, the close step 鑵
' and the emergency stop nn. The cursor routines share Tx, TopDe, TopEDe, the region bounds and
' the option flags decoded in kz, and they scroll rows through 貶 and 賈 before calling
' MoveCursorTo. 皰 loads the input-assist keyword lists before showing the form, 皙 updates them, 瘰
' displays them and 瘻 writes changed lists back to their files.
Imports System.ComponentModel
Imports LansaTix.Controls

''' <summary>
''' Subclasses supply focus handling through IsFocusable, 證, SetFocusTo and FocusSinkTextBox, the
''' closing step 謇 and the body of mw; the cursor code below changes focus only through these.
''' </summary>
Public MustInherit Class DriverLocalOrOp
  Inherits FormLclCnt

#Region "画面表示"

#Region "コントロール対応表"
  '【コントロールを Tx 順に並べたもの】
  Friend ControlsA() As System.Windows.Forms.Control

  '【各 Region の開始位置 (Tx 順)】
  Public BodyTx, EBodyTx, TailTx As Integer
  '【各 Region のコントロール数 (Run時確定)】
  Public HeadN, TailN As Integer '全Mode
  ''' <summary>
  ''' BodyN is the number of controls per displayed body row; Tx - BodyTx is split into a row (\
  ''' BodyN) and a column (Mod BodyN), so the cursor code tests BodyN &gt; 0 before any of those
  ''' divisions.
  ''' </summary>
  Public BodyN As Integer        '全Mode
  Public EBodyN As Integer       '全Mode
  Public ControlsC As Integer 'コントロール総数

  ''' <summary>
  ''' 鑷 adds TopDe to the displayed row to get the record row and 贄 subtracts it; the cursor loops
  ''' detect a successful 貶 scroll by comparing TopDe with its value before the call.
  ''' </summary>
  Public TopDe As Integer = 0    'Bodyで表示されている先頭の De 値
  Public TopEDe As Integer = 0    'EBodyで表示されている先頭の De 値
  ''' <summary>
  ''' When positive and 發 is 6, CursorNext and CursorPrev jump over whole blocks of rows; the block
  ''' size in controls is BodyN * (MaxDspC + 1) \ (BodyBlockCount + 1).
  ''' </summary>
  Friend BodyBlockCount As Integer = 0
  Friend EBodyBlockCount As Integer = 0

#End Region

  Public PartialDisplayMode As Boolean = False
  Public Tx As Integer = -1   'クライアント側で今フォーカスのあるコントロールを指す内部番号､現在のカーソルの位置
  Friend 濶 As Integer
  Public ExTx As Integer
  Friend 闊 As Integer 'ExTx before the last focus entry (the Enter handler saves it before ExTx is overwritten)
  Friend SavedTx As Integer
  ''' <summary>
  ''' Tx just past the last displayed body control: CursorNext scrolls when t reaches it, and
  ''' BodyEndTx - BodyN is the first control of the last displayed row used by CursorPrev,
  ''' CursorDown and 癆.
  ''' </summary>
  Friend BodyEndTx As Integer
  Friend EBodyEndTx As Integer
  ''' <summary>
  ''' Per-item character maps read by Qx through DOPL.祕: z3 "s" enables ia in 皓, z5 "F" enables i6
  ''' in 皹, and z6 "n" routes MoveCursorTo through i8; z4 is not read in this class apart from
  ''' normalization.
  ''' </summary>
  Protected AppType As String = String.Empty
  Protected z3 As String = String.Empty
  Protected z4 As String = String.Empty
  Protected Friend z5 As String = String.Empty
  Protected z6 As String = String.Empty

  Public ModalFlag As Boolean 'MENUでない Modal Form がある間､ Pane 終了処理の Form.Close() を呼び出さないために使う
  ''' <summary>
  ''' Reset to -1 by 譽 before each kc call.
  ''' </summary>
  Friend GenID As Integer = -1
  Friend 閼 As Integer
  ''' <summary>
  ''' While either 閭 or 閨 is True, k1 reports nothing and 鑵 does not close the form.
  ''' </summary>
  Friend 閭 As Boolean = False
  Friend 閧 As Boolean = False
  Friend 閨 As Boolean = False
  Friend 閠 As Integer

  ''' <summary>
  ''' Codes accepted by SetCursor(Integer); CURSOR_Nothing and CURSOR_Keep do nothing there and any
  ''' value not listed throws 95820. Only CURSOR_Next and CURSOR_Prev are valid for the two-argument
  ''' overload.
  ''' </summary>
  Public Const CURSOR_IncompletePx As Integer = -2
  Friend Const CURSOR_Nothing As Integer = -1
  Public Const CURSOR_CurrentPosition As Integer = 0
  Public Const CURSOR_InitialPosition As Integer = 1
  Friend Const CURSOR_Release As Integer = 2
  Friend Const CURSOR_SavedPx As Integer = 3
  Public Const CURSOR_Next As Integer = 4
  Public Const CURSOR_Prev As Integer = 5
  Public Const CURSOR_ExTx As Integer = 10
  Friend Const CURSOR_SavedTx As Integer = 11
  Friend Const CURSOR_Pending As Integer = 12
  Friend Const CURSOR_Keep As Integer = 100

  ''' <summary>
  ''' True only while ki runs mw, so a nested ki call returns 0 without calling mw again.
  ''' </summary>
  Protected Executing As Boolean = False
  Protected Friend SilentBatch As Boolean

  Friend Const FLAG_On As Boolean = True
  Friend Const FLAG_Off As Boolean = False

  ''' <summary>
  ''' Raised by 鑼 around a programmatic text set; if TextChangedDuringSet becomes True during that
  ''' set, 鑼 leaves SettingText True instead of clearing it.
  ''' </summary>
  Friend SettingText As Boolean = False
  Friend TextChangedDuringSet As Boolean = False
  ''' <summary>
  ''' Each Boolean flag in this group is decoded from one bit of itemStatusF in kz, starting with
  ''' OptNoCursorLookahead at bit 0, and every kz call overwrites all of them.
  ''' </summary>
  Friend OptNoCursorLookahead As Boolean
  Friend OptBit02 As Boolean
  Friend OptUseExTx As Boolean
  Friend 鑞 As Boolean
  Friend 鑢 As Boolean
  Friend OptCursorInBatch As Boolean
  Friend 鑛 As Boolean
  Friend 鑄 As Boolean
  Friend 鑒 As Boolean
  Friend 鑁 As Boolean
  Friend 鐺 As Boolean
  Friend OptBit16 As Boolean
  Friend 鐵 As Boolean
  Friend OptBit18 As Boolean
  Friend OptBit19 As Boolean
  Friend 鐐 As Boolean
  Friend 鐚 As Boolean
  Friend OptBit21 As Boolean
  Friend 鐓 As Boolean
  Friend 鐔 As Boolean
  Friend 鐃 As Boolean
  Friend 鏤 As Boolean
  Friend OptBit24 As Boolean
  Friend OptBit25 As Boolean
  Friend OptRetryOppositeDirection As Boolean
  Friend OptBit31 As Boolean
  Friend OptBit08 As Boolean
  Friend 鏗 As Boolean
  Friend 鎔 As Boolean
  Friend 鎰 As Integer 'one-shot scroll bits: 2 makes the next 貶 scroll leave the cursor alone, 4 the next 賈
  Friend 鍼 As Boolean
  ''' <summary>
  ''' IsAnimated enables the opacity steps in 皰 and Fadeout; FadeInForPopupMode, when True, makes 皰
  ''' show the form at opacity 0 and makes Fadeout do nothing.
  ''' </summary>
  Friend IsAnimated As Boolean = False
  Private FadeInForPopupMode As Boolean = False
  Friend InputAssistEnabled As Boolean = False
  Friend 鍮 As Boolean = True
  Friend 鍜 As Boolean = False
  Friend 錻 As Boolean = False
  ''' <summary>
  ''' kz sets BodyLinkMode to 1 when 鐺 is set and to 0 otherwise, and sets BlockLayoutMode to the
  ''' value of 嫐.
  ''' </summary>
  Friend BodyLinkMode As Integer
  Friend BlockLayoutMode As Boolean
  ''' <summary>
  ''' Set together to True by 趺 when RunOptionSpecSubID is "ncs"; 趺 never clears them.
  ''' </summary>
  Friend QS1 As Boolean = False
  Friend QS2 As Boolean = False
  Friend QS3 As Boolean = False
  Friend 銜 As Boolean = True
  Friend WorkFlagE As Boolean = False
  Friend WorkFlagF As Boolean = False
  ''' <summary>
  ''' Read through 錺 and 錣, which report False in Mode 3 whatever these hold; CursorNext returns
  ''' False when the cursor could not move and the region it was in does not allow appending.
  ''' </summary>
  Public DeAppendable As Boolean = True
  Public EDeAppendable As Boolean = True
  ''' <summary>
  ''' When False, SetSenderName, SetSenderMenu and 鉚 skip their hooks, and 鉚 returns False.
  ''' </summary>
  Friend SelectDetailEnabled As Boolean = True
  ''' <summary>
  ''' True only while 皹 runs, including the time i6 executes.
  ''' </summary>
  Friend InInputDataOnSYMD As Boolean = False
  ''' <summary>
  ''' One-shot: MoveCursorTo skips the z6/i8 hook while it is True and clears it on every call.
  ''' </summary>
  Friend SkipNextCursorHook As Boolean

  Public CursorDirection As Integer = 1    'コントロールを１つ移動するときの移動方向（上下左右）
  Public Const DIRECTION_ByMouse As Integer = 0  'マウスによるクリック 
  Public Const DIRECTION_Next As Integer = 1  'コントロールを１つ進めるとき 
  Public Const DIRECTION_Prev As Integer = 2  'コントロールを１つ戻すとき 
  Public Const DIRECTION_Down As Integer = 3  'テキストエリアに対して、それより下に移送するとき
  Public Const DIRECTION_Up As Integer = 4   'テキストエリアに対して、それより上に移送するとき
  ''' <summary>
  ''' The cursor code passes the literals 10000 and -1 straight to FocusTx and so to SetFocusTo;
  ''' TX_FormFocus and TX_Undefined share the value 10000.
  ''' </summary>
  Friend Const TX_FormFocus As Integer = 10000
  Friend Const TX_Invalid As Integer = -1
  Friend Const TX_Undefined As Integer = 10000

  ''' <summary>
  ''' FocusTx resets it to -1 when focus is released while it sits in FocusSinkTextBox outside Mode
  ''' 3.
  ''' </summary>
  Public ActivatedCursorPosition As Integer = -1
  Friend CursorWork As Integer
  Friend 發 As Integer = 0
  ''' <summary>
  ''' True only while 癡 runs 癆 or CursorDown for 發 values 4 and 5.
  ''' </summary>
  Friend VerticalMoving As Boolean
  Friend 癶 As Boolean = False
  ''' <summary>
  ''' While True, FocusTx, SetCursorCurrent and MoveCursorTo leave focus alone, and MoveCursorTo
  ''' returns the current Tx.
  ''' </summary>
  Public CursorSet As Boolean = False
  ''' <summary>
  ''' Holds the last Tx that MoveCursorTo handed to 證.
  ''' </summary>
  Friend 癲 As Integer = 10000
  ''' <summary>
  ''' Consumed by SetCursor(CURSOR_Pending), which moves there and resets it to -1.
  ''' </summary>
  Friend PendingTx As Integer = -1
  ''' <summary>
  ''' Created by LoadInputAssist when InputAssistEnabled is set; 瘰 uses it, so LoadInputAssist must
  ''' have run first.
  ''' </summary>
  Friend InputAssistList As FrmInputAssistList

#End Region

#Region "MustOverride"
  Friend MustOverride Sub 謇(ByVal e As System.Windows.Forms.FormClosingEventArgs, ByVal pm_System As Boolean)
  Protected MustOverride Function mw() As Integer
  ''' <summary>
  ''' Default keeps the result True; 錮 calls it and substitutes False if it throws.
  ''' </summary>
  Protected Overridable Function ka(ByVal pm_Char As Char, ByVal pm_Code As Short) As Boolean
    Return True
  End Function
  Protected Overridable Function kc(ByVal pm_Key As String) As Boolean
    Return False
  End Function
  Protected Overridable Sub ke()
  End Sub
  ''' <summary>
  ''' IsFocusable decides every candidate in the cursor search; SetFocusTo receives -1, 10000 or a
  ''' Tx from FocusTx, and 證 performs the actual move chosen by MoveCursorTo.
  ''' </summary>
  Friend MustOverride Function IsFocusable(ByVal pm_Tx As Integer) As Boolean
  Friend MustOverride Sub 證(ByVal pm_Tx As Integer)
  Friend MustOverride Function FocusSinkTextBox() As System.Windows.Forms.TextBox
  Friend MustOverride Sub SetFocusTo(ByVal pm_Tx As Integer)
#End Region

  Protected Sub New(ByVal pm_Base As FormBase, ByVal pm_Form As System.Windows.Forms.Form)
    MyBase.New(pm_Base, pm_Form)
  End Sub

#Region "画面 remapping"
  ''' <summary>
  ''' Passes each of the four item maps through 岫, so the per-Qx lookups in 皓, 皹 and MoveCursorTo
  ''' read the processed strings.
  ''' </summary>
  Protected Overrides Sub NormarizeItemMapHelper()
    z3 = 岫(z3)
    z4 = 岫(z4)
    z5 = 岫(z5)
    z6 = 岫(z6)
  End Sub
#End Region

#Region "Functions that return itemStatus"

  'Cursor のある項目がIncomplete状態であるかどうかを返す｡
  Public Function IsCurrentItemIncomplete() As Boolean
    疚("IsCurrentItemIncomplete")
    ' AndAlso short-circuits, so nb is never indexed with a negative Px; a StatusC of 1 counts as
    ' incomplete.
    IsCurrentItemIncomplete = Not Tx < 0 AndAlso Not Px < 0 AndAlso nb(Px).StatusC = 1
  End Function

  'コントロール Tx にフォーカスがあると仮定して Tx で呼び出す｡ 
  'ここに Tx が入ることによってそのコントロールにフォーカスが移ることなどはない｡
  Friend Function IsCurrentItemIncomplete(ByVal pm_Tx As Integer, ByVal pm_Px As Integer) As Boolean
    ' Unlike the parameterless overload, pm_Px is not range-checked, so the caller must pass a
    ' valid Px whenever pm_Tx is non-negative.
    Return Not pm_Tx < 0 AndAlso nb(pm_Px).StatusC = 1
  End Function

#End Region

#Region "Silent Batch Process"
  <EditorBrowsable(EditorBrowsableState.Never)> Public Function IsSilentBatch() As Boolean
    ' SilentBatch suppresses the show and fade steps in 皰 and the fade in Fadeout.
    Return SilentBatch
  End Function
  <EditorBrowsable(EditorBrowsableState.Never)> Public Sub SetSilentBatch(ByVal pm_Flag As Boolean)
    SilentBatch = pm_Flag
  End Sub

#End Region

#Region "Local Hooking Methods"

  Protected Overridable Function kg(ByVal owner As System.Windows.Forms.IWin32Window, ByVal prompt As String, ByVal buttons As Microsoft.VisualBasic.MsgBoxStyle, ByVal title As String, ByVal defaultValue As Object) As Microsoft.VisualBasic.MsgBoxResult
    Return MsgBoxResult.Ok
  End Function

  ''' <summary>
  ''' The Finally block clears Executing even when mw throws, so one failure does not block later
  ''' calls; a call made while mw is running returns 0. 皖 calls this repeatedly while gd returns
  ''' True.
  ''' </summary>
  Protected Overridable Function ki() As Integer

    Dim retVal As Integer = 0

    If Not Executing Then '重複して呼ばれることは許されない

      '方針  Executing を True にしてから実行し、実行終了後に False に戻す。
      Executing = True
      Try
        retVal = mw()
      Finally
        Executing = False
      End Try
    End If

    Return retVal

  End Function

  Protected Overridable Sub g3(ByVal e As System.Windows.Forms.KeyEventArgs)
  End Sub
  Protected Overridable Function g4() As Boolean
    Return True
  End Function
  Protected Overridable Sub i6(ByVal Tx As Integer, ByVal PointChar As Char)
  End Sub
  Protected Overridable Sub i7(ByVal e As System.Windows.Forms.KeyEventArgs)

  End Sub
  ''' <summary>
  ''' MoveCursorTo reads this hook through CallNextCursorPosOnSYMD: -1, the default, keeps the
  ''' requested target, -2 keeps the cursor where it is, and any other value becomes the new target.
  ''' </summary>
  Protected Overridable Function i8(ByVal OldTx As Integer) As Integer

    Return -1

  End Function
  Protected Overridable Function i9() As Boolean
    Return True
  End Function
  Protected Overridable Function ia() As Boolean
    Return False
  End Function
  Protected Overridable Sub jl(ByVal e As System.Windows.Forms.KeyEventArgs)
  End Sub
  Protected Overridable Function kh() As Boolean
    Return True
  End Function
  Protected Overridable Sub kj()

  End Sub

  Protected Overridable Sub km(ByVal pm_Key As String)
  End Sub

  Protected Overridable Sub ko(ByVal pm_Key As Object)
  End Sub

  Protected Overridable Function kp(ByVal pm_W As Integer, ByVal pm_L As Integer) As Boolean
    Return False
  End Function

  Protected Overridable Sub kq()
  End Sub

  Protected Overridable Function t1(ByVal pm_Down As Boolean) As Boolean
    Return False
  End Function

  ''' <summary>
  ''' Default for a form-level call with no override: beeps, shows a debug message through 豁 when
  ''' DebugConfig is set, then throws WorkFrameException, so an override is needed wherever this
  ''' path is reached.
  ''' </summary>
  Protected Overridable Function h6(ByVal pm_Arg As Object) As Object
    Beep()
    If DebugConfig Then
      豁(myForm, _
    DOPL.舂() & "画面対応の invokeLocal の呼び出しに対応する Local フックメソッドが見つかりません。", _
   MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
    End If

    Throw New WorkFrameException("｢Local フックメソッドが見つかりません (invokeLocal)｣")
  End Function

  Protected Overridable Function i3(ByVal pm_KeyCode As Integer, ByVal pm_TypeA As Object) As Boolean
    Return True
  End Function

  Protected Overridable Function i4() As Boolean

    Return True

  End Function

  Protected Overridable Function i5() As Boolean
    Return False
  End Function

  Protected Overridable Sub zu(ByVal pm_Tx As Integer, ByVal pm_Data As Object)
  End Sub
  Protected Overridable Function ij() As Object
    Return Nothing
  End Function
  Protected Overridable Function g1(ByVal Qx As Integer) As Boolean
    Return True
  End Function

  '  ================================================================
  '  ChangeForm によってその画面が表示される直前に呼ばれる
  '  ================================================================
  Protected Overridable Function g2() As Boolean
    Return True
  End Function

  Protected Overridable Function g5() As Boolean
    Return True
  End Function

  Protected Overridable Function g6() As Boolean
    Return True
  End Function

  Protected Overridable Function g7() As Boolean
    Return True
  End Function

  Protected Overridable Function g8() As Boolean
    Return True
  End Function

  Protected Overridable Function g9() As Boolean
    Return False
  End Function

  Protected Overridable Function ga() As Boolean
    Return True
  End Function

  Protected Overridable Function gd() As Boolean
    Return False
  End Function

  Protected Overridable Function hi() As Boolean
    Return True
  End Function

  Protected Overridable Function hq() As Boolean
    Return True
  End Function

  Protected Overridable Function ge() As Integer
    Return -1
  End Function

  Protected Overridable Function h7() As Boolean
    Return True
  End Function

  Protected Overridable Function jh() As Boolean
    Return True
  End Function

  ''' <summary>
  ''' Item-level counterpart of h6; the debug text names the item through getRI(Qx), so Qx must be
  ''' valid when it runs.
  ''' </summary>
  Protected Friend Overridable Function jd(ByVal pm_Arg As Object) As Object
    Beep()
    If DebugConfig Then
      豁(myForm, _
    DOPL.舂() & "項目 '" & getRI(Qx).RepItemName & "' に関する invokeLocal の呼び出しに対応する Local フックメソッドが見つかりません。", _
   MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
    End If

    Throw New WorkFrameException("｢Local フックメソッドが見つかりません (invokeLocal)｣")
  End Function

  Friend Overridable Sub 謚(ByVal pm_Qx As Short, ByVal pm_Enabled As Boolean)
  End Sub
  Friend Overridable Sub 諡(ByVal pm_Qx As Short)
  End Sub
  Friend Overridable Sub 謖(ByVal pm_Qx As Short)
  End Sub
  Friend Overridable Sub 謐(ByVal pm_Code As Short)
  End Sub
  Friend Overridable Function 謗(ByVal pm_Qx As Short, ByVal pm_De As Short, ByVal pm_Value As String) As Integer
    Return 0
  End Function
  Friend Overridable Sub 謠(ByVal pm_Qx As Short, ByVal pm_Visible As Boolean)
  End Sub
  Friend Overridable Sub 謳(ByVal pm_Flag1 As Boolean, ByVal pm_Flag2 As Boolean)
  End Sub
  Friend Overridable Function 鞫(ByVal pm_Kind As Byte, ByVal pm_Qx As Short, ByVal pm_Flag As Boolean, ByVal pm_De As Short, ByVal pm_Value As Integer) As Integer
    Return 0
  End Function
  Friend Overridable Function 謦(ByVal pm_Kind As Byte, ByVal pm_Qx As Short, ByVal pm_Flag As Boolean) As Integer
    Return 0
  End Function
  Friend Overridable Function 謫(ByVal pm_Qx As Short, ByVal pm_De As Short, ByVal pm_Default As Object) As Object
    Return Nothing
  End Function
  Friend Overridable Function 謾(ByVal pm_Flag1 As Boolean, ByVal pm_Flag2 As Boolean) As Integer
    Return 0
  End Function
  Friend Overridable Function 謨() As Integer
    Return 0
  End Function
  Friend Overridable Function 譁() As Integer
    Return 0
  End Function
  Friend Overridable Function 譌(ByVal pm_From As Integer, ByVal pm_To As Integer) As Integer
    Return 0
  End Function
  Friend Overridable Function 譏() As Integer
    Return 0
  End Function
#End Region

#Region "Tx と Px"

  ''' <summary>
  ''' Only TextBoxBase controls for which FormPlatform.澆 returns True get the SettingText bracket;
  ''' other controls are set through DOPL.諂 with both flags untouched.
  ''' </summary>
  Friend Sub 鑼(ByVal pm_Control As System.Windows.Forms.Control, ByVal pm_Text As String)
    Dim suppressed As Boolean = False
    If TypeOf pm_Control Is System.Windows.Forms.TextBoxBase AndAlso FormPlatform.澆(pm_Control) Then
      suppressed = True
      TextChangedDuringSet = False
      SettingText = True
    End If
    DOPL.諂(pm_Control, pm_Text)
    ' If the text-change handling set TextChangedDuringSet while DOPL.諂 ran, SettingText stays
    ' True here.
    If suppressed AndAlso Not TextChangedDuringSet Then
      SettingText = False
    End If
  End Sub

  Friend Sub 鑚(ByVal pm_Tx As Integer, ByVal pm_Text As String)
    鑼(ControlsA(pm_Tx), pm_Text)
  End Sub

  ''' <summary>
  ''' Maps a Tx to the Px of the same column in record row 0, ignoring TopDe, and returns -1 at or
  ''' past ControlsC. With BodyTx 5, BodyPx 5 and BodyN 3, Tx 9 gives 5 + 4 Mod 3 = 6, since Mod
  ''' binds tighter than +. Tail Px values are counted from BodyPx + BodyV + EBodyV.
  ''' </summary>
  Friend Function 鑽(ByVal pm_Tx As Integer) As Integer
    If pm_Tx < BodyTx Then
      Return pm_Tx
    ElseIf pm_Tx < EBodyTx Then
      Dim bodyOffset As Integer = pm_Tx - BodyTx
      Return BodyPx + bodyOffset Mod BodyN
    ElseIf pm_Tx < TailTx Then
      Dim eBodyOffset As Integer = pm_Tx - EBodyTx
      Return BodyPx + BodyV + eBodyOffset Mod EBodyN
    ElseIf pm_Tx < ControlsC Then
      Return BodyPx + BodyV + EBodyV + pm_Tx - TailTx
    Else
      Return -1
    End If
  End Function

  ''' <summary>
  ''' Full Tx-to-Px conversion including the scroll offset: Px = BodyPx + column + (row + TopDe) *
  ''' BodyV. Example: BodyTx 5, BodyPx 5, BodyN 3, BodyV 4, TopDe 2, Tx 9: offset 4 gives column 1
  ''' and row 1, so Px is 5 + 1 + 3 * 4 = 18. A Tx outside 0 to ControlsC - 1 throws 81210, and a
  ''' tail Px at or past PrpC throws 81211.
  ''' </summary>
  Friend Function 鑷(ByVal pm_Tx As Integer) As Integer
    If pm_Tx < 0 OrElse pm_Tx >= ControlsC Then
      Throw New WorkFrameException("81210,GetPxFromTx")
    End If
    Dim offset, px1 As Integer
    If pm_Tx < BodyTx Then
      px1 = pm_Tx
    ElseIf pm_Tx < EBodyTx Then
      offset = pm_Tx - BodyTx
      px1 = BodyPx + offset Mod BodyN + (offset \ BodyN + TopDe) * BodyV
    ElseIf pm_Tx < TailTx Then
      offset = pm_Tx - EBodyTx
      px1 = EBodyPx + offset Mod EBodyN + (offset \ EBodyN + TopEDe) * EBodyV
    Else
      Dim tailPx1 As Integer = pm_Tx - TailTx + TailPx
      If tailPx1 >= PrpC Then
        Throw New WorkFrameException("81211,GetPxFromTx")
      End If
      px1 = tailPx1
    End If
    Return px1
  End Function

  ''' <summary>
  ''' Inverse of 鑷, returning -1 when the item has no control on screen. With the numbers above, Px
  ''' 18 gives offset 13, column 13 Mod 4 = 1 (below BodyN, so it has a control), row 13 \ 4 - 2 =
  ''' 1, and Tx 5 + 1 + 1 * 3 = 9. A column at or above BodyN, a row above the top or past MaxDsp,
  ''' or a head Px not below BodyTx falls through to -1.
  ''' </summary>
  Friend Overrides Function 贄(ByVal pm_Px As Integer) As Integer
    Dim de, offset As Integer
    If pm_Px < BodyPx Then
      If pm_Px < BodyTx Then
        Return pm_Px
      End If
    ElseIf pm_Px < EBodyPx Then
      offset = pm_Px - BodyPx
      If offset Mod BodyV < BodyN Then
        de = offset \ BodyV - TopDe
        If de >= 0 AndAlso de <= MaxDsp Then
          Return BodyTx + offset Mod BodyV + de * BodyN
        End If
      End If
    ElseIf pm_Px < TailPx Then
      offset = pm_Px - EBodyPx
      If offset Mod EBodyV < EBodyN Then
        de = offset \ EBodyV - TopEDe
        If de >= 0 AndAlso de <= MaxEDsp Then
          Return EBodyTx + offset Mod EBodyV + de * EBodyN
        End If
      End If
    Else
      offset = pm_Px - TailPx + TailTx
      If offset < ControlsC Then
        Return offset
      End If
    End If
    Return -1
  End Function

#End Region

#Region "Error Management"

  ''' <summary>
  ''' Builds the report from the category that ComLib.艨, 艫 or 艪 assigns to the code, naming the
  ''' form, the item at Px when Px is non-negative, and the hook via ComLib.舮. It then appends the
  ''' exception message and stack trace before SafeAbortProcess. Nothing is reported while 閭 or 閨 is
  ''' set.
  ''' </summary>
  Protected Overrides Sub k1(ByVal ae_code As Integer, ByVal e As System.Exception)
    If Not 閭 AndAlso Not 閨 Then

      Dim m As String = String.Empty

      If RunOptionLocalPiece Then m = "ローカル側の"
      If ComLib.艨(ae_code) Then
        m += "画面対応のフックメソッド ｢" + MainForm + " の " + ComLib.舮(ae_code) + "｣ の中で次の例外が発生しました。"
      ElseIf ComLib.艫(ae_code) Then
        If Px >= 0 Then
          m += "項目対応のフックメソッド ｢" + MainForm + " の " + getRI(GetQxFromPx(Px)).RepItemName + " の " + ComLib.舮(ae_code) + "｣ の中で次の例外が発生しました。"
        Else
          m += "項目対応のフックメソッド ｢" + ComLib.舮(ae_code) + "｣ の中で次の例外が発生しました。"
        End If
      ElseIf ComLib.艪(ae_code) Then
        m += "複数の項目に関係する処理 " + ComLib.舮(ae_code) + " の中で次の例外が発生しました。"
      End If
      m += DOPL.脣 + DOPL.脣 + e.Message
      m += DOPL.脣 + DOPL.脣 + DOPL.StackTraceOf(e)
      Call SafeAbortProcess(e, m)
    End If

  End Sub

  Private Sub SafeAbortProcess(ByVal pm_Ex As Exception, ByVal pm_Message As String)
    Dim dlgBox As New ExceptionForm(Me)

    ' Special path for two main-form files, compared case-insensitively, with particular titles:
    ' no Skip button and a request for a report instead of the usual text. After nn the method
    ' throws WorkFrameException, so execution does not continue past the failing hook on these
    ' forms.
    If MainFormFile.ToUpper.Equals("FR_SUMMARY.VB") OrElse MainFormFile.ToUpper.Equals("FR_FUNCKEYDEF.VB") Then
      If MyTitle.StartsWith("MANDALA.net") OrElse _
         MyTitle.Equals("ｅｅｅ.net") OrElse _
         MyTitle.StartsWith("各画面のファンクションキー") Then

        DOPL.SetVisible(dlgBox.btnSkip, False)
        鑼(dlgBox.btnStop, "停止(&Q)")
        FormPlatform.SetFmText(dlgBox, "")
        If RunOptionLocalPiece Then
          鑼(dlgBox.璞, "ローカル側で異常状態が発生しました。調査のためにご連絡をお願いいたします。")
        Else
          鑼(dlgBox.璞, "異常状態が発生しました。調査のためにご連絡をお願いいたします。")
        End If
        鑼(dlgBox.txtDetail, pm_Message)
        ' The dialog is shown only when 瓊(2, ...) returns 0; either way it is disposed and the
        ' process is stopped.
        If 瓊(2, pm_Ex, pm_Message) = 0 Then
          ModalFlag = True
          dlgBox.ShowDialog(myForm)
          ModalFlag = False
        End If
        dlgBox.Dispose()
        dlgBox = Nothing
        If RunOptionLocalPiece Then baseFB.謐(4500)
        nn()
        Throw New WorkFrameException("AvoidJavaWarning")
      End If
    End If

    FormPlatform.SetFmText(dlgBox, "例外発生 - " + MyTitle)

    If RunOptionLocalPiece Then
      鑼(dlgBox.璞, "処置のされていない例外がローカル側で発生しました。")
    Else
      鑼(dlgBox.璞, "処置のされていない例外が発生しました。")
    End If
    鑼(dlgBox.txtDetail, pm_Message)

    Dim retVal1 As System.Windows.Forms.DialogResult
    ' 瓊 chooses the outcome: 0 shows the dialog and uses its result, 1 continues as if OK were
    ' pressed, and 2 or any other value aborts without showing it.
    Select Case 瓊(4, pm_Ex, pm_Message)
      Case 0
        ModalFlag = True
        retVal1 = dlgBox.ShowDialog(myForm)
        ModalFlag = False
      Case 1
        retVal1 = System.Windows.Forms.DialogResult.OK
      Case 2
        retVal1 = System.Windows.Forms.DialogResult.Abort
      Case Else
        retVal1 = System.Windows.Forms.DialogResult.Abort
    End Select


    dlgBox.Dispose()
    dlgBox = Nothing

    ' Any result other than Abort lets the caller continue; Abort closes the form through 鑵, calls
    ' baseFB.謐(4500) in the local-piece case and then runs the emergency stop.
    If retVal1 = System.Windows.Forms.DialogResult.Abort Then
      Call 鑵()
      If RunOptionLocalPiece Then baseFB.謐(4500)
      nn()
    End If
  End Sub

  ''' <summary>
  ''' Emergency stop: runs the ke hook inside the 疥(209) bracket and then ResetForbiddenCursor(209).
  ''' If ke throws, the Do loop has no exit and repeats the error box every 3000 ms, logging through
  ''' DOPL.碪 any exception from showing it, so ResetForbiddenCursor is reached only when ke returns.
  ''' </summary>
  Protected Friend Sub nn() '緊急停止

    Try
      疥(209)
      ke()
    Catch ee As System.Exception
      Dim msg As String = ee.Message + DOPL.脣 + DOPL.StackTraceOf(ee)
      Do
        Try
          msg += DOPL.脣 + "このプログラムを AE_Exit によって停止させようとしましたが､ 停止させることができません。"
          msg += DOPL.脣 + "タスクマネージャなどを用いて､ 手動でプログラムを停止させてください。"
          ' The cast requires the runtime object to be a FormLocalOrOp; a failed cast is caught by
          ' the inner handler and the loop goes on.
          CType(Me, FormLocalOrOp).MessageBoxShow(myForm, msg, "異常状態 - " + MyTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)


          System.Threading.Thread.Sleep(3000)
        Catch eee As Exception
          DOPL.碪(eee.ToString)
        End Try
      Loop

    End Try

    ResetForbiddenCursor(209)

  End Sub

#End Region

#Region "Fade in/ fade out"
  ''' <summary>
  ''' Runs only when IsAnimated is set, SilentBatch is off and FadeInForPopupMode is off: 2001
  ''' DOPL.磔 calls, then opacity 0.90, 0.75, 0.60, 0.45, 0.30 and 0.15 with a refresh after each,
  ''' then 0 and eleven more DOPL.磔 calls.
  ''' </summary>
  Public Sub Fadeout()
    Dim i As Integer

    If FadeInForPopupMode Then
    ElseIf IsAnimated AndAlso Not SilentBatch Then

      For i = 0 To 2000
        DOPL.磔()
      Next

      For i = 90 To 15 Step -15
        myForm.Opacity = i / 100

        myForm.Refresh()
      Next
      myForm.Opacity = 0.0
      For i = 0 To 10
        DOPL.磔()
      Next
    End If

  End Sub
#End Region

#Region "ChangeForm から設定された処理を実行する"

  ''' <summary>
  ''' Sets CloseCode 12 and runs the subclass close step with no event arguments and pm_System True,
  ''' skipped under the same 閭/閨 condition as k1.
  ''' </summary>
  Friend Sub 鑵() 'DR側での登録を完了してforms.Closeを呼ぶ
    If Not 閭 AndAlso Not 閨 Then
      CloseCode = 12
      謇(Nothing, True)
    End If
  End Sub

#End Region

#Region "Rnet  と ezNet"

  Friend Overrides Sub 趺()

    If RunOptionSpecSubID.Equals("ncs") Then
      QS1 = True
      QS2 = True
      QS3 = True
    End If

  End Sub
#End Region

#Region "LocalHook Functions"

  ''' <summary>
  ''' MyBase.kz runs first; then each flag takes the lowest bit of itemStatusF (Mod 2) before the
  ''' value is halved (\= 2). For itemStatusF 5, binary 101, OptNoCursorLookahead is True, OptBit02
  ''' False and 鑞 True. Integer Mod and \ keep the sign, so for a negative value the remainders are
  ''' 0 or -1 and those bits read False. 孚 is decoded and then set to False.
  ''' </summary>
  Protected Overrides Sub kz(ByVal ssipK As Integer, ByVal itemStatusF As Integer, _
                                              ByVal TransFuncKF0 As Integer, ByVal TransFuncKF1 As Integer)
    MyBase.kz(ssipK, itemStatusF, TransFuncKF0, TransFuncKF1)
    OptNoCursorLookahead = itemStatusF Mod 2 = 1
    itemStatusF \= 2
    OptBit02 = itemStatusF Mod 2 = 1
    itemStatusF \= 2
    鑞 = itemStatusF Mod 2 = 1
    itemStatusF \= 2
    鑢 = itemStatusF Mod 2 = 1
    itemStatusF \= 2
    OptCursorInBatch = itemStatusF Mod 2 = 1
    itemStatusF \= 2
    鐚 = itemStatusF Mod 2 = 1
    itemStatusF \= 2
    鑛 = itemStatusF Mod 2 = 1
    itemStatusF \= 2
    OptBit08 = itemStatusF Mod 2 = 1
    itemStatusF \= 2
    鑄 = itemStatusF Mod 2 = 1
    itemStatusF \= 2
    鏗 = itemStatusF Mod 2 = 1
    itemStatusF \= 2
    鎔 = itemStatusF Mod 2 = 1
    itemStatusF \= 2
    OptUseExTx = itemStatusF Mod 2 = 1
    itemStatusF \= 2
    鑒 = itemStatusF Mod 2 = 1
    itemStatusF \= 2
    鑁 = itemStatusF Mod 2 = 1
    itemStatusF \= 2
    鐺 = itemStatusF Mod 2 = 1
    itemStatusF \= 2
    OptBit16 = itemStatusF Mod 2 = 1
    itemStatusF \= 2
    鐵 = itemStatusF Mod 2 = 1
    itemStatusF \= 2
    OptBit18 = itemStatusF Mod 2 = 1
    itemStatusF \= 2
    OptBit19 = itemStatusF Mod 2 = 1
    itemStatusF \= 2
    鐐 = itemStatusF Mod 2 = 1
    itemStatusF \= 2
    OptBit21 = itemStatusF Mod 2 = 1
    itemStatusF \= 2
    鐓 = itemStatusF Mod 2 = 1
    itemStatusF \= 2
    鐔 = itemStatusF Mod 2 = 1
    itemStatusF \= 2
    OptBit24 = itemStatusF Mod 2 = 1
    itemStatusF \= 2
    OptBit25 = itemStatusF Mod 2 = 1
    itemStatusF \= 2
    鏤 = itemStatusF Mod 2 = 1
    itemStatusF \= 2
    鐃 = itemStatusF Mod 2 = 1
    itemStatusF \= 2
    鍼 = itemStatusF Mod 2 = 1
    itemStatusF \= 2
    OptRetryOppositeDirection = itemStatusF Mod 2 = 1
    itemStatusF \= 2
    孚 = itemStatusF Mod 2 = 1
    孚 = False
    itemStatusF \= 2
    OptBit31 = itemStatusF Mod 2 = 1
    ' These two derived modes are recomputed on every kz call from 嫐 and the freshly decoded 鐺.
    If 嫐 Then
      BlockLayoutMode = True
    Else
      BlockLayoutMode = False
    End If
    If 鐺 Then
      BodyLinkMode = 1
    Else
      BodyLinkMode = 0
    End If

  End Sub

  ''' <summary>
  ''' Mode 3 disables appending of body rows whatever DeAppendable holds; 錣 applies the same rule to
  ''' the extended body.
  ''' </summary>
  Friend Function 錺() As Boolean
    If Mode = 3 Then
      Return False
    Else
      Return DeAppendable
    End If
  End Function

  Friend Function 錣() As Boolean
    If Mode = 3 Then
      Return False
    Else
      Return EDeAppendable
    End If
  End Function

  ''' <summary>
  ''' Returns 1 when a body exists and either 崗 is non-negative or appending is not allowed,
  ''' otherwise 0. The cursor code subtracts it from LastDe: with LastDe 6 and compensation 1, a
  ''' displayed row r is reachable only while r + TopDe &lt;= 5.
  ''' </summary>
  Friend Function GetDeCompensation() As Integer
    If BodyN > 0 Then
      If 崗 >= 0 OrElse Not 錺() Then
        Return 1
      End If
    End If
    Return 0
  End Function

  <EditorBrowsable(EditorBrowsableState.Never)> Public Function GetEDeCompensation() As Integer
    If EBodyN > 0 Then
      If 崕 >= 0 OrElse Not 錣() Then
        Return 1
      End If
    End If
    Return 0
  End Function

  ''' <summary>
  ''' Pattern shared by the za-gated wrappers below: when za has "L" at the given index, the hook
  ''' runs between nz and a closing call with the same code, and an exception goes to k1 and sets
  ''' the fallback WorkBool; without "L", WorkBool is simply True. Here the index is 46, the code
  ''' 147 and the fallback False.
  ''' </summary>
  Friend Overrides Sub 讌(ByVal pm_Flag As Boolean)
    If DOPL.祕(za, 46) = "L"c Then
      Try
        nz(147)
        WorkBool = jg(pm_Flag)
      Catch ex As System.Exception
        k1(147, ex)
        WorkBool = False
      End Try
      畴(147)
    Else
      WorkBool = True
    End If
  End Sub

  ''' <summary>
  ''' Same pattern with za index 47 and code 148; the result of hi, or False on error, goes to
  ''' WorkBool.
  ''' </summary>
  Friend Sub LocalFormFocusOut()
    If DOPL.祕(za, 47) = "L"c Then
      Try
        nz(148)
        WorkBool = hi()
      Catch ex As System.Exception
        k1(148, ex)
        WorkBool = False
      End Try
      畴(148)
    Else
      WorkBool = True
    End If
  End Sub

  ''' <summary>
  ''' Same pattern with za index 48 and code 149 for hq, with False on error.
  ''' </summary>
  Friend Sub DeviceAttributesChanged()
    If DOPL.祕(za, 48) = "L"c Then
      Try
        nz(149)
        WorkBool = hq()
      Catch ex As System.Exception
        k1(149, ex)
        WorkBool = False
      End Try
      畴(149)
    Else
      WorkBool = True
    End If
  End Sub

  ''' <summary>
  ''' Same pattern with za index 43, code 144 and hook gb, with False on error.
  ''' </summary>
  Friend Overrides Sub 讎()
    If DOPL.祕(za, 43) = "L"c Then
      Try
        nz(144)
        WorkBool = gb()
      Catch ex As System.Exception
        k1(144, ex)
        WorkBool = False
      End Try
      畴(144)
    Else
      WorkBool = True
    End If
  End Sub

  ''' <summary>
  ''' Wrapper for ka under code 210; an exception gives False, and 畴(210) runs in both cases because
  ''' it follows the Try block.
  ''' </summary>
  Friend Function 錮(ByVal pm_Char As Char, ByVal pm_Code As Short) As Boolean
    Dim result As Boolean
    Try
      疥(210)
      result = ka(pm_Char, pm_Code)
    Catch ex As System.Exception
      k1(210, ex)
      result = False
    End Try
    畴(210)
    Return result
  End Function

  ''' <summary>
  ''' Message-box hook: an exception makes the result Ok and clears 瘟, besides the k1 report.
  ''' </summary>
  Friend Overrides Function 豁(ByVal owner As System.Windows.Forms.IWin32Window, ByVal prompt As String, ByVal buttons As Microsoft.VisualBasic.MsgBoxStyle, ByVal title As String, ByVal defaultValue As Object) As Microsoft.VisualBasic.MsgBoxResult
    Dim result As Microsoft.VisualBasic.MsgBoxResult
    Try
      疥(211)
      result = kg(owner, prompt, buttons, title, defaultValue)
    Catch ex As System.Exception
      k1(211, ex)
      result = MsgBoxResult.Ok
      瘟 = False
    End Try
    畴(211)
    Return result
  End Function

  ''' <summary>
  ''' GenID is reset to -1 before kc runs, whatever kc returns; an exception from kc yields False.
  ''' </summary>
  Friend Overrides Function 譽(ByVal pm_Key As String) As Boolean
    GenID = -1
    Dim result As Boolean
    Try
      疥(212)
      result = kc(pm_Key)
    Catch ex As System.Exception
      k1(212, ex)
      result = False
    End Try
    畴(212)
    Return result
  End Function

  ''' <summary>
  ''' Copies 疔 into 疂 before the za-gated hook (index 34, code 135) and closes with 疉, the pairing
  ''' used by the wrappers here that make that copy.
  ''' </summary>
  Friend Sub 鍄()
    If DOPL.祕(za, 34) = "L"c Then
      疂 = 疔
      Try
        nz(135)
        WorkBool = g5()
      Catch ex As System.Exception
        k1(135, ex)
        WorkBool = False
      End Try
      疉(135)
    Else
      WorkBool = True
    End If
  End Sub

  Friend Sub 鋺()
    If DOPL.祕(za, 33) = "L"c Then
      疂 = 疔
      Try
        nz(134)
        WorkBool = g6()
      Catch ex As System.Exception
        k1(134, ex)
        WorkBool = False
      End Try
      疉(134)
    Else
      WorkBool = True
    End If
  End Sub

  ''' <summary>
  ''' Unlike the other za-gated wrappers, the result without "L" at index 25 is False.
  ''' </summary>
  Friend Sub CallSelectDetailOnMessageBoardMain()
    If DOPL.祕(za, 25) = "L"c Then
      疂 = 疔
      Try
        nz(126)
        WorkBool = g9()
      Catch ex As System.Exception
        k1(126, ex)
        WorkBool = False
      End Try
      疉(126)
    Else
      WorkBool = False
    End If
  End Sub

  ''' <summary>
  ''' Runs iu with InDriver raised, choosing 3 when 嬶 or 婉 is set and 2 otherwise. A change of Px
  ''' during the run counts as an error: the 6150 exception is caught right here and reported
  ''' through k1(202).
  ''' </summary>
  Friend Sub 鋩()
    Try
      疥(202)
      Dim savedPx As Integer = Px
      InDriver = True
      If 嬶 OrElse 婉 Then
        iu(3)
      Else
        iu(2)
      End If
      InDriver = False
      If Px <> savedPx Then
        Throw New WorkFrameException("6150,DerivedPx")
      End If
    Catch ex As System.Exception
      k1(202, ex)
    End Try
    畴(202)
  End Sub

  ''' <summary>
  ''' Same check as 鋩, but always iu(3) with DerivedByInitVal raised for the duration, and error
  ''' 6160 when Px moves.
  ''' </summary>
  Friend Overrides Sub 踈()
    Try
      疥(202)
      Dim savedPx As Integer = Px
      DerivedByInitVal = True
      InDriver = True
      iu(3)
      InDriver = False
      DerivedByInitVal = False
      If Px <> savedPx Then
        Throw New WorkFrameException("6160,DerivedPx")
      End If
    Catch ex As System.Exception
      k1(202, ex)
    End Try
    畴(202)
  End Sub

  ''' <summary>
  ''' 疝 receives ComLib.蕘 of the key and km the upper-cased key; any exception is reported with code
  ''' 109, which the menu and function-key variants share.
  ''' </summary>
  Friend Sub SetSenderName(ByVal pm_Key As String)
    If SelectDetailEnabled Then
      Try
        疝(ComLib.蕘(pm_Key))
        km(pm_Key.ToUpper)
      Catch ex As System.Exception
        k1(109, ex)
      End Try
    End If
  End Sub

  ''' <summary>
  ''' The menu and function-key variants pass fixed labels to 疝 in place of a key-derived name.
  ''' </summary>
  Friend Sub SetSenderMenu(ByVal pm_Key As Object)
    If SelectDetailEnabled Then
      Try
        疝("Some*MenuItem")
        ko(pm_Key)
      Catch ex As System.Exception
        k1(109, ex)
      End Try
    End If
  End Sub

  Friend Function 鉚(ByVal pm_W As Integer, ByVal pm_L As Integer) As Boolean
    Dim result As Boolean = False
    If SelectDetailEnabled Then
      Try
        疝("Some*FuncKey")
        result = kp(pm_W, pm_L)
      Catch ex As System.Exception
        k1(109, ex)
      End Try
    End If
    Return result
  End Function

  ''' <summary>
  ''' No closing call follows the hook here, and a failure sets WorkBool True rather than False.
  ''' </summary>
  Friend Overrides Sub 讖(ByVal pm_Value As Integer)
    Try
      疥(17)
      WorkBool = it(pm_Value)
    Catch ex As System.Exception
      k1(17, ex)
      WorkBool = True
    End Try
  End Sub

  Friend Sub 銛()
    Try
      疥(20)
      WorkBool = i5()
    Catch ex As System.Exception
      k1(20, ex)
      WorkBool = False
    End Try
  End Sub

  ''' <summary>
  ''' An exception from gg counts as True.
  ''' </summary>
  Friend Function CallAlterCheck() As Boolean
    疂 = 疔
    Dim result As Boolean
    Try
      nz(106)
      result = gg()
    Catch ex As System.Exception
      k1(106, ex)
      result = True
    End Try
    疉(106)
    Return result
  End Function

  ''' <summary>
  ''' Closes with 畴 when 疔 is unchanged after ij and with 疉 when ij changed it; savedPx keeps the
  ''' value from before the call for that test.
  ''' </summary>
  Friend Function 銖() As Object
    疂 = 疔
    Dim result As Object
    Dim savedPx As Integer = 疔
    Try
      疥(6)
      result = ij()
    Catch ex As System.Exception
      k1(6, ex)
      result = Nothing
    End Try
    If savedPx = 疔 Then
      畴(6)
    Else
      疉(6)
    End If
    Return result
  End Function

  Friend Overrides Sub 讓()
    If DOPL.祕(za, 31) = "L"c Then
      Try
        nz(132)
        WorkBool = gk()
      Catch ex As System.Exception
        k1(132, ex)
        WorkBool = True
      End Try
      畴(132)
    Else
      WorkBool = True
    End If
  End Sub

  ''' <summary>
  ''' Runs i6 only when z5 has "F" at the current Qx. A negative pm_Tx is shifted by 65536 before
  ''' the hook, so -3 arrives as 65533.
  ''' </summary>
  Friend Sub 皹(ByVal pm_Tx As Integer, ByVal pm_Char As Char)
    InInputDataOnSYMD = True
    If DOPL.祕(z5, Qx) = "F"c Then
      疂 = 疔
      Try
        疥(22)
        If pm_Tx < 0 Then
          pm_Tx = pm_Tx + 65536
        End If
        i6(pm_Tx, pm_Char)
      Catch ex As System.Exception
        k1(22, ex)
      End Try
      疉(22)
    End If
    InInputDataOnSYMD = False
  End Sub

  ''' <summary>
  ''' i7 runs for every key-down; g3 runs after it only when za has "L" at index 32. Each has its
  ''' own bracket, so an exception from i7 is reported and g3 is still tried.
  ''' </summary>
  Friend Sub CallKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
    疂 = 疔
    Try
      疥(21)
      i7(e)
    Catch ex As System.Exception
      k1(21, ex)
    End Try
    疉(21)
    If DOPL.祕(za, 32) = "L"c Then
      疂 = 疔
      Try
        nz(133)
        g3(e)
      Catch ex As System.Exception
        k1(133, ex)
      End Try
      疉(133)
    Else
      WorkBool = True
    End If
  End Sub

  ''' <summary>
  ''' A failing i8 yields -2, which MoveCursorTo treats as leaving the cursor where it is.
  ''' </summary>
  Friend Function CallNextCursorPosOnSYMD(ByVal pm_Tx As Integer) As Integer
    疂 = 疔
    Dim result As Integer
    Try
      疥(15)
      result = i8(pm_Tx)
    Catch ex As System.Exception
      k1(15, ex)
      result = -2
    End Try
    疉(15)
    Return result
  End Function

  ''' <summary>
  ''' Show sequence: load input-assist data, run g4, show the form, then run i9. When za has no "L"
  ''' at index 0, g4 is called directly, so its exceptions reach the caller instead of k1.
  ''' </summary>
  Friend Sub 皰()
    LoadInputAssist()
    If DOPL.祕(za, 0) = "L"c Then
      疂 = 疔
      Try
        nz(101)
        WorkBool = g4()
      Catch ex As System.Exception
        k1(101, ex)
        WorkBool = True
      End Try
      疉(101)
    Else
      WorkBool = g4()
    End If
    If Not SilentBatch Then
      ' Opacity is fixed before Visible is set: 0 for the popup mode, a fade through 0.10, 0.25,
      ' 0.40, 0.55, 0.70 and 0.85 ending at 0.99 when animated, otherwise fully opaque.
      If FadeInForPopupMode Then
        myForm.Opacity = 0.0
      ElseIf IsAnimated Then
        For i As Integer = 10 To 99 Step 15
          myForm.Opacity = i / 100
          myForm.Refresh()
        Next
        myForm.Opacity = 0.99
      Else
        myForm.Opacity = 1.0
      End If
      myForm.Visible = True
      ' A failure here is only logged through DOPL.碪, so showing the form goes on.
      Try
        DOPL.誄(DOPL.繚(myForm))
      Catch ex As System.Exception
        DOPL.碪(ex.ToString)
      End Try
    End If
    ' i9 is gated by the zb map rather than za, with code 1 and fallback True.
    If DOPL.祕(zb, 0) = "L"c Then
      疂 = 疔
      Try
        疥(1)
        WorkBool = i9()
      Catch ex As System.Exception
        k1(1, ex)
        WorkBool = True
      End Try
      疉(1)
    End If
  End Sub

  Friend Overrides Function 讙() As String
    Dim result As String
    Try
      疥(4)
      result = ix()
    Catch ex As System.Exception
      k1(4, ex)
      result = Nothing
    End Try
    畴(4)
    Return result
  End Function

  Friend Overrides Sub 讚()
    Try
      疥(7)
      j2()
    Catch ex As System.Exception
      k1(7, ex)
    End Try
    畴(7)
  End Sub

  ''' <summary>
  ''' All conditions must hold: TypeA 67, 嚀 0, 嚆 1, iImeMode 45 or 68, 嚊 False, a non-negative Tx,
  ''' and a text box IME mode of Off or Disable. Any other case returns False.
  ''' </summary>
  Friend Function IsInputAssistTarget(ByVal pm_TextBox As System.Windows.Forms.TextBox, ByVal pm_Item As ItemBase) As Boolean
    If pm_Item.TypeA = 67 AndAlso pm_Item.嚀 = 0 AndAlso pm_Item.嚆 = 1 Then
      If pm_Item.iImeMode = 45 OrElse pm_Item.iImeMode = 68 Then
        If Not pm_Item.嚊 AndAlso Tx >= 0 Then
          If pm_TextBox.ImeMode.Equals(System.Windows.Forms.ImeMode.Off) OrElse pm_TextBox.ImeMode.Equals(System.Windows.Forms.ImeMode.Disable) Then
            Return True
          End If
        End If
      End If
    End If
    Return False
  End Function

  ''' <summary>
  ''' Requires Tx to index ControlsA. The typed text is recorded for input assist only when
  ''' CheckCode is 0; then, if zw has "R" at Qx, i3 runs with 瘢 raised and receives CheckCode and 宀.
  ''' No closing bracket call follows.
  ''' </summary>
  Friend Sub 皙()
    Dim ctl As System.Windows.Forms.Control = ControlsA(Tx)
    If TypeOf ctl Is System.Windows.Forms.TextBox Then
      Dim textBox1 As System.Windows.Forms.TextBox = CType(ctl, System.Windows.Forms.TextBox)
      Dim item As ItemBase = nb(Px)
      If CheckCode = 0 AndAlso IsInputAssistTarget(textBox1, item) Then
        AddInputAssistEntry(item, textBox1)
      End If
    End If
    If DOPL.祕(zw, Qx) = "R"c Then
      Try
        疥(39)
        瘢 = True
        WorkBool = i3(CheckCode, 宀)
        瘢 = False
      Catch ex As System.Exception
        k1(39, ex)
        WorkBool = True
      End Try
    End If
  End Sub

  Friend Overrides Function 谺(ByVal pm_Code As Integer, ByVal pm_Value As Integer) As String
    Dim result As String
    Try
      疥(16)
      result = iz(pm_Value)
    Catch ex As System.Exception
      k1(16, ex)
      result = Nothing
    End Try
    畴(16)
    Return result
  End Function

  Friend Overrides Sub 讒()
    疂 = 疔
    Try
      疥(5)
      j3()
    Catch ex As System.Exception
      k1(5, ex)
    End Try
    疉(5)
  End Sub

  ''' <summary>
  ''' Runs ia only when z3 has "s" at the current Qx; otherwise it returns False without a bracket.
  ''' </summary>
  Friend Function 皓() As Boolean
    Dim result As Boolean = False
    Dim z3Char As Char = DOPL.祕(z3, Qx)
    If z3Char = "s"c Then
      Try
        疥(3)
        result = ia()
      Catch ex As System.Exception
        k1(3, ex)
        result = False
      End Try
      畴(3)
    End If
    Return result
  End Function

  ''' <summary>
  ''' Repeats ki while gd returns True, keeping only the last result in 閼. With the default gd,
  ''' which returns False, ki is never called. An exception from either ends the loop and is
  ''' reported under code 122.
  ''' </summary>
  Friend Sub 皖()
    疂 = 疔
    Try
      nz(122)
      Do While gd()
        閼 = ki()
      Loop
    Catch ex As System.Exception
      k1(122, ex)
    End Try
    疉(122)
  End Sub

#End Region

#Region "Cursor"

  ''' <summary>
  ''' Nothing happens when 嫐 is set and DOPL.繿(myForm) is False; the two-argument overload and
  ''' SetCursorInitial use the same test.
  ''' </summary>
  Public Sub SetCursor(ByVal pm_Cursor As Integer)
    If 嫐 AndAlso Not DOPL.繿(myForm) Then
    Else
      Select Case pm_Cursor
        Case CURSOR_IncompletePx
          ' With no 對, 專 decides: if it lies in the body or extended body, the row holding it is
          ' scrolled into view through 貶 or 賈 with True; otherwise the cursor is refreshed in
          ' place. Example: BodyPx 10, BodyV 4, 專 23 scrolls to row (23 - 10) \ 4 = 3.
          If 對 = -1 Then
            If 專 >= 0 AndAlso 專 >= BodyPx AndAlso 專 < TailPx Then
              If 專 < EBodyPx Then
                貶((專 - BodyPx) \ BodyV, True)
              Else
                賈((專 - EBodyPx) \ EBodyV, True)
              End If
            Else
              SetCursorCurrent()
            End If
          Else
            ' For TypeA 82, 114 and 75 the cursor steps back from Tx; for other types it goes to
            ' the control of 對, scrolling first when that item is off screen, and throws 95810
            ' when no region can show it.
            Dim typeA As Short = nb(對).TypeA
            If typeA = 82 OrElse typeA = 114 Then
              CursorDirection = 2
              WorkBool = CursorPrev(Tx)
            ElseIf typeA = 75 Then
              CursorDirection = 2
              WorkBool = CursorPrev(Tx)
            Else
              Dim newTx As Integer = 贄(對)
              If newTx >= 0 Then
                MoveCursorTo(newTx)
              ElseIf BodyN > 0 AndAlso 對 < EBodyPx Then
                貶((對 - BodyPx) \ BodyV, False)
                MoveCursorTo(贄(對))
              ElseIf EBodyN > 0 AndAlso 對 >= EBodyPx Then
                賈((對 - EBodyPx) \ EBodyV, False)
                MoveCursorTo(贄(對))
              Else
                Throw New WorkFrameException("95810,SetCursor")
              End If
            End If
          End If
        Case CURSOR_CurrentPosition
          ' A negative Px or Tx releases focus; TypeA 82 or 114 steps back instead of staying.
          If Px < 0 Then
            FocusTx(-1)
          Else
            Dim item As ItemBase = nb(Px)
            If Tx < 0 Then
              FocusTx(-1)
            ElseIf item.TypeA = 82 OrElse item.TypeA = 114 Then
              CursorDirection = 2
              WorkBool = CursorPrev(Tx)
            Else
              SetCursorCurrent()
            End If
          End If
        Case CURSOR_InitialPosition
          SetCursorInitial()
        Case CURSOR_Release
          FocusTx(-1)
        Case CURSOR_Next
          CursorNext(Tx)
        Case CURSOR_Prev
          CursorPrev(Tx)
        Case CURSOR_ExTx
          MoveCursorTo(ExTx)
        Case CURSOR_SavedTx
          MoveCursorTo(SavedTx)
        Case CURSOR_Pending
          MoveCursorTo(PendingTx)
          PendingTx = -1
        Case CURSOR_SavedPx
          ' Moves to the control that shows 疔 and clears it; when 疔 has no control on screen, 贄
          ' gives -1 and MoveCursorTo releases focus unless the z6 hook picks another target.
          If 疔 <> -1 Then
            MoveCursorTo(贄(疔))
            疔 = -1
          End If
        Case CURSOR_Nothing, CURSOR_Keep
        Case Else
          Throw New WorkFrameException("95820,SetCursor")
      End Select
    End If
  End Sub

  ''' <summary>
  ''' Returns the result of CursorNext or CursorPrev from pm_Tx; False when the 嫐 test blocks cursor
  ''' moves, and any other code throws 95830.
  ''' </summary>
  Public Function SetCursor(ByVal pm_Cursor As Integer, ByVal pm_Tx As Integer) As Boolean
    If 嫐 AndAlso Not DOPL.繿(myForm) Then
      Return False
    Else
      Select Case pm_Cursor
        Case CURSOR_Next
          Return CursorNext(pm_Tx)
        Case CURSOR_Prev
          Return CursorPrev(pm_Tx)
        Case Else
          Throw New WorkFrameException("95830,SetCursor")
      End Select
    End If
  End Function

  ''' <summary>
  ''' Mode 3 without OptCursorInBatch releases focus. With no current Tx, the form takes focus
  ''' unless focus already sits in FocusSinkTextBox, in which case the first focusable control is
  ''' chosen; with a current Tx, 癬 picks a target and the form takes focus when it finds none.
  ''' </summary>
  Private Sub SetCursorInitial()
    If 嫐 AndAlso Not DOPL.繿(myForm) Then
    Else
      CursorDirection = 1
      癶 = False
      If Not OptCursorInBatch AndAlso Mode = 3 Then
        FocusTx(-1)
      ElseIf Tx < 0 Then
        If DOPL.龝(myForm) Is Nothing Then
          FocusTx(10000)
        ElseIf DOPL.稾(DOPL.龝(myForm)) <> DOPL.稾(FocusSinkTextBox()) Then
          FocusTx(10000)
        Else
          WorkBool = CursorNext(-1)
        End If
      ElseIf Not 癬() Then
        FocusTx(10000)
      End If
    End If
  End Sub

  ''' <summary>
  ''' First scrolls the body and then the extended body so that the first record row holding an item
  ''' with StatusC 2 is displayed, then scans every Tx for a target. de starts at 1000 as a marker
  ''' that no body row was found.
  ''' </summary>
  Friend Function 癬() As Boolean
    Dim px1 As Integer
    Dim found As Boolean
    Dim candidate As Integer
    Dim t As Integer
    Dim de As Integer = 1000
    If 嫐 AndAlso BodyN > 0 Then
      For px1 = BodyPx To BodyPx + BodyV * LastDe - 1
        If nb(px1).StatusC = 2 Then
          de = (px1 - BodyPx) \ BodyV
          ' A row past MaxDspC or above TopDe is scrolled to; a row already on screen leaves the
          ' scroll position alone.
          If de > MaxDspC Then
            貶(de, False)
          ElseIf de < TopDe Then
            貶(de, False)
          End If
          Exit For
        End If
      Next
    End If
    If 嫐 AndAlso EBodyN > 0 Then
      For px1 = EBodyPx To EBodyPx + EBodyV * LastEDe - 1
        If nb(px1).StatusC = 2 Then
          Dim ede As Integer = (px1 - EBodyPx) \ EBodyV
          ' In linked mode extended-body rows scroll through 貶 too, and the search stops once the
          ' row reaches the body row already found.
          If 鐺 Then
            If ede >= de Then
              Exit For
            End If
            If ede > MaxEDspC OrElse de <> 1000 Then
              貶(ede, False)
            ElseIf ede < TopDe Then
              貶(ede, False)
            End If
          ElseIf ede > MaxEDspC Then
            賈(ede, False)
          ElseIf ede < TopEDe Then
            賈(ede, False)
          End If
          Exit For
        End If
      Next
    End If
    found = False
    candidate = -1
    ' Only items with StatusC 2 to 5, TypeA 67, 73, 75 or 86, and both 啅 and 啜 True are
    ' considered. The first with StatusC 2 wins at once; otherwise the first candidate in Tx order
    ' is used. In block mode items outside ActiveBlockNo are skipped, a StatusC 2 item whose 嚔 is
    ' not 2 wins, and the first with 嚔 2 replaces any earlier candidate.
    For t = 0 To ControlsC - 1
      px1 = 鑷(t)
      Dim item As ItemBase = nb(px1)
      If 嫐 AndAlso DOPL.祟(婬) = "1"c AndAlso item.噫 <> ActiveBlockNo Then
        Continue For
      End If
      If item.StatusC >= 2 AndAlso item.StatusC <= 5 Then
        Select Case item.TypeA
          Case 67, 73, 75, 86
          Case Else
            Continue For
        End Select
        If item.啅() AndAlso item.啜() Then
          If 嫐 AndAlso DOPL.祟(婬) = "1"c Then
            If item.StatusC < 1 OrElse item.StatusC >= 6 Then
              If item.StatusC <> item.嚔 Then
                Throw New WorkFrameException("55,StatusF")
              End If
            End If
            If item.StatusC = 2 AndAlso item.嚔 <> 2 Then
              MoveCursorTo(t)
              Return True
            End If
            If Not found AndAlso item.StatusC = 2 AndAlso item.嚔 = 2 Then
              found = True
              candidate = t
            ElseIf Not found AndAlso candidate = -1 Then
              candidate = t
            End If
          Else
            If item.StatusC = 2 Then
              MoveCursorTo(t)
              Return True
            End If
            If candidate = -1 Then
              candidate = t
            End If
          End If
        End If
      End If
    Next
    If candidate >= 0 Then
      MoveCursorTo(candidate)
      Return True
    Else
      Return False
    End If
  End Function

  ''' <summary>
  ''' With CursorSet nothing changes; an out-of-range or unfocusable Tx falls back to the initial
  ''' cursor rule.
  ''' </summary>
  Private Sub SetCursorCurrent()
    If CursorSet Then
    ElseIf Tx >= 0 AndAlso Tx < ControlsC AndAlso IsFocusable(Tx) Then
      FocusTx(Tx)
    Else
      SetCursorInitial()
    End If
  End Sub

  ''' <summary>
  ''' -1 and 10000 go to SetFocusTo like any Tx. When focus is released while it sits in
  ''' FocusSinkTextBox outside Mode 3, ActivatedCursorPosition is reset to -1 first.
  ''' </summary>
  Friend Sub FocusTx(ByVal pm_Tx As Integer)
    If Not CursorSet Then
      If DOPL.龝(myForm) Is Nothing Then
      ElseIf DOPL.稾(DOPL.龝(myForm)) = DOPL.稾(FocusSinkTextBox()) AndAlso pm_Tx = -1 Then
        If Mode <> 3 Then
          ActivatedCursorPosition = -1
        End If
      End If
      SetFocusTo(pm_Tx)
    End If
  End Sub

  ''' <summary>
  ''' Rejects a body or extended-body control whose record row lies past LastDe minus the
  ''' compensation. Example: TopDe 3, LastDe 6, compensation 1: display row 2 gives 5 and is
  ''' allowed, row 3 gives 6 and is rejected. TypeA 79, 82 and 114 are never targets; otherwise
  ''' IsFocusable decides, and -2 is accepted outright.
  ''' </summary>
  Friend Function 癪(ByVal pm_TypeA As Integer, ByVal pm_Tx As Integer) As Boolean
    If pm_Tx < BodyTx Then
    ElseIf pm_Tx < EBodyTx Then
      Dim de As Integer = (pm_Tx - BodyTx) \ BodyN
      Dim comp As Integer = GetDeCompensation()
      If de + TopDe > LastDe - comp Then
        Return False
      End If
    ElseIf pm_Tx < TailTx Then
      Dim ede As Integer = (pm_Tx - EBodyTx) \ EBodyN
      Dim eComp As Integer = GetEDeCompensation()
      If ede + TopEDe > LastEDe - eComp Then
        Return False
      End If
    End If
    If pm_Tx = -2 Then
      Return True
    Else
      If pm_TypeA = 79 OrElse pm_TypeA = 82 OrElse pm_TypeA = 114 Then
        Return False
      End If
      If pm_TypeA = 75 Then
        If IsFocusable(pm_Tx) Then
          Return True
        Else
          Return False
        End If
      ElseIf IsFocusable(pm_Tx) Then
        Return True
      Else
        Return False
      End If
    End If
  End Function

  ''' <summary>
  ''' Scans Px values from the item after pm_Tx's (or from Px 0 when pm_Tx is -1) with the given
  ''' step up to TailPx, then the tail items up to PrpC. An item counts when 啗 is True and TypeA is
  ''' not 82 or 114; for TypeA 75 the answer comes from IsFocusable(pm_Tx), and in the tail a TypeA
  ''' 75 that fails it ends the search with False.
  ''' </summary>
  Private Function ExistsNextItem(ByVal pm_Tx As Integer, ByVal pm_Step As Integer) As Boolean
    Dim px1 As Integer
    If pm_Tx = -1 Then
      pm_Tx = 0
      px1 = 0
    Else
      px1 = 鑷(pm_Tx) + pm_Step
    End If
    Do While px1 < TailPx
      Dim item As ItemBase = nb(px1)
      If item.啗() Then
        If item.TypeA = 82 OrElse item.TypeA = 114 Then
        ElseIf item.TypeA = 75 Then
          If IsFocusable(pm_Tx) Then
            Return True
          End If
        Else
          Return True
        End If
      End If
      px1 += pm_Step
    Loop
    If pm_Tx < TailTx Then
      px1 = TailPx
    Else
      px1 = 鑷(pm_Tx) + 1
    End If
    Do While px1 < PrpC
      Dim tailItem As ItemBase = nb(px1)
      If tailItem.啗() Then
        If tailItem.TypeA = 82 OrElse tailItem.TypeA = 114 Then
        ElseIf tailItem.TypeA = 75 Then
          If IsFocusable(pm_Tx) Then
            Return True
          End If
          Return False
        Else
          Return True
        End If
      End If
      px1 += 1
    Loop
    Return False
  End Function

  ''' <summary>
  ''' Lookahead that tells callers whether the next reachable item lies in the current region: the
  ''' forward search returns PrpC and the backward search -1 when nothing qualifies. TypeA 79, 82
  ''' and 114 are skipped, TypeA 75 depends on IsFocusable(pm_Tx), and in block mode only items of
  ''' ActiveBlockNo count. A step of 0 examines a single Px.
  ''' </summary>
  Private Function FindNextPx(ByVal pm_Tx As Integer, ByVal pm_Step As Integer) As Integer
    Dim px1 As Integer
    If pm_Step >= 0 Then
      If pm_Tx < ControlsC Then
        If pm_Tx < 0 Then
          px1 = 0
        Else
          px1 = 鑷(pm_Tx) + pm_Step
        End If
        Do While px1 < PrpC
          Dim item As ItemBase = nb(px1)
          If item.TypeA = 79 OrElse item.TypeA = 82 OrElse item.TypeA = 114 Then
          ElseIf item.TypeA = 75 Then
            If IsFocusable(pm_Tx) Then
              Return px1
            End If
          ElseIf item.啗() Then
            If 嫐 Then
              If item.噫 = ActiveBlockNo Then
                Return px1
              End If
            Else
              Return px1
            End If
          End If
          px1 += pm_Step
          If pm_Step = 0 Then
            Exit Do
          End If
        Loop
      End If
      Return PrpC
    Else
      ' A backward search from a negative pm_Tx returns -1 at once; from ControlsC or beyond it
      ' starts at the last Px.
      If pm_Tx >= 0 Then
        If pm_Tx < ControlsC Then
          px1 = 鑷(pm_Tx) + pm_Step
        Else
          px1 = PrpC - 1
        End If
        Do While px1 >= 0
          Dim item As ItemBase = nb(px1)
          If item.TypeA = 79 OrElse item.TypeA = 82 OrElse item.TypeA = 114 Then
          ElseIf item.TypeA = 75 Then
            If IsFocusable(pm_Tx) Then
              Return px1
            End If
          ElseIf item.啗() Then
            If 嫐 Then
              If item.噫 = ActiveBlockNo Then
                Return px1
              End If
            Else
              Return px1
            End If
          End If
          px1 += pm_Step
        Loop
      End If
      Return -1
    End If
  End Function

  ''' <summary>
  ''' Resolves the final target, then focuses it. The z6 hook for the current item may replace the
  ''' target: -2 keeps the cursor and -1 keeps pm_Tx. A target outside 0 to ControlsC - 1 releases
  ''' focus and returns -1; a target past LastDe or LastEDe, with 啗 False, or not focusable falls
  ''' back to pm_Tx.
  ''' </summary>
  Friend Function MoveCursorTo(ByVal pm_Tx As Integer) As Integer
    Dim result, px1, de, newTx As Integer
    If SkipNextCursorHook Then
      newTx = pm_Tx
    ElseIf Tx >= 0 AndAlso Tx < ControlsC Then
      Dim hook As Char = DOPL.祕(z6, GetQxFromPx(鑷(Tx)))
      If hook = "n"c Then
        newTx = CallNextCursorPosOnSYMD(Tx)
      Else
        newTx = pm_Tx
      End If
    Else
      newTx = pm_Tx
    End If
    SkipNextCursorHook = False
    If newTx = -2 Then
      result = Tx
    Else
      If newTx = -1 Then
        newTx = pm_Tx
      End If
      If newTx < 0 OrElse newTx >= ControlsC Then
        If Not CursorSet Then
          FocusTx(-1)
          result = -1
        Else
          result = Tx
        End If
      Else
        px1 = 鑷(newTx)
        If px1 < BodyPx Then
        ElseIf px1 < EBodyPx Then
          de = (px1 - BodyPx) \ BodyV
          If de > LastDe Then
            newTx = pm_Tx
          End If
        ElseIf px1 < TailPx Then
          de = (px1 - EBodyPx) \ EBodyV
          If de > LastEDe Then
            newTx = pm_Tx
          End If
        End If
        If Not nb(px1).啗() Then
          newTx = pm_Tx
        ElseIf Not IsFocusable(newTx) Then
          newTx = pm_Tx
        End If
        ' Re-focusing the same Tx returns -1; a real move turns off the tab stop of
        ' FocusSinkTextBox, records the target in 癲 and hands it to 證, returning Tx as read after
        ' 證.
        If newTx = Tx Then
          If Not CursorSet Then
            FocusTx(newTx)
            result = -1
          Else
            result = Tx
          End If
        Else
          FormPlatform.SetCtTabStop(FocusSinkTextBox(), False)
          If Not CursorSet Then
            癲 = newTx
            證(newTx)
          End If
          result = Tx
        End If
      End If
    End If
    Return result
  End Function

  ''' <summary>
  ''' Moves forward from pm_Tx to the next control accepted by 癪, scrolling the body or extended
  ''' body one row when the walk reaches the end of the displayed rows. Mode 3 without
  ''' OptCursorInBatch only focuses the form and reports True. With a body or extended body present,
  ''' the absence of any later selectable item returns False at once.
  ''' </summary>
  Friend Function CursorNext(ByVal pm_Tx As Integer) As Boolean
    疚("CursorNext")
    Dim eComp, t, nextPx As Integer
    Dim comp As Integer = GetDeCompensation()
    eComp = GetEDeCompensation()
    If Not OptCursorInBatch AndAlso Mode = 3 Then
      FocusTx(10000)
      Return True
    Else
      t = pm_Tx
      If BodyN > 0 OrElse EBodyN > 0 Then
        If Not ExistsNextItem(t, 1) Then
          Return False
        End If
      End If
      nextPx = 0
      If Not OptNoCursorLookahead Then
        nextPx = FindNextPx(t, 1)
      End If
      Do While t < ControlsC
        If BodyN = 0 AndAlso EBodyN = 0 Then
          t += 1
        End If
        If BodyN > 0 Then
          t += 1
          ' Block skipping when 發 is 6: at each row start after the first, t jumps to the next
          ' block. Example: BodyN 2, MaxDspC 5, BodyBlockCount 2 gives a block of 2 * 6 \ 3 = 4
          ' controls, so t advances 4 - 2 = 2 more; True is returned when that jump would pass
          ' EBodyTx.
          If BodyBlockCount > 0 AndAlso (t - BodyTx) Mod BodyN = 0 AndAlso t > BodyTx AndAlso 發 = 6 Then
            If t + BodyN * (MaxDspC + 1) \ (BodyBlockCount + 1) > EBodyTx Then
              Return True
            End If
            t = t + (BodyN * (MaxDspC + 1) \ (BodyBlockCount + 1) - BodyN)
          End If
          If Not OptNoCursorLookahead AndAlso t = BodyTx Then
            nextPx = FindNextPx(t, 1)
          End If
          ' At the end of the displayed rows, if the lookahead finds the next item still in the
          ' body and the body can scroll, one row is scrolled in and t goes back BodyN to the
          ' first control of the new last row. Example: BodyTx 4, BodyN 3, five rows, BodyEndTx
          ' 19: TopDe goes from 0 to 1 and t becomes 16. A row past the limit or a failed scroll
          ' moves on to EBodyTx.
          If t = BodyEndTx Then
            If OptNoCursorLookahead OrElse nextPx < EBodyPx Then
              If TopDe < MaxDe - MaxDspC Then
                If (t - BodyTx) \ BodyN + TopDe > LastDe - comp Then
                  t = EBodyTx
                Else
                  Dim oldTopDe As Integer = TopDe
                  貶(TopDe + 1, False)
                  If TopDe = oldTopDe + 1 Then
                    t = t - BodyN
                  Else
                    t = EBodyTx
                  End If
                End If
              End If
            End If
          End If
          ' Any body position whose record row exceeds LastDe minus compensation skips to the
          ' extended body.
          If t >= BodyTx AndAlso t < EBodyTx AndAlso (t - BodyTx) \ BodyN + TopDe > LastDe - comp Then
            t = EBodyTx
          End If
        End If
        ' The same walk for the extended body with EBodyN, TopEDe, MaxEDspC, EBodyBlockCount and
        ' 賈; t advances here only when there is no body, since the body step already advanced it.
        If EBodyN > 0 Then
          If BodyN = 0 Then
            t += 1
          End If
          If EBodyBlockCount > 0 AndAlso (t - EBodyTx) Mod EBodyN = 0 AndAlso t > EBodyTx AndAlso 發 = 6 Then
            If t + EBodyN * (MaxEDspC + 1) \ (EBodyBlockCount + 1) > TailTx Then
              Return True
            End If
            t = t + (EBodyN * (MaxEDspC + 1) \ (EBodyBlockCount + 1) - EBodyN)
          End If
          If Not OptNoCursorLookahead AndAlso t = EBodyTx Then
            nextPx = FindNextPx(t, 1)
          End If
          If t = EBodyEndTx Then
            If OptNoCursorLookahead OrElse nextPx < TailPx Then
              If TopEDe < MaxEDe - MaxEDspC Then
                If (t - EBodyTx) \ EBodyN + TopEDe > LastEDe - eComp Then
                  t = TailTx
                Else
                  Dim oldTopEDe As Integer = TopEDe
                  賈(TopEDe + 1, False)
                  If TopEDe = oldTopEDe + 1 Then
                    t = t - EBodyN
                  Else
                    t = TailTx
                  End If
                End If
              End If
            End If
          End If
          If t >= EBodyTx AndAlso t < TailTx AndAlso (t - EBodyTx) \ EBodyN + TopEDe > LastEDe - eComp Then
            t = TailTx
          End If
        End If
        ' When 癪 accepts t, success is judged by whether Tx changed; if it did not, False is
        ' returned when the old position's region forbids appending, otherwise True.
        If t < ControlsC AndAlso 癪(nb(鑷(t)).TypeA, t) Then
          Dim oldTx As Integer = Tx
          Dim movedTx As Integer = MoveCursorTo(t)
          If movedTx <> oldTx Then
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
    End If
  End Function

  ''' <summary>
  ''' Backward counterpart of CursorNext. From TailTx it enters the last displayed extended-body row
  ''' within LastEDe minus compensation, and from EBodyTx the last body row, scanning each row left
  ''' to right and moving up a row at a time, scrolling up when the top is passed.
  ''' </summary>
  Friend Function CursorPrev(ByVal pm_Tx As Integer) As Boolean
    Dim eComp, t, prevPx As Integer
    Dim comp As Integer = GetDeCompensation()
    eComp = GetEDeCompensation()
    If Not OptCursorInBatch AndAlso Mode = 3 Then
      FocusTx(10000)
      Return True
    Else
      t = pm_Tx
      prevPx = 0
      If Not OptNoCursorLookahead Then
        prevPx = FindNextPx(t, -1)
      End If
      Do While t >= 0
        If BodyN = 0 AndAlso EBodyN = 0 Then
          t -= 1
        End If
        If EBodyN > 0 Then
          If t = TailTx AndAlso (OptNoCursorLookahead OrElse prevPx >= EBodyPx) Then
            t = EBodyEndTx - EBodyN
            Dim lastETx As Integer = EBodyTx + (LastEDe - eComp - TopEDe) * EBodyN
            If lastETx < t Then
              t = lastETx
            End If
            If t >= EBodyTx Then
              ' t += 1 walks along a row; on reaching the next row start, subtracting 2 * EBodyN
              ' moves to the previous row's start. Example: EBodyTx 20, EBodyN 3, start 26: 26,
              ' 27, 28, then 29 becomes 23. Falling below EBodyTx with TopEDe above 0 scrolls one
              ' row up and puts t back on the top row.
              Do
                If 癪(nb(鑷(t)).TypeA, t) Then
                  MoveCursorTo(t)
                  Return True
                End If
                t += 1
                If (t - EBodyTx) Mod EBodyN = 0 Then
                  t = t - (EBodyN + EBodyN)
                End If
                If t < EBodyTx AndAlso TopEDe > 0 Then
                  賈(TopEDe - 1, False)
                  t = t + EBodyN
                End If
              Loop Until t < EBodyTx
            End If
            t = BodyEndTx - 1
          Else
            If EBodyBlockCount > 0 AndAlso (t - EBodyTx) Mod EBodyN = 0 AndAlso t >= EBodyTx Then
              If t - EBodyN * (MaxEDspC + 1) \ (EBodyBlockCount + 1) < EBodyTx Then
                Return True
              End If
              t = t + (EBodyN - EBodyN * (MaxEDspC + 1) \ (EBodyBlockCount + 1))
            End If
            t -= 1
          End If
          If t = EBodyTx - 1 AndAlso TopEDe > 0 Then
            If OptNoCursorLookahead OrElse prevPx >= EBodyPx Then
              賈(TopEDe - 1, False)
              t = t + EBodyN
            End If
          End If
        End If
        If BodyN > 0 Then
          ' Adds back the step the extended-body branch already took, so the body branch applies
          ' its own decrement or jump.
          If EBodyN > 0 Then
            t += 1
          End If
          If t = EBodyTx AndAlso (OptNoCursorLookahead OrElse prevPx >= BodyPx) Then
            t = BodyEndTx - BodyN
            Dim lastTx As Integer = BodyTx + (LastDe - comp - TopDe) * BodyN
            If lastTx < t Then
              t = lastTx
            End If
            If t >= BodyTx Then
              Do
                If 癪(nb(鑷(t)).TypeA, t) Then
                  MoveCursorTo(t)
                  Return True
                End If
                t += 1
                If (t - BodyTx) Mod BodyN = 0 Then
                  t = t - (BodyN + BodyN)
                End If
                If t < BodyTx AndAlso TopDe > 0 Then
                  貶(TopDe - 1, False)
                  t = t + BodyN
                End If
              Loop Until t < BodyTx
            End If
            t = BodyTx - 1
          Else
            If BodyBlockCount > 0 AndAlso (t - BodyTx) Mod BodyN = 0 AndAlso t >= BodyTx Then
              If t - BodyN * (MaxDspC + 1) \ (BodyBlockCount + 1) < BodyTx Then
                Return True
              End If
              t = t + (BodyN - BodyN * (MaxDspC + 1) \ (BodyBlockCount + 1))
            End If
            t -= 1
          End If
          If t = BodyTx - 1 AndAlso TopDe > 0 Then
            If OptNoCursorLookahead OrElse prevPx >= BodyPx Then
              貶(TopDe - 1, False)
              t = t + BodyN
            End If
          End If
        End If
        If t >= 0 AndAlso 癪(nb(鑷(t)).TypeA, t) Then
          MoveCursorTo(t)
          Return True
        End If
      Loop
      Return False
    End If
  End Function

  ''' <summary>
  ''' Chooses the cursor move from 發: 2 goes to the first control, 3 to the last, 4 up with the
  ''' first as fallback, 5 down with the last as fallback, 6 forward with the last as fallback and 7
  ''' back with the first as fallback, releasing focus when both fail. Other values move in
  ''' CursorDirection.
  ''' </summary>
  Friend Function 癡(ByVal pm_Flag As Boolean) As Boolean
    Dim moved As Boolean = True
    Select Case 發
      Case 2
        If Not CursorNext(-1) Then
          FocusTx(-1)
        End If
        Return True
      Case 3
        If Not CursorPrev(ControlsC) Then
          FocusTx(-1)
        End If
        Return True
      Case 4
        VerticalMoving = True
        If Not 癆(Tx) AndAlso Not CursorNext(-1) Then
          FocusTx(-1)
        End If
        VerticalMoving = False
        Return True
      Case 5
        VerticalMoving = True
        If Not CursorDown(Tx) AndAlso Not CursorPrev(ControlsC) Then
          FocusTx(-1)
        End If
        VerticalMoving = False
        Return True
      Case 6
        If Not CursorNext(Tx) AndAlso Not CursorPrev(ControlsC) Then
          FocusTx(-1)
        End If
        Return True
      Case 7
        If Not CursorPrev(Tx) AndAlso Not CursorNext(-1) Then
          FocusTx(-1)
        End If
        Return True
      Case Else
        ' With OptRetryOppositeDirection and 發 10, a failed move is retried in the opposite
        ' direction and CursorDirection ends matching the direction that worked; when both fail it
        ' is set back to the first direction tried, with 0 ending as 1, and an unknown direction
        ' throws 95290.
        If OptRetryOppositeDirection AndAlso 發 = 10 Then
          Select Case CursorDirection
            Case 0, 1
              If CursorNext(Tx) Then
                CursorDirection = 1
                Return True
              End If
              CursorDirection = 2
              If CursorPrev(Tx) Then
                CursorDirection = 2
                Return True
              End If
              CursorDirection = 1
              癶 = False
              Return False
            Case 2
              If CursorPrev(Tx) Then
                CursorDirection = 2
                Return True
              End If
              CursorDirection = 1
              癶 = False
              If CursorNext(Tx) Then
                CursorDirection = 1
                癶 = False
                Return True
              End If
              CursorDirection = 2
              Return False
            Case 3
              If CursorDown(Tx) Then
                CursorDirection = 3
                Return True
              End If
              CursorDirection = 4
              If 癆(Tx) Then
                CursorDirection = 4
                Return True
              End If
              CursorDirection = 3
              Return False
            Case 4
              If 癆(Tx) Then
                CursorDirection = 4
                Return True
              End If
              CursorDirection = 3
              If CursorDown(Tx) Then
                CursorDirection = 3
                Return True
              End If
              CursorDirection = 4
              Return False
            Case Else
              Throw New WorkFrameException("95290,CursorSetDelayed")
          End Select
        End If
        moved = True
        Dim savedDirection As Integer
        ' Fallback rule: forward for direction 0 or 1, wrapping to the first control when 發 is 1;
        ' backward for 2, wrapping to the first control when 發 is 0 and to the last when 發 is 1; 3
        ' is down and 4 up. CursorDirection is restored after forward and backward moves.
        Select Case CursorDirection
          Case 0, 1
            savedDirection = CursorDirection
            moved = CursorNext(Tx)
            If 發 = 1 AndAlso Not moved Then
              moved = CursorNext(-1)
            End If
            CursorDirection = savedDirection
          Case 2
            savedDirection = CursorDirection
            moved = CursorPrev(Tx)
            If 發 = 0 AndAlso Not moved Then
              moved = CursorNext(-1)
            End If
            If 發 = 1 AndAlso Not moved Then
              moved = CursorPrev(ControlsC)
            End If
            CursorDirection = savedDirection
          Case 3
            moved = CursorDown(Tx)
          Case 4
            moved = 癆(Tx)
          Case Else
            moved = False
        End Select
        ' When nothing moved and the current control is no longer focusable, focus is released and
        ' True is returned; with no current Tx, or in block mode with 發 0, the failure is returned
        ' as is.
        If moved Then
          Return True
        ElseIf Tx < 0 OrElse 嫐 AndAlso 發 = 0 Then
          Return moved
        ElseIf Not IsFocusable(Tx) Then
          FocusTx(-1)
          Return True
        Else
          Return moved
        End If
    End Select
  End Function

  ''' <summary>
  ''' True only when OptUseExTx is set, ExTx points into the head (0 to BodyTx - 1) and the current
  ''' Tx is at or past BodyTx.
  ''' </summary>
  Friend Function 癘() As Boolean
    If Not OptUseExTx Then
      Return False
    Else
      If ExTx < BodyTx AndAlso ExTx >= 0 AndAlso Tx >= 0 AndAlso Tx >= BodyTx Then
        Return True
      End If
      Return False
    End If
  End Function

  ''' <summary>
  ''' Moves to the same column of the next row: with BodyN 3, BodyTx + 1 goes to BodyTx + 4. From
  ''' the last head control it scans the body from its first displayed row; on the last displayed
  ''' row it scrolls one row when the next item is still in the body, and otherwise continues into
  ''' the extended body, handled the same way, and the tail.
  ''' </summary>
  Friend Function CursorDown(ByVal pm_Tx As Integer) As Boolean
    If Not OptCursorInBatch AndAlso Mode = 3 Then
      FocusTx(10000)
      Return True
    Else
      Dim eComp, t, nextPx As Integer
      Dim comp As Integer = GetDeCompensation()
      Dim oldTop As Integer
      eComp = GetEDeCompensation()
      nextPx = 0
      If Not OptNoCursorLookahead Then
        t = pm_Tx
        nextPx = FindNextPx(t, 1)
      Else
        t = pm_Tx
      End If
      Do While t < ControlsC
        If BodyN = 0 AndAlso EBodyN = 0 Then
          t += 1
        End If
        If BodyN > 0 Then
          ' Head controls before BodyTx - 1 and positions at or past EBodyTx just step forward;
          ' BodyTx - 1 is the entry point from the head into the body.
          If t < BodyTx - 1 OrElse t >= EBodyTx Then
            t += 1
          ElseIf t = BodyTx - 1 Then
            If Not OptNoCursorLookahead AndAlso nextPx >= EBodyPx Then
              t = EBodyTx
            Else
              If ExistsNextItem(t, 1) Then
                Do
                  t += 1
                  If (t - BodyTx) \ BodyN + TopDe > LastDe - comp Then
                    Exit Do
                  End If
                  Dim item As ItemBase = nb(鑷(t))
                  If 癪(item.TypeA, t) Then
                    MoveCursorTo(t)
                    Return True
                  End If
                  If t = BodyEndTx - 1 Then
                    If Not 嫐 OrElse item.噫 = ActiveBlockNo Then
                      If TopDe < MaxDe - MaxDspC Then
                        oldTop = TopDe
                        貶(TopDe + 1, False)
                        If TopDe = oldTop + 1 Then
                          t = t - BodyN
                        End If
                      End If
                    End If
                  End If
                  If t >= BodyEndTx - 1 Then
                    Exit Do
                  End If
                Loop
              End If
              t = EBodyTx
            End If
          ElseIf t + BodyN < BodyEndTx Then
            t = t + BodyN
            If (t - BodyTx) \ BodyN + TopDe > LastDe - comp Then
              t = EBodyTx
            End If
          ElseIf TopDe < MaxDe - MaxDspC Then
            If Not OptNoCursorLookahead AndAlso FindNextPx(t, BodyV) >= EBodyPx Then
              t = EBodyTx
            ElseIf ExistsNextItem(t, BodyV) Then
              t = t + BodyN
              If (t - BodyTx) \ BodyN + TopDe > LastDe - comp Then
                t = EBodyTx
              Else
                oldTop = TopDe
                貶(TopDe + 1, False)
                If TopDe = oldTop + 1 Then
                  t = t - BodyN
                Else
                  t = EBodyTx
                End If
              End If
            Else
              t = EBodyTx
            End If
          Else
            t = EBodyTx
          End If
        End If
        If EBodyN > 0 Then
          If BodyN > 0 Then
            ' Turns a t of EBodyTx left by the body step into EBodyTx - 1, so the next branch
            ' handles it as entering the extended body from just above; positions inside the body
            ' are restored by the t += 1 below.
            t -= 1
            If Not OptNoCursorLookahead Then
              nextPx = FindNextPx(t, 1)
            End If
          End If
          If t < EBodyTx - 1 OrElse t >= TailTx Then
            t += 1
          ElseIf t = EBodyTx - 1 Then
            If nextPx >= TailPx Then
              t = TailTx
            Else
              If ExistsNextItem(t, 1) Then
                Do
                  t += 1
                  If (t - EBodyTx) \ EBodyN + TopEDe > LastEDe - eComp Then
                    Exit Do
                  End If
                  Dim eItem As ItemBase = nb(鑷(t))
                  If 癪(eItem.TypeA, t) Then
                    MoveCursorTo(t)
                    Return True
                  End If
                  If t = EBodyEndTx - 1 Then
                    If Not 嫐 OrElse eItem.噫 = ActiveBlockNo Then
                      If TopEDe < MaxEDe - MaxEDspC Then
                        oldTop = TopEDe
                        賈(TopEDe + 1, False)
                        If TopEDe = oldTop + 1 Then
                          t = t - EBodyN
                        End If
                      End If
                    End If
                  End If
                  If t >= EBodyEndTx - 1 Then
                    Exit Do
                  End If
                Loop
              End If
              t = TailTx
            End If
          ElseIf t + EBodyN < EBodyEndTx Then
            t = t + EBodyN
            If (t - EBodyTx) \ EBodyN + TopEDe > LastEDe - eComp Then
              t = TailTx
            End If
          ElseIf TopEDe < MaxEDe - MaxEDspC Then
            If Not OptNoCursorLookahead AndAlso FindNextPx(t, EBodyV) >= TailPx Then
              t = TailTx
            ElseIf ExistsNextItem(t, EBodyV) Then
              t = t + EBodyN
              If (t - EBodyTx) \ EBodyN + TopEDe > LastEDe - eComp Then
                t = TailTx
              Else
                oldTop = TopEDe
                賈(TopEDe + 1, False)
                If TopEDe = oldTop + 1 Then
                  t = t - EBodyN
                Else
                  t = TailTx
                End If
              End If
            Else
              t = TailTx
            End If
          Else
            t = TailTx
          End If
        End If
        If t < ControlsC AndAlso 癪(nb(鑷(t)).TypeA, t) Then
          MoveCursorTo(t)
          Return True
        End If
      Loop
      Return False
    End If
  End Function

  ''' <summary>
  ''' Upward counterpart of CursorDown: one row up in the same column, scrolling up when the top
  ''' displayed row is left with TopDe or TopEDe above 0. From TailTx or EBodyTx it enters the last
  ''' displayed row within the compensated limit, and a lookahead result below the region start
  ''' skips that region.
  ''' </summary>
  Friend Function 癆(ByVal pm_Tx As Integer) As Boolean
    If Not OptCursorInBatch AndAlso Mode = 3 Then
      FocusTx(10000)
      Return True
    Else
      Dim lastTx As Integer
      Dim comp As Integer = GetDeCompensation()
      Dim eComp As Integer = GetEDeCompensation()
      Dim prevPx As Integer
      Dim t As Integer = pm_Tx
      prevPx = 0
      If Not OptNoCursorLookahead Then
        prevPx = FindNextPx(t, -1)
      End If
      Do While t >= 0
        If BodyN = 0 AndAlso EBodyN = 0 Then
          t -= 1
        End If
        If EBodyN > 0 Then
          If t < EBodyTx OrElse t > TailTx Then
            t -= 1
          ElseIf t = TailTx Then
            If Not OptNoCursorLookahead AndAlso prevPx < EBodyPx Then
              t = EBodyTx - 1
            Else
              t = EBodyEndTx - EBodyN
              lastTx = EBodyTx + (LastEDe - eComp - TopEDe) * EBodyN
              If lastTx < t Then
                t = lastTx
              End If
              Do While t >= EBodyTx
                If 癪(nb(鑷(t)).TypeA, t) Then
                  MoveCursorTo(t)
                  Return True
                End If
                t += 1
                If (t - EBodyTx) Mod EBodyN = 0 Then
                  t = t - (EBodyN + EBodyN)
                End If
                If t < EBodyTx AndAlso TopEDe > 0 Then
                  賈(TopEDe - 1, False)
                  t = t + EBodyN
                End If
              Loop
              t = EBodyTx - 1
            End If
          ElseIf t - EBodyN >= EBodyTx Then
            ' Inside the extended body: one row up in the same column; on the top row the
            ' lookahead may send t to the body, otherwise the view scrolls up with t unchanged, or
            ' at TopEDe 0 t leaves for the body.
            t = t - EBodyN
          ElseIf Not OptNoCursorLookahead AndAlso FindNextPx(t, -EBodyV) < EBodyPx Then
            t = EBodyTx - 1
          ElseIf TopEDe > 0 Then
            賈(TopEDe - 1, False)
          Else
            t = EBodyTx - 1
          End If
        End If
        If BodyN > 0 Then
          ' Adds back the step the extended-body branch took and refreshes the backward lookahead
          ' from that position.
          If EBodyN > 0 Then
            t += 1
            If Not OptNoCursorLookahead Then
              prevPx = FindNextPx(t, -1)
            End If
          End If
          If t < BodyTx OrElse t > EBodyTx Then
            t -= 1
          ElseIf t = EBodyTx Then
            If Not OptNoCursorLookahead AndAlso prevPx < BodyPx Then
              t = BodyTx - 1
            Else
              t = BodyEndTx - BodyN
              lastTx = BodyTx + (LastDe - comp - TopDe) * BodyN
              If lastTx < t Then
                t = lastTx
              End If
              Do While t >= BodyTx
                If 癪(nb(鑷(t)).TypeA, t) Then
                  MoveCursorTo(t)
                  Return True
                End If
                t += 1
                If (t - BodyTx) Mod BodyN = 0 Then
                  t = t - (BodyN + BodyN)
                End If
                If t < BodyTx AndAlso TopDe > 0 Then
                  貶(TopDe - 1, False)
                  t = t + BodyN
                End If
              Loop
              t = BodyTx - 1
            End If
          ElseIf t - BodyN >= BodyTx Then
            t = t - BodyN
          ElseIf Not OptNoCursorLookahead AndAlso FindNextPx(t, -BodyV) < BodyPx Then
            t = BodyTx - 1
          ElseIf TopDe > 0 Then
            貶(TopDe - 1, False)
          Else
            t = BodyTx - 1
          End If
        End If
        If t >= 0 AndAlso 癪(nb(鑷(t)).TypeA, t) Then
          MoveCursorTo(t)
          Return True
        End If
      Loop
      Return False
    End If
  End Function

  ''' <summary>
  ''' Picks the first control in Tx order accepted by 癪, jumping from BodyEndTx to EBodyTx and from
  ''' EBodyEndTx to TailTx so the controls between them are skipped; focus is released when none
  ''' qualifies, and no scrolling happens here.
  ''' </summary>
  Friend Sub 癈()
    If Mode = 3 AndAlso Not OptCursorInBatch Then
      FocusTx(10000)
    Else
      Dim t As Integer = -1
      Do While t < ControlsC - 1
        t += 1
        If BodyN > 0 AndAlso t = BodyEndTx Then
          t = EBodyTx
        End If
        If EBodyN > 0 AndAlso t = EBodyEndTx Then
          t = TailTx
        End If
        If t < ControlsC AndAlso 癪(nb(鑷(t)).TypeA, t) Then
          MoveCursorTo(t)
          Exit Sub
        End If
      Loop
      FocusTx(-1)
    End If
  End Sub

  ' Per-tick cursor step of the form timer (FormPlatform.7 nk runs it after the queued
  ' 巓 steps). This platform has nothing left to do there; 019 keeps the same empty slot.
  Friend Sub 錏()
  End Sub

#End Region

#Region "Input Assist"

  ''' <summary>
  ''' For every Qx across head, body, extended body and tail, prepares a 1000-slot keyword array,
  ''' clears the count and the changed flag, and builds a file name from ri.吁() and the item's
  ''' MaxLength under DOPL.硴(). A missing file leaves the list empty.
  ''' </summary>
  Private Sub LoadInputAssist()
    If InputAssistEnabled Then
      InputAssistList = New FrmInputAssistList(Me)
      For qx1 As Integer = 0 To HeadV + BodyV + EBodyV + TailV - 1
        Dim ri As RepItem = getRI(qx1)
        ri.咎 = New String(999) {}
        ri.咏 = False
        ri.呵 = 0
        ri.呟 = "MandaLearninGuInput_" & ri.吁() & "_" & DOPL.誥(CInt(nb(娜(qx1)).MaxLength)) & ".txt"
        Dim inFile As DOPL.OpenedInputFile = DOPL.OpenInputFile(DOPL.硴() & ri.呟)
        If inFile Is Nothing Then
          Continue For
        End If
        Dim firstLine As String = DOPL.羞(inFile)
        ' The header line itself is not stored; up to 1000 following lines are read. A file with
        ' any other first line yields no entries and, under DebugConfig, a message.
        If firstLine.StartsWith("KeywordVersion:") Then
          Do While ri.呵 < 1000 AndAlso Not DOPL.IsEndOfFile(inFile)
            ri.咎(ri.呵) = DOPL.羞(inFile)
            ri.呵 += 1
          Loop
        ElseIf DebugConfig Then
          豁(myForm, DOPL.舂() & "InputAssist のためのファイル " & DOPL.硴() & ri.呟 & " の内容が異常です。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
        End If
        DOPL.CloseInputFile(inFile)
      Next
    End If
  End Sub

  ''' <summary>
  ''' Writes back only lists marked changed and not empty: the header KeywordVersion:1.0 followed by
  ''' the entries in order, the format LoadInputAssist reads. An output file that cannot be opened
  ''' is skipped, with a message under DebugConfig.
  ''' </summary>
  Friend Sub 瘻()
    If InputAssistEnabled Then
      For qx1 As Integer = 0 To HeadV + BodyV + EBodyV + TailV - 1
        Dim ri As RepItem = getRI(qx1)
        If ri.咏 AndAlso ri.呵 > 0 Then
          Dim outFile As DOPL.OpenedOutputFile = DOPL.誡(DOPL.硴() & ri.呟)
          Dim i As Integer
          If outFile Is Nothing Then
            If DebugConfig Then
              豁(myForm, DOPL.舂() & "InputAssist のためのファイル " & DOPL.硴() & ri.呟 & " を Output Open できません。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
            End If
          Else
            DOPL.誑(outFile, "KeywordVersion:1.0")
            For i = 0 To ri.呵 - 1
              DOPL.誑(outFile, ri.咎(i))
            Next
            DOPL.羣(outFile)
          End If
        End If
      Next
    End If
  End Sub

  ''' <summary>
  ''' Keeps the keyword list for the item at Px in most-recent-first order. An empty list takes the
  ''' text as its only entry, and text already first changes nothing. Text found further down moves
  ''' to the front: [A, B, C] with C entered becomes [C, A, B]. New text is pushed in at the front,
  ''' and at 1000 entries the last one is dropped.
  ''' </summary>
  Private Sub AddInputAssistEntry(ByVal pm_Item As ItemBase, ByVal pm_TextBox As System.Windows.Forms.TextBox)
    If InputAssistEnabled Then
      Dim ri As RepItem = getRI(GetQxFromPx(Px))
      If ri.呵 = 0 Then
        ri.咎(0) = pm_Item.TpStr
        ri.呵 = 1
        ri.咏 = True
      ElseIf Not ri.咎(0).Equals(pm_Item.TpStr) Then
        Dim found As Boolean = False
        Dim j As Integer = 1
        Do While j < ri.呵
          If ri.咎(j).Equals(pm_Item.TpStr) Then
            Do While j >= 1
              ri.咎(j) = ri.咎(j - 1)
              j -= 1
            Loop
            ri.咎(0) = pm_Item.TpStr
            ri.咏 = True
            found = True
          End If
          j += 1
        Loop
        If Not found Then
          ' When full, the shift starts at the last slot, so the oldest entry is overwritten and
          ' the count stays at 1000.
          If ri.呵 = 1000 Then
            j = ri.呵 - 1
          Else
            j = ri.呵
          End If
          Do While j >= 1
            ri.咎(j) = ri.咎(j - 1)
            j -= 1
          Loop
          ri.咎(0) = pm_Item.TpStr
          If ri.呵 < 1000 Then
            ri.呵 += 1
          End If
          ri.咏 = True
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' Shows the list for the item at Px in the dialog created by LoadInputAssist and returns its
  ''' result; with input assist off it returns Cancel without showing anything.
  ''' </summary>
  Friend Function 瘰(ByVal pm_TextBox As System.Windows.Forms.TextBox) As System.Windows.Forms.DialogResult
    If InputAssistEnabled Then
      Dim ri As RepItem
      Dim item As ItemBase = nb(Px)
      ri = getRI(GetQxFromPx(Px))
      InputAssistList.垪(myForm, pm_TextBox, item, ri.呵, ri.咎)
      Return InputAssistList.ShowDialog()
    Else
      Return System.Windows.Forms.DialogResult.Cancel
    End If
  End Function

#End Region

End Class
