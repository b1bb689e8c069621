' A WPF dialog whose on-screen controls, menus and buttons are all registered with a FormBase
' helper, to which it also forwards every Win32 message. FormLoadHelper loads and numbers the Hd_
' controls, twelve rows of Bd_ controls and the Tl_ controls, wires the command buttons and menu
' items, and then queues AfterFormLoad. The ShowDialog overloads make this form's FormBase the
' current one on the shared baseFB for the duration of the modal call and restore the caller's
' afterwards. SetMenuEnabled derives each menu item's enabled state from a bit mask, a mode number
' and the matching button's state.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Interop
Imports LansaTix.WorkFrame


Namespace UriageEntryApp
Partial Public Class Fr_UriageEntry

    ''' <summary>
    ''' Helper that every load, setup and message-hook call goes through; while it is Nothing, both
    ''' ShowDialog overloads fall back to a plain modal show and the message hook handles nothing.
    ''' </summary>
    Private fB As FormBase
    Private parentFB As FormBase
    Private LoadedFlag As Boolean = False

    'Aliases

    Friend Bd_消費税額(11) As Control
    Friend Bd_売上金額(11) As Control
    Friend Bd_売上単価(11) As Control
    Friend Bd_単位(11) As Control
    Friend Bd_売上数量(11) As Control
    Friend Bd_商品名称(11) As Control
    Friend Bd_商品コード(11) As Control
    Friend Bd_行番号(11) As Control


    Friend MainArgs As String()

    ''' <summary>
    ''' Caller's current id and FormBase, saved before the modal show and written back to baseFB
    ''' once it returns.
    ''' </summary>
    Private FormBaseIdOfCaller As Integer
    Private FormBaseOfCaller As FormBase

    Public Sub New()
        InitializeComponent()
        AddHandler Me.Loaded, AddressOf Fr_UriageEntry_Load
    End Sub

    ''' <summary>
    ''' Keeps the parent's FormBase so ShowDialog can record whichever FormBase the parent's baseFB
    ''' had current before this dialog opened.
    ''' </summary>
    Public Sub New(pm_parentFB As FormBase)
        Me.New()
        parentFB = pm_parentFB
    End Sub


    ''' <summary>
    ''' SourceInitialized is the first point at which the window has an HwndSource, so the message
    ''' hook is added here rather than in the constructor.
    ''' </summary>
    Private Sub Fr_UriageEntry_SourceInitialized(sender As Object, args As EventArgs) Handles Me.SourceInitialized
        Dim source As HwndSource = CType(PresentationSource.FromVisual(Me), HwndSource)
        source.AddHook(AddressOf Fr_UriageEntry_ow)
    End Sub
    Private Function Fr_UriageEntry_ow(ByVal hwnd As IntPtr, ByVal msg As Integer, _
      ByVal wParam As IntPtr, ByVal lParam As IntPtr, _
      ByRef handled As Boolean) As IntPtr

        ' When fB is Nothing the function returns IntPtr.Zero and leaves handled untouched, so the
        ' message goes on to default processing.
        If fB IsNot Nothing Then Return fB.ow(hwnd, msg, wParam, lParam, handled)
    End Function

    ''' <summary>
    ''' Without a parent, the saved state is id -1 and fB itself, which is what gets restored. With
    ''' a parent whose baseFB has current id 5, the id is fB.FormBaseId while the dialog is open and
    ''' returns to 5 when it closes.
    ''' </summary>
    Public Overloads Function ShowDialog() As [Boolean]?
        If fB IsNot Nothing Then
            ' Brings the outgoing current form's items into a consistent state before this dialog
            ' takes over as the current FormBase.
            DirectCast(fB.baseFB.CurrentFormBase, FormLocalOrOp).MakeItemsCoherent()

            FormBaseIdOfCaller = -1
            FormBaseOfCaller = fB
            If parentFB IsNot Nothing Then
                FormBaseIdOfCaller = parentFB.baseFB.CurrentFormBaseId
            End If

            If parentFB IsNot Nothing Then
                FormBaseOfCaller = parentFB.baseFB.CurrentFormBase
            End If

            If fB IsNot Nothing Then
                fB.baseFB.CurrentFormBaseId = fB.FormBaseId
            End If

            If fB IsNot Nothing Then
                fB.baseFB.CurrentFormBase = fB
            End If

            Dim returnStatus As Boolean? = MyBase.ShowDialog()

            fB.baseFB.CurrentFormBaseId = FormBaseIdOfCaller
            fB.baseFB.CurrentFormBase = FormBaseOfCaller

            Return returnStatus
        End If
        Return MyBase.ShowDialog()
    End Function
    ''' <summary>
    ''' Same sequence as the parameterless overload; the owner is applied through the Owner property
    ''' first, so the base ShowDialog is called without arguments.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal pm_owner As Window) As [Boolean]?
        Owner = pm_owner
        If fB IsNot Nothing Then
            DirectCast(fB.baseFB.CurrentFormBase, FormLocalOrOp).MakeItemsCoherent()

            FormBaseIdOfCaller = -1
            FormBaseOfCaller = fB
            If parentFB IsNot Nothing Then
                FormBaseIdOfCaller = parentFB.baseFB.CurrentFormBaseId
            End If

            If parentFB IsNot Nothing Then
                FormBaseOfCaller = parentFB.baseFB.CurrentFormBase
            End If

            If fB IsNot Nothing Then
                fB.baseFB.CurrentFormBaseId = fB.FormBaseId
            End If

            If fB IsNot Nothing Then
                fB.baseFB.CurrentFormBase = fB
            End If

            Dim returnStatus As Boolean? = MyBase.ShowDialog()

            fB.baseFB.CurrentFormBaseId = FormBaseIdOfCaller
            fB.baseFB.CurrentFormBase = FormBaseOfCaller

            Return returnStatus
        End If
        Return MyBase.ShowDialog()
    End Function

    ''' <summary>
    ''' ControlLoad is called on the row-0 Bd_ template with each row index to get that row's
    ''' control, and the result is kept in the alias arrays. ControlSetup then gives every control a
    ''' sequential number: header 0 to 10, eight per row, totals 107 to 109.
    ''' </summary>
    Private Sub FormLoadHelper()
        Dim c As Control
        c = fB.ControlLoad(Me, Hd_売上伝票番号, 0)
        c = fB.ControlLoad(Me, Hd_伝票区分, 0)
        c = fB.ControlLoad(Me, Hd_伝票区分名称, 0)
        c = fB.ControlLoad(Me, Hd_伝票日付, 0)
        c = fB.ControlLoad(Me, Hd_得意先コード, 0)
        c = fB.ControlLoad(Me, Hd_得意先名称, 0)
        c = fB.ControlLoad(Me, Hd_支払予定日, 0)
        c = fB.ControlLoad(Me, Hd_税期間区分名称, 0)
        c = fB.ControlLoad(Me, Hd_税端数桁区分名称, 0)
        c = fB.ControlLoad(Me, Hd_税端数処理区分名称, 0)
        c = fB.ControlLoad(Me, Hd_ランク, 0)


        For indexI As Integer = 0 To 11
            Bd_消費税額(indexI) = fB.ControlLoad(Me, Bd_消費税額_0, indexI)
            Bd_売上金額(indexI) = fB.ControlLoad(Me, Bd_売上金額_0, indexI)
            Bd_売上単価(indexI) = fB.ControlLoad(Me, Bd_売上単価_0, indexI)
            Bd_単位(indexI) = fB.ControlLoad(Me, Bd_単位_0, indexI)
            Bd_売上数量(indexI) = fB.ControlLoad(Me, Bd_売上数量_0, indexI)
            Bd_商品名称(indexI) = fB.ControlLoad(Me, Bd_商品名称_0, indexI)
            Bd_商品コード(indexI) = fB.ControlLoad(Me, Bd_商品コード_0, indexI)
            Bd_行番号(indexI) = fB.ControlLoad(Me, Bd_行番号_0, indexI)
        Next
        c = fB.ControlLoad(Me, Tl_合計売上金額, 0)
        c = fB.ControlLoad(Me, Tl_合計消費税額, 0)
        c = fB.ControlLoad(Me, Tl_摘要, 0)


        fB.ControlSetup(Hd_売上伝票番号, 0, 0)
        fB.ControlSetup(Hd_伝票区分, 1, 0)
        fB.ControlSetup(Hd_伝票区分名称, 2, 0)
        fB.ControlSetup(Hd_伝票日付, 3, 0)
        fB.ControlSetup(Hd_得意先コード, 4, 0)
        fB.ControlSetup(Hd_得意先名称, 5, 0)
        fB.ControlSetup(Hd_支払予定日, 6, 0)
        fB.ControlSetup(Hd_税期間区分名称, 7, 0)
        fB.ControlSetup(Hd_税端数桁区分名称, 8, 0)
        fB.ControlSetup(Hd_税端数処理区分名称, 9, 0)
        fB.ControlSetup(Hd_ランク, 10, 0)

        For indexJ As Integer = 0 To 11
            ' Each row takes eight consecutive numbers starting at 11. For row 2, addOn is 16, so
            ' Bd_行番号 gets 27 and Bd_消費税額 gets 34; row 11 ends at 106, directly before the Tl_
            ' controls at 107.
            Dim addOn As Integer = 8 * indexJ
            fB.ControlSetup(Bd_行番号(indexJ), 11 + addOn, indexJ)
            fB.ControlSetup(Bd_商品コード(indexJ), 12 + addOn, indexJ)
            fB.ControlSetup(Bd_商品名称(indexJ), 13 + addOn, indexJ)
            fB.ControlSetup(Bd_売上数量(indexJ), 14 + addOn, indexJ)
            fB.ControlSetup(Bd_単位(indexJ), 15 + addOn, indexJ)
            fB.ControlSetup(Bd_売上単価(indexJ), 16 + addOn, indexJ)
            fB.ControlSetup(Bd_売上金額(indexJ), 17 + addOn, indexJ)
            fB.ControlSetup(Bd_消費税額(indexJ), 18 + addOn, indexJ)

        Next

        fB.ControlSetup(Tl_合計売上金額, 107, 0)
        fB.ControlSetup(Tl_合計消費税額, 108, 0)
        fB.ControlSetup(Tl_摘要, 109, 0)

        fB.CaptionSetup(18, Nothing, Cs_商品コード)
        fB.CaptionSetup(20, Lb_売上数量, Nothing)
        fB.CaptionSetup(22, Lb_売上単価, Nothing)
        fB.CaptionSetup(23, Lb_売上金額, Nothing)


        fB.ConnectToButtonEH(Cm_AppendC)
        fB.ConnectToButtonEH(Cm_DeleteCm)
        fB.ConnectToButtonEH(Cm_EndCm)
        fB.ConnectToButtonEH(Cm_Execute)
        fB.ConnectToButtonEH(Cm_First)
        fB.ConnectToButtonEH(Cm_Help)
        fB.ConnectToButtonEH(Cm_Indicate)
        fB.ConnectToButtonEH(Cm_Last)
        fB.ConnectToButtonEH(Cm_NextCm)
        fB.ConnectToButtonEH(Cm_Prev)
        fB.ConnectToButtonEH(Cm_SelectCm)
        fB.ConnectToButtonEH(Cm_SList)
        fB.ConnectToButtonEH(Cm_UpdateC)
        fB.ConnectToButtonEH(Cs_商品コード)
        fB.ConnectToButtonEH(Cs_伝票日付)
        fB.ConnectToButtonEH(Cs_得意先コード)

        fB.ConnectToMenuEH(Mn_AboutDialog, "AboutDialog")
        fB.ConnectToMenuEH(Mn_AppendC, "AppendC")
        fB.ConnectToMenuEH(Mn_AppHelp, "AppHelp")
        fB.ConnectToMenuEH(Mn_Cancel, "Cancel")
        fB.ConnectToMenuEH(Mn_ClearDe, "ClearDe")
        fB.ConnectToMenuEH(Mn_ClearItm, "ClearItm")
        fB.ConnectToMenuEH(Mn_CopyDe, "CopyDe")
        fB.ConnectToMenuEH(Mn_DeleteCm, "DeleteCm")
        fB.ConnectToMenuEH(Mn_DeleteDe, "DeleteDe")
        fB.ConnectToMenuEH(Mn_EndCm, "EndCm")
        fB.ConnectToMenuEH(Mn_Execute, "Execute")
        fB.ConnectToMenuEH(Mn_First, "First")
        fB.ConnectToMenuEH(Mn_FormHelp, "FormHelp")
        fB.ConnectToMenuEH(Mn_Help, "Help")
        fB.ConnectToMenuEH(Mn_Indicate, "Indicate")
        fB.ConnectToMenuEH(Mn_InsertDe, "InsertDe")
        fB.ConnectToMenuEH(Mn_ItemCopy, "ItemCopy")
        fB.ConnectToMenuEH(Mn_ItemCut, "ItemCut")
        fB.ConnectToMenuEH(Mn_ItemPaste, "ItemPaste")
        fB.ConnectToMenuEH(Mn_Last, "Last")
        fB.ConnectToMenuEH(Mn_MenuTitle1, "MenuTitle1")
        fB.ConnectToMenuEH(Mn_MenuTitle2, "MenuTitle2")
        fB.ConnectToMenuEH(Mn_MenuTitle3, "MenuTitle3")
        fB.ConnectToMenuEH(Mn_MenuTitle4, "MenuTitle4")
        fB.ConnectToMenuEH(Mn_MenuTitle5, "MenuTitle5")
        fB.ConnectToMenuEH(Mn_NextCm, "NextCm")
        fB.ConnectToMenuEH(Mn_Prev, "Prev")
        fB.ConnectToMenuEH(Mn_ResizeLarger, "ResizeLarger")
        fB.ConnectToMenuEH(Mn_ResizeNormal, "ResizeNormal")
        fB.ConnectToMenuEH(Mn_ResizeSmaller, "ResizeSmaller")
        fB.ConnectToMenuEH(Mn_SelectCm, "SelectCm")
        fB.ConnectToMenuEH(Mn_SList, "SList")
        fB.ConnectToMenuEH(Mn_UndoDe, "UndoDe")
        fB.ConnectToMenuEH(Mn_UndoItem, "UndoItem")
        fB.ConnectToMenuEH(Mn_UpdateC, "UpdateC")
        ' Queued at Loaded priority, so AfterFormLoad runs after this method returns and only once
        ' the dispatcher has finished the current load work.
        Dispatcher.BeginInvoke(New Action(AddressOf AfterFormLoad), System.Windows.Threading.DispatcherPriority.Loaded, Nothing)
    End Sub

    Private Sub AfterFormLoad()
        ' The DirectCast throws InvalidCastException unless fB is a UriageEntryFormBase.
        ' SetupOnePiece is called before FormLoaded.
        Dim UFB As UriageEntryFormBase = DirectCast(fB, UriageEntryFormBase)
        UFB.SetupOnePiece()
        UFB.FormLoaded()
    End Sub

    Public Function getFormBase() As FormBase
        Return fB
    End Function

    ''' <summary>
    ''' pm_MenuTitleEnables is a bit mask in which each bit enables a group of menu items. For
    ''' example, 129 (1 + 128) allows the four navigation items and both DeleteDe and InsertDe, and
    ''' leaves the clipboard, undo, clear, copy, SList and Help items off.
    ''' </summary>
    Friend Sub SetMenuEnabled(ByVal pm_MenuTitleEnables As Int32, ByVal pm_Mode As Int32, ByVal pm_InitValStatus As Int32)

        ' Menu items that have a matching command button are enabled only while that button is
        ' enabled too, so the menu never offers an action the button refuses.
        Mn_DeleteCm.IsEnabled = (pm_Mode = 4 AndAlso Cm_DeleteCm.IsEnabled)
        Mn_First.IsEnabled = (pm_MenuTitleEnables And 1) > 0 AndAlso Cm_First.IsEnabled
        Mn_NextCm.IsEnabled = (pm_MenuTitleEnables And 1) > 0 AndAlso Cm_NextCm.IsEnabled
        Mn_Prev.IsEnabled = (pm_MenuTitleEnables And 1) > 0 AndAlso Cm_Prev.IsEnabled
        Mn_Last.IsEnabled = (pm_MenuTitleEnables And 1) > 0 AndAlso Cm_Last.IsEnabled

        Mn_AppendC.IsEnabled = (pm_Mode <> 1 AndAlso Cm_AppendC.IsEnabled)
        Mn_SelectCm.IsEnabled = (pm_Mode <> 2 AndAlso Cm_SelectCm.IsEnabled)
        Mn_Indicate.IsEnabled = (pm_Mode = 4 AndAlso Cm_Indicate.IsEnabled)
        Mn_UpdateC.IsEnabled = (pm_Mode = 3 AndAlso Cm_UpdateC.IsEnabled)
        ' Cancel depends only on the two status arguments: it is enabled when pm_InitValStatus
        ' differs from pm_Mode, unless pm_Mode is 3.
        Mn_Cancel.IsEnabled = (pm_InitValStatus <> pm_Mode AndAlso pm_Mode <> 3)


        Mn_ItemCopy.IsEnabled = (pm_MenuTitleEnables And 2048) > 0
        Mn_ItemCut.IsEnabled = (pm_MenuTitleEnables And 4096) > 0
        Mn_ItemPaste.IsEnabled = (pm_MenuTitleEnables And 8192) > 0
        Mn_UndoItem.IsEnabled = (pm_MenuTitleEnables And 32) > 0
        Mn_ClearItm.IsEnabled = (pm_MenuTitleEnables And 16) > 0

        Mn_UndoDe.IsEnabled = (pm_MenuTitleEnables And 512) > 0
        Mn_ClearDe.IsEnabled = (pm_MenuTitleEnables And 256) > 0
        Mn_CopyDe.IsEnabled = (pm_MenuTitleEnables And 64) > 0

        ' DeleteDe and InsertDe share bit 128, so they are always enabled or disabled together.
        Mn_DeleteDe.IsEnabled = (pm_MenuTitleEnables And 128) > 0
        Mn_InsertDe.IsEnabled = (pm_MenuTitleEnables And 128) > 0

        Mn_SList.IsEnabled = (pm_MenuTitleEnables And 1024) > 0 AndAlso Cm_SList.IsEnabled
        Mn_Help.IsEnabled = (pm_MenuTitleEnables And 16384) > 0 AndAlso Cm_Help.IsEnabled
    End Sub
End Class
End Namespace
