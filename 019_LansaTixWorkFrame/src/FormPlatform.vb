' Abstract WPF form base that declares user32 and kernel32 entry points for window data, message
' hooks and menu enabling, and holds the form's per-instance state. ConnectToButtonEH attaches
' shared handlers to buttons and radio buttons. It also records buttons under their upper-cased
' names, both in named public fields and in the 潘 table that getCmCsButton reads, so buttons must
' be connected before lookups can succeed. ConnectToMenuEH wires menu clicks, files each item
' under its upper-cased abbreviation and turns any InputGestureText into a key gesture paired with
' the item. Shared fields are common to every form instance, including the FormMapper table that
' ties windows to their form objects.
Imports System.Runtime.InteropServices

Partial Public MustInherit Class FormPlatform
    Inherits DriverLocalOrOp
#Region " Win32 DLL API "
    ''' <summary>
    ''' GetWindowLong has a 32-bit and a 64-bit form because user32 exports GetWindowLongPtr only on
    ''' 64-bit Windows; which one works depends on the bitness of the process.
    ''' </summary>
    Private Declare Auto Function GetWindowLongPtr32 Lib "user32" Alias _
        "GetWindowLong" (ByVal hWnd As HandleRef, ByVal nIndex As Integer) _
        As IntPtr
    Private Declare Auto Function GetWindowLongPtr64 Lib "user32" Alias _
        "GetWindowLongPtr" (ByVal hWnd As HandleRef, ByVal nIndex As Integer) _
        As IntPtr
    ''' <summary>
    ''' The 32-bit setter takes and returns a plain Integer, so on a 64-bit process a pointer-sized
    ''' value would be truncated; SetWindowLongPtr64 carries the full IntPtr.
    ''' </summary>
    Private Declare Auto Function SetWindowLong32 Lib "user32" Alias _
        "SetWindowLong" (ByVal hWnd As IntPtr, ByVal nIndex As Integer, _
        ByVal dwNewLong As Integer) As Integer
    Private Declare Auto Function SetWindowLongPtr64 Lib "user32" Alias _
        "SetWindowLongPtr" (ByVal hWnd As IntPtr, ByVal nIndex As Integer, _
        ByVal dwNewLong As IntPtr) As IntPtr

    ''' <summary>
    ''' SetWindowsHookEx returns the hook handle as an Integer, and zero signals failure, after
    ''' which GetLastError gives the reason; the same handle is what CallNextHookEx and
    ''' UnhookWindowsHookEx expect.
    ''' </summary>
    Private Declare Auto Function SetWindowsHookEx Lib "user32" (ByVal idHook As Integer, ByVal lpfn As Win32CallBack, _
                                            ByVal hInstance As IntPtr, ByVal threadID As Integer) As Integer
    ''' <summary>
    ''' CallNextHookEx hands the message on to the next hook in the chain.
    ''' </summary>
    Private Declare Auto Function CallNextHookEx Lib "user32" (ByVal hHook As Integer, ByVal code As Integer, _
                                            ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Integer
    Private Declare Auto Function UnhookWindowsHookEx Lib "user32" (ByVal hHook As Integer) As Boolean
    Private Declare Auto Function GetLastError Lib "kernel32" () As Integer
    ''' <summary>
    ''' Passing IntPtr.Zero to GetModuleHandle yields the handle of the executable that started the
    ''' current process.
    ''' </summary>
    Private Declare Auto Function GetModuleHandle Lib "kernel32" (ByVal lpModuleName As IntPtr) As IntPtr

    ''' <summary>
    ''' EnableMenuItem returns the item's previous state. The window's menu bar is only repainted
    ''' after a DrawMenuBar call, so a change is not visible until then.
    ''' </summary>
    Private Declare Auto Function EnableMenuItem Lib "user32" (ByVal hMenu As Integer, _
                                    ByVal uIDEnableItem As Integer, ByVal uEnable As Integer) As IntPtr
    Private Declare Auto Function DrawMenuBar Lib "user32" (ByVal hwnd As IntPtr) As IntPtr

#End Region
#Region "  P  (Private) - Private Class Data  "
    ''' <summary>
    ''' Shared fields are one copy per process, so every FormPlatform instance reads and writes the
    ''' same values.
    ''' </summary>
    Private Shared Soots As Boolean = False
    Private Shared AllControlNameIndex As New Generic.Dictionary(Of Object, Integer)
    Private Shared MyGuideForms As New Generic.List(Of System.Windows.Window)
    ''' <summary>
    ''' Maps each WPF window to the FormPlatform instance that owns it, which lets code holding only
    ''' a Window reach its form object.
    ''' </summary>
    Private Shared FormMapper As New Generic.Dictionary(Of System.Windows.Window, FormPlatform)
    Private Shared AboveForm As Integer = 0
    ''' <summary>
    ''' The delegate is bound to 差 once, when the class is initialised, and every instance shares
    ''' it.
    ''' </summary>
    Private Shared EmulateF10KeyHandler As EmulateF10KeyDelegate = AddressOf 差

#End Region
#Region "  PUB - Public Class Variables  "
    Public myTimer As System.Windows.Threading.DispatcherTimer
    Friend 潦 As System.Windows.Controls.TextBox
    ''' <summary>
    ''' ReadOnly means 濂 can only be assigned in a constructor; after construction the reference is
    ''' fixed.
    ''' </summary>
    Friend ReadOnly 濂 As System.Windows.Controls.Control
#End Region
#Region "  DIM - Class-internal Module Variables  "
    Private ReadOnly 蚪 As System.ComponentModel.IContainer
    ''' <summary>
    ''' システムは垂直スクロールバーをTextMessageに接続します。
    ''' </summary>
    Friend ReadOnly 澑 As System.Windows.Controls.Primitives.ScrollBar
    ''' <summary>
    ''' システムは水平スクロールバーをTextMessageに接続します。
    ''' </summary>
    Friend ReadOnly 澎 As System.Windows.Controls.Primitives.ScrollBar
    Private 蚋 As System.Windows.Controls.ContextMenu
#Region " コンテキストメニュー作成用 "
    Private 蚌 As System.Windows.Controls.MenuItem
    Private 蚶 As System.Windows.Controls.MenuItem
    Private 蚯 As System.Windows.Controls.MenuItem
    Private 蛄 As System.Windows.Controls.MenuItem
    Private 蛆 As System.Windows.Controls.MenuItem
    Private 蚰 As System.Windows.Controls.MenuItem
    Private 蛉 As System.Windows.Controls.MenuItem
    Private 蠣 As System.Windows.Controls.MenuItem
    Private 蚫 As System.Windows.Controls.MenuItem
    Private 蛔 As System.Windows.Controls.Separator
    Private 蛞 As System.Windows.Controls.Separator
    Private 蛩 As System.Windows.Controls.MenuItem
    Private 蛬 As System.Windows.Controls.MenuItem
    Private 権 As System.Windows.Controls.MenuItem
    Private 牽 As System.Windows.Controls.MenuItem
#End Region
    Private ReadOnly 賢 As System.Windows.Controls.Control
    Public ButtonSList As System.Windows.Controls.Button
    Public ButtonHelp As System.Windows.Controls.Button
    Public ButtonMaster As System.Windows.Controls.Button
    Public ButtonRelInf As System.Windows.Controls.Button
    Public ButtonAppendC As System.Windows.Controls.Button
    Public ButtonSelectCm As System.Windows.Controls.Button
    Public ButtonIndicate As System.Windows.Controls.Button
    Public ButtonUpdateC As System.Windows.Controls.Button
    Public ButtonDeleteCm As System.Windows.Controls.Button
    Public ButtonFirst As System.Windows.Controls.Button
    Public ButtonNextCm As System.Windows.Controls.Button
    Public ButtonPrev As System.Windows.Controls.Button
    Public ButtonLast As System.Windows.Controls.Button
    Public ButtonExecute As System.Windows.Controls.Button
    Public ButtonSearchCm As System.Windows.Controls.Button
    Friend 潘 As DOPL.HashWrapper

    'ボタンとカスタムボタンとを取得するために追加
    Private 験 As DOPL.HashWrapper

    Private 鹸 As DOPL.HashWrapper
    ''' <summary>
    ''' Each MenuShortcutPair built in ConnectToMenuEH goes into this list, which is used there
    ''' without a null check, so it must already hold a list before any menu with gesture text is
    ''' connected.
    ''' </summary>
    Private 元 As DOPL.ListWrapper
    Public Operable As Boolean
    Friend 潼 As Boolean
    Private 原 As Double
    Private 厳 As Double
    Private 幻 As Double
    Private 弦 As Double
    Public FormHeight As Double
    Public FormWidth As Double
    Friend 澂() As System.Windows.Media.Brush
    Public ForeColors() As System.Windows.Media.Brush
    Private 減 As DOPL.HashWrapper
    Private 現 As Integer
    Private 言 As Boolean
    Private 諺 As Integer
    Private 乎 As Integer
    Friend 濳 As Boolean
    Friend 潛 As System.Windows.Media.Brush
    Friend 潯 As System.Windows.Media.Brush
    Friend 澀 As System.Windows.Media.Brush
    Friend 澁 As System.Windows.Media.Brush
    Friend 潸 As Boolean
    Friend 潺 As System.Windows.Media.Brush
    Friend 澆 As System.Windows.Media.Brush
    Friend 滷 As System.Windows.Media.Brush
    Friend 漓 As System.Windows.Media.Brush
    Friend 漾 As System.Windows.Media.Brush
    Private 固 As System.Windows.Controls.Control
    Private 姑 As System.Windows.Controls.Control
    Public BrightOn As Boolean
    Public ItemAbbreviation As String
    Public LbLabel As System.Windows.Controls.Control
    Public CsButton As System.Windows.Controls.Control
    Friend 廂 As Boolean
    Private 跨 As Boolean
    Private 鈷 As Boolean
    Private 雇 As Boolean
    Private 顧 As Double
    Friend 广 As Boolean
    Friend 麼 As Integer
    Private 吾 As Boolean
    Private 後 As Boolean
    Friend 并 As Boolean
    Friend 幵 As Boolean
    Private 瑚 As Boolean
    Friend 幇 As Integer
    Friend 幤 As Integer
    Private 語 As System.Windows.Controls.TextBox
    Private 誤 As Integer
    Public ScrlEndScroll As Boolean
    Public EScrlEndScroll As Boolean
    Private 幸 As Integer
    Private 広 As Integer
    Private 恒 As Boolean
    ''' <summary>
    ''' フォームが選択された際のグリッドの行の位置を決定します。
    ''' </summary>
    Friend 崢 As Integer
    Public sListCom As Object
    Public SListCanceled As Boolean
    Protected SListPx As Integer
    Friend 崔 As Boolean
    Friend 崑 As Integer
    Public SelValid As Boolean
    Protected ArrowLimit, AL As Boolean
    Friend 崛 As Boolean
    Protected MainFormObj As String
    Friend 崟 As System.Windows.Media.Brush
    Protected KeyDownMode As Integer
    Protected TimerStartUp As Boolean
    Friend 嵜 As Integer
    Friend 崗 As Boolean
    Public SuppressGotLostFocus As Integer
    Private 慌 As Boolean
    Private 抗 As Boolean
    Private 攻 As Boolean
    Friend 崕 As Short
    Friend 崋 As Short
    Friend 峪 As Boolean
    Protected Friend NeglectLostFocusCheck22 As Boolean
    Protected NeglectLostFocusCheck As Boolean
    Private 晃 As Boolean
    Friend 嶌 As Integer
    Protected MaskFurigana, UnderFurigana, UnderFurigana22 As Boolean
    Friend 峭 As Boolean
    Friend 峺 As Boolean
    Friend 峽 As Boolean
    Friend 峩 As Object
    Private 更 As String
    Public DspTopDe As Integer
    Public DspTopEDe As Integer
    Protected MaxBlockNo As Integer
    Private 杭 As Integer
    Protected hIMC As Integer
    Private 校 As IntPtr
    Protected EditText As Boolean
    Friend 峙 As Integer
    Protected ButtonClick As Boolean
    Friend 峇 As Boolean
    Friend 岾 As Boolean
    Public MainArgs() As String
    Public ExceptionOfPrintForm As System.Exception
    Private 浩 As Boolean
    Private 港 As String
    Private 溝 As String
    Private 甲 As String
    Private 皇 As String
    Private 硬 As String
    Private 稿 As String
    Private 糠 As String
    Private 紅 As String
    Private 紘 As String
    Private 荒 As String
    Private 行 As String
    Private 衡 As String
    Private 講 As String
    Private 貢 As String
    Private 購 As Boolean
    Friend 岻 As Boolean
    Friend 岫 As Boolean
    Friend 妛 As Boolean
    Friend 岔 As Boolean
    Public Disposed As Boolean
#Region " Cs - Constants "
    Private 砿 As DOPL.ListWrapper
    Private 鋼 As DOPL.ListWrapper
    Private 閤 As DOPL.ListWrapper
    Private 降 As DOPL.ListWrapper
#End Region
#Region "  DIM - Class-internal Module Variables  "
    Private 項 As Integer
    ''' <summary>
    ''' Colour animations, their common duration and the storyboard that runs them are kept together
    ''' for the body header label.
    ''' </summary>
    Protected Friend bodyHeaderLabelAnimations() As System.Windows.Media.Animation.ColorAnimation
    Protected Friend bodyHeaderLabelAnimationDuration As System.Windows.Duration
    Protected Friend bodyHeaderLabelStoryboard As System.Windows.Media.Animation.Storyboard
    Private 麹 As Boolean
    Private 克 As Integer
    Private 刻 As String
    Private 告 As Integer
    Private 国 As Boolean
    Private ReadOnly 獄 As String()
#End Region
#Region " Constants & Variable Types "
    Private 漉 As System.Windows.Window
    Private 忽 As Boolean
    Private 骨 As Boolean
    Private 狛 As Boolean
    Private 込 As Double
    Private 此 As Double
    Private 頃 As Double
    Private 今 As Double
    Private 困 As Double
    Private 坤 As Boolean
    Private 墾 As System.Windows.Threading.DispatcherTimer
    Private 婚 As Date
    Private 恨 As Boolean
    Private 根 As Boolean
    Private Const 痕 As Integer = 256
    Private Const 紺 As Integer = 257
    Private Const 艮 As Integer = 260
    Private Const 魂 As Integer = 261
    Private 些 As Integer
    ''' <summary>
    ''' A delegate handed to native code such as SetWindowsHookEx has to stay referenced from
    ''' managed code while it is registered, or the garbage collector may reclaim it.
    ''' </summary>
    Private 叉 As Win32CallBack
    Private 査 As Boolean
    Private 沙 As System.Windows.Media.Brush
    Private 瑳 As System.Windows.Media.Brush
    Private 砂 As System.Windows.Media.Brush
    Private Const 詐 As Integer = &HF000
    Private Const 鎖 As Integer = 0
    Private Const 裟 As Integer = 1
    Private Const 坐 As Integer = &H116
    Private Const 座 As Integer = &H214
    Private Const 債 As Integer = 1
    Private Const 催 As Integer = 2
    Private Const 再 As Integer = 3
    Private Const 最 As Integer = 6
    Private 哉 As Boolean
#End Region
#End Region
#Region " Abstract Members "
    ''' <summary>
    ''' Derived forms must implement these members, which turns the class into a template that fills
    ''' in form-specific behaviour.
    ''' </summary>
    Friend MustOverride Sub 豢(ByVal index As Integer, ByVal value As Object, ByVal flag As Boolean)
    Protected MustOverride Function mv(ByVal value As Integer) As Integer
    Friend MustOverride Sub 豬(ByVal e As System.ComponentModel.CancelEventArgs)
    Friend MustOverride Sub 豸()
    Friend MustOverride Function 豺() As String
    Friend MustOverride Function 貂(ByVal item As ItemBase, ByVal ctl As System.Windows.Controls.Control) As Integer
    Friend MustOverride Function 貉(ByVal e As System.Windows.Input.KeyEventArgs, ByVal index As Integer, ByVal ctl As System.Windows.Controls.Control, ByVal flag As Boolean) As Boolean
    Friend MustOverride Function 貅(ByVal keyChar As Char, ByVal index As Integer, ByVal item As ItemBase, ByVal ctl As System.Windows.Controls.Control, ByVal flag As Boolean) As Boolean
    Friend MustOverride Function 貊(ByVal key As System.Windows.Input.Key, ByVal index As Integer) As Boolean
    Friend MustOverride Sub 貍(ByVal flag As Boolean)
    Friend MustOverride Sub 貎(ByVal flag As Boolean)
    Protected MustOverride Function ProcessEnterKeyDown(ByVal index As Integer, ByVal item As ItemBase, ByVal flag As Boolean) As Boolean
#End Region
#Region "Template Friend Access Methods  "
    ''' <summary>
    ''' Returns Nothing instead of failing when no 賢 control exists; otherwise the value comes from
    ''' DOPL.諂 applied to that control.
    ''' </summary>
    Private Function 軒() As String
        If 賢 Is Nothing Then Return Nothing
        Return DOPL.諂(賢)
    End Function
    ''' <summary>
    ''' With no 賢 control the assignment is silently dropped, so callers get no signal that nothing
    ''' was stored.
    ''' </summary>
    Private Sub 遣(ByVal value As String)
        If 賢 Is Nothing Then
        Else
            鎭(賢, value)
        End If
    End Sub
    ''' <summary>
    ''' CType to SolidColorBrush throws InvalidCastException if 佼 returns any other kind of brush,
    ''' such as a gradient.
    ''' </summary>
    Private Function 鍵() As System.Windows.Media.SolidColorBrush
        If 賢 Is Nothing Then Return Nothing
        Return CType(佼(賢), System.Windows.Media.SolidColorBrush)
    End Function
    ''' <summary>
    ''' Like the text setter, this does nothing when 賢 is absent.
    ''' </summary>
    Private Sub 険(ByVal value As System.Windows.Media.Brush)
        If 賢 Is Nothing Then
        Else
            DOPL.竍(賢, value)
        End If
    End Sub
#End Region
#Region "  Methods with Return Values   "
    ''' <summary>
    ''' Hands back the stored 潦 reference itself, so changes made through the result affect the
    ''' form's own text box.
    ''' </summary>
    Friend Overrides Function 證() As System.Windows.Controls.TextBox
        Return 潦
    End Function
    ''' <summary>
    '''システムはボタンを直接取得します
    ''' </summary>
    ''' <param name="ps_ButtonName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getCmCsButton(ByVal ps_ButtonName As String) As System.Windows.Controls.Button
        'ダイアログ向けメニュー制御
        If 潘 Is Nothing Then Return Nothing
        ' Returns Nothing when no button was ever connected, because 潘 is only created on the
        ' first ConnectToButtonEH call.
        Dim mynt_tmpButtonObj As Object
        ' Buttons were filed under upper-cased names, so upper-casing here makes the lookup
        ' case-insensitive: "cm_help" becomes "CM_HELP" and finds the button stored for CM_HELP. A
        ' Nothing name throws at ToUpper.
        mynt_tmpButtonObj = 潘.窘(ps_ButtonName.ToUpper)
        If mynt_tmpButtonObj Is Nothing Then Return Nothing
        ' Only Buttons are ever added to 潘 by ConnectToButtonEH, so the cast matches entries filed
        ' there.
        Return CType(mynt_tmpButtonObj, System.Windows.Controls.Button)
    End Function
    ''' <summary>
    '''システムはボタンイメージを直接取得します
    ''' </summary>
    ''' <param name="ps_ButtonName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getCmCsButtonPicture(ByVal ps_ButtonName As String) As System.Windows.Controls.Image
        ' Uses the same upper-cased key convention as getCmCsButton, but reads the 験 table, and
        ' returns Nothing while that table is unset or has no entry for the name.
        If 験 Is Nothing Then Return Nothing
        Dim mynt_tmpButtonObj As Object
        mynt_tmpButtonObj = 験.窘(ps_ButtonName.ToUpper)
        If mynt_tmpButtonObj Is Nothing Then Return Nothing
        Return CType(mynt_tmpButtonObj, System.Windows.Controls.Image)
    End Function
#End Region
#Region " Event Handler Connection "
    ''' <summary>
    ''' EditorBrowsable Never only hides the method from IntelliSense; it is still public and
    ''' callable.
    ''' </summary>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Sub ConnectToButtonEH(ByVal pm_control As System.Windows.Controls.Control)
        孳("ConnectToButtonEH")
        瓲("ConnectToButtonEH")
        ' Buttons get four handlers, including PreviewMouseUp. Radio buttons get only three and
        ' are not recorded by name anywhere. AddHandler does not remove duplicates, so connecting
        ' the same control twice makes each handler run twice per event.
        If TypeOf pm_control Is System.Windows.Controls.Button Then
            Dim button As System.Windows.Controls.Button = CType(pm_control, System.Windows.Controls.Button)
            AddHandler button.Click, AddressOf 庫
            AddHandler button.GotKeyboardFocus, AddressOf 弧
            AddHandler button.PreviewMouseDown, AddressOf 戸
            AddHandler button.PreviewMouseUp, AddressOf 故
            ' Upper-casing the control name lets the comparisons below and the table key ignore
            ' case; a button named "cm_Help" becomes "CM_HELP" and is assigned to ButtonHelp.
            Dim buttonName As String = DOPL.竓(button).ToUpper
            ' A name that matches none of these branches sets no public field, but the button is
            ' still added to 潘 and can be found through getCmCsButton.
            If buttonName.Equals("CM_SLIST") Then
                ButtonSList = button
            ElseIf buttonName.Equals("CM_HELP") Then
                ButtonHelp = button
            ElseIf buttonName.Equals("CM_MASTER") Then
                ButtonMaster = button
            ElseIf buttonName.Equals("CM_RELINF") Then
                ButtonRelInf = button
            ElseIf buttonName.Equals("CM_APPENDC") Then
                ButtonAppendC = button
            ElseIf buttonName.Equals("CM_SELECTCM") Then
                ButtonSelectCm = button
            ElseIf buttonName.Equals("CM_INDICATE") Then
                ButtonIndicate = button
            ElseIf buttonName.Equals("CM_UPDATEC") Then
                ButtonUpdateC = button
            ElseIf buttonName.Equals("CM_DELETECM") Then
                ButtonDeleteCm = button
            ElseIf buttonName.Equals("CM_FIRST") Then
                ButtonFirst = button
            ElseIf buttonName.Equals("CM_NEXTCM") Then
                ButtonNextCm = button
            ElseIf buttonName.Equals("CM_PREV") Then
                ButtonPrev = button
            ElseIf buttonName.Equals("CM_LAST") Then
                ButtonLast = button
            ElseIf buttonName.Equals("CM_EXECUTE") Then
                ButtonExecute = button
            ElseIf buttonName.Equals("CM_SEARCHCM") Then
                ButtonSearchCm = button
            End If
            ' The table is created lazily on the first connected button, which is why
            ' getCmCsButton must test it for Nothing.
            If 潘 Is Nothing Then
                潘 = New DOPL.HashWrapper
            End If
            潘.Add(buttonName, button)
        ElseIf TypeOf pm_control Is System.Windows.Controls.RadioButton Then
            ' Radio buttons share the Click, keyboard-focus and mouse-down handlers with buttons,
            ' so those handlers must accept either control type.
            Dim radio As System.Windows.Controls.RadioButton = CType(pm_control, System.Windows.Controls.RadioButton)
            AddHandler radio.Click, AddressOf 庫
            AddHandler radio.GotKeyboardFocus, AddressOf 弧
            AddHandler radio.PreviewMouseDown, AddressOf 戸
        End If
    End Sub

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Sub ConnectToMenuEH(ByVal pm_Menu As System.Windows.Controls.MenuItem, ByVal ps_MenuAbbr As String)
        孳("ConnectToMenuEH")
        瓲("ConnectToMenuEH")
        ' Every connected menu item raises 湖 on click, whatever its abbreviation.
        AddHandler pm_Menu.Click, AddressOf 湖
        ' Created on first use, like the button table, and keyed by the upper-cased abbreviation
        ' so later lookups can ignore case.
        If 鹸 Is Nothing Then
            鹸 = New DOPL.HashWrapper
        End If
        鹸.Add(ps_MenuAbbr.ToUpper, pm_Menu)
        ' Only items with non-empty gesture text get a keyboard shortcut; an item with none is
        ' still clickable.
        If pm_Menu.InputGestureText IsNot Nothing AndAlso pm_Menu.InputGestureText.Length > 0 Then
            Try
                ' When the parser returns Nothing, the item simply gets no shortcut. A
                ' MenuShortcutParseException is caught, so a bad gesture string never stops the
                ' menu from being connected.
                Dim gesture As System.Windows.Input.KeyGesture = MenuShortcutParser.刧(pm_Menu.InputGestureText)
                If gesture Is Nothing Then
                Else
                    元.Add(New MenuShortcutPair(gesture, pm_Menu))
                End If
            Catch ex As MenuShortcutParser.MenuShortcutParseException
                ' The warning that the shortcut will not work is shown only when DebugConfig is
                ' set; otherwise the parse failure passes silently.
                If DebugConfig Then
                    谺(myForm, "メニュー " & pm_Menu.Name & " の InputGestureKey プロパティ (" & pm_Menu.InputGestureText & ") が正しく設定されていません。このため､ メニューのショートカットキーは動作しません。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
                End If
            End Try
        End If
    End Sub
#End Region
End Class
