' Holds one ItemBase per logical position (Px), laid out as head items, repeated body rows,
' repeated extra-body rows and tail items, and maps each Px to a per-column index (Qx) that
' selects one character in each flag map and one RepItem. CheckMain takes an entered value through
' conversion, check hooks, status update and derived processing. The InitVal and ClearDe families
' reset whole areas or single rows and notify the overridable On* hooks. Setup has an order: n5
' sets the row counts, FormSetup22Common derives the area widths from them, and n9, n3 and n2 then
' allocate and fill the items and maps. Child forms register in a sorted id list held by the root
' form.
Option Strict On
Option Explicit On 

''' <summary>
''' The constructor, AddDescendant and n9 cast Me to FormBase with DirectCast, so a concrete
''' subclass that is not a FormBase fails at construction.
''' </summary>
Public MustInherit Class FormSuper
    Inherits DriverSuper


    ''' <summary>
    ''' セントラル主導モードでの応答メソッド呼出しのリクエストコード
    ''' </summary>
    Friend Const REQUEST_RESPONSE_CODE_ITEM_LEAD As Integer = 1

    ''' <summary>
    ''' セントラル主導モードでの CloseEntry メソッド呼出しのリクエストコード
    ''' </summary>
    Friend Const REQUEST_RESPONSE_CODE_CLOSE_ENTRY As Integer = 2

    ''' <summary>
    ''' セントラル主導モードでの画面系終了メソッド呼出しのリクエストコード
    ''' </summary>
    Friend Const REQUEST_RESPONSE_CODE_EMERGENCY_EXIT As Integer = 3

    Public CentralLeadResponse As Boolean = False
    Public RequestResponseCode As Integer

    ''' <summary>
    ''' フォーム・オブジェクトのキャプションを保持します。
    ''' </summary>
    Public Caption As String = String.Empty

    ''' <summary>
    ''' 画面系終了時の点滅コードを保持します。
    ''' </summary>
    Public CloseCode As Integer = -1

    ''' <summary>
    ''' 振り出しブロック番号
    ''' </summary>
    ''' <remarks>
    ''' プレゼンテーション用
    ''' </remarks>
    Friend m_StartBlock As Integer = -1

    ''' <summary>
    ''' 再開ブロック番号
    ''' </summary>
    ''' <remarks>
    ''' プレゼンテーション用
    ''' </remarks>
    Friend m_RestartBlock As Integer = -1

    ''' <summary>
    ''' FastRst 機能使用中であることを示す
    ''' </summary>
    ''' <remarks>
    ''' プレゼンテーション用
    ''' </remarks>
    Friend m_FastRst As Int16 = 0

    Public ExplicitExec As Boolean = False
    ''' <summary>
    ''' -1 makes IsInBlock accept every block number. Any other value limits IsError to items whose
    ''' 餓 equals it. In block mode, when DOPL.謹(m_CpOptions) gives '1', CompletionCheckHelper skips
    ''' items of other blocks.
    ''' </summary>
    Protected Friend ActiveBlockNo As Integer = -1
    ''' <summary>
    ''' Flag strings indexed by Qx through DOPL.君. CheckMain reads bn, bl, bk and bo,
    ''' ResetIncoherent and n4 read bp, and mr reads bh. n2 runs each map through PadToItemCount,
    ''' except bc and bf, which get a target of five.
    ''' </summary>
    Protected bc As String = String.Empty
    Protected bf As String = String.Empty
    Protected bg As String = String.Empty
    Protected bh As String = String.Empty
    Protected bj As String = String.Empty
    Protected bk As String = String.Empty
    Protected bl As String = String.Empty
    Protected bm As String = String.Empty
    Protected bn As String = String.Empty
    Protected bo As String = String.Empty
    Protected bq As String = String.Empty
    Protected br As String = String.Empty
    Protected bt As String = String.Empty
    Protected bw As String = String.Empty
    Protected b8 As String = String.Empty
    Protected bz As String = String.Empty
    Protected b7 As String = String.Empty
    ''' <summary>
    ''' CheckMain stores the item's exVal, ExStatus and cuVal here before it writes the trial value,
    ''' so the reject branch and the same-value early return can put them back.
    ''' </summary>
    Private m_SavedExStatus As Short
    Private m_SavedExVal As Object
    Private m_SavedCuVal As Object
    Friend Const FLAG_CHECK_YES As Boolean = True
    Friend Const FLAG_CHECK_NO As Boolean = False
    Friend Const FLAG_DERIVED_YES As Boolean = True
    Friend Const FLAG_DERIVED_NO As Boolean = False
    Friend Const FLAG_DISPLAY_YES As Boolean = True
    Friend Const FLAG_DISPLAY_NO As Boolean = False

    ''' <summary>
    ''' m_BackToLocalWith が設定されていることを示すビットマスク
    ''' </summary>
    ''' <remarks>
    ''' GetItemValue する前にセットされている
    ''' </remarks>
    Friend Const HOOK_RESULT_BACK_TO_LOCAL_WITH As Int16 = &H2000

    ''' <summary>
    ''' 設定された m_BackToLocalWith のデータ型が異常なことを示すビットマスク
    ''' </summary>
    ''' <remarks>
    ''' GetItemValue する前に判断できる
    ''' </remarks>
    Friend Const HOOK_RESULT_BACK_TO_LOCAL_WITH_WITH_ERROR As Int16 = &H1000

    Friend m_LocalHookCode As Short = 0
    Friend m_LocalHookPx As Integer = 0
    Friend m_LocalHookOption As Long = 0L
    Friend m_LocalHookActive As Boolean = False
    Friend m_LocalHookName As String = String.Empty
    Friend m_LocalHookValue As Object = Nothing
    ''' <summary>
    ''' CheckMain resets this to 0 just before the derived hook runs, and n7 raises it. A nonzero
    ''' count afterwards adds HOOK_RESULT_DERIVED to m_HookResult.
    ''' </summary>
    Private m_DerivedCount As Integer
    ''' <summary>
    ''' Set to the checked Px only while 附 runs in CheckPreCheckSubHelper, then restored, so nested
    ''' checks see their own position. It starts at -1.
    ''' </summary>
    Friend m_CheckPx As Integer = -1
    ''' <summary>
    ''' True until the first InitValAllHelper run. That run saves TpStr into 貝 for every item, even
    ''' when the head is skipped. CheckMain's skip path needs this and throws 71733 when 貝 is
    ''' Nothing.
    ''' </summary>
    Private m_FirstInit As Boolean = True
    ''' <summary>
    ''' True only while 転 runs for an item during an InitValAllHelper call with pm_WithHook.
    ''' </summary>
    Friend m_InInitHook As Boolean = False
    Friend Const INIT_HOOK_NO As Boolean = False
    Friend Const INIT_HOOK_YES As Boolean = True
    ''' <summary>
    ''' mz sets this and m9 clears it, bracketing one value assignment.
    ''' </summary>
    Friend m_InSafeSet As Boolean = False
    ''' <summary>
    ''' n2 sets this to the opposite of m_RunOptionKeepCheckCode. When it is True, SetFocusLogically
    ''' throws for an item whose 販(Mode) is false; otherwise it quietly records -1 in 模.
    ''' </summary>
    Public ExceptionOfSetFocusLogically As Boolean
    Protected BeginPrgDone As Boolean = False
    Friend m_Prepared As Boolean = False
    ''' <summary>
    ''' CheckSystemInternal throws unless this is True. n3 calls it first on the local side (myForm
    ''' set).
    ''' </summary>
    Friend m_SystemInternal As Boolean = False
    ''' <summary>
    ''' High-water marks of LastDe and LastEDe, kept by SetLastDe and SetLastEDe. With
    ''' m_RunOptionLimitInit the init loops stop at this mark plus 2 and then reset it to 0. The
    ''' large start value lets the first limited init cover every row up to MaxDe or MaxEDe.
    ''' </summary>
    Friend m_MaxUsedDe As Integer = 99999999
    Friend m_MaxUsedEDe As Integer = 99999999
    ''' <summary>
    ''' n5 stores the display counts minus one here and copies them into MaxDspC and MaxEDspC.
    ''' </summary>
    Public MaxDsp As Integer
    Public MaxEDsp As Integer
    Public MaxDspC As Integer
    Public MaxEDspC As Integer
    ''' <summary>
    ''' Area boundaries in Px order: head 0 to BodyPx - 1, body BodyPx to EBodyPx - 1, extra body
    ''' EBodyPx to TailPx - 1, tail TailPx to PrpC - 1. FormSetup22Common sets them, and nb and
    ''' nearly every loop below depends on them.
    ''' </summary>
    Public BodyPx As Integer
    Public EBodyPx As Integer
    Public TailPx As Integer
    Public PrpC As Integer
    ''' <summary>
    ''' A child form takes its parent's WL in the constructor; the root starts with Nothing.
    ''' </summary>
    Public WL As Object
    ''' <summary>
    ''' SavePxes allows 20 pending saves; the array is declared with upper bound PX_STACK_SIZE.
    ''' </summary>
    Private Const PX_STACK_SIZE As Integer = 20
    Friend m_PxStack(PX_STACK_SIZE) As Integer
    Private m_PxStackCount As Integer = 0
    ''' <summary>
    ''' Both use -1 for none. CompleteCheck resets them, then records the first focusable problem
    ''' item and the first problem item of any kind. IsError writes only m_FirstErrorPx, and only
    ''' when it finds a qualifying item.
    ''' </summary>
    Friend m_FirstErrorPx As Integer
    Friend m_FirstMissingPx As Integer
    ''' <summary>
    ''' SetModified sets this to Mode after a full InitVal; InitValBd, InitValEd and ClearDe reset
    ''' it to 0.
    ''' </summary>
    Public InitValStatus As Integer
    Friend m_ModeFixed As Boolean = False
    ''' <summary>
    ''' Starts in display mode; in that mode ClearDe and ClearDeAndInOutMode only beep.
    ''' </summary>
    Public Mode As Integer = MODE_Indicate
    Public Const MODE_Append As Integer = 1
    Public Const MODE_AppendCurrent As Integer = 15
    Public Const MODE_AppendWithoutHead As Integer = 16
    Public Const MODE_Select As Integer = 2
    Public Const MODE_SelectClear As Integer = 25
    Public Const MODE_Indicate As Integer = 3
    Public Const MODE_Update As Integer = 4
    ''' <summary>
    ''' Result of the latest CheckMain. RecalcDoCheck throws 71797 when CheckMain's return value
    ''' differs from it.
    ''' </summary>
    Protected CheckCode As Integer
    ''' <summary>
    ''' ChOprtLater records an accepted request here; Mode itself is not changed.
    ''' </summary>
    Friend m_LaterMode As Integer
    Protected MainFormFile As String = String.Empty
    Friend m_ForceDerived As Boolean = False
    ''' <summary>
    ''' False only when the new value equals the previous cuVal and the previous check code was 0.
    ''' It is passed to the local derived hook and tested by mr kinds 9 and 10.
    ''' </summary>
    Friend m_ValueChanged As Boolean
    ''' <summary>
    ''' Holds the value under check while check hooks run. CheckMain reads it back afterwards, so a
    ''' hook that writes sy replaces the entered value. CheckPreCheckSubHelper may turn a zero
    ''' wrapper here back into Nothing.
    ''' </summary>
    Protected Friend sy As Object
    Private m_SameValue As Boolean
    ''' <summary>
    ''' The check code the item carried when CheckMain started, taken from item.獲. In
    ''' keep-check-code mode, CheckMain stores each result back into item.獲.
    ''' </summary>
    Friend m_PrevCheckCode As Integer
    ''' <summary>
    ''' Accumulated HOOK_RESULT_* bits of the latest CheckMain, which starts it at 0. SetHookResult
    ''' ORs bits in and ClearHookResult masks them out.
    ''' </summary>
    Friend m_HookResult As Short
    Friend Const HOOK_RESULT_UNCHANGED As Short = 1
    Friend Const HOOK_RESULT_DISPLAYED As Short = 2
    Friend Const HOOK_RESULT_RESTORED As Short = 4
    Friend Const HOOK_RESULT_STATUS_KEPT As Short = 8
    Friend Const HOOK_RESULT_STATUS_OK As Short = 16
    Friend Const HOOK_RESULT_STATUS_SET As Short = 32
    Friend Const HOOK_RESULT_STATUS_ERROR As Short = 64
    Friend Const HOOK_RESULT_RELATION_ERROR As Short = 128
    Friend Const HOOK_RESULT_DERIVED_ERROR As Short = 256
    Friend Const HOOK_RESULT_VALUE_SET As Short = 512
    Friend Const HOOK_RESULT_DERIVED As Short = 1024
    ''' <summary>
    ''' Cleared at the start of every CheckMain. BackToLocalWith sets it, and only from inside a
    ''' check or relation-check hook.
    ''' </summary>
    Friend m_BackToLocalWith As Object
    ''' <summary>
    ''' Position and code of the last failing item seen by RecalcDoCheck; a later failure overwrites
    ''' an earlier one.
    ''' </summary>
    Friend m_RecalcErrorPx As Integer
    Friend m_RecalcErrorCode As Integer
    Public DerivedFrom As String = String.Empty
    Public SetDerivedOrigin As String = String.Empty
    Public SetDerivedFrom As String = String.Empty
    Public DerivedCanceled As Boolean = False

    ''' <summary>
    ''' メインフォームのタイトルを保持します。
    ''' </summary>
    Public MyTitle As String = String.Empty

    Protected Friend MyTool As String
    Public myFormHook As Object
    Public myPath As String
    Public MyBinPath As String
    ''' <summary>
    ''' On the root form these track the most recently constructed form of the tree. AddDescendant
    ''' saves the previous pair into the new child's SavedFormBaseId and SavedFormBase.
    ''' </summary>
    Public CurrentFormBaseId As Integer = -1
    Public CurrentFormBase As FormBase
    Protected SavedFormBaseId As Integer = -1
    Protected SavedFormBase As FormBase
    ''' <summary>
    ''' The parent's myForm for a child, Nothing for the root.
    ''' </summary>
    Friend ReadOnly m_ParentForm As Form
    Friend m_Common As CommonBase
    ''' <summary>
    ''' One ItemBase per Px. n9 allocates PrpC entries, and they are reached only through nb, which
    ''' rejects positions out of range.
    ''' </summary>
    Private m_Items() As ItemBase
    ''' <summary>
    ''' One template per body and extra-body column (BodyV + EBodyV entries), allocated by n9 only
    ''' when that sum is positive.
    ''' </summary>
    Friend m_BodyTemplates() As ItemBase
    ''' <summary>
    ''' CpInit adds this to a negative 餓 when DOPL.型 gives '1' for position 9 of m_CpOptions, so -3
    ''' becomes 497.
    ''' </summary>
    Friend Const BLOCK_NO_OFFSET As Short = 500
    ''' <summary>
    ''' Comes from bit 30 of the kz options or bit 0 of the jk options. The central-side paths of
    ''' InitValAll, InitValBd, InitValEd and ClearDe throw when it is False.
    ''' </summary>
    Friend m_CentralLeadEnabled As Boolean
    Protected RunOptionProjOptimizeCaTransfer As Boolean
    Friend m_RunOptionBit00 As Boolean
    Friend m_RunOptionKeepCheckCode As Boolean
    Friend m_RunOptionLimitInit As Boolean
    Friend m_RunOptionLengthCheckSkip As Boolean
    Friend m_RunOptionBit09 As Boolean
    Friend m_RunOptionRecalcDerive As Boolean
    Friend m_RunOptionBit17 As Boolean
    Friend m_RunOptionBlockMode As Boolean
    Friend m_RunOptionBit26 As Boolean
    Private m_RunOptionTrimString As Boolean
    Friend m_RunOptionBit06 As Boolean = False
    Friend m_RunOptionBit12 As Boolean = False
    Friend m_RunOptionZeroIsEmpty As Boolean
    Friend m_RunOptionBit03 As Boolean
    Friend m_RunOptionBit08 As Boolean
    Friend m_RunOptionBit13 As Boolean
    Friend m_RunOptionSkipPreInit As Boolean
    Friend m_RunOptionBit14 As Boolean
    Friend m_RunOptionBit15 As Boolean
    Friend m_RunOptionBit16 As Boolean
    ''' <summary>
    ''' CpInit reads positions 8 and 9 of this string through DOPL.型, and CompletionCheckHelper
    ''' tests DOPL.謹 of it; a '1' switches the related behaviour on.
    ''' </summary>
    Friend m_CpOptions As String = "0100000000"
    Protected Friend RunOptionSpecSubID As String = String.Empty
    ''' <summary>
    ''' n9 sets this to False for five listed main form names and to True for every other name.
    ''' </summary>
    Protected Prohibited As Boolean = False
    ''' <summary>
    ''' Text still waiting to be parsed. n3 loads it, and each GetSmrPrm call removes one field.
    ''' </summary>
    Private m_SmrParams As String
    ''' <summary>
    ''' CheckMain passes HOOK_CODE_4100 to CallLocalHook after a normal check, and HOOK_CODE_3600
    ''' during recalculation when m_RunOptionRecalcDerive is set.
    ''' </summary>
    Friend Const HOOK_CODE_0100 As Short = 100
    Friend Const HOOK_CODE_0200 As Short = 200
    Friend Const HOOK_CODE_0300 As Short = 300
    Friend Const HOOK_CODE_0400 As Short = 400
    Friend Const HOOK_CODE_0500 As Short = 500
    Friend Const HOOK_CODE_0600 As Short = 600
    Friend Const HOOK_CODE_0700 As Short = 700
    Friend Const HOOK_CODE_0900 As Short = 900
    Friend Const HOOK_CODE_1000 As Short = 1000
    Friend Const HOOK_CODE_1100 As Short = 1100
    Friend Const HOOK_CODE_1200 As Short = 1200
    Friend Const HOOK_CODE_1300 As Short = 1300
    Friend Const HOOK_CODE_1400 As Short = 1400
    Friend Const HOOK_CODE_1500 As Short = 1500
    Friend Const HOOK_CODE_1600 As Short = 1600
    Friend Const HOOK_CODE_1700 As Short = 1700
    Friend Const HOOK_CODE_1800 As Short = 1800
    Friend Const HOOK_CODE_1900 As Short = 1900
    Friend Const HOOK_CODE_2000 As Short = 2000
    Friend Const HOOK_CODE_2100 As Short = 2100
    Friend Const HOOK_CODE_2300 As Short = 2300
    Friend Const HOOK_CODE_2500 As Short = 2500
    Friend Const HOOK_CODE_2600 As Short = 2600
    Friend Const HOOK_CODE_2800 As Short = 2800
    Friend Const HOOK_CODE_3000 As Short = 3000
    Friend Const HOOK_CODE_3100 As Short = 3100
    Friend Const HOOK_CODE_3400 As Short = 3400
    Friend Const HOOK_CODE_3500 As Short = 3500
    Friend Const HOOK_CODE_3600 As Short = 3600
    Friend Const HOOK_CODE_4100 As Short = 4100
    Friend Const HOOK_CODE_4200 As Short = 4200
    Friend Const HOOK_CODE_4300 As Short = 4300
    Friend Const HOOK_CODE_4400 As Short = 4400
    Friend Const HOOK_CODE_4500 As Short = 4500
    Friend Const HOOK_CODE_4600 As Short = 4600
    Friend Const HOOK_CODE_4700 As Short = 4700
    Friend Const HOOK_CODE_4800 As Short = 4800
    Friend Const HOOK_CODE_4900 As Short = 4900
    Friend Const HOOK_CODE_5000 As Short = 5000
    Friend Const HOOK_CODE_5100 As Short = 5100
    ''' <summary>
    ''' Area codes passed to OnClearArea, OnAreaInitStart, OnAreaInitDone, OnDeInit and
    ''' SendCentralRequest.
    ''' </summary>
    Friend Const AREA_HEAD As Byte = 1
    Friend Const AREA_TAIL As Byte = 4
    Friend Const AREA_BODY As Byte = 2
    Friend Const AREA_EBODY As Byte = 3
    Friend Const AREA_ALL_BODY As Byte = 12
    Friend Const AREA_ALL_EBODY As Byte = 13
    Friend Const AREA_ALL As Byte = 21
    Friend Const AREA_ALL_WITHOUT_HEAD As Byte = 22
    ''' <summary>
    ''' List of child forms kept on the root only, sorted by ascending Id and holding
    ''' m_DescendantCount nodes. AddDescendant inserts into it and RemoveDescendant unlinks from it.
    ''' </summary>
    Friend m_Descendants As descendantList
    Friend m_DescendantCount As Integer

    Public MustOverride Sub EmergencyExit()
    Public MustOverride Sub RecalcAll()
    Public MustOverride Sub RecalcHd()
    Public MustOverride Sub RecalcBd()
    Public MustOverride Sub RecalcBdDe()
    Public MustOverride Sub RecalcEd()
    Public MustOverride Sub RecalcEdDe()
    Public MustOverride Sub RecalcTl()
    Protected MustOverride Sub SetMode(ByVal pm_Mode As Integer)
    ''' <summary>
    ''' n3 reports every malformed definition field through this and then keeps parsing.
    ''' </summary>
    Friend MustOverride Sub ShowSmrError(ByVal pm_Message As String)
    Protected MustOverride Function n1() As String

    ''' <summary>
    ''' Without a parent, the new form becomes the root with id -1 and an empty descendant list.
    ''' With a parent, it shares the root, common object, parent form and WL, and registers through
    ''' AddDescendant. Both paths then build the hook option masks.
    ''' </summary>
    Protected Sub New(ByVal pm_ParentFB As FormBase, ByVal pm_Form As Form)
        CurrentFormBase = DirectCast(Me, FormBase)
        SavedFormBase = DirectCast(Me, FormBase)
        myForm = pm_Form
        parentFB = pm_ParentFB
        If pm_ParentFB Is Nothing Then
            baseFB = DirectCast(Me, FormBase)
            m_Common = Nothing
            m_ParentForm = Nothing
            WL = Nothing
            FormBaseId = -1
            baseFB.CurrentFormBaseId = FormBaseId
            baseFB.CurrentFormBase = DirectCast(Me, FormBase)
            baseFB.m_DescendantCount = 0
            baseFB.m_Descendants = Nothing
        Else
            baseFB = pm_ParentFB.baseFB
            m_Common = pm_ParentFB.getCommon()
            m_ParentForm = pm_ParentFB.myForm
            WL = pm_ParentFB.WL
            ' A child needs a root that owns a form and has no parent itself; otherwise
            ' construction stops with a WorkFrameException.
            If baseFB.myForm Is Nothing Then
                Throw New WorkFrameException("846610,FormSuper")
            End If
            If baseFB Is Nothing Then
                Throw New WorkFrameException("846620,FormSuper")
            End If
            If baseFB.parentFB IsNot Nothing Then
                Throw New WorkFrameException("846630,FormSuper")
            End If
            AddDescendant()
        End If
        ' FormHookOption collects one bit per form hook numbered 101 to 148, leaving out only 111
        ' (bit 10). It ends as 2^48 - 1 - 1024 = 281474976709631. Each pass also records the
        ' single-bit mask of its index.
        FormHookOption = 0L
        Dim i As Integer
        Dim itemBit As Long
        Dim j As Integer
        Dim bit As Long = 1L
        For i = 0 To 47
            Select Case i + 101
                Case 111
                Case Else
                    FormHookOption += bit
            End Select
            洋(i) = bit
            bit *= 2L
        Next
        ' ItemHookOption covers item hooks 1 to 44 the same way. It leaves out 24 to 27, 41 and
        ' 42, so six of its 44 bits stay clear.
        ItemHookOption = 0L
        itemBit = 1L
        For j = 0 To 43
            Select Case j + 1
                Case 24 To 27, 41, 42
                Case Else
                    ItemHookOption += itemBit
            End Select
            余(j) = itemBit
            itemBit *= 2L
        Next
    End Sub

    ''' <summary>
    ''' Gives this form the smallest Id not yet in the root's list and makes it the root's current
    ''' form. The list is sorted and its ids are unique, so the first position whose Id exceeds its
    ''' index is a gap. Ids 0, 1 and 3 give 2; ids 0, 1 and 2 give 3 once the walk passes the last
    ''' node.
    ''' </summary>
    Friend Sub AddDescendant()
        Dim newEntry As descendantList
        Dim newId As Integer = -1
        Dim index As Integer
        Dim entry As descendantList
        If baseFB.m_Descendants Is Nothing Then
            newId = 0
        Else
            index = 0
            entry = baseFB.m_Descendants
            Do While entry IsNot Nothing
                If newId < 0 AndAlso index < entry.Id Then
                    newId = index
                End If
                index += 1
                entry = entry.NextItem
                If newId < 0 AndAlso entry Is Nothing Then
                    newId = index
                    Exit Do
                End If
            Loop
        End If
        If newId = -1 Then
            Throw New WorkFrameException("846695,setParentFBHelper")
        End If
        ' The root's previous current form is kept in this form's saved pair before the root is
        ' pointed at this form.
        FormBaseId = newId
        SavedFormBaseId = baseFB.CurrentFormBaseId
        SavedFormBase = baseFB.CurrentFormBase
        baseFB.CurrentFormBaseId = FormBaseId
        baseFB.CurrentFormBase = DirectCast(Me, FormBase)
        ' Inserts the node so the list stays sorted by Id. It goes at the head when its Id is
        ' below the first node's, otherwise before the first larger Id, or at the end.
        Dim previous, following As descendantList
        baseFB.m_DescendantCount += 1
        newEntry = New descendantList(FormBaseId, DirectCast(Me, FormBase))
        If baseFB.m_Descendants Is Nothing Then
            baseFB.m_Descendants = newEntry
        ElseIf FormBaseId < baseFB.m_Descendants.Id Then
            newEntry.NextItem = baseFB.m_Descendants
            baseFB.m_Descendants = newEntry
        Else
            previous = baseFB.m_Descendants
            following = previous.NextItem
            Do
                If following Is Nothing Then
                    previous.NextItem = newEntry
                    Exit Do
                End If
                If FormBaseId < following.Id Then
                    newEntry.NextItem = following
                    previous.NextItem = newEntry
                    Exit Do
                End If
                previous = following
                following = previous.NextItem
            Loop
        End If
    End Sub

    Protected Overridable Sub NormarizeItemMapHelper()
    End Sub

    Friend Overridable Sub AfterInitVal()
    End Sub

    ''' <summary>
    ''' Returns the palette group of the item at pm_Px; any position outside 0 to PrpC - 1 throws.
    ''' </summary>
    Public Function GetCLs(ByVal pm_Px As Integer) As Integer
        Dim result As Integer
        If pm_Px >= 0 AndAlso pm_Px < PrpC Then
            result = nb(pm_Px).GetCLs()
        Else
            Throw New WorkFrameException("｢パラメタの誤り (GetCLs)｣")
        End If
        Return result
    End Function

    ''' <summary>
    ''' Accepts palette groups 0 to 100 inclusive and positions 0 to PrpC - 1. The group is tested
    ''' first, so a call with both wrong reports the group.
    ''' </summary>
    Public Sub SetCLs(ByVal pm_Px As Integer, ByVal pm_Palettes As Integer)
        餅("SetCLs")
        If pm_Palettes < 0 OrElse pm_Palettes > 100 Then
            Throw New WorkFrameException("｢パラメタ 'パレット番号の組' の誤り (SetCLs)｣")
        End If
        If pm_Px >= 0 AndAlso pm_Px < PrpC Then
            nb(pm_Px).SetCLs(pm_Palettes)
        Else
            Throw New WorkFrameException("｢パラメタ '論理項目インデックス' の誤り (SetCLs)｣")
        End If
    End Sub

    ''' <summary>
    ''' The overridable hooks from here to OnBeforeInitVal do nothing in this class, and
    ''' CallLocalHook, RequestHook and RequestString return 0. The init, clear and check paths below
    ''' therefore run without side effects unless a subclass overrides them.
    ''' </summary>
    Protected Friend Overridable Sub nl(ByVal pm_Item As ItemBase)
    End Sub

    Friend Overridable Sub OnBdInitStart(ByVal pm_De As Integer, ByVal pm_Flag As Boolean)
    End Sub

    Friend Overridable Sub OnEdInitStart(ByVal pm_De As Integer, ByVal pm_Flag As Boolean)
    End Sub

    Friend Overridable Sub OnDeInitStart(ByVal pm_De As Integer, ByVal pm_Flag As Boolean)
    End Sub

    Friend Overridable Sub OnAreaInitDone(ByVal pm_Area As Byte)
    End Sub

    Friend Overridable Sub OnBdDeClear(ByVal pm_ClearKind As Integer, ByVal pm_Status As Short)
    End Sub

    Friend Overridable Sub OnEdDeClear(ByVal pm_ClearKind As Integer, ByVal pm_Status As Short)
    End Sub

    Friend Overridable Function CallLocalHook(ByVal pm_HookCode As Short, ByVal pm_Qx As Short, ByVal pm_Changed As Boolean) As Integer
        Dim result As Integer = 0
        Return result
    End Function

    Friend Overridable Function RequestHook(ByVal pm_HookCode As Short, ByVal pm_Px As Integer) As Integer
        Dim result As Integer = 0
        Return result
    End Function

    Friend Overridable Sub OnCentralInitVal(ByVal pm_WithoutHead As Boolean)
    End Sub

    Friend Overridable Sub SendCentralRequest(ByVal pm_Area As Byte, ByVal pm_ClearKind As Integer)
    End Sub

    Friend Overridable Function RequestString(ByVal pm_Name As String, ByVal pm_Px As Integer, ByVal pm_Value As String) As Integer
        Dim result As Integer = 0
        Return result
    End Function

    Friend Overridable Sub OnAreaInitStart(ByVal pm_Area As Byte)
    End Sub

    Friend Overridable Sub OnClearArea(ByVal pm_Area As Byte)
    End Sub

    Friend Overridable Sub OnCheckError(ByVal pm_Px As Integer, ByVal pm_CheckCode As Integer)
    End Sub

    Friend Overridable Sub OnDeInit(ByVal pm_FirstPx As Integer, ByVal pm_Area As Byte, ByVal pm_ClearKind As Integer)
    End Sub

    Friend Overridable Sub OnCpInit(ByVal pm_Item As ItemBase)
    End Sub

    Friend Overridable Sub OnSetFocus(ByVal pm_Px As Integer)
    End Sub

    Friend Overridable Sub OnInOutModeChanged(ByVal pm_Item As ItemBase)
    End Sub

    Friend Overridable Sub OnInvalidCall()
    End Sub

    Friend Overridable Sub OnBdInitDone(ByVal pm_Flag1 As Boolean, ByVal pm_Flag2 As Boolean)
    End Sub

    Friend Overridable Sub OnEdInitDone(ByVal pm_Flag1 As Boolean, ByVal pm_Flag2 As Boolean)
    End Sub

    Friend Overridable Sub OnInitValDone()
    End Sub

    Friend Overridable Sub OnRecalcChecked(ByVal pm_Px As Integer, ByVal pm_Item As ItemBase, ByVal pm_Flag As Boolean)
    End Sub

    Friend Overridable Sub OnLocalInitVal(ByVal pm_WithoutHead As Boolean, ByVal pm_Flag As Boolean)
    End Sub

    Friend Overridable Sub OnBeforeInitVal()
    End Sub

    ''' <summary>
    ''' Raises the counter that CheckMain reads to learn whether the derived hook derived anything.
    ''' </summary>
    Protected Sub n7()
        m_DerivedCount += 1
    End Sub

    ''' <summary>
    ''' Called once after the items are defined. It stores the nine palette colours in DriverSuper,
    ''' extends the flag maps, and requires the first character of bc to summarise bc's characters 1
    ''' to 4. It reads m_RunOptionKeepCheckCode, so kz must run before it.
    ''' </summary>
    Protected Sub n2(ByVal pm_Palette1 As Color, ByVal pm_Palette2 As Color, ByVal pm_Palette3 As Color, ByVal pm_Palette4 As Color, ByVal pm_Palette5 As Color, ByVal pm_Palette6 As Color, ByVal pm_Palette7 As Color, ByVal pm_Palette8 As Color, ByVal pm_Palette9 As Color)
        ExceptionOfSetFocusLogically = Not m_RunOptionKeepCheckCode
        DriverSuper.厦 = pm_Palette1
        DriverSuper.區 = pm_Palette2
        DriverSuper.勵 = pm_Palette3
        DriverSuper.劑 = pm_Palette4
        DriverSuper.剄 = pm_Palette5
        DriverSuper.冦 = pm_Palette6
        DriverSuper.兢 = pm_Palette7
        DriverSuper.儁 = pm_Palette8
        DriverSuper.倆 = pm_Palette9
        ' The target lengths are 48 for ba, 44 for bb, 5 for bc and bf, and 坏 (through
        ' PadToItemCount) for every other map.
        ba &= DOPL.儖("-"c, 48 - ba.Length)
        bc &= DOPL.儖("-"c, 5 - bc.Length)
        bf &= DOPL.儖("-"c, 5 - bf.Length)
        bb &= DOPL.儖("-"c, 44 - bb.Length)
        bg = PadToItemCount(bg)
        bm = PadToItemCount(bm)
        bh = PadToItemCount(bh)
        bj = PadToItemCount(bj)
        bk = PadToItemCount(bk)
        bl = PadToItemCount(bl)
        bn = PadToItemCount(bn)
        bo = PadToItemCount(bo)
        bp = PadToItemCount(bp)
        bq = PadToItemCount(bq)
        br = PadToItemCount(br)
        bt = PadToItemCount(bt)
        bw = PadToItemCount(bw)
        b8 = PadToItemCount(b8)
        bz = PadToItemCount(bz)
        b7 = PadToItemCount(b7)
        ' Called only after all maps are extended, so an override sees them at their target
        ' lengths.
        NormarizeItemMapHelper()
        ' Any 'R' among characters 1 to 4 of bc makes the summary 'R'. Otherwise any 'r' makes it
        ' 'r', otherwise it stays '-'. Character 0 must equal it: "r-r-R" throws 47710 because its
        ' summary is 'R'.
        Dim flag As Char = "-"c
        Dim index As Integer
        Dim summary As String
        For index = 1 To 4
            Dim ch As Char = DOPL.君(bc, index)
            If ch = "R"c Then
                flag = "R"c
            ElseIf ch = "r"c Then
                If flag <> "R"c Then
                    flag = "r"c
                End If
            End If
        Next
        If DOPL.君(bc, 0) <> flag Then
            Throw New WorkFrameException("47710,n2")
        End If
        ' The same merge runs over bg for head, tail, body and extra-body columns, in that order,
        ' and builds a four-character summary.
        flag = "-"c
        For index = 0 To HeadV - 1
            flag = MergeDerivedFlag(DOPL.君(bg, index), flag)
        Next
        summary = String.Empty & flag
        flag = "-"c
        For index = HeadV + BodyV + EBodyV To HeadV + BodyV + EBodyV + TailV - 1
            flag = MergeDerivedFlag(DOPL.君(bg, index), flag)
        Next
        summary &= flag
        flag = "-"c
        For index = HeadV To HeadV + BodyV - 1
            flag = MergeDerivedFlag(DOPL.君(bg, index), flag)
        Next
        summary &= flag
        flag = "-"c
        For index = HeadV + BodyV To HeadV + BodyV + EBodyV - 1
            flag = MergeDerivedFlag(DOPL.君(bg, index), flag)
        Next
        summary &= flag
    End Sub

    ''' <summary>
    ''' Appends DOPL.儖 of '-' with a count of 坏 minus the map's length; a 3-character map with 坏 =
    ''' 10 gets a count of 7. 坏 must already be set by FormSetup22Common.
    ''' </summary>
    Friend Function PadToItemCount(ByVal pm_Map As String) As String
        Dim result As String = pm_Map & DOPL.儖("-"c, 坏 - pm_Map.Length)
        Return result
    End Function

    ''' <summary>
    ''' 'D' always yields 'R'. 'd' yields 'r' unless the running value is already 'R', and any other
    ''' character keeps the running value. Over a range the result is 'R' if any 'D' appears, else
    ''' 'r' if any 'd' appears, else the starting '-'.
    ''' </summary>
    Private Function MergeDerivedFlag(ByVal pm_Flag As Char, ByVal pm_Current As Char) As Char
        Dim result As Char
        Select Case pm_Flag
            Case "D"c
                result = "R"c
            Case "d"c
                If pm_Current <> "R"c Then
                    result = "r"c
                Else
                    result = pm_Current
                End If
            Case Else
                result = pm_Current
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Asks for a mode change that takes effect later; it may be called only inside the hooks its
    ''' error messages name. In recalculation it returns True and records nothing. A different
    ''' target mode is refused (False) when the matching 嶂 test returns True; an accepted mode is
    ''' stored in m_LaterMode.
    ''' </summary>
    Public Function ChOprtLater(ByVal pm_Mode As Integer) As Boolean
        餅("ChOprtLater")
        ' In keep-check-code mode, 嗄 widens the set of permitted contexts; otherwise only 圄,
        ' InRelCheckHookMethod or 嚶 permit the call. Both refusals call OnInvalidCall before
        ' throwing.
        If Not 圄 AndAlso Not InRelCheckHookMethod AndAlso Not 嚶 Then
            If m_RunOptionKeepCheckCode Then
                If Not 嗄 Then
                    OnInvalidCall()
                    Throw New WorkFrameException("｢フックメソッド Response または Check 類または RelCheck 類または Derived 類の中でないので使用できません (ChOprtLater)｣")
                End If
            Else
                OnInvalidCall()
                Throw New WorkFrameException("｢フックメソッド Response または Check 類または RelCheck 類の中でないので使用できません (ChOprtLater)｣")
            End If
        End If
        If RecalcMode Then
            Return True
        End If
        ' A request for the current mode skips the tests and is stored. MODE_AppendCurrent is
        ' tested only when the form is not already in MODE_Append, and MODE_AppendWithoutHead is
        ' never refused. An unknown code throws only when it differs from Mode.
        If pm_Mode <> Mode Then
            Select Case pm_Mode
                Case MODE_Append
                    If 嶂("AppendC") Then
                        Return False
                    End If
                Case MODE_AppendCurrent
                    If Mode <> MODE_Append AndAlso 嶂("AppendC") Then
                        Return False
                    End If
                Case MODE_AppendWithoutHead
                Case MODE_Select
                    If 嶂("SelectCm") Then
                        Return False
                    End If
                Case MODE_SelectClear
                    If 嶂("SelectCm") Then
                        Return False
                    End If
                Case MODE_Indicate
                    If 嶂("Indicate") Then
                        Return False
                    End If
                Case MODE_Update
                    If 嶂("UpdateC") Then
                        Return False
                    End If
                Case Else
                    Throw New WorkFrameException("｢パラメタの誤り (ChOprtLater)｣")
            End Select
        End If
        m_LaterMode = pm_Mode
        Return True
    End Function

    ''' <summary>
    ''' Runs one entered value through the item at pm_Px and returns the check code, 0 meaning
    ''' accepted. The value is converted and stored tentatively, then the hooks chosen by bn run
    ''' against sy. On success the value, status and derived hooks are applied; on failure the
    ''' previous values come back and StatusC becomes 2.
    ''' </summary>
    Friend Function CheckMain(ByVal pm_Px As Integer, ByVal pm_Value As Object, ByVal pm_Status As Short, ByVal pm_SkipSame As Boolean, ByVal pm_Force As Boolean) As Integer
        ' Qx and the row offsets are recomputed from pm_Px and De, so the hooks called below see
        ' this item's column and row.
        Qx = GetQxFromPx(pm_Px)
        PxDe = BodyV * De
        PxEDe = EBodyV * De
        Dim item As ItemBase = nb(pm_Px)
        m_BackToLocalWith = Nothing
        m_HookResult = 0
        ' Used by the same-value test and by m_ValueChanged.
        m_PrevCheckCode = item.獲
        Dim value As Object
        Dim text As String
        Dim checkType As Short
        Dim trimZero, skipCheck As Boolean
        Dim area As Integer
        Dim itemName As String
        Dim checkKind As Char
        Dim isKey, isCheck, isRelCheck, hasCheck As Boolean
        ' Builds text alongside value. The WrpInteger branch formats the number, the WrpDecimal
        ' branch uses toString, the WrpBoolean branch gives "1" or "0", and anything else passes
        ' through item.殕 as a string. An item of code type (栢 = 1 from n3) may not receive an
        ' integer or decimal wrapper.
        If item.南(pm_Value) Then
            value = pm_Value
            text = String.Empty
        ElseIf item.權() Then
            value = pm_Value
            text = DOPL.冩(DirectCast(value, WrpInteger).intValue())
            If item.栢 = 1 Then
                Throw New WorkFrameException("71725,CheckMain")
            End If
        ElseIf item.槊() Then
            value = pm_Value
            text = DirectCast(value, WrpDecimal).toString()
            If item.栢 = 1 Then
                Throw New WorkFrameException("71726,CheckMain")
            End If
        ElseIf item.楙() Then
            value = pm_Value
            If DirectCast(value, WrpBoolean).booleanValue() Then
                text = "1"
            Else
                text = "0"
            End If
        Else
            value = item.殕(CStr(pm_Value))
            text = CStr(value)
            ' For a code-type item with a format, the text goes through item.沮 and then na, so a
            ' result that is blank is stored as Nothing.
            If item.栢 = 1 AndAlso item.FormatChr <> "" Then
                Dim raw As String = item.沮(text.Trim())
                value = na(raw)
            End If
        End If
        ' checkType is the P-field code that n3 stored in the column's RepItem (78 when the field
        ' was '-'). CheckPreCheck treats 70 and 73 specially.
        checkType = 溜(Qx).搆
        ' trimZero holds only in block mode, for a WrpDecimal-branch item whose FormatChr gives
        ' DOPL.馬 a positive position for '.' and ends with '#'. It triggers TrimTrailingZeros
        ' below and is passed to CheckPreCheck as its compare flag.
        trimZero = m_RunOptionBlockMode AndAlso item.槊() AndAlso DOPL.馬(item.FormatChr, ".") > 0 AndAlso item.FormatChr.EndsWith("#")
        skipCheck = False
        ' area gets 1, 3, 5 or 7 for head, body, extra body and tail, and it must equal ComLib.膀
        ' of the item name or 71730 is thrown. A Px at or beyond PrpC gives -1.
        If pm_Px < BodyPx Then
            area = 1
        ElseIf pm_Px < EBodyPx Then
            area = 3
            ' A body row whose index equals LastDe is refused while m_StartBlock is set. Without a
            ' start block, that row skips checking when item.妃(Mode) holds and the call is neither
            ' forced nor a recalculation. The extra body applies the same rule with LastEDe and
            ' m_RestartBlock.
            If m_StartBlock > 0 AndAlso De = LastDe Then
                Throw New WorkFrameException("71727,CheckMain")
            End If
            skipCheck = De = LastDe AndAlso item.妃(Mode) AndAlso m_StartBlock < 0 AndAlso Not pm_Force AndAlso Not RecalcMode
        ElseIf pm_Px < TailPx Then
            area = 5
            If m_RestartBlock > 0 AndAlso De = LastEDe Then
                Throw New WorkFrameException("71728,CheckMain")
            End If
            skipCheck = De = LastEDe AndAlso item.妃(Mode) AndAlso m_RestartBlock < 0 AndAlso Not pm_Force AndAlso Not RecalcMode
        ElseIf pm_Px < PrpC Then
            area = 7
        Else
            area = -1
        End If
        itemName = 溜(Qx).杤
        If ComLib.膀(itemName) <> area Then
            Throw New WorkFrameException("71730,CheckMain")
        End If
        ' On a skipped row, a value for which item.南 holds is reported as unchanged and accepted
        ' at once with code 0. 貝 must already have been saved by an InitVal, or 71733 is thrown;
        ' other values go through normal checking.
        If skipCheck AndAlso pm_Px >= BodyPx AndAlso pm_Px < TailPx Then
            If item.貝 Is Nothing Then
                Throw New WorkFrameException("71733,CheckMain")
            End If
            If item.南(value) Then
                SetHookResult(HOOK_RESULT_UNCHANGED)
                CheckCode = 0
                Return CheckCode
            End If
        End If
        ' bn's character for this column, upper-cased, selects the hooks. K means a key check; B,
        ' H and P mean both check and relation check; C means check only; R means relation check
        ' only; any other character means none.
        checkKind = DOPL.君(bn.ToUpper(), Qx)
        isKey = False
        isCheck = False
        isRelCheck = False
        Select Case checkKind
            Case "K"c
                isKey = True
            Case "B"c, "H"c, "P"c
                isCheck = True
                isRelCheck = True
            Case "C"c
                isCheck = True
            Case "R"c
                isRelCheck = True
        End Select
        hasCheck = isKey OrElse isCheck OrElse isRelCheck
        ' Shortcut for check items: with pm_SkipSame and a value equal to cuVal by item.猫, no hook
        ' runs and 0 is returned. This applies when no check code is stored or keep-check-code
        ' mode is off. Outside recalculation, StatusC 1 is replaced by item.含, and the result is
        ' reported as OK for StatusC 6 and above, otherwise as kept.
        If isCheck Then
            If item.獲 = 0 OrElse Not m_RunOptionKeepCheckCode Then
                If pm_SkipSame AndAlso item.猫(value, item.cuVal) Then
                    If Not RecalcMode Then
                        If m_RunOptionKeepCheckCode Then
                            item.TpStr = item.賺(item.cuVal)
                            item.Incoherent = True
                            SetHookResult(HOOK_RESULT_DISPLAYED)
                        End If
                        If item.StatusC = 1 Then
                            item.StatusC = item.含
                        End If
                        If item.StatusC >= 6 Then
                            SetHookResult(HOOK_RESULT_STATUS_OK)
                        Else
                            SetHookResult(HOOK_RESULT_STATUS_KEPT)
                        End If
                    End If
                    CheckCode = 0
                    Return CheckCode
                End If
            End If
        End If
        ' The current value and status move into exVal and ExStatus now, with the older pair
        ' saved, so hooks see the old value as the ex value. Both exits below either keep or undo
        ' this shift.
        m_SavedExVal = item.exVal
        m_SavedExStatus = item.ExStatus
        item.exVal = item.cuVal
        m_SavedCuVal = item.cuVal
        item.ExStatus = item.含
        ' Unless item.樌 holds, a value for which item.南 holds is replaced through na. When 堪 = 1
        ' (A field 1, Q or R in n3), a narrower text gets DOPL.儖 of spaces prefixed: MaxLength 5
        ' and a text of width 2 give a count of 3. Width is measured by LenWid, not by character
        ' count.
        If item.能() OrElse m_RunOptionKeepCheckCode Then
            If Not item.樌() Then
                If item.南(value) Then
                    value = na(DOPL.儖(" "c, item.MaxLength))
                ElseIf item.堪 = 1 AndAlso LenWid(text) < item.MaxLength Then
                    value = na(DOPL.儖(" "c, item.MaxLength - LenWid(text)) & text)
                End If
            End If
        End If
        ' The trial value is stored before the hooks run, so hooks can read it from the item as
        ' well as from sy.
        item.cuVal = value
        item.Incoherent = True
        If Not RecalcMode Then
            SetHookResult(HOOK_RESULT_VALUE_SET)
        End If
        sy = value
        ' The kind tests run in the order check, relation check, key, and a later assignment
        ' overrides CheckCode. In recalculation, a pure check reuses the stored code in
        ' keep-check-code mode or passes with 0 otherwise, and relation checks always re-run.
        ' Outside recalculation, a relation-only item takes the stored code, or 0, without its
        ' hook.
        If isCheck Then
            If m_RunOptionKeepCheckCode Then
                If RecalcMode Then
                    CheckCode = item.獲
                Else
                    CheckCode = CheckPreCheck(item, "C"c, pm_Px, checkType, trimZero, text)
                End If
            ElseIf RecalcMode Then
                CheckCode = 0
            Else
                CheckCode = CheckPreCheck(item, "C"c, pm_Px, checkType, trimZero, text)
            End If
        End If
        If isRelCheck Then
            If m_RunOptionKeepCheckCode Then
                If RecalcMode Then
                    CheckCode = CheckPreCheck(item, "R"c, pm_Px, checkType, trimZero, text)
                ElseIf Not isCheck AndAlso Not isKey Then
                    CheckCode = item.獲
                End If
            ElseIf RecalcMode Then
                CheckCode = CheckPreCheck(item, "R"c, pm_Px, checkType, trimZero, text)
            ElseIf Not isCheck AndAlso Not isKey Then
                CheckCode = 0
            End If
        End If
        ' A key item runs its hook in every mode, recalculation included.
        If isKey Then
            If m_RunOptionKeepCheckCode Then
                If item.獲 <> 0 Then
                    CheckCode = item.獲
                    CheckCode = CheckPreCheck(item, "K"c, pm_Px, checkType, trimZero, text)
                Else
                    CheckCode = CheckPreCheck(item, "K"c, pm_Px, checkType, trimZero, text)
                End If
            Else
                CheckCode = CheckPreCheck(item, "K"c, pm_Px, checkType, trimZero, text)
            End If
        End If
        ' An item with no check kind still goes through CheckPreCheck with kind '-', so the empty
        ' and width rules apply to it.
        If Not hasCheck Then
            CheckCode = CheckPreCheck(item, "-"c, pm_Px, checkType, trimZero, text)
        End If
        ' Storing the code on the item lets the next CheckMain, and the mc-family readers, see
        ' that this item failed.
        If m_RunOptionKeepCheckCode Then
            item.獲 = CheckCode
        End If
        ' Whatever the hooks left in sy becomes the value. Strings are normalised again by item.殕,
        ' and the display text is rebuilt from the result.
        value = sy
        If TypeOf value Is String Then
            value = item.殕(CStr(value))
        End If
        item.cuVal = value
        item.Incoherent = True
        item.TpStr = item.賺(item.cuVal)
        ' Trailing zeros of a block-mode decimal are blanked in the display text only; the count
        ' is capped by a value derived from FormatChr's '.' and '#'.
        If trimZero Then
            item.TpStr = TrimTrailingZeros(item.TpStr, item.MaxLength, item.FormatChr.Length - DOPL.膿(DOPL.馬(item.FormatChr, "."), item.FormatChr, "#") + 1)
        End If
        SetHookResult(HOOK_RESULT_DISPLAYED)
        ' Accepted when the check passed, or when the caller forces the value with a status of 7
        ' or more despite a failing code.
        If CheckCode = 0 OrElse (pm_Status >= 7 AndAlso pm_Force) Then
            ' item.涵 runs only when the new value differs from the value the item held before this
            ' call.
            If item.猫(m_SavedCuVal, value) Then
                m_SameValue = True
            Else
                m_SameValue = False
                item.涵()
            End If
            m_ValueChanged = Not (m_SameValue AndAlso m_PrevCheckCode = 0)
            ' Re-entering the same value with the same status of 6 or more undoes the exVal shift.
            ' It then returns without touching status or derived hooks. In keep-check-code mode
            ' this also needs the previous code to have been 0.
            If m_SameValue Then
                If m_PrevCheckCode = 0 OrElse Not m_RunOptionKeepCheckCode Then
                    If pm_Status >= 6 AndAlso pm_Status = item.StatusC AndAlso Not RecalcMode Then
                        item.exVal = m_SavedExVal
                        item.ExStatus = m_SavedExStatus
                        SetHookResult(HOOK_RESULT_RESTORED Or HOOK_RESULT_STATUS_OK)
                        Return CheckCode
                    End If
                End If
            End If
            ' The status is written unless pm_Status is 0. It is also skipped when the value is
            ' Nothing and unchanged while the item's status is neither 1 nor 2.
            If Not (value Is Nothing AndAlso m_SameValue AndAlso item.StatusC <> 1 AndAlso item.StatusC <> 2) AndAlso pm_Status <> 0 Then
                item.肝(pm_Status)
            End If
            SetHookResult(HOOK_RESULT_STATUS_SET)
            If Not RecalcMode Then
                m_DerivedCount = 0
                ' The per-item derived hook is skipped while 亊 holds. Under RunOptionLocalPiece an
                ' upper-case 'D' in bl calls the local hook with code 4100. Otherwise 'D' or 'd'
                ' runs 溺(3) after the row offsets are refreshed.
                If Not 亊 Then
                    If RunOptionLocalPiece AndAlso DOPL.君(bl, Qx) = "D"c Then
                        CallLocalHook(HOOK_CODE_4100, CShort(Qx), m_ValueChanged)
                    ElseIf DOPL.君(bl.ToUpper(), Qx) = "D"c Then
                        PxDe = BodyV * De
                        PxEDe = EBodyV * De
                        溺(3)
                    End If
                End If
                If m_DerivedCount > 0 Then
                    SetHookResult(HOOK_RESULT_DERIVED)
                End If
                Dim derivedKind As Integer
                ' bk selects area derivation by bit: '1' body, '2' extra body, '3' both, '-' or
                ' '0' none. Any other character throws 71729.
                Select Case DOPL.君(bk, Qx)
                    Case "-"c, "0"c
                        derivedKind = 0
                    Case "1"c
                        derivedKind = 1
                    Case "2"c
                        derivedKind = 2
                    Case "3"c
                        derivedKind = 3
                    Case Else
                        Throw New WorkFrameException("71729,CheckMain")
                End Select
                Dim derived As Boolean = False
                ' Area derivation runs only when the area exists, 亊 is off, and old and new values
                ' are not both empty by item.南. It also needs a changed value or, in
                ' keep-check-code mode, an item with a check kind. DerivedOrigin is set to the
                ' upper-case item name first, and a nonzero result adds HOOK_RESULT_DERIVED_ERROR.
                If (derivedKind And 1) = 1 AndAlso BodyV > 0 AndAlso Not 亊 AndAlso Not (item.南(value) AndAlso item.南(m_SavedCuVal)) Then
                    If Not item.猫(value, m_SavedCuVal) OrElse (m_RunOptionKeepCheckCode AndAlso hasCheck) Then
                        DerivedOrigin = itemName.ToUpper()
                        Dim bodyResult As Integer = 設()
                        If bodyResult <> 0 Then
                            SetHookResult(HOOK_RESULT_DERIVED_ERROR)
                        End If
                        derived = True
                    End If
                End If
                If (derivedKind And 2) = 2 AndAlso EBodyV > 0 AndAlso Not 亊 AndAlso Not (item.南(value) AndAlso item.南(m_SavedCuVal)) Then
                    If Not item.猫(value, m_SavedCuVal) OrElse (m_RunOptionKeepCheckCode AndAlso hasCheck) Then
                        DerivedOrigin = itemName.ToUpper()
                        Dim eBodyResult As Integer = 政()
                        If eBodyResult <> 0 Then
                            SetHookResult(HOOK_RESULT_DERIVED_ERROR)
                        End If
                        derived = True
                    End If
                End If
                ' A StatusC of 3 to 5 is reported as a status error. Otherwise the result is OK
                ' when ErrorC is 0 or no area derivation ran, and a relation error when one ran
                ' and ErrorC is nonzero.
                If item.StatusC >= 3 AndAlso item.StatusC <= 5 Then
                    SetHookResult(HOOK_RESULT_STATUS_ERROR)
                ElseIf ErrorC = 0 OrElse Not derived Then
                    SetHookResult(HOOK_RESULT_STATUS_OK)
                Else
                    SetHookResult(HOOK_RESULT_RELATION_ERROR)
                End If
            ElseIf m_RunOptionRecalcDerive Then
                If Not 亊 Then
                    If RunOptionLocalPiece AndAlso DOPL.君(bl, Qx) = "D"c Then
                        CallLocalHook(HOOK_CODE_3600, CShort(Qx), m_ValueChanged)
                    ElseIf DOPL.君(bl.ToUpper(), Qx) = "D"c Then
                        溺(1)
                    End If
                End If
            End If
            Return CheckCode
        Else
            item.涵()
            item.cuVal = m_SavedCuVal
            item.Incoherent = True
            item.exVal = m_SavedExVal
            item.ExStatus = m_SavedExStatus
            item.StatusC = 2
            Return CheckCode
        End If
    End Function

    ''' <summary>
    ''' Counts the characters that DOPL.型 reports as '0', from position pm_Length backwards, up to
    ''' pm_MaxCount. It then joins DOPL.麦 of pm_Length - count with count spaces. With pm_Length 6,
    ''' pm_MaxCount 3 and '0' only at positions 6 and 5, count is 2.
    ''' </summary>
    Private Shared Function TrimTrailingZeros(ByVal pm_Text As String, ByVal pm_Length As Integer, ByVal pm_MaxCount As Integer) As String
        Dim count As Integer = 0
        Do While DOPL.型(pm_Text, pm_Length - count) = "0"c AndAlso count < pm_MaxCount
            count += 1
        Loop
        Return DOPL.麦(pm_Text, pm_Length - count) & DOPL.儖(" "c, count)
    End Function

    ''' <summary>
    ''' Decides whether the hook runs at all. For check type 70, a value for which item.南 holds
    ''' gives -1 when item.妃(Mode) holds and 0 otherwise. A text whose trimmed LenWid equals
    ''' MaxLength runs the hook; a narrower one gives -2. Type 73, or m_RunOptionLengthCheckSkip,
    ''' keeps the empty rules but drops the width test; other types always run the hook.
    ''' </summary>
    Private Function CheckPreCheck(ByVal pm_Item As ItemBase, ByVal pm_Kind As Char, ByVal pm_Px As Integer, ByVal pm_CheckType As Short, ByVal pm_CompareEx As Boolean, ByVal pm_Text As String) As Integer
        Dim result As Integer
        If pm_CheckType = 70 Then
            If pm_Item.南(sy) AndAlso pm_Item.妃(Mode) Then
                result = -1
            ElseIf pm_Item.南(sy) Then
                result = 0
            ElseIf LenWid(pm_Text.Trim()) = pm_Item.MaxLength Then
                result = CheckPreCheckSubHelper(pm_Item, pm_Kind, pm_Px, pm_CompareEx)
            Else
                result = -2
            End If
        ElseIf pm_CheckType = 73 OrElse m_RunOptionLengthCheckSkip Then
            If pm_Item.南(sy) AndAlso pm_Item.妃(Mode) Then
                result = -1
            ElseIf pm_Item.南(sy) Then
                result = 0
            Else
                result = CheckPreCheckSubHelper(pm_Item, pm_Kind, pm_Px, pm_CompareEx)
            End If
        Else
            result = CheckPreCheckSubHelper(pm_Item, pm_Kind, pm_Px, pm_CompareEx)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Runs 附 for the kind with m_CheckPx set to pm_Px, then restores m_CheckPx and Qx, which the
    ''' hook may move. When pm_CompareEx is set and exVal already equals sy, the hook is skipped and
    ''' the current CheckCode is returned.
    ''' </summary>
    Private Function CheckPreCheckSubHelper(ByVal pm_Item As ItemBase, ByVal pm_Kind As Char, ByVal pm_Px As Integer, ByVal pm_CompareEx As Boolean) As Integer
        Dim oldValue As Object = sy
        Dim result As Integer
        If Not pm_CompareEx OrElse Not pm_Item.猫(pm_Item.exVal, sy) Then
            Dim savedQx As Integer = Qx
            Dim savedCheckPx As Integer = m_CheckPx
            m_CheckPx = pm_Px
            result = 附(pm_Kind)
            m_CheckPx = savedCheckPx
            Qx = savedQx
            ' For a column whose bo character is 'P' and whose value was Nothing before the hook,
            ' a decimal zero or integer 0 result goes back to Nothing. A result that is still
            ' Nothing throws 71920.
            If DOPL.君(bo, Qx) = "P"c Then
                If oldValue Is Nothing Then
                    If sy Is Nothing Then
                        Throw New WorkFrameException("71920,CheckPreCheckSubHelper")
                    End If
                    If TypeOf sy Is WrpDecimal Then
                        If DirectCast(sy, WrpDecimal).equals(New WrpDecimal(Decimal.Zero)) Then
                            sy = Nothing
                        End If
                    ElseIf TypeOf sy Is WrpInteger AndAlso DirectCast(sy, WrpInteger).intValue() = 0 Then
                        sy = Nothing
                    End If
                End If
            End If
        Else
            result = CheckCode
        End If
        Return result
    End Function

    ''' <summary>
    ''' Covers body row pm_De, starting at BodyV * pm_De + BodyPx, for BodyV items: BodyPx 10, BodyV
    ''' 4 and row 2 give 18 to 21. True masks 畢 with 93, and False calls item.伯. Each item's CpPx
    ''' must equal its position, and OnInOutModeChanged is told of every item.
    ''' </summary>
    Public Sub LockBd(ByVal pm_De As Integer, ByVal pm_SetReset As Boolean)
        餅("LockBd")
        Dim endPx As Integer
        Dim itemPx As Integer = BodyV * pm_De + BodyPx
        endPx = itemPx + BodyV
        Do While itemPx < endPx
            Dim item As ItemBase = nb(itemPx)
            If pm_SetReset Then
                item.畢 = item.畢 And 93
            Else
                item.伯()
            End If
            If itemPx <> item.CpPx Then
                Throw New WorkFrameException("71960,LockBd")
            End If
            OnInOutModeChanged(item)
            itemPx += 1
        Loop
    End Sub

    ''' <summary>
    ''' Same as LockBd for extra-body row pm_De, starting at EBodyPx with EBodyV items per row.
    ''' </summary>
    Public Sub LockEd(ByVal pm_De As Integer, ByVal pm_SetReset As Boolean)
        餅("LockEd")
        Dim endPx As Integer
        Dim itemPx As Integer = EBodyV * pm_De + EBodyPx
        endPx = itemPx + EBodyV
        Do While itemPx < endPx
            Dim item As ItemBase = nb(itemPx)
            If pm_SetReset Then
                item.畢 = item.畢 And 93
            Else
                item.伯()
            End If
            If itemPx <> item.CpPx Then
                Throw New WorkFrameException("71970,LockEd")
            End If
            OnInOutModeChanged(item)
            itemPx += 1
        Loop
    End Sub

    ''' <summary>
    ''' Does nothing outside block mode. Otherwise, when position 8 of m_CpOptions is '1', AutoEnter
    ''' bit 256 chooses between item.瑛(512) and item.噂(65023). When position 9 is '1', a negative 餓
    ''' is shifted by BLOCK_NO_OFFSET. Each item must sit at its own CpPx, and OnCpInit follows for
    ''' each one.
    ''' </summary>
    Private Sub CpInit(ByVal pm_From As Integer, ByVal pm_To As Integer)
        If m_RunOptionBlockMode Then
            For itemPx As Integer = pm_From To pm_To
                Dim item As ItemBase = nb(itemPx)
                If DOPL.型(m_CpOptions, 8) = "1"c Then
                    If (item.AutoEnter And 256) = 256 Then
                        item.瑛(512)
                    Else
                        item.噂(65023)
                    End If
                End If
                If DOPL.型(m_CpOptions, 9) = "1"c AndAlso item.餓 < 0 Then
                    item.餓 += BLOCK_NO_OFFSET
                End If
                If itemPx <> item.CpPx Then
                    Throw New WorkFrameException("71980,CpInit")
                End If
                OnCpInit(item)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns True when any item other than TypeA 114 or 75 has StatusC 2 to 5. The first such
    ''' item that item.溌(Mode) accepts and that lies in the active block goes into m_FirstErrorPx
    ''' and ends the scan. Earlier items that fail only that test still make the result True.
    ''' </summary>
    Public Function IsError() As Boolean
        餅("IsError")
        Dim itemPx As Integer
        Dim found As Boolean = False
        For itemPx = 0 To PrpC - 1
            Dim item As ItemBase = nb(itemPx)
            If item.TypeA = 114 Then
                Continue For
            End If
            If item.TypeA = 75 Then
                Continue For
            End If
            If item.StatusC >= 6 Then
                Continue For
            End If
            If item.StatusC <= 1 Then
                Continue For
            End If
            found = True
            If item.溌(Mode) AndAlso IsInBlock(item.餓, ActiveBlockNo) Then
                m_FirstErrorPx = itemPx
                Exit For
            End If
        Next
        Return found
    End Function

    ''' <summary>
    ''' Defines the item at pm_Px from one definition string. GetSmrPrm reads the fields in a fixed
    ''' order: name, in/out mode, type, length, right length, E, A, F, C, format, tab, B, P,
    ''' effective length, control type and I. A bad field is reported through ShowSmrError, a
    ''' default applies where the code has one, and parsing continues. pm_Qx must be the column of
    ''' pm_Px.
    ''' </summary>
    Protected Sub n3(ByVal pm_Px As Integer, ByVal pm_Smr As String, ByVal pm_Qx As Integer)
        m_SmrParams = pm_Smr
        Dim errorHead As String
        ' The central side (no form) labels the messages as a server-side fault and skips the
        ' system-internal test.
        If myForm IsNot Nothing Then
            CheckSystemInternal("n3")
            餅("n3")
            errorHead = "Smr 情報の中の Obj 文に誤りがあります "
        Else
            errorHead = "サーバ側の異常状態: Smr 情報の中の Obj 文に誤りがあります "
        End If
        Dim item As ItemBase = nb(pm_Px)
        Dim rep As RepItem = 溜(pm_Qx)
        If pm_Qx <> GetQxFromPx(pm_Px) Then
            Throw New WorkFrameException("92910,n3")
        End If
        rep.杤 = GetSmrPrm()
        Dim inOut As String = GetSmrPrm()
        Dim ctlType As String
        Dim isLabel As Boolean
        Dim iText, typeText, typeLower, lengthText, rightText, eText, aText, fText, cText, formatText, tabText, bText, pText, effText As String
        ' The in/out mode must have four characters. Its encoded value fills both bytes of rep.朖,
        ' so an encoded value of 5 gives 1285, and InOutModeM later replaces only the high byte. A
        ' wrong length leaves both values at 0.
        If inOut.Length <> 4 Then
            ShowSmrError(errorHead & "(入出の指定が４文字でない)。")
            rep.朖 = 0
            item.畢 = 0
        Else
            Dim modeBits As Integer = ItemSuper.歃(inOut)
            rep.朖 = modeBits * 256 + modeBits
            item.畢 = modeBits
        End If
        typeText = GetSmrPrm()
        typeLower = typeText.ToLower()
        If typeText = "" Then
            ShowSmrError(errorHead & "(型の指定が足りない)。")
        End If
        ' Type words match by prefix, in lower-case English or in Japanese: date 3, time 7, numb
        ' and chnu 12, snum and schn 14, intg 10, code 1, memo 6, name 5, bool 21, obje 31.
        ' Anything else is reported and gives 0.
        If typeLower.StartsWith("date") OrElse typeLower.StartsWith("日付") Then
            item.栢 = 3
        ElseIf typeLower.StartsWith("time") OrElse typeLower.StartsWith("時刻") Then
            item.栢 = 7
        ElseIf typeLower.StartsWith("numb") OrElse typeLower.StartsWith("十進数") Then
            item.栢 = 12
        ElseIf typeLower.StartsWith("snum") OrElse typeLower.StartsWith("符数") Then
            item.栢 = 14
        ElseIf typeLower.StartsWith("chnu") OrElse typeLower.StartsWith("字数値") Then
            item.栢 = 12
        ElseIf typeLower.StartsWith("schn") OrElse typeLower.StartsWith("符字数") Then
            item.栢 = 14
        ElseIf typeLower.StartsWith("intg") OrElse typeLower.StartsWith("整数") Then
            item.栢 = 10
        ElseIf typeLower.StartsWith("code") OrElse typeLower.StartsWith("コード") Then
            item.栢 = 1
        ElseIf typeLower.StartsWith("memo") OrElse typeLower.StartsWith("メモ") Then
            item.栢 = 6
        ElseIf typeLower.StartsWith("name") OrElse typeLower.StartsWith("名称") Then
            item.栢 = 5
        ElseIf typeLower.StartsWith("bool") OrElse typeLower.StartsWith("真偽値") Then
            item.栢 = 21
        ElseIf typeLower.StartsWith("obje") OrElse typeLower.StartsWith("Object") Then
            item.栢 = 31
        Else
            ShowSmrError(errorHead & "(型の指定内容が異常)。")
            item.栢 = 0
        End If
        lengthText = GetSmrPrm()
        If lengthText = "" Then
            ShowSmrError(errorHead & "(項目長の指定が足りない)。")
        End If
        item.MaxLength = CShort(DOPL.椣(lengthText))
        rightText = GetSmrPrm()
        If rightText = "" Then
            ShowSmrError(errorHead & "(項目長右欄の指定が足りない)。")
        End If
        ' A '-' or an empty right length gives 0.
        If rightText = "" OrElse rightText.Equals("-") Then
            rep.晧 = 0
        Else
            rep.晧 = CShort(DOPL.椣(rightText))
        End If
        eText = GetSmrPrm()
        If eText = "" Then
            ShowSmrError(errorHead & "(E 欄の指定が足りない)。")
        End If
        If eText.Length > 1 Then
            ShowSmrError(errorHead & "(E 欄の指定が 1 文字でない)。")
        End If
        ' In the E field, '-', '0' or 'M' set AutoEnter to 0 and '1' or 'A' set it to 1. Any other
        ' character leaves it as it was.
        If eText.Equals("-") OrElse eText.Equals("0") OrElse eText.Equals("M") Then
            item.AutoEnter = 0
        ElseIf eText.Equals("1") OrElse eText.Equals("A") Then
            item.AutoEnter = 1
        End If
        aText = GetSmrPrm()
        If aText = "" Then
            ShowSmrError(errorHead & "(A 欄の指定が足りない)。")
        End If
        If aText.Length > 1 Then
            ShowSmrError(errorHead & "(A 欄の指定が 1 文字でない)。")
        End If
        ' The A field decides 堪. CheckMain prefixes spaces when 堪 is 1, and CompletionCheckHelper
        ' tests leading (0) or trailing (1) blanks. An unlisted character is reported and leaves 堪
        ' unchanged.
        Select Case aText(0)
            Case "-"c, "0"c, "C"c, "L"c, "M"c, "N"c
                item.堪 = 0
            Case "1"c, "Q"c, "R"c
                item.堪 = 1
            Case Else
                ShowSmrError(errorHead & "(A 欄の指定内容が異常)。")
        End Select
        fText = GetSmrPrm()
        If fText = "" Then
            ShowSmrError(errorHead & "(F 欄の指定が足りない)。")
        End If
        If fText.Length > 1 Then
            ShowSmrError(errorHead & "(F 欄の指定が 1 文字でない)。")
        End If
        ' The F field sets 款, which CompletionCheckHelper requires before a blank-edged string
        ' counts as missing.
        If fText.Equals("-") OrElse fText.Equals("0") OrElse fText.Equals("N") Then
            item.款 = False
        ElseIf fText.Equals("1") OrElse fText.Equals("Y") Then
            item.款 = True
        End If
        cText = GetSmrPrm()
        If cText = "" Then
            ShowSmrError(errorHead & "(C 欄の指定が指定が足りない)。")
        End If
        If cText.Length <> 1 AndAlso cText.Length <> 3 Then
            ShowSmrError(errorHead & "(C 欄の指定が 3 文字でない)。")
        End If
        item.KeyInOkClass = DOPL.倚(DOPL.謹(cText))
        formatText = GetSmrPrm()
        If formatText = "" Then
            ShowSmrError(errorHead & "(フォーマットの指定が足りない)。")
        End If
        If formatText.Equals("-") Then
            item.FormatChr = String.Empty
        Else
            item.FormatChr = formatText
        End If
        tabText = GetSmrPrm()
        If tabText = "" Then
            ShowSmrError(errorHead & "(Tab 番号の指定が足りない)。")
        End If
        If tabText.Equals("-") Then
            item.褐 = -1
        Else
            item.褐 = CShort(DOPL.椣(tabText))
        End If
        bText = GetSmrPrm()
        If bText = "" Then
            ShowSmrError(errorHead & "(B 欄の指定が足りない)。")
        End If
        If bText.Length > 1 Then
            ShowSmrError(errorHead & "(B 欄の指定が 1 文字でない)。")
        End If
        item.餓 = CShort(DOPL.馬("", bText))
        pText = GetSmrPrm()
        ' A one-character P field is converted into rep.搆, with '-' giving 78. A missing or longer
        ' field is reported and also gives 78.
        Select Case pText.Length
            Case 1
                If pText.Equals("-") Then
                    rep.搆 = 78
                Else
                    rep.搆 = DOPL.倚(DOPL.謹(pText))
                End If
            Case 0
                ShowSmrError(errorHead & "(P 欄の指定が足りない)。")
                rep.搆 = 78
            Case Else
                ShowSmrError(errorHead & "(P 欄の指定が 1 文字でない)。")
                rep.搆 = 78
        End Select
        effText = GetSmrPrm()
        If effText = "" Then
            ShowSmrError(errorHead & "(実効長の指定が足りない)。")
        End If
        rep.杲 = CShort(DOPL.椣(effText))
        ctlType = GetSmrPrm()
        isLabel = False
        ' Control type 'o' sets isLabel and passes 79 to item.緯, and any other single character is
        ' converted and passed. A missing or longer field is reported and 67 is passed.
        Select Case ctlType.Length
            Case 1
                If ctlType.Equals("o") Then
                    isLabel = True
                    item.緯(79)
                ElseIf ctlType <> "" Then
                    isLabel = False
                    item.緯(DOPL.倚(DOPL.謹(ctlType)))
                End If
            Case 0
                ShowSmrError(errorHead & "(コントロールタイプの指定がない)。")
                isLabel = False
                item.緯(67)
            Case Else
                ShowSmrError(errorHead & "(コントロールタイプの指定が 1 文字でない)。")
                isLabel = False
                item.緯(67)
        End Select
        iText = GetSmrPrm()
        If iText = "" Then
            item.嘩 = False
        Else
            If iText.Length > 1 Then
                ShowSmrError(errorHead & "(I 欄の指定が 1 文字でない)。")
            End If
            Select Case iText(0)
                Case "Y"c
                    item.嘩 = True
                Case "N"c
                    item.嘩 = False
                Case Else
                    item.嘩 = False
                    ShowSmrError(errorHead & "(I 欄の指定内容が異常)。")
            End Select
        End If
        ' A three-character C field gives its second and third characters to 鵜 and rep.懍;
        ' otherwise fixed defaults are stored.
        If cText.Length = 3 Then
            item.鵜 = DOPL.倚(DOPL.型(cText, 2))
            rep.懍 = DOPL.倚(DOPL.型(cText, 3))
        Else
            item.鵜 = 79
            rep.懍 = 45
        End If
        ' Labels start with status 8 and every other item with 0; the stored check code and ex
        ' status are cleared. CompletionCheckHelper throws for any item still at status 0.
        item.溢(pm_Px)
        If isLabel Then
            item.肝(8)
        Else
            item.肝(0)
        End If
        item.ExStatus = 0
        item.獲 = 0
        item.浬 = 1
        item.Incoherent = False
    End Sub

    Public Sub InitValAll()
        InitValAll(False)
    End Sub

    ''' <summary>
    ''' Resets the whole form, optionally leaving the head alone. Recalculation mode is refused
    ''' unless keep-check-code mode is on, in which case DebugConfig shows a warning and the call
    ''' continues. The local side leaves the work to OnLocalInitVal. The central side requires
    ''' m_CentralLeadEnabled and then runs InitValAllHelper without init hooks.
    ''' </summary>
    Public Sub InitValAll(ByVal pm_WithoutHead As Boolean)
        餅("InitValAll")
        If RecalcMode Then
            If Not m_RunOptionKeepCheckCode Then
                Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (InitValAll)｣")
            End If
            If DebugConfig Then
                If myForm Is Nothing Then
                    DirectCast(Me, FormBase).MsgBox("■ デバッグ支援情報: セントラル側でメソッド InitValAll が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報")
                Else
                    猾(myForm, "■ デバッグ支援情報: ローカル側でメソッド InitValAll が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報")
                End If
            End If
        End If
        ' OnBeforeInitVal runs first unless the skip-pre-init option (bit 2 of kz) is set;
        ' InitValBd, InitValEd and ClearDe follow the same rule.
        If Not m_RunOptionSkipPreInit Then
            OnBeforeInitVal()
        End If
        If myForm IsNot Nothing Then
            OnLocalInitVal(pm_WithoutHead, False)
        Else
            If Not m_CentralLeadEnabled Then
                Throw New WorkFrameException("｢セントラル側主導機能が使用できません (InitValAll)｣")
            End If
            OnCentralInitVal(pm_WithoutHead)
            InitValAllHelper(pm_WithoutHead, False, False)
        End If
    End Sub

    ''' <summary>
    ''' The covered items are reset and the area cleared. Then head, tail, body rows and extra-body
    ''' rows are set up in that order, each followed by its derived hook unless both 佻 and
    ''' pm_NoDerived hold. Finally modes are stamped, status cleared, display text saved and
    ''' AfterInitVal called. Qx is saved and restored around each area because the loops overwrite
    ''' it.
    ''' </summary>
    Friend Sub InitValAllHelper(ByVal pm_WithoutHead As Boolean, ByVal pm_WithHook As Boolean, ByVal pm_NoDerived As Boolean)
        If Not pm_WithoutHead Then
            ResetItems(0, PrpC)
            OnClearArea(AREA_ALL)
        Else
            ResetItems(BodyPx, PrpC)
            OnClearArea(AREA_ALL_WITHOUT_HEAD)
        End If
        If HeadV > 0 AndAlso Not pm_WithoutHead Then
            枕 = True
            OnAreaInitStart(AREA_HEAD)
            Dim savedQx As Integer = Qx
            CpInit(0, BodyPx - 1)
            For itemPx As Integer = 0 To BodyPx - 1
                Qx = GetQxFromPx(itemPx)
                Dim item As ItemBase = nb(itemPx)
                ResetIncoherent(item)
                ' With pm_WithHook, an item whose 嘩 is set goes through 転 with m_InInitHook
                ' raised; every other item goes through 杜.
                If pm_WithHook AndAlso item.嘩 Then
                    m_InInitHook = pm_WithHook
                    転(item, 0)
                    m_InInitHook = False
                Else
                    杜(item, 0)
                End If
            Next
            Qx = savedQx
            DerivedFrom = "(InitVal)"
            If Not 佻 OrElse Not pm_NoDerived Then
                掴(Px)
            End If
            枕 = False
        End If
        If TailV > 0 Then
            枕 = True
            OnAreaInitStart(AREA_TAIL)
            Dim savedQx As Integer = Qx
            CpInit(TailPx, PrpC - 1)
            For itemPx As Integer = TailPx To PrpC - 1
                Qx = GetQxFromPx(itemPx)
                Dim item As ItemBase = nb(itemPx)
                ResetIncoherent(item)
                If pm_WithHook AndAlso item.嘩 Then
                    m_InInitHook = pm_WithHook
                    転(item, 0)
                    m_InInitHook = False
                Else
                    杜(item, 0)
                End If
            Next
            Qx = savedQx
            If Not 佻 OrElse Not pm_NoDerived Then
                仁(Px)
            End If
            枕 = False
        End If
        If BodyV > 0 Then
            OnBdInitStart(0, False)
            枕 = True
            ' With the limit option the loop stops at m_MaxUsedDe + 2: MaxDe 49 and a mark of 3
            ' cover rows 0 to 5. The mark is then reset, and SetLastDe raises it again as rows are
            ' used.
            Dim lastDeToInit As Integer = MaxDe
            If m_RunOptionLimitInit Then
                If lastDeToInit > m_MaxUsedDe + 2 Then
                    lastDeToInit = m_MaxUsedDe + 2
                End If
                m_MaxUsedDe = 0
            End If
            ' 幅 stays True until the row equal to MaxDe is reached. The loop ends once De exceeds
            ' lastDeToInit, and inside it De changes only through 卜.
            LastDe = 0
            幅 = True
            卜(0)
            Dim savedQx As Integer = Qx
            Do While De <= lastDeToInit
                If De = MaxDe Then
                    幅 = False
                End If
                PxDe = BodyV * De
                PxEDe = EBodyV * De
                Dim firstPx As Integer = BodyPx + PxDe
                OnDeInit(firstPx, AREA_BODY, 0)
                CpInit(firstPx, firstPx + BodyV - 1)
                For itemPx As Integer = firstPx To firstPx + BodyV - 1
                    Qx = GetQxFromPx(itemPx)
                    Dim item As ItemBase = nb(itemPx)
                    ResetIncoherent(item)
                    If pm_WithHook AndAlso item.嘩 Then
                        m_InInitHook = pm_WithHook
                        転(item, 0)
                        m_InInitHook = False
                    Else
                        杜(item, 0)
                    End If
                Next
                If Not 佻 OrElse Not pm_NoDerived Then
                    析(Px)
                End If
                卜(De + 1)
            Loop
            幅 = False
            Qx = savedQx
            卜(0)
            ' After the rows, 卜(0), De2 = -1 and LastDe = 0 leave the body with no selected or
            ' used row before OnBdInitDone.
            De2 = -1
            LastDe = 0
            OnBdInitDone(True, True)
            枕 = False
        End If
        If EBodyV > 0 Then
            OnEdInitStart(0, False)
            枕 = True
            ' The same row loop for the extra body, limited by m_MaxUsedEDe and MaxEDe.
            Dim lastDeToInit As Integer = MaxEDe
            If m_RunOptionLimitInit Then
                If lastDeToInit > m_MaxUsedEDe + 2 Then
                    lastDeToInit = m_MaxUsedEDe + 2
                End If
                m_MaxUsedEDe = 0
            End If
            LastEDe = 0
            幅 = True
            卜(0)
            Dim savedQx As Integer = Qx
            Do While De <= lastDeToInit
                If De = MaxEDe Then
                    幅 = False
                End If
                PxDe = BodyV * De
                PxEDe = EBodyV * De
                Dim firstPx As Integer = EBodyPx + PxEDe
                OnDeInit(firstPx, AREA_EBODY, 0)
                CpInit(firstPx, firstPx + EBodyV - 1)
                For itemPx As Integer = firstPx To firstPx + EBodyV - 1
                    Qx = GetQxFromPx(itemPx)
                    Dim item As ItemBase = nb(itemPx)
                    ResetIncoherent(item)
                    If pm_WithHook AndAlso item.嘩 Then
                        m_InInitHook = pm_WithHook
                        転(item, 0)
                        m_InInitHook = False
                    Else
                        杜(item, 0)
                    End If
                Next
                If Not 佻 OrElse Not pm_NoDerived Then
                    雀(Px)
                End If
                卜(De + 1)
            Loop
            幅 = False
            Qx = savedQx
            卜(0)
            De2 = -1
            LastEDe = 0
            OnEdInitDone(True, True)
            枕 = False
        End If
        ' SetModified stamps every item, and InitValStatus, with the current Mode.
        OnInitValDone()
        SetModified()
        StatusClear(DriverSuper.倆)
        桃(pm_WithoutHead)
        ' Later head-less inits save display text only from BodyPx onward; the first run, or any
        ' run that includes the head, saves every item.
        If pm_WithoutHead AndAlso Not m_FirstInit Then
            SaveTpStrs(BodyPx, PrpC)
        Else
            m_FirstInit = False
            SaveTpStrs(0, PrpC)
        End If
        AfterInitVal()
    End Sub

    ''' <summary>
    ''' Assigns value and status through item.淮, then marks the item Incoherent. The mark is skipped
    ''' when bp's character for the column is 'i'. It is also skipped when the value is Nothing and
    ''' that character is '-' or lies beyond bp.
    ''' </summary>
    Protected Sub n4(ByVal pm_Item As ItemBase, ByVal pm_Value As Object, ByVal pm_Status As Short)
        餅("n4")
        pm_Item.淮(pm_Value, pm_Status)
        Dim qxIndex As Integer = GetQxFromPx(pm_Item.CpPx)
        If Not (pm_Value Is Nothing AndAlso (qxIndex >= bp.Length OrElse DOPL.君(bp, qxIndex) = "-"c)) AndAlso DOPL.君(bp, qxIndex) <> "i"c Then
            pm_Item.Incoherent = True
        End If
    End Sub

    ''' <summary>
    ''' Opens a guarded assignment: m_InSafeSet stays True until m9 performs the assignment and
    ''' clears it. Always returns True.
    ''' </summary>
    Protected Function mz() As Boolean
        m_InSafeSet = True
        Dim result As Boolean = True
        Return result
    End Function

    Protected Sub m9(ByVal pm_Item As ItemBase, ByVal pm_Value As Object, ByVal pm_Status As Short)
        餅("m9")
        pm_Item.淮(pm_Value, pm_Status)
        Dim qxIndex As Integer = GetQxFromPx(pm_Item.CpPx)
        If Not (pm_Value Is Nothing AndAlso (qxIndex >= bp.Length OrElse DOPL.君(bp, qxIndex) = "-"c)) AndAlso DOPL.君(bp, qxIndex) <> "i"c Then
            pm_Item.Incoherent = True
        End If
        m_InSafeSet = False
    End Sub

    ''' <summary>
    ''' Resets only the body rows, with the same recalculation guard as InitValAll. The local side
    ''' runs the row loop and then OnAreaInitDone. The central side requires m_CentralLeadEnabled
    ''' and sends the request before the same loop. OnBdInitDone gets (True, False) after the rows
    ''' when a body exists, and (False, True) in every case.
    ''' </summary>
    Public Sub InitValBd()
        餅("InitValBd")
        If RecalcMode Then
            If Not m_RunOptionKeepCheckCode Then
                Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (InitValBd)｣")
            End If
            If DebugConfig Then
                If myForm Is Nothing Then
                    DirectCast(Me, FormBase).MsgBox("■ デバッグ支援情報: セントラル側でメソッド InitValBd が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報")
                Else
                    猾(myForm, "■ デバッグ支援情報: ローカル側でメソッド InitValBd が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報")
                End If
            End If
        End If
        If Not m_RunOptionSkipPreInit Then
            OnBeforeInitVal()
        End If
        ResetItems(BodyPx, EBodyPx)
        OnClearArea(AREA_ALL_BODY)
        If BodyV > 0 Then
            OnBdInitStart(0, False)
            枕 = True
            If myForm IsNot Nothing Then
                InitValBdHelper()
                OnAreaInitDone(AREA_ALL_BODY)
            Else
                If Not m_CentralLeadEnabled Then
                    Throw New WorkFrameException("｢セントラル側主導機能が使用できません (InitValBd)｣")
                End If
                SendCentralRequest(AREA_ALL_BODY, 0)
                InitValBdHelper()
            End If
            卜(0)
            De2 = -1
            LastDe = 0
            OnBdInitDone(True, False)
            枕 = False
        End If
        OnBdInitDone(False, True)
        InitValStatus = 0
    End Sub

    ''' <summary>
    ''' Extra-body counterpart of InitValBd, using LastEDe, InitValEdHelper and the OnEd hooks.
    ''' </summary>
    Public Sub InitValEd()
        餅("InitValEd")
        If RecalcMode Then
            If Not m_RunOptionKeepCheckCode Then
                Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (InitValEd)｣")
            End If
            If DebugConfig Then
                If myForm Is Nothing Then
                    DirectCast(Me, FormBase).MsgBox("■ デバッグ支援情報: セントラル側でメソッド InitValEd が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報")
                Else
                    猾(myForm, "■ デバッグ支援情報: ローカル側でメソッド InitValEd が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報")
                End If
            End If
        End If
        If Not m_RunOptionSkipPreInit Then
            OnBeforeInitVal()
        End If
        ResetItems(EBodyPx, TailPx)
        OnClearArea(AREA_ALL_EBODY)
        If EBodyV > 0 Then
            OnEdInitStart(0, False)
            枕 = True
            If myForm IsNot Nothing Then
                InitValEdHelper()
                OnAreaInitDone(AREA_ALL_EBODY)
            Else
                If Not m_CentralLeadEnabled Then
                    Throw New WorkFrameException("｢セントラル側主導機能が使用できません (InitValEd)｣")
                End If
                SendCentralRequest(AREA_ALL_EBODY, 0)
                InitValEdHelper()
            End If
            卜(0)
            De2 = -1
            LastEDe = 0
            OnEdInitDone(True, False)
            枕 = False
        End If
        OnEdInitDone(False, True)
        InitValStatus = 0
    End Sub

    ''' <summary>
    ''' ClearDe keeps the in/out mode (clear kind 3). ClearDeAndInOutMode applies the same
    ''' recalculation guard as InitValAll and resets the mode too (clear kind 2).
    ''' </summary>
    Public Sub ClearDe()
        ClearDeHelper(True)
    End Sub

    Public Sub ClearDeAndInOutMode()
        If RecalcMode Then
            If Not m_RunOptionKeepCheckCode Then
                Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (ClearDeAndInOutMode)｣")
            End If
            If DebugConfig Then
                If myForm Is Nothing Then
                    DirectCast(Me, FormBase).MsgBox("■ デバッグ支援情報: セントラル側でメソッド ClearDeAndInOutMode が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報")
                Else
                    猾(myForm, "■ デバッグ支援情報: ローカル側でメソッド ClearDeAndInOutMode が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報")
                End If
            End If
        End If
        ClearDeHelper(False)
    End Sub

    ''' <summary>
    ''' Clears the row that holds the current Px. Display mode only beeps, and recalculation does
    ''' nothing. A body Px clears its body row and an extra-body Px its extra-body row; head and
    ''' tail positions clear nothing but still reset InitValStatus. The local side brackets the
    ''' On*DeClear hook with 邦 and 倣. The central side requires m_CentralLeadEnabled, sends the
    ''' request and re-initialises the row.
    ''' </summary>
    Private Sub ClearDeHelper(ByVal pm_KeepInOutMode As Boolean)
        餅("ClearDe")
        If Mode = MODE_Indicate Then
            Beep()
        ElseIf Not RecalcMode Then
            If Not m_RunOptionSkipPreInit Then
                OnBeforeInitVal()
            End If
            Dim clearKind As Integer
            If pm_KeepInOutMode Then
                clearKind = 3
            Else
                clearKind = 2
            End If
            If Px >= BodyPx AndAlso Px < EBodyPx Then
                If myForm IsNot Nothing Then
                    邦()
                    PxDe = BodyV * De
                    PxEDe = EBodyV * De
                    枕 = True
                    OnBdDeClear(clearKind, 0)
                    枕 = False
                    倣()
                Else
                    If Not m_CentralLeadEnabled Then
                        Throw New WorkFrameException("｢セントラル側主導機能が使用できません (ClearDe/ClearDeAndInOutMode)｣")
                    End If
                    SendCentralRequest(AREA_BODY, clearKind)
                    InitValBdDeHelper(clearKind, 0)
                End If
            End If
            If Px >= EBodyPx AndAlso Px < TailPx Then
                If myForm IsNot Nothing Then
                    邦()
                    PxDe = BodyV * De
                    PxEDe = EBodyV * De
                    枕 = True
                    OnEdDeClear(clearKind, 0)
                    枕 = False
                    倣()
                Else
                    If Not m_CentralLeadEnabled Then
                        Throw New WorkFrameException("｢セントラル側主導機能が使用できません (ClearDe/ClearDeAndInOutMode)｣")
                    End If
                    SendCentralRequest(AREA_EBODY, clearKind)
                    InitValEdDeHelper(clearKind, 0)
                End If
            End If
            InitValStatus = 0
        End If
    End Sub

    ''' <summary>
    ''' Row loop used by InitValBd. It applies the same m_MaxUsedDe + 2 limit as InitValAllHelper
    ''' and sets up each row through InitValBdDeHelper with clear kind 0.
    ''' </summary>
    Friend Sub InitValBdHelper()
        Dim lastDeToInit As Integer = MaxDe
        If m_RunOptionLimitInit Then
            If lastDeToInit > m_MaxUsedDe + 2 Then
                lastDeToInit = m_MaxUsedDe + 2
            End If
            m_MaxUsedDe = 0
        End If
        幅 = True
        卜(0)
        Do While De <= lastDeToInit
            If De = MaxDe Then
                幅 = False
            End If
            InitValBdDeHelper(0, 0)
            卜(De + 1)
        Loop
        幅 = False
    End Sub

    ''' <summary>
    ''' Row loop used by InitValEd; the same as InitValBdHelper but with the extra-body counters.
    ''' </summary>
    Friend Sub InitValEdHelper()
        Dim lastDeToInit As Integer = MaxEDe
        If m_RunOptionLimitInit Then
            If lastDeToInit > m_MaxUsedEDe + 2 Then
                lastDeToInit = m_MaxUsedEDe + 2
            End If
            m_MaxUsedEDe = 0
        End If
        幅 = True
        卜(0)
        Do While De <= lastDeToInit
            If De = MaxEDe Then
                幅 = False
            End If
            InitValEdDeHelper(0, 0)
            卜(De + 1)
        Loop
        幅 = False
    End Sub

    ''' <summary>
    ''' Sets up body row De: OnDeInit and CpInit for the row, 杜 on each item with pm_Status, then
    ''' the row hook 珀 with DerivedOrigin cleared. Hooks may move Qx and De while they run, but both
    ''' must be back at their entry values afterwards, or 41710 or 41711 is thrown.
    ''' </summary>
    Friend Sub InitValBdDeHelper(ByVal pm_ClearKind As Integer, ByVal pm_Status As Short)
        Dim savedQx, restoreQx, firstPx, itemPx As Integer
        Dim savedDe As Integer = De
        savedQx = Qx
        PxDe = BodyV * De
        PxEDe = EBodyV * De
        restoreQx = Qx
        firstPx = BodyPx + PxDe
        OnDeInit(firstPx, AREA_BODY, pm_ClearKind)
        CpInit(firstPx, firstPx + BodyV - 1)
        For itemPx = firstPx To firstPx + BodyV - 1
            Qx = GetQxFromPx(itemPx)
            Dim item As ItemBase = nb(itemPx)
            杜(item, pm_Status)
        Next
        DerivedOrigin = String.Empty
        Qx = restoreQx
        珀(Px)
        If De <> savedDe Then
            Throw New WorkFrameException("41710,InitValBdDeHelper")
        End If
        If Qx <> savedQx Then
            Throw New WorkFrameException("41711,InitValBdDeHelper")
        End If
    End Sub

    ''' <summary>
    ''' Extra-body counterpart of InitValBdDeHelper, with 瑜 as the row hook and 41720 or 41721 for
    ''' the same checks.
    ''' </summary>
    Friend Sub InitValEdDeHelper(ByVal pm_ClearKind As Integer, ByVal pm_Status As Short)
        Dim savedQx, restoreQx, firstPx, itemPx As Integer
        Dim savedDe As Integer = De
        savedQx = Qx
        PxDe = BodyV * De
        PxEDe = EBodyV * De
        restoreQx = Qx
        firstPx = EBodyPx + PxEDe
        OnDeInit(firstPx, AREA_EBODY, pm_ClearKind)
        CpInit(firstPx, firstPx + EBodyV - 1)
        For itemPx = firstPx To firstPx + EBodyV - 1
            Qx = GetQxFromPx(itemPx)
            Dim item As ItemBase = nb(itemPx)
            杜(item, pm_Status)
        Next
        DerivedOrigin = String.Empty
        Qx = restoreQx
        瑜(Px)
        If De <> savedDe Then
            Throw New WorkFrameException("41720,InitValEdDeHelper")
        End If
        If Qx <> savedQx Then
            Throw New WorkFrameException("41721,InitValEdDeHelper")
        End If
    End Sub

    ''' <summary>
    ''' Calls item.罵 for every position from pm_From up to, but not including, pm_To.
    ''' </summary>
    Private Sub ResetItems(ByVal pm_From As Integer, ByVal pm_To As Integer)
        For itemPx As Integer = pm_From To pm_To - 1
            Dim item As ItemBase = nb(itemPx)
            item.罵()
        Next
    End Sub

    ''' <summary>
    ''' Keeps Incoherent only for a column whose bp character is 'I' under RunOptionLocalPiece;
    ''' every other item starts coherent. It reads the current Qx, which callers set from the item's
    ''' Px.
    ''' </summary>
    Private Sub ResetIncoherent(ByVal pm_Item As ItemBase)
        Dim flag As Char = DOPL.君(bp, Qx)
        If Not (RunOptionLocalPiece AndAlso flag = "I"c) Then
            pm_Item.Incoherent = False
        End If
    End Sub

    ''' <summary>
    ''' Copies TpStr into 貝 for positions pm_From to pm_To - 1; CheckMain's skip path requires 貝 to
    ''' be set.
    ''' </summary>
    Private Sub SaveTpStrs(ByVal pm_From As Integer, ByVal pm_To As Integer)
        For itemPx As Integer = pm_From To pm_To - 1
            Dim item As ItemBase = nb(itemPx)
            item.貝 = item.TpStr
        Next
    End Sub

    ''' <summary>
    ''' Virtual items (86), labels (79) and radio buttons (82, 114) throw. When item.販(Mode) is
    ''' false, the call throws or records -1 in 模, depending on ExceptionOfSetFocusLogically.
    ''' Otherwise 模 gets pm_Px and OnSetFocus is called.
    ''' </summary>
    Public Sub SetFocusLogically(ByVal pm_Px As Integer)
        餅("SetFocusLogically")
        If pm_Px < 0 OrElse pm_Px >= PrpC Then
            Throw New WorkFrameException("｢パラメタの値 " & DOPL.冩(pm_Px) & " が異常 (SetFocusLogically)｣")
        End If
        Dim item As ItemBase = nb(pm_Px)
        Select Case item.TypeA
            Case 86
                Throw New WorkFrameException("｢バーチャル項目は指定不可です (SetFocusLogically)｣")
            Case 79
                Throw New WorkFrameException("｢Label は指定不可です (SetFocusLogically)｣")
            Case 82, 114
                Throw New WorkFrameException("｢RadioButton は指定不可です (SetFocusLogically)｣")
        End Select
        If Not item.販(Mode) Then
            If ExceptionOfSetFocusLogically Then
                Throw New WorkFrameException("｢入出の指定がカーソル移動不可状態です (SetFocusLogically)｣")
            End If
            模 = -1
        Else
            模 = pm_Px
            OnSetFocus(pm_Px)
        End If
    End Sub

    ''' <summary>
    ''' The root (id -1) has nothing to remove. A head node is dropped directly; otherwise the walk
    ''' unlinks the node with this Id, and reaching the end without it throws 78320.
    ''' </summary>
    Friend Sub RemoveDescendant()
        If FormBaseId >= 0 Then
            If baseFB.m_Descendants Is Nothing Then
                Throw New WorkFrameException("78310,removeDescendant")
            End If
            Dim current, previous As descendantList
            If baseFB.m_Descendants.Id = FormBaseId Then
                baseFB.m_Descendants = baseFB.m_Descendants.NextItem
                baseFB.m_DescendantCount -= 1
            Else
                previous = baseFB.m_Descendants
                current = previous.NextItem
                Do While current IsNot Nothing
                    If current.Id = FormBaseId Then
                        previous.NextItem = current.NextItem
                        baseFB.m_DescendantCount -= 1
                        Return
                    End If
                    previous = current
                    current = previous.NextItem
                Loop
                Throw New WorkFrameException("78320,removeDescendant")
            End If
        End If
    End Sub

    Friend Sub CheckSystemInternal(ByVal pm_MethodName As String)
        If Not m_SystemInternal Then
            Throw New WorkFrameException("｢システム内部向けのメソッドなので使用できません (" & pm_MethodName & ")｣")
        End If
    End Sub

    ''' <summary>
    ''' Stores the highest indexes, not the counts: 10 body rows give MaxDe 9, and 0 rows give -1,
    ''' which FormSetup22Common treats as no body area. It must run before FormSetup22Common.
    ''' </summary>
    Protected Sub n5(ByVal pm_DeCount As Integer, ByVal pm_DspCount As Integer, ByVal pm_EDeCount As Integer, ByVal pm_EDspCount As Integer, ByVal pm_Reserved5 As Integer, ByVal pm_Reserved6 As Integer, ByVal pm_Reserved7 As Integer, ByVal pm_Reserved8 As Integer, ByVal pm_Reserved9 As Integer, ByVal pm_Reserved10 As Integer)
        MaxDe = pm_DeCount - 1
        MaxEDe = pm_EDeCount - 1
        MaxDsp = pm_DspCount - 1
        MaxEDsp = pm_EDspCount - 1
        MaxDspC = MaxDsp
        MaxEDspC = MaxEDsp
    End Sub

    ''' <summary>
    ''' Pushes Px; more than 20 pending saves throw 71685. Every successful mr call pushes once, so
    ''' each one needs a matching RestorePxes.
    ''' </summary>
    Friend Sub SavePxes()
        If m_PxStackCount >= PX_STACK_SIZE Then
            Throw New WorkFrameException("71685,SavePxes")
        End If
        m_PxStack(m_PxStackCount) = Px
        m_PxStackCount += 1
    End Sub

    ''' <summary>
    ''' Pops the last saved Px. A pop with nothing saved throws 71695.
    ''' </summary>
    Friend Sub RestorePxes()
        m_PxStackCount -= 1
        If m_PxStackCount < 0 Then
            Throw New WorkFrameException("71695,RestorePxes")
        End If
        Px = m_PxStack(m_PxStackCount)
    End Sub

    ''' <summary>
    ''' Sets LastDe and raises m_MaxUsedDe when the new row is higher, which tells the limited
    ''' InitVal loops how far rows were used.
    ''' </summary>
    Friend Sub SetLastDe(ByVal pm_De As Integer)
        LastDe = pm_De
        If m_MaxUsedDe < LastDe Then
            m_MaxUsedDe = LastDe
        End If
    End Sub

    Friend Sub SetLastEDe(ByVal pm_De As Integer)
        LastEDe = pm_De
        If m_MaxUsedEDe < LastEDe Then
            m_MaxUsedEDe = LastEDe
        End If
    End Sub

    ''' <summary>
    ''' Decides whether derived step pm_Kind runs for pm_Px; if it does, Px is saved and moved to
    ''' pm_Px. Odd kinds need bh's upper-cased character for the column to be 'D'. Kinds 1, 5 and 9
    ''' serve normal input and 2, 6 and 10 recalculation. Kinds 5 and 6 need 幅 off, and 9 and 10
    ''' need m_ValueChanged. Every kind except 0 and 4 needs a DerivedOrigin, and unknown kinds
    ''' throw 52830.
    ''' </summary>
    Protected Function mr(ByVal pm_Kind As Integer, ByVal pm_Px As Integer) As Boolean
        If DOPL.君(bh.ToUpper(), GetQxFromPx(pm_Px)) <> "D"c AndAlso pm_Kind Mod 2 = 1 Then
            Throw New WorkFrameException("52810,mr")
        End If
        Dim noOrigin As Boolean = (DerivedOrigin = "")
        Dim doIt As Boolean
        Select Case pm_Kind
            Case 0
                doIt = True
            Case 1
                ' Kind 1 also runs in recalculation when 麗 holds, and whenever m_ForceDerived is
                ' set. These are the only ways past DerivedByInitVal.
                doIt = Not noOrigin AndAlso ((Not RecalcMode AndAlso Not DerivedByInitVal AndAlso DerivedOrigin <> "") OrElse (RecalcMode AndAlso Not DerivedByInitVal AndAlso 麗) OrElse m_ForceDerived)
            Case 2
                doIt = RecalcMode AndAlso Not DerivedByInitVal AndAlso DerivedOrigin <> ""
            Case 4
                doIt = Not 幅
            Case 5
                doIt = Not noOrigin AndAlso Not RecalcMode AndAlso Not DerivedByInitVal AndAlso Not 幅 AndAlso DerivedOrigin <> ""
            Case 6
                doIt = RecalcMode AndAlso Not DerivedByInitVal AndAlso Not 幅 AndAlso DerivedOrigin <> ""
            Case 9
                doIt = Not noOrigin AndAlso Not RecalcMode AndAlso Not DerivedByInitVal AndAlso m_ValueChanged AndAlso DerivedOrigin <> ""
            Case 10
                doIt = RecalcMode AndAlso Not DerivedByInitVal AndAlso m_ValueChanged AndAlso DerivedOrigin <> ""
            Case Else
                Throw New WorkFrameException("52830,mr")
        End Select
        If doIt Then
            SavePxes()
            Px = pm_Px
        End If
        Return doIt
    End Function

    ''' <summary>
    ''' Valid only inside a check or relation-check hook. The object is kept in m_BackToLocalWith
    ''' until the next CheckMain clears it.
    ''' </summary>
    Public Sub BackToLocalWith(ByVal rm_Object As Object)
        餅("BackToLocalWith")
        If Not 圄 AndAlso Not InRelCheckHookMethod Then
            Throw New WorkFrameException("｢フックメソッド Check 類または RelCheck 類の中でないので無効 (AlterInputValue)｣")
        End If
        m_BackToLocalWith = rm_Object
    End Sub

    ''' <summary>
    ''' Only the local side, which has a form, beeps.
    ''' </summary>
    Public Sub Beep()
        If myForm IsNot Nothing Then
            力()
        End If
    End Sub

    ''' <summary>
    ''' ORs bits into m_HookResult; they stay until ClearHookResult or the reset at the start of
    ''' CheckMain.
    ''' </summary>
    Friend Sub SetHookResult(ByVal pm_Bits As Integer)
        m_HookResult = CShort(m_HookResult Or pm_Bits)
    End Sub

    ''' <summary>
    ''' Clears the given bits by masking with 65535 minus them: clearing HOOK_RESULT_DISPLAYED (2)
    ''' masks with 65533.
    ''' </summary>
    Friend Sub ClearHookResult(ByVal pm_Bits As Integer)
        m_HookResult = CShort(m_HookResult And (65535 - pm_Bits))
    End Sub

    ''' <summary>
    ''' Nothing, an empty string and an all-space string all give Nothing; any other text is
    ''' returned as it is.
    ''' </summary>
    Protected Friend Function na(ByVal pm_Text As String) As String
        Dim result As String
        If pm_Text Is Nothing OrElse pm_Text.Trim().Length = 0 Then
            result = Nothing
        Else
            result = pm_Text
        End If
        Return result
    End Function

    ''' <summary>
    ''' Zero becomes Nothing only while the item holds no value, so an empty item stays empty, while
    ''' an item that already has a value can take 0.
    ''' </summary>
    Protected Friend Function nt(ByVal pm_Value As Decimal, ByVal pm_Item As ItemBase) As WrpDecimal
        Dim result As WrpDecimal
        If Decimal.Compare(pm_Value, Decimal.Zero) = 0 AndAlso pm_Item.cuVal Is Nothing Then
            result = Nothing
        Else
            result = New WrpDecimal(pm_Value)
        End If
        Return result
    End Function

    ''' <summary>
    ''' The same rule as nt, for WrpInteger.
    ''' </summary>
    Protected Friend Function ny(ByVal pm_Value As Integer, ByVal pm_Item As ItemBase) As WrpInteger
        Dim result As WrpInteger
        If pm_Value = 0 AndAlso pm_Item.cuVal Is Nothing Then
            result = Nothing
        Else
            result = New WrpInteger(pm_Value)
        End If
        Return result
    End Function

    Public Function getCommon() As CommonBase
        Dim result As CommonBase = m_Common
        Return result
    End Function

    ''' <summary>
    ''' Replaces the common object. The constructor gives a child its parent's object and the root
    ''' Nothing.
    ''' </summary>
    Protected Sub n8(ByVal pm_Common As CommonBase)
        m_Common = pm_Common
    End Sub

    ''' <summary>
    ''' Derives the area widths from the boundaries and from n5's row counts: BodyPx 5, EBodyPx 35
    ''' and MaxDe 9 give BodyV 3. A range not divisible by the row count throws, and no rows (MaxDe
    ''' -1) gives width 0. 坏 becomes the column count HeadV + BodyV + EBodyV + TailV, which sizes
    ''' the flag maps and the RepItem array.
    ''' </summary>
    Friend Sub FormSetup22Common(ByVal pm_BodyPx As Integer, ByVal pm_EBodyPx As Integer, ByVal pm_TailPx As Integer, ByVal pm_PrpC As Integer)
        BodyPx = pm_BodyPx
        EBodyPx = pm_EBodyPx
        TailPx = pm_TailPx
        PrpC = pm_PrpC
        HeadV = BodyPx
        TailV = PrpC - TailPx
        If MaxDe = -1 Then
            BodyV = 0
        Else
            BodyV = (pm_EBodyPx - pm_BodyPx) \ (MaxDe + 1)
            If (pm_EBodyPx - pm_BodyPx) Mod (MaxDe + 1) <> 0 Then
                Throw New WorkFrameException("81750,FormSetup22Common")
            End If
        End If
        If MaxEDe = -1 Then
            EBodyV = 0
        Else
            EBodyV = (pm_TailPx - pm_EBodyPx) \ (MaxEDe + 1)
            If (pm_TailPx - pm_EBodyPx) Mod (MaxEDe + 1) <> 0 Then
                Throw New WorkFrameException("81770,FormSetup22Common")
            End If
        End If
        坏 = HeadV + BodyV + EBodyV + TailV
    End Sub

    ''' <summary>
    ''' Unpacks options from the lowest bit up. Bit 0 is m_RunOptionBit00, 1 keep check code, 2 skip
    ''' pre-init, 4 zero is empty, 5 limit init, 7 length check skip, 10 recalc derive, 11 仗, 25
    ''' block mode, 27 trim string, 29 俤 and 30 central lead. The numbered fields sit at their own
    ''' bits, and bits 18 to 24 and 28 are ignored. For example, 34 sets only keep check code and
    ''' limit init.
    ''' </summary>
    Protected Overridable Sub kz(ByVal pm_Options As Integer, ByVal pm_Reserved As Integer, ByVal pm_LinkLow As Integer, ByVal pm_LinkHigh As Integer)
        m_RunOptionBit00 = pm_Options Mod 2 = 1
        pm_Options \= 2
        m_RunOptionKeepCheckCode = pm_Options Mod 2 = 1
        pm_Options \= 2
        m_RunOptionSkipPreInit = pm_Options Mod 2 = 1
        pm_Options \= 2
        m_RunOptionBit03 = pm_Options Mod 2 = 1
        pm_Options \= 2
        m_RunOptionZeroIsEmpty = pm_Options Mod 2 = 1
        pm_Options \= 2
        m_RunOptionLimitInit = pm_Options Mod 2 = 1
        pm_Options \= 2
        m_RunOptionBit06 = pm_Options Mod 2 = 1
        pm_Options \= 2
        m_RunOptionLengthCheckSkip = pm_Options Mod 2 = 1
        pm_Options \= 2
        m_RunOptionBit08 = pm_Options Mod 2 = 1
        pm_Options \= 2
        m_RunOptionBit09 = pm_Options Mod 2 = 1
        pm_Options \= 2
        m_RunOptionRecalcDerive = pm_Options Mod 2 = 1
        pm_Options \= 2
        仗 = pm_Options Mod 2 = 1
        pm_Options \= 2
        m_RunOptionBit12 = pm_Options Mod 2 = 1
        pm_Options \= 2
        m_RunOptionBit13 = pm_Options Mod 2 = 1
        pm_Options \= 2
        m_RunOptionBit14 = pm_Options Mod 2 = 1
        pm_Options \= 2
        m_RunOptionBit15 = pm_Options Mod 2 = 1
        pm_Options \= 2
        m_RunOptionBit16 = pm_Options Mod 2 = 1
        pm_Options \= 2
        m_RunOptionBit17 = pm_Options Mod 2 = 1
        pm_Options \= 2
        pm_Options \= 2
        pm_Options \= 2
        pm_Options \= 2
        pm_Options \= 2
        pm_Options \= 2
        pm_Options \= 2
        pm_Options \= 2
        m_RunOptionBlockMode = pm_Options Mod 2 = 1
        pm_Options \= 2
        m_RunOptionBit26 = pm_Options Mod 2 = 1
        pm_Options \= 2
        m_RunOptionTrimString = pm_Options Mod 2 = 1
        pm_Options \= 2
        pm_Options \= 2
        俤 = pm_Options Mod 2 = 1
        pm_Options \= 2
        ' After bit 30, 絡 combines pm_LinkLow with pm_LinkHigh times 2^30, computed as Long, so
        ' high 1 and low 5 give 1073741829.
        m_CentralLeadEnabled = pm_Options Mod 2 = 1
        絡 = pm_LinkLow + 1073741824L * pm_LinkHigh
    End Sub

    ''' <summary>
    ''' Alternative option word: bit 0 is central lead and bit 1 is RunOptionProjOptimizeCaTransfer;
    ''' higher bits are not read.
    ''' </summary>
    Protected Sub jk(ByVal pm_Options As Integer)
        m_CentralLeadEnabled = pm_Options Mod 2 = 1
        pm_Options \= 2
        RunOptionProjOptimizeCaTransfer = pm_Options Mod 2 = 1
        pm_Options \= 2
        pm_Options \= 2
    End Sub

    ''' <summary>
    ''' The only reader of m_Items; any position outside 0 to PrpC - 1 throws 85370.
    ''' </summary>
    Protected Friend Function nb(ByVal pm_Px As Integer) As ItemBase
        Dim result As ItemBase
        If pm_Px >= 0 AndAlso pm_Px < PrpC Then
            result = m_Items(pm_Px)
        Else
            Throw New WorkFrameException("85370,nb")
        End If
        Return result
    End Function

    ''' <summary>
    ''' Public form of nb with its own message for a bad position.
    ''' </summary>
    Public Function getItemBaseFromPx(ByVal pm_Px As Integer) As ItemBase
        If pm_Px < 0 OrElse pm_Px >= PrpC Then
            Throw New WorkFrameException("｢パラメタの誤り (getItemBaseFromPx)｣")
        End If
        Dim result As ItemBase = nb(pm_Px)
        Return result
    End Function

    ''' <summary>
    ''' Maps a body position to the same column in row pm_DeIndex: BodyPx 10, BodyV 4, pm_Px 17 and
    ''' row 2 give 10 + 3 + 8 = 21. With BodyV 0 the Mod divides by zero.
    ''' </summary>
    Public Function GetBodyPx(ByVal pm_Px As Integer, ByVal pm_DeIndex As Integer) As Integer
        Dim result As Integer = BodyPx + (pm_Px - BodyPx + BodyV) Mod BodyV + BodyV * pm_DeIndex
        Return result
    End Function

    ''' <summary>
    ''' Stores the main form name, sets Prohibited from it, and allocates new objects: PrpC items,
    ''' BodyV + EBodyV templates and 坏 RepItems in 凌. It must run after FormSetup22Common and before
    ''' n3 defines the items.
    ''' </summary>
    Protected Sub n9(ByVal pm_MainForm As String)
        MainForm = pm_MainForm
        If pm_MainForm.Equals("ShoMasterMnt") Then
            Prohibited = False
        ElseIf pm_MainForm.Equals("TanMasterMnt") Then
            Prohibited = False
        ElseIf pm_MainForm.Equals("TokMasterMnt") Then
            Prohibited = False
        ElseIf pm_MainForm.Equals("Uriage") Then
            Prohibited = False
        ElseIf pm_MainForm.Equals("AppMenu") Then
            Prohibited = False
        Else
            Prohibited = True
        End If
        Dim lastPx As Integer = PrpC - 1
        ReDim m_Items(lastPx)
        Dim lastTemplate, lastRep, repIndex As Integer
        For itemIndex As Integer = 0 To lastPx
            m_Items(itemIndex) = New ItemBase(DirectCast(Me, FormBase))
        Next
        lastTemplate = BodyV + EBodyV - 1
        If lastTemplate >= 0 Then
            ReDim m_BodyTemplates(lastTemplate)
            For templateIndex As Integer = 0 To lastTemplate
                m_BodyTemplates(templateIndex) = New ItemBase(DirectCast(Me, FormBase))
            Next
        End If
        lastRep = HeadV + lastTemplate + TailV
        ReDim 凌(lastRep)
        For repIndex = 0 To lastRep
            凌(repIndex) = New RepItem()
        Next
    End Sub

    ''' <summary>
    ''' Stamps InitValStatus, and every item's Modified, with the current Mode.
    ''' </summary>
    Friend Sub SetModified()
        InitValStatus = Mode
        For itemPx As Integer = 0 To PrpC - 1
            nb(itemPx).Modified = CShort(Mode)
        Next
    End Sub

    ''' <summary>
    ''' Extra-body counterpart of GetBodyPx, with the same division-by-zero limit when EBodyV is 0.
    ''' </summary>
    Public Function GetEBodyPx(ByVal pm_Px As Integer, ByVal pm_DeIndex As Integer) As Integer
        Dim result As Integer = EBodyPx + (pm_Px - EBodyPx + EBodyV) Mod EBodyV + EBodyV * pm_DeIndex
        Return result
    End Function

    ''' <summary>
    ''' An active block of -1 accepts every block number; otherwise only an equal number passes.
    ''' </summary>
    Friend Shared Function IsInBlock(ByVal pm_BlockNo As Integer, ByVal pm_ActiveBlockNo As Integer) As Boolean
        Dim result As Boolean
        If pm_ActiveBlockNo = -1 Then
            result = True
        ElseIf pm_BlockNo = pm_ActiveBlockNo Then
            result = True
        Else
            result = False
        End If
        Return result
    End Function

    ''' <summary>
    ''' The helpers from here to mk turn an item value into a plain value or a typed wrapper. A
    ''' given item with a nonzero 獲 (a stored check code), or a Nothing value, gives zero, False or
    ''' Nothing; a value of another wrapper type throws. The one-argument overloads pass no item, so
    ''' only the value decides.
    ''' </summary>
    Protected Function mc(ByVal pm_Value As Object) As Decimal
        Dim result As Decimal = mc(pm_Value, Nothing)
        Return result
    End Function

    Protected Function mc(ByVal pm_Value As Object, ByVal pm_Item As ItemBase) As Decimal
        Dim result As Decimal
        If pm_Item IsNot Nothing AndAlso pm_Item.獲 <> 0 Then
            result = Decimal.Zero
        ElseIf pm_Value Is Nothing Then
            result = Decimal.Zero
        ElseIf TypeOf pm_Value Is WrpDecimal Then
            result = DirectCast(pm_Value, WrpDecimal).DecimalV
        Else
            Throw New WorkFrameException("80610,mc")
        End If
        Return result
    End Function

    Protected Function md(ByVal pm_Value As Object) As WrpDecimal
        Dim result As WrpDecimal = md(pm_Value, Nothing)
        Return result
    End Function

    Protected Function md(ByVal pm_Value As Object, ByVal pm_Item As ItemBase) As WrpDecimal
        Dim result As WrpDecimal
        If pm_Item IsNot Nothing AndAlso pm_Item.獲 <> 0 Then
            result = Nothing
        ElseIf pm_Value Is Nothing Then
            result = Nothing
        ElseIf TypeOf pm_Value Is WrpDecimal Then
            result = DirectCast(pm_Value, WrpDecimal)
        Else
            Throw New WorkFrameException("80611,md")
        End If
        Return result
    End Function

    Protected Function mf(ByVal pm_Value As Object) As Integer
        Dim result As Integer = mf(pm_Value, Nothing)
        Return result
    End Function

    Protected Function mf(ByVal pm_Value As Object, ByVal pm_Item As ItemBase) As Integer
        Dim result As Integer
        If pm_Item IsNot Nothing AndAlso pm_Item.獲 <> 0 Then
            result = 0
        ElseIf pm_Value Is Nothing Then
            result = 0
        ElseIf TypeOf pm_Value Is WrpInteger Then
            result = DirectCast(pm_Value, WrpInteger).intValue()
        Else
            Throw New WorkFrameException("80620,mf")
        End If
        Return result
    End Function

    Protected Function mg(ByVal pm_Value As Object) As WrpInteger
        Dim result As WrpInteger = mg(pm_Value, Nothing)
        Return result
    End Function

    Protected Function mg(ByVal pm_Value As Object, ByVal pm_Item As ItemBase) As WrpInteger
        Dim result As WrpInteger
        If pm_Item IsNot Nothing AndAlso pm_Item.獲 <> 0 Then
            result = Nothing
        ElseIf pm_Value Is Nothing Then
            result = Nothing
        ElseIf TypeOf pm_Value Is WrpInteger Then
            result = DirectCast(pm_Value, WrpInteger)
        Else
            Throw New WorkFrameException("80621,mg")
        End If
        Return result
    End Function

    Protected Function mh(ByVal pm_Value As Object, ByVal pm_Item As ItemBase) As String
        Dim result As String = mh(pm_Value, pm_Item, 0)
        Return result
    End Function

    ''' <summary>
    ''' With pm_Mode 1, a stored check code gives an empty string. Nothing gives an empty string
    ''' under m_RunOptionTrimString, and otherwise DOPL.儖 of MaxLength spaces. Strings are trimmed
    ''' only under that option, and any other type throws 80710.
    ''' </summary>
    Protected Function mh(ByVal pm_Value As Object, ByVal pm_Item As ItemBase, ByVal pm_Mode As Integer) As String
        Dim result As String
        If pm_Mode = 1 AndAlso pm_Item.獲 <> 0 Then
            result = String.Empty
        ElseIf pm_Value Is Nothing Then
            If m_RunOptionTrimString Then
                result = String.Empty
            Else
                result = DOPL.儖(" "c, pm_Item.MaxLength)
            End If
        ElseIf TypeOf pm_Value Is String Then
            If m_RunOptionTrimString Then
                result = CStr(pm_Value).Trim()
            Else
                result = CStr(pm_Value)
            End If
        Else
            Throw New WorkFrameException("80710,mh")
        End If
        Return result
    End Function

    Protected Function mj(ByVal pm_Value As Object) As Boolean
        Dim result As Boolean = mj(pm_Value, Nothing)
        Return result
    End Function

    Protected Function mj(ByVal pm_Value As Object, ByVal pm_Item As ItemBase) As Boolean
        Dim result As Boolean
        If pm_Item IsNot Nothing AndAlso pm_Item.獲 <> 0 Then
            result = False
        ElseIf pm_Value Is Nothing Then
            result = False
        ElseIf TypeOf pm_Value Is WrpBoolean Then
            result = DirectCast(pm_Value, WrpBoolean).booleanValue()
        Else
            Throw New WorkFrameException("80810,mj")
        End If
        Return result
    End Function

    Protected Function mk(ByVal pm_Value As Object) As WrpBoolean
        Dim result As WrpBoolean = mk(pm_Value, Nothing)
        Return result
    End Function

    Protected Function mk(ByVal pm_Value As Object, ByVal pm_Item As ItemBase) As WrpBoolean
        Dim result As WrpBoolean
        If pm_Item IsNot Nothing AndAlso pm_Item.獲 <> 0 Then
            result = Nothing
        ElseIf pm_Value Is Nothing Then
            result = Nothing
        ElseIf TypeOf pm_Value Is WrpBoolean Then
            result = DirectCast(pm_Value, WrpBoolean)
        Else
            Throw New WorkFrameException("80820,mk")
        End If
        Return result
    End Function

    ''' <summary>
    ''' Totals a decimal column. A head or tail position returns the item's own value. A body or
    ''' extra-body position sums that column over rows 0 to LastDe - 1, or LastEDe - 1, skipping
    ''' Nothing: 3, Nothing and 4 give 7, and no values give Nothing. Rows are reached by adding
    ''' multiples of the row width, so the position should be in row 0.
    ''' </summary>
    Protected Function ml(ByVal pm_Px As Integer) As WrpDecimal
        Dim total As WrpDecimal = Nothing
        If pm_Px < BodyPx Then
            total = DirectCast(nb(pm_Px).cuVal, WrpDecimal)
        ElseIf pm_Px < EBodyPx Then
            For deIndex As Integer = 0 To LastDe - 1
                Dim value As WrpDecimal = DirectCast(nb(pm_Px + deIndex * BodyV).cuVal, WrpDecimal)
                If value IsNot Nothing Then
                    If total Is Nothing Then
                        total = New WrpDecimal(value.toString())
                    Else
                        total = total.add(value)
                    End If
                End If
            Next
        ElseIf pm_Px < TailPx Then
            For deIndex As Integer = 0 To LastEDe - 1
                Dim value As WrpDecimal = DirectCast(nb(pm_Px + deIndex * EBodyV).cuVal, WrpDecimal)
                If value IsNot Nothing Then
                    If total Is Nothing Then
                        total = New WrpDecimal(value.toString())
                    Else
                        total = total.add(value)
                    End If
                End If
            Next
        Else
            total = DirectCast(nb(pm_Px).cuVal, WrpDecimal)
        End If
        Return total
    End Function

    ''' <summary>
    ''' Integer version of ml with the same rules; the running total is rebuilt as a new WrpInteger
    ''' at each step.
    ''' </summary>
    Protected Function mo(ByVal pm_Px As Integer) As WrpInteger
        Dim total As WrpInteger = Nothing
        If pm_Px < BodyPx Then
            total = DirectCast(nb(pm_Px).cuVal, WrpInteger)
        ElseIf pm_Px < EBodyPx Then
            For deIndex As Integer = 0 To LastDe - 1
                Dim value As WrpInteger = DirectCast(nb(pm_Px + deIndex * BodyV).cuVal, WrpInteger)
                If value IsNot Nothing Then
                    If total Is Nothing Then
                        total = New WrpInteger(value.intValue())
                    Else
                        total = New WrpInteger(total.intValue() + value.intValue())
                    End If
                End If
            Next
        ElseIf pm_Px < TailPx Then
            For deIndex As Integer = 0 To LastEDe - 1
                Dim value As WrpInteger = DirectCast(nb(pm_Px + deIndex * EBodyV).cuVal, WrpInteger)
                If value IsNot Nothing Then
                    If total Is Nothing Then
                        total = New WrpInteger(value.intValue())
                    Else
                        total = New WrpInteger(total.intValue() + value.intValue())
                    End If
                End If
            Next
        Else
            total = DirectCast(nb(pm_Px).cuVal, WrpInteger)
        End If
        Return total
    End Function

    ''' <summary>
    ''' mq and mp return a plain 0 when the total is Nothing, through mf and mc.
    ''' </summary>
    Protected Function mq(ByVal pm_Px As Integer) As Integer
        Dim result As Integer = mf(mo(pm_Px))
        Return result
    End Function

    Protected Function mp(ByVal pm_Px As Integer) As Decimal
        Dim result As Decimal = mc(ml(pm_Px))
        Return result
    End Function

    ''' <summary>
    ''' Turns a column index into the Px of its first occurrence. Head and body columns map
    ''' unchanged, so body columns land in row 0; extra-body and tail columns are shifted past the
    ''' repeated rows. With BodyPx 5, BodyV 3 and EBodyPx 35, Qx 9 gives 9 - 5 - 3 + 35 = 36. A Qx
    ''' at or past the column count throws 27170.
    ''' </summary>
    Friend Function GetPxFromQx(ByVal pm_Qx As Integer) As Integer
        Dim result As Integer
        If pm_Qx < BodyPx Then
            result = pm_Qx
        ElseIf pm_Qx < BodyPx + BodyV Then
            result = pm_Qx
        ElseIf pm_Qx < BodyPx + BodyV + EBodyV Then
            result = pm_Qx - BodyPx - BodyV + EBodyPx
        ElseIf pm_Qx < BodyPx + BodyV + EBodyV + TailV Then
            result = pm_Qx - BodyPx - BodyV - EBodyV + TailPx
        Else
            Throw New WorkFrameException("27170,GetPxFromQx")
        End If
        Return result
    End Function

    ''' <summary>
    ''' Inverse of GetPxFromQx: with BodyPx 5, BodyV 3, EBodyPx 35 and EBodyV 2, Px 20 gives 5 + 15
    ''' Mod 3 = 5, and Px 38 gives 5 + 3 + 3 Mod 2 = 9. Positions beyond PrpC are not rejected here.
    ''' </summary>
    Friend Function GetQxFromPx(ByVal pm_Px As Integer) As Integer
        Dim result As Integer
        If pm_Px < BodyPx Then
            result = pm_Px
        ElseIf pm_Px < EBodyPx Then
            Dim offset As Integer = pm_Px - BodyPx
            result = BodyPx + offset Mod BodyV
        ElseIf pm_Px < TailPx Then
            Dim offset As Integer = pm_Px - EBodyPx
            result = BodyPx + BodyV + offset Mod EBodyV
        Else
            result = BodyPx + BodyV + EBodyV + pm_Px - TailPx
        End If
        Return result
    End Function

    ''' <summary>
    ''' Row index of a body or extra-body position, and -1 for head and tail: Px 20 with BodyPx 5
    ''' and BodyV 3 is row 5.
    ''' </summary>
    Friend Function GetDeFromPx(ByVal pm_Px As Integer) As Integer
        Dim result As Integer
        If pm_Px < BodyPx Then
            result = -1
        ElseIf pm_Px < EBodyPx Then
            result = (pm_Px - BodyPx) \ BodyV
        ElseIf pm_Px < TailPx Then
            result = (pm_Px - EBodyPx) \ EBodyV
        Else
            result = -1
        End If
        Return result
    End Function

    ''' <summary>
    ''' Unless 累 holds, copies the current value and status into exVal and ExStatus.
    ''' </summary>
    Protected Sub n6(ByVal pm_Item As ItemBase)
        If Not 累 Then
            pm_Item.exVal = pm_Item.cuVal
            pm_Item.ExStatus = pm_Item.StatusC
        End If
    End Sub

    ''' <summary>
    ''' Takes the next field off m_SmrParams. DOPL.馬 gives a position pos. 0 returns an empty string
    ''' and leaves the text as it is, and 1 throws 83920. A larger pos returns DOPL.麦 of pos - 1
    ''' characters and keeps the part after pos, or empties the text when pos equals its length.
    ''' </summary>
    Private Function GetSmrPrm() As String
        餅("")
        Dim result As String
        Dim pos As Integer = DOPL.馬(m_SmrParams, "")
        If pos = 0 Then
            result = String.Empty
        ElseIf pos >= 2 Then
            Dim param As String = DOPL.麦(m_SmrParams, pos - 1)
            Dim total As Integer = m_SmrParams.Length
            If total > pos Then
                m_SmrParams = DOPL.年(DOPL.博(m_SmrParams, total - pos))
            ElseIf total = pos Then
                m_SmrParams = String.Empty
            Else
                Throw New WorkFrameException("83910,GetSmrPrm")
            End If
            result = param
        Else
            Throw New WorkFrameException("83920,GetSmrPrm")
        End If
        Return result
    End Function

    ''' <summary>
    ''' m1 to m4 recheck one area each through RecalcDoCheck: m1 the head, m2 and m3 the current
    ''' body or extra-body row (only while rows are in use), and m4 the tail. Each returns the code
    ''' of the last failing item, or 0 when all pass.
    ''' </summary>
    Protected Overrides Function m1() As Integer
        Dim itemPx As Integer
        Dim result As Integer = 0
        For itemPx = 0 To HeadV - 1
            Dim code As Integer = RecalcDoCheck(itemPx)
            If code <> 0 Then
                result = code
            End If
        Next
        Return result
    End Function

    Protected Overrides Function m2() As Integer
        Dim offset As Integer
        Dim result As Integer = 0
        offset = BodyV * De
        If LastDe > 0 Then
            For basePx As Integer = BodyPx To BodyPx + BodyV - 1
                Dim itemPx As Integer = basePx + offset
                Dim code As Integer = RecalcDoCheck(itemPx)
                If code <> 0 Then
                    result = code
                End If
            Next
        End If
        Return result
    End Function

    Protected Overrides Function m3() As Integer
        Dim offset As Integer
        Dim result As Integer = 0
        offset = EBodyV * De
        If LastEDe > 0 Then
            For basePx As Integer = EBodyPx To EBodyPx + EBodyV - 1
                Dim itemPx As Integer = basePx + offset
                Dim code As Integer = RecalcDoCheck(itemPx)
                If code <> 0 Then
                    result = code
                End If
            Next
        End If
        Return result
    End Function

    Protected Overrides Function m4() As Integer
        Dim itemPx As Integer
        Dim result As Integer = 0
        For itemPx = TailPx To TailPx + TailV - 1
            Dim code As Integer = RecalcDoCheck(itemPx)
            If code <> 0 Then
                result = code
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Counts required items still lacking a valid value. With pm_HeadCheck only the head is
    ''' examined, and the result is the movable counter after 嶂 is told. Otherwise every used body
    ''' and extra-body row and the tail are added, the result is the missing counter, and
    ''' m_FirstErrorPx points at the first focusable problem item.
    ''' </summary>
    Public Function CompleteCheck(ByVal pm_HeadCheck As Boolean) As Integer
        餅("CompleteCheck")
        m_FirstErrorPx = -1
        m_FirstMissingPx = -1
        Dim result As Integer
        Dim counts As Integer = 0
        ' Both counters travel packed in one Integer as missing + 32768 * movable. 3 missing, of
        ' which 2 are movable, pack to 65539, which splits back into 2 (\ 32768) and 3 (Mod
        ' 32768). The missing count must therefore stay below 32768.
        If HeadV > 0 Then
            counts = CompletionCheckHelper(0, BodyPx, counts)
        End If
        Dim firstErrorPx, firstMissingPx, missing As Integer
        If pm_HeadCheck Then
            Dim headMissing As Integer = counts \ 32768
            If headMissing > 0 Then
                WorkBool = 嶂("HeadCompleteC")
            End If
            result = headMissing
        Else
            If BodyV > 0 Then
                For deIndex As Integer = 0 To LastDe - 1
                    Dim firstPx As Integer = BodyPx + BodyV * deIndex
                    counts = CompletionCheckHelper(firstPx, firstPx + BodyV, counts)
                Next
            End If
            If EBodyV > 0 Then
                For deIndex As Integer = 0 To LastEDe - 1
                    Dim firstPx As Integer = EBodyPx + EBodyV * deIndex
                    counts = CompletionCheckHelper(firstPx, firstPx + EBodyV, counts)
                Next
            End If
            If TailV > 0 Then
                counts = CompletionCheckHelper(TailPx, PrpC, counts)
            End If
            firstErrorPx = m_FirstErrorPx
            firstMissingPx = m_FirstMissingPx
            missing = counts Mod 32768
            If missing > 0 Then
                WorkBool = 嶂("CompleteC")
                ' With DebugConfig, a missing item that focus cannot reach is announced by name
                ' and position.
                If DebugConfig AndAlso firstErrorPx = -1 AndAlso firstMissingPx <> -1 Then
                    猾(myForm, "■ デバッグ支援情報: 値の設定されていない必須項目 '" & 溜(GetQxFromPx(firstMissingPx)).杤 & "' (Px 値 = " & DOPL.冩(firstMissingPx) & ") がありますが､ そこにフォーカスを移動することができません。", MsgBoxStyle.Exclamation, "デバッグ支援情報")
                End If
            End If
            m_FirstErrorPx = firstErrorPx
            result = missing
        End If
        Return result
    End Function

    ''' <summary>
    ''' Adds positions pm_From to pm_To - 1 to the packed counts and skips radio buttons (114). In
    ''' block mode with the m_CpOptions flag, it also skips items of other blocks and items with
    ''' StatusC 2. StatusC 0 throws. StatusC 1 to 5 always counts; higher statuses count only when
    ''' item.肥(Mode) is 1 or 3 and the value is Nothing, empty, a zero under m_RunOptionZeroIsEmpty,
    ''' or blank-edged. A wrapper of the wrong type throws 43410 to 43440.
    ''' </summary>
    Private Function CompletionCheckHelper(ByVal pm_From As Integer, ByVal pm_To As Integer, ByVal pm_Counts As Integer) As Integer
        Dim missing As Integer = pm_Counts Mod 32768
        Dim movable As Integer = pm_Counts \ 32768
        Dim itemPx, result As Integer
        For itemPx = pm_From To pm_To - 1
            Dim item As ItemBase = nb(itemPx)
            If item.TypeA = 114 Then
                Continue For
            End If
            If m_RunOptionBlockMode AndAlso DOPL.謹(m_CpOptions) = "1"c AndAlso item.餓 <> ActiveBlockNo Then
                Continue For
            End If
            If m_RunOptionBlockMode AndAlso DOPL.謹(m_CpOptions) = "1"c AndAlso item.StatusC = 2 Then
                Continue For
            End If
            If item.StatusC = 0 Then
                Throw New WorkFrameException("｢項目 (" & 溜(GetQxFromPx(itemPx)).杤 & ") への値の設定または初期化がまだなされていません｣")
            End If
            ' For StatusC up to 5, the movable counter counts items other than the current Px, and
            ' the first item that item.溌(Mode) accepts becomes m_FirstErrorPx.
            If item.StatusC <= 5 Then
                missing += 1
                If itemPx <> Px Then
                    movable += 1
                End If
                If item.溌(Mode) AndAlso m_FirstErrorPx = -1 Then
                    m_FirstErrorPx = itemPx
                End If
                If m_FirstMissingPx = -1 Then
                    m_FirstMissingPx = itemPx
                End If
            Else
                Select Case item.肥(Mode)
                    Case 1, 3
                    Case Else
                        Continue For
                End Select
                If item.cuVal Is Nothing OrElse (item.能() AndAlso item.南(item.cuVal) AndAlso (Not item.樌() OrElse m_RunOptionZeroIsEmpty)) Then
                    missing += 1
                    If item.溌(Mode) Then
                        movable += 1
                        If m_FirstErrorPx = -1 Then
                            m_FirstErrorPx = itemPx
                        End If
                    End If
                    If m_FirstMissingPx = -1 Then
                        m_FirstMissingPx = itemPx
                    End If
                ElseIf item.權() Then
                    If Not TypeOf item.cuVal Is WrpInteger Then
                        Throw New WorkFrameException("43410,CompletionCheckHelper")
                    End If
                    If item.能() AndAlso DirectCast(item.cuVal, WrpInteger).intValue() = 0 AndAlso m_RunOptionZeroIsEmpty Then
                        missing += 1
                        If item.溌(Mode) Then
                            movable += 1
                            If m_FirstErrorPx = -1 Then
                                m_FirstErrorPx = itemPx
                            End If
                        End If
                        If m_FirstMissingPx = -1 Then
                            m_FirstMissingPx = itemPx
                        End If
                    End If
                ElseIf item.槊() Then
                    If Not TypeOf item.cuVal Is WrpDecimal Then
                        Throw New WorkFrameException("43420,CompletionCheckHelper")
                    End If
                    If item.能() AndAlso DirectCast(item.cuVal, WrpDecimal).equals(New WrpDecimal(Decimal.Zero)) AndAlso m_RunOptionZeroIsEmpty Then
                        missing += 1
                        If item.溌(Mode) Then
                            movable += 1
                            If m_FirstErrorPx = -1 Then
                                m_FirstErrorPx = itemPx
                            End If
                        End If
                        If m_FirstMissingPx = -1 Then
                            m_FirstMissingPx = itemPx
                        End If
                    End If
                ElseIf item.楙() Then
                    If Not TypeOf item.cuVal Is WrpBoolean Then
                        Throw New WorkFrameException("43430,CompletionCheckHelper")
                    End If
                Else
                    If Not TypeOf item.cuVal Is String Then
                        Throw New WorkFrameException("43440,CompletionCheckHelper")
                    End If
                    Dim text As String = CStr(item.cuVal)
                    ' A string starting with a blank counts as missing when 堪 is 0, one ending
                    ' with a blank when 堪 is 1; both cases also need 款.
                    If text.StartsWith(" ") AndAlso item.堪 = 0 AndAlso item.款 Then
                        missing += 1
                        If item.溌(Mode) Then
                            movable += 1
                            If m_FirstErrorPx = -1 Then
                                m_FirstErrorPx = itemPx
                            End If
                        End If
                        If m_FirstMissingPx = -1 Then
                            m_FirstMissingPx = itemPx
                        End If
                    ElseIf text.EndsWith(" ") AndAlso item.堪 = 1 AndAlso item.款 Then
                        missing += 1
                        If item.溌(Mode) Then
                            movable += 1
                            If m_FirstErrorPx = -1 Then
                                m_FirstErrorPx = itemPx
                            End If
                        End If
                        If m_FirstMissingPx = -1 Then
                            m_FirstMissingPx = itemPx
                        End If
                    End If
                End If
            End If
        Next
        result = missing + 32768 * movable
        Return result
    End Function

    ''' <summary>
    ''' Raises the movable counter for an item that item.溌(Mode) accepts, records the first error
    ''' and first missing positions, and returns the new counter.
    ''' </summary>
    Private Function CountMissing(ByVal pm_Item As ItemBase, ByVal pm_Px As Integer, ByVal pm_Movable As Integer) As Integer
        Dim movable As Integer = pm_Movable
        If pm_Item.溌(Mode) Then
            movable += 1
            If m_FirstErrorPx = -1 Then
                m_FirstErrorPx = pm_Px
            End If
        End If
        If m_FirstMissingPx = -1 Then
            m_FirstMissingPx = pm_Px
        End If
        Return movable
    End Function

    ''' <summary>
    ''' Re-runs CheckMain on one item with its own value and status during recalculation. Virtual
    ''' items (86) return 0 at once. Check type 88, labels and radio buttons are skipped. So are
    ''' items for which item.肥 gives less than 2 for both 1 and 4 (the values of MODE_Append and
    ''' MODE_Update), and items whose StatusC is below 2. Qx is restored in every case.
    ''' </summary>
    Private Function RecalcDoCheck(ByVal pm_Px As Integer) As Integer
        Dim savedQx As Integer = Qx
        Dim item As ItemBase
        Dim result As Integer
        Dim code As Integer = 0
        item = nb(pm_Px)
        If item.TypeA = 86 Then
            result = 0
        Else
            If 溜(GetQxFromPx(pm_Px)).搆 <> 88 AndAlso item.TypeA <> 79 AndAlso item.TypeA <> 114 Then
                If item.肥(1) >= 2 OrElse item.肥(4) >= 2 Then
                    If item.StatusC >= 2 Then
                        Dim value As Object = item.赱()
                        item.棡 = item.梃
                        code = CheckMain(pm_Px, value, item.含, False, False)
                        OnRecalcChecked(pm_Px, item, False)
                        ' The item is fetched again after OnRecalcChecked. item.廾 gets the palette
                        ' group on the local side, and on the central side only when a value
                        ' exists.
                        item = nb(pm_Px)
                        If myForm IsNot Nothing OrElse item.cuVal IsNot Nothing Then
                            item.廾(GetCLs(pm_Px))
                        End If
                        If code <> CheckCode Then
                            Throw New WorkFrameException("71797,RecalcDoCheck")
                        End If
                        ' A failure calls OnCheckError and is recorded in m_RecalcErrorPx and
                        ' m_RecalcErrorCode.
                        If code <> 0 Then
                            OnCheckError(pm_Px, code)
                            m_RecalcErrorPx = pm_Px
                            m_RecalcErrorCode = code
                        End If
                    End If
                End If
            End If
            Qx = savedQx
            result = code
        End If
        Return result
    End Function

    Public Sub InOutModeM(ByVal pm_ItemIdentifier As IdentifierHdTl, ByVal pm_Mode As String)
        餅("InOutModeM")
        InOutModeHelper(pm_ItemIdentifier.Offset, pm_Mode)
    End Sub

    ''' <summary>
    ''' Applies the mode to one column in every row, stepping by Coefficient from Offset to the end
    ''' of its area. It then writes the new mode into the high byte of the column's rep.朖 and keeps
    ''' the low byte from n3: low byte 5 and new code 6 give 1541.
    ''' </summary>
    Public Sub InOutModeM(ByVal pm_ItemIdentifier As IdentifierBdEd, ByVal pm_Mode As String)
        餅("InOutModeM")
        Dim itemPx As Integer = pm_ItemIdentifier.Offset
        Dim endPx As Integer
        If itemPx < EBodyPx Then
            endPx = EBodyPx
        Else
            endPx = TailPx
        End If
        Do While itemPx < endPx
            InOutModeHelper(itemPx, pm_Mode)
            itemPx += pm_ItemIdentifier.Coefficient
        Loop
        Dim rep As RepItem = 溜(GetQxFromPx(pm_ItemIdentifier.Offset))
        rep.朖 = ItemSuper.歃(pm_Mode) * 256 + (rep.朖 And 255)
    End Sub

    ''' <summary>
    ''' A valid mode has four characters, each '0' to '3', and the third must be '0' or '2'. "1020"
    ''' passes, "1010" fails on its third character, and "102" fails on length.
    ''' </summary>
    Friend Function IsValidInOutMode(ByVal pm_Mode As String) As Boolean
        Dim result As Boolean
        If pm_Mode.Length = 4 Then
            Dim index As Integer = 0
            Do While index < 4
                index += 1
                Dim ch As Char = DOPL.型(pm_Mode, index)
                If ch < "0"c OrElse "3"c < ch Then
                    Return False
                End If
            Loop
            If DOPL.型(pm_Mode, 3) <> "0"c AndAlso DOPL.型(pm_Mode, 3) <> "2"c Then
                result = False
            Else
                result = True
            End If
        Else
            result = False
        End If
        Return result
    End Function

    ''' <summary>
    ''' Sets the mode on the item at pm_Px and on each directly following item of TypeA 114,
    ''' stopping at the first item of another type. Each item is marked Incoherent and reported to
    ''' OnInOutModeChanged.
    ''' </summary>
    Friend Sub InOutModeHelper(ByVal pm_Px As Integer, ByVal pm_Mode As String)
        If Not IsValidInOutMode(pm_Mode) Then
            Throw New WorkFrameException("｢パラメタの入出の値 " & pm_Mode & " が異常 (InOutModeHelper)｣")
        End If
        If pm_Px < 0 OrElse pm_Px >= PrpC Then
            Throw New WorkFrameException("｢パラメタの明細番号が異常 (InOutModeHelper)｣")
        End If
        Dim itemPx As Integer
        Dim item As ItemBase = nb(pm_Px)
        item.畢 = ItemSuper.歃(pm_Mode)
        OnInOutModeChanged(item)
        item.Incoherent = True
        For itemPx = pm_Px + 1 To PrpC - 1
            item = nb(itemPx)
            If item.TypeA <> 114 Then
                Exit For
            End If
            item.畢 = ItemSuper.歃(pm_Mode)
            OnInOutModeChanged(item)
            item.Incoherent = True
        Next
    End Sub

    Public Sub InOutModeN(ByVal pm_ItemIdentifier As IdentifierHdTl, ByVal pm_Mode As String)
        餅("InOutModeN")
        InOutModeHelper(pm_ItemIdentifier.Offset, pm_Mode)
    End Sub

    ''' <summary>
    ''' Targets one row at Offset plus Coefficient times pm_De; the overload without a row uses De2
    ''' instead.
    ''' </summary>
    Public Sub InOutModeN(ByVal pm_ItemIdentifier As IdentifierBdEd, ByVal pm_Mode As String, ByVal pm_De As Integer)
        餅("InOutModeN")
        InOutModeHelper(pm_ItemIdentifier.Offset + pm_ItemIdentifier.Coefficient * pm_De, pm_Mode)
    End Sub

    Public Sub InOutModeN(ByVal pm_ItemIdentifier As IdentifierBdEd, ByVal pm_Mode As String)
        餅("InOutModeN")
        InOutModeHelper(pm_ItemIdentifier.Offset + pm_ItemIdentifier.Coefficient * De2, pm_Mode)
    End Sub

    ''' <summary>
    ''' Takes characters from the left up to pm_LnWid display columns, counting 1 for a character
    ''' DOPL.叛 accepts and 2 for any other. A 2-column character that would overrun the limit by one
    ''' becomes a space, so two wide characters with a limit of 3 give one wide character and a
    ''' space.
    ''' </summary>
    Public Shared Function LeftWid(ByVal pm_Characters As String, ByVal pm_LnWid As Integer) As String
        Dim width, length, index As Integer
        Dim result As String = String.Empty
        width = 0
        length = pm_Characters.Length
        For index = 1 To length
            Dim ch As Char = DOPL.型(pm_Characters, index)
            If DOPL.叛(ch) Then
                width += 1
                If width > pm_LnWid Then
                    Exit For
                End If
                result &= ch
            Else
                width += 2
                If width > pm_LnWid + 1 Then
                    Exit For
                End If
                If width = pm_LnWid + 1 Then
                    result &= " "
                    Exit For
                End If
                result &= ch
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Width is the DOPL.穎.GetByteCount result for the whole string.
    ''' </summary>
    Public Shared Function LenWid(ByVal pm_Characters As String) As Integer
        Dim result As Integer = DOPL.穎.GetByteCount(pm_Characters)
        Return result
    End Function

    ''' <summary>
    ''' Returns the characters whose last column is at or after pm_Wid. A wide character ending
    ''' exactly at pm_Wid becomes a space: a wide then a narrow character with pm_Wid 2 give a space
    ''' followed by the narrow one.
    ''' </summary>
    Public Shared Function MidWid(ByVal pm_Characters As String, ByVal pm_Wid As Integer) As String
        Dim width, length, index As Integer
        Dim result As String = String.Empty
        width = 0
        length = pm_Characters.Length
        For index = 1 To length
            Dim ch As Char = DOPL.型(pm_Characters, index)
            If DOPL.叛(ch) Then
                width += 1
                If width >= pm_Wid Then
                    result &= ch
                End If
            Else
                width += 2
                If width = pm_Wid Then
                    result &= " "
                ElseIf width > pm_Wid Then
                    result &= ch
                End If
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Like MidWid, but stops after pm_LnWid columns; a wide character that would end one column
    ''' past the window becomes a space and ends the scan.
    ''' </summary>
    Public Shared Function MidWid(ByVal pm_Characters As String, ByVal pm_Wid As Integer, ByVal pm_LnWid As Integer) As String
        Dim result As String = String.Empty
        Dim width As Integer = 0
        Dim length As Integer = pm_Characters.Length
        For index As Integer = 1 To length
            Dim ch As Char = DOPL.型(pm_Characters, index)
            If DOPL.叛(ch) Then
                width += 1
                If width > pm_Wid + pm_LnWid - 1 Then
                    Exit For
                End If
                If width >= pm_Wid Then
                    result &= ch
                End If
            Else
                width += 2
                If width > pm_Wid + pm_LnWid Then
                    Exit For
                End If
                If width = pm_Wid + pm_LnWid Then
                    result &= " "
                    Exit For
                End If
                If width = pm_Wid Then
                    result &= " "
                ElseIf width > pm_Wid Then
                    result &= ch
                End If
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Collects characters from the right up to pm_LnWid columns. When a wide character would not
    ''' fit with exactly one column left, a space fills that column: with a limit of 3, two wide
    ''' characters give a space and one wide character.
    ''' </summary>
    Public Shared Function RightWid(ByVal pm_Characters As String, ByVal pm_LnWid As Integer) As String
        Dim width, length, index As Integer
        Dim result As String = String.Empty
        width = 0
        length = pm_Characters.Length
        For index = length To 1 Step -1
            Dim ch As Char = DOPL.型(pm_Characters, index)
            If DOPL.叛(ch) Then
                If width < pm_LnWid Then
                    result = ch & result
                    width += 1
                Else
                    Exit For
                End If
            ElseIf width <= pm_LnWid - 2 Then
                result = ch & result
                width += 2
            Else
                If width = pm_LnWid - 1 Then
                    result = " " & result
                End If
                Exit For
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Accepts only a string that passes DOPL.湮, and keep-check-code mode stops there. Otherwise
    ''' the parsed date is rewritten as yyyy/MM/dd, and DOPL.博 of two characters of it is compared
    ''' with the input. When the input ends in 日, the input's part is taken with DOPL.假 instead.
    ''' </summary>
    Public Function IsDateString(ByVal pm_DateString As String) As Boolean
        Dim result As Boolean
        If DOPL.湮(pm_DateString) Then
            If m_RunOptionKeepCheckCode Then
                result = True
            Else
                Dim normalized As String = DOPL.尚(DateTime.Parse(pm_DateString), "yyyy/MM/dd")
                If pm_DateString.EndsWith("日") Then
                    If DOPL.假(pm_DateString, pm_DateString.Length - 2, 2) = DOPL.博(normalized, 2) Then
                        result = True
                    Else
                        result = False
                    End If
                ElseIf DOPL.博(pm_DateString, 2) = DOPL.博(normalized, 2) Then
                    result = True
                Else
                    result = False
                End If
            End If
        Else
            result = False
        End If
        Return result
    End Function

    Public Shared Function CVDate(ByVal pm_DateString As String) As DateTime
        Dim result As DateTime = DOPL.槲(pm_DateString)
        Return result
    End Function

    Public Shared Function FormatDate(ByVal pm_DateTime As DateTime, ByVal pm_Style As String) As String
        Dim result As String = DOPL.尚(pm_DateTime, pm_Style)
        Return result
    End Function

    ''' <summary>
    ''' Node of the root's sorted child list: Id is the form's FormBaseId and NextItem leads to the
    ''' next larger Id.
    ''' </summary>
    Friend Class descendantList
        Friend NextItem As descendantList = Nothing
        Friend Id As Integer
        Friend Owner As FormBase

        ''' <summary>
        ''' Owner is set only when the form has no myForm, so nodes of forms with a myForm keep
        ''' Owner as Nothing.
        ''' </summary>
        Friend Sub New(ByVal pm_Id As Integer, ByVal pm_Owner As FormBase)
            NextItem = Nothing
            Id = pm_Id
            If pm_Owner.myForm Is Nothing Then
                Owner = pm_Owner
            End If
        End Sub
    End Class

End Class
