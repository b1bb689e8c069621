''' <summary>
''' Abstract base for one form field. It holds the field's value (cuVal), its fixed-width internal
''' text (TpStr) and a status code, and converts between the value and the text. Values arrive
''' through CheckValueClass for ordinary storage or Derivative for computed and initial values; both
''' apply the casing rule and the form's optional value filter, then rebuild TpStr with ItmStrNi.
''' ValueTypeNew parses text back into a typed value and records in AlignOffset what ItmStrNi needs
''' to redisplay a partly typed number. ValueKind picks the branch in both directions, and the
''' casing code and input-mode digits come from the RepItem that FormA returns for this item's
''' position CpPx, so SetItemPosition must run before those lookups. Status, relation-check and
''' palette changes end in ShowCLs, which each subclass implements.
''' </summary>
Public MustInherit Class ItemSuper

  ''' <summary>
  ''' Owning form, set once by the constructor; every mode flag read here (NewStyleMode,
  ''' CompatibleMode, RecalcMode, pubEnterSimulate and others) and every RepItem lookup goes through
  ''' it.
  ''' </summary>
  Friend ReadOnly FormA As FormBase    'Formへの参照

  ''' <summary>
  ''' Kept equal to StatusC by SetStatusA; RelCheckFunc shifts only StatusC, so the two can differ
  ''' after relation checks are registered or released.
  ''' </summary>
  Friend StatusA As Short       '状態記録
  Friend DateZeroFill As Boolean
  ''' <summary>
  ''' ItmStrNi and FormatCHelper pad on the left only when this is 1; any other value pads or cuts
  ''' on the right.
  ''' </summary>
  Friend Alignment As Short     '1:右詰め
  ''' <summary>
  ''' Kind code read by the Is*Kind predicates; ItmStrNi and ValueTypeNew also test 3 directly for
  ''' dates, and ValueTypeNew tests 7 directly.
  ''' </summary>
  Friend ValueKind As Short     '値の種類
  Friend ItemAttr As Short
  ''' <summary>
  ''' Reset to 0 by CheckValueClass, and by Derivative unless it is called with mode 3.
  ''' </summary>
  Friend WorkCount As Integer
  Friend DateKind As Short
  Friend HoldOriginalHead As String = ""
  ''' <summary>
  ''' Only matters in CompatibleMode, where GetSimMode reports simulation only when this is 1.
  ''' </summary>
  Friend EnterSource As Short
  ''' <summary>
  ''' Under FormA.RestoreMode, CheckValueClass stores the current cuVal again and ignores the value
  ''' passed in.
  ''' </summary>
  Friend KeepValue As Boolean
  ''' <summary>
  ''' Bit set of template-related changes: 2 from FormatChr, 4 from MaxLength and 8 from
  ''' KeyInOkClass, recorded only outside pubGamenItemMode.
  ''' </summary>
  Friend ChangesA As Integer    '変更記録

  Friend Const EventHasExServ As Integer = 1
  Friend Const EventHasPvServ As Integer = 2
  Friend Const EventNoKyozonId As Integer = 4
  Friend Const EventNoFldId As Integer = 8

  '▼Public な項目
  Public Modified As Short
  ''' <summary>
  ''' Set True whenever the value or a display rule changes, so the shown text has to be rebuilt.
  ''' </summary>
  Public Incoherent As Boolean   '表示内容不正確 True:不正確
  Public AutoEnter As Short
  Friend ObjNextItem As Short

  ''' <summary>
  ''' Item position exposed as CpPx; it indexes the form's RepItem table and is range-checked
  ''' against FormA.PrpC in GetCLs.
  ''' </summary>
  Private ObjItemLinkage As Integer     '項目番号
  Private ObjTemplate As String = ""    'テンプレート
  Private ObjMaxLength As Short
  Private ObjOKChar As Short    '入力を許す文字のタイプ
  Private ObjItemType As Short  '項目の型コード
  ''' <summary>
  ''' Palette number, kept in 0–100 by SetCLs, so it fits the Byte type.
  ''' </summary>
  Friend PalettesColM As Byte = 0
  Friend PaletteChanged As Boolean = False

  '▼定数

  Friend Const StartPos As Short = 0
  Friend Const EndPos As Short = 1

  Friend Const MOD_IsDate As Short = 65
  Friend Const MOD_IsDateFr1 As Short = 97
  Friend Const MOD_IsNumeric As Short = 75
  Friend Const MOD_IsNumericFr1 As Short = 107
  Friend Const MOD_IsRight As Short = 72
  Friend Const MOD_IsDOTorZero As Short = 68
  Friend Const MOD_IsDecimal As Short = 78
  Friend Const MOD_IsPhoneNumber As Short = 79
  Friend Const MOD_IsFuncKey As Short = 45
  Friend Const MOD_IsCbo As Short = 67
  Friend Const MOD_IsMask As Short = 86
  Friend Const MOD_IsListView As Short = 73
  Friend Const MOD_IsLabelC As Short = 79
  Friend Const MOD_IsBoolean As Short = 111
  Friend Const MOD_IsRadioGroup As Short = 75

  Friend Const MOD_LetterCaseLower As Short = 76 '小文字化

  Friend Const RepMODITM_LugaMaxStr As Short = 82
  Friend Const RepMODITM_LugaMaxStrAbs As Short = 114
  Friend Const MOD_Default As Integer = 1

  '▼外部関連項目

  Public cuVal As Object
  ''' <summary>
  ''' Status code: SetStatusA writes 8 after normal storage and 7 after a derived value; 2 marks an
  ''' error; RelCheckFunc maps 6–8 to 3–5 while relation checks are pending and back once the list
  ''' empties.
  ''' </summary>
  Public StatusC As Short     'オブジェクト状態
  Public Const STATUS_Error As Short = 2
  Public Const STATUS_DerivedError As Short = -1
  ''' <summary>
  ''' Previous cuVal, captured by CheckValueClass just before it overwrites cuVal.
  ''' </summary>
  Public exVal As Object    '変更前の値
  Public ExStatus As Short

  ''' <summary>
  ''' Four 2-bit mode digits packed into one number with weights 64, 16, 4 and 1; position 1 is the
  ''' most significant digit.
  ''' </summary>
  Friend InOutState As Integer

  ''' <summary>
  ''' Fixed-width internal text of cuVal, built by ItmStrNi; the parameterless ValueTypeNew parses
  ''' it back.
  ''' </summary>
  Public TpStr As String = ""
  ''' <summary>
  ''' Pending relation checks, one character per check type, each held at most once; managed by
  ''' RelCheckFunc and cleared by CheckValueClass.
  ''' </summary>
  Friend RelCheckList As String = ""   '検査項目リスト

  Friend Const InOutMaskA As Integer = 1
  Friend Const InOutMaskD As Integer = 2
  Friend Const InOutMaskM As Integer = 4
  Friend Const InOutMaskS As Integer = 3
  Friend Const FlagOn As Boolean = True
  Friend Const FlagOff As Boolean = False

  Friend BackupChrLengthA As Short = 0
  ''' <summary>
  ''' Written by ValueTypeNew: 0 for dates and blanks, the numeric typing state for numbers, the
  ''' trimmed trailing width for strings. ItmStrNi takes the numeric state as its term argument to
  ''' redisplay partial input.
  ''' </summary>
  Friend AlignOffset As Short

  '------------------------------------------------

  Friend MustOverride Sub ShowCLs(ByVal pm_CLs As Integer)

  ''' <summary>
  ''' Stores the owning form; nothing else is initialised here, so the position, kind and template
  ''' must be set before values are stored.
  ''' </summary>
  Friend Sub New(ByVal RunPz As FormBase)
    Me.FormA = RunPz
  End Sub

  ''' <summary>
  ''' Hook that runs as the last step of CheckValueClass, after status 8 is set and RelCheckList is
  ''' cleared.
  ''' </summary>
  Friend Overridable Sub AfterCheckValueClass()

  End Sub

  ''' <summary>
  ''' Hook that Derivative calls with FormA.SuppressEvents forced True, after cuVal and TpStr hold
  ''' the new value and before status is decided.
  ''' </summary>
  Friend Overridable Sub AfterDerivative()

  End Sub

  Friend Overridable Sub AfterInitProcedure()

  End Sub

  Friend Overridable Sub OnLoadIncludingMenu(ByVal Phase As Short)

  End Sub

  ''' <summary>
  ''' Default item state of 0 for subclasses that do not override it.
  ''' </summary>
  Friend Overridable Function ItemSt() As Short
    ItemSt = 0
  End Function

  ''' <summary>
  ''' Called by SetCLs on every call, even when the palette number did not change.
  ''' </summary>
  Friend Overridable Sub ApplyPalette(ByVal pm_Palettes As Integer)

  End Sub
  ''' <summary>
  ''' Keeps both status fields in step; Derivative and CheckValueClass use this, while RelCheckFunc
  ''' writes StatusC alone.
  ''' </summary>
  Friend Sub SetStatusA(ByVal pm_Stav As Short)
    StatusC = pm_Stav
    StatusA = pm_Stav
  End Sub
  ''' <summary>
  ''' ORs the given bits into AutoEnter, leaving the bits already set in place.
  ''' </summary>
  Friend Sub SetAutoEnter(ByVal pm_Bit As Integer)
    AutoEnter = AutoEnter Or pm_Bit
  End Sub
  Friend Sub ClearAutoEnter(ByVal pm_Bit As Integer)
    AutoEnter = AutoEnter And pm_Bit
  End Sub
  ''' <summary>
  ''' Returns a three-character string built from the key-in class code, ObjNextItem and the
  ''' RepItem's letter-case code, each turned into a character by DOPL.ChrW in that order.
  ''' </summary>
  Public Function GetCharacterSet() As String   '入力可能な文字

    Dim RepItemJs As RepItem

    RepItemJs = FormA.GetRepItem(FormA.GetRepIndex(CpPx))

    GetCharacterSet = "" & DOPL.ChrW(KeyInOkClass) & DOPL.ChrW(ObjNextItem) & DOPL.ChrW(RepItemJs.LetterCase)

  End Function
  ''' <summary>
  ''' Sets CpPx, which decides the RepItem that casing, the character set and input modes are read
  ''' from.
  ''' </summary>
  Friend Sub SetItemPosition(ByVal pm_Position As Integer)

    ObjItemLinkage = pm_Position

  End Sub
  Public ReadOnly Property CpPx() As Integer
    Get
      CpPx = ObjItemLinkage
    End Get
  End Property  '項目番号

  Public Property FormatChr() As String     '日付，数値形式文字列
    Get
      FormatChr = ObjTemplate
    End Get
    Set(ByVal Value As String)
      ' Concatenating with "" turns Nothing into an empty string, so ObjTemplate never holds
      ' Nothing and the Equals test below cannot fail on null.
      Value = Value & ""
      If ObjTemplate.Equals(Value) Then Exit Property
      ' Outside pubGamenItemMode a real change marks the display stale and records bit 2 in
      ' ChangesA; an equal value has already left with no flags touched.
      If FormA.pubGamenItemMode = False Then
        Incoherent = True
        ChangesA = ChangesA Or 2
      End If
      ObjTemplate = Value
    End Set
  End Property
  Public Property MaxLength() As Short
    Get
      MaxLength = ObjMaxLength
    End Get
    Set(ByVal Value As Short)
      ' Same pattern as FormatChr: an equal value changes nothing, and a real change outside
      ' pubGamenItemMode records bit 4.
      If ObjMaxLength = Value Then Exit Property
      If FormA.pubGamenItemMode = False Then
        Incoherent = True
        ChangesA = ChangesA Or 4
      End If
      ObjMaxLength = Value
    End Set
  End Property
  Public Property KeyInOkClass() As Short     '入力許可文字クラス
    Get
      KeyInOkClass = ObjOKChar
    End Get
    Set(ByVal Value As Short)
      ' Same pattern again, recording bit 8.
      If KeyInOkClass = Value Then Exit Property
      If FormA.pubGamenItemMode = False Then
        Incoherent = True
        ChangesA = ChangesA Or 8
      End If
      ObjOKChar = Value
    End Set
  End Property
  Friend Sub SetItemTypeA(ByVal Value As Short)
    ObjItemType = Value
  End Sub    '項目データ型
  Public ReadOnly Property TypeA() As Short
    Get
      TypeA = ObjItemType
    End Get
  End Property

  ''' <summary>
  ''' Returns the stored palette only for a position inside 0 to FormA.PrpC−1; any other position
  ''' gives 0.
  ''' </summary>
  Public Function GetCLs() As Integer

    If CpPx >= 0 AndAlso CpPx < FormA.PrpC Then
      GetCLs = PalettesColM
    Else
      GetCLs = 0
    End If

  End Function

  Public Sub SetCLs(ByVal pm_Palettes As Integer)

    ' FormA.Enforce runs first with the method name before anything is validated or changed.
    FormA.Enforce("SetCLs")

    ' Values outside 0–100 throw before anything is stored; PaletteChanged is raised only on a
    ' real change and is never cleared here.
    If pm_Palettes < 0 OrElse pm_Palettes > 100 Then
      Throw New WorkFrameException("｢パラメタの誤り (SetCLs)｣")
    ElseIf PalettesColM <> pm_Palettes Then
      PalettesColM = pm_Palettes
      PaletteChanged = True
    End If

    ApplyPalette(pm_Palettes)

  End Sub

  ''' <summary>
  ''' Renders InOutState as four base-4 digits, most significant first. Example: 228 gives
  ''' remainders 0, 1, 2, 3 as it is divided by 4, and prepending each one yields "3210".
  ''' </summary>
  Public Function GetCurrentInOutMode() As String

    Dim Wajisiu As String = ""
    Dim i As Integer

    i = InOutState

    For a = 0 To 3
      Wajisiu = DOPL.IntStr(i Mod 4) + Wajisiu
      i = i \ 4
    Next a

    GetCurrentInOutMode = Wajisiu

  End Function

  ''' <summary>
  ''' Extracts one 2-bit digit: position 1 divides by 64, position 4 by 1, then takes the value mod
  ''' 4. Any other position throws. Example: 228 at position 2 gives (228\16) Mod 4 = 14 Mod 4 = 2.
  ''' </summary>
  Friend Function GetInOutModeOfMode(ByVal Postup As Integer) As Integer

    Dim j As Integer

    Select Case Postup
      Case 1
        j = 64
      Case 2
        j = 16
      Case 3
        j = 4
      Case 4
        j = 1
      Case Else
        Throw New WorkFrameException("64005,GetInOutModeOfMode")
    End Select

    GetInOutModeOfMode = (InOutState \ j) Mod 4

  End Function

  ''' <summary>
  ''' True only when the digit at that position is 3.
  ''' </summary>
  Friend Function IsModeMust(ByVal pm_Postup As Integer) As Boolean

    If GetInOutModeOfMode(pm_Postup) = 3 Then IsModeMust = True Else IsModeMust = False

  End Function

  ''' <summary>
  ''' True when the digit at that position is 2 or 3.
  ''' </summary>
  Friend Function IsModeAvailable(ByVal pm_Postup As Integer) As Boolean

    If GetInOutModeOfMode(pm_Postup) >= 2 Then IsModeAvailable = True Else IsModeAvailable = False

  End Function

  ''' <summary>
  ''' Like IsEnterable, but the key-in class must also differ from 45; position 3 never counts as
  ''' enterable.
  ''' </summary>
  Friend Function IsEnterableKey(ByVal pm_Postup As Integer) As Boolean

    If (pm_Postup <> 3) AndAlso (KeyInOkClass <> 45) AndAlso (GetInOutModeOfMode(pm_Postup) >= 2) Then
      IsEnterableKey = True
    Else
      IsEnterableKey = False
    End If

  End Function

  ''' <summary>
  ''' Position 3 always gives False; any other position needs a digit of 2 or more.
  ''' </summary>
  Friend Function IsEnterable(ByVal pm_Postup As Integer) As Boolean

    If (pm_Postup <> 3) AndAlso (GetInOutModeOfMode(pm_Postup) >= 2) Then
      IsEnterable = True
    Else
      IsEnterable = False
    End If

  End Function

  Friend Sub SetInOutModeOfCurrentCP()

    Dim RepItemJs As RepItem = FormA.GetRepItem(FormA.GetRepIndex(CpPx))

    ' The RepItem's InOutCode keeps the current mode in its upper part; integer division by 256
    ' extracts it.
    InOutState = RepItemJs.InOutCode \ 256

  End Sub

  Friend Sub SetClearWork0()

    Dim RepItemJs As RepItem = FormA.GetRepItem(FormA.GetRepIndex(CpPx))
    Dim MnrDmNumber As Integer

    ' Copies the low byte into both halves. Example: InOutCode 1000 has low byte 232, becomes
    ' 232*256+232 = 59624, and InOutState becomes 232.
    MnrDmNumber = RepItemJs.InOutCode And 255
    RepItemJs.InOutCode = MnrDmNumber * 256 + MnrDmNumber

    InOutState = RepItemJs.InOutCode \ 256

  End Sub

  ''' <summary>
  ''' With CompatibleMode, simulation also needs EnterSource = 1; otherwise pubEnterSimulate alone
  ''' decides.
  ''' </summary>
  Friend Function GetSimMode() As Boolean

    If FormA.CompatibleMode Then
      GetSimMode = (FormA.pubEnterSimulate AndAlso EnterSource = 1)
    Else
      GetSimMode = FormA.pubEnterSimulate
    End If

  End Function

  ''' <summary>
  ''' Compares values with no type conversion: Nothing equals only Nothing, and values of different
  ''' wrapper types are never equal, so the String "1" and WrpInteger 1 give False.
  ''' </summary>
  Friend Function IsEqual(ByVal vA As Object, ByVal vB As Object) As Boolean    '値の一致を判定

    If GetSimMode() Then
    End If
    ' Both Nothing counts as equal, while exactly one Nothing counts as unequal.
    If vA Is Nothing AndAlso vB Is Nothing Then
      IsEqual = True
    ElseIf (Not vA Is Nothing) AndAlso (Not vB Is Nothing) Then
      If vA Is vB Then
        IsEqual = True
      ElseIf TypeOf vA Is String AndAlso TypeOf vB Is String Then
        IsEqual = CStr(vA).Equals(CStr(vB))
      ElseIf TypeOf vA Is WrpDecimal AndAlso TypeOf vB Is WrpDecimal Then
        IsEqual = CType(vA, WrpDecimal).equals(CType(vB, WrpDecimal))
      ElseIf TypeOf vA Is WrpInteger AndAlso TypeOf vB Is WrpInteger Then
        IsEqual = (CType(vA, WrpInteger).intValue() = CType(vB, WrpInteger).intValue())
      ElseIf TypeOf vA Is WrpBoolean AndAlso TypeOf vB Is WrpBoolean Then
        IsEqual = (CType(vA, WrpBoolean).booleanValue() = CType(vB, WrpBoolean).booleanValue())
      Else
        IsEqual = False
      End If
    Else
      IsEqual = False
    End If

  End Function

  ''' <summary>
  ''' Decides emptiness. In simulation mode a zero integer, a zero decimal and False also count as
  ''' empty; otherwise only Nothing and blank or whitespace-only strings do.
  ''' </summary>
  Friend Function IsNullValue(ByVal vA As Object) As Boolean

    If GetSimMode() Then
      If vA Is Nothing Then
        IsNullValue = True
      ElseIf TypeOf vA Is String Then
        IsNullValue = CStr(vA).Trim.Equals("")
      ElseIf TypeOf vA Is WrpInteger Then
        IsNullValue = (CType(vA, WrpInteger).intValue() = 0)
      ElseIf TypeOf vA Is WrpDecimal Then
        IsNullValue = (CType(vA, WrpDecimal).equals(New WrpDecimal(Decimal.Zero)))
      ElseIf TypeOf vA Is WrpBoolean Then
        IsNullValue = (Not CType(vA, WrpBoolean).booleanValue())
      Else
        IsNullValue = False
      End If
    Else
      If vA Is Nothing Then
        IsNullValue = True
      ElseIf TypeOf vA Is String Then
        IsNullValue = CStr(vA).Trim.Equals("")
      Else
        IsNullValue = False
      End If
    End If

  End Function

  ''' <summary>
  ''' Stores a derived or initial value. Mode 3 skips the cancel check, the WorkCount reset and the
  ''' repaint of unchanged values; modes 2 and 4 need a derivation origin on the form.
  ''' </summary>
  Friend Sub Derivative(ByVal pm_InitVal As Integer, ByVal pm_Var As Object)

    Dim Joll As Object

    FormA.Enforce("Derivative")

    ' Mode 2 is refused when values are already derived by initial value, unless the form is
    ' recalculating.
    If Not FormA.RecalcMode AndAlso pm_InitVal = 2 AndAlso FormA.DerivedByInitVal Then
      Throw New WorkFrameException("65110,Derivative")
    End If
    ' Modes 2 and 4 throw when DerivedOrigin is empty, unless FormA.AllowNoOrigin permits it.
    If pm_InitVal = 2 OrElse pm_InitVal = 4 Then
      If FormA.DerivedOrigin Is Nothing OrElse FormA.DerivedOrigin.Length = 0 Then
        If Not FormA.AllowNoOrigin Then
          Throw New WorkFrameException("65120,Derivative")
        End If
      End If
    End If

    ' A pending DerivedCanceled flag is consumed here and skips this one assignment completely,
    ' leaving cuVal and status untouched.
    If pm_InitVal <> 3 Then
      If FormA.DerivedCanceled Then
        FormA.DerivedCanceled = False
        Exit Sub
      End If
      WorkCount = 0
    End If

    ' String values get the RepItem casing rule first; other values pass through unchanged.
    If TypeOf pm_Var Is String Then
      Joll = ApplyCharacterCasing(CStr(pm_Var))
    Else
      Joll = pm_Var
    End If

    ' The form's optional filter sees the cased value and may replace it.
    If FormA.HasValueFilter Then
      Joll = FormA.ng(DirectCast(CObj(Me), ItemBase), Joll)
    End If

    ' An unchanged value in a settled status (6 or above) is not stored again; it is only
    ' repainted, and only when a form instance exists or the value is non-null.
    If IsEqual(Joll, cuVal) AndAlso StatusC >= 6 Then
      If pm_InitVal <> 3 Then
        If (Not FormA.myForm Is Nothing) OrElse (Not cuVal Is Nothing) Then
          ShowCLs(FormA.GetCLs(CpPx))
        End If
      End If
    Else
      ' Stores the new value before the hook runs, so AfterDerivative sees the new cuVal and
      ' TpStr.
      cuVal = Joll
      Incoherent = True '表示内容不正確
      TpStr = ItmStrNi(cuVal)

      ' Saves and restores the caller's SuppressEvents setting so the hook cannot raise events,
      ' and nesting keeps the outer setting.
      Dim RunSupp As Boolean = FormA.SuppressEvents
      FormA.SuppressEvents = True
      AfterDerivative()
      FormA.SuppressEvents = RunSupp

      ' Resets Modified and the form's InitValStatus, so a derived value does not count as a user
      ' edit.
      SetInitValStatus()

      ' Status order: a derived error becomes a plain error; any status other than 6 becomes 7;
      ' status 6 is left alone and repainted only for modes other than 3 in CompatibleMode.
      If StatusC = STATUS_DerivedError Then
        SetStatusA(STATUS_Error)
        ShowCLs(FormA.GetCLs(CpPx))
      ElseIf StatusC <> 6 Then
        SetStatusA(7)
        ShowCLs(FormA.GetCLs(CpPx))
      ElseIf pm_InitVal <> 3 AndAlso FormA.CompatibleMode Then
        ShowCLs(FormA.GetCLs(CpPx))
      End If
    End If

  End Sub

  ''' <summary>
  ''' Default form: term 0 and the final-reply flag set, which gives the complete formatted text.
  ''' </summary>
  Friend Function ItmStrNi(ByVal pm_Val As Object) As String '項目内部文字列への取込み

    ItmStrNi = ItmStrNi(pm_Val, 0, True)

  End Function

  ''' <summary>
  ''' Builds the internal text of MaxLength display width, as measured by FormSuper.LenWid. pm_Term
  ''' carries the numeric typing state from AlignOffset, and clearing pm_LastReplyJFlag asks for the
  ''' partial form shown while input is still being typed.
  ''' </summary>
  Friend Function ItmStrNi(ByVal pm_Val As Object, ByVal pm_Term As Integer, _
      ByVal pm_LastReplyJFlag As Boolean) As String '項目内部文字列への取込み

    Dim Mxlen As Integer
    Dim AdjS As String
    Dim Adjt As Integer
    Dim TpXz As String
    Dim WidLen As Integer
    Dim AbsTerm As Integer
    Dim FracLen As Integer
    Dim DotPos As Integer
    Dim PostFmt As String
    Dim CurFrac As Integer
    Dim KakoSr33 As String

    Mxlen = MaxLength

    ' Wrapper types and strings take the typed branches below; any other value goes to label 113.
    If TypeOf pm_Val Is WrpDecimal OrElse _
        TypeOf pm_Val Is WrpInteger OrElse TypeOf pm_Val Is WrpBoolean Then
    ElseIf Not TypeOf pm_Val Is String Then
      GoTo 113
    End If

    If pm_Val Is Nothing Then
      If (Mxlen = 0) AndAlso (pm_Term > 0) AndAlso (Not pm_LastReplyJFlag) Then
        ItmStrNi = DOPL.StrDup(" "c, pm_Term)
      Else
        ItmStrNi = DOPL.StrDup(" "c, Mxlen)
      End If
      Exit Function
    End If

    ' Date: text that already contains a space is returned unpadded; otherwise it is formatted
    ' with FormatChr only when FormA.IsDateString accepts it.
    If ValueKind = 3 Then   '日付
      If DOPL.InStr(CStr(pm_Val), " ") > 0 Then
        ItmStrNi = CStr(pm_Val)
        Exit Function
      End If
      If FormA.NewStyleMode Then
        TpXz = CStr(pm_Val)
      ElseIf FormA.IsDateString(CStr(pm_Val)) Then
        TpXz = DOPL.FormatDate(CStr(pm_Val), FormatChr, False)
        ' A formatted date longer than the input keeps the input text.
        If TpXz.Length > CStr(pm_Val).Length Then
          TpXz = CStr(pm_Val)
        ElseIf DateZeroFill AndAlso DOPL.FirstChar(TpXz) >= "1"c AndAlso DOPL.FirstChar(TpXz) <= "9"c Then
          If FormatChr.ToLower.StartsWith("ggee") Then
            TpXz = "明01" & DOPL.Mid(CStr(pm_Val), 5)
          ElseIf FormatChr.ToLower.StartsWith("gggee") Then
            TpXz = "明治01" & DOPL.Mid(CStr(pm_Val), 7)
          Else
            Dim DatumTime As Date
            DatumTime = FormSuper.CVDate(TpXz)
            If DatumTime.CompareTo(New Date(1000, 1, 1)) < 0 Then TpXz = "0" & TpXz
          End If
        End If
      Else
        TpXz = CStr(pm_Val)
      End If
      TpXz = ApplyCharacterCasing(TpXz)
      ' Dates are cut to MaxLength width from the aligned side, then padded with spaces on the
      ' opposite side.
      If Alignment = 1 Then    '右詰め
        AdjS = FormSuper.RightWid(TpXz, Mxlen)
        Adjt = FormSuper.LenWid(AdjS)
        If Adjt < Mxlen Then AdjS = DOPL.StrDup(" "c, Mxlen - Adjt) + AdjS
      Else
        AdjS = FormSuper.LeftWid(TpXz, Mxlen)
        Adjt = FormSuper.LenWid(AdjS)
        If Adjt < Mxlen Then AdjS = AdjS + DOPL.StrDup(" "c, Mxlen - Adjt)
      End If
      ItmStrNi = AdjS
      Exit Function
    ElseIf IsBooleanKind() Then      'ブール
      If CType(pm_Val, WrpBoolean).booleanValue() Then
        ItmStrNi = "1"
      Else
        ItmStrNi = "0"
      End If
      Exit Function
    ElseIf Not IsNumericKind() Then        '文字列
      TpXz = ApplyCharacterCasing(CStr(pm_Val))
      ' FormatCHelper is used only when a template exists and this is the final reply; partial
      ' input instead gets pm_Term trailing spaces and goes straight to width fitting.
      If FormatChr Is Nothing OrElse FormatChr.Length = 0 Then
      ElseIf pm_LastReplyJFlag Then
        GoTo NoChrFixTest
      End If
      If Not pm_LastReplyJFlag Then TpXz = TpXz & DOPL.StrDup(" "c, pm_Term)
      GoTo FormatChrTest
NoChrFixTest:
      If ValueKind = 1 AndAlso FormatChr IsNot Nothing AndAlso FormatChr.Length <> 0 Then
        TpXz = FormatCHelper(TpXz.Trim)
      End If
FormatChrTest:
      ' Pads to MaxLength on the side away from the alignment, or cuts to MaxLength from the
      ' aligned side; MaxLength 0 returns the text unchanged.
      WidLen = FormSuper.LenWid(TpXz)
      If WidLen < Mxlen Then
        If Alignment = 1 Then
          ItmStrNi = DOPL.StrDup(" "c, Mxlen - WidLen) + TpXz
        Else
          ItmStrNi = TpXz + DOPL.StrDup(" "c, Mxlen - WidLen)
        End If
      ElseIf (WidLen > Mxlen) AndAlso (Mxlen > 0) Then
        If Alignment = 1 Then
          ItmStrNi = FormSuper.RightWid(TpXz, Mxlen)
        Else
          ItmStrNi = FormSuper.LeftWid(TpXz, Mxlen)
        End If
      Else
        ItmStrNi = TpXz
      End If
      Exit Function
    ElseIf IsIntegerKind() Then    '整数
      If FormatChr Is Nothing OrElse FormatChr.Length = 0 Then
        TpXz = DOPL.IntStr(DirectCast(pm_Val, WrpInteger).intValue())
        ' When the reply is not final, a term of -1000 means only a minus sign has been typed, so
        ' "-" is shown.
        If pm_LastReplyJFlag Then
        ElseIf pm_Term = -1000 Then
          TpXz = "-"
        End If
      Else
        TpXz = DOPL.FormatInt(DirectCast(pm_Val, WrpInteger).intValue(), PostFormat(FormatChr))
        If pm_LastReplyJFlag Then
        ElseIf pm_Term = -1000 Then
          TpXz = "-"
        End If
      End If
      WidLen = FormSuper.LenWid(TpXz)
      ' Right-aligned integers are only left-padded and never cut; left-aligned ones are padded or
      ' cut to MaxLength.
      If Alignment = 1 Then
        If WidLen < Mxlen Then
          TpXz = DOPL.StrDup(" "c, Mxlen - WidLen) + TpXz
        End If
      ElseIf WidLen < Mxlen Then
        TpXz = TpXz & DOPL.StrDup(" "c, Mxlen - WidLen)
      ElseIf (WidLen > Mxlen) AndAlso (Mxlen > 0) Then
        TpXz = FormSuper.LeftWid(TpXz, Mxlen)
      End If
      ItmStrNi = TpXz
      Exit Function
    End If

    ' AbsTerm−1 is the number of fraction digits typed; ValueTypeNew sets the term to 1 at the
    ' point and adds 1 for each digit after it.
    AbsTerm = pm_Term
    If AbsTerm < 0 Then AbsTerm = -pm_Term

    If Alignment = 1 Then
      If FormatChr Is Nothing OrElse FormatChr.Length = 0 Then
        TpXz = DirectCast(pm_Val, WrpDecimal).toString
        ' For partial input: -1000 shows "-", -1001 shows "-0", and a negative term on a zero
        ' value shows "-0." plus −term−1 zeros.
        If pm_LastReplyJFlag Then
        ElseIf pm_Term = -1000 Then
          TpXz = "-"
        ElseIf pm_Term = -1001 Then
          TpXz = "-0"
        ElseIf (pm_Term < 0) AndAlso CType(pm_Val, WrpDecimal).equals(New WrpDecimal(Decimal.Zero)) Then
          TpXz = "-0." & DOPL.StrDup("0"c, -pm_Term - 1)
        ElseIf AbsTerm >= 1 Then
          DotPos = DOPL.InStr(TpXz, ".")    '小数点の位置
          If DotPos = 0 Then
            FracLen = 0  '小数部の長さ
            TpXz = TpXz + "."
          Else
            FracLen = TpXz.Length - DotPos '小数部の長さ
          End If
          If AbsTerm - 1 > FracLen Then
            TpXz = TpXz & DOPL.StrDup("0"c, AbsTerm - FracLen - 1)
          End If
        End If
      Else    '書式あり
        ' Only the section of the template before the first ";" decides FracLen, the number of
        ' places after its point.
        DotPos = DOPL.InStr(FormatChr, ";")
        If DotPos = 0 Then
          PostFmt = PostFormat(FormatChr)
        Else
          PostFmt = PostFormat(DOPL.Left(FormatChr, DotPos - 1))
        End If
        DotPos = DOPL.InStr(PostFmt, ".")    '小数点の位置
        If DotPos = 0 Then
          FracLen = 0   '小数部の長さ
        Else
          FracLen = PostFmt.Length - DotPos '小数部の長さ
        End If
        TpXz = FormBase.FormatAndRound(DirectCast(pm_Val, WrpDecimal), PostFormat(FormatChr))
        If pm_LastReplyJFlag Then
        ElseIf pm_Term = -1000 Then
          TpXz = "-"
        ElseIf pm_Term = -1001 Then
          TpXz = "-0"
        ElseIf pm_Term < 0 Then
          TpXz = "-0." & DOPL.StrDup("0"c, -pm_Term - 1)
        ElseIf FracLen <> 0 Then
          TpXz = DirectCast(pm_Val, WrpDecimal).toString
          CurFrac = DOPL.InStr(TpXz, ".")    '小数点の位置
          If CurFrac > 0 Then CurFrac = TpXz.Length - CurFrac  '小数部の長さ
          ' While fewer digits than the template allows have been typed, the template is cut to
          ' the typed length. Example: "#,##0.00" with term 2 uses "#,##0.0".
          If AbsTerm <= FracLen Then
            TpXz = DOPL.FormatNum(TpXz, DOPL.Left(PostFmt, DotPos - 1 + AbsTerm))
          ElseIf CurFrac > FracLen Then
            TpXz = FormBase.FormatAndRound(New WrpDecimal(DOPL.Left(TpXz, TpXz.Length - CurFrac + FracLen)), PostFmt)
          Else
            TpXz = FormBase.FormatAndRound(DirectCast(pm_Val, WrpDecimal), PostFmt)
          End If
        End If
      End If
      ' Right-aligned decimals are left-padded only, never cut.
      WidLen = FormSuper.LenWid(TpXz)
      If WidLen < Mxlen Then
        TpXz = DOPL.StrDup(" "c, Mxlen - WidLen) + TpXz
      End If
    Else
      ' Left-aligned decimals are first fitted to MaxLength as plain text, then reformatted
      ' through the template when one exists.
      TpXz = DirectCast(pm_Val, WrpDecimal).toString
      If pm_LastReplyJFlag Then
      ElseIf pm_Term = -1000 Then
        TpXz = "-"
      ElseIf pm_Term = -1001 Then
        TpXz = "-0"
      ElseIf (pm_Term < 0) AndAlso CType(pm_Val, WrpDecimal).equals(New WrpDecimal(Decimal.Zero)) Then
        TpXz = "-0." & DOPL.StrDup("0"c, -pm_Term - 1)
      ElseIf AbsTerm >= 1 Then
        DotPos = DOPL.InStr(TpXz, ".")    '小数点の位置
        If DotPos = 0 Then
          FracLen = 0  '小数部の長さ
          TpXz = TpXz & "."
        Else
          FracLen = TpXz.Length - DotPos  '小数部の長さ
        End If
        If AbsTerm - 1 > FracLen Then
          TpXz = TpXz & DOPL.StrDup("0"c, AbsTerm - FracLen - 1)
        End If
      End If
      WidLen = FormSuper.LenWid(TpXz)
      If WidLen < Mxlen Then
        KakoSr33 = TpXz + DOPL.StrDup(" "c, Mxlen - WidLen)
      ElseIf (WidLen > Mxlen) AndAlso (Mxlen > 0) Then
        KakoSr33 = FormSuper.LeftWid(TpXz, Mxlen)
      Else
        KakoSr33 = TpXz
      End If
      ' A lone typed minus skips the template, so it is not parsed as a number.
      If Not pm_LastReplyJFlag AndAlso pm_Term = -1000 Then
        TpXz = KakoSr33
      ElseIf FormatChr IsNot Nothing AndAlso FormatChr.Length <> 0 Then
        TpXz = FormBase.FormatAndRound(New WrpDecimal(KakoSr33), PostFormat(FormatChr))
        WidLen = FormSuper.LenWid(TpXz)
        If WidLen < Mxlen Then
          TpXz = TpXz + DOPL.StrDup(" "c, Mxlen - WidLen)
        ElseIf (WidLen > Mxlen) AndAlso (Mxlen > 0) Then
          TpXz = FormSuper.LeftWid(TpXz, Mxlen)
        End If
      Else
        TpXz = KakoSr33
      End If
    End If

    ItmStrNi = TpXz
    Exit Function

113:
    ' Other object types use ToString, padded and then cut to MaxLength characters, not display
    ' width; Nothing becomes MaxLength spaces.
    If pm_Val Is Nothing Then
      ItmStrNi = DOPL.StrDup(" "c, Mxlen)
    Else
      ItmStrNi = DOPL.Left(pm_Val.ToString() & DOPL.StrDup(" "c, Mxlen), Mxlen)
    End If

  End Function

  ''' <summary>
  ''' Makes optional decimals fixed: in each ";" section, a fraction made of leading 0s followed
  ''' only by # becomes all 0s. Example: "0.##;-0.##" becomes "0.00;-0.00", while "0.#0" is left
  ''' unchanged.
  ''' </summary>
  Private Shared Function PostFormat(ByVal pm_JavaFmt As String) As String       '書式の小数部の整形

    ' The leading ";" lets each loop pass find the next separator from position 2, and the final
    ' Mid strips it off again.
    pm_JavaFmt = ";" & pm_JavaFmt

    Dim AdjE As String = ""
    Do While pm_JavaFmt IsNot Nothing AndAlso pm_JavaFmt.Length <> 0
      Dim SepPos As Integer = DOPL.InStrFrom(2, pm_JavaFmt, ";")
      Dim AdjA As String
      If SepPos = 0 Then
        AdjA = pm_JavaFmt
        pm_JavaFmt = ""
      Else
        AdjA = DOPL.Left(pm_JavaFmt, SepPos - 1)
        pm_JavaFmt = DOPL.Mid(pm_JavaFmt, SepPos)
      End If
      SepPos = DOPL.InStr(AdjA, ".")    'ピリオドの検索
      If SepPos > 0 Then
        Dim AdjB As String = DOPL.Left(AdjA, SepPos)
        Dim AdjC As String = DOPL.Mid(AdjA, SepPos + 1)
        Do While AdjC IsNot Nothing AndAlso AdjC.Length <> 0 AndAlso DOPL.FirstChar(AdjC) = "0"c
          AdjB = AdjB & "0"
          AdjC = DOPL.Mid(AdjC, 2)
        Loop
        If AdjC.Equals(DOPL.StrDup("#"c, AdjC.Length)) Then
          AdjA = AdjB & DOPL.StrDup("0"c, AdjC.Length)
        End If
      End If
      AdjE = AdjE & AdjA
    Loop

    PostFormat = DOPL.Mid(AdjE, 2)

  End Function

  ''' <summary>
  ''' Normal storage path: chooses the incoming value or keeps the current one, filters it,
  ''' normalises it by kind, then sets status 8 and clears the pending relation checks.
  ''' </summary>
  Friend Sub CheckValueClass(ByVal pm_Val As Object, ByVal pm_Status As Short)    '標準での格納時処理

    Dim xxa As Object

    If FormA.RestoreMode AndAlso KeepValue Then
      xxa = cuVal
    Else
      xxa = pm_Val
    End If

    If FormA.HasValueFilter Then
      xxa = FormA.ng(DirectCast(CObj(Me), ItemBase), xxa)
    End If

    ' exVal has to be captured before cuVal is replaced.
    exVal = cuVal

    If xxa Is Nothing Then
      cuVal = Nothing
    ElseIf IsDecimalKind() Then
      cuVal = ValueTypeNew(DirectCast(xxa, WrpDecimal).toString)
    ElseIf IsIntegerKind() Then
      cuVal = ValueTypeNew(DOPL.IntStr(DirectCast(xxa, WrpInteger).intValue()))
    ElseIf IsObjectKind() Then
      cuVal = xxa
    ElseIf IsBooleanKind() Then    'ブール
      cuVal = xxa
    Else
      cuVal = ValueTypeNew(CStr(xxa))
    End If

    ' TpStr is rebuilt from the normalised value, not from the raw input.
    ExStatus = pm_Status
    TpStr = ItmStrNi(cuVal)
    SetStatusA(8)

    RelCheckList = ""
    WorkCount = 0

    AfterCheckValueClass()

  End Sub

  Friend Sub SetInitValStatus()

    FormA.Enforce("SetInitValStatus")

    FormA.InitValStatus = 0
    Modified = 0
    Incoherent = True

  End Sub

  '相関関係の検査を登録・解除する

  Friend Function RelCheckFunc(ByVal pm_ExpType As Integer, ByVal pm_Call As Boolean) As Integer

    ' Registers (pm_Call False) or releases (pm_Call True) a relation check. The return value is 1
    ' only when the status is 2 or below. Example: status 8, registering one check gives 5, and
    ' releasing it gives 8 again.
    FormA.Enforce("RelCheckFunc")

    If pm_Call Then
      Dim CheckPos As Integer = RelCheckList.IndexOf(DOPL.ChrW(pm_ExpType)) + 1
      ' IndexOf and InStr must agree on where the check character sits; a mismatch throws.
      If CheckPos <> DOPL.InStr(RelCheckList, DOPL.StrDup(DOPL.ChrW(pm_ExpType), 1)) Then
        Throw New WorkFrameException("16110,RelCheckFunc")
      ElseIf CheckPos > 0 Then
        RelCheckList = DOPL.Left(RelCheckList, CheckPos - 1) & DOPL.Mid(RelCheckList, CheckPos + 1)  '検査項目リスト
      End If
      ' The status returns to 6–8 and repaints only once no checks remain pending.
      If StatusC >= 3 AndAlso StatusC <= 5 Then
        If RelCheckList Is Nothing OrElse RelCheckList.Length = 0 Then
          StatusC = CShort(StatusC + 3)
          ShowCLs(FormA.GetCLs(CpPx))
          RelCheckFunc = 0
          Exit Function
        End If
      End If
      If StatusC <= 2 Then
        RelCheckFunc = 1
      Else
        RelCheckFunc = 0
      End If
    Else
      ' Adds the check character only once, so registering the same type twice needs just one
      ' release.
      If RelCheckList.IndexOf(DOPL.ChrW(pm_ExpType)) < 0 Then
        RelCheckList = RelCheckList & DOPL.ChrW(pm_ExpType)
      End If
      If RelCheckList.IndexOf(DOPL.ChrW(pm_ExpType)) + 1 <> DOPL.InStr(RelCheckList, DOPL.StrDup(DOPL.ChrW(pm_ExpType), 1)) Then
        Throw New WorkFrameException("16120,RelCheckFunc")
      ElseIf StatusC >= 6 Then
        StatusC = CShort(StatusC - 3)
        ShowCLs(FormA.GetCLs(CpPx))
        RelCheckFunc = 0
      ElseIf StatusC <= 2 Then
        RelCheckFunc = 1
      Else
        RelCheckFunc = 0
      End If
    End If

  End Function

  ''' <summary>
  ''' Only for kind 1 with a template; anything else throws. Numeric text, optionally starting with
  ''' "-", is formatted with FormatChr, and other text passes through unchanged.
  ''' </summary>
  Friend Function FormatCHelper(ByVal pm_Haj As String) As String

    If ValueKind <> 1 Then
      Throw New WorkFrameException("15180,FormatCHelper")
    ElseIf FormatChr Is Nothing OrElse FormatChr.Length = 0 Then
      Throw New WorkFrameException("15190,FormatCHelper")
    End If

    Dim TmpDec As String
    If DOPL.IsNumeric(pm_Haj) Then
      TmpDec = DOPL.FormatNum(pm_Haj, FormatChr)
    ElseIf pm_Haj.StartsWith("-") AndAlso DOPL.IsNumeric(DOPL.Mid(pm_Haj, 2)) Then
      TmpDec = DOPL.FormatNum(pm_Haj, FormatChr)
    Else
      TmpDec = pm_Haj
    End If
    ' Right-aligned results are left-padded to MaxLength but never cut.
    If Alignment = 1 AndAlso FormSuper.LenWid(TmpDec) < MaxLength Then
      FormatCHelper = DOPL.StrDup(" "c, MaxLength - FormSuper.LenWid(TmpDec)) + TmpDec
    Else
      FormatCHelper = TmpDec
    End If

  End Function

  ''' <summary>
  ''' Passes Nothing through, since ApplyCharacterCasing throws on it.
  ''' </summary>
  Friend Function ApplyCasingIfAny(ByVal pm_Haj As String) As String

    If pm_Haj Is Nothing Then
      ApplyCasingIfAny = Nothing
    Else
      ApplyCasingIfAny = ApplyCharacterCasing(pm_Haj)
    End If

  End Function

  ''' <summary>
  ''' The RepItem letter-case code decides: MOD_LetterCaseLower lowercases, 85 uppercases, 45 leaves
  ''' the text alone, and any other code throws, as does a Nothing input.
  ''' </summary>
  Friend Function ApplyCharacterCasing(ByVal pm_Haj As String) As String      '大文字小文字による処理

    If pm_Haj Is Nothing Then
      Throw New WorkFrameException("16710,ApplyCharacterCasing")
    End If

    Dim RepItemJs As RepItem = FormA.GetRepItem(FormA.GetRepIndex(CpPx))
    Dim MojikumiKSl As Short = RepItemJs.LetterCase

    If MojikumiKSl = MOD_LetterCaseLower Then   '小文字化
      ApplyCharacterCasing = pm_Haj.ToLower
    ElseIf MojikumiKSl = 85 Then   '大文字化
      ApplyCharacterCasing = pm_Haj.ToUpper
    ElseIf MojikumiKSl = 45 Then
      ApplyCharacterCasing = pm_Haj
    Else
      Throw New WorkFrameException("16720,ApplyCharacterCasing")
    End If

  End Function

  ''' <summary>
  ''' Inverse of GetCurrentInOutMode: four digit characters weighted 64, 16, 4 and 1. Example:
  ''' "3210" gives 192+32+4+0 = 228.
  ''' </summary>
  Friend Shared Function GetInOutModeBySymbos(ByVal pm_Mode As String) As Short     '入出力モードの内部形式への変換
    GetInOutModeBySymbos = CShort(DOPL.ToInt(DOPL.CharAt(pm_Mode, 1)) * 64 + _
        DOPL.ToInt(DOPL.CharAt(pm_Mode, 2)) * 16 + _
        DOPL.ToInt(DOPL.CharAt(pm_Mode, 3)) * 4 + _
        DOPL.ToInt(DOPL.CharAt(pm_Mode, 4)))
  End Function
  ''' <summary>
  ''' Kinds 1, 3, 5, 6 and 7 are strings; 10 is integer; 12 and 14 are decimal; 21 is boolean; 31 is
  ''' object. Kind 13 matches none of the numeric predicates, so ItmStrNi treats it as text.
  ''' </summary>
  Friend Function IsStringKind() As Boolean
    Select Case ValueKind
      Case 1, 3, 5, 6, 7
        Return True
      Case Else
        Return False
    End Select
  End Function
  Friend Function IsNumericKind() As Boolean
    Select Case ValueKind
      Case 10, 12, 14
        Return True
      Case Else
        Return False
    End Select
  End Function

  Friend Function IsIntegerKind() As Boolean
    Select Case ValueKind
      Case 10
        Return True
      Case Else
        Return False
    End Select
  End Function

  Friend Function IsDecimalKind() As Boolean
    Select Case ValueKind
      Case 12, 14
        Return True
      Case 13
        Return False
      Case Else
        Return False
    End Select
  End Function

  Friend Function IsBooleanKind() As Boolean
    Select Case ValueKind
      Case 21
        Return True
      Case Else
        Return False
    End Select
  End Function

  Friend Function IsObjectKind() As Boolean
    Select Case ValueKind
      Case 31
        Return True
      Case Else
        Return False
    End Select
  End Function

  ''' <summary>
  ''' Parses the current TpStr.
  ''' </summary>
  Friend Function ValueTypeNew() As Object

    ValueTypeNew = ValueTypeNew(TpStr)

  End Function

  ''' <summary>
  ''' Turns internal or typed text into a typed value after applying casing; blank text gives
  ''' Nothing for every kind except integer and decimal, which give Nothing only when empty after
  ''' trimming.
  ''' </summary>
  Friend Function ValueTypeNew(ByVal pm_Str As String) As Object '項目内部文字列の値への取込み

    Dim TmpAs As String = ApplyCharacterCasing(pm_Str)
    Dim ColOStr As String = TmpAs.Trim
    Dim Pos As Integer
    Dim Todo As Integer
    Dim IsData As Boolean
    Dim ha As String
    Dim AdjC As Char
    Dim DotPos As Integer
    Dim Mnsgn As Boolean
    Dim BaseF As Integer
    Dim NtubaOStr As String
    Dim WjNm As Integer

    ' Dates: text is passed to NormalizeValue as typed when NewStyleMode is on, when it contains
    ' an inner space outside CompatibleMode, or when it is left-aligned and starts with a space.
    If ValueKind = 3 Then    '日付
      AlignOffset = 0
      If ColOStr Is Nothing OrElse ColOStr.Length = 0 Then   '空白の場合
        ValueTypeNew = Nothing
      ElseIf FormA.NewStyleMode Then
        ValueTypeNew = FormA.NormalizeValue(TmpAs)
      ElseIf DOPL.InStr(ColOStr, " ") > 0 AndAlso Not FormA.CompatibleMode Then
        ValueTypeNew = FormA.NormalizeValue(TmpAs)
      ElseIf Alignment = 0 AndAlso DOPL.FirstChar(TmpAs) = " "c Then
        ValueTypeNew = FormA.NormalizeValue(TmpAs)
      Else
        ' Bare digit runs are reshaped to slash form: 8 characters "12345678" become "1234/56/78",
        ' and 9 characters "abc.de.fg" become "abc/de/fg", dropping characters 4 and 7.
        If ColOStr.Length = 8 Then
          For Pos = 1 To 8
            If Not DOPL.IsDigit(DOPL.GetChar(ColOStr, Pos)) Then Exit For
          Next Pos
          ColOStr = DOPL.Left(ColOStr, 4) & "/" & DOPL.Mid(ColOStr, 5, 2) & "/" & DOPL.Right(ColOStr, 2)
        ElseIf ColOStr.Length = 6 AndAlso DOPL.Right(FormatChr, 2).ToUpper.Equals("MM") AndAlso FormA.CompatibleMode Then
          For Pos = 1 To 6
            If Not DOPL.IsDigit(DOPL.GetChar(ColOStr, Pos)) Then Exit For
          Next Pos
          ColOStr = DOPL.Left(ColOStr, 4) & "/" & DOPL.Mid(ColOStr, 5, 2)
        ElseIf ColOStr.Length = 9 Then
          ColOStr = DOPL.Left(ColOStr, 3) & "/" & DOPL.Mid(ColOStr, 5, 2) & "/" & DOPL.Right(ColOStr, 2)
        End If
        ' The reshaped text is kept only when its last two characters agree with the month or day
        ' that FormatDate produces for the template's ending; otherwise the original right-trimmed
        ' text is used.
        If FormA.IsDateString(ColOStr) Then
          If DOPL.Right(FormatChr, 2).ToUpper.Equals("MM") AndAlso DOPL.Right(ColOStr, 2).Equals(DOPL.Right(DOPL.FormatDate(ColOStr, "yyyy/MM", False), 2)) AndAlso FormA.CompatibleMode Then
            ValueTypeNew = FormA.NormalizeValue(DOPL.RTrim(ColOStr))
          ElseIf DOPL.Right(FormatChr, 2).ToUpper.Equals("DD") AndAlso DOPL.Right(ColOStr, 2).Equals(DOPL.Right(DOPL.FormatDate(ColOStr, "yyyy/MM/dd", False), 2)) Then
            ValueTypeNew = FormA.NormalizeValue(DOPL.RTrim(ColOStr))
          Else
            ValueTypeNew = FormA.NormalizeValue(DOPL.RTrim(TmpAs))
          End If
        Else
          ValueTypeNew = FormA.NormalizeValue(DOPL.RTrim(TmpAs))
        End If
      End If
    ElseIf ValueKind = 7 Then
      If ColOStr Is Nothing OrElse ColOStr.Length = 0 Then
        ValueTypeNew = Nothing
      Else
        ValueTypeNew = FormA.NormalizeValue(TmpAs)
      End If
    ElseIf IsIntegerKind() Then    '整数
      If ColOStr Is Nothing OrElse ColOStr.Length = 0 Then
        AlignOffset = 0
        ValueTypeNew = Nothing
      Else
        IsData = False
        Todo = 0
        ha = ""
        For Pos = 1 To ColOStr.Length
          AdjC = DOPL.GetChar(ColOStr, Pos)
          If AdjC >= "1"c AndAlso AdjC <= "9"c Then
            ' A nonzero digit turns the negative "-0.0…" count into a positive one. Example:
            ' "-0.05" gives -1000, -1001, -1, -2, then 1−(−2) = 3.
            If Todo > 0 Then Todo += 1
            If Todo <= -1000 Then Todo = 0
            If Todo < 0 Then Todo = 1 - Todo
            ha &= AdjC
            IsData = True
          ElseIf AdjC = "0"c Then
            If Todo > 0 Then
              Todo += 1
              ha &= AdjC
            ElseIf Todo <= -1000 Then
              Todo = -1001  '-0
              ha = "-0"
            ElseIf Todo < 0 Then
              Todo = Todo - 1
              ha &= AdjC
            Else
              ha &= AdjC
            End If
            IsData = True
          ElseIf AdjC = "."c Then
            If Todo = 0 Then
              Todo = 1
              ha &= AdjC
            ElseIf Todo <= -1000 Then
              Todo = -1
              ha = "-0."
            Else
              FormA.Beep()
            End If
          ElseIf AdjC = "+"c OrElse AdjC = "-"c Then      '最初の + - は符号として処理
            If Pos = 1 Then
              ha = DOPL.StrDup(AdjC, 1)
              If AdjC = "-"c Then Todo = -1000
            Else
              FormA.Beep()
            End If
          ElseIf AdjC = "\"c OrElse AdjC = ","c Then
          ElseIf AdjC <> " "c Then
            ' Backslash and comma are skipped silently and spaces are ignored; any other character
            ' beeps and is dropped.
            FormA.Beep()
          End If
        Next Pos

        AlignOffset = CShort(Todo)

        If IsData Then      '数値を検出した場合
          Mnsgn = False
          If DOPL.FirstChar(ha) = "-"c Then Mnsgn = True
          DotPos = DOPL.InStr(ha, ".")
          ' Integers beep on a point and join the digits on both sides of it.
          If DotPos > 0 Then
            FormA.Beep()
            ha = DOPL.Left(ha, DotPos - 1) & DOPL.Mid(ha, DotPos + 1)
          End If
          ' Clamps to 32-bit range by string comparison. Example: "-99999999999" (12 characters)
          ' compares its first 11 above "-2147483648" and is cut to "-999999999".
          If Mnsgn Then
            If ha.Length >= 12 Then
              FormA.Beep()
              If DOPL.Left(ha, 11).CompareTo("-2147483648") > 0 Then ha = DOPL.Left(ha, 10) Else ha = DOPL.Left(ha, 11)
            ElseIf ha.Length >= 11 AndAlso ha.CompareTo("-2147483648") > 0 Then
              FormA.Beep()
              ha = DOPL.Left(ha, 10)
            End If
          ElseIf ha.Length >= 11 Then
            FormA.Beep()
            If DOPL.Left(ha, 10).CompareTo("2147483648") >= 0 Then ha = DOPL.Left(ha, 9) Else ha = DOPL.Left(ha, 10)
          ElseIf ha.Length >= 10 AndAlso ha.CompareTo("2147483648") >= 0 Then
            FormA.Beep()
            ha = DOPL.Left(ha, 9)
          End If
          ValueTypeNew = New WrpInteger(DOPL.ToInt(ha))
        Else
          ' Text with only signs, points or ignored characters yields 0, not Nothing.
          ValueTypeNew = New WrpInteger(0)
        End If
      End If
    ElseIf IsDecimalKind() Then    '小数点付数値
      ' Same scan as the integer branch, but the point is kept and only the length is limited.
      If ColOStr Is Nothing OrElse ColOStr.Length = 0 Then
        AlignOffset = 0
        ValueTypeNew = Nothing
      Else
        IsData = False
        Todo = 0
        ha = ""
        For Pos = 1 To ColOStr.Length
          AdjC = DOPL.GetChar(ColOStr, Pos)
          If AdjC >= "1"c AndAlso AdjC <= "9"c Then
            If Todo > 0 Then Todo += 1
            If Todo <= -1000 Then Todo = 0
            If Todo < 0 Then Todo = 1 - Todo
            ha &= AdjC
            IsData = True
          ElseIf AdjC = "0"c Then
            If Todo > 0 Then
              Todo += 1
              ha &= AdjC
            ElseIf Todo <= -1000 Then
              Todo = -1001  '-0
              ha = "-0"
            ElseIf Todo < 0 Then
              Todo = Todo - 1
              ha &= AdjC
            Else
              ha &= AdjC
            End If
            IsData = True
          ElseIf AdjC = "."c Then
            If Todo = 0 Then
              Todo = 1
              ha &= AdjC
            ElseIf Todo <= -1000 Then
              Todo = -1
              ha = "-0."
            Else
              FormA.Beep()
            End If
          ElseIf AdjC = "+"c OrElse AdjC = "-"c Then  '最初の + - は符号として処理
            If Pos = 1 Then
              ha = DOPL.StrDup(AdjC, 1)
              If AdjC = "-"c Then Todo = -1000
            Else
              FormA.Beep()
            End If
          ElseIf AdjC = "\"c OrElse AdjC = ","c Then
          ElseIf AdjC <> " "c Then
            FormA.Beep()
          End If
        Next Pos

        AlignOffset = CShort(Todo)

        If IsData Then      '数値を検出した場合
          BaseF = 0
          If DOPL.FirstChar(ha) = "-"c Then BaseF = 1
          DotPos = DOPL.InStr(ha, ".")
          ' Length caps allow one more character for a leading minus and one more when the text
          ' starts "0."; the fraction is cut to at most 28 digits.
          If DotPos > 0 Then    '小数点がある場合
            If ha.StartsWith("0.") AndAlso ha.Length >= 31 + BaseF Then
              FormA.Beep()
              ha = DOPL.Left(ha, 30 + BaseF)
            ElseIf Not ha.StartsWith("0.") AndAlso ha.Length >= 30 + BaseF Then
              FormA.Beep()
              ha = DOPL.Left(ha, 29 + BaseF)
            ElseIf ha.Length - DotPos > 28 Then
              FormA.Beep()
              ha = DOPL.Left(ha, DotPos + 28)
            End If
          ElseIf ha.Length >= 29 + BaseF Then
            FormA.Beep()
            ha = DOPL.Left(ha, 28 + BaseF)
          End If
          ValueTypeNew = New WrpDecimal(ha)
        Else
          ValueTypeNew = New WrpDecimal(Decimal.Zero)
        End If
      End If
    ElseIf IsBooleanKind() Then      'ブール
      ' Blank gives Nothing; text that DOPL.RemoveZero reduces to "" gives False; anything else
      ' gives True.
      If ColOStr Is Nothing OrElse ColOStr.Length = 0 Then
        ValueTypeNew = Nothing
      ElseIf DOPL.RemoveZero(ColOStr).Equals("") Then
        ValueTypeNew = New WrpBoolean(False)
      Else
        ValueTypeNew = New WrpBoolean(True)
      End If
    Else    '文字列
      ' Strings are right-trimmed; blank text is Nothing except for key-in class 77, where a run
      ' of leading U+3000 ideographic spaces is kept as the value.
      NtubaOStr = DOPL.RTrim(TmpAs)
      If NtubaOStr Is Nothing OrElse NtubaOStr.Length = 0 Then
        AlignOffset = 0
        If KeyInOkClass = 77 Then
          WjNm = 0
          Do While DOPL.GetChar(TmpAs, WjNm + 1) = ChrW(&H3000)
            WjNm = WjNm + 1
          Loop
          If WjNm = 0 Then
            ValueTypeNew = Nothing
          Else
            ValueTypeNew = FormA.NormalizeValue(DOPL.Left(TmpAs, WjNm))
          End If
        Else
          ValueTypeNew = Nothing
        End If
      ElseIf FormA.CompatibleMode Then
        AlignOffset = 0
        ValueTypeNew = FormA.NormalizeValue(TmpAs)
      Else
        AlignOffset = CShort(FormSuper.LenWid(TmpAs) - FormSuper.LenWid(NtubaOStr))
        ValueTypeNew = FormA.NormalizeValue(NtubaOStr)
      End If
    End If

  End Function

  ''' <summary>
  ''' Inserts the template's -, ., / and : characters into the cased value; every other template
  ''' character consumes one value character. Example: template "999-9999" with "1234567" gives
  ''' "123-4567".
  ''' </summary>
  Friend Function FormatByTemplate(ByVal pm_Val As String) As String '文字列の書式に基づく整形

    Dim PartLen As Integer
    Dim FmtPos As Integer
    Dim AdjA As String
    Dim CasedVal As String = ApplyCharacterCasing(pm_Val)
    Dim IKE As String
    Dim PartStart As Integer = 1    '出力対象の先頭

    PartLen = 0
    IKE = ""

    ' The value should hold no separators, because separator positions in the template do not
    ' consume value characters.
    For FmtPos = 1 To FormatChr.Length
      Dim FmtChr As Char = DOPL.GetChar(FormatChr, FmtPos)
      Select Case FmtChr
        Case "-"c, "."c, "/"c, ":"c
          If PartLen > 0 Then
            If PartStart = 1 Then
              IKE = IKE & DOPL.Left(CasedVal, PartLen)
            Else
              IKE = IKE & DOPL.Mid(CasedVal, PartStart, PartLen)
            End If
          End If
          IKE = IKE & FmtChr

          PartStart = PartStart + PartLen
          PartLen = 0
        Case Else
          PartLen = PartLen + 1
      End Select
    Next FmtPos

    ' Adds whatever the template assigns after its last separator.
    If PartLen > 0 Then
      IKE = IKE & DOPL.Mid(CasedVal, PartStart, PartLen)
    End If
    AdjA = FormA.NormalizeValue(IKE)

    FormatByTemplate = AdjA

  End Function

  Public Sub InOutModeItem(ByVal pm_Mode As String)

    FormA.Enforce("InOutModeItem")

    ' This entry point is refused in NewStyleMode, and a mode string that FormA rejects throws
    ' before anything is written.
    If FormA.NewStyleMode Then
      Throw New WorkFrameException("｢FormBase のメソッド InOutModeN に移行してください (InOutMode2)｣")
    End If

    If Not FormA.IsValidInOutMode(pm_Mode) Then
      Throw New WorkFrameException("｢パラメタの入出の値 " & pm_Mode & _
          " が異常 (InOutModeItem)｣")
    End If

    ' FormA stores the four-digit mode for this position; InOutState here is not updated by this
    ' call.
    FormA.SetItemInOutMode(CpPx, pm_Mode)             '4桁の入出の値

  End Sub

End Class
