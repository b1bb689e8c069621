Namespace SyveTec.SListBases
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SListBase12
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
        Me.TitlesLabel = New System.Windows.Forms.Label
        Me.ItemsList = New System.Windows.Forms.ListBox
        Me.EscButton = New System.Windows.Forms.Button
        Me.OkButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'TitlesLabel
        '
        Me.TitlesLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TitlesLabel.Location = New System.Drawing.Point(4, 4)
        Me.TitlesLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.TitlesLabel.Name = "TitlesLabel"
        Me.TitlesLabel.Size = New System.Drawing.Size(416, 16)
        Me.TitlesLabel.TabIndex = 3
        Me.TitlesLabel.Text = "タイトルとすべき文字列"
        '
        'ItemsList
        '
        Me.ItemsList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ItemsList.ItemHeight = 16
        Me.ItemsList.Location = New System.Drawing.Point(4, 24)
        Me.ItemsList.Margin = New System.Windows.Forms.Padding(4)
        Me.ItemsList.Name = "ItemsList"
        Me.ItemsList.Size = New System.Drawing.Size(416, 372)
        Me.ItemsList.TabIndex = 2
        '
        'EscButton
        '
        Me.EscButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.EscButton.BackColor = System.Drawing.SystemColors.Control
        Me.EscButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.EscButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.EscButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EscButton.Location = New System.Drawing.Point(124, 400)
        Me.EscButton.Margin = New System.Windows.Forms.Padding(4)
        Me.EscButton.Name = "EscButton"
        Me.EscButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EscButton.Size = New System.Drawing.Size(116, 28)
        Me.EscButton.TabIndex = 1
        Me.EscButton.TabStop = False
        Me.EscButton.Text = "ｷｬﾝｾﾙ (Esc)"
        Me.EscButton.UseVisualStyleBackColor = False
        '
        'OkButton
        '
        Me.OkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.OkButton.BackColor = System.Drawing.SystemColors.Control
        Me.OkButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.OkButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OkButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OkButton.Location = New System.Drawing.Point(4, 400)
        Me.OkButton.Margin = New System.Windows.Forms.Padding(4)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OkButton.Size = New System.Drawing.Size(116, 28)
        Me.OkButton.TabIndex = 0
        Me.OkButton.TabStop = False
        Me.OkButton.Text = "選択 (Enter)"
        Me.OkButton.UseVisualStyleBackColor = False
        '
        'SListBase12
        '
        Me.AcceptButton = Me.OkButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.EscButton
        Me.ClientSize = New System.Drawing.Size(424, 432)
        Me.Controls.Add(Me.TitlesLabel)
        Me.Controls.Add(Me.ItemsList)
        Me.Controls.Add(Me.EscButton)
        Me.Controls.Add(Me.OkButton)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "SListBase12"
        Me.Text = "汎用ダイアログ親クラス"
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents TitlesLabel As System.Windows.Forms.Label
    Protected WithEvents ItemsList As System.Windows.Forms.ListBox
    Protected WithEvents EscButton As System.Windows.Forms.Button
    Protected WithEvents OkButton As System.Windows.Forms.Button
End Class
End Namespace
