' Adds several window helpers to the form base. It converts kana and full-width text to half-width
' form for furigana, and lays a borderless indicator window over the main form that closes either
' at once or after a fade. It keeps the content's aspect ratio while the window is resized,
' whether by a debounce timer, by the WM_SIZING hook or by stepwise zoom. It also routes F10 from
' a process-wide keyboard hook to the focused form. The resize paths rely on the content size,
' chrome margins and ratio that cz records, so cz must run after layout and before any of them; oz
' fills the shared tables that the static hook callback and EmulateF10Key read on later key
' presses.
Option Strict Off
Imports System.Text
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Windows.Threading
Imports System.Runtime.InteropServices
Imports System.Security
Imports System.ComponentModel
Imports System.Windows.Interop
Imports System.Windows.Input

Partial Public MustInherit Class FormPlatform
    Inherits DriverLocalOrOp

#Region " 従来のプロパティ（互換維持） "

#End Region

#Region " フリガナ対応用（変更は禁止）"

    ''' <summary>
    ''' 文字列がひらがな、カタカナ、半角英数字、半角カナだけで構成されているか判定する
    ''' </summary>
    Private Function IsFuriganaCharacters(ByVal pm_text As String) As Boolean
        ' Accepts a string only if every UTF-16 unit falls in the Hiragana block (U+3040–U+309F),
        ' the Katakana block (U+30A0–U+30FF), ASCII, or U+FF00–U+FF9F, which holds full-width
        ' ASCII and half-width katakana; an empty string yields True because the loop never runs.
        For Each ch As Char In pm_text
            Dim code As Integer = AscW(ch)
            Select Case code
                Case 12352 To 12447
                Case 12448 To 12543
                Case 0 To 127
                Case 65280 To 65439
                Case Else
                    Return False
            End Select
        Next
        Return True
    End Function

    ''' <summary>
    ''' ひらがな、カタカナ、全角英数字を半角カタカナ、半角英数字に変換する
    ''' </summary>
    Protected Function ConvertHiraganaToKatakana(ByVal pm_text As String) As String
        ' Builds the result one character at a time; characters outside the handled ranges, such
        ' as kanji, ASCII and half-width katakana, are copied unchanged, and an empty input gives
        ' an empty string.
        Dim sb As New StringBuilder()
        For Each ch As Char In pm_text
            Dim code As Integer = AscW(ch)
            Select Case code
                ' Hiragana and katakana letters sit 96 code points apart in Unicode and are offset
                ' by bases 96 apart, so a letter and its katakana twin reach the same element of
                ' 獄: 'あ' (12354) and 'ア' (12450) both give index 2.
                Case 12353 To 12439
                    sb.Append(獄(code - 12352))
                Case 12449 To 12535
                    sb.Append(獄(code - 12448))
                ' Full-width ASCII U+FF01–U+FF5E shifts down to ASCII 33–126; for example 'Ａ'
                ' (65313) becomes 65313 - 65280 + 32 = 65, which is 'A'.
                Case 65281 To 65374
                    sb.Append(ChrW(code - 65280 + 32))
                ' Both the combining (12441, 12442) and the spacing (12443, 12444) voiced and
                ' semi-voiced sound marks become the half-width marks.
                Case 12441
                    sb.Append("ﾞ")
                Case 12442
                    sb.Append("ﾟ")
                Case 12443
                    sb.Append("ﾞ")
                Case 12444
                    sb.Append("ﾟ")
                Case Else
                    sb.Append(ch)
            End Select
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' フリガナを半角カタカナで取得する
    ''' </summary>
    Protected Function GetFurigana() As String
        ' Converts furiganaString as stored; kanji or other characters the conversion passes
        ' through stay in the result.
        Return ConvertHiraganaToKatakana(furiganaString)
    End Function

#End Region

#Region " ＦＯＲＭインジケータを制御 "

    ''' <summary>
    ''' フォーム上にフォームインジケータを表示する
    ''' </summary>
    Public Sub ShowIndicator()
        ' Sub forms (parentFB set) get no indicator; only the main form shows one.
        If parentFB IsNot Nothing Then
        Else
            'Main form
            With CType(myForm.Content, FrameworkElement)

                ' フォームの左上座標を求める
                Dim transformMatrix As Matrix = PresentationSource.FromVisual(myForm).CompositionTarget.TransformFromDevice
                Dim corner As Point = transformMatrix.Transform(.PointToScreen(New Point(0, 0)))
                ' フォームサイズと座標を指定する
                漉.Width = .ActualWidth
                漉.Height = .ActualHeight

                漉.WindowStyle = WindowStyle.None
                漉.AllowsTransparency = True

                漉.WindowStartupLocation = WindowStartupLocation.Manual
                漉.BorderThickness = New Thickness(0)
                漉.Left = corner.X
                漉.Top = corner.Y
                漉.Owner = myForm
                ' フォームインジケータを表示する
                漉.Show()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Runs on the form's UI thread via HideIndicator. When DOPL.腮() is True, 漉 fades from opacity
    ''' 1 to 0 over two seconds and is closed in IndicatorFadeCompleted; otherwise it is closed at
    ''' once. Either way 忽 is set so later HideIndicator calls do nothing.
    ''' </summary>
    Private Sub CloseIndicator()
        If DOPL.腮() Then
            Dim animation As DoubleAnimation = Me.Presentation.凉(漉, New PropertyPath(UIElement.OpacityProperty), 1, 0, New Duration(TimeSpan.FromSeconds(2)))
            ' The handler is attached before BeginAnimation, so the clock made from the animation
            ' carries it.
            AddHandler animation.Completed, New EventHandler(AddressOf Me.IndicatorFadeCompleted)
            漉.BeginAnimation(UIElement.OpacityProperty, animation)
        Else
            If 漉 IsNot Nothing Then
                漉.Close()
                漉 = Nothing
            End If
        End If
        忽 = True
    End Sub


    ''' <summary>
    ''' フォームインジケータを閉じます。
    ''' </summary>
    Public Sub HideIndicator()
        ' Once CloseIndicator has set 忽, further calls are no-ops.
        If 忽 Then
        Else
            ' Dispatcher.Invoke is synchronous and runs the close on the form's thread, so this
            ' method may be called from a worker thread and returns after the close has started.
            myForm.Dispatcher.Invoke(New CloseInitialWindowDelegate(AddressOf Me.CloseIndicator))
        End If
    End Sub

    ''' <summary>
    ''' Completes the fade path by closing the indicator once opacity reaches 0 and clearing 漉; the
    ''' Nothing check covers the case where it was already cleared.
    ''' </summary>
    Private Sub IndicatorFadeCompleted(ByVal sender As Object, ByVal e As EventArgs)
        If 漉 IsNot Nothing Then
            漉.Close()
            漉 = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Parameterless delegate type used to pass CloseIndicator to Dispatcher.Invoke.
    ''' </summary>
    Private Delegate Sub CloseInitialWindowDelegate()
#End Region

#Region " フォームサイズのコントロール "

    ''' <summary>
    ''' フォームに適したサイズにする
    ''' </summary>
    Public Sub ResetFormSize()
        ' Returns the window to its design size and clears the content scale, since
        ' ApplyContentScale with no values sets the transform to Nothing.
        myForm.Width = Me.FormWidth
        myForm.Height = Me.FormHeight
        Me.ApplyContentScale(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' リサイズ処理に使用するコンテントのサイズと縦横比を求める
    ''' </summary>
    <SecurityCritical()> _
    Protected Sub cz()
        ' Stores the laid-out content width 込 and height 此, the chrome margins 今 and 困 between the
        ' form size and the content, and the ratio 頃, then sets 坤. Layout must have run, since
        ' ActualWidth and ActualHeight are 0 before that; a zero or NaN size leaves every value
        ' untouched. Example: FormWidth 816, FormHeight 639 and content 800 x 600 give 今 = 16, 困 =
        ' 39, 頃 ≈ 1.333.
        Dim content As FrameworkElement
        If myForm.Content IsNot Nothing AndAlso TypeOf myForm.Content Is FrameworkElement Then
            content = CType(myForm.Content, FrameworkElement)
        Else
            Exit Sub
        End If

        込 = content.ActualWidth
        此 = content.ActualHeight
        If Not Double.IsNaN(込) AndAlso 込 <> 0 AndAlso Not Double.IsNaN(此) AndAlso 此 <> 0 Then
            今 = Me.FormWidth - 込
            困 = Me.FormHeight - 此
            頃 = 込 / 此
            坤 = True
        End If
    End Sub
    ''' <summary>
    ''' リサイズ用タイマーの処理（縦横比を保つようにフォームのサイズを調整する）
    ''' </summary>
    Private Sub ResizeTimerTick(ByVal sender As Object, ByVal e As EventArgs)
        ' Acts only while 骨 is True. The timer 墾 is stopped on each tick and restarted until more
        ' than one second has passed since 婚, so the window is corrected only after the user stops
        ' resizing.
        If Not 骨 Then
        Else
            墾.Stop()
            Dim timeFromLastSizeChange As TimeSpan = DateTime.Now - 婚
            If timeFromLastSizeChange.TotalSeconds > 1 Then
                Dim innerWidth As Double = myForm.ActualWidth - 今
                Dim innerHeight As Double = myForm.ActualHeight - 困
                ' The ratio is taken over the inner area, without the margins 今 and 困, so it
                ' compares directly with 頃.
                Dim currentAspectRatio As Double = innerWidth / innerHeight
                If currentAspectRatio <> 頃 Then
                    狛 = True

                    ' When 恨 is True the width follows the height, otherwise the height follows
                    ' the width. Example with 頃 = 4/3, 今 = 16, 困 = 39 and a 1000 x 700 window: the
                    ' inner area is 984 x 661, so this path sets the width to 661 × 4/3 + 16 ≈
                    ' 897.
                    If 恨 Then
                        Dim useWidth As Double = innerHeight * 頃 + 今
                        Dim maxOverFlag As Boolean = False
                        ' A width outside the system track limits is clamped; the height is then
                        ' recomputed from the clamped width so the ratio holds, and the content is
                        ' scaled by the clamped inner width relative to 込, equally on both axes.
                        If useWidth > SystemParameters.MaximumWindowTrackWidth Then
                            useWidth = SystemParameters.MaximumWindowTrackWidth
                            maxOverFlag = True
                        ElseIf useWidth < SystemParameters.MinimumWindowTrackWidth Then
                            useWidth = SystemParameters.MinimumWindowTrackWidth
                            maxOverFlag = True
                        End If
                        If maxOverFlag Then
                            Dim resizedWidth As Double = useWidth - 今
                            Dim resizedHeight As Double = resizedWidth / 頃
                            '縦横の比率を計算
                            Me.ApplyContentScale(resizedWidth / 込, resizedWidth / 込)
                            myForm.Width = useWidth
                            myForm.Height = resizedHeight + 困
                        Else
                            ' Within limits only the width changes; the content transform is not
                            ' touched on this path.
                            myForm.Width = useWidth
                        End If
                    Else
                        Dim useHeight As Double = innerWidth / 頃 + 困
                        ' Only the maximum height is checked here; when it is exceeded the height
                        ' is clamped, the width is derived from it, and the content is scaled by
                        ' the clamped inner height relative to 此.
                        If useHeight > SystemParameters.MaximumWindowTrackHeight Then
                            useHeight = SystemParameters.MaximumWindowTrackHeight
                            Dim resizedHeight As Double = useHeight - 困
                            Dim resizedWidth As Double = resizedHeight * 頃
                            '縦横の比率を計算
                            Me.ApplyContentScale(resizedHeight / 此, resizedHeight / 此)
                            myForm.Height = useHeight
                            myForm.Width = resizedWidth + 今
                        Else
                            myForm.Height = useHeight
                        End If
                    End If
                End If
            Else
                墾.Start()
            End If
        End If
    End Sub
    ''' <summary>
    ''' コンテントのリサイズを実行
    ''' </summary>
    ''' <remarks>
    ''' 比率が指定されていない時は変形を解除する。
    ''' </remarks>
    Private Sub ApplyContentScale(ByVal pm_x As Double?, ByVal pm_y As Double?)
        ' With both values a ScaleTransform is built; with either missing the transform is
        ' cleared. 哉 picks RenderTransform, which scales only the drawing and leaves layout
        ' untouched, or LayoutTransform, which makes layout measure the scaled size.
        Dim ele As FrameworkElement
        If myForm.Content IsNot Nothing AndAlso TypeOf myForm.Content Is FrameworkElement Then
            ele = CType(myForm.Content, FrameworkElement)
        Else
            Exit Sub
        End If
        Dim scale As Transform
        If pm_x.HasValue AndAlso pm_y.HasValue Then
            scale = New ScaleTransform(pm_x.Value, pm_y.Value)
        Else
            scale = Nothing
        End If
        If 哉 Then
            ele.RenderTransform = scale
        Else
            ele.LayoutTransform = scale
        End If
    End Sub
    ''' <summary>
    ''' 最大化されたウィンドウの状態を通常に戻す。
    ''' </summary>
    Private Sub RestoreMaximizedWindow(ByVal sender As Object, ByVal e As EventArgs)
        ' While 骨 is True a maximize is undone at once, so the window cannot take a size that the
        ' aspect-ratio logic did not choose.
        If Not 骨 Then
        Else
            If myForm.WindowState = WindowState.Maximized Then
                myForm.WindowState = WindowState.Normal
            End If
        End If
    End Sub
    ''' <summary>
    ''' アプリケーションウィンドウの最大化ボタンを無効にする
    ''' </summary>
    <SecurityCritical()> _
    Public Sub DisableMaximizeButton()
        ' Reads GWL_STYLE and writes it back with the mask &HFFFEFFFF, which clears only the
        ' WS_MAXIMIZEBOX bit 0x10000 and keeps all other bits. The pointer-sized entry points are
        ' exported only on 64-bit Windows, so IntPtr.Size picks the 64-bit or 32-bit calls.
        ' myWin32Window must already have a native handle.
        Dim win32Window As New HandleRef(myForm, myWin32Window.Handle)
        Dim state As IntPtr
        If IntPtr.Size = 8 Then
            ' WS_MAXIMIZEBOX(0x00010000)ビットを0ビットに変換する。
            state = GetWindowLongPtr64(win32Window, CInt(GetWindowLongIndex.GWL_STYLE))
            SetWindowLongPtr64(myWin32Window.Handle, CInt(GetWindowLongIndex.GWL_STYLE), New IntPtr(state.ToInt32() And &HFFFEFFFF))
        Else
            ' WS_MAXIMIZEBOX(0x00010000)ビットを0ビットに変換する。
            state = GetWindowLongPtr32(win32Window, CInt(GetWindowLongIndex.GWL_STYLE))
            SetWindowLong32(myWin32Window.Handle, CInt(GetWindowLongIndex.GWL_STYLE), state.ToInt32() And &HFFFEFFFF)
        End If
    End Sub
    ''' <summary>
    ''' Zooms in steps of pm_percent of the original content width 込 while keeping ratio 頃; a
    ''' negative percent shrinks. It does nothing while 骨 is False or the timer 墾 is running, and
    ''' skips any step that would leave the system track limits. Example: 込 = 800, 今 = 16, 困 = 39, 頃
    ''' = 4/3, inner width 800 and pm_percent 10 give resizedWidth 880, a window of 896 x 699 and a
    ''' content scale of 1.1.
    ''' </summary>
    Protected Sub ResizeForm(ByVal pm_percent As Double)
        If Not 骨 Then
        Else
            If 墾.IsEnabled Then
                Exit Sub
            End If
            Dim innerWidth As Double = myForm.ActualWidth - 今
            Dim innerHeight As Double = myForm.ActualHeight - 困

            Dim resizedWidth As Double = innerWidth + Math.Floor(込 * pm_percent / 100)

            Dim adjustedWidth As Double = resizedWidth + 今
            Dim adjustedHeight As Double = resizedWidth / 頃 + 困
            If adjustedWidth > SystemParameters.MaximumWindowTrackWidth OrElse adjustedHeight > SystemParameters.MaximumWindowTrackHeight OrElse adjustedWidth < SystemParameters.MinimumWindowTrackWidth OrElse adjustedHeight < SystemParameters.MinimumWindowTrackHeight Then
                Exit Sub
            End If
            ' Manual stops WPF from sizing the window to its content, which would override the
            ' explicit Width and Height set next.
            myForm.SizeToContent = SizeToContent.Manual
            myForm.Width = adjustedWidth
            myForm.Height = adjustedHeight
            ApplyContentScale(resizedWidth / 込, resizedWidth / 込)
        End If
    End Sub

#End Region

#Region " フォーカスユーティリティー "

    ''' <summary>
    ''' キーボードフックのハンドル
    ''' </summary>
    Private Shared 佐 As Integer

    ''' <summary>
    ''' キーボードフックの対象となるウィンドウの一覧
    ''' </summary>
    Private Shared 梱 As List(Of Window)

    ''' <summary>
    ''' ウィンドウと、そのウィンドウを制御するフォームの対応
    ''' </summary>
    Private Shared 混 As Dictionary(Of Window, FormPlatform)

    ''' <summary>
    ''' F10キーの処理をアプリケーションスレッドで実行する為のデリゲート
    ''' </summary>
    Private Shared 左 As EmulateF10KeyDelegate

    '「Shift-F10」「F10」の操作をフォームで処理する為にキーボードフックを設定する
    <SecurityCritical()> _
    Protected Sub oz()
        ' Installs the hook once per process: 佐 is shared and nonzero after the first success, so
        ' later forms only register their window. Keeping the callback delegate in 叉 keeps it
        ' reachable while native code holds it. A zero handle raises WorkFrameException, which,
        ' like any other failure here, is passed to ni instead of escaping.
        Try
            If 佐.Equals(0) Then
                叉 = New Win32CallBack(AddressOf KeyboardHook)
                佐 = SetWindowsHookEx(些, 叉, GetModuleHandle(IntPtr.Zero), 0)
                If 佐.Equals(0) Then Throw New WorkFrameException("93510,oz")
            End If

            ' 梱 and 混 are filled together, so every window the hook can pick from 梱 has a form in
            ' 混 for EmulateF10Key; duplicates are skipped, so repeat calls add nothing.
            If Not 梱.Contains(myForm) Then 梱.Add(myForm)
            If Not 混.ContainsKey(myForm) Then 混.Add(myForm, Me)

        Catch ex As Exception
            ni(ex)
        End Try
    End Sub

    ''' <summary>
    ''' アプリケーションスレッドで処理を実行する為のDispatcherメソッドで使用するデリゲート
    ''' </summary>
    Private Delegate Sub EmulateF10KeyDelegate(ByVal pm_window As Window, ByVal pm_inputElement As IInputElement, ByVal pm_msg As Integer)

    ''' <summary>
    ''' キーボードフックのコールバック関数
    ''' </summary>
    Public Delegate Function Win32CallBack(ByVal pm_nCode As Int32, ByVal pm_wParam As IntPtr, ByVal pm_lParam As IntPtr) As Int32

    ''' <summary>
    ''' ポインタ位置（マウス座標）をスクリーン座標と同じ方法で表現する
    ''' </summary>
    Public Structure Win32Point
        ''' <summary>
        ''' Two 32-bit fields in x, y order, the native POINT layout.
        ''' </summary>
        Public x As Integer
        Public y As Integer
    End Structure

    ''' <summary>
    ''' WindowsAPIのキーボードフック内でキー操作を受け取る為に使用する
    ''' </summary>
    Public Structure Win32KeyboardHookStruct
        ''' <summary>
        ''' Fields follow the native KBDLLHOOKSTRUCT order so Marshal.PtrToStructure can read the
        ''' hook's lParam; only VKCode is read.
        ''' </summary>
        Public VKCode As Integer     'キー種類
        Public ScanCode As Integer   'キーの物理的な位置
        Public Flags As Integer      'キーの状態
        Public Time As Integer       'タイムスタンプ
        Public dwExtraInfo As Integer
    End Structure

    ''' <summary>
    ''' キーボードフック Win32CallBackに指定するコールバック関数
    ''' </summary>
    ''' <remarks>
    ''' キーボードフォーカスを持つウィンドウでF10が押された時、そのフォームに処理を任せる。
    ''' </remarks>
    <SecurityCritical()> _
    Private Shared Function KeyboardHook(
                            ByVal pm_nCode As Integer,
                            ByVal pm_wParam As IntPtr,
                            ByVal pm_lParam As IntPtr
                            ) As Int32

        Dim keyboardInfo As New Win32KeyboardHookStruct

        Dim targetWin As Window = Nothing ' キーボードフォーカスを持つウィンドウ
        ' Shared because native code calls it without a form instance; it finds the target through
        ' 梱, taking the first registered window that has keyboard focus within it. Keys pressed
        ' while none of those windows has focus pass on unchanged.
        For i As Integer = 0 To 梱.Count - 1

            If 梱(i).IsKeyboardFocusWithin Then
                targetWin = 梱(i)
                Exit For
            End If
        Next

        If targetWin Is Nothing Then
            Return CallNextHookEx(佐, pm_nCode, pm_wParam, pm_lParam)
        Else
            If pm_nCode < 0 Then

                'HC_ACTION より小さい場合はメッセージを処理せず、CallNextHookEx関数を呼び出す。
                Return CallNextHookEx(佐, pm_nCode, pm_wParam, pm_lParam)

            Else
                keyboardInfo = CType(Marshal.PtrToStructure(pm_lParam, keyboardInfo.GetType()), Win32KeyboardHookStruct)

                ' F10 key-down and key-up are both caught, since wParam is not checked.
                ' BeginInvoke queues the work so the hook returns at once, and returning 1
                ' withholds the key from the rest of the hook chain and from the window, so the
                ' system's own F10 handling does not run.
                If keyboardInfo.VKCode = 121 Then  'F10の押下
                    targetWin.Dispatcher.BeginInvoke(左, New Object() {targetWin, Keyboard.FocusedElement, pm_wParam.ToInt32()})
                    Return 1
                End If
            End If

            Return CallNextHookEx(佐, pm_nCode, pm_wParam, pm_lParam)
        End If

    End Function

    ''' <summary>
    ''' F10による処理をアプリケーションスレッドで実行する
    ''' </summary>
    ''' <param name="pm_window"></param>
    ''' <param name="pm_inputElement"></param>
    ''' <param name="pm_msg"></param>
    Private Shared Sub EmulateF10Key(ByVal pm_window As Window, ByVal pm_inputElement As IInputElement, ByVal pm_msg As Integer)
        ' Runs on the window's thread. Only a focused Control gets the emulated key; for any other
        ' focused element, or none, nothing happens. The KeyEventArgs carries F10 with timestamp 0
        ' and KeyDown as its routed event.
        If TypeOf pm_inputElement Is Control Then
            Dim targetControl As Control = CType(pm_inputElement, Control)
            Dim source As PresentationSource = PresentationSource.FromDependencyObject(targetControl)
            Dim myKeyEvent As New KeyEventArgs(Keyboard.PrimaryDevice, source, 0, Key.F10) With {
                .RoutedEvent = UIElement.KeyDownEvent
            }
            ' For messages 痕 or 艮, the form found in 混 receives the same event object in its
            ' PreviewKeyDown handler and then its KeyDown handler, called directly rather than
            ' raised through WPF routing; 紺 and 魂 are accepted but do nothing.
            If pm_msg = 痕 OrElse pm_msg = 艮 Then
                ' PreviewKeyDown と KeyDown をエミュレート
                混(pm_window).EH_PreviewKeyDown(targetControl, myKeyEvent)
                混(pm_window).EH_KeyDown(targetControl, myKeyEvent)

            ElseIf pm_msg = 紺 Then

            ElseIf pm_msg = 魂 Then

            End If
        End If
    End Sub

#End Region

#Region " フォーカスソーサー用アニメーション "

    ''' <summary>
    ''' SLISTボタンの点滅を開始する
    ''' </summary>
    Public Sub StartFlashSListButton(ByVal brightBrush As Brush, ByVal starBrush As Brush)
        ' Rejects null brushes, and brushes of different runtime types such as a SolidColorBrush
        ' with a LinearGradientBrush, before any state changes.
        If brightBrush Is Nothing Then
            Throw New WorkFrameException("@@@@@ StartFlashSListButton: パラメタ brightBrush に null は指定できません。必ず Brush を指定してください。")
        End If
        If starBrush Is Nothing Then
            Throw New WorkFrameException("@@@@@ StartFlashSListButton: パラメタ starBrush に null は指定できません。必ず Brush を指定してください。")
        End If
        If Not brightBrush.GetType().Equals(starBrush.GetType()) Then
            Throw New WorkFrameException("@@@@@ StartFlashSListButton: パラメタ brightBrush と starBrush の型が不一致です。同じタイプの Brush を指定してください。")
        End If
        ' After validation the method only records state: it clears Presentation.刎, stores the
        ' brushes in 沙 and 瑳, saves the background and sets 査; no animation starts within this
        ' method.
        Me.Presentation.刎 = False
        沙 = brightBrush
        瑳 = starBrush

        'アニメーション終了時にボタンの色を戻す為に保持
        砂 = ButtonSList.Background

        査 = True
    End Sub

#End Region

#Region " ウィンドウメッセージ処理 "
    ''' <summary>
    ''' SC_SIZE
    ''' </summary>
    Private Const 詐 As Integer = 61440
    ''' <summary>
    ''' WM_INITMENU
    ''' </summary>
    Private Const 坐 As Integer = 278
    ''' <summary>
    ''' WM_SIZING
    ''' </summary>
    Private Const 座 As Integer = 532

    ''' <summary>
    ''' ウィンドウメッセージを処理する
    ''' </summary>
    ''' <remarks>
    ''' システムメニューの「サイズ変更」を無効にし、サイズ変更中は縦横比を保つ。
    ''' </remarks>
    <SecurityCritical(), _
    EditorBrowsable(EditorBrowsableState.Never)> _
    Public Function ow(ByVal p1 As IntPtr, ByVal p2 As Integer, ByVal p3 As IntPtr, ByVal p4 As IntPtr, ByRef p5 As Boolean) As IntPtr

        ' Has the HwndSourceHook shape: p1 window handle, p2 message, p3 wParam, p4 lParam, p5
        ' handled. p5 is never set and zero is returned, so WPF still does its default processing
        ' of every message.
        Const MF_GRAYED As Int32 = &H1
        Const MF_BYCOMMAND As Int32 = &H0

        Select Case p2

            ' WM_INITMENU arrives each time a menu is about to open, so the Size item is grayed
            ' every time rather than once.
            Case 坐
                Dim interopWin As New WindowInteropHelper(myForm)

                ' システムメニューのハンドルを取得する
                Dim window_menu As Integer = DOPL.GetSystemMenu(interopWin.Handle, 0)

                ' 「サイズ変更」を無効にする
                EnableMenuItem(window_menu, 詐, MF_BYCOMMAND Or MF_GRAYED)

                ' メニューを再描画する
                DrawMenuBar(interopWin.Handle)

            ' For WM_SIZING, wParam names the dragged edge and lParam points to the proposed RECT,
            ' which KeepAspectRatioOnSizing rewrites in place; this happens only while 哉 is True.
            Case 座
                If 哉 Then
                    '画面のサイズを縦横比を保つ範囲に抑える
                    Me.KeepAspectRatioOnSizing(p4, p3.ToInt32)
                End If

        End Select
        Return IntPtr.Zero
    End Function
    <SecurityCritical()> _
    Private Function KeepAspectRatioOnSizing(ByRef pm_lParam As IntPtr, ByVal pm_direction As Integer) As Boolean
        ' Rewrites the native RECT during a drag so the inner area keeps ratio 頃, and scales the
        ' content to match with a RenderTransform.
        If Not TypeOf myForm.Content Is FrameworkElement Then
            Return False
        End If
        Dim normalSizedWin32_RECT As Win32_RECT = CType(Marshal.PtrToStructure(pm_lParam, GetType(Win32_RECT)), Win32_RECT)
        Dim content As FrameworkElement = CType(myForm.Content, FrameworkElement)
        '縦横比を維持するケース
        Dim isKeepAR As Boolean = True
        '上側を固定するケース
        Dim isTopFix As Boolean = False
        '左側を固定するケース
        Dim isLeftFix As Boolean = False
        '縦方向のサイズ
        Dim fixHSize As Double = -1
        '横方向のサイズ
        Dim fixWSize As Double = -1
        Dim isFix As Boolean = False
        Dim resizedWidth As Double
        Dim resizedHeight As Double
        Dim isArrowIn As Boolean = False

        ' pm_direction uses the WM_SIZING edge codes: 1 left, 2 right, 3 top, 4 top-left, 5
        ' top-right, 6 bottom, 7 bottom-left, 8 bottom-right. Top and bottom drags derive the
        ' width from the height; the others derive the height from the width. The flags keep the
        ' edges opposite the dragged ones in place, so for 4 the right and bottom stay put; any
        ' other code keeps the defaults, width-driven with top and left moving.
        Select Case pm_direction
            Case 1, 2, 8
                '幅を基準に高さを決める
                isKeepAR = True
                isLeftFix = True
                isTopFix = True
            Case 3
                '高さを基準に幅を決める
                isKeepAR = False
                isLeftFix = True
                isTopFix = False
            Case 6
                '高さを基準に幅を決める
                isKeepAR = False
                isLeftFix = True
                isTopFix = True
            Case 5
                '幅を基準に高さを決める
                isKeepAR = True
                isLeftFix = True
                isTopFix = False
            Case 4
                '幅を基準に高さを決める
                isKeepAR = True
                isLeftFix = False
                isTopFix = False
            Case 7
                '幅を基準に高さを決める
                isKeepAR = True
                isLeftFix = False
                isTopFix = True
        End Select

        ' The dragged inner width fixes the height. Only the height is written unless the derived
        ' height exceeds the maximum track height; then the height is clamped, the width shrinks
        ' to match, and isArrowIn makes the width be written too.
        If isKeepAR Then
            fixWSize = normalSizedWin32_RECT.Right - normalSizedWin32_RECT.Left - 今
            fixHSize = fixWSize / 頃
            isFix = True
            '現在の最大サイズよりも大きければ最大サイズで縮小させる。
            If fixHSize + 困 > SystemParameters.MaximumWindowTrackHeight Then
                fixHSize = SystemParameters.MaximumWindowTrackHeight - 困
                fixWSize = fixHSize * 頃
                isFix = True
                isArrowIn = True

            End If

        Else
            ' The width is always written here; the height is rewritten only when the derived
            ' width exceeds the maximum track width and both are pulled back.
            fixHSize = normalSizedWin32_RECT.Bottom - normalSizedWin32_RECT.Top - 困
            fixWSize = fixHSize * 頃
            isArrowIn = True
            '現在の最大サイズよりも大きければ最大サイズで縮小させる。
            If fixWSize + 今 > SystemParameters.MaximumWindowTrackWidth Then
                fixWSize = SystemParameters.MaximumWindowTrackWidth - 今
                fixHSize = fixWSize / 頃
                isFix = True
                isArrowIn = True
            End If
        End If
        ' Example: 頃 = 4/3, 今 = 16, 困 = 39 and a right-edge drag to a 1016-wide RECT give fixWSize
        ' 1000 and fixHSize 750, so Bottom becomes Top + 789, and the content is scaled 1.25 if 込
        ' is 800 and 此 is 600. CInt rounds to the nearest integer.
        If isFix Then
            If isTopFix Then
                normalSizedWin32_RECT.Bottom = normalSizedWin32_RECT.Top + CInt(fixHSize + 困)
            Else
                normalSizedWin32_RECT.Top = normalSizedWin32_RECT.Bottom - CInt(fixHSize + 困)

            End If

        End If
        If isArrowIn Then
            If isLeftFix Then
                normalSizedWin32_RECT.Right = normalSizedWin32_RECT.Left + CInt(fixWSize + 今)
            Else
                normalSizedWin32_RECT.Left = normalSizedWin32_RECT.Right - CInt(fixWSize + 今)
            End If
        End If
        ' The scale factors come from the final sizes, so they follow any clamping applied to the
        ' RECT.
        resizedWidth = fixWSize / 込
        resizedHeight = fixHSize / 此
        myForm.SizeToContent = SizeToContent.Manual
        content.RenderTransform = New ScaleTransform(resizedWidth, resizedHeight)
        ' Writing the struct back to lParam makes Windows use the adjusted rectangle; without it
        ' the drag would keep the raw size.
        Marshal.StructureToPtr(normalSizedWin32_RECT, pm_lParam, True)
        Return True
    End Function
    ''' <summary>
    ''' アプリケーションウィンドウの位置とサイズを定義する矩形を表す構造体
    ''' </summary>
    ''' <remarks>
    ''' typedef struct _RECT {
    '''  LONG left;
    '''  LONG top;
    '''  LONG right;
    '''  LONG bottom;
    ''' } RECT, *PRECT
    ''' </remarks>
    Private Structure Win32_RECT
        ''' <summary>
        ''' Four 32-bit fields in left, top, right, bottom order, the same sequential layout as
        ''' RECT, so Marshal can copy it to and from the WM_SIZING lParam.
        ''' </summary>
        Friend Left As Int32
        Friend Top As Int32
        Friend Right As Int32
        Friend Bottom As Int32
    End Structure

    Private Enum GetWindowLongIndex As Int32
        ''' <summary>
        ''' Standard GetWindowLong offsets; DisableMaximizeButton reads and writes the GWL_STYLE
        ''' slot.
        ''' </summary>
        GWL_WNDPROC = -4
        GWL_HINSTANCE = -6
        GWL_HWNDPARENT = -8
        GWL_STYLE = -16
        GWL_EXSTYLE = -20
        GWL_USERDATA = -21
        GWL_ID = -12
    End Enum

    ''' <summary>
    ''' The Guid attribute binds the interface to its COM identity; as an IUnknown-based interface
    ''' its methods are called through vtable slots in declaration order, so members cannot be
    ''' reordered freely.
    ''' </summary>
    <Guid("56FDF342-FD6D-11D0-958A-006097C9A090"), _
    ComVisible(True), _
    InterfaceType(ComInterfaceType.InterfaceIsIUnknown)> _
    Private Interface ITaskbarList
        Sub HrInit()
        Sub ActivateTab(<[In]()> ByVal hwnd As IntPtr)
    End Interface

    ''' <summary>
    ''' ウィンドウスタイル
    ''' </summary>
    <Flags()> _
    Public Enum WindowStyles As Integer
        ''' <summary>
        ''' Flags values of the native window styles; several names share a value, such as WS_TILED
        ''' and WS_OVERLAPPED, WS_ICONIC and WS_MINIMIZE, WS_SIZEBOX and WS_THICKFRAME, and WS_GROUP
        ''' and WS_TABSTOP with the minimize and maximize box bits.
        ''' </summary>
        WS_OVERLAPPED = &H0
        WS_POPUP = &H80000000
        WS_CHILD = &H40000000
        WS_MINIMIZE = &H20000000
        WS_VISIBLE = &H10000000
        WS_DISABLED = &H8000000
        WS_CLIPSIBLINGS = &H4000000
        WS_CLIPCHILDREN = &H2000000
        WS_MAXIMIZE = &H1000000
        WS_BORDER = &H800000
        WS_DLGFRAME = &H400000
        WS_VSCROLL = &H200000
        WS_HSCROLL = &H100000
        WS_SYSMENU = &H80000
        WS_THICKFRAME = &H40000
        WS_GROUP = &H20000
        WS_TABSTOP = &H10000
        WS_MINIMIZEBOX = &H20000
        WS_MAXIMIZEBOX = &H10000
        WS_CAPTION = &HC00000
        WS_TILED = &H0
        WS_ICONIC = &H20000000
        WS_SIZEBOX = &H40000
        ''' <summary>
        ''' 0xCF0000 combines caption, system menu, thick frame and both box bits; WS_POPUPWINDOW
        ''' combines popup, border and system menu.
        ''' </summary>
        WS_TILEDWINDOW = &HCF0000
        WS_OVERLAPPEDWINDOW = &HCF0000
        WS_POPUPWINDOW = &H80880000
        WS_CHILDWINDOW = &H40000000
    End Enum
