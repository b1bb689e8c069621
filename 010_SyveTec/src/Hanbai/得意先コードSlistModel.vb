' Builds pick-list rows from 得意先マスタ in 得意先コード order. Each row is the code text as stored, a space,
' then 得意先名称.
Option Strict On
Option Explicit On

Imports SyveTec
Imports System.Collections
Namespace Hanbai
Public Class 得意先コードSlistModel
    Inherits AbstractSlistModel
    Public Shared Function CreateModel(ByVal connection As RDBConnection) As String()
        Dim SelectedList As New ArrayList
        Dim RDBRowSet = connection.ExecuteQuery("SELECT 得意先コード,得意先名称 from 得意先マスタ ORDER BY 得意先コード")
        While RDBRowSet.FetchNext
            Dim SCode As String = RDBRowSet.GetString(0)
            ' No length is applied to the code here, while 得意先コードSlist takes the first 8
            ' characters as the code.
            SelectedList.Add(RDBRowSet.GetString(0) + " " + RDBRowSet.GetString(1))
        End While
        RDBRowSet.Close()
        Return CType(SelectedList.ToArray(GetType(String)), String())
    End Function
End Class
End Namespace
