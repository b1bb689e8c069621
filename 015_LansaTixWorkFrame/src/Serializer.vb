Option Strict On
Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Reflection
Imports System.Text
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' オブジェクトのバイナリシリアライズ実装
''' </summary>
Public Class Serializer
#Region "メンバ定数"
    ''' <summary>
    ''' ヘッダー・ボディ・フッダー区切りマーク
    ''' </summary>
    Const tC_DelimmiterMark As Byte = &HFF
    ''' <summary>
    ''' フィールドタイプID
    ''' </summary>
    Const tC_Null As Integer = &H0
    ''' <summary>
    ''' Type ID bytes come first in every value written by 叟 and WriteObjectHeader. 曼 and ReadFields
    ''' branch on the same values, so the writer and the reader must keep identical numbers for each
    ''' ID.
    ''' </summary>
    Const tC_byte As Integer = &H1
    Const tC_short As Integer = &H2
    Const tC_int As Integer = &H3
    Const tC_long As Integer = &H4
    Const tC_string As Integer = &H5
    Const tC_decimal As Integer = &H6
    Const tC_DateTime As Integer = &H7
    Const tC_double As Integer = &H8
    Const tC_float As Integer = &H9
    Const tC_bool As Integer = &HA
    ''' <summary>
    ''' This is the prefix for wrapper values. It is followed by a second ID byte, tC_int for
    ''' WrpInteger or tC_bool for WrpBoolean, and then the wrapped value in that primitive's
    ''' encoding.
    ''' </summary>
    Const tC_WrapStart As Integer = &H20
    ''' <summary>
    ''' In an array header this ID means the declared element type is Object. 曼 then creates an
    ''' Object array, and each element carries its own type ID.
    ''' </summary>
    Const tC_ClassAreaStart As Integer = &H7C
    ''' <summary>
    ''' This marker closes the field list written by WriteObjectHeader. ReadFields leaves its loop
    ''' when it reads this ID.
    ''' </summary>
    Const tC_ClassAreaEnd As Integer = &H7D
    ''' <summary>
    ''' In 叟's format this is followed by a two-byte element count, an element type ID (plus a
    ''' wrapper byte or class name where needed), and then each element in self-describing form.
    ''' </summary>
    Const tC_ArrayStart As Integer = &H7E
    ''' <summary>
    ''' In 叟's format this is followed by the assembly-qualified type name, a two-byte field count,
    ''' and then a name and a recursively encoded value for each field.
    ''' </summary>
    Const tC_ClassStart As Integer = &H7F
    ''' <summary>
    ''' 符号なし Short の上限値（配列の要素数の上限）。
    ''' </summary>
    Const tC_MaxUShortVal As Integer = 65535
    ''' <summary>
    ''' This masks a value down to its low eight bits. It is also the upper bound that WriteUByte
    ''' accepts.
    ''' </summary>
    Const tC_MaxByteVal As Integer = &HFF

#End Region

#Region "メンバ変数"
    ''' <summary>
    ''' Type objects are cached once so that the dispatch in 叟, WritePrimitive, GetTypeId and the
    ''' readers can compare types with Is or Equals.
    ''' </summary>
    Private Shared ReadOnly ms_int As Type = GetType(Integer)
    Private Shared ReadOnly ms_byte As Type = GetType(Byte)
    Private Shared ReadOnly ms_bool As Type = GetType(Boolean)
    Private Shared ReadOnly ms_decimal As Type = GetType(Decimal)
    Private Shared ReadOnly ms_short As Type = GetType(Short)
    Private Shared ReadOnly ms_long As Type = GetType(Long)
    Private Shared ReadOnly ms_float As Type = GetType(Single)
    Private Shared ReadOnly ms_double As Type = GetType(Double)
    ''' <summary>
    ''' Wrapper types have their own entries because they are encoded with the tC_WrapStart prefix
    ''' or, for WrpDecimal, as decimal text.
    ''' </summary>
    Private Shared ReadOnly ms_wrpint As Type = GetType(WrpInteger)
    Private Shared ReadOnly ms_wrpbool As Type = GetType(WrpBoolean)
    Private Shared ReadOnly ms_wrpdec As Type = GetType(WrpDecimal)
    Private Shared ReadOnly ms_string As Type = GetType(String)
    Private Shared ReadOnly ms_date As Type = GetType(Date)
    ''' <summary>
    ''' When an array's element type is Object, the array header gets tC_ClassAreaStart instead of a
    ''' class name.
    ''' </summary>
    Private Shared ReadOnly ms_obj As Type = GetType(Object)
    ''' <summary>
    ''' GetTypeFromId returns this type for tC_ArrayStart.
    ''' </summary>
    Private Shared ReadOnly ms_objary As Type = GetType(Object())
#End Region

#Region "ストリーム書き込み (public)"
    ''' <summary>
    ''' byteデータを書き込む。
    ''' </summary>
    Public Shared Sub write(ByVal pm_writer As BinaryWriter, ByVal pm_Data As Byte)
        ' The raw byte is written with no type ID. Callers such as WritePrimitive emit the ID
        ' before calling this.
        pm_writer.Write(pm_Data)
    End Sub

    ''' <summary>
    ''' The value is written big-endian, high byte first, to match 叨. Example: -2 (0xFFFE) is
    ''' written as 0xFF and then 0xFE.
    ''' </summary>
    Friend Shared Sub write(ByVal pm_writer As BinaryWriter, ByVal pm_Data As Short)
        ' A right shift on a negative Short keeps the sign bits. The mask drops them before
        ' narrowing to Byte, so -2 >> 8 = -1 becomes 255 instead of overflowing.
        pm_writer.Write(CType(CType(pm_Data >> 8, Short) And tC_MaxByteVal, Byte))
        pm_writer.Write(CType(pm_Data And tC_MaxByteVal, Byte))
    End Sub

    ''' <summary>
    ''' Four bytes are written high byte first, shifting by 24, 16, 8 and 0. Example: 0x12345678
    ''' becomes 12 34 56 78, and -1 becomes four 0xFF bytes, which readInteger turns back into -1.
    ''' </summary>
    Friend Shared Sub write(ByVal pm_writer As BinaryWriter, ByVal pm_Data As Integer)
        Dim i_shift As Integer
        For i_shift = 3 To 0 Step -1
            pm_writer.Write(CType(((((pm_Data) >> (i_shift * 8)) And tC_MaxByteVal)), Byte))
        Next
    End Sub

    ''' <summary>
    ''' A Boolean takes one byte, 1 or 0. 叮 treats any nonzero byte as True.
    ''' </summary>
    Friend Shared Sub write(ByVal pm_writer As BinaryWriter, ByVal pm_Data As Boolean)
        If pm_Data Then
            pm_writer.Write(CType(1, Byte))
        Else
            pm_writer.Write(CType(0, Byte))
        End If
    End Sub

    ''' <summary>
    ''' Eight bytes are written high byte first, mirroring 燮. The mask keeps each arithmetically
    ''' shifted negative value inside Byte range.
    ''' </summary>
    Friend Shared Sub write(ByVal pm_writer As BinaryWriter, ByVal pm_Data As Long)
        Dim i_shift As Integer
        For i_shift = 7 To 0 Step -1
            pm_writer.Write(CType(((((pm_Data) >> (i_shift * 8)) And tC_MaxByteVal)), Byte))
        Next
    End Sub

    ''' <summary>
    ''' 文字列データを書き込む。
    ''' </summary>
    Public Shared Sub write(ByVal pm_writer As BinaryWriter, ByVal ps_Data As String)
        ' Nothing and the empty string both become a zero length prefix with no data. readString
        ' returns String.Empty for either, so Nothing does not come back as Nothing.
        If ps_Data Is Nothing OrElse ps_Data.Length = 0 Then
            pm_writer.Write(CType(&H0, Byte))
            pm_writer.Write(CType(&H0, Byte))
        Else
            ' The 65535 limit applies to the byte count reported by DOPL.舫, not to the character
            ' count, because the prefix holds bytes.
            Dim i_cnt As Int32 = DOPL.舫.GetByteCount(ps_Data)
            ' Oversized text is refused before any byte of this string is written. A type ID
            ' written earlier by the caller does stay in the stream.
            If i_cnt > tC_MaxUShortVal Then
                Throw New System.IO.IOException("文字列のバイト数が制限値(65535)を超えています。")
            End If
            Dim ba_data As Byte() = DOPL.舫.GetBytes(ps_Data)

            ' The length prefix is big-endian. Example: 300 bytes are written as 0x01, 0x2C,
            ' followed by the 300 data bytes.
            pm_writer.Write(CType(i_cnt >> 8 And tC_MaxByteVal, Byte))
            pm_writer.Write(CType(i_cnt And tC_MaxByteVal, Byte))
            pm_writer.Write(ba_data)
        End If
    End Sub

