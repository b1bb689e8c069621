' Supplies Japanese help and prompt texts for an item, each embedding the value that a subclass
' returns from Getランク. Help shows these lines on the frame's form, and Prompt shifts to them and
' returns the prompt.
Imports SyveTec
Namespace Global.Hanbai
Public MustInherit Class TankaItem

	Private HelpMessages As String() = Nothing
	Private PromptMessage As String = Nothing

	''' <summary>
	''' Help and Prompt pass the same cached array, so both windows show identical lines.
	''' </summary>
	Public Function Help(ByVal FB As LansaTix.WorkFrame.FormBase) As Boolean

		SyveTec.HelpWindow.ShowPage(CType(FB, LansaTix.WorkFrame.DriverSuper).myForm, GetHelpMessages)

		Return True

	End Function

	Public Function Prompt(ByVal FB As LansaTix.WorkFrame.FormBase) As String

		SyveTec.HelpWindow.ShiftPage(CType(FB, LansaTix.WorkFrame.DriverSuper).myForm, GetHelpMessages)

		Return GetPromptMessage()

	End Function

	Private Function GetHelpMessages() As String()

		' The text is built once per instance, so a later change in Getランク's value never reaches
		' these lines.
		If HelpMessages Is Nothing Then
			HelpMessages = New String() {
			   "ランク " + Getランク() + " 単価を入力して下さい。", _
			   "ランク " + Getランク() + " 得意先への売上単価を設定します。"}
		End If

		Return HelpMessages

	End Function

	Private Function GetPromptMessage() As String

		' This is cached apart from the help lines, so Getランク runs again on its own first use.
		If PromptMessage Is Nothing Then
			PromptMessage = "ランク " + Getランク() + " 単価を入力してください"
		End If

		Return PromptMessage

	End Function

	Protected MustOverride Function Getランク() As String


End Class
End Namespace
