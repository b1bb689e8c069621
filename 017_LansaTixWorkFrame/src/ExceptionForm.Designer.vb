Partial Class ExceptionForm
    Inherits System.Windows.Forms.Form

#Region "Dispose"
    'フォームが Dispose されるときクリーンアップ処理をして下さい。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (Me.components Is Nothing) Then
                Me.components.Dispose()
            End If
        End If
        If disposing AndAlso (Not Menu Is Nothing) Then
            Menu.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
#End Region

#Region "InitializeComponent"
    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer
    Friend WithEvents txtDetail As System.Windows.Forms.TextBox
    Private WithEvents btnCopy As System.Windows.Forms.Button
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents btnSkip As System.Windows.Forms.Button
    Friend WithEvents btnNotepad As System.Windows.Forms.Button
    Friend WithEvents btnQuit As System.Windows.Forms.Button
    Private WithEvents pb_CriticalPicture As System.Windows.Forms.PictureBox

    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ExceptionForm))
        Me.btnSkip = New System.Windows.Forms.Button
        Me.btnQuit = New System.Windows.Forms.Button
        Me.txtDetail = New System.Windows.Forms.TextBox
        Me.pb_CriticalPicture = New System.Windows.Forms.PictureBox
        Me.lblMessage = New System.Windows.Forms.Label
        Me.btnCopy = New System.Windows.Forms.Button
        Me.btnNotepad = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'btnSkip
        '
        Me.btnSkip.BackColor = System.Drawing.Color.FromArgb(CType(224, Byte), CType(224, Byte), CType(224, Byte))
        Me.btnSkip.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnSkip.Location = New System.Drawing.Point(368, 228)
        Me.btnSkip.Name = "btnSkip"
        Me.btnSkip.Size = New System.Drawing.Size(144, 24)
        Me.btnSkip.TabIndex = 1
        Me.btnSkip.Text = "例外メソッドをスキップ(&S)"
        '
        'btnQuit
        '
        Me.btnQuit.BackColor = System.Drawing.Color.FromArgb(CType(224, Byte), CType(224, Byte), CType(224, Byte))
        Me.btnQuit.DialogResult = System.Windows.Forms.DialogResult.Abort
        Me.btnQuit.Location = New System.Drawing.Point(520, 228)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(144, 24)
        Me.btnQuit.TabIndex = 0
        Me.btnQuit.Text = "停止処理の起動(&Q)"
        '
        'txtDetail
        '
        Me.txtDetail.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDetail.Location = New System.Drawing.Point(4, 44)
        Me.txtDetail.Multiline = True
        Me.txtDetail.Name = "txtDetail"
        Me.txtDetail.ReadOnly = True
        Me.txtDetail.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtDetail.Size = New System.Drawing.Size(660, 176)
        Me.txtDetail.TabIndex = 4
        Me.txtDetail.Text = ""
        Me.txtDetail.WordWrap = False
        '
        'pb_CriticalPicture
        '
        Me.pb_CriticalPicture.Image = CType(resources.GetObject("pb_CriticalPicture.Image"), System.Drawing.Image)
        Me.pb_CriticalPicture.Location = New System.Drawing.Point(8, 4)
        Me.pb_CriticalPicture.Name = "pb_CriticalPicture"
        Me.pb_CriticalPicture.Size = New System.Drawing.Size(36, 36)
        Me.pb_CriticalPicture.TabIndex = 3
        Me.pb_CriticalPicture.TabStop = False
        '
        'lblMessage
        '
        Me.lblMessage.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMessage.Location = New System.Drawing.Point(54, 14)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(606, 20)
        Me.lblMessage.TabIndex = 3
        Me.lblMessage.Text = "ローカル側で異常状態が発生しました。調査のためにご連絡をお願いいたします。"
        '
        'btnCopy
        '
        Me.btnCopy.BackColor = System.Drawing.Color.FromArgb(CType(224, Byte), CType(224, Byte), CType(224, Byte))
        Me.btnCopy.Location = New System.Drawing.Point(156, 228)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(144, 24)
        Me.btnCopy.TabIndex = 2
        Me.btnCopy.Text = "コピー (Ctrl+C)"
        Me.btnCopy.Visible = False
        '
        'btnNotepad
        '
        Me.btnNotepad.BackColor = System.Drawing.Color.FromArgb(CType(224, Byte), CType(224, Byte), CType(224, Byte))
        Me.btnNotepad.Location = New System.Drawing.Point(4, 228)
        Me.btnNotepad.Name = "btnNotepad"
        Me.btnNotepad.Size = New System.Drawing.Size(144, 24)
        Me.btnNotepad.TabIndex = 5
        Me.btnNotepad.Text = "メモ帳にコピー (&M)"
        '
        'ExceptionForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(192, Byte), CType(192, Byte))
        Me.ClientSize = New System.Drawing.Size(668, 257)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnNotepad)
        Me.Controls.Add(Me.btnCopy)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.pb_CriticalPicture)
        Me.Controls.Add(Me.txtDetail)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.btnSkip)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ExceptionForm"
        Me.Text = "例外発生"
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
