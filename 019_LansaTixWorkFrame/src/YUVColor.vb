'**********************************************************************
' YUV Color を表すクラス
'**********************************************************************
Friend Class YUVColor

  '====================================================================
  ' YUV Color を表す内部変数 (プライベート)
  '====================================================================
  ' Y : 明るさ
  '--------------------------------------------------------------------
  Private pv_Y As Double

  '--------------------------------------------------------------------
  ' U : 青と黄色の中間
  ' U < 0 : 黄色寄り, U > 0 : 青寄り
  '--------------------------------------------------------------------
  Private pv_U As Double

  '--------------------------------------------------------------------
  ' V : 赤と緑の中間
  ' V < 0 : 緑寄り, V > 0 : 赤寄り
  '--------------------------------------------------------------------
  Private pv_V As Double

  '====================================================================
  ' コンストラクタ
  '--------------------------------------------------------------------
  Friend Sub New()

    ' All three components start at zero, which the Color getter turns into black (0, 0, 0).
    Me.pv_Y = 0.0
    Me.pv_U = 0.0
    Me.pv_V = 0.0
  End Sub

  '====================================================================
  ' コンストラクタ
  '--------------------------------------------------------------------
  ' @param pm_Color  元になる Color
  '--------------------------------------------------------------------
  Friend Sub New(
      pm_Color As System.Windows.Media.Color
    )

    ' Goes through the Color setter, which derives Y, U and V from the R, G and B bytes.
    Me.Color = pm_Color
  End Sub

  '====================================================================
  ' YUV Color から通常の Color への変換
  '--------------------------------------------------------------------
  ' U < 0 : 黄色寄り, U > 0 : 青寄り
  ' V < 0 : 緑寄り, V > 0 : 赤寄り
  '--------------------------------------------------------------------
  Friend Property Color() As System.Windows.Media.Color
    Get
      ' Converts back with the inverse coefficients, then clamps and rounds each channel. For
      ' example, Y=128, U=0 and V=50 give R = 128 + 70.1 → 198, G = 128 − 35.7 → 92 and B = 128.
      Dim li_R As Double = Me.Y + (Me.V * 1.4020)
      Dim li_G As Double = Me.Y - (Me.U * 0.3440) - (Me.V * 0.7140)
      Dim li_B As Double = Me.Y + (Me.U * 1.7720)
      Return System.Windows.Media.Color.FromRgb(
          Me.FitWithIn256(li_R),
          Me.FitWithIn256(li_G),
          Me.FitWithIn256(li_B)
        )
    End Get
    Set(
        value As System.Windows.Media.Color
      )
      ' Writes the fields directly and skips the clamping properties. For byte inputs, Y stays in
      ' 0..255 and U and V stay within ±127.5. White (255, 255, 255) gives Y=255, U=0 and V=0,
      ' because each U and V coefficient set sums to zero. A round trip can differ by one per
      ' channel through rounding.
      Me.pv_Y = value.R * 0.299 + value.G * 0.587 + value.B * 0.114
      Me.pv_U = value.R * -0.169 - value.G * 0.331 + value.B * 0.5
      Me.pv_V = value.R * 0.5 - value.G * 0.419 - value.B * 0.081
    End Set
  End Property

  '====================================================================
  ' 明るさの Setter & Getter
  '--------------------------------------------------------------------
  Friend Property Y() As Double
    Get
      Return Me.pv_Y
    End Get
    Set(
        value As Double
      )
      ' Out-of-range values are clamped without an error, so setting 300 stores 255 and setting -5
      ' stores 0.
      If value < 0.0 Then
        Me.pv_Y = 0.0
      ElseIf value > 255.0 Then
        Me.pv_Y = 255.0
      Else
        Me.pv_Y = value
      End If
    End Set
  End Property

  '====================================================================
  ' YUV Color の青色度の Setter & Getter
  '--------------------------------------------------------------------
  Friend Property U() As Double
    Get
      Return Me.pv_U
    End Get
    Set(
        value As Double
      )
      ' U and V allow -255..255, wider than any converted color produces, so a stronger tint can
      ' be set; the Color getter then clips the resulting RGB channels.
      If value < -255.0 Then
        Me.pv_U = -255.0
      ElseIf value > 255.0 Then
        Me.pv_U = 255.0
      Else
        Me.pv_U = value
      End If
    End Set
  End Property

  '====================================================================
  ' YUV Color の赤色度の Setter & Getter
  '--------------------------------------------------------------------
  Friend Property V() As Double
    Get
      Return Me.pv_V
    End Get
    Set(
        value As Double
      )
      If value < -255.0 Then
        Me.pv_V = -255.0
      ElseIf value > 255.0 Then
        Me.pv_V = 255.0
      Else
        Me.pv_V = value
      End If
    End Set
  End Property

  '====================================================================
  ' YUV Color の明るさを変える
  '--------------------------------------------------------------------
  ' @param pm_Y  Y の倍率
  ' @return      新しい YUV Color
  '--------------------------------------------------------------------
  Friend Function MulY(
      pm_Y As Double
    ) As YUVColor

    Dim lw_NewYUVColor As New YUVColor

    ' Y goes through its clamping setter, so MulY(1.5) on Y=200 gives 255, not 300. U and V are
    ' copied unchanged, so only brightness changes, and Me is left untouched.
    lw_NewYUVColor.Y = Me.Y * pm_Y
    lw_NewYUVColor.pv_U = Me.pv_U
    lw_NewYUVColor.pv_V = Me.pv_V
    Return lw_NewYUVColor
  End Function

  '====================================================================
  ' 0 <= 新しい Y <= 255 になるようにフィットさせる
  '--------------------------------------------------------------------
  ' @param pm_Y  Y
  ' @return      新しい Y
  '--------------------------------------------------------------------
  Private Function FitWithIn256(
      pm_Y As Double
    ) As Byte

    If pm_Y < 0.0 Then
      pm_Y = 0.0
    ElseIf pm_Y > 255.0 Then
      pm_Y = 255.0
    End If

    ' Math.Round without a mode rounds midpoints to even, so 128.5 becomes 128 and 129.5 becomes
    ' 130. The Double result is then narrowed to Byte, which the clamp above keeps within range.
    Return Math.Round(pm_Y)
  End Function
End Class
