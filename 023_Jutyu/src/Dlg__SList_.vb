' Three selection dialogs list orders, products or ordering parties for the order-entry screens.
' Each takes its rows from a "ForSList" call, shows each row as one text line built from three
' fields, and selects the first line. When OK is clicked, it cuts the code out of the selected
' line at a fixed position. It stores that code in SListReturn and in the owning form's sListCom.
Imports System.ComponentModel.Container
Imports LansaTix.WorkFrame
Imports Jutyu.SyveTec.SListBases
Partial Friend Class Dlg受注コード : Inherits Jutyu.SyveTec.SListBases.SListBase12
    Private fB As LansaTix.WorkFrame.FormBase
    Private iB_受注コード As LansaTix.WorkFrame.ItemBase
    ''' <summary>
    ''' SList_Load イベントが単一呼び出しであることをチェックします。
    ''' </summary>
    ''' <remarks></remarks>
    Private AlreadyLoaded As Boolean = False

    Public Sub New()
        MyBase.New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Chains to Me.New first so the designer controls exist before the fields are set. Callers
    ''' must use this overload, because the OK handler casts fB and would fail on Nothing.
    ''' </summary>
    Friend Sub New(fB As LansaTix.WorkFrame.FormBase, iB_受注コード As LansaTix.WorkFrame.ItemBase)
        Me.New()

        Me.fB = fB
        Me.iB_受注コード = iB_受注コード
    End Sub

    Protected Overrides Sub SListBase_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim J1 As Integer

        Dim JutyuCding As Serializables.JutyuCd
        With Me
            Debug.WriteLine("受注コード SListBase_Load")

            ' Load can be raised again for the same instance, so this flag keeps the list from
            ' being cleared and refilled after the first load.
            If AlreadyLoaded Then
                Exit Sub
            Else
                AlreadyLoaded = True
            End If
            .BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
            Me.Text = "受注伝票の一覧"
            .TitlesLabel.Text = "コード   日付        発注元名"

            ' The base class sizes the list from these counts: each line is 42 characters wide and
            ' 10 rows are visible.
            CharsInItemsList = 42
            RowsInItemsList = 10
            .ItemsList.Items.Clear()

            ' The order list is fetched through the form's invokeCentral, unlike the other two
            ' dialogs, which ask their item base.
            JutyuCding = CType(fB.invokeCentral("ForSList"), Serializables.JutyuCd)

            ' When レコード数 is 0, the range is 0 To -1, so the loop does not run and the list stays
            ' empty.
            For J1 = 0 To JutyuCding.レコード数 - 1
                .ItemsList.Items.Add(JutyuCding.受注コード(J1) & "  " & _
                 JutyuCding.受注日付(J1) & "  " & JutyuCding.発注元名称(J1))
            Next J1
            ' A selection is only forced when rows exist, so OK on an empty list reads an empty
            ' ItemsList.Text.
            If .ItemsList.Items.Count > 0 Then
                .ItemsList.SelectedIndex = 0
            End If
        End With
    End Sub

    Protected Overrides Sub OkButton_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles OkButton.Click
        ' 右側(発注元名)を除く（先頭のコードを関数MidWidで取得）
        SListReturn = LansaTix.WorkFrame.FormSuper.MidWid(Me.ItemsList.Text, 1, 6)
        ' The code goes back through the owning form. This needs fB to be a 受注業務FormBase, or the
        ' cast throws.
        CType(CObj(fB), 受注業務FormBase).sListCom = SListReturn
    End Sub

End Class  ' Dlg受注コード


