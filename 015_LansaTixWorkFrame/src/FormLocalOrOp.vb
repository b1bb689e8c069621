' Supplies the shared runtime for a work form that adds command availability, start-up, item
' display, value checking and modal display on top of FormPlatform. mu folds the state of the
' current control, item and body rows into one integer of bit flags. 豺 runs the form's start-up
' and refuses to run unless the base's current form id equals this form's id, which ShowDialog
' sets just before showing the form. Value confirmation goes from 豢 or 蚫 into 蛆, which picks a
' check path and then calls 趙. The bits of 寞 decide which follow-up steps 趙 runs; those can
' redisplay the item through 煥, run 蛉 on the pending action in 寶, report errors through 賍 and move
' the cursor. The body and E-body row state in 崗, 崕, De, LastDe and LastEDe is shared by mu, 煥, 焙
' and 蛄.
Partial Public MustInherit Class FormLocalOrOp
        Inherits FormPlatform

#Region "         << クラス定数 >>          "

    ''' <summary>
    ''' 蛄 stores this value in 崗 and 崕. Because it is -1, it falls on the negative side of the 崗
    ''' &lt; 0 and 崕 &lt; 0 tests in 煥 and 焙, the same side as the reset value -1 those methods
    ''' assign.
    ''' </summary>
    Private Const INFINITY As Short = -1         '' 自動コントロール数無限大

#End Region

#Region "         << Undo情報継承用のフラグ >>          "

    '' Undo情報操作
    '' UndoDeOp,UndoEDeOp = 0           :  情報なし
    ''                    = UNDO_OP_ADD : 処理追加行
    ''                    = UNDO_OP_DEL : 処理削除行
    ''
    Public UndoDeNo As Integer
    ''' <summary>
    ''' Row number in the E body for the Undo record, counterpart of UndoDeNo. mu checks it against
    ''' LastEDe when it decides whether the Undo bit 512 is set.
    ''' </summary>
    Public UndoEDeNo As Integer
    ''' <summary>
    ''' mu reads these operation codes only when the matching body has rows (BodyN or EBodyN &gt; 0)
    ''' and Mode is not 3.
    ''' </summary>
    Public UndoDeOp As Integer = 0
    Public UndoEDeOp As Integer = 0
    Private Const UNDO_OP_ADD As Integer = 1        ''処理追加モードUndo情報
    Private Const UNDO_OP_DEL As Integer = 2        ''処理削除モードUndo情報
    ''' <summary>
    ''' 蚶 and 蚯 hold the base's previous current form id and form across myForm.ShowDialog, so the
    ''' values can be put back when the dialog returns.
    ''' </summary>
    Private 蚶 As Integer
    Private 蚯 As FormBase
    Friend 焜 As Integer = 0
    Public ServerCheck As Integer = 0

    Private 犬 As Boolean
    Friend 烋 As Boolean = False

#End Region

#Region "          << 色の管理 >>          "
    Public ColorIndicate11 As System.Drawing.Color
    Public ColorMustInput11 As System.Drawing.Color
    Public ColorMayInput11 As System.Drawing.Color
    Public ColorIndicate22 As System.Drawing.Color
    Public ColorMustInput22 As System.Drawing.Color
    Public ColorMayInput22 As System.Drawing.Color
#End Region

#Region "         << クラスの公開属性 >>          "
#Region "         << 旧式関数互換属性="

    Private 玄 As Integer = 0  '旧式関数Setのカウント
    Private 現 As Integer = 0  '旧式関数NoCheckのカウント
#End Region

#Region "         << 一括再検索方式管理属性="

    Public BodyBlockNo As Integer
    Public EBodyBlockNo As Integer
    Public PageUpDownObject As Integer
    Private 諺 As Integer = 3

#End Region

#End Region

#Region "         << クラス定数(前処理プログラムのリターンコード>>          "
    Public Const BEGINPRG_Allow As Boolean = True        ''処理実行許可
    Public Const BEGINPRG_Deny As Boolean = False         ''処理実行拒否
    ''
    Public Const CLOSE_Allow As Integer = -1        ''画面、項目のクローズ許可
    Public Const CLOSE_Hide As Integer = 1      ''画面、項目のクローズ保留
    ''' <summary>
    ''' 豺 compares the results of 鍵 and 軒 with CLOSE_Deny (0) to detect that a mode change was
    ''' refused at start-up.
    ''' </summary>
    Public Const CLOSE_Deny As Integer = 0         ''画面、項目のクローズ不許可
    ''
    Public Const OPEN_Allow As Boolean = True       ''画面、項目のオープン許可
    Public Const OPEN_Deny As Boolean = False       ''画面、項目のオープン不許可
#End Region

    ''' <summary>
    ''' Hands every argument unchanged to FormPlatform. This layer adds no construction state of its
    ''' own beyond its field initialisers.
    ''' </summary>
    Protected Sub New( _
            ByVal pm_Owner As FormBase, _
            ByVal Formname As System.Windows.Forms.Form, _
            ByVal aContainer As System.ComponentModel.IContainer, _
            ByVal pm_DeFromControl As System.Windows.Forms.Control, _
            ByVal pm_DeToControl As System.Windows.Forms.Control, _
            ByVal pm_DeVScrollBar As System.Windows.Forms.VScrollBar, _
            ByVal pm_EDeVScrollBar As System.Windows.Forms.VScrollBar)
        Call MyBase.New( _
                pm_Owner, Formname, aContainer, _
                pm_DeFromControl, pm_DeToControl, _
                pm_DeVScrollBar, pm_EDeVScrollBar)
    End Sub

    ''' <summary>
    ''' Returns a bit mask of what the current position allows: 1 Mode &gt;= 3, 2 execute, 4 body
    ''' update, 8 select, 16 status, 32 restore, 64 rows exist, 128 target row, 256 answers, 512
    ''' undo, 1024 select function, 2048 and 4096 integrate, 8192 cancel, 16384 'H', 32768 'M',
    ''' 65536 'R'. Each flag is decided on its own and then added in. For example, Mode 3 with only
    ''' restore allowed gives 1 + 32 = 33.
    ''' </summary>
    Protected Function mu() As Integer
        Dim pm_CancelsQx1031 As Integer = 0
        ''
        ''---  処理モードかどうか
        If Mode >= 3 Then
            pm_CancelsQx1031 += 1
        End If
        ''
        Dim bl_ExecuteAbility As Boolean = False
        Dim bl_BodyUpdAbility As Boolean = False
        Dim pm_SelectAbility As Boolean = False
        Dim pm_StatusAbility As Boolean = False
        Dim bl_RestoreAbility As Boolean = False
        Dim pm_IntegrateAbility As Boolean = False
        Dim bl_IntegrateAbility As Boolean = False
        Dim pm_CancelAbility As Boolean = False
        ''
        ''---  カレント項目の属性の判定
        Dim Bi As ItemBase
        Dim pm_TpStr As String
        ''
        If 巍 AndAlso Tx >= 0 AndAlso Tx < ControlsC Then
            Bi = nb(Px)
            pm_TpStr = 潼(Tx)
            ' The execute and first integrate flags need the control text to be non-empty after
            ' DOPL.禹. Execute also needs Bi.囹 and 澎(Tx) > 0.
            If (DOPL.禹(pm_TpStr).Length <> 0) Then
                If Bi.囹 AndAlso 澎(Tx) > 0 Then
                    bl_ExecuteAbility = True
                End If
                pm_IntegrateAbility = True
            End If
            ' The edit, select and cancel flags apply only when DOPL.龝(myForm) is a TextBoxBase
            ' and the item has both 啖 and 啜.
            If TypeOf DOPL.龝(myForm) Is System.Windows.Forms.TextBoxBase AndAlso _
              Bi.啖 AndAlso Bi.啜 Then
                ''テキストボックスでの編集可能である
                If DOPL.禹(pm_TpStr).Length <> 0 Then
                    ' With 孀 set, the body-update flag depends only on 澎(Tx) > 0. Without 孀, the
                    ' item must also not be 嚊.
                    If 孀 Then
                        If 澎(Tx) > 0 Then
                            bl_BodyUpdAbility = True
                        End If
                        bl_IntegrateAbility = True
                    ElseIf Not Bi.嚊 Then
                        If 澎(Tx) > 0 AndAlso Not Bi.嚊 Then
                            bl_BodyUpdAbility = True
                        End If
                        bl_IntegrateAbility = True
                    End If
                End If

                ' Select and cancel are granted together, and only when DOPL.canPaste() reports
                ' that pasting is possible.
                If DOPL.canPaste() Then
                    If 孀 Then
                        pm_SelectAbility = True
                        pm_CancelAbility = True
                    ElseIf Not Bi.嚊 Then
                        pm_CancelAbility = True
                        pm_SelectAbility = True
                    End If
                End If
            End If

            ' Under 孀 the status flag uses 啖, otherwise 啅; both branches exclude items whose
            ' StatusC is 8.
            If 孀 Then
                If Bi.啖 AndAlso Bi.啜 AndAlso Bi.StatusC <> 8 Then
                    pm_StatusAbility = True
                End If
            ElseIf Bi.啅 AndAlso Bi.啜 AndAlso Bi.StatusC <> 8 Then
                pm_StatusAbility = True
            End If

            ' Restore is allowed when StatusC <= 2. Otherwise it needs a non-zero ExStatus and
            ' Bi.唹(cuVal, exVal) returning False. It uses the same 啖/啅 split as the status flag
            ' above.
            If 孀 Then
                If Bi.啖 AndAlso Bi.啜 Then
                    If Bi.StatusC <= 2 Then
                        bl_RestoreAbility = True
                    ElseIf Bi.ExStatus <> 0 AndAlso Not Bi.唹(Bi.cuVal, Bi.exVal) Then
                        bl_RestoreAbility = True
                    End If
                End If
            ElseIf Bi.啅 AndAlso Bi.啜 Then
                If Bi.StatusC <= 2 Then
                    bl_RestoreAbility = True
                ElseIf Bi.ExStatus <> 0 AndAlso Not Bi.唹(Bi.cuVal, Bi.exVal) Then
                    bl_RestoreAbility = True
                End If
            End If
        End If
        ''
        If bl_ExecuteAbility Then pm_CancelsQx1031 += 2
        If bl_BodyUpdAbility Then pm_CancelsQx1031 += 4
        If pm_SelectAbility Then pm_CancelsQx1031 += 8
        If pm_StatusAbility Then pm_CancelsQx1031 += 16
        If bl_RestoreAbility Then pm_CancelsQx1031 += 32
        ''
        If pm_IntegrateAbility OrElse 孀 Then _
                pm_CancelsQx1031 += 2048
        ' 孀 alone forces both 2048 and 4096, whatever the item flags say.
        If bl_IntegrateAbility OrElse 孀 Then _
                pm_CancelsQx1031 += 4096
        If pm_CancelAbility Then pm_CancelsQx1031 += 8192
        ''
        ''---  カット｢ペースト可能性の判定
        Dim pm_RowsExist As Boolean, pm_TargetExist As Boolean, pm_AnswersExist As Boolean
        ' The three row flags are computed separately for the body and the E body, and either
        ' region can set them. Both regions are skipped in Mode 3.
        pm_RowsExist = False
        pm_TargetExist = False
        pm_AnswersExist = False
        ' The row shown under Tx is (Tx - BodyTx) \ BodyN + TopDe. With BodyTx = 10, BodyN = 4, Tx
        ' = 19 and TopDe = 5 it is 9 \ 4 + 5 = 7, and the target flag is set only when 7 < LastDe.
        If BodyN > 0 AndAlso 巍 _
                    AndAlso Tx >= BodyTx AndAlso Tx < EBodyTx _
                    AndAlso Mode <> 3 Then
            ' The rows flag reads De itself, not the row computed from Tx, and is withheld when De
            ' is 0.
            If De <> 0 Then     ''テンプレート行を除く
                pm_RowsExist = True
            End If
            If (Tx - BodyTx) \ BodyN + TopDe < LastDe Then
                ''最終行以降でない
                pm_TargetExist = True
                If 跫 AndAlso (Not 墫(De)) Then
                    pm_AnswersExist = True
                End If
            End If
        End If
        ''
        If EBodyN > 0 AndAlso 巍 _
                    AndAlso Tx >= EBodyTx AndAlso Tx < TailTx _
                    AndAlso Mode <> 3 Then
            If De <> 0 Then     ''テンプレート行を除く
                pm_RowsExist = True
            End If
            ' Same row arithmetic for the E body, using EBodyTx, EBodyN and TopEDe against
            ' LastEDe. The E-body range runs up to TailTx.
            If (Tx - EBodyTx) \ EBodyN + TopEDe < LastEDe Then
                ''最終行以降でない
                pm_TargetExist = True
                If 跣 AndAlso (Not 墟(De)) Then
                    pm_AnswersExist = True
                End If
            End If
        End If

        If pm_RowsExist Then
            pm_CancelsQx1031 += 64
        End If
        If pm_TargetExist Then
            pm_CancelsQx1031 += 128
        End If
        If pm_AnswersExist Then
            pm_CancelsQx1031 += 256
        End If
        ''
        ''---  Undoメニューの有効性判定
        Dim bl_UndoAbility As Boolean = False
        ' An add record is undoable when 墫(UndoDeNo) holds and the row is at most LastDe. A delete
        ' record needs UndoDeNo < LastDe while 崗 >= 0 and UndoDeNo <= LastDe otherwise. Either
        ' body can set bit 512.
        If BodyN > 0 Then
            If Mode <> 3 Then
                If UndoDeOp = UNDO_OP_ADD Then       ''処理追加操作を行っていた
                    If 墫(UndoDeNo) AndAlso (UndoDeNo <= LastDe) Then   ''有効な処理追加位置である
                        bl_UndoAbility = True
                    End If
                ElseIf UndoDeOp = UNDO_OP_DEL Then   ''処理削除操作を行っていた
                    If 崗 >= 0 Then                 ''連続削除の場合
                        If UndoDeNo < LastDe Then
                            bl_UndoAbility = True
                        End If
                    Else                               ''通常の処理の場合
                        If UndoDeNo <= LastDe Then
                            bl_UndoAbility = True
                        End If
                    End If
                End If
            End If
        End If

        ' Mirror of the body undo test, using 墟, 崕 and LastEDe.
        If EBodyN > 0 Then
            If Mode <> 3 Then
                If UndoEDeOp = UNDO_OP_ADD Then       ''処理追加操作を行っていた
                    If 墟(UndoEDeNo) AndAlso (UndoEDeNo <= LastEDe) Then   ''有効な処理追加位置である
                        bl_UndoAbility = True
                    End If
                ElseIf UndoEDeOp = UNDO_OP_DEL Then   ''処理削除操作を行っていた
                    If 崕 >= 0 Then                 ''連続削除の場合
                        If UndoEDeNo < LastEDe Then
                            bl_UndoAbility = True
                        End If
                    Else                               ''通常の処理の場合
                        If UndoEDeNo <= LastEDe Then
                            bl_UndoAbility = True
                        End If
                    End If
                End If
            End If
        End If

        If bl_UndoAbility Then
            pm_CancelsQx1031 += 512
        End If
        ''
        Dim bl_SelectFunction As Boolean = False
        ''
        If 巍 AndAlso Tx >= 0 AndAlso Tx < ControlsC Then
            If 孀 OrElse Mode <> 3 Then
                Dim wkItemBase As ItemBase
                wkItemBase = nb(Px)
                If wkItemBase.啖 AndAlso wkItemBase.啜 Then
                    ' Px >= 0 is tested first so that GetQxFromPx is never given a negative index.
                    If Px >= 0 AndAlso DOPL.祕(z4, GetQxFromPx(Px)) = "S"c Then
                        bl_SelectFunction = True
                    End If
                ElseIf 孀 AndAlso wkItemBase.啗 AndAlso wkItemBase.啜 Then
                    If Px >= 0 AndAlso DOPL.祕(z4, GetQxFromPx(Px)) = "S"c Then
                        bl_SelectFunction = True
                    End If
                Else
                    bl_SelectFunction = False
                End If
            End If
        End If

        If bl_SelectFunction Then
            pm_CancelsQx1031 += 1024
        End If
        ''
        ''---  再計算モード実行可能性
        Dim pm_ReCalcModeQRc As Boolean
        Dim pm_ReCalcModeQX As Boolean
        ''
        pm_ReCalcModeQRc = (Px >= 0 AndAlso DOPL.祕(zq.ToUpper, GetQxFromPx(Px)) = "H"c)
        If pm_ReCalcModeQRc Then
            pm_CancelsQx1031 += 16384
        End If
        pm_ReCalcModeQX = (Px >= 0 AndAlso DOPL.祕(zv.ToUpper, GetQxFromPx(Px)) = "M"c)
        If pm_ReCalcModeQX Then
            pm_CancelsQx1031 += 32768
        End If

        Dim pm_ReCalcModeQRc2 As Boolean
        pm_ReCalcModeQRc2 = (Px >= 0 AndAlso DOPL.祕(zt.ToUpper, GetQxFromPx(Px)) = "R"c)
        If pm_ReCalcModeQRc2 Then
            pm_CancelsQx1031 += 65536
        End If
        ''
        Return pm_CancelsQx1031
    End Function

    ''' <summary>
    ''' Runs at form start-up and returns Nothing on success or a message string when a hook refuses
    ''' the mode change. It first throws if the base's current form is not this one, because only
    ''' ShowDialog registers the form. It then initialises the mode and cursor, runs optional
    ''' pre-steps, enters the start mode and places the cursor.
    ''' </summary>
    Friend Overrides Function 豺() As String

        ''---  カレントフォームの検証
        If baseFB.CurrentFormBaseId <> FormBaseId Then
            ' The error text uses the part of myForm.ToString before the first comma, cut with
            ' DOPL.秬 at the comma position minus one.
            Dim pm_FormName As String
            pm_FormName = myForm.ToString
            Dim Pox As Integer
            Pox = DOPL.秕(pm_FormName, ",")
            pm_FormName = DOPL.秬(pm_FormName, Pox - 1)
            Throw New WorkFrameException("｢フォームを表示するには " & pm_FormName & _
                    " のメソッド ShowDialog を用いてください｣")
        End If
        ''
        ''---  モード及びカーソルポジションの初期設定
        疆(0)
        ' 疆(0) and 皰() run before any of the option characters in za or zb are read.
        Call 皰()
        ''
        Dim pm_OpChar1 As Char, pm_OpChar2 As Char
        ' When either option character (za at 38, zb at 33) differs from '-', the start-up step
        ' runs: 謖(1500) when RunOptionLocalPiece is set, otherwise 譚().
        pm_OpChar1 = DOPL.祕(za, 38)
        pm_OpChar2 = DOPL.祕(zb, 33)
        ''
        If pm_OpChar1 <> "-"c OrElse _
           pm_OpChar2 <> "-"c Then
            If RunOptionLocalPiece Then
                謖(1500)
            Else
                譚()
            End If
        End If
        ''
        If DOPL.祕(za, 21) = "L"c Then
        Else
            ' When za holds 'L' at 21, Operable is left as it is here and set only after 皖() has
            ' run in the branch below.
            Operable = True
        End If
        炙 = True
        ''
        If AppType.Equals("E") OrElse AppType.Equals("EU") Then
            ' For AppType "E" or "EU", start-up enters mode 1 through 鍵. On a refusal the method
            ' returns with 炙 still True and 銷 not set.
            If 鍵(1, False) = CLOSE_Deny Then
                Return "｢起動時の異常 (フックメソッド AppendChk が追加モードへの移行を拒否)｣"
            Else
                If DOPL.祕(za, 21) = "L"c Then
                    Call 皖()
                End If
                Operable = True : 炙 = False
                ' This path always puts the cursor at 1, whereas the other path uses the value
                ' that 軒 returned.
                SetCursor(1)
            End If
        Else
            Dim mm As Integer
            ' mm is both compared with CLOSE_Deny and passed to SetCursor, so any non-zero result
            ' is also the cursor argument. For example, CLOSE_Hide (1) ends in SetCursor(1).
            mm = 軒(Mode, False, False)
            If mm = CLOSE_Deny Then
                Return "｢起動時の異常 (フックメソッド Select またはその延長上で､ モードの変更を拒否)｣"
            Else
                If DOPL.祕(za, 21) = "L"c Then
                    Call 皖()
                End If
                Operable = True : 炙 = False
                SetCursor(mm)
            End If
        End If
        銷 = True
        ' 銷 is set only on the two success paths, just before this return.
        Return Nothing
    End Function

