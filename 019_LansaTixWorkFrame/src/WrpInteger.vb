'======================================================================
' 整数値を表す基本クラス
'======================================================================
<Serializable()>
Public NotInheritable Class WrpInteger
  '
  Public IntegerV As Integer
  '
  <NonSerialized()>
  Public Const MAX_VALUE As Integer = 2147483647
  '
  <NonSerialized()>
  Public Const MIN_VALUE As Integer = -2147483648
  '
  ' コンストラクタ
  '
  Public Sub New(
      pm_Integer As Integer
    )

    IntegerV = pm_Integer
  End Sub
  '
  ' 文字列からのコンストラクタ
  '
  Public Sub New(
      ps_String As String
    )

    Try

      ' Integer.Parse rejects fractions and values outside MIN_VALUE..MAX_VALUE, such as
      ' "2147483648". These cases, and Nothing, all become WorkFrameException.
      IntegerV = Integer.Parse(ps_String)
    Catch l_Exception As Exception
      Throw New WorkFrameException("｢パラメタの文字列を整数値に変換できません (WrpInteger)｣")
    End Try
  End Sub
  '
  ' 整数値を取得する
  '
  Public Function intValue() As Integer

    Return IntegerV
  End Function
  '
  ' 同値演算子
  '
  Public Overrides Function equals(
      pm_WrpObject As Object
    ) As Boolean

    ' A non-WrpInteger or Nothing returns False.
    If TypeOf pm_WrpObject Is WrpInteger Then

      ' Only the wrapped Integer is compared, so two separate objects holding 5 are equal, and
      ' GetHashCode matches this.
      Return IntegerV = CType(pm_WrpObject, WrpInteger).intValue()
    Else
      Return False
    End If
  End Function
  '
  ' ハッシュ値を取得する
  '
  Public Overrides Function GetHashCode() As Integer

    Return IntegerV.GetHashCode()
  End Function
  '
  ' 大小比較演算子
  '
  Public Function compareTo(
      pm_WrpObject As Object
    ) As Integer

    ' Anything that is not a WrpInteger, Nothing included, throws instead of returning a value,
    ' while equals returns False.
    If TypeOf pm_WrpObject Is WrpInteger Then
      Dim l_IntegerValue As Integer = CType(pm_WrpObject, WrpInteger).intValue()

      ' Explicit comparisons keep the result at exactly -1, 0 or 1, and avoid the overflow that
      ' subtracting MIN_VALUE from MAX_VALUE would cause.
      If IntegerV = l_IntegerValue Then

        Return 0
      ElseIf IntegerV < l_IntegerValue Then

        Return -1
      Else

        Return 1
      End If
    Else
      Throw New WorkFrameException("｢WrpInteger にキャストできません (compareTo)｣")
    End If
  End Function
  '
  ' 文字列を生成する
  '
  Public Overrides Function toString() As String

    Return IntegerV.ToString()
  End Function
  '
  ' 整数値からのコンストラクト
  '
  Public Shared Function valueOf(
      pm_Integer As Integer
    ) As WrpInteger

    ' Every call creates a new object, so identical values are not shared instances.
    Dim l_WrpInteger As New WrpInteger(pm_Integer)

    Return l_WrpInteger
  End Function
  '
  ' 文字列からのコンストラクト
  '
  Public Shared Function valueOf(
      ps_String As String
    ) As WrpInteger

    Try
      Dim l_IntegerV As Integer = Integer.Parse(ps_String)

      Return WrpInteger.valueOf(l_IntegerV)
    Catch l_Exception As Exception
      Throw New WorkFrameException("｢パラメタの文字列を整数値に変換できません (valueOf)｣")
    End Try
  End Function
End Class
