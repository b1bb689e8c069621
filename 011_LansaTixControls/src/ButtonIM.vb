' Turns a PictureBox into a push button that draws itself in one of two modes. When Text is
' non-empty it paints a background, black or face-coloured frame, bevel lines and a centred
' caption straight onto the control through CreateGraphics. When Text is empty it only swaps the
' displayed Image between DownImage, DisabledImage and Nothing. Mouse, click, enable, resize,
' style and WM_PAINT handlers set the ButtonPush and FocusShapeVisible flags and then call
' PaintHelper. PaintHelper compares those flags with their saved ex_ copies to decide PushState,
' which picks the pressed or raised drawing. Property setters store the value, queue a repaint
' with CallInvalidate, then draw at once through PaintHelper.
Option Strict Off
Option Explicit On 
Public Class ButtonIM
	Inherits System.Windows.Forms.PictureBox
	
#Region "デフォルト値の定数"
	
	' 各プロパティーのデフォルト値の定数
	Private Const dflt_BevelWidth As Integer = 2
	''' <summary>
	''' Both image defaults are Nothing, so resetting either image property clears it instead of
	''' restoring a picture.
	''' </summary>
	Private ReadOnly dflt_DisabledImage As System.Drawing.Image = Nothing
	Private ReadOnly dflt_DownImage As System.Drawing.Image = Nothing
	Private Const dflt_Text As String = ""
	Private Const dflt_OutLine As Boolean = True
	
#End Region
#Region "変数宣言"
	
	' ボタンに用いられるプロパティー
    Private mnBevelWidth As Integer = dflt_BevelWidth
	''' <summary>
	''' Backing fields for the public properties, started from the dflt_ values above so the
	''' DefaultValue and ShouldSerilize checks match a fresh control.
	''' </summary>
	Private mnDisabledImage As System.Drawing.Image = dflt_DisabledImage
	Private mnDownImage As System.Drawing.Image = dflt_DownImage
	Private mnText As String = dflt_Text
	Private mnOutLine As Boolean = dflt_OutLine
	
	' ボタンの状態の変数
	Private MousePush As Boolean = False
	''' <summary>
	''' True while the left button is held down over an enabled control; PaintHelper turns it into
	''' PushState.
	''' </summary>
	Private ButtonPush As Boolean = False
	''' <summary>
	''' Value of ButtonPush at the last PaintHelper call that recomputed PushState; OnMouseMove also
	''' compares against it so it repaints only when the pressed state really changes.
	''' </summary>
	Private ex_ButtonPush As Boolean = False 'ButtonPushの保存
	''' <summary>
	''' Starts True, and every assignment in this class sets it True again, so the state check in
	''' PaintHelper always passes and PushState follows ButtonPush.
	''' </summary>
	Private FocusShapeVisible As Boolean = True
	Private ex_FocusShapeVisible As Boolean = False ' FocusShapeVisibleの保存
	''' <summary>
	''' False until the first PaintHelper call, which forces that call to compute PushState even
	''' though the flags still equal their saved copies.
	''' </summary>
	Private NotFirst As Boolean = False
	Private innerInvalidate As Boolean = False
	''' <summary>
	''' Decides whether the face is drawn sunken (True) or raised; ex_PushState holds its value from
	''' the start of the current PaintHelper call so a pressed-to-released change can be detected.
	''' </summary>
	Private PushState As Boolean = False
	Private ex_PushState As Boolean = False
	
	' マウスの状態の変数
	Private MouseEvent As System.Windows.Forms.MouseEventArgs
	
#End Region
	
#Region "ButtonIMクラス(呼び出し)"
	
	'*************************************************************************
	'目的      : ButtonIMのコンストラクター
	'*************************************************************************
	Public Sub New()
		' The base PictureBox must be built before InitializeComponent sets up the
		' designer-created parts.
		MyBase.New()
		
		InitializeComponent()
		
	End Sub
	
