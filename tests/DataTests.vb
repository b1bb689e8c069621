Imports LansaTix.WorkFrame
Imports Xunit

''' <summary>
''' The data layer (010: SyveTec's DataInputApp and RDB* classes, the Hanbai table classes) against
''' MariaDB through the OleDb stand-in. Needs the database of the README's "Database" section.
''' </summary>
Public Class DataTests

    ''' <summary>
    ''' A table app of 商品マスタ without a form (the screen's own path, 008's ShoMasterMnt, is
    ''' ShoMasterMntTests'): what TransferToDB would take from a form is set in Entry.
    ''' </summary>
    Private Class ProductApp
        Inherits Hanbai.HanbaiDataInputApp
        Public ReadOnly Record As Hanbai.商品マスタ
        Public Entry As String()

        Public Sub New()
            OpenALcl(Nothing)
            Record = New Hanbai.商品マスタ(Me)
            MainTable = Record
        End Sub

        Protected Overrides Sub TransferToDB(ByVal fb As FormBase)
            Record.Data.Set商品コード(Entry(0))
            Record.Data.Set商品名称(Entry(1))
            Record.Data.Set単位("個")
            Record.Data.Set税率コード(New WrpInteger(1))
            Record.Data.Set数量入力可否区分(New WrpInteger(1))
            Record.Data.Set単価A(New WrpDecimal(Decimal.Parse(Entry(2))))
        End Sub

        Protected Overrides Function TransferFromDB(ByVal fb As FormBase) As Integer
            Return BOTTOM
        End Function

        Public Function Add(ByVal ParamArray values As String()) As Integer
            Entry = values
            Return Append(Nothing)
        End Function
    End Class

    Private ReadOnly App As New ProductApp()

    Public Sub New()
        For Each code As String In {"TS000001", "TS000002", "TS000003"}
            If App.Record.FetchQuick(code) Then App.Record.Delete()
        Next
    End Sub

    <Fact>
    Public Sub DuplicateKeyFailsWithIntegrityStateAndRollsBack()
        Assert.Equal(5, App.Add("TS000001", "テスト一", "100"))
        ' The steps of DataInputApp.Append, whose message box needs a form.
        Dim conn As SyveTec.RDBConnection = App.GetConnection()
        conn.BeginTransaction()
        App.Record.Data.Set商品コード("TS000002")
        App.Record.Data.Set商品名称("テスト二")
        App.Record.Insert()
        App.Record.Data.Set商品コード("TS000001")
        ' The stand-in's OleDbException (its name is also the framework's, so it is read late-bound).
        Dim ex As Object = Record.Exception(Sub() App.Record.Insert())
        Assert.Equal("System.Data.OleDb.OleDbException", ex.GetType().FullName)
        ' Append reads the last error's SQLState: class 23 is its duplicate-key case.
        Assert.StartsWith("23", CStr(ex.Errors(ex.Errors.Count - 1).SQLState))
        conn.Rollback()
        Assert.False(App.Record.FetchQuick("TS000002"))
        Assert.True(App.Record.FetchQuick("TS000001"))
    End Sub

    ''' <summary>A query run inside a transaction (FetchQuick after BeginTransaction) sees its insert.</summary>
    <Fact>
    Public Sub QueryInATransactionSeesItsInsert()
        Dim conn As SyveTec.RDBConnection = App.GetConnection()
        conn.BeginTransaction()
        App.Record.Data.Set商品コード("TS000002")
        App.Record.Data.Set商品名称("テスト二")
        App.Record.Insert()
        Assert.True(App.Record.FetchQuick("TS000002"))
        conn.Rollback()
        Assert.False(App.Record.FetchQuick("TS000002"))
    End Sub

    ''' <summary>An entry that fails conversion ends Append's transaction, so the next entry is added.</summary>
    <Fact>
    Public Sub AppendAfterAFailedEntryStillAdds()
        Assert.Throws(Of FormatException)(Function() App.Add("TS000002", "テスト二", "百"))
        Assert.Equal(5, App.Add("TS000003", "テスト三", "300"))
        Assert.True(App.Record.FetchQuick("TS000003"))
    End Sub

    ''' <summary>A slip's date is written as that date in any culture the program runs in, here en-US.</summary>
    <Fact>
    Public Sub SlipDateIsWrittenInAnyCulture()
        Dim slip As New Hanbai.売上伝票(App)
        If slip.FetchQuick(New WrpInteger(9801)) Then slip.Delete()
        slip.Data.Set売上伝票番号(New WrpInteger(9801))
        slip.Data.Set伝票日付(New SyveTec.WrpDate(New Date(2026, 12, 1)))
        slip.Data.Set取引区分(New WrpInteger(11))
        slip.Data.Set得意先コード("U0000001")
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
        Try
            slip.Insert()
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        Dim written = Query("SELECT CAST(伝票日付 AS CHAR) FROM 売上伝票 WHERE 売上伝票番号=9801")
        Sql("DELETE FROM 売上伝票 WHERE 売上伝票番号=9801")
        Assert.Equal("2026-12-01", written)
    End Sub

    ''' <summary>A customer loaded and given another code is moved by Flush: its old row goes.</summary>
    <Fact>
    Public Sub FlushOfAnEditedCodeMovesTheCustomer()
        Sql("DELETE FROM 得意先マスタ WHERE 得意先コード LIKE 'TD%'")
        Sql("INSERT INTO 得意先マスタ (得意先コード,得意先名称) VALUES ('TD000001','テスト一')")
        Dim customer As New Hanbai.得意先マスタ(App)
        Assert.True(customer.FetchQuick("TD000001"))
        customer.Data.Set得意先コード("TD000002")
        customer.Flush()
        Dim codes = Query("SELECT GROUP_CONCAT(得意先コード) FROM 得意先マスタ WHERE 得意先コード LIKE 'TD%'")
        Sql("DELETE FROM 得意先マスタ WHERE 得意先コード LIKE 'TD%'")
        Assert.Equal("TD000002", codes)
    End Sub

    ''' <summary>A Flush whose insert fails (the new code is taken) keeps the row it would delete.</summary>
    <Fact>
    Public Sub FlushToATakenCodeKeepsTheCustomer()
        Sql("DELETE FROM 得意先マスタ WHERE 得意先コード LIKE 'TD%'")
        Sql("INSERT INTO 得意先マスタ (得意先コード,得意先名称) VALUES ('TD000001','テスト一'),('TD000002','テスト二')")
        Dim customer As New Hanbai.得意先マスタ(App)
        Assert.True(customer.FetchQuick("TD000001"))
        customer.Data.Set得意先コード("TD000002")
        Assert.NotNull(Record.Exception(Sub() customer.Flush()))
        Dim codes = Query("SELECT GROUP_CONCAT(得意先コード ORDER BY 得意先コード) FROM 得意先マスタ WHERE 得意先コード LIKE 'TD%'")
        Sql("DELETE FROM 得意先マスタ WHERE 得意先コード LIKE 'TD%'")
        Assert.Equal("TD000001,TD000002", codes)
    End Sub
End Class
