' Partial class FormPlatform sets caret position and selection length on text and combo boxes, and
' maps item indices to controls through 闌 (property indices to control indices through 贄). It also
' derives the control-index layout of the head, body, extra body and tail areas and switches the
' form mode. It shows exception dialogs, prints a screen hard copy, and carries out pending
' logical focus moves. It decides where the caret lands when an item is entered. Several helpers
' share the mutable fields 嶐 (remembered caret column), 疔 (pending focus property index) and 濮
' (default selection length), so callers depend on their values being current.
Partial Public MustInherit Class FormPlatform
	Inherits DriverLocalOrOp



	Private 康 As Integer
	Private 弘 As Integer
	Private 拘 As Boolean

	Private 甲 As Boolean
	Friend bExtMenu As Boolean

	'==============================================================================
	'               アクション文的処理
	'==============================================================================
	Friend Sub SetCtSelectionLenist(ByVal ct As Control, ByVal number As Integer)
		' A negative length is rejected before any control is touched. A text box takes the value
		' directly. A combo box takes it only when 澁 accepts it, and the value is then also kept
		' in 康. Any other control type is silently ignored.
		If (number < 0) Then
			Throw New WorkFrameException("66310,SetCtSelectionLength")
		End If

		If TypeOf (ct) Is TextBoxBase Then
			DirectCast(ct, TextBoxBase).SelectionLength = number
		ElseIf TypeOf (ct) Is ComboBox Then
			Dim Cb As ComboBox = DirectCast(ct, ComboBox)
			If 澁(Cb) Then
				康 = number
				Cb.SelectionLength = number
			End If
		End If
	End Sub

	''' <summary>
	''' Item-index form of SetCtSelectionLenist: the control is looked up through 闌(ItmN) and passed
	''' on, so the same negative check and combo-box rule apply.
	''' </summary>
	Friend Sub SetCtSelectionLenisTx(ByVal ItmN As Integer, ByVal number As Integer)
		If (number < 0) Then
			Throw New WorkFrameException("89910,SetCtSelectionLengthTx")
		End If

		If TypeOf (闌(ItmN)) Is TextBoxBase Then
			SetCtSelectionLenist(DirectCast(闌(ItmN), TextBoxBase), number)
		ElseIf TypeOf (闌(ItmN)) Is ComboBox Then
			Dim Cb As ComboBox = DirectCast(闌(ItmN), ComboBox)
			If 澁(Cb) Then
				康 = number
				SetCtSelectionLenist(Cb, number)
			End If
		End If
	End Sub

	''' <summary>
	''' Sets the selection length, then scrolls the caret into view under the conditions checked in
	''' ScrollCondition.
	''' </summary>
	Friend Sub 幟(ByVal ct As Control, ByVal number As Integer)
		SetCtSelectionLenist(ct, number)
		ScrollCondition(ct)
	End Sub
	Friend Sub SetCtLnOnFcsTx(ByVal ItmN As Integer, ByVal number As Integer)
		SetCtSelectionLenisTx(ItmN, number)
		ScrollCondition(闌(ItmN))
	End Sub

	Friend Shared Sub SetCtSize(ByVal ct As Control, ByVal width As Integer, ByVal height As Integer)
		ct.Size = New Size(width, height)
	End Sub

	''' <summary>
	''' Same pattern as SetCtSelectionLenist but for SelectionStart. A combo box's accepted start is
	''' recorded in 弘.
	''' </summary>
	Friend Sub 幎(ByVal ct As Control, ByVal number As Integer)
		If (number < 0) Then
			Throw New WorkFrameException("90010,SetCtSelectionStart")
		End If

		If TypeOf (ct) Is TextBoxBase Then
			DirectCast(ct, TextBoxBase).SelectionStart = number
		ElseIf TypeOf (ct) Is ComboBox Then
			Dim Cb As ComboBox = DirectCast(ct, ComboBox)
			If 澁(Cb) Then
				弘 = number
				Cb.SelectionStart = number
			End If
		End If
	End Sub

	Friend Sub 幀(ByVal ItmN As Integer, ByVal number As Integer)
		If (number < 0) Then
			Throw New WorkFrameException("90010,SetCtSelectionStartTx")
		End If

		If TypeOf (闌(ItmN)) Is TextBoxBase Then
			幎(DirectCast(闌(ItmN), TextBoxBase), number)
		ElseIf TypeOf (闌(ItmN)) Is ComboBox Then
			Dim Cb As ComboBox = DirectCast(闌(ItmN), ComboBox)
			If 澁(Cb) Then
				弘 = number
				幎(Cb, number)
			End If
		End If
	End Sub

	''' <summary>
	''' Start is applied before length because setting SelectionStart on a text box can reset the
	''' selection length. Scrolling comes last so it sees the final caret.
	''' </summary>
	Friend Sub 幃(ByVal ct As Control, ByVal number As Integer, ByVal length As Integer)
		幎(ct, number)
		SetCtSelectionLenist(ct, length)
		ScrollCondition(ct)
	End Sub
	''' <summary>
	''' Item-index counterpart of 幃. 帷 performs the same scroll checks as ScrollCondition, on the
	''' control found through 闌.
	''' </summary>
	Friend Sub SetCtStLnOnFcsTx(ByVal ItmN As Integer, ByVal number As Integer, ByVal length As Integer)
		幀(ItmN, number)
		SetCtSelectionLenisTx(ItmN, length)
		帷(ItmN)
	End Sub

	''' <summary>
	''' Scrolls only when 孀 is set, the control is a text box, 向 holds and 坑 does not. Otherwise the
	''' visible portion of the text stays where it is.
	''' </summary>
	Private Sub ScrollCondition(ByVal ct As Control)
		If 孀 AndAlso TypeOf (ct) Is TextBoxBase Then
			Dim ctkTx As TextBoxBase = DirectCast(ct, TextBoxBase)
			If 向(ctkTx) Then
				If Not 坑(ctkTx) Then
					ctkTx.ScrollToCaret()
				End If
			End If
		End If
	End Sub
	Friend Sub 帷(ByVal ItmN As Integer)
		If 孀 AndAlso TypeOf (闌(ItmN)) Is TextBoxBase Then
			Dim ctkTx As TextBoxBase = DirectCast(闌(ItmN), TextBoxBase)
			If 向(ctkTx) Then
				If Not 坑(ctkTx) Then
					ctkTx.ScrollToCaret()
				End If
			End If
		End If
	End Sub

	Friend Shared Sub SetCtTabStop(ByVal ct As Control, ByVal flag As Boolean)
		ct.TabStop = flag
	End Sub
	Friend Sub 帛(ByVal ItmN As Integer, ByVal flag As Boolean)
		SetCtTabStop(闌(ItmN), flag)
	End Sub

	Friend Shared Sub SetFmText(ByVal fm As Form, ByVal text As String)
		fm.Text = text
	End Sub

	Friend Shared Sub SetFmWindowState(ByVal fm As Form, ByVal value As FormWindowState)
		fm.WindowState = value
	End Sub

	Friend Shared Sub 帚(ByVal tm As Timer, ByVal Interval As Integer)
		tm.Interval = Interval
	End Sub
	Friend Shared Sub 帋(ByVal tm As Timer)
		tm.Enabled = True
	End Sub

	'CheckBox 設定処理
	Friend Overrides Sub 贏(ByVal itmN As Integer, ByVal ItmStr As ItemBase)
		Dim ItmStr_ As String
		If ItmStr.TypeA = 75 Then	'CheckBox
			ItmStr_ = DOPL.禹(ItmStr.TpStr)
			If ItmStr_ Is Nothing OrElse ItmStr_.Length = 0 Then
			ElseIf DOPL.禮(ItmStr_).Length <> 0 Then
				廏(itmN, CheckState.Checked)
				Exit Sub
			End If
			廏(itmN, CheckState.Unchecked)
		Else						'TextBox等
			鑚(itmN, ItmStr.TpStr)
		End If
	End Sub

	'==============================================================================
	'               補助関数
	'==============================================================================
	Friend Sub 貪 _
				(ByVal ct As Control, ByVal str As String, ByVal direction As Integer)
		貪(ct, str, direction, 濮)
	End Sub

	''' <summary>
	''' Sets text, caret start and selection length in one step. 疇 is forced True for the duration
	''' and then restored to its saved value, so nested calls leave it as they found it. The shorter
	''' overload passes 濮 as the length.
	''' </summary>
	Friend Sub 貪 _
				(ByVal fcs As Control, ByVal str As String _
				, ByVal direction As Integer, ByVal dmod As Integer)
		Dim kani As Boolean = 疇
		疇 = True
		鑼(fcs, str)
		幎(fcs, direction)
		SetCtSelectionLenist(fcs, dmod)
		ScrollCondition(fcs)
		疇 = kani
	End Sub

	Private Shared Sub SetCtTop(ByVal ct As Control, ByVal top As Integer)
		ct.Top = top
	End Sub
	Private Sub SetCtTopTx(ByVal ItmN As Integer, ByVal top As Integer)
		SetCtTop(闌(ItmN), top)
	End Sub

	Friend Sub 巵(ByVal itmN As Integer, ByVal flg As Boolean)
		DOPL.SetVisible(闌(itmN), flg)
	End Sub
	''' <summary>
	''' 贄 gives -1 for a property with no displayed control, and in that case the visibility change
	''' is skipped.
	''' </summary>
	Friend Overrides Sub 賁(ByVal itmN As Integer, ByVal flag As Boolean)
		Dim tx As Integer = 贄(itmN)
		If tx >= 0 Then
			巵(tx, flag)
		End If
	End Sub

	'==============================================================================
	'               カーソルの制御などの実行時制御
	'==============================================================================

	'PerformCommand	物理コマンドのプログラムからの起動関数
	Public Function PerformCommand(ByVal pm_CommandCode As Integer) As Integer
		' Returns whatever mv gives for the command code, unchanged.
		Dim MyReturnValue As Integer

		MyReturnValue = mv(pm_CommandCode)

		Return MyReturnValue
	End Function

	Public Sub Renew()
		' Renew is refused while the form is visible. Otherwise it only raises 拘 for later
		' processing.
		If DOPL.getVisible(myForm) Then
			Throw New WorkFrameException("｢フォームがアクティブなので処理できません (Renew)｣")
		End If
		拘 = True
	End Sub

	'項目テーブルから各レイアウト領域の値を得る
	Protected Overrides Sub nj(ByVal sHeadN As Integer, ByVal sBodyN As Integer, ByVal sEBodyN As Integer, ByVal sTailN As Integer _
											, ByVal sMaxBodyV As Integer, ByVal sMaxBodyH As Integer, ByVal sMaxEBodyV As Integer, ByVal sMaxEBodyH As Integer)
		'項目数を得る
		HeadN = sHeadN
		' Stores the per-area item counts, which the index arithmetic below depends on.
		BodyN = sBodyN
		EBodyN = sEBodyN
		TailN = sTailN

		'各レイアウト領域の位置等を求める
		婀(sMaxBodyV, sMaxBodyH, sMaxEBodyV, sMaxEBodyH)
		'最終座標とその時の数等が異なっていたらエラー
		If TailPx <> EBodyPx + EBodyV * (MaxEDe + 1) Then
			' After 婀 lays out the areas, the tail must start exactly after the last extra-body
			' row, one EBodyV block per row from 0 to MaxEDe. Any mismatch aborts the layout.
			Throw New WorkFrameException("81790,nj")
		End If

		'項目配列での各レイアウト領域の開始コントロール添字を求める
		BodyTx = HeadN
		' Each body item has MaxDsp+1 displayed rows of controls, and each extra-body item has
		' MaxEDsp+1. Example: HeadN=3, BodyN=2, MaxDsp=4, EBodyN=1, MaxEDsp=2, TailN=2 gives
		' BodyTx=3, EBodyTx=3+2*5=13, TailTx=13+1*3=16 and ControlsC=18.
		EBodyTx = BodyTx + BodyN * (MaxDsp + 1)
		TailTx = EBodyTx + EBodyN * (MaxEDsp + 1)
		'全コントロール数を求める
		ControlsC = TailTx + TailN
	End Sub

	Friend Overrides Sub 譬(ByVal statusColor As System.Drawing.Color)
		If IsCentralFormBase() Then
			' Not allowed on a central form. The status label is cleared only for the clear colour
			' or the colour returned by 鍵(), and any other colour leaves the message in place.
			Throw New WorkFrameException("43990,StatusClearHelper")
		End If
		If Not LbButton22 Is Nothing Then
			If IsStatusClearColor(statusColor) OrElse statusColor.Equals(鍵()) Then
				遣(String.Empty)
			End If
		End If
	End Sub

	Friend Overrides Sub 贓(ByVal LocalUseMode As Byte)
		' Each mode selects a half-open property-index range for 齎. 21 covers 0 up to PrpC, 22
		' covers BodyPx up to PrpC, 12 covers BodyPx up to EBodyPx, and 13 covers EBodyPx up to
		' TailPx. Any other code throws.
		Select Case LocalUseMode
			Case 21	  '21:後処理において実行 (Headerから Tail までを初期値化)
				齎(0, PrpC)
			Case 22	  '22:後処理において実行 (Bodyの出現分のみ初期値化)
				齎(BodyPx, PrpC)
			Case 12	  '12:前処理において実行 (EBodyのみ初期値化)
				齎(BodyPx, EBodyPx)
			Case 13	  '13:前処理において実行 (Tailのみ初期値化)
				齎(EBodyPx, TailPx)
			Case Else
				Throw New WorkFrameException("85760,ReInitializeImeModeLocalOrOp")
		End Select
	End Sub

	Friend Overrides Sub 齎(ByVal px1 As Integer, ByVal px2 As Integer)
		' px2 is exclusive. Properties without a displayed control (贄 gives a negative index) are
		' skipped, and each remaining control receives the value of 嚮() from its item.
		For I As Integer = px1 To px2 - 1
			Dim cx As Integer = 贄(I)
			If cx >= 0 Then
				庠(cx, nb(I).嚮())
			End If
		Next I
	End Sub

	Friend Overrides Sub 譴(ByVal StatusMessage As String, ByVal statusColor As System.Drawing.Color, ByVal errFlag As Boolean)
		' The status text is prefixed with a space and shown only if the status label exists. The
		' beep on errors happens even when there is no label.
		If Not Me.LbButton22 Is Nothing Then
			険(statusColor)
			遣(" " & StatusMessage)
		End If
		If errFlag Then
			Beep()
		End If
	End Sub

	Friend Overrides Sub 貳(ByVal Emsg As String)
		豁(myForm, Emsg, MsgBoxStyle.Exclamation, "合成時と現時点の状態の不一致など", Nothing)
	End Sub

	Protected Friend Overrides Sub ni(ByVal except As System.Exception)
		Dim HandlerSupport As String = String.Empty
		Dim ExceptStr As String = except.Message
		If Not ExceptStr Is Nothing Then
			' Messages shaped like the codes thrown in this class, such as
			' "66310,SetCtSelectionLength", are split. The loop walks characters from position 1
			' and stops at the first non-digit. If it reaches the comma, the part before the comma
			' becomes HandlerSupport in parentheses and the text after it becomes ExceptStr. A
			' message with no comma, or with a non-digit before the comma, is shown whole.
			Dim rightParenthesisPosition As Integer = DOPL.秕(except.Message, ",")
			If rightParenthesisPosition > 0 Then
				For i As Integer = 1 To rightParenthesisPosition
					Dim c As Char = DOPL.祓(except.Message, i)
					Select Case c
						Case ","c
							HandlerSupport = " (" & DOPL.秬(except.Message, rightParenthesisPosition - 1) & ")"
							ExceptStr = DOPL.諠(except.Message, rightParenthesisPosition + 1)
							Exit For
						Case Else
							If Not DOPL.IsDigitChar(c) Then
								Exit For
							End If
					End Select
				Next
			End If
		End If

		' The dialog is shown without its skip button and with a fixed title and stop caption. The
		' lead line differs for the local piece.
		Dim myExceptionForm As New ExceptionForm(Me)
		DOPL.SetVisible(myExceptionForm.btnSkip, False)
		鑼(myExceptionForm.btnStop, "停止(&Q)")
		SetFmText(myExceptionForm, "")
		If RunOptionLocalPiece Then
			鑼(myExceptionForm.璞, "ローカル側で異常状態が発生しました。調査のためにご連絡をお願いいたします。")
		Else
			鑼(myExceptionForm.璞, "異常状態が発生しました。調査のためにご連絡をお願いいたします。")
		End If

		Dim ExceptDetail As String
		' A message already ending in the Japanese full stop is not wrapped in the "異常状態 …
		' が発生しました" sentence. In both cases the stack trace follows after two line separators.
		If ExceptStr.EndsWith("。") Then
			ExceptDetail = ExceptStr & HandlerSupport & "。" & DOPL.脣 & DOPL.脣 & DOPL.StackTraceOf(except)
		Else
			ExceptDetail = "異常状態 " & ExceptStr & " が発生しました" & HandlerSupport & "。" & DOPL.脣 & DOPL.脣 & DOPL.StackTraceOf(except)
		End If
		鑼(myExceptionForm.txtDetail, ExceptDetail)

		' The dialog is shown only when 瓊 returns 0. ModalFlag brackets ShowDialog so other code
		' can tell a modal dialog is open.
		If 瓊(2, except, ExceptDetail) = 0 Then
			ModalFlag = True
			myExceptionForm.ShowDialog(myForm)
			ModalFlag = False
		End If

		myExceptionForm.Dispose()
		myExceptionForm = Nothing
		' For the local piece, baseFB.謐 is called with 4500 after the dialog is gone. nn then runs
		' in every case.
		If RunOptionLocalPiece Then
			baseFB.謐(4500)
		End If
		'応答なし要求解除制御の初期化処理
		nn()
	End Sub

	''' <summary>
	''' Builds one line per frame of the current call stack by formatting each frame with
	''' CallStack項目を得る.
	''' </summary>
	Private Function CallStackはありません() As String
		Dim Result As String = String.Empty
		Dim USER_STRING As System.Diagnostics.StackTrace = New System.Diagnostics.StackTrace()
		Dim fc As Integer = USER_STRING.FrameCount
		For i As Integer = 0 To fc - 1
			Result = Result & CallStack項目を得る(USER_STRING.GetFrame(i)) & DOPL.脣
		Next
		Return Result
	End Function
	''' <summary>
	''' Renders a frame's method as a VB-style declaration: access keyword, Shared, Sub/Function or
	''' Sub New, then ByVal/ByRef parameters with array brackets shown as "()".
	''' </summary>
	Private Function CallStack項目を得る(ByVal sf As System.Diagnostics.StackFrame) As String
		Dim Result As String = String.Empty
		Dim mb As System.Reflection.MethodBase = sf.GetMethod()
		If mb.IsPublic Then
			Result = "Public "
		ElseIf mb.IsFamily Then
			Result = "Protected "
		ElseIf mb.IsAssembly Then
			Result = "Friend "
		ElseIf mb.IsPrivate Then
			Result = "Private "
		Else
			Result = String.Empty
		End If
		If mb.IsStatic Then
			Result += "Shared "
		End If
		Dim mi As System.Reflection.MethodInfo = Nothing
		If mb.IsConstructor Then
			Result += "Sub New("
		Else
			mi = DirectCast(mb, System.Reflection.MethodInfo)
			If mi.ReturnType Is GetType(System.Void) Then
				Result = Result & "Sub " & mb.Name & "("
			Else
				Result = Result & "Function " & mb.Name & "("
			End If
		End If
		Dim pis() As System.Reflection.ParameterInfo = mb.GetParameters()
		Dim ParameterBuff As String = String.Empty
		For Each pi As System.Reflection.ParameterInfo In pis
			If pi.ParameterType.IsByRef Then
				ParameterBuff = ParameterBuff & "ByRef " & pi.Name & " As " & pi.ParameterType.Name.Replace("[]", "()") & ", "
			Else
				ParameterBuff = ParameterBuff & "ByVal " & pi.Name & " As " & pi.ParameterType.Name.Replace("[]", "()") & ", "
			End If
		Next
		' Drops the trailing ", " left by the last parameter. A method without parameters leaves
		' ParameterBuff empty.
		If ParameterBuff.EndsWith(", ") Then
			ParameterBuff = Microsoft.VisualBasic.Left(ParameterBuff, ParameterBuff.Length - 2)
		End If
		Result += ParameterBuff
		If mi Is Nothing OrElse mi.ReturnType Is GetType(System.Void) Then
			Result += ")"
		Else
			Result = Result & ") As " & mi.ToString().Replace("[]", "()")
		End If
		Return Result
	End Function

	Friend Overrides Sub 貲()
		更 = True
	End Sub

	'モードをセットする
	Protected Overrides Sub SetMode(ByVal modeValue As Integer)
		' Each mode takes effect only when it differs from the current one. It clears 烱, calls 贍
		' over all controls and sets CursorRest's tab stop, which is on only in mode 3. It then
		' notifies every item through 全項目再設定. Mode 3 also resets 巫. Values outside 1–4 throw.
		Select Case modeValue
			Case 1
				If Me.Mode <> 1 Then
					Me.Mode = 1
					If Not 烱 Is Nothing Then
						鑼(烱, "")
					End If
					贍(0, ControlsC - 1, 0)
					SetCtTabStop(CursorRest, False)
					全項目再設定()
				End If
			Case 2
				If Me.Mode <> 2 Then
					Me.Mode = 2
					If Not 烱 Is Nothing Then
						鑼(烱, "")
					End If
					贍(0, ControlsC - 1, 0)
					SetCtTabStop(CursorRest, False)
					全項目再設定()
				End If
			Case 3
				If Me.Mode <> 3 Then
					Me.Mode = 3
					巫 = False
					If Not 烱 Is Nothing Then
						鑼(烱, "")
					End If
					贍(0, ControlsC - 1, 0)
					SetCtTabStop(CursorRest, True)
					全項目再設定()
				End If
			Case 4
				If Me.Mode <> 4 Then
					Me.Mode = 4
					If Not 烱 Is Nothing Then
						鑼(烱, "")
					End If
					贍(0, ControlsC - 1, 0)
					SetCtTabStop(CursorRest, False)
					全項目再設定()
				End If
			Case Else
				Throw New WorkFrameException("80110,SetMode")
		End Select
	End Sub

	Private Sub 全項目再設定()
		' Control indices from BodyEndTx up to EBodyTx, and from EBodyEndTx up to TailTx, are
		' skipped. Every other control index is mapped back to its property through 鑷 and its item
		' is notified.
		For I As Integer = 0 To ControlsC - 1
			If I >= BodyEndTx AndAlso I < EBodyTx Then
				Continue For
			End If
			If I >= EBodyEndTx AndAlso I < TailTx Then
				Continue For
			End If
			Dim px As Integer = 鑷(I)
			Dim item As ItemBase = nb(px)
			item.NotifyStatusChanged()
		Next
	End Sub

	Public Function Command() As String
		' Joins the startup arguments with single spaces. Nothing or an empty array gives an empty
		' string.
		If baseFB.MainArgs Is Nothing Then
			Return String.Empty
		End If
		Dim str As String = String.Empty
		For I As Integer = 0 To baseFB.MainArgs.Length - 1
			If I = 0 Then
				str = baseFB.MainArgs(0)
			Else
				str = str & " " & baseFB.MainArgs(I)
			End If
		Next
		Command = str
	End Function

	Public Sub ShowException(ByVal ps_MessageKind As String, ByVal ps_Message As String)
		' The two-argument form supplies a fixed header telling the user to start the server
		' first.
		ShowException(ps_MessageKind, ps_Message, "CentralMain などのサーバを立ち上げてから､ 再度､ 起動し直してください。")
	End Sub
	'ShowException 関数 (画面処理を呼び出す処理にて異常終了した場合に呼出す処理)
	Public Sub ShowException(ByVal ps_MessageKind As String, ByVal ps_Message As String, ByVal ps_MessageHeader As String)
		' One trailing ASCII period is removed so the message can be embedded in the sentences
		' built below.
		If Not ps_Message Is Nothing AndAlso ps_Message.EndsWith(".") Then
			ps_Message = DOPL.秬(ps_Message, ps_Message.Length - 1)
		End If

		Dim myExceptionForm As New ExceptionForm(Me)

		DOPL.SetVisible(myExceptionForm.btnSkip, False)
		鑼(myExceptionForm.btnStop, "停止(&Q)")

		If ps_MessageHeader.Length = 0 Then
			鑼(myExceptionForm.txtDetail, "詳細: " & ps_Message)
		Else
			鑼(myExceptionForm.txtDetail, ps_MessageHeader & DOPL.脣 & DOPL.脣 & "詳細: " & ps_Message)
		End If

		' The kind is upper-cased, so the ASCII kinds match in any case, while the Japanese kinds
		' compare as written. Unmatched kinds use the kind itself as the lead text.
		Dim MessageKind As String = ps_MessageKind.ToUpper()
		If MessageKind.Equals("UPDOWNBYTES") Then
			SetFmText(myExceptionForm, "起動時のエラー (" & MyTitle & ")")
			鑼(myExceptionForm.璞, MainForm & " に関するセントラル側プログラムの起動時､ または通信中にエラーが発生しました。")
			鑼(myExceptionForm.txtDetail, "必要に応じて､ ここで発生した異常状態のご連絡をお願いいたします。" & DOPL.脣 & DOPL.脣 & "詳細: " & ps_Message)
		ElseIf MessageKind.Equals("CENTRALLOAD") OrElse MessageKind.Equals("CENTRALFORMLOAD") Then
			SetFmText(myExceptionForm, "起動時のエラー (" & MyTitle & ")")
			' For a closed-connection message, the notepad button is hidden and the default detail
			' text is kept. Other load failures replace the detail with a request to report it.
			If ps_Message.StartsWith("基になる接続が閉じられました") Then
				DOPL.SetVisible(myExceptionForm.btnNotepad, False)
				鑼(myExceptionForm.璞, MainForm & " に関するセントラル側プログラムの起動時､ または通信中にエラーが発生しました。")
			Else
				鑼(myExceptionForm.璞, MainForm & " に関するセントラル側プログラムの起動時､ または通信中にエラーが発生しました。")
				鑼(myExceptionForm.txtDetail, "調査のために､ ここで発生した異常状態のご連絡をお願いいたします。" & DOPL.脣 & DOPL.脣 & "詳細: " & ps_Message)
			End If
		ElseIf MessageKind.Equals("動作環境の不具合") Then
			SetFmText(myExceptionForm, "異常状態 (" & MyTitle & ")")
			鑼(myExceptionForm.璞, ps_MessageKind)
			鑼(myExceptionForm.txtDetail, ps_Message)
		ElseIf MessageKind.Equals("コミュニケータをコンストラクトできません。") Then
			SetFmText(myExceptionForm, "起動時のエラー (" & MyTitle & ")")
			鑼(myExceptionForm.璞, ps_MessageKind)
		Else
			SetFmText(myExceptionForm, "異常状態 (" & MyTitle & ")")
			鑼(myExceptionForm.璞, ps_MessageKind)
		End If

		ModalFlag = True
		' Unlike ni, this dialog is owned by 孳 rather than myForm, and it is always shown.
		myExceptionForm.ShowDialog(Me.孳)
		ModalFlag = False

		myExceptionForm.Dispose()
		myExceptionForm = Nothing
		'応答なし要求解除制御の初期化処理
		nn()
	End Sub

	Private WithEvents 洪 As Printing.PrintDocument

	''' <summary>
	''' Draws the bitmap captured into 浩 at offset (10, 20) on the printed page. It runs only after
	''' 浩 has been filled by テンキーのtrigger.
	''' </summary>
	Private Sub PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles 洪.PrintPage
		e.Graphics.DrawImage(DirectCast(Me.浩.GetData(DataFormats.Bitmap), Image), 10, 20)
	End Sub

	Private 浩 As IDataObject

	'画面のハードコピー印刷
	Friend Sub テンキーのtrigger()
		Dim BackUp As IDataObject = System.Windows.Forms.Clipboard.GetDataObject

		Try
			' Failures from DOPL.誄 are passed to DOPL.碪 so the capture still proceeds.
			DOPL.誄(DOPL.繚(myForm))
		Catch fe As System.Exception
			DOPL.碪(fe.ToString)
		End Try

		' Alt+PrintScreen copies the active window to the clipboard, and the clipboard object is
		' then kept in 浩 for PrintPage.
		SendKeys.SendWait("%{PRTSC}")

		Me.浩 = System.Windows.Forms.Clipboard.GetDataObject

		Try
			' Print raises PrintPage. Any failure is stored in ExceptionOfPrintForm and reported
			' through the HardcopyError event result in WorkBool, and a successful print clears
			' ExceptionOfPrintForm.
			Me.洪 = New Printing.PrintDocument
			Me.洪.Print()
			Me.ExceptionOfPrintForm = Nothing
		Catch exp As Exception
			Me.ExceptionOfPrintForm = exp
			Me.WorkBool = Me.譽("HardcopyError")
		End Try
	End Sub

	Friend Sub 嵶(ByVal Px As Integer)
		' 疔 holds a pending focus target as a property index. When that property is not displayed,
		' the body or extra body is scrolled to its row. Example: BodyPx=10, BodyV=4, 疔=23 gives
		' row (23-10)\4=3.
		If Me.疔 >= 0 AndAlso Me.疔 < Me.PrpC Then
			Dim cx As Integer = 贄(Me.疔)
			If cx < 0 Then
				If Me.BodyN > 0 AndAlso Me.疔 < Me.EBodyPx Then
					Me.貶((Me.疔 - Me.BodyPx) \ Me.BodyV, False)
					cx = 贄(Me.疔)
				ElseIf Me.EBodyN > 0 AndAlso Me.疔 >= Me.EBodyPx Then
					Me.賈((Me.疔 - Me.EBodyPx) \ Me.EBodyV, False)
					cx = 贄(Me.疔)
				End If
			End If

			If cx < 0 Then
				Throw New WorkFrameException("｢SetFocusLogically によるカーソル移動ができません｣")
			End If

			' Labels and radio buttons are not focus targets here. They throw only when
			' ExceptionOfSetFocusLogically is set and are otherwise ignored.
			If TypeOf Me.闌(cx) Is Label Then
				If ExceptionOfSetFocusLogically Then
					Throw New WorkFrameException("｢SetFocusLogically によるカーソル移動不可状態の項目です｣")
				End If
			ElseIf TypeOf Me.闌(cx) Is RadioButton Then
				If ExceptionOfSetFocusLogically Then
					Throw New WorkFrameException("｢SetFocusLogically によるカーソル移動不可状態の項目です｣")
				End If
			ElseIf IsFocusable(cx) Then
				' Focus on the current control is reapplied directly. Otherwise CursorRest leaves
				' the tab order, 癲 records the target and 證 moves there.
				If cx = Tx Then
					SetFocusTo(cx)
				Else
					SetCtTabStop(CursorRest, False)
					Me.癲 = cx
					證(cx)
				End If
			ElseIf ExceptionOfSetFocusLogically Then
				Throw New WorkFrameException("｢SetFocusLogically によるカーソル移動不可状態の項目です｣")
			End If
			' The request is cleared only when no exception was thrown above, so a failed move
			' leaves 疔 set.
			Me.疔 = -1
		End If
	End Sub

	Friend Sub 嵳(ByVal itmStr As ItemBase, ByVal ct As Control)
		Dim Length As Integer = FormSuper.LenWid(DOPL.諍(ct))
		' Runs only when the item's 囹() holds. The branches cover 嚀 = 0 and other values, each of
		' which either uses a remembered column 嶐 when 嫐 is set or searches for the first
		' character accepted by 錮 for the item's KeyInOkClass.
		If itmStr.囹() Then
			If Me.SelValid AndAlso Me.濮 = 1 Then
				幎(ct, 0)
			ElseIf itmStr.嚀 = 0 Then
				If Me.嫐 Then
					Dim tmep As Integer
					tmep = Math.Max(CInt(itmStr.MaxLength), FormSuper.LenWid(DOPL.諍(ct)))
					' The remembered column is clamped to the last character of the width-limited
					' text, then walked left to the nearest acceptable character. Example: 嶐=10
					' with a 6-character text gives 5, then lower until 錮 accepts. After use, 嶐 is
					' reset to -1.
					If Me.嶐 >= FormSuper.LeftWid(DOPL.諍(ct), tmep).Length Then
						Me.嶐 = FormSuper.LeftWid(DOPL.諍(ct), tmep).Length - 1
					End If
					If Me.嶐 < 0 Then
						Me.嶐 = 0
					End If
					While Me.嶐 > 0
						If 錮(DOPL.祓(DOPL.諍(ct), Me.嶐 + 1), itmStr.KeyInOkClass) AndAlso (Not itmStr.咬() OrElse (DOPL.祓(DOPL.諍(ct), Me.嶐 + 1) <> " "c)) Then
							Exit While
						End If
						Me.嶐 = Me.嶐 - 1
					End While
					幎(ct, Me.嶐)
					Me.嶐 = -1
				ElseIf Me.鍮 Then
					溝(ct, itmStr)
				Else
					幎(ct, 0)
				End If
			ElseIf Length > 0 Then
				If Me.嫐 Then
					' With no remembered column, the caret goes 濮 characters before the end.
					' Otherwise it walks right from 嶐, and if nothing acceptable remains it stops
					' at the end (鍼) or on the last character.
					If Me.嶐 = -1 Then
						幎(ct, FormSuper.LeftWid(DOPL.諍(ct), itmStr.MaxLength).Length - Me.濮)
					Else
						While Me.嶐 < FormSuper.LeftWid(DOPL.諍(ct), itmStr.MaxLength).Length
							If 錮(DOPL.祓(DOPL.諍(ct), Me.嶐 + 1), itmStr.KeyInOkClass) AndAlso (Not itmStr.咬() OrElse (DOPL.祓(DOPL.諍(ct), Me.嶐 + 1) <> " "c)) Then
								Exit While
							End If
							Me.嶐 = Me.嶐 + 1
						End While
						If Me.嶐 >= FormSuper.LeftWid(DOPL.諍(ct), itmStr.MaxLength).Length Then
							If Me.鍼 Then
								Me.嶐 = FormSuper.LeftWid(DOPL.諍(ct), itmStr.MaxLength).Length
							Else
								Me.嶐 = FormSuper.LeftWid(DOPL.諍(ct), itmStr.MaxLength).Length - 1
							End If
						End If
						幎(ct, Me.嶐)
					End If
				ElseIf (Not Me.鐃) OrElse itmStr.嚀 <> 1 Then
					Dim i As Integer = 0
					While i < FormSuper.LeftWid(DOPL.諍(ct), itmStr.MaxLength).Length
						' Scans from the start for the first acceptable character. For 嚀 = 1 with
						' 咬() and not 鐃, spaces are also skipped. If none is found, the caret sits
						' on the last character.
						If Not Me.鐃 AndAlso itmStr.嚀 = 1 AndAlso itmStr.咬() Then
							Dim c As Char = DOPL.祓(DOPL.諍(ct), i + 1)
							If 錮(c, itmStr.KeyInOkClass) AndAlso (c <> " "c) Then
								Exit While
							End If
						ElseIf 錮(DOPL.祓(DOPL.諍(ct), i + 1), itmStr.KeyInOkClass) Then
							Exit While
						End If
						i = i + 1
					End While
					If i >= FormSuper.LeftWid(DOPL.諍(ct), itmStr.MaxLength).Length Then
						i = FormSuper.LeftWid(DOPL.諍(ct), itmStr.MaxLength).Length - 1
					End If
					幎(ct, i)
				ElseIf Me.鍮 Then
					溝(ct, itmStr)
				Else
					幎(ct, FormSuper.LeftWid(DOPL.諍(ct), itmStr.MaxLength).Length - Me.濮)
				End If
			End If

			' Flg is False at this point. As a result, the middle branch applies when 嚊 is set or
			' when neither SelValid nor (鐓 with 嚀 = 0) holds. It then selects 濮 characters, and
			' the final branch selects the whole text.
			Dim Flg As Boolean = False
			If Me.鍼 AndAlso Not itmStr.嚊 Then
				ScrollCondition(ct)
			ElseIf Not (Me.SelValid OrElse (Not Flg AndAlso Me.鐓 AndAlso itmStr.嚀 = 0)) OrElse itmStr.嚊 Then
				幟(ct, Me.濮)
			Else
				幟(ct, DOPL.諍(ct).Length)
			End If
		End If
	End Sub

	''' <summary>
	''' Decides whether the current caret or selection may stay. If it may not, the caret moves to 濮
	''' characters before the end (嚀 = 1) or to the start, and 濮 characters are selected.
	''' </summary>
	Private Sub 溝(ByVal ct As Control, ByVal Item As ItemBase)
		If Item.嚊 Then
			幟(ct, 1)
		End If
		Dim cInS As String = DOPL.諍(ct)
		Dim scc As Integer = DOPL.繖(ct)
		Dim scl As Integer = DOPL.繝(ct)
		Dim ImpEx As Boolean
		If Item.嚀 = 1 AndAlso Item.咬() Then
			ImpEx = True
		Else
			ImpEx = False
		End If
		Dim Result As Boolean = False
		If scl = 0 Then
			Dim NextTrueee As Boolean, PrevTrue As Boolean, PrevTypee As Boolean, NextTypee As Boolean
			Dim NOP As Char = vbNullChar
			Dim sc As Char = vbNullChar
			NextTrueee = False
			PrevTrue = False
			If scc > 0 Then
				' DOPL.祓 is indexed from 1 here, so position scc is the character before the caret
				' and scc+1 the one after. At either end of the text, the missing neighbour sets
				' PrevTrue or NextTrueee.
				sc = DOPL.祓(cInS, scc)
				PrevTypee = (sc <> " "c) AndAlso 錮(sc, Item.KeyInOkClass)
			Else
				PrevTypee = False
				PrevTrue = True
			End If
			If scc < cInS.Length Then
				NOP = DOPL.祓(cInS, scc + 1)
				NextTypee = (NOP <> " "c) AndAlso 錮(NOP, Item.KeyInOkClass)
			Else
				NextTypee = False
				NextTrueee = True
			End If

			' Numeric-style items (嚀 = 1 with 咬()) judge the caret by its neighbours. Example: in
			' "1,234" with the caret after "1", sc='1' and NOP=',', so the caret stays. With the
			' caret after ",", the comma before it beeps and moves it, unless OptNoCursorLookahead
			' is set.
			If ImpEx Then
				If Not Me.OptNoCursorLookahead AndAlso sc = ","c Then
					Result = False
					Beep()
				ElseIf NextTrueee Then
					Result = sc = " "c OrElse sc = "\"c OrElse sc = "."c OrElse DOPL.IsDigitChar(sc) OrElse sc = "-"c
				ElseIf NOP = ","c Then
					Result = DOPL.IsDigitChar(sc)
				ElseIf NOP = "."c Then
					Result = sc = " "c OrElse sc = "\"c OrElse DOPL.IsDigitChar(sc) OrElse sc = "-"c
				ElseIf DOPL.IsDigitChar(NOP) Then
					Result = DOPL.IsDigitChar(sc) OrElse PrevTrue OrElse sc = "\"c OrElse sc = " "c OrElse sc = "."c OrElse sc = "-"c
					If Me.OptNoCursorLookahead Then
						Result = Result OrElse (sc = ","c)
					End If
				ElseIf NOP = "\"c Then
					Result = 錮("-"c, Item.KeyInOkClass)
				ElseIf NOP = "-"c Then
					Result = (sc = " "c)
				ElseIf sc = " "c OrElse PrevTrue Then
					Result = False
				Else
					Result = False
					Beep()
				End If
			Else
				Result = PrevTypee OrElse NextTypee
			End If
		Else
			' With a selection, it may stay if any selected character is accepted by 錮. For 咬()
			' items, a space does not count, and ".", "," or "\" do.
			For i As Integer = 0 To scl - 1
				If Result Then
					Exit For
				End If
				Dim br As Char = DOPL.祓(cInS, scc + i + 1)
				If 錮(br, Item.KeyInOkClass) Then
					If Item.咬() AndAlso br = " "c Then
					Else
						Result = True
					End If
				ElseIf Item.咬() Then
					If br = "."c OrElse br = ","c OrElse br = "\"c Then
						Result = True
					End If
				End If
			Next
		End If
		If Not Result Then
			If Item.嚀 = 1 Then
				幃(ct, FormSuper.LeftWid(DOPL.諍(ct), Item.MaxLength).Length - Me.濮, Me.濮)
			Else
				幃(ct, 0, Me.濮)
			End If
		End If
	End Sub

	Public Sub SetBaseCharacterSet(ByVal BaseCharacterSet As String)
		Dim ppbcs As String
		' Matching is case-insensitive. Only two names are accepted, and they set DOPL.舩 to 1 or
		' 2. Anything else throws.
		ppbcs = BaseCharacterSet.ToLower
		If ppbcs.Equals("shift_jis") Then
			DOPL.舩 = 1
		ElseIf ppbcs.Equals("vietnamese") Then
			DOPL.舩 = 2
		Else
			Throw New WorkFrameException("｢パラメタの文字列に誤りがあります (SetBaseCharacterSet)｣")
		End If
	End Sub

	Public Sub AppendContextMenuExtension(ByVal pm_ForAllForms As Boolean)

		' Refused once 甲 is set. pm_ForAllForms puts the flag on baseFB instead of this form.
		If 甲 Then
			Throw New WorkFrameException("｢このメソッド呼出しの前にメソッド SetContextMenuExtension を呼び出すことは禁止されています (AppendContextMenuExtension)｣")
		End If

		If pm_ForAllForms Then
			baseFB.bExtMenu = True
		Else
			bExtMenu = True
		End If

		' ItemCopy1Used ensures the separator and the three command items are added to ctxMenu
		' only once, however often this is called.
		If Not ItemCopy1Used Then
			ItemCopy1Used = True
			DOPL.AddDynamicMenuItemTo(ctxMenu, mnuSepExt)
			DOPL.AddDynamicMenuItemTo(ctxMenu, mnuCommand6)
			DOPL.AddDynamicMenuItemTo(ctxMenu, mnuCommand10)
			DOPL.AddDynamicMenuItemTo(ctxMenu, mnuCommand33)
		End If
	End Sub
End Class
