' Builds one row per 売上伝票 joined to 得意先マスタ on 得意先コード, ordered by 売上伝票番号. Each row is the number,
' the date and 得意先名称, separated by single spaces. A 売上伝票 with no matching 得意先 row is left out by
' the join.
Option Strict On
Option Explicit On

Imports SyveTec
Imports System.Collections
Imports LansaTix.WorkFrame
Namespace Hanbai
Public Class 売上伝票番号SlistModel
    Inherits AbstractSlistModel
    Public Shared Function CreateModel(ByVal connection As RDBConnection) As String()
        Dim SelectedList As New ArrayList
        Dim RDBRowSet = connection.ExecuteQuery("SELECT U.売上伝票番号,U.伝票日付,T.得意先名称 from 売上伝票 U, 得意先マスタ T WHERE U.得意先コード=T.得意先コード ORDER BY 売上伝票番号")
        While RDBRowSet.FetchNext
            ' The length argument 8 matches Substring(0, 8) in 売上伝票番号Slist.GetSelectedValue, which
            ' reads the number back.
            Dim SCode As String = AdjustNumberLength(RDBRowSet.GetInteger(0), 8, "#", " "c)
            Dim SDate As String = RDBRowSet.GetDate(1, "yyyy-MM-dd")
            Dim SName As String = RDBRowSet.GetString(2)
            Dim Temp As String = SCode + " " + SDate + " " + SName
            SelectedList.Add(SCode + " " + SDate + " " + SName)
        End While
        RDBRowSet.Close()
        Return CType(SelectedList.ToArray(GetType(String)), String())
    End Function
End Class
End Namespace