#Region "         << 項目初期化処理関数          "

    ''' <summary>
    ''' Reloads an item's control from its value. Nothing happens when 贄 gives no control for the
    ''' item (index below 0).
    ''' </summary>
    Friend Overrides Sub 貮(ByVal pm_Item As ItemBase)
        Dim i As Integer = 贄(pm_Item.CpPx)
        If i < 0 Then Exit Sub
        ' 煥 is called with pm_Adjust False, so no row bookkeeping or 囀 call happens here.
        Call 煥(pm_Item, False)

        ' -1 means no control needs its 澪 value put back after 囈.
        Dim pm_WildCt As Integer = -1
        ' Only the control under the cursor (i = Tx) is checked, and only while 鐔 holds. If its 澪
        ' value equals DriverSuper.瘉, that value is re-applied with 漓 and 瀁 after pm_Item.囈(i).
        If 鐔 AndAlso i = Tx Then
            If 澪(i).Equals(DriverSuper.瘉) Then
                pm_WildCt = i
            End If
        End If
        pm_Item.囈(i)
        If pm_WildCt <> -1 Then
            漓(pm_WildCt, DriverSuper.瘉)
            瀁(pm_WildCt)
        End If

    End Sub

    ''' <summary>
    ''' Copies an item's TpStr into its control according to TypeA, with 疇 forced True during the
    ''' copy and restored afterwards. When pm_Adjust is set, it then updates the row counters of the
    ''' body or E body that owns the control and calls 囀.
    ''' </summary>
    Friend Sub 煥(ByVal pm_Item As ItemBase, ByVal pm_Adjust As Boolean)
        Dim pm_Px As Integer = pm_Item.CpPx
        Dim pm_TpStr As String = pm_Item.TpStr
        Dim pm_Ct As Integer = 贄(pm_Px)
        If pm_Ct < 0 Then Exit Sub
        ''
        If pm_Px < 0 OrElse pm_Px >= PrpC Then
            ' A control index is looked up before the Px range check, so an item without a control
            ' returns quietly even when its Px is out of range.
            Throw New WorkFrameException("73420,SetCt")
        End If
        Dim pm_SaveFlag As Boolean = 疇
        疇 = True
        ''
        Dim pm_De As Integer
        Dim pm_SelStart As Integer
        Dim pm_TopPx As Integer
        Dim pm_Idx As Integer
        Dim pm_Found As Boolean
        Dim pm_Value As Integer
        Dim pm_Text As String
        Dim pm_NotFound As Boolean
        ''
        Select Case pm_Item.TypeA
            ' The selection start read by 潘 before 鑚 replaces the text is put back afterwards with
            ' 幀 and 帷, unless it was negative.
            Case 67, 86             '' C, V
                pm_SelStart = 潘(pm_Ct)
                鑚(pm_Ct, pm_TpStr)
                If pm_SelStart >= 0 Then
                    幀(pm_Ct, pm_SelStart)
                    帷(pm_Ct)
                End If
            ' For TypeA 79, only controls that are Labels get their text replaced.
            Case 79                 '' O
                If TypeOf 闌(pm_Ct) Is System.Windows.Forms.Label Then
                    鑚(pm_Ct, pm_TpStr)
                End If
            ' A radio group is driven from its first control. The loop walks back from pm_Px to
            ' the nearest item whose TypeA is 82, so such an item must exist at or before pm_Px.
            Case 82, 114            '' R, r
                pm_TopPx = pm_Px
                Do While nb(pm_TopPx).TypeA <> 82
                    pm_TopPx -= 1
                Loop
                pm_Ct = 贄(pm_TopPx)
                ' An empty value clears every button in the group. The group consists of the
                ' consecutive controls for which DOPL.矣(濂(...)) equals 0, 1, 2, ..., and it ends
                ' at the first mismatch or at ControlsC.
                If pm_TpStr Is Nothing OrElse DOPL.禹(pm_TpStr).Length = 0 Then
                    pm_Idx = 0
                    Do While pm_Ct + pm_Idx < ControlsC
                        If DOPL.矣(濂(pm_Ct + pm_Idx)) <> pm_Idx Then
                            Exit Do
                        End If
                        漾(pm_Ct + pm_Idx, False)
                        帛(pm_Ct + pm_Idx, False)
                        pm_Idx += 1
                    Loop
                Else
                    ' The value must pass DOPL.纜 before DOPL.誦 turns it into an index.
                    If Not DOPL.纜(DOPL.禹(pm_TpStr)) Then
                        Throw New WorkFrameException("｢ラジオボタン項目 '" & getRI(鑽(pm_Ct)).RepItemName & _
                                "' に異常な値 '" & DOPL.禹(pm_TpStr) & "' が設定されました｣")
                    End If
                    pm_Found = False
                    ' For example, value "2" on three buttons numbered 0, 1 and 2 checks the
                    ' third. Every button is also passed to 帛 with False.
                    pm_Value = DOPL.誦(DOPL.禹(pm_TpStr))
                    pm_Idx = 0
                    Do While pm_Ct + pm_Idx < ControlsC
                        If DOPL.矣(濂(pm_Ct + pm_Idx)) <> pm_Idx Then
                            Exit Do
                        End If
                        If pm_Value = pm_Idx Then
                            pm_Found = True
                            漾(pm_Ct + pm_Idx, True)
                        Else
                            漾(pm_Ct + pm_Idx, False)
                        End If
                        帛(pm_Ct + pm_Idx, False)
                        pm_Idx += 1
                    Loop
                    ' If no button carries the index, the group is left fully unchecked and an
                    ' exception is thrown.
                    If Not pm_Found Then
                        Throw New WorkFrameException("｢ラジオボタン項目 '" & getRI(鑽(pm_Ct)).RepItemName & _
                                "' に異常な値 '" & DOPL.禹(pm_TpStr) & "' が設定されました｣")
                    End If
                End If
            Case 75                 '' K
                pm_Text = DOPL.禹(pm_TpStr)
                ' TypeA 75 is unchecked when the value is empty or DOPL.禮 of it is empty, and
                ' checked otherwise.
                If pm_Text.Length = 0 OrElse DOPL.禮(pm_Text).Length = 0 Then
                    廏(pm_Ct, System.Windows.Forms.CheckState.Unchecked)
                Else
                    廏(pm_Ct, System.Windows.Forms.CheckState.Checked)
                End If
            Case Else
                ' Every other type does a linear search of the 澡(pm_Ct) entries. The first entry
                ' equal to the value under DOPL.禹 is selected through 幇; an empty value or no
                ' match gives -1.
                If pm_TpStr Is Nothing OrElse DOPL.禹(pm_TpStr).Length = 0 Then
                    幇(pm_Ct, -1)
                Else
                    pm_NotFound = True
                    pm_Idx = 0
                    Do While pm_Idx < 澡(pm_Ct)
                        If DOPL.禹(澳(pm_Ct, pm_Idx)).Equals(DOPL.禹(pm_TpStr)) Then
                            幇(pm_Ct, pm_Idx)
                            pm_NotFound = False
                            Exit Do
                        End If
                        pm_Idx += 1
                    Loop
                    If pm_NotFound Then
                        幇(pm_Ct, -1)
                    End If
                End If
        End Select
        疇 = pm_SaveFlag
        ' 疇 is restored before this exit, so the row adjustment below runs with the caller's 疇
        ' value.
        If Not pm_Adjust Then Exit Sub
        ''
        If pm_Ct >= BodyTx AndAlso pm_Ct < EBodyTx Then
            ' The row comes from the item position. With BodyPx = 20, BodyV = 5 and pm_Px = 37 it
            ' is 17 \ 5 = 3.
            pm_De = (pm_Px - BodyPx) \ BodyV
            ' When 崗 equals this row, 崗 is reset to -1. Otherwise, when 崗 is negative and 錺()
            ' holds, a row beyond LastDe throws, and a row equal to LastDe calls 將 with the next
            ' row and recounts. If 鐺 holds, it also calls 尅 on the E body.
            If 崗 = pm_De Then
                崗 = -1
                AdjustScrlCount()
            ElseIf 崗 < 0 AndAlso 錺() Then
                If pm_De > LastDe Then
                    Throw New WorkFrameException("73430,SetCt")
                End If
                If pm_De >= LastDe Then
                    將(pm_De + 1)
                    AdjustScrlCount()
                    If 鐺 Then
                        尅(pm_De + 1)
                        AdjustEScrlCount()
                    End If
                End If
            End If
        ElseIf pm_Ct >= EBodyTx AndAlso pm_Ct < TailTx Then
            ' Same bookkeeping for the E body, using EBodyPx, EBodyV, 崕, 錣 and LastEDe; here 鐺
            ' adds the matching 將 call on the body.
            pm_De = (pm_Px - EBodyPx) \ EBodyV
            If 崕 = pm_De Then
                崕 = -1
                AdjustEScrlCount()
            ElseIf 崕 < 0 AndAlso 錣() Then
                If pm_De > LastEDe Then
                    Throw New WorkFrameException("73440,SetCt")
                End If
                If pm_De >= LastEDe Then
                    尅(pm_De + 1)
                    AdjustEScrlCount()
                    If 鐺 Then
                        將(pm_De + 1)
                        AdjustScrlCount()
                    End If
                End If
            End If
        End If
        ' 囀 runs only on the adjusting path, after the row counters have been updated.
        pm_Item.囀()
    End Sub

    ''' <summary>
    ''' Applies to the current row De the same row bookkeeping that 煥 applies to an item's row. It
    ''' uses 跫() or 跣() to choose the body or the E body, and it throws its own error codes.
    ''' </summary>
    Friend Sub 焙()
        If 跫() Then
            If 崗 = De Then
                崗 = -1
                AdjustScrlCount()
            ElseIf 崗 < 0 AndAlso 錺() Then
                If De > LastDe Then
                    Throw New WorkFrameException("71610,ChangeHelper")
                End If
                If De >= LastDe Then
                    將(De + 1)
                    AdjustScrlCount()
                    If 鐺 Then
                        尅(De + 1)
                        AdjustEScrlCount()
                    End If
                End If
            End If
        ElseIf 跣() Then
            If 崕 = De Then
                崕 = -1
                AdjustEScrlCount()
            ElseIf 崕 < 0 AndAlso 錣() Then
                If De > LastEDe Then
                    Throw New WorkFrameException("71620,ChangeHelper")
                End If
                If De >= LastEDe Then
                    尅(De + 1)
                    AdjustEScrlCount()
                    If 鐺 Then
                        將(De + 1)
                        AdjustScrlCount()
                    End If
                End If
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Shows myForm modally with this form registered as the base's current form, then restores the
    ''' previous registration. Without a parent the saved values are -1 and this form. With a parent
    ''' they come from parentFB.baseFB rather than from this baseFB. There is no Finally block, so
    ''' the restore runs only when myForm.ShowDialog returns normally.
    ''' </summary>
    Public Function ShowDialog() As System.Windows.Forms.DialogResult
        ' The outgoing current form gets MakeItemsCoherent before the registration switches away
        ' from it.
        baseFB.CurrentFormBase.MakeItemsCoherent()
        蚶 = -1
        蚯 = CType(Me, FormBase)
        If parentFB IsNot Nothing Then
            蚶 = parentFB.baseFB.CurrentFormBaseId
        End If
        If parentFB IsNot Nothing Then
            蚯 = parentFB.baseFB.CurrentFormBase
        End If
        ' The id must be set before myForm.ShowDialog, because 豺 throws when CurrentFormBaseId
        ' differs from FormBaseId.
        baseFB.CurrentFormBaseId = FormBaseId
        baseFB.CurrentFormBase = CType(Me, FormBase)
        ''
        Dim 結果 As System.Windows.Forms.DialogResult
        結果 = myForm.ShowDialog()
        ''
        baseFB.CurrentFormBaseId = 蚶
        baseFB.CurrentFormBase = 蚯
        Return 結果
    End Function

    ''' <summary>
    ''' Same as the parameterless ShowDialog except that owner is passed to myForm.ShowDialog.
    ''' </summary>
    Public Function ShowDialog(ByVal owner As System.Windows.Forms.IWin32Window) As System.Windows.Forms.DialogResult
        baseFB.CurrentFormBase.MakeItemsCoherent()
        蚶 = -1
        蚯 = CType(Me, FormBase)
        If parentFB IsNot Nothing Then
            蚶 = parentFB.baseFB.CurrentFormBaseId
        End If
        If parentFB IsNot Nothing Then
            蚯 = parentFB.baseFB.CurrentFormBase
        End If
        baseFB.CurrentFormBaseId = FormBaseId
        baseFB.CurrentFormBase = CType(Me, FormBase)
        ''
        Dim 結果 As System.Windows.Forms.DialogResult
        結果 = myForm.ShowDialog(owner)
        ''
        baseFB.CurrentFormBaseId = 蚶
        baseFB.CurrentFormBase = 蚯
        Return 結果
    End Function

    ''' <summary>
    ''' The base's 鑵 and 謐(4500) run only in SingleInstanceMode with a non-null baseFB, and 謐 also
    ''' needs RunOptionLocalPiece. 疚 and nn() always run.
    ''' </summary>
    Public Overrides Sub EmergencyExit()
        Call 疚("EmergencyExit")
        If Not baseFB Is Nothing AndAlso baseFB.SingleInstanceMode Then
            Call 鑵()
            If RunOptionLocalPiece Then baseFB.謐(4500)
        End If
        Call nn()
    End Sub

    ''' <summary>
    ''' Moves the row pm_SourceDe by the signed distance pm_TargetDe - pm_SourceDe; for example, 2
    ''' to 5 calls 毀(3). 疚 and 趾 run even when both rows are equal, in which case nothing else
    ''' happens.
    ''' </summary>
    Public Sub ExchangeDe(ByVal pm_SourceDe As Integer, ByVal pm_TargetDe As Integer)
        Call 疚("ExchangeDe")
        If Not 嫦 Then Call 趾()
        ''------------------------------------------------------------------------
        If pm_SourceDe = pm_TargetDe Then
            Exit Sub
        End If
        Call 塒(pm_SourceDe)
        Call 當(pm_SourceDe)
        疇 = True : 畛 = True
        ' 疇 and 畛 are True only for the duration of 毀 and are both set to False afterwards.
        Call 毀(pm_TargetDe - pm_SourceDe)
        畛 = False : 疇 = False
        Call 畭()
        Call 堽(pm_TargetDe)
        ''------------------------------------------------------------------------
        Exit Sub
    End Sub

    ''' <summary>
    ''' Unlike ExchangeDe, there is no early return when source and target are equal: 塒, 塰, 塹 and 堽
    ''' always run.
    ''' </summary>
    Public Sub RoundDe(ByVal pm_SourceDe As Integer, ByVal pm_TargetDe As Integer)
        Call 疚("RoundDe")
        If Not 嫦 Then Call 趾()
        ''------------------------------------------------------------------------
        Call 塒(pm_SourceDe)
        Call 塰(pm_SourceDe)
        Call 塹(pm_TargetDe)
        Call 堽(pm_TargetDe)
        ''------------------------------------------------------------------------
        Exit Sub
    End Sub

    ''' <summary>
    ''' While 鑄 holds, 塰 is called on the last row in use of each body, and the matching counter (崗
    ''' or 崕) is set to INFINITY. Tx is moved to the first control of that row for the call and then
    ''' put back. With EBodyTx = 10, EBodyN = 4 and row 2, Tx is 18 during the call.
    ''' </summary>
    Private Sub 蛄()
        If 鑄 Then
            If BodyN > 0 Then
                Dim pm_De As Integer
                pm_De = 墹(-1)                ''最後の使用中De取得
                ' 墹(-1) or 墅(-1) returns a negative value when no row is in use, and then the
                ' counter is left alone.
                If pm_De >= 0 Then
                    Dim pm_SaveTx As Integer
                    pm_SaveTx = Tx
                    Tx = BodyTx + pm_De * BodyN
                    Call 塰(pm_De)
                    Tx = pm_SaveTx
                    崗 = INFINITY
                End If
            End If
            If EBodyN > 0 Then
                Dim pm_EDe As Integer
                pm_EDe = 墅(-1)                ''最後の使用中EDe取得
                If pm_EDe >= 0 Then
                    Dim pm_SaveTx As Integer
                    pm_SaveTx = Tx
                    Tx = EBodyTx + pm_EDe * EBodyN
                    Call 塰(pm_EDe)
                    Tx = pm_SaveTx
                    崕 = INFINITY
                End If
            End If
        End If
    End Sub

