Imports System.IO
Imports System.Reflection
Imports System.Text

Friend Class Serializer
    Private Const TERMINATOR As Byte = &HFF
    Public Const FIELD_TYPE_None As Integer = 0
    Public Const FIELD_TYPE_Byte As Integer = 1 ' 符号無し１バイト
    Public Const FIELD_TYPE_Short As Integer = 2 ' 符号有り２バイト
    Public Const FIELD_TYPE_Integer As Integer = 3 ' 符号有り４バイト
    Public Const FIELD_TYPE_Long As Integer = 4 ' 符号有り８バイト
    Public Const FIELD_TYPE_String As Integer = 5 ' 文字列（２バイトの長さ＋文字列）
    Public Const FIELD_TYPE_Decimal As Integer = 6 ' 十進数（文字列として処理）
    Public Const FIELD_TYPE_DateTime As Integer = 7 ' 日付
    Public Const FIELD_TYPE_Double As Integer = 8 ' 浮動小数点数
    Public Const FIELD_TYPE_Float As Integer = 9 ' 単精度
    Public Const FIELD_TYPE_Term As Integer = 125 ' TERMINATOR
    Public Const FIELD_TYPE_Array As Integer = 126
    Public Const FIELD_TYPE_Any As Integer = 127

    Private Const MAX_LENGTH_OF_11BYTE As Integer = &HFFFF ' 2バイト符号無し
    Private Const MAX_LENGTH_OF_1BYTE As Integer = &HFF ' 1バイト符号無し

    Friend Shared Sub WriteValue(ByVal pm_Stream As System.IO.BinaryWriter, ByVal pm_Value As Byte)
        pm_Stream.Write(pm_Value)
    End Sub
    Friend Shared Sub WriteValue(ByVal pm_Stream As System.IO.BinaryWriter, ByVal pm_Value As Short)
        ' 上位バイトから
        pm_Stream.Write(CByte((pm_Value >> 8) And &HFFS))
        pm_Stream.Write(CByte(pm_Value And &HFFS))
    End Sub
    Friend Shared Sub WriteValue(ByVal pm_Stream As System.IO.BinaryWriter, ByVal pm_Value As Integer)
        ' 上位バイトから
        For shift As Integer = 3 To 0 Step -1 : pm_Stream.Write(CByte((pm_Value >> (8 * shift)) And &HFF)) : Next : Return
    End Sub
    Friend Shared Sub WriteValue(ByVal pm_Stream As System.IO.BinaryWriter, ByVal pm_Value As Long)
        ' 上位バイトから
        For shift As Integer = 7 To 0 Step -1 : pm_Stream.Write(CByte((pm_Value >> (8 * shift)) And &HFFL)) : Next : Return
    End Sub
    Friend Shared Sub WriteValue(ByVal pm_Stream As System.IO.BinaryWriter, ByVal pm_Value As String)
        If (pm_Value Is Nothing OrElse pm_Value.Length = 0) Then
            pm_Stream.Write(CByte(&H0)) : pm_Stream.Write(CByte(&H0))
        Else
            Dim byteCount As Integer = DOPL.稲.GetByteCount(pm_Value)
            Dim bytes As Byte() = DOPL.稲.GetBytes(pm_Value)
            WriteUShort(pm_Stream, byteCount)
            pm_Stream.Write(bytes)
        End If : Return
    End Sub

    Friend Shared Function ReadByteValue(ByVal pm_Stream As System.IO.BinaryReader) As Byte
        ReadByteValue = pm_Stream.ReadByte() : Return ReadByteValue
    End Function
    Friend Shared Function ReadShort(ByVal pm_Stream As System.IO.BinaryReader) As Short
        Dim index As Integer = 0, result As Integer = 0
        For index = 0 To 1
            If (index > 0) Then result <<= 8 ' このタイミングは、手前にシフトする直前が好ましい
            result = result Or pm_Stream.ReadByte()
        Next index
        If (result >= &H8000) Then
            ReadShort = CShort(result - &H10000) : Return ReadShort
        Else
            ReadShort = CShort(result) : Return ReadShort
        End If
    End Function
    Friend Shared Function ReadInteger(ByVal pm_Stream As System.IO.BinaryReader) As Integer
        Dim index As Integer = 0, result As Integer = 0
        For index = 0 To 3
            If (index > 0) Then result <<= 8 ' このタイミングは、手前にシフトする直前が好ましい
            result = result Or pm_Stream.ReadByte()
        Next index
        ReadInteger = result : Return ReadInteger
    End Function
    Friend Shared Function ReadLong(ByVal pm_Stream As System.IO.BinaryReader) As Long
        Dim index As Integer = 0, result As Long = 0
        For index = 0 To 7
            If (index > 0) Then result <<= 8 ' このタイミングは、手前にシフトする直前が好ましい
            result = result Or pm_Stream.ReadByte()
        Next index
        ReadLong = result : Return ReadLong
    End Function
    Friend Shared Function ReadString(ByVal pm_Stream As System.IO.BinaryReader) As String
        Dim highByte As Integer = pm_Stream.ReadByte()
        Dim lowByte As Integer = pm_Stream.ReadByte()
        Dim length As Integer = (highByte << 8) Or lowByte
        If (length = 0) Then
            ReadString = String.Empty : Return ReadString
        Else
            Dim bytes As Byte() = pm_Stream.ReadBytes(length)
            ReadString = DOPL.稲.GetString(bytes) : Return ReadString
        End If
    End Function

    Friend Shared Sub WriteObject(ByVal pm_Stream As System.IO.BinaryWriter, ByVal pm_Value As Object)
        Dim typeId As Integer = GetFieldTypeId(pm_Value.GetType())
        WriteUByte(pm_Stream, typeId) : If (typeId = FIELD_TYPE_Any) Then WriteValue(pm_Stream, pm_Value.GetType().FullName()) ' 汎用型
        WriteByTypeId(pm_Stream, pm_Value, typeId)
        Return
    End Sub
    Private Shared Function GetFieldTypeId(ByVal pm_Type As Type) As Integer
        If (pm_Type.Equals(GetType(Byte))) Then
            GetFieldTypeId = FIELD_TYPE_Byte : Return GetFieldTypeId
        ElseIf (pm_Type.Equals(GetType(Short))) Then
            GetFieldTypeId = FIELD_TYPE_Short : Return GetFieldTypeId
        ElseIf (pm_Type.Equals(GetType(Integer))) Then
            GetFieldTypeId = FIELD_TYPE_Integer : Return GetFieldTypeId
        ElseIf (pm_Type.Equals(GetType(Long))) Then
            GetFieldTypeId = FIELD_TYPE_Long : Return GetFieldTypeId
        ElseIf (pm_Type.Equals(GetType(String))) Then
            GetFieldTypeId = FIELD_TYPE_String : Return GetFieldTypeId
        ElseIf (pm_Type.Equals(GetType(Decimal))) Then
            GetFieldTypeId = FIELD_TYPE_Decimal : Return GetFieldTypeId
        ElseIf (pm_Type.Equals(GetType(DateTime))) Then
            GetFieldTypeId = FIELD_TYPE_DateTime : Return GetFieldTypeId
        ElseIf (pm_Type.Equals(GetType(Double))) Then
            GetFieldTypeId = FIELD_TYPE_Double : Return GetFieldTypeId
        ElseIf (pm_Type.Equals(GetType(Single))) Then
            GetFieldTypeId = FIELD_TYPE_Float : Return GetFieldTypeId
        ElseIf (pm_Type.IsArray) Then
            GetFieldTypeId = FIELD_TYPE_Array : Return GetFieldTypeId
        Else
            GetFieldTypeId = FIELD_TYPE_Any : Return GetFieldTypeId
        End If
    End Function
    Private Shared Sub WriteUShort(ByVal pm_Stream As System.IO.BinaryWriter, ByVal pm_Value As Integer)
        If (pm_Value < 0 OrElse pm_Value > MAX_LENGTH_OF_11BYTE) Then
            Throw New IOException("符号無し Short の値が範囲外です。(" & pm_Value.ToString() & ")")
        End If
        pm_Stream.Write(CByte((pm_Value >> 8) And MAX_LENGTH_OF_1BYTE))
        pm_Stream.Write(CByte(pm_Value And MAX_LENGTH_OF_1BYTE))
        Return
    End Sub
    Private Shared Sub WriteUByte(ByVal pm_Stream As System.IO.BinaryWriter, ByVal pm_Value As Integer)
        If (pm_Value < 0 OrElse pm_Value > MAX_LENGTH_OF_1BYTE) Then
            Throw New IOException("符号無し Byte の値が範囲外です。(" & pm_Value.ToString() & ")")
        End If
        pm_Stream.Write(CByte(pm_Value And MAX_LENGTH_OF_1BYTE))
        Return
    End Sub
    Public Shared Sub WriteValue(ByVal pm_stream As System.IO.BinaryWriter, ByVal pm_dateTime As DateTime)
        WriteUShort(pm_stream, pm_dateTime.Year)
        WriteUByte(pm_stream, pm_dateTime.Month)
        WriteUByte(pm_stream, pm_dateTime.Day)
        WriteUByte(pm_stream, pm_dateTime.Hour)
        WriteUByte(pm_stream, pm_dateTime.Minute)
        WriteUByte(pm_stream, pm_dateTime.Second)
        WriteUShort(pm_stream, pm_dateTime.Millisecond)
        Return
    End Sub
    Private Shared Sub WriteFields(ByVal pm_Stream As System.IO.BinaryWriter, ByVal pm_Value As Object)
        Dim fields As FieldInfo() = pm_Value.GetType().GetFields(BindingFlags.Public Or BindingFlags.Instance)
        ' 先頭に「FIELD_TYPE_Term」は書かない
        Dim index As Integer, typeId As Integer, fieldValue As Object, field As FieldInfo, fieldName As String, fieldType As Type
        For index = 0 To fields.Length - 1
            field = fields(index) : fieldType = field.FieldType : typeId = GetFieldTypeId(fieldType) : fieldValue = field.GetValue(pm_Value)
            If (fieldValue Is Nothing AndAlso (typeId = FIELD_TYPE_Any OrElse typeId = FIELD_TYPE_Array)) Then Continue For ' Nothing の汎用型・配列は書かない (読込側ではインスタンスの値のまま)
            WriteUByte(pm_Stream, typeId) : fieldName = field.Name : WriteValue(pm_Stream, fieldName)
            If (typeId = FIELD_TYPE_Any) Then WriteValue(pm_Stream, fieldType.FullName()) ' 汎用型 : フルネームを書く
            WriteByTypeId(pm_Stream, fieldValue, typeId)
        Next index
        WriteUByte(pm_Stream, FIELD_TYPE_Term) ' 終了バイトを書く
        Return
    End Sub
    Private Shared Sub WriteByTypeId(ByVal pm_Stream As System.IO.BinaryWriter, ByVal pm_Value As Object, ByVal pm_TypeId As Integer)
        Select Case pm_TypeId
            Case FIELD_TYPE_Byte : WriteValue(pm_Stream, CByte(pm_Value))
            Case FIELD_TYPE_Short : WriteValue(pm_Stream, CShort(pm_Value))
            Case FIELD_TYPE_Integer : WriteValue(pm_Stream, CInt(pm_Value))
            Case FIELD_TYPE_Long : WriteValue(pm_Stream, CLng(pm_Value))
            Case FIELD_TYPE_String : WriteValue(pm_Stream, CStr(pm_Value))
            Case FIELD_TYPE_Decimal : WriteValue(pm_Stream, CDec(pm_Value).ToString())
            Case FIELD_TYPE_DateTime : WriteValue(pm_Stream, CDate(pm_Value))
            Case FIELD_TYPE_Double : WriteValue(pm_Stream, BitConverter.DoubleToInt64Bits(CDbl(pm_Value))) ' IEEE 754 のビット列を上位バイトから
            Case FIELD_TYPE_Float : WriteValue(pm_Stream, BitConverter.ToInt32(BitConverter.GetBytes(CSng(pm_Value)), 0))
            Case FIELD_TYPE_Array : WriteArray(pm_Stream, pm_Value)
            Case FIELD_TYPE_Any : WriteFields(pm_Stream, pm_Value)
            Case Else : Throw New IOException("フィールドタイプ ID が範囲外の値です。(" & pm_TypeId.ToString() & ")")
        End Select : Return
    End Sub
    Private Shared Sub WriteArray(ByVal pm_Stream As System.IO.BinaryWriter, ByVal pm_Value As Object)
        Dim depth As Integer = 0, elementType As Type = pm_Value.GetType()
        While (elementType.IsArray()) : depth += 1 : elementType = elementType.GetElementType() : End While
        Dim typeId As Integer = GetFieldTypeId(elementType)
        WriteUByte(pm_Stream, typeId) : If (typeId = FIELD_TYPE_Any) Then WriteValue(pm_Stream, elementType.FullName()) ' 汎用型 : 要素型のフルネームを書く
        WriteUByte(pm_Stream, depth)
        WriteArrayElements(pm_Stream, pm_Value, typeId) : Return
    End Sub
    Private Shared Sub WriteArrayElements(ByVal pm_Stream As System.IO.BinaryWriter, ByVal pm_Value As Object, ByVal pm_TypeId As Integer)
        Dim values As Array = CType(pm_Value, Array)
        Dim count As Integer = values.GetLength(0)
        If (count > MAX_LENGTH_OF_11BYTE) Then
            Throw New IOException("配列の要素数が制限 (" & MAX_LENGTH_OF_11BYTE.ToString() & ") を超えています。")
        End If
        WriteUShort(pm_Stream, count)
        Dim index As Integer, element As Object, elementType As Type
        For index = 0 To count - 1
            element = values.GetValue(index)
            elementType = If(element Is Nothing, values.GetType().GetElementType(), element.GetType())
            If (elementType.IsArray()) Then
                WriteArrayElements(pm_Stream, element, pm_TypeId) ' pm_Value のままでは入れ子の配列に進めないので、element を渡す
            Else
                WriteByTypeId(pm_Stream, element, pm_TypeId)
            End If
        Next index : Return
    End Sub

    Friend Shared Function ReadObject(ByVal pm_Stream As System.IO.BinaryReader) As Object
        Dim typeId As Integer = ReadByteValue(pm_Stream)
        Dim valueType As Type = Nothing ' 汎用型
        If (typeId = FIELD_TYPE_Any) Then
            valueType = ReadType(pm_Stream) : GoTo Lop
        End If
        If (typeId = FIELD_TYPE_Array) Then
            ReadObject = ReadArray(pm_Stream, Nothing) : Return ReadObject
        Else
            valueType = GetTypeFromId(typeId) : GoTo Lop
        End If
