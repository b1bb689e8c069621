Option Strict On
Option Explicit On

Imports LansaTix.WorkFrame

''' <summary>
''' The staff master's FormBase, in both of its pieces: the local one the form builds (commands,
''' menus, help, prompt, list) and the central one CentralMain builds from this class by name
''' (VerifyAndInitialize; the item check and the record actions on TanMasterMnt). Items: the key
''' Hd_従業員コード (0) and Tl_従業員氏名 (1), Tl_従業員氏名カナ (2); no body.
''' </summary>
Public Class TanMasterMntFormBase
    Inherits LansaTix.WorkFrame.FormBase

    Friend aeBase As Hanbai.HanbaiMsgLib

    Private bi_tanMasterMnt As TanMasterMnt
    Private bi_従業員コード As TanMasterMnt_従業員コード

    Private myFormInstance As Fr_TanMasterMnt
    Private Initialized As Boolean

    Friend Shared ReadOnly ii_従業員コード As New IntegerHdTl(0)
    Friend Shared ReadOnly ii_従業員氏名 As New StringHdTl(1)
    Friend Shared ReadOnly ii_従業員氏名カナ As New StringHdTl(2)

    Private Const DATETIME As String = "2006年03月06日20時47分11秒"

    Protected Overrides Function k7(ByVal pm_Bytes As Byte()) As Byte()
        Return aeBase.AE_DoUpDownBytes(Me, pm_Bytes)
    End Function

