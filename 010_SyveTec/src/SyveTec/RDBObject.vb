Imports LansaTix.WorkFrame
Imports System.Text
Imports System.Data.OleDb
Imports System.Globalization

Namespace SyveTec
''' <summary>
''' データに関連する抽象クラスです。RDB 中の１行のデータに関連するクラスは本クラスを継承するクラスを
''' 必要に応じて実装します。
''' </summary>
Public MustInherit Class RDBObject

    ''' <summary>
    ''' データベースにアクセスして取得したデータであればTrueが格納されている。Clear直後またはデータベースアクセス
    ''' 後にデータがない場合にはFalseが設定されている。
    ''' データべース上に実体がない場合、キー値以外はデータをClearした状態のものになる。
    ''' </summary>
    ''' <remarks></remarks>
    Protected readFromDB As Boolean

    ''' <summary>
    ''' 派生クラスが自動生成した場合、DBアクセスに使用するオブジェクトを参照する。
    ''' </summary>
    ''' <remarks></remarks>
    Protected connection As RDBConnection

    ''' <summary>
    ''' 対象オブジェクトの主キー値を格納するフィールド。
    ''' </summary>
    ''' <remarks></remarks>
    Protected PrimaryKey As IndexInfo

    ''' <summary>
    ''' 現在適用されているトランザクションを参照します。トランザクションが開始されていない場合は null です。
    ''' </summary>
    ''' <remarks></remarks>
    Protected Transaction As OleDbTransaction = Nothing

    ''' <summary>
    ''' フィールドをクリアします。クリア後の値は、字の定義に依存します。IndexInfoクラスのインスタンスを保持している
    ''' 場合、Clear メソッド内でCreateKeyInfoを呼び出してください。
    ''' </summary>
    ''' <remarks></remarks>
    Public MustOverride Sub Clear()

    ''' <summary>
    ''' このオブジェクトから継承するクラスに対し、カーソルを受け渡し
    ''' フィールドにデータを読み込ます。
    ''' </summary>
    ''' <param name="rs"></param>
    ''' <remarks></remarks>
    Protected MustOverride Sub SetDBData(ByVal rs As RDBRowSet)

    ''' <summary>
    ''' キー情報を指定して単独のデータをフェッチします。
    ''' </summary>
    ''' <param name="Key">キーオブジェクト</param>
    ''' <returns>失敗した場合、False が返されます。DB から読込んで成功した場合、True が返されます。</returns>
    ''' <remarks></remarks>
    Public MustOverride Function Fetch(ByVal Key As IndexInfo) As Boolean

    ''' <summary>
    ''' KeyInfoを生成し、値をクリアするメソッドです。
    ''' </summary>
    ''' <remarks></remarks>
    Protected MustOverride Sub CreateTableData()

    ''' <summary>
    ''' SQL 文で使用するカラムに関する情報を返すためのメソッドです。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected MustOverride Function GetColumnList() As String

    ''' <summary>
    ''' 処理対象となるテーブル名称を返します。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected MustOverride Function GetTableName() As String

    ''' <summary>
    ''' 現在の引渡し条件で次のデータのフェッチを行います。キー項目などの情報は適切に更新されます。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public MustOverride Function FetchNext() As Boolean

    ''' <summary>
    ''' 現在の引渡し条件で前のデータのフェッチを行います。キー項目などの情報は適切に更新されます。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public MustOverride Function FetchPrev() As Boolean

    ''' <summary>
    ''' 現在の引渡し条件で先頭のデータのフェッチを行います。キー項目などの情報は適切に更新されます。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public MustOverride Function FetchFirst() As Boolean

    ''' <summary>
    ''' 現在の引渡し条件で最後のデータのフェッチを行います。キー項目などの情報は適切に更新されます。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public MustOverride Function FetchLast() As Boolean

    ''' <summary>
    ''' フィールドにセットされた値をデータベースから削除します。キー項目に相当する部分が削除されます。
    ''' </summary>
    ''' <remarks></remarks>
    Public MustOverride Sub Flush()

    ''' <summary>
    ''' フィールドにセットされた値を元に table_name テーブルよりデータを削除する SQL を返します。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public MustOverride Function GetDeleteSQL() As String

    ''' <summary>
    ''' フィールドにセットされた値を元に table_name テーブルを更新する SQL を返します。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public MustOverride Function GetUpdateSQL() As String

    ''' <summary>
    ''' フィールドにセットされた値を元に table_name テーブルにデータを挿入する SQL を返します。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public MustOverride Function GetInsertSQL() As String

    ''' <summary>
    ''' 挿入処理されたデータベース上のキー項目の実態を示します。
    ''' </summary>
    ''' <remarks></remarks>
    Public MustOverride Sub FixPrimaryKey()

    '----------------------------------------------------------------------------------------------------
    'ここからは派生クラスで呼び出されるメソッドの宣言部
    '----------------------------------------------------------------------------------------------------

    ''' <summary>
    ''' データベースの種別を示す列挙型です。
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ProviderType
        NotDefined = 0
        SQLServer = 100
        Oracle = 200
        JET = 9900
        Other = 9999
    End Enum

    ''' <summary>
    ''' 接続しているデータベースの種別を示します。
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared CurrentProviderType As ProviderType = ProviderType.NotDefined

    ''' <summary>
    ''' このクラスは SQLオブジェクトから生成されることを前提とされていません。したがって、publicとして宣言されていますが、
    ''' 継承クラスを宣言する目的でしか使用するべきではありません。
    ''' </summary>
    ''' <param name="ConProvider">接続を提供するDataAppオブジェクト</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal ConProvider As DataApp)
        MyBase.New()
        Dim connection As RDBConnection = ConProvider.GetConnection()
        Me.Transaction = Nothing

        Me.connection = connection
        CreateTableData()
        Clear()           'PrimaryKey　オブジェクトの生成
    End Sub

    ''' <summary>
    ''' データベースから読み込まれたデータであればTrueを返す。
    ''' </summary>
    ''' <returns>データベースから読込まれたならTrue</returns>
    ''' <remarks></remarks>
    Public Function IsReadFromDB() As Boolean
        Return readFromDB
    End Function

    ''' <summary>
    ''' 単独行のフェッチを行う場合の共通部分を実現します。
    ''' </summary>
    ''' <param name="SQL"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function FetchSingle(ByVal SQL As String) As Boolean

        'デフォルトではInsertモードとなっておりデータは設定前の値が入っている
        'KeyInfoのCreate は Clear()メソッド内で行う必要がある。
        'Clear()メソッドはコンストラクタから呼ばれている。

        Dim rs As RDBRowSet = connection.ExecuteQuery(SQL)
        If rs Is Nothing Then
            Return False
        End If
        readFromDB = True

        SetDBData(rs)

        rs.Close()

        Return readFromDB
    End Function

    ''' <summary>
    ''' SQL文の生成時に使用する関連メソッド。文字列のエスケープ処理を担う。
    ''' </summary>
    ''' <param name="str">エスケープ処理を行う対象となる文字列</param>
    ''' <returns>エスケープ途中の文字列</returns>
    ''' <remarks></remarks>
    Protected Shared Function Escape(ByVal str As String) As String
        Dim sb As StringBuilder
        Dim i, c As Integer
        c = str.Length
        sb = New StringBuilder(c * 2)
        For i = 0 To c - 1
            Dim wk_char As Char
            wk_char = str.Chars(i)
            If wk_char = "'"c Then
                sb.Append("'")
            End If
            sb.Append(wk_char)
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' カーソルを指定されたインデックスで指示されたカラムをString型でフェッチして返します.
    ''' データが無い(ヌル)の場合にはString.Emptyを返します.
    ''' </summary>
    ''' <param name="Rs">OleDbDataReader オブジェクト</param>
    ''' <param name="Index">インデックス</param>
    ''' <returns>生成したStringオブジェクト、または String.Empty</returns>
    ''' <remarks></remarks>
    Protected Shared Function GetString(ByVal Rs As OleDbDataReader, ByVal Index As Integer) As String
        If Rs.IsDBNull(Index) Then
            Return String.Empty
        Else
            Return Rs.GetString(Index)
        End If
    End Function

    ''' <summary>
    ''' カーソルを指定されたインデックスで指示されたカラムをDecimal型でフェッチし、WrpDecimal型として返します.
    ''' カラムがヌル値だった場合、ヌル参照が返されます
    ''' </summary>
    ''' <param name="Rs">OleDbDataReader オブジェクト</param>
    ''' <param name="Index">インデックス</param>
    ''' <returns>生成したWrpDecimalオブジェクト、またはヌル参照</returns>
    ''' <remarks></remarks>
    Protected Shared Function GetWrpDecimal(ByVal Rs As OleDbDataReader, ByVal Index As Integer) As WrpDecimal
        If Rs.IsDBNull(Index) Then
            Return Nothing
        End If
        Return New WrpDecimal(Rs.GetDecimal(Index))
    End Function

    ''' <summary>
    ''' カーソルを指定されたインデックスで指示されたカラムをInteger型でフェッチし、WrpInteger型として返します.
    ''' カラムがヌル値だった場合、ヌル参照が返されます
    ''' </summary>
    ''' <param name="Rs">OleDbDataReader オブジェクト</param>
    ''' <param name="Index">インデックス</param>
    ''' <returns>生成したWrpIntegerオブジェクト、またはヌル参照</returns>
    ''' <remarks></remarks>
    Protected Shared Function GetWrpInteger(ByVal Rs As OleDbDataReader, ByVal Index As Integer) As WrpInteger
        If Rs.IsDBNull(Index) Then
            Return Nothing
        End If
        Return New WrpInteger(Rs.GetInt32(Index))
    End Function

    ''' <summary>
    ''' カーソルを指定されたインデックスで指示されたカラムをDate型でフェッチし、Date型を返します.
    ''' カラムがヌル値だった場合、DateTime.MinValue　が返されます.
    ''' </summary>
    ''' <param name="Rs">OleDbDataReader オブジェクト</param>
    ''' <param name="Index">インデックス</param>
    ''' <returns>読込格納結果</returns>
    ''' <remarks></remarks>
    Protected Shared Function GetDate(ByVal Rs As OleDbDataReader, ByVal Index As Integer) As Date
        If Rs.IsDBNull(Index) Then
            Return DateTime.MinValue
        End If
        Return Rs.GetDateTime(Index)
    End Function

    ''' <summary>
    ''' 引き数として渡された WrpInteger なるオブジェクトの値を文字列化して返す。オブジェクトが NULL　ならば
    ''' SQL の明示的な NULL を示す文字列を返す。
    ''' </summary>
    ''' <param name="IntegerVal"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Shared Function Escape(ByVal IntegerVal As WrpInteger) As String
        If IntegerVal Is Nothing Then
            Return "NULL"
        End If
        Return IntegerVal.IntegerV.ToString()
    End Function

    ''' <summary>
    ''' 引き数として渡された WrpDecimal なるオブジェクトの値を文字列化して返す。オブジェクトが NULL　ならば
    ''' SQL の明示的な NULL を示す文字列を返す。
    ''' </summary>
    ''' <param name="DecimalVal"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Shared Function Escape(ByVal DecimalVal As WrpDecimal) As String
        If DecimalVal Is Nothing Then
            Return "NULL"
        End If
        Return DecimalVal.DecimalV.ToString()
    End Function

    ''' <summary>
    ''' 引き数として渡された WrpDate なるオブジェクトの値を文字列化して返す。オブジェクトが NULL　ならば
    ''' SQL の明示的な NULL を示す文字列を返す。
    ''' </summary>
    ''' <param name="DateVal"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Shared Function Escape(ByVal DateVal As WrpDate) As String
        If DateVal Is Nothing Then
            Return "NULL"
        End If
        ' Unquoted like Escape(String): the callers write the quotes around it.
        Return DateVal.DateV.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' カレントデータを削除します。すでに削除されている場合は、データベースエラーが発生します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Delete()
        Dim rowCount As Integer
        Dim sql As String = GetDeleteSQL()

        rowCount = connection.ExecuteUpdate(sql)
        If rowCount = 0 Then
            Throw New System.Data.DataException("RDBMSにより削除処理が行われませんでした。")
        End If
    End Sub

    ''' <summary>
    ''' カレントデータを更新します。既に削除されたデータに対してはデータベースエラーが発生します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Update()
        Dim rowCount As Integer
        Dim sql As String = GetUpdateSQL()

        rowCount = connection.ExecuteUpdate(sql)
        If rowCount = 0 Then
            Throw New System.Data.DataException("RDBMSにより更新処理が行われませんでした。")
        End If
    End Sub

    ''' <summary>
    ''' カレントデータを挿入します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub Insert()
        Dim rowCount As Integer
        Dim sql As String = GetInsertSQL()

        rowCount = connection.ExecuteUpdate(sql)
        If rowCount = 0 Then
            Throw New System.Data.DataException("RDBMSにより挿入処理が行われませんでした。")
        End If
    End Sub

    ''' <summary>
    ''' 現在保持している主キーを返します。
    ''' </summary>
    ''' <returns>主キーインスタンス</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetPrimaryKey() As IndexInfo
        Return PrimaryKey
    End Function

    ''' <summary>
    ''' コネクションオブジェクトを解放します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Close()
        connection.Close()
    End Sub

    ''' <summary>
    ''' 保持しているデータの個数を返します。既定では 1 を返します。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetSize() As Integer
        Return 1
    End Function

    ''' <summary>
    ''' 指定されたトランザクションオブジェクトを現在のトランザクションとして登録します。
    ''' </summary>
    ''' <param name="trans"></param>
    ''' <remarks></remarks>
    Public Sub SetTransaction(ByVal trans As OleDbTransaction)
        Me.Transaction = trans
    End Sub

    ''' <summary>
    ''' コネクションオブジェクトを返します。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetConnection() As RDBConnection
        Return connection
    End Function

    ''' <summary>
    ''' 関係フェッチを行う場合の基本となるメソッドです。指定された条件をもとに、条件に合うもっともキー順に
    ''' 並んだ先頭データを抽出する SQL を生成します。
    ''' </summary>
    ''' <param name="where">抽出条件の記述</param>
    ''' <param name="order">並び順の記述</param>
    ''' <returns>生成されたSQL文</returns>
    ''' <remarks></remarks>
    Public Function GetRelativeFetchSQL(ByVal where As String, ByVal order As String) As String

        'SQLServerで, FetchNextを実装するのは結構面倒くさい

        'order by で順序付けがされている場合は以下のように変更した方が良い
        '    name, recnoをこの2つを組で一意に定まるものとする(PK)
        '    order by name,recno ・・where 句での条件は where name > @name or (name = @name and recno > @recno)
        'SQLServerの場合
        'SELECT TOP 1 * FROM teian WHERE tdocno = :tdocno ORDER BY id ASC;
        'Oracleの場合
        'SELECT * FROM (SELECT * FROM teian WHERE tdocno = :tdocno ORDER BY id ASC) WHERE ROWNUM <= 1;
        '上記2つのSQLは等価である
        Dim dbProduct As String = connection.GetDatabaseProductName()
        Dim sb As New StringBuilder()

        sb.Append("SELECT ")

        If (dbProduct.StartsWith("SQLOLEDB") OrElse dbProduct.StartsWith("Microsoft.Jet.OLEDB")) Then
            'SQLServerの場合

            sb.Append(" TOP 1 ")
            sb.Append(GetColumnList())

            sb.Append(" FROM ")
            sb.Append(GetTableName())

            If where IsNot Nothing AndAlso where.Length > 0 Then
                sb.Append(" WHERE ")
                sb.Append(where)
            End If

            If (order IsNot Nothing) AndAlso (order.Length > 0) Then
                sb.Append(" ORDER BY ")
                sb.Append(order)
            End If
        ElseIf (dbProduct.StartsWith("MSDAORA") OrElse dbProduct.StartsWith("OraOLEDB")) Then
            'Oracleの場合

            'ROWNUMとorderが併用できない場合があるためサブクエリを使用する.

            sb.Append(GetColumnList())

            sb.Append(" FROM (SELECT * FROM ")

            sb.Append(GetTableName())

            If (where IsNot Nothing) AndAlso (where.Length > 0) Then
                sb.Append(" WHERE ")
                sb.Append(where)
            End If

            If (order IsNot Nothing) AndAlso (order.Length > 0) Then
                sb.Append(" ORDER BY ")
                sb.Append(order)
            End If
            sb.Append(") WHERE ROWNUM <= 1")
        Else
            'その他MySQL等

            sb.Append(GetColumnList())

            sb.Append(" FROM ")

            sb.Append(GetTableName())

            If (where IsNot Nothing) AndAlso (where.Length > 0) Then
                sb.Append(" WHERE ")
                sb.Append(where)
            End If

            If (order IsNot Nothing) AndAlso (order.Length > 0) Then
                sb.Append(" ORDER BY ")
                sb.Append(order)
            End If

            sb.Append(" LIMIT 1")
        End If

        Return sb.ToString()
    End Function

End Class
End Namespace
