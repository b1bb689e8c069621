' Derives the order total by passing the summed line amounts through unchanged.
Imports LansaTix.WorkFrame

Friend Class 受注合計金額

  Friend Function 派生値双方(ByVal 計_受注金額 As WrpDecimal) As WrpDecimal

    Return 計_受注金額
  End Function

End Class
