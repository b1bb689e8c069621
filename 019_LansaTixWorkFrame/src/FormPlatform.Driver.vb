' Handles the WPF input events of an application screen (clicks, double clicks, keyboard focus
' arriving at a control, and key previews) and keeps the form's cursor, line and button state in
' step with them. Each handler turns the sender into an index with DOPL.祟 and maps that index to a
' second one with 鍖. It then places the index in one of four sections by comparing it with BodyTx,
' EBodyTx, TailTx and ControlsC, and only then does control-specific work. The handlers share the
' nesting counter 現: each saves it, increments it, and passes the saved value to 五 on each exit
' after the increment. 五 is also where a form-base id switched by the focus handler is put back. 廁
' prepares a value for the selection-list path of the focus handler, and 互 and 庠 enable toolbar
' buttons from the current position and Mode.
Option Strict On

Option Explicit On

Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Threading
Imports System.Windows.Media
Imports System.Timers

''' ************************************************************************************************
'''
''' <summary>
''' アプリケーション画面プラットホームのためのドライバ（クラス）です。
''' </summary>
''' 
''' <remarks>
''' このクラスはラジオボタングループをサポートしていません。
''' </remarks>
''' 
''' <seealso cref="DriverSuper" />
''' 
''' <allowed>n/a</allowed>
''' 
''' ************************************************************************************************
'''
Partial Public MustInherit Class FormPlatform
    Inherits DriverLocalOrOp
    '
    '///////////////////////////////////////////////////////////////////////////////
    '///////////////////////////////////////////////////////////////////////////////

    '-- add start 10.60.08.11

    '-- add end 10.60.08.11










    '
    '///////////////////////////////////////////////////////////////////////////////

    '
    '///////////////////////////////////////////////////////////////////////////////
    Private Sub 菰(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)

        ' Returns before the nesting counter is touched, so this exit needs no call to 五.
        If 絃 = True Then Exit Sub

        ' Keeps the level as it was on entry; every later exit, including the one after the Catch,
        ' hands it back to 五 so that nested event handling unwinds to the right depth.
        Dim nestLevel As Integer = 現
        現 += 1

        Try
            Dim ctl As System.Windows.Controls.Control
            ' Only WPF Controls can be mapped to an index; any other sender raises a
            ' WorkFrameException, which the Catch below passes to ni.
            If TypeOf sender Is System.Windows.Controls.Control Then
                ctl = CType(sender, System.Windows.Controls.Control)
            Else
                Throw New WorkFrameException("88726,EH_Click")
            End If


            ' While the form is not operable or input is prohibited, the click is ignored, but the
            ' counter is still restored.
            If Operable = False OrElse Prohibited = True Then
                五(nestLevel)
                Exit Sub
            End If

            Dim txIndex As Integer

            '-- add start ' 10.60.14.20
            If TypeOf ctl Is System.Windows.Controls.RadioButton Then
                txIndex = DOPL.祟(ctl)
            Else
                txIndex = DOPL.祟(ctl)
            End If
            '-- add end ' 10.60.14.20

            If txIndex < 0 Then
                ' A negative index is rejected by exception rather than used to address nb.
                Throw New WorkFrameException("98810,EH_Click")
            End If

            ' lineNo stays -1 for the head and tail sections; section takes 1, 3, 5 or 7 for head,
            ' body, extra body and tail.
            Dim lineNo As Integer = -1,
                section As Integer

            ' The ranges are tested in ascending order, so each section begins where the previous
            ' one ends; an index at or past ControlsC is an error.
            If txIndex < BodyTx Then
                lineNo = -1
                section = 1
            ElseIf txIndex < EBodyTx Then
                ' Each body line holds BodyN controls, so integer division gives the line offset;
                ' e.g. BodyTx=10, BodyN=4, TopDe=2, txIndex=17 gives (7 \ 4) + 2 = 3.
                lineNo = (txIndex - BodyTx) \ BodyN + TopDe
                section = 3
            ElseIf txIndex < TailTx Then
                ' Same scheme for the extra body, counted from EBodyTx in steps of EBodyN and
                ' offset by TopEDe.
                lineNo = (txIndex - EBodyTx) \ EBodyN + TopEDe
                section = 5
            ElseIf txIndex < ControlsC Then
                lineNo = -1
                section = 7
            Else
                Throw New WorkFrameException("98820,EH_Click")
            End If

            ' pxIndex, not txIndex, is the index used with nb for the rest of the handler.
            Dim pxIndex As Integer = 鍖(txIndex)

            ' When 姙 is set, an item whose 咐() returns False swallows the click.
            If 姙 AndAlso nb(pxIndex).咐() = False Then
                五(nestLevel)
                Exit Sub
            End If
            '
            '
            '[checking something]
            '---------------------------
            Dim isLabelOrText As Boolean = False

            ' Labels and text boxes take the same path further down, so one flag covers both.
            If TypeOf ctl Is System.Windows.Controls.Label Then

                isLabelOrText = True

            ElseIf TypeOf ctl Is System.Windows.Controls.TextBox Then

                isLabelOrText = True

            End If

            If TypeOf ctl Is System.Windows.Controls.CheckBox Then
                '--------------------------------------------------
                ' "focus gets" function of CheckBox
                '
                If 癰 = True AndAlso Tx = txIndex Then
                    ' The box is toggled only when 癰 is set and the clicked box is already the
                    ' current Tx, so a click that only moves focus onto it does not toggle it
                    ' here.
                    Dim chk As System.Windows.Controls.CheckBox = CType(ctl, System.Windows.Controls.CheckBox)
                    ' 垢 receives the inverse of 坑(chk); when 喉(chk) is True nothing is toggled.
                    If 喉(chk) = False Then
                        垢(chk, (Not 坑(chk)))
                    End If
                End If
                '--------------------------------------------------
            ElseIf TypeOf ctl Is System.Windows.Controls.RadioButton Then
                '-- add start ' 10.60.08.11
                '------------------------------------------------
                ' "focus gets" function of RadioButton
                '
                If 後 = True Then
                    後 = False
                    ' A pending 後 flag is consumed by this click: it is cleared and the cursor is
                    ' set to 0 instead of a value being entered.
                    SetCursor(0)
                    '--------------------------------------------
                Else
                    ' Tx and Px are shifted back by the offset DOPL.眩 gives for this button, so
                    ' that item and 豢 work on the shifted index; e.g. txIndex=20 with offset 2
                    ' gives Tx=18.
                    If 珱 = False Then
                        ' add start ' 10.60.14.30
                        ButtonClick = True
                        ' add end ' 10.60.14.30

                        Dim offsetFD As Integer = DOPL.眩(DOPL.竓(ctl))
                        ' Tx and Px are saved here and restored once 豢 returns, so the click
                        ' leaves them as they were.
                        Dim saveTx As Integer = Tx
                        Dim savePx As Integer = Px
                        Tx = txIndex - offsetFD
                        Px = pxIndex - offsetFD
                        Dim item As ItemBase
                        item = nb(Px)
                        item.吶()
                        ' The item's text becomes the offset itself, converted by DOPL.誥, and 踵()
                        ' below reads the value from that text.
                        item.TpStr = DOPL.誥(offsetFD)
                        CursorDirection = 1
                        痙 = 9

                        Dim ob As Object = item.踵()
                        豢(Px, ob, False)

                        Tx = saveTx
                        Px = savePx
                    End If
                End If
            ElseIf isLabelOrText Then
                '--------------------------------------------------
                '[Label or TextBox]
                '
                'ctl might be the cell of Head when an error message is indicated
                'in the CD_Head_set_process of CD processing.
                '
                If section = 3 OrElse section = 5 Then
                    瓏(lineNo)
                End If

                ' Only items for which 娉 is False and 咢() is False run the G/g action on a single
                ' click; the double-click handler runs it for the opposite case.
                If 娉 = False AndAlso nb(pxIndex).咢() = False Then
                    '
                    Dim lastLine As Integer = 10000
                    ' Head and tail items keep the limit of 10000, so their De check passes unless
                    ' De is larger than that.
                    If pxIndex < BodyPx Then
                        '//
                    ElseIf pxIndex < EBodyPx Then
                        ' For body items the limit is LastDe minus 癢(); for extra-body items it is
                        ' LastEDe minus GetEDeCompensation().
                        lastLine = LastDe - 癢()
                    ElseIf pxIndex < TailPx Then
                        lastLine = LastEDe - GetEDeCompensation()
                    End If

                    If De <= lastLine Then
                        ' Six cursor values are saved so that 賻 or 讓 can run as if this control
                        ' held the cursor, and the real position is put back afterwards.
                        Dim saveQx As Integer = Qx
                        Dim saveTx As Integer = Tx
                        Dim saveTxPos As Integer = 鐫
                        Dim savePx As Integer = Px
                        Dim wkDe As Integer = De
                        Dim wkDe2 As Integer = De2
                        '---------------------
                        '    @de
                        Tx = txIndex
                        鐫 = txIndex
                        Px = pxIndex
                        ' 夥 gives the line for Px; a negative result sets De to 0 instead, so PxDe
                        ' and PxEDe below never become negative multiples.
                        De2 = 夥(Px)
                        ' @de
                        If De2 < 0 Then
                            De = 0
                        Else
                            De = De2
                        End If
                        '  @PxDe
                        PxDe = BodyV * De
                        '  @PxEDe
                        PxEDe = EBodyV * De
                        '  @qx(set)
                        Qx = 鎰(Tx)
                        '  @GC
                        Dim gc As Char = DOPL.碎(z7, Qx)

                        ' The character at Qx in z7 selects the action; 'G' runs only under
                        ' RunOptionLocalPiece, while 'g' calls 讓 for Qx followed by 岷 with no
                        ' option check.
                        If RunOptionLocalPiece = True AndAlso gc = "G"c Then
                            賻(3500, CShort(Px))
                            '
                        ElseIf gc = "g"c Then
                            讓(Qx)
                            岷(17)
                        End If

                        ' Restores the saved cursor values in the same set that was saved above.
                        Qx = saveQx
                        Tx = saveTx
                        鐫 = saveTxPos
                        Px = savePx
                        De = wkDe
                        De2 = wkDe2

                        ' PxDe and PxEDe are recomputed from the restored De so that they match it
                        ' again.
                        PxDe = BodyV * De
                        PxEDe = EBodyV * De
                    End If

                ElseIf 娉 = True Then
                    '//
                End If

                ' For body and extra-body clicks, 璧() runs after line selection and any G/g
                ' action.
                If section = 3 OrElse section = 5 Then
                    '//
                    '
                    璧()

                End If
                '--------------------------------------------------
            ElseIf TypeOf ctl Is System.Windows.Controls.ComboBox Then
                '---------------------------------------------------
                '[ComboBox]
                '
                Dim combo As System.Windows.Controls.ComboBox = CType(ctl, System.Windows.Controls.ComboBox)

                ' A combo box for which 帋 returns True goes to 虎; otherwise 譏 is called for the
                ' index, but only when 銛 is set.
                If 帋(combo) Then
                    虎(combo)
                Else
                    If 銛 = True Then
                        Dim result As Boolean = 譏(txIndex)
                    End If
                End If
            End If

        Catch ex As Exception
            ' Exceptions, including the WorkFrameExceptions raised above, end at ni, and execution
            ' still falls through to 五 after the Try block.
            ni(ex)
        End Try

        五(nestLevel)

    End Sub

    Private Sub 虎(ByVal combo As System.Windows.Controls.ComboBox)
        ' Returns at once unless 銛 is set; the rest compares DOPL.竏 and 佼 results with DriverSuper
        ' constants.
        If 銛 = False Then Exit Sub
        If DOPL.竏(combo).Equals(DriverSuper.畆) = True Then
            If 佼(combo).Equals(DriverSuper.畩) = True Then
                '//
            End If
        End If
    End Sub

    Private Sub 誇(ByVal sender As System.Object, _
                  ByVal e As System.EventArgs)

        ' Like the click handler, this exit comes before the counter is incremented and needs no
        ' restore.
        If 絃 = True Then Exit Sub


        Dim nestLevel As Integer = 現
        現 += 1

        Try
            Dim ctl As System.Windows.Controls.Control
            If TypeOf sender Is System.Windows.Controls.Control Then
                ctl = CType(sender, System.Windows.Controls.Control)
            Else
                Throw New WorkFrameException("88722,EH_DoubleClick")
            End If

            ' Double clicks are ignored while the form is not operable or input is prohibited.
            If Operable = False OrElse Prohibited = True Then
                五(nestLevel)
                Exit Sub
            End If

            ' This test uses the current Px, because the index of the double-clicked control is
            ' computed only after it.
            If 姙 AndAlso _
                nb(Px).咐() = False Then
                五(nestLevel)
                Exit Sub
            End If

            Dim txIndex As Integer
            If TypeOf ctl Is System.Windows.Controls.RadioButton Then
                txIndex = DOPL.祟(ctl)
            Else
                txIndex = DOPL.祟(ctl)
            End If
            If txIndex < 0 Then
                Throw New WorkFrameException("88810,EH_DoubleClick")
            End If

            Dim lineNo As Integer = -1,
                section As Integer

            If txIndex < BodyTx Then
                lineNo = -1
                section = 1
            ElseIf txIndex < EBodyTx Then
                lineNo = (txIndex - BodyTx) \ BodyN + TopDe
                section = 3
            ElseIf txIndex < TailTx Then
                lineNo = (txIndex - EBodyTx) \ EBodyN + TopEDe
                section = 5
            ElseIf txIndex < ControlsC Then
                lineNo = -1
                section = 7
            Else
                Throw New WorkFrameException("88820,EH_DoubleClick")
            End If


            Dim pxIndex As Integer = 鍖(txIndex)

            Dim item As ItemBase
            ' Unlike the click handler, the item is fetched once here and used by every branch
            ' below.
            item = nb(pxIndex)

            '
            '[checking something]
            '----------------------------
            Dim isLabelOrText As Boolean = False

            If TypeOf ctl Is System.Windows.Controls.Label Then

                isLabelOrText = True

            ElseIf TypeOf ctl Is System.Windows.Controls.TextBox Then

                isLabelOrText = True

            End If

            Dim list As System.Windows.Controls.ListBox

            If TypeOf ctl Is System.Windows.Controls.ListBox Then
                list = CType(ctl, System.Windows.Controls.ListBox)
                ' A negative 豼 result passes an empty string to item.踵; otherwise the text from
                ' DOPL.諂 is used, and both cases set the same cursor flags before calling 豢 with
                ' True.
                Select Case 豼(list)
                    Case Is < 0
                        CursorDirection = 1
                        痊 = False
                        痙 = 9

                        Dim ob As Object = item.踵(String.Empty)
                        ' 曼 takes 叟 before 豢 runs, in both cases.
                        item.曼 = item.叟
                        '
                        豢(pxIndex, ob, True)

                    Case Else
                        CursorDirection = 1
                        痊 = False
                        痙 = 9

                        Dim ob As Object = item.踵(DOPL.諂(list))
                        item.曼 = item.叟
                        ' 
                        豢(pxIndex, ob, True)
                End Select

                '--------------------------------------------------
                '
                Qx = 鎰(txIndex)
                ' These products use lineNo rather than De, so for a list outside the body
                ' sections they are BodyV and EBodyV times -1.
                PxDe = BodyV * lineNo
                PxEDe = EBodyV * lineNo
                瘡()

                岷(20)
                '--------------------------------------------------

            ElseIf isLabelOrText Then
                '---------------------------------------------------------
                '[Label or TextBox]
                '
                If section = 3 OrElse section = 5 Then
                    瓏(lineNo)

                End If

                ' The condition is the reverse of the click handler's: the G/g action runs here
                ' when 娉 is set or 咢() is True.
                If 娉 OrElse _
                 item.咢() = True Then
                    '
                    Dim lastLine As Integer = 10000
                    If pxIndex < BodyPx Then
                        '//
                    ElseIf pxIndex < EBodyPx Then
                        ' Unlike the click handler, the limits are LastDe and LastEDe without
                        ' compensation, and the test below is strict, so De equal to the limit is
                        ' excluded.
                        lastLine = LastDe
                    ElseIf pxIndex < TailPx Then
                        lastLine = LastEDe
                    End If

                    If De < lastLine Then
                        ' The Qx value is computed into a local, so Qx, Tx, Px and De are not
                        ' changed by the double-click path.
                        Dim qxIndex As Integer = 鎰(txIndex)
                        PxDe = BodyV * De
                        PxEDe = EBodyV * De

                        If 娉 OrElse item.咢() Then
                            Dim gc As Char = DOPL.碎(z7, qxIndex)

                            ' 'G' in z7 runs 賻 only under RunOptionLocalPiece; 'g' calls 讓 and 岷
                            ' for the local index.
                            If RunOptionLocalPiece = True _
                            AndAlso gc = "G"c Then
                                賻(3500, _
                                   CShort(鍖(txIndex)))
                                '
                            ElseIf gc = "g"c Then
                                讓(qxIndex)
                                岷(17)
                            End If
                        End If
                    End If
                End If

                If section = 3 OrElse section = 5 Then
                    璧()

                End If
                '-----------------------------------------------------------------------
            End If

        Catch ex As Exception
            ni(ex)
        End Try

        五(nestLevel)

    End Sub

    ''' <summary>
    ''' Converts a value for display in the item at itemPx. Nothing stays Nothing. Strings pass
    ''' unchanged when MaxLength is 0 and are otherwise returned as formatted by 蹂. WrpDecimal and
    ''' WrpInteger values, and plain Decimal and Int32 values after wrapping, are formatted by 蹂 and
    ''' then parsed back through 踵. Booleans and any other type are returned unchanged.
    ''' </summary>
    Friend Function 廁(ByVal itemPx As Integer, ByVal value As Object) As Object
        Dim item As ItemBase = nb(itemPx)
        Dim result As Object

        If value Is Nothing Then
            result = Nothing

        ElseIf TypeOf value Is String Then
            ' With MaxLength 0, no formatting is applied to the string.
            If item.MaxLength = 0 Then
                result = value
            Else
                Dim fmt As Integer
                ' The format code passed to 蹂 is 2 when DebugConfig is set and 1 otherwise; every
                ' branch below selects it the same way.
                If DebugConfig = True Then
                    fmt = 2
                Else
                    fmt = 1
                End If
                Dim str As String = item.蹂(value, 0, True, fmt)
                result = str
            End If
        ElseIf TypeOf value Is WrpDecimal Then
            Dim fmt As Integer
            If DebugConfig = True Then
                fmt = 2
            Else
                fmt = 1
            End If
            Dim s As String
            s = item.蹂(value, 0, True, fmt)
            ' Numeric wrappers are formatted to text and then turned back into a value by the
            ' item, so the result is the item's value type, not a string.
            result = item.踵(s)
        ElseIf TypeOf value Is WrpInteger Then
            Dim fmt As Integer
            If DebugConfig = True Then
                fmt = 2
            Else
                fmt = 1
            End If
            Dim s As String
            s = item.蹂(value, 0, True, fmt)
            result = item.踵(s)
        ElseIf TypeOf value Is WrpBoolean Then
            result = value
        Else
            Dim typeName As String = value.GetType.ToString
            ' Boxed primitives are matched by their full type name; Decimal and Int32 are wrapped
            ' first so that they take the same 蹂 path as the wrapper types.
            Select Case typeName
                Case "System.Decimal"
                    Dim fmt As Integer
                    If DebugConfig = True Then
                        fmt = 2
                    Else
                        fmt = 1
                    End If
                    Dim s As String
                    s = item.蹂(New WrpDecimal(CType(value, System.Decimal)), 0, True, fmt)
                    result = item.踵(s)
                Case "System.Int32"
                    Dim fmt As Integer
                    If DebugConfig = True Then
                        fmt = 2
                    Else
                        fmt = 1
                    End If
                    Dim s As String
                    s = item.蹂(New WrpInteger(CType(value, System.Int32)), 0, True, fmt)
                    result = item.踵(s)
                Case "System.Boolean"
                    result = value
                Case Else
                    ' Types not listed are passed through unchanged rather than rejected.
                    result = value
            End Select
        End If

        Return result

    End Function
    '
    '
    ' ----------------------------------------------------------------------------------------
    ' ［機能］
    '   入力にフォーカスがきたときに呼ばれるメソッド
    ' ［引数］
    '   sender
    '   e
    Private Sub 鼓(ByVal sender As Object, ByVal e As System.Windows.Input.KeyboardFocusChangedEventArgs)

        ' A real focus event with no previous focus owner is ignored; a direct call with e set to
        ' Nothing continues.
        If e IsNot Nothing AndAlso e.OldFocus Is Nothing Then Exit Sub

        ' Returns before the counter is incremented, so no 五 call is needed.
        If 絃 = True Then Exit Sub


        Dim nestLevel As Integer = 現
        現 += 1

        Try
            ' While a sub-form with this form's current base id is hiding, the current id is saved
            ' and replaced by this form's own id; 五 puts the saved id back when nesting returns to
            ' zero.
            If hidingSubFormBaseId.HasValue = True AndAlso hidingSubFormBaseId.Value = baseFB.CurrentFormBaseId Then
                Me.formBaseIdSavedOnSubFormHiding = baseFB.CurrentFormBaseId
                baseFB.CurrentFormBaseId = Me.FormBaseId
            End If
            If 鈷 = True Then

                雇 = True

            Else

                雇 = False

            End If

            顧 = DOPL.矼()

            鎹 = False
            峽 = True
            瑚 = False

            鐶 = ExTx

            ' ExTx takes the Tx of the previous focus before Tx is overwritten below, and its own
            ' old value moves to 鐶, so the order of these two assignments matters.
            ExTx = Tx

            If ExTx = -1 Then
                ' ExTx of -1 means no previous focus; DOPL.稙 is then called on 潦 with False.
                DOPL.稙(潦, False)
            End If

            '
            '[validating incoming parameter]
            '
            Dim ctl As System.Windows.Controls.Control
            ' A non-Control sender raises a WorkFrameException, which goes to ni.
            If TypeOf sender Is System.Windows.Controls.Control Then
                ctl = CType(sender, System.Windows.Controls.Control)
            Else
                Throw New WorkFrameException("88718,EH_Enter")
            End If


            If TypeOf ctl Is System.Windows.Controls.CheckBox Then

                ' ButtonClick is cleared on focus for check boxes and radio buttons; the
                ' radio-button click path sets it to True.
                Tx = DOPL.祟(ctl)
                鐫 = Tx
                ButtonClick = False

            ElseIf TypeOf ctl Is System.Windows.Controls.RadioButton Then

                ' For a radio button, 鐫 is shifted back by the same DOPL.眩 offset that the click
                ' handler uses, while Tx keeps the button's own index.
                Tx = DOPL.祟(ctl)
                鐫 = Tx - DOPL.眩(DOPL.竓(ctl))
                ButtonClick = False

            Else

                Tx = DOPL.祟(ctl)
                鐫 = Tx

            End If


            ' Px is derived from the new Tx before any guard, so it is current even on the early
            ' exits below.
            Px = 鍖(Tx)


            ' When input is blocked, a focused text box gets DOPL.祠 with 0, and 峽, set True above,
            ' is cleared before returning.
            If Operable = False OrElse Prohibited = True Then

                If TypeOf sender Is System.Windows.Controls.TextBox Then

                    DOPL.祠(CType(sender, System.Windows.Controls.TextBox), 0)

                End If

                峽 = False
                五(nestLevel)

                Exit Sub
            End If


            ' When 攻 is False, focus is accepted without any further processing.
            If 攻 = False Then
                五(nestLevel)
                Exit Sub
            End If


            If Tx < 0 Then
                Throw New WorkFrameException("88860,EH_Enter")
            End If

            Dim section As Integer

            ' Same ranges as the click handlers: head and tail set De2 to -1, while body sections
            ' pass the computed line to 瓔.
            If Tx < BodyTx Then
                De2 = -1
                section = 1
            ElseIf Tx < EBodyTx Then
                瓔((Tx - BodyTx) \ BodyN + TopDe)
                section = 3
            ElseIf Tx < TailTx Then
                瓔((Tx - EBodyTx) \ EBodyN + TopEDe)
                section = 5
            ElseIf Tx < ControlsC Then
                De2 = -1
                section = 7
            Else
                Throw New WorkFrameException("88870,EH_Enter")
            End If

            ' Qx, PxDe and PxEDe are refreshed from the new Tx and De.
            Qx = 鎰(Tx)
            PxDe = BodyV * De
            PxEDe = EBodyV * De

            '
            If DOPL.碎(z5, Qx) = "F"c Then
                '//
            End If
            '
            Dim item As ItemBase = nb(Px)

            If TypeOf ctl Is System.Windows.Controls.TextBox Then
                Dim txt As System.Windows.Controls.TextBox = CType(ctl, System.Windows.Controls.TextBox)
                ' 工 gets 0 when the item has no MaxLength or when 厚 is True for the text box;
                ' otherwise it gets MaxLength plus 4, e.g. 14 for a length of 10.
                If item.MaxLength = 0 Then
                    Call 工(txt, 0)
                Else
                    If 厚(txt) = True Then
                        Call 工(txt, 0)
                    Else
                        Call 工(txt, item.MaxLength + 4)
                    End If
                End If
            End If
            崗 = True
            ' Cursor bookkeeping is reset before 貂 decides whether focus must move elsewhere.
            CursorSet = False
            崑 = 0


            鐓 = 貂(item, ctl)

            ' A non-negative result from 貂 redirects the cursor to that position and ends the
            ' handler; radio buttons are not moved by SetCursor here.
            If 鐓 >= 0 Then


                If (TypeOf ctl Is System.Windows.Controls.RadioButton) = False Then SetCursor(鐓)

                峽 = False
                五(nestLevel)
                Exit Sub

            End If


            ' Moving from a head control into another section, when the form has head controls and
            ' 錻 is set, first runs the form's complete check.
            If section <> 1 _
                AndAlso HeadN > 0 _
                AndAlso ExTx < BodyTx Then

                If 錻 Then

                    ' The cast through CObj relies on this instance being a FormBase at run time.
                    If DirectCast(CObj(Me), FormBase).CompleteCheck(True) > 0 Then

                        ' With no position in 孕, or when that item's TypeA is 82, 114 or 75, focus
                        ' is sent back via 疳(Tx); otherwise 疵 is called for 孕; every case ends the
                        ' handler.
                        If 孕 < 0 Then
                            CursorDirection = 2
                            WorkBool = 疳(Tx)
                            峽 = False
                            五(nestLevel)
                            Exit Sub
                        Else
                            Dim typeA As Short = nb(孕).TypeA

                            If typeA = 82 OrElse _
                               typeA = 114 OrElse _
                               typeA = 75 Then
                                CursorDirection = 2
                                WorkBool = 疳(Tx)
                                峽 = False
                                五(nestLevel)
                                Exit Sub
                            Else
                                疵(孕)
                                峽 = False
                                五(nestLevel)
                                Exit Sub
                            End If
                        End If
                    End If
                End If
            End If

            Dim runEnter As Boolean

            ' With 岾 or 峇 set, a real focus event skips the enter processing; a direct call with e
            ' Nothing runs 痰() instead.
            If 岾 = True AndAlso Not e Is Nothing Then
                runEnter = False
            ElseIf 峇 = True AndAlso Not e Is Nothing Then
                runEnter = False
            Else
                runEnter = 痰()
            End If

            If runEnter Then
                '
                鐃 = -1
                痙 = 10

                ' A True result from 痂 ends the handler before 鐓 is recomputed.
                If 痂(True) Then
                    鐃 = -1
                    峽 = False
                    五(nestLevel)
                    Exit Sub
                End If

                鐓 = ki()

                '
                If 鐓 <> 0 AndAlso 鐓 <> -2 Then
                    ' A result of 0 or -2 from ki keeps the cursor and calls 疳(Tx); any other
                    ' value is passed to SetCursor.
                    SetCursor(鐓)
                Else
                    CursorDirection = 2
                    WorkBool = 疳(Tx)
                End If
            End If


            If TypeOf ctl Is System.Windows.Controls.TextBox Then
                ' 嗹 is called for text boxes and for combo boxes when DOPL.礫 returns True.
                item.嗹(ctl, False)
                '
            ElseIf TypeOf ctl Is System.Windows.Controls.ComboBox Then
                Dim combo As System.Windows.Controls.ComboBox = CType(ctl, System.Windows.Controls.ComboBox)
                If DOPL.礫(combo) = True Then
                    item.嗹(ctl, False)
                End If
            End If

            ' When 銛 is set, 廐 is called for text boxes, combo boxes, list boxes and check boxes,
            ' but not for radio buttons.
            If 銛 = True Then
                If TypeOf ctl Is System.Windows.Controls.TextBox Then
                    廐(Tx)
                ElseIf TypeOf ctl Is System.Windows.Controls.ComboBox Then
                    廐(Tx)
                ElseIf TypeOf ctl Is System.Windows.Controls.ListBox Then
                    廐(Tx)
                ElseIf TypeOf ctl Is System.Windows.Controls.CheckBox Then
                    廐(Tx)
                End If
            End If

            ' For head and tail items, a button is looked up by the name "CS_" plus 卆() of
            ' getRI(Qx), e.g. "CS_X" if 卆 returns "X".
            If Px < BodyPx OrElse Px >= TailPx Then

                Dim ControlString As String = "CS_" + getRI(Qx).卆()
                Dim ob As Object = getCmCsButton(ControlString)

                ' The found button is passed to Presentation.刋 only when 凰() is True, 査 is False
                ' and the lookup returned a Button.
                If Me.Presentation.凰() Then
                    If 査 Then 'Gives priority to the A9999-999
                        '//
                    Else
                        If ob IsNot Nothing AndAlso TypeOf (ob) Is System.Windows.Controls.Button Then
                            Me.Presentation.刋(CType(ob, System.Windows.Controls.Button))
                        End If
                    End If
                End If

            End If

            ' for blink ButtonSList A9999-999
            '    : Gives priority to the KeyFunction
            互(True)
            ' This runs after 互 has enabled the toolbar buttons for the new position.
            kq()

            ' for blink ButtonSList A9999-999
            If 査 Then
                ' With 査 set, ButtonSList flashes only when DOPL.竊 returns True for it.
                If DOPL.竊(ButtonSList) Then
                    Me.Presentation.BeginFlashControl(ButtonSList, 沙, 瑳)
                End If
            End If


            ' Position 31 of za selects the enter action: 'C' calls 諡 under RunOptionLocalPiece,
            ' 'L' calls 讒, and anything else only sets WorkBool.
            Dim onEnter As Char = DOPL.碎(za, 31)

            If RunOptionLocalPiece = True AndAlso onEnter = "C"c Then
                '
                If 岾 = True AndAlso Not e Is Nothing Then
                    '//
                Else
                    諡(700)
                End If

            ElseIf onEnter = "L"c Then

                ' A real focus event with 岾 set skips the 'L' action, as the runEnter check above
                ' does.
                If 岾 = True AndAlso Not e Is Nothing Then
                    '//
                Else
                    DirectCast(Me, DriverLocalOrOp).讒()
                End If

            Else
                '
                WorkBool = True
            End If

            ' The character at Qx in z8 selects the guide text source: 'P' calls 諡 and na(寰) under
            ' RunOptionLocalPiece, and 'p' calls 讖.
            Dim guide As Char = DOPL.碎(z8, Qx)
            If RunOptionLocalPiece = True AndAlso guide = "P"c Then
                諡(3000)
                更 = na(寰)
            ElseIf guide = "p"c Then
                更 = DirectCast(Me, DriverLocalOrOp).讖()
            End If

            ' blinking area shows directions about data input.
            If 更 IsNot Nothing AndAlso Me.賢 IsNot Nothing Then
                ' The guide is written when 軒() is empty, or when 鍵() differs from DriverSuper.畉;
                ' otherwise the current status is left as it is.
                Dim stsOut As String = 軒()
                If stsOut Is Nothing OrElse stsOut.Length = 0 Then
                    StatusOut(更, DriverSuper.畛, False)
                ElseIf DriverSuper.畉.Equals(鍵()) Then
                    'Dont blink.A9999-999
                Else
                    StatusOut(更, DriverSuper.畛, False)
                End If
            End If

            ' The same z4 'S' test that 互 uses for ButtonSList decides whether the selection-list
            ' path runs.
            If DOPL.碎(z4, GetQxFromPx(Px)) = "S"c Then
                Dim obj As Object
                ' A non-negative 鐃 starts a new list session: it resets 鐃, records SListPx and
                ' KeyDownMode, and converts the old value through 廁.
                If 鐃 >= 0 Then
                    鐃 = -1
                    SListPx = Px
                    ' KeyDownMode keeps the Mode that was active when the list session started.
                    KeyDownMode = Mode

                    SListCanceled = False

                    Dim oldValue As Object = 瘧()
                    ' Get the decimal representation value from 
                    '   DB(V_Old) for the list dispay.
                    obj = 廁(SListPx, oldValue)

                Else
                    ' A value the list left in sListCom is applied below; without one there is
                    ' nothing to apply.
                    obj = sListCom

                End If

                ' The list result is applied only if the session was not cancelled, a value
                ' exists, and focus is still on the position that opened the session.
                If SListCanceled = False Then
                    If obj IsNot Nothing AndAlso Px = SListPx Then

                        SListCanceled = False
                        ' Clearing sListCom and SListPx makes each list result apply at most once.
                        sListCom = Nothing
                        SListPx = -1

                        CursorDirection = 1
                        痊 = False
                        痙 = 9

                        崔 = True

                        ' In Mode 3 the list value is consumed but not written to the item.
                        If Mode <> 3 Then

                            ' TpStr is built from the result's type after 吶 runs; a type not
                            ' handled here raises a WorkFrameException.
                            item.吶()

                            If TypeOf obj Is String Then
                                item.TpStr = CType(obj, String)

                            ElseIf TypeOf obj Is WrpDecimal Then
                                item.TpStr = CType(obj, WrpDecimal).toString

                            ElseIf TypeOf obj Is WrpInteger Then
                                item.TpStr = DOPL.誥(CType(obj, WrpInteger).intValue)

                            ElseIf TypeOf obj Is WrpBoolean Then
                                item.TpStr = DOPL.誥(CType(obj, WrpBoolean).booleanValue)

                            Else
                                Dim typeName As String = obj.GetType.ToString
                                Select Case typeName
                                    Case "System.Decimal"
                                        item.TpStr = CType(obj, System.Decimal).ToString
                                    Case "System.Int32"
                                        item.TpStr = DOPL.誥(CType(obj, System.Int32))
                                    Case "System.Boolean"
                                        item.TpStr = DOPL.誥(CType(obj, System.Boolean))
                                    Case Else
                                        Throw New WorkFrameException("31770,EH_Enter")
                                End Select
                            End If

                            ' 嗔 is set to 2 before the cell is written; 嘲 is set only around the
                            ' write and cleared again after it.
                            item.嗔 = 2

                            If 癶 Then
                                item.嘲 = True
                            End If

                            ' Px is saved because writing the cell can move focus; the value is
                            ' committed only if Px is unchanged afterwards.
                            Dim px_00 As Integer = Px

                            ' Set a value to the cell.
                            鎭(ctl, item.TpStr)

                            If Px = px_00 Then
                                ' This process to make data enterd into the information cell
                                ' replace current line like enter.

                                Dim m_value As Object = item.踵()
                                item.曼 = item.叟

                                ' With 癬 set, 豢 gets True only for items whose AutoEnter is 1;
                                ' without 癬 it always gets True.
                                If 癬 Then
                                    If item.AutoEnter = 1 Then
                                        豢(Px, m_value, True)
                                    Else
                                        豢(Px, m_value, False)
                                    End If
                                Else
                                    豢(Px, m_value, True)
                                End If


                            End If
                            If 癶 Then
                                item.嘲 = False
                            End If
                        End If
                    End If
                End If
            End If

            峽 = False

        Catch ex As Exception
            ' Any failure ends at ni, and the counter is still restored by the 五 call below.
            ni(ex)
        End Try

        五(nestLevel)

    End Sub
    '
    '///////////////////////////////////////////////////////////////////////////////
    '///////////////////////////////////////////////////////////////////////////////
    Private Sub 五(ByVal savedLevel As Integer)
        現 = savedLevel
        '
        If 現 = 0 Then
            ' Only at the outermost level, and only if both ids were recorded by the focus
            ' handler, is the saved base id restored and both fields cleared, so nested handlers
            ' never undo the switch early.
            If hidingSubFormBaseId.HasValue = True AndAlso _
               formBaseIdSavedOnSubFormHiding.HasValue = True Then
                '
                baseFB.CurrentFormBaseId = formBaseIdSavedOnSubFormHiding.Value
                hidingSubFormBaseId = Nothing
                formBaseIdSavedOnSubFormHiding = Nothing
                '
            End If
        End If
    End Sub
    '
    '///////////////////////////////////////////////////////////////////////////////
    Private Sub 互(ByVal enable As Boolean)
        ' Does nothing unless 銓 is set.
        If 銓 = False Then Exit Sub

        If enable Then
            If (ButtonSList IsNot Nothing) Then
                ' Each button is enabled when its flag string has the matching letter at the Qx of
                ' the current Px; for ButtonHelp, ButtonMaster and ButtonRelInf the strings are
                ' upper-cased first, so lowercase flags also enable them.
                DOPL.諄(ButtonSList, (DOPL.碎(z4, GetQxFromPx(Px)) = "S"c))
            End If
            If (ButtonHelp IsNot Nothing) Then
                DOPL.諄(ButtonHelp, (DOPL.碎(zq.ToUpper, GetQxFromPx(Px)) = "H"c))
            End If

            If (ButtonMaster IsNot Nothing) Then
                DOPL.諄(ButtonMaster, (DOPL.碎(zv.ToUpper, GetQxFromPx(Px)) = "M"c))
            End If

            If (ButtonRelInf IsNot Nothing) Then
                DOPL.諄(ButtonRelInf, (DOPL.碎(zt.ToUpper, GetQxFromPx(Px)) = "R"c))
            End If
        Else
            ' Disabling turns off every one of the four buttons that exists, with no flag test.
            If (ButtonSList IsNot Nothing) Then
                DOPL.諄(ButtonSList, False)
            End If
            If (ButtonHelp IsNot Nothing) Then
                DOPL.諄(ButtonHelp, False)
            End If
            If (ButtonMaster IsNot Nothing) Then
                DOPL.諄(ButtonMaster, False)
            End If
            If (ButtonRelInf IsNot Nothing) Then
                DOPL.諄(ButtonRelInf, False)
            End If
        End If
    End Sub

    '
    '///////////////////////////////////////////////////////////////////////////////
    Friend Sub 庠()

        ' Does nothing unless 銖 is set.
        If 銖 = False Then Exit Sub

        ' for ModeControl
        If (ButtonAppendC IsNot Nothing) Then

            ' ButtonAppendC is always enabled when 娉 is set; otherwise it is enabled in any Mode
            ' except 1.
            If 娉 Then
                DOPL.諄(ButtonAppendC, True)
            Else
                DOPL.諄(ButtonAppendC, (Mode <> 1))
            End If

        End If

        If (Me.ButtonSelectCm IsNot Nothing) Then
            ' In Mode 3, for example, ButtonSelectCm, ButtonUpdateC and the four navigation
            ' buttons are enabled, while ButtonIndicate and ButtonDeleteCm, which need Mode 4, are
            ' disabled.
            DOPL.諄(Me.ButtonSelectCm, (Me.Mode <> 2))
        End If

        If (Me.ButtonIndicate IsNot Nothing) Then
            DOPL.諄(Me.ButtonIndicate, (Me.Mode = 4))
        End If

        If (Me.ButtonUpdateC IsNot Nothing) Then
            DOPL.諄(Me.ButtonUpdateC, (Me.Mode = 3))
        End If

        If (Me.ButtonDeleteCm IsNot Nothing) Then
            DOPL.諄(Me.ButtonDeleteCm, (Me.Mode = 4))
        End If

        If (Me.ButtonFirst IsNot Nothing) Then
            DOPL.諄(Me.ButtonFirst, (Me.Mode = 3 OrElse Me.Mode = 4))
        End If

        If (Me.ButtonNextCm IsNot Nothing) Then
            DOPL.諄(Me.ButtonNextCm, (Me.Mode = 3 OrElse Me.Mode = 4))
        End If

        If (Me.ButtonPrev IsNot Nothing) Then
            DOPL.諄(Me.ButtonPrev, (Me.Mode = 3 OrElse Me.Mode = 4))
        End If

        If (Me.ButtonLast IsNot Nothing) Then
            DOPL.諄(Me.ButtonLast, (Me.Mode = 3 OrElse Me.Mode = 4))
        End If

    End Sub

    '
    '///////////////////////////////////////////////////////////////////////////////
    Protected Sub EH_PreviewKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.KeyEventArgs)

        If 絃 = True Then Exit Sub


        ' Both early exits return before the counter is incremented.
        If 麹 Then Exit Sub

        Dim keyCode As System.Windows.Input.Key = e.Key

        ' SystemKey or ImeProcessedKey
        If keyCode = Key.System Then
            ' WPF reports Alt combinations as Key.System and IME input as Key.ImeProcessed, so the
            ' real key is taken from SystemKey or ImeProcessedKey.
            keyCode = e.SystemKey
        ElseIf keyCode = Key.ImeProcessed Then
            keyCode = e.ImeProcessedKey
        End If

        Dim nestLevel As Integer = 現
        現 += 1

        Try
            '
            '[command line]
            '-------------------
            '
            Dim ctl As System.Windows.Controls.Control = DOPL.禧(Me.myForm)

            ' The focused control is looked up through DOPL.禧 for myForm and compared by reference
            ' with 潦.
            If ctl Is 潦 Then

                If 錙 AndAlso 錢 AndAlso 錵 AndAlso Mode = 3 Then
                    ' command line enable
                    '//
                End If

            ElseIf Tx >= 0 AndAlso Tx < ControlsC Then
                '
                Select Case keyCode
                    Case Key.Tab
                        '//

                    Case Key.Right, _
                         Key.Left, _
                         Key.Up, _
                         Key.Down

                        '//

                End Select
                '
            End If

        Catch ex As Exception
            ' Exceptions go to ni, and the saved level is restored afterwards.
            ni(ex)
        End Try

        五(nestLevel)
    End Sub
End Class
