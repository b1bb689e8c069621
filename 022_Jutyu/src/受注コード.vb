Imports LansaTix.WorkFrame
Imports Serializables
Imports System.Drawing

''' <summary>
''' Keeps the next order number between calls. 0 means it has not yet been read from the table.
''' </summary>
Friend Class 受注コード
  Private 受注コード原本 As Integer

  Public Sub New()
    受注コード原本 = 0
  End Sub

  Friend Function 初期値(ByVal fB As FormBase, ByVal 受注コード As String, _
                      ByVal iB_受注コード As ItemBase) As String

    Dim Common As Common = fB.getCommon()

    If fB.Mode = FormMode.MdAppend Then
      ' The records are read only on the first append. After that the counter is reused, and
      ' 後処理 advances it. Example: a highest stored code of 123 gives 124. The keys are text
      ' left-aligned, so the last key (9 after 10) need not be the highest code.
      If 受注コード原本 = 0 Then
        受注コード原本 = 1
        Common.受注レコード.SetCursorForAllRecords()
        Do Until Common.受注レコード.ReadSequential() <> 0
          受注コード原本 = Math.Max(受注コード原本, Val(Common.受注レコード.受注コード) + 1)
        Loop
      End If
      Common.画面データキー = Format(受注コード原本.ToString, iB_受注コード.FormatChr)
      Return Format(受注コード原本.ToString, iB_受注コード.FormatChr)

    ElseIf fB.Mode = FormMode.MdUpdate Then
      ' After an append, 後処理 has already advanced the counter, so counter minus 1 is the code
      ' just added.
      Common.画面データキー = Format((受注コード原本 - 1).ToString, iB_受注コード.FormatChr)
      Return Format((受注コード原本 - 1).ToString, iB_受注コード.FormatChr)

    Else
      If 受注コード = String.Empty Then
        Return String.Empty
      Else
        Return 受注コード
      End If
    End If

  End Function

  Friend Function 開設現地後( _
    ByVal fB As FormBase, _
    ByVal iB_受注コード As ItemBase _
    ) As Boolean

    Dim Common As Common = fB.getCommon()
    Common.画面キー項目フォーマット = iB_受注コード.FormatChr
    Return True
  End Function

  Friend Function 入力チェック(ByVal fB As FormBase, _
                            ByRef 受注コード As String, _
                            ByVal 前_受注コード As String, _
                            ByVal iB_受注コード As ItemBase) _
                            As Integer

    Dim Common As Common = fB.getCommon()
    Dim rtn As Integer
    Dim rtn2 As Integer

    If 受注コード = String.Empty Then

      ' An empty code outside append mode is refilled from the counter. It goes ahead only if
      ' ChOprtLater(1) passes, and otherwise returns 601.
      If fB.Mode <> FormMode.MdAppend Then
        受注コード = Format(受注コード原本.ToString, iB_受注コード.FormatChr)
        If fB.ChOprtLater(1) Then
          Return 0
        Else
          Return 601
        End If
      End If

    ElseIf 受注コード = Format(受注コード原本.ToString, iB_受注コード.FormatChr) Then

      If fB.Mode <> FormMode.MdAppend Then
        If fB.ChOprtLater(1) Then
          Return 0
        Else
          Return 601
        End If
      End If

    ElseIf fB.Mode = FormMode.MdAppend Then
      ' In append mode a code SelectEqual does not find returns 600. A found code needs
      ' ChOprtLater(3). If that is refused, the previous code is put back and 601 is returned.
      rtn = Common.受注レコード.SelectEqual(SyveTec.DBMS.TextDBMS.AlignLeft(受注コード, 6))
      If rtn <> 0 Then
        Return 600
      ElseIf rtn = 0 Then
        If fB.ChOprtLater(3) Then
          Common.画面データキー = Common.受注レコード.受注コード
          Return 0
        Else
          受注コード = 前_受注コード
          Return 601
        End If
      End If

    ElseIf fB.Mode = FormMode.MdUpdate Then
      rtn2 = Common.受注レコード.SelectEqual(SyveTec.DBMS.TextDBMS.AlignLeft(受注コード, 6))
      If rtn2 <> 0 Then
        Return 600
      ElseIf rtn2 = 0 Then
        Common.画面データキー = Common.受注レコード.受注コード
        Return 0
      End If
    End If

    ' In the other modes the code is accepted as it is.
    Return 0
  End Function

  Friend Function 閉鎖現地前(ByVal fB As FormBase) As Boolean

    Return True
  End Function

  Friend Function 後処理(ByVal fB As FormBase, _
                      ByVal 受注コード As String, _
                      ByVal iB_受注コード As ItemBase) As String

    ' The counter moves only after a finished append, so the next append offers the following
    ' number.
    If fB.Mode = FormMode.MdAppend Then
      受注コード原本 += 1
    ElseIf fB.Mode = FormMode.MdView Then
      fB.StatusOut("伝票を更新しました。(受注コード " _
          & Format(受注コード, iB_受注コード.FormatChr) _
          & ")", Color.Blue)
    End If

    Return Format(受注コード原本.ToString, iB_受注コード.FormatChr)
  End Function

  Friend Interface Common
    WriteOnly Property 画面データキー() As String
    WriteOnly Property 画面キー項目フォーマット() As String
    ReadOnly Property 受注レコード() As 受注Table
  End Interface

End Class
