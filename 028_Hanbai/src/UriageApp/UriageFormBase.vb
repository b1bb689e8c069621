' Runs a sales-slip entry screen on the LansaTix.WorkFrame form framework by overriding its hook
' methods and routing each to a per-field item object, to the Uriage object or to the HanbaiMsgLib
' helper in aeBase. The constructor registers 31 definition lines at fixed positions: header 0–16,
' twenty groups of eleven body positions from 17 to 236, and tail 237–239. SetupTwoPiece then
' creates the Uriage object and the item objects that the hooks dereference, so it has to run
' before any hook that touches them. Button and menu handlers mostly call mv with a fixed code and
' place the cursor from its result, and many menu entries just click the matching button.
' Per-field hooks switch on Qx to pick the item for checks, help, prompts, lists and initial
' values, while iu recomputes row amount, row tax and both totals after quantity, unit price,
' amount or tax changes.
#Region "Option"

Option Strict On
Option Explicit On 

#End Region

#Region "Imports"

Imports LansaTix.WorkFrame
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports SyveTec
Imports System.Drawing

#End Region

Namespace UriageApp

    ''' <summary>
    ''' Screen-specific subclass of FormBase: the fields hold the item objects and the fixed
    ''' position numbers, and the overrides below fill in the framework hooks for this slip.
    ''' </summary>
    Class UriageFormBase
        Inherits LansaTix.WorkFrame.FormBase

#Region "Declare"

        ''' <summary>
        ''' Created in the constructor before n2 reads its COLOR_ values; every message, beep, log,
        ''' key filter and exit hook below goes through it, so it must be set before any of them
        ''' runs.
        ''' </summary>
        Friend aeBase As Hanbai.HanbaiMsgLib

        '連想項目(売上)
        Private bi_uriage As Uriage

        '相互参照項目(用途別分割の為)
        Private bi_ランク As Hanbai.Item.ランク
        ''' <summary>
        ''' Like bi_uriage above, these item objects stay Nothing until SetupTwoPiece creates them;
        ''' the per-field hooks call Help, Prompt, Response, CheckLC, Slist and Open on them, so
        ''' those hooks need SetupTwoPiece to have run first.
        ''' </summary>
        Private bi_伝票区分 As Hanbai.Item.伝票区分
        Private bi_伝票区分名称 As Hanbai.Item.伝票区分名称
        Private bi_伝票日付 As Hanbai.Item.伝票日付
        Private bi_単位 As Hanbai.Item.単位
        Private bi_商品コード As Hanbai.Item.商品コード
        Private bi_商品名称 As Hanbai.Item.商品名称
        Private bi_売上伝票番号 As 売上伝票番号
        Private bi_売上単価 As 売上単価
        Private bi_売上数量 As 売上数量
        Private bi_売上金額 As 売上金額
        Private bi_得意先コード As Hanbai.Item.得意先コード
        Private bi_得意先名称 As Hanbai.Item.得意先名称
        Private bi_摘要 As Hanbai.Item.摘要
        Private bi_支払日 As Hanbai.Item.支払日
        Private bi_支払月区分 As Hanbai.Item.支払月区分
        Private bi_数量入力可否区分 As Hanbai.Item.数量入力可否区分
        Private bi_税期間区分 As Hanbai.Item.税期間区分
        Private bi_税期間区分名称 As Hanbai.Item.税期間区分名称
        Private bi_税率 As Hanbai.Item.税率
        Private bi_税率コード As Hanbai.Item.税率コード
        Private bi_税端数処理区分 As Hanbai.Item.税端数処理区分
        Private bi_税端数処理区分名称 As Hanbai.Item.税端数処理区分名称
        Private bi_税端数桁区分 As Hanbai.Item.税端数桁区分
        Private bi_税端数桁区分名称 As Hanbai.Item.税端数桁区分名称

        ''' <summary>
        ''' bi_締日 is only opened in i9, while bi_行番号 is never opened there and only supplies the
        ''' initial line number in ik.
        ''' </summary>
        Private bi_締日 As Hanbai.Item.締日
        Private bi_行番号 As Hanbai.Item.行番号

        ''' <summary>
        ''' Typed reference to the same Fr_Uriage object also stored in myForm; ko compares the
        ''' clicked menu against its Mn_ members by reference and relays many of them to its Cm_
        ''' buttons.
        ''' </summary>
        Private myFormInstance As Fr_Uriage

        '項目インデックス(非局在)
        Friend Shared ReadOnly ii_売上伝票番号 As New IntegerHdTl(0)
        ''' <summary>
        ''' Header indexes follow the order of the Hd_ and Hv_ lines in the constructor, which are
        ''' numbered consecutively from 0, so reordering those definition lines shifts these
        ''' numbers.
        ''' </summary>
        Friend Shared ReadOnly ii_伝票区分 As New IntegerHdTl(1)
        Friend Shared ReadOnly ii_伝票区分名称 As New StringHdTl(2)
        Friend Shared ReadOnly ii_伝票日付 As New StringHdTl(3)
        Friend Shared ReadOnly ii_得意先コード As New StringHdTl(4)
        Friend Shared ReadOnly ii_得意先名称 As New StringHdTl(5)
        Friend Shared ReadOnly ii_支払予定日 As New StringHdTl(6)
        Friend Shared ReadOnly ii_税期間区分名称 As New StringHdTl(7)
        Friend Shared ReadOnly ii_税端数桁区分名称 As New StringHdTl(8)
        Friend Shared ReadOnly ii_税端数処理区分名称 As New StringHdTl(9)
        Friend Shared ReadOnly ii_ランク As New StringHdTl(10)

        ''' <summary>
        ''' Indexes 11–16 are the Hv_ lines; iu feeds the values at 16, 13 and 11 into the due-date
        ''' derivation and those at 12, 14 and 15 into the tax derivations.
        ''' </summary>
        Friend Shared ReadOnly ii_支払日 As New IntegerHdTl(11)
        Friend Shared ReadOnly ii_税期間区分 As New IntegerHdTl(12)
        Friend Shared ReadOnly ii_支払月区分 As New IntegerHdTl(13)
        Friend Shared ReadOnly ii_税端数桁区分 As New IntegerHdTl(14)
        Friend Shared ReadOnly ii_税端数処理区分 As New IntegerHdTl(15)
        Friend Shared ReadOnly ii_締日 As New IntegerHdTl(16)

        ''' <summary>
        ''' Body indexes name the slot in the first row; the second argument 11 matches the row
        ''' stride in the constructor, where column c of row r sits at c + 11 * r, so 売上金額 of the
        ''' second row (r = 1) is 23 + 11 = 34.
        ''' </summary>
        Friend Shared ReadOnly ii_行番号 As New IntegerBdEd(17, 11)
        Friend Shared ReadOnly ii_商品コード As New StringBdEd(18, 11)
        Friend Shared ReadOnly ii_商品名称 As New StringBdEd(19, 11)
        Friend Shared ReadOnly ii_売上数量 As New DecimalBdEd(20, 11)
        Friend Shared ReadOnly ii_単位 As New StringBdEd(21, 11)
        Friend Shared ReadOnly ii_売上単価 As New DecimalBdEd(22, 11)
        Friend Shared ReadOnly ii_売上金額 As New DecimalBdEd(23, 11)

        Friend Shared ReadOnly ii_消費税額 As New DecimalBdEd(24, 11)
        Friend Shared ReadOnly ii_数量入力可否区分 As New IntegerBdEd(25, 11)
        Friend Shared ReadOnly ii_税率コード As New IntegerBdEd(26, 11)
        Friend Shared ReadOnly ii_税率 As New DecimalBdEd(27, 11)

        ''' <summary>
        ''' Tail indexes start right after twenty rows of eleven: 17 + 11 * 20 = 237, and the
        ''' constructor registers the Tl_ lines at 237, 238 and 239.
        ''' </summary>
        Friend Shared ReadOnly ii_合計売上金額 As New DecimalHdTl(237)
        Friend Shared ReadOnly ii_合計消費税額 As New DecimalHdTl(238)

        Friend Shared ReadOnly ii_摘要 As New StringHdTl(239)

#End Region

        ''' <summary>
        ''' Hands the byte array to HanbaiMsgLib.AE_DoUpDownBytes together with this form and
        ''' returns that result unchanged.
        ''' </summary>
        Protected Overrides Function k7(ByVal pm_Bytes As Byte()) As Byte()
            Return aeBase.AE_DoUpDownBytes(Me, pm_Bytes)
        End Function

#Region "ItemAction"

        '----------------------------------------------------------------------------------------
        ' Home Function ItemActions
        '----------------------------------------------------------------------------------------

#Region "PF2"

        ''' <summary>
        ''' Handles command buttons by name: each CM_ branch sets ButtonClick, calls mv with its own
        ''' fixed code, clears NeglectLostFocusCheck and then calls SetCursor, which gets mv's
        ''' result for most buttons and a fixed 0 or 1 for the end, help, next-line and previous
        ''' buttons. The CS_ search controls call nr instead, with 12 for 商品コード and 4 for 得意先コード. A
        ''' name matching no branch does nothing.
        ''' </summary>
        Protected Overrides Sub km(ByVal pm_CtrlName As String)
            Dim o_ModeRtn As Integer = 0

            If pm_CtrlName.Equals("CM_APPENDC") Then
                '明細追加
                Me.ButtonClick = True
                o_ModeRtn = CType(Me.mv(1), Integer)

                Me.NeglectLostFocusCheck = False
                Me.SetCursor(o_ModeRtn)

            ElseIf pm_CtrlName.Equals("CM_DELETECM") Then
                '明細削除
                Me.ButtonClick = True
                o_ModeRtn = CType(Me.mv(12), Integer)

                Me.NeglectLostFocusCheck = False
                Me.SetCursor(o_ModeRtn)

            ElseIf pm_CtrlName.Equals("CM_ENDCM") Then
                '処理終了
                Me.ButtonClick = True

                ' NeglectLostFocusCheck is raised only around this end call, unlike every other
                ' button, and dropped again as soon as mv(16) returns.
                Me.NeglectLostFocusCheck = True
                o_ModeRtn = CType(Me.mv(16), Integer)

                Me.NeglectLostFocusCheck = False
                Me.SetCursor(0)

            ElseIf pm_CtrlName.Equals("CM_EXECUTE") Then
                '実行
                Me.ButtonClick = True
                ' Executing guards against entering mv(18) again while a previous run is still
                ' inside it; a nested click skips the call, leaves o_ModeRtn at 0 and so only
                ' moves the cursor with 0. ExplicitExec is True only for the duration of that
                ' call.
                If Me.Executing = False Then
                    Me.Executing = True
                    Me.ExplicitExec = True

                    o_ModeRtn = CType(Me.mv(18), Integer)

                    Me.ExplicitExec = False
                    Me.Executing = False
                End If

                Me.NeglectLostFocusCheck = False
                Me.SetCursor(o_ModeRtn)

            ElseIf pm_CtrlName.Equals("CM_FIRST") Then
                '先頭データ表示要求
                Me.ButtonClick = True
                o_ModeRtn = CType(Me.mv(20), Integer)

                Me.NeglectLostFocusCheck = False
                Me.SetCursor(o_ModeRtn)

            ElseIf pm_CtrlName.Equals("CM_HELP") Then
                'ヘルプ
                Me.ButtonClick = True
                o_ModeRtn = CType(Me.mv(23), Integer)

                Me.NeglectLostFocusCheck = False
                Me.SetCursor(0)

            ElseIf pm_CtrlName.Equals("CM_INDICATE") Then
                '検索要求
                Me.ButtonClick = True
                o_ModeRtn = CType(Me.mv(24), Integer)

                Me.NeglectLostFocusCheck = False
                Me.SetCursor(o_ModeRtn)

            ElseIf pm_CtrlName.Equals("CM_LAST") Then
                '末尾データ表示要求
                Me.ButtonClick = True
                o_ModeRtn = CType(Me.mv(27), Integer)

                Me.NeglectLostFocusCheck = False
                Me.SetCursor(o_ModeRtn)

            ElseIf pm_CtrlName.Equals("CM_NEXTCM") Then
                '明細移動
                Me.ButtonClick = True
                o_ModeRtn = CType(Me.mv(29), Integer)

                Me.NeglectLostFocusCheck = False
                Me.SetCursor(1)

            ElseIf pm_CtrlName.Equals("CM_PREV") Then
                '前データ表示要求
                Me.ButtonClick = True
                o_ModeRtn = CType(Me.mv(34), Integer)

                Me.NeglectLostFocusCheck = False
                Me.SetCursor(1)

            ElseIf pm_CtrlName.Equals("CM_SELECTCM") Then
                '複数処理選択
                Me.ButtonClick = True
                o_ModeRtn = CType(Me.mv(39), Integer)

                Me.NeglectLostFocusCheck = False
                Me.SetCursor(o_ModeRtn)

            ElseIf pm_CtrlName.Equals("CM_SLIST") Then
                '検索リスト
                Me.ButtonClick = True
                ' KeyDownMode captures Mode before mv(42) runs; afterwards the cursor is reset to
                ' 0 only when SListPx is 0 or more or CheckCode is nonzero, otherwise it is left
                ' where mv put it.
                Me.KeyDownMode = Me.Mode
                o_ModeRtn = CType(Me.mv(42), Integer)

                Me.NeglectLostFocusCheck = False
                If Me.SListPx >= 0 OrElse Me.CheckCode <> 0 Then
                    Me.SetCursor(0)
                End If

            ElseIf pm_CtrlName.Equals("CM_UPDATEC") Then
                '書込実行
                Me.ButtonClick = True
                o_ModeRtn = CType(Me.mv(45), Integer)

                Me.NeglectLostFocusCheck = False
                Me.SetCursor(o_ModeRtn)

            ElseIf pm_CtrlName.Equals("CS_商品コード") Then
                '商品――商品コード
                Call Me.nr(12, True)

            ElseIf pm_CtrlName.Equals("CS_得意先コード") Then
                '得意先――得意先コード
                Call Me.nr(4, True)

            End If
        End Sub