#End Region

#Region "[読込] メソッド群 (public)"
    ''' <summary>
    ''' byteデータ(1バイト)を読み込む。
    ''' </summary>
    ''' <remarks>
    ''' <para>
    ''' byteデータ型が符号無し(0～255)である為、読込においても特別な処理は不要。
    ''' </para>
    ''' </remarks>
    Public Shared Function readByte(ByVal pm_reader As BinaryReader) As Byte
        Dim ret_value As Byte
        ' BinaryReader.ReadByte throws EndOfStreamException when no byte is left.
        ret_value = pm_reader.ReadByte()
        Return ret_value
    End Function

    ''' <summary>
    ''' short データ(2バイト)を読み込む。
    ''' </summary>
    ''' <remarks>
    ''' <para>
    ''' short データ型は符号を伴う(-32768～32767)である為、
    ''' 2の補数表現(32768～65535)から 65536 を減算して本来の負の表現に戻す必要がある。
    ''' </para>
    ''' </remarks>
    Friend Shared Function 叨(ByVal pm_reader As BinaryReader) As Short
        ' The two bytes are combined high byte first into an Integer from 0 to 65535. The upper
        ' half is then mapped back to negative Short values.
        Dim i As Integer = 0
        Dim val As Integer = 0

        Do While (i <= 1)
            If (i > 0) Then
                val <<= 8
            End If
            val = val Or ReadUByte(pm_reader)
            i += 1
        Loop

        ' Example: bytes 0xFF, 0xFE give 65534, which is at least 0x8000, so the result is 65534 -
        ' 65536 = -2. Bytes 0x7F, 0xFF give 32767 unchanged.
        If (val >= &H8000) Then
            Return CType((val - 65536), Short)
        Else
            Return CType(val, Short)
        End If
    End Function

    ''' <summary>
    ''' int データ(4バイト)を読み込む。
    ''' </summary>
    ''' <remarks>
    ''' <para>
    ''' 上位バイトからのシフトにより符号付きの値がそのまま復元される為、
    ''' int データにおいては特別な処理は不要。
    ''' </para>
    ''' </remarks>
    Public Shared Function readInteger(ByVal pm_reader As BinaryReader) As Integer
        ' Four bytes are combined high byte first. The last shift puts the first byte's top bit
        ' into bit 31, so negatives come back directly. Example: FF FF FF FE gives -256 after
        ' three bytes, then -2.
        Dim i As Integer = 0
        Dim val As Integer = 0

        Do While (i <= 3)
            If (i > 0) Then
                val <<= 8
            End If
            val = val Or ReadUByte(pm_reader)
            i += 1
        Loop
        Return (val)
    End Function

    ''' <summary>
    ''' boolean データ(1バイト)を読み込む。
    ''' </summary>
    ''' <remarks>
    ''' <para>
    ''' returns
    ''' False -- 1バイトを読込み、0に等しい場合。
    ''' True -- 1バイトを読込み、0より大きい場合。
    ''' </para>
    ''' </remarks>
    Friend Shared Function 叮(ByVal pm_reader As BinaryReader) As Boolean
        ' Any nonzero byte reads as True, which covers the 1 written by the Boolean write
        ' overload.
        Dim val As Integer = ReadUByte(pm_reader)
        Return (val > 0)
    End Function

    ''' <summary>
    ''' long データ(8バイト)を読み込む。
    ''' </summary>
    ''' <remarks>
    ''' <para>
    ''' 上位バイトからのシフトにより符号付きの値がそのまま復元される為、
    ''' long データにおいては特別な処理は不要。
    ''' </para>
    ''' </remarks>
    Friend Shared Function 燮(ByVal pm_reader As BinaryReader) As Long
        ' This uses the same high-byte-first assembly as readInteger, over eight bytes, into a
        ' Long.
        Dim i As Integer = 0
        Dim val As Long = 0
        Do While (i <= 7)
            If (i > 0) Then
                val <<= 8
            End If
            val = val Or ReadUByte(pm_reader)
            i += 1
        Loop
        Return (val)
    End Function

    ''' <summary>
    ''' String データを読み込む。
    ''' </summary>
    Public Shared Function readString(ByVal pm_reader As BinaryReader) As String
        ' The length is the two-byte big-endian prefix written by the String write overload. A
        ' zero prefix returns String.Empty without reading further.
        Dim i_hi As Integer = ReadUByte(pm_reader)
        Dim i_lo As Integer = ReadUByte(pm_reader)
        Dim i_len As Integer = (i_hi << 8) Or i_lo

        If i_len = 0 Then
            Return String.Empty
        End If
        ' At end of stream, BinaryReader.ReadBytes returns fewer bytes than requested instead of
        ' throwing. A truncated stream therefore passes a shorter array to DOPL.舫.
        Dim ba_data As Byte() = pm_reader.ReadBytes(i_len)
        Return DOPL.舫.GetString(ba_data)
    End Function

    ''' <summary>
    ''' This reads one value in the self-describing format produced by 叟: a type ID byte, then a
    ''' payload whose layout that ID selects. Arrays and objects call 曼 again for each element or
    ''' field value.
    ''' </summary>
    Friend Shared Function 曼(ByVal pm_reader As BinaryReader) As Object
        Dim val As Integer = ReadUByte(pm_reader)
        If (val = tC_Null) Then
            Return Nothing
        End If
        If (val = tC_ArrayStart) Then
            ' 配列の場合

            ' 配列の要素数
            Dim len As Integer = ReadUShort(pm_reader)

            ' 配列の要素の型
            Dim tp As Type
            ' The element type byte only chooses the CLR element type of the new array. Each
            ' element still carries its own type ID and is decoded by the recursive call.
            Dim type_id As Integer = ReadUByte(pm_reader)
            If (type_id = tC_byte) Then
                tp = ms_byte
            ElseIf (type_id = tC_int) Then
                tp = ms_int
            ElseIf (type_id = tC_bool) Then
                tp = ms_bool
            ElseIf (type_id = tC_short) Then
                tp = ms_short
            ElseIf (type_id = tC_long) Then
                tp = ms_long
            ElseIf (type_id = tC_WrapStart) Then
                Dim wraptype_id As Integer = ReadUByte(pm_reader)
                If (wraptype_id = tC_int) Then
                    tp = ms_wrpint
                ElseIf (wraptype_id = tC_bool) Then
                    tp = ms_wrpbool
                Else
                    Throw New WorkFrameException("｢配列の型決定時に未対応のラッパー型を検出しました(" & DOPL.誥(wraptype_id) & ")｣")
                End If
            ElseIf (type_id = tC_string) Then
                tp = ms_string
            ElseIf (type_id = tC_DateTime) Then
                tp = ms_date
            ElseIf (type_id = tC_decimal) Then
                ' In an array header, tC_decimal means WrpDecimal elements, because 叟 writes that
                ' ID only for WrpDecimal arrays. Plain Decimal arrays go through the class-name
                ' branch.
                tp = ms_wrpdec
            ElseIf (type_id = tC_ClassAreaStart) Then
                tp = ms_obj
            Else
                ' 文字列によるクラス名の読込み
                Dim classname As String = readString(pm_reader)
                tp = GetTypeByName(classname)
            End If

            ' Array.CreateInstance returns a zero-based array of the given length. SetValue then
            ' throws InvalidCastException if a decoded element cannot be stored as that element
            ' type.
            Dim ary As Array = Serializer.CreateArray(tp, len)
            Dim i_ary As Integer
            For i_ary = 0 To len - 1
                Dim obj As Object = 曼(pm_reader)

                ary.SetValue(obj, i_ary)
            Next
            Return (ary)
        ElseIf (val = tC_WrapStart) Then
            Dim wraptype_id As Integer = ReadUByte(pm_reader)
            If (wraptype_id = tC_int) Then
                Return (New WrpInteger(readInteger(pm_reader)))
            ElseIf (wraptype_id = tC_bool) Then
                Return (New WrpBoolean(叮(pm_reader)))
            Else
                Throw New WorkFrameException("｢サポートされていないラッパータイプ ID '" & DOPL.誥(wraptype_id) & "'｣")
            End If
        ElseIf (val = tC_byte) Then
            Return (readByte(pm_reader))
        ElseIf (val = tC_int) Then
            Return (readInteger(pm_reader))
        ElseIf (val = tC_bool) Then
            Return (叮(pm_reader))
        ElseIf (val = tC_short) Then
            Return (叨(pm_reader))
        ElseIf (val = tC_long) Then
            Return (燮(pm_reader))
        ElseIf (val = tC_string) Then
            Return (readString(pm_reader))
        ElseIf (val = tC_decimal) Then
            ' Decimal text always comes back as WrpDecimal, even when the writer sent a plain
            ' Decimal. AssignFieldValue converts it for fields declared as Decimal.
            Return (New WrpDecimal(readString(pm_reader)))
        ElseIf (val = tC_DateTime) Then ' Datetime
            Return (ReadDateTime(pm_reader))
        ElseIf (val = tC_ClassStart) Then        ' 参照型
            ' For an object, the assembly-qualified name is followed by a two-byte field count
            ' and, for each field, a name and a recursively read value.
            Dim class_name As String = readString(pm_reader)
            Try
                ' FindType falls back to the entry assembly's references when Type.GetType cannot
                ' resolve the name.
                Dim t As System.Type = FindType(class_name)
                ' This needs a public parameterless constructor. Otherwise GetConstructor yields
                ' Nothing, Invoke fails, and the Catch turns the failure into a
                ' WorkFrameException.
                Dim obj As Object = Serializer.NewInstance(t)
                Dim i_field As Integer
                ' A For loop evaluates its upper bound once, before the first pass. The two-byte
                ' field count is therefore read before the first field name.
                For i_field = 0 To Serializer.ReadUShort(pm_reader) - 1
                    Dim field_name As String = Serializer.readString(pm_reader)
                    ' ここで確実にフィールドの型と一致するオブジェクトを読み込む必要がある
                    Dim dyn_field As FieldInfo = Serializer.FindField(obj.GetType, field_name)
                    Dim field_value As Object = Serializer.曼(pm_reader)
                    Serializer.AssignFieldValue(obj, dyn_field, field_value)
                Next
                Return (obj)
            Catch e As Exception
                ' The full exception text goes to standard error. The WorkFrameException keeps
                ' only the message, with no inner exception attached.
                System.Console.Error.WriteLine(e.ToString)
                Throw New WorkFrameException("｢オブジェクト通信中にオブジェクト構築エラーが発生 (" & e.Message & ")｣")
            End Try
        Else
            ' Any other ID ends decoding, including tC_double, tC_float and tC_ClassAreaEnd, which
            ' have no branch here.
            Throw New WorkFrameException("｢オブジェクト通信中に想定外のフィールド ID を受信 (" & val.ToString & ")｣")
        End If
    End Function

    ''' <summary>
    ''' クラス名文字列よりクラスオブジェクトを取得する
    ''' </summary>
    Private Shared Function FindType(ByVal ps_name As String) As System.Type
        ' Type.GetType is tried first and its failure is swallowed. Then each assembly referenced
        ' by the entry assembly is loaded and searched. The result is Nothing if none of them has
        ' the type.
        Dim found_type As System.Type
        Try
            found_type = Serializer.GetTypeByName(ps_name)
        Catch e As System.Exception
            found_type = Nothing
        End Try
        If found_type Is Nothing Then
            ' 参照アセンブリに対して探す
            Dim ref_names As System.Reflection.AssemblyName()
            ' Only the assemblies directly referenced by the entry assembly are searched, not the
            ' assemblies they reference in turn.
            ref_names = System.Reflection.Assembly.GetEntryAssembly.GetReferencedAssemblies()
            Dim it As System.Reflection.AssemblyName
            For Each it In ref_names
                Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.Load(it)
                ' Each assembly searched is written to standard output by name.
                System.Console.WriteLine(it.Name)
                ' Unlike GetTypeByName, ignoreCase is True here, so in this fallback a name that
                ' differs only in letter case can still match.
                found_type = asm.GetType(ps_name, False, True)
                If Not found_type Is Nothing Then Exit For
            Next
        End If
        Return found_type
    End Function

