Option Explicit On
Imports LansaTix.WorkFrame
Imports System.ComponentModel

''' <summary>
''' FormBase of the product master screen (商品マスタ保守): one header item (商品コード, 0) and nine tail
''' items (1 to 9). It serves both pieces of the program. The local piece is built by
''' Fr_ShoMasterMnt with its form; the central piece is built without a form by the central server
''' (the class name that SetupTwoPiece sends) and set up in VerifyAndInitialize. The hook strings
''' (za, zb, zn ...) decide for each hook which of the two runs it.
''' </summary>
Class ShoMasterMntFormBase
    Inherits LansaTix.WorkFrame.FormBase

    Friend aeBase As HanbaiMsgLib

    '連想項目(商品マスタ)
    Private bi_ShoMasterMnt As ShoMasterMnt

    Private bi_商品コード As ShoMasterMnt_商品コード
    Private bi_商品名称 As Hanbai.Item.商品名称
    Private bi_単位 As Hanbai.Item.単位
    Private bi_税率コード As Hanbai.Item.税率コード
    Private bi_税率名称 As Hanbai.Item.税率名称
    Private bi_数量入力可否区分 As Hanbai.Item.数量入力可否区分
    Private bi_単価A As Hanbai.Item.単価A
    Private bi_単価B As Hanbai.Item.単価B
    Private bi_単価C As Hanbai.Item.単価C

    Private myFormInstance As Fr_ShoMasterMnt
    ''' <summary>
    ''' Lets VerifyAndInitialize do its work only on the first call.
    ''' </summary>
    Private Initialized As Boolean

    ' The build stamp both pieces compare (Fr_ShoMasterMnt passes it to the local piece).
    Private Const BuildStamp As String = "2006年03月06日20時47分20秒"

    '項目インデックス: the order of ControlSetup in Fr_ShoMasterMnt and of the entries in DefineItems
    Friend Shared ReadOnly ii_商品コード As New StringHdTl(0)
    Friend Shared ReadOnly ii_商品名称 As New StringHdTl(1)
    Friend Shared ReadOnly ii_単位 As New StringHdTl(2)
    Friend Shared ReadOnly ii_税率コード As New IntegerHdTl(3)
    Friend Shared ReadOnly ii_税率名称 As New StringHdTl(4)
    Friend Shared ReadOnly ii_数量入力可否区分 As New IntegerHdTl(5)
    Friend Shared ReadOnly ii_数量入力可否区分名称 As New StringHdTl(6)
    Friend Shared ReadOnly ii_単価A As New DecimalHdTl(7)
    Friend Shared ReadOnly ii_単価B As New DecimalHdTl(8)
    Friend Shared ReadOnly ii_単価C As New DecimalHdTl(9)

    Protected Overrides Function k7(ByVal pm_Bytes As Byte()) As Byte()
        Return aeBase.AE_DoUpDownBytes(Me, pm_Bytes)
    End Function

