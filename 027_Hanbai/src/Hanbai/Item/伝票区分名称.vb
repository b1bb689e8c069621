' Maps a 伝票区分 code to its display name. It returns Nothing for a missing value or for any code
' outside the six that 伝票区分.CheckLC accepts.
Imports LansaTix.WorkFrame
Namespace Hanbai.Item
Public Class 伝票区分名称
    ''' <summary>伝票区分のコードを名称に読みかえる</summary>
    ''' <returns>名称</returns>
    Friend Function DerivedLC(ByVal 伝票区分 As WrpInteger) As String
        If 伝票区分 Is Nothing Then Return Nothing
        Select Case 伝票区分.intValue
            Case 11 : Return "売上"
            Case 12 : Return "返品"
            Case 13 : Return "値引"
            Case 21 : Return "現金売上"
            Case 22 : Return "現金返品"
            Case 23 : Return "現金値引"
            Case Else : Return Nothing
        End Select
    End Function

End Class
End Namespace
