<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HelpWindow
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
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
        Me.HeadText = New System.Windows.Forms.TextBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.CloseButton = New System.Windows.Forms.Button
        Me.HeadPanel = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.BodyPanel = New System.Windows.Forms.Panel
        Me.HelpText = New System.Windows.Forms.TextBox
        Me.Panel2.SuspendLayout()
        Me.HeadPanel.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.BodyPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'HeadText
        '
        Me.HeadText.BackColor = System.Drawing.Color.White
        Me.HeadText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.HeadText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HeadText.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.HeadText.ForeColor = System.Drawing.SystemColors.InfoText
        Me.HeadText.HideSelection = False
        Me.HeadText.Location = New System.Drawing.Point(2, 2)
        Me.HeadText.Name = "HeadText"
        Me.HeadText.ReadOnly = True
        Me.HeadText.Size = New System.Drawing.Size(276, 23)
        Me.HeadText.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.CloseButton)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(2, 232)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(2)
        Me.Panel2.Size = New System.Drawing.Size(280, 24)
        Me.Panel2.TabIndex = 2
        '
        'CloseButton
        '
        Me.CloseButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.CloseButton.Location = New System.Drawing.Point(206, 2)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(72, 20)
        Me.CloseButton.TabIndex = 0
        Me.CloseButton.Text = "閉じる(Esc)"
        '
        'HeadPanel
        '
        Me.HeadPanel.BackColor = System.Drawing.SystemColors.Info
        Me.HeadPanel.Controls.Add(Me.HeadText)
        Me.HeadPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeadPanel.Location = New System.Drawing.Point(2, 2)
        Me.HeadPanel.Name = "HeadPanel"
        Me.HeadPanel.Padding = New System.Windows.Forms.Padding(2)
        Me.HeadPanel.Size = New System.Drawing.Size(280, 26)
        Me.HeadPanel.TabIndex = 3
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.BodyPanel)
        Me.Panel1.Controls.Add(Me.HeadPanel)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(2)
        Me.Panel1.Size = New System.Drawing.Size(284, 258)
        Me.Panel1.TabIndex = 3
        '
        'BodyPanel
        '
        Me.BodyPanel.BackColor = System.Drawing.SystemColors.Info
        Me.BodyPanel.Controls.Add(Me.HelpText)
        Me.BodyPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BodyPanel.Location = New System.Drawing.Point(2, 28)
        Me.BodyPanel.Name = "BodyPanel"
        Me.BodyPanel.Padding = New System.Windows.Forms.Padding(2)
        Me.BodyPanel.Size = New System.Drawing.Size(280, 204)
        Me.BodyPanel.TabIndex = 4
        '
        'HelpText
        '
        Me.HelpText.BackColor = System.Drawing.SystemColors.Info
        Me.HelpText.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.HelpText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpText.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.HelpText.HideSelection = False
        Me.HelpText.Location = New System.Drawing.Point(2, 2)
        Me.HelpText.Multiline = True
        Me.HelpText.Name = "HelpText"
        Me.HelpText.ReadOnly = True
        Me.HelpText.Size = New System.Drawing.Size(276, 200)
        Me.HelpText.TabIndex = 0
        '
        'HelpWindow
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(284, 258)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "HelpWindow"
        Me.Text = "サンプル販売管理 ヘルプ"
        Me.Panel2.ResumeLayout(False)
        Me.HeadPanel.ResumeLayout(False)
        Me.HeadPanel.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.BodyPanel.ResumeLayout(False)
        Me.BodyPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HeadText As System.Windows.Forms.TextBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents HeadPanel As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents BodyPanel As System.Windows.Forms.Panel
    Friend WithEvents HelpText As System.Windows.Forms.TextBox
End Class