#Region "ItemAction"

    ''' <summary>
    ''' Command buttons, by control name (CM_ + the button name after Cm_).
    ''' </summary>
    Protected Overrides Sub km(ByVal pm_CtrlName As String)
        Dim o_ModeRtn As Integer = 0

        If pm_CtrlName.Equals("CM_APPENDC") Then
            '追加
            Me.ButtonClick = True
            o_ModeRtn = Me.mv(1)
            Me.NeglectLostFocusCheck = False
            Me.SetCursor(o_ModeRtn)

        ElseIf pm_CtrlName.Equals("CM_DELETECM") Then
            '削除
            Me.ButtonClick = True
            o_ModeRtn = Me.mv(12)
            Me.NeglectLostFocusCheck = False
            Me.SetCursor(o_ModeRtn)

        ElseIf pm_CtrlName.Equals("CM_ENDCM") Then
            '処理終了
            Me.ButtonClick = True
            Me.NeglectLostFocusCheck = True
            o_ModeRtn = Me.mv(16)
            Me.NeglectLostFocusCheck = False
            Me.SetCursor(0)

        ElseIf pm_CtrlName.Equals("CM_EXECUTE") Then
            '実行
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
            '先頭データ表示要求
            Me.ButtonClick = True
            o_ModeRtn = Me.mv(20)
            Me.NeglectLostFocusCheck = False
            Me.SetCursor(o_ModeRtn)

        ElseIf pm_CtrlName.Equals("CM_HELP") Then
            'ヘルプ
            Me.ButtonClick = True
            o_ModeRtn = Me.mv(23)
            Me.NeglectLostFocusCheck = False
            Me.SetCursor(0)

        ElseIf pm_CtrlName.Equals("CM_INDICATE") Then
            '照会
            Me.ButtonClick = True
            o_ModeRtn = Me.mv(24)
            Me.NeglectLostFocusCheck = False
            Me.SetCursor(o_ModeRtn)

        ElseIf pm_CtrlName.Equals("CM_LAST") Then
            '末尾データ表示要求
            Me.ButtonClick = True
            o_ModeRtn = Me.mv(27)
            Me.NeglectLostFocusCheck = False
            Me.SetCursor(o_ModeRtn)

        ElseIf pm_CtrlName.Equals("CM_NEXTCM") Then
            '次データ表示要求
            Me.ButtonClick = True
            o_ModeRtn = Me.mv(29)
            Me.NeglectLostFocusCheck = False
            Me.SetCursor(1)

        ElseIf pm_CtrlName.Equals("CM_PREV") Then
            '前データ表示要求
            Me.ButtonClick = True
            o_ModeRtn = Me.mv(34)
            Me.NeglectLostFocusCheck = False
            Me.SetCursor(1)

        ElseIf pm_CtrlName.Equals("CM_SELECTCM") Then
            '選択
            Me.ButtonClick = True
            o_ModeRtn = Me.mv(39)
            Me.NeglectLostFocusCheck = False
            Me.SetCursor(o_ModeRtn)

        ElseIf pm_CtrlName.Equals("CM_SLIST") Then
            '一覧
            Me.ButtonClick = True
            Me.KeyDownMode = Me.Mode
            o_ModeRtn = Me.mv(42)
            Me.NeglectLostFocusCheck = False
            If Me.SListPx >= 0 OrElse Me.CheckCode <> 0 Then
                Me.SetCursor(0)
            End If

        ElseIf pm_CtrlName.Equals("CM_UPDATEC") Then
            '更新
            Me.ButtonClick = True
            o_ModeRtn = Me.mv(45)
            Me.NeglectLostFocusCheck = False
            Me.SetCursor(o_ModeRtn)
        End If
    End Sub

    ''' <summary>
    ''' Menus (the names Fr_ShoMasterMnt connects). A menu that mirrors a button clicks it.
    ''' </summary>
    Protected Overrides Sub ko(ByVal pm_Menu As Object)
        Dim o_ModeRtn As Integer = 0

        If Me.Operable = False OrElse Me.Prohibited Then
            Exit Sub
        End If

        If pm_Menu Is Me.myFormInstance.Mn_AboutDialog Then
            'バージョン情報
            Me.WorkBool = Me.bi_ShoMasterMnt.AboutDialog_GetEvent(Me)
        ElseIf pm_Menu Is Me.myFormInstance.Mn_AppendC Then
            Me.myFormInstance.Cm_AppendC.PerformClick()
        ElseIf pm_Menu Is Me.myFormInstance.Mn_Cancel Then
            '訂正中止
            If Me.Mode = 3 Then
                Me.aeBase.AE_Beep()
                Me.SetCursor(0)
                Exit Sub
            End If
            o_ModeRtn = Me.mv(2)
            If o_ModeRtn = 1 Then
                Me.SetCursor(1)
            End If
        ElseIf pm_Menu Is Me.myFormInstance.Mn_ClearItm Then
            '項目クリア
            o_ModeRtn = Me.mv(5)
            Me.SetCursor(0)
        ElseIf pm_Menu Is Me.myFormInstance.Mn_DeleteCm Then
            Me.myFormInstance.Cm_DeleteCm.PerformClick()
        ElseIf pm_Menu Is Me.myFormInstance.Mn_EndCm Then
            Me.myFormInstance.Cm_EndCm.PerformClick()
        ElseIf pm_Menu Is Me.myFormInstance.Mn_Execute Then
            Me.myFormInstance.Cm_Execute.PerformClick()
        ElseIf pm_Menu Is Me.myFormInstance.Mn_First Then
            Me.myFormInstance.Cm_First.PerformClick()
        ElseIf pm_Menu Is Me.myFormInstance.Mn_Help Then
            Me.myFormInstance.Cm_Help.PerformClick()
        ElseIf pm_Menu Is Me.myFormInstance.Mn_Indicate Then
            Me.myFormInstance.Cm_Indicate.PerformClick()
        ElseIf pm_Menu Is Me.myFormInstance.Mn_Last Then
            Me.myFormInstance.Cm_Last.PerformClick()
        ElseIf pm_Menu Is Me.myFormInstance.Mn_MenuTitle1 OrElse pm_Menu Is Me.myFormInstance.Mn_MenuTitle2 _
            OrElse pm_Menu Is Me.myFormInstance.Mn_MenuTitle3 OrElse pm_Menu Is Me.myFormInstance.Mn_MenuTitle4 _
            OrElse pm_Menu Is Me.myFormInstance.Mn_MenuTitle5 Then
            'メニュータイトル
            o_ModeRtn = Me.mv(46)
            Return
        ElseIf pm_Menu Is Me.myFormInstance.Mn_NextCm Then
            Me.myFormInstance.Cm_NextCm.PerformClick()
        ElseIf pm_Menu Is Me.myFormInstance.Mn_Prev Then
            Me.myFormInstance.Cm_Prev.PerformClick()
        ElseIf pm_Menu Is Me.myFormInstance.Mn_SelectCm Then
            Me.myFormInstance.Cm_SelectCm.PerformClick()
        ElseIf pm_Menu Is Me.myFormInstance.Mn_SList Then
            Me.myFormInstance.Cm_SList.PerformClick()
        ElseIf pm_Menu Is Me.myFormInstance.Mn_UndoItem Then
            '項目の値の復元
            o_ModeRtn = Me.mv(44)
        ElseIf pm_Menu Is Me.myFormInstance.Mn_UpdateC Then
            Me.myFormInstance.Cm_UpdateC.PerformClick()
        End If
    End Sub

