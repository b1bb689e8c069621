' Builds a form base for order-entry screens with a header (items 0–3), repeated seven-item detail
' rows (item 4 onward) and a trailer (items 179–180). Almost all behaviour is handed to per-item
' handler objects held in the bi_ fields and to the bi_受注業務 handler for form-level actions.
' VerifyAndInitialize must run first. It lays out the items from a command table, restores
' serialized state and creates the handlers that every other override relies on. Edits flow
' through il for checks and iu for recomputing dependent items. The chain runs from product code
' to unit price and name, then to amount, then to the trailer total.
Imports LansaTix.WorkFrame

Public Class 受注業務FormBase
    Inherits FormBase

    ''' <summary>
    ''' Created in VerifyAndInitialize and used for beep, log, debug output and the colour set
    ''' passed to n2, so it must exist before any of those overrides run.
    ''' </summary>
    Friend aeBase As Ae_MsgL0

    ''' <summary>
    ''' Form-level handler, also installed as MyFormHook; all navigation, add, update and delete
    ''' overrides below forward to it.
    ''' </summary>
    Private bi_受注業務 As 受注業務
    Private bi_受注コード As 受注コード
    Private bi_受注金額 As 受注金額
    Private bi_受注個数 As 受注個数
    Private bi_受注合計金額 As 受注合計金額
    Private bi_受注日付 As 受注日付
    Private bi_商品コード As 商品コード
    Private bi_商品単価 As 商品単価
    Private bi_商品名称 As 商品名称
    Private bi_発注元コード As 発注元コード
    Private bi_発注元名称 As 発注元名称
    Private bi_明細番号 As 明細番号
    ''' <summary>
    ''' Makes VerifyAndInitialize run its body at most once per instance.
    ''' </summary>
    Private Initialized As Boolean

    Friend Shared ReadOnly ii_受注コード As New StringHdTl(0)
    Friend Shared ReadOnly ii_受注日付 As New StringHdTl(1)
    Friend Shared ReadOnly ii_発注元コード As New StringHdTl(2)
    Friend Shared ReadOnly ii_発注元名称 As New StringHdTl(3)

    ''' <summary>
    ''' Detail items take their own position as the first argument and 7 as the second, matching the
    ''' seven items per detail row (4 through 10) that VerifyAndInitialize repeats.
    ''' </summary>
    Friend Shared ReadOnly ii_明細番号 As New IntegerBdEd(4, 7)
    Friend Shared ReadOnly ii_商品コード As New StringBdEd(5, 7)
    Friend Shared ReadOnly ii_商品名称 As New StringBdEd(6, 7)
    Friend Shared ReadOnly ii_受注個数 As New DecimalBdEd(7, 7)
    Friend Shared ReadOnly ii_商品単価 As New DecimalBdEd(8, 7)
    Friend Shared ReadOnly ii_受注金額 As New DecimalBdEd(9, 7)
    Friend Shared ReadOnly ii_手入力 As New StringBdEd(10, 7)

    ''' <summary>
    ''' 179 is the first position after the repeated detail slots; the layout loop in
    ''' VerifyAndInitialize fills 11 through 178 before it places the trailer items here.
    ''' </summary>
    Friend Shared ReadOnly ii_注釈 As New StringHdTl(179)
    Friend Shared ReadOnly ii_受注合計金額 As New DecimalHdTl(180)

#Region "派生処理"
    ''' <summary>
    ''' Keeps m2's result as the return value and runs the derivations in m7 afterwards, so m7
    ''' cannot change what the caller receives.
    ''' </summary>
    Protected Overrides Function ie() As Integer
        Dim wp_rtn As Integer = Me.m2()

        ' Only an origin that starts with "H" survives, so a header origin such as "HD_発注元コード" set
        ' in iu is kept, while the "BD_" origins are cleared.
        If Not DerivedOrigin.StartsWith("H") Then DerivedOrigin = String.Empty
        ' Px is saved and put back so its value after the call is the same as before m7 ran.
        Dim wp_Px As Integer = Px
        Me.m7()
        Px = wp_Px
        Return wp_rtn
    End Function

    ''' <summary>
    ''' Runs the full derivation chain for the current row in dependency order: unit price first,
    ''' then amount from quantity and price, then the trailer total from the amounts, then the
    ''' product name.
    ''' </summary>
    Protected Overrides Sub m7()
        If mr(0, 8 + PxDe) Then
            ' The unit price is derived from the row's 商品コード (slot 5), its current 商品単価 (slot 8)
            ' and the Bv_手入力 item (slot 10), each offset by PxDe, which VerifyAndInitialize sets
            ' to 0.
            qd(1, bi_商品単価.派生値(Me, mh(CType(nb(5 + PxDe), ItemSuper).cuVal, nb(5 + PxDe)), md(CType(nb(8 + PxDe), ItemSuper).cuVal), mh(CType(nb(10 + PxDe), ItemSuper).cuVal, nb(10 + PxDe))))
        End If
        ' DerivedFrom names the step just finished, so the following step runs with it set to the
        ' unit-price item.
        DerivedFrom = "Bd_商品単価"

        '個数・単価→金額 
        If mr(0, 9 + PxDe) Then
            ' Passes quantity (7), unit price (8), the current amount (9), and both the cuVal and
            ' exVal of the product code (5); the amount step therefore sees the price already
            ' updated above.
            qd(1, bi_受注金額.派生値双方(Me, md(CType(nb(7 + PxDe), ItemSuper).cuVal), md(CType(nb(8 + PxDe), ItemSuper).cuVal), md(CType(nb(9 + PxDe), ItemSuper).cuVal), mh(CType(nb(5 + PxDe), ItemSuper).cuVal, nb(5 + PxDe)), mh(CType(nb(5 + PxDe), ItemSuper).exVal, nb(5 + PxDe))))
        End If
        DerivedFrom = "Bd_受注金額"

        '明細行合計金額の算出
        If mr(0, 180) Then
            ' 9 is the row position of 受注金額 (see ii_受注金額), so the trailer total at 180 is computed
            ' from the amount column.
            qd(1, bi_受注合計金額.派生値双方(ml(9)))
        End If

        '商品名称の取得 
        If mr(0, 6 + PxDe) Then
            qd(1, na(bi_商品名称.派生値(Me, mh(CType(nb(5 + PxDe), ItemSuper).cuVal, nb(5 + PxDe)))))
        End If
    End Sub