#End Region

#Region "[書込] メソッド群 (public)"

    ''' <summary>
    ''' オブジェクトを送信。特定の型に対する個々のサブルーチンへ誘導し、ストリームを作る
    ''' </summary>
    Friend Shared Sub 叟(ByVal pm_writer As BinaryWriter, ByVal pm_obj As Object)
        ' A null value is the single byte tC_Null, which 曼 returns as Nothing. Every other value
        ' gets a type ID byte and a payload, and arrays and objects recurse for their elements or
        ' fields.
        If pm_obj Is Nothing Then
            WriteUByte(pm_writer, tC_Null)
        Else
            ' The branch order matters: arrays first, then CLR primitives, wrapper types, String,
            ' the two decimal forms and DateTime. Anything else is written as an object through
            ' its public instance fields.
            Dim t As Type = GetObjectType(pm_obj)   ' 処理対象オブジェクト
            If IsArrayType(t) Then
                WriteUByte(pm_writer, tC_ArrayStart)
                Dim len As Integer = GetArrayLength(pm_obj)   ' 処理対象オブジェクト配列長
                ' The count is checked after tC_ArrayStart has already been written, so an
                ' oversized array leaves that byte in the stream.
                If len > tC_MaxUShortVal Then
                    Throw New System.IO.IOException("配列の要素数が制限値(65535)を超えています。")
                End If
                WriteUShort(pm_writer, CType(len, Integer))
                ' オブジェクト配列の場合
                ' 配列要素の型ID発信および指定数分の要素の発信
                ' 配列要素の型
                Dim component_type As System.Type = GetElementTypeOf(t)
                ' The element type IDs mirror the array branch of 曼. Element types with no
                ' dedicated ID, such as Decimal or Double, fall through to the class-name branch.
                If component_type Is ms_byte Then
                    ' byte型の場合
                    WriteUByte(pm_writer, tC_byte)
                ElseIf component_type Is ms_int Then
                    ' int型の場合
                    WriteUByte(pm_writer, tC_int)
                ElseIf component_type Is ms_bool Then
                    ' boolean型の場合
                    WriteUByte(pm_writer, tC_bool)
                ElseIf component_type Is ms_short Then
                    ' short型の場合
                    WriteUByte(pm_writer, tC_short)
                ElseIf component_type Is ms_long Then
                    ' long型の場合
                    WriteUByte(pm_writer, tC_long)
                ElseIf component_type Is ms_wrpint Then
                    ' ラッパー int型の場合
                    WriteUByte(pm_writer, tC_WrapStart)
                    ' Wrapper element types need the second ID byte so that 曼 can create
                    ' WrpInteger or WrpBoolean arrays.
                    WriteUByte(pm_writer, tC_int)
                ElseIf component_type Is ms_wrpbool Then
                    ' ラッパー boolean型の場合
                    WriteUByte(pm_writer, tC_WrapStart)
                    WriteUByte(pm_writer, tC_bool)
                ElseIf component_type Is ms_string Then
                    ' String型の場合
                    WriteUByte(pm_writer, tC_string)
                ElseIf component_type Is ms_wrpdec Then
                    ' WrpDecimal型の場合
                    WriteUByte(pm_writer, tC_decimal)
                ElseIf component_type Is ms_date Then
                    ' Datetime型の場合
                    WriteUByte(pm_writer, tC_DateTime)
                ElseIf component_type Is ms_obj Then
                    ' Object型の場合
                    WriteUByte(pm_writer, tC_ClassAreaStart)
                Else
                    ' それ以外の型の場合
                    WriteUByte(pm_writer, tC_ClassStart)
                    ' The element type is sent as its assembly-qualified name so that 曼 can load
                    ' it with Type.GetType.
                    write(pm_writer, GetTypeName(component_type))
                End If
                Dim i_len As Integer
                ' Each element gets its own type ID. Elements of an Object array may therefore
                ' have different runtime types, and null elements become tC_Null.
                For i_len = 0 To len - 1
                    叟(pm_writer, GetArrayValue(pm_obj, i_len))
                Next
            ElseIf IsPrimitiveType(t) Then
                ' IsPrimitive is also true for Double, Single, Char and the unsigned types.
                ' WritePrimitive throws for any primitive other than the five it handles.
                WritePrimitive(pm_writer, pm_obj)
            ElseIf t Is ms_wrpint Then
                WriteUByte(pm_writer, tC_WrapStart)
                WriteUByte(pm_writer, tC_int)
                ' A WrpInteger is written as tC_WrapStart, tC_int, and then the four-byte value.
                write(pm_writer, CType(pm_obj, WrpInteger).intValue)
            ElseIf t Is ms_wrpbool Then
                WriteUByte(pm_writer, tC_WrapStart)
                WriteUByte(pm_writer, tC_bool)
                write(pm_writer, CType(pm_obj, WrpBoolean).booleanValue)
            ElseIf t Is ms_string Then
                WriteUByte(pm_writer, tC_string)
                write(pm_writer, CType(pm_obj, System.String))
            ElseIf t Is ms_wrpdec Then
                WriteUByte(pm_writer, tC_decimal)
                ' WrpDecimal and Decimal both become tC_decimal followed by their ToString text,
                ' so the reader gets a WrpDecimal either way.
                write(pm_writer, CType(pm_obj, WrpDecimal).toString)
            ElseIf t Is ms_decimal Then
                WriteUByte(pm_writer, tC_decimal)
                write(pm_writer, CType(pm_obj, Decimal).ToString)
            ElseIf t Is ms_date Then
                WriteUByte(pm_writer, tC_DateTime)
                write(pm_writer, CType(pm_obj, System.DateTime))
            Else
                ' その他の型
                WriteUByte(pm_writer, tC_ClassStart)
                ' The runtime type's assembly-qualified name is written, so 曼 builds an instance
                ' of that exact type even when the field or element was declared as a base type.
                write(pm_writer, GetTypeName(t))
                ' Only public instance fields are written. Properties and non-public fields are
                ' not part of the stream.
                Dim dyn_fields As System.Reflection.FieldInfo() = Serializer.GetFieldList(t)
                ' WriteUShort throws if the type has more than 65535 public instance fields.
                WriteUShort(pm_writer, dyn_fields.Length)
                Dim dyn_field As FieldInfo
                For Each dyn_field In dyn_fields
                    write(pm_writer, GetFieldName(dyn_field))
                    叟(pm_writer, GetFieldValue(dyn_field, pm_obj))
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' プリミティブ型オブジェクトの送信。
    ''' </summary>
    Private Shared Sub WritePrimitive(ByVal pm_writer As BinaryWriter, ByVal pm_obj As Object)
        ' Byte, Integer, Boolean, Short and Long each get their type ID byte and then the matching
        ' fixed-width write overload.
        Dim t As Type = GetObjectType(pm_obj)   ' 処理するオブジェクトの型

        If t Is ms_byte Then
            WriteUByte(pm_writer, tC_byte)
            write(pm_writer, ToByteValue(pm_obj))

        ElseIf t Is ms_int Then
            WriteUByte(pm_writer, tC_int)
            write(pm_writer, ToIntegerValue(pm_obj))

        ElseIf t Is ms_bool Then
            WriteUByte(pm_writer, tC_bool)
            write(pm_writer, ToBooleanValue(pm_obj))

        ElseIf t Is ms_short Then
            WriteUByte(pm_writer, tC_short)
            write(pm_writer, ToShortValue(pm_obj))

        ElseIf t Is ms_long Then
            WriteUByte(pm_writer, tC_long)
            write(pm_writer, ToLongValue(pm_obj))

        Else
            ' Other primitives, for example Double, Single and Char, end here with a
            ' WorkFrameException.
            Throw New WorkFrameException("｢サポートされていないプリミティブ型 '" & GetTypeName(t) & "' です (writePrimitive)｣")
        End If
    End Sub

    ''' <summary>
    ''' This maps a declared type to the ID used by WriteObjectHeader and checked by ReadFields.
    ''' Wrapper types share the ID of the value they wrap, and any non-array type without an entry
    ''' maps to tC_ClassStart.
    ''' </summary>
    Private Shared Function GetTypeId(ByVal pm_type As System.Type) As Integer
        Dim i_id As Integer

        If pm_type.Equals(ms_byte) Then
            i_id = tC_byte
        ElseIf pm_type.Equals(ms_short) Then
            i_id = tC_short
        ElseIf pm_type.Equals(ms_int) Then
            i_id = tC_int
        ElseIf pm_type.Equals(ms_long) Then
            i_id = tC_long
        ElseIf pm_type.Equals(ms_string) Then
            i_id = tC_string
        ElseIf pm_type.Equals(ms_decimal) Then
            i_id = tC_decimal
        ElseIf pm_type.Equals(ms_wrpint) Then
            i_id = tC_int
        ElseIf pm_type.Equals(ms_wrpdec) Then
            i_id = tC_decimal
        ElseIf pm_type.Equals(ms_wrpbool) Then
            i_id = tC_bool
        ElseIf pm_type.Equals(ms_date) Then
            i_id = tC_DateTime
        ElseIf pm_type.Equals(ms_double) Then
            ' WriteFieldValue has no case for tC_double or tC_float, so a Double or Single field
            ' makes it throw.
            i_id = tC_double
        ElseIf pm_type.Equals(ms_float) Then
            i_id = tC_float
        ElseIf Serializer.IsArrayType(pm_type) Then
            i_id = tC_ArrayStart
        Else
            i_id = tC_ClassStart
        End If

        Return (i_id)
    End Function

    ''' <summary>
    ''' 符号なし Short を送信。
    ''' </summary>
    Private Shared Sub WriteUShort(ByVal pm_writer As BinaryWriter, ByVal pi_value As Integer)
        ' The range check keeps the value within two bytes, which are then written high byte
        ' first. Example: 1000 becomes 0x03, 0xE8.
        If pi_value < 0 OrElse pi_value > tC_MaxUShortVal Then
            Throw New System.IO.IOException("符号なし Short の値が範囲外です。(" & DOPL.誥(pi_value) & ")")
        End If
        pm_writer.Write(CType((pi_value >> 8) And tC_MaxByteVal, System.Byte))
        pm_writer.Write(CType(pi_value And tC_MaxByteVal, System.Byte))
    End Sub

    ''' <summary>
    ''' 符号なし Byte を送信。
    ''' </summary>
    Private Shared Sub WriteUByte(ByVal pm_writer As BinaryWriter, ByVal pi_value As Integer)
        ' This writes type IDs and DateTime parts. Values outside 0 to 255 raise IOException
        ' instead of being truncated.
        If pi_value < 0 OrElse pi_value > tC_MaxByteVal Then
            Throw New System.IO.IOException("符号なし Byte の値が範囲外です。(" & DOPL.誥(pi_value) & ")")
        End If
        pm_writer.Write(CType(pi_value And tC_MaxByteVal, System.Byte))
    End Sub

    ''' <summary>
    ''' DateTime データ(8byte)を書き込む。
    ''' </summary>
    Public Shared Sub write(ByVal pm_writer As BinaryWriter, ByVal pm_dateTime As System.DateTime)
        ' The year takes two bytes, month through second one byte each, and the millisecond two
        ' bytes. Time below whole milliseconds and DateTime.Kind are not written.
        WriteUShort(pm_writer, CType(pm_dateTime.Year, Integer))
        WriteUByte(pm_writer, CType(pm_dateTime.Month, Integer))
        WriteUByte(pm_writer, CType(pm_dateTime.Day, Integer))
        WriteUByte(pm_writer, CType(pm_dateTime.Hour, Integer))
        WriteUByte(pm_writer, CType(pm_dateTime.Minute, Integer))
        WriteUByte(pm_writer, CType(pm_dateTime.Second, Integer))
        WriteUShort(pm_writer, CType(pm_dateTime.Millisecond, Integer))
    End Sub

