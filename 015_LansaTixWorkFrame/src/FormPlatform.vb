' Base class for forms that keeps the command buttons, their picture and tool-strip variants,
' context menus, colors and input-state flags, and leaves form-specific behavior to the
' MustOverride members a subclass implements. Setup code calls ConnectToButtonEH,
' ConnectToTsButtonEH, ConnectToMenuEH and ConnectToTsMenuEH once per control. Each one wires the
' control's events to the common CmButton_* or ContextMenuClick handlers. Most of them also file
' the control, by upper-cased name, in a named field and in a lookup table. The getCm* accessors
' read those tables later, so they return Nothing until the matching Connect call has run.
Option Strict On
Option Explicit On
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Resources.ResourceManager
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports BasicTypes = LansaTix.Basics

''' <summary>
''' Form管理機能
''' </summary>
Partial Public MustInherit Class FormPlatform
    Inherits DriverLocalOrOp

    'メニュー用タイマ
    Public myTimer As System.Windows.Forms.Timer

    '実処理のためのダミー送り項目 67670
    Friend CursorRest As System.Windows.Forms.TextBox
    ''' <summary>
    ''' ReadOnly, so these three are assigned only in the constructor, from its buttonsControl,
    ''' scroll and eScroll arguments, and cannot be swapped afterwards.
    ''' </summary>
    Friend ReadOnly 烱 As System.Windows.Forms.Control
    ''' <summary>
    ''' Container handed in by the constructor; ReadOnly keeps the same container for the form's
    ''' whole lifetime.
    ''' </summary>
    Private ReadOnly components As System.ComponentModel.IContainer
    Friend ReadOnly 炯 As System.Windows.Forms.VScrollBar
    Friend ReadOnly 炒 As System.Windows.Forms.VScrollBar

    '*** 追加メニュー ***
    Private ColumnExtSub As ContextMenu
    '追加
    Private ItemInvokeHelp As MenuItem
    Private ItemIndicate As MenuItem
    Private ItemRelatedInf As MenuItem
    Private ItemMaserInv As MenuItem
    '編集
    Private ItemCopy As MenuItem
    Private ItemCut As MenuItem
    Private ItemPaste As MenuItem
    Private ItemItem As MenuItem
    Private ItemRestoreItem As MenuItem
    '折り返し
    Private ItemExpand As MenuItem
    '取消し
    Private ItemCancel As MenuItem
    Private ItemSimpleCopy As MenuItem
    Private ItemSimpleCut As MenuItem
    Private ItemSimplePaste As MenuItem
    Private ItemSimpleSep As MenuItem

    '追加
    Private ItemInvokeHelpT As ToolStripMenuItem
    Private ItemIndicateT As ToolStripMenuItem
    Private ItemRelatedInfT As ToolStripMenuItem
    Private ItemMaserInvT As ToolStripMenuItem
    '編集
    Private ItemCopyT As ToolStripMenuItem
    Private ItemCutT As ToolStripMenuItem
    Private ItemPasteT As ToolStripMenuItem
    Private ItemItemT As ToolStripMenuItem
    Private ItemRestoreItemT As ToolStripMenuItem

    ' 20180604(S)

    Private ReadOnly LbButton22 As System.Windows.Forms.Control

    ''' <summary>
    ''' Each of these fifteen fields is set by ConnectToButtonEH when a Button's upper-cased name
    ''' matches, e.g. a control named cm_help lands in ButtonHelp; a command with no matching
    ''' control leaves its field Nothing, so callers must check before use.
    ''' </summary>
    Public ButtonSList As Button = Nothing          '選択一覧表示ボタンオブジェクト
    Public ButtonHelp As Button = Nothing           'ヘルプ呼び出しボタンオブジェクト
    Public ButtonMaster As Button = Nothing         'マスター画面呼び出しボタンオブジェクト
    Public ButtonRelInf As Button = Nothing         '関連情報表示ボタンオブジェクト
    Public ButtonAppendC As Button = Nothing        '追加ボタンオブジェクト
    Public ButtonSelectCm As Button = Nothing       '選択ボタンオブジェクト
    Public ButtonIndicate As Button = Nothing       '参照ボタンオブジェクト
    Public ButtonUpdateC As Button = Nothing        '変更ボタンオブジェクト
    Public ButtonDeleteCm As Button = Nothing       '消去ボタンオブジェクト
    Public ButtonFirst As Button = Nothing          '先頭ボタンオブジェクト
    Public ButtonNextCm As Button = Nothing         '次画面ボタンオブジェクト
    Public ButtonPrev As Button = Nothing           '前画面ボタンオブジェクト
    Public ButtonLast As Button = Nothing           '最終ボタンオブジェクト
    Public ButtonExecute As Button = Nothing        '実行ボタンオブジェクト
    Public ButtonSearchCm As Button = Nothing       '検索ボタンオブジェクト

    ''' <summary>
    ''' PictureBox versions of the same fifteen commands, filled by the PictureBox branch of
    ''' ConnectToButtonEH under the same name rules.
    ''' </summary>
    Public ButtonSListPicture As PictureBox = Nothing
    Public ButtonHelpPicture As PictureBox = Nothing
    Public ButtonMasterPicture As PictureBox = Nothing
    Public ButtonRelInfPicture As PictureBox = Nothing
    Public ButtonAppendCPicture As PictureBox = Nothing
    Public ButtonSelectCmPicture As PictureBox = Nothing
    Public ButtonIndicatePicture As PictureBox = Nothing
    Public ButtonUpdateCPicture As PictureBox = Nothing
    Public ButtonDeleteCmPicture As PictureBox = Nothing
    Public ButtonFirstPicture As PictureBox = Nothing
    Public ButtonNextCmPicture As PictureBox = Nothing
    Public ButtonPrevPicture As PictureBox = Nothing
    Public ButtonLastPicture As PictureBox = Nothing
    Public ButtonExecutePicture As PictureBox = Nothing
    Public ButtonSearchCmPicture As PictureBox = Nothing


    ''' <summary>
    ''' Tool-strip versions of the fifteen commands, filled by ConnectToTsButtonEH from
    ''' ToolStripButton.Name.
    ''' </summary>
    Public ButtonSListToolStrip As ToolStripButton = Nothing         '選択一覧表示ボタンオブジェクト
    Public ButtonHelpToolStrip As ToolStripButton = Nothing          'ヘルプ呼び出しボタンオブジェクト
    Public ButtonMasterToolStrip As ToolStripButton = Nothing        'マスター画面呼び出しボタンオブジェクト
    Public ButtonRelInfToolStrip As ToolStripButton = Nothing        '関連情報表示ボタンオブジェクト
    Public ButtonAppendCToolStrip As ToolStripButton = Nothing       '追加ボタンオブジェクト
    Public ButtonSelectCmToolStrip As ToolStripButton = Nothing      '選択ボタンオブジェクト
    Public ButtonIndicateToolStrip As ToolStripButton = Nothing      '参照ボタンオブジェクト
    Public ButtonUpdateCToolStrip As ToolStripButton = Nothing       '変更ボタンオブジェクト
    Public ButtonDeleteCmToolStrip As ToolStripButton = Nothing      '消去ボタンオブジェクト
    Public ButtonFirstToolStrip As ToolStripButton = Nothing         '先頭ボタンオブジェクト
    Public ButtonNextCmToolStrip As ToolStripButton = Nothing        '次画面ボタンオブジェクト
    Public ButtonPrevToolStrip As ToolStripButton = Nothing          '前画面ボタンオブジェクト
    Public ButtonLastToolStrip As ToolStripButton = Nothing          '最終ボタンオブジェクト
    Public ButtonExecuteToolStrip As ToolStripButton = Nothing       '実行ボタンオブジェクト
    Public ButtonSearchCmToolStrip As ToolStripButton = Nothing      '検索ボタンオブジェクト

    ''' <summary>
    ''' Name-to-control tables behind getCmToolStripButton, getCmCsButton and getCmCsButtonPicture;
    ''' each stays Nothing until the first matching Connect call creates it, and every key added is
    ''' upper-cased.
    ''' </summary>
    Private _cmToolStripButtonArray As DOPL.HashWrapper = Nothing
    Private _cmCsButtonArray As DOPL.HashWrapper = Nothing
    Private _cmCsButtonPictureArray As DOPL.HashWrapper = Nothing

    ''' <summary>
    ''' MenuItem entries keyed by upper-cased abbreviation, filled by ConnectToMenuEH.
    ''' </summary>
    Private sMenuExtArray As DOPL.HashWrapper = Nothing
    Public Operable As Boolean = False              '操作可否

    ' 20180604(E)

    Friend 炙 As Boolean = False
    Private orHeight As Integer
    Private orWidth As Integer
    Private orminBpp As Integer
    Private ormaxBpp As Integer

    Public FormHeight As Integer
    Public FormWidth As Integer

    '反映結果(colorPalatte.BPP)
    Friend ListSources(8) As System.Drawing.Color

    ''' <summary>
    ''' A bound of 9 gives ten elements, indexes 0 through 9, for both ForeColors and BackColors.
    ''' </summary>
    Public ForeColors(9) As System.Drawing.Color   '反映結果(colorPalatte.SystemColorIndex)
    Public BackColors(9) As System.Drawing.Color

    Private deployControlHash As DOPL.HashWrapper = Nothing
    Private lastFocusProperty As Integer = 0
    Private easyTenkey As Boolean = False
    Private easyImeMode As ImeMode
    '一行の文字列数
    Private lineWidth As Integer = -1
    '一行の文字数高さ()
    Private lineHeight As Integer = 2

    Friend now_BrightCaption As Boolean = False


    Friend m_BackColorNormalLabel As Color
    Friend m_BackColorBrightLabel As Color
    Friend m_BackColorNormalButton As Color
    Friend m_BackColorBrightButton As Color
    Friend now_BrightForeColor As Boolean = False
    Friend m_ForeColorNormalLabel As Color
    Friend m_ForeColorBrightLabel As Color
    Friend m_ForeColorNormalButton As Color
    Friend m_ForeColorBrightButton As Color

    Private pre_background_LB As Control = Nothing
    Private pre_background_CS As Control = Nothing

    '場外表示
    Public BrightOn As Boolean = False
    Public ItemAbbreviation As String = String.Empty


    Public LbLabel As System.Windows.Forms.Control = Nothing
    Public CsButton As System.Windows.Forms.Control = Nothing

    '外国他対応用<必須>----------------20110127
    Friend settingCRnP As Boolean = False
    Private autoScroll As Boolean = True
    Private AutoEndEvent As Boolean = False
    Private sListEndProcess As Boolean = False
    Private stackUpOnList As Double = 0.0
    Friend catBack As Boolean
    Friend helpCat As Integer = 1
    ''前画面復帰中フラグ
    Private fstBack As Boolean = False
    ''前画面復帰中フラグ
    Private SelectedControlGot As Boolean = False
    ''Fキー復帰中フラグ
    Friend FTransing As Boolean = False
    ''マウス処理中フラグ
    Friend MouseClicking As Boolean = False
    ''押し続けてFEND2に応じるためのボタン押下状態保持用フラグ
    Private holdingBtnE2 As Boolean = False

    '左隣項目数
    Friend channelCount As Integer = 0
    '左隣項目数
    Friend channelSize As Integer = 99999999
    '最終フォーカス退避用

    Private lastFocused As System.Windows.Forms.TextBoxBase

    ''ファンクションボタン数
    Private fncCount As Integer = -1

    ''ファンクション復帰モード パラメータ
    Public ScrlEndScroll As Boolean = True
    Public EScrlEndScroll As Boolean = True
    Private lastScrl As Integer = 0
    Private lastEScrl As Integer = 0
    Private ProcessingMouseInDisp As Boolean = False

    '一覧呼び出し処理用変数<必須>--------------------20110127
    Friend 閻 As Integer = -1

    Public sListCom As Object = Nothing

    Public SListCanceled As Boolean = False
    Protected SListPx As Integer = -1
    Friend sListNow As Boolean = False
    Friend sListRow As Integer
    Public SelValid As Boolean
    ''''''''''''''''''''''''''''''''

    Protected ArrowLimit As Boolean
    Protected AL As Boolean
    Friend cameFromL As Boolean = False
    Protected MainFormObj As String = String.Empty

    ''<会>選択活性色
    Friend selectActive As Color

    Protected KeyDownMode As Integer


    Protected TimerStartUp As Boolean

    '<会>前回作業が行われた候補のエントリIDリスト内index
    Friend ptIdx As Integer

    '<会>前回作業が含まれているか否か
    Friend ptWorked As Boolean = False

    Public SuppressGotLostFocus As Integer = 0

    Private jmpFromFrK As Boolean = False
    Private jmpFromBkK As Boolean

    ''//フォーカスセット時の変換モード復帰有無//----------------20090512
    Private dontResetFMCa As Boolean = False

    Friend 巉 As Short
    Friend 嶼 As Short
    Friend fncClickFrom As Boolean

    Protected Friend NeglectLostFocusCheck22 As Boolean = False

    Protected NeglectLostFocusCheck As Boolean = False

    Private subWindowCall As Boolean = False

    Friend DefRegisterID As Integer

    Protected MaskFurigana As Boolean = False
    Protected UnderFurigana As Boolean = False
    Protected UnderFurigana22 As Boolean = False

    '行無し表示、詳細にて表を番号または日付の降順に表示
    '20101130(S)//----------。
    '符号付き可か
    Friend 嶽 As Boolean = False
    Friend posNegative As Boolean = False
    Friend DecimalOnCtlFrame As Boolean = False
    '20101130(E)//----------。
    Friend frameObj As Object
    Private lastInputText As String

    ''//無効値入力時 132604 //----------------20091119
    Public DspTopDe As Integer = 0
    Public DspTopEDe As Integer = 0

    Protected MaxBlockNo As Integer


    Private hIMCtmp As Integer = -1

    Protected hIMC As Integer
    Private ImeContextAssigned As Boolean 'hIMC came from ImmGetContext; Dispose releases it

    Private hIMCset As IntPtr

    Protected EditText As Boolean

    Friend enterMode As Integer = -1

    Protected ButtonClick As Boolean = False

    Friend FNKeyActive As Boolean = False
    Friend NowTransing As Boolean = False

    '------------------------------------------------------------<PrintForm 11/06/17>
    Public MainArgs As String()

    Public ExceptionOfPrintForm As Exception
    ''' <summary>
    ''' WithEvents lets members of the class attach to this document's print events with a Handles
    ''' clause.
    ''' </summary>
    Friend WithEvents printDoc As System.Drawing.Printing.PrintDocument

    Private clipboardData As IDataObject

    Private legacyItemArray As Boolean = False

    ''' <summary>
    ''' Menu captions; the letter after &amp; becomes the access key, e.g. H for the item-help entry
    ''' and L for the candidate list.
    ''' </summary>
    Private PtMenuStr As String = "項目ヘルプ(&H)"
    Private SltMenuStr As String = "候補の一覧(&L)"
    Private RltInfMenuStr As String = "関連情報表示(&R)"
    Private SqlStrMaster As String = "マスタ保守(&M)"

    Private ColmCopy As String = "項目内容コピー(&C)"
    Private ColmCut As String = "項目内容切り取り(&T)"
    Private ColmPast As String = "項目に貼り付け(&P)"
    Private ColmItem As String = "項目内容初期化(&I)"
    Private ColmRestoreItem As String = "項目内容復元(&U)"
    ''' <summary>
    ''' A caption of a single hyphen makes a WinForms MenuItem draw as a separator line instead of a
    ''' clickable entry.
    ''' </summary>
    Private ColmExpand As String = "-"
    Private ColmCancel As String = "取消し(Esc)"

    Private CopyMenuStr As String = "コピー(&O)"
    Private CutMenuStr As String = "切り取り(&X)"
    Private PastMenuStr As String = "貼り付け(&V)"

    '付加メニューstruct(0)が出来ない場合のflag
    Private NullCMenu As Boolean = False

    Friend OnlyTextBoxOk As Boolean = False
    Friend ColumnMenuOk As Boolean = False
    Friend ColumnMenuCOk As Boolean = False
    Friend SimpleTextMnuOk As Boolean = False

    '------------------------------------------------------------<dispose支援>
    Public Disposed As Boolean = False

    Private ReserveList As DOPL.ListWrapper = Nothing

    Private isBright As DOPL.ListWrapper

    Private ReserveList22 As DOPL.ListWrapper

    Private ReserveBs As DOPL.ListWrapper

    Private reserveDepth As Integer

    ''' <summary>
    ''' Every concrete form must implement these; this class supplies no default behavior for any of
    ''' them.
    ''' </summary>
    Friend MustOverride Sub 豢(ByVal index As Integer, ByVal value As Object, ByVal refresh As Boolean)
    Protected MustOverride Function mv(ByVal index As Integer) As Integer
    Friend MustOverride Sub 豬(ByVal e As System.Windows.Forms.FormClosingEventArgs)
    Friend MustOverride Sub 豸()
    Friend MustOverride Function 豺() As String
    Friend MustOverride Function 貂(ByVal item As ItemBase, ByVal ctrl As System.Windows.Forms.Control) As Integer
    Friend MustOverride Function 貉(ByVal e As System.Windows.Forms.KeyEventArgs, ByVal index As Integer, ByVal ctrl As System.Windows.Forms.Control, ByVal flag As Boolean) As Boolean
    Friend MustOverride Function 貅(ByVal keyChar As Char, ByVal index As Integer, ByVal item As ItemBase, ByVal ctrl As System.Windows.Forms.Control, ByVal flag As Boolean) As Boolean
    Friend MustOverride Function 貊(ByVal keyCode As System.Windows.Forms.Keys, ByVal index As Integer) As Boolean
    Friend MustOverride Sub 貍(ByVal flag As Boolean)
    Friend MustOverride Sub 貎(ByVal flag As Boolean)

    ''' <summary>
    ''' Shared, so one value is seen by every FormPlatform instance rather than one per form.
    ''' </summary>
    Private Shared connected As Boolean = False

    ''' <summary>
    ''' Runs after the base constructor has received baseForm and ownerForm; it only stores the
    ''' container and controls and wires no events itself.
    ''' </summary>
    Protected Sub New(ByVal baseForm As FormBase, ByVal ownerForm As System.Windows.Forms.Form, ByVal container As System.ComponentModel.IContainer, ByVal buttonsControl As System.Windows.Forms.Control, ByVal buttonControl As System.Windows.Forms.Control, ByVal scroll As System.Windows.Forms.VScrollBar, ByVal eScroll As System.Windows.Forms.VScrollBar)
        MyBase.New(baseForm, ownerForm)
        ' The form's setup (n3, ControlLoad, ControlSetup, ConnectTo*EH) runs from here on.
        屁 = True
        ' ReadOnly fields can be assigned only inside a constructor, which is why all four control
        ' references are set here and nowhere else.
        components = container
        LbButton22 = buttonControl
        烱 = buttonsControl
        炯 = scroll
        炒 = eScroll
    End Sub

    ''' <summary>
    ''' Returns Nothing when there is no LbButton22, otherwise the result of DOPL.諍 on it.
    ''' </summary>
    Private Function 軒() As String
        If LbButton22 Is Nothing Then
            Return Nothing
        Else
            Return DOPL.諍(LbButton22)
        End If
    End Function

    ''' <summary>
    ''' Does nothing without LbButton22, so callers need not check for the control first.
    ''' </summary>
    Private Sub 遣(ByVal text As String)
        If LbButton22 IsNot Nothing Then
            鑼(LbButton22, text)
        End If
    End Sub

    ''' <summary>
    ''' Color.Empty stands for the missing control, so callers can compare against it instead of
    ''' testing LbButton22 themselves.
    ''' </summary>
    Private Function 鍵() As System.Drawing.Color
        If LbButton22 Is Nothing Then
            Return System.Drawing.Color.Empty
        Else
            Return 候(LbButton22)
        End If
    End Function

    ''' <summary>
    ''' When LbButton22 is absent the value is dropped, not kept for later.
    ''' </summary>
    Private Sub 険(ByVal value As System.Drawing.Color)
        If LbButton22 IsNot Nothing Then
            DOPL.纈(LbButton22, value)
        End If
    End Sub

    ''' <summary>
    ''' Hands the base class the CursorRest text box; CursorRest has no initializer, so this returns
    ''' Nothing until something assigns it.
    ''' </summary>
    Friend Overrides Function FocusSinkTextBox() As System.Windows.Forms.TextBox
        Return CursorRest
    End Function

    ''' <summary>
    ''' Both the stored key and the argument are upper-cased, so the match ignores case: "cm_first"
    ''' finds a button registered as CM_First. Returns Nothing when no tool-strip button was ever
    ''' connected or the name is unknown; once the table exists, a Nothing name throws from ToUpper.
    ''' </summary>
    Public Function getCmToolStripButton(ByVal ps_ButtonName As String) As ToolStripButton
        If _cmToolStripButtonArray Is Nothing Then
            Return Nothing
        End If
        Dim obj As Object = _cmToolStripButtonArray.GetValue(ps_ButtonName.ToUpper())
        If obj Is Nothing Then
            Return Nothing
        End If
        ' ConnectToTsButtonEH is the only method here that adds to this table, and it adds only
        ' ToolStripButton values, so the cast holds.
        Return CType(obj, ToolStripButton)
    End Function

    ''' <summary>
    ''' Same lookup for Buttons, fed by ConnectToButtonEH; RadioButtons connected there are never
    ''' stored, so they cannot be found here.
    ''' </summary>
    Public Function getCmCsButton(ByVal ps_ButtonName As String) As Button
        If _cmCsButtonArray Is Nothing Then
            Return Nothing
        End If
        Dim obj As Object = _cmCsButtonArray.GetValue(ps_ButtonName.ToUpper())
        If obj Is Nothing Then
            Return Nothing
        End If
        Return CType(obj, Button)
    End Function

    ''' <summary>
    ''' Same lookup for PictureBox command images, fed by the PictureBox branch of
    ''' ConnectToButtonEH.
    ''' </summary>
    Public Function getCmCsButtonPicture(ByVal ps_ButtonName As String) As PictureBox
        If _cmCsButtonPictureArray Is Nothing Then
            Return Nothing
        End If
        Dim obj As Object = _cmCsButtonPictureArray.GetValue(ps_ButtonName.ToUpper())
        If obj Is Nothing Then
            Return Nothing
        End If
        Return CType(obj, PictureBox)
    End Function

    ''' <summary>
    ''' Hidden from IntelliSense and meant for form setup. It branches on the runtime type: Buttons
    ''' get Click, Enter, MouseDown and MouseUp, PictureBoxes skip Enter, and RadioButtons skip
    ''' MouseUp. Any other control type is ignored. Every branch routes to the same CmButton_*
    ''' handlers, so one set of handlers serves every kind of command control.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub ConnectToButtonEH(ByVal pm_control As System.Windows.Forms.Control)
        尹("ConnectToButtonEH")
        疚("ConnectToButtonEH")
        If TypeOf pm_control Is Button Then
            Dim btn As Button = CType(pm_control, Button)
            ' AddHandler does not check for an existing subscription, so connecting the same
            ' control twice makes each click reach CmButton_Click twice.
            AddHandler btn.Click, AddressOf CmButton_Click
            AddHandler btn.Enter, AddressOf CmButton_Enter
            AddHandler btn.MouseDown, AddressOf CmButton_MouseDown
            AddHandler btn.MouseUp, AddressOf CmButton_MouseUp
            ' The name comes from DOPL.GetControlName and is upper-cased, so CM_Help, cm_help and
            ' CM_HELP all select ButtonHelp.
            Dim btnName As String = DOPL.GetControlName(btn).ToUpper()
            If btnName.Equals("CM_SLIST") Then
                ButtonSList = btn
            ElseIf btnName.Equals("CM_HELP") Then
                ButtonHelp = btn
            ElseIf btnName.Equals("CM_MASTER") Then
                ButtonMaster = btn
            ElseIf btnName.Equals("CM_RELINF") Then
                ButtonRelInf = btn
            ElseIf btnName.Equals("CM_APPENDC") Then
                ButtonAppendC = btn
            ElseIf btnName.Equals("CM_SELECTCM") Then
                ButtonSelectCm = btn
            ElseIf btnName.Equals("CM_INDICATE") Then
                ButtonIndicate = btn
            ElseIf btnName.Equals("CM_UPDATEC") Then
                ButtonUpdateC = btn
            ElseIf btnName.Equals("CM_DELETECM") Then
                ButtonDeleteCm = btn
            ElseIf btnName.Equals("CM_FIRST") Then
                ButtonFirst = btn
            ElseIf btnName.Equals("CM_NEXTCM") Then
                ButtonNextCm = btn
            ElseIf btnName.Equals("CM_PREV") Then
                ButtonPrev = btn
            ElseIf btnName.Equals("CM_LAST") Then
                ButtonLast = btn
            ElseIf btnName.Equals("CM_EXECUTE") Then
                ButtonExecute = btn
            ElseIf btnName.Equals("CM_SEARCHCM") Then
                ButtonSearchCm = btn
            End If
            ' The table is created on first use, and every Button is added, even one whose name
            ' matched none of the fifteen fields.
            If _cmCsButtonArray Is Nothing Then
                _cmCsButtonArray = New DOPL.HashWrapper()
            End If
            ' Two Buttons with the same upper-cased name rely on how HashWrapper.Add treats a
            ' repeated key.
            _cmCsButtonArray.Add(btnName, btn)
        ElseIf TypeOf pm_control Is PictureBox Then
            Dim pic As PictureBox = CType(pm_control, PictureBox)
            AddHandler pic.Click, AddressOf CmButton_Click
            AddHandler pic.MouseDown, AddressOf CmButton_MouseDown
            AddHandler pic.MouseUp, AddressOf CmButton_MouseUp
            ' PictureBoxes use the same CM_ names as Buttons, but they go into a separate table,
            ' so a picture and a button can share a name.
            Dim picName As String = DOPL.GetControlName(pic).ToUpper()
            If picName.Equals("CM_SLIST") Then
                ButtonSListPicture = pic
            ElseIf picName.Equals("CM_HELP") Then
                ButtonHelpPicture = pic
            ElseIf picName.Equals("CM_MASTER") Then
                ButtonMasterPicture = pic
            ElseIf picName.Equals("CM_RELINF") Then
                ButtonRelInfPicture = pic
            ElseIf picName.Equals("CM_APPENDC") Then
                ButtonAppendCPicture = pic
            ElseIf picName.Equals("CM_SELECTCM") Then
                ButtonSelectCmPicture = pic
            ElseIf picName.Equals("CM_INDICATE") Then
                ButtonIndicatePicture = pic
            ElseIf picName.Equals("CM_UPDATEC") Then
                ButtonUpdateCPicture = pic
            ElseIf picName.Equals("CM_DELETECM") Then
                ButtonDeleteCmPicture = pic
            ElseIf picName.Equals("CM_FIRST") Then
                ButtonFirstPicture = pic
            ElseIf picName.Equals("CM_NEXTCM") Then
                ButtonNextCmPicture = pic
            ElseIf picName.Equals("CM_PREV") Then
                ButtonPrevPicture = pic
            ElseIf picName.Equals("CM_LAST") Then
                ButtonLastPicture = pic
            ElseIf picName.Equals("CM_EXECUTE") Then
                ButtonExecutePicture = pic
            ElseIf picName.Equals("CM_SEARCHCM") Then
                ButtonSearchCmPicture = pic
            End If
            If _cmCsButtonPictureArray Is Nothing Then
                _cmCsButtonPictureArray = New DOPL.HashWrapper()
            End If
            _cmCsButtonPictureArray.Add(picName, pic)
        ElseIf TypeOf pm_control Is RadioButton Then
            ' RadioButtons are wired for Click, Enter and MouseDown only, and they are kept in no
            ' field or table.
            Dim radio As RadioButton = CType(pm_control, RadioButton)
            AddHandler radio.Click, AddressOf CmButton_Click
            AddHandler radio.Enter, AddressOf CmButton_Enter
            AddHandler radio.MouseDown, AddressOf CmButton_MouseDown
        End If
    End Sub

    ''' <summary>
    ''' Tool-strip counterpart of ConnectToButtonEH; it matches on ToolStripButton.Name instead of
    ''' DOPL.GetControlName.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub ConnectToTsButtonEH(ByVal pm_control As ToolStripButton)
        尹("ConnectToTsButtonEH")
        疚("ConnectToTsButtonEH")
        ' A parameter declared as ToolStripButton passes this test whenever it is not Nothing, so
        ' the check in effect only skips a Nothing argument.
        If TypeOf pm_control Is ToolStripButton Then
            Dim tsb As ToolStripButton = pm_control
            ' Only Click is attached; tool-strip buttons get no Enter or mouse handlers.
            AddHandler tsb.Click, AddressOf CmButton_Click
            Dim tsbName As String = tsb.Name.ToUpper()
            If tsbName.Equals("CM_SLIST") Then
                ButtonSListToolStrip = tsb
            ElseIf tsbName.Equals("CM_HELP") Then
                ButtonHelpToolStrip = tsb
            ElseIf tsbName.Equals("CM_MASTER") Then
                ButtonMasterToolStrip = tsb
            ElseIf tsbName.Equals("CM_RELINF") Then
                ButtonRelInfToolStrip = tsb
            ElseIf tsbName.Equals("CM_APPENDC") Then
                ButtonAppendCToolStrip = tsb
            ElseIf tsbName.Equals("CM_SELECTCM") Then
                ButtonSelectCmToolStrip = tsb
            ElseIf tsbName.Equals("CM_INDICATE") Then
                ButtonIndicateToolStrip = tsb
            ElseIf tsbName.Equals("CM_UPDATEC") Then
                ButtonUpdateCToolStrip = tsb
            ElseIf tsbName.Equals("CM_DELETECM") Then
                ButtonDeleteCmToolStrip = tsb
            ElseIf tsbName.Equals("CM_FIRST") Then
                ButtonFirstToolStrip = tsb
            ElseIf tsbName.Equals("CM_NEXTCM") Then
                ButtonNextCmToolStrip = tsb
            ElseIf tsbName.Equals("CM_PREV") Then
                ButtonPrevToolStrip = tsb
            ElseIf tsbName.Equals("CM_LAST") Then
                ButtonLastToolStrip = tsb
            ElseIf tsbName.Equals("CM_EXECUTE") Then
                ButtonExecuteToolStrip = tsb
            ElseIf tsbName.Equals("CM_SEARCHCM") Then
                ButtonSearchCmToolStrip = tsb
            End If
            If _cmToolStripButtonArray Is Nothing Then
                _cmToolStripButtonArray = New DOPL.HashWrapper()
            End If
            ' As with Buttons, names that matched no field are still added to the table and can be
            ' found through getCmToolStripButton.
            _cmToolStripButtonArray.Add(tsbName, tsb)
        End If
    End Sub

    ''' <summary>
    ''' Attaches only Click to ContextMenuClick and files the item in no table, unlike
    ''' ConnectToMenuEH.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub ConnectToTsMenuEH(ByVal pm_Menu As ToolStripMenuItem, ByVal ps_MenuAbbr As String)
        尹("ConnectToTsMenuEH")
        疚("ConnectToTsMenuEH")
        AddHandler pm_Menu.Click, AddressOf ContextMenuClick
    End Sub

    ''' <summary>
    ''' MenuItem version: Popup, raised when the item's submenu is about to open, and Click both go
    ''' to ContextMenuClick, so that handler receives either event. The item is then stored under
    ''' its upper-cased abbreviation, e.g. "help" becomes the key HELP.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub ConnectToMenuEH(ByVal pm_Menu As MenuItem, ByVal ps_MenuAbbr As String)
        尹("ConnectToMenuEH")
        疚("ConnectToMenuEH")
        AddHandler pm_Menu.Popup, AddressOf ContextMenuClick
        AddHandler pm_Menu.Click, AddressOf ContextMenuClick
        If sMenuExtArray Is Nothing Then
            sMenuExtArray = New DOPL.HashWrapper()
        End If
        ' ps_MenuAbbr must not be Nothing, or ToUpper throws after the handlers are already
        ' attached but before the item is stored.
        sMenuExtArray.Add(ps_MenuAbbr.ToUpper(), pm_Menu)
    End Sub
End Class
