Imports TanMasterMntApp
Imports LansaTix.WorkFrame
Imports Xunit

''' <summary>
''' The staff master screen (Fr_TanMasterMnt, TanMasterMnt.exe) as its users work it: values keyed
''' into its items, its buttons clicked, its messages read; the central piece runs in CentralHost's
''' server and writes 従業員マスタ of the README's database. Codes 80xx are these tests' own.
''' </summary>
<Collection("Screens")>
Public Class TanMasterMntTests
    ''' <summary>The staff member of code, Nothing when there is none.</summary>
    Private Shared Function Staff(code As Integer) As Hanbai.従業員マスタ
        Dim t As New Hanbai.従業員マスタ(Db)
        Return If(t.FetchQuick(New WrpInteger(code)), t, Nothing)
    End Function

    Private Shared Sub Seed(code As Integer, name As String)
        Staff(code)?.Delete()
        Dim t As New Hanbai.従業員マスタ(Db)
        t.Data.Set従業員コード(New WrpInteger(code))
        t.Data.Set従業員氏名(name)
        t.Data.Set従業員氏名カナ("ｶﾅ")
        t.Insert()
    End Sub

    ''' <summary>Opens the screen; it starts in append mode with the cursor on 従業員コード.</summary>
    Private Shared Function Open() As Fr_TanMasterMnt
        Dim f As New Fr_TanMasterMnt()
        f.Show()
        Pump(3000)
        Return f
    End Function

    ''' <summary>Opens the screen in select mode with code keyed in: its record is shown.</summary>
    Private Shared Function OpenAt(code As Integer) As Fr_TanMasterMnt
        Dim f = Open()
        Click(f, "Cm_SelectCm")
        KeyIn(f, "Hd_従業員コード", code.ToString())
        Return f
    End Function

    ''' <summary>Enter on the last item of a new record executes it (APPEND, answered OK).</summary>
    <Fact>
    Public Sub AppendWritesTheKeyedStaff()
        Staff(8001)?.Delete()
        RunOnUi(Sub()
                    Dim f = Open()
                    KeyIn(f, "Hd_従業員コード", "8001")
                    KeyIn(f, "Tl_従業員氏名", "山田太郎")
                    KeyIn(f, "Tl_従業員氏名カナ", "ﾔﾏﾀﾞ ﾀﾛｳ")
                    PutAway(f)
                End Sub)
        Dim t = Staff(8001)
        Assert.Equal("山田太郎", t.Data.Get従業員氏名)
        Assert.Equal("ﾔﾏﾀﾞ ﾀﾛｳ", t.Data.Get従業員氏名カナ)
    End Sub

    <Fact>
    Public Sub SelectedStaffIsShownAndUpdated()
        Seed(8002, "旧名")
        RunOnUi(Sub()
                    Dim f = OpenAt(8002)
                    Assert.Equal("旧名", Shown(f, "Tl_従業員氏名"))
                    KeyIn(f, "Tl_従業員氏名", "新名")
                    Click(f, "Cm_Execute")
                    PutAway(f)
                End Sub)
        Assert.Equal("新名", Staff(8002).Data.Get従業員氏名)
    End Sub

    <Fact>
    Public Sub SelectedStaffIsDeleted()
        Seed(8003, "消す")
        RunOnUi(Sub()
                    Dim f = OpenAt(8003)
                    Click(f, "Cm_DeleteCm")
                    PutAway(f)
                End Sub)
        Assert.Null(Staff(8003))
    End Sub

    <Fact>
    Public Sub NavigationFollowsTheCodes()
        For Each code In {8004, 8005, 8006}
            Seed(code, "N" & code)
        Next
        Dim codes = Hanbai.従業員コードSListModel.CreateModel(Db.GetConnection())
        RunOnUi(Sub()
                    Dim f = OpenAt(8005)
                    Click(f, "Cm_NextCm")
                    Assert.Equal("8006", Shown(f, "Hd_従業員コード"))
                    Click(f, "Cm_Prev")
                    Click(f, "Cm_Prev")
                    Assert.Equal("N8004", Shown(f, "Tl_従業員氏名"))
                    Click(f, "Cm_First")
                    Assert.Equal(codes(0).Substring(0, 4).Trim(), Shown(f, "Hd_従業員コード"))
                    Click(f, "Cm_Last")
                    Assert.Equal(codes(codes.Length - 1).Substring(0, 4).Trim(), Shown(f, "Hd_従業員コード"))
                    PutAway(f)
                End Sub)
    End Sub

    ''' <summary>候補 on 従業員コード lists 従業員マスタ; the pick (its first row) is the key, and its record is shown.</summary>
    <Fact>
    Public Sub ListFillsTheCodeAndShowsItsRecord()
        Seed(8007, "候補")
        Dim first = Hanbai.従業員コードSListModel.CreateModel(Db.GetConnection())(0)
        RunOnUi(Sub()
                    Dim f = Open()
                    Click(f, "Cm_SelectCm")
                    f.Controls.Find("Hd_従業員コード", True)(0).Focus()
                    Pump(300)
                    Click(f, "Cm_SList")
                    Assert.Equal(first.Substring(0, 4).Trim(), Shown(f, "Hd_従業員コード"))
                    Assert.Equal(first.Substring(5).Trim(), Shown(f, "Tl_従業員氏名"))
                    PutAway(f)
                End Sub)
    End Sub

    ''' <summary>
    ''' The key check (MainKeyItem.CheckExist through TanMasterMnt_従業員コード_Check): a code that
    ''' exists is refused in append mode (1), one that does not in select mode (2); the cursor stays.
    ''' </summary>
    <Theory>
    <InlineData(True, "追加しようとしたデータは既に存在します。")>
    <InlineData(False, "指定されたデータは見つかりませんでした。")>
    Public Sub KeyCheckRefusesWithItsMessage(append As Boolean, message As String)
        Seed(8008, "有る")
        Staff(8009)?.Delete()
        RunOnUi(Sub()
                    Dim f = Open()
                    If Not append Then Click(f, "Cm_SelectCm")
                    KeyIn(f, "Hd_従業員コード", If(append, "8008", "8009"))
                    Assert.Equal(message, f.Tx_Message.Text.Trim())
                    Assert.Equal("Hd_従業員コード", f.ActiveControl.Name)
                    PutAway(f)
                End Sub)
    End Sub

    ''' <summary>The code is 4 digits, 9999 at most (its item definition): of a longer entry the last 4 are kept.</summary>
    <Fact>
    Public Sub CodeKeepsFourDigits()
        RunOnUi(Sub()
                    Dim f = Open()
                    KeyIn(f, "Hd_従業員コード", "12345")
                    Assert.Equal("2345", Shown(f, "Hd_従業員コード"))
                    PutAway(f)
                End Sub)
    End Sub
End Class
