' Wraps a Boolean in a serializable object. It converts the value to and from the lowercase
' strings "true" and "false", compares by value, and hands out two shared instances through
' valueOf. Parsing is strict: getBoolean and valueOf(String) accept only those two words in any
' letter case, and raise WorkFrameException for Nothing or any other text. The String constructor
' calls getBoolean, so it fails the same way. equals also raises WorkFrameException, instead of
' returning False, when the argument is not a WrpBoolean.
Imports System

'**********************************************************************
'* Boolean のラッパークラス
'*
'* Boolean プリミティブデータ型をオブジェクトとして感受するためのクラス
'*
'* <単一代入特性>
'* 初期値を持つが、生成後の値を変更できないラッパークラス
'*
'* <単一スレッド特性>
'* 1つのインスタンスを複数のスレッドから同時にアクセスしない
'*
'**********************************************************************
<Serializable()> _
Public NotInheritable Class WrpBoolean

    ' ------------------------------------------------------------------
    ' ▼ インスタンス変数定義
    ' ------------------------------------------------------------------

    ' Boolean の値を表すフィールド
    Public BooleanV As Boolean

    ' ------------------------------------------------------------------
    ' ▲ インスタンス変数定義
    ' ------------------------------------------------------------------


    ' ------------------------------------------------------------------
    ' ▼ クラス変数定義
    ' ------------------------------------------------------------------

    ' true を値として持つインスタンス
    <NonSerialized()> Public Shared ReadOnly TRUE_Value As WrpBoolean = New WrpBoolean(True)
    ' false を値として持つインスタンス
    <NonSerialized()> Public Shared ReadOnly FALSE_Value As WrpBoolean = New WrpBoolean(False)

    ' ------------------------------------------------------------------
    ' ▲ クラス変数定義
    ' ------------------------------------------------------------------

    '**********************************************************************
    '* コンストラクタ
    '**********************************************************************
    '* プリミティブデータ型の Boolean を初期値としてインスタンス生成する
    Public Sub New(ByVal pm_Boolean As Boolean)
        ' 単一代入特性に基づき、コンストラクタ内のみで変数値を書き換え可能にする
        BooleanV = pm_Boolean
    End Sub

    '* 指定された文字列を Boolean で表現し、初期値としてインスタンス生成する
    Public Sub New(ByVal pm_String As String)
        ' 単一代入特性に基づき、コンストラクタ内のみで変数値を書き換え可能にする
        BooleanV = getBoolean(pm_String)
    End Sub

    '**********************************************************************
    '* メソッド定義
    '**********************************************************************
    '* プリミティブデータ型の Boolean を返す
    Public Function booleanValue() As Boolean
        booleanValue = BooleanV
    End Function

    '* このオブジェクトと引数のオブジェクトの等値判定を行う
    Public Function equals(ByVal pm_Object As Object) As Boolean
        ' Nothing also fails the TypeOf test, so comparing with Nothing raises the exception
        ' instead of returning False.
        If (TypeOf pm_Object Is WrpBoolean) Then
            ' Compares values, not references, so New WrpBoolean(True) equals TRUE_Value even
            ' though they are different objects.
            equals = (BooleanV = CType(pm_Object, WrpBoolean).booleanValue())
        Else
            Throw New WorkFrameException("｢WrpBoolean にキャストできません (equals)｣")
        End If
    End Function

    '* 指定された文字列を Boolean で表現し返す
    Public Shared Function getBoolean(ByVal pm_String As String) As Boolean
        If pm_String Is Nothing Then
            Throw New WorkFrameException("｢パラメタの誤り (getBoolean)｣")
        End If

        ' ToLower makes the match case-insensitive, so "TRUE" and "True" both give True.
        ' Surrounding spaces are not trimmed, so " true" falls through to the exception branch.
        If pm_String.ToLower().Equals("true") Then
            getBoolean = True
        ElseIf pm_String.ToLower().Equals("false") Then
            getBoolean = False
        Else
            Throw New WorkFrameException("｢パラメタの誤り (getBoolean)｣")
        End If
    End Function

    '* このオブジェクトの文字列表現を返す
    Public Function toString() As String
        ' Output is always lowercase, so the text passes back through getBoolean or
        ' valueOf(String) and gives the same value.
        If BooleanV = True Then
            toString = "true"
        Else
            toString = "false"
        End If
    End Function

    '* 指定された Boolean を文字列表現に変換し返す
    Public Shared Function toString(ByVal pm_Boolean As Boolean) As String
        ' Same lowercase mapping as the instance toString, but for a bare Boolean and without
        ' creating a wrapper.
        If pm_Boolean = True Then
            toString = "true"
        Else
            toString = "false"
        End If
    End Function

    '* クラス変数の TRUE_Value, FALSE_Value のどちらかを返す
    Public Shared Function valueOf(ByVal pm_Boolean As Boolean) As WrpBoolean
        ' Returns one of the two shared instances instead of allocating, so every call with the
        ' same argument returns the same object.
        If pm_Boolean = True Then
            valueOf = TRUE_Value
        Else
            valueOf = FALSE_Value
        End If
    End Function

    '* クラス変数の TRUE_Value, FALSE_Value のどちらかを返す
    Public Shared Function valueOf(ByVal pm_String As String) As WrpBoolean
        If pm_String Is Nothing Then
            Throw New WorkFrameException("｢パラメタの誤り (valueOf)｣")
        End If

        ' Uses the same case-insensitive, untrimmed match as getBoolean but yields the shared
        ' instance; for example, "False" returns FALSE_Value.
        If pm_String.ToLower().Equals("true") Then
            valueOf = TRUE_Value
        ElseIf pm_String.ToLower().Equals("false") Then
            valueOf = FALSE_Value
        Else
            Throw New WorkFrameException("｢パラメタの誤り (valueOf)｣")
        End If
    End Function

End Class