#End Region
#Region "プロパティー"
	
	'*************************************************************************
	'目的      : ボタン傾斜面の幅を戻します。
	'パラメータ: 整数
	'戻り値    : なし
	'備考      : Text が指定されている場合だけ有効(1-4)です。
	'*************************************************************************
	<System.ComponentModel.DefaultValue(dflt_BevelWidth), System.ComponentModel.Description("ボタンの傾斜面の幅 (1-4) です。Text が指定されている場合だけ有効。")> Public Property BevelWidth() As Integer
		Get
			' Returns the stored width, which the setter has already clamped to 1-4.
			BevelWidth = mnBevelWidth
		End Get
		Set(ByVal Value As Integer)
			' Out-of-range input is clamped instead of rejected: 7 becomes 4, while 0 or -3 become
			' 1.
			If Value > 4 Then
				Value = 4
			End If
			If Value <= 0 Then
				Value = 1
			End If
			mnBevelWidth = Value
			' Invalidate only queues a repaint, so PaintHelper is also called to show the new
			' bevel at once.
			CallInvalidate()
			PaintHelper()
		End Set
	End Property
	
	'*************************************************************************
	'目的      : プロパティー [BevelWidth] を標準 (デフォルト) の値に戻します。
	'パラメータ: なし
	'戻り値    : なし
	'備考      : 
	'*************************************************************************
	Public Sub ResetBevelWidth()
		mnBevelWidth = dflt_BevelWidth
		CallInvalidate()
		PaintHelper()
	End Sub
	
	'*************************************************************************
	'目的      : プロパティー [BevelWidth] をシリアライズするかどうか調べます。
	'パラメータ: なし
	'戻り値    : デフォルトの値と異なるなら True、デフォルトの値と同じであれば
	'          : False。
	'          :
	'備考      :
	'*************************************************************************
	Public Function ShouldSerilizeBevelWidth() As Boolean
		' Only a width other than 2 is written by the designer.
		ShouldSerilizeBevelWidth = (mnBevelWidth <> dflt_BevelWidth)
	End Function
	
	'*************************************************************************
	'目的      : ボタンが使用不可のときに表示されるイメージを戻します。
	'パラメータ: Image
	'戻り値    : なし
	'備考      : Text が指定されていない場合だけ有効となります。
	'*************************************************************************
	<System.ComponentModel.Description("ボタンが押下されているときに表示されるイメージです。Text が指定されていない場合だけ有効。")> Public Property DisabledImage() As System.Drawing.Image
		Get
			DisabledImage = mnDisabledImage
		End Get
		Set(ByVal Value As System.Drawing.Image)
			' The image is stored only; PaintHelper shows it later, and only while Text is empty
			' and the control is disabled.
			mnDisabledImage = Value
			CallInvalidate()
			PaintHelper()
		End Set
	End Property
	
	'*************************************************************************
	'目的      : プロパティー [Disabled] を標準 (デフォルト) の値に戻します。
	'パラメータ: なし
	'戻り値    : なし
	'備考      : 
	'*************************************************************************
	Public Sub ResetDisabledImage()
		mnDisabledImage = dflt_DisabledImage
		PaintHelper()
	End Sub
	
	'*************************************************************************
	'目的      : プロパティー [Disabled] をシリアライズするかどうか調べます。
	'パラメータ: なし
	'戻り値    : デフォルトの値と異なるなら True、デフォルトの値と同じであれば
	'          : False。
	'          :
	'備考      :
	'*************************************************************************
	Public Function ShouldSerilizeDisabledImage() As Boolean
		' Returns True whatever the image is, so the designer always writes this property.
		ShouldSerilizeDisabledImage = True
	End Function
	
	'*************************************************************************
	'目的      : ボタンが押下されているときに表示されるイメージを戻します。
	'パラメータ: Image
	'戻り値    : なし
	'備考      : Text が指定されていない場合だけ有効となります。
	'*************************************************************************
	<System.ComponentModel.Description("ボタンが押下されているときに表示されるイメージです。Text が指定されていない場合だけ有効。")> Public Property DownImage() As System.Drawing.Image
		Get
			' Shown by PaintHelper in place of the normal image while the button is pressed,
			' enabled and has no Text.
			DownImage = mnDownImage
		End Get
		Set(ByVal Value As System.Drawing.Image)
			mnDownImage = Value
			CallInvalidate()
			PaintHelper()
		End Set
	End Property
	
	'*************************************************************************
	'目的      : プロパティー [Down] を標準 (デフォルト) の値に戻します。
	'パラメータ: なし
	'戻り値    : なし
	'備考      : 
	'*************************************************************************
	Public Sub ResetDownImage()
		mnDownImage = dflt_DownImage
		PaintHelper()
	End Sub
	
	'*************************************************************************
	'目的      : プロパティー [Down] をシリアライズするかどうか調べます。
	'パラメータ: なし
	'戻り値    : デフォルトの値と異なるなら True、デフォルトの値と同じであれば
	'          : False。 
	'          :
	'備考      :
	'*************************************************************************
	Public Function ShouldSerilizeDownImage() As Boolean
		' Returns True whatever the image is, so the designer always writes this property.
		ShouldSerilizeDownImage = True
	End Function
	
	'*************************************************************************
	'目的      : ボタンが押下可能かどうかを戻します。
	'パラメータ: Boolean
	'戻り値    : なし
	'備考      : 
	'*************************************************************************
    Public Shadows Property Enabled() As Boolean
		Get
			' Shadows the base property, so code holding the control as a base type skips this
			' setter; OnEnabledChanged swaps the image and repaints in either case.
			Enabled = MyBase.Enabled
		End Get
		Set(ByVal Value As Boolean)
			' When the value actually changes, this raises OnEnabledChanged, which swaps the image
			' and repaints before the lines below run.
			MyBase.Enabled = Value
			
			If Value = False Then
				If Not Image Is DisabledImage Then MyBase.Image = Image
			Else
				' Enabling clears the image, because the enabled, released face in image mode
				' shows no picture.
				If Not Image Is Nothing Then Image = Nothing
			End If
			CallInvalidate()
			PaintHelper()
		End Set
	End Property
	
	'*************************************************************************
	'目的      : ボタンに表示されるイメージを戻します。
	'パラメータ: Image
	'戻り値    : なし
	'備考      : 
	'*************************************************************************
	<System.ComponentModel.Description(""), System.ComponentModel.Browsable(False)> Public Shadows Property Image() As System.Drawing.Image
		Get
			' Hidden from the property grid because PaintHelper and the Enabled logic set the
			' image themselves; it reads and writes the base image directly.
			Image = MyBase.Image
		End Get
		Set(ByVal Value As System.Drawing.Image)
			MyBase.Image = Value
		End Set
	End Property
	
	'*************************************************************************
	'目的      : ボタンに表示される文字列を返します。
	'パラメータ: なし
	'戻り値    : String
	'備考      : 
	'*************************************************************************
	<System.ComponentModel.Description("見出しとして表示される文字列 (Text) です。"), System.ComponentModel.DefaultValue(""), System.ComponentModel.Browsable(True)> Public Overloads Property Text() As String
		Get
			' The caption is kept in mnText, not in the base Text, and PaintHelper reads it
			' through this property to choose text mode or image mode.
			Text = mnText
		End Get
		Set(ByVal Value As String)
			mnText = Value
			CallInvalidate()
			PaintHelper()
		End Set
	End Property
	
	'*************************************************************************
	'目的      : プロパティー [Caption] を標準 (デフォルト) の値(空文字)に戻します。
	'パラメータ: なし
	'戻り値    : なし
	'備考      : 
	'*************************************************************************
	Public Overloads Overrides Sub ResetText()
		' Clears both the base text and the caption field, so the control falls back to image mode
		' on the next paint.
		MyBase.ResetText()
		mnText = ""
		PaintHelper()
	End Sub
	
	'*************************************************************************
	'目的      : プロパティー [Caption] をシリアライズするかどうか調べます。
	'パラメータ: なし
	'戻り値    : デフォルトの値と異なるなら True、デフォルトの値と同じであれば
	'          : False。
	'          :
	'備考      :
	'*************************************************************************
	Public Function ShouldSerilizeText() As Boolean
		' Returns True whatever the text is, so the caption is always written by the designer.
		ShouldSerilizeText = True
	End Function
	
	'*************************************************************************
	'目的      : 黒い境界線を持つかどうかを返します。
	'パラメータ: Boolean
	'戻り値    : なし
	'備考      : Text が指定されている場合だけ有効となります。
	'*************************************************************************
	<System.ComponentModel.Description("枠として黒い境界線を付けるかどうかの指定です。Text が指定されている場合だけ有効。"), System.ComponentModel.DefaultValue(dflt_OutLine)> Public Property OutLine() As Boolean
		Get
			' Read only in text mode; when False and FocusShapeVisible is also False, a frame in
			' the back colour is drawn instead of a black one.
			OutLine = mnOutLine
		End Get
		Set(ByVal Value As Boolean)
			mnOutLine = Value
			CallInvalidate()
			PaintHelper()
		End Set
	End Property
	
	'*************************************************************************
	'目的      : プロパティー [OutLine] を標準 (デフォルト) の値に戻します。
	'パラメータ: なし
	'戻り値    : なし
	'備考      : 
	'*************************************************************************
	Public Sub ResetOutLine()
		mnOutLine = dflt_OutLine
		PaintHelper()
	End Sub
	
	'*************************************************************************
	'目的      : プロパティー [OutLine] をシリアライズするかどうか調べます。
	'パラメータ: なし
	'戻り値    : デフォルトの値と異なるなら True、デフォルトの値と同じであれば
	'          : False。
	'          :
	'備考      :
	'*************************************************************************
	Public Function ShouldSerilizeOutLine() As Boolean
		' Only False, which is not the default, gets serialized.
		ShouldSerilizeOutLine = (mnOutLine <> dflt_OutLine)
	End Function
	
