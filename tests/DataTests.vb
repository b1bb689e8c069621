Imports LansaTix.WorkFrame
Imports Xunit

''' <summary>
''' The data layer (010 SyveTec RDB* and the Hanbai table classes) against MariaDB, through the
''' OleDb stand-in: needs the database of the README's "Database" section.
''' </summary>
Public Class DataTests
    Private ReadOnly App As New SyveTec.DataApp()

    Public Sub New()
        App.OpenALcl(Nothing)
        For Each code As String In {"TS000001", "TS000002", "TS000003"}
            Dim rec As New Hanbai.商品マスタ(App)
            If rec.FetchQuick(code) Then rec.Delete()
        Next
    End Sub

    Private Function Insert商品(ByVal code As String, ByVal name As String, ByVal price As Decimal) As Hanbai.商品マスタ
        Dim rec As New Hanbai.商品マスタ(App)
        rec.Data.Set商品コード(code)
        rec.Data.Set商品名称(name)
        rec.Data.Set単位("個")
        rec.Data.Set税率コード(New WrpInteger(1))
        rec.Data.Set数量入力可否区分(New WrpInteger(1))
        rec.Data.Set単価A(New WrpDecimal(price))
        rec.Insert()
        Return rec
    End Function

    <Fact>
    Public Sub ProductIsInsertedFetchedNavigatedUpdatedAndDeleted()
        Insert商品("TS000001", "テスト一", 100D)
        Insert商品("TS000002", "テスト二", 250.5D)
        Insert商品("TS000003", "テスト三", 300D)

        Dim rec As New Hanbai.商品マスタ(App)
        Assert.True(rec.Fetch(SyveTec.IndexInfo.NewInstance("TS000002")))
        Assert.Equal("テスト二", rec.Data.Get商品名称)
        Assert.Equal(250.5D, rec.Data.Get単価A.DecimalV)
        Assert.Null(rec.Data.Get単価B)

        Assert.True(rec.FetchNext())
        Assert.Equal("TS000003", rec.Data.Get商品コード)
        Assert.True(rec.FetchPrev())
        Assert.True(rec.FetchPrev())
        Assert.Equal("TS000001", rec.Data.Get商品コード)

        rec.Data.Set商品名称("O'Neil")
        rec.Update()
        Dim again As New Hanbai.商品マスタ(App)
        Assert.True(again.FetchQuick("TS000001"))
        Assert.Equal("O'Neil", again.Data.Get商品名称)

        again.Delete()
        Assert.False(New Hanbai.商品マスタ(App).FetchQuick("TS000001"))
    End Sub

    <Fact>
    Public Sub DuplicateKeyFailsWithIntegrityStateAndRollsBack()
        Insert商品("TS000001", "テスト一", 100D)
        Dim conn As SyveTec.RDBConnection = App.GetConnection()
        conn.BeginTransaction()
        Insert商品("TS000002", "テスト二", 200D)
        ' The stand-in's OleDbException (its name is also the framework's, so it is read late-bound).
        Dim ex As Object = Record.Exception(Sub() Insert商品("TS000001", "重複", 1D))
        Assert.Equal("System.Data.OleDb.OleDbException", ex.GetType().FullName)
        ' DataInputApp.Append reads the last error's SQLState: class 23 is its duplicate-key case.
        Assert.StartsWith("23", CStr(ex.Errors(ex.Errors.Count - 1).SQLState))
        conn.Rollback()
        Assert.False(New Hanbai.商品マスタ(App).FetchQuick("TS000002"))
        Assert.True(New Hanbai.商品マスタ(App).FetchQuick("TS000001"))
    End Sub
End Class