#Region "         <<  項目内容変更処理共通関数群          "
#Region "         << 値確定処理          "
    ''' <summary>
    ''' Confirms a value with check mode 6, External True and PostProcess False. On the central path
    ''' this gives the mode code 6 + 8192 = 8198.
    ''' </summary>
    Friend Overrides Sub 豢(ByVal pm_Px As Integer, ByVal pm_Value As Object, ByVal pm_Changed As Boolean)
        蛆(pm_Px, pm_Value, 6, pm_Changed, True, False)
    End Sub

    ''' <summary>
    ''' Central value-check routine. It picks one of two check paths, records the result in
    ''' CheckCode, runs 趙 and finally 烟. For external calls outside RecalcMode, 濔 guards against
    ''' re-entry: it must be False on entry and still True on exit, or the routine throws.
    ''' </summary>
    Private Sub 蛆(ByVal pm_Px As Integer, ByVal pm_Value As Object, ByVal pm_Mode As Short, ByVal pm_Changed As Boolean, ByVal pm_External As Boolean, ByVal pm_PostProcess As Boolean)
        ''------------------------------------------------------------------
        ''チェック処理管理
        ''------------------------------------------------------------------
        If pm_External And (Not RecalcMode) Then
            If 濔 Then
                Throw New WorkFrameException("71745,CheckManager")
            End If
            濔 = True
        End If
        ''------------------------------------------------------------------
        ''集中チェック項目の確認
        ''------------------------------------------------------------------
        Dim Bi As ItemBase
        ' Qx, PxDe and PxEDe are shared fields, set here for the check code that follows. Both
        ' PxDe and PxEDe are scaled from De.
        Bi = nb(pm_Px)
        Qx = GetQxFromPx(pm_Px)
        Dim bl As Boolean
        PxDe = BodyV * De
        PxEDe = EBodyV * De

        Dim pm_CheckChar As Char = DOPL.祕(zn, Qx)
        ' '=' in zn at the item's Qx is refused outright, before 蚰 sees the character.
        If pm_CheckChar = "="c Then
            Throw New WorkFrameException("71746,CheckManager")
        End If

        Dim pm_ValueStr As String
        Dim pm_Mode2 As Short
        ' The central path is taken only with RunOptionLocalPiece, and then only if the zn
        ' character is one 蚰 accepts, zk is not '-', or zg or zl holds 'D'.
        If RunOptionLocalPiece Then
            If 蚰(pm_CheckChar) OrElse _
               DOPL.祕(zk, Qx) <> "-"c OrElse _
               DOPL.祕(zg, Qx) = "D"c OrElse _
               DOPL.祕(zl, Qx) = "D"c Then
                bl = True
            Else
                bl = False
            End If
        Else
            bl = False
        End If
        ''
        If bl Then
            寞 = 0
            寥 = Bi.噬
            ' 寞 is reset to 0 only on this path. On the other path 趙 sees whatever bits 寞 already
            ' holds.
            If pm_Value Is Nothing Then
                pm_ValueStr = String.Empty
            ElseIf Bi.咥 Then
                ' Integer and decimal values are turned into text for the check. Either kind is
                ' refused when Bi.嚆 is 1.
                pm_ValueStr = DOPL.誥(CType(pm_Value, WrpInteger).intValue)
                If Bi.嚆 = 1 Then
                    Throw New WorkFrameException _
                            ("71705,CheckManager")
                End If
            ElseIf Bi.咸 Then
                pm_ValueStr = CType(pm_Value, WrpDecimal).toString
                If Bi.嚆 = 1 Then
                    Throw New WorkFrameException _
                            ("71706,CheckManager")
                End If
            ElseIf Bi.咢 Then
                If CType(pm_Value, WrpBoolean).booleanValue Then
                    pm_ValueStr = "True"
                Else
                    pm_ValueStr = "False"
                End If
            ElseIf Bi.IsListItem Then
                pm_ValueStr = "Object"
            Else
                pm_ValueStr = CStr(pm_Value)
            End If
            ''
            If Bi.MaxLength > 0 AndAlso pm_ValueStr.Length > Bi.MaxLength Then
                ''
                ''   最大長さを越えている時
                ''
                If Bi.咢 Then
                Else
                    ' An over-long value is cut to MaxLength, from the left when 嚀 is 0 and from
                    ' the right otherwise. The cut is allowed only if DOPL.禹 gives the same result
                    ' for the cut value as for the whole value; boolean items are never cut.
                    Dim wrk As String
                    If Bi.嚀 = 0 AndAlso Bi.MaxLength > 0 Then
                        wrk = LeftWid(pm_ValueStr, Bi.MaxLength)
                    Else
                        wrk = RightWid(pm_ValueStr, Bi.MaxLength)
                    End If
                    If Not DOPL.禹(wrk).Equals(DOPL.禹(pm_ValueStr)) Then
                        Throw New WorkFrameException("71780,CheckManager")
                    End If
                    pm_ValueStr = wrk
                End If
            End If

            ' The mode passed to 謗 carries flags: +8192 for external calls and +4096 for
            ' post-processing, so 6 external becomes 8198.
            pm_Mode2 = pm_Mode
            If pm_External Then
                pm_Mode2 = CShort(pm_Mode2 + 8192)
            End If
            If pm_PostProcess Then
                pm_Mode2 = CShort(pm_Mode2 + 4096)
            End If

            畆 = False
            Dim pm_RetCode As Integer
            ' 畆 is cleared just before this call, and 趙 reads it later when it tests bit 512.
            pm_RetCode = 謗(2300, pm_Mode2, pm_ValueStr)
            CheckCode = pm_RetCode

        Else
            ''------------------------------------------------------------------
            Dim pm_RetCode2 As Integer
            ' On the other path 妛 must return the same code that is already in CheckCode, or an
            ' exception is thrown.
            pm_RetCode2 = 妛(pm_Px, pm_Value, pm_Mode, pm_External, pm_PostProcess)
            If CheckCode <> pm_RetCode2 Then
                Throw New WorkFrameException("71710,CheckManager")
            End If
        End If
        ''---
        Call 趙(pm_Px, Bi, pm_Changed)
        ''------------------------------------------------------------------
        ''チェック処理管理
        ''------------------------------------------------------------------
        If pm_External And (Not RecalcMode) Then
            If Not 濔 Then
                Throw New WorkFrameException("71747,CheckManager")
            End If
            濔 = False
        End If
        ' 烟 runs after the 濔 guard has been cleared.
        Call 烟()
    End Sub

    ''' <summary>
    ''' Returns True for the characters B, C, H, K, P and R and False for b, c, k, r and '-'. Any
    ''' other character throws, so zn must hold only these characters at every Qx that is checked.
    ''' </summary>
    Private Function 蚰(ByVal pm_Char As Char) As Boolean
        Select Case pm_Char
            Case "B"c, "C"c, "H"c, "K"c, "P"c, "R"c
                Return True
            Case "b"c, "c"c, "k"c, "r"c
                Return False
            Case "-"c
                Return False
            Case Else
                Throw New WorkFrameException("71750,IsCentralCheck")
        End Select
    End Function

    ''' <summary>
    ''' Runs the follow-up steps selected by the bits of 寞 after a value check. For example, 寞 = 65
    ''' runs only the bit 1 and bit 64 steps. The cursor moves are not made where they are decided:
    ''' they are stored as an action and made only after error reporting. When several steps set an
    ''' action, the last one wins (bit 128 over 16 over 1).
    ''' </summary>
    Friend Overrides Sub 趙(ByVal pm_Px As Integer, ByVal pm_Item As ItemBase, ByVal pm_Changed As Boolean)
        ' The item and the index must refer to the same position, and several steps also require 濶
        ' to equal the item's control index.
        If pm_Item.CpPx <> pm_Px Then
            Throw New WorkFrameException("71740,CheckPostHelper")
        End If
        Dim Ct As Integer
        Ct = 贄(pm_Px)
        Dim pm_SaveFlag As Boolean
        Dim pm_ContinueAction As Integer, pm_ContinueBe As Integer
        pm_ContinueAction = 0
        pm_ContinueBe = 0
        ' Bit 1 sets action 1 only when the value changed and 發 is not 4 or 7. It needs the cursor
        ' not to have moved down, or 癘() to hold.
        If (寞 And 1) <> 0 Then        ''直後チェック(post)
            If pm_Changed Then      ''値変化時
                If 濶 <> Ct Then
                    Throw New WorkFrameException("71741,CheckPostHelper")
                End If
                Select Case 發
                    Case 4, 7
                    Case Else
                        If (Not CursorDown(Ct)) Then
                            If (Not OptUseExTx) OrElse Tx < BodyTx Then
                                pm_ContinueAction = 1
                                pm_ContinueBe = ki()
                            End If
                        ElseIf 癘() Then
                            pm_ContinueAction = 1
                            pm_ContinueBe = ki()
                        End If
                End Select
            End If
        End If
        If (寞 And 8) <> 0 Then
            If 嫐 Then
                If DOPL.祟(婬) = "1"c Then
                    ' An item status whose last digit is 9, for example 19, is reset to 0 through
                    ' SetCLs outside RecalcMode when 嫐, 鑛 and a '1' from DOPL.祟(婬) all hold. Bits
                    ' 8, 4 and 32 share this step.
                    If 鑛 AndAlso pm_Item.GetCLs() Mod 10 = 9 AndAlso Not RecalcMode Then
                        pm_Item.SetCLs(0)
                    End If
                End If
            End If
            If Ct <> 濶 Then
                Throw New WorkFrameException("71761,CheckPostHelper")
            End If
            ' Bit 8 redraws the control from the item and passes the control to 嵳. An item without
            ' a control is skipped.
            If Ct >= 0 Then
                pm_Item.囈(Ct)

                嵳(pm_Item, 闌(Ct))
            End If
        End If
        If (寞 And 512) <> 0 Then
            ' Bit 512 clears the status unless 畆 was set during the check. Items with TypeA 75
            ' whose AutoEnter lacks bit 1 get a red clear instead of the full clear.
            If Not 畆 Then
                If pm_Item.TypeA = 75 AndAlso (pm_Item.AutoEnter And 1) <> 1 Then
                    StatusClear(System.Drawing.Color.Red)
                Else
                    StatusClear(DriverSuper.STATUSCLEAR_AllClear)
                End If
            End If
        End If
        If (寞 And 2) <> 0 Then
            ' Bit 2 reloads the control through 煥 with 疇 held True, without row adjustment.
            pm_SaveFlag = 疇 : 疇 = True
            煥(pm_Item, False)
            疇 = pm_SaveFlag
        End If
        If (寞 And 4) <> 0 Then
            If 嫐 Then
                If DOPL.祟(婬) = "1"c Then
                    If 鑛 AndAlso pm_Item.GetCLs() Mod 10 = 9 AndAlso Not RecalcMode Then
                        pm_Item.SetCLs(0)
                    End If
                    pm_Item.NotifyStatusChanged()
                End If
            End If
        End If
        If (寞 And 32) <> 0 Then
            If 嫐 Then
                If DOPL.祟(婬) = "1"c Then
                    If 鑛 AndAlso pm_Item.GetCLs() Mod 10 = 9 AndAlso Not RecalcMode Then
                        pm_Item.SetCLs(0)
                    End If
                End If
            End If
            ' With 錻 set, bit 32 notifies only on a changed value; otherwise it notifies every
            ' time.
            If 錻 Then
                If pm_Changed Then     ''値変化時
                    pm_Item.NotifyStatusChanged()
                End If
            Else
                pm_Item.NotifyStatusChanged()
            End If
        End If
        ''
        ''---
        Dim pm_LinkStopped As Boolean
        pm_LinkStopped = False
        ' Bit 1024 runs the "RelCheck" hook, and 癬() then decides pm_LinkStopped. A stop
        ' suppresses the cursor continuation of bits 16 and 128.
        If (寞 And 1024) <> 0 Then
            WorkBool = 譽("RelCheck")
            pm_LinkStopped = 癬()
        End If
        ''
        Qx = GetQxFromPx(pm_Px)
        PxDe = BodyV * De
        PxEDe = EBodyV * De
        ''
        If Not RecalcMode Then
            Call 皙()
            ' Outside RecalcMode and only after a successful check (CheckCode 0), a 'd' in zm at
            ' Qx calls zu. An exception from zu is handed to k1(43, ex) instead of propagating.
            If CheckCode = 0 AndAlso DOPL.祕(zm, Qx) = "d"c Then
                Try
                    疥(43)
                    zu(CheckCode, 宀)
                Catch ex As System.Exception
                    k1(43, ex)
                End Try
            End If
        End If

        If (寞 And 256) <> 0 Then
            賍(學, 孵)
        End If
        If (寞 And 64) <> 0 Then        ''項目のクリア
            蠣(Ct, pm_Item)
        End If
        If (寞 And 16) <> 0 Then
            ' 蛉 carries out the action pending in 寶 before the cursor continuation is chosen.
            Call 蛉()

            If pm_Changed AndAlso Not pm_LinkStopped Then
                ' Forward motion (CursorDirection 1) sets action 2 when 疔 is -1 and 癡(False)
                ' fails, or when 癘() holds. Otherwise, when 疔 is not -1, 嵶(39) is called at once.
                If CursorDirection = 1 AndAlso 疔 = -1 AndAlso Not 癡(False) Then
                    If (Not OptUseExTx) OrElse Tx < BodyTx Then
                        pm_ContinueAction = 2
                        pm_ContinueBe = ki()
                    End If
                ElseIf CursorDirection = 1 AndAlso 癘() Then
                    pm_ContinueAction = 2
                    pm_ContinueBe = ki()
                ElseIf CursorDirection = 1 Then
                    If 疔 = -1 Then
                    Else
                        嵶(39)
                    End If
                ElseIf 疔 = -1 Then
                    WorkBool = 癡(False)
                Else
                    嵶(39)
                End If
            End If
        End If
        If (寞 And 128) <> 0 Then
            蛉()

            If pm_Changed AndAlso Not pm_LinkStopped Then
                If 濶 <> Ct Then
                    Throw New WorkFrameException _
                            ("71743,CheckPostHelper")
                End If
                ' Bit 128 sets action 3 only when 癬() reports no stop and the motion is forward.
                If Not 癬() Then
                    If CursorDirection = 1 AndAlso Not 癡(False) Then
                        If (Not OptUseExTx) OrElse Tx < BodyTx Then
                            pm_ContinueAction = 3
                            pm_ContinueBe = ki()
                        End If
                    ElseIf CursorDirection = 1 AndAlso 癘() Then
                        pm_ContinueAction = 3
                        pm_ContinueBe = ki()
                    End If
                End If
            End If
        End If
        ' A non-zero CheckCode is reported through 賍 before any stored cursor move, so the error
        ' display comes first.
        If CheckCode <> 0 Then            ''エラー時
            賍(pm_Px, CheckCode)
        End If
        寶 = 0
        ' Action 1 falls back to SetCursor(3) and action 2 to 嵶(39) when 疔 is not -1. Action 3
        ' always calls SetCursor with the value saved from ki().
        If pm_ContinueAction = 1 Then
            If 疔 = -1 Then
                SetCursor(pm_ContinueBe)
            Else
                SetCursor(3)
            End If
        ElseIf pm_ContinueAction = 2 Then
            If 疔 = -1 Then
                SetCursor(pm_ContinueBe)
            Else
                嵶(39)
            End If
        ElseIf pm_ContinueAction = 3 Then
            SetCursor(pm_ContinueBe)
        End If
    End Sub
#End Region

#Region "         <<  aSetItemData 最終チェック処理 >>          "
    ''' <summary>
    ''' Carries out the action code pending in 寶, storing the result in 閼. Codes 1, 15, 2, 25, 3 and
    ''' 4 map to mode-change calls, code 16 calls 跂, and code 1 is skipped in Mode 1. 寶 is always
    ''' set back to 0, including for unknown codes.
    ''' </summary>
    Private Sub 蛉()
        If Not 嫦 Then Call 趾()
        Select Case 寶
            Case 1
                If Mode <> 1 Then
                    閼 = 鍵(Mode, False)
                End If
            Case 15
                閼 = 鍵(Mode, True)
            Case 16
                跂(痞, False)
            Case 2
                閼 = 軒(Mode, True, True)
            Case 25
                閼 = 軒(Mode, False, True)
            Case 3
                閼 = 蛔(Mode, 0, True)
            Case 4
                閼 = 蛬(Mode, 0, True)
        End Select
        寶 = 0
        Exit Sub
    End Sub

    ''' <summary>
    ''' Reports a check error. It notifies the item, repositions the caret, then runs a handler
    ''' whose result goes to WorkBool. A negative code calls the hook "PreCheck" plus the code's
    ''' magnitude, so -3 gives "PreCheck3". A code of 0 is not allowed.
    ''' </summary>
    Friend Overrides Sub 賍(ByVal pm_Px As Integer, ByVal pm_CheckCode As Integer)
        Dim Bi As ItemBase
        Bi = nb(pm_Px)
        Bi.NotifyStatusChanged()
        ' With 鍮 set, the caret goes to 潘(ct), or to just past the text (TpStr.Length + 1) for
        ' items with 咬 and 嚀 = 1. Otherwise 蠣 sets the selection.
        If 鍮 Then
            Dim Bi2 As ItemBase
            Bi2 = nb(pm_Px)
            Dim pm_Ct As Integer
            pm_Ct = 贄(pm_Px)
            If Bi2.咬 AndAlso Bi2.嚀 = 1 Then
                幀(pm_Ct, nb(pm_Px).TpStr.Length + 1)
            Else
                幀(pm_Ct, 潘(pm_Ct))
            End If
        Else
            Call 蠣(贄(pm_Px), Bi)
        End If
        If pm_CheckCode > 0 Then
            ' For positive codes, g1 runs only when za holds 'L' at 1, between nz(102) and 畴(102).
            ' An exception becomes False through k1; without 'L', WorkBool is simply True.
            If DOPL.祕(za, 1) = "L"c Then
                Try
                    nz(102)
                    WorkBool = g1(pm_CheckCode)
                Catch ex As System.Exception
                    k1(102, ex)
                    WorkBool = False
                End Try
                畴(102)
            Else
                WorkBool = True
            End If
        ElseIf pm_CheckCode < 0 Then
            WorkBool = 譽("PreCheck" & DOPL.誥(0 - pm_CheckCode))
        Else
            Throw New WorkFrameException _
                    ("71795,CheckError")
        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' Sets the selection in the control of an item that has 囹; a negative index does nothing. With
    ''' SelValid on an item without 嚊, the whole text is selected; otherwise the selection starts at
    ''' the nearest character before the caret that fits KeyInOkClass.
    ''' </summary>
    Private Sub 蠣(ByVal pm_Ct As Integer, ByVal pm_Item As ItemBase)
        If pm_Ct >= 0 AndAlso pm_Item.囹 Then
            If SelValid AndAlso (Not pm_Item.嚊) Then
                SetCtStLnOnFcsTx(pm_Ct, 0, 潼(pm_Ct).Length)
            Else
                Dim pm_Pos As Integer
                pm_Pos = 潘(pm_Ct)
                ' From caret 5, positions 4, 3, ..., 0 are tested in turn, each with the character
                ' DOPL.祓 gives at pos + 1. The first match sets the start with 幀 and the length 濮.
                ' With no match, only SetCtLnOnFcsTx is applied.
                Do While pm_Pos > 0
                    pm_Pos -= 1
                    If 錮(DOPL.祓(潼(pm_Ct), pm_Pos + 1), pm_Item.KeyInOkClass) Then
                        幀(pm_Ct, pm_Pos)
                        SetCtSelectionLenisTx(pm_Ct, 濮)
                        Exit Sub
                    End If
                Loop
                SetCtLnOnFcsTx(pm_Ct, 濮)
            End If
        End If
        Exit Sub
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Checks a value for the current Px with pm_Changed False, then calls 鋩() with 疼 True only for
    ''' the duration of that call.
    ''' </summary>
    Private Sub 蚫(ByVal pm_Value As Object, ByVal pm_Mode As Short, ByVal pm_External As Boolean, ByVal pm_PostProcess As Boolean)
        蛆(Px, pm_Value, pm_Mode, False, pm_External, pm_PostProcess)
        疼 = True : 鋩()
        疼 = False
    End Sub

    Friend Overrides Sub 跂(ByVal pm_First As Boolean, ByVal pm_Second As Boolean)
        ' 屮 always gets the two flags followed by False, False. 謳 adds a second step only when
        ' RunOptionLocalPiece is set; 蛉 calls this method for action code 16.
        Call 屮(pm_First, pm_Second, False, False)
        If RunOptionLocalPiece Then
            Call 謳(pm_First, pm_Second)
        End If
    End Sub

End Class
