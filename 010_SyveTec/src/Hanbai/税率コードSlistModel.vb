' Builds pick-list rows from 税率マスタ in 税率コード order. Each row is the code at length 2 with format
' "#0", a space, then 税率名称.
Option Strict On
Option Explicit On
Imports SyveTec
Imports System.Collections
Namespace Hanbai

Public Class 税率コードSlistModel
    Inherits AbstractSlistModel
    Public Shared Function CreateModel(ByVal connection As RDBConnection) As String()
        Dim SelectedList As New ArrayList
        Dim RDBRowSet = connection.ExecuteQuery("SELECT 税率コード,税率名称 from 税率マスタ ORDER BY 税率コード")
        While RDBRowSet.FetchNext
            ' Length 2 here and Substring(0, 2) in 税率コードSlist must change together, since that is
            ' where the code is read back.
            Dim SCode As String = AdjustNumberLength(RDBRowSet.GetInteger(0), 2, "#0", " "c)
            SelectedList.Add(SCode + " " + RDBRowSet.GetString(1))
        End While
        RDBRowSet.Close()
        Return CType(SelectedList.ToArray(GetType(String)), String())
    End Function
End Class
End Namespace
