' Manages the orderer table held in the form's common object. 開設現地後 opens it from Hatmt.txt and
' 閉鎖現地前 disconnects it. In between, 入力チェック looks a code up and 中央局処理 copies all records into a
' HatmtCd for the "ForSList" request. 開設現地後 must run first, because the other methods dereference
' 発注元レコード. 発注元名称 reads the record's current fields without a lookup of its own.
Imports Serializables
Friend Class 発注元コード
    '----------------------------------------------------------------------------------------------------
    '                   中央局処理
    '----------------------------------------------------------------------------------------------------
    Friend Function 中央局処理( _
            ByVal fB As LansaTix.WorkFrame.FormBase, _
            ByVal Rm_Object As Object _
        ) As Object
        ' Any request other than "ForSList" returns Nothing.
        Select Case CStr(Rm_Object)
            Case "ForSList"
                Dim saCommon As Common
                saCommon = CType(fB.getCommon, Common)
                ' HatmtCd is built with the record count. The loop then fills index 0 upward while
                ' ReadSequential returns 0, so three records fill indices 0 to 2.
                Dim hatmt_cd As New HatmtCd(saCommon.発注元レコード.RecordCount)
                ' Resets the cursor so the scan starts from the first record, whatever earlier
                ' lookups left it on.
                saCommon.発注元レコード.SetCursorForAllRecords()
                Dim ret As Integer
                ret = saCommon.発注元レコード.ReadSequential()
                Dim ix As Integer
                ix = 0
                Do While ret = 0
                    hatmt_cd.発注元コード(ix) = saCommon.発注元レコード.発注元コード
                    hatmt_cd.発注元名称(ix) = saCommon.発注元レコード.発注元名称
                    hatmt_cd.発注元種別(ix) = saCommon.発注元レコード.発注元種別
                    ret = saCommon.発注元レコード.ReadSequential()
                    ix += 1
                Loop
                Return hatmt_cd
            Case Else
                Return Nothing
        End Select
    End Function
    '----------------------------------------------------------------------------------------------------
    '                   開設現地後
    '----------------------------------------------------------------------------------------------------
    Friend Function 開設現地後(ByVal fB As LansaTix.WorkFrame.FormBase) As Boolean
        Dim saCommon As Common
        saCommon = CType(fB.getCommon, Common)
        Dim dataDir As String
        ' The directory is joined to the file name by plain concatenation, so the setting needs a
        ' trailing separator. When the setting is absent, the form's bin path is used.
        dataDir = LansaTix.WorkFrame.FormLclCnt.GetAppSetting("Jutyu2.DataDirectory")
        If dataDir Is Nothing Then
            dataDir = fB.MyBinPath
        End If
        saCommon.発注元レコード = New 発注元Table(dataDir & "Hatmt.txt")
        Dim ret As Integer
        ret = saCommon.発注元レコード.Connect()
        Return True
    End Function
    '----------------------------------------------------------------------------------------------------
    '                   入力チェック
    '----------------------------------------------------------------------------------------------------
    Friend Function 入力チェック( _
            ByVal fB As LansaTix.WorkFrame.FormBase, _
            ByVal 発注元コード As String _
        ) As Integer
        If 発注元コード = String.Empty Then
            Return 200
        End If
        Dim saCommon As Common
        saCommon = CType(fB.getCommon, Common)
        Dim ret As Integer
        ' A result of 0 from SelectEqual counts as found. Any other result, like an empty code,
        ' returns 200.
        ret = saCommon.発注元レコード.SelectEqual(発注元コード)
        If ret = 0 Then
            Return 0
        End If
        Return 200
    End Function
    '----------------------------------------------------------------------------------------------------
    '                   閉鎖現地前
    '----------------------------------------------------------------------------------------------------
    Friend Function 閉鎖現地前(ByVal fB As LansaTix.WorkFrame.FormBase) As Boolean
        Dim saCommon As Common
        saCommon = CType(fB.getCommon, Common)
        ' Pairs with the Connect in 開設現地後.
        saCommon.発注元レコード.Disconnect()
        Return True
    End Function

    Friend Interface Common
        Property 発注元レコード() As 発注元Table
    End Interface
End Class
