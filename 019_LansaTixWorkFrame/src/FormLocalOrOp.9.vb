' Shows message boxes and looks up processes for forms, and defines a form class that runs
' user-written hook methods around screen operations. Every MessageBoxShow and ShowMessageBox
' overload reduces its arguments to one MsgBoxStyle integer and ends in the same display call. The
' MessageBoxShow overloads that take a WPF owner first wrap that owner in Win32Window. In
' FormOnePiece, each hook runner calls a hook only when a flag character in za or zb is "L", and
' turns a hook exception into a fallback WorkBool or Nothing. 譟 and Local raise the 疆 and 峭 flags
' while a Central or Local hook runs, and 貽 checks those flags to refuse reentry.
Option Strict Off
Option Explicit On

Partial Public MustInherit Class FormLocalOrOp
	Inherits FormPlatform

#Region " Messagebox　メソッド (Winows forms) "

	''' <summary>
	''' MsgBox の .NET メソッドです。
	''' </summary>
	Public Function MsgBox(ByVal pm_owner As System.Windows.Forms.IWin32Window, ByVal ps_Message As String, ByVal pm_MsgStyle As MsgBoxStyle, ByVal ps_MsgTitle As String) As MsgBoxResult
		瓲("MsgBox")
		' All the WinForms message-box overloads funnel into this call. Option Strict Off lets the
		' MsgBoxResult convert implicitly to DialogResult, and the two enumerations share numeric
		' values (OK=1, Cancel=2, Yes=6, No=7).
		Return 谺(pm_owner, ps_Message, pm_MsgStyle, ps_MsgTitle, Nothing)
	End Function

	''' <summary>
	''' Messageboxのデフォルトタイトルをサポートした MessageBox.Show の .NET メソッドです。
	'''
	''' --- 使用例) ---------------------
	''' Dim status As DialogResult = MessageBoxShow(owner, "No File(s) found.", MyTitle, MessageBoxButtons.OK)
	''' 
	''' If status = Windows.Forms.DialogResult.OK Then
	'''    ＯＫの場合の処理．．．
	''' End If
	''' -----------------------------------
	'''</summary>
	Public Function MessageBoxShow(ByVal pm_owner As System.Windows.Forms.IWin32Window, ByVal ps_Message As String) As System.Windows.Forms.DialogResult
		瓲("MessageBoxShow")
		'デフォルトタイトル
		Return MsgBox(pm_owner, ps_Message, MsgBoxStyle.OkOnly, MyTitle)
	End Function

	''' <summary>
	''' Same as the two-argument overload, except that the caller supplies the title instead of
	''' MyTitle.
	''' </summary>
	Public Function MessageBoxShow(ByVal pm_owner As System.Windows.Forms.IWin32Window, ByVal ps_Message As String, ByVal ps_MsgTitle As String) As System.Windows.Forms.DialogResult
		瓲("MessageBoxShow")
		Return MsgBox(pm_owner, ps_Message, MsgBoxStyle.OkOnly, ps_MsgTitle)
	End Function

	Public Function MessageBoxShow(ByVal pm_owner As System.Windows.Forms.IWin32Window, ByVal ps_Message As String, ByVal ps_MsgTitle As String, ByVal pm_Buttons As System.Windows.Forms.MessageBoxButtons) As System.Windows.Forms.DialogResult
		瓲("MessageBoxShow")
		' The cast works because MessageBoxButtons and MsgBoxStyle use the same numbers for button
		' sets, for example OKCancel=1 and YesNo=4.
		Return MsgBox(pm_owner, ps_Message, CType(pm_Buttons, MsgBoxStyle), ps_MsgTitle)
	End Function

	Public Function MessageBoxShow(ByVal pm_owner As System.Windows.Forms.IWin32Window, ByVal ps_Message As String, ByVal ps_MsgTitle As String, ByVal pm_Buttons As System.Windows.Forms.MessageBoxButtons, ByVal pm_Icon As System.Windows.Forms.MessageBoxIcon) As System.Windows.Forms.DialogResult
		瓲("MessageBoxShow")
		' Buttons and icon occupy separate bit ranges, so adding them is the same as OR-ing them.
		' For example, YesNo (4) plus Question (32) gives 36, which is MsgBoxStyle.YesNo Or
		' Question.
		Return MsgBox(pm_owner, ps_Message, CType(pm_Buttons + pm_Icon, MsgBoxStyle), ps_MsgTitle)
	End Function

	Public Function MessageBoxShow(ByVal pm_owner As System.Windows.Forms.IWin32Window, ByVal ps_Message As String, ByVal ps_MsgTitle As String, ByVal pm_Buttons As System.Windows.Forms.MessageBoxButtons, ByVal pm_Icon As System.Windows.Forms.MessageBoxIcon, ByVal pm_DefaultButton As System.Windows.Forms.MessageBoxDefaultButton) As System.Windows.Forms.DialogResult
		瓲("MessageBoxShow")
		' The default-button values are 0, 256 and 512. YesNo + Question + Button2 gives 4 + 32 +
		' 256 = 292, so No is preselected.
		Return MsgBox(pm_owner, ps_Message, CType(pm_Buttons + pm_Icon + pm_DefaultButton, MsgBoxStyle), ps_MsgTitle)
	End Function

	Public Function MessageBoxShow(ByVal pm_owner As System.Windows.Forms.IWin32Window, ByVal ps_Message As String, ByVal ps_MsgTitle As String, ByVal pm_Buttons As System.Windows.Forms.MessageBoxButtons, ByVal pm_Icon As System.Windows.Forms.MessageBoxIcon, ByVal pm_DefaultButton As System.Windows.Forms.MessageBoxDefaultButton, ByVal pm_Option As System.Windows.Forms.MessageBoxOptions) As System.Windows.Forms.DialogResult
		瓲("MessageBoxShow")
		' The option flags sit in high bits, for example RightAlign at 0x80000, so they do not
		' collide with the lower fields when added.
		Return MsgBox(pm_owner, ps_Message, CType(pm_Buttons + pm_Icon + pm_DefaultButton + pm_Option, MsgBoxStyle), ps_MsgTitle)
	End Function

