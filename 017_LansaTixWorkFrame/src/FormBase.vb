' Reads and writes form item values reached by integer position through nb, and turns them into
' display, database and message-box text. Positions fall into ranges bounded by BodyPx, EBodyPx,
' TailPx and PrpC. Body and row-end positions are moved by a row index times BodyV or EBodyV and
' must stay inside their range. DD and DP convert incoming strings through the item, update its
' status and store the value. RD, SD, getValue and vL read values back as plain types, fixed-width
' strings or wrappers. All message boxes go through one MsgBox overload, and Build runs devenv on
' a solution file and returns its log lines.
Option Strict Off
Option Explicit On

Public MustInherit Class FormBase
	Inherits FormCentral

       ''' <summary>
       ''' Date pattern that pvGetSD applies to date items. It is ten characters long, and the
       ''' right-aligned date case there pads with W項目幅 - 10 spaces, so a pattern of another length
       ''' would no longer fill the width exactly.
       ''' </summary>
       Friend 日付書式 As String = "yyyy/MM/dd"

       ''' <summary>
       ''' Result codes for overriding forms. In the APPEND, DELETE, INDICATEEXEC, SELECT,
       ''' SELECTEXEC and UPDATE groups, the values 1 to 4 are shared by the matching suffixes.
       ''' Append, however, is 5 in the APPEND group and 15 in the other groups, where 5 is the
       ''' AppendForce code of SELECT and SELECTEXEC, so values from different groups are not
       ''' interchangeable.
       ''' </summary>
       Public Const APPEND_Nop As Integer = 0
       Public Const APPEND_Select As Integer = 1
       Public Const APPEND_AppType As Integer = 2
       Public Const APPEND_Indicate As Integer = 3
       Public Const APPEND_Update As Integer = 4
       Public Const APPEND_Append As Integer = 5
       Public Const APPEND_AppendInitValX As Integer = 55
       ''' <summary>
       ''' The Allow/Deny pairs of APPENDCHK, GETEVENT, INDICATE and UPDATECHK are plain True and
       ''' False, so testing against them is the same as testing the Boolean itself.
       ''' </summary>
       Public Const APPENDCHK_Allow As Boolean = True
       Public Const APPENDCHK_Deny As Boolean = False
       ''' <summary>
       ''' CURRENT, FIRST, LAST, NEXT and PREV each have only a NoData code, and all of them are 0.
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
       ''' <summary>
       ''' RELCHECK_OK is 0 and RELCHECK_NG is 1, so a result other than 0 or 1 matches neither
       ''' constant.
       ''' </summary>
       Public Const RELCHECK_OK As Integer = 0
       Public Const RELCHECK_NG As Integer = 1
       Public Const SELECT_Deny As Integer = 0
       Public Const SELECT_Select As Integer = 1
       Public Const SELECT_AppType As Integer = 2
       Public Const SELECT_Indicate As Integer = 3
       Public Const SELECT_Update As Integer = 4
       Public Const SELECT_AppendForce As Integer = 5
       Public Const SELECT_Append As Integer = 15
       ''' <summary>
       ''' SELECTEXEC_Deny and SELECTEXEC_Nop share the value 0, so a returned 0 cannot tell the two
       ''' apart.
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

       ''' <summary>
       ''' Error text from the most recent wexec call, shared by every FormBase instance. wexec sets
       ''' it to String.Empty on success or to the trimmed exception message on failure, and Build
       ''' reads it right after the call to decide whether devenv could be started.
       ''' </summary>
       Private Shared gstr_Err As String

       Protected Sub New(ByVal pm_FormBase As FormBase, _
                         ByVal pm_Form As Form, _
                         ByVal pm_Container As System.ComponentModel.IContainer, _
                         ByVal pm_Control1 As Control, _
                         ByVal pm_Control2 As Control, _
                         ByVal pm_VScrollBar1 As VScrollBar, _
                         ByVal pm_VScrollBar2 As VScrollBar)
           ' Hands all seven arguments to FormCentral unchanged; FormBase adds no construction
           ' logic of its own.
           MyBase.New(pm_FormBase, pm_Form, pm_Container, pm_Control1, pm_Control2, pm_VScrollBar1, pm_VScrollBar2)
       End Sub

       Protected Sub New()
           ' This parameterless form passes Nothing for every FormCentral argument, for subclasses
           ' that have no form, container, controls or scroll bars to supply.
           MyBase.New(Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
       End Sub

#Region " Item Reference "
       ' -------------------------------------------------------------------------------------------------
       ' メソッド名      : getItemBase メソッド
       ' -------------------------------------------------------------------------------------------------
       ' メソッドの機能  : ItemBase クラスの参照を取得する
       ' -------------------------------------------------------------------------------------------------
       ' 引数            : pm_ItemIdentifier As IdentifierHdTl
       '                     アイテムの定義を表すインスタンスを指定する
       ' 戻り値          : ItemBase クラスの参照
       ' -------------------------------------------------------------------------------------------------
       Public Function getItemBase(ByVal pm_ItemIdentifier As IdentifierHdTl) As ItemBase

           Dim W項 As ItemBase

           ' Header and tail identifiers map straight to their Offset. No range check is made
           ' here, unlike the private setValue.
           W項 = Me.nb(pm_ItemIdentifier.Offset)

           Return W項
       End Function

       ' -------------------------------------------------------------------------------------------------
       ' メソッド名      : getItemBase メソッド
       ' -------------------------------------------------------------------------------------------------
       ' メソッドの機能  : ItemBase クラスの参照を取得する
       ' -------------------------------------------------------------------------------------------------
       ' 引数            : pm_ItemIdentifier As IdentifierBdEd
       '                     アイテムの定義を表すインスタンスを指定する
       '                   pm_De As Integer
       '                     D インデックス
       ' 戻り値          : ItemBase クラスの参照
       ' -------------------------------------------------------------------------------------------------
       Public Function getItemBase(ByVal pm_ItemIdentifier As IdentifierBdEd, _
                                   ByVal pm_De As Integer) As ItemBase

           Dim W項 As ItemBase

           ' The row's position is Offset + Coefficient × De; for example, Offset 20, Coefficient
           ' 4 and De 3 give 32. The identifier's own Coefficient is used, not BodyV or EBodyV,
           ' and the result is not checked against any range.
           W項 = Me.nb(pm_ItemIdentifier.Offset + (pm_ItemIdentifier.Coefficient * pm_De))

           Return W項
       End Function

       ' -------------------------------------------------------------------------------------------------
       ' メソッド名      : D項参照 メソッド
       ' -------------------------------------------------------------------------------------------------
       ' 引数            : pm_Target As ItemBase
       '                   pm_Source As ItemBase
       '                   pm_Offset As Integer
       '                       オフセット
       ' 戻り値          : なし
       ' -------------------------------------------------------------------------------------------------
       Protected Sub D項参照(ByVal pm_Target As ItemBase, _
                            ByVal pm_Source As ItemBase, _
                            ByVal pm_Offset As Integer)

           ' オフセットにセットされる値を設定する
           pm_Target.他(pm_Source, pm_Offset)

           ' Once 他 has handed the source to the target, the source's Incoherent flag is cleared.
           ' pvBindDD and pvBindDP set that flag to True whenever they store a value, so this is
           ' the counterpart that resets it.
           pm_Source.Incoherent = False

       End Sub
#End Region

#Region " D項目属性 "
       ' -------------------------------------------------------------------------------------------------
       ' サブルーチン名  : D項目属性 サブルーチン
       ' -------------------------------------------------------------------------------------------------
       ' サブルーチン機能: 項目属性の設定を行う
       ' -------------------------------------------------------------------------------------------------
       ' 引数            : pm_Item As ItemBase
       '                     設定を行う ItemBase クラスの参照を指定する
       '                   pm_Value As Object
       '                     設定する値
       ' -------------------------------------------------------------------------------------------------
       Protected Sub D項目属性(ByVal pm_Item As ItemBase, _
                               ByVal pm_Value As Object)

           ' The order is fixed: 瑟 first, then Px is pointed at the item's CpPx, then attribute
           ' number 3 is applied through the item's 蹲, and 玳 last. Px stays on this item
           ' afterwards, which matters because pvSetDcAttr works on whatever Px holds.
           Me.瑟()

           Me.Px = pm_Item.CpPx

           pm_Item.蹲(3, pm_Value)

           Me.玳()

       End Sub
#End Region

#Region " pvSetDcAttr "
       ' -------------------------------------------------------------------------------------------------
       ' サブルーチン名  : pvSetDcAttr サブルーチン
       ' -------------------------------------------------------------------------------------------------
       ' サブルーチン機能: 現在の項目に項目属性の設定を行う
       ' -------------------------------------------------------------------------------------------------
       ' 引数            : pm_AttrNo As Integer
       '                     設定を行う属性の番号
       '                   pm_Value As Object
       '                     設定する値
       ' -------------------------------------------------------------------------------------------------
       Protected Sub pvSetDcAttr(ByVal pm_AttrNo As Integer, _
                                 ByVal pm_Value As Object)

           ' Acts on nb(Px) as it stands, with no check, so Px must already point at the intended
           ' item, for example after D項目属性. 玳 is called after the change, but unlike D項目属性 nothing
           ' calls 瑟 first.
           nb(Px).蹲(pm_AttrNo, pm_Value)
           玳()

       End Sub
#End Region

#Region " pvCorCflg "
       ' -------------------------------------------------------------------------------------------------
       ' 関数名      : pvCorCflg 関数
       ' -------------------------------------------------------------------------------------------------
       ' 引数        : pm_Item As ItemBase
       '               pm_Flag As Integer
       '               pm_Update As Boolean
       ' 戻値        : 変更後の値
       ' -------------------------------------------------------------------------------------------------
       Protected Function pvCorCflg(ByVal pm_Item As ItemBase, _
                                    ByVal pm_Flag As Integer, _
                                    ByVal pm_Update As Boolean) As Integer

           Dim W再チェック判定 As Integer

           ' Pure pass-through: the returned integer is whatever the item's 洳 gives for the flag
           ' and update switch.
           W再チェック判定 = pm_Item.洳(pm_Flag, pm_Update)

           Return W再チェック判定
       End Function
#End Region

#Region " pvSetValue "
       ' -------------------------------------------------------------------------------------------------
       ' 関数名      : pvSetValue 関数
       ' -------------------------------------------------------------------------------------------------
       ' 引数        : pm_Item As ItemBase
       '                 設定を行う ItemBase クラスの参照を指定する
       '               pm_Value As Object
       '                 設定する値
       '               pm_Mode As Short
       '               pm_Transfer As Boolean
       ' 戻り値      : 設定後の文字列
       ' -------------------------------------------------------------------------------------------------
       Protected Function pvSetValue(ByVal pm_Item As ItemBase, _
                                     ByVal pm_Value As Object, _
                                     ByVal pm_Mode As Short, _
                                     ByVal pm_Transfer As Boolean) As String

           Dim W設定後文字列 As String

           ' Pure pass-through to the item's three-argument 賺, whose string is returned as is.
           W設定後文字列 = pm_Item.賺(pm_Value, pm_Mode, pm_Transfer)

           Return W設定後文字列
       End Function
#End Region

#Region " pvExecWrp "
       ' -------------------------------------------------------------------------------------------------
       ' 関数名      : pvExecWrp 関数
       ' -------------------------------------------------------------------------------------------------
       ' 引数        : pm_Item As ItemBase
       '                 設定を行う ItemBase クラスの参照を指定する
       '               pm_Value As Object
       '                 設定する値
       ' 戻り値      : 値
       ' -------------------------------------------------------------------------------------------------
       ' 特記事項    : 設定値が WrpDecimal、WrpInteger、WrpBoolean、String の場合は整形した値を返し、
       '               それ以外の場合は与えられた値をそのまま返します。
       ' -------------------------------------------------------------------------------------------------
       Protected Friend Function pvExecWrp(ByVal pm_Item As ItemBase, _
                                           ByVal pm_Value As Object) As Object

           Dim W入力値 As Object

           餅("ng")

           ' Anything else, including Nothing, fails all four TypeOf tests and is returned
           ' unchanged by the Else branch.
           If TypeOf pm_Value Is WrpDecimal OrElse _
              TypeOf pm_Value Is WrpInteger OrElse _
              TypeOf pm_Value Is WrpBoolean OrElse _
              TypeOf pm_Value Is String Then

               ' 設定値を整形
               Dim W設定値 As String
               ' Formatting is a round trip. 賺 turns the value into a string, and 赱 builds the
               ' returned object from that string, so the result is what the item produces from
               ' its own text form, not the original object.
               W設定値 = pm_Item.賺(pm_Value)

               ' 戻り値を設定
               W入力値 = pm_Item.赱(W設定値)

           Else
               ' 与えられた値のまま返す
               W入力値 = pm_Value
           End If

           Return W入力値

       End Function
#End Region

#Region " メソッド pvCalWrp "
       ' -------------------------------------------------------------------------------------------------
       ' メソッド名      : pvCalWrp 関数
       ' -------------------------------------------------------------------------------------------------
       ' 引数            : pm_Item As ItemBase
       '                     設定を行う ItemBase クラスの参照を指定する
       '                   pm_Value
       '                     設定する値
       ' 戻り値          : 値
       ' -------------------------------------------------------------------------------------------------
       Protected Function pvCalWrp(ByVal pm_Item As ItemBase, _
                                   ByVal pm_Value As String) As Object

           Dim W入力値 As Object

           ' Both branches start from the item's 沍 applied to na of the string. When 俐 is set, the
           ' outcome also goes through pvExecWrp, which only reformats it if 沍 returned one of the
           ' three wrapper types or a String.
           If 俐 Then
               W入力値 = pvExecWrp(pm_Item, pm_Item.沍(na(pm_Value)))
           Else
               W入力値 = pm_Item.沍(na(pm_Value))
           End If

           Return W入力値

       End Function

       Protected Function pvCalWrp(ByVal pm_Item As ItemBase, _
                                   ByVal pm_Value As Integer) As Object

           Dim W入力値 As Object

           If 俐 Then
               ' When 俐 is set, a freshly built WrpInteger always passes pvExecWrp's type test, so
               ' it always makes the 賺 and 赱 round trip; otherwise the wrapper is returned as
               ' built.
               W入力値 = pvExecWrp(pm_Item, New WrpInteger(pm_Value))
           Else
               W入力値 = New WrpInteger(pm_Value)
           End If

           Return W入力値

       End Function

       Protected Function pvCalWrp(ByVal pm_Item As ItemBase, _
                                   ByVal pm_Value As Boolean) As Object

           Dim W入力値 As Object

           If 俐 Then
               ' Same choice as the Integer overload, with a new WrpBoolean.
               W入力値 = pvExecWrp(pm_Item, New WrpBoolean(pm_Value))
           Else
               W入力値 = New WrpBoolean(pm_Value)
           End If

           Return W入力値

       End Function

       Protected Function pvCalWrp(ByVal pm_Item As ItemBase, _
                                   ByVal pm_Value As Decimal) As Object

           Dim W入力値 As Object

           If 俐 Then
               ' Same choice as the Integer overload, with a new WrpDecimal.
               W入力値 = pvExecWrp(pm_Item, New WrpDecimal(pm_Value))
           Else
               W入力値 = New WrpDecimal(pm_Value)
           End If

           Return W入力値

       End Function
#End Region

#Region " D値 "
       ' -------------------------------------------------------------------------------------------------
       ' 関数名      : getValue Functions
       ' -------------------------------------------------------------------------------------------------
       ' 関数の機能  : 項目の値を返す
       ' -------------------------------------------------------------------------------------------------
       Public Function getValue(ByVal pm_ItemIdentifier As DecimalHdTl) As WrpDecimal

           Dim W値 As WrpDecimal

           ' DirectCast needs the stored cuVal to be a WrpDecimal or Nothing, and another type
           ' raises InvalidCastException. Nothing comes back as Nothing, whereas RD substitutes
           ' Decimal.Zero when the item's 南 reports true.
           W値 = DirectCast(nb(pm_ItemIdentifier.Offset).cuVal, WrpDecimal)

           Return W値
       End Function

       Public Function getValue(ByVal pm_ItemIdentifier As DecimalBdEd) As WrpDecimal

           Dim W値 As WrpDecimal

           ' Uses the form's current De as the row index.
           W値 = getValue(pm_ItemIdentifier, De)

           Return W値
       End Function

       Public Function getValue(ByVal pm_ItemIdentifier As DecimalBdEd, ByVal pm_De As Integer) As WrpDecimal

           Dim W値 As WrpDecimal

           ' The row position is Offset + Coefficient × pm_De, with no range check, unlike RD and
           ' the private setValue.
           W値 = DirectCast(nb(pm_ItemIdentifier.Offset + (pm_ItemIdentifier.Coefficient * pm_De)).cuVal, WrpDecimal)

           Return W値
       End Function

       Public Function getValue(ByVal pm_ItemIdentifier As IntegerHdTl) As WrpInteger

           Dim W値 As WrpInteger

           ' Same DirectCast rule as the decimal overload: cuVal must be a WrpInteger or Nothing.
           W値 = DirectCast(nb(pm_ItemIdentifier.Offset).cuVal, WrpInteger)

           Return W値
       End Function

       Public Function getValue(ByVal pm_ItemIdentifier As IntegerBdEd) As WrpInteger

           Dim W値 As WrpInteger

           W値 = getValue(pm_ItemIdentifier, De)

           Return W値
       End Function

       Public Function getValue(ByVal pm_ItemIdentifier As IntegerBdEd, ByVal pm_De As Integer) As WrpInteger

           Dim W値 As WrpInteger

           ' Row position Offset + Coefficient × pm_De, unchecked, cast to WrpInteger.
           W値 = DirectCast(nb(pm_ItemIdentifier.Offset + (pm_ItemIdentifier.Coefficient * pm_De)).cuVal, WrpInteger)

           Return W値
       End Function

       Public Function getValue(ByVal pm_ItemIdentifier As StringHdTl) As String

           Dim W値 As String

           Dim Worキャスト結果 As String

           ' CStr of a Nothing cuVal yields Nothing, which is replaced by String.Empty, so this
           ' never returns Nothing. vL for the same item returns Nothing instead.
           Worキャスト結果 = CStr(nb(pm_ItemIdentifier.Offset).cuVal)

           If Worキャスト結果 Is Nothing Then
               W値 = String.Empty
           Else
               W値 = Worキャスト結果
           End If

           Return W値
       End Function

       Public Function getValue(ByVal pm_ItemIdentifier As StringBdEd) As String

           Dim W値 As String

           ' Uses the form's current De as the row index.
           W値 = getValue(pm_ItemIdentifier, De)

           Return W値

       End Function

       Public Function getValue(ByVal pm_ItemIdentifier As StringBdEd, ByVal pm_De As Integer) As String

           Dim W値 As String

           Dim Worキャスト結果 As String

           ' Same Nothing-to-empty substitution as the header overload, at row position Offset +
           ' Coefficient × pm_De.
           Worキャスト結果 = CStr(nb(pm_ItemIdentifier.Offset + (pm_ItemIdentifier.Coefficient * pm_De)).cuVal)

           If Worキャスト結果 Is Nothing Then
               W値 = String.Empty
           Else
               W値 = Worキャスト結果
           End If

           Return W値
       End Function

       Public Function getValue(ByVal pm_ItemIdentifier As BooleanHdTl) As WrpBoolean

           Dim W値 As WrpBoolean

           ' cuVal must be a WrpBoolean or Nothing for DirectCast to succeed.
           W値 = DirectCast(nb(pm_ItemIdentifier.Offset).cuVal, WrpBoolean)

           Return W値
       End Function

       Public Function getValue(ByVal pm_ItemIdentifier As BooleanBdEd) As WrpBoolean

           Dim W値 As WrpBoolean

           W値 = getValue(pm_ItemIdentifier, De)

           Return W値

       End Function

       Public Function getValue(ByVal pm_ItemIdentifier As BooleanBdEd, ByVal pm_De As Integer) As WrpBoolean
           Dim W値 As WrpBoolean

           ' Row position Offset + Coefficient × pm_De, unchecked, cast to WrpBoolean.
           W値 = DirectCast(nb(pm_ItemIdentifier.Offset + (pm_ItemIdentifier.Coefficient * pm_De)).cuVal, WrpBoolean)

           Return W値
       End Function

       Public Function getValue(ByVal pm_ItemIdentifier As ObjectHdTl) As Object

           Dim W値 As Object

           ' Returns cuVal as stored, with no cast and no substitution for Nothing.
           W値 = nb(pm_ItemIdentifier.Offset).cuVal

           Return W値
       End Function

       Public Function getValue(ByVal pm_ItemIdentifier As ObjectBdEd) As Object

           Dim W値 As Object

           W値 = getValue(pm_ItemIdentifier, De)

           Return W値

       End Function

       Public Function getValue(ByVal pm_ItemIdentifier As ObjectBdEd, ByVal pm_De As Integer) As Object

           Dim W値 As Object

           ' Row position Offset + Coefficient × pm_De, unchecked, returned uncast.
           W値 = nb(pm_ItemIdentifier.Offset + (pm_ItemIdentifier.Coefficient * pm_De)).cuVal

           Return W値
       End Function
#End Region

#Region " B値 "
       ' -------------------------------------------------------------------------------------------------
       ' サブルーチン名  : setValue サブルーチン
       ' -------------------------------------------------------------------------------------------------
       ' サブルーチン機能: 値の設定を行う
       ' -------------------------------------------------------------------------------------------------
       ' 引数            : pm_ItemIdentifier
       '                     設定を行う項目を表すインスタンス
       '                   value
       '                     設定する値
       ' -------------------------------------------------------------------------------------------------
       Public Sub setValue(ByVal pm_ItemIdentifier As DecimalHdTl, _
                           ByVal value As WrpDecimal)

           餅("setValue")

           ' Header and tail identifiers pass -1 as the row index. The private setValue ignores it
           ' for positions below BodyPx or between TailPx and PrpC.
           setValue(pm_ItemIdentifier.Offset, -1, value)

       End Sub

       Public Sub setValue(ByVal pm_ItemIdentifier As DecimalBdEd, _
                           ByVal value As WrpDecimal)

           餅("setValue")

           ' Uses the form's current De as the row index.
           setValue(pm_ItemIdentifier, De, value)

       End Sub

       Public Sub setValue(ByVal pm_ItemIdentifier As DecimalBdEd, _
                           ByVal pm_De As Integer, _
                           ByVal value As WrpDecimal)

           餅("setValue")

           ' Only the base Offset is passed on. The private setValue applies the row shift with
           ' BodyV or EBodyV rather than the identifier's Coefficient, and it rejects a row index
           ' that leaves the range.
           setValue(pm_ItemIdentifier.Offset, pm_De, value)

       End Sub

       Public Sub setValue(ByVal pm_ItemIdentifier As IntegerHdTl, _
                           ByVal value As WrpInteger)

           餅("setValue")

           ' Header and tail integer items, with -1 ignored as the row index.
           setValue(pm_ItemIdentifier.Offset, -1, value)

       End Sub

       Public Sub setValue(ByVal pm_ItemIdentifier As IntegerBdEd, _
                           ByVal value As WrpInteger)

           餅("setValue")

           setValue(pm_ItemIdentifier, De, value)

       End Sub

       Public Sub setValue(ByVal pm_ItemIdentifier As IntegerBdEd, _
                           ByVal pm_De As Integer, _
                           ByVal value As WrpInteger)

           餅("setValue")

           ' Base Offset only; the shift and range check happen in the private setValue.
           setValue(pm_ItemIdentifier.Offset, pm_De, value)

       End Sub

       Public Sub setValue(ByVal pm_ItemIdentifier As StringHdTl, _
                           ByVal value As String)

           餅("setValue")

           ' String values are not stored as given. The header item's 沍 converts na of the string
           ' first, and the object it returns is what gets stored.
           setValue(pm_ItemIdentifier.Offset, _
                    -1, _
                    getItemBase(CType(pm_ItemIdentifier, IdentifierHdTl)).沍(na(value)))

       End Sub

       Public Sub setValue(ByVal pm_ItemIdentifier As StringBdEd, _
                           ByVal value As String)

           餅("setValue")

           setValue(pm_ItemIdentifier, De, value)

       End Sub

       Public Sub setValue(ByVal pm_ItemIdentifier As StringBdEd, _
                           ByVal pm_De As Integer, _
                           ByVal value As String)

           餅("setValue")

           ' The converting item is found with Offset + Coefficient × pm_De, while the private
           ' setValue finds the target with BodyV or EBodyV. They are the same item only when
           ' Coefficient equals the shift for that range.
           setValue(pm_ItemIdentifier.Offset, _
                    pm_De, _
                    getItemBase(CType(pm_ItemIdentifier, IdentifierBdEd), pm_De).沍(na(value)))

       End Sub

       Public Sub setValue(ByVal pm_ItemIdentifier As BooleanHdTl, _
                           ByVal value As WrpBoolean)

           餅("setValue")

           ' Header and tail Boolean items, with -1 ignored as the row index.
           setValue(pm_ItemIdentifier.Offset, -1, value)

       End Sub

       Public Sub setValue(ByVal pm_ItemIdentifier As BooleanBdEd, _
                           ByVal value As WrpBoolean)

           餅("setValue")

           setValue(pm_ItemIdentifier, De, value)

       End Sub

       Public Sub setValue(ByVal pm_ItemIdentifier As BooleanBdEd, _
                           ByVal pm_De As Integer, _
                           ByVal value As WrpBoolean)

           餅("setValue")

           setValue(pm_ItemIdentifier.Offset, pm_De, value)

       End Sub

       Public Sub setValue(ByVal pm_ItemIdentifier As ObjectHdTl, _
                           ByVal value As Object)

           餅("setValue")

           ' Object values are stored without conversion or type check.
           setValue(pm_ItemIdentifier.Offset, -1, value)

       End Sub

       Public Sub setValue(ByVal pm_ItemIdentifier As ObjectBdEd, _
                           ByVal value As Object)

           餅("setValue")

           setValue(pm_ItemIdentifier, De, value)

       End Sub

       Public Sub setValue(ByVal pm_ItemIdentifier As ObjectBdEd, _
                           ByVal pm_De As Integer, _
                           ByVal value As Object)

           餅("setValue")

           setValue(pm_ItemIdentifier.Offset, pm_De, value)

       End Sub

       Private Sub setValue(ByVal pm_Px As Integer, _
                            ByVal pm_De As Integer, _
                            ByVal pm_Value As Object)

           ' Range check and row shift, repeated in the readers and writers below. With BodyPx 10,
           ' EBodyPx 40 and BodyV 3, offset 11 with De 2 gives 17, which is accepted; De 10 gives
           ' 41, outside the body range, and throws. Header positions below BodyPx and tail
           ' positions from TailPx up to PrpC are used unshifted, and anything at PrpC or beyond
           ' throws.
           If pm_Px < BodyPx Then
               ' ヘッダ部項目の場合

           ElseIf pm_Px < EBodyPx Then
               ' ボディ部項目の場合

               ' 位置情報を設定
               pm_Px = pm_Px + (BodyV * pm_De)

               ' D に正しい D 値が設定されているかチェック
               If pm_Px < BodyPx OrElse _
                  EBodyPx <= pm_Px Then
                   ' A row index that pushes the position below BodyPx or to EBodyPx and beyond,
                   ' including a negative one, ends here.
                   Throw New WorkFrameException("｢パラメタの誤り (setValue)｣")
               End If

           ElseIf pm_Px < TailPx Then
               ' データ行末部項目の場合

               ' 位置情報を設定
               pm_Px = pm_Px + (EBodyV * pm_De)

               ' D に正しい D 値が設定されているかチェック
               If pm_Px < EBodyPx OrElse _
                  TailPx <= pm_Px Then
                   ' Row-end positions must stay between EBodyPx and TailPx after the EBodyV
                   ' shift.
                   Throw New WorkFrameException("｢パラメタの誤り (setValue)｣")
               End If

           ElseIf pm_Px < PrpC Then
               ' ファイル末部項目の場合

           Else
               ' それ以上の位置情報があればエラー
               Throw New WorkFrameException("｢パラメタの誤り (setValue)｣")

           End If

           ' Storing is left to the item's 速. Unlike pvBindDD and pvBindDP, nothing here touches
           ' status, Incoherent, TpStr or 枕.
           Dim W項 As ItemBase : W項 = Me.nb(pm_Px)
           W項.速(pm_Value)

       End Sub


#End Region

#Region " DD "
       ' -------------------------------------------------------------------------------------------------
       ' サブルーチン名  : DD サブルーチン
       ' -------------------------------------------------------------------------------------------------
       ' サブルーチン機能: DB アイテムの値を項目に設定する
       ' -------------------------------------------------------------------------------------------------
       Public Sub DD(ByVal pm_ItemIdentifier As DecimalHdTl, _
                     ByVal pm_DBItem As String)

           餅("DD")

           ' The DD overloads without pm_ErrID use 6 as the error status and an empty status
           ' string.
           pvBindDD(pm_ItemIdentifier.Offset, -1, pm_DBItem, 6, String.Empty)

       End Sub

       Public Sub DD(ByVal pm_ItemIdentifier As DecimalBdEd, _
                     ByVal pm_De As Integer, _
                     ByVal pm_DBItem As String)

           餅("DD")

           ' Body items pass the caller's row index, which pvBindDD shifts by BodyV or EBodyV and
           ' range-checks.
           pvBindDD(pm_ItemIdentifier.Offset, pm_De, pm_DBItem, 6, String.Empty)

       End Sub

       Public Sub DD(ByVal pm_ItemIdentifier As IntegerHdTl, _
                     ByVal pm_DBItem As String)

           餅("DD")

           pvBindDD(pm_ItemIdentifier.Offset, -1, pm_DBItem, 6, String.Empty)

       End Sub

       Public Sub DD(ByVal pm_ItemIdentifier As IntegerBdEd, _
                     ByVal pm_De As Integer, _
                     ByVal pm_DBItem As String)

           餅("DD")

           pvBindDD(pm_ItemIdentifier.Offset, pm_De, pm_DBItem, 6, String.Empty)

       End Sub

       Public Sub DD(ByVal pm_ItemIdentifier As StringHdTl, _
                     ByVal pm_DBItem As String)

           餅("DD")

           pvBindDD(pm_ItemIdentifier.Offset, -1, pm_DBItem, 6, String.Empty)

       End Sub

       Public Sub DD(ByVal pm_ItemIdentifier As StringBdEd, _
                     ByVal pm_De As Integer, _
                     ByVal pm_DBItem As String)

           餅("DD")

           pvBindDD(pm_ItemIdentifier.Offset, pm_De, pm_DBItem, 6, String.Empty)

       End Sub

       Public Sub DD(ByVal pm_ItemIdentifier As DecimalHdTl, _
                     ByVal pm_DBItem As String, _
                     ByVal pm_ErrID As Short)

           餅("DD")

           ' The ErrID overloads pass the caller's status number. pvBindDD gives it to 肝 only on
           ' the unflagged path, and the flagged path uses its own numbers instead.
           pvBindDD(pm_ItemIdentifier.Offset, -1, pm_DBItem, pm_ErrID, String.Empty)

       End Sub

       Public Sub DD(ByVal pm_ItemIdentifier As DecimalBdEd, _
                     ByVal pm_De As Integer, _
                     ByVal pm_DBItem As String, _
                     ByVal pm_ErrID As Short)

           餅("DD")

           pvBindDD(pm_ItemIdentifier.Offset, pm_De, pm_DBItem, pm_ErrID, String.Empty)

       End Sub

       Public Sub DD(ByVal pm_ItemIdentifier As IntegerHdTl, _
                     ByVal pm_DBItem As String, _
                     ByVal pm_ErrID As Short)

           餅("DD")

           pvBindDD(pm_ItemIdentifier.Offset, -1, pm_DBItem, pm_ErrID, String.Empty)

       End Sub

       Public Sub DD(ByVal pm_ItemIdentifier As IntegerBdEd, _
                     ByVal pm_De As Integer, _
                     ByVal pm_DBItem As String, _
                     ByVal pm_ErrID As Short)

           餅("DD")

           pvBindDD(pm_ItemIdentifier.Offset, pm_De, pm_DBItem, pm_ErrID, String.Empty)

       End Sub

       Public Sub DD(ByVal pm_ItemIdentifier As StringHdTl, _
                     ByVal pm_DBItem As String, _
                     ByVal pm_ErrID As Short)

           餅("DD")

           pvBindDD(pm_ItemIdentifier.Offset, -1, pm_DBItem, pm_ErrID, String.Empty)

       End Sub

       Public Sub DD(ByVal pm_ItemIdentifier As StringBdEd, _
                     ByVal pm_De As Integer, _
                     ByVal pm_DBItem As String, _
                     ByVal pm_ErrID As Short)

           餅("DD")

           pvBindDD(pm_ItemIdentifier.Offset, pm_De, pm_DBItem, pm_ErrID, String.Empty)

       End Sub
#End Region

#Region " pvBindDD "
       ' -------------------------------------------------------------------------------------------------
       ' サブルーチン名  : pvBindDD サブルーチン
       ' -------------------------------------------------------------------------------------------------
       ' サブルーチン機能: 値設定処理
       ' -------------------------------------------------------------------------------------------------
       ' 引数            : pm_Px As Integer
       '                     設定を行う項目の位置情報
       '                   pm_De As Integer
       '                     設定を行う D インデックス
       '                   pm_DBItem As String
       '                     DB アイテムを指定
       '                   pm_ErrID As Short
       '                     設定する項目のステータス
       '                   pm_Status As String
       '                     項目のステータスを表す
       ' -------------------------------------------------------------------------------------------------
       Private Sub pvBindDD(ByVal pm_Px As Integer, _
                            ByVal pm_De As Integer, _
                            ByVal pm_DBItem As String, _
                            ByVal pm_ErrID As Short, _
                            ByVal pm_Status As String)

           ' Rejected while 呰 is set; the message names the Init hook method as the place where DD
           ' may not be used.
           If 呰 Then
               Throw New WorkFrameException("｢Init フックメソッドの中なので使用できません (DD)｣")
           End If

           ' A Nothing database string throws here, whereas pvBindDP turns Nothing into
           ' String.Empty and carries on.
           If pm_DBItem Is Nothing Then
               Throw New WorkFrameException("｢パラメタ '設定文字列' の誤り (DD)｣")
           End If

           Dim WDe As Integer
           Dim W項 As ItemBase
           Dim W設定値 As String
           ' WB marks header and tail positions. The flagged status block below uses it to treat
           ' such items singly, with no row loop.
           Dim WB As Boolean = False

           ' 位置情報をチェック
           If pm_Px < BodyPx Then
               ' ヘッダ部項目の場合

               WB = True

           ElseIf pm_Px < EBodyPx Then
               ' ボディ部項目の場合

               ' 位置情報を設定
               pm_Px = pm_Px + (BodyV * pm_De)

               ' D に正しい D 値が設定されているかチェック
               If pm_Px < BodyPx OrElse _
                  EBodyPx <= pm_Px Then
                   ' Same bounds as the private setValue, with DD in the message.
                   Throw New WorkFrameException("｢パラメタの誤り (DD)｣")
               End If

           ElseIf pm_Px < TailPx Then
               ' データ行末部項目の場合

               ' 位置情報を設定
               pm_Px = pm_Px + (EBodyV * pm_De)

               ' D に正しい D 値が設定されているかチェック
               If pm_Px < EBodyPx OrElse _
                  TailPx <= pm_Px Then
                   Throw New WorkFrameException("｢パラメタの誤り (DD)｣")
               End If

           ElseIf pm_Px < PrpC Then
               ' ファイル末部項目の場合

               WB = True

           Else
               ' それ以上の位置情報があればエラー
               Throw New WorkFrameException("｢パラメタの誤り (DD)｣")

           End If

           枕 = True

           ' 枕 is True from just above until the end of the method, where it is set to False
           ' rather than restored, unlike pvBindDP, which puts back the value it found.
           W項 = nb(pm_Px)

           ' The item's 殕 turns the database string into the text the rest of the method works on.
           W設定値 = W項.殕(pm_DBItem)

           Dim W設定後 As Object

           ' 数値文字列に対する小数点の挿入
           If W項.樌() AndAlso 們 AndAlso DOPL.謹(流) = "1"c Then
               Dim Wp小数点 As Integer
               Wp小数点 = DOPL.馬(W項.FormatChr, ".")
               If 0 < Wp小数点 Then
                   ' For MaxLength 7, a 4-character FormatChr and 3 reported for the point, the
                   ' split position is (7 - 4) + 3 = 6. pvGetSD computes the same kind of position
                   ' from the 杲 width rather than MaxLength.
                   Wp小数点 = (W項.MaxLength - W項.FormatChr.Length) + Wp小数点
                   If (W設定値 IsNot Nothing) AndAlso _
                      (W設定値.Trim().Length <> 0) Then
                       ' Nothing or all-blank text is left alone, so an empty database field gets
                       ' no inserted point.
                       W設定値 = DOPL.麦(W設定値, Wp小数点) & "." & DOPL.假(W設定値, Wp小数点 + 1)
                   End If
               End If
           End If

           ' Chooses the conversion. Under the same 們 and 流 condition, an item with a non-empty
           ' FormatChr and 款 set is converted by 柩. Every other item goes through 赱, gets 棡 copied
           ' from 梃, and passes pvExecWrp when 俐 is set.
           If 們 AndAlso DOPL.謹(流) = "1"c AndAlso _
              (W項.FormatChr IsNot Nothing) AndAlso (W項.FormatChr.Length <> 0) AndAlso _
              W項.款 Then

               W設定後 = W項.柩(W設定値)

           Else
               ' 整形
               W設定後 = W項.赱(W設定値)
               W項.棡 = W項.梃

               If 俐 Then
                   W設定後 = Me.pvExecWrp(W項, W設定後)
               End If

           End If


           ' Flagged status path. Every DD overload in this file passes String.Empty as pm_Status,
           ' so from those callers none of the "1" to "5" cases match. The else sides therefore
           ' run: 肝(6) on a change, a trailing 9 in GetCLs cleared, 餓 restored, and 瑛(512) on
           ' items that get the update.
           If 們 AndAlso DOPL.謹(流) = "1"c Then

               Dim W明細項 As ItemBase
               Dim W行末項 As ItemBase

               ' Status "1" forces 肝(2). Otherwise 肝(6) is applied only when 猫 reports that the
               ' new value differs from cuVal or StatusC is not already 6. This comparison must
               ' run before cuVal is overwritten further down.
               If pm_Status.Equals("1") Then
                   W項.肝(2)

               ElseIf (Not W項.猫(W項.cuVal, W設定後)) OrElse _
                      (W項.StatusC <> 6) Then
                   ' 既にセットされている値と異なる場合のみ
                   W項.肝(6)
               End If

               ' Status "2" writes 9 through SetCLs. Otherwise, a GetCLs value ending in 9 is
               ' reset to 0; for example, 19 Mod 10 = 9, so 19 becomes 0, while 12 is left alone.
               If pm_Status.Equals("2") Then
                   ' 再チェックフラグをONにする
                   SetCLs(pm_Px, 9)
               ElseIf GetCLs(pm_Px) Mod 10 = 9 Then
                   SetCLs(pm_Px, 0)
               End If

               ' Status "3" subtracts 500 from a non-negative 餓, and any other status adds it back
               ' to a negative one. Starting from 120, status "3" gives -380. A second "3" leaves
               ' -380 because the test needs 餓 >= 0, and a later call with another status returns
               ' it to 120.
               If pm_Status.Equals("3") Then
                   If W項.餓 >= 0 Then
                       W項.餓 -= 500
                   End If
               ElseIf W項.餓 < 0 Then
                   W項.餓 += 500
               End If

               ' Status "4" records this position in 猯.
               If pm_Status.Equals("4") Then
                   猯 = pm_Px
               End If

               ' Items with TypeA 86 skip the 瑛/噂 and 臉 updates below, and later the nl call.
               If W項.TypeA <> 86 Then
                   ' Header and tail items are updated singly. They get 瑛(512), or 噂(65023) when
                   ' the status is "5", then 臉 with True unless the status is "5", then kl(4).
                   If WB Then

                       If Not pm_Status.Equals("5") Then
                           W項.瑛(512)
                       Else
                           W項.噂(65023)
                       End If

                       Me.臉(pm_Px, Not pm_Status.Equals("5"))
                       Me.kl(4)

                   ElseIf DOPL.型(流, 8) = "1"c Then
                       If Not pm_Status.Equals("5") Then
                           W項.瑛(512)
                       Else
                           W項.噂(65023)
                       End If
                       Me.臉(pm_Px, Not pm_Status.Equals("5"))

                   ElseIf pm_De = 0 Then

                       ' Row index 0 spreads the treatment to every row, since the start position
                       ' carries no shift. With position 11, BodyV 3 and MaxDe 2, the loop touches
                       ' 11, 14 and 17, and row-end items step by EBodyV up to MaxEDe. Any other
                       ' row index gets no such update.
                       WDe = 0
                       If pm_Px < EBodyPx Then
                           While WDe <= MaxDe
                               W明細項 = Me.nb(pm_Px + (WDe * BodyV))
                               If Not pm_Status.Equals("5") Then
                                   W明細項.瑛(512)
                               Else
                                   W明細項.噂(65023)
                               End If
                               Me.臉(pm_Px + (WDe * BodyV), Not pm_Status.Equals("5"))
                               WDe += 1
                           End While
                       ElseIf EBodyPx <= pm_Px Then
                           While WDe <= MaxEDe
                               W行末項 = Me.nb(pm_Px + (WDe * EBodyV))
                               If Not pm_Status.Equals("5") Then
                                   W行末項.瑛(512)
                               Else
                                   W行末項.噂(65023)
                               End If
                               Me.臉(pm_Px + (WDe * EBodyV), Not pm_Status.Equals("5"))
                               WDe += 1
                           End While
                       End If
                       ' kl(4) runs once after the whole loop, not once per row.
                       Me.kl(4)
                   End If

               End If

           ElseIf (Not W項.猫(W項.cuVal, W設定後)) OrElse _
                  (W項.StatusC <> pm_ErrID) Then

               ' Without the flag, the caller's pm_ErrID is applied through 肝 when the value
               ' changes or StatusC differs from it. An unchanged value whose status already
               ' matches is left alone.
               W項.肝(pm_ErrID)

           End If

           ' 項目への設定を行う
           W項.cuVal = W設定後
           ' The stored item is marked Incoherent; D項参照 is where this flag is cleared on a source
           ' item.
           W項.Incoherent = True

           ' tpStr にセットする
           W項.TpStr = W項.賺(W項.cuVal)

           ' nl is called for every item except TypeA 86, after TpStr has been rebuilt from the
           ' new cuVal through 賺.
           If W項.TypeA <> 86 Then
               nl(W項)
           End If

           枕 = False

           ' Every DD that reaches the end resets InitValStatus to 0.
           InitValStatus = 0

       End Sub
#End Region

#Region " DP "
       ' -------------------------------------------------------------------------------------------------
       ' サブルーチン名  : DP サブルーチン
       ' -------------------------------------------------------------------------------------------------
       ' サブルーチン機能: DB から読み込んだ値を項目に設定する
       ' -------------------------------------------------------------------------------------------------
       Public Sub DP(ByVal pm_ItemIdentifier As DecimalHdTl, _
                     ByVal pm_De As Integer, _
                     ByVal pm_DBItem As String)

           餅("DP")

           ' Header and tail DP overloads pass -1 as the row index, which the range check ignores
           ' for those positions.
           pvBindDP(pm_ItemIdentifier.Offset, -1, pm_DBItem)

       End Sub

       Public Sub DP(ByVal pm_ItemIdentifier As DecimalBdEd, _
                     ByVal pm_De As Integer, _
                     ByVal pm_DBItem As String)

           餅("DP")

           ' Body overloads pass the caller's row index on for the BodyV or EBodyV shift and range
           ' check.
           pvBindDP(pm_ItemIdentifier.Offset, pm_De, pm_DBItem)

       End Sub

       Public Sub DP(ByVal pm_ItemIdentifier As IntegerHdTl, _
                     ByVal pm_De As Integer, _
                     ByVal pm_DBItem As String)

           餅("DP")

           pvBindDP(pm_ItemIdentifier.Offset, -1, pm_DBItem)

       End Sub

       Public Sub DP(ByVal pm_ItemIdentifier As IntegerBdEd, _
                     ByVal pm_De As Integer, _
                     ByVal pm_DBItem As String)

           餅("DP")

           pvBindDP(pm_ItemIdentifier.Offset, pm_De, pm_DBItem)

       End Sub

       Public Sub DP(ByVal pm_ItemIdentifier As StringHdTl, _
                     ByVal pm_De As Integer, _
                     ByVal pm_DBItem As String)

           餅("DP")

           pvBindDP(pm_ItemIdentifier.Offset, -1, pm_DBItem)

       End Sub

       Public Sub DP(ByVal pm_ItemIdentifier As StringBdEd, _
                     ByVal pm_De As Integer, _
                     ByVal pm_DBItem As String)

           餅("DP")

           pvBindDP(pm_ItemIdentifier.Offset, pm_De, pm_DBItem)

       End Sub
#End Region

#Region " pvBindDP "
       ' -------------------------------------------------------------------------------------------------
       ' サブルーチン名  : pvBindDP サブルーチン
       ' -------------------------------------------------------------------------------------------------
       ' サブルーチン機能: DB から読み込んだ値を設定する
       ' -------------------------------------------------------------------------------------------------
       ' 引数            : pm_Px As Integer
       '                     設定を行う項目の位置情報
       '                   pm_De As Integer
       '                     設定を行う D インデックス
       '                   pm_DBItem As String
       '                     DB アイテムを指定
       ' -------------------------------------------------------------------------------------------------
       Private Sub pvBindDP(ByVal pm_Px As Integer, _
                            ByVal pm_De As Integer, _
                            ByVal pm_DBItem As String)

           ' Same Init-hook guard as pvBindDD, with DP in the message.
           If 呰 Then
               Throw New WorkFrameException("｢Init フックメソッドの中なので使用できません (DP)｣")
           End If

           ' Unlike pvBindDD, a Nothing string is accepted and treated as String.Empty.
           If pm_DBItem Is Nothing Then
               pm_DBItem = String.Empty
           End If

           Dim W項 As ItemBase

           ' 実行中フラグを保持して設定
           Dim W保持実行中フラグ As Boolean
           ' The current 枕 is saved and put back at the end, so a caller that already had 枕 set
           ' still has it set afterwards.
           W保持実行中フラグ = 枕
           枕 = True

           ' 位置情報をチェック
           If pm_Px < BodyPx Then
               ' ヘッダ部項目の場合

           ElseIf pm_Px < EBodyPx Then
               ' ボディ部項目の場合

               ' 位置情報を設定
               pm_Px = pm_Px + (BodyV * pm_De)

               ' D に正しい D 値が設定されているかチェック
               If pm_Px < BodyPx OrElse _
                  EBodyPx <= pm_Px Then
                   ' Same bounds as the private setValue, with DP in the message.
                   Throw New WorkFrameException("｢パラメタの誤り (DP)｣")
               End If

           ElseIf pm_Px < TailPx Then
               ' データ行末部項目の場合

               ' 位置情報を設定
               pm_Px = pm_Px + (EBodyV * pm_De)

               ' D に正しい D 値が設定されているかチェック
               If pm_Px < EBodyPx OrElse _
                  TailPx <= pm_Px Then
                   Throw New WorkFrameException("｢パラメタの誤り (DP)｣")
               End If

           ElseIf pm_Px < PrpC Then
               ' ファイル末部項目の場合

           Else
               ' それ以上の位置情報があればエラー
               Throw New WorkFrameException("｢パラメタの誤り (DP)｣")

           End If

           ' The database string goes straight to 赱, with none of the point insertion or 柩 path
           ' that pvBindDD has.
           W項 = Me.nb(pm_Px)

           Dim W設定値 As Object

           ' 整形
           W設定値 = W項.赱(pm_DBItem)
           W項.棡 = W項.梃

           If 俐 Then
               W設定値 = Me.pvExecWrp(W項, W設定値)
           End If

           ' The status becomes 6 unless the value is unchanged and StatusC is already 8; only in
           ' that case is the status kept.
           If (Not W項.猫(W項.cuVal, W設定値)) OrElse _
              (W項.StatusC <> 8) Then

               W項.肝(6)
           End If

           ' 獲 is cleared on every DP store.
           W項.獲 = 0

           ' 項目への設定を行う
           W項.cuVal = W設定値
           W項.Incoherent = True

           ' tpStr にセットする
           W項.TpStr = W項.賺(W項.cuVal)

           ' nl is skipped for TypeA 86 items, as in pvBindDD, and 枕 is then restored to the value
           ' saved on entry.
           If W項.TypeA <> 86 Then
               nl(W項)
           End If

           ' 実行前の状態に設定
           枕 = W保持実行中フラグ

       End Sub
#End Region

#Region " RD "
       ' -------------------------------------------------------------------------------------------------
       ' 関数名      : RD Functions
       ' -------------------------------------------------------------------------------------------------
       ' 関数の機能  : 項目の値を取得する
       ' -------------------------------------------------------------------------------------------------
       Public Function RD(ByVal pm_ItemIdentifier As IntegerHdTl) As Integer

           ' Header and tail reads pass -1, which the range check ignores for those positions.
           Return pvReadRDInteger(pm_ItemIdentifier.Offset, -1)
       End Function

       Public Function RD(ByVal pm_ItemIdentifier As IntegerHdTl, ByVal pm_De As Integer) As Integer

           ' The HdTl overloads that take pm_De pass it on; it only shifts the position if the
           ' offset lies in the body or row-end range.
           Return pvReadRDInteger(pm_ItemIdentifier.Offset, pm_De)
       End Function

       Public Function RD(ByVal pm_ItemIdentifier As IntegerBdEd, ByVal pm_De As Integer) As Integer

           ' Body overloads need an explicit row index, and no RD form falls back to the current
           ' De.
           Return pvReadRDInteger(pm_ItemIdentifier.Offset, pm_De)
       End Function

       Public Function RD(ByVal pm_ItemIdentifier As StringHdTl) As String

           Return pvReadRDString(pm_ItemIdentifier.Offset, -1)
       End Function

       Public Function RD(ByVal pm_ItemIdentifier As StringHdTl, ByVal pm_De As Integer) As String

           Return pvReadRDString(pm_ItemIdentifier.Offset, pm_De)
       End Function

       Public Function RD(ByVal pm_ItemIdentifier As StringBdEd, ByVal pm_De As Integer) As String

           Return pvReadRDString(pm_ItemIdentifier.Offset, pm_De)
       End Function

       Public Function RD(ByVal pm_ItemIdentifier As BooleanHdTl) As Boolean

           Return pvReadRDBoolean(pm_ItemIdentifier.Offset, -1)
       End Function

       Public Function RD(ByVal pm_ItemIdentifier As BooleanHdTl, ByVal pm_De As Integer) As Boolean

           Return pvReadRDBoolean(pm_ItemIdentifier.Offset, pm_De)
       End Function

       Public Function RD(ByVal pm_ItemIdentifier As BooleanBdEd, ByVal pm_De As Integer) As Boolean

           Return pvReadRDBoolean(pm_ItemIdentifier.Offset, pm_De)

       End Function

       Public Function RD(ByVal pm_ItemIdentifier As DecimalHdTl) As Decimal

           ' Decimal header reads also pass -1 as the row index.
           Return pvReadRDDecimal(pm_ItemIdentifier.Offset, -1)
       End Function

       Public Function RD(ByVal pm_ItemIdentifier As DecimalHdTl, ByVal pm_De As Integer) As Decimal

           Return pvReadRDDecimal(pm_ItemIdentifier.Offset, pm_De)
       End Function

       Public Function RD(ByVal pm_ItemIdentifier As DecimalBdEd, ByVal pm_De As Integer) As Decimal

           Return pvReadRDDecimal(pm_ItemIdentifier.Offset, pm_De)
       End Function
#End Region

#Region " pvReadRD "
       ' -------------------------------------------------------------------------------------------------
       ' 関数名      : pvReadRD 関数
       ' -------------------------------------------------------------------------------------------------
       ' 関数の機能  : 項目の値を取得する
       ' -------------------------------------------------------------------------------------------------
       ' 引数        : pm_Px As Integer
       '                 値を取得する項目の位置情報
       '               pm_De As Integer
       '                 取得を行う D インデックス
       ' 戻り値      : 項目の値
       ' -------------------------------------------------------------------------------------------------
       Private Function pvReadRDDecimal(ByVal pm_Px As Integer, ByVal pm_De As Integer) As Decimal

           ' 位置情報をチェック
           If pm_Px < BodyPx Then
               ' ヘッダ部項目の場合

           ElseIf pm_Px < EBodyPx Then
               ' ボディ部項目の場合

               ' 位置情報を設定
               pm_Px = pm_Px + (BodyV * pm_De)

               ' D に正しい D 値が設定されているかチェック
               If pm_Px < BodyPx OrElse _
                  EBodyPx <= pm_Px Then
                   ' Same bounds as the private setValue, with RD in the message.
                   Throw New WorkFrameException("｢パラメタの誤り (RD)｣")
               End If

           ElseIf pm_Px < TailPx Then
               ' データ行末部項目の場合

               ' 位置情報を設定
               pm_Px = pm_Px + (EBodyV * pm_De)

               ' D に正しい D 値が設定されているかチェック
               If pm_Px < EBodyPx OrElse _
                  TailPx <= pm_Px Then
                   Throw New WorkFrameException("｢パラメタの誤り (RD)｣")
               End If

           ElseIf pm_Px < PrpC Then
               ' ファイル末部項目の場合

           Else
               ' それ以上の位置情報があればエラー
               Throw New WorkFrameException("｢パラメタの誤り (RD)｣")

           End If

           Dim W値 As Decimal
           Dim W項 As ItemBase = nb(pm_Px)

           ' When the item's 南 reports true the result is Decimal.Zero. Otherwise cuVal must be a
           ' WrpDecimal, as CType raises InvalidCastException for another type.
           If W項.南(W項.cuVal) Then
               W値 = Decimal.Zero
           Else
               W値 = CType(W項.cuVal, WrpDecimal).DecimalV
           End If

           Return W値
       End Function

       Private Function pvReadRDInteger(ByVal pm_Px As Integer, ByVal pm_De As Integer) As Integer

           ' 位置情報をチェック
           If pm_Px < BodyPx Then
               ' ヘッダ部項目の場合

           ElseIf pm_Px < EBodyPx Then
               ' ボディ部項目の場合

               ' 位置情報を設定
               pm_Px = pm_Px + (BodyV * pm_De)

               ' D に正しい D 値が設定されているかチェック
               If pm_Px < BodyPx OrElse _
                  EBodyPx <= pm_Px Then
                   ' Same bounds check as pvReadRDDecimal.
                   Throw New WorkFrameException("｢パラメタの誤り (RD)｣")
               End If

           ElseIf pm_Px < TailPx Then
               ' データ行末部項目の場合

               ' 位置情報を設定
               pm_Px = pm_Px + (EBodyV * pm_De)

               ' D に正しい D 値が設定されているかチェック
               If pm_Px < EBodyPx OrElse _
                  TailPx <= pm_Px Then
                   Throw New WorkFrameException("｢パラメタの誤り (RD)｣")
               End If

           ElseIf pm_Px < PrpC Then
               ' ファイル末部項目の場合

           Else
               ' それ以上の位置情報があればエラー
               Throw New WorkFrameException("｢パラメタの誤り (RD)｣")

           End If

           Dim W値 As Integer
           Dim W項 As ItemBase = nb(pm_Px)

           ' An item whose 南 reports true reads as 0; otherwise cuVal is cast to WrpInteger.
           If W項.南(W項.cuVal) Then
               W値 = 0
           Else
               W値 = CType(W項.cuVal, WrpInteger).intValue()
           End If

           Return W値
       End Function

       Private Function pvReadRDString(ByVal pm_Px As Integer, ByVal pm_De As Integer) As String

           ' 位置情報をチェック
           If pm_Px < BodyPx Then
               ' ヘッダ部項目の場合

           ElseIf pm_Px < EBodyPx Then
               ' ボディ部項目の場合

               ' 位置情報を設定
               pm_Px = pm_Px + (BodyV * pm_De)

               ' D に正しい D 値が設定されているかチェック
               If pm_Px < BodyPx OrElse _
                  EBodyPx <= pm_Px Then
                   Throw New WorkFrameException("｢パラメタの誤り (RD)｣")
               End If

           ElseIf pm_Px < TailPx Then
               ' データ行末部項目の場合

               ' 位置情報を設定
               pm_Px = pm_Px + (EBodyV * pm_De)

               ' D に正しい D 値が設定されているかチェック
               If pm_Px < EBodyPx OrElse _
                  TailPx <= pm_Px Then
                   Throw New WorkFrameException("｢パラメタの誤り (RD)｣")
               End If

           ElseIf pm_Px < PrpC Then
               ' ファイル末部項目の場合

           Else
               ' それ以上の位置情報があればエラー
               Throw New WorkFrameException("｢パラメタの誤り (RD)｣")

           End If

           Dim W値 As String
           Dim WLen As Integer
           Dim W項 As ItemBase = nb(pm_Px)

           ' The width comes from the 晧 entry of 溜 at index 有(pm_Px), and a 0 there falls back to
           ' the item's MaxLength.
           If 溜(有(pm_Px)).晧 = 0 Then
               WLen = W項.MaxLength
           Else
               WLen = 溜(有(pm_Px)).晧
           End If

           ' Date items always come back as eight characters. They are eight spaces when 南 reports
           ' true or IsDateString rejects the text; otherwise the date is given in yyyyMMdd, which
           ' is also eight characters. WLen plays no part for dates.
           If W項.栢 = 3 Then
               ' 日付である場合

               If W項.南(W項.cuVal) Then
                   W値 = "        "
               ElseIf Not IsDateString(CStr(W項.cuVal)) Then
                   W値 = "        "
               Else
                   W値 = DOPL.尚(CVDate(CStr(W項.cuVal)), "yyyyMMdd")
               End If

           ElseIf W項.南(W項.cuVal) Then
               ' An empty non-date item reads as the blank string DOPL.儖 builds from a space and
               ' WLen.
               W値 = DOPL.儖(" "c, WLen)
           Else
               ' 日付でない場合

               Dim W_tmp As String
               W_tmp = CStr(W項.cuVal)
               ' Padding is measured with LenWid, not Length, and text already at or over WLen is
               ' returned as is, never cut. With WLen 6 and a value of width 2, 堪 = 1 puts four
               ' spaces in front, and any other 堪 puts four spaces after.
               If W項.堪 = 1 Then
                   ' 既存桁数 < 項目幅 の場合右詰め(先頭を空白埋めして返す)
                   If LenWid(W_tmp) < WLen Then
                       W値 = DOPL.儖(" "c, WLen - LenWid(W_tmp)) & CStr(W項.cuVal)
                   Else
                       W値 = CStr(W項.cuVal)
                   End If
               ElseIf LenWid(W_tmp) < WLen Then
                   ' 既存桁数 < 項目幅 の場合左詰め(末尾を空白埋めして返す)
                   W値 = CStr(W項.cuVal) & DOPL.儖(" "c, WLen - LenWid(W_tmp))
               Else
                   W値 = CStr(W項.cuVal)
               End If

           End If

           Return W値
       End Function

       Private Function pvReadRDBoolean(ByVal pm_Px As Integer, ByVal pm_De As Integer) As Boolean

           ' 位置情報をチェック
           If pm_Px < BodyPx Then
               ' ヘッダ部項目の場合

           ElseIf pm_Px < EBodyPx Then
               ' ボディ部項目の場合

               ' 位置情報を設定
               pm_Px = pm_Px + (BodyV * pm_De)

               ' D に正しい D 値が設定されているかチェック
               If pm_Px < BodyPx OrElse _
                  EBodyPx <= pm_Px Then
                   Throw New WorkFrameException("｢パラメタの誤り (RD)｣")
               End If

           ElseIf pm_Px < TailPx Then
               ' データ行末部項目の場合

               ' 位置情報を設定
               pm_Px = pm_Px + (EBodyV * pm_De)

               ' D に正しい D 値が設定されているかチェック
               If pm_Px < EBodyPx OrElse _
                  TailPx <= pm_Px Then
                   Throw New WorkFrameException("｢パラメタの誤り (RD)｣")
               End If

           ElseIf pm_Px < PrpC Then
               ' ファイル末部項目の場合

           Else
               ' それ以上の位置情報があればエラー
               Throw New WorkFrameException("｢パラメタの誤り (RD)｣")

           End If

           Dim W値 As Boolean
           Dim W項 As ItemBase = nb(pm_Px)

           ' An item whose 南 reports true reads as False; otherwise cuVal is cast to WrpBoolean.
           If W項.南(W項.cuVal) Then
               W値 = False
           Else
               W値 = CType(W項.cuVal, WrpBoolean).booleanValue()
           End If

           Return W値
       End Function

#End Region

#Region " SD メソッド"
       ' -------------------------------------------------------------------------------------------------
       ' メソッド名      : SD Functions
       ' -------------------------------------------------------------------------------------------------
       ' メソッドの機能  : 項目の値を DB アイテム用の文字列として取得する
       ' -------------------------------------------------------------------------------------------------
       Public Sub SD(ByVal pm_ItemIdentifier As DecimalHdTl, _
                     ByRef pm_DBItem As String)

           ' SD returns its result through the ByRef pm_DBItem, replacing whatever the caller
           ' passed in.
           pm_DBItem = pvGetSD(pm_ItemIdentifier.Offset, -1)

       End Sub


       Public Sub SD(ByVal pm_ItemIdentifier As DecimalBdEd, _
                     ByVal pm_De As Integer, _
                     ByRef pm_DBItem As String)

           ' Body items need an explicit row index, which pvGetSD shifts and range-checks.
           pm_DBItem = pvGetSD(pm_ItemIdentifier.Offset, pm_De)

       End Sub

       Public Sub SD(ByVal pm_ItemIdentifier As IntegerHdTl, _
                     ByRef pm_DBItem As String)

           pm_DBItem = pvGetSD(pm_ItemIdentifier.Offset, -1)

       End Sub

       Public Sub SD(ByVal pm_ItemIdentifier As IntegerBdEd, _
                     ByVal pm_De As Integer, _
                     ByRef pm_DBItem As String)

           pm_DBItem = pvGetSD(pm_ItemIdentifier.Offset, pm_De)

       End Sub

       Public Sub SD(ByVal pm_ItemIdentifier As StringHdTl, _
                     ByRef pm_DBItem As String)

           pm_DBItem = pvGetSD(pm_ItemIdentifier.Offset, -1)

       End Sub

       Public Sub SD(ByVal pm_ItemIdentifier As StringBdEd, _
                     ByVal pm_De As Integer, _
                     ByRef pm_DBItem As String)

           pm_DBItem = pvGetSD(pm_ItemIdentifier.Offset, pm_De)

       End Sub
#End Region

#Region " pvGetSD "
       ' -------------------------------------------------------------------------------------------------
       ' 関数名      : pvGetSD 関数
       ' -------------------------------------------------------------------------------------------------
       ' 関数の機能  : SDの文字列の生成を行う
       ' -------------------------------------------------------------------------------------------------
       ' 引数        : pm_Px As Integer
       '                 対象項目の位置情報
       '               pm_De As Integer
       '                 対象の D インデックス
       ' 戻値        : 項目幅に整形した文字列
       ' -------------------------------------------------------------------------------------------------
       Private Function pvGetSD(ByVal pm_Px As Integer, ByVal pm_De As Integer) As String

           ' 位置情報をチェック
           If pm_Px < BodyPx Then
               ' ヘッダ部項目の場合

           ElseIf pm_Px < EBodyPx Then
               ' ボディ部項目の場合

               ' 位置情報を設定
               pm_Px = pm_Px + (BodyV * pm_De)

               ' D に正しい D 値が設定されているかチェック
               If pm_Px < BodyPx OrElse _
                  EBodyPx <= pm_Px Then
                   ' Same bounds as the private setValue, with SD in the message.
                   Throw New WorkFrameException("｢パラメタの誤り (SD)｣")
               End If

           ElseIf pm_Px < TailPx Then
               ' データ行末部項目の場合

               ' 位置情報を設定
               pm_Px = pm_Px + (EBodyV * pm_De)

               ' D に正しい D 値が設定されているかチェック
               If pm_Px < EBodyPx OrElse _
                  TailPx <= pm_Px Then
                   Throw New WorkFrameException("｢パラメタの誤り (SD)｣")
               End If

           ElseIf pm_Px < PrpC Then
               ' ファイル末部項目の場合

           Else
               ' それ以上の位置情報があればエラー
               Throw New WorkFrameException("｢パラメタの誤り (SD)｣")

           End If

           Dim W項目幅 As Integer
           Dim WSD値 As String
           ' The width used throughout is the 杲 entry of 溜 at 有(pm_Px), with no MaxLength
           ' fallback. pvReadRDString reads 晧 instead, so RD and SD can pad the same item to
           ' different widths.
           Dim W項 As ItemBase = nb(pm_Px)

           ' 項目幅の取得
           W項目幅 = 溜(有(pm_Px)).杲

           ' Under the 們 and 流 condition, date text is stripped by RemoveControl and padded on the
           ' right to the width; otherwise it is reformatted with 日付書式.
           If W項.栢 = 3 Then
               ' 日付である場合

               If 們 AndAlso DOPL.謹(流) = "1"c Then

                   If W項.南(W項.cuVal) Then
                       ' KeyInOkClass 77 pads with full-width spaces, one per two width units, so
                       ' a width of 10 gives 5 of them. Every other class pads with one half-width
                       ' space per unit.
                       If W項.KeyInOkClass = 77 Then
                           WSD値 = DOPL.儖("　"c, W項目幅 \ 2)
                       Else
                           WSD値 = DOPL.儖(" "c, W項目幅)
                       End If
                   Else
                       ' For example, "12:30" becomes "1230", and a width of 6 adds two trailing
                       ' spaces. Text already at or over the width is returned uncut.
                       Dim W_tmp As String = RemoveControl(CStr(W項.cuVal))
                       If W_tmp.Length < W項目幅 Then
                           WSD値 = W_tmp & DOPL.儖(" "c, W項目幅 - W_tmp.Length)
                       Else
                           WSD値 = W_tmp
                       End If
                   End If

               ElseIf W項.南(W項.cuVal) Then
                   If W項.KeyInOkClass = 77 Then
                       WSD値 = DOPL.儖("　"c, W項目幅 \ 2)
                   Else
                       WSD値 = DOPL.儖(" "c, W項目幅)
                   End If
               ElseIf (DOPL.謹(CStr(W項.cuVal)) = " "c) OrElse Not IsDateString(CStr(W項.cuVal)) Then
                   WSD値 = CStr(W項.cuVal)
               ElseIf (W項.堪 = 1) AndAlso (W項目幅 > 10) Then
                   ' 日付書式 is ten characters, so with 堪 = 1 and width 14 four spaces go in front. A
                   ' width of 10 or less gets the bare formatted date.
                   WSD値 = DOPL.儖(" "c, W項目幅 - 10) & DOPL.尚(CVDate(CStr(W項.cuVal)), 日付書式)
               Else
                   WSD値 = DOPL.尚(CVDate(CStr(W項.cuVal)), 日付書式)
               End If

           ElseIf W項.栢 = 7 Then
               ' 日時である場合

               If 們 AndAlso DOPL.謹(流) = "1"c Then
                   ' Date-time items are handled only under the 們 and 流 condition, in the same way
                   ' as dates there; in every other case SD throws.
                   If W項.南(W項.cuVal) Then
                       If W項.KeyInOkClass = 77 Then
                           WSD値 = DOPL.儖("　"c, W項目幅 \ 2)
                       Else
                           WSD値 = DOPL.儖(" "c, W項目幅)
                       End If
                   Else
                       Dim W_tmp As String = RemoveControl(CStr(W項.cuVal))
                       If W_tmp.Length < W項目幅 Then
                           WSD値 = W_tmp & DOPL.儖(" "c, W項目幅 - W_tmp.Length)
                       Else
                           WSD値 = W_tmp
                       End If
                   End If
               Else
                   Throw New WorkFrameException("82940,SdString")
               End If

           ElseIf W項.楙() Then
               ' Boolean の場合

               If CType(W項.cuVal, WrpBoolean).booleanValue() Then
                   ' Booleans become "1" or "0" whatever the width.
                   WSD値 = "1"
               Else
                   WSD値 = "0"
               End If

           Else

               Dim WOneStr As String
               Dim Wp小数点 As Integer
               Dim W数字形式 As String
               Dim WFixedStr As String

               ' The numeric-string path splits on 能. With 能, the value is padded to the width,
               ' and this throws when 們 is set; without it, the value is formatted into a
               ' fixed-digit string.
               If W項.樌() Then
                   ' 数値文字列の場合

                   If W項.能() AndAlso 們 Then
                       Throw New WorkFrameException("82950,SdString")
                   End If

                   If W項.能() Then
                       If W項.南(W項.cuVal) Then
                           ' An empty value is accepted only for right-aligned items with
                           ' MaxLength over 1, and becomes a zero padded on the left, so width 5
                           ' gives four spaces and "0". Other empty items throw.
                           If W項.堪 = 1 AndAlso W項.MaxLength > 1 Then
                               WSD値 = DOPL.儖(" "c, W項目幅 - 1) & "0"
                           Else
                               Throw New WorkFrameException("82960,SdString")
                           End If

                       ElseIf W項.堪 = 1 Then
                           ' 右詰

                           If W項.權() Then
                               ' 整数である場合

                               WOneStr = DOPL.冩(CType(W項.cuVal, WrpInteger).intValue())
                               ' KeyInOkClass 77 compares the digit count with half the width and
                               ' pads with full-width spaces. With width 8 and value 123 that is 4
                               ' - 3 = 1 full-width space before "123".
                               If W項.KeyInOkClass = 77 Then
                                   If DOPL.冩(CType(W項.cuVal, WrpInteger).intValue()).Length < (W項目幅 \ 2) Then
                                       WSD値 = DOPL.儖("　"c, (W項目幅 \ 2) - DOPL.冩(CType(W項.cuVal, WrpInteger).intValue()).Length) & WOneStr
                                   Else
                                       WSD値 = WOneStr
                                   End If
                               ElseIf (W項.KeyInOkClass = 78) OrElse (W項.KeyInOkClass = 86) Then
                                   ' Classes 78 and 86 measure with LenWid, and other classes use
                                   ' Length. With width 8 and value 123 in another class, 8 - 3 =
                                   ' 5 spaces go in front.
                                   If LenWid(DOPL.冩(CType(W項.cuVal, WrpInteger).intValue())) < W項目幅 Then
                                       WSD値 = DOPL.儖(" "c, W項目幅 - LenWid(DOPL.冩(CType(W項.cuVal, WrpInteger).intValue()))) & WOneStr
                                   Else
                                       WSD値 = WOneStr
                                   End If
                               ElseIf DOPL.冩(CType(W項.cuVal, WrpInteger).intValue()).Length < W項目幅 Then
                                   WSD値 = DOPL.儖(" "c, W項目幅 - DOPL.冩(CType(W項.cuVal, WrpInteger).intValue()).Length) & WOneStr
                               Else
                                   WSD値 = WOneStr
                               End If

                           ElseIf W項.槊() Then
                               ' 小数である場合

                               WOneStr = CType(W項.cuVal, WrpDecimal).toString()
                               If W項.KeyInOkClass = 77 Then
                                   ' Decimals use the wrapper's toString text and the same three
                                   ' padding rules as integers.
                                   If CType(W項.cuVal, WrpDecimal).toString().Length < (W項目幅 \ 2) Then
                                       WSD値 = DOPL.儖("　"c, (W項目幅 \ 2) - CType(W項.cuVal, WrpDecimal).toString().Length) & WOneStr
                                   Else
                                       WSD値 = WOneStr
                                   End If
                               ElseIf (W項.KeyInOkClass = 78) OrElse (W項.KeyInOkClass = 86) Then
                                   If LenWid(CType(W項.cuVal, WrpDecimal).toString()) < W項目幅 Then
                                       WSD値 = DOPL.儖(" "c, W項目幅 - LenWid(CType(W項.cuVal, WrpDecimal).toString())) & WOneStr
                                   Else
                                       WSD値 = WOneStr
                                   End If
                               ElseIf CType(W項.cuVal, WrpDecimal).toString().Length < W項目幅 Then
                                   WSD値 = DOPL.儖(" "c, W項目幅 - CType(W項.cuVal, WrpDecimal).toString().Length) & WOneStr
                               Else
                                   WSD値 = WOneStr
                               End If
                           Else
                               ' A right-aligned item whose 權 and 槊 are both false throws. The
                               ' left-aligned branch below returns String.Empty in that case
                               ' instead.
                               Throw New WorkFrameException("82970,SdString")
                           End If

                       ElseIf W項.權() Then
                           ' 左詰で整数である場合

                           WOneStr = DOPL.冩(CType(W項.cuVal, WrpInteger).intValue())
                           If W項.KeyInOkClass = 77 Then
                               If DOPL.冩(CType(W項.cuVal, WrpInteger).intValue()).Length < (W項目幅 \ 2) Then
                                   ' Left-aligned values put the same padding after the text
                                   ' instead of in front.
                                   WSD値 = WOneStr & DOPL.儖("　"c, (W項目幅 \ 2) - DOPL.冩(CType(W項.cuVal, WrpInteger).intValue()).Length)
                               Else
                                   WSD値 = WOneStr
                               End If
                           ElseIf (W項.KeyInOkClass = 78) OrElse (W項.KeyInOkClass = 86) Then
                               If LenWid(DOPL.冩(CType(W項.cuVal, WrpInteger).intValue())) < W項目幅 Then
                                   WSD値 = WOneStr & DOPL.儖(" "c, W項目幅 - LenWid(DOPL.冩(CType(W項.cuVal, WrpInteger).intValue())))
                               Else
                                   WSD値 = WOneStr
                               End If
                           ElseIf DOPL.冩(CType(W項.cuVal, WrpInteger).intValue()).Length < W項目幅 Then
                               WSD値 = WOneStr & DOPL.儖(" "c, W項目幅 - DOPL.冩(CType(W項.cuVal, WrpInteger).intValue()).Length)
                           Else
                               WSD値 = WOneStr
                           End If

                       ElseIf W項.槊() Then
                           ' 左詰で小数である場合

                           WOneStr = CType(W項.cuVal, WrpDecimal).toString()
                           If W項.KeyInOkClass = 77 Then
                               If CType(W項.cuVal, WrpDecimal).toString().Length < (W項目幅 \ 2) Then
                                   WSD値 = WOneStr & DOPL.儖("　"c, (W項目幅 \ 2) - CType(W項.cuVal, WrpDecimal).toString().Length)
                               Else
                                   WSD値 = WOneStr
                               End If
                           ElseIf (W項.KeyInOkClass = 78) OrElse (W項.KeyInOkClass = 86) Then
                               If LenWid(CType(W項.cuVal, WrpDecimal).toString()) < W項目幅 Then
                                   WSD値 = WOneStr & DOPL.儖(" "c, W項目幅 - LenWid(CType(W項.cuVal, WrpDecimal).toString()))
                               Else
                                   WSD値 = WOneStr
                               End If
                           ElseIf CType(W項.cuVal, WrpDecimal).toString().Length < W項目幅 Then
                               WSD値 = WOneStr & DOPL.儖(" "c, W項目幅 - CType(W項.cuVal, WrpDecimal).toString().Length)
                           Else
                               WSD値 = WOneStr
                           End If
                       Else
                           WSD値 = String.Empty
                       End If

                   ElseIf W項.南(W項.cuVal) Then
                       If W項.KeyInOkClass = 77 Then
                           WSD値 = DOPL.儖("　"c, W項目幅 \ 2)
                       Else
                           WSD値 = DOPL.儖(" "c, W項目幅)
                       End If
                   Else

                       ' 数値文字列転送時の format を取得
                       Wp小数点 = DOPL.馬(W項.FormatChr, ".")

                       If 0 < Wp小数点 Then
                           Wp小数点 = (W項目幅 - W項.FormatChr.Length) + Wp小数点

                           If W項.權() Then
                               ' The pattern has Wp小数点 zeros, a point and width - Wp小数点 zeros,
                               ' then a negative section after a minus that is one digit shorter
                               ' in front. Width 6 and Wp小数点 5 give "00000.0;-0000.0".
                               W数字形式 = FormatAndRound(CType(W項.cuVal, WrpInteger).intValue(), _
                                                          DOPL.儖("0"c, Wp小数点) & "." & _
                                                          DOPL.儖("0"c, W項目幅 - Wp小数点) & _
                                                          ";-" & _
                                                          DOPL.儖("0"c, Wp小数点 - 1) & "." & _
                                                          DOPL.儖("0"c, W項目幅 - Wp小数点))

                           Else
                               W数字形式 = FormatAndRound(CType(W項.cuVal, WrpDecimal), _
                                                          DOPL.儖("0"c, Wp小数点) & "." & _
                                                          DOPL.儖("0"c, W項目幅 - Wp小数点) & _
                                                          ";-" & _
                                                          DOPL.儖("0"c, Wp小数点 - 1) & "." & _
                                                          DOPL.儖("0"c, W項目幅 - Wp小数点))

                           End If

                           ' The formatted text is rejoined from the piece DOPL.麦 returns for
                           ' Wp小数点 and the piece DOPL.假 returns from Wp小数点 + 2, passing over
                           ' position Wp小数点 + 1, where the pattern puts the point. DOPL.年 is then
                           ' applied to the result.
                           WSD値 = DOPL.年(DOPL.麦(W数字形式, Wp小数点) & DOPL.假(W数字形式, Wp小数点 + 2))
                       ElseIf W項.權() Then
                           ' Without a point in FormatChr, the pattern is width zeros, then "; -"
                           ' and width - 1 zeros, so width 5 gives "00000; -0000".
                           WSD値 = DOPL.年(FormatAndRound(CType(W項.cuVal, WrpInteger).intValue(), _
                                                          DOPL.儖("0"c, W項目幅) & "; -" & _
                                                          DOPL.儖("0"c, W項目幅 - 1)))
                       Else
                           WSD値 = DOPL.年(FormatAndRound(CType(W項.cuVal, WrpDecimal), _
                                                          DOPL.儖("0"c, W項目幅) & "; -" & _
                                                          DOPL.儖("0"c, W項目幅 - 1)))
                       End If
                   End If

               ElseIf 們 AndAlso DOPL.謹(流) = "1"c Then
                   ' 文字列転送時の項目値整形

                   If W項.南(W項.cuVal) Then
                       ' ヌル値である場合

                       If W項.KeyInOkClass = 77 Then
                           ' On the flagged string path, classes 78 and 86 measure with LenWid, 77
                           ' pads with full-width spaces to half the width, and other classes pad
                           ' by Length. The unflagged path further down has no 78/86 case.
                           WSD値 = DOPL.儖("　"c, W項目幅 \ 2)
                       Else
                           WSD値 = DOPL.儖(" "c, W項目幅)
                       End If

                   ElseIf W項.堪 = 1 Then
                       ' 右詰である場合

                       WFixedStr = CStr(W項.cuVal)
                       If W項.KeyInOkClass = 77 Then
                           If CStr(W項.cuVal).Length < (W項目幅 \ 2) Then
                               ' Right-aligned class 77 text: width 8 and a 3-character value give
                               ' one full-width space in front.
                               WSD値 = DOPL.儖("　"c, (W項目幅 \ 2) - CStr(W項.cuVal).Length) & WFixedStr
                           Else
                               WSD値 = WFixedStr
                           End If
                       ElseIf (W項.KeyInOkClass = 78) OrElse (W項.KeyInOkClass = 86) Then
                           If LenWid(CStr(W項.cuVal)) < W項目幅 Then
                               WSD値 = DOPL.儖(" "c, W項目幅 - LenWid(CStr(W項.cuVal))) & WFixedStr
                           Else
                               WSD値 = WFixedStr
                           End If
                       ElseIf CStr(W項.cuVal).Length < W項目幅 Then
                           WSD値 = DOPL.儖(" "c, W項目幅 - CStr(W項.cuVal).Length) & WFixedStr
                       Else
                           WSD値 = WFixedStr
                       End If

                   Else
                       ' 右詰でない場合

                       WFixedStr = CStr(W項.cuVal)
                       If W項.KeyInOkClass = 77 Then
                           If CStr(W項.cuVal).Length < (W項目幅 \ 2) Then
                               WSD値 = WFixedStr & DOPL.儖("　"c, (W項目幅 \ 2) - CStr(W項.cuVal).Length)
                           Else
                               WSD値 = WFixedStr
                           End If
                       ElseIf (W項.KeyInOkClass = 78) OrElse (W項.KeyInOkClass = 86) Then
                           If LenWid(CStr(W項.cuVal)) < W項目幅 Then
                               ' Left-aligned 78/86 text gets trailing spaces counted by LenWid.
                               WSD値 = WFixedStr & DOPL.儖(" "c, W項目幅 - LenWid(CStr(W項.cuVal)))
                           Else
                               WSD値 = WFixedStr
                           End If
                       ElseIf CStr(W項.cuVal).Length < W項目幅 Then
                           WSD値 = WFixedStr & DOPL.儖(" "c, W項目幅 - CStr(W項.cuVal).Length)
                       Else
                           WSD値 = WFixedStr
                       End If
                   End If

               ElseIf W項.南(W項.cuVal) Then
                   ' ヌル値である場合

                   If W項.KeyInOkClass = 77 Then
                       WSD値 = DOPL.儖("　"c, W項目幅 \ 2)
                   Else
                       WSD値 = DOPL.儖(" "c, W項目幅)
                   End If

               ElseIf W項.堪 = 1 Then
                   ' 右詰である場合

                   WFixedStr = CStr(W項.cuVal)
                   ' On the unflagged string path, class 77 still pads with full-width spaces to
                   ' half the width. Every other class pads to the full width by character count,
                   ' in front when 堪 is 1 and after otherwise.
                   If W項.KeyInOkClass = 77 Then
                       If WFixedStr.Length < (W項目幅 \ 2) Then
                           WSD値 = DOPL.儖("　"c, (W項目幅 \ 2) - CStr(W項.cuVal).Length) & WFixedStr
                       Else
                           WSD値 = WFixedStr
                       End If
                   ElseIf WFixedStr.Length < W項目幅 Then
                       WSD値 = DOPL.儖(" "c, W項目幅 - CStr(W項.cuVal).Length) & WFixedStr
                   Else
                       WSD値 = WFixedStr
                   End If

               Else
                   ' 右詰でない場合

                   WFixedStr = CStr(W項.cuVal)
                   If W項.KeyInOkClass = 77 Then
                       If WFixedStr.Length < (W項目幅 \ 2) Then
                           WSD値 = WFixedStr & DOPL.儖("　"c, (W項目幅 \ 2) - WFixedStr.Length)
                       Else
                           WSD値 = WFixedStr
                       End If
                   ElseIf WFixedStr.Length < W項目幅 Then
                       WSD値 = WFixedStr & DOPL.儖(" "c, W項目幅 - WFixedStr.Length)
                   Else
                       WSD値 = WFixedStr
                   End If
               End If

           End If

           ' Every branch above either assigns WSD値 or throws, so a returned value always comes
           ' from one of them.
           Return WSD値
       End Function

       ''' <summary>
       ''' Drops each '/', '-', '.', ':' and null character and keeps all others in order. pvGetSD
       ''' uses it on date and date-time text before padding.
       ''' </summary>
       Friend Shared Function RemoveControl(ByVal pm_Str As String) As String
           Dim W文字列 As String
           Dim Widx As Integer

           W文字列 = String.Empty
           ' The loop passes positions 1 to Length to DOPL.型, and an empty string skips it and
           ' returns String.Empty.
           For Widx = 1 To pm_Str.Length()
               Dim w文字 As Char = DOPL.型(pm_Str, Widx)
               Select Case w文字
                   ' For example, "12:30.5" gives "12305".
                   Case "/"c, "-"c, "."c, ":"c, ControlChars.NullChar
                       Continue For
                   Case Else
                       W文字列 = W文字列 & w文字
               End Select
           Next

           Return W文字列
       End Function
#End Region

#Region " vL取得 "
       ' -------------------------------------------------------------------------------------------------
       ' 関数            : vL メソッド
       ' -------------------------------------------------------------------------------------------------
       ' 関数の機能      : 値の取得を行う
       ' -------------------------------------------------------------------------------------------------
       ' 引数            : pm_ItemIdentifier
       '                     取得を行う項目を表すインスタンス
       ' 戻り値          : 項目の値
       ' -------------------------------------------------------------------------------------------------

       Public Function vL(ByVal pm_ItemIdentifier As DecimalHdTl) As WrpDecimal

           Dim W値 As WrpDecimal

           ' vL reads cuVal exactly as getValue does, but its body overloads always take an
           ' explicit row index, and its String overloads do not replace Nothing.
           W値 = DirectCast(nb(pm_ItemIdentifier.Offset).cuVal, WrpDecimal)

           Return W値
       End Function

       Public Function vL(ByVal pm_ItemIdentifier As DecimalBdEd, ByVal pm_De As Integer) As WrpDecimal

           Dim W値 As WrpDecimal

           ' Row position Offset + Coefficient × pm_De, with no range check.
           W値 = DirectCast(nb(pm_ItemIdentifier.Offset + (pm_ItemIdentifier.Coefficient * pm_De)).cuVal, WrpDecimal)

           Return W値
       End Function

       Public Function vL(ByVal pm_ItemIdentifier As IntegerHdTl) As WrpInteger

           Dim W値 As WrpInteger

           W値 = DirectCast(nb(pm_ItemIdentifier.Offset).cuVal, WrpInteger)

           Return W値
       End Function

       Public Function vL(ByVal pm_ItemIdentifier As IntegerBdEd, ByVal pm_De As Integer) As WrpInteger

           Dim W値 As WrpInteger

           W値 = DirectCast(nb(pm_ItemIdentifier.Offset + (pm_ItemIdentifier.Coefficient * pm_De)).cuVal, WrpInteger)

           Return W値
       End Function


       Public Function vL(ByVal pm_ItemIdentifier As StringHdTl) As String

           Dim W値 As String

           Dim Wキャスト結果 As String

           ' CStr of a Nothing cuVal leaves Nothing, which is returned as is, unlike getValue's
           ' String.Empty.
           Wキャスト結果 = CStr(nb(pm_ItemIdentifier.Offset).cuVal)
           W値 = Wキャスト結果

           Return W値
       End Function

       Public Function vL(ByVal pm_ItemIdentifier As StringBdEd, ByVal pm_De As Integer) As String

           Dim W値 As String

           Dim Wキャスト結果 As String

           Wキャスト結果 = CStr(nb(pm_ItemIdentifier.Offset + (pm_ItemIdentifier.Coefficient * pm_De)).cuVal)
           W値 = Wキャスト結果

           Return W値
       End Function

       Public Function vL(ByVal pm_ItemIdentifier As BooleanHdTl) As WrpBoolean

           Dim W値 As WrpBoolean

           W値 = DirectCast(nb(pm_ItemIdentifier.Offset).cuVal, WrpBoolean)

           Return W値
       End Function

       Public Function vL(ByVal pm_ItemIdentifier As BooleanBdEd, ByVal pm_De As Integer) As WrpBoolean

           Dim W値 As WrpBoolean

           W値 = DirectCast(nb(pm_ItemIdentifier.Offset + (pm_ItemIdentifier.Coefficient * pm_De)).cuVal, WrpBoolean)

           Return W値
       End Function

       Public Function vL(ByVal pm_ItemIdentifier As ObjectHdTl) As Object

           Dim W値 As Object

           W値 = nb(pm_ItemIdentifier.Offset).cuVal

           Return W値
       End Function

       Public Function vL(ByVal pm_ItemIdentifier As ObjectBdEd, ByVal pm_De As Integer) As Object

           Dim W値 As Object

           W値 = nb(pm_ItemIdentifier.Offset + (pm_ItemIdentifier.Coefficient * pm_De)).cuVal

           Return W値
       End Function

#End Region

#Region " MsgBox "
       ''' <summary>
       ''' Defaults to an OK-only box titled with MyTitle.
       ''' </summary>
       Public Function MsgBox(ByVal pm_Message As String) As MsgBoxResult
           Dim WResult As MsgBoxResult

           ' パラメタ指定
           WResult = MsgBox(pm_Message, MsgBoxStyle.OkOnly, MyTitle)

           Return WResult
       End Function

       Public Function MsgBox(ByVal pm_Message As String, _
                              ByVal pm_MsgStyle As MsgBoxStyle) As MsgBoxResult

           Dim WResult As MsgBoxResult

           ' パラメタ指定
           WResult = MsgBox(pm_Message, pm_MsgStyle, MyTitle)

           ' Style given by the caller, title taken from MyTitle.
           Return WResult
       End Function

       Public Function MsgBox(ByVal pm_Message As String, _
                              ByVal pm_MsgStyle As MsgBoxStyle, _
                              ByVal pm_MsgTitle As String) As MsgBoxResult

           ' A Nothing or zero-length title both become String.Empty. With no myForm the box is
           ' shown through 蔡, with the style passed as an Integer; otherwise 猾 shows it with
           ' myForm as the owner window, and either result is converted to MsgBoxResult.
           Dim WResult As MsgBoxResult

           餅("MsgBox")

           ' 引渡しパラメタチェック
           If (pm_MsgTitle Is Nothing) OrElse (pm_MsgTitle.Length() = 0) Then
               ' タイトルがヌル値であれば変換を行う
               pm_MsgTitle = String.Empty
           End If

           ' MsgBoxの実行
           If (myForm Is Nothing) Then
               ' ウィンドウハンドル無しでの表示
               WResult = CType(蔡(pm_Message, CInt(pm_MsgStyle), pm_MsgTitle), MsgBoxResult)
           Else
               ' ウィンドウハンドルを指定しての表示
               WResult = 猾(CType(myForm, IWin32Window), pm_Message, pm_MsgStyle, pm_MsgTitle)
           End If

           Return WResult
       End Function
#End Region

#Region " MessageBoxShow "
       Public Function MessageBoxShow(ByVal pm_Message As String) As DialogResult

           ' The MsgBoxResult is cast straight to DialogResult. The two enumerations share numeric
           ' values for OK, Cancel, Abort, Retry, Ignore, Yes and No, so the cast keeps the
           ' meaning.
           Dim WResult As DialogResult

           餅("MsgBox")

           ' MsgBox呼び出し
           WResult = CType(MsgBox(pm_Message, MsgBoxStyle.OkOnly, MyTitle), DialogResult)

           Return WResult
       End Function

       Public Function MessageBoxShow(ByVal pm_Message As String, _
                                      ByVal pm_MsgTitle As String) As DialogResult

           Dim WResult As DialogResult

           餅("MessageBoxShow")

           ' MsgBox呼び出し
           WResult = CType(MsgBox(pm_Message, MsgBoxStyle.OkOnly, pm_MsgTitle), DialogResult)

           Return WResult
       End Function

       Public Function MessageBoxShow(ByVal pm_Message As String, _
                                      ByVal pm_MsgTitle As String, _
                                      ByVal pm_Buttons As MessageBoxButtons) As DialogResult

           ' MessageBoxButtons values are reused as MsgBoxStyle values because they are
           ' numerically equal; YesNo, for example, is 4 in both.
           Dim WResult As DialogResult

           餅("MessageBoxShow")

           ' MsgBox呼び出し
           WResult = CType(MsgBox(pm_Message, CType(pm_Buttons, MsgBoxStyle), pm_MsgTitle), DialogResult)

           Return WResult
       End Function

       Public Function MessageBoxShow(ByVal pm_Message As String, _
                                      ByVal pm_MsgTitle As String, _
                                      ByVal pm_Buttons As MessageBoxButtons, _
                                      ByVal pm_Icon As MessageBoxIcon) As DialogResult

           ' Button and icon values are added into one MsgBoxStyle. Their bits do not overlap, so
           ' the sum works like a bitwise OR: YesNo 4 plus Question 32 gives 36.
           Dim WResult As DialogResult

           餅("MessageBoxShow")

           ' MsgBox呼び出し
           WResult = CType(MsgBox(pm_Message, CType(CInt(pm_Buttons) + CInt(pm_Icon), MsgBoxStyle), pm_MsgTitle), DialogResult)

           Return WResult
       End Function

       Public Function MessageBoxShow(ByVal pm_Message As String, _
                                      ByVal pm_MsgTitle As String, _
                                      ByVal pm_Buttons As MessageBoxButtons, _
                                      ByVal pm_Icon As MessageBoxIcon, _
                                      ByVal pm_DefaultButton As MessageBoxDefaultButton) As DialogResult

           ' The default-button value is added as well, so YesNo 4, Question 32 and Button2 256
           ' give 292.
           Dim WResult As DialogResult

           餅("MessageBoxShow")

           ' MsgBox呼び出し
           WResult = CType(MsgBox(pm_Message, CType(CInt(pm_Buttons) + CInt(pm_Icon) + CInt(pm_DefaultButton), MsgBoxStyle), pm_MsgTitle), DialogResult)

           Return WResult
       End Function

       Public Function MessageBoxShow(ByVal pm_Message As String, _
                                      ByVal pm_MsgTitle As String, _
                                      ByVal pm_Buttons As MessageBoxButtons, _
                                      ByVal pm_Icon As MessageBoxIcon, _
                                      ByVal pm_DefaultButton As MessageBoxDefaultButton, _
                                      ByVal pm_Option As MessageBoxOptions) As DialogResult

           ' The MessageBoxOptions value is added on top, and the resulting integer is handed to
           ' MsgBox as a MsgBoxStyle without further checking.
           Dim WResult As DialogResult

           餅("MessageBoxShow")

           ' MsgBox呼び出し
           WResult = CType(MsgBox(pm_Message, CType(CInt(pm_Buttons) + CInt(pm_Icon) + CInt(pm_DefaultButton) + CInt(pm_Option), MsgBoxStyle), pm_MsgTitle), DialogResult)

           Return WResult
       End Function
#End Region

#Region "FormatAndRound"

       ' --------------------------------------------------------------------------------------------
       ' Function: FormatAndRound
       ' --------------------------------------------------------------------------------------------
       ' Shared メソッドの機能
       '     数値をフォーマットする
       ' --------------------------------------------------------------------------------------------
       Public Shared Function FormatAndRound(ByVal pm_Decimal As Decimal, ByVal pm_FormatChr As String) As String

           Dim WStr As String

           ' A Nothing or all-blank pattern falls back to Decimal.ToString(). Otherwise the
           ' decimal's ToString() text and the pattern go to DOPL.笑.
           If (pm_FormatChr Is Nothing) OrElse (pm_FormatChr.Trim().Length() = 0) Then
               WStr = pm_Decimal.ToString()
           Else
               WStr = DOPL.笑(pm_Decimal.ToString(), pm_FormatChr)
           End If

           Return WStr
       End Function

       Public Shared Function FormatAndRound(ByVal pm_WrpDecimal As WrpDecimal, ByVal pm_FormatChr As String) As String

           Dim WStr As String

           ' A Nothing wrapper yields Nothing rather than an empty string.
           If (pm_WrpDecimal Is Nothing) Then
               WStr = Nothing
           ElseIf (pm_FormatChr Is Nothing) OrElse (pm_FormatChr.Trim().Length() = 0) Then
               WStr = pm_WrpDecimal.toString()
           Else
               WStr = DOPL.笑(pm_WrpDecimal.toString(), pm_FormatChr)
           End If

           Return WStr
       End Function

       Public Shared Function FormatAndRound(ByVal pm_Integer As Integer, ByVal pm_FormatChr As String) As String
           Dim WStr As String

           If (pm_FormatChr Is Nothing) OrElse (pm_FormatChr.Trim().Length() = 0) Then
               ' A blank pattern gives DOPL.冩 of the integer; otherwise DOPL.樟 applies the
               ' pattern.
               WStr = DOPL.冩(pm_Integer)
           Else
               WStr = DOPL.樟(pm_Integer, pm_FormatChr)
           End If

           Return WStr
       End Function

       Public Shared Function FormatAndRound(ByVal pm_WrpInteger As WrpInteger, ByVal pm_FormatChr As String) As String
           Dim WStr As String

           ' Same Nothing handling as the WrpDecimal overload, with intValue passed to DOPL.樟.
           If (pm_WrpInteger Is Nothing) Then
               WStr = Nothing
           ElseIf (pm_FormatChr Is Nothing) OrElse (pm_FormatChr.Trim().Length() = 0) Then
               WStr = pm_WrpInteger.toString()
           Else
               WStr = DOPL.樟(pm_WrpInteger.intValue(), pm_FormatChr)
           End If

           Return WStr
       End Function
#End Region

#Region " Build メソッド "
       ''' <summary>
       ''' Builds a solution in Debug with devenv and returns its log. The steps run in order: check
       ''' the extension, find devenv in the registry, locate the solution, check its header and
       ''' version against DOPL.收(), delete the old log, run devenv with /OUT into MyBinPath, and
       ''' parse the log. Each failure throws WorkFrameException.
       ''' </summary>
       Public Function Build(ByVal pm_SolutionFileName As String) As String()

           ' パラメタチェック
           If Not (pm_SolutionFileName.ToLower().EndsWith(".sln")) Then
               Throw New WorkFrameException("｢パラメタで指定されたファイル '" & pm_SolutionFileName & "' の拡張子が sln でありません｣")
           End If

           ' The extension test lower-cases the name first, so "App.SLN" passes as well as
           ' "App.sln".
           Dim WStr_Solution As String
           Dim Wバージョン As String
           Dim W項目値 As String

           Dim Wcfinp As DOPL.OpenedInputFile
           Dim WInstallPath As String

           Dim WResult As Boolean
           Dim WResultFile As String

           Dim WVsPath As String
           Dim WRegistryKey As String

           ' レジストリより Visual Studio のインストール先を取得
           If DOPL.收().StartsWith("V8.") Then
               ' Visual Studio 2005
               WVsPath = "SOFTWARE\Classes\CLSID\{1B2EEDD6-C203-4d04-BD59-78906E3E8AAB}\LocalServer32"

               ' The registry key is picked by whether DOPL.收() starts with "V8.". The key's
               ' default value, put through DOPL.悚, gives the devenv path, and a missing key falls
               ' back to a fixed install path.
               Dim WRegKey As Microsoft.Win32.RegistryKey
               WRegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(WVsPath, False)
               ' 取得できない場合は既定のパスを使用する
               If WRegKey Is Nothing Then
                   WInstallPath = "C:\Program Files\Microsoft Visual Studio 8\Common7\IDE\devenv.exe"
               Else
                   WInstallPath = DOPL.悚(CStr(WRegKey.GetValue("", Nothing)))
                   WRegKey.Close()
               End If
           Else
               ' Visual Studio .NET 2003
               WRegistryKey = "SOFTWARE\Classes\CLSID\{246C57AE-40DD-4d6b-9E8D-B0F5757BB2A8}\LocalServer32"

               Dim WRegKey As Microsoft.Win32.RegistryKey
               WRegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(WRegistryKey, False)
               ' 取得できない場合は既定のパスを使用する
               If WRegKey Is Nothing Then
                   WInstallPath = "C:\Program Files\Microsoft Visual Studio .NET 2003\Common7\IDE\devenv.exe"
               Else
                   WInstallPath = DOPL.悚(CStr(WRegKey.GetValue("", Nothing)))
                   WRegKey.Close()
               End If
           End If

           ' 指定されたソリューションファイルの正当性チェック
           ' ファイルが見つからないときは、バイナリパスからさかのぼる
           WStr_Solution = pm_SolutionFileName
           ' Only a name with no "\" is searched for. Starting at MyBinPath, each step tries
           ' folder & name and stops when DOPL.逼 accepts it; otherwise the folder is shortened
           ' through DOPL.麦 and DOPL.縅, and the search ends once it is 3 characters or fewer. If
           ' nothing is accepted, WStr_Solution keeps the last candidate tried.
           Dim Wbin As String
           If DOPL.馬(pm_SolutionFileName, "\") = 0 Then
               Wbin = MyBinPath
               While Wbin.Length() > 0
                   WStr_Solution = Wbin & pm_SolutionFileName
                   If DOPL.逼(WStr_Solution) Then
                       Exit While
                   End If
                   Wbin = DOPL.縅(DOPL.麦(Wbin, Wbin.Length - 1))
                   If Wbin.Length <= 3 Then
                       Wbin = String.Empty
                       Exit While
                   End If
               End While
           End If
           ' The open decides the outcome of the search above, and a Nothing from DOPL.弍 throws.
           Wcfinp = DOPL.弍(WStr_Solution)

           If Wcfinp Is Nothing Then
               Throw New WorkFrameException("｢パラメタで指定されたソリューションファイル '" & WStr_Solution & "' が存在しません｣")
           End If

           ' A single empty first line is skipped. A second empty line, like any line without the
           ' solution header, is rejected as the wrong format.
           W項目値 = DOPL.洄(Wcfinp)
           If (W項目値 IsNot Nothing) AndAlso (W項目値.Length() = 0) Then
               W項目値 = DOPL.洄(Wcfinp)
           End If

           If (W項目値 Is Nothing) OrElse _
              (Not (W項目値.StartsWith("Microsoft Visual Studio Solution File, Format Version "))) Then

               ' DOPL.絜 is called before throwing, as it is on the success path just below.
               DOPL.絜(Wcfinp) : Wcfinp = Nothing
               Throw New WorkFrameException("｢パラメタで指定されたソリューションファイル '" & WStr_Solution & "' の形式が誤っています｣")
           End If

           DOPL.絜(Wcfinp) : Wcfinp = Nothing

           ' The header prefix checked above is 54 characters, so 55 is the first position after
           ' it. The text from there is compared with "8.00" and "9.00".
           Wバージョン = DOPL.假(W項目値, 55)
           ' "8.00" is refused when DOPL.收() starts with "V8.", "9.00" is refused when it starts
           ' with "V7.", and any other version text throws.
           If Wバージョン.Equals("8.00") Then
               ' Visual Studio .NET 2003 のソリューション
               If DOPL.收().StartsWith("V8.") Then
                   Throw New WorkFrameException("｢パラメタで指定されたソリューションファイル '" & WStr_Solution & "' が Visual Studio 2005 のものではありません｣")
               End If
           ElseIf Wバージョン.Equals("9.00") Then
               ' Visual Studio 2005 のソリューション
               If DOPL.收().StartsWith("V7.") Then
                   Throw New WorkFrameException("｢パラメタで指定されたソリューションファイル '" & WStr_Solution & "' が Visual Studio 2003 のものではありません｣")
               End If
           Else
               Throw New WorkFrameException("｢パラメタで指定されたソリューションファイル '" & WStr_Solution & "' の形式が誤っています｣")
           End If

           ' ログファイルの削除
           WResultFile = DOPL.寬(MyBinPath & "Devenv.lo~")
           ' A non-Nothing result from DOPL.寬 is treated as a failure to remove the old log, so
           ' the build does not start.
           If WResultFile IsNot Nothing Then
               Throw New WorkFrameException("｢作業用ファイルの削除エラー (Build)｣")
           End If

           ' プロセス名の編集
           If Not (WInstallPath.ToLower().EndsWith(".exe")) Then
               ' ".exe" is appended when the registry value lacks it.
               WInstallPath &= ".exe"
           End If

           ' Devenv の呼び出し
           WResult = wexec(WInstallPath, "/OUT """ & MyBinPath & "Devenv.lo~"" /Build Debug """ & WStr_Solution & """")

           ' 対象ソリューションが開けない場合には、終了する
           If Not (gstr_Err Is Nothing) AndAlso _
              gstr_Err.Length() <> 0 Then
               ' gstr_Err is checked first because wexec sets it on any exception; a non-empty
               ' value reports that devenv could not be run, and the False-result check follows.
               Throw New WorkFrameException("｢Visual Studio の Devenv を呼び出すことができません (Build)｣")
           End If

           If WResult = False Then
               Throw New WorkFrameException("｢Visual Studio の Devenv でエラーが発生しました (Build)｣")
           End If

           ' Pending UI messages are pumped once more before the log is read.
           System.Windows.Forms.Application.DoEvents()

           ' The log path passed here is the same one given to devenv in /OUT.
           Return PIN_OP_Build(MyBinPath & "Devenv.lo~")

       End Function

       ''' <summary>
       ''' Reads the devenv log and keeps every non-blank line. Success is decided by whether any
       ''' line, with '=' and spaces trimmed from both ends, starts with one of the English or
       ''' Japanese build, rebuild or clean summary prefixes. If no such line exists this throws;
       ''' otherwise the kept lines come back as an array sized to their count.
       ''' </summary>
       Private Function PIN_OP_Build(ByVal pm_Filepath As String) As String()

           Dim WLogStr() As String
           Dim Wcfinp As DOPL.OpenedInputFile
           Dim WResultFile As String
           Dim WResult As Boolean = False
           Dim WWarningCount As Integer = 0

           Wcfinp = DOPL.弍(pm_Filepath)

           ' null チェック
           If Wcfinp Is Nothing Then
               Throw New WorkFrameException("｢ログファイルをオープンできません (Build)｣")
           End If

           ' The buffer starts with 1001 slots, indices 0 to 1000.
           WLogStr = New String(1000) {}

           Dim WResultBuf() As String
           Dim WLogNum As Integer = 0
           Dim WReadString As String
           Dim W行 As String
           Dim Widx As Integer

           ' ログファイル解析
           Do While Not (DOPL.濵(Wcfinp))
               WReadString = DOPL.洄(Wcfinp)

               ' Blank and Nothing lines are neither stored nor examined.
               If (WReadString Is Nothing) OrElse (WReadString.Trim().Length() = 0) Then
               Else
                   ' When the count passes the upper bound, the buffer is doubled with its
                   ' contents kept; at WLogNum 1001 it becomes 0 to 2002.
                   If WLogNum > UBound(WLogStr) Then
                       ReDim Preserve WLogStr(WLogNum * 2)
                   End If
                   WLogStr(WLogNum) = WReadString
                   WLogNum += 1

                   ' For example, "====== Build: 1 succeeded ======" becomes "Build: 1 succeeded",
                   ' which starts with "Build:".
                   W行 = WReadString.Trim(New Char() {"="c}).Trim()

                   If W行.StartsWith("Build:") OrElse _
                      W行.StartsWith("Rebuild:") OrElse _
                      W行.StartsWith("Clean:") Then

                       ' Any one summary line is enough to mark the build as run; warnings do not
                       ' change the result.
                       WResult = True

                       If DOPL.馬(W行, "警告 :") = 0 Then
                       ElseIf DOPL.馬(W行, "WARNING:") = 0 Then
                       End If

                   ElseIf W行.StartsWith("ビルド :") OrElse _
                          W行.StartsWith("すべてリビルド :") OrElse _
                          W行.StartsWith("消去 :") OrElse _
                          W行.StartsWith("ビルド:") OrElse _
                          W行.StartsWith("すべてリビルド:") OrElse _
                          W行.StartsWith("クリーン:") Then

                       WResult = True

                       If DOPL.馬(W行, "警告 :") = 0 AndAlso _
                          DOPL.馬(W行, "WARNING:") = 0 Then
                       ElseIf DOPL.馬(W行, "警告 :") = 0 AndAlso _
                          DOPL.馬(W行, "WARNING:") = 0 Then
                       End If

                   ElseIf W行.StartsWith("WARNING:") Then
                       ' 英語版
                       WWarningCount += 1
                   ElseIf W行.StartsWith("警告 :") OrElse _
                          DOPL.馬(W行, "warning") > 0 Then
                       ' 日本語版、及び、英語版のいくつかのメッセージ
                       WWarningCount += 1
                   End If
               End If
           Loop

           ' クローズ
           DOPL.絜(Wcfinp) : Wcfinp = Nothing

           ' Buildエラー
           If Not (WResult) Then
               ' A log with no summary line, including one with no non-blank lines at all, throws
               ' here.
               Throw New WorkFrameException("｢Visual Studio の Devenv でビルドエラーが発生しました (Build)｣")
           End If

           ' Log ファイルの削除
           WResultFile = DOPL.寬(MyBinPath & "Devenv.lo~")

           ' The kept lines are copied into an array exactly WLogNum long, dropping the unused
           ' tail of the buffer; 3 lines give indices 0 to 2.
           If WLogNum = 0 Then
               WResultBuf = Nothing
           Else

               ReDim WResultBuf(WLogNum - 1)

               For Widx = 0 To WLogNum - 1
                   WResultBuf(Widx) = WLogStr(Widx)
               Next

           End If

           Return WResultBuf

       End Function
#End Region

#Region " Shared Method "
       ' ---------------------------------------------------------------------------------------------------
       ' Function: wexec
       ' ---------------------------------------------------------------------------------------------------
       ' Routine Type   : Shared Function
       ' Return Value   : As Boolean
       '                    プロセス結果(True:終了 / False: Error)
       ' ---------------------------------------------------------------------------------------------------
       ' Purpose        : プロセス起動 （終了待ち）
       ' Argument       : WinExePath    As String
       '                    実行ファイル
       '                  commandString As String
       '                    パラメタ
       ' ---------------------------------------------------------------------------------------------------
       Private Shared Function wexec(ByVal WinExePath As String, _
                                     ByVal commandString As String) As Boolean

           ' Starts the program with the given arguments and blocks until it exits. It returns
           ' True on a clean run and False when a step throws, keeping the message in the shared
           ' gstr_Err.
           Dim proc As New System.Diagnostics.Process ' 変数の宣言

           proc.StartInfo.FileName = WinExePath     ' 実行ファイルを設定
           proc.StartInfo.Arguments = commandString ' 実行ファイルに渡す引数を設定

           Try
               proc.Start()           ' プロセスを開始する
               proc.WaitForExit()     ' プロセスが終了するまで待機
               ' Success clears gstr_Err, so a message from an earlier call is not seen by Build.
               gstr_Err = String.Empty
               wexec = True
           Catch x As Exception
               gstr_Err = ModifyMessage(x.Message)
               wexec = False
           End Try
           ' Pending UI messages are pumped ten times after the wait, whether the start succeeded
           ' or not.
           System.Windows.Forms.Application.DoEvents()
           System.Windows.Forms.Application.DoEvents()
           System.Windows.Forms.Application.DoEvents()
           System.Windows.Forms.Application.DoEvents()
           System.Windows.Forms.Application.DoEvents()
           System.Windows.Forms.Application.DoEvents()
           System.Windows.Forms.Application.DoEvents()
           System.Windows.Forms.Application.DoEvents()
           System.Windows.Forms.Application.DoEvents()
           System.Windows.Forms.Application.DoEvents()

           ' process close
           Try
               ' CloseMainWindow runs after the process has exited. An InvalidOperationException
               ' here keeps an earlier True result, while any other exception, or one after a
               ' failed start, records its message and returns False.
               proc.CloseMainWindow()
           Catch ex As Exception
               If TypeOf ex Is InvalidOperationException AndAlso wexec Then
                   wexec = True
               Else
                   gstr_Err = ModifyMessage(ex.Message)
                   wexec = False
               End If
           End Try

       End Function

       ' ---------------------------------------------------------------------------------------------------
       ' Function: ModifyMessage
       ' ---------------------------------------------------------------------------------------------------
       ' Purpose        : メッセージ末尾の改行を取り除く
       ' ---------------------------------------------------------------------------------------------------
       Private Shared Function ModifyMessage(ByVal pm_Message As String) As String

           Dim WMessage As String

           ' Checks DOPL.楚 before DOPL.捲 and passes Length - 2 or Length - 1 to DOPL.麦
           ' accordingly; other messages are returned unchanged.
           If pm_Message.EndsWith(DOPL.楚) Then
               WMessage = DOPL.麦(pm_Message, pm_Message.Length - 2)
           ElseIf pm_Message.EndsWith(DOPL.捲) Then
               WMessage = DOPL.麦(pm_Message, pm_Message.Length - 1)
           Else
               WMessage = pm_Message
           End If

           Return WMessage
       End Function
#End Region

   End Class
