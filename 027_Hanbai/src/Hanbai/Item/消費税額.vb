Option Strict On
Option Explicit On

Namespace Hanbai.Item
''' <summary>
''' Consumption tax for one sales line. Rounding is left to CalcTax.Calc, which gets the digit and
''' method divisions.
''' </summary>
Public Class 消費税額
#Region "支手アクセス機能"
    ''' <summary>
    ''' 支手アクセス機能です。
    ''' </summary>
    ''' <param name="売上金額">売上金額です。</param>
    ''' <param name="税期間区分">消費税計算を行う期間を表す区分です。
    ''' 明細単位なら1, 伝票単位なら2, 請求単位なら3となります。</param>
    ''' <param name="税端数桁区分">端数の処理を行う桁を表す区分です。
    ''' 整数にするなら 1, 十の位まで有効としておくなら 2, 百の位まで有効としておくなら 3 となります。</param>
    ''' <param name="税端数処理区分">端数の処理方法を表す区分です。
    ''' 四捨五入なら1, 切り上げなら2, 切り捨てなら3となります。</param>
    ''' <param name="税率">消費税の税率です。</param>
    ''' <returns>正常時は消費税額を返します。異常時は null を返します。</returns>
    ''' <remarks>売上金額に対する消費税額を求めます。</remarks>
    Public Function DerivedLC(
            売上金額 As LansaTix.WorkFrame.WrpDecimal,
            税期間区分 As LansaTix.WorkFrame.WrpInteger,
            税端数桁区分 As LansaTix.WorkFrame.WrpInteger,
            税端数処理区分 As LansaTix.WorkFrame.WrpInteger,
            税率 As LansaTix.WorkFrame.WrpDecimal) As LansaTix.WorkFrame.WrpDecimal

        ' Any missing division leaves the tax unset. For 2 (per slip) and 3 (per billing), no line
        ' tax is produced here.
        If 税期間区分 Is Nothing OrElse 税端数桁区分 Is Nothing OrElse 税端数処理区分 Is Nothing Then Return Nothing

        ' 明細単位の場合にのみ計算を行う
        If 税期間区分.intValue() <> 1 Then Return Nothing

        ' 売上金額 and 税率 are passed on without a null check at this level.
        Return UriageEntry.CalcTax.Calc(売上金額, 税端数桁区分.intValue(), 税端数処理区分.intValue(), 税率)
    End Function
#End Region


End Class
End Namespace
