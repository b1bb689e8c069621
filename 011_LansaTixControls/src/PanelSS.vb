' Extends a WinForms Panel to draw its own caption, a one-pixel black outline and two bevel frames
' onto its surface, but only while BorderStyle is None. Every drawing step goes through
' PaintHelper, which draws with CreateGraphics rather than a PaintEventArgs Graphics. PaintHelper
' runs from OnPaint, again after each WM_PAINT in WndProc, and on resize, on enabled change and
' after each property setter. A setter stores the value, queues a repaint through CallInvalidate
' and then draws at once. The Shift-JIS helpers at the end count characters as one or two bytes;
' PaintHelper uses LenWid to choose whether the caption may wrap.
#Region "Imports"
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Text
#End Region


Public Class PanelSS
    Inherits Panel

    ''' <summary>
    ''' Container created by InitializeComponent and released in Dispose; nothing else is added to
    ''' it in this class.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

#Region "[ Constructor ]"
    ''' <summary>
    ''' Runs InitializeComponent before any property is touched, so components exists by the time
    ''' Dispose can run.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        InitializeComponent()

        ' TabStop プロパティを既定値([False])にする
        Me.TabStop = False

    End Sub
#End Region

#Region "[ Component Designer generated code ]"
    ''' <summary>
    ''' Releases the component container only on an explicit dispose (disposing True). It always
    ''' chains to the Panel base so the window handle is freed in either case.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
      Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub
#End Region

#Region "[ Fields (TextAlign) ]"
    ''' <summary>
    ''' MiddleCenter is the default. It is shared by the DefaultValue attribute, ResetTextAlign and
    ''' ShouldSerilizeTextAlign, so all three agree on what counts as unchanged.
    ''' </summary>
    Private Const dflt_TextAlign As ContentAlignment = ContentAlignment.MiddleCenter
    Private mnTextAlign As ContentAlignment = dflt_TextAlign
#End Region

#Region "[ TextAlign Property ]"
    ''' <summary>
    ''' 見出しとして表示される文字列 (Text) をどう配置するかの指定です。BorderStyle が None の場合だけ有効。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("見出しとして表示される文字列 (Text) をどう配置するかの指定です。BorderStyle が None の場合だけ有効。")> _
       <DefaultValue(dflt_TextAlign)> _
    Public Property TextAlign() As ContentAlignment
        Get
            Return mnTextAlign
        End Get
        Set(ByVal Value As ContentAlignment)
            ' Values outside the nine named ContentAlignment members fall to the Case Else
            ' branches in PaintHelper and leave the StringFormat alignment unset.
            mnTextAlign = Value
            CallInvalidate()
            PaintHelper()
        End Set
    End Property

    ' -----------------------------------------------------------------------

    ''' <summary> [ TextAlign ] プロパティの既定値を設定する手続きです。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ResetTextAlign()
        ' Restores the default and redraws at once, without first queuing a repaint through
        ' CallInvalidate.
        mnTextAlign = dflt_TextAlign
        PaintHelper()

    End Sub

    ' -----------------------------------------------------------------------

    ''' <summary> [ TextAlign ] プロパティが既定値から変更されているかを識別する機能です。
    ''' </summary>
    ''' <returns>既定値から変更されている場合に [True]</returns>
    ''' <remarks></remarks>
    Public Function ShouldSerilizeTextAlign() As Boolean
        ' True only when the alignment differs from MiddleCenter.
        Return (mnTextAlign <> dflt_TextAlign)

    End Function

#End Region

#Region "[ Fields (BevelInner) ]"
    ''' <summary>
    ''' The inner bevel is off by default and the outer bevel is Raised, so a fresh panel shows a
    ''' single raised frame one pixel inside the outline.
    ''' </summary>
    Private Const dflt_BevelInner As BevelStyle = BevelStyle.None
    Private mnBevelInner As BevelStyle = dflt_BevelInner
#End Region