#End Region
#Region "メソッド"
	
	'*************************************************************************
	'目的      : Button Click イベントを強制的に発生させます。
	'パラメータ: なし
	'戻り値    : なし
	'備考      :
	'          :
	'*************************************************************************
	Public Sub PerformClick()
		' A disabled or hidden button ignores the call and raises no Click.
		If Enabled Then
			If Me.Visible = False Then
				Exit Sub
			End If
			' Draws the pressed face, raises Click, then draws the released face, so the user
			' briefly sees the button go down.
			FocusShapeVisible = True
			ButtonPush = True
			PaintHelper()
			' Calls the base OnClick directly, skipping the override's left-button check on
			' MouseEvent; the Click event it raises also runs ButtonIM_Click, which repaints
			' again.
			MyBase.OnClick(Nothing)
			FocusShapeVisible = True
			ButtonPush = False
			PaintHelper()
		End If
	End Sub
	
	'*************************************************************************
	'目的      : コントロールを無効化して再描画させます。
	'パラメータ: なし
	'戻り値    : なし
	'備考      :
	'          :
	'*************************************************************************
	Private Sub CallInvalidate()
		' Wraps Invalidate with innerInvalidate set to True for the length of the call.
		innerInvalidate = True
		Invalidate()
		innerInvalidate = False
	End Sub
	
	'*************************************************************************
	'目的      : ボタンのプロパティー変更により,
	'パラメータ: なし
	'戻り値    : なし
	'備考      :ボタンのコントロール描画を行います。
	'          :
	'*************************************************************************
	Private Sub PaintHelper()
        ' Central painter called by every handler and setter. It recomputes PushState from the
        ' flags, then draws either in text mode (background, frame, bevel, caption) or sets the
        ' image for image mode.
        Dim _BevelWidth As Integer
        Dim _FaceBrush As Pen
        Dim _G As System.Drawing.Graphics = Nothing
		
		' Clamps again to 1-4 so the bevel loops below always run at least once and never more
		' than four times.
		_BevelWidth = mnBevelWidth
		If _BevelWidth > 4 Then
			_BevelWidth = 4
		End If
		If _BevelWidth <= 0 Then
			_BevelWidth = 1
		End If
		
		' 汎用ペンの作成
		_FaceBrush = New Pen(BackColor, 1)
		
		' Saved before PushState is recomputed so the release check below can compare old and new
		' values.
		ex_PushState = PushState

		' ボタンがマウスカーソルの影響を受けたときなどに,
		' ボタンの描画を行う
		If NotFirst Then
			' When neither flag has changed since the last recompute, PushState is kept and the
			' code jumps straight to drawing.
			If ButtonPush = ex_ButtonPush Then
				If FocusShapeVisible = ex_FocusShapeVisible Then
					GoTo UPPER
				End If
			End If
		End If
		' コントロールがフォーカスを受け取っていれば
		NotFirst = True
        ' Records the flags this call acted on for the comparison on the next call.
        ex_ButtonPush = ButtonPush
        ' スペース起動などが入っているマーク
        ex_FocusShapeVisible = FocusShapeVisible
		' PushState copies ButtonPush: True draws the sunken face, False the raised one.
		If FocusShapeVisible Then
			If ButtonPush Then
				PushState = True
			Else ' ボタンが押下されていなければ
				PushState = False
			End If
		End If
