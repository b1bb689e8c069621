Imports LansaTix.WorkFrame
Imports System.Data.OleDb

Namespace SyveTec
''' <summary>
''' ストアドプロシージャを取り扱うためのクラスです。
''' </summary>
''' <remarks></remarks>
Public Class RDBProcedure

    ''' <summary>
    ''' 実行するコマンドを保持する変数です。
    ''' </summary>
    ''' <remarks></remarks>
    Private _command As OleDbCommand

    ''' <summary>
    ''' AddParameter compares its direction argument with these two values. Any other value adds no
    ''' parameter and raises no error.
    ''' </summary>
    Public Const PARAMETER_INPUT As Integer = 1
    Public Const PARAMETER_OUTPUT As Integer = 9

    ''' <summary>
    ''' RDBConnection の GetProcedure メソッド使用して生成してください。
    ''' </summary>
    ''' <param name="command">実行するCommandを保持するOleDbCommandオブジェクト参照</param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal command As OleDbCommand)
        _command = command
        ' With CommandType.StoredProcedure the command text is taken as the procedure to call, and
        ' the Parameters collection is passed to it.
        _command.CommandType = CommandType.StoredProcedure
    End Sub

    ''' <summary>
    ''' ストアドプロシージャを実行します。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Execute() As Boolean
        ' The scalar result is discarded. Output values are read afterwards from the parameters
        ' through the Get methods. Failures surface as exceptions, so True is the only value
        ' returned.
        _command.ExecuteScalar()
        Return True
    End Function

    ''' <summary>
    ''' 指定された番号のパラメータの値をInteger型で取得し、オブジェクトで生成して返します。
    ''' </summary>
    ''' <param name="Column">パラメータ番号</param>
    ''' <returns>WrpIntegerオブジェクトの参照、またはヌル参照</returns>
    ''' <remarks></remarks>
    Public Function GetInteger(ByVal Column As Integer) As WrpInteger
        'パラメータ番号を指定する方法となります。
        Dim param As OleDbParameter = _command.Parameters.Item(Column)

        ' Parameters are found by position in the collection, the same index given to
        ' AddParameter. A null or DBNull value yields Nothing.
        If IsNullParameter(param) Then
            Return Nothing
        End If

        ' CType converts the boxed value, so a fitting Decimal or numeric String is accepted as
        ' well. A value outside the Integer range throws OverflowException.
        Dim val As Integer = CType(param.Value, Integer)
        Return New WrpInteger(val)
    End Function

    ''' <summary>
    ''' 指定された番号のパラメータの値をString型で取得して返します。
    ''' </summary>
    ''' <param name="Column">パラメータ番号</param>
    ''' <returns>Stringオブジェクト参照、またはString.Empty</returns>
    ''' <remarks></remarks>
    Public Function GetString(ByVal Column As Integer) As String
        'パラメータ番号を指定する方法となります。
        Dim param As OleDbParameter = _command.Parameters.Item(Column)

        ' Null and an empty string come back the same, so the caller cannot tell them apart.
        If IsNullParameter(param) Then
            Return String.Empty
        End If

        Dim val As String = CType(param.Value, String)
        Return val
    End Function

    ''' <summary>
    ''' 指定された番号のパラメータの値をDecimal型で取得し、オブジェクトで生成して返します。
    ''' </summary>
    ''' <param name="Column">パラメータ番号</param>
    ''' <returns>WrpDecimalオブジェクトの参照、またはヌル参照</returns>
    ''' <remarks></remarks>
    Public Function GetDecimal(ByVal Column As Integer) As WrpDecimal
        'パラメータ番号を指定する方法となります。
        Dim param As OleDbParameter = _command.Parameters.Item(Column)

        ' This follows the GetInteger pattern: Nothing for null, otherwise a new wrapper around
        ' the converted value.
        If IsNullParameter(param) Then
            Return Nothing
        End If

        Dim val As Decimal = CType(param.Value, Decimal)
        Return New WrpDecimal(val)
    End Function

    ''' <summary>
    ''' 指定された番号のパラメータの値をDate型で取得して返します。
    ''' </summary>
    ''' <param name="Column">パラメータ番号</param>
    ''' <returns>Dateの値、または DateTime.MinValue</returns>
    ''' <remarks></remarks>
    Public Function GetDate(ByVal Column As Integer) As Date
        'パラメータ番号を指定する方法となります。
        Dim param As OleDbParameter = _command.Parameters.Item(Column)

        ' Null is reported as DateTime.MinValue, so callers test for that value.
        If IsNullParameter(param) Then
            Return DateTime.MinValue
        End If

        Dim val As Date = CType(param.Value, Date)
        Return val
    End Function

    ''' <summary>
    ''' パラメータを追加し、パラメータ情報をセットします。
    ''' </summary>
    ''' <param name="direction"></param>
    ''' <param name="parameterIndex"></param>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Public Sub AddParameter(ByVal direction As Integer, ByVal parameterIndex As Integer, ByVal value As Object)
        ' Input values are handled by runtime type. Nothing becomes DBNull with no OleDbType set;
        ' the Wrp types are unwrapped to their plain value; String and Date pass through; any
        ' other type throws.
        If direction = PARAMETER_INPUT Then
            Dim p As New OleDbParameter()
            If value Is Nothing Then
                p.Value = DBNull.Value
            ElseIf TypeOf value Is WrpInteger Then
                p.OleDbType = OleDbType.Integer
                If value IsNot Nothing Then
                    p.Value = CType(value, WrpInteger).IntegerV
                End If
            ElseIf TypeOf value Is String Then
                p.OleDbType = OleDbType.VarChar
                ' Example: AddParameter(PARAMETER_INPUT, 0, "ABC") inserts a VarChar input
                ' parameter holding ABC at position 0.
                p.Value = value
            ElseIf TypeOf value Is WrpDecimal Then
                p.OleDbType = OleDbType.Decimal
                If value IsNot Nothing Then
                    p.Value = CType(value, WrpDecimal).DecimalV
                End If
            ElseIf TypeOf value Is WrpBoolean Then
                p.OleDbType = OleDbType.Boolean
                If value IsNot Nothing Then
                    p.Value = CType(value, WrpBoolean).BooleanV
                End If
            ElseIf TypeOf value Is Date Then
                p.OleDbType = OleDbType.Date
                p.Value = value
            Else
                ' A plain Integer, Decimal or Boolean is not accepted here, because only the Wrp
                ' wrappers map to those types. Passing 5 directly ends in this exception.
                Throw New WorkFrameException("サポート外の型です。(" + value.GetType().FullName + ")")
            End If
            p.Direction = ParameterDirection.Input
            ' Insert places the parameter at parameterIndex and shifts later ones along.
            ' Parameters therefore have to be added in the procedure's order, and an index beyond
            ' the current count throws.
            _command.Parameters.Insert(parameterIndex, p)

        ElseIf direction = PARAMETER_OUTPUT Then
            ' For output, value carries the expected Type rather than data, for example
            ' GetType(WrpInteger). After Execute, the Get method of the matching type reads the
            ' result at the same index.
            If Not (TypeOf value Is Type) Then
                Throw New WorkFrameException("出力パラメタ用のvalueパラメタには型を指定する必要があります。")
            End If
            Dim p As New OleDbParameter()
            If value.Equals(GetType(WrpInteger)) Then
                p.OleDbType = OleDbType.Integer
            ElseIf value.Equals(GetType(String)) Then
                p.OleDbType = OleDbType.VarChar
                '可変長の出力パラメタには受け取る最大長が必要です。
                p.Size = 4000
            ElseIf value.Equals(GetType(WrpDecimal)) Then
                p.OleDbType = OleDbType.Decimal
            ElseIf value.Equals(GetType(WrpBoolean)) Then
                p.OleDbType = OleDbType.Boolean
            ElseIf value.Equals(GetType(Date)) Then
                p.OleDbType = OleDbType.Date
            Else
                Throw New WorkFrameException("サポート外の型です。(" + CType(value, Type).FullName + ")")
            End If
            p.Direction = ParameterDirection.Output
            ' The output parameter gets no value here. The provider fills it during Execute.
            _command.Parameters.Insert(parameterIndex, p)
        End If
    End Sub

    ''' <summary>
    ''' パラメータインスタンスがヌル状態にあるかを判断して返します。
    ''' </summary>
    ''' <param name="param"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsNullParameter(ByVal param As OleDbParameter) As Boolean
        ' A missing parameter, an unset value and a database null all count as no value.
        If (param Is Nothing) OrElse (param.Value Is Nothing) OrElse TypeOf param.Value Is DBNull Then
            Return True
        End If
        Return False
    End Function
End Class
End Namespace
