' Holds the per-form runtime behaviour shared by derived forms. It packs the cursor item's and the
' detail rows' state into one bit-flag integer, and prepares the form at start-up. It shows the
' window modally while making it the current form base, and writes item values into their
' controls. Entered values pass CheckManager, then 趙, which acts on the bits of 嬲 in a fixed order
' and moves the cursor once at the end. Row bookkeeping for the body and EBody areas shares the
' row index De, and with 錮 set, opening a new row in one area also opens one in the other.
Imports System
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media

Partial Public MustInherit Class FormLocalOrOp
    Inherits FormPlatform

#Region "デリゲート"
#End Region

#Region "メンバー変数"

    Private Const UNDO_DENO_No As Short = -1     '取消し処理で使用

    ''' <summary>
    ''' Row number and pending undo operation for the body area (UndoDeNo/UndoDeOp) and the EBody
    ''' area (UndoEDeNo/UndoEDeOp); 処理種別複合 reports an undo request only for an Op of 1 or 2, so the
    ''' default 0 means no undo is pending.
    ''' </summary>
    Public UndoDeNo As Integer                  '取消し処理で使用
    Public UndoEDeNo As Integer                 '取消し処理で使用
    Public UndoDeOp As Integer = 0              '取消し処理で使用
    Public UndoEDeOp As Integer = 0             '取消し処理で使用

    Private Const PAGECHANGE_No As Integer = 0
    Private Const PAGECHANGE_See As Integer = 1
    Private Const PAGECHANGE_Yes As Integer = 2

    ''' <summary>
    ''' Owner id and form that ShowDialog saves before making this form current and puts back when
    ''' the modal window closes; without a parentFB they hold -1 and this form itself.
    ''' </summary>
    Private LastShowOwner As Integer

    Private LastShowLocalForm As FormBase

    Friend FastSkip As Integer = 0

    Public ServerCheck As Integer = 0

    Private AutoEnterCancel As Boolean
    Friend NoInContinue As Boolean = False

    Public ColorIndicate11 As System.Windows.Media.Brush
    Public ColorMustInput11 As System.Windows.Media.Brush
    Public ColorMayInput11 As System.Windows.Media.Brush
    Public ColorIndicate22 As System.Windows.Media.Brush
    Public ColorMustInput22 As System.Windows.Media.Brush
    Public ColorMayInput22 As System.Windows.Media.Brush

    Private TotalModeErr As Integer = 0
    Private TransAutoErr As Integer = 0

    Public BodyBlockNo As Integer
    Public EBodyBlockNo As Integer

    Public PageUpDownObject As Integer

    Private PgUDSearchLoop As Integer = 3

    ''' <summary>
    ''' The begin and open answers are Boolean allow/deny, while the close answer is an Integer so
    ''' that it can also say hide (1) besides allow (-1) and deny (0).
    ''' </summary>
    Public Const BEGINPRG_Allow As Boolean = True
    Public Const BEGINPRG_Deny As Boolean = False
    Public Const CLOSE_Allow As Integer = -1
    Public Const CLOSE_Hide As Integer = 1
    Public Const CLOSE_Deny As Integer = 0
    Public Const OPEN_Allow As Boolean = True
    Public Const OPEN_Deny As Boolean = False

#End Region

#Region "プロパティー"
#End Region

#Region "コンストラクタ"

    ''' <summary>
    ''' Passes every argument to FormPlatform unchanged; the class is MustInherit, so only a derived
    ''' form class reaches this constructor.
    ''' </summary>
    Protected Sub New(
           ByVal pm_FormBase As FormBase,
           ByVal pm_Form As System.Windows.Window,
           ByVal pm_components As System.ComponentModel.IContainer,
           ByVal pm_HScroller As System.Windows.Controls.Control,
           ByVal pm_VScroller As System.Windows.Controls.Control,
           ByVal pm_HScrollBar As System.Windows.Controls.Primitives.ScrollBar,
           ByVal pm_VScrollBar As System.Windows.Controls.Primitives.ScrollBar)

        MyBase.New(pm_FormBase, pm_Form, pm_components, pm_HScroller, pm_VScroller, pm_HScrollBar, pm_VScrollBar)
    End Sub

#End Region

#Region "RunOption Command"
#End Region

#Region "CopyrightMessageコマンドの処理"
#End Region

#Region "LoadDbConnectionSetManuプロパティ"
#End Region

#Region "CacheFieldDefinitionsプロパティ"
#End Region

#Region "LoadDbrapNameXmlPathメソッド"
#End Region

#Region "LoadDbrapNameXmlメソッド"
#End Region

#Region "ExistOfuscationMapプロパティ"
#End Region

#Region "ExistOfuscationMapプロパティ"
#End Region

#Region "LoadObfuscationMapメソッド手動処理記入域"
#End Region

#Region "MakeFieldsValuesArrayWithExplicitConditionsメソッド"
#End Region

#Region "LoadSequentialSliceメソッドの手動処理記入域"
#End Region

#Region "CalculatePageParamメソッドの手動処理記入域"
#End Region

#Region "データ表示処理ヘルパー"
#End Region

#Region "ローカル・リモート両用処理"
#End Region

    ''' <summary>
    ''' Builds one integer of independent flag bits describing the cursor item, the detail row, undo
    ''' and the error markers. For example, with Mode 4, 崗 False, 娉 True, a negative Px and no undo
    ''' pending, only &amp;H1, &amp;H800 and &amp;H1000 are set, giving &amp;H1801 = 6145.
    ''' </summary>
    Protected Function 処理種別複合() As Integer
        ' 無 and 有 act as 0/1 multipliers: each flag adds its power of two times 有 when set and
        ' times 無 (adding nothing) when clear, so the sum works like a bitwise OR of distinct
        ' bits.
        Dim pm_int無 As Integer
        Dim pm_int有 As Integer
        pm_int無 = 0
        pm_int有 = 1

        Dim pm_int複合 As Integer = 0

        ' Bit &H1 is set for Mode 3 or above.
        If Mode >= 3 Then
            pm_int複合 += &H1 * pm_int有
        Else
            pm_int複合 += &H1 * pm_int無
        End If

        Dim pm_blnカレント先頭文字 As Boolean = False
        Dim pm_blnカレント先頭文字UL As Boolean = False
        Dim pm_blnカレントREL As Boolean = False
        Dim pm_blnカレントREL要求 As Boolean = False
        Dim pm_blnカレント項目スキップ可 As Boolean = False
        Dim pm_blnカレント項目データ有 As Boolean = False
        Dim pm_blnカレント項目修正可 As Boolean = False
        Dim pm_blnカレント項目削除可 As Boolean = False

        Dim pm_bln詳細中 As Boolean
        Dim pm_bln詳細行先頭 As Boolean
        Dim pm_bln詳細行データ有 As Boolean
        Dim pm_blnUNDO要求 As Boolean
        Dim pm_blnキー入力エラー中 As Boolean
        Dim pm_blnRチェックエラー中 As Boolean
        Dim pm_blnMチェックエラー中 As Boolean
        Dim pm_blnR一般エラー中 As Boolean

        ' Cursor-item flags are worked out only when 崗 is True and Tx indexes one of the ControlsC
        ' controls; otherwise they stay False, though bits &H800 and &H1000 still follow 娉.
        If 崗 = True AndAlso Tx >= 0 AndAlso Tx < ControlsC Then
            Dim pm_objItem As ItemBase = nb(Px)  '現在のカーソル項目
            Dim pm_obj表示文字列 As String = 帛(Tx)
            ' Non-empty display text sets the data flag; the first-character flag also needs 嘶 on
            ' the item and a positive 帷(Tx).
            If DOPL.磆(pm_obj表示文字列).Length <> 0 Then
                If pm_objItem.嘶 = True AndAlso 帷(Tx) > 0 Then
                    pm_blnカレント先頭文字 = True
                End If
                pm_blnカレント項目データ有 = True
            End If
            ' The UL, modify and delete flags are considered only when DOPL.禧(myForm) is a WPF
            ' TextBox and the item has both 哇 and 咐 set.
            If TypeOf DOPL.禧(myForm) Is System.Windows.Controls.TextBox Then
                If pm_objItem.哇 = True AndAlso pm_objItem.咐 = True Then
                    If DOPL.磆(pm_obj表示文字列).Length <> 0 Then
                        ' With 娉 set, the item's 喇 is ignored; otherwise a True 喇 blocks both the
                        ' UL and the modify flag.
                        If 娉 = True Then
                            If 帷(Tx) > 0 Then
                                pm_blnカレント先頭文字UL = True
                            End If
                            pm_blnカレント項目修正可 = True
                        Else
                            If pm_objItem.喇 = False Then
                                If 帷(Tx) > 0 AndAlso pm_objItem.喇 = False Then
                                    pm_blnカレント先頭文字UL = True
                                End If
                                pm_blnカレント項目修正可 = True
                            End If
                        End If
                    End If
                    ' Deletion and the REL flag follow DOPL.盧(), gated by the same 娉/喇 rule as
                    ' above.
                    If DOPL.盧() = True Then
                        If 娉 = True Then
                            pm_blnカレントREL = True
                            pm_blnカレント項目削除可 = True
                        Else
                            If pm_objItem.喇 = False Then
                                pm_blnカレント項目削除可 = True
                                pm_blnカレントREL = True
                            End If
                        End If
                    End If
                End If
            End If
            ' REL request: with 娉 the item needs 哇, otherwise 咆, and in both cases 咐 and a StatusC
            ' other than 8.
            If 娉 = True Then
                If pm_objItem.哇 = True AndAlso pm_objItem.咐 = True _
                        AndAlso pm_objItem.StatusC <> 8 Then
                    pm_blnカレントREL要求 = True
                End If
            Else
                If pm_objItem.咆 = True AndAlso pm_objItem.咐 = True _
                        AndAlso pm_objItem.StatusC <> 8 Then
                    pm_blnカレントREL要求 = True
                End If
            End If
            ' Skip allowed: same 娉-dependent gate; then a StatusC of 2 or less is enough, or else
            ' a nonzero ExStatus for which 咒(cuVal, exVal) returns False.
            If 娉 = True Then
                If pm_objItem.哇 = True AndAlso pm_objItem.咐 = True Then
                    If pm_objItem.StatusC <= 2 Then
                        pm_blnカレント項目スキップ可 = True
                    ElseIf pm_objItem.ExStatus <> 0 AndAlso pm_objItem.咒(pm_objItem.cuVal, pm_objItem.exVal) = False Then
                        pm_blnカレント項目スキップ可 = True
                    End If
                End If
            Else
                If pm_objItem.咆 = True AndAlso pm_objItem.咐 = True Then
                    If pm_objItem.StatusC <= 2 Then
                        pm_blnカレント項目スキップ可 = True
                    ElseIf pm_objItem.ExStatus <> 0 AndAlso pm_objItem.咒(pm_objItem.cuVal, pm_objItem.exVal) = False Then
                        pm_blnカレント項目スキップ可 = True
                    End If
                End If
            End If
        End If
        If pm_blnカレント先頭文字 = True Then
            pm_int複合 += &H2 * pm_int有
        Else
            pm_int複合 += &H2 * pm_int無
        End If
        If pm_blnカレント先頭文字UL = True Then
            pm_int複合 += &H4 * pm_int有
        Else
            pm_int複合 += &H4 * pm_int無
        End If
        If pm_blnカレントREL = True Then
            pm_int複合 += &H8 * pm_int有
        Else
            pm_int複合 += &H8 * pm_int無
        End If
        If pm_blnカレントREL要求 = True Then
            pm_int複合 += &H10 * pm_int有
        Else
            pm_int複合 += &H10 * pm_int無
        End If
        If pm_blnカレント項目スキップ可 = True Then
            pm_int複合 += &H20 * pm_int有
        Else
            pm_int複合 += &H20 * pm_int無
        End If
        ' Bits &H800 and &H1000 are also forced on by 娉, even when the cursor checks above never
        ' ran.
        If pm_blnカレント項目データ有 = True OrElse 娉 = True Then
            pm_int複合 += &H800 * pm_int有
        Else
            pm_int複合 += &H800 * pm_int無
        End If
        If pm_blnカレント項目修正可 = True OrElse 娉 = True Then
            pm_int複合 += &H1000 * pm_int有
        Else
            pm_int複合 += &H1000 * pm_int無
        End If
        If pm_blnカレント項目削除可 = True Then
            pm_int複合 += &H2000 * pm_int有
        Else
            pm_int複合 += &H2000 * pm_int無
        End If

        pm_bln詳細中 = False
        pm_bln詳細行先頭 = False
        pm_bln詳細行データ有 = False
        pm_blnUNDO要求 = False
        pm_blnRチェックエラー中 = False
        ' Detail flags apply only when the cursor control lies in the body band from BodyTx up to
        ' but not including EBodyTx, and Mode is not 3; a nonzero De marks being in a detail row.
        If BodyN > 0 AndAlso 崗 = True AndAlso Tx >= BodyTx AndAlso Tx < EBodyTx AndAlso Mode <> 3 Then
            If De <> 0 Then
                pm_bln詳細中 = True
            End If
            ' The screen row is the control offset divided by controls per row, plus the first
            ' visible row. E.g. BodyTx 10, BodyN 4, Tx 18 and TopDe 5 give 8\4+5 = 7, which has
            ' data only if 7 < LastDe; an R-check error is then flagged when 跫 holds and 坡(De) is
            ' False.
            If (Tx - BodyTx) \ BodyN + TopDe < LastDe Then
                pm_bln詳細行データ有 = True
                If 跫 = True Then
                    If 坡(De) = False Then
                        pm_blnRチェックエラー中 = True
                    End If
                End If
            End If
        End If
        ' Same test for the EBody band from EBodyTx up to TailTx, using EBodyN, TopEDe, LastEDe, 跣
        ' and 垈; either band can set the shared flags.
        If EBodyN > 0 AndAlso 崗 = True AndAlso Tx >= EBodyTx AndAlso Tx < TailTx AndAlso Mode <> 3 Then
            If De <> 0 Then
                pm_bln詳細中 = True
            End If
            If (Tx - EBodyTx) \ EBodyN + TopEDe < LastEDe Then
                pm_bln詳細行データ有 = True
                If 跣 = True Then
                    If 垈(De) = False Then
                        pm_blnRチェックエラー中 = True
                    End If
                End If
            End If
        End If
        If pm_bln詳細中 = True Then
            pm_int複合 += &H40 * pm_int有
        Else
            pm_int複合 += &H40 * pm_int無
        End If
        If pm_bln詳細行データ有 = True Then
            pm_int複合 += &H80 * pm_int有
        Else
            pm_int複合 += &H80 * pm_int無
        End If
        If pm_blnRチェックエラー中 = True Then
            pm_int複合 += &H100 * pm_int有
        Else
            pm_int複合 += &H100 * pm_int無
        End If
        ' Body undo: op 1 needs 坡(UndoDeNo) and the row within LastDe; op 2 allows one row past
        ' LastDe, capped by MaxDe, only while no row is active. E.g. with LastDe 4 and MaxDe 10,
        ' UndoDeNo 5 counts only when ActiveDe is negative.
        If BodyN > 0 Then
            If Mode <> 3 Then
                '取消し処理ボディー部
                If UndoDeOp = 1 Then
                    If 坡(UndoDeNo) = True AndAlso UndoDeNo <= LastDe Then
                        pm_blnUNDO要求 = True
                    End If
                ElseIf UndoDeOp = 2 Then
                    If ActiveDe >= 0 Then
                        If UndoDeNo <= LastDe Then
                            pm_blnUNDO要求 = True
                        End If
                    Else
                        '行追加モードにはなっていない挿入行である
                        If UndoDeNo <= LastDe + 1 AndAlso UndoDeNo <= MaxDe Then
                            pm_blnUNDO要求 = True
                        End If
                    End If
                End If
            End If
        End If
        ' EBody mirror of the undo test; either area alone is enough to set bit &H200.
        If EBodyN > 0 Then
            If Mode <> 3 Then
                '取消し処理ＥＢｏｄｙ部
                If UndoEDeOp = 1 Then
                    If 垈(UndoEDeNo) = True AndAlso UndoEDeNo <= LastEDe Then
                        pm_blnUNDO要求 = True
                    End If
                ElseIf UndoEDeOp = 2 Then
                    If ActiveEDe >= 0 Then
                        If UndoEDeNo <= LastEDe Then
                            pm_blnUNDO要求 = True
                        End If
                    Else
                        '行追加モードにはなっていない挿入行である
                        If UndoEDeNo <= LastEDe + 1 AndAlso UndoEDeNo <= MaxEDe Then
                            pm_blnUNDO要求 = True
                        End If
                    End If
                End If
            End If
        End If
        If pm_blnUNDO要求 = True Then
            pm_int複合 += &H200 * pm_int有
        Else
            pm_int複合 += &H200 * pm_int無
        End If
        ' Bit &H400 is an S in z4 at the cursor's Qx, tested only when 娉 is set or Mode is not 3,
        ' and only for an item with 哇 and 咐, or with 娉 also one with 咢 and 咐.
        If 崗 = True AndAlso Tx >= 0 AndAlso Tx < ControlsC Then
            If 娉 = True OrElse Mode <> 3 Then
                Dim pm_item As ItemBase = nb(Px)
                If pm_item.哇 = True AndAlso pm_item.咐 = True _
                 Then
                    pm_blnキー入力エラー中 = ((Px >= 0 AndAlso DOPL.碎(z4, GetQxFromPx(Px)) = "S"c))
                Else
                    If 娉 = True AndAlso pm_item.咢 = True AndAlso pm_item.咐 = True _
                     Then
                        pm_blnキー入力エラー中 = ((Px >= 0 AndAlso DOPL.碎(z4, GetQxFromPx(Px)) = "S"c))
                    Else
                        pm_blnキー入力エラー中 = False
                    End If
                End If
            End If
        End If
        If pm_blnキー入力エラー中 = True Then
            pm_int複合 += &H400 * pm_int有
        Else
            pm_int複合 += &H400 * pm_int無
        End If
        ' Bits &H4000, &H8000 and &H10000 test upper-cased zq, zv and zt at the cursor's Qx for H,
        ' M and R; a negative Px leaves each of them clear.
        pm_blnR一般エラー中 = ((Px >= 0 AndAlso DOPL.碎(zq.ToUpper(), GetQxFromPx(Px)) = "H"c))
        If pm_blnR一般エラー中 = True Then
            pm_int複合 += &H4000 * pm_int有
        Else
            pm_int複合 += &H4000 * pm_int無
        End If
        pm_blnMチェックエラー中 = ((Px >= 0 AndAlso DOPL.碎(zv.ToUpper(), GetQxFromPx(Px)) = "M"c))
        If pm_blnMチェックエラー中 = True Then
            pm_int複合 += &H8000 * pm_int有
        Else
            pm_int複合 += &H8000 * pm_int無
        End If
        ' The variable is reused for the R test; its earlier value was already added as &H4000, so
        ' overwriting it here does not change that bit.
        If Px < 0 Then
            pm_blnR一般エラー中 = False
        Else
            pm_blnR一般エラー中 = (DOPL.碎(zt.ToUpper(), GetQxFromPx(Px)) = "R"c)
        End If

        If pm_blnR一般エラー中 = True Then
            pm_int複合 += &H10000 * pm_int有
        Else
            pm_int複合 += &H10000 * pm_int無
        End If

        Return pm_int複合
    End Function