''' <summary>
''' じっさいの商品のリストを表示するクラス
''' </summary>
''' <remarks></remarks>
Partial Public Class Dlg商品コード : Inherits Jutyu.SyveTec.SListBases.SListBase12

    Private fB As LansaTix.WorkFrame.FormBase
    Private iB_商品コード As LansaTix.WorkFrame.ItemBase
    ''' <summary>
    ''' SList_Load イベントが単一呼び出しであることをチェックします。
    ''' </summary>
    ''' <remarks></remarks>
    Private AlreadyLoaded As Boolean = False

    Public Sub New()
        MyBase.New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub

    Friend Sub New(fB As LansaTix.WorkFrame.FormBase, iB_商品コード As LansaTix.WorkFrame.ItemBase)
        Me.New()

        Me.fB = fB
        Me.iB_商品コード = iB_商品コード
    End Sub

    Protected Overrides Sub SListBase_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim J1 As Integer

        Dim SyohnCding As Serializables.SyohnCd
        With Me
            Debug.WriteLine("商品コード SListBase_Load")

            If AlreadyLoaded Then
                Exit Sub
            Else
                AlreadyLoaded = True
            End If
            .BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFE0)
            Me.Text = "商品の一覧"
            .TitlesLabel.Text = "商品名                 単価   コード"

            CharsInItemsList = 37
            RowsInItemsList = 6
            .ItemsList.Items.Clear()

            ' Here the item base for the product-code field supplies the list, not the form.
            SyohnCding = CType(iB_商品コード.invokeCentral("ForSList"), Serializables.SyohnCd)
            For J1 = 0 To SyohnCding.レコード数 - 1
                .ItemsList.Items.Add(SyohnCding.商品名称(J1) & "  " & _
                 SyohnCding.商品単価(J1) & "  " & SyohnCding.商品コード(J1))
            Next J1
            If .ItemsList.Items.Count > 0 Then
                .ItemsList.SelectedIndex = 0
            End If
        End With
    End Sub

    Protected Overrides Sub OkButton_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles OkButton.Click
        ' The product code is the last column, so it is read from position 31 with length 8. Any
        ' change to the name or price padding in the lines built in Load shifts this offset.
        SListReturn = LansaTix.WorkFrame.FormSuper.MidWid(Me.ItemsList.Text, 31, 8)
        CType(CObj(fB), 受注業務FormBase).sListCom = SListReturn
    End Sub

End Class  ' Dlg商品コード


Partial Public Class Dlg発注元コード : Inherits Jutyu.SyveTec.SListBases.SListBase12

    Private fB As LansaTix.WorkFrame.FormBase
    Private iB_発注元コード As LansaTix.WorkFrame.ItemBase
    ''' <summary>
    ''' SList_Load イベントが単一呼び出しであることをチェックします。
    ''' </summary>
    ''' <remarks></remarks>
    Private AlreadyLoaded As Boolean = False

    Public Sub New()
        MyBase.New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub

    Friend Sub New(fB As LansaTix.WorkFrame.FormBase, iB_発注元コード As LansaTix.WorkFrame.ItemBase)
        Me.New()

        Me.fB = fB
        Me.iB_発注元コード = iB_発注元コード
    End Sub

    Protected Overrides Sub SListBase_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim HatmtCding As Serializables.HatmtCd
        Dim J1 As Integer
        With Me
            Debug.WriteLine("発注元コード SListBase_Load")

            If AlreadyLoaded Then
                Exit Sub
            Else
                AlreadyLoaded = True
            End If
            .BackColor = System.Drawing.ColorTranslator.FromOle(&HB0FFB0)
            Me.Text = "発注元の一覧"
            .TitlesLabel.Text = "発注元名                 種 コード"

            CharsInItemsList = 34
            RowsInItemsList = 8
            .ItemsList.Items.Clear()

            ' The ordering-party list also comes from its item base. A result that is not a
            ' HatmtCd makes the CType throw.
            HatmtCding = CType(iB_発注元コード.invokeCentral("ForSList"), Serializables.HatmtCd)
            For J1 = 0 To HatmtCding.レコード数 - 1
                .ItemsList.Items.Add(HatmtCding.発注元名称(J1) & "  " & _
                 HatmtCding.発注元種別(J1) & "  " & HatmtCding.発注元コード(J1))
            Next J1
            If .ItemsList.Items.Count > 0 Then
                .ItemsList.SelectedIndex = 0
            End If
        End With
    End Sub

    Protected Overrides Sub OkButton_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles OkButton.Click
        ' Position 30, length 6, picks out the trailing ordering-party code. This offset depends
        ' on how wide the name and type columns are in each line.
        SListReturn = LansaTix.WorkFrame.FormSuper.MidWid(Me.ItemsList.Text, 30, 6)
        CType(CObj(fB), 受注業務FormBase).sListCom = SListReturn
    End Sub

End Class  ' Dlg発注元コード