UPPER:

		'状態を見て境界を描画
		If Not ex_PushState = PushState Then
			' On a change from pressed to released, a full repaint is queued so the background
			' clears the sunken lines; a WM_PAINT then calls PaintHelper again.
			If PushState = False Then
				' ボタンをリフレッシュする
				CallInvalidate()
			End If
		End If
		
		' テキストを表示する場合
		If (Not Text Is Nothing) AndAlso Text.Length <> 0 Then
			Dim _BackBrush As Brush
			
			' 汎用ペンの作成
			_BackBrush = New SolidBrush(BackColor)
			' The Graphics object is created only in text mode; every later block that uses _G
			' checks for text too, so _G is set wherever it is used.
			_G = CreateGraphics()
			
			' ボタンに背景色を設定
			_G.FillRectangle(_BackBrush, 4, 4, Width - 7, Height - 7)
			' Fills the inside from (4,4), leaving the outer frame and bevel band to be drawn over
			' the edges.
			_BackBrush.Dispose()
			
			' フォーカスを受け取っていれば 
			If FocusShapeVisible Then
				'フォーカス用の陰線
				If _BevelWidth = 0 Then
					_G.DrawRectangle(_FaceBrush, 2, 2, Width - 5, Height - 5)
				End If

				'フォーカス用の実線
				_G.DrawRectangle(_FaceBrush, 2, 2, Width - 5, Height - 5)
			End If
		Else
            ' In image mode a disabled button shows DisabledImage; the enabled case is handled
            ' further down.
            If (Not Enabled) AndAlso (Not Image Is DisabledImage) Then
                Image = DisabledImage
            End If
		End If

        ' Text mode draws a 1-pixel frame on the outer edge of the control, from (0,0) to
        ' (Width-1, Height-1).
        If (Not Text Is Nothing) AndAlso (Text.Length <> 0) Then
            ' Black when OutLine is set or focus is shown; because FocusShapeVisible stays True in
            ' this class, the black frame is the one that gets drawn.
            If mnOutLine OrElse FocusShapeVisible Then
                ' 黒い境界線を作る
                Dim _OutLineBrush As New Pen(Color.Black, 1)

                '黒枠描画
                _G.DrawRectangle(_OutLineBrush, 0, 0, Width - 1, Height - 1)

                ' 汎用ペンを解放
                _OutLineBrush.Dispose()
            ElseIf Not FocusShapeVisible Then
                ' コントロール枠描画
                _G.DrawRectangle(_FaceBrush, 0, 0, Width - 1, Height - 1)
            End If
        End If
		
		'BevelWidth が0より大きい場合、傾斜を描画する
		If (Not Text Is Nothing) AndAlso Text.Length <> 0 Then
            ' 汎用ペンの作成
            Dim _hiLightBrush As Pen = New Pen(Color.Gray, 1)
			
			' Bottom and right edges. Raised: gray shadow lines stepping inward; for BevelWidth 2
			' and Height 30 the horizontal lines are at y=28 and y=27. Pressed: the same rows are
			' drawn in the back colour to erase the shadow.
			If _BevelWidth >= 1 Then
				If PushState = True Then 'ボタンが押されている場合
					For i As Integer = 1 To _BevelWidth
						' 下線 / 右線の描画
						_G.DrawLine(_FaceBrush, _BevelWidth + 1, Height - 1 - i, Width - 2, Height - 1 - i)
                        _G.DrawLine(_FaceBrush, Width - 1 - i, _BevelWidth + 1, Width - 1 - i, Height - 2)
                    Next i
                Else
                    For i As Integer = 1 To _BevelWidth
                        ' 下線 / 右線の描画
                        _G.DrawLine(_hiLightBrush, i, Height - 1 - i, Width - 2, Height - 1 - i)
                        _G.DrawLine(_hiLightBrush, Width - 1 - i, i, Width - 1 - i, Height - 2)
                    Next i
                End If
            End If
            ' Disposed in text mode whether or not any lines were drawn.
            _hiLightBrush.Dispose()
        ElseIf Enabled Then
            ' In image mode, when enabled, a pressed button shows DownImage and a released one
            ' shows no image.
            If PushState = True Then
                If Not Image Is DownImage Then
                    Image = DownImage
                End If
            Else
                If Not Image Is Nothing Then
                    Image = Nothing
                End If
            End If
        End If
		
		' Text が設定されている場合に描画
        If (Not mnText Is Nothing) AndAlso mnText.Length <> 0 Then
			' Draws the caption only when mnText is non-empty.
			Dim _Font As System.Drawing.Font
            Dim _ForePen As Pen
            Dim _Caption As System.Drawing.RectangleF
			Dim sf As System.Drawing.StringFormat
            Dim _ForeBrush As Brush

            ' 汎用ペンの作成
            If Enabled Then
                _ForePen = New Pen(ForeColor, 1)
                _ForeBrush = New SolidBrush(ForeColor)
            Else
                ' A disabled button draws its caption in gray instead of ForeColor.
                _ForePen = New Pen(Color.Gray, 1)
                _ForeBrush = New SolidBrush(Color.Gray)
            End If
			
			' 見出しを表示
			_Caption = New System.Drawing.RectangleF(0, 0, Width + 5, Height + 2)
			' Offsets the (Width+5)x(Height+2) text box. Raised, it starts at (-2,0), so the
			' centre is (Width/2+0.5, Height/2+1). Pressed with bevel 2 it starts at (0,2), so the
			' caption moves 2 pixels right and 2 down.
			If PushState = True Then
                _Caption.Offset(_BevelWidth - 2, _BevelWidth)
			Else
				_Caption.Offset(-2, 0)
			End If

			_Font = Font
			' NoWrap keeps the caption on one line, centred both ways in the offset box.
			sf = New System.Drawing.StringFormat(System.Drawing.StringFormatFlags.NoWrap)
			sf.Alignment = System.Drawing.StringAlignment.Center
			sf.LineAlignment = System.Drawing.StringAlignment.Center
            ' Draws with the brush; the pen created above is disposed without being used for
            ' drawing.
            _G.DrawString(mnText, _Font, _ForeBrush, _Caption, sf)
			_ForePen.Dispose()
			_ForeBrush.Dispose()
			sf.Dispose()
		End If
		
		' 見出しが表示されている場合、傾斜の設定
        If (Not Text Is Nothing) AndAlso Text.Length <> 0 Then
            ' 汎用ペンの作成
            Dim faceBrush As Pen = New Pen(Color.White, 1)
            ' Top and left edges: white lines make the face look raised; gray lines make it look
            ' sunken when pressed.
            Dim hiLightBrush As Pen = New Pen(Color.Gray, 1)
			
			'境界線の表示
			If _BevelWidth >= 1 Then
				' Pressed lines run the full span to Width-2 and Height-2; raised lines shorten by
				' i at each step so they meet the bottom-right shadow at a diagonal.
				If PushState = True Then
					'会点時の境界線の表示
					For i As Integer = 1 To _BevelWidth
						_G.DrawLine(hiLightBrush, i, i, Width - 2, i)
                        _G.DrawLine(hiLightBrush, i, i, i, Height - 2)
                    Next i
                Else
                    '未会点時の境界線の表示
                    For i As Integer = 1 To _BevelWidth
                        ' 左上
                        _G.DrawLine(faceBrush, i, i, Width - 2 - i, i)
                        _G.DrawLine(faceBrush, i, i, i, Height - 2 - i)
                    Next i
                End If
            End If
			' 汎用ペンの解放
            faceBrush.Dispose()
            hiLightBrush.Dispose()
        End If
		
		' 汎用ペンの解放
		_FaceBrush.Dispose()
		' _G stays Nothing in image mode, hence the check before disposing it.
		If Not _G Is Nothing Then _G.Dispose()
	End Sub
	
	'*************************************************************************
	'目的      : Button Click イベントを発生させます。
	'パラメータ: なし
	'戻り値    : なし
	'備考      : 左ボタンでクリックされた場合だけ発生させます。
	'          :
	'*************************************************************************
	Protected Overrides Sub OnClick(ByVal eventArgs As System.EventArgs)
		' Raises Click only when the last recorded mouse press used the left button; MouseEvent is
		' stored by OnMouseDown.
		If MouseEvent.Button = System.Windows.Forms.MouseButtons.Left Then
            MyBase.OnClick(eventArgs)
			' Clears the pressed flag and redraws the raised face after the Click handlers have
			' run.
			FocusShapeVisible = True
			ButtonPush = False
			PaintHelper()
		End If
	End Sub

    ''' <summary>
    ''' Repaints after every Click event, including the ones raised by PerformClick.
    ''' </summary>
    Private Sub ButtonIM_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Click
        PaintHelper()
    End Sub

    '*************************************************************************
    'Procedure : OnEnabledChanged
    'Overview  : Paints the button custom control when its "Enabled"
    '            attribute value changes
    'Input     :
    'Output    :
    'Note      :
    '*************************************************************************
    Protected Overrides Sub OnEnabledChanged(ByVal eventArgs As System.EventArgs)
        ' Calls the base first so EnabledChanged subscribers run before the image swap and
        ' repaint.
        MyBase.OnEnabledChanged(eventArgs)

        ' Disabling also clears ButtonPush so the button cannot stay drawn as pressed.
        If Not Enabled Then
            ButtonPush = False
            If Not Image Is DisabledImage Then
                Image = DisabledImage
            End If
        Else
            If Not Image Is Nothing Then Image = Nothing
        End If
        'Paint
        PaintHelper()
    End Sub
	
	'*************************************************************************
	'目的      : WM_PAINT 受信時に描画を行います。
	'パラメータ: Message
	'戻り値    : なし
	'備考      :
	'          :
	'*************************************************************************
	Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
		' The base handles the message first, then after WM_PAINT (&HF) the custom drawing goes on
		' top of what the PictureBox painted.
		MyBase.WndProc(m)

        If m.Msg = &HF Then
            PaintHelper()
        End If
	End Sub
	
	'*************************************************************************
	'目的      : MouseDownイベント発生時に描画を行います。
	'パラメータ: MouseDown
	'戻り値    : なし
	'備考      :
	'          :
	'*************************************************************************
    Protected Overrides Sub OnMouseDown(ByVal mEvent As System.Windows.Forms.MouseEventArgs)
		' Kept for OnClick, which checks which button caused the click.
		MouseEvent = mEvent
        ' Marks that a button is held, which enables press tracking in OnMouseMove.
        MyBase.OnMouseDown(mEvent)
        MousePush = True
        'OnMouseDown のイベント引数が Empty の場合、押されたキーは記録されない…orz
        If mEvent.Equals(System.EventArgs.Empty) Then
        ElseIf Enabled AndAlso (mEvent.Button And MouseButtons.Left) = MouseButtons.Left Then
            ' Only a left press on an enabled control sets the pressed state; other buttons still
            ' set MousePush.
            ButtonPush = True
		End If
        ' Repaints so the face goes down as soon as the button is pressed.
        PaintHelper()
	End Sub
	
	'*************************************************************************
	'目的      : MouseUpイベント発生時に描画を行います。
	'パラメータ: MouseUp
	'戻り値    : なし
	'備考      :
	'          :
	'*************************************************************************
    Protected Overrides Sub OnMouseUp(ByVal mEvent As System.Windows.Forms.MouseEventArgs)
        ' Any button release clears both flags and redraws the raised face.
        MyBase.OnMouseUp(mEvent)
		MousePush = False
		ButtonPush = False
		PaintHelper()
	End Sub
	
	'*************************************************************************
	'目的      : MouseMoveイベント発生時、カーソル位置の計算と、描画うぃを行います。
	'パラメータ: MouseMove
	'戻り値    : なし
	'備考      :
	'          :
	'*************************************************************************
    Protected Overrides Sub OnMouseMove(ByVal mEvent As System.Windows.Forms.MouseEventArgs)
        ' While a button is held, moving off the control releases the face and moving back on
        ' presses it again, like a standard button.
        MyBase.OnMouseMove(mEvent)
		Dim x As Integer = mEvent.X
		Dim y As Integer = mEvent.Y
		If MousePush = True Then
            'OnMouseMove のイベント引数が Empty の場合、押されたボタンは記録されない…orz
            If mEvent.Equals(System.EventArgs.Empty) Then
                Exit Sub
            End If
			' Inside means 0 <= x < Width and 0 <= y < Height; for example x = Width counts as
			' outside and releases the face.
			If x >= 0 AndAlso x < Width AndAlso y >= 0 AndAlso y < Height Then
                ' Re-pressing needs the left button held and the control enabled.
                If (Enabled AndAlso (mEvent.Button And MouseButtons.Left) = MouseButtons.Left) Then
                    ButtonPush = True
                    '状態が変化したときのみ描画
                    If Not ButtonPush = ex_ButtonPush Then
                        PaintHelper()
                    End If
                End If
            Else
                ' Leaving the area releases the face but keeps MousePush set, so coming back
                ' presses it again.
                ButtonPush = False
                If Not ButtonPush = ex_ButtonPush Then
                    PaintHelper()
                End If
            End If
        End If
    End Sub
	
	'*************************************************************************
	'目的      : Paintを行います。
	'パラメータ: PaintEventArgs
	'戻り値    : なし
	'備考      :
	'          :
	'*************************************************************************
    Protected Overrides Sub OnPaint(ByVal pevent As System.Windows.Forms.PaintEventArgs)
        ' The base paints first and the custom drawing is then laid on top of it.
        MyBase.OnPaint(pevent)
        PaintHelper()
    End Sub
	
	'*************************************************************************
	'目的      : サイズ変更時に再描画を行います。
	'パラメータ: EventArgs
	'戻り値    : なし
	'備考      :
	'          :
	'*************************************************************************
    Protected Overrides Sub OnResize(ByVal eventArgs As System.EventArgs)
        ' All drawing coordinates depend on Width and Height, so the whole control is invalidated
        ' and then redrawn at the new size.
        MyBase.OnResize(eventArgs)
        CallInvalidate()
        PaintHelper()
    End Sub
	
	'*************************************************************************
	'目的      : StyleChangedが発生したときPaintHelperを発生します。
	'パラメータ: なし
	'戻り値    : なし
	'備考      : スタイルを含む Picturebox 作成時
	'          :
	'*************************************************************************
	Protected Overrides Sub OnStyleChanged(ByVal eventArgs As System.EventArgs)
        MyBase.OnStyleChanged(eventArgs)
        ' Redraws after a style change, once the base has handled it.
        PaintHelper()
    End Sub
	
	'*************************************************************************
	'目的      : String を返します。
	'パラメータ: なし
	'戻り値    : なし
	'備考      :
	'          :
	'*************************************************************************
	Overrides Function ToString() As String
		' Returns a fixed type name that does not include the caption.
		Return "LansaTix.Controls.ButtonIM"
	End Function
	
#End Region
End Class