#Region "ItemAction"

    ''' <summary>
    ''' Command buttons, by control name (as in the other programs' FormBases).
    ''' </summary>
    Protected Overrides Sub km(ByVal pm_CtrlName As String)
        Dim o_ModeRtn As Integer = 0

        If pm_CtrlName.Equals("CM_APPENDC") Then
            Me.ButtonClick = True
            o_ModeRtn = Me.mv(1)
            Me.NeglectLostFocusCheck = False
            Me.SetCursor(o_ModeRtn)
        ElseIf pm_CtrlName.Equals("CM_DELETECM") Then
            Me.ButtonClick = True
            o_ModeRtn = Me.mv(12)
            Me.NeglectLostFocusCheck = False
            Me.SetCursor(o_ModeRtn)
        ElseIf pm_CtrlName.Equals("CM_ENDCM") Then
            Me.ButtonClick = True
            Me.NeglectLostFocusCheck = True
            o_ModeRtn = Me.mv(16)
            Me.NeglectLostFocusCheck = False
            Me.SetCursor(0)
        ElseIf pm_CtrlName.Equals("CM_EXECUTE") Then
            Me.ButtonClick = True
            If Me.Executing = False Then
                Me.Executing = True
                Me.ExplicitExec = True
                o_ModeRtn = Me.mv(18)
                Me.ExplicitExec = False
                Me.Executing = False
            End If
            Me.NeglectLostFocusCheck = False
            Me.SetCursor(o_ModeRtn)
        ElseIf pm_CtrlName.Equals("CM_FIRST") Then
            Me.ButtonClick = True
            o_ModeRtn = Me.mv(20)
            Me.NeglectLostFocusCheck = False
            Me.SetCursor(o_ModeRtn)
        ElseIf pm_CtrlName.Equals("CM_HELP") Then
            Me.ButtonClick = True
            o_ModeRtn = Me.mv(23)
            Me.NeglectLostFocusCheck = False
            Me.SetCursor(0)
        ElseIf pm_CtrlName.Equals("CM_INDICATE") Then
            Me.ButtonClick = True
            o_ModeRtn = Me.mv(24)
            Me.NeglectLostFocusCheck = False
            Me.SetCursor(o_ModeRtn)
        ElseIf pm_CtrlName.Equals("CM_LAST") Then
            Me.ButtonClick = True
            o_ModeRtn = Me.mv(27)
            Me.NeglectLostFocusCheck = False
            Me.SetCursor(o_ModeRtn)
        ElseIf pm_CtrlName.Equals("CM_NEXTCM") Then
            Me.ButtonClick = True
            o_ModeRtn = Me.mv(29)
            Me.NeglectLostFocusCheck = False
            Me.SetCursor(1)
        ElseIf pm_CtrlName.Equals("CM_PREV") Then
            Me.ButtonClick = True
            o_ModeRtn = Me.mv(34)
            Me.NeglectLostFocusCheck = False
            Me.SetCursor(1)
        ElseIf pm_CtrlName.Equals("CM_SELECTCM") Then
            Me.ButtonClick = True
            o_ModeRtn = Me.mv(39)
            Me.NeglectLostFocusCheck = False
            Me.SetCursor(o_ModeRtn)
        ElseIf pm_CtrlName.Equals("CM_SLIST") Then
            Me.ButtonClick = True
            Me.KeyDownMode = Me.Mode
            o_ModeRtn = Me.mv(42)
            Me.NeglectLostFocusCheck = False
            If Me.SListPx >= 0 OrElse Me.CheckCode <> 0 Then
                Me.SetCursor(0)
            End If
        ElseIf pm_CtrlName.Equals("CM_UPDATEC") Then
            Me.ButtonClick = True
            o_ModeRtn = Me.mv(45)
            Me.NeglectLostFocusCheck = False
            Me.SetCursor(o_ModeRtn)
        End If
    End Sub

    ''' <summary>
    ''' Menus: those with a button of their own click it; nothing runs while the form is not
    ''' operable or the program is prohibited.
    ''' </summary>
    Protected Overrides Sub ko(ByVal pm_Menu As Object)
        Dim o_ModeRtn As Integer = 0
        If Me.Operable = False OrElse Me.Prohibited Then
            Exit Sub
        End If
        Dim f As Fr_TanMasterMnt = Me.myFormInstance

        If pm_Menu Is f.Mn_AboutDialog Then
            Me.WorkBool = Me.bi_tanMasterMnt.AboutDialog_GetEvent(Me)
        ElseIf pm_Menu Is f.Mn_AppendC Then
            f.Cm_AppendC.PerformClick()
        ElseIf pm_Menu Is f.Mn_Cancel Then
            If Me.Mode = 3 Then
                Me.aeBase.AE_Beep()
                Me.SetCursor(0)
                Exit Sub
            End If
            o_ModeRtn = Me.mv(2)
            If o_ModeRtn = 1 Then
                Me.SetCursor(1)
            End If
        ElseIf pm_Menu Is f.Mn_ClearItm Then
            o_ModeRtn = Me.mv(5)
            Me.SetCursor(0)
        ElseIf pm_Menu Is f.Mn_DeleteCm Then
            f.Cm_DeleteCm.PerformClick()
        ElseIf pm_Menu Is f.Mn_EndCm Then
            f.Cm_EndCm.PerformClick()
        ElseIf pm_Menu Is f.Mn_Execute Then
            f.Cm_Execute.PerformClick()
        ElseIf pm_Menu Is f.Mn_First Then
            f.Cm_First.PerformClick()
        ElseIf pm_Menu Is f.Mn_Help Then
            f.Cm_Help.PerformClick()
        ElseIf pm_Menu Is f.Mn_Indicate Then
            f.Cm_Indicate.PerformClick()
        ElseIf pm_Menu Is f.Mn_Last Then
            f.Cm_Last.PerformClick()
        ElseIf pm_Menu Is f.Mn_MenuTitle1 OrElse pm_Menu Is f.Mn_MenuTitle2 OrElse pm_Menu Is f.Mn_MenuTitle3 _
                OrElse pm_Menu Is f.Mn_MenuTitle4 OrElse pm_Menu Is f.Mn_MenuTitle5 Then
            o_ModeRtn = Me.mv(46)
        ElseIf pm_Menu Is f.Mn_NextCm Then
            f.Cm_NextCm.PerformClick()
        ElseIf pm_Menu Is f.Mn_Prev Then
            f.Cm_Prev.PerformClick()
        ElseIf pm_Menu Is f.Mn_SelectCm Then
            f.Cm_SelectCm.PerformClick()
        ElseIf pm_Menu Is f.Mn_SList Then
            f.Cm_SList.PerformClick()
        ElseIf pm_Menu Is f.Mn_UndoItem Then
            o_ModeRtn = Me.mv(44)
        ElseIf pm_Menu Is f.Mn_UpdateC Then
            f.Cm_UpdateC.PerformClick()
        End If
    End Sub

#End Region

#Region "Hooks: local piece"

    Protected Overrides Function gg() As Boolean
        Return Me.bi_tanMasterMnt.AppendChk(Me)
    End Function

    Protected Overrides Function ge() As Integer
        Return Me.bi_tanMasterMnt.Close()
    End Function

    Protected Overrides Function gn() As Boolean
        Return Me.bi_tanMasterMnt.Indicate(Me)
    End Function

    Protected Overrides Sub kq()
        Me.myFormInstance.SetMenuEnabled(Me.mu(), Mode, Me.InitValStatus)
    End Sub

    Protected Overrides Function g4() As Boolean
        Return True
    End Function

    Protected Overrides Function gu() As Integer
        Return Me.bi_tanMasterMnt.SelectFh(Me)
    End Function

    Protected Overrides Function gz() As Boolean
        Return Me.bi_tanMasterMnt.UpdateChk(Me)
    End Function

    Protected Overrides Sub j3()
        If Me.Qx = 0 Then
            Me.WorkBool = Me.bi_従業員コード.Help(Me)
        Else
            MyBase.j3()
        End If
    End Sub

    Protected Overrides Function i9() As Boolean
        Me.WorkBool = Me.bi_従業員コード.TanMasterMnt_従業員コード_Open(Me)
        Return MyBase.i9
    End Function

    Protected Overrides Function ix() As String
        If Me.Qx = 0 Then
            Return Me.bi_従業員コード.Prompt(Me)
        End If
        Return MyBase.ix
    End Function

    Protected Overrides Function i3(ByVal p1 As Integer, ByVal p9 As Object) As Boolean
        If Me.Qx = 0 Then
            Me.bi_従業員コード.Response(Me, p1)
        End If
        Return True
    End Function

    Protected Overrides Function ij() As Object
        If Me.Qx = 0 Then
            Return Me.bi_従業員コード.TanMasterMnt_従業員コード_Slist(Me, Me.nm(0))
        End If
        Return MyBase.ij
    End Function

#End Region

#Region "Hooks: central piece"

    Protected Overrides Function il() As Integer
        If Me.Qx = 0 Then
            Return Me.bi_従業員コード.TanMasterMnt_従業員コード_Check(Me, Me.mg(Me.sy))
        End If
        Return MyBase.il
    End Function

    Protected Overrides Function h5() As Boolean
        Return Me.bi_tanMasterMnt.OpenALcl(Me)
    End Function

    Protected Overrides Function h4() As Boolean
        Return Me.bi_tanMasterMnt.CloseBLcl()
    End Function

    Protected Overrides Function h2(ByVal p9 As Object) As Object
        Return Me.bi_tanMasterMnt.Central(Me, p9)
    End Function

    Protected Overrides Function gf() As Integer
        Return Me.bi_tanMasterMnt.Append(Me)
    End Function

    Protected Overrides Function gh() As Integer
        Return Me.bi_tanMasterMnt.Current(Me)
    End Function

    Protected Overrides Function gi() As Integer
        Return Me.bi_tanMasterMnt.Delete(Me)
    End Function

    Protected Overrides Function gl() As Integer
        Return Me.bi_tanMasterMnt.First(Me)
    End Function

    Protected Overrides Function gr() As Integer
        Return Me.bi_tanMasterMnt.Last(Me)
    End Function

    Protected Overrides Function gs() As Integer
        Return Me.bi_tanMasterMnt.NextFh(Me)
    End Function

    Protected Overrides Function gt() As Integer
        Return Me.bi_tanMasterMnt.Prev(Me)
    End Function

    Protected Overrides Function gy() As Integer
        Return Me.bi_tanMasterMnt.Update(Me)
    End Function

#End Region

#Region "TanMasterMntFormBase"

    ''' <summary>
    ''' The local piece, built by Fr_TanMasterMnt.
    ''' </summary>
    Friend Sub New(ByVal pm_MainArgs() As String, ByVal pm_parentFB As LansaTix.WorkFrame.FormBase, ByVal pm_form As Fr_TanMasterMnt, _
                   ByVal pm_Container As System.ComponentModel.IContainer, ByVal pm_ModeBar As Control, ByVal pm_StatusBar As Control, _
                   ByVal pm_Scrl As VScrollBar, ByVal pm_EScrl As VScrollBar, ByVal pm_DateTime As String)
        MyBase.New(pm_parentFB, pm_form, pm_Container, pm_ModeBar, pm_StatusBar, pm_Scrl, pm_EScrl)
        Try
            Me.MainArgs = pm_MainArgs
            Me.myFormInstance = pm_form
            Me.RunOptionLocalPiece = True
            Me.ActiveBlockNo = -1
            Me.MainFormObj = "FR_TANMASTERMNT"
            Me.SelValid = False
            Me.ArrowLimit = False
            Me.AL = False
            If Me.DefineScreen(pm_DateTime) Then
                Me.nq()
            Else
                Call aeBase.AE_MsgLibrary(Me, "VersionError", String.Empty)
                Call Me.nn()
            End If
        Catch ex As Exception
            Me.ni(ex)
        Finally
            Me.baseFB.CurrentFormBaseId = Me.SavedFormBaseId
            Me.baseFB.CurrentFormBase = Me.SavedFormBase
        End Try
    End Sub

    ''' <summary>
    ''' The central piece, built by CentralMain's Communicator from this class's name; set up by
    ''' VerifyAndInitialize.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' What both pieces set alike: the layout (1 head item, no body, 2 tail items), the hook
    ''' placement, the version check and the items. False when the version check failed.
    ''' </summary>
    Private Function DefineScreen(ByVal pm_DateTime As String) As Boolean
        Me.PxDe = 0
        Me.PxEDe = 0
        Me.MainForm = String.Empty
        Me.MyTitle = "担当者マスタ保守"
        Me.MyTool = "MANDALA.net 2005 V8"
        Me.aeBase = New Hanbai.HanbaiMsgLib(Me)
        Me.n5(0, 0, 0, 0, 1, 0, 0, 0, 0, 0)
        Me.nj(1, 0, 0, 2, 1, 1, 1, 3)
        Me.Operable = False
        Me.AppType = "EU"
        Me.kz(1275092992, 374612861, 2071422, 2944)
        Me.RunOptionSpecSubID = ""
        ' The hook placement of the two-piece programs (local L, central C), as Uriage's.
        Me.za = "-LLLCLC--L-CL--CCCCCL----------------CCC-C"
        Me.zb = "L--LLL-LC--------------C-M-M----------LM"
        ' Per item: 従業員コード is checked centrally (K) and has help, prompt, response and list.
        Me.zn = "K"
        Me.zc = "RR-R"
        Me.zf = "ii-i"
        Me.zq = "h"
        Me.z8 = "p"
        Me.zw = "R"
        Me.z4 = "S"
        Me.MaxBlockNo = 1
        Me.MainFormFile = "FR_TANMASTERMNT.DESIGNER.VB"
        Call Me.n2(Me.aeBase.COLOR_BrightON, Me.aeBase.COLOR_Incomplete, _
           Me.aeBase.COLOR_CheckError, Me.aeBase.COLOR_RelCheck, _
           Me.aeBase.COLOR_Checked, Me.aeBase.COLOR_Indicator, _
           Me.aeBase.COLOR_NormalBack, Me.aeBase.COLOR_PromptStatus, _
           Me.aeBase.COLOR_ErrorStatus)
        If pm_DateTime.Equals(DATETIME) = False OrElse Me.n1().Equals("V8.60.25") = False Then
            Return False
        End If
        Call Me.n9("TanMasterMnt")

        Me.n3(0, "Hd_従業員コード 3300 intg 4 - M R N 0D- - - 1 N 4 C N ", 0)
        Me.n3(1, "Tl_従業員氏名 3003 name 32 - M L N NH- - - 1 N 32 C N ", 1)
        Me.n3(2, "Tl_従業員氏名カナ 2002 name 32 - M L N KH- - - 1 N 32 C N ", 2)
        Return True
    End Function

    Public Overrides Function VerifyAndInitialize(ByVal pm_stream As IO.MemoryStream) As String
        If Initialized Then
            Return String.Empty
        End If
        Initialized = True
        Try
            Dim ws As New IO.BinaryReader(pm_stream)
            If Not Me.DefineScreen(Me.DeSerializeString(ws)) Then
                Return "バージョンレベルなどが異なるので､ プログラムの再合成とビルドが必要です。"
            End If
            If Me.parentFB Is Nothing Then
                Me.n8(New TanMasterMntCommon(Me))
            End If
            Me.DeSerializeInteger(ws)
            Me.CreateHooks()
            Me.initializeCentralSideCtl(True)
            Return CentralHookException
        Catch ex As Exception
            Me.ni(ex)
            Return Nothing
        Finally
            Me.baseFB.CurrentFormBaseId = Me.SavedFormBaseId
            Me.baseFB.CurrentFormBase = Me.SavedFormBase
        End Try
    End Function

    Private Sub CreateHooks()
        Me.bi_tanMasterMnt = New TanMasterMnt
        Me.myFormHook = Me.bi_tanMasterMnt
        Me.bi_従業員コード = New TanMasterMnt_従業員コード
    End Sub

    Friend Function ProcessTabKey(ByVal forward As Boolean) As Boolean
        Return Me.tk(forward)
    End Function

    ''' <summary>
    ''' Second stage of the local piece: the common, the hooks, the start of the program, then the
    ''' central piece (loaded by CentralMain from this program's assembly).
    ''' </summary>
    Friend Sub SetupTwoPiece(ByVal pm_DateTime As String)
        Dim ReturnValue As String
        Try
            Call Me.ns("現状", 0, 0)
            If Me.parentFB Is Nothing Then
                Call Me.n8(New TanMasterMntCommon(Me))
            End If
            Me.CreateHooks()
            Try
                Me.WorkBool = Me.bi_tanMasterMnt.BeginPrg(Me)
            Catch ex As Exception
                Call Me.k1(113, ex)
            End Try

            Call aeBase.AE_StartUp(Me)

            Dim o_FormLoadLabel As String
            If Me.parentFB Is Nothing Then
                o_FormLoadLabel = "CentralLoad"
                ReturnValue = Me.nv(Me.GetType.Assembly.GetName.Name, Me.GetType.FullName, pm_DateTime)
            Else
                o_FormLoadLabel = "CentralFormLoad"
                ReturnValue = Me.nu(Me.GetType.FullName, Me.parentFB.FormBaseId, pm_DateTime)
            End If
            If ReturnValue IsNot Nothing AndAlso ReturnValue.Length <> 0 Then
                If ReturnValue.IndexOf("EmergencyExit") >= 0 Then
                    Call Me.nn()
                ElseIf Me.k2(2, Nothing, ReturnValue) = 0 Then
                    Call Me.aeBase.AE_MsgLibrary(Me, o_FormLoadLabel, ReturnValue)
                End If
            End If
            Me.FormWidth = Me.myFormInstance.Width
            Me.FormHeight = Me.myFormInstance.Height
        Catch ex As Exception
            Call Me.ni(ex)
        End Try
    End Sub

    Friend Sub FormLoaded()
        Me.TimerStartUp = True
        If Me.SilentBatch Then
            Me.nk(Me.myTimer, Nothing)
        End If
        Me.myTimer.Interval = 10
        Me.myTimer.Enabled = True
    End Sub

    Protected Overrides Sub ke()
        aeBase.AE_Exit(Me)
    End Sub

    Protected Overrides Function ka(ByVal pm_Char As Char, ByVal pm_KeyInOkClass As Short) As Boolean
        If Me.Mode = 3 Then
            Return False
        End If
        Return aeBase.AE_KeyInOkChar(Me, pm_Char, pm_KeyInOkClass)
    End Function

    Protected Overrides Function kg(ByVal pm_owner As IWin32Window, ByVal pm_Message As String, ByVal pm_MsgStyle As MsgBoxStyle, ByVal pm_MsgTitle As String, ByVal pm_auxiliary As Object) As MsgBoxResult
        Return aeBase.AE_MsgBox(pm_owner, pm_Message, pm_MsgStyle, pm_MsgTitle, pm_auxiliary)
    End Function

    Protected Overrides Function kc(ByVal pm_MsgCode As String) As Boolean
        Return aeBase.AE_MsgLibrary(Me, pm_MsgCode, String.Empty)
    End Function

    Protected Overrides Sub k6()
        aeBase.AE_Beep()
    End Sub

    Protected Overrides Function k2(ByVal pm_LogCode As Integer, ByVal pm_ex As Exception, ByVal pm_LogMsg As String) As Integer
        Return aeBase.AE_Log(Me, pm_LogCode, pm_ex, pm_LogMsg)
    End Function

    Protected Overrides Sub k3(ByVal pm_DebugMessage As String)
        aeBase.AE_Debug(Me, pm_DebugMessage)
    End Sub

#End Region

End Class
