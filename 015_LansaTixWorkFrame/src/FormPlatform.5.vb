' Handles events raised by the form's controls and enables or disables helper and record buttons
' from per-position flag strings. The handlers 誇, 鼓 and 互 each return at once while the shared
' flag 絃 is set. Otherwise they save the depth counter 現, raise it, restore it on exit and pass
' any exception to ni. 誇 and 鼓 sort a control's index into part 1, 3, 5 or 7 by comparing it with
' BodyTx, EBodyTx, TailTx and ControlsC before they act. Before recomputing Tx, 鼓 moves the old Tx
' into ExTx and the old ExTx into 闊, then uses ReformatValue to shape a selection-list value
' before writing it through 鑼 and 豢.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Windows.Forms

Partial Public MustInherit Class FormPlatform
    Inherits DriverLocalOrOp

#Region " Windows Form デザイナ定義 "

#End Region

    ' 操作可能ならばtrue

    Private 現 As Integer

    ''' <summary>
    ''' 鈷 is read only at the start of 鼓, where its value is copied into 雇.
    ''' </summary>
    Private 鈷 As Boolean

    Private 雇 As Boolean

    ''' <summary>
    ''' Receives DOPL.礬() each time 鼓 runs.
    ''' </summary>
    Private 顧 As Double

    ''' <summary>
    ''' Cleared at the start of 鼓.
    ''' </summary>
    Private 碁 As Boolean

    ' 一時選択リストへのメッセージ用。

    Friend 巫 As Boolean

    ''' <summary>
    ''' Reset to 0 in 鼓 right after 巍 is set True.
    ''' </summary>
    Friend 巛 As Integer

    Friend 巍 As Boolean

    ''' <summary>
    ''' When False, 鼓 stops after Tx, Px and the operability check and skips all part, cursor and
    ''' value handling.
    ''' </summary>
    Private 更 As Boolean

    ''' <summary>
    ''' Set True on entry to 鼓 and cleared on its normal exits.
    ''' </summary>
    Friend 嶬 As Boolean

    ''' <summary>
    ''' Status text picked in 鼓; it is not cleared there, so when neither 'P' nor 'p' matches, the
    ''' text from an earlier entry is still shown.
    ''' </summary>
    Private 梗 As String

    ''' <summary>
    ''' Window handle of the entered control, kept only when its z5 flag is 'F'.
    ''' </summary>
    Private 江 As IntPtr

    ''' <summary>
    ''' Shared by all instances: while True, all three handlers in this file return before touching
    ''' 現.
    ''' </summary>
    Private Shared 絃 As Boolean

    ''' <summary>
    ''' Runs only when 鐔 is set and cmb does not already match both DriverSuper.痰 (compared with 濟)
    ''' and DriverSuper.痲 (compared with 候). The items and the current text are copied out first
    ''' because Items.Clear drops the list. The items are then re-added in their old order, and the
    ''' saved text is passed to 鑼.
    ''' </summary>
    Private Sub 虎(ByVal cmb As ComboBox)
        If Not 鐔 Then Exit Sub

        Dim backColor As Color = 濟(cmb)
        If backColor.Equals(DriverSuper.痰) AndAlso 候(cmb).Equals(DriverSuper.痲) Then Exit Sub

        Dim count As Integer = 貔(cmb)
        ' Dim items(count) gives indices 0 to count. Both loops use only 0 to count - 1, so a
        ' count of 0 rebuilds an empty list.
        Dim items(count) As String
        Dim currentText As String = DOPL.諍(cmb)
        For i As Integer = 0 To count - 1
            items(i) = CStr(cmb.Items(i))
        Next
        ' Applied after the old contents are saved and before the list is cleared and refilled.
        DOPL.續(cmb, DriverSuper.痰)
        DOPL.纈(cmb, DriverSuper.痲)
        cmb.Items.Clear()
        For i As Integer = 0 To count - 1
            cmb.Items.Add(items(i))
        Next
        疇 = True
        鑼(cmb, currentText)
        疇 = False
    End Sub

    ''' <summary>
    ''' Acts on a control event whose error codes carry EH_DoubleClick. It finds the control's index
    ''' and part, then handles a ListBox as a value commit, or a Label or TextBoxBase as a row-bound
    ''' action.
    ''' </summary>
    Private Sub 誇(ByVal sender As Object, ByVal e As EventArgs)
        If 絃 Then Exit Sub

        ' 現 counts handler depth. piv is written back at EH_Return whether the body finishes,
        ' jumps out or fails into the catch.
        Dim piv As Integer = 現
        現 += 1
        Try
            Dim cnt As Control
            If TypeOf sender Is Control Then
                cnt = CType(sender, Control)
            Else
                Throw New WorkFrameException("88722,EH_DoubleClick")
            End If
            ' When the form is not Operable or is Prohibited, nothing runs and control jumps
            ' straight to restoring 現.
            If Not Operable OrElse Prohibited Then GoTo EH_Return

            ' With 嫐 set, the item at the current Px must pass 啜 before the event is acted on.
            If 嫐 AndAlso Not nb(Px).啜() Then GoTo EH_Return
            Dim lst As ListBox                                      ' DropDownList 用
            Dim bIbCnt As Boolean
            Dim idx As Integer
            If TypeOf cnt Is RadioButton Then
                idx = DOPL.稾(cnt)
            Else
                idx = DOPL.稾(cnt)
            End If
            ' A negative index from DOPL.稾 is raised as 88810 and reaches ni through the catch.
            If idx < 0 Then
                Throw New WorkFrameException("88810,EH_DoubleClick")
            End If

            Dim xDe As Integer
            Dim part As Integer
            ' Body rows use integer division. For example, with BodyTx 10, BodyN 4 and TopDe 0,
            ' idx 17 gives (17 - 10) \ 4 + 0 = 1. Indexes before the body or after the extra body
            ' get xDe -1.
            If idx < BodyTx Then
                xDe = -1
                part = 1
            ElseIf idx < EBodyTx Then
                xDe = (idx - BodyTx) \ BodyN + TopDe
                part = 3
            ElseIf idx < TailTx Then
                xDe = (idx - EBodyTx) \ EBodyN + TopEDe
                part = 5
            ElseIf idx < ControlsC Then
                xDe = -1
                part = 7
            Else
                Throw New WorkFrameException("88820,EH_DoubleClick")
            End If

            ' cPx comes from idx via 鑷, independent of the current Px field.
            Dim cPx As Integer = 鑷(idx)
            Dim ib As ItemBase = nb(cPx)

            bIbCnt = False
            ' Only Label and TextBoxBase take the second branch below; control types other than
            ' these and ListBox do nothing further.
            If TypeOf cnt Is Label Then
                bIbCnt = True
            ElseIf TypeOf cnt Is TextBoxBase Then
                bIbCnt = True
            End If

            If TypeOf cnt Is ListBox Then

                lst = CType(cnt, ListBox)
                ' With 豼 below 0, an empty string is converted by ib.踵; otherwise the list's
                ' DOPL.諍 text is converted. Both cases set CursorDirection 1 and 發 9, copy 咐 into
                ' 咆 and pass the value to 豢 with True.
                If 豼(lst) < 0 Then
                    CursorDirection = 1
                    癶 = False
                    發 = 9
                    Dim vo As Object = ib.踵(String.Empty)
                    ib.咆 = ib.咐
                    豢(cPx, vo, True)
                Else
                    CursorDirection = 1
                    癶 = False
                    發 = 9
                    Dim vo As Object = ib.踵(DOPL.諍(lst))
                    ib.咆 = ib.咐
                    豢(cPx, vo, True)
                End If
                Qx = 鑽(idx)
                ' For parts 1 and 7 xDe is -1, so PxDe becomes -BodyV; for example, BodyV 5 gives
                ' -5.
                PxDe = BodyV * xDe
                PxEDe = EBodyV * xDe
                銛()
                嵶(20)
            ElseIf bIbCnt Then
                ' ListBox 以外の他の Control に於ての動き
                If part = 3 OrElse part = 5 Then
                    當(xDe)
                End If
                ' In parts 3 and 5, 當(xDe) runs before this block and 畭() after it. temp bounds De
                ' by the region of cPx: below BodyPx it stays 10000, up to EBodyPx it is LastDe,
                ' up to TailPx it is LastEDe, and past TailPx it is 10000 again. So with LastDe 4,
                ' a first-body cPx acts only while De is below 4.
                If 孀 OrElse ib.啗() Then
                    Dim temp As Integer = 10000
                    If cPx < BodyPx Then
                    ElseIf cPx < EBodyPx Then
                        temp = LastDe
                    ElseIf cPx < TailPx Then
                        temp = LastEDe
                    End If

                    If De < temp Then
                        Dim zCx As Integer = 鑽(idx)
                        PxDe = BodyV * De                                           ' Px 行復元
                        PxEDe = EBodyV * De
                        If 孀 OrElse ib.啗() Then
                            Dim c As Char = DOPL.祕(z7, zCx)                        ' 現在のControlの分類を取得
                            ' Upper-case 'G' needs RunOptionLocalPiece and calls 賻 with 3500 and
                            ' the Px of idx. Lower-case 'g' calls 讖 then 嵶(17) regardless of that
                            ' option. Any other character does nothing.
                            If RunOptionLocalPiece AndAlso c = "G"c Then
                                賻(3500, CShort(鑷(idx)))
                            ElseIf c = "g"c Then
                                讖(zCx)
                                嵶(17)
                            End If
                        End If
                    End If
                End If
                If part = 3 OrElse part = 5 Then
                    畭()
                End If
            End If

        Catch ex As Exception
            ' Errors, including the 88722, 88810 and 88820 codes raised above, go to ni, then
            ' control falls through to EH_Return.
            ni(ex)
        End Try
EH_Return:
        現 = piv
    End Sub

    ''' <summary>
    ''' Returns buf in the form the item at Px expects. Nothing stays Nothing. Strings go through
    ''' ib.蹂 only when MaxLength is non-zero and come back as that string. Numeric values go through
    ''' 蹂 and then 踵. Booleans and unknown types are returned unchanged.
    ''' </summary>
    Friend Function ReformatValue(ByVal Px As Integer, ByVal buf As Object) As Object
        Dim ib As ItemBase = nb(Px)

        If buf Is Nothing Then
            ReformatValue = Nothing
        ElseIf TypeOf buf Is String Then
            If ib.MaxLength = 0 Then
                ReformatValue = buf
            Else
                Dim tp As Integer
                ' 蹂 gets 2 as its last argument under DebugConfig and 1 otherwise; every numeric
                ' branch below repeats this choice.
                If DebugConfig Then
                    tp = 2
                Else
                    tp = 1
                End If
                Dim ss As String = ib.蹂(buf, 0, True, tp)
                ReformatValue = ss
            End If
        ElseIf TypeOf buf Is WrpDecimal Then
            Dim tp As Integer
            If DebugConfig Then
                tp = 2
            Else
                tp = 1
            End If
            Dim ss As String = ib.蹂(buf, 0, True, tp)
            ' Unlike the string branch, the formatted text is converted again by 踵, so the result
            ' has whatever type 踵 returns.
            ReformatValue = ib.踵(ss)
        ElseIf TypeOf buf Is WrpInteger Then
            Dim tp As Integer
            If DebugConfig Then
                tp = 2
            Else
                tp = 1
            End If
            Dim ss As String = ib.蹂(buf, 0, True, tp)
            ReformatValue = ib.踵(ss)
        ElseIf TypeOf buf Is WrpBoolean Then
            ReformatValue = buf
        Else
            ' Plain .NET values are matched by full type name. Decimal and Int32 are wrapped first
            ' so they follow the same 蹂 then 踵 path; for example, a boxed Integer 5 becomes New
            ' WrpInteger(5).
            Dim t As String = buf.GetType.ToString

            Select Case t
                Case "System.Decimal"
                    Dim tp As Integer
                    If DebugConfig Then
                        tp = 2
                    Else
                        tp = 1
                    End If
                    Dim ss As String = ib.蹂(New WrpDecimal(DirectCast(buf, Decimal)), 0, True, tp)
                    ReformatValue = ib.踵(ss)
                Case "System.Int32"
                    Dim tp As Integer
                    If DebugConfig Then
                        tp = 2
                    Else
                        tp = 1
                    End If
                    Dim ss As String = ib.蹂(New WrpInteger(DirectCast(buf, Integer)), 0, True, tp)
                    ReformatValue = ib.踵(ss)
                Case "System.Boolean"
                    ReformatValue = buf
                Case Else
                    ReformatValue = buf
            End Select
        End If
    End Function

    ''' <summary>
    ''' Runs for a control event whose error codes carry EH_Enter. It records the previous indexes
    ''' and recomputes Tx, Px, part and row, then applies input-method, length and cursor rules. It
    ''' may then redirect away from the header; if not, it updates buttons and status text and
    ''' finally applies a pending selection-list value to the field.
    ''' </summary>
    Private Sub 鼓(ByVal sender As Object, ByVal e As EventArgs)
        If 絃 Then Exit Sub

        Dim piv As Integer = 現
        現 += 1
        Try
            If 鈷 Then
                雇 = True
            Else
                雇 = False
            End If

            顧 = DOPL.礬()
            ' 闊 gets the old ExTx and ExTx gets the old Tx before Tx is recomputed below, so the
            ' header check further down can compare ExTx with BodyTx.
            SettingText = False
            嶬 = True
            碁 = False
            闊 = ExTx
            ExTx = Tx

            ' When the previous Tx was -1, CursorRest stops being a tab stop.
            If ExTx = -1 Then
                SetCtTabStop(CursorRest, False)
            End If
            Dim cnt As Control
            If TypeOf sender Is Control Then
                cnt = CType(sender, Control)
            Else
                Throw New WorkFrameException("88718,EH_Enter")
            End If

            ' 濶 is Tx minus DOPL.矣 of the control's name for a RadioButton, and Tx itself
            ' otherwise. ButtonClick is cleared only for CheckBox and RadioButton.
            If TypeOf cnt Is CheckBox Then
                Tx = DOPL.稾(cnt)
                濶 = Tx
                ButtonClick = False
            ElseIf TypeOf cnt Is RadioButton Then
                Tx = DOPL.稾(cnt)
                濶 = Tx - DOPL.矣(DOPL.GetControlName(cnt))
                ButtonClick = False
            Else
                Tx = DOPL.稾(cnt)
                濶 = Tx
            End If

            Px = 鑷(Tx)

            ' Tx and Px are already updated when this exit is taken; a TextBox also gets a zero
            ' selection length.
            If (Not Operable OrElse Prohibited) Then
                If TypeOf sender Is TextBox Then
                    SetCtSelectionLenist(CType(sender, TextBox), 0)
                End If
                嶬 = False
                GoTo EH_Return
            End If
            If Not 更 Then
                GoTo EH_Return
            End If

            Dim part As Integer
            ' Same region split as in 誇, except the body cases hand the computed row to 疆 and the
            ' other parts set De2 to -1.
            If Tx < 0 Then
                Throw New WorkFrameException("88860,EH_Enter")
            End If
            If Tx < BodyTx Then           ' Body の先頭より前にある Controls
                De2 = -1
                part = 1
            ElseIf Tx < EBodyTx Then
                疆((Tx - BodyTx) \ BodyN + TopDe)
                part = 3
            ElseIf Tx < TailTx Then
                疆((Tx - EBodyTx) \ EBodyN + TopEDe)
                part = 5
            ElseIf Tx < ControlsC Then
                De2 = -1
                part = 7
            Else
                Throw New WorkFrameException("88870,EH_Enter")
            End If

            Qx = 鑽(Tx)
            PxDe = BodyV * De                ' Px 行復元
            PxEDe = EBodyV * De                ' Px 行復元

            ' Reading Handle creates the window handle if it does not exist yet. The context from
            ' DOPL.ImmGetContext is kept in hIMC, and ImeContextAssigned records that it was
            ' fetched.
            If DOPL.祕(z5, Qx) = "F"c Then
                江 = cnt.Handle
                hIMC = DOPL.ImmGetContext(江)
                ImeContextAssigned = True
            End If

            Dim ib As ItemBase = nb(Px)
            ' 幸 receives 0 when MaxLength is 0 or 向 holds, else MaxLength + 4; for example,
            ' MaxLength 10 gives 14.
            If TypeOf cnt Is TextBoxBase Then
                Dim ctrlTextBox As TextBoxBase = CType(cnt, TextBoxBase)
                If ib.MaxLength = 0 Then
                    幸(ctrlTextBox, 0)
                ElseIf 向(ctrlTextBox) Then
                    幸(ctrlTextBox, 0)
                Else
                    幸(ctrlTextBox, ib.MaxLength + 4)
                End If
            End If

            巍 = True
            CursorSet = False
            巛 = 0
            閼 = 貂(ib, cnt)
            ' A non-negative 閼 from 貂 ends the handler: SetCursor moves there (RadioButtons
            ' excepted) and nothing below runs.
            If 閼 >= 0 Then
                If Not (TypeOf cnt Is RadioButton) Then
                    SetCursor(閼)
                End If
                嶬 = False
                GoTo EH_Return
            End If

            ' Applies when leaving the header for another part with HeadN > 0, 鑞 set and a
            ' positive CompleteCheck(True). Me must be a FormBase at run time or the cast fails
            ' into ni. If 對 is at least 0 and its TypeA is not 82, 114 or 75, MoveCursorTo(對) is
            ' used. Otherwise CursorPrev(Tx) runs with direction 2. Both routes return.
            If part <> 1 AndAlso HeadN > 0 AndAlso ExTx < BodyTx AndAlso 鑞 AndAlso DirectCast(CObj(Me), FormBase).CompleteCheck(True) > 0 Then
                If 對 >= 0 Then
                    Dim typeA As Short = nb(對).TypeA
                    If typeA = 82 OrElse typeA = 114 Then
                    ElseIf typeA = 75 Then
                    Else
                        MoveCursorTo(對)
                        嶬 = False
                        GoTo EH_Return
                    End If
                End If
                CursorDirection = 2
                WorkBool = CursorPrev(Tx)
                嶬 = False
                GoTo EH_Return
            End If

            Dim bChange As Boolean
            ' When e is Nothing, 嶄 and 嶂 are ignored and 皓 alone decides bChange.
            If (嶄 AndAlso e IsNot Nothing) OrElse (嶂 AndAlso e IsNot Nothing) Then
                bChange = False
            Else
                bChange = 皓()
            End If

            ' A change clears 閻 and sets 發 to 10. If 癡(True) holds, the handler stops. Otherwise 閼
            ' from ki chooses SetCursor, with 0 and -2 choosing CursorPrev instead. Processing
            ' then continues with 閻 at -1, which matters for the selection-list step.
            If bChange Then
                閻 = -1
                發 = 10
                If 癡(True) Then
                    閻 = -1
                    嶬 = False
                    GoTo EH_Return
                End If
                閼 = ki()
                If 閼 <> 0 AndAlso 閼 <> -2 Then
                    SetCursor(閼)
                Else
                    CursorDirection = 2
                    WorkBool = CursorPrev(Tx)
                End If
            End If

            If TypeOf cnt Is TextBoxBase Then
                ib.囎(cnt, False)
            ElseIf TypeOf cnt Is ComboBox Then
                Dim cmb As ComboBox = CType(cnt, ComboBox)
                ' A ComboBox reaches ib.囎 only when 澁 holds, and the form is then repainted with
                ' Refresh.
                If 澁(cmb) Then
                    ib.囎(cnt, False)
                    myForm.Refresh()
                End If
            End If

            ' 瀁(Tx) runs only for text, combo, list and check boxes; RadioButtons and Labels are
            ' left out.
            If 鐔 Then
                If TypeOf cnt Is TextBoxBase Then
                    瀁(Tx)
                ElseIf TypeOf cnt Is ComboBox Then
                    瀁(Tx)
                ElseIf TypeOf cnt Is ListBox Then
                    瀁(Tx)
                ElseIf TypeOf cnt Is CheckBox Then
                    瀁(Tx)
                End If
            End If
            EnableAssistButtons(True)
            kq()
            ' Position 31 of za is read. 'C' with RunOptionLocalPiece calls 謖(700), and 'L' calls
            ' 讓(); neither call runs when 嶄 is set and e is given. A 'C' without the option falls
            ' to the last branch and only sets WorkBool.
            Dim white As Char = DOPL.祕(za, 31)
            If RunOptionLocalPiece AndAlso white = "C"c Then
                If 嶄 AndAlso e IsNot Nothing Then
                Else
                    謖(700)
                End If
            ElseIf white = "L"c Then
                If 嶄 AndAlso e IsNot Nothing Then
                Else
                    讓()
                End If
            Else
                WorkBool = True
            End If
            Dim yellow As Char = DOPL.祕(z8, Qx)
            ' 'P' needs RunOptionLocalPiece and takes the message from na(岶) after 謖(3000); 'p'
            ' takes it from 讙() with no option check.
            If RunOptionLocalPiece AndAlso yellow = "P"c Then
                謖(3000)
                梗 = na(岶)
            ElseIf yellow = "p"c Then
                梗 = 讙()
            End If
            If 梗 IsNot Nothing AndAlso LbButton22 IsNot Nothing Then
                Dim oPageInfo As String = 軒()
                ' The message is shown only when LbButton22 exists and either 軒 returns no text or
                ' 鍵() differs from DriverSuper.痼.
                If oPageInfo Is Nothing OrElse oPageInfo.Length = 0 OrElse Not 鍵().Equals(DriverSuper.痼) Then
                    StatusOut(梗, DriverSuper.瘁, False)
                End If
            End If

            ' Only for items flagged 'S' in z4. A pending 閻 of 0 or more fetches a fresh value
            ' from 銖 and ties it to this Px through SListPx; otherwise a stored sListCom is used.
            ' After a change above, 閻 is -1, so only sListCom can apply.
            If DOPL.祕(z4, GetQxFromPx(Px)) = "S"c Then
                Dim el As Object
                If 閻 >= 0 Then
                    閻 = -1
                    SListPx = Px
                    KeyDownMode = Mode
                    SListCanceled = False
                    el = 銖()
                    el = ReformatValue(SListPx, el)
                Else
                    ' A pending sListCom is brought into the field's display form and is applied
                    ' by the value block below.
                    el = sListCom
                    If sListCom IsNot Nothing Then
                        el = ReformatValue(Px, el)
                    End If
                End If
                ' The value applies only when it was not cancelled, is non-null and belongs to the
                ' current Px. The selection-list state is reset first, so the same value is not
                ' picked up again.
                If Not SListCanceled AndAlso el IsNot Nothing AndAlso Px = SListPx Then
                    SListCanceled = False
                    sListCom = Nothing
                    SListPx = -1
                    CursorDirection = 1
                    癶 = False
                    發 = 9
                    巫 = True
                    ' In Mode 3 only the resets happen. Otherwise el is turned into TpStr text by
                    ' its type, and an unrecognised type raises 31770.
                    If Mode <> 3 Then
                        If TypeOf el Is String Then
                            ib.TpStr = CStr(el)
                        ElseIf TypeOf el Is WrpDecimal Then
                            ib.TpStr = DirectCast(el, WrpDecimal).toString()
                        ElseIf TypeOf el Is WrpInteger Then
                            ib.TpStr = DOPL.誥(DirectCast(el, WrpInteger).intValue())
                        ElseIf TypeOf el Is WrpBoolean Then
                            ib.TpStr = DOPL.誥(DirectCast(el, WrpBoolean).booleanValue())
                        Else
                            Dim t As String = el.GetType.ToString
                            Select Case t                ' System.Decimal  System.Int32  System.Boolean
                                Case "System.Decimal"
                                    ib.TpStr = DirectCast(el, Decimal).ToString()
                                Case "System.Int32"
                                    ib.TpStr = DOPL.誥(DirectCast(el, Integer))
                                Case "System.Boolean"
                                    ib.TpStr = DOPL.誥(DirectCast(el, Boolean))
                                Case Else
                                    Throw New WorkFrameException("31770,EH_Enter")
                            End Select
                        End If
                        ib.嚴 = 2
                        ' Under 鍼, 圀 is held True only around 鑼 and the commit that follows.
                        If 鍼 Then
                            ib.圀 = True
                        End If
                        ' Px is saved because the commit through 豢 is skipped if Px differs after
                        ' 鑼 returns.
                        Dim Px0 As Integer = Px
                        鑼(cnt, ib.TpStr)
                        If Px = Px0 Then                                        ' 同じ Px 軸であれば
                            Dim oBuf0 As Object = ib.踵()
                            ib.咆 = ib.咐
                            ' 豢 gets False only when 錻 is set and AutoEnter is not 1; with 錻 off,
                            ' or with AutoEnter 1, it gets True.
                            If 錻 Then
                                If ib.AutoEnter = 1 Then
                                    豢(Px, oBuf0, True)
                                Else
                                    豢(Px, oBuf0, False)
                                End If
                            Else
                                豢(Px, oBuf0, True)
                            End If
                        End If
                        If 鍼 Then
                            ib.圀 = False
                        End If
                    End If
                End If
            End If

            嶬 = False

        Catch ex As Exception
            ' Errors, including the 88718, 88860, 88870 and 31770 codes raised above, are passed
            ' to ni before 現 is restored.
            ni(ex)
        End Try

