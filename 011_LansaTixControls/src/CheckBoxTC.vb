' Makes the check box show only a centred box with no caption: Text, CheckAlign and TextAlign are
' pinned to constants, hidden from the property grid and never serialized, whatever value is
' assigned. After each WM_PAINT, the base drawing gets a one-pixel black outline when OutLine is
' set. With TabCapture on, arrow key presses and releases skip preprocessing, so they reach the
' control's own key handling instead of being treated as dialog keys.
#Region "Using declarations"

Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Text
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
#End Region

Public Class CheckBoxTC

#Region " Windows フォーム デザイナで生成されたコード "

	Public Sub New()
		MyBase.New()

		'この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()

		'InitializeComponent() 呼び出しの後で、初期化を追加します。
		Text = String.Empty
		' Assigning here goes through the shadowing property below, which forces the base value to
		' MiddleCenter regardless of the argument.
		CheckAlign = Drawing.ContentAlignment.MiddleCenter
	End Sub

#End Region

	'** CheckBoxTC の プロパティ定義 */
	'*******************************************

	'*******************************************
	'   CheckAlign プロパティ
	Const dflt_CheckAlign As Drawing.ContentAlignment = Drawing.ContentAlignment.MiddleCenter
	<Browsable(False), DefaultValue(dflt_CheckAlign)> Public Shadows Property CheckAlign() As Drawing.ContentAlignment
		Get
			Return dflt_CheckAlign
		End Get
		Set(ByVal Value As Drawing.ContentAlignment)
			' The incoming value is ignored and the base always receives MiddleCenter.
			MyBase.CheckAlign = dflt_CheckAlign
			CallInvalidate()
			PaintHelper()
		End Set
	End Property

	Public Function ShouldSerilizeCheckAlign() As Boolean
		ShouldSerilizeCheckAlign = False
	End Function

	'*******************************************
	'   OutLine プロパティ
	Const dflt_OutLine As Boolean = True
	Dim mnOutLine As Boolean = dflt_OutLine

	<Description("枠として黒い境界線を付けるかどうかの指定です。") _
	, DefaultValue(dflt_OutLine)> Public Property OutLine() As Boolean
		Get
			OutLine = Me.mnOutLine
		End Get
		Set(ByVal Value As Boolean)
			Me.mnOutLine = Value
			CallInvalidate()
			PaintHelper()
		End Set
	End Property

	Public Sub ResetOutLine()
		Me.mnOutLine = dflt_OutLine
		PaintHelper()
	End Sub

	Public Function ShouldSerilizeOutLine() As Boolean
		' The value is written only when OutLine has been turned off.
		ShouldSerilizeOutLine = (Me.mnOutLine <> dflt_OutLine)
	End Function

	'*******************************************
	'   TabCapture プロパティ
	Const dflt_TabCapture As Boolean = True
	Dim mnTabCapture As Boolean = dflt_TabCapture
	<DefaultValue(dflt_TabCapture), Description("Tab キーの押下のイベントを発生させます。")> Public Property TabCapture() As Boolean
		Get
			TabCapture = mnTabCapture
		End Get
		Set(ByVal Value As Boolean)
			mnTabCapture = Value
		End Set
	End Property

	Public Sub ResetTabCapture()
		mnTabCapture = dflt_TabCapture
	End Sub

	Public Function ShouldSerilizeTabCapture() As Boolean
		' The default is True, so the value is serialized only when capture is switched off.
		ShouldSerilizeTabCapture = (Not mnTabCapture)
	End Function

	'*******************************************
	'   Text プロパティ
	Const dflt_Text As String = ""
	<Browsable(False), DefaultValue(dflt_Text)> Public Overrides Property Text() As String
		Get
			Text = dflt_Text
		End Get
		Set(ByVal Value As String)
			' Any assigned caption is discarded, and the base Text is kept at the empty constant.
			MyBase.Text = dflt_Text
			CallInvalidate()
			PaintHelper()
		End Set
	End Property

	Public Overrides Sub ResetText()
		MyBase.ResetText()
		' The base reset repaints, so the outline is drawn again over it.
		PaintHelper()
	End Sub

	Public Function ShouldSerilizeText() As Boolean
		ShouldSerilizeText = False
	End Function

	'*******************************************
	'   TextAlign プロパティ
	Const dflt_TextAlign As Drawing.ContentAlignment = Drawing.ContentAlignment.MiddleLeft
	<Browsable(False), DefaultValue(dflt_TextAlign)> Public Shadows Property TextAlign() As Drawing.ContentAlignment
		Get
			TextAlign = dflt_TextAlign
		End Get
		Set(ByVal Value As Drawing.ContentAlignment)
			' The incoming value is ignored and the base always receives MiddleLeft.
			MyBase.TextAlign = dflt_TextAlign
			CallInvalidate()
			PaintHelper()
		End Set
	End Property

	Public Function ShouldSerilizeTextAlign() As Boolean
		ShouldSerilizeTextAlign = False
	End Function

	'*******************************************
	'   BackColor ,ForeColor プロパティは自分で定義しないでください。

	Private innerInvalidate As Boolean = False
	Private Sub CallInvalidate()
		innerInvalidate = True
		Me.Invalidate()
		innerInvalidate = False
	End Sub

	Private Sub PaintHelper()
		If mnOutLine Then
			Dim pen As New System.Drawing.Pen(Color.Black, 1)
			Using g As System.Drawing.Graphics = Me.CreateGraphics()
				' Draws on the outer pixel edge, so an outline fits exactly inside Width by
				' Height.
				g.DrawRectangle(pen, 0, 0, Me.Width - 1, Me.Height - 1)
			End Using
			pen.Dispose()
			pen = Nothing
		End If
	End Sub

	Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
		Const WM_PAINT As Integer = &HF
		MyBase.WndProc(m)
		Select Case m.Msg
			Case WM_PAINT
				PaintHelper()
			Case Else
				Exit Sub
		End Select
	End Sub

	Overrides Function PreProcessMessage(ByRef m As System.Windows.Forms.Message) As Boolean
		' With capture off, all messages go through normal preprocessing.
		If mnTabCapture = False Then Return MyBase.PreProcessMessage(m)
		Select Case m.Msg
			' 256 and 257 are key down and key up. Tab and other keys still preprocess normally,
			' but returning False for the four arrow keys leaves them unhandled here, so they are
			' delivered to the control.
			Case 256, 257
				If m.WParam.ToInt32() = Keys.Tab Then Return MyBase.PreProcessMessage(m)
				If m.WParam.ToInt32() = Keys.Up Then Return False
				If m.WParam.ToInt32() = Keys.Down Then Return False
				If m.WParam.ToInt32() = Keys.Left Then Return False
				If m.WParam.ToInt32() = Keys.Right Then Return False
				Return MyBase.PreProcessMessage(m)
			' 258 is the character message; it is preprocessed the same way as any other message.
			Case 258
				Return MyBase.PreProcessMessage(m)
			Case Else
				Return MyBase.PreProcessMessage(m)
		End Select
	End Function

	Overrides Function ToString() As String
		ToString = "LansaTix.Controls.CheckBoxTC"
	End Function
End Class
