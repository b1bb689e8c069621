' Tests whether a WrpDecimal or WrpInteger value fits an integer type before it is transferred.
' Each check returns True when the value falls outside the range, and GetErrorMessage builds the
' matching message. Every check reads the wrapped value once and compares it with the target
' type's bounds without rounding, so only range is judged, not any fractional part.
Imports LansaTix.WorkFrame

Namespace SyveTec.Data
Public Class RangeChecker
    Public Shared Function OutOfUInt64(ByVal Val As WrpDecimal) As Boolean
        Dim D As Decimal = Val.DecimalV
        ' UInt64.MaxValue widens exactly to Decimal; -1 gives True and 18446744073709551615 gives
        ' False.
        If D < 0 OrElse UInt64.MaxValue < D Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Shared Function OutOfInt64(ByVal Val As WrpDecimal) As Boolean
        Dim D As Decimal = Val.DecimalV
        If D < Int64.MinValue OrElse Int64.MaxValue < D Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Shared Function OutOfUInt32(ByVal Val As WrpDecimal) As Boolean
        Dim D As Decimal = Val.DecimalV
        If D < 0 OrElse UInt32.MaxValue < D Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Shared Function OutOfInt32(ByVal Val As WrpDecimal) As Boolean
        Dim D As Decimal = Val.DecimalV
        ' 2147483648 gives True and 2147483647 gives False; 1.5 gives False because fractions are
        ' not rejected.
        If D < Int32.MinValue OrElse Int32.MaxValue < D Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Shared Function OutOfUInt16(ByVal Val As WrpDecimal) As Boolean
        Dim D As Decimal = Val.DecimalV
        If D < 0 OrElse UInt16.MaxValue < D Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Shared Function OutOfInt16(ByVal Val As WrpDecimal) As Boolean
        Dim D As Decimal = Val.DecimalV
        If D < Int16.MinValue OrElse Int16.MaxValue < D Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Shared Function OutOfByte(ByVal Val As WrpDecimal) As Boolean
        Dim D As Decimal = Val.DecimalV
        ' Byte.MinValue is 0, so 255.5 gives True and 0.5 gives False.
        If D < Byte.MinValue OrElse Byte.MaxValue < D Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Shared Function OutOfUInt32(ByVal Val As WrpInteger) As Boolean
        Dim I As Integer = Val.IntegerV
        ' A non-negative Integer never exceeds UInt32.MaxValue, so only the sign is tested.
        If I < 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Shared Function OutOfUInt16(ByVal Val As WrpInteger) As Boolean
        Dim I As Integer = Val.IntegerV
        ' UInt16.MaxValue widens to Integer for the comparison: 65536 gives True and 65535 gives
        ' False.
        If I < 0 OrElse UInt16.MaxValue < I Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Shared Function OutOfInt16(ByVal Val As WrpInteger) As Boolean
        Dim I As Integer = Val.IntegerV
        If I < Int16.MinValue OrElse Int16.MaxValue < I Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Shared Function OutOfByte(ByVal Val As WrpInteger) As Boolean
        Dim I As Integer = Val.IntegerV
        If I < Byte.MinValue OrElse Byte.MaxValue < I Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Shared Function GetErrorMessage(ByVal Val As WrpInteger) As String
        ' States that the value, shown through Val.toString(), is outside the range the
        ' destination accepts; the decimal overload uses the same wording.
        Return "転送しようとした値(" + Val.toString() + ")は転送先で受け入れ可能な範囲内にありません。"
    End Function

    Public Shared Function GetErrorMessage(ByVal Val As WrpDecimal) As String
        Return "転送しようとした値(" + Val.toString() + ")は転送先で受け入れ可能な範囲内にありません。"
    End Function
End Class
End Namespace