#End Region

	''' <summary>
	''' プロセス名から実行中のプロセス群を取得します。
	''' プロセスは複数存在する場合があるので、Process[] を返します。
	''' 
	''' Dim olob_Process() As Process
	'''
	''' olob_Process = GetProcesses("DispWS")
	''' If olob_Process.Length > 0 Then MsgBox("DispWS が実行中です。")
	''' </summary>
	''' <param name="ps_ExeName">プロセス名</param>
	''' <returns>実行中のプロセス群</returns>
	Public Function GetProcesses(ByVal ps_ExeName As String) As Process()
		' Callers can receive Nothing here instead of an array. The error dialog below is only
		' shown; Nothing is still returned, so callers must test for it before using Length.
		Dim olob_Process() As Process = DOPL.瞶(ps_ExeName)
		If olob_Process Is Nothing Then
			Dim ls_ErrMsg As String
			ls_ErrMsg = "Process クラスに関する例外が発生しました"
			' The message is assembled in paragraphs separated by DOPL.肄. It explains that an
			' operating-system problem with performance-data collection blocks the .NET Process
			' class, and tells the user to apply a patch and a registry change.
			ls_ErrMsg += DOPL.肄 & DOPL.肄 & "もしも､ 動作環境が Windows 2000 にサービスパック (SP3 またはこれ以降) を適用したものならば､ "
			ls_ErrMsg += DOPL.肄 & "Windows 2000 の ｢パフォーマンスデータの収集｣ に関する障害が原因していると思われます。"
			ls_ErrMsg += DOPL.肄 & DOPL.肄 & "なお､ マイクロソフト社は ｢パフォーマンスデータの収集｣ に関する障害だと説明していますが､ "
			ls_ErrMsg += DOPL.肄 & "これは .NET の Process クラスの利用が阻害される影響の大きな障害です。"
			ls_ErrMsg += DOPL.肄 & DOPL.肄 & "下記を参照の上､ この障害に対する ●パッチを適用し､ かつ ●レジストリの修正をしてください。"
			ls_ErrMsg += DOPL.肄 & DOPL.肄 & "http://support.microsoft.com/default.aspx?scid=kb;ja;JP436445"
			ShowException("動作環境の不具合", ls_ErrMsg)
		End If
		' On success this is the array obtained for the name, and it may hold several processes.
		Return olob_Process
	End Function

#Region " Messagebox　～　メソッド (Winows presentation framework) "

	Public Function MessageBoxShow(ByVal pm_owner As System.Windows.Window, ByVal ps_Message As String, ByVal ps_MsgTitle As String, ByVal pm_Buttons As System.Windows.Forms.MessageBoxButtons) As System.Windows.Forms.DialogResult
		瓲("MessageBoxShow")
		' The WPF window is wrapped in Win32Window so that the WinForms overload can accept it as
		' an IWin32Window owner. The remaining arguments pass through unchanged.
		Return MessageBoxShow(CType(New Win32Window(pm_owner), System.Windows.Forms.IWin32Window), ps_Message, ps_MsgTitle, pm_Buttons)
	End Function

	Public Function MessageBoxShow(ByVal pm_owner As System.Windows.Window, ByVal ps_Message As String, ByVal ps_MsgTitle As String, ByVal pm_Buttons As System.Windows.Forms.MessageBoxButtons, ByVal pm_Icon As System.Windows.Forms.MessageBoxIcon) As System.Windows.Forms.DialogResult
		瓲("MessageBoxShow")
		Return MessageBoxShow(CType(New Win32Window(pm_owner), System.Windows.Forms.IWin32Window), ps_Message, ps_MsgTitle, pm_Buttons, pm_Icon)
	End Function

	Public Function MessageBoxShow(ByVal pm_owner As System.Windows.Window, ByVal ps_Message As String, ByVal ps_MsgTitle As String, ByVal pm_Buttons As System.Windows.Forms.MessageBoxButtons, ByVal pm_Icon As System.Windows.Forms.MessageBoxIcon, ByVal pm_DefaultButton As System.Windows.Forms.MessageBoxDefaultButton) As System.Windows.Forms.DialogResult
		瓲("MessageBoxShow")
		Return MessageBoxShow(CType(New Win32Window(pm_owner), System.Windows.Forms.IWin32Window), ps_Message, ps_MsgTitle, pm_Buttons, pm_Icon, pm_DefaultButton)
	End Function

	Public Function MessageBoxShow(ByVal pm_owner As System.Windows.Window, ByVal ps_Message As String, ByVal ps_MsgTitle As String, ByVal pm_Buttons As System.Windows.Forms.MessageBoxButtons, ByVal pm_Icon As System.Windows.Forms.MessageBoxIcon, ByVal pm_DefaultButton As System.Windows.Forms.MessageBoxDefaultButton, ByVal pm_Option As System.Windows.Forms.MessageBoxOptions) As System.Windows.Forms.DialogResult
		瓲("MessageBoxShow")
		Return MessageBoxShow(CType(New Win32Window(pm_owner), System.Windows.Forms.IWin32Window), ps_Message, ps_MsgTitle, pm_Buttons, pm_Icon, pm_DefaultButton, pm_Option)
	End Function

	''' <summary>
	''' The ShowMessageBox overloads fill omitted arguments with MyTitle, OK, no image, no default
	''' result and no options, and all of them reach the seven-argument version.
	''' </summary>
	Public Function ShowMessageBox(ByVal pm_owner As System.Windows.Window, ByVal ps_Message As String) As System.Windows.MessageBoxResult
		瓲("ShowMessageBox")
		'デフォルトタイトル
		Return ShowMessageBox(pm_owner, ps_Message, MyTitle, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.None, System.Windows.MessageBoxResult.None, System.Windows.MessageBoxOptions.None)
	End Function

	Public Function ShowMessageBox(ByVal pm_owner As System.Windows.Window, ByVal ps_Message As String, ByVal ps_MsgTitle As String) As System.Windows.MessageBoxResult
		瓲("ShowMessageBox")
		Return ShowMessageBox(pm_owner, ps_Message, ps_MsgTitle, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.None, System.Windows.MessageBoxResult.None, System.Windows.MessageBoxOptions.None)
	End Function

	Public Function ShowMessageBox(ByVal pm_owner As System.Windows.Window, ByVal ps_Message As String, ByVal ps_MsgTitle As String, ByVal pm_Buttons As System.Windows.MessageBoxButton) As System.Windows.MessageBoxResult
		瓲("ShowMessageBox")
		Return ShowMessageBox(pm_owner, ps_Message, ps_MsgTitle, pm_Buttons, System.Windows.MessageBoxImage.None, System.Windows.MessageBoxResult.None, System.Windows.MessageBoxOptions.None)
	End Function

	Public Function ShowMessageBox(ByVal pm_owner As System.Windows.Window, ByVal ps_Message As String, ByVal ps_MsgTitle As String, ByVal pm_Buttons As System.Windows.MessageBoxButton, ByVal pm_Icon As System.Windows.MessageBoxImage) As System.Windows.MessageBoxResult
		瓲("ShowMessageBox")
		Return ShowMessageBox(pm_owner, ps_Message, ps_MsgTitle, pm_Buttons, pm_Icon, System.Windows.MessageBoxResult.None, System.Windows.MessageBoxOptions.None)
	End Function

	Public Function ShowMessageBox(ByVal pm_owner As System.Windows.Window, ByVal ps_Message As String, ByVal ps_MsgTitle As String, ByVal pm_Buttons As System.Windows.MessageBoxButton, ByVal pm_Icon As System.Windows.MessageBoxImage, ByVal pm_DefaultButton As System.Windows.MessageBoxResult) As System.Windows.MessageBoxResult
		瓲("ShowMessageBox")
		Return ShowMessageBox(pm_owner, ps_Message, ps_MsgTitle, pm_Buttons, pm_Icon, pm_DefaultButton, System.Windows.MessageBoxOptions.None)
	End Function

	Public Function ShowMessageBox(ByVal pm_owner As System.Windows.Window, ByVal ps_Message As String, ByVal ps_MsgTitle As String, ByVal pm_Buttons As System.Windows.MessageBoxButton, ByVal pm_Icon As System.Windows.MessageBoxImage, ByVal pm_DefaultButton As System.Windows.MessageBoxResult, ByVal pm_Option As System.Windows.MessageBoxOptions) As System.Windows.MessageBoxResult
		瓲("ShowMessageBox")
		' Zero selects the first button. That stays true for OK-only boxes and for any default
		' result that does not match a later button.
		Dim li_DefButton As Integer = 0
		Dim li_Style As Integer

		'既定のボタン
		Select Case pm_Buttons
			' WPF names the default by its result, while MsgBoxStyle names it by position. Cancel
			' is the second button of OKCancel, so it maps to 256.
			Case System.Windows.MessageBoxButton.OKCancel
				If pm_DefaultButton = System.Windows.MessageBoxResult.Cancel Then
					li_DefButton = 256
				End If
			Case System.Windows.MessageBoxButton.YesNo
				If pm_DefaultButton = System.Windows.MessageBoxResult.No Then
					li_DefButton = 256
				End If
			' In YesNoCancel, No is the second button (256) and Cancel is the third (512). Yes
			' falls through and stays at 0.
			Case System.Windows.MessageBoxButton.YesNoCancel
				Select Case pm_DefaultButton
					Case System.Windows.MessageBoxResult.No
						li_DefButton = 256
					Case System.Windows.MessageBoxResult.Cancel
						li_DefButton = 512
				End Select
		End Select

		' Worked example: YesNoCancel (3) + Question (32) + Cancel default (512) + no options (0)
		' = 547, which is MsgBoxStyle.YesNoCancel Or Question Or DefaultButton3. This relies on
		' the WPF and WinForms button and image enumerations sharing numeric values.
		li_Style = CInt(pm_Buttons) + CInt(pm_Icon) + li_DefButton + CInt(pm_Option)
		Return 谺(pm_owner, ps_Message, CType(li_Style, MsgBoxStyle), ps_MsgTitle, Nothing)
	End Function

	''' <summary>
	''' Performs the same button, image, default and option arithmetic as the seven-argument
	''' ShowMessageBox, but returns the integer instead of showing a box.
	''' </summary>
	Private Function GetMsgBoxStyleValue(ByVal pm_Buttons As System.Windows.MessageBoxButton, ByVal pm_Icon As System.Windows.MessageBoxImage, ByVal pm_DefaultButton As System.Windows.MessageBoxResult, ByVal pm_Option As System.Windows.MessageBoxOptions) As Integer
		Dim li_DefButton As Integer = 0

		Select Case pm_Buttons
			Case System.Windows.MessageBoxButton.OKCancel
				If pm_DefaultButton = System.Windows.MessageBoxResult.Cancel Then
					li_DefButton = 256
				End If
			Case System.Windows.MessageBoxButton.YesNo
				If pm_DefaultButton = System.Windows.MessageBoxResult.No Then
					li_DefButton = 256
				End If
			Case System.Windows.MessageBoxButton.YesNoCancel
				Select Case pm_DefaultButton
					Case System.Windows.MessageBoxResult.No
						li_DefButton = 256
					Case System.Windows.MessageBoxResult.Cancel
						li_DefButton = 512
				End Select
		End Select

		Return CInt(pm_Buttons) + CInt(pm_Icon) + li_DefButton + CInt(pm_Option)
	End Function

#End Region

End Class

''' <summary>
''' 画一的な操作による画面操作群を有するクラスです。
''' </summary>
Public MustInherit Class FormOnePiece
	Inherits FormLocalOrOp

	'コンストラクタメソッド　＜一枚型操作が有りのパターン＞
	Protected Sub New(ByVal fb As FormBase, ByVal fm As System.Windows.Window, ByVal tcd As System.ComponentModel.IContainer, ByVal fps As System.Windows.Controls.Control, ByVal qps As System.Windows.Controls.Control, ByVal fbs As System.Windows.Controls.Primitives.ScrollBar, ByVal fby As System.Windows.Controls.Primitives.ScrollBar)
		' Every argument is passed unchanged to the FormLocalOrOp constructor.
		MyBase.New(fb, fm, tcd, fps, qps, fbs, fby)

	End Sub

	'利用者が自由に書くフックルーチン群の呼び出し
