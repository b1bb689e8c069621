' Derives a line amount as quantity times unit price, or keeps the entered amount when the
' quantity is blank and the product is unchanged. The check gives 400 for an empty or zero amount
' and 402 from 10^10 up.
Imports LansaTix.WorkFrame

Friend Class 受注金額

  Friend Function 派生値双方(ByVal fB As FormBase, ByVal 受注個数 As WrpDecimal _
          , ByVal 商品単価 As WrpDecimal, ByVal 受注金額 As WrpDecimal _
          , ByVal 商品コード As String, ByVal 前_商品コード As String) As WrpDecimal

    If 商品コード = String.Empty Then
      Return Nothing
    ElseIf 前_商品コード = 商品コード OrElse 受注個数 IsNot Nothing Then
    Else
      Return Nothing
    End If

    If 商品単価 Is Nothing Then
      Return Nothing
    End If

    If 受注個数 Is Nothing Then
      Return 受注金額
    End If

    ' For example, a quantity of 3 and a price of 150 give 450.
    Return New WrpDecimal(受注個数.DecimalV * 商品単価.DecimalV)
  End Function

  Friend Function 入力チェック(ByVal 受注金額 As WrpDecimal) As Integer
    If 受注金額 Is Nothing Then
      Return 400
    ElseIf 受注金額.DecimalV = 0 Then
      Return 400
    ElseIf CDbl(受注金額.DecimalV) >= 10000000000.0 Then
      Return 402
    End If

    Return 0
  End Function

End Class