#Region "OwnerLocalComponent"
#End Region

#Region "OwnerLocalOpView"
#End Region

#Region "OwnerLocalDriverの再定義"
#End Region

#Region "OwnerLocalDriver宣言部"
#End Region

#Region "OwnerLocalDriverの再定義"
#End Region

#Region "OwnerLocalDriver宣言部"
#End Region

#Region "OwnerLocalDriverの再定義"
#End Region

#Region "OwnerLocalDriver宣言部"
#End Region

#Region "OwnerLocalDriverの再定義"
#End Region

#Region "OwnerLocalDriver宣言部"
#End Region

#Region "OwnerLocalDriverの再定義"
#End Region

#Region "OwnerLocalDriver宣言部"
#End Region

#Region "OwnerLocalDriverの再定義"
#End Region

#Region "OwnerLocalDriver宣言部"
#End Region

#Region "OwnerLocalDriverの再定義"
#End Region

#Region "OwnerLocalDriver宣言部"
#End Region

#Region "OwnerLocalDriverの再定義"
#End Region

#Region "フォームコントロール・ヘルパーの再定義"
#End Region

#Region "OwnerLocalOpInstanceの再定義"
#End Region

#Region "OwnerLocalOpInstanceの再定義"
#End Region

#Region "OwnerLocalOpInstanceの再定義"
#End Region

