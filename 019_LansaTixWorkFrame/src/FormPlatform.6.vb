' Part of the FormPlatform partial class: it places the caret and selection in WPF and Windows
' Forms text boxes and combo boxes, reached either directly or through a control index. It also
' positions the caret when an item gets focus, switches the form's four modes, and derives the
' control-index layout from per-section counts. The rest shows error dialogs before calling nn,
' joins command-line arguments, and extends a context menu. Shared fields carry state between
' calls: 幸 and 広 record the last combo-box length and start, 嶌 carries a requested caret column
' into 岼, and ModalFlag is raised only while a modal end form is shown. ControlsC and the Tx
' offsets are assigned here only by nj, so SetMode and 昂 need nj to have run first.
Option Strict On
Option Explicit On

Imports System.Reflection
Imports DOPL = LansaTix.Wpf.WorkFrame.Common.DotNetOpLib

Partial Public MustInherit Class FormPlatform : Inherits DriverLocalOrOp

#Region "MEMBERS"

#End Region ' "MEMBERS"

#Region "SetCtSelectedIndex -------------"

    ''' <summary>
    ''' Dispatches on the runtime type of whatever 鐺 yields for the index: a ListBox or ComboBox
    ''' goes to the matching 戝 overload, and any other type raises a WorkFrameException.
    ''' </summary>
    Friend Sub 嶢(ByVal 塞 As Integer, ByVal 妻 As Integer)
        If TypeOf 鐺(塞) Is System.Windows.Controls.ListBox Then
            戝(DirectCast(鐺(塞), System.Windows.Controls.ListBox), 妻)
        ElseIf TypeOf 鐺(塞) Is System.Windows.Controls.ComboBox Then
            戝(DirectCast(鐺(塞), System.Windows.Controls.ComboBox), 妻)
        Else
            Throw New WorkFrameException("89410,SetCtSelectedIndexTx")
        End If
    End Sub

    ''' <summary>
    ''' Assigning SelectedText replaces the current selection with 妻; with an empty selection it
    ''' inserts at the caret.
    ''' </summary>
    Friend Shared Sub 貭(ByVal 塞 As System.Windows.Controls.TextBox, ByVal 妻 As String)
        塞.SelectedText = 妻
    End Sub

#End Region

