' Maps one row of the 従業員マスタ table onto the nested CurrentData holder and reads and writes it with
' SQL built as text. Fetch, FetchQuick and the First/Next/Last/Prev methods each pass a query to
' the base FetchSingle. SetDBData copies a row into Data, moving each old value into its Save_
' field, and then FixPrimaryKey records the loaded code in PrimaryKey. Flush relies on that
' recorded key and on readFromDB to choose between delete-and-insert and a plain insert, and then
' clears Data.
Option Explicit On

Imports System.Data.OleDb
Imports SyveTec
Imports LansaTix.WorkFrame

Namespace Hanbai

	'従業員マスタ
	Public Class 従業員マスタ
		Inherits RDBObject

		'CurrentData Class
		Public Class CurrentData

			'従業員コード
			Friend S_従業員コード As WrpInteger
			Public Sub Set従業員コード(ByVal Val As WrpInteger)
				Me.S_従業員コード = Val
			End Sub
			Public Function Get従業員コード() As WrpInteger
				GET従業員コード = Me.S_従業員コード
			End Function

			'従業員氏名
			Friend S_従業員氏名 As String
			Public Sub Set従業員氏名(ByVal Val As String)
				Me.S_従業員氏名 = Val
			End Sub
			Public Function Get従業員氏名() As String
				GET従業員氏名 = Me.S_従業員氏名
			End Function

			'従業員氏名カナ
			Friend S_従業員氏名カナ As String
			Public Sub Set従業員氏名カナ(ByVal Val As String)
				Me.S_従業員氏名カナ = Val
			End Sub
			Public Function Get従業員氏名カナ() As String
				GET従業員氏名カナ = Me.S_従業員氏名カナ
			End Function

			'保存領域

			'従業員コード
			Friend Save_従業員コード As WrpInteger

			'従業員氏名
			Friend Save_従業員氏名 As String

			'従業員氏名カナ
			Friend Save_従業員氏名カナ As String
		End Class

		'CurrentDataの生成
		Protected Overrides Sub CreateTableData()
			' Every Set/Get, Clear and SQL builder works through Me.Data, so it must exist before
			' any of them is used.
			Me.Data = New CurrentData()
		End Sub
		Public Data As CurrentData


		''' <summary>
		''' PrimaryKey has a single slot. Slot 0 holds the 従業員コード that FixPrimaryKey writes and that
		''' Fetch and Flush read.
		''' </summary>
		Public Sub New(ByVal ConnProvider As DataApp)
			MyBase.New(ConnProvider)
			'プライマリキーの生成
			Me.PrimaryKey = New IndexInfo(1)
		End Sub

		'項目クリア
		Public Overrides Sub Clear()

			'従業員コード
			Me.Data.S_従業員コード = Nothing

			'従業員氏名
			Me.Data.S_従業員氏名 = ""

			'従業員氏名カナ
			Me.Data.S_従業員氏名カナ = ""

			' With readFromDB false, the next Flush takes the plain insert path.
			Me.readFromDB = False

		End Sub

		'クイック検索
		Private Shared ReadOnly SelectSQLBase As String = "SELECT 従業員コード,従業員氏名,従業員氏名カナ FROM 従業員マスタ"
		Public Function FetchQuick(ByVal Pk_従業員コード As WrpInteger) As Boolean

			' The code is written as a bare number from IntegerV, so code 7 ends the query with
			' WHERE 従業員コード=7.
			Dim strSQL As String = SelectSQLBase & " WHERE 従業員コード=" & Pk_従業員コード.IntegerV
			Me.Data.Save_従業員コード = Me.Data.S_従業員コード
			Return MyBase.FetchSingle(strSQL)

		End Function

		'データクラスへのデータセット
		Protected Overrides Sub SetDBData(ByVal Rs As RDBRowSet)

			' When no row comes back, Data keeps its earlier values and only readFromDB is
			' cleared, so a later Flush inserts.
			If Rs.FetchNext = False Then
				Me.readFromDB = False
				Exit Sub
			End If

			'従業員コード
			Me.Data.Save_従業員コード = Me.Data.S_従業員コード
			' Column positions 0 to 2 follow the order of SelectSQLBase and GetColumnList.
			' Changing one list without the other would read values into the wrong fields.
			Me.Data.S_従業員コード = Rs.GetInteger(0)

			'従業員氏名
			Me.Data.Save_従業員氏名 = Me.Data.S_従業員氏名
			Me.Data.S_従業員氏名 = Rs.GetString(1)

			'従業員氏名カナ
			Me.Data.Save_従業員氏名カナ = Me.Data.S_従業員氏名カナ
			Me.Data.S_従業員氏名カナ = Rs.GetString(2)

			' Stores the code just loaded, so Flush can still find the row even if S_従業員コード is
			' edited afterwards.
			FixPrimaryKey()
			Exit Sub
		End Sub


		''' <summary>
		''' A loaded record is saved by deleting its row and inserting the current values, in one
		''' transaction. A new record is only inserted. GetUpdateSQL is not used here. The delete keys
		''' on the 従業員コード held when the record was loaded, so a code changed after loading still
		''' deletes the original row.
		''' </summary>
		Public Overrides Sub Flush()

			'Updateなのか、Insertなのか
			If (Me.readFromDB = True) Then
				'検索済
				Dim cur従業員コード As WrpInteger = Me.Data.S_従業員コード
				Me.connection.BeginTransaction()
				Try
					' GetDeleteSQL reads S_従業員コード, so the loaded key is put there for the delete,
					' and the edited code is put back for the insert.
					Me.Data.S_従業員コード = Me.PrimaryKey.GetItem(0)
					Me.Delete()
					Me.Data.S_従業員コード = cur従業員コード
					Me.Insert()
				Catch
					' Puts the caller's code back before rolling back, because the failure may
					' happen while the loaded key is still in place.
					Me.Data.S_従業員コード = cur従業員コード
					Me.connection.Rollback()
					Throw
				End Try
				Me.connection.Commit()
			Else
				'新規追加
				Me.Insert()
			End If

			' Clear also resets readFromDB, so Data must be fetched again before another
			' delete-and-insert.
			Me.Clear()
			Exit Sub

		End Sub


		'最初のレコードを読み込む.(プライマリキーの順序)
		Public Overrides Function FetchFirst() As Boolean
			Dim strSQL As String = MyBase.GetRelativeFetchSQL(Nothing, "従業員コード")
			Return MyBase.FetchSingle(strSQL)
		End Function

		'次のレコードを読み込む.(プライマリキーの順序)
		Public Overrides Function FetchNext() As Boolean
			' Takes rows greater than the current code in ascending order, giving the next one.
			' With code 5 the condition is 従業員コード>5.
			Dim strSQL As String = MyBase.GetRelativeFetchSQL("従業員コード>" & Me.Data.S_従業員コード.IntegerV, "従業員コード")
			Return MyBase.FetchSingle(strSQL)
		End Function

		'最後のレコードを読み込む.(プライマリキーの順序)
		Public Overrides Function FetchLast() As Boolean
			Dim strSQL As String = MyBase.GetRelativeFetchSQL(Nothing, "従業員コード DESC")
			Return MyBase.FetchSingle(strSQL)
		End Function

		'前のレコードを読み込む.(プライマリキーの順序)
		Public Overrides Function FetchPrev() As Boolean
			' Mirrors FetchNext: rows below the current code, sorted descending, so the nearest
			' lower code comes first.
			Dim strSQL As String = MyBase.GetRelativeFetchSQL("従業員コード<" & Me.Data.S_従業員コード.IntegerV, "従業員コード DESC")
			Return MyBase.FetchSingle(strSQL)
		End Function

		'Delete時のSQL文を取得
		Public Overrides Function GetDeleteSQL() As String

			Dim dataStr As New System.Text.StringBuilder

			dataStr.Append("DELETE FROM 従業員マスタ WHERE 従業員コード=")
			dataStr.Append(Me.Data.S_従業員コード.IntegerV)
			Return dataStr.ToString

		End Function

		'Update時のSQL文を取得
		Public Overrides Function GetUpdateSQL() As String

			Dim dataStr As New System.Text.StringBuilder

			dataStr.Append("UPDATE 従業員マスタ SET 従業員コード=")
			' The SET clause passes the code through Escape, while the WHERE clause uses IntegerV.
			' The row matched is the one with the current code, not the key held in PrimaryKey.
			dataStr.Append(RDBObject.Escape(Me.Data.S_従業員コード))
			dataStr.Append(",従業員氏名='")
			dataStr.Append(RDBObject.Escape(Me.Data.S_従業員氏名))
			dataStr.Append("',従業員氏名カナ='")
			dataStr.Append(RDBObject.Escape(Me.Data.S_従業員氏名カナ))
			dataStr.Append("'")
			dataStr.Append(" WHERE 従業員コード=")
			dataStr.Append(Me.Data.S_従業員コード.IntegerV)
			Return dataStr.ToString

		End Function

		'Insert時のSQL文を取得
		Public Overrides Function GetInsertSQL() As String

			Dim dataStr As New System.Text.StringBuilder

			' The code goes in unquoted and both text columns are wrapped in single quotes. Code 3
			' with name A and kana B gives VALUES(3,'A','B').
			dataStr.Append("INSERT INTO 従業員マスタ (従業員コード,従業員氏名,従業員氏名カナ) VALUES(")

			'従業員コード
			dataStr.Append(RDBObject.Escape(Me.Data.S_従業員コード))

			'従業員氏名
			dataStr.Append(",'")
			dataStr.Append(RDBObject.Escape(Me.Data.S_従業員氏名))

			'従業員氏名カナ
			dataStr.Append("','")
			dataStr.Append(RDBObject.Escape(Me.Data.S_従業員氏名カナ))
			dataStr.Append("')")
			Return dataStr.ToString

		End Function


		Public Overrides Sub FixPrimaryKey()

			'インデックス情報の生成
			Me.PrimaryKey.SetItem(0, Me.Data.S_従業員コード)

		End Sub

		'キーを指定してデータベースの情報を取得する
		Public Overrides Function Fetch(ByVal Key As IndexInfo) As Boolean

			' When Key differs, it becomes the PrimaryKey, and its slot 0 then supplies the code
			' to search for.
			If Me.PrimaryKey.Equals(Key) = False Then
				'キーが変更になる時は変更しておく
				Me.PrimaryKey = Key
			End If
			'検索条件となるプライマリキーを取り出す

			Me.Data.S_従業員コード = Me.PrimaryKey.GetItem(0)
			Me.Data.Save_従業員コード = Me.Data.S_従業員コード

			Dim strSQL As String = SelectSQLBase & " WHERE 従業員コード=" & Me.Data.Save_従業員コード.IntegerV
			Return MyBase.FetchSingle(strSQL)

		End Function

		Protected Overrides Function GetColumnList() As String
			Return "従業員コード,従業員氏名,従業員氏名カナ"
		End Function

		Protected Overrides Function GetTableName() As String
			Return "従業員マスタ"
		End Function

	End Class

End Namespace
