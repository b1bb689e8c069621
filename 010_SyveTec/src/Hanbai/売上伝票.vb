' Maps one sales slip header of 売上伝票 onto the Data object, keyed by an integer slip number that is
' written into SQL without quotes. SetDBData loads a single row, keeps the replaced values in the
' Save_ fields and records the number in PrimaryKey. Flush deletes by that recorded number and
' inserts the current values, so renumbering a slip that was read moves it. Dates and text are
' quoted in the SQL; numbers are not.
Option Explicit On 
Option Strict On
Imports System.Data.SqlClient
Imports SyveTec
Imports LansaTix.WorkFrame
Namespace Hanbai
'See Tool  in "D:\Installed\LansaTix8Sample"  (TemplateBasicOption 400)
'Table "売上伝票" Define
'  主キー (Hashtable)
'    売上伝票番号 (Integer Primary)
'  売上伝票番号          I    
'  伝票日付              D    
'  取引区分              I    
'  得意先コード          S    Length: 40
'  摘要                  S    Length: 40

'!!!!Caution!!!! Column "売上伝票番号" contains Escape-Character. 

Public Class 売上伝票
  Inherits RDBObject

  Public Data As CurrentData

  ''' <summary>
  ''' Column order fixes the ordinals 0 to 4 that SetDBData reads and must match GetColumnList.
  ''' </summary>
  Private Shared ReadOnly SelectSQLBase As String = _
"SELECT 売上伝票番号,伝票日付,取引区分,得意先コード,摘要 FROM 売上伝票"

  Public Sub New(ByVal ConnProvider As DataApp)
    MyBase.New(ConnProvider)
    Me.PrimaryKey = New IndexInfo(1)
  End Sub

  ''' <summary>
  ''' Number and date wrappers return to Nothing and the text fields to empty; clearing readFromDB
  ''' makes the next Flush a plain Insert.
  ''' </summary>
  Public Overrides Sub Clear()
    Me.Data.S_売上伝票番号 = Nothing
    Me.Data.S_伝票日付 = Nothing
    Me.Data.S_取引区分 = Nothing
    Me.Data.S_得意先コード = ""
    Me.Data.S_摘要 = ""
    Me.readFromDB = False
  End Sub

  'Use Index for speed-up  →  FetchQuick_Method:Fetch(Index)
  Public Function FetchQuick(ByVal Pk_売上伝票番号 As WrpInteger) As Boolean

    Dim Sqlstr As String
    ' The number is taken through IntegerV and written without quotes; only Save_ is updated here,
    ' not S_売上伝票番号.
    Sqlstr = SelectSQLBase & _
      " WHERE 売上伝票番号=" & Pk_売上伝票番号.IntegerV.ToString()

    Me.Data.Save_売上伝票番号 = Me.Data.S_売上伝票番号

    Return Me.FetchSingle(Sqlstr)
  End Function

  Protected Overrides Sub SetDBData(ByVal Rs As RDBRowSet)

    ' Only the first row is read; when there is none, Data keeps its values and readFromDB is
    ' cleared.
    If Rs.FetchNext = False Then
      Me.readFromDB = False
      Return
    End If

    Me.Data.Save_売上伝票番号 = Me.Data.S_売上伝票番号
    Me.Data.S_売上伝票番号 = Rs.GetInteger(0)

    Me.Data.Save_伝票日付 = Me.Data.S_伝票日付
    Me.Data.S_伝票日付 = Rs.GetDate(1)

    Me.Data.Save_取引区分 = Me.Data.S_取引区分
    Me.Data.S_取引区分 = Rs.GetInteger(2)

    Me.Data.Save_得意先コード = Me.Data.S_得意先コード
    Me.Data.S_得意先コード = Rs.GetString(3)

    Me.Data.Save_摘要 = Me.Data.S_摘要
    Me.Data.S_摘要 = Rs.GetString(4)

    ' Records the number just read as the key Flush will delete by.
    Me.FixPrimaryKey()

  End Sub

  Public Overrides Sub Flush()
    ' A read slip is replaced by Delete (by the number it was read with) then Insert, in one
    ' transaction. Flush always ends with Clear.
    If Me.readFromDB = True Then
      ' Example: slip 105 read and renumbered to 110 is deleted as 105, because GetDeleteSQL reads
      ' S_売上伝票番号, and inserted as 110. On failure the number is restored before the rollback and
      ' the exception is rethrown.
      Dim cur売上伝票番号 As WrpInteger = Me.Data.S_売上伝票番号
      Me.connection.BeginTransaction()
      Try
        Me.Data.S_売上伝票番号 = CType(Me.PrimaryKey.GetItem(0), WrpInteger)
        Me.Delete()
        Me.Data.S_売上伝票番号 = cur売上伝票番号
        Me.Insert()
      Catch
        Me.Data.S_売上伝票番号 = cur売上伝票番号
        Me.connection.Rollback()
        Throw
      End Try
      Me.connection.Commit()
    Else
      Me.Insert()
    End If
    Me.Clear()
  End Sub

  Public Overrides Function FetchFirst() As Boolean
    Dim SqlStr As String = _
    GetRelativeFetchSQL(Nothing, "売上伝票番号")

    Return Me.FetchSingle(SqlStr)
  End Function

  Public Overrides Function FetchNext() As Boolean
    Dim SqlStr As String = _
    GetRelativeFetchSQL("売上伝票番号>" & Me.Data.S_売上伝票番号.IntegerV.ToString(), "売上伝票番号")
    Return Me.FetchSingle(SqlStr)
  End Function

  Public Overrides Function FetchLast() As Boolean
    Dim SqlStr As String = _
      GetRelativeFetchSQL(Nothing, "売上伝票番号 DESC")
    Return Me.FetchSingle(SqlStr)
  End Function

  Public Overrides Function FetchPrev() As Boolean
    Dim SqlStr As String = _
      GetRelativeFetchSQL("売上伝票番号<" & Me.Data.S_売上伝票番号.toString(), "売上伝票番号 DESC")
    Return Me.FetchSingle(SqlStr)
  End Function

  Public Overrides Function GetDeleteSQL() As String
    Dim rtnStr As String

    rtnStr = _
      "DELETE FROM 売上伝票 WHERE 売上伝票番号=" & Me.Data.S_売上伝票番号.toString()

    Return rtnStr

  End Function

  Public Overrides Function GetUpdateSQL() As String

    Dim rtnStr As String

    ' SET and WHERE both take the number from S_売上伝票番号, so this statement keeps the slip's number;
    ' the date is quoted like text.
    rtnStr = _
"UPDATE 売上伝票 SET 売上伝票番号=" & Escape(Me.Data.S_売上伝票番号) & _
    ",伝票日付='" & Escape(Me.Data.S_伝票日付) & _
    "',取引区分=" & Escape(Me.Data.S_取引区分) & _
    ",得意先コード='" & Escape(Me.Data.S_得意先コード) & _
    "',摘要='" & Escape(Me.Data.S_摘要) & _
    "' WHERE 売上伝票番号=" & Me.Data.S_売上伝票番号.IntegerV.ToString

    Return rtnStr

  End Function

  Public Overrides Function GetInsertSQL() As String

    Dim rtnStr As String

    ' Values follow the column list; 売上伝票番号 and 取引区分 are unquoted, while the date and both text
    ' columns are quoted.
    rtnStr = _
    "INSERT INTO 売上伝票 (売上伝票番号,伝票日付,取引区分,得意先コード,摘要) VALUES(" & _
      Escape(Me.Data.S_売上伝票番号) & ",'" & _
      Escape(Me.Data.S_伝票日付) & "'," & _
      Escape(Me.Data.S_取引区分) & ",'" & _
      Escape(Me.Data.S_得意先コード) & "','" & _
      Escape(Me.Data.S_摘要) & _
    "')"

    Return rtnStr
  End Function

  Public Overrides Sub FixPrimaryKey()
    Me.PrimaryKey.SetItem(0, Me.Data.S_売上伝票番号)
  End Sub

  Public Overrides Function Fetch(ByVal Key As IndexInfo) As Boolean
    ' A differing Key replaces PrimaryKey; its number is copied into both S_ and Save_ before the
    ' SELECT is built from it.
    If Me.PrimaryKey.Equals(Key) = False Then
      Me.PrimaryKey = Key
    End If

    Me.Data.S_売上伝票番号 = CType(Me.PrimaryKey.GetItem(0), WrpInteger)
    Me.Data.Save_売上伝票番号 = Me.Data.S_売上伝票番号

    '(5)SELECT文発行
    Dim Sqlstr As String
    Sqlstr = SelectSQLBase & _
     " WHERE 売上伝票番号=" & Me.Data.Save_売上伝票番号.IntegerV.ToString()

    Return Me.FetchSingle(Sqlstr)

  End Function
  Protected Overrides Sub CreateTableData()
    Me.Data = New CurrentData
  End Sub

  Protected Overrides Function GetColumnList() As String
    Return "売上伝票番号,伝票日付,取引区分,得意先コード,摘要"
  End Function

  Protected Overrides Function GetTableName() As String
    Return "売上伝票"
  End Function
  
  ''' <summary>
  ''' The Save_ fields receive the replaced values in SetDBData.
  ''' </summary>
  Public Class CurrentData