#End Region

#Region "クラスオブジェクトの送信"

    ''' <summary>
    ''' オブジェクトのフィールドを型ID・名前・値の順に送信。
    ''' </summary>
    Private Shared Sub WriteObjectHeader(ByVal pm_writer As BinaryWriter, ByVal pm_obj As Object)
        ' Each public instance field is written as a type ID, its name, its declared type name
        ' when the ID is tC_ClassStart, and its value. tC_ClassAreaEnd closes the list, and no
        ' leading field count is written, unlike 叟's object branch.
        Dim fields As FieldInfo() = Serializer.GetFieldList(Serializer.GetObjectType(pm_obj))

        Dim i_class As Integer
        For i_class = 0 To fields.Length - 1
            Dim field As FieldInfo = fields(i_class)
            Dim field_type As System.Type = GetFieldType(field)
            ' The ID comes from the declared field type, not the runtime value, so ReadFields can
            ' compare it with the field definitions on its side.
            Dim field_id As Integer = GetTypeId(field_type)
            Dim field_name As String = GetFieldName(field)
            Dim field_value As Object = GetFieldValue(field, pm_obj)

            WriteUByte(pm_writer, field_id)
            write(pm_writer, field_name)

            ' Fields with a class type also carry the declared type's assembly-qualified name
            ' after the field name.
            If field_id = tC_ClassStart Then
                write(pm_writer, GetTypeName(field_type))
            End If
            WriteFieldValue(pm_writer, field_value, field_id)
        Next
        WriteUByte(pm_writer, tC_ClassAreaEnd) ' フィールド領域の終了
    End Sub

    ''' <summary>
    ''' Only the payload for the given ID is written, with no ID byte. The caller has already
    ''' written the ID, or for array elements, written it once in the array header.
    ''' </summary>
    Private Shared Sub WriteFieldValue(ByVal pm_writer As BinaryWriter, ByVal pm_obj As Object, ByVal pi_typeId As Integer)
        Select Case (pi_typeId)
            Case tC_byte
                write(pm_writer, ToByteValue(pm_obj))
            Case tC_short
                write(pm_writer, ToShortValue(pm_obj))
            Case tC_int
                write(pm_writer, ToIntegerValue(pm_obj))
            Case tC_long
                write(pm_writer, ToLongValue(pm_obj))
            Case tC_string
                write(pm_writer, CStr(pm_obj))
            Case tC_decimal
                ' A decimal payload is the value's ToString text, which covers both Decimal and
                ' WrpDecimal.
                write(pm_writer, pm_obj.ToString)
            Case tC_DateTime
                write(pm_writer, CType(pm_obj, System.DateTime))
            Case tC_ArrayStart
                WriteArrayHeader(pm_writer, pm_obj)
            Case tC_ClassStart
                WriteObjectHeader(pm_writer, pm_obj)
            Case Else
                ' IDs with no case here raise IOException, including tC_bool from WrpBoolean
                ' fields and tC_double and tC_float.
                Throw New IOException("フィールドタイプ ID が範囲外の値です。(" & DOPL.誥(pi_typeId) & ")")
        End Select
    End Sub


    ''' <summary>
    ''' オブジェクト配列の型と次元を送信。要素の送信は WriteArrayElements へ委譲
    ''' </summary>
    Private Shared Sub WriteArrayHeader(ByVal pm_writer As BinaryWriter, ByVal pm_obj As Object)
        ' Array levels are stripped off the type to count the nesting depth. Example: Integer()()
        ' gives dimension 2 with element type Integer, so the header is tC_int followed by 2.
        Dim dimension As Integer = 0  '次元を求める為の変数
        Dim elem_type As System.Type = GetObjectType(pm_obj)
        Do While (Serializer.IsArrayType(elem_type))
            dimension += 1
            elem_type = GetElementTypeOf(elem_type)
        Loop
        Dim target_typeid As Integer = GetTypeId(elem_type)
        WriteUByte(pm_writer, target_typeid) '　1)型
        WriteUByte(pm_writer, dimension) '　2)次元
        WriteArrayElements(pm_writer, pm_obj, target_typeid)
    End Sub

    ''' <summary>
    ''' A two-byte count is written, then the elements. An element that is itself an array recurses
    ''' and writes its own count, so jagged arrays nest as count-prefixed blocks with no per-element
    ''' ID.
    ''' </summary>
    Private Shared Sub WriteArrayElements(ByVal pm_writer As BinaryWriter, ByVal pm_obj As Object, ByVal pi_typeId As Integer)
        Dim length As Integer = GetArrayLength(pm_obj)
        If length > tC_MaxUShortVal Then
            Throw New System.IO.IOException("配列の要素数が制限 '" & _
            DOPL.誥(tC_MaxUShortVal) & _
            "' を超えています｣")
        End If
        ' 3)数
        WriteUShort(pm_writer, length)
        ' 4)要素
        Dim i_data As Integer
        For i_data = 0 To length - 1
            Dim o_data As Object = GetArrayValue(pm_obj, i_data)
            Dim t_data As System.Type = GetObjectType(o_data)
            If Serializer.IsArrayType(t_data) Then
                WriteArrayElements(pm_writer, o_data, pi_typeId)
            Else
                WriteFieldValue(pm_writer, o_data, pi_typeId)
            End If
        Next
    End Sub
#End Region

#Region "[読込] プロトコル実装 (Private)"

    ''' <summary>
    ''' オブジェクト型式
    ''' </summary>
    Private Shared Function ReadClassType(ByVal pm_reader As BinaryReader) As Type
        ' The name is resolved with Type.GetType, which throws on failure. The error is rethrown
        ' as IOException carrying only the message.
        Dim class_name As String = readString(pm_reader)
        Try
            Dim t As Type = GetTypeByName(class_name)
            Return (t)
        Catch e As Exception
            Throw New IOException(e.Message)
        End Try
    End Function

    ''' <summary>
    ''' 値を取得します。指定したクラスオブジェクト(プリミティブ型も可能)
    ''' </summary>
    Private Shared Function ReadValue(ByVal pm_reader As BinaryReader, ByVal pm_type As Type) As Object
        ' The payload's type is already known from field metadata, so no ID byte is read here.
        ' Unlike 曼, a Decimal comes back as a plain Decimal, and only when DOPL.纜 returns True for
        ' the text.
        If IsArrayType(pm_type) Then
            Return (ReadArray(pm_reader, pm_type))
        ElseIf pm_type.Equals(ms_byte) Then
            Return (readByte(pm_reader))
        ElseIf pm_type.Equals(ms_short) Then
            Return (叨(pm_reader))
        ElseIf pm_type.Equals(ms_int) Then
            Return (readInteger(pm_reader))
        ElseIf pm_type.Equals(ms_long) Then
            Return (燮(pm_reader))
        ElseIf pm_type.Equals(ms_string) Then
            Return (readString(pm_reader))
        ElseIf pm_type.Equals(ms_decimal) Then
            Dim str As String = readString(pm_reader)
            If DOPL.纜(str) Then
                Return Decimal.Parse(str)
            Else
                Throw New IOException("十進数に変換できない文字列を読み込みました。")
            End If
        ElseIf pm_type.Equals(ms_date) Then
            Return (ReadDateTime(pm_reader))
        Else
            ' Any other type, wrapper types included, is read as an object through its public
            ' fields until tC_ClassAreaEnd.
            Return (ReadObject(pm_reader, pm_type))
        End If
    End Function

    ''' <summary>
    ''' DateTime オブジェクトの読み込み
    ''' </summary>
    Private Shared Function ReadDateTime(ByVal pm_reader As BinaryReader) As DateTime
        ' This mirrors the DateTime write overload. The DateTime constructor throws
        ' ArgumentOutOfRangeException when the bytes do not form a valid date and time, such as
        ' month 13.
        Dim val_year, val_month, val_day, val_hour, val_minute, val_second, val_millisec As Integer

        val_year = ReadUShort(pm_reader)
        val_month = ReadUByte(pm_reader)
        val_day = ReadUByte(pm_reader)
        val_hour = ReadUByte(pm_reader)
        val_minute = ReadUByte(pm_reader)
        val_second = ReadUByte(pm_reader)
        val_millisec = ReadUShort(pm_reader)

        Dim datetimeObj As New DateTime(val_year, val_month, val_day, val_hour, val_minute, val_second, val_millisec)
        Return datetimeObj
    End Function

    ''' <summary>
    ''' The element type byte is always read first. With a known pm_type, that byte is ignored and
    ''' pm_type becomes the array type. With Nothing, the type is rebuilt from the ID, reading a
    ''' class name when the ID is tC_ClassStart.
    ''' </summary>
    Private Shared Function ReadArray(ByVal pm_reader As BinaryReader, ByVal pm_type As System.Type) As Object
        Dim tp_id As Integer = ReadUByte(pm_reader)
        Dim tp As System.Type
        If pm_type Is Nothing Then
            If tp_id = tC_ClassStart Then
                tp = ReadClassType(pm_reader)
            Else
                tp = GetTypeFromId(tp_id)
            End If
        Else
            tp = pm_type
            Do While IsArrayType(tp)
                tp = GetElementTypeOf(tp)
            Loop
        End If

        ' The dimension byte is read in both branches so the stream stays aligned even when
        ' pm_type already fixes the shape.
        Dim dimen As Integer = ReadUByte(pm_reader)
        If pm_type Is Nothing Then
            Dim tp_name As New StringBuilder
            tp_name.Append(GetTypeName(tp))
            Dim i_dimen As Integer
            For i_dimen = 0 To dimen - 1
                tp_name.Append("[]")
            Next
            tp = GetTypeByName(tp_name.ToString)
        Else
            tp = pm_type
        End If
        Dim o_obj As Object = ReadArrayElements(pm_reader, tp, dimen)
        Return (o_obj)
    End Function

    ''' <summary>
    ''' The count is read first. Then either a flat array of ReadValue results is built using
    ''' pm_type's element type, or, for deeper dimensions, one recursive call is made per element.
    ''' </summary>
    Private Shared Function ReadArrayElements(ByVal pm_reader As BinaryReader, ByVal pm_type As System.Type, ByVal pi_dimension As Integer) As Object
        Dim o_ary As Object
        Dim o_value As Object
        Dim i_data As Integer
        Dim length As Integer = ReadUShort(pm_reader)

        ' At depth one each element is a bare payload of the element type. Example: for Integer()
        ' with count 3, twelve bytes are read as three integers.
        If pi_dimension = 1 Then '次元([])
            Dim tp As System.Type = GetElementTypeOf(pm_type)
            Dim ary As Array = CreateArray(tp, length)
            For i_data = 0 To length - 1
                o_value = ReadValue(pm_reader, tp)
                SetArrayValue(ary, i_data, o_value)
            Next
            Return (ary)
        Else
            o_ary = Nothing
            For i_data = 0 To length - 1
                o_value = ReadArrayElements(pm_reader, GetElementTypeOf(pm_type), pi_dimension - 1)
                ' The outer array takes its element type from the first inner array's runtime
                ' type. For count 0 it is never created, and the method returns Nothing.
                If o_ary Is Nothing Then
                    o_ary = CreateArray(GetObjectType(o_value), length)
                End If
                SetArrayValue(o_ary, i_data, o_value)
            Next
            Return (o_ary)
        End If
    End Function

    ''' <summary>
    ''' The instance comes from its parameterless constructor and its fields are filled until
    ''' tC_ClassAreaEnd. Any failure is written to standard error and rethrown as IOException with
    ''' only the message.
    ''' </summary>
    Private Shared Function ReadObject(ByVal pm_reader As BinaryReader, ByVal pm_type As Type) As Object
        Try
            Dim obj As Object = NewInstance(pm_type)
            ReadFields(pm_reader, obj)
            Return (obj)
        Catch e As Exception
            System.Console.Error.WriteLine(e.ToString)
            Throw New IOException(e.Message)
        End Try
    End Function

    Private Shared Sub ReadFields(ByVal pm_reader As BinaryReader, ByVal pm_obj As Object)
        Dim tp As System.Type = GetObjectType(pm_obj)
        Dim type_id As Integer = readByte(pm_reader)
        ' type_id comes from a Byte, so only the tC_ClassAreaEnd marker, or ReadByte reaching end
        ' of stream, ends this loop.
        Do While ((type_id >= 0) AndAlso (type_id <> tC_ClassAreaEnd))
            Dim field_name As String = readString(pm_reader)
            Dim field As FieldInfo
            Try
                field = FindField(tp, field_name)
            Catch e As Exception
                Throw New IOException("未定義フィールド (" & field_name & ") に値を設定しようとしました。")
            End Try

            Dim fieldClassType As System.Type = GetFieldType(field)
            Dim fieldClassTypeId As Integer = GetTypeId(fieldClassType)
            ' The sender's ID must equal GetTypeId of the declared field type on this side. An
            ' Integer field sent as tC_int passes, but a Long field receiving tC_int raises
            ' IOException.
            If fieldClassTypeId <> type_id Then
                Throw New System.IO.IOException("送信されたフィールドの型 (ID: " & DOPL.誥(type_id) & ") と定義情報の型 (" & GetTypeName(fieldClassType) & ") が整合していません。")
            End If
            Dim field_value As Object = ReadValue(pm_reader, fieldClassType)
            Try
                SetFieldValue(field, pm_obj, field_value)
            Catch e As Exception
                System.Console.WriteLine(e.ToString)
                Throw New IOException(e.Message)
            End Try
            ' The next field's ID is read only after the whole value of this field has been
            ' consumed.
            type_id = readByte(pm_reader)
        Loop
    End Sub

