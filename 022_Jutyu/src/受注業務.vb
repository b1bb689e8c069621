' Stores and reads order slips: each slip is one header record in Jutyu.txt plus one detail record
' per line in JutyuDe.txt, keyed by the slip code followed by the line number right-aligned to
' width 3. 開設現地後 must run first, because it creates and connects both tables and hands them to
' Common, so 受注レコード and 受注明細レコード are the very objects held here; 閉鎖現地前 disconnects them.
' Navigation loads the header, sets 画面データキー to its code, then loads 明細数 lines. Add, update and
' delete each write inside one TextDBMS transaction.
Imports Serializables
Imports LansaTix.WorkFrame
Imports System.Drawing
Imports Jutyu.SyveTec.DBMS

Friend Class 受注業務

  ''' <summary>
  ''' Set only by 実行開始処理現地後; every other method works on its own fB argument instead.
  ''' </summary>
  Private fB As FormBase
  ''' <summary>
  ''' This is the same object as Common.受注レコード once 開設現地後 has run, so a select here fills the fields
  ''' that FromDBToHdTl reads.
  ''' </summary>
  Private メインレコード As TextDBMS
  ''' <summary>
  ''' This is the same object as Common.受注明細レコード, so FromBdToDB fills the buffer that InsertRecord
  ''' then writes.
  ''' </summary>
  Private 明細レコード As TextDBMS

  '*****************************************************************************
  ' 中央局処理
  '*****************************************************************************
  Friend Function 中央局処理(ByVal fB As FormBase, ByVal Rm_Object As Object) As Object

    ' Only the request text ForSList is handled; any other value falls through and returns
    ' Nothing.
    Select Case CType(Rm_Object, String)
      Case "ForSList"
        ' データリスト連携用データの作成
        Dim i As Integer
        Dim rtn As Integer
        Dim Common As Common = fB.getCommon()
        ' The arrays are sized from the header record count, and the loop fills index i for each
        ' header read in sequence.
        Dim JutyuCd As New JutyuCd(メインレコード.RecordCount)

        Common.受注レコード.SetCursorForAllRecords()
        rtn = Common.受注レコード.ReadSequential()
        i = 0
        Do Until rtn <> 0
          ' When the 発注元 code is not found, the name in the 発注元 record buffer is replaced by the
          ' unknown marker padded with 18 spaces, so that row still gets a name.
          rtn = Common.発注元レコード.SelectEqual(Common.受注レコード.発注元コード)
          If rtn <> 0 Then
            Common.発注元レコード.発注元名称 = "(不明)" & Space(18)
          End If
          JutyuCd.受注コード(i) = Common.受注レコード.受注コード
          JutyuCd.受注日付(i) = Common.受注レコード.受注日付
          JutyuCd.発注元名称(i) = Common.発注元レコード.発注元名称
          rtn = Common.受注レコード.ReadSequential()
          i += 1
        Loop

        Return JutyuCd

    End Select

    Return Nothing
  End Function

  '*****************************************************************************
  ' 【追加】前処理
  '*****************************************************************************
  Friend Function 追加処理(ByVal fB As FormBase) As Integer
    Dim Common As Common = fB.getCommon()

    'Heading/Tailer 項目の内容をセット
    '  メインレコードの全項目をセット
    TextDBMS.TranStart()
    ' FromHdTlToDB sets 明細数 to fB.LastDe, so the header records exactly as many lines as the loop
    ' below inserts.
    FromHdTlToDB(fB)
    メインレコード.InsertRecord()

    ' Each pass fills the detail buffer from form row i and inserts it; when LastDe is 0, no
    ' detail record is written.
    For i = 0 To fB.LastDe - 1
      Call FromBdToDB(fB, i)
      明細レコード.InsertRecord()
    Next

    TextDBMS.TranCommit()

    fB.StatusOut("伝票を発行しました。(伝票番号 " _
              & Format(Common.画面データキー, Common.画面キー項目フォーマット) _
              & ")", Color.Blue)

    Return 5

  End Function

  '*****************************************************************************
  ' 実行開始処理後
  '*****************************************************************************
  Friend Function 実行開始処理現地後(ByVal fB As FormBase) As Boolean
    'デバッグオプションの設定は、切り替え可能な実行モードを作ったうえ
    '実行形式毎に resource ファイルを定義して行えるようにする。
    System.Diagnostics.Debug.WriteLine("FormHook: 受注業務_BeginPrgAlcl")
    fB.DebugFormHook = True
    fB.DebugItemHook = True
    fB.ShowTransferDataSize = True

    'メインフォーム・ワーキングストレージが未確定の場合の為に、メインフォーム
    'を保存しておく。
    Me.fB = fB

    Return True
  End Function

  '*****************************************************************************
  ' 現画面処理
  '*****************************************************************************
  Friend Function 現画面(ByVal fB As FormBase) As Integer

    Dim Common As Common = fB.getCommon()
    ' With no current key, nothing is loaded and 0 lines are reported.
    If Common.画面データキー = String.Empty Then Return 0

    メインレコード.SelectEqual(Common.画面データキー)

    ' The SelectEqual above loads the slip into 受注レコード, which is the same object, so FromDBToHdTl
    ' copies that slip to the form.
    Call FromDBToHdTl(fB)

    Dim i As Integer
    For i = 0 To Integer.Parse(Common.受注レコード.明細数) - 1
      明細レコード.SelectEqual(Common.画面データキー _
              & TextDBMS.AlignRight((i + 1).ToString, 3))
      Call FromDBToBd(fB, i)
    Next
    Return i
  End Function

  '*****************************************************************************
  ' 【削除】処理
  '*****************************************************************************
  Friend Function 削除処理(ByVal fB As FormBase) As Integer

    TextDBMS.TranStart()

    Dim Common As Common = fB.getCommon()
    Dim i As Integer

    ' Details are removed before the header because their count is read from the header's 明細数,
    ' which must still be in the buffer.
    For i = 0 To Integer.Parse(Common.受注レコード.明細数) - 1
      明細レコード.DeleteRecord(Common.画面データキー _
                             & TextDBMS.AlignRight((i + 1).ToString, 3))
    Next
    メインレコード.DeleteRecord(Common.画面データキー)

    TextDBMS.TranCommit()

    fB.StatusOut("伝票を削除しました。(伝票番号 " _
        & Format(Common.画面データキー, Common.画面キー項目フォーマット) _
        & ")", Color.Black)

    Return 2
  End Function


  '*****************************************************************************
  ' 先頭ページ処理
  '*****************************************************************************
  Friend Function 先頭画面(ByVal fB As FormBase) As Integer
    Dim i As Integer

    ' A SelectFirst result of 0 means a record was found; for an empty table the form is left as
    ' it is and 0 is returned.
    If メインレコード.SelectFirst() = 0 Then
      FromDBToHdTl(fB)
      Dim Common As Common = fB.getCommon
      ' The key is taken from the loaded record, so that 次画面 and 前画面 can step from it.
      Common.画面データキー = CType(メインレコード, 受注Table).受注コード
      For i = 0 To Integer.Parse(Common.受注レコード.明細数) - 1
        明細レコード.SelectEqual(Common.画面データキー _
                & TextDBMS.AlignRight((i + 1).ToString, 3))
        Call FromDBToBd(fB, i)
      Next
      Return i
    Else
      Return 0
    End If
  End Function

  '*****************************************************************************
  ' 最終ページ処理
  '*****************************************************************************
  Friend Function 最終画面(ByVal fB As FormBase) As Integer

    If メインレコード.SelectLast() = 0 Then
      FromDBToHdTl(fB)
      Dim Common As Common = fB.getCommon
      Common.画面データキー = CType(メインレコード, 受注Table).受注コード
      Dim i As Integer
      For i = 0 To Integer.Parse(Common.受注レコード.明細数) - 1
        明細レコード.SelectEqual(Common.画面データキー _
                & TextDBMS.AlignRight((i + 1).ToString, 3))
        Call FromDBToBd(fB, i)
      Next
      Return i
    Else
      Return 0
    End If

  End Function

  '*****************************************************************************
  ' 次ページ処理
  '*****************************************************************************
  Friend Function 次画面(ByVal fB As FormBase) As Integer
    Dim Common As Common = fB.getCommon()
    If Common.画面データキー = String.Empty Then Return 0
    Dim i As Integer
    ' SelectNext steps from the current key. At the end it returns nonzero, and this method then
    ' leaves the form unchanged and returns 0.
    If メインレコード.SelectNext(Common.画面データキー) = 0 Then
      FromDBToHdTl(fB)
      Common.画面データキー = CType(メインレコード, 受注Table).受注コード
      For i = 0 To Integer.Parse(Common.受注レコード.明細数) - 1
        明細レコード.SelectEqual(Common.画面データキー _
                & TextDBMS.AlignRight((i + 1).ToString, 3))
        Call FromDBToBd(fB, i)
      Next
      Return i
    Else
      Return 0
    End If

  End Function

  '*****************************************************************************
  ' 前ページ処理
  '*****************************************************************************
  Friend Function 前画面(ByVal fB As FormBase) As Integer
    Dim Common As Common = fB.getCommon()
    If Common.画面データキー = String.Empty Then Return 0
    Dim i As Integer

    ' Mirrors 次画面 using SelectPrev; at the first slip it returns 0 without touching the form.
    If メインレコード.SelectPrev(Common.画面データキー) = 0 Then
      FromDBToHdTl(fB)
      Common.画面データキー = CType(メインレコード, 受注Table).受注コード
      For i = 0 To Integer.Parse(Common.受注レコード.明細数) - 1
        明細レコード.SelectEqual(Common.画面データキー _
                & TextDBMS.AlignRight((i + 1).ToString, 3))
        Call FromDBToBd(fB, i)
      Next
      Return i
    Else
      Return 0
    End If

  End Function

  '*****************************************************************************
  ' 論理レコード⇒物理レコード
  '*****************************************************************************
  Private Sub FromHdTlToDB(ByVal fB As FormBase)
    Dim Common As Common = fB.getCommon()

    '主キー
    Common.受注レコード.受注コード = fB.getValue(受注業務FormBase.ii_受注コード)

    '主キー以外
    Common.受注レコード.受注日付 = FormSuper.FormatDate(FormSuper.CVDate(fB.getValue(受注業務FormBase.ii_受注日付)), "yyyy/MM/dd")
    Common.受注レコード.発注元コード = fB.getValue(受注業務FormBase.ii_発注元コード)
    ' 現画面 and the navigation methods read back exactly this many detail keys, numbered from 1.
    Common.受注レコード.明細数 = fB.LastDe.ToString
    Common.受注レコード.注釈 = fB.getValue(受注業務FormBase.ii_注釈)

  End Sub

  Private Sub FromBdToDB(ByVal fB As FormBase, ByVal 明細インデックス As Integer)
    Dim Common As Common = fB.getCommon()

    Common.受注明細レコード.受注コード = fB.getValue(受注業務FormBase.ii_受注コード)
    ' The stored 明細番号 comes from the form row, while the readers look up row i under number i+1.
    Common.受注明細レコード.明細番号 = fB.getValue(受注業務FormBase.ii_明細番号, 明細インデックス).toString
    Common.受注明細レコード.商品コード = fB.getValue(受注業務FormBase.ii_商品コード, 明細インデックス)
    If fB.getValue(受注業務FormBase.ii_商品単価, 明細インデックス) Is Nothing Then
      Common.受注明細レコード.商品単価 = String.Empty
    Else
      Common.受注明細レコード.商品単価 = fB.getValue(受注業務FormBase.ii_商品単価, 明細インデックス).toString
    End If
    ' An empty quantity, price or amount is stored as an empty string.
    If fB.getValue(受注業務FormBase.ii_受注個数, 明細インデックス) Is Nothing Then
      Common.受注明細レコード.受注個数 = String.Empty
    Else
      Common.受注明細レコード.受注個数 = fB.getValue(受注業務FormBase.ii_受注個数, 明細インデックス).toString
    End If
    If fB.getValue(受注業務FormBase.ii_受注金額, 明細インデックス) Is Nothing Then
      Common.受注明細レコード.受注金額 = String.Empty
    Else
      Common.受注明細レコード.受注金額 = fB.getValue(受注業務FormBase.ii_受注金額, 明細インデックス).toString
    End If

  End Sub

  '*****************************************************************************
  ' 【更新】処理
  '*****************************************************************************
  Friend Function 更新処理(ByVal fB As FormBase) As Integer

    Dim Common As Common = fB.getCommon()
    Dim i As Integer

    TextDBMS.TranStart()

    'Details 項目の内容をセット
    '  既存明細レコードを全て削除（年月日時分秒フィールドの情報が無いため、総入替え）
    '  レコードの全項目をセットして明細レコードに書き込む
    For i = 0 To Integer.Parse(Common.受注レコード.明細数) - 1
      明細レコード.DeleteRecord(Common.画面データキー _
                             & TextDBMS.AlignRight((i + 1).ToString, 3))
    Next

    ' New lines go in only after every old key of this slip is gone, so the inserts cannot meet a
    ' leftover line.
    For i = 0 To fB.LastDe - 1
      Call FromBdToDB(fB, i)
      明細レコード.InsertRecord()
    Next

    'Heading/Tailer 項目の内容をセット
    Call FromHdTlToDB(fB)
    ' メインレコードの全項目をセット
    メインレコード.UpdateRecord(Common.画面データキー)

    TextDBMS.TranCommit()

    fB.StatusOut("伝票を更新しました。(伝票番号 " _
        & Format(Common.画面データキー, Common.画面キー項目フォーマット) _
        & ")", Color.Black)

    Return 4
  End Function

  '*****************************************************************************
  ' 物理レコード⇒論理レコード
  '*****************************************************************************
  Private Sub FromDBToHdTl(ByVal fB As FormBase)
    ' Copies the header fields into the form, passing the date in its stored yyyy/MM/dd text.
    Dim Common As Common = fB.getCommon()

    '主キー
    fB.setValue(受注業務FormBase.ii_受注コード, Common.受注レコード.受注コード)

    '主キー以外
    fB.setValue(受注業務FormBase.ii_受注日付, Common.受注レコード.受注日付)
    fB.setValue(受注業務FormBase.ii_発注元コード, Common.受注レコード.発注元コード)
    fB.setValue(受注業務FormBase.ii_注釈, Common.受注レコード.注釈)

  End Sub

  Private Sub FromDBToBd(ByVal fB As FormBase, ByVal 明細インデックス As Integer)
    Dim Common As Common = fB.getCommon()

    '主キー以外
    fB.setValue(受注業務FormBase.ii_商品コード, 明細インデックス, Common.受注明細レコード.商品コード)

    ' Missing or blank numeric text becomes an empty WrpDecimal, matching the empty strings
    ' FromBdToDB stores; other text is trimmed before WrpDecimal parses it.
    If Common.受注明細レコード.受注個数 Is Nothing OrElse _
        Common.受注明細レコード.受注個数.Trim.Length = 0 Then
      fB.setValue(受注業務FormBase.ii_受注個数, 明細インデックス, CType(Nothing, WrpDecimal))
    Else
      fB.setValue(受注業務FormBase.ii_受注個数, 明細インデックス, _
                New WrpDecimal(Common.受注明細レコード.受注個数.Trim))
    End If

    If Common.受注明細レコード.商品単価 Is Nothing OrElse _
        Common.受注明細レコード.商品単価.Trim.Length = 0 Then
      fB.setValue(受注業務FormBase.ii_商品単価, 明細インデックス, CType(Nothing, WrpDecimal))
    Else
      fB.setValue(受注業務FormBase.ii_商品単価, 明細インデックス, _
                New WrpDecimal(Common.受注明細レコード.商品単価.Trim))
    End If

    If Common.受注明細レコード.受注金額 Is Nothing OrElse _
        Common.受注明細レコード.受注金額.Trim.Length = 0 Then
      fB.setValue(受注業務FormBase.ii_受注金額, 明細インデックス, CType(Nothing, WrpDecimal))
    Else
      fB.setValue(受注業務FormBase.ii_受注金額, 明細インデックス, _
                  New WrpDecimal(Common.受注明細レコード.受注金額.Trim))
    End If

  End Sub

  '*****************************************************************************
  ' データベース操作 開設現地後
  '*****************************************************************************
  Friend Function 開設現地後(ByVal fB As FormBase) As Boolean
    Dim rtn As Integer

    Dim Common As Common = fB.getCommon()

    'DB操作オブジェクトのインスタンス生成
    Dim sDataDirectory As String
    ' The setting is joined directly to the file names, so it must end with a path separator; when
    ' it is absent, the program's bin path is used.
    sDataDirectory = FormLclCnt.GetAppSetting("Jutyu2.DataDirectory")
    If sDataDirectory Is Nothing Then
      sDataDirectory = fB.MyBinPath '一次的
    End If
    メインレコード = New 受注Table(sDataDirectory & "Jutyu.txt")
    ' Publishing through Common shares this same table object with any code that reads
    ' Common.受注レコード.
    Common.受注レコード = メインレコード

    明細レコード = New 受注明細Table(sDataDirectory & "JutyuDe.txt")
    Common.受注明細レコード = 明細レコード

    'DB操作オブジェクトのオープン
    rtn = メインレコード.Connect()
    rtn = 明細レコード.Connect()

    Return True
  End Function

  '*****************************************************************************
  ' データベース操作 閉鎖現地前
  '*****************************************************************************
  Friend Function 閉鎖現地前(ByVal fB As FormBase) As Boolean
    'DB操作オブジェクトのクローズ
    メインレコード.Disconnect()
    明細レコード.Disconnect()

    Return True
  End Function

  ''' <summary>
  ''' 画面データキー holds the key of the slip now on screen; the navigation methods and 追加処理 set or read
  ''' it.
  ''' </summary>
  Friend Interface Common
    Property 画面データキー() As String
    ReadOnly Property 画面キー項目フォーマット() As String
    Property 受注レコード() As 受注Table
    Property 受注明細レコード() As 受注明細Table
    ReadOnly Property 発注元レコード() As 発注元Table
  End Interface

End Class
