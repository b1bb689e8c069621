' Maps one row of 商品マスタ onto the Data object and back, building each SQL statement as text with
' values passed through Escape. The fetch methods build a SELECT and pass it to FetchSingle.
' SetDBData turns a row set into Data: it keeps the replaced values in the Save_ fields and
' records the code in PrimaryKey through FixPrimaryKey. Flush later deletes by that recorded code,
' so a row should be read before its code is edited.
Option Explicit On
Option Strict On
Imports System.Data.SqlClient
Imports SyveTec
Imports LansaTix.WorkFrame
Namespace Hanbai
'See Tool  in "D:\Installed\LansaTix8Sample"  (TemplateBasicOption 400)
'Table "商品マスタ" Define
'  主キー (Hashtable)
'    商品コード (String Primary)
'  商品コード            S    Length: 12
'  商品名称              S    Length: 30
'  単位                  S    Length: 1
'  税率コード            I    
'  数量入力可否区分      I    
'  符号区分              I    
'  単価A                 D    Length: 12 Dec:3
'  単価B                 D    Length: 12 Dec:3
'  単価C                 D    Length: 12 Dec:3

'!!!!Caution!!!! Column "商品コード" contains Escape-Character. 

Public Class 商品マスタ
  Inherits RDBObject

  ''' <summary>
  ''' Current values live in the S_ fields and the values they replaced in the Save_ fields; the
  ''' field stays Nothing until CreateTableData runs.
  ''' </summary>
  Public Data As CurrentData

  ''' <summary>
  ''' The column order here fixes the ordinals SetDBData reads, 0 for 商品コード through 8 for 単価C, and
  ''' must stay in step with GetColumnList.
  ''' </summary>
  Private Shared ReadOnly SelectSQLBase As String = _
