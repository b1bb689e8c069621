Imports System.ComponentModel
Imports LansaTix.Controls

Partial Public MustInherit Class FormPlatform
    Inherits DriverLocalOrOp

    Private mnuHelp As System.Windows.Forms.MenuItem
    Private mnuSList As System.Windows.Forms.MenuItem
    Private mnuRelInf As System.Windows.Forms.MenuItem
    Private mnuMaster As System.Windows.Forms.MenuItem
    Private mnuCopy As System.Windows.Forms.MenuItem
    Private mnuCut As System.Windows.Forms.MenuItem
    Private mnuPaste As System.Windows.Forms.MenuItem
    Private mnuDelete As System.Windows.Forms.MenuItem
    Private mnuCommand44 As System.Windows.Forms.MenuItem
    Private mnuSeparator1 As System.Windows.Forms.MenuItem
    Private mnuSeparator2 As System.Windows.Forms.MenuItem
    Private mnuSepExt As System.Windows.Forms.MenuItem
    Private mnuCommand6 As System.Windows.Forms.MenuItem
    Private mnuCommand10 As System.Windows.Forms.MenuItem
    Private mnuCommand33 As System.Windows.Forms.MenuItem
    Private BlankF6Enable As Boolean
    Private ControlArrayReady As Boolean 'ControlsA exists (set once ControlSetup may store into it)
    Friend AllowEmptyText As Boolean 'AdjustCursorPosition keeps any position on an empty text
    Private ItemHelpS As String
    Private SListS As String
    Private RelInfS As String
    Private MasterS As String
    Private ItemCopyS As String
    Private ItemCutS As String
    Private ItemPasteS As String
    Private ItemClearS As String
    Private ItemUndoS As String
    Private SeparatorS As String
    Private EscS As String
    Private ItemCopy1S As String
    Private ItemCut1S As String
    Private ItemPaste1S As String
    Private ItemCopy1Used As Boolean
    Friend SingleInstanceMode As Boolean
    Friend SingleInstanceReleased As Boolean
    Friend DisposePending As Boolean
    Private DisabledList As DOPL.ListWrapper
    Private ExcludedControls As DOPL.ListWrapper
    Private ExcludedMenuItems As DOPL.ListWrapper
    Private ExcludedToolStripItems As DOPL.ListWrapper
    ''' <summary>
    ''' This is the item position saved by DisableObjectsInForm for focus restore.
    ''' </summary>
    Private SavedPx As Integer

    ''' <summary>
    ''' Sets the captions of popup menu items that are shown if the right mouse button is clicked on a control.
    ''' </summary>
    ''' <param name="ItemHelp">The caption of the menu item [Help].  If null or zero length string is given, the current property is not changed.</param>
    ''' <param name="SList">The caption of the menu item [Display items list].  If null or zero length string is given, the current property is not changed.</param>
    ''' <param name="RelInf">The caption of the menu item [More recent transaction inquiry list].  If null or zero length string is given, the current property is not changed.</param>
    ''' <param name="Master">The caption of the menu item [Call up master maintenance].  If null or zero length string is given, the current property is not changed.</param>
    ''' <param name="ItemCopy">The caption of the menu item [Copy].  If null or zero length string is given, the current property is not changed.</param>
    ''' <param name="ItemCut">The caption of the menu item [Cut].  If null or zero length string is given, the current property is not changed.</param>
    ''' <param name="ItemPaste">The caption of the menu item [Paste].  If null or zero length string is given, the current property is not changed.</param>
    ''' <param name="ItemClear">The caption of the menu item [Clear].  If null or zero length string is given, the current property is not changed.</param>
    ''' <param name="ItemUndo">The caption of the menu item [Undo].  If null or zero length string is given, the current property is not changed.</param>
    ''' <param name="Esc">The caption of the menu item representing the separator and [Cancel].  If null or zero length string is given, the current property is not changed.</param>
    Public Sub SetContextMenuCaption(ByVal ItemHelp As String, ByVal SList As String, ByVal RelInf As String, ByVal Master As String, _
     ByVal ItemCopy As String, ByVal ItemCut As String, ByVal ItemPaste As String, ByVal ItemClear As String, ByVal ItemUndo As String, ByVal Esc As String)

        ' Set on every call, whatever captions are passed.
        BlankF6Enable = True
        If Not ItemHelp Is Nothing AndAlso ItemHelp.Length > 0 Then
            ItemHelpS = ItemHelp
        End If
        If Not SList Is Nothing AndAlso SList.Length > 0 Then
            SListS = SList
        End If
        If Not RelInf Is Nothing AndAlso RelInf.Length > 0 Then
            RelInfS = RelInf
        End If
        If Not Master Is Nothing AndAlso Master.Length > 0 Then
            MasterS = Master
        End If
        If Not ItemCopy Is Nothing AndAlso ItemCopy.Length > 0 Then
            ItemCopyS = ItemCopy
        End If
        If Not ItemCut Is Nothing AndAlso ItemCut.Length > 0 Then
            ItemCutS = ItemCut
        End If
        If Not ItemPaste Is Nothing AndAlso ItemPaste.Length > 0 Then
            ItemPasteS = ItemPaste
        End If
        If Not ItemClear Is Nothing AndAlso ItemClear.Length > 0 Then
            ItemClearS = ItemClear
        End If
        If Not ItemUndo Is Nothing AndAlso ItemUndo.Length > 0 Then
            ItemUndoS = ItemUndo
        End If
        If Not Esc Is Nothing AndAlso Esc.Length > 0 Then
            EscS = Esc
        End If
        ' New MenuItem objects are built on every call from the stored captions, which keep
        ' the last non-empty value given. Handlers attached to earlier instances are not
        ' carried over.
        mnuCopy = New MenuItem(ItemCopyS)
        mnuCut = New MenuItem(ItemCutS)
        mnuPaste = New MenuItem(ItemPasteS)
        mnuDelete = New MenuItem(ItemClearS)
        mnuCommand44 = New MenuItem(ItemUndoS)
        mnuHelp = New MenuItem(ItemHelpS)
        mnuSList = New MenuItem(SListS)
        mnuRelInf = New MenuItem(RelInfS)
        mnuMaster = New MenuItem(MasterS)
        mnuSeparator1 = New MenuItem(SeparatorS)
        mnuSeparator2 = New MenuItem(EscS)
        mnuSepExt = New MenuItem(SeparatorS)
        mnuCommand6 = New MenuItem(ItemCopy1S)
        mnuCommand10 = New MenuItem(ItemCut1S)
        mnuCommand33 = New MenuItem(ItemPaste1S)
        ' The menu is rebuilt from scratch. Only items whose caption argument is non-empty in
        ' this call are added again; a caption kept from an earlier call alone does not bring
        ' its item back.
        ctxMenu.MenuItems.Clear()
        If Not ItemHelp Is Nothing AndAlso ItemHelp.Length > 0 Then
            DOPL.AddDynamicMenuItemTo(ctxMenu, mnuHelp)
            AddHandler mnuHelp.Click, AddressOf ContextMenuClick
        End If
        If Not SList Is Nothing AndAlso SList.Length > 0 Then
            DOPL.AddDynamicMenuItemTo(ctxMenu, mnuSList)
            AddHandler mnuSList.Click, AddressOf ContextMenuClick
        End If
        If Not RelInf Is Nothing AndAlso RelInf.Length > 0 Then
            DOPL.AddDynamicMenuItemTo(ctxMenu, mnuRelInf)
            AddHandler mnuRelInf.Click, AddressOf ContextMenuClick
        End If
        If Not Master Is Nothing AndAlso Master.Length > 0 Then
            DOPL.AddDynamicMenuItemTo(ctxMenu, mnuMaster)
            AddHandler mnuMaster.Click, AddressOf ContextMenuClick
        End If
        If Not ItemCopy Is Nothing AndAlso ItemCopy.Length > 0 Then
            DOPL.AddDynamicMenuItemTo(ctxMenu, mnuCopy)
            AddHandler mnuCopy.Click, AddressOf ContextMenuClick
        End If
        If Not ItemCut Is Nothing AndAlso ItemCut.Length > 0 Then
            DOPL.AddDynamicMenuItemTo(ctxMenu, mnuCut)
            AddHandler mnuCut.Click, AddressOf ContextMenuClick
        End If
        If Not ItemPaste Is Nothing AndAlso ItemPaste.Length > 0 Then
            DOPL.AddDynamicMenuItemTo(ctxMenu, mnuPaste)
            AddHandler mnuPaste.Click, AddressOf ContextMenuClick
        End If
        If Not ItemClear Is Nothing AndAlso ItemClear.Length > 0 Then
            DOPL.AddDynamicMenuItemTo(ctxMenu, mnuDelete)
            AddHandler mnuDelete.Click, AddressOf ContextMenuClick
        End If
        If Not ItemUndo Is Nothing AndAlso ItemUndo.Length > 0 Then
            DOPL.AddDynamicMenuItemTo(ctxMenu, mnuCommand44)
            AddHandler mnuCommand44.Click, AddressOf ContextMenuClick
        End If
        If Not Esc Is Nothing AndAlso Esc.Length > 0 Then
            ' The separator and the cancel item are added as a pair, and only when Esc is
            ' given. No Click handler is attached to the cancel item here.
            DOPL.AddDynamicMenuItemTo(ctxMenu, mnuSeparator1)
            DOPL.AddDynamicMenuItemTo(ctxMenu, mnuSeparator2)
        End If
    End Sub

    ''' <param name="ItemHelp">The caption of the menu item [Help].  If null or zero length string is given, the current property is not changed.</param>
    ''' <param name="SList">The caption of the menu item [Display items list].  If null or zero length string is given, the current property is not changed.</param>
    ''' <param name="RelInf">The caption of the menu item [More recent transaction inquiry list].  If null or zero length string is given, the current property is not changed.</param>
    ''' <param name="Master">The caption of the menu item [Call up master maintenance].  If null or zero length string is given, the current property is not changed.</param>
    ''' <param name="ItemCopy">The caption of the menu item [Copy].  If null or zero length string is given, the current property is not changed.</param>
    ''' <param name="ItemCut">The caption of the menu item [Cut].  If null or zero length string is given, the current property is not changed.</param>
    ''' <param name="ItemPaste">The caption of the menu item [Paste].  If null or zero length string is given, the current property is not changed.</param>
    ''' <param name="ItemClear">The caption of the menu item [Clear].  If null or zero length string is given, the current property is not changed.</param>
    ''' <param name="ItemUndo">The caption of the menu item [Undo].  If null or zero length string is given, the current property is not changed.</param>
    ''' <param name="Esc">The caption of the menu item representing the separator and [Cancel].  If null or zero length string is given, the current property is not changed.</param>
    ''' <param name="Copy">The caption of the menu item for text string [Copy].  If null or zero length string is given, the current property is not changed.</param>
    ''' <param name="Cut">The caption of the menu item for text string [Cut].  If null or zero length string is given, the current property is not changed.</param>
    ''' <param name="Paste">The caption of the menu item for text string [Paste].  If null or zero length string is given, the current property is not changed.</param>
    Public Sub SetContextMenuCaption(ByVal ItemHelp As String, ByVal SList As String, ByVal RelInf As String, ByVal Master As String, _
     ByVal ItemCopy As String, ByVal ItemCut As String, ByVal ItemPaste As String, ByVal ItemClear As String, ByVal ItemUndo As String, ByVal Esc As String, _
     ByVal Copy As String, ByVal Cut As String, ByVal Paste As String)

        ' Unless NewProc is set, SetContextMenuExtension must have been called on baseFB
        ' first; otherwise this throws WorkFrameException.
        If Not bExtMenu Then
            If Not baseFB.bExtMenu Then
                Throw New WorkFrameException("｢このメソッド呼出しの前にメソッド SetContextMenuExtension を呼び出すことが必要です (SetContextMenuCaption)｣")
            End If
        End If
        ' The text-string captions are stored before the call below, so MenuItemCopy1,
        ' MenuItemCut1 and MenuItemPaste1 are rebuilt with the new captions.
        If Not Copy Is Nothing AndAlso Copy.Length > 0 Then
            ItemCopy1S = Copy
        End If
        If Not Cut Is Nothing AndAlso Cut.Length > 0 Then
            ItemCut1S = Cut
        End If
        If Not Paste Is Nothing AndAlso Paste.Length > 0 Then
            ItemPaste1S = Paste
        End If
        ' The call below replaces the Copy1, Cut1 and Paste1 instances. The handlers attached
        ' after it go to the new objects.
        SetContextMenuCaption(ItemHelp, SList, RelInf, Master, ItemCopy, ItemCut, ItemPaste, ItemClear, ItemUndo, Esc)

        ' The Clear inside the call above removed the second separator and the text
        ' Copy/Cut/Paste items, so they are appended again on every call.
        ItemCopy1Used = False
        If Not ItemCopy1Used Then
            ItemCopy1Used = True
            DOPL.AddDynamicMenuItemTo(ctxMenu, mnuSepExt)
            If Not Copy Is Nothing AndAlso Copy.Length > 0 Then
                DOPL.AddDynamicMenuItemTo(ctxMenu, mnuCommand6)
                AddHandler mnuCommand6.Click, AddressOf ContextMenuClick
            End If
            If Not Cut Is Nothing AndAlso Cut.Length > 0 Then
                DOPL.AddDynamicMenuItemTo(ctxMenu, mnuCommand10)
                AddHandler mnuCommand10.Click, AddressOf ContextMenuClick
            End If
            If Not Paste Is Nothing AndAlso Paste.Length > 0 Then
                DOPL.AddDynamicMenuItemTo(ctxMenu, mnuCommand33)
                AddHandler mnuCommand33.Click, AddressOf ContextMenuClick
            End If
        End If

    End Sub

    ''' <summary>
    ''' Setup undo FormContextMenu
    ''' </summary>
    Protected Sub nq()
        ' Every item is added with its current caption, and no Click handlers are attached
        ' here.
        ctxMenu = New ContextMenu

        mnuHelp = New MenuItem(ItemHelpS)
        mnuSList = New MenuItem(SListS)
        mnuRelInf = New MenuItem(RelInfS)
        mnuMaster = New MenuItem(MasterS)
        mnuCopy = New MenuItem(ItemCopyS)
        mnuCut = New MenuItem(ItemCutS)
        mnuPaste = New MenuItem(ItemPasteS)
        mnuDelete = New MenuItem(ItemClearS)
        mnuCommand44 = New MenuItem(ItemUndoS)
        mnuSeparator1 = New MenuItem(SeparatorS)
        mnuSeparator2 = New MenuItem(EscS)
        mnuSepExt = New MenuItem(SeparatorS)
        mnuCommand6 = New MenuItem(ItemCopy1S)
        mnuCommand10 = New MenuItem(ItemCut1S)
        mnuCommand33 = New MenuItem(ItemPaste1S)
        DOPL.AddDynamicMenuItemTo(ctxMenu, mnuHelp)
        DOPL.AddDynamicMenuItemTo(ctxMenu, mnuSList)
        DOPL.AddDynamicMenuItemTo(ctxMenu, mnuRelInf)
        DOPL.AddDynamicMenuItemTo(ctxMenu, mnuMaster)
        DOPL.AddDynamicMenuItemTo(ctxMenu, mnuCopy)
        DOPL.AddDynamicMenuItemTo(ctxMenu, mnuCut)
        DOPL.AddDynamicMenuItemTo(ctxMenu, mnuPaste)
        DOPL.AddDynamicMenuItemTo(ctxMenu, mnuDelete)
        DOPL.AddDynamicMenuItemTo(ctxMenu, mnuCommand44)
        DOPL.AddDynamicMenuItemTo(ctxMenu, mnuSeparator1)
        DOPL.AddDynamicMenuItemTo(ctxMenu, mnuSeparator2)


        ' The text-string Copy/Cut/Paste items appear only under NewProc or after
        ' SetContextMenuExtension, guarded once by ItemCopy1Used.
        If bExtMenu OrElse baseFB.bExtMenu Then
            If Not ItemCopy1Used Then
                ItemCopy1Used = True
                DOPL.AddDynamicMenuItemTo(ctxMenu, mnuSepExt)
                DOPL.AddDynamicMenuItemTo(ctxMenu, mnuCommand6)
                DOPL.AddDynamicMenuItemTo(ctxMenu, mnuCommand10)
                DOPL.AddDynamicMenuItemTo(ctxMenu, mnuCommand33)
            End If
        End If

        ' There is one slot per screen item index, from 0 to ControlsC - 1. For example,
        ' ControlsC = 12 gives slots 0 to 11, and ControlsC = 0 gives an empty array.
        ' ControlSetup stores into this array, so it must exist first.
        ControlsA = New Control(ControlsC - 1) {}
        ControlArrayReady = True
    End Sub

    Friend Overrides Sub SetFocusTo(ByVal index As Integer)

        SetCtTabStop(FocusSinkTextBox(), True)

        ' The request index and state code 10000 are set before Focus(), so they are already
        ' in place if focus events run during that call.
        PendingTx = index
        癲 = 10000

        ' A failed focus is only logged and never rethrown to the caller.
        Try

            FocusSinkTextBox().Focus()

        Catch ex As Exception

            DOPL.碪(ex.ToString)

        End Try

    End Sub

    Friend Overrides Sub 證(ByVal index As Integer)

        Try

            ' There is no range check here. A bad index or an empty slot throws, and the
            ' exception is logged and swallowed. Mono still counts the control just left for
            ' CursorRest as focused while CursorRest's Enter runs, and Focus() then does nothing.
            If ControlsA(index).Focused Then ControlsA(index).Select() Else ControlsA(index).Focus()

        Catch ex As Exception

            DOPL.碪(ex.ToString)

        End Try

    End Sub

    Friend Function 闌(ByVal index As Integer) As Control

        ' Valid indexes are 0 to ControlsC - 1. The slot can still be Nothing if ControlSetup
        ' has not run for it.
        If index >= 0 AndAlso index < ControlsC Then

            闌 = ControlsA(index)

        Else

            Throw New WorkFrameException("85390,getCt")

        End If

    End Function

    Protected Friend Function nm(ByVal index As Integer) As Control
        If index >= 0 AndAlso index < ControlsC Then

            nm = ControlsA(index)

        Else

            Throw New WorkFrameException("85392,nm")

        End If

    End Function

    Protected Friend Function GetControlB(ByVal index As Integer) As Control
        ' GetBodyIndex already throws for an out-of-range result, so no separate check is made
        ' here.
        GetControlB = ControlsA(GetBodyIndex(index))
    End Function

    Protected Friend Function GetControlB(ByVal index As Integer, ByVal row As Integer) As Control
        GetControlB = ControlsA(GetBodyIndex(index, row))
    End Function

    Protected Friend Function GetControlE(ByVal index As Integer) As Control
        GetControlE = ControlsA(GetEBodyIndex(index))
    End Function

    Protected Friend Function GetControlE(ByVal index As Integer, ByVal row As Integer) As Control
        GetControlE = ControlsA(GetEBodyIndex(index, row))
    End Function

    Protected Friend Function GetBodyIndex(ByVal index As Integer) As Integer
        Dim result As Integer

        ' When De2 is -1, index is used unchanged. Otherwise the row offset from TopDe is
        ' added. For example, BodyN = 5, De = 3, TopDe = 1 and index = 12 give 12 + 5 * 2 =
        ' 22.
        If De2 = -1 Then

            result = index

        Else

            result = index + BodyN * (De - TopDe)

        End If

        ' The result must fall within 0 to ControlsC - 1, or WorkFrameException is thrown.
        If result >= 0 AndAlso result < ControlsC Then

            GetBodyIndex = result

        Else

            Throw New WorkFrameException("85396,lg")

        End If

    End Function

    Protected Friend Function GetBodyIndex(ByVal index As Integer, ByVal row As Integer) As Integer
        Dim result As Integer

        If De2 = -1 Then

            result = index

        Else

            ' The row is given directly instead of De - TopDe. For example, index 12, row 2
            ' and BodyN 5 give 22.
            result = index + BodyN * row

        End If

        If result >= 0 AndAlso result < ControlsC Then

            GetBodyIndex = result

        Else

            Throw New WorkFrameException("85397,lg")

        End If

    End Function

    Protected Friend Function GetEBodyIndex(ByVal index As Integer) As Integer
        Dim result As Integer

        If De2 = -1 Then

            result = index

        Else

            ' Same rule as GetBodyIndex, using EBodyN and TopEDe. For example, EBodyN = 4, De
            ' = 5, TopEDe = 2 and index 30 give 42.
            result = index + EBodyN * (De - TopEDe)

        End If

        If result >= 0 AndAlso result < ControlsC Then

            GetEBodyIndex = result

        Else

            Throw New WorkFrameException("85398,lh")

        End If

    End Function

    Protected Friend Function GetEBodyIndex(ByVal index As Integer, ByVal row As Integer) As Integer
        Dim result As Integer

        If De2 = -1 Then

            result = index

        Else

            result = index + EBodyN * row

        End If

        If result >= 0 AndAlso result < ControlsC Then

            GetEBodyIndex = result

        Else

            Throw New WorkFrameException("85399,lh")

        End If

    End Function

    Friend Overrides Sub 贍(ByVal fromTx As Integer, ByVal toTx As Integer, ByVal mode As Integer)

        ' A negative bound on either side does nothing. The range fromTx to toTx is inclusive.
        If fromTx < 0 OrElse toTx < 0 Then
            Return
        End If

        Dim C As Integer
        Dim px As Integer
        Dim t As ItemBase

        For C = fromTx To toTx

            ' Indexes in the gaps from BodyEndTx up to EBodyTx and from EBodyEndTx up to
            ' TailTx are skipped.
            If C >= BodyEndTx AndAlso C < EBodyTx Then
                Continue For
            End If

            If C >= EBodyEndTx AndAlso C < TailTx Then
                Continue For
            End If

            px = 鑷(C)
            t = nb(px)

            ' Mode 1 resets and mode 2 restores the item state. Mode 3 or any other value only
            ' reapplies enabling from the current state.
            Select Case mode
                Case 1
                    t.啣()
                Case 2
                    t.啌()
                Case 3
            End Select

            ' O items (bound to Labels in ControlSetup) are never enabled or disabled here.
            If t.TypeA = Asc("O"c) Then
                Continue For
            ElseIf t.TypeA = Asc("R"c) OrElse _
              t.TypeA = Asc("r"c) Then
                ' For R and r the control itself stays disabled, and the check control follows
                ' IsEnabled.
                帛(C, False)
                廈(C, t.啗())
            ElseIf t.TypeA = Asc("K"c) Then
                廈(C, t.啗())
            Else
                ' Other items are enabled only when both enabled and input-allowed.
                帛(C, t.啗() AndAlso t.啜())
            End If
        Next

    End Sub

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Function Dispose(ByVal pm_disposing As Boolean) As FormBase

        ' A second call returns Nothing at once. Disposed is set before the release work
        ' below, so any re-entry during it also returns immediately.
        If Disposed Then
            Return Nothing
        End If

        If FormBaseId = -1 Then
            GC.Collect()
        End If

        Disposed = True

        ' The IME context is released only when one was assigned and the handle is non-zero.
        If ImeContextAssigned AndAlso hIMC <> 0 Then
            DOPL.ImmReleaseContext(江, hIMC)
        End If

        Dim frame As Boolean = False

        If 閠 = -1 OrElse FormBaseId = -1 Then

            If 嫐 AndAlso DOPL.祟(婬) = "1"c AndAlso DOPL.祓(婬, 6) = "1"c Then
                ForAi21.Create_Bright_Rectangle_X = DOPL.諢(" "c, 10)
                ForAi21.ParentHandle = ForAi21.GetParentWindowHandle()
                ForAi21.Create_Bright_Result = ForAi21.Decrypt(ForAi21.Create_Bright_Rectangle_X, ForAi21.ParentHandle, ForAi21.CodeTable)
                ForAi21.CheckResult(ForAi21.Create_Bright_Result, ForAi21.Create_Bright_Rectangle_X)
            End If

            If RunOptionLocalPiece Then
                ' On BeginError or ExitRequested, neither a close request nor CauseDispose
                ' happens.
                If 嶽 OrElse 瘟 Then
                ElseIf baseFB.SingleInstanceMode AndAlso Not baseFB.SingleInstanceReleased Then
                    ' A single-instance form that has not been released is asked to close with
                    ' code 4500 and is disposed now. Otherwise disposal is deferred through
                    ' DisposePending.
                    baseFB.謐(4500S)
                    frame = True
                Else
                    DisposePending = True
                End If
            Else
                frame = True
            End If

            If FormBaseId = -1 Then
                DOPL.DoEvents()
            End If

        ElseIf RunOptionLocalPiece Then
            ' The close message 4400 is sent before the owner is released.
            謖(4400)
            frame = True
            賤()
        Else
            frame = True
        End If

        If frame Then
            屎()
        End If

        ' Always returns Nothing.
        Dispose = Nothing

    End Function

    Private Function GetTextAlign(ByVal px As Integer) As HorizontalAlignment
        Dim t As ItemBase
        t = nb(px)

        ' AlignKind 0 is left and 1 is right. LeftAlignOverride forces left for DataKind 1
        ' even when AlignKind is 1. Any other AlignKind throws.
        If t.嚀 = 0 OrElse (孀 AndAlso t.嚆 = 1) Then
            GetTextAlign = HorizontalAlignment.Left
        ElseIf t.嚀 = 1 Then
            GetTextAlign = HorizontalAlignment.Right
        Else
            Throw New WorkFrameException("59110,getAlign")
        End If

    End Function

    Private Function GetTextAlign(ByVal px As Integer, ByVal current As ContentAlignment) As ContentAlignment
        Dim t As ItemBase
        t = nb(px)

        ' The vertical position of the current alignment is kept and only the horizontal part
        ' is replaced. Center is replaced too; for example, MiddleCenter with AlignKind 1
        ' becomes MiddleRight.
        If current = ContentAlignment.BottomLeft OrElse current = ContentAlignment.BottomRight OrElse current = ContentAlignment.BottomCenter Then

            If t.嚀 = 0 OrElse (孀 AndAlso t.嚆 = 1) Then
                GetTextAlign = ContentAlignment.BottomLeft
            ElseIf t.嚀 = 1 Then
                GetTextAlign = ContentAlignment.BottomRight
            Else
                Throw New WorkFrameException("59120,getAlign")
            End If

        ElseIf current = ContentAlignment.MiddleLeft OrElse current = ContentAlignment.MiddleRight OrElse current = ContentAlignment.MiddleCenter Then

            If t.嚀 = 0 OrElse (孀 AndAlso t.嚆 = 1) Then
                GetTextAlign = ContentAlignment.MiddleLeft
            ElseIf t.嚀 = 1 Then
                GetTextAlign = ContentAlignment.MiddleRight
            Else
                Throw New WorkFrameException("59120,getAlign")
            End If

        ElseIf current = ContentAlignment.TopLeft OrElse current = ContentAlignment.TopRight OrElse current = ContentAlignment.TopCenter Then

            If t.嚀 = 0 OrElse (孀 AndAlso t.嚆 = 1) Then
                GetTextAlign = ContentAlignment.TopLeft
            ElseIf t.嚀 = 1 Then
                GetTextAlign = ContentAlignment.TopRight
            Else
                Throw New WorkFrameException("59120,getAlign")
            End If

        Else

            Throw New WorkFrameException("59120,getAlign")

        End If
    End Function

    ''' <summary>
    ''' Preference of control.
    ''' </summary>
    ''' <param name="pm_control">Display control</param>
    ''' <param name="pm_Tx">Screen item index</param>
    ''' <param name="pm_De">The index of the first row on the screen where data is displayed</param>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub ControlSetup(ByVal pm_control As Control, ByVal pm_Tx As Integer, ByVal pm_De As Integer)

        尹("ControlSetup")
        疚("ControlSetup")

        Dim px As Integer
        Dim t As ItemBase

        px = 鑷(pm_Tx)
        t = nb(px)

        If TypeOf pm_control Is TextBoxBase Then
            Dim ipTextbase As TextBoxBase

            ' The type checks run only for pm_De = 0, so repeated rows are not checked again.
            ' A mismatch between the control type and the item's TypeA is reported through
            ' ShowDesignError, and setup continues.
            If pm_De = 0 AndAlso t.TypeA <> Asc("C"c) Then
                貳("コントロール " & DOPL.GetControlName(pm_control) & " の種類が変更されたので､ プログラムの再合成とビルドが必要です。")
            End If

            ipTextbase = CType(pm_control, TextBoxBase)
            DOPL.AssignTx(ipTextbase, pm_Tx)
            廁(ipTextbase, t.嚮())
            ' Only a plain TextBox gets alignment and casing; other TextBoxBase controls skip
            ' them.
            If TypeOf pm_control Is TextBox Then
                Dim ipTextBox As TextBox = CType(pm_control, TextBox)
                ipTextBox.TextAlign = GetTextAlign(px)
                ' CaseKind must be L, U or -. Any other value throws.
                Dim jW As Short = getRI(GetQxFromPx(px)).吽
                If jW = Asc("L"c) Then
                    廐(ipTextBox, DOPL.CasingLower)
                ElseIf jW = Asc("U"c) Then
                    廐(ipTextBox, DOPL.CasingUpper)
                ElseIf jW = Asc("-"c) Then
                    廐(ipTextBox, DOPL.CasingNormal)
                Else
                    Throw New WorkFrameException("22810,ControlSetup")
                End If
            End If
            ' pm_Tx must lie within 0 to ControlsC - 1 of the array allocated in
            ' nq.
            ControlsA(pm_Tx) = ipTextbase

        ElseIf TypeOf pm_control Is Label Then
            If pm_De = 0 AndAlso t.TypeA <> Asc("O"c) Then
                貳("コントロール " & DOPL.GetControlName(pm_control) & " の種類が変更されたので､ プログラムの再合成とビルドが必要です。")
            End If

            Dim ipLabel As Label
            ipLabel = CType(pm_control, Label)
            ipLabel.TextAlign = GetTextAlign(px, ipLabel.TextAlign)
            DOPL.AssignTx(ipLabel, pm_Tx)
            ControlsA(pm_Tx) = ipLabel

        ElseIf TypeOf pm_control Is ListBox Then
            If pm_De = 0 AndAlso t.TypeA <> Asc("L"c) Then
                貳("コントロール " & DOPL.GetControlName(pm_control) & " の種類が変更されたので､ プログラムの再合成とビルドが必要です。")
            End If

            Dim ipListBox As ListBox
            ipListBox = CType(pm_control, ListBox)
            DOPL.AssignTx(ipListBox, pm_Tx)
            ControlsA(pm_Tx) = ipListBox

        ElseIf TypeOf pm_control Is ComboBox Then
            If pm_De = 0 Then
                If 澁(CType(pm_control, ComboBox)) Then
                    If t.TypeA <> Asc("C"c) Then
                        貳("コントロール " & DOPL.GetControlName(pm_control) & " の種類またはプロパティが変更されたので､ プログラムの再合成とビルドが必要です。")
                    End If

                ElseIf 口(CType(pm_control, ComboBox)) Then
                    If t.TypeA <> Asc("I"c) Then
                        貳("コントロール " & DOPL.GetControlName(pm_control) & " の種類またはプロパティが変更されたので､ プログラムの再合成とビルドが必要です。")
                    End If

                Else
                    ' A Simple DropDownStyle is reported as unsupported but is still
                    ' registered below.
                    貳("コントロール " & DOPL.GetControlName(pm_control) & " のプロパティ DropDownStyle の値 Simple はサポートされていないものなので､ これを変更してからプログラムの再合成を行うことが必要です。")
                End If
            End If

            Dim ipCombobox As ComboBox
            ipCombobox = CType(pm_control, ComboBox)
            DOPL.AssignTx(ipCombobox, pm_Tx)
            廁(ipCombobox, t.嚮())
            ControlsA(pm_Tx) = ipCombobox

        ElseIf TypeOf pm_control Is CheckBox Then
            Dim ipCheckBox As CheckBox
            ipCheckBox = CType(pm_control, CheckBox)
            If pm_De = 0 Then
                If 効(ipCheckBox) Then
                    If t.TypeA <> Asc("K"c) Then
                        貳("コントロール " & DOPL.GetControlName(ipCheckBox) & " の種類またはプロパティが変更されたので､ プログラムの再合成とビルドが必要です。")
                    End If
                ElseIf 勾(ipCheckBox) Then
                    If t.TypeA <> Asc("K"c) Then
                        貳("コントロール " & DOPL.GetControlName(ipCheckBox) & " の種類またはプロパティが変更されたので､ プログラムの再合成とビルドが必要です。")
                    End If
                ElseIf 厚(ipCheckBox) Then
                    If t.TypeA <> Asc("K"c) Then
                        貳("コントロール " & DOPL.GetControlName(ipCheckBox) & " の種類またはプロパティが変更されたので､ プログラムの再合成とビルドが必要です。")
                    End If
                Else
                    ' A FlatStyle of System is reported as unsupported but is still registered
                    ' below.
                    貳("コントロール " & DOPL.GetControlName(ipCheckBox) & " のプロパティ FlatStyle の値 System はサポートされていないものなので､ これを変更してからプログラムの再合成を行うことが必要です。")
                End If
            End If

            DOPL.AssignTx(ipCheckBox, pm_Tx)
            廁(ipCheckBox, t.嚮())
            ControlsA(pm_Tx) = ipCheckBox

        ElseIf TypeOf pm_control Is RadioButton Then
            If pm_De = 0 AndAlso t.TypeA <> Asc("R"c) AndAlso t.TypeA <> Asc("r"c) Then
                貳("コントロール " & DOPL.GetControlName(pm_control) & " の種類が変更されたので､ プログラムの再合成とビルドが必要です。")
            End If

            Dim ipRadioButton As RadioButton
            ipRadioButton = CType(pm_control, RadioButton)
            DOPL.AssignTx(ipRadioButton, pm_Tx)
            廁(ipRadioButton, t.嚮())
            ControlsA(pm_Tx) = ipRadioButton

        Else
            ' Control types other than those handled above are rejected.
            Throw New WorkFrameException("91110,ControlSetup")

        End If

    End Sub

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub CaptionSetup(ByVal pm_Qx As Integer, ByVal pm_label As Control, ByVal pm_button As Control)
        ' Attaches the caption label and button to the item description for pm_Qx.
        Dim r As RepItem = getRI(pm_Qx)
        r.LB = pm_label
        r.CS = pm_button
    End Sub

    Friend Function AdjustCursorPosition(ByVal text As String, ByVal position As Integer) As Integer
        Dim C As Integer
        C = position
        Select Case C
            ' A zero or negative position always becomes 0.
            Case Is <= 0
                AdjustCursorPosition = 0
                Exit Function
            Case Else
                ' With AllowEmptyText and empty text, the position is returned unchanged even
                ' past the end.
                If AllowEmptyText AndAlso text.Length = 0 Then
                    AdjustCursorPosition = C
                    Exit Function
                End If
                ' For position > 0, text must not be Nothing. The position is clamped to the
                ' text length; for example, length 5 and position 9 give 5.
                If C > text.Length Then
                    C = text.Length
                End If

                ' A backslash at C + 1 moves the position one right. A comma at C then moves
                ' it one left.
                If DOPL.祓(text, C + 1) = "\"c Then
                    C = C + 1
                End If

                If DOPL.祓(text, C) = ","c Then
                    C = C - 1
                End If
                AdjustCursorPosition = C
        End Select
    End Function

    Private Sub ActivateTaskbarTab()
        Dim taskbarList As ITaskbarList = CType(New CTaskbarList, ITaskbarList)
        ' HrInit must be called before any other ITaskbarList method.
        taskbarList.HrInit()
        taskbarList.ActivateTab(myForm.Handle)
    End Sub

    Public Sub DisableObjectsInForm(ByVal pm_exclude As Object)
        DisableObjectsInForm(New Object() {pm_exclude})
    End Sub

    ''' <summary>
    ''' Not re-entrant. DisabledList being non-Nothing means a disable is in effect, and a
    ''' second call before EnableObjectsInForm throws.
    ''' </summary>
    Public Sub DisableObjectsInForm(ByVal pm_excludes As Object())

        If DisabledList IsNot Nothing Then
            Throw New WorkFrameException("｢DisableObjectsInForm が続けて呼び出されました (DisableObjectsInForm)｣")
        End If

        ' The current item position is saved so EnableObjectsInForm can put focus back on it
        ' afterwards.
        SavedPx = Px

        ExcludedControls = New DOPL.ListWrapper
        ExcludedMenuItems = New DOPL.ListWrapper
        ExcludedToolStripItems = New DOPL.ListWrapper

        ' Excludes are validated before DisabledList is created. A rejected exclude throws and
        ' leaves DisabledList Nothing, so the call can be retried.
        For Each exclude As Object In pm_excludes
            CheckExclude(exclude)
        Next

        DisabledList = New DOPL.ListWrapper

        If DOPL.GetMainMenu(myForm) IsNot Nothing Then
            DisableMenu(DOPL.GetMainMenu(myForm))
        End If

        ' Focus is moved to OptionTextBox before anything is disabled, so it does not stay on
        ' a control that is about to be disabled. OptionTextBox must already be assigned.
        CursorRest.Focus()

        DisableControls(myForm)

    End Sub

    ''' <summary>
    ''' Accepted excludes are a Button or ToolStripButton whose name starts with cm_ or cs_, a
    ''' ToolStripMenuItem whose name starts with mn_, or any MenuItem. Anything else throws.
    ''' </summary>
    Private Sub CheckExclude(ByVal pm_exclude As Object)
        ' A Button with another name throws the name exception from IsCommandName, not the
        ' type exception, because IsCommandName never returns False.
        If TypeOf pm_exclude Is Button AndAlso IsCommandName(CType(pm_exclude, Control)) Then
            ExcludedControls.Add(pm_exclude)

        ElseIf TypeOf pm_exclude Is MenuItem Then
            ExcludedMenuItems.Add(pm_exclude)

        ElseIf TypeOf pm_exclude Is ToolStripButton AndAlso IsCommandName(CType(pm_exclude, ToolStripItem)) Then
            ExcludedToolStripItems.Add(pm_exclude)

        ElseIf TypeOf pm_exclude Is ToolStripMenuItem AndAlso IsMenuName(CType(pm_exclude, ToolStripItem)) Then
            ExcludedToolStripItems.Add(pm_exclude)

        Else
            ClearExcludes()
            Throw InvalidTypeException(pm_exclude)
        End If
    End Sub

    Private Function IsCommandName(ByVal pm_exclude As Control) As Boolean
        Dim controlname As String = DOPL.GetControlName(pm_exclude)
        ' The prefix test is case-insensitive. A Nothing name also fails and is reported.
        If controlname IsNot Nothing AndAlso _
           (controlname.ToLower.StartsWith("cm_") OrElse _
            controlname.ToLower.StartsWith("cs_")) Then
            Return True
        Else
            ClearExcludes()
            Throw InvalidNameException(controlname)
        End If
    End Function

    Private Function IsCommandName(ByVal pm_exclude As ToolStripItem) As Boolean
        Dim controlname As String = pm_exclude.Name
        If controlname IsNot Nothing AndAlso _
           (controlname.ToLower.StartsWith("cm_") OrElse _
            controlname.ToLower.StartsWith("cs_")) Then
            Return True
        Else
            If controlname Is Nothing Then
                controlname = String.Empty
            End If
            ClearExcludes()
            Throw InvalidNameException(controlname)
        End If
    End Function

    Private Function IsMenuName(ByVal pm_exclude As ToolStripItem) As Boolean
        Dim controlname As String = pm_exclude.Name
        If controlname IsNot Nothing AndAlso _
           controlname.ToLower.StartsWith("mn_") Then
            Return True
        Else
            If controlname Is Nothing Then
                controlname = String.Empty
            End If
            ClearExcludes()
            Throw InvalidNameException(controlname)
        End If
    End Function

    Private Sub ClearExcludes()
        ExcludedControls = Nothing
    End Sub

    Private Function InvalidTypeException(ByVal pm_exclude As Object) As WorkFrameException
        Dim s_typename As String = pm_exclude.GetType().FullName

        Return New WorkFrameException("｢除外する指示コントロールのパラメタとして指定できない型 (" & s_typename & ") のオブジェクトです (DisableObjectsInForm)｣")
    End Function

    Private Function InvalidNameException(ByVal controlName As String) As WorkFrameException
        Return New WorkFrameException("｢除外する指示コントロールのパラメタとして使用できない名前 (" & controlName & ") のコントロールが指定されました (DisableObjectsInForm)｣")
    End Function

    ''' <summary>
    ''' Walks the control tree depth-first and disables a control only when nothing below it is
    ''' excluded. A False result propagates up, so every ancestor of an excluded button stays
    ''' enabled. In Windows Forms a disabled parent also makes its children unusable.
    ''' </summary>
    Private Function DisableControls(ByVal pm_control As Control) As Boolean
        Dim p_valid As Boolean

        For Each excluded As Object In ExcludedControls
            If excluded Is pm_control Then
                Return False
            End If
        Next

        p_valid = True

        ' For a ToolStrip the items are walked instead of Controls, since toolbar buttons are
        ' items rather than child controls. The strip itself is disabled only when none of its
        ' items is excluded.
        If IsToolStrip(pm_control) Then
            p_valid = DisableToolStrip(pm_control)
        Else
            For Each ctl As Control In pm_control.Controls
                ' "And" rather than "AndAlso" so every child is still visited and disabled
                ' after a sibling has returned False.
                p_valid = DisableControls(ctl) And p_valid
            Next
        End If

        ' OptionTextBox holds focus while the form is disabled, so it is neither recorded nor
        ' disabled. myForm itself is never disabled either.
        If pm_control Is CursorRest Then
        ElseIf p_valid AndAlso pm_control IsNot myForm Then
            ' The prior Enabled state is recorded before disabling, so controls that were
            ' already disabled stay disabled after EnableObjectsInForm.
            DisabledList.Add(New ControlEnabled(pm_control))
            DOPL.SetEnabled(pm_control, False)
        End If

        Return p_valid

    End Function


    ''' <summary>
    ''' The root Menu passed in is not a MenuItem, so it is never disabled itself and returns
    ''' False. Only its items are recorded.
    ''' </summary>
    Private Function DisableMenu(ByVal pm_control As System.Windows.Forms.Menu) As Boolean
        Dim pmi As MenuItem
        Dim p_valid As Boolean

        For Each excluded As Object In ExcludedMenuItems
            If excluded Is pm_control Then
                Return False
            End If
        Next

        p_valid = True
        If pm_control.IsParent Then
            For Each child As Menu In pm_control.MenuItems
                p_valid = DisableMenu(child) And p_valid
            Next
        End If

        If TypeOf pm_control Is MenuItem AndAlso p_valid Then
            pmi = CType(pm_control, MenuItem)
            DisabledList.Add(New ControlEnabled(pmi))
            DOPL.SetEnabled(pmi, False)
            Return True
        Else
            Return False
        End If

    End Function

    Private Function IsToolStrip(ByVal pm_control As Control) As Boolean
        Return (TypeOf pm_control Is ToolStrip)
    End Function


    Private Function DisableToolStrip(ByVal pm_control As Control) As Boolean
        Dim p_valid As Boolean

        p_valid = True
        For Each ctl As ToolStripItem In CType(pm_control, ToolStrip).Items
            p_valid = DisableToolStripItem(ctl) And p_valid
        Next

        Return p_valid

    End Function

    Private Function DisableToolStripItem(ByVal pm_control As ToolStripItem) As Boolean

        For Each excluded As Object In ExcludedToolStripItems
            If excluded Is pm_control Then
                Return False
            End If
        Next

        Dim p_valid As Boolean = True

        ' Drop-down children are visited first, so a menu with an excluded child stays
        ' enabled.
        If TypeOf pm_control Is ToolStripDropDownItem Then
            Dim dditm As ToolStripDropDownItem = CType(pm_control, ToolStripDropDownItem)

            For Each child As ToolStripItem In dditm.DropDownItems
                p_valid = DisableToolStripItem(child) And p_valid
            Next
        End If

        If p_valid Then
            DisabledList.Add(New ControlEnabled(pm_control))
            pm_control.Enabled = False
        End If

        Return p_valid

    End Function



    Public Sub EnableObjectsInForm()

        If DisabledList Is Nothing Then
            Throw New WorkFrameException("｢DisableObjectsInForm が呼び出された後でないと使えません (EnableObjectsInForm)｣")
        End If

        Dim index As Integer
        ' Entries are restored in the order they were recorded, children before their parents.
        ' DisabledList is then cleared so DisableObjectsInForm can be called again.
        For index = 0 To DisabledList.GetCount() - 1
            CType(DisabledList.GetItem(index), ControlEnabled).Apply()
        Next

        DisabledList = Nothing

        ' SavedPx of -1 or below means no item had focus when disabling began, so focus is not
        ' moved.
        If SavedPx >= 0 Then
            ControlsA(贄(SavedPx)).Focus()
        End If

    End Sub

    Partial Friend Class ControlEnabled
        Friend Target As Object
        Friend PreviousEnabled As Boolean

        ''' <summary>
        ''' Each overload captures Enabled in the form its target exposes, so Restore can put
        ''' back exactly the state seen before disabling.
        ''' </summary>
        Friend Sub New(ByVal pm_control As Control)
            Target = pm_control
            PreviousEnabled = DOPL.繿(pm_control)
        End Sub

        Friend Sub New(ByVal pm_control As ToolStripItem)
            Target = pm_control
            PreviousEnabled = pm_control.Enabled
        End Sub

        Friend Sub New(ByVal pm_control As MenuItem)
            Target = pm_control
            PreviousEnabled = pm_control.Enabled
        End Sub

    End Class

End Class
