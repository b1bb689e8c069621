''' <summary>
''' The customer master screen (得意先マスタ保守): the key 得意先コード and the customer's 15 fields.
''' Its FormBase (TokMasterMntFormBase) drives the items, commands and menus.
''' </summary>
Partial Public Class Fr_TokMasterMnt
    Inherits SyveTec.DataInputForm

    Private Const BuildStamp As String = "2006年03月06日20時47分28秒"

    Private fB As LansaTix.WorkFrame.FormBase
    Private parentFB As LansaTix.WorkFrame.FormBase
    Private Loaded As Boolean = False
    Friend MainArgs As String()
    Private FormBaseIdOfCaller As Integer
    Private FormBaseOfCaller As LansaTix.WorkFrame.FormBase

    <STAThread()> Public Shared Sub Main()
        Application.Run(My.Forms.Fr_TokMasterMnt)
    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' A child screen of pm_parentFB: its FormBase is built and its items registered while it is
    ''' the current one, then the caller's is current again.
    ''' </summary>
    Public Sub New(ByVal pm_parentFB As LansaTix.WorkFrame.FormBase)
        Me.New()
        Me.parentFB = pm_parentFB
        If Me.components Is Nothing Then
            Me.components = New System.ComponentModel.Container
        End If
        Me.fB = New TokMasterMntFormBase(Me.MainArgs, Me.parentFB, Me, Me.components, Me.Tx_Mode, Me.Tx_Message, Nothing, Nothing, BuildStamp)
        Me.FormBaseIdOfCaller = Me.fB.baseFB.CurrentFormBaseId
        Me.FormBaseOfCaller = Me.fB.baseFB.CurrentFormBase
        Me.fB.baseFB.CurrentFormBaseId = Me.fB.FormBaseId
        Me.fB.baseFB.CurrentFormBase = Me.fB
        Me.FormLoadHelper()
        Me.fB.baseFB.CurrentFormBaseId = Me.FormBaseIdOfCaller
        Me.fB.baseFB.CurrentFormBase = Me.FormBaseOfCaller
    End Sub

    Protected Overrides Function ProcessTabKey(ByVal forward As Boolean) As Boolean
        If DirectCast(Me.fB, TokMasterMntFormBase).ProcessTabKey(forward) Then
            Return True
        End If
        Return MyBase.ProcessTabKey(forward)
    End Function

    Private Sub Fr_TokMasterMnt_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        If Loaded Then
            Exit Sub
        End If
        Loaded = True
        If Me.components Is Nothing Then
            Me.components = New System.ComponentModel.Container
        End If
        If Me.fB Is Nothing Then
            Me.fB = New TokMasterMntFormBase(Me.MainArgs, Me.parentFB, Me, Me.components, Me.Tx_Mode, Me.Tx_Message, Nothing, Nothing, BuildStamp)
            Me.FormLoadHelper()
        End If
        DirectCast(Me.fB, TokMasterMntFormBase).FormLoaded()
    End Sub

    ''' <summary>
    ''' The items in the order of TokMasterMntFormBase's ii_ indexes (0 to 15), then the command
    ''' buttons and menus.
    ''' </summary>
    Private Sub FormLoadHelper()
        Dim items As Control() = {Me.Hd_得意先コード, Me.Tl_得意先名称, Me.Tl_得意先名称カナ, Me.Tl_郵便番号, _
            Me.Tl_住所1, Me.Tl_住所2, Me.Tl_電話番号, Me.Tl_Fax番号, Me.Tl_従業員コード, Me.Tl_ランク, Me.Tl_締日, _
            Me.Tl_支払月区分, Me.Tl_支払日, Me.Tl_税期間区分, Me.Tl_税端数桁区分, Me.Tl_税端数処理区分}
        Dim dmyCtl As Control
        For Each ctl As Control In items
            dmyCtl = Me.fB.ControlLoad(Me, ctl, 0)
        Next
        For i As Integer = 0 To items.Length - 1
            Me.fB.ControlSetup(items(i), i, 0)
        Next

        For Each cm As Button In New Button() {Me.Cm_AppendC, Me.Cm_DeleteCm, Me.Cm_EndCm, Me.Cm_Execute, Me.Cm_First, _
                Me.Cm_Help, Me.Cm_Indicate, Me.Cm_Last, Me.Cm_NextCm, Me.Cm_Prev, Me.Cm_SelectCm, Me.Cm_SList, Me.Cm_UpdateC}
            Me.fB.ConnectToButtonEH(cm)
        Next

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
        Me.fB.ConnectToMenuEH(Me.Mn_UndoItem, "UNDOITEM")
        Me.fB.ConnectToMenuEH(Me.Mn_UpdateC, "UPDATEC")

        DirectCast(Me.fB, TokMasterMntFormBase).SetupTwoPiece(BuildStamp)
    End Sub

    Public Function getFormBase() As LansaTix.WorkFrame.FormBase
        Return Me.fB
    End Function

    ''' <summary>
    ''' pm_MenuTitleEnables is a bit set: 1 navigation, 16 clear, 32 undo, 1024 list, 16384 help,
    ''' 32768 master. A menu item with a button of its own follows the button's state too.
    ''' </summary>
    Friend Sub SetMenuEnabled(ByVal pm_MenuTitleEnables As Integer, ByVal pm_Mode As Integer, ByVal pm_InitValStatus As Integer)
        Dim navigate As Boolean = (pm_MenuTitleEnables And 1) > 0
        Mn_DeleteCm.Enabled = (pm_Mode = 4) AndAlso Me.Cm_DeleteCm.Enabled
        Mn_First.Enabled = navigate AndAlso Me.Cm_First.Enabled
        Mn_NextCm.Enabled = navigate AndAlso Me.Cm_NextCm.Enabled
        Mn_Prev.Enabled = navigate AndAlso Me.Cm_Prev.Enabled
        Mn_Last.Enabled = navigate AndAlso Me.Cm_Last.Enabled
        Mn_AppendC.Enabled = (pm_Mode <> 1) AndAlso Me.Cm_AppendC.Enabled
        Mn_SelectCm.Enabled = (pm_Mode <> 2) AndAlso Me.Cm_SelectCm.Enabled
        Mn_Indicate.Enabled = (pm_Mode = 4) AndAlso Me.Cm_Indicate.Enabled
        Mn_UpdateC.Enabled = (pm_Mode = 3) AndAlso Me.Cm_UpdateC.Enabled
        Mn_Cancel.Enabled = (pm_InitValStatus <> pm_Mode) AndAlso (pm_Mode <> 3)
        Mn_UndoItem.Enabled = (pm_MenuTitleEnables And 32) > 0
        Mn_ClearItm.Enabled = (pm_MenuTitleEnables And 16) > 0
        Mn_SList.Enabled = (pm_MenuTitleEnables And 1024) > 0 AndAlso Me.Cm_SList.Enabled
        Mn_Help.Enabled = (pm_MenuTitleEnables And 16384) > 0 AndAlso Me.Cm_Help.Enabled
        Mn_Master.Enabled = (pm_MenuTitleEnables And 32768) > 0
    End Sub

End Class
