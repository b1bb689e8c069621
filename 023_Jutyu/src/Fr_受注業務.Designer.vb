<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Fr_受注業務
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not fB Is Nothing AndAlso Not fB.baseFB.Disposed Then
            fB = fB.Dispose(disposing)
        End If

        If disposing AndAlso Not components Is Nothing Then
            components.Dispose()
        End If
        If disposing AndAlso Not Menu Is Nothing Then
            Menu.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Fr_受注業務))
        Me.Cs_受注日付 = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.FM_Picture3 = New System.Windows.Forms.Panel
        Me.Tx_Message = New System.Windows.Forms.Label
        Me.Cs_商品コード = New System.Windows.Forms.Button
        Me.Cs_発注元コード = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Bd_受注金額_0 = New System.Windows.Forms.TextBox
        Me.Bd_商品単価_0 = New System.Windows.Forms.TextBox
        Me.Tx_Mode = New System.Windows.Forms.TextBox
        Me.Vs_Scrl = New System.Windows.Forms.VScrollBar
        Me.Hd_受注コード = New System.Windows.Forms.TextBox
        Me.Hd_発注元名称 = New System.Windows.Forms.TextBox
        Me.Tl_受注合計金額 = New System.Windows.Forms.TextBox
        Me.Bd_受注個数_0 = New System.Windows.Forms.TextBox
        Me.Bd_商品名称_0 = New System.Windows.Forms.TextBox
        Me.Hd_発注元コード = New System.Windows.Forms.TextBox
        Me.Tl_注釈 = New System.Windows.Forms.TextBox
        Me.Bd_商品コード_0 = New System.Windows.Forms.TextBox
        Me.Hd_受注日付 = New System.Windows.Forms.TextBox
        Me.Bd_明細番号_0 = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.ToolStripBar = New System.Windows.Forms.ToolStrip
        Me.Cm_ClearDe = New System.Windows.Forms.ToolStripButton
        Me.Cm_DeleteDe = New System.Windows.Forms.ToolStripButton
        Me.Cm_InsertDe = New System.Windows.Forms.ToolStripButton
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.Cm_UndoDe = New System.Windows.Forms.ToolStripButton
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel
        Me.Cm_Execute = New System.Windows.Forms.ToolStripButton
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel
        Me.Cm_Cancel = New System.Windows.Forms.ToolStripButton
        Me.ToolStripLabel4 = New System.Windows.Forms.ToolStripLabel
        Me.Cm_AppendC = New System.Windows.Forms.ToolStripButton
        Me.Cm_SelectCm = New System.Windows.Forms.ToolStripButton
        Me.Cm_Indicate = New System.Windows.Forms.ToolStripButton
        Me.Cm_UpdateC = New System.Windows.Forms.ToolStripButton
        Me.ToolStripLabel5 = New System.Windows.Forms.ToolStripLabel
        Me.Cm_DeleteCm = New System.Windows.Forms.ToolStripButton
        Me.ToolStripLabel6 = New System.Windows.Forms.ToolStripLabel
        Me.Cm_First = New System.Windows.Forms.ToolStripButton
        Me.Cm_Prev = New System.Windows.Forms.ToolStripButton
        Me.Cm_NextCm = New System.Windows.Forms.ToolStripButton
        Me.Cm_Last = New System.Windows.Forms.ToolStripButton
        Me.MenuStripBar = New System.Windows.Forms.MenuStrip
        Me.Mn_MenuTitle0 = New System.Windows.Forms.ToolStripMenuItem
        Me.Mn_Hardcopy = New System.Windows.Forms.ToolStripMenuItem
        Me.Mn_EndCm = New System.Windows.Forms.ToolStripMenuItem
        Me.Mn_MenuTitle1 = New System.Windows.Forms.ToolStripMenuItem
        Me.Mn_ClearItm = New System.Windows.Forms.ToolStripMenuItem
        Me.Mn_UndoItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Mn_ClearDe = New System.Windows.Forms.ToolStripMenuItem
        Me.Mn_DeleteDe = New System.Windows.Forms.ToolStripMenuItem
        Me.Mn_InsertDe = New System.Windows.Forms.ToolStripMenuItem
        Me.Mn_UndoDe = New System.Windows.Forms.ToolStripMenuItem
        Me.Mn_Cancel = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.Mn_ItemCut = New System.Windows.Forms.ToolStripMenuItem
        Me.Mn_ItemCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.Mn_ItemPaste = New System.Windows.Forms.ToolStripMenuItem
        Me.Mn_MenuTitle2 = New System.Windows.Forms.ToolStripMenuItem
        Me.Mn_SList = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.Mn_Execute = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.Mn_AppendC = New System.Windows.Forms.ToolStripMenuItem
        Me.Mn_SelectCm = New System.Windows.Forms.ToolStripMenuItem
        Me.Mn_Indicate = New System.Windows.Forms.ToolStripMenuItem
        Me.Mn_UpdateC = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.Mn_DeleteCm = New System.Windows.Forms.ToolStripMenuItem
        Me.Mn_MenuTitle3 = New System.Windows.Forms.ToolStripMenuItem
        Me.Mn_First = New System.Windows.Forms.ToolStripMenuItem
        Me.Mn_Prev = New System.Windows.Forms.ToolStripMenuItem
        Me.Mn_NextCm = New System.Windows.Forms.ToolStripMenuItem
        Me.Mn_Last = New System.Windows.Forms.ToolStripMenuItem
        Me.Mn_MenuTitle4 = New System.Windows.Forms.ToolStripMenuItem
        Me.Mn_WinHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.FM_Picture3.SuspendLayout()
        Me.ToolStripBar.SuspendLayout()
        Me.MenuStripBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'Cs_受注日付
        '
        Me.Cs_受注日付.BackColor = System.Drawing.Color.Brown
        Me.Cs_受注日付.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Cs_受注日付.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cs_受注日付.ForeColor = System.Drawing.Color.White
        Me.Cs_受注日付.Location = New System.Drawing.Point(499, 55)
        Me.Cs_受注日付.Margin = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Cs_受注日付.Name = "Cs_受注日付"
        Me.Cs_受注日付.Size = New System.Drawing.Size(24, 23)
        Me.Cs_受注日付.TabIndex = 95
        Me.Cs_受注日付.TabStop = False
        Me.Cs_受注日付.Text = "▼"
        Me.Cs_受注日付.UseVisualStyleBackColor = False
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.LightSalmon
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(283, 116)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(49, 17)
        Me.Label7.TabIndex = 64
        Me.Label7.Text = "個数"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.LightSalmon
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(331, 116)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(73, 17)
        Me.Label6.TabIndex = 65
        Me.Label6.Text = "単 価"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.LightSalmon
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(107, 116)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(177, 17)
        Me.Label5.TabIndex = 63
        Me.Label5.Text = "商　品　名"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(5, 88)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(110, 20)
        Me.Label4.TabIndex = 60
        Me.Label4.Text = "発注元コード"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.LightSalmon
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(35, 116)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(53, 17)
        Me.Label3.TabIndex = 62
        Me.Label3.Text = "商品"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(335, 59)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(76, 17)
        Me.Label2.TabIndex = 59
        Me.Label2.Text = "受注日付"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.LightSalmon
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(403, 116)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(121, 17)
        Me.Label8.TabIndex = 66
        Me.Label8.Text = "金　額"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'FM_Picture3
        '
        Me.FM_Picture3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FM_Picture3.BackColor = System.Drawing.Color.White
        Me.FM_Picture3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FM_Picture3.Controls.Add(Me.Tx_Message)
        Me.FM_Picture3.Cursor = System.Windows.Forms.Cursors.Default
        Me.FM_Picture3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FM_Picture3.Location = New System.Drawing.Point(-1, 345)
        Me.FM_Picture3.Name = "FM_Picture3"
        Me.FM_Picture3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FM_Picture3.Size = New System.Drawing.Size(543, 25)
        Me.FM_Picture3.TabIndex = 78
        '
        'Tx_Message
        '
        Me.Tx_Message.BackColor = System.Drawing.Color.Transparent
        Me.Tx_Message.Cursor = System.Windows.Forms.Cursors.Default
        Me.Tx_Message.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Tx_Message.ForeColor = System.Drawing.Color.Red
        Me.Tx_Message.Location = New System.Drawing.Point(0, 4)
        Me.Tx_Message.Name = "Tx_Message"
        Me.Tx_Message.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Tx_Message.Size = New System.Drawing.Size(537, 12)
        Me.Tx_Message.TabIndex = 31
        Me.Tx_Message.Text = " エラーやプロンプトのメッセージが出るところです。"
        '
        'Cs_商品コード
        '
        Me.Cs_商品コード.BackColor = System.Drawing.Color.Brown
        Me.Cs_商品コード.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cs_商品コード.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Cs_商品コード.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cs_商品コード.ForeColor = System.Drawing.Color.White
        Me.Cs_商品コード.Location = New System.Drawing.Point(87, 116)
        Me.Cs_商品コード.Name = "Cs_商品コード"
        Me.Cs_商品コード.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cs_商品コード.Size = New System.Drawing.Size(21, 17)
        Me.Cs_商品コード.TabIndex = 77
        Me.Cs_商品コード.TabStop = False
        Me.Cs_商品コード.Text = "▼"
        Me.Cs_商品コード.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Cs_商品コード.UseVisualStyleBackColor = False
        '
        'Cs_発注元コード
        '
        Me.Cs_発注元コード.BackColor = System.Drawing.Color.Brown
        Me.Cs_発注元コード.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cs_発注元コード.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Cs_発注元コード.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cs_発注元コード.ForeColor = System.Drawing.Color.White
        Me.Cs_発注元コード.Location = New System.Drawing.Point(171, 84)
        Me.Cs_発注元コード.Name = "Cs_発注元コード"
        Me.Cs_発注元コード.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cs_発注元コード.Size = New System.Drawing.Size(24, 23)
        Me.Cs_発注元コード.TabIndex = 76
        Me.Cs_発注元コード.TabStop = False
        Me.Cs_発注元コード.Text = "▼"
        Me.Cs_発注元コード.UseVisualStyleBackColor = False
        '
        'Bd_受注金額_0
        '
        Me.Bd_受注金額_0.AcceptsReturn = True
        Me.Bd_受注金額_0.BackColor = System.Drawing.Color.White
        Me.Bd_受注金額_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Bd_受注金額_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Bd_受注金額_0.ForeColor = System.Drawing.Color.Black
        Me.Bd_受注金額_0.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.Bd_受注金額_0.Location = New System.Drawing.Point(403, 136)
        Me.Bd_受注金額_0.Name = "Bd_受注金額_0"
        Me.Bd_受注金額_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Bd_受注金額_0.Size = New System.Drawing.Size(121, 23)
        Me.Bd_受注金額_0.TabIndex = 57
        Me.Bd_受注金額_0.Text = "\#,###,###,##0"
        Me.Bd_受注金額_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Bd_商品単価_0
        '
        Me.Bd_商品単価_0.AcceptsReturn = True
        Me.Bd_商品単価_0.BackColor = System.Drawing.Color.White
        Me.Bd_商品単価_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Bd_商品単価_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Bd_商品単価_0.ForeColor = System.Drawing.Color.Black
        Me.Bd_商品単価_0.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.Bd_商品単価_0.Location = New System.Drawing.Point(331, 136)
        Me.Bd_商品単価_0.Name = "Bd_商品単価_0"
        Me.Bd_商品単価_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Bd_商品単価_0.Size = New System.Drawing.Size(73, 23)
        Me.Bd_商品単価_0.TabIndex = 56
        Me.Bd_商品単価_0.Text = "\###,##0"
        Me.Bd_商品単価_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Tx_Mode
        '
        Me.Tx_Mode.AcceptsReturn = True
        Me.Tx_Mode.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Tx_Mode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tx_Mode.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Tx_Mode.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Tx_Mode.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Tx_Mode.Location = New System.Drawing.Point(3, 55)
        Me.Tx_Mode.Margin = New System.Windows.Forms.Padding(5, 3, 3, 3)
        Me.Tx_Mode.MaxLength = 0
        Me.Tx_Mode.Name = "Tx_Mode"
        Me.Tx_Mode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Tx_Mode.Size = New System.Drawing.Size(41, 23)
        Me.Tx_Mode.TabIndex = 74
        Me.Tx_Mode.Text = "ﾓｰﾄﾞ"
        '
        'Vs_Scrl
        '
        Me.Vs_Scrl.Cursor = System.Windows.Forms.Cursors.Default
        Me.Vs_Scrl.LargeChange = 1
        Me.Vs_Scrl.Location = New System.Drawing.Point(523, 152)
        Me.Vs_Scrl.Maximum = 32767
        Me.Vs_Scrl.Name = "Vs_Scrl"
        Me.Vs_Scrl.Size = New System.Drawing.Size(17, 59)
        Me.Vs_Scrl.TabIndex = 73
        Me.Vs_Scrl.TabStop = True
        '
        'Hd_受注コード
        '
        Me.Hd_受注コード.AcceptsReturn = True
        Me.Hd_受注コード.BackColor = System.Drawing.Color.White
        Me.Hd_受注コード.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Hd_受注コード.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Hd_受注コード.ForeColor = System.Drawing.Color.Black
        Me.Hd_受注コード.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.Hd_受注コード.Location = New System.Drawing.Point(211, 55)
        Me.Hd_受注コード.Margin = New System.Windows.Forms.Padding(5, 3, 3, 3)
        Me.Hd_受注コード.Name = "Hd_受注コード"
        Me.Hd_受注コード.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Hd_受注コード.Size = New System.Drawing.Size(57, 23)
        Me.Hd_受注コード.TabIndex = 70
        Me.Hd_受注コード.Text = "000000"
        '
        'Hd_発注元名称
        '
        Me.Hd_発注元名称.AcceptsReturn = True
        Me.Hd_発注元名称.BackColor = System.Drawing.Color.White
        Me.Hd_発注元名称.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Hd_発注元名称.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Hd_発注元名称.ForeColor = System.Drawing.Color.Black
        Me.Hd_発注元名称.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.Hd_発注元名称.Location = New System.Drawing.Point(323, 84)
        Me.Hd_発注元名称.Name = "Hd_発注元名称"
        Me.Hd_発注元名称.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Hd_発注元名称.Size = New System.Drawing.Size(201, 23)
        Me.Hd_発注元名称.TabIndex = 51
        Me.Hd_発注元名称.Text = "発注元の名前が出るところ"
        '
        'Tl_受注合計金額
        '
        Me.Tl_受注合計金額.AcceptsReturn = True
        Me.Tl_受注合計金額.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Tl_受注合計金額.BackColor = System.Drawing.Color.White
        Me.Tl_受注合計金額.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Tl_受注合計金額.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Tl_受注合計金額.ForeColor = System.Drawing.Color.Black
        Me.Tl_受注合計金額.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.Tl_受注合計金額.Location = New System.Drawing.Point(388, 318)
        Me.Tl_受注合計金額.Name = "Tl_受注合計金額"
        Me.Tl_受注合計金額.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Tl_受注合計金額.Size = New System.Drawing.Size(137, 23)
        Me.Tl_受注合計金額.TabIndex = 58
        Me.Tl_受注合計金額.Text = "\###,###,###,##0"
        Me.Tl_受注合計金額.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Bd_受注個数_0
        '
        Me.Bd_受注個数_0.AcceptsReturn = True
        Me.Bd_受注個数_0.BackColor = System.Drawing.Color.White
        Me.Bd_受注個数_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Bd_受注個数_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Bd_受注個数_0.ForeColor = System.Drawing.Color.Black
        Me.Bd_受注個数_0.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.Bd_受注個数_0.Location = New System.Drawing.Point(283, 136)
        Me.Bd_受注個数_0.Name = "Bd_受注個数_0"
        Me.Bd_受注個数_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Bd_受注個数_0.Size = New System.Drawing.Size(49, 23)
        Me.Bd_受注個数_0.TabIndex = 55
        Me.Bd_受注個数_0.Text = "#,##0"
        Me.Bd_受注個数_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Bd_商品名称_0
        '
        Me.Bd_商品名称_0.AcceptsReturn = True
        Me.Bd_商品名称_0.BackColor = System.Drawing.Color.White
        Me.Bd_商品名称_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Bd_商品名称_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Bd_商品名称_0.ForeColor = System.Drawing.Color.Black
        Me.Bd_商品名称_0.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.Bd_商品名称_0.Location = New System.Drawing.Point(107, 136)
        Me.Bd_商品名称_0.Multiline = True
        Me.Bd_商品名称_0.Name = "Bd_商品名称_0"
        Me.Bd_商品名称_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Bd_商品名称_0.Size = New System.Drawing.Size(177, 23)
        Me.Bd_商品名称_0.TabIndex = 54
        Me.Bd_商品名称_0.Text = "商品名あいうえおかき"
        '
        'Hd_発注元コード
        '
        Me.Hd_発注元コード.AcceptsReturn = True
        Me.Hd_発注元コード.BackColor = System.Drawing.Color.White
        Me.Hd_発注元コード.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Hd_発注元コード.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Hd_発注元コード.ForeColor = System.Drawing.Color.Black
        Me.Hd_発注元コード.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.Hd_発注元コード.Location = New System.Drawing.Point(115, 84)
        Me.Hd_発注元コード.Name = "Hd_発注元コード"
        Me.Hd_発注元コード.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Hd_発注元コード.Size = New System.Drawing.Size(57, 23)
        Me.Hd_発注元コード.TabIndex = 50
        Me.Hd_発注元コード.Text = "@@@@@@"
        '
        'Tl_注釈
        '
        Me.Tl_注釈.AcceptsReturn = True
        Me.Tl_注釈.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Tl_注釈.BackColor = System.Drawing.Color.White
        Me.Tl_注釈.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Tl_注釈.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Tl_注釈.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Tl_注釈.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.Tl_注釈.Location = New System.Drawing.Point(60, 318)
        Me.Tl_注釈.Name = "Tl_注釈"
        Me.Tl_注釈.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Tl_注釈.Size = New System.Drawing.Size(214, 23)
        Me.Tl_注釈.TabIndex = 52
        Me.Tl_注釈.Text = "備考欄いろはにほへとちりぬるをわかよたれそつねならむうい"
        '
        'Bd_商品コード_0
        '
        Me.Bd_商品コード_0.AcceptsReturn = True
        Me.Bd_商品コード_0.BackColor = System.Drawing.Color.White
        Me.Bd_商品コード_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Bd_商品コード_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Bd_商品コード_0.ForeColor = System.Drawing.Color.Black
        Me.Bd_商品コード_0.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.Bd_商品コード_0.Location = New System.Drawing.Point(35, 136)
        Me.Bd_商品コード_0.Name = "Bd_商品コード_0"
        Me.Bd_商品コード_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Bd_商品コード_0.Size = New System.Drawing.Size(73, 23)
        Me.Bd_商品コード_0.TabIndex = 53
        Me.Bd_商品コード_0.Text = "@@@@@@@@"
        '
        'Hd_受注日付
        '
        Me.Hd_受注日付.AcceptsReturn = True
        Me.Hd_受注日付.BackColor = System.Drawing.Color.White
        Me.Hd_受注日付.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Hd_受注日付.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Hd_受注日付.ForeColor = System.Drawing.Color.Black
        Me.Hd_受注日付.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.Hd_受注日付.Location = New System.Drawing.Point(411, 55)
        Me.Hd_受注日付.Margin = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Hd_受注日付.Name = "Hd_受注日付"
        Me.Hd_受注日付.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Hd_受注日付.Size = New System.Drawing.Size(89, 23)
        Me.Hd_受注日付.TabIndex = 49
        Me.Hd_受注日付.Text = "YYYY-MM-DD"
        '
        'Bd_明細番号_0
        '
        Me.Bd_明細番号_0.AcceptsReturn = True
        Me.Bd_明細番号_0.BackColor = System.Drawing.Color.White
        Me.Bd_明細番号_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Bd_明細番号_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Bd_明細番号_0.ForeColor = System.Drawing.Color.Black
        Me.Bd_明細番号_0.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.Bd_明細番号_0.Location = New System.Drawing.Point(3, 136)
        Me.Bd_明細番号_0.Name = "Bd_明細番号_0"
        Me.Bd_明細番号_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Bd_明細番号_0.Size = New System.Drawing.Size(33, 23)
        Me.Bd_明細番号_0.TabIndex = 72
        Me.Bd_明細番号_0.Text = "##0"
        Me.Bd_明細番号_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.LightSalmon
        Me.Label13.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.Location = New System.Drawing.Point(3, 116)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(33, 17)
        Me.Label13.TabIndex = 71
        Me.Label13.Text = "No."
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(99, 59)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(110, 17)
        Me.Label1.TabIndex = 69
        Me.Label1.Text = "受注伝票番号"
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(249, 88)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(76, 17)
        Me.Label11.TabIndex = 68
        Me.Label11.Text = "発注元名"
        '
        'Label10
        '
        Me.Label10.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(4, 322)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(60, 17)
        Me.Label10.TabIndex = 61
        Me.Label10.Text = "備考欄"
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(280, 322)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(110, 17)
        Me.Label9.TabIndex = 67
        Me.Label9.Text = "受注合計金額"
        '
        'ToolStripBar
        '
        Me.ToolStripBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Cm_ClearDe, Me.Cm_DeleteDe, Me.Cm_InsertDe, Me.ToolStripLabel1, Me.Cm_UndoDe, Me.ToolStripLabel2, Me.Cm_Execute, Me.ToolStripLabel3, Me.Cm_Cancel, Me.ToolStripLabel4, Me.Cm_AppendC, Me.Cm_SelectCm, Me.Cm_Indicate, Me.Cm_UpdateC, Me.ToolStripLabel5, Me.Cm_DeleteCm, Me.ToolStripLabel6, Me.Cm_First, Me.Cm_Prev, Me.Cm_NextCm, Me.Cm_Last})
        Me.ToolStripBar.Location = New System.Drawing.Point(0, 24)
        Me.ToolStripBar.Name = "ToolStripBar"
        Me.ToolStripBar.Size = New System.Drawing.Size(542, 25)
        Me.ToolStripBar.TabIndex = 96
        Me.ToolStripBar.Text = "ToolStrip1"
        '
        'Cm_ClearDe
        '
        Me.Cm_ClearDe.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Cm_ClearDe.Image = CType(resources.GetObject("Cm_ClearDe.Image"), System.Drawing.Image)
        Me.Cm_ClearDe.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Cm_ClearDe.Name = "Cm_ClearDe"
        Me.Cm_ClearDe.Size = New System.Drawing.Size(23, 22)
        Me.Cm_ClearDe.Text = "初"
        Me.Cm_ClearDe.ToolTipText = "明細行初期化"
        '
        'Cm_DeleteDe
        '
        Me.Cm_DeleteDe.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Cm_DeleteDe.Image = CType(resources.GetObject("Cm_DeleteDe.Image"), System.Drawing.Image)
        Me.Cm_DeleteDe.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Cm_DeleteDe.Name = "Cm_DeleteDe"
        Me.Cm_DeleteDe.Size = New System.Drawing.Size(23, 22)
        Me.Cm_DeleteDe.Text = "削"
        Me.Cm_DeleteDe.ToolTipText = "明細行削除"
        '
        'Cm_InsertDe
        '
        Me.Cm_InsertDe.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Cm_InsertDe.Image = CType(resources.GetObject("Cm_InsertDe.Image"), System.Drawing.Image)
        Me.Cm_InsertDe.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Cm_InsertDe.Name = "Cm_InsertDe"
        Me.Cm_InsertDe.Size = New System.Drawing.Size(23, 22)
        Me.Cm_InsertDe.Text = "挿"
        Me.Cm_InsertDe.ToolTipText = "明細行挿入"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(8, 22)
        Me.ToolStripLabel1.Text = " "
        '
        'Cm_UndoDe
        '
        Me.Cm_UndoDe.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Cm_UndoDe.Image = CType(resources.GetObject("Cm_UndoDe.Image"), System.Drawing.Image)
        Me.Cm_UndoDe.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Cm_UndoDe.Name = "Cm_UndoDe"
        Me.Cm_UndoDe.Size = New System.Drawing.Size(23, 22)
        Me.Cm_UndoDe.Text = "復"
        Me.Cm_UndoDe.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Cm_UndoDe.ToolTipText = "明細行復元"
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(21, 22)
        Me.ToolStripLabel2.Text = "　　"
        '
        'Cm_Execute
        '
        Me.Cm_Execute.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Cm_Execute.Image = CType(resources.GetObject("Cm_Execute.Image"), System.Drawing.Image)
        Me.Cm_Execute.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Cm_Execute.Name = "Cm_Execute"
        Me.Cm_Execute.Size = New System.Drawing.Size(23, 22)
        Me.Cm_Execute.Text = "登"
        Me.Cm_Execute.ToolTipText = "登録"
        '
        'ToolStripLabel3
        '
        Me.ToolStripLabel3.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ToolStripLabel3.Name = "ToolStripLabel3"
        Me.ToolStripLabel3.Size = New System.Drawing.Size(8, 22)
        Me.ToolStripLabel3.Text = " "
        '
        'Cm_Cancel
        '
        Me.Cm_Cancel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Cm_Cancel.Image = CType(resources.GetObject("Cm_Cancel.Image"), System.Drawing.Image)
        Me.Cm_Cancel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Cm_Cancel.Name = "Cm_Cancel"
        Me.Cm_Cancel.Size = New System.Drawing.Size(23, 22)
        Me.Cm_Cancel.Text = "当"
        Me.Cm_Cancel.ToolTipText = "当初の画面復元"
        '
        'ToolStripLabel4
        '
        Me.ToolStripLabel4.Name = "ToolStripLabel4"
        Me.ToolStripLabel4.Size = New System.Drawing.Size(21, 22)
        Me.ToolStripLabel4.Text = "　　"
        '
        'Cm_AppendC
        '
        Me.Cm_AppendC.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Cm_AppendC.Image = CType(resources.GetObject("Cm_AppendC.Image"), System.Drawing.Image)
        Me.Cm_AppendC.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Cm_AppendC.Name = "Cm_AppendC"
        Me.Cm_AppendC.Size = New System.Drawing.Size(23, 22)
        Me.Cm_AppendC.Text = "追"
        Me.Cm_AppendC.ToolTipText = "データ追加"
        '
        'Cm_SelectCm
        '
        Me.Cm_SelectCm.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Cm_SelectCm.Image = CType(resources.GetObject("Cm_SelectCm.Image"), System.Drawing.Image)
        Me.Cm_SelectCm.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Cm_SelectCm.Name = "Cm_SelectCm"
        Me.Cm_SelectCm.Size = New System.Drawing.Size(23, 22)
        Me.Cm_SelectCm.Text = "選"
        Me.Cm_SelectCm.ToolTipText = "データ選択"
        '
        'Cm_Indicate
        '
        Me.Cm_Indicate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Cm_Indicate.Image = CType(resources.GetObject("Cm_Indicate.Image"), System.Drawing.Image)
        Me.Cm_Indicate.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Cm_Indicate.Name = "Cm_Indicate"
        Me.Cm_Indicate.Size = New System.Drawing.Size(23, 22)
        Me.Cm_Indicate.Text = "表"
        Me.Cm_Indicate.ToolTipText = "データ表示"
        '
        'Cm_UpdateC
        '
        Me.Cm_UpdateC.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Cm_UpdateC.Image = CType(resources.GetObject("Cm_UpdateC.Image"), System.Drawing.Image)
        Me.Cm_UpdateC.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Cm_UpdateC.Name = "Cm_UpdateC"
        Me.Cm_UpdateC.Size = New System.Drawing.Size(23, 22)
        Me.Cm_UpdateC.Text = "更"
        Me.Cm_UpdateC.ToolTipText = "データ更新"
        '
        'ToolStripLabel5
        '
        Me.ToolStripLabel5.Name = "ToolStripLabel5"
        Me.ToolStripLabel5.Size = New System.Drawing.Size(21, 22)
        Me.ToolStripLabel5.Text = "　　"
        '
        'Cm_DeleteCm
        '
        Me.Cm_DeleteCm.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Cm_DeleteCm.Image = CType(resources.GetObject("Cm_DeleteCm.Image"), System.Drawing.Image)
        Me.Cm_DeleteCm.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Cm_DeleteCm.Name = "Cm_DeleteCm"
        Me.Cm_DeleteCm.Size = New System.Drawing.Size(23, 22)
        Me.Cm_DeleteCm.Text = "削"
        Me.Cm_DeleteCm.ToolTipText = "伝票削除"
        '
        'ToolStripLabel6
        '
        Me.ToolStripLabel6.Name = "ToolStripLabel6"
        Me.ToolStripLabel6.Size = New System.Drawing.Size(21, 22)
        Me.ToolStripLabel6.Text = "　　"
        '
        'Cm_First
        '
        Me.Cm_First.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Cm_First.Image = CType(resources.GetObject("Cm_First.Image"), System.Drawing.Image)
        Me.Cm_First.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Cm_First.Name = "Cm_First"
        Me.Cm_First.Size = New System.Drawing.Size(23, 22)
        Me.Cm_First.Text = "頭"
        Me.Cm_First.ToolTipText = "先頭データに移動"
        '
        'Cm_Prev
        '
        Me.Cm_Prev.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Cm_Prev.Image = CType(resources.GetObject("Cm_Prev.Image"), System.Drawing.Image)
        Me.Cm_Prev.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Cm_Prev.Name = "Cm_Prev"
        Me.Cm_Prev.Size = New System.Drawing.Size(23, 22)
        Me.Cm_Prev.Text = "前"
        Me.Cm_Prev.ToolTipText = "一つ前のデータに移動"
        '
        'Cm_NextCm
        '
        Me.Cm_NextCm.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Cm_NextCm.Image = CType(resources.GetObject("Cm_NextCm.Image"), System.Drawing.Image)
        Me.Cm_NextCm.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Cm_NextCm.Name = "Cm_NextCm"
        Me.Cm_NextCm.Size = New System.Drawing.Size(23, 22)
        Me.Cm_NextCm.Text = "次"
        Me.Cm_NextCm.ToolTipText = "次のデータに移動"
        '
        'Cm_Last
        '
        Me.Cm_Last.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Cm_Last.Image = CType(resources.GetObject("Cm_Last.Image"), System.Drawing.Image)
        Me.Cm_Last.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Cm_Last.Name = "Cm_Last"
        Me.Cm_Last.Size = New System.Drawing.Size(23, 22)
        Me.Cm_Last.Text = "尾"
        Me.Cm_Last.ToolTipText = "最終データに移動"
        '
        'MenuStripBar
        '
        Me.MenuStripBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Mn_MenuTitle0, Me.Mn_MenuTitle1, Me.Mn_MenuTitle2, Me.Mn_MenuTitle3, Me.Mn_MenuTitle4})
        Me.MenuStripBar.Location = New System.Drawing.Point(0, 0)
        Me.MenuStripBar.Name = "MenuStripBar"
        Me.MenuStripBar.Size = New System.Drawing.Size(542, 24)
        Me.MenuStripBar.TabIndex = 97
        Me.MenuStripBar.Text = "MenuStrip1"
        '
        'Mn_MenuTitle0
        '
        Me.Mn_MenuTitle0.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Mn_Hardcopy, Me.Mn_EndCm})
        Me.Mn_MenuTitle0.Name = "Mn_MenuTitle0"
        Me.Mn_MenuTitle0.Size = New System.Drawing.Size(68, 20)
        Me.Mn_MenuTitle0.Text = "主操作(&F)"
        '
        'Mn_Hardcopy
        '
        Me.Mn_Hardcopy.Name = "Mn_Hardcopy"
        Me.Mn_Hardcopy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.Mn_Hardcopy.Size = New System.Drawing.Size(178, 22)
        Me.Mn_Hardcopy.Text = "ハードコピー(&P)"
        '
        'Mn_EndCm
        '
        Me.Mn_EndCm.Name = "Mn_EndCm"
        Me.Mn_EndCm.Size = New System.Drawing.Size(178, 22)
        Me.Mn_EndCm.Text = "終了"
        '
        'Mn_MenuTitle1
        '
        Me.Mn_MenuTitle1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Mn_ClearItm, Me.Mn_UndoItem, Me.Mn_ClearDe, Me.Mn_DeleteDe, Me.Mn_InsertDe, Me.Mn_UndoDe, Me.Mn_Cancel, Me.ToolStripSeparator4, Me.Mn_ItemCut, Me.Mn_ItemCopy, Me.Mn_ItemPaste})
        Me.Mn_MenuTitle1.Name = "Mn_MenuTitle1"
        Me.Mn_MenuTitle1.Size = New System.Drawing.Size(56, 20)
        Me.Mn_MenuTitle1.Text = "編集(&E)"
        '
        'Mn_ClearItm
        '
        Me.Mn_ClearItm.Name = "Mn_ClearItm"
        Me.Mn_ClearItm.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.I), System.Windows.Forms.Keys)
        Me.Mn_ClearItm.Size = New System.Drawing.Size(194, 22)
        Me.Mn_ClearItm.Text = "項目初期化(&I)"
        '
        'Mn_UndoItem
        '
        Me.Mn_UndoItem.Name = "Mn_UndoItem"
        Me.Mn_UndoItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.Mn_UndoItem.Size = New System.Drawing.Size(194, 22)
        Me.Mn_UndoItem.Text = "項目復元(&F)"
        '
        'Mn_ClearDe
        '
        Me.Mn_ClearDe.Name = "Mn_ClearDe"
        Me.Mn_ClearDe.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.L), System.Windows.Forms.Keys)
        Me.Mn_ClearDe.Size = New System.Drawing.Size(194, 22)
        Me.Mn_ClearDe.Text = "明細行初期化(&B)"
        '
        'Mn_DeleteDe
        '
        Me.Mn_DeleteDe.Name = "Mn_DeleteDe"
        Me.Mn_DeleteDe.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.M), System.Windows.Forms.Keys)
        Me.Mn_DeleteDe.Size = New System.Drawing.Size(194, 22)
        Me.Mn_DeleteDe.Text = "明細行削除(&D)"
        '
        'Mn_InsertDe
        '
        Me.Mn_InsertDe.Name = "Mn_InsertDe"
        Me.Mn_InsertDe.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.Mn_InsertDe.Size = New System.Drawing.Size(194, 22)
        Me.Mn_InsertDe.Text = "明細行挿入(&N)"
        '
        'Mn_UndoDe
        '
        Me.Mn_UndoDe.Name = "Mn_UndoDe"
        Me.Mn_UndoDe.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.Mn_UndoDe.Size = New System.Drawing.Size(194, 22)
        Me.Mn_UndoDe.Text = "明細行復元(&R)"
        '
        'Mn_Cancel
        '
        Me.Mn_Cancel.Name = "Mn_Cancel"
        Me.Mn_Cancel.ShortcutKeys = System.Windows.Forms.Keys.F11
        Me.Mn_Cancel.Size = New System.Drawing.Size(194, 22)
        Me.Mn_Cancel.Text = "当初の画面復元(&S)"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(191, 6)
        '
        'Mn_ItemCut
        '
        Me.Mn_ItemCut.Name = "Mn_ItemCut"
        Me.Mn_ItemCut.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.Mn_ItemCut.Size = New System.Drawing.Size(194, 22)
        Me.Mn_ItemCut.Text = "切り取り(&T)"
        '
        'Mn_ItemCopy
        '
        Me.Mn_ItemCopy.Name = "Mn_ItemCopy"
        Me.Mn_ItemCopy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.Mn_ItemCopy.Size = New System.Drawing.Size(194, 22)
        Me.Mn_ItemCopy.Text = "コピー(&C)"
        '
        'Mn_ItemPaste
        '
        Me.Mn_ItemPaste.Name = "Mn_ItemPaste"
        Me.Mn_ItemPaste.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.Mn_ItemPaste.Size = New System.Drawing.Size(194, 22)
        Me.Mn_ItemPaste.Text = "貼り付け(&P)"
        '
        'Mn_MenuTitle2
        '
        Me.Mn_MenuTitle2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Mn_SList, Me.ToolStripSeparator1, Me.Mn_Execute, Me.ToolStripSeparator2, Me.Mn_AppendC, Me.Mn_SelectCm, Me.Mn_Indicate, Me.Mn_UpdateC, Me.ToolStripSeparator3, Me.Mn_DeleteCm})
        Me.Mn_MenuTitle2.Name = "Mn_MenuTitle2"
        Me.Mn_MenuTitle2.Size = New System.Drawing.Size(57, 20)
        Me.Mn_MenuTitle2.Text = "操作(&O)"
        '
        'Mn_SList
        '
        Me.Mn_SList.Name = "Mn_SList"
        Me.Mn_SList.ShortcutKeys = System.Windows.Forms.Keys.F6
        Me.Mn_SList.Size = New System.Drawing.Size(182, 22)
        Me.Mn_SList.Text = "候補の一覧(&L)..."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(179, 6)
        '
        'Mn_Execute
        '
        Me.Mn_Execute.Name = "Mn_Execute"
        Me.Mn_Execute.ShortcutKeys = System.Windows.Forms.Keys.F12
        Me.Mn_Execute.Size = New System.Drawing.Size(182, 22)
        Me.Mn_Execute.Text = "データ登録(&E)"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(179, 6)
        '
        'Mn_AppendC
        '
        Me.Mn_AppendC.Name = "Mn_AppendC"
        Me.Mn_AppendC.ShortcutKeys = System.Windows.Forms.Keys.F7
        Me.Mn_AppendC.Size = New System.Drawing.Size(182, 22)
        Me.Mn_AppendC.Text = "データ追加(&A)"
        '
        'Mn_SelectCm
        '
        Me.Mn_SelectCm.Name = "Mn_SelectCm"
        Me.Mn_SelectCm.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.Mn_SelectCm.Size = New System.Drawing.Size(182, 22)
        Me.Mn_SelectCm.Text = "データ選択(&S)..."
        '
        'Mn_Indicate
        '
        Me.Mn_Indicate.Name = "Mn_Indicate"
        Me.Mn_Indicate.ShortcutKeys = System.Windows.Forms.Keys.F8
        Me.Mn_Indicate.Size = New System.Drawing.Size(182, 22)
        Me.Mn_Indicate.Text = "データ表示(&I)"
        '
        'Mn_UpdateC
        '
        Me.Mn_UpdateC.Name = "Mn_UpdateC"
        Me.Mn_UpdateC.ShortcutKeys = System.Windows.Forms.Keys.F9
        Me.Mn_UpdateC.Size = New System.Drawing.Size(182, 22)
        Me.Mn_UpdateC.Text = "データ更新(&U)"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(179, 6)
        '
        'Mn_DeleteCm
        '
        Me.Mn_DeleteCm.Name = "Mn_DeleteCm"
        Me.Mn_DeleteCm.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.Mn_DeleteCm.Size = New System.Drawing.Size(182, 22)
        Me.Mn_DeleteCm.Text = "伝票の削除(&D)"
        '
        'Mn_MenuTitle3
        '
        Me.Mn_MenuTitle3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Mn_First, Me.Mn_Prev, Me.Mn_NextCm, Me.Mn_Last})
        Me.Mn_MenuTitle3.Name = "Mn_MenuTitle3"
        Me.Mn_MenuTitle3.Size = New System.Drawing.Size(65, 20)
        Me.Mn_MenuTitle3.Text = " データ(&D)"
        '
        'Mn_First
        '
        Me.Mn_First.Name = "Mn_First"
        Me.Mn_First.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.Mn_First.Size = New System.Drawing.Size(127, 22)
        Me.Mn_First.Text = "先頭(&F)"
        '
        'Mn_Prev
        '
        Me.Mn_Prev.Name = "Mn_Prev"
        Me.Mn_Prev.ShortcutKeys = System.Windows.Forms.Keys.F2
        Me.Mn_Prev.Size = New System.Drawing.Size(127, 22)
        Me.Mn_Prev.Text = "前(&P)"
        '
        'Mn_NextCm
        '
        Me.Mn_NextCm.Name = "Mn_NextCm"
        Me.Mn_NextCm.ShortcutKeys = System.Windows.Forms.Keys.F3
        Me.Mn_NextCm.Size = New System.Drawing.Size(127, 22)
        Me.Mn_NextCm.Text = "次(&N)"
        '
        'Mn_Last
        '
        Me.Mn_Last.Name = "Mn_Last"
        Me.Mn_Last.ShortcutKeys = System.Windows.Forms.Keys.F4
        Me.Mn_Last.Size = New System.Drawing.Size(127, 22)
        Me.Mn_Last.Text = "最終(&L)"
        '
        'Mn_MenuTitle4
        '
        Me.Mn_MenuTitle4.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Mn_WinHelp})
        Me.Mn_MenuTitle4.Name = "Mn_MenuTitle4"
        Me.Mn_MenuTitle4.Size = New System.Drawing.Size(62, 20)
        Me.Mn_MenuTitle4.Text = "ヘルプ(&H)"
        '
        'Mn_WinHelp
        '
        Me.Mn_WinHelp.Name = "Mn_WinHelp"
        Me.Mn_WinHelp.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F1), System.Windows.Forms.Keys)
        Me.Mn_WinHelp.Size = New System.Drawing.Size(171, 22)
        Me.Mn_WinHelp.Text = "操作法(&O)..."
        '
        'Fr_受注業務
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(542, 370)
        Me.Controls.Add(Me.ToolStripBar)
        Me.Controls.Add(Me.MenuStripBar)
        Me.Controls.Add(Me.Cs_商品コード)
        Me.Controls.Add(Me.Cs_受注日付)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.FM_Picture3)
        Me.Controls.Add(Me.Cs_発注元コード)
        Me.Controls.Add(Me.Bd_受注金額_0)
        Me.Controls.Add(Me.Bd_商品単価_0)
        Me.Controls.Add(Me.Tx_Mode)
        Me.Controls.Add(Me.Vs_Scrl)
        Me.Controls.Add(Me.Hd_受注コード)
        Me.Controls.Add(Me.Hd_発注元名称)
        Me.Controls.Add(Me.Tl_受注合計金額)
        Me.Controls.Add(Me.Bd_受注個数_0)
        Me.Controls.Add(Me.Bd_商品名称_0)
        Me.Controls.Add(Me.Hd_発注元コード)
        Me.Controls.Add(Me.Tl_注釈)
        Me.Controls.Add(Me.Bd_商品コード_0)
        Me.Controls.Add(Me.Hd_受注日付)
        Me.Controls.Add(Me.Bd_明細番号_0)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold)
        Me.ForeColor = System.Drawing.Color.Maroon
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Fr_受注業務"
        Me.Text = "受注計上"
        Me.FM_Picture3.ResumeLayout(False)
        Me.ToolStripBar.ResumeLayout(False)
        Me.ToolStripBar.PerformLayout()
        Me.MenuStripBar.ResumeLayout(False)
        Me.MenuStripBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Cs_受注日付 As System.Windows.Forms.Button
    Private WithEvents Label7 As System.Windows.Forms.Label
    Private WithEvents Label6 As System.Windows.Forms.Label
    Private WithEvents Label5 As System.Windows.Forms.Label
    Private WithEvents Label4 As System.Windows.Forms.Label
    Private WithEvents Label3 As System.Windows.Forms.Label
    Private WithEvents Label2 As System.Windows.Forms.Label
    Private WithEvents Label8 As System.Windows.Forms.Label
    Private WithEvents FM_Picture3 As System.Windows.Forms.Panel
    Private WithEvents Tx_Message As System.Windows.Forms.Label
    Friend WithEvents Cs_商品コード As System.Windows.Forms.Button
    Friend WithEvents Cs_発注元コード As System.Windows.Forms.Button
    Private WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Private WithEvents Bd_受注金額_0 As System.Windows.Forms.TextBox
    Private WithEvents Bd_商品単価_0 As System.Windows.Forms.TextBox
    Private WithEvents Tx_Mode As System.Windows.Forms.TextBox
    Private WithEvents Vs_Scrl As System.Windows.Forms.VScrollBar
    Private WithEvents Hd_受注コード As System.Windows.Forms.TextBox
    Private WithEvents Hd_発注元名称 As System.Windows.Forms.TextBox
    Private WithEvents Tl_受注合計金額 As System.Windows.Forms.TextBox
    Private WithEvents Bd_受注個数_0 As System.Windows.Forms.TextBox
    Private WithEvents Bd_商品名称_0 As System.Windows.Forms.TextBox
    Private WithEvents Hd_発注元コード As System.Windows.Forms.TextBox
    Private WithEvents Tl_注釈 As System.Windows.Forms.TextBox
    Private WithEvents Bd_商品コード_0 As System.Windows.Forms.TextBox
    Private WithEvents Hd_受注日付 As System.Windows.Forms.TextBox
    Private WithEvents Bd_明細番号_0 As System.Windows.Forms.TextBox
    Private WithEvents Label13 As System.Windows.Forms.Label
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents Label11 As System.Windows.Forms.Label
    Private WithEvents Label10 As System.Windows.Forms.Label
    Private WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents ToolStripBar As System.Windows.Forms.ToolStrip
    Friend WithEvents Cm_ClearDe As System.Windows.Forms.ToolStripButton
    Friend WithEvents Cm_DeleteDe As System.Windows.Forms.ToolStripButton
    Friend WithEvents Cm_InsertDe As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents Cm_UndoDe As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents Cm_Execute As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel3 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents Cm_Cancel As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel4 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents Cm_AppendC As System.Windows.Forms.ToolStripButton
    Friend WithEvents Cm_SelectCm As System.Windows.Forms.ToolStripButton
    Friend WithEvents Cm_Indicate As System.Windows.Forms.ToolStripButton
    Friend WithEvents Cm_UpdateC As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel5 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents Cm_DeleteCm As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel6 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents Cm_First As System.Windows.Forms.ToolStripButton
    Friend WithEvents Cm_Prev As System.Windows.Forms.ToolStripButton
    Friend WithEvents Cm_NextCm As System.Windows.Forms.ToolStripButton
    Friend WithEvents Cm_Last As System.Windows.Forms.ToolStripButton
    Friend WithEvents MenuStripBar As System.Windows.Forms.MenuStrip
    Friend WithEvents Mn_MenuTitle0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mn_MenuTitle1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mn_MenuTitle2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mn_SList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Mn_Execute As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Mn_AppendC As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mn_SelectCm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mn_Indicate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mn_UpdateC As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Mn_DeleteCm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mn_MenuTitle3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mn_First As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mn_Prev As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mn_NextCm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mn_Last As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mn_MenuTitle4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mn_WinHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mn_Hardcopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mn_EndCm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mn_ClearItm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mn_UndoItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mn_ClearDe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mn_DeleteDe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mn_InsertDe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mn_UndoDe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mn_Cancel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Mn_ItemCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mn_ItemCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mn_ItemPaste As System.Windows.Forms.ToolStripMenuItem
End Class