#End Region

#Region "[補助] プロトコル実装補助 (private)"
    ''' <summary>
    ''' 符号なし Short を読み込む。
    ''' </summary>
    Private Shared Function ReadUShort(ByVal pm_reader As BinaryReader) As Integer
        ' Two bytes are combined high byte first into a value from 0 to 65535, never negative,
        ' unlike 叨. Example: 0x03, 0xE8 gives 1000.
        Dim hi As Integer = ReadUByte(pm_reader)
        Dim lo As Integer = ReadUByte(pm_reader)
        Return ((hi << 8) Or lo)
    End Function

    Private Shared Function ReadUByte(ByVal pm_reader As BinaryReader) As Integer
        ' The byte is widened to Integer so callers can shift and combine bytes without Byte
        ' overflow.
        Dim val As Integer = pm_reader.ReadByte()
        Return val
    End Function
#End Region

#Region "[特殊] system.type 関連"
    ''' <summary>
    ''' ReadArray uses this only when no target type is given. IDs without a case, including tC_bool
    ''' and tC_ClassAreaStart, map to Object.
    ''' </summary>
    Private Shared Function GetTypeFromId(ByVal pi_typeId As Integer) As System.Type
        Select Case (pi_typeId)
            Case tC_byte
                Return (ms_byte)
            Case tC_short
                Return (ms_short)
            Case tC_int
                Return (ms_int)
            Case tC_long
                Return (ms_long)
            Case tC_string
                Return (ms_string)
            Case tC_decimal
                Return (ms_decimal)
            Case tC_DateTime
                Return (ms_date)
            Case tC_ArrayStart
                Return (ms_objary)
            Case Else
                Return (ms_obj)
        End Select
    End Function

    Private Shared Function ToByteValue(ByVal pm_obj As Object) As System.Byte
        ' CType from Object converts compatible boxed values through the VB conversion rules, so a
        ' boxed Integer holding 7 still yields Byte 7.
        Return (CType(pm_obj, Byte))
    End Function

    Private Shared Function ToIntegerValue(ByVal pm_obj As Object) As System.Int32
        Return (CType(pm_obj, Integer))
    End Function

    Private Shared Function ToShortValue(ByVal pm_obj As Object) As System.Int16
        Return (CType(pm_obj, Short))
    End Function

    Private Shared Function ToLongValue(ByVal pm_obj As Object) As System.Int64
        Return (CType(pm_obj, Long))
    End Function

    Private Shared Function ToBooleanValue(ByVal pm_obj As Object) As System.Boolean
        Return (CType(pm_obj, Boolean))
    End Function

    Private Shared Function GetObjectType(ByVal pm_obj As Object) As System.Type
        ' The runtime type is used, not the declared type, so an instance of a derived class is
        ' written with the derived class's fields.
        Return (pm_obj.GetType)
    End Function

    Private Shared Function GetFieldList(ByVal pm_type As Type) As System.Reflection.FieldInfo()
        ' GetFields does not return fields in a guaranteed order. Each value travels with its
        ' field name, and the reader matches fields by name.
        Return (pm_type.GetFields(BindingFlags.Public Or BindingFlags.Instance))
    End Function

    Private Shared Function FindField(ByVal pm_type As Type, ByVal ps_name As String) As System.Reflection.FieldInfo
        ' GetField with only a name searches public fields case-sensitively and returns Nothing
        ' when none has that name.
        Return (pm_type.GetField(ps_name))
    End Function

    Private Shared Function GetTypeName(ByVal pm_type As Type) As System.String
        ' An assembly-qualified name includes the assembly's identity, so the reading side needs
        ' the same assembly available to resolve it.
        Return (pm_type.AssemblyQualifiedName)
    End Function

    Private Shared Function IsPrimitiveType(ByVal pm_type As Type) As System.Boolean
        Return (pm_type.IsPrimitive)
    End Function
#End Region

#Region "[特殊] system.reflection.fieldinfo 関連"
    Private Shared Function GetFieldName(ByVal pm_field As System.Reflection.FieldInfo) As System.String
        Return (pm_field.Name)
    End Function

    Private Shared Function GetFieldValue(ByVal pm_field As System.Reflection.FieldInfo, ByVal pm_obj As Object) As Object
        Return (pm_field.GetValue(pm_obj))
    End Function

    Private Shared Sub SetFieldValue(ByVal pm_field As System.Reflection.FieldInfo, ByVal pm_obj As Object, ByVal pm_value As Object)
        pm_field.SetValue(pm_obj, pm_value)
    End Sub
    ''' <summary>
    ''' 値を設定します。ラッパー型とプリミティブ型は相互に変換して設定する。
    ''' </summary>
    Private Shared Sub AssignFieldValue(ByVal pm_obj As Object, ByVal pm_field As System.Reflection.FieldInfo, ByVal pm_value As Object)
        ' This bridges wrapper and plain forms. 曼 returns WrpDecimal for every decimal and
        ' WrpInteger or WrpBoolean for wrapped values, so Integer, Decimal and Boolean fields are
        ' unwrapped and wrapper fields get plain values wrapped. Other combinations go to
        ' FieldInfo.SetValue unchanged, which throws if the value does not fit.
        If pm_field.FieldType.Equals(GetType(Integer)) AndAlso TypeOf pm_value Is WrpInteger Then
            pm_field.SetValue(pm_obj, CType(pm_value, WrpInteger).intValue)
        ElseIf pm_field.FieldType.Equals(GetType(Decimal)) AndAlso TypeOf pm_value Is WrpDecimal Then
            pm_field.SetValue(pm_obj, CType(pm_value, WrpDecimal).decimalValue)
        ElseIf pm_field.FieldType.Equals(GetType(Boolean)) AndAlso TypeOf pm_value Is WrpBoolean Then
            pm_field.SetValue(pm_obj, CType(pm_value, WrpBoolean).booleanValue)

        ElseIf pm_field.FieldType.Equals(GetType(WrpInteger)) AndAlso TypeOf pm_value Is Integer Then
            pm_field.SetValue(pm_obj, New WrpInteger(CType(pm_value, Integer)))
        ElseIf pm_field.FieldType.Equals(GetType(WrpDecimal)) AndAlso TypeOf pm_value Is Decimal Then
            pm_field.SetValue(pm_obj, New WrpDecimal(CType(pm_value, Decimal)))
        ElseIf pm_field.FieldType.Equals(GetType(WrpBoolean)) AndAlso TypeOf pm_value Is Boolean Then
            pm_field.SetValue(pm_obj, New WrpBoolean(CType(pm_value, Boolean)))
        Else
            pm_field.SetValue(pm_obj, pm_value)
        End If
    End Sub
    Private Shared Function GetFieldType(ByVal pm_field As System.Reflection.FieldInfo) As Type
        Return (pm_field.FieldType)
    End Function
