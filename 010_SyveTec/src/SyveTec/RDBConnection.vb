Imports System.Data.OleDb

Namespace SyveTec
''' <summary>
''' ADO.Net を使用して RDBMS にアクセスするためのラッパクラスです。
''' </summary>
''' <remarks></remarks>
Public Class RDBConnection
    ''' <summary>
    ''' System.Data.OleDb.OleDbConnection型への参照を保持します。
    ''' </summary>
    ''' <remarks></remarks>
    Private _Connection As System.Data.OleDb.OleDbConnection

    ''' <summary>
    ''' 現在のトランザクションを保持します。
    ''' </summary>
    ''' <remarks></remarks>
    Private _Transaction As System.Data.OleDb.OleDbTransaction

    ''' <summary>
    ''' RDBMSは使用するRDBMSの種類を取得するための定数です。
    ''' </summary>
    ''' <remarks></remarks>
    Public Const SQLType_SQLServer As String = "SQLServer"
    ''' <summary>
    ''' GetSQLType returns the configured string, which callers can compare with these constants.
    ''' </summary>
    Public Const SQLType_Oracle As String = "Oracle"
    Public Const SQLType_JET As String = "JET"

    ''' <summary>
    ''' データベースへの接続情報を表す文字列です。
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared __ConnectionString As String = Nothing

    ''' <summary>
    ''' 現在使用しているSQLタイプを保持するプライベート変数
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared __SQLType As String

    ''' <summary>
    ''' RDBMSへ接続し、コネクションインスタンスを生成して返します。
    ''' </summary>
    ''' <returns>生成された接続インスタンス</returns>
    ''' <remarks></remarks>
    Public Shared Function GetConnection() As RDBConnection

        Dim objConn As System.Data.OleDb.OleDbConnection

        '接続文字列が未生成の場合のみ生成します。
        If __ConnectionString Is Nothing Then

            ' The connection string is built only on the first call and kept in shared fields,
            ' together with the SQL type, for the life of the process. Later configuration changes
            ' are not seen, and every later call just opens a new connection with the cached
            ' string.
            Dim key_DataSource, key_DBName As String

            Dim key_IntegratedSecurity As String
            Dim ui_IntegratedSecurity As Boolean

            Dim KeyPrefix As String

            Dim Provider As String

            '生成すべき接続文字列を構築します。
            Dim DBProduct As String = GetSetting("DBProduct")
            ' GetSetting returns String.Empty rather than Nothing for a missing key, so in
            ' practice it is the Length check that raises this exception.
            If DBProduct Is Nothing OrElse DBProduct.Length = 0 Then
                Throw New ApplicationException("iniファイルにDBProductキーがありません。")
            End If

            '接続情報が記載されているキーの接頭語を取得します
            KeyPrefix = DBProduct

            ' Every further key is the DBProduct value plus a suffix. For example, DBProduct
            ' 'Oracle' makes the code read 'OracleDBProvider', 'OracleDataSource', 'OracleUserID'
            ' and so on.
            Dim key_UserID, value_UserID As String
            Dim key_Password, value_Password As String

            'OLE DBプロバイダの種類を取得します
            Provider = GetSetting(KeyPrefix + "DBProvider")

            'データソース名を取得します
            key_DataSource = GetSetting(KeyPrefix + "DataSource")

            Dim sb As New System.Text.StringBuilder

            ' Provider and Data Source are always written, even when their keys are missing and
            ' the values empty.
            sb.Append("Provider=" + Provider + ";")
            sb.Append("Data Source=" + key_DataSource + ";")

            'キーの値が文字列であることに注意してください
            key_IntegratedSecurity = GetSetting(KeyPrefix + "IntegratedSecurity")
            ' An empty value means False. Otherwise Boolean.Parse accepts only 'True' or 'False',
            ' in any case and with surrounding spaces, and throws FormatException for anything
            ' else, such as '1' or 'yes'.
            ui_IntegratedSecurity = key_IntegratedSecurity.Length > 0 AndAlso Boolean.Parse(key_IntegratedSecurity)

            ' With integrated security the user ID and password keys are not read at all.
            If ui_IntegratedSecurity Then
                sb.Append("Integrated Security=SSPI;")
            Else
                key_UserID = KeyPrefix + "UserID"
                value_UserID = GetSetting(key_UserID)
                ' A password is appended only when a user ID is present, so an empty user ID
                ' leaves both out.
                If value_UserID.Length > 0 Then
                    sb.Append("User ID=" + value_UserID + ";")

                    key_Password = KeyPrefix + "Password"
                    value_Password = GetSetting(key_Password)
                    If value_Password.Length > 0 Then
                        sb.Append("Password=" + value_Password + ";")
                    End If
                End If
            End If

            key_DBName = GetSetting(KeyPrefix + "DBName")
            ' Initial Catalog is appended only when DBName is non-empty.
            If key_DBName.Length > 0 Then
                sb.Append("Initial Catalog=" + key_DBName + ";")
            End If

            ' Example: provider 'P', data source 'S', integrated security 'True' and DBName 'D'
            ' give 'Provider=P;Data Source=S;Integrated Security=SSPI;Initial Catalog=D;'.
            __ConnectionString = sb.ToString()

            'SQLタイプを取得する
            __SQLType = GetSetting(KeyPrefix + "SQLType")
        End If

        'RDBMS への実際の接続処理
        objConn = New System.Data.OleDb.OleDbConnection(__ConnectionString)
        ' Open throws when the database cannot be reached. DataApp.OpenALcl catches that to show
        ' its message.
        objConn.Open()

        ' Each call returns a new wrapper around its own open OleDbConnection. No connection is
        ' shared between instances.
        Return New RDBConnection(objConn)
    End Function

    ''' <summary>
    ''' プライベートコンストラクタ
    ''' </summary>
    ''' <param name="conn"></param>
    ''' <remarks></remarks>
    Private Sub New(ByVal conn As System.Data.OleDb.OleDbConnection)
        ' Only GetConnection constructs instances, so _Connection always starts out as an opened
        ' connection.
        _Connection = conn
    End Sub

    ''' <summary>
    ''' RDBMSへの接続を切断し、使用したリソースを開放します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Close()
        ' This closes the underlying OleDbConnection directly; _Transaction is not cleared here.
        _Connection.Close()
    End Sub

    ''' <summary>
    ''' 問い合わせSQLを実行し、結果を格納したカーソルを返します。
    ''' </summary>
    ''' <param name="sql">発行するSQL文</param>
    ''' <returns>検索結果を格納したRDBRowSetオブジェクト</returns>
    ''' <remarks></remarks>
    Public Function ExecuteQuery(ByVal sql As String) As RDBRowSet
        Dim OleDbCmd As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand(sql, _Connection)
        ' An OleDbCommand on a connection with a pending transaction must carry that transaction,
        ' so the current one is attached here. Outside a transaction the value is Nothing.
        OleDbCmd.Transaction = _Transaction
        Return New RDBRowSet(OleDbCmd.ExecuteReader)
    End Function

    ''' <summary>
    ''' データベース内容変更(挿入、更新、削除)を行うSQLを実行し、実行された行数を返します。
    ''' </summary>
    ''' <param name="sql">実行するSQL文</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ExecuteUpdate(ByVal sql As String) As Integer
        Dim OleDbCmd As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand(sql, _Connection)
        ' Both branches give the same result as assigning _Transaction directly, as ExecuteQuery
        ' does.
        If _Transaction IsNot Nothing Then
            OleDbCmd.Transaction = _Transaction
        Else
            OleDbCmd.Transaction = Nothing
        End If
        ' Returns the provider's count of affected rows.
        Return OleDbCmd.ExecuteNonQuery()
    End Function

    ''' <summary>
    ''' ストアドプロシージャを操作するための RDBProcedure オブジェクトを返します。
    ''' </summary>
    ''' <param name="sql">ストアドープロシージャ呼出し文字列</param>
    ''' <returns>RDBProcedureオブジェクトインスタンス</returns>
    ''' <remarks></remarks>
    Public Function GetProcedure(ByVal sql As String) As RDBProcedure
        Dim OleDbCmd As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand(sql, _Connection)
        OleDbCmd.Transaction = _Transaction
        ' RDBProcedure switches the command to CommandType.StoredProcedure, and parameters are
        ' added to it afterwards through AddParameter.
        Return New RDBProcedure(OleDbCmd)
    End Function

    ''' <summary>
    ''' データベースベンダの名称を返します。
    ''' </summary>
    ''' <returns>データベース名称</returns>
    ''' <remarks></remarks>
    Public Function GetDatabaseProductName() As String
        ' This is the Provider keyword of the connection string, that is, the OLE DB provider
        ' name, and not a name queried from the server.
        Return _Connection.Provider
    End Function

    ''' <summary>
    ''' 現在保持しているConnectionオブジェクトのトランザクションを開始します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub BeginTransaction()
        ' OleDbConnection does not support parallel transactions, so calling this again before
        ' Commit or Rollback throws. _Transaction is overwritten only when the call succeeds.
        _Transaction = _Connection.BeginTransaction
    End Sub

    ''' <summary>
    ''' 現在のトランザクションをシーク状態をトランザクション開始状態に戻すロールバック処理を行います。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Rollback()
        If _Transaction IsNot Nothing Then
            _Transaction.Rollback()
            ' Clearing the field lets later commands run outside a transaction and turns a second
            ' Rollback or Commit into a no-op.
            _Transaction = Nothing
        End If
    End Sub

    ''' <summary>
    ''' 現在のトランザクションをデータベースに永続化するコミットを行います。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Commit()
        If _Transaction IsNot Nothing Then
            _Transaction.Commit()
            ' Cleared for the same reason as in Rollback.
            _Transaction = Nothing
        End If
    End Sub

    ''' <summary>
    ''' 現在使用しているSQLタイプを返します。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetSQLType() As String
        ' This is Nothing until the first GetConnection call has read the configuration, and empty
        ' if the SQLType key is missing.
        Return __SQLType
    End Function

    ''' <summary>
    ''' 設定ファイル（application.config）から指定キーの値を読み込みます
    ''' </summary>
    ''' <param name="key">キーの指定</param>
    ''' <returns>キーの値、または該当キーが存在しなかった場合は空の文字列</returns>
    ''' <remarks></remarks>
    Private Shared Function GetSetting(ByVal key As String) As String
        Try
            ' AppSettings.Get returns Nothing for a missing key. That case and any failure while
            ' reading the configuration both become String.Empty, so callers only need to test
            ' Length.
            Dim value As Object = System.Configuration.ConfigurationManager.AppSettings.Get(key)
            If value Is Nothing Then
                GetSetting = String.Empty
                Exit Function
            Else
                GetSetting = CType(value, String)
            End If
        Catch ex As Exception
            GetSetting = String.Empty
        End Try
    End Function

End Class

End Namespace