#Region "[ BevelInner Property ]"
    ''' <summary>
    ''' 内側の傾斜に関するスタイルの指定です。BorderStyle が None の場合だけ有効。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("内側の傾斜に関するスタイルの指定です。BorderStyle が None の場合だけ有効。")> _
       <DefaultValue(dflt_BevelInner)> _
    Public Property BevelInner() As BevelStyle
        Get
            Return mnBevelInner
        End Get
        Set(ByVal Value As BevelStyle)
            mnBevelInner = Value
            CallInvalidate()
            PaintHelper()
        End Set
    End Property

    ' -----------------------------------------------------------------------

    ''' <summary> [ BevelInner ] プロパティの既定値を設定する手続きです。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ResetBevelInner()
        mnBevelInner = dflt_BevelInner
        CallInvalidate()
        PaintHelper()

    End Sub

    ' -----------------------------------------------------------------------

    ''' <summary> [ BevelInner ] プロパティが既定値から変更されているかを識別する機能です。
    ''' </summary>
    ''' <returns>既定値から変更されている場合に [True]</returns>
    ''' <remarks></remarks>
    Public Function ShouldSerilizeBevelInner() As Boolean
        Return (mnBevelInner <> dflt_BevelInner)

    End Function

#End Region

#Region "[ Fields (BevelOuter) ]"
    ''' <summary>
    ''' A Raised outer bevel draws white along the top and left and gray along the bottom and right,
    ''' one pixel in from the edge.
    ''' </summary>
    Private Const dflt_BevelOuter As BevelStyle = BevelStyle.Raised
    Private mnBevelOuter As BevelStyle = dflt_BevelOuter
#End Region

#Region "[ BevelOuter Property ]"
    ''' <summary>
    ''' 外側の傾斜に関するスタイルの指定です。BorderStyle が None の場合だけ有効。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("外側の傾斜に関するスタイルの指定です。BorderStyle が None の場合だけ有効。")> _
       <DefaultValue(dflt_BevelOuter)> _
    Public Property BevelOuter() As BevelStyle
        Get
            Return mnBevelOuter
        End Get
        Set(ByVal Value As BevelStyle)
            mnBevelOuter = Value
            CallInvalidate()
            PaintHelper()
        End Set
    End Property

    ' -----------------------------------------------------------------------

    ''' <summary> [ BevelOuter ] プロパティの既定値を設定する手続きです。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ResetBevelOuter()
        mnBevelOuter = dflt_BevelOuter
        CallInvalidate()
        PaintHelper()

    End Sub

    ' -----------------------------------------------------------------------

    ''' <summary> [ BevelOuter ] プロパティが既定値から変更されているかを識別する機能です。
    ''' </summary>
    ''' <returns>既定値から変更されている場合に [True]</returns>
    ''' <remarks></remarks>
    Public Function ShouldSerilizeBevelOuter() As Boolean
        Return (mnBevelOuter <> dflt_BevelOuter)

    End Function

#End Region

#Region "[ Fields (BorderWidth) ]"
    ''' <summary>
    ''' Gap in pixels between the outer and inner bevels; PaintHelper places the inner bevel at this
    ''' value plus 2.
    ''' </summary>
    Private Const dflt_BorderWidth As Integer = 2
    Private mnBorderWidth As Integer = dflt_BorderWidth
#End Region

#Region "[ BorderWidth Property ]"
    ''' <summary>
    ''' 外側と内側の二つの傾斜の間隔です。BorderStyle が None の場合だけ有効。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue(dflt_BorderWidth)> _
    <Description("外側と内側の二つの傾斜の間隔です。BorderStyle が None の場合だけ有効。")> _
    Public Property BorderWidth() As Integer
        Get
            Return mnBorderWidth
        End Get
        Set(ByVal Value As Integer)
            ' Clamps the value so the inner bevel stays inside the control. With Height 30, Width
            ' 100 and Value 20, the result is 20 >= 15, so 14; then 14 < 50 is kept. A negative
            ' value, or a control 1 pixel high (1 \ 2 - 1 = -1), ends at 0.
            Dim lnFocusValue As Integer
            lnFocusValue = Value
            '垂直方向に対するサイズ調整
            If lnFocusValue >= Me.Height \ 2 Then
                lnFocusValue = Me.Height \ 2 - 1
            End If
            '水平方向に対するサイズ調整
            If lnFocusValue >= Me.Width \ 2 Then
                lnFocusValue = Me.Width \ 2 - 1
            End If
            '負の数に対するサイズ調整
            If lnFocusValue < 0 Then
                lnFocusValue = 0
            End If
            ' The clamp uses the size at the moment of setting; a later resize does not rewrite
            ' this field, which is why PaintHelper clamps it again.
            mnBorderWidth = lnFocusValue
            ' ControlStyles.AllPaintingInWmPaintの設定は行わない
            CallInvalidate()
            PaintHelper()

        End Set
    End Property

    ' -----------------------------------------------------------------------

    ''' <summary> [ BorderWidth ] プロパティの既定値を設定する手続きです。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ResetBorderWidth()
        mnBorderWidth = dflt_BorderWidth
        CallInvalidate()
        PaintHelper()

    End Sub

    ' -----------------------------------------------------------------------

    ''' <summary> [ BorderWidth ] プロパティが既定値から変更されているかを識別する機能です。
    ''' </summary>
    ''' <returns>既定値から変更されている場合に [True]</returns>
    ''' <remarks></remarks>
    Public Function ShouldSerilizeBorderWidth() As Boolean
        Return (mnBorderWidth <> dflt_BorderWidth)

    End Function

#End Region

#Region "[ Fields (Text) ]"
    ''' <summary>
    ''' The caption is kept in its own field because Text shadows Control.Text. Code that reads Text
    ''' through a Control or Panel reference gets the base value, not this one.
    ''' </summary>
    Private Const dflt_Text As String = ""
    Private mnText As String = String.Empty
#End Region

#Region "[ Text Property ]"
    ''' <summary>
    ''' 見出しとして表示される文字列 (Text) です。BorderStyle が None の場合だけ有効。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue(dflt_Text)> _
    <BrowsableAttribute(True)> _
    <Description("見出しとして表示される文字列 (Text) です。BorderStyle が None の場合だけ有効。")> _
    Public Shadows Property Text() As String
        Get
            Return mnText
        End Get
        Set(ByVal Value As String)
            ' No null check is made. A Nothing caption compares equal to String.Empty in the VB <>
            ' test in PaintHelper, so nothing is drawn.
            mnText = Value
            ' 文字列描画だけでなく、親コントロールの呼び出しも必須のため
            ' ControlStyles.AllPaintingInWmPaintの設定は行わない
            CallInvalidate()
            PaintHelper()
        End Set
    End Property

    ' -----------------------------------------------------------------------

    ''' <summary> [ Text ] プロパティの既定値を設定する手続きです。
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub ResetText()
        ' Clears both the base Control.Text and the shadowing caption field, because the two are
        ' stored separately.
        MyBase.ResetText()
        mnText = ""
        PaintHelper()
    End Sub

    ' -----------------------------------------------------------------------

    ''' <summary> [ Text ] プロパティが既定値から変更されているかを識別する機能です。
    ''' </summary>
    ''' <returns>既定値から変更されている場合に [True]</returns>
    ''' <remarks></remarks>
    Public Function ShouldSerilizeText() As Boolean
        ' Reports True whatever the caption holds, so the caption is treated as changed even when
        ' it is empty.
        Return True

    End Function