#End Region

#Region "[特殊] system.reflection.object[] 関連"

    ''' <summary>
    ''' 配列型かどうか
    ''' </summary>
    Private Shared Function IsArrayType(ByVal pm_type As System.Type) As Boolean
        Return (pm_type.IsArray)
    End Function

    ''' <summary>
    ''' 配列型の要素の型を返却
    ''' </summary>
    Private Shared Function GetElementTypeOf(ByVal pm_type As Type) As Type
        Return (pm_type.GetElementType)
    End Function


    Private Shared Function GetArrayLength(ByVal pm_obj As Object) As Integer
        ' For a multi-dimensional array, Array.Length counts the elements across all dimensions.
        Return (CType(pm_obj, Array).Length)
    End Function

    Private Shared Function GetArrayValue(ByVal pm_obj As Object, ByVal pi_index As Integer) As Object
        Return (CType(pm_obj, Array).GetValue(pi_index))
    End Function

    Private Shared Sub SetArrayValue(ByVal pm_obj As Object, ByVal pi_index As Integer, ByVal pm_value As Object)
        CType(pm_obj, Array).SetValue(pm_value, pi_index)
    End Sub

#End Region

#Region "[特殊] newInstance ,newArray"
    Private Shared Function GetTypeByName(ByVal ps_name As String) As Type
        ' With throwOnError True and ignoreCase False, an unresolved or case-mismatched name
        ' raises instead of returning Nothing. FindType therefore wraps this call in Try.
        Return Type.GetType(ps_name, True, False)
    End Function

    Private Shared Function CreateArray(ByVal pm_type As Type, ByVal pi_length As Integer) As Array
        ' This creates a zero-based one-dimensional array. Callers create each level of a jagged
        ' array separately.
        Return Array.CreateInstance(pm_type, pi_length)
    End Function

    Private Shared Function NewInstance(ByVal pm_type As Type) As Object
        ' Only public parameterless constructors are found. For a type without one, GetConstructor
        ' returns Nothing and the Invoke call fails.
        Return (pm_type.GetConstructor(Type.EmptyTypes).Invoke(Nothing))
    End Function
#End Region

End Class