#End Region

#Region "PF1"

        ''' <summary>
        ''' Handles menu picks by comparing the menu object against each Mn_ item on the form by
        ''' reference. Nothing happens while Operable is False or Prohibited is True. Many entries
        ''' only call PerformClick on the matching Cm_ button so the work runs through km; the rest
        ''' call mv directly with their own code.
        ''' </summary>
        Protected Overrides Sub ko(ByVal pm_Menu As Object)
            Dim o_ModeRtn As Integer = 0

            '操作可能か？
            If Me.Operable = False Then
                Exit Sub
            End If

            '業務処理制御中か？
            If Me.Prohibited Then
                Exit Sub
            End If

            'バージョン情報
            If pm_Menu Is Me.myFormInstance.Mn_AboutDialog Then
                If CType(Me.bi_uriage, SyveTec.DataInputApp).AboutDialog_GetEvent(Me) Then
                End If

                '明細追加
            ElseIf pm_Menu Is Me.myFormInstance.Mn_AppendC Then
                Me.myFormInstance.Cm_AppendC.PerformClick()

                '訂正中止           
            ElseIf pm_Menu Is Me.myFormInstance.Mn_Cancel Then
                ' In Mode 3 the cancel, screen-clear and line-insert entries beep, reset the
                ' cursor to 0 and stop before calling mv; ka likewise refuses every typed
                ' character in that mode.
                If Me.Mode = 3 Then
                    Me.aeBase.AE_Beep()
                    Me.SetCursor(0)
                    Exit Sub
                End If
                o_ModeRtn = CType(Me.mv(2), Integer)

                '発生元項目で終了
                '   原点への移動先は、原点自身が移動先として支持している項目に制限、
                '   無い時はエラー音で、出ない(None相当の動作)
                If o_ModeRtn = 1 Then
                    Me.SetCursor(1)
                End If

                '項目クリア            
            ElseIf pm_Menu Is Me.myFormInstance.Mn_ClearItm Then
                o_ModeRtn = CType(Me.mv(5), Integer)
                Me.SetCursor(0)

                '明細削除
            ElseIf pm_Menu Is Me.myFormInstance.Mn_DeleteCm Then
                Me.myFormInstance.Cm_DeleteCm.PerformClick()

                '画面クリア
            ElseIf pm_Menu Is Me.myFormInstance.Mn_DeleteDe Then
                If Me.Mode = 3 Then
                    Me.aeBase.AE_Beep()
                    Me.SetCursor(0)
                    Exit Sub
                End If
                o_ModeRtn = CType(Me.mv(13), Integer)

                '処理終了
            ElseIf pm_Menu Is Me.myFormInstance.Mn_EndCm Then
                Me.myFormInstance.Cm_EndCm.PerformClick()

                '実行
            ElseIf pm_Menu Is Me.myFormInstance.Mn_Execute Then
                Me.myFormInstance.Cm_Execute.PerformClick()

                '先頭へ
            ElseIf pm_Menu Is Me.myFormInstance.Mn_First Then
                Me.myFormInstance.Cm_First.PerformClick()

                'ヘルプ
            ElseIf pm_Menu Is Me.myFormInstance.Mn_Help Then
                Me.myFormInstance.Cm_Help.PerformClick()

                '検索
            ElseIf pm_Menu Is Me.myFormInstance.Mn_Indicate Then
                Me.myFormInstance.Cm_Indicate.PerformClick()

                '明細挿入
            ElseIf pm_Menu Is Me.myFormInstance.Mn_InsertDe Then
                If Me.Mode = 3 Then
                    Me.aeBase.AE_Beep()
                    Me.SetCursor(0)
                    Exit Sub
                End If
                o_ModeRtn = CType(Me.mv(25), Integer)
                Me.SetCursor(o_ModeRtn)

                '最終へ
            ElseIf pm_Menu Is Me.myFormInstance.Mn_Last Then
                Me.myFormInstance.Cm_Last.PerformClick()

                'マスターメンテ
            ElseIf pm_Menu Is Me.myFormInstance.Mn_Master Then
                ' Master maintenance calls mv without moving the cursor afterwards, as does the
                ' item undo further down.
                o_ModeRtn = CType(Me.mv(28), Integer)

                'メニュータイトル
            ElseIf pm_Menu Is Me.myFormInstance.Mn_MenuTitle1 Then
                ' All five menu-title entries call mv with the same code 46 and return at once,
                ' skipping any cursor placement.
                o_ModeRtn = CType(Me.mv(46), Integer)
                Return

            ElseIf pm_Menu Is Me.myFormInstance.Mn_MenuTitle2 Then
                o_ModeRtn = CType(Me.mv(46), Integer)
                Return

            ElseIf pm_Menu Is Me.myFormInstance.Mn_MenuTitle3 Then
                o_ModeRtn = CType(Me.mv(46), Integer)
                Return

            ElseIf pm_Menu Is Me.myFormInstance.Mn_MenuTitle4 Then
                o_ModeRtn = CType(Me.mv(46), Integer)
                Return

            ElseIf pm_Menu Is Me.myFormInstance.Mn_MenuTitle5 Then
                o_ModeRtn = CType(Me.mv(46), Integer)
                Return

                '明細移動
            ElseIf pm_Menu Is Me.myFormInstance.Mn_NextCm Then
                Me.myFormInstance.Cm_NextCm.PerformClick()

                '前へ
            ElseIf pm_Menu Is Me.myFormInstance.Mn_Prev Then
                Me.myFormInstance.Cm_Prev.PerformClick()

                '複数処理選択
            ElseIf pm_Menu Is Me.myFormInstance.Mn_SelectCm Then
                Me.myFormInstance.Cm_SelectCm.PerformClick()

                '一覧から選択
            ElseIf pm_Menu Is Me.myFormInstance.Mn_SList Then
                Me.myFormInstance.Cm_SList.PerformClick()

            ElseIf pm_Menu Is Me.myFormInstance.Mn_UndoDe Then
                ' Unlike the item undo below, the detail undo resets the cursor to 0 after mv(43).
                o_ModeRtn = CType(Me.mv(43), Integer)
                Me.SetCursor(0)

                '項目の値の復元       
            ElseIf pm_Menu Is Me.myFormInstance.Mn_UndoItem Then
                o_ModeRtn = CType(Me.mv(44), Integer)

                '書込実行
            ElseIf pm_Menu Is Me.myFormInstance.Mn_UpdateC Then
                Me.myFormInstance.Cm_UpdateC.PerformClick()
            End If
        End Sub

