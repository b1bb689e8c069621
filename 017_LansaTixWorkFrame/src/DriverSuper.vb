' Drives a form's overridable hook methods for checks, relation checks, after-set handling, and
' recalculation and derivation of the head, body, equal-body and tail areas. Most drivers follow
' one pattern: do nothing when mfHookSuspended is set, offer a debug breakpoint through BeforeWFOM
' or BeforeFH_GP, flag the hook as running, pass any exception to ErrCatch under the same job id,
' then check or clear mRecoverPx. Row recalculation pushes De and De2 on a small stack, steps De
' from 0 and pops them in a Finally block. Status text goes to p_StatusOut, or is buffered when no
' form is attached.
Option Explicit On
Option Strict On

Public MustInherit Class DriverSuper

#Region "フィールド"

	''' <summary>
	''' The attached Windows form; Nothing selects the buffered path in StatusOut and the "C"
	''' options in RelCheckDriver, and makes the help hooks do nothing.
	''' </summary>
	Public myForm As System.Windows.Forms.Form = Nothing
	''' <summary>
	''' Form name used as the prefix of every debug setting key built by BeforeWFOM, BeforeFH_GP and
	''' BeforeOccurError.
	''' </summary>
	Public MainForm As String = String.Empty
	''' <summary>
	''' Current item position; DerivedRelCheckDriver throws if a hook leaves it different from its
	''' value on entry.
	''' </summary>
	Public Px As Integer = -1
	Public baseFB As FormBase
	Public parentFB As FormBase
	Public FormBaseId As Integer
	''' <summary>
	''' Counts for the head, body, equal-body and tail areas; RecalcAllDriver only recalculates an
	''' area whose count is above zero, and BodyV and EBodyV also scale De into PxDe and PxEDe.
	''' </summary>
	Public HeadV As Integer
	Public BodyV As Integer
	Public EBodyV As Integer
	Public TailV As Integer
	''' <summary>
	''' Valid index range for GetRepItem, and for Qx in BeforeWFOM, is 0 to ArraySize - 1.
	''' </summary>
	Friend ArraySize As Integer
	''' <summary>
	''' p_Recalc and p_RecalcEd visit rows while De is below LastDe (LastEDe) and not above MaxDe
	''' (MaxEDe); p_Recalc has a worked example.
	''' </summary>
	Public LastDe As Integer = 0
	Public LastEDe As Integer = 0
	Public MaxDe As Integer
	Public MaxEDe As Integer
	''' <summary>
	''' Flags marking that a hook is running; the drivers here set mfInCheckHookMethod,
	''' mfInItemRelCheckHookMethod and mfInDerivedHookMethod just before a hook call and clear them
	''' after it.
	''' </summary>
	Friend mfInCheckHookMethod As Boolean = False
	Protected InRelCheckHookMethod As Boolean = False
	Friend mfInSetHookMethod As Boolean = False
	Friend mfInDerivedHookMethod As Boolean = False
	Friend mfInPopHookMethod As Boolean = False
	Friend mfInHelpHookMethod As Boolean = False
	Friend mfInItemRelCheckHookMethod As Boolean = False
	Friend mfInFormHookMethod As Boolean = False
	Friend Shared cColor_A As System.Drawing.Color
	Friend Shared cColor_B As System.Drawing.Color
	Friend Shared cColor_C As System.Drawing.Color
	Friend Shared cColor_D As System.Drawing.Color
	Friend Shared cColor_E As System.Drawing.Color
	Friend Shared cColor_F As System.Drawing.Color
	Friend Shared cColor_G As System.Drawing.Color
	Friend Shared cColor_H As System.Drawing.Color
	Friend Shared cColor_I As System.Drawing.Color
	Protected WorkBool As Boolean
	''' <summary>
	''' When True, the DerivePx drivers do nothing and the "I" option of AfterSetDriver skips
	''' p_AfterSet.
	''' </summary>
	Protected Friend RunOptionLocalPiece As Boolean = False
	''' <summary>
	''' Must be True for any DerivePx driver to run its hook.
	''' </summary>
	Friend mfDeriveEnabled As Boolean
	Friend mfPopupActive As Boolean = False
	Friend mfRecalcAllEnabled As Boolean
	''' <summary>
	''' When True, every driver skips its hook; check and relation-check drivers then report failure
	''' (RET_NG or WorkBool = False), recalculation drivers report RET_OK, and AfterSetDriver does
	''' nothing.
	''' </summary>
	Friend mfHookSuspended As Boolean = False
	''' <summary>
	''' Kinds passed to DerivedRelCheckDriver; only DERIVEDREL_FORM and DERIVEDREL_ITEM reach
	''' p_DerivedRelCheck.
	''' </summary>
	Friend Const DERIVEDREL_ITEM As Integer = 1
	Friend Const DERIVEDREL_LINE As Integer = 2
	Friend Const DERIVEDREL_FORM As Integer = 3
	''' <summary>
	''' Option strings read one character at a time through DOPL.GetOptionChar; the relation-check
	''' strings are read at position 13 and mAfterSetOption at position Qx.
	''' </summary>
	Protected mRelCheckOption As String = String.Empty
	Protected mItemRelCheckOption As String = String.Empty
	Protected mAfterSetOption As String = String.Empty
	''' <summary>
	''' Set to True around each area recalculation hook and restored to its saved value afterwards,
	''' also on exception.
	''' </summary>
	Public RecalcMode As Boolean = False
	''' <summary>
	''' True only while a DerivePx driver runs its derivation hook, and cleared again on exception.
	''' </summary>
	Public DerivedByInitVal As Boolean = False
	Friend mfRecalcForced As Boolean = False
	Friend mfInDerivePx As Boolean = False
	Friend mRepItemWrk As RepItem()
	''' <summary>
	''' Master switch: when False, ReadDebugSetting returns False without calling
	''' p_ReadDebugSetting.
	''' </summary>
	Protected DebugConfig As Boolean = False
	Public DebugFormHook As Boolean = False
	Public DebugItemHook As Boolean = False
	Public DebugRelCheck As Boolean = False
	Public ShowTransferDataSize As Boolean = False
	''' <summary>
	''' Bit masks ANDed with an entry of the matching OnOff table; a nonzero result enables the
	''' debug breakpoint for that job id.
	''' </summary>
	Friend mFormHookOption As Long
	Public FormHookOption As Long
	''' <summary>
	''' Indexed by job id minus 101 in BeforeFH_GP, so its 48 entries (0 to 47) cover job ids 101 to
	''' 148.
	''' </summary>
	Friend mFormHookOptionOnOff As Long() = New Long(47) {}
	Public ItemHookOption As Long
	''' <summary>
	''' Indexed by job id minus 1 in BeforeWFOM, so its 44 entries (0 to 43) cover job ids 1 to 44.
	''' </summary>
	Friend mItemHookOptionOnOff As Long() = New Long(43) {}
	''' <summary>
	''' -1 means no pending cursor position; any other value makes the next BeforeCurPosMove throw,
	''' while ProcAfterCurPosMove resets it without checking.
	''' </summary>
	Friend mRecoverPx As Integer = -1
	''' <summary>
	''' Current item index; GetRepItem, BeforeWFOM and AfterSetDriver read it, and the row
	''' recalculation drivers throw if a hook changes it.
	''' </summary>
	Protected Qx As Integer
	Friend mfRecheckMode As Boolean = True
	''' <summary>
	''' Current row index (De, De2) and the values ChangeDeTo derives from it: PxDe = BodyV * De and
	''' PxEDe = EBodyV * De.
	''' </summary>
	Public De As Integer
	Public De2 As Integer
	Protected PxDe As Integer
	Protected PxEDe As Integer
	''' <summary>
	''' Fixed-size stack for De and De2 used by SaveDes and RestoreDes; mSsPi is the next free slot
	''' and SaveDes allows at most SsSize (10) pushes.
	''' </summary>
	Private Const SsSize As Integer = 10
	Private mSsPi As Integer = 0
	Private mSsD As Integer() = New Integer(SsSize) {}
	Private mSsD2 As Integer() = New Integer(SsSize) {}
	''' <summary>
	''' Status buffered by StatusOut and StatusClear; mfStatusChanged marks that the buffer was
	''' updated.
	''' </summary>
	Friend mfStatusChanged As Boolean = False
	Friend mStatus_Message As String
	Friend mStatus_ForeColor As System.Drawing.Color
	Friend mStatus_WithBeep As Boolean
	''' <summary>
	''' Reset to 0 at the start of each body or equal-body pass; a nonzero value after the pass
	''' triggers ForceExit("Recalc").
	''' </summary>
	Public ErrorC As Integer
	Public DerivedOrigin As String = String.Empty
	''' <summary>
	''' True during a recalculation pass until the last row to be visited, so hooks can tell whether
	''' more rows follow.
	''' </summary>
	Friend mfEvaluatingLastBody As Boolean
	Friend Const OPTION_OFF As Boolean = False
	Friend Const OPTION_ON As Boolean = True
	Friend Const OPTION_ALLOW As Boolean = True
	Friend Const OPTION_DISALLOW As Boolean = False
	Friend Const OPTION_DEFAULT As Boolean = True
	Friend Const DISPLAYMODE_1 As Integer = 1
	Friend Const DISPLAYMODE_2 As Integer = 2
	Friend Const DISPLAYMODE_3 As Integer = 3
	Friend Const DISPLAYMODE_4 As Integer = 4
	Friend Const DISPLAYMODE_5 As Integer = 5
	''' <summary>
	''' Return codes of check and recalculation hooks; the recalculation drivers treat anything
	''' other than RET_OK as a code to pass on.
	''' </summary>
	Friend Const RET_OK As Integer = 0
	Friend Const RET_NG As Integer = 1
	Friend Const RET_ERROR As Integer = 2

