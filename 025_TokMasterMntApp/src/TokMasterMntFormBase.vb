Option Strict On
Option Explicit On

Imports LansaTix.WorkFrame

''' <summary>
''' The customer master's FormBase, in both of its pieces: the local one Fr_TokMasterMnt builds
''' (commands, menus, local checks, help, prompt, lists, the master of 担当者コード) and the central one
''' CentralMain builds from this class by name (VerifyAndInitialize; the key check and the record
''' actions on TokMasterMnt). Items: the key Hd_得意先コード (0) and 15 tail items (1 to 15); no body.
''' </summary>
Public Class TokMasterMntFormBase
    Inherits LansaTix.WorkFrame.FormBase

    Friend aeBase As Hanbai.HanbaiMsgLib

    Private bi_tokMasterMnt As TokMasterMnt
    Private bi_得意先コード As TokMasterMnt_得意先コード
    Private bi_得意先名称 As Hanbai.Item.得意先名称
    Private bi_郵便番号 As Hanbai.Item.郵便番号
    Private bi_電話番号 As Hanbai.Item.電話番号
    Private bi_従業員コード As Hanbai.Item.従業員コード
    Private bi_ランク As Hanbai.Item.ランク
    Private bi_締日 As Hanbai.Item.締日
    Private bi_支払月区分 As Hanbai.Item.支払月区分
    Private bi_支払日 As Hanbai.Item.支払日
    Private bi_税期間区分 As Hanbai.Item.税期間区分
    Private bi_税端数桁区分 As Hanbai.Item.税端数桁区分
    Private bi_税端数処理区分 As Hanbai.Item.税端数処理区分

    Private myFormInstance As Fr_TokMasterMnt
    Private Initialized As Boolean

    Friend Shared ReadOnly ii_得意先コード As New StringHdTl(0)
    Friend Shared ReadOnly ii_得意先名称 As New StringHdTl(1)
    Friend Shared ReadOnly ii_得意先名称カナ As New StringHdTl(2)
    Friend Shared ReadOnly ii_郵便番号 As New StringHdTl(3)
    Friend Shared ReadOnly ii_住所1 As New StringHdTl(4)
    Friend Shared ReadOnly ii_住所2 As New StringHdTl(5)
    Friend Shared ReadOnly ii_電話番号 As New StringHdTl(6)
    Friend Shared ReadOnly ii_Fax番号 As New StringHdTl(7)
    Friend Shared ReadOnly ii_従業員コード As New IntegerHdTl(8)
    Friend Shared ReadOnly ii_ランク As New StringHdTl(9)
    Friend Shared ReadOnly ii_締日 As New IntegerHdTl(10)
    Friend Shared ReadOnly ii_支払月区分 As New IntegerHdTl(11)
    Friend Shared ReadOnly ii_支払日 As New IntegerHdTl(12)
    Friend Shared ReadOnly ii_税期間区分 As New IntegerHdTl(13)
    Friend Shared ReadOnly ii_税端数桁区分 As New IntegerHdTl(14)
    Friend Shared ReadOnly ii_税端数処理区分 As New IntegerHdTl(15)

    Private Const DATETIME As String = "2006年03月06日20時47分28秒"

    ''' <summary>
    ''' The items, in the order of the ii_ indexes: 得意先コード is entered in append and select mode,
    ''' 得意先名称 is required, the rest is optional.
    ''' </summary>
    Private Shared ReadOnly Items As String() = { _
        "Hd_得意先コード 3300 code 8 - A L N ADU - - 1 N 8 C N", _
        "Tl_得意先名称 3003 name 40 - M L N NH- - - 1 N 40 C N", _
        "Tl_得意先名称カナ 2002 name 40 - M L N KH- - - 1 N 40 C N", _
        "Tl_郵便番号 2002 code 8 - A L N AD- - - 1 N 8 C N", _
        "Tl_住所1 2002 name 40 - M L N NH- - - 1 N 40 C N", _
        "Tl_住所2 2002 name 40 - M L N NH- - - 1 N 40 C N", _
        "Tl_電話番号 2002 code 20 - A L N AD- - - 1 N 20 C N", _
        "Tl_Fax番号 2002 code 20 - A L N AD- - - 1 N 20 C N", _
        "Tl_従業員コード 2002 intg 4 - A R N 0D- - - 1 N 4 C N", _
        "Tl_ランク 2002 code 1 - A L N ADU - - 1 N 1 C N", _
        "Tl_締日 2002 intg 2 - A R N 0D- - - 1 N 2 C N", _
        "Tl_支払月区分 2002 intg 2 - A R N 0D- - - 1 N 2 C N", _
        "Tl_支払日 2002 intg 2 - A R N 0D- - - 1 N 2 C N", _
        "Tl_税期間区分 2002 intg 1 - A R N 0D- - - 1 N 1 C N", _
        "Tl_税端数桁区分 2002 intg 1 - A R N 0D- - - 1 N 1 C N", _
        "Tl_税端数処理区分 2002 intg 1 - A R N 0D- - - 1 N 1 C N"}

    Protected Overrides Function k7(ByVal pm_Bytes As Byte()) As Byte()
        Return aeBase.AE_DoUpDownBytes(Me, pm_Bytes)
    End Function

#Region "ItemAction"

    ''' <summary>
    ''' Command buttons, by control name (as in the other programs' FormBases).
    ''' </summary>
    Protected Overrides Sub km(ByVal pm_CtrlName As String)
        Dim o_ModeRtn As Integer = 0

        If pm_CtrlName.Equals("CM_ENDCM") Then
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
        ElseIf pm_CtrlName.Equals("CM_HELP") Then
            Me.ButtonClick = True
            o_ModeRtn = Me.mv(23)
            Me.NeglectLostFocusCheck = False
            Me.SetCursor(0)
        ElseIf pm_CtrlName.Equals("CM_SLIST") Then
            Me.ButtonClick = True
            Me.KeyDownMode = Me.Mode
            o_ModeRtn = Me.mv(42)
            Me.NeglectLostFocusCheck = False
            If Me.SListPx >= 0 OrElse Me.CheckCode <> 0 Then
                Me.SetCursor(0)
            End If
        Else
            ' 追加 1, 削除 12, 先頭 20, 表示 24, 末尾 27, 次 29, 前 34, 選択 39, 更新 45
            Dim op As Integer = Array.IndexOf(New String() {"CM_APPENDC", "CM_DELETECM", "CM_FIRST", "CM_INDICATE", "CM_LAST", _
                "CM_NEXTCM", "CM_PREV", "CM_SELECTCM", "CM_UPDATEC"}, pm_CtrlName)
            If op < 0 Then
                Exit Sub
            End If
            Me.ButtonClick = True
            o_ModeRtn = Me.mv((New Integer() {1, 12, 20, 24, 27, 29, 34, 39, 45})(op))
            Me.NeglectLostFocusCheck = False
            If pm_CtrlName.Equals("CM_NEXTCM") OrElse pm_CtrlName.Equals("CM_PREV") Then
                Me.SetCursor(1)
            Else
                Me.SetCursor(o_ModeRtn)
            End If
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
        Dim f As Fr_TokMasterMnt = Me.myFormInstance

        If pm_Menu Is f.Mn_AboutDialog Then
            Me.WorkBool = Me.bi_tokMasterMnt.AboutDialog_GetEvent(Me)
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
        ElseIf pm_Menu Is f.Mn_Master Then
            o_ModeRtn = Me.mv(28)
        ElseIf pm_Menu Is f.Mn_MenuTitle1 OrElse pm_Menu Is f.Mn_MenuTitle2 OrElse pm_Menu Is f.Mn_MenuTitle3 _
                OrElse pm_Menu Is f.Mn_MenuTitle4 OrElse pm_Menu Is f.Mn_MenuTitle5 Then
            o_ModeRtn = Me.mv(46)
        ElseIf pm_Menu Is f.Mn_UndoItem Then
            o_ModeRtn = Me.mv(44)
        Else
            Dim menus As MenuItem() = {f.Mn_AppendC, f.Mn_DeleteCm, f.Mn_EndCm, f.Mn_Execute, f.Mn_First, f.Mn_Help, _
                f.Mn_Indicate, f.Mn_Last, f.Mn_NextCm, f.Mn_Prev, f.Mn_SelectCm, f.Mn_SList, f.Mn_UpdateC}
            Dim buttons As Button() = {f.Cm_AppendC, f.Cm_DeleteCm, f.Cm_EndCm, f.Cm_Execute, f.Cm_First, f.Cm_Help, _
                f.Cm_Indicate, f.Cm_Last, f.Cm_NextCm, f.Cm_Prev, f.Cm_SelectCm, f.Cm_SList, f.Cm_UpdateC}
            Dim i As Integer = Array.IndexOf(menus, pm_Menu)
            If i >= 0 Then
                buttons(i).PerformClick()
            End If
        End If
    End Sub

#End Region

#Region "Hooks: local piece"

    Protected Overrides Function gg() As Boolean
        Return Me.bi_tokMasterMnt.AppendChk(Me)
    End Function

    Protected Overrides Function ge() As Integer
        Return Me.bi_tokMasterMnt.Close()
    End Function

    Protected Overrides Function gn() As Boolean
        Return Me.bi_tokMasterMnt.Indicate(Me)
    End Function

    Protected Overrides Sub kq()
        Me.myFormInstance.SetMenuEnabled(Me.mu(), Mode, Me.InitValStatus)
    End Sub

    Protected Overrides Function g4() As Boolean
        Return True
    End Function

    Protected Overrides Function gu() As Integer
        Return Me.bi_tokMasterMnt.SelectFh(Me)
    End Function

    Protected Overrides Function gz() As Boolean
        Return Me.bi_tokMasterMnt.UpdateChk(Me)
    End Function

    Protected Overrides Sub j3()
        Select Case Me.Qx
            Case 0
                Me.WorkBool = Me.bi_得意先コード.TokMasterMnt_得意先コード_Help(Me)
            Case 1, 3, 6, 9, 10, 11, 12, 13, 14, 15
                Me.WorkBool = Me.ItemOf(Me.Qx).Help(Me)
            Case Else
                MyBase.j3()
        End Select
    End Sub

    Protected Overrides Function i9() As Boolean
        Me.WorkBool = Me.bi_得意先コード.TokMasterMnt_得意先コード_Open(Me)
        Me.WorkBool = Me.bi_得意先名称.Open(Me)
        Me.WorkBool = Me.bi_郵便番号.Open(Me)
        Me.WorkBool = Me.bi_電話番号.Open(Me)
        Me.WorkBool = Me.bi_ランク.Open(Me)
        Me.WorkBool = Me.bi_締日.Open(Me)
        Me.WorkBool = Me.bi_支払月区分.Open(Me)
        Me.WorkBool = Me.bi_支払日.Open(Me)
        Me.WorkBool = Me.bi_税期間区分.Open(Me)
        Me.WorkBool = Me.bi_税端数桁区分.Open(Me)
        Me.WorkBool = Me.bi_税端数処理区分.Open(Me)
        Return MyBase.i9
    End Function

    Protected Overrides Function ix() As String
        Select Case Me.Qx
            Case 0
                Return Me.bi_得意先コード.TokMasterMnt_得意先コード_Prompt(Me)
            Case 1, 3, 6, 9, 10, 11, 12, 13, 14, 15
                Return Me.ItemOf(Me.Qx).Prompt(Me)
            Case Else
                Return MyBase.ix
        End Select
    End Function

    ''' <summary>
    ''' The message of a check's error code: 得意先コード 1, 2, 999, 10110; 郵便番号 10100; ランク;
    ''' 締日 and 支払日 50; 支払月区分; 税期間区分; 税端数桁区分 10020; 税端数処理区分 10030.
    ''' </summary>
    Protected Overrides Function i3(ByVal p1 As Integer, ByVal p9 As Object) As Boolean
        Select Case Me.Qx
            Case 0
                Return Me.bi_得意先コード.TokMasterMnt_得意先コード_Response(Me, p1)
            Case 3
                Return Me.bi_郵便番号.Response(Me, p1)
            Case 9
                Return Me.bi_ランク.Response(Me, p1)
            Case 10
                Return Me.bi_締日.Response(Me, p1)
            Case 11
                Return Me.bi_支払月区分.Response(Me, p1)
            Case 12
                Return Me.bi_支払日.Response(Me, p1)
            Case 13
                Return Me.bi_税期間区分.Response(Me, p1)
            Case 14
                Return Me.bi_税端数桁区分.Response(Me, p1)
            Case 15
                Return Me.bi_税端数処理区分.Response(Me, p1)
        End Select
        Return True
    End Function

    ''' <summary>
    ''' The candidate lists: customers, staff (従業員マスタ) and the fixed codes.
    ''' </summary>
    Protected Overrides Function ij() As Object
        Select Case Me.Qx
            Case 0
                Return Me.bi_得意先コード.TokMasterMnt_得意先コード_Slist(Me, Me.mh(Me.nb(0).cuVal, Me.nb(0)), Me.nm(0))
            Case 8
                Return Me.bi_従業員コード.Slist(Me, Me.nm(8))
            Case 11
                Return Me.bi_支払月区分.Slist(Me, Me.nm(11))
            Case 13
                Return Me.bi_税期間区分.Slist(Me, Me.nm(13))
            Case 14
                Return Me.bi_税端数桁区分.Slist(Me, Me.nm(14))
            Case 15
                Return Me.bi_税端数処理区分.Slist(Me, Me.nm(15))
        End Select
        Return MyBase.ij
    End Function

    ''' <summary>
    ''' The master of 担当者コード: the staff master program.
    ''' </summary>
    Protected Overrides Sub j1()
        If Me.Qx = 8 Then
            Me.WorkBool = Me.bi_tokMasterMnt.TokMasterMnt_従業員コード_Master(Me)
        Else
            MyBase.j1()
        End If
    End Sub

#End Region

#Region "Hooks: both pieces"

    ''' <summary>
    ''' The key is checked on the central piece (zn "K", it reads 得意先マスタ), the others on the
    ''' local piece (zn "k").
    ''' </summary>
    Protected Overrides Function il() As Integer
        Select Case Me.Qx
            Case 0
                Return Me.bi_得意先コード.TokMasterMnt_得意先コード_Check(Me, Me.mh(Me.sy, Me.nb(0)))
            Case 3
                Return Me.bi_郵便番号.CheckLC(Me.mh(Me.sy, Me.nb(3)))
            Case 9
                Return Me.bi_ランク.CheckLC(Me.mh(Me.sy, Me.nb(9)))
            Case 10
                Return Me.bi_締日.CheckLC(Me.mg(Me.sy))
            Case 11
                Return Me.bi_支払月区分.CheckLC(Me.mg(Me.sy))
            Case 12
                Return Me.bi_支払日.CheckLC(Me.mg(Me.sy))
            Case 13
                Return Me.bi_税期間区分.CheckLC(Me.mg(Me.sy))
            Case 14
                Return Me.bi_税端数桁区分.CheckLC(Me.mg(Me.sy))
            Case 15
                Return Me.bi_税端数処理区分.CheckLC(Me.mg(Me.sy))
        End Select
        Return MyBase.il
    End Function

#End Region

#Region "Hooks: central piece"

    Protected Overrides Function z1() As Boolean
        Return Me.bi_tokMasterMnt.BeginPrgALcl(Me)
    End Function

    Protected Overrides Function h5() As Boolean
        Return Me.bi_tokMasterMnt.OpenALcl(Me)
    End Function

    Protected Overrides Function h4() As Boolean
        Return Me.bi_tokMasterMnt.CloseBLcl()
    End Function

    Protected Overrides Function h2(ByVal p9 As Object) As Object
        Return Me.bi_tokMasterMnt.Central(Me, p9)
    End Function

    Protected Overrides Function gf() As Integer
        Return Me.bi_tokMasterMnt.Append(Me)
    End Function

    Protected Overrides Function gh() As Integer
        Return Me.bi_tokMasterMnt.Current(Me)
    End Function

    Protected Overrides Function gi() As Integer
        Return Me.bi_tokMasterMnt.Delete(Me)
    End Function

    Protected Overrides Function gl() As Integer
        Return Me.bi_tokMasterMnt.First(Me)
    End Function

    Protected Overrides Function gr() As Integer
        Return Me.bi_tokMasterMnt.Last(Me)
    End Function

    Protected Overrides Function gs() As Integer
        Return Me.bi_tokMasterMnt.NextFh(Me)
    End Function

    Protected Overrides Function gt() As Integer
        Return Me.bi_tokMasterMnt.Prev(Me)
    End Function

    Protected Overrides Function gy() As Integer
        Return Me.bi_tokMasterMnt.Update(Me)
    End Function

#End Region

#Region "TokMasterMntFormBase"

    ''' <summary>
    ''' The local piece, built by Fr_TokMasterMnt.
    ''' </summary>
    Friend Sub New(ByVal pm_MainArgs() As String, ByVal pm_parentFB As LansaTix.WorkFrame.FormBase, ByVal pm_form As Fr_TokMasterMnt, _
                   ByVal pm_Container As System.ComponentModel.IContainer, ByVal pm_ModeBar As Control, ByVal pm_StatusBar As Control, _
                   ByVal pm_Scrl As VScrollBar, ByVal pm_EScrl As VScrollBar, ByVal pm_DateTime As String)
        MyBase.New(pm_parentFB, pm_form, pm_Container, pm_ModeBar, pm_StatusBar, pm_Scrl, pm_EScrl)
        Try
            Me.MainArgs = pm_MainArgs
            Me.myFormInstance = pm_form
            Me.myForm = pm_form
            Me.RunOptionLocalPiece = True
            Me.ActiveBlockNo = -1
            Me.MainFormObj = "FR_TOKMASTERMNT"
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
    ''' What both pieces set alike: the layout (1 head item, no body, 15 tail items), the hook
    ''' placement, the version check and the items. False when the version check failed.
    ''' </summary>
    Private Function DefineScreen(ByVal pm_DateTime As String) As Boolean
        Me.PxDe = 0
        Me.PxEDe = 0
        Me.MainForm = String.Empty
        Me.MyTitle = "得意先マスタ保守"
        Me.MyTool = "MANDALA.net 2005 V8"
        Me.aeBase = New Hanbai.HanbaiMsgLib(Me)
        Me.n5(0, 0, 0, 0, 1, 0, 0, 0, 0, 0)
        Me.nj(1, 0, 0, 15, 1, 1, 1, 16)
        Me.Operable = False
        Me.AppType = "EU"
        Me.kz(1275092992, 374612861, 2071422, 2944)
        Me.RunOptionSpecSubID = ""
        ' The hook placement of the two-piece programs (local L, central C), as Uriage's.
        Me.za = "-LLLCLC--L-CL--CCCCCL----------------CCC-C"
        Me.zb = "L--LLL-LC--------------C-M-M----------LM"
        Me.zc = "RR-R"
        Me.zf = "ii-i"
        ' Per item (ii_ order): check (K central, k local), help, prompt, response, list, master.
        Me.zn = "K--k-----kkkkkkk"
        Me.zq = "hh-h--h--hhhhhhh"
        Me.z8 = "pp-p--p--ppppppp"
        Me.zw = "R--R-----RRRRRRR"
        Me.z4 = "S-------S--S-SSS"
        Me.zv = "--------m"
        Me.MaxBlockNo = 1
        Me.MainFormFile = "FR_TOKMASTERMNT.DESIGNER.VB"
        Call Me.n2(Me.aeBase.COLOR_BrightON, Me.aeBase.COLOR_Incomplete, _
           Me.aeBase.COLOR_CheckError, Me.aeBase.COLOR_RelCheck, _
           Me.aeBase.COLOR_Checked, Me.aeBase.COLOR_Indicator, _
           Me.aeBase.COLOR_NormalBack, Me.aeBase.COLOR_PromptStatus, _
           Me.aeBase.COLOR_ErrorStatus)
        If pm_DateTime.Equals(DATETIME) = False OrElse Me.n1().Equals("V8.60.25") = False Then
            Return False
        End If
        Call Me.n9("TokMasterMnt")
        For i As Integer = 0 To Items.Length - 1
            Me.n3(i, Items(i) & " ", i)
        Next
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
                Me.n8(New TokMasterMntCommon(Me))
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
        Me.bi_tokMasterMnt = New TokMasterMnt
        Me.myFormHook = Me.bi_tokMasterMnt
        Me.bi_得意先コード = New TokMasterMnt_得意先コード
        Me.bi_得意先名称 = New Hanbai.Item.得意先名称
        Me.bi_郵便番号 = New Hanbai.Item.郵便番号
        Me.bi_電話番号 = New Hanbai.Item.電話番号
        Me.bi_従業員コード = New Hanbai.Item.従業員コード
        Me.bi_ランク = New Hanbai.Item.ランク
        Me.bi_締日 = New Hanbai.Item.締日
        Me.bi_支払月区分 = New Hanbai.Item.支払月区分
        Me.bi_支払日 = New Hanbai.Item.支払日
        Me.bi_税期間区分 = New Hanbai.Item.税期間区分
        Me.bi_税端数桁区分 = New Hanbai.Item.税端数桁区分
        Me.bi_税端数処理区分 = New Hanbai.Item.税端数処理区分
    End Sub

    ''' <summary>
    ''' The item object behind a tail item with help and prompt (Qx 1, 3, 6, 9 to 15).
    ''' </summary>
    Private Function ItemOf(ByVal pm_Qx As Integer) As SyveTec.InteractiveItem
        Select Case pm_Qx
            Case 1 : Return Me.bi_得意先名称
            Case 3 : Return Me.bi_郵便番号
            Case 6 : Return Me.bi_電話番号
            Case 9 : Return Me.bi_ランク
            Case 10 : Return Me.bi_締日
            Case 11 : Return Me.bi_支払月区分
            Case 12 : Return Me.bi_支払日
            Case 13 : Return Me.bi_税期間区分
            Case 14 : Return Me.bi_税端数桁区分
            Case Else : Return Me.bi_税端数処理区分
        End Select
    End Function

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
                Call Me.n8(New TokMasterMntCommon(Me))
            End If
            Me.CreateHooks()
            Try
                Me.WorkBool = Me.bi_tokMasterMnt.BeginPrg(Me)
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
