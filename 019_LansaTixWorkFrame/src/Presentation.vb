' Drives the visual effects on a form's labels and buttons through WPF animations: a gradient
' flash when a label or button is focused, a hover zoom for buttons, a growing glow on one label,
' and timed background colour changes. Every animation target is registered under a generated name
' in ownerForm.myForm's name scope, and storyboards are begun against that element, so ownerForm
' must be set before any animation is built. The flash setup builds animations once that take each
' stop of a shared bright brush back to its own colour. FocusLabel and FocusButton then paint
' those stops with the star colours and restart the storyboard. The Start methods must run before
' the Focus, Show and Apply methods, which read the fields that setup fills.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Animation

Public Class Presentation

  ''' <summary>
  ''' Read only by StartBrightCaptionButtonHelper, where True makes the button gradient animations
  ''' repeat forever; set it before StartFlashButton, since animations already built keep the repeat
  ''' setting they were given.
  ''' </summary>
  Friend RepeatButtonFlash As Boolean ' ボタンのフラッシュアニメーションを繰り返すか

  ''' <summary>
  ''' Used both as the middle stop offset and as the brightness passed to YUVColor for the normal
  ''' and bright brushes; 0.5 puts the middle stop halfway along the gradient.
  ''' </summary>
  Private Const NORMAL_BRIGHTNES As Double = 0.5
  ''' <summary>
  ''' Used only in BeginFlashControl, where it is the length in seconds of each fade cycle: 0.7 s.
  ''' </summary>
  Private Const FLASH_BRIGHTNES As Double = 0.7

  ''' <summary>
  ''' Brushes shown by labels and buttons that do not have the flash; ApplyLabelColors and
  ''' ApplyButtonColors give one instance to every item.
  ''' </summary>
  Private labelNormalBrush As System.Windows.Media.Brush
  Private buttonNormalBrush As System.Windows.Media.Brush

  ''' <summary>
  ''' The single bright instances handed to whichever control has the flash; their gradient stops
  ''' are what the storyboards animate.
  ''' </summary>
  Private labelBrightBrush As System.Windows.Media.Brush
  Private buttonBrightBrush As System.Windows.Media.Brush

  ''' <summary>
  ''' Never shown directly: ApplyFocus copies their stop colours into the bright brush to start each
  ''' flash, so they need as many stops as the bright brush.
  ''' </summary>
  Private labelStarBrush As System.Windows.Media.Brush
  Private buttonStarBrush As System.Windows.Media.Brush

  ''' <summary>
  ''' Normal foregrounds are restored on reset, the bright foreground is the brush a focused control
  ''' shows and the storyboard animates, and the flash foreground only supplies the starting colour.
  ''' </summary>
  Private labelNormalForeground As System.Windows.Media.SolidColorBrush
  Private buttonNormalForeground As System.Windows.Media.SolidColorBrush
  Private labelBrightForeground As System.Windows.Media.SolidColorBrush
  Private buttonBrightForeground As System.Windows.Media.SolidColorBrush
  Private labelFlashForeground As System.Windows.Media.SolidColorBrush
  Private buttonFlashForeground As System.Windows.Media.SolidColorBrush


  ''' <summary>フラッシュ中のラベル</summary>
  Private flashingLabel As System.Windows.Controls.Control

  ''' <summary>フラッシュ中のボタン</summary>
  Private flashingButton As System.Windows.Controls.Control


  ''' <summary>ラベルのグラデーションをアニメーションする</summary>
  Private labelGradientAnimated As Boolean

  ''' <summary>ラベルの前景色をアニメーションする</summary>
  Private labelForegroundAnimated As Boolean

  ''' <summary>ボタンのグラデーションをアニメーションする</summary>
  Private buttonGradientAnimated As Boolean

  ''' <summary>ボタンの前景色をアニメーションする</summary>
  Private buttonForegroundAnimated As Boolean


  ''' <summary>ラベルのグラデーションをアニメーションするストーリーボード</summary>
  Private labelStoryboard As System.Windows.Media.Animation.Storyboard

  ''' <summary>ボタンのグラデーションをアニメーションするストーリーボード</summary>
  Private buttonStoryboard As System.Windows.Media.Animation.Storyboard


  ''' <summary>ラベルのアニメーション用</summary>
  Private animationNameScope As System.Windows.NameScope

  ''' <summary>ラベルのグラデーションのアニメーション</summary>
  Private labelColorAnimations As System.Collections.Generic.List(Of System.Windows.Media.Animation.ColorAnimation)

  ''' <summary>ラベルの前景色のアニメーション</summary>
  Private labelForegroundAnimation As System.Windows.Media.Animation.ColorAnimation

  ''' <summary>ボタンのグラデーションのアニメーション</summary>
  Private buttonColorAnimations As System.Collections.Generic.List(Of System.Windows.Media.Animation.ColorAnimation)

  ''' <summary>ボタンの前景色のアニメーション</summary>
  Private buttonForegroundAnimation As System.Windows.Media.Animation.ColorAnimation


  ''' <summary>ラベルのアニメーション時間</summary>
  Private labelDuration As Duration

  ''' <summary>ボタンのアニメーション時間</summary>
  Private buttonDuration As Duration


  ''' <summary>
  ''' Width of the blend band in ChangeBackgroundColor: the old colour's stop starts 0.1 ahead of
  ''' the moving edge of the new colour.
  ''' </summary>
  Private Const APPEND_RATE As Double = 0.1
  ''' <summary>
  ''' Used both as the final scale of a hovered button, 1.5 times its size, and as the brightness
  ''' passed when building the bright gradient brushes.
  ''' </summary>
  Private Const EXPAND_RATE As Double = 1.5 ' 拡大率

  ''' <summary>拡大アニメーション用ストーリーボード</summary>
  Private expandStoryboard As Storyboard

  ''' <summary>水平拡大アニメーション用</summary>
  Private expandXAnimation As DoubleAnimation

  ''' <summary>垂直拡大アニメーション用</summary>
  Private expandYAnimation As DoubleAnimation

  ''' <summary> 拡大中のボタンと元の ZIndex を記録する Dictionary </summary>
  ''' <remarks>
  ''' <para>・Key [System.Windows.Controls.Button] 拡大中のボタン</para>
  ''' <para>・Value [int] ボタンの Zindex</para>
  ''' </remarks>
  Private savedZIndexes As Dictionary(Of Button, Integer)


  ''' <summary>拡大アニメーションの時間</summary>
  Private expandDuration As Duration

  ''' <summary>ボタン拡大用</summary>
  Private expandTransform As System.Windows.Media.ScaleTransform

  ''' <summary>超目立ちエフェクトの色</summary>
  Private superBrightColor As System.Windows.Media.Color

  ''' <summary>超目立ちエフェクトを表示中のコントロール</summary>
  Private superBrightControl As System.Windows.Controls.Control


  ''' <summary>超目立ちエフェクトのぼかしアニメーション</summary>
  Private glowAnimation As System.Windows.Media.Animation.DoubleAnimation

  ''' <summary>超目立ちエフェクト機能が有効か </summary>
  ''' <remarks>
  ''' <para>・設定は StartSuperBright メソッドによって行う</para>
  ''' </remarks>
  Private superBrightEnabled As Boolean

  ''' <summary>超目立ちエフェクト用グローオブジェクト</summary>
  Private glowEffect As System.Windows.Media.Effects.DropShadowEffect


#Region "ボタンなどの色を変更する"
#Region "色の記録を残す"

  ''' <summary>
  ''' Keyed by generated animation name, it holds the control and colour to set once a sweep started
  ''' by ChangeBackgroundColor completes.
  ''' </summary>
  Private pendingColorChanges As Dictionary(Of String, ControlAndColorPair)
  ''' <summary>
  ''' Keyed by control, the background it had before its first BeginFlashControl call, put back by
  ''' EndFlashControl.
  ''' </summary>
  Private savedBackgrounds As Dictionary(Of System.Windows.Controls.Control, System.Windows.Media.Brush)
  ''' <summary>
  ''' Keyed by control, the storyboard running its flash, so a later BeginFlashControl or
  ''' EndFlashControl can stop it.
  ''' </summary>
  Private flashStoryboards As Dictionary(Of System.Windows.Controls.Control, System.Windows.Media.Animation.Storyboard)
#End Region


  ''' <summary>
  ''' Selects the brush shape in the colour-based StartFlashLabel and StartFlashButton; a value
  ''' outside these two matches no Case there.
  ''' </summary>
  Public Enum FlashPattern As Integer
    SimpleRadialGradient = 1
    SimpleLinearGradient = 3
  End Enum

  ''' <summary>
  ''' Gradiation fades the whole background at once through ChangeBrush; the other four sweep the
  ''' new colour across the control in the named direction.
  ''' </summary>
  Public Enum BackgroundChangeStyle As Integer
    Gradiation = 0
    LeftToRight = 1
    RightToLeft = 2
    TopToBottom = 3
    BottomToTop = 4
  End Enum

#End Region

#Region "画面表示を合わせる"

  ''' <summary>
  ''' Holds what BackgroundAnimation_Completed needs to finish a sweep: the control and the solid
  ''' colour to leave on it.
  ''' </summary>
  Friend Class ControlAndColorPair

    Friend TargetControl As System.Windows.Controls.Control
    Friend TargetColor As System.Windows.Media.Color

    Friend Sub New( _
                   ByVal pm_control As System.Windows.Controls.Control, _
                   ByVal pm_color As System.Windows.Media.Color)
      TargetControl = pm_control
      TargetColor = pm_color
    End Sub
  End Class

#End Region

  ''' <summary>
  ''' Prefix of the names given to animation targets in the form's name scope; NextAnimationName
  ''' appends the counter.
  ''' </summary>
  Private Const NAME_PREFIX As String = "LansaTix_Animation_"
  Private nameCounter As Integer

  ''' <summary>
  ''' Its myForm element supplies the name scope for every registered target and is the element
  ''' passed to Storyboard.Begin.
  ''' </summary>
  Private ownerForm As FormBase

  ''' <summary>
  ''' Target property paths for storyboard animations: a gradient stop's colour and a solid brush's
  ''' colour.
  ''' </summary>
  Private Shared ReadOnly gradientStopColorPath As New PropertyPath(Windows.Media.GradientStop.ColorProperty)
  Private Shared ReadOnly solidColorBrushColorPath As New PropertyPath(Windows.Media.SolidColorBrush.ColorProperty)

  Private Shared scaleXPath As PropertyPath = New PropertyPath(System.Windows.Media.ScaleTransform.ScaleXProperty) '拡大用（横）
  Private Shared scaleYPath As PropertyPath = New PropertyPath(System.Windows.Media.ScaleTransform.ScaleYProperty) '拡大用（縦）


#Region "簡単アニメーション"

  ''' <summary>
  ''' Builds normal, bright and white star brushes of the chosen shape from plain colours, installs
  ''' them with the foreground colours, then paints every label with the normal brush. Bright and
  ''' star brushes both get three stops, which CreateColorAnimations requires. The bright foreground
  ''' colour is passed as both the bright and the flash foreground, so the text keeps one colour
  ''' during a flash.
  ''' </summary>
  Public Sub StartFlashLabel( _
               ByVal pm_pattern As FlashPattern, _
               ByVal pm_normalBackground As Color, _
               ByVal pm_brightBackground As Color, _
               ByVal pm_normalForeground As Color, _
               ByVal pm_brightForeground As Color _
               )

    ' A pattern other than the two listed skips the brush setup; the foreground setup and
    ' ApplyLabelColors still run.
    Select Case pm_pattern
      Case FlashPattern.SimpleLinearGradient
        ' Normal linear brush: the given colour at the top, a derived colour at 0.5 and black at
        ' the bottom, because the 90 degree angle runs the gradient downward.
        Dim lgb_normal As System.Windows.Media.LinearGradientBrush = CreateNormalLinearBrush(pm_normalBackground, NORMAL_BRIGHTNES, NORMAL_BRIGHTNES)
        ' Bright brush: white at the top, a middle colour derived with brightness 1.5 at 0.5, and
        ' the bright colour at the bottom.
        Dim lgb_bright As System.Windows.Media.LinearGradientBrush = CreateBrightLinearBrush(pm_brightBackground, EXPAND_RATE, NORMAL_BRIGHTNES)
        ' All three stops are white, so each flash starts from white and fades to the bright
        ' brush's colours.
        Dim lgb_flash As System.Windows.Media.LinearGradientBrush = CreateWhiteLinearBrush(NORMAL_BRIGHTNES)

        StartBrightCaptionLabelHelper(lgb_normal, lgb_bright, lgb_flash)

      Case FlashPattern.SimpleRadialGradient
        ' The radial normal brush uses 0.3 for both brightness and middle offset instead of 0.5.
        Dim rgb_normal As System.Windows.Media.RadialGradientBrush = CreateNormalRadialBrush(pm_normalBackground, 0.3, 0.3)
        Dim rgb_bright As System.Windows.Media.RadialGradientBrush = CreateBrightRadialBrush(pm_brightBackground, EXPAND_RATE, NORMAL_BRIGHTNES)
        Dim rgb_flash As System.Windows.Media.RadialGradientBrush = CreateWhiteRadialBrush(NORMAL_BRIGHTNES)

        StartBrightCaptionLabelHelper(rgb_normal, rgb_bright, rgb_flash)

    End Select

    ' Runs before ApplyLabelColors so that call sees labelForegroundAnimated set and paints the
    ' normal foreground as well.
    StartFlashLabelForegruond(pm_normalForeground, pm_brightForeground, pm_brightForeground)

    ApplyLabelColors()
  End Sub

  ''' <summary>
  ''' Same steps as the colour-based StartFlashLabel, for buttons; whether the flash repeats depends
  ''' on RepeatButtonFlash at this moment.
  ''' </summary>
  Public Sub StartFlashButton( _
             ByVal pm_pattern As FlashPattern, _
             ByVal pm_normalBackground As Color, _
             ByVal pm_brightBackground As Color, _
             ByVal pm_normalForeground As Color, _
             ByVal pm_brightForeground As Color _
             )

    Select Case pm_pattern
      Case FlashPattern.SimpleLinearGradient
        Dim lgb_normal As System.Windows.Media.LinearGradientBrush = CreateNormalLinearBrush(pm_normalBackground, NORMAL_BRIGHTNES, NORMAL_BRIGHTNES)
        Dim lgb_bright As System.Windows.Media.LinearGradientBrush = CreateBrightLinearBrush(pm_brightBackground, EXPAND_RATE, NORMAL_BRIGHTNES)
        Dim lgb_flash As System.Windows.Media.LinearGradientBrush = CreateWhiteLinearBrush(NORMAL_BRIGHTNES)

        StartBrightCaptionButtonHelper(lgb_normal, lgb_bright, lgb_flash)

      Case FlashPattern.SimpleRadialGradient
        Dim rgb_normal As System.Windows.Media.RadialGradientBrush = CreateNormalRadialBrush(pm_normalBackground, 0.3, 0.3)
        Dim rgb_bright As System.Windows.Media.RadialGradientBrush = CreateBrightRadialBrush(pm_brightBackground, EXPAND_RATE, NORMAL_BRIGHTNES)
        Dim rgb_flash As System.Windows.Media.RadialGradientBrush = CreateWhiteRadialBrush(NORMAL_BRIGHTNES)

        StartBrightCaptionButtonHelper(rgb_normal, rgb_bright, rgb_flash)

    End Select

    StartFlashButtonForegruond(pm_normalForeground, pm_brightForeground, pm_brightForeground)

    ApplyButtonColors()
  End Sub