#End Region

#Region "Mode and record hooks"

    ' Local piece (za "L"): the mode changes, which colour the form through ShoMasterMnt.
    Protected Overrides Function gg() As Boolean
        Return Me.bi_ShoMasterMnt.AppendChk(Me)
    End Function

    Protected Overrides Function ge() As Integer
        Return Me.bi_ShoMasterMnt.Close()
    End Function

    Protected Overrides Function gn() As Boolean
        Return Me.bi_ShoMasterMnt.Indicate(Me)
    End Function

    Protected Overrides Function gu() As Integer
        Return Me.bi_ShoMasterMnt.SelectFh(Me)
    End Function

    Protected Overrides Function gz() As Boolean
        Return Me.bi_ShoMasterMnt.UpdateChk(Me)
    End Function

    Protected Overrides Sub kq()
        Me.myFormInstance.SetMenuEnabled(Me.mu(), Mode, Me.InitValStatus)
    End Sub

    ' Central piece (za "C"): the records of 商品マスタ.
    Protected Overrides Function gf() As Integer
        Return Me.bi_ShoMasterMnt.Append(Me)
    End Function

    Protected Overrides Function gy() As Integer
        Return Me.bi_ShoMasterMnt.Update(Me)
    End Function

    Protected Overrides Function gi() As Integer
        Return Me.bi_ShoMasterMnt.Delete(Me)
    End Function

    Protected Overrides Function gh() As Integer
        Return Me.bi_ShoMasterMnt.Current(Me)
    End Function

    Protected Overrides Function gl() As Integer
        Return Me.bi_ShoMasterMnt.First(Me)
    End Function

    Protected Overrides Function gr() As Integer
        Return Me.bi_ShoMasterMnt.Last(Me)
    End Function

    Protected Overrides Function gs() As Integer
        Return Me.bi_ShoMasterMnt.NextFh(Me)
    End Function

    Protected Overrides Function gt() As Integer
        Return Me.bi_ShoMasterMnt.Prev(Me)
    End Function

    ' Around the local piece's life: after it starts (za 37, 38), before it closes (za 39).
    Protected Overrides Function z1() As Boolean
        Return Me.bi_ShoMasterMnt.BeginPrgALcl(Me)
    End Function

    Protected Overrides Function h5() As Boolean
        Return Me.bi_ShoMasterMnt.OpenALcl(Me)
    End Function

    Protected Overrides Function h4() As Boolean
        Return Me.bi_ShoMasterMnt.CloseBLcl()
    End Function

    ' invokeCentral of the screen: the candidate lists of 商品コード and 税率コード.
    Protected Overrides Function h2(ByVal a_args As Object) As Object
        Return Me.bi_ShoMasterMnt.Central(Me, a_args)
    End Function

