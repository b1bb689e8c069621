Imports System

''' <summary>
''' ブール型をカプセル化する為のクラス
''' 不変。
''' </summary>
<Serializable()> _
Public NotInheritable Class WrpBoolean

#Region "コンストラクタ"
	' ----------------------------------------------------------------------------------
	' システム定数
	' ----------------------------------------------------------------------------------

	' 値として真（TRUE）を表す定数。
	<NonSerialized()> _
	Public Shared ReadOnly TRUE_Value As New WrpBoolean(True)

	' 値として偽（FALSE）を表す定数。
	<NonSerialized()> _
	Public Shared ReadOnly FALSE_Value As New WrpBoolean(False)


	' ----------------------------------------------------------------------------------
	' コンストラクタ・メソッド
	' ----------------------------------------------------------------------------------

	''' <summary>
	''' ＷｒｐＢoolean を作成する
	''' </summary>
	''' <param name="pm_Boolean">ブール値</param>
	Public Sub New(ByVal pm_Boolean As Boolean)
		BooleanV = pm_Boolean
	End Sub

	''' <summary>
	''' 文字列から WrpBoolean を作成する
	''' </summary>
	''' <param name="ps_String">設定値に対応する文字列</param>
	Public Sub New(ByVal ps_String As String)
		If (ps_String Is vbNullString) Then
			Throw New WorkFrameException("｢パラメタの文字列を真偽値に変換できません (WrpBoolean)｣")
		ElseIf (ps_String.ToLower().Equals("true")) Then
			BooleanV = True
		ElseIf (ps_String.ToLower().Equals("false")) Then
			BooleanV = False
		Else
			Throw New WorkFrameException("｢パラメタの文字列を真偽値に変換できません (WrpBoolean)｣")
		End If
	End Sub
#End Region

#Region "unwrap"
	''' <summary>
	''' このＢｏｏｌｅａｎ オブジェクトの値を，ｂｏｏｌｅａｎ値として返す
	''' </summary>
	''' <returns>このＢｏｏｌｅａｎ オブジェクトが包むＢｏｏｌｅａｎ</returns>
	Public Function booleanValue() As Boolean
		Return (BooleanV)
	End Function
#End Region

#Region "equals"
	''' <summary>
	''' 指定された値と，このオブジェクトが等しいか比較する
	''' </summary>
	''' <param name="pm_WrpObject">比較されるＯｂｊｅｃｔ</param>
	''' <returns>指定したオブジェクトと等しければｔｒｕｅ，それ以外ならｆａｌｓｅ</returns>
	Public Overrides Function equals(ByVal pm_WrpObject As Object) As Boolean
		If (TypeOf (pm_WrpObject) Is WrpBoolean) Then
			Return (BooleanV = CType(pm_WrpObject, WrpBoolean).booleanValue())
		Else
			Return (False)
		End If
	End Function

	''' <summary>
	''' このオブジェクトのハッシュ値を返す
	''' </summary>
	''' <returns>ハッシュ値</returns>
	Public Overrides Function GetHashCode() As Integer
		Return (BooleanV.GetHashCode())
	End Function
#End Region

#Region "toString"
	''' <summary>
	''' このＢｏｏｌｅａｎ値を表す, ｔｒｕｅ，ｆａｌｓｅ の内のいずれかの文字列を返す
	''' </summary>
	''' <returns>文字列表現</returns>
	Public Overrides Function toString() As String
		If (BooleanV) Then
			Return ("true")
		End If
		Return ("false")
	End Function
#End Region

#Region "valueOf"
	''' <summary>
	''' Ｂｏｏｌｅａｎ の値を保持している Ｂｏｏｌｅａｎ オブジェクトを返す。
	''' </summary>
	''' <param name="pm_Boolean">ｂｏｏｌｅａｎ値</param>
	''' <returns>指定された値を表す Ｂｏｏｌｅａｎ オブジェクト</returns>
	Public Shared Function valueOf(ByVal pm_Boolean As Boolean) As WrpBoolean
		If (pm_Boolean) Then
			Return (TRUE_Value)
		End If
		Return (FALSE_Value)
	End Function

	''' <summary>
	''' Ｂｏｏｌｅａｎ の値を保持している Ｂｏｏｌｅａｎ オブジェクトを返す。
	''' </summary>
	'''
	''' <param name="ps_String">
	''' 解釈された結果 ｔｒｕｅ または ｆａｌｓｅ
	''' を表すＢｏｏｌｅａｎ オブジェクトを要求する文字列．
	''' </param>
	'''
	''' <returns>
	''' 文字列が "true" の場合は、TRUE、
	''' "false" の場合は、FALSE
	''' を表す Ｂｏｏｌｅａｎ オブジェクト。
	''' </returns>
	Public Shared Function valueOf(ByVal ps_String As String) As WrpBoolean
		If (ps_String Is vbNullString) Then
			Throw New WorkFrameException("｢パラメタの文字列を真偽値に変換できません (valueOf)｣")
		ElseIf (ps_String.ToLower().Equals("true")) Then
			Return (TRUE_Value)
		ElseIf (ps_String.ToLower().Equals("false")) Then
			Return (FALSE_Value)
		Else
			Throw New WorkFrameException("｢パラメタの文字列を真偽値に変換できません (valueOf)｣")
		End If
	End Function
#End Region

#Region "変数"
	Public BooleanV As Boolean
#End Region

End Class