EH_Return:
        現 = piv
    End Sub

    ''' <summary>
    ''' Acts only when 鐚 is set. In each of the four button families, only the first existing
    ''' variant is touched, in the order plain, ToolStrip (through 貘), Picture. When enabling, z4 is
    ''' compared as it stands, so only 'S' enables the list button. zq, zv and zt are upper-cased
    ''' first, so 'h' and 'H' both enable help.
    ''' </summary>
    Private Sub EnableAssistButtons(ByVal enable As Boolean)

        If 鐚 Then
            If enable Then
                If Not ButtonSList Is Nothing Then
                    DOPL.SetEnabled(ButtonSList, DOPL.祕(z4, GetQxFromPx(Px)) = "S"c)
                ElseIf Not ButtonSListToolStrip Is Nothing Then
                    貘(ButtonSListToolStrip, DOPL.祕(z4, GetQxFromPx(Px)) = "S"c)
                ElseIf Not ButtonSListPicture Is Nothing Then
                    DOPL.SetEnabled(ButtonSListPicture, DOPL.祕(z4, GetQxFromPx(Px)) = "S"c)
                End If
                If Not ButtonHelp Is Nothing Then
                    DOPL.SetEnabled(ButtonHelp, DOPL.祕(zq.ToUpper, GetQxFromPx(Px)) = "H"c)
                ElseIf Not ButtonHelpToolStrip Is Nothing Then
                    貘(ButtonHelpToolStrip, DOPL.祕(zq.ToUpper, GetQxFromPx(Px)) = "H"c)
                ElseIf Not ButtonHelpPicture Is Nothing Then
                    DOPL.SetEnabled(ButtonHelpPicture, DOPL.祕(zq.ToUpper, GetQxFromPx(Px)) = "H"c)
                End If
                If Not ButtonMaster Is Nothing Then
                    DOPL.SetEnabled(ButtonMaster, DOPL.祕(zv.ToUpper, GetQxFromPx(Px)) = "M"c)
                ElseIf Not ButtonMasterToolStrip Is Nothing Then
                    貘(ButtonMasterToolStrip, DOPL.祕(zv.ToUpper, GetQxFromPx(Px)) = "M"c)
                ElseIf Not ButtonMasterPicture Is Nothing Then
                    DOPL.SetEnabled(ButtonMasterPicture, DOPL.祕(zv.ToUpper, GetQxFromPx(Px)) = "M"c)
                End If
                If Not ButtonRelInf Is Nothing Then
                    DOPL.SetEnabled(ButtonRelInf, DOPL.祕(zt.ToUpper, GetQxFromPx(Px)) = "R"c)
                ElseIf Not ButtonRelInfToolStrip Is Nothing Then
                    貘(ButtonRelInfToolStrip, DOPL.祕(zt.ToUpper, GetQxFromPx(Px)) = "R"c)
                ElseIf Not ButtonRelInfPicture Is Nothing Then
                    DOPL.SetEnabled(ButtonRelInfPicture, DOPL.祕(zt.ToUpper, GetQxFromPx(Px)) = "R"c)
                End If
            Else
                ' Disabling ignores the flags and switches off whichever variant exists in each
                ' family.
                If Not ButtonSList Is Nothing Then
                    DOPL.SetEnabled(ButtonSList, False)
                ElseIf Not ButtonSListToolStrip Is Nothing Then
                    貘(ButtonSListToolStrip, False)
                ElseIf Not ButtonSListPicture Is Nothing Then
                    DOPL.SetEnabled(ButtonSListPicture, False)
                End If
                If Not ButtonHelp Is Nothing Then
                    DOPL.SetEnabled(ButtonHelp, False)
                ElseIf Not ButtonHelpToolStrip Is Nothing Then
                    貘(ButtonHelpToolStrip, False)
                ElseIf Not ButtonHelpPicture Is Nothing Then
                    DOPL.SetEnabled(ButtonHelpPicture, False)
                End If
                If Not ButtonMaster Is Nothing Then
                    DOPL.SetEnabled(ButtonMaster, False)
                ElseIf Not ButtonMasterToolStrip Is Nothing Then
                    貘(ButtonMasterToolStrip, False)
                ElseIf Not ButtonMasterPicture Is Nothing Then
                    DOPL.SetEnabled(ButtonMasterPicture, False)
                End If
                If Not ButtonRelInf Is Nothing Then
                    DOPL.SetEnabled(ButtonRelInf, False)
                ElseIf Not ButtonRelInfToolStrip Is Nothing Then
                    貘(ButtonRelInfToolStrip, False)
                ElseIf Not ButtonRelInfPicture Is Nothing Then
                    DOPL.SetEnabled(ButtonRelInfPicture, False)
                End If
            End If
        End If
    End Sub



    ''' <summary>
    ''' Sets the record buttons from Mode when 鏤 is set, again touching only the first existing
    ''' variant of each. In Mode 3, append, select, update and the four navigation buttons are on,
    ''' while indicate and delete are off. In Mode 4, indicate, delete and navigation are on and
    ''' update is off.
    ''' </summary>
    Friend Sub 瀉()
        If 鏤 Then
            If Not ButtonAppendC Is Nothing Then
                ' 孀 keeps append enabled in every mode; without it, append is off only in Mode 1.
                If 孀 Then
                    DOPL.SetEnabled(ButtonAppendC, True)
                Else
                    DOPL.SetEnabled(ButtonAppendC, Not Mode = 1)
                End If
            ElseIf Not ButtonAppendCToolStrip Is Nothing Then
                If 孀 Then
                    貘(ButtonAppendCToolStrip, True)
                Else
                    貘(ButtonAppendCToolStrip, Not Mode = 1)
                End If
            ElseIf Not ButtonAppendCPicture Is Nothing Then
                If 孀 Then
                    DOPL.SetEnabled(ButtonAppendCPicture, True)
                Else
                    DOPL.SetEnabled(ButtonAppendCPicture, Not Mode = 1)
                End If
            End If
            If Not ButtonSelectCm Is Nothing Then
                ' Select is off only in Mode 2.
                DOPL.SetEnabled(ButtonSelectCm, Not Mode = 2)
            ElseIf Not ButtonSelectCmToolStrip Is Nothing Then
                貘(ButtonSelectCmToolStrip, Not Mode = 2)
            ElseIf Not ButtonSelectCmPicture Is Nothing Then
                DOPL.SetEnabled(ButtonSelectCmPicture, Not Mode = 2)
            End If
            If Not ButtonIndicate Is Nothing Then
                DOPL.SetEnabled(ButtonIndicate, Mode = 4)
            ElseIf Not ButtonIndicateToolStrip Is Nothing Then
                貘(ButtonIndicateToolStrip, Mode = 4)
            ElseIf Not ButtonIndicatePicture Is Nothing Then
                DOPL.SetEnabled(ButtonIndicatePicture, Mode = 4)
            End If
            If Not ButtonUpdateC Is Nothing Then
                DOPL.SetEnabled(ButtonUpdateC, Mode = 3)
            ElseIf Not ButtonUpdateCToolStrip Is Nothing Then
                貘(ButtonUpdateCToolStrip, Mode = 3)
            ElseIf Not ButtonUpdateCPicture Is Nothing Then
                DOPL.SetEnabled(ButtonUpdateCPicture, Mode = 3)
            End If
            If Not ButtonDeleteCm Is Nothing Then
                DOPL.SetEnabled(ButtonDeleteCm, Mode = 4)
            ElseIf Not ButtonDeleteCmToolStrip Is Nothing Then
                貘(ButtonDeleteCmToolStrip, Mode = 4)
            ElseIf Not ButtonDeleteCmPicture Is Nothing Then
                DOPL.SetEnabled(ButtonDeleteCmPicture, Mode = 4)
            End If
            If Not ButtonFirst Is Nothing Then
                DOPL.SetEnabled(ButtonFirst, Mode = 3 OrElse Mode = 4)
            ElseIf Not ButtonFirstToolStrip Is Nothing Then
                貘(ButtonFirstToolStrip, Mode = 3 OrElse Mode = 4)
            ElseIf Not ButtonFirstPicture Is Nothing Then
                DOPL.SetEnabled(ButtonFirstPicture, Mode = 3 OrElse Mode = 4)
            End If
            If Not ButtonNextCm Is Nothing Then
                DOPL.SetEnabled(ButtonNextCm, Mode = 3 OrElse Mode = 4)
            ElseIf Not ButtonNextCmToolStrip Is Nothing Then
                貘(ButtonNextCmToolStrip, Mode = 3 OrElse Mode = 4)
            ElseIf Not ButtonNextCmPicture Is Nothing Then
                DOPL.SetEnabled(ButtonNextCmPicture, Mode = 3 OrElse Mode = 4)
            End If
            If Not ButtonPrev Is Nothing Then
                DOPL.SetEnabled(ButtonPrev, Mode = 3 OrElse Mode = 4)
            ElseIf Not ButtonPrevToolStrip Is Nothing Then
                貘(ButtonPrevToolStrip, Mode = 3 OrElse Mode = 4)
            ElseIf Not ButtonPrevPicture Is Nothing Then
                DOPL.SetEnabled(ButtonPrevPicture, Mode = 3 OrElse Mode = 4)
            End If
            If Not ButtonLast Is Nothing Then
                DOPL.SetEnabled(ButtonLast, Mode = 3 OrElse Mode = 4)
            ElseIf Not ButtonLastToolStrip Is Nothing Then
                貘(ButtonLastToolStrip, Mode = 3 OrElse Mode = 4)
            ElseIf Not ButtonLastPicture Is Nothing Then
                DOPL.SetEnabled(ButtonLastPicture, Mode = 3 OrElse Mode = 4)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Decides which keys the control treats as input keys. Setting IsInputKey lets the control's
    ''' KeyDown receive Tab or arrow keys instead of the default focus navigation.
    ''' </summary>
    Private Sub 互(ByVal sender As Object, ByVal e As PreviewKeyDownEventArgs)
        If 絃 Then Exit Sub

        Dim piv As Integer = 現
        現 += 1

        Try
            Dim kya As Control = DOPL.龝(myForm)
            ' While the control from DOPL.龝 is CursorRest, Tab is kept only when 鑁, 鑒 and 鑢 are
            ' all set and Mode is 3.
            If kya Is CursorRest Then
                If 鑁 AndAlso 鑒 AndAlso 鑢 AndAlso Mode = 3 AndAlso e.KeyCode = Keys.Tab Then
                    e.IsInputKey = True
                End If
            Else

                ' For other controls Tx must lie between 0 and ControlsC - 1. Tab is kept under 鑁,
                ' and any arrow key is kept only when the sender is a RadioButton.
                If Tx >= 0 AndAlso Tx < ControlsC Then
                    If e.KeyCode = Keys.Tab Then
                        If 鑁 Then
                            e.IsInputKey = True
                        End If
                    ElseIf ((e.KeyCode = Keys.Right Or e.KeyCode = Keys.Left) _
                                        OrElse e.KeyCode = Keys.Up _
                                        Or e.KeyCode = Keys.Down) _
                                        AndAlso TypeOf sender Is RadioButton Then
                        e.IsInputKey = True
                    End If
                End If
            End If
        Catch ex As Exception
            ' There is no EH_Return label here; 現 is restored after the Try whether or not an
            ' error reached ni.
            ni(ex)
        End Try
        現 = piv

    End Sub

End Class