#End Region

#Region "引数で指定できる"

#Region "ラベル"
  ''' <summary>
  ''' Pass-through overload: typing both bright and star brushes as LinearGradientBrush keeps their
  ''' types equal, which CreateColorAnimations checks; the normal brush may be any gradient.
  ''' </summary>
  Public Sub StartFlashLabel(ByVal pm_normalBrush As System.Windows.Media.GradientBrush, _
                    ByVal pm_brightBrush As System.Windows.Media.LinearGradientBrush, _
                    ByVal pm_flashBrush As System.Windows.Media.LinearGradientBrush _
                    )


    StartBrightCaptionLabelHelper(pm_normalBrush, pm_brightBrush, pm_flashBrush)

  End Sub

  ''' <summary>ラベルのフラッシュを RadialGradientBrush で開始する</summary>
  ''' <param name="pm_normalBrush">ラベルの通常(暗)色(System.Windows.Media.GradientBrush)</param>
  ''' <param name="pm_brightBrush">ラベルの明色(System.Windows.Media.RadialGradientBrush)</param>
  ''' <param name="pm_flashBrush">ラベルの星の色(System.Windows.Media.RadialGradientBrush)</param>
  Public Sub StartFlashLabel(ByVal pm_normalBrush As System.Windows.Media.GradientBrush, _
                    ByVal pm_brightBrush As System.Windows.Media.RadialGradientBrush, _
                    ByVal pm_flashBrush As System.Windows.Media.RadialGradientBrush _
                    )

    StartBrightCaptionLabelHelper(pm_normalBrush, pm_brightBrush, pm_flashBrush)
  End Sub

