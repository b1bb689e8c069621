' Holds shared helpers that pad or cut values to fixed-width text for list rows. Text is padded on
' the right and cut from the end, and numbers are padded on the left and keep their last digits; a
' Nothing value becomes all filler.
Option Strict Off
Option Explicit On 
Imports LansaTix.WorkFrame

Public MustInherit Class AbstractSlistModel
    ''' <summary>
    ''' For example, "AB" with length 4 and a blank filler gives "AB  ", and "ABCDE" with length 3
    ''' gives "ABC".
    ''' </summary>
    Protected Shared Function AdjustTextLength(ByVal text As String, ByVal length As Integer, ByVal filler As Char) As String
        '--- 文字数を length に合わせる
        If text Is Nothing Then
            Return New String(filler, length)
        End If

        Dim pLen As Integer = text.Length
        If pLen > length Then
            Return text.Substring(0, length)
        End If
        If pLen < length Then
            Return text & New String(filler, length - pLen)
        End If
        Return text
    End Function

    ''' <summary>
    ''' The format is applied first and the result is then fitted. For example, 12345 with format
    ''' "0" and length 3 gives "345", and 7 with length 3 and filler "0" gives "007".
    ''' </summary>
    Protected Shared Function AdjustNumberLength(ByVal number As WrpInteger, ByVal length As Integer, ByVal format As String, ByVal filler As Char) As String
        '--- 桁数を length に合わせる
        If number Is Nothing Then
            Return New String(filler, length)
        End If

        Dim pLen As Integer
        Dim s As String = number.intValue.ToString(format)
        pLen = s.Length
        If pLen > length Then
            Return s.Substring(pLen - length)
        End If
        If pLen < length Then
            Return New String(filler, length - pLen) & s
        End If
        Return s
    End Function
End Class