#End Region

#End Region

#Region "Level 4 Function"

        '----------------------------------------------------------------------------------------
        ' Level 4 Function
        '----------------------------------------------------------------------------------------

        Protected Overrides Function ie() As Integer
            ' Returns the result of m2 unchanged and only adds the DerivedOrigin reset: an origin
            ' starting with "H", such as "HD_伝票日付" from iu, survives, while one like "BD_売上数量" is
            ' cleared to an empty string.
            Dim o_StayFh As Integer = Me.m2

            '相対伝票の入力後、引数がない場合の為に原点を初期化
            If (Me.DerivedOrigin.StartsWith("H") = False) Then
                Me.DerivedOrigin = String.Empty
            End If

            Return o_StayFh
        End Function

        Protected Overrides Function ic() As Integer

            ' Same pattern as ie but built on m1; DerivedFrom is overwritten with "(Recalc)" only
            ' after m1 returns, so m1 itself still runs with the previous value.
            Dim o_StayFh As Integer = Me.m1()

            '値は同じで、無条件に派生確認される項目に対応
            Me.DerivedFrom = "(Recalc)"

            '相対伝票の入力後、引数がない場合の為に原点を初期化
            If (Me.DerivedOrigin.StartsWith("H") = False) Then
                Me.DerivedOrigin = String.Empty
            End If

            Return o_StayFh
        End Function

        ''' <summary>
        ''' gg, ge, gn, gu and gz each hand off to the Uriage object viewed as SyveTec.DataInputApp;
        ''' CType throws InvalidCastException at run time if Uriage does not derive from it, and all
        ''' of them need bi_uriage to have been set by SetupTwoPiece. Close is the only one called
        ''' without this form.
        ''' </summary>
        Protected Overrides Function gg() As Boolean
            Return CType(Me.bi_uriage, SyveTec.DataInputApp).AppendChk(Me)
        End Function

        Protected Overrides Function ge() As Integer
            Return CType(Me.bi_uriage, SyveTec.DataInputApp).Close()
        End Function

        ''' <summary>
        ''' Passes the code straight to Uriage.ErrorMsg, without the DataInputApp cast used by the
        ''' neighbouring hooks.
        ''' </summary>
        Protected Overrides Function g1(ByVal p1 As Integer) As Boolean
            Return Me.bi_uriage.ErrorMsg(Me, p1)
        End Function

        Protected Overrides Function gn() As Boolean
            Return CType(Me.bi_uriage, SyveTec.DataInputApp).Indicate(Me)
        End Function

        Protected Overrides Sub kq()
            ' Leaves menu enablement to the form, deciding from mu(), the current Mode and
            ' InitValStatus.
            Me.myFormInstance.SetMenuEnabled(Me.mu(), Mode, Me.InitValStatus)
        End Sub

        Protected Overrides Function g4() As Boolean
            ' Always True; this screen adds no check of its own here.
            Return True
        End Function

        Protected Overrides Function gu() As Integer
            Return CType(Me.bi_uriage, SyveTec.DataInputApp).SelectFh(Me)

        End Function

        Protected Overrides Function gz() As Boolean
            Return CType(Me.bi_uriage, SyveTec.DataInputApp).UpdateChk(Me)
        End Function