Lop:    ReadObject = ReadValue(pm_Stream, valueType) : Return ReadObject
    End Function
    Private Shared Function ReadType(ByVal pm_Stream As System.IO.BinaryReader) As Type
        Dim typeName As String = ReadString(pm_Stream), foundType As Type
        Try
            foundType = GetType(Serializer).Assembly.GetType(typeName, True, False)
            Return foundType
        Catch ex As Exception
            Throw New IOException(ex.Message)
        End Try
    End Function
    Private Shared Function ReadValue(ByVal pm_Stream As System.IO.BinaryReader, ByVal pm_Type As Type) As Object
        If (pm_Type.IsArray()) Then
            ReadValue = ReadArray(pm_Stream, pm_Type)
        ElseIf (pm_Type.Equals(GetType(Byte))) Then
            ReadValue = ReadByteValue(pm_Stream)
        ElseIf (pm_Type.Equals(GetType(Short))) Then
            ReadValue = ReadShort(pm_Stream)
        ElseIf (pm_Type.Equals(GetType(Integer))) Then
            ReadValue = ReadInteger(pm_Stream)
        ElseIf (pm_Type.Equals(GetType(Long))) Then
            ReadValue = ReadLong(pm_Stream) ' 符号有り８バイト
        ElseIf (pm_Type.Equals(GetType(String))) Then
            ReadValue = ReadString(pm_Stream)
        ElseIf (pm_Type.Equals(GetType(Decimal))) Then
            Dim text As String = ReadString(pm_Stream)
            If (DOPL.樶(text)) Then
                ReadValue = Decimal.Parse(text)
            Else
                Throw New IOException("十進数に変換できない文字列を読み込みました。")
            End If
        ElseIf (pm_Type.Equals(GetType(DateTime))) Then
            ReadValue = ReadDateTime(pm_Stream)
        ElseIf (pm_Type.Equals(GetType(Double))) Then
            ReadValue = BitConverter.Int64BitsToDouble(ReadLong(pm_Stream))
        ElseIf (pm_Type.Equals(GetType(Single))) Then
            ReadValue = BitConverter.ToSingle(BitConverter.GetBytes(ReadInteger(pm_Stream)), 0)
        Else
            ReadValue = CreateAndReadObject(pm_Stream, pm_Type)
        End If : Return ReadValue
    End Function
    Private Shared Function ReadDateTime(ByVal pm_Stream As System.IO.BinaryReader) As DateTime
        Dim yearValue As Integer, monthValue As Integer, dayValue As Integer _
            , hourValue As Integer, minuteValue As Integer, secondValue As Integer, millisecondValue As Integer
        yearValue = ReadUShort(pm_Stream) : monthValue = ReadUByte(pm_Stream) : dayValue = ReadUByte(pm_Stream) : hourValue = ReadUByte(pm_Stream) : minuteValue = ReadUByte(pm_Stream) : secondValue = ReadUByte(pm_Stream) : millisecondValue = ReadUShort(pm_Stream)
        ReadDateTime = New DateTime(yearValue, monthValue, dayValue, hourValue, minuteValue, secondValue, millisecondValue) : Return ReadDateTime
    End Function
    Private Shared Function ReadArray(ByVal pm_Stream As System.IO.BinaryReader, ByVal pm_Type As Type) As Object
        Dim typeId As Integer = ReadUByte(pm_Stream), targetType As Type
        If (pm_Type Is Nothing) Then
            If (typeId = FIELD_TYPE_Any) Then
                targetType = ReadType(pm_Stream)
            Else
                targetType = GetTypeFromId(typeId)
            End If
        Else
            If (typeId = FIELD_TYPE_Any) Then ReadString(pm_Stream) ' 汎用型 : フルネームを読み飛ばす
            targetType = pm_Type
            While (targetType.IsArray()) : targetType = targetType.GetElementType() : End While
        End If
        Dim depth As Integer = ReadUByte(pm_Stream)
        If (pm_Type Is Nothing) Then
            Dim typeName As StringBuilder = New StringBuilder() : typeName.Append(targetType.FullName())
            Dim index As Integer
            For index = 0 To depth - 1 : typeName.Append("[]") : Next index
            Dim arrayTypeName As String = typeName.ToString() : targetType = Type.GetType(arrayTypeName)
        Else
            targetType = pm_Type
        End If
        ReadArray = ReadArrayElements(pm_Stream, targetType, depth) : Return ReadArray
    End Function
    Private Shared Function ReadArrayElements(ByVal pm_Stream As System.IO.BinaryReader, ByVal pm_Type As Type, ByVal pm_Depth As Integer) As Object
        Dim count As Integer = ReadUShort(pm_Stream)
        If (pm_Depth = 1) Then ' pm_Depth は、この配列の次元
            Dim elementType As Type = pm_Type.GetElementType(), values As Array = Array.CreateInstance(elementType, count), i As Integer, element As Object
            For i = 0 To count - 1
                element = ReadValue(pm_Stream, elementType) : values.SetValue(element, i)
            Next i : ReadArrayElements = values : Return ReadArrayElements
        Else ' 多次元配列の場合
            Dim values As Array = Array.CreateInstance(pm_Type.GetElementType(), count), i As Integer, element As Object
            For i = 0 To count - 1
                element = ReadArrayElements(pm_Stream, pm_Type.GetElementType(), pm_Depth - 1)
                If (values Is Nothing) Then values = Array.CreateInstance(element.GetType(), count)
                values.SetValue(element, i)
            Next i : ReadArrayElements = values : Return ReadArrayElements
        End If
    End Function
    Private Shared Function CreateAndReadObject(ByVal pm_Stream As System.IO.BinaryReader, ByVal pm_Type As Type) As Object
        Try
            Dim instance As Object = pm_Type.GetConstructor(Type.EmptyTypes).Invoke(Nothing)
            ReadFields(pm_Stream, instance) : CreateAndReadObject = instance : Return CreateAndReadObject
        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            Throw New IOException(ex.Message)
        End Try
    End Function
    Private Shared Sub ReadFields(ByVal pm_Stream As System.IO.BinaryReader, ByVal pm_Target As Object)
        Dim targetType As Type = pm_Target.GetType()
        Dim typeId As Integer = ReadByteValue(pm_Stream), fieldName As String, _
            field As FieldInfo, fieldType As Type, expectedId As Integer, _
            fieldValue As Object, lookupError As Exception

        While (typeId >= 0 AndAlso typeId <> FIELD_TYPE_Term)
            fieldName = ReadString(pm_Stream)
            Try
                field = targetType.GetField(fieldName)
            Catch lookupError
                Throw New IOException("未定義フィールド (" & fieldName & ") に値を設定しようとしました。")
            End Try
            If (field Is Nothing) Then
                Throw New IOException("未定義フィールド (" & fieldName & ") に値を設定しようとしました。")
            End If
            fieldType = field.FieldType
            expectedId = Serializer.GetFieldTypeId(fieldType)
            If (expectedId <> typeId) Then
                Throw New IOException("送信されたフィールドの型 (ID: " & typeId.ToString() & ") と、定義情報の型(" & fieldType.FullName() & ")がマッチしません。")
            End If
            If (typeId = FIELD_TYPE_Any) Then ReadString(pm_Stream) ' 汎用型 : フルネームを読み飛ばす
            fieldValue = ReadValue(pm_Stream, fieldType)
            Try
                field.SetValue(pm_Target, fieldValue)
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
                Throw New IOException(ex.Message)
            End Try
            typeId = ReadByteValue(pm_Stream)
        End While
        Return
    End Sub
    Private Shared Function ReadUShort(ByVal pm_Stream As System.IO.BinaryReader) As Integer
        Dim highByte As Integer = pm_Stream.ReadByte()
        Dim lowByte As Integer = pm_Stream.ReadByte()
        ReadUShort = (highByte << 8) Or lowByte : Return ReadUShort
    End Function
    Private Shared Function ReadUByte(ByVal pm_Stream As System.IO.BinaryReader) As Integer
        ReadUByte = pm_Stream.ReadByte() : Return ReadUByte
    End Function
    Private Shared Function GetTypeFromId(ByVal pm_TypeId As Integer) As Type
        Select Case pm_TypeId
            Case FIELD_TYPE_Byte : GetTypeFromId = GetType(Byte)
            Case FIELD_TYPE_Short : GetTypeFromId = GetType(Short)
            Case FIELD_TYPE_Integer : GetTypeFromId = GetType(Integer)
            Case FIELD_TYPE_Long : GetTypeFromId = GetType(Long)
            Case FIELD_TYPE_String : GetTypeFromId = GetType(String)
            Case FIELD_TYPE_Decimal : GetTypeFromId = GetType(Decimal)
            Case FIELD_TYPE_DateTime : GetTypeFromId = GetType(DateTime)
            Case FIELD_TYPE_Double : GetTypeFromId = GetType(Double)
            Case FIELD_TYPE_Float : GetTypeFromId = GetType(Single)
            Case FIELD_TYPE_Array : GetTypeFromId = GetType(Object())
            Case Else : GetTypeFromId = GetType(Object)
        End Select : Return GetTypeFromId
    End Function

End Class