#End Region

#Region "ボタン"
  ''' <summary>
  ''' Button counterpart of the brush-based StartFlashLabel overloads; the repeat setting comes from
  ''' RepeatButtonFlash.
  ''' </summary>
  Public Sub StartFlashButton(ByVal pm_normalBrush As System.Windows.Media.GradientBrush, _
                    ByVal pm_brightBrush As System.Windows.Media.LinearGradientBrush, _
                    ByVal pm_flashBrush As System.Windows.Media.LinearGradientBrush _
                    )


    StartBrightCaptionButtonHelper(pm_normalBrush, pm_brightBrush, pm_flashBrush)

  End Sub
  ''' <summary>
  ''' ボタンのフラッシュを RadialGradientBrush で開始する
  ''' </summary>
  ''' <param name="pm_basicBrush">ボタンの通常色</param>
  ''' <param name="pm_brightBrush">ボタンの明色</param>
  ''' <param name="pm_flashBrush">ボタンの星の色</param>
  Public Sub StartFlashButton(ByVal pm_basicBrush As System.Windows.Media.GradientBrush, _
                    ByVal pm_brightBrush As System.Windows.Media.RadialGradientBrush, _
                    ByVal pm_flashBrush As System.Windows.Media.RadialGradientBrush _
                    )


    StartBrightCaptionButtonHelper(pm_basicBrush, pm_brightBrush, pm_flashBrush)

  End Sub
#End Region

#End Region

