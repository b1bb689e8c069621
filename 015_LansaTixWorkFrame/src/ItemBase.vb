'整合済み　2006/02/10 'TDとIBとFBは統合した
Public NotInheritable Class ItemBase
    Inherits ItemCentral


    '** 定数 *****************************************************************

    Public Const CHECK_OK As Integer = 0
    Public Const CHECK_NG As Integer = 1

    '入力Prompt
    Public Const PROMPT_NoValue As String = Nothing


    '非入力Prompt
    Public Const UNPROMPT_NoValue As String = Nothing


    '** コンストラクタ *****************************************************************
    Protected Friend Sub New(ByVal pmForm As FormBase)
        ' Only forwards the owning FormBase to ItemCentral; ItemBase sets none of its own members
        ' here.
        MyBase.New(pmForm)
    End Sub


    '** 現時点 *****************************************************************
    ''' <summary>
    ''' パラメタのItemBaseを、ItemBaseへコピー設定する
    ''' </summary>
    ''' <param name="pmItem"></param>
    ''' <param name="pmTypeA"></param>
    ''' <remarks></remarks>
    Friend Sub MovIB(ByVal pmItem As ItemBase, ByVal pmTypeA As Integer)
        嚏.疚("CopyIB")

        ' Copies run from Me into pmItem: configuration such as MaxLength, AutoEnter,
        ' KeyInOkClass, FormatChr and iImeMode is taken from this item.
        pmItem.啝 = Me.啝
        pmItem.MaxLength = Me.MaxLength
        pmItem.AutoEnter = Me.AutoEnter
        pmItem.KeyInOkClass = Me.KeyInOkClass
        pmItem.嚊 = Me.嚊
        pmItem.嚀 = Me.嚀
        pmItem.嚆 = Me.嚆

        ' Other members are reset on the target rather than copied: 嚠 gets 0, 喙 becomes -1,
        ' ExStatus, 噬 and 嘲 become 0 and exVal becomes Nothing.
        pmItem.嚠(0)
        pmItem.喙 = -1
        pmItem.ExStatus = 0
        pmItem.setCT1(Me.getCT1())

        pmItem.iImeMode = Me.iImeMode

        ' pmItem receives this item's TypeA through 嗾 and the caller's pmTypeA through 嗽, called
        ' in that order.
        pmItem.嗾(Me.TypeA)
        pmItem.exVal = Nothing

        pmItem.噪 = Me.噪
        pmItem.噬 = 0
        pmItem.FormatChr = Me.FormatChr
        pmItem.噫 = Me.噫
        pmItem.嗽(pmTypeA)

        ' Incoherent ends False here; setforset sets it True after storing a value.
        pmItem.Incoherent = False

        pmItem.嘲 = 0

    End Sub

#Region "パラメタのnew NET.2008"
    ''' <summary>
    ''' セット済みの値を、パラメータ型で返す。
    ''' 値が設定されていない場合はNothingを返す。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getValue() As Object
        ' Returns cuVal itself with no conversion; the first line only makes the Nothing case
        ' explicit.
        If Me.cuVal Is Nothing Then Return Nothing

        Return Me.cuVal

    End Function


    ''' <summary>
    ''' セット済みの値を、NETの型で返す。
    ''' 値が設定されていない場合はNothingを返す。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getValueNullable() As Object
        If Me.cuVal Is Nothing Then Return Nothing

        ' Wrapper types are unwrapped to their DecimalV, IntegerV or BooleanV value; strings and
        ' any other type come back unchanged, so a caller gets plain .NET values where a wrapper
        ' was stored.
        If TypeOf (Me.cuVal) Is String Then
            Return Me.cuVal

        ElseIf TypeOf (Me.cuVal) Is WrpDecimal Then
            Return DirectCast(Me.cuVal, WrpDecimal).DecimalV

        ElseIf TypeOf (Me.cuVal) Is WrpInteger Then
            Return DirectCast(Me.cuVal, WrpInteger).IntegerV

        ElseIf TypeOf (Me.cuVal) Is WrpBoolean Then
            Return DirectCast(Me.cuVal, WrpBoolean).BooleanV

        Else
            Return cuVal

        End If

    End Function


    ''' <summary>
    ''' 未加工の値をセット
    ''' </summary>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Public Sub setValue(ByVal value As Object)
        嚏.疚("setValue")


        ' A non-null value is accepted only when the matching predicate of this item holds (哄 for
        ' String, 咸 for WrpDecimal, 咥 for WrpInteger, 咢 for WrpBoolean) or IsListItem is true;
        ' anything else throws WorkFrameException. Strings pass through 嚏.na and 咫 before storage.
        If value Is Nothing Then
            setforset(Nothing)

        ElseIf TypeOf (value) Is String AndAlso Me.哄() Then
            Me.setforset(咫(嚏.na(CStr(value))))

        ElseIf TypeOf (value) Is WrpDecimal AndAlso Me.咸() Then
            setforset(value)

        ElseIf TypeOf (value) Is WrpInteger AndAlso Me.咥() Then
            setforset(value)

        ElseIf TypeOf (value) Is WrpBoolean AndAlso Me.咢() Then
            setforset(value)

        ElseIf Me.IsListItem() Then
            setforset(value)

        Else
            Throw New WorkFrameException("｢パラメタの型に誤りがあります (setValue)｣")

        End If

    End Sub


    ''' <summary>
    ''' NETの型の値をセット
    ''' </summary>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Public Sub setValueNullable(ByVal value As Object)
        嚏.疚("setValueNullable")

        Dim pm As Object

        ' Unlike setValue, the argument first goes through 嚏.娉 and every branch tests that result;
        ' a Nothing result stores Nothing and returns early.
        pm = 嚏.娉(value)

        If pm Is Nothing Then
            setforset(Nothing)
            Return
        ElseIf TypeOf (pm) Is String AndAlso Me.哄() Then
            Me.setforset(咫(嚏.na(CStr(pm))))
        ElseIf TypeOf (pm) Is WrpDecimal AndAlso Me.咸() Then
            setforset(pm)
        ElseIf TypeOf (pm) Is WrpInteger AndAlso Me.咥() Then
            setforset(pm)
        ElseIf TypeOf (pm) Is WrpBoolean AndAlso Me.咢() Then
            setforset(pm)
        ElseIf Me.IsListItem() Then
            setforset(pm)
        Else
            Throw New WorkFrameException("｢パラメタの型に誤りがあります (setValueNullable)｣")

        End If

    End Sub

    ''' <summary>
    ''' TIのProperty.Valueの代替
    ''' </summary>
    ''' <remarks>new NET.2008</remarks>
    Public Sub setItemValue(ByVal value As Object)
        嚏.疚("setItemValue")

        If value Is Nothing Then
            setforset(Nothing)

        ElseIf TypeOf (value) Is String AndAlso Me.哄() Then
            Me.setforset(咫(嚏.na(CStr(value))))

        ElseIf TypeOf (value) Is WrpDecimal AndAlso Me.咸() Then
            setforset(value)

        ElseIf TypeOf (value) Is WrpInteger AndAlso Me.咥() Then
            setforset(value)

        ElseIf TypeOf (value) Is WrpBoolean AndAlso Me.咢() Then
            setforset(value)

        ElseIf Me.IsListItem() Then
            setforset(value)

        Else
            Throw New WorkFrameException("｢パラメタの型に誤りがあります (setItemValue)｣")

        End If

        ' The one step setValue lacks: Modified is cleared after the value is stored.
        Me.Modified = 0

    End Sub
