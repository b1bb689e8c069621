' Hosts a Windows form whose behaviour is delegated to a 受注業務FormBase kept in fB. This partial
' class builds that object, gives it the form's controls and makes it the current form base of the
' shared baseFB. The constructor that takes a parent builds fB at once and registers the controls
' while fB is briefly current. The parameterless path leaves both steps to the Load event.
' FormLoadHelper loads the header, eight detail rows of six controls and two total controls,
' numbers them as items 0 to 53, and connects the buttons and menu items to fB. The ShowDialog
' overloads make fB current for the modal run and restore the caller's form base afterwards, while
' SetMenuEnabled turns a bit mask and mode numbers into menu enablement.
Option Strict Off
Option Explicit On

Imports LansaTix.WorkFrame

Partial Public Class Fr_受注業務
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Stays Nothing after the parameterless constructor until the Load handler creates it, which
    ''' is why ShowDialog and Load test it.
    ''' </summary>
    Dim fB As FormBase
    Dim parentFB As FormBase
    ''' <summary>
    ''' Makes the Load handler run the fB setup and FormLoaded at most once per instance.
    ''' </summary>
    Dim Loaded As Boolean = False

    ''' <summary>
    ''' Each Bd_ array has upper bound 7, which gives eight detail rows indexed 0 to 7, filled by
    ''' FormLoadHelper from the designer's _0 controls.
    ''' </summary>
    Friend Bd_受注金額(7) As Control
    Friend Bd_商品単価(7) As Control
    Friend Bd_受注個数(7) As Control
    Friend Bd_商品名称(7) As Control
    Friend Bd_商品コード(7) As Control
    Friend Bd_明細番号(7) As Control
    ''' <summary>
    ''' Read only at the moment fB is created, so any value must already be in place by then.
    ''' </summary>
    Friend MainArgs As String()

