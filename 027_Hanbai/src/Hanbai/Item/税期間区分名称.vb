' Turns a tax period division value into its label: 1, 2 and 3 give 明細単位, 伝票単位 and 請求単位, while
' Nothing or any other value, such as 4, gives Nothing. It uses no form or database state.
Option Strict On
Option Explicit On

Namespace Hanbai.Item
Public Class 税期間区分名称


#Region "支手アクセス機能"
    ''' <summary>
    ''' 支手アクセス機能です。
    ''' </summary>
    ''' <param name="税期間区分">税期間区分の値です。</param>
    ''' <returns>正常時はデータ値、異常時は null を返します。</returns>
    ''' <remarks>税期間区分の値に応じて、(1→明細単位 2→伝票単位 3→請求単位)の文字列を返します。</remarks>
    Friend Function DerivedLC(
            税期間区分 As LansaTix.WorkFrame.WrpInteger) As String

         If 税期間区分 Is Nothing Then Return Nothing

        Select Case 税期間区分.intValue()
            Case 1
                Return "明細単位"
            Case 2
                Return "伝票単位"
            Case 3
                Return "請求単位"
            Case Else
                Return Nothing
        End Select
    End Function
#End Region

End Class
End Namespace