#End Region

#Region "Level 3 Function"

        '----------------------------------------------------------------------------------------
        ' Level 3 Function
        '----------------------------------------------------------------------------------------

        Protected Overrides Function il() As Integer

            ' Chooses a per-field check by Qx: 1, 3 and 10 call the item's CheckLC with the value
            ' at sy converted through mg or mh, and 23 passes this form, the value at sy through
            ' md and the current row's 商品コード slot through mh. Any other Qx falls back to
            ' MyBase.il, and the check result is returned as the message kind.
            Dim o_MsgKind As Integer

            If Me.Qx = 1 Then
                o_MsgKind = Me.bi_伝票区分.CheckLC(Me.mg(Me.sy))
            ElseIf Me.Qx = 3 Then
                o_MsgKind = Me.bi_伝票日付.CheckLC(Me.mh(Me.sy, Me.nb(3)))
            ElseIf Me.Qx = 10 Then
                o_MsgKind = Me.bi_ランク.CheckLC(Me.mh(Me.sy, Me.nb(10)))
            ElseIf Me.Qx = 23 Then 'BD_売上金額
                ' 18 + PxDe is 商品コード in the same row as the amount being checked; with PxDe at 11
                ' it is 29, the second row's 商品コード slot.
                o_MsgKind = Me.bi_売上金額.CheckLC(Me, Me.md(Me.sy), Me.mh(Me.nb(18 + Me.PxDe).cuVal, Me.nb(18 + Me.PxDe)))
            Else
                o_MsgKind = MyBase.il
            End If

            Return o_MsgKind
        End Function

        Protected Overrides Function iu(ByVal p1 As Integer) As Integer

            ' Recomputes the positions that depend on the field just entered, picked by Qx, and
            ' only when p1 is 2 or more; for these Qx values a smaller p1 returns 0 with nothing
            ' recalculated. Each branch names the origin, passes every dependent position to n6,
            ' and then calls qd for a position only when mr(0, position) is true.
            If Me.Qx = 1 Then

                If p1 >= 2 Then

                    'HD_伝票区分に依存する項目（伝票区分）
                    Me.DerivedOrigin = "HD_伝票区分"

                    '伝票区分名称
                    Me.n6(Me.nb(2))

                    'インデックスを設定して計算
                    If Me.mr(0, 2) Then
                        ' The new 伝票区分名称 comes from DerivedLC on the 伝票区分 value at position 1,
                        ' wrapped through na before being passed to qd with 1.
                        Me.qd(1, Me.na(Me.bi_伝票区分名称.DerivedLC(Me.mf(Me.nb(1).cuVal)))) '伝票区分名称
                    End If
                End If

                Return 0

                'HD_伝票日付に依存する項目（伝票日付）
            ElseIf Me.Qx = 3 Then

                If p1 >= 2 Then

                    '伝票日付
                    Me.DerivedOrigin = "HD_伝票日付"

                    '支払予定日
                    Me.n6(Me.nb(6))

                    'インデックスを設定して計算
                    If Me.mr(0, 6) Then
                        ' 支払予定日 is derived from the slip date at 3 together with the Hv_ values at
                        ' 16, 13 and 11; iu has no branch of its own for those three positions, so
                        ' only a slip-date entry reaches this derivation here.
                        Me.qd(1, Me.na(Me.bi_uriage.支払予定日_DerivedLC(Me.mh(Me.nb(3).cuVal, Me.nb(3)), Me.mf(Me.nb(16).cuVal), Me.mf(Me.nb(13).cuVal), Me.mf(Me.nb(11).cuVal)))) '支払予定日
                    End If
                End If

                Return 0

                'Bd_売上数量に依存する項目（売上金額）
            ElseIf Me.Qx = 20 Then

                If p1 >= 2 Then


                    ' Quantity here and unit price in the next branch run the same chain in the
                    ' same order: row amount, row tax, total amount, total tax. Each later step
                    ' reads position 23 + PxDe or ml(23) and ml(24) only after the earlier qd
                    ' calls have run, so the order must be kept.
                    Me.DerivedOrigin = "BD_売上数量"

                    ' All four dependents go through n6 before any of them is recalculated.
                    Me.n6(Me.nb(23 + Me.PxDe))
                    Me.n6(Me.nb(24 + Me.PxDe)) '消費税額

                    Me.n6(Me.nb(237))
                    Me.n6(Me.nb(238))

                    If Me.mr(0, 23 + Me.PxDe) Then
                        ' The row amount takes quantity (20 + PxDe), unit price (22 + PxDe) and
                        ' the current amount (23 + PxDe) as decimals through md.
                        Me.qd(1, Me.bi_売上金額.DerivedLC(Me.md(Me.nb(20 + Me.PxDe).cuVal), Me.md(Me.nb(22 + Me.PxDe).cuVal), Me.md(Me.nb(23 + Me.PxDe).cuVal))) '売上金額
                    End If
                    ' DerivedFrom is switched between steps, first to the amount and later to the
                    ' tax, so each following step runs with DerivedFrom naming the value computed
                    ' just before it.
                    Me.DerivedFrom = "Bd_売上金額"

                    If Me.mr(0, 24 + Me.PxDe) Then
                        ' Row tax combines the Hv_ values at 12, 14 and 15 with the row's rate at
                        ' 27 + PxDe and its amount at 23 + PxDe.
                        Me.qd(1, Me.bi_uriage.消費税額_DerivedLC(Me.mf(Me.nb(12).cuVal), Me.mf(Me.nb(14).cuVal), Me.mf(Me.nb(15).cuVal), Me.md(Me.nb(27 + Me.PxDe).cuVal), Me.md(Me.nb(23 + Me.PxDe).cuVal))) '消費税額
                    End If

                    If Me.mr(0, 237) Then
                        ' The total amount is built from ml(23) alone rather than from a single
                        ' row's value.
                        Me.qd(1, Me.bi_uriage.合計売上金額_DerivedLC(Me.ml(23)))
                    End If

                    Me.DerivedFrom = "Bd_消費税額"

                    If Me.mr(0, 238) Then
                        ' Total tax takes both the current row's inputs and the column values
                        ' ml(23) and ml(24).
                        Me.qd(1, Me.bi_uriage.合計消費税額_DerivedLC(Me.mf(Me.nb(12).cuVal), Me.md(Me.nb(23 + Me.PxDe).cuVal), Me.mf(Me.nb(14).cuVal), Me.mf(Me.nb(15).cuVal), Me.md(Me.nb(27 + Me.PxDe).cuVal), Me.ml(23), Me.ml(24)))
                    End If

                End If

                Return 0

                'Bd_売上単価に依存する項目（売上金額）
            ElseIf Me.Qx = 22 Then

                If p1 >= 2 Then


                    ' Apart from this origin name the unit-price branch repeats the quantity
                    ' branch step for step, so a change to one chain has to be made in both.
                    Me.DerivedOrigin = "BD_売上単価"

                    Me.n6(Me.nb(23 + Me.PxDe))
                    Me.n6(Me.nb(24 + Me.PxDe)) '消費税額

                    Me.n6(Me.nb(237))
                    Me.n6(Me.nb(238))

                    If Me.mr(0, 23 + Me.PxDe) Then
                        Me.qd(1, Me.bi_売上金額.DerivedLC(Me.md(Me.nb(20 + Me.PxDe).cuVal), Me.md(Me.nb(22 + Me.PxDe).cuVal), Me.md(Me.nb(23 + Me.PxDe).cuVal))) '売上金額
                    End If
                    Me.DerivedFrom = "Bd_売上金額"

                    If Me.mr(0, 24 + Me.PxDe) Then
                        Me.qd(1, Me.bi_uriage.消費税額_DerivedLC(Me.mf(Me.nb(12).cuVal), Me.mf(Me.nb(14).cuVal), Me.mf(Me.nb(15).cuVal), Me.md(Me.nb(27 + Me.PxDe).cuVal), Me.md(Me.nb(23 + Me.PxDe).cuVal))) '消費税額
                    End If

                    If Me.mr(0, 237) Then
                        Me.qd(1, Me.bi_uriage.合計売上金額_DerivedLC(Me.ml(23)))
                    End If

                    Me.DerivedFrom = "Bd_消費税額"

                    If Me.mr(0, 238) Then
                        Me.qd(1, Me.bi_uriage.合計消費税額_DerivedLC(Me.mf(Me.nb(12).cuVal), Me.md(Me.nb(23 + Me.PxDe).cuVal), Me.mf(Me.nb(14).cuVal), Me.mf(Me.nb(15).cuVal), Me.md(Me.nb(27 + Me.PxDe).cuVal), Me.ml(23), Me.ml(24)))
                    End If

                End If

                Return 0

                'BD_売上金額に依存する項目（消費税額）
            ElseIf Me.Qx = 23 Then

                If p1 >= 2 Then

                    ' An amount typed directly skips the row-amount step and starts at the row
                    ' tax; the remaining three steps match the quantity branch.
                    Me.DerivedOrigin = "BD_売上金額"
                    Me.n6(Me.nb(24 + Me.PxDe))

                    Me.n6(Me.nb(237))
                    Me.n6(Me.nb(238))
                    If Me.mr(0, 24 + Me.PxDe) Then
                        Me.qd(1, Me.bi_uriage.消費税額_DerivedLC(Me.mf(Me.nb(12).cuVal), Me.mf(Me.nb(14).cuVal), Me.mf(Me.nb(15).cuVal), Me.md(Me.nb(27 + Me.PxDe).cuVal), Me.md(Me.nb(23 + Me.PxDe).cuVal))) '消費税額
                    End If

                    If Me.mr(0, 237) Then
                        Me.qd(1, Me.bi_uriage.合計売上金額_DerivedLC(Me.ml(23)))
                    End If

                    Me.DerivedFrom = "Bd_消費税額"

                    If Me.mr(0, 238) Then
                        Me.qd(1, Me.bi_uriage.合計消費税額_DerivedLC(Me.mf(Me.nb(12).cuVal), Me.md(Me.nb(23 + Me.PxDe).cuVal), Me.mf(Me.nb(14).cuVal), Me.mf(Me.nb(15).cuVal), Me.md(Me.nb(27 + Me.PxDe).cuVal), Me.ml(23), Me.ml(24)))
                    End If

                End If

                Return 0

                'BD_消費税額に依存する項目（合計消費税額）
            ElseIf Me.Qx = 24 Then

                If p1 >= 2 Then

                    ' A typed tax value only leads to the total tax being recalculated; the row
                    ' amount and total amount are left alone.
                    Me.DerivedOrigin = "BD_消費税額"

                    Me.n6(Me.nb(238))

                    If Me.mr(0, 238) Then
                        Me.qd(1, Me.bi_uriage.合計消費税額_DerivedLC(Me.mf(Me.nb(12).cuVal), Me.md(Me.nb(23 + Me.PxDe).cuVal), Me.mf(Me.nb(14).cuVal), Me.mf(Me.nb(15).cuVal), Me.md(Me.nb(27 + Me.PxDe).cuVal), Me.ml(23), Me.ml(24)))
                    End If

                End If

                Return 0

            End If

            ' Every Qx other than 1, 3, 20, 22, 23 and 24 comes here, whatever p1 is.
            Return MyBase.iu(p1)
        End Function

        Protected Overrides Sub j3()

            ' Runs Help on the item matching Qx and leaves its result in WorkBool for the caller;
            ' Qx values with no item here go to MyBase.j3. 伝票日付 is called through its
            ' SyveTec.InteractiveItem view, as in ix.
            If Me.Qx = 0 Then
                Me.WorkBool = Me.bi_売上伝票番号.Help(Me)

            ElseIf Me.Qx = 1 Then
                Me.WorkBool = Me.bi_伝票区分.Help(Me)

            ElseIf Me.Qx = 3 Then
                Me.WorkBool = CType(Me.bi_伝票日付, SyveTec.InteractiveItem).Help(Me)

            ElseIf Me.Qx = 4 Then
                Me.WorkBool = Me.bi_得意先コード.Help(Me)

            ElseIf Me.Qx = 5 Then
                Me.WorkBool = Me.bi_得意先名称.Help(Me)

            ElseIf Me.Qx = 10 Then
                Me.WorkBool = Me.bi_ランク.Help(Me)

            ElseIf Me.Qx = 18 Then
                Me.WorkBool = Me.bi_商品コード.Help(Me)

            ElseIf Me.Qx = 19 Then
                Me.WorkBool = Me.bi_商品名称.Help(Me)

            ElseIf Me.Qx = 20 Then
                Me.WorkBool = Me.bi_売上数量.Help(Me)

            ElseIf Me.Qx = 21 Then
                Me.WorkBool = Me.bi_単位.Help(Me)

            ElseIf Me.Qx = 22 Then
                Me.WorkBool = Me.bi_売上単価.Help(Me)

            ElseIf Me.Qx = 23 Then
                Me.WorkBool = Me.bi_売上金額.Help(Me)

            ElseIf Me.Qx = 30 Then
                Me.WorkBool = Me.bi_摘要.Help(Me)

            Else
                MyBase.j3()
            End If
        End Sub

        Protected Overrides Sub ik(ByVal p1 As Integer, ByVal p3 As Short)

            ' Supplies initial values for 伝票区分 (1), 伝票日付 (3) and 行番号 (17), each only when mz() is
            ' true, handing the value and p3 to m9. 行番号 goes to 17 + PxDe of the current row and
            ' is built from De2 as a WrpInteger.
            If Me.Qx = 1 Then
                If Me.mz() Then
                    '初期値を設定
                    Me.m9(Me.nb(1), Me.bi_伝票区分.InitValLC(Me.mg(Me.nb(1).cuVal), Me), p3)
                End If

            ElseIf Me.Qx = 3 Then
                If Me.mz() Then
                    '初期値を設定
                    Me.m9(Me.nb(3), Me.na(Me.bi_伝票日付.InitValLC(Me)), p3)
                End If

            ElseIf Me.Qx = 17 Then
                If Me.mz() Then
                    '初期値を設定
                    Me.m9(Me.nb(17 + Me.PxDe), New LansaTix.WorkFrame.WrpInteger(Me.bi_行番号.InitValLC(Me.De2)), p3)
                End If

            End If

        End Sub

        Protected Overrides Sub j1()

            ' Master maintenance is offered for 得意先コード (4) and 商品コード (18) through the Uriage
            ' object; other Qx values go to MyBase.j1.
            If Me.Qx = 4 Then '得意先コード
                Me.WorkBool = Me.bi_uriage.得意先コード_Master(Me)

            ElseIf Me.Qx = 18 Then
                Me.WorkBool = Me.bi_uriage.商品コード_Master(Me)


            Else
                MyBase.j1()
            End If
        End Sub

        Protected Overrides Function i9() As Boolean

            ' Opens the item objects in a fixed order before the base open runs. Each Open result
            ' is written to WorkBool and replaced by the next one, so none of them changes what i9
            ' returns; that comes from MyBase.i9 alone.
            Me.WorkBool = Me.bi_売上伝票番号.Open(Me)
            Me.WorkBool = Me.bi_伝票区分.Open(Me)
            Me.WorkBool = Me.bi_伝票日付.Open(Me)
            Me.WorkBool = Me.bi_得意先コード.Open(Me)
            Me.WorkBool = Me.bi_得意先名称.Open(Me)
            Me.WorkBool = Me.bi_ランク.Open(Me)
            Me.WorkBool = Me.bi_支払日.Open(Me)
            Me.WorkBool = Me.bi_税期間区分.Open(Me)
            Me.WorkBool = Me.bi_支払月区分.Open(Me)
            Me.WorkBool = Me.bi_税端数桁区分.Open(Me)
            Me.WorkBool = Me.bi_税端数処理区分.Open(Me)
            Me.WorkBool = Me.bi_締日.Open(Me)
            Me.WorkBool = Me.bi_商品コード.Open(Me)
            Me.WorkBool = Me.bi_商品名称.Open(Me)
            Me.WorkBool = Me.bi_売上数量.Open(Me)
            Me.WorkBool = Me.bi_単位.Open(Me)
            Me.WorkBool = Me.bi_売上単価.Open(Me)
            Me.WorkBool = Me.bi_売上金額.Open(Me)
            Me.WorkBool = Me.bi_数量入力可否区分.Open(Me)
            Me.WorkBool = Me.bi_税率コード.Open(Me)
            Me.WorkBool = Me.bi_摘要.Open(Me)

            Return MyBase.i9

        End Function

        Protected Overrides Function ix() As String
            ' Returns the prompt text of the item matching Qx, for the same Qx values that j3
            ' handles, and the base prompt otherwise.
            If Me.Qx = 0 Then
                Return Me.bi_売上伝票番号.Prompt(Me)
            ElseIf Me.Qx = 1 Then
                Return Me.bi_伝票区分.Prompt(Me)
            ElseIf Me.Qx = 3 Then
                Return CType(Me.bi_伝票日付, SyveTec.InteractiveItem).Prompt(Me)
            ElseIf Me.Qx = 4 Then
                Return Me.bi_得意先コード.Prompt(Me)
            ElseIf Me.Qx = 5 Then
                Return Me.bi_得意先名称.Prompt(Me)
            ElseIf Me.Qx = 10 Then
                Return Me.bi_ランク.Prompt(Me)
            ElseIf Me.Qx = 18 Then
                Return Me.bi_商品コード.Prompt(Me)
            ElseIf Me.Qx = 19 Then
                Return Me.bi_商品名称.Prompt(Me)
            ElseIf Me.Qx = 20 Then
                Return Me.bi_売上数量.Prompt(Me)
            ElseIf Me.Qx = 21 Then
                Return Me.bi_単位.Prompt(Me)
            ElseIf Me.Qx = 22 Then
                Return Me.bi_売上単価.Prompt(Me)
            ElseIf Me.Qx = 23 Then
                Return Me.bi_売上金額.Prompt(Me)
            ElseIf Me.Qx = 30 Then
                Return Me.bi_摘要.Prompt(Me)
            Else
                Return MyBase.ix
            End If

        End Function

        Protected Overrides Function i3(ByVal p1 As Integer, ByVal p9 As Object) As Boolean

            ' Passes p1 to Response on the item for Qx 0, 1, 3, 4, 10 or 18; every path returns
            ' True, whether an item handled the call or not.
            If Me.Qx = 0 Then
                Me.bi_売上伝票番号.Response(Me, p1)
                Return True
            ElseIf Me.Qx = 1 Then
                Me.bi_伝票区分.Response(Me, p1)
                Return True
            ElseIf Me.Qx = 3 Then
                Me.bi_伝票日付.Response(Me, p1)
                Return True
            ElseIf Me.Qx = 4 Then
                Me.bi_得意先コード.Response(Me, p1)
                Return True
            ElseIf Me.Qx = 10 Then
                Me.bi_ランク.Response(Me, p1)
                Return True
            ElseIf Me.Qx = 18 Then
                Me.bi_商品コード.Response(Me, p1)
                Return True
            Else
                Return True
            End If
        End Function

        Protected Overrides Function ij() As Object

            ' Builds a search list for Qx 0, 1, 4 or 18; the first three pass nm of the same
            ' index, while 商品コード passes GetControlB(12) instead of nm(18). Other values use
            ' MyBase.ij.
            If Me.Qx = 0 Then
                Return Me.bi_売上伝票番号.Slist(Me, Me.nm(0))
            ElseIf Me.Qx = 1 Then
                Return Me.bi_伝票区分.Slist(Me, Me.nm(1))
            ElseIf Me.Qx = 4 Then
                Return Me.bi_得意先コード.Slist(Me, Me.nm(4))
            ElseIf Me.Qx = 18 Then
                Return Me.bi_商品コード.Slist(Me, Me.GetControlB(12))
            Else
                Return MyBase.ij
            End If
        End Function

