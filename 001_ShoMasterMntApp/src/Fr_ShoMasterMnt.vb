' Builds a ShoMasterMntFormBase for this form and registers its data controls, command buttons and
' menu items with it. The form base is created either in the parent-taking constructor or, when no
' parent was given, on the first Load. Tab handling goes to the form base first. The constructor
' and both ShowDialog overloads make this form's base the current one on the shared baseFB, then
' restore the caller's id and base. Code that reads CurrentFormBase during loading or while the
' dialog is open therefore sees this form. SetMenuEnabled derives each menu item's state from a
' bit mask, a mode value and the matching button.
Partial Public Class Fr_ShoMasterMnt
	'このFormはMDI子Formです。
	 Inherits SyveTec.DataInputForm

	Private fB As LansaTix.WorkFrame.FormBase
	Private parentFB As LansaTix.WorkFrame.FormBase
	''' <summary>
	''' Guards the Load handler so that base creation and FormLoaded run only on the first Load
	''' event.
	''' </summary>
	Private Loaded As Boolean = false
	Friend MainArgs() As String		'This is dummy. It is required in its child forms.

	''' <summary>
	''' Holds the caller's current id and base while this form's base is temporarily made current,
	''' so they can be put back afterwards.
	''' </summary>
	Dim FormBaseIdOfCaller As Integer
	Dim FormBaseOfCaller As LansaTix.WorkFrame.FormBase

	'========================================
	'                                    Main関数
	'========================================
	<STAThread()> Public Shared Sub Main()

		Application.Run(My.Forms.Fr_ShoMasterMnt)

	End Sub

	Public Sub New()

		MyBase.New()
		'この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()

	End Sub

	Public Sub New(ByVal pm_parentFB As LansaTix.WorkFrame.FormBase)

		Me.New()
		parentFB = pm_parentFB

		' The form base is handed this container, so one is created if the designer produced none.
		If components Is Nothing Then
			components = New ComponentModel.Container
		End If

		fB = New ShoMasterMntFormBase(MainArgs, parentFB, Me, components, Tx_Mode, Tx_Message, Nothing, Nothing, "2006年03月06日20時47分20秒")

    ' Saves the caller's current id and base before switching, so FormLoadHelper runs with this
    ' form's base current.
    FormBaseIdOfCaller = fB.baseFB.CurrentFormBaseId
    FormBaseOfCaller = fB.baseFB.CurrentFormBase

    fB.baseFB.CurrentFormBaseId = fB.FormBaseId
    fB.baseFB.CurrentFormBase = fB

    FormLoadHelper()

    ' Restores the caller's id and base, leaving the shared current-base state as it was before
    ' construction.
    fB.baseFB.CurrentFormBaseId = FormBaseIdOfCaller
    fB.baseFB.CurrentFormBase = FormBaseOfCaller

	End Sub
  '========================================
  '                                        ShowDialog処理
  '        パラメータ有のForm
  '========================================
  Overloads Function ShowDialog() As DialogResult
    ' Without a form base, which happens after the parameterless constructor if no Load has run
    ' yet, the plain dialog is shown. Load then creates the base.
    If fB Is Nothing Then	
      Return MyBase.ShowDialog()
    End If
    fB.baseFB.CurrentFormBase.MakeItemsCoherent()

    ' When there is no parent, these defaults apply: -1 and this form's own base. In that case,
    ' this form's base stays current after the dialog closes.
    FormBaseIdOfCaller = -1
    FormBaseOfCaller = fB
    If Not parentFB Is Nothing Then FormBaseIdOfCaller = parentFB.baseFB.CurrentFormBaseId
    If Not parentFB Is Nothing Then FormBaseOfCaller = parentFB.baseFB.CurrentFormBase
    If Not fB Is Nothing Then fB.baseFB.CurrentFormBaseId = fB.FormBaseId
    If Not fB Is Nothing Then fB.baseFB.CurrentFormBase = fB
    ' Blocks until the dialog closes. The restore below runs only after that.
    Dim ret As DialogResult = MyBase.ShowDialog
    fB.baseFB.CurrentFormBaseId = FormBaseIdOfCaller
    fB.baseFB.CurrentFormBase = FormBaseOfCaller
    Return ret
  End Function

  Overloads Function ShowDialog(ByVal owner As System.Windows.Forms.IWin32Window) As DialogResult
    If fB Is Nothing Then	
      Return MyBase.ShowDialog(owner)
    End If
    fB.baseFB.CurrentFormBase.MakeItemsCoherent()

    FormBaseIdOfCaller = -1
    FormBaseOfCaller = fB
    If Not parentFB Is Nothing Then FormBaseIdOfCaller = parentFB.baseFB.CurrentFormBaseId
    If Not parentFB Is Nothing Then FormBaseOfCaller = parentFB.baseFB.CurrentFormBase
    If Not fB Is Nothing Then fB.baseFB.CurrentFormBaseId = fB.FormBaseId
    If Not fB Is Nothing Then fB.baseFB.CurrentFormBase = fB
    Dim ret As DialogResult = MyBase.ShowDialog(owner)
    fB.baseFB.CurrentFormBaseId = FormBaseIdOfCaller
    fB.baseFB.CurrentFormBase = FormBaseOfCaller
    Return ret
  End Function

  Protected Overrides Function ProcessTabKey(ByVal forward As Boolean) As Boolean
    ' The form base gets the first chance at the key. True from it suppresses the standard focus
    ' move.
    If DirectCast(fB, ShoMasterMntFormBase).ProcessTabKey(forward) Then
      Return True
    End If
    Return MyBase.ProcessTabKey(forward)
  End Function
  '====================================
  '                                        Form_Load
  '        子ComponentのLoad後に実行される
  '====================================
  Private Sub Fr_ShoMasterMnt_Load(eventSender As Object, _
                               eventArgs As EventArgs) _
            Handles MyBase.Load

    If Loaded Then 	
      Return	
    End If
    Loaded = True

    If components Is Nothing Then _
      components = new ComponentModel.Container
    ' This is the parameterless-constructor path. Here the base is created without switching the
    ' current id and base around FormLoadHelper.
    If fB Is Nothing Then	
      fB = New ShoMasterMntFormBase(MainArgs, parentFB, Me, components, Tx_Mode, Tx_Message, Nothing, Nothing, "2006年03月06日20時47分20秒")
    
      FormLoadHelper()	
    End If	
    ' Runs once per form, whichever path created the base.
    DirectCast(fB, ShoMasterMntFormBase).FormLoaded()	
  End Sub
  Private Sub FormLoadHelper()
    Dim form As Control

    ' ControlLoad call for Data Items
		form = fB.ControlLoad(Me, Hd_商品コード, 0)
		form = fB.ControlLoad(Me, Tl_商品名称, 0)
		form = fB.ControlLoad(Me, Tl_単位, 0)
		form = fB.ControlLoad(Me, Tl_税率コード, 0)
		form = fB.ControlLoad(Me, Tl_税率名称, 0)
		form = fB.ControlLoad(Me, Tl_数量入力可否区分, 0)
		form = fB.ControlLoad(Me, Tl_数量入力可否区分名称, 0)
		form = fB.ControlLoad(Me, Tl_単価A, 0)
		form = fB.ControlLoad(Me, Tl_単価B, 0)
		form = fB.ControlLoad(Me, Tl_単価C, 0)

		fB.ControlSetup(Hd_商品コード, 0, 0)
		fB.ControlSetup(Tl_商品名称, 1, 0)
		fB.ControlSetup(Tl_単位, 2, 0)
		fB.ControlSetup(Tl_税率コード, 3, 0)
		fB.ControlSetup(Tl_税率名称, 4, 0)
		fB.ControlSetup(Tl_数量入力可否区分, 5, 0)
		fB.ControlSetup(Tl_数量入力可否区分名称, 6, 0)
		fB.ControlSetup(Tl_単価A, 7, 0)
		fB.ControlSetup(Tl_単価B, 8, 0)
		fB.ControlSetup(Tl_単価C, 9, 0)


    ' ConnectToButtonEH call for Command Buttons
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
    	
		' ConnectToMenuEH call for Command Menus
		fB.ConnectToMenuEH(Mn_AboutDialog, "ABOUTDIALOG")
		fB.ConnectToMenuEH(Mn_AppendC, "APPENDC")
		fB.ConnectToMenuEH(Mn_Cancel, "CANCEL")
		fB.ConnectToMenuEH(Mn_ClearItm, "CLEARITM")
		fB.ConnectToMenuEH(Mn_DeleteCm, "DELETECM")
		fB.ConnectToMenuEH(Mn_EndCm, "ENDCM")
		fB.ConnectToMenuEH(Mn_Execute, "EXECUTE")
		fB.ConnectToMenuEH(Mn_First, "FIRST")
		fB.ConnectToMenuEH(Mn_Help, "HELP")
		fB.ConnectToMenuEH(Mn_Indicate, "INDICATE")
		fB.ConnectToMenuEH(Mn_Last, "LAST")
		fB.ConnectToMenuEH(Mn_MenuTitle1, "MENUTITLE1")
		fB.ConnectToMenuEH(Mn_MenuTitle2, "MENUTITLE2")
		fB.ConnectToMenuEH(Mn_MenuTitle3, "MENUTITLE3")
		fB.ConnectToMenuEH(Mn_MenuTitle4, "MENUTITLE4")
		fB.ConnectToMenuEH(Mn_MenuTitle5, "MENUTITLE5")
		fB.ConnectToMenuEH(Mn_NextCm, "NEXTCM")
		fB.ConnectToMenuEH(Mn_Prev, "PREV")
		fB.ConnectToMenuEH(Mn_SelectCm, "SELECTCM")
		fB.ConnectToMenuEH(Mn_SList, "SLIST")
		fB.ConnectToMenuEH(Mn_UndoItem, "UNDOITEM")
		fB.ConnectToMenuEH(Mn_UpdateC, "UPDATEC")

    ' Runs after every control, button and menu item is registered.
    DirectCast(fB, ShoMasterMntFormBase).SetupTwoPiece("2006年03月06日20時47分20秒")
  End Sub
	Public Function getFormBase() As LansaTix.WorkFrame.FormBase
		Return fB
	End Function