#End Region

#Region "抽象メソッド"

	''' <summary>
	''' Form-specific members: m_CallHelp is run by CallHelpDriver, m_OccurError by
	''' OccurErrorDriver, the four m_...AreaEnabled by the gc_ wrappers used in recalculation,
	''' ForceExit after a pass with errors, m_AfterSet by AfterSetDriver, and ErrCatch receives
	''' every exception a driver catches, together with its job id.
	''' </summary>
	Protected MustOverride Function m_OccurError(ByVal a_ErrorNo As Integer, ByVal a_Exception As System.Exception, ByVal a_Info As String) As Integer
	Protected MustOverride Function p_ReadDebugSetting(ByVal a_SectionKeyName As String, ByVal a_Default As Boolean) As Boolean
	Protected MustOverride Sub m_CallHelp()
	Protected MustOverride Sub m_SetAreaInfo(ByVal a_HeadV As Integer, ByVal a_BodyV As Integer, ByVal a_EBodyV As Integer, ByVal a_TailV As Integer, ByVal a_LastDe As Integer, ByVal a_LastEDe As Integer, ByVal a_MaxDe As Integer, ByVal a_MaxEDe As Integer)
	Protected Friend MustOverride Sub m_ShowException(ByVal a_Exception As System.Exception)
	Protected MustOverride Function m_HeadAreaEnabled() As Integer
	Protected MustOverride Function m_BodyAreaEnabled() As Integer
	Protected MustOverride Function m_EBodyAreaEnabled() As Integer
	Protected MustOverride Function m_TailAreaEnabled() As Integer
	Friend MustOverride Function ForceExit(ByVal a_Caller As String) As Boolean
	Friend MustOverride Sub m_AfterSet(ByVal a_Px As Integer, ByVal a_Reason As Short)
	Protected MustOverride Sub ErrCatch(ByVal a_JobId As Integer, ByVal a_Exception As System.Exception)
	Friend MustOverride Sub m_SetRunning(ByVal a_OnOff As Boolean)
	Friend MustOverride Sub m_BeginUpdate()
	Friend MustOverride Sub m_EndUpdate()
	Friend MustOverride Sub m_Repaint()
	Friend MustOverride Sub m_MoveFocus(ByVal a_Px As Integer)
	Friend MustOverride Function m_GetFormName() As String
	Friend MustOverride Sub m_Close()
	Friend MustOverride Function m_GetItemText(ByVal a_Px As Integer, ByVal a_De As Integer) As String