#End Region

#Region "逆派生処理"

    ''' <summary>
    ''' Mirrors ie but uses m1 and m5, and marks DerivedFrom as "(Recalc)" before the origin is
    ''' filtered.
    ''' </summary>
    Protected Overrides Function ic() As Integer
        Dim wp_rtn As Integer = Me.m1()

        DerivedFrom = "(Recalc)"
        If Not DerivedOrigin.StartsWith("H") Then DerivedOrigin = String.Empty
        Dim wp_Px As Integer = Px
        Me.m5()
        Px = wp_Px
        Return wp_rtn
    End Function

    ''' <summary>
    ''' The only recalculation here refills the header 発注元名称 (item 3) from the 発注元コード value in item
    ''' 2.
    ''' </summary>
    Protected Overrides Sub m5()
        '発注元名称の取得
        If mr(0, 3) Then
            qd(1, na(bi_発注元名称.派生値(Me, mh(CType(nb(2), ItemSuper).cuVal, nb(2)))))
        End If

    End Sub

#End Region

#Region "追加処理"
    ''' <summary>
    ''' This override and the others down to gy forward straight to bi_受注業務, passing the form
    ''' itself, and return its result unchanged.
    ''' </summary>
    Protected Overrides Function gf() As Integer
        Return bi_受注業務.追加処理(Me)
    End Function
#End Region


#Region "閉鎖現地前処理"
    Protected Overrides Function h4() As Boolean
        Return bi_受注業務.閉鎖現地前(Me)
    End Function

