<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class Fr_TokMasterMnt
    Inherits SyveTec.DataInputForm

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not Me.fB Is Nothing Then
            If Not Me.fB.baseFB.Disposed Then
                Me.fB = Me.fB.Dispose(disposing)
            End If
        End If
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        If disposing AndAlso Not Me.Menu Is Nothing Then
            Me.Menu.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Hd_得意先コード = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Tl_得意先名称 = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Tl_得意先名称カナ = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Tl_郵便番号 = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Tl_住所1 = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Tl_住所2 = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Tl_電話番号 = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Tl_Fax番号 = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Tl_従業員コード = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Tl_ランク = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Tl_締日 = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.Tl_支払月区分 = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Tl_支払日 = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.Tl_税期間区分 = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.Tl_税端数桁区分 = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.Tl_税端数処理区分 = New System.Windows.Forms.TextBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.Tx_Mode = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.MenuItem16 = New System.Windows.Forms.MenuItem
        Me.Mn_Master = New System.Windows.Forms.MenuItem
        Me.SuspendLayout()
        '
        'Hd_得意先コード
        '
        Me.Hd_得意先コード.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Hd_得意先コード.Location = New System.Drawing.Point(123, 40)
        Me.Hd_得意先コード.Multiline = True
        Me.Hd_得意先コード.Name = "Hd_得意先コード"
        Me.Hd_得意先コード.Size = New System.Drawing.Size(72, 20)
        Me.Hd_得意先コード.TabIndex = 19
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label2.Location = New System.Drawing.Point(4, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(120, 20)
        Me.Label2.Text = "得意先コード"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Tl_得意先名称
        '
        Me.Tl_得意先名称.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tl_得意先名称.Location = New System.Drawing.Point(123, 59)
        Me.Tl_得意先名称.Multiline = True
        Me.Tl_得意先名称.Name = "Tl_得意先名称"
        Me.Tl_得意先名称.Size = New System.Drawing.Size(330, 20)
        Me.Tl_得意先名称.TabIndex = 20
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label3.Location = New System.Drawing.Point(4, 59)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 20)
        Me.Label3.Text = "得意先名称"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Tl_得意先名称カナ
        '
        Me.Tl_得意先名称カナ.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tl_得意先名称カナ.Location = New System.Drawing.Point(123, 78)
        Me.Tl_得意先名称カナ.Multiline = True
        Me.Tl_得意先名称カナ.Name = "Tl_得意先名称カナ"
        Me.Tl_得意先名称カナ.Size = New System.Drawing.Size(330, 20)
        Me.Tl_得意先名称カナ.TabIndex = 21
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label4.Location = New System.Drawing.Point(4, 78)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 20)
        Me.Label4.Text = "得意先名称カナ"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Tl_郵便番号
        '
        Me.Tl_郵便番号.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tl_郵便番号.Location = New System.Drawing.Point(123, 97)
        Me.Tl_郵便番号.Multiline = True
        Me.Tl_郵便番号.Name = "Tl_郵便番号"
        Me.Tl_郵便番号.Size = New System.Drawing.Size(72, 20)
        Me.Tl_郵便番号.TabIndex = 22
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label5.Location = New System.Drawing.Point(4, 97)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(120, 20)
        Me.Label5.Text = "郵便番号"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Tl_住所1
        '
        Me.Tl_住所1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tl_住所1.Location = New System.Drawing.Point(123, 116)
        Me.Tl_住所1.Multiline = True
        Me.Tl_住所1.Name = "Tl_住所1"
        Me.Tl_住所1.Size = New System.Drawing.Size(330, 20)
        Me.Tl_住所1.TabIndex = 23
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label6.Location = New System.Drawing.Point(4, 116)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(120, 20)
        Me.Label6.Text = "住所1"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Tl_住所2
        '
        Me.Tl_住所2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tl_住所2.Location = New System.Drawing.Point(123, 135)
        Me.Tl_住所2.Multiline = True
        Me.Tl_住所2.Name = "Tl_住所2"
        Me.Tl_住所2.Size = New System.Drawing.Size(330, 20)
        Me.Tl_住所2.TabIndex = 24
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label7.Location = New System.Drawing.Point(4, 135)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(120, 20)
        Me.Label7.Text = "住所2"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Tl_電話番号
        '
        Me.Tl_電話番号.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tl_電話番号.Location = New System.Drawing.Point(123, 154)
        Me.Tl_電話番号.Multiline = True
        Me.Tl_電話番号.Name = "Tl_電話番号"
        Me.Tl_電話番号.Size = New System.Drawing.Size(160, 20)
        Me.Tl_電話番号.TabIndex = 25
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label8.Location = New System.Drawing.Point(4, 154)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(120, 20)
        Me.Label8.Text = "電話番号"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Tl_Fax番号
        '
        Me.Tl_Fax番号.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tl_Fax番号.Location = New System.Drawing.Point(123, 173)
        Me.Tl_Fax番号.Multiline = True
        Me.Tl_Fax番号.Name = "Tl_Fax番号"
        Me.Tl_Fax番号.Size = New System.Drawing.Size(160, 20)
        Me.Tl_Fax番号.TabIndex = 26
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label9.Location = New System.Drawing.Point(4, 173)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(120, 20)
        Me.Label9.Text = "FAX番号"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Tl_従業員コード
        '
        Me.Tl_従業員コード.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tl_従業員コード.Location = New System.Drawing.Point(123, 192)
        Me.Tl_従業員コード.Multiline = True
        Me.Tl_従業員コード.Name = "Tl_従業員コード"
        Me.Tl_従業員コード.Size = New System.Drawing.Size(40, 20)
        Me.Tl_従業員コード.TabIndex = 27
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label10.Location = New System.Drawing.Point(4, 192)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(120, 20)
        Me.Label10.Text = "担当者コード"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Tl_ランク
        '
        Me.Tl_ランク.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tl_ランク.Location = New System.Drawing.Point(123, 211)
        Me.Tl_ランク.Multiline = True
        Me.Tl_ランク.Name = "Tl_ランク"
        Me.Tl_ランク.Size = New System.Drawing.Size(18, 20)
        Me.Tl_ランク.TabIndex = 28
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label11.Location = New System.Drawing.Point(4, 211)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(120, 20)
        Me.Label11.Text = "ランク"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Tl_締日
        '
        Me.Tl_締日.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tl_締日.Location = New System.Drawing.Point(123, 230)
        Me.Tl_締日.Multiline = True
        Me.Tl_締日.Name = "Tl_締日"
        Me.Tl_締日.Size = New System.Drawing.Size(24, 20)
        Me.Tl_締日.TabIndex = 29
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label12.Location = New System.Drawing.Point(4, 230)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(120, 20)
        Me.Label12.Text = "締日"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Tl_支払月区分
        '
        Me.Tl_支払月区分.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tl_支払月区分.Location = New System.Drawing.Point(123, 249)
        Me.Tl_支払月区分.Multiline = True
        Me.Tl_支払月区分.Name = "Tl_支払月区分"
        Me.Tl_支払月区分.Size = New System.Drawing.Size(24, 20)
        Me.Tl_支払月区分.TabIndex = 30
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label13.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label13.Location = New System.Drawing.Point(4, 249)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(120, 20)
        Me.Label13.Text = "支払月区分"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Tl_支払日
        '
        Me.Tl_支払日.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tl_支払日.Location = New System.Drawing.Point(123, 268)
        Me.Tl_支払日.Multiline = True
        Me.Tl_支払日.Name = "Tl_支払日"
        Me.Tl_支払日.Size = New System.Drawing.Size(24, 20)
        Me.Tl_支払日.TabIndex = 31
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label14.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label14.Location = New System.Drawing.Point(4, 268)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(120, 20)
        Me.Label14.Text = "支払日"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Tl_税期間区分
        '
        Me.Tl_税期間区分.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tl_税期間区分.Location = New System.Drawing.Point(123, 287)
        Me.Tl_税期間区分.Multiline = True
        Me.Tl_税期間区分.Name = "Tl_税期間区分"
        Me.Tl_税期間区分.Size = New System.Drawing.Size(18, 20)
        Me.Tl_税期間区分.TabIndex = 32
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label15.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label15.Location = New System.Drawing.Point(4, 287)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(120, 20)
        Me.Label15.Text = "税期間区分"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Tl_税端数桁区分
        '
        Me.Tl_税端数桁区分.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tl_税端数桁区分.Location = New System.Drawing.Point(123, 306)
        Me.Tl_税端数桁区分.Multiline = True
        Me.Tl_税端数桁区分.Name = "Tl_税端数桁区分"
        Me.Tl_税端数桁区分.Size = New System.Drawing.Size(18, 20)
        Me.Tl_税端数桁区分.TabIndex = 33
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label16.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label16.Location = New System.Drawing.Point(4, 306)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(120, 20)
        Me.Label16.Text = "税端数桁区分"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Tl_税端数処理区分
        '
        Me.Tl_税端数処理区分.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tl_税端数処理区分.Location = New System.Drawing.Point(123, 325)
        Me.Tl_税端数処理区分.Multiline = True
        Me.Tl_税端数処理区分.Name = "Tl_税端数処理区分"
        Me.Tl_税端数処理区分.Size = New System.Drawing.Size(18, 20)
        Me.Tl_税端数処理区分.TabIndex = 34
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label17.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label17.Location = New System.Drawing.Point(4, 325)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(120, 20)
        Me.Label17.Text = "税端数処理区分"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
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
        Me.Tx_Mode.Size = New System.Drawing.Size(41, 21)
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
        Me.Label1.Text = "得意先マスタ保守"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MenuItem16, Mn_Master: the master of the item at the cursor (担当者コード: 従業員マスタ保守)
        '
        Me.MenuItem16.Text = "-"
        Me.Mn_Master.Text = "マスタ保守(&M)"
        Me.Mn_MenuTitle3.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem16, Me.Mn_Master})
        '
        'Fr_TokMasterMnt
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(486, 430)
        Me.Controls.Add(Me.Hd_得意先コード)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Tl_得意先名称)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Tl_得意先名称カナ)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Tl_郵便番号)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Tl_住所1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Tl_住所2)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Tl_電話番号)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Tl_Fax番号)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Tl_従業員コード)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Tl_ランク)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Tl_締日)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Tl_支払月区分)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Tl_支払日)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Tl_税期間区分)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Tl_税端数桁区分)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Tl_税端数処理区分)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Tx_Mode)
        Me.Controls.Add(Me.Label1)
        Me.Name = "Fr_TokMasterMnt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Hd_得意先コード As System.Windows.Forms.TextBox
    Friend WithEvents Tl_得意先名称 As System.Windows.Forms.TextBox
    Friend WithEvents Tl_得意先名称カナ As System.Windows.Forms.TextBox
    Friend WithEvents Tl_郵便番号 As System.Windows.Forms.TextBox
    Friend WithEvents Tl_住所1 As System.Windows.Forms.TextBox
    Friend WithEvents Tl_住所2 As System.Windows.Forms.TextBox
    Friend WithEvents Tl_電話番号 As System.Windows.Forms.TextBox
    Friend WithEvents Tl_Fax番号 As System.Windows.Forms.TextBox
    Friend WithEvents Tl_従業員コード As System.Windows.Forms.TextBox
    Friend WithEvents Tl_ランク As System.Windows.Forms.TextBox
    Friend WithEvents Tl_締日 As System.Windows.Forms.TextBox
    Friend WithEvents Tl_支払月区分 As System.Windows.Forms.TextBox
    Friend WithEvents Tl_支払日 As System.Windows.Forms.TextBox
    Friend WithEvents Tl_税期間区分 As System.Windows.Forms.TextBox
    Friend WithEvents Tl_税端数桁区分 As System.Windows.Forms.TextBox
    Friend WithEvents Tl_税端数処理区分 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Private WithEvents Tx_Mode As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents MenuItem16 As System.Windows.Forms.MenuItem
    Friend WithEvents Mn_Master As System.Windows.Forms.MenuItem

End Class
