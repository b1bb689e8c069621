' Keyboard, focus-loss and mouse handlers for the form's WPF controls. Every handler first checks
' the shared flag 絃. It then saves 現 in JISV and increments 現, does its work inside a Try whose
' exceptions go to ni, and passes JISV to 五 on every exit taken after that increment. EH_KeyDown
' converts the key through KeyCodeConverter.刳, handles RadioButton and ComboBox keys itself, and
' hands the remaining keys to 貉. EH_KeyPress feeds each typed character to 貅. EH_Leave derives the
' item and row from the control's index and updates status output. The mouse handlers share press
' state with the key handlers through 吾, 跨 and 杭.
Option Strict On
Option Explicit On
Imports System.ComponentModel
Imports System.Windows.Controls

Partial Public MustInherit Class FormPlatform
    Inherits DriverLocalOrOp


    ''' <summary>
    ''' Shared by every instance of the class. While it is True, each handler returns at once,
    ''' before 現 is incremented, so 五 is not called; EH_KeyDown and EH_KeyUp also pass e to DOPL.稟
    ''' with True first.
    ''' </summary>
    Private Shared 絃 As Boolean

    Protected Sub EH_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs)
        Dim KCode As Integer

        ' When an IME consumes a key, e.Key reads ImeProcessed, so the physical key is taken from
        ' e.ImeProcessedKey, and the TextBox is first given to DOPL.祠 with 0.
        If e.Key = Windows.Input.Key.ImeProcessed AndAlso TypeOf sender Is TextBox Then
            DOPL.祠(CType(sender, TextBox), &H0)
            KCode = CInt(e.ImeProcessedKey)
        Else
            KCode = CInt(e.Key)
        End If

        If 絃 Then
            DOPL.稟(e, True)
            Exit Sub
        End If

        ' Menu shortcuts are tried before any form logic; if one marks e as handled, the rest of
        ' the method is skipped.
        ProcessMenuShortcut(e)
        If e.Handled Then
            Exit Sub
        End If

        ' JISV keeps the value 現 had on entry, so a handler that runs nested inside another still
        ' gives 五 its own value on exit.
        Dim JISV As Integer
        JISV = 現
        現 = 現 + 1

        Try
            Dim KCodeCvt As Integer
            Dim ItmD As ItemBase
            Dim retcodeL As Boolean
            Dim Nume As Boolean
            Dim TheCtrl As Control

            跨 = False
            鈷 = True
            雇 = False

            Nume = False
            ' Outside Mode 3, keys that arrive while 吾 is True are passed to 稟 and dropped.
            ' EH_MouseDown sets 吾; EH_MouseUp and ClearMouseIsDownStatus clear it.
            If Mode <> 3 Then
                If 吾 Then
                    DOPL.稟(e, True)
                    五(JISV)
                    Exit Sub
                End If
            End If
            鎹 = False
            ' A negative Tx drops the key with a beep, before 崑 is reset.
            If Tx < 0 Then
                DOPL.稟(e, True)
                五(JISV)
                Beep()
                Exit Sub
            End If
            崑 = 0

            CursorSet = False


            ' 幇 becomes 4 only for a TextBox that 厚 accepts, which also sets Nume; every other
            ' control gets 2. A sender that is not a Control raises a WorkFrameException, which
            ' the Catch passes to ni.
            If TypeOf sender Is Control Then
                TheCtrl = CType(sender, Control)
                If TypeOf TheCtrl Is TextBox Then
                    If 厚(CType(sender, TextBox)) Then
                        幇 = 4
                        Nume = True
                    Else
                        幇 = 2
                    End If
                Else
                    幇 = 2
                End If
            Else
                Throw New WorkFrameException("88751,EH_KeyDown")
            End If


            ' When 慌 is False, the key is left for default processing without being passed to 稟.
            If 慌 = False Then
                五(JISV)
                Exit Sub
            End If


            KCodeCvt = KeyCodeConverter.刳(e)


            If 姙 = True Then
                If DOPL.竊(myForm) = False Then
                    DOPL.稟(e, True)
                    五(JISV)
                    Exit Sub
                End If
            End If

            ' F4 is left to the control when bit 4 of KCodeCvt is set and bit 2 is clear. For
            ' example, 4 And 6 = 4 exits here, while 6 And 6 = 6 goes on.
            If KCode = Windows.Input.Key.F4 Then
                If (KCodeCvt And 6) = 4 Then
                    五(JISV)
                    Exit Sub
                End If
            End If

            ' On a RadioButton, the function keys F1 to F12 (and F13 when 姙) reach 瘢 and then
            ' 岷(&H6D) only while the form is operable and not prohibited. Every key on a
            ' RadioButton ends at 稟, so none reach 貉.
            If TypeOf TheCtrl Is RadioButton Then
                ' RadioButton
                If Operable AndAlso Prohibited = False Then
                    If (KCode >= Windows.Input.Key.F1 AndAlso KCode <= Windows.Input.Key.F12) OrElse (姙 AndAlso KCode = Windows.Input.Key.F13) Then
                        ' PxDe and PxEDe are refreshed from De before 瘢 runs. For example, BodyV 3
                        ' and De 2 give PxDe 6.
                        PxDe = BodyV * De
                        PxEDe = EBodyV * De
                        瘢(KCode, KCodeCvt)
                        岷(&H6D)
                    End If
                End If
                DOPL.稟(e, True)
                五(JISV)
                Exit Sub
            ElseIf TypeOf TheCtrl Is ComboBox Then
                ' ComboBox
                Dim CTB As ComboBox
                CTB = CType(TheCtrl, ComboBox)
                ItmD = nb(Px)
                If Operable AndAlso Prohibited = False Then
                    If (KCode >= Windows.Input.Key.F1 AndAlso KCode <= Windows.Input.Key.F12) OrElse (姙 AndAlso KCode = Windows.Input.Key.F13) Then
                        PxDe = BodyV * De
                        PxEDe = EBodyV * De
                        ' 瘢 reports whether it took the function key. An F4 with bit 4 of KCodeCvt
                        ' clear exits without 稟 so the ComboBox still sees it. When 帋 is True it
                        ' first calls 誣 with 畭; otherwise it calls 虎 when 銛. That F4 path runs
                        ' after an accepted key only when 皓, and always after a refused one.
                        retcodeL = 瘢(KCode, KCodeCvt)
                        If retcodeL = True Then
                            If 皓 = True Then
                                If KCode = Windows.Input.Key.F4 AndAlso (KCodeCvt And 4) = 0 Then
                                    If 帋(CTB) Then
                                        DOPL.誣(CTB, DriverSuper.畭)
                                    ElseIf 銛 Then
                                        虎(CTB)
                                    End If
                                    五(JISV)
                                    Exit Sub
                                End If
                            End If
                            岷(&H6D)
                            ' Other function keys that 瘢 accepted end here after 岷(&H6D); keys it
                            ' refused, except F4, fall through to 貉.
                            DOPL.稟(e, True)
                            五(JISV)
                            Exit Sub
                        Else
                            If KCode = Windows.Input.Key.F4 AndAlso (KCodeCvt And 4) = 0 Then
                                If 帋(CTB) Then
                                    DOPL.誣(CTB, DriverSuper.畭)
                                ElseIf 銛 Then
                                    虎(CTB)
                                End If
                                五(JISV)
                                Exit Sub
                            End If
                        End If
                    Else
                        ' Escape on a ComboBox calls 誣 only when 銛 and exits without 稟.
                        If KCode = Windows.Input.Key.Escape Then
                            If 銛 Then
                                DOPL.誣(CTB, DriverSuper.畭)
                            End If
                            五(JISV)
                            Exit Sub
                        ElseIf KCode = Windows.Input.Key.Up OrElse KCode = Windows.Input.Key.Down Then
                            ' Up or Down with the same bit pattern as the F4 test either calls 誣
                            ' and then ItmD.哈 when 帋 is True, or calls 虎 when it is False.
                            If (KCodeCvt And 6) = 4 Then
                                If 帋(CTB) Then
                                    DOPL.誣(CTB, DriverSuper.畭)
                                    ItmD.哈()
                                Else
                                    虎(CTB)
                                End If
                                五(JISV)
                                Exit Sub
                            End If
                        End If
                        ' A plain Up or Down (KCodeCvt 0) is handled here only when 帋 is True;
                        ' otherwise it continues to 貉.
                        If KCode = Windows.Input.Key.Up OrElse KCode = Windows.Input.Key.Down Then
                            If KCodeCvt = 0 Then
                                If 帋(CTB) Then
                                    虎(CTB)
                                    ItmD.哈()
                                    五(JISV)
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If
                Else
                    ' On an inoperable or prohibited form, every ComboBox key is passed to 稟.
                    DOPL.稟(e, True)
                    五(JISV)
                    Exit Sub
                End If
            ElseIf TypeOf TheCtrl Is TextBox Then
            End If

            广 = False

            ' 广 is cleared first, so e reaches 稟 only when 广 is True after 貉 returns; the return
            ' value of 貉 does not change that.
            retcodeL = 貉(e, KCodeCvt, TheCtrl, Nume)
            If retcodeL Then
                If 广 Then
                    DOPL.稟(e, True)
                End If
            Else
                If 广 Then
                    DOPL.稟(e, True)
                End If
            End If
        Catch ex As Exception
            ni(ex)
        End Try
        五(JISV)
    End Sub
    ''' <summary>
    ''' 麼 is 0 when 癶 is set or Mode is 3, and 1 otherwise; 癶 is tested first.
    ''' </summary>
    Friend Sub SetGLAZIKLTR()
        If 癶 Then
            麼 = 0
        ElseIf Mode = 3 Then
            麼 = 0
        Else
            麼 = 1
        End If
    End Sub

    ''' <summary>
    ''' Text-input counterpart of EH_KeyDown. Unlike the key handlers, its 絃 check returns without
    ''' passing e anywhere.
    ''' </summary>
    Private Sub EH_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Input.TextCompositionEventArgs)

        If 絃 Then
            Exit Sub
        End If

        Dim JISV As Integer
        JISV = 現
        現 = 現 + 1

        Try
            Dim Lch As Char
            Dim Ltx As String
            Dim KDCode As Integer
            Dim ItmD As ItemBase
            Dim retcodeL As Boolean
            Dim TheCtrl As Control
            Dim L As Integer
            Dim Nume As Boolean

            If 姙 = True Then
                If DOPL.竊(myForm) = False Then
                    DOPL.稠(e, True)
                    五(JISV)
                    Exit Sub
                End If
            End If

            ' CheckBox, ListBox and RadioButton take no typed text; every composition on them is
            ' passed to 稠.
            If TypeOf sender Is CheckBox OrElse TypeOf sender Is ListBox OrElse TypeOf sender Is RadioButton Then
                DOPL.稠(e, True)
                五(JISV)
                Exit Sub
            Else

                If TypeOf sender Is TextBox Then
                    If 巛(CType(sender, TextBox)) Then
                        DOPL.稠(e, True)
                        五(JISV)
                        Exit Sub
                    End If
                    TheCtrl = CType(sender, Control)
                ElseIf TypeOf sender Is Control Then
                    TheCtrl = CType(sender, Control)
                Else
                    Throw New WorkFrameException("88714,EH_KeyPress")
                End If

                ' Text is dropped when the control's index from DOPL.祟 is not Tx, so only the
                ' current control accepts input.
                If Tx <> DOPL.祟(TheCtrl) Then
                    DOPL.稠(e, True)
                    五(JISV)
                    Exit Sub
                End If

                ItmD = nb(Px)
                Ltx = e.Text

                ' A single composition can carry several characters. Each one gets its own code
                ' from DOPL.諱 and its own call to 貅.
                For L = 0 To Ltx.Length - 1
                    Lch = Ltx.Chars(L)

                    KDCode = DOPL.諱(Lch)

                    If TypeOf TheCtrl Is ComboBox Then
                        ' On a ComboBox, code 6, or code 13 when 癜 refuses Cr for
                        ' ItmD.KeyInOkClass, ends the method without 稠, and the characters after
                        ' it are not processed.
                        If KDCode = 6 OrElse (KDCode = 13 AndAlso 癜(ControlChars.Cr, ItmD.KeyInOkClass) = False) Then
                            五(JISV)
                            Exit Sub
                        End If
                    End If

                    ' Tx must lie in 0 to ControlsC - 1. For example, with ControlsC 10, a Tx of
                    ' 10 throws.
                    If Tx < 0 OrElse Tx >= ControlsC Then
                        Throw New WorkFrameException("95210,EH_KeyPress")
                    End If

                    ' When Tx matches 峙, the whole composition is dropped once; resetting 峙 to -1
                    ' lets the next one through.
                    If Tx = 峙 Then
                        峙 = -1
                        DOPL.稠(e, True)
                        五(JISV)
                        Exit Sub
                    End If

                    Nume = False

                    If TypeOf TheCtrl Is TextBox Then
                        Dim TXB As TextBox
                        TXB = CType(TheCtrl, TextBox)
                        If 厚(TXB) Then
                            Nume = True
                        End If
                    End If
                    崛 = False
                    ' 崑 counts characters sent to 貅 from a TextBox that 厚 accepts; EH_KeyDown
                    ' resets it to 0 after its Tx check.
                    If Nume Then
                        崑 = 崑 + 1
                    End If

                    ' 崛 is cleared before each 貅 call. A True result passes e to 稠, but the loop
                    ' still goes on to the next character.
                    retcodeL = 貅(Lch, KDCode, ItmD, TheCtrl, Nume)
                    If retcodeL Then
                        DOPL.稠(e, True)
                    End If
                Next L
            End If

        Catch ex As Exception
            ni(ex)
        End Try
        五(JISV)

    End Sub

    ''' <summary>
    ''' 麹 ends the method before 現 is touched. After that, a negative Tx, a RadioButton sender or a
    ''' non-Control sender each raise a WorkFrameException for ni; any other control only has
    ''' CursorSet cleared.
    ''' </summary>
    Private Sub EH_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs)
        If 絃 Then
            DOPL.稟(e, True)
            Exit Sub
        End If

        If 麹 Then
            Exit Sub
        End If

        Dim JISV As Integer
        JISV = 現
        現 = 現 + 1

        Try
            If Tx < 0 Then
                Throw New WorkFrameException("88767,EH_KeyUp")
            Else

                CursorSet = False

                If TypeOf sender Is RadioButton Then
                    Throw New WorkFrameException("88768,EH_KeyUp")
                ElseIf TypeOf sender Is Control Then
                Else
                    Throw New WorkFrameException("88771,EH_KeyUp")
                End If
            End If

        Catch ex As Exception
            ni(ex)
        End Try
        五(JISV)
    End Sub

    ''' <summary>
    ''' Runs on keyboard focus loss, and can also be called with e Nothing to force a leave of the
    ''' current control. In that case Tx is kept in DisableEraseRq22 and given to 譖 at the end.
    ''' </summary>
    Private Sub EH_Leave(ByVal sender As Object, ByVal e As System.Windows.Input.KeyboardFocusChangedEventArgs)
        If 絃 Then
            Exit Sub
        End If

        Dim JISV As Integer
        Dim DisableEraseRq22 As Integer
        DisableEraseRq22 = -1

        If e Is Nothing Then
            DisableEraseRq22 = Tx
        Else
            If e.NewFocus Is Nothing Then
                Exit Sub
            End If

            ' Focus moving outside myForm, or to nowhere, is not treated as leaving an item.
            If myForm.IsKeyboardFocusWithin = False Then
                Exit Sub
            End If

            If TypeOf e.NewFocus Is MenuItem OrElse TypeOf e.NewFocus Is Menu Then
                ' ALTキーによりメニューにフォーカスが移って行く時や、メニューが開いている時にLeaveは抑止。
                Exit Sub
            End If

            If TypeOf sender Is Windows.UIElement Then
                If TypeOf e.NewFocus Is Windows.UIElement Then
                    ' Focus moving into a descendant of the sender, such as the edit box inside an
                    ' editable ComboBox, is not a leave.
                    If CType(sender, Windows.UIElement).IsAncestorOf(CType(e.NewFocus, Windows.UIElement)) Then
                        Exit Sub
                    End If
                End If
            End If
        End If

        JISV = 現
        現 = 現 + 1

        Try
            Dim Lix As Integer
            Dim Rih As Object
            Dim ItmD As ItemBase
            Dim KKey As Char
            Dim ComboBox2 As ComboBox
            Dim TheCtrl As Control

            If TypeOf sender Is Control Then
                TheCtrl = CType(sender, Control)
            Else
                Throw New WorkFrameException("88719,EH_Leave")
            End If

            崗 = False

            Dim Gix As Integer
            If TypeOf TheCtrl Is RadioButton Then
                Gix = DOPL.祟(TheCtrl)
            Else
                Gix = DOPL.祟(TheCtrl)
            End If

            Dim K As Integer
            ' K is the item index for the control index Gix. When Px points at a different item,
            ' that item's 咢 is called first.
            K = 鍖(Gix)

            If Px <> -1 Then
                If Px <> K Then
                    If nb(K).咢() = False Then
                    End If
                End If
            End If

            If DOPL.碎(z5, GetQxFromPx(K)) = "F"c Then
                hIMC = 0
            End If

            ' A SuppressGotLostFocus value of 2 skips exactly one leave, because the field is
            ' reset to 0 on both paths.
            If (SuppressGotLostFocus = 2) Then
                SuppressGotLostFocus = 0
                五(JISV)
                Exit Sub
            Else
                SuppressGotLostFocus = 0
            End If

            ItmD = nb(K)

            If TypeOf TheCtrl Is TextBox Then
                Dim txtB As TextBox = CType(TheCtrl, TextBox)

                If Not MaskFurigana Then
                End If
            End If

            ' 峪 applies only to indexes from BodyTx to TailTx - 1 and is used up by one leave.
            ' Otherwise an incomplete item is given to 豢, and 晃 is set, unless ModalFlag or either
            ' Neglect flag is set.
            If 峪 AndAlso Gix >= BodyTx AndAlso Gix < TailTx Then
                峪 = False
            ElseIf IsCurrentItemIncomplete(Gix, K) AndAlso ModalFlag = False AndAlso _
                NeglectLostFocusCheck = False AndAlso NeglectLostFocusCheck22 = False Then
                If TypeOf TheCtrl Is RadioButton Then
                    Dim rh As Integer
                    rh = DOPL.眩(DOPL.竓(TheCtrl))

                    ' The RadioButton group is addressed from its first button, which is rh before
                    ' K. For example, K 12 with rh 2 gives item 10 and the value 2.
                    ItmD = nb(K - rh)
                    豢(K - rh, WrpInteger.valueOf(rh), False)
                    晃 = True

                Else
                    Rih = ItmD.踵(帛(Gix))

                    ' For other controls, the value from 踵 is passed to 豢 after 曼 is set from 叟,
                    ' and 譎 runs only when CheckCode is non-zero.
                    ItmD.曼 = ItmD.叟
                    豢(K, Rih, False)
                    晃 = True

                    If CheckCode <> 0 Then
                        譎(Gix)
                    End If
                End If
            End If

            If TypeOf TheCtrl Is ComboBox Then
                ComboBox2 = CType(TheCtrl, ComboBox)
                If DOPL.礫(ComboBox2) Then
                    嶂(Gix, 0)
                End If
            End If

            ' When 銛 is set, 嘛 is called for TextBox, ComboBox, CheckBox and ListBox; RadioButton
            ' and other controls skip it.
            If 銛 Then
                If TypeOf TheCtrl Is TextBox Then
                    ItmD.嘛(Gix)
                ElseIf TypeOf TheCtrl Is ComboBox Then
                    ItmD.嘛(Gix)
                ElseIf TypeOf TheCtrl Is CheckBox Then
                    ItmD.嘛(Gix)
                ElseIf TypeOf TheCtrl Is ListBox Then
                    ItmD.嘛(Gix)
                End If
            End If

            If Me.Presentation.凰() Then Me.Presentation.凵()

            ' Lix is the row within the body or extended-body block, and -1 in the areas before
            ' BodyTx and from TailTx up to ControlsC. The ranges are tested in this order. For
            ' example, BodyTx 5, BodyN 3 and Gix 11 give (11 - 5) \ 3 = 2.
            If Gix < 0 Then
                Throw New WorkFrameException("88920,EH_Leave")
            ElseIf Gix < BodyTx Then
                Lix = -1
            ElseIf Gix < EBodyTx Then
                Lix = (Gix - BodyTx) \ BodyN
            ElseIf Gix < TailTx Then
                Lix = (Gix - EBodyTx) \ EBodyN
            ElseIf Gix < ControlsC Then
                Lix = -1
            Else
                Throw New WorkFrameException("88930,EH_Leave")
            End If

            Qx = 鎰(Gix)
            ' For example, BodyV 4, TopDe 1 and Lix 2 give PxDe 12; with Lix -1 the offset drops
            ' one row below TopDe.
            PxDe = BodyV * (TopDe + Lix)
            PxEDe = EBodyV * (TopEDe + Lix)
            ' Only 'U' (with RunOptionLocalPiece) and 'u' assign 更; for any other letter 更 keeps
            ' its earlier value.
            KKey = DOPL.碎(zz, Qx)
            If RunOptionLocalPiece AndAlso KKey = "U"c Then
                賺(3400, CShort(Qx), 嬪, RecalcMode)

                更 = na(寰)

            ElseIf KKey = "u"c Then
                更 = 讚(Qx, Lix)
            End If

            ' Once 更 is set, the status is cleared. 更 is then shown only when 軒 returns an empty
            ' message or 鍵 equals 畉.
            If 更 IsNot Nothing Then

                StatusClear(DriverSuper.畛)

                Dim Msg As String
                Msg = 軒()
                If Msg = "" OrElse DriverSuper.畉.Equals(鍵()) Then
                    StatusOut(更, DriverSuper.畛, False)
                End If
            End If

            ' 疸 runs only when 晃 and ModalFlag are both True here. 晃, 杭 and ModalFlag are then
            ' reset so they do not carry over to the next leave.
            If 晃 Then
                If ModalFlag Then
                    疸(Gix)
                End If
            End If
            晃 = False

            杭 = -1
            ModalFlag = False
            If DisableEraseRq22 >= 0 Then
                譖(DisableEraseRq22)
            End If
        Catch ex As Exception
            ni(ex)
        End Try
        五(JISV)
    End Sub

    ''' <summary>
    ''' Clears 吾, the flag that makes EH_KeyDown drop keys outside Mode 3 between a mouse press and
    ''' its release.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub ClearMouseIsDownStatus()
        吾 = False
    End Sub

    ''' <summary>
    ''' 吾 is set before any other check, so it stays True even when the form is inoperable and the
    ''' handler exits early.
    ''' </summary>
    Private Sub EH_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs)
        If 絃 Then
            Exit Sub
        End If

        Dim JISV As Integer
        JISV = 現
        現 = 現 + 1
        Try

            Dim TheCtrl As Control
            吾 = True

            If TypeOf sender Is Control Then
                TheCtrl = CType(sender, Control)
            Else
                Throw New WorkFrameException("88729,EH_MouseDown")
            End If

            If TypeOf TheCtrl Is TextBox Then
                瓩 = 瓮

                Dim LocalItem As TextBox = CType(TheCtrl, TextBox)

                ' An error from jl goes to k1 with the same 44 used by 瓱 instead of ni, and 瓧(44)
                ' runs on both paths.
                Try
                    瓱(44)
                    jl(Nothing)
                Catch ex As Exception
                    k1(44, ex)
                End Try
                瓧(44)

                If DOPL.竓(LocalItem).StartsWith("Ed_" + "ItemAbbr" + "_") AndAlso _
                   DOPL.諂(LocalItem) IsNot Nothing AndAlso DOPL.磆(DOPL.諂(LocalItem)).Length <> 0 Then
                ElseIf DOPL.竓(LocalItem).StartsWith("Bd_" + "ItemAbbr" + "_") AndAlso _
                       DOPL.諂(LocalItem) IsNot Nothing AndAlso DOPL.磆(DOPL.諂(LocalItem)).Length <> 0 Then
                End If
            End If

            If Operable = False OrElse Prohibited Then
                五(JISV)
                Exit Sub
            End If

            If TypeOf TheCtrl Is TextBox Then
                Dim MT As TextBox
                MT = CType(TheCtrl, TextBox)

                ' 跨 is False when the press lands on the same TextBox as the last one recorded in
                ' 杭. When 雇 is set, it is True only if less than 0.1 has passed since 顧; for
                ' example, 0.05 gives True and 0.2 gives False. EH_MouseUp reads it as
                ' PrevMouseMove.
                If 杭 = DOPL.祟(MT) Then
                    跨 = False
                Else
                    If 雇 Then
                        Dim sa As Double

                        sa = DOPL.矼() - 顧
                        If sa < 0.1 Then
                            跨 = True
                        Else
                            跨 = False
                        End If
                    Else
                        跨 = True
                    End If
                End If

                ' With 姙 or 癸, the value from DOPL.窗 is kept in 嶌 until EH_MouseUp resets it to -1
                ' after 岼. Otherwise Mode 3 without 娉 calls DOPL.祀 with 0.
                If 姙 OrElse 癸 Then
                    嶌 = DOPL.窗(MT)
                Else
                    If 娉 Then
                    ElseIf Mode = 3 Then
                        DOPL.祀(MT, 0)
                    End If
                End If
                杭 = DOPL.祟(MT)

            ElseIf TypeOf TheCtrl Is ListBox Then
                Dim MT As ListBox
                MT = CType(TheCtrl, ListBox)

                杭 = DOPL.祟(MT)

            ElseIf TypeOf TheCtrl Is RadioButton Then
                疱 = ExTx
            End If
        Catch ex As Exception
            ni(ex)
        End Try
        五(JISV)
    End Sub

    ''' <summary>
    ''' 跨, 鈷 and 吾 are cleared before the sender and Operable checks, so even an ignored release
    ''' ends the press state.
    ''' </summary>
    Private Sub EH_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs)
        If 絃 Then
            Exit Sub
        End If

        Dim JISV As Integer
        JISV = 現
        現 = 現 + 1

        Try
            Dim TheCtrl As Control
            Dim PrevMouseMove As Boolean
            Dim K As Integer
            Dim Gix As Integer
            Dim ItmD As ItemBase
            Dim IDF As Boolean

            PrevMouseMove = 跨
            跨 = False
            鈷 = False
            吾 = False

            If TypeOf sender Is Control Then
                TheCtrl = CType(sender, Control)
            Else
                Throw New WorkFrameException("88761,EH_MouseUp")
            End If

            If Operable = False OrElse Prohibited Then
                五(JISV)
                Exit Sub
            End If

            If TypeOf TheCtrl Is RadioButton Then
                Gix = DOPL.祟(TheCtrl)
            Else
                Gix = DOPL.祟(TheCtrl)
            End If

            If Gix >= ControlsC Then
                '項目以外
                五(JISV)
                Exit Sub
            End If

            K = 鍖(Gix)
            ItmD = nb(K)

            If TypeOf TheCtrl Is TextBox Then
                Dim SGS As TextBox

                SGS = CType(TheCtrl, TextBox)
                ' IDF marks items whose 喃 is 5 or 6; only it, with 娉, routes a click to 嗹.
                If ItmD.喃 = 5 OrElse ItmD.喃 = 6 Then
                    IDF = True
                Else
                    IDF = False
                End If

                ' Nothing happens when 皋 is set and either no movement was recorded or DOPL.窈
                ' returns at least 2. Otherwise only a release on the current control (Tx = Gix)
                ' is processed.
                If 皋 AndAlso (PrevMouseMove = False OrElse DOPL.窈(SGS) >= 2) Then
                ElseIf Tx = Gix Then
                    If 并 Then
                        并 = False

                        Dim Nmm As Boolean
                        Nmm = False
                        ' Because Nmm is False, this tests SelValid OrElse (鉚 AndAlso 喩 = 0). When
                        ' 喇 is False, 嵬 gets the range 0 to the full text length; every other path
                        ' calls 岼.
                        If SelValid OrElse _
                           (Nmm = False AndAlso 鉚 AndAlso ItmD.喩 = 0) Then
                            If ItmD.喇 = False Then
                                嵬(SGS, 0, DOPL.諂(SGS).Length)
                            Else
                                岼(ItmD, SGS)
                                If 姙 OrElse 癸 Then
                                    嶌 = -1
                                End If
                            End If
                        Else
                            岼(ItmD, SGS)
                            If 姙 OrElse 癸 Then
                                嶌 = -1
                            End If
                        End If

                    ElseIf 娉 AndAlso IDF Then
                        nb(K).嗹(TheCtrl, True)
                    Else
                        岼(ItmD, SGS)
                        If 姙 OrElse 癸 Then
                            嶌 = -1
                        End If
                    End If
                End If
            ElseIf TypeOf TheCtrl Is RadioButton Then
                後 = True
                ' ButtonClick is used up by one release. 疸(-1) runs only when both 痃(Gix) and
                ' 疳(ControlsC) return False; a release without it calls SetCursor(12).
                If ButtonClick Then
                    ButtonClick = False
                    If 痃(Gix) = False AndAlso _
                        疳(ControlsC) = False Then
                        疸(-1)
                    End If
                Else
                    SetCursor(12)
                End If
                後 = False
            End If
        Catch ex As Exception
            ni(ex)
        End Try
        五(JISV)
    End Sub

    Private Sub EH_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs)
        If 絃 Then
            Exit Sub
        End If

        Dim JISV As Integer
        JISV = 現
        現 = 現 + 1
        Try
            Dim TheCtrl As Control
            Dim K As Integer

            If TypeOf sender Is Control Then
                TheCtrl = CType(sender, Control)
            Else
                Throw New WorkFrameException("88711,EH_MouseMove")
            End If

            If Operable = False OrElse Prohibited Then
                五(JISV)
                Exit Sub
            End If

            If TypeOf TheCtrl Is RadioButton Then
                K = DOPL.祟(TheCtrl)
            Else
                K = DOPL.祟(TheCtrl)
            End If

            If K >= ControlsC Then
                ' 項目ではない
                五(JISV)
                Exit Sub
            End If

            ' Only a ComboBox that is the current control reacts: when 帋 is False and 銛 is set, 誣
            ' is called with 畭.
            If K = Tx Then
                If TypeOf TheCtrl Is ComboBox Then
                    Dim ComboBox2 As ComboBox
                    ComboBox2 = CType(TheCtrl, ComboBox)
                    If 帋(ComboBox2) Then
                    Else
                        If 銛 Then
                            DOPL.誣(ComboBox2, DriverSuper.畭)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ni(ex)
        End Try
        五(JISV)
    End Sub


    Private Sub EH_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Input.MouseWheelEventArgs)
        If 絃 Then
            Exit Sub
        End If

        Dim JISV As Integer
        JISV = 現
        現 = 現 + 1
        Try
            Dim TheCtrl As Control
            Dim MMO As ItemBase
            Dim Swa As Integer

            If TypeOf sender Is Control Then
                TheCtrl = CType(sender, Control)
            Else
                Throw New WorkFrameException("88890,EH_MouseWheel")
            End If

            If Px < 0 Then
                五(JISV)
                Exit Sub
            End If
            MMO = nb(Px)

            ' A wheel turn over any ComboBox is ignored. Beyond that, only the sign of Swa
            ' matters.
            If TypeOf TheCtrl Is ComboBox AndAlso 帋(CType(TheCtrl, ComboBox)) Then
            ElseIf TypeOf TheCtrl Is ComboBox Then
            ElseIf DOPL.罟 < 0 Then
                ' With a negative 罟, each notch counts once: 120 \ 120 = 1, while a partial delta
                ' of 60 gives 0 and does nothing.
                Swa = e.Delta \ 120
                If Swa > 0 Then
                    If 鋺 Then
                        ' When 鋺 is set, TypeA 76 must match the control being a ListBox, or a
                        ' WorkFrameException is thrown. A non-empty list is moved to its first
                        ' index (or, in the branch below, its last) with 嗔 set to 3; otherwise 貍
                        ' or 貎 runs.
                        If (MMO.TypeA = 76) <> (TypeOf TheCtrl Is ListBox) Then
                            Throw New WorkFrameException("88892,EH_MouseWheel")
                        ElseIf TypeOf TheCtrl Is ListBox Then
                            Dim ListBox2 As ListBox
                            ListBox2 = CType(TheCtrl, ListBox)
                            MMO.哈()
                            If 貔(ListBox2) > 0 Then
                                MMO.嗔 = 3
                                戝(ListBox2, 0)
                                五(JISV)
                                Exit Sub
                            End If
                        End If
                    End If
                    貍(False)
                ElseIf Swa < 0 Then
                    If 鋺 Then
                        If (MMO.TypeA = 76) <> (TypeOf TheCtrl Is ListBox) Then
                            Throw New WorkFrameException("88894,EH_MouseWheel")
                        ElseIf TypeOf TheCtrl Is ListBox Then
                            Dim ListBox3 As ListBox
                            ListBox3 = CType(TheCtrl, ListBox)
                            MMO.哈()
                            If 貔(ListBox3) > 0 Then
                                MMO.嗔 = 3
                                戝(ListBox3, 貔(ListBox3) - 1)
                                五(JISV)
                                Exit Sub
                            End If
                        End If
                    End If
                    貎(False)
                End If
            Else
                ' Here the delta is scaled by 罟. For example, 120 with 罟 3 gives 3, and -120 gives
                ' -3.
                Swa = (e.Delta * DOPL.罟) \ 120
                If Swa > 0 Then
                    If 鋺 Then
                        If (MMO.TypeA = 76) <> (TypeOf TheCtrl Is ListBox) Then
                            Throw New WorkFrameException("88896,EH_MouseWheel")
                        ElseIf TypeOf TheCtrl Is ListBox Then
                            Dim ListBox4 As ListBox
                            ListBox4 = CType(TheCtrl, ListBox)
                            MMO.哈()
                            If 貔(ListBox4) > 0 AndAlso 豼(ListBox4) > 0 Then
                                MMO.嗔 = 3
                                ' Scrolling up moves back by 喞, stopping at 0. For example, 豼 10
                                ' and 喞 4 give 6, while 豼 3 gives 0.
                                If 豼(ListBox4) - MMO.喞 > 0 Then
                                    戝(ListBox4, 豼(ListBox4) - MMO.喞)
                                Else
                                    戝(ListBox4, 0)
                                End If
                            End If

                            五(JISV)
                            ' On a ListBox the method ends here even when the list is empty, so
                            ' the cursor movement below is not used.
                            Exit Sub
                        End If
                    End If
                    ' Outside a ListBox, an upward turn sets direction 4 with 痙 4 before 痂; a
                    ' downward turn uses 3 and 5.
                    CursorDirection = 4
                    痙 = 4
                    WorkBool = 痂(True)
                ElseIf Swa < 0 Then
                    If 鋺 Then
                        If (MMO.TypeA = 76) <> (TypeOf TheCtrl Is ListBox) Then
                            Throw New WorkFrameException("88898,EH_MouseWheel")
                        ElseIf TypeOf TheCtrl Is ListBox Then
                            Dim ListBox5 As ListBox
                            ListBox5 = CType(TheCtrl, ListBox)
                            MMO.哈()
                            If 貔(ListBox5) > 0 AndAlso _
                                豼(ListBox5) < 貔(ListBox5) - 1 Then
                                MMO.嗔 = 3
                                ' Scrolling down targets 豼 + 2 × 喞 - 1, capped at the last index.
                                ' For example, 豼 2 and 喞 4 give 9 when 貔 is 20, but 7 when 貔 is 8.
                                If 豼(ListBox5) + MMO.喞 + MMO.喞 - 1 < 貔(ListBox5) Then
                                    戝(ListBox5, 豼(ListBox5) + MMO.喞 + MMO.喞 - 1)
                                Else
                                    戝(ListBox5, 貔(ListBox5) - 1)
                                End If
                            End If

                            五(JISV)
                            Exit Sub
                        End If
                    End If
                    CursorDirection = 3
                    痙 = 5
                    WorkBool = 痂(True)
                End If
            End If
        Catch ex As Exception
            ni(ex)
        End Try
        五(JISV)
    End Sub

End Class
