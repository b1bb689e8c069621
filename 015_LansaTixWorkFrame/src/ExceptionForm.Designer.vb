#Region "Option Statements"

Option Strict On
Option Explicit On

#End Region

Partial Friend Class ExceptionForm
	Inherits System.Windows.Forms.Form

	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer

	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If components IsNot Nothing Then
				components.Dispose()
			End If
			If Menu IsNot Nothing Then
				Menu.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'注釈: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	Friend WithEvents txtDetail As System.Windows.Forms.TextBox
	Private WithEvents btnCopy As System.Windows.Forms.Button
	Friend WithEvents 璞 As System.Windows.Forms.Label
	Friend WithEvents btnSkip As System.Windows.Forms.Button
	Friend WithEvents btnNotepad As System.Windows.Forms.Button
	Friend WithEvents btnStop As System.Windows.Forms.Button
	Private WithEvents pb_CriticalPicture As System.Windows.Forms.PictureBox
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExceptionForm))
		Me.btnSkip = New System.Windows.Forms.Button
		Me.btnStop = New System.Windows.Forms.Button
		Me.txtDetail = New System.Windows.Forms.TextBox
		Me.pb_CriticalPicture = New System.Windows.Forms.PictureBox
		Me.璞 = New System.Windows.Forms.Label
		Me.btnCopy = New System.Windows.Forms.Button
		Me.btnNotepad = New System.Windows.Forms.Button
		CType(Me.pb_CriticalPicture, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'btnSkip
		'
		Me.btnSkip.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.btnSkip.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.btnSkip.Location = New System.Drawing.Point(368, 228)
		Me.btnSkip.Name = "btnSkip"
		Me.btnSkip.Size = New System.Drawing.Size(144, 24)
		Me.btnSkip.TabIndex = 1
		Me.btnSkip.Text = "例外メソッドをスキップ(&S)"
		Me.btnSkip.UseVisualStyleBackColor = False
		'
		'btnStop
		'
		Me.btnStop.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.btnStop.DialogResult = System.Windows.Forms.DialogResult.Abort
		Me.btnStop.Location = New System.Drawing.Point(520, 228)
		Me.btnStop.Name = "btnStop"
		Me.btnStop.Size = New System.Drawing.Size(144, 24)
		Me.btnStop.TabIndex = 0
		Me.btnStop.Text = "停止処理の起動(&Q)"
		Me.btnStop.UseVisualStyleBackColor = False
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
		Me.璞.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.璞.Location = New System.Drawing.Point(54, 14)
		Me.璞.Name = "lblMessage"
		Me.璞.Size = New System.Drawing.Size(606, 20)
		Me.璞.TabIndex = 3
		Me.璞.Text = "ローカル側で異常状態が発生しました。調査のためにご連絡をお願いいたします。"
		'
		'btnCopy
		'
		Me.btnCopy.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.btnCopy.Location = New System.Drawing.Point(156, 228)
		Me.btnCopy.Name = "btnCopy"
		Me.btnCopy.Size = New System.Drawing.Size(144, 24)
		Me.btnCopy.TabIndex = 2
		Me.btnCopy.Text = "コピー (Ctrl+C)"
		Me.btnCopy.UseVisualStyleBackColor = False
		Me.btnCopy.Visible = False
		'
		'btnNotepad
		'
		Me.btnNotepad.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.btnNotepad.Location = New System.Drawing.Point(4, 228)
		Me.btnNotepad.Name = "btnNotepad"
		Me.btnNotepad.Size = New System.Drawing.Size(144, 24)
		Me.btnNotepad.TabIndex = 5
		Me.btnNotepad.Text = "メモ帳にコピー (&M)"
		Me.btnNotepad.UseVisualStyleBackColor = False
		'
		'ExceptionForm
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
		Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.ClientSize = New System.Drawing.Size(668, 257)
		Me.ControlBox = False
		Me.Controls.Add(Me.btnNotepad)
		Me.Controls.Add(Me.btnCopy)
		Me.Controls.Add(Me.璞)
		Me.Controls.Add(Me.pb_CriticalPicture)
		Me.Controls.Add(Me.txtDetail)
		Me.Controls.Add(Me.btnStop)
		Me.Controls.Add(Me.btnSkip)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.KeyPreview = True
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "ExceptionForm"
		Me.Text = "例外発生"
		CType(Me.pb_CriticalPicture, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub

End Class
