' Wraps a Decimal in a serializable object. Its arithmetic methods return new wrappers, and it
' also offers value comparison, shifting of the decimal point by powers of ten, and division
' rounded to a whole number under one of three modes. divide first computes the Decimal quotient,
' then passes it to RoundUp, RoundDown or Round according to the mode constant; any other mode
' raises WorkFrameException. equals and compareTo raise WorkFrameException when the argument is
' not a WrpDecimal, including Nothing. The arithmetic methods read the argument's field directly,
' so a Nothing argument fails with NullReferenceException.
Imports System

'**********************************************************************
'* Decimal のラッパークラス
'*
'* Decimal プリミティブデータ型をオブジェクトとして感受するためのクラス
'* Decimal は floating point decimal であり、10 進数の任意の有理数（たとえば 1/3
'* など）を正確に表現できないことに注意すること。そのため、有理数を計算する場合は、
'* WrpDecimal の使用を避けて整数を使ったり、独自の財務クラスを定義したりする必要
'* がある。基本的に、通貨には十分な精度を持つ WrpDecimal 値を使えば、他の通貨計算
'* より良い結果が得られる。
'*
'* <単一代入特性>
'* 初期値を持つが、生成後の値を変更できないラッパークラス
'*
'* <単一スレッド特性>
'* 1つのインスタンスを複数のスレッドから同時にアクセスしない
'*
'**********************************************************************
<Serializable()> _
Public NotInheritable Class WrpDecimal

    ' ------------------------------------------------------------------
    ' ▼ インスタンス変数定義
    ' ------------------------------------------------------------------

    ' Decimal の値を表すフィールド
    Public DecimalV As Decimal

    ' ------------------------------------------------------------------
    ' ▲ インスタンス変数定義
    ' ------------------------------------------------------------------







    ' ------------------------------------------------------------------
    ' ▼ クラス変数定義
    ' ------------------------------------------------------------------

    ' 丸めモード定数：0
    Public Const ROUND_UP As Integer = 0
    ' 丸めモード定数：1
    Public Const ROUND_DOWN As Integer = 1

    ' 丸めモード定数：4
    Public Const HALF_UP As Integer = 4

    ' 定数 0.5
    Private Shared ReadOnly Const_Half As Decimal = 0.5D
    ''' <summary>
    ''' Negative counterpart used by Round for negative values. It must stay below Const_Half,
    ''' because shared fields are initialized in declaration order; placed above, it would negate a
    ''' Const_Half that is still zero.
    ''' </summary>
    Private Shared ReadOnly Const_MinusHalf As Decimal = Decimal.Negate(Const_Half)

    ' ------------------------------------------------------------------
    ' ▲ クラス変数定義
    ' ------------------------------------------------------------------


    '**********************************************************************
    '* コンストラクタ
    '**********************************************************************
    '* プリミティブデータ型の Decimal を初期値としてインスタンス生成する
    Public Sub New(ByVal pm_Decimal As Decimal)
        ' 単一代入特性に基づき、コンストラクタ内のみで変数値を書き換え可能にする
        DecimalV = pm_Decimal
    End Sub

    '* 指定された文字列を 10 進数値として解釈し、その全ての数字を反映した値を初期値
    '* としてインスタンス生成する
    Public Sub New(ByVal pm_String As String)
        ' 単一代入特性に基づき、コンストラクタ内のみで変数値を書き換え可能にする
        DecimalV = Decimal.Parse(pm_String)
    End Sub

    '**********************************************************************
    '* メソッド定義
    '**********************************************************************
    '* このオブジェクトと引数のオブジェクトの等値判定を行う
    Public Function equals(ByVal pm_Object As Object) As Boolean
        If (TypeOf pm_Object Is WrpDecimal) Then
            ' Decimal equality ignores trailing zeros, so wrappers of 1.0 and 1.00 are equal.
            equals = (DecimalV = CType(pm_Object, WrpDecimal).DecimalV)
        Else
            Throw New WorkFrameException("｢WrpDecimal にキャストできません (equals)｣")
        End If
    End Function

    '* このオブジェクトと引数のオブジェクトの大小判定を行う
    '*
    '* このオブジェクトが、指定された値と比較して
    '*   等しい値の場合：0 を返します。
    '*   小さい値の場合：-1 を返します。
    '*   大きい値の場合：1 を返します。
    Public Function compareTo(ByVal pm_Object As Object) As Integer
        If (TypeOf pm_Object Is WrpDecimal) Then
            Dim wk_DecimalV As Decimal = CType(pm_Object, WrpDecimal).DecimalV

            ' Returns exactly -1, 0 or 1; for example, 2.5 compared with 3 gives -1.
            If (DecimalV = wk_DecimalV) Then
                compareTo = 0
            Else
                If (DecimalV < wk_DecimalV) Then
                    compareTo = -1
                Else
                    compareTo = 1
                End If
            End If
        Else
            Throw New WorkFrameException("｢WrpDecimal にキャストできません (compareTo)｣")
        End If
    End Function

    '* このオブジェクトの文字列表現を返す
    Public Function toString() As String
        ' Decimal.ToString keeps the scale, so a value parsed from "1.50" prints as 1.50. It uses
        ' the current culture's decimal separator.
        toString = DecimalV.ToString()
    End Function

    '* 指定された long を WrpDecimal オブジェクトに変換し返す
    Public Shared Function valueOf(ByVal pm_Long As Long) As WrpDecimal
        ' Every Long fits in a Decimal exactly, so this conversion loses no digits.
        valueOf = New WrpDecimal(New Decimal(pm_Long))
    End Function

    '* このオブジェクトともう一つのオブジェクトとの和を求め、新しいオブジェクトを
    '* 生成し返す
    Public Function add(ByVal pm_WrpDecimal As WrpDecimal) As WrpDecimal
        add = New WrpDecimal(DecimalV + pm_WrpDecimal.DecimalV)
    End Function

    '* このオブジェクトともう一つのオブジェクトとの差を求め、新しいオブジェクトを
    '* 生成し返す
    Public Function subtract(ByVal pm_WrpDecimal As WrpDecimal) As WrpDecimal
        subtract = New WrpDecimal(DecimalV - pm_WrpDecimal.DecimalV)
    End Function

    '* このオブジェクトともう一つのオブジェクトとの積を求め、新しいオブジェクトを
    '* 生成し返す
    Public Function multiply(ByVal pm_WrpDecimal As WrpDecimal) As WrpDecimal
        ' A product beyond Decimal's range raises OverflowException from the Decimal operator, and
        ' no wrapper is created.
        multiply = New WrpDecimal(DecimalV * pm_WrpDecimal.DecimalV)
    End Function

    '* このオブジェクトをもう一つのオブジェクトで除算し、新しいオブジェクトを
    '* 生成し返す
    Public Function divide(ByVal pm_WrpDecimal As WrpDecimal, ByVal pm_RoundingMode As Integer) As WrpDecimal
        ' The quotient is computed at full Decimal precision before rounding. A zero divisor
        ' raises DivideByZeroException here, before the mode is checked.
        Dim wk_Val As Decimal = DecimalV / pm_WrpDecimal.DecimalV

        ' Every mode rounds to a whole number. For 7/2 = 3.5, ROUND_UP gives 4, ROUND_DOWN gives 3
        ' and HALF_UP gives 4. For -7/2 = -3.5 they give -4, -3 and -4.
        If (pm_RoundingMode = ROUND_UP) Then
            divide = New WrpDecimal(RoundUp(wk_Val))
        Else
            If (pm_RoundingMode = ROUND_DOWN) Then
                divide = New WrpDecimal(RoundDown(wk_Val))
            Else
                If (pm_RoundingMode = HALF_UP) Then
                    divide = New WrpDecimal(Round(wk_Val))
                Else
                    Throw New WorkFrameException("｢パラメタ pm_RoundingMode がサポート外の値です (divide)｣")
                End If
            End If
        End If
    End Function

    '* 小数点を左に移動させて新しいオブジェクトを生成し返す
    Public Function movePointLeft(ByVal pm_nnn As Integer) As WrpDecimal
        ' A negative count shifts the other way, so movePointLeft(-2) equals movePointRight(2).
        If (pm_nnn < 0) Then
            movePointLeft = movePointRight(pm_nnn * -1)
        Else
            ' Builds 10 to the power pm_nnn as the text "1" followed by pm_nnn zeros. A count
            ' above 28 exceeds Decimal's range, and Parse raises OverflowException.
            Dim wk_String As String = "1" + New String("0"c, pm_nnn)
            Dim wk_Value As Decimal = Decimal.Parse(wk_String)
            ' For example, 123.45 with pm_nnn 2 is divided by 100 and gives 1.2345.
            movePointLeft = New WrpDecimal(DecimalV / wk_Value)
        End If
    End Function

    '* 小数点を右に移動させて新しいオブジェクトを生成し返す
    Public Function movePointRight(ByVal pm_nnn As Integer) As WrpDecimal
        If (pm_nnn < 0) Then
            movePointRight = movePointLeft(pm_nnn * -1)
        Else
            Dim wk_String As String = "1" + New String("0"c, pm_nnn)
            Dim wk_Value As Decimal = Decimal.Parse(wk_String)
            ' For example, 1.2345 with pm_nnn 2 is multiplied by 100 and gives a value equal to
            ' 123.45; a large product can overflow Decimal.
            movePointRight = New WrpDecimal(DecimalV * wk_Value)
        End If
    End Function

    '**********************************************************************
    '* 切り捨て（ROUND_DOWN モードによる丸め）
    '*
    '* ROUND_DOWN モードにより、常に切り捨てます。数値は絶対値の減少する方向に丸め
    '* られます。
    Private Function RoundDown(ByVal pm_val As Decimal) As Decimal
        ' Truncate drops the fraction toward zero: 2.7 gives 2 and -2.7 gives -2.
        RoundDown = Decimal.Truncate(pm_val)
    End Function

    '* 切り上げ（ROUND_UP モードによる丸め）
    '*
    '* ROUND_UP モードにより、常に切り上げます。数値は絶対値の増加する方向に丸め
    '* られます。
    Private Function RoundUp(ByVal pm_val As Decimal) As Decimal
        Dim wk_TruncatedVal As Decimal = Decimal.Truncate(pm_val)

        ' Whole values pass through unchanged, so only a nonzero fraction causes the step away
        ' from zero.
        If (wk_TruncatedVal = pm_val) Then
            RoundUp = pm_val  ' 整数部とまったく等しい場合、そのまま返す
        ElseIf (pm_val >= 0) Then
            ' For example, 2.1 truncates to 2 and becomes 3; in the else branch, -2.1 truncates to
            ' -2 and becomes -3.
            RoundUp = wk_TruncatedVal + 1
        Else
            RoundUp = wk_TruncatedVal - 1
        End If
    End Function

    '* 四捨五入（HALF_UP モードによる丸め）
    Private Function Round(ByVal pm_val As Decimal) As Decimal
        '整数部分を accumulator として計算する
        Dim wk_Accumulator As Decimal = Decimal.Truncate(pm_val)
        '小数部分を計算する
        Dim wk_NewNum As Decimal = pm_val - wk_Accumulator

        ' The fraction has the same sign as the value, so the negative branch compares it with
        ' -0.5. A fraction of exactly one half moves away from zero in both branches: 2.5 gives 3
        ' and -2.5 gives -3.
        If (pm_val >= 0) Then
            If (wk_NewNum < Const_Half) Then
                Round = wk_Accumulator
            Else
                Round = wk_Accumulator + 1
            End If
        Else
            ' For example, -2.4 leaves a fraction of -0.4, which is above -0.5, so the result
            ' stays -2.
            If (wk_NewNum > Const_MinusHalf) Then
                Round = wk_Accumulator
            Else
                Round = wk_Accumulator - 1
            End If
        End If
    End Function

End Class