#End Region
#Region "中央局処理"
    ''' <summary>
    ''' p9 is passed through untouched, and the handler's object result is returned as is.
    ''' </summary>
    Protected Overrides Function h2(ByVal p9 As Object) As Object
        Return bi_受注業務.中央局処理(Me, p9)
    End Function
#End Region
#Region "現画面に対して処理を実行"
    Protected Overrides Function gh() As Integer
        Return bi_受注業務.現画面(Me)
    End Function
#End Region
#Region "行削除処理"
    Protected Overrides Function gi() As Integer
        Return bi_受注業務.削除処理(Me)
    End Function
#End Region
#Region "先頭画面を表示"
    Protected Overrides Function gl() As Integer
        Return bi_受注業務.先頭画面(Me)
    End Function
#End Region
#Region "最終画面を表示"
    Protected Overrides Function gr() As Integer
        Return bi_受注業務.最終画面(Me)
    End Function
#End Region
#Region "次画面を表示"
    Protected Overrides Function gs() As Integer
        Return bi_受注業務.次画面(Me)
    End Function
#End Region
#Region "開設現地後処理"
    Protected Overrides Function h5() As Boolean
        Return bi_受注業務.開設現地後(Me)
    End Function
#End Region
#Region "前画面を表示"
    Protected Overrides Function gt() As Integer
        Return bi_受注業務.前画面(Me)
    End Function
#End Region
#Region "更新処理"
    Protected Overrides Function gy() As Integer
        Return bi_受注業務.更新処理(Me)
    End Function
#End Region

#Region "後処理"
    ''' <summary>
    ''' Runs the 受注コード handler's post-processing on item 0's current value and stores the result
    ''' back into item 0.
    ''' </summary>
    Protected Overrides Sub iy()

        SetValue_protected(0, MakeValue(nb(0), bi_受注コード.後処理(Me, mh(CType(nb(0), ItemSuper).cuVal, nb(0)), nb(0))))

    End Sub
#End Region
#Region "入力チェック"
    ''' <summary>
    ''' Routes the pending input in sy to the checker for the item whose position equals Qx;
    ''' positions 3, 4, 6 and 10 and the trailer items fall through to the base check.
    ''' </summary>
    Protected Overrides Function il() As Integer
        Dim wiResult As Integer
        Dim wsEdit As String

        If Qx = 0 Then
            ' For the order code, sy is reassigned from wsEdit after the check, so whatever text
            ' the checker left in wsEdit becomes the new sy.
            wsEdit = mh(sy, nb(0))
            wiResult = bi_受注コード.入力チェック(Me, wsEdit, mh(CType(nb(0), ItemSuper).exVal, nb(0)), nb(0))
            sy = na(wsEdit)

        ElseIf Qx = 1 Then
            wiResult = bi_受注日付.入力チェック双方(Me, mh(sy, nb(1)))

        ElseIf Qx = 2 Then
            wiResult = bi_発注元コード.入力チェック(Me, mh(sy, nb(2)))

        ElseIf Qx = 5 Then
            ' Detail checks use the 5 + PxDe offset and also receive De2 along with the code's
            ' exVal.
            wiResult = bi_商品コード.入力チェック(Me, mh(sy, nb(5 + PxDe)), mh(CType(nb(5 + PxDe), ItemSuper).exVal, nb(5 + PxDe)), De2)

        ElseIf Qx = 7 Then
            wiResult = bi_受注個数.入力チェック(md(sy))

        ElseIf Qx = 8 Then
            ' The unit price check also sees the row's 商品コード, so a price is judged against the
            ' product it belongs to.
            wiResult = bi_商品単価.入力チェック(Me, md(sy), mh(CType(nb(5 + PxDe), ItemSuper).cuVal, nb(5 + PxDe)), De2)

        ElseIf Qx = 9 Then
            wiResult = bi_受注金額.入力チェック(md(sy))

        Else
            wiResult = MyBase.il()
        End If
        Return wiResult
    End Function
#End Region
#Region "閉鎖現地前"
    ''' <summary>
    ''' Gives the three code items (受注コード, 発注元コード, 商品コード) their close hook in that order before the
    ''' base close logic decides the result.
    ''' </summary>
    Protected Overrides Function je() As Boolean
        WorkBool = bi_受注コード.閉鎖現地前(Me)
        WorkBool = bi_発注元コード.閉鎖現地前(Me)
        WorkBool = bi_商品コード.閉鎖現地前(Me)
        Return MyBase.je()
    End Function
#End Region

#Region "中央局処理II"
    ''' <summary>
    ''' Only the two lookup-style code items, 2 and 5, have their own handling; every other Qx value
    ''' goes to the base.
    ''' </summary>
    Protected Overrides Function jb(ByVal p9 As Object) As Object

        If Qx = 2 Then                               '他の入力項目
            Return bi_発注元コード.中央局処理(Me, p9)

        ElseIf Qx = 5 Then                               '他の入力項目
            Return bi_商品コード.中央局処理(Me, p9)

        Else
            Return MyBase.jb(p9)

        End If

    End Function

#End Region
#Region "初期検出処理I"
    ''' <summary>
    ''' When p1 is 2 or more, handles each edited item's dependent items through the guarded n6
    ''' calls and then rederives them. The chain runs 商品コード → unit price and name → amount → total,
    ''' so an edit further down the chain recomputes less.
    ''' </summary>
    Protected Overrides Function iu(ByVal p1 As Integer) As Integer

        If Qx = 2 Then                               '他の入力項目
            If p1 >= 2 Then
                ' Starts with "H", so ie and ic keep this origin, unlike the "BD_" origins set
                ' below.
                DerivedOrigin = "HD_発注元コード"
                If mx(0) Then
                    n6(3)
                End If

                If mr(0, 3) Then
                    qd(1, na(bi_発注元名称.派生値(Me, mh(CType(nb(2), ItemSuper).cuVal, nb(2)))))

                End If
            End If
            Return 0

        ElseIf Qx = 5 Then                               '他の入力項目

            If p1 >= 2 Then
                ' A new product code touches price (8), name (6), amount (9) and the total (180)
                ' before any of them is recomputed.
                DerivedOrigin = "BD_商品コード"
                If mx(0) Then
                    n6(8 + PxDe)
                End If
                If mx(0) Then
                    n6(6 + PxDe)
                End If
                If mx(0) Then
                    n6(9 + PxDe)
                End If
                '明細行合計金額の消去
                If mx(0) Then
                    n6(180)
                End If

                ' Price and name are computed before the amount, because the amount uses the new
                ' price from slot 8.
                If mr(0, 8 + PxDe) Then
                    qd(1, bi_商品単価.派生値(Me, mh(CType(nb(5 + PxDe), ItemSuper).cuVal, nb(5 + PxDe)), md(CType(nb(8 + PxDe), ItemSuper).cuVal), mh(CType(nb(10 + PxDe), ItemSuper).cuVal, nb(10 + PxDe))))
                End If
                '商品名称の取得 
                If mr(0, 6 + PxDe) Then
                    qd(1, na(bi_商品名称.派生値(Me, mh(CType(nb(5 + PxDe), ItemSuper).cuVal, nb(5 + PxDe)))))
                End If
                DerivedFrom = "Bd_商品単価"

                '個数・単価→金額 
                If mr(0, 9 + PxDe) Then
                    qd(1, bi_受注金額.派生値双方(Me, md(CType(nb(7 + PxDe), ItemSuper).cuVal), md(CType(nb(8 + PxDe), ItemSuper).cuVal), md(CType(nb(9 + PxDe), ItemSuper).cuVal), mh(CType(nb(5 + PxDe), ItemSuper).cuVal, nb(5 + PxDe)), mh(CType(nb(5 + PxDe), ItemSuper).exVal, nb(5 + PxDe))))
                End If
                DerivedFrom = "Bd_受注金額"
                '明細行合計金額の算出
                If mr(0, 180) Then
                    qd(1, bi_受注合計金額.派生値双方(ml(9)))
                End If
            End If
            Return 0
        ElseIf Qx = 7 Then                               '他の入力項目
            If p1 >= 2 Then
                ' Quantity affects only the amount and the total, so price and name are left as
                ' they are.
                DerivedOrigin = "BD_受注個数"
                If mx(0) Then
                    n6(9 + PxDe)
                End If
                '明細行合計金額の消去
                If mx(0) Then
                    n6(180)
                End If

                '個数・単価→金額 
                If mr(0, 9 + PxDe) Then
                    qd(1, bi_受注金額.派生値双方(Me, md(CType(nb(7 + PxDe), ItemSuper).cuVal), md(CType(nb(8 + PxDe), ItemSuper).cuVal), md(CType(nb(9 + PxDe), ItemSuper).cuVal), mh(CType(nb(5 + PxDe), ItemSuper).cuVal, nb(5 + PxDe)), mh(CType(nb(5 + PxDe), ItemSuper).exVal, nb(5 + PxDe))))
                End If
                DerivedFrom = "Bd_受注金額"
                '明細行合計金額の算出
                If mr(0, 180) Then
                    qd(1, bi_受注合計金額.派生値双方(ml(9)))
                End If
            End If
            Return 0
        ElseIf Qx = 8 Then                               '他の入力項目
            If p1 >= 2 Then
                ' Same steps as the quantity branch: a price edit reaches only the amount and the
                ' total.
                DerivedOrigin = "BD_商品単価"
                If mx(0) Then
                    n6(9 + PxDe)
                End If
                '明細行合計金額の消去
                If mx(0) Then
                    n6(180)
                End If

                '個数・単価→金額 
                If mr(0, 9 + PxDe) Then
                    qd(1, bi_受注金額.派生値双方(Me, md(CType(nb(7 + PxDe), ItemSuper).cuVal), md(CType(nb(8 + PxDe), ItemSuper).cuVal), md(CType(nb(9 + PxDe), ItemSuper).cuVal), mh(CType(nb(5 + PxDe), ItemSuper).cuVal, nb(5 + PxDe)), mh(CType(nb(5 + PxDe), ItemSuper).exVal, nb(5 + PxDe))))
                End If
                DerivedFrom = "Bd_受注金額"
                '明細行合計金額の算出
                If mr(0, 180) Then
                    qd(1, bi_受注合計金額.派生値双方(ml(9)))
                End If

            End If
            Return 0

        ElseIf Qx = 9 Then                               'その他の繰り返し項目
            If p1 >= 2 Then
                ' An amount typed directly changes only the trailer total.
                DerivedOrigin = "BD_受注金額"
                If mx(0) Then
                    n6(180)
                End If

                '明細行合計金額の算出
                If mr(0, 180) Then
                    qd(1, bi_受注合計金額.派生値双方(ml(9)))
                End If
            End If
            Return 0
        Else                                        'その他の繰り返し項目
            ' Returns 0 for items 2, 5, 7, 8 and 9 whatever happens above; every other item gets
            ' the base result.
            Return MyBase.iu(p1)

        End If

    End Function