#Region "OwnerLocalOpInstanceの再定義"
#End Region

#Region "OwnerLocalOpInstanceの再定義"
#End Region

#Region "OwnerLocalOpInstanceの再定義"
#End Region

#Region "OwnerLocalOpInstanceの再定義"
#End Region

#Region "OwnerLocalOpInstanceの再定義"
#End Region

#Region "OwnerLocalOpInstanceの再定義宣言部"
#End Region

#Region "OwnerLocalOpInstanceの再定義"
#End Region

#Region "OwnerLocalOpInstance宣言部"
#End Region

#Region "OwnerLocalOpInstanceの再定義"
#End Region

#Region "OwnerLocalOpInstance宣言部"
#End Region

#Region "OwnerLocalOpInstanceの再定義"
#End Region

#Region "OwnerLocalOpInstance宣言部"
#End Region

#Region "OwnerLocalOpInstanceの再定義"
#End Region

#Region "OwnerLocalOpInstance宣言部"
#End Region

#Region "OwnerLocalOpInstance宣言部"
#End Region

#Region "OwnerLocalOpInstanceの再定義"
#End Region

#Region "OwnerLocalOpInstanceの再定義"
#End Region

#Region "OwnerLocalOpInstanceの再定義"
#End Region

#Region "フォームコントロール・ヘルパーの再定義宣言部"
#End Region

#Region "フォームコントロール・ヘルパーの再定義"
#End Region

#Region "フォームコントロール・ヘルパーの再定義宣言部"
#End Region

#Region "フォームコントロール・ヘルパーの再定義"
#End Region

#Region "RelationCheckLocalOp"
#End Region

#Region "OptionalCheckLocalOp"
#End Region

#Region "CommitLocalOp"
#End Region

#Region "定期再表示サービス"
#End Region

#Region "2_OwnerLocalOpの実行制御"
#End Region

#Region "Operableの再定義"
#End Region

#Region "仮項目の許可チェック再定義"
#End Region

#Region "仮項目の許可チェック再定義"
#End Region

#Region "仮項目の許可チェック再定義"
#End Region

#Region "仮項目の許可チェック再定義"
#End Region

#Region "仮項目の許可チェック再定義"
#End Region

#Region "仮項目の許可チェック再定義"
#End Region

#Region "ヘルプ呼び出し抑止指示再定義"
#End Region

#Region "ヘルプ呼び出し抑止指示再定義"
#End Region

#Region "OwnerLocalOpBlock実行制御"
#End Region

#Region "OwnerLocalOpControl実行制御"
#End Region

#Region "OwnerLocalOp実行制御"
#End Region

#Region "OwnerOpBlock実行制御"
#End Region

#Region "OwnerOpControl実行制御"
#End Region

#Region "OwnerOp実行制御"
#End Region

#Region "データ表示処理"
#End Region

#Region "OwnerLocalOpManagerDrive"
#End Region

