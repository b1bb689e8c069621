''' <summary>
''' Runs a 売上伝票 (sales slip) entry form whose fields sit in one indexed table: header items 0 to 16,
''' body rows of 11 columns starting at 17, and totals from 237. VerifyAndInitialize must run first.
''' It checks the stream's stamp, registers every field from its items list, and creates bi_uriage
''' and the per-field bi_ helpers that all later hooks call. For the current field Qx, iu resets the
''' fields that depend on it and derives them again in order: in the header, customer code, then tax
''' settings, then due date and tax total; in the body, product code, then price, amount, rate and
''' tax, then totals. ie and ic rerun the full body and header chains. il dispatches field checks,
''' ik supplies initial values, and the record hooks pass reads and writes to bi_uriage.
''' </summary>
Public Class UriageFormBase

    Inherits LansaTix.WorkFrame.FormBase
    ''' <summary>
    ''' aeBase is created in VerifyAndInitialize before the form colours are read from it, and it
    ''' then serves the beep hook k6 and the logging hook k2.
    ''' </summary>
    Friend aeBase As Hanbai.HanbaiMsgLib
    ''' <summary>
    ''' bi_uriage receives every record operation and every chain step that combines several fields
    ''' (due date, line tax, totals, quantity-entry flag); it stays Nothing until
    ''' VerifyAndInitialize reaches its assignment.
    ''' </summary>
    Private bi_uriage As Uriage
    Private bi_ランク As Hanbai.Item.ランク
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
    Private bi_締日 As Hanbai.Item.締日
    Private bi_行番号 As Hanbai.Item.行番号
    ''' <summary>
    ''' Set to True at the start of the first VerifyAndInitialize call, before any work, so every
    ''' later call returns String.Empty at once, even when the first call failed or returned the
    ''' version message.
    ''' </summary>
    Private Initialized As Boolean


    '
    ' Worker variables
    '
    ' Heading
    Friend Shared ReadOnly ii_売上伝票番号 As New LansaTix.WorkFrame.IntegerHdTl(0)
    ''' <summary>
    ''' Header indexes run 0 to 16 in the same order as items(0) to items(16) in
    ''' VerifyAndInitialize; the nb(n) indexes in the header chains use these numbers, e.g. 得意先コード
    ''' is 4 and 締日 is 16.
    ''' </summary>
    Friend Shared ReadOnly ii_伝票区分 As New LansaTix.WorkFrame.IntegerHdTl(1)
    Friend Shared ReadOnly ii_伝票区分名称 As New LansaTix.WorkFrame.StringHdTl(2)
    Friend Shared ReadOnly ii_伝票日付 As New LansaTix.WorkFrame.StringHdTl(3)
    Friend Shared ReadOnly ii_得意先コード As New LansaTix.WorkFrame.StringHdTl(4)
    Friend Shared ReadOnly ii_得意先名称 As New LansaTix.WorkFrame.StringHdTl(5)
    Friend Shared ReadOnly ii_支払予定日 As New LansaTix.WorkFrame.StringHdTl(6)
    Friend Shared ReadOnly ii_税期間区分名称 As New LansaTix.WorkFrame.StringHdTl(7)
    Friend Shared ReadOnly ii_税端数桁区分名称 As New LansaTix.WorkFrame.StringHdTl(8)
    Friend Shared ReadOnly ii_税端数処理区分名称 As New LansaTix.WorkFrame.StringHdTl(9)
    Friend Shared ReadOnly ii_ランク As New LansaTix.WorkFrame.StringHdTl(10)
    Friend Shared ReadOnly ii_支払日 As New LansaTix.WorkFrame.IntegerHdTl(11)
    Friend Shared ReadOnly ii_税期間区分 As New LansaTix.WorkFrame.IntegerHdTl(12)
    Friend Shared ReadOnly ii_支払月区分 As New LansaTix.WorkFrame.IntegerHdTl(13)
    Friend Shared ReadOnly ii_税端数桁区分 As New LansaTix.WorkFrame.IntegerHdTl(14)
    Friend Shared ReadOnly ii_税端数処理区分 As New LansaTix.WorkFrame.IntegerHdTl(15)
    Friend Shared ReadOnly ii_締日 As New LansaTix.WorkFrame.IntegerHdTl(16)
    ' Body
    Friend Shared ReadOnly ii_行番号 As New LansaTix.WorkFrame.IntegerBdEd(17, 11)
    ''' <summary>
    ''' Body columns 17 to 27 describe one row and each is built with 11, the row width; the chains
    ''' reach them as PxDe plus the column, so with PxDe at 0 商品コード is nb(18) and 税率 is nb(27).
    ''' </summary>
    Friend Shared ReadOnly ii_商品コード As New LansaTix.WorkFrame.StringBdEd(18, 11)
    Friend Shared ReadOnly ii_商品名称 As New LansaTix.WorkFrame.StringBdEd(19, 11)
    Friend Shared ReadOnly ii_売上数量 As New LansaTix.WorkFrame.DecimalBdEd(20, 11)
    Friend Shared ReadOnly ii_単位 As New LansaTix.WorkFrame.StringBdEd(21, 11)
    Friend Shared ReadOnly ii_売上単価 As New LansaTix.WorkFrame.DecimalBdEd(22, 11)
    Friend Shared ReadOnly ii_売上金額 As New LansaTix.WorkFrame.DecimalBdEd(23, 11)
    Friend Shared ReadOnly ii_消費税額 As New LansaTix.WorkFrame.DecimalBdEd(24, 11)
    Friend Shared ReadOnly ii_数量入力可否区分 As New LansaTix.WorkFrame.IntegerBdEd(25, 11)
    Friend Shared ReadOnly ii_税率コード As New LansaTix.WorkFrame.IntegerBdEd(26, 11)
    Friend Shared ReadOnly ii_税率 As New LansaTix.WorkFrame.DecimalBdEd(27, 11)
    ' Total               
    Friend Shared ReadOnly ii_合計売上金額 As New LansaTix.WorkFrame.DecimalHdTl(237)
    ''' <summary>
    ''' Totals start at 237 because 20 body rows of 11 columns fill 17 to 236 (17 + 20 × 11 = 237);
    ''' 合計売上金額, 合計消費税額 and 摘要 take 237, 238 and 239 in the order of items(28) to items(30).
    ''' </summary>
    Friend Shared ReadOnly ii_合計消費税額 As New LansaTix.WorkFrame.DecimalHdTl(238)
    Friend Shared ReadOnly ii_摘要 As New LansaTix.WorkFrame.StringHdTl(239)
    '
    ' End of Worker variables
    '
    Protected Overrides Function ie() As Integer

        Dim ReadStatus As Integer
        ' The base step runs first and its status is the result; nothing in the body chain below
        ' changes what is returned.
        ReadStatus = MyBase.ie()
        ' An origin set by a header edit in iu, such as HD_得意先コード, survives, while a body origin
        ' such as BD_商品コード, which does not start with H, is cleared before the body chain reruns;
        ' StartsWith here is case sensitive.
        If Not DerivedOrigin.StartsWith("H") Then DerivedOrigin = String.Empty

        ' Px is captured before m7 and written back after it, so the caller sees the same Px
        ' whatever the chain's calls do to it.
        Dim orgPx As Integer = Me.Px
        m7()
        Px = orgPx
        Return ReadStatus
    End Function
    ''' <summary>
    ''' Reruns the whole body chain for the row at PxDe in dependency order: the product code at
    ''' offset 18 feeds unit, name, unit price (with the header rank at nb(10)), quantity-entry flag
    ''' and tax-rate code; then amount, rate, the sales total, the line tax and the tax total. Each
    ''' step is preceded by an mr(0, index) test for the field it fills.
    ''' </summary>
    Protected Overrides Sub m7()

        ' Derived fields - Begin
        ' BD_商品コード 
        If mr(0, Me.PxDe + 21) Then
            qd(1, na(Me.bi_単位.Derived(Me, mh(Me.nb(Me.PxDe + 18).cuVal, Me.nb(Me.PxDe + 18)))))
        End If
        If mr(0, Me.PxDe + 19) Then
            qd(1, na(Me.bi_商品名称.Derived(Me, mh(Me.nb(Me.PxDe + 18).cuVal, Me.nb(Me.PxDe + 18)))))
        End If
        If mr(0, Me.PxDe + 22) Then
            ' The unit-price step also passes the price already at offset 22, so the helper sees
            ' the existing value alongside product code and rank.
            qd(1, Me.bi_売上単価.Derived(Me, md(Me.nb(Me.PxDe + 22).cuVal), mh(Me.nb(Me.PxDe + 18).cuVal, Me.nb(Me.PxDe + 18)), mh(Me.nb(10).cuVal, Me.nb(10))))
        End If
        If mr(0, Me.PxDe + 25) Then
            ' Only this step wraps its result with ny against the target field, and it passes De2
            ' along with the product code.
            qd(1, Me.ny(Me.bi_uriage.Uriage_数量入力可否区分_Derived(Me, mh(Me.nb(Me.PxDe + 18).cuVal, Me.nb(Me.PxDe + 18)), Me.De2), Me.nb(Me.PxDe + 25)))
        End If
        If mr(0, Me.PxDe + 26) Then
            qd(1, Me.bi_税率コード.Derived(Me, mh(Me.nb(Me.PxDe + 18).cuVal, Me.nb(Me.PxDe + 18))))
        End If
        ' DerivedFrom is set before each later step to the Bd/Bv or Hv name it depends on; here
        ' the amount step is labelled as coming from Bd_売上単価.
        DerivedFrom = "Bd_売上単価"
        If mr(0, Me.PxDe + 23) Then
            ' The amount reads quantity (20), the price just refreshed (22) and the current amount
            ' (23), so it must follow the price step.
            qd(1, Me.bi_売上金額.DerivedLC(md(Me.nb(Me.PxDe + 20).cuVal), md(Me.nb(Me.PxDe + 22).cuVal), md(Me.nb(Me.PxDe + 23).cuVal)))
        End If
        DerivedFrom = "Bv_税率コード"
        ' The rate at offset 27 must be derived again before the line tax below, which reads it;
        ' the reverse order would use the previous product's rate.
        If mr(0, Me.PxDe + 27) Then
            qd(1, Me.bi_税率.Derived(Me, Mg(Me.nb(Me.PxDe + 26).cuVal)))
        End If
        DerivedFrom = "Bd_売上金額"
        ' The sales total is built from ml(23), 23 being the 売上金額 column, so it comes after the
        ' row amount has been refreshed.
        If mr(0, 237) Then
            qd(1, Me.bi_uriage.合計売上金額_DerivedLC(Me.ml(23)))
        End If
        DerivedFrom = "Bv_税率"
        If mr(0, Me.PxDe + 24) Then
            ' The line tax combines three header settings, 税期間区分 (12), 税端数桁区分 (14) and 税端数処理区分
            ' (15), with this row's rate and amount.
            qd(1, Me.bi_uriage.消費税額_DerivedLC(mf(Me.nb(12).cuVal), mf(Me.nb(14).cuVal), mf(Me.nb(15).cuVal), md(Me.nb(Me.PxDe + 27).cuVal), md(Me.nb(Me.PxDe + 23).cuVal)))
        End If
        DerivedFrom = "Bd_消費税額"
        If mr(0, 238) Then
            ' The tax total takes both column aggregates ml(23) and ml(24) plus the header
            ' settings and the current row's amount and rate, so it runs last.
            qd(1, Me.bi_uriage.合計消費税額_DerivedLC(mf(Me.nb(12).cuVal), md(Me.nb(Me.PxDe + 23).cuVal), mf(Me.nb(14).cuVal), mf(Me.nb(15).cuVal), md(Me.nb(Me.PxDe + 27).cuVal), Me.ml(23), Me.ml(24)))
        End If
        ' Derived fields - End
    End Sub
    ''' <summary>
    ''' Same save-and-restore pattern as ie, but it marks the source as a
    ''' recalculation and runs the header chain.
    ''' </summary>
    Protected Overrides Function ic() As Integer

        Dim ReadStatus As Integer
        ReadStatus = MyBase.ic()
        ' DerivedFrom is set to "(Recalc)" only after the base step returns, and the first header
        ' steps of m5 run under that label until m5 replaces it.
        DerivedFrom = "(Recalc)"
        If Not DerivedOrigin.StartsWith("H") Then DerivedOrigin = String.Empty

        Dim orgPx As Integer = Me.Px
        m5()
        Px = orgPx
        Return ReadStatus
    End Function
    ''' <summary>
    ''' Header counterpart of m7. The customer code, item 4, feeds the payment day,
    ''' rank, name, payment month, closing day and the three tax settings. Only after those are set
    ''' can the due date, the tax names and the total tax be derived.
    ''' </summary>
    Protected Overrides Sub m5()

        ' Derived fields - Begin
        If mr(0, 2) Then
            ' The slip-type name at 2 depends only on the slip type at 1.
            qd(1, na(Me.bi_伝票区分名称.DerivedLC(mf(Me.nb(1).cuVal))))
        End If
        If mr(0, 11) Then
            ' Items 11, 10, 5, 13, 16, 12, 15 and 14 are each derived from the customer code at 4,
            ' and all of them must be refreshed before the due date and tax steps below read them.
            qd(1, Me.bi_支払日.Derived(Me, mh(Me.nb(4).cuVal, Me.nb(4))))
        End If
        If mr(0, 10) Then
            qd(1, na(Me.bi_ランク.Derived(Me, mh(Me.nb(4).cuVal, Me.nb(4)))))
        End If
        If mr(0, 5) Then
            qd(1, na(Me.bi_得意先名称.Derived(Me, mh(Me.nb(4).cuVal, Me.nb(4)))))
        End If
        If mr(0, 13) Then
            qd(1, Me.bi_支払月区分.Derived(Me, mh(Me.nb(4).cuVal, Me.nb(4))))
        End If
        If mr(0, 16) Then
            qd(1, Me.bi_締日.Derived(Me, mh(Me.nb(4).cuVal, Me.nb(4))))
        End If
        If mr(0, 12) Then
            qd(1, Me.bi_税期間区分.Derived(Me, mh(Me.nb(4).cuVal, Me.nb(4))))
        End If
        If mr(0, 15) Then
            qd(1, Me.bi_税端数処理区分.Derived(Me, mh(Me.nb(4).cuVal, Me.nb(4))))
        End If
        If mr(0, 14) Then
            qd(1, Me.bi_税端数桁区分.Derived(Me, mh(Me.nb(4).cuVal, Me.nb(4))))
        End If
        DerivedFrom = "Hv_締日"
        If mr(0, 6) Then
            ' The due date at 6 reads the slip date (3) with 締日 (16), 支払月区分 (13) and 支払日 (11), all
            ' refreshed above, so a changed customer's terms reach it.
            qd(1, na(Me.bi_uriage.支払予定日_DerivedLC(mh(Me.nb(3).cuVal, Me.nb(3)), mf(Me.nb(16).cuVal), mf(Me.nb(13).cuVal), mf(Me.nb(11).cuVal))))
        End If
        DerivedFrom = "Hv_税期間区分"
        If mr(0, 7) Then
            qd(1, na(Me.bi_税期間区分名称.DerivedLC(mf(Me.nb(12).cuVal))))
        End If
        DerivedFrom = "Hv_税端数桁区分"
        If mr(0, 238) Then
            ' The tax total is computed again here because its header inputs 12, 14 and 15 may
            ' just have changed; it uses the amount and rate of the row at PxDe and the column
            ' aggregates ml(23) and ml(24).
            qd(1, Me.bi_uriage.合計消費税額_DerivedLC(mf(Me.nb(12).cuVal), md(Me.nb(Me.PxDe + 23).cuVal), mf(Me.nb(14).cuVal), mf(Me.nb(15).cuVal), md(Me.nb(Me.PxDe + 27).cuVal), Me.ml(23), Me.ml(24)))
        End If
        DerivedFrom = "Hv_税端数処理区分"
        If mr(0, 9) Then
            qd(1, na(Me.bi_税端数処理区分名称.DerivedLC(mf(Me.nb(15).cuVal))))
        End If
        ' The label is set again because the 税端数処理区分 step replaced it; the names at 9 and 8 each
        ' read a single setting.
        DerivedFrom = "Hv_税端数桁区分"
        If mr(0, 8) Then
            qd(1, na(Me.bi_税端数桁区分名称.DerivedLC(mf(Me.nb(14).cuVal))))
        End If
        ' Derived fields - End
    End Sub
    ''' <summary>
    ''' Each data hook hands the action to bi_uriage and returns its result unchanged.
    ''' </summary>
    Protected Overrides Function gf() As Integer

        Return Me.bi_uriage.Append(Me)
    End Function
    ''' <summary>
    ''' h4 and h5 return the Boolean from bi_uriage's close and open calls rather than an integer
    ''' status; h5 passes the form and h4 does not.
    ''' </summary>
    Protected Overrides Function h4() As Boolean

        Return Me.bi_uriage.CloseBLcl()
    End Function
    ''' <summary>
    ''' The object argument is forwarded untouched together with the form, and whatever Central
    ''' returns goes back to the caller.
    ''' </summary>
    Protected Overrides Function h2(ByVal p9 As Object) As Object

        Return Me.bi_uriage.Central(Me, p9)
    End Function
    Protected Overrides Function gh() As Integer

        Return Me.bi_uriage.Current(Me)
    End Function
    Protected Overrides Function gi() As Integer

        Return Me.bi_uriage.Delete(Me)
    End Function
    Protected Overrides Function gl() As Integer

        Return Me.bi_uriage.First(Me)
    End Function
    Protected Overrides Function gr() As Integer

        Return Me.bi_uriage.Last(Me)
    End Function
    Protected Overrides Function gs() As Integer

        Return Me.bi_uriage.NextFh(Me)
    End Function
    Protected Overrides Function h5() As Boolean

        Return Me.bi_uriage.OpenALcl(Me)
    End Function
    Protected Overrides Function gt() As Integer

        Return Me.bi_uriage.Prev(Me)
    End Function
    Protected Overrides Function gy() As Integer

        Return Me.bi_uriage.Update(Me)
    End Function
    Protected Overrides Function il() As Integer

        Dim ReadStatus As Integer
        ' Qx selects the field being checked, using the item indexes declared above; only 0, 1, 3,
        ' 4, 10, 18 and 23 have their own check. The value sy goes through Mg for 0 and 1, through
        ' md for 23, and through mh with the field's entry for the rest; the amount check also
        ' receives the row's product code.
        If Qx = 0 Then
            ' Hd_売上伝票番号 (売上伝票番号)
            ReadStatus = Me.bi_売上伝票番号.Check(Mg(Me.sy), Me)
        ElseIf Qx = 1 Then
            ' Hd_伝票区分 (伝票区分)
            ReadStatus = Me.bi_伝票区分.CheckLC(Mg(Me.sy))
        ElseIf Qx = 3 Then
            ' Hd_伝票日付 (伝票日付)
            ReadStatus = Me.bi_伝票日付.CheckLC(mh(Me.sy, Me.nb(3)))
        ElseIf Qx = 4 Then
            ' Hd_得意先コード (得意先コード)
            ReadStatus = Me.bi_得意先コード.Check(Me, mh(Me.sy, Me.nb(4)))
        ElseIf Qx = 10 Then
            ' Hd_ランク (ランク)
            ReadStatus = Me.bi_ランク.CheckLC(mh(Me.sy, Me.nb(10)))
        ElseIf Qx = 18 Then
            ' Bd_商品コード (商品コード)
            ReadStatus = Me.bi_商品コード.Check(Me, mh(Me.sy, Me.nb(Me.PxDe + 18)))
        ElseIf Qx = 23 Then
            ' Bd_売上金額 (売上金額)
            ReadStatus = Me.bi_売上金額.CheckLC(Me, md(Me.sy), mh(Me.nb(Me.PxDe + 18).cuVal, Me.nb(Me.PxDe + 18)))
        Else
            ' Every other index, including the body quantity at 20 and the price at 22, uses the
            ' base check.
            ReadStatus = MyBase.il()
        End If
        Return ReadStatus
    End Function
    Protected Overrides Function iu(ByVal p1 As Integer) As Integer

        ' iu handles 1, 3, 4, 18, 20, 22, 23 and 24. For each, when p1 is 2 or more, it records
        ' the origin, passes every downstream field to n6 and then reruns only the part of the
        ' chain below the edited field. These eight cases return 0 whatever p1 is, and other
        ' fields return the base result.
        If Qx = 1 Then
            ' Hd_伝票区分 (伝票区分)
            If p1 >= 2 Then
                ' The slip type has a single dependant, its name at 2.
                DerivedOrigin = "HD_伝票区分"
                n6(Me.nb(2))
                If mr(0, 2) Then
                    qd(1, na(Me.bi_伝票区分名称.DerivedLC(mf(Me.nb(1).cuVal))))
                End If
            End If
            Return 0
        ElseIf Qx = 3 Then
            ' Hd_伝票日付 (伝票日付)
            If p1 >= 2 Then
                ' A new slip date affects only the due date at 6; the customer terms it also reads
                ' are not derived again here.
                DerivedOrigin = "HD_伝票日付"
                n6(Me.nb(6))
                If mr(0, 6) Then
                    qd(1, na(Me.bi_uriage.支払予定日_DerivedLC(mh(Me.nb(3).cuVal, Me.nb(3)), mf(Me.nb(16).cuVal), mf(Me.nb(13).cuVal), mf(Me.nb(11).cuVal))))
                End If
            End If
            Return 0
        ElseIf Qx = 4 Then
            ' Hd_得意先コード (得意先コード)
            If p1 >= 2 Then
                DerivedOrigin = "HD_得意先コード"
                ' The 13 fields passed to n6 here are rank, name, payment day, payment month, tax
                ' period, rounding method, rounding digit, closing day, due date, the three tax
                ' names and the tax total at 238, exactly the fields the steps below derive again.
                n6(Me.nb(10))
                n6(Me.nb(5))
                n6(Me.nb(11))
                n6(Me.nb(13))
                n6(Me.nb(12))
                n6(Me.nb(15))
                n6(Me.nb(14))
                n6(Me.nb(16))
                n6(Me.nb(6))
                n6(Me.nb(7))
                n6(Me.nb(238))
                n6(Me.nb(9))
                n6(Me.nb(8))
                ' Customer-level settings come first and the due date, tax names and tax total
                ' after them, the same dependency order as m5, though the first eight are listed
                ' in a different sequence.
                If mr(0, 10) Then
                    qd(1, na(Me.bi_ランク.Derived(Me, mh(Me.nb(4).cuVal, Me.nb(4)))))
                End If
                If mr(0, 5) Then
                    qd(1, na(Me.bi_得意先名称.Derived(Me, mh(Me.nb(4).cuVal, Me.nb(4)))))
                End If
                If mr(0, 11) Then
                    qd(1, Me.bi_支払日.Derived(Me, mh(Me.nb(4).cuVal, Me.nb(4))))
                End If
                If mr(0, 13) Then
                    qd(1, Me.bi_支払月区分.Derived(Me, mh(Me.nb(4).cuVal, Me.nb(4))))
                End If
                If mr(0, 12) Then
                    qd(1, Me.bi_税期間区分.Derived(Me, mh(Me.nb(4).cuVal, Me.nb(4))))
                End If
                If mr(0, 15) Then
                    qd(1, Me.bi_税端数処理区分.Derived(Me, mh(Me.nb(4).cuVal, Me.nb(4))))
                End If
                If mr(0, 14) Then
                    qd(1, Me.bi_税端数桁区分.Derived(Me, mh(Me.nb(4).cuVal, Me.nb(4))))
                End If
                If mr(0, 16) Then
                    qd(1, Me.bi_締日.Derived(Me, mh(Me.nb(4).cuVal, Me.nb(4))))
                End If
                DerivedFrom = "Hv_締日"
                If mr(0, 6) Then
                    qd(1, na(Me.bi_uriage.支払予定日_DerivedLC(mh(Me.nb(3).cuVal, Me.nb(3)), mf(Me.nb(16).cuVal), mf(Me.nb(13).cuVal), mf(Me.nb(11).cuVal))))
                End If
                DerivedFrom = "Hv_税期間区分"
                If mr(0, 7) Then
                    qd(1, na(Me.bi_税期間区分名称.DerivedLC(mf(Me.nb(12).cuVal))))
                End If
                DerivedFrom = "Hv_税端数桁区分"
                If mr(0, 238) Then
                    qd(1, Me.bi_uriage.合計消費税額_DerivedLC(mf(Me.nb(12).cuVal), md(Me.nb(Me.PxDe + 23).cuVal), mf(Me.nb(14).cuVal), mf(Me.nb(15).cuVal), md(Me.nb(Me.PxDe + 27).cuVal), Me.ml(23), Me.ml(24)))
                End If
                DerivedFrom = "Hv_税端数処理区分"
                If mr(0, 9) Then
                    qd(1, na(Me.bi_税端数処理区分名称.DerivedLC(mf(Me.nb(15).cuVal))))
                End If
                DerivedFrom = "Hv_税端数桁区分"
                If mr(0, 8) Then
                    qd(1, na(Me.bi_税端数桁区分名称.DerivedLC(mf(Me.nb(14).cuVal))))
                End If
            End If
            Return 0
        ElseIf Qx = 18 Then
            ' Bd_商品コード (商品コード)
            If p1 >= 2 Then
                ' A product change passes ten fields to n6: every body column of the row except
                ' line number (17), product code (18) and quantity (20), plus both totals at 237
                ' and 238; the steps that follow mirror m7.
                DerivedOrigin = "BD_商品コード"
                n6(Me.nb(Me.PxDe + 21))
                n6(Me.nb(Me.PxDe + 19))
                n6(Me.nb(Me.PxDe + 22))
                n6(Me.nb(Me.PxDe + 25))
                n6(Me.nb(Me.PxDe + 26))
                n6(Me.nb(Me.PxDe + 23))
                n6(Me.nb(Me.PxDe + 27))
                n6(Me.nb(237))
                n6(Me.nb(Me.PxDe + 24))
                n6(Me.nb(238))
                If mr(0, Me.PxDe + 21) Then
                    qd(1, na(Me.bi_単位.Derived(Me, mh(Me.nb(Me.PxDe + 18).cuVal, Me.nb(Me.PxDe + 18)))))
                End If
                If mr(0, Me.PxDe + 19) Then
                    qd(1, na(Me.bi_商品名称.Derived(Me, mh(Me.nb(Me.PxDe + 18).cuVal, Me.nb(Me.PxDe + 18)))))
                End If
                If mr(0, Me.PxDe + 22) Then
                    qd(1, Me.bi_売上単価.Derived(Me, md(Me.nb(Me.PxDe + 22).cuVal), mh(Me.nb(Me.PxDe + 18).cuVal, Me.nb(Me.PxDe + 18)), mh(Me.nb(10).cuVal, Me.nb(10))))
                End If
                If mr(0, Me.PxDe + 25) Then
                    qd(1, Me.ny(Me.bi_uriage.Uriage_数量入力可否区分_Derived(Me, mh(Me.nb(Me.PxDe + 18).cuVal, Me.nb(Me.PxDe + 18)), Me.De2), Me.nb(Me.PxDe + 25)))
                End If
                If mr(0, Me.PxDe + 26) Then
                    qd(1, Me.bi_税率コード.Derived(Me, mh(Me.nb(Me.PxDe + 18).cuVal, Me.nb(Me.PxDe + 18))))
                End If
                DerivedFrom = "Bd_売上単価"
                If mr(0, Me.PxDe + 23) Then
                    qd(1, Me.bi_売上金額.DerivedLC(md(Me.nb(Me.PxDe + 20).cuVal), md(Me.nb(Me.PxDe + 22).cuVal), md(Me.nb(Me.PxDe + 23).cuVal)))
                End If
                DerivedFrom = "Bv_税率コード"
                ' The rate reads the tax-rate code refreshed a few steps earlier, and the line tax
                ' further down reads this rate.
                If mr(0, Me.PxDe + 27) Then
                    qd(1, Me.bi_税率.Derived(Me, Mg(Me.nb(Me.PxDe + 26).cuVal)))
                End If
                DerivedFrom = "Bd_売上金額"
                If mr(0, 237) Then
                    qd(1, Me.bi_uriage.合計売上金額_DerivedLC(Me.ml(23)))
                End If
                DerivedFrom = "Bv_税率"
                If mr(0, Me.PxDe + 24) Then
                    qd(1, Me.bi_uriage.消費税額_DerivedLC(mf(Me.nb(12).cuVal), mf(Me.nb(14).cuVal), mf(Me.nb(15).cuVal), md(Me.nb(Me.PxDe + 27).cuVal), md(Me.nb(Me.PxDe + 23).cuVal)))
                End If
                DerivedFrom = "Bd_消費税額"
                If mr(0, 238) Then
                    qd(1, Me.bi_uriage.合計消費税額_DerivedLC(mf(Me.nb(12).cuVal), md(Me.nb(Me.PxDe + 23).cuVal), mf(Me.nb(14).cuVal), mf(Me.nb(15).cuVal), md(Me.nb(Me.PxDe + 27).cuVal), Me.ml(23), Me.ml(24)))
                End If
            End If
            Return 0
        ElseIf Qx = 20 Then
            ' Bd_売上数量 (売上数量)
            If p1 >= 2 Then
                ' Quantity and unit price (case 22) share the same four dependants: row amount,
                ' row tax and both totals. The line tax runs before the sales total, and both read
                ' the amount just refreshed.
                DerivedOrigin = "BD_売上数量"
                n6(Me.nb(Me.PxDe + 23))
                n6(Me.nb(Me.PxDe + 24))
                n6(Me.nb(237))
                n6(Me.nb(238))
                If mr(0, Me.PxDe + 23) Then
                    qd(1, Me.bi_売上金額.DerivedLC(md(Me.nb(Me.PxDe + 20).cuVal), md(Me.nb(Me.PxDe + 22).cuVal), md(Me.nb(Me.PxDe + 23).cuVal)))
                End If
                DerivedFrom = "Bd_売上金額"
                If mr(0, Me.PxDe + 24) Then
                    qd(1, Me.bi_uriage.消費税額_DerivedLC(mf(Me.nb(12).cuVal), mf(Me.nb(14).cuVal), mf(Me.nb(15).cuVal), md(Me.nb(Me.PxDe + 27).cuVal), md(Me.nb(Me.PxDe + 23).cuVal)))
                End If
                If mr(0, 237) Then
                    qd(1, Me.bi_uriage.合計売上金額_DerivedLC(Me.ml(23)))
                End If
                DerivedFrom = "Bd_消費税額"
                If mr(0, 238) Then
                    qd(1, Me.bi_uriage.合計消費税額_DerivedLC(mf(Me.nb(12).cuVal), md(Me.nb(Me.PxDe + 23).cuVal), mf(Me.nb(14).cuVal), mf(Me.nb(15).cuVal), md(Me.nb(Me.PxDe + 27).cuVal), Me.ml(23), Me.ml(24)))
                End If
            End If
            Return 0
        ElseIf Qx = 22 Then
            ' Bd_売上単価 (売上単価)
            If p1 >= 2 Then
                DerivedOrigin = "BD_売上単価"
                n6(Me.nb(Me.PxDe + 23))
                n6(Me.nb(Me.PxDe + 24))
                n6(Me.nb(237))
                n6(Me.nb(238))
                If mr(0, Me.PxDe + 23) Then
                    qd(1, Me.bi_売上金額.DerivedLC(md(Me.nb(Me.PxDe + 20).cuVal), md(Me.nb(Me.PxDe + 22).cuVal), md(Me.nb(Me.PxDe + 23).cuVal)))
                End If
                DerivedFrom = "Bd_売上金額"
                If mr(0, Me.PxDe + 24) Then
                    qd(1, Me.bi_uriage.消費税額_DerivedLC(mf(Me.nb(12).cuVal), mf(Me.nb(14).cuVal), mf(Me.nb(15).cuVal), md(Me.nb(Me.PxDe + 27).cuVal), md(Me.nb(Me.PxDe + 23).cuVal)))
                End If
                If mr(0, 237) Then
                    qd(1, Me.bi_uriage.合計売上金額_DerivedLC(Me.ml(23)))
                End If
                DerivedFrom = "Bd_消費税額"
                If mr(0, 238) Then
                    qd(1, Me.bi_uriage.合計消費税額_DerivedLC(mf(Me.nb(12).cuVal), md(Me.nb(Me.PxDe + 23).cuVal), mf(Me.nb(14).cuVal), mf(Me.nb(15).cuVal), md(Me.nb(Me.PxDe + 27).cuVal), Me.ml(23), Me.ml(24)))
                End If
            End If
            Return 0
        ElseIf Qx = 23 Then
            ' Bd_売上金額 (売上金額)
            If p1 >= 2 Then
                ' When the amount is entered directly, the amount step itself is skipped and only
                ' the line tax and the two totals follow from the entered value.
                DerivedOrigin = "BD_売上金額"
                n6(Me.nb(Me.PxDe + 24))
                n6(Me.nb(237))
                n6(Me.nb(238))
                If mr(0, Me.PxDe + 24) Then
                    qd(1, Me.bi_uriage.消費税額_DerivedLC(mf(Me.nb(12).cuVal), mf(Me.nb(14).cuVal), mf(Me.nb(15).cuVal), md(Me.nb(Me.PxDe + 27).cuVal), md(Me.nb(Me.PxDe + 23).cuVal)))
                End If
                If mr(0, 237) Then
                    qd(1, Me.bi_uriage.合計売上金額_DerivedLC(Me.ml(23)))
                End If
                DerivedFrom = "Bd_消費税額"
                If mr(0, 238) Then
                    qd(1, Me.bi_uriage.合計消費税額_DerivedLC(mf(Me.nb(12).cuVal), md(Me.nb(Me.PxDe + 23).cuVal), mf(Me.nb(14).cuVal), mf(Me.nb(15).cuVal), md(Me.nb(Me.PxDe + 27).cuVal), Me.ml(23), Me.ml(24)))
                End If
            End If
            Return 0
        ElseIf Qx = 24 Then
            ' Bd_消費税額 (消費税額)
            If p1 >= 2 Then
                ' Editing the line tax leaves only the tax total at 238 to refresh, and that step
                ' reads the new tax through ml(24).
                DerivedOrigin = "BD_消費税額"
                n6(Me.nb(238))
                If mr(0, 238) Then
                    qd(1, Me.bi_uriage.合計消費税額_DerivedLC(mf(Me.nb(12).cuVal), md(Me.nb(Me.PxDe + 23).cuVal), mf(Me.nb(14).cuVal), mf(Me.nb(15).cuVal), md(Me.nb(Me.PxDe + 27).cuVal), Me.ml(23), Me.ml(24)))
                End If
            End If
            Return 0
        Else
            Return MyBase.iu(p1)
        End If
    End Function
    Protected Overrides Sub j3()

        MyBase.j3()
    End Sub
    Protected Overrides Sub ik(ByVal p1 As Integer, ByVal p3 As Short)

        ' Initial values are supplied for three fields only: slip type 1, slip date 3 and line
        ' number 17. Each is written through m9 only when mz() returns True, with p3 passed
        ' through unchanged.
        If Qx = 1 Then
            ' Hd_伝票区分 (伝票区分)
            If mz() Then
                ' The slip-type helper receives the field's current value along with the form.
                m9(Me.nb(1), Me.bi_伝票区分.InitValLC(Mg(Me.nb(1).cuVal), Me), p3)
            End If
        ElseIf Qx = 3 Then
            ' Hd_伝票日付 (伝票日付)
            If mz() Then
                m9(Me.nb(3), na(Me.bi_伝票日付.InitValLC(Me)), p3)
            End If
        ElseIf Qx = 17 Then
            ' Bd_行番号 (行番号)
            If mz() Then
                ' The line number is computed from De2 and wrapped in WrpInteger before m9 stores
                ' it at PxDe + 17, the current row's first column.
                m9(Me.nb(Me.PxDe + 17), New LansaTix.WorkFrame.WrpInteger(Me.bi_行番号.InitValLC(Me.De2)), p3)
            End If
        End If
    End Sub
    Protected Overrides Sub j1()

        MyBase.j1()
    End Sub
    Protected Overrides Function ix() As String

        Return MyBase.ix()
    End Function
    ''' <summary>
    ''' Returns String.Empty when already initialized, the version message when the stamp or n1 does
    ''' not match, Nothing when an exception was passed to ni, and CentralHookException on success.
    ''' </summary>
    Public Overrides Function VerifyAndInitialize(ByVal pm_stream As IO.MemoryStream) As String

        ' The flag is raised before the Try, so a rejected or failed first call is not repeated;
        ' this early return also skips the Finally block below.
        If Initialized Then
            Return String.Empty
        Else
            Initialized = True
        End If
        Try

            '
            ' Init variables
            '
            MyBase.PxDe = 0
            ' With PxDe and PxEDe at zero, each PxDe + offset in the chains reaches the first body
            ' row's indexes 17 to 27 until they are changed.
            MyBase.PxEDe = 0
            '
            ' Init form status
            '
            Me.MainForm = String.Empty
            Me.MyTitle = "売上伝票入力"
            Me.MyTool = "MANDALA.net 2005 V8"
            ' aeBase must exist before n2 reads its COLOR_ values below; creating it later would
            ' raise a null reference there.
            aeBase = New Hanbai.HanbaiMsgLib(Me)
            MyBase.n5(20, 8, 0, 0, 1, 0, 20, 0, 0, 0)
            Me.nj(11, 8, 0, 3, 17, 237, 237, 240)
            MyBase.kz(1275092992, 374612861, 2071422, 2944)
            Me.RunOptionSpecSubID = String.Empty
            MyBase.za = "-LLLCLC--L-CL--CCCCCL----------------CCC-C"
            MyBase.zb = "L--LLL-LC--------------C-M-M----------LM"
            MyBase.zn = "Kk-kK-----kkkkkkk-K----k-kK"
            MyBase.zc = "RR-R"
            MyBase.zf = "ii-i"
            MyBase.zp = "-i-i-------------i"
            MyBase.zg = "-d-dD------dddddd-D-d-ddd-Dd"
            MyBase.zk = "----1-----1-1-11"
            MyBase.zl = "-d-dD------dddddd-D-d-ddd-Dd"
            Me.MainFormFile = "FR_URIAGE.DESIGNER.VB"
            Me.n2(aeBase.COLOR_BrightON, aeBase.COLOR_Incomplete, aeBase.COLOR_CheckError, aeBase.COLOR_RelCheck, aeBase.COLOR_Checked, aeBase.COLOR_Indicator, aeBase.COLOR_NormalBack, aeBase.COLOR_PromptStatus, aeBase.COLOR_ErrorStatus)
            Dim ws As New IO.BinaryReader(pm_stream)
            ' The stream's first string must equal the stamp written here, and MyBase.n1 must
            ' equal the expected string. Otherwise a message asking for the program to be
            ' regenerated and rebuilt is returned before any field is registered.
            If Not Me.DeSerializeString(ws).Equals("2006年03月06日20時47分35秒") OrElse Not MyBase.n1.Equals("V8.60.25") Then
                Return "バージョンレベルなどが異なるので､ プログラムの再合成とビルドが必要です。"
            End If
            Me.n9("Uriage")
            '
            Dim items(30) As String
            ' items(30) declares 31 elements because VB array bounds are inclusive, which is why
            ' max_comp is 31; the trailing comment numbers are 1-based positions.
            Dim max_comp As Integer = 31
            '
            items(0) = "Hd_売上伝票番号 3300 intg 8 - M R N 0D- - - 1 N 8 C N" '1
            items(1) = "Hd_伝票区分 3003 intg 2 - A R N 0D- - - 1 N 2 C N" '2
            items(2) = "Hd_伝票区分名称 1001 name 8 - M L N -D- - - 1 N 8 C N" '3
            items(3) = "Hd_伝票日付 3003 date 10 - A L Y 0D- yyyy-MM-dd - 1 N 10 C N" '4
            items(4) = "Hd_得意先コード 3003 code 8 - A L N ADU - - 1 N 8 C N" '5
            items(5) = "Hd_得意先名称 1001 name 32 - M L N -D- - - 1 N 32 C N" '6
            items(6) = "Hd_支払予定日 1001 date 10 - A L Y -D- yyyy-MM-dd - 1 N 10 C N" '7
            items(7) = "Hd_税期間区分名称 1001 name 8 - M L N -D- - - 1 N 8 C N" '8
            items(8) = "Hd_税端数桁区分名称 1001 name 10 - M L N -D- - - 1 N 10 C N" '9
            items(9) = "Hd_税端数処理区分名称 1001 name 8 - M L N -D- - - 1 N 8 C N" '10
            items(10) = "Hd_ランク 1001 code 1 - A L N -D- - - 1 N 1 C N" '11
            items(11) = "Hv_支払日 0000 intg 2 - A L N --- - - 1 N 2 V N" '12
            items(12) = "Hv_税期間区分 0000 intg 1 - A L N --- - - 1 N 1 V N" '13
            items(13) = "Hv_支払月区分 0000 intg 2 - A L N --- - - 1 N 2 V N" '14
            items(14) = "Hv_税端数桁区分 0000 intg 1 - A L N --- - - 1 N 1 V N" '15
            items(15) = "Hv_税端数処理区分 0000 intg 1 - A L N --- - - 1 N 1 V N" '16
            items(16) = "Hv_締日 0000 intg 2 - A L N --- - - 1 N 2 V N" '17
            items(17) = "Bd_行番号 0000 intg 2 - A R N --- - - 1 N 2 C N" '18
            items(18) = "Bd_商品コード 3003 code 8 - A L N ADU - - 1 N 8 C N" '19
            items(19) = "Bd_商品名称 0000 name 32 - M L N --- - - 1 N 32 C N" '20
            items(20) = "Bd_売上数量 2002 numb 8 - A R N 0D- ####,##0 - 1 N 8 C N" '21
            items(21) = "Bd_単位 0000 name 4 - M L N --- - - 1 N 4 C N" '22
            items(22) = "Bd_売上単価 2002 numb 10 - A R N CD- ###,##0.00 - 1 N 10 C N" '23
            items(23) = "Bd_売上金額 1001 numb 12 - A R N CD- ####,###,##0 - 1 N 12 C N" '24
            items(24) = "Bd_消費税額 0000 numb 12 - A R N --- ####,###,##0 - 1 N 12 C N" '25
            items(25) = "Bv_数量入力可否区分 0000 intg 1 - A L N --- - - 1 N 1 V N" '26
            items(26) = "Bv_税率コード 0000 intg 2 - A L N --- - - 1 N 2 V N" '27
            items(27) = "Bv_税率 0000 numb 3 - A L N --- - - 1 N 3 V N" '28
            items(28) = "Tl_合計売上金額 1001 numb 12 - A R N --- ####,###,##0 - 1 N 12 C N" '29
            items(29) = "Tl_合計消費税額 0000 numb 12 - A R N --- ####,###,##0 - 1 N 12 C N" '30
            items(30) = "Tl_摘要 2002 name 60 - M L N NH- - - 1 N 60 C N" '31
            Dim j As Integer = 0
            Dim row As Integer = 1
            Dim ihead As Integer = 0
            Dim ibody As Integer = 0
            Dim itotl As Integer = 0
            While j < max_comp
                ' Only the first three characters, upper-cased, choose the section, so Hd_ and HD_
                ' match alike; an entry with no known prefix is skipped without error.
                Dim p1 As String = items(j).Trim & " "
                j += 1
                Select Case Left(p1, 3).ToUpper
                    Case "HD_", "HV_"
                        ' Header and body entries are registered with index and position equal:
                        ' header items at 0 to 16, body items at 17 to 27.
                        Me.n3(ihead, p1, ihead)
                        ihead += 1
                    Case "BD_", "BV_"
                        Me.n3(ibody + 17, p1, ibody + 17)
                        ibody += 1
                    Case "TL_", "TV_"
                        ' This loop runs only when the first total entry arrives, because row is
                        ' then left at 20. For rows 1 to 19 and columns 17 to 27 it pairs each
                        ' column with i + 11 × row, e.g. column 18 in row 1 gives 29 and column 27
                        ' in row 19 gives 236, covering 28 to 236.
                        While row <= 19
                            For i As Integer = 17 To 27
                                Dim l As Integer = i + 11 * row
                                nc(i, l)
                            Next
                            row += 1
                        End While
                        ' Totals get index itotl + 237 but position itotl + 28, their place in
                        ' items, so 合計売上金額 is index 237 at position 28.
                        Me.n3(itotl + 237, p1, itotl + 28)
                        itotl += 1
                End Select
            End While
            '
            If MyBase.parentFB Is Nothing Then
                ' A UriageLclCommon is created only when parentFB is Nothing; with a parent form,
                ' none is supplied here.
                Me.n8(New UriageLclCommon(Nothing))
            End If
            ' The second value in the stream is read only after the version checks have passed,
            ' following the string read above.
            Dim wi As Integer = DeSerializeInteger(ws)
            ' Every data hook and every derived call goes through bi_uriage, so all of them
            ' depend on this assignment having been reached.
            bi_uriage = New Uriage
            ' The same Uriage instance that the explicit calls in this class use is also stored as
            ' myFormHook.
            Me.myFormHook = bi_uriage
            bi_ランク = New Hanbai.Item.ランク
            bi_伝票区分 = New Hanbai.Item.伝票区分
            bi_伝票区分名称 = New Hanbai.Item.伝票区分名称
            bi_伝票日付 = New Hanbai.Item.伝票日付
            bi_単位 = New Hanbai.Item.単位
            bi_商品コード = New Hanbai.Item.商品コード
            bi_商品名称 = New Hanbai.Item.商品名称
            bi_売上伝票番号 = New 売上伝票番号
            bi_売上単価 = New 売上単価
            bi_売上数量 = New 売上数量
            bi_売上金額 = New 売上金額
            bi_得意先コード = New Hanbai.Item.得意先コード
            bi_得意先名称 = New Hanbai.Item.得意先名称
            bi_摘要 = New Hanbai.Item.摘要

            bi_支払日 = New Hanbai.Item.支払日
            bi_支払月区分 = New Hanbai.Item.支払月区分
            bi_数量入力可否区分 = New Hanbai.Item.数量入力可否区分
            bi_税期間区分 = New Hanbai.Item.税期間区分
            bi_税期間区分名称 = New Hanbai.Item.税期間区分名称
            bi_税率 = New Hanbai.Item.税率
            bi_税率コード = New Hanbai.Item.税率コード
            bi_税端数処理区分 = New Hanbai.Item.税端数処理区分
            bi_税端数処理区分名称 = New Hanbai.Item.税端数処理区分名称
            bi_税端数桁区分 = New Hanbai.Item.税端数桁区分
            bi_税端数桁区分名称 = New Hanbai.Item.税端数桁区分名称
            bi_締日 = New Hanbai.Item.締日
            bi_行番号 = New Hanbai.Item.行番号
            ' initializeCentralSideCtl runs only after every bi_ helper exists.
            Me.initializeCentralSideCtl(True)
            Return CentralHookException
        Catch ex As Exception
            ' On any exception the error goes to ni and Nothing is returned, which a caller can
            ' tell apart from the String.Empty of a repeat call.
            Me.ni(ex)
            Return Nothing
        Finally
            ' The saved form-base id and instance are restored on every exit from the Try,
            ' including the version-message return and the exception path.
            baseFB.CurrentFormBaseId = SavedFormBaseId
            baseFB.CurrentFormBase = SavedFormBase
        End Try
    End Function
    Protected Overrides Function z1() As Boolean

        ' The program-begin step is handed to bi_uriage with the form, and its Boolean is the
        ' result.
        Return bi_uriage.BeginPrgALcl(Me)
    End Function
    Protected Overrides Sub k6()

        aeBase.AE_Beep()
    End Sub
    Protected Overrides Function k2(ByVal pm_LogCode As Integer, ByVal pm_ex As System.Exception, ByVal pm_LogMsg As String) As Integer

        ' Log requests are forwarded with the form to aeBase.AE_Log, and its integer becomes the
        ' hook's result.
        Return aeBase.AE_Log(Me, pm_LogCode, pm_ex, pm_LogMsg)
    End Function
    Protected Overrides Sub k3(ByVal pm_DebugMessage As String)

    End Sub
End Class
