Option Strict On
Option Explicit On

Namespace Hanbai.Item
Public Class 支払予定日

#Region "支手アクセス機能"
    ''' <summary>
    ''' 支手アクセス機能です。
    ''' </summary>
    ''' <param name="伝票日付">伝票日付です。</param>
    ''' <param name="締日">締日です。</param>
    ''' <param name="支払日">支払日です。月末の場合は99となります。</param>
    ''' <param name="支払月区分">支払日はどの月になるのか、その期間を表す値です。
    ''' 当月なら1, 翌月なら2、翌々月なら3となります。</param>
    ''' <returns>支払予定日を YYYY/MM/DD形式で返します。各引数が不正な場合は null を返します。</returns>
    Friend Function DerivedLC(
            伝票日付 As String,
            締日 As LansaTix.WorkFrame.WrpInteger,
            支払日 As LansaTix.WorkFrame.WrpInteger,
            支払月区分 As LansaTix.WorkFrame.WrpInteger) As String

        ' A missing slip date, closing day, payment day or month division gives Nothing.
        If 伝票日付 Is Nothing OrElse 伝票日付.Length = 0 Then Return Nothing
        If 締日 Is Nothing OrElse 支払日 Is Nothing OrElse 支払月区分 Is Nothing Then Return Nothing

        ' 伝票日付
        Dim m_payDate As Date = LansaTix.WorkFrame.FormSuper.CVDate(伝票日付)

        ' 締日より小さいかどうか確認
        ' 締日より小さいなら、月ずらし区分の値より１ヶ月少なく月をずらす。締日以降なら、月ずらし区分の値だけ月をずらす。
        If 締日.intValue() > m_payDate.Day Then
            ' Example: slip on day 20, closing day 25, 区分 1 stays in the same month. A slip on day
            ' 25 or later moves one month.
            m_payDate = m_payDate.AddMonths(支払月区分.intValue() - 1)
        Else
            m_payDate = m_payDate.AddMonths(支払月区分.intValue())
        End If

        ' 支払日が月末保留コードである場合
        If (支払日.intValue() = 99) Then
            ' 99 means month end, so the date moves to the last day of the shifted month.
            m_payDate = m_payDate.AddDays(System.DateTime.DaysInMonth(m_payDate.Year, m_payDate.Month) - m_payDate.Day)
        Else
            m_payDate = m_payDate.AddDays(Math.Min(支払日.intValue(), System.DateTime.DaysInMonth(m_payDate.Year, m_payDate.Month)) - m_payDate.Day)
        End If

        Return m_payDate.ToString("yyyy/MM/dd")
    End Function
    
#End Region
End Class
End Namespace