#Region "Owner_BeginProgram_Local"

    ''' <summary>
    ''' Prepares the form at start-up. It sets the starting mode and cursor and returns Nothing on
    ''' success, or an error text when that mode change is refused.
    ''' </summary>
    Friend Overrides Function 豺() As String
        Dim chrOption1 As Char
        Dim chrOption2 As Char
        Dim strError As String
        ' ShowDialog sets baseFB.CurrentFormBaseId to this form's id before the window opens; if
        ' another id is current, start-up stops with a message built from the text of
        ' myForm.ToString() before the comma found by DOPL.碾.
        If baseFB.CurrentFormBaseId <> FormBaseId Then
            Dim strForm As String = myForm.ToString()
            Dim intPos As Integer = DOPL.碾(strForm, ",")
            strForm = DOPL.磅(strForm, intPos - 1)
            Throw New WorkFrameException("｢フォームを表示するには " & strForm & " のメソッド ShowDialog を用いてください｣")
        End If
        瓔(0)
        痳()
        ' When either option character (za at 38, zb at 33) differs from '-', 諡(1500) runs if
        ' RunOptionLocalPiece is True, else 譛().
        chrOption1 = DOPL.碎(za, 38)
        chrOption2 = DOPL.碎(zb, 33)
        If chrOption1 <> "-"c OrElse chrOption2 <> "-"c Then
            If RunOptionLocalPiece Then
                諡(1500)
            Else
                譛()
            End If
        End If
        ' Unless za at 21 is 'L', the form becomes Operable before the mode change; with 'L' it
        ' becomes Operable only after 瘁() has run following the mode change. 潼 is True across the
        ' setup and is cleared only when it succeeds.
        If DOPL.碎(za, 21) <> "L"c Then
            Operable = True
        End If
        潼 = True
        ' AppType E or EU starts with 険(1, False) and puts the cursor at 1; any other type calls 遣
        ' on the current Mode, whose nonzero result is also the cursor target. A result of 0 is a
        ' refusal and returns the error text.
        If AppType.Equals("E") OrElse AppType.Equals("EU") Then
            If 険(1, False) = 0 Then
                strError = "｢起動時の異常 (フックメソッド AppendChk が追加モードへの移行を拒否)｣"
                Return strError
            End If
            If DOPL.碎(za, 21) = "L"c Then
                瘁()
            End If
            Operable = True
            潼 = False
            SetCursor(1)
        Else
            Dim intCursor As Integer = 遣(Mode, False, False)
            If intCursor = 0 Then
                strError = "｢起動時の異常 (フックメソッド Select またはその延長上で､ モードの変更を拒否)｣"
                Return strError
            End If
            If DOPL.碎(za, 21) = "L"c Then
                瘁()
            End If
            Operable = True
            潼 = False
            SetCursor(intCursor)
        End If
        瘰 = True
        ' 瘰 is set and the indicator hidden only on the success path.
        HideIndicator()
        strError = Nothing
        Return strError
    End Function

#End Region

#Region "マルチスレッド関連処理"
#End Region

#Region "マルチスレッド関連処理"
#End Region

#Region "ChangeVisibleマルチスレッド部分"
#End Region

#Region "OwnerLocalOpStartHelper部分"
#End Region

#Region "OwnerLocalOpStartHelper部分"
#End Region

#Region "マルチスレッド関連処理"
#End Region

#Region "OwnerLocalOpStartHelper部分"
#End Region

#Region "OwnerLocalOpStartHelper部分"
#End Region

#Region "マルチスレッド関連処理"
#End Region

#Region "OwnerLocalOpStartHelper部分"
#End Region

#Region "OwnerLocalOpStartHelper部分"
#End Region

#Region "マルチスレッド関連処理"
#End Region

#Region "OwnerLocalOpStartHelper部分"
#End Region

#Region "マルチスレッド関連処理"
#End Region

#Region "OwnerLocalOpStartHelper部分"
#End Region

#Region "OwnerLocalOpStartHelper部分"
#End Region

#Region "ChangeVisibleマルチスレッド部分"
#End Region

#Region "OpenLocalForm/OpenLocalFormSubMessage部分"

    ''' <summary>
    ''' Makes this form the current form base for the length of the modal WPF ShowDialog, which is
    ''' what lets 豺 pass its check, then puts the saved owner id and form back. MakeItemsCoherent
    ''' runs first on whichever form was current before.
    ''' </summary>
    Public Function ShowDialog() As Boolean?
        baseFB.CurrentFormBase.MakeItemsCoherent()
        LastShowOwner = -1
        LastShowLocalForm = DirectCast(CObj(Me), FormBase)
        If parentFB IsNot Nothing Then
            LastShowOwner = parentFB.baseFB.CurrentFormBaseId
        End If
        If parentFB IsNot Nothing Then
            LastShowLocalForm = parentFB.baseFB.CurrentFormBase
        End If
        baseFB.CurrentFormBaseId = FormBaseId
        baseFB.CurrentFormBase = DirectCast(CObj(Me), FormBase)
        Dim blnResult As Boolean?
        ' Blocks until the window closes; the nullable result from WPF is returned unchanged.
        Dim blnDialog As Boolean? = myForm.ShowDialog()
        baseFB.CurrentFormBaseId = LastShowOwner
        baseFB.CurrentFormBase = LastShowLocalForm
        blnResult = blnDialog
        Return blnResult
    End Function

    ''' <summary>
    ''' Same as the parameterless overload, but sets the WPF Owner window before showing.
    ''' </summary>
    Public Function ShowDialog(ByVal owner As System.Windows.Window) As Boolean?
        baseFB.CurrentFormBase.MakeItemsCoherent()
        LastShowOwner = -1
        LastShowLocalForm = DirectCast(CObj(Me), FormBase)
        If parentFB IsNot Nothing Then
            LastShowOwner = parentFB.baseFB.CurrentFormBaseId
        End If
        If parentFB IsNot Nothing Then
            LastShowLocalForm = parentFB.baseFB.CurrentFormBase
        End If
        baseFB.CurrentFormBaseId = FormBaseId
        baseFB.CurrentFormBase = DirectCast(CObj(Me), FormBase)
        ' The owner is set after this form has been made current and before the modal call.
        myForm.Owner = owner
        Dim blnResult As Boolean?
        Dim blnDialog As Boolean? = myForm.ShowDialog()
        baseFB.CurrentFormBaseId = LastShowOwner
        baseFB.CurrentFormBase = LastShowLocalForm
        blnResult = blnDialog
        Return blnResult
    End Function

#End Region

#Region "OpenLocalForm/OpenLocalFormSubMessage部分"
#End Region

#Region "OpenLocalForm/OpenLocalFormSubMessage部分"
#End Region

#Region "OpenLocalFormSubMessage部分"
#End Region

#Region "OpenLocalFormSubMessage部分"
#End Region

#Region "OpenLocalFormSubMessage部分"
#End Region

#Region "OwnerLocalOpendHelper部分"
#End Region

#Region "OpenLocalFormSubMessage部分"
#End Region

#Region "OpenLocalFormSubMessage部分"
#End Region

#Region "OwnerLocalOpendHelper部"
#End Region

#Region "RedisplayLocalForms部分"
#End Region

#Region "マルチスレッド関連処理"
#End Region

#Region "ChangeVisibleマルチスレッド部分"
#End Region

#Region "OwnerLocalOpStartHelper部分"
#End Region

#Region "ChangeVisibleマルチスレッド部分"
#End Region

#Region "マルチスレッド関連処理宣言部"
#End Region

#Region "キー入力チェック"
#End Region

