' Derives the total consumption tax from 税期間区分. Nothing or 3 yields Nothing, and 1 takes the
' summed per-line tax. Any other value recomputes the tax from 合計売上金額 and 税率 through
' UriageEntry.CalcTax.Calc, but only when both rounding settings are present.
Imports LansaTix.WorkFrame
Namespace Hanbai.Item
Public Class 合計消費税額

    Public Function DerivedLC(ByVal 合計売上金額 As WrpDecimal, _
                              ByVal Su_消費税額 As WrpDecimal, _
                              ByVal 税期間区分 As WrpInteger, _
                              ByVal 税端数桁区分 As WrpInteger, _
                              ByVal 税端数処理区分 As WrpInteger, _
                              ByVal 税率 As WrpDecimal) As WrpDecimal
        If 税期間区分 Is Nothing Then Return Nothing
        If 税期間区分.intValue = 1 Then Return Su_消費税額
        If 税期間区分.intValue = 3 Then Return Nothing
        If 税端数桁区分 Is Nothing OrElse 税端数処理区分 Is Nothing Then Return Nothing
        Return UriageEntry.CalcTax.Calc(合計売上金額, 税端数桁区分.intValue, 税端数処理区分.intValue, 税率)
    End Function

End Class
End Namespace
