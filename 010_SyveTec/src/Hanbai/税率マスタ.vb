' Maps one row of the 税率マスタ table, holding an integer code, a text name and a decimal rate, onto
' the nested CurrentData holder. Fetch, FetchQuick and the First/Next/Last/Prev methods pass SQL
' to the base FetchSingle. SetDBData copies a row into Data, keeping earlier values in the Save_
' fields, and FixPrimaryKey stores the loaded code. Flush uses that code and readFromDB to replace
' or insert the row, and then clears Data.
Option Explicit On

Imports System.Data.OleDb
Imports SyveTec
Imports LansaTix.WorkFrame

Namespace Hanbai

	'税率マスタ
	Public Class 税率マスタ
		Inherits RDBObject

		'CurrentData Class
		Public Class CurrentData

			'税率コード
			Friend S_税率コード As WrpInteger
			Public Sub Set税率コード(ByVal Val As WrpInteger)
				Me.S_税率コード = Val
			End Sub
			Public Function Get税率コード() As WrpInteger
				GET税率コード = Me.S_税率コード
			End Function

			'税率名称
			Friend S_税率名称 As String
			Public Sub Set税率名称(ByVal Val As String)
				Me.S_税率名称 = Val
			End Sub
			Public Function Get税率名称() As String
				GET税率名称 = Me.S_税率名称
			End Function

			'税率
			Friend S_税率 As WrpDecimal
			Public Sub Set税率(ByVal Val As WrpDecimal)
				Me.S_税率 = Val
			End Sub
			Public Function Get税率() As WrpDecimal
				GET税率 = Me.S_税率
			End Function

			'保存領域

			'税率コード
			Friend Save_税率コード As WrpInteger

			'税率名称
			Friend Save_税率名称 As String

			'税率
			Friend Save_税率 As WrpDecimal
		End Class

		'CurrentDataの生成
		Protected Overrides Sub CreateTableData()
			' Clear, the accessors and every SQL builder dereference Me.Data, so it must exist
			' before they are used.
			Me.Data = New CurrentData()
		End Sub
		Public Data As CurrentData


		''' <summary>
		''' PrimaryKey has one slot, and slot 0 holds the 税率コード shared by FixPrimaryKey, Fetch and
		''' Flush.
		''' </summary>
		Public Sub New(ByVal ConnProvider As DataApp)
			MyBase.New(ConnProvider)
			'プライマリキーの生成
			Me.PrimaryKey = New IndexInfo(1)
		End Sub

		'項目クリア
		Public Overrides Sub Clear()

			'税率コード
			Me.Data.S_税率コード = Nothing

			'税率名称
			Me.Data.S_税率名称 = ""

			'税率
			Me.Data.S_税率 = Nothing

			' The code and the rate become Nothing and the name becomes empty. With readFromDB
			' false, the next Flush inserts.
			Me.readFromDB = False

		End Sub

		'クイック検索
		Private Shared ReadOnly SelectSQLBase As String = "SELECT 税率コード,税率名称,税率 FROM 税率マスタ"
		Public Function FetchQuick(ByVal Pk_税率コード As WrpInteger) As Boolean

			' The code is written as a bare number, so code 2 gives WHERE 税率コード=2.
			Dim strSQL As String = SelectSQLBase & " WHERE 税率コード=" & Pk_税率コード.IntegerV
			Me.Data.Save_税率コード = Me.Data.S_税率コード
			Return MyBase.FetchSingle(strSQL)

		End Function

		'データクラスへのデータセット
		Protected Overrides Sub SetDBData(ByVal Rs As RDBRowSet)

			' With no row, Data is left as it was and only readFromDB is cleared.
			If Rs.FetchNext = False Then
				Me.readFromDB = False
				Exit Sub
			End If

			'税率コード
			Me.Data.Save_税率コード = Me.Data.S_税率コード
			Me.Data.S_税率コード = Rs.GetInteger(0)

			'税率名称
			Me.Data.Save_税率名称 = Me.Data.S_税率名称
			Me.Data.S_税率名称 = Rs.GetString(1)

			'税率
			Me.Data.Save_税率 = Me.Data.S_税率
			' Position 2 is read as a decimal. The positions follow the order of SelectSQLBase and
			' GetColumnList.
			Me.Data.S_税率 = Rs.GetDecimal(2)

			' Stores the loaded code, which Flush uses to delete the original row.
			FixPrimaryKey()
			Exit Sub
		End Sub


		''' <summary>
		''' A loaded record is saved by deleting its row and inserting the current values, in one
		''' transaction. A new record is only inserted. GetUpdateSQL is not used here. The delete keys
		''' on the 税率コード held when the record was loaded.
		''' </summary>
		Public Overrides Sub Flush()

			'Updateなのか、Insertなのか
			If (Me.readFromDB = True) Then
				'検索済
				Dim cur税率コード As WrpInteger = Me.Data.S_税率コード
				Me.connection.BeginTransaction()
				Try
					' GetDeleteSQL reads S_税率コード, so the loaded key is placed there for the
					' delete, and the edited code returns for the insert.
					Me.Data.S_税率コード = Me.PrimaryKey.GetItem(0)
					Me.Delete()
					Me.Data.S_税率コード = cur税率コード
					Me.Insert()
				Catch
					' Puts the caller's code back before the rollback, since the failure can
					' happen while the loaded key is in place.
					Me.Data.S_税率コード = cur税率コード
					Me.connection.Rollback()
					Throw
				End Try
				Me.connection.Commit()
			Else
				'新規追加
				Me.Insert()
			End If

			' Clear resets readFromDB, so a repeat replace needs a new fetch.
			Me.Clear()
			Exit Sub

		End Sub


		'最初のレコードを読み込む.(プライマリキーの順序)
		Public Overrides Function FetchFirst() As Boolean
			Dim strSQL As String = MyBase.GetRelativeFetchSQL(Nothing, "税率コード")
			Return MyBase.FetchSingle(strSQL)
		End Function

		'次のレコードを読み込む.(プライマリキーの順序)
		Public Overrides Function FetchNext() As Boolean
			' Takes codes above the current one in ascending order. With code 4 the condition is
			' 税率コード>4.
			Dim strSQL As String = MyBase.GetRelativeFetchSQL("税率コード>" & Me.Data.S_税率コード.IntegerV, "税率コード")
			Return MyBase.FetchSingle(strSQL)
		End Function

		'最後のレコードを読み込む.(プライマリキーの順序)
		Public Overrides Function FetchLast() As Boolean
			Dim strSQL As String = MyBase.GetRelativeFetchSQL(Nothing, "税率コード DESC")
			Return MyBase.FetchSingle(strSQL)
		End Function

		'前のレコードを読み込む.(プライマリキーの順序)
		Public Overrides Function FetchPrev() As Boolean
			' Takes codes below the current one in descending order, giving the nearest lower
			' code.
			Dim strSQL As String = MyBase.GetRelativeFetchSQL("税率コード<" & Me.Data.S_税率コード.IntegerV, "税率コード DESC")
			Return MyBase.FetchSingle(strSQL)
		End Function

		'Delete時のSQL文を取得
		Public Overrides Function GetDeleteSQL() As String

			Dim dataStr As New System.Text.StringBuilder

			dataStr.Append("DELETE FROM 税率マスタ WHERE 税率コード=")
			' Code 4 gives DELETE FROM 税率マスタ WHERE 税率コード=4.
			dataStr.Append(Me.Data.S_税率コード.IntegerV)
			Return dataStr.ToString

		End Function

		'Update時のSQL文を取得
		Public Overrides Function GetUpdateSQL() As String

			Dim dataStr As New System.Text.StringBuilder

			dataStr.Append("UPDATE 税率マスタ SET 税率コード=")
			dataStr.Append(RDBObject.Escape(Me.Data.S_税率コード))
			dataStr.Append(",税率名称='")
			dataStr.Append(RDBObject.Escape(Me.Data.S_税率名称))
			dataStr.Append("',税率=")
			' The rate is written unquoted after Escape, and only the name is wrapped in quotes.
			dataStr.Append(RDBObject.Escape(Me.Data.S_税率))
			dataStr.Append(" WHERE 税率コード=")
			dataStr.Append(Me.Data.S_税率コード.IntegerV)
			Return dataStr.ToString

		End Function

		'Insert時のSQL文を取得
		Public Overrides Function GetInsertSQL() As String

			Dim dataStr As New System.Text.StringBuilder

			' Only the name column is quoted. Code 1 with name A and a rate value gives
			' VALUES(1,'A',rate).
			dataStr.Append("INSERT INTO 税率マスタ (税率コード,税率名称,税率) VALUES(")

			'税率コード
			dataStr.Append(RDBObject.Escape(Me.Data.S_税率コード))

			'税率名称
			dataStr.Append(",'")
			dataStr.Append(RDBObject.Escape(Me.Data.S_税率名称))

			'税率
			dataStr.Append("',")
			dataStr.Append(RDBObject.Escape(Me.Data.S_税率))
			dataStr.Append(")")
			Return dataStr.ToString

		End Function


		Public Overrides Sub FixPrimaryKey()

			'インデックス情報の生成
			Me.PrimaryKey.SetItem(0, Me.Data.S_税率コード)

		End Sub

		'キーを指定してデータベースの情報を取得する
		Public Overrides Function Fetch(ByVal Key As IndexInfo) As Boolean

			' When Key differs, it becomes PrimaryKey, and its slot 0 provides the code searched
			' for.
			If Me.PrimaryKey.Equals(Key) = False Then
				'キーが変更になる時は変更しておく
				Me.PrimaryKey = Key
			End If
			'検索条件となるプライマリキーを取り出す

			Me.Data.S_税率コード = Me.PrimaryKey.GetItem(0)
			Me.Data.Save_税率コード = Me.Data.S_税率コード

			Dim strSQL As String = SelectSQLBase & " WHERE 税率コード=" & Me.Data.Save_税率コード.IntegerV
			Return MyBase.FetchSingle(strSQL)

		End Function

		Protected Overrides Function GetColumnList() As String
			' Keeps the same column order as SelectSQLBase, on which the positions in SetDBData
			' depend.
			Return "税率コード,税率名称,税率"
		End Function

		Protected Overrides Function GetTableName() As String
			Return "税率マスタ"
		End Function

	End Class

End Namespace