#End Region

#Region "初期設定I"
    ''' <summary>
    ''' Supplies starting values: the order code always, and the order date and row number only when
    ''' mz() holds; the row number comes from De2 rather than from a handler's current value.
    ''' </summary>
    Protected Overrides Sub ik(ByVal p1 As Integer, ByVal p3 As Short)

        If Qx = 0 Then
            n4(0, na(bi_受注コード.初期値(Me, mh(CType(nb(0), ItemSuper).cuVal, nb(0)), nb(0))), p3)

        ElseIf Qx = 1 Then
            If mz() Then
                m9(1, na(bi_受注日付.初期値双方(Me, mh(CType(nb(1), ItemSuper).cuVal, nb(1)), nb(1))), p3)
            End If
        ElseIf Qx = 4 Then
            If mz() Then
                m9(4 + PxDe, bi_明細番号.初期値双方(De2), p3)
            End If
        End If
    End Sub

#End Region

#Region "印刷処理I"
    Protected Overrides Function PrintDriver() As Boolean

        Return MyBase.PrintDriver()
    End Function

#End Region
#Region "初期化処理"
    ''' <summary>
    ''' Runs the open hooks of the same three code items that je closes, then returns the base
    ''' result.
    ''' </summary>
    Protected Overrides Function jf() As Boolean

        WorkBool = bi_受注コード.開設現地後(Me, nb(0))
        WorkBool = bi_発注元コード.開設現地後(Me)
        WorkBool = bi_商品コード.開設現地後(Me)
        Return MyBase.jf()
    End Function