#End Region

#Region "UriageFormBase"

        ''' <summary>
        ''' Builds the framework state for this screen; item objects and program start-up come later
        ''' in SetupTwoPiece. Everything runs in a Try whose Finally puts baseFB's current form base
        ''' back to the saved one on normal completion, on the Exit Sub and after an exception has
        ''' been handed to ni.
        ''' </summary>
        Friend Sub New(ByVal pm_MainArgs() As String, ByVal pm_parentFB As LansaTix.WorkFrame.FormBase, ByVal pm_form As Fr_Uriage, _
                       ByVal pm_Container As IContainer, ByVal pm_ModeBar As Control, ByVal pm_StatusBar As Control, _
                       ByVal pm_Scrl As VScrollBar, ByVal pm_EScrl As VScrollBar, ByVal pm_DateTime As String)

            ' The base constructor receives every argument except pm_MainArgs and pm_DateTime,
            ' which are handled below.
            MyBase.New(pm_parentFB, pm_form, pm_Container, pm_ModeBar, pm_StatusBar, pm_Scrl, pm_EScrl)

            Try
                '固有クラスの変数初期化は、ここへ
                Me.MainArgs = pm_MainArgs
                ' PxDe and PxEDe start at 0, so body positions such as 23 + PxDe refer to the
                ' first row until something changes them.
                Me.PxDe = 0
                Me.PxEDe = 0

                Me.myFormInstance = pm_form
                Me.myForm = pm_form
                'Ｖ８０固有フォームベース初期化
                Me.MainForm = String.Empty

                Me.MyTitle = "売上伝票入力"
                Me.MyTool = "MANDALA.net 2005 V8"
                ' Design size only; SetupTwoPiece replaces FormWidth and FormHeight with the
                ' form's actual size.
                Me.FormWidth = 774
                Me.FormHeight = 402
                ' aeBase has to exist before the n2 call below reads its COLOR_ values and before
                ' the check below reports through it.
                Me.aeBase = New Hanbai.HanbaiMsgLib(Me)

                Me.n5(20, 8, 0, 0, 1, 0, 20, 0, 0, 0)
                Me.nj(11, 8, 0, 3, 17, 237, 237, 240)

                Me.Operable = False
                Me.AppType = "EU"

                Me.kz(1275092992, 374612861, 2071422, 2944)
                Me.RunOptionLocalPiece = True
                Me.RunOptionSpecSubID = ""
                Me.ActiveBlockNo = -1

                Me.za = "-LLLCLC--L-CL--CCCCCL----------------CCC-C"
                Me.zb = "L--LLL-LC--------------C-M-M----------LM"
                Me.zn = "Kk-kK-----kkkkkkk-K----k-kK"
                Me.zc = "RR-R"
                Me.zf = "ii-i"
                Me.zp = "-i-i-------------i"

                Me.zg = "-d-dD------dddddd-D-d-ddd-Dd"
                Me.zk = "----1-----1-1-11"
                Me.zl = "-d-dD------dddddd-D-d-ddd-Dd"
                Me.zq = "hh-hhh----h-------hhhhhh------h"
                Me.zv = "----m-------------m"
                Me.zw = "RR-RR-----R-------R"

                Me.z8 = "pp-ppp----p-------pppppp------p"
                Me.z4 = "SS--S-------------S"

                '-----複ブロック指定の場合は最大ブロック数を設定
                Me.MaxBlockNo = 1

                Me.MainFormFile = "FR_URIAGE.DESIGNER.VB"
                Me.MainFormObj = "FR_URIAGE"

                Me.SelValid = False
                Me.ArrowLimit = False
                Me.AL = False

                ' All status and highlight colours passed to n2 come from HanbaiMsgLib, so they
                ' are changed in that library rather than here.
                Call Me.n2(Me.aeBase.COLOR_BrightON, Me.aeBase.COLOR_Incomplete, _
                   Me.aeBase.COLOR_CheckError, Me.aeBase.COLOR_RelCheck, _
                   Me.aeBase.COLOR_Checked, Me.aeBase.COLOR_Indicator, _
                   Me.aeBase.COLOR_NormalBack, Me.aeBase.COLOR_PromptStatus, _
                   Me.aeBase.COLOR_ErrorStatus)

                'パラメータ(DateTime) 及び バージョン 及び プログラム名 をチェック
                If pm_DateTime.Equals("2006年03月06日20時47分35秒") = False OrElse Me.n1().Equals("V8.60.25") = False Then
                    ' Both the date-time text passed by the caller and n1() must equal the
                    ' literals in the condition; otherwise the VersionError message is shown
                    ' through HanbaiMsgLib and nn is called.
                    Call aeBase.AE_MsgLibrary(Me, "VersionError", String.Empty)
                    Call Me.nn()
                End If
                Call Me.n9("Uriage")

                'ファイル定義で宣言された、ファイル属性の設定を行う
                Me.nq()

                '定義情報をコンパイル結果の特定の順序で下記に記述する
                Dim o_Infomation() As String
                Dim o_MaxArray As Integer

                ' o_MaxArray must equal the number of definition lines: the array is sized from it
                ' and the loop reads exactly that many entries, so adding a line means raising it.
                o_MaxArray = 31
                ReDim o_Infomation(o_MaxArray - 1)

                ' Each line starts with a prefix (Hd_, Hv_, Bd_, Bv_ or Tl_) that the loop below
                ' uses to choose header, body or tail numbering; the whole line is then passed to
                ' n3.
                o_Infomation(0) = "Hd_売上伝票番号 3300 intg 8 - M R N 0D- - - 1 N 8 C N"
                o_Infomation(1) = "Hd_伝票区分 3003 intg 2 - A R N 0D- - - 1 N 2 C N"
                o_Infomation(2) = "Hd_伝票区分名称 1001 name 8 - M L N -D- - - 1 N 8 C N"
                o_Infomation(3) = "Hd_伝票日付 3003 date 10 - A L Y 0D- yyyy-MM-dd - 1 N 10 C N"
                o_Infomation(4) = "Hd_得意先コード 3003 code 8 - A L N ADU - - 1 N 8 C N"
                o_Infomation(5) = "Hd_得意先名称 1001 name 32 - M L N -D- - - 1 N 32 C N"
                o_Infomation(6) = "Hd_支払予定日 1001 date 10 - A L Y -D- yyyy-MM-dd - 1 N 10 C N"
                o_Infomation(7) = "Hd_税期間区分名称 1001 name 8 - M L N -D- - - 1 N 8 C N"
                o_Infomation(8) = "Hd_税端数桁区分名称 1001 name 10 - M L N -D- - - 1 N 10 C N"
                o_Infomation(9) = "Hd_税端数処理区分名称 1001 name 8 - M L N -D- - - 1 N 8 C N"
                o_Infomation(10) = "Hd_ランク 1001 code 1 - A L N -D- - - 1 N 1 C N"

                o_Infomation(11) = "Hv_支払日 0000 intg 2 - A L N --- - - 1 N 2 V N"
                o_Infomation(12) = "Hv_税期間区分 0000 intg 1 - A L N --- - - 1 N 1 V N"
                o_Infomation(13) = "Hv_支払月区分 0000 intg 2 - A L N --- - - 1 N 2 V N"
                o_Infomation(14) = "Hv_税端数桁区分 0000 intg 1 - A L N --- - - 1 N 1 V N"
                o_Infomation(15) = "Hv_税端数処理区分 0000 intg 1 - A L N --- - - 1 N 1 V N"
                o_Infomation(16) = "Hv_締日 0000 intg 2 - A L N --- - - 1 N 2 V N"

                ' Body lines must stay between the header and tail lines: the row copy runs when
                ' the first Tl_ line is reached, so a Bd_ or Bv_ line placed after it would not be
                ' copied into rows 1–19.
                o_Infomation(17) = "Bd_行番号 0000 intg 2 - A R N --- - - 1 N 2 C N"
                o_Infomation(18) = "Bd_商品コード 3003 code 8 - A L N ADU - - 1 N 8 C N"
                o_Infomation(19) = "Bd_商品名称 0000 name 32 - M L N --- - - 1 N 32 C N"
                o_Infomation(20) = "Bd_売上数量 2002 numb 8 - A R N 0D- ####,##0 - 1 N 8 C N"
                o_Infomation(21) = "Bd_単位 0000 name 4 - M L N --- - - 1 N 4 C N"
                o_Infomation(22) = "Bd_売上単価 2002 numb 10 - A R N CD- ###,##0.00 - 1 N 10 C N"
                o_Infomation(23) = "Bd_売上金額 1001 numb 12 - A R N CD- ####,###,##0 - 1 N 12 C N"
                o_Infomation(24) = "Bd_消費税額 0000 numb 12 - A R N --- ####,###,##0 - 1 N 12 C N"

                o_Infomation(25) = "Bv_数量入力可否区分 0000 intg 1 - A L N --- - - 1 N 1 V N"
                o_Infomation(26) = "Bv_税率コード 0000 intg 2 - A L N --- - - 1 N 2 V N"
                o_Infomation(27) = "Bv_税率 0000 numb 3 - A L N --- - - 1 N 3 V N"

                o_Infomation(28) = "Tl_合計売上金額 1001 numb 12 - A R N --- ####,###,##0 - 1 N 12 C N"
                o_Infomation(29) = "Tl_合計消費税額 0000 numb 12 - A R N --- ####,###,##0 - 1 N 12 C N"

                o_Infomation(30) = "Tl_摘要 2002 name 60 - M L N NH- - - 1 N 60 C N"

                Dim i As Integer
                Dim o_Kind As Integer
                Dim o_MaxRec As Integer
                Dim o_Order As Integer
                Dim o_ItemIndex As Integer
                Dim o_Col As Integer
                Dim o_Pos As Integer

                i = 0
                o_MaxRec = 1
                o_Kind = 0

                o_ItemIndex = 0
                o_Order = 0

                Do While (i < o_MaxArray)

                    Dim o_s As String
                    ' Trim drops surrounding blanks and one space is appended, so each line ends
                    ' in exactly one space before n3 sees it; Left(..., 3).ToUpper makes the
                    ' prefix test case-insensitive, and a line with any other prefix is skipped.
                    o_s = o_Infomation(i).Trim & " "
                    i += 1

                    Select Case Left(o_s, 3).ToUpper()
                        Case "HD_", "HV_"   'ヘッダー部
                            Me.n3(o_Order, o_s, o_Order)
                            o_Order = o_Order + 1

                        Case "BD_", "BV_"   'ボディー
                            ' Body lines take the first row's positions: the eleven Bd_ and Bv_
                            ' lines become 17–27.
                            Me.n3(o_ItemIndex + 17, o_s, o_ItemIndex + 17)
                            o_ItemIndex = o_ItemIndex + 1

                        Case "TL_", "TV_"   'フッター部
                            '-----明細の２行目以降に項目情報を複写
                            Do While o_MaxRec <= 19
                                For o_Col = 17 To 27
                                    o_Pos = o_Col + 11 * o_MaxRec
                                    Me.nc(o_Col, o_Pos)
                                Next
                                o_MaxRec = o_MaxRec + 1
                            Loop

                            ' Tail lines go to 237, 238 and 239 with o_Kind + 28 as the third
                            ' argument, which equals their array positions 28–30, whereas header
                            ' and body lines pass the same number twice.
                            Me.n3(o_Kind + 237, o_s, o_Kind + 28)
                            o_Kind = o_Kind + 1

                    End Select

                Loop

                Exit Sub

            Catch ex As Exception
                Call Me.ni(ex)
            Finally
                'ベースフォーム情報を再設定
                Me.baseFB.CurrentFormBaseId = Me.SavedFormBaseId
                Me.baseFB.CurrentFormBase = Me.SavedFormBase
            End Try

        End Sub