#End Region

#Region "[ Fields (OutLine) ]"
    ''' <summary>
    ''' The outline is on by default; it is drawn first in PaintHelper, so the bevel lines, which
    ''' start one pixel in, never cover it.
    ''' </summary>
    Private Const dflt_OutLine As Boolean = True
    Private mnOutLine As Boolean = dflt_OutLine
#End Region

#Region "[ OutLine Property ]"
    ''' <summary>
    ''' 枠として黒い境界線を付けるかどうかの指定です。BorderStyle が None の場合だけ有効。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("枠として黒い境界線を付けるかどうかの指定です。BorderStyle が None の場合だけ有効。")> _
           <DefaultValue(dflt_OutLine)> _
    Public Property OutLine() As Boolean
        Get
            Return mnOutLine
        End Get
        Set(ByVal Value As Boolean)
            mnOutLine = Value
            ' クライアント領域のサイズ変更が伴わないためInvalidateの呼び出しは必須ではないため
            ' ControlStyles.AllPaintingInWmPaintの設定は行わない
            CallInvalidate()
            PaintHelper()
        End Set
    End Property

    ' -----------------------------------------------------------------------

    ''' <summary> [ OutLine ] プロパティの既定値を設定する手続きです。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ResetOutLine()
        mnOutLine = dflt_OutLine
        ' Redraws without queuing a repaint. Turning the outline back on draws it straight away,
        ' while clearing an outline is left to the next paint.
        PaintHelper()
    End Sub

    ' -----------------------------------------------------------------------

    ''' <summary> [ OutLine ] プロパティが既定値から変更されているかを識別する機能です。
    ''' </summary>
    ''' <returns>既定値から変更されている場合に [True]</returns>
    ''' <remarks></remarks>
    Public Function ShouldSerilizeOutLine() As Boolean
        ' Compares against the negated default, so it is True exactly when the outline has been
        ' turned off.
        Return (mnOutLine = Not (dflt_OutLine))

    End Function

#End Region

#Region "[ Fields (CallInvalidate) ]"
    ''' <summary>
    ''' Neither flag is read anywhere in this class; innerInvalidate is only raised and lowered
    ''' around the Invalidate call.
    ''' </summary>
    Private NotFirst As Boolean = False
    Private innerInvalidate As Boolean = False
#End Region

#Region "[ CallInvalidate Method ]"
    ''' <summary>
    ''' Invalidate only queues a WM_PAINT; the surface is repainted later, and WndProc then calls
    ''' PaintHelper again to put the custom drawing back.
    ''' </summary>
    Private Sub CallInvalidate()
        innerInvalidate = True
        Me.Invalidate()
        innerInvalidate = False
    End Sub
#End Region

#Region "[ PaintHelper Method ]"
    ' 描画ロジック
    Private Sub PaintHelper()
        '枠線の表示
        If mnOutLine AndAlso (BorderStyle = System.Windows.Forms.BorderStyle.None) Then
            ' Every drawing step in PaintHelper requires BorderStyle None; with FixedSingle or
            ' Fixed3D the panel shows only what the base Panel paints.
            Dim oPen As New Pen(Color.Black, 1)
            Dim oLineGfx As Graphics = Me.CreateGraphics()
            ' Width - 1 and Height - 1 keep the right and bottom edges inside the client area. A
            ' 100 by 40 panel gets a rectangle covering pixels 0 to 99 across and 0 to 39 down.
            oLineGfx.DrawRectangle(oPen, 0, 0, Me.Width - 1, Me.Height - 1)
            oLineGfx.Dispose()
            oPen.Dispose()
        End If
        '文字の表示
        If mnText <> String.Empty AndAlso (BorderStyle = System.Windows.Forms.BorderStyle.None) Then
            ' The caption is drawn in ForeColor when enabled and in gray when disabled, so
            ' OnEnabledChanged must redraw for the color to follow the state.
            Dim oBrush As Brush
            Dim oFont As Font
            Dim oFrCol As Pen
            Dim oRect As RectangleF
            Dim oSF As StringFormat
            If Me.Enabled = True Then
                oFrCol = New Pen(Me.ForeColor, 1)
                oBrush = New SolidBrush(Me.ForeColor)
            Else
                oFrCol = New Pen(Color.Gray, 1)   '枠を決定
                oBrush = New SolidBrush(Color.Gray)
            End If

            ' The layout rectangle is wider and taller than the control and shifted 2 pixels left.
            ' For 100 by 40 it runs from x -2 to 103 and from y 0 to 42, letting near-aligned text
            ' start slightly left of the edge.
            oRect = New RectangleF(0, 0, Me.Width + 5, Me.Height + 2)
            oRect.Offset(-2, 0)
            oFont = Me.Font
            ' LenWid counts Shift-JIS bytes. A caption whose byte count differs from its character
            ' count, such as one double-byte character followed by "A" (2 characters, 3 bytes),
            ' gets a default StringFormat and may wrap. An all single-byte caption, such as "ABC"
            ' (3 and 3), is drawn with NoWrap.
            If mnText.Length <> LenWid(mnText) Then
                oSF = New StringFormat()
            Else
                oSF = New StringFormat(StringFormatFlags.NoWrap)
            End If

            '縦位置決定
            Select Case mnTextAlign
                '上下位置の決定
                Case ContentAlignment.BottomCenter, ContentAlignment.BottomLeft, ContentAlignment.BottomRight   '垂直方向：下（文字列開始をもって分岐）
                    ' The first Select reads only the vertical half of the alignment. Bottom maps
                    ' to Far, Middle to Center and Top to Near along the line.
                    oSF.LineAlignment = StringAlignment.Far
                Case ContentAlignment.MiddleCenter, ContentAlignment.MiddleLeft, ContentAlignment.MiddleRight   '垂直方向：中央（文字列開始をもって分岐）
                    oSF.LineAlignment = StringAlignment.Center
                Case ContentAlignment.TopCenter, ContentAlignment.TopLeft, ContentAlignment.TopRight  '垂直方向：上（文字列開始をもって分岐）
                    oSF.LineAlignment = StringAlignment.Near
                Case Else
                    ' それ以外の場合：未対応
            End Select
            '水平位置決定
            Select Case mnTextAlign
                ' The second Select reads the horizontal half, so TopRight, for example, becomes
                ' LineAlignment Near with Alignment Far.
                Case ContentAlignment.BottomCenter, ContentAlignment.MiddleCenter, ContentAlignment.TopCenter   '水平方向：中央
                    oSF.Alignment = StringAlignment.Center
                Case ContentAlignment.BottomLeft, ContentAlignment.MiddleLeft, ContentAlignment.TopLeft   '水平方向：左
                    oSF.Alignment = StringAlignment.Near
                Case ContentAlignment.BottomRight, ContentAlignment.MiddleRight, ContentAlignment.TopRight   '水平方向：右
                    oSF.Alignment = StringAlignment.Far
                Case Else
                    ' それ以外の場合：未対応
            End Select
            ' Drawing goes to a fresh Graphics from CreateGraphics. It is not clipped to the
            ' invalidated region, and it lasts only until the next repaint erases it.
            Dim gfx As Graphics = Me.CreateGraphics()
            gfx.DrawString(mnText, oFont, oBrush, oRect, oSF)
            gfx.Dispose()
            oBrush.Dispose()
            oSF.Dispose()
            oFrCol.Dispose()
        End If

        ' The bevels are drawn last, so they sit on top of any caption text that reaches the
        ' edges.
        If BorderStyle = System.Windows.Forms.BorderStyle.None Then
            Dim pwhite As New Pen(Color.White, 1)   '傾斜の色を決定
            Dim pgray As New Pen(Color.Gray, 1)
            Dim oGfx As Graphics = Me.CreateGraphics()
            ' Both bevel selects treat None, and any other value, as draw nothing.
            Select Case mnBevelOuter   '外側の傾斜の種類を決定
                Case BevelStyle.Inset
                    ' Outer Inset draws gray on the top and left and white on the bottom and
                    ' right. On a 100 by 40 panel the lines are y 1 and x 1 (gray), then y 38 and
                    ' x 98 (white).
                    oGfx.DrawLine(pgray, 1, 1, Me.Width - 2, 1)
                    oGfx.DrawLine(pgray, 1, 1, 1, Me.Height - 2)
                    oGfx.DrawLine(pwhite, 1, Me.Height - 1 - 1, Me.Width - 2, Me.Height - 1 - 1)
                    oGfx.DrawLine(pwhite, Me.Width - 1 - 1, 1, Me.Width - 1 - 1, Me.Height - 2)
                Case BevelStyle.Raised
                    oGfx.DrawLine(pwhite, 1, 1, Me.Width - 2, 1)
                    oGfx.DrawLine(pwhite, 1, 1, 1, Me.Height - 2)
                    oGfx.DrawLine(pgray, 1, Me.Height - 1 - 1, Me.Width - 2, Me.Height - 1 - 1)
                    oGfx.DrawLine(pgray, Me.Width - 1 - 1, 1, Me.Width - 1 - 1, Me.Height - 2)
                Case Else
                    ' それ以外：未対応
            End Select

            ' The stored BorderWidth is clamped again against the current size, because the panel
            ' may have shrunk since the value was set.
            Dim lnFocusValue As Integer
            lnFocusValue = mnBorderWidth
            '垂直方向に対するサイズ調整
            If lnFocusValue >= Me.Height \ 2 Then
                lnFocusValue = Me.Height \ 2 - 1
            End If
            '水平方向に対するサイズ調整
            If lnFocusValue >= Me.Width \ 2 Then
                lnFocusValue = Me.Width \ 2 - 1
            End If
            '負の数に対するサイズ調整
            If lnFocusValue < 0 Then
                lnFocusValue = 0
            End If
            Select Case mnBevelInner  '内側の傾斜の種類を決定
                Case BevelStyle.Inset
                    ' The inner frame sits at offset lnFocusValue + 2. With 2 on a 100 by 40
                    ' panel, the top and left lines run at y 4 and x 4, the bottom line at y 35
                    ' from x 4 to 94, and the right line at x 95 from y 4 to 35.
                    oGfx.DrawLine(pgray, lnFocusValue + 2, lnFocusValue + 2, Me.Width - 4 - lnFocusValue, lnFocusValue + 2)
                    oGfx.DrawLine(pgray, lnFocusValue + 2, lnFocusValue + 2, lnFocusValue + 2, Me.Height - 4 - lnFocusValue)
                    oGfx.DrawLine(pwhite, lnFocusValue + 2, Me.Height - 3 - lnFocusValue, Me.Width - 4 - lnFocusValue, Me.Height - 3 - lnFocusValue)
                    oGfx.DrawLine(pwhite, Me.Width - 3 - lnFocusValue, lnFocusValue + 2, Me.Width - 3 - lnFocusValue, Me.Height - 3 - lnFocusValue)
                Case BevelStyle.Raised
                    ' Raised swaps the pens used by Inset: white on the top and left, gray on the
                    ' bottom and right.
                    oGfx.DrawLine(pwhite, lnFocusValue + 2, lnFocusValue + 2, Me.Width - 4 - lnFocusValue, lnFocusValue + 2)
                    oGfx.DrawLine(pwhite, lnFocusValue + 2, lnFocusValue + 2, lnFocusValue + 2, Me.Height - 4 - lnFocusValue)
                    oGfx.DrawLine(pgray, lnFocusValue + 2, Me.Height - 3 - lnFocusValue, Me.Width - 4 - lnFocusValue, Me.Height - 3 - lnFocusValue)
                    oGfx.DrawLine(pgray, Me.Width - 3 - lnFocusValue, lnFocusValue + 2, Me.Width - 3 - lnFocusValue, Me.Height - 3 - lnFocusValue)
                Case Else
                    ' それ以外：未対応
            End Select
            ' The Graphics and both pens are created for each call and disposed here, so nothing
            ' is kept between draws.
            oGfx.Dispose()
            pwhite.Dispose()
            pgray.Dispose()
        End If

    End Sub
#End Region

#Region "[ OnEnabledChanged Method ]"
    ''' <summary>
    ''' Lets the base class apply its enabled-state change first, then draws the caption in the
    ''' matching color.
    ''' </summary>
    Protected Overrides Sub OnEnabledChanged(ByVal eventArgs As System.EventArgs)
        MyBase.OnEnabledChanged(eventArgs)

        '****************************************************************************************************
        '* >> 文字列描画を伴うため、独自描画ロジックの呼び出しが必須となる
        '* >> ControlStyles.AllPaintingInWmPaintの設定は行わない
        '****************************************************************************************************
        '.Enabled プロパティによる背景色の変更処理が実行されるため追加登録
        PaintHelper()
    End Sub
#End Region

#Region "[ WndProc Method ]"
    ''' <summary>
    ''' The base WndProc handles the message first, so the custom drawing lands on top of whatever
    ''' the base paint produced.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)

        Select Case m.Msg
            ' WM_PAINT reaches OnPaint inside the base call, so on each paint PaintHelper runs
            ' once there and once more here.
            Case 15   ' WM_PAINT
                ' 独自に描画した情報が保持できないため呼び出しが必須となる
                PaintHelper()
        End Select

    End Sub
