' Builds the row strings for the 商品コード pick list by reading 商品マスタ in 商品コード order. Each row is the
' code, one space, then 商品名称.
Option Strict On
Option Explicit On

Imports SyveTec
Imports System.Collections
Namespace Hanbai
Public Class 商品コードSlistModel
    Inherits AbstractSlistModel
    Public Shared Function CreateModel(ByVal connection As RDBConnection) As String()
        Dim SelectedList As New ArrayList
        Dim RDBRowSet = connection.ExecuteQuery("SELECT 商品コード,商品名称 from 商品マスタ ORDER BY 商品コード")
        While RDBRowSet.FetchNext
            Dim SCode As String = RDBRowSet.GetString(0)
            SelectedList.Add(SCode + " " + RDBRowSet.GetString(1))
        End While
        RDBRowSet.Close()
        ' An empty table yields a zero-length array, not Nothing.
        Return CType(SelectedList.ToArray(GetType(String)), String())
    End Function
End Class
End Namespace