#Region "データ再整備"

    ''' <summary>
    ''' Keeps the active-row marker and row counts in line for the current row De. If De is the
    ''' active row, the marker is released; if no row is active and 癩() holds, editing the last row
    ''' opens the next one through 孀, and also through 孅 in the EBody area when 錮 is set.
    ''' </summary>
    Friend Sub 濔()
        If 跫() Then
            If ActiveDe = De Then
                ActiveDe = -1
                AdjustScrlCount()
            ElseIf ActiveDe < 0 AndAlso 癩() Then
                ' A De beyond LastDe raises 71610, so the next test can only pass with De equal to
                ' LastDe; e.g. LastDe 3 and De 3 lead to 孀(4).
                If De > LastDe Then
                    Throw New WorkFrameException("71610,ChangeHelper")
                End If
                If De >= LastDe Then
                    孀(De + 1)
                    AdjustScrlCount()
                    If 錮 Then
                        孅(De + 1)
                        AdjustEScrlCount()
                    End If
                End If
            End If
        ElseIf 跣() Then
            If ActiveEDe = De Then
                ActiveEDe = -1
                AdjustEScrlCount()
            ElseIf ActiveEDe < 0 AndAlso 癨() Then
                If De > LastEDe Then
                    Throw New WorkFrameException("71620,ChangeHelper")
                End If
                If De >= LastEDe Then
                    孅(De + 1)
                    AdjustEScrlCount()
                    If 錮 Then
                        孀(De + 1)
                        AdjustScrlCount()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' When 錚 holds, finds a row in each area through 埀(-1) or 坩(-1) and, if one is found, runs 圸
    ''' on it, then clears that area's active marker.
    ''' </summary>
    Private Sub ClearActiveRows()
        If 錚 Then
            If BodyN > 0 Then
                Dim intDe As Integer = 埀(-1)
                If intDe >= 0 Then
                    Dim intSaveTx As Integer = Tx
                    ' 圸 runs with Tx on the row's first control (e.g. BodyTx 10, BodyN 4 and row 2
                    ' give 18), and the saved Tx is put back right after.
                    Tx = BodyTx + intDe * BodyN
                    圸(intDe)
                    Tx = intSaveTx
                    ActiveDe = -1
                End If
            End If
            If EBodyN > 0 Then
                Dim intEDe As Integer = 坩(-1)
                If intEDe >= 0 Then
                    Dim intSaveTx As Integer = Tx
                    Tx = EBodyTx + intEDe * EBodyN
                    圸(intEDe)
                    Tx = intSaveTx
                    ActiveEDe = -1
                End If
            End If
        End If
    End Sub

#End Region

#Region "CallBackHook(再定義)"
#End Region

#Region "SetDisplayAttributeHook(再定義)"
#End Region

#Region "EmergencyExit"

    ''' <summary>
    ''' Records the call through 瓲, runs 鍮 (and baseFB.謖(4500) when RunOptionLocalPiece is True)
    ''' only if baseFB exists and its 岻 is set, and calls nn() in every case.
    ''' </summary>
    Public Overrides Sub EmergencyExit()
        瓲("EmergencyExit")
        If baseFB IsNot Nothing AndAlso baseFB.岻 Then
            鍮()
            If RunOptionLocalPiece Then
                baseFB.謖(4500)
            End If
        End If
        nn()
    End Sub

#End Region

#Region "項目交換"

    ''' <summary>
    ''' Works on two rows: 圻 and 瓏 on the source, then 坎 with the signed distance (source 2 and
    ''' target 5 give 坎(3)) while 珱 and 瑁 are True, then 璧 and 址 on the target.
    ''' </summary>
    Public Sub ExchangeDe(ByVal pm_SourceDe As Integer, ByVal pm_TargetDe As Integer)
        瓲("ExchangeDe")
        If Not 妝 Then
            趾()
        End If
        ' Equal rows do nothing beyond the 趾 step; after 坎, 珱 and 瑁 are set to False rather than
        ' to their earlier values.
        If pm_SourceDe <> pm_TargetDe Then
            圻(pm_SourceDe)
            瓏(pm_SourceDe)
            珱 = True
            瑁 = True
            坎(pm_TargetDe - pm_SourceDe)
            瑁 = False
            珱 = False
            璧()
            址(pm_TargetDe)
        End If
    End Sub

#End Region

#Region "行移動"

    ''' <summary>
    ''' Unlike ExchangeDe there is no shortcut for equal rows: 圻 and 圸 act on the source row, 坏 on
    ''' the target, and 址 finishes on the target.
    ''' </summary>
    Public Sub RoundDe(ByVal pm_SourceDe As Integer, ByVal pm_TargetDe As Integer)
        瓲("RoundDe")
        ' 趾 runs first whenever 妝 is False, as in ExchangeDe and ExecutePendingModeChange.
        If Not 妝 Then
            趾()
        End If
        圻(pm_SourceDe)
        圸(pm_SourceDe)
        坏(pm_TargetDe)
        址(pm_TargetDe)
    End Sub

#End Region

#Region "MakeCtArrayHook(再定義)"
#End Region

#Region "SetCtHook(再定義)"

    ''' <summary>
    ''' Redraws an item's control from its value when 贄 gives it a nonnegative Tx, then lets the
    ''' item run 嘛.
    ''' </summary>
    Friend Overrides Sub 貮(ByVal pm_Item As ItemBase)
        Dim intTx As Integer = 贄(pm_Item.CpPx)
        If intTx >= 0 Then
            濘(pm_Item, False)
            ' -1 means there is no state to put back.
            Dim intRestoreTx As Integer = -1
            ' If 銛 holds and this is the cursor control with 幢 equal to DriverSuper.畭, that value
            ' is applied again after 嘛 through 巖 and 廐.
            If 銛 AndAlso intTx = Tx AndAlso 幢(intTx).Equals(DriverSuper.畭) Then
                intRestoreTx = intTx
            End If
            pm_Item.嘛(intTx)
            If intRestoreTx <> -1 Then
                巖(intRestoreTx, DriverSuper.畭)
                廐(intRestoreTx)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes pm_Item.TpStr into the control at the item's Tx according to TypeA, with 珱 held True
    ''' during the write and restored afterwards. With pm_AdjustRows it then updates the active row
    ''' of the band holding the control, by the same rules as 濔, and calls 嗽 on the item.
    ''' </summary>
    Friend Sub 濘(ByVal pm_Item As ItemBase, ByVal pm_AdjustRows As Boolean)
        Dim intPx As Integer = pm_Item.CpPx
        Dim strValue As String = pm_Item.TpStr
        Dim intTx As Integer = DirectCast(Me, DriverLocalOrOp).贄(intPx)
        If intTx >= 0 Then
            ' A Px outside 0 to PrpC-1 that still maps to a control raises 73420.
            If intPx < 0 OrElse intPx >= PrpC Then
                Throw New WorkFrameException("73420,SetCt")
            End If
            Dim blnSave As Boolean = 珱
            珱 = True
            Dim intDe As Integer
            Dim intCaret As Integer
            Dim intTopPx As Integer
            Dim intIdx As Integer
            Dim blnFound As Boolean
            Dim intSelected As Integer
            Dim intRadio As Integer
            Dim strCheck As String
            Dim blnNotFound As Boolean
            Dim intList As Integer
            Dim shtType As Short = pm_Item.TypeA
            ' Types 67 and 86: the caret position from 帶 is saved before 鎬 writes the text, and is
            ' put back through 嵳 and 嵎 when it was not negative.
            If shtType = 67 OrElse shtType = 86 Then
                intCaret = 帶(intTx)
                鎬(intTx, strValue)
                If intCaret >= 0 Then
                    嵳(intTx, intCaret)
                    嵎(intTx)
                End If
            ElseIf shtType = 79 Then
                ' Type 79 is written only when its control is a WPF Label.
                If TypeOf 岶(intTx) Is System.Windows.Controls.Label Then
                    鎬(intTx, strValue)
                End If
            ElseIf shtType = 82 OrElse shtType = 114 Then
                ' Types 82 and 114 form a group that starts at the nearest item of type 82 at or
                ' before Px, and Tx moves to that first control. The group continues while DOPL.眩
                ' of 幃 for each following control equals its offset 0, 1, 2 and so on.
                intTopPx = intPx
                Do While nb(intTopPx).TypeA <> 82
                    intTopPx -= 1
                Loop
                intTx = DirectCast(Me, DriverLocalOrOp).贄(intTopPx)
                ' An empty value sets every button in the group False through 巒 and 嵒.
                If strValue Is Nothing OrElse DOPL.磆(strValue).Length = 0 Then
                    intIdx = 0
                    Do While intTx + intIdx < ControlsC
                        If DOPL.眩(幃(intTx + intIdx)) <> intIdx Then
                            Exit Do
                        End If
                        巒(intTx + intIdx, False)
                        嵒(intTx + intIdx, False)
                        intIdx += 1
                    Loop
                Else
                    ' A value that DOPL.竢 rejects raises the radio-button error before any control
                    ' is touched.
                    If Not DOPL.竢(DOPL.磆(strValue)) Then
                        Throw New WorkFrameException("｢ラジオボタン項目 '" & getRI(鎰(intTx)).RepItemName & "' に異常な値 '" & DOPL.磆(strValue) & "' が設定されました｣")
                    End If
                    blnFound = False
                    ' 誦 gives the offset of the button to turn on; e.g. offset 2 in a four-button
                    ' group sets 2 True and 0, 1 and 3 False. An offset no button has leaves
                    ' blnFound False, so the error is raised after every button has been set
                    ' False.
                    intSelected = DOPL.誦(DOPL.磆(strValue))
                    intRadio = 0
                    Do While intTx + intRadio < ControlsC
                        If DOPL.眩(幃(intTx + intRadio)) <> intRadio Then
                            Exit Do
                        End If
                        If intSelected = intRadio Then
                            blnFound = True
                            巒(intTx + intRadio, True)
                        Else
                            巒(intTx + intRadio, False)
                        End If
                        嵒(intTx + intRadio, False)
                        intRadio += 1
                    Loop
                    If Not blnFound Then
                        Throw New WorkFrameException("｢ラジオボタン項目 '" & getRI(鎰(intTx)).RepItemName & "' に異常な値 '" & DOPL.磆(strValue) & "' が設定されました｣")
                    End If
                End If
            ElseIf shtType = 75 Then
                ' Type 75: 巓 gets False when the value is empty or DOPL.碯 of it is empty,
                ' otherwise True.
                strCheck = DOPL.磆(strValue)
                If strCheck.Length = 0 OrElse DOPL.碯(strCheck).Length = 0 Then
                    巓(intTx, False)
                Else
                    巓(intTx, True)
                End If
            ElseIf strValue Is Nothing OrElse DOPL.磆(strValue).Length = 0 Then
                嶢(intTx, -1)
            Else
                ' Every other type is handled as a list: an empty value already selected -1; here
                ' the first of the 幗(Tx) entries whose 幎 text matches the value is selected, and
                ' no match also selects -1.
                blnNotFound = True
                intList = 0
                Do While intList < 幗(intTx)
                    If DOPL.磆(幎(intTx, intList)).Equals(DOPL.磆(strValue)) Then
                        嶢(intTx, intList)
                        blnNotFound = False
                        Exit Do
                    End If
                    intList += 1
                Loop
                If blnNotFound Then
                    嶢(intTx, -1)
                End If
            End If
            珱 = blnSave
            ' The row comes from Px, not Tx: e.g. BodyPx 20, BodyV 3 and Px 29 give row 3. For a
            ' radio group, Tx is already the group's first control when the band is tested.
            If pm_AdjustRows Then
                If intTx >= BodyTx AndAlso intTx < EBodyTx Then
                    intDe = (intPx - BodyPx) \ BodyV
                    If ActiveDe = intDe Then
                        ActiveDe = -1
                        AdjustScrlCount()
                    ElseIf ActiveDe < 0 AndAlso 癩() Then
                        ' As in 濔, a row past the last raises (73430 here, 73440 for EBody), so
                        ' only the last row opens the next one.
                        If intDe > LastDe Then
                            Throw New WorkFrameException("73430,SetCt")
                        End If
                        If intDe >= LastDe Then
                            孀(intDe + 1)
                            AdjustScrlCount()
                            If 錮 Then
                                孅(intDe + 1)
                                AdjustEScrlCount()
                            End If
                        End If
                    End If
                ElseIf intTx >= EBodyTx AndAlso intTx < TailTx Then
                    intDe = (intPx - EBodyPx) \ EBodyV
                    If ActiveEDe = intDe Then
                        ActiveEDe = -1
                        AdjustEScrlCount()
                    ElseIf ActiveEDe < 0 AndAlso 癨() Then
                        If intDe > LastEDe Then
                            Throw New WorkFrameException("73440,SetCt")
                        End If
                        If intDe >= LastEDe Then
                            孅(intDe + 1)
                            AdjustEScrlCount()
                            If 錮 Then
                                孀(intDe + 1)
                                AdjustScrlCount()
                            End If
                        End If
                    End If
                End If
                ' 嗽 runs only when rows were adjusted and the item had a control.
                pm_Item.嗽()
            End If
        End If
    End Sub

