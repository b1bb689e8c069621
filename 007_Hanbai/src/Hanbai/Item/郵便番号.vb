' Postal-code item that checks entries in the 123-4567 layout and reports bad ones through the
' shared item methods. CheckLC returns 0 or WRONG_ZIP_CODE, and Response turns that number into a
' message. InitValLC gives a blank template in the same layout, and Open sets the help lines.
Imports System
Imports SyveTec
Imports LansaTix.WorkFrame

Namespace Hanbai.Item
'******************************************************************************
'*  郵便番号項目
'*
'*  作成日：2004/08/12
'******************************************************************************
Public Class 郵便番号
    Inherits InteractiveItem

#Region "ローカルエラー番号定数定義"
    Public Const WRONG_ZIP_CODE As Integer = 10100
#End Region

#Region "コード値のチェック"
    '***************************************************************************************************
    ' * コード値のチェック
    ' ***************************************************************************************************/
    Public Function CheckLC(ByVal 郵便番号 As String) As Integer
        'コード中身チェック
        If (郵便番号.Length = 0) Or (郵便番号.Equals("-")) Then
            ' An empty string or a lone hyphen counts as not entered and passes; the string must
            ' not be Nothing, since its Length is read first.
            Return 0
        ElseIf 郵便番号.Length <> 8 Then
            Return WRONG_ZIP_CODE
        Else
            ' Index 3 must be the hyphen and indexes 0 to 2 and 4 to 7 must be digits. For
            ' example, 123-4567 passes, 1234-567 fails at index 3, and 1234567 already fails the
            ' length test.
            For i As Integer = 0 To 7
                If i <> 3 Then
                    If Not IsNumericChar(郵便番号.Chars(i)) Then
                        Return WRONG_ZIP_CODE
                    End If
                ElseIf 郵便番号.Chars(i) <> "-"c Then
                    Return WRONG_ZIP_CODE
                End If
            Next
        End If
        Return 0
    End Function
#End Region

#Region "スタートアップの初期化"
    '***************************************************************************************************
    ' * 標準の初期値の定義
    ' ***************************************************************************************************/
    Public Function InitValLC() As String
        ' Eight characters with the hyphen at index 3, the same layout CheckLC checks.
        Return "   -    "
    End Function
#End Region

#Region "数字の判定"
    Private Shared Function IsNumericChar(ByVal ch As Char) As Boolean
        ' Only ASCII 0 to 9 count as digits; full-width digits fail.
        Return ("0"c <= ch And ch <= "9"c)
    End Function
#End Region

#Region "エラー応答メソッド"
    '***************************************************************************************************
    ' *	エラー応答メソッドの定義
    ' ***************************************************************************************************/
    Public Overloads Function Response(ByVal FB As FormBase, ByVal Cd_Error As Integer) As Boolean

        Select Case Cd_Error
            Case WRONG_ZIP_CODE
                DisplayMessage(FB, "郵便番号が正しくありません。")
        End Select

        Return True
    End Function
#End Region

#Region "Open/Closeメソッドの定義"
    '***************************************************************************************************
    ' * OPENメソッドの定義
    ' ***************************************************************************************************/
    Public Overloads Function Open(ByVal FB As FormBase) As Boolean

        HelpSentence = New String(4) {"郵便番号を入力してください。", _
            "郵便番号を全桁入力します。", _
            "", _
            "    例 : 123-4567", _
            "    ハイフン(-)は入力不要です。"}
        Return True
    End Function
#End Region

End Class
End Namespace
