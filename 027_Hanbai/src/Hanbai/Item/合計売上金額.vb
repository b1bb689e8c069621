' Passes the summed 売上金額 through unchanged as the total, including Nothing.
Imports LansaTix.WorkFrame
Namespace Hanbai.Item
Public Class 合計売上金額

    Public Function DerivedLC(ByVal Su_売上金額 As WrpDecimal) As WrpDecimal
        Return Su_売上金額
    End Function

End Class
End Namespace
