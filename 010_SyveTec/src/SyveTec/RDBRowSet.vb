Imports LansaTix.WorkFrame

Namespace SyveTec
''' <summary>
''' 問い合わせSQLの結果を返すためのカーソルを提供するクラスです。
''' </summary>
''' <remarks></remarks>
Public Class RDBRowSet

    ''' <summary>
    ''' 問い合わせ結果が格納されている System.Data.OleDb.OleDbDataReader への参照を保持する変数です。
    ''' </summary>
    ''' <remarks></remarks>
    Private _ResultSet As System.Data.OleDb.OleDbDataReader

    ''' <summary>
    ''' RDBConnection の ExcuteQuery メソッドを使用してインスタンスを生成します。
    ''' </summary>
    ''' <param name="ResultSet">生成元のResultSet</param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal ResultSet As System.Data.OleDb.OleDbDataReader)
        ' This object owns the reader, and Close releases it.
        _ResultSet = ResultSet
    End Sub

    ''' <summary>
    ''' 次のレコードへポインタを移動し、存在した場合にはTrueを返します。・・System.Data.OleDB.OleDbDataReader#Read()
    ''' </summary>
    ''' <returns>次のレコードが存在する場合True</returns>
    ''' <remarks></remarks>
    Public Function FetchNext() As Boolean
        ' A new RowSet sits before its first row, so FetchNext has to be called once before any
        ' Get method reads a column.
        Return _ResultSet.Read()
    End Function

    ''' <summary>
    ''' カーソルを解放する。すでに閉じられている場合は何もしない。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Close()
        If Not (_ResultSet.IsClosed) Then
            _ResultSet.Close()
        End If
    End Sub

    ''' <summary>
    ''' カーソルを指定されたインデックスで指示されたカラムをデータベース上の型型でフェッチし、String型を返します.
    ''' データが無い(ヌル)の場合にはString.Emptyを返します.
    ''' </summary>
    ''' <param name="Column">参照カラム</param>
    ''' <returns>生成したStringオブジェクトの参照、またはString.Empty</returns>
    ''' <remarks></remarks>
    Public Function GetString(ByVal Column As Integer) As String
        ' Column is the zero-based ordinal in the query's select list.
        If _ResultSet.IsDBNull(Column) Then
            Return String.Empty
        Else
            ' The reader's GetString does no conversion, so a non-text column throws
            ' InvalidCastException. Use the typed getters for numbers or dates.
            GetString = _ResultSet.GetString(Column)
        End If
    End Function

    ''' <summary>
    ''' カーソルを指定されたインデックスで指示されたカラムをデータベース上の型型でフェッチし、WrpInteger型を返します.
    ''' カラムがヌル値だった場合、ヌル参照が返されます
    ''' </summary>
    ''' <param name="Column">参照カラム</param>
    ''' <returns>生成したWrpIntegerオブジェクトの参照、またはヌル参照</returns>
    ''' <remarks></remarks>
    Public Function GetInteger(ByVal Column As Integer) As WrpInteger

        If _ResultSet.IsDBNull(Column) Then
            Return Nothing
        End If

        'フェッチしたデータが1なのは有り得ず、TinyIntとすればよいが、Accessの場合にはBooleanで格納してしまう
        'ことからどちらもキャストできなければならなくなる
        Dim obj As Object = _ResultSet.GetValue(Column)
        ' Convert.ToInt32 accepts both numbers and Booleans: True becomes 1 and False 0. A Decimal
        ' 2.5 rounds to 2 by banker's rounding.
        Return New WrpInteger(Convert.ToInt32(obj))

    End Function

    ''' <summary>
    ''' カーソルを指定されたインデックスで指示されたカラムをデータベース上の型型でフェッチし、WrpBoolean型を返します.
    ''' カラムがヌル値だった場合、ヌル参照が返されます
    ''' </summary>
    ''' <param name="Column">参照カラム</param>
    ''' <returns>生成したWrpBooleanオブジェクトの参照、またはヌル参照</returns>
    ''' <remarks></remarks>
    Public Function GetBoolean(ByVal Column As Integer) As WrpBoolean

        If _ResultSet.IsDBNull(Column) Then
            Return Nothing
        End If

        'フェッチしたデータが1なのは有り得ず、TinyIntとすればよいが、Accessの場合にはBooleanで格納してしまう
        'ことからどちらもキャストできなければならなくなる
        Dim obj As Object = _ResultSet.GetValue(Column)
        ' Convert.ToBoolean maps any non-zero number to True and 0 to False, and it also accepts a
        ' stored Boolean, so both column kinds read the same way.
        Return New WrpBoolean(Convert.ToBoolean(obj))


    End Function

    ''' <summary>
    ''' カーソルを指定されたインデックスで指示されたカラムをデータベース上の型型でフェッチし、WrpDate型を返します.
    ''' カラムがヌル値だった場合、ヌル参照が返されます.
    ''' </summary>
    ''' <param name="Column">参照カラム</param>
    ''' <returns>生成したWrpDateオブジェクトの参照、またはヌル参照</returns>
    ''' <remarks></remarks>
    Friend Function GetDate(ByVal Column As Integer) As WrpDate

        ' With Friend scope, only code in this assembly can get a WrpDate. The public overload
        ' below returns formatted text instead.
        If _ResultSet.IsDBNull(Column) Then
            Return Nothing
        End If

        Dim obj As Object = _ResultSet.GetValue(Column)
        ' Convert.ToDateTime also accepts a text column, parsed with the current culture.
        Return New WrpDate(Convert.ToDateTime(obj))

    End Function

    ''' <summary>
    ''' カーソルを指定されたインデックスで指示されたカラムを「書式化」型文字列を指定してフェッチし、String型を返します.
    ''' 書式化については、VB.NET ならびに C# の、「日付と時刻の書式指定文字列」を参照下さい.
    ''' </summary>
    ''' <param name="Column">参照カラム</param>
    ''' <param name="Format">フォーマット</param>
    ''' <returns>生成したStringオブジェクト、またはString.Empty</returns>
    ''' <remarks></remarks>
    Public Function GetDate(ByVal Column As Integer, ByVal Format As String) As String
        If _ResultSet.IsDBNull(Column) Then
            Return String.Empty
        Else
            ' Unlike the other getters, no conversion is tried here. The column's declared type
            ' has to be Date, or a DataException naming the column number is thrown.
            If _ResultSet.GetFieldType(Column).Equals(GetType(Date)) Then
                Dim d As DateTime = _ResultSet.GetDateTime(Column)
                ' Format is a .NET date and time format string applied with the current culture.
                ' In 'yyyy/MM/dd', for example, '/' becomes that culture's date separator.
                Return d.ToString(Format)
            Else
                Throw New System.Data.DataException("日付時刻型でない列に GetDate メソッドが使用されました。(列番号=" + Column.ToString())
            End If
        End If
    End Function

    ''' <summary>
    ''' カーソルを指定されたインデックスで指示されたカラムをシステム依存の十進型でフェッチし、Decimal型を返します.
    ''' カラムがヌル値だった場合、ヌル参照が返されます
    ''' </summary>
    ''' <param name="Column">参照カラム</param>
    ''' <returns>生成したWrpDecimalオブジェクトの参照、またはヌル参照</returns>
    ''' <remarks>DB上の十進型とデフォルトシステムの十進型のマッピングは使用するDBMS依存である点に注意してください</remarks>
    Public Function GetDecimal(ByVal Column As Integer) As WrpDecimal

        If _ResultSet.IsDBNull(Column) Then
            Return Nothing
        End If
        Dim obj As Object = _ResultSet.GetValue(Column)
        ' Convert.ToDecimal accepts whichever numeric type the provider returns, such as Double or
        ' Int32, and hides the DBMS-specific mapping. A Double outside the Decimal range throws
        ' OverflowException.
        Return New WrpDecimal(Convert.ToDecimal(obj))
    End Function

End Class
End Namespace