#End Region

    ''' <summary>
    '''  NMTFのsetValue(),setObject() common
    ''' </summary>
    ''' <param name="pmVal"></param>
    ''' <remarks></remarks>
    Friend Sub setforset(ByVal pmVal As Object)
        ' Tested before 嚏.疇 is raised, so this exception leaves 疇 as it was.
        If 嚏.ZeroFlag Then
            Throw New WorkFrameException("｢Init フックメソッドの中なので使用できません (setValue)｣")
        End If
        嚏.疇 = True

        Dim ansNmtf As Object
        If Me.咬() AndAlso 嚏.嫐 AndAlso DOPL.祟(嚏.婬) = "1"c Then
            Dim locChainCount As Integer
            locChainCount = DOPL.秕(Me.FormatChr, ".")
            If locChainCount > 0 Then
            End If
        End If

        '暫定内部形式の編集
        If 嚏.嫐 AndAlso DOPL.祟(嚏.婬) = "1"c AndAlso TypeOf (pmVal) Is String AndAlso Me.FormatChr IsNot Nothing AndAlso
           Me.FormatChr.Length <> 0 AndAlso Me.嚊 Then
            '' 数値のフォーマット処理
            ansNmtf = 咄(CStr(pmVal))
        Else
            ' The 咄 path is taken only for a string when 嚏.嫐 is set, DOPL.祟(嚏.婬) is "1", FormatChr
            ' is non-empty and 嚊 is true; every other value is kept as passed, then sent through
            ' 嚏.RoundValueByFormat when 嚏.嬲 is set.
            ansNmtf = pmVal
            If 嚏.嬲 Then ansNmtf = 嚏.RoundValueByFormat(Me, ansNmtf)
        End If

        'いったん配列へ流す。
        If 嚏.岔 >= 0 AndAlso 嚏.岔 = CpPx Then
            嚏.sy = ansNmtf
        Else
            '値に変わりがあった場合
            If Not 唹(Me.cuVal, ansNmtf) OrElse Me.StatusC <> 6 Then
                ' When 嚏.岔 is non-negative and equals CpPx the result goes only to 嚏.sy and cuVal
                ' is untouched; otherwise 嚠(6) runs when 唹 returns False for the old and new
                ' values or StatusC is not already 6.
                Me.嚠(6)
            End If
            ' cuVal and TpStr are written together, TpStr from 蹂 of the new cuVal.
            Me.cuVal = ansNmtf

            '文字型変換
            Me.TpStr = 蹂(Me.cuVal)

            ' Items whose TypeA is 86 skip the 嚏.貮 call.
            If Me.TypeA <> 86 Then 嚏.貮(Me) '2012.06.13ADD SET
        End If

        ' Set on both the 嚏.sy path and the cuVal path.
        Me.Incoherent = True

        嚏.疇 = False
        嚏.InitValStatus = 0 '初期値属性を初期化

    End Sub

End Class
