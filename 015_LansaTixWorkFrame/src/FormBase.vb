' Gives forms typed access, on top of FormCentral, to a table of ItemBase entries addressed by
' position. Identifier objects carry the position: HdTl identifiers use their Offset directly,
' BdEd identifiers add Coefficient times a row number, and overloads without a row use the current
' De. Readers return the stored cuVal, either unwrapped or turned into fixed-width text. Writers
' and the DD/DP definition routines first turn identifier and row into a position, reject
' positions outside the body, extra-body and tail ranges, and then update the value, status and
' display state of the item found there. Message box overloads route dialogs by whether this
' instance is the central form, and FormatAndRound formats numbers for both the readers and
' callers.
Imports LansaTix.Controls

Public MustInherit Class FormBase
    Inherits FormCentral

    Friend DateFormat As String = "yyyy/MM/dd"
    Protected wkSaved As Integer

#Region "「共通処理メソッド定数」"
    '' Form 共通サブルーチンモジュール (FormBase) の処理の種類を表す定数
    '' Form 内 一問い合わせメソッドの各ステージで行う処理を
    '' 共通化して行う場合に引数として使用する

    Public Const APPEND_Nop As Integer = 0
    ''' <summary>
    ''' The stage groups below reuse the same small numbers: 0 for Nop or Deny, 1 Select, 2 AppType,
    ''' 3 Indicate, 4 Update. The append value is not shared. APPEND_Append is 5, while
    ''' DELETE_Append, INDICATEEXEC_Append, SELECT_Append, SELECTEXEC_Append and UPDATE_Append are
    ''' 15, and in the select groups 5 means AppendForce instead. A stage result can therefore only
    ''' be compared with constants of its own group.
    ''' </summary>
    Public Const APPEND_Select As Integer = 1
    Public Const APPEND_AppType As Integer = 2
    Public Const APPEND_Indicate As Integer = 3
    Public Const APPEND_Update As Integer = 4
    Public Const APPEND_Append As Integer = 5
    Public Const APPEND_AppendInitValX As Integer = 55
    ''' <summary>
    ''' Each Allow/Deny pair (APPENDCHK, GETEVENT, INDICATE, UPDATECHK) is simply True and False, so
    ''' any pair gives the same result as any other when a Boolean is tested against it.
    ''' </summary>
    Public Const APPENDCHK_Allow As Boolean = True
    Public Const APPENDCHK_Deny As Boolean = False
    ''' <summary>
    ''' All the NoData constants (CURRENT, FIRST, LAST, NEXT, PREV) are 0, which is also the value
    ''' of every Nop and Deny constant in this region.
    ''' </summary>
    Public Const CURRENT_NoData As Integer = 0
    Public Const DELETE_Nop As Integer = 0
    Public Const DELETE_Select As Integer = 1
    Public Const DELETE_AppType As Integer = 2
    Public Const DELETE_Indicate As Integer = 3
    Public Const DELETE_Update As Integer = 4
    Public Const DELETE_Append As Integer = 15
    Public Const FIRST_NoData As Integer = 0
    Public Const GETEVENT_Allow As Boolean = True
    Public Const GETEVENT_Deny As Boolean = False
    Public Const INDICATE_Allow As Boolean = True
    Public Const INDICATE_Deny As Boolean = False
    Public Const INDICATEEXEC_Nop As Integer = 0
    Public Const INDICATEEXEC_Select As Integer = 1
    Public Const INDICATEEXEC_AppType As Integer = 2
    Public Const INDICATEEXEC_Indicate As Integer = 3
    Public Const INDICATEEXEC_Update As Integer = 4
    Public Const INDICATEEXEC_Append As Integer = 15
    Public Const LAST_NoData As Integer = 0
    Public Const NEXT_NoData As Integer = 0
    Public Const PREV_NoData As Integer = 0
    Public Const RELCHECK_OK As Integer = 0
    Public Const RELCHECK_NG As Integer = 1

    '■ Select メソッド用定数
    Public Const SELECT_Deny As Integer = 0
    Public Const SELECT_Select As Integer = 1
    Public Const SELECT_AppType As Integer = 2
    Public Const SELECT_Indicate As Integer = 3
    Public Const SELECT_Update As Integer = 4
    Public Const SELECT_AppendForce As Integer = 5 '' SELECTEXEC_AppendForce と同じ値
    Public Const SELECT_Append As Integer = 15
    ''' <summary>
    ''' SELECTEXEC_Deny and SELECTEXEC_Nop are both 0, so a value of 0 cannot tell the two apart;
    ''' code that needs the difference has to carry it some other way.
    ''' </summary>
    Public Const SELECTEXEC_Deny As Integer = 0
    Public Const SELECTEXEC_Nop As Integer = 0
    Public Const SELECTEXEC_SelectCurrent As Integer = 1
    Public Const SELECTEXEC_AppType As Integer = 2
    Public Const SELECTEXEC_Indicate As Integer = 3
    Public Const SELECTEXEC_Update As Integer = 4
    Public Const SELECTEXEC_AppendForce As Integer = 5
    Public Const SELECTEXEC_Append As Integer = 15
    Public Const UPDATE_Nop As Integer = 0
    Public Const UPDATE_Select As Integer = 1
    Public Const UPDATE_AppType As Integer = 2
    Public Const UPDATE_Indicate As Integer = 3
    Public Const UPDATE_Update As Integer = 4
    Public Const UPDATE_Append As Integer = 15
    Public Const UPDATECHK_Allow As Boolean = True
    Public Const UPDATECHK_Deny As Boolean = False

#End Region

    ''' <summary>
    ''' The Select hook's results (SELECT_Select: normal select mode, SELECT_AppType: show the
    ''' chosen record) and the update mode (MODE_Update) as the item classes name them.
    ''' </summary>
    Public Enum PrcMode
        Normal = SELECT_Select
        Select1 = SELECT_AppType
        Modify = MODE_Update
    End Enum

    ''' <summary>
    ''' CursorDirection values as the item classes' Skip hooks name them: Reverse sends the cursor
    ''' back the way data entry runs (forwards).
    ''' </summary>
    Public Enum CsrDirection
        Forwards = DIRECTION_Next
        Backwards = DIRECTION_Prev
        ''' <summary>
        ''' Reverse and Forwards share the value DIRECTION_Next, so a CsrDirection read back as a
        ''' number cannot say which name was used, and ToString may give either name; compare by
        ''' value, not by name.
        ''' </summary>
        Reverse = DIRECTION_Next
    End Enum

    ''' <summary>
    ''' Hands every argument unchanged to FormCentral; this class keeps no copy of the parent, form,
    ''' container, body controls or scroll bars of its own.
    ''' </summary>
    Protected Sub New(ByVal pm_P As FormBase, ByVal pm_Form As Form, ByVal pm_CP As System.ComponentModel.IContainer, _
    ByVal pm_BodyCtl As Control, ByVal pm_EBodyCtl As Control, _
    ByVal pm_BodyVScrBar As VScrollBar, ByVal pm_EBodyVScrBar As VScrollBar)
        MyBase.New(pm_P, pm_Form, pm_CP, pm_BodyCtl, pm_EBodyCtl, pm_BodyVScrBar, pm_EBodyVScrBar)
    End Sub

    ''' <summary>
    ''' Builds an instance with all seven FormCentral arguments set to Nothing, for derived classes
    ''' that have no form or body controls to pass.
    ''' </summary>
    Protected Sub New()
        MyBase.New(Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Looks up the item for a single-position identifier: the position is the identifier's Offset
    ''' alone, with no row arithmetic and no range check.
    ''' </summary>
    Public Function getItemBase(ByVal pm_ItemIdentifier As IdentifierHdTl) As ItemBase ' ItemIdentifier.IdentifierHdTl

        Dim result As ItemBase

        result = nb(pm_ItemIdentifier.Offset)

        Return result

    End Function

    ''' <summary>
    ''' Row items sit at Offset + Coefficient * row. With Offset 20, Coefficient 4 and pm_De 3 this
    ''' reads nb(32). Nothing here checks that the row lies inside the body, so the caller must pass
    ''' a valid row.
    ''' </summary>
    Public Function getItemBase(ByVal pm_ItemIdentifier As IdentifierBdEd, ByVal pm_De As Integer) As ItemBase

        Dim result As ItemBase

        result = nb(pm_ItemIdentifier.Offset + pm_ItemIdentifier.Coefficient * pm_De)

        Return result

    End Function

#Region "「エントリポイント」"

#Region "「プロテクト エントリポイント」"
    ''' <summary>
    ''' Works on raw positions, with no row arithmetic or range check. It reads the destination item
    ''' at p_Px first, then calls MovIB on the item at p_PxFrom with that item and its position, and
    ''' finally sets Incoherent on the destination to False, the opposite of what DD and DP leave
    ''' behind.
    ''' </summary>
    Protected Sub nc(ByVal p_PxFrom As Integer, ByVal p_Px As Integer)
        ''**
        '' システム内部処理用
        ''**

        Dim lp_ItemBase As ItemBase

        lp_ItemBase = nb(p_Px)

        '' 設定
        nb(p_PxFrom).MovIB(lp_ItemBase, p_Px)
        lp_ItemBase.Incoherent = False

    End Sub

    ''' <summary>
    ''' The item is fetched before mz() runs and before Px changes, so the reference does not depend
    ''' on either. Px is then set to p_PxFrom just before Derivative is called with status 3, and
    ''' ExitInitSub is called last.
    ''' </summary>
    Protected Sub setInitValue_protected(ByVal p_PxFrom As Integer, ByVal pm_value As Object)
        ''**
        '' システム内部処理用
        ''**

        Dim lp_ItemBase As ItemBase

        lp_ItemBase = nb(p_PxFrom)

        mz()

        '' 設定
        Px = p_PxFrom
        lp_ItemBase.Derivative(3, pm_value)

        ExitInitSub()

    End Sub

    ''' <summary>
    ''' Writes to the item at Px, so it must come after mr, which saves Px and sets it; Px is then
    ''' restored.
    ''' </summary>
    Protected Sub qd(ByVal pm_Status As Integer, ByVal pm_value As Object)
        ''**
        '' システム内部処理用
        '' プログラムから呼ばれる。直前は 初期値設定処理
        ''**

        '' 設定
        nb(Px).Derivative(pm_Status, pm_value)

        尓()

    End Sub

    ''' <summary>
    ''' Returns the result of RelCheckFunc on the item at p_Px unchanged; the position gets no range
    ''' check and no row arithmetic.
    ''' </summary>
    Protected Function GetCLsGetName_protected(ByVal p_Px As Integer, ByVal p_ItemNo As Integer, ByVal p_Flg As Boolean) As Integer
        ''**
        '' システム内部処理用
        ''**

        Dim lp_Return As Integer
        lp_Return = nb(p_Px).RelCheckFunc(p_ItemNo, p_Flg)

        Return lp_Return

    End Function

    ''' <summary>
    ''' Stores a value coming from program code and keeps one step of history. The order matters:
    ''' cuVal is copied to exVal before it is overwritten, and ExStatus is copied to 喙 before
    ''' ExStatus takes StatusC, so each pair ends up holding the previous and the current value
    ''' instead of two copies of the new one.
    ''' </summary>
    Protected Sub SetValue_protected(ByVal p_Px As Integer, ByVal pm_value As Object)
        ''**
        '' システム内部処理用
        ''**

        Dim lp_ItemBase As ItemBase
        lp_ItemBase = nb(p_Px)

        '' Undo,Redo Save処理
        lp_ItemBase.exVal = lp_ItemBase.cuVal
        Dim tmpval As Object = pm_value
        ' cuVal receives what 娉 returns for pm_value, not pm_value itself.
        tmpval = 娉(pm_value)
        lp_ItemBase.cuVal = tmpval

        ' TpStr is rebuilt from the value just stored using the three-argument form of 蹂; DD and
        ' DP rebuild it with the one-argument form. The editor is refreshed and 貮 called only
        ' after all fields are updated.
        lp_ItemBase.TpStr = lp_ItemBase.蹂(lp_ItemBase.cuVal, 0, True)
        lp_ItemBase.喙 = lp_ItemBase.ExStatus
        lp_ItemBase.ExStatus = lp_ItemBase.StatusC
        lp_ItemBase.RefreshEditor()
        貮(lp_ItemBase)

    End Sub

    ''' <summary>
    ''' Normalizes a value by a round trip through the item's text form. WrpDecimal, WrpInteger,
    ''' WrpBoolean and String values are turned into text with 蹂 and back into a value with 踵, so
    ''' the result is what the item's format can express. Any other type, and Nothing (TypeOf is
    ''' False for Nothing), is returned exactly as it came.
    ''' </summary>
    Protected Friend Function RoundValueByFormat(ByVal pm_ItemBase As ItemBase, ByVal pm_value As Object) As Object
        ''**
        '' システム内部処理用
        ''**

        疚("RoundValueByFormat")

        Dim result As Object

        If TypeOf pm_value Is WrpDecimal OrElse TypeOf pm_value Is WrpInteger OrElse _
            TypeOf pm_value Is WrpBoolean OrElse TypeOf pm_value Is String Then
            Dim lp_Str As String = pm_ItemBase.蹂(pm_value)
            result = pm_ItemBase.踵(lp_Str)
        Else
            result = pm_value
        End If

        Return result

    End Function

    ''' <summary>
    ''' Builds a value for pm_ItemBase from text: na is applied to the string and 踵 turns it into
    ''' the item's value. Only when 嬲 is True does the result also pass through RoundValueByFormat,
    ''' which sends it through the text form once more.
    ''' </summary>
    Protected Function MakeValue(ByVal pm_ItemBase As ItemBase, ByVal ps_Value As String) As Object

        Dim result As Object

        If 嬲 Then
            result = RoundValueByFormat(pm_ItemBase, pm_ItemBase.踵(na(ps_Value)))
        Else
            result = pm_ItemBase.踵(na(ps_Value))
        End If

        Return result

    End Function

    ''' <summary>
    ''' Integer overload: wraps the number with WrpInteger.valueOf instead of parsing; with 嬲 True
    ''' the wrapper then goes through the text round trip, so the item's format can change it.
    ''' </summary>
    Protected Function MakeValue(ByVal pm_ItemBase As ItemBase, ByVal pm_Value As Integer) As Object

        Dim result As Object

        If 嬲 Then
            result = RoundValueByFormat(pm_ItemBase, WrpInteger.valueOf(pm_Value))
        Else
            result = WrpInteger.valueOf(pm_Value)
        End If

        Return result

    End Function

    ''' <summary>
    ''' Boolean overload: wraps the flag in a new WrpBoolean, with the same optional round trip when
    ''' 嬲 is True.
    ''' </summary>
    Protected Function MakeValue(ByVal pm_ItemBase As ItemBase, ByVal pm_Value As Boolean) As Object

        Dim result As Object

        If 嬲 Then
            result = RoundValueByFormat(pm_ItemBase, New WrpBoolean(pm_Value))
        Else
            result = New WrpBoolean(pm_Value)
        End If

        Return result

    End Function

    ''' <summary>
    ''' Decimal overload: wraps with WrpDecimal.valueOf, then rounds through the item's format when
    ''' 嬲 is True.
    ''' </summary>
    Protected Function MakeValue(ByVal pm_ItemBase As ItemBase, ByVal pm_Value As Decimal) As Object

        Dim result As Object

        If 嬲 Then
            result = RoundValueByFormat(pm_ItemBase, WrpDecimal.valueOf(pm_Value))
        Else
            result = WrpDecimal.valueOf(pm_Value)
        End If

        Return result

    End Function
#End Region

#Region "「パブリック エントリポイント」"

#Region "「プロパティ操作」"

#Region "「値取得」"
    ''' <summary>
    ''' Readers return the item's cuVal as stored. DirectCast requires the item to hold exactly the
    ''' requested wrapper type; Nothing passes through as Nothing, and an item holding another type
    ''' raises InvalidCastException.
    ''' </summary>
    Public Function getValue(ByVal pm_ItemIdentifier As DecimalHdTl) As WrpDecimal
        Dim result As WrpDecimal

        result = DirectCast(nb(pm_ItemIdentifier.Offset).cuVal, WrpDecimal)

        Return result
    End Function

    Public Function getValue(ByVal pm_ItemIdentifier As DecimalBdEd) As WrpDecimal

        Dim result As WrpDecimal

        ' Row overloads without a row number read the row given by the current De.
        result = getValue(pm_ItemIdentifier, De)

        Return result

    End Function

    Public Function getValue(ByVal pm_ItemIdentifier As DecimalBdEd, ByVal pm_De As Integer) As WrpDecimal

        Dim result As WrpDecimal

        result = DirectCast(nb(pm_ItemIdentifier.Offset + pm_ItemIdentifier.Coefficient * pm_De).cuVal, WrpDecimal)

        Return result

    End Function

    Public Function getValue(ByVal pm_ItemIdentifier As IntegerHdTl) As WrpInteger

        Dim result As WrpInteger

        result = DirectCast(nb(pm_ItemIdentifier.Offset).cuVal, WrpInteger)

        Return result

    End Function

    Public Function getValue(ByVal pm_ItemIdentifier As IntegerBdEd) As WrpInteger

        Dim result As WrpInteger

        result = getValue(pm_ItemIdentifier, De)

        Return result

    End Function

    Public Function getValue(ByVal pm_ItemIdentifier As IntegerBdEd, ByVal pm_De As Integer) As WrpInteger

        Dim result As WrpInteger

        result = DirectCast(nb(pm_ItemIdentifier.Offset + pm_ItemIdentifier.Coefficient * pm_De).cuVal, WrpInteger)

        Return result

    End Function

    ''' <summary>
    ''' Unlike vL, this never returns Nothing: an empty item yields String.Empty. Non-empty text
    ''' goes to DOPL.Decimal_Spacing when 嫺 is True and the item's 嚀 is 1, to DOPL.齋 when 嫣 is True
    ''' and 嚀 is 0, and is returned unchanged in every other case, including 嚀 values other than 0
    ''' and 1.
    ''' </summary>
    Public Function getValue(ByVal pm_ItemIdentifier As StringHdTl) As String

        Dim result As String

        Dim WorkItemBase As ItemBase
        Dim WorkWrpString As String
        WorkItemBase = nb(pm_ItemIdentifier.Offset)

        WorkWrpString = CStr(WorkItemBase.cuVal)

        If WorkWrpString Is Nothing Then

            result = String.Empty
        ElseIf 嫺 = True AndAlso WorkItemBase.嚀 = 1 Then
            result = DOPL.Decimal_Spacing(WorkWrpString)

        ElseIf 嫣 = True AndAlso WorkItemBase.嚀 = 0 Then
            result = DOPL.齋(WorkWrpString)
        Else
            result = WorkWrpString

        End If

        Return result

    End Function

    Public Function getValue(ByVal pm_ItemIdentifier As StringBdEd) As String

        Dim result As String

        result = getValue(pm_ItemIdentifier, De)

        Return result

    End Function

    ''' <summary>
    ''' Same rules as the single-position string reader, with the position taken as Offset +
    ''' Coefficient * pm_De.
    ''' </summary>
    Public Function getValue(ByVal pm_ItemIdentifier As StringBdEd, ByVal pm_De As Integer) As String

        Dim result As String

        Dim WorkItemBase As ItemBase
        Dim WorkWrpString As String
        WorkItemBase = nb(pm_ItemIdentifier.Offset + pm_ItemIdentifier.Coefficient * pm_De)
        WorkWrpString = CStr(WorkItemBase.cuVal)

        If WorkWrpString Is Nothing Then
            result = String.Empty
        ElseIf 嫺 = True AndAlso WorkItemBase.嚀 = 1 Then
            result = DOPL.Decimal_Spacing(WorkWrpString)

        ElseIf 嫣 = True AndAlso WorkItemBase.嚀 = 0 Then
            result = DOPL.齋(WorkWrpString)
        Else
            result = WorkWrpString

        End If

        Return result

    End Function

    Public Function getValue(ByVal pm_ItemIdentifier As BooleanHdTl) As WrpBoolean

        Dim result As WrpBoolean

        result = DirectCast(nb(pm_ItemIdentifier.Offset).cuVal, WrpBoolean)

        Return result

    End Function

    Public Function getValue(ByVal pm_ItemIdentifier As BooleanBdEd) As WrpBoolean

        Dim result As WrpBoolean

        result = getValue(pm_ItemIdentifier, De)

        Return result

    End Function

    Public Function getValue(ByVal pm_ItemIdentifier As BooleanBdEd, ByVal pm_De As Integer) As WrpBoolean

        Dim result As WrpBoolean

        result = DirectCast(nb(pm_ItemIdentifier.Offset + pm_ItemIdentifier.Coefficient * pm_De).cuVal, WrpBoolean)

        Return result

    End Function

    Public Function getValue(ByVal pm_ItemIdentifier As ObjectHdTl) As Object

        Dim result As Object

        result = nb(pm_ItemIdentifier.Offset).cuVal

        Return result

    End Function

    Public Function getValue(ByVal pm_ItemIdentifier As ObjectBdEd) As Object

        Dim result As Object

        result = getValue(pm_ItemIdentifier, De)

        Return result

    End Function

    Public Function getValue(ByVal pm_ItemIdentifier As ObjectBdEd, ByVal pm_De As Integer) As Object

        Dim result As Object

        result = nb(pm_ItemIdentifier.Offset + pm_ItemIdentifier.Coefficient * pm_De).cuVal

        Return result

    End Function
#End Region

#Region "「Nullable値取得」"

    ''' <summary>
    ''' Unwraps the WrpDecimal into a Nullable(Of Decimal): an empty item (cuVal Nothing) gives a
    ''' Nullable without a value, otherwise DecimalV. The Integer and Boolean versions below follow
    ''' the same pattern with IntegerV and BooleanV.
    ''' </summary>
    Public Function getValueNullable(ByVal pm_ItemIdentifier As DecimalHdTl) As Nullable(Of Decimal)
        Dim result As Nullable(Of Decimal)

        Dim wValue As WrpDecimal = DirectCast(nb(pm_ItemIdentifier.Offset).cuVal, WrpDecimal)

        If wValue Is Nothing Then
            result = Nothing
        Else
            result = wValue.DecimalV
        End If

        Return result
    End Function

    Public Function getValueNullable(ByVal pm_ItemIdentifier As DecimalBdEd) As Nullable(Of Decimal)

        Dim result As Nullable(Of Decimal)

        result = getValueNullable(pm_ItemIdentifier, De)

        Return result

    End Function

    Public Function getValueNullable(ByVal pm_ItemIdentifier As DecimalBdEd, ByVal pm_De As Integer) As Nullable(Of Decimal)

        Dim result As Nullable(Of Decimal)

        Dim wValue As WrpDecimal = DirectCast(nb(pm_ItemIdentifier.Offset + pm_ItemIdentifier.Coefficient * pm_De).cuVal, WrpDecimal)

        If wValue Is Nothing Then
            result = Nothing
        Else
            result = wValue.DecimalV
        End If

        Return result

    End Function

    Public Function getValueNullable(ByVal pm_ItemIdentifier As IntegerHdTl) As Nullable(Of Integer)

        Dim result As Nullable(Of Integer)

        Dim wValue As WrpInteger = DirectCast(nb(pm_ItemIdentifier.Offset).cuVal, WrpInteger)

        If wValue Is Nothing Then
            result = Nothing
        Else
            result = wValue.IntegerV
        End If

        Return result

    End Function

    Public Function getValueNullable(ByVal pm_ItemIdentifier As IntegerBdEd) As Nullable(Of Integer)

        Dim result As Nullable(Of Integer)

        result = getValueNullable(pm_ItemIdentifier, De)

        Return result

    End Function

    Public Function getValueNullable(ByVal pm_ItemIdentifier As IntegerBdEd, ByVal pm_De As Integer) As Nullable(Of Integer)

        Dim result As Nullable(Of Integer)

        Dim wValue As WrpInteger = DirectCast(nb(pm_ItemIdentifier.Offset + pm_ItemIdentifier.Coefficient * pm_De).cuVal, WrpInteger)

        If wValue Is Nothing Then
            result = Nothing
        Else
            result = wValue.IntegerV
        End If

        Return result

    End Function

    ''' <summary>
    ''' String has no separate nullable form; this calls getValue, so an empty item still comes back
    ''' as String.Empty, not Nothing.
    ''' </summary>
    Public Function getValueNullable(ByVal pm_ItemIdentifier As StringHdTl) As String

        Dim result As String

        result = getValue(pm_ItemIdentifier)

        Return result

    End Function

    Public Function getValueNullable(ByVal pm_ItemIdentifier As StringBdEd) As String

        Dim result As String

        result = getValue(pm_ItemIdentifier, De)

        Return result

    End Function

    Public Function getValueNullable(ByVal pm_ItemIdentifier As StringBdEd, ByVal pm_De As Integer) As String

        Dim result As String

        result = getValue(pm_ItemIdentifier, pm_De)

        Return result

    End Function

    Public Function getValueNullable(ByVal pm_ItemIdentifier As BooleanHdTl) As Nullable(Of Boolean)

        Dim result As Nullable(Of Boolean)

        Dim wValue As WrpBoolean = DirectCast(nb(pm_ItemIdentifier.Offset).cuVal, WrpBoolean)

        If wValue Is Nothing Then
            result = Nothing
        Else
            result = wValue.BooleanV
        End If

        Return result

    End Function

    Public Function getValueNullable(ByVal pm_ItemIdentifier As BooleanBdEd) As Nullable(Of Boolean)

        Dim result As Nullable(Of Boolean)

        result = getValueNullable(pm_ItemIdentifier, De)

        Return result

    End Function

    Public Function getValueNullable(ByVal pm_ItemIdentifier As BooleanBdEd, ByVal pm_De As Integer) As Nullable(Of Boolean)

        Dim result As Nullable(Of Boolean)

        Dim wValue As WrpBoolean = DirectCast(nb(pm_ItemIdentifier.Offset + pm_ItemIdentifier.Coefficient * pm_De).cuVal, WrpBoolean)

        If wValue Is Nothing Then
            result = Nothing
        Else
            result = wValue.BooleanV
        End If

        Return result

    End Function

    ''' <summary>
    ''' Object items are returned as stored, exactly as getValue does for them.
    ''' </summary>
    Public Function getValueNullable(ByVal pm_ItemIdentifier As ObjectHdTl) As Object

        Dim result As Object

        result = nb(pm_ItemIdentifier.Offset).cuVal

        Return result

    End Function

    Public Function getValueNullable(ByVal pm_ItemIdentifier As ObjectBdEd) As Object

        '<----暫定対応
        Dim result As Object

        result = getValueNullable(pm_ItemIdentifier, De)

        Return result

    End Function

    Public Function getValueNullable(ByVal pm_ItemIdentifier As ObjectBdEd, ByVal pm_De As Integer) As Object

        Dim result As Object

        result = nb(pm_ItemIdentifier.Offset + pm_ItemIdentifier.Coefficient * pm_De).cuVal

        Return result

    End Function
#End Region

#Region "「値設定」"

    ''' <summary>
    ''' Public setters only translate the identifier: single-position identifiers pass their Offset
    ''' with -1 as the row, and row identifiers pass Offset and the row. The private setValue then
    ''' checks the range and applies the row step, using BodyV or EBodyV rather than the
    ''' identifier's Coefficient. The -1 is only read when the Offset lies in a body range.
    ''' </summary>
    Public Sub setValue(ByVal pm_ItemIdentifier As DecimalHdTl, ByVal pm_value As WrpDecimal)

        疚("setValue")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        setValue(pm_ItemIdentifier.Offset, -1, pm_value)

    End Sub

    ''' <summary>
    ''' Without an explicit row, the current De is used.
    ''' </summary>
    Public Sub setValue(ByVal pm_ItemIdentifier As DecimalBdEd, ByVal pm_value As WrpDecimal)

        疚("setValue")

        ''<----暫定対応
        setValue(pm_ItemIdentifier, De, pm_value)

    End Sub

    Public Sub setValue(ByVal pm_ItemIdentifier As DecimalBdEd, ByVal pm_De As Integer, ByVal pm_value As WrpDecimal)

        疚("setValue")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        setValue(pm_ItemIdentifier.Offset, pm_De, pm_value)

    End Sub

    Public Sub setValue(ByVal pm_ItemIdentifier As IntegerHdTl, ByVal pm_value As WrpInteger)

        疚("setValue")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        setValue(pm_ItemIdentifier.Offset, -1, pm_value)

    End Sub

    Public Sub setValue(ByVal pm_ItemIdentifier As IntegerBdEd, ByVal pm_value As WrpInteger)

        疚("setValue")

        ''<----暫定対応
        setValue(pm_ItemIdentifier, De, pm_value)

    End Sub

    Public Sub setValue(ByVal pm_ItemIdentifier As IntegerBdEd, ByVal pm_De As Integer, ByVal pm_value As WrpInteger)

        疚("setValue")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        setValue(pm_ItemIdentifier.Offset, pm_De, pm_value)

    End Sub

    ''' <summary>
    ''' Text is converted before it is stored: na is applied to ps_Value and the target item's 踵
    ''' turns it into the value that setValue then stores, so the string passes through the item's
    ''' own conversion.
    ''' </summary>
    Public Sub setValue(ByVal pm_ItemIdentifier As StringHdTl, ByVal ps_Value As String)

        疚("setValue")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        setValue(pm_ItemIdentifier.Offset, -1, getItemBase(pm_ItemIdentifier).踵(na(ps_Value)))

    End Sub

    Public Sub setValue(ByVal pm_ItemIdentifier As StringBdEd, ByVal ps_Value As String)

        疚("setValue")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        setValue(pm_ItemIdentifier, De, ps_Value)

    End Sub

    Public Sub setValue(ByVal pm_ItemIdentifier As StringBdEd, ByVal pm_De As Integer, ByVal ps_Value As String)

        疚("setValue")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        setValue(pm_ItemIdentifier.Offset, pm_De, getItemBase(pm_ItemIdentifier, pm_De).踵(na(ps_Value)))

    End Sub

    Public Sub setValue(ByVal pm_ItemIdentifier As BooleanHdTl, ByVal pm_value As WrpBoolean)

        疚("setValue")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        setValue(pm_ItemIdentifier.Offset, -1, pm_value)

    End Sub

    Public Sub setValue(ByVal pm_ItemIdentifier As BooleanBdEd, ByVal pm_value As WrpBoolean)

        疚("setValue")

        ''<----暫定対応
        setValue(pm_ItemIdentifier, De, pm_value)

    End Sub

    Public Sub setValue(ByVal pm_ItemIdentifier As BooleanBdEd, ByVal pm_De As Integer, ByVal pm_value As WrpBoolean)

        疚("setValue")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        setValue(pm_ItemIdentifier.Offset, pm_De, pm_value)

    End Sub

    Public Sub setValue(ByVal pm_ItemIdentifier As ObjectHdTl, ByVal pm_value As Object)

        疚("setValue")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        setValue(pm_ItemIdentifier.Offset, -1, pm_value)

    End Sub

    Public Sub setValue(ByVal pm_ItemIdentifier As ObjectBdEd, ByVal pm_value As Object)

        疚("setValue")

        ''<----暫定対応
        setValue(pm_ItemIdentifier, De, pm_value)

    End Sub

    Public Sub setValue(ByVal pm_ItemIdentifier As ObjectBdEd, ByVal pm_De As Integer, ByVal pm_value As Object)

        疚("setValue")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        setValue(pm_ItemIdentifier.Offset, pm_De, pm_value)

    End Sub
#End Region

#Region "「Nullable値設定」"

    ''' <summary>
    ''' Nullable overloads pass the Nullable through rh (ri for Integer, rj for Boolean) before
    ''' storing; the string and object versions store exactly as their setValue counterparts do.
    ''' </summary>
    Public Sub setValueNullable(ByVal pm_ItemIdentifier As DecimalHdTl, ByVal pm_value As Nullable(Of Decimal))

        疚("setValueNullable")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        setValue(pm_ItemIdentifier.Offset, -1, rh(pm_value))

    End Sub

    Public Sub setValueNullable(ByVal pm_ItemIdentifier As DecimalBdEd, ByVal pm_value As Nullable(Of Decimal))

        疚("setValueNullable")

        ''<----暫定対応
        setValueNullable(pm_ItemIdentifier, De, pm_value)

    End Sub

    Public Sub setValueNullable(ByVal pm_ItemIdentifier As DecimalBdEd, ByVal pm_De As Integer, ByVal pm_value As Nullable(Of Decimal))

        疚("setValueNullable")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        setValue(pm_ItemIdentifier.Offset, pm_De, rh(pm_value))

    End Sub

    Public Sub setValueNullable(ByVal pm_ItemIdentifier As IntegerHdTl, ByVal pm_value As Nullable(Of Integer))

        疚("setValueNullable")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        setValue(pm_ItemIdentifier.Offset, -1, ri(pm_value))

    End Sub

    Public Sub setValueNullable(ByVal pm_ItemIdentifier As IntegerBdEd, ByVal pm_value As Nullable(Of Integer))

        疚("setValueNullable")

        ''<----暫定対応
        setValueNullable(pm_ItemIdentifier, De, pm_value)

    End Sub

    Public Sub setValueNullable(ByVal pm_ItemIdentifier As IntegerBdEd, ByVal pm_De As Integer, ByVal pm_value As Nullable(Of Integer))

        疚("setValueNullable")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        setValue(pm_ItemIdentifier.Offset, pm_De, ri(pm_value))

    End Sub

    Public Sub setValueNullable(ByVal pm_ItemIdentifier As StringHdTl, ByVal ps_Value As String)

        疚("setValueNullable")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        setValue(pm_ItemIdentifier.Offset, -1, getItemBase(pm_ItemIdentifier).踵(na(ps_Value)))

    End Sub

    Public Sub setValueNullable(ByVal pm_ItemIdentifier As StringBdEd, ByVal ps_Value As String)

        疚("setValueNullable")

        ''<----暫定対応
        setValueNullable(pm_ItemIdentifier, De, ps_Value)

    End Sub

    Public Sub setValueNullable(ByVal pm_ItemIdentifier As StringBdEd, ByVal pm_De As Integer, ByVal ps_Value As String)

        疚("setValueNullable")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        setValue(pm_ItemIdentifier.Offset, pm_De, getItemBase(pm_ItemIdentifier, pm_De).踵(na(ps_Value)))

    End Sub

    Public Sub setValueNullable(ByVal pm_ItemIdentifier As BooleanHdTl, ByVal pm_value As Nullable(Of Boolean))

        疚("setValueNullable")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        setValue(pm_ItemIdentifier.Offset, -1, rj(pm_value))

    End Sub

    Public Sub setValueNullable(ByVal pm_ItemIdentifier As BooleanBdEd, ByVal pm_value As Nullable(Of Boolean))

        疚("setValueNullable")

        ''<----暫定対応
        setValueNullable(pm_ItemIdentifier, De, pm_value)

    End Sub

    Public Sub setValueNullable(ByVal pm_ItemIdentifier As BooleanBdEd, ByVal pm_De As Integer, ByVal pm_value As Nullable(Of Boolean))

        疚("setValueNullable")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        setValue(pm_ItemIdentifier.Offset, pm_De, rj(pm_value))

    End Sub

    Public Sub setValueNullable(ByVal pm_ItemIdentifier As ObjectHdTl, ByVal pm_value As Object)

        疚("setValueNullable")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        setValue(pm_ItemIdentifier.Offset, -1, pm_value)

    End Sub

    Public Sub setValueNullable(ByVal pm_ItemIdentifier As ObjectBdEd, ByVal pm_value As Object)

        疚("setValueNullable")

        ''<----暫定対応
        setValueNullable(pm_ItemIdentifier, De, pm_value)

    End Sub

    Public Sub setValueNullable(ByVal pm_ItemIdentifier As ObjectBdEd, ByVal pm_De As Integer, ByVal pm_value As Object)

        疚("setValueNullable")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        setValue(pm_ItemIdentifier.Offset, pm_De, pm_value)

    End Sub
#End Region

#Region "「Item単独値設定」"

    ''' <summary>
    ''' Same routing as setValue, but ends in the private setItemValue, which stores the value and
    ''' then sets Modified to 0.
    ''' </summary>
    Public Sub setItemValue(ByVal pm_ItemIdentifier As DecimalHdTl, ByVal pm_value As WrpDecimal)
        疚("setItemValue")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        setItemValue(pm_ItemIdentifier.Offset, -1, pm_value)

    End Sub

    Public Sub setItemValue(ByVal pm_ItemIdentifier As DecimalBdEd, ByVal pm_value As WrpDecimal)

        疚("setItemValue")

        ''<----暫定対応
        setItemValue(pm_ItemIdentifier, De, pm_value)

    End Sub

    Public Sub setItemValue(ByVal pm_ItemIdentifier As DecimalBdEd, ByVal pm_De As Integer, _
                        ByVal pm_value As WrpDecimal)
        疚("setItemValue")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        setItemValue(pm_ItemIdentifier.Offset, pm_De, pm_value)

    End Sub

    Public Sub setItemValue(ByVal pm_ItemIdentifier As IntegerHdTl, ByVal pm_value As WrpInteger)

        疚("setItemValue")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        setItemValue(pm_ItemIdentifier.Offset, -1, pm_value)

    End Sub

    Public Sub setItemValue(ByVal pm_ItemIdentifier As IntegerBdEd, ByVal pm_value As WrpInteger)

        疚("setItemValue")

        ''<----暫定対応
        setItemValue(pm_ItemIdentifier, De, pm_value)

    End Sub

    Public Sub setItemValue(ByVal pm_ItemIdentifier As IntegerBdEd, ByVal pm_De As Integer, _
                        ByVal pm_value As WrpInteger)

        疚("setItemValue")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        setItemValue(pm_ItemIdentifier.Offset, pm_De, pm_value)

    End Sub

    Public Sub setItemValue(ByVal pm_ItemIdentifier As StringHdTl, ByVal ps_Value As String)

        疚("setItemValue")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        setItemValue(pm_ItemIdentifier.Offset, -1, getItemBase(pm_ItemIdentifier).踵(na(ps_Value)))

    End Sub

    Public Sub setItemValue(ByVal pm_ItemIdentifier As StringBdEd, ByVal ps_Value As String)

        疚("setItemValue")

        ''<----暫定対応
        setItemValue(pm_ItemIdentifier, De, ps_Value)

    End Sub

    Public Sub setItemValue(ByVal pm_ItemIdentifier As StringBdEd, ByVal pm_De As Integer, _
                        ByVal ps_Value As String)

        疚("setItemValue")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        setItemValue(pm_ItemIdentifier.Offset, pm_De, getItemBase(pm_ItemIdentifier, pm_De).踵(na(ps_Value)))

    End Sub

    Public Sub setItemValue(ByVal pm_ItemIdentifier As BooleanHdTl, ByVal pm_value As WrpBoolean)

        疚("setItemValue")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        setItemValue(pm_ItemIdentifier.Offset, -1, pm_value)

    End Sub

    Public Sub setItemValue(ByVal pm_ItemIdentifier As BooleanBdEd, ByVal pm_value As WrpBoolean)

        疚("setItemValue")

        ''<----暫定対応
        setItemValue(pm_ItemIdentifier, De, pm_value)

    End Sub

    Public Sub setItemValue(ByVal pm_ItemIdentifier As BooleanBdEd, ByVal pm_De As Integer, _
                        ByVal pm_value As WrpBoolean)

        疚("setItemValue")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        setItemValue(pm_ItemIdentifier.Offset, pm_De, pm_value)

    End Sub

    Public Sub setItemValue(ByVal pm_ItemIdentifier As ObjectHdTl, ByVal pm_value As Object)

        疚("setItemValue")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        setItemValue(pm_ItemIdentifier.Offset, -1, pm_value)

    End Sub

    Public Sub setItemValue(ByVal pm_ItemIdentifier As ObjectBdEd, ByVal pm_value As Object)

        疚("setItemValue")

        ''<----暫定対応
        setItemValue(pm_ItemIdentifier, De, pm_value)

    End Sub

    Public Sub setItemValue(ByVal pm_ItemIdentifier As ObjectBdEd, ByVal pm_De As Integer, _
                        ByVal pm_value As Object)

        疚("setItemValue")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        setItemValue(pm_ItemIdentifier.Offset, pm_De, pm_value)

    End Sub

    '' Item 単品 設定処理メソッド
    Private Sub setItemValue(ByVal p_Px As Integer, ByVal p_De As Integer, _
                    ByVal pm_value As Object)

        ' Turns Offset and row into the final position. Below BodyPx the position is used as is
        ' and the row ignored. In the body range [BodyPx, EBodyPx) the row moves it by BodyV per
        ' row, and the result must stay in that range: with BodyPx 10, EBodyPx 40, BodyV 3, offset
        ' 12 and row 5 the position is 27, while row 10 gives 42 and throws. [EBodyPx, TailPx)
        ' works the same with EBodyV; TailPx up to PrpC is accepted unchanged; PrpC or above
        ' throws.
        If p_Px < BodyPx Then
        ElseIf p_Px < EBodyPx Then
            ''始点ポジションの計算
            p_Px += BodyV * p_De
            '
            If p_Px < BodyPx OrElse p_Px >= EBodyPx Then
                ' 添字iはBody域内
                Throw New WorkFrameException("｢パラメタの誤り (setItemValue)｣")
            End If
            '
        ElseIf p_Px < TailPx Then
            '
            '始点ポジションの計算
            p_Px += EBodyV * p_De
            '
            If p_Px < EBodyPx OrElse p_Px >= TailPx Then
                ' 添字iはEBody域内
                Throw New WorkFrameException("｢パラメタの誤り (setItemValue)｣")
            End If
        ElseIf p_Px >= PrpC Then
            Throw New WorkFrameException("｢パラメタの誤り (setItemValue)｣")
        End If

        Dim lp_ItemBase As ItemBase

        '' 次に該当処理を実行
        '' 設定
        lp_ItemBase = nb(p_Px)

        ' The item's own setValue stores the value and Modified is then forced to 0; that last
        ' step is the only difference from the private setValue below.
        lp_ItemBase.setValue(pm_value)
        lp_ItemBase.Modified = 0

    End Sub

    ''' <summary>
    ''' Same position rules as setItemValue above, but Modified is left as the item's setValue sets
    ''' it.
    ''' </summary>
    Private Sub setValue(ByVal p_Px As Integer, ByVal p_De As Integer, _
                    ByVal pm_value As Object)

        If p_Px < BodyPx Then
        ElseIf p_Px < EBodyPx Then
            ''始点ポジションの計算
            p_Px += BodyV * p_De
            '
            If p_Px < BodyPx OrElse p_Px >= EBodyPx Then
                ' 添字iはBody域内
                Throw New WorkFrameException("｢パラメタの誤り (setValue)｣")
            End If
            '
        ElseIf p_Px < TailPx Then
            '
            '始点ポジションの計算
            p_Px += EBodyV * p_De
            '
            If p_Px < EBodyPx OrElse p_Px >= TailPx Then
                ' 添字iはEBody域内
                Throw New WorkFrameException("｢パラメタの誤り (setValue)｣")
            End If
        ElseIf p_Px >= PrpC Then
            Throw New WorkFrameException("｢パラメタの誤り (setValue)｣")
        End If

        Dim lp_ItemBase As ItemBase

        '' 次に該当処理を実行
        '' 設定
        lp_ItemBase = nb(p_Px)

        lp_ItemBase.setValue(pm_value)

    End Sub
#End Region

#Region "「項目定義」"

    ''' <summary>
    ''' The DD overloads without pm_ErrID pass 6 as the error status. All of them pass String.Empty
    ''' as the format character, and single-position identifiers pass -1 as the row.
    ''' </summary>
    Public Sub DD(ByVal pm_ItemIdentifier As DecimalHdTl, ByVal ps_DBItem As String)

        疚("DD")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        DD(pm_ItemIdentifier.Offset, -1, ps_DBItem, 6, String.Empty)

    End Sub

    Public Sub DD(ByVal pm_ItemIdentifier As DecimalBdEd, ByVal pm_De As Integer, ByVal ps_DBItem As String)

        疚("DD")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        DD(pm_ItemIdentifier.Offset, pm_De, ps_DBItem, 6, String.Empty)

    End Sub

    Public Sub DD(ByVal pm_ItemIdentifier As IntegerHdTl, ByVal ps_DBItem As String)

        疚("DD")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        DD(pm_ItemIdentifier.Offset, -1, ps_DBItem, 6, String.Empty)

    End Sub

    Public Sub DD(ByVal pm_ItemIdentifier As IntegerBdEd, ByVal pm_De As Integer, _
                    ByVal ps_DBItem As String)

        疚("DD")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        DD(pm_ItemIdentifier.Offset, pm_De, ps_DBItem, 6, String.Empty)

    End Sub

    Public Sub DD(ByVal pm_ItemIdentifier As StringHdTl, ByVal ps_DBItem As String)

        疚("DD")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        DD(pm_ItemIdentifier.Offset, -1, ps_DBItem, 6, String.Empty)

    End Sub

    Public Sub DD(ByVal pm_ItemIdentifier As StringBdEd, ByVal pm_De As Integer, _
                    ByVal ps_DBItem As String)

        疚("DD")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        DD(pm_ItemIdentifier.Offset, pm_De, ps_DBItem, 6, String.Empty)

    End Sub

    ''' <summary>
    ''' These overloads pass pm_ErrID through as the status DD gives the item outside the 嫐 branch.
    ''' </summary>
    Public Sub DD(ByVal pm_ItemIdentifier As DecimalHdTl, ByVal ps_DBItem As String, ByVal pm_ErrID As Short)

        疚("DD")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        DD(pm_ItemIdentifier.Offset, -1, ps_DBItem, pm_ErrID, String.Empty)

    End Sub

    Public Sub DD(ByVal pm_ItemIdentifier As DecimalBdEd, ByVal pm_De As Integer, ByVal ps_DBItem As String _
        , ByVal pm_ErrID As Short)

        疚("DD")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        DD(pm_ItemIdentifier.Offset, pm_De, ps_DBItem, pm_ErrID, String.Empty)

    End Sub

    Public Sub DD(ByVal pm_ItemIdentifier As IntegerHdTl, ByVal ps_DBItem As String, ByVal pm_ErrID As Short)

        疚("DD")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        DD(pm_ItemIdentifier.Offset, -1, ps_DBItem, pm_ErrID, String.Empty)

    End Sub

    Public Sub DD(ByVal pm_ItemIdentifier As IntegerBdEd, ByVal pm_De As Integer, ByVal ps_DBItem As String _
        , ByVal pm_ErrID As Short)

        疚("DD")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        DD(pm_ItemIdentifier.Offset, pm_De, ps_DBItem, pm_ErrID, String.Empty)

    End Sub

    Public Sub DD(ByVal pm_ItemIdentifier As StringHdTl, ByVal ps_DBItem As String, ByVal pm_ErrID As Short)

        疚("DD")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        DD(pm_ItemIdentifier.Offset, -1, ps_DBItem, pm_ErrID, String.Empty)

    End Sub

    Public Sub DD(ByVal pm_ItemIdentifier As StringBdEd, ByVal pm_De As Integer, ByVal ps_DBItem As String _
        , ByVal pm_ErrID As Short)

        疚("DD")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        DD(pm_ItemIdentifier.Offset, pm_De, ps_DBItem, pm_ErrID, String.Empty)

    End Sub

    '' Item 定義メソッド (ここで CLs を定義する)
    Private Sub DD(ByVal p_Px As Integer, ByVal p_De As Integer, _
        ByVal ps_DBItem As String, ByVal p_ErrID As Short, ByVal ps_FormatChr As String)

        '' Init フックメソッドの中の場合は、処理中止
        If Me.ZeroFlag Then
            ' The ZeroFlag check comes before anything else, so a refused call changes neither the
            ' item nor 疇.
            Throw New WorkFrameException("｢Init フックメソッドの中なので使用できません (DD)｣")
        End If

        '' ps_DBItem のチェック
        If ps_DBItem Is Nothing Then
            ''パラメタ'設定文字列'の誤り
            Throw New WorkFrameException("｢パラメタ '設定文字列' の誤り (DD)｣")
        End If

        '' 初期化
        Dim lp_ItemBase As ItemBase
        Dim lp_DBStr As String
        Dim lp_vDate As Object
        Dim lp_Flg As Boolean = False

        ' The range check runs before 疇 is set, so a bad position throws with 疇 unchanged. lp_Flg
        ' marks positions outside the repeated ranges, that is below BodyPx or from TailPx up to
        ' PrpC, and later selects the single-item branch of the pattern handling. Positions at
        ' PrpC or above are rejected by the final Else.
        If p_Px < BodyPx Then
            lp_Flg = True
        ElseIf p_Px < EBodyPx Then
            ''始点ポジションの計算
            p_Px += BodyV * p_De
            '
            If p_Px < BodyPx OrElse p_Px >= EBodyPx Then
                ''添え字ｉはBody域内
                Throw New WorkFrameException("｢パラメタの誤り (DD)｣")
            End If
            '
        ElseIf p_Px < TailPx Then
            '
            ''始点ポジションの計算
            p_Px += EBodyV * p_De
            '
            If p_Px < EBodyPx OrElse p_Px >= TailPx Then
                ''添え字ｉはEBody域内
                Throw New WorkFrameException("｢パラメタの誤り (DD)｣")
            End If
        ElseIf p_Px < PrpC Then
            lp_Flg = True
        Else
            Throw New WorkFrameException("｢パラメタの誤り (DD)｣")
        End If

        '' 宣言メソッドの中に入ったことを宣言する
        Me.疇 = True

        '' 次に該当処理を実行
        '' 設定（各々）

        lp_ItemBase = nb(p_Px)

        '' データクラスからデータへ
        lp_DBStr = lp_ItemBase.CalculateCharacterCasing(ps_DBItem)
        '
        If lp_ItemBase.咬() AndAlso _
            嫐 AndAlso _
            DOPL.祟(婬) = "1"c Then
            Dim tempint As Integer
            ' Inserts a decimal point into the incoming text when the item passes 咬 and 嫐 mode is
            ' on. The index 秕 gives for "." in FormatChr is shifted by MaxLength −
            ' FormatChr.Length: with MaxLength 8, a six-character FormatChr and an index of 4, the
            ' split index is 6, and the text is rebuilt as 秬(lp_DBStr, 6), then ".", then
            ' 諠(lp_DBStr, 7). An index of 0 or less, a Nothing text, or text that 禹 reduces to
            ' empty is left alone.
            tempint = DOPL.秕(lp_ItemBase.FormatChr, ".")
            If tempint > 0 Then
                tempint = lp_ItemBase.MaxLength - lp_ItemBase.FormatChr.Length + tempint
                If lp_DBStr IsNot Nothing AndAlso DOPL.禹(lp_DBStr).Length > 0 Then
                    lp_DBStr = DOPL.秬(lp_DBStr, tempint) & "." & DOPL.諠(lp_DBStr, tempint + 1)
                End If
            End If

        End If

        ' Chooses how the text becomes a value. In 嫐 mode with a non-empty FormatChr and 嚊 set, 咄
        ' builds it and no rounding is applied. Otherwise 踵 builds it, 咆 takes 咐's value, and with
        ' 嬲 True the value also goes through RoundValueByFormat.
        If 嫐 AndAlso _
            DOPL.祟(婬) = "1"c AndAlso lp_ItemBase.FormatChr IsNot Nothing AndAlso lp_ItemBase.FormatChr.Length <> 0 AndAlso lp_ItemBase.嚊 Then
            lp_vDate = lp_ItemBase.咄(lp_DBStr)
        Else
            lp_vDate = lp_ItemBase.踵(lp_DBStr)
            lp_ItemBase.咆 = lp_ItemBase.咐
            If 嬲 Then
                lp_vDate = RoundValueByFormat(lp_ItemBase, lp_vDate)
            End If
        End If
        ' In 嫐 mode the status handed to 嚠 comes from ps_FormatChr, and p_ErrID is not used. "1"
        ' gives 2; otherwise 6 is set when 唹 is False for the old cuVal and the new value, or when
        ' StatusC is not already 6.
        If 嫐 AndAlso DOPL.祟(婬) = "1"c Then
            If ps_FormatChr.Equals("1") Then
                lp_ItemBase.嚠(2)
            ElseIf Not lp_ItemBase.唹(lp_ItemBase.cuVal, lp_vDate) OrElse _
                        lp_ItemBase.StatusC <> 6 Then
                lp_ItemBase.嚠(6)
            End If

            ' A format character "2" sets CLs to 9; any other clears a CLs ending in 9. For
            ' example GetCLs 19 gives 19 Mod 10 = 9, so SetCLs(0) is called, while 17 is left
            ' alone.
            If ps_FormatChr.Equals("2") Then
                lp_ItemBase.SetCLs(9)
            ElseIf lp_ItemBase.GetCLs() Mod 10 = 9 Then
                lp_ItemBase.SetCLs(0)
            End If
            ' 噫 is shifted by 500 in a direction that depends on its sign. With "3" a value of 120
            ' becomes −380, and a later call without "3" adds 500 to bring it back to 120; the
            ' sign tests stop repeated calls from shifting it twice.
            If ps_FormatChr.Equals("3") Then
                If lp_ItemBase.噫 >= 0 Then
                    lp_ItemBase.噫 -= 500S
                End If
            ElseIf lp_ItemBase.噫 < 0 Then
                lp_ItemBase.噫 += 500S
            End If

            ' A format character "4" records this position in 對.
            If ps_FormatChr.Equals("4") Then
                對 = p_Px
            End If

            ' Items whose TypeA is 86 skip all of the pattern handling below, and 貮 is not called
            ' for them after the value is stored either.
            If lp_ItemBase.TypeA <> 86 Then
                If lp_Flg Then
                    If Not ps_FormatChr.Equals("5") Then
                        ' For header and tail positions only this one item is changed, and kl(4)
                        ' follows once.
                        lp_ItemBase.SetIFc(512)           ''反転
                    Else
                        ' 65023 is 65535 − 512, the 16-bit complement of the 512 passed to SetIFc
                        ' in the other branch; this path is taken for format character "5".
                        lp_ItemBase.AndIFc(65023)         ''パターンを設定しない場合
                    End If
                    賁(p_Px, Not ps_FormatChr.Equals("5"))
                    Call kl(4)
                ElseIf DOPL.祓(婬, 8) = "1"c Then
                    If Not ps_FormatChr.Equals("5") Then
                        lp_ItemBase.SetIFc(512)           ''反転
                    Else
                        lp_ItemBase.AndIFc(65023)         ''パターンを設定しない場合
                    End If
                    賁(p_Px, Not ps_FormatChr.Equals("5"))
                ElseIf p_De = 0 Then
                    ' With row 0 the setting is applied to every row of the item's column: the
                    ' loop runs tmp_i from 0 to MaxDe inclusive at p_Px + tmp_i * BodyV. With p_Px
                    ' 12, BodyV 3 and MaxDe 2 the positions are 12, 15 and 18. A non-zero row in
                    ' this mode leaves the pattern alone and skips kl(4).
                    Dim tmp_i As Integer
                    Dim w_Qx As Integer
                    tmp_i = 0
                    ' Because lp_Flg is False here, a position below EBodyPx is in the body range
                    ' and any other is in the extra-body range; the second loop uses MaxEDe and
                    ' EBodyV in the same way.
                    If p_Px < EBodyPx Then
                        w_Qx = p_Px
                        While tmp_i <= MaxDe

                            Dim lp_ItemBaseX As ItemBase = nb(w_Qx + tmp_i * BodyV)

                            If Not ps_FormatChr.Equals("5") Then
                                lp_ItemBaseX.SetIFc(512)           ''反転
                            Else
                                lp_ItemBaseX.AndIFc(65023)         ''パターンを設定しない場合
                            End If
                            賁(w_Qx + tmp_i * BodyV, Not ps_FormatChr.Equals("5"))
                            tmp_i += 1

                        End While
                    ElseIf p_Px >= EBodyPx Then
                        w_Qx = p_Px
                        While tmp_i <= MaxEDe

                            Dim lp_ItemBaseX As ItemBase = nb(w_Qx + tmp_i * EBodyV)

                            If Not ps_FormatChr.Equals("5") Then
                                lp_ItemBaseX.SetIFc(512)           ''反転
                            Else
                                lp_ItemBaseX.AndIFc(65023)         ''パターンを設定しない場合
                            End If
                            賁(w_Qx + tmp_i * EBodyV, Not ps_FormatChr.Equals("5"))
                            tmp_i += 1

                        End While
                        '
                    End If
                    ' kl(4) runs once after all rows have been set, not once per row.
                    Call kl(4)
                End If

            End If

        Else
            ' Outside 嫐 mode the status comes from p_ErrID (6 unless the caller gave one). It is
            ' set unless 唹 is True for the old and new values and StatusC already equals p_ErrID.
            If Not lp_ItemBase.唹(lp_ItemBase.cuVal, lp_vDate) OrElse _
                lp_ItemBase.StatusC <> p_ErrID Then
                lp_ItemBase.嚠(p_ErrID)
            End If
        End If
        ' The value is stored only after the status step, because the tests above compare against
        ' the previous cuVal. Incoherent is then set to True and TpStr rebuilt. Afterwards 疇 is
        ' forced to False and InitValStatus to 0, whatever they held before the call.
        lp_ItemBase.cuVal = lp_vDate
        lp_ItemBase.Incoherent = True
        lp_ItemBase.TpStr = lp_ItemBase.蹂(lp_ItemBase.cuVal)
        If lp_ItemBase.TypeA <> 86 Then
            貮(lp_ItemBase)
        End If

        '' 宣言メソッドの中を抜けることを宣言する
        Me.疇 = False

        '' initSub内で上書きした初期値ステータスをクリアする
        InitValStatus = 0

    End Sub

    ''' <summary>
    ''' DP overloads only translate the identifier for the private DP; single-position identifiers
    ''' pass -1 as the row, and none of them takes an error status.
    ''' </summary>
    Public Sub DP(ByVal pm_ItemIdentifier As DecimalHdTl, ByVal pm_De As Integer, ByVal ps_DBItem As String)

        疚("DP")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        DP(pm_ItemIdentifier.Offset, -1, ps_DBItem)

    End Sub

    Public Sub DP(ByVal pm_ItemIdentifier As DecimalBdEd, ByVal pm_De As Integer, ByVal ps_DBItem As String)

        疚("DP")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        DP(pm_ItemIdentifier.Offset, pm_De, ps_DBItem)

    End Sub

    Public Sub DP(ByVal pm_ItemIdentifier As IntegerHdTl, ByVal pm_De As Integer, ByVal ps_DBItem As String)

        疚("DP")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        DP(pm_ItemIdentifier.Offset, -1, ps_DBItem)

    End Sub

    Public Sub DP(ByVal pm_ItemIdentifier As IntegerBdEd, ByVal pm_De As Integer, ByVal ps_DBItem As String)

        疚("DP")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        DP(pm_ItemIdentifier.Offset, pm_De, ps_DBItem)

    End Sub

    Public Sub DP(ByVal pm_ItemIdentifier As StringHdTl, ByVal pm_De As Integer, ByVal ps_DBItem As String)
        疚("DP")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        DP(pm_ItemIdentifier.Offset, -1, ps_DBItem)

    End Sub

    Public Sub DP(ByVal pm_ItemIdentifier As StringBdEd, ByVal pm_De As Integer, ByVal ps_DBItem As String)

        疚("DP")

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        DP(pm_ItemIdentifier.Offset, pm_De, ps_DBItem)

    End Sub

    ''' <summary>
    ''' Sets a value like DD, but with fixed status handling and no 嫐 branch. A Nothing ps_DBItem is
    ''' treated as an empty string here, where DD throws for it.
    ''' </summary>
    Private Sub DP(ByVal p_Px As Integer, ByVal p_De As Integer, ByVal ps_DBItem As String)

        ''
        '' プロテクト処理に入ります

        '' Init フックメソッドの中の場合は、処理中止
        If Me.ZeroFlag Then
            Throw New WorkFrameException("｢Init フックメソッドの中なので使用できません (DP)｣")
        End If

        '' ps_DBItem のチェック
        If ps_DBItem Is Nothing Then ps_DBItem = String.Empty

        ' The previous 疇 is saved so DP can run inside another declaration call: on return it
        ' restores the saved value instead of forcing False as DD does.
        Dim lp_DeclareSubFlg As Boolean
        lp_DeclareSubFlg = Me.疇

        '' 宣言メソッドの中に入ったことを宣言する
        Me.疇 = True

        '' 初期化
        Dim lp_ItemBase As ItemBase

        Dim lp_vDate As Object
        '
        If p_Px < BodyPx Then
        ElseIf p_Px < EBodyPx Then
            ''始点ポジションの計算
            p_Px += BodyV * p_De
            '
            If p_Px < BodyPx OrElse p_Px >= EBodyPx Then
                ''添え字ｉはBody域内
                Throw New WorkFrameException("｢パラメタの誤り (DP)｣")
            End If
            '
        ElseIf p_Px < TailPx Then
            '
            ''始点ポジションの計算
            p_Px += EBodyV * p_De
            '
            If p_Px < EBodyPx OrElse p_Px >= TailPx Then
                ''添え字ｉはEBody域内
                Throw New WorkFrameException("｢パラメタの誤り (DP)｣")
            End If
        ElseIf p_Px >= PrpC Then
            Throw New WorkFrameException("｢パラメタの誤り (DP)｣")
        End If

        ''次に該当処理を実行
        ''設定（各々）

        lp_ItemBase = nb(p_Px)

        ' The value always comes from 踵, 咐 is copied into 咆, and with 嬲 True the value is rounded
        ' through RoundValueByFormat.
        lp_vDate = lp_ItemBase.踵(ps_DBItem)
        lp_ItemBase.咆 = lp_ItemBase.咐
        If 嬲 Then
            lp_vDate = RoundValueByFormat(lp_ItemBase, lp_vDate)
        End If
        ' 嚠(6) runs unless 唹 is True for the old and new values and StatusC is 8. After that 噬 is
        ' cleared and the value is stored, Incoherent is set and TpStr rebuilt, and 貮 is called
        ' for items whose TypeA is not 86.
        If Not lp_ItemBase.唹(lp_ItemBase.cuVal, lp_vDate) OrElse lp_ItemBase.StatusC <> 8 Then
            lp_ItemBase.嚠(6)
        End If
        lp_ItemBase.噬 = 0
        lp_ItemBase.cuVal = lp_vDate
        lp_ItemBase.Incoherent = True
        lp_ItemBase.TpStr = lp_ItemBase.蹂(lp_ItemBase.cuVal)
        If lp_ItemBase.TypeA <> 86 Then 貮(lp_ItemBase)

        ''宣言メソッドの中を抜けることを宣言する (呼出し前の DeclareSubFlg に戻す)
        Me.疇 = lp_DeclareSubFlg

    End Sub

    ''' <summary>
    ''' RD returns plain values instead of wrappers. An item for which 哢 is True reads as 0 or
    ''' False, and string items come back as fixed-width text built by RDString.
    ''' </summary>
    Public Function RD(ByVal pm_ItemIdentifier As IntegerHdTl) As Integer

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        Dim result As Integer = RDInteger(pm_ItemIdentifier.Offset, -1)

        Return result

    End Function

    Public Function RD(ByVal pm_ItemIdentifier As IntegerHdTl, ByVal pm_De As Integer) As Integer

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        Dim result As Integer = RDInteger(pm_ItemIdentifier.Offset, pm_De)

        Return result

    End Function

    Public Function RD(ByVal pm_ItemIdentifier As IntegerBdEd, ByVal pm_De As Integer) As Integer

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        Dim result As Integer = RDInteger(pm_ItemIdentifier.Offset, pm_De)

        Return result

    End Function

    Public Function RD(ByVal pm_ItemIdentifier As StringHdTl) As String

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        Dim result As String = RDString(pm_ItemIdentifier.Offset, -1)

        Return result

    End Function

    Public Function RD(ByVal pm_ItemIdentifier As StringHdTl, ByVal pm_De As Integer) As String

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        Dim result As String = RDString(pm_ItemIdentifier.Offset, pm_De)

        Return result

    End Function

    Public Function RD(ByVal pm_ItemIdentifier As StringBdEd, ByVal pm_De As Integer) As String

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        Dim result As String = RDString(pm_ItemIdentifier.Offset, pm_De)

        Return result

    End Function

    Public Function RD(ByVal pm_ItemIdentifier As BooleanHdTl) As Boolean

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        Dim result As Boolean = RDBoolean(pm_ItemIdentifier.Offset, -1)

        Return result

    End Function

    Public Function RD(ByVal pm_ItemIdentifier As BooleanHdTl, ByVal pm_De As Integer) As Boolean

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        Dim result As Boolean = RDBoolean(pm_ItemIdentifier.Offset, pm_De)

        Return result

    End Function

    Public Function RD(ByVal pm_ItemIdentifier As BooleanBdEd, ByVal pm_De As Integer) As Boolean

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        Dim result As Boolean = RDBoolean(pm_ItemIdentifier.Offset, pm_De)

        Return result

    End Function

    Public Function RD(ByVal pm_ItemIdentifier As DecimalHdTl) As Decimal

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        Dim result As Decimal = RDDecimal(pm_ItemIdentifier.Offset, -1)

        Return result

    End Function

    Public Function RD(ByVal pm_ItemIdentifier As DecimalHdTl, ByVal pm_De As Integer) As Decimal

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        Dim result As Decimal = RDDecimal(pm_ItemIdentifier.Offset, pm_De)

        Return result

    End Function

    Public Function RD(ByVal pm_ItemIdentifier As DecimalBdEd, ByVal pm_De As Integer) As Decimal

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        Dim result As Decimal = RDDecimal(pm_ItemIdentifier.Offset, pm_De)

        Return result

    End Function

    ''' <summary>
    ''' Applies the same position rules as setValue, then returns 0D when 哢 is True for cuVal and
    ''' DecimalV otherwise; in the second case cuVal must hold a WrpDecimal.
    ''' </summary>
    Private Function RDDecimal(ByVal p_Px As Integer, ByVal p_De As Integer) As Decimal

        ''**
        '' システム内部処理用
        '' プログラムから一存してはいけません
        ''**

        If p_Px < BodyPx Then
        ElseIf p_Px < EBodyPx Then
            ''始点ポジションの計算
            p_Px += BodyV * p_De
            '
            If p_Px < BodyPx OrElse p_Px >= EBodyPx Then
                ''添え字ｉはBody域内
                Throw New WorkFrameException("｢パラメタの誤り (RD)｣")
            End If
            '
        ElseIf p_Px < TailPx Then
            '
            ''始点ポジションの計算
            p_Px += EBodyV * p_De
            '
            If p_Px < EBodyPx OrElse p_Px >= TailPx Then
                ''添え字ｉはEBody域内
                Throw New WorkFrameException("｢パラメタの誤り (RD)｣")
            End If
        ElseIf p_Px >= PrpC Then
            Throw New WorkFrameException("｢パラメタの誤り (RD)｣")
        End If

        Dim result As Decimal

        '' 初期化
        Dim lp_ItemBase As ItemBase

        ''次に該当処理を実行
        ''設定（各々）

        lp_ItemBase = nb(p_Px)

        If lp_ItemBase.哢(lp_ItemBase.cuVal) Then
            result = 0D
        Else
            result = DirectCast(lp_ItemBase.cuVal, WrpDecimal).DecimalV
        End If

        Return result

    End Function

    ''' <summary>
    ''' Same shape as RDDecimal: 0 for an empty item, otherwise intValue of the WrpInteger.
    ''' </summary>
    Private Function RDInteger(ByVal p_Px As Integer, ByVal p_De As Integer) As Integer

        ''**
        '' システム内部処理用
        '' プログラムから一存してはいけません
        ''**

        If p_Px < BodyPx Then
        ElseIf p_Px < EBodyPx Then
            ''始点ポジションの計算
            p_Px += BodyV * p_De
            '
            If p_Px < BodyPx OrElse p_Px >= EBodyPx Then
                ''添え字ｉはBody域内
                Throw New WorkFrameException("｢パラメタの誤り (RD)｣")
            End If
            '
        ElseIf p_Px < TailPx Then
            '
            ''始点ポジションの計算
            p_Px += EBodyV * p_De
            '
            If p_Px < EBodyPx OrElse p_Px >= TailPx Then
                ''添え字ｉはEBody域内
                Throw New WorkFrameException("｢パラメタの誤り (RD)｣")
            End If
        ElseIf p_Px >= PrpC Then
            Throw New WorkFrameException("｢パラメタの誤り (RD)｣")
        End If

        Dim result As Integer

        '' 初期化
        Dim lp_ItemBase As ItemBase

        ''次に該当処理を実行
        ''設定（各々）

        lp_ItemBase = nb(p_Px)

        If lp_ItemBase.哢(lp_ItemBase.cuVal) Then
            result = 0
        Else
            result = DirectCast(lp_ItemBase.cuVal, WrpInteger).intValue()
        End If

        Return result

    End Function

    Private Function RDString(ByVal p_Px As Integer, ByVal p_De As Integer) As String

        ''**
        '' システム内部処理用
        '' プログラムから一存してはいけません
        ''**

        Dim result As String

        If p_Px < BodyPx Then
        ElseIf p_Px < EBodyPx Then
            ''始点ポジションの計算
            p_Px += BodyV * p_De
            '
            If p_Px < BodyPx OrElse p_Px >= EBodyPx Then
                ''添え字ｉはBody域内
                Throw New WorkFrameException("｢パラメタの誤り (RD)｣")
            End If
            '
        ElseIf p_Px < TailPx Then
            '
            ''始点ポジションの計算
            p_Px += EBodyV * p_De
            '
            If p_Px < EBodyPx OrElse p_Px >= TailPx Then
                ''添え字ｉはEBody域内
                Throw New WorkFrameException("｢パラメタの誤り (RD)｣")
            End If
        ElseIf p_Px >= PrpC Then
            Throw New WorkFrameException("｢パラメタの誤り (RD)｣")
        End If

        '' 初期化
        Dim lp_ItemBase As ItemBase

        ''次に該当処理を実行
        ''設定（各々）

        lp_ItemBase = nb(p_Px)
        ''
        '' データクラスからデータへ
        Dim Max As Integer
        ' The width comes from 呷 of the entry getRI returns for this position's GetQxFromPx value;
        ' a 0 there means MaxLength is used instead, so 呷 0 with MaxLength 10 gives width 10.
        If getRI(GetQxFromPx(p_Px)).呷 = 0 Then
            Max = lp_ItemBase.MaxLength
        Else
            Max = getRI(GetQxFromPx(p_Px)).呷
        End If

        ' Date items (嚆 = 3) ignore the width and give eight characters: the eight-space literal
        ' when the item is empty or not a date string, otherwise the date in yyyyMMdd.
        If lp_ItemBase.嚆 = 3 Then
            If lp_ItemBase.哢(lp_ItemBase.cuVal) Then
                result = "        "
            ElseIf Not IsDateString(CStr(lp_ItemBase.cuVal)) Then
                result = "        "
            Else
                result = DOPL.FormatDate(FormSuper.CVDate(CStr(lp_ItemBase.cuVal)), "yyyyMMdd")
            End If
        ElseIf lp_ItemBase.哢(lp_ItemBase.cuVal) Then
            result = 堡(Max)
        Else
            Dim strval As String
            strval = CStr(lp_ItemBase.cuVal)
            ' Text is padded up to the width, measured with FormSuper.LenWid. With 嚀 = 1 the 堡
            ' padding goes in front, otherwise behind: width 10 and LenWid 3 add 堡(7). Text
            ' already at or beyond the width is returned unchanged, not cut.
            If lp_ItemBase.嚀 = 1 Then 'Align
                If FormSuper.LenWid(strval) < Max Then
                    result = 堡(Max - FormSuper.LenWid(strval)) & CStr(lp_ItemBase.cuVal)
                Else
                    result = CStr(lp_ItemBase.cuVal)
                End If
            ElseIf FormSuper.LenWid(strval) < Max Then
                result = CStr(lp_ItemBase.cuVal) & 堡(Max - FormSuper.LenWid(strval))
            Else
                result = CStr(lp_ItemBase.cuVal)
            End If
        End If

        Return result

    End Function

    ''' <summary>
    ''' Same shape again: False for an empty item, otherwise booleanValue of the WrpBoolean.
    ''' </summary>
    Private Function RDBoolean(ByVal p_Px As Integer, ByVal p_De As Integer) As Boolean

        ''**
        '' システム内部処理用
        '' プログラムから一存してはいけません
        ''**

        If p_Px < BodyPx Then
        ElseIf p_Px < EBodyPx Then
            ''始点ポジションの計算
            p_Px += BodyV * p_De
            '
            If p_Px < BodyPx OrElse p_Px >= EBodyPx Then
                ''添え字ｉはBody域内
                Throw New WorkFrameException("｢パラメタの誤り (RD)｣")
            End If
            '
        ElseIf p_Px < TailPx Then
            '
            ''始点ポジションの計算
            p_Px += EBodyV * p_De
            '
            If p_Px < EBodyPx OrElse p_Px >= TailPx Then
                ''添え字ｉはEBody域内
                Throw New WorkFrameException("｢パラメタの誤り (RD)｣")
            End If
        ElseIf p_Px >= PrpC Then
            Throw New WorkFrameException("｢パラメタの誤り (RD)｣")
        End If

        Dim result As Boolean

        '' 初期化
        Dim lp_ItemBase As ItemBase

        ''次に該当処理を実行
        ''設定（各々）

        lp_ItemBase = nb(p_Px)

        If lp_ItemBase.哢(lp_ItemBase.cuVal) Then
            result = False
        Else
            result = DirectCast(lp_ItemBase.cuVal, WrpBoolean).booleanValue()
        End If

        Return result

    End Function

    ''' <summary>
    ''' SD returns its text through the ByRef argument; the text is whatever the private SD builds
    ''' for the position.
    ''' </summary>
    Public Sub SD(ByVal pm_ItemIdentifier As DecimalHdTl, ByRef ps_DBItem As String)

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        ps_DBItem = SD(pm_ItemIdentifier.Offset, -1)

    End Sub

    Public Sub SD(ByVal pm_ItemIdentifier As DecimalBdEd, ByVal pm_De As Integer, ByRef ps_DBItem As String)

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        ps_DBItem = SD(pm_ItemIdentifier.Offset, pm_De)

    End Sub

    Public Sub SD(ByVal pm_ItemIdentifier As IntegerHdTl, ByRef ps_DBItem As String)

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        ps_DBItem = SD(pm_ItemIdentifier.Offset, -1)

    End Sub

    Public Sub SD(ByVal pm_ItemIdentifier As IntegerBdEd, ByVal pm_De As Integer, ByRef ps_DBItem As String)

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        ps_DBItem = SD(pm_ItemIdentifier.Offset, pm_De)

    End Sub

    Public Sub SD(ByVal pm_ItemIdentifier As StringHdTl, ByRef ps_DBItem As String)

        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        ps_DBItem = SD(pm_ItemIdentifier.Offset, -1)

    End Sub

    Public Sub SD(ByVal pm_ItemIdentifier As StringBdEd, ByVal pm_De As Integer, ByRef ps_DBItem As String)
        ''<----暫定対応
        ''↓↓修正要 (wrapper経由で行うべきでない)
        ps_DBItem = SD(pm_ItemIdentifier.Offset, pm_De)

    End Sub

    ''' <summary>
    ''' Builds the text form of an item for output. The width p_WorkLen comes from 呱 of the getRI
    ''' entry, where RDString uses 呷. Where a branch tests KeyInOkClass, class 77 pads to half the
    ''' width with Ra_Do (width 10 gives 5), classes 78 and 86 measure text with FormSuper.LenWid,
    ''' and others use String.Length. Text longer than the width is never cut.
    ''' </summary>
    Private Function SD(ByVal p_Px As Integer, ByVal p_De As Integer) As String

        ''**
        '' システム内部処理用
        '' プログラムから一存してはいけない
        ''**

        If p_Px < BodyPx Then
        ElseIf p_Px < EBodyPx Then
            ''始点ポジションの計算
            p_Px += BodyV * p_De
            '
            If p_Px < BodyPx OrElse p_Px >= EBodyPx Then
                ''添え字ｉはBody域内
                Throw New WorkFrameException("｢パラメタの誤り (SD)｣")
            End If
            '
        ElseIf p_Px < TailPx Then
            '
            ''始点ポジションの計算
            p_Px += EBodyV * p_De
            '
            If p_Px < EBodyPx OrElse p_Px >= TailPx Then
                ''添え字ｉはEBody域内
                Throw New WorkFrameException("｢パラメタの誤り (SD)｣")
            End If
        ElseIf p_Px >= PrpC Then
            Throw New WorkFrameException("｢パラメタの誤り (SD)｣")
        End If

        '' 初期化
        Dim result As String
        Dim p_ItemBase As ItemBase
        Dim p_WorkLen As Integer

        ''次に該当処理を実行
        ''設定（各々）

        p_ItemBase = nb(p_Px)

        ''データクラスからデータへ
        p_WorkLen = getRI(GetQxFromPx(p_Px)).呱

        ' Date items (嚆 = 3). In 嫐 mode separators are removed with RemoveDateSeparators and
        ' padding goes behind. Otherwise an empty item gives padding, text for which 祟 yields a
        ' space or that is not a date string is returned as stored, and a date is formatted with
        ' DateFormat.
        If p_ItemBase.嚆 = 3 Then
            If 嫐 AndAlso DOPL.祟(婬) = "1"c Then

                If p_ItemBase.哢(p_ItemBase.cuVal) Then
                    If p_ItemBase.KeyInOkClass = 77 Then
                        ' An empty date in 嫐 mode gives Ra_Do at half width for class 77 and 堡 at
                        ' full width for every other class.
                        result = Ra_Do(p_WorkLen \ 2)
                    Else
                        result = 堡(p_WorkLen)
                    End If
                Else
                    Dim tmp As String
                    tmp = RemoveDateSeparators(CStr(p_ItemBase.cuVal))
                    If tmp.Length < p_WorkLen Then
                        result = tmp & 堡(p_WorkLen - tmp.Length)
                    Else
                        result = tmp
                    End If
                End If

            ElseIf p_ItemBase.哢(p_ItemBase.cuVal) Then
                If p_ItemBase.KeyInOkClass = 77 Then
                    result = Ra_Do(p_WorkLen \ 2)
                Else
                    result = 堡(p_WorkLen)
                End If
            ElseIf DOPL.祟(CStr(p_ItemBase.cuVal)) = " "c OrElse Not IsDateString(CStr(p_ItemBase.cuVal)) Then
                result = CStr(p_ItemBase.cuVal)
            ElseIf p_ItemBase.嚀 = 1 AndAlso p_WorkLen > 10 Then
                ' A right-aligned item wider than 10 gets p_WorkLen − 10 padding in front of the
                ' date: width 12 gives 堡(2) before the ten-character text that the default
                ' yyyy/MM/dd format produces.
                result = 堡(p_WorkLen - 10) & DOPL.FormatDate(FormSuper.CVDate(CStr(p_ItemBase.cuVal)), DateFormat)
            Else
                result = DOPL.FormatDate(FormSuper.CVDate(CStr(p_ItemBase.cuVal)), DateFormat)
            End If

        ElseIf p_ItemBase.嚆 = 7 Then
            ' Items with 嚆 = 7 are handled only in 嫐 mode, exactly like dates in that mode;
            ' outside it SD throws "82940,SdString".
            If 嫐 AndAlso DOPL.祟(婬) = "1"c Then

                If p_ItemBase.哢(p_ItemBase.cuVal) Then
                    If p_ItemBase.KeyInOkClass = 77 Then
                        result = Ra_Do(p_WorkLen \ 2)
                    Else
                        result = 堡(p_WorkLen)
                    End If
                Else
                    Dim tmp As String
                    tmp = RemoveDateSeparators(CStr(p_ItemBase.cuVal))
                    If tmp.Length < p_WorkLen Then
                        result = tmp & 堡(p_WorkLen - tmp.Length)
                    Else
                        result = tmp
                    End If
                End If
            Else
                Throw New WorkFrameException("82940,SdString")
            End If

        ElseIf p_ItemBase.咢() Then

            ' No empty check comes before this cast, so the item must hold a WrpBoolean here; True
            ' gives "1" and False gives "0".
            If DirectCast(p_ItemBase.cuVal, WrpBoolean).booleanValue() Then
                result = "1"
            Else
                result = "0"
            End If

        ElseIf p_ItemBase.咬() Then

            ' Items for which 啀 is True are refused in 嫐 mode with "82950,SdString"; the branch
            ' that follows handles them outside that mode.
            If p_ItemBase.啀() AndAlso 嫐 Then
                Throw New WorkFrameException("82950,SdString")
            End If

            If p_ItemBase.啀() Then
                ''ｉ域のフォーマットで中の値を求める
                If p_ItemBase.哢(p_ItemBase.cuVal) Then
                    ' An empty 啀 item becomes padding plus "0" only when it is right-aligned and
                    ' MaxLength > 1: width 6 gives 堡(5) & "0". Any other empty case throws
                    ' "82960,SdString".
                    If p_ItemBase.嚀 = 1 AndAlso p_ItemBase.MaxLength > 1 Then
                        result = 堡(p_WorkLen - 1) & "0"
                    Else
                        Throw New WorkFrameException("82960,SdString")
                    End If
                ElseIf p_ItemBase.嚀 = 1 Then
                    ' Right-aligned numbers: integers are turned into text through DOPL.誥,
                    ' decimals through WrpDecimal.toString, and the padding goes in front. A
                    ' right-aligned value that is neither 咥 nor 咸 throws "82970,SdString".
                    If p_ItemBase.咥() Then
                        Dim tmp As String
                        tmp = DOPL.誥(DirectCast(p_ItemBase.cuVal, WrpInteger).intValue())
                        If p_ItemBase.KeyInOkClass = 77 Then
                            If DOPL.誥(DirectCast(p_ItemBase.cuVal, WrpInteger).intValue()).Length < p_WorkLen \ 2 Then
                                result = Ra_Do(p_WorkLen \ 2 - DOPL.誥(DirectCast(p_ItemBase.cuVal, WrpInteger).intValue()).Length) & tmp
                            Else
                                result = tmp
                            End If
                        ElseIf p_ItemBase.KeyInOkClass = 78 OrElse p_ItemBase.KeyInOkClass = 86 Then
                            If FormSuper.LenWid(DOPL.誥(DirectCast(p_ItemBase.cuVal, WrpInteger).intValue())) < p_WorkLen Then
                                result = 堡(p_WorkLen - FormSuper.LenWid(DOPL.誥(DirectCast(p_ItemBase.cuVal, WrpInteger).intValue()))) & tmp
                            Else
                                result = tmp
                            End If
                        ElseIf DOPL.誥(DirectCast(p_ItemBase.cuVal, WrpInteger).intValue()).Length < p_WorkLen Then
                            result = 堡(p_WorkLen - DOPL.誥(DirectCast(p_ItemBase.cuVal, WrpInteger).intValue()).Length) & tmp
                        Else
                            result = tmp
                        End If
                    ElseIf p_ItemBase.咸() Then
                        Dim tmp As String
                        tmp = DirectCast(p_ItemBase.cuVal, WrpDecimal).toString()
                        If p_ItemBase.KeyInOkClass = 77 Then
                            If DirectCast(p_ItemBase.cuVal, WrpDecimal).toString().Length < p_WorkLen \ 2 Then
                                result = Ra_Do(p_WorkLen \ 2 - DirectCast(p_ItemBase.cuVal, WrpDecimal).toString().Length) & tmp
                            Else
                                result = tmp
                            End If
                        ElseIf p_ItemBase.KeyInOkClass = 78 OrElse p_ItemBase.KeyInOkClass = 86 Then
                            If FormSuper.LenWid(DirectCast(p_ItemBase.cuVal, WrpDecimal).toString()) < p_WorkLen Then
                                result = 堡(p_WorkLen - FormSuper.LenWid(DirectCast(p_ItemBase.cuVal, WrpDecimal).toString())) & tmp
                            Else
                                result = tmp
                            End If
                        ElseIf DirectCast(p_ItemBase.cuVal, WrpDecimal).toString().Length < p_WorkLen Then
                            result = 堡(p_WorkLen - DirectCast(p_ItemBase.cuVal, WrpDecimal).toString().Length) & tmp
                        Else
                            result = tmp
                        End If
                    Else
                        Throw New WorkFrameException("82970,SdString")
                    End If

                ElseIf p_ItemBase.咥() Then
                    ' Left-aligned numbers use the same width rules but put the padding behind; a
                    ' value that is neither 咥 nor 咸 gives String.Empty here instead of throwing.
                    Dim tmp As String
                    tmp = DOPL.誥(DirectCast(p_ItemBase.cuVal, WrpInteger).intValue())
                    If p_ItemBase.KeyInOkClass = 77 Then
                        If DOPL.誥(DirectCast(p_ItemBase.cuVal, WrpInteger).intValue()).Length < p_WorkLen \ 2 Then
                            result = tmp & Ra_Do(p_WorkLen \ 2 - DOPL.誥(DirectCast(p_ItemBase.cuVal, WrpInteger).intValue()).Length)
                        Else
                            result = tmp
                        End If
                    ElseIf p_ItemBase.KeyInOkClass = 78 OrElse p_ItemBase.KeyInOkClass = 86 Then
                        If FormSuper.LenWid(DOPL.誥(DirectCast(p_ItemBase.cuVal, WrpInteger).intValue())) < p_WorkLen Then
                            result = tmp & 堡(p_WorkLen - FormSuper.LenWid(DOPL.誥(DirectCast(p_ItemBase.cuVal, WrpInteger).intValue())))
                        Else
                            result = tmp
                        End If
                    ElseIf DOPL.誥(DirectCast(p_ItemBase.cuVal, WrpInteger).intValue()).Length < p_WorkLen Then
                        result = tmp & 堡(p_WorkLen - DOPL.誥(DirectCast(p_ItemBase.cuVal, WrpInteger).intValue()).Length)
                    Else
                        result = tmp
                    End If
                ElseIf p_ItemBase.咸() Then
                    Dim tmp As String
                    tmp = DirectCast(p_ItemBase.cuVal, WrpDecimal).toString()
                    If p_ItemBase.KeyInOkClass = 77 Then
                        If DirectCast(p_ItemBase.cuVal, WrpDecimal).toString().Length < p_WorkLen \ 2 Then
                            result = tmp & Ra_Do(p_WorkLen \ 2 - DirectCast(p_ItemBase.cuVal, WrpDecimal).toString().Length)
                        Else
                            result = tmp
                        End If
                    ElseIf p_ItemBase.KeyInOkClass = 78 OrElse p_ItemBase.KeyInOkClass = 86 Then
                        If FormSuper.LenWid(DirectCast(p_ItemBase.cuVal, WrpDecimal).toString()) < p_WorkLen Then
                            result = tmp & 堡(p_WorkLen - FormSuper.LenWid(DirectCast(p_ItemBase.cuVal, WrpDecimal).toString()))
                        Else
                            result = tmp
                        End If
                    ElseIf DirectCast(p_ItemBase.cuVal, WrpDecimal).toString().Length < p_WorkLen Then
                        result = tmp & 堡(p_WorkLen - DirectCast(p_ItemBase.cuVal, WrpDecimal).toString().Length)
                    Else
                        result = tmp
                    End If
                Else
                    result = String.Empty
                End If

            ElseIf p_ItemBase.哢(p_ItemBase.cuVal) Then
                '' データクラスからデータへ
                '' 画面表示中の処理
                If p_ItemBase.KeyInOkClass = 77 Then
                    result = Ra_Do(p_WorkLen \ 2)
                Else
                    result = 堡(p_WorkLen)
                End If
            Else
                ''フォーマット中の小数点位置を求める
                Dim i As Integer
                ' Numbers without 啀 are formatted by FormatAndRound with a format built from the
                ' width and FormatChr. When 秕 finds "." in FormatChr, i is shifted by p_WorkLen −
                ' FormatChr.Length: width 7, a six-character FormatChr and index 4 give i = 5, so
                ' the positive section uses 諢 counts 5 and 2 around the point, and the section
                ' after ";-" uses 4 and 2, one shorter before the point.
                i = DOPL.秕(p_ItemBase.FormatChr, ".")
                If i > 0 Then
                    ''小数点があるならば
                    ''小数部分の長さの計算
                    i = p_WorkLen - p_ItemBase.FormatChr.Length + i

                    Dim tmp As String

                    If p_ItemBase.咥() Then

                        tmp = FormatAndRound(DirectCast(p_ItemBase.cuVal, WrpInteger).intValue() _
                            , DOPL.諢("0"c, i) & "." & DOPL.諢("0"c, p_WorkLen - i) & ";-" _
                            & DOPL.諢("0"c, i - 1) & "." & DOPL.諢("0"c, p_WorkLen - i))
                    Else
                        tmp = FormatAndRound(DirectCast(p_ItemBase.cuVal, WrpDecimal) _
                            , DOPL.諢("0"c, i) & "." & DOPL.諢("0"c, p_WorkLen - i) & ";-" _
                            & DOPL.諢("0"c, i - 1) & "." & DOPL.諢("0"c, p_WorkLen - i))

                    End If
                    ' The result joins 秬(tmp, i) with 諠(tmp, i + 2) and passes the joined text to
                    ' DOPL.Decimal_Spacing.
                    result = DOPL.Decimal_Spacing(DOPL.秬(tmp, i) & DOPL.諠(tmp, i + 2))
                ElseIf p_ItemBase.咥() Then
                    ' Without a "." in FormatChr the positive section uses a 諢 count of p_WorkLen,
                    ' and the section after "; -" uses p_WorkLen − 1.
                    result = DOPL.Decimal_Spacing(FormatAndRound(DirectCast(p_ItemBase.cuVal, WrpInteger).intValue(), DOPL.諢("0"c, p_WorkLen) & "; -" & DOPL.諢("0"c, p_WorkLen - 1)))
                Else
                    result = DOPL.Decimal_Spacing(FormatAndRound(DirectCast(p_ItemBase.cuVal, WrpDecimal), DOPL.諢("0"c, p_WorkLen) & "; -" & DOPL.諢("0"c, p_WorkLen - 1)))
                End If
            End If

        ElseIf 嫐 AndAlso DOPL.祟(婬) = "1"c Then

            ' Remaining items in 嫐 mode: an empty one gives padding; otherwise right-aligned text
            ' is padded in front and left-aligned text behind, at half width with Ra_Do for class
            ' 77 and measured with LenWid for classes 78 and 86.
            If p_ItemBase.哢(p_ItemBase.cuVal) Then
                If p_ItemBase.KeyInOkClass = 77 Then
                    result = Ra_Do(p_WorkLen \ 2)
                Else
                    result = 堡(p_WorkLen)
                End If
            ElseIf p_ItemBase.嚀 = 1 Then
                Dim tmp As String
                tmp = CStr(p_ItemBase.cuVal)
                If p_ItemBase.KeyInOkClass = 77 Then
                    If CStr(p_ItemBase.cuVal).Length < p_WorkLen \ 2 Then
                        result = Ra_Do(p_WorkLen \ 2 - CStr(p_ItemBase.cuVal).Length) & tmp
                    Else
                        result = tmp
                    End If
                ElseIf p_ItemBase.KeyInOkClass = 78 OrElse p_ItemBase.KeyInOkClass = 86 Then
                    If FormSuper.LenWid(CStr(p_ItemBase.cuVal)) < p_WorkLen Then
                        result = 堡(p_WorkLen - FormSuper.LenWid(CStr(p_ItemBase.cuVal))) & tmp
                    Else
                        result = tmp
                    End If
                ElseIf CStr(p_ItemBase.cuVal).Length < p_WorkLen Then
                    result = 堡(p_WorkLen - CStr(p_ItemBase.cuVal).Length) & tmp
                Else
                    result = tmp
                End If
            Else
                Dim tmp As String
                tmp = CStr(p_ItemBase.cuVal)
                If p_ItemBase.KeyInOkClass = 77 Then
                    If CStr(p_ItemBase.cuVal).Length < p_WorkLen \ 2 Then
                        result = tmp & Ra_Do(p_WorkLen \ 2 - CStr(p_ItemBase.cuVal).Length)
                    Else
                        result = tmp
                    End If
                ElseIf p_ItemBase.KeyInOkClass = 78 OrElse p_ItemBase.KeyInOkClass = 86 Then
                    If FormSuper.LenWid(CStr(p_ItemBase.cuVal)) < p_WorkLen Then
                        result = tmp & 堡(p_WorkLen - FormSuper.LenWid(CStr(p_ItemBase.cuVal)))
                    Else
                        result = tmp
                    End If
                ElseIf CStr(p_ItemBase.cuVal).Length < p_WorkLen Then
                    result = tmp & 堡(p_WorkLen - CStr(p_ItemBase.cuVal).Length)
                Else
                    result = tmp
                End If
            End If

        ElseIf p_ItemBase.哢(p_ItemBase.cuVal) Then
            ''データクラスからデータへ
            ''画面表示中の処理
            If p_ItemBase.KeyInOkClass = 77 Then
                ' Outside 嫐 mode empty items give padding the same way, and class 77 still uses
                ' half width; classes 78 and 86 are measured with String.Length like every other
                ' class here.
                result = Ra_Do(p_WorkLen \ 2)
            Else
                result = 堡(p_WorkLen)
            End If
        ElseIf p_ItemBase.嚀 = 1 Then
            ' Right-aligned text gets the padding in front, left-aligned text behind: width 8 and
            ' the text "AB" give 堡(6) before or after it.
            Dim tmp As String
            tmp = CStr(p_ItemBase.cuVal)
            If p_ItemBase.KeyInOkClass = 77 Then
                If tmp.Length < p_WorkLen \ 2 Then
                    result = Ra_Do(p_WorkLen \ 2 - CStr(p_ItemBase.cuVal).Length) & tmp
                Else
                    result = tmp
                End If
            ElseIf tmp.Length < p_WorkLen Then
                result = 堡(p_WorkLen - CStr(p_ItemBase.cuVal).Length) & tmp
            Else
                result = tmp
            End If
        Else
            Dim tmp As String
            tmp = CStr(p_ItemBase.cuVal)
            If p_ItemBase.KeyInOkClass = 77 Then
                If tmp.Length < p_WorkLen \ 2 Then
                    result = tmp & Ra_Do(p_WorkLen \ 2 - tmp.Length)
                Else
                    result = tmp
                End If
            ElseIf tmp.Length < p_WorkLen Then
                result = tmp & 堡(p_WorkLen - tmp.Length)
            Else
                result = tmp
            End If
        End If

        Return result

    End Function

    '' 日付・時刻の区切り文字を取り除く
    Friend Shared Function RemoveDateSeparators(ByVal ps_Str As String) As String

        Dim result As String
        Dim lp_Work As String = String.Empty

        ' Walks the string with 1-based indexes from 1 to Length, reads each character through
        ' DOPL.祓, and keeps every character except '/', '-', '.', ':' and NUL. An empty string
        ' gives String.Empty; Nothing is not accepted, because Length is read first.
        For i As Integer = 1 To ps_Str.Length
            Dim ch As Char = DOPL.祓(ps_Str, i)
            Select Case ch
                Case "/"c, "-"c, "."c, ":"c, ControlChars.NullChar
                Case Else
                    lp_Work &= ch
            End Select
        Next

        result = lp_Work

        Return result

    End Function

#End Region

    ''' <summary>
    ''' vL reads cuVal like getValue and follows the same DirectCast rules; its row overloads always
    ''' take an explicit row.
    ''' </summary>
    Public Function vL(ByVal pm_ItemIdentifier As DecimalHdTl) As WrpDecimal

        Dim result As WrpDecimal

        result = DirectCast(nb(pm_ItemIdentifier.Offset).cuVal, WrpDecimal)

        Return result

    End Function

    Public Function vL(ByVal pm_ItemIdentifier As DecimalBdEd, ByVal pm_De As Integer) As WrpDecimal

        Dim result As WrpDecimal

        result = DirectCast(nb(pm_ItemIdentifier.Offset + pm_ItemIdentifier.Coefficient * pm_De).cuVal, WrpDecimal)

        Return result

    End Function

    Public Function vL(ByVal pm_ItemIdentifier As IntegerHdTl) As WrpInteger

        Dim result As WrpInteger

        result = DirectCast(nb(pm_ItemIdentifier.Offset).cuVal, WrpInteger)

        Return result

    End Function

    Public Function vL(ByVal pm_ItemIdentifier As IntegerBdEd, ByVal pm_De As Integer) As WrpInteger

        Dim result As WrpInteger

        result = DirectCast(nb(pm_ItemIdentifier.Offset + pm_ItemIdentifier.Coefficient * pm_De).cuVal, WrpInteger)

        Return result

    End Function

    ''' <summary>
    ''' Unlike getValue, the string vL returns cuVal as stored: Nothing stays Nothing, and neither
    ''' DOPL.Decimal_Spacing nor DOPL.齋 is applied.
    ''' </summary>
    Public Function vL(ByVal pm_ItemIdentifier As StringHdTl) As String

        Dim result As String

        Dim WorkWrpString As String
        WorkWrpString = CType(nb(pm_ItemIdentifier.Offset).cuVal, String)

        result = WorkWrpString

        Return result
    End Function

    Public Function vL(ByVal pm_ItemIdentifier As StringBdEd, ByVal pm_De As Integer) As String

        Dim result As String

        Dim WorkWrpString As String
        WorkWrpString = CType(nb(pm_ItemIdentifier.Offset + pm_ItemIdentifier.Coefficient * pm_De).cuVal, String)

        result = WorkWrpString

        Return result
    End Function

    Public Function vL(ByVal pm_ItemIdentifier As BooleanHdTl) As WrpBoolean

        Dim result As WrpBoolean

        result = DirectCast(nb(pm_ItemIdentifier.Offset).cuVal, WrpBoolean)

        Return result

    End Function

    Public Function vL(ByVal pm_ItemIdentifier As BooleanBdEd, ByVal pm_De As Integer) As WrpBoolean

        Dim result As WrpBoolean

        result = DirectCast(nb(pm_ItemIdentifier.Offset + pm_ItemIdentifier.Coefficient * pm_De).cuVal, WrpBoolean)

        Return result

    End Function

    Public Function vL(ByVal pm_ItemIdentifier As ObjectHdTl) As Object

        Dim result As Object

        result = nb(pm_ItemIdentifier.Offset).cuVal

        Return result

    End Function

    Public Function vL(ByVal pm_ItemIdentifier As ObjectBdEd, ByVal pm_De As Integer) As Object

        Dim result As Object

        result = nb(pm_ItemIdentifier.Offset + pm_ItemIdentifier.Coefficient * pm_De).cuVal

        Return result

    End Function

#End Region

#Region "「Form 基本操作」"

#Region "「メッセージボックスの表示」"

    ''' <summary>
    ''' Uses MyTitle as the caption and OkOnly as the style, then goes through the four-argument
    ''' overload with no auxiliary object.
    ''' </summary>
    Public Overloads Function MsgBox(ByVal ps_Message As String) As MsgBoxResult

        Dim ls_MsgTitle As String
        Dim pm_MsgStyle As MsgBoxStyle = MsgBoxStyle.OkOnly

        ls_MsgTitle = MyTitle

        '' ps_Message は空でありうる
        Return MsgBox(ps_Message, pm_MsgStyle, ls_MsgTitle, Nothing)

    End Function

    Public Overloads Function MsgBox(ByVal ps_Message As String, ByVal pm_MsgStyle As MsgBoxStyle) As MsgBoxResult

        Dim ls_MsgTitle As String
        ls_MsgTitle = MyTitle
        '' ps_Message は空でありうる
        Return MsgBox(ps_Message, pm_MsgStyle, ls_MsgTitle, Nothing)

    End Function

    ''' <summary>
    ''' A central instance goes through 贇, which takes the style as an Integer and whose result is
    ''' converted to MsgBoxResult; any other instance goes through 豁 with myForm as its
    ''' IWin32Window. The title check only turns Nothing into String.Empty, and an empty title stays
    ''' empty.
    ''' </summary>
    Public Overloads Function MsgBox(ByVal ps_Message As String, ByVal pm_MsgStyle As MsgBoxStyle, ByVal ps_MsgTitle As String) As MsgBoxResult

        疚("MsgBox")

        ''
        '' Formのメソッドとして呼ばれた場合
        '' myFormを、Centralへ渡して呼ぶ

        ''< 対策要(信憑度薄)> -------------------------------------
        If ps_MsgTitle Is Nothing OrElse ps_MsgTitle.Length = 0 Then
            ps_MsgTitle = String.Empty
        End If
        '' -------------------------------------------------------

        If IsCentralFormBase() Then

            '' このインスタンスがCentralならば
            Return CType(贇(ps_Message, CInt(pm_MsgStyle), ps_MsgTitle, Nothing), MsgBoxResult)

        Else

            '' このインスタンスがCentral以外ならば
            Return 豁(CType(myForm, IWin32Window), ps_Message, pm_MsgStyle, ps_MsgTitle, Nothing)

        End If

    End Function

    ''' <summary>
    ''' Same routing as the three-argument overload, with pm_auxiliary passed on to 贇 or 豁.
    ''' </summary>
    Public Overloads Function MsgBox(ByVal ps_Message As String, ByVal pm_MsgStyle As MsgBoxStyle, ByVal ps_MsgTitle As String _
    , ByVal pm_auxiliary As Object) As MsgBoxResult

        疚("MsgBox")

        ''
        '' Formのメソッドとして呼ばれた場合
        '' myFormを、Centralへ渡して呼ぶ

        ''< 対策要(信憑度薄)> -------------------------------------
        If ps_MsgTitle Is Nothing OrElse ps_MsgTitle.Length = 0 Then
            ps_MsgTitle = String.Empty
        End If
        '' -------------------------------------------------------

        If IsCentralFormBase() Then

            '' このインスタンスがCentralならば
            Return CType(贇(ps_Message, CInt(pm_MsgStyle), ps_MsgTitle, pm_auxiliary), MsgBoxResult)

        Else

            '' このインスタンスがCentral以外ならば
            Return 豁(CType(myForm, IWin32Window), ps_Message, pm_MsgStyle, ps_MsgTitle, pm_auxiliary)

        End If

    End Function

#End Region

#Region "「メッセージボックスの表示処理」(MessageBox.Showのマスキング)"

    ''' <summary>
    ''' The MessageBoxShow overloads map onto MsgBox and cast the MsgBoxResult back. The cast holds
    ''' because MsgBoxResult and DialogResult share the values for OK, Cancel, Abort, Retry, Ignore,
    ''' Yes and No.
    ''' </summary>
    Public Overloads Function MessageBoxShow(ByVal ps_Message As String) As DialogResult
        疚("MsgBox")

        Dim ls_MsgTitle As String
        Dim pm_MsgStyle As MsgBoxStyle = MsgBoxStyle.OkOnly

        ls_MsgTitle = MyTitle

        '' ps_Message は空でありうる
        Return CType(MsgBox(ps_Message, pm_MsgStyle, ls_MsgTitle, Nothing), DialogResult)

    End Function

    Public Overloads Function MessageBoxShow(ByVal ps_Message As String, ByVal ps_MsgTitle As String) As DialogResult

        疚("MessageBoxShow")

        Return CType(MsgBox(ps_Message, MsgBoxStyle.OkOnly, ps_MsgTitle, Nothing), System.Windows.Forms.DialogResult)

    End Function

    ''' <summary>
    ''' MessageBoxButtons and MsgBoxStyle use the same numbers for button sets, so the cast keeps
    ''' the choice; YesNo, for example, is 4 in both.
    ''' </summary>
    Public Overloads Function MessageBoxShow(ByVal ps_Message As String, ByVal ps_MsgTitle As String, ByVal pm_Buttons As MessageBoxButtons) As DialogResult

        疚("MessageBoxShow")

        Return CType(MsgBox(ps_Message, CType(pm_Buttons, MsgBoxStyle), ps_MsgTitle, Nothing), DialogResult)

    End Function

    Public Overloads Function MessageBoxShow(ByVal ps_Message As String, ByVal ps_MsgTitle As String, ByVal pm_Buttons As MessageBoxButtons _
    , ByVal pm_Icon As MessageBoxIcon) As DialogResult

        疚("MessageBoxShow")

        ' Button, icon, default-button and option values occupy separate bits, so adding them
        ' gives the same result as combining the flags: YesNo 4 + Question 32 = 36, which
        ' MsgBoxStyle reads as YesNo with the question icon.
        Return CType(MsgBox(ps_Message, CType(CInt(pm_Buttons) + CInt(pm_Icon), MsgBoxStyle), ps_MsgTitle, Nothing), DialogResult)

    End Function

    Public Overloads Function MessageBoxShow(ByVal ps_Message As String, ByVal ps_MsgTitle As String, ByVal pm_Buttons As MessageBoxButtons _
    , ByVal pm_Icon As MessageBoxIcon, ByVal pm_DefaultButton As MessageBoxDefaultButton) As DialogResult

        疚("MessageBoxShow")

        ' Adding MessageBoxDefaultButton.Button2 (256) to the example above gives 292, which
        ' MsgBoxStyle reads with DefaultButton2 set as well.
        Return CType(MsgBox(ps_Message, CType(CInt(pm_Buttons) + CInt(pm_Icon) + CInt(pm_DefaultButton), MsgBoxStyle), ps_MsgTitle, Nothing), DialogResult)

    End Function

    Public Overloads Function MessageBoxShow(ByVal ps_Message As String, ByVal ps_MsgTitle As String, ByVal pm_Buttons As MessageBoxButtons _
    , ByVal pm_Icon As MessageBoxIcon, ByVal pm_DefaultButton As MessageBoxDefaultButton, ByVal pm_Option As MessageBoxOptions) As DialogResult

        疚("MessageBoxShow")

        ' Options are added the same way; RightAlign and RtlReading have the same values as
        ' MsgBoxRight and MsgBoxRtlReading.
        Return CType(MsgBox(ps_Message, CType(CInt(pm_Buttons) + CInt(pm_Icon) + CInt(pm_DefaultButton) + CInt(pm_Option), MsgBoxStyle), ps_MsgTitle, Nothing), DialogResult)

    End Function

    Public Overloads Function MessageBoxShow(ByVal ps_Message As String, ByVal ps_MsgTitle As String, ByVal pm_Buttons As MessageBoxButtons _
    , ByVal pm_Icon As MessageBoxIcon, ByVal pm_DefaultButton As MessageBoxDefaultButton, ByVal pm_Option As MessageBoxOptions, ByVal pm_auxiliary As Object) As DialogResult

        疚("MessageBoxShow")

        Return CType(MsgBox(ps_Message, CType(CInt(pm_Buttons) + CInt(pm_Icon) + CInt(pm_DefaultButton) + CInt(pm_Option), MsgBoxStyle), ps_MsgTitle, pm_auxiliary), DialogResult)

    End Function

#End Region

#End Region

#Region "「Form 内で使用可能な 数値フォーマットメソッド(エントリポイントか？)」"

    ''' <summary>
    ''' With no format (Nothing, or text that 禹 reduces to empty) the decimal's own ToString is
    ''' returned; otherwise that string is formatted with DOPL.FormatText.
    ''' </summary>
    Public Shared Function FormatAndRound(ByVal pm_Decimal As Decimal, ByVal ps_FormatChr As String) As String

        ''
        '' formatAndRound
        ''  一つのDecimalをフォーマットにしたがってフォーマットして戻す

        If ps_FormatChr Is Nothing OrElse _
            DOPL.禹(ps_FormatChr).Length = 0 Then

            Return pm_Decimal.ToString()
        Else

            Return DOPL.FormatText(pm_Decimal.ToString(), ps_FormatChr)
        End If

    End Function

    ''' <summary>
    ''' A Nothing wrapper yields Nothing, not an empty string; otherwise the same two paths apply to
    ''' the wrapper's text.
    ''' </summary>
    Public Shared Function FormatAndRound(ByVal pm_WrpDecimal As WrpDecimal, ByVal ps_FormatChr As String) As String

        ''
        '' formatAndRound
        ''  一つのWrpDecimalをフォーマットにしたがってフォーマットして戻す
        ''!!! WrpDecimal を value から参照するには intValue ではなく、 toString を使用する

        If pm_WrpDecimal Is Nothing Then

            Return Nothing

        ElseIf ps_FormatChr Is Nothing OrElse _
            DOPL.禹(ps_FormatChr).Length = 0 Then

            Return pm_WrpDecimal.toString()

        Else

            Return DOPL.FormatText(pm_WrpDecimal.toString(), ps_FormatChr)

        End If

    End Function

    ''' <summary>
    ''' Integers use DOPL.誥 when no format is given and DOPL.Integer_Format_Round otherwise, not
    ''' FormatText as the decimal overloads do.
    ''' </summary>
    Public Shared Function FormatAndRound(ByVal pm_Integer As Integer, ByVal ps_FormatChr As String) As String

        ''
        '' formatAndRound
        ''  一つのIntegerをフォーマットにしたがってフォーマットして戻す

        If ps_FormatChr Is Nothing OrElse _
            DOPL.禹(ps_FormatChr).Length = 0 Then

            Return DOPL.誥(pm_Integer)
        Else

            Return DOPL.Integer_Format_Round(pm_Integer, ps_FormatChr)
        End If

    End Function

    ''' <summary>
    ''' Unformatted output comes from the wrapper's toString and formatted output from its intValue
    ''' through DOPL.Integer_Format_Round; a Nothing wrapper gives Nothing.
    ''' </summary>
    Public Shared Function FormatAndRound(ByVal pm_WrpInteger As WrpInteger, ByVal ps_FormatChr As String) As String

        ''
        '' formatAndRound
        ''  一つのWrpIntegerをフォーマットにしたがってフォーマットして戻す
        ''!!! WrpInteger を value から参照するには intValue ではなく、 toString を使用する

        If pm_WrpInteger Is Nothing Then

            Return Nothing

        ElseIf ps_FormatChr Is Nothing OrElse _
            DOPL.禹(ps_FormatChr).Length = 0 Then

            Return pm_WrpInteger.toString()

        Else

            Return DOPL.Integer_Format_Round(pm_WrpInteger.intValue(), ps_FormatChr)

        End If

    End Function

#End Region

#End Region

#End Region

End Class ''End of Class

''' <summary>
''' Mode values as central item classes name them: append, select (the key chosen for display and
''' update) and indicate.
''' </summary>
Public Enum FormMode
    MdAppend = FormSuper.MODE_Append
    ''' <summary>
    ''' MdUpdate takes its number from MODE_Select, so a mode value equal to MODE_Select compares
    ''' equal to MdUpdate.
    ''' </summary>
    MdUpdate = FormSuper.MODE_Select
    MdView = FormSuper.MODE_Indicate
End Enum
