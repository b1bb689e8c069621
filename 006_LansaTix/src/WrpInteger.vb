' Wraps an Integer in a serializable object, with parsing, formatting and comparison helpers
' similar to those of WrpBoolean. Every string conversion goes through Integer.Parse. Nothing,
' non-numeric text, or a value outside MIN_VALUE..MAX_VALUE therefore raises the framework's
' ArgumentNullException, FormatException or OverflowException, not WorkFrameException. equals and
' compareTo instead raise WorkFrameException when the argument is not a WrpInteger, including
' Nothing.
Imports System

'**********************************************************************
'* Integer のラッパークラス
'*
'* Integer プリミティブデータ型をオブジェクトとして感受するためのクラス
'*
'* <単一代入特性>
'* 初期値を持つが、生成後の値を変更できないラッパークラス
'*
'* <単一スレッド特性>
'* 1つのインスタンスを複数のスレッドから同時にアクセスしない
'*
'**********************************************************************
<Serializable()> _
Public NotInheritable Class WrpInteger

    ' ------------------------------------------------------------------
    ' ▼ インスタンス変数定義
    ' ------------------------------------------------------------------

    ' Integer の値を表すフィールド
    Public IntegerV As Integer

    ' ------------------------------------------------------------------
    ' ▲ インスタンス変数定義
    ' ------------------------------------------------------------------



    ' ------------------------------------------------------------------
    ' ▼ クラス変数定義
    ' ------------------------------------------------------------------

    ' 表すことができる最大の値
    <NonSerialized()> Public Const MAX_VALUE As Integer = 2147483647
    ' 表すことができる最小の値
    <NonSerialized()> Public Const MIN_VALUE As Integer = -2147483648

    ' ------------------------------------------------------------------
    ' ▲ クラス変数定義
    ' ------------------------------------------------------------------


    '**********************************************************************
    '* コンストラクタ
    '**********************************************************************
    '* プリミティブデータ型の Integer を初期値としてインスタンス生成する
    Public Sub New(ByVal pm_Integer As Integer)
        ' 単一代入特性に基づき、コンストラクタ内のみで変数値を書き換え可能にする
        IntegerV = pm_Integer
    End Sub

    '* 指定された文字列を Integer で表現し、初期値としてインスタンス生成する
    Public Sub New(ByVal pm_String As String)
        ' 単一代入特性に基づき、コンストラクタ内のみで変数値を書き換え可能にする
        IntegerV = Integer.Parse(pm_String)
    End Sub

    '**********************************************************************
    '* メソッド定義
    '**********************************************************************
    '* プリミティブデータ型の Integer を返す
    Public Function intValue() As Integer
        intValue = IntegerV
    End Function

    '* このオブジェクトと引数のオブジェクトの等値判定を行う
    Public Function equals(ByVal pm_Object As Object) As Boolean
        ' A Nothing argument fails this test and raises the exception, as in the other wrappers.
        If (TypeOf pm_Object Is WrpInteger) Then
            equals = (IntegerV = CType(pm_Object, WrpInteger).intValue())
        Else
            Throw New WorkFrameException("｢WrpInteger にキャストできません (equals)｣")
        End If
    End Function

    '* このオブジェクトと引数のオブジェクトの大小判定を行う
    '*
    '* このオブジェクトが、指定された値と比較して
    '*   等しい値の場合：0 を返します。
    '*   小さい値の場合：-1 を返します。
    '*   大きい値の場合：1 を返します。
    Public Function compareTo(ByVal pm_Object As Object) As Integer
        If (TypeOf pm_Object Is WrpInteger) Then
            Dim wk_Integer As Integer = CType(pm_Object, WrpInteger).intValue()

            ' Compares with relational operators rather than subtraction, so extreme pairs such as
            ' MIN_VALUE against MAX_VALUE still give -1 without overflow.
            If (IntegerV = wk_Integer) Then
                compareTo = 0
            Else
                If (IntegerV < wk_Integer) Then
                    compareTo = -1
                Else
                    compareTo = 1
                End If
            End If
        Else
            Throw New WorkFrameException("｢WrpInteger にキャストできません (compareTo)｣")
        End If
    End Function

    '* 指定された文字列を Integer で表現し返す
    Public Shared Function getInteger(ByVal pm_String As String) As Integer
        ' Integer.Parse accepts surrounding whitespace and a leading sign, so " -42 " gives -42.
        ' "4.0" raises FormatException and "2147483648" raises OverflowException.
        getInteger = Integer.Parse(pm_String)
    End Function

    '* このオブジェクトの文字列表現を返す
    Public Function toString() As String
        ' Uses the default Integer format with no group separators, so the text parses back
        ' through getInteger or valueOf.
        toString = IntegerV.ToString()
    End Function

    '* 指定された Integer を文字列表現に変換し返す
    Public Shared Function toString(ByVal pm_Integer As Integer) As String
        toString = pm_Integer.ToString()
    End Function

    '* 指定された文字列を Integer オブジェクトに変換し返す
    Public Shared Function valueOf(ByVal pm_String As String) As WrpInteger
        ' Unlike WrpBoolean.valueOf, this creates a new wrapper on every call. It fails in the
        ' same ways as getInteger for bad text.
        valueOf = New WrpInteger(Integer.Parse(pm_String))
    End Function

End Class
