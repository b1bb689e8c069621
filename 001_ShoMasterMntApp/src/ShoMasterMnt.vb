' Customizes the product-code key field of a product master maintenance screen. One error code
' gets its own format message, and the help text differs between append and select modes. The
' selection list yields an eight-character value, while prompt and help pass straight to the base
' key item.
Imports LansaTix.WorkFrame

Partial Class ShoMasterMntLclCommon
	Inherits CommonBase

	'****************************************************************************
	'*　初期設定  　　　　　　　　　　　                                        *
	'****************************************************************************
	Friend Sub New(ByVal pm_fB As FormBase)
		MyBase.New(pm_fB)
	End Sub

End Class

Partial Public Class ShoMasterMnt
	Inherits Hanbai.HanbaiDataInputApp


End Class

Partial Public Class ShoMasterMnt_商品コード
	Inherits SyveTec.MainKeyItem

	''' <summary>
	''' Error number that Response maps to the message requiring two letters followed by six digits.
	''' </summary>
	Public Const SHOCODE_FORMAT_ERROR As Integer = 30020

	Public Function ShoMasterMnt_商品コード_Response(ByVal FB As FormBase, ByVal Cd_Error As Integer) As Boolean
		Select Case Cd_Error
			Case SHOCODE_FORMAT_ERROR
				DisplayMessage(FB, "商品コードは英字 2桁 + 数字 6桁で構成して下さい。")
			Case Else
				' Other error codes go to the base class, whose result is returned unchanged.
				Return MyBase.Response(FB, Cd_Error)
		End Select
		' Only the format-error case reaches here, and it reports True after showing its message.
		Return True
	End Function

	Public Function ShoMasterMnt_商品コード_Open(ByVal FB As FormBase) As Boolean
		' The append-mode help warns that entering a code that already exists is an error.
		AppendingHelpMessage = New String() { _
			"商品コードを入力して下さい。", _
			"現在追加モードです。", _
			"新しい商品コードを入力して下さい。既に存在するデータと重複するコードを入力するとエラーになります。", _
			"コードは英字 2 桁 + 数字 6 桁の組み合わせにしてください。（例： MM000001 ）"}
		SelectingHelpMessage = New String() { _
			"商品コードを入力して下さい。", _
			"現在選択モードです。", _
			"商品コードを入力すると、該当するコードのデータを表示し、内容を編集することができるようになります。"}
		Return True
	End Function

	Public Function ShoMasterMnt_商品コード_Prompt(ByVal FB As FormBase) As String
		Return MyBase.Prompt(FB)
	End Function

	Public Function ShoMasterMnt_商品コード_Help(ByVal FB As FormBase) As Boolean
		Return MyBase.Help(FB)
	End Function

	Public Function ShoMasterMnt_商品コード_Slist(ByVal FB As FormBase, ByVal CT_商品コード As System.Windows.Forms.Control) As String

		Dim myObj As SyveTec.AbstractSListBox2 = MyBase.SlistObject(FB, CT_商品コード)
		' Eight matches the code length of two letters plus six digits, as in MM000001.
		Return myObj.GetSelectedAsString(8)

	End Function
	''' <summary>
	''' 商品コード専用 Sliｓｔ Box メソッド 
	''' </summary>
	Protected Overrides Function GetSlistWindow(ByVal FB As FormBase) As SyveTec.AbstractSListBox2
		Return New Hanbai.商品コードSlist(FB)
	End Function
End Class