#Region "Form Loading Helper"
    ''' <summary>
    ''' Holds the baseFB current id and form base to restore, reused by both the constructor and
    ''' ShowDialog.
    ''' </summary>
    Dim FormBaseIdOfCaller As Integer
    Dim FormBaseOfCaller As FormBase

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Sub New(ByVal pm_parentFB As FormBase)
        ' MyClass.New runs InitializeComponent first, so the designer controls exist before fB and
        ' FormLoadHelper refer to them.
        MyClass.New()
        '
        parentFB = pm_parentFB
        ' The designer may have created no container, and fB is given one.
        If components Is Nothing Then
            components = New System.ComponentModel.Container
        End If

        fB = New 受注業務FormBase(MainArgs, parentFB, Me, components, Tx_Mode, Tx_Message, Vs_Scrl, Nothing, "2009年10月07日11時27分16秒89")

        ' For multiform feature way of process.
        FormBaseIdOfCaller = fB.baseFB.CurrentFormBaseId
        ' fB is current only while FormLoadHelper registers controls, so the registrations go to
        ' this form's base; the caller's values are put back right afterwards.
        FormBaseOfCaller = fB.baseFB.CurrentFormBase
        fB.baseFB.CurrentFormBaseId = fB.FormBaseId
        fB.baseFB.CurrentFormBase = fB

        FormLoadHelper()

        ' For multiform feature way of process.
        fB.baseFB.CurrentFormBaseId = FormBaseIdOfCaller
        fB.baseFB.CurrentFormBase = FormBaseOfCaller

    End Sub

    Public Overloads Function ShowDialog() As System.Windows.Forms.DialogResult
        '
        If Not fB Is Nothing Then
            '  通常の実装
            DirectCast(fB.baseFB.CurrentFormBase, FormLocalOrOp).MakeItemsCoherent()

            ' With no parent, the values restored after the dialog are -1 and fB itself, so after
            ' closing CurrentFormBaseId is -1 and CurrentFormBase stays fB; with a parent, they
            ' are the parent's current id and base. MakeItemsCoherent above runs on the base that
            ' was current before the switch.
            FormBaseIdOfCaller = -1
            FormBaseOfCaller = fB
            If Not parentFB Is Nothing Then
                FormBaseIdOfCaller = parentFB.baseFB.CurrentFormBaseId
            End If
            If Not parentFB Is Nothing Then
                FormBaseOfCaller = parentFB.baseFB.CurrentFormBase
            End If

            If Not fB Is Nothing Then
                fB.baseFB.CurrentFormBaseId = fB.FormBaseId
            End If
            If Not fB Is Nothing Then
                fB.baseFB.CurrentFormBase = fB
            End If

            ' The modal loop runs with fB current, and its result is returned after baseFB is
            ' restored.
            ShowDialog = MyBase.ShowDialog()

            fB.baseFB.CurrentFormBaseId = FormBaseIdOfCaller
            fB.baseFB.CurrentFormBase = FormBaseOfCaller

        Else
            ' fB is Nothing only for a form made by the parameterless constructor and not yet
            ' loaded; the Load handler then builds fB while this call is running.
            ShowDialog = MyBase.ShowDialog()
        End If
    End Function

    ''' <summary>
    ''' Same switch and restore as the parameterless overload, with owner passed on to the base
    ''' dialog.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal owner As System.Windows.Forms.IWin32Window) As System.Windows.Forms.DialogResult
        '
        If Not fB Is Nothing Then

            '  通常の実装
            DirectCast(fB.baseFB.CurrentFormBase, FormLocalOrOp).MakeItemsCoherent()
            '
            FormBaseIdOfCaller = -1
            FormBaseOfCaller = fB
            If Not parentFB Is Nothing Then
                FormBaseIdOfCaller = parentFB.baseFB.CurrentFormBaseId
            End If
            If Not parentFB Is Nothing Then
                FormBaseOfCaller = parentFB.baseFB.CurrentFormBase
            End If

            If Not fB Is Nothing Then
                fB.baseFB.CurrentFormBaseId = fB.FormBaseId
            End If
            If Not fB Is Nothing Then
                fB.baseFB.CurrentFormBase = fB
            End If
            ShowDialog = MyBase.ShowDialog(owner)

            fB.baseFB.CurrentFormBaseId = FormBaseIdOfCaller
            fB.baseFB.CurrentFormBase = FormBaseOfCaller

        Else
            ShowDialog = MyBase.ShowDialog(owner)
        End If
    End Function

    Private Sub Fr_受注業務_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        If Loaded Then Exit Sub
        Loaded = True
        ' デザイナに阻害されないように、Designerと切り離して書く。
        If components Is Nothing Then
            components = New System.ComponentModel.Container
        End If

        ' Only the parameterless constructor leaves fB Nothing, and here FormLoadHelper runs
        ' without switching the current form base of baseFB.
        If fB Is Nothing Then
            fB = New 受注業務FormBase(MainArgs, parentFB, Me, components, Tx_Mode, Tx_Message, Vs_Scrl, Nothing, "2009年10月07日11時27分16秒89")
            '
            FormLoadHelper()
        End If

        ' ここで、Formを操作可能な状態にする。
        ' この前に操作をするとエラー終了する場合があるので注意すること
        '
        DirectCast(fB, 受注業務FormBase).FormLoaded()

    End Sub

    ''' <summary>
    ''' The order matters: every control is loaded first, then numbered, then captions and handlers
    ''' are connected, and SetupTwoPiece runs last.
    ''' </summary>
    Private Sub FormLoadHelper()
        ' メインキーの定義 
        Dim ctl As Control = Nothing
        ctl = fB.ControlLoad(Me, Hd_受注コード, 0)
        ctl = fB.ControlLoad(Me, Hd_受注日付, 0)
        ctl = fB.ControlLoad(Me, Hd_発注元コード, 0)
        ctl = fB.ControlLoad(Me, Hd_発注元名称, 0)
        Dim R_ctl_min As Integer = 0
        For R_ctl_min = 0 To 7
            ' The Bd_ arrays have to be filled here before the ControlSetup loop reads them back.
            Bd_受注金額(R_ctl_min) = fB.ControlLoad(Me, Bd_受注金額_0, R_ctl_min)
            Bd_商品単価(R_ctl_min) = fB.ControlLoad(Me, Bd_商品単価_0, R_ctl_min)
            Bd_受注個数(R_ctl_min) = fB.ControlLoad(Me, Bd_受注個数_0, R_ctl_min)
            Bd_商品名称(R_ctl_min) = fB.ControlLoad(Me, Bd_商品名称_0, R_ctl_min)
            Bd_商品コード(R_ctl_min) = fB.ControlLoad(Me, Bd_商品コード_0, R_ctl_min)
            Bd_明細番号(R_ctl_min) = fB.ControlLoad(Me, Bd_明細番号_0, R_ctl_min)
        Next
        ctl = fB.ControlLoad(Me, Tl_注釈, 0)
        ctl = fB.ControlLoad(Me, Tl_受注合計金額, 0)

        'ユーザ項目の定義
        Dim UserItemMin As Integer
        fB.ControlSetup(Hd_受注コード, 0, 0)
        fB.ControlSetup(Hd_受注日付, 1, 0)
        fB.ControlSetup(Hd_発注元コード, 2, 0)
        fB.ControlSetup(Hd_発注元名称, 3, 0)
        For R_ctl_min = 0 To 7
            ' After the four header items, each row takes six consecutive item numbers, 4+6r to
            ' 9+6r. For example, row 2 gets 16 to 21 and row 7 ends at 51, which leaves 52 and 53
            ' for the totals. The setup order inside a row differs from the load order above.
            UserItemMin = 6 * R_ctl_min
            fB.ControlSetup(Bd_明細番号(R_ctl_min), 4 + UserItemMin, R_ctl_min)
            fB.ControlSetup(Bd_商品コード(R_ctl_min), 5 + UserItemMin, R_ctl_min)
            fB.ControlSetup(Bd_商品名称(R_ctl_min), 6 + UserItemMin, R_ctl_min)
            fB.ControlSetup(Bd_受注個数(R_ctl_min), 7 + UserItemMin, R_ctl_min)
            fB.ControlSetup(Bd_商品単価(R_ctl_min), 8 + UserItemMin, R_ctl_min)
            fB.ControlSetup(Bd_受注金額(R_ctl_min), 9 + UserItemMin, R_ctl_min)
        Next
        fB.ControlSetup(Tl_注釈, 52, 0)
        fB.ControlSetup(Tl_受注合計金額, 53, 0)
        ' 5 is the item number given to Bd_商品コード(0) in the loop above, which ties Cs_商品コード to that
        ' column.
        fB.CaptionSetup(5, Nothing, Cs_商品コード)

        fB.ConnectToTsButtonEH(Cm_AppendC)
        fB.ConnectToTsButtonEH(Cm_Cancel)
        fB.ConnectToTsButtonEH(Cm_ClearDe)
        fB.ConnectToTsButtonEH(Cm_DeleteCm)
        fB.ConnectToTsButtonEH(Cm_DeleteDe)
        fB.ConnectToTsButtonEH(Cm_Execute)
        fB.ConnectToTsButtonEH(Cm_First)
        fB.ConnectToTsButtonEH(Cm_Indicate)
        fB.ConnectToTsButtonEH(Cm_InsertDe)
        fB.ConnectToTsButtonEH(Cm_Last)
        fB.ConnectToTsButtonEH(Cm_NextCm)
        fB.ConnectToTsButtonEH(Cm_Prev)
        fB.ConnectToTsButtonEH(Cm_SelectCm)
        fB.ConnectToTsButtonEH(Cm_UndoDe)
        fB.ConnectToTsButtonEH(Cm_UpdateC)

        fB.ConnectToButtonEH(Cs_受注日付)
        fB.ConnectToButtonEH(Cs_商品コード)
        fB.ConnectToButtonEH(Cs_発注元コード)
        ' Each menu item is registered with its own name minus the Mn_ prefix.
        fB.ConnectToTsMenuEH(Mn_AppendC, "AppendC")
        fB.ConnectToTsMenuEH(Mn_Cancel, "Cancel")
        fB.ConnectToTsMenuEH(Mn_ClearDe, "ClearDe")
        fB.ConnectToTsMenuEH(Mn_ClearItm, "ClearItm")
        fB.ConnectToTsMenuEH(Mn_DeleteCm, "DeleteCm")
        fB.ConnectToTsMenuEH(Mn_DeleteDe, "DeleteDe")
        fB.ConnectToTsMenuEH(Mn_EndCm, "EndCm")
        fB.ConnectToTsMenuEH(Mn_Execute, "Execute")
        fB.ConnectToTsMenuEH(Mn_First, "First")
        fB.ConnectToTsMenuEH(Mn_Hardcopy, "Hardcopy")
        fB.ConnectToTsMenuEH(Mn_Indicate, "Indicate")
        fB.ConnectToTsMenuEH(Mn_InsertDe, "InsertDe")
        fB.ConnectToTsMenuEH(Mn_ItemCopy, "ItemCopy")
        fB.ConnectToTsMenuEH(Mn_ItemCut, "ItemCut")
        fB.ConnectToTsMenuEH(Mn_ItemPaste, "ItemPaste")
        fB.ConnectToTsMenuEH(Mn_Last, "Last")
        fB.ConnectToTsMenuEH(Mn_MenuTitle0, "MenuTitle0")
        fB.ConnectToTsMenuEH(Mn_MenuTitle1, "MenuTitle1")
        fB.ConnectToTsMenuEH(Mn_MenuTitle2, "MenuTitle2")
        fB.ConnectToTsMenuEH(Mn_MenuTitle3, "MenuTitle3")
        fB.ConnectToTsMenuEH(Mn_MenuTitle4, "MenuTitle4")
        fB.ConnectToTsMenuEH(Mn_NextCm, "NextCm")
        fB.ConnectToTsMenuEH(Mn_Prev, "Prev")
        fB.ConnectToTsMenuEH(Mn_SelectCm, "SelectCm")
        fB.ConnectToTsMenuEH(Mn_SList, "SList")
        fB.ConnectToTsMenuEH(Mn_UndoDe, "UndoDe")
        fB.ConnectToTsMenuEH(Mn_UndoItem, "UndoItem")
        fB.ConnectToTsMenuEH(Mn_UpdateC, "UpdateC")
        fB.ConnectToTsMenuEH(Mn_WinHelp, "WinHelp")

        DirectCast(fB, 受注業務FormBase).SetupTwoPiece("2009年10月07日11時27分16秒89")

    End Sub

#End Region

#Region "Driver Access"
    ''' <summary>
    ''' Returns Nothing until fB exists on the parameterless path.
    ''' </summary>
    Public Function getFormBase() As FormBase
        Return fB
    End Function
