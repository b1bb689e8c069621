' Supplies the default order date and validates entered dates. A blank date, the cleared mask in
' クリア表示, or a fresh switch to append mode gets today's date. Any other text is parsed and
' reformatted with the item's format.
Imports LansaTix.WorkFrame

Friend Class 受注日付
  Private ReadOnly クリア表示 As String

  Public Sub New()
    クリア表示 = "　  -  -  "
  End Sub

  Friend Function 初期値双方(ByVal fB As FormBase, _
                          ByVal 受注日付 As String, _
                          ByVal 詳_受注日付 As ItemBase) As String

    Dim Common As Common = fB.getCommon()
    If Common.追加モードに移行直後 OrElse 受注日付 = String.Empty _
        OrElse 受注日付.Trim = クリア表示.Trim Then

      Return FormSuper.FormatDate(Today, 詳_受注日付.FormatChr)
    Else
      ' CVDate throws on text it cannot parse.
      Return FormSuper.FormatDate(FormSuper.CVDate(受注日付), 詳_受注日付.FormatChr)
    End If
  End Function

  Friend Function 入力チェック双方(ByVal fB As FormBase, _
                             ByVal 受注日付 As String) As Integer

    Dim Common As Common
    ' Only the exact, untrimmed mask passes here as a cleared date, whereas 初期値双方 compares trimmed
    ' text.
    If 受注日付 = クリア表示 Then
      Return 0
    ElseIf fB.IsDateString(受注日付) Then
      Common = fB.getCommon()
      If FormSuper.CVDate(受注日付) < Common.有効日付 Then
        Return 101
      Else
        Return 0
      End If
    Else
      Return 100
    End If

  End Function

  Friend Interface Common
    ReadOnly Property 有効日付() As Date
    Property 追加モードに移行直後() As Boolean
  End Interface

End Class
