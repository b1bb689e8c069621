' Handles the window and page events of a form: it clamps resizes, runs shared click, enter and
' mouse handlers for buttons and tool-strip buttons, and builds and runs the context menu. It also
' covers page focus and keyboard input, and clicks on check boxes, radio buttons, labels and text
' boxes. Each handler with a body returns at once when 絃 is set, saves 現 and raises it while
' running, hands exceptions that reach its catch to ni, and puts the saved 現 back at the end.
' Control indexes (Tx) become item indexes through 鑷 and items are fetched with nb, while row
' numbers come from the BodyTx, EBodyTx, TailTx and ControlsC bands. Commands go out as numbered
' calls to 嵶 and mv, with the sender's name or menu recorded first through SetSenderName or
' SetSenderMenu.
Option Strict Off
Option Explicit On
Imports System
Imports System.Drawing
Imports Microsoft.Win32
Imports LansaTix.Utility
Imports LansaTix.Controls
Imports System.Runtime.Serialization.Formatters
Imports System.Runtime.Serialization.Formatters.Soap
Partial Public MustInherit Class FormPlatform
    Inherits DriverLocalOrOp

    ' State of the page-level handlers below (no other copy declares them).
    Private bLoadingFinished As Boolean      'the first resize event only marks loading as finished
    Private bCursorSetting As Boolean        'True while the page click runs SetCursor(0)
    Private CursorOnDEnter As Boolean        'cleared whenever the page hands focus back to a field
    Friend LockObject As Object              'while set, page focus and key presses are ignored
    Friend bAlwaysReturn As Boolean          'page focus returns to PendingTx even in Mode 3
    Private LastMode As Integer              'Mode at the last page focus without a pending field
    Friend bSListEnabled As Boolean          'the context menu may enable the lookup list

    ''' <summary>
    ''' Clears the status line text (LbButton22) when the page itself takes focus; the buffered
    ''' status message of DriverSuper is not touched.
    ''' </summary>
    Private Sub ClearStatus()
        遣(String.Empty)
    End Sub

    '==================================================================================
    '   ページスクロールバーの移動時の処理 20091124
    '================================================================================== 
    Private Sub myForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
        If 絃 Then Exit Sub

        ' 現 is saved, raised for the handler's duration and then set back to the saved value
        ' rather than decremented, so it returns to its old count even after a caught exception;
        ' since there is no Finally, every early Exit Sub inside a Try in this class restores it
        ' by hand first.
        Dim SavedHandling As Integer = 現
        現 += 1

        Try

            ' The first resize event after loading only sets bLoadingFinished; clamping starts
            ' with the second event.
            If Not bLoadingFinished Then
                bLoadingFinished = True
            ElseIf Operable AndAlso Not Prohibited Then

                ' In the normal state each dimension is clamped on its own: with FormWidth 800 and
                ' FormHeight 600, a drag to 1000 by 500 becomes 800 by 500.
                If myForm.WindowState = FormWindowState.Normal Then
                    Dim FW As Integer = myForm.Width
                    If FW > Me.FormWidth Then FW = Me.FormWidth
                    Dim FH As Integer = myForm.Height
                    If FH > Me.FormHeight Then FH = Me.FormHeight
                    myForm.Size = New System.Drawing.Size(FW, FH)
                ElseIf myForm.WindowState = FormWindowState.Maximized AndAlso Me.嫐 Then
                    ' When 嫐 is set, maximizing is undone: the window goes back to Normal and
                    ' takes the full FormWidth by FormHeight size.
                    myForm.WindowState = FormWindowState.Normal
                    myForm.Size = New System.Drawing.Size(FormWidth, FormHeight)
                End If

            End If

        Catch excpt As Exception
            ' Any exception from the handler goes to ni and execution falls through to the restore
            ' of 現.
            ni(excpt)
        End Try

        現 = SavedHandling

    End Sub


    '==================================================================================
    'コントロール共通 ここから
    '==================================================================================

    'コントロールのイベント処理、全てここを通る
    Private Sub CmButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If 絃 Then Exit Sub

        Dim SavedHandling As Integer = 現
        現 += 1

        Try

            ' Control and ToolStripButton are tested separately because a ToolStripButton is not a
            ' Control; the two paths differ only in how the sender's name is found.
            If TypeOf sender Is Control Then
                ' PxDe and PxEDe are recomputed from De even when the form is not operable or is
                ' prohibited, before the operability test.
                PxDe = BodyV * De
                PxEDe = EBodyV * De
                If Me.Operable AndAlso Not Prohibited Then
                    Dim Nm As String = DOPL.GetControlName(CType(sender, Control))
                    ' The sender is recorded by name ahead of the numbered call 嵶(109); the same
                    ' call ends the menu-item paths of ContextMenuClick.
                    SetSenderName(Nm)
                    Me.嵶(109)
                End If
            ElseIf TypeOf sender Is ToolStripButton Then
                PxDe = BodyV * De
                PxEDe = EBodyV * De
                If Me.Operable AndAlso Not Prohibited Then
                    Dim Nm As String = CType(sender, ToolStripButton).Name
                    SetSenderName(Nm)
                    Me.嵶(109)
                End If
            End If


        Catch excpt As Exception
            ni(excpt)
        End Try

        現 = SavedHandling

    End Sub

    'コントロールのひとつがイベントを発生する、ただしDataGridを除く　！！！親Class参照
    Private Sub CmButton_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        If 絃 Then Exit Sub

        Dim SavedHandling As Integer = 現
        現 += 1

        Try

            ' When 嫐 is set and ComLib.蕈 gives 10 for the button's name, entering the button is
            ' handled exactly like clicking it.
            If Me.嫐 AndAlso TypeOf sender Is Windows.Forms.Button Then

                Dim B As Windows.Forms.Button = CType(sender, Windows.Forms.Button)

                If ComLib.蕈(DOPL.GetControlName(B)) = 10 Then
                    ' Passing Nothing as the EventArgs works because CmButton_Click never reads e.
                    CmButton_Click(sender, Nothing)
                End If

            End If

            ' ButtonClick is cleared on every Enter that reaches this point, whether or not the
            ' click was forwarded; 胡 and 菰 are the places that set it True.
            ButtonClick = False

        Catch excpt As Exception
            ni(excpt)
        End Try

        現 = SavedHandling

    End Sub


    'クリックした時qFldLen入力補正をNeglectしてくれる
    Private Sub CmButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If 絃 Then Exit Sub

        Dim SavedHandling As Integer = 現
        現 += 1

        Try
            ' Only real Buttons set the flag; NeglectLostFocusCheck stays True from mouse down
            ' until CmButton_MouseUp clears it.
            If TypeOf sender Is Button Then
                NeglectLostFocusCheck = True
            End If

        Catch excpt As Exception
            ni(excpt)
        End Try

        現 = SavedHandling

    End Sub

    'クリックしたらNeglectを解除
    Private Sub CmButton_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If 絃 Then Exit Sub

        Dim SavedHandling As Integer = 現
        現 += 1

        Try

            If TypeOf sender Is Button Then
                ' The flag is cleared before the 嫐 check, so a refused release does not leave it
                ' set.
                NeglectLostFocusCheck = False

                '2009.11.04 エラー発生時Click処理を受け付けない
                If Me.嫐 AndAlso Not DOPL.getVI(myForm) Then
                    現 = SavedHandling
                    ' A release while 嫐 is set and DOPL.getVI(myForm) is false skips the cursor
                    ' reset, and 現 is restored by hand first.
                    Exit Sub
                End If

                ' bCursorSetting is True only for the duration of SetCursor(0); CursorOnDEnter is
                ' cleared afterwards, as Page_GotFocus does when it hands focus to a field.
                bCursorSetting = True
                SetCursor(0)

                bCursorSetting = False
                CursorOnDEnter = False
            End If

        Catch excpt As Exception
            ni(excpt)
        End Try

        現 = SavedHandling

    End Sub


    '78 System.Windows.Forms.MenuItem, C# ブロック、被呼出し - EH_MenuDisplay(),EH_ToolMenuDisplay()
    Private Sub ContextMenuClick(ByVal sender As Object, ByVal e As System.EventArgs)

        If 絃 Then Exit Sub

        Dim SavedHandling As Integer = 現
        現 += 1

        Try

            ' Opening the menu (sender is ctxMenu) only decides which items show and are enabled;
            ' choosing an item comes back here with a MenuItem or ToolStripMenuItem sender and
            ' runs the command.
            If TypeOf sender Is ContextMenu Then

                If sender Is ctxMenu Then

                    ' When the form is not operable or is prohibited every item is hidden; the
                    ' four extension items are touched only when bExtMenu is set here or on
                    ' baseFB.
                    If Not Operable OrElse Prohibited Then

                        DOPL.setVisible(mnuHelp, False)
                        DOPL.setVisible(mnuSList, False)
                        DOPL.setVisible(mnuRelInf, False)
                        DOPL.setVisible(mnuMaster, False)
                        DOPL.setVisible(mnuCopy, False)
                        DOPL.setVisible(mnuCut, False)
                        DOPL.setVisible(mnuPaste, False)
                        DOPL.setVisible(mnuDelete, False)
                        DOPL.setVisible(mnuCommand44, False)
                        DOPL.setVisible(mnuSeparator1, False)
                        DOPL.setVisible(mnuSeparator2, False)
                        If bExtMenu OrElse baseFB.bExtMenu Then
                            DOPL.setVisible(mnuSepExt, False)
                            DOPL.setVisible(mnuCommand6, False)
                            DOPL.setVisible(mnuCommand10, False)
                            DOPL.setVisible(mnuCommand33, False)
                        End If

                    ElseIf DOPL.getSourceControl(ctxMenu) Is LbButton22 OrElse DOPL.getSourceControl(ctxMenu) Is 烱 Then

                        ' For the two message controls (LbButton22, 烱), only Copy and the separators can show, and
                        ' only when the trimmed text is not empty.
                        DOPL.setVisible(mnuHelp, False)
                        DOPL.setVisible(mnuSList, False)
                        DOPL.setVisible(mnuRelInf, False)
                        DOPL.setVisible(mnuMaster, False)
                        DOPL.setVisible(mnuCopy, True)
                        Dim HasText As Boolean = Not (DOPL.禹(DOPL.諍(DOPL.getSourceControl(ctxMenu))).Length = 0)
                        DOPL.setVisible(mnuCopy, HasText)
                        DOPL.setVisible(mnuCut, False)
                        DOPL.setVisible(mnuPaste, True)
                        DOPL.setVisible(mnuPaste, False)
                        DOPL.setVisible(mnuDelete, False)
                        DOPL.setVisible(mnuCommand44, False)
                        DOPL.setVisible(mnuSeparator1, HasText)
                        DOPL.setVisible(mnuSeparator2, HasText)
                        If bExtMenu OrElse baseFB.bExtMenu Then
                            DOPL.setVisible(mnuSepExt, False)
                            DOPL.setVisible(mnuCommand6, False)
                            DOPL.setVisible(mnuCommand10, False)
                            DOPL.setVisible(mnuCommand33, False)
                        End If

                    Else

                        ' MenuQx comes from 鑽 for the source control's Tx; a negative value hides
                        ' help, lookup, related info and master, and each of those shows when its
                        ' flag string (zq, z4, zt, zv) has the expected letter at position MenuQx
                        ' after ToUpper.
                        Dim MenuQx As Integer = 鑽(DOPL.稾(DOPL.getSourceControl(ctxMenu)))

                        'ヘルプ
                        If MenuQx >= 0 AndAlso DOPL.祕(zq.ToUpper(), MenuQx) = "H"c Then
                            DOPL.setVisible(mnuHelp, True)
                            ' Help is enabled only when the source control is the current field,
                            ' then disabled if any existing help button reports false from
                            ' DOPL.getVI or 潸; the ElseIf chain moves past a button that is
                            ' Nothing or reports true.
                            DOPL.setEnabled(mnuHelp, DOPL.稾(DOPL.getSourceControl(ctxMenu)) = Tx)
                            If ButtonHelp IsNot Nothing AndAlso Not DOPL.getVI(ButtonHelp) Then
                                DOPL.setEnabled(mnuHelp, False)
                            ElseIf ButtonHelpToolStrip IsNot Nothing AndAlso Not 潸(ButtonHelpToolStrip) Then
                                DOPL.setEnabled(mnuHelp, False)
                            ElseIf ButtonHelpPicture IsNot Nothing AndAlso Not DOPL.getVI(ButtonHelpPicture) Then
                                DOPL.setEnabled(mnuHelp, False)
                            End If
                        Else
                            DOPL.setVisible(mnuHelp, False)
                        End If

                        '検索リスト
                        If MenuQx >= 0 AndAlso DOPL.祕(z4.ToUpper(), MenuQx) = "S"c Then
                            ' The lookup entry is offered only for TextBox sources and is disabled
                            ' when any existing lookup button reports false.
                            If TypeOf DOPL.getSourceControl(ctxMenu) Is TextBox Then
                                DOPL.setVisible(mnuSList, True)
                                If ButtonSList IsNot Nothing AndAlso Not DOPL.getVI(ButtonSList) Then
                                    DOPL.setEnabled(mnuSList, False)
                                ElseIf ButtonSListToolStrip IsNot Nothing AndAlso Not 潸(ButtonSListToolStrip) Then
                                    DOPL.setEnabled(mnuSList, False)
                                ElseIf ButtonSListPicture IsNot Nothing AndAlso Not DOPL.getVI(ButtonSListPicture) Then
                                    DOPL.setEnabled(mnuSList, False)
                                ElseIf bSListEnabled AndAlso (孀 OrElse Mode <> 3) Then
                                    Dim SPx As Integer = 鑷(DOPL.稾(DOPL.getSourceControl(ctxMenu)))
                                    If SPx = Px Then
                                        Dim SItem As ItemBase = nb(SPx)
                                        If SItem.啖() AndAlso SItem.啜() Then
                                            DOPL.setEnabled(mnuSList, True)
                                        ElseIf 孀 AndAlso SItem.啗() AndAlso SItem.啜() Then
                                            DOPL.setEnabled(mnuSList, True)
                                        Else
                                            DOPL.setEnabled(mnuSList, False)
                                        End If
                                    Else
                                        DOPL.setEnabled(mnuSList, False)
                                    End If
                                Else
                                    DOPL.setEnabled(mnuSList, False)
                                End If
                            Else
                                DOPL.setVisible(mnuSList, False)
                            End If
                        Else
                            DOPL.setVisible(mnuSList, False)
                        End If

                        '関連情報
                        If MenuQx >= 0 AndAlso DOPL.祕(zt.ToUpper(), MenuQx) = "H"c Then
                            ' Related info follows the help pattern with its own flag string zt,
                            ' letter H and three buttons; master below does the same with zv.
                            DOPL.setVisible(mnuRelInf, True)
                            DOPL.setEnabled(mnuRelInf, DOPL.稾(DOPL.getSourceControl(ctxMenu)) = Tx)
                            If ButtonRelInf IsNot Nothing AndAlso Not DOPL.getVI(ButtonRelInf) Then
                                DOPL.setEnabled(mnuRelInf, False)
                            ElseIf ButtonRelInfToolStrip IsNot Nothing AndAlso Not 潸(ButtonRelInfToolStrip) Then
                                DOPL.setEnabled(mnuRelInf, False)
                            ElseIf ButtonRelInfPicture IsNot Nothing AndAlso Not DOPL.getVI(ButtonRelInfPicture) Then
                                DOPL.setEnabled(mnuRelInf, False)
                            End If
                        Else
                            DOPL.setVisible(mnuRelInf, False)
                        End If

                        'マスター
                        If MenuQx >= 0 AndAlso DOPL.祕(zv.ToUpper(), MenuQx) = "H"c Then
                            DOPL.setVisible(mnuMaster, True)
                            DOPL.setEnabled(mnuMaster, DOPL.稾(DOPL.getSourceControl(ctxMenu)) = Tx)
                            If ButtonMaster IsNot Nothing AndAlso Not DOPL.getVI(ButtonMaster) Then
                                DOPL.setEnabled(mnuMaster, False)
                            ElseIf ButtonMasterToolStrip IsNot Nothing AndAlso Not 潸(ButtonMasterToolStrip) Then
                                DOPL.setEnabled(mnuMaster, False)
                            ElseIf ButtonMasterPicture IsNot Nothing AndAlso Not DOPL.getVI(ButtonMasterPicture) Then
                                DOPL.setEnabled(mnuMaster, False)
                            End If
                        Else
                            DOPL.setVisible(mnuMaster, False)
                        End If

                        'コピー
                        DOPL.setVisible(mnuCopy, True)
                        ' Copy shows for every source but is disabled for check boxes and radio
                        ' buttons, and when the source text from DOPL.諍 passed through DOPL.禹 is
                        ' empty.
                        If TypeOf DOPL.getSourceControl(ctxMenu) Is Windows.Forms.CheckBox Then
                            DOPL.setEnabled(mnuCopy, False)
                        ElseIf TypeOf DOPL.getSourceControl(ctxMenu) Is Windows.Forms.RadioButton Then
                            DOPL.setEnabled(mnuCopy, False)
                        Else
                            DOPL.setEnabled(mnuCopy, Not (DOPL.禹(DOPL.諍(DOPL.getSourceControl(ctxMenu))).Length = 0))
                        End If

                        DOPL.setVisible(mnuCommand6, True)
                        If DOPL.稾(DOPL.getSourceControl(ctxMenu)) <> Tx Then
                            DOPL.setEnabled(mnuCommand6, False)
                        ElseIf TypeOf DOPL.getSourceControl(ctxMenu) Is Windows.Forms.CheckBox Then
                            DOPL.setEnabled(mnuCommand6, False)
                        ElseIf TypeOf DOPL.getSourceControl(ctxMenu) Is Windows.Forms.RadioButton Then
                            DOPL.setEnabled(mnuCommand6, False)
                        Else
                            ' The source must be the current field, with non-blank text and
                            ' 澎(Tx) (the selection length) above 0.
                            DOPL.setEnabled(mnuCommand6, DOPL.禹(DOPL.諍(DOPL.getSourceControl(ctxMenu))).Length <> 0 AndAlso 澎(Tx) > 0)
                        End If

                        '切り取り
                        DOPL.setVisible(mnuCut, True)
                        If TypeOf DOPL.getSourceControl(ctxMenu) Is Windows.Forms.CheckBox Then
                            DOPL.setEnabled(mnuCut, False)
                        ElseIf TypeOf DOPL.getSourceControl(ctxMenu) Is Windows.Forms.RadioButton Then
                            DOPL.setEnabled(mnuCut, False)
                        ElseIf DOPL.禹(DOPL.諍(DOPL.getSourceControl(ctxMenu))).Length <> 0 Then
                            ' Cut is enabled only for a TextBoxBase that is the current field with
                            ' non-empty text, whose item passes 啖 and 啜, and only when 孀 is set or
                            ' the item's 嚊 is False.
                            Dim CanCut As Boolean = False
                            If TypeOf DOPL.getSourceControl(ctxMenu) Is TextBoxBase AndAlso DOPL.稾(DOPL.getSourceControl(ctxMenu)) = Tx Then
                                Dim CutItem As ItemBase = nb(Px)
                                If CutItem.啖() AndAlso CutItem.啜() Then
                                    If 孀 Then
                                        CanCut = True
                                    ElseIf Not CutItem.嚊 Then
                                        CanCut = True
                                    End If
                                End If
                            End If
                            DOPL.setEnabled(mnuCut, CanCut)
                        Else
                            DOPL.setEnabled(mnuCut, False)
                        End If

                        DOPL.setVisible(mnuCommand10, True)
                        If TypeOf DOPL.getSourceControl(ctxMenu) Is Windows.Forms.CheckBox Then
                            DOPL.setEnabled(mnuCommand10, False)
                        ElseIf TypeOf DOPL.getSourceControl(ctxMenu) Is Windows.Forms.RadioButton Then
                            DOPL.setEnabled(mnuCommand10, False)
                        ElseIf DOPL.禹(DOPL.諍(DOPL.getSourceControl(ctxMenu))).Length <> 0 Then
                            Dim CanCommand10 As Boolean = False
                            ' mnuCommand10 follows the cut rule and also needs 澎(Tx) above 0.
                            If TypeOf DOPL.getSourceControl(ctxMenu) Is TextBoxBase AndAlso DOPL.稾(DOPL.getSourceControl(ctxMenu)) = Tx AndAlso 澎(Tx) > 0 Then
                                Dim C10Item As ItemBase = nb(Px)
                                If C10Item.啖() AndAlso C10Item.啜() Then
                                    If 孀 Then
                                        CanCommand10 = True
                                    ElseIf Not C10Item.嚊 Then
                                        CanCommand10 = True
                                    End If
                                End If
                            End If
                            DOPL.setEnabled(mnuCommand10, CanCommand10)
                        Else
                            DOPL.setEnabled(mnuCommand10, False)
                        End If

                        '貼り付け
                        DOPL.setVisible(mnuPaste, True)
                        ' Paste and mnuCommand33 share one rule: a TextBoxBase source that is the
                        ' current field, DOPL.canPaste() True, the item passing 啖 and 啜, and
                        ' either 孀 or 嚊 False; unlike cut they do not look at the field's text.
                        Dim CanPaste As Boolean = False
                        If TypeOf DOPL.getSourceControl(ctxMenu) Is TextBoxBase AndAlso DOPL.canPaste() AndAlso DOPL.稾(DOPL.getSourceControl(ctxMenu)) = Tx Then
                            Dim PasteItem As ItemBase = nb(Px)
                            If PasteItem.啖() AndAlso PasteItem.啜() Then
                                If 孀 Then
                                    CanPaste = True
                                ElseIf Not PasteItem.嚊 Then
                                    CanPaste = True
                                End If
                            End If
                        End If
                        DOPL.setEnabled(mnuPaste, CanPaste)

                        DOPL.setVisible(mnuCommand33, True)
                        Dim CanCommand33 As Boolean = False
                        If TypeOf DOPL.getSourceControl(ctxMenu) Is TextBoxBase AndAlso DOPL.canPaste() AndAlso DOPL.稾(DOPL.getSourceControl(ctxMenu)) = Tx Then
                            Dim C33Item As ItemBase = nb(Px)
                            If C33Item.啖() AndAlso C33Item.啜() Then
                                If 孀 Then
                                    CanCommand33 = True
                                ElseIf Not C33Item.嚊 Then
                                    CanCommand33 = True
                                End If
                            End If
                        End If
                        DOPL.setEnabled(mnuCommand33, CanCommand33)

                        '削除
                        DOPL.setVisible(mnuDelete, True)
                        ' Delete and mnuCommand44 depend on 孀: with it the item must pass 啖 and 啜,
                        ' without it 啅 and 啜, and 嚊 is not consulted.
                        Dim CanDelete As Boolean = False
                        If TypeOf DOPL.getSourceControl(ctxMenu) Is TextBoxBase AndAlso DOPL.稾(DOPL.getSourceControl(ctxMenu)) = Tx Then
                            Dim DelItem As ItemBase = nb(Px)
                            If 孀 Then
                                If DelItem.啖() AndAlso DelItem.啜() Then
                                    CanDelete = True
                                End If
                            ElseIf DelItem.啅() AndAlso DelItem.啜() Then
                                CanDelete = True
                            End If
                        End If
                        DOPL.setEnabled(mnuDelete, CanDelete)

                        DOPL.setVisible(mnuCommand44, True)
                        Dim CanCommand44 As Boolean = False
                        If TypeOf DOPL.getSourceControl(ctxMenu) Is TextBoxBase AndAlso DOPL.稾(DOPL.getSourceControl(ctxMenu)) = Tx Then
                            Dim C44Item As ItemBase = nb(Px)
                            If 孀 Then
                                If C44Item.啖() AndAlso C44Item.啜() Then
                                    CanCommand44 = True
                                End If
                            ElseIf C44Item.啅() AndAlso C44Item.啜() Then
                                CanCommand44 = True
                            End If
                        End If
                        DOPL.setEnabled(mnuCommand44, CanCommand44)

                        ' Both separators show in this branch; mnuSepExt shows only with an
                        ' extension flag, while mnuCommand6, 10 and 33 were made visible
                        ' individually above.
                        DOPL.setVisible(mnuSeparator1, True)
                        DOPL.setVisible(mnuSeparator2, True)
                        If bExtMenu OrElse baseFB.bExtMenu Then
                            DOPL.setVisible(mnuSepExt, True)
                        End If

                    End If

                End If

            ElseIf TypeOf sender Is MenuItem Then

                ' Menu commands are ignored while the form is not operable or is prohibited, even
                ' if the menu was opened earlier.
                If Not Operable OrElse Prohibited Then
                    現 = SavedHandling
                    Exit Sub
                End If

                ' Help, related info and master map to fixed mv numbers 23, 37 and 28.
                If sender Is mnuHelp Then
                    mv(23)
                ElseIf sender Is mnuSList Then
                    ' Lookup on the current field runs mv(42); from any other control index
                    ' between 0 and ControlsC - 1, nr is called with that index and False instead.
                    Dim STx As Integer = DOPL.稾(DOPL.getSourceControl(ctxMenu))
                    If STx = Tx Then
                        mv(42)
                    ElseIf STx >= 0 AndAlso STx < ControlsC Then
                        nr(STx, False)
                    End If
                ElseIf sender Is mnuRelInf Then
                    mv(37)
                ElseIf sender Is mnuMaster Then
                    mv(28)
                ElseIf sender Is mnuCopy Then
                    ' Copy failures are caught here and their text is handed to DOPL.碪, so they
                    ' never reach ni.
                    Try
                        DOPL.諛(DOPL.getSourceControl(ctxMenu))
                    Catch CopyEx As Exception
                        DOPL.碪(CopyEx.ToString())
                    End Try
                ElseIf sender Is mnuCut Then
                    Try
                        ' Cut makes the same DOPL.諛 call as copy, then runs mv(5) and
                        ' SetCursor(0), the pair that delete uses on its own.
                        DOPL.諛(DOPL.getSourceControl(ctxMenu))
                    Catch CutEx As Exception
                        DOPL.碪(CutEx.ToString())
                    End Try
                    mv(5)
                    SetCursor(0)
                ElseIf sender Is mnuPaste Then
                    ' Paste repeats the enabling test at click time before passing the current
                    ' control 闌(Tx), cast to TextBoxBase, to the item's 嚶.
                    If TypeOf DOPL.getSourceControl(ctxMenu) Is TextBoxBase AndAlso DOPL.canPaste() AndAlso DOPL.稾(DOPL.getSourceControl(ctxMenu)) = Tx Then
                        Dim PItem As ItemBase = nb(Px)
                        If PItem.啖() AndAlso PItem.啜() Then
                            PItem.嚶(CType(闌(Tx), TextBoxBase))
                        End If
                    End If
                ElseIf sender Is mnuDelete Then
                    mv(5)
                    SetCursor(0)
                ElseIf sender Is mnuCommand44 Then
                    mv(44)
                ElseIf sender Is mnuCommand6 Then
                    mv(6)
                ElseIf sender Is mnuCommand10 Then
                    mv(10)
                ElseIf sender Is mnuCommand33 Then
                    mv(33)
                Else
                    Dim MI As MenuItem = CType(sender, MenuItem)
                    ' Another menu item with the F4 shortcut toggles the current field's drop-down
                    ' when 孀 is off and that field is a ComboBox: an open list goes to DOPL.續 with
                    ' DriverSuper.瘉, a closed one is opened and passed to 虎. Every other item
                    ' refreshes PxDe and PxEDe, is recorded with SetSenderMenu and goes through
                    ' 嵶(109).
                    If Not 孀 AndAlso DOPL.hasShortcut(MI, Shortcut.F4) AndAlso Tx >= 0 AndAlso TypeOf 闌(Tx) Is ComboBox Then
                        Dim CBo As ComboBox = CType(闌(Tx), ComboBox)
                        If CBo.DroppedDown Then
                            DOPL.續(CBo, DriverSuper.瘉)
                        Else
                            CBo.DroppedDown = True
                            虎(CBo)
                        End If
                    Else
                        PxDe = BodyV * De
                        PxEDe = EBodyV * De
                        SetSenderMenu(MI)
                        嵶(109)
                    End If
                End If

            ElseIf TypeOf sender Is ToolStripMenuItem Then

                If Not Operable OrElse Prohibited Then
                    現 = SavedHandling
                    Exit Sub
                End If

                Dim TMI As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
                ' ToolStripMenuItem senders get the same F4 and 嵶(109) handling, reading
                ' ShortcutKeys directly instead of DOPL.hasShortcut.
                If Not 孀 AndAlso TMI.ShortcutKeys = Keys.F4 AndAlso Tx >= 0 AndAlso TypeOf 闌(Tx) Is ComboBox Then
                    Dim CBo As ComboBox = CType(闌(Tx), ComboBox)
                    If CBo.DroppedDown Then
                        DOPL.續(CBo, DriverSuper.瘉)
                    Else
                        CBo.DroppedDown = True
                        虎(CBo)
                    End If
                Else
                    PxDe = BodyV * De
                    PxEDe = EBodyV * De
                    SetSenderMenu(TMI)
                    嵶(109)
                End If

            End If

        Catch excpt As Exception
            ni(excpt)
        End Try

        現 = SavedHandling

    End Sub


    Private Sub Page_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        ' LockObject is checked before 絃 and before 現 is touched.
        If LockObject IsNot Nothing Then Exit Sub
        If 絃 Then Exit Sub

        Dim SavedHandling As Integer = 現
        現 += 1

        Try

            ' Focus landing on the page clears the status line, calls EnableAssistButtons(False)
            ' and kq, and only then decides where the cursor goes.
            ClearStatus()
            EnableAssistButtons(False)
            kq()

            ' Three cases follow: with PrpC 0 only De2 is reset and the rest tab stop disabled;
            ' with 癲 at 10000 the position is cleared and PendingTx decides the next field;
            ' otherwise the page tries to give focus back to the current Tx.
            If PrpC = 0 Then
                De2 = -1
                SetCtTabStop(CursorRest, False)
            ElseIf 癲 = 10000 Then
                Tx = -1
                濶 = -1
                Px = -1
                De2 = -1
                If PendingTx >= 0 Then
                    ' A pending field is used only when bAlwaysReturn is set or Mode is not 3, but
                    ' PendingTx is reset to -1 in either case.
                    If bAlwaysReturn OrElse (Not bAlwaysReturn AndAlso Mode <> 3) Then
                        ' A PendingTx of 10000 is handled by CursorNext(-1) with CursorDirection 1
                        ' and 癶 False, and the rest tab stop is disabled only when CursorNext
                        ' returns True.
                        If PendingTx = 10000 Then
                            CursorDirection = 1
                            癶 = False
                            If CursorNext(-1) Then
                                SetCtTabStop(CursorRest, False)
                            End If
                        Else
                            Dim PItem As ItemBase = nb(鑷(PendingTx))
                            ' Any other pending field receives focus through 證 only if its item's
                            ' TypeA is not 79, 82 or 114 and IsFocusable agrees; 癲 then takes its
                            ' index.
                            If PItem.TypeA <> 79 AndAlso PItem.TypeA <> 82 AndAlso PItem.TypeA <> 114 AndAlso IsFocusable(PendingTx) Then
                                癲 = PendingTx
                                證(PendingTx)
                                CursorOnDEnter = False
                                SetCtTabStop(CursorRest, False)
                            End If
                        End If
                    End If
                    PendingTx = -1
                Else
                    ' With nothing pending, the current Mode is kept in LastMode.
                    LastMode = Mode
                End If
            Else
                De2 = -1
                If Tx >= 0 Then
                    Dim CItem As ItemBase = nb(鑷(Tx))
                    ' Under the same TypeA and IsFocusable test the current field is refocused and
                    ' the handler returns, leaving Tx and Px as they were.
                    If CItem.TypeA <> 79 AndAlso CItem.TypeA <> 82 AndAlso CItem.TypeA <> 114 AndAlso IsFocusable(Tx) Then
                        證(Tx)
                        SetCtTabStop(CursorRest, False)
                        現 = SavedHandling
                        Exit Sub
                    End If
                End If
                ' If the current field cannot take focus, the rest tab stop is enabled and every
                ' position index, PendingTx included, is set to -1.
                SetCtTabStop(CursorRest, True)
                Tx = -1
                濶 = -1
                Px = -1
                De2 = -1
                PendingTx = -1
            End If

        Catch excpt As Exception
            ni(excpt)
        End Try

        現 = SavedHandling

    End Sub


    Private Sub Page_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub


    Private Sub Page_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' While LockObject or 絃 is set, the event is passed to DOPL.窿 with True and nothing else
        ' runs.
        If LockObject IsNot Nothing Then
            DOPL.窿(e, True)
            Exit Sub
        End If
        If 絃 Then
            DOPL.窿(e, True)
            Exit Sub
        End If

        Dim SavedHandling As Integer = 現
        現 += 1

        Try

            ' KeyDownMode records Mode for each key that gets this far, before the 嫐 check can end
            ' the handler.
            KeyDownMode = Mode

            If Me.嫐 AndAlso Not DOPL.getVI(myForm) Then
                DOPL.窿(e, True)
                現 = SavedHandling
                Exit Sub
            End If

            ' The modifier flags sit above the low 16 bits of KeyData, so dividing by 65536 gives
            ' Shift 1, Control 2 and Alt 4, summed: Ctrl+Shift+F5 yields 3. 貊 gets the key code
            ' with that value, and a True result sends the event to DOPL.窿.
            Dim ShiftState As Integer = CInt(e.KeyData) \ 65536
            If 貊(e.KeyCode, ShiftState) Then
                DOPL.窿(e, True)
            End If

        Catch excpt As Exception
            ni(excpt)
        End Try

        現 = SavedHandling

    End Sub


    Private Sub Page_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If LockObject IsNot Nothing Then
            DOPL.竄(e, True)
            Exit Sub
        End If
        If 絃 Then Exit Sub

        Dim SavedHandling As Integer = 現
        現 += 1

        Try

            ' When 嫐 is set and DOPL.getVI(myForm) is false, the key press goes to DOPL.竄 and the
            ' handler stops, as in Page_KeyDown.
            If Me.嫐 AndAlso Not DOPL.getVI(myForm) Then
                DOPL.竄(e, True)
                現 = SavedHandling
                Exit Sub
            End If

            ' Every key press reaching this point is passed to DOPL.竄 with True; outside Mode 3,
            ' SetCursor(1) also runs.
            If Mode = 3 Then
                DOPL.竄(e, True)
            Else
                DOPL.竄(e, True)
                SetCursor(1)
            End If

        Catch excpt As Exception
            ni(excpt)
        End Try

        現 = SavedHandling

    End Sub


    'コントロール共通 ここまで

    'チェックボックス ここから

    Private Sub 胡(ByVal sender As Object, ByVal e As System.EventArgs)
        If 絃 Then Exit Sub

        Dim SavedHandling As Integer = 現
        現 += 1

        Try

            ' Only check boxes are accepted; any other sender raises a WorkFrameException that the
            ' catch hands to ni.
            If Not (TypeOf sender Is Windows.Forms.CheckBox) Then
                Throw New WorkFrameException("88795,EH_CheckStateChanged")
            End If

            Dim CB As Windows.Forms.CheckBox = CType(sender, Windows.Forms.CheckBox)
            ' The control's Tx comes from DOPL.稾 and its item index from 鑷; CursorSet is cleared
            ' before any test can return.
            Dim CTx As Integer = DOPL.稾(CB)
            CursorSet = False
            Dim CPx As Integer = 鑷(CTx)
            Dim CItem As ItemBase = nb(CPx)

            If Me.嫐 AndAlso Not DOPL.getVI(myForm) Then
                現 = SavedHandling
                Exit Sub
            End If

            ' The item is written only when 疇 is False, and ButtonClick is set before the
            ' operability test.
            If Not 疇 Then

                ButtonClick = True

                If Not Operable OrElse Prohibited Then
                    現 = SavedHandling
                    Exit Sub
                End If

                If CTx < 0 Then
                    Throw New WorkFrameException("88787,EH_CheckStateChanged")
                End If

                Dim X As Object
                Dim CDe As Integer
                ' CDe is the row: controls before BodyTx and from TailTx up to ControlsC have none
                ' (-1), body controls are grouped BodyN per row from TopDe, extended-body controls
                ' EBodyN per row from TopEDe. With BodyTx 10, BodyN 4 and TopDe 2, CTx 17 gives
                ' (17 - 10) \ 4 + 2 = 3.
                If CTx < BodyTx Then
                    CDe = -1
                ElseIf CTx < EBodyTx Then
                    CDe = (CTx - BodyTx) \ BodyN + TopDe
                    ' When 鍜 is set and the row is at or past LastDe, 將 is called with the row
                    ' plus one before the value is stored; the extended band does the same with
                    ' LastEDe and 尅.
                    If 鍜 AndAlso CDe >= LastDe Then
                        將(CDe + 1)
                    End If
                ElseIf CTx < TailTx Then
                    CDe = (CTx - EBodyTx) \ EBodyN + TopEDe
                    If 鍜 AndAlso CDe >= LastEDe Then
                        尅(CDe + 1)
                    End If
                ElseIf CTx < ControlsC Then
                    CDe = -1
                Else
                    Throw New WorkFrameException("88793,EH_CheckStateChanged")
                End If

                Dim S As String
                ' Checked becomes "1", Unchecked "0" and Indeterminate the empty string, which
                ' TpStr takes after 咼 runs.
                If CB.CheckState = CheckState.Checked Then
                    S = "1"
                ElseIf CB.CheckState = CheckState.Unchecked Then
                    S = "0"
                Else
                    S = String.Empty
                End If

                CItem.咼()
                CItem.TpStr = S
                CursorDirection = 1
                癶 = False
                發 = 9
                ' The value from 踵 is handed to 豢 for CPx after CursorDirection 1, 癶 False and 發 9
                ' are set.
                X = CItem.踵()
                豢(CPx, X, False)

                ' After a zero CheckCode, bit 1 of AutoEnter moves on with CursorNext; otherwise 瀁
                ' or the item's 囈 is called for the same control depending on 鐔. A non-zero
                ' CheckCode calls neither.
                If CheckCode = 0 AndAlso (CItem.AutoEnter And 1) = 1 Then
                    CursorNext(CTx)
                ElseIf CheckCode = 0 Then
                    If 鐔 Then
                        瀁(CTx)
                    Else
                        CItem.囈(CTx)
                    End If
                End If

            End If

        Catch excpt As Exception
            ni(excpt)
        End Try

        現 = SavedHandling

    End Sub


    '76  Label（Click 2012/1/18　Immediateにコピーあり）　　（マウスClick）　(c# ブロック)
    '77 その他（ラジオボタン・チェックボックス以外）（Click 2012/1/18　Immediateにコピーあり）（元はL_Click）
    '77 ラジオボタン（Click 2012/1/18　Immediateにコピーあり）
    '77 チェックボックス（Click 2012/1/18　Immediateにコピーあり）

    'OCX対応はされていない

    Private Sub 菰(ByVal sender As Object, ByVal e As System.EventArgs)

        If 絃 Then Exit Sub

        Dim SavedHandling As Integer = 現
        現 += 1

        Try

            Dim C As Windows.Forms.Control

            ' Any Control sender is accepted here; a non-Control raises a WorkFrameException.
            If TypeOf sender Is Control Then
                C = CType(sender, Control)
            Else
                Throw New WorkFrameException("88726,EH_Click")
            End If

            If Not Me.Operable OrElse Prohibited Then
                現 = SavedHandling
                Exit Sub
            End If

            ' This local Tx, and Px below, hide the fields of the same names, so the field values
            ' are reached only as Me.Tx and Me.Px.
            Dim Tx As Integer
            If TypeOf C Is Windows.Forms.RadioButton Then
                Tx = DOPL.稾(C)
            Else
                Tx = DOPL.稾(C)
            End If

            If Tx < 0 Then
                Throw New WorkFrameException("98810,EH_Click")
            End If

            ' Dex and Vex classify the control: before BodyTx gives Dex -1 and Vex 1, the body
            ' band its row and Vex 3, the extended-body band its row and Vex 5, up to ControlsC
            ' Dex -1 and Vex 7; anything else throws.
            Dim Dex, Vex As Integer
            If Tx < Me.BodyTx Then
                Dex = -1
                Vex = 1
            ElseIf Tx < Me.EBodyTx Then
                Dex = ((Tx - Me.BodyTx) \ Me.BodyN) + Me.TopDe
                Vex = 3
            ElseIf Tx < Me.TailTx Then
                Dex = ((Tx - Me.EBodyTx) \ Me.EBodyN) + Me.TopEDe
                Vex = 5
            ElseIf Tx < Me.ControlsC Then           'Vex = 7はDetail部分のみの設定だが今はここを通らないのでつくったやつ
                Dex = -1
                Vex = 7
            Else
                Throw New WorkFrameException("98820,EH_Click")
            End If

            Dim Px As Integer
            Px = 鑷(Tx)

            ' When 嫐 is set, a click on an item failing 啜 is ignored.
            If Me.嫐 AndAlso Not nb(Px).啜() Then
                現 = SavedHandling
                Exit Sub
            End If

            ' Labels and TextBoxBase controls take the default branch below; check boxes, radio
            ' buttons and combo boxes are handled by type.
            Dim DefLeave As Boolean = False
            If TypeOf C Is Label Then
                DefLeave = True
            ElseIf TypeOf C Is TextBoxBase Then
                DefLeave = True
            End If

            If TypeOf C Is Windows.Forms.CheckBox Then

                ' A check box without AutoCheck is toggled by hand, and only when 鍜 is set and it
                ' is already the current field.
                If 鍜 AndAlso Me.Tx = Tx Then
                    Dim CB As Windows.Forms.CheckBox = CType(C, Windows.Forms.CheckBox)
                    If Not CB.AutoCheck Then
                        CB.Checked = Not CB.Checked
                    End If
                End If

            ElseIf TypeOf C Is Windows.Forms.RadioButton Then

                If SelectedControlGot Then 'ページ表示時クリックそして表示となりGotFocusでもう、押されたものがCheckedとなっているため、そのままPickUp

                    SelectedControlGot = False
                    Me.SetCursor(0)

                ElseIf Not 疇 Then

                    ButtonClick = True

                    Dim iKey, sPreTx, sPrePx As Integer
                    ' The radio button's key iKey comes from its name via DOPL.矣, and Me.Tx and
                    ' Me.Px are moved back by iKey while the item is updated: with Tx 25, Px 12
                    ' and iKey 2, the item at Px 10 gets TpStr from DOPL.誥(2). Both fields are
                    ' restored afterwards.
                    iKey = DOPL.矣(DOPL.GetControlName(C))
                    sPreTx = Me.Tx
                    sPrePx = Me.Px

                    Me.Tx = Tx - iKey
                    Me.Px = Px - iKey

                    Dim RBItem As ItemBase = nb(Me.Px)

                    RBItem.咼()
                    RBItem.TpStr = DOPL.誥(iKey)
                    CursorDirection = 1
                    Me.發 = 9
                    Dim X As Object = RBItem.踵()
                    豢(Me.Px, X, False)

                    'Par Control
                    Me.Tx = sPreTx
                    Me.Px = sPrePx

                End If

            ElseIf DefLeave = True Then '78: default:  ' その他（ラジオボタン・チェックボックス以外）

                'Par Control
                If Vex = 3 Or Vex = 5 Then

                    當(Dex) '1行も見せていない 2008/09/30

                End If

                ' Row-band controls (Vex 3 or 5) run 當(Dex) before this block and 畭() after it.
                ' Without 孀 and for an item failing 啗, the click may run the item's flag action;
                ' LastLimit stays 10000 outside the row bands, inside them it is LastDe or LastEDe
                ' less the compensation, and the action runs only when De is not above it.
                If Not 孀 AndAlso Not nb(Px).啗() Then

                    Dim LastLimit As Integer = 10000
                    If Px < BodyPx Then
                    ElseIf Px < EBodyPx Then
                        LastLimit = LastDe - GetDeCompensation()
                    ElseIf Px < TailPx Then
                        LastLimit = LastEDe - GetEDeCompensation()
                    End If

                    If De <= LastLimit Then

                        Dim sPreDe2 As Integer
                        Dim Flag As Char
                        Dim sPrePrevTx, sPreTx, sPreDe, sPrePx As Integer
                        ' Qx, Me.Tx, 濶, Me.Px, De and De2 are saved, pointed at the clicked
                        ' control for the action, and restored afterwards, so a click leaves the
                        ' current field unchanged.
                        Dim sPreQx As Integer = Qx
                        sPreTx = Me.Tx
                        sPrePrevTx = 濶
                        sPrePx = Me.Px
                        sPreDe = De
                        sPreDe2 = De2

                        Me.Tx = Tx
                        濶 = Tx
                        Me.Px = Px
                        De2 = 娑(Me.Px)
                        ' De2 from 娑 may be negative; De then uses row 0, which makes PxDe and
                        ' PxEDe 0.
                        If De2 < 0 Then
                            De = 0
                        Else
                            De = De2
                        End If
                        PxDe = BodyV * De
                        PxEDe = EBodyV * De
                        Qx = 鑽(Me.Tx)
                        ' The flag letter is read from z7 at the control's Qx: G calls 賻(3500, Px)
                        ' only when RunOptionLocalPiece is set, while g calls 讖(Qx) and then
                        ' 嵶(17).
                        Flag = DOPL.祕(z7, Qx)

                        If RunOptionLocalPiece AndAlso Flag = "G"c Then
                            賻(3500, CShort(Me.Px))
                        ElseIf Flag = "g"c Then
                            讖(Qx)
                            嵶(17)
                        End If

                        Qx = sPreQx
                        Me.Tx = sPreTx
                        濶 = sPrePrevTx
                        Me.Px = sPrePx
                        De = sPreDe
                        De2 = sPreDe2
                        ' PxDe and PxEDe are recomputed after De is restored so they match the
                        ' saved row again.
                        PxDe = BodyV * De
                        PxEDe = EBodyV * De

                    End If

                End If

                'Par Control
                If Vex = 3 Or Vex = 5 Then

                    畭()

                End If

            ElseIf TypeOf C Is ComboBox Then

                Dim CBo As ComboBox = CType(C, ComboBox)
                ' An open ComboBox drop-down is passed to 虎.
                If CBo.DroppedDown Then
                    虎(CBo)
                ElseIf 鐔 AndAlso IsFocusable(Tx) Then
                End If

            End If

        Catch excpt As Exception
            ni(excpt)
        End Try

        現 = SavedHandling

    End Sub

    'チェックボックス ここまで

End Class
