''' <summary>
''' 売上単価 supplies the price item's help text and derives a row's unit price: a price already entered
''' is kept, and otherwise the product's 単価A, 単価B or 単価C is chosen by customer rank A, B or C.
''' </summary>
Public Class 売上単価
	Inherits SyveTec.InteractiveItem

	Public Function Open(ByVal FB As LansaTix.WorkFrame.FormBase) As Boolean
		Me.HelpSentence = New String() {"売上単価を入力して下さい。", _
			"空欄のときは、得意先のランクに応じた商品マスタの単価が表示されます。"}
		Return True
	End Function

	Public Interface Common
		ReadOnly Property 商品マスタ() As Hanbai.商品マスタ
	End Interface

	Public Function Derived(ByVal FB As LansaTix.WorkFrame.FormBase, _
			ByVal 売上単価 As LansaTix.WorkFrame.WrpDecimal, _
			ByVal 商品コード As String, ByVal ランク As String) As LansaTix.WorkFrame.WrpDecimal
		If Not 売上単価 Is Nothing Then
			Return 売上単価
		End If
		Dim Common As Common = FB.getCommon
		' An unknown product, or any rank other than A, B or C, yields no price.
		If Not Common.商品マスタ.FetchQuick(商品コード) Then
			Return Nothing
		End If
		If ランク.Equals("A") Then
			Return Common.商品マスタ.Data.Get単価A
		ElseIf ランク.Equals("B") Then
			Return Common.商品マスタ.Data.Get単価B
		ElseIf ランク.Equals("C") Then
			Return Common.商品マスタ.Data.Get単価C
		End If
		Return Nothing
	End Function
End Class