"SELECT 商品コード,商品名称,単位,税率コード,数量入力可否区分,符号区分,単価A,単価B,単価C FROM 商品マスタ"

  Public Sub New(ByVal ConnProvider As DataApp)
    MyBase.New(ConnProvider)
    Me.PrimaryKey = New IndexInfo(1)
  End Sub

  ''' <summary>
  ''' Strings go back to empty and the numeric wrappers to Nothing; clearing readFromDB makes the
  ''' next Flush a plain Insert.
  ''' </summary>
  Public Overrides Sub Clear()
    Me.Data.S_商品コード = ""
    Me.Data.S_商品名称 = ""
    Me.Data.S_単位 = ""
    Me.Data.S_税率コード = Nothing
    Me.Data.S_数量入力可否区分 = Nothing
    Me.Data.S_符号区分 = Nothing
    Me.Data.S_単価A = Nothing
    Me.Data.S_単価B = Nothing
    Me.Data.S_単価C = Nothing
    Me.readFromDB = False
  End Sub

  'Use Index for speed-up  →  FetchQuick_Method:Fetch(Index)
  Public Function FetchQuick(ByVal Pk_商品コード As String) As Boolean
    Dim Sqlstr As String
    Sqlstr = SelectSQLBase & " WHERE 商品コード='" & Escape(Pk_商品コード) & "'"

    ' S_商品コード is not set from the argument here; it changes only when a row is loaded.
    Me.Data.Save_商品コード = Me.Data.S_商品コード

    Return Me.FetchSingle(Sqlstr)

  End Function

  Protected Overrides Sub SetDBData(ByVal Rs As RDBRowSet)

    ' Only the first row of the set is read; with no row, Data keeps its previous values and
    ' readFromDB is cleared, so a Flush would insert.
    If Rs.FetchNext = False Then
      Me.readFromDB = False
      Return
    End If

    ' Each Save_ field takes the value about to be replaced, so after a fetch Save_ holds what the
    ' previous row held.
    Me.Data.Save_商品コード = Me.Data.S_商品コード
    Me.Data.S_商品コード = Rs.GetString(0)

    Me.Data.Save_商品名称 = Me.Data.S_商品名称
    Me.Data.S_商品名称 = Rs.GetString(1)

    Me.Data.Save_単位 = Me.Data.S_単位
    Me.Data.S_単位 = Rs.GetString(2)

    Me.Data.Save_税率コード = Me.Data.S_税率コード
    Me.Data.S_税率コード = Rs.GetInteger(3)

    Me.Data.Save_数量入力可否区分 = Me.Data.S_数量入力可否区分
    Me.Data.S_数量入力可否区分 = Rs.GetInteger(4)

    Me.Data.Save_符号区分 = Me.Data.S_符号区分
    Me.Data.S_符号区分 = Rs.GetInteger(5)

    Me.Data.Save_単価A = Me.Data.S_単価A
    Me.Data.S_単価A = Rs.GetDecimal(6)

    Me.Data.Save_単価B = Me.Data.S_単価B
    Me.Data.S_単価B = Rs.GetDecimal(7)

    Me.Data.Save_単価C = Me.Data.S_単価C
    Me.Data.S_単価C = Rs.GetDecimal(8)

    ' Records the code just read as the key Flush deletes by; later edits to S_商品コード leave it
    ' unchanged.
    Me.FixPrimaryKey()

  End Sub

  ''' <summary>
  ''' A row that was read is rewritten as Delete (by the code it was read with) plus Insert, in one
  ''' transaction, rather than UPDATE. Afterwards Data is cleared, so it must be refilled before the
  ''' next Flush.
  ''' </summary>
  Public Overrides Sub Flush()
    ' Example: a row read as 'A001' and edited to 'A002' is deleted under 'A001' taken from
    ' PrimaryKey and inserted as 'A002'. GetDeleteSQL reads S_商品コード, which is why the old code is
    ' swapped in before Delete and restored before Insert; the Catch restores it as well, so Data
    ' is left as the caller set it.
    If Me.readFromDB = True Then
      Dim cur商品コード As String = Me.Data.S_商品コード
      Me.connection.BeginTransaction()
      Try
        Me.Data.S_商品コード = CStr(Me.PrimaryKey.GetItem(0))
        Me.Delete()
        Me.Data.S_商品コード = cur商品コード
        Me.Insert()
      Catch
        Me.Data.S_商品コード = cur商品コード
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
    GetRelativeFetchSQL(Nothing, "商品コード")
  
    Return Me.FetchSingle(SqlStr)
  End Function

  Public Overrides Function FetchNext() As Boolean
    Dim SqlStr As String = _
    GetRelativeFetchSQL("商品コード>'" & Escape(Me.Data.S_商品コード) & "'", "商品コード")
    Return Me.FetchSingle(SqlStr)
  End Function

  Public Overrides Function FetchLast() As Boolean
    Dim SqlStr As String = _
      GetRelativeFetchSQL(Nothing, "商品コード DESC")
    Return Me.FetchSingle(SqlStr)
  End Function

  Public Overrides Function FetchPrev() As Boolean
    Dim SqlStr As String = _
      GetRelativeFetchSQL("商品コード<'" & Escape(Me.Data.S_商品コード) & "'", "商品コード DESC")
    Return Me.FetchSingle(SqlStr)
  End Function

  Public Overrides Function GetDeleteSQL() As String
    Dim rtnStr As String

    rtnStr = _
      "DELETE FROM 商品マスタ WHERE 商品コード='" & Escape(Me.Data.S_商品コード) & "'"

    Return rtnStr

  End Function

  Public Overrides Function GetUpdateSQL() As String

    Dim rtnStr As String

    ' SET and WHERE both take the code from S_商品コード, so this statement keeps the row's code; Flush
    ' uses Delete plus Insert to move a row. Strings are quoted and numeric values are written
    ' bare.
    rtnStr = _
"UPDATE 商品マスタ SET 商品コード='" & Escape(Me.Data.S_商品コード) & _
    "',商品名称='" & Escape(Me.Data.S_商品名称) & _
    "',単位='" & Escape(Me.Data.S_単位) & _
    "',税率コード=" & Escape(Me.Data.S_税率コード) & _
    ",数量入力可否区分=" & Escape(Me.Data.S_数量入力可否区分) & _
    ",符号区分=" & Escape(Me.Data.S_符号区分) & _
    ",単価A=" & Escape(Me.Data.S_単価A) & _
    ",単価B=" & Escape(Me.Data.S_単価B) & _
    ",単価C=" & Escape(Me.Data.S_単価C) & _
    " WHERE 商品コード='" & Escape(Me.Data.S_商品コード) & _
    "'"

    Return rtnStr

  End Function

  Public Overrides Function GetInsertSQL() As String

    Dim rtnStr As String

    ' Values follow the column list's order; the three strings are quoted, and the WrpInteger and
    ' WrpDecimal values go in unquoted.
    rtnStr = _
    "INSERT INTO 商品マスタ (商品コード,商品名称,単位,税率コード,数量入力可否区分,符号区分,単価A,単価B,単価C) VALUES('" & _
      Escape(Me.Data.S_商品コード) & "','" & _
      Escape(Me.Data.S_商品名称) & "','" & _
      Escape(Me.Data.S_単位) & "'," & _
      Escape(Me.Data.S_税率コード) & "," & _
      Escape(Me.Data.S_数量入力可否区分) & "," & _
      Escape(Me.Data.S_符号区分) & "," & _
      Escape(Me.Data.S_単価A) & "," & _
      Escape(Me.Data.S_単価B) & "," & _
      Escape(Me.Data.S_単価C) & _
    ")"

    Return rtnStr
  End Function

  Public Overrides Sub FixPrimaryKey()
    Me.PrimaryKey.SetItem(0, Me.Data.S_商品コード)
  End Sub

  Public Overrides Function Fetch(ByVal Key As IndexInfo) As Boolean
    ' A differing Key replaces PrimaryKey, so the code fetched here becomes the key a later Flush
    ' deletes by.
    If Me.PrimaryKey.Equals(Key) = False Then
      Me.PrimaryKey = Key
    End If

    Me.Data.S_商品コード = CStr(Me.PrimaryKey.GetItem(0))
    Me.Data.Save_商品コード = Me.Data.S_商品コード

    '(5)SELECT文発行
    Dim Sqlstr As String
    Sqlstr = SelectSQLBase & _
     " WHERE 商品コード='" & Escape(Me.Data.Save_商品コード) & "'"

    Return Me.FetchSingle(Sqlstr)

  End Function
  Protected Overrides Sub CreateTableData()
    Me.Data = New CurrentData
  End Sub

  Protected Overrides Function GetColumnList() As String
    Return "商品コード,商品名称,単位,税率コード,数量入力可否区分,符号区分,単価A,単価B,単価C"
  End Function

  Protected Overrides Function GetTableName() As String
    Return "商品マスタ"
  End Function
  
  Public Class CurrentData
'    Common_Data
    Friend S_商品コード As String
    Friend S_商品名称 As String
    Friend S_単位 As String
    Friend S_税率コード As WrpInteger
    Friend S_数量入力可否区分 As WrpInteger
    Friend S_符号区分 As WrpInteger
    Friend S_単価A As WrpDecimal
    Friend S_単価B As WrpDecimal
    Friend S_単価C As WrpDecimal
    Friend Save_商品コード As String
    Friend Save_商品名称 As String
    Friend Save_単位 As String
    Friend Save_税率コード As WrpInteger
    Friend Save_数量入力可否区分 As WrpInteger
    Friend Save_符号区分 As WrpInteger
    Friend Save_単価A As WrpDecimal
    Friend Save_単価B As WrpDecimal
    Friend Save_単価C As WrpDecimal
'    User_Data
    Public Sub Set商品コード(ByVal [Val] As String)
      Me.S_商品コード = [Val]
    End Sub
    Public Function Get商品コード() As String
      Return Me.S_商品コード
    End Function
    Public Sub Set商品名称(ByVal [Val] As String)
      Me.S_商品名称 = [Val]
    End Sub
    Public Function Get商品名称() As String
      Return Me.S_商品名称
    End Function
    Public Sub Set単位(ByVal [Val] As String)
      Me.S_単位 = [Val]
    End Sub
    Public Function Get単位() As String
      Return Me.S_単位
    End Function
    Public Sub Set税率コード(ByVal [Val] As WrpInteger)
      Me.S_税率コード = [Val]
    End Sub
    Public Function Get税率コード() As WrpInteger
      Return Me.S_税率コード
    End Function
    Public Sub Set数量入力可否区分(ByVal [Val] As WrpInteger)
      Me.S_数量入力可否区分 = [Val]
    End Sub
    Public Function Get数量入力可否区分() As WrpInteger
      Return Me.S_数量入力可否区分
    End Function
    Public Sub Set符号区分(ByVal [Val] As WrpInteger)
      Me.S_符号区分 = [Val]
    End Sub
    Public Function Get符号区分() As WrpInteger
      Return Me.S_符号区分
    End Function
    Public Sub Set単価A(ByVal [Val] As WrpDecimal)
      Me.S_単価A = [Val]
    End Sub
    Public Function Get単価A() As WrpDecimal
      Return Me.S_単価A
    End Function
    Public Sub Set単価B(ByVal [Val] As WrpDecimal)
      Me.S_単価B = [Val]
    End Sub
    Public Function Get単価B() As WrpDecimal
      Return Me.S_単価B
    End Function
    Public Sub Set単価C(ByVal [Val] As WrpDecimal)
      Me.S_単価C = [Val]
    End Sub
    Public Function Get単価C() As WrpDecimal
      Return Me.S_単価C
    End Function
  End Class

End Class
End Namespace
