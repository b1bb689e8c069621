Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Reflection
Imports System.IO

''' <summary>
''' Every write overload has a matching read function. The primitive ones call BinaryWriter and
''' BinaryReader directly, so their bytes are exactly those of the plain calls, and both styles can
''' be mixed on one stream.
''' </summary>
Module Serializer

	Public Sub write(ByVal writer As BinaryWriter, ByVal value As String)

		writer.Write(value)

	End Sub

	Public Sub write(ByVal writer As BinaryWriter, ByVal value As Byte)

		writer.Write(value)

	End Sub

	Public Sub write(ByVal writer As BinaryWriter, ByVal value As Integer)

		writer.Write(value)

	End Sub

	Public Sub write(ByVal writer As BinaryWriter, ByVal value As Boolean)

		writer.Write(value)

	End Sub

	''' <summary>
	''' Objects are SOAP-serialized into a memory buffer and written as an Int32 byte count followed
	''' by the bytes, which is the layout readObject expects. A String argument binds to the String
	''' overload, not this one.
	''' </summary>
	Public Sub write(ByVal writer As BinaryWriter, ByVal value As Object)

		Dim itsFormatter As New SoapFormatter()

		Dim stream As New MemoryStream()

		itsFormatter.Serialize(stream, value)

		Dim bytes() As Byte = stream.ToArray()

		Dim bytesCount As Integer = bytes.Length

		writer.Write(bytesCount)

		writer.Write(bytes)

		stream.Close()

	End Sub

	Public Function readString(ByVal reader As BinaryReader) As String

		Dim returnString As String = reader.ReadString()

		Return returnString

	End Function

	Public Function readInteger(ByVal reader As BinaryReader) As Integer

		Dim returnInteger As Integer = reader.ReadInt32()

		Return returnInteger

	End Function

	Public Function readByte(ByVal reader As BinaryReader) As Byte

		Dim returnByte As Byte = reader.ReadByte()

		Return returnByte

	End Function

	Public Function readBoolean(ByVal reader As BinaryReader) As Boolean

		Dim returnBoolean As Boolean = reader.ReadBoolean()

		Return returnBoolean

	End Function

	Public Function readObject(ByVal reader As BinaryReader) As Object

		Dim bytesCount As Integer = reader.ReadInt32()

		' ReadBytes returns fewer bytes if the stream ends early; Deserialize then sees truncated
		' data and throws.
		Dim bytes() As Byte = reader.ReadBytes(bytesCount)

		Dim itsFormatter As New SoapFormatter()

		Dim stream As New MemoryStream(bytes)

		Dim returnObject As Object = itsFormatter.Deserialize(stream)

		stream.Close()

		Return returnObject

	End Function

End Module