#End Region

#Region " 表示状態の変更 "
    ''' <summary>
    ''' ウィンドウが非表示になった時、親フォームに非表示になったサブフォームを通知する
    ''' </summary>
    Public Sub EH_WindowVisibleChanged(ByVal pm_sender As Object, ByVal pm_args As DependencyPropertyChangedEventArgs)
        ' Only a sub form that becomes hidden is reported, by storing its FormBaseId in the
        ' parent; becoming visible, or hiding a main form with no parentFB, changes nothing.
        If Not myForm.IsVisible AndAlso parentFB IsNot Nothing Then
            parentFB.hidingSubFormBaseId = FormBaseId
        End If
    End Sub
#End Region

#Region " 有効・無効化（スーパークラスによる再定義は無い） "

    ''' <summary>
    ''' コントロールの状態（有効／無効）を保持するクラス
    ''' </summary>
    Friend Class ControlEnabled
        ''' <summary>
        ''' TargetControl is typed Object, but the constructor stores a UIElement and Restore casts
        ''' it back to UIElement.
        ''' </summary>
        Friend TargetControl As Object
        Friend SavedEnabled As Boolean
        ''' <summary>
        ''' コントロールと、その時点の状態を保持する。
        ''' </summary>
        Friend Sub New(ByVal pm_control As UIElement)
            ' The state is captured once here from DOPL.竊, so later changes to the control do not
            ' alter what Restore puts back.
            Me.TargetControl = pm_control
            Me.SavedEnabled = DOPL.竊(pm_control)
        End Sub

        ''' <summary>
        ''' 保持していた状態に戻します。
        ''' </summary>
        Friend Sub Restore()
            ' Writes the captured value back, undoing any change to IsEnabled made since the
            ' snapshot.
            CType(Me.TargetControl, UIElement).IsEnabled = Me.SavedEnabled
        End Sub
    End Class

#End Region

End Class
