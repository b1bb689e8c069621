' Wraps an OleDbDataReader that FetchNext advances, and reads the current row's columns by
' zero-based index. Each getter turns database nulls into Nothing or an empty string. FetchNext
' must return True before any getter is used. Close releases the reader, and OLE DB allows only
' one open reader per connection.
Imports System.Data.OleDb
Imports LansaTix.WorkFrame

Namespace SyveTec.Data

    Public Class RDBRowSet
        Private _ResultSet As OleDbDataReader

        Friend Sub New(ByVal ResultSet As OleDbDataReader)
            _ResultSet = ResultSet
        End Sub

        Public Function FetchNext() As Boolean
            Return _ResultSet.Read()
        End Function

        Public Sub Close()
            ' Checking IsClosed lets Close be called more than once.
            If Me._ResultSet.IsClosed = False Then
                Me._ResultSet.Close()
            End If
        End Sub

        Public Function GetString(ByVal Column As Integer) As String
            If _ResultSet.IsDBNull(Column) Then Return String.Empty
            If _ResultSet.GetFieldType(Column).Equals(GetType(Integer)) Then
                Return _ResultSet.GetInt32(Column).ToString()
            ElseIf _ResultSet.GetFieldType(Column).Equals(GetType(Decimal)) Then
                Return _ResultSet.GetDecimal(Column).ToString
            ElseIf _ResultSet.GetFieldType(Column).Equals(GetType(Date)) Then
                ' Date columns are rendered to minute precision with the literal characters in
                ' this pattern, so seconds are dropped.
                Return _ResultSet.GetDateTime(Column).ToString("yyyy年MM月dd日 HH時mm分")
            ElseIf _ResultSet.GetFieldType(Column).Equals(GetType(Boolean)) Then
                Return _ResultSet.GetBoolean(Column).ToString
            Else
                Return _ResultSet.GetString(Column)
            End If
        End Function

        Public Function GetInteger(ByVal Column As Integer) As WrpInteger
            If _ResultSet.IsDBNull(Column) Then
                Return Nothing
            End If
            Dim Value As Object = _ResultSet.GetValue(Column)
            ' Convert.ToInt32 also accepts decimal or string columns; a decimal rounds to the
            ' nearest even integer, so 2.5 gives 2 and 3.5 gives 4.
            Return New WrpInteger(Convert.ToInt32(Value))
        End Function
        Public Function GetBoolean(ByVal Column As Integer) As WrpBoolean
            If _ResultSet.IsDBNull(Column) Then
                Return Nothing
            End If
            Dim Value As Object = _ResultSet.GetValue(Column)
            Return New WrpBoolean(Convert.ToBoolean(Value))
        End Function

        Friend Function GetDate(ByVal Column As Integer) As String
            If _ResultSet.IsDBNull(Column) Then Return Nothing
            Dim Value As Object = _ResultSet.GetValue(Column)
            ' Unlike the public overload, a null gives Nothing here, and any column convertible to
            ' a date is accepted, including a date string.
            Return Convert.ToDateTime(Value).ToString("yyyy-MM-dd HH:mm:ss")
        End Function

        Public Function GetDate(ByVal Column As Integer, ByVal Format As String) As String
            If _ResultSet.IsDBNull(Column) Then Return String.Empty
            ' Only columns whose provider type is Date are formatted; any other column raises
            ' DataException, even if it holds date text.
            If _ResultSet.GetFieldType(Column).Equals(GetType(Date)) Then
                Return _ResultSet.GetDateTime(Column).ToString(Format)
            Else
                Throw New DataException("日付時刻型でない列に GetDate メソッドが使用されました。" & _
                                        "(列番号=" & Column.ToString)
            End If
        End Function

        Public Function GetDecimal(ByVal Column As Integer) As WrpDecimal
            If _ResultSet.IsDBNull(Column) Then Return Nothing
            Dim Value As Object = _ResultSet.GetValue(Column)
            Return New WrpDecimal(Convert.ToDecimal(Value))
        End Function

    End Class

End Namespace
