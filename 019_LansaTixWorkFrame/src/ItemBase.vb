''' <summary>
''' Sealed item class that reads and writes an item's current value, which is held in the inherited
''' cuVal. The three public setters check the runtime type of the argument against the item's
''' declared data type. They then pass it to setValueSC, which applies format editing or conversion,
''' stores the value and string form, marks the item Incoherent and adjusts related items through
''' Monitor. Each public entry point first calls Monitor.checkCallable with its own name. CopyIB
''' copies this item's definition onto another item and resets that item's runtime state.
''' </summary>
Public NotInheritable Class ItemBase

    Inherits ItemCentral

    Public Const CHECK_OK As Integer = 0
    Public Const CHECK_NG As Integer = 1

    Public Const PROMPT_NoValue As String = Nothing
    Public Const UNPROMPT_NoValue As String = Nothing

    Public Const BEGINPRGALCL_Allow As Boolean = True
    Public Const BEGINPRGALCL_Deny As Boolean = False

    Public Const CLOSEBLCL_Allow As Boolean = True
    Public Const CLOSEBLCL_Deny As Boolean = False

    Public Const OPENALCL_Allow As Boolean = True
    Public Const OPENALCL_Deny As Boolean = False

    Protected Friend Sub New(ByVal pm_FBSC As FormBase)
        MyBase.New(pm_FBSC)
        Return
    End Sub

    Public Function invokeLocal(ByVal pm_RmObject As Object) As Object
        Dim cl_target As Object
        Monitor.checkCallable("invokeLocal")
        ' Refused while both Monitor flags are set; the message says that when transfer-count
        ' minimisation is specified, this call cannot be used inside the Current, Next, Prev,
        ' First and Last hooks.
        If (Monitor._joinFormToLocal AndAlso Monitor._areCheckingFormToLocals) Then
            Throw New WorkFrameException("｢転送回数最少化の指定がされているので､ " & _
                                        "フックメソッド Current, Nexth, Prev, " & _
                                        "First, Last の中では使用できません (invokeLocal)｣")
        End If
        ' The lookup is keyed by the argument together with this item's CpPx.
        cl_target = Monitor.searchValue(pm_RmObject, CpPx)
        Return cl_target
    End Function

    ''' <summary>
    ''' The CpPx parameter shadows the inherited member, so setCpPx receives the argument. Edit and
    ''' key-in settings, format and type come from this item, while status, uxIndex (-1), ExStatus,
    ''' exVal, spaceCount, Incoherent and SubStatusC are reset on the target.
    ''' </summary>
    Friend Sub CopyIB(ByVal fl_ibSC As ItemBase, ByVal CpPx As Integer)
        Monitor.checkCallable("CopyIB")
        fl_ibSC.ModifyAllow = ModifyAllow
        fl_ibSC.MaxLength = MaxLength
        fl_ibSC.AutoEnter = AutoEnter
        fl_ibSC.KeyInOkClass = KeyInOkClass
        fl_ibSC.KeyInOk = KeyInOk
        fl_ibSC.KeyTrnsfRule = KeyTrnsfRule
        fl_ibSC.KeyTrnsfMode = KeyTrnsfMode
        fl_ibSC.setStatusC(0)
        fl_ibSC.uxIndex = -1
        fl_ibSC.ExStatus = 0
        fl_ibSC.setFormDataType(getFormDataType())
        fl_ibSC.ItemAttr = ItemAttr
        fl_ibSC.setTypeA(TypeA)
        fl_ibSC.exVal = Nothing
        fl_ibSC.CurAttr = CurAttr
        fl_ibSC.spaceCount = 0
        fl_ibSC.FormatChr = FormatChr
        fl_ibSC.RleGrpNO = RleGrpNO
        fl_ibSC.setCpPx(CpPx)
        fl_ibSC.Incoherent = False
        fl_ibSC.SubStatusC = 0
    End Sub

    ''' <summary>
    ''' Both branches return cuVal as stored, including wrapper objects.
    ''' </summary>
    Public Function getValue() As Object
        If cuVal Is Nothing Then
            Return Nothing
        Else
            Return cuVal
        End If
    End Function

    ''' <summary>
    ''' Unwraps WrpDecimal, WrpInteger and WrpBoolean into a Nullable of the matching primitive
    ''' type; strings and any other values are returned unchanged.
    ''' </summary>
    Public Function getValueNullable() As Object

        If cuVal Is Nothing Then
            Return Nothing
        ElseIf TypeOf (cuVal) Is String Then
            Return cuVal
        ElseIf TypeOf (cuVal) Is WrpDecimal Then
            Dim sm_val As System.Nullable(Of Decimal) = CType(cuVal, WrpDecimal).DecimalV
            Return sm_val
        ElseIf TypeOf (cuVal) Is WrpInteger Then
            Dim sm_val As System.Nullable(Of Integer) = CType(cuVal, WrpInteger).IntegerV
            Return sm_val
        ElseIf TypeOf (cuVal) Is WrpBoolean Then
            Dim sm_val As System.Nullable(Of Boolean) = CType(cuVal, WrpBoolean).BooleanV
            Return sm_val
        Else
            Return cuVal
        End If

    End Function

    ''' <summary>
    ''' Checks run in order: Nothing clears the value; a string on a list or combo item is
    ''' normalised and mapped through searchListItems; a wrapper is accepted only if it matches the
    ''' item's type. Anything else is accepted only when the item has no specified data type. For
    ''' example, a WrpInteger given to an item where isIntgr is false throws, unless the item's type
    ''' is unspecified.
    ''' </summary>
    Public Sub setValue(ByVal value As Object)
        Monitor.checkCallable("setValue")

        If value Is Nothing Then
            setValueSC(Nothing)
        ElseIf TypeOf (value) Is String AndAlso isLstCmbBx() Then
            setValueSC(searchListItems(Monitor.normalizeString(CStr(value))))
        ElseIf TypeOf (value) Is WrpDecimal AndAlso isNumeric() Then
            setValueSC(value)
        ElseIf TypeOf (value) Is WrpInteger AndAlso isIntgr() Then
            setValueSC(value)
        ElseIf TypeOf (value) Is WrpBoolean AndAlso isBoolean() Then
            setValueSC(value)
        Else
            If isNotSpecdDataType() Then
                setValueSC(value)
            Else
                Throw New WorkFrameException("｢パラメタの型に誤りがあります (setValue)｣")
            End If
        End If

    End Sub

    Public Sub setValueNullable(ByVal value As Object)

        Monitor.checkCallable("setValueNullable")

        Dim sm_value As Object

        ' The argument is first passed through Monitor.translateNullableValue; the same type rules
        ' as setValue then apply to the result.
        sm_value = Monitor.translateNullableValue(value)
        If sm_value Is Nothing Then
            setValueSC(Nothing)
        ElseIf TypeOf (sm_value) Is String AndAlso isLstCmbBx() Then
            setValueSC(searchListItems(Monitor.normalizeString(CStr(sm_value))))
        ElseIf TypeOf (sm_value) Is WrpDecimal AndAlso isNumeric() Then
            setValueSC(sm_value)
        ElseIf TypeOf (sm_value) Is WrpInteger AndAlso isIntgr() Then
            setValueSC(sm_value)
        ElseIf TypeOf (sm_value) Is WrpBoolean AndAlso isBoolean() Then
            setValueSC(sm_value)
        Else
            If isNotSpecdDataType() Then
                setValueSC(sm_value)
            Else
                Throw New WorkFrameException("｢パラメタの型に誤りがあります (setValueNullable)｣")
            End If
        End If

    End Sub

    Public Sub setItemValue(ByVal value As Object)

        Monitor.checkCallable("setItemValue")

        If value Is Nothing Then
            setValueSC(Nothing)
        ElseIf TypeOf (value) Is String AndAlso isLstCmbBx() Then
            setValueSC(searchListItems(Monitor.normalizeString(CStr(value))))
        ElseIf TypeOf (value) Is WrpDecimal AndAlso isNumeric() Then
            setValueSC(value)
        ElseIf TypeOf (value) Is WrpInteger AndAlso isIntgr() Then
            setValueSC(value)
        ElseIf TypeOf (value) Is WrpBoolean AndAlso isBoolean() Then
            setValueSC(value)
        Else
            If isNotSpecdDataType() Then
                setValueSC(value)
            Else
                Throw New WorkFrameException("｢パラメタの型に誤りがあります (setItemValue)｣")
            End If
        End If

        ' Same rules as setValue, except that afterwards the Modified flag is cleared.
        Me.Modified = 0

    End Sub

    Friend Sub setValueSC(ByVal valueSC As Object)

        Dim targetValue As Object
        Dim pxIntgPart As Integer

        ' Raises an error if called while the Init hook is running.
        If Monitor._areDealingInitHook Then
            Throw New WorkFrameException("｢Init フックメソッドの中なので使用できません (setValue)｣")
        End If

        Monitor._areSettingValue = True

        If isNumericFormat() AndAlso Monitor._areDealingEntryHook AndAlso WorkFrame.DOPL.rtrLflist(Monitor._fullFormflg) = "1"c Then
            pxIntgPart = WorkFrame.DOPL.rtrIntStr(Me.FormatChr, ".")
            If pxIntgPart > 0 Then
            End If
        End If

        ' During the entry hook, with the Monitor full-form flag at "1", a string given to a
        ' key-in item with a non-empty format is run through editByFormat. Otherwise the value
        ' passes through Monitor.convertValue only when conversion is active.
        If Monitor._areDealingEntryHook AndAlso WorkFrame.DOPL.rtrLflist(Monitor._fullFormflg) = "1"c AndAlso TypeOf (valueSC) Is String AndAlso Not Me.FormatChr Is Nothing AndAlso Me.FormatChr.Length <> 0 AndAlso Me.KeyInOk Then
            targetValue = Me.editByFormat(CStr(valueSC))
        Else
            targetValue = valueSC
            If Monitor._areConvertingValue Then
                targetValue = Monitor.convertValue(Me, targetValue)
            End If
        End If

        ' When _quietSetCpPx names this item's position, the value is only parked in
        ' Monitor._quietSetValue; cuVal, TpStr and the status stay unchanged.
        If Monitor._quietSetCpPx >= 0 AndAlso Monitor._quietSetCpPx = Me.CpPx Then
            Monitor._quietSetValue = targetValue
        Else
            ' The condition holds whenever the status is not already Incoherent, so on this path
            ' the status always ends as Incoherent.
            If (Not areSameValueO(Me.cuVal, targetValue)) OrElse Me.StatusC <> itemStatusC.Incoherent Then
                setStatusC(itemStatusC.Incoherent)
            End If

            Me.cuVal = targetValue
            ' TpStr is kept as the string form of the new cuVal.
            Me.TpStr = The_String(Me.cuVal)

            ' Items with TypeA 86 are left out of the adjustment of recurrent items.
            If Me.TypeA <> 86 Then
                Monitor._ajustRecurrentIBs(Me)
            End If
        End If

        ' These resets run on the quiet path as well.
        Me.Incoherent = True
        Monitor._areSettingValue = False
        Monitor.InitValStatus = 0

    End Sub

End Class
