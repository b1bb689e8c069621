' Builds pick-list rows from 従業員マスタ in 従業員コード order. Each row is the code at length 4, a space,
' then 従業員氏名 at length 10.
Option Strict On
Option Explicit On

Imports SyveTec
Imports System.Collections
Namespace Hanbai
Public Class 従業員コードSListModel
    Inherits AbstractSlistModel
    Public Shared Function CreateModel(ByVal Connection As RDBConnection) As String()
        Dim SelectedList As New ArrayList
        Dim RDBRowSet = Connection.ExecuteQuery("SELECT 従業員コード,従業員氏名 from 従業員マスタ ORDER BY 従業員コード")
        While RDBRowSet.FetchNext
            Dim SCode As String = AdjustNumberLength(RDBRowSet.GetInteger(0), 4, "#0", " "c)
            ' The name uses a full-width space as its fill character, not the ASCII space used for
            ' the code.
            Dim SName As String = AdjustTextLength(RDBRowSet.GetString(1), 10, "　"c)
            SelectedList.Add(SCode + " " + SName)
        End While
        RDBRowSet.Close()
        Return CType(SelectedList.ToArray(GetType(String)), String())
    End Function
End Class
End Namespace
