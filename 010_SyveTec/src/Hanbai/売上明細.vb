' Holds every detail line of one sales slip. The slip number is a single value, each line's fields
' sit in parallel arrays indexed from 0, and BodySize counts the lines in use. A fetch by slip
' number loads all matching rows through SetDBData. Flush writes the slip back as a whole by
' deleting every line under the number recorded in PrimaryKey and inserting the current lines. The
' indexed setters grow BodySize, so a line is added by writing the next index.
Option Explicit On 
Option Strict On
Imports System.text
Imports SyveTec
Imports LansaTix.WorkFrame
Namespace Hanbai
'See Tool  in "D:\Installed\LansaTix8Sample"  (TemplateBasicOption 400)
'Table "売上明細" Define
'  主キー (Hashtable)
'    売上伝票番号 (Integer Primary)
'  売上伝票番号          I    
'  行番号                I    
'  商品コード            S    Length: 12
'  売上数量              D    Length: 15 Dec:3
'  売上単価              D    Length: 12 Dec:3
'  売上金額              D    Length: 16 Dec:3

'!!!!Caution!!!! Column "売上伝票番号" contains Escape-Character. 

Partial Public Class 売上明細
  Inherits RDBMultiObject

  Public Data As CurrentData

  Private Shared ReadOnly SelectSQLBase As String = _
"SELECT 売上伝票番号,行番号,商品コード,売上数量,売上単価,売上金額 FROM 売上明細"

  Public Sub New(ByVal ConnProvider As DataApp)
    MyBase.New(ConnProvider)
    Me.PrimaryKey = New IndexInfo(1)
  End Sub

  ''' <summary>
  ''' Reports BodySize, the number of lines in use.
  ''' </summary>
  Public Overrides Function GetSize() As Integer
    Return Me.Data.BodySize
  End Function

  ''' <summary>
  ''' Only the number and the count are reset; array entries beyond BodySize stay in place but
  ''' GetInsertSQL ignores them.
  ''' </summary>
  Public Overrides Sub Clear()
    Me.Data.S_売上伝票番号 = Nothing
    Me.Data.BodySize = 0
    Me.readFromDB = False
  End Sub

  'Use Index for speed-up  →  FetchQuick_Method:Fetch(Index)
  Public Function FetchQuick(ByVal Pk_売上伝票番号 As WrpInteger) As Boolean

    Dim Sqlstr As String
    Sqlstr = SelectSQLBase & _
             " WHERE 売上伝票番号=" & Pk_売上伝票番号.IntegerV & _
             " ORDER BY 行番号"

    Me.Data.Save_売上伝票番号 = Me.Data.S_売上伝票番号
    ' S_ is set from the argument, so the number is known even if the slip has no lines.
    Me.Data.S_売上伝票番号 = Pk_売上伝票番号

    Return Me.FetchSingle(Sqlstr)
  End Function

  Protected Overrides Sub SetDBData(ByVal Rs As RDBRowSet)
    Dim I As Integer = 0


    ' Every row is loaded, one per index; each array holds 100 entries, indexes 0 to 99.
    While Rs.FetchNext()
      ' The header number is taken from the first row only; every row carries the same number
      ' because the query filters on it.
      If I = 0 Then
        Me.Data.Save_売上伝票番号 = Me.Data.S_売上伝票番号
        Me.Data.S_売上伝票番号 = Rs.GetInteger(0)
      End If

      Me.Data.Save_行番号(I) = Me.Data.M_行番号(I)
      Me.Data.M_行番号(I) = Rs.GetInteger(1)

      Me.Data.Save_商品コード(I) = Me.Data.M_商品コード(I)
      Me.Data.M_商品コード(I) = Rs.GetString(2)

      Me.Data.Save_売上数量(I) = Me.Data.M_売上数量(I)
      Me.Data.M_売上数量(I) = Rs.GetDecimal(3)

      Me.Data.Save_売上単価(I) = Me.Data.M_売上単価(I)
      Me.Data.M_売上単価(I) = Rs.GetDecimal(4)

      Me.Data.Save_売上金額(I) = Me.Data.M_売上金額(I)
      Me.Data.M_売上金額(I) = Rs.GetDecimal(5)
      I = I + 1

    End While

    Me.Data.BodySize = I

    Me.FixPrimaryKey()

  End Sub

  Public Overrides Sub Flush()
    If Me.readFromDB = True Then
      ' The lines read are deleted by the slip number they were read with, then the current lines
      ' inserted, in one transaction.
      Dim cur売上伝票番号 As WrpInteger = Me.Data.S_売上伝票番号
      ' Example: three lines read under slip 105 and edited to two lines under 110 are all deleted
      ' under 105, then the two lines are inserted under 110.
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

  Public Overrides Function GetDeleteSQL() As String
    Dim rtnStr As String

    rtnStr = _
      "DELETE FROM 売上明細 WHERE 売上伝票番号=" & Me.Data.S_売上伝票番号.IntegerV
    Return rtnStr

  End Function

  Public Overloads Overrides Function GetInsertSQL() As String
    Dim rtnStr As String
    Dim I As Integer

    Dim strBldr As New StringBuilder
    ' Example: BodySize 2 gives two INSERT statements appended one after the other for indexes 0
    ' and 1; BodySize 0 gives an empty string. Each line takes the slip number from S_売上伝票番号.
    For I = 0 To Me.Data.BodySize - 1
      strBldr.Append("INSERT INTO 売上明細 (売上伝票番号,行番号,商品コード,売上数量,売上単価,売上金額) VALUES(" & _
   Escape(Me.Data.S_売上伝票番号) & "," & _
   Escape(Me.Data.M_行番号(I)) & ",'" & _
   Escape(Me.Data.M_商品コード(I)) & "'," & _
   Escape(Me.Data.M_売上数量(I)) & "," & _
   Escape(Me.Data.M_売上単価(I)) & "," & _
   Escape(Me.Data.M_売上金額(I)) & _
 ")")
    Next

    rtnStr = strBldr.ToString()
    Return rtnStr
  End Function

  Public Overloads Overrides Function GetInsertSQL(ByVal I As Integer) As String
    Dim rtnStr As String

    rtnStr = _
    "INSERT INTO 売上明細 (売上伝票番号,行番号,商品コード,売上数量,売上単価,売上金額) VALUES(" & _
      Escape(Me.Data.S_売上伝票番号) & "," & _
      Escape(Me.Data.M_行番号(I)) & ",'" & _
      Escape(Me.Data.M_商品コード(I)) & "'," & _
      Escape(Me.Data.M_売上数量(I)) & "," & _
      Escape(Me.Data.M_売上単価(I)) & "," & _
      Escape(Me.Data.M_売上金額(I)) & _
    ")"

    Return rtnStr
  End Function

  Public Overrides Sub FixPrimaryKey()
    Me.PrimaryKey.SetItem(0, Me.Data.S_売上伝票番号)
  End Sub

  Public Overrides Function Fetch(ByVal Key As IndexInfo) As Boolean
    If Me.PrimaryKey.Equals(Key) = False Then
      Me.PrimaryKey = Key
    End If

    Me.Data.S_売上伝票番号 = CType(Me.PrimaryKey.GetItem(0), WrpInteger)
    Me.Data.Save_売上伝票番号 = Me.Data.S_売上伝票番号

    '(5)SELECT文発行
    Dim Sqlstr As String
    Sqlstr = SelectSQLBase & _
     " WHERE 売上伝票番号=" & Me.Data.Save_売上伝票番号.IntegerV

    Dim b As Boolean
    b = Me.FetchSingle(Sqlstr)
    Return b
  End Function
  Protected Overrides Sub CreateTableData()
    Me.Data = New CurrentData
  End Sub

  Protected Overrides Function GetColumnList() As String
    Return "売上伝票番号,行番号,商品コード,売上数量,売上単価,売上金額"
  End Function

  Protected Overrides Function GetTableName() As String
    Return "売上明細"
  End Function
  
  ''' <summary>
  ''' Each Save_ field or array receives the replaced value in SetDBData.
  ''' </summary>
  Public Class CurrentData