#End Region

#Region "Item hooks"

    ''' <summary>
    ''' Checks: 商品コード and 税率コード on the central piece (zn "K", they read the database),
    ''' 数量入力可否区分 on the local piece (zn "k").
    ''' </summary>
    Protected Overrides Function il() As Integer
        If Me.Qx = 0 Then
            Return Me.bi_商品コード.ShoMasterMnt_商品コード_Check(Me, Me.mh(Me.sy, Me.nb(0)))
        ElseIf Me.Qx = 3 Then
            Return Me.bi_税率コード.Check(Me, Me.mg(Me.sy))
        ElseIf Me.Qx = 5 Then
            Return Me.bi_数量入力可否区分.CheckLC(Me.mg(Me.sy))
        Else
            Return MyBase.il
        End If
    End Function

    ''' <summary>
    ''' 税率名称 is derived from 税率コード on the central piece (zl "D"), 数量入力可否区分名称 from
    ''' 数量入力可否区分 on the local piece (zl "d").
    ''' </summary>
    Protected Overrides Function iu(ByVal p1 As Integer) As Integer
        If Me.Qx = 3 Then
            If p1 >= 2 Then
                Me.DerivedOrigin = "TL_税率コード"
                Me.n6(4)
                If Me.mr(0, 4) Then
                    Me.qd(1, Me.na(Me.bi_税率名称.Derived(Me, Me.mg(Me.nb(3).cuVal))))
                End If
            End If
            Return 0
        ElseIf Me.Qx = 5 Then
            If p1 >= 2 Then
                Me.DerivedOrigin = "TL_数量入力可否区分"
                Me.n6(6)
                If Me.mr(0, 6) Then
                    Me.qd(1, Me.na(Me.bi_数量入力可否区分.DerivedLC(Me.mf(Me.nb(5).cuVal))))
                End If
            End If
            Return 0
        End If
        Return MyBase.iu(p1)
    End Function

    ''' <summary>
    ''' A shown record (RecalcAll after its transfer) derives the tail's names, as Uriage's ic/m5
    ''' do for its header.
    ''' </summary>
    Protected Overrides Function ih() As Integer
        Dim ReadStatus As Integer = MyBase.ih()
        Dim orgPx As Integer = Me.Px
        m6()
        Me.Px = orgPx
        Return ReadStatus
    End Function

    Protected Overrides Sub m6()
        If Me.mr(0, 4) Then
            Me.qd(1, Me.na(Me.bi_税率名称.Derived(Me, Me.mg(Me.nb(3).cuVal))))
        End If
        If Me.mr(0, 6) Then
            Me.qd(1, Me.na(Me.bi_数量入力可否区分.DerivedLC(Me.mf(Me.nb(5).cuVal))))
        End If
    End Sub

    Protected Overrides Sub j3()
        If Me.Qx = 0 Then
            Me.WorkBool = Me.bi_商品コード.ShoMasterMnt_商品コード_Help(Me)
        ElseIf Me.Qx = 1 Then
            Me.WorkBool = Me.bi_商品名称.Help(Me)
        ElseIf Me.Qx = 2 Then
            Me.WorkBool = Me.bi_単位.Help(Me)
        ElseIf Me.Qx = 3 Then
            Me.WorkBool = Me.bi_税率コード.Help(Me)
        ElseIf Me.Qx = 4 Then
            Me.WorkBool = Me.bi_税率名称.Help(Me)
        ElseIf Me.Qx = 5 Then
            Me.WorkBool = Me.bi_数量入力可否区分.Help(Me)
        ElseIf Me.Qx = 7 Then
            Me.WorkBool = Me.bi_単価A.Help(Me)
        ElseIf Me.Qx = 8 Then
            Me.WorkBool = Me.bi_単価B.Help(Me)
        ElseIf Me.Qx = 9 Then
            Me.WorkBool = Me.bi_単価C.Help(Me)
        Else
            MyBase.j3()
        End If
    End Sub

    Protected Overrides Function i9() As Boolean
        Me.WorkBool = Me.bi_商品コード.ShoMasterMnt_商品コード_Open(Me)
        Me.WorkBool = Me.bi_商品名称.Open(Me)
        Me.WorkBool = Me.bi_単位.Open(Me)
        Me.WorkBool = Me.bi_税率コード.Open(Me)
        Me.WorkBool = Me.bi_税率名称.Open(Me)
        Me.WorkBool = Me.bi_数量入力可否区分.Open(Me)
        Return MyBase.i9
    End Function

    Protected Overrides Function ix() As String
        If Me.Qx = 0 Then
            Return Me.bi_商品コード.ShoMasterMnt_商品コード_Prompt(Me)
        ElseIf Me.Qx = 1 Then
            Return Me.bi_商品名称.Prompt(Me)
        ElseIf Me.Qx = 2 Then
            Return Me.bi_単位.Prompt(Me)
        ElseIf Me.Qx = 3 Then
            Return Me.bi_税率コード.Prompt(Me)
        ElseIf Me.Qx = 4 Then
            Return Me.bi_税率名称.Prompt(Me)
        ElseIf Me.Qx = 5 Then
            Return Me.bi_数量入力可否区分.Prompt(Me)
        ElseIf Me.Qx = 7 Then
            Return Me.bi_単価A.Prompt(Me)
        ElseIf Me.Qx = 8 Then
            Return Me.bi_単価B.Prompt(Me)
        ElseIf Me.Qx = 9 Then
            Return Me.bi_単価C.Prompt(Me)
        Else
            Return MyBase.ix
        End If
    End Function

    ''' <summary>
    ''' The message of a check's error code (商品コード 1, 2, 999, 30020; 税率コード 1040;
    ''' 数量入力可否区分 30010).
    ''' </summary>
    Protected Overrides Function i3(ByVal p1 As Integer, ByVal p9 As Object) As Boolean
        If Me.Qx = 0 Then
            Return Me.bi_商品コード.ShoMasterMnt_商品コード_Response(Me, p1)
        ElseIf Me.Qx = 3 Then
            Return Me.bi_税率コード.Response(Me, p1)
        ElseIf Me.Qx = 5 Then
            Return Me.bi_数量入力可否区分.Response(Me, p1)
        Else
            Return True
        End If
    End Function

    Protected Overrides Function ij() As Object
        If Me.Qx = 0 Then
            Return Me.bi_商品コード.ShoMasterMnt_商品コード_Slist(Me, Me.nm(0))
        ElseIf Me.Qx = 3 Then
            Return Me.bi_税率コード.Slist(Me, Me.nm(3))
        ElseIf Me.Qx = 5 Then
            Return Me.bi_数量入力可否区分.Slist(Me, Me.nm(5))
        Else
            Return MyBase.ij
        End If
    End Function

