' Runs a sales slip entry form (title 売上伝票入力) on top of FormBase. It maps command names and menu
' clicks to numbered mv calls, recomputes derived header, detail and total items when a key item
' changes, and forwards record operations, checks, help, prompts and lists to a UriageEntry object
' and to per-item objects from Hanbai.Item. Items sit in numbered slots: header 0–16, detail row
' one 17–27 repeated every 11 slots for 20 rows up to 236, and totals 237–239, while the Qx
' branches use a compact numbering in which the totals are 28–30. The constructor must run first,
' because it sets myFormInstance and aeBase and registers the item definitions. SetupOnePiece runs
' next and creates every bi_ object that the overrides dereference, and FormLoaded then starts the
' timer. DerivedFrom and DerivedOrigin are shared state: each derivation step sets them, and the
' redisplay functions partly reset them.
Imports LansaTix.WorkFrame
Namespace UriageEntryApp
    Friend Class UriageEntryFormBase
        Inherits FormBase
        '------------------------------------------------------------------------------------------
        ' プロパティ・ファンクション・サブルーチン・変数定義・クラス定義・構造体定義
        '------------------------------------------------------------------------------------------

        Friend aeBase As Hanbai.HanbaiMsgLib               ' ... AE_共通ロジック(MSG_Lib_VB.DLL) Obj

        ''' <summary>
        ''' Receives every record-level operation and the form-wide Central call. It stays Nothing
        ''' until SetupOnePiece creates it, so any override that reaches it earlier throws
        ''' NullReferenceException. SetupOnePiece also stores the same instance in myFormHook.
        ''' </summary>
        Private bi_uriageEntry As UriageEntry
        ''' <summary>
        ''' One object per item kind, all created in SetupOnePiece. The overrides pick one by Qx or
        ''' by target slot and call its Check, Help, Prompt, Response, SList, Derived or DerivedLC
        ''' members. Until SetupOnePiece has run they are Nothing, like bi_uriageEntry.
        ''' </summary>
        Private bi_ランク As Hanbai.Item.ランク
        Private bi_行番号 As Hanbai.Item.行番号
        Private bi_合計消費税額 As Hanbai.Item.合計消費税額
        Private bi_合計売上金額 As Hanbai.Item.合計売上金額
        Private bi_支払月区分 As Hanbai.Item.支払月区分
        Private bi_支払日 As Hanbai.Item.支払日
        Private bi_支払予定日 As Hanbai.Item.支払予定日
        Private bi_商品コード As Hanbai.Item.商品コード
        Private bi_商品名称 As Hanbai.Item.商品名称
        Private bi_消費税額 As Hanbai.Item.消費税額
        Private bi_数量入力可否区分 As Hanbai.Item.数量入力可否区分
        Private bi_税期間区分 As Hanbai.Item.税期間区分
        Private bi_税期間区分名称 As Hanbai.Item.税期間区分名称
        Private bi_税端数桁区分 As Hanbai.Item.税端数桁区分
        Private bi_税端数桁区分名称 As Hanbai.Item.税端数桁区分名称
        Private bi_税端数処理区分 As Hanbai.Item.税端数処理区分
        Private bi_税端数処理区分名称 As Hanbai.Item.税端数処理区分名称
        Private bi_税率 As Hanbai.Item.税率
        Private bi_税率コード As Hanbai.Item.税率コード
        Private bi_単位 As Hanbai.Item.単位
        Private bi_締日 As Hanbai.Item.締日
        Private bi_摘要 As Hanbai.Item.摘要
        Private bi_伝票区分 As Hanbai.Item.伝票区分
        Private bi_伝票区分名称 As Hanbai.Item.伝票区分名称
        Private bi_伝票日付 As Hanbai.Item.伝票日付
        Private bi_得意先コード As Hanbai.Item.得意先コード
        Private bi_得意先名称 As Hanbai.Item.得意先名称
        Private bi_売上金額 As Hanbai.Item.売上金額
        Private bi_売上数量 As Hanbai.Item.売上数量
        Private bi_売上単価 As Hanbai.Item.売上単価
        ''' <summary>
        ''' Serves the slip number item (Qx 0) through its own members prefixed UriageEntry_売上伝票番号_
        ''' (Check, Central, Help, InitVal, Prompt, Response, SList), rather than an object from
        ''' Hanbai.Item.
        ''' </summary>
        Private bi_uriageEntry_売上伝票番号 As UriageEntry_売上伝票番号

        ' 項目番号 (1 Origin)                                 ' ... Verify = FR順位
        Friend Shared ReadOnly ii_売上伝票番号 As New IntegerHdTl(0)             ' ... Verify = 1 順位:0001
        Friend Shared ReadOnly ii_伝票区分 As New IntegerHdTl(1)             ' ... Verify = 2 順位:0002
        Friend Shared ReadOnly ii_伝票区分名称 As New StringHdTl(2)             ' ... Verify = 3 順位:0003
        Friend Shared ReadOnly ii_伝票日付 As New StringHdTl(3)             ' ... Verify = 4 順位:0004
        Friend Shared ReadOnly ii_得意先コード As New StringHdTl(4)             ' ... Verify = 5 順位:0005
        Friend Shared ReadOnly ii_得意先名称 As New StringHdTl(5)             ' ... Verify = 6 順位:0006
        Friend Shared ReadOnly ii_支払予定日 As New StringHdTl(6)             ' ... Verify = 7 順位:0007
        Friend Shared ReadOnly ii_税期間区分名称 As New StringHdTl(7)             ' ... Verify = 8 順位:0008
        Friend Shared ReadOnly ii_税端数桁区分名称 As New StringHdTl(8)             ' ... Verify = 9 順位:0009
        Friend Shared ReadOnly ii_税端数処理区分名称 As New StringHdTl(9)             ' ... Verify = 10 順位:0010
        Friend Shared ReadOnly ii_ランク As New StringHdTl(10)            ' ... Verify = 11 順位:0011
        Friend Shared ReadOnly ii_支払日 As New IntegerHdTl(11)            ' ... Verify = 12 順位:0012
        Friend Shared ReadOnly ii_税期間区分 As New IntegerHdTl(12)            ' ... Verify = 13 順位:0013
        Friend Shared ReadOnly ii_支払月区分 As New IntegerHdTl(13)            ' ... Verify = 14 順位:0014
        Friend Shared ReadOnly ii_税端数桁区分 As New IntegerHdTl(14)            ' ... Verify = 15 順位:0015
        Friend Shared ReadOnly ii_税端数処理区分 As New IntegerHdTl(15)            ' ... Verify = 16 順位:0016
        Friend Shared ReadOnly ii_締日 As New IntegerHdTl(16)            ' ... Verify = 17 順位:0017
        ''' <summary>
        ''' Detail handles start at slot 17. The second argument, 11, equals the slot distance
        ''' between detail rows in the constructor's copy loop, so row two's 行番号 is slot 28. That
        ''' slot is not Qx 28, which is TL_合計売上金額 in the compact numbering.
        ''' </summary>
        Friend Shared ReadOnly ii_行番号 As New IntegerBdEd(17, 11)        ' ... Verify = 18 順位:0101
        Friend Shared ReadOnly ii_商品コード As New StringBdEd(18, 11)        ' ... Verify = 19 順位:0102
        Friend Shared ReadOnly ii_商品名称 As New StringBdEd(19, 11)        ' ... Verify = 20 順位:0103
        Friend Shared ReadOnly ii_売上数量 As New DecimalBdEd(20, 11)        ' ... Verify = 21 順位:0104
        Friend Shared ReadOnly ii_単位 As New StringBdEd(21, 11)        ' ... Verify = 22 順位:0105
        Friend Shared ReadOnly ii_売上単価 As New DecimalBdEd(22, 11)        ' ... Verify = 23 順位:0106
        Friend Shared ReadOnly ii_売上金額 As New DecimalBdEd(23, 11)        ' ... Verify = 24 順位:0107
        Friend Shared ReadOnly ii_消費税額 As New DecimalBdEd(24, 11)        ' ... Verify = 25 順位:0108
        Friend Shared ReadOnly ii_数量入力可否区分 As New IntegerBdEd(25, 11)        ' ... Verify = 26 順位:0109
        Friend Shared ReadOnly ii_税率コード As New IntegerBdEd(26, 11)        ' ... Verify = 27 順位:0110
        Friend Shared ReadOnly ii_税率 As New DecimalBdEd(27, 11)        ' ... Verify = 28 順位:0111
        ''' <summary>
        ''' The totals follow the 20 detail rows: 17 + 20 × 11 = 237, so 合計売上金額, 合計消費税額 and 摘要 take
        ''' slots 237, 238 and 239. In the Qx numbering used by il, iu, j3 and ix, the same items
        ''' are 28, 29 and 30.
        ''' </summary>
        Friend Shared ReadOnly ii_合計売上金額 As New DecimalHdTl(237)           ' ... Verify = 29 順位:0201
        Friend Shared ReadOnly ii_合計消費税額 As New DecimalHdTl(238)           ' ... Verify = 30 順位:0202
        Friend Shared ReadOnly ii_摘要 As New StringHdTl(239)           ' ... Verify = 31 順位:0301


        ''' <summary>
        ''' Set from pm_form in the constructor. ko compares the clicked menu object with its Mn_
        ''' members by reference, kq passes menu state to its SetMenuEnabled, and SetupOnePiece
        ''' reads its ActualWidth and ActualHeight.
        ''' </summary>
        Private myFormInstance As UIF_DataInput_10

        '------------------------------------------------------------------------------------------
        ' メニュークリック/KeyEvent 共通処理
        '------------------------------------------------------------------------------------------
        Protected Overrides Sub km(ByVal p1 As String)
            ' Handles command names. Each CM_ command sets ButtonClick, calls mv with that
            ' command's number and then moves the cursor. Most commands pass mv's result straight
            ' to SetCursor, but ENDCM and HELP always use 0, NEXTCM and PREV always use 1, and
            ' SLIST moves the cursor only under a condition. The CS_ names call nr and touch
            ' neither ButtonClick nor the cursor. A name that matches no branch does nothing.
            Dim vl_FormNext As Integer = 0
            If p1.Equals("CM_APPENDC") Then                                   ' ... 登録
                ButtonClick = True
                vl_FormNext = mv(1)                    ' ... FW コールAPPENDC
                NeglectLostFocusCheck = False
                SetCursor(vl_FormNext)
            ElseIf p1.Equals("CM_DELETECM") Then                                   ' ... 削除
                ButtonClick = True
                vl_FormNext = mv(12)                    ' ... FW コールDLTCM
                NeglectLostFocusCheck = False
                SetCursor(vl_FormNext)
            ElseIf p1.Equals("CM_ENDCM") Then                                   ' ... 終了
                ButtonClick = True
                ' NeglectLostFocusCheck is True only while mv(16) runs and is cleared right after
                ' it, so later commands find it False again.
                NeglectLostFocusCheck = True
                vl_FormNext = mv(16)                    ' ... FW コールENDCM
                NeglectLostFocusCheck = False
                SetCursor(0)
            ElseIf p1.Equals("CM_EXECUTE") Then                                   ' ... 実行
                ButtonClick = True
                ' Executing blocks re-entry. If an execute is already in progress, mv(18) is
                ' skipped, vl_FormNext stays 0 and the cursor goes to 0. ExplicitExec is True only
                ' for the duration of the mv(18) call.
                If Executing = False Then
                    Executing = True
                    ExplicitExec = True
                    vl_FormNext = mv(18)                    ' ... FW コールEXECUTE
                    ExplicitExec = False
                    Executing = False
                End If
                NeglectLostFocusCheck = False
                ' 結果画面表示によるファンクションの変化を反映
                SetCursor(vl_FormNext)
            ElseIf p1.Equals("CM_FIRST") Then                                   ' ... 先頭
                ButtonClick = True
                vl_FormNext = mv(20)                    ' ... FW コールFIRST
                NeglectLostFocusCheck = False
                SetCursor(vl_FormNext)
            ElseIf p1.Equals("CM_HELP") Then                                   ' ... ヘルプ
                ButtonClick = True
                vl_FormNext = mv(23)                    ' ... FW コールHELP
                NeglectLostFocusCheck = False
                SetCursor(0)
            ElseIf p1.Equals("CM_INDICATE") Then                                   ' ... 呼出
                ButtonClick = True
                vl_FormNext = mv(24)                    ' ... FW コールINDICATE
                NeglectLostFocusCheck = False
                SetCursor(vl_FormNext)
            ElseIf p1.Equals("CM_LAST") Then                                   ' ... 最終
                ButtonClick = True
                vl_FormNext = mv(27)                    ' ... FW コールLAST
                NeglectLostFocusCheck = False
                SetCursor(vl_FormNext)
            ElseIf p1.Equals("CM_NEXTCM") Then                                   ' ... 次候補
                ButtonClick = True
                vl_FormNext = mv(29)                    ' ... FW コールNEXTCM
                NeglectLostFocusCheck = False
                SetCursor(1)
            ElseIf p1.Equals("CM_PREV") Then                                   ' ... 前候補
                ButtonClick = True
                vl_FormNext = mv(34)                    ' ... FW コールPREV
                NeglectLostFocusCheck = False
                SetCursor(1)
            ElseIf p1.Equals("CM_SELECTCM") Then                                   ' ... 選択
                ButtonClick = True
                vl_FormNext = mv(39)                    ' ... FW コールSELCM
                NeglectLostFocusCheck = False
                SetCursor(vl_FormNext)
            ElseIf p1.Equals("CM_SLIST") Then                                   ' ... 一覧
                ButtonClick = True
                ' KeyDownMode is made equal to Mode before mv(42) runs, on this path and on ko's
                ' Mn_SList path alike.
                KeyDownMode = Me.Mode                   ' ... FW KeyDownModeをModeと同一に設定
                vl_FormNext = mv(42)                    ' ... FW コールSLISTCM
                NeglectLostFocusCheck = False
                ' 正常終了の場合にはEntryされる項目へ遷移、項目移動が無かった場合、飛んでいかないようにする
                If SListPx >= 0 OrElse CheckCode <> 0 Then
                    SetCursor(0)
                End If
            ElseIf p1.Equals("CM_UPDATEC") Then                                   ' ... 更新
                ButtonClick = True
                vl_FormNext = mv(45)                    ' ... FW コールUPDATEC
                NeglectLostFocusCheck = False
                SetCursor(vl_FormNext)
            ElseIf p1.Equals("CS_商品コード") Then
                ' The numbers 3 and 4 passed to nr in the next branches are the slots of 伝票日付 and
                ' 得意先コード.
                Me.nr(12, True)
            ElseIf p1.Equals("CS_伝票日付") Then
                Me.nr(3, True)
            ElseIf p1.Equals("CS_得意先コード") Then
                Me.nr(4, True)
            End If
        End Sub


        '------------------------------------------------------------------------------------------
        ' メニュー処理
        '------------------------------------------------------------------------------------------
        Protected Overrides Sub ko(ByVal p1 As Object)
            ' Handles menu clicks by comparing p1 by reference with myFormInstance's Mn_ items. An
            ' item that has a matching Cm_ button acts only while that button's IsEnabled is True,
            ' so a disabled button also silences its menu entry. Copy, cut, paste, the titles,
            ' resize and the undo entries call mv unconditionally. When Operable is False or
            ' Prohibited is True, the click is dropped before any mv call.
            Dim vl_FormNext As Integer = 0                      ' ... Form制御  次のマクロ
            ' ボタンDisableなら何もしない。
            If Me.Operable = False Then
                Return
            End If
            ' メニュー処理中なら何もしない
            If Me.Prohibited Then
                Return
            End If

            ' AboutDialog, AppHelp and FormHelp go to bi_uriageEntry with the form. Their Boolean
            ' result is not acted on, and no cursor move follows.
            If p1 Is myFormInstance.Mn_AboutDialog Then         ' ... 挨拶
                If bi_uriageEntry.AboutDialog_GetEvent(Me) Then
                End If
            ElseIf p1 Is myFormInstance.Mn_AppendC Then         ' ... 登録
                If DirectCast(myForm, UIF_DataInput_10).Cm_AppendC.IsEnabled Then
                    vl_FormNext = mv(1)                  ' ... FW コールAPPENDC
                    ' SetCursor(1) runs only when mv returns exactly 1; any other result leaves
                    ' the cursor where it is. Mn_SelectCm is the only entry that accepts any
                    ' result of 1 or more.
                    If vl_FormNext = 1 Then
                        SetCursor(1)
                    End If
                End If
            ElseIf p1 Is myFormInstance.Mn_AppHelp Then         ' ... アプリケーションヘルプ
                If bi_uriageEntry.AppHelp_GetEvent(Me) Then
                End If
            ElseIf p1 Is myFormInstance.Mn_Cancel Then          ' ... 取消
                ' Mode 3 blocks the detail-editing entries (cancel, clear detail, copy detail,
                ' delete detail, insert row): they only beep through aeBase and put the cursor at
                ' 0. ka refuses every typed character in the same mode.
                If Me.Mode = 3 Then
                    aeBase.AE_Beep()
                    SetCursor(0)
                Else
                    vl_FormNext = mv(2)                    ' ... FW コールCANCEL
                    If vl_FormNext = 1 Then
                        SetCursor(1)
                    End If
                End If
            ElseIf p1 Is myFormInstance.Mn_ClearDe Then         ' ... 明細変更取消
                If Me.Mode = 3 Then
                    aeBase.AE_Beep()
                    SetCursor(0)
                Else
                    vl_FormNext = mv(4)                    ' ... FW コールCLRDE
                    ' Clearing a detail always sends the cursor to 0, whatever mv(4) returns,
                    ' unlike the cancel path above.
                    SetCursor(0)
                End If
            ElseIf p1 Is myFormInstance.Mn_ClearItm Then        ' ... 項目変更取消
                ' Clearing an item has no Mode 3 guard, unlike the detail entries, and always ends
                ' with the cursor at 0.
                vl_FormNext = mv(5)                    ' ... FW コールCLRITM
                SetCursor(0)
            ElseIf p1 Is myFormInstance.Mn_CopyDe Then          ' ... 直前明細複写
                If Me.Mode = 3 Then
                    aeBase.AE_Beep()
                    SetCursor(0)
                Else
                    vl_FormNext = mv(7)                    ' ... FW コールCOPYDE
                End If
            ElseIf p1 Is myFormInstance.Mn_DeleteCm Then        ' ... 削除
                If DirectCast(myForm, UIF_DataInput_10).Cm_DeleteCm.IsEnabled Then
                    vl_FormNext = mv(12)                    ' ... FW コールDLTCM
                    If vl_FormNext = 1 Then
                        SetCursor(1)
                    End If
                End If
            ElseIf p1 Is myFormInstance.Mn_DeleteDe Then        ' ... 明細削除
                If Me.Mode = 3 Then
                    aeBase.AE_Beep()
                    SetCursor(0)
                Else
                    vl_FormNext = mv(13)                    ' ... FW コールDLTDE
                End If
            ElseIf p1 Is myFormInstance.Mn_EndCm Then           ' ... 終了
                If DirectCast(myForm, UIF_DataInput_10).Cm_EndCm.IsEnabled Then
                    vl_FormNext = mv(16)                   ' ... FW コールENDCM
                End If
            ElseIf p1 Is myFormInstance.Mn_Execute Then         ' ... 実行
                If DirectCast(myForm, UIF_DataInput_10).Cm_Execute.IsEnabled Then
                    ' Same re-entry guard as the CM_EXECUTE path in km. When the guard skips
                    ' mv(18), SetCursor receives 0.
                    If Executing = False Then
                        Executing = True
                        ExplicitExec = True
                        vl_FormNext = mv(18)               ' ... FW コールEXECUTE
                        ExplicitExec = False
                        Executing = False
                    End If
                    ' 結果画面表示によるファンクションの変化を反映
                    SetCursor(vl_FormNext)
                End If
            ElseIf p1 Is myFormInstance.Mn_First Then           ' ... 先頭
                If DirectCast(myForm, UIF_DataInput_10).Cm_First.IsEnabled Then
                    vl_FormNext = mv(20)                   ' ... FW コールFIRST
                    If vl_FormNext = 1 Then
                        SetCursor(1)
                    End If
                End If
            ElseIf p1 Is myFormInstance.Mn_FormHelp Then        ' ... フォームヘルプ
                If bi_uriageEntry.FormHelp_GetEvent(Me) Then
                End If
            ElseIf p1 Is myFormInstance.Mn_Help Then            ' ... ヘルプ
                If DirectCast(myForm, UIF_DataInput_10).Cm_Help.IsEnabled Then
                    vl_FormNext = mv(23)                   ' ... FW コールHELP
                End If
            ElseIf p1 Is myFormInstance.Mn_Indicate Then        ' ... 呼出
                If DirectCast(myForm, UIF_DataInput_10).Cm_Indicate.IsEnabled Then
                    vl_FormNext = mv(24)                   ' ... FW コールINDICATE
                    If vl_FormNext = 1 Then
                        SetCursor(1)
                    End If
                End If
            ElseIf p1 Is myFormInstance.Mn_InsertDe Then        ' ... 行挿入
                If Me.Mode = 3 Then
                    aeBase.AE_Beep()
                    SetCursor(0)
                Else
                    vl_FormNext = mv(25)                   ' ... FW コールINSERTDE
                    ' Inserting a row passes mv's result directly to SetCursor, so a result of 0
                    ' puts the cursor at 0.
                    SetCursor(vl_FormNext)
                End If
            ElseIf p1 Is myFormInstance.Mn_ItemCopy Then        ' ... 複写
                vl_FormNext = mv(47)                     ' ... FW コールITEMCOPY
            ElseIf p1 Is myFormInstance.Mn_ItemCut Then         ' ... 切取
                vl_FormNext = mv(48)                  ' ... FW コールITEMCUT
            ElseIf p1 Is myFormInstance.Mn_ItemPaste Then       ' ... 貼付
                vl_FormNext = mv(49)             ' ... FW コールITEMPASTE
            ElseIf p1 Is myFormInstance.Mn_Last Then            ' ... 最終
                If DirectCast(myForm, UIF_DataInput_10).Cm_Last.IsEnabled Then
                    vl_FormNext = mv(27)              ' ... FW コールLAST
                    If vl_FormNext = 1 Then
                        SetCursor(1)
                    End If
                End If
            ElseIf p1 Is myFormInstance.Mn_MenuTitle1 Then      ' ... タイトル
                ' All five title menus make the same call, mv(46), so which title was clicked does
                ' not reach mv.
                vl_FormNext = mv(46)
            ElseIf p1 Is myFormInstance.Mn_MenuTitle2 Then      ' ... タイトル
                vl_FormNext = mv(46)
            ElseIf p1 Is myFormInstance.Mn_MenuTitle3 Then      ' ... タイトル
                vl_FormNext = mv(46)
            ElseIf p1 Is myFormInstance.Mn_MenuTitle4 Then      ' ... タイトル
                vl_FormNext = mv(46)
            ElseIf p1 Is myFormInstance.Mn_MenuTitle5 Then      ' ... タイトル
                vl_FormNext = mv(46)
            ElseIf p1 Is myFormInstance.Mn_NextCm Then          ' ... 次候補
                If DirectCast(myForm, UIF_DataInput_10).Cm_NextCm.IsEnabled Then
                    ' Next and previous candidates move the cursor to 1 unconditionally, as in km.
                    vl_FormNext = mv(29)
                    SetCursor(1)
                End If
            ElseIf p1 Is myFormInstance.Mn_Prev Then            ' ... 前候補
                If DirectCast(myForm, UIF_DataInput_10).Cm_Prev.IsEnabled Then
                    vl_FormNext = mv(34)
                    SetCursor(1)
                End If
            ElseIf p1 Is myFormInstance.Mn_ResizeLarger Then    ' ... 大きく
                vl_FormNext = mv(51)
            ElseIf p1 Is myFormInstance.Mn_ResizeNormal Then    ' ... 標準の大きさ
                vl_FormNext = mv(52)
            ElseIf p1 Is myFormInstance.Mn_ResizeSmaller Then   ' ... 小さく
                vl_FormNext = mv(53)
            ElseIf p1 Is myFormInstance.Mn_SelectCm Then        ' ... 選択
                If DirectCast(myForm, UIF_DataInput_10).Cm_SelectCm.IsEnabled Then
                    vl_FormNext = mv(39)
                    If vl_FormNext >= 1 Then
                        SetCursor(1)
                    End If
                End If
            ElseIf p1 Is myFormInstance.Mn_SList Then           ' ... 一覧
                If DirectCast(myForm, UIF_DataInput_10).Cm_SList.IsEnabled Then
                    KeyDownMode = Me.Mode               ' ... FW KeyDownModeをModeと同一に設定
                    vl_FormNext = mv(42)                ' ... FW コールSLIST
                End If
            ElseIf p1 Is myFormInstance.Mn_UndoDe Then          ' ... 明細取消
                ' Undoing a detail always ends at cursor 0. Undoing an item, below, leaves the
                ' cursor alone.
                vl_FormNext = mv(43)                   ' ... FW コールUNDODE
                SetCursor(0)
            ElseIf p1 Is myFormInstance.Mn_UndoItem Then        ' ... 項目取消
                vl_FormNext = mv(44)                  ' ... FW コールUNDOITEM
            ElseIf p1 Is myFormInstance.Mn_UpdateC Then         ' ... 更新
                If DirectCast(myForm, UIF_DataInput_10).Cm_UpdateC.IsEnabled Then
                    vl_FormNext = mv(45)                ' ... FW コールUPDATEC
                    If vl_FormNext = 1 Then
                        SetCursor(1)
                    End If
                End If
            End If
        End Sub

        '------------------------------------------------------------------------------------------
        ' 再表示処理 (明細)
        '------------------------------------------------------------------------------------------
        Protected Overrides Function ie() As Integer
            ' Redisplays the detail. The next id comes from m2 before any recalculation, and m7
            ' then recomputes the detail with Px saved and restored. DerivedOrigin survives only
            ' when it starts with H: "HD_得意先コード" set by iu is kept, while "BD_売上数量" or "TL_合計売上金額"
            ' is cleared to an empty string.
            Dim vl_NextId As Integer
            vl_NextId = Me.m2()
            Me.DerivedFrom = "(ReCalc)"
            If Me.DerivedOrigin.StartsWith("H") Then
                ' 変わらず
            Else
                Me.DerivedOrigin = String.Empty     ' ... 自動
            End If
            Dim akt_NowPx As Integer = Me.Px
            m7()              ' ... Detail Px から変わり得る。
            ' Restoring Px undoes any move made inside m7, so the caller finds the same current
            ' position afterwards.
            Me.Px = akt_NowPx
            Return vl_NextId
        End Function

        '------------------------------------------------------------------------------------------
        ' 明細の再計算
        '------------------------------------------------------------------------------------------
        Protected Overrides Sub m7()
            ' Recomputes derived detail items for the row offset PxDe, in dependency order. The
            ' product code in slot 18 + PxDe feeds name, unit, unit price, quantity-entry flag and
            ' tax-rate code. The tax rate uses the tax-rate code and the product code, and amount,
            ' total sales, line tax and total tax follow. Each step runs only when mr(0, target)
            ' is True and hands its value to qd(1, ...). With PxDe at 0, as the constructor leaves
            ' it, the targets are row one's slots 19–27.
            If Me.mr(0, 19 + PxDe) Then             ' ... Bvs_商品名称
                qd(1, Me.na(bi_商品名称.Derived(Me, Me.mh(Me.nb(18 + PxDe).cuVal, Me.nb(18 + PxDe)))))
            End If
            If Me.mr(0, 21 + PxDe) Then             ' ... Bvs_単位
                qd(1, Me.na(bi_単位.Derived(Me, Me.mh(Me.nb(18 + PxDe).cuVal, Me.nb(18 + PxDe)))))
            End If
            If Me.mr(0, 22 + PxDe) Then             ' ... Bvs_売上単価
                qd(1, bi_売上単価.Derived(Me, Me.mh(Me.nb(18 + PxDe).cuVal, Me.nb(18 + PxDe))))
            End If
            If Me.mr(0, 25 + PxDe) Then             ' ... Bvs_数量入力可否区分
                qd(1, bi_数量入力可否区分.Derived(Me, Me.mh(Me.nb(18 + PxDe).cuVal, Me.nb(18 + PxDe))))
            End If
            If Me.mr(0, 26 + PxDe) Then             ' ... Bv_税率コード
                qd(1, bi_税率コード.Derived(Me, Me.mh(Me.nb(18 + PxDe).cuVal, Me.nb(18 + PxDe))))
            End If
            ' DerivedFrom names the item the following steps derive from and is overwritten group
            ' by group. After m7 returns, it holds Bd_消費税額.
            Me.DerivedFrom = "Bv_税率コード"
            If Me.mr(0, 27 + PxDe) Then                ' ... 税率
                qd(1, bi_税率.Derived(Me, Me.mg(Me.nb(26 + PxDe).cuVal), Me.mh(Me.nb(18 + PxDe).cuVal, Me.nb(18 + PxDe))))
            End If

            Me.DerivedFrom = "Bd_売上単価"
            If Me.mr(0, 23 + PxDe) Then             ' ... 売上金額
                ' The row amount is computed from quantity (slot 20 + PxDe) and unit price (slot
                ' 22 + PxDe). It must run after the unit price step above, which may have just
                ' replaced slot 22 from the product code.
                qd(1, bi_売上金額.DerivedLC(Me.md(Me.nb(20 + PxDe).cuVal), Me.md(Me.nb(22 + PxDe).cuVal)))
            End If
            Me.DerivedFrom = "Bd_売上金額"
            If Me.mr(0, 237) Then             ' ... 合計売上金額
                ' ml is given 23, the row-one slot of 売上金額, without PxDe, unlike the row-specific
                ' reads around it. The step runs after this row's amount is updated.
                qd(1, bi_合計売上金額.DerivedLC(Me.ml(23)))
            End If
            If Me.mr(0, 24 + PxDe) Then             ' ... 消費税額
                ' Line tax reads the line amount, the header settings 税期間区分 (slot 12), 税端数桁区分 (14)
                ' and 税端数処理区分 (15), and the line's tax rate (27 + PxDe). Those three header values
                ' are derived from the customer in m5 and in iu's 得意先コード branch.
                qd(1, bi_消費税額.DerivedLC(Me.md(Me.nb(23 + PxDe).cuVal), Me.mg(Me.nb(12).cuVal), Me.mg(Me.nb(14).cuVal), Me.mg(Me.nb(15).cuVal), Me.md(Me.nb(27 + PxDe).cuVal)))
            End If
            Me.DerivedFrom = "Bd_消費税額"

            If Me.mr(0, 238) Then             ' ... 合計消費税額
                ' Total tax reads total sales from slot 237, ml(24) for 消費税額, the same three
                ' header settings and the rate at 27 + PxDe. It therefore comes last, after all of
                ' those inputs have been refreshed above.
                qd(1, bi_合計消費税額.DerivedLC(Me.md(Me.nb(237).cuVal), Me.ml(24), Me.mg(Me.nb(12).cuVal), Me.mg(Me.nb(14).cuVal), Me.mg(Me.nb(15).cuVal), Me.md(Me.nb(27 + PxDe).cuVal)))
            End If
        End Sub

        '------------------------------------------------------------------------------------------
        ' 再表示処理 (ヘッダー)
        '------------------------------------------------------------------------------------------
        Protected Overrides Function ic() As Integer
            ' Redisplays the header. m1 supplies the next id, m5 recomputes the header values with
            ' Px preserved, and DerivedOrigin is cleared unless it starts with H, as in ie.
            ' DerivedFrom is set to (Recalc) here, but m5 overwrites it several times.
            Dim vl_NextId As Integer
            vl_NextId = Me.m1()
            Me.DerivedFrom = "(Recalc)"
            If Me.DerivedOrigin.StartsWith("H") Then
                ' 変わらず
            Else
                Me.DerivedOrigin = String.Empty     ' ... 自動
            End If
            Dim akt_NowPx As Integer = Me.Px
            m5()
            Me.Px = akt_NowPx
            Return vl_NextId
        End Function

        '------------------------------------------------------------------------------------------
        ' ヘッダーの再計算
        '------------------------------------------------------------------------------------------
        Protected Overrides Sub m5()
            ' Derives header values. 伝票区分名称 comes from the slip type in slot 1, and eight
            ' customer-based values (支払月区分, ランク, 得意先名称, 支払日, 締日, 税期間区分, 税端数桁区分, 税端数処理区分) come from
            ' the 得意先コード in slot 4. Values that depend on those follow. Each step runs only when
            ' mr(0, slot) is True.
            If Me.mr(0, 2) Then         ' ... Hd_伝票区分名称
                qd(1, Me.na(bi_伝票区分名称.DerivedLC(Me.mg(Me.nb(1).cuVal))))
            End If
            If Me.mr(0, 13) Then         ' ... Hv_支払月区分
                qd(1, bi_支払月区分.Derived(Me, Me.mh(Me.nb(4).cuVal, Me.nb(4))))
            End If
            If Me.mr(0, 10) Then         ' ... Hd_ランク
                qd(1, Me.na(bi_ランク.Derived(Me, Me.mh(Me.nb(4).cuVal, Me.nb(4)))))
            End If
            If Me.mr(0, 5) Then         ' ... Hd_得意先名称
                qd(1, Me.na(bi_得意先名称.Derived(Me, Me.mh(Me.nb(4).cuVal, Me.nb(4)))))
            End If
            If Me.mr(0, 11) Then         ' ... Hv_支払日
                qd(1, bi_支払日.Derived(Me, Me.mh(Me.nb(4).cuVal, Me.nb(4))))
            End If
            If Me.mr(0, 16) Then         ' ... Hv_締日
                qd(1, bi_締日.Derived(Me, Me.mh(Me.nb(4).cuVal, Me.nb(4))))
            End If
            If Me.mr(0, 12) Then         ' ... Hv_税期間区分
                qd(1, bi_税期間区分.Derived(Me, Me.mh(Me.nb(4).cuVal, Me.nb(4))))
            End If
            If Me.mr(0, 14) Then         ' ... Hv_税端数桁区分
                qd(1, bi_税端数桁区分.Derived(Me, Me.mh(Me.nb(4).cuVal, Me.nb(4))))
            End If
            If Me.mr(0, 15) Then         ' ... Hv_税端数処理区分
                qd(1, bi_税端数処理区分.Derived(Me, Me.mh(Me.nb(4).cuVal, Me.nb(4))))
            End If

            DerivedFrom = "Hv_締日"
            If Me.mr(0, 6) Then                   ' ... 支払予定日
                ' 支払予定日 is derived from the slip date (3), 締日 (16), 支払日 (11) and 支払月区分 (13). It
                ' must follow the customer steps that set 11, 13 and 16; placed above them, it
                ' would be computed from the previous customer's terms.
                qd(1, Me.na(bi_支払予定日.DerivedLC(Me.mh(Me.nb(3).cuVal, Me.nb(3)), Me.mg(Me.nb(16).cuVal), Me.mg(Me.nb(11).cuVal), Me.mg(Me.nb(13).cuVal))))
            End If
            DerivedFrom = "Hv_税期間区分"
            If Me.mr(0, 7) Then         ' ... Hd_税期間区分名称
                qd(1, Me.na(bi_税期間区分名称.DerivedLC(Me.mg(Me.nb(12).cuVal))))
            End If
            DerivedFrom = "Hv_税端数処理区分"
            If Me.mr(0, 238) Then  ' ... 合計消費税額
                ' Total tax is redone here because slots 12, 14 and 15 may have just changed with
                ' the customer. The rate it reads is the one at 27 + PxDe.
                qd(1, bi_合計消費税額.DerivedLC(Me.md(Me.nb(237).cuVal), Me.ml(24), Me.mg(Me.nb(12).cuVal), Me.mg(Me.nb(14).cuVal), Me.mg(Me.nb(15).cuVal), Me.md(Me.nb(27 + PxDe).cuVal)))
            End If
            DerivedFrom = "Hv_税端数桁区分"
            If Me.mr(0, 8) Then         ' ... Hd_税端数桁区分名称
                qd(1, Me.na(bi_税端数桁区分名称.DerivedLC(Me.mg(Me.nb(14).cuVal))))
            End If
            ' DerivedFrom is set to Hv_税端数処理区分 for the second time, so that is the value left
            ' after m5.
            DerivedFrom = "Hv_税端数処理区分"
            If Me.mr(0, 9) Then         ' ... Hd_税端数処理区分名称
                qd(1, Me.na(bi_税端数処理区分名称.DerivedLC(Me.mg(Me.nb(15).cuVal))))
            End If
        End Sub

        '------------------------------------------------------------------------------------------
        ' 再表示処理 (合計)
        '------------------------------------------------------------------------------------------
        Protected Overrides Function ih() As Integer
            ' Redisplays the totals. m4 supplies the next id, and m6 then recomputes them with Px
            ' preserved. Unlike ie and ic, this function does not set DerivedFrom, so it keeps
            ' whatever the previous step left.
            Dim vl_NextId As Integer
            vl_NextId = Me.m4()
            If Me.DerivedOrigin.StartsWith("H") Then
                ' 変わらず
            Else
                Me.DerivedOrigin = String.Empty     ' ... 自動
            End If
            Dim akt_NowPx As Integer = Me.Px
            m6()
            Me.Px = akt_NowPx
            Return vl_NextId
        End Function

        '------------------------------------------------------------------------------------------
        ' 合計の再計算
        '------------------------------------------------------------------------------------------
        Protected Overrides Sub m6()
            ' 現在合計を取り直し、表示する。
            If Me.mr(0, 238) Then ' ... 合計消費税額
                ' Only total tax is recomputed here. 合計売上金額 is not touched, so slot 237 must
                ' already be current from m7 or iu.
                qd(1, bi_合計消費税額.DerivedLC(Me.md(Me.nb(237).cuVal), Me.ml(24), Me.mg(Me.nb(12).cuVal), Me.mg(Me.nb(14).cuVal), Me.mg(Me.nb(15).cuVal), Me.md(Me.nb(27 + PxDe).cuVal)))
            End If
        End Sub

        '------------------------------------------------------------------------------------------
        ' 新規追加  1:NG 0:OK
        '------------------------------------------------------------------------------------------
        Protected Overrides Function gf() As Integer
            ' Like every delegating override below, this relies on SetupOnePiece having created
            ' bi_uriageEntry and adds no checks of its own; the form itself is the argument.
            Dim wl_ret As Integer
            wl_ret = bi_uriageEntry.Append(Me)
            Return wl_ret
        End Function

        Protected Overrides Function gg() As Boolean
            Dim wl_ret As Boolean
            ' The append check, paired with gf's Append, in the same way that gz pairs UpdateChk
            ' with gy's Update.
            wl_ret = bi_uriageEntry.AppendChk(Me)
            Return wl_ret
        End Function

        '------------------------------------------------------------------------------------------
        ' Form内共通処理呼び出し
        '------------------------------------------------------------------------------------------
        ' CloseBLcl
        '------------------------------------------------------------------------------------------
        Protected Overrides Function h4() As Boolean
            Dim vl_ret As Boolean
            ' The close hook CloseBLcl receives the form, while ge's Close below is called with no
            ' arguments.
            vl_ret = bi_uriageEntry.CloseBLcl(Me)
            Return vl_ret
        End Function

        '------------------------------------------------------------------------------------------
        ' Form内共通処理呼び出し
        '------------------------------------------------------------------------------------------
        ' Close
        '------------------------------------------------------------------------------------------
        Protected Overrides Function ge() As Integer
            Dim wl_ret As Integer
            wl_ret = bi_uriageEntry.Close()
            Return wl_ret
        End Function


        '------------------------------------------------------------------------------------------
        ' サブルーチン処理  戻り値OK:0
        '------------------------------------------------------------------------------------------
        Protected Overrides Function h2(ByVal p9 As Object) As Object
            Dim vl_ret As Object
            ' Form内共通処理
            vl_ret = bi_uriageEntry.Central(Me, p9)
            Return vl_ret
        End Function

        '------------------------------------------------------------------------------------------
        ' 現行キーでの表示
        '------------------------------------------------------------------------------------------
        Protected Overrides Function gh() As Integer
            Dim wl_ret As Integer
            ' Redisplay with the current key is handled entirely by UriageEntry.Current, and its
            ' integer result is returned unchanged.
            wl_ret = bi_uriageEntry.Current(Me)
            Return wl_ret
        End Function

        '------------------------------------------------------------------------------------------
        ' データ削除/削除処理
        '------------------------------------------------------------------------------------------
        Protected Overrides Function gi() As Integer
            Dim wl_ret As Integer
            ' Deletion is decided and carried out by UriageEntry.Delete. This class adds no
            ' confirmation step of its own.
            wl_ret = bi_uriageEntry.Delete(Me)
            Return wl_ret
        End Function

        '------------------------------------------------------------------------------------------
        ' データ表示/先頭
        '------------------------------------------------------------------------------------------
        Protected Overrides Function gl() As Integer
            Dim wl_ret As Integer
            wl_ret = bi_uriageEntry.First(Me)
            Return wl_ret
        End Function
        '------------------------------------------------------------------------------------------
        ' データ表示/呼出
        '------------------------------------------------------------------------------------------
        Protected Overrides Function gn() As Boolean
            Dim wl_ret As Boolean
            ' Indicate returns a Boolean, unlike First, Last, NextFh, Prev and SelectFh, which
            ' return integers.
            wl_ret = bi_uriageEntry.Indicate(Me)
            Return wl_ret
        End Function

        '------------------------------------------------------------------------------------------
        ' データ表示/最終
        '------------------------------------------------------------------------------------------
        Protected Overrides Function gr() As Integer
            Dim wl_ret As Integer
            wl_ret = bi_uriageEntry.Last(Me)
            Return wl_ret
        End Function

        '------------------------------------------------------------------------------------------
        ' モニタコマンドの制御
        '------------------------------------------------------------------------------------------
        Protected Overrides Sub kq()

            ' MonitorMenuを変更。
            Dim wl_KeyOnMode As Integer = Me.mu()       ' ... KeyDownされているときの状態
            ' Menu enabling depends on three inputs: the key-down state from mu, the current Mode
            ' and InitValStatus. The form's SetMenuEnabled applies them, and WorkBool then
            ' receives the result of jh.
            myFormInstance.SetMenuEnabled(wl_KeyOnMode, Me.Mode, Me.InitValStatus)

            ' 結果画面表示によるファンクションの変化を反映
            Me.WorkBool = Me.jh()
        End Sub

        '------------------------------------------------------------------------------------------
        ' データ表示(SLIST、SELECTCM)/次候補
        '------------------------------------------------------------------------------------------
        Protected Overrides Function gs() As Integer
            Dim wl_ret As Integer
            ' The candidate moves (gs, gt) and select (gu) go to NextFh, Prev and SelectFh, and
            ' each result passes through unchanged.
            wl_ret = bi_uriageEntry.NextFh(Me)
            Return wl_ret
        End Function

        '------------------------------------------------------------------------------------------
        ' Form内共通処理呼び出し
        '------------------------------------------------------------------------------------------
        ' OpenBLcl    = TRUE ' ... デスクトップは、(TRUE)なので設定なし
        '------------------------------------------------------------------------------------------
        Protected Overrides Function g4() As Boolean
            ' Always True, so this opening step cannot fail in this form.
            Return True
        End Function

        '------------------------------------------------------------------------------------------
        ' Form内共通処理呼び出し
        '------------------------------------------------------------------------------------------
        ' OpenALcl
        '------------------------------------------------------------------------------------------
        Protected Overrides Function h5() As Boolean
            Dim vl_ret As Boolean
            ' Form-level OpenALcl. jf below runs the per-item OpenALcl calls separately.
            vl_ret = bi_uriageEntry.OpenALcl(Me)
            Return vl_ret
        End Function

        '------------------------------------------------------------------------------------------
        ' データ表示(SLIST、SELECTCM)/前候補
        '------------------------------------------------------------------------------------------
        Protected Overrides Function gt() As Integer
            Dim wl_ret As Integer
            wl_ret = bi_uriageEntry.Prev(Me)
            Return wl_ret
        End Function

        '------------------------------------------------------------------------------------------
        ' データ表示/選択
        '------------------------------------------------------------------------------------------
        Protected Overrides Function gu() As Integer
            Dim wl_ret As Integer
            wl_ret = bi_uriageEntry.SelectFh(Me)
            Return wl_ret
        End Function

        '------------------------------------------------------------------------------------------
        ' 更新/更新処理
        '------------------------------------------------------------------------------------------
        Protected Overrides Function gy() As Integer
            Dim wl_ret As Integer
            ' Update and UpdateChk (gz) both go to bi_uriageEntry. Any ordering between them is
            ' left to the caller.
            wl_ret = bi_uriageEntry.Update(Me)
            Return wl_ret
        End Function

        '------------------------------------------------------------------------------------------
        ' 更新/更新チェック
        '------------------------------------------------------------------------------------------
        Protected Overrides Function gz() As Boolean
            Dim wl_ret As Boolean
            wl_ret = bi_uriageEntry.UpdateChk(Me)
            Return wl_ret
        End Function

        '------------------------------------------------------------------------------------------
        ' キー入力チェック/HD_売上伝票番号:順位0001/他
        '------------------------------------------------------------------------------------------
        Protected Overrides Function il() As Integer
            ' Checks the value just entered for the item at Qx. Each branch passes Me.sy,
            ' converted by mg or mh, to that item's check and returns the integer result. Qx
            ' values without a branch here, such as 2, 5, the Hv_/Bv_ items or the totals, go to
            ' MyBase.il. For 商品コード, the slot 18 + PxDe and De2 are passed as well.
            Dim wl_ret As Integer
            If Me.Qx = 0 Then        ' HD_売上伝票番号
                ' The slip number is checked by its own object, not by a Hanbai.Item object.
                wl_ret = bi_uriageEntry_売上伝票番号.UriageEntry_売上伝票番号_Check(Me, Me.mg(Me.sy))
            ElseIf Me.Qx = 1 Then        ' HD_伝票区分
                wl_ret = bi_伝票区分.CheckLC(Me.mg(Me.sy))
            ElseIf Me.Qx = 3 Then        ' HD_伝票日付
                wl_ret = bi_伝票日付.CheckLC(Me.mh(Me.sy, Me.nb(3)), Me)
            ElseIf Me.Qx = 4 Then        ' HD_得意先コード
                wl_ret = bi_得意先コード.Check(Me, Me.mh(Me.sy, Me.nb(4)))
            ElseIf Me.Qx = 10 Then        ' HD_ランク
                wl_ret = bi_ランク.CheckLC(Me.mh(Me.sy, Me.nb(10)))
            ElseIf Me.Qx = 18 Then        ' BD_商品コード
                wl_ret = bi_uriageEntry.UriageEntry_商品コード_Check(Me, Me.mh(Me.sy, Me.nb(18 + PxDe)), De2)
            Else
                wl_ret = MyBase.il()
            End If
            Return wl_ret
        End Function

        '------------------------------------------------------------------------------------------
        ' キー入力制御/HD_売上伝票番号:順位0001/他
        '------------------------------------------------------------------------------------------
        Protected Overrides Function jb(ByVal p9 As Object) As Object
            ' Central handling for the key items: slip number (Qx 0), 得意先コード (4), 商品コード (18) and
            ' 税率コード (26). Qx 26 has a branch here but none in il. Every other Qx goes to
            ' MyBase.jb.
            If Me.Qx = 0 Then        ' HD_売上伝票番号
                Return bi_uriageEntry_売上伝票番号.UriageEntry_売上伝票番号_Central(Me, p9)
            ElseIf Me.Qx = 4 Then
                Return bi_得意先コード.Central(Me, p9) ' ... 得意先コード
            ElseIf Me.Qx = 18 Then
                Return bi_商品コード.Central(Me, p9)        ' ... 商品コード
            ElseIf Me.Qx = 26 Then
                Return bi_税率コード.Central(Me, p9)        ' ... 税率コード
            End If
            Return MyBase.jb(p9)
        End Function

        '------------------------------------------------------------------------------------------
        ' 関連項目の再計算
        '------------------------------------------------------------------------------------------
        Protected Overrides Function iu(ByVal p1 As Integer) As Integer
            ' 伝票区分
            If Me.Qx = 1 Then      ' HD_伝票区分
                ' Recomputes the items that depend on the key item at Qx, but only when p1 is 2 or
                ' more. Below that, the branch still returns 0 and never falls back to MyBase.iu,
                ' so p1 = 1 on 伝票区分 changes nothing. Every branch follows the same order: set
                ' DerivedOrigin to the source item, call n6 on each dependent slot while mx(0) is
                ' True, then derive in dependency order.
                If p1 >= 2 Then
                    Me.DerivedOrigin = "HD_伝票区分"
                    If Me.mx(0) Then
                        Me.n6(2)
                    End If
                    ' Hd_伝票区分名称
                    If Me.mr(0, 2) Then
                        qd(1, Me.na(bi_伝票区分名称.DerivedLC(Me.mg(Me.nb(1).cuVal))))
                    End If
                End If
                Return 0
            End If
            ' 伝票日付
            If Me.Qx = 3 Then      ' HD_伝票日付
                ' The slip date has a single dependant, 支払予定日 in slot 6.
                If p1 >= 2 Then
                    Me.DerivedOrigin = "HD_伝票日付"
                    If Me.mx(0) Then
                        Me.n6(6)
                    End If
                    ' Hd_支払予定日
                    If Me.mr(0, 6) Then
                        qd(1, Me.na(bi_支払予定日.DerivedLC(Me.mh(Me.nb(3).cuVal, Me.nb(3)), Me.mg(Me.nb(16).cuVal), Me.mg(Me.nb(11).cuVal), Me.mg(Me.nb(13).cuVal))))          ' ... 支払予定日
                    End If
                End If

                Return 0
            End If
            ' 得意先コード
            If Me.Qx = 4 Then      ' HD_得意先コード
                If p1 >= 2 Then
                    ' A new customer drives thirteen slots. Slots 10, 5, 13, 11, 12, 14, 15 and 16
                    ' come straight from the code in slot 4, and 6, 7, 238, 8 and 9 are computed
                    ' from those, so the second group must stay after the first.
                    Me.DerivedOrigin = "HD_得意先コード"
                    If Me.mx(0) Then
                        Me.n6(10)
                    End If
                    If Me.mx(0) Then
                        Me.n6(5)
                    End If
                    If Me.mx(0) Then
                        Me.n6(13)
                    End If
                    If Me.mx(0) Then
                        Me.n6(11)
                    End If
                    If Me.mx(0) Then
                        Me.n6(12)
                    End If
                    If Me.mx(0) Then
                        Me.n6(14)
                    End If
                    If Me.mx(0) Then
                        Me.n6(15)
                    End If
                    If Me.mx(0) Then
                        Me.n6(16)
                    End If
                    If Me.mx(0) Then
                        Me.n6(6)
                    End If
                    If Me.mx(0) Then
                        Me.n6(7)
                    End If
                    If Me.mx(0) Then
                        Me.n6(238)
                    End If
                    If Me.mx(0) Then
                        Me.n6(8)
                    End If
                    If Me.mx(0) Then
                        Me.n6(9)
                    End If
                    ' Hd_ランク
                    If Me.mr(0, 10) Then
                        qd(1, Me.na(bi_ランク.Derived(Me, Me.mh(Me.nb(4).cuVal, Me.nb(4)))))
                    End If
                    ' Hd_得意先名称
                    If Me.mr(0, 5) Then
                        qd(1, Me.na(bi_得意先名称.Derived(Me, Me.mh(Me.nb(4).cuVal, Me.nb(4)))))
                    End If
                    ' Hv_支払月区分
                    If Me.mr(0, 13) Then
                        qd(1, bi_支払月区分.Derived(Me, Me.mh(Me.nb(4).cuVal, Me.nb(4))))
                    End If
                    ' Hv_支払日
                    If Me.mr(0, 11) Then
                        qd(1, bi_支払日.Derived(Me, Me.mh(Me.nb(4).cuVal, Me.nb(4))))
                    End If
                    ' Hv_税期間区分
                    If Me.mr(0, 12) Then
                        qd(1, bi_税期間区分.Derived(Me, Me.mh(Me.nb(4).cuVal, Me.nb(4))))
                    End If
                    ' Hv_税端数桁区分
                    If Me.mr(0, 14) Then
                        qd(1, bi_税端数桁区分.Derived(Me, Me.mh(Me.nb(4).cuVal, Me.nb(4))))
                    End If
                    ' Hv_税端数処理区分
                    If Me.mr(0, 15) Then
                        qd(1, bi_税端数処理区分.Derived(Me, Me.mh(Me.nb(4).cuVal, Me.nb(4))))
                    End If
                    ' Hv_締日
                    If Me.mr(0, 16) Then
                        qd(1, bi_締日.Derived(Me, Me.mh(Me.nb(4).cuVal, Me.nb(4))))
                    End If
                    ' FROMはHv_締日
                    Me.DerivedFrom = "Hv_締日"
                    ' Hd_支払予定日
                    If Me.mr(0, 6) Then
                        ' 支払予定日 is recomputed from the new customer's 締日, 支払日 and 支払月区分 together
                        ' with the unchanged slip date in slot 3.
                        qd(1, Me.na(bi_支払予定日.DerivedLC(Me.mh(Me.nb(3).cuVal, Me.nb(3)), Me.mg(Me.nb(16).cuVal), Me.mg(Me.nb(11).cuVal), Me.mg(Me.nb(13).cuVal))))          ' ... 支払予定日
                    End If
                    DerivedFrom = "Hv_税期間区分"
                    ' Hd_税期間区分名称
                    If Me.mr(0, 7) Then
                        qd(1, Me.na(bi_税期間区分名称.DerivedLC(Me.mg(Me.nb(12).cuVal))))
                    End If
                    DerivedFrom = "Hv_税端数処理区分"
                    ' Tl_合計消費税額
                    If Me.mr(0, 238) Then
                        ' Total tax follows because 税期間区分, 税端数桁区分 and 税端数処理区分 may now differ. This
                        ' branch does not recompute any line tax in slots 24 + PxDe.
                        qd(1, bi_合計消費税額.DerivedLC(Me.md(Me.nb(237).cuVal), Me.ml(24), Me.mg(Me.nb(12).cuVal), Me.mg(Me.nb(14).cuVal), Me.mg(Me.nb(15).cuVal), Me.md(Me.nb(27 + PxDe).cuVal)))         ' ... 合計消費税額
                    End If
                    DerivedFrom = "Hv_税端数桁区分"
                    ' Hd_税端数桁区分名称
                    If Me.mr(0, 8) Then
                        qd(1, Me.na(bi_税端数桁区分名称.DerivedLC(Me.mg(Me.nb(14).cuVal))))
                    End If
                    DerivedFrom = "Hv_税端数処理区分"
                    ' Hd_税端数処理区分名称
                    If Me.mr(0, 9) Then
                        qd(1, Me.na(bi_税端数処理区分名称.DerivedLC(Me.mg(Me.nb(15).cuVal))))
                    End If
                End If
                Return 0
            End If
            ' 商品コード
            If Me.Qx = 18 Then      ' BD_商品コード
                If p1 >= 2 Then
                    ' A new product code drives ten slots: the name, unit, unit price,
                    ' quantity-entry flag, tax-rate code and tax rate of the row at PxDe, then its
                    ' amount and line tax, then both totals. The order follows the data: the rate
                    ' needs the tax-rate code, the amount needs the new unit price, and the line
                    ' tax needs the amount and the rate.
                    Me.DerivedOrigin = "BD_商品コード"
                    If Me.mx(0) Then
                        '...<< Bd_商品名称 >>
                        Me.n6(19 + PxDe)
                    End If
                    If Me.mx(0) Then
                        Me.n6(21 + PxDe)
                    End If
                    If Me.mx(0) Then
                        Me.n6(22 + PxDe)
                    End If
                    If Me.mx(0) Then
                        Me.n6(25 + PxDe)
                    End If
                    If Me.mx(0) Then
                        Me.n6(26 + PxDe)
                    End If
                    If Me.mx(0) Then
                        Me.n6(27 + PxDe)
                    End If
                    If Me.mx(0) Then
                        '...<< Bd_売上金額 >>
                        Me.n6(23 + PxDe)
                    End If
                    If Me.mx(0) Then
                        '...<< Bd_消費税額 >>
                        Me.n6(24 + PxDe)
                    End If
                    If Me.mx(0) Then
                        Me.n6(237)
                    End If
                    If Me.mx(0) Then
                        Me.n6(238)
                    End If
                    ' Bd_商品名称
                    If Me.mr(0, 19 + PxDe) Then
                        qd(1, Me.na(bi_商品名称.Derived(Me, Me.mh(Me.nb(18 + PxDe).cuVal, Me.nb(18 + PxDe)))))
                    End If
                    If Me.mr(0, 21 + PxDe) Then             ' ... Bd_単位
                        qd(1, Me.na(bi_単位.Derived(Me, Me.mh(Me.nb(18 + PxDe).cuVal, Me.nb(18 + PxDe)))))
                    End If
                    If Me.mr(0, 22 + PxDe) Then             ' ... Bd_売上単価
                        qd(1, bi_売上単価.Derived(Me, Me.mh(Me.nb(18 + PxDe).cuVal, Me.nb(18 + PxDe))))
                    End If
                    If Me.mr(0, 25 + PxDe) Then             ' ... Bv_数量入力可否区分
                        qd(1, bi_数量入力可否区分.Derived(Me, Me.mh(Me.nb(18 + PxDe).cuVal, Me.nb(18 + PxDe))))
                    End If
                    If Me.mr(0, 26 + PxDe) Then             ' ... Bv_税率コード
                        qd(1, bi_税率コード.Derived(Me, Me.mh(Me.nb(18 + PxDe).cuVal, Me.nb(18 + PxDe))))
                    End If
                    Me.DerivedFrom = "Bv_税率コード"
                    If Me.mr(0, 27 + PxDe) Then                ' ... 税率
                        qd(1, bi_税率.Derived(Me, Me.mg(Me.nb(26 + PxDe).cuVal), Me.mh(Me.nb(18 + PxDe).cuVal, Me.nb(18 + PxDe))))
                    End If

                    Me.DerivedFrom = "Bd_売上単価"
                    If Me.mr(0, 23 + PxDe) Then             ' ... 売上金額
                        qd(1, bi_売上金額.DerivedLC(Me.md(Me.nb(20 + PxDe).cuVal), Me.md(Me.nb(22 + PxDe).cuVal)))
                    End If
                    Me.DerivedFrom = "Bd_売上金額"
                    If Me.mr(0, 24 + PxDe) Then             ' ... 消費税額
                        qd(1, bi_消費税額.DerivedLC(Me.md(Me.nb(23 + PxDe).cuVal), Me.mg(Me.nb(12).cuVal), Me.mg(Me.nb(14).cuVal), Me.mg(Me.nb(15).cuVal), Me.md(Me.nb(27 + PxDe).cuVal)))
                    End If
                    ' In this branch, total sales is derived after the line tax, whereas m7
                    ' derives it before. Neither step reads the other's result, because the line
                    ' tax reads slot 23 + PxDe and not slot 237.
                    If Me.mr(0, 237) Then             ' ... 合計売上金額
                        qd(1, bi_合計売上金額.DerivedLC(Me.ml(23)))
                    End If
                    Me.DerivedFrom = "Tl_合計売上金額"

                    If Me.mr(0, 238) Then
                        qd(1, bi_合計消費税額.DerivedLC(Me.md(Me.nb(237).cuVal), Me.ml(24), Me.mg(Me.nb(12).cuVal), Me.mg(Me.nb(14).cuVal), Me.mg(Me.nb(15).cuVal), Me.md(Me.nb(27 + PxDe).cuVal)))
                    End If
                End If
                Return 0
            End If
            ' 売上数量
            If Me.Qx = 20 Then      ' BD_売上数量
                If p1 >= 2 Then
                    ' A quantity change leaves the product-based values alone. It recomputes only
                    ' the row amount and line tax and the two totals, the same set as the 売上単価
                    ' branch below.
                    Me.DerivedOrigin = "BD_売上数量"
                    If Me.mx(0) Then
                        '...<< Bd_売上金額 >>
                        Me.n6(23 + PxDe)
                    End If
                    If Me.mx(0) Then
                        '...<< Bd_消費税額 >>
                        Me.n6(24 + PxDe)
                    End If
                    If Me.mx(0) Then
                        Me.n6(237)
                    End If
                    If Me.mx(0) Then
                        Me.n6(238)
                    End If

                    If Me.mr(0, 23 + PxDe) Then             ' ... 売上金額
                        qd(1, bi_売上金額.DerivedLC(Me.md(Me.nb(20 + PxDe).cuVal), Me.md(Me.nb(22 + PxDe).cuVal)))
                    End If
                    Me.DerivedFrom = "Bd_売上金額"

                    If Me.mr(0, 24 + PxDe) Then             ' ... 消費税額
                        qd(1, bi_消費税額.DerivedLC(Me.md(Me.nb(23 + PxDe).cuVal), Me.mg(Me.nb(12).cuVal), Me.mg(Me.nb(14).cuVal), Me.mg(Me.nb(15).cuVal), Me.md(Me.nb(27 + PxDe).cuVal)))
                    End If
                    If Me.mr(0, 237) Then             ' ... 合計売上金額
                        qd(1, bi_合計売上金額.DerivedLC(Me.ml(23)))
                    End If
                    Me.DerivedFrom = "Tl_合計売上金額"

                    If Me.mr(0, 238) Then
                        qd(1, bi_合計消費税額.DerivedLC(Me.md(Me.nb(237).cuVal), Me.ml(24), Me.mg(Me.nb(12).cuVal), Me.mg(Me.nb(14).cuVal), Me.mg(Me.nb(15).cuVal), Me.md(Me.nb(27 + PxDe).cuVal)))
                    End If
                End If
                Return 0
            End If
            ' 売上単価
            If Me.Qx = 22 Then      ' BD_売上単価
                If p1 >= 2 Then
                    Me.DerivedOrigin = "BD_売上単価"
                    If Me.mx(0) Then
                        '...<< Bd_売上金額 >>
                        Me.n6(23 + PxDe)
                    End If
                    If Me.mx(0) Then
                        '...<< Bd_消費税額 >>
                        Me.n6(24 + PxDe)
                    End If
                    If Me.mx(0) Then
                        Me.n6(237)
                    End If
                    If Me.mx(0) Then
                        Me.n6(238)
                    End If
                    ' Bd_売上金額/Bd_消費税額
                    If Me.mr(0, 23 + PxDe) Then             ' ... 売上金額
                        qd(1, bi_売上金額.DerivedLC(Me.md(Me.nb(20 + PxDe).cuVal), Me.md(Me.nb(22 + PxDe).cuVal)))
                    End If
                    Me.DerivedFrom = "Bd_売上金額"
                    If Me.mr(0, 24 + PxDe) Then             ' ... 消費税額
                        qd(1, bi_消費税額.DerivedLC(Me.md(Me.nb(23 + PxDe).cuVal), Me.mg(Me.nb(12).cuVal), Me.mg(Me.nb(14).cuVal), Me.mg(Me.nb(15).cuVal), Me.md(Me.nb(27 + PxDe).cuVal)))
                    End If
                    If Me.mr(0, 237) Then             ' ... 合計売上金額
                        qd(1, bi_合計売上金額.DerivedLC(Me.ml(23)))
                    End If
                    Me.DerivedFrom = "Tl_合計売上金額"
                    If Me.mr(0, 238) Then
                        qd(1, bi_合計消費税額.DerivedLC(Me.md(Me.nb(237).cuVal), Me.ml(24), Me.mg(Me.nb(12).cuVal), Me.mg(Me.nb(14).cuVal), Me.mg(Me.nb(15).cuVal), Me.md(Me.nb(27 + PxDe).cuVal)))
                    End If
                End If
                Return 0
            End If
            ' 売上金額
            If Me.Qx = 23 Then      ' BD_売上金額
                If p1 >= 2 Then
                    ' When the amount itself is keyed (Qx 23), it is not recomputed from quantity
                    ' and price. Only the line tax and both totals follow, so the typed amount
                    ' stays in slot 23 + PxDe.
                    Me.DerivedOrigin = "BD_売上金額"
                    If Me.mx(0) Then
                        '...<< Bd_消費税額 >>
                        Me.n6(24 + PxDe)
                    End If
                    If Me.mx(0) Then
                        Me.n6(237)
                    End If
                    If Me.mx(0) Then
                        Me.n6(238)
                    End If
                    If Me.mr(0, 24 + PxDe) Then             ' ... 消費税額
                        qd(1, bi_消費税額.DerivedLC(Me.md(Me.nb(23 + PxDe).cuVal), Me.mg(Me.nb(12).cuVal), Me.mg(Me.nb(14).cuVal), Me.mg(Me.nb(15).cuVal), Me.md(Me.nb(27 + PxDe).cuVal)))
                    End If
                    If Me.mr(0, 237) Then             ' ... 合計売上金額
                        qd(1, bi_合計売上金額.DerivedLC(Me.ml(23)))
                    End If
                    Me.DerivedFrom = "Tl_合計売上金額"
                    If Me.mr(0, 238) Then
                        qd(1, bi_合計消費税額.DerivedLC(Me.md(Me.nb(237).cuVal), Me.ml(24), Me.mg(Me.nb(12).cuVal), Me.mg(Me.nb(14).cuVal), Me.mg(Me.nb(15).cuVal), Me.md(Me.nb(27 + PxDe).cuVal)))
                    End If
                End If
                Return 0
            End If

            ' 消費税額
            If Me.Qx = 24 Then      ' BD_消費税額
                If p1 >= 2 Then
                    ' A keyed line tax (Qx 24) refreshes only the total tax; 合計売上金額 is not
                    ' touched.
                    Me.DerivedOrigin = "BD_消費税額"
                    If Me.mx(0) Then
                        Me.n6(238)
                    End If
                    If Me.mr(0, 238) Then
                        qd(1, bi_合計消費税額.DerivedLC(Me.md(Me.nb(237).cuVal), Me.ml(24), Me.mg(Me.nb(12).cuVal), Me.mg(Me.nb(14).cuVal), Me.mg(Me.nb(15).cuVal), Me.md(Me.nb(27 + PxDe).cuVal)))
                    End If
                End If
                Return 0
            End If

            ' Tl 合計売上金額
            If Me.Qx = 28 Then      ' TL_合計売上金額
                If p1 >= 2 Then
                    ' Qx 28 is total sales in the compact numbering (slot 237), and a typed total
                    ' refreshes only the total tax. This DerivedOrigin starts with T, so ie and ic
                    ' clear it.
                    Me.DerivedOrigin = "TL_合計売上金額"
                    If Me.mx(0) Then
                        Me.n6(238)
                    End If
                    If Me.mr(0, 238) Then
                        qd(1, bi_合計消費税額.DerivedLC(Me.md(Me.nb(237).cuVal), Me.ml(24), Me.mg(Me.nb(12).cuVal), Me.mg(Me.nb(14).cuVal), Me.mg(Me.nb(15).cuVal), Me.md(Me.nb(27 + PxDe).cuVal)))
                    End If
                End If
                Return 0
            End If


            ' Any other Qx, including those without dependants such as 伝票区分名称 or 摘要, falls back to
            ' MyBase.iu with p1 unchanged.
            Return MyBase.iu(p1)
        End Function

        '------------------------------------------------------------------------------------------
        ' ヘルプ
        '------------------------------------------------------------------------------------------
        Protected Overrides Sub j3()
            ' Help for the item at Qx, with the Boolean result stored in WorkBool. Help and ix's
            ' prompts branch on the same Qx set (0, 1, 3, 4, 5, 10, 18–23, 30). Any other Qx, such
            ' as 24 消費税額 or the Hv_/Bv_ items, uses MyBase.j3.
            If Me.Qx = 0 Then        ' HD_売上伝票番号
                WorkBool = bi_uriageEntry_売上伝票番号.UriageEntry_売上伝票番号_Help(Me)
            ElseIf Me.Qx = 1 Then        ' HD_伝票区分
                WorkBool = bi_伝票区分.Help(Me)
            ElseIf Me.Qx = 3 Then        ' HD_伝票日付
                WorkBool = bi_伝票日付.Help(Me)
            ElseIf Me.Qx = 4 Then        ' HD_得意先コード
                WorkBool = bi_得意先コード.Help(Me)
            ElseIf Me.Qx = 5 Then        ' HD_得意先名称
                WorkBool = bi_得意先名称.Help(Me)
            ElseIf Me.Qx = 10 Then        ' HD_ランク
                WorkBool = bi_ランク.Help(Me)
            ElseIf Me.Qx = 18 Then       ' BD_商品コード
                WorkBool = bi_商品コード.Help(Me)
            ElseIf Me.Qx = 19 Then       ' BD_商品名称
                WorkBool = bi_商品名称.Help(Me)
            ElseIf Me.Qx = 20 Then       ' BD_売上数量
                WorkBool = bi_売上数量.Help(Me)
            ElseIf Me.Qx = 21 Then       ' BD_単位
                WorkBool = bi_単位.Help(Me)
            ElseIf Me.Qx = 22 Then       ' BD_売上単価
                WorkBool = bi_売上単価.Help(Me)
            ElseIf Me.Qx = 23 Then       ' BD_売上金額
                WorkBool = bi_売上金額.Help(Me)
            ElseIf Me.Qx = 30 Then       ' TL_摘要
                WorkBool = bi_摘要.Help(Me)
            Else
                MyBase.j3()
            End If
        End Sub

        '------------------------------------------------------------------------------------------
        ' 初期値表示
        '------------------------------------------------------------------------------------------
        Protected Overrides Sub ik(ByVal p1 As Integer, ByVal p3 As Short)
            ' Writes the initial value of the item at Qx, passing p3 through. The slip number is
            ' always written through n4, while 伝票区分, 伝票日付 and 行番号 are written through m9 only when
            ' mz() is True. Integer values are wrapped in WrpInteger before m9, and the date
            ' string goes through na. Any other Qx gets no initial value here and no base call.
            If Me.Qx = 0 Then        ' HD_売上伝票番号
                Me.n4(0, bi_uriageEntry_売上伝票番号.UriageEntry_売上伝票番号_InitVal(Me), p3)
            ElseIf Me.Qx = 1 Then        ' HD_伝票区分
                If Me.mz() Then
                    Me.m9(1, New WrpInteger(bi_uriageEntry.UriageEntry_伝票区分_InitValLC(Me)), p3)
                End If
            ElseIf Me.Qx = 3 Then        ' HD_伝票日付
                If Me.mz() Then
                    Me.m9(3, Me.na(bi_伝票日付.InitValLC()), p3)
                End If
            ElseIf Me.Qx = 17 Then        ' BD_行番号
                If Me.mz() Then
                    ' The line number's initial value depends on De2 and is written to slot 17 +
                    ' PxDe, the 行番号 of the row at offset PxDe.
                    Me.m9(17 + PxDe, New WrpInteger(bi_行番号.InitValLC(De2)), p3)
                End If
            End If
        End Sub

        '------------------------------------------------------------------------------------------
        ' マスター
        '------------------------------------------------------------------------------------------
        Protected Overrides Sub j1()
            ' Master maintenance exists only for 得意先コード and 商品コード, both through bi_uriageEntry.
            ' The result is kept in WorkBool, and every other Qx uses MyBase.j1.
            If Me.Qx = 4 Then        ' HD_得意先コード
                WorkBool = bi_uriageEntry.UriageEntry_得意先コード_Master(Me)
            ElseIf Me.Qx = 18 Then       ' BD_商品コード
                WorkBool = bi_uriageEntry.UriageEntry_商品コード_Master(Me)
            Else
                MyBase.j1()
            End If
        End Sub

        '------------------------------------------------------------------------------------------
        ' FormLocal変数を初期化
        Protected Overrides Function jf() As Boolean
            ' Runs OpenALcl for the four items that have one: 得意先コード, 商品コード, 税率コード and 税率, all
            ' before the base step. Each call overwrites WorkBool, so afterwards only 税率's result
            ' remains there. jf's own return value comes from MyBase.jf.
            WorkBool = bi_得意先コード.OpenALcl(Me)
            WorkBool = bi_商品コード.OpenALcl(Me)
            WorkBool = bi_税率コード.OpenALcl(Me)
            WorkBool = bi_税率.OpenALcl(Me)
            Return MyBase.jf()
        End Function

        '------------------------------------------------------------------------------------------
        ' プロンプト/HD_売上伝票番号:順位0001/他
        '------------------------------------------------------------------------------------------
        Protected Overrides Function ix() As String
            ' Returns the prompt text of the item at Qx, for the same Qx set as j3; any other Qx
            ' uses MyBase.ix.
            If Me.Qx = 0 Then        ' HD_売上伝票番号
                Return bi_uriageEntry_売上伝票番号.UriageEntry_売上伝票番号_Prompt(Me)
            ElseIf Me.Qx = 1 Then        ' HD_伝票区分
                Return bi_伝票区分.Prompt(Me)
            ElseIf Me.Qx = 3 Then        ' HD_伝票日付
                Return bi_伝票日付.Prompt(Me)
            ElseIf Me.Qx = 4 Then        ' HD_得意先コード
                Return bi_得意先コード.Prompt(Me)
            ElseIf Me.Qx = 5 Then        ' HD_得意先名称
                Return bi_得意先名称.Prompt(Me)
            ElseIf Me.Qx = 10 Then        ' HD_ランク
                Return bi_ランク.Prompt(Me)
            ElseIf Me.Qx = 18 Then       ' BD_商品コード
                Return bi_商品コード.Prompt(Me)
            ElseIf Me.Qx = 19 Then       ' BD_商品名称
                Return bi_商品名称.Prompt(Me)
            ElseIf Me.Qx = 20 Then       ' BD_売上数量
                Return bi_売上数量.Prompt(Me)
            ElseIf Me.Qx = 21 Then       ' BD_単位
                Return bi_単位.Prompt(Me)
            ElseIf Me.Qx = 22 Then       ' BD_売上単価
                Return bi_売上単価.Prompt(Me)
            ElseIf Me.Qx = 23 Then       ' BD_売上金額
                Return bi_売上金額.Prompt(Me)
            ElseIf Me.Qx = 30 Then       ' TL_摘要
                Return bi_摘要.Prompt(Me)
            Else
                Return MyBase.ix()
            End If
        End Function

        '------------------------------------------------------------------------------------------
        ' 応答
        '------------------------------------------------------------------------------------------
        Protected Overrides Function i3(ByVal p1 As Integer, ByVal p9 As Object) As Boolean
            ' Passes the response code p1 to the item at Qx. 伝票日付's Response takes the form as its
            ' second argument, the others as their first. The function returns True for every Qx,
            ' including those without a branch, and never calls MyBase.i3.
            If Me.Qx = 0 Then        ' HD_売上伝票番号
                bi_uriageEntry_売上伝票番号.UriageEntry_売上伝票番号_Response(Me, p1)
            ElseIf Me.Qx = 1 Then        ' HD_伝票区分
                bi_伝票区分.Response(Me, p1)
            ElseIf Me.Qx = 3 Then        ' HD_伝票日付
                bi_伝票日付.Response(p1, Me)
            ElseIf Me.Qx = 4 Then        ' HD_得意先コード
                bi_得意先コード.Response(Me, p1)
            ElseIf Me.Qx = 10 Then        ' HD_ランク
                bi_ランク.Response(Me, p1)
            ElseIf Me.Qx = 18 Then       ' BD_商品コード
                bi_商品コード.Response(Me, p1)
            End If
            Return True
        End Function

        '------------------------------------------------------------------------------------------
        ' 初期値->スキップ
        '------------------------------------------------------------------------------------------
        Protected Overrides Function ia() As Boolean
            ' 伝票日付
            If Me.Qx = 3 Then
                ' Only 伝票日付 decides its own skip, from nm(3); every other Qx uses the base rule.
                Return bi_伝票日付.Skip(Me.nm(3))
            Else
                Return MyBase.ia()
            End If
        End Function


        '------------------------------------------------------------------------------------------
        ' 一覧
        '------------------------------------------------------------------------------------------
        Protected Overrides Function ij() As Object
            If Me.Qx = 0 Then    ' HD_売上伝票番号
                ' Builds the selection list for the item at Qx. For 商品コード, the list receives the
                ' slot 18 + PxDe of the row at offset PxDe together with le(12). Any other Qx uses
                ' MyBase.ij.
                Return bi_uriageEntry_売上伝票番号.UriageEntry_売上伝票番号_SList(Me, Me.nb(0), Me.nm(0))
            ElseIf Me.Qx = 1 Then    ' HD_伝票区分
                Return bi_伝票区分.SList(Me, Me.nm(1))
            ElseIf Me.Qx = 3 Then    ' HD_伝票日付
                Return bi_伝票日付.SList(Me.mh(Me.nb(3).cuVal, Me.nb(3)), Me.nm(3), Me)
            ElseIf Me.Qx = 4 Then    ' HD_得意先コード
                Return bi_得意先コード.SList(Me, Me.nb(4), Me.nm(4))
            ElseIf Me.Qx = 18 Then    ' BD_商品コード
                Return bi_商品コード.SList(Me, Me.nb(18 + PxDe), Me.le(12))
            Else
                Return MyBase.ij()
            End If
        End Function

        Friend Sub New(ByVal pa_MainArgs As String(), ByVal pm_parentFB As FormBase, ByVal pm_form As UIF_DataInput_10, ByVal pm_Container As System.ComponentModel.IContainer, ByVal pm_ModeBar As System.Windows.Controls.Control, ByVal pm_StatusBar As System.Windows.Controls.Control, ByVal pm_Scrl As System.Windows.Controls.Primitives.ScrollBar, ByVal pm_EScrl As System.Windows.Controls.Primitives.ScrollBar, ByVal ps_DateTime As String)
            ' MyBase.New runs before the Try, so an exception from the base constructor is not
            ' caught by the handler below.
            MyBase.New(pm_parentFB, pm_form, pm_Container, pm_ModeBar, pm_StatusBar, pm_Scrl, pm_EScrl)
            Try
                ' FormInstance生成時(Oflow)には、messagebox使用不可。WorkFrameのエラー処理参照
                ' MainArgsを保存。Iconifyの制御用
                Me.MainArgs = pa_MainArgs
                ' An exception anywhere in the Try stops the remaining steps, including the item
                ' definitions, and is passed to ni. Finally still restores baseFB's current form
                ' base.
                Me.ShowIndicator()     ' ... ロード中 すぐ表示
                ' 明細スクロールステップ
                Me.PxDe = 0     ' ... スクロール前行   行
                ' PxDe starts at 0, so every 18 + PxDe style slot in this class refers to the
                ' first detail row until PxDe is changed elsewhere.
                Me.PxEDe = 0    ' ... スクロール後行   行
                ' myFormInstance must be set here, before ko, kq or SetupOnePiece dereference it.
                myFormInstance = pm_form
                Me.MainForm = String.Empty    ' ... メインフォーム名
                Me.MyTitle = "売上伝票入力"
                Me.MyTool = "MANDALA.net 2010 V10"
                ' FormWidth,FormHeight の初期化
                Me.FormWidth = 0
                Me.FormHeight = 0

                ' msg関連
                Me.aeBase = New Hanbai.HanbaiMsgLib(Me)               ' ... AE_共通ロジック(MSG_Lib_VB.DLL) Obj
                '
                Me.RunOptionOptimizeLevel = 3          ' ... ムダ読み込み抑止    0:なし 1:DE比較、2:項目比較、3:ITEM比較)
                Me.n5(20, 12, 0, 0, 1, 0, 20, 0, 0, 0)     ' ... Baseからコピー 
                Me.nj(11, 8, 0, 3, 17, 237, 237, 240)     '.. Limit Base No. 1 ～ 10
                '
                Me.Operable = False
                ' 初期化パラメータ定義
                Me.AppType = "EU"    ' ... AE/EU/CM/MU
                Me.kz(1811963904, 374612861, 2071420, 2944)
                Me.RunOptionSpecSubID = ""                     ' ... スペック区分サブ (NN)
                ' Iconify対応
                Me.ActiveBlockNo = -1       ' ... ACTIVE していたBlockの退避
                'ジャンパー W Operation
                Me.za = "--LLLLL--L-LL--LLLLLL----------------LLL-L"
                'ジャンパー R Operation
                Me.zb = "-LLLLL-LL---L----------L-M-M-----L--L-LM"
                Me.zn = "Kk-kK-----kkkkkkk-K------kK"              ' ... CeP / --de
                '  ジャンパー R Rec Status
                Me.zc = "RRrR"
                '  ジャンパー M Mandatory
                Me.zf = "MM-i"
                '  ジャンパー I 入力保留
                Me.zp = "Ii-i-------------i"
                '  ジャンパー D DE 分散
                Me.zg = "-d-dD------dddddd-D-d-ddd-Ddd"
                ' Ｕリスト 順位
                Me.zk = "----1-------1-11"
                '  ジャンパー L 左
                Me.zl = "-d-dD------dddddd-D-d-ddd-Ddd"
                ' ジャンパー H Hidden 非表示
                Me.zq = "hh-hhh----h-------hhhhhh------h"
                ' ジャンパーm function mark
                Me.zv = "----m-------------m"
                ' 高位 処理区分 
                Me.z8 = "pp-ppp----p-------pppppp------p"
                '  ジャンパー R R Protect
                Me.zw = "RR-RR-----R-------R"
                ' 未使用 
                Me.z3 = "---s"
                ' シートProtect
                Me.z4 = "SS-SS-------------S"
                ' 最大BlockNo.
                Me.MaxBlockNo = 1
                Me.MainFormFile = "FR_URIAGEENTRY.XAML.VB"
                Me.MainFormObj = "FR_URIAGEENTRY"
                ' マウスクリック可否
                Me.SelValid = False
                ' 矢印キー制限
                Me.ArrowLimit = False   ' ... True:ツリー 
                ' The colours passed to n2 below come from aeBase, which is why aeBase is created
                ' earlier in this constructor. The version branch, ka, ke, kg, kc, k6 and k2 use
                ' it as well.
                Me.AL = False
                ' 画面カラー
                Me.n2(aeBase.COLOR_BrightON, aeBase.COLOR_Incomplete, aeBase.COLOR_CheckError, aeBase.COLOR_RelCheck,
                                        aeBase.COLOR_Checked, aeBase.COLOR_Indicator, aeBase.COLOR_NormalBack, aeBase.COLOR_PromptStatus, aeBase.COLOR_ErrorStatus)
                'エラー表示
                If ps_DateTime.Equals("2010年10月25日23時21分57秒62") AndAlso (Me.n1().Equals("V10.60.25") OrElse Me.n1().Equals("V9.60.25") OrElse Me.n1().Equals("V6.60.25")) Then
                Else
                    ' The version branch compares ps_DateTime with a fixed stamp and n1() with
                    ' three accepted strings. When both match, nothing happens. Otherwise the
                    ' VersionError message is raised through aeBase and nn is called, and
                    ' construction continues with the lines after the If.
                    aeBase.AE_MsgLibrary(Me, "VersionError", String.Empty)
                    Me.nn()
                End If
                Me.n9("UriageEntry")
                Me.nq()
                '
                '   Item(Qn)変数定義
                Dim wb_Item As String()
                ' Each definition is a space-separated string whose prefix decides its slot.
                ' Hd_/Hv_ entries take 0–16 in order, Bd_/Bv_ entries take 17–27, and Tl_/Tv_
                ' entries take 237–239. Position within a group is the slot number, so inserting a
                ' definition shifts every later slot and breaks the ii_ fields and the literal
                ' slots in m5, m7 and iu.
                wb_Item = {"Hd_売上伝票番号 3300 intg 8 - M R N 0D- - - 1 N 8 C N",
                         "Hd_伝票区分 3003 intg 2 - A Q N 0D- - - 1 N 2 C N",
                         "Hd_伝票区分名称 1001 name 8 - M L N -D- - - 1 N 8 C N",
                         "Hd_伝票日付 3003 date 10 - A M Y 0D- yyyy-MM-dd - 1 N 10 C N",
                         "Hd_得意先コード 3003 code 8 - A L N ADU - - 1 N 8 C N",
                         "Hd_得意先名称 1001 name 32 - M L N -D- - - 1 N 32 C N",
                         "Hd_支払予定日 1001 date 10 - A M Y -D- yyyy-MM-dd - 1 N 10 C N",
                         "Hd_税期間区分名称 1001 name 8 - M M N -D- - - 1 N 8 C N",
                         "Hd_税端数桁区分名称 1001 name 10 - M M N -D- - - 1 N 10 C N",
                         "Hd_税端数処理区分名称 1001 name 8 - M M N -D- - - 1 N 8 C N",
                         "Hd_ランク 1001 code 1 - A M N -D- - - 1 N 1 C N",
                         "Hv_支払日 0000 intg 2 - A L N --- - - 1 N 2 V N",
                         "Hv_税期間区分 0000 intg 1 - A L N --- - - 1 N 1 V N",
                         "Hv_支払月区分 0000 intg 2 - A L N --- - - 1 N 2 V N",
                         "Hv_税端数桁区分 0000 intg 1 - A L N --- - - 1 N 1 V N",
                         "Hv_税端数処理区分 0000 intg 1 - A L N --- - - 1 N 1 V N",
                         "Hv_締日 0000 intg 2 - A L N --- - - 1 N 2 V N",
                         "Bd_行番号 0000 intg 2 - A R N --- - - 1 N 2 C N",
                         "Bd_商品コード 3003 code 8 - A L N ADU - - 1 N 8 C N",
                         "Bd_商品名称 0000 name 32 - M L N --- - - 1 N 32 C N",
                         "Bd_売上数量 2002 numb 8 - A R N 0D- ####,##0 - 1 N 8 C N",
                         "Bd_単位 0000 name 4 - M L N --- - - 1 N 4 C N",
                         "Bd_売上単価 2002 numb 10 - A R N CD- ###,##0.00 - 1 N 10 C N",
                         "Bd_売上金額 1001 numb 12 - A R N CD- ####,###,##0 - 1 N 12 C N",
                         "Bd_消費税額 0000 numb 12 - A R N --- ####,###,##0 - 1 N 12 C N",
                         "Bv_数量入力可否区分 0000 intg 1 - A L N --- - - 1 N 1 V N",
                         "Bv_税率コード 0000 intg 2 - A L N --- - - 1 N 2 V N",
                         "Bv_税率 0000 numb 3 - A L N --- - - 1 N 3 V N",
                         "Tl_合計売上金額 1001 numb 12 - A R N --- ####,###,##0 - 1 N 12 C N",
                         "Tl_合計消費税額 0000 numb 12 - A R N --- ####,###,##0 - 1 N 12 C N",
                         "Tl_摘要 2002 name 60 - M L N NH- - - 1 N 60 C N"
                        }       ' 項目定義：項目記述(テンプレート)
                Dim wb_Ix As Integer = 0        ' ... 項目定義Ix
                ' wb_Hdtly counts the detail rows still to be copied. It starts at 1 because row 0
                ' is defined directly by the Bd_/Bv_ entries.
                Dim wb_Hdtly As Integer = 1      ' ... Hdtly Px
                Dim wb_HdP As Integer = 0       ' ... Hd 順位0001..
                Dim wb_BdP As Integer = 0       ' ... Bd 順位0101..
                Dim wb_TlP As Integer = 0       ' ... Tl 順位0201..
                Dim wb_Ix_Fr As Integer         ' ... コピー元 Ix
                Dim wb_Ix_To As Integer         ' ... Ix + 11 * 行
                Dim wa_Item As String           ' ... Itemテンプレート
                While wb_Ix < wb_Item.Length
                    wa_Item = wb_Item(wb_Ix).Trim + " "  ' ... 項目記述に変換
                    wb_Ix += 1
                    ' Left(…, 3).ToUpper makes the prefix test case-insensitive, so Hd_ matches
                    ' HD_. A string with any other prefix is skipped by Continue While and takes
                    ' no slot.
                    Select Case Microsoft.VisualBasic.Left(wa_Item, 3).ToUpper
                        Case "HD_", "HV_"
                            Me.n3(wb_HdP, wa_Item, wb_HdP)
                            wb_HdP += 1
                        Case "BD_", "BV_"
                            ' Header and detail entries pass the same number twice to n3, whereas
                            ' totals pass two different numbers (see below).
                            Me.n3(wb_BdP + 17, wa_Item, wb_BdP + 17)
                            wb_BdP += 1
                        Case "TL_", "TV_"
                            ' On the first total definition, nc is called with each row-one slot
                            ' 17–27 and its counterpart in rows 1–19. For row 3, 売上数量 slot 20
                            ' pairs with 20 + 11 × 3 = 53, and the last pair is 27 + 11 × 19 =
                            ' 236. wb_Hdtly then stays at 20, so later total entries skip the
                            ' copy. All Bd_/Bv_ definitions must therefore come before the first
                            ' Tl_ entry.
                            While wb_Hdtly <= 19  ' ... Tly Px
                                ' 明細1行目を各行にコピー
                                For wb_Ix_Fr = 17 To 27     ' ... Bd_
                                    wb_Ix_To = wb_Ix_Fr + 11 * wb_Hdtly
                                    nc(wb_Ix_Fr, wb_Ix_To)
                                Next
                                wb_Hdtly += 1
                            End While
                            ' Totals get slot 237 + wb_TlP and the number 28 + wb_TlP. That is why
                            ' il, iu, j3 and ix refer to TL_合計売上金額 as 28 and TL_摘要 as 30, while
                            ' m5, m6, m7 and iu's derivations use slots 237 and 238.
                            Me.n3(wb_TlP + 237, wa_Item, wb_TlP + 28)
                            wb_TlP += 1
                        Case Else
                            Continue While
                    End Select
                End While
            Catch ex As Exception
                ' ni receives any exception from the setup, and it is not rethrown from here.
                Me.ni(ex)
            Finally
                ' FormInstance生成時(Oflow)には、messagebox使用可に戻す。WorkFrameのエラー処理参照
                Me.baseFB.CurrentFormBaseId = Me.SavedFormBaseId
                ' Finally runs on success and on failure alike, so baseFB always gets
                ' CurrentFormBaseId and CurrentFormBase back from the saved values.
                Me.baseFB.CurrentFormBase = Me.SavedFormBase
            End Try
        End Sub

        Friend Sub SetupOnePiece()
            Try
                ' Second construction stage, called after the constructor. It creates the business
                ' objects that every override depends on, runs the start-up routines and records
                ' the form size. Each BeginPrg call has its own Try, so one failure, reported
                ' through k1 with its own code, does not stop the next one; the outer Try sends
                ' anything else to ni.
                Me.ns("現状", 0, 0)                                 ' ... form title .. MessageLib
                '
                Me.a8("UriageEntryCommon")                  ' ... 共通処理Base名

                ' 子FormのビジネスロジックをControllerから作成。
                If Me.parentFB Is Nothing Then
                    ' Only a form with no parentFB registers a new UriageEntryCommon through n8; a
                    ' form that has a parentFB skips this step.
                    Me.n8(New UriageEntryCommon(Me))      ' ... 共通処理Base処理名
                End If
                bi_uriageEntry = New UriageEntry
                ' bi_uriageEntry and myFormHook refer to the same UriageEntry instance.
                Me.myFormHook = bi_uriageEntry
                bi_ランク = New Hanbai.Item.ランク
                bi_行番号 = New Hanbai.Item.行番号
                bi_合計消費税額 = New Hanbai.Item.合計消費税額
                bi_合計売上金額 = New Hanbai.Item.合計売上金額
                bi_支払月区分 = New Hanbai.Item.支払月区分
                bi_支払日 = New Hanbai.Item.支払日
                bi_支払予定日 = New Hanbai.Item.支払予定日
                bi_商品コード = New Hanbai.Item.商品コード
                bi_商品名称 = New Hanbai.Item.商品名称
                bi_消費税額 = New Hanbai.Item.消費税額
                bi_数量入力可否区分 = New Hanbai.Item.数量入力可否区分
                bi_税期間区分 = New Hanbai.Item.税期間区分
                bi_税期間区分名称 = New Hanbai.Item.税期間区分名称
                bi_税端数桁区分 = New Hanbai.Item.税端数桁区分
                bi_税端数桁区分名称 = New Hanbai.Item.税端数桁区分名称
                bi_税端数処理区分 = New Hanbai.Item.税端数処理区分
                bi_税端数処理区分名称 = New Hanbai.Item.税端数処理区分名称
                bi_税率 = New Hanbai.Item.税率
                bi_税率コード = New Hanbai.Item.税率コード
                bi_単位 = New Hanbai.Item.単位
                bi_締日 = New Hanbai.Item.締日
                bi_摘要 = New Hanbai.Item.摘要
                bi_伝票区分 = New Hanbai.Item.伝票区分
                bi_伝票区分名称 = New Hanbai.Item.伝票区分名称
                bi_伝票日付 = New Hanbai.Item.伝票日付
                bi_得意先コード = New Hanbai.Item.得意先コード
                bi_得意先名称 = New Hanbai.Item.得意先名称
                bi_売上金額 = New Hanbai.Item.売上金額
                bi_売上数量 = New Hanbai.Item.売上数量
                bi_売上単価 = New Hanbai.Item.売上単価
                bi_uriageEntry_売上伝票番号 = New UriageEntry_売上伝票番号
                '
                Try
                    'Form一部 初期処理呼び出し
                    Me.WorkBool = bi_uriageEntry.BeginPrg(Me)
                Catch ex As Exception
                    Me.k1(113, ex)         ' ... (SetupOnePiece, 113, UriageEntry.BeginPrg)
                End Try
                Try
                    '   Itemの初期処理
                    Me.WorkBool = bi_伝票日付.BeginPrg()         ' ... Itemの初期処理必ず
                Catch ex As Exception
                    Me.k1(13, ex)
                End Try
                ' BeginPrgDone becomes True even when either call above threw, since those
                ' exceptions are caught. BeginPrgALcl runs only after the flag is set.
                Me.BeginPrgDone = True      ' ... BeginPrgを実行したフラグ
                Try
                    'Form一部 初期処理呼び出し
                    Me.WorkBool = bi_uriageEntry.BeginPrgALcl(Me)
                Catch ex As Exception
                    Me.k1(138, ex)         ' ... (SetupOnePiece, 138, UriageEntry.BeginPrgALcl)
                End Try
                ' 画面サイズ
                FormWidth = CInt(myFormInstance.ActualWidth)
                ' CInt rounds the Double sizes to the nearest integer, with halves going to the
                ' even number: 799.5 becomes 800, and so does 800.5.
                FormHeight = CInt(myFormInstance.ActualHeight)

                ' 外部Descriptor設定
                Me.cz()
            Catch ex As Exception
                Me.ni(ex)
            End Try
        End Sub

        Friend Sub FormLoaded()
            'Loadイベントの最後にここでTimerを起動させことで、Oflowを細かく分割。
            TimerStartUp = True
            'バッチ起動の場合(ジャンプ処理のみ)、CM_ENDCMは実行しない
            If SilentBatch = True Then
                ' In a silent batch run, nk is called once immediately with myTimer, before the
                ' timer is enabled. In both cases the timer is then started with a 10 ms interval.
                Me.nk(myTimer, Nothing)
            End If
            myTimer.Interval = TimeSpan.FromMilliseconds(10) ' タイマー間隔設定
            myTimer.IsEnabled = True ' タイマ起動
            ' ボタンが[AlwayOpetable]及び[Prohibited]の衝突を調整
            Me.oz()
        End Sub

        '------------------------------------------------------------------------------------------
        ' 終了処理
        '------------------------------------------------------------------------------------------
        Protected Overrides Sub ke()
            ' Exit handling is passed to aeBase together with the form.
            aeBase.AE_Exit(Me)
        End Sub

        '------------------------------------------------------------------------------------------
        ' 入力可能文字チェック
        '------------------------------------------------------------------------------------------
        Protected Overrides Function ka(ByVal pm_Char As Char, ByVal pm_KeyInOkClass As Short) As Boolean
            ' Mode 3 refuses every character before aeBase is consulted. In other modes
            ' AE_KeyInOkChar decides from the character and pm_KeyInOkClass.
            If Me.Mode = 3 Then
                Return False
            End If
            Return aeBase.AE_KeyInOkChar(Me, pm_Char, pm_KeyInOkClass)
        End Function

        '------------------------------------------------------------------------------------------
        ' メッセージボックス
        '------------------------------------------------------------------------------------------
        Protected Overrides Function kg(ByVal pm_owner As System.Windows.Window, ByVal ps_Message As String, ByVal pm_button As System.Windows.MessageBoxButton, ByVal pm_image As System.Windows.MessageBoxImage, ByVal pm_default As System.Windows.MessageBoxResult, ByVal pm_options As System.Windows.MessageBoxOptions, ByVal ps_MsgTitle As String, ByVal pm_auxiliary As Object) As System.Windows.MessageBoxResult
            ' There are two overloads. This one takes WPF window and MessageBox types, and the
            ' next takes a WinForms IWin32Window with a MsgBoxStyle. Both pass every argument to
            ' aeBase.AE_MsgBox unchanged.
            Return aeBase.AE_MsgBox(pm_owner, ps_Message, pm_button, pm_image, pm_default, pm_options, ps_MsgTitle, pm_auxiliary)
        End Function

        Protected Overrides Function kg(ByVal pm_owner As System.Windows.Forms.IWin32Window, ByVal ps_Message As String, ByVal pm_MsgStyle As MsgBoxStyle, ByVal ps_MsgTitle As String, ByVal pm_auxiliary As Object) As MsgBoxResult
            Return aeBase.AE_MsgBox(pm_owner, ps_Message, pm_MsgStyle, ps_MsgTitle, pm_auxiliary)
        End Function

        '------------------------------------------------------------------------------------------
        ' メッセージライブラリ
        '------------------------------------------------------------------------------------------
        Protected Overrides Function kc(ByVal ps_MsgCode As String) As Boolean
            ' Message codes go through aeBase with an empty extra argument, in the same way as the
            ' constructor's VersionError call.
            Return aeBase.AE_MsgLibrary(Me, ps_MsgCode, String.Empty)
        End Function

        '------------------------------------------------------------------------------------------
        ' ビープ
        '------------------------------------------------------------------------------------------
        Protected Overrides Sub k6()
            ' The beep comes from aeBase, the same call that ko makes when a Mode 3 menu entry is
            ' refused.
            aeBase.AE_Beep()
        End Sub

        '------------------------------------------------------------------------------------------
        ' ログ出力
        '------------------------------------------------------------------------------------------
        Protected Overrides Function k2(ByVal pm_LogCode As Integer, ByVal pm_ex As Exception, ByVal ps_LogMsg As String) As Integer
            ' The log code, exception and text are passed to aeBase with the form, and its integer
            ' result is returned.
            Return aeBase.AE_Log(Me, pm_LogCode, pm_ex, ps_LogMsg)
        End Function

        '------------------------------------------------------------------------------------------
        ' デバッグメッセージ
        '------------------------------------------------------------------------------------------
        Protected Overrides Sub k3(ByVal ps_DebugMessage As String)
        End Sub
    End Class
End Namespace