#Region "親子フォーム"

        Friend Function ProcessTabKey(ByVal forward As Boolean) As Boolean
            ' Gives the owning form access to tk with the direction flag and returns tk's result
            ' unchanged.
            Return Me.tk(forward)
        End Function

        ''' <summary>
        ''' Second setup stage after the constructor: creates the Uriage object and every item
        ''' object, starts the program through BeginPrg, runs AE_StartUp and performs the central
        ''' load. An exception from BeginPrg is logged through k1 with code 113 and setup goes on;
        ''' any other exception skips the remaining steps and goes to ni.
        ''' </summary>
        Friend Sub SetupTwoPiece(ByVal pm_DateTime As String)

            Dim ReturnValue As String

            Try
                Call Me.ns("現状", 0, 0)

                ' Without a parent form, this instance installs its own UriageLclCommon through
                ' n8; a child form does not.
                If Me.parentFB Is Nothing Then
                    Call Me.n8(New UriageLclCommon(Me))
                End If

                Me.bi_uriage = New Uriage
                ' myFormHook refers to the same Uriage object, so the framework and the hooks here
                ' share one instance.
                Me.myFormHook = Me.bi_uriage

                ' Every item object is replaced with a fresh instance here, so calling this method
                ' again discards any state the previous ones held.
                Me.bi_ランク = New Hanbai.Item.ランク
                Me.bi_伝票区分 = New Hanbai.Item.伝票区分
                Me.bi_伝票区分名称 = New Hanbai.Item.伝票区分名称
                Me.bi_伝票日付 = New Hanbai.Item.伝票日付
                Me.bi_単位 = New Hanbai.Item.単位
                Me.bi_商品コード = New Hanbai.Item.商品コード
                Me.bi_商品名称 = New Hanbai.Item.商品名称
                Me.bi_売上伝票番号 = New 売上伝票番号
                Me.bi_売上単価 = New 売上単価
                Me.bi_売上数量 = New 売上数量
                Me.bi_売上金額 = New 売上金額
                Me.bi_得意先コード = New Hanbai.Item.得意先コード
                Me.bi_得意先名称 = New Hanbai.Item.得意先名称
                Me.bi_摘要 = New Hanbai.Item.摘要
                Me.bi_支払日 = New Hanbai.Item.支払日
                Me.bi_支払月区分 = New Hanbai.Item.支払月区分
                Me.bi_数量入力可否区分 = New Hanbai.Item.数量入力可否区分
                Me.bi_税期間区分 = New Hanbai.Item.税期間区分
                Me.bi_税期間区分名称 = New Hanbai.Item.税期間区分名称
                Me.bi_税率 = New Hanbai.Item.税率
                Me.bi_税率コード = New Hanbai.Item.税率コード
                Me.bi_税端数処理区分 = New Hanbai.Item.税端数処理区分
                Me.bi_税端数処理区分名称 = New Hanbai.Item.税端数処理区分名称
                Me.bi_税端数桁区分 = New Hanbai.Item.税端数桁区分
                Me.bi_税端数桁区分名称 = New Hanbai.Item.税端数桁区分名称
                Me.bi_締日 = New Hanbai.Item.締日
                Me.bi_行番号 = New Hanbai.Item.行番号

                Try
                    'データベース接続などのプログラムを起動
                    Me.WorkBool = Me.bi_uriage.BeginPrg(Me)
                Catch ex As Exception
                    Call Me.k1(113, ex)
                End Try

                Call aeBase.AE_StartUp(Me)

                Dim o_FormLoadLabel As String
                ' Without a parent the load goes through nv with a fixed name; with one it goes
                ' through nu with the parent's FormBaseId. The label chosen here is the message
                ' code used if the load returns text.
                If Me.parentFB Is Nothing Then
                    o_FormLoadLabel = "CentralLoad"
                    ReturnValue = Me.nv("UriageCnt", Me.GetType.Namespace & ".UriageFormBase", pm_DateTime)
                Else
                    o_FormLoadLabel = "CentralFormLoad"
                    ReturnValue = Me.nu(Me.GetType.Namespace & ".UriageFormBase", Me.parentFB.FormBaseId, pm_DateTime)
                End If

                ' A Nothing or empty result means nothing to report. Text containing EmergencyExit
                ' calls nn; any other text is logged through k2 with code 2, and only when that
                ' log call returns 0 is it also shown as the CentralLoad or CentralFormLoad
                ' message.
                If ReturnValue IsNot Nothing AndAlso ReturnValue.Length <> 0 Then
                    If ReturnValue.IndexOf("EmergencyExit") >= 0 Then
                        '緊急脱出 
                        Call Me.nn()
                    Else
                        If Me.k2(2, Nothing, ReturnValue) = 0 Then
                            Call Me.aeBase.AE_MsgLibrary(Me, o_FormLoadLabel, ReturnValue)
                        End If
                    End If
                End If

                ' The design size set in the constructor is replaced here by the form's actual
                ' Width and Height.
                Me.FormWidth = Me.myFormInstance.Width
                Me.FormHeight = Me.myFormInstance.Height

            Catch ex As Exception
                Call Me.ni(ex)
            End Try

        End Sub

