' Handles the WPF events of a work-frame form: button clicks and presses, one shared popup menu,
' keyboard focus changes while displaying, key and text input, and check box state changes. Most
' handlers return at once when the shared ProhibitSystemwideInvocation flag is set. They then save
' ProcessedCount, increment it, and put the saved value back through RestoreProcessedCount before
' leaving, on early exits too; exceptions go to ThrowException. The popup menu is configured
' twice: EH_ContextMenuOpening sets items for the control that owns the menu, and
' EH_DropDownOpened repeats this for the menu's placement target, adds the Undo, Close, F4 and
' copy-item entries, and also runs the chosen item's command. The handlers read shared form state
' such as Tx, Px, Mode, Pointer and PointerBackUp to choose enabled items, and reset some of it
' when focus moves.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Partial Public MustInherit Class FormPlatform
    Inherits DriverLocalOrOp

#Region "変数宣言"

#Region "コントロール"
    ''' <summary>
    ''' Text box that EH_FocusChangeDisplayMode passes to DOPL.SetFocus in each of its branches;
    ''' inside this class the field name hides the Visual Basic MsgBox function.
    ''' </summary>
    Friend MsgBox As TextBox
    ''' <summary>
    ''' Compared by reference, together with MsgBoxArea, to the sender or the menu's placement
    ''' target; a match selects the reduced message-area menu that offers only Clear and Copy.
    ''' </summary>
    Friend ReadOnly MsgBoxFrame As Control

    ''' <summary>
    ''' One popup menu shared by the form's controls; both menu handlers act only when the owning
    ''' control's menu or the sender is this exact instance.
    ''' </summary>
    Private ContextMenu As ContextMenu                              ' ポップアップメニュー
    Private ContextMenuMnHelp As MenuItem                           ' ポップアップメニュー用メニュー項目－ヘルプ
    Private ContextMenuMnBrowse As MenuItem                         ' ポップアップメニュー用メニュー項目－参照
    Private ContextMenuMnRelInf As MenuItem                         ' ポップアップメニュー用メニュー項目－関連情報
    Private ContextMenuMnMaster As MenuItem                         ' ポップアップメニュー用メニュー項目－マスターメンテナンス
    Private ContextMenuMnClear As MenuItem                          ' ポップアップメニュー用メニュー項目－消去
    ''' <summary>
    ''' Undo, Recover, Abord and EditCancel are enabled per item from the ItemBase edit flags of
    ''' CellBase(Px); Undo is set only by EH_DropDownOpened.
    ''' </summary>
    Private ContextMenuMnUnDo As MenuItem
    Private ContextMenuMnRecover As MenuItem
    Private ContextMenuMnAbord As MenuItem
    Private ContextMenuMnEditCancel As MenuItem
    ''' <summary>
    ''' Sp1 follows the Copy item's visibility; Sp2 is shown or hidden only while isManualForOnline
    ''' or baseFB.isDisplayingContextMenu is True.
    ''' </summary>
    Private ContextMenuSp1 As Separator                             ' ポップアップメニュー用セパレーター
    Private ContextMenuSp2 As Separator                             ' ポップアップメニュー用セパレーター
    ''' <summary>
    ''' Close, F4 and CpyItm are configured only in EH_DropDownOpened; EH_ContextMenuOpening leaves
    ''' their state as it was.
    ''' </summary>
    Private ContextMenuMnCopy As MenuItem
    Private ContextMenuMnClose As MenuItem
    Private ContextMenuMnF4 As MenuItem
    Private ContextMenuMnCpyItm As MenuItem

    ''' <summary>
    ''' Read-only reference checked alongside MsgBoxFrame to tell whether the menu belongs to the
    ''' message area.
    ''' </summary>
    Private ReadOnly MsgBoxArea As Control
#End Region

#Region "Public変数"
    '' ボタン
#End Region

#Region "Private変数"
    ' 呼び出し数
    Private ProcessedCount As Integer                           ' 呼び出し数

    ''' <summary>
    ''' Set True only for the duration of SetCursor(0) in EH_MouseUp, so code reached from that call
    ''' sees the flag raised and everything else sees it False.
    ''' </summary>
    Friend EntryPointDerived As Boolean
    ''' <summary>
    ''' Receives the current Mode when focus changes while Pointer is 10000 and there is no saved
    ''' PointerBackUp.
    ''' </summary>
    Friend SaveEDeFOnPxChanging As Integer

    ''' <summary>
    ''' While False, the Browse menu item is disabled for every control, whatever the item's edit
    ''' flags say.
    ''' </summary>
    Friend IsFirstOnEnterNow As Boolean

    ''' <summary>
    ''' Cleared on a button's mouse-up and after a saved pointer position is restored on a focus
    ''' change.
    ''' </summary>
    Friend OnPxReleasing As Boolean
#End Region

    ''' <summary>
    ''' While this is not Nothing, the focus, key-down and text-input handlers stop before any work;
    ''' the key and text handlers also mark the event handled, so the input is swallowed.
    ''' </summary>
    Private InputBlocker As DOPL.ListWrapper

#End Region