#Region "前景色｜アニメーション設定"

  ''' <summary>
  ''' Creates the three foreground brushes and adds one animation to the label storyboard that takes
  ''' the bright foreground brush to pm_brightColor. ApplyFocus later sets that brush to the flash
  ''' colour and begins the storyboard, so the text fades from the flash colour to the bright one.
  ''' </summary>
  Public Sub StartFlashLabelForegruond(ByVal pm_normalColor As Color, ByVal pm_brightColor As Color, ByVal pm_flashColor As Color)

    '１）色
    labelNormalForeground = New SolidColorBrush(pm_normalColor)
    labelBrightForeground = New SolidColorBrush(pm_brightColor)
    labelFlashForeground = New SolidColorBrush(pm_flashColor)

    '２）アニメーション生成
    labelForegroundAnimation = CreateColorAnimation(labelBrightForeground, solidColorBrushColorPath, pm_brightColor, labelDuration)
    ' Each call adds one more animation to the storyboard; earlier ones stay in it.
    labelStoryboard.Children.Add(labelForegroundAnimation)

    labelForegroundAnimated = True

  End Sub

  ''' <summary>
  ''' Button counterpart of StartFlashLabelForegruond, using buttonDuration and the button
  ''' storyboard.
  ''' </summary>
  Public Sub StartFlashButtonForegruond(ByVal pm_basicColor As Color, ByVal pm_brightColor As Color, ByVal pm_flashColor As Color)

    '１）色
    buttonNormalForeground = New SolidColorBrush(pm_basicColor)
    buttonBrightForeground = New SolidColorBrush(pm_brightColor)
    buttonFlashForeground = New SolidColorBrush(pm_flashColor)

    '２）アニメーション生成
    buttonForegroundAnimation = CreateColorAnimation(buttonBrightForeground, solidColorBrushColorPath, pm_brightColor, buttonDuration)
    buttonStoryboard.Children.Add(buttonForegroundAnimation)

    buttonForegroundAnimated = True

  End Sub

#End Region


#Region "フォーカスGⅩ.コントロール"

  ''' <summary>
  ''' Moves the flash to target; the previous label goes back to normal first, because only one
  ''' label at a time should show the single bright brush.
  ''' </summary>
  Friend Sub FocusLabel(ByVal target As System.Windows.Controls.Control)

    ResetLabelFocus()

    ApplyFocus(ownerForm.myForm, _
       target, _
       labelGradientAnimated, labelForegroundAnimated, labelNormalForeground, labelBrightForeground, labelFlashForeground, labelNormalBrush, labelBrightBrush, labelStarBrush, labelStoryboard)

    ' Recorded so the next ResetLabelFocus knows which label to restore.
    flashingLabel = target

  End Sub

  ''' <summary>
  ''' Button counterpart of FocusLabel, with the same reset-then-apply order.
  ''' </summary>
  Friend Sub FocusButton(ByVal target As System.Windows.Controls.Control)

    ResetButtonFocus()

    ApplyFocus(ownerForm.myForm, _
     target, _
     buttonGradientAnimated, buttonForegroundAnimated, buttonNormalForeground, buttonBrightForeground, buttonFlashForeground, buttonNormalBrush, buttonBrightBrush, buttonStarBrush, buttonStoryboard)

    flashingButton = target

  End Sub

  ''' <summary>
  ''' Shared worker for FocusLabel and FocusButton. Each storyboard animation drives a stop of
  ''' brightBrush back to the colour it had when the animation was built. Setting the stops to the
  ''' star colours and beginning the storyboard therefore makes the brush fade from star colours to
  ''' bright ones over the duration. For example, with the white star brush from StartFlashLabel,
  ''' each flash begins white. The foreground works the same way, starting from flashForeground's
  ''' colour.
  ''' </summary>
  Friend Shared Sub ApplyFocus(ByVal owner As System.Windows.FrameworkElement, _
                     ByVal target As System.Windows.Controls.Control, _
                     ByVal gradientAnimated As Boolean, _
                     ByVal foregroundAnimated As Boolean, _
                     ByVal normalForeground As System.Windows.Media.SolidColorBrush, _
                     ByVal brightForeground As System.Windows.Media.SolidColorBrush, _
                     ByVal flashForeground As System.Windows.Media.SolidColorBrush, _
                     ByVal normalBrush As System.Windows.Media.Brush, _
                     ByVal brightBrush As System.Windows.Media.Brush, _
                     ByVal starBrush As System.Windows.Media.Brush, _
                     ByVal flashStoryboard As System.Windows.Media.Animation.Storyboard _
                     )

    ' The storyboard is begun only in this branch, so foreground animations held in the same
    ' storyboard do not run when gradients are off; the foreground below is then set without a
    ' fade.
    If gradientAnimated = True Then

      '１）指定したBrushが GradientBrush か SolidColorBrush か で分岐
      If TypeOf brightBrush Is System.Windows.Media.GradientBrush Then
        Dim currentGradient As System.Windows.Media.GradientBrush = brightBrush
        Dim flashGradient As System.Windows.Media.GradientBrush = starBrush


        ' Reads starBrush's stops with the bright brush's indices; CreateColorAnimations made sure
        ' both brushes have the same count.
        For INDEX As Integer = 0 To currentGradient.GradientStops.Count - 1

          ' Removing the animation on the stop's colour first lets the colour set next take effect
          ' instead of being hidden by an animated value.
          currentGradient.GradientStops(INDEX).BeginAnimation(System.Windows.Media.GradientStop.ColorProperty, Nothing)

          currentGradient.GradientStops(INDEX).Color = flashGradient.GradientStops(INDEX).Color
        Next


      ElseIf TypeOf normalBrush Is System.Windows.Media.SolidColorBrush Then


      End If
      '２）ストーリーボードの実行
      flashStoryboard.Begin(owner)

    End If


    '３）前景色の設定
    If foregroundAnimated = True Then
      ' The text starts from the flash colour; when the storyboard is begun it fades to the bright
      ' colour captured in StartFlashLabelForegruond or StartFlashButtonForegruond.
      brightForeground.Color = flashForeground.Color
      target.Foreground = brightForeground
    End If

    '４）背景のBrushを設定
    DOPL.誣(target, brightBrush)

  End Sub


  ''' <summary>
  ''' Puts the flashing label back on the normal brush, and the normal foreground when that is
  ''' animated, then forgets it; does nothing when no label has the flash.
  ''' </summary>
  Friend Sub ResetLabelFocus()

    If flashingLabel IsNot Nothing Then

      DOPL.誣(flashingLabel, labelNormalBrush)

      If labelForegroundAnimated = True Then
        flashingLabel.Foreground = labelNormalForeground
      End If

      flashingLabel = Nothing

    End If

  End Sub

  ''' <summary>
  ''' Button counterpart of ResetLabelFocus.
  ''' </summary>
  Friend Sub ResetButtonFocus()

    If flashingButton IsNot Nothing Then

      DOPL.誣(flashingButton, buttonNormalBrush)

      If buttonForegroundAnimated = True Then
        flashingButton.Foreground = buttonNormalForeground
      End If

      flashingButton = Nothing

    End If

  End Sub


  ''' <summary>
  ''' True once StartBrightCaptionButtonHelper has run.
  ''' </summary>
  Friend Function IsButtonGradientAnimated() As Boolean
    Return buttonGradientAnimated
  End Function

  ''' <summary>
  ''' True once StartBrightCaptionLabelHelper has run.
  ''' </summary>
  Friend Function IsLabelGradientAnimated() As Boolean
    Return labelGradientAnimated
  End Function

#End Region


#Region "ワーク関数群"

#Region "1"

  ''' <summary>
  ''' Stores the three label brushes and adds to labelStoryboard the animations that FocusLabel
  ''' restarts. Label animations are never set to repeat, so each focus gives one fade. Bright and
  ''' star brushes must have the same type and stop count, or CreateColorAnimations throws
  ''' WorkFrameException.
  ''' </summary>
  Public Sub StartBrightCaptionLabelHelper(ByVal pm_basicBrush As System.Windows.Media.GradientBrush, _
                                 ByVal pm_brightBrush As System.Windows.Media.GradientBrush, _
                                 ByVal pm_starBrush As System.Windows.Media.GradientBrush _
                                 )
    labelNormalBrush = pm_basicBrush
    labelBrightBrush = pm_brightBrush
    labelStarBrush = pm_starBrush

    labelColorAnimations = CreateColorAnimations(labelStoryboard, pm_brightBrush, pm_starBrush, labelDuration, False)

    labelGradientAnimated = True

    ownerForm.濳 = True


  End Sub

  ''' <summary>
  ''' Button counterpart; here the animations repeat forever when RepeatButtonFlash is True, so the
  ''' flash keeps cycling while a button shows the bright brush.
  ''' </summary>
  Public Sub StartBrightCaptionButtonHelper(ByVal pm_basicBrush As System.Windows.Media.GradientBrush, _
                                 ByVal pm_brightBrush As System.Windows.Media.GradientBrush, _
                                 ByVal pm_starBrush As System.Windows.Media.GradientBrush _
                                 )
    buttonNormalBrush = pm_basicBrush
    buttonBrightBrush = pm_brightBrush
    buttonStarBrush = pm_starBrush

    buttonColorAnimations = CreateColorAnimations(buttonStoryboard, pm_brightBrush, pm_starBrush, buttonDuration, RepeatButtonFlash)

    buttonGradientAnimated = True

    ownerForm.濳 = True


  End Sub


  ''' <summary>
  '''  ２つの引数をアニメーションさせる
  ''' </summary>
  ''' <param name="targetStoryboard">アニメーションを追加する既存のストーリーボード</param>
  ''' <param name="sourceBrush">アニメーションされる元のブラシ</param>
  ''' <param name="destBrush">移す先のブラシ</param>
  ''' <param name="animDuration">アニメーション時間</param>
  ''' <param name="repeat">繰り返すか否か</param>
  Private Function CreateColorAnimations(ByVal targetStoryboard As System.Windows.Media.Animation.Storyboard, _
                     ByVal sourceBrush As System.Windows.Media.Brush, _
                     ByVal destBrush As System.Windows.Media.Brush, _
                     ByVal animDuration As Duration, _
                      ByVal repeat As Boolean _
                      ) As System.Collections.Generic.List(Of System.Windows.Media.Animation.ColorAnimation)

    ' Each animation targets a stop of sourceBrush and takes it back to the colour it has now.
    ' destBrush is only checked against sourceBrush, and in the solid case it gives the end
    ' colour. Callers then overwrite the source colours and begin the storyboard, which produces
    ' the fade. The type match is exact, so a LinearGradientBrush paired with a
    ' RadialGradientBrush is rejected even though both are GradientBrush.
    If sourceBrush.GetType.Equals(destBrush.GetType) Then
    Else
      Throw New WorkFrameException("@@@@@@,フラッシュ効果グラデーション、Brush タイプが不一致")
    End If


    If TypeOf sourceBrush Is System.Windows.Media.GradientBrush Then

      Dim destGradient As System.Windows.Media.GradientBrush = destBrush

      Dim sourceGradient As System.Windows.Media.GradientBrush = sourceBrush

      'indexがぶれないように一応チェック
      If destGradient.GradientStops.Count = sourceGradient.GradientStops.Count Then
      Else
        ' Thrown before any animation is added, so the storyboard is left as it was.
        Throw New WorkFrameException("@@@@@@,フラッシュ効果グラデーション、GradientStops 数が不一致")
      End If


      Dim lstColAn As New List(Of System.Windows.Media.Animation.ColorAnimation)
      For INDEX As Integer = 0 To sourceGradient.GradientStops.Count - 1

        Dim grs As System.Windows.Media.GradientStop = sourceGradient.GradientStops(INDEX)
        ' The end colour is the stop's colour captured now; whatever colour the stop has when the
        ' storyboard begins becomes the start of the fade.
        Dim coan As System.Windows.Media.Animation.ColorAnimation = CreateColorAnimation(grs, gradientStopColorPath, grs.Color, animDuration)

        lstColAn.Add(coan)

        If repeat = True Then
          coan.RepeatBehavior = RepeatBehavior.Forever
        End If

        ' Nothing is begun here; the caller begins the storyboard when a flash should play.
        targetStoryboard.Children.Add(coan)

      Next

      Return lstColAn


    ElseIf TypeOf sourceBrush Is System.Windows.Media.SolidColorBrush Then

      Dim lstColAn As New List(Of System.Windows.Media.Animation.ColorAnimation)

      ' For solid brushes the end colour comes from destBrush, unlike the gradient case.
      Dim A As System.Windows.Media.Animation.ColorAnimation = CreateColorAnimation(sourceBrush, solidColorBrushColorPath, CType(destBrush, SolidColorBrush).Color, animDuration)

      lstColAn.Add(A)

      If repeat = True Then
        A.RepeatBehavior = RepeatBehavior.Forever
      End If

      targetStoryboard.Children.Add(A)

      Return lstColAn

    Else

      Throw New WorkFrameException("@@@@@@,フラッシュ効果グラデーション、想定外のブラシ種類")

    End If

  End Function


#End Region


#Region "2"
  ''' <summary>
  ''' Returns black when background.况 is above 128 and white otherwise, so a value of exactly 128
  ''' gives white; the value is also written to the console.
  ''' </summary>
  Private Function GetContrastColor(ByVal background As YUVColor) As System.Windows.Media.Color
    Console.WriteLine("pm_background.Y=" & background.况.ToString())

    If background.况 > 128.0 Then
      Return Colors.Black
    Else
      Return Colors.White
    End If
  End Function

  ''' <summary>
  ''' Vertical linear brush over the bright stops: white at the top, the base colour at the bottom.
  ''' </summary>
  Private Function CreateBrightLinearBrush(ByVal baseColor As System.Windows.Media.Color, ByVal brightness As Double, ByVal middleOffset As Double) As System.Windows.Media.LinearGradientBrush
    Dim grsc As System.Windows.Media.GradientStopCollection = CreateBrightStops(baseColor, brightness, middleOffset)

    Dim lgb As New System.Windows.Media.LinearGradientBrush(grsc, 90.0)

    Return lgb
  End Function


  Private Function CreateNormalLinearBrush(ByVal baseColor As System.Windows.Media.Color, ByVal brightness As Double, ByVal middleOffset As Double) As System.Windows.Media.LinearGradientBrush
    Dim grsc As System.Windows.Media.GradientStopCollection = CreateNormalStops(baseColor, brightness, middleOffset)
    Dim lgb As New System.Windows.Media.LinearGradientBrush(grsc, 90.0)
    Return lgb
  End Function


  ''' <summary>
  ''' Radial brush over the bright stops: white at the centre, the base colour at the rim.
  ''' </summary>
  Private Function CreateBrightRadialBrush(ByVal baseColor As System.Windows.Media.Color, ByVal brightness As Double, ByVal middleOffset As Double) As System.Windows.Media.RadialGradientBrush

    Dim grsc As System.Windows.Media.GradientStopCollection = CreateBrightStops(baseColor, brightness, middleOffset)

    Dim rgb As New System.Windows.Media.RadialGradientBrush(grsc)

    Return rgb

  End Function

  ''' <summary>
  ''' Radial brush over the normal stops: the base colour at the centre, black at the rim.
  ''' </summary>
  Private Function CreateNormalRadialBrush(ByVal baseColor As System.Windows.Media.Color, ByVal brightness As Double, ByVal middleOffset As Double) As System.Windows.Media.RadialGradientBrush

    Dim grsc As System.Windows.Media.GradientStopCollection = CreateNormalStops(baseColor, brightness, middleOffset)

    Dim rgb As New System.Windows.Media.RadialGradientBrush(grsc)

    Return rgb
  End Function


  ''' <summary>
  ''' Three stops: white at 0, a colour YUVColor derives from baseColor and brightness at
  ''' middleOffset, and baseColor at 1. Three stops match the white and black brushes, so those can
  ''' serve as star brushes for these.
  ''' </summary>
  Private Function CreateBrightStops(ByVal baseColor As System.Windows.Media.Color, ByVal brightness As Double, ByVal middleOffset As Double) As System.Windows.Media.GradientStopCollection

    Dim middleColor As System.Windows.Media.Color
    Dim yuv As YUVColor = New YUVColor(baseColor)
    middleColor = yuv.冱(brightness).冽

    Dim grsc As New System.Windows.Media.GradientStopCollection
    grsc.Add(New System.Windows.Media.GradientStop(Windows.Media.Colors.White, 0.0))
    grsc.Add(New System.Windows.Media.GradientStop(middleColor, middleOffset))
    grsc.Add(New System.Windows.Media.GradientStop(baseColor, 1.0))
    Return grsc

  End Function

  ''' <summary>
  ''' Reverse of CreateBrightStops: baseColor at 0, the derived colour at middleOffset, black at 1.
  ''' </summary>
  Private Function CreateNormalStops(ByVal baseColor As System.Windows.Media.Color, ByVal brightness As Double, ByVal middleOffset As Double) As System.Windows.Media.GradientStopCollection

    Dim middleColor As System.Windows.Media.Color
    Dim yuv As YUVColor = New YUVColor(baseColor)
    middleColor = yuv.冱(brightness).冽

    Dim grsc As New System.Windows.Media.GradientStopCollection
    grsc.Add(New System.Windows.Media.GradientStop(baseColor, 0.0))
    grsc.Add(New System.Windows.Media.GradientStop(middleColor, middleOffset))
    grsc.Add(New System.Windows.Media.GradientStop(Windows.Media.Colors.Black, 1.0))
    Return grsc

  End Function

  ' -----------------------------------------------------------------------------
  ' Flash の代わりに用いる LinearGradientBrush, RadialGradientBrush 
  ' -----------------------------------------------------------------------------

  Private Function CreateWhiteLinearBrush(ByVal middleOffset As Double) As System.Windows.Media.LinearGradientBrush
    ' Three white stops at 0, middleOffset and 1, matching the bright brushes' stop count so the
    ' two can be paired as bright and star brushes.
    Dim grsc As New System.Windows.Media.GradientStopCollection
    grsc.Add(New System.Windows.Media.GradientStop(Windows.Media.Colors.White, 0.0))
    grsc.Add(New System.Windows.Media.GradientStop(Windows.Media.Colors.White, middleOffset))
    grsc.Add(New System.Windows.Media.GradientStop(Windows.Media.Colors.White, 1.0))

    Dim lgb As New System.Windows.Media.LinearGradientBrush(grsc, 90.0)

    Return lgb
  End Function

  ''' <summary>
  ''' Black counterpart with the same three offsets.
  ''' </summary>
  Private Function CreateBlackLinearBrush(ByVal middleOffset As Double) As System.Windows.Media.LinearGradientBrush
    Dim grsc As New System.Windows.Media.GradientStopCollection
    grsc.Add(New System.Windows.Media.GradientStop(Windows.Media.Colors.Black, 0.0))
    grsc.Add(New System.Windows.Media.GradientStop(Windows.Media.Colors.Black, middleOffset))
    grsc.Add(New System.Windows.Media.GradientStop(Windows.Media.Colors.Black, 1.0))

    Dim lgb As New System.Windows.Media.LinearGradientBrush(grsc, 90.0)

    Return lgb
  End Function


  ''' <summary>
  ''' Radial form of the all-white brush, for pairing with radial bright brushes.
  ''' </summary>
  Private Function CreateWhiteRadialBrush(ByVal middleOffset As Double) As System.Windows.Media.RadialGradientBrush
    Dim grsc As New System.Windows.Media.GradientStopCollection
    grsc.Add(New System.Windows.Media.GradientStop(Windows.Media.Colors.White, 0.0))
    grsc.Add(New System.Windows.Media.GradientStop(Windows.Media.Colors.White, middleOffset))
    grsc.Add(New System.Windows.Media.GradientStop(Windows.Media.Colors.White, 1.0))
    Dim rgb As New System.Windows.Media.RadialGradientBrush(grsc)

    Return rgb
  End Function

  ''' <summary>
  ''' Radial form of the all-black brush.
  ''' </summary>
  Private Function CreateBlackRadialBrush(ByVal middleOffset As Double) As System.Windows.Media.RadialGradientBrush
    Dim grsc As New System.Windows.Media.GradientStopCollection
    grsc.Add(New System.Windows.Media.GradientStop(Windows.Media.Colors.Black, 0.0))
    grsc.Add(New System.Windows.Media.GradientStop(Windows.Media.Colors.Black, middleOffset))
    grsc.Add(New System.Windows.Media.GradientStop(Windows.Media.Colors.Black, 1.0))
    Dim rgb As New System.Windows.Media.RadialGradientBrush(grsc)

    Return rgb
  End Function


#End Region


#End Region


#Region "応用"

#Region "灯る"
  ''' <summary>
  ''' Paints the normal label brush on every item from 0 to ownerForm.疉 - 1 whose 區 is set; all of
  ''' them get the same brush instance.
  ''' </summary>
  Private Sub ApplyLabelColors()
    For INDEX As Integer = 0 To ownerForm.疉 - 1

      Dim ri As RepItem = ownerForm.getRI(INDEX)

      If ri.區 IsNot Nothing Then
        ownerForm.getRI(INDEX).區.Background = labelNormalBrush
        If labelForegroundAnimated = True Then
          ownerForm.getRI(INDEX).區.Foreground = labelNormalForeground
        End If
      End If

    Next
  End Sub

  ''' <summary>
  ''' Button counterpart of ApplyLabelColors, using each item's 匸.
  ''' </summary>
  Private Sub ApplyButtonColors()

    For INDEX As Integer = 0 To ownerForm.疉 - 1

      Dim ri As RepItem = ownerForm.getRI(INDEX)

      If ri.匸 IsNot Nothing Then

        ownerForm.getRI(INDEX).匸.Background = buttonNormalBrush
        If buttonForegroundAnimated = True Then
          ownerForm.getRI(INDEX).匸.Foreground = buttonNormalForeground
        End If

      End If

    Next

  End Sub