#End Region

        Friend Sub FormLoaded()
            ' Marks start-up and arms myTimer to fire after 10 ms; in silent batch mode nk is
            ' first called directly with the timer as sender, before the timer is enabled.
            Me.TimerStartUp = True
            If Me.SilentBatch Then
                Me.nk(Me.myTimer, Nothing)
            End If
            Me.myTimer.Interval = 10
            Me.myTimer.Enabled = True
        End Sub

        Protected Overrides Sub ke()
            ' Exit handling is left entirely to HanbaiMsgLib.AE_Exit.
            aeBase.AE_Exit(Me)
        End Sub

        Protected Overrides Function ka(ByVal pm_Char As Char, ByVal pm_KeyInOkClass As Short) As Boolean
            ' Refuses every typed character in Mode 3; in other modes HanbaiMsgLib decides from
            ' the character and pm_KeyInOkClass.
            If Me.Mode = 3 Then
                Return False
            Else
                Return aeBase.AE_KeyInOkChar(Me, pm_Char, pm_KeyInOkClass)
            End If
        End Function

        Protected Overrides Function kg(ByVal pm_owner As IWin32Window, ByVal pm_Message As String, ByVal pm_MsgStyle As Microsoft.VisualBasic.MsgBoxStyle, ByVal pm_MsgTitle As String, ByVal pm_auxiliary As Object) As Microsoft.VisualBasic.MsgBoxResult
            ' Shows message boxes through HanbaiMsgLib; pm_auxiliary is not passed on.
            Return aeBase.AE_MsgBox(pm_owner, pm_Message, pm_MsgStyle, pm_MsgTitle)
        End Function

        Protected Overrides Function kc(ByVal pm_MsgCode As String) As Boolean
            ' Looks up a message by code with an empty extra text and returns AE_MsgLibrary's
            ' result.
            Return aeBase.AE_MsgLibrary(Me, pm_MsgCode, String.Empty)
        End Function

        Protected Overrides Sub k6()
            aeBase.AE_Beep()
        End Sub

        Protected Overrides Function k2(ByVal pm_LogCode As Integer, ByVal pm_ex As Exception, ByVal pm_LogMsg As String) As Integer
            ' Logging goes to AE_Log; its integer result is what SetupTwoPiece tests against 0
            ' before showing a load message.
            Return aeBase.AE_Log(Me, pm_LogCode, pm_ex, pm_LogMsg)
        End Function

        ''' <summary>
        ''' The body is empty, so debug messages sent here are dropped.
        ''' </summary>
        Protected Overrides Sub k3(ByVal pm_DebugMessage As String)
        End Sub

#End Region

    End Class

End Namespace
