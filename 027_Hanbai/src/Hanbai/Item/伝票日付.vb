' Holds the rules for the 伝票日付 item, which is kept as a yyyy-MM-dd string. InitValLC seeds today's
' date, CheckLC defers to fB.IsDateString, SList offers a calendar, and Response reports the
' format error. BeginPrg should run before Skip because it computes the caret offset that Skip
' uses.
Imports LansaTix.WorkFrame
Namespace Hanbai.Item
Public Class 伝票日付
    Private Const WRONG_DATE_FORMAT As Integer = 10
    Private DayPosition As Integer

    Public Function InitValLC() As String
        Return FormSuper.FormatDate(DateTime.Now, "yyyy-MM-dd")
    End Function

    Friend Function CheckLC(ByVal 伝票日付 As String, ByVal fB As FormBase) As Integer
        If fB.IsDateString(伝票日付) Then Return 0
        ' Any string that IsDateString rejects yields 10, which Response maps to its status
        ' message.
        Return WRONG_DATE_FORMAT
    End Function

    Public Function BeginPrg() As Boolean
        Dim fmt As String = "yyyy-MM-dd"
        ' IndexOf finds "dd" at offset 8 in yyyy-MM-dd, the start of the day digits. Until this
        ' runs, DayPosition stays 0.
        DayPosition = fmt.IndexOf("dd")
        Return True
    End Function

    Public Function Skip(ByVal Ct_伝票日付 As System.Windows.Controls.Control) As Boolean
        ' Only a TextBox gets its caret moved, to offset 8, so the day can be typed straight away.
        ' False is returned in every case.
        If TypeOf Ct_伝票日付 Is System.Windows.Controls.TextBox AndAlso DayPosition >= 0 Then
            Dim Tb As System.Windows.Controls.TextBox = CType(Ct_伝票日付, System.Windows.Controls.TextBox)
            Tb.SelectionStart = DayPosition
        End If
        Return False
    End Function

    '----------------------------------------------------------------------------
    ' ユーザー設定エリア
    ' カレンダーを表示して日付を選択します｡ 
    '----------------------------------------------------------------------------
    Public Function SList(ByVal 伝票日付 As String, ByVal Ct_伝票日付 As System.Windows.Controls.Control, ByVal fB As FormBase) As String
        Dim Cal As New SyveTec.SList.SListCalendar
        Cal.SetDropdownMode(Ct_伝票日付)
        Dim Dt As Date
        Try
            ' Date.Parse follows the current culture. An empty or unparsable value falls back to
            ' now, so the calendar always opens on a valid date.
            Dt = Date.Parse(伝票日付)
        Catch ex As Exception
            Dt = Date.Now
        End Try
        Cal.SelectedDate = Dt
        ' Cancelling, or closing with no date selected, returns Nothing. A chosen date is returned
        ' in yyyy-MM-dd form.
        If True = Cal.ShowDialog(fB) Then
            If Cal.SelectedDate.HasValue Then
                Dt = Cal.SelectedDate.Value
                Return FormSuper.FormatDate(Dt, "yyyy-MM-dd")
            End If
        End If
        Return Nothing
    End Function

    Public Function Help(ByVal fB As FormBase) As Boolean
        SyveTec.HelpDialog.SetTitle("項目ヘルプ: 伝票日付")
        SyveTec.HelpDialog.Clear()
        SyveTec.HelpDialog.AddHeaderParagraph("伝票日付")
        SyveTec.HelpDialog.AddParagraph("入力中伝票の発生日付を入力します。")
        SyveTec.HelpDialog.AddParagraph("初期値としてシステム日付が表示されます。")
        SyveTec.HelpDialog.AddParagraph("西暦 4 桁 - 月 2 桁 - 日 2 桁 のフォーマットで入力して下さい。")
        SyveTec.HelpDialog.AddParagraph("（ 例：2002-04-05 ）")
        SyveTec.HelpDialog.ShowHelp(fB)
        Return True
    End Function

    Public Function Prompt(ByVal fB As FormBase) As String
        Return "伝票日付を入力してください。"
    End Function

    Friend Function Response(ByVal Cd_Error As Integer, ByVal fB As FormBase) As Boolean
        Select Case Cd_Error
            Case WRONG_DATE_FORMAT
                fB.StatusOut("日付形式が正しくありません。", System.Windows.Media.Brushes.Red)
        End Select
        Return True
    End Function

End Class
End Namespace
