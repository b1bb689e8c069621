<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataInputForm
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents F10Label As System.Windows.Forms.Label
    Friend WithEvents F09Label As System.Windows.Forms.Label
    Friend WithEvents F08Label As System.Windows.Forms.Label
    Friend WithEvents F07Label As System.Windows.Forms.Label
    Friend WithEvents F06Label As System.Windows.Forms.Label
    Friend WithEvents F05Label As System.Windows.Forms.Label
    Friend WithEvents F04Label As System.Windows.Forms.Label
    Friend WithEvents F03Label As System.Windows.Forms.Label
    Friend WithEvents F02Label As System.Windows.Forms.Label
    Friend WithEvents F01Label As System.Windows.Forms.Label
    Friend WithEvents F12Label As System.Windows.Forms.Label
    Public WithEvents Tx_Message As System.Windows.Forms.TextBox
    Public WithEvents Cm_AppendC As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Cm_Indicate As System.Windows.Forms.Button
    Public WithEvents Cm_UpdateC As System.Windows.Forms.Button
    Public WithEvents Cm_SelectCm As System.Windows.Forms.Button
    Public WithEvents Cm_Last As System.Windows.Forms.Button
    Public WithEvents Cm_First As System.Windows.Forms.Button
    Public WithEvents Cm_NextCm As System.Windows.Forms.Button
    Public WithEvents Cm_Prev As System.Windows.Forms.Button
    Public WithEvents Cm_SList As System.Windows.Forms.Button
    Public WithEvents Cm_DeleteCm As System.Windows.Forms.Button
    Public WithEvents Cm_Execute As System.Windows.Forms.Button
    Public WithEvents Cm_Help As System.Windows.Forms.Button
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Public WithEvents Mn_MenuTitle1 As System.Windows.Forms.MenuItem
    Public WithEvents Mn_EndCm As System.Windows.Forms.MenuItem
    Public WithEvents Mn_MenuTitle2 As System.Windows.Forms.MenuItem
    Public WithEvents Mn_ClearItm As System.Windows.Forms.MenuItem
    Public WithEvents Mn_UndoItem As System.Windows.Forms.MenuItem
    Public WithEvents Mn_Cancel As System.Windows.Forms.MenuItem
    Public WithEvents Mn_MenuTitle3 As System.Windows.Forms.MenuItem
    Public WithEvents Mn_SList As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Public WithEvents Mn_SelectCm As System.Windows.Forms.MenuItem
    Public WithEvents Mn_UpdateC As System.Windows.Forms.MenuItem
    Public WithEvents Mn_Indicate As System.Windows.Forms.MenuItem
    Public WithEvents Mn_AppendC As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Public WithEvents Mn_Execute As System.Windows.Forms.MenuItem
    Public WithEvents Mn_DeleteCm As System.Windows.Forms.MenuItem
    Public WithEvents Mn_MenuTitle4 As System.Windows.Forms.MenuItem
    Public WithEvents Mn_First As System.Windows.Forms.MenuItem
    Public WithEvents Mn_Last As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Public WithEvents Mn_Prev As System.Windows.Forms.MenuItem
    Public WithEvents Mn_NextCm As System.Windows.Forms.MenuItem
    Public WithEvents Mn_MenuTitle5 As System.Windows.Forms.MenuItem
    Public WithEvents Mn_Help As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Public WithEvents Mn_AboutDialog As System.Windows.Forms.MenuItem
    Public WithEvents Cm_EndCm As System.Windows.Forms.Button
    Friend WithEvents F11Label As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.F10Label = New System.Windows.Forms.Label
        Me.F09Label = New System.Windows.Forms.Label
        Me.F08Label = New System.Windows.Forms.Label
        Me.F07Label = New System.Windows.Forms.Label
        Me.F06Label = New System.Windows.Forms.Label
        Me.F05Label = New System.Windows.Forms.Label
        Me.F04Label = New System.Windows.Forms.Label
        Me.F03Label = New System.Windows.Forms.Label
        Me.F02Label = New System.Windows.Forms.Label
        Me.F01Label = New System.Windows.Forms.Label
        Me.F12Label = New System.Windows.Forms.Label
        Me.Tx_Message = New System.Windows.Forms.TextBox
        Me.Cm_AppendC = New System.Windows.Forms.Button
        Me.Cm_Indicate = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Cm_UpdateC = New System.Windows.Forms.Button
        Me.Cm_SelectCm = New System.Windows.Forms.Button
        Me.Cm_Last = New System.Windows.Forms.Button
        Me.Cm_First = New System.Windows.Forms.Button
        Me.Cm_NextCm = New System.Windows.Forms.Button
        Me.Cm_Prev = New System.Windows.Forms.Button
        Me.Cm_SList = New System.Windows.Forms.Button
        Me.Cm_DeleteCm = New System.Windows.Forms.Button
        Me.Cm_Execute = New System.Windows.Forms.Button
        Me.Cm_Help = New System.Windows.Forms.Button
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.Mn_MenuTitle1 = New System.Windows.Forms.MenuItem
        Me.Mn_EndCm = New System.Windows.Forms.MenuItem
        Me.Mn_MenuTitle2 = New System.Windows.Forms.MenuItem
        Me.Mn_ClearItm = New System.Windows.Forms.MenuItem
        Me.Mn_UndoItem = New System.Windows.Forms.MenuItem
        Me.Mn_Cancel = New System.Windows.Forms.MenuItem
        Me.Mn_MenuTitle3 = New System.Windows.Forms.MenuItem
        Me.Mn_SList = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.Mn_SelectCm = New System.Windows.Forms.MenuItem
        Me.Mn_UpdateC = New System.Windows.Forms.MenuItem
        Me.Mn_Indicate = New System.Windows.Forms.MenuItem
        Me.Mn_AppendC = New System.Windows.Forms.MenuItem
        Me.MenuItem12 = New System.Windows.Forms.MenuItem
        Me.Mn_Execute = New System.Windows.Forms.MenuItem
        Me.Mn_DeleteCm = New System.Windows.Forms.MenuItem
        Me.Mn_MenuTitle4 = New System.Windows.Forms.MenuItem
        Me.Mn_First = New System.Windows.Forms.MenuItem
        Me.Mn_Last = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.Mn_Prev = New System.Windows.Forms.MenuItem
        Me.Mn_NextCm = New System.Windows.Forms.MenuItem
        Me.Mn_MenuTitle5 = New System.Windows.Forms.MenuItem
        Me.Mn_Help = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.Mn_AboutDialog = New System.Windows.Forms.MenuItem
        Me.Cm_EndCm = New System.Windows.Forms.Button
        Me.F11Label = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'F10Label
        '
        Me.F10Label.BackColor = System.Drawing.Color.Gray
        Me.F10Label.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F10Label.ForeColor = System.Drawing.Color.White
        Me.F10Label.Location = New System.Drawing.Point(378, 4)
        Me.F10Label.Name = "F10Label"
        Me.F10Label.Size = New System.Drawing.Size(30, 12)
        Me.F10Label.TabIndex = 24
        Me.F10Label.Text = "F10"
        Me.F10Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'F09Label
        '
        Me.F09Label.BackColor = System.Drawing.Color.Gray
        Me.F09Label.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F09Label.ForeColor = System.Drawing.Color.White
        Me.F09Label.Location = New System.Drawing.Point(342, 4)
        Me.F09Label.Name = "F09Label"
        Me.F09Label.Size = New System.Drawing.Size(30, 12)
        Me.F09Label.TabIndex = 23
        Me.F09Label.Text = "F9"
        Me.F09Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'F08Label
        '
        Me.F08Label.BackColor = System.Drawing.Color.Gray
        Me.F08Label.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F08Label.ForeColor = System.Drawing.Color.White
        Me.F08Label.Location = New System.Drawing.Point(302, 4)
        Me.F08Label.Name = "F08Label"
        Me.F08Label.Size = New System.Drawing.Size(30, 12)
        Me.F08Label.TabIndex = 22
        Me.F08Label.Text = "F8"
        Me.F08Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'F07Label
        '
        Me.F07Label.BackColor = System.Drawing.Color.Gray
        Me.F07Label.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F07Label.ForeColor = System.Drawing.Color.White
        Me.F07Label.Location = New System.Drawing.Point(266, 4)
        Me.F07Label.Name = "F07Label"
        Me.F07Label.Size = New System.Drawing.Size(30, 12)
        Me.F07Label.TabIndex = 21
        Me.F07Label.Text = "F7"
        Me.F07Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'F06Label
        '
        Me.F06Label.BackColor = System.Drawing.Color.Gray
        Me.F06Label.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F06Label.ForeColor = System.Drawing.Color.White
        Me.F06Label.Location = New System.Drawing.Point(230, 4)
        Me.F06Label.Name = "F06Label"
        Me.F06Label.Size = New System.Drawing.Size(30, 12)
        Me.F06Label.TabIndex = 20
        Me.F06Label.Text = "F6"
        Me.F06Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'F05Label
        '
        Me.F05Label.BackColor = System.Drawing.Color.Gray
        Me.F05Label.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F05Label.ForeColor = System.Drawing.Color.White
        Me.F05Label.Location = New System.Drawing.Point(194, 4)
        Me.F05Label.Name = "F05Label"
        Me.F05Label.Size = New System.Drawing.Size(30, 12)
        Me.F05Label.TabIndex = 19
        Me.F05Label.Text = "F5"
        Me.F05Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'F04Label
        '
        Me.F04Label.BackColor = System.Drawing.Color.Gray
        Me.F04Label.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F04Label.ForeColor = System.Drawing.Color.White
        Me.F04Label.Location = New System.Drawing.Point(154, 4)
        Me.F04Label.Name = "F04Label"
        Me.F04Label.Size = New System.Drawing.Size(30, 12)
        Me.F04Label.TabIndex = 18
        Me.F04Label.Text = "F4"
        Me.F04Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'F03Label
        '
        Me.F03Label.BackColor = System.Drawing.Color.Gray
        Me.F03Label.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F03Label.ForeColor = System.Drawing.Color.White
        Me.F03Label.Location = New System.Drawing.Point(118, 4)
        Me.F03Label.Name = "F03Label"
        Me.F03Label.Size = New System.Drawing.Size(30, 12)
        Me.F03Label.TabIndex = 17
        Me.F03Label.Text = "F3"
        Me.F03Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'F02Label
        '
        Me.F02Label.BackColor = System.Drawing.Color.Gray
        Me.F02Label.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F02Label.ForeColor = System.Drawing.Color.White
        Me.F02Label.Location = New System.Drawing.Point(82, 4)
        Me.F02Label.Name = "F02Label"
        Me.F02Label.Size = New System.Drawing.Size(30, 12)
        Me.F02Label.TabIndex = 16
        Me.F02Label.Text = "F2"
        Me.F02Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'F01Label
        '
        Me.F01Label.BackColor = System.Drawing.Color.Gray
        Me.F01Label.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F01Label.ForeColor = System.Drawing.Color.White
        Me.F01Label.Location = New System.Drawing.Point(46, 4)
        Me.F01Label.Name = "F01Label"
        Me.F01Label.Size = New System.Drawing.Size(30, 12)
        Me.F01Label.TabIndex = 15
        Me.F01Label.Text = "F1"
        Me.F01Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'F12Label
        '
        Me.F12Label.BackColor = System.Drawing.Color.Gray
        Me.F12Label.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Label.ForeColor = System.Drawing.Color.White
        Me.F12Label.Location = New System.Drawing.Point(450, 4)
        Me.F12Label.Name = "F12Label"
        Me.F12Label.Size = New System.Drawing.Size(30, 12)
        Me.F12Label.TabIndex = 14
        Me.F12Label.Text = "F12"
        Me.F12Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Tx_Message
        '
        Me.Tx_Message.BackColor = System.Drawing.SystemColors.Control
        Me.Tx_Message.Location = New System.Drawing.Point(4, 48)
        Me.Tx_Message.Name = "Tx_Message"
        Me.Tx_Message.Size = New System.Drawing.Size(476, 22)
        Me.Tx_Message.TabIndex = 13
        Me.Tx_Message.Text = "メッセージ領域"
        '
        'Cm_AppendC
        '
        Me.Cm_AppendC.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cm_AppendC.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cm_AppendC.Location = New System.Drawing.Point(448, 18)
        Me.Cm_AppendC.Name = "Cm_AppendC"
        Me.Cm_AppendC.Size = New System.Drawing.Size(34, 28)
        Me.Cm_AppendC.TabIndex = 12
        Me.Cm_AppendC.TabStop = False
        Me.Cm_AppendC.Text = "追加"
        Me.ToolTip1.SetToolTip(Me.Cm_AppendC, "追加モードへ移行します。F12キーも同機能です。")
        '
        'Cm_Indicate
        '
        Me.Cm_Indicate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cm_Indicate.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cm_Indicate.Location = New System.Drawing.Point(412, 18)
        Me.Cm_Indicate.Name = "Cm_Indicate"
        Me.Cm_Indicate.Size = New System.Drawing.Size(34, 28)
        Me.Cm_Indicate.TabIndex = 11
        Me.Cm_Indicate.TabStop = False
        Me.Cm_Indicate.Text = "表示"
        Me.ToolTip1.SetToolTip(Me.Cm_Indicate, "表示モードへ移行します。F11キーも同機能です。")
        '
        'Cm_UpdateC
        '
        Me.Cm_UpdateC.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cm_UpdateC.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cm_UpdateC.Location = New System.Drawing.Point(376, 18)
        Me.Cm_UpdateC.Name = "Cm_UpdateC"
        Me.Cm_UpdateC.Size = New System.Drawing.Size(34, 28)
        Me.Cm_UpdateC.TabIndex = 10
        Me.Cm_UpdateC.TabStop = False
        Me.Cm_UpdateC.Text = "更新"
        Me.ToolTip1.SetToolTip(Me.Cm_UpdateC, "更新モードへ移行します。F10キーも同機能です。")
        '
        'Cm_SelectCm
        '
        Me.Cm_SelectCm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cm_SelectCm.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cm_SelectCm.Location = New System.Drawing.Point(340, 18)
        Me.Cm_SelectCm.Name = "Cm_SelectCm"
        Me.Cm_SelectCm.Size = New System.Drawing.Size(34, 28)
        Me.Cm_SelectCm.TabIndex = 9
        Me.Cm_SelectCm.TabStop = False
        Me.Cm_SelectCm.Text = "選択"
        Me.ToolTip1.SetToolTip(Me.Cm_SelectCm, "選択モードへ移行します。F9キーも同機能です。")
        '
        'Cm_Last
        '
        Me.Cm_Last.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cm_Last.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cm_Last.Location = New System.Drawing.Point(300, 18)
        Me.Cm_Last.Name = "Cm_Last"
        Me.Cm_Last.Size = New System.Drawing.Size(34, 28)
        Me.Cm_Last.TabIndex = 8
        Me.Cm_Last.TabStop = False
        Me.Cm_Last.Text = "末尾"
        Me.ToolTip1.SetToolTip(Me.Cm_Last, "末尾データを取得して表示します。F8キー押下も同機能です。")
        '
        'Cm_First
        '
        Me.Cm_First.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cm_First.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cm_First.Location = New System.Drawing.Point(264, 18)
        Me.Cm_First.Name = "Cm_First"
        Me.Cm_First.Size = New System.Drawing.Size(34, 28)
        Me.Cm_First.TabIndex = 7
        Me.Cm_First.TabStop = False
        Me.Cm_First.Text = "先頭"
        Me.ToolTip1.SetToolTip(Me.Cm_First, "先頭データを取得して表示します。F7キー押下も同機能です。")
        '
        'Cm_NextCm
        '
        Me.Cm_NextCm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cm_NextCm.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cm_NextCm.Location = New System.Drawing.Point(228, 18)
        Me.Cm_NextCm.Name = "Cm_NextCm"
        Me.Cm_NextCm.Size = New System.Drawing.Size(34, 28)
        Me.Cm_NextCm.TabIndex = 6
        Me.Cm_NextCm.TabStop = False
        Me.Cm_NextCm.Text = "次"
        Me.ToolTip1.SetToolTip(Me.Cm_NextCm, "表示中の次のデータを取得して表示します。F6キー押下も同機能です。")
        '
        'Cm_Prev
        '
        Me.Cm_Prev.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cm_Prev.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cm_Prev.Location = New System.Drawing.Point(192, 18)
        Me.Cm_Prev.Name = "Cm_Prev"
        Me.Cm_Prev.Size = New System.Drawing.Size(34, 28)
        Me.Cm_Prev.TabIndex = 5
        Me.Cm_Prev.TabStop = False
        Me.Cm_Prev.Text = "前"
        Me.ToolTip1.SetToolTip(Me.Cm_Prev, "表示中のデータよりひとつ手前のデータを取得して表示します。F5キー押下も同機能です。")
        '
        'Cm_SList
        '
        Me.Cm_SList.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cm_SList.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cm_SList.Location = New System.Drawing.Point(152, 18)
        Me.Cm_SList.Name = "Cm_SList"
        Me.Cm_SList.Size = New System.Drawing.Size(34, 28)
        Me.Cm_SList.TabIndex = 4
        Me.Cm_SList.TabStop = False
        Me.Cm_SList.Text = "候補"
        Me.ToolTip1.SetToolTip(Me.Cm_SList, "項目に入力できるデータを一覧表示します。F4キー押下も同機能です。")
        '
        'Cm_DeleteCm
        '
        Me.Cm_DeleteCm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cm_DeleteCm.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cm_DeleteCm.Location = New System.Drawing.Point(116, 18)
        Me.Cm_DeleteCm.Name = "Cm_DeleteCm"
        Me.Cm_DeleteCm.Size = New System.Drawing.Size(34, 28)
        Me.Cm_DeleteCm.TabIndex = 3
        Me.Cm_DeleteCm.TabStop = False
        Me.Cm_DeleteCm.Text = "削除"
        Me.ToolTip1.SetToolTip(Me.Cm_DeleteCm, "表示中のデータをデータベースから削除します。F3キー押下も同機能です。")
        '
        'Cm_Execute
        '
        Me.Cm_Execute.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cm_Execute.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cm_Execute.Location = New System.Drawing.Point(80, 18)
        Me.Cm_Execute.Name = "Cm_Execute"
        Me.Cm_Execute.Size = New System.Drawing.Size(34, 28)
        Me.Cm_Execute.TabIndex = 2
        Me.Cm_Execute.TabStop = False
        Me.Cm_Execute.Text = "実行"
        Me.ToolTip1.SetToolTip(Me.Cm_Execute, "入力データを確定してデータベースを書き換える処理を実行します。F2キー押下も同機能です。")
        '
        'Cm_Help
        '
        Me.Cm_Help.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cm_Help.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cm_Help.Location = New System.Drawing.Point(44, 18)
        Me.Cm_Help.Name = "Cm_Help"
        Me.Cm_Help.Size = New System.Drawing.Size(34, 28)
        Me.Cm_Help.TabIndex = 1
        Me.Cm_Help.TabStop = False
        Me.Cm_Help.Text = "ヘルプ"
        Me.ToolTip1.SetToolTip(Me.Cm_Help, "項目の入力内容を説明するヘルプウィンドウを表示します。F1キー押下も同機能です。")
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Mn_MenuTitle1, Me.Mn_MenuTitle2, Me.Mn_MenuTitle3, Me.Mn_MenuTitle4, Me.Mn_MenuTitle5})
        '
        'Mn_MenuTitle1
        '
        Me.Mn_MenuTitle1.Index = 0
        Me.Mn_MenuTitle1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Mn_EndCm})
        Me.Mn_MenuTitle1.Text = "主操作(&F)"
        '
        'Mn_EndCm
        '
        Me.Mn_EndCm.Index = 0
        Me.Mn_EndCm.Text = "アプリケーションの終了(&X)"
        '
        'Mn_MenuTitle2
        '
        Me.Mn_MenuTitle2.Index = 1
        Me.Mn_MenuTitle2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Mn_ClearItm, Me.Mn_UndoItem, Me.Mn_Cancel})
        Me.Mn_MenuTitle2.Text = "編集(&E)"
        '
        'Mn_ClearItm
        '
        Me.Mn_ClearItm.Index = 0
        Me.Mn_ClearItm.Text = "項目初期化(&I)"
        '
        'Mn_UndoItem
        '
        Me.Mn_UndoItem.Index = 1
        Me.Mn_UndoItem.Text = "項目復元(&U)"
        '
        'Mn_Cancel
        '
        Me.Mn_Cancel.Index = 2
        Me.Mn_Cancel.Text = "開始画面復元(&C)"
        '
        'Mn_MenuTitle3
        '
        Me.Mn_MenuTitle3.Index = 2
        Me.Mn_MenuTitle3.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Mn_SList, Me.MenuItem7, Me.Mn_SelectCm, Me.Mn_UpdateC, Me.Mn_Indicate, Me.Mn_AppendC, Me.MenuItem12, Me.Mn_Execute, Me.Mn_DeleteCm})
        Me.Mn_MenuTitle3.Text = "操作(&O)"
        '
        'Mn_SList
        '
        Me.Mn_SList.Index = 0
        Me.Mn_SList.Shortcut = System.Windows.Forms.Shortcut.F4
        Me.Mn_SList.Text = "値の候補一覧(&S)"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 1
        Me.MenuItem7.Text = "-"
        '
        'Mn_SelectCm
        '
        Me.Mn_SelectCm.Index = 2
        Me.Mn_SelectCm.Shortcut = System.Windows.Forms.Shortcut.F9
        Me.Mn_SelectCm.Text = "選択モードへ移行"
        '
        'Mn_UpdateC
        '
        Me.Mn_UpdateC.Index = 3
        Me.Mn_UpdateC.Shortcut = System.Windows.Forms.Shortcut.F10
        Me.Mn_UpdateC.Text = "更新モードへ移行"
        '
        'Mn_Indicate
        '
        Me.Mn_Indicate.Index = 4
        Me.Mn_Indicate.Shortcut = System.Windows.Forms.Shortcut.F11
        Me.Mn_Indicate.Text = "表示モードへ移行"
        '
        'Mn_AppendC
        '
        Me.Mn_AppendC.Index = 5
        Me.Mn_AppendC.Shortcut = System.Windows.Forms.Shortcut.F12
        Me.Mn_AppendC.Text = "追加モードへ移行"
        '
        'MenuItem12
        '
        Me.MenuItem12.Index = 6
        Me.MenuItem12.Text = "-"
        '
        'Mn_Execute
        '
        Me.Mn_Execute.Index = 7
        Me.Mn_Execute.Shortcut = System.Windows.Forms.Shortcut.F2
        Me.Mn_Execute.Text = "データの登録・更新(&A)"
        '
        'Mn_DeleteCm
        '
        Me.Mn_DeleteCm.Index = 8
        Me.Mn_DeleteCm.Shortcut = System.Windows.Forms.Shortcut.F3
        Me.Mn_DeleteCm.Text = "データの削除(&D)"
        '
        'Mn_MenuTitle4
        '
        Me.Mn_MenuTitle4.Index = 3
        Me.Mn_MenuTitle4.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Mn_First, Me.Mn_Last, Me.MenuItem9, Me.Mn_Prev, Me.Mn_NextCm})
        Me.Mn_MenuTitle4.Text = "データ(&D)"
        '
        'Mn_First
        '
        Me.Mn_First.Index = 0
        Me.Mn_First.Shortcut = System.Windows.Forms.Shortcut.F7
        Me.Mn_First.Text = "先頭(&F)"
        '
        'Mn_Last
        '
        Me.Mn_Last.Index = 1
        Me.Mn_Last.Shortcut = System.Windows.Forms.Shortcut.F8
        Me.Mn_Last.Text = "末尾(&L)"
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 2
        Me.MenuItem9.Text = "-"
        '
        'Mn_Prev
        '
        Me.Mn_Prev.Index = 3
        Me.Mn_Prev.Shortcut = System.Windows.Forms.Shortcut.F5
        Me.Mn_Prev.Text = "前(&P)"
        '
        'Mn_NextCm
        '
        Me.Mn_NextCm.Index = 4
        Me.Mn_NextCm.Shortcut = System.Windows.Forms.Shortcut.F6
        Me.Mn_NextCm.Text = "次(&N)"
        '
        'Mn_MenuTitle5
        '
        Me.Mn_MenuTitle5.Index = 4
        Me.Mn_MenuTitle5.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Mn_Help, Me.MenuItem1, Me.Mn_AboutDialog})
        Me.Mn_MenuTitle5.Text = "ヘルプ(&H)"
        '
        'Mn_Help
        '
        Me.Mn_Help.Index = 0
        Me.Mn_Help.Shortcut = System.Windows.Forms.Shortcut.F1
        Me.Mn_Help.Text = "項目ヘルプ(&H)"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 1
        Me.MenuItem1.Text = "-"
        '
        'Mn_AboutDialog
        '
        Me.Mn_AboutDialog.Index = 2
        Me.Mn_AboutDialog.Text = "バージョン情報(&V)"
        '
        'Cm_EndCm
        '
        Me.Cm_EndCm.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cm_EndCm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cm_EndCm.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cm_EndCm.Location = New System.Drawing.Point(4, 18)
        Me.Cm_EndCm.Name = "Cm_EndCm"
        Me.Cm_EndCm.Size = New System.Drawing.Size(34, 28)
        Me.Cm_EndCm.TabIndex = 0
        Me.Cm_EndCm.TabStop = False
        Me.Cm_EndCm.Text = "終了"
        '
        'F11Label
        '
        Me.F11Label.BackColor = System.Drawing.Color.Gray
        Me.F11Label.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F11Label.ForeColor = System.Drawing.Color.White
        Me.F11Label.Location = New System.Drawing.Point(414, 4)
        Me.F11Label.Name = "F11Label"
        Me.F11Label.Size = New System.Drawing.Size(30, 12)
        Me.F11Label.TabIndex = 25
        Me.F11Label.Text = "F11"
        Me.F11Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.F11Label)
        Me.Panel2.Controls.Add(Me.F10Label)
        Me.Panel2.Controls.Add(Me.F09Label)
        Me.Panel2.Controls.Add(Me.F08Label)
        Me.Panel2.Controls.Add(Me.F07Label)
        Me.Panel2.Controls.Add(Me.F06Label)
        Me.Panel2.Controls.Add(Me.F05Label)
        Me.Panel2.Controls.Add(Me.F04Label)
        Me.Panel2.Controls.Add(Me.F03Label)
        Me.Panel2.Controls.Add(Me.F02Label)
        Me.Panel2.Controls.Add(Me.F01Label)
        Me.Panel2.Controls.Add(Me.F12Label)
        Me.Panel2.Controls.Add(Me.Tx_Message)
        Me.Panel2.Controls.Add(Me.Cm_AppendC)
        Me.Panel2.Controls.Add(Me.Cm_Indicate)
        Me.Panel2.Controls.Add(Me.Cm_UpdateC)
        Me.Panel2.Controls.Add(Me.Cm_SelectCm)
        Me.Panel2.Controls.Add(Me.Cm_Last)
        Me.Panel2.Controls.Add(Me.Cm_First)
        Me.Panel2.Controls.Add(Me.Cm_NextCm)
        Me.Panel2.Controls.Add(Me.Cm_Prev)
        Me.Panel2.Controls.Add(Me.Cm_SList)
        Me.Panel2.Controls.Add(Me.Cm_DeleteCm)
        Me.Panel2.Controls.Add(Me.Cm_Execute)
        Me.Panel2.Controls.Add(Me.Cm_Help)
        Me.Panel2.Controls.Add(Me.Cm_EndCm)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 234)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(486, 71)
        Me.Panel2.TabIndex = 2
        '
        'DataInputForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.Cm_EndCm
        Me.ClientSize = New System.Drawing.Size(486, 305)
        Me.Controls.Add(Me.Panel2)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.Name = "DataInputForm"
        Me.Text = "MANDALA.net 販売管理アプリケーション"
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
