' Handles requests on the central side. Each request is a byte code plus an upstream MemoryStream
' that arrives through request. getTargetFB routes it to the addressed FormBase,
' DeSerializePostHelper decodes it, formBaseOnMsgHelper runs it (hook dispatch, completion,
' recalc, page moves), and SerializePostHelper and SerializePostHelperRemote build the reply as a
' byte array. When p_CentralLead is set, the work runs on a helper thread, so a hook can stop part
' way, send the remote side a question (codes 92 to 96) and carry on once the matching reply
' (codes 82 to 86) arrives. The request thread and the helper thread pass control back and forth
' through p_RxTxRequagementCode, under the monitor of the base FormBase: each one waits while the
' other works. The Recalc* entry points refuse reentry and use modeChars to decide which recalc
' helper to call.
Imports System.Windows.Forms
Imports System.Reflection
Imports System.IO
Imports System.Threading
Imports System.ComponentModel

'**********************************************************************************
'* [クラス] FormCentral                   (Update:2003/07/18 for WorkFrame 8.30.00)
'**********************************************************************************

Public MustInherit Class FormCentral
    Inherits DriverCentral


Protected parmWLE As Object = Nothing


'## セントラル側主導モード/リモート側主導モード (WindowsForm 使用時/共通) 関連処理

Friend p_centralLeadEnded As Boolean = False

''' <summary>
''' Assembly that DeSerializePostHelper code 63 uses to create FormBase instances by name. It is set
''' once through InformAssembly and handed on to each instance created that way.
''' </summary>
Private p_assemblyCnt As Assembly

''' <summary>
''' Set True by InitFreeze; reqPeerTx throws until it is set.
''' </summary>
Private p_RemoteHelperSetupFlag As Boolean = False

'## リモート側主導モード関連処理

Friend p_RemoteHelperThread As System.Threading.Thread = Nothing

''' <summary>
''' Becomes True only in KillThread, after Abort returns. From then on, request in central-lead mode
''' no longer uses the helper thread and serves codes synchronously.
''' </summary>
Friend p_RemoteHelperThreadDone As Boolean = False

''' <summary>
''' Handshake state shared by the request thread and the helper thread, read and written under a
''' lock on the base FormBase. It starts at p_RxWaiting and moves through the constants below.
''' </summary>
Friend p_RxTxRequagementCode As Integer = p_RxWaiting

''' <summary>
''' Handshake states. p_RxWaiting is idle. p_RxActivated means the helper thread has a request to
''' run. p_RxResponseReady means a reply to a question raised inside a hook has arrived. p_RxPause
''' means the helper finished and its reply bytes are ready. Each of the five p_TxWaitingAnother
''' values marks one pending question kind (92 to 96 out, 82 to 86 back).
''' </summary>
Private Const p_RxWaiting As Integer = 1
Private Const p_RxActivated As Integer = 11
Private Const p_RxResponseReady As Integer = 22
Private Const p_RxPause As Integer = 111
Private Const p_TxWaitingAnother As Integer = 222
Private Const p_TxWaitingAnother2 As Integer = 333
Private Const p_TxWaitingAnother3 As Integer = 444
Private Const p_TxWaitingAnother4 As Integer = 555
Private Const p_TxWaitingAnother5 As Integer = 666

''' <summary>
''' Request code, raw upstream and a reader over it. request copies them in, and the helper thread
''' or reqPeerTx consumes them.
''' </summary>
Friend p_RemoteHelpRequisiteCode As Byte
Friend p_RemoteHelperUpStream As System.IO.MemoryStream
Friend p_RemoteHelperDownBinaryReader As System.IO.BinaryReader

''' <summary>
''' Reply produced by the helper thread's formBaseOnMsgHelper call; request returns it once the
''' state reaches p_RxPause.
''' </summary>
Friend p_RemoteHelpReplyBytes As Byte()


''' <summary>
''' FormBase that raised the current question. request serializes the answer with this instance's
''' SerializeCentralAnswer, so the fields of the asking instance, not those of the base, are sent.
''' </summary>
Friend p_lclHelperContactFB As FormBase

''' <summary>
''' Session id taken from request. When it is zero or more, SerializePostHelperRemote appends a
''' footer mark carrying it. reqPeerTx sets it to -1, after which no footer is written for this
''' instance.
''' </summary>
Private p_SessionId As Integer
''' <summary>
''' Arguments of rsEditableChange and rsVisibleChange, held until SerializePostHelperRemote writes
''' them for codes 95 and 96.
''' </summary>
Private p_rsEditableChange_displayOrNot As Boolean
Private p_rsVisibleChange_kicker As Byte
Private p_rsVisibleChange_fieldId As Integer
''' <summary>
''' Code that formBaseOnMsgHelper passes to SerializeCentralAnswer for a normal reply. It defaults
''' to 91; hooks 200, 1000 and 2100 may set 90, 89 or 88 for one reply, and it is reset to 91 right
''' after use. All four codes take the same branch in SerializePostHelperRemote, but only 91 can
''' carry the extended message.
''' </summary>
Private p_preparingFlagLclDe As Byte = 91
''' <summary>
''' FormBase id decoded by getTargetFB as the wire value minus 1. DeSerializePostHelper code 63
''' checks the newly built instance against it.
''' </summary>
Private p_DeSerialize_FormBaseId As Integer

