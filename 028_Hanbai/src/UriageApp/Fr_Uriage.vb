' Sets up a modal Windows Forms dialog with header fields, eight repeated detail rows and total
' fields, and hands each of them to a UriageFormBase object that manages tab order, buttons and
' menu commands. That form base is built either in the constructor that takes a parent form base
' or in the first Load event, and right after it is built FormLoadHelper registers every control,
' numbers it and wires buttons and menus to its handlers. The constructor and both ShowDialog
' overloads save the shared baseFB current id and base, make this form's base current, and restore
' the saved pair afterwards. SetMenuEnabled derives menu enabling from a bit mask, a mode number
' and the state of the matching buttons.
Imports LansaTix.WorkFrame8LclSample
Imports SyveTecLcl
Namespace UriageApp
Public Class Fr_Uriage
    Inherits System.Windows.Forms.Form

    '初期化処理
    Private fB As LansaTix.WorkFrame.FormBase
    ''' <summary>
    ''' Form base of the opening form; it stays Nothing when the parameterless constructor is used,
    ''' and ShowDialog then restores id -1 and this form's own base instead of a parent's.
    ''' </summary>
    Private parentFB As LansaTix.WorkFrame.FormBase
    ''' <summary>
    ''' Guards Load so that building the form base and calling FormLoaded happen at most once, even
    ''' if Load is raised again.
    ''' </summary>
    Private Loaded As Boolean = False
    ''' <summary>
    ''' Each of these arrays has 8 slots (indices 0 to 7, since VB gives the upper bound), one per
    ''' detail row, filled by FormLoadHelper with the control ControlLoad returns for that row.
    ''' </summary>
    Friend Bd_消費税額(7) As System.Windows.Forms.Control
    Friend Bd_売上金額(7) As System.Windows.Forms.Control
    Friend Bd_売上単価(7) As System.Windows.Forms.Control
    Friend Bd_単位(7) As System.Windows.Forms.Control
    Friend Bd_売上数量(7) As System.Windows.Forms.Control
    Friend Bd_商品名称(7) As System.Windows.Forms.Control
    Friend Bd_商品コード(7) As System.Windows.Forms.Control
    Friend Bd_行番号(7) As System.Windows.Forms.Control
    ''' <summary>
    ''' Passed as is to each UriageFormBase constructor.
    ''' </summary>
    Friend MainArgs() As String
    ''' <summary>
    ''' Holds the current form base id and base that were in effect before this form took over, so
    ''' they can be put back after setup or after a modal display.
    ''' </summary>
    Private FormBaseIdOfCaller As Integer
    Private FormBaseOfCaller As LansaTix.WorkFrame.FormBase

    Public Sub New()
        MyBase.New()

        'Windows フォーム デザイナでこの呼び出しが必要です。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The components container is created before the form base because the form base receives it
    ''' as an argument.
    ''' </summary>
    Public Sub New(ByVal pm_parentFB As LansaTix.WorkFrame.FormBase)
        Me.New()
        Me.parentFB = pm_parentFB
        If components Is Nothing Then
            components = New System.ComponentModel.Container
        End If
        Me.fB = New UriageFormBase(Me.MainArgs, _
                                    Me.parentFB, _
                                    Me, _
                                    Me.components, _
                                    Me.Tx_Mode, _
                                    Me.Tx_Message, _
                                    Me.Vs_Scrl, _
                                    Nothing, _
                                    "2006年03月06日20時47分35秒" _
                                    )
        Me.FormBaseIdOfCaller = Me.fB.baseFB.CurrentFormBaseId
        Me.FormBaseOfCaller = Me.fB.baseFB.CurrentFormBase


        Me.fB.baseFB.CurrentFormBaseId = Me.fB.FormBaseId
        Me.fB.baseFB.CurrentFormBase = Me.fB

        Me.FormLoadHelper()

        Me.fB.baseFB.CurrentFormBaseId = Me.FormBaseIdOfCaller
        Me.fB.baseFB.CurrentFormBase = Me.FormBaseOfCaller
    End Sub

    '컨트롤이 데이터에 바인딩되어 있지 않을 경우 form을 로드한 후에 
    ' 컨트롤의 값을 화면에 표시.
    Public Function ShowDialog() As System.Windows.Forms.DialogResult
        ' When fB is still Nothing (parameterless constructor, not yet loaded), the call goes
        ' straight to the base ShowDialog at the end, and Load builds fB during that display
        ' without any swap of the current base.
        If Not Me.fB Is Nothing Then
            ' MakeItemsCoherent runs on the base that is current before the swap, that is the
            ' caller's, not this form's.
            Me.fB.baseFB.CurrentFormBase.MakeItemsCoherent()
            ' Defaults for a form without a parent: after the dialog closes, the current id
            ' becomes -1 and the current base stays this form's own.
            Me.FormBaseIdOfCaller = -1
            Me.FormBaseOfCaller = Me.fB

            If Not Me.parentFB Is Nothing Then
                Me.FormBaseIdOfCaller = Me.parentFB.baseFB.CurrentFormBaseId
            End If
            If Not Me.parentFB Is Nothing Then
                Me.FormBaseOfCaller = Me.parentFB.baseFB.CurrentFormBase
            End If

            If Not Me.fB Is Nothing Then
                Me.fB.baseFB.CurrentFormBaseId = Me.fB.FormBaseId
            End If
            If Not Me.fB Is Nothing Then
                Me.fB.baseFB.CurrentFormBase = Me.fB
            End If

            Dim ret As System.Windows.Forms.DialogResult
            ' Blocks until the dialog closes; only then are the saved caller id and base written
            ' back.
            ret = MyBase.ShowDialog()

            Me.fB.baseFB.CurrentFormBaseId = Me.FormBaseIdOfCaller
            Me.fB.baseFB.CurrentFormBase = Me.FormBaseOfCaller
            Return (ret)
        End If

        Return (MyBase.ShowDialog())
    End Function

    ' 규격 modal dialog 이면서 컨트롤이 데이터에 바인딩되어 있지 않을 경우 form을 로드한 후에 
    ' 컨트롤의 값을 화면에 표시.
    Public Function ShowDialog(ByVal owner As IWin32Window) As System.Windows.Forms.DialogResult
        ' Same sequence as the parameterless overload, with the owner window passed to the base
        ' ShowDialog.
        If Not Me.fB Is Nothing Then
            Me.fB.baseFB.CurrentFormBase.MakeItemsCoherent()
            Me.FormBaseIdOfCaller = -1
            Me.FormBaseOfCaller = Me.fB

            If Not Me.parentFB Is Nothing Then
                Me.FormBaseIdOfCaller = Me.parentFB.baseFB.CurrentFormBaseId
            End If
            If Not Me.parentFB Is Nothing Then
                Me.FormBaseOfCaller = Me.parentFB.baseFB.CurrentFormBase
            End If

            If Not Me.fB Is Nothing Then
                Me.fB.baseFB.CurrentFormBaseId = Me.fB.FormBaseId
            End If
            If Not Me.fB Is Nothing Then
                Me.fB.baseFB.CurrentFormBase = Me.fB
            End If

            Dim ret As System.Windows.Forms.DialogResult
            ret = MyBase.ShowDialog(owner)

            Me.fB.baseFB.CurrentFormBaseId = Me.FormBaseIdOfCaller
            Me.fB.baseFB.CurrentFormBase = Me.FormBaseOfCaller
            Return (ret)
        End If

        Return (MyBase.ShowDialog(owner))
    End Function

    Protected Overrides Function ProcessTabKey(ByVal forward As Boolean) As Boolean
        ' The form base gets the first chance to move focus; returning True stops the default
        ' Windows Forms tab handling.
        If CType(Me.fB, UriageFormBase).ProcessTabKey(forward) Then
            Return (True)
        End If
        Return (MyBase.ProcessTabKey(forward))
    End Function

    Private Sub Fr_Uriage_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        If Me.Loaded Then
            Return
        End If
        Me.Loaded = True

        ' The container must exist before the form base is built, because it is handed to the
        ' UriageFormBase constructor below.
        If components Is Nothing Then
            components = New System.ComponentModel.Container
        End If

        ' ShowDialog을 통한 modal dialog로 작동될 경우 이곳에서 fB를 생성.
        If Me.fB Is Nothing Then

            ' Reached only when the parameterless constructor was used; the parent-taking
            ' constructor has already built fB.
            Me.fB = New UriageFormBase(Me.MainArgs, _
                                        Me.parentFB, _
                                        Me, _
                                        Me.components, _
                                        Me.Tx_Mode, _
                                        Me.Tx_Message, _
                                        Me.Vs_Scrl, _
                                        Nothing, _
                                        "2006年03月06日20時47分35秒" _
                                       )

            ' Unlike in the constructor, no swap of the current form base surrounds this
            ' registration.
            Me.FormLoadHelper()

        End If

        ' Runs on the first Load for both construction paths, after all controls are registered.
        CType(Me.fB, UriageFormBase).FormLoaded()

    End Sub

    ' form load 처리 중에서 fB에 대한 컨트롤 처리
    Private Sub FormLoadHelper()
        ' ============================================ 
        ' FormBase management control list
        ' ============================================ 

        Dim dummyControl As System.Windows.Forms.Control

        ' --- Form level control 
        dummyControl = Me.fB.ControlLoad(Me, _
                                        Me.Hd_売上伝票番号, _
                                        0)
        ' Header controls are loaded with row index 0, and the returned control is not kept.
        dummyControl = Me.fB.ControlLoad(Me, _
                                        Me.Hd_伝票区分, _
                                        0)
        dummyControl = Me.fB.ControlLoad(Me, _
                                        Me.Hd_伝票区分名称, _
                                        0)
        dummyControl = Me.fB.ControlLoad(Me, _
                                        Me.Hd_伝票日付, _
                                        0)
        dummyControl = Me.fB.ControlLoad(Me, _
                                        Me.Hd_得意先コード, _
                                        0)
        dummyControl = Me.fB.ControlLoad(Me, _
                                        Me.Hd_得意先名称, _
                                        0)
        dummyControl = Me.fB.ControlLoad(Me, _
                                        Me.Hd_支払予定日, _
                                        0)
        dummyControl = Me.fB.ControlLoad(Me, _
                                        Me.Hd_税期間区分名称, _
                                        0)
        dummyControl = Me.fB.ControlLoad(Me, _
                                        Me.Hd_税端数桁区分名称, _
                                        0)
        dummyControl = Me.fB.ControlLoad(Me, _
                                        Me.Hd_税端数処理区分名称, _
                                        0)
        dummyControl = Me.fB.ControlLoad(Me, _
                                        Me.Hd_ランク, _
                                        0)

        Dim cbRowIdx As Integer
        ' Rows 0 to 7 are each loaded from the same _0 design-time control with the row index
        ' passed.
        For cbRowIdx = 0 To 7
            ' The returned control fills the row's array slot, which the ControlSetup loop and the
            ' WordWrap lines read afterwards.
            Me.Bd_消費税額(cbRowIdx) = Me.fB.ControlLoad(Me, Me.Bd_消費税額_0, cbRowIdx)
            Me.Bd_売上金額(cbRowIdx) = Me.fB.ControlLoad(Me, Me.Bd_売上金額_0, cbRowIdx)
            Me.Bd_売上単価(cbRowIdx) = Me.fB.ControlLoad(Me, Me.Bd_売上単価_0, cbRowIdx)
            Me.Bd_単位(cbRowIdx) = Me.fB.ControlLoad(Me, Me.Bd_単位_0, cbRowIdx)
            Me.Bd_売上数量(cbRowIdx) = Me.fB.ControlLoad(Me, Me.Bd_売上数量_0, cbRowIdx)
            Me.Bd_商品名称(cbRowIdx) = Me.fB.ControlLoad(Me, Me.Bd_商品名称_0, cbRowIdx)
            Me.Bd_商品コード(cbRowIdx) = Me.fB.ControlLoad(Me, Me.Bd_商品コード_0, cbRowIdx)
            Me.Bd_行番号(cbRowIdx) = Me.fB.ControlLoad(Me, Me.Bd_行番号_0, cbRowIdx)
            ' An amount fills its 12 columns, which the Japanese font here (IPAGothic for ＭＳ ゴシック)
            ' draws wider than the box: wrapped, its digits go to a line the box does not show.
            CType(Me.Bd_消費税額(cbRowIdx), System.Windows.Forms.TextBox).WordWrap = False
            CType(Me.Bd_売上金額(cbRowIdx), System.Windows.Forms.TextBox).WordWrap = False
        Next
        dummyControl = Me.fB.ControlLoad(Me, _
                                        Me.Tl_合計売上金額, _
                                        0)
        ' Set right after ControlLoad, the same way as the row amounts inside the loop.
        Me.Tl_合計売上金額.WordWrap = False
        dummyControl = Me.fB.ControlLoad(Me, _
                                        Me.Tl_合計消費税額, _
                                        0)
        Me.Tl_合計消費税額.WordWrap = False
        dummyControl = Me.fB.ControlLoad(Me, _
                                        Me.Tl_摘要, _
                                        0)

        ' ============================================ 
        ' FormBase Control Info.
        ' ============================================ 

        Me.fB.ControlSetup(Me.Hd_売上伝票番号, 0, 0)
        ' Control numbers 0 to 10 go to the header fields, in the order they are set up here.
        Me.fB.ControlSetup(Me.Hd_伝票区分, 1, 0)
        Me.fB.ControlSetup(Me.Hd_伝票区分名称, 2, 0)
        Me.fB.ControlSetup(Me.Hd_伝票日付, 3, 0)
        Me.fB.ControlSetup(Me.Hd_得意先コード, 4, 0)
        Me.fB.ControlSetup(Me.Hd_得意先名称, 5, 0)
        Me.fB.ControlSetup(Me.Hd_支払予定日, 6, 0)
        Me.fB.ControlSetup(Me.Hd_税期間区分名称, 7, 0)
        Me.fB.ControlSetup(Me.Hd_税端数桁区分名称, 8, 0)
        Me.fB.ControlSetup(Me.Hd_税端数処理区分名称, 9, 0)
        Me.fB.ControlSetup(Me.Hd_ランク, 10, 0)

        For cbRowIdx = 0 To 7
            ' Each row takes 8 consecutive numbers starting at 11; row 2 gives ctlNo 16, so 行番号
            ' gets 27 and 消費税額 gets 34. Numbers follow this setup order, which reverses the order
            ' of the ControlLoad loop.
            Dim ctlNo As Integer = (8 * cbRowIdx)
            Me.fB.ControlSetup(Me.Bd_行番号(cbRowIdx), (11 + ctlNo), cbRowIdx)
            Me.fB.ControlSetup(Me.Bd_商品コード(cbRowIdx), (12 + ctlNo), cbRowIdx)
            Me.fB.ControlSetup(Me.Bd_商品名称(cbRowIdx), (13 + ctlNo), cbRowIdx)
            Me.fB.ControlSetup(Me.Bd_売上数量(cbRowIdx), (14 + ctlNo), cbRowIdx)
            Me.fB.ControlSetup(Me.Bd_単位(cbRowIdx), (15 + ctlNo), cbRowIdx)
            Me.fB.ControlSetup(Me.Bd_売上単価(cbRowIdx), (16 + ctlNo), cbRowIdx)
            Me.fB.ControlSetup(Me.Bd_売上金額(cbRowIdx), (17 + ctlNo), cbRowIdx)
            Me.fB.ControlSetup(Me.Bd_消費税額(cbRowIdx), (18 + ctlNo), cbRowIdx)
        Next
        ' Row 7 ends at 18 + 56 = 74, so the totals and 摘要 continue at 75, 76 and 77.
        Me.fB.ControlSetup(Me.Tl_合計売上金額, 75, 0)
        Me.fB.ControlSetup(Me.Tl_合計消費税額, 76, 0)
        Me.fB.ControlSetup(Me.Tl_摘要, 77, 0)

        '============================================ 
        ' FormBase Control to ButtonEventHandler Association.
        '============================================ 

        Me.fB.ConnectToButtonEH(Me.Cm_AppendC)
        ' The Cs_ buttons further down are connected the same way as the Cm_ command buttons.
        Me.fB.ConnectToButtonEH(Me.Cm_DeleteCm)
        Me.fB.ConnectToButtonEH(Me.Cm_EndCm)
        Me.fB.ConnectToButtonEH(Me.Cm_Execute)
        Me.fB.ConnectToButtonEH(Me.Cm_First)
        Me.fB.ConnectToButtonEH(Me.Cm_Help)
        Me.fB.ConnectToButtonEH(Me.Cm_Indicate)
        Me.fB.ConnectToButtonEH(Me.Cm_Last)
        Me.fB.ConnectToButtonEH(Me.Cm_NextCm)
        Me.fB.ConnectToButtonEH(Me.Cm_Prev)
        Me.fB.ConnectToButtonEH(Me.Cm_SelectCm)
        Me.fB.ConnectToButtonEH(Me.Cm_SList)
        Me.fB.ConnectToButtonEH(Me.Cm_UpdateC)
        Me.fB.ConnectToButtonEH(Me.Cs_商品コード)
        Me.fB.ConnectToButtonEH(Me.Cs_得意先コード)

        '============================================ 
        ' FormBase Menu to MenuEventHandler Association.
        '============================================ 

        Me.fB.ConnectToMenuEH(Me.Mn_AboutDialog, "ABOUTDIALOG")
        ' Each menu item is tied to the form base's menu handler under the string key given with
        ' it.
        Me.fB.ConnectToMenuEH(Me.Mn_AppendC, "APPENDC")
        Me.fB.ConnectToMenuEH(Me.Mn_Cancel, "CANCEL")
        Me.fB.ConnectToMenuEH(Me.Mn_ClearItm, "CLEARITM")
        Me.fB.ConnectToMenuEH(Me.Mn_DeleteCm, "DELETECM")
        Me.fB.ConnectToMenuEH(Me.Mn_DeleteDe, "DELETEDE")
        Me.fB.ConnectToMenuEH(Me.Mn_EndCm, "ENDCM")
        Me.fB.ConnectToMenuEH(Me.Mn_Execute, "EXECUTE")
        Me.fB.ConnectToMenuEH(Me.Mn_First, "FIRST")
        Me.fB.ConnectToMenuEH(Me.Mn_Help, "HELP")
        Me.fB.ConnectToMenuEH(Me.Mn_Indicate, "INDICATE")
        Me.fB.ConnectToMenuEH(Me.Mn_InsertDe, "INSERTDE")
        Me.fB.ConnectToMenuEH(Me.Mn_Last, "LAST")
        Me.fB.ConnectToMenuEH(Me.Mn_Master, "MASTER")
        Me.fB.ConnectToMenuEH(Me.Mn_MenuTitle1, "MENUTITLE1")
        Me.fB.ConnectToMenuEH(Me.Mn_MenuTitle2, "MENUTITLE2")
        Me.fB.ConnectToMenuEH(Me.Mn_MenuTitle3, "MENUTITLE3")
        Me.fB.ConnectToMenuEH(Me.Mn_MenuTitle4, "MENUTITLE4")
        Me.fB.ConnectToMenuEH(Me.Mn_MenuTitle5, "MENUTITLE5")
        Me.fB.ConnectToMenuEH(Me.Mn_NextCm, "NEXTCM")
        Me.fB.ConnectToMenuEH(Me.Mn_Prev, "PREV")
        Me.fB.ConnectToMenuEH(Me.Mn_SelectCm, "SELECTCM")
        Me.fB.ConnectToMenuEH(Me.Mn_SList, "SLIST")
        Me.fB.ConnectToMenuEH(Me.Mn_UndoDe, "UNDODE")
        Me.fB.ConnectToMenuEH(Me.Mn_UndoItem, "UNDOITEM")
        Me.fB.ConnectToMenuEH(Me.Mn_UpdateC, "UPDATEC")

        ' Called last, after every control, button and menu item has been registered.
        CType(Me.fB, UriageFormBase).SetupTwoPiece("2006年03月06日20時47分35秒")
    End Sub

    ''' <summary>
    ''' Returns Nothing until the parent-taking constructor or the first Load has built the form
    ''' base.
    ''' </summary>
    Public Function getFormBase() As LansaTix.WorkFrame.FormBase
        Return (Me.fB)
    End Function

    ''' <summary>
    ''' Most items are enabled only when their condition holds and the matching Cm_ button is
    ''' enabled. Bit values of pm_MenuTitleEnables: 1 for navigation, 16 ClearItm, 32 UndoItem, 128
    ''' insert and delete detail, 512 UndoDe, 1024 SList, 16384 Help, 32768 Master. For mask 1025
    ''' and mode 4, navigation, SList, DeleteCm and Indicate follow their buttons, UpdateC is off,
    ''' and UndoItem is off.
    ''' </summary>
    Friend Sub SetMenuEnabled( _
                              ByVal pm_MenuTitleEnables As Integer, _
                              ByVal pm_Mode As Integer, _
                              ByVal pm_InitValStatus As Integer _
                             )
        ' MenuTitle2
        Me.Mn_DeleteCm.Enabled = pm_Mode = 4 AndAlso Me.Cm_DeleteCm.Enabled
        ' MenuTitle4
        Me.Mn_First.Enabled = (pm_MenuTitleEnables And 1) > 0 AndAlso Me.Cm_First.Enabled
        ' All four navigation items share bit 1 and differ only in their button check.
        Me.Mn_NextCm.Enabled = (pm_MenuTitleEnables And 1) > 0 AndAlso Me.Cm_NextCm.Enabled
        Me.Mn_Prev.Enabled = (pm_MenuTitleEnables And 1) > 0 AndAlso Me.Cm_Prev.Enabled
        Me.Mn_Last.Enabled = (pm_MenuTitleEnables And 1) > 0 AndAlso Me.Cm_Last.Enabled
        ' MenuTitle3
        Me.Mn_AppendC.Enabled = pm_Mode <> 1 AndAlso Me.Cm_AppendC.Enabled
        ' AppendC is off only in mode 1 and SelectCm only in mode 2, UpdateC needs mode 3, and
        ' DeleteCm and Indicate need mode 4.
        Me.Mn_SelectCm.Enabled = pm_Mode <> 2 AndAlso Me.Cm_SelectCm.Enabled
        Me.Mn_Indicate.Enabled = pm_Mode = 4 AndAlso Me.Cm_Indicate.Enabled
        Me.Mn_UpdateC.Enabled = pm_Mode = 3 AndAlso Me.Cm_UpdateC.Enabled
        ' MenuTitle2
        Me.Mn_Cancel.Enabled = pm_InitValStatus <> pm_Mode AndAlso pm_Mode <> 3

        ' MenuTitle2
        Me.Mn_UndoItem.Enabled = (pm_MenuTitleEnables And 32) > 0
        ' The items from UndoItem through InsertDe depend on the mask alone, like Cancel and
        ' Master, with no button check.
        Me.Mn_ClearItm.Enabled = (pm_MenuTitleEnables And 16) > 0
        Me.Mn_UndoDe.Enabled = (pm_MenuTitleEnables And 512) > 0
        Me.Mn_DeleteDe.Enabled = (pm_MenuTitleEnables And 128) > 0
        ' DeleteDe and InsertDe are both driven by the same bit 128, so they are always enabled or
        ' disabled together.
        Me.Mn_InsertDe.Enabled = (pm_MenuTitleEnables And 128) > 0
        ' MenuTitle3
        Me.Mn_SList.Enabled = (pm_MenuTitleEnables And 1024) > 0 AndAlso Me.Cm_SList.Enabled
        ' MenuTitle5
        Me.Mn_Help.Enabled = (pm_MenuTitleEnables And 16384) > 0 AndAlso Me.Cm_Help.Enabled
        ' MenuTitle3
        Me.Mn_Master.Enabled = (pm_MenuTitleEnables And 32768) > 0

    End Sub

End Class
End Namespace
