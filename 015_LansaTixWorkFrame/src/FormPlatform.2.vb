' Lets a form fill the slots of its control arrays and drive item selection from buttons.
' ControlLoad either adopts the designer control for index 0 or clones it as a template into a
' new, indexed sibling in the same container. In both cases it attaches the shared context menu
' and the handler set for that control kind. nr turns a button's item number into an absolute
' index, checks it, makes it current, and runs the enter and leave handlers for its control.
' MakeCurrentItemComplete stores the current item's value. n1 fills the paths and colour tables
' before any of this drawing uses them.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Soap
Imports LansaTix.Controls
Imports LansaTix.Directory

'****************************************************************************
'* Form Platform for Micro Model process ( 2010/03/01 25.32 )               *
'****************************************************************************
Partial Public MustInherit Class FormPlatform
    Inherits DriverLocalOrOp

    ''' <summary>
    ''' One ContextMenu instance is given to every loaded text box, combo box and check box, and to
    ''' an adopted radio button, so its items are shared rather than per control; labels never
    ''' receive it.
    ''' </summary>
    Private ctxMenu As ContextMenu
    ''' <summary>
    ''' Nine colours, indices 0 to 8. n1 fills only 1 to 8, with 3 to 5 sharing one DriverSuper
    ''' value and 6 to 8 sharing another, and leaves index 0 at its default.
    ''' </summary>
    Friend 灣(8) As Color
    ''' <summary>
    ''' Set True by nr once a button-selected item passes the 癪 check; nothing here sets it back to
    ''' False.
    ''' </summary>
    Friend 濘 As Boolean
    ''' <summary>
    ''' Chosen in n1 from one of two DriverSuper colours, depending on 鐔.
    ''' </summary>
    Friend 巒 As Color
    ''' <summary>
    ''' Raised at the very start of nr, before any of its early exits, so it is set even when the
    ''' press is ignored; it is not lowered here.
    ''' </summary>
    Friend 嶂 As Boolean
    ''' <summary>
    ''' True only while nr calls 鼓 and then 吾 for the selected control, and False again once both
    ''' return.
    ''' </summary>
    Friend 嶄 As Boolean

    ''' <summary>
    ''' Returns the control for slot pm_Index. Index 0 adopts pm_control itself; any higher index
    ''' builds a new control of the same kind from pm_control as a template. Both paths attach the
    ''' same handlers, and AddHandler does not skip an existing subscription, so loading the same
    ''' control twice makes each event run its handler twice. A ListBox gives Nothing, which callers
    ''' must allow for, and a type matched by no branch raises 63005.
    ''' </summary>
    <EditorBrowsableAttribute(EditorBrowsableState.Never)> _
    Public Function ControlLoad(ByVal pm_form As System.Windows.Forms.Form, ByVal pm_control As System.Windows.Forms.Control, ByVal pm_Index As Integer) As Control
        尹("ControlLoad")
        疚("ControlLoad")

        '------------------------------
        ' Select process with pm_control
        '------------------------------
        If TypeOf pm_control Is TextBox Then
            ' TextBox is tested before TextBoxBase because TextBox derives from it. Placing this
            ' branch later would send plain text boxes to the generic branch, which does not copy
            ' Anchor, AcceptsReturn, TextAlign or ScrollBars.
            Dim l_control As TextBox
            ' Index 0 keeps the designer control as it is: it is already named and parented on the
            ' form, so only its text is cleared and the shared menu attached.
            If pm_Index = 0 Then
                l_control = CType(pm_control, TextBox)
                l_control.ContextMenu = ctxMenu
                l_control.Text = String.Empty
            Else
                Dim l_controlSource As TextBox
                l_controlSource = CType(pm_control, TextBox)
                ' The clone copies the listed properties one by one. Location equals the
                ' template's, so the new box sits exactly on top of the template until the caller
                ' moves it.
                l_control = New TextBox
                l_control.Anchor = l_controlSource.Anchor
                l_control.AutoSize = l_controlSource.AutoSize
                l_control.Font = l_controlSource.Font
                l_control.Multiline = l_controlSource.Multiline
                l_control.Size = New Size(l_controlSource.Width, l_controlSource.Height)
                l_control.ImeMode = l_controlSource.ImeMode
                l_control.Location = New Point(l_controlSource.Left, l_controlSource.Top)
                l_control.MaxLength = l_controlSource.MaxLength
                l_control.BackColor = l_controlSource.BackColor
                l_control.CausesValidation = l_controlSource.CausesValidation
                l_control.Enabled = l_controlSource.Enabled
                l_control.ForeColor = l_controlSource.ForeColor
                l_control.HideSelection = l_controlSource.HideSelection
                l_control.ReadOnly = l_controlSource.ReadOnly
                l_control.Cursor = l_controlSource.Cursor
                l_control.RightToLeft = l_controlSource.RightToLeft
                l_control.AcceptsReturn = l_controlSource.AcceptsReturn
                l_control.TextAlign = l_controlSource.TextAlign
                l_control.ScrollBars = l_controlSource.ScrollBars
                l_control.TabStop = l_controlSource.TabStop
                l_control.ContextMenu = ctxMenu
                l_control.Text = String.Empty
                l_control.Visible = l_controlSource.Visible
                l_control.BorderStyle = l_controlSource.BorderStyle
                ' The new name is the template's name with a trailing '_0' cut by passing DOPL.秬
                ' the name and its length less two (for txtQty_0 that is 8 - 2 = 6), then an
                ' underscore and DOPL.誥 of the index.
                Dim nn As String
                nn = l_controlSource.Name
                '------------------------------
                ' Delete '_0' for OpenForm
                ' ( Avoid Error with twice ErrorAdd ) 25.03
                '------------------------------
                If nn.EndsWith("_0") Then
                    nn = DOPL.秬(nn, nn.Length - 2)
                End If
                '---------------------------
                l_control.Name = nn & "_" & DOPL.誥(pm_Index)
                ' Adding to the template's Parent places the clone in the same container; a
                ' template with no parent makes this line fail.
                l_controlSource.Parent.Controls.Add(l_control)
            End If
            ' Applies to adopted and cloned boxes alike: when 孀 is set, multiline boxes stop
            ' wrapping.
            If 孀 AndAlso l_control.Multiline Then
                l_control.WordWrap = False
            End If
            ' Every text box gets this full set, including mouse, wheel and TextChanged handlers.
            ' Clones share the handler methods with the template, so those handlers can tell the
            ' controls apart only by sender.
            AddHandler l_control.Click, AddressOf 菰
            AddHandler l_control.DoubleClick, AddressOf 誇
            AddHandler l_control.Enter, AddressOf 鼓
            AddHandler l_control.PreviewKeyDown, AddressOf 互
            AddHandler l_control.KeyDown, AddressOf 伍
            AddHandler l_control.KeyPress, AddressOf 午
            AddHandler l_control.Leave, AddressOf 吾
            AddHandler l_control.MouseDown, AddressOf 後
            AddHandler l_control.MouseUp, AddressOf 悟
            AddHandler l_control.MouseWheel, AddressOf 檎
            AddHandler l_control.TextChanged, AddressOf 醐
            Return l_control
        ElseIf TypeOf pm_control Is ComboBox Then
            Dim l_control As ComboBox
            If pm_Index = 0 Then
                l_control = CType(pm_control, ComboBox)
                l_control.ContextMenu = ctxMenu
                l_control.Text = String.Empty
            Else
                Dim l_controlSource As ComboBox
                l_controlSource = CType(pm_control, ComboBox)
                ' Only the listed properties are copied and the Items list is not, so a cloned
                ' combo box starts empty. DropDownStyle is set first among the copies.
                l_control = New ComboBox
                l_control.DropDownStyle = l_controlSource.DropDownStyle
                l_control.Font = l_controlSource.Font
                l_control.Size = New Size(l_controlSource.Width, l_controlSource.Height)
                l_control.ImeMode = l_controlSource.ImeMode
                l_control.Location = New Point(l_controlSource.Left, l_controlSource.Top)
                l_control.MaxLength = l_controlSource.MaxLength
                l_control.BackColor = l_controlSource.BackColor
                l_control.CausesValidation = l_controlSource.CausesValidation
                l_control.Enabled = l_controlSource.Enabled
                l_control.ForeColor = l_controlSource.ForeColor
                l_control.Cursor = l_controlSource.Cursor
                l_control.RightToLeft = l_controlSource.RightToLeft
                l_control.TabStop = l_controlSource.TabStop
                l_control.ContextMenu = ctxMenu
                l_control.Text = String.Empty
                l_control.Visible = l_controlSource.Visible
                Dim nn As String
                nn = l_controlSource.Name
                '------------------------------
                ' Delete '_0' for OpenForm
                ' ( Avoid Error with twice ErrorAdd ) 25.03
                '------------------------------
                If nn.EndsWith("_0") Then
                    nn = DOPL.秬(nn, nn.Length - 2)
                End If
                '---------------------------
                l_control.Name = nn & "_" & DOPL.誥(pm_Index)
                l_controlSource.Parent.Controls.Add(l_control)
            End If
            ' Combo boxes get MouseMove, SelectedIndexChanged and SelectionChangeCommitted in
            ' place of the text box's DoubleClick, MouseDown, MouseUp and MouseWheel handlers.
            AddHandler l_control.Click, AddressOf 菰
            AddHandler l_control.Enter, AddressOf 鼓
            AddHandler l_control.PreviewKeyDown, AddressOf 互
            AddHandler l_control.KeyDown, AddressOf 伍
            AddHandler l_control.KeyPress, AddressOf 午
            AddHandler l_control.Leave, AddressOf 吾
            AddHandler l_control.MouseMove, AddressOf 梧
            AddHandler l_control.SelectedIndexChanged, AddressOf 瑚
            AddHandler l_control.SelectionChangeCommitted, AddressOf 語
            AddHandler l_control.TextChanged, AddressOf 醐
            Return l_control

        ElseIf TypeOf pm_control Is Label Then
            ' Labels get no context menu and only Click and DoubleClick handlers; they receive no
            ' key, focus or text handlers.
            Dim l_control As Label
            If pm_Index = 0 Then
                l_control = CType(pm_control, Label)
                l_control.Text = String.Empty
            Else
                Dim l_controlSource As Label
                l_controlSource = CType(pm_control, Label)
                l_control = New Label
                l_control.Font = l_controlSource.Font
                l_control.Size = New Size(l_controlSource.Width, l_controlSource.Height)
                l_control.ImeMode = l_controlSource.ImeMode
                l_control.Location = New Point(l_controlSource.Left, l_controlSource.Top)
                l_control.BackColor = l_controlSource.BackColor
                l_control.BorderStyle = l_controlSource.BorderStyle
                l_control.CausesValidation = l_controlSource.CausesValidation
                l_control.Enabled = l_controlSource.Enabled
                l_control.ForeColor = l_controlSource.ForeColor
                l_control.Cursor = l_controlSource.Cursor
                l_control.RightToLeft = l_controlSource.RightToLeft
                l_control.TabStop = l_controlSource.TabStop
                l_control.Text = String.Empty
                l_control.Visible = l_controlSource.Visible
                Dim nn As String
                nn = l_controlSource.Name
                '------------------------------
                ' Delete '_0' for OpenForm
                ' ( Avoid Error with twice ErrorAdd ) 25.03
                '------------------------------
                If nn.EndsWith("_0") Then
                    nn = DOPL.秬(nn, nn.Length - 2)
                End If
                '---------------------------
                l_control.Name = nn & "_" & DOPL.誥(pm_Index)

                ' TextAlign is copied after the name is set, apart from the main block of copies,
                ' but still before the label joins the parent.
                l_control.TextAlign = l_controlSource.TextAlign
                l_controlSource.Parent.Controls.Add(l_control)
            End If
            AddHandler l_control.Click, AddressOf 菰
            AddHandler l_control.DoubleClick, AddressOf 誇
            Return l_control
        ElseIf TypeOf pm_control Is CheckBoxTC Then
            Dim l_control As CheckBoxTC

            If pm_Index = 0 Then
                l_control = CType(pm_control, CheckBoxTC)
                l_control.ContextMenu = ctxMenu
                l_control.Text = String.Empty
                ' When 鍜 is set, AutoCheck is turned off so a click no longer flips the check by
                ' itself, and only then is 菰 hooked to Click. Otherwise check boxes get no Click
                ' handler, and state changes reach the form only through CheckStateChanged.
                If 鍜 Then
                    l_control.AutoCheck = False
                End If
            Else
                Dim l_controlSource As CheckBoxTC
                l_controlSource = CType(pm_control, CheckBoxTC)
                l_control = New CheckBoxTC
                l_control.Font = l_controlSource.Font
                l_control.Size = New Size(l_controlSource.Width, l_controlSource.Height)
                l_control.ImeMode = l_controlSource.ImeMode
                l_control.Location = New Point(l_controlSource.Left, l_controlSource.Top)
                l_control.BackColor = l_controlSource.BackColor
                l_control.CausesValidation = l_controlSource.CausesValidation
                l_control.Enabled = l_controlSource.Enabled
                l_control.FlatStyle = l_controlSource.FlatStyle
                l_control.ForeColor = l_controlSource.ForeColor
                l_control.Cursor = l_controlSource.Cursor
                l_control.RightToLeft = l_controlSource.RightToLeft
                l_control.TabStop = l_controlSource.TabStop
                l_control.ContextMenu = ctxMenu
                l_control.Text = String.Empty
                l_control.Visible = l_controlSource.Visible
                ' OutLine is the one property copied here that the plain CheckBox branch below
                ' does not copy.
                l_control.OutLine = l_controlSource.OutLine
                Dim nn As String
                nn = l_controlSource.Name
                '------------------------------
                ' Delete '_0' for OpenForm
                ' ( Avoid Error with twice ErrorAdd ) 25.03
                '------------------------------
                If nn.EndsWith("_0") Then
                    nn = DOPL.秬(nn, nn.Length - 2)
                End If
                '---------------------------
                l_control.Name = nn & "_" & DOPL.誥(pm_Index)
                If 鍜 Then
                    l_control.AutoCheck = False
                End If
                l_controlSource.Parent.Controls.Add(l_control)
            End If
            AddHandler l_control.Enter, AddressOf 鼓
            AddHandler l_control.PreviewKeyDown, AddressOf 互
            AddHandler l_control.KeyDown, AddressOf 伍
            AddHandler l_control.KeyUp, AddressOf 呉
            AddHandler l_control.KeyPress, AddressOf 午
            AddHandler l_control.Leave, AddressOf 吾
            AddHandler l_control.MouseWheel, AddressOf 檎
            AddHandler l_control.CheckStateChanged, AddressOf 胡
            If 鍜 Then
                AddHandler l_control.Click, AddressOf 菰
            End If
            Return l_control
        ElseIf TypeOf pm_control Is CheckBox Then
            ' Same flow as the CheckBoxTC branch: adopt or clone, AutoCheck off under 鍜, KeyUp and
            ' CheckStateChanged handlers, and Click only under 鍜.
            Dim l_control As CheckBox

            If pm_Index = 0 Then
                l_control = CType(pm_control, CheckBox)
                l_control.ContextMenu = ctxMenu
                l_control.Text = String.Empty
                If 鍜 Then
                    l_control.AutoCheck = False
                End If
            Else
                Dim l_controlSource As CheckBox
                l_controlSource = CType(pm_control, CheckBox)
                l_control = New CheckBox
                l_control.Font = l_controlSource.Font
                l_control.Size = New Size(l_controlSource.Width, l_controlSource.Height)
                l_control.ImeMode = l_controlSource.ImeMode
                l_control.Location = New Point(l_controlSource.Left, l_controlSource.Top)
                l_control.BackColor = l_controlSource.BackColor
                l_control.CausesValidation = l_controlSource.CausesValidation
                l_control.Enabled = l_controlSource.Enabled
                l_control.FlatStyle = l_controlSource.FlatStyle
                l_control.ForeColor = l_controlSource.ForeColor
                l_control.Cursor = l_controlSource.Cursor
                l_control.RightToLeft = l_controlSource.RightToLeft
                l_control.TabStop = l_controlSource.TabStop
                l_control.ContextMenu = ctxMenu
                l_control.Text = String.Empty
                l_control.Visible = l_controlSource.Visible
                Dim nn As String
                nn = l_controlSource.Name
                '------------------------------
                ' Delete '_0' for OpenForm
                ' ( Avoid Error with twice ErrorAdd ) 25.03
                '------------------------------
                If nn.EndsWith("_0") Then
                    nn = DOPL.秬(nn, nn.Length - 2)
                End If
                '---------------------------
                l_control.Name = nn & "_" & DOPL.誥(pm_Index)
                If 鍜 Then
                    l_control.AutoCheck = False
                End If
                l_controlSource.Parent.Controls.Add(l_control)
            End If
            AddHandler l_control.Enter, AddressOf 鼓
            AddHandler l_control.PreviewKeyDown, AddressOf 互
            AddHandler l_control.KeyDown, AddressOf 伍
            AddHandler l_control.KeyUp, AddressOf 呉
            AddHandler l_control.KeyPress, AddressOf 午
            AddHandler l_control.Leave, AddressOf 吾
            AddHandler l_control.MouseWheel, AddressOf 檎
            AddHandler l_control.CheckStateChanged, AddressOf 胡
            If 鍜 Then
                AddHandler l_control.Click, AddressOf 菰
            End If
            Return l_control
        ElseIf TypeOf pm_control Is ListBox Then
            'Skip List Index 0 for Responsibilities ( 2011/01/21 25.40 )
            Return Nothing
        ElseIf TypeOf pm_control Is RadioButton Then
            ' Radio buttons can only be adopted at index 0; any other index raises 63003 before a
            ' handler is attached, so no clone ever reaches the form. Unlike the other adopted
            ' controls, the radio button keeps its text.
            Dim l_control As RadioButton
            If pm_Index = 0 Then
                l_control = CType(pm_control, RadioButton)
                l_control.ContextMenu = ctxMenu
            Else
                l_control = New RadioButton
                Throw New WorkFrameException("63003,ControlLoad") 'OpenForm is Prohibited for ‘OptionButton’ Control
            End If
            AddHandler l_control.Click, AddressOf 菰
            AddHandler l_control.Enter, AddressOf 鼓
            AddHandler l_control.PreviewKeyDown, AddressOf 互
            AddHandler l_control.KeyDown, AddressOf 伍
            AddHandler l_control.KeyPress, AddressOf 午
            AddHandler l_control.Leave, AddressOf 吾
            AddHandler l_control.MouseDown, AddressOf 後
            AddHandler l_control.MouseUp, AddressOf 悟
            AddHandler l_control.MouseWheel, AddressOf 檎
            Return l_control
        ElseIf TypeOf pm_control Is TextBoxBase Then
            ' Reached by TextBoxBase types other than TextBox, such as RichTextBox or
            ' MaskedTextBox. A clone is always a plain TextBox, so the returned control can differ
            ' in type from its template, and only properties that TextBoxBase exposes are copied.
            Dim l_control As TextBoxBase
            If pm_Index = 0 Then
                l_control = CType(pm_control, TextBoxBase)
                l_control.ContextMenu = ctxMenu
                l_control.Text = String.Empty
            Else
                Dim l_controlSource As TextBoxBase
                l_controlSource = CType(pm_control, TextBoxBase)
                l_control = New TextBox
                l_control.AutoSize = l_controlSource.AutoSize
                l_control.Font = l_controlSource.Font
                l_control.Size = New Size(l_controlSource.Width, l_controlSource.Height)
                l_control.ImeMode = l_controlSource.ImeMode
                l_control.Location = New Point(l_controlSource.Left, l_controlSource.Top)
                l_control.MaxLength = l_controlSource.MaxLength
                l_control.BackColor = l_controlSource.BackColor
                l_control.CausesValidation = l_controlSource.CausesValidation
                l_control.Enabled = l_controlSource.Enabled
                l_control.ForeColor = l_controlSource.ForeColor
                l_control.HideSelection = l_controlSource.HideSelection
                l_control.ReadOnly = l_controlSource.ReadOnly
                l_control.Cursor = l_controlSource.Cursor
                l_control.Multiline = l_controlSource.Multiline
                l_control.RightToLeft = l_controlSource.RightToLeft
                l_control.TabStop = l_controlSource.TabStop
                l_control.ContextMenu = ctxMenu
                l_control.Text = String.Empty
                l_control.Visible = l_controlSource.Visible
                l_control.BorderStyle = l_controlSource.BorderStyle
                Dim nn As String
                nn = l_controlSource.Name
                '------------------------------
                ' Delete '_0' for OpenForm
                ' ( Avoid Error with twice ErrorAdd ) 25.03
                '------------------------------
                If nn.EndsWith("_0") Then
                    nn = DOPL.秬(nn, nn.Length - 2)
                End If
                '---------------------------
                l_control.Name = nn & "_" & DOPL.誥(pm_Index)
                l_controlSource.Parent.Controls.Add(l_control)
            End If
            If 孀 AndAlso l_control.Multiline Then
                l_control.WordWrap = False
            End If
            AddHandler l_control.Click, AddressOf 菰
            AddHandler l_control.DoubleClick, AddressOf 誇
            AddHandler l_control.Enter, AddressOf 鼓
            AddHandler l_control.PreviewKeyDown, AddressOf 互
            AddHandler l_control.KeyDown, AddressOf 伍
            AddHandler l_control.KeyPress, AddressOf 午
            AddHandler l_control.Leave, AddressOf 吾
            AddHandler l_control.MouseDown, AddressOf 後
            AddHandler l_control.MouseUp, AddressOf 悟
            AddHandler l_control.MouseWheel, AddressOf 檎
            AddHandler l_control.TextChanged, AddressOf 醐
            Return l_control
        Else
            ' Any other control type is refused with 63005, unlike the ListBox case, which returns
            ' Nothing without raising.
            Throw New WorkFrameException("63005,ControlLoad")
        End If
    End Function

    '***********************************************************************
    '*  ErrorAdd by Clicking of the Button
    '*  arg1                   : Code area item No
    '*  arg2                   : Add the offset of the current record
    '*  Date Coded  : 2001/09/30 06:04
    '***********************************************************************
    Protected Sub nr(ByVal pm_ItemNo As Integer, ByVal pm_Relative As Boolean)
        ' Handles a button press aimed at item pm_ItemNo. After the guards, it turns the item
        ' number into an index, checks the index with 癪, and on success makes it current and runs
        ' the enter and leave handlers of its control. ButtonClick is set first, so it stays True
        ' even when the method leaves early.
        ButtonClick = True
        '------------------------
        'To Cancel Individual First Record Skip For FileUp1
        '------------------------
        嶂 = True
        'Don't check Table Process without Select ( ErrorAdd from Menu ) ( 2010/03/12 25.32 )
        If 嫐 Then
            ' When 嫐 is set, a False result from DOPL.繿 for myForm ends the call with ButtonClick
            ' and 嶂 already raised.
            If Not DOPL.繿(myForm) Then
                Exit Sub
            End If
        End If

        ' A form that is not Operable, or that is Prohibited, ignores the press silently, with no
        ' beep and no cursor change.
        If Not Operable OrElse Prohibited Then
            Exit Sub
        Else
            Dim lc_Index As Integer
            Dim e_io As Integer
            ' With pm_Relative, the item number is shifted by BodyN or EBodyN times the distance
            ' of De from TopDe or TopEDe; without it, the item number is used as the index
            ' unchanged.
            If pm_Relative Then
                Dim l_offset As Integer
                l_offset = 0

                ' The first range takes items from BodyTx up to EBodyTx, so the ElseIf only sees
                ' items from EBodyTx up to TailTx when BodyTx is not above EBodyTx. Each offset
                ' also needs De2 at or above 0 and Tx on the matching side of EBodyTx; otherwise,
                ' or with a zero BodyN or EBodyN, the offset stays 0.
                If pm_ItemNo >= BodyTx AndAlso pm_ItemNo < EBodyTx Then
                    If BodyN > 0 Then
                        If De2 >= 0 AndAlso Tx < EBodyTx Then
                            l_offset = BodyN * (De - TopDe)
                        Else
                            l_offset = 0
                        End If
                    End If
                ElseIf pm_ItemNo >= BodyTx AndAlso pm_ItemNo < TailTx Then
                    If EBodyN > 0 Then
                        If De2 >= 0 AndAlso Tx >= EBodyTx Then
                            l_offset = EBodyN * (De - TopEDe)
                        Else
                            l_offset = 0
                        End If
                    End If
                End If
                ' For example, BodyN 4, De 7 and TopDe 5 give an offset of 4 × (7 - 5) = 8, so
                ' item 20 becomes index 28.
                lc_Index = pm_ItemNo + l_offset
            Else
                lc_Index = pm_ItemNo
            End If
            ' 鑷 maps the index to an entry of nb, and 癪 decides from that entry's TypeA and the
            ' index whether the item may be selected.
            e_io = 鑷(lc_Index)
            If 癪(nb(e_io).TypeA, lc_Index) Then
                閻 = lc_Index
                癶 = False
                ' 閻, 癶 and CursorDirection are set before the handlers run. 鼓 and 吾 are then
                ' called directly with the control from 闌 and Nothing as EventArgs, so both must
                ' cope with missing event arguments.
                CursorDirection = 0
                濘 = True
                '----------------------------
                'To Avoid Double Setting of Last Input Error '901'
                '----------------------------
                嶄 = True
                鼓(闌(lc_Index), Nothing)
                吾(闌(lc_Index), Nothing)
                嶄 = False
            Else
                ' A refused item beeps and calls SetCursor(0) instead of selecting anything; 濘 and
                ' 閻 keep their previous values.
                Beep()
                SetCursor(0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the value from 踵 on the Px entry before 咐 is copied into 咆, so 豢 receives the value as
    ''' it was before that overwrite. 鋩 runs only when CheckCode is 0; 疼 is True during that step
    ''' and False on return, whether or not 鋩 ran.
    ''' </summary>
    Public Sub MakeCurrentItemComplete()
        疚("MakeCurrentItemComplete")
        Dim l_obj As Object
        l_obj = nb(Px).踵()
        nb(Px).咆 = nb(Px).咐
        豢(Px, l_obj, False)
        疼 = True
        '-----------------------
        If CheckCode = 0 Then
            鋩()
        End If
        '-----------------------
        疼 = False
    End Sub
    'Get My Path and Version ( 2010/02/19 25.32 )
    Protected Overrides Function n1() As String
        ' Sets myPath and MyBinPath first, then fills the colour tables from DriverSuper, and
        ' returns whatever DOPL.碵 gives, unchanged.
        myPath = DOPL.ExecutableDirectory()
        MyBinPath = DOPL.硴()
        灣(1) = DriverSuper.瘍
        灣(2) = DriverSuper.瘋
        灣(3) = DriverSuper.痳
        灣(4) = DriverSuper.痳
        灣(5) = DriverSuper.痳
        灣(6) = DriverSuper.痲
        灣(7) = DriverSuper.痲
        灣(8) = DriverSuper.痲
        ' Slot 0 of the fore and back colour tables takes the same 痲 and 痰 values used elsewhere
        ' here, so 灣(6) to 灣(8) equal ForeColors(0).
        ForeColors(0) = DriverSuper.痲
        BackColors(0) = DriverSuper.痰
        ' 巒 takes 瘉 when 鐔 is set and otherwise the same 痰 that BackColors(0) received.
        If 鐔 Then
            巒 = DriverSuper.瘉
        Else
            巒 = DriverSuper.痰
        End If
        Dim l_str As String
        l_str = DOPL.碵()
        Return l_str
    End Function
End Class