#End Region

	''' <summary>
	''' Color.Empty passed to StatusClear clears the status whatever its current color.
	''' </summary>
	Public Shared ReadOnly STATUSCLEAR_AllClear As System.Drawing.Color = System.Drawing.Color.Empty

	Public Sub New()
	End Sub

#Region "フック関連、化け項目関連"

	''' <summary>
	''' Runs m_CallHelp under job id 218; any exception goes to ErrCatch instead of propagating.
	''' </summary>
	Friend Sub CallHelpDriver()
		Try
			BeforeWFOM(218)
			m_CallHelp()
		Catch ex As System.Exception
			ErrCatch(218, ex)
		End Try
		LeaveProc(218)
	End Sub 'CallHelpDriver

	''' <summary>
	''' Returns the work item at li_index, throwing WorkFrameException for an index below 0 or at or
	''' above ArraySize.
	''' </summary>
	Friend Function GetRepItem(ByVal li_index As Integer) As RepItem
		If li_index >= 0 AndAlso li_index < ArraySize Then
			Return mRepItemWrk(li_index)
		Else
			Throw New WorkFrameException("85385,rIsArray")
		End If
	End Function 'GetRepItem

    ''' <summary>
    ''' Asks the derived class for a debug setting with default False. With DebugConfig False the
    ''' result is False and no call is made; if p_ReadDebugSetting throws, the error goes to
    ''' ErrCatch(217) and True is returned because lb_Result keeps its initial value.
    ''' </summary>
    Friend Function ReadDebugSetting(ByVal a_SectionKeyName As String) As Boolean
        If DebugConfig Then
            Dim lb_Result As Boolean = True
            Try
                lb_Result = p_ReadDebugSetting(a_SectionKeyName, False)
            Catch ex As System.Exception
                ErrCatch(217, ex)
            End Try
            LeaveProc(217)
            Return lb_Result
        Else
            Return False
        End If
    End Function

	Friend Sub BeforeWFOM(ByVal a_JobId As Integer)
		'現 Focus 項目変更が Focus 移動指示でなく、ItemHook option が指定してある場合
		If DebugItemHook AndAlso ComLib.IsWFOM(a_JobId) AndAlso (ItemHookOption And mItemHookOptionOnOff(a_JobId - 1)) > 0 Then
			Select Case a_JobId
				' These job ids build a key with a fixed "********" in place of an item name; the
				' others use the data name of the current item Qx.
				Case 1, 11, 12, 13, 14, 33, 34, 35
					ReadDebugSetting("ItemHook: " & MainForm & "_********_" & ComLib.NumToStr(a_JobId))
				Case Else
					' With Qx outside 0 to ArraySize - 1 the key carries only the job id, so
					' GetRepItem is never asked for an invalid index.
					If Qx >= 0 AndAlso Qx < ArraySize Then
                        ReadDebugSetting("ItemHook: " & MainForm & "_" & ComLib.GetDataName(GetRepItem(Qx).AttrName) & "_" & ComLib.NumToStr(a_JobId))
					Else
						ReadDebugSetting("ItemHook: " & ComLib.NumToStr(a_JobId))
					End If
			End Select
		End If
	End Sub 'BeforeWFOM

	Protected Sub BeforeFH_GP(ByVal a_JobId As Integer)
		'FormHook Breakpoint option 指定があった場合
		If ComLib.IsGPorFH(a_JobId) AndAlso (mFormHookOption And mFormHookOptionOnOff(a_JobId - 101)) > 0 Then
			' Job ids 111 and 137 use the RelCheck key and DebugRelCheck; any other job id uses
			' the FormHook key and DebugFormHook.
			If a_JobId = 111 OrElse a_JobId = 137 Then
				If DebugRelCheck Then
					'RelCheck 終了時の場合
					ReadDebugSetting("RelCheck: " & MainForm & "_" & ComLib.NumToStr(a_JobId))
				End If
			Else
				If DebugFormHook Then
					ReadDebugSetting("FormHook: " & MainForm & "_" & ComLib.NumToStr(a_JobId))
				End If
			End If
		End If
	End Sub 'BeforeFH_GP

	Friend Sub BeforeOccurError(ByVal a_ErrorCode As String)
		'FormHook Breakpoint option 指定があった場合
        If DebugFormHook Then
            ' Slot 8 is the one BeforeFH_GP uses for job id 109 (109 - 101), and the key ends in
            ' that job id after the error code.
            If (mFormHookOption And mFormHookOptionOnOff(8)) > 0 OrElse (mFormHookOption And mFormHookOptionOnOff(8)) > 0 Then
                ReadDebugSetting("FormHook: " & MainForm & "_" & a_ErrorCode & "_" & ComLib.NumToStr(109))
            End If
        End If
	End Sub 'BeforeOccurError

	Friend Sub CheckBaseIdForShowOption(ByVal a_ShowOption As String)
		' baseFB must be set; the display methods throw unless this driver's FormBaseId is the
		' current one of baseFB.
		If baseFB.CurrentFormBaseId <> FormBaseId Then
			Throw New WorkFrameException("｢現 FormBase でないので使用できません (" & a_ShowOption & ")｣")
		End If
	End Sub 'CheckBaseIdForShowOption

	Friend Sub BeforeCurPosMove(ByVal a_JobId As Integer)
		' The exception message reports a forbidden cursor move inside the hook with this job id;
		' the marker is reset first so a later call does not throw again. Callers run this outside
		' their Try, so the exception reaches their caller.
		If mRecoverPx <> -1 Then
			mRecoverPx = -1
			Throw New WorkFrameException("｢フックメソッド " & ComLib.NumToStr(a_JobId) & " の中で禁止されているカーソル移動が見つかりました｣")
		End If
	End Sub 'BeforeCurPosMove

	Friend Sub ProcAfterCurPosMove(ByVal a_JobId As Integer)
		mRecoverPx = -1
	End Sub 'ProcAfterCurPosMove

	''' <summary>
	''' Empty; called at the end of several drivers, and unlike ProcAfterCurPosMove it does not
	''' reset mRecoverPx.
	''' </summary>
	Friend Sub LeaveProc(ByVal a_JobId As Integer)
	End Sub 'LeaveProc

#End Region

#Region "Desに置き換えた項目の操作"

	''' <summary>
	''' Example: BodyV = 4, EBodyV = 2 and a_De = 3 give PxDe = 12 and PxEDe = 6; De2 always follows
	''' De.
	''' </summary>
	Friend Sub ChangeDeTo(ByVal a_De As Integer)
		De = a_De
		De2 = a_De
        PxDe = BodyV * De
        PxEDe = EBodyV * De
	End Sub 'ChangeDeTo

	''' <summary>
	''' Pushes the current De and De2 before switching, so a matching RestoreDes returns to them.
	''' </summary>
	Friend Sub ChangeSaveDeTo(ByVal a_De As Integer)
		SaveDes()
		ChangeDeTo(a_De)
	End Sub 'ChangeSaveDeTo

	Friend Sub SaveDes()
		' Pushes fill slots 0 to 9; the eleventh push throws.
		If mSsPi >= SsSize Then
			Throw New WorkFrameException("｢スタックオーバフロー (SaveDes)｣")
		End If
		mSsD(mSsPi) = De
		mSsD2(mSsPi) = De2
		mSsPi = mSsPi + 1
    End Sub 'SaveDes

	Friend Sub RestoreDes()
        ' The pointer is decremented before the check, so popping an empty stack throws.
        mSsPi = mSsPi - 1
        If mSsPi < 0 Then
            Throw New WorkFrameException("71690,RestoreDes")
        End If
        De = mSsD(mSsPi)
        De2 = mSsD2(mSsPi)
        ' PxDe and PxEDe are not stored on the stack but recomputed from the restored De.
        PxDe = BodyV * De
        PxEDe = EBodyV * De
    End Sub 'RestoreDes

#End Region

#Region "行政"

	''' <summary>
	''' Calls p_StatusClear, then clears the buffered message only if pm_ForeColor is Color.Empty or
	''' equals the buffered color. Example: buffered red text with pm_ForeColor blue keeps the text;
	''' pm_ForeColor red or Color.Empty replaces it with a single space.
	''' </summary>
	Public Sub StatusClear(ByVal pm_ForeColor As System.Drawing.Color)
		CheckBaseIdForShowOption("StatusClear")

		p_StatusClear(pm_ForeColor)

		If pm_ForeColor.Equals(STATUSCLEAR_AllClear) OrElse pm_ForeColor.Equals(mStatus_ForeColor) Then
			mStatus_Message = " "
			mStatus_ForeColor = pm_ForeColor

			mfStatusChanged = True
		End If
	End Sub 'StatusClear

	''' <summary>
	''' Shows the message without a beep.
	''' </summary>
	Public Sub StatusOut(ByVal pm_Message As String, ByVal pm_ForeColor As System.Drawing.Color)
		StatusOut(pm_Message, pm_ForeColor, False)
	End Sub 'StatusOut

	Public Sub StatusOut(ByVal pm_Message As String, ByVal pm_ForeColor As System.Drawing.Color, ByVal pm_WithBeep As Boolean)
		CheckBaseIdForShowOption("StatusOut")

        ' Without a form the status is buffered, with null or empty text stored as a single space.
        ' With a form, p_StatusOut receives the arguments unchanged and the buffer is left as it
        ' is.
        If myForm Is Nothing Then
            If pm_Message Is Nothing OrElse pm_Message.Length = 0 Then
                mStatus_Message = " "
            Else
                mStatus_Message = pm_Message
            End If
            mStatus_ForeColor = pm_ForeColor
            mStatus_WithBeep = pm_WithBeep
            mfStatusChanged = True
        Else
            p_StatusOut(pm_Message, pm_ForeColor, pm_WithBeep)
        End If
    End Sub 'StatusOut

#End Region