#End Region
#Region "検証と初期化"
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Overrides Function VerifyAndInitialize(ByVal pm_stream As System.IO.MemoryStream) As String
        Dim ws_Command() As String
        Dim wb_reader As System.IO.BinaryReader
        Dim wi_size As Integer
        Dim wi_iFH As Integer
        Dim wi_iFB As Integer
        Dim wi_iHD As Integer
        Dim wi_iBD As Integer
        Dim wi_iI As Integer
        Dim wi_iJ As Integer
        Dim wi_iK As Integer
        Dim s As String
        Dim ex As Exception

        ' The flag is set before the work starts, so a second call returns an empty string even if
        ' the first one failed or returned a message.
        If Initialized Then Return String.Empty
        Initialized = True
        Try

            Me.DebugConfig = True                                   '   コンソール表示の可否
            Me.PxDe = 0                                         'DEの基位置
            Me.PxEDe = 0
            MainForm = String.Empty                                 '   メインフォーム
            MyTitle = "受注計上"                                         '   アプリケーション名称
            MyTool = "MANDALA.net 2010 V10"                             '   コーディングツール名称
            aeBase = New Ae_MsgL0(Me)
            RunOptionOptimizeLevel = 3                              '   実行時最適化ON
            n5(25, 8, 0, 0, 1, 0, 25, 0, 0, 0)           '   総体オプション
            ' 179 appears twice and 181 follows it, consistent with the trailer positions 179 and
            ' 180 used in the ii_ fields.
            nj(4, 6, 0, 2, 4, 179, 179, 181)
            kz(1811964961, 1448387453, 2071420, 2944)       '   帳票入出力オプション
            RunOptionSpecSubID = ""                                 '   SPECサブID指定の条件
            za = "--LLCLC--L-CL--CCCCCL----------------CCC-C"
            zb = "-CL--L--CCM--L---------C-M-M-----CC-C-LM"
            zn = "KkK--K-KKK"
            zo = "S"
            zc = "RR-R"
            zf = "MM-i"
            zp = "Ii--i"
            zg = "--D--D-dddD"
            zl = "--D--D-dddD"
            MainFormFile = "FR_受注業務.VB"                               '   メインフォーム
            DelayForTest = 200                                      '   処理ステップ毎停止時間
            n2(aeBase.COLOR_BrightON, aeBase.COLOR_Incomplete, aeBase.COLOR_CheckError, aeBase.COLOR_RelCheck, aeBase.COLOR_Checked, aeBase.COLOR_Indicator, aeBase.COLOR_NormalBack, aeBase.COLOR_PromptStatus, aeBase.COLOR_ErrorStatus)

            wb_reader = New System.IO.BinaryReader(pm_stream)
            ' Both checks must pass: the stamp read first from the stream, and the value returned
            ' by n1. If either fails, the message is returned before any handler object is
            ' created.
            If Not (DeSerializeString(wb_reader).Equals("2009年10月07日11時27分16秒89") AndAlso (n1().Equals("V10.60.25") OrElse n1().Equals("V6.60.25"))) Then     'AE CENTRALのレベルチェック
                Return "バージョンレベルの不一致が検出されました。プログラムの再合成と ""リビルド"" を実施してください。"
            End If
            n9("受注業務")                         '   明細DE行の構成定義
            ' Each entry starts with a prefix that picks its area: Hd/Hv for header, Bd/Bv for the
            ' detail row, and Tl/Tv for the trailer.
            ws_Command = New String() {"Hd_受注コード 2301 code 6 - A L Y 0D- - - 1 N 6 C N",
                                 "Hd_受注日付 3203 date 10 - A L Y W-U ggee-MM-dd - 1 N 10 C N",
                                 "Hd_発注元コード 3003 code 6 - A L N ADL - - 1 N 6 C N",
                                 "Hd_発注元名称 1001 name 24 - M L N NH- - - 1 N 24 C N",
                                 "Bd_明細番号 1001 intg 3 - M R N 0D- ##0 - 1 N 3 C N",
                                 "Bd_商品コード 3003 code 8 - A L N ADU - - 1 N 8 C N",
                                 "Bd_商品名称 1001 name 20 - M L N NH- - - 1 N 20 C N",
                                 "Bd_受注個数 2002 numb 5 4 A R N 0D- #,##0 - 1 N 4 C N",
                                 "Bd_商品単価 2002 numb 8 6 M R N CD- \\###,##0 - 1 N 6 C N",
                                 "Bd_受注金額 3003 numb 14 10 A R N CD- \\#,###,###,##0 - 1 N 10 C N",
                                 "Bv_手入力 0000 code 1 - A L N AD- - - 1 N 1 V N",
                                 "Tl_注釈 2002 memo 0 50 M L N VH- - - 1 N 50 C N",
                                 "Tl_受注合計金額 1001 numb 16 12 M R N CD- \\###,###,###,##0 - 1 N 12 C N"}
            wi_iJ = 0
            wi_iFH = 1
            wi_iHD = 0
            wi_iBD = 0
            wi_iI = 0
            Do While wi_iJ < ws_Command.Length
                ' The trailing space and the ToUpper on the first three characters make the prefix
                ' match case-insensitive; for example, "Bv_手入力" becomes "BV_" and, as the seventh
                ' body entry, lands at 6 + 4 = 10.
                s = ws_Command(wi_iJ).Trim & " "
                wi_iJ += 1
                Select Case Strings.Left(s, 3).ToUpper
                    Case "HD_", "HV_"
                        n3(wi_iHD, s, wi_iHD)
                        wi_iHD += 1
                    Case "BD_", "BV_"
                        n3(wi_iBD + 4, s, wi_iBD + 4)
                        wi_iBD += 1
                    ' On the first trailer entry the inner loop runs for wi_iFH from 1 to 24 and
                    ' maps each detail position 4–10 to wi_iFB + 7 × wi_iFH. For example, 4 + 7 =
                    ' 11 and 10 + 168 = 178, giving 24 extra rows, and the loop is skipped for
                    ' later trailer entries.
                    Case "TL_", "TV_"
                        Do While wi_iFH <= 24
                            For wi_iFB = 4 To 10
                                wi_iK = wi_iFB + 7 * wi_iFH
                                nc(wi_iFB, wi_iK)
                            Next
                            wi_iFH += 1
                        Loop
                        ' Trailer items go to 179 and 180, with 11 and 12 as their third argument.
                        n3(wi_iI + 179, s, wi_iI + 11)
                        wi_iI += 1
                End Select
            Loop
            a8("Jutyu2LclCommon")                 '共通情報の初期設定
            If parentFB Is Nothing Then '帳票プログラムの基本モジュールとして利用される場合
                ' A new Jutyu2LclCommon is set up only when there is no parentFB.
                n8(New Jutyu2LclCommon(Nothing))
            End If
            ' The serialized data is prefixed by its length; exactly that many bytes are read and
            ' passed to k5 before the handlers below are created.
            wi_size = Me.DeSerializeInteger(wb_reader)           '直列化された現地情報の読込
            k5(New System.IO.MemoryStream(wb_reader.ReadBytes(wi_size)))
            bi_受注業務 = New 受注業務
            ' The same object serves as the form hook and as bi_受注業務, so the hook and the
            ' forwarding overrides share state.
            MyFormHook = bi_受注業務
            bi_受注コード = New 受注コード
            bi_受注金額 = New 受注金額
            bi_受注個数 = New 受注個数
            bi_受注合計金額 = New 受注合計金額
            bi_受注日付 = New 受注日付
            bi_商品コード = New 商品コード
            bi_商品単価 = New 商品単価
            bi_商品名称 = New 商品名称
            bi_発注元コード = New 発注元コード
            bi_発注元名称 = New 発注元名称
            bi_明細番号 = New 明細番号
            initializeCentralSideCtl(True)           '基本モジュールの処理を実行
            Return CentralHookException
        Catch ex
            ni(ex)
        Finally
            ' Runs on every path, including the early version-mismatch return, so baseFB always
            ' ends up with the saved form base.
            baseFB.CurrentFormBaseId = SavedFormBaseId  '基本モジュール保存
            baseFB.CurrentFormBase = SavedFormBase  '基本モジュール保存
        End Try
        Return Nothing
    End Function