#End Region

#Region "ShoMasterMntFormBase"

    ''' <summary>
    ''' The local piece, built by Fr_ShoMasterMnt with its form.
    ''' </summary>
    Friend Sub New(ByVal pm_MainArgs() As String, ByVal pm_parentFB As LansaTix.WorkFrame.FormBase, ByVal pm_form As Fr_ShoMasterMnt, _
                   ByVal pm_Container As IContainer, ByVal pm_ModeBar As Control, ByVal pm_StatusBar As Control, _
                   ByVal pm_Scrl As VScrollBar, ByVal pm_EScrl As VScrollBar, ByVal pm_DateTime As String)

        MyBase.New(pm_parentFB, pm_form, pm_Container, pm_ModeBar, pm_StatusBar, pm_Scrl, pm_EScrl)

        Try
            Me.MainArgs = pm_MainArgs
            Me.myFormInstance = pm_form
            Me.myForm = pm_form
            ' Initial size only; SetupTwoPiece takes the loaded form's size.
            Me.FormWidth = 494
            Me.FormHeight = 340
            Me.RunOptionLocalPiece = True

            Me.DefineItems()

            'パラメータ(DateTime) 及び バージョン をチェック
            If pm_DateTime.Equals(BuildStamp) = False OrElse Me.n1().Equals("V8.60.25") = False Then
                Call aeBase.AE_MsgLibrary(Me, "VersionError", String.Empty)
                Call Me.nn()
            End If
        Catch ex As Exception
            Call Me.ni(ex)
        Finally
            'ベースフォーム情報を再設定
            Me.baseFB.CurrentFormBaseId = Me.SavedFormBaseId
            Me.baseFB.CurrentFormBase = Me.SavedFormBase
        End Try
    End Sub

    ''' <summary>
    ''' The central piece, built by the central server; VerifyAndInitialize sets it up.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Function VerifyAndInitialize(ByVal pm_stream As IO.MemoryStream) As String
        If Initialized Then
            Return String.Empty
        End If
        Initialized = True
        Try
            Me.DefineItems()

            Dim ws As New IO.BinaryReader(pm_stream)
            If Not Me.DeSerializeString(ws).Equals(BuildStamp) OrElse Not Me.n1().Equals("V8.60.25") Then
                Return "バージョンレベルなどが異なるので､ プログラムの再合成とビルドが必要です。"
            End If

            If Me.parentFB Is Nothing Then
                Call Me.n8(New ShoMasterMntLclCommon(Me))
            End If
            Me.CreateHooks()
            Me.initializeCentralSideCtl(True)
            Return CentralHookException
        Catch ex As Exception
            Call Me.ni(ex)
            Return Nothing
        Finally
            Me.baseFB.CurrentFormBaseId = Me.SavedFormBaseId
            Me.baseFB.CurrentFormBase = Me.SavedFormBase
        End Try
    End Function

    ''' <summary>
    ''' What both pieces define alike: the screen's layout, options, hook strings and items.
    ''' </summary>
    Private Sub DefineItems()
        Me.PxDe = 0
        Me.PxEDe = 0
        Me.MainForm = String.Empty
        Me.MyTitle = "商品マスタ保守"
        Me.MyTool = "MANDALA.net 2005 V8"
        Me.aeBase = New HanbaiMsgLib(Me)

        ' No body: 1 header item (0), 9 tail items (1 to 9).
        Me.n5(0, 0, 0, 0, 1, 0, 0, 0, 0, 0)
        Me.nj(1, 0, 0, 9, 1, 1, 1, 10)

        Me.Operable = False
        Me.AppType = "EU"

        Me.kz(1275092992, 374612861, 2071422, 2944)
        Me.RunOptionSpecSubID = ""
        Me.ActiveBlockNo = -1

        ' Standard functions (za), item functions (zb): data on the central piece, modes local.
        Me.za = "-LLLCLC--L-CL--CCCCCL----------------CCC-C"
        Me.zb = "L--LLL-LC--------------C-M-M----------LM"
        Me.zc = "RR-R"
        Me.zf = "ii-i"
        ' Per item: check (zn), derivation (zg, zl), help (zq), response (zw), prompt (z8), list (z4).
        Me.zn = "K--K-k"
        Me.zg = "---D-d"
        Me.zl = "---D-d"
        Me.zq = "hhhhhh-hhh"
        Me.zw = "R--R-R"
        Me.z8 = "pppppp-ppp"
        Me.z4 = "S--S-S"

        Me.MaxBlockNo = 1
        Me.MainFormFile = "FR_SHOMASTERMNT.DESIGNER.VB"
        Me.MainFormObj = "FR_SHOMASTERMNT"

        Me.SelValid = False
        Me.ArrowLimit = False
        Me.AL = False

        Call Me.n2(Me.aeBase.COLOR_BrightON, Me.aeBase.COLOR_Incomplete, _
           Me.aeBase.COLOR_CheckError, Me.aeBase.COLOR_RelCheck, _
           Me.aeBase.COLOR_Checked, Me.aeBase.COLOR_Indicator, _
           Me.aeBase.COLOR_NormalBack, Me.aeBase.COLOR_PromptStatus, _
           Me.aeBase.COLOR_ErrorStatus)

        Call Me.n9("ShoMasterMnt")
        Me.nq()

        Dim o_Infomation() As String = { _
            "Hd_商品コード 3300 code 8 - A L N ADU - - 1 N 8 C N", _
            "Tl_商品名称 2002 name 30 - M L N NH- - - 1 N 30 C N", _
            "Tl_単位 2002 name 4 - M L N NH- - - 1 N 4 C N", _
            "Tl_税率コード 3003 intg 1 - A R N 0D- - - 1 N 1 C N", _
            "Tl_税率名称 0000 name 8 - M L N -D- - - 1 N 8 C N", _
            "Tl_数量入力可否区分 3003 intg 1 - A R N 0D- - - 1 N 1 C N", _
            "Tl_数量入力可否区分名称 0000 name 2 - M L N --- - - 1 N 2 C N", _
            "Tl_単価A 2002 numb 10 - A R N CD- ###,##0.00 - 1 N 10 C N", _
            "Tl_単価B 2002 numb 10 - A R N CD- ###,##0.00 - 1 N 10 C N", _
            "Tl_単価C 2002 numb 10 - A R N CD- ###,##0.00 - 1 N 10 C N"}
        For i As Integer = 0 To o_Infomation.Length - 1
            Me.n3(i, o_Infomation(i).Trim & " ", i)
        Next
    End Sub

    Private Sub CreateHooks()
        Me.bi_ShoMasterMnt = New ShoMasterMnt
        Me.myFormHook = Me.bi_ShoMasterMnt
        Me.bi_商品コード = New ShoMasterMnt_商品コード
        Me.bi_商品名称 = New Hanbai.Item.商品名称
        Me.bi_単位 = New Hanbai.Item.単位
        Me.bi_税率コード = New Hanbai.Item.税率コード
        Me.bi_税率名称 = New Hanbai.Item.税率名称
        Me.bi_数量入力可否区分 = New Hanbai.Item.数量入力可否区分
        Me.bi_単価A = New Hanbai.Item.単価A
        Me.bi_単価B = New Hanbai.Item.単価B
        Me.bi_単価C = New Hanbai.Item.単価C
    End Sub

    Friend Function ProcessTabKey(ByVal forward As Boolean) As Boolean
        Return Me.tk(forward)
    End Function

    ''' <summary>
    ''' Second stage of the local piece: the items' hook objects, the program start, then the
    ''' central piece, loaded from this assembly by this class's name.
    ''' </summary>
    Friend Sub SetupTwoPiece(ByVal pm_DateTime As String)
        Dim ReturnValue As String
        Try
            Call Me.ns("現状", 0, 0)

            If Me.parentFB Is Nothing Then
                Call Me.n8(New ShoMasterMntLclCommon(Me))
            End If
            Me.CreateHooks()

            Try
                'データベース接続などのプログラムを起動
                Me.WorkBool = Me.bi_ShoMasterMnt.BeginPrg(Me)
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
                    '緊急脱出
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
        Else
            Return aeBase.AE_KeyInOkChar(Me, pm_Char, pm_KeyInOkClass)
        End If
    End Function

    Protected Overrides Function kg(ByVal pm_owner As IWin32Window, ByVal pm_Message As String, ByVal pm_MsgStyle As Microsoft.VisualBasic.MsgBoxStyle, ByVal pm_MsgTitle As String, ByVal pm_auxiliary As Object) As Microsoft.VisualBasic.MsgBoxResult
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
