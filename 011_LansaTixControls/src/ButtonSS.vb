' Draws a custom raised or sunken button face over the standard Windows Forms button when
' FlatStyle is Standard, with an adjustable bevel width, an optional black outline and a centred
' caption. Property setters and the focus, mouse, enable, resize and paint events update a few
' private state flags and then call PaintHelper. PaintHelper redraws the whole face through
' CreateGraphics after the base control has painted. It picks the pushed or released look from
' ButtonPush and FocusShapeVisible and keeps their last values in the ex_ fields, so callers must
' set the flags before calling it.
#Region "Using declarations"

Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Text
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
#End Region

Public Class ButtonSS

#Region " Windows フォーム デザイナで生成されたコード "

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で、初期化を追加します。
    End Sub

#End Region


	'** ButtonSS プロパティ定義 */
	'*******************************************
	' BevelWidth プロパティ
	Private Const dflt_BevelWidth As Integer = 2
	''' <summary>
	''' Backing field for BevelWidth. The setter keeps it within 1 to 4, and PaintHelper clamps its
	''' local copy again.
	''' </summary>
	Private mnBevelWidth As Integer = dflt_BevelWidth

	<DefaultValue(dflt_BevelWidth), Description("ボタンの傾斜面の幅 (1-4) です。FlatStyle が Standard の場合だけ有効。")> _
	Public Property BevelWidth() As Integer
		Get
			BevelWidth = mnBevelWidth

		End Get
		Set(ByVal Value As Integer)
			' Clamps rather than rejects: 7 becomes 4, and 0 or -3 becomes 1.
			If Value > 4 Then Value = 4        ' ４より大きいなら置換える。
			If Value <= 0 Then Value = 1       ' １以下なら１にする。
			mnBevelWidth = Value
			' Invalidate queues a full repaint by the base control, and PaintHelper redraws the
			' custom face straight away so the new bevel is visible before that repaint arrives.
			CallInvalidate()
			PaintHelper()
		End Set
	End Property

	Public Sub ResetBevelWidth()
		mnBevelWidth = dflt_BevelWidth
		CallInvalidate()
		PaintHelper()
	End Sub

	Public Function ShouldSerilizeBevelWidth() As Boolean
		' The designer writes the value only when it differs from the default of 2.
		ShouldSerilizeBevelWidth = (mnBevelWidth <> dflt_BevelWidth)
	End Function

	'*******************************************
	'   Text プロパティ
	Private Const dflt_Text As String = ""
	''' <summary>
	''' Holds the caption that PaintHelper draws itself. It is only updated while FlatStyle is
	''' Standard, so text set under another style is not drawn by PaintHelper.
	''' </summary>
	Private mnText As String = dflt_Text

	<DefaultValue(dflt_Text), Description("ボタンの見出しとして表示される文字列 (Text) です。FlatStyle が Standard の場合だけ有効。")> _
	Overloads Property Text() As String
		Get
			If Me.FlatStyle = Windows.Forms.FlatStyle.Standard Then
				Text = Me.mnText
			Else
				Text = MyBase.Text
			End If
		End Get
		Set(ByVal Value As String)
			If Me.FlatStyle = Windows.Forms.FlatStyle.Standard Then
				Me.mnText = Value
				' Also passes the text to the base control so Button behaviour that reads
				' MyBase.Text still sees it.
				MyBase.Text = Value
				CallInvalidate()
				PaintHelper()
			Else
				MyBase.Text = Value
			End If
		End Set
	End Property

	Overloads Overrides Sub ResetText()
		If Me.FlatStyle = Windows.Forms.FlatStyle.Standard Then
			' Under Standard style the caption is restored from mnText instead of being cleared by
			' the base reset.
			MyBase.Text = mnText
			PaintHelper()
		Else
			MyBase.ResetText()
		End If
	End Sub

	Public Function ShouldSerilizeText() As Boolean
		' The caption is always serialized, even when it is empty.
		Return True
	End Function

	'*******************************************
	'   OutLine プロパティ
	Private Const dflt_OutLine As Boolean = True
	Private mnOutLine As Boolean = dflt_OutLine

	<Description("枠として黒い境界線を付けるかどうかの指定です。FlatStyle が Standard の場合だけ有効。"), _
    DefaultValue(dflt_OutLine)> Public Property OutLine() As Boolean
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
		ShouldSerilizeOutLine = (Me.mnOutLine <> dflt_OutLine)
	End Function

	'*******************************************
	'   BackColor ,ForeColor プロパティは自分で定義しないでください。

	Private Sub CallInvalidate()
		' innerInvalidate is True only while Invalidate is running.
		innerInvalidate = True
		Me.Invalidate()
		innerInvalidate = False
	End Sub

    ''' <summary>
    ''' Set while the mouse button is held after a press on this control. OnMouseMove uses it to
    ''' track the pointer leaving and re-entering the button.
    ''' </summary>
    Private MousePush As Boolean = False
	''' <summary>
	''' True while the left button is held down over the enabled control. ex_ButtonPush is the value
	''' PaintHelper last recorded.
	''' </summary>
	Private ButtonPush As Boolean = False
    Private ex_ButtonPush As Boolean = False
	Private FocusShapeVisible As Boolean = False
    Private ex_FocusShapeVisible As Boolean = False
	Private ClickValue As Boolean = False
    Private NotFirst As Boolean = False
    Private innerInvalidate As Boolean = False
    ''' <summary>
    ''' The look actually drawn, where True means sunken. It only changes inside PaintHelper, and
    ''' only while the focus shape is visible.
    ''' </summary>
    Private PushState As Boolean = False
    Private ex_PushState As Boolean = False

	Private Sub PaintHelper()
        Dim nBevelWidth As Integer = mnBevelWidth
		If nBevelWidth > 4 Then nBevelWidth = 4
		If nBevelWidth <= 0 Then nBevelWidth = 1
		Dim pen As New System.Drawing.Pen(Me.BackColor, 1)
		Dim g As System.Drawing.Graphics = Nothing
        ' Keeps the value from before this call so a change from pushed to released can be
        ' detected below.
        ex_PushState = PushState    ' push 状態を記録する
		Dim br As System.Drawing.Brush
        ' 状態が変わった時だけ狂ってる可能性あり
		If NotFirst AndAlso (ButtonPush = ex_ButtonPush) AndAlso (FocusShapeVisible = ex_FocusShapeVisible) Then
		Else
            ' On the first call, or when either flag has changed, the new flags are recorded.
            ' PushState follows ButtonPush only while the focus shape is visible; otherwise the
            ' previous look is kept.
            NotFirst = True
            ex_ButtonPush = ButtonPush
            ex_FocusShapeVisible = FocusShapeVisible
            If FocusShapeVisible Then
                If ButtonPush Then
                    PushState = True
                Else
                    PushState = False
                End If
            End If
		End If
        ' Going back from pushed to released needs a full base repaint to remove the sunken
        ' drawing, because the released pass below does not overwrite every pixel the pushed pass
        ' drew.
        If ((ex_PushState <> PushState) AndAlso Not PushState) Then CallInvalidate()
		' Windows Style の場合の処理
		If Me.FlatStyle = Windows.Forms.FlatStyle.Standard Then
			' 平面に色を塗る
			br = New System.Drawing.SolidBrush(Me.BackColor)
			g = Me.CreateGraphics
			' Fills the interior inside the bevel. For an 80x24 button this covers 73x17 pixels
			' starting at (4,4).
			g.FillRectangle(br, 4, 4, Me.Width - 7, Me.Height - 7)
			br.Dispose()

            ' focus 処理 背景色で書く
            If FocusShapeVisible Then
                ' The focus ring is drawn in the background colour, two pixels inside the edge.
                g.DrawRectangle(pen, 2, 2, Me.Width - 5, Me.Height - 5)
            End If
		End If
        ' Windows Style の場合には外枠を書く
		If Me.FlatStyle = windows.Forms.FlatStyle.Standard Then

			' The black border is drawn whenever the control has focus, even with OutLine off.
			' Otherwise the edge is painted in the background colour to clear any earlier outline.
			If Me.mnOutLine = True OrElse FocusShapeVisible Then
				Dim blackPen As New System.Drawing.Pen(Color.Black, 1)
				g.DrawRectangle(blackPen, 0, 0, Me.Width - 1, Me.Height - 1)
				blackPen.Dispose()
				blackPen = Nothing
			ElseIf FocusShapeVisible = False Then
				g.DrawRectangle(pen, 0, 0, Me.Width - 1, Me.Height - 1)
			End If
		End If
        ' Windows Style(standard)の場合 3D minutes effects を付ける
        If Me.FlatStyle = Windows.Forms.FlatStyle.Standard Then
			Dim DarkGrayPen As System.Drawing.Pen
			Dim WhiteGrayPen As System.Drawing.Pen
			Dim nIndex As Integer
			WhiteGrayPen = New System.Drawing.Pen(Color.White, 1)
			DarkGrayPen = New System.Drawing.Pen(Color.Gray, 1)

			If nBevelWidth >= 1 Then
				' When pushed, the bottom and right bevel rows are erased with the background pen
				' so the dark shadow from the released look disappears.
				If PushState Then   ' DarkGray 白 の順番にする
					For nIndex = 1 To nBevelWidth
						g.DrawLine(pen, nBevelWidth + 1, Me.Height - 1 - nIndex, Me.Width - 2, Me.Height - 1 - nIndex)
						g.DrawLine(pen, Me.Width - 1 - nIndex, nBevelWidth + 1, Me.Width - 1 - nIndex, Me.Height - 2)
					Next
				Else   ' 白 DarkGray の順番にする
					For nIndex = 1 To nBevelWidth
						' Released with 80x24 and bevel 2: dark rows at y=22 and y=21 run to x=78,
						' and dark columns at x=78 and x=77 run to y=22.
						g.DrawLine(DarkGrayPen, nIndex, Me.Height - 1 - nIndex, Me.Width - 2, Me.Height - 1 - nIndex)
						g.DrawLine(DarkGrayPen, Me.Width - 1 - nIndex, nIndex, Me.Width - 1 - nIndex, Me.Height - 2)
					Next
				End If
			End If
			WhiteGrayPen.Dispose()
			DarkGrayPen.Dispose()
		End If
        'Windows Style (standard) の場合 標題を書く
		If Not mnText = String.Empty AndAlso Me.FlatStyle = windows.Forms.FlatStyle.Standard Then
			Dim sBrush As System.Drawing.Brush
			Dim baseFont As System.Drawing.Font
			Dim fillColor As System.Drawing.Pen
			Dim rect As System.Drawing.RectangleF
			If Me.Enabled Then
				fillColor = New System.Drawing.Pen(Me.ForeColor, 1)
				sBrush = New System.Drawing.SolidBrush(Me.ForeColor)
			Else
				fillColor = New System.Drawing.Pen(Color.Gray, 1)
				sBrush = New System.Drawing.SolidBrush(Color.Gray)
			End If
			' The layout rectangle is wider and taller than the control, and its shift depends on
			' the state. For bevel 2, pushed text moves by (0,2) and released text by (-2,0), so
			' the caption appears to sink when pressed.
			rect = New RectangleF(0, 0, Me.Width + 5, Me.Height + 2)
			If Me.PushState Then
				'   push 状態ならテキストを移動する
				rect.Offset(nBevelWidth - 2, nBevelWidth)
			Else
				rect.Offset(-2, 0)
			End If
			' Font は自分で定義しない。 Font は基底クラスを使用する。
			baseFont = Me.Font
			' NoWrap keeps the caption on one line, centred both ways within the shifted
			' rectangle.
			Dim sf As New StringFormat(StringFormatFlags.NoWrap)
			' 横方向には中央   縦方向にも中央
			sf.Alignment = StringAlignment.Center
			sf.LineAlignment = StringAlignment.Center
			g.DrawString(Me.mnText, baseFont, sBrush, rect, sf)
			sBrush.Dispose()
			sf.Dispose()
			fillColor.Dispose()
			fillColor = Nothing
		End If
        ' FlatStyle が Standard 場合だけ実行  ボタンの凹凸表現
        If Me.FlatStyle = Windows.Forms.FlatStyle.Standard Then
			Dim DarkGrayPen As System.Drawing.Pen
			Dim WhiteGrayPen As System.Drawing.Pen
			Dim nIndex As Integer
			WhiteGrayPen = New System.Drawing.Pen(Color.White, 1)
			DarkGrayPen = New System.Drawing.Pen(Color.Gray, 1)

			If nBevelWidth >= 1 Then
				' Pushed: the top and left rows are drawn dark all the way to Width-2 and
				' Height-2, joining the inset space left by the shifted caption.
				If Me.PushState Then         '  offsetのcanvsスペースをgrayラインで連結
					For nIndex = 1 To nBevelWidth
						g.DrawLine(DarkGrayPen, nIndex, nIndex, Me.Width - 2, nIndex)
						g.DrawLine(DarkGrayPen, nIndex, nIndex, nIndex, Me.Height - 2)
					Next
				Else                 '   offsetのcanvsスペースをwhiteラインで連結
					For nIndex = 1 To nBevelWidth
						' Released: the white highlight for each row n stops n pixels earlier,
						' giving the top-left bevel a mitred corner against the dark bottom-right
						' bevel.
						g.DrawLine(WhiteGrayPen, nIndex, nIndex, Me.Width - 2 - nIndex, nIndex)
						g.DrawLine(WhiteGrayPen, nIndex, nIndex, nIndex, Me.Height - 2 - nIndex)
					Next
				End If
			End If
			WhiteGrayPen.Dispose()
			DarkGrayPen.Dispose()
			WhiteGrayPen = Nothing
			DarkGrayPen = Nothing
		End If
		pen.Dispose()
		pen = Nothing
		' g stays Nothing when FlatStyle is not Standard, because no drawing block ran.
		If g IsNot Nothing Then g.Dispose()
	End Sub