#End Region

    '   共通起動処理（実行開始時、前進操作で開設するごとに実行）
    Protected Overrides Function z1() As Boolean

        ' Runs each time the form is opened, according to the comment above, and its result comes
        ' entirely from bi_受注業務.
        Return bi_受注業務.実行開始処理現地後(Me)

    End Function

    Protected Overrides Sub k6()
        aeBase.AE_Beep()
    End Sub

    Protected Overrides Function k2(ByVal pm_LogCode As Integer, ByVal pm_ex As System.Exception, ByVal ps_LogMsg As String) As Integer
        Return aeBase.AE_Log(Me, pm_LogCode, pm_ex, ps_LogMsg)
    End Function

    Protected Overrides Sub k3(ByVal ps_DebugMessage As String)
        aeBase.AE_Debug(Me, ps_DebugMessage)
    End Sub

    ''' <summary>
    ''' k4 and k5 are a pair: both cast getCommon() to Jutyu2LclCommon, so any other common object
    ''' makes CType throw InvalidCastException.
    ''' </summary>
    Protected Overrides Function k4() As System.IO.MemoryStream
        Return CType(getCommon(), Jutyu2LclCommon).Serialize(Me)
    End Function

    Protected Overrides Sub k5(ByVal pm_ObjStream As System.IO.MemoryStream)
        CType(getCommon(), Jutyu2LclCommon).DeSerialize(pm_ObjStream, Me)
    End Sub
End Class
