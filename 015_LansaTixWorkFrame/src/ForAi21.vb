''' <summary>
''' Every function here returns 0 without reading its arguments or touching the shared fields,
''' and ReleaseClamp does nothing.
''' </summary>
Friend Class ForAi21
#Region "Member Variables"
	''' <summary>
	''' Shared fields exist once per process and are seen by every caller; nothing here locks
	''' them.
	''' </summary>
	Friend Shared Create_Bright_Result As Int16 = 0

	Friend Shared Create_Bright_Rectangle_X As String = String.Empty
	Friend Shared Create_Bright_Rectangle_Y As String = String.Empty

	Friend Shared Create_Bright_Step As Short = 0

	Friend Shared ParentWindowName As String = String.Empty

	''' <summary>
	''' マウス移動量
	''' </summary>
	Friend Shared ParentHandle As Integer
	''' <summary>
	''' ボール(変位)移動量
	''' </summary>
	Friend Shared ParentWidth As Integer
	''' <summary>
	''' パン移動量
	''' </summary>
	Friend Shared ParentHeight As Integer
	''' <summary>
	''' チルト移動量
	''' </summary>
	Friend Shared ParentLeft As Integer
	''' <summary>
	''' スピン移動量
	''' </summary>
	Friend Shared ParentTop As Integer

	''' <summary>
	''' マウスドラックチェック
	''' </summary>
	Friend Shared CodeTable As Boolean = False

#End Region
#Region "Member Functions"
	''' <summary>
	''' クランプ名指定
	''' </summary>
	''' <param name="message">メッセージ</param>
	''' <param name="clampName">クランプ名</param>
	Friend Shared Function CreateBrightscreen(ByVal message As String, ByVal clampName As String) As Short
		' Always returns 0, whatever the message or clamp name.
		Dim result As Short = 0

		Return result
	End Function
	''' <summary>
	''' クランプ解放
	''' </summary>
	''' <param name="message">メッセージ</param>
	''' <param name="clampName">クランプ名</param>
	Friend Shared Sub CheckResult(ByVal message As Short, ByVal clampName As String)
	End Sub
	''' <summary>
	''' ズームレンズ個別解像度取得
	''' </summary>
	Friend Shared Function GetParentWindowHandle() As Integer
		' Always returns 0.
		Dim resolution As Integer = 0

		Return resolution
	End Function
	''' <summary>
	''' 機器状態取得(ST)
	''' </summary>
	''' <param name="message">メッセージ</param>
	''' <param name="statusData">状態取得データ</param>
	''' <param name="statusFlag">状態フラグ</param>
	Friend Shared Function Decrypt(ByVal message As String, ByVal statusData As Integer, ByVal statusFlag As Boolean) As Short
		' Always returns 0; statusData and statusFlag are passed ByVal, so no status can flow
		' back to the caller through them.
		Dim result As Short = 0

		Return result
	End Function
	''' <summary>
	'''  機器制御(ST)
	''' </summary>
	''' <param name="message">メッセージ</param>
	''' <param name="control">制御実行項目</param>
	''' <param name="flag">制御実行項目</param>
	''' <param name="keyInput">キイ入力項目</param>
	''' <param name="scanner">スキャンナー項目</param>
	''' <param name="deskRotation">机回動項目</param>
	Friend Shared Function 珞(ByVal message As String, ByVal control As Integer, ByVal flag As Integer, _
		ByVal keyInput As Integer, ByVal scanner As Integer, ByVal deskRotation As Integer) As Short
		' Always returns 0; no device is reached and no shared field is changed.
		Dim result As Short = 0

		Return result
	End Function
	''' <summary>
	'''  機器制御(ST)
	''' </summary>
	''' <param name="message">メッセージ</param>
	''' <param name="control">制御実行項目</param>
	''' <param name="flag">制御実行項目</param>
	''' <param name="keyInput">キイ入力項目</param>
	''' <param name="scanner">スキャンナー項目</param>
	''' <param name="deskRotation">机回動項目</param>
	Friend Shared Function GetWindowRectangle(ByVal message As String, ByVal control As Integer, ByVal flag As Integer, _
		ByVal keyInput As Integer, ByVal scanner As Integer, ByVal deskRotation As Integer) As Short
		' Takes the same arguments as ControlDevice and likewise always returns 0.
		Dim result As Short = 0

		Return result
	End Function
#End Region
End Class
