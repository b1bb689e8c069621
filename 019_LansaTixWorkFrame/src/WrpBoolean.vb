'======================================================================
' ｢真｣｢偽｣のためのクラス
'======================================================================
<Serializable()>
Public NotInheritable Class WrpBoolean
  '
  Public BooleanV As Boolean
  '
  <NonSerialized()>
  Public Shared ReadOnly TRUE_Value As New WrpBoolean(
      True
    )
  '
  <NonSerialized()>
  Public Shared ReadOnly FALSE_Value As New WrpBoolean(
      False
    )
  '
  ' コンストラクタ
  '
  Public Sub New(
      pm_Boolean As Boolean
    )

    ' Unlike valueOf, this always creates a separate instance.
    BooleanV = pm_Boolean
  End Sub
  '
  ' 文字列からのコンストラクタ
  '
  Public Sub New(
      ps_String As String
    )
    '
    ' 文字列パラメタがNothing の場合
    '
    If ps_String Is Nothing Then
      ' Nothing is rejected before ToLower is called, so the caller gets a WorkFrameException
      ' rather than a NullReferenceException.
      Throw New WorkFrameException("｢パラメタの文字列を真偽値に変換できません (WrpBoolean)｣")
    End If
    '
    ' 文字列パラメタが｢true｣の場合
    '
    If ps_String.ToLower().Equals("true") Then
      ' The comparison is case-insensitive after ToLower, so "TRUE" and "True" both give True,
      ' while text with spaces such as " true" falls through to the exception.
      BooleanV = True
      '
      ' 文字列パラメタが｢false｣の場合
      '
    ElseIf ps_String.ToLower().Equals("false") Then
      BooleanV = False
      '
      ' その他の場合 ＝ 変換できないので例外を発生する
      '
    Else
      Throw New WorkFrameException("｢パラメタの文字列を真偽値に変換できません (WrpBoolean)｣")
    End If
  End Sub
  '
  ' 真偽値を取得する
  '
  Public Function booleanValue() As Boolean

    Return BooleanV
  End Function
  '
  ' 同値演算子
  '
  Public Overrides Function equals(
      pm_WrpObject As Object
    ) As Boolean

    ' Anything other than a WrpBoolean, Nothing included, returns False.
    If TypeOf pm_WrpObject Is WrpBoolean Then

      Return BooleanV = CType(pm_WrpObject, WrpBoolean).booleanValue()
    Else
      Return False
    End If
  End Function
  '
  ' ハッシュ値を取得する
  '
  Public Overrides Function GetHashCode() As Integer

    ' The hash comes only from BooleanV, so wrappers that equals treats as equal also hash alike.
    Return BooleanV.GetHashCode()
  End Function
  '
  ' 文字列を生成する
  '
  Public Overrides Function toString() As String

    If BooleanV = True Then

      ' The lowercase "true" and "false" produced here are accepted back by the string constructor
      ' and valueOf.
      Return "true"
    Else
      Return "false"
    End If
  End Function
  '
  ' 真偽値からのコンストラクト
  '
  Public Shared Function valueOf(
      pm_Boolean As Boolean
    ) As WrpBoolean

    If pm_Boolean Then

      ' valueOf hands out these two shared instances instead of new objects, and BooleanV is a
      ' public field, so writing to it on a returned object changes the value every other holder
      ' sees.
      Return TRUE_Value
    Else
      Return FALSE_Value
    End If
  End Function
  '
  ' 文字列からのコンストラクト
  '
  Public Shared Function valueOf(
      ps_String As String
    ) As WrpBoolean
    '
    ' 文字列パラメタがNothing の場合
    '
    If ps_String Is Nothing Then
      Throw New WorkFrameException("｢パラメタの文字列を真偽値に変換できません (valueOf)｣")
    End If
    '
    ' 文字列パラメタが｢true｣の場合
    '
    If ps_String.ToLower().Equals("true") Then

      Return TRUE_Value
      '
      ' 文字列パラメタが｢false｣の場合
      '
    ElseIf ps_String.ToLower().Equals("false") Then

      Return FALSE_Value
      '
      ' その他の場合 ＝ 変換できないので例外を発生する
      '
    Else
      Throw New WorkFrameException("｢パラメタの文字列を真偽値に変換できません (valueOf)｣")
    End If
  End Function
End Class
