<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExceptionDialog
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
        Me.DetailMessage = New System.Windows.Forms.Label
        Me.CloseButton = New System.Windows.Forms.Button
        Me.StackTraceBox = New System.Windows.Forms.TextBox
        Me.BodyPanel = New System.Windows.Forms.Panel
        Me.MainMessage = New System.Windows.Forms.Label
        Me.TailPanel = New System.Windows.Forms.Panel
        Me.HeadPanel = New System.Windows.Forms.Panel
        Me.BodyPanel.SuspendLayout()
        Me.TailPanel.SuspendLayout()
        Me.HeadPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'DetailMessage
        '
        Me.DetailMessage.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DetailMessage.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DetailMessage.Font = New System.Drawing.Font("MS UI Gothic", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DetailMessage.ForeColor = System.Drawing.Color.Red
        Me.DetailMessage.Location = New System.Drawing.Point(2, 18)
        Me.DetailMessage.Name = "DetailMessage"
        Me.DetailMessage.Size = New System.Drawing.Size(444, 16)
        Me.DetailMessage.TabIndex = 3
        Me.DetailMessage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CloseButton
        '
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.CloseButton.Location = New System.Drawing.Point(368, 4)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(76, 22)
        Me.CloseButton.TabIndex = 0
        Me.CloseButton.Text = "閉じる"
        '
        'StackTraceBox
        '
        Me.StackTraceBox.BackColor = System.Drawing.Color.White
        Me.StackTraceBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StackTraceBox.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.StackTraceBox.Location = New System.Drawing.Point(4, 4)
        Me.StackTraceBox.Multiline = True
        Me.StackTraceBox.Name = "StackTraceBox"
        Me.StackTraceBox.ReadOnly = True
        Me.StackTraceBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.StackTraceBox.Size = New System.Drawing.Size(440, 208)
        Me.StackTraceBox.TabIndex = 1
        Me.StackTraceBox.WordWrap = False
        '
        'BodyPanel
        '
        Me.BodyPanel.Controls.Add(Me.StackTraceBox)
        Me.BodyPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BodyPanel.Location = New System.Drawing.Point(0, 36)
        Me.BodyPanel.Name = "BodyPanel"
        Me.BodyPanel.Padding = New System.Windows.Forms.Padding(4)
        Me.BodyPanel.Size = New System.Drawing.Size(448, 216)
        Me.BodyPanel.TabIndex = 7
        '
        'MainMessage
        '
        Me.MainMessage.Dock = System.Windows.Forms.DockStyle.Top
        Me.MainMessage.Font = New System.Drawing.Font("MS UI Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MainMessage.Location = New System.Drawing.Point(2, 2)
        Me.MainMessage.Name = "MainMessage"
        Me.MainMessage.Size = New System.Drawing.Size(444, 16)
        Me.MainMessage.TabIndex = 2
        Me.MainMessage.Text = "実行時例外が発生しました。"
        Me.MainMessage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TailPanel
        '
        Me.TailPanel.Controls.Add(Me.CloseButton)
        Me.TailPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TailPanel.Location = New System.Drawing.Point(0, 252)
        Me.TailPanel.Name = "TailPanel"
        Me.TailPanel.Padding = New System.Windows.Forms.Padding(4)
        Me.TailPanel.Size = New System.Drawing.Size(448, 30)
        Me.TailPanel.TabIndex = 6
        '
        'HeadPanel
        '
        Me.HeadPanel.Controls.Add(Me.DetailMessage)
        Me.HeadPanel.Controls.Add(Me.MainMessage)
        Me.HeadPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeadPanel.Location = New System.Drawing.Point(0, 0)
        Me.HeadPanel.Name = "HeadPanel"
        Me.HeadPanel.Padding = New System.Windows.Forms.Padding(2)
        Me.HeadPanel.Size = New System.Drawing.Size(448, 36)
        Me.HeadPanel.TabIndex = 5
        '
        'ExceptionDialog
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(448, 282)
        Me.Controls.Add(Me.BodyPanel)
        Me.Controls.Add(Me.TailPanel)
        Me.Controls.Add(Me.HeadPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "ExceptionDialog"
        Me.Text = "ExceptionDialog"
        Me.BodyPanel.ResumeLayout(False)
        Me.BodyPanel.PerformLayout()
        Me.TailPanel.ResumeLayout(False)
        Me.HeadPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents DetailMessage As System.Windows.Forms.Label
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents StackTraceBox As System.Windows.Forms.TextBox
    Friend WithEvents BodyPanel As System.Windows.Forms.Panel
    Public WithEvents MainMessage As System.Windows.Forms.Label
    Friend WithEvents TailPanel As System.Windows.Forms.Panel
    Friend WithEvents HeadPanel As System.Windows.Forms.Panel
End Class
