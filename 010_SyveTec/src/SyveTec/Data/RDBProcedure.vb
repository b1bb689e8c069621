' Wraps an OLE DB command as a stored-procedure call whose parameters are bound by position.
' Callers add input values and typed output slots through AddParameter, run the procedure with
' Execute, then read the output slots back through the Get methods. Those methods turn database
' nulls into Nothing or an empty string. Adding and reading both go through the command's
' parameter collection, so the index used when adding a parameter is the index used to read it
' back.
Imports System.Data.OleDb
Imports LansaTix.WorkFrame

Namespace SyveTec.Data

    Public Class RDBProcedure
        Private _command As OleDbCommand
        ''' <summary>
        ''' These are the only direction codes AddParameter handles; with any other code it adds
        ''' nothing and raises no error.
        ''' </summary>
        Public Const PARAMETER_INPUT As Integer = 1
        Public Const PARAMETER_OUTPUT As Integer = 9

        Friend Sub New(ByVal command As OleDbCommand)
            _command = command
            ' With StoredProcedure set, the command text is treated as a procedure name rather
            ' than an SQL statement.
            _command.CommandType = CommandType.StoredProcedure
        End Sub

        Public Function Execute() As Boolean
            ' The scalar result is discarded because output values are read from the parameters
            ' afterwards; a database error propagates as an exception rather than as a False
            ' return.
            _command.ExecuteScalar()
            Return True
        End Function

        Public Function GetInteger(ByVal Column As Integer) As WrpInteger
            Dim Param As OleDbParameter = _command.Parameters(Column)
            If IsNullParameter(Param) Then
                Return Nothing
            End If
            Dim Result As Integer = CInt(Param.Value)
            Return New WrpInteger(Result)
        End Function
        Public Function GetString(ByVal Column As Integer) As String
            Dim Param As OleDbParameter = _command.Parameters(Column)
            If IsNullParameter(Param) Then
                Return String.Empty
            End If
            Dim Result As String = CStr(Param.Value)
            Return Result
        End Function
        Public Function GetDecimal(ByVal Column As Integer) As WrpDecimal
            Dim Param As OleDbParameter = _command.Parameters(Column)
            If IsNullParameter(Param) Then
                Return Nothing
            End If
            Dim Result As Decimal = CDec(Param.Value)
            Return New WrpDecimal(Result)
        End Function
        Public Function GetDate(ByVal Column As Integer) As Date
            Dim Param As OleDbParameter = _command.Parameters(Column)
            If IsNullParameter(Param) Then
                ' Returning Nothing from a Date function yields the default Date value, so a
                ' caller cannot tell a null output from that value.
                Return Nothing
            End If
            Dim Result As Date = CDate(Param.Value)
            Return Result
        End Function
        Public Sub AddParameter(ByVal direction As Integer, ByVal parameterIndex As Integer, ByVal value As Object)
            If direction = PARAMETER_INPUT Then
                Dim Param As New OleDbParameter
                ' A null input becomes DBNull and no OleDbType is set for it.
                If value Is Nothing Then
                    Param.Value = DBNull.Value
                ElseIf TypeOf value Is WrpInteger Then
                    Param.OleDbType = OleDbType.Integer
                    If value IsNot Nothing Then
                        Param.Value = CType(value, WrpInteger).IntegerV
                    End If
                ElseIf TypeOf value Is String Then
                    Param.OleDbType = OleDbType.VarChar
                    Param.Value = value
                ElseIf TypeOf value Is WrpDecimal Then
                    Param.OleDbType = OleDbType.Decimal
                    If value IsNot Nothing Then
                        Param.Value = CType(value, WrpDecimal).DecimalV
                    End If
                ElseIf TypeOf value Is WrpBoolean Then
                    Param.OleDbType = OleDbType.Boolean
                    If value IsNot Nothing Then
                        Param.Value = CType(value, WrpBoolean).BooleanV
                    End If
                ElseIf TypeOf value Is Date Then
                    Param.OleDbType = OleDbType.Date
                    Param.Value = value
                Else
                    Throw New WorkFrameException("サポート外の型です。(" & value.GetType().FullName & ")")
                End If
                Param.Direction = ParameterDirection.Input
                ' Insert shifts any parameter already at or after parameterIndex one place later,
                ' so parameters are normally added in ascending index order, each index no larger
                ' than the current count.
                _command.Parameters.Insert(parameterIndex, Param)
            ElseIf direction = PARAMETER_OUTPUT Then
                ' For an output parameter, value carries the expected type, such as
                ' GetType(WrpDecimal), rather than a value.
                If Not TypeOf value Is Type Then
                    Throw New WorkFrameException("出力パラメタ用のvalueパラメタには型を指定する必要があります。")
                End If
                Dim Param As New OleDbParameter
                If value.Equals(GetType(WrpInteger)) Then
                    Param.OleDbType = OleDbType.Integer
                ElseIf value.Equals(GetType(String)) Then
                    Param.OleDbType = OleDbType.VarChar
                    ' A variable-length output parameter needs the longest value it may receive.
                    Param.Size = 4000
                ElseIf value.Equals(GetType(WrpDecimal)) Then
                    Param.OleDbType = OleDbType.Decimal
                ElseIf value.Equals(GetType(WrpBoolean)) Then
                    Param.OleDbType = OleDbType.Boolean
                ElseIf value.Equals(GetType(Date)) Then
                    Param.OleDbType = OleDbType.Date
                Else
                    Throw New WorkFrameException("サポート外の型です。(" & value.GetType().FullName & ")")
                End If
                Param.Direction = ParameterDirection.Output
                _command.Parameters.Insert(parameterIndex, Param)
            End If
        End Sub
        ''' <summary>
        ''' A Nothing parameter, a Nothing value and DBNull all count as null.
        ''' </summary>
        Private Function IsNullParameter(ByVal param As OleDbParameter) As Boolean
            Return param Is Nothing OrElse param.Value Is Nothing OrElse TypeOf param.Value Is DBNull
        End Function
    End Class

End Namespace