#Region "SetCtSelectionStart / SetCtSelectionLength ---------------------'"

    ''' <summary> 項目に対し, この値を SelectionLength に設定します.</summary>
    ''' <remarks> <see cref="System.Windows.Controls.TextBox">TextBox</see>, <see cref="System.Windows.Controls.ComboBox">ComboBox</see> 以外の場合は効果がありません.</remarks>
    ''' <param name="pm_control"></param>
    ''' <param name="pm_SelectionLength"></param>
    Public Overloads Sub SetCtSelectionLength(ByVal pm_control As System.Windows.Controls.Control, ByVal pm_SelectionLength As Integer)
        ' The negative check comes before the type test, so a negative length throws even for
        ' controls that would otherwise be left untouched.
        If pm_SelectionLength < 0 Then
            Throw New WorkFrameException("66310,SetCtSelectionLength")
        End If

        If TypeOf pm_control Is System.Windows.Controls.TextBox Then
            DOPL.祠(DirectCast(pm_control, System.Windows.Controls.TextBox), pm_SelectionLength)
        ElseIf TypeOf pm_control Is System.Windows.Controls.ComboBox Then
            Dim lo_CB As System.Windows.Controls.ComboBox = DirectCast(pm_control, System.Windows.Controls.ComboBox)

            ' An editable-looking ComboBox is handled only when DOPL.礫 holds. 幸 is updated before
            ' the lookup, so it records the request even if DOPL.閻 finds no inner TextBox.
            If DOPL.礫(lo_CB) Then
                幸 = pm_SelectionLength
                Dim lo_TextBox As System.Windows.Controls.TextBox = DOPL.閻(lo_CB)
                If lo_TextBox IsNot Nothing Then
                    lo_TextBox.SelectionLength = pm_SelectionLength
                End If
            End If
        End If
    End Sub

    ''' <summary> 項目に対し, この値を SelectionLength に設定します.</summary>
    ''' <remarks> <see cref="System.Windows.Forms.TextBox">TextBox</see>, <see cref="System.Windows.Forms.ComboBox">ComboBox</see> 以外の場合は効果がありません.</remarks>
    ''' <param name="pm_control"></param>
    ''' <param name="pm_SelectionLength"></param>
    Public Overloads Sub SetCtSelectionLength(ByVal pm_control As System.Windows.Forms.Control, ByVal pm_SelectionLength As Integer)
        If pm_SelectionLength < 0 Then
            Throw New WorkFrameException("66310,SetCtSelectionLength")
        End If

        If TypeOf pm_control Is System.Windows.Forms.TextBox Then
            DirectCast(pm_control, System.Windows.Forms.TextBox).SelectionLength = pm_SelectionLength
        ElseIf TypeOf pm_control Is System.Windows.Forms.ComboBox Then
            Dim lo_CB As System.Windows.Forms.ComboBox = DirectCast(pm_control, System.Windows.Forms.ComboBox)
            ' Only the DropDown style gets a selection length and a 幸 update; DropDownList and
            ' Simple combo boxes are skipped without error.
            If lo_CB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown Then
                幸 = pm_SelectionLength
                lo_CB.SelectionLength = pm_SelectionLength
            End If
        End If
    End Sub

    ''' <summary>
    ''' Index-based form of SetCtSelectionLength. For a ComboBox it checks DOPL.礫 itself and then
    ''' defers to the WPF overload, which repeats the check and sets 幸 again.
    ''' </summary>
    Friend Sub 嶂(ByVal 塞 As Integer, ByVal 妻 As Integer)
        If 妻 < 0 Then
            Throw New WorkFrameException("89910,SetCtSelectionLengthTx")
        End If

        If TypeOf 鐺(塞) Is System.Windows.Controls.TextBox Then
            DOPL.祠(DirectCast(鐺(塞), System.Windows.Controls.TextBox), 妻)
        ElseIf TypeOf 鐺(塞) Is System.Windows.Controls.ComboBox Then
            Dim lo_CB As System.Windows.Controls.ComboBox = DirectCast(鐺(塞), System.Windows.Controls.ComboBox)

            If DOPL.礫(lo_CB) Then
                幸 = 妻
                SetCtSelectionLength(lo_CB, 妻)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the length and then hands the control to 庚. 岼 and 洪 use this to finish a selection.
    ''' </summary>
    Friend Sub 嶄(ByVal 塞 As System.Windows.Controls.Control, ByVal 妻 As Integer)
        SetCtSelectionLength(塞, 妻)
        庚(塞)
    End Sub

    ''' <summary>
    ''' Index form of 嶄: it validates through 嶂, then passes the control that 鐺 yields for the same
    ''' index to 庚.
    ''' </summary>
    Friend Sub 嶇(ByVal 塞 As Integer, ByVal 妻 As Integer)
        嶂(塞, 妻)
        庚(鐺(塞))
    End Sub

    ''' <summary>
    ''' The values are WPF device-independent units; no check is made against minimum or maximum
    ''' sizes.
    ''' </summary>
    Friend Shared Sub 嵶(ByVal 塞 As System.Windows.Controls.Control, ByVal 妻 As Double, ByVal 宰 As Double)
        塞.Width = 妻
        塞.Height = 宰
    End Sub

    ''' <summary> 項目に対し, この値を SelectionStart に設定します.</summary>
    ''' <remarks> <see cref="System.Windows.Controls.TextBox">TextBox</see>, <see cref="System.Windows.Controls.ComboBox">ComboBox</see> 以外の場合は効果がありません.</remarks>
    ''' <param name="pm_control"></param>
    ''' <param name="pm_SelectionStart"></param>
    Public Overloads Sub SetCtSelectionStart(ByVal pm_control As System.Windows.Controls.Control, ByVal pm_SelectionStart As Integer)
        Dim lo_IsTextBoxUnderComboBox As Boolean

        ' Same rule as the length setter: a negative start throws before the control type is
        ' examined, so a bad value is caught for any control.
        If pm_SelectionStart < 0 Then
            Throw New WorkFrameException("90010,SetCtSelectionStart")
        End If

        If TypeOf pm_control Is System.Windows.Controls.TextBox Then
            DOPL.祀(DirectCast(pm_control, System.Windows.Controls.TextBox), pm_SelectionStart)
        ElseIf TypeOf pm_control Is System.Windows.Controls.ComboBox Then
            Dim lo_CB As System.Windows.Controls.ComboBox = DirectCast(pm_control, System.Windows.Controls.ComboBox)

            lo_IsTextBoxUnderComboBox = DOPL.礫(lo_CB)

            If lo_IsTextBoxUnderComboBox Then
                広 = pm_SelectionStart
                Dim lo_TextBox As System.Windows.Controls.TextBox = DOPL.閻(lo_CB)
                If lo_TextBox IsNot Nothing Then
                    lo_TextBox.SelectionStart = pm_SelectionStart
                End If
            End If
        End If
    End Sub

    ''' <summary> 項目に対し, この値を SelectionStart に設定します.</summary>
    ''' <remarks> <see cref="System.Windows.Forms.TextBox">TextBox</see>, <see cref="System.Windows.Forms.ComboBox">ComboBox</see> 以外の場合は効果がありません.</remarks>
    ''' <param name="pm_control"></param>
    ''' <param name="pm_SelectionStart"></param>
    Public Overloads Sub SetCtSelectionStart(ByVal pm_control As System.Windows.Forms.Control, ByVal pm_SelectionStart As Integer)
        If pm_SelectionStart < 0 Then
            Throw New WorkFrameException("90010,SetCtSelectionStart")
        End If

        If TypeOf pm_control Is System.Windows.Forms.TextBox Then
            DirectCast(pm_control, System.Windows.Forms.TextBox).SelectionStart = pm_SelectionStart
        ElseIf TypeOf pm_control Is System.Windows.Forms.ComboBox Then
            Dim lo_CB As System.Windows.Forms.ComboBox = DirectCast(pm_control, System.Windows.Forms.ComboBox)
            ' ComboBox が DropDown のときだけ SelectionStart プロパティを設定します.
            If lo_CB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown Then
                広 = pm_SelectionStart
                lo_CB.SelectionStart = pm_SelectionStart
            End If
        End If
    End Sub

    ''' <summary>
    ''' Index-based start setter. Its exception text differs from the public overload's, which tells
    ''' index-based callers apart from direct ones in error reports.
    ''' </summary>
    Friend Sub 嵳(ByVal 塞 As Integer, ByVal 妻 As Integer)
        If 妻 < 0 Then
            Throw New WorkFrameException("90010,SetCtSelectionStartTx")
        End If

        If TypeOf 鐺(塞) Is System.Windows.Controls.TextBox Then
            DOPL.祀(DirectCast(鐺(塞), System.Windows.Controls.TextBox), 妻)
        ElseIf TypeOf 鐺(塞) Is System.Windows.Controls.ComboBox Then
            Dim lo_CB As System.Windows.Controls.ComboBox = DirectCast(鐺(塞), System.Windows.Controls.ComboBox)

            If DOPL.礫(lo_CB) Then
                広 = 妻
                SetCtSelectionStart(lo_CB, 妻)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The start is set before the length because both WPF and Windows Forms apply SelectionLength
    ''' from the current SelectionStart; reversing the order would measure the length from the old
    ''' start.
    ''' </summary>
    Friend Sub 嵬(ByVal 塞 As System.Windows.Controls.Control, ByVal 妻 As Integer, ByVal 宰 As Integer)
        SetCtSelectionStart(塞, 妻)
        SetCtSelectionLength(塞, 宰)
        庚(塞)
    End Sub

    ''' <summary>
    ''' Index counterpart of 嵬: the same start-then-length order, ending with 嵎 on the index instead
    ''' of 庚 on a control.
    ''' </summary>
    Friend Sub 嵋(ByVal 塞 As Integer, ByVal 妻 As Integer, ByVal 宰 As Integer)
        嵳(塞, 妻)
        嶂(塞, 宰)
        嵎(塞)
    End Sub

    Private Sub 庚(ByVal 塞 As System.Windows.Controls.Control)
        If 娉 AndAlso TypeOf 塞 Is System.Windows.Controls.TextBox Then
            Dim lo_TextBox As System.Windows.Controls.TextBox = DirectCast(塞, System.Windows.Controls.TextBox)
            If Me.厚(lo_TextBox) AndAlso Not Me.后(lo_TextBox) Then
            End If
        End If
    End Sub

    Friend Sub 嵎(ByVal 塞 As Integer)
        If 娉 AndAlso TypeOf 鐺(塞) Is System.Windows.Controls.TextBox Then
            Dim lo_TextBox As System.Windows.Controls.TextBox = DirectCast(鐺(塞), System.Windows.Controls.TextBox)
            If Me.厚(lo_TextBox) AndAlso Not Me.后(lo_TextBox) Then
            End If
        End If
    End Sub

#End Region ' "SetCtSelectionStart / SetCtSelectionLength -------------"