#Region " 利用者フックルーチンのＨＯＯＫ　メソッド "

	'***************************************************************
	' 画面初期化処理フック群
	'***************************************************************
	'
	Friend Overrides Sub 譛()
		' Position 38 of za gates the first initialization hook. If it is not "L", the hook is
		' skipped and WorkBool is set to True directly.
		If DOPL.碎(za, 38) = "L"c Then
			瓩 = 瓮
			Try
				' The hook call is bracketed by calls carrying the same number, 139. k1 receives
				' that number together with the exception.
				nz(139)
				Me.WorkBool = h5()
			Catch exWF As Exception
				k1(139, exWF)
				' A failing hook here leaves WorkBool True, the same value as when the hook is
				' skipped.
				Me.WorkBool = True
			End Try
			瓧(139)
		Else
			Me.WorkBool = True
		End If

		' This second block has no Else. If position 33 of zb is not "L", WorkBool keeps the value
		' from the first block; otherwise jf's result overwrites it.
		If DOPL.碎(zb, 33) = "L"c Then
			瓩 = 瓮
			Try
				瓱(34)
				Me.WorkBool = jf()
			Catch exWF As Exception
				k1(34, exWF)
				Me.WorkBool = True
			End Try
			瓧(34)
		End If
	End Sub

	Friend Overrides Sub 譚()
		' je runs unconditionally. The hook at position 39 of za may afterwards overwrite
		' WorkBool.
		Try
			瓱(35)
			Me.WorkBool = je()
		Catch exWF As Exception
			k1(35, exWF)
			Me.WorkBool = True
		End Try
		瓠(35)

		If DOPL.碎(za, 39) = "L"c Then
			Try
				nz(140)
				Me.WorkBool = h4()
			Catch exWF As Exception
				k1(140, exWF)
				Me.WorkBool = True
			End Try
			瓠(140)
		End If
	End Sub

	Friend Overrides Sub 譫()
		If DOPL.碎(za, 40) = "L"c Then
			Try
				nz(141)
				Me.WorkBool = h3()
			Catch exWF As Exception
				k1(141, exWF)
				' Unlike the other runners, an exception from h3 yields False here, while skipping
				' the hook still yields True.
				Me.WorkBool = False
			End Try
			瓠(141)
		Else
			Me.WorkBool = True
		End If
	End Sub

	Friend Overrides Function 譟(ByVal Ope As Char, ByVal RmObj As Object, ByVal Qx As Integer) As Object

		' Qx, PxDe and PxEDe are set before any hook runs, so jb can read getRI(Me.Qx). PxDe and
		' PxEDe are products with De; for example, BodyV=3 and De=10 give PxDe=30.
		Me.Qx = Qx
		Me.PxDe = Me.BodyV * Me.De
		Me.PxEDe = Me.EBodyV * Me.De
		Dim RwyObj As Object
		Dim RtnObj As Object

		' A negative Qx selects the screen-level Central hook. Zero or more selects the item-level
		' hook jb.
		If Qx < 0 Then			'画面

			' Only operation "L" is accepted at screen level. Any other character throws at once,
			' outside the Try.
			If Ope = "L"c Then

				瓩 = 瓮
				Try
					nz(142)
					疆 = True
					RwyObj = Me.h2(RmObj)
					疆 = False
					' The hook's result is copied through Clone, so the caller does not get the
					' same object graph the hook returned. Byte arrays are the exception.
					RtnObj = Clone(RwyObj)
				Catch exWF As Exception
					k1(142, exWF)
					' A failing Central hook, including the default h2 that throws, yields Nothing
					' to the caller instead of an exception.
					RtnObj = Nothing
					疆 = False
				End Try
				瓧(142)

			Else
				Throw New WorkFrameException("｢存在しない画面フックメソッド Central の呼び出し (invokeCentral)｣")

			End If

		Else
			瓩 = 瓮
			Try
				瓱(37)
				疆 = True
				RwyObj = Me.jb(RmObj)
				疆 = False
				RtnObj = Me.Clone(RwyObj)
			Catch exWF As Exception
				k1(37, exWF)
				RtnObj = Nothing
				疆 = False
			End Try
			瓧(37)

		End If

		Return RtnObj
	End Function

	Friend Function Local(ByVal RmObj As Object, ByVal Px As Integer) As Object

		Dim RwyObj As Object

		If Px < 0 Then			'画面
			' At screen level, Local requires the flag at position 42 of za. Without it, Local
			' throws instead of returning Nothing.
			If DOPL.碎(za, 42) = "L"c Then

				瓩 = 瓮
				Try
					nz(143)
					峭 = True
					RwyObj = Me.h6(RmObj)
					峭 = False
				Catch exWF As Exception
					k1(143, exWF)
					RwyObj = Nothing
					峭 = False
				End Try
				瓧(143)

			Else
				Throw New WorkFrameException("｢存在しない画面フックメソッド Local の呼び出し (invokeLocal)｣")
			End If

		Else
			瓩 = 瓮
			Try
				瓱(38)
				峭 = True
				RwyObj = Me.jd(RmObj)
				峭 = False
			Catch exWF As Exception
				k1(38, exWF)
				RwyObj = Nothing
				峭 = False
			End Try
			瓧(38)

		End If
		' The result is returned uncopied. 貽 applies Clone afterwards.
		Return RwyObj
	End Function

