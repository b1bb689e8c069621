' Holds the state of one item of the form object it is given (current and previous value, display
' text, status code, format, length and allowed input class) and converts between typed text and
' typed values. 踵 parses text into WrpInteger, WrpDecimal, WrpBoolean or string values.
' FormatNumber and the 蹂 overloads render values back into padded display text. Derivative and 哘
' store a new value, rebuild TpStr, call RefreshEditor and NotifyStatusChanged, and move StatusC.
' The owner 嚏 is fixed at construction and supplies mode flags, helpers and the RepItem found
' through CpPx, while derived classes hook in through the empty overridable members.
Option Explicit On

'''********************************************************************************************
''' <summary>
''' 機種固有処理を行うための抽象クラス
''' </summary>
'''********************************************************************************************
Public MustInherit Class ItemSuper
    ''' <summary>エディタの所属先の帳票</summary>
    Friend ReadOnly 嚏 As FormBase
    ''' <summary>
    ''' Written by 嚠 with every requested status, even when 喀 leaves StatusC as it was. RelCheckFunc
    ''' keeps it equal to StatusC, and 呶 and 咀 copy it between items.
    ''' </summary>
    Friend 嚔 As Short
    Friend 嚊 As Boolean
    ''' <summary>
    ''' A value of 1 makes FormatNumber and FormatCHelper pad in front, giving right-aligned text,
    ''' and cut from the left. Any other value pads behind. 踵 treats 0 here as the case in which a
    ''' leading space keeps date text unparsed.
    ''' </summary>
    Friend 嚀 As Short
    ''' <summary>
    ''' Item kind code tested by the predicates near the end of the class. 3 takes the date-style
    ''' paths in 踵 and FormatNumber, 7 a plain path, 10 Integer, 12 and 14 Decimal, 21 Boolean and
    ''' 31 list. Other values fall to the text handling.
    ''' </summary>
    Friend 嚆 As Short
    Friend 噪 As Short
    Friend 噬 As Integer
    Friend 嘯 As Short
    Friend 噤 As String = String.Empty
    Friend 噫 As Short
    Friend 嘸 As Boolean
    ''' <summary>
    ''' Accumulates the RPGCHANGE_ bits below. The MaxLength, KeyInOkClass and FormatChr setters OR
    ''' them in when a value really changes while 嚏.嫣 is False, and nothing in this class clears
    ''' them.
    ''' </summary>
    Friend 嘲 As Integer

    '!!プログラムによる変更のビット
    Friend Const RPGCHANGE_Value As Integer = 1
    ''' <summary>
    ''' Each constant is a distinct bit, so several changes can be recorded together in 嘲. For
    ''' example, a new format and a new length give 2 Or 4 = 6.
    ''' </summary>
    Friend Const RPGCHANGE_FORMATCHR As Integer = 2
    Friend Const RPGCHANGE_MaxLength As Integer = 4
    Friend Const RPGCHANGE_KeyInOkClass As Integer = 8

    ''' <summary>
    ''' Reset to 0 by SetInitialStatusX and 咼, and copied between items by 呶 and 咀.
    ''' </summary>
    Public Modified As Short
    ''' <summary>
    ''' Set True by every path here that changes the value, status or a flagged property. No method
    ''' assigns False, apart from 咀 copying its own flag onto another item.
    ''' </summary>
    Public Incoherent As Boolean
    ''' <summary>
    ''' Bit set changed through SetIFc (OR) and AndIFc (AND). Each result is narrowed back with
    ''' CShort, which throws if it leaves the Short range.
    ''' </summary>
    Public AutoEnter As Short
    Friend iImeMode As Short
    ''' <summary>
    ''' Item position, set only through 嗽 and exposed read-only as CpPx. Every RepItem lookup in
    ''' this class goes through 嚏.GetQxFromPx(CpPx), so 嗽 must have run first.
    ''' </summary>
    Private mvt_CPx As Integer
    Private mvt_MaxLength As Short
    Private mvt_KeyInOkClass As Short
    Private mvt_TypeA As Short
    ''' <summary>
    ''' 表示形式
    ''' </summary>
    Private mvt_FormatChr As String = String.Empty
    ''' <summary>
    ''' Stored as a Byte. SetCLs accepts only 0 to 100, so its CByte conversion cannot overflow.
    ''' </summary>
    Friend Palettes As Byte = 0
    ''' <summary>
    ''' Set True by SetCLs when Palettes really changes. Nothing here resets it.
    ''' </summary>
    Friend 嗷 As Boolean = False

    ''' <summary>
    ''' KeyInOkClass is compared with these values. KEYIN_Minus is the one that makes 啖 report False
    ''' in every mode.
    ''' </summary>
    Friend Const KEYIN_None As Short = 0
    Friend Const KEYIN_Any As Short = 1
    Friend Const KEYIN_A As Short = 65
    Friend Const KEYIN_LowerA As Short = 97
    Friend Const KEYIN_K As Short = 75
    Friend Const KEYIN_LowerK As Short = 107
    Friend Const KEYIN_H As Short = 72
    Friend Const KEYIN_D As Short = 68
    Friend Const KEYIN_N As Short = 78
    Friend Const KEYIN_O As Short = 79
    Friend Const KEYIN_Minus As Short = 45
    Friend Const KEYIN_C As Short = 67
    Friend Const KEYIN_V As Short = 86
    Friend Const KEYIN_I As Short = 73
    Friend Const SUB_O As Short = 79
    Friend Const SUB_LowerO As Short = 111
    Friend Const SUB_K As Short = 75
    Friend Const SUB_L As Short = 76
    Friend Const SUB_R As Short = 82
    Friend Const SUB_LowerR As Short = 114
    Friend Const FLAG_ON As Integer = 1

    ''' <summary>
    ''' Current value: Nothing when empty, otherwise the string or wrapped object produced by 踵, 嚏.娉
    ''' or Derivative. It is compared with 唹 and rendered into TpStr.
    ''' </summary>
    Public cuVal As Object
    ''' <summary>
    ''' STATUS_Error is 2 and STATUS_DerivedError is -1. RelCheckFunc shifts 6..8 down to 3..5 and
    ''' back, Derivative sets 7, and 哘 sets 8.
    ''' </summary>
    Public StatusC As Short
    Public Const STATUS_Error As Short = 2
    Public Const STATUS_DerivedError As Short = -1
    ''' <summary>
    ''' 哘 saves the replaced cuVal here before storing the new one.
    ''' </summary>
    Public exVal As Object
    Public ExStatus As Short
    ''' <summary>
    ''' 哘 sets it to the previous ExStatus and 呶 sets it to -1. Derivative compares it with
    ''' ExStatus.
    ''' </summary>
    Friend 喙 As Short
    ''' <summary>
    ''' Four 2-bit in/out codes packed into one byte, with mode 1 in the top two bits and mode 4 in
    ''' the bottom two. 啌 and 啣 load it and GetInOutModeOfMode decodes it.
    ''' </summary>
    Friend 啝 As Integer
    ''' <summary>
    ''' Rebuilt with 蹂(cuVal) whenever Derivative or 哘 store a value. The parameterless 踵 parses it
    ''' back.
    ''' </summary>
    Public TpStr As String = String.Empty
    ''' <summary>
    ''' Concatenation of the DOPL.秡(PxNbr) entries registered by RelCheckFunc. 哘 empties it when a
    ''' new value is set.
    ''' </summary>
    Friend RelCheckList As String = String.Empty
    ''' <summary>
    ''' These equal the ModeOfDerivative values Derivative tests. Modes 2 and 4 need a derivation
    ''' origin, and mode 3 skips the cancel check and leaves 噬 untouched.
    ''' </summary>
    Friend Const CALLER_Derived As Integer = 1
    Friend Const CALLER_DerivedCCLC As Integer = 2
    Friend Const CALLER_DerivedRRLC As Integer = 4
    Friend Const CALLER_Furigana As Integer = 3
    Friend Const VALUE_TRUE As Boolean = True
    Friend Const VALUE_FALSE As Boolean = False
    Friend 咆 As Short = 0
    ''' <summary>
    ''' Written by 踵 on each parse. It holds 0 for empty, date and plain results, the scan state for
    ''' Integer and Decimal kinds, or the width trimmed off text. The scan states -1000 and -1001
    ''' are the AllowF values FormatNumber treats specially.
    ''' </summary>
    Friend 咐 As Short
    ''' <summary>
    ''' This field and the next are recomputed by setupFormatChr, but only for kinds 10, 12 and 14
    ''' while 嚏.嫺 is set.
    ''' </summary>
    Friend _decimalSeparatorInFormat As Boolean = False
    Friend _NumberOfOmitedCharacters As Integer = 0
    ''' <summary>
    ''' True when the format starts with a backslash. ReformatDecimal then puts a backslash in front
    ''' of its result.
    ''' </summary>
    Private _useSeparatorNotInFormat As Boolean = False

    ''' <summary>
    ''' The owner is fixed for the item's lifetime and used by almost every member, so a Nothing
    ''' owner fails at first use.
    ''' </summary>
    Friend Sub New(ByVal thisFormBase As FormBase)
        嚏 = thisFormBase
    End Sub

    ''' <summary>
    ''' 派生クラスからオーバーライドされる
    ''' </summary>
    Friend Overridable Sub NotifyStatusChanged()
    End Sub

    ''' <summary>
    ''' エディタに対するデータの反映 ( 派生クラスからオーバーライドされる )
    ''' </summary>
    Friend Overridable Sub RefreshEditor()
    End Sub

    ''' <summary>
    ''' 不整合状態にする( 派生クラスからオーバーライドされる )
    ''' </summary>
    Friend Overridable Sub 踝()
        Incoherent = True
    End Sub

    Friend Overridable Sub setCT1(ByVal pm_NewStatus As Short)
    End Sub

    ''' <summary>
    ''' The base version returns 0, the default of an unassigned Short.
    ''' </summary>
    Friend Overridable Function getCT1() As Short
        Dim Tempv As Short
        Return Tempv
    End Function

    ''' <summary>
    ''' SetCLs calls this with every accepted value, changed or not.
    ''' </summary>
    Friend Overridable Sub SetPalette(ByVal Palette As Integer)
    End Sub

    '******************************************************************************************
    '* 機能       アイテムのステータスを設定する
    '******************************************************************************************
    Friend Sub 嚠(ByVal NewStatus As Short)
        If NewStatus = 1 Then
            喀()
        Else
            StatusC = NewStatus
        End If
        嚔 = NewStatus
    End Sub

    '******************************************************************************************
    '* 機能       AutoEnter に対するビットセットとビットマスクを行う
    '******************************************************************************************
    Friend Sub SetIFc(ByVal Bits As Integer)
        ' OR-ing only adds bits: AutoEnter 4 with Bits 1 gives 5.
        AutoEnter = CShort(AutoEnter Or Bits)
    End Sub

    ''' <summary>
    ''' For example, AutoEnter 5 with Mask 4 leaves 4.
    ''' </summary>
    Friend Sub AndIFc(ByVal Mask As Integer)
        ' Keeps only the bits that are set in Mask.
        AutoEnter = CShort(AutoEnter And Mask)
    End Sub

    '******************************************************************************************
    '* 機能       項目文字セットを返す
    '* 
    '* 機能説明  　KEYINOKCLASS，文字セット，大小文字変換の三値をつなげて返す
    '******************************************************************************************
    Public Function GetCharacterSet() As String
        Dim Qx As Integer
        Dim RItem As RepItem

        Qx = 嚏.GetQxFromPx(CpPx)
        RItem = 嚏.getRI(Qx)
        GetCharacterSet = String.Empty
        GetCharacterSet = GetCharacterSet & DOPL.秡(KeyInOkClass)
        GetCharacterSet = GetCharacterSet & DOPL.秡(iImeMode)
        GetCharacterSet = GetCharacterSet & DOPL.秡(RItem.吽)
    End Function

    '******************************************************************************************
    '* 機能       CpPxのメンバをセットする
    '******************************************************************************************
    Friend Sub 嗽(ByVal pm_Px As Integer)
        mvt_CPx = pm_Px
    End Sub

    Public ReadOnly Property CpPx() As Integer
        Get
            CpPx = mvt_CPx
        End Get
    End Property

    ''' <summary>
    ''' Setting goes through setupFormatChr, which turns Nothing into an empty string, so the getter
    ''' never returns Nothing.
    ''' </summary>
    Public Property FormatChr() As String
        Get
            FormatChr = mvt_FormatChr
        End Get
        Set(ByVal atrFromatChr As String)
            setupFormatChr(atrFromatChr)
        End Set
    End Property

    ''' <summary>
    ''' 項目長
    ''' </summary>
    Public Property MaxLength() As Short
        Get
            MaxLength = mvt_MaxLength
        End Get
        Set(ByVal atrMaxLength As Short)
            ' An equal value returns early, so neither Incoherent nor 嘲 is touched. A real change
            ' is flagged only while 嚏.嫣 is False, but it is stored either way.
            If mvt_MaxLength = atrMaxLength Then Return

            If 嚏.嫣 = False Then
                Incoherent = True
                嘲 = (嘲 Or RPGCHANGE_MaxLength)
            End If
            mvt_MaxLength = atrMaxLength
        End Set
    End Property

    ''' <summary>
    ''' 入力可能な文字種別
    ''' </summary>
    Public Property KeyInOkClass() As Short
        Get
            KeyInOkClass = mvt_KeyInOkClass
        End Get
        Set(ByVal Value As Short)
            ' Follows the same change rule as MaxLength, recording RPGCHANGE_KeyInOkClass.
            If mvt_KeyInOkClass = Value Then
                Return
            End If
            If 嚏.嫣 = False Then
                Incoherent = True
                嘲 = (嘲 Or RPGCHANGE_KeyInOkClass)
            End If
            mvt_KeyInOkClass = Value
        End Set
    End Property

    ''' <summary>
    ''' DCのTYPEＡの取得と設定
    ''' </summary>
    Friend Sub 嗾(ByVal pff_SetValue As Short)
        mvt_TypeA = pff_SetValue
    End Sub
    Public ReadOnly Property TypeA() As Short
        Get
            TypeA = mvt_TypeA
        End Get
    End Property

    Private Sub setupFormatChr(ByVal atrFormatChr As String)
        ' Nothing is normalised to an empty string, so the Equals and Length calls below cannot
        ' fail on it.
        If atrFormatChr Is Nothing Then atrFormatChr = String.Empty
        If Not mvt_FormatChr.Equals(atrFormatChr) Then
            If 嚏.嫣 = False Then
                Incoherent = True
                嘲 = 嘲 Or RPGCHANGE_FORMATCHR
            End If
            mvt_FormatChr = atrFormatChr

        End If
        ' The separator data is recomputed even when the format did not change, but only for kinds
        ' 10, 12 and 14 with 嚏.嫺 set and a non-empty format. An empty format leaves the previous
        ' values in place.
        If 嚏.嫺 Then
            If 咬() Then
                If atrFormatChr.Length > 0 Then
                    _useSeparatorNotInFormat = atrFormatChr.StartsWith("\")
                    Dim pos As Integer = DOPL.秕(atrFormatChr, ".")
                    If pos > 0 Then
                        ' Counts the characters after the point. In '#,##0.00' the point is at
                        ' position 6 of 8, giving 2.
                        _NumberOfOmitedCharacters = atrFormatChr.Length - pos
                        _decimalSeparatorInFormat = True
                    Else
                        _NumberOfOmitedCharacters = 0
                        _decimalSeparatorInFormat = False
                    End If
                End If
            End If
        End If
    End Sub

    Public Function GetCLs() As Integer
        ' Palettes is reported only when CpPx lies in 0 to 嚏.PrpC - 1. Outside that range the
        ' result is 0.
        If Me.CpPx >= 0 AndAlso Me.CpPx < 嚏.PrpC Then
            Return Palettes
        Else
            Return 0
        End If
    End Function

    Public Sub SetCLs(ByVal pm_Palettes As Integer)
        嚏.疚("SetCLs")
        ' Values outside 0..100 throw before anything is stored. 嗷 marks a real change, and
        ' SetPalette runs even when the value is unchanged.
        If pm_Palettes < 0 OrElse pm_Palettes > 100 Then
            Throw New WorkFrameException("｢パラメタの誤り (SetCLs)｣")
        End If
        If Palettes <> CByte(pm_Palettes) Then
            Palettes = CByte(pm_Palettes)
            嗷 = True
        End If
        SetPalette(pm_Palettes)
    End Sub

    Friend Sub 喀()
        ' Leaves StatusC untouched while 嚏.娵 is set, although 嚠 still writes 1 into 嚔.
        If 嚏.娵 Then Return
        StatusC = 1
    End Sub

    '******************************************************************************************
    '* 機能       カレントの項目の入出属性をテキストで返す
    '******************************************************************************************

    ''' <summary>
    ''' モード毎の入出属性を返す。
    ''' </summary>
    ''' <returns>モード1～4の入出属性 (0～3) を順に並べた４文字の文字列</returns>
    Public Function GetCurrentInOutMode() As String
        Dim i1 As Integer, i2 As Integer
        GetCurrentInOutMode = String.Empty
        i1 = 啝
        ' Peels the 2-bit fields off 啝 from mode 4 upward and prepends each, so the mode 1 code
        ' ends up first. 啝 = 228 (binary 11 10 01 00) yields the codes 3, 2, 1, 0 in that order.
        For i2 = 0 To 3
            GetCurrentInOutMode = DOPL.誥(i1 Mod 4) & GetCurrentInOutMode
            i1 = i1 \ 4
        Next
    End Function

    Friend Function GetInOutModeOfMode(ByVal Mode As Integer) As Integer
        Dim Temp As Integer
        Dim Times As Integer
        ' The divisor brings the mode's pair down to the bottom bits and Mod 4 keeps it. Integer
        ' division binds tighter than Mod, so for 啝 = 228, mode 2 gives 228 \ 16 = 14 and 14 Mod 4
        ' = 2. Modes outside 1..4 throw 64005.
        Select Case Mode
            Case 1
                Times = 64
            Case 2
                Times = 16
            Case 3
                Times = 4
            Case 4
                Times = 1
            Case Else
                Throw New WorkFrameException("64005,GetInOutModeOfMode")
        End Select
        Temp = 啝 \ Times Mod 4
        GetInOutModeOfMode = Temp
    End Function

    Friend Function 唸() As Boolean
        ' True only when the current mode's code is 3. Like the next three checks, it throws
        ' through GetInOutModeOfMode when 嚏.Mode is outside 1..4.
        If GetInOutModeOfMode(嚏.Mode) = 3 Then
            唸 = True
        Else
            唸 = False
        End If
    End Function

    Friend Function 啗() As Boolean
        ' Codes 2 and 3 both count.
        If GetInOutModeOfMode(嚏.Mode) >= 2 Then
            啗 = True
        Else
            啗 = False
        End If
    End Function

    Friend Function 啖() As Boolean
        ' Adds two exclusions to the 啗 test: mode 3 never qualifies, and neither does an item
        ' whose KeyInOkClass is KEYIN_Minus. The mode test comes first, so mode 3 never reaches
        ' GetInOutModeOfMode.
        If 嚏.Mode <> 3 AndAlso KeyInOkClass <> KEYIN_Minus AndAlso GetInOutModeOfMode(嚏.Mode) >= 2 Then
            啖 = True
        Else
            啖 = False
        End If
    End Function

    Friend Function 啅() As Boolean
        ' Same as 啖 without the KeyInOkClass condition.
        If 嚏.Mode <> 3 AndAlso GetInOutModeOfMode(嚏.Mode) >= 2 Then
            啅 = True
        Else
            啅 = False
        End If
    End Function

    Friend Function 啜() As Boolean
        ' An ActiveBlockNo of -1 matches every item. Any other value matches only items whose 噫
        ' equals it.
        If 嚏.ActiveBlockNo = -1 OrElse 噫 = 嚏.ActiveBlockNo Then
            啜 = True
        Else
            啜 = False
        End If
    End Function

    Friend Sub 啌()
        Dim RItem As RepItem
        ' Everything above the RepItem's low byte becomes the packed codes, so 呰 = 0xE412 gives 啝
        ' = 0xE4 = 228.
        RItem = 嚏.getRI(嚏.GetQxFromPx(CpPx))
        啝 = RItem.呰 \ 256
    End Sub

    Friend Sub 啣()
        Dim Temp As Integer
        Dim RItem As RepItem
        '   入出属性のフォーマットをByte単位で上下分割して入替える。
        RItem = 嚏.getRI(嚏.GetQxFromPx(CpPx))
        ' Copies the low byte into the high byte and then loads it. 呰 = 0x12E4 gives Temp = 228
        ' and 呰 = 228 * 256 + 228 = 58596, so 啝 becomes 228. The write goes into the RepItem, so a
        ' later 啌 reads the copied codes.
        Temp = RItem.呰 And 255
        RItem.呰 = Temp * 256 + Temp
        啝 = RItem.呰 \ 256
    End Sub

    Friend Function 啀() As Boolean
        ' 唹 and 哢 use this as their zero-as-empty switch. When 嚏.婪 is set, the item must also have
        ' 噫 = 1.
        If 嚏.婪 Then
            Return 嚏.婢 AndAlso 噫 = 1
        Else
            Return 嚏.婢
        End If
    End Function

    '******************************************************************************************
    '* 機能      二つの値が同じであるか否かをテストする
    '* 形式      IsSameValue
    '* 備考      ゼロを空とみなす場合は、ゼロとNULLを同じ値とする
    '******************************************************************************************
    Friend Function 唹(ByVal Val As Object, ByVal Val2 As Object) As Boolean
        ' In zero-as-empty mode, Nothing matches a zero WrpDecimal or WrpInteger in either order.
        ' The both-Nothing case and every non-match fall through to the normal comparison below.
        If 啀() Then
            If Val Is Nothing AndAlso Val2 Is Nothing Then
            ElseIf Val Is Nothing AndAlso TypeOf Val2 Is WrpDecimal Then
                If DirectCast(Val2, WrpDecimal).equals(WrpDecimal.valueOf(Decimal.Zero)) Then
                    Return True
                End If
            ElseIf TypeOf Val Is WrpDecimal AndAlso Val2 Is Nothing Then
                If DirectCast(Val, WrpDecimal).equals(WrpDecimal.valueOf(Decimal.Zero)) Then
                    Return True
                End If
            ElseIf Val Is Nothing AndAlso TypeOf Val2 Is WrpInteger Then
                If DirectCast(Val2, WrpInteger).intValue() = 0 Then
                    Return True
                End If
            ElseIf TypeOf Val Is WrpInteger AndAlso Val2 Is Nothing AndAlso DirectCast(Val, WrpInteger).intValue() = 0 Then
                Return True
            End If
        End If

        ' Both Nothing are equal, a single Nothing is not, and identical references are equal.
        ' Otherwise only same-type String, WrpDecimal, WrpInteger or WrpBoolean pairs are compared
        ' by value, so WrpInteger 0 against WrpDecimal 0 is False.
        If Val Is Nothing AndAlso Val2 Is Nothing Then
            Return True
        ElseIf Val IsNot Nothing AndAlso Val2 IsNot Nothing Then
            If Val Is Val2 Then
                Return True
            ElseIf TypeOf Val Is String AndAlso TypeOf Val2 Is String Then
                Return CStr(Val).Equals(CStr(Val2))
            ElseIf TypeOf Val Is WrpDecimal AndAlso TypeOf Val2 Is WrpDecimal Then
                Return DirectCast(Val, WrpDecimal).equals(DirectCast(Val2, WrpDecimal))
            ElseIf TypeOf Val Is WrpInteger AndAlso TypeOf Val2 Is WrpInteger Then
                Return DirectCast(Val, WrpInteger).intValue() = DirectCast(Val2, WrpInteger).intValue()
            ElseIf TypeOf Val Is WrpBoolean AndAlso TypeOf Val2 Is WrpBoolean Then
                Return DirectCast(Val, WrpBoolean).booleanValue() = DirectCast(Val2, WrpBoolean).booleanValue()
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    '******************************************************************************************
    '* 機能      項目が空であるか否かをテストする
    '* 形式      IsItEmpty
    '* 機能説明  　引数の値がNULLに相当するかもしくは文字列が空であるか否かをテストする
    '******************************************************************************************
    Friend Function 哢(ByVal Val As Object) As Boolean
        ' In zero-as-empty mode, a zero number or a False boolean also counts as empty. In both
        ' modes a string is empty when DOPL.禹 of it has length 0, and other types are never empty.
        If 啀() Then
            If Val Is Nothing Then
                Return True
            ElseIf TypeOf Val Is String Then
                Return DOPL.禹(CStr(Val)).Length = 0
            ElseIf TypeOf Val Is WrpInteger Then
                Return DirectCast(Val, WrpInteger).intValue() = 0
            ElseIf TypeOf Val Is WrpDecimal Then
                Return DirectCast(Val, WrpDecimal).equals(WrpDecimal.valueOf(Decimal.Zero))
            ElseIf TypeOf Val Is WrpBoolean Then
                Return Not DirectCast(Val, WrpBoolean).booleanValue()
            Else
                Return False
            End If
        ElseIf Val Is Nothing Then
            Return True
        ElseIf TypeOf Val Is String Then
            Return DOPL.禹(CStr(Val)).Length = 0
        Else
            Return False
        End If
    End Function

    Friend Sub Derivative(ByVal ModeOfDerivative As Integer, ByVal Val As Object)
        Dim TempValue As Object

        嚏.疚("Derivative")
        ' Mode 2 outside recalculation is refused with 65110 while 嚏.DerivedByInitVal is set.
        If 嚏.RecalcMode = False AndAlso ModeOfDerivative = 2 Then
            If 嚏.DerivedByInitVal = True Then
                Throw New WorkFrameException("65110,Derivative")
            End If
        End If

        ' Modes 2 and 4 need a non-empty DerivedOrigin unless 嚏.孑 is set. Otherwise 65120 is
        ' thrown before any state changes.
        If ModeOfDerivative = 2 OrElse ModeOfDerivative = 4 Then
            If 嚏.DerivedOrigin Is Nothing OrElse 嚏.DerivedOrigin.Length = 0 Then
                If 嚏.孑 = False Then
                    Throw New WorkFrameException("65120,Derivative")
                End If
            End If
        End If

        ' Every mode except 3 honours a pending cancel. The flag is consumed, an item in
        ' STATUS_DerivedError becomes STATUS_Error with ErrorC incremented, and the value is left
        ' as it was. Without a cancel, 噬 is cleared.
        If ModeOfDerivative <> 3 Then
            If 嚏.DerivedCanceled = True Then
                嚏.DerivedCanceled = False
                If StatusC = STATUS_DerivedError Then
                    嚏.ErrorC = 嚏.ErrorC + 1
                    嚠(STATUS_Error)
                    NotifyStatusChanged()
                End If
                Exit Sub
            End If
            噬 = 0
        End If

        ' Strings are cased first, and CalculateCharacterCasing throws 16720 for an unknown casing
        ' code. Plain Decimal, Integer and Boolean values go through 嚏.娉, and anything else,
        ' including already wrapped values, is used as given.
        If Val Is Nothing Then
            TempValue = Nothing
        ElseIf TypeOf Val Is String Then
            TempValue = CalculateCharacterCasing(CStr(Val))
        ElseIf TypeOf Val Is Decimal OrElse TypeOf Val Is Integer OrElse TypeOf Val Is Boolean Then
            TempValue = 嚏.娉(Val)
        Else
            TempValue = Val
        End If
        ' Rounding comes before the comparison, so the rounded value is both what 唹 compares and
        ' what is stored.
        If 嚏.嬲 Then
            TempValue = 嚏.RoundValueByFormat(DirectCast(Me, ItemBase), TempValue)
        End If
        ' An equal value on an item with status 6 or higher keeps cuVal and TpStr. With a status
        ' below 6, an equal value is stored again.
        If 唹(TempValue, cuVal) AndAlso StatusC >= 6 Then
            ' 値に変化がない場合には派生そのものを行わない( TPを再設定も行わない )
            ' そうでない場合には不整合状態にしておく
            If ModeOfDerivative <> 3 Then
                ' Only one equal-value case skips the incoherent flag: a central form whose value
                ' is still Nothing and whose ExStatus equals both StatusC and 喙.
                If Not (嚏.IsCentralFormBase() AndAlso cuVal Is Nothing AndAlso StatusC = ExStatus AndAlso ExStatus = 喙) Then
                    Incoherent = True
                    NotifyStatusChanged()
                End If
            End If
        Else
            cuVal = TempValue
            Incoherent = True
            ' TpStr is rebuilt with the one-argument 蹂, which renders with AllowF 0 and ZapNo0
            ' True.
            TpStr = 蹂(cuVal)
            Dim RecalcModeOfThis As Boolean
            ' The previous 嚏.疇 is saved and restored rather than set back to False, so an outer
            ' caller's setting survives RefreshEditor.
            RecalcModeOfThis = 嚏.疇
            嚏.疇 = True
            RefreshEditor()
            'エディタからputValueが呼ばれる可能性がある
            嚏.疇 = RecalcModeOfThis
            ' Resets 嚏.InitValStatus and Modified before the status move below.
            SetInitialStatusX()

            ' After a changed value, a derivation error becomes STATUS_Error and is counted in
            ' ErrorC, and any status other than 6 becomes 7. A status of 6 stays 6 and notifies
            ' only when the mode is not 3 and 嚏.婪 is set.
            If StatusC = STATUS_DerivedError Then
                嚏.ErrorC = 嚏.ErrorC + 1
                嚠(STATUS_Error)
                NotifyStatusChanged()
            ElseIf StatusC <> 6 Then
                嚠(7)
                NotifyStatusChanged()
            Else
                If ModeOfDerivative <> 3 AndAlso 嚏.婪 = True Then
                    NotifyStatusChanged()
                End If
            End If
        End If
    End Sub

    Friend Function FormatNumber(ByVal Val As Object, ByVal AllowF As Integer, ByVal ZapNo0 As Boolean, ByVal Debugging As Integer) As String
        ' Builds display text whose width, measured with FormSuper.LenWid, targets MaxLength.
        ' AllowF uses the encoding of 踵's scan state: a typed decimal count, -1000 for a lone '-',
        ' -1001 for '-0', or -n for '-0.' followed by n-1 zeros. ZapNo0 True ignores that state.
        Dim MaxL1 As Integer
        MaxL1 = MaxLength
        ' An empty value becomes 嚏.堡 padding. The width is AllowF only when MaxLength is 0, AllowF
        ' is positive and ZapNo0 is False; otherwise it is MaxLength.
        If Val Is Nothing Then
            If MaxL1 = 0 AndAlso AllowF > 0 AndAlso Not ZapNo0 Then
                FormatNumber = 嚏.堡(AllowF)
            Else
                FormatNumber = 嚏.堡(MaxL1)
            End If
        ElseIf TypeOf Val Is WrpDecimal OrElse TypeOf Val Is WrpInteger OrElse TypeOf Val Is WrpBoolean OrElse TypeOf Val Is String Then
            Dim Temp As String
            Dim TmpLen As Integer
            Dim DateStr As String
            ' Kind 3: text containing a space is returned as it is. It is cut to MaxLength width
            ' only when Debugging is at least 1 and the text is too wide.
            If 嚆 = 3 Then
                If DOPL.秕(CStr(Val), " ") > 0 Then
                    If Debugging >= 1 AndAlso MaxL1 > 0 AndAlso FormSuper.LenWid(CStr(Val)) > MaxL1 Then
                        If Debugging >= 2 Then
                            嚏.豁(嚏.myForm, DOPL.舂() & "項目 " & 嚏.getRI(嚏.GetQxFromPx(CpPx)).RepItemName & " の SList の戻り値が総括表で指定した項目長をオーバしています。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
                        End If
                        Return FormSuper.LeftWid(CStr(Val), MaxL1)
                    Else
                        Return CStr(Val)
                    End If
                End If
                ' With 嚏.嬾 set the text is used unedited. Otherwise text accepted by
                ' 嚏.IsDateString is edited with FormatChr, and the original is kept when the
                ' edited form is longer.
                If 嚏.嬾 Then
                    DateStr = CStr(Val)
                Else
                    If 嚏.IsDateString(CStr(Val)) Then
                        DateStr = DOPL.EditDate(CStr(Val), FormatChr, False)

                        If DateStr.Length > CStr(Val).Length Then
                            DateStr = CStr(Val)
                        Else
                            ' With 嚊 set and an edited result starting with 1 to 9, the 'ggee' and
                            ' 'gggee' formats rebuild the text from a fixed prefix plus the input
                            ' from position 5 or 7. Other formats get a leading '0' for values
                            ' before year 1000.
                            If 嚊 AndAlso DOPL.祟(DateStr) >= "1"c AndAlso DOPL.祟(DateStr) <= "9"c Then
                                If FormatChr.ToLower().StartsWith("ggee") Then
                                    DateStr = "明01" & DOPL.諠(CStr(Val), 5)
                                ElseIf FormatChr.ToLower().StartsWith("gggee") Then
                                    DateStr = "明治01" & DOPL.諠(CStr(Val), 7)
                                Else
                                    Dim longDate As Date = FormSuper.CVDate(DateStr)
                                    If longDate.CompareTo(DOPL.MakeDate(1000, 1, 1)) < 0 Then
                                        DateStr = "0" & DateStr
                                    End If
                                End If
                            End If
                        End If
                    Else
                        DateStr = CStr(Val)
                    End If
                End If
                DateStr = CalculateCharacterCasing(DateStr)
                ' Only Debugging 2 or above shows the over-length message here. The cut below
                ' happens at every Debugging level.
                If Debugging >= 1 AndAlso MaxL1 > 0 AndAlso FormSuper.LenWid(DateStr) > MaxL1 AndAlso Debugging >= 2 Then
                    嚏.豁(嚏.myForm, DOPL.舂() & "項目 " & 嚏.getRI(嚏.GetQxFromPx(CpPx)).RepItemName & " の SList の戻り値が総括表で指定した項目長をオーバしています。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
                End If
                ' Right alignment keeps the rightmost MaxLength width and pads in front. Left
                ' alignment keeps the leftmost width and pads behind.
                If 嚀 = 1 Then
                    '右寄せ
                    Temp = FormSuper.RightWid(DateStr, MaxL1)
                    TmpLen = FormSuper.LenWid(Temp)
                    If TmpLen < MaxL1 Then
                        Temp = 嚏.堡(MaxL1 - TmpLen) & Temp
                    End If
                Else
                    '左寄せ
                    Temp = FormSuper.LeftWid(DateStr, MaxL1)
                    TmpLen = FormSuper.LenWid(Temp)
                    If TmpLen < MaxL1 Then
                        Temp = Temp & 嚏.堡(MaxL1 - TmpLen)
                    End If
                End If
                Return Temp
            ElseIf 咢() Then
                If DirectCast(Val, WrpBoolean).booleanValue() Then
                    Return "1"
                Else
                    Return "0"
                End If
            Else
                ' Text kinds: with ZapNo0 False the text gets AllowF of 嚏.堡 padding and no format.
                ' FormatCHelper applies the format only when ZapNo0 is True, FormatChr is
                ' non-empty and the kind is 1 or 6.
                If 咬() = False Then
                    Temp = CalculateCharacterCasing(CStr(Val))
                    If FormatChr Is Nothing OrElse FormatChr.Length = 0 OrElse ZapNo0 = False Then
                        If ZapNo0 = False Then Temp = Temp & 嚏.堡(AllowF)
                    Else
                        If 嚆 = 1 OrElse 嚆 = 6 Then
                            If FormatChr Is Nothing OrElse FormatChr.Length = 0 Then
                            Else
                                Temp = FormatCHelper(DOPL.禹(Temp))
                            End If
                        End If
                    End If
                    ' Short text is padded to MaxLength on the side chosen by 嚀. Long text is cut
                    ' from the matching side whenever MaxLength is positive, whatever the
                    ' Debugging level.
                    TmpLen = FormSuper.LenWid(Temp)
                    If TmpLen < MaxL1 Then
                        If 嚀 = 1 Then
                            Return 嚏.堡(MaxL1 - TmpLen) & Temp
                        Else
                            Return Temp & 嚏.堡(MaxL1 - TmpLen)
                        End If
                    ElseIf MaxL1 > 0 AndAlso TmpLen > MaxL1 Then
                        If Debugging >= 2 Then
                            嚏.豁(嚏.myForm, DOPL.舂() & "項目 " & 嚏.getRI(嚏.GetQxFromPx(CpPx)).RepItemName & " の SList の戻り値が総括表で指定した項目長をオーバしています。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
                        End If
                        If 嚀 = 1 Then
                            Return FormSuper.RightWid(Temp, MaxL1)
                        Else
                            Return FormSuper.LeftWid(Temp, MaxL1)
                        End If
                    Else
                        Return Temp
                    End If
                ElseIf 咥() Then
                    If FormatChr Is Nothing OrElse FormatChr.Length = 0 Then
                        Temp = DOPL.誥(DirectCast(Val, WrpInteger).intValue())
                        If ZapNo0 Then
                        Else
                            If AllowF = -1000 Then
                                Temp = "-"
                            End If
                        End If
                    Else
                        Temp = DOPL.Integer_Format_Round(DirectCast(Val, WrpInteger).intValue(), NormalizeFormat(FormatChr))
                        If ZapNo0 = False Then
                            If AllowF = -1000 Then
                                Temp = "-"
                            End If
                        End If
                    End If
                    ' Right-aligned overflow is only flagged, while left-aligned overflow is also
                    ' cut. With Debugging 1 or more, an over-wide result is cut to its rightmost
                    ' MaxLength width before returning.
                    TmpLen = FormSuper.LenWid(Temp)
                    Dim OverFlw As Boolean
                    OverFlw = False
                    If 嚀 = 1 Then
                        If TmpLen < MaxL1 Then
                            Temp = 嚏.堡(MaxL1 - TmpLen) & Temp
                        ElseIf MaxL1 > 0 AndAlso TmpLen > MaxL1 Then
                            OverFlw = True
                        End If
                    Else
                        If TmpLen < MaxL1 Then
                            Temp = Temp & 嚏.堡(MaxL1 - TmpLen)
                        ElseIf MaxL1 > 0 AndAlso TmpLen > MaxL1 Then
                            OverFlw = True
                            Temp = FormSuper.LeftWid(Temp, MaxL1)
                        End If
                    End If

                    If Debugging >= 1 Then
                        If OverFlw OrElse (MaxL1 > 0 AndAlso FormSuper.LenWid(Temp) > MaxL1) Then
                            If Debugging >= 2 Then
                                嚏.豁(嚏.myForm, DOPL.舂() & "項目 " & 嚏.getRI(嚏.GetQxFromPx(CpPx)).RepItemName & " の SList の戻り値が総括表で指定した項目長をオーバしています。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
                            End If
                            Return FormSuper.RightWid(Temp, MaxL1)
                        End If
                    End If
                    Return Temp
                Else
                    Dim TmpDcml As Integer
                    ' Decimal kinds 12 and 14: TmpDcml is the absolute AllowF, the typed decimal
                    ' count plus one for the point.
                    TmpDcml = AllowF
                    If TmpDcml < 0 Then
                        TmpDcml = 0 - AllowF
                    End If

                    Dim BackOverFlow As Boolean
                    BackOverFlow = False
                    If 嚀 = 1 Then
                        ' Right-aligned with no format, the toString text is kept and the zeros
                        ' that were typed are restored below.
                        If FormatChr Is Nothing OrElse FormatChr.Length = 0 Then
                            Temp = DirectCast(Val, WrpDecimal).toString()
                            If ZapNo0 Then
                            Else
                                If AllowF = -1000 Then
                                    Temp = "-"
                                ElseIf AllowF = -1001 Then
                                    Temp = "-0"
                                ElseIf AllowF < 0 AndAlso DirectCast(Val, WrpDecimal).equals(WrpDecimal.valueOf(Decimal.Zero)) Then
                                    Temp = "-0." & DOPL.諢("0"c, 0 - AllowF - 1)
                                ElseIf TmpDcml >= 1 Then
                                    ' Suppose toString gives '12.5' and AllowF is 3, the state
                                    ' after typing '12.50'. The point is at 3, so DcmlPntPos = 1,
                                    ' and 3 - 1 > 1 appends 3 - 1 - 1 = 1 zero, giving '12.50'.
                                    Dim Keta As Integer
                                    Dim DcmlPntPos As Integer
                                    Keta = DOPL.秕(Temp, ".")
                                    ' With no point yet, as in '12' with AllowF 1 after typing
                                    ' '12.', the point itself is appended and no zeros follow.
                                    If Keta = 0 Then
                                        DcmlPntPos = 0
                                        Temp = Temp & "."
                                    Else
                                        DcmlPntPos = Temp.Length - Keta
                                    End If
                                    If (TmpDcml - 1) > DcmlPntPos Then
                                        Temp = Temp & DOPL.諢("0"c, TmpDcml - DcmlPntPos - 1)
                                    End If
                                End If
                            End If
                        Else
                            Dim Format As String
                            Dim Chtpos As Integer
                            Dim DcmlPntPos As Integer
                            ' Only the first ';' section decides how many decimals the format has.
                            ' '#,##0.00;-#,##0.00' gives DcmlPntPos 2.
                            Chtpos = DOPL.秕(FormatChr, ";")
                            If Chtpos = 0 Then
                                Format = NormalizeFormat(FormatChr)
                            Else
                                Format = NormalizeFormat(DOPL.秬(FormatChr, Chtpos - 1))
                            End If
                            Chtpos = DOPL.秕(Format, ".")
                            If Chtpos = 0 Then
                                DcmlPntPos = 0
                            Else
                                DcmlPntPos = Format.Length - Chtpos
                            End If
                            ' The full normalised format, with all its sections, produces the
                            ' normal result. The branches below replace it only in the typing
                            ' states.
                            Temp = FormBase.FormatAndRound(DirectCast(Val, WrpDecimal), NormalizeFormat(FormatChr))
                            If ZapNo0 Then
                            Else
                                If AllowF = -1000 Then
                                    Temp = "-"
                                ElseIf AllowF = -1001 Then
                                    Temp = "-0"
                                ElseIf AllowF < 0 Then
                                    Temp = "-0." & DOPL.諢("0"c, 0 - AllowF - 1)
                                ElseIf DcmlPntPos = 0 Then
                                Else
                                    'FormatAndRoundの結果小数部にAllowF分の0を付加するのが基本。
                                    'ただしSLIST側の値にそれ以上の小数桁がある場合は優先する

                                    Temp = DirectCast(Val, WrpDecimal).toString()
                                    Dim TmpPos As Integer
                                    TmpPos = DOPL.秕(Temp, ".")
                                    If TmpPos > 0 Then
                                        TmpPos = Temp.Length - TmpPos
                                    End If

                                    ' When no more decimals were typed than the format allows, the
                                    ' format is cut to the point plus TmpDcml - 1 places. For
                                    ' '#,##0.00' with TmpDcml 2 that is the first 7 characters,
                                    ' '#,##0.0', so one typed decimal shows as one.
                                    If TmpDcml <= DcmlPntPos Then
                                        Dim TempStr As String
                                        TempStr = DOPL.秬(Format, Chtpos - 1 + TmpDcml)
                                        Temp = DOPL.FormatText(Temp, TempStr)
                                    Else
                                        ' When more decimals were typed than the format has, a
                                        ' value with extra digits is cut to DcmlPntPos places as
                                        ' text before FormatAndRound. The extra digits are
                                        ' therefore dropped rather than rounded.
                                        If TmpPos > DcmlPntPos Then
                                            Temp = FormBase.FormatAndRound(New WrpDecimal(DOPL.秬(Temp, Temp.Length - TmpPos + DcmlPntPos)), Format)
                                        Else
                                            Temp = FormBase.FormatAndRound(DirectCast(Val, WrpDecimal), Format)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        TmpLen = FormSuper.LenWid(Temp)

                        ' Right-aligned overflow is only flagged here. The final check cuts it
                        ' when Debugging is 1 or more.
                        If TmpLen < MaxL1 Then
                            Temp = 嚏.堡(MaxL1 - TmpLen) & Temp
                        ElseIf MaxL1 > 0 AndAlso TmpLen > MaxL1 Then
                            BackOverFlow = True
                        End If

                    Else
                        ' Left-aligned text is first built in the typing state, as in the
                        ' unformatted right-aligned case, then padded or cut to MaxLength as
                        ' SwapTemp. Only then is it re-parsed as a WrpDecimal and formatted,
                        ' unless it is a lone '-' or there is no format.
                        Temp = DirectCast(Val, WrpDecimal).toString()
                        If ZapNo0 Then
                        Else
                            If AllowF = -1000 Then
                                Temp = "-"
                            ElseIf AllowF = -1001 Then
                                Temp = "-0"
                            ElseIf AllowF < 0 AndAlso DirectCast(Val, WrpDecimal).equals(WrpDecimal.valueOf(Decimal.Zero)) Then
                                Temp = "-0." & DOPL.諢("0"c, 0 - AllowF - 1)
                            ElseIf TmpDcml >= 1 Then
                                Dim Keta As Integer
                                Dim DcmlPntPos As Integer
                                Keta = DOPL.秕(Temp, ".")
                                If Keta = 0 Then
                                    DcmlPntPos = 0
                                    Temp = Temp & "."
                                Else
                                    DcmlPntPos = Temp.Length - Keta
                                End If
                                If (TmpDcml - 1) > DcmlPntPos Then
                                    Temp = Temp & DOPL.諢("0"c, TmpDcml - DcmlPntPos - 1)
                                End If
                            End If
                        End If
                        TmpLen = FormSuper.LenWid(Temp)

                        Dim SwapTemp As String
                        If TmpLen < MaxL1 Then
                            SwapTemp = Temp & 嚏.堡(MaxL1 - TmpLen)
                        ElseIf MaxL1 > 0 AndAlso TmpLen > MaxL1 Then
                            SwapTemp = FormSuper.LeftWid(Temp, MaxL1)
                        Else
                            SwapTemp = Temp
                        End If

                        If ZapNo0 = False AndAlso AllowF = -1000 Then
                            Temp = SwapTemp
                        Else
                            If FormatChr Is Nothing OrElse FormatChr.Length = 0 Then
                                Temp = SwapTemp
                            Else
                                Temp = FormBase.FormatAndRound(New WrpDecimal(SwapTemp), NormalizeFormat(FormatChr))
                                TmpLen = FormSuper.LenWid(Temp)
                                If TmpLen < MaxL1 Then
                                    Temp = Temp & 嚏.堡(MaxL1 - TmpLen)
                                ElseIf MaxL1 > 0 AndAlso TmpLen > MaxL1 Then
                                    BackOverFlow = True
                                    Temp = FormSuper.LeftWid(Temp, MaxL1)
                                End If
                            End If
                        End If
                    End If

                    ' Both alignments share this check: with Debugging 1 or more, over-wide text
                    ' keeps its rightmost MaxLength width. Debugging 2 or more also shows the
                    ' message through 嚏.豁.
                    If Debugging >= 1 Then
                        If BackOverFlow OrElse (MaxL1 > 0 AndAlso FormSuper.LenWid(Temp) > MaxL1) Then
                            If Debugging >= 2 Then
                                嚏.豁(嚏.myForm, DOPL.舂() & "項目 " & 嚏.getRI(嚏.GetQxFromPx(CpPx)).RepItemName & " の SList の戻り値が総括表で指定した項目長をオーバしています。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
                            End If
                            Return FormSuper.RightWid(Temp, MaxL1)
                        End If
                    End If
                    Return Temp
                End If
            End If
        Else
            ' Other value types are rendered with ToString, followed by MaxLength of 嚏.堡 padding,
            ' and then passed through DOPL.秬 with MaxLength.
            Return DOPL.秬(Val.ToString() & 嚏.堡(MaxL1), MaxL1)
        End If
    End Function

    ''' <summary>
    ''' Default rendering used for TpStr, with AllowF 0 and ZapNo0 True.
    ''' </summary>
    Friend Function 蹂(ByVal Val As Object) As String
        蹂 = 蹂(Val, 0, True)
    End Function

    Friend Function 蹂(ByVal Val As Object, ByVal AllowF As Integer, ByVal ZapNo0 As Boolean) As String
        Return 蹂(Val, 0, ZapNo0, 0)
    End Function

    Friend Function 蹂(ByVal Val As Object, ByVal AllowF As Integer, ByVal ZapNo0 As Boolean, ByVal Debugging As Integer) As String
        ' Without 嚏.嫺 everything goes to FormatNumber. With it, the five-argument overload runs
        ' with no typed text.
        If Not 嚏.嫺 Then
            Return FormatNumber(Val, AllowF, ZapNo0, Debugging)
        Else
            Return 蹂(Val, AllowF, ZapNo0, Debugging, Nothing)
        End If
    End Function

    Friend Function 蹂(ByVal Val As Object, ByVal AllowF As Integer, ByVal ZapNo0 As Boolean, ByVal Debugging As Integer, ByVal typeM As String) As String
        ' 嚊 also forces FormatNumber. Otherwise an empty value gives an empty string, and ZapNo0
        ' numbers use FormatChr directly as a .NET format string. In the typing case the typed
        ' text typeM wins: numbers get their grouping rebuilt by ReformatDecimal and strings are
        ' returned verbatim. Without typeM, ToSimpleString renders the value.
        If 嚏.嫺 = False OrElse 嚊 Then
            Return FormatNumber(Val, AllowF, ZapNo0, Debugging)
        Else
            If Val Is Nothing Then
                Return String.Empty
            End If
            If ZapNo0 AndAlso TypeOf Val Is WrpDecimal Then
                Return DirectCast(Val, WrpDecimal).decimalValue().ToString(FormatChr)
            ElseIf ZapNo0 AndAlso TypeOf Val Is WrpInteger Then
                Return DirectCast(Val, WrpInteger).intValue().ToString(FormatChr)
            Else
                If TypeOf Val Is WrpDecimal OrElse TypeOf Val Is WrpInteger Then
                    If typeM IsNot Nothing Then
                        Return ReformatDecimal(typeM)
                    End If
                ElseIf TypeOf Val Is String Then
                    If typeM IsNot Nothing Then
                        Return typeM
                    End If
                End If
                Return ToSimpleString(Val)
            End If
        End If
    End Function

    Private Shared Function NormalizeFormat(ByVal fmt As String) As String
        ' The added leading ';' lets every section be cut the same way. Each pass takes text up to
        ' the next ';' searched from position 2, so every section keeps its own leading ';', and
        ' the final DOPL.諠(result, 2) removes the one added here.
        fmt = ";" & fmt
        Dim result As String = String.Empty
        Do While fmt IsNot Nothing AndAlso fmt.Length <> 0
            Dim section As String
            Dim pos As Integer = DOPL.秉(2, fmt, ";")
            If pos = 0 Then
                section = fmt
                fmt = String.Empty
            Else
                section = DOPL.秬(fmt, pos - 1)
                fmt = DOPL.諠(fmt, pos)
            End If
            ' Zeros right after the point move to the integer side. If what remains of the
            ' decimals is only '#', the decimals are rewritten as that many '0', so '0.0##'
            ' becomes '0.000' while '0.#0' stays as it is.
            pos = DOPL.秕(section, ".")
            If pos > 0 Then
                Dim intPart As String = DOPL.秬(section, pos)
                Dim decPart As String = DOPL.諠(section, pos + 1)
                Do While decPart.Length <> 0 AndAlso DOPL.祟(decPart) = "0"c
                    intPart = intPart & "0"
                    decPart = DOPL.諠(decPart, 2)
                Loop
                If decPart.Equals(DOPL.諢("#"c, decPart.Length)) Then
                    section = intPart & DOPL.諢("0"c, decPart.Length)
                End If
            End If
            result = result & section
        Loop
        Return DOPL.諠(result, 2)
    End Function

    Friend Sub 哘(ByVal NewVal As Object, ByVal NewExStatus As Short)
        Dim CmpVal As Object
        ' When 嚏.嬪 and 嘸 are both set, NewVal is ignored and the current value is stored again.
        ' Otherwise NewVal is passed through 嚏.娉.
        If 嚏.嬪 AndAlso 嘸 Then
            CmpVal = cuVal
        Else
            CmpVal = NewVal
            CmpVal = 嚏.娉(NewVal)
        End If
        If 嚏.嬲 Then
            CmpVal = 嚏.RoundValueByFormat(DirectCast(Me, ItemBase), CmpVal)
        End If
        exVal = cuVal
        ' Numeric and text values are rendered to text and re-parsed by 踵, so casing, length
        ' limits and 咐 apply as if the value were typed. List and Boolean values are stored as
        ' given.
        If CmpVal Is Nothing Then
            cuVal = Nothing
        ElseIf 咸() Then
            cuVal = 踵(DirectCast(CmpVal, WrpDecimal).toString())
        ElseIf 咥() Then
            cuVal = 踵(DOPL.誥(DirectCast(CmpVal, WrpInteger).intValue()))
        ElseIf IsListItem() Then
            cuVal = CmpVal
        ElseIf 咢() Then
            cuVal = CmpVal
        Else
            cuVal = 踵(CStr(CmpVal))
        End If

        喙 = ExStatus
        ' The old ExStatus has already moved to 喙, which Derivative compares with ExStatus.
        ExStatus = NewExStatus
        TpStr = 蹂(cuVal)
        嚠(8)
        ' A newly set value ends in status 8 with no pending relation checks and 噬 cleared. The
        ' editor is refreshed before listeners are notified.
        RelCheckList = String.Empty
        噬 = 0
        RefreshEditor()
        NotifyStatusChanged()
    End Sub

    ''' <summary>
    ''' Performs the same reset as 咼 and also marks the item incoherent.
    ''' </summary>
    Friend Sub SetInitialStatusX()
        嚏.疚("SetInitValStatus")
        嚏.InitValStatus = 0
        Modified = 0
        Incoherent = True
    End Sub

    Friend Sub 咼()
        嚏.疚("SetInitValStatus")
        嚏.InitValStatus = 0
        Modified = 0
    End Sub

    '******************************************************************************************
    '* 機能       関係整合性チェックの対象項目の登録と復元を行う
    '******************************************************************************************
    Friend Function RelCheckFunc(ByVal PxNbr As Integer, ByVal Restore As Boolean) As Integer
        '   項目整合性チェックの対象項目を指定し、復元のためPxを保存する
        嚏.疚("RelCheckFunc")
        ' When restoring, the entry for PxNbr must be found at the same place by both searches, or
        ' 16110 is thrown. A found entry is cut out by joining the text before and after it, and
        ' an absent one leaves the list alone.
        If Restore = True Then
            Dim TmpPx As Integer
            TmpPx = RelCheckList.IndexOf(DOPL.秡(PxNbr)) + 1
            If TmpPx <> DOPL.秕(RelCheckList, DOPL.諢(DOPL.秡(PxNbr), 1)) Then
                Throw New WorkFrameException("16110,RelCheckFunc")
            End If

            If TmpPx > 0 Then
                RelCheckList = DOPL.秬(RelCheckList, TmpPx - 1) & DOPL.諠(RelCheckList, TmpPx + 1)
            End If

            ' When the last entry goes, a status in 3..5 is raised by 3 back to 6..8 (5 becomes 8)
            ' and 0 is returned. While entries remain, the status stays lowered.
            If StatusC >= 3 AndAlso StatusC <= 5 Then

                If RelCheckList Is Nothing OrElse RelCheckList.Length = 0 Then
                    StatusC = CShort(StatusC + 3)
                    嚔 = StatusC
                    Incoherent = True
                    NotifyStatusChanged()
                    Return 0
                End If
            End If

            ' Returns 1 for any status of 2 or below, STATUS_Error and STATUS_DerivedError
            ' included, and 0 otherwise.
            If StatusC <= 2 Then
                Return 1
            Else
                Return 0
            End If
        Else
            ' Registration appends PxNbr only if it is absent, so repeated calls add no duplicate.
            ' The position check that follows throws 16120 on a mismatch.
            If RelCheckList.IndexOf(DOPL.秡(PxNbr)) < 0 Then RelCheckList = RelCheckList & DOPL.秡(PxNbr)
            If RelCheckList.IndexOf(DOPL.秡(PxNbr)) + 1 <> DOPL.秕(RelCheckList, DOPL.諢(DOPL.秡(PxNbr), 1)) Then
                Throw New WorkFrameException("16120,RelCheckFunc")
            End If
            ' A settled status of 6..8 is lowered by 3 to 3..5 (8 becomes 5) while checks are
            ' pending. 嚔 is kept equal and listeners are notified.
            If StatusC >= 6 Then
                StatusC = CShort(StatusC - 3)
                嚔 = StatusC
                Incoherent = True
                NotifyStatusChanged()
                Return 0
            ElseIf StatusC <= 2 Then
                Return 1
            Else
                Return 0
            End If
        End If
    End Function

    Friend Function FormatCHelper(ByVal Val As String) As String
        ' Only kinds 1 and 6 with a non-empty FormatChr are accepted. FormatNumber checks the same
        ' conditions before calling.
        If 嚆 <> 1 AndAlso 嚆 <> 6 Then
            Throw New WorkFrameException("15180,FormatCHelper")
        End If

        If FormatChr Is Nothing OrElse FormatChr.Length = 0 Then
            Throw New WorkFrameException("15190,FormatCHelper")
        End If

        Dim Temp As String, TempD As String
        ' The format is applied only when DOPL.纜 accepts the text, either whole or after a leading
        ' '-'. Other text is kept unformatted.
        If DOPL.纜(Val) Then
            TempD = DOPL.FormatText(Val, FormatChr)
        ElseIf Val.StartsWith("-") AndAlso DOPL.纜(DOPL.諠(Val, 2)) Then
            TempD = DOPL.FormatText(Val, FormatChr)
        Else
            TempD = Val
        End If

        ' Right-aligned items are padded in front up to MaxLength width. Nothing is cut here.
        If 嚀 = 1 AndAlso FormSuper.LenWid(TempD) < MaxLength Then
            Temp = 嚏.堡(CType(MaxLength - FormSuper.LenWid(TempD), Integer)) & TempD
        Else
            Temp = TempD
        End If
        Return Temp
    End Function

    Friend Function 咫(ByVal Val As String) As String
        ' Unlike CalculateCharacterCasing, Nothing is passed through instead of throwing.
        If Val Is Nothing Then Return Nothing

        Return CalculateCharacterCasing(Val)
    End Function

    Friend Function CalculateCharacterCasing(ByVal val As String) As String
        If val Is Nothing Then Throw New WorkFrameException("16710,ApplyCharacterCasing")

        Dim RItem As RepItem
        Dim tmpCase As Short

        ' The casing code is the RepItem's 吽, the same value GetCharacterSet reports. 76 lowers
        ' the text, 85 raises it, 45 keeps it, and any other code throws 16720. Nothing throws
        ' 16710 before the lookup.
        RItem = 嚏.getRI(嚏.GetQxFromPx(CpPx))
        tmpCase = RItem.吽
        Select Case tmpCase
            Case 76
                Return val.ToLower()
            Case 85
                Return val.ToUpper()
            Case 45
                Return val
            Case Else
                Throw New WorkFrameException("16720,ApplyCharacterCasing")
        End Select
    End Function

    ''' <summary>
    ''' Each of the four characters is converted by DOPL.誦 and weighted 64, 16, 4 and 1, the layout
    ''' GetInOutModeOfMode unpacks, so codes 3, 2, 1, 0 pack to 228. Each code must be 0 to 3 or the
    ''' fields overlap.
    ''' </summary>
    Friend Shared Function 哈(ByVal lb As String) As Short
        哈 = CShort(DOPL.誦(DOPL.祓(lb, 1)) * 64 + DOPL.誦(DOPL.祓(lb, 2)) * 16 + DOPL.誦(DOPL.祓(lb, 3)) * 4 + DOPL.誦(DOPL.祓(lb, 4)))
    End Function

    Friend Function 哄() As Boolean
        ' True for kinds 1, 3, 5, 6 and 7.
        Select Case 嚆
            Case 1, 3, 5, 6, 7
                哄 = True
            Case Else
                哄 = False
        End Select
    End Function

    Friend Function 咬() As Boolean
        ' Covers the numeric kinds: 10 (see 咥), and 12 and 14 (see 咸).
        Select Case 嚆
            Case 10, 12, 14
                咬 = True
            Case Else
                咬 = False
        End Select
    End Function

    Friend Function 咥() As Boolean
        ' Kind 10 only, so such items also pass 咬.
        Select Case 嚆
            Case 10
                咥 = True
            Case Else
                咥 = False
        End Select
    End Function

    Friend Function 咸() As Boolean
        ' Kind 13 hits an empty Case and returns the default False, like any kind not listed.
        Select Case CType(嚆, Integer)
            Case 12, 14
                咸 = True
            Case 13
            Case Else
                咸 = False
        End Select
    End Function

    Friend Function 咢() As Boolean
        ' Kind 21 only.
        Select Case 嚆
            Case 21
                咢 = True
            Case Else
                咢 = False
        End Select
    End Function

    Friend Function IsListItem() As Boolean
        Select Case CType(嚆, Integer)
            Case 31
                IsListItem = True
            Case Else
                IsListItem = False
        End Select
    End Function

    Friend Function 踵() As Object
        ' Parses the current display text.
        Return 踵(TpStr)
    End Function

    Friend Function 踵(ByVal cdTpStr As String) As Object
        Dim cdTstp As String
        Dim cdTit2 As String
        Dim index As Integer
        Dim cdIdx As Integer
        Dim cdC2C As String
        Dim keta As Integer
        Dim ch As Char

        'Integer
        Dim cdw1s As Boolean
        Dim cdS4 As Integer
        Dim cdMinus As Boolean
        Dim i9 As Integer
        Dim is1 As Integer

        'Decimal
        Dim cdw1u As Boolean
        Dim cdS5 As Integer
        Dim keta1 As Integer

        ' Casing is applied before any parsing, so every item type sees cased text; Nothing (an
        ' empty value, as FormBase.setValue passes for an empty text) stays Nothing.
        If cdTpStr Is Nothing Then Return Nothing
        cdTstp = CalculateCharacterCasing(cdTpStr)
        ' The kind tests below check this trimmed form for emptiness, while several results are
        ' built from the untrimmed, cased cdTstp.
        cdTit2 = DOPL.禹(cdTstp)

        ' Date-style kind 3: empty text gives Nothing. The cased text is kept without date
        ' handling when 嚏.嬾 is set, when there is an inner space (unless 嚏.婪), or when a
        ' left-aligned item starts with a space.
        If 嚆 = 3 Then
            咐 = 0
            If cdTit2 Is Nothing OrElse cdTit2.Length = 0 Then
                Return Nothing
            ElseIf 嚏.嬾 Then
                Return 嚏.na(cdTstp)
            ElseIf DOPL.秕(cdTit2, " ") > 0 AndAlso 嚏.婪 = False Then
                Return 嚏.na(cdTstp)
            ElseIf 嚀 = 0 AndAlso DOPL.祟(cdTstp) = " "c Then
                Return 嚏.na(cdTstp)
            Else
                ' Bare input gets separators before validation. 8 characters split 4/2/2, 6
                ' characters split 4/2 when FormatChr ends in 'MM' and 嚏.婪 is set, and 9
                ' characters take 3, then 2 from position 5, then the last 2. So '12345678'
                ' becomes '1234/56/78'.
                If cdTit2.Length = 8 Then
                    For cdIdx = 1 To 8
                        If Not DOPL.IsDigitChar(DOPL.祓(cdTit2, cdIdx)) Then
                            Exit For
                        End If
                    Next
                    cdTit2 = DOPL.秬(cdTit2, 4) & "/" & DOPL.諠(cdTit2, 5, 2) & "/" & DOPL.秧(cdTit2, 2)
                ElseIf cdTit2.Length = 6 AndAlso DOPL.秧(FormatChr, 2).ToUpper().Equals("MM") AndAlso 嚏.婪 Then
                    For cdIdx = 1 To 6
                        If Not DOPL.IsDigitChar(DOPL.祓(cdTit2, cdIdx)) Then
                            Exit For
                        End If
                    Next
                    cdTit2 = DOPL.秬(cdTit2, 4) & "/" & DOPL.諠(cdTit2, 5, 2)
                ElseIf cdTit2.Length = 9 Then
                    cdTit2 = DOPL.秬(cdTit2, 3) & "/" & DOPL.諠(cdTit2, 5, 2) & "/" & DOPL.秧(cdTit2, 2)
                End If
                ' For a valid date, the separated text is kept only if its last two characters
                ' survive a round trip through DOPL.EditDate. That uses 'yyyy/MM' for formats
                ' ending in 'MM' (with 嚏.婪) or 'yyyy/MM/dd' for formats ending in 'DD'. Otherwise
                ' the trimmed typed text is stored.
                If 嚏.IsDateString(cdTit2) Then
                    If DOPL.秧(FormatChr, 2).ToUpper().Equals("MM") AndAlso DOPL.秧(cdTit2, 2).Equals(DOPL.秧(DOPL.EditDate(cdTit2, "yyyy/MM", False), 2)) AndAlso 嚏.婪 Then
                        Return 嚏.na(DOPL.齋(cdTit2))
                    ElseIf DOPL.秧(FormatChr, 2).ToUpper().Equals("DD") AndAlso DOPL.秧(cdTit2, 2).Equals(DOPL.秧(DOPL.EditDate(cdTit2, "yyyy/MM/dd", False), 2)) Then
                        Return 嚏.na(DOPL.齋(cdTit2))
                    Else
                        Return 嚏.na(DOPL.齋(cdTstp))
                    End If

                Else
                    Return 嚏.na(DOPL.齋(cdTstp))
                End If
            End If

        ElseIf 嚆 = 7 Then
            ' Kind 7 keeps the cased, untrimmed text through 嚏.na.
            If cdTit2 Is Nothing OrElse cdTit2.Length = 0 Then
                Return Nothing
            Else
                Return 嚏.na(cdTstp)
            End If
        ElseIf 咥() Then
            If cdTit2 Is Nothing OrElse cdTit2.Length = 0 Then
                咐 = 0
                Return Nothing
            Else
                ' cdS4 is 0 before a point and -1000 after a leading '-'. It becomes -1001 after
                ' '-0', -1 after '-0.' and one less per further zero, and 1 after a point plus one
                ' per later digit. So '-0.00' ends at -3, '12.50' at 3, and '-0.05' at 3 once the
                ' 5 flips the state positive.
                cdw1s = False
                cdS4 = 0
                cdC2C = String.Empty
                keta = cdTit2.Length
                For is1 = 1 To keta
                    ' A '+' or '-' counts only as the first character; a later one beeps.
                    ' Backslash, comma and space are skipped silently, and any other character
                    ' beeps and is dropped.
                    ch = DOPL.祓(cdTit2, is1)
                    If ch >= "1"c AndAlso ch <= "9"c Then
                        If cdS4 > 0 Then
                            cdS4 = cdS4 + 1
                        End If
                        If cdS4 <= -1000 Then cdS4 = 0
                        If cdS4 < 0 Then
                            cdS4 = 1 - cdS4
                        End If
                        cdC2C = cdC2C & ch
                        cdw1s = True
                    ElseIf ch = "0"c Then
                        If cdS4 > 0 Then
                            cdS4 = cdS4 + 1
                            cdC2C = cdC2C & ch
                        ElseIf cdS4 <= -1000 Then
                            cdS4 = -1001
                            cdC2C = "-0"
                        ElseIf cdS4 < 0 Then
                            cdS4 = cdS4 - 1
                            cdC2C = cdC2C & ch
                        Else
                            cdC2C = cdC2C & ch
                        End If
                        cdw1s = True
                    ElseIf ch = "."c Then
                        If cdS4 = 0 Then
                            cdS4 = 1
                            cdC2C = cdC2C & ch
                        ElseIf cdS4 <= -1000 Then
                            cdS4 = -1
                            cdC2C = "-0."
                        Else
                            嚏.Beep()
                        End If
                    ElseIf ch = "+"c OrElse ch = "-"c Then
                        If is1 = 1 Then
                            cdC2C = DOPL.諢(ch, 1)
                            If ch = "-"c Then
                                cdS4 = -1000
                            End If
                        Else
                            嚏.Beep()
                        End If
                    ElseIf ch = "\"c OrElse ch = ","c Then
                    ElseIf ch = " "c Then
                    Else
                        嚏.Beep()
                    End If
                Next
                咐 = CShort(cdS4)
                ' With no digit typed, for example just '-', the value is 0 while 咐 still holds
                ' the sign state.
                If cdw1s Then
                    cdMinus = False
                    If DOPL.祟(cdC2C) = "-"c Then
                        cdMinus = True
                    End If
                    i9 = DOPL.秕(cdC2C, ".")
                    ' Integer items drop the point with a beep, so '12.5' becomes 125.
                    If i9 > 0 Then
                        嚏.Beep()
                        cdC2C = DOPL.秬(cdC2C, i9 - 1) & DOPL.諠(cdC2C, i9 + 1)
                    End If
                    ' Overlong input is cut by comparing text with the Int32 limits. An unsigned
                    ' 10-digit string at or above '2147483648' keeps 9 digits, so '2147483648'
                    ' becomes 214748364. A signed one beyond '-2147483648' keeps 10 characters
                    ' including the sign.
                    If cdMinus Then
                        If cdC2C.Length >= 12 Then
                            嚏.Beep()
                            If DOPL.秬(cdC2C, 11).CompareTo("-2147483648") > 0 Then
                                cdC2C = DOPL.秬(cdC2C, 10)
                            Else
                                cdC2C = DOPL.秬(cdC2C, 11)
                            End If
                        ElseIf cdC2C.Length >= 11 AndAlso cdC2C.CompareTo("-2147483648") > 0 Then
                            嚏.Beep()
                            cdC2C = DOPL.秬(cdC2C, 10)
                        End If
                    Else
                        If cdC2C.Length >= 11 Then
                            嚏.Beep()
                            If DOPL.秬(cdC2C, 10).CompareTo("2147483648") >= 0 Then
                                cdC2C = DOPL.秬(cdC2C, 9)
                            Else
                                cdC2C = DOPL.秬(cdC2C, 10)
                            End If
                        ElseIf cdC2C.Length >= 10 AndAlso cdC2C.CompareTo("2147483648") >= 0 Then
                            嚏.Beep()
                            cdC2C = DOPL.秬(cdC2C, 9)
                        End If
                    End If
                    Return WrpInteger.valueOf(DOPL.誦(cdC2C))
                Else
                    Return WrpInteger.valueOf(0)
                End If
            End If
        ElseIf 咸() Then
            If cdTit2 Is Nothing OrElse cdTit2.Length = 0 Then
                咐 = 0
                Return Nothing
            Else
                ' Runs the same scan as the Integer branch, with cdS5 as the state stored in 咐.
                cdw1u = False
                cdS5 = 0
                cdC2C = String.Empty
                keta1 = cdTit2.Length
                For is1 = 1 To keta1
                    ch = DOPL.祓(cdTit2, is1)
                    If ch >= "1"c AndAlso ch <= "9"c Then
                        If cdS5 > 0 Then
                            cdS5 = cdS5 + 1
                        End If
                        If cdS5 <= -1000 Then cdS5 = 0
                        If cdS5 < 0 Then
                            cdS5 = 1 - cdS5
                        End If
                        cdC2C = cdC2C & ch
                        cdw1u = True
                    ElseIf ch = "0"c Then
                        If cdS5 > 0 Then
                            cdS5 = cdS5 + 1
                            cdC2C = cdC2C & ch
                        ElseIf cdS5 <= -1000 Then
                            cdS5 = -1001
                            cdC2C = "-0"
                        ElseIf cdS5 < 0 Then
                            cdS5 = cdS5 - 1
                            cdC2C = cdC2C & ch
                        Else
                            cdC2C = cdC2C & ch
                        End If
                        cdw1u = True
                    ElseIf ch = "."c Then
                        If cdS5 = 0 Then
                            cdS5 = 1
                            cdC2C = cdC2C & ch
                        ElseIf cdS5 <= -1000 Then
                            cdS5 = -1
                            cdC2C = "-0."
                        Else
                            嚏.Beep()
                        End If
                    ElseIf ch = "+"c OrElse ch = "-"c Then
                        If is1 = 1 Then
                            cdC2C = DOPL.諢(ch, 1)
                            If ch = "-"c Then
                                cdS5 = -1000
                            End If
                        Else
                            嚏.Beep()
                        End If
                    ElseIf ch = "\"c OrElse ch = ","c Then
                    ElseIf ch = " "c Then
                    Else
                        嚏.Beep()
                    End If
                Next
                咐 = CShort(cdS5)
                ' With no digit typed the result is a zero WrpDecimal, not Nothing.
                If cdw1u Then
                    Dim Long1 As Integer

                    Long1 = 0
                    If DOPL.祟(cdC2C) = "-"c Then Long1 = 1

                    ' Lengths are capped for Decimal precision, with Long1 counting a leading '-'.
                    ' With a point, text starting '0.' keeps at most 30 characters plus Long1,
                    ' other text 29 plus Long1, and at most 28 digits after the point. Without a
                    ' point, 28 digits plus Long1 are kept.
                    index = DOPL.秕(cdC2C, ".")
                    If index > 0 Then
                        If cdC2C.StartsWith("0.") AndAlso cdC2C.Length >= 31 + Long1 Then
                            嚏.Beep()
                            cdC2C = DOPL.秬(cdC2C, 30 + Long1)
                        ElseIf (cdC2C.StartsWith("0.") = False) AndAlso cdC2C.Length >= 30 + Long1 Then
                            嚏.Beep()
                            cdC2C = DOPL.秬(cdC2C, 29 + Long1)
                        ElseIf cdC2C.Length - index > 28 Then
                            嚏.Beep()
                            cdC2C = DOPL.秬(cdC2C, index + 28)
                        End If
                    Else
                        If cdC2C.Length >= 29 + Long1 Then
                            嚏.Beep()
                            cdC2C = DOPL.秬(cdC2C, 28 + Long1)
                        End If
                    End If
                    Return New WrpDecimal(cdC2C)
                Else
                    Return WrpDecimal.valueOf(Decimal.Zero)
                End If
            End If

        ElseIf 咢() Then
            ' Boolean kind: empty text is Nothing, text that DOPL.禮 reduces to nothing is False,
            ' and anything else is True.
            If cdTit2 Is Nothing OrElse cdTit2.Length = 0 Then
                Return Nothing
            ElseIf DOPL.禮(cdTit2).Length = 0 Then
                Return New WrpBoolean(False)
            Else
                Return New WrpBoolean(True)
            End If
        ElseIf 嚏.嫺 Then
            咐 = 0
            ' With 嚏.嫺 set, the remaining kinds get the text exactly as passed in, before casing.
            Return cdTpStr
        Else
            Dim cdTrimmed As String
            cdTrimmed = DOPL.齋(cdTstp)
            ' Emptiness is judged on the trimmed text. When it is empty and KeyInOkClass is 77,
            ' leading characters with code 12288 are counted, and that many are kept as the value
            ' if there are any; otherwise the value is Nothing.
            If cdTrimmed Is Nothing OrElse cdTrimmed.Length = 0 Then
                咐 = 0
                If KeyInOkClass = 77 Then
                    cdIdx = 0
                    If cdTstp.Length <> 0 Then
                        Do While AscW(DOPL.祓(cdTstp, cdIdx + 1)) = 12288
                            cdIdx = cdIdx + 1
                        Loop
                    End If
                    If cdIdx = 0 Then
                        Return Nothing
                    Else
                        Return 嚏.na(DOPL.秬(cdTstp, cdIdx))
                    End If
                Else
                    Return Nothing
                End If
            ElseIf 嚏.婪 Then
                咐 = 0
                Return 嚏.na(cdTstp)
            Else
                咐 = CShort(FormSuper.LenWid(cdTstp) - FormSuper.LenWid(cdTrimmed))
                ' Without 嚏.婪 the trimmed text is stored, and 咐 records how much width trimming
                ' removed.
                Return 嚏.na(cdTrimmed)
            End If
        End If
    End Function

    Friend Function 咄(ByVal val As String) As String
        Dim is1 As Integer
        Dim cdTpStr As String = CalculateCharacterCasing(val)
        Dim Pos As Integer = 1
        Dim LenSum As Integer = 0
        Dim Swk As String = String.Empty

        ' Each run of non-separator format characters takes that many characters from the cased
        ' input, and each '-', '.', '/' or ':' in the format is copied in. With FormatChr
        ' '9999/99/99', '12345678' gives '1234/56/78', and input beyond the format's length is
        ' dropped.
        For is1 = 1 To FormatChr.Length
            Dim fc As Char = DOPL.祓(FormatChr, is1)
            Select Case fc
                Case "-"c, "."c, "/"c, ":"c
                    If LenSum > 0 Then
                        If Pos = 1 Then
                            Swk = Swk & DOPL.秬(cdTpStr, LenSum)
                        Else
                            Swk = Swk & DOPL.諠(cdTpStr, Pos, LenSum)
                        End If
                    End If
                    Swk = Swk & fc
                    Pos = Pos + LenSum
                    LenSum = 0
                Case Else
                    LenSum = LenSum + 1
            End Select
        Next
        If LenSum > 0 Then
            Swk = Swk & DOPL.諠(cdTpStr, Pos, LenSum)
        End If
        Return CStr(嚏.na(Swk))
    End Function

    Public Sub InOutModeItem(ByVal ps_InOutString As String)
        嚏.疚("InOutModeItem")
        ' Refused outright while 嚏.嬾 is set. Otherwise the string must pass 嚏.壗 before 嚏.壑 stores
        ' it for this item's CpPx.
        If 嚏.嬾 Then
            Throw New WorkFrameException("｢FormBase のメソッド InOutModeN に移行してください (InOutMode2)｣")
        End If

        If 嚏.壗(ps_InOutString) = False Then
            Throw New WorkFrameException("｢パラメタの入出の値 '" & ps_InOutString & "' の誤り (InOutModeItem)｣")
        End If
        嚏.壑(CpPx, ps_InOutString)
    End Sub

    Friend Function 呶(ByVal OldItem As ItemBase) As Boolean
        啝 = OldItem.啝
        嚏.齎(CpPx, CpPx)
        Dim RetlCode As Boolean
        ' The in/out codes and the 嚏.齎 call happen regardless. The rest of the old item's state is
        ' copied unless it is a status-8 item holding a value, list items always being copied, and
        ' the result tells whether the copy happened.
        If (OldItem.StatusC <> 8 OrElse OldItem.哢(OldItem.cuVal)) OrElse OldItem.IsListItem() Then
            咆 = OldItem.咆
            cuVal = OldItem.cuVal
            Incoherent = True
            嘯 = OldItem.嘯
            TpStr = OldItem.TpStr
            噤 = OldItem.噤
            RelCheckList = OldItem.RelCheckList
            Modified = OldItem.Modified
            ' MaxLength, KeyInOkClass and FormatChr go through their setters. A difference from
            ' this item's current setting can therefore also add RPGCHANGE bits to 嘲 and set
            ' Incoherent.
            MaxLength = OldItem.MaxLength
            AutoEnter = OldItem.AutoEnter
            KeyInOkClass = OldItem.KeyInOkClass
            嚊 = OldItem.嚊
            嚀 = OldItem.嚀
            嚆 = OldItem.嚆
            StatusC = OldItem.StatusC
            嚔 = OldItem.嚔
            喙 = -1
            ExStatus = OldItem.ExStatus
            ' Derived classes copy their own extra state here.
            PropertyPx(OldItem)
            exVal = OldItem.exVal
            噪 = OldItem.噪
            噬 = OldItem.噬
            FormatChr = OldItem.FormatChr
            噫 = OldItem.噫
            Dim OpenBlk As Integer
            OpenBlk = 嚏.贄(CpPx)
            If OpenBlk >= 0 Then
                '項目を埋め込むブロックを確定し、埋め込む
                嚏.贏(OpenBlk, OldItem)
                嚏.贍(OpenBlk, OpenBlk, 0)
            End If
            ' Listeners are told only when either side's status is 5 or lower, the range that
            ' covers pending checks and error states.
            If StatusC <= 5 OrElse OldItem.StatusC <= 5 Then
                NotifyStatusChanged()
            End If
            RetlCode = True
        Else
            RetlCode = False
        End If
        呶 = RetlCode
    End Function

    Friend Overridable Sub PropertyPx(ByVal OldItem As ItemBase)
    End Sub

    Friend Sub 咀(ByVal NewItem As ItemBase)
        ' Copies in the opposite direction to 呶 and always runs, including Incoherent, 啝 and
        ' iImeMode. NewItem's MaxLength, KeyInOkClass and FormatChr setters apply their
        ' change-flag rules to NewItem.
        NewItem.咆 = 咆
        NewItem.cuVal = cuVal
        NewItem.嘯 = 嘯
        NewItem.TpStr = TpStr
        NewItem.噤 = 噤
        NewItem.RelCheckList = RelCheckList
        NewItem.Modified = Modified
        NewItem.Incoherent = Incoherent
        NewItem.啝 = 啝
        NewItem.MaxLength = MaxLength
        NewItem.AutoEnter = AutoEnter
        NewItem.KeyInOkClass = KeyInOkClass
        NewItem.嚊 = 嚊
        NewItem.嚀 = 嚀
        NewItem.嚆 = 嚆
        NewItem.StatusC = StatusC
        NewItem.嚔 = 嚔
        NewItem.ExStatus = ExStatus
        ' Derived classes copy their own extra state here.
        BackUpPropertyPx(NewItem)
        NewItem.iImeMode = iImeMode
        NewItem.exVal = exVal
        NewItem.噪 = 噪
        NewItem.噬 = 噬
        NewItem.FormatChr = FormatChr
        NewItem.噫 = 噫
    End Sub

    Friend Overridable Sub BackUpPropertyPx(ByVal NewItem As ItemBase)
    End Sub

    Protected Function ReformatDecimal(ByVal value As String) As String
        Dim pos As Integer = DOPL.秕(value, ".")
        Dim sb As New System.Text.StringBuilder()
        ' The part from the point onward is kept unchanged. The integer part is walked right to
        ' left, dropping old commas and inserting one before every DOPL.DigitGroupSize() digits,
        ' while other characters such as '-' stay. With a group size of 3, '-1234567.5' becomes
        ' '-1,234,567.5' and '1,23' becomes '123'.
        If pos = 0 Then
            pos = value.Length + 1
        Else
            sb.Append(DOPL.諠(value, pos))
        End If
        Dim count As Integer = 0
        Do While pos > 1
            Dim ch As Char = DOPL.祓(value, pos - 1)
            If DOPL.IsDigitChar(ch) Then
                If count = DOPL.DigitGroupSize() Then
                    count = 0
                    sb.Insert(0, ","c)
                End If
                sb.Insert(0, ch)
                count = count + 1
            ElseIf ch <> ","c Then
                sb.Insert(0, ch)
            End If
            pos = pos - 1
        Loop
        ' A leading backslash is added when the format started with one, as recorded by
        ' setupFormatChr, unless the text already begins with it.
        If _useSeparatorNotInFormat AndAlso sb(0) <> "\"c Then
            sb.Insert(0, "\"c)
        End If
        Return sb.ToString()
    End Function

    Private Function ToSimpleString(ByVal Val As Object) As String
        ' 蹂 returns early for Nothing, so Val always has a value here.
        If TypeOf Val Is String Then
            Return CStr(Val)
        ElseIf TypeOf Val Is WrpDecimal Then
            Return DirectCast(Val, WrpDecimal).toString()
        ElseIf TypeOf Val Is WrpInteger Then
            Return DirectCast(Val, WrpInteger).toString()
        Else
            Return Val.ToString()
        End If
    End Function
End Class
