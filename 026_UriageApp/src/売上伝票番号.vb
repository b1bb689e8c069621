' 売上伝票番号 validates the slip number typed on the form, and when the number is left blank in mode 1
' it issues a new one from a counter table. Check returns 0 or one of the code constants, which
' Uriage.ErrorMsg turns into messages. On success in mode 2, Check also leaves the slip header and
' its detail rows fetched for Uriage.TransferFromDB.
Imports SyveTec
Imports Hanbai
Imports LansaTix.WorkFrame

Public Class 売上伝票番号
	Inherits SyveTec.MainKeyItem
	Public Const DENNUMBER_ALREADY_EXISTS As Integer = 2010
	Public Const DENNUMBER_NOT_FOUND As Integer = 2020
	Public Const WRONG_DENNUMBER As Integer = 2030
	Public Const FAILED_TO_GEN_DENNUMBER As Integer = 2040

	'  売上伝票番号
	Public Interface Common
		ReadOnly Property 売上伝票() As 売上伝票
		ReadOnly Property 売上明細() As 売上明細
		ReadOnly Property Connection() As RDBConnection
	End Interface

	''' <summary>
	''' Mode 1 expects a new number: a blank number is generated and written to the form, and a
	''' number that already exists is rejected. Mode 2 expects an existing slip and rejects blank or
	''' unknown numbers.
	''' </summary>
	Public Function Check(ByVal 売上伝票番号 As WrpInteger, _
		ByVal FB As LansaTix.WorkFrame.FormBase) As Integer
		Dim Common As 売上伝票番号.Common = FB.getCommon
		Dim result As Boolean
		If 売上伝票番号 Is Nothing Then
			Select Case FB.Mode
				Case 1
					Try
						Dim Conn As RDBConnection = Common.Connection
						売上伝票番号 = GetNextDenNumber(Conn)
						If 売上伝票番号 Is Nothing Then
							Return FAILED_TO_GEN_DENNUMBER
						End If
						FB.setValue(UriageFormBase.ii_売上伝票番号, 売上伝票番号)

					Catch e As Exception
						Console.WriteLine(e)
						Return FAILED_TO_GEN_DENNUMBER
					End Try
				Case 2
					Return WRONG_DENNUMBER
			End Select
		End If
		result = Common.売上伝票.FetchQuick(売上伝票番号)
		If result Then
			Select Case FB.Mode
				Case 1
					Return DENNUMBER_ALREADY_EXISTS
				Case 2
					result = Common.売上明細.FetchQuick(売上伝票番号)
			End Select
		Else
			Select Case FB.Mode
				Case 2
					Return DENNUMBER_NOT_FOUND
			End Select
		End If
		Return 0
	End Function

	Public Function Open(ByVal FB As LansaTix.WorkFrame.FormBase) As Boolean
		Me.AppendingHelpMessage = New String() {"伝票番号を入力して下さい。", "現在追加モードです。", _
			"空欄のまま確定すると、新しい伝票番号が自動採番されます。"}
		Me.SelectingHelpMessage = New String() {"伝票番号を入力して下さい。", "現在選択モードです。", _
			"伝票番号を入力すると、該当する伝票を表示し、内容を編集することができるようになります。"}
		Return True
	End Function

	Public Function Slist(ByVal FB As LansaTix.WorkFrame.FormBase, ByVal CT_売上伝票番号 As System.Windows.Forms.Control) As WrpInteger
		Return CType(MyBase.SlistObject(FB, CT_売上伝票番号), 売上伝票番号Slist).GetSelectedValue
	End Function

	Protected Overrides Function GetSlistWindow(ByVal FB As LansaTix.WorkFrame.FormBase) As AbstractSListBox2
		Return New 売上伝票番号Slist(FB)
	End Function

	Private Function GetNextDenNumber(ByVal Conn As RDBConnection) As WrpInteger
		Dim NextDenNumber As WrpInteger
		Dim MyRS As RDBRowSet = Conn.ExecuteQuery("SELECT 次番号 FROM 自動採番マスタ WHERE 採番コード=1")
		If Not MyRS.FetchNext Then
			MyRS.Close()
			Return Nothing
		End If
		NextDenNumber = MyRS.GetInteger(0)
		If NextDenNumber Is Nothing Then
			MyRS.Close()
			Return Nothing
		End If
		Dim MyNextDenNumber As Integer = NextDenNumber.intValue
		MyRS.Close()

		Dim result As Integer = 0
		Dim trybtc As Integer = 0
		Dim TempNextDenNumber As Integer = MyNextDenNumber
		' The update succeeds only while 次番号 still holds the value read, so a concurrent claim
		' makes it touch 0 rows; the value is then re-read and the next one tried, up to 100
		' attempts. For example, reading 500 stores and returns 501, and if another session has
		' already stored 501, the retry reads 501 and claims 502.
		Do
			TempNextDenNumber = MyNextDenNumber + 1
			Dim my_strSQL As String = "UPDATE 自動採番マスタ SET 次番号=" & TempNextDenNumber.ToString _
				& " WHERE 採番コード=1 AND 次番号=" & MyNextDenNumber.ToString
			result = Conn.ExecuteUpdate(my_strSQL)
			trybtc = trybtc + 1
			If result = 0 Then
				MyRS = Conn.ExecuteQuery("SELECT 次番号 FROM 自動採番マスタ WHERE 採番コード=1")
				If MyRS.FetchNext Then NextDenNumber = MyRS.GetInteger(0) Else NextDenNumber = Nothing
				MyRS.Close()
				If NextDenNumber Is Nothing Then Return Nothing
				MyNextDenNumber = NextDenNumber.intValue
			End If
		Loop While result = 0 And trybtc < 100
		If result = 0 Then Return Nothing
		Return New WrpInteger(TempNextDenNumber)

	End Function

End Class