#Region "Control properties -------------"

    Friend Sub 嵒(ByVal 塞 As Integer, ByVal 妻 As Boolean)
        DOPL.稙(鐺(塞), 妻)
    End Sub

    Friend Shared Sub 嵌(ByVal 塞 As System.Windows.Window, ByVal 妻 As System.Windows.WindowState)
        塞.WindowState = 妻
    End Sub

    ''' <summary>
    ''' The integer is read as milliseconds; for example, 500 gives a half-second tick.
    ''' </summary>
    Friend Shared Sub 崘(ByVal 塞 As System.Windows.Threading.DispatcherTimer, ByVal 妻 As Integer)
        塞.Interval = TimeSpan.FromMilliseconds(妻)
    End Sub

    ''' <summary>
    ''' Setting IsEnabled to True starts a DispatcherTimer, so 崘 should set the interval first.
    ''' </summary>
    Friend Shared Sub 崙(ByVal 塞 As System.Windows.Threading.DispatcherTimer)
        塞.IsEnabled = True
    End Sub

    ''' <summary>
    ''' Item type code 75 is treated as an on/off item: 巓 receives False when the text from DOPL.磆
    ''' is Nothing, empty, or yields an empty string from DOPL.碯, and True otherwise. Every other
    ''' type code writes TpStr through 鎬.
    ''' </summary>
    Friend Overrides Sub 贏(ByVal 塞 As Integer, ByVal 妻 As ItemBase)
        If 妻.TypeA = 75 Then
            Dim ls_Text As String = DOPL.磆(妻.TpStr)
            If ls_Text Is Nothing OrElse ls_Text.Length = 0 OrElse DOPL.碯(ls_Text).Length = 0 Then
                巓(塞, False)
            Else
                巓(塞, True)
            End If
        Else
            鎬(塞, 妻.TpStr)
        End If
    End Sub

    ''' <summary>
    ''' Convenience overload that uses 麼 as the selection length.
    ''' </summary>
    Friend Sub 貪(ByVal 塞 As System.Windows.Controls.Control, ByVal 妻 As String, ByVal 宰 As Integer)
        貪(塞, 妻, 宰, 麼)
    End Sub

    ''' <summary>
    ''' 珱 is forced True for the duration and then put back to its saved value, so nested calls
    ''' restore the flag their caller had. The text is written first so that the start and length
    ''' refer to the new content.
    ''' </summary>
    Friend Sub 貪(ByVal 彩 As System.Windows.Controls.Control, ByVal 才 As String, ByVal 採 As Integer, ByVal 栽 As Integer)
        Dim lb_Saved As Boolean = 珱
        珱 = True
        鎭(彩, 才)
        SetCtSelectionStart(彩, 採)
        SetCtSelectionLength(彩, 栽)
        庚(彩)
        珱 = lb_Saved
    End Sub

    Private Sub 弘(ByVal 塞 As Integer, ByVal 妻 As Double)
        DOPL.穹(鐺(塞), 妻)
    End Sub

    Friend Sub 崚(ByVal 塞 As Integer, ByVal 妻 As Boolean)
        DOPL.諍(Me.鐺(塞), 妻)
    End Sub

    ''' <summary>
    ''' The incoming value is mapped through 贄, and a negative result is ignored rather than
    ''' reported, so no exception reaches the caller for an unmapped entry.
    ''' </summary>
    Friend Overrides Sub 賁(ByVal 塞 As Integer, ByVal 妻 As Boolean)
        Dim 彩 As Integer = 贄(塞)
        If 彩 >= 0 Then
            崚(彩, 妻)
        End If
    End Sub

#End Region

#Region "PerformCommand -------------"

    ''' <summary>
    ''' Thin public entry point that returns whatever mv returns for the command code.
    ''' </summary>
    Public Function PerformCommand(ByVal pm_CommandCode As Integer) As Integer
        Dim i As Integer
        i = mv(pm_CommandCode)
        Return (i)
    End Function

#End Region ' "PerformCommand -------------"

#Region "Renew -------------"

    ''' <summary>
    ''' Refuses with an exception when DOPL.窶 holds for myForm; otherwise it only raises 恒.
    ''' </summary>
    Public Sub Renew()
        If DOPL.窶(myForm) Then
            Throw New WorkFrameException("｢フォームがアクティブなので処理できません (Renew)｣")
        End If

        恒 = True
    End Sub

#End Region

#Region "CtFromPxTxN -------------"

    ''' <summary>
    ''' Stores the four section counts, passes the other four values to 夸, and then derives the
    ''' index offsets.
    ''' </summary>
    Protected Overrides Sub nj(ByVal 塞 As Integer,
                               ByVal 妻 As Integer, ByVal 宰 As Integer,
                               ByVal 彩 As Integer,
                               ByVal 才 As Integer, ByVal 採 As Integer, ByVal 栽 As Integer, ByVal 歳 As Integer)
        HeadN = 塞
        BodyN = 妻
        EBodyN = 宰
        TailN = 彩
        夸(才, 採, 栽, 歳)
        ' Consistency check after 夸: TailPx must equal EBodyPx + EBodyV * (MaxEDe + 1). For
        ' example, EBodyPx 10, EBodyV 3 and MaxEDe 2 require TailPx 19.
        If TailPx <> EBodyPx + EBodyV * (MaxEDe + 1) Then
            Throw New WorkFrameException("81790,nj")
        End If
        ' Tx offsets stack the sections: with HeadN 3, BodyN 2, MaxDsp 4, EBodyN 1, MaxEDsp 2 and
        ' TailN 4, the results are BodyTx 3, EBodyTx 3+2*5=13, TailTx 13+1*3=16 and ControlsC 20.
        BodyTx = HeadN
        EBodyTx = BodyTx + BodyN * (MaxDsp + 1)
        TailTx = EBodyTx + EBodyN * (MaxEDsp + 1)
        ControlsC = TailTx + TailN
    End Sub

#End Region   'CtFromPxTxN------------

#Region "StatusClearHelper -------------"

    ''' <summary>
    ''' Not allowed on a central form base. Otherwise the status text is cleared only when 賢 exists
    ''' and the brush either satisfies 璞 or equals 鍵().
    ''' </summary>
    Friend Overrides Sub 譬(ByVal 塞 As System.Windows.Media.SolidColorBrush)
        If IsCentralFormBase() Then
            Throw New WorkFrameException("43990,StatusClearHelper")
        End If

        ' Casting to Object lets IsNot Nothing compile whatever the declared type of 賢 is.
        If CType(Me.賢, Object) IsNot Nothing Then
            If Me.璞(塞) OrElse 塞.Equals(Me.鍵()) Then
                遣(String.Empty)
            End If
        End If
    End Sub

#End Region

#Region "ReInitializeImeModeLocalOrOp,ReInitializeImeMode -------------"

    ''' <summary>
    ''' Each accepted code selects a half-open index range for 齎: 21 covers 0 to PrpC, 22 covers
    ''' BodyPx to PrpC, 12 covers BodyPx to EBodyPx, and 13 covers EBodyPx to TailPx. Any other byte
    ''' throws.
    ''' </summary>
    Friend Overrides Sub 贓(ByVal 塞 As Byte)
        Select Case 塞
            Case 21
                齎(0, PrpC)
            Case 22
                齎(BodyPx, PrpC)
            Case 12
                齎(BodyPx, EBodyPx)
            Case 13
                齎(EBodyPx, TailPx)
            Case Else
                Throw New WorkFrameException("85760,ReInitializeImeModeLocalOrOp")
        End Select
    End Sub

    Friend Overrides Sub 齎(ByVal 塞 As Integer, ByVal 妻 As Integer)
        ' 妻 is exclusive, so equal bounds visit nothing.
        For li_Px As Integer = 塞 To 妻 - 1
            Dim li_Tx As Integer = 贄(li_Px)
            If li_Tx >= 0 Then
            End If
        Next
    End Sub