#End Region

#Region "PreSetCtHook(再定義)"
#End Region

#Region "CheckManagerHook(再定義)"

    ''' <summary>
    ''' Runs CheckManager with kind 6, the lock taken and no extra flag, so on the 謐 path the kind
    ''' sent is 6 + 8192 = 8198.
    ''' </summary>
    Friend Overrides Sub 豢(ByVal pm_Px As Integer, ByVal pm_Value As Object, ByVal pm_Move As Boolean)
        CheckManager(pm_Px, pm_Value, 6, pm_Move, True, False)
    End Sub

    ''' <summary>
    ''' Checks a value for Px. Either 謐(2300, kind, text) produces CheckCode, or 寞 checks locally
    ''' and must agree with the existing CheckCode. 趙 then carries out the follow-up steps, and 澤
    ''' runs last.
    ''' </summary>
    Private Sub CheckManager(ByVal pm_Px As Integer, ByVal pm_Value As Object, ByVal pm_Kind As Short, ByVal pm_Move As Boolean, ByVal pm_Lock As Boolean, ByVal pm_Extra As Boolean)
        Dim blnLocked As Boolean = False
        ' 幵 guards against re-entry: a second locked call while it is set raises 71745. Outside
        ' RecalcMode it is cleared on the normal path (raising 71747 if it was already cleared)
        ' and, in the Catch, only when this call set it.
        If pm_Lock And Not RecalcMode Then
            If 幵 Then
                Throw New WorkFrameException("71745,CheckManager")
            End If
            幵 = True
            blnLocked = True
        End If
        Try
        Dim objItem As ItemBase = nb(pm_Px)
        Qx = GetQxFromPx(pm_Px)
        PxDe = BodyV * De
        PxEDe = EBodyV * De
        Dim chrCheck As Char = DOPL.碎(zn, Qx)
        ' An '=' in zn at this Qx raises 71746.
        If chrCheck = "="c Then
            Throw New WorkFrameException("71746,CheckManager")
        End If
        Dim strValue As String
        Dim shtKind As Short
        Dim intCode As Integer
        Dim strCut As String
        ' The 謐 path is taken only when RunOptionLocalPiece is True and the zn character is one
        ' IsCentralCheck accepts, or zk is not '-', or zg or zl hold 'D'; 嬲 is reset so that only
        ' this call's result drives 趙.
        If RunOptionLocalPiece AndAlso (IsCentralCheck(chrCheck) OrElse DOPL.碎(zk, Qx) <> "-"c _
                OrElse DOPL.碎(zg, Qx) = "D"c OrElse DOPL.碎(zl, Qx) = "D"c) Then
            嬲 = 0
            嫐 = objItem.單
            ' Nothing becomes empty text; integer and decimal wrappers are turned into text with 誥
            ' and toString, and for them a 喃 of 1 raises 71705 or 71706. A boolean wrapper becomes
            ' "True" or "False", and a 燮 item sends only the word "Object".
            If pm_Value Is Nothing Then
                strValue = String.Empty
            ElseIf objItem.叭() Then
                strValue = DOPL.誥(DirectCast(pm_Value, WrpInteger).intValue())
                If objItem.喃 = 1 Then
                    Throw New WorkFrameException("71705,CheckManager")
                End If
            ElseIf objItem.叨() Then
                strValue = DirectCast(pm_Value, WrpDecimal).toString()
                If objItem.喃 = 1 Then
                    Throw New WorkFrameException("71706,CheckManager")
                End If
            ElseIf objItem.叮() Then
                If DirectCast(pm_Value, WrpBoolean).booleanValue() Then
                    strValue = "True"
                Else
                    strValue = "False"
                End If
            ElseIf objItem.燮() Then
                strValue = "Object"
            Else
                strValue = CStr(pm_Value)
            End If
            ' Text longer than MaxLength is cut with LeftWid when 喩 is 0, else with RightWid;
            ' unless the cut and the original are equal after DOPL.磆, 71780 is raised.
            If objItem.MaxLength > 0 AndAlso strValue.Length > objItem.MaxLength AndAlso Not objItem.叮() Then
                If objItem.喩 = 0 AndAlso objItem.MaxLength > 0 Then
                    strCut = FormSuper.LeftWid(strValue, objItem.MaxLength)
                Else
                    strCut = FormSuper.RightWid(strValue, objItem.MaxLength)
                End If
                If Not DOPL.磆(strCut).Equals(DOPL.磆(strValue)) Then
                    Throw New WorkFrameException("71780,CheckManager")
                End If
                strValue = strCut
            End If
            ' The kind carries the lock as +8192 and the extra flag as +4096; with both, kind 6
            ' becomes 12294.
            shtKind = pm_Kind
            If pm_Lock Then
                shtKind = CShort(shtKind + 8192)
            End If
            If pm_Extra Then
                shtKind = CShort(shtKind + 4096)
            End If
            瑩 = False
            ' 瑩 was cleared just before this call; 趙 later skips its status clear if 瑩 is True.
            intCode = 謐(2300, shtKind, strValue)
            CheckCode = intCode
        Else
            ' The local code from 寞 must equal CheckCode, else 71710.
            Dim intLocalCode As Integer = 寞(pm_Px, pm_Value, pm_Kind, pm_Lock, pm_Extra)
            If CheckCode <> intLocalCode Then
                Throw New WorkFrameException("71710,CheckManager")
            End If
        End If
        趙(pm_Px, objItem, pm_Move)
        ' 趙 has already run while 幵 was held, so a locked CheckManager reached from it would raise
        ' 71745.
        If pm_Lock And Not RecalcMode Then
            If Not 幵 Then
                Throw New WorkFrameException("71747,CheckManager")
            End If
            幵 = False
        End If
        Catch
            If blnLocked Then
                幵 = False
            End If
            Throw
        End Try
        澤()
    End Sub

    ''' <summary>
    ''' Upper-case B, C, H, K, P and R give True; lower-case b, c, k, r and '-' give False; any
    ''' other character raises 71750, so a new check character must be listed here.
    ''' </summary>
    Private Function IsCentralCheck(ByVal pm_Code As Char) As Boolean
        Dim blnResult As Boolean
        Select Case pm_Code
            Case "B"c, "C"c, "H"c, "K"c, "P"c, "R"c
                blnResult = True
            Case "b"c, "c"c, "k"c, "r"c
                blnResult = False
            Case "-"c
                blnResult = False
            Case Else
                Throw New WorkFrameException("71750,IsCentralCheck")
        End Select
        Return blnResult
    End Function

#End Region

#Region "CheckPostHelper(新規定義)"

    ''' <summary>
    ''' Carries out the steps that the bits of 嬲 request, in fixed order: 1 cursor advance, 8
    ''' redisplay, 512 status clear, 2 rewrite, 4 and 32 踉, 1024 RelCheck, the zu step, 256 error
    ''' routine, 64 caret, then 16 and 128 mode change and cursor. The cursor moves only once at the
    ''' end, and a later bit overwrites an earlier cursor request.
    ''' </summary>
    Friend Overrides Sub 趙(ByVal pm_Px As Integer, ByVal pm_Item As ItemBase, ByVal pm_Move As Boolean)
        ' The item must belong to pm_Px, else 71740.
        If pm_Item.CpPx <> pm_Px Then
            Throw New WorkFrameException("71740,CheckPostHelper")
        End If
        Dim intTx As Integer = 贄(pm_Px)
        Dim blnSave As Boolean
        Dim intCursorReq As Integer = 0
        Dim intCursorTo As Integer = 0
        Dim blnRelChecked As Boolean
        ' Bit 1, with pm_Move: the checked control must be 鐫 (71741). 痙 values 4 and 7 never ask
        ' for a move; otherwise a move to ki() is asked when 疥(Tx) is False (subject to the
        ' 鍜/BodyTx and 皸/痙 10 tests) or when 疣() holds.
        If (嬲 And 1) <> 0 Then
            If pm_Move Then
                If 鐫 <> intTx Then
                    Throw New WorkFrameException("71741,CheckPostHelper")
                End If
                Select Case 痙
                    Case 4, 7
                    Case Else
                        If Not 疥(intTx) Then
                            If Not 鍜 OrElse Tx < BodyTx Then
                                If 皸 OrElse (Not 皸 AndAlso 痙 <> 10) Then
                                    Dim intNext As Integer = ki()
                                    intCursorReq = 1
                                    intCursorTo = intNext
                                End If
                            End If
                        ElseIf 疣() Then
                            Dim intNext As Integer = ki()
                            intCursorReq = 1
                            intCursorTo = intNext
                        End If
                End Select
            End If
        End If
        If (嬲 And 8) <> 0 Then
            ' When 姙 holds, 夾 gives '1', 錣 holds and the item's CLs ends in 9 (e.g. 19 Mod 10 =
            ' 9), CLs is reset to 0 outside RecalcMode; bits 4 and 32 repeat this rule. The
            ' checked control must be 鐫 (71761) before 嘛 and 岼 redraw it.
            If 姙 AndAlso DOPL.礪(夾) = "1"c AndAlso 錣 AndAlso pm_Item.GetCLs() Mod 10 = 9 AndAlso Not RecalcMode Then
                pm_Item.SetCLs(0)
            End If
            If 鐫 <> intTx Then
                Throw New WorkFrameException("71761,CheckPostHelper")
            End If
            If intTx >= 0 Then
                pm_Item.嘛(intTx)
                岼(pm_Item, 岶(intTx))
            End If
        End If
        ' Bit 512 clears the status unless 瑩 is set: red for a type 75 item whose AutoEnter lacks
        ' bit 1, all clear otherwise. 瑩 is then reset either way.
        If (嬲 And 512) <> 0 AndAlso Not 瑩 Then
            If pm_Item.TypeA = 75 AndAlso (pm_Item.AutoEnter And 1) <> 1 Then
                StatusClear(System.Windows.Media.Brushes.Red)
            Else
                StatusClear(DriverSuper.STATUSCLEAR_AllClear)
            End If
        End If
        瑩 = False
        ' Bit 2 rewrites the control from the value with 珱 held True, without adjusting rows.
        If (嬲 And 2) <> 0 Then
            blnSave = 珱
            珱 = True
            濘(pm_Item, False)
            珱 = blnSave
        End If
        ' Bit 4 needs 姙 and '1' from 夾 before running 踉.
        If (嬲 And 4) <> 0 AndAlso 姙 AndAlso DOPL.礪(夾) = "1"c Then
            If 錣 AndAlso pm_Item.GetCLs() Mod 10 = 9 AndAlso Not RecalcMode Then
                pm_Item.SetCLs(0)
            End If
            pm_Item.踉()
        End If
        ' Bit 32 runs 踉 for every call unless 癬 holds, in which case only a moving check runs it.
        If (嬲 And 32) <> 0 Then
            If 姙 AndAlso DOPL.礪(夾) = "1"c AndAlso 錣 AndAlso pm_Item.GetCLs() Mod 10 = 9 AndAlso Not RecalcMode Then
                pm_Item.SetCLs(0)
            End If
            If 癬 Then
                If pm_Move Then
                    pm_Item.踉()
                End If
            Else
                pm_Item.踉()
            End If
        End If
        blnRelChecked = False
        ' Bit 1024 runs the RelCheck hook through 譴; if 疼() then reports True, the cursor parts of
        ' bits 16 and 128 are skipped.
        If (嬲 And 1024) <> 0 Then
            WorkBool = 譴("RelCheck")
            blnRelChecked = 疼()
        End If
        ' Qx, PxDe and PxEDe are set again exactly as in CheckManager before the calls that
        ' follow; e.g. BodyV 3 and De 4 give PxDe 12.
        Qx = GetQxFromPx(pm_Px)
        PxDe = BodyV * De
        PxEDe = EBodyV * De
        If Not RecalcMode Then
            痺()
            ' Outside RecalcMode, a zero CheckCode with 'd' in zm at Qx calls zu inside a 瓱(43)
            ' step; any exception goes to k1(43, ex) instead of propagating.
            If CheckCode = 0 AndAlso DOPL.碎(zm, Qx) = "d"c Then
                Try
                    瓱(43)
                    zu(CheckCode, 嫂)
                Catch ex As System.Exception
                    k1(43, ex)
                End Try
            End If
        End If
        ' Bit 256 calls the error routine with the stored 媼 and 媚, separately from the CheckCode
        ' call further down.
        If (嬲 And 256) <> 0 Then
            賍(媼, 媚)
        End If
        If (嬲 And 64) <> 0 Then
            SetCaretPosition(intTx, pm_Item)
        End If
        ' Bit 16 first runs any pending change in 嬾; then, with CursorDirection 1, the cursor may
        ' be asked to move to ki(), while a 瓮 other than -1 leads to 岷(39) instead.
        If (嬲 And 16) <> 0 Then
            ExecutePendingModeChange()
            If pm_Move AndAlso Not blnRelChecked Then
                If CursorDirection = 1 AndAlso 瓮 = -1 AndAlso Not 痂(False) Then
                    If Not 鍜 OrElse Tx < BodyTx Then
                        Dim intNext As Integer = ki()
                        intCursorReq = 2
                        intCursorTo = intNext
                    End If
                ElseIf CursorDirection = 1 AndAlso 疣() Then
                    Dim intNext As Integer = ki()
                    intCursorReq = 2
                    intCursorTo = intNext
                ElseIf CursorDirection = 1 Then
                    If 瓮 <> -1 Then
                        岷(39)
                    End If
                ElseIf 瓮 = -1 Then
                    WorkBool = 痂(False)
                Else
                    岷(39)
                End If
            End If
        End If
        ' Bit 128 also requires 鐫 to be the checked control (71743) and asks for a move only when
        ' 疼() is False.
        If (嬲 And 128) <> 0 Then
            ExecutePendingModeChange()
            If pm_Move AndAlso Not blnRelChecked Then
                If 鐫 <> intTx Then
                    Throw New WorkFrameException("71743,CheckPostHelper")
                End If
                If Not 疼() Then
                    If CursorDirection = 1 AndAlso Not 痂(False) Then
                        If Not 鍜 OrElse Tx < BodyTx Then
                            Dim intNext As Integer = ki()
                            intCursorReq = 3
                            intCursorTo = intNext
                        End If
                    ElseIf CursorDirection = 1 AndAlso 疣() Then
                        Dim intNext As Integer = ki()
                        intCursorReq = 3
                        intCursorTo = intNext
                    End If
                End If
            End If
        End If
        ' A nonzero CheckCode goes to 賍 for this Px before the cursor moves.
        If CheckCode <> 0 Then
            賍(pm_Px, CheckCode)
        End If
        嬾 = 0
        ' 嬾 was cleared just above even if no bit ran the pending change. Requests 1 and 2 go to
        ' the target only when 瓮 is -1; otherwise request 1 moves to 3 and request 2 calls 岷(39).
        ' Request 3 always moves.
        If intCursorReq = 1 Then
            If 瓮 = -1 Then
                SetCursor(intCursorTo)
            Else
                SetCursor(3)
            End If
        ElseIf intCursorReq = 2 Then
            If 瓮 = -1 Then
                SetCursor(intCursorTo)
            Else
                岷(39)
            End If
        ElseIf intCursorReq = 3 Then
            SetCursor(intCursorTo)
        End If
    End Sub

#End Region

#Region "CheckPostHelper_2(新規定義)"

    ''' <summary>
    ''' Runs the mode change stored in 嬾 and keeps the result in 鐓: 1 calls 険 unless Mode is already
    ''' 1, 15 calls 険 with True, 16 calls 跂(畄, False), 2 and 25 call 遣 with True or False, 3 calls
    ''' 蛞, and 4 calls 権.
    ''' </summary>
    Private Sub ExecutePendingModeChange()
        If Not 妝 Then
            趾()
        End If
        ' Any other value does nothing; 嬾 is reset to 0 after the Select, so a stored change runs
        ' only once.
        Select Case 嬾
            Case 1
                If Mode <> 1 Then
                    鐓 = 険(Mode, False)
                End If
            Case 15
                鐓 = 険(Mode, True)
            Case 16
                跂(畄, False)
            Case 2
                鐓 = 遣(Mode, True, True)
            Case 25
                鐓 = 遣(Mode, False, True)
            Case 3
                鐓 = 蛞(Mode, 0, True)
            Case 4
                鐓 = 権(Mode, 0, True)
        End Select
        嬾 = 0
    End Sub

