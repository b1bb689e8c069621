' Keeps one open OLE DB connection and an optional current transaction, and builds commands on
' that connection: queries come back wrapped in RDBRowSet, updates return affected-row counts, and
' stored procedures come back as RDBProcedure for parameter setup. The connection opens in the
' constructor, so every later call assumes it is open until Close. BeginTransaction stores a
' transaction that each command created afterwards is attached to, and Commit or Rollback clears
' it so later commands run without one.
Imports System.Data.OleDb
Imports LansaTix.WorkFrame

Namespace SyveTec.Data

    Public Class RDBConnection
        Private SysConnection As OleDbConnection
        Private SysTransaction As OleDbTransaction
        ''' <summary>
        ''' Stays 0 until SetSQLType is called, which matches none of the constants, so
        ''' MustQuotationColumnName returns False until then.
        ''' </summary>
        Private SQLType As Integer
        Public Const SQLType_SQLServer As Integer = 10
        Public Const SQLType_Oracle As Integer = 20
        Public Const SQLType_JET As Integer = 990

        Public Sub New(ConnectionString As String)
            SysConnection = New OleDbConnection(ConnectionString)
            SysConnection.Open()
        End Sub

        Friend Sub SetSQLType(TypeCode As Integer)
            SQLType = TypeCode
        End Sub

        Public Sub Close()
            SysConnection.Close()
        End Sub

        Public Function ExecuteQuery(sql As String) As RDBRowSet
            Dim Command As New OleDbCommand(sql, SysConnection)
            ' OleDb requires a command on a connection with a pending local transaction to carry
            ' that transaction, so the stored one is attached here; when none is pending this
            ' assigns Nothing.
            Command.Transaction = SysTransaction
            Return New RDBRowSet(Command.ExecuteReader)
        End Function

        Public Function ExecuteUpdate(sql As String) As Integer
            Dim Command As New OleDbCommand(sql, SysConnection)
            If SysTransaction IsNot Nothing Then
                Command.Transaction = SysTransaction
            Else
                Command.Transaction = Nothing
            End If
            Return Command.ExecuteNonQuery
        End Function

        Public Function GetProcedure(sql As String) As RDBProcedure
            Dim Command As New OleDbCommand(sql, SysConnection)
            Command.Transaction = SysTransaction
            Return New RDBProcedure(Command)
        End Function

        Public Function GetDatabaseProductName() As String
            Return SysConnection.Provider
        End Function

        Public Function MustQuotationColumnName() As Boolean
            If SQLType = SQLType_Oracle Then
                Return True
            Else
                Return False
            End If
        End Function

        Public Sub BeginTransaction()
            ' Commands created after this call share the transaction until Commit or Rollback
            ' clears it.
            SysTransaction = SysConnection.BeginTransaction()
        End Sub

        Public Sub Rollback()
            If SysTransaction IsNot Nothing Then
                SysTransaction.Rollback()
                SysTransaction = Nothing
            End If
        End Sub

        Public Sub Commit()
            If SysTransaction IsNot Nothing Then
                SysTransaction.Commit()
                SysTransaction = Nothing
            End If
        End Sub

        Public Function GetSQLType() As Integer
            Return SQLType
        End Function

    End Class

End Namespace