'    Common_Data
    Friend S_売上伝票番号 As WrpInteger
    Friend S_伝票日付 As SyveTec.WrpDate
    Friend S_取引区分 As WrpInteger
    Friend S_得意先コード As String
    Friend S_摘要 As String
    Friend Save_売上伝票番号 As WrpInteger
    Friend Save_伝票日付 As SyveTec.WrpDate
    Friend Save_取引区分 As WrpInteger
    Friend Save_得意先コード As String
    Friend Save_摘要 As String
'    User_Data
    Public Sub Set売上伝票番号(ByVal [Val] As WrpInteger)
      Me.S_売上伝票番号 = [Val]
    End Sub
    Public Function Get売上伝票番号() As WrpInteger
      Return Me.S_売上伝票番号
    End Function
    Public Sub Set伝票日付(ByVal [Val] As SyveTec.WrpDate)
      Me.S_伝票日付 = [Val]
    End Sub
    Public Function Get伝票日付() As SyveTec.WrpDate
      Return Me.S_伝票日付
    End Function
    Public Sub Set取引区分(ByVal [Val] As WrpInteger)
      Me.S_取引区分 = [Val]
    End Sub
    Public Function Get取引区分() As WrpInteger
      Return Me.S_取引区分
    End Function
    Public Sub Set得意先コード(ByVal [Val] As String)
      Me.S_得意先コード = [Val]
    End Sub
    Public Function Get得意先コード() As String
      Return Me.S_得意先コード
    End Function
    Public Sub Set摘要(ByVal [Val] As String)
      Me.S_摘要 = [Val]
    End Sub
    Public Function Get摘要() As String
      Return Me.S_摘要
    End Function
  End Class

End Class
End Namespace
