' Stand-in for System.Data.OleDb, which Mono does not implement ("OleDb is not implemented").
' It holds only the OleDb members that SyveTec's data layer (010: RDBConnection, RDBRowSet,
' RDBObject, RDBProcedure, DataInputApp) calls, and hands each call on to the MySqlConnector
' package, so the programs read and write MariaDB (or MySQL). It is compiled into the data project
' as source; a type declared in source wins over the framework's type of the same name.
' The connection string is the one RDBConnection builds: its Provider part is kept for
' OleDbConnection.Provider, the rest (Data Source, User ID, Password, Initial Catalog) goes to
' MySqlConnector as it stands.
Imports System.Data.Common
Imports MySqlConnector

Namespace Global.System.Data.OleDb

Public NotInheritable Class OleDbConnection
    Private ReadOnly _Provider As String = String.Empty
    Friend ReadOnly Connection As MySqlConnection

    Public Sub New(ByVal connectionString As String)
        Dim builder As New DbConnectionStringBuilder()
        builder.ConnectionString = connectionString
        If builder.ContainsKey("Provider") Then
            _Provider = CStr(builder("Provider"))
            builder.Remove("Provider")
        End If
        Connection = New MySqlConnection(builder.ConnectionString)
    End Sub

    Public ReadOnly Property Provider() As String
        Get
            Return _Provider
        End Get
    End Property

    Public Sub Open()
        Try
            Connection.Open()
        Catch ex As MySqlException
            Throw New OleDbException(ex)
        End Try
    End Sub

    Public Sub Close()
        Connection.Close()
    End Sub

    Public Function BeginTransaction() As OleDbTransaction
        Return New OleDbTransaction(Connection.BeginTransaction())
    End Function
End Class

Public NotInheritable Class OleDbTransaction
    Friend ReadOnly Transaction As MySqlTransaction

    Friend Sub New(ByVal trans As MySqlTransaction)
        Transaction = trans
    End Sub

    Public Sub Commit()
        Transaction.Commit()
    End Sub

    Public Sub Rollback()
        Transaction.Rollback()
    End Sub
End Class

Public NotInheritable Class OleDbCommand
    Private ReadOnly _Command As MySqlCommand
    Private _Transaction As OleDbTransaction

    ''' <summary>
    ''' Positional parameters, as OleDb takes them; they are handed on in this order.
    ''' </summary>
    Public ReadOnly Parameters As New List(Of OleDbParameter)

    Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
        _Command = New MySqlCommand(cmdText, connection.Connection)
    End Sub

    Public Property Transaction() As OleDbTransaction
        Get
            Return _Transaction
        End Get
        Set(ByVal value As OleDbTransaction)
            _Transaction = value
            _Command.Transaction = If(value Is Nothing, Nothing, value.Transaction)
        End Set
    End Property

    Public Property CommandType() As CommandType
        Get
            Return _Command.CommandType
        End Get
        Set(ByVal value As CommandType)
            _Command.CommandType = value
        End Set
    End Property

    Public Function ExecuteReader() As OleDbDataReader
        Try
            Return New OleDbDataReader(_Command.ExecuteReader())
        Catch ex As MySqlException
            Throw New OleDbException(ex)
        End Try
    End Function

    Public Function ExecuteNonQuery() As Integer
        Try
            Return _Command.ExecuteNonQuery()
        Catch ex As MySqlException
            Throw New OleDbException(ex)
        End Try
    End Function

    Public Function ExecuteScalar() As Object
        _Command.Parameters.Clear()
        For Each p As OleDbParameter In Parameters
            _Command.Parameters.Add(New MySqlParameter() With {.Value = If(p.Value, DBNull.Value), .Direction = p.Direction})
        Next
        Try
            Return _Command.ExecuteScalar()
        Catch ex As MySqlException
            Throw New OleDbException(ex)
        Finally
            For i As Integer = 0 To Parameters.Count - 1
                If Parameters(i).Direction <> ParameterDirection.Input Then Parameters(i).Value = _Command.Parameters(i).Value
            Next
        End Try
    End Function
End Class

Public NotInheritable Class OleDbDataReader
    Private ReadOnly _Reader As MySqlDataReader

    Friend Sub New(ByVal reader As MySqlDataReader)
        _Reader = reader
    End Sub

    Public Function Read() As Boolean
        Try
            Return _Reader.Read()
        Catch ex As MySqlException
            Throw New OleDbException(ex)
        End Try
    End Function

    Public Sub Close()
        _Reader.Close()
    End Sub

    Public ReadOnly Property IsClosed() As Boolean
        Get
            Return _Reader.IsClosed
        End Get
    End Property

    Public Function IsDBNull(ByVal ordinal As Integer) As Boolean
        Return _Reader.IsDBNull(ordinal)
    End Function

    Public Function GetValue(ByVal ordinal As Integer) As Object
        Return _Reader.GetValue(ordinal)
    End Function

    Public Function GetFieldType(ByVal ordinal As Integer) As Type
        Return _Reader.GetFieldType(ordinal)
    End Function

    Public Function GetString(ByVal ordinal As Integer) As String
        Return _Reader.GetString(ordinal)
    End Function

    Public Function GetInt32(ByVal ordinal As Integer) As Integer
        Return _Reader.GetInt32(ordinal)
    End Function

    Public Function GetDecimal(ByVal ordinal As Integer) As Decimal
        Return _Reader.GetDecimal(ordinal)
    End Function

    Public Function GetDateTime(ByVal ordinal As Integer) As DateTime
        Return _Reader.GetDateTime(ordinal)
    End Function

    Public Function GetBoolean(ByVal ordinal As Integer) As Boolean
        Return _Reader.GetBoolean(ordinal)
    End Function
End Class

''' <summary>
''' Carries the server's error as OleDb does: one OleDbError whose SQLState is the server's SQLSTATE
''' (for example 23000 for a duplicate key on MariaDB).
''' </summary>
Public NotInheritable Class OleDbException
    Inherits DbException
    Private ReadOnly _Errors As OleDbErrorCollection

    Friend Sub New(ByVal ex As MySqlException)
        MyBase.New(ex.Message, ex)
        _Errors = New OleDbErrorCollection(New OleDbError(ex.SqlState))
    End Sub

    Public ReadOnly Property Errors() As OleDbErrorCollection
        Get
            Return _Errors
        End Get
    End Property
End Class

Public NotInheritable Class OleDbErrorCollection
    Private ReadOnly _Items As OleDbError()

    Friend Sub New(ByVal ParamArray items As OleDbError())
        _Items = items
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return _Items.Length
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As OleDbError
        Get
            Return _Items(index)
        End Get
    End Property
End Class

Public NotInheritable Class OleDbError
    Private ReadOnly _SQLState As String

    Friend Sub New(ByVal sqlState As String)
        _SQLState = sqlState
    End Sub

    Public ReadOnly Property SQLState() As String
        Get
            Return _SQLState
        End Get
    End Property
End Class

End Namespace
