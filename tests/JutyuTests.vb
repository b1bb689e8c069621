Imports System.IO
Imports System.Reflection
Imports LansaTix.WorkFrame
Imports Xunit

''' <summary>
''' Jutyu, the order entry: its two halves run as the README starts them, an order entered through
''' the window; then the classes of its central half (022, Jutyu2Cnt) as its FormBase calls them, on
''' a central FormBase (as CentralMain makes it) whose data folder holds copies of the program's text
''' files, for the paths one order does not take.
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

    ''' <summary>
    ''' Runs body with the id of Jutyu's window and CentralMain's folder: CentralMain from 022's folder
    ''' serving Jutyu2Lcl from 023's (copies meeting at a free port), Jutyu.txt and JutyuDe.txt in
    ''' CentralMain's folder holding the given orders and rows (Shift_JIS, as the program keeps them).
    ''' </summary>
    Private Shared Sub WithWindow(orders As String(), rows As String(), body As Action(Of String, String))
        Dim url = FreeUrl()
        Dim data = CopyWithUrl(ExePath("022_Jutyu", "src", "bin", "Debug"), "Jutyu2Cnt", url)
        Dim central As New ProcessStartInfo("mono", "CentralMain.exe") With {
            .WorkingDirectory = data, .UseShellExecute = False, .RedirectStandardInput = True,
            .RedirectStandardOutput = True, .StandardOutputEncoding = Text.Encoding.UTF8}
        Dim local As New ProcessStartInfo("mono", "Jutyu2Lcl.exe") With {.UseShellExecute = False,
            .WorkingDirectory = CopyWithUrl(ExePath("023_Jutyu", "src", "bin", "Debug"), "Jutyu2Lcl", url)}
        central.EnvironmentVariables("LANG") = "ja_JP.UTF-8"
        local.EnvironmentVariables("LANG") = "ja_JP.UTF-8"
        ' The given orders, not those a run left in the built folder.
        File.WriteAllLines(Path.Combine(data, "Jutyu.txt"), orders, Text.Encoding.GetEncoding(932))
        File.WriteAllLines(Path.Combine(data, "JutyuDe.txt"), rows, Text.Encoding.GetEncoding(932))
        Dim program As Process = Nothing
        Using server = Process.Start(central)
            Try
                WaitFor(server, "で待ち受けます。")
                program = Process.Start(local)
                WaitFor(server, "アセンブリ ""Jutyu2Cnt"" をロードしました。")
                Dim w = ShownWindow("受注計上")
                Threading.Thread.Sleep(2000) ' its items are drawn after it is shown
                body(w, data)
            Finally
                If program IsNot Nothing AndAlso Not program.HasExited Then program.Kill()
                If Not server.HasExited Then server.Kill()
                Directory.Delete(Path.GetDirectoryName(data), True)
            End Try
        End Using
    End Sub

    ''' <summary>The lines of the text file f in CentralMain's folder data, trimmed (none while it is missing).</summary>
    Private Shared Function Read(data As String, f As String) As String()
        Return If(File.Exists(Path.Combine(data, f)), File.ReadAllLines(Path.Combine(data, f),
                  Text.Encoding.GetEncoding(932)).Select(Function(l) l.TrimEnd()).ToArray(), {})
    End Function

    ''' <summary>
    ''' An order typed into the window (発注元コード, two rows of 商品コード and 個数) and 登 on the
    ''' toolbar is written to Jutyu.txt and JutyuDe.txt in CentralMain's folder, each row with
    ''' Syohn.txt's price and the amount 個数 x 単価.
    ''' </summary>
    <Fact>
    Public Sub OrderEnteredInTheWindowIsWrittenWithItsAmounts()
        WithWindow({}, {},
            Sub(w, data)
                ' 発注元コード, then per row 商品コード and 個数, each left by Tab (xdotool's type takes the
                ' rest of its command as text), then 登.
                For Each item In {(140, 95, "200001"), (72, 147, "A0000002"), (307, 147, "3"), (72, 170, "A0000001"), (307, 170, "2")}
                    Xdotool($"mousemove --window {w} {item.Item1} {item.Item2} click 1 type {item.Item3}")
                    Xdotool("key Tab")
                Next
                Xdotool($"mousemove --window {w} 173 39 click 1")
                Threading.SpinWait.SpinUntil(Function() Read(data, "JutyuDe.txt").Length = 2 AndAlso Read(data, "Jutyu.txt").Length = 1, 30000)
                Assert.Equal({"1       2" & Today.ToString("yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture) & "200001"}, Read(data, "Jutyu.txt"))
                Assert.Equal({"1       1A0000002   250   3       750", "1       2A0000001   120   2       240"}, Read(data, "JutyuDe.txt"))
            End Sub)
    End Sub

    ''' <summary>
    ''' The function keys follow the mode: an order called up from 選's list (F5) is shown in display
    ''' mode, where 更 (F9) turns to update mode (the menus, whose keys these are, take the mode when
    ''' the cursor parks in the framework's hidden box); 個数 changed there is written by 登 (F12).
    ''' </summary>
    <Fact>
    Public Sub OrderCalledUpWithF5IsChangedAfterF9()
        Dim order = "1       1" & Today.ToString("yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture) & "200001"
        WithWindow({order.PadRight(75)}, {"1       1A0000002   250   3       750"},
            Sub(w, data)
                For Each keys In {$"mousemove --window {w} 250 67 click 1 key F5", "key Return", "key F9"}
                    Xdotool(keys)
                    Threading.Thread.Sleep(2000)
                Next
                Xdotool($"mousemove --window {w} 307 147 click 1 key ctrl+a type 5")
                Xdotool("key Tab F12")
                Threading.SpinWait.SpinUntil(Function() Read(data, "JutyuDe.txt").Contains("1       1A0000002   250   5      1250"), 30000)
                Assert.Equal({"1       1A0000002   250   5      1250"}, Read(data, "JutyuDe.txt"))
            End Sub)
    End Sub

    ''' <summary>
    ''' An unknown 発注元コード (999999, not in Hatmt.txt) is refused: Tab from it goes to row 1 only to
    ''' bring the cursor back to it (the header is checked when the cursor leaves it), so 200001 typed
    ''' next takes its place and the order is written with it.
    ''' </summary>
    <Fact>
    Public Sub UnknownOrderingPartyKeepsTheCursorUntilItIsMended()
        WithWindow({}, {},
            Sub(w, data)
                For Each keys In {$"mousemove --window {w} 140 95 click 1 type 999999", "key Tab", "type 200001", "type A0000002", "type 3", "key Tab", "key F12"}
                    Xdotool(keys)
                    Threading.Thread.Sleep(1000)
                Next
                Threading.SpinWait.SpinUntil(Function() Read(data, "JutyuDe.txt").Length = 1, 30000)
                Assert.Equal({"1       1" & Today.ToString("yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture) & "200001"}, Read(data, "Jutyu.txt"))
                Assert.Equal({"1       1A0000002   250   3       750"}, Read(data, "JutyuDe.txt"))
            End Sub)
    End Sub

    <Fact>
    Public Sub OrdersAreAddedUpdatedDeletedAndPagedInJutyuTxt()
        Dim orders = Common.GetType().GetProperty("受注レコード", Flags).GetValue(Common)
        Jutyu.SyveTec.DBMS.TextDBMS.TranStart()
        ' The window's order numbers 1 to 10, kept as it keeps them: text left-aligned in 6.
        For Each code In {"2", "1", "3", "4", "5", "6", "7", "8", "9", "10"}
            Put(orders, "受注コード", code) : Put(orders, "明細数", "0") : Put(orders, "受注日付", "2026/12/15")
            Put(orders, "発注元コード", "100001") : Put(orders, "注釈", code)
            Assert.Equal(0, orders.InsertRecord())
        Next
        Put(orders, "受注コード", "2") : Put(orders, "注釈", "変更")
        Assert.Equal(0, orders.UpdateRecord("2     "))
        Assert.Equal(0, orders.DeleteRecord("3     "))
        Jutyu.SyveTec.DBMS.TextDBMS.TranCommit()
        Dim lines = File.ReadAllLines(Dir & "Jutyu.txt", Text.Encoding.GetEncoding(932))
        Assert.Equal({"1       02026/12/151000011", "10      02026/12/1510000110", "2       02026/12/15100001変更", "4       02026/12/151000014"},
                     lines.Take(4).Select(Function(l) l.TrimEnd()))
        Assert.Equal(9, lines.Length)
        Assert.Equal(0, orders.SelectFirst())
        Assert.Equal(0, orders.SelectNext(Field(orders, "受注コード")))
        Assert.Equal("10    ", Field(orders, "受注コード"))
        Assert.Equal(102, orders.SelectNext("9     "))
        Assert.Equal(0, orders.SelectPrev("10    "))
        Assert.Equal("1     ", Field(orders, "受注コード"))
        ' A new order takes the highest stored code + 1 (受注コード's initial value in append mode),
        ' though the last key is 9.
        Dim codeItem = Activator.CreateInstance(GetType(ItemBase), Flags, Nothing, {fB}, Nothing)
        fB.Mode = FormSuper.MODE_Append
        Assert.Equal("11", Run(Make("受注コード"), "初期値", fB, "", codeItem))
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
    Public Sub ProductCodeMustBeInSyohnAndGivesName()
        Assert.Equal(300, Run(Tables(1), "入力チェック", fB, "Z0000009", "", 0))
        Assert.Equal(0, Run(Tables(1), "入力チェック", fB, "A0000002", "A0000002", 0))
        ' The name is shown, not stored: the window test does not see it.
        Assert.Equal("ノート              ", Run(Make("商品名称"), "派生値", fB, "A0000002"))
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

    ''' <summary>
    ''' Reading on after the order just read, the last one, was deleted finds no more orders; after
    ''' the commit no table takes a change outside a transaction, also JutyuDe.txt's, left unchanged.
    ''' </summary>
    <Fact>
    Public Sub ReadingEndsAtADeletedLastOrderAndCommitEndsTheTransactionOfEveryTable()
        Dim orders = Common.GetType().GetProperty("受注レコード", Flags).GetValue(Common)
        Dim rows = Common.GetType().GetProperty("受注明細レコード", Flags).GetValue(Common)
        Jutyu.SyveTec.DBMS.TextDBMS.TranStart()
        For Each code In {"1", "2"}
            Put(orders, "受注コード", code) : Put(orders, "明細数", "0") : Put(orders, "受注日付", "2026/12/15")
            Put(orders, "発注元コード", "100001") : Put(orders, "注釈", "")
            Assert.Equal(0, orders.InsertRecord())
        Next
        orders.SetCursorForAllRecords()
        Assert.Equal(0, orders.ReadSequential())
        Assert.Equal(0, orders.ReadSequential())
        Assert.Equal(0, orders.DeleteRecord("2     "))
        Jutyu.SyveTec.DBMS.TextDBMS.TranCommit()
        Assert.Equal(-1, orders.ReadSequential())
        Put(rows, "受注コード", "1") : Put(rows, "明細番号", "1")
        Assert.Throws(Of WorkFrameException)(Function() rows.InsertRecord())
    End Sub
End Class
