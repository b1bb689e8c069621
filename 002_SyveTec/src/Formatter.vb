Imports System.DateTime

Public Class Formatter
    ' 文字列を右側に半角スペースで埋めた文字列長の定まったテキストに
    Public Shared Function padSpaceRight(ByVal text As String, ByVal grossLength As Integer) As String
        ' Text already at or beyond grossLength comes back unchanged and is never truncated; a
        ' negative grossLength throws.
        Return text.PadRight(grossLength, " "c)
    End Function

    '指定されたフォーマットに従ったDateTimeの文字列を返す
    Public Shared Function formatDate(ByVal dateVal As DateTime, ByVal formatStr As String) As String
        ' The output follows the current thread culture.
        Return dateVal.ToString(formatStr)
    End Function
End Class