#End Region

#Region "CheckPostHelper_3(新規定義)"

    ''' <summary>
    ''' Checks the cursor item Px without moving the cursor, then runs 瘻 with 甍 set True only for
    ''' that call.
    ''' </summary>
    Private Sub CheckCurrentItem(ByVal pm_Value As Object, ByVal pm_Kind As Short, ByVal pm_Lock As Boolean, ByVal pm_Extra As Boolean)
        CheckManager(Px, pm_Value, pm_Kind, False, pm_Lock, pm_Extra)
        甍 = True
        瘻()
        甍 = False
    End Sub

#End Region

#Region "SetIncidentalSelDoHelper(新規定義)"

    ''' <summary>
    ''' Acts only for a control (Tx of 0 or more) whose item has 嘶. With SelValid and 喇 False the
    ''' whole text is selected; otherwise it scans left from the caret and places it at the first
    ''' position whose character DOPL.硴 gives at intPos + 1 and 癜 accepts for KeyInOkClass. E.g.
    ''' caret 5 tests 4, 3, 2, 1 and 0; if none passes, 嶇 is called.
    ''' </summary>
    Private Sub SetCaretPosition(ByVal pm_Tx As Integer, ByVal pm_Item As ItemBase)
        If pm_Tx >= 0 AndAlso pm_Item.嘶() Then
            If SelValid AndAlso Not pm_Item.喇 Then
                嵋(pm_Tx, 0, 帛(pm_Tx).Length)
            Else
                Dim intPos As Integer = 帶(pm_Tx)
                Do While intPos > 0
                    intPos -= 1
                    If 癜(DOPL.硴(帛(pm_Tx), intPos + 1), pm_Item.KeyInOkClass) Then
                        嵳(pm_Tx, intPos)
                        嶂(pm_Tx, 麼)
                        Return
                    End If
                Loop
                嶇(pm_Tx, 麼)
            End If
        End If
    End Sub