#Region " メニュー項目の描画 "

	Friend Sub SetMenuEnabled(ByVal pm_MenuTitleEnables as Integer, ByVal pm_Mode As Integer, _
														ByVal pm_InitValStatus as Integer)

		' Delete is available only in mode 4, and only while its button is enabled.
		Mn_DeleteCm.Enabled = (pm_Mode = 4 AndAlso Cm_DeleteCm.Enabled)

		' Bit 1 of the mask gates all four navigation items. For example, a mask of 1041
		' (1024+16+1) enables navigation, ClearItm and SList, subject to their buttons, but leaves
		' UndoItem disabled.
		Mn_First.Enabled = ((pm_MenuTitleEnables and 1) > 0 andalso Cm_First.Enabled)
		Mn_NextCm.Enabled = ((pm_MenuTitleEnables and 1) > 0 andalso Cm_NextCm.Enabled)
		Mn_Prev.Enabled = ((pm_MenuTitleEnables and 1) > 0 andalso Cm_Prev.Enabled)
		Mn_Last.Enabled = ((pm_MenuTitleEnables and 1) > 0 andalso Cm_Last.Enabled)

		Mn_AppendC.Enabled = (pm_Mode <> 1 AndAlso Cm_AppendC.Enabled)	' 追加
		Mn_SelectCm.Enabled = (pm_Mode <> 2 AndAlso Cm_SelectCm.Enabled)		' 選択
		Mn_Indicate.Enabled = (pm_Mode = 4 AndAlso Cm_Indicate.Enabled)	' 照会
		Mn_UpdateC.Enabled = (pm_Mode = 3 AndAlso Cm_UpdateC.Enabled)		' 更新
		' Cancel depends on the mode and the initial status, not on a button. An initial status of
		' 4 with mode 2 enables it; mode 3 always disables it.
		Mn_Cancel.Enabled = (pm_InitValStatus <> pm_Mode AndAlso pm_Mode <> 3)

		' UndoItem and ClearItm follow bits 32 and 16 alone, with no matching button check.
		Mn_UndoItem.Enabled = ((pm_MenuTitleEnables and 32) > 0)
		Mn_ClearItm.Enabled = ((pm_MenuTitleEnables and 16) > 0)

		' SList and Help need both their bit (1024 or 16384) and an enabled button.
		Mn_SList.Enabled = ((pm_MenuTitleEnables and 1024) > 0 andalso Cm_SList.Enabled)
		Mn_Help.Enabled = ((pm_MenuTitleEnables and 16384) > 0	andalso Cm_Help.Enabled)	' ヘルプ

	End Sub
#End Region

  End Class 
