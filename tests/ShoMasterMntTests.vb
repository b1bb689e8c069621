Imports System.Reflection
Imports System.Windows.Forms
Imports ShoMasterMntApp
Imports Xunit

''' <summary>
''' The product master (商品マスタ保守: 001 with 008) as its users run it: its form under the tests'
''' Xvfb, values typed into its items and Enter pressed on them, its command buttons clicked. Its
''' central half runs in this process behind the tests' CentralHost. The program ends the
''' process when its form closes (Ae_MsgL0.AE_Exit), so a test hides the form and ends its central
''' session as CentralMain's kill does.
''' </summary>
Public Class ShoMasterMntTests
    Implements IDisposable

    Private ReadOnly Form As New Fr_ShoMasterMnt()
    Private ReadOnly Answer As New Timer With {.Interval = 100}
    Private ReadOnly Boxes As New List(Of String)
    ''' <summary>What a test picks in a candidate list: the row starting with this code.</summary>
    Private Pick As String

    Public Sub New()
        CentralHost.Start()
        Sql("DELETE FROM 商品マスタ WHERE 商品コード LIKE 'TT%'")
        Sql("INSERT INTO 商品マスタ (商品コード,商品名称,単位,税率コード,数量入力可否区分,単価A) VALUES " &
            "('TT000002','二番','個',1,1,200),('TT000003','三番','箱',2,2,300),('TT000004','四番','本',3,1,400)")
        AddHandler Answer.Tick, AddressOf AnswerModal
        Answer.Start()
        Form.Show()
        Dim t = Environment.TickCount
        While Not Form.getFormBase().Operable AndAlso Environment.TickCount - t < 20000
            Application.DoEvents()
        End While
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Answer.Stop()
        CentralHost.PutAway(Form)
    End Sub

    Private Shared Function Product(code As String) As String
        Return Query("SELECT CONCAT_WS(' ', 商品名称, 単位, 税率コード, 数量入力可否区分, 単価A) FROM 商品マスタ WHERE 商品コード='" & code & "'")
    End Function

    ''' <summary>Answers the program's modal windows: OK on a message box, the Pick row of a list.</summary>
    Private Sub AnswerModal(sender As Object, e As EventArgs)
        For Each w As Form In Application.OpenForms
            If w Is Form OrElse Not w.Modal Then Continue For
            GC.SuppressFinalize(w)
            Dim text = w.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            Boxes.Add(If(text Is Nothing, w.GetType().Name & String.Concat(w.Controls.OfType(Of TextBox)().Select(Function(t) " " & t.Text)), CStr(text.GetValue(w))))
            Boxes.Add("Enter: " & w.ActiveControl?.Text)
            If TypeOf w Is SyveTec.AbstractSListBox2 Then
                Dim list = w.Controls.Find("DataBox", True).OfType(Of ListBox)().Single()
                Boxes.Add(String.Join("/", list.Items.Cast(Of String)()))
                list.SelectedIndex = list.FindString(Pick)
                KeyDown(list, Keys.Enter)
            Else
                Dim ok = w.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text = "OK")
                If ok Is Nothing Then w.Close() Else ok.PerformClick()
            End If
            Return
        Next
    End Sub

    Private Function Item(name As String) As TextBox
        Return CType(Form.Controls.Find(name, True).Single(), TextBox)
    End Function

    ''' <summary>Types the text into the item and presses Enter there.</summary>
    Private Sub Type(name As String, text As String)
        Dim box = Item(name)
        box.Focus()
        Application.DoEvents()
        box.Text = text
        KeyDown(box, Keys.Enter)
        Application.DoEvents()
    End Sub

    Private ReadOnly Property Status As String
        Get
            Return Form.Tx_Message.Text.Trim()
        End Get
    End Property

    Private Sub SelectProduct(code As String)
        Form.Cm_SelectCm.PerformClick()
        Type("Hd_商品コード", code)
    End Sub

    <Fact>
    Public Sub ProductIsAddedWithItsTaxName()
        Form.Cm_AppendC.PerformClick()
        Type("Hd_商品コード", "TT000001")
        Type("Tl_商品名称", "一番")
        Type("Tl_単位", "枚")
        Type("Tl_税率コード", "2")
        Assert.Equal("外税　3", Item("Tl_税率名称").Text.Trim())
        Type("Tl_数量入力可否区分", "1")
        Type("Tl_単価A", "100")
        Type("Tl_単価B", "90")
        Type("Tl_単価C", "80")
        Assert.Contains("データを確定してデータベースに新規登録します。", Boxes)
        Assert.Equal("一番 枚 2 1 100.000", Product("TT000001"))
    End Sub

    <Fact>
    Public Sub ProductIsUpdated()
        SelectProduct("TT000002")
        Assert.Equal("二番", Item("Tl_商品名称").Text.Trim())
        Type("Tl_商品名称", "O'Neil")
        Form.Cm_Execute.PerformClick()
        Assert.Contains("データを確定してデータベースを更新します。", Boxes)
        Assert.Equal("O'Neil 個 1 1 200.000", Product("TT000002"))
    End Sub

    <Fact>
    Public Sub ProductIsDeleted()
        SelectProduct("TT000003")
        Form.Cm_DeleteCm.PerformClick()
        Assert.Equal({"表示中のデータをデータベースから削除します。", "Enter: Cancel"}, Boxes.Take(2))
        Assert.Null(Product("TT000003"))
    End Sub

    <Fact>
    Public Sub ProductsAreBrowsedInCodeOrder()
        SelectProduct("TT000003")
        Form.Cm_NextCm.PerformClick()
        Assert.Equal("TT000004 四番", Item("Hd_商品コード").Text.Trim() & " " & Item("Tl_商品名称").Text.Trim())
        Form.Cm_Prev.PerformClick()
        Form.Cm_Prev.PerformClick()
        Assert.Equal("TT000002 二番", Item("Hd_商品コード").Text.Trim() & " " & Item("Tl_商品名称").Text.Trim())
    End Sub

    <Fact>
    Public Sub ProductIsPickedFromTheCandidateList()
        Form.Cm_SelectCm.PerformClick()
        Item("Hd_商品コード").Focus()
        Pick = "TT000004"
        Form.Cm_SList.PerformClick()
        Assert.Equal("TT000004 四番", Item("Hd_商品コード").Text.Trim() & " " & Item("Tl_商品名称").Text.Trim())
    End Sub

    <Fact>
    Public Sub HelpShowsTheCodeRuleInAppendMode()
        Form.Cm_AppendC.PerformClick()
        Item("Hd_商品コード").Focus()
        Form.Cm_Help.PerformClick()
        Dim help = Application.OpenForms.OfType(Of SyveTec.HelpWindow)().Single()
        Assert.Contains("（例： MM000001 ）", help.Controls.Find("HelpText", True).Single().Text)
    End Sub

    <Fact>
    Public Sub AboutShowsTheVersionDialog()
        Form.Mn_AboutDialog.PerformClick()
        Assert.Contains("AboutDialog", Boxes)
    End Sub

    <Fact>
    Public Sub NewCodeMustBeTwoLettersAndSixDigits()
        Form.Cm_AppendC.PerformClick()
        Type("Hd_商品コード", "T1000001")
        Assert.Equal("商品コードは英字 2桁 + 数字 6桁で構成して下さい。", Status)
    End Sub

    <Fact>
    Public Sub ExistingCodeCannotBeAdded()
        Form.Cm_AppendC.PerformClick()
        Type("Hd_商品コード", "TT000002")
        Assert.Equal("追加しようとしたデータは既に存在します。", Status)
    End Sub

    <Fact>
    Public Sub SelectedCodeNeedNotKeepTheFormatButMustExist()
        SelectProduct("T99")
        Assert.Equal("指定されたデータは見つかりませんでした。", Status)
    End Sub

    <Fact>
    Public Sub TaxCodeMustBeInTheTaxMaster()
        Form.Cm_AppendC.PerformClick()
        Type("Hd_商品コード", "TT000001")
        Type("Tl_税率コード", "9")
        Assert.Equal("消費税コードが見つかりませんでした。", Status)
    End Sub

    <Fact>
    Public Sub QuantityFlagIsOneOrTwo()
        Form.Cm_AppendC.PerformClick()
        Type("Hd_商品コード", "TT000001")
        Type("Tl_数量入力可否区分", "3")
        Assert.Equal("数量入力可否は 1（可）か 2（否)を指定してください。", Status)
    End Sub

    <Fact>
    Public Sub ShownProductCarriesItsDerivedNames()
        SelectProduct("TT000003")
        Assert.Equal("外税　3 否", Item("Tl_税率名称").Text.Trim() & " " & Item("Tl_数量入力可否区分名称").Text.Trim())
        Form.Cm_NextCm.PerformClick()
        Assert.Equal("内税 可", Item("Tl_税率名称").Text.Trim() & " " & Item("Tl_数量入力可否区分名称").Text.Trim())
    End Sub

    <Fact>
    Public Sub TypedQuantityFlagShowsItsName()
        Form.Cm_AppendC.PerformClick()
        Type("Hd_商品コード", "TT000001")
        Type("Tl_数量入力可否区分", "2")
        Assert.Equal("否", Item("Tl_数量入力可否区分名称").Text.Trim())
    End Sub

    <Fact>
    Public Sub QuantityFlagListHoldsJustItsEntries()
        Form.Cm_AppendC.PerformClick()
        Type("Hd_商品コード", "TT000001")
        Item("Tl_数量入力可否区分").Focus()
        Pick = "2"
        Form.Cm_SList.PerformClick()
        Assert.Contains("1 可/2 否", Boxes)
        Assert.Equal("2", Item("Tl_数量入力可否区分").Text.Trim())
    End Sub

    <Fact>
    Public Sub HelpShowsAgainAfterItsCloseBox()
        Form.Cm_AppendC.PerformClick()
        Item("Hd_商品コード").Focus()
        Form.Cm_Help.PerformClick()
        Application.OpenForms.OfType(Of SyveTec.HelpWindow)().Single().Close()
        Form.Cm_Help.PerformClick()
        Assert.True(Application.OpenForms.OfType(Of SyveTec.HelpWindow)().Single().Visible)
    End Sub
End Class
