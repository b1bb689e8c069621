Imports System.IO
Imports System.Linq
Imports TokMasterMntApp
Imports Xunit

''' <summary>
''' The customer master screen (Fr_TokMasterMnt, TokMasterMntLcl) as its users work it: values keyed
''' into its items, its buttons clicked, its messages read; the central piece runs in CentralHost's
''' server and writes 得意先マスタ of the README's database. Codes K00000xx are these tests' own.
''' </summary>
<Collection("Screens")>
Public Class TokMasterMntTests
    ''' <summary>The customer of code, Nothing when there is none.</summary>
    Private Shared Function Customer(code As String) As Hanbai.得意先マスタ
        Dim t As New Hanbai.得意先マスタ(Db)
        Return If(t.FetchQuick(code), t, Nothing)
    End Function

    Private Shared Sub Seed(code As String, name As String)
        Customer(code)?.Delete()
        Dim t As New Hanbai.得意先マスタ(Db)
        t.Data.Set得意先コード(code)
        t.Data.Set得意先名称(name)
        t.Insert()
    End Sub

    ''' <summary>Opens the screen; it starts in append mode with the cursor on 得意先コード.</summary>
    Private Shared Function Open() As Fr_TokMasterMnt
        Dim f As New Fr_TokMasterMnt()
        f.Show()
        Pump(3000)
        Return f
    End Function

    <Fact>
    Public Sub AppendWritesTheKeyedCustomer()
        Customer("K0000001")?.Delete()
        RunOnUi(Sub()
                    Dim f = Open()
                    KeyIn(f, "Hd_得意先コード", "K0000001")
                    KeyIn(f, "Tl_得意先名称", "ケー商事")
                    KeyIn(f, "Tl_郵便番号", "123-4567")
                    KeyIn(f, "Tl_締日", "20")
                    Click(f, "Cm_Execute")
                    PutAway(f)
                End Sub)
        Dim t = Customer("K0000001")
        Assert.Equal("ケー商事", t.Data.Get得意先名称)
        Assert.Equal("123-4567", t.Data.Get郵便番号)
        Assert.Equal(20, t.Data.Get締日.IntegerV)
    End Sub

    <Fact>
    Public Sub SelectedCustomerIsUpdated()
        Seed("K0000002", "旧名")
        RunOnUi(Sub()
                    Dim f = Open()
                    Click(f, "Cm_SelectCm")
                    KeyIn(f, "Hd_得意先コード", "K0000002")
                    Assert.Equal("旧名", Shown(f, "Tl_得意先名称"))
                    KeyIn(f, "Tl_得意先名称", "新名")
                    Click(f, "Cm_Execute")
                    PutAway(f)
                End Sub)
        Assert.Equal("新名", Customer("K0000002").Data.Get得意先名称)
    End Sub

    <Fact>
    Public Sub SelectedCustomerIsDeleted()
        Seed("K0000003", "消す")
        RunOnUi(Sub()
                    Dim f = Open()
                    Click(f, "Cm_SelectCm")
                    KeyIn(f, "Hd_得意先コード", "K0000003")
                    Click(f, "Cm_DeleteCm")
                    PutAway(f)
                End Sub)
        Assert.Null(Customer("K0000003"))
    End Sub

    <Fact>
    Public Sub NextAndPreviousFollowTheCodes()
        For Each code In {"K0000004", "K0000005", "K0000006"}
            Seed(code, code)
        Next
        RunOnUi(Sub()
                    Dim f = Open()
                    Click(f, "Cm_SelectCm")
                    KeyIn(f, "Hd_得意先コード", "K0000005")
                    Click(f, "Cm_NextCm")
                    Assert.Equal("K0000006", Shown(f, "Hd_得意先コード"))
                    Click(f, "Cm_Prev")
                    Click(f, "Cm_Prev")
                    Assert.Equal("K0000004", Shown(f, "Tl_得意先名称"))
                    PutAway(f)
                End Sub)
    End Sub

    ''' <summary>候補 on 担当者コード lists 従業員マスタ; the pick (its first row) is the item's value.</summary>
    <Fact>
    Public Sub StaffListFillsTheStaffCode()
        Dim staff As New Hanbai.従業員マスタ(Db)
        If Not staff.FetchQuick(New LansaTix.WorkFrame.WrpInteger(9901)) Then
            staff.Data.Set従業員コード(New LansaTix.WorkFrame.WrpInteger(9901))
            staff.Data.Set従業員氏名("担当者")
            staff.Insert()
        End If
        Dim first = Hanbai.従業員コードSListModel.CreateModel(Db.GetConnection())
        RunOnUi(Sub()
                    Dim f = Open()
                    KeyIn(f, "Hd_得意先コード", "K0000007")
                    f.Controls.Find("Tl_従業員コード", True)(0).Focus()
                    Pump(300)
                    Click(f, "Cm_SList")
                    Assert.Equal(first(0).Substring(0, 4).Trim(), Shown(f, "Tl_従業員コード"))
                    PutAway(f)
                End Sub)
    End Sub

    ''' <summary>マスタ保守 on 担当者コード starts the staff master, TanMasterMnt with this program's suffix.</summary>
    <Fact>
    Public Sub MasterOfStaffCodeStartsTanMasterMnt()
        Dim exe = "TanMasterMnt" & SyveTec.AppLauncher.GetSufix() & ".exe"
        ' AppLauncher starts it from the current folder, where TanMasterMntLcl is built: a copy under
        ' the name asked for (it stays open, waiting on its CentralMain, until it is killed).
        Dim standIn = Not File.Exists(exe)
        If standIn Then
            File.Copy("TanMasterMntLcl.exe", exe)
            File.Copy("TanMasterMntLcl.exe.config", exe & ".config", True)
        End If
        Dim started As Process = Nothing
        Try
            RunOnUi(Sub()
                        Dim f = Open()
                        KeyIn(f, "Hd_得意先コード", "K0000008")
                        f.Controls.Find("Tl_従業員コード", True)(0).Focus()
                        Pump(300)
                        f.Menu.MenuItems.Cast(Of MenuItem).SelectMany(Function(m) m.MenuItems.Cast(Of MenuItem)).First(Function(m) m.Text.StartsWith("マスタ保守")).PerformClick()
                        Threading.SpinWait.SpinUntil(Function()
                                                         started = Process.GetProcesses().FirstOrDefault(Function(p) CmdLine(p).Split(ChrW(0)).Any(Function(a) Path.GetFileName(a) = exe))
                                                         Return started IsNot Nothing
                                                     End Function, 5000)
                        PutAway(f)
                    End Sub)
            Assert.NotNull(started)
        Finally
            If started IsNot Nothing AndAlso Not started.HasExited Then started.Kill()
            If standIn Then
                File.Delete(exe)
                File.Delete(exe & ".config")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The one-character items (ランク, 税期間区分, 税端数桁区分, 税端数処理区分) typed and left with a
    ''' mouse click on the next item, no Enter: 実行 stores what they show.
    ''' </summary>
    <Fact>
    Public Sub OneCharacterItemsLeftByAClickAreStored()
        Customer("K0000010")?.Delete()
        RunOnUi(Sub()
                    Dim f = Open()
                    KeyIn(f, "Hd_得意先コード", "K0000010")
                    KeyIn(f, "Tl_得意先名称", "一字")
                    TypeThenClick(f, "Tl_ランク", "B", "Tl_締日")
                    TypeThenClick(f, "Tl_税期間区分", "1", "Tl_税端数桁区分")
                    TypeThenClick(f, "Tl_税端数桁区分", "2", "Tl_税端数処理区分")
                    TypeThenClick(f, "Tl_税端数処理区分", "3", "Tl_支払日")
                    Click(f, "Cm_Execute")
                    PutAway(f)
                End Sub)
        Dim d = Customer("K0000010").Data
        Assert.Equal("B", d.Getランク)
        Assert.Equal(1, d.Get税期間区分.IntegerV)
        Assert.Equal(2, d.Get税端数桁区分.IntegerV)
        Assert.Equal(3, d.Get税端数処理区分.IntegerV)
    End Sub

    ''' <summary>
    ''' Types text into the control named name key by key (the key-down, character and key-up
    ''' messages a keyboard gives it), then leaves it with a left click on the control named clicked.
    ''' </summary>
    Private Shared Sub TypeThenClick(f As Form, name As String, text As String, clicked As String)
        Dim c = f.Controls.Find(name, True)(0)
        c.Focus()
        Pump(200)
        For Each ch In text
            Send(c, &H100, AscW(Char.ToUpper(ch)))
            Send(c, &H102, AscW(ch))
            Send(c, &H101, AscW(Char.ToUpper(ch)))
        Next
        Pump(300)
        Dim target = f.Controls.Find(clicked, True)(0)
        Send(target, &H201, 1, &H20002)
        Send(target, &H202, 0, &H20002)
        Pump(500)
    End Sub

    Private Shared Sub Send(c As Control, msg As Integer, wParam As Integer, Optional lParam As Integer = 1)
        Dim m = Message.Create(c.Handle, msg, New IntPtr(wParam), New IntPtr(lParam))
        GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {m})
    End Sub

    Private Shared Function CmdLine(p As Process) As String
        Try
            Return File.ReadAllText("/proc/" & p.Id & "/cmdline")
        Catch ex As IOException
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' The checks of a new customer's items: the message of the error and the cursor kept on the
    ''' item (得意先コード 10110, 郵便番号 10100, 締日 50, 税端数処理区分 10030, 税端数桁区分 10020).
    ''' </summary>
    <Theory>
    <InlineData("Hd_得意先コード", "12345678", "得意先コードは英字 1桁 + 数字 7桁で構成して下さい。")>
    <InlineData("Tl_郵便番号", "1234567", "郵便番号が正しくありません。")>
    <InlineData("Tl_締日", "45", "日が正しくありません。")>
    <InlineData("Tl_税端数処理区分", "4", "消費税端数処理区分が正しくありません。")>
    <InlineData("Tl_税端数桁区分", "5", "消費税端数処理桁が正しくありません。")>
    Public Sub WrongValueIsRefusedWithItsMessage(item As String, value As String, message As String)
        RunOnUi(Sub()
                    Dim f = Open()
                    If item <> "Hd_得意先コード" Then KeyIn(f, "Hd_得意先コード", "K0000009")
                    KeyIn(f, item, value)
                    Assert.Equal(message, f.Tx_Message.Text.Trim())
                    Assert.Equal(item, f.ActiveControl.Name)
                    PutAway(f)
                End Sub)
    End Sub
End Class