#End Region

#Region "SrcMessage,AddMessage -------------"

    ''' <summary>
    ''' The message is shown only when 賢 exists: 険 receives the brush, and the text goes to 遣 with a
    ''' leading space. The beep depends only on 宰, so it sounds even when there is no status target.
    ''' </summary>
    Friend Overrides Sub 譯(ByVal 塞 As String, ByVal 妻 As System.Windows.Media.SolidColorBrush, ByVal 宰 As Boolean)
        If CType(Me.賢, Object) IsNot Nothing Then
            Me.険(妻)
            Me.遣(" " & 塞)
        End If

        If 宰 Then
            Beep()
        End If
    End Sub

    ''' <summary>
    ''' Shows the text through 谺 as an exclamation-style box owned by myForm, with a fixed caption.
    ''' </summary>
    Friend Overrides Sub 貳(ByVal 塞 As String)
        谺(Me.myForm, 塞, MsgBoxStyle.Exclamation, "合成時と現時点の状態の不一致など", Nothing)
    End Sub

#End Region

#Region "HandleException () "

    ''' <summary>異常状態を表示して, 画面を終了します</summary>
    ''' <param name="塞"></param>
    Protected Friend Overrides Sub ni(ByVal 塞 As System.Exception)
        ' A prefix before the first comma becomes a parenthesised suffix; messages thrown in this
        ' file, such as "66310,SetCtSelectionLength", have that shape.
        Dim ls_WrapMessage As String = String.Empty
        Dim ls_Message As String = 塞.Message
        If ls_Message IsNot Nothing Then
            Dim li_Comma As Integer = DOPL.碾(塞.Message, ",")
            If li_Comma > 0 Then
                ' The prefix is accepted only if every character before the comma satisfies
                ' DOPL.繖. The first character that fails ends the scan and leaves the message
                ' whole.
                For li_Index As Integer = 1 To li_Comma
                    Dim lc_C As Char = DOPL.硴(塞.Message, li_Index)
                    If lc_C = ","c Then
                        ls_WrapMessage = " (" & DOPL.磅(塞.Message, li_Comma - 1) & ")"
                        ls_Message = DOPL.謔(塞.Message, li_Comma + 1)
                        Exit For
                    ElseIf DOPL.繖(lc_C) Then
                        Continue For
                    Else
                        Exit For
                    End If
                Next
            End If
        End If

        ' The end form's continue button is disabled and its escape button relabelled, so the
        ' dialog offers only the stop path before nn runs.
        Dim lo_EndForm As New Setup_Edited終了(DirectCast(Me, FormBase))
        DOPL.諍(lo_EndForm.ContButton, False)
        Me.鎭(lo_EndForm.EscButton, "停止(_Q)")
        DOPL.諫(lo_EndForm, "")
        ' The main label's wording depends on RunOptionLocalPiece, which also decides the pause
        ' before shutdown further down.
        If RunOptionLocalPiece Then
            Me.鎭(lo_EndForm.MainLabel, "ローカル側で異常状態が発生しました。調査のためにご連絡をお願いいたします。")
        Else
            Me.鎭(lo_EndForm.MainLabel, "異常状態が発生しました。調査のためにご連絡をお願いいたします。")
        End If

        Dim ls_Message2 As String
        ' A message that already ends in "。" is used as it is. Otherwise it is wrapped in a fixed
        ' sentence, and both forms then get a blank line and DOPL.睚 of the exception.
        If ls_Message.EndsWith("。") Then
            ls_Message2 = ls_Message & ls_WrapMessage & "。" & DOPL.肄 & DOPL.肄 & DOPL.睚(塞)
        Else
            ls_Message2 = "異常状態 " & ls_Message & " が発生しました" & ls_WrapMessage & "。" & DOPL.肄 & DOPL.肄 & DOPL.睚(塞)
        End If
        Me.鎭(lo_EndForm.TextArea, ls_Message2)

        ' The dialog is shown only when 獎 returns 0 for this message; any other result skips it
        ' but still disposes the form and calls nn.
        If Me.獎(2, 塞, ls_Message2) = 0 Then

            ModalFlag = True
            lo_EndForm.豈(Me.myForm)
            ModalFlag = False

        End If
        ' 猩 runs whether or not the dialog was shown, and the reference is dropped afterwards.
        lo_EndForm.猩()
        lo_EndForm = Nothing

        ' In the local-piece run mode, baseFB.謖 receives 4500 before nn is reached.
        If RunOptionLocalPiece Then
            baseFB.謖(4500)
        End If

        nn()
    End Sub

    ''' <summary>
    ''' Builds one line per frame of a stack trace captured at this call, in frame order, each
    ''' followed by DOPL.肄, including the last.
    ''' </summary>
    Private Function 拘() As String
        Dim li_FrameCount As Integer
        Dim ll_SF As StackFrame
        Dim ls_StackDictions As String = String.Empty
        Dim ls_StackMethod As String

        Dim ls_Last As String

        Dim ll_ST As New System.Diagnostics.StackTrace
        With ll_ST
            li_FrameCount = .FrameCount
            For li_SFIndex As Integer = 0 To li_FrameCount - 1
                ll_SF = .GetFrame(li_SFIndex)

                ls_StackMethod = 控(ll_SF)
                ls_StackDictions &= ls_StackMethod & DOPL.肄
            Next li_SFIndex
        End With

        ls_Last = ls_StackDictions
        拘 = ls_Last
    End Function

    ''' <summary>
    ''' Renders a frame's method as a VB-style signature. For example, a private instance method Foo
    ''' with one Int32 parameter becomes "Private Sub Foo(ByVal x As Int32)".
    ''' </summary>
    Private Function 控(ByVal 塞 As System.Diagnostics.StackFrame) As String
        Dim ls_StackMethod As String = String.Empty
        Dim ll_Method As MethodBase = 塞.GetMethod()       ' このスタック フレームによって表されるメソッドの MethodBase オブジェクトを取得します
        With ll_Method
            ' Checks run from widest to narrowest access, and a method matching none of them gets
            ' no access keyword.
            If .IsPublic Then
                ls_StackMethod = "Public "
            ElseIf .IsFamily Then
                ls_StackMethod = "Protected "
            ElseIf .IsAssembly Then
                ls_StackMethod = "Friend "
            ElseIf .IsPrivate Then
                ls_StackMethod = "Private "
            Else
                ls_StackMethod = String.Empty
            End If

            If .IsStatic Then
                ls_StackMethod &= "Shared "
            End If

            Dim ll_MethodInfo As MethodInfo = Nothing
            ' Constructors leave ll_MethodInfo as Nothing, which the closing step uses to end them
            ' with a plain ")".
            If .IsConstructor Then
                ls_StackMethod &= "Sub New("
            Else
                ll_MethodInfo = CType(ll_Method, MethodInfo)
                If ll_MethodInfo.ReturnType Is GetType(System.Void) Then
                    ls_StackMethod &= "Sub " & .Name & "("            ' Sub のとき
                Else
                    ls_StackMethod &= "Function " & .Name & "("       ' Function のとき
                End If
            End If

            Dim lp_Params() As System.Reflection.ParameterInfo = .GetParameters()
            Dim ls_Option As String = String.Empty
            For Each pa_PI As ParameterInfo In lp_Params
                ' Array brackets in type names are rewritten from "[]" to "()" to match VB syntax.
                If pa_PI.ParameterType.IsByRef Then
                    ls_Option &= "ByRef " & pa_PI.Name & " As " & pa_PI.ParameterType.Name.Replace("[]", "()") & ", "
                Else
                    ls_Option &= "ByVal " & pa_PI.Name & " As " & pa_PI.ParameterType.Name.Replace("[]", "()") & ", "
                End If

            Next pa_PI
            ' Trims the separator left after the last parameter; a method with no parameters
            ' produces "()".
            If ls_Option.EndsWith(", ") Then ls_Option = Microsoft.VisualBasic.Left(ls_Option, ls_Option.Length - 2)
            ls_StackMethod &= ls_Option

            If ll_MethodInfo Is Nothing OrElse ll_MethodInfo.ReturnType Is GetType(System.Void) Then
                ls_StackMethod &= ")"                            ' Sub のとき
            Else
                ls_StackMethod &= ") As " & ll_MethodInfo.ToString.Replace("[]", "()")           ' Function のとき
            End If
        End With
        控 = ls_StackMethod
    End Function

#End Region

#Region "SetMode,RunTask --------------"

    ''' <summary>
    ''' Only raises 攻; nothing else happens here.
    ''' </summary>
    Friend Overrides Sub 貲()
        Me.攻 = True
    End Sub

    ''' <summary>
    ''' 處 runs before the mode check, so it runs even when the requested mode is already current and
    ''' the case returns early.
    ''' </summary>
    Protected Overrides Sub SetMode(ByVal 塞 As Integer)

        Me.Presentation.處()
        Select Case 塞
            Case 1

                ' Every mode case repeats the same steps: it records Mode, blanks 濂 when present,
                ' calls 贍 over all indexes 0 to ControlsC-1, sets 潦 through DOPL.稙, then runs 昂.
                ' Only mode 3 passes True for 潦, and only mode 3 also clears 崔.
                If Mode = 1 Then Return

                Mode = 1

                If CType(Me.濂, Object) IsNot Nothing Then
                    鎭(Me.濂, "")
                End If
                贍(0, ControlsC - 1, 0)

                DOPL.稙(潦, False)
                昂()

            Case 2

                If Mode = 2 Then Return

                Mode = 2

                If CType(Me.濂, Object) IsNot Nothing Then
                    鎭(Me.濂, "")
                End If
                贍(0, ControlsC - 1, 0)

                DOPL.稙(潦, False)
                昂()

            Case 3

                If Mode = 3 Then Return

                Mode = 3
                崔 = False

                If CType(Me.濂, Object) IsNot Nothing Then
                    鎭(Me.濂, "")
                End If
                贍(0, ControlsC - 1, 0)

                DOPL.稙(潦, True)
                昂()

            Case 4

                If Mode = 4 Then Return

                Mode = 4

                If CType(Me.濂, Object) IsNot Nothing Then
                    鎭(Me.濂, "")
                End If
                贍(0, ControlsC - 1, 0)

                DOPL.稙(潦, False)
                昂()

            Case Else
                Throw New WorkFrameException("80110,SetMode")
        End Select
    End Sub

    ''' <summary>
    ''' Calls 踉 on the item for each index except those in the two half-open ranges 鐐 to EBodyTx and
    ''' 鐇 to TailTx.
    ''' </summary>
    Private Sub 昂()
        Dim i As Integer
        Dim j As Integer
        Dim lle_X As ItemBase

        For i = 0 To ControlsC - 1
            If i >= 鐐 AndAlso i < EBodyTx Then
                Continue For
            End If
            If i >= 鐇 AndAlso i < TailTx Then
                Continue For
            End If
            ' Each index is translated by 鍖 before nb looks up the item, so the loop index is not
            ' passed to nb directly.
            j = 鍖(i)
            lle_X = nb(j)
            lle_X.踉()
        Next
    End Sub