''' <summary>
''' Makes hooks 4400 and 4500 run their end processing at most once per instance.
''' </summary>
Private p_endProcessCalled As Boolean = False
''' <summary>
''' Set after hook 2300. The next reply written with code 91 appends
''' p_SxSyncProcessError_ExtendedMessage and clears this flag.
''' </summary>
Private p_extendedMessagePending As Boolean = False

''' <summary>
''' DeSerializePostHelper code 63 calls this on each new instance with the rest of downstream. A
''' non-empty return string aborts the creation with an exception that quotes it.
''' </summary>
Public MustOverride Function VerifyAndInitialize(ByVal pm_stream As System.IO.MemoryStream) As String

''' <summary>
''' Milliseconds that formBaseOnMsgHelper sleeps before each request when non-zero; shared by all
''' instances.
''' </summary>
Protected Shared DelayForTest As Integer = 0
'**********************************************************************************
'* [機能] コンストラクタ
'**********************************************************************************
Protected Sub New ( _
    ByVal parentFB As FormBase, _
    ByVal myForm As Form, _
    ByVal components As IContainer, _
    ByVal control_1 As Control, _
    ByVal control_2 As Control, _
    ByVal vScrollBar_1 As VScrollBar, _
    ByVal vScrollBar_2 As VScrollBar _
)
   ' Passes every argument straight to DriverCentral. The handshake fields keep their initial
   ' values.
   MyBase.New(parentFB, myForm, components, _
    control_1, control_2, vScrollBar_1, vScrollBar_2)
End Sub

'**********************************************************************************
'* [機能] プロパティ生成関数
'**********************************************************************************
Friend Sub setParentFB(ByVal parentFB As FormBase)

' Attaches an instance created at run time (DeSerializePostHelper code 63) under parentFB. Base,
' common and WL are copied from the parent first. The checks then require that neither this
' instance nor the base has a form, that the base exists and that the base has no parent. Because
' the assignments come first, a failed check leaves them already changed. Initialization runs only
' after all checks pass.
If parentFB Is Nothing Then
Throw New WorkFrameException("846650,setParentFB")
End If

Me.parentFB = parentFB
Me.baseFB = parentFB.baseFB
Me.commonWF = parentFB.getCommon
Me.WL = parentFB.WL

If Not Me.myForm Is Nothing Then
Throw New WorkFrameException("846660,setParentFB")
End If

If Not baseFB.myForm Is Nothing Then
Throw New WorkFrameException("846670,setParentFB")
End If

If Me.baseFB Is Nothing Then
Throw New WorkFrameException("846680,setParentFB")
End If

If Not baseFB.parentFB Is Nothing Then
Throw New WorkFrameException("846685,setParentFB")
End If


Initialization()

End Sub


'**********************************************************************************
'* [機能] アセンブリを通知するメソッド
'**********************************************************************************
Public Sub InformAssembly(ByVal pm_Assembly As System.Reflection.Assembly)

' A second call throws, so the assembly can be set only once per instance.
If Not Me.p_assemblyCnt Is Nothing Then
Throw New WorkFrameException("｢システム内部向けなので使用できません (InformAssembly)｣")
End If

Me.p_assemblyCnt = pm_Assembly

End Sub

'##########################################################################################
'# 項目側で発生したセントラル関連エラーを追加する処理
'##########################################################################################


'**********************************************************************************
'* [機能] 項目側で発生したセントラル関連エラーを追加するメソッド
'* [戻値] なし
'**********************************************************************************
Friend Overrides Sub AddCentralHookError(ByVal pm_Message As String)

' The newest message goes first, separated from earlier ones by two line breaks.
' SerializePostHelper sends the whole text and then empties it.
If Me.CentralHookException Is Nothing OrElse Me.CentralHookException.Length = 0 Then
Me.CentralHookException = pm_Message
Else
Me.CentralHookException = pm_Message & DOPL.NewLine & DOPL.NewLine & _
 Me.CentralHookException
End If

End Sub

'**********************************************************************************
'* [機能] Message ボックスを表示するメソッド (from Local)
'**********************************************************************************
Friend Overrides Sub MsgBoxFromLocal(ByVal pm_BfbId As Integer, ByVal pm_InstanceId As Short)

' Shows the message box of the item that getItemBase returns for pm_BfbId, passing pm_InstanceId.
Me.getItemBase(pm_BfbId).posterMsgBox(Nothing, pm_InstanceId)

End Sub

'**********************************************************************************
'* [機能] Message ボックスの返答を受け取るメソッド (from Local)
'**********************************************************************************
Friend Overrides Function ResponseFromLocal(ByVal pm_Message As String) As Boolean

' Outside central-lead mode, or once the remote has reported the end, the current strResponse is
' returned without a round trip. Otherwise the message goes out as question 93 and reqPeerTx
' blocks until reply 83 arrives. DeSerializePostHelper sets strResponse from that reply before it
' is returned.
If Not Me.p_CentralLead Then
ResponseFromLocal = strResponse
ElseIf Me.p_centralLeadEnded Then
ResponseFromLocal = strResponse
Else
Me.p_localHelperMessage = pm_Message
Me.baseFB.CentralLeadResponse = True
Me.baseFB.RequestResponseCode = 93
reqPeerTx(p_TxWaitingAnother2)
ResponseFromLocal = strResponse
End If

End Function

'##########################################################################################
'# 再計算基本処理関連命令
'##########################################################################################


'**********************************************************************************
'* [機能] 緊急終了するメソッド
'**********************************************************************************
Public Overrides Sub EmergencyExit()

' Sets emergencyExiting and throws, so the stack unwinds to a handler such as the Catch in
' formBaseOnMsgHelper, which turns it into an error reply.
DebugSupportPrintForRecalcPrc("EmergencyExit")

Me.emergencyExiting = True
Throw New WorkFrameException("EmergencyExit")

End Sub


'## 再計算基本処理用の命令

'**********************************************************************************
'* [機能] 再計算基本処理用のメソッド
'**********************************************************************************
Public Overrides Sub RecalcAll()


DebugSupportPrintForRecalcPrc("RecalcAll")

' A call in Recalc mode throws only while a recalc is running (notInRecalPrc False). Otherwise the
' call goes ahead, with a debug warning box when DebugConfig is set. The same guard opens every
' Recalc* method.
If Me.RecalcMode Then
If Not Me.notInRecalPrc Then
Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (RecalcAll)｣")
Else
If Me.DebugConfig Then
	CType(Me, FormBase).MsgBox("■ デバッグ支援情報: セントラル側でメソッド RecalcAll が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報")
End If
End If
End If

' recalcPrcProcessing blocks nesting: any Recalc* method called while another one runs throws.
If Me.recalcPrcProcessing Then
Throw New WorkFrameException("43810,RecalcAll")
End If

Me.recalcPrcProcessing = True

' Character 0 of modeChars, in either case, must be R. The other methods test 1 for header, 2 for
' tail, 3 for body and body line, and 4 for end and end line. With modeChars "rr-r-", RecalcAll,
' RecalcHd, RecalcBd and RecalcBdDe run helpers, while RecalcTl and RecalcEd do nothing.
If DOPL.CharAt(Me.modeChars.ToUpper, 0) = "R"c Then 						'**ＡＬＬに対する処理**
Me.recalcAllHelper(False)
End If

Me.recalcPrcProcessing = False

End Sub


'**********************************************************************************
'* [機能] 再計算基本処理用のメソッド	
'**********************************************************************************
Public Overrides Sub RecalcHd()


DebugSupportPrintForRecalcPrc("RecalcHd")

If Me.RecalcMode Then
If Not Me.notInRecalPrc Then
Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (RecalcHd)｣")
Else
If Me.DebugConfig Then
	CType(Me, FormBase).MsgBox("■ デバッグ支援情報: セントラル側でメソッド RecalcHd が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報")
End If
End If
End If

If Me.recalcPrcProcessing Then
Throw New WorkFrameException("43820,RecalcHd")
End If

Me.recalcPrcProcessing = True

If DOPL.CharAt(Me.modeChars.ToUpper, 1) = "R"c Then						'**ヘッダに対する処理**
Me.recalcHdHelper()
End If

Me.recalcPrcProcessing = False

End Sub


'**********************************************************************************
'* [機能] 再計算基本処理用のメソッド
'**********************************************************************************
Public Overrides Sub RecalcBd()



DebugSupportPrintForRecalcPrc("RecalcBd")

If Me.RecalcMode Then
If Not Me.notInRecalPrc Then
Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (RecalcBd)｣")
Else
If Me.DebugConfig Then
	CType(Me, FormBase).MsgBox("■ デバッグ支援情報: セントラル側でメソッド RecalcBd が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報")
End If
End If
End If

If Me.recalcPrcProcessing Then
Throw New WorkFrameException("43830,RecalcBd")
End If

Me.recalcPrcProcessing = True

' Character 3 is shared with RecalcBdDe.
If DOPL.CharAt(Me.modeChars.ToUpper, 3) = "R"c Then						'**すべての明細に対する処理**
Me.recalcBdHelper()
End If

Me.recalcPrcProcessing = False

End Sub


'**********************************************************************************
'* [機能] 再計算基本処理用のメソッド
'**********************************************************************************
Public Overrides Sub RecalcBdDe()


DebugSupportPrintForRecalcPrc("RecalcBdDe")

If Me.RecalcMode Then
If Not Me.notInRecalPrc Then
Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (RecalcBdDe)｣")
Else
If Me.DebugConfig Then
	CType(Me, FormBase).MsgBox("■ デバッグ支援情報: セントラル側でメソッド RecalcBdDe が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報")
End If
End If
End If

If Me.recalcPrcProcessing Then
Throw New WorkFrameException("43840,RecalcBdDe")
End If

' Returns quietly, without touching recalcPrcProcessing, unless BodyPx <= Px < EBodyPx. With
' BodyPx 40 and EBodyPx 120, Px 39 or Px 120 exits.
If Not Me.Px >= Me.BodyPx OrElse Not Me.Px < Me.EBodyPx Then
Exit Sub
End If

Me.recalcPrcProcessing = True

If DOPL.CharAt(Me.modeChars.ToUpper, 3) = "R"c Then						'**明細に対する処理**
Me.recalcBdDeHelper()
End If

Me.recalcPrcProcessing = False

End Sub


'**********************************************************************************
'* [機能] 再計算基本処理用のメソッド
'**********************************************************************************
Public Overrides Sub RecalcEd()


DebugSupportPrintForRecalcPrc("RecalcEd")

If Me.RecalcMode Then
If Not Me.notInRecalPrc Then
Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (RecalcEd)｣")
Else
If Me.DebugConfig Then
	CType(Me, FormBase).MsgBox("■ デバッグ支援情報: セントラル側でメソッド RecalcEd が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報")
End If
End If
End If

If Me.recalcPrcProcessing Then
Throw New WorkFrameException("43850,RecalcEd")
End If

Me.recalcPrcProcessing = True

If DOPL.CharAt(Me.modeChars.ToUpper, 4) = "R"c Then ' **エンドマークの明細に対する処理**
Me.recalcEdHelper()
End If

Me.recalcPrcProcessing = False


End Sub


'**********************************************************************************
'* [機能] 再計算基本処理用のメソッド
'**********************************************************************************
Public Overrides Sub RecalcEdDe()

DebugSupportPrintForRecalcPrc("RecalcEdDe")

If Me.RecalcMode Then
If Not Me.notInRecalPrc Then
Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (RecalcEdDe)｣")
Else
If Me.DebugConfig Then
	CType(Me, FormBase).MsgBox("■ デバッグ支援情報: セントラル側でメソッド RecalcEdDe が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報")
End If
End If
End If

If Me.recalcPrcProcessing Then
Throw New WorkFrameException("43860,RecalcEdDe")
End If

' Same rule for the end area: EBodyPx <= Px < TailPx, otherwise return without work.
If Not Me.Px >= Me.EBodyPx OrElse Not Me.Px < Me.TailPx Then
Exit Sub
End If

Me.recalcPrcProcessing = True

If DOPL.CharAt(Me.modeChars.ToUpper, 4) = "R"c Then ' エンドマークの明細に対する処理**
Me.recalcEdDeHelper()
End If

Me.recalcPrcProcessing = False


End Sub


'**********************************************************************************
'* [機能] 再計算基本処理用のメソッド
'**********************************************************************************
Public Overrides Sub RecalcTl()


DebugSupportPrintForRecalcPrc("RecalcTl")

If Me.RecalcMode Then
If Not Me.notInRecalPrc Then
Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (RecalcTl)｣")
Else
If Me.DebugConfig Then
	CType(Me, FormBase).MsgBox("■ デバッグ支援情報: セントラル側でメソッド RecalcTl が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報")
End If
End If
End If

If Me.recalcPrcProcessing Then
Throw New WorkFrameException("43870,RecalcTl")
End If

Me.recalcPrcProcessing = True

' The tail uses character 2, which sits between the header and body characters.
If DOPL.CharAt(Me.modeChars.ToUpper, 2) = "R"c Then   						'**テールに対する処理**
Me.recalcTlHelper()
End If

Me.recalcPrcProcessing = False


End Sub


'##########################################################################################
'# セントラル内部で使用する処理
'##########################################################################################

'**********************************************************************************
'* [機能] セントラル内で発生したエラー情報を更新する処理
'**********************************************************************************
Protected Friend Overrides Sub AddCentralException(ByVal pm_ex As Exception)

' Rewrites the message for display, reports it through p_RegisterCentralHookException, and adds it
' with the exception detail to the front of CentralHookException.
Dim posterMsg As String = String.Empty

Dim exMsg As String = pm_ex.Message
Dim displayMsg As String = pm_ex.Message

If exMsg Is Nothing Then
Else
' A message such as "43810,RecalcAll" is split only when every character before the first comma is
' a digit. The loop continues over digits, handles the comma, and leaves on any other character,
' so a message whose comma follows other text keeps its wording.
Dim imarker As Integer = DOPL.IndexOfText(pm_ex.Message, ",")

If imarker > 0 Then

Dim idx As Integer

For idx = 1 To imarker
	
	Select Case DOPL.MidChar(pm_ex.Message, idx)

	Case ","c

		posterMsg = " (" & DOPL.LeftText(pm_ex.Message, imarker - 1) & ")"
		exMsg = DOPL.MidText(pm_ex.Message, imarker + 1)

		' A remainder ending in the Japanese full stop is shown after a fixed prefix, without the
		' numeric code. Otherwise the remainder and the code in parentheses are wrapped into a
		' sentence.
		If exMsg.EndsWith("。") Then
			displayMsg = "セントラル側で発生した異常ですが､ " & exMsg
		Else
			displayMsg = "セントラル側で異常状態 " & _
			  exMsg & _
			  " が発生しました" & _
			  posterMsg & _
			  "。"
		End If

		Exit For

	Case "0"c To "9"c

	Case Else
		Exit For
	
	End Select

Next

End If

End If

' When p_RegisterCentralHookException returns 0, the message and detail are also written to the
' console.
If p_RegisterCentralHookException(3, pm_ex, (displayMsg & DOPL.NewLine & DOPL.ExceptionDetail(pm_ex))) = 0 Then
Console.WriteLine(displayMsg)
Console.WriteLine(DOPL.ExceptionDetail(pm_ex))
End If



displayMsg = displayMsg & _
DOPL.NewLine & _
DOPL.NewLine & _
DOPL.ExceptionDetail(pm_ex)

If Me.CentralHookException Is Nothing OrElse Me.CentralHookException.Length = 0 Then
Me.CentralHookException = displayMsg
Else
Me.CentralHookException = displayMsg & DOPL.NewLine & DOPL.NewLine & _
 Me.CentralHookException
End If

End Sub

'##########################################################################################
'# ユーティリティ処理
'##########################################################################################


'**********************************************************************************
'* [機能] パブリック変数を更新するメソッド
'**********************************************************************************
Protected Overrides Function pathAndName() As String

' Refreshes myPath and MyBinPath as a side effect and returns only the name.
Me.myPath = DOPL.GetMyPath()
Me.MyBinPath = DOPL.GetMyBinPath()

Dim myName As String = DOPL.GetMyName()

pathAndName = myName

End Function


'## フォームセットアップ関連

'**********************************************************************************
'* [機能] 画面の位置関係を検査するメソッド
'**********************************************************************************
Protected Overrides Sub checkByXY(ByVal reqGx As Integer, ByVal reqGy As Integer, ByVal sxMargin As Integer, ByVal syMargin As Integer, ByVal exMargin As Integer, ByVal eyMargin As Integer, ByVal txMargin As Integer, ByVal tyMargin As Integer)

' After syserCheck, TailPx must equal EBodyPx + EBodyV * (MaxEDe + 1). With EBodyPx 100, EBodyV 5
' and MaxEDe 3 that is 120; any other TailPx throws.
Me.syserCheck(exMargin, eyMargin, txMargin, tyMargin)

If Me.TailPx <> Me.EBodyPx + Me.EBodyV * (Me.MaxEDe + 1) Then
Throw New WorkFrameException("81795,nj")
End If

End Sub

'## リモート側主導モード関連処理

'**********************************************************************************
'* [機能] WindowsForm の場合に必須の処理をもつメソッド
'**********************************************************************************
Protected Sub InitFreeze(ByVal pm_centralLeadInitFreeze As Boolean)


' Stores the flag as a Boolean answer (code 3), marks the request complete and enables reqPeerTx.
' It must run before any central-lead question is sent.
Me.SetPreparingCode(pm_centralLeadInitFreeze)

Me.p_requestCompleted = True
Me.p_RemoteHelperSetupFlag = True

End Sub


'# シリアライズ/デシリアライズ関連の処理

'**********************************************************************************
'* [機能] FormBase の状態を復元するメソッド (セントラル側)
'**********************************************************************************
Friend Overrides Sub DeSerializePostHelper(ByVal code As Byte, ByVal dataReader As System.IO.BinaryReader, ByVal downstream As System.IO.MemoryStream)


' Codes 62 and 63 are accepted only on the instance whose FormBaseId is -1.
Select Case code

Case 62, 63

If Me.FormBaseId <> -1 Then
Throw New WorkFrameException("76811,DeSerializePostHelper")
End If

End Select


' Records this instance as the base's current FormBase before decoding; invokeLocalHelper compares
' against it later.
baseFB.CurrentFormBaseId = Me.FormBaseId
baseFB.CurrentFormBase = Me


Select Case code

Case 61

Throw New WorkFrameException("76815,DeSerializePostHelper")

Case 63

' Code 63 builds a new FormBase. It is created by instance name from the informed assembly and
' attached under a parent. Its id is checked against the one getTargetFB decoded, then it is
' initialized from the rest of downstream and fully deserialized. Finally it receives the same
' assembly, so it can create instances in turn.
If Me.p_assemblyCnt Is Nothing Then
Throw New WorkFrameException("｢アセンブリが見つからないか､ またはロードエラーです｣")
End If

Dim aInstance As FormBase = _
 CType(p_assemblyCnt.CreateInstance(Me.p_DeSerialize_AssemblyInstanceName), FormBase)

If aInstance Is Nothing Then
Throw New WorkFrameException("｢インスタンス """ & Me.p_DeSerialize_AssemblyInstanceName & """ の作成ができません｣")
End If

' Wire value 0 gives -1, which attaches to the base. Wire value 3 gives 2, the descendant with
' bfbId 2. Any other negative result throws.
Me.p_DeSerialize_ParentFormBaseId = DeSerializeInt16(dataReader) - 1

If Me.p_DeSerialize_ParentFormBaseId >= 0 Then
aInstance.setParentFB(Me.findDescendant(Me.p_DeSerialize_ParentFormBaseId).BFB)
ElseIf Me.p_DeSerialize_ParentFormBaseId = -1 Then
aInstance.setParentFB(Me.baseFB)
Else
Throw New WorkFrameException("76816,DeSerializePostHelper")
End If

If aInstance.FormBaseId <> Me.p_DeSerialize_FormBaseId Then
Throw New WorkFrameException("76814,DeSerializePostHelper")
End If

Dim errMsg As String = aInstance.VerifyAndInitialize(downstream)

If Not errMsg Is Nothing AndAlso errMsg.Length <> 0 Then
Throw New WorkFrameException("｢インスタンス '" & Me.p_DeSerialize_AssemblyInstanceName & "' の VerifyAndInitialize でエラー (" & errMsg & ")｣")
End If

aInstance.DeSerializeMain()
aInstance.InformAssembly(Me.p_assemblyCnt)

Case 62

' Hook codes arrive through DeSerializePrepareInt16, scaled by 100: 23 becomes 2300, which matches
' the cases in InvokeHookMethod.
Me.p_hookMethodCode = DeSerializePrepareInt16(dataReader)

Case 64

Me.p_hookMethodCode = DeSerializePrepareInt16(dataReader)

Case 11

Me.p_hookMethodCode = DeSerializePrepareInt16(dataReader)

Case 12

Me.p_hookMethodCode = DeSerializePrepareInt16(dataReader)
Me.p_requestShortArg = DeSerializeSmallInt(dataReader)
Me.p_requestString = DeSerializeString(dataReader)

Case 16

Me.p_hookMethodCode = DeSerializePrepareInt16(dataReader)
Me.p_requestPx = DeSerializeInt32(dataReader)
Me.p_requestFlag = DeSerializeBoolean(dataReader)
Me.p_MVF_direction = DeSerializeSmallInt(dataReader)

Case 13

Me.p_hookMethodCode = DeSerializePrepareInt16(dataReader)
Me.p_requestShortArg = DeSerializeSmallInt(dataReader)
Me.p_requestBoolean = DeSerializeBoolean(dataReader)

Case 17

Me.p_hookMethodCode = DeSerializePrepareInt16(dataReader)
Me.p_requestPx = DeSerializeInt32(dataReader)

Case 14

Me.p_hookMethodCode = DeSerializePrepareInt16(dataReader)
Me.p_requestBoolean = DeSerializeBoolean(dataReader)

Case 15

Me.p_hookMethodCode = DeSerializePrepareInt16(dataReader)
Me.p_requestShortArg = DeSerializeSmallInt(dataReader)
Me.p_requestObject = DeSerialize(dataReader)

Case 71

Me.p_requestShortArg = DeSerializeSmallInt(dataReader)

Case 72

' Code 72 carries a kicker that picks the operation in formBaseOnMsgHelper, plus a line number and
' move arguments. Code 74 reads the same values except the move type.
Me.p_RemoteHelpKicker = DeSerializeByte(dataReader)
Me.p_requestLineno = DeSerializeSmallInt(dataReader)
Me.p_requestFlag = DeSerializeBoolean(dataReader)
Me.p_MVF_direction = DeSerializeSmallInt(dataReader)
Me.p_MVF_type = DeSerializeInt16(dataReader)

Case 73

Me.p_requestBoolean = DeSerializeBoolean(dataReader)

Case 74

Me.p_RemoteHelpKicker = DeSerializeByte(dataReader)
Me.p_requestLineno = DeSerializeSmallInt(dataReader)
Me.p_requestFlag = DeSerializeBoolean(dataReader)
Me.p_MVF_direction = DeSerializeSmallInt(dataReader)

If FormLclCnt.enableDebugPrint Then
DOPL.DebugPrint("  recalcingBunch=" & DOPL.IntToStr(CInt(Me.p_RemoteHelpKicker)))
End If

If FormLclCnt.enableDebugPrint Then
DOPL.DebugPrint("  *(lineno)=" & DOPL.IntToStr(CInt(Me.p_requestLineno)))
End If

Case 66

Me.p_SxNavigateRequest_masterWindowTitle = DeSerializeString(dataReader)

Case 82

' Codes 82 to 86 are replies to questions. Each starts with the remote's ended flag, then the
' answer: the next line number for 82, the message box response for 83, the local helper result
' for 84, and nothing more for 85 and 86.
Me.p_centralLeadEnded = DeSerializeBoolean(dataReader)
Me.p_getLineByFieldHelper_nextLineno = DeSerializeInt16(dataReader)

Case 83

Me.p_centralLeadEnded = DeSerializeBoolean(dataReader)
Me.strResponse = DeSerializeBoolean(dataReader)

Case 84

Me.p_centralLeadEnded = DeSerializeBoolean(dataReader)
Me.p_lclHelperResult = DeSerialize(dataReader)

Case 85

Me.p_centralLeadEnded = DeSerializeBoolean(dataReader)

Case 86

Me.p_centralLeadEnded = DeSerializeBoolean(dataReader)

Case Else
Throw New WorkFrameException("76817,DeSerializePostHelper")

End Select


' Every byte of downstream must have been consumed; trailing data throws.
If DOPL.StreamPosition(downstream) <> DOPL.StreamLength(downstream) Then
Throw New WorkFrameException("76819,DeSerializePostHelper")
End If

End Sub

Private Function DeSerializePrepareInt16(ByVal dataReader As System.IO.BinaryReader) As Short
    ' Scales by 100 and narrows to Short, so 23 becomes 2300. An input above 327 exceeds
    ' Short.MaxValue, and CShort throws OverflowException.
    Dim rValue As Short = CShort(DeSerializePrepareInteger(dataReader) * 100)
Return rValue
End Function

'**********************************************************************************
'* [機能] FormBase の状態を保存するメソッド (セントラル側)
'**********************************************************************************
Friend Overrides Sub SerializePostHelper(ByVal code As Byte, ByVal dataWriter As System.IO.BinaryWriter)


' Code 61 throws. For other codes the accumulated CentralHookException is written and then
' emptied, so each error is sent once.
If code = 61 Then
Throw New WorkFrameException("83810,SerializeLclCnt")
End If

SerializeString(dataWriter, Me.CentralHookException)
Me.CentralHookException = String.Empty

End Sub

Friend Overrides Sub SerializePostHelperRemote(ByVal code As Byte, ByVal dataWriter As System.IO.BinaryWriter)


Select Case code

Case 88, 89, 90, 91

' The preparing code is written plus 1, so -1 (no answer) goes out as 0. A payload follows only
' for codes 1, 4, 10, 3 and 20; codes 11 and 21 stand for a Nothing string or object and carry no
' payload. For example, SetPreparingCode(True) writes 4 followed by the Boolean.
SerializeInt16(dataWriter, CShort(Me.p_preparingCode + 1))

Select Case Me.p_preparingCode

Case 1

SerializeInteger(dataWriter, Me.p_preparingInteger)

Case 4

SerializeNumber(dataWriter, Me.p_preparingNumber)

Case 10

SerializeString(dataWriter, Me.p_preparingString)

Case 11

Case 3

SerializeBoolean(dataWriter, Me.p_preparingBoolean)

Case -1

Case 21

Case 20

SerializePrepare(dataWriter, Me.p_preparingObject)

Case Else
Throw New WorkFrameException("76886,SerializePostHelper")

End Select

Case 92

' Codes 92 to 96 are the questions raised inside hooks. 92 sends field name, line and target for
' getLineByFieldHelper, 93 the message for ResponseFromLocal, and 94 the key field id plus 1 and
' the object for invokeLocal. 95 and 96 send the rsEditableChange and rsVisibleChange arguments.
SerializeString(dataWriter, Me.p_getLineByField_fieldName)
SerializeInt32(dataWriter, Me.p_getLineByField_lineno)
SerializeString(dataWriter, Me.p_getLineByField_targetName)

Case 93

SerializeString(dataWriter, Me.p_localHelperMessage)

Case 94

SerializeInt32(dataWriter, Me.p_lclHelperKeyFieldId + 1)
SerializePrepare(dataWriter, Me.p_lclHelperObject)

Case 95

SerializeBoolean(dataWriter, Me.p_rsEditableChange_displayOrNot)

Case 96

SerializeByte(dataWriter, Me.p_rsVisibleChange_kicker)
SerializeInt32(dataWriter, Me.p_rsVisibleChange_fieldId)

Case Else
Throw New WorkFrameException("76887,SerializePostHelper")

End Select


' Only a 91 reply drains the pending extended message; 88 to 90 leave it pending for a later 91
' reply.
If Me.p_extendedMessagePending AndAlso code = 91 Then

Me.p_extendedMessagePending = False

SerializePrepare(dataWriter, Me.p_SxSyncProcessError_ExtendedMessage)

End If

' z_preparingState is written after the answer and then reset to 0, so a state set by a hook
' reaches at most one reply.
SerializeInt16(dataWriter, Me.z_preparingState)
Me.z_preparingState = 0

If Me.p_SessionId >= 0 Then
SerializeFooterMark(dataWriter, Me.p_SessionId)
End If

End Sub

'**********************************************************************************
'* [機能] 返答用の準備コードを設定するメソッド
'**********************************************************************************
Friend Sub ClearPreparingCode()

' Code -1 means no answer. formBaseOnMsgHelper calls this before dispatching, so a handler that
' sets nothing replies with code 0.
Me.p_preparingCode = -1

End Sub

Friend Sub SetPreparingCode(ByVal pm_preparingInteger As Integer)

Me.p_preparingCode = 1
Me.p_preparingInteger = pm_preparingInteger

End Sub

Friend Sub SetPreparingCode(ByVal pm_preparingBoolean As Boolean)

Me.p_preparingCode = 3
Me.p_preparingBoolean = pm_preparingBoolean

End Sub

Friend Sub SetPreparingCode(ByVal pm_preparingString As String)

' A Nothing string is recorded as code 11, and p_preparingString keeps its old value because code
' 11 sends no payload.
If pm_preparingString Is Nothing Then
Me.p_preparingCode = 11
Else
Me.p_preparingCode = 10
Me.p_preparingString = pm_preparingString
End If

End Sub

Friend Sub SetPreparingObject(ByVal pm_preparingObject As Object)

' Same rule for objects: Nothing becomes code 21 with no payload, anything else code 20.
If pm_preparingObject Is Nothing Then
Me.p_preparingCode = 21
Else
Me.p_preparingCode = 20
Me.p_preparingObject = pm_preparingObject
End If

End Sub


'# データ授受の基本処理 (セントラル側主導モード/リモート側主導モード) ----------------------------------

'**********************************************************************************
'* [機能] リモート側からの要求を処理するメソッド
'**********************************************************************************
Public Function request(ByVal pm_RequestCode As Byte, ByVal pm_upStream As System.IO.MemoryStream) As Byte()

' For callers without a session: passes -1, so no footer mark is written.
If Me.Prohibited Then
request = Nothing
Else
request = request(pm_RequestCode, pm_upStream, -1)
End If

End Function

Public Function request(ByVal pm_RequestCode As Byte, ByVal pm_upStream As System.IO.MemoryStream, ByVal pm_SessionId As Integer) As Byte()

If Me.Prohibited Then
request = Nothing
Exit Function
End If

DebugSupportPrintForRequest("request")

' p_requestCompleted stays False while the request is served. It is set True on each return path
' and before each explicit throw in this method.
Me.p_requestCompleted = False

' Only the base FormBase, which has no parent and whose baseFB is itself, may receive requests.
' This also makes Me the same monitor object that the helper thread locks as Me.baseFB.
If Not Me.parentFB Is Nothing Then
Me.p_requestCompleted = True
Throw New WorkFrameException("676403,request")
End If

If Not Me.baseFB Is Me Then
Me.p_requestCompleted = True
Throw New WorkFrameException("676404,request")
End If

Me.p_SessionId = pm_SessionId

Dim targetFB As FormBase

' In central-lead mode, code 62 first stops the helper thread and then, like 64, is served
' synchronously on this thread.
If Me.p_CentralLead AndAlso pm_RequestCode = 62 Then

KillThread()

Me.p_RemoteHelperDownBinaryReader = New System.IO.BinaryReader(pm_upStream)
targetFB = getTargetFB(pm_RequestCode, Me.p_RemoteHelperDownBinaryReader)

Me.CurrentFormBaseId = targetFB.FormBaseId
Me.CurrentFormBase = targetFB
Me.CentralLeadResponse = False
Me.RequestResponseCode = pm_RequestCode

Dim initReplyBytes As Byte() = targetFB.formBaseOnMsgHelper(pm_RequestCode, pm_upStream, Me.p_RemoteHelperDownBinaryReader)

Me.p_requestCompleted = True
request = initReplyBytes

ElseIf Me.p_CentralLead AndAlso pm_RequestCode = 64 Then

Me.p_RemoteHelperDownBinaryReader = New System.IO.BinaryReader(pm_upStream)
targetFB = getTargetFB(pm_RequestCode, Me.p_RemoteHelperDownBinaryReader)

Me.CurrentFormBaseId = targetFB.FormBaseId
Me.CurrentFormBase = targetFB
Me.CentralLeadResponse = False
Me.RequestResponseCode = pm_RequestCode

Dim restoreReplyBytes As Byte() = targetFB.formBaseOnMsgHelper(pm_RequestCode, pm_upStream, Me.p_RemoteHelperDownBinaryReader)

Me.p_requestCompleted = True
request = restoreReplyBytes

ElseIf Me.p_CentralLead AndAlso Not Me.p_RemoteHelperThreadDone Then

' The helper thread is created on the first threaded request and reused afterwards; it loops
' forever waiting for p_RxActivated.
If Me.p_RemoteHelperThread Is Nothing Then
Dim threadStart As New System.Threading.ThreadStart(AddressOf RemoteHelperThreadProc)
Me.p_RemoteHelperThread = New System.Threading.Thread(threadStart)
Me.p_RemoteHelperThread.Start()
End If

Select Case pm_RequestCode

' Codes 82 to 86 are accepted only while the matching question state is set: 82 for
' p_TxWaitingAnother through 86 for p_TxWaitingAnother5. The reply is handed over as
' p_RxResponseReady, and reqPeerTx on the helper thread picks it up. A reply that does not match
' throws.
Case 82

SyncLock Me
	If Me.p_RxTxRequagementCode = p_TxWaitingAnother Then
		Me.p_RemoteHelpRequisiteCode = pm_RequestCode
		Me.p_RemoteHelperUpStream = pm_upStream
		Me.p_RemoteHelperDownBinaryReader = New System.IO.BinaryReader(pm_upStream)
		Me.p_RxTxRequagementCode = p_RxResponseReady
		Monitor.Pulse(Me)
	Else
		Me.p_requestCompleted = True
		Throw New WorkFrameException("676405,request")
	End If
End SyncLock

Case 83

SyncLock Me
	If Me.p_RxTxRequagementCode = p_TxWaitingAnother2 Then
		Me.p_RemoteHelpRequisiteCode = pm_RequestCode
		Me.p_RemoteHelperUpStream = pm_upStream
		Me.p_RemoteHelperDownBinaryReader = New System.IO.BinaryReader(pm_upStream)
		Me.p_RxTxRequagementCode = p_RxResponseReady
		Monitor.Pulse(Me)
	Else
		Me.p_requestCompleted = True
		Throw New WorkFrameException("676410,request")
	End If
End SyncLock

Case 84

SyncLock Me
	If Me.p_RxTxRequagementCode = p_TxWaitingAnother3 Then
		Me.p_RemoteHelpRequisiteCode = pm_RequestCode
		Me.p_RemoteHelperUpStream = pm_upStream
		Me.p_RemoteHelperDownBinaryReader = New System.IO.BinaryReader(pm_upStream)
		Me.p_RxTxRequagementCode = p_RxResponseReady
		Monitor.Pulse(Me)
	Else
		Me.p_requestCompleted = True
		Throw New WorkFrameException("676415,request")
	End If
End SyncLock

Case 85

SyncLock Me
	If Me.p_RxTxRequagementCode = p_TxWaitingAnother4 Then
		Me.p_RemoteHelpRequisiteCode = pm_RequestCode
		Me.p_RemoteHelperUpStream = pm_upStream
		Me.p_RemoteHelperDownBinaryReader = New System.IO.BinaryReader(pm_upStream)
		Me.p_RxTxRequagementCode = p_RxResponseReady
		Monitor.Pulse(Me)
	Else
		Me.p_requestCompleted = True
		Throw New WorkFrameException("676420,request")
	End If
End SyncLock

Case 86

SyncLock Me
	If Me.p_RxTxRequagementCode = p_TxWaitingAnother5 Then
		Me.p_RemoteHelpRequisiteCode = pm_RequestCode
		Me.p_RemoteHelperUpStream = pm_upStream
		Me.p_RemoteHelperDownBinaryReader = New System.IO.BinaryReader(pm_upStream)
		Me.p_RxTxRequagementCode = p_RxResponseReady
		Monitor.Pulse(Me)
	Else
		Me.p_requestCompleted = True
		Throw New WorkFrameException("676425,request")
	End If
End SyncLock

Case Else

' Any other code starts new work and requires the idle state p_RxWaiting. While earlier work or a
' question is still pending, such a request throws.
SyncLock Me
	If Me.p_RxTxRequagementCode = p_RxWaiting Then
		Me.p_RemoteHelpRequisiteCode = pm_RequestCode
		Me.p_RemoteHelperUpStream = pm_upStream
		Me.p_RemoteHelperDownBinaryReader = New System.IO.BinaryReader(pm_upStream)
		Me.p_RxTxRequagementCode = p_RxActivated
		Monitor.Pulse(Me)
	Else
		Me.p_requestCompleted = True
		Throw New WorkFrameException("676430,request")
	End If
End SyncLock

End Select

Dim reachedCode As Integer = 0
Dim waitingFlag As Boolean = True

' Blocks until the helper thread either finishes (p_RxPause, reset here to p_RxWaiting) or stops
' on a question (a p_TxWaitingAnother value, left in place so the next 82 to 86 request can match
' it). Monitor.Wait releases the lock so the helper can change the state.
While waitingFlag

SyncLock Me

	Select Case Me.p_RxTxRequagementCode

	Case p_RxPause
		reachedCode = Me.p_RxTxRequagementCode
		Me.p_RxTxRequagementCode = p_RxWaiting
		waitingFlag = False

	Case p_TxWaitingAnother, p_TxWaitingAnother2, p_TxWaitingAnother3, p_TxWaitingAnother4, p_TxWaitingAnother5
		reachedCode = Me.p_RxTxRequagementCode
		waitingFlag = False

	Case Else
		Monitor.Wait(Me)

	End Select

End SyncLock

End While

' Finished work returns the helper's reply with CentralLeadResponse False.
If reachedCode = p_RxPause Then

Me.p_requestCompleted = True
Me.CentralLeadResponse = False
Me.RequestResponseCode = pm_RequestCode
request = Me.p_RemoteHelpReplyBytes

Else

' A pending question is returned instead of a result. The FormBase that asked serializes code 92
' to 96, and the reply is flagged CentralLeadResponse True. While that state holds, request
' accepts only the matching 82 to 86 code.
Dim peerMemStream As New System.IO.MemoryStream(1024)
Dim peerWriter As New System.IO.BinaryWriter(peerMemStream)

Select Case reachedCode
Case p_TxWaitingAnother
	Me.p_lclHelperContactFB.SerializeCentralAnswer(92, peerWriter)
Case p_TxWaitingAnother2
	Me.p_lclHelperContactFB.SerializeCentralAnswer(93, peerWriter)
Case p_TxWaitingAnother3
	Me.p_lclHelperContactFB.SerializeCentralAnswer(94, peerWriter)
Case p_TxWaitingAnother4
	Me.p_lclHelperContactFB.SerializeCentralAnswer(95, peerWriter)
Case p_TxWaitingAnother5
	Me.p_lclHelperContactFB.SerializeCentralAnswer(96, peerWriter)
Case Else
	Me.p_requestCompleted = True
	Throw New WorkFrameException("676435,request")
End Select

peerWriter.Close()

Me.p_requestCompleted = True
Me.CentralLeadResponse = True
Me.RequestResponseCode = pm_RequestCode
request = peerMemStream.ToArray

End If

Else

' Outside central-lead mode, or after KillThread, every code is decoded and run synchronously on
' the calling thread.
Me.p_RemoteHelperDownBinaryReader = New System.IO.BinaryReader(pm_upStream)
targetFB = getTargetFB(pm_RequestCode, Me.p_RemoteHelperDownBinaryReader)

Me.CentralLeadResponse = False
Me.RequestResponseCode = pm_RequestCode

Dim replyBytes As Byte() = targetFB.formBaseOnMsgHelper(pm_RequestCode, pm_upStream, Me.p_RemoteHelperDownBinaryReader)

Me.p_requestCompleted = True
request = replyBytes

End If

End Function


'**********************************************************************************
'* [機能] リモート側主導モード時のデータ授受制御を行うスレッドの処理
'**********************************************************************************
Private Sub RemoteHelperThreadProc()

' Runs forever on the helper thread: wait for p_RxActivated, run the request on its target,
' publish the reply and set p_RxPause. While the hook runs, reqPeerTx may move the state away and
' back, but it is p_RxActivated again when formBaseOnMsgHelper returns.
Do

Dim waitingFlag As Boolean = True
Dim targetFB As FormBase

While waitingFlag
SyncLock Me.baseFB
	If Me.baseFB.p_RxTxRequagementCode = p_RxActivated Then
		waitingFlag = False
	Else
		Monitor.Wait(Me.baseFB)
	End If
End SyncLock
End While

' Code 65 carries no FormBase id and always targets the base.
If Me.baseFB.p_RemoteHelpRequisiteCode = 65 Then
targetFB = Me
Else
targetFB = getTargetFB(Me.baseFB.p_RemoteHelpRequisiteCode, Me.baseFB.p_RemoteHelperDownBinaryReader)
End If

Me.baseFB.CurrentFormBaseId = targetFB.FormBaseId
Me.baseFB.CurrentFormBase = targetFB
Me.baseFB.CentralLeadResponse = False
Me.baseFB.RequestResponseCode = Me.baseFB.p_RemoteHelpRequisiteCode

Me.baseFB.p_RemoteHelpReplyBytes = targetFB.formBaseOnMsgHelper(Me.baseFB.p_RemoteHelpRequisiteCode, Me.baseFB.p_RemoteHelperUpStream, Me.baseFB.p_RemoteHelperDownBinaryReader)

SyncLock Me.baseFB
Me.baseFB.p_RxTxRequagementCode = p_RxPause
Monitor.Pulse(Me.baseFB)
End SyncLock

Loop

End Sub


'**********************************************************************************
'* [機能] リモート側主導モード時の画面越しのデータ授受処理
'**********************************************************************************
Friend Overrides Function getLineByFieldHelper(ByVal fieldName As String, ByVal lineno As Integer, ByVal targetName As String) As Integer


' Stores the arguments and sends them as question 92 through reqPeerTx. It returns the line number
' that reply 82 stored in p_getLineByFieldHelper_nextLineno.
Me.p_getLineByField_fieldName = fieldName
Me.p_getLineByField_lineno = lineno
Me.p_getLineByField_targetName = targetName

Me.baseFB.CentralLeadResponse = True
Me.baseFB.RequestResponseCode = 92

reqPeerTx(p_TxWaitingAnother)

getLineByFieldHelper = Me.p_getLineByFieldHelper_nextLineno

End Function


'**********************************************************************************
'* [機能] リモート側主導モード時の Editable プロパティ変更
'**********************************************************************************
Friend Overrides Sub rsEditableChange(ByVal value As Boolean)


' Sent as question 95; returns once reply 85 has been decoded.
Me.p_rsEditableChange_displayOrNot = value

Me.baseFB.CentralLeadResponse = True
Me.baseFB.RequestResponseCode = 95

reqPeerTx(p_TxWaitingAnother4)


End Sub


'**********************************************************************************
'* [機能] リモート側主導モード時の Visible プロパティ変更
'**********************************************************************************
Friend Overrides Sub rsVisibleChange(ByVal kicker As Byte, ByVal pm_fieldId As Integer)


' Sent as question 96; returns once reply 86 has been decoded.
Me.p_rsVisibleChange_kicker = kicker
Me.p_rsVisibleChange_fieldId = pm_fieldId

Me.baseFB.CentralLeadResponse = True
Me.baseFB.RequestResponseCode = 96

reqPeerTx(p_TxWaitingAnother5)

End Sub


'**********************************************************************************
'* [機能] セントラル側主導のリモート処理
'*  (下請けメソッド)
'**********************************************************************************
Private Sub reqPeerTx(ByVal pm_targetCallTime As Integer)


' Runs on the helper thread inside a hook. Decoding the reply goes through formBaseOnMsgHelper,
' which recomputes De and De2 from Px. So both are saved here and restored at the end, with PxDe
' and PxEDe recomputed from them.
Dim savedDe As Integer = Me.De
Dim savedDe2 As Integer = Me.De2

If Not Me.p_CentralLead Then
Throw New WorkFrameException("｢セントラル側主導機能が使用できません (LocalHelper)｣")
End If

If Not Me.p_RemoteHelperSetupFlag Then
Throw New WorkFrameException("｢セントラル側主導機能のセットアップが未完 (LocalHelper)｣")
End If

If Me.p_centralLeadEnded Then
Throw New WorkFrameException("｢すでに終了処理を実施中なので､ このメソッドは使用できません (LocalHelper)｣")
End If

Me.SetSaveAreaState(False)

Dim pcnt As FormBase = Me.baseFB

SyncLock pcnt

' A question can be raised only while the helper owns a request (p_RxActivated). This FormBase is
' recorded as the one that asked, and the state becomes the question value, which wakes the
' request thread waiting in request.
If Me.baseFB.p_RxTxRequagementCode = p_RxActivated Then
Me.baseFB.p_lclHelperContactFB = Me
Me.baseFB.p_RxTxRequagementCode = pm_targetCallTime
Monitor.Pulse(Me.baseFB)
Else
Throw New WorkFrameException("676450,LocalHelper")
End If

End SyncLock

Dim GIVE_A_RETRY_FLAG As Boolean = True

' Waits while the state still equals the question value. p_RxResponseReady means reply 82 to 86
' has arrived, and the state goes back to p_RxActivated; any other state throws.
While GIVE_A_RETRY_FLAG

Dim pcnt2 As FormBase = Me.baseFB

SyncLock pcnt2

If Me.baseFB.p_RxTxRequagementCode = p_RxResponseReady Then
	GIVE_A_RETRY_FLAG = False
	Me.baseFB.p_RxTxRequagementCode = p_RxActivated
ElseIf Me.baseFB.p_RxTxRequagementCode = pm_targetCallTime Then
	Monitor.Wait(Me.baseFB)
Else
	Throw New WorkFrameException("676460,LocalHelper")
End If

End SyncLock

End While

' Decodes the reply on the FormBase it addresses. For 82 to 86, formBaseOnMsgHelper returns
' Nothing after decoding, so any byte array here, such as the error reply built in its Catch
' block, throws.
Dim reqLocalTxFormBase As FormBase = Me.getTargetFB(Me.baseFB.p_RemoteHelpRequisiteCode, Me.baseFB.p_RemoteHelperDownBinaryReader)

Me.p_SessionId = -1

    Me.baseFB.CurrentFormBaseId = reqLocalTxFormBase.FormBaseId
    Me.baseFB.CurrentFormBase = reqLocalTxFormBase

    Dim reqLocalTxReplyBytes As Byte() = reqLocalTxFormBase.formBaseOnMsgHelper(Me.baseFB.p_RemoteHelpRequisiteCode, Me.baseFB.p_RemoteHelperUpStream, Me.baseFB.p_RemoteHelperDownBinaryReader)

If reqLocalTxReplyBytes Is Nothing Then
Else
Throw New WorkFrameException("676470,LocalHelper")
End If

Me.De = savedDe
Me.De2 = savedDe2
Me.PxDe = Me.BodyV * Me.De
Me.PxEDe = Me.EBodyV * Me.De

End Sub


'######################################################################################################
'# 非同期メソッド・ヘルパー・スレッド制御関連処理
'######################################################################################################

'**********************************************************************************
'* [機能] リモート側主導モード時のデータ授受制御を行うスレッドを停止するメソッド
'**********************************************************************************
Public Sub KillThread()

' Aborts the helper thread once and marks it done on the base. Exceptions from Abort are only
' printed, and in that case p_RemoteHelperThreadDone stays False.
If Not Me.baseFB.p_RemoteHelperThread Is Nothing Then
If Not Me.baseFB.p_RemoteHelperThreadDone Then
Try
	Me.baseFB.p_RemoteHelperThread.Abort()
	Me.baseFB.p_RemoteHelperThreadDone = True
Catch aException As Exception
	DOPL.DebugPrint(aException.ToString)
End Try
End If
End If

End Sub


'******************************************************************************************************
'*** リモート側主導モード関連処理  
'******************************************************************************************************

'**********************************************************************************
'* [機能] FormBase オブジェクトを識別するメソッド
'**********************************************************************************
Private Function getTargetFB(ByVal requisiteCode As Byte, ByVal DownBinaryReader As System.IO.BinaryReader) As FormBase


' Code 63 places the assembly id and instance name before the FormBase id, so they are read first.
' The id is read as the wire value minus 1 for every code except 65, which has no id and keeps -1.
If requisiteCode = 63 Then
Me.p_DeSerialize_AssemblyId = DeSerializeString(DownBinaryReader)
Me.p_DeSerialize_AssemblyInstanceName = DeSerializeString(DownBinaryReader)
End If

Me.p_DeSerialize_FormBaseId = -1

If requisiteCode <> 65 Then
Me.p_DeSerialize_FormBaseId = DeSerializeInt16(DownBinaryReader) - 1
End If


' ### デバッグ支援
If FormLclCnt.enableDebugPrint Then
DOPL.DebugPrint("  FormBaseId=" & DOPL.IntToStr(Me.FormBaseId))
End If

Dim targetFB As FormBase

' Id -1 and code 63 both target this instance, and for codes other than 63 and 65 this branch also
' requires Me.FormBaseId to be -1. Any other id must name an entry in the base's descendant list
' that has a BFB with a matching FormBaseId, or it throws. Example: wire 1 gives id 0, which is
' looked up with findDescendant(0).
If Me.p_DeSerialize_FormBaseId = -1 OrElse requisiteCode = 63 Then

targetFB = Me

Select Case requisiteCode

Case 61

Throw New WorkFrameException("576402,getTargetFB")

Case 63, 65
Case Else

If Not Me.p_DeSerialize_FormBaseId = targetFB.FormBaseId Then
	Throw New WorkFrameException("576405,getTargetFB")
End If

End Select

ElseIf Not Me.findDescendant(Me.p_DeSerialize_FormBaseId) Is Nothing AndAlso Not Me.findDescendant(Me.p_DeSerialize_FormBaseId).BFB Is Nothing Then

targetFB = Me.findDescendant(Me.p_DeSerialize_FormBaseId).BFB

If Not Me.p_DeSerialize_FormBaseId = targetFB.FormBaseId Then

Throw New WorkFrameException("576415,getTargetFB")

End If

Else

Throw New WorkFrameException("576425,getTargetFB")

End If

getTargetFB = targetFB

End Function

'**********************************************************************************
'* [機能] ファンクション・コードに対応するヘルパーを実行するメソッド
'*  (下請けメソッド)
'**********************************************************************************
Friend Function formBaseOnMsgHelper(ByVal requisiteCode As Byte, ByVal UpStream As System.IO.MemoryStream, ByVal DownBinaryReader As System.IO.BinaryReader) As Byte()


' ##### 一時的にウェイトを挿入するためのコード (ここから）
    If DelayForTest <> 0 Then
        System.Threading.Thread.Sleep(DelayForTest)
    End If
' ##### 一時的にウェイトを挿入するためのコード (ここまで）


Me.z_preparingState = 0

Dim remoteMemStream As System.IO.MemoryStream
Dim sessionMsgBytes As Byte()

Try

Dim remoteWriter As BinaryWriter

' Code 65 resets the line values to zero and reads the whole state with DeSerializeMain, bypassing
' the code-specific decoding.
If requisiteCode = 65 Then

Me.De = 0
Me.De2 = -1
Me.PxDe = 0
Me.PxEDe = 0
Me.Qx = 0

Me.SetSaveAreaState(True)

Me.DeSerializeMain()

Else

' Closing the reader also closes UpStream, since a BinaryReader closes its stream by default.
Me.DeSerializePrepare(requisiteCode, UpStream, DownBinaryReader)
DownBinaryReader.Close()

If requisiteCode <> 63 Then


' Derives the line from Px. Px -1, the header and the area from TailPx up to PrpC all give De 0
' and De2 -1. In the body, De comes from (Px - BodyPx) \ BodyV: BodyPx 40, BodyV 8 and Px 57 give
' 17 \ 8 = 2. The end area uses EBodyPx and EBodyV the same way. Px at or beyond PrpC leaves De as
' it was.
If Me.Px = -1 Then 
	Me.De = 0
	Me.De2 = -1
	Me.PxDe = 0
	Me.PxEDe = 0
ElseIf Me.Px < Me.BodyPx Then '# 0 <= Px < BodyPx の範囲

	Me.De = 0
	Me.De2 = -1
	Me.PxDe = 0
	Me.PxEDe = 0

ElseIf Me.Px < Me.EBodyPx Then '# BodyPx <= Px < EBodyPx の範囲

	Me.changeDeHD((Me.Px - Me.BodyPx) \ Me.BodyV)

ElseIf Me.Px < Me.TailPx Then '# EBodyPx <= Px < TailPx の範囲

	Me.changeDeHD((Me.Px - Me.EBodyPx) \ Me.EBodyV)

ElseIf Me.Px < Me.PrpC Then '# TailPx <= Px < PrpC の範囲

	Me.De = 0
	Me.De2 = -1
	Me.PxDe = 0
	Me.PxEDe = 0

End If

Me.Qx = Me.getFieldId(Me.Px)

End If

' For codes below 19 the hook code is added: request 11 with hook 2300 gives 2311. From 19 upward
' the request code is used unchanged.
If requisiteCode < 19 Then
	baseFB.RequestResponseCode = requisiteCode + Me.p_hookMethodCode
Else
	baseFB.RequestResponseCode = requisiteCode
End If

Me.SetSaveAreaState(True)
Me.ClearPreparingCode()


Select Case requisiteCode
	
Case 61

	Throw New WorkFrameException("576435,requestHelper")

Case 63

' Code 63 already did its work in DeSerializePostHelper.
Case 11, 12, 13, 14, 15, 16, 17, 62, 64

	Me.InvokeHookMethod()
	
Case 71

	' p_requestShortArg packs two flags: 0 sets neither, 1 only fcr, 2 only fct, 3 both.
	Dim fct As Boolean = Me.p_requestShortArg >= 2
	Dim fcr As Boolean = Me.p_requestShortArg Mod 2 = 1

	Me.CompletionRepeat(fct, fcr)
	
Case 72

	' Kickers 2 and 3 move a field on the given line inside GetLineByF and EndGetLineByF; 12
	' undoes the edit and 13 refreshes the display buffer.
	Select Case Me.p_RemoteHelpKicker

	Case 2
		Me.GetLineByF(Me.p_requestLineno)
		Me.MoveFieldToR(Me.p_MVF_type, Me.p_MVF_direction)
		Me.EndGetLineByF()

	Case 3
		Me.GetLineByF(Me.p_requestLineno)
		Me.MoveFieldToC(Me.p_MVF_type, Me.p_MVF_direction)
		Me.EndGetLineByF()

	Case 12
		Me.UndoEdit()

	Case 13
		Me.ReFreshDispBuff()

	Case Else
		Throw New WorkFrameException("576437,requestHelper")

	End Select
	
Case 73

	If DOPL.CharAt(Me.modeChars.ToUpper, 0) <> "R"c Then
		Throw New WorkFrameException("576438,requestHelper")
	End If

	' Each recalc helper returns a line value, which becomes the integer answer (code 1).
	Dim preparingDe As Integer = Me.recalcAllHelper(Me.p_requestBoolean)
	Me.SetPreparingCode(preparingDe)
	
Case 74

	Dim preparingDe As Integer = 0

	' Kicker 1 is header, 4 tail, 2 one body line, 3 one end line, 12 the whole body and 13 the
	' whole end area.
	Select Case Me.p_RemoteHelpKicker

	Case 1

		preparingDe = Me.recalcHdHelper()
		Me.SetPreparingCode(preparingDe)

	Case 4

		preparingDe = Me.recalcTlHelper()
		Me.SetPreparingCode(preparingDe)

	Case 2

		Me.GetLineByF(Me.p_requestLineno)
		preparingDe = Me.recalcBdDeHelper()
		Me.SetPreparingCode(preparingDe)
		Me.EndGetLineByF()

	Case 3

		Me.GetLineByF(Me.p_requestLineno)
		preparingDe = Me.recalcEdDeHelper()
		Me.SetPreparingCode(preparingDe)
		Me.EndGetLineByF()

	Case 12

		preparingDe = Me.recalcBdHelper()
		Me.SetPreparingCode(preparingDe)

	Case 13

		preparingDe = Me.recalcEdHelper()
		Me.SetPreparingCode(preparingDe)

	Case Else
		Throw New WorkFrameException("576439,requestHelper")

	End Select
	
Case 66

	Dim preparingBoolean As Boolean = Me.MovePage()
	Me.SetPreparingCode(preparingBoolean)

Case 65

Case 82, 83, 84, 85, 86

	' Replies 82 to 86 are only decoded. Returning Nothing here skips building a reply and skips
	' the PxR reset, and reqPeerTx depends on this Nothing.
	Return Nothing

Case Else
	Throw New WorkFrameException("576445,requestHelper")

End Select

End If

' Every normal reply is sent with response code 91 and CentralLeadResponse False.
Me.baseFB.CentralLeadResponse = False
Me.baseFB.RequestResponseCode = 91

        Me.SetSaveAreaState(False)

remoteMemStream = New System.IO.MemoryStream(1024)
remoteWriter = New BinaryWriter(remoteMemStream)

Me.SerializeCentralAnswer(Me.p_preparingFlagLclDe, remoteWriter)
Me.p_preparingFlagLclDe = 91

If Me.ShowTransferDataSize Then
Me.ShowMessage("■■ 転送バイト数 (下り) : " & DOPL.IntToStr(DOPL.DataSize(remoteMemStream)))
End If

remoteWriter.Close()

Catch ex As Exception

' Any failure, EmergencyExit included, becomes a reply of byte 91 followed by the accumulated
' error text, which is then emptied. The caller still receives a byte array.
AddCentralException(ex)

remoteMemStream = New System.IO.MemoryStream(1024)
Dim errorWriter As New BinaryWriter(remoteMemStream)

SerializeByte(errorWriter, 91)
SerializeString(errorWriter, Me.CentralHookException)
Me.CentralHookException = String.Empty

errorWriter.Close()

End Try

    If Not Me Is Nothing Then
' PxR and PxRO are zeroed after every reply, normal or error.
Me.PxR = 0
Me.PxRO = 0
End If

sessionMsgBytes = remoteMemStream.ToArray

formBaseOnMsgHelper = sessionMsgBytes

End Function

'**********************************************************************************
'* [機能] FormBaseId に対応する子孫リストの要素を取得するメソッド
'**********************************************************************************
Private Function findDescendant(ByVal pm_FormBaseId As Integer) As FormSuper.descendantList

' Walks the base's descendant list in order, comparing bfbId, and returns Nothing when no entry
' matches.
Dim listItem As FormSuper.descendantList = Me.baseFB.descendantHead

While Not listItem Is Nothing
If listItem.bfbId = pm_FormBaseId Then
Return listItem
End If
listItem = listItem.NextList
End While

Return Nothing

End Function

'**********************************************************************************
'* [機能] フックメソッド呼出し要求を処理するメソッド
'**********************************************************************************
Private Sub InvokeHookMethod()


' Recomputes Qx, PxDe and PxEDe from the decoded Px and De, then dispatches on the hook code,
' which is already multiplied by 100. Each handler stores its answer with SetPreparingCode or
' leaves code -1; some set z_preparingState instead.
Me.Qx = Me.getFieldId(Me.Px)

Me.PxDe = Me.BodyV * Me.De
Me.PxEDe = Me.EBodyV * Me.De

Select Case Me.p_hookMethodCode

Case 2300

Dim hookFlags As Short = Me.p_requestShortArg
Dim highFlag As Boolean = False

' Bit 8192 sets highFlag and bit 4096 sets lowFlag; the rest is the option. For example, 8195
' gives highFlag True, lowFlag False and hookOption 3.
If (hookFlags And 8192) <> 0 Then
hookFlags = CShort(hookFlags - 8192)
highFlag = True
End If

Dim lowFlag As Boolean = False

If (hookFlags And 4096) <> 0 Then
hookFlags = CShort(hookFlags - 4096)
lowFlag = True
End If

Dim hookOption As Short = hookFlags

' Requires a real position whose field kind is not '='.
If Me.Px = -1 Then
Throw New WorkFrameException("76411,invokeHookMethod")
End If

Dim fieldKind As Char = DOPL.CharAt(Me.fieldKindChars, Me.getFieldId(Me.Px))

If fieldKind = "="c Then
Throw New WorkFrameException("76412,invokeHookMethod")
End If

Dim hookValue As Object

' The string is converted by item type: 1, 3, 5, 6 and 7 through valueFromString, 10 into
' WrpInteger, 12 and 14 into WrpDecimal, and 21 only from the exact text True or False. An empty
' string means Nothing. Type 31 is accepted without setting a value.
Select Case Me.getItemBase(Me.Px).ItemType

Case 1, 3, 5, 6, 7

hookValue = Me.valueFromString(Me.p_requestString)
Me.SetPreparingCode(Me.setValueByHook(Me.Px, hookValue, hookOption, highFlag, lowFlag))

Case 10

If Me.p_requestString Is Nothing OrElse Me.p_requestString.Length = 0 Then
	hookValue = Nothing
Else
	hookValue = New WrpInteger(DOPL.ParseInteger(Me.p_requestString))
End If

Me.SetPreparingCode(Me.setValueByHook(Me.Px, hookValue, hookOption, highFlag, lowFlag))

Case 12, 14

If Me.p_requestString Is Nothing OrElse Me.p_requestString.Length = 0 Then
	hookValue = Nothing
Else
	hookValue = New WrpDecimal(Me.p_requestString)
End If

Me.SetPreparingCode(Me.setValueByHook(Me.Px, hookValue, hookOption, highFlag, lowFlag))

Case 21

If Me.p_requestString Is Nothing OrElse Me.p_requestString.Length = 0 Then
	hookValue = Nothing
ElseIf Me.p_requestString.Equals("True") Then
	hookValue = New WrpBoolean(True)
ElseIf Me.p_requestString.Equals("False") Then
	hookValue = New WrpBoolean(False)
Else
	Throw New WorkFrameException("76414,invokeHookMethod")
End If

Me.SetPreparingCode(Me.setValueByHook(Me.Px, hookValue, hookOption, highFlag, lowFlag))

Case 31

Case Else
Throw New WorkFrameException("76415,invokeHookMethod")

End Select

Me.p_extendedMessagePending = True

Case 4700

Case 4100

' Takes the field index from p_requestShortArg and the Boolean argument, and answers integer 0;
' the cases for 4600 and 3600 that follow do the same.
Me.Qx = Me.p_requestShortArg
Me.p_hookBooleanArg = Me.p_requestBoolean
Me.CallHook4100()
Me.SetPreparingCode(0)

Case 4600

Me.Qx = Me.p_requestShortArg
Me.p_hookBooleanArg = Me.p_requestBoolean
Me.CallHook4600()
Me.SetPreparingCode(0)

Case 3600

Me.Qx = Me.p_requestShortArg
Me.p_hookBooleanArg = Me.p_requestBoolean
Me.CallHook4600()
Me.SetPreparingCode(0)

Case 2500

Me.CallHook2500()

Case 2600

' Moves De and De2 to the line of p_requestPx for the duration of the hook, using the same range
' arithmetic as formBaseOnMsgHelper but with De2 equal to De in the body and end areas. It marks
' the item Incoherent and then restores all four saved values.
Me.Qx = Me.getFieldId(Me.p_requestPx)

Dim savedDe As Integer = Me.De
Dim savedDe2 As Integer = Me.De2
Dim savedPxDe As Integer = Me.PxDe
Dim savedPxEDe As Integer = Me.PxEDe

If Me.p_requestPx < Me.BodyPx Then
Me.De = 0
Me.De2 = -1
ElseIf Me.p_requestPx < Me.EBodyPx Then
Me.De = (Me.p_requestPx - Me.BodyPx) \ Me.BodyV
Me.De2 = Me.De
ElseIf Me.p_requestPx < Me.TailPx Then
Me.De = (Me.p_requestPx - Me.EBodyPx) \ Me.EBodyV
Me.De2 = Me.De
Else
Me.De = 0
Me.De2 = -1
End If

Me.PxDe = Me.BodyV * Me.De
Me.PxEDe = Me.EBodyV * Me.De

Dim targetItem As ItemBase = Me.getItemBase(Me.p_requestPx)
Me.CallHook2600(targetItem, Me.p_MVF_direction)
Me.getItemBase(Me.p_requestPx).Incoherent = True
Me.FinishHook2600()

Me.De = savedDe
Me.De2 = savedDe2
Me.PxDe = savedPxDe
Me.PxEDe = savedPxEDe

Case 2800

Me.CallHook2800()

Case 3000

' A Nothing result is answered as an empty string (code 10), not as code 11.
Dim resultText As String = Me.CallHook3000()

If resultText Is Nothing Then
Me.SetPreparingCode(String.Empty)
Else
Me.SetPreparingCode(resultText)
End If

Case 3100

Me.CallHook3100()

Case 3400

Dim resultText As String = Me.CallHook3400(CInt(Me.p_requestShortArg), Me.De)

If resultText Is Nothing Then
Me.SetPreparingCode(String.Empty)
Else
Me.SetPreparingCode(resultText)
End If

Case 300

Throw New WorkFrameException("76455,invokeHookMethod")

Case 400

Me.CallHook400()

Case 1200

Throw New WorkFrameException("74755,invokeHookMethod")

Case 1500

Me.CallHook1500()

Case 1900

Me.CallHook1900()

Case 5100

Me.CallHook5100(Me.p_requestBoolean)

Case 5000

Me.CallHook5000()

Case 100

Dim intResult As Integer = Me.CallHook100()
Me.SetPreparingCode(intResult)

Case 200

Dim boolResult As Boolean = Me.CallHook200(Me.p_requestBoolean)
Me.SetPreparingCode(boolResult)

' Unless the hook left z_preparingState at 106, the reply goes out with code 90 instead of 91.
If Me.z_preparingState <> 106 Then
Me.p_preparingFlagLclDe = 90
End If

Case 600

Dim intResult As Integer = Me.CallHook600()
Me.SetPreparingCode(intResult)

Case 4300

Dim boolResult As Boolean = Me.CallHook4300()
Me.SetPreparingCode(boolResult)

Case 700

Me.CallHook700()

Case 1000

Dim boolResult As Boolean = Me.CallHook1000(Me.p_requestBoolean)

' If the hook set z_preparingState 104, the Boolean is the answer. Otherwise bunchAfter1000 runs;
' when LastDe is 0 or off_一括取得要求有 is False, state 120 is sent with no answer, else getBunchAnswer
' supplies it. The reply code becomes 89.
If Me.z_preparingState = 104 Then
Me.SetPreparingCode(boolResult)
Else
Me.bunchAfter1000()

If Me.LastDe = 0 OrElse Not Me.off_一括取得要求有 Then
	Me.z_preparingState = 120
Else
	Me.SetPreparingCode(Me.getBunchAnswer())
End If

Me.p_preparingFlagLclDe = 89
End If

Case 4900

Dim boolResult As Boolean = Me.CallHook4900()
Me.z_preparingState = 104
Me.SetPreparingCode(boolResult)

Case 1100

Dim intResult As Integer = Me.CallHook1100()
Me.SetPreparingCode(intResult)

Case 900

Me.CallHook900()

' Same pattern as the bunch branch above, without a direct Boolean path. Hooks 900, 1400, 500,
' 1600 and 1300 each set their own z_preparingState when no bunch answer is produced.
If Me.LastDe = 0 OrElse Not Me.off_一括取得要求有 Then
Me.z_preparingState = 116
Else
Me.SetPreparingCode(Me.getBunchAnswer())
End If

Case 1400

Me.CallHook1400()

If Me.LastDe = 0 OrElse Not Me.off_一括取得要求有 Then
Me.z_preparingState = 118
Else
Me.SetPreparingCode(Me.getBunchAnswer())
End If

Case 500

Me.CallHook500()

If Me.LastDe = 0 OrElse Not Me.off_一括取得要求有 Then
Me.z_preparingState = 120
Else
Me.SetPreparingCode(Me.getBunchAnswer())
End If

Case 1600

Me.CallHook1600()

If Me.LastDe = 0 OrElse Not Me.off_一括取得要求有 Then
Me.z_preparingState = 119
Else
Me.SetPreparingCode(Me.getBunchAnswer())
End If

Case 1300

Me.CallHook1300()

If Me.LastDe = 0 OrElse Not Me.off_一括取得要求有 Then
Me.z_preparingState = 117
Else
Me.SetPreparingCode(Me.getBunchAnswer())
End If

Case 1700

Dim intResult As Integer = Me.CallHook1700()
Me.SetPreparingCode(intResult)

Case 1800

Dim intResult As Integer = Me.CallHook1800()
Me.SetPreparingCode(intResult)

Case 2000

Dim intResult As Integer = Me.CallHook2000()
Me.SetPreparingCode(intResult)

Case 4800

Dim intResult As Integer = Me.CallHook4800()

' The integer is the answer only if the hook set state 105. Otherwise CallHook4800Alt runs and its
' Boolean is the answer.
If Me.z_preparingState = 105 Then
Me.SetPreparingCode(intResult)
Else
Dim boolResult As Boolean = Me.CallHook4800Alt()
Me.SetPreparingCode(boolResult)
End If

Case 2100

Dim boolResult As Boolean = Me.CallHook2100(Me.p_requestBoolean)

If Me.z_preparingState = 121 Then
Me.SetPreparingCode(boolResult)
Else
Me.bunchAfter2100()

If Me.LastDe = 0 OrElse Not Me.off_一括取得要求有 Then
	Me.z_preparingState = 120
Else
	Me.SetPreparingCode(Me.getBunchAnswer())
End If

Me.p_preparingFlagLclDe = 88
End If

Case 4200

' Passes character 41 of attributeChars with the decoded object; a Nothing result becomes code 21.
Dim attributeChar As Char = DOPL.CharAt(Me.attributeChars, 41)
Dim objectResult As Object = Me.CallHook4200(attributeChar, Me.p_requestObject, CInt(Me.p_requestShortArg))
Me.SetPreparingObject(objectResult)

Case 3500

' Moves Qx, Px, De and De2 to p_requestPx, using De 0 when getLineIndex is negative. After the
' hook it restores all four and recomputes PxDe and PxEDe.
Dim targetPx As Integer = Me.p_requestPx
Dim targetFieldId As Integer = Me.getFieldId(targetPx)
Dim savedQx As Integer = Me.Qx
Dim savedPx As Integer = Me.Px
Dim savedDe As Integer = Me.De
Dim savedDe2 As Integer = Me.De2

Me.Qx = targetFieldId
Me.Px = targetPx
Me.De2 = Me.getLineIndex(Me.Px)

If Me.De2 < 0 Then
Me.De = 0
Else
Me.De = Me.De2
End If

Me.PxDe = Me.BodyV * Me.De
Me.PxEDe = Me.EBodyV * Me.De

Me.CallHook3500(targetFieldId)

Me.Qx = savedQx
Me.Px = savedPx
Me.De = savedDe
Me.De2 = savedDe2
Me.PxDe = Me.BodyV * Me.De
Me.PxEDe = Me.EBodyV * Me.De

Case 4400

If Not Me.p_endProcessCalled Then
Me.p_endProcessCalled = True

If Me.FormBaseId = -1 Then
	DOPL.EndProcess()
End If

Me.CallHook4400()
End If

Me.SetPreparingCode(String.Empty)

Case 4500

If Not Me.p_endProcessCalled Then
Me.p_endProcessCalled = True
DOPL.EndProcess()
Me.CallHook4400()
End If

Me.SetPreparingCode(String.Empty)

Case Else

Throw New WorkFrameException("76457,invokeHookMethod")

End Select
						
End Sub


'******************************************************************************************
'******************************************************************************************

Protected Overrides Sub SetMode(ByVal pm_mode As Integer)

' Only 1 to 4 are accepted, and Mode is written only when it differs; any other value throws.
Select Case pm_mode

Case 1
If Not Me.Mode = 1 Then
Me.Mode = 1
End If
Case 2
If Not Me.Mode = 2 Then
Me.Mode = 2
End If
Case 3
If Not Me.Mode = 3 Then
Me.Mode = 3
End If
Case 4
If Not Me.Mode = 4 Then
Me.Mode = 4
End If
Case Else
Throw New WorkFrameException("80120,SetMode")
End Select

End Sub

'**********************************************************************************
'* [機能] リモート側主導モードのローカル処理でセントラル側のローカル処理を呼び出す時に使用する関数
'*
'*
'* [引数] pm_Object:オブジェクト = セントラルフック関数内で指定された値
'* [戻値] ローカル処理の結果
'**********************************************************************************
Public Function invokeLocal(ByVal pm_Object As Object) As Object


DebugSupportPrintForRecalcPrc("invokeLocal")

' Refused while off_一括取得要求有 and parmShortCylce are both set. Otherwise it delegates with key field
' -1, which invokeLocalHelper treats as a call for the form rather than for a field.
If Me.off_一括取得要求有 AndAlso Me.parmShortCylce Then
Throw New WorkFrameException("｢転送回数最少化の指定がされているので､ フックメソッド Current, Nexth, Prev, First, Last の中では使用できません (invokeLocal)｣")
End If

Dim reqLclObjectType As Object = invokeLocalHelper(pm_Object, -1)

invokeLocal = reqLclObjectType

End Function

'**********************************************************************************
'* [機能] セントラル側のローカルヘルパーを実行する処理
'*
'*
'* [引数] pm_Object:オブジェクト = セントラルフック関数内で指定された値
'* [戻値] ローカル処理の結果
'**********************************************************************************
Friend Overrides Function invokeLocalHelper(ByVal pm_Object As Object, ByVal keyFieldId As Integer) As Object

Dim callHistory As String

If keyFieldId < 0 Then
callHistory = "画面対応 (" & _
Me.MainForm & _
    ") の"
Else
callHistory = "項目対応 (" & _
  Me.BoC(Me.getFieldId(keyFieldId)).fieldName & _
  ") の"
End If


' Preconditions: the remote has not ended, this instance is the base's current FormBase, and no
' Central or Local hook is running. Unless p_RecalcTypeMethod is set, neither Recalc mode nor
' initial-value derivation may be active either.
If Me.p_centralLeadEnded Then
Throw New WorkFrameException("｢すでに終了処理を実施中なので使用できません (invokeLocal)｣")
End If

If baseFB.CurrentFormBaseId <> Me.FormBaseId Then 
Throw New WorkFrameException("｢他の画面または他の画面の項目なので使用できません (invokeLocal)｣")
End If

If Me.CentralHooking Then
Throw New WorkFrameException("｢フックメソッド Central の中なので使用できません (invokeLocal)｣")
End If

If Me.p_LocalHooking Then
Throw New WorkFrameException("｢フックメソッド Local の中なので使用できません (invokeLocal)｣")
End If

If Not Me.p_RecalcTypeMethod Then
If Me.RecalcMode OrElse Me.DerivedByInitVal Then
Throw New WorkFrameException("｢I/R 処理中 (初期値派生処理中または Recalc モード) なので使用できません (invokeLocal)｣")

End If
End If

' Only central-lead mode can make this call. The key field and object go out as question 94, and
' the result comes back through reply 84 into p_lclHelperResult.
If Me.p_CentralLead Then

Me.Qx = Me.getFieldId(keyFieldId)
Me.PxDe = Me.BodyV * Me.De
Me.PxEDe = Me.EBodyV * Me.De

Me.p_lclHelperKeyFieldId = keyFieldId
Me.p_lclHelperObject = pm_Object

Me.baseFB.CentralLeadResponse = True
Me.baseFB.RequestResponseCode = 94

reqPeerTx(p_TxWaitingAnother3)

invokeLocalHelper = Me.p_lclHelperResult

Else
Throw New WorkFrameException("｢セントラル側主導機能が使用できません (invokeLocal)｣")
End If

End Function

End Class