#End Region

#Region "[ OnPaint Method ]"
    ''' <summary> Windows に対し、再描画すべき領域を指定した場合に発生するイベントです。 </summary>
    ''' <param name="pevent"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnPaint(ByVal pevent As System.Windows.Forms.PaintEventArgs)
        ' The PaintEventArgs Graphics is not passed on; PaintHelper gets its own Graphics through
        ' CreateGraphics.
        MyBase.OnPaint(pevent)

        '****************************************************************************************************
        '* >> コントロールが作成された Graphics オブジェクトを使用して描画する場合、OnPaint メソッドをオーバーライドする
        '* >> Graphics プロパティは、オーバーライドされた OnPaint メソッドでアクセスできない
        '* >> [Microsoft .NET Framework 開発者ガイド [Ｃ＃], VB.NET 用 .NET Framework 開発者ガイド]
        '* >>   MSDN [OnPaint メソッドを作成する] ～ [Windows コントロールの作成] ～ [カスタム コントロールの開発] ～
        '*       [Windows フォームのグラフィックス]
        '****************************************************************************************************
        PaintHelper()

    End Sub
#End Region

#Region "[ OnResize Method ]"
    ''' <summary>
    ''' Every coordinate in PaintHelper comes from Width and Height, so a resize must erase the old
    ''' frame and draw the new one.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal eventArgs As System.EventArgs)
        MyBase.OnResize(eventArgs)

        ' クライアント領域の変更が行われるため、基底の処理が必須となる
        CallInvalidate()
        PaintHelper()

    End Sub
#End Region

#Region "[ ToString Method (Object) ]"

    ''' <summary>
    ''' Returns a fixed type-name string, not the caption.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return "LansaTix.Controls.PanelSS"

    End Function

#End Region

#Region "[ BevelStyle Enum ]"
    ''' <summary>
    ''' The numeric values 0 to 2 are what the DefaultValue attributes and the designer store for
    ''' BevelInner and BevelOuter.
    ''' </summary>
    Public Enum BevelStyle
        None = 0
        Inset = 1
        Raised = 2
    End Enum
#End Region

    ''' <summary> 文字列の左から指定バイトの文字列を取得します。 </summary>
    ''' <param name="pm_LnWid">処理に必要な長さ</param>
    ''' <param name="pm_Characters">処理すべき文字列</param>
    ''' <returns >左から指定バイト分の文字列</returns>
    Private Overloads Shared Function LeftWid(ByVal pm_Characters As String _
                                                , ByVal pm_LnWid As Integer) As String
        ' LeftWid keeps characters from the left while the running byte count stays within
        ' pm_LnWid. A double-byte character that would straddle the limit becomes one space and
        ' ends the scan. Width 3 on "A", then a double-byte char, then "B" gives "A" plus that
        ' char (3 bytes). Width 3 on "AB" plus a double-byte char gives "AB ".
        Dim lsString As String = String.Empty   ' 左から pm_Wid 分の文字列
        Dim lnLen As Integer     ' 処理すべき文字列の長さ
        Dim lnPos As Integer     ' 解析中の文字列位置
        Dim lnHanCnt As Integer = 0    ' 半角文字数
        Dim lsMoziSoto As String    ' 一文字
        lnLen = pm_Characters.Length
        For lnPos = 1 To lnLen
            lsMoziSoto = L1StringAt(pm_String:=pm_Characters, pm_Pos:=lnPos)
            If IsOneByteChar(pm_String:=lsMoziSoto) Then
                ' 半角文字だった場合
                lnHanCnt += 1
                ' A single-byte character that would push the count past the limit stops the scan
                ' before it is appended.
                If lnHanCnt > pm_LnWid Then
                    ' これ以上の文字列は打ち切り
                    Exit For
                End If
                lsString = lsString & lsMoziSoto
            Else
                ' 全角文字だった場合
                lnHanCnt += 2
                ' The count already includes both bytes, so pm_LnWid + 1 means only the first byte
                ' fits: that half is replaced by a space.
                If lnHanCnt > pm_LnWid + 1 Then
                    ' これ以上の文字列は打ち切り
                    Exit For

                ElseIf lnHanCnt = pm_LnWid + 1 Then
                    ' ピッタリ
                    lsString = lsString & Space1
                    Exit For

                Else
                    ' 全角文字のときに、それの半分を取れるのなら
                    lsString = lsString & lsMoziSoto
                End If
            End If
        Next
        Return lsString
    End Function
    ''' <summary>
    ''' Returns the Shift-JIS byte count, where double-byte characters count 2 and single-byte
    ''' characters count 1.
    ''' </summary>
    Private Shared Function LenWid(ByVal pm_Characters As String) As Integer
        Return ShiftJisEncoding.GetByteCount(pm_Characters)
    End Function
    ''' <summary> 文字列の指定バイト目から以降の文字列を取得します。 </summary>
    ''' <param name="pm_Characters">処理すべき文字列</param>
    ''' <param name="pm_Wid">何バイト目から取得するかを示す長さ</param>
    ''' <returns>指定バイト目より後の文字列</returns>
    Public Shared Overloads Function MidWid(ByVal pm_Characters As String _
                                                , ByVal pm_Wid As Integer) As String
        ' MidWid, with a start position only, returns everything from the 1-based byte pm_Wid
        ' onward. A double-byte character whose second byte is exactly at pm_Wid becomes a space.
        ' With "AB", then a double-byte char, then "C": pm_Wid 3 gives that char and "C", while
        ' pm_Wid 4 gives " C".
        Dim lsString As String = String.Empty   ' 左から pm_Wid 分の文字列
        Dim lnLen As Integer     ' 処理すべき文字列の長さ
        Dim lnPos As Integer     ' 解析中の文字列位置
        Dim lnHanCnt As Integer = 0    ' 半角文字数
        Dim lsMoziSoto As String    ' 一文字
        lnLen = pm_Characters.Length
        For lnPos = 1 To lnLen
            lsMoziSoto = L1StringAt(pm_String:=pm_Characters, pm_Pos:=lnPos)
            If IsOneByteChar(pm_String:=lsMoziSoto) Then
                ' 半角文字だった場合
                lnHanCnt += 1
                ' Single-byte characters are kept once the running byte count reaches the start
                ' byte.
                If lnHanCnt >= pm_Wid Then
                    lsString = lsString & lsMoziSoto
                End If
            Else
                ' 全角文字だった場合
                lnHanCnt += 2
                ' lnHanCnt equal to pm_Wid means the start falls on the second byte of this
                ' character, so only half of it is in range.
                If lnHanCnt = pm_Wid Then
                    ' ピッタリ
                    lsString = lsString & Space1
                ElseIf lnHanCnt > pm_Wid Then
                    ' 全角文字のときに、それの半分を取れるのなら
                    lsString = lsString & lsMoziSoto
                End If
            End If
        Next
        Return lsString
    End Function
    ''' <summary> 文字列の指定バイト目から指定バイト分の文字列を取得します。 </summary>
    ''' <param name="pm_Characters">処理すべき文字列</param>
    ''' <param name="pm_Wid">何バイト目から取得するかを示す長さ</param>
    ''' <param name="pm_LnWid">取得バイト数を示す長さ</param>
    ''' <returns>指定バイト目より後の文字列</returns>
    Public Shared Overloads Function MidWid(ByVal pm_Characters As String _
                                                , ByVal pm_Wid As Integer _
                                                , ByVal pm_LnWid As Integer) As String
        ' This MidWid returns pm_LnWid bytes starting at byte pm_Wid, so the last byte kept is
        ' pm_Wid + pm_LnWid - 1. With "AB", then a double-byte char, then "C", start 2 and length
        ' 2 give "B ", because the double-byte char would end on byte 4 past the last byte, 3.
        Dim lsString As String = String.Empty   ' 左から pm_Wid 分の文字列
        Dim lnLen As Integer     ' 処理すべき文字列の長さ
        Dim lnPos As Integer     ' 解析中の文字列位置
        Dim lnHanCnt As Integer = 0    ' 半角文字数
        Dim lsMoziSoto As String    ' 一文字
        lnLen = pm_Characters.Length
        For lnPos = 1 To lnLen
            lsMoziSoto = L1StringAt(pm_String:=pm_Characters, pm_Pos:=lnPos)
            If IsOneByteChar(pm_String:=lsMoziSoto) Then
                ' 半角文字だった場合
                lnHanCnt += 1
                ' Stops at the first single-byte character that lies beyond the last byte of the
                ' range.
                If lnHanCnt > pm_Wid + pm_LnWid - 1 Then
                    ' これ以上の文字列は打ち切り
                    Exit For
                End If
                If lnHanCnt >= pm_Wid Then
                    lsString = lsString & lsMoziSoto
                End If
            Else
                ' 全角文字だった場合
                lnHanCnt += 2
                ' A count of pm_Wid + pm_LnWid means the character's first byte is the last in
                ' range, so a space stands in for it and the scan ends.
                If lnHanCnt > pm_Wid + pm_LnWid Then
                    ' これ以上の文字列は打ち切り
                    Exit For
                ElseIf lnHanCnt = pm_Wid + pm_LnWid Then
                    ' ピッタリ
                    lsString = lsString & Space1
                    Exit For
                Else
                    ' 全角文字のときに、それの半分を取れるのなら
                    If lnHanCnt = pm_Wid Then
                        lsString = lsString & Space1
                    ElseIf lnHanCnt > pm_Wid Then
                        lsString = lsString & lsMoziSoto
                    End If
                End If
            End If
        Next
        Return lsString
    End Function
    ''' <summary> 文字列の右から指定バイトの文字列を取得します。 </summary>
    ''' <param name="pm_LnWid">長さ</param>
    ''' <param name="pm_Characters">処理すべき文字列</param>
    ''' <returns >右から指定バイト分の文字列</returns>
    Private Shared Function RightWid(ByVal pm_Characters As String _
                                                , ByVal pm_LnWid As Integer) As String
        ' RightWid walks from the last character toward the first, prepending characters until
        ' pm_LnWid bytes are used. A double-byte character with only one byte of room becomes a
        ' leading space. On "A", a double-byte char, then "B": width 2 gives " B", and width 3
        ' gives that char plus "B".
        Dim lsString As String = String.Empty   ' 右から pm_LnWid 分の文字列
        Dim lnLen As Integer     ' 処理すべき文字列の長さ
        Dim lnPos As Integer     ' 解析中の文字列位置
        Dim lnHanCnt As Integer = 0    ' 半角文字数
        Dim lsMoziSoto As String    ' 一文字
        lnLen = pm_Characters.Length
        For lnPos = lnLen To 1 Step -1
            lsMoziSoto = L1StringAt(pm_String:=pm_Characters, pm_Pos:=lnPos)
            If IsOneByteChar(pm_String:=lsMoziSoto) Then
                ' 半角文字だった場合
                If lnHanCnt >= pm_LnWid Then
                    ' これ以上の文字列は打ち切り
                    Exit For
                End If
                lsString = lsMoziSoto & lsString
                lnHanCnt += 1
            Else
                ' 全角文字だった場合
                If lnHanCnt <= pm_LnWid - 2 Then
                    '全角文字がまだ収まる場合
                    lsString = lsMoziSoto & lsString
                    lnHanCnt += 2
                ElseIf lnHanCnt = pm_LnWid - 1 Then
                    ' 半分になってしまった場合
                    lsString = Space1 & lsString
                    Exit For
                Else
                    ' これ以上の文字列は打ち切り
                    Exit For
                End If
            End If
        Next
        Return lsString
    End Function
    ''' <summary>文字列から文字を取得します</summary>
    ''' <param name="pm_Pos">取り出す位置を示す位置</param>
    ''' <param name="pm_String">文字列</param>
    ''' <returns>指定位置の文字</returns>
    ''' <remarks>文字列の範囲外の位置を指定した場合、空文字列を返します。</remarks>
    Private Shared Function L1StringAt(ByVal pm_String As String _
                                     , ByVal pm_Pos As Integer) As String
        ' Positions are 1-based. A position past the end returns an empty string, and the last
        ' position takes the remaining one-character tail. A position below 1 reaches Substring
        ' with a negative start, which throws.
        If pm_Pos > pm_String.Length Then
            Return String.Empty

        ElseIf pm_String.Length > pm_Pos Then
            ' 文字列の後尾ではなかった場合
            Return pm_String.Substring(pm_Pos - 1, 1)

        End If
        Return pm_String.Substring(pm_Pos - 1)
    End Function
    ''' <summary> shift jisに直したとき１バイトの文字かを返します。</summary>
    ''' <param name="pm_String">文字列</param>
    ''' <returns>半角文字を示す [True]</returns>
    Private Shared Function IsOneByteChar(ByVal pm_String As String) As Boolean
        ' An empty string has a byte count of 0 and so counts as not single-byte; the callers only
        ' pass single characters from within the string's length.
        Return ShiftJisEncoding.GetByteCount(pm_String) = 1

    End Function

#Region "[ Constants ]"
    ''' <summary>
    ''' One shared encoder serves LenWid and IsOneByteChar, so all width counts follow Shift-JIS
    ''' byte lengths.
    ''' </summary>
    Private Shared ReadOnly ShiftJisEncoding As Encoding = Encoding.GetEncoding("shift_jis")
    ''' <summary>
    ''' A one-character space string, used by the width helpers in place of a double-byte character
    ''' that has been cut in half.
    ''' </summary>
    Private Shared ReadOnly Space1 As String = New String(Chr(32), 1)
#End Region

End Class