#End Region 'SetMode,RunTask

#Region "Command -------------"

    ''' <summary>
    ''' Environment.GetCommandLineArgs puts the program path at index 0, so joining starts at 1;
    ''' with only the path present the result is an empty string.
    ''' </summary>
    Public Function Command() As String
        ' コマンドライン引数を 1 つの文字列にして返します
        Dim li_Count As Integer = System.Environment.GetCommandLineArgs().Length
        Dim i As Integer

        If li_Count <= 1 Then
            Return String.Empty
        End If

        Dim ls_Command As String = String.Empty
        ' Arguments are joined with single spaces and no quoting, so the arguments "a b" and "c"
        ' come back as "a b c".
        For i = 1 To li_Count - 1
            If i = 1 Then
                ls_Command = System.Environment.GetCommandLineArgs()(1)
            Else
                ls_Command &= " " & System.Environment.GetCommandLineArgs()(i)
            End If
        Next i

        Command = ls_Command
    End Function

#End Region

#Region "ShowException ----------------"

    '''<summary>エラーの内容を表示し, 入力を終了します
    '''    ps_MessageKind  "UpDownBytes", "CentralLoad", "CentralFormLoad" など, エラーの種類
    '''    ps_Message      異常状態
    '''</summary>
    Public Sub ShowException(ByVal ps_MessageKind As String, ByVal ps_Message As String)
        ShowException(ps_MessageKind, ps_Message, "CentralMain などのサーバを立ち上げてから､ 再度､ 起動し直してください。")
    End Sub

    ''' <summary>
    ''' Takes a kind, a message and a header. A recognised kind picks the title and main label and
    ''' may rewrite the text area; any other kind becomes the main label itself.
    ''' </summary>
    Public Sub ShowException(ByVal ps_MessageKind As String, ByVal ps_Message As String, ByVal ps_MessageHeader As String)
        ' 語尾に . がある場合は取り除く
        If ps_Message IsNot Nothing AndAlso ps_Message.EndsWith(".") Then
            ps_Message = DOPL.磅(ps_Message, ps_Message.Length - 1)
        End If

        Dim yo_EndForm As New Setup_Edited終了(DirectCast(Me, FormBase))

        DOPL.諍(yo_EndForm.ContButton, False)
        Me.鎭(yo_EndForm.EscButton, "停止(_Q)")

        ' An empty header leaves only the detail line; otherwise the header, a blank line and the
        ' detail are combined.
        If ps_MessageHeader.Length = 0 Then
            Me.鎭(yo_EndForm.TextArea, "詳細: " & ps_Message)
        Else
            Me.鎭(yo_EndForm.TextArea, ps_MessageHeader & DOPL.肄 & DOPL.肄 & "詳細: " & ps_Message)
        End If

        ' The comparison is on the upper-cased kind. The Japanese kinds have no case, so they
        ' match exactly as written.
        Dim ps_MK_UPPER As String = ps_MessageKind.ToUpper
        ' For this kind the text area is replaced, so the header written above does not appear.
        If ps_MK_UPPER.Equals("UPDOWNBYTES") Then

            DOPL.諫(yo_EndForm, "起動時のエラー (" & MyTitle & ")")
            Me.鎭(yo_EndForm.MainLabel, MainForm & " に関するセントラル側プログラムの起動時､ または通信中にエラーが発生しました。")
            Me.鎭(yo_EndForm.TextArea, "必要に応じて､ ここで発生した異常状態のご連絡をお願いいたします。" & DOPL.肄 & DOPL.肄 & "詳細: " & ps_Message)

        ElseIf ps_MK_UPPER.Equals("CENTRALLOAD") OrElse ps_MK_UPPER.Equals("CENTRALFORMLOAD") Then
            DOPL.諫(yo_EndForm, "起動時のエラー (" & MyTitle & ")")
            ' When the message starts with this connection-closed phrase, toNotePadButton is
            ' disabled and the header text is kept. Any other message under these kinds replaces
            ' the text area with a request for contact.
            If ps_Message.StartsWith("基になる接続が閉じられました") Then
                DOPL.諍(yo_EndForm.toNotePadButton, False)
                Me.鎭(yo_EndForm.MainLabel, MainForm & " に関するセントラル側プログラムの起動時､ または通信中にエラーが発生しました。")
            Else
                Me.鎭(yo_EndForm.MainLabel, MainForm & " に関するセントラル側プログラムの起動時､ または通信中にエラーが発生しました。")
                Me.鎭(yo_EndForm.TextArea, "調査のために､ ここで発生した異常状態のご連絡をお願いいたします。" & DOPL.肄 & DOPL.肄 & "詳細: " & ps_Message)
            End If
        ElseIf ps_MK_UPPER.Equals("動作環境の不具合") Then
            DOPL.諫(yo_EndForm, "異常状態 (" & MyTitle & ")")
            Me.鎭(yo_EndForm.MainLabel, ps_MessageKind)
            Me.鎭(yo_EndForm.TextArea, ps_Message)
        ElseIf ps_MK_UPPER.Equals("コミュニケータをコンストラクトできません。") Then
            DOPL.諫(yo_EndForm, "起動時のエラー (" & MyTitle & ")")
            Me.鎭(yo_EndForm.MainLabel, ps_MessageKind)
        Else
            DOPL.諫(yo_EndForm, "異常状態 (" & MyTitle & ")")
            Me.鎭(yo_EndForm.MainLabel, ps_MessageKind)
        End If
        ' ModalFlag is True only while the end form is shown modally over 婪, unlike ni, which uses
        ' myForm as the owner.
        ModalFlag = True
        yo_EndForm.豈(Me.婪)
        ModalFlag = False
        yo_EndForm.猩()
        yo_EndForm = Nothing

        nn()

    End Sub

