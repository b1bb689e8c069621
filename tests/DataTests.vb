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
End Class