#End Region

#Region "CheckErrorHelper(新規定義)"

    ''' <summary>
    ''' Handles a check error for pm_Px: 踉 on the item, then caret placement. With 癸, the caret goes
    ''' after the text (length + 1) for a 叺 item with 喩 of 1, else to 帶; without 癸, SetCaretPosition
    ''' decides.
    ''' </summary>
    Friend Overrides Sub 賍(ByVal pm_Px As Integer, ByVal pm_Code As Integer)
        Dim objItem As ItemBase = nb(pm_Px)
        objItem.踉()
        If 癸 Then
            Dim objCurrent As ItemBase = nb(pm_Px)
            Dim intTx As Integer = 贄(pm_Px)
            If objCurrent.叺() AndAlso objCurrent.喩 = 1 Then
                嵳(intTx, nb(pm_Px).TpStr.Length + 1)
            Else
                嵳(intTx, 帶(intTx))
            End If
        Else
            SetCaretPosition(贄(pm_Px), objItem)
        End If
        ' A positive code calls g1 only when za at 1 is 'L', between nz(102) and 瓠(102); an
        ' exception goes to k1 and WorkBool becomes False, otherwise WorkBool is True. A negative
        ' code runs the hook PreCheck plus its magnitude, e.g. -3 runs "PreCheck3"; zero raises
        ' 71795.
        If pm_Code > 0 Then
            If DOPL.碎(za, 1) = "L"c Then
                Try
                    nz(102)
                    WorkBool = g1(pm_Code)
                Catch ex As System.Exception
                    k1(102, ex)
                    WorkBool = False
                End Try
                瓠(102)
            Else
                WorkBool = True
            End If
        ElseIf pm_Code < 0 Then
            WorkBool = 譴("PreCheck" & DOPL.誥(0 - pm_Code))
        Else
            Throw New WorkFrameException("71795,CheckError")
        End If
    End Sub

#End Region

#Region "CheckPostHelper_5(新規定義)"

    ''' <summary>
    ''' Passes both flags to 寇 with two extra False arguments, and when RunOptionLocalPiece is True
    ''' also to 謠 afterwards.
    ''' </summary>
    Friend Overrides Sub 跂(ByVal pm_Flag1 As Boolean, ByVal pm_Flag2 As Boolean)
        寇(pm_Flag1, pm_Flag2, False, False)
        If RunOptionLocalPiece Then
            謠(pm_Flag1, pm_Flag2)
        End If
    End Sub

#End Region

#Region "CheckPostHelper_6(新規定義)"
#End Region

End Class
