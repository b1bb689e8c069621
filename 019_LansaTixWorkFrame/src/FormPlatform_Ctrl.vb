' Handles WPF control events for the form and supplies small typed accessors for control
' properties. Each event handler returns at once when 絃 is set; otherwise it saves 現, increments
' it and passes the saved value to 五 on every exit, with exceptions routed to ni. Selection, check
' and text changes are turned into a new item value and passed to 豢 at Px, after CursorDirection,
' 痊 and 痙 are reset. The property helpers below mostly resolve a control index through 鐺 and then
' read the WPF property directly or delegate to DOPL, throwing a WorkFrameException with a coded
' message for unsupported control types.
Option Strict Off
Option Explicit On


Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input

Partial Public MustInherit Class FormPlatform
    Inherits DriverLocalOrOp

#Region "FormPlatform_Control"

    '//===================================================================
    '// コントロールの EventHandler を追加します
    '//

#Region "コントロールの EventHandler を追加"

    ''' <summary>
    ''' Applies a selection or click change to the item nb(Px) according to the sender's type.
    ''' Nothing happens unless 慌 is set and Px is not negative, and a Label sender is ignored.
    ''' </summary>
    Private Sub 檎(ByVal 塞 As Object, ByVal 妻 As System.EventArgs)

        If 絃 Then
            Return
        End If

        ' The value of 現 before the increment is kept so that 五 receives it on every exit,
        ' including after an exception caught below.
        Dim iDspLast_Renamed As Integer
        iDspLast_Renamed = 現
        現 = 現 + 1

        Try

            If 慌 = False OrElse Px < 0 Then
                Call 五(iDspLast_Renamed)
                Exit Sub
            End If

            Dim it As ItemBase = nb(Px)

            If TypeOf 塞 Is Label Then

            ElseIf TypeOf 塞 Is ComboBox Then
                ' When 姙 is set, changes are ignored while DOPL.竊 returns False for myForm.
                If 姙 = True AndAlso DOPL.竊(myForm) = False Then
                    Call 五(iDspLast_Renamed)
                    Exit Sub
                End If
                ' A change is applied only when Operable is True and Prohibited is False.
                If Not Operable OrElse Prohibited Then
                    Call 五(iDspLast_Renamed)
                    Exit Sub
                End If

                If 幵 Then
                    Call 五(iDspLast_Renamed)
                    Exit Sub
                End If

                ' Several paths in this file set 珱 around their own control updates, and this
                ' check skips changes made under that flag.
                If 珱 = False Then

                    Dim cb_Renamed As ComboBox = CType(塞, ComboBox)

                    ' Both branches of DOPL.礫 run the same steps: it.吶 runs first, the sender must
                    ' be the control at Tx, and the value is committed only when 瑚 was set by 碁.
                    If DOPL.礫(cb_Renamed) Then

                        it.吶()

                        ' A change on any control other than the one at Tx beeps and is dropped.
                        If DOPL.祟(cb_Renamed) <> Tx Then
                            Beep()
                            Call 五(iDspLast_Renamed)
                            Exit Sub
                        End If

                        ' 瑚 is cleared so one pending selection is committed only once, and 嗔 is
                        ' set to 2 before the commit.
                        If 瑚 = True Then
                            瑚 = False
                            it.嗔 = 2
                            Dim val As Object
                            ' A null SelectedItem gives a null value; otherwise the item's text is
                            ' converted by it.踵.
                            If 倖(cb_Renamed) Is Nothing Then
                                val = Nothing
                            Else
                                val = it.踵(CStr(倖(cb_Renamed)))
                            End If
                            '--'00/05/10/At------------------------------------
                            it.曼 = it.叟
                            CursorDirection = 1
                            痊 = False
                            痙 = 9
                            ' 豢 receives Px, the converted value and True.
                            Call 豢(Px, val, True)

                        End If

                    Else

                        it.吶()

                        If DOPL.祟(cb_Renamed) <> Tx Then
                            Beep()
                            Call 五(iDspLast_Renamed)
                            Exit Sub
                        End If

                        If 瑚 = True Then
                            瑚 = False
                            it.嗔 = 2
                            Dim val As Object
                            If 倖(cb_Renamed) Is Nothing Then
                                val = Nothing
                            Else
                                val = it.踵(CStr(倖(cb_Renamed)))
                            End If
                            '--'00/05/10/At------------------------------------
                            it.曼 = it.叟
                            CursorDirection = 1
                            痊 = False
                            痙 = 9
                            Call 豢(Px, val, True)

                        End If

                    End If

                End If

            ElseIf TypeOf 塞 Is CheckBox Then

                If 姙 = True AndAlso DOPL.竊(myForm) = False Then
                    Call 五(iDspLast_Renamed)
                    Exit Sub
                End If
                If 珱 = False Then
                    ' ButtonClick is set before the Operable check, so it stays True even when the
                    ' click is then ignored.
                    ButtonClick = True
                    If Not Operable OrElse Prohibited Then
                        Call 五(iDspLast_Renamed)
                        Exit Sub
                    End If

                    Dim cb_Renamed As CheckBox = CType(塞, CheckBox)

                    ' Unlike the ComboBox path, a CheckBox change on a control other than Tx is
                    ' not silently dropped; it throws, asking the caller to use setValue.
                    If DOPL.祟(cb_Renamed) <> Tx Then
                        Throw New WorkFrameException(
                                "｢setValue などを用いてください (SelectedIndexChanged)｣")
                    End If

                    Dim asAc_B As String
                    ' The check state maps to "1" for checked, "0" for unchecked and an empty
                    ' string for any other state.
                    If DOPL.穩(cb_Renamed) = True Then
                        asAc_B = "1"
                    ElseIf DOPL.穩(cb_Renamed) = False Then
                        asAc_B = "0"
                    Else
                        asAc_B = String.Empty
                    End If

                    ' When the mapped text equals the item's current TpStr after DOPL.磆, nothing
                    ' changed and no value is committed.
                    If DOPL.磆(it.TpStr).Equals(asAc_B) = True Then
                        Call 五(iDspLast_Renamed)
                        Exit Sub
                    End If
                    it.吶()
                    it.TpStr = asAc_B
                    CursorDirection = 1
                    痊 = False
                    痙 = 9
                    ' it.踵 is called with no argument only after TpStr has been updated.
                    Dim val As Object = it.踵()
                    Call 豢(Px, val, True)
                End If

            ElseIf TypeOf 塞 Is ListBox Then
                If 姙 = True AndAlso DOPL.竊(myForm) = False Then
                    Call 五(iDspLast_Renamed)
                    Exit Sub
                End If
                ' This branch checks Operable, Prohibited and 珱 together and holds 珱 True for the
                ' whole update, so any nested call of this handler caused by its own SelectedIndex
                ' change does nothing.
                If Operable AndAlso Not Prohibited AndAlso 珱 = False Then
                    珱 = True
                    Dim lb_Renamed As ListBox = CType(塞, ListBox)

                    ' 珱 is cleared before throwing so the flag is not left set by the failure.
                    If DOPL.祟(lb_Renamed) <> Tx Then
                        珱 = False
                        Throw New WorkFrameException(
                            "｢setValue などを用いてください (SelectedIndexChanged)｣")
                    End If

                    Dim s As Integer
                    ' The selected index is rounded down to a multiple of it.喞 and that index is
                    ' selected instead; for example, with 喞 = 3 an index of 7 becomes (7 \ 3) * 3
                    ' = 6.
                    s = (豼(lb_Renamed) \ it.喞) * it.喞
                    戝(lb_Renamed, s)

                    ' PxDe and PxEDe are recomputed from BodyV, EBodyV and De before DOPL.碎 reads
                    ' the kind character for the 鎰-mapped index of Tx from z7.
                    Dim txIndex As Integer = 鎰(Tx)
                    PxDe = BodyV * De
                    PxEDe = EBodyV * De
                    Dim kind As Char = DOPL.碎(z7, txIndex)
                    ' Kind "G" calls 賻 with 3500 only when RunOptionLocalPiece is set; kind "g"
                    ' calls 讓 and then 岷(17); any other kind does nothing here.
                    If RunOptionLocalPiece AndAlso kind = "G"c Then
                        Call 賻(3500, CShort(鍖(Tx)))
                    ElseIf kind = "g"c Then
                        Call 讓(txIndex)
                        Call 岷(17)
                    End If
                    珱 = False
                    ' After 珱 is released, it.哈 runs and a 嗔 of 3 is reset to 0.
                    it.哈()
                    If it.嗔 = 3 Then
                        it.嗔 = 0
                    End If

                End If

            ElseIf TypeOf 塞 Is RadioButton Then

                If 姙 = True AndAlso DOPL.竊(myForm) = False Then
                    Call 五(iDspLast_Renamed)
                    Exit Sub
                End If
                ' Same as the CheckBox path except that there is no Tx check and no
                ' unchanged-value test, so every allowed click commits it.踵 to 豢.
                If 珱 = False Then
                    ButtonClick = True
                    If Not Operable OrElse Prohibited Then
                        Call 五(iDspLast_Renamed)
                        Exit Sub
                    End If

                    it.吶()
                    CursorDirection = 1
                    痊 = False
                    痙 = 9
                    Dim val As Object = it.踵()
                    Call 豢(Px, val, True)
                End If

            End If

        Catch ex As Exception
            ' The exception is handed to ni, and execution continues to the final 五 call.
            Call ni(ex)
        End Try

        Call 五(iDspLast_Renamed)

    End Sub


    ''' <summary>
    ''' Only records whether a pending ComboBox selection should be committed, by setting 瑚, which 檎
    ''' later reads and clears. 瑚 becomes True when DOPL.礫 holds or the sender is the control at Tx,
    ''' and False otherwise; other senders and blocked states leave 瑚 unchanged.
    ''' </summary>
    Private Sub 碁(ByVal 塞 As Object, ByVal 妻 As System.EventArgs)

        If 絃 Then
            Return
        End If

        Dim iDspLast_Renamed As Integer
        iDspLast_Renamed = 現
        現 = 現 + 1

        Try

            If 慌 = False OrElse Px < 0 Then
                Call 五(iDspLast_Renamed)
                Exit Sub
            End If

            If TypeOf 塞 Is ComboBox Then
                If 姙 = True AndAlso DOPL.竊(myForm) = False Then
                    Call 五(iDspLast_Renamed)
                    Exit Sub
                End If
                If Not Operable OrElse Prohibited Then
                    Call 五(iDspLast_Renamed)
                    Exit Sub
                End If
                If 珱 = False Then
                    Dim cb_Renamed As ComboBox = CType(塞, ComboBox)

                    If DOPL.礫(cb_Renamed) Then

                        瑚 = True

                    ElseIf Not (DOPL.祟(cb_Renamed) = Tx) Then
                        瑚 = False
                    Else
                        瑚 = True
                    End If

                End If

            End If

        Catch ex As Exception
            Call ni(ex)
        End Try

        Call 五(iDspLast_Renamed)

    End Sub


    ''' <summary>
    ''' Handles text changes from a TextBox or ComboBox and commits 峩 through 豢 when nb(Px).噎
    ''' reports a change. Qx, PxDe and PxEDe are pointed at the sender's index for the 瘉 calls and
    ''' restored on the normal paths before the item is asked.
    ''' </summary>
    Private Sub 護(ByVal 塞 As Object, ByVal 妻 As TextChangedEventArgs)

        If 絃 Then
            Return
        End If

        ' 麹 also suppresses this handler, before 現 is touched.
        If 麹 Then
            Return
        End If

        Dim iDspLast_Renamed As Integer
        iDspLast_Renamed = 現
        現 = 現 + 1

        Try

            ' These three state changes happen even when 慌 is False and the handler exits next.
            NeglectLostFocusCheck22 = False
            鎔 = True
            幇 = 幇 - 1
            If Not 慌 Then
                Call 五(iDspLast_Renamed)
                Exit Sub
            End If

            Dim ctl As Control
            ' A sender that is not a Control, or a Control other than ComboBox and TextBox, throws
            ' a coded message.
            If TypeOf 塞 Is Control Then
                ctl = CType(塞, Control)
            Else
                Throw New WorkFrameException("88781,EH_TextChanged")
            End If

            Dim isTyped As Boolean
            Dim saveQx, savePxDe, savePxEDe As Integer
            Dim notTextBox As Boolean

            If TypeOf ctl Is ComboBox Then
                Dim cb_Renamed As ComboBox = CType(ctl, ComboBox)
                ' A ComboBox for which DOPL.礫 is False is ignored entirely.
                If Not DOPL.礫(cb_Renamed) Then
                    Call 五(iDspLast_Renamed)
                    Exit Sub
                End If
            ElseIf TypeOf ctl Is TextBox Then
                Dim tb_Renamed As TextBox = CType(ctl, TextBox)
                ' For an operable TextBox (with 瘟 clear) whose text is null or empty after DOPL.磆,
                ' 瘉 is called with 0 and "c" against the TextBox's own index, with Qx, PxDe and
                ' PxEDe saved and restored around the call.
                If Operable AndAlso Not 瘟 Then
                    If DOPL.諂(tb_Renamed) Is Nothing OrElse DOPL.磆(DOPL.諂(tb_Renamed)).Length = 0 Then
                        Dim keepQx As Integer = Qx
                        Dim keepPxDe As Integer = PxDe
                        Dim keepPxEDe As Integer = PxEDe
                        Qx = 鎰(DOPL.祟(ctl))
                        PxDe = BodyV * De
                        PxEDe = EBodyV * De
                        Call 瘉(0, "c"c)
                        Qx = keepQx
                        PxDe = keepPxDe
                        PxEDe = keepPxEDe
                    End If
                End If
            Else
                Throw New WorkFrameException("88782,EH_TextChanged")
            End If

            isTyped = False

            saveQx = Qx
            savePxDe = PxDe
            savePxEDe = PxEDe
            ' Qx now holds the sender's index through 鎰, the same mapping used for Tx elsewhere in
            ' this file.
            Qx = 鎰(DOPL.祟(ctl))
            PxDe = BodyV * De
            PxEDe = EBodyV * De

            notTextBox = False
            If Not (TypeOf ctl Is TextBox) Then
                notTextBox = True
            End If

            ' When 珱 is set, only the saved values are restored and nothing is committed; a
            ' TextBox goes through the 幤 handling, and a ComboBox goes to the final branch.
            If 珱 Then
                Qx = saveQx
                PxDe = savePxDe
                PxEDe = savePxEDe
            ElseIf Not notTextBox Then
                ' 幤 chooses how 瘉 is called: 99999999 means 瘉(0, "c") and leaves 幤 as it is.
                If 幤 = 99999999 Then
                    Call 瘉(0, "c"c)
                ElseIf 幤 >= 500000 Then
                    If DOPL.磆(DOPL.諂(ctl)).Length > 0 Then
                        Call 瘉(幤 - 500000, "p"c)
                        幤 = 99999999
                    End If
                Else
                    ' A smaller 幤 uses "p" when 0 <= 幤 < 痕 and "c" otherwise, and it is always
                    ' reset to 99999999 afterwards.
                    If 幤 >= 0 AndAlso 幤 < 痕 Then
                        Call 瘉(幤, "p"c)
                    Else
                        Call 瘉(幤, "c"c)
                    End If
                    幤 = 99999999
                End If
                Qx = saveQx
                PxDe = savePxDe
                PxEDe = savePxEDe

                If TypeOf ctl Is ComboBox Then
                    Dim cb_Renamed As ComboBox = CType(ctl, ComboBox)
                    If DOPL.礫(cb_Renamed) Then
                        If 帋(cb_Renamed) Then
                            Dim keepFlag As Boolean = 珱
                            珱 = True
                            Call 鎭(cb_Renamed, nb(鍖(DOPL.祟(ctl))).TpStr)
                            珱 = keepFlag
                            Call 五(iDspLast_Renamed)
                            Exit Sub
                        End If
                    Else
                        Throw New WorkFrameException("88783,EH_TextChanged")
                    End If
                End If

                ' nb(Px).噎 decides from the control whether the item changed, and only then is 峩
                ' passed to 豢.
                If nb(Px).噎(ctl, isTyped) Then
                    CursorDirection = 1
                    痊 = False
                    痙 = 9
                    Call 豢(Px, 峩, True)
                End If
            Else
                Qx = saveQx
                PxDe = savePxDe
                PxEDe = savePxEDe
                If TypeOf ctl Is ComboBox Then
                    Dim cb_Renamed As ComboBox = CType(ctl, ComboBox)
                    If DOPL.礫(cb_Renamed) Then
                        ' While the drop-down is open, the item's TpStr is taken from 帑 and
                        ' written back through 鎭 under 珱, and nothing is committed yet.
                        If 帋(cb_Renamed) Then
                            Dim keepFlag As Boolean = 珱
                            珱 = True
                            Dim it As ItemBase = nb(鍖(DOPL.祟(ctl)))
                            it.TpStr = 帑(cb_Renamed)
                            Call 鎭(cb_Renamed, it.TpStr)
                            珱 = keepFlag
                            Call 五(iDspLast_Renamed)
                            Exit Sub
                        End If
                    Else
                        Throw New WorkFrameException("88783,EH_TextChanged")
                    End If
                End If

                ' In this path 噎 is always passed False.
                If nb(Px).噎(ctl, False) Then
                    CursorDirection = 1
                    痊 = False
                    痙 = 9
                    Call 豢(Px, 峩, True)
                End If
            End If

        Catch ex As Exception
            Call ni(ex)
        End Try

        Call 五(iDspLast_Renamed)

    End Sub


    ''' <summary>
    ''' Tells the two scroll bars apart by the name that DOPL.竓 returns, lower-cased and compared
    ''' with "vs_scrl" and "vs_escrl"; any other scroll bar is ignored.
    ''' </summary>
    Private Sub 醐(ByVal 塞 As Object, ByVal 妻 As ScrollEventArgs)

        If 絃 Then
            Return
        End If

        Dim iDspLast_Renamed As Integer
        iDspLast_Renamed = 現
        現 = 現 + 1

        Try

            If DOPL.竓(CType(塞, ScrollBar)).ToLower.Equals("vs_scrl") Then
                ' When ScrlEndScroll is set, only the scroll event type DOPL.罘 is acted on;
                ' otherwise every scroll event is.
                If ScrlEndScroll = False OrElse 妻.ScrollEventType = DOPL.罘 Then

                    ' An incomplete current item is completed before the view moves.
                    If IsCurrentItemIncomplete() Then
                        MakeCurrentItemComplete()
                    End If

                    If BodyN > 0 Then
                        ' Bit 2 of 皀 becomes the flag for 貶 (True when the bit is clear) and is
                        ' then cleared by masking with 5; bit 4 is treated the same way for 賈 with
                        ' mask 3. For example, 皀 = 6 gives 貶(..., False), then 4, then 賈(...,
                        ' False), then 0.
                        Call 貶(CInt(妻.NewValue), ((皀 And 2) = 0))
                        皀 = 皀 And 5
                    End If

                    ' With 錮 set, the first scroll bar also drives 賈 with the same new value.
                    If 錮 = True Then
                        Call 賈(CInt(妻.NewValue), ((皀 And 4) = 0))
                        皀 = 皀 And 3
                    End If

                End If

            ElseIf DOPL.竓(CType(塞, ScrollBar)).ToLower.Equals("vs_escrl") Then
                If EScrlEndScroll = False OrElse 妻.ScrollEventType = DOPL.罘 Then

                    If IsCurrentItemIncomplete() Then
                        MakeCurrentItemComplete()
                    End If

                    ' The second bar updates only 賈, and only when EBodyN is positive.
                    If EBodyN > 0 Then
                        Call 賈(CInt(妻.NewValue), ((皀 And 4) = 0))
                        皀 = 皀 And 3
                    End If

                End If

            End If

        Catch ex As Exception
            Call ni(ex)
        End Try

        Call 五(iDspLast_Renamed)

    End Sub


    ''' <summary>
    ''' Timer tick handler that disables myTimer first, so each start yields one tick. It then runs
    ''' the start-up pass if TimerStartUp is set, acts on a pending 嵜 request, and always finishes
    ''' with 癇 unless an exception intervenes.
    ''' </summary>
    Protected Sub nk(ByVal 塞 As Object, ByVal 妻 As System.EventArgs)

        If 絃 Then
            Return
        End If

        Dim iDspLast_Renamed As Integer
        iDspLast_Renamed = 現
        現 = 現 + 1

        Try

            myTimer.IsEnabled = False

            ' TimerStartUp is cleared on entry, so the start-up pass runs only once.
            If TimerStartUp Then
                TimerStartUp = False
                珱 = True
                Dim formTypeName As String = myFormHook.GetType().ToString()
                ' Prohibited is set when the hooked form's type name is neither MainForm nor ends
                ' in "." & MainForm; for example, with MainForm "Main", "App.Main" passes and
                ' "App.Sub" is prohibited.
                If Not formTypeName.Equals(MainForm) AndAlso Not formTypeName.EndsWith("." & MainForm) Then
                    Prohibited = True
                End If

                Dim col, tx As Integer
                Dim errText As String
                ' For each repeated row, 崚 gets the control index BodyTx + BodyN * row + col and 向
                ' of the same column in row 0; for example, BodyTx 10, BodyN 3, row 2, col 1 gives
                ' 17, paired with index 11. 珱 stays True across both loops.
                If BodyN > 0 Then
                    For row As Integer = 1 To MaxDspC
                        For col = 0 To BodyN - 1
                            tx = BodyTx + BodyN * row + col
                            Call 崚(tx, 向(BodyTx + col))
                        Next col
                    Next row
                End If
                If EBodyN > 0 Then
                    For row As Integer = 1 To MaxEDspC
                        For col = 0 To EBodyN - 1
                            tx = EBodyTx + EBodyN * row + col
                            Call 崚(tx, 向(EBodyTx + col))
                        Next col
                    Next row
                End If
                珱 = False
                ' A non-null text from 豺 becomes an exception, raised only after 珱 has been
                ' cleared.
                errText = 豺()
                If errText IsNot Nothing Then
                    Throw New WorkFrameException(errText)
                End If
            End If

            ' 嵜 9 moves the cursor to ki(). 嵜 11 calls 嶄 only when 麼 is 1 and 誤 equals Tx, and
            ' always resets 誤 to -1. Both cases reset 嵜 to 0.
            If 嵜 = 9 Then
                嵜 = 0
                Dim cursorPos As Integer = ki()
                SetCursor(cursorPos)
            ElseIf 嵜 = 11 Then
                嵜 = 0
                If 麼 = 1 AndAlso 誤 = Tx Then
                    Call 嶄(語, 麼)
                End If
                誤 = -1
            End If

            Call 癇()

        Catch ex As Exception
            Call ni(ex)
        End Try

        Call 五(iDspLast_Renamed)

    End Sub


    Private Sub 乞(ByVal 塞 As Object, ByVal 妻 As System.EventArgs)

        If 絃 Then
            Return
        End If

        Dim iDspLast_Renamed As Integer
        iDspLast_Renamed = 現
        現 = 現 + 1

        Try
            Beep()
            SetCursor(0)
        Catch ex As Exception
            Call ni(ex)
        End Try

        Call 五(iDspLast_Renamed)

    End Sub


    ''' <summary>
    ''' DOPL.稟 is called with True even when 絃 suppresses the rest, so it runs for every key event;
    ''' CursorSet is then cleared before SetCursor(1).
    ''' </summary>
    Private Sub 鯉(ByVal 塞 As Object, ByVal 妻 As KeyEventArgs)

        If 絃 Then
            DOPL.稟(妻, True)
            Return
        End If

        Dim iDspLast_Renamed As Integer
        iDspLast_Renamed = 現
        現 = 現 + 1

        Try
            CursorSet = False
            DOPL.稟(妻, True)
            SetCursor(1)
        Catch ex As Exception
            Call ni(ex)
        End Try

        Call 五(iDspLast_Renamed)

    End Sub


    ''' <summary>
    ''' Passes the text input to DOPL.稠 with True and then calls SetCursor(1); unlike 鯉, it does
    ''' nothing while 絃 is set.
    ''' </summary>
    Private Sub 交(ByVal 塞 As Object, ByVal 妻 As TextCompositionEventArgs)

        If 絃 Then
            Return
        End If

        Dim iDspLast_Renamed As Integer
        iDspLast_Renamed = 現
        現 = 現 + 1

        Try
            DOPL.稠(妻, True)
            SetCursor(1)
        Catch ex As Exception
            Call ni(ex)
        End Try

        Call 五(iDspLast_Renamed)

    End Sub

#End Region


#End Region


#Region "FormPlatform_Draw"

#End Region


#Region "FormPlatform_CtrlProperty"

    Friend Function 幢(ByVal 塞 As Integer) As System.Windows.Media.Brush
        Return DOPL.竏(鐺(塞))
    End Function

    Private Shared Function 佼(ByVal 塞 As Control) As System.Windows.Media.Brush
        Return 塞.Foreground
    End Function

    Private Function 侯(ByVal 塞 As Integer) As Double
        Return DOPL.秡(鐺(塞))
    End Function

    Friend Shared Function 貔(ByVal 塞 As ListBox) As Integer
        Return 塞.Items.Count
    End Function

    Friend Shared Function 貔(ByVal 妻 As ComboBox) As Integer
        Return 妻.Items.Count
    End Function

    ''' <summary>
    ''' Item count for the control at the index; only ListBox and ComboBox are supported, and any
    ''' other type throws.
    ''' </summary>
    Friend Function 幗(ByVal 塞 As Integer) As Integer
        If TypeOf 鐺(塞) Is ListBox Then
            Return 貔(CType(鐺(塞), ListBox))
        ElseIf TypeOf 鐺(塞) Is ComboBox Then
            Return 貔(CType(鐺(塞), ComboBox))
        Else
            Throw New WorkFrameException("86810,GetCtItemCountTx")
        End If
    End Function

    Private Function 候(ByVal 塞 As Integer) As Integer
        Return DOPL.禮(鐺(塞))
    End Function

    ''' <summary>
    ''' Returns item 妻 converted with CStr; an index outside the Items collection fails in the WPF
    ''' indexer.
    ''' </summary>
    Friend Function 幎(ByVal 塞 As Integer, ByVal 妻 As Integer) As String
        If TypeOf 鐺(塞) Is ListBox Then
            Return CStr(CType(鐺(塞), ListBox).Items(妻))
        ElseIf TypeOf 鐺(塞) Is ComboBox Then
            Return CStr(CType(鐺(塞), ComboBox).Items(妻))
        Else
            Throw New WorkFrameException("86710,GetCtListBoxListTx")
        End If
    End Function

    Friend Shared Function 幀(ByVal 塞 As TextBox) As Integer
        Return 塞.MaxLength
    End Function

    Friend Function 幃(ByVal 塞 As Integer) As String
        Return DOPL.竓(鐺(塞))
    End Function

    Friend Shared Function 幄(ByVal 塞 As ScrollBar) As Integer
        Return CInt(塞.LargeChange)
    End Function

    Friend Shared Function 豼(ByVal 塞 As ListBox) As Integer
        Return 塞.SelectedIndex
    End Function

    Friend Shared Function 豼(ByVal 妻 As ComboBox) As Integer
        Return 妻.SelectedIndex
    End Function

    Private Shared Function 倖(ByVal 塞 As ComboBox) As Object
        Return 塞.SelectedItem
    End Function

    Friend Function 帷(ByVal 塞 As Integer) As Integer
        If TypeOf 鐺(塞) Is TextBox Then
            Return DOPL.窈(CType(鐺(塞), TextBox))
        ElseIf TypeOf 鐺(塞) Is ComboBox Then
            Return DOPL.窈(CType(鐺(塞), ComboBox))
        Else
            Throw New WorkFrameException("87110,GetCtSelectionLengthTx")
        End If
    End Function

    Friend Function 帶(ByVal 塞 As Integer) As Integer
        If TypeOf 鐺(塞) Is TextBox Then
            Return DOPL.窗(CType(鐺(塞), TextBox))
        ElseIf TypeOf 鐺(塞) Is ComboBox Then
            Return DOPL.窗(CType(鐺(塞), ComboBox))
        Else
            Throw New WorkFrameException("87210,GetCtSelectionStartTx")
        End If
    End Function

    ''' <summary>
    ''' A CheckBox is read only when its item's TypeA is 75, and it uses the same "1", "0" or empty
    ''' mapping as 檎; every other control returns DOPL.諂.
    ''' </summary>
    Friend Function 帛(ByVal 塞 As Integer) As String
        If TypeOf 鐺(塞) Is CheckBox Then
            If nb(鍖(塞)).TypeA <> 75 Then
                Throw New WorkFrameException("89310,GetCtTextTx")
            End If
            Dim cb_Renamed As CheckBox = CType(鐺(塞), CheckBox)
            If DOPL.穩(cb_Renamed) = True Then
                Return "1"
            ElseIf DOPL.穩(cb_Renamed) = False Then
                Return "0"
            Else
                Return String.Empty
            End If
        Else
            Return DOPL.諂(鐺(塞))
        End If
    End Function

    ''' <summary>
    ''' An editable ComboBox returns the selected text of the box that DOPL.閻 gives; otherwise the
    ''' result is SelectedItem.ToString, which needs an item to be selected.
    ''' </summary>
    Friend Shared Function 帑(ByVal 塞 As ComboBox) As String
        If 塞.IsEditable Then
            Return DOPL.閻(塞).SelectedText
        Else
            Return 塞.SelectedItem.ToString()
        End If
    End Function

    Friend Shared Function 帙(ByVal 塞 As TextBox) As System.Windows.HorizontalAlignment
        Return 塞.HorizontalContentAlignment
    End Function

    Friend Shared Function 帚(ByVal 塞 As System.Windows.Window) As System.Windows.WindowState
        Return 塞.WindowState
    End Function

    Private Function 公(ByVal 塞 As Integer) As Integer
        Return DOPL.禪(鐺(塞))
    End Function

    Private Shared Function 功(ByVal 塞 As CheckBox) As Boolean
        Return True
    End Function

    Private Shared Function 効(ByVal 塞 As CheckBox) As Boolean
        Return True
    End Function

    Private Shared Function 勾(ByVal 塞 As CheckBox) As Boolean
        Return True
    End Function

    Friend Shared Function 帋(ByVal 塞 As ComboBox) As Boolean
        Return 塞.IsDropDownOpen
    End Function

    ''' <summary>
    ''' A control qualifies only when DOPL.竊, IsTabStop and DOPL.窰 all hold, and evaluation stops at
    ''' the first False.
    ''' </summary>
    Friend Shared Function 已(ByVal 塞 As Control) As Boolean
        Return DOPL.竊(塞) AndAlso 口(塞) AndAlso DOPL.窰(塞)
    End Function

    Friend Overrides Function 譏(ByVal 塞 As Integer) As Boolean
        Return 已(鐺(塞))
    End Function

    ''' <summary>
    ''' Any control that is not a TextBox counts as not accepting Return.
    ''' </summary>
    Friend Shared Function 巫(ByVal 塞 As Control) As Boolean
        If TypeOf 塞 Is TextBox Then
            Dim tb_Renamed As TextBox = CType(塞, TextBox)
            Return tb_Renamed.AcceptsReturn
        Else
            Return False
        End If
    End Function

    Private Shared Function 厚(ByVal 塞 As TextBox) As Boolean
        Return 塞.AcceptsReturn
    End Function

    Private Shared Function 口(ByVal 塞 As Control) As Boolean
        Return 塞.IsTabStop
    End Function

    Private Function 向(ByVal 塞 As Integer) As Boolean
        Return DOPL.窰(鐺(塞))
    End Function

    Friend Shared Function 巛(ByVal 塞 As TextBox) As Boolean
        Return 塞.IsReadOnly
    End Function

    ''' <summary>
    ''' Any wrapping mode other than NoWrap counts as wrapping.
    ''' </summary>
    Private Shared Function 后(ByVal 塞 As TextBox) As Boolean
        Return Not (塞.TextWrapping = System.Windows.TextWrapping.NoWrap)
    End Function

    Private Shared Function 喉(ByVal 塞 As CheckBox) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' A null IsChecked counts as unchecked.
    ''' </summary>
    Private Shared Function 坑(ByVal 塞 As CheckBox) As Boolean
        Return 塞.IsChecked.HasValue AndAlso 塞.IsChecked.Value
    End Function

    Private Shared Sub 垢(ByVal 塞 As CheckBox, ByVal 妻 As Boolean)
        塞.IsChecked = 妻
    End Sub

    Friend Sub 巖(ByVal 塞 As Integer, ByVal 妻 As System.Windows.Media.Brush)
        DOPL.誣(鐺(塞), 妻)
    End Sub

    ''' <summary>
    ''' Only a RadioButton is accepted, and any other type throws.
    ''' </summary>
    Friend Sub 巒(ByVal 塞 As Integer, ByVal 妻 As Boolean)
        If TypeOf 鐺(塞) Is RadioButton Then
            CType(鐺(塞), RadioButton).IsChecked = 妻
        Else
            Throw New WorkFrameException("89510,SetCtCheckedRadioTx")
        End If
    End Sub

    Private Shared Sub 好(ByVal 塞 As CheckBox, ByVal 妻 As Boolean?)
        塞.IsChecked = 妻
    End Sub

    ''' <summary>
    ''' Passing Nothing sets the CheckBox to the indeterminate state.
    ''' </summary>
    Friend Sub 巓(ByVal 塞 As Integer, ByVal 妻 As Boolean?)
        If TypeOf 鐺(塞) Is CheckBox Then
            好(CType(鐺(塞), CheckBox), 妻)
        Else
            Throw New WorkFrameException("89110,SetCtCheckStateTx")
        End If
    End Sub

    Private Shared Sub 孔(ByVal 塞 As Control, ByVal 妻 As ContextMenu)
        塞.ContextMenu = 妻
    End Sub

    Friend Shared Sub 巍(ByVal 塞 As TextBox, ByVal 妻 As CharacterCasing)
        塞.CharacterCasing = 妻
    End Sub

    Friend Sub 巉(ByVal 塞 As Integer, ByVal 妻 As Boolean)
        DOPL.諄(CType(鐺(塞), System.Windows.UIElement), 妻)
    End Sub

    Friend Sub 嶼(ByVal 塞 As Integer, ByVal 妻 As System.Windows.Media.Brush)
        DOPL.竍(鐺(塞), 妻)
    End Sub

    Private Sub 孝(ByVal 塞 As Integer, ByVal 妻 As Double)
        DOPL.窩(鐺(塞), 妻)
    End Sub

    ''' <summary>
    ''' The state and conversion mode are applied to InputMethod.Current.
    ''' </summary>
    Friend Shared Sub 嶷(ByVal 塞 As Control, ByVal 妻 As InputMethodState, ByVal 宰 As ImeConversionModeValues)
        Dim im As InputMethod = InputMethod.Current
        im.ImeState = 妻
        im.ImeConversionMode = 宰
    End Sub

    Friend Sub 嶐(ByVal 塞 As Integer, ByVal 妻 As InputMethodState, ByVal 宰 As ImeConversionModeValues)
        嶷(鐺(塞), 妻, 宰)
    End Sub

    Private Sub 宏(ByVal 塞 As Integer, ByVal 妻 As Double)
        DOPL.穽(鐺(塞), 妻)
    End Sub

    ''' <summary>
    ''' A TextBox gets MaxLength directly; a ComboBox passes it to the TextBox from DOPL.閻 and skips
    ''' it when that is Nothing; other types throw.
    ''' </summary>
    Private Shared Sub 工(ByVal 塞 As Control, ByVal 妻 As Integer)
        If TypeOf 塞 Is TextBox Then
            CType(塞, TextBox).MaxLength = 妻
        ElseIf TypeOf 塞 Is ComboBox Then
            Dim tb_Renamed As TextBox = DOPL.閻(CType(塞, ComboBox))
            If tb_Renamed IsNot Nothing Then
                tb_Renamed.MaxLength = 妻
            End If
        Else
            Throw New WorkFrameException("66290,SetCtMaxLength")
        End If
    End Sub

    Friend Shared Sub 嶽(ByVal 塞 As Control, ByVal 妻 As String)
        塞.Name = 妻
    End Sub

    Private Shared Sub 巧(ByVal 塞 As ScrollBar, ByVal 妻 As Integer)
        塞.LargeChange = 妻
    End Sub

    Friend Shared Sub 嶮(ByVal 塞 As ScrollBar, ByVal 妻 As Integer)
        塞.Maximum = 妻
    End Sub

    Friend Shared Sub 嶬(ByVal 塞 As ScrollBar, ByVal 妻 As Integer)
        塞.Minimum = 妻
    End Sub

    Friend Shared Sub 嶝(ByVal 塞 As ScrollBar, ByVal 妻 As Integer)
        塞.Value = 妻
    End Sub

    Private Shared Sub 巷(ByVal 塞 As TextBox, ByVal 妻 As Boolean)
        塞.IsReadOnly = 妻
    End Sub

    ''' <summary>
    ''' Per the WPF Selector, an index of -1 clears the selection.
    ''' </summary>
    Friend Shared Sub 戝(ByVal 塞 As ListBox, ByVal 妻 As Integer)
        塞.SelectedIndex = 妻
    End Sub

    Friend Shared Sub 戝(ByVal 宰 As ComboBox, ByVal 彩 As Integer)
        宰.SelectedIndex = 彩
    End Sub

#End Region

End Class