#Region "イベント"

    ''' <summary>
    ''' Shared, so setting it silences the guarded handlers of every form instance at once;
    ''' EH_ContextMenuOpening does not read it.
    ''' </summary>
    Private Shared ProhibitSystemwideInvocation As Boolean
    ''' <summary>
    ''' Handles a button click by forwarding Enter-style activation to ButtonEnterClick and by
    ''' clearing the ButtonClick flag that EH_CheckStateChanged raises.
    ''' </summary>
    Private Sub EH_Click(ByVal Sender As Object, ByVal E As EventArgs)
        If (ProhibitSystemwideInvocation) Then
            Return
        End If

        ' 呼び出し数のカウント
        Dim TmpCount As Integer
        ' The saved count is put back after the Try block, so nested handler calls unwind to the
        ' value on entry; for example 0 on entry, 1 while running, 0 again on exit.
        TmpCount = ProcessedCount
        ProcessedCount = ProcessedCount + 1

        Try
            If (IsShown) Then
                If (TypeOf (Sender) Is Button) Then
                    'Js20131213 ButtonでのEnter対応 Start
                    Dim b As Button = CType(Sender, Button)
                    ' Only a last key code of 10 recorded for this button through DOPL.GetLastKey
                    ' leads to ButtonEnterClick; mouse clicks and other keys skip it.
                    If (ComLib.GetKeyCode(DOPL.GetLastKey(b)) = 10) Then
                        ButtonEnterClick(Sender, Nothing)
                    End If
                    'Js20131213 ButtonでのEnter対応 End
                End If
            End If

            ' Reached for every sender and also while the form is not shown, so ButtonClick is
            ' False after any click that does not throw.
            ButtonClick = False

        Catch myException As Exception
            ' 例外のスロー
            ThrowException(myException)
        End Try

        ' 呼び出し数のカウント
        RestoreProcessedCount(TmpCount)
    End Sub

    'LostFocusでチェックを行うボタンのチェックを行わない。
    'A12470　DriverSuperのEH_LostFocus, EH_MouseDown, EH_MouseUpで、ボタンのLostFocusチェック制御を追加
    Private Sub EH_MouseDown(ByVal Sender As Object, ByVal E As MouseEventArgs)
        ' Pressing a button raises NeglectLostFocusCheck; EH_MouseUp lowers it again, so the flag
        ' spans exactly one press.
        If (ProhibitSystemwideInvocation) Then
            Return
        End If

        Dim TmpCount As Integer
        TmpCount = ProcessedCount
        ProcessedCount = ProcessedCount + 1

        Try
            If (TypeOf (Sender) Is Button) Then
                ' Non-button senders leave the flag unchanged, so only a button press can suppress
                ' the check.
                NeglectLostFocusCheck = True
            End If

        Catch myException As Exception
            ThrowException(myException)
        End Try

        RestoreProcessedCount(TmpCount)
    End Sub

    Private Sub EH_MouseUp(ByVal Sender As Object, ByVal E As MouseEventArgs)
        If (ProhibitSystemwideInvocation) Then
            Return
        End If

        ' Raises the click directly when the button still holds mouse capture and reports itself
        ' pressed; this runs before the guarded section and casts the sender to Button.
        If (E.MouseDevice.Captured Is Sender) Then
            If (CType(Sender, Button).IsPressed) Then
                PerformClick(CType(Sender, Button))
            End If
        End If

        Dim TmpCount As Integer
        TmpCount = ProcessedCount
        ProcessedCount = ProcessedCount + 1

        Try
            If (TypeOf (Sender) Is Button) Then
                ' Lowered before the enabled-form test, so even when the form is disabled and the
                ' handler exits early, the flag set in EH_MouseDown does not linger.
                NeglectLostFocusCheck = False

                If (IsShown) Then
                    If (Not DOPL.IsEnabled(myForm)) Then
                        ' Early exit bypasses the restore at the end, so the count is put back
                        ' here.
                        RestoreProcessedCount(TmpCount)
                        Exit Sub
                    End If
                End If

                ' The flag brackets SetCursor(0); if that call throws, the Catch runs and the flag
                ' is left True.
                EntryPointDerived = True
                SetCursor(0)
                EntryPointDerived = False

                OnPxReleasing = False
            End If

        Catch myException As Exception
            ThrowException(myException)
        End Try

        RestoreProcessedCount(TmpCount)
    End Sub

    ''' <summary>
    ''' Sets each shared menu item's visibility and enabled state for the control that owns the
    ''' menu, choosing among three cases: form not operable, message area, or an ordinary item
    ''' control.
    ''' </summary>
    Private Sub EH_ContextMenuOpening(ByVal Sender As Object, ByVal E As EventArgs)
        Dim MyFormControl As Control

        ' Senders that are not WPF controls have no menu to configure, so the handler stops.
        If (TypeOf (Sender) Is Control) Then
            MyFormControl = CType(Sender, Control)
        Else
            Exit Sub
        End If

        GetCursor(Sender)

        ' Controls whose menu is some other ContextMenu are left untouched.
        If (MyFormControl.ContextMenu Is ContextMenu) Then
            ' When the form cannot be operated, every item this handler manages is collapsed;
            ' Undo, Close, F4, CpyItm and the separators are not touched here.
            If (Not Operable OrElse Prohibited) Then
                ContextMenuMnHelp.Visibility = Visibility.Collapsed
                ContextMenuMnBrowse.Visibility = Visibility.Collapsed
                ContextMenuMnRelInf.Visibility = Visibility.Collapsed
                ContextMenuMnMaster.Visibility = Visibility.Collapsed
                ContextMenuMnClear.Visibility = Visibility.Collapsed
                ContextMenuMnRecover.Visibility = Visibility.Collapsed
                ContextMenuMnAbord.Visibility = Visibility.Collapsed
                ContextMenuMnEditCancel.Visibility = Visibility.Collapsed
                ContextMenuMnCopy.Visibility = Visibility.Collapsed

            ElseIf (Sender Is MsgBoxArea OrElse Sender Is MsgBoxFrame) Then
                ContextMenuMnHelp.Visibility = Visibility.Collapsed
                ContextMenuMnBrowse.Visibility = Visibility.Collapsed
                ContextMenuMnRelInf.Visibility = Visibility.Collapsed
                ContextMenuMnMaster.Visibility = Visibility.Collapsed
                DOPL.SetVisibility(ContextMenuMnClear, True)
                ' Clear ends up visible only if the control's data text is non-empty; for example,
                ' an empty message area collapses Clear.
                DOPL.SetVisibility(ContextMenuMnClear, (Not (DOPL.GetText(DOPL.GetFormControlData(MyFormControl))).Length = 0))
                DOPL.SetVisibility(ContextMenuMnRecover, True)
                ' Recover always ends collapsed in the message area, and Copy is shown regardless
                ' of text.
                ContextMenuMnRecover.Visibility = Visibility.Collapsed
                ContextMenuMnAbord.Visibility = Visibility.Collapsed
                ContextMenuMnEditCancel.Visibility = Visibility.Collapsed
                DOPL.SetVisibility(ContextMenuMnCopy, True)
            Else
                Dim CondLastPosition As Integer
                ' CondLastPosition indexes the per-item function strings; a negative value
                ' collapses Help, Browse, RelInf and Master.
                CondLastPosition = _Info(DOPL.GetItemDef(MyFormControl))
                ' The string is upper-cased first, so a lowercase letter also qualifies; for
                ' example, a position of 2 in a string "--h" yields 'H' and shows Help.
                If (CondLastPosition >= 0) AndAlso (DOPL.CharAt(HelpFuncs.ToUpper(), CondLastPosition) = "H"c) Then
                    DOPL.SetVisibility(ContextMenuMnHelp, True)
                    ' Help is shown for any qualifying item but enabled only when the control's
                    ' item definition equals Tx, and then turned off again if ButtonHelp exists
                    ' and is disabled.
                    DOPL.SetEnabled(ContextMenuMnHelp, DOPL.GetItemDef(MyFormControl) = Tx)
                    If (Not ButtonHelp Is Nothing) Then
                        If (Not DOPL.IsEnabled(ButtonHelp)) Then
                            DOPL.SetEnabled(ContextMenuMnHelp, False)
                        End If
                    End If
                Else
                    ContextMenuMnHelp.Visibility = Visibility.Collapsed
                End If

                Dim _Enable As Boolean

                ' Browse reads BrowseFuncs and looks for 'S' rather than 'H', and only text boxes
                ' can show it.
                If (CondLastPosition >= 0) AndAlso (DOPL.CharAt(BrowseFuncs.ToUpper(), CondLastPosition) = "S"c) Then
                    If (TypeOf (MyFormControl) Is TextBox) Then
                        DOPL.SetVisibility(ContextMenuMnBrowse, True)
                        ' A disabled ButtonSList overrides everything below; an absent ButtonSList
                        ' does not block the menu item.
                        If (Not ButtonSList Is Nothing) AndAlso (Not DOPL.IsEnabled(ButtonSList)) Then
                            DOPL.SetEnabled(ContextMenuMnBrowse, False)
                        Else
                            If (IsFirstOnEnterNow) Then

                                ' Either the extended edit access mode or a Mode other than 3 is
                                ' needed; Mode 3 without extended access disables Browse.
                                If ((InEditOfMode_ExtEditAccess) OrElse (Mode <> 3)) Then
                                    Dim TmpItem As Integer
                                    TmpItem = Item(DOPL.GetItemDef(MyFormControl))
                                    ' Browse is offered only on the item whose Item mapping equals
                                    ' Px; any other item is disabled.
                                    If (TmpItem = Px) Then
                                        Dim TmpItemBase As ItemBase
                                        TmpItemBase = CellBase(TmpItem)
                                        ' Editable and pointer-enabled items qualify in any mode;
                                        ' otherwise, under extended edit access, EditEnableToV
                                        ' together with EnableToPointer also qualifies.
                                        If ((TmpItemBase.EditEnabled()) AndAlso _
                                            (TmpItemBase.EnableToPointer())) Then
                                            DOPL.SetEnabled(ContextMenuMnBrowse, True)
                                        ElseIf (InEditOfMode_ExtEditAccess) AndAlso _
                                                (TmpItemBase.EditEnableToV()) _
                                                AndAlso (TmpItemBase.EnableToPointer()) Then
                                            DOPL.SetEnabled(ContextMenuMnBrowse, True)
                                        Else
                                            DOPL.SetEnabled(ContextMenuMnBrowse, False)
                                        End If
                                    Else
                                        DOPL.SetEnabled(ContextMenuMnBrowse, False)
                                    End If
                                Else
                                    DOPL.SetEnabled(ContextMenuMnBrowse, False)
                                End If
                            Else
                                DOPL.SetEnabled(ContextMenuMnBrowse, False)
                            End If
                        End If
                    Else
                        ContextMenuMnBrowse.Visibility = Visibility.Collapsed
                    End If
                Else
                    ContextMenuMnBrowse.Visibility = Visibility.Collapsed
                End If

                ' RelInf and Master follow the same pattern as Help, each with its own function
                ' string and its own button that can veto it.
                If (CondLastPosition >= 0) AndAlso (DOPL.CharAt(RelInfFuncs.ToUpper(), CondLastPosition) = "H"c) Then
                    DOPL.SetVisibility(ContextMenuMnRelInf, True)
                    DOPL.SetEnabled(ContextMenuMnRelInf, DOPL.GetItemDef(MyFormControl) = Tx)
                    If (Not ButtonRelInf Is Nothing) Then
                        If (Not DOPL.IsEnabled(ButtonRelInf)) Then
                            DOPL.SetEnabled(ContextMenuMnRelInf, False)
                        End If
                    End If
                Else
                    ContextMenuMnRelInf.Visibility = Visibility.Collapsed
                End If

                If (CondLastPosition >= 0) AndAlso (DOPL.CharAt(MasterFuncs.ToUpper(), CondLastPosition) = "H"c) Then
                    DOPL.SetVisibility(ContextMenuMnMaster, True)
                    DOPL.SetEnabled(ContextMenuMnMaster, DOPL.GetItemDef(MyFormControl) = Tx)
                    If (Not ButtonMaster Is Nothing) Then
                        If (Not DOPL.IsEnabled(ButtonMaster)) Then
                            DOPL.SetEnabled(ContextMenuMnMaster, False)
                        End If
                    End If
                Else
                    ContextMenuMnMaster.Visibility = Visibility.Collapsed
                End If

                DOPL.SetVisibility(ContextMenuMnClear, True)
                ' Check boxes and radio buttons never enable Clear; other controls enable it only
                ' when their data text is non-empty.
                If (TypeOf (MyFormControl) Is CheckBox) Then
                    DOPL.SetEnabled(ContextMenuMnClear, False)
                ElseIf (TypeOf (MyFormControl) Is RadioButton) Then
                    DOPL.SetEnabled(ContextMenuMnClear, False)
                Else
                    DOPL.SetEnabled(ContextMenuMnClear, (Not (DOPL.GetText(DOPL.GetFormControlData(MyFormControl))).Length = 0))
                End If

                Dim CondItemBase As ItemBase

                DOPL.SetVisibility(ContextMenuMnRecover, True)
                _Enable = False
                ' Recover requires a text box, DOPL.JLN_TOPSPExists, the control being Tx, and
                ' CellBase(Px) editable and pointer-enabled; then extended edit access or a False
                ' ProBit enables it. For example, editable with ProBit True and no extended access
                ' leaves it disabled.
                If (TypeOf (MyFormControl) Is TextBox) AndAlso (DOPL.JLN_TOPSPExists()) AndAlso (DOPL.GetItemDef(MyFormControl) = Tx) Then
                    CondItemBase = CellBase(Px)
                    If ((CondItemBase.EditEnabled()) AndAlso (CondItemBase.EnableToPointer())) Then
                        If (InEditOfMode_ExtEditAccess) Then
                            _Enable = True
                        ElseIf Not (CondItemBase.ProBit) Then
                            _Enable = True
                        End If
                    End If
                End If
                DOPL.SetEnabled(ContextMenuMnRecover, _Enable)

                DOPL.SetVisibility(ContextMenuMnAbord, True)
                _Enable = False
                ' Abord and EditCancel share one rule: under extended edit access they need
                ' EditEnabled, otherwise AccEnabled, in both cases with EnableToPointer.
                If (TypeOf (MyFormControl) Is TextBox) AndAlso (DOPL.GetItemDef(MyFormControl) = Tx) Then
                    CondItemBase = CellBase(Px)
                    If (InEditOfMode_ExtEditAccess) Then
                        If ((CondItemBase.EditEnabled()) AndAlso (CondItemBase.EnableToPointer())) Then
                            _Enable = True
                        End If
                    ElseIf ((CondItemBase.AccEnabled()) AndAlso (CondItemBase.EnableToPointer())) Then
                        _Enable = True
                    End If
                End If
                DOPL.SetEnabled(ContextMenuMnAbord, _Enable)

                DOPL.SetVisibility(ContextMenuMnEditCancel, True)
                _Enable = False
                If (TypeOf (MyFormControl) Is TextBox) AndAlso (DOPL.GetItemDef(MyFormControl) = Tx) Then
                    CondItemBase = CellBase(Px)
                    If (InEditOfMode_ExtEditAccess) Then
                        If ((CondItemBase.EditEnabled()) AndAlso (CondItemBase.EnableToPointer())) Then
                            _Enable = True
                        End If
                    ElseIf ((CondItemBase.AccEnabled()) AndAlso (CondItemBase.EnableToPointer())) Then
                        _Enable = True
                    End If
                End If
                DOPL.SetEnabled(ContextMenuMnEditCancel, _Enable)

                ' Copy is visible for every ordinary control in this handler, with no enabled
                ' check.
                DOPL.SetVisibility(ContextMenuMnCopy, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Serves two roles: when the shared ContextMenu itself opens, it rebuilds item state for the
    ''' placement target; when a MenuItem is the sender, it runs that item's command.
    ''' </summary>
    Private Sub EH_DropDownOpened(ByVal Sender As Object, ByVal E As EventArgs)
        If (ProhibitSystemwideInvocation) Then
            Return
        End If

        Dim SaveCnt As Integer
        SaveCnt = ProcessedCount
        ProcessedCount = ProcessedCount + 1

        Try
            If (TypeOf (Sender) Is ContextMenu) Then
                ' Context menus other than the shared one pass both checks' outer test but do
                ' nothing.
                If (Sender Is ContextMenu) Then
                    If (Not Operable OrElse Prohibited) Then
                        DOPL.SetVisibility(ContextMenuMnHelp, False)
                        DOPL.SetVisibility(ContextMenuMnBrowse, False)
                        DOPL.SetVisibility(ContextMenuMnRelInf, False)
                        DOPL.SetVisibility(ContextMenuMnMaster, False)
                        DOPL.SetVisibility(ContextMenuMnClear, False)
                        DOPL.SetVisibility(ContextMenuMnUnDo, False)
                        DOPL.SetVisibility(ContextMenuMnRecover, False)
                        DOPL.SetVisibility(ContextMenuMnAbord, False)
                        DOPL.SetVisibility(ContextMenuMnEditCancel, False)
                        DOPL.SetVisibility(ContextMenuSp1, False)
                        DOPL.SetVisibility(ContextMenuMnCopy, False)

                        ' The extra entries Sp2, Close, F4 and CpyItm are hidden only under this
                        ' condition; otherwise they keep their earlier visibility.
                        If (isManualForOnline OrElse baseFB.isDisplayingContextMenu) Then
                            DOPL.SetVisibility(ContextMenuSp2, False)
                            DOPL.SetVisibility(ContextMenuMnClose, False)
                            DOPL.SetVisibility(ContextMenuMnF4, False)
                            DOPL.SetVisibility(ContextMenuMnCpyItm, False)
                        End If
                    ElseIf (DOPL.GetPlacementTarget(ContextMenu) Is MsgBoxArea OrElse DOPL.GetPlacementTarget(ContextMenu) Is MsgBoxFrame) Then
                        DOPL.SetVisibility(ContextMenuMnHelp, False)
                        DOPL.SetVisibility(ContextMenuMnBrowse, False)
                        DOPL.SetVisibility(ContextMenuMnRelInf, False)
                        DOPL.SetVisibility(ContextMenuMnMaster, False)
                        DOPL.SetVisibility(ContextMenuMnClear, True)
                        Dim HasText As Boolean
                        ' HasText drives Clear, Sp1 and Copy together; an empty message area hides
                        ' all three and leaves only the extra entries as set below.
                        HasText = (Not (DOPL.GetText(DOPL.GetFormControlData(DOPL.GetPlacementTarget(ContextMenu)))).Length = 0)
                        DOPL.SetVisibility(ContextMenuMnClear, HasText)
                        DOPL.SetVisibility(ContextMenuMnUnDo, False)
                        DOPL.SetVisibility(ContextMenuMnRecover, True)
                        ' Recover, Undo, Abord and EditCancel all end hidden for the message area.
                        DOPL.SetVisibility(ContextMenuMnRecover, False)
                        DOPL.SetVisibility(ContextMenuMnAbord, False)
                        DOPL.SetVisibility(ContextMenuMnEditCancel, False)
                        DOPL.SetVisibility(ContextMenuMnCopy, True)
                        DOPL.SetVisibility(ContextMenuSp1, HasText)
                        DOPL.SetVisibility(ContextMenuMnCopy, HasText)
                        If (isManualForOnline OrElse baseFB.isDisplayingContextMenu) Then
                            DOPL.SetVisibility(ContextMenuSp2, False)
                            DOPL.SetVisibility(ContextMenuMnClose, False)
                            DOPL.SetVisibility(ContextMenuMnF4, False)
                            DOPL.SetVisibility(ContextMenuMnCpyItm, False)
                        End If
                    Else
                        Dim CondLastPosition As Integer
                        ' Same lookup as in EH_ContextMenuOpening, applied to the placement
                        ' target; a negative position hides all four function items.
                        CondLastPosition = _Info(DOPL.GetItemDef(DOPL.GetPlacementTarget(ContextMenu)))
                        If (CondLastPosition >= 0) AndAlso (DOPL.CharAt(HelpFuncs.ToUpper(), CondLastPosition) = "H"c) Then
                            DOPL.SetVisibility(ContextMenuMnHelp, True)
                            DOPL.SetEnabled(ContextMenuMnHelp, DOPL.GetItemDef(DOPL.GetPlacementTarget(ContextMenu)) = Tx)
                            If (Not ButtonHelp Is Nothing) Then
                                If (Not DOPL.IsEnabled(ButtonHelp)) Then
                                    DOPL.SetEnabled(ContextMenuMnHelp, False)
                                End If
                            End If
                        Else
                            DOPL.SetVisibility(ContextMenuMnHelp, False)
                        End If

                        Dim CondItemBase As ItemBase
                        Dim _Enable As Boolean

                        If (CondLastPosition >= 0) AndAlso (DOPL.CharAt(BrowseFuncs.ToUpper(), CondLastPosition) = "S"c) Then
                            If (TypeOf (DOPL.GetPlacementTarget(ContextMenu)) Is TextBox) Then
                                DOPL.SetVisibility(ContextMenuMnBrowse, True)
                                If (Not ButtonSList Is Nothing) AndAlso (Not DOPL.IsEnabled(ButtonSList)) Then
                                    DOPL.SetEnabled(ContextMenuMnBrowse, False)
                                Else
                                    If (IsFirstOnEnterNow) Then

                                        ' Browse enabling repeats the rule from
                                        ' EH_ContextMenuOpening: ButtonSList not disabled,
                                        ' IsFirstOnEnterNow, extended access or Mode not 3, Item
                                        ' equal to Px, and the item's edit flags.
                                        If (InEditOfMode_ExtEditAccess) OrElse (Mode <> 3) Then
                                            Dim TmpItem As Integer
                                            TmpItem = Item(DOPL.GetItemDef(DOPL.GetPlacementTarget(ContextMenu)))
                                            If (TmpItem = Px) Then
                                                Dim TmpItemBase As ItemBase
                                                TmpItemBase = CellBase(TmpItem)
                                                If ((TmpItemBase.EditEnabled()) AndAlso _
                                                    (TmpItemBase.EnableToPointer())) Then
                                                    DOPL.SetEnabled(ContextMenuMnBrowse, True)
                                                ElseIf (InEditOfMode_ExtEditAccess) AndAlso _
                                                        (TmpItemBase.EditEnableToV()) AndAlso _
                                                        (TmpItemBase.EnableToPointer()) Then
                                                    DOPL.SetEnabled(ContextMenuMnBrowse, True)
                                                Else
                                                    DOPL.SetEnabled(ContextMenuMnBrowse, False)
                                                End If
                                            Else
                                                DOPL.SetEnabled(ContextMenuMnBrowse, False)
                                            End If
                                        Else
                                            DOPL.SetEnabled(ContextMenuMnBrowse, False)
                                        End If
                                    Else
                                        DOPL.SetEnabled(ContextMenuMnBrowse, False)
                                    End If
                                End If
                            Else
                                DOPL.SetVisibility(ContextMenuMnBrowse, False)
                            End If
                        Else
                            DOPL.SetVisibility(ContextMenuMnBrowse, False)
                        End If

                        If (CondLastPosition >= 0) AndAlso (DOPL.CharAt(RelInfFuncs.ToUpper(), CondLastPosition) = "H"c) Then
                            DOPL.SetVisibility(ContextMenuMnRelInf, True)
                            DOPL.SetEnabled(ContextMenuMnRelInf, DOPL.GetItemDef(DOPL.GetPlacementTarget(ContextMenu)) = Tx)
                            If (Not ButtonRelInf Is Nothing) Then
                                If (Not DOPL.IsEnabled(ButtonRelInf)) Then
                                    DOPL.SetEnabled(ContextMenuMnRelInf, False)
                                End If
                            End If
                        Else
                            DOPL.SetVisibility(ContextMenuMnRelInf, False)
                        End If

                        If (CondLastPosition >= 0) AndAlso (DOPL.CharAt(MasterFuncs.ToUpper(), CondLastPosition) = "H"c) Then
                            DOPL.SetVisibility(ContextMenuMnMaster, True)
                            DOPL.SetEnabled(ContextMenuMnMaster, DOPL.GetItemDef(DOPL.GetPlacementTarget(ContextMenu)) = Tx)
                            If (Not ButtonMaster Is Nothing) Then
                                If (Not DOPL.IsEnabled(ButtonMaster)) Then
                                    DOPL.SetEnabled(ContextMenuMnMaster, False)
                                End If
                            End If
                        Else
                            DOPL.SetVisibility(ContextMenuMnMaster, False)
                        End If

                        ' Clear follows the same check box, radio button and empty-text rule as in
                        ' the owning-control handler.
                        DOPL.SetVisibility(ContextMenuMnClear, True)
                        If (TypeOf (DOPL.GetPlacementTarget(ContextMenu)) Is CheckBox) Then
                            DOPL.SetEnabled(ContextMenuMnClear, False)
                        ElseIf (TypeOf (DOPL.GetPlacementTarget(ContextMenu)) Is RadioButton) Then
                            DOPL.SetEnabled(ContextMenuMnClear, False)
                        Else
                            DOPL.SetEnabled(ContextMenuMnClear, (Not (DOPL.GetText(DOPL.GetFormControlData(DOPL.GetPlacementTarget(ContextMenu)))).Length = 0))
                        End If

                        DOPL.SetVisibility(ContextMenuMnClose, True)
                        ' Close needs the target to be Tx, not a check box or radio button, to
                        ' have non-empty text, and GroupIndexOf(Tx) above 0; for example, text "A"
                        ' with a group index of 0 leaves it disabled.
                        If (DOPL.GetItemDef(DOPL.GetPlacementTarget(ContextMenu)) <> Tx) Then
                            DOPL.SetEnabled(ContextMenuMnClose, False)
                        ElseIf (TypeOf (DOPL.GetPlacementTarget(ContextMenu)) Is CheckBox) Then
                            DOPL.SetEnabled(ContextMenuMnClose, False)
                        ElseIf (TypeOf (DOPL.GetPlacementTarget(ContextMenu)) Is RadioButton) Then
                            DOPL.SetEnabled(ContextMenuMnClose, False)
                        Else
                            DOPL.SetEnabled(ContextMenuMnClose, ((Not (DOPL.GetText(DOPL.GetFormControlData(DOPL.GetPlacementTarget(ContextMenu)))).Length = 0) AndAlso (GroupIndexOf(Tx) > 0)))
                        End If

                        ' Undo uses the Recover rule without the DOPL.JLN_TOPSPExists requirement,
                        ' and check boxes and radio buttons are disabled first.
                        DOPL.SetVisibility(ContextMenuMnUnDo, True)
                        If (TypeOf (DOPL.GetPlacementTarget(ContextMenu)) Is CheckBox) Then
                            DOPL.SetEnabled(ContextMenuMnUnDo, False)
                        ElseIf (TypeOf (DOPL.GetPlacementTarget(ContextMenu)) Is RadioButton) Then
                            DOPL.SetEnabled(ContextMenuMnUnDo, False)
                        Else
                            _Enable = False
                            If (TypeOf (DOPL.GetPlacementTarget(ContextMenu)) Is TextBox) AndAlso (DOPL.GetItemDef(DOPL.GetPlacementTarget(ContextMenu)) = Tx) Then
                                CondItemBase = CellBase(Px)
                                If ((CondItemBase.EditEnabled()) AndAlso (CondItemBase.EnableToPointer())) Then
                                    If (InEditOfMode_ExtEditAccess) Then
                                        _Enable = True
                                    ElseIf Not (CondItemBase.ProBit) Then
                                        _Enable = True
                                    End If
                                End If
                            End If
                            DOPL.SetEnabled(ContextMenuMnUnDo, _Enable)
                        End If

                        DOPL.SetVisibility(ContextMenuMnF4, True)
                        If (TypeOf (DOPL.GetPlacementTarget(ContextMenu)) Is CheckBox) Then
                            DOPL.SetEnabled(ContextMenuMnF4, False)
                        ElseIf (TypeOf (DOPL.GetPlacementTarget(ContextMenu)) Is RadioButton) Then
                            DOPL.SetEnabled(ContextMenuMnF4, False)
                        ElseIf (DOPL.GetText(DOPL.GetFormControlData(DOPL.GetPlacementTarget(ContextMenu))).Length <> 0) Then
                            _Enable = False
                            If (TypeOf (DOPL.GetPlacementTarget(ContextMenu)) Is TextBox) AndAlso (DOPL.GetItemDef(DOPL.GetPlacementTarget(ContextMenu)) = Tx) AndAlso (GroupIndexOf(Tx) > 0) Then
                                CondItemBase = CellBase(Px)
                                If ((CondItemBase.EditEnabled()) AndAlso (CondItemBase.EnableToPointer())) Then
                                    If (InEditOfMode_ExtEditAccess) Then
                                        _Enable = True
                                    ElseIf Not (CondItemBase.ProBit) Then
                                        _Enable = True
                                    End If
                                End If
                            End If
                            DOPL.SetEnabled(ContextMenuMnF4, _Enable)
                        Else
                            DOPL.SetEnabled(ContextMenuMnF4, False)
                        End If

                        ' Recover and CpyItm both need DOPL.JLN_TOPSPExists on top of the text
                        ' box, Tx and edit-flag conditions.
                        DOPL.SetVisibility(ContextMenuMnRecover, True)
                        _Enable = False
                        If (TypeOf (DOPL.GetPlacementTarget(ContextMenu)) Is TextBox) AndAlso (DOPL.JLN_TOPSPExists()) AndAlso (DOPL.GetItemDef(DOPL.GetPlacementTarget(ContextMenu)) = Tx) Then
                            CondItemBase = CellBase(Px)
                            If ((CondItemBase.EditEnabled()) AndAlso (CondItemBase.EnableToPointer())) Then
                                If (InEditOfMode_ExtEditAccess) Then
                                    _Enable = True
                                ElseIf Not (CondItemBase.ProBit) Then
                                    _Enable = True
                                End If
                            End If
                        End If
                        DOPL.SetEnabled(ContextMenuMnRecover, _Enable)

                        DOPL.SetVisibility(ContextMenuMnCpyItm, True)
                        _Enable = False
                        If (TypeOf (DOPL.GetPlacementTarget(ContextMenu)) Is TextBox) AndAlso (DOPL.JLN_TOPSPExists()) AndAlso (DOPL.GetItemDef(DOPL.GetPlacementTarget(ContextMenu)) = Tx) Then
                            CondItemBase = CellBase(Px)
                            If ((CondItemBase.EditEnabled()) AndAlso (CondItemBase.EnableToPointer())) Then
                                If (InEditOfMode_ExtEditAccess) Then
                                    _Enable = True
                                ElseIf Not (CondItemBase.ProBit) Then
                                    _Enable = True
                                End If
                            End If
                        End If
                        DOPL.SetEnabled(ContextMenuMnCpyItm, _Enable)

                        ' Abord and EditCancel use the same extended-access versus AccEnabled rule
                        ' as in EH_ContextMenuOpening.
                        DOPL.SetVisibility(ContextMenuMnAbord, True)
                        _Enable = False
                        If (TypeOf (DOPL.GetPlacementTarget(ContextMenu)) Is TextBox) AndAlso (DOPL.GetItemDef(DOPL.GetPlacementTarget(ContextMenu)) = Tx) Then
                            CondItemBase = CellBase(Px)
                            If (InEditOfMode_ExtEditAccess) Then
                                If ((CondItemBase.EditEnabled()) AndAlso (CondItemBase.EnableToPointer())) Then
                                    _Enable = True
                                End If
                            ElseIf ((CondItemBase.AccEnabled()) AndAlso (CondItemBase.EnableToPointer())) Then
                                _Enable = True
                            End If
                        End If
                        DOPL.SetEnabled(ContextMenuMnAbord, _Enable)

                        DOPL.SetVisibility(ContextMenuMnEditCancel, True)
                        _Enable = False
                        If (TypeOf (DOPL.GetPlacementTarget(ContextMenu)) Is TextBox) AndAlso (DOPL.GetItemDef(DOPL.GetPlacementTarget(ContextMenu)) = Tx) Then
                            CondItemBase = CellBase(Px)
                            If (InEditOfMode_ExtEditAccess) Then
                                If ((CondItemBase.EditEnabled()) AndAlso (CondItemBase.EnableToPointer())) Then
                                    _Enable = True
                                End If
                            ElseIf ((CondItemBase.AccEnabled()) AndAlso (CondItemBase.EnableToPointer())) Then
                                _Enable = True
                            End If
                        End If
                        DOPL.SetEnabled(ContextMenuMnEditCancel, _Enable)

                        ' Sp2 appears only under the extra-entry condition, while Close, F4 and
                        ' CpyItm were made visible above for every ordinary target.
                        DOPL.SetVisibility(ContextMenuSp1, True)
                        DOPL.SetVisibility(ContextMenuMnCopy, True)
                        If (isManualForOnline OrElse baseFB.isDisplayingContextMenu) Then
                            DOPL.SetVisibility(ContextMenuSp2, True)
                        End If

                    End If
                End If
            ElseIf (TypeOf (Sender) Is MenuItem) Then
                ' Commands are ignored while the form cannot be operated, even if the menu was
                ' opened earlier.
                If (Not Operable OrElse Prohibited) Then
                    RestoreProcessedCount(SaveCnt)
                    Exit Sub
                End If

                If (Sender Is ContextMenuMnHelp) Then
                    ' Most commands only call PxHelp with a fixed code per item; only Browse,
                    ' Clear, Undo, Recover and the fallback branch do more.
                    Call PxHelp(23)

                ElseIf (Sender Is ContextMenuMnBrowse) Then
                    Dim TmpItem As Integer

                    ' Browse on the current item calls PxHelp(42); on another item index within 0
                    ' to ControlsC - 1 it calls pxUIFlag with False; negative or larger indexes do
                    ' nothing.
                    TmpItem = DOPL.GetItemDef(DOPL.GetPlacementTarget(ContextMenu))

                    If (TmpItem = Tx) Then
                        Call PxHelp(42)
                    ElseIf (TmpItem >= 0) AndAlso (TmpItem < ControlsC) Then
                        pxUIFlag(TmpItem, False)
                    End If

                ElseIf (Sender Is ContextMenuMnRelInf) Then
                    Call PxHelp(37)

                ElseIf (Sender Is ContextMenuMnMaster) Then
                    Call PxHelp(28)

                ElseIf (Sender Is ContextMenuMnClear) Then
                    'A31_100207 Start Try catch設定
                    Try
                        ' A failure to clear is shown as a status message instead of reaching the
                        ' outer Catch and ThrowException.
                        DOPL.ClearTextOfBox(DOPL.GetPlacementTarget(ContextMenu))
                    Catch ex As Exception
                        DOPL.setStatusMessage(ex.ToString)
                    End Try
                    'A31_100207 End

                ElseIf (Sender Is ContextMenuMnUnDo) Then
                    'a6137_140526_sizen 変更：ContextMenuにTryを設定
                    Try
                        ' Undo clears the text and then follows the same PxHelp(5) and
                        ' SetCursor(0) steps as Abord; a clearing failure is reported but the
                        ' steps still run.
                        DOPL.ClearTextOfBox(DOPL.GetPlacementTarget(ContextMenu))
                    Catch ex As Exception
                        DOPL.setStatusMessage(ex.ToString)
                    End Try
                    Call PxHelp(5)
                    SetCursor(0)

                ElseIf (Sender Is ContextMenuMnRecover) Then
                    ' The click re-checks the text box, JLN_TOPSPExists, Tx and edit-flag
                    ' conditions, but not the ProBit or extended-access part of the enable rule,
                    ' before restoring from Picture(Tx).
                    If (TypeOf (DOPL.GetPlacementTarget(ContextMenu)) Is TextBox) AndAlso (DOPL.JLN_TOPSPExists()) AndAlso (DOPL.GetItemDef(DOPL.GetPlacementTarget(ContextMenu)) = Tx) Then
                        Dim CondItemBase As ItemBase
                        CondItemBase = CellBase(Px)
                        If ((CondItemBase.EditEnabled()) AndAlso (CondItemBase.EnableToPointer())) Then
                            CondItemBase.RestoreEditFieldByTextBox(CType(Picture(Tx), TextBox))
                        End If
                    End If

                ElseIf (Sender Is ContextMenuMnAbord) Then
                    Call PxHelp(5)
                    SetCursor(0)

                ElseIf (Sender Is ContextMenuMnEditCancel) Then
                    Call PxHelp(44)

                ElseIf (Sender Is ContextMenuMnClose) Then
                    Call PxHelp(6)

                ElseIf (Sender Is ContextMenuMnF4) Then
                    Call PxHelp(10)

                ElseIf (Sender Is ContextMenuMnCpyItm) Then
                    Call PxHelp(33)
                Else
                    ' Any other menu item lands here, with the item itself passed on as
                    ' CondMenuItem.
                    Dim CondMenuItem As MenuItem
                    CondMenuItem = CType(Sender, MenuItem)

                    ' Tx >= 0 is tested before Picture(Tx), and AndAlso short-circuits, so Picture
                    ' is never indexed with -1 here.
                    If (Not InEditOfMode_ExtEditAccess AndAlso DOPL.IsKeySelected(CondMenuItem, Key.F4, ModifierKeys.None) AndAlso (Tx >= 0) AndAlso (TypeOf Picture(Tx) Is ComboBox)) Then
                        Dim comb As ComboBox
                        comb = CType(Picture(Tx), ComboBox)
                        ' Combos that are flagged as dropdown-disabled get the grid edit behavior
                        ' copied in; other combos open their dropdown and then reset that
                        ' behavior.
                        If (IsEnabledDropDownDisabledComboControl(comb)) Then
                            DOPL.CopyGridEditBehaviorForDropDownDisabledComboControl(comb, DriverSuper.FSofDropDownDisabledComboControl)
                        Else
                            comb.IsDropDownOpen = True
                            ResetDropDownBehaviorForDropDownDisabledComboControl(comb)
                        End If

                    Else
                        ' Both products are stored before Share28_7 runs; for example, BodyV 3
                        ' with De 2 sets PxDe to 6.
                        PxDe = BodyV * De
                        PxEDe = EBodyV * De
                        Call Share28_7(CondMenuItem)

                        ' After Share28_7, the key code 109 is sent through SendKeyCode.
                        Call SendKeyCode(109)
                    End If
                End If

            End If

        Catch myException As Exception
            ThrowException(myException)
        End Try

        RestoreProcessedCount(SaveCnt)
    End Sub

    ''' <summary>
    ''' Runs when keyboard focus changes while the form displays; depending on PrpC, Pointer and
    ''' PointerBackUp, it either restores a saved position, returns focus to the current item, or
    ''' clears the position fields and moves focus to MsgBox.
    ''' </summary>
    Private Sub EH_FocusChangeDisplayMode(ByVal Sender As Object, ByVal E As KeyboardFocusChangedEventArgs)
        If (InputBlocker IsNot Nothing) Then
            Return
        End If
        If (ProhibitSystemwideInvocation) Then
            Return
        End If

        ' A change with no previously focused element is ignored; a missing E is not.
        If (Not E Is Nothing AndAlso E.OldFocus Is Nothing) Then
            Return
        End If

        ' When the hidden sub-form is the current one, the current id is saved in
        ' formBaseIdSavedOnSubFormHiding and this form's FormBaseId becomes current, before the
        ' Try block and the count increment.
        If (hidingSubFormBaseId.HasValue AndAlso hidingSubFormBaseId.Value = baseFB.CurrentFormBaseId) Then
            formBaseIdSavedOnSubFormHiding = baseFB.CurrentFormBaseId
            baseFB.CurrentFormBaseId = FormBaseId
        End If

        Dim SaveCnt As Integer
        SaveCnt = ProcessedCount
        ProcessedCount = ProcessedCount + 1

        Try
            ' The overload without arguments runs first, followed by re-enabling window operations
            ' and restoring grid font colors, before any position field is examined.
            EH_FocusChangeDisplayMode()

            DisableAllWindowsOperationsOnForm(False)

            RestoreFontColorOfSelectedGridToForeground()

            ' With PrpC at 0, only De2 is reset before focusing MsgBox; Tx, Px and PointerBackUp
            ' keep their values.
            If (PrpC = 0) Then
                De2 = -1

                DOPL.SetFocus(MsgBox, False)
            ElseIf (Pointer = 10000) Then
                Tx = -1
                CondBackupTx = -1
                Px = -1
                De2 = -1

                If (PointerBackUp >= 0) Then
                    ' AndAlso binds tighter than OrElse, so this reads as InEditMode OrElse Mode
                    ' <> 3; for example, not in edit mode with Mode 3 skips restoring, but
                    ' PointerBackUp is still reset.
                    If (InEditMode OrElse Not InEditMode AndAlso Mode <> 3) Then

                        ' A saved value of 10000 searches forward from -1 with direction 1, and
                        ' focuses MsgBox only when MoveToNextAccessibleItem returns True.
                        If (PointerBackUp = 10000) Then

                            CursorDirection = 1
                            AutoEnterFlag = False
                            If (MoveToNextAccessibleItem(-1)) Then
                                DOPL.SetFocus(MsgBox, False)
                            End If
                        Else

                            Dim CondItemBase As ItemBase
                            CondItemBase = CellBase(Item(PointerBackUp))
                            ' Items whose TypeA is 'O', 'R' or 'r' are skipped; other items
                            ' restore Pointer only when 譏 returns True for the saved index.
                            If (CondItemBase.TypeA = &H4F) Then
                                ' O
                            ElseIf (CondItemBase.TypeA = &H52) OrElse (CondItemBase.TypeA = &H72) Then
                                ' R or r
                            Else

                                If (譏(PointerBackUp)) Then
                                    Pointer = PointerBackUp
                                    譎(PointerBackUp)
                                    OnPxReleasing = False

                                    DOPL.SetFocus(MsgBox, False)

                                End If
                            End If
                        End If
                    End If
                    ' PointerBackUp is reset after any attempt, so a saved position is used at
                    ' most once.
                    PointerBackUp = -1
                Else
                    ' No saved position, so the current Mode is kept for later use.
                    SaveEDeFOnPxChanging = Mode
                End If
            Else
                De2 = -1
                ' When Tx is set, an item that is not of type O, R or r and for which 譏 returns
                ' True keeps its position, and the handler exits without clearing anything.
                If (Tx >= 0) Then
                    Dim CondItemBase As ItemBase
                    CondItemBase = CellBase(Item(Tx))

                    If (CondItemBase.TypeA = &H4F) Then

                    ElseIf (CondItemBase.TypeA = &H52) OrElse (CondItemBase.TypeA = &H72) Then

                    Else

                        If (譏(Tx)) Then
                            譎(Tx)

                            DOPL.SetFocus(MsgBox, False)

                            ' Early exit bypasses the restore at the end, so the count is put back
                            ' here.
                            RestoreProcessedCount(SaveCnt)
                            Exit Sub
                        End If
                    End If
                End If

                ' Reached when no item kept focus; MsgBox is focused with True and every position
                ' field is cleared to -1.
                DOPL.SetFocus(MsgBox, True)

                Tx = -1

                CondBackupTx = -1
                Px = -1
                De2 = -1
                PointerBackUp = -1
            End If

        Catch myException As Exception
            ThrowException(myException)
        End Try

        RestoreProcessedCount(SaveCnt)
    End Sub

    Private Sub EH_FocusChangeInputMode(ByVal Sender As Object, ByVal E As EventArgs)
    End Sub

    ''' <summary>
    ''' Key-down filter: records Mode, swallows keys while input is blocked or the form is disabled,
    ''' and turns shortcut keys into menu actions; other keys pass on unhandled.
    ''' </summary>
    Private Sub EH_KeyDownMode(ByVal Sender As Object, ByVal E As KeyEventArgs)
        If (InputBlocker IsNot Nothing) Then
            DOPL.SetHandled(E, True)
            Return
        End If

        If (ProhibitSystemwideInvocation) Then
            DOPL.SetHandled(E, True)
            Return
        End If

        Dim SaveCnt As Integer
        SaveCnt = ProcessedCount
        ProcessedCount = ProcessedCount + 1

        Try
            ' KeyDownMode is recorded before the enabled-form check, so it is set even when the
            ' key is swallowed.
            KeyDownMode = Mode

            If (IsShown) Then
                If (Not DOPL.IsEnabled(myForm)) Then
                    DOPL.SetHandled(E, True)
                    RestoreProcessedCount(SaveCnt)
                    Exit Sub
                End If
            End If

            Dim keyPressed As Integer
            ' Both the converted code and the resolved Key are passed to IsShortcutKey.
            keyPressed = KeyCodeConverter.Convert(E)
            Dim PressedKey As Input.Key
            PressedKey = E.Key
            ' WPF reports Key.System for keys pressed with Alt and Key.ImeProcessed for keys taken
            ' by the IME; the real key is read from SystemKey or ImeProcessedKey.
            If (E.Key = Input.Key.System) Then
                PressedKey = E.SystemKey
            ElseIf (E.Key = Input.Key.ImeProcessed) Then
                PressedKey = E.ImeProcessedKey
            End If

            If (IsShortcutKey(PressedKey, keyPressed)) Then
                ProcessMenuShortcut(E)
                DOPL.SetHandled(E, True)
            End If

        Catch myException As Exception
            ' 例外のスロー
            ThrowException(myException)
        End Try

        RestoreProcessedCount(SaveCnt)
    End Sub

    ''' <summary>
    ''' Text-input filter: while blocked, disabled, or in any mode, each character that reaches the
    ''' body is marked handled, so typed text never reaches the control; outside Mode 3 it also
    ''' calls SetCursor(1).
    ''' </summary>
    Private Sub EH_KeyPressedMode(ByVal Sender As Object, ByVal E As TextCompositionEventArgs)
        If (InputBlocker IsNot Nothing) Then
            DOPL.SetTextInputHandled(E, True)
            Return
        End If

        ' Unlike the InputBlocker and disabled-form cases, this early return does not mark the
        ' input handled.
        If (ProhibitSystemwideInvocation) Then
            Return
        End If

        Dim SaveCnt As Integer
        SaveCnt = ProcessedCount
        ProcessedCount = ProcessedCount + 1

        Try
            If (IsShown) Then
                If (Not DOPL.IsEnabled(myForm)) Then
                    DOPL.SetTextInputHandled(E, True)
                    RestoreProcessedCount(SaveCnt)
                    Exit Sub
                End If
            End If

            If (Mode = 3) Then
                DOPL.SetTextInputHandled(E, True)

            Else

                ' 意味のないキーを無効にするための処理
                DOPL.SetTextInputHandled(E, True)
                SetCursor(1)
            End If

        Catch myException As Exception
            ThrowException(myException)
        End Try

        RestoreProcessedCount(SaveCnt)
    End Sub

    ''' <summary>
    ''' Turns a check box change into a value of "1", "0" or empty for its item, applies it through
    ''' INEDITMODEWithV, scrolls the grid if needed, and then advances focus through the auto-enter
    ''' rules.
    ''' </summary>
    Private Sub EH_CheckStateChanged(ByVal Sender As Object, ByVal E As EventArgs)

        If (ProhibitSystemwideInvocation) Then
            Exit Sub
        End If

        Dim SaveCnt As Integer
        SaveCnt = ProcessedCount
        ProcessedCount = ProcessedCount + 1

        Try
            ' A sender that is not a check box raises WorkFrameException, which the Catch below
            ' hands to ThrowException.
            If (Not (TypeOf (Sender) Is CheckBox)) Then
                Throw New WorkFrameException("88795,EH_CheckStateChanged")
            End If
            Dim CondCheckBox As CheckBox
            CondCheckBox = CType(Sender, CheckBox)

            Dim TmpItem As Integer
            ' The item mapping and CellBase are fetched, and CursorSet is cleared, before the
            ' enabled-form check, so they happen even when the handler exits early.
            TmpItem = DOPL.GetItemDef(CondCheckBox)
            CursorSet = False
            Dim TmpToItem As Integer
            TmpToItem = Item(TmpItem)

            Dim TmpToBase As ItemBase
            TmpToBase = CellBase(TmpToItem)

            If (IsShown) Then
                If (Not DOPL.IsEnabled(myForm)) Then
                    RestoreProcessedCount(SaveCnt)
                    Exit Sub

                End If
            End If

            ' When _OnLostFocus_CheckCorresSymbol is True, the change is not applied and only
            ' CursorSet has been reset.
            If Not (_OnLostFocus_CheckCorresSymbol) Then

                ' Raised before the operable check, so it stays True even when the handler exits;
                ' EH_Click clears it.
                ButtonClick = True

                If (Not Operable OrElse Prohibited) Then
                    RestoreProcessedCount(SaveCnt)
                    Exit Sub
                End If

                Dim nGri As Integer

                ' The checks treat BodyTx, EBodyTx, TailTx and ControlsC as ascending bounds;
                ' indexes before BodyTx and from TailTx up get no row, while negative or too-large
                ' ones throw.
                If (TmpItem < 0) Then
                    Throw New WorkFrameException("88787,EH_CheckStateChanged")
                ElseIf (TmpItem < BodyTx) Then
                    nGri = -1
                ElseIf (TmpItem < EBodyTx) Then
                    ' Row = offset in the body divided by BodyN, plus TopDe; for example, BodyTx
                    ' 10, BodyN 4, TopDe 5 and item 19 give 9 \ 4 + 5 = 7, and with LastDe at 7 or
                    ' less VerticalScrollingDe(8) is called.
                    nGri = (TmpItem - BodyTx) \ BodyN + TopDe
                    If (NeedsScrollOnCheck) Then
                        If (nGri >= LastDe) Then
                            VerticalScrollingDe(nGri + 1)

                        End If
                    End If
                ElseIf (TmpItem < TailTx) Then
                    ' Same rule for the second body block with EBodyN and TopEDe; a row at or past
                    ' LastEDe scrolls with VerticalScrollingDeE(row + 1).
                    nGri = (TmpItem - EBodyTx) \ EBodyN + TopEDe
                    If (NeedsScrollOnCheck) Then
                        If (nGri >= LastEDe) Then
                            VerticalScrollingDeE(nGri + 1)

                        End If
                    End If
                ElseIf (TmpItem < ControlsC) Then
                    nGri = -1
                Else
                    Throw New WorkFrameException("88793,EH_CheckStateChanged")
                End If

                Dim TmpStr As String
                ' A third state that is neither True nor False fails both comparisons and becomes
                ' an empty string.
                If (DOPL.GetIsChecked(CondCheckBox) = True) Then
                    TmpStr = "1"
                ElseIf (DOPL.GetIsChecked(CondCheckBox) = False) Then
                    TmpStr = "0"
                Else
                    TmpStr = String.Empty
                End If

                ' The previous value is reset before the new one is assigned.
                TmpToBase.ResetTpStr()
                TmpToBase.TpStr = TmpStr

                ' These fields are set before INEDITMODEWithV so that call sees direction 1, no
                ' auto-enter and operation kind 9.
                CursorDirection = 1
                AutoEnterFlag = False
                OperationKind = 9
                Dim TmpValue As Object
                TmpValue = TmpToBase.PointerToVariant()

                ' The item's value, taken from PointerToVariant, is applied with False as the last
                ' argument.
                INEDITMODEWithV(TmpToItem, TmpValue, False)

                ' Nothing advances unless CheckCode is 0 after the call; with bit 0 of AutoEnter
                ' set, focus moves on. For example, AutoEnter 3 moves, while AutoEnter 2 falls to
                ' the Flag30 choice below.
                If (CheckCode = 0) AndAlso ((TmpToBase.AutoEnter And &H1) = &H1) Then
                    Call MoveToNextAccessibleItem(TmpItem)

                ElseIf (CheckCode = 0) Then
                    ' Flag30 chooses between the form-level DoAutoEnterAtIndex and the item's own
                    ' AutoEnter1.
                    If (Flag30) Then
                        DoAutoEnterAtIndex(TmpItem)
                    Else
                        TmpToBase.AutoEnter1(TmpItem)
                    End If

                End If

            End If

        Catch myException As Exception
            ThrowException(myException)
        End Try

        ' Restored whether the body finished or its exception went through ThrowException without
        ' escaping the handler.
        RestoreProcessedCount(SaveCnt)
    End Sub

#End Region
End Class
