' Runs an order-entry screen with a four-item header, a seven-column detail body repeated over
' pages, and a two-item trailer holding a note and a total. The constructor lays out the screen
' and registers the column definitions. SetupTwoPiece then creates the per-field objects and runs
' startup and load, and FormLoaded arms the timer. After that, the overrides route command names,
' menu clicks and F10 to numbered actions. They also hand field work to the per-field object
' chosen by the current item index Qx: checks, defaults, skips, lists, response display and the
' chain that recalculates quantity or unit price into line amount and then into the total.
Option Explicit On
Imports LansaTix.WorkFrame
Friend Class 受注業務FormBase
    Inherits LansaTix.WorkFrame.FormBase
    ''' <summary>
    ''' Assigned in the constructor right after MyBase.New; every beep, message, log, debug line,
    ''' message box and key filter below goes through it, so none of those overrides may run before
    ''' construction.
    ''' </summary>
    Friend aeBase As Ae_MsgL0
    ''' <summary>
    ''' 明細をもつ計上データを管理するフォームのスーパークラス
    ''' </summary>
    Dim bi_受注業務 As 受注業務
    ''' <summary>
    ''' These per-field objects stay Nothing until SetupTwoPiece creates them, so any override that
    ''' uses one depends on SetupTwoPiece having run first.
    ''' </summary>
    Dim bi_受注コード As 受注コード
    Dim bi_受注金額 As 受注金額
    Dim bi_受注個数 As 受注個数
    Dim bi_受注合計金額 As 受注合計金額
    Dim bi_受注日付 As 受注日付
    Dim bi_商品コード As 商品コード
    Dim bi_商品単価 As 商品単価
    Dim bi_商品名称 As 商品名称
    Dim bi_発注元コード As 発注元コード
    Dim bi_発注元名称 As 発注元名称
    Dim bi_明細番号 As 明細番号
    ''' <summary>
    ''' Set from the constructor's pm_form; ko compares the menu sender against its Mn_ items and
    ''' forwards to its Cm_ buttons.
    ''' </summary>
    Dim myFormInstance As Fr_受注業務
    'Form item Indexes
    Friend Shared ReadOnly ii_受注コード As New StringHdTl(0)
    Friend Shared ReadOnly ii_受注日付 As New StringHdTl(1)
    Friend Shared ReadOnly ii_発注元コード As New StringHdTl(2)
    Friend Shared ReadOnly ii_発注元名称 As New StringHdTl(3)
    ''' <summary>
    ''' Indexes 4 to 10 are the seven body columns, in the same order as lmClmn(4) to lmClmn(10) in
    ''' the constructor.
    ''' </summary>
    Friend Shared ReadOnly ii_明細番号 As New IntegerBdEd(4, 7)
    Friend Shared ReadOnly ii_商品コード As New StringBdEd(5, 7)
    Friend Shared ReadOnly ii_商品名称 As New StringBdEd(6, 7)
    Friend Shared ReadOnly ii_受注個数 As New DecimalBdEd(7, 7)
    Friend Shared ReadOnly ii_商品単価 As New DecimalBdEd(8, 7)
    Friend Shared ReadOnly ii_受注金額 As New DecimalBdEd(9, 7)
    Friend Shared ReadOnly ii_手入力 As New StringBdEd(10, 7)
    Friend Shared ReadOnly ii_注釈 As New StringHdTl(179)
    Friend Shared ReadOnly ii_受注合計金額 As New DecimalHdTl(180)

    ''' <summary>
    ''' Passes the byte array and this form to aeBase.AE_DoUpDownBytes and returns whatever it
    ''' returns.
    ''' </summary>
    Protected Overrides Function k7(ByVal pm_Bytes() As Byte) As Byte()
        Return aeBase.AE_DoUpDownBytes(Me, pm_Bytes)

    End Function

    ''' <summary>
    ''' Dispatches a command name. Most commands set ButtonClick, run a numbered action through mv,
    ''' lower NeglectLostFocusCheck and pass the action's result to SetCursor. The CS_ names instead
    ''' call nr with the item index of order date (1), product code (5) or client code (2), matching
    ''' the ii_ indexes above.
    ''' </summary>
    Protected Overrides Sub km(ByVal p1 As String)
        Dim lmvPerform As Integer = 0
        If p1.Equals("CM_APPENDC") Then
            ButtonClick = True
            lmvPerform = mv(1) '追加
            NeglectLostFocusCheck = False
            SetCursor(lmvPerform)
            '
        ElseIf p1.Equals("CM_CANCEL") Then
            ButtonClick = True
            ' The early Exit Sub skips both mv and the NeglectLostFocusCheck reset, so the flag
            ' keeps whatever value it had.
            If Mode = 3 Then 'IMMEDIATE()
                'コマンド選択モードでは使えない
                aeBase.AE_Beep()
                SetCursor(0)
                Exit Sub
            End If
            lmvPerform = mv(2) '取消
            ' Unlike the other commands, cancel lowers NeglectLostFocusCheck only when the action
            ' returns nonzero; on 0 the flag is left unchanged.
            If (lmvPerform <> 0) Then
                NeglectLostFocusCheck = False
            End If
            SetCursor(lmvPerform)
            '
        ElseIf p1.Equals("CM_CLEARDE") Then
            ButtonClick = True
            If Mode = 3 Then 'IMMEDIATE()
                'コマンド選択モードでは使えない
                aeBase.AE_Beep()
                SetCursor(0)
                Exit Sub
            End If
            'CLEAR DETAIL
            lmvPerform = mv(4) '入力制御 ｸﾘｱ明細
            NeglectLostFocusCheck = False
            ' Clear detail, delete detail and undo detail pass 0 to SetCursor no matter what the
            ' action returned.
            SetCursor(0)
            '
        ElseIf p1.Equals("CM_DELETECM") Then
            ButtonClick = True
            lmvPerform = mv(12) '削除
            NeglectLostFocusCheck = False
            SetCursor(lmvPerform)
            '
        ElseIf p1.Equals("CM_DELETEDE") Then
            ButtonClick = True
            If Mode = 3 Then 'IMMEDIATE()
                'コマンド選択モードでは使えない
                aeBase.AE_Beep()
                SetCursor(0)
                Exit Sub
            End If
            lmvPerform = mv(13) '行削除
            NeglectLostFocusCheck = False
            SetCursor(0)
            '
        ElseIf p1.Equals("CM_EXECUTE") Then
            ButtonClick = True
            'ON EXECUTE IN A FORM SHOULD BE GUARDED BY REENTRANCY
            If Executing = False Then
                Executing = True
                ExplicitExec = True
                lmvPerform = mv(18) '実行
                ExplicitExec = False
                Executing = False
            End If
            NeglectLostFocusCheck = False
            SetCursor(lmvPerform)
            '
        ElseIf p1.Equals("CM_FIRST") Then
            ButtonClick = True
            lmvPerform = mv(20) '先頭
            NeglectLostFocusCheck = False
            SetCursor(lmvPerform)
            '
        ElseIf p1.Equals("CM_INDICATE") Then
            ButtonClick = True
            lmvPerform = mv(24) '項目指示
            NeglectLostFocusCheck = False
            SetCursor(lmvPerform)
            '
        ElseIf p1.Equals("CM_INSERTDE") Then
            ButtonClick = True
            If Mode = 3 Then 'IMMEDIATE()
                'コマンド選択モードでは使えない
                aeBase.AE_Beep()
                SetCursor(0)
                Exit Sub
            End If
            lmvPerform = mv(25) '行挿入
            NeglectLostFocusCheck = False
            SetCursor(lmvPerform)
            '
        ElseIf p1.Equals("CM_LAST") Then
            ButtonClick = True
            lmvPerform = mv(27) '最後
            NeglectLostFocusCheck = False
            SetCursor(lmvPerform)
            '
        ElseIf p1.Equals("CM_NEXTCM") Then
            ButtonClick = True
            lmvPerform = mv(29) '次データ
            NeglectLostFocusCheck = False
            ' Next and previous always put the cursor on item 1, the order date, whatever mv
            ' returned.
            SetCursor(1)
            '
        ElseIf p1.Equals("CM_PREV") Then
            ButtonClick = True
            lmvPerform = mv(34) '前データ
            NeglectLostFocusCheck = False
            SetCursor(1)
            '
        ElseIf p1.Equals("CM_SELECTCM") Then
            ButtonClick = True
            lmvPerform = mv(39) '選択
            NeglectLostFocusCheck = False
            SetCursor(lmvPerform)
            '
        ElseIf p1.Equals("CM_UNDODE") Then
            ButtonClick = True
            lmvPerform = mv(43) '元に戻す
            NeglectLostFocusCheck = False
            SetCursor(0)
            '
        ElseIf p1.Equals("CM_UPDATEC") Then
            ButtonClick = True
            lmvPerform = mv(45) '更新
            NeglectLostFocusCheck = False
            SetCursor(lmvPerform)
            '
        ElseIf p1.Equals("CS_受注日付") Then
            'LL-JUMP - 3 * 1 + 1000 + 1 + 0
            nr(1, True)
        ElseIf p1.Equals("CS_商品コード") Then
            'LL-JUMP - 8 * 1 + 1000 + 5 + 0
            nr(5, True)
        ElseIf p1.Equals("CS_発注元コード") Then
            'LL-JUMP - 3 * 1 + 1000 + 2 + 0
            nr(2, True)
        End If
    End Sub

    ''' <summary>
    ''' Handles only unshifted F10 and returns True to mark the key as consumed; any other key or
    ''' modifier returns False so the caller processes it. NeglectLostFocusCheck is held True only
    ''' while the help call runs.
    ''' </summary>
    Protected Overrides Function kp(ByVal pm_KeyCode As Integer, ByVal pm_Shift As Integer) As Boolean
        Dim lc_Done As Boolean = True
        Dim lmvPerform As Integer = 0
        If pm_KeyCode = System.Windows.Forms.Keys.F10 AndAlso pm_Shift = 0 Then
            'F10 key - Condition Check
            NeglectLostFocusCheck = True
            If bi_受注業務.WINHELP_GetEvent(Me) Then
                'WINHELP()
            End If
            NeglectLostFocusCheck = False
        Else
            lc_Done = False
        End If
        Return lc_Done
    End Function

    ''' <summary>
    ''' Menu handler. When the form is not operable, or is prohibited, no branch runs. Items that
    ''' have a matching command button are forwarded through PerformClick, so the button's own click
    ''' handling applies. The remaining items call mv directly, and all five menu titles map to the
    ''' same action 46.
    ''' </summary>
    Protected Overrides Sub ko(ByVal p1 As Object)
        Dim lmvPerform As Integer = 0
        If Operable = False OrElse Prohibited = True Then
            'FORBIDDEN TO OPERATE THIS FORM
        ElseIf p1 Is myFormInstance.Mn_AppendC Then
            myFormInstance.Cm_AppendC.PerformClick()
        ElseIf p1 Is myFormInstance.Mn_Cancel Then
            myFormInstance.Cm_Cancel.PerformClick()
        ElseIf p1 Is myFormInstance.Mn_ClearDe Then
            myFormInstance.Cm_ClearDe.PerformClick()
        ElseIf p1 Is myFormInstance.Mn_ClearItm Then
            lmvPerform = mv(5) '項目クリア
            SetCursor(0)
        ElseIf p1 Is myFormInstance.Mn_DeleteCm Then
            myFormInstance.Cm_DeleteCm.PerformClick()
        ElseIf p1 Is myFormInstance.Mn_DeleteDe Then
            myFormInstance.Cm_DeleteDe.PerformClick()
        ElseIf p1 Is myFormInstance.Mn_EndCm Then
            lmvPerform = mv(16) '終了
        ElseIf p1 Is myFormInstance.Mn_Execute Then
            myFormInstance.Cm_Execute.PerformClick()
        ElseIf p1 Is myFormInstance.Mn_First Then
            myFormInstance.Cm_First.PerformClick()
        ElseIf p1 Is myFormInstance.Mn_Hardcopy Then
            lmvPerform = mv(22) '出力
        ElseIf p1 Is myFormInstance.Mn_Indicate Then
            myFormInstance.Cm_Indicate.PerformClick()
        ElseIf p1 Is myFormInstance.Mn_InsertDe Then
            myFormInstance.Cm_InsertDe.PerformClick()
        ElseIf p1 Is myFormInstance.Mn_ItemCopy Then
            lmvPerform = mv(47) '複写
        ElseIf p1 Is myFormInstance.Mn_ItemCut Then
            lmvPerform = mv(48) '切取
        ElseIf p1 Is myFormInstance.Mn_ItemPaste Then
            lmvPerform = mv(49) '貼付
        ElseIf p1 Is myFormInstance.Mn_Last Then
            myFormInstance.Cm_Last.PerformClick()
        ElseIf p1 Is myFormInstance.Mn_MenuTitle0 Then
            lmvPerform = mv(46) '機能未定義
        ElseIf p1 Is myFormInstance.Mn_MenuTitle1 Then
            lmvPerform = mv(46) '機能未定義
        ElseIf p1 Is myFormInstance.Mn_MenuTitle2 Then
            lmvPerform = mv(46) '機能未定義
        ElseIf p1 Is myFormInstance.Mn_MenuTitle3 Then
            lmvPerform = mv(46) '機能未定義
        ElseIf p1 Is myFormInstance.Mn_MenuTitle4 Then
            lmvPerform = mv(46) '機能未定義
        ElseIf p1 Is myFormInstance.Mn_NextCm Then
            myFormInstance.Cm_NextCm.PerformClick()
        ElseIf p1 Is myFormInstance.Mn_Prev Then
            myFormInstance.Cm_Prev.PerformClick()
        ElseIf p1 Is myFormInstance.Mn_SelectCm Then
            myFormInstance.Cm_SelectCm.PerformClick()
        ElseIf p1 Is myFormInstance.Mn_SList Then
            ' The current Mode is saved into KeyDownMode before the list action runs.
            KeyDownMode = Mode
            lmvPerform = mv(42) '一覧
        ElseIf p1 Is myFormInstance.Mn_UndoDe Then
            myFormInstance.Cm_UndoDe.PerformClick()
        ElseIf p1 Is myFormInstance.Mn_UndoItem Then
            lmvPerform = mv(44) '項目元に戻す
        ElseIf p1 Is myFormInstance.Mn_UpdateC Then
            myFormInstance.Cm_UpdateC.PerformClick()
        ElseIf p1 Is myFormInstance.Mn_WinHelp Then
            If bi_受注業務.WINHELP_GetEvent(Me) Then
                'WINHELP()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs m2, then clears DerivedOrigin unless it starts with "H". An origin such as "BD_受注個数"
    ''' set by iu is therefore cleared, while an origin beginning with "H" survives.
    ''' </summary>
    Protected Overrides Function ie() As Integer
        Dim lmvPerform As Integer = m2()
        If DerivedOrigin.StartsWith("H") = False Then
            DerivedOrigin = String.Empty
        End If

        Return lmvPerform
    End Function

    ''' <summary>
    ''' Same as ie but runs m1 and also stamps DerivedFrom with "(Recalc)" before applying the "H"
    ''' prefix rule.
    ''' </summary>
    Protected Overrides Function ic() As Integer
        Dim lmvPerform As Integer = m1()
        DerivedFrom = "(Recalc)"
        If DerivedOrigin.StartsWith("H") = False Then
            DerivedOrigin = String.Empty
        End If

        Return lmvPerform
    End Function

    ''' <summary>
    ''' This override and those down to gz only forward to bi_受注業務, which is Nothing until
    ''' SetupTwoPiece runs.
    ''' </summary>
    Protected Overrides Function gg() As Boolean
        Return bi_受注業務.追加モード(Me)
    End Function

    Protected Overrides Function ge() As Integer
        Return bi_受注業務.閉鎖(Me)
    End Function

    Protected Overrides Function gn() As Boolean
        Return bi_受注業務.表示モード(Me)
    End Function

    Protected Overrides Sub kq()
        ' Refreshes menu enablement from mu(), the current Mode and InitValStatus, then keeps
        ' jh()'s result in WorkBool.
        myFormInstance.SetMenuEnabled(mu(), Mode, InitValStatus)
        WorkBool = Me.jh()
    End Sub

    Protected Overrides Function g4() As Boolean
        Return True '初期化開始処理
    End Function

    ''' <summary>
    ''' Passes header item 0, the order code, to the selection-mode handler.
    ''' </summary>
    Protected Overrides Function gu() As Integer
        Return bi_受注業務.選択モード(Me, nb(0))
    End Function

    Protected Overrides Function gz() As Boolean
        Return bi_受注業務.更新モード()
    End Function

    Protected Overrides Sub iy()
        ' Reads the order date (item 1), runs it through 後処理, rebuilds it with MakeValue and
        ' writes it back to item 1.
        SetValue_protected(1, MakeValue(nb(1), bi_受注日付.後処理(Me, mh(nb(1).cuVal, nb(1)))))
        Exit Sub
    End Sub

    Protected Overrides Function il() As Integer
        ' Only the order date has its own check; every other field uses the base check.
        If Qx = 1 Then '受注日付
            Return bi_受注日付.入力チェック双方(Me, mh(sy, nb(1)))
        Else
            Return MyBase.il()
        End If
    End Function

    ''' <summary>
    ''' Derivation chain for the current row, offset by PxDe. Quantity (7) or unit price (8) feeds
    ''' the line amount (9 + PxDe), which feeds the total (180); amount (9) feeds only the total.
    ''' Calls with p1 below 2 do nothing and return 0. The quantity and unit-price branches differ
    ''' only in their origin string, so a change to one must be mirrored in the other.
    ''' </summary>
    Protected Overrides Function iu(ByVal p1 As Integer) As Integer
        If Qx = 7 Then '受注個数
            If p1 >= 2 Then
                DerivedOrigin = "BD_受注個数"
                ' Each mx(0) test is evaluated separately, once before the amount item and once
                ' before the total item.
                If mx(0) Then
                    n6(9 + PxDe)
                End If
                If mx(0) Then
                    n6(180)
                End If
                If mr(0, 9 + PxDe) Then
                    ' The new line amount is computed from this row's quantity, unit price and
                    ' current amount, plus the product code's current and ex values, and stored
                    ' through qd(1, ...).
                    qd(1, bi_受注金額.派生値双方(Me, md(nb(7 + PxDe).cuVal), _
                                                    md(nb(8 + PxDe).cuVal), _
                                                    md(nb(9 + PxDe).cuVal), _
                                                    mh(nb(5 + PxDe).cuVal, nb(5 + PxDe)), _
                                                    mh(nb(5 + PxDe).exVal, nb(5 + PxDe))))
                End If
                DerivedFrom = "Bd_受注金額"
                If mr(0, 180) Then
                    ' The total is derived from ml(9), the body amount column, not from the single
                    ' row just changed.
                    qd(1, bi_受注合計金額.派生値双方(ml(9)))
                End If
            End If
        ElseIf Qx = 8 Then '商品単価
            If p1 >= 2 Then
                DerivedOrigin = "BD_商品単価"
                If mx(0) Then
                    n6(9 + PxDe)
                End If
                If mx(0) Then
                    n6(180)
                End If
                If mr(0, 9 + PxDe) Then
                    qd(1, bi_受注金額.派生値双方(Me, md(nb(7 + PxDe).cuVal), _
                                                    md(nb(8 + PxDe).cuVal), _
                                                    md(nb(9 + PxDe).cuVal), _
                                                    mh(nb(5 + PxDe).cuVal, nb(5 + PxDe)), _
                                                    mh(nb(5 + PxDe).exVal, nb(5 + PxDe))))
                End If
                DerivedFrom = "Bd_受注金額"
                If mr(0, 180) Then
                    qd(1, bi_受注合計金額.派生値双方(ml(9)))
                End If
            End If
        ElseIf Qx = 9 Then '受注金額
            If p1 >= 2 Then
                DerivedOrigin = "BD_受注金額"
                If mx(0) Then
                    n6(180)
                End If
                If mr(0, 180) Then
                    qd(1, bi_受注合計金額.派生値双方(ml(9)))
                End If
            End If
        Else
            Return MyBase.iu(p1)
        End If
        ' Handled fields always return 0; only unhandled fields return the base result.
        Return 0
    End Function

    ''' <summary>
    ''' Sets default values. Only the order date (1) and the detail number (4) get defaults, each
    ''' only when mz() is true; other fields receive nothing here and the base is not called.
    ''' </summary>
    Protected Overrides Sub ik(ByVal p1 As Integer, ByVal p3 As Short)
        If Qx = 1 Then
            If mz() Then
                m9(1, na(bi_受注日付.初期値双方(Me, mh(nb(1).cuVal, nb(1)), nb(1))), p3)
            End If
            Return
        ElseIf Qx = 4 Then
            If mz() Then
                ' The detail number default comes from De2 and is written to the current row's
                ' column 4 + PxDe.
                m9(4 + PxDe, bi_明細番号.初期値双方(De2), p3)
            End If
        End If
    End Sub

    Protected Overrides Function iv() As Boolean
        ' The order-code pre-processing result is kept only in WorkBool; the base method decides
        ' the return value.
        WorkBool = bi_受注コード.前処理(Me)
        Return MyBase.iv()
    End Function

    ''' <summary>
    ''' Shows the response for the current field. Items 3, 4, 6 and 10 have no branch, and the
    ''' function returns True in every case.
    ''' </summary>
    Protected Overrides Function i3(ByVal p1 As Integer, ByVal p9 As Object) As Boolean
        If Qx = 0 Then
            'LL-SetCursor - Recall  - 3 * 1 + 0 + 0 + 1
            bi_受注コード.応答表示(Me, p1)
        ElseIf Qx = 1 Then
            'LL-SetCursor - 3 * 1 + 1000 + 1 + 0
            bi_受注日付.応答表示(Me, p1, nb(1))
        ElseIf Qx = 2 Then
            'LL-SetCursor - 3 * 1 + 1000 + 2 + 0
            bi_発注元コード.応答表示(Me, p1)
        ElseIf Qx = 5 Then
            'LL-SetCursor - 8 * 1 + 1000 + 5 + 0
            bi_商品コード.応答表示(Me, p1)
        ElseIf Qx = 7 Then
            'LL-SetCursor - 5 * 1 + 1000 + 7 + 0
            bi_受注個数.応答表示(Me, p1)
        ElseIf Qx = 8 Then
            'LL-SetCursor - 6 * 1 + 1000 + 8 + 0
            bi_商品単価.応答表示(Me, p1)
        ElseIf Qx = 9 Then
            'LL-SetCursor - 10 * 1 + 1000 + 9 + 0
            bi_受注金額.応答表示(Me, p1)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Decides whether the cursor skips the current field. Body fields read this row's values at
    ''' column + PxDe, for example product code at 5 + PxDe and quantity at 7 + PxDe.
    ''' </summary>
    Protected Overrides Function ia() As Boolean
        If Qx = 0 Then
            'LL-SKIP-LEVEL-1 - Recall  - 3*1 + 0 + 0 + 1
            Return bi_受注コード.スキップ(Me)
        ElseIf Qx = 1 Then
            'LL-SKIP-LEVEL-1 - 3*1 + 1000 + 1 + 0
            Return bi_受注日付.スキップ(mh(nb(1).cuVal, nb(1)), nm(1))
        ElseIf Qx = 7 Then
            'LL-SKIP-LEVEL-1 - 5*1 + 1000 + 7 + 0
            Return bi_受注個数.スキップ(Me, md(nb(7 + PxDe).cuVal), mh(nb(5 + PxDe).cuVal, nb(5 + PxDe)))
        ElseIf Qx = 8 Then
            'LL-SKIP-LEVEL-1 - 6*1 + 1000 + 8 + 0
            Return bi_商品単価.スキップ(Me, mh(nb(5 + PxDe).cuVal, nb(5 + PxDe)), md(nb(7 + PxDe).cuVal))
        ElseIf Qx = 9 Then
            'LL-SKIP-LEVEL-1 - 8*1 + 1000 + 9 + 0
            Return bi_受注金額.スキップ(Me, mh(nb(5 + PxDe).cuVal, nb(5 + PxDe)), _
                                            md(nb(7 + PxDe).cuVal), _
                                            nb(9 + PxDe), GetBodyIndex(9))
        Else
            Return MyBase.ia()
        End If
    End Function

    ''' <summary>
    ''' Only order code, order date, client code and product code have selection lists; product code
    ''' uses the current row's item at 5 + PxDe.
    ''' </summary>
    Protected Overrides Function ij() As Object
        If Qx = 0 Then '受注コード
            'LL-LIST - Recall  - 5 * 1 + 0 + 0 + 1
            Return bi_受注コード.選択リスト(Me, nb(0))
        ElseIf Qx = 1 Then '受注日付
            'LL-LIST - 3 * 1 + 1000 + 1 + 0
            Return bi_受注日付.選択リスト(Me, nb(1))
        ElseIf Qx = 2 Then '発注元コード
            'LL-LIST - 5 * 1 + 1000 + 2 + 0
            Return bi_発注元コード.選択リスト(Me, nb(2))
        ElseIf Qx = 5 Then '商品コード
            'LL-LIST - 8 * 1 + 1000 + 5 + 0
            Return bi_商品コード.選択リスト(Me, nb(5 + PxDe))
        Else
            Return MyBase.ij()
        End If
    End Function
    ''' <param name="pa_MainArgs">Arguments from Extender program</param>
    ''' <param name="pm_parentFB">This argument is not NOTHING iif FR_ID.</param>
    ''' <param name="pm_form">FORM class Instance</param>
    ''' <param name="ps_DateTime">Timestamp of Build</param>
    Friend Sub New(ByVal pa_MainArgs() As String, ByVal pm_parentFB As LansaTix.WorkFrame.FormBase,
                   ByVal pm_form As Fr_受注業務,
                   ByVal pm_Container As System.ComponentModel.IContainer,
                   ByVal pm_ModeBar As System.Windows.Forms.Control,
                   ByVal pm_StatusBar As System.Windows.Forms.Control,
                   ByVal pm_Scrl As System.Windows.Forms.VScrollBar,
                   ByVal pm_EScrl As System.Windows.Forms.VScrollBar,
                   ByVal ps_DateTime As String)
        ' The base constructor must run before the Try block, because everything inside it sets
        ' state the base object owns.
        MyBase.New(pm_parentFB, pm_form, pm_Container, pm_ModeBar, pm_StatusBar, pm_Scrl, pm_EScrl)
        Try
            MainArgs = pa_MainArgs
            '700 DEBUG-CONFIG
            DebugConfig = True
            '770 PIECES AND ENTRIES AND DETAILS
            PxDe = 0
            PxEDe = 0
            myFormInstance = pm_form
            '799 PREPARATION  CONCERNING  FORM-PROGRAM-LINKAGE
            MainForm = String.Empty
            '801 PREPARATION FOR PROGRAMMING
            MyTitle = "受注計上"
            MyTool = "MANDALA.net 2010 V10"
            ' These sizes hold only until SetupTwoPiece overwrites them with the actual form's
            ' Width and Height.
            FormWidth = 542
            FormHeight = 370
            ' Must come before n2 and the version check below, since both call into aeBase.
            aeBase = New Ae_MsgL0(Me)
            RunOptionOptimizeLevel = 3
            'LL-SET-SCREEN-N-DEFINITION - 25 8 0 0 1 0 25 0 0 0
            n5(25, 8, 0, 0, 1, 0, 25, 0, 0, 0)
            'LL-SET-BD-PART - FIRST-ITEM-ROW BD-LINES-PER-PAGE HV-IX-BD-T-POS BD-IX-LV-1 BD-IX-LV-2-END BD-TEXT-END BLINE-JUMP-LIMIT 
            nj(4, 6, 0, 2, 4, 179, 179, 181)
            Operable = False
            AppType = "E"
            'LL-APPLICATION-SERIAL-ISSUE -  1000 - 2071420 2944 - SERIAL
            kz(1811964961, 1448387453, 2071420, 2944)
            ' 3500 LOCAL PIECE OR OP FUNCTION THROUGH FORMFUNC ON
            RunOptionLocalPiece = True
            RunOptionSpecSubID = ""
            ActiveBlockNo = -1
            za = "--LLCLC--L-CL--CCCCCL----------------CCC-C"
            zb = "-CL--L--CCM--L---------C-M-M-----CC-C-LM"
            zn = "KkK--K-KKK"
            zo = "S"
            zc = "RR-R"
            zf = "MM-i"
            zp = "Ii--i"
            zg = "--D--D-dddD"
            zl = "--D--D-dddD"
            zw = "RRR--R-RRR"
            z3 = "ss-----sss"
            z4 = "SSS--S"
            MaxBlockNo = 1
            MainFormFile = "FR_受注業務.VB" 'To compare in Timer Routine
            MainFormObj = "FR_受注業務"
            'ALWAYS IMMEDIATE() MODE BY CMD BAR LIKE JHP
            SelValid = False
            ArrowLimit = False
            AL = False
            'FORM.COLOR SHOULD BE SET BY CHILD CLASS WITH PARAMETER JOB. DEFAULT COLORS ARE 
            n2(aeBase.COLOR_BrightON, aeBase.COLOR_Incomplete, _
               aeBase.COLOR_CheckError, aeBase.COLOR_RelCheck, aeBase.COLOR_Checked, _
               aeBase.COLOR_Indicator, aeBase.COLOR_NormalBack, _
               aeBase.COLOR_PromptStatus, aeBase.COLOR_ErrorStatus)
            'LL-VERSION-CONTROL - "2009年10月07日11時27分16秒89" = 1
            If ps_DateTime.Equals("2009年10月07日11時27分16秒89") Then
                If Me.n1().Equals("V10.60.25") OrElse
                   Me.n1().Equals("V9.60.25") OrElse
                   Me.n1().Equals("V6.60.25") Then
                Else
                    aeBase.AE_MsgLibrary(Me, "VersionError", String.Empty)
                    Me.nn()
                End If
            Else
                aeBase.AE_MsgLibrary(Me, "VersionError", String.Empty)
                Me.nn()
            End If
            '900 PREPARATION OF DATA
            n9("受注業務")
            nq()
            '990 PREPARATION  CONCERNING  LINKAGE

            Dim lmClmn() As String
            ' ReDim with upper bound 12 gives 13 entries, indexes 0 to 12, one per ii_ item above.
            ReDim lmClmn(12)
            lmClmn(0) = "Hd_受注コード 2301 code 6 - A L Y 0D- - - 1 N 6 C N"
            lmClmn(1) = "Hd_受注日付 3203 date 10 - A L Y W-U ggee-MM-dd - 1 N 10 C N"
            lmClmn(2) = "Hd_発注元コード 3003 code 6 - A L N ADL - - 1 N 6 C N"
            lmClmn(3) = "Hd_発注元名称 1001 name 24 - M L N NH- - - 1 N 24 C N"
            lmClmn(4) = "Bd_明細番号 1001 intg 3 - M R N 0D- ##0 - 1 N 3 C N"
            lmClmn(5) = "Bd_商品コード 3003 code 8 - A L N ADU - - 1 N 8 C N"
            lmClmn(6) = "Bd_商品名称 1001 name 20 - M L N NH- - - 1 N 20 C N"
            lmClmn(7) = "Bd_受注個数 2002 numb 5 4 A R N 0D- #,##0 - 1 N 4 C N"
            lmClmn(8) = "Bd_商品単価 2002 numb 8 6 M R N CD- \\###,##0 - 1 N 6 C N"
            lmClmn(9) = "Bd_受注金額 3003 numb 14 10 A R N CD- \\#,###,###,##0 - 1 N 10 C N"
            lmClmn(10) = "Bv_手入力 0000 code 1 - A L N AD- - - 1 N 1 V N"
            lmClmn(11) = "Tl_注釈 2002 memo 0 50 M L N VH- - - 1 N 50 C N"
            lmClmn(12) = "Tl_受注合計金額 1001 numb 16 12 M R N CD- \\###,###,###,##0 - 1 N 12 C N"
            Dim lmBd As Integer = 1
            Dim lmHLevel As Integer = 0
            Dim lmBLevel As Integer = 0
            Dim lmTLevel As Integer = 0
            ' The first three characters of each entry, upper-cased, pick its section. Header
            ' entries register at 0 onward and body entries at 4 plus their body level. For
            ' example, Bd_受注個数 is body level 3, so it registers at 7, and its copy in row 2 lands
            ' at 7 + 14 = 21.
            For lmCx As Integer = 0 To lmClmn.Length - 1
                Dim lmStr As String = lmClmn(lmCx).Trim & " "
                Select Case Left(lmStr, 3).ToUpper
                    Case "HD_", "HV_"
                        n3(lmHLevel, lmStr, lmHLevel)
                        lmHLevel = lmHLevel + 1
                    Case "BD_", "BV_"
                        n3(lmBLevel + 4, lmStr, lmBLevel + 4)
                        lmBLevel = lmBLevel + 1
                    Case "TL_", "TV_"
                        ' Before the first trailer entry is registered, columns 4 to 10 are mapped
                        ' to their copies in rows 1 to 24. lmBd ends at 25, so the second trailer
                        ' entry skips this loop.
                        Do While lmBd <= 24
                            For lmix As Integer = 4 To 10
                                Dim lmEx As Integer = lmix + 7 * lmBd
                                nc(lmix, lmEx)
                            Next
                            lmBd = lmBd + 1
                        Loop
                        ' The trailer registers at 179 plus its level with 11 plus its level as
                        ' the third argument, so 注釈 lands at 179 and 受注合計金額 at 180, matching ii_注釈
                        ' and ii_受注合計金額.
                        n3(lmTLevel + 179, lmStr, lmTLevel + 11)
                        lmTLevel = lmTLevel + 1
                End Select
            Next
        Catch ex As Exception
            ' Exceptions during setup go to ni instead of leaving the constructor.
            ni(ex)
        Finally
            '20 Next
            'LL-SET-PROGRAM-VARIABLES - End of end
            CType(baseFB, FormSuper).CurrentFormBaseId = SavedFormBaseId 'for compare in Load/InitAll
            CType(baseFB, FormSuper).CurrentFormBase = SavedFormBase
        End Try
    End Sub

    ''' <summary>
    ''' Must run after the constructor. It creates the per-field objects, runs business and aeBase
    ''' startup, and then performs either a top-level load (no parent) or a load under the parent
    ''' form's FormBaseId.
    ''' </summary>
    Friend Sub SetupTwoPiece(ByVal ps_DateTime As String)
        'On first Load in TwoPiece or OnePiece, parentFB is null.
        'On Second Load in TwoPiece, parentFB id FR_ID Value.
        'On Second Load in OnePiece, parentFB id until FU_ and will be null.
        'Default for Operable = True on 1st and False on 2nd
        Dim lc_Message As String
        Dim pl_PerformUpFlag As String
        Try
            '980
            'LL-POSITION-WINDOW-AREA - X Y BORDER
            ns("24", 0, 0)
            'LL-SET-TITLE TITLE MARK
            'NO!! BECUASE OF READ_ONLY_CONDITION NO-PRIVATE-ACTIVITY
            a8("Jutyu2LclCommon")
            'END OPENING CONTROL OF THE FORM
            If parentFB Is Nothing Then
                'NO OVERLAP LAYERS - TwoPiece or OnePiece
                n8(New Jutyu2LclCommon(New Serializables.JutyuCoherentArea))

            End If
            'INSTANCE OF FORM-HOOK CLASS BY SCREEN
            bi_受注業務 = New 受注業務()
            ' The order-business object doubles as the form hook.
            myFormHook = bi_受注業務
            bi_受注コード = New 受注コード()
            bi_受注金額 = New 受注金額()
            bi_受注個数 = New 受注個数()
            bi_受注合計金額 = New 受注合計金額()
            bi_受注日付 = New 受注日付()
            bi_商品コード = New 商品コード()
            bi_商品単価 = New 商品単価()
            bi_発注元コード = New 発注元コード()
            bi_明細番号 = New 明細番号()
            'KOJI START UP
            Try
                ' Startup runs in its own Try, so a failure is logged through k1 with code 113 and
                ' setup continues.
                WorkBool = bi_受注業務.実行開始処理(Me)
            Catch ex As Exception
                k1(113, ex)
            End Try
            'AE PART START UP
            aeBase.AE_StartUp(Me)
            'NEW FORM IN APPLICATION TOPLEVEL
            If parentFB Is Nothing Then
                lc_Message = "CentralLoad"
                pl_PerformUpFlag = nv("Jutyu2Cnt", Me.GetType().Namespace & ".受注業務FormBase", ps_DateTime)
            Else
                lc_Message = "CentralFormLoad"
                pl_PerformUpFlag = nu(Me.GetType().Namespace & ".受注業務FormBase", CType(parentFB, FormBase).FormBaseId, ps_DateTime)
            End If
            'FORMLOAD or FORMSHOWDIALOG
            If pl_PerformUpFlag IsNot Nothing AndAlso pl_PerformUpFlag.Length <> 0 Then
                If pl_PerformUpFlag.IndexOf("EmergencyExit") >= 0 Then
                    '1990 ENDING
                    Me.nn()
                ElseIf k2(3, Nothing, pl_PerformUpFlag) = Ae_MsgL0.LOG_Standard Then
                    aeBase.AE_MsgLibrary(Me, lc_Message, pl_PerformUpFlag)
                End If
            End If
            ' Replaces the constructor's fixed 542 by 370 with the real form size.
            FormWidth = myFormInstance.Width
            FormHeight = myFormInstance.Height
        Catch ex As Exception
            ni(ex)
        End Try

    End Sub

    ''' <summary>
    ''' In SilentBatch mode the timer handler nk is called directly once, and the timer is still
    ''' enabled afterward at a 10 ms interval.
    ''' </summary>
    Friend Sub FormLoaded()
        '980 STANDARD FORM LOADED ROUTINE
        'NO!! BECUASE OF READ_ONLY_CONDITION NO-PRIVATE-ACTIVITY
        TimerStartUp = True
        If SilentBatch Then
            nk(myTimer, Nothing)
        End If
        myTimer.Interval = 10
        myTimer.Enabled = True
    End Sub

    Protected Overrides Sub ke()
        aeBase.AE_Exit(Me)
    End Sub

    Protected Overrides Function ka(ByVal pm_Char As Char, ByVal pm_KeyInOkClass As Short) As Boolean
        ' In Mode 3 every typed character is refused; otherwise aeBase decides by character and
        ' class.
        If Mode = 3 Then
            Return False
        End If
        Return aeBase.AE_KeyInOkChar(Me, pm_Char, pm_KeyInOkClass)
    End Function

    Protected Overrides Function kg(ByVal pm_owner As System.Windows.Forms.IWin32Window,
                                    ByVal ps_Message As String, ByVal pm_MsgStyle As Microsoft.VisualBasic.MsgBoxStyle,
                                    ByVal ps_MsgTitle As String, ByVal pm_auxiliary As Object) As Microsoft.VisualBasic.MsgBoxResult
        Return aeBase.AE_MsgBox(pm_owner, ps_Message, pm_MsgStyle, ps_MsgTitle, pm_auxiliary)
    End Function

    Protected Overrides Function kc(ByVal ps_MsgCode As String) As Boolean
        Return aeBase.AE_MsgLibrary(Me, ps_MsgCode, String.Empty)
    End Function

    Protected Overrides Sub k6()
        aeBase.AE_Beep()
    End Sub

    ''' <summary>
    ''' Also used by SetupTwoPiece to decide whether a load result is shown as a message.
    ''' </summary>
    Protected Overrides Function k2(ByVal pm_LogCode As Integer, ByVal pm_ex As System.Exception, ByVal ps_LogMsg As String) As Integer
        Return aeBase.AE_Log(Me, pm_LogCode, pm_ex, ps_LogMsg)
    End Function

    Protected Overrides Sub k3(ByVal ps_DebugMessage As String)
        aeBase.AE_Debug(Me, ps_DebugMessage)
    End Sub

    ''' <summary>
    ''' Relies on getCommon being a Jutyu2LclCommon; CType throws InvalidCastException for any other
    ''' type.
    ''' </summary>
    Protected Overrides Function k4() As System.IO.MemoryStream
        'CAN BE CALLED BY SPECIFIC CALLERS
        Return CType(getCommon, Jutyu2LclCommon).Serialize(Me)
    End Function

    ''' <summary>
    ''' Reads the stream back into this form through the same Jutyu2LclCommon that k4 serializes
    ''' with.
    ''' </summary>
    Protected Overrides Sub k5(ByVal pm_ObjStream As System.IO.MemoryStream)
        CType(getCommon, Jutyu2LclCommon).DeSerialize(pm_ObjStream, Me)
    End Sub
End Class
