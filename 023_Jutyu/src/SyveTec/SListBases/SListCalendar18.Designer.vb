Namespace SyveTec.SListBases
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SListCalendar18
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Calendar = New System.Windows.Forms.MonthCalendar
        Me.CancelCalendar = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Calendar
        '
        Me.Calendar.Location = New System.Drawing.Point(0, 0)
        Me.Calendar.MaxSelectionCount = 1
        Me.Calendar.Name = "Calendar"
        Me.Calendar.ShowToday = False
        Me.Calendar.TabIndex = 0
        '
        'CancelCalendar
        '
        Me.CancelCalendar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelCalendar.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CancelCalendar.Location = New System.Drawing.Point(110, 271)
        Me.CancelCalendar.Name = "CancelCalendar"
        Me.CancelCalendar.Size = New System.Drawing.Size(130, 25)
        Me.CancelCalendar.TabIndex = 1
        Me.CancelCalendar.Text = "キャンセル (Esc)"
        Me.CancelCalendar.UseVisualStyleBackColor = True
        '
        'SListCalendar18
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(246, 302)
        Me.ControlBox = False
        Me.Controls.Add(Me.CancelCalendar)
        Me.Controls.Add(Me.Calendar)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SListCalendar18"
        Me.Text = "日付"
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Calendar As System.Windows.Forms.MonthCalendar
    Friend WithEvents CancelCalendar As System.Windows.Forms.Button
End Class
End Namespace