#End Region


#Region "拡大"

#Region "外部利用"

  ''' <summary>
  ''' Enables hover zoom for one button: the handlers scale it to 1.5 on mouse enter and drop the
  ''' zoom on leave. Every button shares one storyboard and one ScaleTransform, so only the button
  ''' under the mouse has the transform.
  ''' </summary>
  Public Sub StartExpandButton(ByVal pm_button As System.Windows.Controls.Button)

    '１）イベントハンドラの設定
    AddHandler pm_button.MouseEnter, AddressOf ExpandButton_MouseEnter
    AddHandler pm_button.MouseLeave, AddressOf ExpandButton_MouseLeave

    '２）ストーリーボードの準備
    If Me.expandStoryboard Is Nothing Then
      ' Built on the first call only; later buttons reuse the same two animations, which find
      ' expandTransform by its registered name.
      expandStoryboard = New Storyboard
      expandXAnimation = CreateDoubleAnimation(expandTransform, scaleXPath, 1.0, EXPAND_RATE, expandDuration)
      expandYAnimation = CreateDoubleAnimation(expandTransform, scaleYPath, 1.0, EXPAND_RATE, expandDuration)

      expandStoryboard.Children.Add(expandXAnimation)
      expandStoryboard.Children.Add(expandYAnimation)

    End If

    '３）マウスオーバー時の描画を無効にする

    If VisualTreeHelper.GetChildrenCount(pm_button) > 0 Then

      ' Only the first visual child is checked, and only once the template has produced children;
      ' turning off RenderMouseOver stops a theme ButtonChrome from drawing its own hover look
      ' under the zoom.
      Dim depO As DependencyObject = VisualTreeHelper.GetChild(pm_button, 0)
      If TypeOf (depO) Is Microsoft.Windows.Themes.ButtonChrome Then

        Dim bch As Microsoft.Windows.Themes.ButtonChrome = depO
        bch.RenderMouseOver = False

      End If

    End If

  End Sub

  Public Sub StartExpandButtonAll()

    ' Applies hover zoom to each Button among the values of ownerForm.潘.鯑(); other element types
    ' are skipped.
    For Each BtnElm As Object In ownerForm.潘.鯑().Values
      If TypeOf (BtnElm) Is Button Then
        StartExpandButton(BtnElm)
      End If
    Next
  End Sub

#End Region


#Region "内部処理"

  ''' <summary>
  ''' Lifts the button above its siblings, then restarts the zoom from scale 1 about the button's
  ''' centre.
  ''' </summary>
  Private Sub ExpandButton_MouseEnter(ByVal sender As Object, ByVal e As MouseEventArgs)

    If Not TypeOf (sender) Is Button Then
      Exit Sub
    End If

    Dim btn As Button = sender

    Dim pan As Panel
    Dim panZIndex As Integer

    '１）Zindexの保護
    If TypeOf (btn.Parent) Is Panel Then


      pan = btn.Parent
      ' The current value is stored, replacing any earlier entry, for MouseLeave to restore.
      panZIndex = btn.GetValue(Panel.ZIndexProperty)

      If savedZIndexes.ContainsKey(btn) = True Then
        savedZIndexes(btn) = panZIndex
      Else
        savedZIndexes.Add(btn, panZIndex)
      End If

      ' Highest ZIndex among the panel's children plus one: siblings at 0, 2 and 5 put the button
      ' at 6. Starting from -1 gives 0 when every child is below zero.
      Dim ti As Integer = -1

      For Each Elm As UIElement In pan.Children
        Dim indx As Integer = Elm.GetValue(Panel.ZIndexProperty)
        If indx > ti Then
          ti = indx
        End If
      Next

      btn.SetValue(Panel.ZIndexProperty, ti + 1)

    End If

    '２）拡大
    expandTransform.BeginAnimation(System.Windows.Media.ScaleTransform.ScaleXProperty, Nothing)
    expandTransform.BeginAnimation(System.Windows.Media.ScaleTransform.ScaleYProperty, Nothing)
    ' Clearing both animations and resetting to 1.0 makes a transform still zoomed on the previous
    ' button start fresh on this one.
    expandTransform.ScaleX = 1.0
    expandTransform.ScaleY = 1.0
    ' The centre comes from Width and Height, so it lands in the middle only for buttons with
    ' explicit sizes.
    expandTransform.CenterX = btn.Width / 2.0
    expandTransform.CenterY = btn.Height / 2.0
    btn.RenderTransform = expandTransform

    ' Begun against the form so the storyboard can resolve the transform's registered name.
    expandStoryboard.Begin(ownerForm.myForm)

  End Sub

  ''' <summary>
  ''' Drops the zoom at once, without a shrinking animation, and puts back the ZIndex saved on
  ''' enter.
  ''' </summary>
  Private Sub ExpandButton_MouseLeave(ByVal sender As Object, ByVal e As MouseEventArgs)

    If Not TypeOf (sender) Is Button Then
      Exit Sub
    End If

    Dim btn As Button = sender

    '１）縮小
    expandTransform.BeginAnimation(System.Windows.Media.ScaleTransform.ScaleXProperty, Nothing)
    ' With both animations removed, ScaleX and ScaleY fall back to the 1.0 set on enter.
    expandTransform.BeginAnimation(System.Windows.Media.ScaleTransform.ScaleYProperty, Nothing)
    btn.RenderTransform = Nothing


    '２）前回のZIndexへ戻す
    If savedZIndexes.ContainsKey(btn) = True Then
      ' The entry stays in savedZIndexes and is overwritten on the next enter.
      btn.SetValue(Panel.ZIndexProperty, savedZIndexes(btn))
    End If

  End Sub


#End Region


#End Region


#Region "超目立ち"

  ''' <summary>
  ''' <para>指定した色で「超目立ちモード」をスタートさせる</para>
  ''' </summary>
  ''' <param name="pm_color">超目立ち色</param>
  Public Sub StartSuperBright(ByVal pm_color As Color)

    ' フィールド変数に値を格納
    superBrightEnabled = True
    ' Each call makes a new glow effect in the given colour; a control already glowing keeps the
    ' earlier effect object until ShowSuperBright runs again.
    superBrightColor = pm_color

    If (Me.glowAnimation Is Nothing) Then
      ' The blur radius grows from 0 to 20 over one second; the animation is created once and
      ' reused by later calls.
      glowAnimation = New DoubleAnimation(0.0, 20.0, New Duration(System.TimeSpan.FromSeconds(1.0)))
    End If

    glowEffect = New System.Windows.Media.Effects.DropShadowEffect()
    glowEffect.BlurRadius = 0.0
    glowEffect.Color = superBrightColor
    glowEffect.Opacity = 1.0
    glowEffect.RenderingBias = System.Windows.Media.Effects.RenderingBias.Performance
    ' Zero depth puts the shadow straight behind the control, so it shows as a glow on every side.
    glowEffect.ShadowDepth = 0.0

  End Sub

  ''' <summary>
  ''' Moves the glow to the control at index in ownerForm.鐺; an index out of range only removes the
  ''' current glow. Nothing happens until StartSuperBright has run.
  ''' </summary>
  Friend Sub ShowSuperBright(ByVal index As Integer)

    If superBrightEnabled = False Then

      Exit Sub

    End If


    If Me.superBrightControl IsNot Nothing Then

      Me.superBrightControl.Effect = Nothing
      Me.superBrightControl = Nothing

    End If


    ' Index -1, as passed by ClearSuperBright, fails this check.
    If 0 <= index AndAlso index < ownerForm.鐺.Length Then

      Dim targetLabel As System.Windows.Controls.Control = ownerForm.鐺(index)

      DOPL.竇(targetLabel)

      ' The single glowEffect instance moves here, so at most one control glows at a time.
      targetLabel.Effect = glowEffect

      ' The blur animation starts again from 0 each time a control receives the glow.
      targetLabel.Effect.BeginAnimation( _
                        System.Windows.Media.Effects.DropShadowEffect.BlurRadiusProperty, _
                        Me.glowAnimation _
                        )

      Me.superBrightControl = targetLabel

    End If

  End Sub


  ''' <summary>
  ''' Removes the glow by passing an index no control has; like ShowSuperBright, it does nothing
  ''' before StartSuperBright.
  ''' </summary>
  Friend Sub ClearSuperBright()
    ShowSuperBright(-1)
  End Sub

#End Region


#Region "簡単アニメーション2"

  Private Sub SimpleColorChange()

  End Sub

  ''' <summary>
  ''' <para>指定したコントロールの背景色を指定した色に変更する</para>
  ''' <para>色をグラデーションで変更する以外の場合には、終了時に色が上書きされます</para>
  ''' </summary>
  ''' <param name="control">画面に存在するコントロールインスタンス</param>
  ''' <param name="color">変更後の色</param>
  ''' <param name="durationSecond">色を変更するためにかかる時間（秒数）</param>
  ''' <param name="style">変更のパターン</param>
  Public Sub ChangeBackgroundColor(ByVal control As System.Windows.Controls.Control, _
                                   ByVal color As System.Windows.Media.Color, _
                                   ByVal durationSecond As Double, _
                                   ByVal style As Presentation.BackgroundChangeStyle)

    ' p0 and p1 are the final offsets of the new colour's moving edge and of the old colour's
    ' stop.
    Dim p0 As Double
    Dim p1 As Double

    ' Gradiation hands over to ChangeBrush, which fades only when the current background is also a
    ' SolidColorBrush and otherwise leaves it untouched.
    If style = BackgroundChangeStyle.Gradiation Then

      ChangeBrush(control, System.Windows.Controls.Control.BackgroundProperty, _
                        New SolidColorBrush(color), _
                        durationSecond)

    Else

      ' Background を SolidColorBrush とみなして処理を進める

      Dim currentBrush As Brush = control.Background
      ' A non-solid background is replaced by the target colour, so the sweep then runs between
      ' two equal colours.
      If TypeOf currentBrush Is SolidColorBrush Then
      Else
        currentBrush = New SolidColorBrush(color)
      End If


      '１）求める GradientStop の Offset 値

      Dim b0 As Double
      Dim b1 As Double

      Dim tr As Double

      Dim y1 As Double

      ' 向きで打ち消す数値が変わってくる

      If style = BackgroundChangeStyle.LeftToRight OrElse _
         style = BackgroundChangeStyle.TopToBottom Then

        ' LeftToRight example: new colour at 0 and 0, old colour at 0.1. The edge moves from 0 to
        ' 1.0 while the old stop moves from 0.1 to 1.1, so a 0.1-wide blend crosses the control
        ' and leaves past the far side.
        b0 = 0.0
        b1 = 0.0
        tr = APPEND_RATE
        p0 = 1.0
        p1 = 1.1

      ElseIf style = BackgroundChangeStyle.RightToLeft OrElse _
             style = BackgroundChangeStyle.BottomToTop Then

        ' The mirror image: the edge moves from 1.0 to 0.0 and the old stop from 0.9 to -0.1.
        b0 = 1.0
        b1 = 1.0
        tr = 0.9
        p0 = 0.0
        p1 = -0.1

      End If


      '２）ブラシの作成

      If style = BackgroundChangeStyle.LeftToRight OrElse _
         style = BackgroundChangeStyle.RightToLeft Then

        ' Angle 0 runs the gradient left to right; 90 runs it top to bottom.
        y1 = 0.0

      ElseIf style = BackgroundChangeStyle.TopToBottom OrElse _
             style = BackgroundChangeStyle.BottomToTop Then

        y1 = 90.0

      End If

      Dim mae As System.Windows.Media.Color = CType(currentBrush, SolidColorBrush).Color

      ' grs0 stays fixed on the start side; grs1 is the moving edge of the new colour.
      Dim grs0 As New Windows.Media.GradientStop(color, b0)
      Dim grs1 As New Windows.Media.GradientStop(color, b1)
      Dim grs3 As New Windows.Media.GradientStop(mae, tr)

      Dim grsc As New Windows.Media.GradientStopCollection

      grsc.Add(grs0)
      grsc.Add(grs1)
      grsc.Add(grs3)

      Dim lgb As New Windows.Media.LinearGradientBrush(grsc, y1)

      control.Background = lgb


      '３）アニメーションの設定

      Dim dba As Windows.Media.Animation.DoubleAnimation = CreateDoubleAnimation(grs1, New PropertyPath(GradientStop.OffsetProperty), b1, p0, New Duration(System.TimeSpan.FromSeconds(durationSecond)))
      ' Both animations share durationSecond, so the blend band keeps its width as it moves.
      Dim dba2 As Windows.Media.Animation.DoubleAnimation = CreateDoubleAnimation(grs3, New PropertyPath(GradientStop.OffsetProperty), tr, p1, New Duration(System.TimeSpan.FromSeconds(durationSecond)))

      '４）アニメーション終了時のイベントハンドラ
      Me.pendingColorChanges.Add(dba.Name, New ControlAndColorPair(control, color))
      ' The key is the name CreateDoubleAnimation set on the edge animation; only that animation
      ' reports completion, and only then is the gradient replaced by a solid brush.
      AddHandler dba.Completed, AddressOf BackgroundAnimation_Completed

      '５）色変更の表示
      grs3.BeginAnimation(GradientStop.OffsetProperty, dba2)
      ' Started directly with BeginAnimation rather than through a storyboard, so no name lookup
      ' is involved.
      grs1.BeginAnimation(GradientStop.OffsetProperty, dba)

    End If

  End Sub

  '背景色変更独自アニメーション終了時の処理
  Private Sub BackgroundAnimation_Completed(ByVal sender As Object, ByVal e As EventArgs)

    ' The sender is the animation's clock; its Timeline.Name finds the pending pair, which is
    ' removed after the solid colour is set.
    If TypeOf (sender) Is System.Windows.Media.Animation.AnimationClock Then

      Dim clock As System.Windows.Media.Animation.AnimationClock = sender
      Dim animName As String = clock.Timeline.Name
      Dim cnp As ControlAndColorPair = pendingColorChanges(animName)

      cnp.TargetControl.Background = New SolidColorBrush(cnp.TargetColor)

      pendingColorChanges.Remove(animName)

    End If

  End Sub

#Region "テスト"


  ''' <summary>
  ''' コントロールの背景色を点滅させる
  ''' </summary>
  ''' <param name="pm_control">動作するコントロール</param>
  ''' <param name="pm_brush1">基本色</param>
  ''' <param name="pm_brush2">点滅色</param>
  Public Sub BeginFlashControl(ByVal pm_control As System.Windows.Controls.Control, ByVal pm_brush1 As System.Windows.Media.Brush, ByVal pm_brush2 As System.Windows.Media.Brush)

    ' Repeats a fade from pm_brush2's colours to pm_brush1's on a clone of pm_brush1, leaving the
    ' caller's brush unchanged. Each call makes a new storyboard and stops and replaces any
    ' storyboard still running for the control.
    Dim 保留 As New System.Windows.Media.Animation.Storyboard

    ' Only the first background is kept, so after repeated calls EndFlashControl still restores
    ' the one from before any flash.
    If savedBackgrounds.ContainsKey(pm_control) = True Then
    Else
      savedBackgrounds.Add(pm_control, pm_control.Background)
    End If

    If flashStoryboards.ContainsKey(pm_control) = True Then
      flashStoryboards(pm_control).Stop()
      flashStoryboards.Remove(pm_control)
    End If
    flashStoryboards.Add(pm_control, 保留)


    ' A non-gradient pm_brush1 adds no animations; the empty storyboard is still recorded and
    ' begun, and the background stays as it was.
    If TypeOf pm_brush1 Is System.Windows.Media.GradientBrush Then

      Dim 初期グラデーション As System.Windows.Media.GradientBrush = CType(pm_brush1, System.Windows.Media.GradientBrush).Clone

      ' Each stop colour is written to the console before and after the swap.
      Dim 色 As System.Windows.Media.Color

      For n As Integer = 0 To 初期グラデーション.GradientStops.Count - 1
        色 = 初期グラデーション.GradientStops(n).Color
        Console.WriteLine("C" & n & "=" & 色.ToString)
      Next

      Dim グラデーション As System.Windows.Media.GradientBrush = pm_brush2

      ' Each animation takes a clone stop to pm_brush1's colour over 0.7 s and repeats forever;
      ' pm_brush2 must have the same type and stop count, or WorkFrameException is thrown.
      CreateColorAnimations(保留, 初期グラデーション, グラデーション, New System.Windows.Duration(System.TimeSpan.FromSeconds(FLASH_BRIGHTNES)), True)

      ' pm_brush2's colours become the stops' own values, and each repeat fades from them.
      For n As Integer = 0 To 初期グラデーション.GradientStops.Count - 1
        初期グラデーション.GradientStops(n).Color = グラデーション.GradientStops(n).Color
        初期グラデーション.GradientStops(n).BeginAnimation(GradientStop.ColorProperty, Nothing)
      Next

      DOPL.誣(pm_control, 初期グラデーション)

      For n As Integer = 0 To 初期グラデーション.GradientStops.Count - 1
        色 = 初期グラデーション.GradientStops(n).Color
        Console.WriteLine("C" & n & "=" & 色.ToString)
      Next


    End If

    保留.Begin(ownerForm.myForm)

  End Sub

  ''' <summary>
  ''' コントロールに設定されているアニメーションを停止する
  ''' </summary>
  ''' <param name="pm_control">停止するコントロール</param>
  Public Sub EndFlashControl(ByVal pm_control As System.Windows.Controls.Control)

    ' Stops and forgets the flash storyboard, then puts back the saved background; a control that
    ' never flashed is left alone.
    If flashStoryboards.ContainsKey(pm_control) = True Then
      flashStoryboards(pm_control).Stop()
      flashStoryboards.Remove(pm_control)
    End If
    If savedBackgrounds.ContainsKey(pm_control) = True Then
      pm_control.Background = savedBackgrounds(pm_control)
      savedBackgrounds.Remove(pm_control)
    End If


  End Sub


#End Region


#End Region


#Region "元請け"


  ''' <summary>
  ''' <para>DependecyPropertyの内容をアニメーションして変化させる</para>
  ''' <para>今のところ、SolidColorBrush同士のみ可能</para>
  ''' </summary>
  ''' <param name="pm_object">変更するプロパティを持つオブジェクト</param>
  ''' <param name="pm_property">変更するプロパティ</param>
  ''' <param name="pm_brush">変更後の色</param>
  ''' <param name="pm_durationSecond">色を変更するためにかかる時間（秒数）</param>
  Public Sub ChangeBrush(ByVal pm_object As DependencyObject, _
                               ByVal pm_property As DependencyProperty, _
                               ByVal pm_brush As System.Windows.Media.Brush, _
                               ByVal pm_durationSecond As Double)

    ' Returns without change when the property is null or holds a different brush type from
    ' pm_brush; only SolidColorBrush values are animated.
    Dim ob As Object = pm_object.GetValue(pm_property)

    If ob IsNot Nothing AndAlso ob.GetType.Equals(pm_brush.GetType) Then

    Else
      Exit Sub
    End If


    Dim animDuration As New Duration(System.TimeSpan.FromSeconds(pm_durationSecond))

    If TypeOf ob Is SolidColorBrush Then

      Dim currentColor As Color = CType(ob, SolidColorBrush).Color
      Dim newColor As Color = CType(pm_brush, SolidColorBrush).Color

      ' A fresh brush starting at the current colour is installed and animated, so the brush that
      ' was there, which may be shared or frozen, is not touched.
      Dim animatedBrush As New Windows.Media.SolidColorBrush(currentColor)
      pm_object.SetValue(pm_property, animatedBrush)

      ' Started directly on the brush; the name CreateColorAnimation registers plays no part here.
      animatedBrush.BeginAnimation(SolidColorBrush.ColorProperty, CreateColorAnimation(animatedBrush, solidColorBrushColorPath, newColor, animDuration))

    End If


  End Sub

#Region "短縮用元請け"


  ''' <summary>
  ''' Builds a ColorAnimation with no From value, so it starts from the property's value when begun.
  ''' The target is registered under a fresh name in myForm's scope, and the animation points at
  ''' that name and path, which is why storyboards holding it are begun with myForm.
  ''' </summary>
  Private Function CreateColorAnimation(ByVal target As System.Windows.DependencyObject, _
                     ByVal path As System.Windows.PropertyPath, _
                     ByVal toColor As System.Windows.Media.Color, _
                     ByVal animDuration As Duration _
                     ) As Windows.Media.Animation.ColorAnimation

    Dim animName As String = NextAnimationName()

    Dim animation As New System.Windows.Media.Animation.ColorAnimation(toColor, animDuration)

    ownerForm.myForm.RegisterName(animName, target)

    Windows.Media.Animation.Storyboard.SetTargetName(animation, animName)
    Windows.Media.Animation.Storyboard.SetTargetProperty(animation, path)
    ' Giving the timeline the same name lets a Completed handler find its entry through
    ' clock.Timeline.Name.
    animation.Name = animName

    Return animation

  End Function

  ''' <summary>
  ''' Like CreateColorAnimation but with an explicit From value, so every run starts at fromValue
  ''' whatever the current value is.
  ''' </summary>
  Friend Function CreateDoubleAnimation(ByVal target As System.Windows.DependencyObject, _
                     ByVal path As System.Windows.PropertyPath, _
                     ByVal fromValue As Double, _
                     ByVal toValue As Double, _
                     ByVal animDuration As Duration _
                    ) As System.Windows.Media.Animation.DoubleAnimation

    Dim animName As String = NextAnimationName()

    Dim animation As New System.Windows.Media.Animation.DoubleAnimation(fromValue, toValue, animDuration)

    ownerForm.myForm.RegisterName(animName, target)

    Windows.Media.Animation.Storyboard.SetTargetName(animation, animName)
    Windows.Media.Animation.Storyboard.SetTargetProperty(animation, path)
    animation.Name = animName

    Return animation

  End Function

  ''' <summary>
  ''' Gives unique names such as "LansaTix_Animation_0", then "LansaTix_Animation_1". The counter is
  ''' never reset, so every call adds a name to the form's scope for good.
  ''' </summary>
  Private Function NextAnimationName() As String

    ' Locking on this instance keeps two callers from getting the same counter value.
    SyncLock Me
      Dim nm As String = NAME_PREFIX & nameCounter.ToString
      nameCounter += 1
      Return nm
    End SyncLock

  End Function

#End Region

#End Region

#End Region


End Class
