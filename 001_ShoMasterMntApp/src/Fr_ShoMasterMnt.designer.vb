<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Fr_ShoMasterMnt
#Region "Windows フォーム デザイナによって生成されたコード "
    Inherits SyveTec.DataInputForm
	
    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer
    Friend WithEvents Tl_単価C As System.Windows.Forms.TextBox
	Friend WithEvents Label9 As System.Windows.Forms.Label
	Friend WithEvents Tl_単価B As System.Windows.Forms.TextBox
	Friend WithEvents Label8 As System.Windows.Forms.Label
	Friend WithEvents Tl_単価A As System.Windows.Forms.TextBox
	Friend WithEvents Label7 As System.Windows.Forms.Label
	Friend WithEvents Tl_数量入力可否区分名称 As System.Windows.Forms.TextBox
	Friend WithEvents Tl_数量入力可否区分 As System.Windows.Forms.TextBox
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents Tl_税率名称 As System.Windows.Forms.TextBox
	Friend WithEvents Tl_税率コード As System.Windows.Forms.TextBox
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents Tl_単位 As System.Windows.Forms.TextBox
	Friend WithEvents Tl_商品名称 As System.Windows.Forms.TextBox
	Friend WithEvents Hd_商品コード As System.Windows.Forms.TextBox
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Private WithEvents Tx_Mode As System.Windows.Forms.TextBox
	Friend WithEvents Label1 As System.Windows.Forms.Label

	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overloads Overrides Sub Dispose(disposing As Boolean)
		If fB IsNot Nothing AndAlso Not fB.baseFB.Disposed Then
			fB = fB.Dispose(disposing)
		End If
		If disposing Then
			If components IsNot Nothing Then
				components.Dispose()
			End If

			If Not Menu Is Nothing Then
				Menu.Dispose()

			End If
		End If

		MyBase.Dispose(disposing)
	End Sub

	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Fr_ShoMasterMnt))
        Me.Tl_単価C = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Tl_単価B = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Tl_単価A = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Tl_数量入力可否区分名称 = New System.Windows.Forms.TextBox
        Me.Tl_数量入力可否区分 = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Tl_税率名称 = New System.Windows.Forms.TextBox
        Me.Tl_税率コード = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Tl_単位 = New System.Windows.Forms.TextBox
        Me.Tl_商品名称 = New System.Windows.Forms.TextBox
        Me.Hd_商品コード = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Tx_Mode = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Tl_単価C
        '
        Me.Tl_単価C.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tl_単価C.Location = New System.Drawing.Point(123, 187)
        Me.Tl_単価C.Multiline = True
        Me.Tl_単価C.Name = "Tl_単価C"
        Me.Tl_単価C.Size = New System.Drawing.Size(90, 20)
        Me.Tl_単価C.TabIndex = 46
        Me.Tl_単価C.Text = "999,999.99"
        Me.Tl_単価C.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label9.Location = New System.Drawing.Point(4, 187)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(120, 20)
        Me.Label9.TabIndex = 45
        Me.Label9.Text = "ランクC単価"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Tl_単価B
        '
        Me.Tl_単価B.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tl_単価B.Location = New System.Drawing.Point(123, 168)
        Me.Tl_単価B.Multiline = True
        Me.Tl_単価B.Name = "Tl_単価B"
        Me.Tl_単価B.Size = New System.Drawing.Size(90, 20)
        Me.Tl_単価B.TabIndex = 44
        Me.Tl_単価B.Text = "999,999.99"
        Me.Tl_単価B.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label8.Location = New System.Drawing.Point(4, 168)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(120, 20)
        Me.Label8.TabIndex = 43
        Me.Label8.Text = "ランクB単価"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Tl_単価A
        '
        Me.Tl_単価A.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tl_単価A.Location = New System.Drawing.Point(123, 149)
        Me.Tl_単価A.Multiline = True
        Me.Tl_単価A.Name = "Tl_単価A"
        Me.Tl_単価A.Size = New System.Drawing.Size(90, 20)
        Me.Tl_単価A.TabIndex = 42
        Me.Tl_単価A.Text = "999,999.99"
        Me.Tl_単価A.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label7.Location = New System.Drawing.Point(4, 149)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(120, 20)
        Me.Label7.TabIndex = 41
        Me.Label7.Text = "ランクA単価"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Tl_数量入力可否区分名称
        '
        Me.Tl_数量入力可否区分名称.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tl_数量入力可否区分名称.Location = New System.Drawing.Point(140, 126)
        Me.Tl_数量入力可否区分名称.Multiline = True
        Me.Tl_数量入力可否区分名称.Name = "Tl_数量入力可否区分名称"
        Me.Tl_数量入力可否区分名称.Size = New System.Drawing.Size(24, 20)
        Me.Tl_数量入力可否区分名称.TabIndex = 40
        Me.Tl_数量入力可否区分名称.Text = "Ｎ"
        '
        'Tl_数量入力可否区分
        '
        Me.Tl_数量入力可否区分.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tl_数量入力可否区分.Location = New System.Drawing.Point(123, 126)
        Me.Tl_数量入力可否区分.Multiline = True
        Me.Tl_数量入力可否区分.Name = "Tl_数量入力可否区分"
        Me.Tl_数量入力可否区分.Size = New System.Drawing.Size(18, 20)
        Me.Tl_数量入力可否区分.TabIndex = 39
        Me.Tl_数量入力可否区分.Text = "9"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label6.Location = New System.Drawing.Point(4, 126)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(120, 20)
        Me.Label6.TabIndex = 38
        Me.Label6.Text = "数量入力可否"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Tl_税率名称
        '
        Me.Tl_税率名称.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tl_税率名称.Location = New System.Drawing.Point(140, 107)
        Me.Tl_税率名称.Multiline = True
        Me.Tl_税率名称.Name = "Tl_税率名称"
        Me.Tl_税率名称.Size = New System.Drawing.Size(73, 20)
        Me.Tl_税率名称.TabIndex = 37
        Me.Tl_税率名称.Text = "ＮＮＮＮ"
        '
        'Tl_税率コード
        '
        Me.Tl_税率コード.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tl_税率コード.Location = New System.Drawing.Point(123, 107)
        Me.Tl_税率コード.Multiline = True
        Me.Tl_税率コード.Name = "Tl_税率コード"
        Me.Tl_税率コード.Size = New System.Drawing.Size(18, 20)
        Me.Tl_税率コード.TabIndex = 36
        Me.Tl_税率コード.Text = "9"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label5.Location = New System.Drawing.Point(4, 107)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(120, 20)
        Me.Label5.TabIndex = 35
        Me.Label5.Text = "消費税コード"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Tl_単位
        '
        Me.Tl_単位.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tl_単位.Location = New System.Drawing.Point(123, 88)
        Me.Tl_単位.Multiline = True
        Me.Tl_単位.Name = "Tl_単位"
        Me.Tl_単位.Size = New System.Drawing.Size(40, 20)
        Me.Tl_単位.TabIndex = 33
        Me.Tl_単位.Text = "ＮＮ"
        '
        'Tl_商品名称
        '
        Me.Tl_商品名称.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tl_商品名称.Location = New System.Drawing.Point(123, 65)
        Me.Tl_商品名称.Multiline = True
        Me.Tl_商品名称.Name = "Tl_商品名称"
        Me.Tl_商品名称.Size = New System.Drawing.Size(248, 20)
        Me.Tl_商品名称.TabIndex = 32
        Me.Tl_商品名称.Text = "ＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮ"
        '
        'Hd_商品コード
        '
        Me.Hd_商品コード.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Hd_商品コード.Location = New System.Drawing.Point(123, 40)
        Me.Hd_商品コード.Multiline = True
        Me.Hd_商品コード.Name = "Hd_商品コード"
        Me.Hd_商品コード.Size = New System.Drawing.Size(72, 20)
        Me.Hd_商品コード.TabIndex = 31
        Me.Hd_商品コード.Text = "XX345678"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label4.Location = New System.Drawing.Point(4, 88)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 20)
        Me.Label4.TabIndex = 30
        Me.Label4.Text = "単位"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label3.Location = New System.Drawing.Point(4, 65)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 20)
        Me.Label3.TabIndex = 29
        Me.Label3.Text = "名称"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label2.Location = New System.Drawing.Point(4, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(120, 20)
        Me.Label2.TabIndex = 28
        Me.Label2.Text = "コード"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Tx_Mode
        '
        Me.Tx_Mode.AcceptsReturn = True
        Me.Tx_Mode.BackColor = System.Drawing.SystemColors.Window
        Me.Tx_Mode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tx_Mode.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Tx_Mode.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Tx_Mode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Tx_Mode.Location = New System.Drawing.Point(435, 10)
        Me.Tx_Mode.MaxLength = 0
        Me.Tx_Mode.Multiline = True
        Me.Tx_Mode.Name = "Tx_Mode"
        Me.Tx_Mode.ReadOnly = True
        Me.Tx_Mode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Tx_Mode.Size = New System.Drawing.Size(41, 21)
        Me.Tx_Mode.TabIndex = 34
        Me.Tx_Mode.TabStop = False
        Me.Tx_Mode.Text = "ﾓｰﾄﾞ"
        Me.Tx_Mode.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Font = New System.Drawing.Font("ＭＳ 明朝", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.DarkGreen
        Me.Label1.Location = New System.Drawing.Point(4, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(477, 32)
        Me.Label1.TabIndex = 27
        Me.Label1.Text = "商品マスタ保守"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Fr_ShoMasterMnt
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(486, 287)
        Me.Controls.Add(Me.Tl_単価C)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Tl_単価B)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Tl_単価A)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Tl_数量入力可否区分名称)
        Me.Controls.Add(Me.Tl_数量入力可否区分)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Tl_税率名称)
        Me.Controls.Add(Me.Tl_税率コード)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Tl_単位)
        Me.Controls.Add(Me.Tl_商品名称)
        Me.Controls.Add(Me.Hd_商品コード)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Tx_Mode)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Fr_ShoMasterMnt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.Tx_Mode, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.Label3, 0)
        Me.Controls.SetChildIndex(Me.Label4, 0)
        Me.Controls.SetChildIndex(Me.Hd_商品コード, 0)
        Me.Controls.SetChildIndex(Me.Tl_商品名称, 0)
        Me.Controls.SetChildIndex(Me.Tl_単位, 0)
        Me.Controls.SetChildIndex(Me.Label5, 0)
        Me.Controls.SetChildIndex(Me.Tl_税率コード, 0)
        Me.Controls.SetChildIndex(Me.Tl_税率名称, 0)
        Me.Controls.SetChildIndex(Me.Label6, 0)
        Me.Controls.SetChildIndex(Me.Tl_数量入力可否区分, 0)
        Me.Controls.SetChildIndex(Me.Tl_数量入力可否区分名称, 0)
        Me.Controls.SetChildIndex(Me.Label7, 0)
        Me.Controls.SetChildIndex(Me.Tl_単価A, 0)
        Me.Controls.SetChildIndex(Me.Label8, 0)
        Me.Controls.SetChildIndex(Me.Tl_単価B, 0)
        Me.Controls.SetChildIndex(Me.Label9, 0)
        Me.Controls.SetChildIndex(Me.Tl_単価C, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
