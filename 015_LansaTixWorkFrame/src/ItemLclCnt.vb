''' <summary>
''' Saves and restores one item to a binary stream: 垠 writes it and 垓 reads it back. Both handle the
''' same fields in the same order, so any change to one must be made in the other. The order is:
''' optional format fields chosen by the flag byte 嘲, then the current and previous values (cuVal,
''' exVal) in a layout picked by the type code 嚆, then one word packing four status counters with
''' three presence flags, then a word holding the repeat attribute. 嘲 only carries flags during a
''' call and is reset to 0 afterwards.
''' </summary>
Public MustInherit Class ItemLclCnt
    Inherits ItemSuper
    ''' <summary>
    ''' Marker bytes written ahead of a value. 垓 reads a YN marker only as zero or nonzero. Booleans
    ''' use the literal bytes 0, 1 and 2.
    ''' </summary>
    Private Const ValueMarkNone As Byte = 0
    Private Const ValueMarkTrue As Byte = 1
    Private Const ValueMarkFalse As Byte = 2
    Private Const ValueMarkInteger As Byte = 4

    ''' <summary>
    ''' The data type codes of 嚆 as the serializer groups them: the five string codes, the
    ''' integer code 10 (WrpInteger), the decimal codes 12 and 14 (WrpDecimal), Boolean 21 and
    ''' list 31, as the type tests of ItemSuper read them.
    ''' </summary>
    Friend Enum BasicDataTypeE As Short
        Perc = 1
        Num = 3
        Dlar = 5
        LclCur = 6
        ElmCur = 7
        YN = 10
        Int = 12
        Lng = 14
        Bln = 21
        Obj = 31
    End Enum

    ' コンストラクタ
    Friend Sub New(ByVal owner As FormBase)
        MyBase.New(owner)
    End Sub

    ' 直列化処理
    Friend Sub 垠(ByVal writer As System.IO.BinaryWriter)
        Dim ri As RepItem
        Dim TpString As String


        嚏.WriteUsInt29(writer, CpPx + 1)

        ' 形式データの出力
        If 嚏.嫗 = False Then
            ' Bit 0 of 嘲 is copied from bit 0 of AutoEnter. Bits 2, 4 and 8 must already be set by
            ' other code and decide which optional fields follow the flag byte.
            If (AutoEnter And 1) = 1 Then
                嘲 = CType(嘲 Or 1, Short)
            Else
                嘲 = CType(嘲 And (Not 1), Short)
            End If
            嚏.燬(writer, CByte(嘲))
            If (嘲 And 2) = 2 Then
                嚏.WriteStreamString(writer, NullToEmpty(FormatChr))
            End If
            ' MaxLength is written plus one and 垓 subtracts one, so a MaxLength of -1 goes out as
            ' 0.
            If (嘲 And 4) = 4 Then
                嚏.WriteUsInt15(writer, CType(MaxLength + 1, Short))
            End If
            If (嘲 And 8) = 8 Then
                嚏.爐(writer, KeyInOkClass)
            End If
            嘲 = 0
        End If

        ' VB Select Case does not fall through, so the five string-coded types jump to the shared
        ' Sejo block with GoTo.
        Select Case 嚆
            Case BasicDataTypeE.Perc : GoTo Sejo
            Case BasicDataTypeE.Num : GoTo Sejo
            Case BasicDataTypeE.Dlar : GoTo Sejo
            Case BasicDataTypeE.LclCur : GoTo Sejo
            Case BasicDataTypeE.ElmCur : GoTo Sejo
Sejo:
                ' A Nothing value is written as an empty string. 垓 turns each string back into a
                ' value with 嚏.na.
                If cuVal Is Nothing Then
                    TpString = String.Empty
                Else
                    TpString = CStr(cuVal)
                End If
                嚏.WriteStreamString(writer, NullToEmpty(TpString))
                Dim sExString As String
                If exVal Is Nothing Then
                    sExString = String.Empty
                Else
                    sExString = CStr(exVal)
                End If
                嚏.WriteStreamString(writer, NullToEmpty(sExString))

            ' 爍 writes each value and 垓 reads it back with 燵. The local strings set here are not
            ' written.
            Case BasicDataTypeE.Int, BasicDataTypeE.Lng
                TpString = "数値"
                嚏.爍(writer, cuVal)
                Dim sExString As String = "数値"
                嚏.爍(writer, exVal)

            ' A YN value is a marker byte (0 for Nothing, otherwise ValueMarkInteger) followed by
            ' the integer, but only when one is present.
            Case BasicDataTypeE.YN
                If cuVal Is Nothing Then
                    TpString = String.Empty
                    嚏.燬(writer, 0)
                Else
                    TpString = DOPL.誥(CType(cuVal, WrpInteger).intValue)
                    嚏.燬(writer, ValueMarkInteger)
                    嚏.爐(writer, CType(cuVal, WrpInteger).intValue)
                End If
                If exVal Is Nothing Then
                    嚏.燬(writer, 0)
                Else
                    嚏.燬(writer, ValueMarkInteger)
                    嚏.爐(writer, CType(exVal, WrpInteger).intValue)
                End If

            ' A Boolean is one byte: 0 for Nothing, 1 for True, 2 for False.
            Case BasicDataTypeE.Bln
                If cuVal Is Nothing Then
                    TpString = String.Empty
                    嚏.燬(writer, CByte(0))
                ElseIf CType(cuVal, WrpBoolean).booleanValue = True Then
                    TpString = "True"
                    嚏.燬(writer, CByte(1))
                Else
                    TpString = "False"
                    嚏.燬(writer, CByte(2))
                End If
                If exVal Is Nothing Then
                    嚏.燬(writer, CByte(0))
                ElseIf CType(exVal, WrpBoolean).booleanValue = True Then
                    嚏.燬(writer, CByte(1))
                Else
                    嚏.燬(writer, CByte(2))
                End If

            Case BasicDataTypeE.Obj
                TpString = "Object"
                嚏.爰(writer, cuVal)
                嚏.爰(writer, exVal)

            ' An unknown type code throws before any status data is written.
            Case Else
                Throw New WorkFrameException("1511,SerializeItem")
        End Select

        ' データ状態の出力
        If Me.StatusC >= 9 OrElse Me.StatusC < 0 Then
            Throw New WorkFrameException("1512,SerializeItem")
        End If
        If 嚔 >= 9 OrElse 嚔 < 0 Then
            Throw New WorkFrameException("1513,SerializeItem")
        End If
        If ExStatus >= 9 OrElse ExStatus < 0 Then
            Throw New WorkFrameException("1514,SerializeItem")
        End If
        ' Each counter must fit one base-9 digit, and Modified must be at most 4. The largest
        ' packed value is then 4*729 + 8*81 + 8*9 + 8 = 3644, which stays below the flag bit 4096.
        If Modified >= 5 OrElse Modified < 0 Then
            Throw New WorkFrameException("1515,SerializeItem")
        End If

        Dim shrt As Integer
        shrt = 0
        ' Flag 16384 is set only when the member TpStr differs from 蹂(cuVal). Otherwise 垓 rebuilds
        ' TpStr from cuVal, so the string is left out of the stream.
        If TpStr.Equals(蹂(cuVal)) = False Then
            shrt = shrt + 16384
        End If
        If RelCheckList IsNot Nothing AndAlso RelCheckList.Length <> 0 Then
            shrt = shrt + 8192
        End If
        If 噬 <> 0 Then
            shrt = shrt + 4096
        End If
        ' For example, Modified 1, StatusC 2, 嚔 0 and ExStatus 3 pack to 729 + 162 + 0 + 3 = 894.
        shrt = shrt + ((9 * 9 * 9) * Modified + (9 * 9) * StatusC + 9 * 嚔 + ExStatus)
        嚏.WriteUsInt15(writer, CType(shrt, Short))
        ' The flags are peeled off from the highest down, so the optional fields follow in the
        ' same order 垓 reads them.
        If shrt >= 16384 Then  'TpStrの出力
            嚏.WriteStreamString(writer, NullToEmpty(TpStr))
            shrt = shrt - 16384
        End If
        If shrt >= 8192 Then  '售の出力
            嚏.WriteStreamString(writer, NullToEmpty(RelCheckList))
            shrt = shrt - 8192
        End If
        If shrt >= 4096 Then  '噬の出力
            嚏.爐(writer, 噬)
            shrt = shrt - 4096
        End If

        ' 反復属性の出力
        ri = 嚏.getRI(嚏.GetQxFromPx(CpPx))
        嚏.WriteUsInt29(writer, (ri.呰 And (&HFF00)) + (啝 And (&HFF)))

        ' The trace shows the local display string, not the member TpStr.
        If FormLclCnt.論理ラインの実行を1行ずつ詳細に表示する Then
            DOPL.碪("  iH(" + DOPL.誥(CpPx) + ")=" + FormatTrace(TpString))
        End If
    End Sub

    ' 並列化解消処理 --Method DeSerializeItem用
    Friend Sub 垓(ByVal reader As System.IO.BinaryReader)
        ' This local shadows the member TpStr, so the member is reached through Me.TpStr below.
        Dim TpStr As String
        Dim fo As String
        Dim ri As RepItem

        '形式データの復旧
        If 嚏.嫗 = False Then
            嘲 = 嚏.燧(reader)
            ' Bit 0 of the flag byte sets or clears bit 0 through SetIFc and AndIFc, mirroring the
            ' AutoEnter bit that 垠 wrote.
            If (嘲 And 1) = 1 Then
                Me.SetIFc(1)
            Else
                Me.AndIFc(&HFFFE)
            End If
            If (嘲 And 2) = 2 Then
                FormatChr = 嚏.熄(reader)
            End If
            If (嘲 And 4) = 4 Then
                MaxLength = CType(嚏.ReadUsInt15(reader) - 1, Short)
            End If
            If (嘲 And 8) = 8 Then
                KeyInOkClass = CType(嚏.燼(reader), Short)
            End If
            嘲 = 0
        End If

        ' The local stays empty for Int and Lng, so the trace shows an empty value for those
        ' types.
        TpStr = String.Empty
        Select Case 嚆
            Case BasicDataTypeE.Perc : GoTo Sejo
            Case BasicDataTypeE.Num : GoTo Sejo
            Case BasicDataTypeE.Dlar : GoTo Sejo
            Case BasicDataTypeE.LclCur : GoTo Sejo
            Case BasicDataTypeE.ElmCur : GoTo Sejo
Sejo:
                TpStr = 嚏.熄(reader)
                cuVal = 嚏.na(TpStr)
                fo = 嚏.熄(reader)
                exVal = 嚏.na(fo)

            Case BasicDataTypeE.Int, BasicDataTypeE.Lng
                cuVal = 嚏.燵(reader)
                exVal = 嚏.燵(reader)

            Case BasicDataTypeE.YN
                Dim sw As Byte = 嚏.燧(reader)
                Dim si As Integer
                If sw = 0 Then
                    TpStr = String.Empty
                    cuVal = Nothing
                Else
                    si = 嚏.燼(reader)
                    TpStr = DOPL.誥(si)
                    cuVal = WrpInteger.valueOf(si)
                End If
                sw = 嚏.燧(reader)
                If sw = 0 Then
                    exVal = Nothing
                Else
                    si = 嚏.燼(reader)
                    exVal = WrpInteger.valueOf(si)
                End If

            Case BasicDataTypeE.Bln
                ' A byte other than 0, 1 or 2 matches no case and leaves cuVal unchanged.
                Select Case 嚏.燧(reader)
                    Case 0
                        TpStr = String.Empty
                        cuVal = Nothing
                    Case 1
                        TpStr = "True"
                        cuVal = New WrpBoolean(True)
                    Case 2
                        TpStr = "False"
                        cuVal = New WrpBoolean(False)
                End Select
                Select Case 嚏.燧(reader)
                    Case 0
                        exVal = Nothing
                    Case 1
                        exVal = New WrpBoolean(True)
                    Case 2
                        exVal = New WrpBoolean(False)
                End Select

            Case BasicDataTypeE.Obj
                TpStr = "Object"
                cuVal = 嚏.爬(reader)
                exVal = 嚏.爬(reader)

            ' The error code here differs from the one the writer throws for the same case.
            Case Else
                Throw New WorkFrameException("1510,DeSerializeItem")
        End Select

        ' データ状態の復旧

        Dim shrt As Integer
        ' The packed word is decoded in reverse: flags first, then base-9 digits.
        shrt = 嚏.ReadUsInt15(reader)
        If shrt >= 16384 Then  'TpStrの復旧
            Me.TpStr = 嚏.熄(reader)
            shrt = shrt - 16384
        Else
            Me.TpStr = 蹂(Me.cuVal)
        End If
        If shrt >= 8192 Then  '售の復旧
            RelCheckList = 嚏.熄(reader)
            shrt = shrt - 8192
        Else
            RelCheckList = String.Empty
        End If
        If shrt >= 4096 Then  '噬の復旧
            Me.噬 = 嚏.燼(reader)
            shrt = shrt - 4096
        Else
            Me.噬 = 0
        End If

        ' Continuing 894: Modified = 894\729 = 1, leaving 165. StatusC = 165\81 = 2. 嚔 =
        ' (165-162)\9 = 0. ExStatus = 165 Mod 9 = 3.
        Modified = CType(shrt \ (9 * 9 * 9), Short)
        shrt = shrt - ((9 * 9 * 9) * Modified)
        StatusC = CType(shrt \ (9 * 9), Short)
        嚔 = CType((shrt - (9 * 9) * StatusC) \ 9, Short)
        ExStatus = CType(shrt Mod 9, Short)

        ' 反復属性の復旧
        Dim ac As Integer
        ' The high byte of the word replaces the high byte of ri.呰 and keeps its low byte. The low
        ' byte goes to 啝, reversing what 垠 combined.
        ac = 嚏.ReadUsInt29(reader)
        ri = 嚏.getRI(嚏.GetQxFromPx(CpPx))
        ri.呰 = (ac And (&HFF00)) + (ri.呰 And (&HFF))
        啝 = ac And (&HFF)

        踝()

        If FormLclCnt.論理ラインの実行を1行ずつ詳細に表示する Then
            DOPL.碪("  ItemHolder(" + DOPL.誥(CpPx) + ")=" + FormatTrace(TpStr))
        End If
        ' Incoherent is cleared only after every field, including the 踝() call, has been restored.
        Incoherent = False
    End Sub

    ''' <summary>
    ''' Builds the trace text from CpPx, the given value string and StatusC.
    ''' </summary>
    Private Function FormatTrace(ByVal valueString As String) As String
        Return " CpPx=" + DOPL.誥(CpPx) + ", cuValString=""" + valueString + """,StatusC=" + DOPL.誥(CInt(StatusC))
    End Function


    ''' <summary>
    ''' Turns Nothing into an empty string before WriteStreamString receives it.
    ''' </summary>
    Private Shared Function NullToEmpty(ByVal value As String) As String
        If value Is Nothing Then
            Return String.Empty
        Else
            Return value
        End If
    End Function
End Class
