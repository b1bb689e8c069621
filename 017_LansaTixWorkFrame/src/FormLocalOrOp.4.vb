' Implements the form's record commands (Select, Append, First, Next, Prev, Last, Current), the
' guarded Recalc entry points, close-time checks and message-box wrappers. Each command reads a
' one-character switch from ba or bc through DOPL.君. When RunOptionLocalPiece is set and the
' switch is "C", it takes a local branch. For "L" it takes a branch bracketed by nz and 慢/命 with
' one numeric id, where exceptions go to k1 and fallback values apply. Any other switch gives a
' fixed default. Mode (changed through SetMode), 瀝, 模, LastDe/LastEDe and the re-entry flag 濬 are
' shared across these methods, and the navigation commands answer 0 when refused, otherwise 1, or
' 3 when 模 was set.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports LansaTix.Dialect
Partial Public MustInherit Class FormLocalOrOp
	Inherits FormPlatform
	
	'機能ｌｉｓｔ
	'
	'鞨     Select
	'
	'裄     Next処理
	'笄     Prev処理
	'箍     Last処理
	'衵     First処理
	'竦     カレント処理
	'餘    Append処理
	'
	Private Function 靤() As Integer
		Dim CmdItem As Char
		Dim ModeBS As Integer
		
		' Modes below 3 are refused with a beep and result 1; only modes 3 and above continue.
		If Mode < 3 Then
			Beep()
			Return 1
		End If
		
		' A True answer from 嶂 for "DeleteCm" stops here with 0, unlike the mode refusal above,
		' which returns 1.
		If 嶂("DeleteCm") Then
			Return 0
		End If
		
		'ｃｍｄitem判定のための変数
		CmdItem = DOPL.君(ba, 11)
		
		' The switch at ba index 11 picks where ModeBS comes from: 耄 after 听(600) locally, gi()
		' for "L" (0 if it throws), and 0 for anything else.
		If RunOptionLocalPiece AndAlso CmdItem = "C"c Then
			听(600)
			ModeBS = 耄
		ElseIf CmdItem = "L"c Then 
			Try 
				nz(112)
				ModeBS = gi()
			Catch サーバー通信例外 As System.Exception
				k1(112, サーバー通信例外)
				ModeBS = 0
			End Try
			慢(112)
		Else 
			'サーバーから受け取る必要はない
			ModeBS = 0
		End If
		
		' ModeBS 0 ends the command with 1 before PxDe, PxEDe or the mode are touched.
		If ModeBS = 0 Then
			Return 1
		End If
		
		'------------------------------------------
		PxDe = BodyV * De
		' PxDe and PxEDe are refreshed before dispatch; e.g. BodyV 3, EBodyV 2 and De 4 give PxDe
		' 12 and PxEDe 8.
		PxEDe = EBodyV * De
		'------------------------------------------
		
		If 詫 Then
			顱()
		End If
		
		' ModeBS 1 runs Select; 2 runs Next for AppType "U" or "EU" and 諮 otherwise; 3 always runs
		' 諮; 4 runs Next; any other nonzero value runs Append. checkCommand is passed as False, so
		' the 嶂 refusals inside those methods are skipped.
		If ModeBS = 1 Then
			Return 鞨(Mode, False, False)
			
		ElseIf ModeBS = 2 Then 
			If AppType.Equals("U") OrElse AppType.Equals("EU") Then
				Return 裄(False)
			Else
				Return 諮(Mode, -1, False)
			End If
			
		ElseIf ModeBS = 3 Then 
			Return 諮(Mode, -1, False)
			
		ElseIf ModeBS = 4 Then 
			Return 裄(False)
			
		Else
			Return 餘(Mode, False)
			
		End If
	End Function
	
	
	''' <summary>
	''' Mode 2 is refused with 0. With checkCommand set, the method also refuses when InitValStatus
	''' differs from Mode, 瀝 is 0 and 嶂("SelectCm") is True.
	''' </summary>
	Private Function 鞨(ByVal fromMode As Integer, ByVal withCurrent As Boolean, ByVal checkCommand As Boolean) As Integer
		'機能 ： Select処理
		'
		'引数 ： fromMode    ：遷移元
		'
		'戻り値 ： Mode （遷移後）
		Dim CmdItem As Char
		Dim EndCode As Integer
		Dim 処理モード As Integer
		
		If Mode = 2 Then
			Return 0
		ElseIf checkCommand AndAlso InitValStatus <> Mode AndAlso 瀝 = 0 AndAlso 嶂("SelectCm") Then
			Return 0
		End If
		
		'ｃｍｄitem判定のための変数
		CmdItem = DOPL.君(ba, 2)
		' EndCode comes from 耄 after 听(1700) locally, from gu() for switch "L" at ba index 2, and
		' is 2 when gu() throws or for any other switch.
		If RunOptionLocalPiece AndAlso CmdItem = "C"c Then
			听(1700)
			EndCode = 耄
		ElseIf CmdItem = "L"c Then 
			Try 
				nz(103)
				EndCode = gu()
			Catch サーバー通信例外 As System.Exception
				k1(103, サーバー通信例外)
				EndCode = 2
			End Try
			命(103) 'サーバー通信関連(Logical)
		Else
			'サーバーから受け取る必要はない
			EndCode = 2
		End If
		
		' An exception from DOPL.兩 is passed to DOPL.斟 as text and does not stop the command.
		If Not SilentBatch Then
			'' Review実行
			'サイレントバッチ時は、AppliManager内部でReview実行する
			Try 
				DOPL.兩(FormPlatform.笶(myForm))
			Catch 井手 As System.Exception
				DOPL.斟(井手.ToString)
			End Try
		End If
		
		' EndCode 0 gives 0 with no mode change. 1 sets 瀝 to 2 and Mode to 2 and gives 1. 2 uses 実
		' for AppType U/EU and 諮 otherwise. 3 uses 諮, 4 uses 実, 15 uses Append with withCurrent
		' True, and any other value uses Append without it.
		If EndCode = 0 Then
			処理モード = 0
		ElseIf EndCode = 1 Then 
			'正常
			瀝 = 2
			SetMode(2)
			' withCurrent reaches 鶲 only when both 勳 and 仗 are True; otherwise 鶲 gets False.
			If 勳 AndAlso 仗 Then
				鶲(withCurrent, False)
			Else
				鶲(False, False)
			End If
			処理モード = 1
		ElseIf EndCode = 2 Then 
			If AppType.Equals("U") OrElse AppType.Equals("EU") Then
				処理モード = 実(fromMode, 0, False)
			Else
				処理モード = 諮(fromMode, 0, False)
			End If
		ElseIf EndCode = 3 Then 
			処理モード = 諮(fromMode, 0, False)
		ElseIf EndCode = 4 Then 
			処理モード = 実(fromMode, 0, False)
		ElseIf EndCode = 15 Then 
			処理モード = 餘(fromMode, True)
		Else
			処理モード = 餘(fromMode, False)
		End If
		
		拯()
		瀝 = 0
		kj()
		
		' 扨 is set only if the branch above left Mode at 2; the value returned is the branch
		' result, not Mode itself.
		If Mode = 2 Then
			扨 = 1
		End If
		Return 処理モード 'Return Mode
		'Modeは既に移っている。
	End Function
	
	''' <summary>
	''' Called from 靤 only when 詫 is True, before dispatch. bb index 10 and ba index 14 are the two
	''' switches. Nothing is returned; the observable result is WorkBool.
	''' </summary>
	Private Sub 顱()
		Dim DcLvl As Char
		Dim BwdAcs As Char
		
		BwdAcs = DOPL.君(bb, 10)
		DcLvl = DOPL.君(ba, 14)
		
		' For bb "L" or "M", iy runs between 柚(11) and 命(11); an exception goes to k1(11) and is
		' not rethrown.
		If BwdAcs = "L"c OrElse BwdAcs = "M"c Then
			Try 
				柚(11)
				iy()
			Catch サーバー通信例外 As System.Exception
				k1(11, サーバー通信例外)
			End Try
			命(11) 'サーバー通信関連(Logical)
		End If
		
		' The local step 听(1900) runs if either switch is "C" or bb is "M".
		If RunOptionLocalPiece Then
			If DcLvl = "C"c OrElse BwdAcs = "C"c OrElse BwdAcs = "M"c Then
				听(1900)
			End If
		End If
		' WorkBool comes from gw() for ba "L" (False if it throws), is left unchanged for "C", and
		' is True for any other value.
		If DcLvl = "L"c Then
			Try 
				nz(115)
				WorkBool = gw()
			Catch サーバー通信例外 As System.Exception
				k1(115, サーバー通信例外)
				WorkBool = False
			End Try
			命(115) 'サーバー通信関連(Logical)
		ElseIf DcLvl = "C"c Then 
			'指定なし
		Else
			'サーバーから受け取る必要はない
			WorkBool = True
		End If
	End Sub
	
	''' <summary>
	''' Mode 1 is refused with 0 unless withCurrent or 勳 is set. Mode 4 is refused when
	''' InitValStatus differs from Mode, 瀝 is 0 and 嶂("AppendC") is True. 瀝 is 1 while the command
	''' runs and is reset to 0 before each return, but the throws below leave it at 1.
	''' </summary>
	Private Function 餘(ByVal fromMode As Integer, ByVal withCurrent As Boolean) As Integer
		'機能 ： Append処理
		'
		'戻り値 ： Mode （遷移後）
		Dim CmdItem As Char
		Dim fQu As Boolean
		Dim NextCode As Integer
		
		If Mode = 1 AndAlso Not withCurrent AndAlso Not 勳 Then
			Return 0
		ElseIf Mode = 4 AndAlso InitValStatus <> Mode AndAlso 瀝 = 0 AndAlso 嶂("AppendC") Then
			Return 0
		End If
		
		瀝 = 1
		
		If SilentBatch = False Then
			'' Review実行
			'サイレントバッチ時は、AppliManager内部でReview実行する
			Try 
				DOPL.兩(FormPlatform.笶(myForm))
			Catch 井手 As System.Exception
				DOPL.斟(井手.ToString)
			End Try
		End If
		
		If Mode <> 1 OrElse 勳 OrElse withCurrent Then
			CmdItem = DOPL.君(ba, 5)
			
			' The local branch runs 卅(200, withCurrent) and takes fQu from 罧.
			If RunOptionLocalPiece AndAlso CmdItem = "C"c Then
				卅(200, withCurrent)
				fQu = 罧
				
				' When fQu and 廊 hold, withCurrent is False, and neither ba nor bb has "L" at
				' index 13, only 萠 214 in Mode 1 is accepted. 214 in another mode throws 18840,
				' and any other 萠 throws 18820.
				If fQu AndAlso 廊 AndAlso Not withCurrent AndAlso DOPL.君(ba, 13) <> "L"c AndAlso DOPL.君(bb, 13) <> "L"c Then
					If 萠 = 214 Then
						If Mode <> 1 Then 'Append
							Throw New WorkFrameException("18840,AppendChkManager")
						End If
						' 釶 and 鉐 run with 枕 held True only for a non-empty BodyV or EBodyV. The
						' exit then repeats the normal cleanup and returns 1.
						If BodyV > 0 Then
							枕 = True
							釶(True, True) 'エリアチェック無し、dupフィールドチェック行う
							枕 = False
						End If
						If EBodyV > 0 Then
							枕 = True
							鉐(True, True) 'エリアチェック無し、dupフィールドチェック行う
							枕 = False
						End If
						拯()
						瀝 = 0
						kj()
						If Mode = 1 Then
							扨 = 1
						End If
						Return 1 'Return Mode
						'Modeは既に移っている。
					End If
					Throw New WorkFrameException("18820,AppendChkManager")
				End If
				
				' Outside that case the local branch must leave 萠 at 106, or 18810 is thrown.
				If 萠 <> 106 Then
					Throw New WorkFrameException("18810,AppendChkManager")
				End If
			ElseIf CmdItem = "L"c Then 
				fQu = 癬()
			Else
				fQu = True
			End If
		Else
			fQu = True
		End If
		
		' With fQu True, Mode becomes 1. withCurrent then returns Current's result after 洛;
		' otherwise 鶲 runs and 1 is returned. With fQu False, fromMode is restored and 0 is
		' returned.
		If fQu Then
			SetMode(1)
			If withCurrent Then
				NextCode = 竦()
				洛()
			Else
				鶲(False, False)
				NextCode = 1
			End If
		Else
			SetMode(fromMode)
			NextCode = 0
		End If
		
		拯()
		瀝 = 0
		kj()
		If Mode = 1 Then
			扨 = 1
		End If
		Return NextCode 'Return Mode
		'Modeは既に移っている。
	End Function
	
	''' <summary>
	''' Mode 3 is refused with a beep, cursor 0 and result 0. The body block handles Tx in [BodyTx,
	''' EBodyTx) and the ebody block handles [EBodyTx, TailTx). Since the ranges are disjoint, at
	''' most one block runs, each using its own fields (蓆/后/椰/苡 versus 葆/恒/椚/茵).
	''' </summary>
	Private Function 饒() As Integer
		Dim RtnCd As Integer
		
		RtnCd = 0
		If Mode = 3 Then
			Beep()
			SetCursor(0)
			Return RtnCd
		End If
		
		'------------------------------------------
		If Tx >= BodyTx AndAlso Tx < EBodyTx Then
			If 后(-1) <> 蓆 Then
				蓆 = 后(-1)
			End If
			
			邦()
			' A non-negative 蓆 goes to 魂. If it lies before De, 卜(De - 1) runs, 猯 becomes Px -
			' BodyV (e.g. Px 10 and BodyV 4 give 6) and the result becomes -2.
			If 蓆 >= 0 Then
				魂(蓆)
				If 蓆 < De Then
					卜(De - 1)
					猯 = Px - BodyV
					RtnCd = -2
				End If
			ElseIf LastDe > MaxDe Then 
				WorkBool = 嶂("InsertDe")
				倣()
				Return RtnCd
			End If
			UndoDeOp = 0
			港(De) 'De系統の設定
			枕 = True 'BackAsysu()をチェックしないＤｅ作成
			PxDe = BodyV * De
			PxEDe = EBodyV * De
			' A StatusC outside 1–5 is accepted only when it equals nb(Px).含; otherwise
			' "23,StatusF" is thrown while 枕 is still True.
			If nb(Px).StatusC < 1 OrElse nb(Px).StatusC >= 6 Then
				'ファイル、グループ、エンド、シートを含んでいない
				If nb(Px).StatusC <> nb(Px).含 Then
					Throw New WorkFrameException("23,StatusF")
				End If
			End If
			苡(2, nb(Px).含)
			枕 = False 'BackAsysu()をチェックしないＤｅ作成解除
			' 蓆 follows De only once De has reached 椰.
			If De >= 椰 Then
				蓆 = De
			End If
			倣()
			AdjustScrlCount()
		End If
		
		
		If Tx >= EBodyTx AndAlso Tx < TailTx Then
			If 恒(-1) <> 葆 Then
				葆 = 恒(-1)
			End If
			
			邦()
			If 葆 >= 0 Then
				魂(葆)
				' Same rule as the body block, with 猯 measured from EBodyV; e.g. Px 9 and EBodyV 3
				' give 6.
				If 葆 < De Then
					卜(De - 1)
					猯 = Px - EBodyV
					RtnCd = -2
				End If
			ElseIf LastEDe > MaxEDe Then 
				WorkBool = 嶂("InsertDe")
				倣()
				Return RtnCd
			End If
			UndoEDeOp = 0
			港(De) 'De系統の設定
			枕 = True 'BackAsysu()をチェックしないＤｅ作成
			PxDe = BodyV * De
			PxEDe = EBodyV * De
			If nb(Px).StatusC < 1 OrElse nb(Px).StatusC >= 6 Then
				'ファイル、グループ、エンド、シートを含んでいない
				If nb(Px).StatusC <> nb(Px).含 Then
					' The ebody counterpart throws "33,StatusF", so the code tells the two blocks
					' apart.
					Throw New WorkFrameException("33,StatusF")
				End If
			End If
			茵(2, nb(Px).含)
			枕 = False 'BackAsysu()をチェックしないＤｅ作成解除
			If De >= 椚 Then
				葆 = De
			End If
			倣()
			AdjustEScrlCount()
		End If
		' InitValStatus is cleared even if neither range matched, but the early returns above skip
		' this.
		InitValStatus = 0
		
		Return RtnCd 'Return Mode
		
	End Function
	
	''' <summary>
	''' Every public Recalc entry shares the same guard. In RecalcMode it throws when 勳 is False.
	''' When 勳 is True and DebugConfig is set, it only warns through 猾 and continues. 濬 blocks
	''' nesting, each entry throwing its own code from 43910 to 43970, and 濬 is cleared only on
	''' normal completion.
	''' </summary>
	Public Overrides Sub RecalcAll()
		餅("RecalcAll")
		
		If RecalcMode Then
			
			If 勳 = False Then
				Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (RecalcAll)｣")
				
			Else
				If DebugConfig Then
					猾(myForm, "■ デバッグ支援情報: ローカル側でメソッド RecalcAll が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報")
				End If
			End If
		End If
		
		If 濬 Then
			Throw New WorkFrameException("43910,RecalcAll")
		End If
		
		濬 = True
		騾(False)
		濬 = False
	End Sub
	
	Public Overrides Sub RecalcHd()
		餅("RecalcHd")
		
		If RecalcMode Then
			
			If 勳 = False Then
				Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (RecalcHd)｣")
				
			Else
				If DebugConfig Then
					猾(myForm, "■ デバッグ支援情報: ローカル側でメソッド RecalcHd が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報")
				End If
			End If
		End If
		
		If 濬 Then
			Throw New WorkFrameException("43920,RecalcHd")
		End If
		
		濬 = True
		
		' bc index 1 picks the work: 圈(1, -1) needs RunOptionLocalPiece and an exact "R". The
		' other test upper-cases bc, so "r", or "R" with the local option off, reaches 吊.
		If RunOptionLocalPiece AndAlso DOPL.君(bc, 1) = "R"c Then
			圈(1, -1) 'Recalc処理
		ElseIf DOPL.君(bc.ToUpper, 1) = "R"c Then 
			吊()
		End If
		
		濬 = False
	End Sub
	
	Public Overrides Sub RecalcBd()
		餅("RecalcBd")
		
		If RecalcMode Then
			
			If 勳 = False Then
				Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (RecalcBd)｣")
				
			Else
				If DebugConfig Then
					猾(myForm, "■ デバッグ支援情報: ローカル側でメソッド RecalcBd が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報")
				End If
			End If
		End If
		
		If 濬 Then
			Throw New WorkFrameException("43930,RecalcBd")
		End If
		
		濬 = True
		髏()
		濬 = False
	End Sub
	
	Public Overrides Sub RecalcBdDe()
		餅("RecalcBdDe")
		
		If RecalcMode Then
			
			If 勳 = False Then
				Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (RecalcBdDe)｣")
				
			Else
				If DebugConfig Then
					猾(myForm, "■ デバッグ支援情報: ローカル側でメソッド RecalcBdDe が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報")
				End If
			End If
		End If
		
		If 濬 Then
			Throw New WorkFrameException("43940,RecalcBdDe")
		End If
		
		' Outside [BodyPx, EBodyPx) the call does nothing, and 濬 is not even set.
		If BodyPx <= Px AndAlso Px < EBodyPx Then
			濬 = True
			鬆()
			濬 = False
		End If
	End Sub
	
	Public Overrides Sub RecalcEd()
		餅("RecalcEd")
		
		If RecalcMode Then
			
			If 勳 = False Then
				Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (RecalcEd)｣")
				
			Else
				If DebugConfig Then
					猾(myForm, "■ デバッグ支援情報: ローカル側でメソッド RecalcEd が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報")
				End If
			End If
		End If
		
		If 濬 Then
			Throw New WorkFrameException("43950,RecalcEd")
		End If
		
		濬 = True
		魏()
		濬 = False
	End Sub
	
	Public Overrides Sub RecalcEdDe()
		餅("RecalcEdDe")
		
		If RecalcMode Then
			
			If 勳 = False Then
				Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (RecalcEdDe)｣")
				
			Else
				If DebugConfig Then
					猾(myForm, "■ デバッグ支援情報: ローカル側でメソッド RecalcEdDe が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報")
				End If
			End If
		End If
		
		If 濬 Then
			Throw New WorkFrameException("43960,RecalcEdDe")
		End If
		
		' Same range rule for [EBodyPx, TailPx); outside it nothing runs.
		If EBodyPx <= Px AndAlso Px < TailPx Then
			濬 = True
			蟆()
			濬 = False
		End If
		
	End Sub
	
	Public Overrides Sub RecalcTl()
		餅("RecalcTl")
		
		If RecalcMode Then
			
			If 勳 = False Then
				Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (RecalcTl)｣")
				
			Else
				If DebugConfig Then
					猾(myForm, "■ デバッグ支援情報: ローカル側でメソッド RecalcTl が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報")
				End If
			End If
		End If
		
		If 濬 Then
			Throw New WorkFrameException("43970,RecalcTl")
		End If
		
		濬 = True
		' Same pattern as RecalcHd at bc index 2, with 圈 code 4 and 錐.
		If RunOptionLocalPiece AndAlso DOPL.君(bc, 2) = "R"c Then
			圈(4, -1) 'Recalc処理
		ElseIf DOPL.君(bc.ToUpper, 2) = "R"c Then 
			錐()
		End If
		濬 = False
	End Sub
	
	'機能 ： Recalc処理(palf)
	Private Function 騾(ByVal recalcFlag As Boolean) As Integer
		' bc index 0 chooses 墹 or 弟, both given recalcFlag; any other character yields 0.
		If RunOptionLocalPiece AndAlso DOPL.君(bc, 0) = "R"c Then
			Return 墹(recalcFlag)
		ElseIf DOPL.君(bc.ToUpper, 0) = "R"c Then 
			Return 弟(recalcFlag)
		End If
		
		Return 0
	End Function
	
	'機能 ： Recalc処理(bdf)
	Private Function 髏() As Integer
		' Index 3 is shared with 鬆; this whole-body form passes code 12 with -1, while 鬆 passes 2
		' with the current De.
		If RunOptionLocalPiece AndAlso DOPL.君(bc, 3) = "R"c Then
			Return 圈(12, -1) 'Recalc処理
		ElseIf DOPL.君(bc.ToUpper, 3) = "R"c Then 
			Return 戦()
		Else
			Return 0
		End If
	End Function
	
	'機能 ： Recalc処理(bde)
	Private Function 鬆() As Integer
		If RunOptionLocalPiece AndAlso DOPL.君(bc, 3) = "R"c Then
			' CShort raises OverflowException if De exceeds the Short range.
			Return 圈(2, CShort(De)) 'Recalc処理
		ElseIf DOPL.君(bc.ToUpper, 3) = "R"c Then 
			Return 珀()
		Else
			Return 0
		End If
	End Function
	
	'機能 ： Recalc処理(edf)
	Private Function 魏() As Integer
		' Index 4 is shared with 蟆, with code 13 here and 3 with De there.
		If RunOptionLocalPiece AndAlso DOPL.君(bc, 4) = "R"c Then
			Return 圈(13, -1) 'Recalc処理
		ElseIf DOPL.君(bc.ToUpper, 4) = "R"c Then 
			Return 誠()
		Else
			Return 0
		End If
	End Function
	
	'機能 ： Recalc処理(ede)
	Private Function 蟆() As Integer
		If RunOptionLocalPiece AndAlso DOPL.君(bc, 4) = "R"c Then
			Return 圈(3, CShort(De)) 'Recalc処理
		ElseIf DOPL.君(bc.ToUpper, 4) = "R"c Then 
			Return 瑜()
		Else
			Return 0
		End If
	End Function
	
	Private Sub 蠡()
		蠡(True)
	End Sub
	
	''' <summary>
	''' Scroll counts are adjusted only for a non-empty BodyN/EBodyN. Recalculation through 騾(仗)
	''' runs unless recalc is False; the parameterless overload passes True. Redisplay starts from
	''' DspTopDe or DspTopEDe only when they are non-negative.
	''' </summary>
	Private Sub 蠡(ByVal recalc As Boolean)
		If BodyN > 0 Then
			AdjustScrlCount()
		End If
		If EBodyN > 0 Then
			AdjustEScrlCount()
		End If
		If recalc Then
			騾(仗)
		End If
		If BodyN > 0 AndAlso DspTopDe >= 0 Then
			胥(DspTopDe, True)
		End If
		If EBodyN > 0 AndAlso DspTopEDe >= 0 Then
			膂(DspTopEDe, True)
		End If
	End Sub
	
	''' <summary>
	''' First: after the optional 嶂("FirstC") refusal, 鴫(Mode) and 睥 run, then the switch at ba
	''' index 15 decides how LastDe is filled. 模 is copied after fetching; if the copy is not -1, 模
	''' is restored and 3 is returned, else 1.
	''' </summary>
	Private Function 衵(ByVal checkCommand As Boolean) As Integer
		Dim CmdItem As Char
		Dim NextCode As Integer
		Dim 一時保持モード As Integer
		
		If checkCommand AndAlso 嶂("FirstC") Then
			Return 0
		End If
		
		鴫(Mode)
		
		睥(仗, False, True)
		
		'サーバーから受け取る（Mode判定後）
		'
		'ｃｍｄitem判定のための変数
		CmdItem = DOPL.君(ba, 15)
		
		' Local path: after 喟(900, 仗), an empty LastDe or a False 廊 must leave 萠 at 116. Otherwise
		' only 萠 213 is accepted, which redisplays without recalculation and returns 3 or 1 at
		' once; anything else throws. A non-"C" switch runs 嗤 and then falls through.
		If RunOptionLocalPiece Then
			If CmdItem = "C"c Then
				喟(900, 仗)
				牀(LastDe) 'Recalc時のDe作成制御
				燧(LastEDe) 'Recalc時のDe作成制御
				
				If LastDe = 0 OrElse 廊 = False Then
					If 萠 <> 116 Then
						Throw New WorkFrameException("18720,FirstManager")
					End If
				Else
					If 萠 = 213 Then
						'First一巡タイプのカスタマイズ
						'CurDe,対象Deをプリセットして、終りへ
						蠡(False)
						洛()
						
						If 模 <> -1 Then
							Return 3
						Else
							Return 1
						End If
					End If
					Throw New WorkFrameException("18725,FirstManager")
				End If
			Else
				嗤(仗, False)
			End If
		End If
		
		' 煬 is True only while 牀 takes gl()'s value. If it throws, both counts become 0. Switch
		' "C" keeps the counts from the local path, and any other switch clears them.
		If CmdItem = "L"c Then
			Try 
				nz(116)
				煬 = True
				牀(gl()) '一覧情報の処理
				煬 = False
				燧(LastEDe) 'Recalc時のDe作成制御
			Catch サーバー通信例外 As System.Exception
				k1(116, サーバー通信例外)
				LastDe = 0
				LastEDe = 0
			End Try
			慢(116) 'サーバー通信関連(Logical)
		ElseIf CmdItem = "C"c Then 
		Else
			LastDe = 0
			LastEDe = 0
		End If
		
		一時保持モード = 模
		
		' With nothing fetched, 嶂("FirstCm") False goes to 鶲(仗, False) and skips 洛; True or a
		' non-empty result redisplays with recalculation and then runs 洛.
		If LastDe = 0 Then
			If 嶂("FirstCm") = False Then
				鶲(仗, False)
			Else
				蠡()
				洛()
			End If
		Else
			蠡()
			洛()
		End If
		
		' The result uses the copy of 模 taken before redisplay, so changes made by 蠡, 洛 or 鶲 do
		' not affect it.
		If 一時保持モード <> -1 Then
			模 = 一時保持モード
			NextCode = 3
		Else
			NextCode = 1
		End If
		
		Return NextCode 'Return Mode
		'Modeは既に移っている。
	End Function
	
	''' <summary>
	''' Next follows First's pattern with ba index 17, ids 1400/118 and refusal key "NextC". The
	''' difference is that an empty result with 嶂("NextCm") False hands over to Last and returns its
	''' result, and 洛 runs after either redisplay.
	''' </summary>
	Private Function 裄(ByVal checkCommand As Boolean) As Integer
		Dim CmdItem As Char
		Dim NextCode As Integer
		Dim 一時保持モード As Integer
		
		If checkCommand AndAlso 嶂("NextC") Then
			Return 0
		End If
		
		鴫(Mode)
		
		睥(仗, False, True)
		
		'サーバーから受け取る（Mode判定後）
		'
		'ｃｍｄitem判定のための変数
		CmdItem = DOPL.君(ba, 17)
		
		If RunOptionLocalPiece Then
			If CmdItem = "C"c Then
				喟(1400, 仗)
				牀(LastDe) 'Recalc時のDe作成制御
				燧(LastEDe) 'Recalc時のDe作成制御
				
				If LastDe = 0 OrElse 廊 = False Then
					If 萠 <> 118 Then
						Throw New WorkFrameException("18730,NextCmManager")
					End If
				Else
					If 萠 = 213 Then
						'First一巡タイプのカスタマイズ
						'CurDe,対象Deをプリセットして、終りへ
						蠡(False)
						洛()
						
						If 模 <> -1 Then
							Return 3
						Else
							Return 1
						End If
					End If
					Throw New WorkFrameException("18735,NextCmManager")
				End If
			Else
				嗤(仗, False)
			End If
		End If
		
		If CmdItem = "L"c Then
			Try 
				nz(118)
				煬 = True
				牀(gs()) '一覧情報の処理
				煬 = False
				燧(LastEDe) 'Recalc時のDe作成制御
			Catch サーバー通信例外 As System.Exception
				k1(118, サーバー通信例外)
				LastDe = 0
				LastEDe = 0
			End Try
			慢(118) 'サーバー通信関連(Logical)
		ElseIf CmdItem = "C"c Then 
		Else
			LastDe = 0
			LastEDe = 0
		End If
		
		一時保持モード = 模
		
		If LastDe = 0 Then
			If 嶂("NextCm") = False Then
				Return 箍(False) '機能 ： Last処理
			Else
				蠡()
			End If
		Else
			蠡()
		End If
		
		洛()
		
		If 一時保持モード <> -1 Then
			模 = 一時保持モード
			NextCode = 3
		Else
			NextCode = 1
		End If
		
		Return NextCode 'Return Mode
		'Modeは既に移っている。
	End Function
	
	''' <summary>
	''' Current has no refusal check and no 鴫 call and uses ba index 19. For an empty local result
	''' it accepts 萠 120 or 213 and then continues normally rather than returning early.
	''' </summary>
	Private Function 竦() As Integer
		Dim CmdItem As Char
		Dim 一時保持モード As Integer
		Dim NextCode As Integer
		
		睥(仗, False, True)
		
		'サーバーから受け取る（Mode判定後）
		'
		'ｃｍｄitem判定のための変数
		CmdItem = DOPL.君(ba, 19)
		
		If RunOptionLocalPiece Then
			If CmdItem = "C"c Then
				喟(500, 仗)
				牀(LastDe) 'Recalc時のDe作成制御
				燧(LastEDe) 'Recalc時のDe作成制御
				
				If LastDe = 0 OrElse 廊 = False Then
					If 萠 <> 120 AndAlso 萠 <> 213 Then
						Throw New WorkFrameException("18740,CurrentManager")
					End If
				Else
					If 萠 = 213 Then
						'First一巡タイプのカスタマイズ
						'CurDe,対象Deをプリセットして、終りへ
						蠡(False)
						洛()
						
						If 模 <> -1 Then
							Return 3
						Else
							Return 1
						End If
					End If
					Throw New WorkFrameException("18745,CurrentManager")
				End If
			Else
				嗤(仗, False)
			End If
		End If
		
		If CmdItem = "L"c Then
			Try 
				nz(120)
				煬 = True
				牀(gh()) '一覧情報の処理
				煬 = False
				燧(LastEDe) 'Recalc時のDe作成制御
			Catch サーバー通信例外 As System.Exception
				k1(120, サーバー通信例外)
				LastDe = 0
				LastEDe = 0
			End Try
			慢(120) 'サーバー通信関連(Logical)
		ElseIf CmdItem = "C"c Then 
		Else
			LastDe = 0
			LastEDe = 0
		End If
		
		一時保持モード = 模
		
		If LastDe = 0 Then
			If 嶂("Current") = False Then
				鶲(仗, False)
			Else
				蠡()
				洛()
			End If
		Else
			蠡()
			洛()
		End If
		
		If 一時保持モード <> -1 Then
			模 = 一時保持モード
			NextCode = 3
		Else
			NextCode = 1
		End If
		
		Return NextCode 'Return Mode
		'Modeは既に移っている。
	End Function
	
	''' <summary>
	''' Unless CloseCode is 29, closing can be held back. The key is "EndCk" when InitValStatus
	''' differs from Mode and "EndCm" otherwise. A True answer passes e to FormPlatform.搓 (skipped
	''' for Nothing), clears DialogResult and exits. Otherwise 勹 runs unless 康 or 伍 is set.
	''' </summary>
	Friend Overrides Sub 鑰(ByVal e As System.ComponentModel.CancelEventArgs)
		If CloseCode <> 29 Then
			If InitValStatus <> Mode Then
				If 嶂("EndCk") Then
					If e IsNot Nothing Then
						FormPlatform.搓(e, True)
					End If
					myForm.DialogResult = DialogResult.None
					Exit Sub
				End If
			ElseIf 嶂("EndCm") Then 
				If e IsNot Nothing Then
					FormPlatform.搓(e, True)
				End If
				myForm.DialogResult = DialogResult.None
				Exit Sub
			End If
		End If
		
		If Not 康 AndAlso Not 伍 Then
			勹(e, False)
		End If
	End Sub
	
	''' <summary>
	''' Prev follows Next's pattern with ba index 18, ids 1600/119 and key "PrevC". An empty result
	''' with 嶂("PrevCm") False returns First's result.
	''' </summary>
	Private Function 笄(ByVal checkCommand As Boolean) As Integer
		Dim CmdItem As Char
		Dim NextCode As Integer
		Dim 一時保持モード As Integer
		
		If checkCommand AndAlso 嶂("PrevC") Then
			Return 0
		End If
		
		鴫(Mode)
		
		睥(仗, False, True)
		
		'サーバーから受け取る（Mode判定後）
		'
		'ｃｍｄitem判定のための変数
		CmdItem = DOPL.君(ba, 18)
		
		If RunOptionLocalPiece Then
			If CmdItem = "C"c Then
				喟(1600, 仗)
				牀(LastDe) 'Recalc時のDe作成制御
				燧(LastEDe) 'Recalc時のDe作成制御
				
				If LastDe = 0 OrElse 廊 = False Then
					If 萠 <> 119 Then
						Throw New WorkFrameException("18750,PrevManager")
					End If
				Else
					If 萠 = 213 Then
						'First一巡タイプのカスタマイズ
						'CurDe,対象Deをプリセットして、終りへ
						蠡(False)
						洛()
						
						If 模 <> -1 Then
							Return 3
						Else
							Return 1
						End If
					End If
					Throw New WorkFrameException("18755,PrevManager")
				End If
			Else
				嗤(仗, False)
			End If
		End If
		
		If CmdItem = "L"c Then
			Try 
				nz(119)
				煬 = True
				牀(gt()) '一覧情報の処理
				煬 = False
				燧(LastEDe) 'Recalc時のDe作成制御
			Catch サーバー通信例外 As System.Exception
				k1(119, サーバー通信例外)
				LastDe = 0
				LastEDe = 0
			End Try
			慢(119) 'サーバー通信関連(Logical)
		ElseIf CmdItem = "C"c Then 
		Else
			LastDe = 0
			LastEDe = 0
		End If
		
		一時保持モード = 模
		
		If LastDe = 0 Then
			If 嶂("PrevCm") = False Then
				Return 衵(False) '機能 ： First処理
			Else
				蠡()
			End If
		Else
			蠡()
		End If
		
		洛()
		
		If 一時保持モード <> -1 Then
			模 = 一時保持モード
			NextCode = 3
		Else
			NextCode = 1
		End If
		
		Return NextCode 'Return Mode
		'Modeは既に移っている。
	End Function
	
	''' <summary>
	''' Last follows First's pattern with ba index 16, ids 1300/117 and keys "LastC"/"LastCm". Next
	''' falls back to this method with checkCommand False.
	''' </summary>
	Private Function 箍(ByVal checkCommand As Boolean) As Integer
		Dim CmdItem As Char
		Dim NextCode As Integer
		Dim 一時保持モード As Integer
		
		If checkCommand AndAlso 嶂("LastC") Then
			Return 0
		End If
		
		鴫(Mode)
		
		睥(仗, False, True)
		
		'サーバーから受け取る（Mode判定後）
		'
		'ｃｍｄitem判定のための変数
		CmdItem = DOPL.君(ba, 16)
		
		If RunOptionLocalPiece Then
			If CmdItem = "C"c Then
				喟(1300, 仗)
				牀(LastDe) 'Recalc時のDe作成制御
				燧(LastEDe) 'Recalc時のDe作成制御
				
				If LastDe = 0 OrElse 廊 = False Then
					If 萠 <> 117 Then
						Throw New WorkFrameException("18760,LastManager")
					End If
				Else
					If 萠 = 213 Then
						'First一巡タイプのカスタマイズ
						'CurDe,対象Deをプリセットして、終りへ
						蠡(False)
						洛()
						
						If 模 <> -1 Then
							Return 3
						Else
							Return 1
						End If
					End If
					Throw New WorkFrameException("18765,LastManager")
				End If
			Else
				嗤(仗, False)
			End If
		End If
		
		If CmdItem = "L"c Then
			Try 
				nz(117)
				煬 = True
				牀(gr()) '一覧情報の処理
				煬 = False
				燧(LastEDe) 'Recalc時のDe作成制御
			Catch サーバー通信例外 As System.Exception
				k1(117, サーバー通信例外)
				LastDe = 0
				LastEDe = 0
			End Try
			慢(117) 'サーバー通信関連(Logical)
		ElseIf CmdItem = "C"c Then 
		Else
			LastDe = 0
			LastEDe = 0
		End If
		
		一時保持モード = 模
		
		If LastDe = 0 Then
			If 嶂("LastCm") = False Then
				鶲(仗, False)
			Else
				蠡()
				洛()
			End If
		Else
			蠡()
			洛()
		End If
		
		If 一時保持モード <> -1 Then
			模 = 一時保持モード
			NextCode = 3
		Else
			NextCode = 1
		End If
		
		Return NextCode 'Return Mode
		'Modeは既に移っている。
	End Function
	'機能 ： メッセージボックス表示処理
	'
	Public Function MsgBox(ByVal pm_owner As IWin32Window, ByVal pm_Message As String, ByVal pm_MsgStyle As MsgBoxStyle, ByVal pm_MsgTitle As String) As MsgBoxResult
		餅("MsgBox")
		
		' The MessageBoxShow overloads cast this MsgBoxResult to DialogResult, which works because
		' the shared members have equal values (OK 1, Cancel 2, Yes 6, No 7).
		Return 猾(pm_owner, pm_Message, pm_MsgStyle, pm_MsgTitle)
	End Function
	'機能 ： メッセージボックス表示処理
	'
	Public Overloads Function MessageBoxShow(ByVal pm_owner As IWin32Window, ByVal pm_Message As String) As DialogResult
		餅("MessageBoxShow")
		
		' This shortest overload uses MyTitle as the caption and an OK-only box.
		Return CType(MsgBox(pm_owner, pm_Message, MsgBoxStyle.OkOnly, MyTitle), DialogResult)
	End Function
	
	'機能 ： メッセージボックス表示処理
	'
	Public Overloads Function MessageBoxShow(ByVal pm_owner As IWin32Window, ByVal pm_Message As String, ByVal pm_MsgTitle As String) As DialogResult
		餅("MessageBoxShow")
		
		Return CType(MsgBox(pm_owner, pm_Message, MsgBoxStyle.OkOnly, pm_MsgTitle), DialogResult)
	End Function
	
	Public Overloads Function MessageBoxShow(ByVal pm_owner As IWin32Window, ByVal pm_Message As String, ByVal pm_MsgTitle As String, ByVal pm_Buttons As MessageBoxButtons) As DialogResult
		餅("MessageBoxShow")
		
		Return CType(MsgBox(pm_owner, pm_Message, CType(pm_Buttons, MsgBoxStyle), pm_MsgTitle), DialogResult)
	End Function
	
	Public Overloads Function MessageBoxShow(ByVal pm_owner As IWin32Window, ByVal pm_Message As String, ByVal pm_MsgTitle As String, ByVal pm_Buttons As MessageBoxButtons, ByVal pm_Icon As MessageBoxIcon) As DialogResult
		餅("MessageBoxShow")
		
		' Buttons, icon and default button are added into one MsgBoxStyle because their values
		' match its bits. For example, YesNo 4, Question 32 and Button2 256 give 292, the same as
		' YesNo, Question and DefaultButton2 combined.
		Return CType(MsgBox(pm_owner, pm_Message, CType(CInt(pm_Buttons) + CInt(pm_Icon), MsgBoxStyle), pm_MsgTitle), DialogResult)
	End Function
	
	Public Overloads Function MessageBoxShow(ByVal pm_owner As IWin32Window, ByVal pm_Message As String, ByVal pm_MsgTitle As String, ByVal pm_Buttons As MessageBoxButtons, ByVal pm_Icon As MessageBoxIcon, ByVal pm_DefaultButton As MessageBoxDefaultButton) As DialogResult
		餅("MessageBoxShow")
		
		Return CType(MsgBox(pm_owner, pm_Message, CType(CInt(pm_Buttons) + CInt(pm_Icon) + CInt(pm_DefaultButton), MsgBoxStyle), pm_MsgTitle), DialogResult)
	End Function
	
	Public Overloads Function MessageBoxShow(ByVal pm_owner As IWin32Window, ByVal pm_Message As String, ByVal pm_MsgTitle As String, ByVal pm_Buttons As MessageBoxButtons, ByVal pm_Icon As MessageBoxIcon, ByVal pm_DefaultButton As MessageBoxDefaultButton, ByVal pm_Option As MessageBoxOptions) As DialogResult
		餅("MessageBoxShow")
		
		' Options are added the same way; e.g. RightAlign 524288 equals MsgBoxStyle.MsgBoxRight.
		Return CType(MsgBox(pm_owner, pm_Message, CType(CInt(pm_Buttons) + CInt(pm_Icon) + CInt(pm_DefaultButton) + CInt(pm_Option), MsgBoxStyle), pm_MsgTitle), DialogResult)
	End Function
End Class
