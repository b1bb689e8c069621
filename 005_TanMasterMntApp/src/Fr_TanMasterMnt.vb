' A Windows Forms data-entry screen for a record keyed by Hd_従業員コード with two name fields, handing
' almost all behaviour to a TanMasterMntFormBase helper held in fB. The helper is created either
' by the constructor that takes a parent or, failing that, on first Load; FormLoadHelper then
' registers the three input controls and wires the buttons and menu items to it. A shared
' current-form-base pointer on fB.baseFB is switched to this helper during setup and while a modal
' dialog runs, then put back to the caller's value. SetMenuEnabled gates each menu item on the
' mode, a bit mask and its button; for example, mode 4 with mask bit 1 set enables Mn_DeleteCm,
' Mn_Indicate and the four navigation items whose buttons are enabled.
Partial Public Class Fr_TanMasterMnt
    Inherits SyveTec.DataInputForm

#Region " FormBaseとそれに関連した部分 "

    ''' <summary>
    ''' Runs the default My.Forms instance, which is built with the parameterless constructor, so
    ''' the helper is only created later in the Load handler, with no parent.
    ''' </summary>
    <STAThread()> Public Shared Sub Main()
        Application.Run(My.Forms.Fr_TanMasterMnt)
    End Sub

    ''' <summary>
    ''' Only builds the designer controls; fB stays Nothing until the Load handler or the overload
    ''' below creates it.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub
    Public Sub New(ByVal pm_parentFB As LansaTix.WorkFrame.FormBase)
        Me.New()

        ' Kept so ShowDialog can read the parent's current pointer when the dialog opens.
        Me.parentFB = pm_parentFB

        ' The helper constructor receives components, so a container must exist first.
        If Me.components Is Nothing Then
            Me.components = New System.ComponentModel.Container
        End If

        ' MainArgs is read at this point, so whatever it holds now is what the helper receives.
        Me.fB = New TanMasterMntFormBase(Me.MainArgs, Me.parentFB, Me, Me.components, Me.Tx_Mode, Me.Tx_Message, Nothing, Nothing, "2006年03月06日20時47分11秒")
        ' Saves the caller's pointer and makes this helper current, so the registration calls in
        ' FormLoadHelper run against this form.
        Me.FormBaseIdOfCaller = Me.fB.baseFB.CurrentFormBaseId
        Me.FormBaseOfCaller = Me.fB.baseFB.CurrentFormBase
        Me.fB.baseFB.CurrentFormBaseId = Me.fB.FormBaseId
        Me.fB.baseFB.CurrentFormBase = Me.fB
        Me.FormLoadHelper()

        ' Restores the caller as current; without this, the caller would stay pointed at this form
        ' once construction returns.
        Me.fB.baseFB.CurrentFormBaseId = Me.FormBaseIdOfCaller
        Me.fB.baseFB.CurrentFormBase = Me.FormBaseOfCaller
    End Sub

    ''' <summary>
    ''' Declared as the base type, but every assignment creates a TanMasterMntFormBase, which the
    ''' DirectCast calls depend on.
    ''' </summary>
    Private fB As LansaTix.WorkFrame.FormBase
    Private parentFB As LansaTix.WorkFrame.FormBase
    ''' <summary>
    ''' Keeps the Load setup from repeating if Load is raised again.
    ''' </summary>
    Private Loaded As Boolean = False
    Friend MainArgs As String()
    ''' <summary>
    ''' Caller state, overwritten by the constructor and by each ShowDialog call.
    ''' </summary>
    Private FormBaseIdOfCaller As Integer
    Private FormBaseOfCaller As LansaTix.WorkFrame.FormBase


    Public Overloads Function ShowDialog() As System.Windows.Forms.DialogResult
        ' With no helper, the form behaves as a plain dialog.
        If Not Me.fB Is Nothing Then
            ' Runs on whichever form base is current before the switch, the caller's, and requires
            ' it to be a FormLocalOrOp or the cast throws.
            DirectCast(Me.fB.baseFB.CurrentFormBase, LansaTix.WorkFrame.FormLocalOrOp).MakeItemsCoherent()

            ' Fallbacks when there is no parent: afterwards the current id becomes -1 and the
            ' current base stays this helper.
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

            ' Blocks until the dialog closes, with this helper current the whole time.
            Dim dRet As System.Windows.Forms.DialogResult = MyBase.ShowDialog()

            ' Restores the pointer saved above so the caller is current again once the dialog
            ' closes.
            Me.fB.baseFB.CurrentFormBaseId = Me.FormBaseIdOfCaller
            Me.fB.baseFB.CurrentFormBase = Me.FormBaseOfCaller

            Return dRet
        End If
        Return MyBase.ShowDialog()
    End Function

    Public Overloads Function ShowDialog(ByVal owner As System.Windows.Forms.IWin32Window) As System.Windows.Forms.DialogResult
        ' Same switch-and-restore sequence as the parameterless overload, passing owner through.
        If Not Me.fB Is Nothing Then
            DirectCast(Me.fB.baseFB.CurrentFormBase, LansaTix.WorkFrame.FormLocalOrOp).MakeItemsCoherent()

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

            Dim dRet As System.Windows.Forms.DialogResult = MyBase.ShowDialog(owner)

            Me.fB.baseFB.CurrentFormBaseId = Me.FormBaseIdOfCaller
            Me.fB.baseFB.CurrentFormBase = Me.FormBaseOfCaller

            Return dRet
        End If
        Return MyBase.ShowDialog(owner)
    End Function

#End Region


    ''' <summary>TabキーでPropotyに移る関数</summary>
    ''' <param name="forward">[I/ ]        </param>
    Protected Overrides Function ProcessTabKey(ByVal forward As Boolean) As Boolean
        ' The helper gets first chance; True means it handled the move and default focus movement
        ' is skipped.
        If DirectCast(Me.fB, TanMasterMntFormBase).ProcessTabKey(forward) Then
            Return True
        End If
        Return MyBase.ProcessTabKey(forward)
    End Function

    ''' <summary>フォームロード時のイベント</summary>
    Private Sub Fr_TanMasterMnt_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        If Loaded Then
            Exit Sub
        End If
        Loaded = True

        If Me.components Is Nothing Then
            Me.components = New System.ComponentModel.Container
        End If

        ' Creation path for the parameterless constructor: parentFB is Nothing and, unlike the
        ' other constructor, the current pointer is not switched around FormLoadHelper.
        If Me.fB Is Nothing Then
            Me.fB = New TanMasterMntFormBase(Me.MainArgs, Me.parentFB, Me, Me.components, Me.Tx_Mode, Me.Tx_Message, Nothing, Nothing, "2006年03月06日20時47分11秒")
            Me.FormLoadHelper()
        End If

        ' Reached on the first Load in both creation paths.
        DirectCast(Me.fB, TanMasterMntFormBase).FormLoaded()
    End Sub

    ''' <summary>ロード時の初期処理</summary>
    Private Sub FormLoadHelper()
        ' ControlLoad return values are discarded; only the registration side effect matters.
        Dim dmyCtl As System.Windows.Forms.Control

        '項目の登録
        dmyCtl = Me.fB.ControlLoad(Me, Me.Hd_従業員コード, 0)
        dmyCtl = Me.fB.ControlLoad(Me, Me.Tl_従業員氏名, 0)
        dmyCtl = Me.fB.ControlLoad(Me, Me.Tl_従業員氏名カナ, 0)

        '項目の設定
        Me.fB.ControlSetup(Me.Hd_従業員コード, 0, 0)
        ' ControlSetup receives 0, 1 and 2 in the same order the controls were registered.
        Me.fB.ControlSetup(Me.Tl_従業員氏名, 1, 0)
        Me.fB.ControlSetup(Me.Tl_従業員氏名カナ, 2, 0)

        '各コントロールのイベントにイベントハンドラを関連付ける
        Me.fB.ConnectToButtonEH(Me.Cm_AppendC)
        ' A new Cm_ button needs its own line here to be connected to the helper.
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

        ' Each key is the item name after Mn_ in upper case; a new menu item needs its own key.
        Me.fB.ConnectToMenuEH(Me.Mn_AboutDialog, "ABOUTDIALOG")
        Me.fB.ConnectToMenuEH(Me.Mn_AppendC, "APPENDC")
        Me.fB.ConnectToMenuEH(Me.Mn_Cancel, "CANCEL")
        Me.fB.ConnectToMenuEH(Me.Mn_ClearItm, "CLEARITM")
        Me.fB.ConnectToMenuEH(Me.Mn_DeleteCm, "DELETECM")
        Me.fB.ConnectToMenuEH(Me.Mn_EndCm, "ENDCM")
        Me.fB.ConnectToMenuEH(Me.Mn_Execute, "EXECUTE")
        Me.fB.ConnectToMenuEH(Me.Mn_First, "FIRST")
        Me.fB.ConnectToMenuEH(Me.Mn_Help, "HELP")
        Me.fB.ConnectToMenuEH(Me.Mn_Indicate, "INDICATE")
        Me.fB.ConnectToMenuEH(Me.Mn_Last, "LAST")
        Me.fB.ConnectToMenuEH(Me.Mn_MenuTitle1, "MENUTITLE1")
        Me.fB.ConnectToMenuEH(Me.Mn_MenuTitle2, "MENUTITLE2")
        Me.fB.ConnectToMenuEH(Me.Mn_MenuTitle3, "MENUTITLE3")
        Me.fB.ConnectToMenuEH(Me.Mn_MenuTitle4, "MENUTITLE4")
        Me.fB.ConnectToMenuEH(Me.Mn_MenuTitle5, "MENUTITLE5")
        Me.fB.ConnectToMenuEH(Me.Mn_NextCm, "NEXTCM")
        Me.fB.ConnectToMenuEH(Me.Mn_Prev, "PREV")
        Me.fB.ConnectToMenuEH(Me.Mn_SelectCm, "SELECTCM")
        Me.fB.ConnectToMenuEH(Me.Mn_SList, "SLIST")
        Me.fB.ConnectToMenuEH(Me.Mn_UndoItem, "UNDOITEM")
        Me.fB.ConnectToMenuEH(Me.Mn_UpdateC, "UPDATEC")

        '2005/11/02
        DirectCast(Me.fB, TanMasterMntFormBase).SetupTwoPiece("2006年03月06日20時47分11秒")

    End Sub

    ''' <summary>FormBaseの参照を返す</summary>
    Public Function getFormBase() As LansaTix.WorkFrame.FormBase
        ' Returns Nothing before the first Load when the form was built with the parameterless
        ' constructor.
        Return Me.fB
    End Function

    ''' <summary>メニューの制御</summary>
    ''' <param name="pm_MenuTitleEnables">[I/ ]Integer:(In)                    </param>
    ''' <param name="pm_Mode">[I/ ]Integer:(In)                    </param>
    ''' <param name="pm_InitValStatus">[I/ ]Integer:(In)                    </param>
    Friend Sub SetMenuEnabled _
    (ByVal pm_MenuTitleEnables As Integer, ByVal pm_Mode As Integer, ByVal pm_InitValStatus As Integer)

        '２ページ目以降の個別部分+AppendMenuで定義したメニュー項目の説明(個別説明ノート)
        '１ページ目左側 + AppendMenu
        Mn_DeleteCm.Enabled = (pm_Mode = 4) AndAlso Cm_DeleteCm.Enabled

        '2005/10/26
        '１ページ目左側−２
        Mn_First.Enabled = (pm_MenuTitleEnables And 1) > 0 _
        AndAlso Me.Cm_First.Enabled
        '１ページ目左側−３
        Mn_NextCm.Enabled = (pm_MenuTitleEnables And 1) > 0 _
        AndAlso Me.Cm_NextCm.Enabled
        '１ページ目左側−４
        Mn_Prev.Enabled = (pm_MenuTitleEnables And 1) > 0 _
        AndAlso Me.Cm_Prev.Enabled
        '１ページ目左側−５
        Mn_Last.Enabled = (pm_MenuTitleEnables And 1) > 0 _
        AndAlso Me.Cm_Last.Enabled
        '１ページ目左側−７
        Mn_AppendC.Enabled = (Not pm_Mode = 1) AndAlso Me.Cm_AppendC.Enabled
        '１ページ目左側−８
        Mn_SelectCm.Enabled = (Not pm_Mode = 2) AndAlso Me.Cm_SelectCm.Enabled
        '１ページ目左側−９
        Mn_Indicate.Enabled = (pm_Mode = 4) AndAlso Me.Cm_Indicate.Enabled
        '１ページ目左側−１０
        Mn_UpdateC.Enabled = (pm_Mode = 3) AndAlso Me.Cm_UpdateC.Enabled
        '２ページ目左側+AppendMenu
        Mn_Cancel.Enabled = (Not pm_InitValStatus = pm_Mode) AndAlso (Not pm_Mode = 3)
        'UndoItem
        Mn_UndoItem.Enabled = (pm_MenuTitleEnables And 32) > 0
        '
        'MenuTitle3及び5に対応するメニュー項目は存在しない
        '
        'ClearItem                       レス専用に非対応
        Mn_ClearItm.Enabled = (pm_MenuTitleEnables And 16) > 0
        'ＳＬｉｓｔ
        Mn_SList.Enabled = (pm_MenuTitleEnables And 1024) > 0 _
        AndAlso Me.Cm_SList.Enabled
        'Help
        Mn_Help.Enabled = (pm_MenuTitleEnables And 16384) > 0 _
        AndAlso Me.Cm_Help.Enabled

    End Sub

End Class
