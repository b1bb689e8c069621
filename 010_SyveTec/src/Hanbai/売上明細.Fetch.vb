Option Explicit On
Option Strict On
Imports System.Text
Imports SyveTec
Imports LansaTix.WorkFrame
Namespace Hanbai

''' <summary>
''' The rest of 売上明細: moving to the first, next, previous or last slip loads all lines of that
''' slip number, in 行番号 order, as FetchQuick does for one slip. A move that finds no slip
''' returns False and leaves BodySize 0.
''' </summary>
Partial Public Class 売上明細

  Public Overrides Function FetchFirst() As Boolean
    Return FetchSlip("MIN", Nothing)
  End Function

  Public Overrides Function FetchNext() As Boolean
    Return FetchSlip("MIN", "売上伝票番号>" & Me.Data.S_売上伝票番号.IntegerV)
  End Function

  Public Overrides Function FetchLast() As Boolean
    Return FetchSlip("MAX", Nothing)
  End Function

  Public Overrides Function FetchPrev() As Boolean
    Return FetchSlip("MAX", "売上伝票番号<" & Me.Data.S_売上伝票番号.IntegerV)
  End Function

  Private Function FetchSlip(ByVal Aggregate As String, ByVal Where As String) As Boolean
    Dim Sqlstr As String = SelectSQLBase & _
      " WHERE 売上伝票番号=(SELECT " & Aggregate & "(売上伝票番号) FROM 売上明細"
    If Where IsNot Nothing Then
      Sqlstr = Sqlstr & " WHERE " & Where
    End If
    Sqlstr = Sqlstr & ") ORDER BY 行番号"
    Return Me.FetchSingle(Sqlstr) AndAlso Me.Data.BodySize > 0
  End Function

  ''' <summary>
  ''' One UPDATE per line, keyed by slip number and 行番号, separated by semicolons. BodySize 0
  ''' yields an empty string.
  ''' </summary>
  Public Overrides Function GetUpdateSQL() As String
    Dim strBldr As New StringBuilder
    Dim I As Integer
    For I = 0 To Me.Data.BodySize - 1
      If I > 0 Then
        strBldr.Append(";")
      End If
      strBldr.Append("UPDATE 売上明細 SET 商品コード='" & Escape(Me.Data.M_商品コード(I)) & _
        "',売上数量=" & Escape(Me.Data.M_売上数量(I)) & _
        ",売上単価=" & Escape(Me.Data.M_売上単価(I)) & _
        ",売上金額=" & Escape(Me.Data.M_売上金額(I)) & _
        " WHERE 売上伝票番号=" & Escape(Me.Data.S_売上伝票番号) & _
        " AND 行番号=" & Escape(Me.Data.M_行番号(I)))
    Next
    Return strBldr.ToString()
  End Function

End Class
End Namespace