'    Common_Data
    Friend S_売上伝票番号 As WrpInteger
    Friend M_行番号(99) As WrpInteger
    Friend M_商品コード(99) As String
    Friend M_売上数量(99) As WrpDecimal
    Friend M_売上単価(99) As WrpDecimal
    Friend M_売上金額(99) As WrpDecimal
    Friend Save_売上伝票番号 As WrpInteger
    Friend Save_行番号(99) As WrpInteger
    Friend Save_商品コード(99) As String
    Friend Save_売上数量(99) As WrpDecimal
    Friend Save_売上単価(99) As WrpDecimal
    Friend Save_売上金額(99) As WrpDecimal
    Friend BodySize As Integer = 0
    Friend Save_BodySize As Integer = 0
'    User_Data
    Public Sub Set売上伝票番号(ByVal [Val] As WrpInteger)
      Me.S_売上伝票番号 = [Val]
    End Sub
    Public Function Get売上伝票番号() As WrpInteger
      Return Me.S_売上伝票番号
    End Function
    Public Sub Set行番号(ByVal [Val] As WrpInteger, ByVal I As Integer)
      Me.M_行番号(I) = [Val]
      ' Writing past the end grows the count: with BodySize 2, setting index 4 makes it 5, and
      ' indexes 2 and 3 keep whatever they held.
      If I + 1 > Me.BodySize Then Me.BodySize = I + 1
    End Sub
    Public Function Get行番号(ByVal I As Integer) As WrpInteger
      Return Me.M_行番号(I)
    End Function
    Public Sub Set商品コード(ByVal [Val] As String, ByVal I As Integer)
      Me.M_商品コード(I) = [Val]
      If I + 1 > Me.BodySize Then Me.BodySize = I + 1
    End Sub
    Public Function Get商品コード(ByVal I As Integer) As String
      Return Me.M_商品コード(I)
    End Function
    Public Sub Set売上数量(ByVal [Val] As WrpDecimal, ByVal I As Integer)
      Me.M_売上数量(I) = [Val]
      If I + 1 > Me.BodySize Then Me.BodySize = I + 1
    End Sub
    Public Function Get売上数量(ByVal I As Integer) As WrpDecimal
      Return Me.M_売上数量(I)
    End Function
    Public Sub Set売上単価(ByVal [Val] As WrpDecimal, ByVal I As Integer)
      Me.M_売上単価(I) = [Val]
      If I + 1 > Me.BodySize Then Me.BodySize = I + 1
    End Sub
    Public Function Get売上単価(ByVal I As Integer) As WrpDecimal
      Return Me.M_売上単価(I)
    End Function
    Public Sub Set売上金額(ByVal [Val] As WrpDecimal, ByVal I As Integer)
      Me.M_売上金額(I) = [Val]
      If I + 1 > Me.BodySize Then Me.BodySize = I + 1
    End Sub
    Public Function Get売上金額(ByVal I As Integer) As WrpDecimal
      Return Me.M_売上金額(I)
    End Function
  End Class

End Class
End Namespace
