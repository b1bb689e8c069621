<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class Fr_TanMasterMnt
    Inherits SyveTec.DataInputForm

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
        ' 2005/12/07 Menuは原則トップフォームにある("DataInputForm"のPartialクラスには作らない)
        ' そのため、Menuが存在するときは消す(顧客が独自にこのファイルを生成してしまうとMenuも生成され二重に消すことになるため)
        If disposing AndAlso Not Me.Menu Is Nothing Then
            Me.Menu.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナのために必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナのために必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Fr_TanMasterMnt))
        Me.Tl_従業員氏名カナ = New System.Windows.Forms.TextBox
        Me.Tl_従業員氏名 = New System.Windows.Forms.TextBox
        Me.Hd_従業員コード = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Tx_Mode = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Tl_従業員氏名カナ
        '
        Me.Tl_従業員氏名カナ.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tl_従業員氏名カナ.Location = New System.Drawing.Point(123, 84)
        Me.Tl_従業員氏名カナ.Multiline = True
        Me.Tl_従業員氏名カナ.Name = "Tl_従業員氏名カナ"
        Me.Tl_従業員氏名カナ.Size = New System.Drawing.Size(265, 20)
        Me.Tl_従業員氏名カナ.TabIndex = 21
        Me.Tl_従業員氏名カナ.Text = "XXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXX"
        '
        'Tl_従業員氏名
        '
        Me.Tl_従業員氏名.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tl_従業員氏名.Location = New System.Drawing.Point(123, 65)
        Me.Tl_従業員氏名.Multiline = True
        Me.Tl_従業員氏名.Name = "Tl_従業員氏名"
        Me.Tl_従業員氏名.Size = New System.Drawing.Size(265, 20)
        Me.Tl_従業員氏名.TabIndex = 20
        Me.Tl_従業員氏名.Text = "ＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮ"
        '
        'Hd_従業員コード
        '
        Me.Hd_従業員コード.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Hd_従業員コード.Location = New System.Drawing.Point(123, 40)
        Me.Hd_従業員コード.Multiline = True
        Me.Hd_従業員コード.Name = "Hd_従業員コード"
        Me.Hd_従業員コード.Size = New System.Drawing.Size(50, 20)
        Me.Hd_従業員コード.TabIndex = 19
        Me.Hd_従業員コード.Text = "9999"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label4.Location = New System.Drawing.Point(8, 84)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(116, 20)
        Me.Label4.TabIndex = 18
        Me.Label4.Text = "氏名(カナ)"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label3.Location = New System.Drawing.Point(8, 65)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(116, 20)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "氏名"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label2.Location = New System.Drawing.Point(8, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(116, 20)
        Me.Label2.TabIndex = 16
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
        Me.Tx_Mode.TabIndex = 22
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
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "担当者マスタ保守"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Fr_TanMasterMnt
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(486, 180)
        Me.Controls.Add(Me.Tl_従業員氏名カナ)
        Me.Controls.Add(Me.Tl_従業員氏名)
        Me.Controls.Add(Me.Hd_従業員コード)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Tx_Mode)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Fr_TanMasterMnt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.Tx_Mode, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.Label3, 0)
        Me.Controls.SetChildIndex(Me.Label4, 0)
        Me.Controls.SetChildIndex(Me.Hd_従業員コード, 0)
        Me.Controls.SetChildIndex(Me.Tl_従業員氏名, 0)
        Me.Controls.SetChildIndex(Me.Tl_従業員氏名カナ, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Tl_従業員氏名カナ As System.Windows.Forms.TextBox
    Friend WithEvents Tl_従業員氏名 As System.Windows.Forms.TextBox
    Friend WithEvents Hd_従業員コード As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Private WithEvents Tx_Mode As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
