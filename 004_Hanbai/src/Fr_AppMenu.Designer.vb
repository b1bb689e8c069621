<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Fr_AppMenu
#Region "Windows フォーム デザイナによって生成されたコード "

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer
    Friend WithEvents Cm_ShoMasterMnt As System.Windows.Forms.Button
    Friend WithEvents Cm_TanMasterMnt As System.Windows.Forms.Button
    Friend WithEvents Cm_TokMasterMnt As System.Windows.Forms.Button
    Friend WithEvents Cm_Uriage As System.Windows.Forms.Button
    Friend WithEvents Cm_EndCm As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If fB IsNot Nothing AndAlso Not fB.baseFB.Disposed Then
            fB = fB.Dispose(disposing)
        End If
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Cm_ShoMasterMnt = New System.Windows.Forms.Button
        Me.Cm_TanMasterMnt = New System.Windows.Forms.Button
        Me.Cm_TokMasterMnt = New System.Windows.Forms.Button
        Me.Cm_Uriage = New System.Windows.Forms.Button
        Me.Cm_EndCm = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Cm_ShoMasterMnt
        '
        Me.Cm_ShoMasterMnt.Location = New System.Drawing.Point(24, 16)
        Me.Cm_ShoMasterMnt.Name = "Cm_ShoMasterMnt"
        Me.Cm_ShoMasterMnt.Size = New System.Drawing.Size(240, 36)
        Me.Cm_ShoMasterMnt.TabIndex = 0
        Me.Cm_ShoMasterMnt.Tag = "ShoMasterMnt"
        Me.Cm_ShoMasterMnt.Text = "商品マスタ保守"
        '
        'Cm_TanMasterMnt
        '
        Me.Cm_TanMasterMnt.Location = New System.Drawing.Point(24, 60)
        Me.Cm_TanMasterMnt.Name = "Cm_TanMasterMnt"
        Me.Cm_TanMasterMnt.Size = New System.Drawing.Size(240, 36)
        Me.Cm_TanMasterMnt.TabIndex = 1
        Me.Cm_TanMasterMnt.Tag = "TanMasterMnt"
        Me.Cm_TanMasterMnt.Text = "従業員マスタ保守"
        '
        'Cm_TokMasterMnt
        '
        Me.Cm_TokMasterMnt.Location = New System.Drawing.Point(24, 104)
        Me.Cm_TokMasterMnt.Name = "Cm_TokMasterMnt"
        Me.Cm_TokMasterMnt.Size = New System.Drawing.Size(240, 36)
        Me.Cm_TokMasterMnt.TabIndex = 2
        Me.Cm_TokMasterMnt.Tag = "TokMasterMnt"
        Me.Cm_TokMasterMnt.Text = "得意先マスタ保守"
        '
        'Cm_Uriage
        '
        Me.Cm_Uriage.Location = New System.Drawing.Point(24, 148)
        Me.Cm_Uriage.Name = "Cm_Uriage"
        Me.Cm_Uriage.Size = New System.Drawing.Size(240, 36)
        Me.Cm_Uriage.TabIndex = 3
        Me.Cm_Uriage.Tag = "Uriage"
        Me.Cm_Uriage.Text = "売上伝票入力"
        '
        'Cm_EndCm
        '
        Me.Cm_EndCm.Location = New System.Drawing.Point(24, 204)
        Me.Cm_EndCm.Name = "Cm_EndCm"
        Me.Cm_EndCm.Size = New System.Drawing.Size(240, 36)
        Me.Cm_EndCm.TabIndex = 4
        Me.Cm_EndCm.Text = "終了"
        '
        'Fr_AppMenu
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.Cm_EndCm
        Me.ClientSize = New System.Drawing.Size(288, 256)
        Me.Controls.Add(Me.Cm_ShoMasterMnt)
        Me.Controls.Add(Me.Cm_TanMasterMnt)
        Me.Controls.Add(Me.Cm_TokMasterMnt)
        Me.Controls.Add(Me.Cm_Uriage)
        Me.Controls.Add(Me.Cm_EndCm)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "Fr_AppMenu"
        Me.Text = "販売管理メニュー"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
