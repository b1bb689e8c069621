' 売上金額 supplies the amount item's help text and recomputes the amount from quantity and price. For
' products whose code starts with ZZ, it reverses the sign of the amount into the quantity.
Imports LansaTix.WorkFrame

Public Class 売上金額
	Inherits SyveTec.InteractiveItem

	Public Function Open(ByVal FB As LansaTix.WorkFrame.FormBase) As Boolean
		Me.HelpSentence = New String() {"売上金額を入力して下さい。", _
			"売上数量と売上単価が入力されていれば、その積が売上金額になります。"}
		Return True
	End Function

	'*****************************************************************************
	'*
	'*	Name	:	DerivedLC
	'*
	'*****************************************************************************
	Public Function DerivedLC(ByVal 売上数量 As WrpDecimal, ByVal 売上単価 As WrpDecimal, ByVal 売上金額 As WrpDecimal) As WrpDecimal
		' If quantity or price is missing, as after Uriage_数量入力可否区分_Derived clears them, the typed
		' amount stays; otherwise quantity 3 at price 150 gives 450.
		If 売上数量 Is Nothing OrElse 売上単価 Is Nothing Then
			Return 売上金額
		End If

		Return New WrpDecimal(売上数量.DecimalV * 売上単価.DecimalV)
	End Function


	'ZZ始まりの商品コードで金額を入力した場合
	'数量を金額の符号を逆にして設定する
	Public Function CheckLC(ByVal FB As LansaTix.WorkFrame.FormBase, ByVal 売上金額 As WrpDecimal, ByVal 商品コード As String) As Integer
		If 商品コード.StartsWith("ZZ") AndAlso Not 売上金額 Is Nothing AndAlso 売上金額.DecimalV > Decimal.Zero Then
			FB.setValue(UriageFormBase.ii_売上数量, New WrpDecimal(-売上金額.DecimalV))
		End If

		Return 0
	End Function

End Class
