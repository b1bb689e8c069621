' Keeps one help window whose content is built in a shared StringBuilder as flow-document markup
' of Paragraph, List and ListItem elements. Callers run Clear, then the Add, Start and End methods
' in document order, then ShowHelp, so correct nesting depends on that call order. fixBounds
' places the window beside the calling form, and the instance handlers hide, close or copy the
' text.
Imports System.Text
Imports LansaTix

Namespace SyveTec
Partial Public Class HelpDialog

    ''' <summary>
    ''' The single instance. The constructor is private, and fixBounds dereferences this field, so
    ''' it must exist before placement.
    ''' </summary>
    Private Shared OnlyInstance As HelpDialog
    ''' <summary>
    ''' Nothing until Clear runs, so every Add, Start or End method needs a prior Clear.
    ''' </summary>
    Private Shared HelpBuffer As StringBuilder

    Private Const LARGE_WIDTH As Integer = 491
    Private Const LARGE_HEIGHT As Integer = 750
    Private Const SMALL_WIDTH As Integer = 329
    Private Const SMALL_HEIGHT As Integer = 350

    Private Shared helpBackColor As System.Windows.Media.Color = System.Windows.Media.Color.FromRgb(&HFF, &HFF, &HD8)
    Private Shared buttonBackColor As System.Windows.Media.Color = System.Windows.Media.Color.FromRgb(&HFF, &HFF, &HD8)
    Private Shared dialogTitle As String

    Private Sub New()
        InitializeComponent()
        ' Preview events tunnel from the window downward, so KeyDownHandler sees keys before the
        ' focused control handles them.
        AddHandler Me.PreviewKeyDown, AddressOf KeyDownHandler
        'Link up the Handler to each interacting control
        AddHandler HelpBox.PreviewKeyDown, AddressOf KeyDownHandler
        AddHandler CopyButton.PreviewKeyDown, AddressOf KeyDownHandler
        AddHandler HideButton.PreviewKeyDown, AddressOf KeyDownHandler
        AddHandler DummyLabel.PreviewKeyDown, AddressOf KeyDownHandler
    End Sub

    '外部から呼び出される静的メソッドやサブルーチン
    '------------------------------------------------

    Public Shared Sub SetTitle(ByVal Title As String)
        dialogTitle = Title
    End Sub

    Public Shared Sub Clear()
        'この時点でインスタンスを生成すると、windowsが初期化されていないため
        'DpiScaleの比率が取得できない。そのため初期サイズが不定となる。
        'ヘルプボックスの消去、準備だけはしておく
        dialogTitle = "ヘルプ"
        ' A new builder replaces the old one, so text from an earlier topic never carries over.
        HelpBuffer = New StringBuilder()
    End Sub

    Public Shared Sub AddSentence(ByVal HelpText As String)
        ' Appends text without a wrapping element, for use between StartParagraph and
        ' EndParagraph.
        HelpBuffer.Append(HelpText)
    End Sub

    Public Shared Sub StartParagraph()
        HelpBuffer.Append("<Paragraph>")
    End Sub
    Public Shared Sub EndParagraph()
        HelpBuffer.Append("</Paragraph>" + Environment.NewLine)
    End Sub
    Public Shared Sub AddParagraph(ByVal HelpText As String)
        ' Text is concatenated as-is, so markup characters in HelpText become part of the document
        ' markup.
        HelpBuffer.Append("<Paragraph>" + HelpText + "</Paragraph>" + Environment.NewLine)
    End Sub
    Public Shared Sub AddHeaderParagraph(ByVal HelpText As String)
        HelpBuffer.Append("<Paragraph Style=""{StaticResource Header}"">" + HelpText + "</Paragraph>" + Environment.NewLine)

    End Sub
    Public Shared Sub StartList()
        HelpBuffer.Append("<List>" + Environment.NewLine)
    End Sub
    Public Shared Sub EndList()
        HelpBuffer.Append("</List>" + Environment.NewLine)
    End Sub
    Public Shared Sub AddListItem(ByVal HelpText As String)

        HelpBuffer.Append("<ListItem><Paragraph>" + HelpText + "</Paragraph></ListItem>" + Environment.NewLine)

    End Sub

    Public Shared Sub ShowHelp(ByVal fB As WorkFrame.FormBase)
        ' Passes False as the second argument of the two-argument overload.
        ShowHelp(fB, False)
    End Sub

    Private Sub FocusMe()
        Focus()
    End Sub

    Private Shared Sub fixBounds(ByVal fB As WorkFrame.FormBase, ByVal largeMode As Boolean)
        Dim dLeft As Double, dTop As Double
        Dim dSpaceRight As Double, dSpaceBottom As Double
        Dim screenSize As System.Drawing.Rectangle
        screenSize = System.Windows.Forms.Screen.FromHandle(CType(fB, WorkFrame.DriverSuper).myWin32Window.Handle).Bounds


        'Determine large or small mode
        Dim scaledw As Double
        scaledw = screenSize.Width
        Dim scaledh As Double
        scaledh = screenSize.Height

        ' The dialog is placed against the form's right edge, with its top aligned to the form's
        ' top.
        Dim RightBound As Double = CType(fB, WorkFrame.DriverSuper).myForm.Left + CType(fB, WorkFrame.DriverSuper).myForm.ActualWidth
        dSpaceRight = scaledw - RightBound
        Dim BottomBound As Double = scaledh - CType(fB, WorkFrame.DriverSuper).myForm.Top
        dSpaceBottom = BottomBound

        ' When a size won't fit to the right of or below the form, the dialog is pinned to the
        ' screen's right or bottom edge. For example, a screen 1920 wide and a form ending at 1700
        ' leave 220, which is under 491, so Left becomes 1429 (1591 in small mode).
        If largeMode Then
            'Determine Height & Width based on available screen size
            If (dSpaceRight < LARGE_WIDTH) Then
                dLeft = scaledw - LARGE_WIDTH
            Else
                dLeft = RightBound
            End If
            If dSpaceBottom < LARGE_HEIGHT Then
                dTop = scaledh - LARGE_HEIGHT
            Else
                dTop = CType(fB, WorkFrame.DriverSuper).myForm.Top
            End If

            OnlyInstance.Left = dLeft
            OnlyInstance.Top = dTop
            OnlyInstance.Width = LARGE_WIDTH

        Else 'Mini mode

            If dSpaceRight < SMALL_WIDTH Then
                dLeft = scaledw - SMALL_WIDTH
            Else
                dLeft = RightBound
            End If
            If dSpaceBottom < SMALL_HEIGHT Then
                dTop = scaledh - SMALL_HEIGHT
            Else
                dTop = CType(fB, WorkFrame.DriverSuper).myForm.Top
            End If
            OnlyInstance.Left = dLeft
            OnlyInstance.Top = dTop
            OnlyInstance.Width = SMALL_WIDTH

        End If

    End Sub

    '内部イベントハンドラー
    '----------------------

    Private Sub HideButton_Click(sender As Object, e As EventArgs) Handles HideButton.Click
        ' Hiding keeps the instance, whereas Escape closes it.
        Hide()
    End Sub

    Private Sub CopyButton_Click(sender As Object, e As EventArgs) Handles CopyButton.Click
        CopyContents()
    End Sub

    Private Sub CopyContents()
        ' A TextRange over the whole document yields plain text without styling.
        Dim allText As New System.Windows.Documents.TextRange( _
            Me.HelpBox.Document.ContentStart, _
            Me.HelpBox.Document.ContentEnd _
            )
        System.Windows.Clipboard.SetText(allText.Text)
    End Sub

    Private Sub KeyDownHandler(sender As Object, e As System.Windows.Input.KeyEventArgs)
        ' Escape closes only with no modifiers, and Ctrl+C copies only with Control alone.
        If e.Key = System.Windows.Input.Key.Escape AndAlso _
            e.KeyboardDevice.Modifiers = System.Windows.Input.ModifierKeys.None Then
            Me.Close()
        End If
        If e.Key = System.Windows.Input.Key.C AndAlso _
            e.KeyboardDevice.Modifiers = System.Windows.Input.ModifierKeys.Control Then
            CopyContents()
        End If
    End Sub

    '外部インターフェイスの静的メソッドやサブルーチン
    '------------------------------------------------

    Public Shared Sub CloseHelp()
        ' Does nothing if no dialog has been created.
        If OnlyInstance Is Nothing Then Return
        OnlyInstance.Close()
    End Sub

End Class
End Namespace
