' Validates day-of-month input. CheckLC turns a wrapped integer into an error code, and Response
' turns that code into a status message on the form.
Imports LansaTix

Namespace SyveTec
Public MustInherit Class DayItem

    Public Const WRONG_HINICHI As Integer = 50
    Public Shared ReadOnly MATSUBI As Integer = 99

    '-----------------------------------------------------------------------
    'エラー状況の総括処理
    '-----------------------------------------------------------------------
    Public Function Response(ByVal fB As WorkFrame.FormBase, _
                ByVal Cd_Error As Integer) As Boolean

        ' Only WRONG_HINICHI writes a red status line, and only that case casts fB to DriverSuper.
        ' Other codes show nothing, and the result is True either way.
        Select Case Cd_Error
            Case WRONG_HINICHI
                CType(fB, WorkFrame.DriverSuper).StatusOut( _
                    "日が正しくありません。", System.Windows.Media.Brushes.Red)

        End Select
        Return True

    End Function
    '-----------------------------------------------------------------------
    '入力値の内容を確認する
    '-----------------------------------------------------------------------
    Public Function CheckLC(Di_This As WorkFrame.WrpInteger) As Integer
        ' Missing input returns 0, as do the values 1 to 30 and MATSUBI (99). Any other value
        ' returns WRONG_HINICHI.
        If Di_This Is Nothing Then Return 0

        Select Case Di_This.IntegerV
            Case MATSUBI
                Return 0
            Case 1 To 30
                Return 0
            Case Else
        End Select
        Return WRONG_HINICHI

    End Function

End Class
End Namespace
