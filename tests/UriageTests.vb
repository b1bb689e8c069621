Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The sales slip Uriage as its users run it: the local form UriageApp.Fr_Uriage (028) with its
''' central half UriageCnt (026), which CentralHost's Communicator loads, on the database of
''' tests/App.config. Values are typed into the form's boxes, commands are its buttons and menus.
''' The slips are written in the Japanese date format (README "Database"): CentralHost runs in ja-JP.
''' </summary>
Public Class UriageTests

    Shared Sub New()
        Sql("DELETE FROM 得意先マスタ WHERE 得意先コード='U0000001'")
        Sql("INSERT INTO 得意先マスタ (得意先コード,得意先名称,ランク,税期間区分,税端数桁区分,税端数処理区分,締日,支払月区分,支払日) " &
            "VALUES ('U0000001','売上商事','B',3,1,1,20,1,10)")
        Sql("DELETE FROM 商品マスタ WHERE 商品コード IN ('UR000001','UR000002')")
        Sql("INSERT INTO 商品マスタ (商品コード,商品名称,単位,税率コード,数量入力可否区分,単価A,単価B,単価C) " &
            "VALUES ('UR000001','売上用品','個',1,1,100,90,80), ('UR000002','売上部品','箱',1,1,200,150,120)")
    End Sub

    ''' <summary>Stores slip no of customer U0000001, one row of 2 x UR000001 and one of 1 x UR000002.</summary>
    Private Shared Sub StoreSlip(no As Integer)
        Sql("DELETE FROM 売上明細 WHERE 売上伝票番号=" & no)
        Sql("DELETE FROM 売上伝票 WHERE 売上伝票番号=" & no)
        Sql("INSERT INTO 売上伝票 VALUES (" & no & ",'2026-12-01',11,'U0000001','')")
        Sql("INSERT INTO 売上明細 VALUES (" & no & ",1,'UR000001',2,90,180), (" & no & ",2,'UR000002',1,150,150)")
    End Sub

    ''' <summary>Whether the item at index is in error (its check failed), as the form colours it.</summary>
    Private Shared Function Failed(f As UriageApp.Fr_Uriage, index As Integer) As Boolean
        Return f.getFormBase().getItemBase(New LansaTix.WorkFrame.IntegerHdTl(index)).StatusC = LansaTix.WorkFrame.ItemSuper.STATUS_Error
    End Function

    ''' <summary>Opens the slip form (it starts in append mode) and runs body with it.</summary>
    Private Shared Sub WithSlip(body As Action(Of UriageApp.Fr_Uriage))
        RunOnUi(
            Sub()
                Dim f As New UriageApp.Fr_Uriage()
                f.Show()
                Pump(3000)
                Try
                    body(f)
                Finally
                    PutAway(f)
                End Try
            End Sub)
    End Sub

    ''' <summary>Lets the form work until done holds (the central half writes the database), 10 s at most.</summary>
    Private Shared Sub PumpUntil(done As Func(Of Boolean))
        Dim t = Environment.TickCount
        While Not done() AndAlso Environment.TickCount - t < 10000
            Pump(200)
        End While
    End Sub

    ''' <summary>Calls slip no up in select mode (F9).</summary>
    Private Shared Sub CallUp(f As Form, no As String)
        Click(f, "Cm_SelectCm")
        KeyIn(f, "Hd_売上伝票番号", no)
    End Sub

    Private Shared Sub Menu(f As Form, caption As String)
        f.Menu.MenuItems.Cast(Of MenuItem).SelectMany(Function(m) m.MenuItems.Cast(Of MenuItem)).
            First(Function(m) m.Text.StartsWith(caption)).PerformClick()
        Pump(1000)
    End Sub

    ''' <summary>Types text on the keyboard (xdotool, into the form's window), through the framework's key handling.</summary>
    Private Shared Sub TypeKeys(f As Form, text As String)
        Using p = Process.Start(New ProcessStartInfo("xdotool", "type --window " & f.Handle.ToInt64() & " --delay 150 " & text) With {.UseShellExecute = False})
            While Not p.HasExited
                Pump(100)
            End While
        End Using
        Pump(1000)
    End Sub

    <Fact>
    Public Sub SlipNumberIsTheNumberingMastersNextNumber()
        Sql("UPDATE 自動採番マスタ SET 次番号=41 WHERE 採番コード=1")
        Sql("DELETE FROM 売上伝票 WHERE 売上伝票番号=42")
        WithSlip(Sub(f)
                     KeyIn(f, "Hd_売上伝票番号", "")
                     Assert.Equal("42", Shown(f, "Hd_売上伝票番号"))
                 End Sub)
        Assert.Equal("42", Query("SELECT CAST(次番号 AS CHAR) FROM 自動採番マスタ WHERE 採番コード=1"))
    End Sub

    <Fact>
    Public Sub SlipKindShowsItsName()
        WithSlip(Sub(f)
                     Assert.Equal("11", Shown(f, "Hd_伝票区分"))
                     KeyIn(f, "Hd_伝票区分", "13")
                     Assert.Equal("値引", Shown(f, "Hd_伝票区分名称"))
                 End Sub)
    End Sub

    <Fact>
    Public Sub CustomerBringsNameRankTaxSettingsAndPaymentDate()
        WithSlip(Sub(f)
                     Assert.Equal(Date.Today.ToString("yyyy-MM-dd"), Shown(f, "Hd_伝票日付"))
                     KeyIn(f, "Hd_伝票日付", "2026-12-25")
                     KeyIn(f, "Hd_得意先コード", "U0000001")
                     Assert.Equal({"売上商事", "B", "明細単位", "1円単位", "切り捨て"},
                                  {Shown(f, "Hd_得意先名称"), Shown(f, "Hd_ランク"), Shown(f, "Hd_税期間区分名称"), Shown(f, "Hd_税端数桁区分名称"), Shown(f, "Hd_税端数処理区分名称")})
                     ' After the closing day 20, paid on the 10th of the second month.
                     Assert.Equal("2027-02-10", Shown(f, "Hd_支払予定日"))
                 End Sub)
    End Sub

    <Fact>
    Public Sub ProductBringsUnitNameRankPriceAmountAndTax()
        WithSlip(Sub(f)
                     KeyIn(f, "Hd_売上伝票番号", "")
                     KeyIn(f, "Hd_得意先コード", "U0000001")
                     KeyIn(f, "Bd_商品コード_0", "UR000001")
                     Assert.Equal({"1", "売上用品", "個", "90.00"}, {Shown(f, "Bd_行番号_0"), Shown(f, "Bd_商品名称_0"), Shown(f, "Bd_単位_0"), Shown(f, "Bd_売上単価_0")})
                     KeyIn(f, "Bd_売上数量_0", "3")
                     ' 3 x 90, and 5 % tax of it rounded down; the totals of the slip.
                     Assert.Equal({"270", "13", "270", "13"}, {Shown(f, "Bd_売上金額_0"), Shown(f, "Bd_消費税額_0"), Shown(f, "Tl_合計売上金額"), Shown(f, "Tl_合計消費税額")})
                 End Sub)
    End Sub

    ''' <summary>
    ''' 12 columns of amount stay on the box's one line, also in the wider font the Japanese desktop
    ''' (README: LANG=ja_JP.UTF-8) draws the designer's ＭＳ ゴシック with.
    ''' </summary>
    <Fact>
    Public Sub AmountsAndTotalsShowOnTheirBoxesLine()
        WithSlip(Sub(f)
                     Dim boxes = {"Bd_売上金額_0", "Bd_消費税額_0", "Tl_合計売上金額", "Tl_合計消費税額"}.Select(Function(n) CType(f.Controls.Find(n, True)(0), TextBox)).ToArray()
                     For Each b In boxes
                         b.Font = New Drawing.Font("IPAGothic", b.Font.Size)
                     Next
                     KeyIn(f, "Hd_売上伝票番号", "")
                     KeyIn(f, "Hd_得意先コード", "U0000001")
                     KeyIn(f, "Bd_商品コード_0", "UR000001")
                     KeyIn(f, "Bd_売上数量_0", "12")
                     Assert.Equal({"1,080", "54", "1,080", "54"}, boxes.Select(Function(b) b.Text.Trim()))
                     Assert.All(boxes, Sub(b) Assert.Equal(b.GetLineFromCharIndex(0), b.GetLineFromCharIndex(b.TextLength - 1)))
                 End Sub)
    End Sub

    <Fact>
    Public Sub ExecuteAppendsTheSlipAndItsRows()
        Sql("UPDATE 自動採番マスタ SET 次番号=500 WHERE 採番コード=1")
        Sql("DELETE FROM 売上明細 WHERE 売上伝票番号=501")
        Sql("DELETE FROM 売上伝票 WHERE 売上伝票番号=501")
        WithSlip(Sub(f)
                     KeyIn(f, "Hd_売上伝票番号", "")
                     KeyIn(f, "Hd_伝票区分", "11")
                     KeyIn(f, "Hd_伝票日付", "2026-12-01")
                     KeyIn(f, "Hd_得意先コード", "U0000001")
                     KeyIn(f, "Bd_商品コード_0", "UR000001")
                     KeyIn(f, "Bd_売上数量_0", "3")
                     Click(f, "Cm_Execute")
                     PumpUntil(Function() Query("SELECT CAST(COUNT(*) AS CHAR) FROM 売上明細 WHERE 売上伝票番号=501") = "1")
                 End Sub)
        Assert.Equal("2026-12-01|11|U0000001", Query("SELECT CONCAT_WS('|',伝票日付,取引区分,得意先コード) FROM 売上伝票 WHERE 売上伝票番号=501"))
        Assert.Equal("1|UR000001|3.000|90.000|270.000", Query("SELECT CONCAT_WS('|',行番号,商品コード,売上数量,売上単価,売上金額) FROM 売上明細 WHERE 売上伝票番号=501"))
    End Sub

    <Fact>
    Public Sub SelectShowsTheSlipAndExecuteRewritesItsRows()
        StoreSlip(9101)
        WithSlip(Sub(f)
                     CallUp(f, "9101")
                     Assert.Equal({"売上商事", "UR000001", "180", "UR000002", "330"},
                                  {Shown(f, "Hd_得意先名称"), Shown(f, "Bd_商品コード_0"), Shown(f, "Bd_売上金額_0"), Shown(f, "Bd_商品コード_1"), Shown(f, "Tl_合計売上金額")})
                     Click(f, "Cm_UpdateC")
                     KeyIn(f, "Bd_売上数量_0", "4")
                     Click(f, "Cm_Execute")
                     PumpUntil(Function() Query("SELECT CAST(売上数量 AS CHAR) FROM 売上明細 WHERE 売上伝票番号=9101 AND 行番号=1") = "4.000")
                 End Sub)
        Assert.Equal("4.000|360.000", Query("SELECT CONCAT_WS('|',売上数量,売上金額) FROM 売上明細 WHERE 売上伝票番号=9101 AND 行番号=1"))
        Assert.Equal("2", Query("SELECT CAST(COUNT(*) AS CHAR) FROM 売上明細 WHERE 売上伝票番号=9101"))
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheSlipAndItsRows()
        StoreSlip(9102)
        WithSlip(Sub(f)
                     CallUp(f, "9102")
                     Click(f, "Cm_DeleteCm")
                     PumpUntil(Function() Query("SELECT CAST(COUNT(*) AS CHAR) FROM 売上伝票 WHERE 売上伝票番号=9102") = "0")
                 End Sub)
        Assert.Equal("0|0", Query("SELECT CONCAT_WS('|',(SELECT COUNT(*) FROM 売上伝票 WHERE 売上伝票番号=9102),(SELECT COUNT(*) FROM 売上明細 WHERE 売上伝票番号=9102))"))
    End Sub

    <Fact>
    Public Sub NavigationWalksTheSlipsInNumberOrder()
        StoreSlip(9103)
        StoreSlip(9104)
        WithSlip(Sub(f)
                     CallUp(f, "9103")
                     Click(f, "Cm_NextCm")
                     Assert.Equal("9104", Shown(f, "Hd_売上伝票番号"))
                     Click(f, "Cm_Prev")
                     Assert.Equal("9103", Shown(f, "Hd_売上伝票番号"))
                     Click(f, "Cm_Last")
                     Assert.Equal(Query("SELECT CAST(MAX(売上伝票番号) AS CHAR) FROM 売上伝票"), Shown(f, "Hd_売上伝票番号"))
                     Click(f, "Cm_First")
                     Assert.Equal(Query("SELECT CAST(MIN(売上伝票番号) AS CHAR) FROM 売上伝票"), Shown(f, "Hd_売上伝票番号"))
                 End Sub)
    End Sub

    <Fact>
    Public Sub RowsAreDeletedRestoredAndInserted()
        StoreSlip(9105)
        WithSlip(Sub(f)
                     CallUp(f, "9105")
                     Click(f, "Cm_UpdateC")
                     f.Controls.Find("Bd_商品コード_0", True)(0).Focus()
                     Pump(500)
                     Menu(f, "明細行削除")
                     Assert.Equal({"UR000002", ""}, {Shown(f, "Bd_商品コード_0"), Shown(f, "Bd_商品コード_1")})
                     Menu(f, "明細行復元")
                     Assert.Equal({"UR000001", "UR000002"}, {Shown(f, "Bd_商品コード_0"), Shown(f, "Bd_商品コード_1")})
                     Menu(f, "明細行挿入")
                     Assert.Equal({"", "UR000001", "UR000002"}, {Shown(f, "Bd_商品コード_0"), Shown(f, "Bd_商品コード_1"), Shown(f, "Bd_商品コード_2")})
                 End Sub)
    End Sub

    <Fact>
    Public Sub InsertedRowIsNumberedAndExecuteSavesTheRowsRenumbered()
        StoreSlip(9108)
        WithSlip(Sub(f)
                     CallUp(f, "9108")
                     Click(f, "Cm_UpdateC")
                     f.Controls.Find("Bd_商品コード_1", True)(0).Focus()
                     Pump(500)
                     Menu(f, "明細行挿入")
                     KeyIn(f, "Bd_商品コード_1", "UR000001")
                     KeyIn(f, "Bd_売上数量_1", "3")
                     Assert.Equal({"1", "2", "3", "4"}, Enumerable.Range(0, 4).Select(Function(i) Shown(f, "Bd_行番号_" & i)))
                     Click(f, "Cm_Execute")
                     PumpUntil(Function() Query("SELECT CAST(COUNT(*) AS CHAR) FROM 売上明細 WHERE 売上伝票番号=9108") = "3")
                 End Sub)
        Assert.Equal("1|UR000001|2.000,2|UR000001|3.000,3|UR000002|1.000",
                     Query("SELECT GROUP_CONCAT(CONCAT_WS('|',行番号,商品コード,売上数量) ORDER BY 行番号) FROM 売上明細 WHERE 売上伝票番号=9108"))
    End Sub

    <Fact>
    Public Sub SlipNumberListFillsTheFirstSlip()
        StoreSlip(9106)
        WithSlip(Sub(f)
                     Click(f, "Cm_SelectCm")
                     f.Controls.Find("Hd_売上伝票番号", True)(0).Focus()
                     Pump(1000)
                     Click(f, "Cm_SList")
                     Pump(1000)
                     Assert.Equal(Query("SELECT CAST(MIN(売上伝票番号) AS CHAR) FROM 売上伝票"), Shown(f, "Hd_売上伝票番号"))
                 End Sub)
    End Sub

    <Fact>
    Public Sub SlipKindOutsideItsCodesIsRefused()
        WithSlip(Sub(f)
                     KeyIn(f, "Hd_伝票区分", "99")
                     Assert.True(Failed(f, 1))
                     Assert.Equal("取引区分が正しくありません。", Shown(f, "Tx_Message"))
                 End Sub)
    End Sub

    <Fact>
    Public Sub SlipDateMustBeADate()
        WithSlip(Sub(f)
                     KeyIn(f, "Hd_伝票日付", "2026-13-45")
                     Assert.True(Failed(f, 3))
                     Assert.Equal("日付形式が正しくありません。", Shown(f, "Tx_Message"))
                 End Sub)
    End Sub

    <Fact>
    Public Sub SlipDateTakesTypedDigitsPastItsSeparators()
        WithSlip(Sub(f)
                     f.Controls.Find("Hd_伝票日付", True)(0).Focus()
                     Pump(500)
                     TypeKeys(f, "20240229")
                     Assert.Equal("2024-02-29", Shown(f, "Hd_伝票日付"))
                 End Sub)
    End Sub

    <Fact>
    Public Sub PaymentDayPastTheMonthsEndGivesItsLastDay()
        Assert.Equal("2026-04-30", New Uriage().支払予定日_DerivedLC("2026-04-10", 20, 0, 31))
    End Sub

    <Fact>
    Public Sub RankMustBeAToC()
        Assert.Equal(Hanbai.Item.ランク.WRONG_RANK, New Hanbai.Item.ランク().CheckLC("X"))
        Assert.Equal(0, New Hanbai.Item.ランク().CheckLC("C"))
    End Sub

    <Fact>
    Public Sub UnknownCustomerIsRefused()
        WithSlip(Sub(f)
                     KeyIn(f, "Hd_得意先コード", "U9999999")
                     Assert.True(Failed(f, 4))
                     Assert.Equal("得意先コードが見つかりませんでした。", Shown(f, "Tx_Message"))
                 End Sub)
    End Sub

    <Fact>
    Public Sub UnknownProductIsRefused()
        WithSlip(Sub(f)
                     KeyIn(f, "Hd_売上伝票番号", "")
                     KeyIn(f, "Hd_得意先コード", "U0000001")
                     KeyIn(f, "Bd_商品コード_0", "UR999999")
                     Assert.True(Failed(f, 18))
                     Assert.Equal("商品コードが見つかりませんでした。", Shown(f, "Tx_Message"))
                 End Sub)
    End Sub

    <Fact>
    Public Sub ExistingSlipNumberCannotBeAppended()
        StoreSlip(9107)
        WithSlip(Sub(f)
                     KeyIn(f, "Hd_売上伝票番号", "9107")
                     Assert.True(Failed(f, 0))
                     Assert.Equal("この伝票番号の伝票は既に存在します。", Shown(f, "Tx_Message"))
                 End Sub)
    End Sub

    <Fact>
    Public Sub SelectNeedsTheNumberOfAStoredSlip()
        Sql("DELETE FROM 売上伝票 WHERE 売上伝票番号=9999")
        WithSlip(Sub(f)
                     CallUp(f, "")
                     Assert.Equal("伝票番号を入力して下さい。", Shown(f, "Tx_Message"))
                     KeyIn(f, "Hd_売上伝票番号", "9999")
                     Assert.True(Failed(f, 0))
                     Assert.Equal("この伝票番号の伝票は見つかりませんでした。", Shown(f, "Tx_Message"))
                 End Sub)
    End Sub

    ''' <summary>
    ''' 選択 puts the cursor back in 伝票番号, where it was (the framework moves it there through its
    ''' hidden box): a number typed on the keyboard goes into 伝票番号.
    ''' </summary>
    <Fact>
    Public Sub NumberTypedAfterSelectGoesIntoTheSlipNumber()
        WithSlip(Sub(f)
                     Click(f, "Cm_SelectCm")
                     TypeKeys(f, "9105")
                     Assert.Equal("9105", Shown(f, "Hd_売上伝票番号"))
                 End Sub)
    End Sub

    <Fact>
    Public Sub NumberingWithoutItsRowGivesNoNumber()
        Sql("DELETE FROM 自動採番マスタ WHERE 採番コード=1")
        Try
            WithSlip(Sub(f)
                         KeyIn(f, "Hd_売上伝票番号", "")
                         Assert.True(Failed(f, 0))
                         Assert.Equal("伝票番号を採番できませんでした。", Shown(f, "Tx_Message"))
                     End Sub)
        Finally
            Sql("INSERT INTO 自動採番マスタ VALUES (1, 600, '売上伝票番号')")
        End Try
    End Sub
End Class