#End Region

    Friend Sub 峅()
    End Sub

#Region "SetFocusLogically,SetFocusLogicallyTx -------------"

    ''' <summary>
    ''' Acts only on a pending index in 瓮 inside 0 to PrpC-1; anything else, including the -1 left
    ''' by a previous call, returns at once.
    ''' </summary>
    Friend Sub 岷(ByVal 塞 As Integer)
        If Me.瓮 < 0 OrElse Me.瓮 >= Me.PrpC Then
            Return
        End If

        Dim 彩 As Integer = 贄(Me.瓮)

        If 彩 < 0 Then

            If 彩 < 0 Then

                ' まだブロックをオープンしていない場合はオープンする
                If Me.BodyN > 0 AndAlso Me.瓮 < Me.EBodyPx Then
                    ' When 贄 has no entry, the section holding 瓮 is opened first and the lookup is
                    ' retried. For example, BodyPx 5, BodyV 3 and 瓮 12 open block (12-5)\3 = 2.
                    Me.貶((Me.瓮 - Me.BodyPx) \ Me.BodyV, False)
                    彩 = 贄(Me.瓮)
                ElseIf Me.EBodyN > 0 AndAlso Me.瓮 >= Me.EBodyPx Then
                    Me.賈((Me.瓮 - Me.EBodyPx) \ Me.EBodyV, False)
                    彩 = 贄(Me.瓮)
                End If

            End If

        End If

        ' Still unmapped after the block was opened, so the move cannot be done and an exception
        ' is raised.
        If 彩 < 0 Then
            Throw New WorkFrameException("｢SetFocusLogically によるカーソル移動ができません｣")
        End If

        ' Label コントロールへのカーソル移動を禁止する
        If TypeOf Me.岶(彩) Is System.Windows.Controls.Label Then
            If Me.ExceptionOfSetFocusLogically Then
                Throw New WorkFrameException("｢SetFocusLogically によるカーソル移動不可状態の項目です｣")
            End If

            ' RadioButton コントロールへのカーソル移動を禁止する
        ElseIf TypeOf Me.岶(彩) Is System.Windows.Controls.RadioButton Then
            If Me.ExceptionOfSetFocusLogically Then
                Throw New WorkFrameException("｢SetFocusLogically によるカーソル移動不可状態の項目です｣")
            End If
        ElseIf Me.譏(彩) Then

            ' When the target is already Tx, 譖 handles it; otherwise 潦 is cleared and 痍 recorded
            ' before 譎 runs.
            If 彩 = Me.Tx Then
                Me.譖(彩)
            Else
                DOPL.稙(Me.潦, False)

                Me.痍 = 彩

                Me.譎(彩)
            End If

        ElseIf Me.ExceptionOfSetFocusLogically Then
            Throw New WorkFrameException("｢SetFocusLogically によるカーソル移動不可状態の項目です｣")
        End If

        ' Reached only when nothing threw, so an exception leaves 瓮 pending for the next call.
        Me.瓮 = -1

    End Sub