#Region "FormHook spy/GP用フック"

	'FormHook spy/GP用フック
	Protected Overridable Sub p_BeforeFL_GP(ByVal a_JobId As Integer)
	End Sub 'p_BeforeFL_GP

	''' <summary>
	''' Default returns Nothing, so no copy data is produced unless overridden.
	''' </summary>
	Protected Overridable Function p_SaveCopyData() As System.IO.MemoryStream
		Dim lMemoryStream As System.IO.MemoryStream = Nothing

		Return lMemoryStream
	End Function 'p_SaveCopyData

	Protected Overridable Sub p_RestoreCopyData(ByVal a_MemoryStream As System.IO.MemoryStream)
	End Sub 'p_RestoreCopyData

#End Region

#Region "系の属性関数"

	''' <summary>
	''' Returns the derived class's head-area code; RecalcHdDriver and RecalcAllDriver treat it as a
	''' RET_ code.
	''' </summary>
	Protected Overridable Function gc_HeadAreaEnabled() As Integer
		Dim li_EditTypeFlag As Integer

		li_EditTypeFlag = m_HeadAreaEnabled()

		Return li_EditTypeFlag
	End Function 'gc_HeadAreaEnabled

	''' <summary>
	''' Called once per body row by p_RecalcBdDe.
	''' </summary>
	Protected Overridable Function gc_BodyAreaEnabled() As Integer
		Dim li_EditTypeFlag As Integer

		li_EditTypeFlag = m_BodyAreaEnabled()

		Return li_EditTypeFlag
	End Function 'gc_BodyAreaEnabled

	''' <summary>
	''' Called once per equal-body row by p_RecalcEdDe.
	''' </summary>
	Protected Overridable Function gc_EBodyAreaEnabled() As Integer
		Dim li_EditTypeFlag As Integer

		li_EditTypeFlag = m_EBodyAreaEnabled()

		Return li_EditTypeFlag
	End Function 'gc_EBodyAreaEnabled

	''' <summary>
	''' Called by RecalcTlDriver and by RecalcAllDriver.
	''' </summary>
	Protected Overridable Function gc_TailAreaEnabled() As Integer
		Dim li_EditTypeFlag As Integer

		li_EditTypeFlag = m_TailAreaEnabled()

		Return li_EditTypeFlag
	End Function 'gc_TailAreaEnabled

	''' <summary>
	''' Empty default for a derivation hook run by the DerivePx drivers; the three hooks below are
	''' empty in the same way.
	''' </summary>
	Protected Overridable Sub p_InitializePx()
	End Sub 'p_InitializePx

	Protected Overridable Sub p_InitializeDe()
	End Sub 'p_InitializeDe

	Protected Overridable Sub p_DeriveDeByInitVal()
	End Sub 'p_DeriveDeByInitVal

	Protected Overridable Sub p_DeriveDeFromUpperItemDe()
	End Sub 'p_DeriveDeFromUpperItemDe

	''' <summary>
	''' Default allows the forced exit by returning True whatever a_ForceExitOnOff is.
	''' </summary>
	Protected Overridable Function p_ForceExit(ByVal a_ForceExitOnOff As Boolean) As Boolean
		Dim lb_ForceExitOnOff As Boolean = True

		Return lb_ForceExitOnOff
	End Function 'p_ForceExit

	Protected Overridable Function p_InquireForForceExit() As Boolean
		Dim lb_ForceExit As Boolean = True

		Return lb_ForceExit
	End Function 'p_InquireForForceExit

	''' <summary>
	''' The default 5 equals DISPLAYMODE_5.
	''' </summary>
	Protected Overridable Function p_DisplayMode() As Integer
		Dim li_DisplayMode As Integer = 5

		Return li_DisplayMode
	End Function 'p_DisplayMode

	Protected Overridable Function p_IsPopupEnabled() As Boolean
		Dim lb_IsPopupEnabled As Boolean = True

		Return lb_IsPopupEnabled
	End Function 'p_IsPopupEnabled

	Protected Overridable Function gc_RetryCountForCheckError() As Integer
		Dim li_RetryCountForCheckError As Integer = 0

		Return li_RetryCountForCheckError
	End Function 'gc_RetryCountForCheckError

	Protected Overridable Function gc_DisallowMovingWhenError() As Integer
		Dim li_DisallowMovingWhenError As Integer = 0

		Return li_DisallowMovingWhenError
	End Function 'gc_DisallowMovingWhenError

	Protected Overridable Function p_AllowQueryMode() As Boolean
		Dim lb_AllowQueryMode As Boolean = True

		Return lb_AllowQueryMode
	End Function 'p_AllowQueryMode

	Protected Overridable Function p_IsForInputing() As Boolean
		Dim lb_IsForInputing As Boolean = True

		Return lb_IsForInputing
	End Function 'p_IsForInputing

	Protected Overridable Function gc_EditType() As Integer
		Dim li_EditType As Integer = 0
		Return li_EditType
	End Function 'gc_EditType

	Protected Overridable Function p_AllowEmpty() As Boolean
		Dim lb_AllowEmpty As Boolean = True
		Return lb_AllowEmpty
	End Function 'p_AllowEmpty

	''' <summary>
	''' Default of 15 digits.
	''' </summary>
	Protected Overridable Function p_DigitsInt() As Integer
		Dim li_DeigitsInt As Integer = 15
		Return li_DeigitsInt
	End Function 'p_DigitsInt

	Protected Overridable Function p_FormRelCheck() As Boolean
		Dim lb_FormRelCheck As Boolean = True
		Return lb_FormRelCheck
	End Function 'p_FormRelCheck

	Protected Overridable Function gc_DigitsAftPoint() As Integer
		Dim li_DigitsAftPoint As Integer = 0
		Return li_DigitsAftPoint
	End Function 'gc_DigitsAftPoint

	Protected Overridable Function gc_AlignType() As Integer
		Dim li_AlignType As Integer = 0
		Return li_AlignType
	End Function 'gc_AlignType

	Protected Overridable Function gc_PieceSeparate() As Integer
		Dim li_CharGroup As Integer = 0
		Return li_CharGroup
	End Function 'gc_PieceSeparate

	''' <summary>
	''' Default 2, the same as gc_PopTypeOnTop below.
	''' </summary>
	Protected Overridable Function gc_CombineGroup() As Integer
		Dim li_CombineType As Integer = 2
		Return li_CombineType
	End Function 'gc_CombineGroup

	Protected Overridable Function gc_PopTypeOnTop() As Integer
		Dim li_PopType As Integer = 2
		Return li_PopType
	End Function 'gc_PopTypeOnTop

	Protected Overridable Function gc_PopFixed() As Boolean
		Dim lb_PopFixed As Boolean = True
		Return lb_PopFixed
	End Function 'gc_PopFixed

	Protected Overridable Function gc_DirectionOfTransfer() As Integer
		Dim li_DirectionOfTraffic As Integer = 0
		Return li_DirectionOfTraffic
	End Function 'gc_DirectionOfTransfer

	Protected Overridable Function p_AlphaChar() As Boolean
		Dim lb_AlphaChar As Boolean = True
		Return lb_AlphaChar
	End Function 'p_AlphaChar

	Protected Overridable Sub p_AfterSet(ByVal a_Px As Integer, ByVal a_Reason As Short)
	End Sub 'p_AfterSet

	''' <summary>
	''' The checks run by CheckDriver default to RET_OK (0), so an un-overridden check always
	''' passes.
	''' </summary>
	Protected Overridable Function p_KeyCheck() As Integer
		Dim li_ReturnCode As Integer = 0
		Return li_ReturnCode
	End Function 'p_KeyCheck

	Protected Overridable Function p_ContentsCheck() As Integer
		Dim li_ReturnCode As Integer = 0
		Return li_ReturnCode
	End Function 'p_ContentsCheck

	Protected Overridable Function p_RelCheck() As Integer
		Dim li_ReturnCode As Integer = 0
		Return li_ReturnCode
	End Function 'p_RelCheck

	''' <summary>
	''' Default never skips an item.
	''' </summary>
	Protected Overridable Function p_IsSkipItem(ByVal a_Px As Integer) As Boolean
		Dim lb_IsSkipItem As Boolean = False
		Return lb_IsSkipItem
	End Function 'p_IsSkipItem

	''' <summary>
	''' Default returns RET_OK; DerivedRelCheckDriver ignores the value in any case.
	''' </summary>
	Protected Overridable Function p_DerivedRelCheck(ByVal a_Kind As Integer) As Integer
		Dim li_ReturnCode As Integer = 0
		Return li_ReturnCode
	End Function 'p_DerivedRelCheck

	''' <summary>
	''' Defaults return True, which RelCheckDriver stores in WorkBool.
	''' </summary>
	Protected Overridable Function p_BeforeItemRelCheck() As Boolean
		Dim lb_Result As Boolean = True
		Return lb_Result
	End Function 'p_BeforeItemRelCheck

	Protected Overridable Function p_ItemRelCheck() As Boolean
		Dim lb_Result As Boolean = True
		Return lb_Result
	End Function 'p_ItemRelCheck

#End Region

#Region "別ファイル中定義によるもの"

	''' <summary>
	''' Default returns ItemBase.PROMPT_NoValue.
	''' </summary>
	Protected Overridable Function p_HpCgi() As String
		Dim ls_HPCGI As String = ItemBase.PROMPT_NoValue
		Return ls_HPCGI
	End Function 'p_HpCgi

	Protected Overridable Sub p_LayoutHpKosu()
	End Sub 'p_LayoutHpKosu

	''' <summary>
	''' Default returns Nothing for every position.
	''' </summary>
	Protected Overridable Function p_Details(ByVal a_Px As Integer) As String
		Dim ls_Details As String = Nothing
		Return ls_Details
	End Function 'p_Details

	''' <summary>
	''' These three help hooks do nothing when no form is attached and otherwise go through
	''' CallHelpDriver.
	''' </summary>
	Protected Overridable Sub p_CallHelp()
		If Not (myForm Is Nothing) Then
			CallHelpDriver()
		End If
	End Sub 'p_CallHelp

	Protected Overridable Sub p_CallItemStatus()
		If Not (myForm Is Nothing) Then
			CallHelpDriver()
		End If
	End Sub 'p_CallItemStatus

	Protected Overridable Sub p_CallHpLink()
		If Not (myForm Is Nothing) Then
			CallHelpDriver()
		End If
        ' Shown in every case, form or not, after any help call; StatusOut may throw if this
        ' driver is not the current FormBase. The text says the item has no help.
        StatusOut("この項目にヘルプはありません。", cColor_H, True)
	End Sub 'p_CallHpLink

#End Region

#Region "独自関数"

    ''' <summary>
    ''' Runs gc_BodyAreaEnabled for each body row and returns the last non-OK code; every row is
    ''' visited even after a failure. Example: LastDe = 3 and MaxDe = 10 visit De 0, 1 and 2 and
    ''' clear mfEvaluatingLastBody before row 2; LastDe = 5 and MaxDe = 1 visit only 0 and 1; LastDe
    ''' = 0 visits nothing.
    ''' </summary>
    Protected Function p_Recalc() As Integer
        '全ボディー項目に対して、再計算＆相関チェック ( ただちにストップオプションか、最大エラーか、終りまで )
        Dim li_ReturnCode As Integer = 0

        ' Recheck mode is forced on for the pass and restored in Finally.
        Dim lb_RecheckMode As Boolean = mfRecheckMode
        mfRecheckMode = True
        ErrorC = 0

        'Desとmform.itemを保存する
        mfEvaluatingLastBody = True
        ' Saves De and De2 on the stack and starts at row 0; the Finally block pops them, so an
        ' exception from a row still restores the caller's row.
        ChangeSaveDeTo(0)

        Try
            Do While De < LastDe AndAlso De <= MaxDe
                ' Cleared before the last visited row is evaluated.
                If De + 1 = LastDe OrElse De = MaxDe Then
                    mfEvaluatingLastBody = False
                End If

                Dim li_ReturnCode_OK_NG As Integer = p_RecalcBdDe()
                ' A later failing row overwrites an earlier code, so rows returning 1 then 2 give
                ' 2.
                If li_ReturnCode_OK_NG <> RET_OK Then
                    li_ReturnCode = li_ReturnCode_OK_NG
                End If
                ChangeDeTo(De + 1)
            Loop
        Finally
            mfEvaluatingLastBody = False

            'Desとmform.itemをもとにもどす
            RestoreDes()
            mfRecheckMode = lb_RecheckMode
        End Try
        ' ForceExit runs only after the row indices are restored; its result is kept in WorkBool.
        If Not (ErrorC = 0) Then
            WorkBool = ForceExit("Recalc")
        End If
        Return li_ReturnCode
    End Function

    ''' <summary>
    ''' Same pass as p_Recalc over the equal-body rows bounded by LastEDe and MaxEDe, calling
    ''' p_RecalcEdDe for each row; ForceExit gets the same "Recalc" caller name.
    ''' </summary>
    Protected Function p_RecalcEd() As Integer
        '全イコールエリアに対して、再計算＆相関チェック ( ただちにストップオプションか、最大エラーか、終りまで )
		Dim li_ReturnCode As Integer = 0

		Dim lb_RecheckMode As Boolean = mfRecheckMode
		mfRecheckMode = True
		ErrorC = 0

		'Desとmform.itemを保存する
		mfEvaluatingLastBody = True
		ChangeSaveDeTo(0)

        Try
            Do While De < LastEDe AndAlso De <= MaxEDe
                If De + 1 = LastEDe OrElse De = MaxEDe Then
                    mfEvaluatingLastBody = False
                End If

                Dim li_ReturnCode_OK_NG As Integer = p_RecalcEdDe()
                If li_ReturnCode_OK_NG <> RET_OK Then
                    li_ReturnCode = li_ReturnCode_OK_NG
                End If
                ChangeDeTo(De + 1)
            Loop
        Finally
			mfEvaluatingLastBody = False

			'Desとmform.itemをもとにもどす
			RestoreDes()
			mfRecheckMode = lb_RecheckMode
        End Try
		If Not (ErrorC = 0) Then
			WorkBool = ForceExit("Recalc")
		End If
		Return li_ReturnCode
	End Function 'p_RecalcEd

	Friend Overridable Sub p_BeginDriver()
	End Sub 'p_BeginDriver

	Friend Overridable Sub p_EndDriver()
	End Sub 'p_EndDriver

	Friend Overridable Sub p_StatusClear(ByVal a_ForeColor As System.Drawing.Color)
	End Sub 'p_StatusClear

	''' <summary>
	''' Default returns Nothing for any input.
	''' </summary>
	Friend Overridable Function p_ConvertValue(ByVal a_Type As Char, ByVal a_Value As Object, ByVal a_Px As Integer) As Object
		Dim lo_Result As Object = Nothing
		Return lo_Result
	End Function 'p_ConvertValue

	Friend Overridable Sub p_StatusOut(ByVal a_Message As String, ByVal a_ForeColor As System.Drawing.Color, ByVal a_WithBeep As Boolean)
	End Sub 'p_StatusOut

	''' <summary>
	''' Default shows nothing and returns MsgBoxResult.Yes.
	''' </summary>
	Friend Overridable Function p_MsgBox(ByVal a_Owner As System.Windows.Forms.IWin32Window, ByVal a_Prompt As String, ByVal a_Buttons As MsgBoxStyle, ByVal a_Title As String) As MsgBoxResult
		Dim lr_Result As MsgBoxResult = MsgBoxResult.Yes
		Return lr_Result
	End Function 'p_MsgBox

#End Region

#Region "フックメソッド"

	''' <summary>
	''' Dispatches by a_CheckType: "K" runs p_KeyCheck (job 9), "C" p_ContentsCheck (job 18), "R"
	''' p_RelCheck (job 23), and "-" passes without a hook. A hook exception goes to ErrCatch and
	''' yields RET_NG.
	''' </summary>
	Friend Function CheckDriver(ByVal a_CheckType As Char) As Integer
		Dim li_ReturnCode As Integer
		If mfHookSuspended Then
			li_ReturnCode = RET_NG
		Else
			Select Case a_CheckType
				Case "K"c
					Try
						BeforeWFOM(9)
						mfInCheckHookMethod = True
						li_ReturnCode = p_KeyCheck()
						mfInCheckHookMethod = False
					Catch ex As System.Exception
						ErrCatch(9, ex)
						li_ReturnCode = RET_NG
						mfInCheckHookMethod = False
					End Try
					LeaveProc(9)
				Case "C"c
					Try
						BeforeWFOM(18)
						mfInCheckHookMethod = True
						li_ReturnCode = p_ContentsCheck()
						mfInCheckHookMethod = False
					Catch ex As System.Exception
						ErrCatch(18, ex)
						li_ReturnCode = RET_NG
						mfInCheckHookMethod = False
					End Try
					LeaveProc(18)
				' Unlike "K" and "C", the relation check does not set mfInCheckHookMethod.
				Case "R"c
					Try
						BeforeWFOM(23)
						li_ReturnCode = p_RelCheck()
					Catch ex As System.Exception
						ErrCatch(23, ex)
						li_ReturnCode = RET_NG
					End Try
					LeaveProc(23)
				Case "-"c
					li_ReturnCode = RET_OK
				' "=" and unknown types throw outside any Try, so the caller receives the
				' exception.
				Case "="c
					Throw New WorkFrameException("71915,CheckDriver")
				Case Else
					Throw New WorkFrameException("71910,CheckDriver")
			End Select
		End If
		Return li_ReturnCode
	End Function 'CheckDriver

	''' <summary>
	''' The result is left in WorkBool rather than returned.
	''' </summary>
	Friend Sub RelCheckDriver(ByVal a_SkipBefore As Boolean)
		' Both option characters are read at position 13.
		Dim lc_FormOption As Char = DOPL.GetOptionChar(mRelCheckOption, 13)
		Dim lc_ItemOption As Char = DOPL.GetOptionChar(mItemRelCheckOption, 13)
		If mfHookSuspended Then
			WorkBool = False
		Else
			' The form-level check runs for "L" when a form is attached or for "C" when none is;
			' otherwise WorkBool starts as True. Example: no form with option "L" skips
			' p_FormRelCheck.
			If (myForm IsNot Nothing AndAlso lc_FormOption = "L"c) OrElse (myForm Is Nothing AndAlso lc_FormOption = "C"c) Then
				Try
					BeforeFH_GP(114)
					mfInItemRelCheckHookMethod = True
					WorkBool = p_FormRelCheck()
					mfInItemRelCheckHookMethod = False
				Catch ex As System.Exception
					ErrCatch(114, ex)
					WorkBool = False
				End Try
				' Called outside the Try, so a forbidden-cursor exception reaches the caller.
				BeforeCurPosMove(114)
			Else
				WorkBool = True
			End If
		End If

		If mfHookSuspended Then
			WorkBool = False
		ElseIf (myForm IsNot Nothing AndAlso lc_ItemOption = "L"c) OrElse lc_ItemOption = "M"c OrElse (myForm Is Nothing AndAlso lc_ItemOption = "C"c) Then
			Try
				BeforeWFOM(14)
				' a_SkipBefore True omits the before hook but still runs p_ItemRelCheck.
				If Not a_SkipBefore Then
					mfInItemRelCheckHookMethod = True
					WorkBool = p_BeforeItemRelCheck()
					mfInItemRelCheckHookMethod = False
				End If
				mfInItemRelCheckHookMethod = True
				WorkBool = p_ItemRelCheck()
				mfInItemRelCheckHookMethod = False
			Catch ex As System.Exception
				ErrCatch(14, ex)
				WorkBool = False
			End Try
			BeforeCurPosMove(14)
		End If
	End Sub 'RelCheckDriver

	''' <summary>
	''' Chooses the handler from mAfterSetOption at position Qx: "i" runs p_AfterSet as job 40, "I"
	''' runs it as job 2 unless RunOptionLocalPiece is set, "=" does nothing, and any other
	''' character calls m_AfterSet directly without ErrCatch. The hook receives the item's CpPx.
	''' </summary>
	Friend Sub AfterSetDriver(ByVal a_Item As ItemBase, ByVal a_Reason As Short)
		Dim lc_Option As Char = DOPL.GetOptionChar(mAfterSetOption, Qx)
		If Not mfHookSuspended Then
			If lc_Option = "i"c Then
				Try
					BeforeWFOM(40)
					p_AfterSet(a_Item.CpPx, a_Reason)
				Catch ex As System.Exception
					ErrCatch(40, ex)
				End Try
				BeforeCurPosMove(40)
			ElseIf lc_Option = "I"c Then
				If Not RunOptionLocalPiece Then
					Try
						BeforeWFOM(2)
						p_AfterSet(a_Item.CpPx, a_Reason)
					Catch ex As System.Exception
						ErrCatch(2, ex)
					End Try
					BeforeCurPosMove(2)
				End If
			ElseIf lc_Option <> "="c Then
				m_AfterSet(a_Item.CpPx, a_Reason)
			End If
		End If
	End Sub 'AfterSetDriver

	''' <summary>
	''' Reads the same option character as AfterSetDriver; "=" or a suspended driver skips SetValue.
	''' </summary>
	Friend Sub SetValueDriver(ByVal a_Item As ItemBase, ByVal a_Reason As Short)
		Dim lc_Option As Char = DOPL.GetOptionChar(mAfterSetOption, Qx)
		If Not mfHookSuspended AndAlso lc_Option <> "="c Then
			a_Item.SetValue(Nothing, a_Reason)
		End If
	End Sub 'SetValueDriver

	''' <summary>
	''' Only the form kind sets mfInDerivedHookMethod, and a kind other than form or item calls no
	''' hook. Px must be unchanged when the hook returns; otherwise the throw is caught here and
	''' passed to ErrCatch(202).
	''' </summary>
	Friend Sub DerivedRelCheckDriver(ByVal a_Kind As Integer)
		Try
			BeforeWFOM(202)
			Dim li_Px As Integer = Px
			If a_Kind = DERIVEDREL_FORM Then
				mfInDerivedHookMethod = True
				p_DerivedRelCheck(DERIVEDREL_FORM)
				mfInDerivedHookMethod = False
			ElseIf a_Kind = DERIVEDREL_ITEM Then
				p_DerivedRelCheck(DERIVEDREL_ITEM)
			End If
			If Px <> li_Px Then
				Throw New WorkFrameException("6180,DerivedRelCheckDriver")
			End If
		Catch ex As System.Exception
			ErrCatch(202, ex)
		End Try
		LeaveProc(202)
	End Sub 'DerivedRelCheckDriver

	''' <summary>
	''' Recalculates head (unless a_ExceptHead), body, equal-body and tail in that order, skipping
	''' areas whose count is 0; the last non-OK code wins. Example: head 1, body 0, tail 2 returns
	''' 2. An exception anywhere yields RET_OK and discards earlier codes.
	''' </summary>
	Friend Function RecalcAllDriver(ByVal a_ExceptHead As Boolean) As Integer
		' Skipping the head requires mfRecalcAllEnabled; this throw happens before the Try and so
		' reaches the caller.
		If a_ExceptHead AndAlso Not mfRecalcAllEnabled Then
			Throw New WorkFrameException("81505,RecalcAllDriver")
		End If
		Dim li_ReturnCode As Integer = RET_OK
		If Not mfHookSuspended Then
			DerivedOrigin = String.Empty
			Dim lb_RecalcMode As Boolean = RecalcMode
			Try
				BeforeWFOM(213)
				DerivedOrigin = String.Empty
				If Not a_ExceptHead AndAlso HeadV > 0 Then
					RecalcMode = True
					mfInDerivedHookMethod = True
					Dim li_HdReturnCode As Integer = gc_HeadAreaEnabled()
					mfInDerivedHookMethod = False
					RecalcMode = lb_RecalcMode
					If li_HdReturnCode <> RET_OK Then
						li_ReturnCode = li_HdReturnCode
					End If
				End If
				' The body and equal-body passes set RecalcMode per row inside p_RecalcBdDe and
				' p_RecalcEdDe.
				If BodyV > 0 Then
					Dim li_BdReturnCode As Integer = p_Recalc()
					If li_BdReturnCode <> RET_OK Then
						li_ReturnCode = li_BdReturnCode
					End If
				End If
				If EBodyV > 0 Then
					Dim li_EdReturnCode As Integer = p_RecalcEd()
					If li_EdReturnCode <> RET_OK Then
						li_ReturnCode = li_EdReturnCode
					End If
				End If
				If TailV > 0 Then
					RecalcMode = True
					mfInDerivedHookMethod = True
					Dim li_TlReturnCode As Integer = gc_TailAreaEnabled()
					mfInDerivedHookMethod = False
					RecalcMode = lb_RecalcMode
					If li_TlReturnCode <> RET_OK Then
						li_ReturnCode = li_TlReturnCode
					End If
				End If
			Catch ex As System.Exception
				RecalcMode = lb_RecalcMode
				ErrCatch(213, ex)
				li_ReturnCode = RET_OK
			End Try
			' Clears mRecoverPx without throwing.
			ProcAfterCurPosMove(213)
		End If
		Return li_ReturnCode
	End Function 'RecalcAllDriver

	''' <summary>
	''' Runs the head hook as job 203 with RecalcMode True; an exception restores RecalcMode and
	''' yields RET_OK.
	''' </summary>
	Friend Function RecalcHdDriver() As Integer
		Dim li_ReturnCode As Integer
		If mfHookSuspended Then
			li_ReturnCode = RET_OK
		Else
			Dim lb_RecalcMode As Boolean = RecalcMode
			Try
				BeforeWFOM(203)
				RecalcMode = True
				mfInDerivedHookMethod = True
				li_ReturnCode = gc_HeadAreaEnabled()
				mfInDerivedHookMethod = False
				RecalcMode = lb_RecalcMode
			Catch ex As System.Exception
				RecalcMode = lb_RecalcMode
				ErrCatch(203, ex)
				li_ReturnCode = RET_OK
			End Try
			ProcAfterCurPosMove(203)
		End If
		Return li_ReturnCode
	End Function 'RecalcHdDriver

	''' <summary>
	''' Runs p_InitializePx only when hooks are not suspended, derivation is enabled and
	''' RunOptionLocalPiece is off; mfInDerivePx and DerivedByInitVal are True for the duration.
	''' </summary>
	Friend Sub DerivePxHdDriver(ByVal a_Px As Integer)
		If Not mfHookSuspended AndAlso mfDeriveEnabled AndAlso Not RunOptionLocalPiece Then
			mfInDerivePx = True
			Try
				Dim li_Px As Integer = a_Px
				DerivedByInitVal = True
				mfInDerivedHookMethod = True
				BeforeWFOM(203)
				p_InitializePx()
				mfInDerivedHookMethod = False
				DerivedByInitVal = False
				If a_Px <> li_Px Then
					Throw New WorkFrameException("6200,DerivedPx")
				End If
			Catch ex As System.Exception
				DerivedByInitVal = False
				ErrCatch(203, ex)
			End Try
			ProcAfterCurPosMove(203)
			mfInDerivePx = False
		End If
	End Sub 'DerivePxHdDriver

	''' <summary>
	''' Suspension returns RET_OK without any pass; an exception from the pass, including the row
	''' checks in p_RecalcBdDe, goes to ErrCatch(204) and yields RET_OK.
	''' </summary>
	Friend Function RecalcBdDriver() As Integer
		Dim li_ReturnCode As Integer
		If mfHookSuspended Then
			li_ReturnCode = RET_OK
		Else
			Try
				BeforeWFOM(204)
				li_ReturnCode = p_Recalc()
			Catch ex As System.Exception
				ErrCatch(204, ex)
				li_ReturnCode = RET_OK
			End Try
			ProcAfterCurPosMove(204)
		End If
		Return li_ReturnCode
	End Function 'RecalcBdDriver

	''' <summary>
	''' Does not test mfHookSuspended itself, but each row in p_RecalcBdDe still does, so a
	''' suspended driver steps through the rows without running the hook. mfRecalcForced is True
	''' during the pass and cleared on exception; LeaveProc leaves mRecoverPx as it is.
	''' </summary>
	Friend Function RecalcBdForceDriver() As Integer
		Dim li_ReturnCode As Integer
		Try
			BeforeWFOM(204)
			mfRecalcForced = True
			li_ReturnCode = p_Recalc()
			mfRecalcForced = False
		Catch ex As System.Exception
			mfRecalcForced = False
			ErrCatch(204, ex)
			li_ReturnCode = RET_OK
		End Try
		LeaveProc(204)
		Return li_ReturnCode
	End Function 'RecalcBdForceDriver

	''' <summary>
	''' Records De and Qx before the hook and throws after it if either changed; those throws are
	''' outside the Try, so they end the enclosing p_Recalc loop, whose Finally still restores the
	''' rows.
	''' </summary>
	Friend Function p_RecalcBdDe() As Integer
		Dim li_De As Integer = De
		Dim li_Qx As Integer = Qx
		Dim li_ReturnCode As Integer
		If mfHookSuspended Then
			li_ReturnCode = RET_OK
		Else
			Dim lb_RecalcMode As Boolean = RecalcMode
			Try
				BeforeWFOM(205)
				RecalcMode = True
				mfInDerivedHookMethod = True
				li_ReturnCode = gc_BodyAreaEnabled()
				mfInDerivedHookMethod = False
				RecalcMode = lb_RecalcMode
			Catch ex As System.Exception
				RecalcMode = lb_RecalcMode
				ErrCatch(205, ex)
				li_ReturnCode = RET_OK
			End Try
			ProcAfterCurPosMove(205)
		End If
		If De <> li_De Then
			Throw New WorkFrameException("43710,RecalcBdDeDriver")
		End If
		If Qx <> li_Qx Then
			Throw New WorkFrameException("43711,RecalcBdDeDriver")
		End If
		Return li_ReturnCode
	End Function 'p_RecalcBdDe

	''' <summary>
	''' Same gate and flags as DerivePxHdDriver, running p_DeriveDeByInitVal as job 205;
	''' DerivePxBdDriver below differs only in its exception text.
	''' </summary>
	Friend Sub DerivePxBdDeDriver(ByVal a_Px As Integer)
		If Not mfHookSuspended AndAlso mfDeriveEnabled AndAlso Not RunOptionLocalPiece Then
			mfInDerivePx = True
			Try
				Dim li_Px As Integer = a_Px
				DerivedByInitVal = True
				mfInDerivedHookMethod = True
				BeforeWFOM(205)
				p_DeriveDeByInitVal()
				mfInDerivedHookMethod = False
				DerivedByInitVal = False
				If a_Px <> li_Px Then
					Throw New WorkFrameException("6240,DerivedPx")
				End If
			Catch ex As System.Exception
				DerivedByInitVal = False
				ErrCatch(205, ex)
			End Try
			ProcAfterCurPosMove(205)
			mfInDerivePx = False
		End If
	End Sub 'DerivePxBdDeDriver

	Friend Sub DerivePxBdDriver(ByVal a_Px As Integer)
		If Not mfHookSuspended AndAlso mfDeriveEnabled AndAlso Not RunOptionLocalPiece Then
			mfInDerivePx = True
			Try
				Dim li_Px As Integer = a_Px
				DerivedByInitVal = True
				mfInDerivedHookMethod = True
				BeforeWFOM(205)
				p_DeriveDeByInitVal()
				mfInDerivedHookMethod = False
				DerivedByInitVal = False
				If a_Px <> li_Px Then
					Throw New WorkFrameException("6220,DerivedPx")
				End If
			Catch ex As System.Exception
				DerivedByInitVal = False
				ErrCatch(205, ex)
			End Try
			ProcAfterCurPosMove(205)
			mfInDerivePx = False
		End If
	End Sub 'DerivePxBdDriver

	''' <summary>
	''' Equal-body counterpart of RecalcBdDriver, under job 206.
	''' </summary>
	Friend Function RecalcEdDriver() As Integer
		Dim li_ReturnCode As Integer
		If mfHookSuspended Then
			li_ReturnCode = RET_OK
		Else
			Try
				BeforeWFOM(206)
				li_ReturnCode = p_RecalcEd()
			Catch ex As System.Exception
				ErrCatch(206, ex)
				li_ReturnCode = RET_OK
			End Try
			ProcAfterCurPosMove(206)
		End If
		Return li_ReturnCode
	End Function 'RecalcEdDriver

	''' <summary>
	''' Equal-body counterpart of RecalcBdForceDriver, with the same behaviour under suspension.
	''' </summary>
	Friend Function RecalcEdForceDriver() As Integer
		Dim li_ReturnCode As Integer
		Try
			BeforeWFOM(206)
			mfRecalcForced = True
			li_ReturnCode = p_RecalcEd()
			mfRecalcForced = False
		Catch ex As System.Exception
			mfRecalcForced = False
			ErrCatch(206, ex)
			li_ReturnCode = RET_OK
		End Try
		LeaveProc(206)
		Return li_ReturnCode
	End Function 'RecalcEdForceDriver

	''' <summary>
	''' Same De and Qx guard as p_RecalcBdDe, around gc_EBodyAreaEnabled as job 207.
	''' </summary>
	Friend Function p_RecalcEdDe() As Integer
		Dim li_De As Integer = De
		Dim li_Qx As Integer = Qx
		Dim li_ReturnCode As Integer
		If mfHookSuspended Then
			li_ReturnCode = RET_OK
		Else
			Dim lb_RecalcMode As Boolean = RecalcMode
			Try
				BeforeWFOM(207)
				RecalcMode = True
				mfInDerivedHookMethod = True
				li_ReturnCode = gc_EBodyAreaEnabled()
				mfInDerivedHookMethod = False
				RecalcMode = lb_RecalcMode
			Catch ex As System.Exception
				RecalcMode = lb_RecalcMode
				ErrCatch(207, ex)
				li_ReturnCode = RET_OK
			End Try
			ProcAfterCurPosMove(207)
		End If
		If De <> li_De Then
			Throw New WorkFrameException("43720,RecalcEdDeDriver")
		End If
		If Qx <> li_Qx Then
			Throw New WorkFrameException("43721,RecalcEdDeDriver")
		End If
		Return li_ReturnCode
	End Function 'p_RecalcEdDe

	''' <summary>
	''' Runs p_DeriveDeFromUpperItemDe as job 207; DerivePxEdDriver below is the same apart from its
	''' exception text.
	''' </summary>
	Friend Sub DerivePxEdDeDriver(ByVal a_Px As Integer)
		If Not mfHookSuspended AndAlso mfDeriveEnabled AndAlso Not RunOptionLocalPiece Then
			mfInDerivePx = True
			Try
				Dim li_Px As Integer = a_Px
				DerivedByInitVal = True
				mfInDerivedHookMethod = True
				BeforeWFOM(207)
				p_DeriveDeFromUpperItemDe()
				mfInDerivedHookMethod = False
				DerivedByInitVal = False
				If a_Px <> li_Px Then
					Throw New WorkFrameException("6250,DerivedPx")
				End If
			Catch ex As System.Exception
				DerivedByInitVal = False
				ErrCatch(207, ex)
			End Try
			ProcAfterCurPosMove(207)
			mfInDerivePx = False
		End If
	End Sub 'DerivePxEdDeDriver

	Friend Sub DerivePxEdDriver(ByVal a_Px As Integer)
		If Not mfHookSuspended AndAlso mfDeriveEnabled AndAlso Not RunOptionLocalPiece Then
			mfInDerivePx = True
			Try
				Dim li_Px As Integer = a_Px
				DerivedByInitVal = True
				mfInDerivedHookMethod = True
				BeforeWFOM(207)
				p_DeriveDeFromUpperItemDe()
				mfInDerivedHookMethod = False
				DerivedByInitVal = False
				If a_Px <> li_Px Then
					Throw New WorkFrameException("6230,DerivedPx")
				End If
			Catch ex As System.Exception
				DerivedByInitVal = False
				ErrCatch(207, ex)
			End Try
			ProcAfterCurPosMove(207)
			mfInDerivePx = False
		End If
	End Sub 'DerivePxEdDriver

	''' <summary>
	''' Tail counterpart of RecalcHdDriver, under job 208.
	''' </summary>
	Friend Function RecalcTlDriver() As Integer
		Dim li_ReturnCode As Integer
		If mfHookSuspended Then
			li_ReturnCode = RET_OK
		Else
			Dim lb_RecalcMode As Boolean = RecalcMode
			Try
				BeforeWFOM(208)
				RecalcMode = True
				mfInDerivedHookMethod = True
				li_ReturnCode = gc_TailAreaEnabled()
				mfInDerivedHookMethod = False
				RecalcMode = lb_RecalcMode
			Catch ex As System.Exception
				RecalcMode = lb_RecalcMode
				ErrCatch(208, ex)
				li_ReturnCode = RET_OK
			End Try
			ProcAfterCurPosMove(208)
		End If
		Return li_ReturnCode
	End Function 'RecalcTlDriver

	''' <summary>
	''' Runs p_InitializeDe as job 208 under the same gate and flags as the other DerivePx drivers.
	''' </summary>
	Friend Sub DerivePxTlDriver(ByVal a_Px As Integer)
		If Not mfHookSuspended AndAlso mfDeriveEnabled AndAlso Not RunOptionLocalPiece Then
			mfInDerivePx = True
			Try
				Dim li_Px As Integer = a_Px
				DerivedByInitVal = True
				mfInDerivedHookMethod = True
				BeforeWFOM(208)
				p_InitializeDe()
				mfInDerivedHookMethod = False
				DerivedByInitVal = False
				If a_Px <> li_Px Then
					Throw New WorkFrameException("6210,DerivedPx")
				End If
			Catch ex As System.Exception
				DerivedByInitVal = False
				ErrCatch(208, ex)
			End Try
			ProcAfterCurPosMove(208)
			mfInDerivePx = False
		End If
	End Sub 'DerivePxTlDriver

	''' <summary>
	''' Returns m_OccurError's code, or 0 (RET_OK) if it throws; mRecoverPx is cleared afterwards in
	''' both cases.
	''' </summary>
	Friend Function OccurErrorDriver(ByVal a_ErrorNo As Integer, ByVal a_Exception As System.Exception, ByVal a_Info As String) As Integer
		Dim li_ReturnCode As Integer = 0
		Try
			BeforeWFOM(215)
			li_ReturnCode = m_OccurError(a_ErrorNo, a_Exception, a_Info)
		Catch ex As System.Exception
			ErrCatch(215, ex)
		End Try
		ProcAfterCurPosMove(215)
		Return li_ReturnCode
	End Function 'OccurErrorDriver

#End Region

End Class 'DriverSuper
