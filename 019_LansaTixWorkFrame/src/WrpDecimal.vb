'======================================================================
' 十進数値を表す基本クラス
'======================================================================
<Serializable()>
Public NotInheritable Class WrpDecimal

  ''' <summary>
  ''' Public and writable, so arithmetic results and parsed values can still be changed after
  ''' construction.
  ''' </summary>
  Public DecimalV As Decimal
  '
  ' 端数の丸め 繰り上げ
  '
  Public Const ROUND_UP As Integer = 0
  '
  ' 端数の丸め 繰り下げ
  '
  Public Const ROUND_DOWN As Integer = 1
  '
  ' 端数の丸め 四捨五入
  '
  Public Const HALF_UP As Integer = 4
  '
  ' 半円未満
  '
  Private Shared ReadOnly pv_HalfPlus As New Decimal(
      5,
      0,
      0,
      False,
      1
    )
  '
  ' 半円未満 (負数)
  '
  Private Shared ReadOnly pv_HalfMinus As Decimal = Decimal.Negate(pv_HalfPlus)
  '
  ' コンストラクタ
  '
  Public Sub New(
      pm_Decimal As Decimal
    )

    DecimalV = pm_Decimal
  End Sub
  '
  ' 文字列からのコンストラクタ
  '
  Public Sub New(
      ps_String As String
    )

    Try

      ' Decimal.Parse follows the current culture. Any failure, whether Nothing, bad format or
      ' overflow, is replaced by WorkFrameException, and the original exception is not kept.
      DecimalV = Decimal.Parse(ps_String)
    Catch l_Exception As Exception
      Throw New WorkFrameException("｢パラメタの文字列を十進数値に変換できません (WrpDecimal)｣")
    End Try
  End Sub
  '
  ' 十進数値を取得する
  '
  Public Function decimalValue() As Decimal

    Return DecimalV
  End Function
  '
  ' 同値演算子
  '
  Public Overrides Function equals(
      pm_WrpObject As Object
    ) As Boolean

    ' Decimal equality ignores scale, so 1.0 equals 1.00. A non-WrpDecimal or Nothing returns
    ' False.
    If TypeOf pm_WrpObject Is WrpDecimal Then

      Return DecimalV = CType(pm_WrpObject, WrpDecimal).DecimalV
    Else
      Return False
    End If
  End Function
  '
  ' ハッシュ値を取得する
  '
  Public Overrides Function GetHashCode() As Integer

    Return DecimalV.GetHashCode()
  End Function
  '
  ' 大小比較演算子
  '
  Public Function compareTo(
      pm_WrpObject As Object
    ) As Integer

    ' Anything that is not a WrpDecimal, Nothing included, throws here instead of returning a
    ' value, unlike equals, which returns False.
    If TypeOf pm_WrpObject Is WrpDecimal Then
      Dim l_DecimalValue As Decimal = CType(pm_WrpObject, WrpDecimal).DecimalV

      If DecimalV = l_DecimalValue Then

        Return 0
      ElseIf DecimalV < l_DecimalValue Then

        Return -1
      Else

        Return 1
      End If
    Else
      Throw New WorkFrameException("｢WrpDecimal にキャストできません (compareTo)｣")
    End If
  End Function
  '
  ' 文字列を生成する
  '
  Public Overrides Function toString() As String

    ' Decimal keeps its scale, so 1.50 prints as "1.50", not "1.5".
    Return DecimalV.ToString()
  End Function
  '
  ' 十進数値からのコンストラクト
  '
  Public Shared Function valueOf(
      pm_Decimal As Decimal
    ) As WrpDecimal

    Dim l_WrpDecimal As New WrpDecimal(pm_Decimal)
    Return l_WrpDecimal
  End Function
  '
  ' 文字列からのコンストラクト
  '
  Public Shared Function valueOf(
      ps_String As String
    ) As WrpDecimal

    Try
      Dim l_DecimalV As Decimal = Decimal.Parse(ps_String)
      ' Each call builds a new instance; there is no shared cache as in WrpBoolean.
      Return WrpDecimal.valueOf(l_DecimalV)
    Catch l_Exception As Exception
      Throw New WorkFrameException("｢パラメタの文字列を十進数値に変換できません (valueOf)｣")
    End Try
  End Function
  '
  ' 加算
  '
  Public Function add(
      pm_WrpDecimal As WrpDecimal
    ) As WrpDecimal

    ' add, subtract and multiply return new objects and leave both operands unchanged. A Nothing
    ' argument raises NullReferenceException, not WorkFrameException.
    Dim l_WrpDecimal As New WrpDecimal(Decimal.Add(DecimalV, pm_WrpDecimal.DecimalV))
    Return l_WrpDecimal
  End Function
  '
  ' 減算
  '
  Public Function subtract(
      pm_WrpDecimal As WrpDecimal
    ) As WrpDecimal

    Dim l_WrpDecimal As New WrpDecimal(Decimal.Subtract(DecimalV, pm_WrpDecimal.DecimalV))
    Return l_WrpDecimal
  End Function
  '
  ' 乗算
  '
  Public Function multiply(
      pm_WrpDecimal As WrpDecimal
    ) As WrpDecimal

    Dim l_WrpDecimal As New WrpDecimal(Decimal.Multiply(DecimalV, pm_WrpDecimal.DecimalV))
    Return l_WrpDecimal
  End Function
  '
  ' 除算
  '
  Public Function divide(
      pm_WrpDecimal As WrpDecimal,
      pm_RoundingMode As Integer
    ) As WrpDecimal

    ' The quotient is taken at full Decimal precision, and every mode then rounds to a whole
    ' number. For example, 7 / 2 = 3.5 gives 4 with ROUND_UP, 3 with ROUND_DOWN and 4 with
    ' HALF_UP. A zero divisor raises Decimal's DivideByZeroException unwrapped.
    Dim l_DecimalV As Decimal = Decimal.Divide(DecimalV, pm_WrpDecimal.DecimalV)

    If pm_RoundingMode = ROUND_UP Then

      Return New WrpDecimal(pv_AshiageBig(l_DecimalV))
    ElseIf pm_RoundingMode = ROUND_DOWN Then

      Return New WrpDecimal(pv_AshiageSmall(l_DecimalV))
    ElseIf pm_RoundingMode = HALF_UP Then

      Return New WrpDecimal(pv_HalfAshiage(l_DecimalV))
    Else
      ' Only the three constants 0, 1 and 4 are accepted; any other value, such as 2, throws.
      Throw New WorkFrameException("｢パラメタ pm_RoundingMode の値の誤り (divide)｣")
    End If
  End Function
  '
  ' 小数点を左にスライドする
  '
  Public Function movePointLeft(
      pm_nnn As Integer
    ) As WrpDecimal

    If pm_nnn < 0 Then

      ' A negative count reverses the direction, so movePointLeft(-2) is the same as
      ' movePointRight(2).
      Return movePointRight(pm_nnn * -1)
    Else
      ' The power of ten is built as text: pm_nnn = 3 gives "1000", so 12.5 moved left by 3
      ' becomes 0.0125.
      Dim ls_String As String = "1" + New String(
          "0"c,
          pm_nnn
        )
      Dim ll_Decimal As Decimal = Decimal.Parse(ls_String)

      Return New WrpDecimal(Decimal.Divide(DecimalV, ll_Decimal))
    End If
  End Function
  '
  ' 小数点を右にスライドする
  '
  Public Function movePointRight(
      pm_nnn As Integer
    ) As WrpDecimal

    If pm_nnn < 0 Then

      Return movePointLeft(pm_nnn * -1)
    Else
      Dim ls_String As String = "1" + New String(
          "0"c,
          pm_nnn
        )
      Dim ll_Decimal As Decimal = Decimal.Parse(ls_String)

      ' Multiplying by the parsed power keeps the original scale, so 1.25 moved right by 2 becomes
      ' 125.00.
      Return New WrpDecimal(Decimal.Multiply(DecimalV, ll_Decimal))
    End If
  End Function
  '
  ' 繰り下げ
  '
  Private Function pv_AshiageSmall(
      pm_Decimal As Decimal
    ) As Decimal

    ' Truncate drops the fraction toward zero, so ROUND_DOWN turns -2.7 into -2, not -3.
    Dim l_TruncatedDecimal As Decimal = Decimal.Truncate(pm_Decimal)

    Return l_TruncatedDecimal
  End Function
  '
  ' 繰り上げ
  '
  Private Function pv_AshiageBig(
      pm_Decimal As Decimal
    ) As Decimal

    Dim l_TruncatedDecimal As Decimal = Decimal.Truncate(pm_Decimal)

    ' Whole numbers come back unchanged; anything else moves one step away from zero, for example
    ' 2.1 to 3 and -2.1 to -3.
    If l_TruncatedDecimal = pm_Decimal Then

      Return pm_Decimal
    End If


    If pm_Decimal >= 0 Then

      Return Decimal.Add(
          l_TruncatedDecimal,
          Decimal.One
        )
    Else

      Return Decimal.Add(
          l_TruncatedDecimal,
          Decimal.MinusOne
        )
    End If
  End Function
  '
  ' 四捨五入
  '
  Private Function pv_HalfAshiage(
      pm_Decimal As Decimal
    ) As Decimal

    Dim l_TruncatedDecimal As Decimal = Decimal.Truncate(pm_Decimal)
    ' The fraction keeps the sign of the input: -2.5 minus its truncation -2 gives -0.5.
    Dim l_FrequencyPart As Decimal = Decimal.Subtract(
        pm_Decimal,
        l_TruncatedDecimal
      )

    If pm_Decimal >= 0 Then

      ' For non-negative input, a fraction of 0.5 or more goes up: 2.5 becomes 3 and 2.4 becomes
      ' 2.
      If l_FrequencyPart < pv_HalfPlus Then

        Return l_TruncatedDecimal
      Else

        Return Decimal.Add(
            l_TruncatedDecimal,
            Decimal.One
          )
      End If
    Else

      ' For negative input, the fraction is compared with -0.5, so halves move away from zero:
      ' -2.5 becomes -3 and -2.4 becomes -2.
      If l_FrequencyPart > pv_HalfMinus Then

        Return l_TruncatedDecimal
      Else

        Return Decimal.Subtract(
            l_TruncatedDecimal,
            Decimal.One
          )
      End If
    End If
  End Function
End Class