#End Region

	''' <summary>
	''' The default returns False whatever RmBool is. Overriding classes supply the real behaviour.
	''' </summary>
	Protected Overridable Function t2(ByVal RmBool As Boolean) As Boolean
		Dim RtnBool As Boolean = False
		Return RtnBool
	End Function

	''' <summary>
	''' The default screen Central hook beeps, shows a debug notice when DebugConfig is set, then
	''' throws. 譟 catches that exception and returns Nothing, so a derived class must override this
	''' to handle invokeCentral.
	''' </summary>
	Protected Overridable Function h2(ByVal RmObj As Object) As Object
		Beep()
		If Me.DebugConfig = True Then
			谺(Me.myForm, DOPL.膵() + "画面対応の invokeCentral の呼び出しに対応する Central フックメソッドが見つかりません。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
		End If
		Throw New WorkFrameException("｢Central フックメソッドが見つかりません (invokeCentral)｣")
	End Function

	''' <summary>
	''' The item-level counterpart of h2. It names the item through getRI(Me.Qx), which relies on 譟
	''' having set Qx first.
	''' </summary>
	Protected Friend Overridable Function jb(ByVal RmObj As Object) As Object
		Beep()
		If Me.DebugConfig = True Then
			谺(Me.myForm, DOPL.膵() + "項目 '" + getRI(Me.Qx).RepItemName + "' に関する invokeCentral の呼び出しに対応する Central フックメソッドが見つかりません。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
		End If
		Throw New WorkFrameException("｢Central フックメソッドが見つかりません (invokeCentral)｣")
	End Function

	Public Function invokeLocal(ByVal pm_RmObject As Object) As Object
		瓲("invokeLocal")

		' invokeLocal is refused only when both 佞 and 孃 are True, the condition the exception text
		' describes.
		If Me.佞 = True Then
			If Me.孃 = True Then
				Throw New WorkFrameException("｢転送回数最少化の指定がされているので､ フックメソッド Current, Nexth, Prev, First, Last の中では使用できません (invokeLocal)｣")
			End If
		End If

		' -1 requests the screen-level Local hook. All the other checks happen in 貽.
		Return 貽(pm_RmObject, -1)
	End Function

	Friend Overrides Function 貽(ByVal RmObj As Object, ByVal Px As Integer) As Object
		Dim QxSav As Integer
		Dim RwyObj As Object
		Dim TxtPx As String

		If Px < 0 Then			'画面
			' TxtPx only labels the debug messages below, naming either the main form or the
			' repeating item.
			TxtPx = "画面対応 (" + Me.MainForm + ") の"
		Else					'項目
			TxtPx = "項目対応 (" + Me.getRI(GetQxFromPx(Px)).RepItemName + ") の"
		End If
		'
		'転送中とクローズ処理中に対応するエラーのチェック
		'
		If Me.鐔 = True OrElse Me.鏤 = True Then
			If Me.DebugConfig = True Then
				'417.Ver.0107.14
				谺(Me.myForm, DOPL.膵() + TxtPx + " invokeLocal が呼び出されましたが､ すでに Close フックメソッドの処理が完了しているので受け付けることができません。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
			End If
			Throw New WorkFrameException("｢すでに終了処理を実施中なので使用できません (invokeLocal)｣")
		End If
		'
		'他画面(他App.可)ベースから invokeLocal の呼び出し
		'
		If Me.baseFB.CurrentFormBaseId <> Me.FormBaseId Then
			If Me.DebugConfig = True Then
				'417.Ver.0107.14
				谺(Me.myForm, DOPL.膵() + TxtPx + " invokeLocal が呼び出されましたが､ 他の画面のものなので有効に機能しません。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
			End If
			Throw New WorkFrameException("｢他の画面または他の画面の項目なので使用できません (invokeLocal)｣")
		End If
		'
		'フックメソッド　Central 内からの invokeLocal の呼び出し
		'
		If Me.疆 = True Then
			If Me.DebugConfig = True Then
				'417.Ver.0107.14
				谺(Me.myForm, DOPL.膵() + TxtPx + " invokeLocal が呼び出されましたが､ フックメソッド Central の中なので有効に機能しません。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
			End If
			Throw New WorkFrameException("｢フックメソッド Central の中なので使用できません (invokeLocal)｣")
		End If
		'
		'フックメソッド　Local 内からの invokeLocal の呼び出し
		'
		If Me.峭 = True Then
			If Me.DebugConfig = True Then
				'417.Ver.0107.14
				谺(Me.myForm, DOPL.膵() + TxtPx + " invokeLocal が呼び出されましたが､ フックメソッド Local の中なので有効に機能しません。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
			End If
			Throw New WorkFrameException("｢フックメソッド Local の中なので使用できません (invokeLocal)｣")
		End If
		'
		'Recalc モードでない
		'
		If Me.奸 = False Then
			If Me.RecalcMode = True OrElse Me.DerivedByInitVal = True Then
				Throw New WorkFrameException("｢I/R 処理中 (初期値派生処理中または Recalc モード) なので使用できません (invokeLocal)｣")
			End If
		End If
		'
		'領域の退避と設定
		'
		QxSav = Me.Qx
		Dim PxDeSav As Integer = Me.PxDe
		Dim PxEDeSav As Integer = Me.PxEDe
		' The Finally restores the saved values even when Local throws, for example when the
		' screen-level Local hook at position 42 is not flagged.
		Try
			Me.Qx = GetQxFromPx(Px)
			Me.PxDe = Me.BodyV * Me.De
			Me.PxEDe = Me.EBodyV * Me.De

			RwyObj = Local(RmObj, Px)
		Finally
			'領域の復元
			Me.Qx = QxSav
			Me.PxDe = PxDeSav
			Me.PxEDe = PxEDeSav
		End Try

		' The hook's result is copied before it is returned, just as 譟 does for Central results.
		Return Clone(RwyObj)
	End Function

	''' <summary>
	''' object をシリアライズ／デシリアライズして複製を作成します。
	''' Byte 配列はそのまま返します。
	''' </summary>
	''' <param name="pm_RmObject">複製する object</param>
	''' <returns>複製された object</returns>
	Private Function Clone(ByVal pm_RmObject As Object) As Object
		' Nothing returns Nothing without any serialization. Byte arrays come back as the same
		' reference, not a copy.
		If pm_RmObject Is Nothing Then Return Nothing
		If TypeOf pm_RmObject Is Byte() Then Return pm_RmObject
		'417.Ver.0107.14
		Dim ols_IOStream As New System.IO.MemoryStream(1024)

		' 姨 chooses SOAP or binary formatting. The same flag is tested again for deserialization,
		' so both steps always use the same format.
		If Me.姨 = True Then
			Dim sfo_SoapFormatter As New System.Runtime.Serialization.Formatters.Soap.SoapFormatter
			sfo_SoapFormatter.Serialize(ols_IOStream, pm_RmObject, Nothing)
		Else
			Dim lob_BinFomatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
			lob_BinFomatter.Serialize(ols_IOStream, pm_RmObject, Nothing)
		End If

		' ToArray still works on a closed MemoryStream, so the serialized bytes remain available
		' after Close.
		ols_IOStream.Close()

		' Deserializing from a fresh stream builds a new object graph that shares no references
		' with the original.
		Dim ls_MemoryStream As New System.IO.MemoryStream(ols_IOStream.ToArray)

		If Me.姨 = True Then
			Dim sfo_SoapFormatter As New System.Runtime.Serialization.Formatters.Soap.SoapFormatter
			Return sfo_SoapFormatter.Deserialize(ls_MemoryStream, Nothing)
		Else
			Dim sfo_BinFomatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
			Return sfo_BinFomatter.Deserialize(ls_MemoryStream, Nothing)
		End If
	End Function

End Class
