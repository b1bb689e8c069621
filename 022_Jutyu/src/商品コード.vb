' Provides table access and checks for the product code item. 開設現地後 creates and connects the
' Syohn.txt product table and publishes it through Common, and the list builder, the check and
' 閉鎖現地前 all use it from there, so it must run first.
Imports LansaTix.WorkFrame
Imports Serializables

Friend Class 商品コード

  Friend Function 中央局処理(ByVal fB As FormBase, ByVal Rm_Object As Object) As Object

    Select Case CType(Rm_Object, String)
      Case "ForSList"
        ' データリスト連携用データの作成
        Dim i As Integer
        Dim rtn As Integer
        Dim Common As Common = fB.getCommon()
        ' Sized to the record count; ForSList fills the code, name and unit price of each product
        ' in read order.
        Dim SyohnCd As New SyohnCd(Common.商品レコード.RecordCount)

        Common.商品レコード.SetCursorForAllRecords()
        rtn = Common.商品レコード.ReadSequential()
        i = 0
        Do Until rtn <> 0
          SyohnCd.商品コード(i) = Common.商品レコード.商品コード
          SyohnCd.商品名称(i) = Common.商品レコード.商品名称
          SyohnCd.商品単価(i) = Common.商品レコード.商品単価
          rtn = Common.商品レコード.ReadSequential()
          i += 1
        Loop

        Return SyohnCd

    End Select

    Return Nothing
  End Function

  '*****************************************************************************
  ' データベース操作 開設現地後
  '*****************************************************************************
  Friend Function 開設現地後(ByVal fB As FormBase) As Boolean
    Dim rtn As Integer

    Dim Common As Common = fB.getCommon()

    'DB操作オブジェクトのインスタンス生成
    Dim sDataDirectory As String
    ' This uses the same directory lookup as the order tables, so all three files sit in one
    ' folder.
    sDataDirectory = FormLclCnt.GetAppSetting("Jutyu2.DataDirectory")
    If sDataDirectory Is Nothing Then
      sDataDirectory = fB.MyBinPath '一次的
    End If
    Common.商品レコード = New 商品Table(sDataDirectory & "Syohn.txt")

    'DB操作オブジェクトのオープン
    rtn = Common.商品レコード.Connect()

    Return True
  End Function

  '*****************************************************************************
  ' 入力チェック
  '*****************************************************************************
  Friend Function 入力チェック(ByVal fB As FormBase, _
                      ByVal 商品コード As String, ByVal 前_商品コード As String, _
                      ByVal De_Index As Integer) As Integer
    ' An empty code and a code not found in the product table both give 300.
    If 商品コード = String.Empty Then
      Return 300
    End If

    Dim Common As Common = fB.getCommon()

    Dim rtn As Integer

    rtn = Common.商品レコード.SelectEqual(商品コード)
    If rtn = 0 Then
      ' A new product code on a fresh entry clears that row's 手入力 item. During recalculation, or
      ' when the code is unchanged, the item is left alone.
      If fB.RecalcMode OrElse 前_商品コード = 商品コード Then
      Else
        fB.setValue(受注業務FormBase.ii_手入力, De_Index, String.Empty)
      End If
      Return 0
    Else
      Return 300
    End If
  End Function

  '*****************************************************************************
  ' データベース操作 閉鎖現地前
  '*****************************************************************************
  Friend Function 閉鎖現地前(ByVal fB As FormBase) As Boolean
    'DB操作オブジェクトのクローズ
    Dim Common As Common = fB.getCommon()

    Common.商品レコード.Disconnect()

    Return True
  End Function

  Friend Interface Common
    Property 商品レコード() As 商品Table
  End Interface

End Class
