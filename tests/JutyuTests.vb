Imports System.IO
Imports System.Reflection
Imports LansaTix.WorkFrame
Imports Xunit

''' <summary>
''' Jutyu, the order entry: the classes of its central half (022, Jutyu2Cnt) as its FormBase calls
''' them, on a central FormBase (as CentralMain makes it) whose data folder holds copies of the
''' program's text files. The program's own start stops at its framework level check (it asks for
''' V10/V9/V6.60.25, the built framework is 8.60.25), so its window and hooks are not run here.
''' </summary>
Public Class JutyuTests
    Implements IDisposable

    Private Shared ReadOnly Cnt As Assembly = GetType(Jutyu.受注業務FormBase).Assembly
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "JutyuTests", Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
    Private ReadOnly fB As New Jutyu.受注業務FormBase()
    Private ReadOnly Area As New Serializables.JutyuCoherentArea()
    Private ReadOnly Common As Object = Activator.CreateInstance(Cnt.GetType("Jutyu.Jutyu2LclCommon"), Flags, Nothing, {Area}, Nothing)
    Private ReadOnly Tables As Object() = {Make("受注業務"), Make("商品コード"), Make("発注元コード")}

    Public Sub New()
        Directory.CreateDirectory(Dir)
        For Each f In {"Hatmt.txt", "Syohn.txt"}
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, f), Dir & f)
        Next
        fB.MyBinPath = Dir
        GetType(FormSuper).GetMethod("n8", Flags).Invoke(fB, {Common})
        ' The tables open as the Open hooks open them (受注業務's 開設現地後 for Jutyu.txt and JutyuDe.txt).
        For Each t In Tables
            Run(t, "開設現地後", fB)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each t In Tables
            Run(t, "閉鎖現地前", fB)
        Next
        Directory.Delete(Dir, True)
    End Sub

    Private Shared Function Make(name As String) As Object
        Return Activator.CreateInstance(Cnt.GetType("Jutyu." & name), True)
    End Function

    Private Shared Function Run(target As Object, method As String, ParamArray args As Object()) As Object
        Return target.GetType().GetMethod(method, Flags).Invoke(target, args)
    End Function

    Private Shared Sub Put(record As Object, field As String, value As String)
        record.GetType().GetField(field, Flags).SetValue(record, value)
    End Sub

    Private Shared Function Field(record As Object, name As String) As String
        Return CStr(record.GetType().GetField(name, Flags).GetValue(record))
    End Function

    <Fact>
    Public Sub OrdersAreAddedUpdatedDeletedAndPagedInJutyuTxt()
        Dim orders = Common.GetType().GetProperty("受注レコード", Flags).GetValue(Common)
        Jutyu.SyveTec.DBMS.TextDBMS.TranStart()
        For Each code In {"000002", "000001", "000003"}
            Put(orders, "受注コード", code) : Put(orders, "明細数", "0") : Put(orders, "受注日付", "2026/12/15")
            Put(orders, "発注元コード", "100001") : Put(orders, "注釈", code)
            Assert.Equal(0, orders.InsertRecord())
        Next
        Put(orders, "受注コード", "000002") : Put(orders, "注釈", "変更")
        Assert.Equal(0, orders.UpdateRecord("000002"))
        Assert.Equal(0, orders.DeleteRecord("000003"))
        Jutyu.SyveTec.DBMS.TextDBMS.TranCommit()
        Dim lines = File.ReadAllLines(Dir & "Jutyu.txt", Text.Encoding.GetEncoding(932))
        Assert.Equal({"000001  02026/12/15100001000001", "000002  02026/12/15100001変更"}, lines.Select(Function(l) l.TrimEnd()))
        Assert.Equal(0, orders.SelectFirst())
        Assert.Equal(0, orders.SelectNext(Field(orders, "受注コード")))
        Assert.Equal("000002", Field(orders, "受注コード"))
        Assert.Equal(102, orders.SelectNext("000002"))
        Assert.Equal(0, orders.SelectPrev("000002"))
        Assert.Equal("000001", Field(orders, "受注コード"))
        ' A new order takes the last order's code + 1 (受注コード's initial value in append mode).
        Dim codeItem = Activator.CreateInstance(GetType(ItemBase), Flags, Nothing, {fB}, Nothing)
        fB.Mode = FormSuper.MODE_Append
        Assert.Equal("3", Run(Make("受注コード"), "初期値", fB, "", codeItem))
    End Sub

    <Fact>
    Public Sub TypedOrderNumberFindsTheOrderInSelectMode()
        ' The window's order numbers are 1, 2, ...; Jutyu.txt keeps them left-aligned in 6.
        Dim orders = Common.GetType().GetProperty("受注レコード", Flags).GetValue(Common)
        Jutyu.SyveTec.DBMS.TextDBMS.TranStart()
        Put(orders, "受注コード", "1") : Put(orders, "明細数", "0") : Put(orders, "受注日付", "2026/12/15")
        Put(orders, "発注元コード", "100001") : Put(orders, "注釈", "")
        Assert.Equal(0, orders.InsertRecord())
        Jutyu.SyveTec.DBMS.TextDBMS.TranCommit()
        Dim codeItem = Activator.CreateInstance(GetType(ItemBase), Flags, Nothing, {fB}, Nothing)
        fB.Mode = FormSuper.MODE_Select
        Assert.Equal(0, Run(Make("受注コード"), "入力チェック", fB, "1", "", codeItem))
        Assert.Equal("1     ", Area.画面データキー)
    End Sub

    <Fact>
    Public Sub OrderingPartyCodeMustBeInHatmt()
        Assert.Equal(200, Run(Tables(2), "入力チェック", fB, "999999"))
        Assert.Equal(200, Run(Tables(2), "入力チェック", fB, ""))
        Assert.Equal(0, Run(Tables(2), "入力チェック", fB, "100001"))
        Assert.Equal("株式会社山田商店        ", Run(Make("発注元名称"), "派生値", fB, "100001"))
    End Sub

    <Fact>
    Public Sub ProductCodeMustBeInSyohnAndGivesNameAndPrice()
        Assert.Equal(300, Run(Tables(1), "入力チェック", fB, "Z0000009", "", 0))
        Assert.Equal(0, Run(Tables(1), "入力チェック", fB, "A0000002", "A0000002", 0))
        Assert.Equal("ノート              ", Run(Make("商品名称"), "派生値", fB, "A0000002"))
        Assert.Equal(250D, CType(Run(Make("商品単価"), "派生値", fB, "A0000002", Nothing, ""), WrpDecimal).DecimalV)
    End Sub

    <Fact>
    Public Sub AmountIsQuantityTimesPrice()
        Dim amount = CType(Run(Make("受注金額"), "派生値双方", fB, New WrpDecimal(3), New WrpDecimal(120), Nothing, "A0000001", "A0000001"), WrpDecimal)
        Assert.Equal(360D, amount.DecimalV)
    End Sub

    <Fact>
    Public Sub QuantityAmountAndPriceLimits()
        Dim quantity = Make("受注個数"), amount = Make("受注金額")
        Assert.Equal(400, Run(quantity, "入力チェック", New WrpDecimal(0)))
        Assert.Equal(401, Run(quantity, "入力チェック", New WrpDecimal(10000)))
        Assert.Equal(0, Run(quantity, "入力チェック", New WrpDecimal(9999)))
        Assert.Equal(400, Run(amount, "入力チェック", CType(Nothing, WrpDecimal)))
        Assert.Equal(402, Run(amount, "入力チェック", New WrpDecimal(10000000000D)))
        Assert.Equal(500, Run(Make("商品単価"), "入力チェック", fB, New WrpDecimal(0), "A0000001", 0))
    End Sub

    <Fact>
    Public Sub OrderDateMustBeADateNotBeforeTheValidDate()
        Dim orderDate = Make("受注日付")
        Assert.Equal(100, Run(orderDate, "入力チェック双方", fB, "2026-13-45"))
        ' The era form the date item shows and keeps (format ggee-MM-dd), read as the program runs:
        ' in Japanese (README: LANG=ja_JP.UTF-8).
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("ja-JP")
        Try
            Assert.Equal(0, Run(orderDate, "入力チェック双方", fB, "平21-10-07"))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        Area.有効日付 = #4/1/2026#
        Assert.Equal(101, Run(orderDate, "入力チェック双方", fB, "2026/03/31"))
        Assert.Equal(0, Run(orderDate, "入力チェック双方", fB, "2026/04/01"))
    End Sub
End Class