#End Region

#Region "Driver Hook"
    ''' <summary>
    ''' Most menus are enabled only when their flag bit or mode test passes and the matching Cm_
    ''' button is already enabled. For example, pm_MenuTitleEnables = 129 (1 + 128) allows First,
    ''' NextCm, Prev, Last, DeleteDe and InsertDe, each only if its button is enabled.
    ''' </summary>
    Friend Sub SetMenuEnabled(ByVal pm_MenuTitleEnables As Integer, ByVal pm_Mode As Integer, ByVal pm_InitValStatus As Integer)

        'これより下のみ、ユーザーによる拡張が行われる領域と認識している。
        Mn_DeleteCm.Enabled = (pm_Mode = 4) AndAlso Cm_DeleteCm.Enabled
        Mn_First.Enabled = ((pm_MenuTitleEnables And 1) > 0) AndAlso Cm_First.Enabled
        Mn_NextCm.Enabled = ((pm_MenuTitleEnables And 1) > 0) AndAlso Cm_NextCm.Enabled
        Mn_Prev.Enabled = ((pm_MenuTitleEnables And 1) > 0) AndAlso Cm_Prev.Enabled
        Mn_Last.Enabled = ((pm_MenuTitleEnables And 1) > 0) AndAlso Cm_Last.Enabled
        Mn_AppendC.Enabled = (pm_Mode <> 1) AndAlso Cm_AppendC.Enabled
        Mn_SelectCm.Enabled = (pm_Mode <> 2) AndAlso Cm_SelectCm.Enabled
        Mn_Indicate.Enabled = (pm_Mode = 4) AndAlso Cm_Indicate.Enabled
        Mn_UpdateC.Enabled = (pm_Mode = 3) AndAlso Cm_UpdateC.Enabled
        ' Cancel requires pm_InitValStatus to differ from pm_Mode and pm_Mode not to be 3.
        Mn_Cancel.Enabled = (pm_InitValStatus <> pm_Mode) AndAlso (pm_Mode <> 3) AndAlso Cm_Cancel.Enabled
        '
        Mn_ItemCopy.Enabled = ((pm_MenuTitleEnables And 2048) > 0)
        Mn_ItemCut.Enabled = ((pm_MenuTitleEnables And 4096) > 0)
        Mn_ItemPaste.Enabled = ((pm_MenuTitleEnables And 8192) > 0)
        Mn_UndoItem.Enabled = ((pm_MenuTitleEnables And 32) > 0)
        Mn_ClearItm.Enabled = ((pm_MenuTitleEnables And 16) > 0)
        '
        Mn_UndoDe.Enabled = ((pm_MenuTitleEnables And 512) > 0) AndAlso Cm_UndoDe.Enabled
        Mn_ClearDe.Enabled = ((pm_MenuTitleEnables And 256) > 0) AndAlso Cm_ClearDe.Enabled
        Mn_DeleteDe.Enabled = ((pm_MenuTitleEnables And 128) > 0) AndAlso Cm_DeleteDe.Enabled
        ' Bit 128 controls both the delete and the insert detail menus.
        Mn_InsertDe.Enabled = ((pm_MenuTitleEnables And 128) > 0) AndAlso Cm_InsertDe.Enabled
        '
        Mn_SList.Enabled = ((pm_MenuTitleEnables And 1024) > 0)
    End Sub
#End Region
End Class
