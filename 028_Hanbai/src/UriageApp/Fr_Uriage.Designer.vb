Namespace UriageApp
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class Fr_Uriage
#Region "Windows フォーム デザイナで生成されたコード "

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not fB Is Nothing Then
            If Not fB.baseFB.Disposed Then
                fB = fB.Dispose(disposing)
            End If
        End If
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            If Not (Menu Is Nothing) Then
                Menu.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Fr_Uriage))
        Me.Mn_EndCm = New System.Windows.Forms.MenuItem
        Me.Mn_MenuTitle2 = New System.Windows.Forms.MenuItem
        Me.Mn_ClearItm = New System.Windows.Forms.MenuItem
        Me.Mn_UndoItem = New System.Windows.Forms.MenuItem
        Me.Mn_Cancel = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.Mn_DeleteDe = New System.Windows.Forms.MenuItem
        Me.Mn_UndoDe = New System.Windows.Forms.MenuItem
        Me.Mn_InsertDe = New System.Windows.Forms.MenuItem
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.Mn_MenuTitle1 = New System.Windows.Forms.MenuItem
        Me.Mn_MenuTitle3 = New System.Windows.Forms.MenuItem
        Me.Mn_SList = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.Mn_SelectCm = New System.Windows.Forms.MenuItem
        Me.Mn_UpdateC = New System.Windows.Forms.MenuItem
        Me.Mn_Indicate = New System.Windows.Forms.MenuItem
        Me.Mn_AppendC = New System.Windows.Forms.MenuItem
        Me.MenuItem12 = New System.Windows.Forms.MenuItem
        Me.Mn_Execute = New System.Windows.Forms.MenuItem
        Me.Mn_DeleteCm = New System.Windows.Forms.MenuItem
        Me.MenuItem16 = New System.Windows.Forms.MenuItem
        Me.Mn_Master = New System.Windows.Forms.MenuItem
        Me.Mn_MenuTitle4 = New System.Windows.Forms.MenuItem
        Me.Mn_First = New System.Windows.Forms.MenuItem
        Me.Mn_Last = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.Mn_Prev = New System.Windows.Forms.MenuItem
        Me.Mn_NextCm = New System.Windows.Forms.MenuItem
        Me.Mn_MenuTitle5 = New System.Windows.Forms.MenuItem
        Me.Mn_Help = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.Mn_AboutDialog = New System.Windows.Forms.MenuItem
        Me.F02Label = New System.Windows.Forms.Label
        Me.F01Label = New System.Windows.Forms.Label
        Me.Tx_Message = New System.Windows.Forms.TextBox
        Me.Cm_AppendC = New System.Windows.Forms.Button
        Me.Cm_Indicate = New System.Windows.Forms.Button
        Me.Cm_UpdateC = New System.Windows.Forms.Button
        Me.Cm_SelectCm = New System.Windows.Forms.Button
        Me.Cm_Last = New System.Windows.Forms.Button
        Me.Cm_First = New System.Windows.Forms.Button
        Me.Cm_NextCm = New System.Windows.Forms.Button
        Me.Cm_Prev = New System.Windows.Forms.Button
        Me.Cm_SList = New System.Windows.Forms.Button
        Me.Cm_DeleteCm = New System.Windows.Forms.Button
        Me.Cm_Execute = New System.Windows.Forms.Button
        Me.Cm_Help = New System.Windows.Forms.Button
        Me.Cm_EndCm = New System.Windows.Forms.Button
        Me.F03Label = New System.Windows.Forms.Label
        Me.F12Label = New System.Windows.Forms.Label
        Me.F11Label = New System.Windows.Forms.Label
        Me.F10Label = New System.Windows.Forms.Label
        Me.F09Label = New System.Windows.Forms.Label
        Me.F08Label = New System.Windows.Forms.Label
        Me.Bd_行番号_0 = New System.Windows.Forms.TextBox
        Me.Hd_ランク = New System.Windows.Forms.TextBox
        Me.Hd_税端数処理区分名称 = New System.Windows.Forms.TextBox
        Me.Hd_税端数桁区分名称 = New System.Windows.Forms.TextBox
        Me.Hd_税期間区分名称 = New System.Windows.Forms.TextBox
        Me.Hd_支払予定日 = New System.Windows.Forms.TextBox
        Me.Hd_得意先名称 = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Cs_得意先コード = New System.Windows.Forms.Button
        Me.Vs_Scrl = New System.Windows.Forms.VScrollBar
        Me.F07Label = New System.Windows.Forms.Label
        Me.F06Label = New System.Windows.Forms.Label
        Me.F05Label = New System.Windows.Forms.Label
        Me.Hd_得意先コード = New System.Windows.Forms.TextBox
        Me.Hd_伝票区分 = New System.Windows.Forms.TextBox
        Me.Hd_伝票区分名称 = New System.Windows.Forms.TextBox
        Me.Hd_伝票日付 = New System.Windows.Forms.TextBox
        Me.Hd_売上伝票番号 = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Bd_商品コード_0 = New System.Windows.Forms.TextBox
        Me.Tx_Mode = New System.Windows.Forms.TextBox
        Me.Tl_合計消費税額 = New System.Windows.Forms.TextBox
        Me.Bd_消費税額_0 = New System.Windows.Forms.TextBox
        Me.Bd_売上金額_0 = New System.Windows.Forms.TextBox
        Me.Bd_売上単価_0 = New System.Windows.Forms.TextBox
        Me.Tl_摘要 = New System.Windows.Forms.TextBox
        Me.Tl_合計売上金額 = New System.Windows.Forms.TextBox
        Me.F04Label = New System.Windows.Forms.Label
        Me.Bd_単位_0 = New System.Windows.Forms.TextBox
        Me.Bd_売上数量_0 = New System.Windows.Forms.TextBox
        Me.Bd_商品名称_0 = New System.Windows.Forms.TextBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Cs_商品コード = New System.Windows.Forms.Button
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Mn_EndCm
        '
        Me.Mn_EndCm.Index = 0
        Me.Mn_EndCm.Text = "アプリケーションの終了(&X)"
        '
        'Mn_MenuTitle2
        '
        Me.Mn_MenuTitle2.Index = 1
        Me.Mn_MenuTitle2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Mn_ClearItm, Me.Mn_UndoItem, Me.Mn_Cancel, Me.MenuItem6, Me.Mn_DeleteDe, Me.Mn_UndoDe, Me.Mn_InsertDe})
        Me.Mn_MenuTitle2.Text = "編集(&E)"
        '
        'Mn_ClearItm
        '
        Me.Mn_ClearItm.Index = 0
        Me.Mn_ClearItm.Text = "項目初期化(&I)"
        '
        'Mn_UndoItem
        '
        Me.Mn_UndoItem.Index = 1
        Me.Mn_UndoItem.Text = "項目復元(&U)"
        '
        'Mn_Cancel
        '
        Me.Mn_Cancel.Index = 2
        Me.Mn_Cancel.Text = "開始画面復元(&C)"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 3
        Me.MenuItem6.Text = "-"
        '
        'Mn_DeleteDe
        '
        Me.Mn_DeleteDe.Index = 4
        Me.Mn_DeleteDe.Text = "明細行削除(&D)"
        '
        'Mn_UndoDe
        '
        Me.Mn_UndoDe.Index = 5
        Me.Mn_UndoDe.Text = "明細行復元(&R)"
        '
        'Mn_InsertDe
        '
        Me.Mn_InsertDe.Index = 6
        Me.Mn_InsertDe.Text = "明細行挿入(&A)"
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Mn_MenuTitle1, Me.Mn_MenuTitle2, Me.Mn_MenuTitle3, Me.Mn_MenuTitle4, Me.Mn_MenuTitle5})
        '
        'Mn_MenuTitle1
        '
        Me.Mn_MenuTitle1.Index = 0
        Me.Mn_MenuTitle1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Mn_EndCm})
        Me.Mn_MenuTitle1.Text = "主操作(&F)"
        '
        'Mn_MenuTitle3
        '
        Me.Mn_MenuTitle3.Index = 2
        Me.Mn_MenuTitle3.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Mn_SList, Me.MenuItem7, Me.Mn_SelectCm, Me.Mn_UpdateC, Me.Mn_Indicate, Me.Mn_AppendC, Me.MenuItem12, Me.Mn_Execute, Me.Mn_DeleteCm, Me.MenuItem16, Me.Mn_Master})
        Me.Mn_MenuTitle3.Text = "操作(&O)"
        '
        'Mn_SList
        '
        Me.Mn_SList.Index = 0
        Me.Mn_SList.Shortcut = System.Windows.Forms.Shortcut.F4
        Me.Mn_SList.Text = "値の候補一覧(&S)"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 1
        Me.MenuItem7.Text = "-"
        '
        'Mn_SelectCm
        '
        Me.Mn_SelectCm.Index = 2
        Me.Mn_SelectCm.Shortcut = System.Windows.Forms.Shortcut.F9
        Me.Mn_SelectCm.Text = "選択モードへ移行"
        '
        'Mn_UpdateC
        '
        Me.Mn_UpdateC.Index = 3
        Me.Mn_UpdateC.Shortcut = System.Windows.Forms.Shortcut.F10
        Me.Mn_UpdateC.Text = "更新モードへ移行"
        '
        'Mn_Indicate
        '
        Me.Mn_Indicate.Index = 4
        Me.Mn_Indicate.Shortcut = System.Windows.Forms.Shortcut.F11
        Me.Mn_Indicate.Text = "表示モードへ移行"
        '
        'Mn_AppendC
        '
        Me.Mn_AppendC.Index = 5
        Me.Mn_AppendC.Shortcut = System.Windows.Forms.Shortcut.F12
        Me.Mn_AppendC.Text = "追加モードへ移行"
        '
        'MenuItem12
        '
        Me.MenuItem12.Index = 6
        Me.MenuItem12.Text = "-"
        '
        'Mn_Execute
        '
        Me.Mn_Execute.Index = 7
        Me.Mn_Execute.Shortcut = System.Windows.Forms.Shortcut.F2
        Me.Mn_Execute.Text = "データの登録・更新(&A)"
        '
        'Mn_DeleteCm
        '
        Me.Mn_DeleteCm.Index = 8
        Me.Mn_DeleteCm.Shortcut = System.Windows.Forms.Shortcut.F3
        Me.Mn_DeleteCm.Text = "データの削除(&D)"
        '
        'MenuItem16
        '
        Me.MenuItem16.Index = 9
        Me.MenuItem16.Text = "-"
        '
        'Mn_Master
        '
        Me.Mn_Master.Index = 10
        Me.Mn_Master.Text = "マスタ保守(&M)"
        '
        'Mn_MenuTitle4
        '
        Me.Mn_MenuTitle4.Index = 3
        Me.Mn_MenuTitle4.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Mn_First, Me.Mn_Last, Me.MenuItem9, Me.Mn_Prev, Me.Mn_NextCm})
        Me.Mn_MenuTitle4.Text = "データ(&D)"
        '
        'Mn_First
        '
        Me.Mn_First.Index = 0
        Me.Mn_First.Shortcut = System.Windows.Forms.Shortcut.F7
        Me.Mn_First.Text = "先頭(&F)"
        '
        'Mn_Last
        '
        Me.Mn_Last.Index = 1
        Me.Mn_Last.Shortcut = System.Windows.Forms.Shortcut.F8
        Me.Mn_Last.Text = "末尾(&L)"
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 2
        Me.MenuItem9.Text = "-"
        '
        'Mn_Prev
        '
        Me.Mn_Prev.Index = 3
        Me.Mn_Prev.Shortcut = System.Windows.Forms.Shortcut.F5
        Me.Mn_Prev.Text = "前(&P)"
        '
        'Mn_NextCm
        '
        Me.Mn_NextCm.Index = 4
        Me.Mn_NextCm.Shortcut = System.Windows.Forms.Shortcut.F6
        Me.Mn_NextCm.Text = "次(&N)"
        '
        'Mn_MenuTitle5
        '
        Me.Mn_MenuTitle5.Index = 4
        Me.Mn_MenuTitle5.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Mn_Help, Me.MenuItem2, Me.Mn_AboutDialog})
        Me.Mn_MenuTitle5.Text = "ヘルプ(&H)"
        '
        'Mn_Help
        '
        Me.Mn_Help.Index = 0
        Me.Mn_Help.Shortcut = System.Windows.Forms.Shortcut.F1
        Me.Mn_Help.Text = "項目ヘルプ(&H)"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.Text = "-"
        '
        'Mn_AboutDialog
        '
        Me.Mn_AboutDialog.Index = 2
        Me.Mn_AboutDialog.Text = "バージョン情報(&V)"
        '
        'F02Label
        '
        Me.F02Label.BackColor = System.Drawing.Color.Gray
        Me.F02Label.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F02Label.ForeColor = System.Drawing.Color.White
        Me.F02Label.Location = New System.Drawing.Point(134, 3)
        Me.F02Label.Name = "F02Label"
        Me.F02Label.Size = New System.Drawing.Size(50, 12)
        Me.F02Label.TabIndex = 17
        Me.F02Label.Text = "F2"
        Me.F02Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'F01Label
        '
        Me.F01Label.BackColor = System.Drawing.Color.Gray
        Me.F01Label.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F01Label.ForeColor = System.Drawing.Color.White
        Me.F01Label.Location = New System.Drawing.Point(78, 3)
        Me.F01Label.Name = "F01Label"
        Me.F01Label.Size = New System.Drawing.Size(50, 12)
        Me.F01Label.TabIndex = 16
        Me.F01Label.Text = "F1"
        Me.F01Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Tx_Message
        '
        Me.Tx_Message.BackColor = System.Drawing.SystemColors.Control
        Me.Tx_Message.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Tx_Message.Location = New System.Drawing.Point(8, 50)
        Me.Tx_Message.Name = "Tx_Message"
        Me.Tx_Message.Size = New System.Drawing.Size(760, 22)
        Me.Tx_Message.TabIndex = 13
        Me.Tx_Message.Text = "メッセージ領域"
        '
        'Cm_AppendC
        '
        Me.Cm_AppendC.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cm_AppendC.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cm_AppendC.Location = New System.Drawing.Point(716, 18)
        Me.Cm_AppendC.Name = "Cm_AppendC"
        Me.Cm_AppendC.Size = New System.Drawing.Size(54, 28)
        Me.Cm_AppendC.TabIndex = 12
        Me.Cm_AppendC.TabStop = False
        Me.Cm_AppendC.Text = "追加"
        '
        'Cm_Indicate
        '
        Me.Cm_Indicate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cm_Indicate.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cm_Indicate.Location = New System.Drawing.Point(660, 18)
        Me.Cm_Indicate.Name = "Cm_Indicate"
        Me.Cm_Indicate.Size = New System.Drawing.Size(54, 28)
        Me.Cm_Indicate.TabIndex = 11
        Me.Cm_Indicate.TabStop = False
        Me.Cm_Indicate.Text = "表示"
        '
        'Cm_UpdateC
        '
        Me.Cm_UpdateC.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cm_UpdateC.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cm_UpdateC.Location = New System.Drawing.Point(604, 18)
        Me.Cm_UpdateC.Name = "Cm_UpdateC"
        Me.Cm_UpdateC.Size = New System.Drawing.Size(54, 28)
        Me.Cm_UpdateC.TabIndex = 10
        Me.Cm_UpdateC.TabStop = False
        Me.Cm_UpdateC.Text = "更新"
        '
        'Cm_SelectCm
        '
        Me.Cm_SelectCm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cm_SelectCm.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cm_SelectCm.Location = New System.Drawing.Point(548, 18)
        Me.Cm_SelectCm.Name = "Cm_SelectCm"
        Me.Cm_SelectCm.Size = New System.Drawing.Size(54, 28)
        Me.Cm_SelectCm.TabIndex = 9
        Me.Cm_SelectCm.TabStop = False
        Me.Cm_SelectCm.Text = "選択"
        '
        'Cm_Last
        '
        Me.Cm_Last.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cm_Last.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cm_Last.Location = New System.Drawing.Point(480, 18)
        Me.Cm_Last.Name = "Cm_Last"
        Me.Cm_Last.Size = New System.Drawing.Size(54, 28)
        Me.Cm_Last.TabIndex = 8
        Me.Cm_Last.TabStop = False
        Me.Cm_Last.Text = "末尾"
        '
        'Cm_First
        '
        Me.Cm_First.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cm_First.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cm_First.Location = New System.Drawing.Point(424, 18)
        Me.Cm_First.Name = "Cm_First"
        Me.Cm_First.Size = New System.Drawing.Size(54, 28)
        Me.Cm_First.TabIndex = 7
        Me.Cm_First.TabStop = False
        Me.Cm_First.Text = "先頭"
        '
        'Cm_NextCm
        '
        Me.Cm_NextCm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cm_NextCm.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cm_NextCm.Location = New System.Drawing.Point(368, 18)
        Me.Cm_NextCm.Name = "Cm_NextCm"
        Me.Cm_NextCm.Size = New System.Drawing.Size(54, 28)
        Me.Cm_NextCm.TabIndex = 6
        Me.Cm_NextCm.TabStop = False
        Me.Cm_NextCm.Text = "次"
        '
        'Cm_Prev
        '
        Me.Cm_Prev.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cm_Prev.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cm_Prev.Location = New System.Drawing.Point(312, 18)
        Me.Cm_Prev.Name = "Cm_Prev"
        Me.Cm_Prev.Size = New System.Drawing.Size(54, 28)
        Me.Cm_Prev.TabIndex = 5
        Me.Cm_Prev.TabStop = False
        Me.Cm_Prev.Text = "前"
        '
        'Cm_SList
        '
        Me.Cm_SList.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cm_SList.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cm_SList.Location = New System.Drawing.Point(244, 18)
        Me.Cm_SList.Name = "Cm_SList"
        Me.Cm_SList.Size = New System.Drawing.Size(54, 28)
        Me.Cm_SList.TabIndex = 4
        Me.Cm_SList.TabStop = False
        Me.Cm_SList.Text = "候補"
        '
        'Cm_DeleteCm
        '
        Me.Cm_DeleteCm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cm_DeleteCm.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cm_DeleteCm.Location = New System.Drawing.Point(188, 18)
        Me.Cm_DeleteCm.Name = "Cm_DeleteCm"
        Me.Cm_DeleteCm.Size = New System.Drawing.Size(54, 28)
        Me.Cm_DeleteCm.TabIndex = 3
        Me.Cm_DeleteCm.TabStop = False
        Me.Cm_DeleteCm.Text = "削除"
        '
        'Cm_Execute
        '
        Me.Cm_Execute.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cm_Execute.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cm_Execute.Location = New System.Drawing.Point(132, 18)
        Me.Cm_Execute.Name = "Cm_Execute"
        Me.Cm_Execute.Size = New System.Drawing.Size(54, 28)
        Me.Cm_Execute.TabIndex = 2
        Me.Cm_Execute.TabStop = False
        Me.Cm_Execute.Text = "実行"
        '
        'Cm_Help
        '
        Me.Cm_Help.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cm_Help.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cm_Help.Location = New System.Drawing.Point(76, 18)
        Me.Cm_Help.Name = "Cm_Help"
        Me.Cm_Help.Size = New System.Drawing.Size(54, 28)
        Me.Cm_Help.TabIndex = 1
        Me.Cm_Help.TabStop = False
        Me.Cm_Help.Text = "ヘルプ"
        '
        'Cm_EndCm
        '
        Me.Cm_EndCm.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cm_EndCm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cm_EndCm.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cm_EndCm.Location = New System.Drawing.Point(8, 18)
        Me.Cm_EndCm.Name = "Cm_EndCm"
        Me.Cm_EndCm.Size = New System.Drawing.Size(54, 28)
        Me.Cm_EndCm.TabIndex = 0
        Me.Cm_EndCm.TabStop = False
        Me.Cm_EndCm.Text = "終了"
        '
        'F03Label
        '
        Me.F03Label.BackColor = System.Drawing.Color.Gray
        Me.F03Label.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F03Label.ForeColor = System.Drawing.Color.White
        Me.F03Label.Location = New System.Drawing.Point(190, 3)
        Me.F03Label.Name = "F03Label"
        Me.F03Label.Size = New System.Drawing.Size(50, 12)
        Me.F03Label.TabIndex = 18
        Me.F03Label.Text = "F3"
        Me.F03Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'F12Label
        '
        Me.F12Label.BackColor = System.Drawing.Color.Gray
        Me.F12Label.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Label.ForeColor = System.Drawing.Color.White
        Me.F12Label.Location = New System.Drawing.Point(718, 3)
        Me.F12Label.Name = "F12Label"
        Me.F12Label.Size = New System.Drawing.Size(50, 12)
        Me.F12Label.TabIndex = 27
        Me.F12Label.Text = "F12"
        Me.F12Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'F11Label
        '
        Me.F11Label.BackColor = System.Drawing.Color.Gray
        Me.F11Label.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F11Label.ForeColor = System.Drawing.Color.White
        Me.F11Label.Location = New System.Drawing.Point(662, 3)
        Me.F11Label.Name = "F11Label"
        Me.F11Label.Size = New System.Drawing.Size(50, 12)
        Me.F11Label.TabIndex = 26
        Me.F11Label.Text = "F11"
        Me.F11Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'F10Label
        '
        Me.F10Label.BackColor = System.Drawing.Color.Gray
        Me.F10Label.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F10Label.ForeColor = System.Drawing.Color.White
        Me.F10Label.Location = New System.Drawing.Point(606, 3)
        Me.F10Label.Name = "F10Label"
        Me.F10Label.Size = New System.Drawing.Size(50, 12)
        Me.F10Label.TabIndex = 25
        Me.F10Label.Text = "F10"
        Me.F10Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'F09Label
        '
        Me.F09Label.BackColor = System.Drawing.Color.Gray
        Me.F09Label.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F09Label.ForeColor = System.Drawing.Color.White
        Me.F09Label.Location = New System.Drawing.Point(550, 3)
        Me.F09Label.Name = "F09Label"
        Me.F09Label.Size = New System.Drawing.Size(50, 12)
        Me.F09Label.TabIndex = 24
        Me.F09Label.Text = "F9"
        Me.F09Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'F08Label
        '
        Me.F08Label.BackColor = System.Drawing.Color.Gray
        Me.F08Label.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F08Label.ForeColor = System.Drawing.Color.White
        Me.F08Label.Location = New System.Drawing.Point(482, 3)
        Me.F08Label.Name = "F08Label"
        Me.F08Label.Size = New System.Drawing.Size(50, 12)
        Me.F08Label.TabIndex = 23
        Me.F08Label.Text = "F8"
        Me.F08Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Bd_行番号_0
        '
        Me.Bd_行番号_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Bd_行番号_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Bd_行番号_0.Location = New System.Drawing.Point(4, 116)
        Me.Bd_行番号_0.Multiline = True
        Me.Bd_行番号_0.Name = "Bd_行番号_0"
        Me.Bd_行番号_0.Size = New System.Drawing.Size(25, 21)
        Me.Bd_行番号_0.TabIndex = 61
        Me.Bd_行番号_0.Text = "99"
        Me.Bd_行番号_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Hd_ランク
        '
        Me.Hd_ランク.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Hd_ランク.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Hd_ランク.Location = New System.Drawing.Point(683, 70)
        Me.Hd_ランク.Multiline = True
        Me.Hd_ランク.Name = "Hd_ランク"
        Me.Hd_ランク.Size = New System.Drawing.Size(71, 21)
        Me.Hd_ランク.TabIndex = 59
        Me.Hd_ランク.Text = "A"
        Me.Hd_ランク.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Hd_税端数処理区分名称
        '
        Me.Hd_税端数処理区分名称.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Hd_税端数処理区分名称.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Hd_税端数処理区分名称.Location = New System.Drawing.Point(603, 70)
        Me.Hd_税端数処理区分名称.Multiline = True
        Me.Hd_税端数処理区分名称.Name = "Hd_税端数処理区分名称"
        Me.Hd_税端数処理区分名称.Size = New System.Drawing.Size(81, 21)
        Me.Hd_税端数処理区分名称.TabIndex = 57
        Me.Hd_税端数処理区分名称.Text = "ＮＮＮＮ"
        Me.Hd_税端数処理区分名称.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Hd_税端数桁区分名称
        '
        Me.Hd_税端数桁区分名称.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Hd_税端数桁区分名称.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Hd_税端数桁区分名称.Location = New System.Drawing.Point(511, 70)
        Me.Hd_税端数桁区分名称.Multiline = True
        Me.Hd_税端数桁区分名称.Name = "Hd_税端数桁区分名称"
        Me.Hd_税端数桁区分名称.Size = New System.Drawing.Size(93, 21)
        Me.Hd_税端数桁区分名称.TabIndex = 56
        Me.Hd_税端数桁区分名称.Text = "ＮＮＮＮＮ"
        Me.Hd_税端数桁区分名称.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Hd_税期間区分名称
        '
        Me.Hd_税期間区分名称.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Hd_税期間区分名称.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Hd_税期間区分名称.Location = New System.Drawing.Point(429, 70)
        Me.Hd_税期間区分名称.Multiline = True
        Me.Hd_税期間区分名称.Name = "Hd_税期間区分名称"
        Me.Hd_税期間区分名称.Size = New System.Drawing.Size(84, 21)
        Me.Hd_税期間区分名称.TabIndex = 55
        Me.Hd_税期間区分名称.Text = "ＮＮＮＮ"
        Me.Hd_税期間区分名称.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Hd_支払予定日
        '
        Me.Hd_支払予定日.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Hd_支払予定日.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Hd_支払予定日.Location = New System.Drawing.Point(335, 70)
        Me.Hd_支払予定日.Multiline = True
        Me.Hd_支払予定日.Name = "Hd_支払予定日"
        Me.Hd_支払予定日.Size = New System.Drawing.Size(95, 21)
        Me.Hd_支払予定日.TabIndex = 53
        Me.Hd_支払予定日.Text = "9999-99-99"
        Me.Hd_支払予定日.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Hd_得意先名称
        '
        Me.Hd_得意先名称.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Hd_得意先名称.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Hd_得意先名称.Location = New System.Drawing.Point(74, 70)
        Me.Hd_得意先名称.Multiline = True
        Me.Hd_得意先名称.Name = "Hd_得意先名称"
        Me.Hd_得意先名称.Size = New System.Drawing.Size(262, 21)
        Me.Hd_得意先名称.TabIndex = 50
        Me.Hd_得意先名称.Text = "ＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮ"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label8.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.Location = New System.Drawing.Point(4, 96)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(25, 21)
        Me.Label8.TabIndex = 60
        Me.Label8.Text = "No"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label7.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.Location = New System.Drawing.Point(683, 50)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(71, 21)
        Me.Label7.TabIndex = 58
        Me.Label7.Text = "単価"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label6.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.Location = New System.Drawing.Point(429, 50)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(255, 21)
        Me.Label6.TabIndex = 54
        Me.Label6.Text = "消費税"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label5.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(335, 50)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(95, 21)
        Me.Label5.TabIndex = 52
        Me.Label5.Text = "支払予定日"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Cs_得意先コード
        '
        Me.Cs_得意先コード.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Cs_得意先コード.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Cs_得意先コード.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cs_得意先コード.ForeColor = System.Drawing.Color.Black
        Me.Cs_得意先コード.Image = Global.My.Resources.Resources.DropDownButton
        Me.Cs_得意先コード.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Cs_得意先コード.Location = New System.Drawing.Point(3, 50)
        Me.Cs_得意先コード.Name = "Cs_得意先コード"
        Me.Cs_得意先コード.Size = New System.Drawing.Size(333, 23)
        Me.Cs_得意先コード.TabIndex = 49
        Me.Cs_得意先コード.TabStop = False
        Me.Cs_得意先コード.Text = "得意先"
        Me.Cs_得意先コード.UseVisualStyleBackColor = False
        '
        'Vs_Scrl
        '
        Me.Vs_Scrl.Cursor = System.Windows.Forms.Cursors.Default
        Me.Vs_Scrl.LargeChange = 1
        Me.Vs_Scrl.Location = New System.Drawing.Point(754, 116)
        Me.Vs_Scrl.Maximum = 32767
        Me.Vs_Scrl.Name = "Vs_Scrl"
        Me.Vs_Scrl.Size = New System.Drawing.Size(17, 100)
        Me.Vs_Scrl.TabIndex = 83
        Me.Vs_Scrl.TabStop = True
        '
        'F07Label
        '
        Me.F07Label.BackColor = System.Drawing.Color.Gray
        Me.F07Label.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F07Label.ForeColor = System.Drawing.Color.White
        Me.F07Label.Location = New System.Drawing.Point(426, 3)
        Me.F07Label.Name = "F07Label"
        Me.F07Label.Size = New System.Drawing.Size(50, 12)
        Me.F07Label.TabIndex = 22
        Me.F07Label.Text = "F7"
        Me.F07Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'F06Label
        '
        Me.F06Label.BackColor = System.Drawing.Color.Gray
        Me.F06Label.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F06Label.ForeColor = System.Drawing.Color.White
        Me.F06Label.Location = New System.Drawing.Point(370, 3)
        Me.F06Label.Name = "F06Label"
        Me.F06Label.Size = New System.Drawing.Size(50, 12)
        Me.F06Label.TabIndex = 21
        Me.F06Label.Text = "F6"
        Me.F06Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'F05Label
        '
        Me.F05Label.BackColor = System.Drawing.Color.Gray
        Me.F05Label.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F05Label.ForeColor = System.Drawing.Color.White
        Me.F05Label.Location = New System.Drawing.Point(314, 3)
        Me.F05Label.Name = "F05Label"
        Me.F05Label.Size = New System.Drawing.Size(50, 12)
        Me.F05Label.TabIndex = 20
        Me.F05Label.Text = "F5"
        Me.F05Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Hd_得意先コード
        '
        Me.Hd_得意先コード.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Hd_得意先コード.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Hd_得意先コード.Location = New System.Drawing.Point(3, 70)
        Me.Hd_得意先コード.Multiline = True
        Me.Hd_得意先コード.Name = "Hd_得意先コード"
        Me.Hd_得意先コード.Size = New System.Drawing.Size(72, 21)
        Me.Hd_得意先コード.TabIndex = 51
        Me.Hd_得意先コード.Text = "XXXXXXXX"
        '
        'Hd_伝票区分
        '
        Me.Hd_伝票区分.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Hd_伝票区分.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Hd_伝票区分.Location = New System.Drawing.Point(480, 25)
        Me.Hd_伝票区分.Multiline = True
        Me.Hd_伝票区分.Name = "Hd_伝票区分"
        Me.Hd_伝票区分.Size = New System.Drawing.Size(42, 21)
        Me.Hd_伝票区分.TabIndex = 48
        Me.Hd_伝票区分.Text = "99"
        Me.Hd_伝票区分.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Hd_伝票区分名称
        '
        Me.Hd_伝票区分名称.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Hd_伝票区分名称.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Hd_伝票区分名称.Location = New System.Drawing.Point(521, 25)
        Me.Hd_伝票区分名称.Multiline = True
        Me.Hd_伝票区分名称.Name = "Hd_伝票区分名称"
        Me.Hd_伝票区分名称.Size = New System.Drawing.Size(81, 21)
        Me.Hd_伝票区分名称.TabIndex = 47
        Me.Hd_伝票区分名称.Text = "ＮＮＮＮ"
        Me.Hd_伝票区分名称.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Hd_伝票日付
        '
        Me.Hd_伝票日付.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Hd_伝票日付.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Hd_伝票日付.Location = New System.Drawing.Point(601, 25)
        Me.Hd_伝票日付.Multiline = True
        Me.Hd_伝票日付.Name = "Hd_伝票日付"
        Me.Hd_伝票日付.Size = New System.Drawing.Size(153, 21)
        Me.Hd_伝票日付.TabIndex = 45
        Me.Hd_伝票日付.Text = "9999-99-99"
        Me.Hd_伝票日付.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Hd_売上伝票番号
        '
        Me.Hd_売上伝票番号.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Hd_売上伝票番号.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Hd_売上伝票番号.Location = New System.Drawing.Point(395, 25)
        Me.Hd_売上伝票番号.Multiline = True
        Me.Hd_売上伝票番号.Name = "Hd_売上伝票番号"
        Me.Hd_売上伝票番号.Size = New System.Drawing.Size(86, 21)
        Me.Hd_売上伝票番号.TabIndex = 43
        Me.Hd_売上伝票番号.Text = "12345678"
        Me.Hd_売上伝票番号.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(480, 5)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(122, 21)
        Me.Label3.TabIndex = 46
        Me.Label3.Text = "伝票区分"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(601, 5)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(153, 21)
        Me.Label2.TabIndex = 44
        Me.Label2.Text = "伝票日付"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label1.Location = New System.Drawing.Point(395, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(86, 21)
        Me.Label1.TabIndex = 42
        Me.Label1.Text = "伝票番号"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Bd_商品コード_0
        '
        Me.Bd_商品コード_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Bd_商品コード_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Bd_商品コード_0.Location = New System.Drawing.Point(28, 116)
        Me.Bd_商品コード_0.Multiline = True
        Me.Bd_商品コード_0.Name = "Bd_商品コード_0"
        Me.Bd_商品コード_0.Size = New System.Drawing.Size(72, 21)
        Me.Bd_商品コード_0.TabIndex = 64
        Me.Bd_商品コード_0.Text = "XXXXXXXX"
        '
        'Tx_Mode
        '
        Me.Tx_Mode.BackColor = System.Drawing.Color.Green
        Me.Tx_Mode.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Tx_Mode.Font = New System.Drawing.Font("ＭＳ 明朝", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Tx_Mode.ForeColor = System.Drawing.Color.Yellow
        Me.Tx_Mode.Location = New System.Drawing.Point(219, 13)
        Me.Tx_Mode.Name = "Tx_Mode"
        Me.Tx_Mode.Size = New System.Drawing.Size(78, 21)
        Me.Tx_Mode.TabIndex = 82
        Me.Tx_Mode.Text = "処理"
        Me.Tx_Mode.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Tl_合計消費税額
        '
        Me.Tl_合計消費税額.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tl_合計消費税額.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Tl_合計消費税額.Location = New System.Drawing.Point(653, 276)
        Me.Tl_合計消費税額.Multiline = True
        Me.Tl_合計消費税額.Name = "Tl_合計消費税額"
        Me.Tl_合計消費税額.Size = New System.Drawing.Size(101, 21)
        Me.Tl_合計消費税額.TabIndex = 76
        Me.Tl_合計消費税額.Text = "-999,999,999"
        Me.Tl_合計消費税額.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Bd_消費税額_0
        '
        Me.Bd_消費税額_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Bd_消費税額_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Bd_消費税額_0.Location = New System.Drawing.Point(653, 116)
        Me.Bd_消費税額_0.Multiline = True
        Me.Bd_消費税額_0.Name = "Bd_消費税額_0"
        Me.Bd_消費税額_0.Size = New System.Drawing.Size(101, 21)
        Me.Bd_消費税額_0.TabIndex = 74
        Me.Bd_消費税額_0.Text = "-999,999,999"
        Me.Bd_消費税額_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Bd_売上金額_0
        '
        Me.Bd_売上金額_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Bd_売上金額_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Bd_売上金額_0.Location = New System.Drawing.Point(553, 116)
        Me.Bd_売上金額_0.Multiline = True
        Me.Bd_売上金額_0.Name = "Bd_売上金額_0"
        Me.Bd_売上金額_0.Size = New System.Drawing.Size(101, 21)
        Me.Bd_売上金額_0.TabIndex = 72
        Me.Bd_売上金額_0.Text = "-999,999,999"
        Me.Bd_売上金額_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Bd_売上単価_0
        '
        Me.Bd_売上単価_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Bd_売上単価_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Bd_売上単価_0.Location = New System.Drawing.Point(468, 116)
        Me.Bd_売上単価_0.Multiline = True
        Me.Bd_売上単価_0.Name = "Bd_売上単価_0"
        Me.Bd_売上単価_0.Size = New System.Drawing.Size(87, 21)
        Me.Bd_売上単価_0.TabIndex = 70
        Me.Bd_売上単価_0.Text = "999,999.99"
        Me.Bd_売上単価_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Tl_摘要
        '
        Me.Tl_摘要.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tl_摘要.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Tl_摘要.Location = New System.Drawing.Point(127, 302)
        Me.Tl_摘要.Multiline = True
        Me.Tl_摘要.Name = "Tl_摘要"
        Me.Tl_摘要.Size = New System.Drawing.Size(627, 21)
        Me.Tl_摘要.TabIndex = 78
        Me.Tl_摘要.Text = "ＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮ"
        '
        'Tl_合計売上金額
        '
        Me.Tl_合計売上金額.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tl_合計売上金額.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Tl_合計売上金額.Location = New System.Drawing.Point(553, 276)
        Me.Tl_合計売上金額.Multiline = True
        Me.Tl_合計売上金額.Name = "Tl_合計売上金額"
        Me.Tl_合計売上金額.Size = New System.Drawing.Size(101, 21)
        Me.Tl_合計売上金額.TabIndex = 75
        Me.Tl_合計売上金額.Text = "-999,999,999"
        Me.Tl_合計売上金額.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'F04Label
        '
        Me.F04Label.BackColor = System.Drawing.Color.Gray
        Me.F04Label.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F04Label.ForeColor = System.Drawing.Color.White
        Me.F04Label.Location = New System.Drawing.Point(246, 3)
        Me.F04Label.Name = "F04Label"
        Me.F04Label.Size = New System.Drawing.Size(50, 12)
        Me.F04Label.TabIndex = 19
        Me.F04Label.Text = "F4"
        Me.F04Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Bd_単位_0
        '
        Me.Bd_単位_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Bd_単位_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Bd_単位_0.Location = New System.Drawing.Point(430, 116)
        Me.Bd_単位_0.Multiline = True
        Me.Bd_単位_0.Name = "Bd_単位_0"
        Me.Bd_単位_0.Size = New System.Drawing.Size(40, 21)
        Me.Bd_単位_0.TabIndex = 68
        Me.Bd_単位_0.Text = "ＮＮ"
        Me.Bd_単位_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Bd_売上数量_0
        '
        Me.Bd_売上数量_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Bd_売上数量_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Bd_売上数量_0.Location = New System.Drawing.Point(360, 116)
        Me.Bd_売上数量_0.Multiline = True
        Me.Bd_売上数量_0.Name = "Bd_売上数量_0"
        Me.Bd_売上数量_0.Size = New System.Drawing.Size(72, 21)
        Me.Bd_売上数量_0.TabIndex = 66
        Me.Bd_売上数量_0.Text = "-999,999"
        Me.Bd_売上数量_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Bd_商品名称_0
        '
        Me.Bd_商品名称_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Bd_商品名称_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Bd_商品名称_0.Location = New System.Drawing.Point(99, 116)
        Me.Bd_商品名称_0.Multiline = True
        Me.Bd_商品名称_0.Name = "Bd_商品名称_0"
        Me.Bd_商品名称_0.Size = New System.Drawing.Size(262, 21)
        Me.Bd_商品名称_0.TabIndex = 63
        Me.Bd_商品名称_0.Text = "ＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮ"
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.Color.Green
        Me.Label17.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label17.Font = New System.Drawing.Font("ＭＳ 明朝", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.Yellow
        Me.Label17.Location = New System.Drawing.Point(3, 5)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(389, 40)
        Me.Label17.TabIndex = 81
        Me.Label17.Text = "売上伝票　・・"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.F12Label)
        Me.Panel2.Controls.Add(Me.F11Label)
        Me.Panel2.Controls.Add(Me.F10Label)
        Me.Panel2.Controls.Add(Me.F09Label)
        Me.Panel2.Controls.Add(Me.F08Label)
        Me.Panel2.Controls.Add(Me.F07Label)
        Me.Panel2.Controls.Add(Me.F06Label)
        Me.Panel2.Controls.Add(Me.F05Label)
        Me.Panel2.Controls.Add(Me.F04Label)
        Me.Panel2.Controls.Add(Me.F03Label)
        Me.Panel2.Controls.Add(Me.F02Label)
        Me.Panel2.Controls.Add(Me.F01Label)
        Me.Panel2.Controls.Add(Me.Tx_Message)
        Me.Panel2.Controls.Add(Me.Cm_AppendC)
        Me.Panel2.Controls.Add(Me.Cm_Indicate)
        Me.Panel2.Controls.Add(Me.Cm_UpdateC)
        Me.Panel2.Controls.Add(Me.Cm_SelectCm)
        Me.Panel2.Controls.Add(Me.Cm_Last)
        Me.Panel2.Controls.Add(Me.Cm_First)
        Me.Panel2.Controls.Add(Me.Cm_NextCm)
        Me.Panel2.Controls.Add(Me.Cm_Prev)
        Me.Panel2.Controls.Add(Me.Cm_SList)
        Me.Panel2.Controls.Add(Me.Cm_DeleteCm)
        Me.Panel2.Controls.Add(Me.Cm_Execute)
        Me.Panel2.Controls.Add(Me.Cm_Help)
        Me.Panel2.Controls.Add(Me.Cm_EndCm)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 326)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(0, 0, 0, 2)
        Me.Panel2.Size = New System.Drawing.Size(774, 76)
        Me.Panel2.TabIndex = 80
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label16.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label16.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label16.Location = New System.Drawing.Point(4, 302)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(124, 21)
        Me.Label16.TabIndex = 79
        Me.Label16.Text = "摘要"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label15.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label15.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label15.Location = New System.Drawing.Point(468, 276)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(86, 21)
        Me.Label15.TabIndex = 77
        Me.Label15.Text = "合計"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label14.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label14.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label14.Location = New System.Drawing.Point(653, 96)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(101, 21)
        Me.Label14.TabIndex = 73
        Me.Label14.Text = "消費税"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label13.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label13.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label13.Location = New System.Drawing.Point(553, 96)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(101, 21)
        Me.Label13.TabIndex = 71
        Me.Label13.Text = "金額"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label12.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label12.Location = New System.Drawing.Point(468, 96)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(87, 21)
        Me.Label12.TabIndex = 69
        Me.Label12.Text = "単価"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label11.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11.Location = New System.Drawing.Point(430, 96)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(40, 21)
        Me.Label11.TabIndex = 67
        Me.Label11.Text = "単位"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label10.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10.Location = New System.Drawing.Point(360, 96)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(72, 21)
        Me.Label10.TabIndex = 65
        Me.Label10.Text = "数量"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Cs_商品コード
        '
        Me.Cs_商品コード.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Cs_商品コード.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Cs_商品コード.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cs_商品コード.Image = Global.My.Resources.Resources.DropDownButton
        Me.Cs_商品コード.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Cs_商品コード.Location = New System.Drawing.Point(28, 96)
        Me.Cs_商品コード.Name = "Cs_商品コード"
        Me.Cs_商品コード.Size = New System.Drawing.Size(333, 23)
        Me.Cs_商品コード.TabIndex = 62
        Me.Cs_商品コード.TabStop = False
        Me.Cs_商品コード.Text = "商品"
        Me.Cs_商品コード.UseVisualStyleBackColor = False
        '
        'Fr_Uriage
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.Cm_EndCm
        Me.ClientSize = New System.Drawing.Size(774, 402)
        Me.Controls.Add(Me.Hd_得意先コード)
        Me.Controls.Add(Me.Bd_行番号_0)
        Me.Controls.Add(Me.Hd_ランク)
        Me.Controls.Add(Me.Hd_税端数処理区分名称)
        Me.Controls.Add(Me.Hd_税端数桁区分名称)
        Me.Controls.Add(Me.Hd_税期間区分名称)
        Me.Controls.Add(Me.Hd_支払予定日)
        Me.Controls.Add(Me.Hd_得意先名称)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Cs_得意先コード)
        Me.Controls.Add(Me.Vs_Scrl)
        Me.Controls.Add(Me.Hd_伝票区分)
        Me.Controls.Add(Me.Hd_伝票区分名称)
        Me.Controls.Add(Me.Hd_伝票日付)
        Me.Controls.Add(Me.Hd_売上伝票番号)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Bd_商品コード_0)
        Me.Controls.Add(Me.Tx_Mode)
        Me.Controls.Add(Me.Tl_合計消費税額)
        Me.Controls.Add(Me.Bd_消費税額_0)
        Me.Controls.Add(Me.Bd_売上金額_0)
        Me.Controls.Add(Me.Bd_売上単価_0)
        Me.Controls.Add(Me.Tl_摘要)
        Me.Controls.Add(Me.Tl_合計売上金額)
        Me.Controls.Add(Me.Bd_単位_0)
        Me.Controls.Add(Me.Bd_売上数量_0)
        Me.Controls.Add(Me.Bd_商品名称_0)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Cs_商品コード)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.Name = "Fr_Uriage"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "MANDALA.net 販売管理アプリケーション"
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
    Protected Friend WithEvents Mn_EndCm As System.Windows.Forms.MenuItem
    Friend WithEvents Mn_MenuTitle2 As System.Windows.Forms.MenuItem
    Protected Friend WithEvents Mn_ClearItm As System.Windows.Forms.MenuItem
    Protected Friend WithEvents Mn_UndoItem As System.Windows.Forms.MenuItem
    Protected Friend WithEvents Mn_Cancel As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents Mn_DeleteDe As System.Windows.Forms.MenuItem
    Friend WithEvents Mn_UndoDe As System.Windows.Forms.MenuItem
    Friend WithEvents Mn_InsertDe As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents Mn_MenuTitle1 As System.Windows.Forms.MenuItem
    Friend WithEvents Mn_MenuTitle3 As System.Windows.Forms.MenuItem
    Protected Friend WithEvents Mn_SList As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Protected Friend WithEvents Mn_SelectCm As System.Windows.Forms.MenuItem
    Protected Friend WithEvents Mn_UpdateC As System.Windows.Forms.MenuItem
    Protected Friend WithEvents Mn_Indicate As System.Windows.Forms.MenuItem
    Protected Friend WithEvents Mn_AppendC As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Protected Friend WithEvents Mn_Execute As System.Windows.Forms.MenuItem
    Protected Friend WithEvents Mn_DeleteCm As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem16 As System.Windows.Forms.MenuItem
    Friend WithEvents Mn_Master As System.Windows.Forms.MenuItem
    Friend WithEvents Mn_MenuTitle4 As System.Windows.Forms.MenuItem
    Protected Friend WithEvents Mn_First As System.Windows.Forms.MenuItem
    Protected Friend WithEvents Mn_Last As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Protected Friend WithEvents Mn_Prev As System.Windows.Forms.MenuItem
    Protected Friend WithEvents Mn_NextCm As System.Windows.Forms.MenuItem
    Friend WithEvents Mn_MenuTitle5 As System.Windows.Forms.MenuItem
    Protected Friend WithEvents Mn_Help As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents Mn_AboutDialog As System.Windows.Forms.MenuItem
    Friend WithEvents F02Label As System.Windows.Forms.Label
    Friend WithEvents F01Label As System.Windows.Forms.Label
    Protected Friend WithEvents Tx_Message As System.Windows.Forms.TextBox
    Protected Friend WithEvents Cm_AppendC As System.Windows.Forms.Button
    Protected Friend WithEvents Cm_Indicate As System.Windows.Forms.Button
    Protected Friend WithEvents Cm_UpdateC As System.Windows.Forms.Button
    Protected Friend WithEvents Cm_SelectCm As System.Windows.Forms.Button
    Protected Friend WithEvents Cm_Last As System.Windows.Forms.Button
    Protected Friend WithEvents Cm_First As System.Windows.Forms.Button
    Protected Friend WithEvents Cm_NextCm As System.Windows.Forms.Button
    Protected Friend WithEvents Cm_Prev As System.Windows.Forms.Button
    Protected Friend WithEvents Cm_SList As System.Windows.Forms.Button
    Protected Friend WithEvents Cm_DeleteCm As System.Windows.Forms.Button
    Protected Friend WithEvents Cm_Execute As System.Windows.Forms.Button
    Protected Friend WithEvents Cm_Help As System.Windows.Forms.Button
    Protected Friend WithEvents Cm_EndCm As System.Windows.Forms.Button
    Friend WithEvents F03Label As System.Windows.Forms.Label
    Friend WithEvents F12Label As System.Windows.Forms.Label
    Friend WithEvents F11Label As System.Windows.Forms.Label
    Friend WithEvents F10Label As System.Windows.Forms.Label
    Friend WithEvents F09Label As System.Windows.Forms.Label
    Friend WithEvents F08Label As System.Windows.Forms.Label
    Friend WithEvents Bd_行番号_0 As System.Windows.Forms.TextBox
    Friend WithEvents Hd_ランク As System.Windows.Forms.TextBox
    Friend WithEvents Hd_税端数処理区分名称 As System.Windows.Forms.TextBox
    Friend WithEvents Hd_税端数桁区分名称 As System.Windows.Forms.TextBox
    Friend WithEvents Hd_税期間区分名称 As System.Windows.Forms.TextBox
    Friend WithEvents Hd_支払予定日 As System.Windows.Forms.TextBox
    Friend WithEvents Hd_得意先名称 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Cs_得意先コード As System.Windows.Forms.Button
    Private WithEvents Vs_Scrl As System.Windows.Forms.VScrollBar
    Friend WithEvents F07Label As System.Windows.Forms.Label
    Friend WithEvents F06Label As System.Windows.Forms.Label
    Friend WithEvents F05Label As System.Windows.Forms.Label
    Friend WithEvents Hd_得意先コード As System.Windows.Forms.TextBox
    Friend WithEvents Hd_伝票区分 As System.Windows.Forms.TextBox
    Friend WithEvents Hd_伝票区分名称 As System.Windows.Forms.TextBox
    Friend WithEvents Hd_伝票日付 As System.Windows.Forms.TextBox
    Friend WithEvents Hd_売上伝票番号 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Bd_商品コード_0 As System.Windows.Forms.TextBox
    Friend WithEvents Tx_Mode As System.Windows.Forms.TextBox
    Friend WithEvents Tl_合計消費税額 As System.Windows.Forms.TextBox
    Friend WithEvents Bd_消費税額_0 As System.Windows.Forms.TextBox
    Friend WithEvents Bd_売上金額_0 As System.Windows.Forms.TextBox
    Friend WithEvents Bd_売上単価_0 As System.Windows.Forms.TextBox
    Friend WithEvents Tl_摘要 As System.Windows.Forms.TextBox
    Friend WithEvents Tl_合計売上金額 As System.Windows.Forms.TextBox
    Friend WithEvents F04Label As System.Windows.Forms.Label
    Friend WithEvents Bd_単位_0 As System.Windows.Forms.TextBox
    Friend WithEvents Bd_売上数量_0 As System.Windows.Forms.TextBox
    Friend WithEvents Bd_商品名称_0 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Cs_商品コード As System.Windows.Forms.Button
End Class
End Namespace