#Region "標準の Button のメソッド"

	Protected Overrides Sub OnClick(ByVal eventArgs As System.EventArgs)
		' Shows the released look before Click handlers run, then again after they return, in case
		' a handler changed state or repainted.
		FocusShapeVisible = True
		ButtonPush = False
		PaintHelper()
		MyBase.OnClick(eventArgs)
		FocusShapeVisible = True
		ButtonPush = False
		PaintHelper()
	End Sub

    ''' <summary>
    ''' Runs inside MyBase.OnClick, between the two repaints in OnClick.
    ''' </summary>
    Private Sub ButtonSS_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Me.Click

        PaintHelper()
    End Sub

    Protected Overrides Sub OnGotFocus(ByVal eventArgs As System.EventArgs)
        MyBase.OnGotFocus(eventArgs)
        FocusShapeVisible = True
        PaintHelper()
    End Sub

	Protected Overrides Sub OnLostFocus(ByVal eventArgs As System.EventArgs)
		MyBase.OnLostFocus(eventArgs)
		FocusShapeVisible = False
		PaintHelper()
	End Sub

    Protected Overrides Sub OnEnabledChanged(ByVal eventArgs As System.EventArgs)
		MyBase.OnEnabledChanged(eventArgs)
		' Clears any press when the control is disabled, so it does not stay drawn sunken.
		If Not Me.Enabled Then Me.ButtonPush = False
		PaintHelper()
	End Sub

	Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
		Const WM_PAINT As Integer = &HF

        ' The base control paints first; the custom face is then drawn on top for WM_PAINT (&HF)
        ' only.
        MyBase.WndProc(m)
        Select Case m.Msg
            Case WM_PAINT
                PaintHelper()
            Case Else
                Exit Sub
        End Select
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal mEvent As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(mEvent)
        MousePush = True
        ' Only an enabled left-button press counts as a push. A press with another button still
        ' sets MousePush.
        If mEvent.Equals(System.EventArgs.Empty) Then
		ElseIf Me.Enabled = True AndAlso (mEvent.Button And System.Windows.Forms.MouseButtons.Left) = System.Windows.Forms.MouseButtons.Left Then
			ButtonPush = True
		End If
		PaintHelper()
	End Sub

	Protected Overrides Sub OnMouseUp(ByVal mEvent As System.Windows.Forms.MouseEventArgs)
		MyBase.OnMouseUp(mEvent)
		MousePush = False
		ButtonPush = False
		PaintHelper()
	End Sub

	Protected Overrides Sub OnMouseMove(ByVal mEvent As System.Windows.Forms.MouseEventArgs)
		Dim nX As Integer
		Dim nY As Integer
		MyBase.OnMouseMove(mEvent)
		nX = mEvent.X
		nY = mEvent.Y
		If MousePush Then
			If mEvent.Equals(System.EventArgs.Empty) Then Exit Sub
			' While the button is held, the face sinks when the pointer is inside the control and
			' rises when it leaves. It repaints only when ButtonPush differs from the value
			' PaintHelper last recorded, which avoids a redraw on every move.
			If ((nX >= 0 And nX < Me.Width) AndAlso nY >= 0) And nY < Me.Height Then
				If Me.Enabled = True And (mEvent.Button And System.Windows.Forms.MouseButtons.Left) = System.Windows.Forms.MouseButtons.Left Then
					ButtonPush = True
                    If (ButtonPush <> ex_ButtonPush) Then PaintHelper()
				End If
			Else
                ButtonPush = False
                If (ButtonPush <> ex_ButtonPush) Then PaintHelper()
			End If

		End If
	End Sub

	Protected Overrides Sub OnPaint(ByVal pevent As System.Windows.Forms.PaintEventArgs)
		MyBase.OnPaint(pevent)
		PaintHelper()
	End Sub

	Protected Overrides Sub OnResize(ByVal eventArgs As System.EventArgs)
		MyBase.OnResize(eventArgs)
		' A size change moves every edge, so the whole control is invalidated before the face is
		' redrawn.
		CallInvalidate()
		PaintHelper()
	End Sub

	Protected Overrides Sub OnStyleChanged(ByVal eventArgs As System.EventArgs)
		MyBase.OnStyleChanged(eventArgs)
		PaintHelper()
	End Sub

#End Region

	Overrides Function ToString() As String
		' Returns a fixed type name, not the caption.
		ToString = "LansaTix.Controls.ButtonSS"
	End Function

End Class