#End Region

    ''' <summary>項目にフォーカスが移った時のカーソル位置と選択範囲を設定します.
    ''' </summary>
    ''' <param name="塞">項目
    ''' </param>
    ''' <param name="妻">項目のコントロール
    ''' </param>
    Friend Sub 岼(ByVal 塞 As ItemBase, ByVal 妻 As System.Windows.Controls.Control)

        Dim il_w As Integer

        ' il_w measures the whole text and decides whether the non-zero-喩 branch below runs at
        ' all; empty text with 喩 not 0 leaves the caret where it is.
        il_w = FormSuper.LenWid(DOPL.諂(妻))

        If 塞.嘶() Then

            Dim lb_SetRange As Boolean

            ' Caret placement chooses one of three cases: a SelValid form with 麼 1 starts at 0, a
            ' 喩 0 item goes leftwards from 嶌, and other non-empty items go rightwards or to the
            ' tail.
            If Me.SelValid AndAlso Me.麼 = 1 Then

                SetCtSelectionStart(妻, 0)

            ElseIf 塞.喩 = 0 Then

                If Me.姙 Then

                    Dim 行 As Integer

                    行 = Math.Max(CInt(塞.MaxLength), FormSuper.LenWid(DOPL.諂(妻)))

                    ' 嶌 is clamped into the text cut to the larger of MaxLength and the text
                    ' width. For example, with five characters and 嶌 9, it becomes 4.
                    If Me.嶌 >= FormSuper.LeftWid(DOPL.諂(妻), 行).Length Then ' '大きすぎる.
                        Me.嶌 = (FormSuper.LeftWid(DOPL.諂(妻), 行).Length - 1)
                    End If
                    If Me.嶌 < 0 Then
                        Me.嶌 = 0
                    End If

                    ' DOPL.硴 is called with 1-based positions throughout this file, so 嶌+1 is the
                    ' character just right of the caret. The loop moves left until that character
                    ' passes 癜 and, for 叺 items, is not a space.
                    While Me.嶌 > 0
                        If Me.癜(DOPL.硴(DOPL.諂(妻), Me.嶌 + 1), 塞.KeyInOkClass) AndAlso Not (塞.叺() AndAlso DOPL.硴(DOPL.諂(妻), Me.嶌 + 1) = " "c) Then
                            Exit While    ' '適格.
                        Else
                            Me.嶌 -= 1    ' '不適格.
                        End If
                    End While
                    SetCtSelectionStart(妻, Me.嶌)

                    ' The request is consumed here; the rightward branch below leaves 嶌 as it is.
                    Me.嶌 = -1

                ElseIf Me.癸 Then

                    Me.洪(妻, 塞)

                Else

                    SetCtSelectionStart(妻, 0)

                End If

            ElseIf il_w > 0 Then

                If Me.姙 Then
                    If Me.嶌 = -1 Then
                        ' With no request in 嶌, the caret goes 麼 characters before the end of the
                        ' text cut to MaxLength.
                        SetCtSelectionStart(妻, FormSuper.LeftWid(DOPL.諂(妻), 塞.MaxLength).Length - Me.麼)
                    Else
                        Do
                            If Me.嶌 >= FormSuper.LeftWid(DOPL.諂(妻), 塞.MaxLength).Length Then
                                Exit Do
                            Else
                                If Me.癜(DOPL.硴(DOPL.諂(妻), Me.嶌 + 1), 塞.KeyInOkClass) AndAlso Not (塞.叺() AndAlso DOPL.硴(DOPL.諂(妻), Me.嶌 + 1) = " "c) Then
                                    Exit Do    ' '適格.
                                Else
                                    Me.嶌 += 1    ' '不適格.
                                End If
                            End If
                        Loop

                        ' Running past the end puts the caret at the end when 癶 holds, or on the
                        ' last character otherwise.
                        If Me.嶌 >= FormSuper.LeftWid(DOPL.諂(妻), 塞.MaxLength).Length Then
                            If Me.癶 Then
                                Me.嶌 = FormSuper.LeftWid(DOPL.諂(妻), 塞.MaxLength).Length
                            Else
                                Me.嶌 = FormSuper.LeftWid(DOPL.諂(妻), 塞.MaxLength).Length - 1
                            End If
                        End If
                        SetCtSelectionStart(妻, Me.嶌)
                    End If

                ElseIf Not Me.鋏 OrElse 塞.喩 <> 1 Then

                    Dim 行 As Integer

                    ' Finds the first acceptable character; for a 叺 item with 喩 1 and 鋏 unset,
                    ' spaces are also skipped. A full pass leaves 行 at the length, which the next
                    ' step pulls back to the last character.
                    For 行 = 0 To FormSuper.LeftWid(DOPL.諂(妻), 塞.MaxLength).Length - 1
                        If Not Me.鋏 AndAlso 塞.喩 = 1 AndAlso 塞.叺() Then
                            Dim lc_C As Char = DOPL.硴(DOPL.諂(妻), 行 + 1)
                            If Me.癜(lc_C, 塞.KeyInOkClass) AndAlso lc_C <> " "c Then Exit For
                        Else

                            If Me.癜(DOPL.硴(DOPL.諂(妻), 行 + 1), 塞.KeyInOkClass) Then Exit For

                        End If
                    Next

                    If 行 >= FormSuper.LeftWid(DOPL.諂(妻), 塞.MaxLength).Length Then
                        行 = FormSuper.LeftWid(DOPL.諂(妻), 塞.MaxLength).Length - 1
                    End If

                    SetCtSelectionStart(妻, 行)

                ElseIf Me.癸 Then
                    Me.洪(妻, 塞)
                Else

                    SetCtSelectionStart(妻, FormSuper.LeftWid(DOPL.諂(妻), 塞.MaxLength).Length - Me.麼)

                End If
            End If

            lb_SetRange = False
            ' Length step: with 癶 and 喇 unset only 庚 runs. Otherwise the whole text is selected
            ' for SelValid or for 鉚 with 喩 0 unless 喇 is set, and every other path selects 麼
            ' characters.
            If Me.癶 AndAlso Not 塞.喇 Then
                庚(妻)
            Else
                If Me.SelValid OrElse (Not lb_SetRange AndAlso Me.鉚 AndAlso 塞.喩 = 0) Then
                    If Not 塞.喇 Then
                        嶄(妻, DOPL.諂(妻).Length)
                        Return
                    End If
                End If
                嶄(妻, Me.麼)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Decides whether the current caret or selection sits on something editable; when it does not,
    ''' the selection is moved to a 麼-wide range.
    ''' </summary>
    Private Sub 洪(ByVal 塞 As System.Windows.Controls.Control, ByVal 妻 As ItemBase)

        ' For 喇 items the length is first forced to 1, and the values read next include that
        ' change.
        If 妻.喇 Then
            嶄(塞, 1)
        End If

        Dim ls_Text As String = DOPL.諂(塞)          '見易さのため
        Dim li_SelectionStart As Integer = DOPL.窗(塞)          '見易さのため
        Dim li_SelectionLength As Integer = DOPL.窈(塞)          '見易さのため

        Dim lb_Select2 As Boolean = (妻.喩 = 1 AndAlso 妻.叺())

        Dim lb_Select As Boolean = False

        ' With no selection, the decision uses the characters left and right of the caret. lb_Left
        ' and lb_Right mark a caret at the start or the end, where that neighbour does not exist.
        If li_SelectionLength = 0 Then

            Dim lc_Char3 As Char = Nothing  ' カーソル位置の後の文字
            Dim lc_Cursor As Char = Nothing  ' カーソル位置の前の文字

            Dim lb_Char3 As Boolean
            Dim lb_Right As Boolean = False
            Dim lb_Left As Boolean = False
            Dim lb_Char1 As Boolean

            If li_SelectionStart > 0 Then
                lc_Cursor = DOPL.硴(ls_Text, li_SelectionStart)
                lb_Char1 = (lc_Cursor <> " "c AndAlso 癜(lc_Cursor, 妻.KeyInOkClass))
            Else
                lb_Char1 = False
                lb_Left = True
            End If

            If li_SelectionStart < ls_Text.Length Then
                lc_Char3 = DOPL.硴(ls_Text, li_SelectionStart + 1)
                lb_Char3 = (lc_Char3 <> " "c AndAlso 癜(lc_Char3, 妻.KeyInOkClass))
            Else
                lb_Char3 = False
                lb_Right = True
            End If

            ' 叺 items with 喩 1 use a table on the neighbours. For example, text "1,234" with the
            ' caret after the comma and 癲 unset hits the first branch, so it beeps and falls
            ' through to the fallback.
            If lb_Select2 Then

                If Not 癲 AndAlso lc_Cursor = ","c Then
                    lb_Select = False
                    Beep()
                ElseIf lb_Right Then
                    lb_Select = (lc_Cursor = " "c OrElse lc_Cursor = "\"c OrElse lc_Cursor = "."c OrElse DOPL.繖(lc_Cursor) OrElse lc_Cursor = "-"c)
                ElseIf lc_Char3 = ","c Then
                    lb_Select = DOPL.繖(lc_Cursor)
                ElseIf lc_Char3 = "."c Then
                    lb_Select = (lc_Cursor = " "c OrElse lc_Cursor = "\"c OrElse DOPL.繖(lc_Cursor) OrElse lc_Cursor = "-"c)
                ElseIf DOPL.繖(lc_Char3) Then
                    lb_Select = (DOPL.繖(lc_Cursor) OrElse lb_Left OrElse lc_Cursor = "\"c OrElse lc_Cursor = " "c OrElse lc_Cursor = "."c OrElse lc_Cursor = "-"c)
                    If 癲 Then lb_Select = lb_Select OrElse lc_Cursor = ","c
                ElseIf lc_Char3 = "\"c Then
                    lb_Select = 癜("-"c, 妻.KeyInOkClass)
                ElseIf lc_Char3 = "-"c Then
                    lb_Select = lc_Cursor = " "c
                ElseIf lc_Cursor = " "c OrElse lb_Left Then
                    lb_Select = False
                Else
                    lb_Select = False
                    Beep()
                End If

            Else
                ' Other items count as selectable when either neighbour is a non-space character
                ' accepted by 癜.
                lb_Select = (lb_Char1 OrElse lb_Char3)
            End If

        Else

            ' 選択されている文字の中に入力可能な文字があるかを調べる
            Dim li_Index As Integer = 0
            ' Scans the selection until one character qualifies: any accepted non-space, or for 叺
            ' items also ".", "," or "\".
            Do While li_Index < li_SelectionLength AndAlso Not lb_Select
                Dim lc_C As Char = DOPL.硴(ls_Text, li_SelectionStart + li_Index + 1)
                If 癜(lc_C, 妻.KeyInOkClass) Then
                    If Not (妻.叺() AndAlso lc_C = " "c) Then
                        lb_Select = True
                    End If
                ElseIf 妻.叺() Then
                    If lc_C = "."c OrElse lc_C = ","c OrElse lc_C = "\"c Then
                        lb_Select = True
                    End If
                End If
                li_Index += 1
            Loop

        End If

        ' Fallback: 喩 1 items get the last 麼 characters of the cut text, and others get 麼
        ' characters from the start.
        If Not lb_Select Then
            If 妻.喩 = 1 Then
                嵬(塞, FormSuper.LeftWid(DOPL.諂(塞), 妻.MaxLength).Length - Me.麼, Me.麼)
            Else
                嵬(塞, 0, Me.麼)
            End If
        End If
    End Sub

#Region "WorkClientコントロールWidget拡張処理 -------------"

    Public Sub AppendContextMenuExtension(ByVal pm_ForAllForms As Boolean)

        ' Calling this after 浩 is set is rejected with an exception.
        If Me.浩 Then
            Throw New WorkFrameException("｢このメソッド呼出しの前にメソッド SetContextMenuExtension を呼び出すことは禁止されています (AppendContextMenuExtension)｣")
        End If

        ' True sets the flag on baseFB, which is shared by all forms; False sets only this form's
        ' 皈.
        If pm_ForAllForms Then baseFB.皃 = True Else Me.皈 = True

        ' 購 guards the menu so that repeat calls add the four entries only once.
        If Not Me.購 Then
            Me.購 = True

            'コンテキストメニューに区切り線と項目を追加
            DOPL.站(Me.蚋, Me.蛞)
            DOPL.站(Me.蚋, Me.蛬)
            DOPL.站(Me.蚋, Me.権)
            DOPL.站(Me.蚋, Me.牽)
        End If
    End Sub

#End Region ' "WorkClientコントロールWidget拡張処理 -------------"

End Class
