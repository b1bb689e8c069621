' Validates an order quantity: blank passes, zero gives 400, and 10000 or more gives 401.
Imports LansaTix.WorkFrame

Friend Class 受注個数

  Friend Function 入力チェック(ByVal 受注個数 As WrpDecimal) As Integer

    If 受注個数 Is Nothing Then
      Return 0
    ElseIf 受注個数.DecimalV = 0 Then
      Return 400
    ElseIf 受注個数.DecimalV >= 10000 Then
      Return 401
    End If

    Return 0
  End Function

End Class
