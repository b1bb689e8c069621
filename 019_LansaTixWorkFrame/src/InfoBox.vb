' Builds a small borderless popup entirely in code, showing an icon, a message and an optional
' sub-message, and closes it on its own. The Show overloads create an instance, set the text and
' close delay, show the window and, if an owner is given, centre it over that owner. When the
' window is activated, its DispatcherTimer starts. A timer tick or a mouse click on the window
' calls close(), which runs a storyboard that fades the window's opacity from 1 to 0. When the
' fade completes, the timer is stopped and the window is closed.
Imports System.Windows.Markup

Public Class InfoBox

    ''''''''''''''''''''''''''''''''''''
    ''' Constants
    ''''''''''''''''''''''''''''''''''''
    Private Const DEFAULT_CLOSE_TIME As Double = 1000
    ''' <summary>
    ''' Length of the fade-out in milliseconds.
    ''' </summary>
    Private Const DEFAULT_CLOSE_ANIME_TIME As Double = 300

    ''''''''''''''''''''''''''''''''''''
    ''' Static initializer
    ''''''''''''''''''''''''''''''''''''
    Public Shared Sub Show(pm_owner As System.Windows.Window, ps_message As String, ps_subMessage As String, pm_closeTimeMilliSecond As Double)
        ' The timer interval is set here, but the timer only starts from the Activated handler, so
        ' the delay counts from activation, not from this call.
        Dim cl_box = New InfoBox()
        cl_box.in_closeTimer.Interval = System.TimeSpan.FromMilliseconds(pm_closeTimeMilliSecond)
        cl_box.in_message.Text = ps_message

        ' A Nothing sub-message collapses its TextBlock so it takes no space; an empty string
        ' still keeps its 12-pixel vertical padding.
        If (ps_subMessage Is Nothing) Then
            cl_box.in_subMessage.Visibility = System.Windows.Visibility.Collapsed
        Else
            cl_box.in_subMessage.Text = ps_subMessage
        End If

        cl_box.in_window.Visibility = System.Windows.Visibility.Collapsed
        ' Centring needs the window's ActualWidth and ActualHeight, which are only measured once
        ' the window is shown, so Show must come before the position is set.
        cl_box.in_window.Show()

        ' Without an owner no position is set, so the box is not centred.
        If (pm_owner Is Nothing) Then
            Return
        End If

        cl_box.in_window.Owner = pm_owner
        cl_box.in_window.WindowStartupLocation = System.Windows.WindowStartupLocation.Manual
        ' Centres horizontally on the owner, e.g. owner Left 100 and Width 800 with a box
        ' ActualWidth of 300 gives Left = 100 + (800 - 300) / 2 = 350.
        cl_box.in_window.Left = pm_owner.Left + (pm_owner.Width - cl_box.in_window.ActualWidth) / 2
        cl_box.in_window.Top = pm_owner.Top + (pm_owner.Height - cl_box.in_window.ActualHeight) / 2
        cl_box.in_window.Visibility = System.Windows.Visibility.Visible
    End Sub

    ''' <summary>
    ''' No owner, no sub-message, default close delay.
    ''' </summary>
    Public Shared Sub Show(ps_message As String)
        Show(Nothing, ps_message, Nothing, DEFAULT_CLOSE_TIME)
    End Sub

    ''' <summary>
    ''' No owner, default close delay.
    ''' </summary>
    Public Shared Sub Show(ps_message As String, ps_subMessage As String)
        Show(Nothing, ps_message, ps_subMessage, DEFAULT_CLOSE_TIME)
    End Sub

    ''''''''''''''''''''''''''''''''''''
    ''' Member variables
    ''''''''''''''''''''''''''''''''''''
    Private in_window As System.Windows.Window
    Private in_message As System.Windows.Controls.TextBlock
    Private in_subMessage As System.Windows.Controls.TextBlock
    Private in_icon As System.Windows.Controls.Image
    Private in_oneLikerStub As System.Windows.Controls.TextBlock
    Private in_closeAnime As System.Windows.Media.Animation.Storyboard
    Private in_fadeAnime As System.Windows.Media.Animation.DoubleAnimation
    Private in_closeTimer As System.Windows.Threading.DispatcherTimer
    ''' <summary>
    ''' Set once by close() and never cleared, so the fade is started at most once per box.
    ''' </summary>
    Private in_isClosing As Boolean = False

    ''''''''''''''''''''''''''''''''''''
    ''' Constructor
    ''''''''''''''''''''''''''''''''''''
    Private Sub New()
        ' Set image
        Dim cl_image = New System.Windows.Media.Imaging.BitmapImage()
        cl_image.BeginInit()
        ' Icon comes from the embedded manifest resource "InfoIcon.png"; StreamSource must be set
        ' between BeginInit and EndInit for the bitmap to load it.
        cl_image.StreamSource = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("InfoIcon.png")
        cl_image.EndInit()
        Me.in_icon = New System.Windows.Controls.Image()
        Me.in_icon.Source = cl_image

        Me.in_message = New System.Windows.Controls.TextBlock()
        Me.in_message.Padding = New System.Windows.Thickness(24)
        Me.in_message.Background = System.Windows.Media.Brushes.Transparent
        Me.in_message.TextWrapping = System.Windows.TextWrapping.Wrap
        Me.in_message.FontSize = 14
        Me.in_message.MaxWidth = 640

        Me.in_subMessage = New System.Windows.Controls.TextBlock()
        Me.in_subMessage.Padding = New System.Windows.Thickness(48, 12, 48, 12)
        Me.in_subMessage.Background = System.Windows.Media.Brushes.Transparent
        Me.in_subMessage.TextWrapping = System.Windows.TextWrapping.Wrap
        Me.in_subMessage.FontSize = 12
        Me.in_subMessage.MaxWidth = 640
        Me.in_subMessage.Foreground = System.Windows.Media.Brushes.Blue
        Me.in_subMessage.HorizontalAlignment = System.Windows.HorizontalAlignment.Center

        ' The icon and main message sit side by side, and the sub-message goes centred on its own
        ' row below them.
        Dim in_panelWithImage = New System.Windows.Controls.StackPanel()
        in_panelWithImage.Orientation = System.Windows.Controls.Orientation.Horizontal
        in_panelWithImage.Children.Add(Me.in_icon)
        in_panelWithImage.Children.Add(Me.in_message)

        Dim cl_panel = New System.Windows.Controls.StackPanel()
        ' ビルドの起動の遅延を抑制する為, Xaml で外部化しないで書く 
        cl_panel.Background = System.Windows.Media.Brushes.Transparent
        cl_panel.Orientation = System.Windows.Controls.Orientation.Vertical
        cl_panel.Children.Add(in_panelWithImage)
        cl_panel.Children.Add(Me.in_subMessage)

        Dim cl_border = New System.Windows.Controls.Border()
        cl_border.Background = System.Windows.Media.Brushes.LightYellow
        cl_border.BorderBrush = System.Windows.Media.Brushes.Blue
        cl_border.BorderThickness = New System.Windows.Thickness(2)
        cl_border.CornerRadius = New System.Windows.CornerRadius(10)
        cl_border.Child = cl_panel

        Me.in_window = New System.Windows.Window()
        Me.in_window.Name = "InformWindow"
        ' AllowsTransparency with WindowStyle None lets the rounded yellow border show without a
        ' window frame.
        Me.in_window.AllowsTransparency = True
        Me.in_window.WindowStyle = System.Windows.WindowStyle.None
        ' Size follows the border content, which gives the ActualWidth and ActualHeight used for
        ' centring in Show.
        Me.in_window.SizeToContent = System.Windows.SizeToContent.WidthAndHeight
        Me.in_window.Content = cl_border
        Me.in_window.Background = System.Windows.Media.Brushes.Transparent
        Me.in_window.ShowInTaskbar = False
        ' The storyboard finds its target by name, so the window gets its own name scope, and its
        ' name is registered in it below.
        System.Windows.NameScope.SetNameScope(Me.in_window, New System.Windows.NameScope())

        Me.in_fadeAnime = New System.Windows.Media.Animation.DoubleAnimation()
        Me.in_fadeAnime.Duration = New System.Windows.Duration(System.TimeSpan.FromMilliseconds(DEFAULT_CLOSE_ANIME_TIME))
        Me.in_fadeAnime.From = 1.0
        Me.in_fadeAnime.To = 0.0

        Me.in_window.RegisterName(Me.in_window.Name, Me.in_window)
        ' The fade targets the window's Opacity through the registered name "InformWindow".
        System.Windows.Media.Animation.Storyboard.SetTargetName(Me.in_fadeAnime, Me.in_window.Name)
        System.Windows.Media.Animation.Storyboard.SetTargetProperty(Me.in_fadeAnime, New System.Windows.PropertyPath(System.Windows.UIElement.OpacityProperty))

        Me.in_closeAnime = New System.Windows.Media.Animation.Storyboard()
        Me.in_closeAnime.Children.Add(Me.in_fadeAnime)

        ' Completing the fade is what actually closes the window.
        AddHandler in_fadeAnime.Completed, AddressOf in_Completed_closeAnime
        AddHandler Me.in_window.MouseUp, AddressOf in_MouseUp_window
        AddHandler Me.in_window.Activated, AddressOf in_Activated_window

        Me.in_closeTimer = New System.Windows.Threading.DispatcherTimer()
        AddHandler in_closeTimer.Tick, AddressOf in_Tick_closeTimer
    End Sub

    ''''''''''''''''''''''''''''''''''''
    ''' Event handler
    ''''''''''''''''''''''''''''''''''''
    Private Sub in_Completed_closeAnime(sender As Object, e As System.EventArgs)
        ' Stopping the timer keeps it from ticking again after the window has closed.
        Me.in_closeTimer.Stop()
        Me.in_window.Close()
    End Sub

    Private Sub in_MouseUp_window(sender As Object, e As System.Windows.Input.MouseEventArgs)
        Me.in_fadeAnime.Duration = New System.Windows.Duration(System.TimeSpan.FromMilliseconds(DEFAULT_CLOSE_ANIME_TIME))

        close()
    End Sub

    Private Sub in_Tick_closeTimer(sender As Object, e As System.EventArgs)
        close()
    End Sub

    Private Sub in_Activated_window(sender As Object, e As System.EventArgs)
        Me.in_closeTimer.Start()
    End Sub

    Private Sub close()
        ' The lock plus the flag mean that if a click and a timer tick both arrive, the storyboard
        ' is begun only once.
        SyncLock Me
            If Me.in_isClosing Then
                Return
            End If

            Me.in_isClosing = True
            ' Begin is given the window so that the target name resolves in the window's own name
            ' scope.
            Me.in_closeAnime.Begin(Me.in_window)
        End SyncLock
    End Sub

End Class
