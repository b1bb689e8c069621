Partial Friend Class FrmInputAssistList
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal tmVal As Boolean)
        If tmVal AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        If tmVal AndAlso Menu IsNot Nothing Then
            Menu.Dispose()
        End If
        MyBase.Dispose(tmVal)
    End Sub

    '(1)
    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtInput As System.Windows.Forms.TextBox
    Friend WithEvents lblMore As System.Windows.Forms.Label
    Private WithEvents lstCandidate As System.Windows.Forms.ListBox

    '(2)
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lstCandidate = New System.Windows.Forms.ListBox
        Me.txtInput = New System.Windows.Forms.TextBox
        Me.lblMore = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lstCandidate
        '
        Me.lstCandidate.BackColor = System.Drawing.Color.White
        Me.lstCandidate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstCandidate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstCandidate.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lstCandidate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstCandidate.Location = New System.Drawing.Point(0, 19)
        Me.lstCandidate.Name = "lstCandidate"
        Me.lstCandidate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstCandidate.Size = New System.Drawing.Size(68, 132)
        Me.lstCandidate.TabIndex = 2
        Me.lstCandidate.TabStop = False
        '
        'txtInput
        '
        Me.txtInput.BackColor = System.Drawing.Color.Yellow
        Me.txtInput.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInput.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtInput.Location = New System.Drawing.Point(0, 0)
        Me.txtInput.Name = "txtInput"
        Me.txtInput.Size = New System.Drawing.Size(68, 20)
        Me.txtInput.TabIndex = 3
        Me.txtInput.Text = "ValueList"
        '
        'lblMore
        '
        Me.lblMore.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblMore.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMore.Location = New System.Drawing.Point(0, 150)
        Me.lblMore.Name = "lblMore"
        Me.lblMore.Size = New System.Drawing.Size(68, 15)
        Me.lblMore.TabIndex = 4
        Me.lblMore.Text = "..."
        '
        'FrmInputAssistList
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(7, 13)
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(115, 165)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblMore)
        Me.Controls.Add(Me.txtInput)
        Me.Controls.Add(Me.lstCandidate)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmInputAssistList"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.TransparencyKey = System.Drawing.Color.WhiteSmoke
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
