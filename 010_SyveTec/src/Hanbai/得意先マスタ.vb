' Maps one row of the sixteen-column 得意先マスタ table onto the nested CurrentData holder, keyed by the
' text code 得意先コード. Queries and DML are built as strings. The key is quoted with its single quotes
' doubled, other text columns go through RDBObject.Escape, and integer columns are written
' unquoted. Fetch, FetchQuick and the First/Next/Last/Prev methods pass SQL to the base
' FetchSingle. SetDBData copies a row into Data, shifting old values into the Save_ fields, and
' FixPrimaryKey stores the loaded code. Flush uses that stored code and readFromDB to replace or
' insert the row, and then clears Data.
Option Explicit On

Imports System.Data.OleDb
Imports SyveTec
Imports LansaTix.WorkFrame

Namespace Hanbai

	'得意先マスタ
	Public Class 得意先マスタ
		Inherits RDBObject

		'CurrentData Class
		Public Class CurrentData

			'得意先コード
			Friend S_得意先コード As String
			Public Sub Set得意先コード(ByVal Val As String)
				Me.S_得意先コード = Val
			End Sub
			Public Function Get得意先コード() As String
				GET得意先コード = Me.S_得意先コード
			End Function

			'得意先名称
			Friend S_得意先名称 As String
			Public Sub Set得意先名称(ByVal Val As String)
				Me.S_得意先名称 = Val
			End Sub
			Public Function Get得意先名称() As String
				GET得意先名称 = Me.S_得意先名称
			End Function

			'得意先名称カナ
			Friend S_得意先名称カナ As String
			Public Sub Set得意先名称カナ(ByVal Val As String)
				Me.S_得意先名称カナ = Val
			End Sub
			Public Function Get得意先名称カナ() As String
				GET得意先名称カナ = Me.S_得意先名称カナ
			End Function

			'郵便番号
			Friend S_郵便番号 As String
			Public Sub Set郵便番号(ByVal Val As String)
				Me.S_郵便番号 = Val
			End Sub
			Public Function Get郵便番号() As String
				GET郵便番号 = Me.S_郵便番号
			End Function

			'住所1
			Friend S_住所1 As String
			Public Sub Set住所1(ByVal Val As String)
				Me.S_住所1 = Val
			End Sub
			Public Function Get住所1() As String
				GET住所1 = Me.S_住所1
			End Function

			'住所2
			Friend S_住所2 As String
			Public Sub Set住所2(ByVal Val As String)
				Me.S_住所2 = Val
			End Sub
			Public Function Get住所2() As String
				GET住所2 = Me.S_住所2
			End Function

			'電話番号
			Friend S_電話番号 As String
			Public Sub Set電話番号(ByVal Val As String)
				Me.S_電話番号 = Val
			End Sub
			Public Function Get電話番号() As String
				GET電話番号 = Me.S_電話番号
			End Function

			'Fax番号
			Friend S_Fax番号 As String
			Public Sub SetFax番号(ByVal Val As String)
				Me.S_Fax番号 = Val
			End Sub
			Public Function GetFax番号() As String
				GETFax番号 = Me.S_Fax番号
			End Function

			'担当者コード
			Friend S_従業員コード As WrpInteger
			''' <summary>
			''' Holds the 担当者コード column. SetDBData reads position 8 into it, and both SQL builders
			''' write it under that column name.
			''' </summary>
			Public Sub Set従業員コード(ByVal Val As WrpInteger)
				Me.S_従業員コード = Val
			End Sub
			Public Function Get従業員コード() As WrpInteger
				GET従業員コード = Me.S_従業員コード
			End Function

			'ランク
			Friend S_ランク As String
			Public Sub Setランク(ByVal Val As String)
				Me.S_ランク = Val
			End Sub
			Public Function Getランク() As String
				GETランク = Me.S_ランク
			End Function

			'税期間区分
			Friend S_税期間区分 As WrpInteger
			Public Sub Set税期間区分(ByVal Val As WrpInteger)
				Me.S_税期間区分 = Val
			End Sub
			Public Function Get税期間区分() As WrpInteger
				GET税期間区分 = Me.S_税期間区分
			End Function

			'税端数桁区分
			Friend S_税端数桁区分 As WrpInteger
			Public Sub Set税端数桁区分(ByVal Val As WrpInteger)
				Me.S_税端数桁区分 = Val
			End Sub
			Public Function Get税端数桁区分() As WrpInteger
				GET税端数桁区分 = Me.S_税端数桁区分
			End Function

			'税端数処理区分
			Friend S_税端数処理区分 As WrpInteger
			Public Sub Set税端数処理区分(ByVal Val As WrpInteger)
				Me.S_税端数処理区分 = Val
			End Sub
			Public Function Get税端数処理区分() As WrpInteger
				GET税端数処理区分 = Me.S_税端数処理区分
			End Function

			'締日
			Friend S_締日 As WrpInteger
			Public Sub Set締日(ByVal Val As WrpInteger)
				Me.S_締日 = Val
			End Sub
			Public Function Get締日() As WrpInteger
				GET締日 = Me.S_締日
			End Function

			'支払月区分
			Friend S_支払月区分 As WrpInteger
			Public Sub Set支払月区分(ByVal Val As WrpInteger)
				Me.S_支払月区分 = Val
			End Sub
			Public Function Get支払月区分() As WrpInteger
				GET支払月区分 = Me.S_支払月区分
			End Function

			'支払日
			Friend S_支払日 As WrpInteger
			Public Sub Set支払日(ByVal Val As WrpInteger)
				Me.S_支払日 = Val
			End Sub
			Public Function Get支払日() As WrpInteger
				GET支払日 = Me.S_支払日
			End Function

			'保存領域

			'得意先コード
			Friend Save_得意先コード As String

			'得意先名称
			Friend Save_得意先名称 As String

			'得意先名称カナ
			Friend Save_得意先名称カナ As String

			'郵便番号
			Friend Save_郵便番号 As String

			'住所1
			Friend Save_住所1 As String

			'住所2
			Friend Save_住所2 As String

			'電話番号
			Friend Save_電話番号 As String

			'Fax番号
			Friend Save_Fax番号 As String

			'担当者コード
			Friend Save_従業員コード As WrpInteger

			'ランク
			Friend Save_ランク As String

			'税期間区分
			Friend Save_税期間区分 As WrpInteger

			'税端数桁区分
			Friend Save_税端数桁区分 As WrpInteger

			'税端数処理区分
			Friend Save_税端数処理区分 As WrpInteger

			'締日
			Friend Save_締日 As WrpInteger

			'支払月区分
			Friend Save_支払月区分 As WrpInteger

			'支払日
			Friend Save_支払日 As WrpInteger
		End Class

		'CurrentDataの生成
		Protected Overrides Sub CreateTableData()
			' Every accessor, Clear and SQL builder goes through Me.Data, so it has to exist
			' before any of them runs.
			Me.Data = New CurrentData()
		End Sub
		Public Data As CurrentData


		''' <summary>
		''' PrimaryKey has a single slot, and slot 0 carries the text 得意先コード used by FixPrimaryKey,
		''' Fetch and Flush.
		''' </summary>
		Public Sub New(ByVal ConnProvider As DataApp)
			MyBase.New(ConnProvider)
			'プライマリキーの生成
			Me.PrimaryKey = New IndexInfo(1)
		End Sub

		'項目クリア
		Public Overrides Sub Clear()

			'得意先コード
			Me.Data.S_得意先コード = ""

			'得意先名称
			Me.Data.S_得意先名称 = ""

			'得意先名称カナ
			Me.Data.S_得意先名称カナ = ""

			'郵便番号
			Me.Data.S_郵便番号 = ""

			'住所1
			Me.Data.S_住所1 = ""

			'住所2
			Me.Data.S_住所2 = ""

			'電話番号
			Me.Data.S_電話番号 = ""

			'Fax番号
			Me.Data.S_Fax番号 = ""

			'担当者コード
			Me.Data.S_従業員コード = Nothing

			'ランク
			Me.Data.S_ランク = ""

			'税期間区分
			Me.Data.S_税期間区分 = Nothing

			'税端数桁区分
			Me.Data.S_税端数桁区分 = Nothing

			'税端数処理区分
			Me.Data.S_税端数処理区分 = Nothing

			'締日
			Me.Data.S_締日 = Nothing

			'支払月区分
			Me.Data.S_支払月区分 = Nothing

			'支払日
			Me.Data.S_支払日 = Nothing

			' Text fields become empty strings and integer fields Nothing. With readFromDB false,
			' the next Flush only inserts.
			Me.readFromDB = False

		End Sub

		'クイック検索
		Private Shared ReadOnly SelectSQLBase As String = "SELECT 得意先コード,得意先名称,得意先名称カナ,郵便番号,住所1,住所2,電話番号,Fax番号,担当者コード,ランク,税期間区分,税端数桁区分,税端数処理区分,締日,支払月区分,支払日 FROM 得意先マスタ"
		Public Function FetchQuick(ByVal Pk_得意先コード As String) As Boolean

			' Single quotes in the code are doubled so the value stays one literal. A code O'K
			' becomes WHERE 得意先コード='O''K'.
			Dim strSQL As String = SelectSQLBase & " WHERE 得意先コード='" & Replace(Pk_得意先コード, "'", "''") & "'"
			' The code held before the fetch is copied into Save_, the same move SetDBData makes
			' for each field.
			Me.Data.Save_得意先コード = Me.Data.S_得意先コード
			Return MyBase.FetchSingle(strSQL)

		End Function

		'データクラスへのデータセット
		Protected Overrides Sub SetDBData(ByVal Rs As RDBRowSet)

			' With no row, Data keeps its earlier contents and only readFromDB is cleared, so a
			' later Flush inserts instead of replacing.
			If Rs.FetchNext = False Then
				Me.readFromDB = False
				Exit Sub
			End If

			'得意先コード
			Me.Data.Save_得意先コード = Me.Data.S_得意先コード
			' Positions 0 to 15 follow the column order shared by SelectSQLBase, GetColumnList and
			' the INSERT column list. Reordering one of them without the others reads or writes
			' values under the wrong columns.
			Me.Data.S_得意先コード = Rs.GetString(0)

			'得意先名称
			Me.Data.Save_得意先名称 = Me.Data.S_得意先名称
			Me.Data.S_得意先名称 = Rs.GetString(1)

			'得意先名称カナ
			Me.Data.Save_得意先名称カナ = Me.Data.S_得意先名称カナ
			Me.Data.S_得意先名称カナ = Rs.GetString(2)

			'郵便番号
			Me.Data.Save_郵便番号 = Me.Data.S_郵便番号
			Me.Data.S_郵便番号 = Rs.GetString(3)

			'住所1
			Me.Data.Save_住所1 = Me.Data.S_住所1
			Me.Data.S_住所1 = Rs.GetString(4)

			'住所2
			Me.Data.Save_住所2 = Me.Data.S_住所2
			Me.Data.S_住所2 = Rs.GetString(5)

			'電話番号
			Me.Data.Save_電話番号 = Me.Data.S_電話番号
			Me.Data.S_電話番号 = Rs.GetString(6)

			'Fax番号
			Me.Data.Save_Fax番号 = Me.Data.S_Fax番号
			Me.Data.S_Fax番号 = Rs.GetString(7)

			'担当者コード
			Me.Data.Save_従業員コード = Me.Data.S_従業員コード
			' Position 8 is the 担当者コード column, and it is stored in S_従業員コード.
			Me.Data.S_従業員コード = Rs.GetInteger(8)

			'ランク
			Me.Data.Save_ランク = Me.Data.S_ランク
			' Position 9, ランク, is the only text column after the integer 担当者コード. Every later
			' position is read as an integer.
			Me.Data.S_ランク = Rs.GetString(9)

			'税期間区分
			Me.Data.Save_税期間区分 = Me.Data.S_税期間区分
			Me.Data.S_税期間区分 = Rs.GetInteger(10)

			'税端数桁区分
			Me.Data.Save_税端数桁区分 = Me.Data.S_税端数桁区分
			Me.Data.S_税端数桁区分 = Rs.GetInteger(11)

			'税端数処理区分
			Me.Data.Save_税端数処理区分 = Me.Data.S_税端数処理区分
			Me.Data.S_税端数処理区分 = Rs.GetInteger(12)

			'締日
			Me.Data.Save_締日 = Me.Data.S_締日
			Me.Data.S_締日 = Rs.GetInteger(13)

			'支払月区分
			Me.Data.Save_支払月区分 = Me.Data.S_支払月区分
			Me.Data.S_支払月区分 = Rs.GetInteger(14)

			'支払日
			Me.Data.Save_支払日 = Me.Data.S_支払日
			Me.Data.S_支払日 = Rs.GetInteger(15)

			' Stores the code just loaded in PrimaryKey slot 0. Flush later deletes by that value,
			' even if the code field has been edited since.
			FixPrimaryKey()
			Exit Sub
		End Sub


		''' <summary>
		''' A loaded record is saved by deleting its row and inserting the current values, in one
		''' transaction. A new record is only inserted. GetUpdateSQL is not used here. The delete keys
		''' on the 得意先コード held when the record was loaded, so a code changed after loading still
		''' deletes the original row.
		''' </summary>
		Public Overrides Sub Flush()

			'Updateなのか、Insertなのか
			If (Me.readFromDB = True) Then
				'検索済
				Dim cur得意先コード As String = Me.Data.S_得意先コード
				Me.connection.BeginTransaction()
				Try
					' GetDeleteSQL reads S_得意先コード, so the loaded key is placed there for the
					' delete and the edited code is restored for the insert.
					Me.Data.S_得意先コード = Me.PrimaryKey.GetItem(0)
					Me.Delete()
					Me.Data.S_得意先コード = cur得意先コード
					Me.Insert()
				Catch
					' Restores the caller's code before rolling back, since the exception may come
					' while the loaded key is still in the field.
					Me.Data.S_得意先コード = cur得意先コード
					Me.connection.Rollback()
					Throw
				End Try
				Me.connection.Commit()
			Else
				'新規追加
				Me.Insert()
			End If

			' Clear resets every field and readFromDB, so another replace needs a fresh fetch
			' first.
			Me.Clear()
			Exit Sub

		End Sub


		'最初のレコードを読み込む.(プライマリキーの順序)
		Public Overrides Function FetchFirst() As Boolean
			' Passing no condition and an ascending sort on the code makes the lowest code come
			' first.
			Dim strSQL As String = MyBase.GetRelativeFetchSQL(Nothing, "得意先コード")
			Return MyBase.FetchSingle(strSQL)
		End Function

		'次のレコードを読み込む.(プライマリキーの順序)
		Public Overrides Function FetchNext() As Boolean
			' Takes codes greater than the current one in ascending order, giving the next record.
			' Quotes are doubled as in FetchQuick, and the quoted literal makes this a text
			' comparison.
			Dim strSQL As String = MyBase.GetRelativeFetchSQL("得意先コード>'" & Replace(Me.Data.S_得意先コード, "'", "''") & "'", "得意先コード")
			Return MyBase.FetchSingle(strSQL)
		End Function

		'最後のレコードを読み込む.(プライマリキーの順序)
		Public Overrides Function FetchLast() As Boolean
			Dim strSQL As String = MyBase.GetRelativeFetchSQL(Nothing, "得意先コード DESC")
			Return MyBase.FetchSingle(strSQL)
		End Function

		'前のレコードを読み込む.(プライマリキーの順序)
		Public Overrides Function FetchPrev() As Boolean
			' Mirrors FetchNext: codes below the current one, sorted descending, so the nearest
			' lower code is returned.
			Dim strSQL As String = MyBase.GetRelativeFetchSQL("得意先コード<'" & Replace(Me.Data.S_得意先コード, "'", "''") & "'", "得意先コード DESC")
			Return MyBase.FetchSingle(strSQL)
		End Function

		'Delete時のSQL文を取得
		Public Overrides Function GetDeleteSQL() As String

			Dim dataStr As New System.Text.StringBuilder

			dataStr.Append("DELETE FROM 得意先マスタ WHERE 得意先コード='")
			' The key is quoted with Replace, as in the fetch methods. A code A'1 produces WHERE
			' 得意先コード='A''1'.
			dataStr.Append(Replace(Me.Data.S_得意先コード, "'", "''"))
			dataStr.Append("'")
			Return dataStr.ToString

		End Function

		'Update時のSQL文を取得
		Public Overrides Function GetUpdateSQL() As String

			Dim dataStr As New System.Text.StringBuilder

			dataStr.Append("UPDATE 得意先マスタ SET 得意先コード='")
			' SET values go through Escape, while the WHERE key is quoted with Replace. The WHERE
			' clause matches the current code, not the one kept in PrimaryKey.
			dataStr.Append(RDBObject.Escape(Me.Data.S_得意先コード))
			dataStr.Append("',得意先名称='")
			dataStr.Append(RDBObject.Escape(Me.Data.S_得意先名称))
			dataStr.Append("',得意先名称カナ='")
			dataStr.Append(RDBObject.Escape(Me.Data.S_得意先名称カナ))
			dataStr.Append("',郵便番号='")
			dataStr.Append(RDBObject.Escape(Me.Data.S_郵便番号))
			dataStr.Append("',住所1='")
			dataStr.Append(RDBObject.Escape(Me.Data.S_住所1))
			dataStr.Append("',住所2='")
			dataStr.Append(RDBObject.Escape(Me.Data.S_住所2))
			dataStr.Append("',電話番号='")
			dataStr.Append(RDBObject.Escape(Me.Data.S_電話番号))
			dataStr.Append("',Fax番号='")
			dataStr.Append(RDBObject.Escape(Me.Data.S_Fax番号))
			' 担当者コード and the six integer columns after ランク are written without quotes. Each
			' separator opens or closes quotes to fit the type of the next column.
			dataStr.Append("',担当者コード=")
			dataStr.Append(RDBObject.Escape(Me.Data.S_従業員コード))
			dataStr.Append(",ランク='")
			dataStr.Append(RDBObject.Escape(Me.Data.S_ランク))
			dataStr.Append("',税期間区分=")
			dataStr.Append(RDBObject.Escape(Me.Data.S_税期間区分))
			dataStr.Append(",税端数桁区分=")
			dataStr.Append(RDBObject.Escape(Me.Data.S_税端数桁区分))
			dataStr.Append(",税端数処理区分=")
			dataStr.Append(RDBObject.Escape(Me.Data.S_税端数処理区分))
			dataStr.Append(",締日=")
			dataStr.Append(RDBObject.Escape(Me.Data.S_締日))
			dataStr.Append(",支払月区分=")
			dataStr.Append(RDBObject.Escape(Me.Data.S_支払月区分))
			dataStr.Append(",支払日=")
			dataStr.Append(RDBObject.Escape(Me.Data.S_支払日))
			dataStr.Append(" WHERE 得意先コード='")
			dataStr.Append(Replace(Me.Data.S_得意先コード, "'", "''"))
			dataStr.Append("'")
			Return dataStr.ToString

		End Function

		'Insert時のSQL文を取得
		Public Overrides Function GetInsertSQL() As String

			Dim dataStr As New System.Text.StringBuilder

			' The VALUES list opens with a quote because the first column is text. The separator
			' before 担当者コード closes a quote, and the one before ランク opens one.
			dataStr.Append("INSERT INTO 得意先マスタ (得意先コード,得意先名称,得意先名称カナ,郵便番号,住所1,住所2,電話番号,Fax番号,担当者コード,ランク,税期間区分,税端数桁区分,税端数処理区分,締日,支払月区分,支払日) VALUES('")

			'得意先コード
			dataStr.Append(RDBObject.Escape(Me.Data.S_得意先コード))

			'得意先名称
			dataStr.Append("','")
			dataStr.Append(RDBObject.Escape(Me.Data.S_得意先名称))

			'得意先名称カナ
			dataStr.Append("','")
			dataStr.Append(RDBObject.Escape(Me.Data.S_得意先名称カナ))

			'郵便番号
			dataStr.Append("','")
			dataStr.Append(RDBObject.Escape(Me.Data.S_郵便番号))

			'住所1
			dataStr.Append("','")
			dataStr.Append(RDBObject.Escape(Me.Data.S_住所1))

			'住所2
			dataStr.Append("','")
			dataStr.Append(RDBObject.Escape(Me.Data.S_住所2))

			'電話番号
			dataStr.Append("','")
			dataStr.Append(RDBObject.Escape(Me.Data.S_電話番号))

			'Fax番号
			dataStr.Append("','")
			dataStr.Append(RDBObject.Escape(Me.Data.S_Fax番号))

			'担当者コード
			dataStr.Append("',")
			dataStr.Append(RDBObject.Escape(Me.Data.S_従業員コード))

			'ランク
			dataStr.Append(",'")
			dataStr.Append(RDBObject.Escape(Me.Data.S_ランク))

			'税期間区分
			dataStr.Append("',")
			dataStr.Append(RDBObject.Escape(Me.Data.S_税期間区分))

			'税端数桁区分
			dataStr.Append(",")
			dataStr.Append(RDBObject.Escape(Me.Data.S_税端数桁区分))

			'税端数処理区分
			dataStr.Append(",")
			dataStr.Append(RDBObject.Escape(Me.Data.S_税端数処理区分))

			'締日
			dataStr.Append(",")
			dataStr.Append(RDBObject.Escape(Me.Data.S_締日))

			'支払月区分
			dataStr.Append(",")
			dataStr.Append(RDBObject.Escape(Me.Data.S_支払月区分))

			'支払日
			dataStr.Append(",")
			dataStr.Append(RDBObject.Escape(Me.Data.S_支払日))
			' Only a parenthesis closes the list, since the last column, 支払日, is an integer.
			dataStr.Append(")")
			Return dataStr.ToString

		End Function


		Public Overrides Sub FixPrimaryKey()

			'インデックス情報の生成
			Me.PrimaryKey.SetItem(0, Me.Data.S_得意先コード)

		End Sub

		'キーを指定してデータベースの情報を取得する
		Public Overrides Function Fetch(ByVal Key As IndexInfo) As Boolean

			' When Key differs it becomes PrimaryKey, and its slot 0 supplies the text code to
			' search for.
			If Me.PrimaryKey.Equals(Key) = False Then
				'キーが変更になる時は変更しておく
				Me.PrimaryKey = Key
			End If
			'検索条件となるプライマリキーを取り出す

			Me.Data.S_得意先コード = Me.PrimaryKey.GetItem(0)
			Me.Data.Save_得意先コード = Me.Data.S_得意先コード

			' The SQL is built from Save_, which was just set to the requested code, with single
			' quotes doubled.
			Dim strSQL As String = SelectSQLBase & " WHERE 得意先コード='" & Replace(Me.Data.Save_得意先コード, "'", "''") & "'"
			Return MyBase.FetchSingle(strSQL)

		End Function

		Protected Overrides Function GetColumnList() As String
			' This has the same columns in the same order as SelectSQLBase, which SetDBData's
			' positions depend on.
			Return "得意先コード,得意先名称,得意先名称カナ,郵便番号,住所1,住所2,電話番号,Fax番号,担当者コード,ランク,税期間区分,税端数桁区分,税端数処理区分,締日,支払月区分,支払日"
		End Function

		Protected Overrides Function GetTableName() As String
			Return "得意先マスタ"
		End Function

	End Class

End Namespace
