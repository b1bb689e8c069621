' Holds the values of a multi-part key as a fixed number of items, set by the constructor's count.
' Items are filled one by one, copied from an array, or set through the single-value NewInstance
' factories. ToString renders them colon-separated inside brackets.
Imports System.Text

Namespace SyveTec.Data
Public Class IndexInfo
    Private Items As Object()
    Private CountValue As Integer
    Public Sub New(ByVal Cnt As Integer)
        CountValue = Cnt
        Items = New Object(CountValue) {}
    End Sub

    Public Shared Function NewInstance(ByVal StringKeyValue As String) As IndexInfo
        Dim Inst As New IndexInfo(1)
        Inst.SetItem(0, StringKeyValue)
        Return Inst
    End Function

    Public Shared Function NewInstance(ByVal IntegerKeyValue As Integer) As IndexInfo
        Dim Inst As New IndexInfo(1)
        Inst.SetItem(0, IntegerKeyValue)
        Return Inst
    End Function

    Public Function IsClear() As Boolean
        ' With a count of 0 the loop is skipped and the key counts as clear.
        For I As Integer = 0 To CountValue - 1
            If Items(I) IsNot Nothing Then
                Return False
            End If
        Next
        Return True
    End Function

    Public Sub Clear()
        For I As Integer = 0 To CountValue - 1
            Items(I) = Nothing
        Next
    End Sub

    Public Sub SetValue(ByVal Value As Object)
        ' Value must not be Nothing, since GetType is called on it. An array must be an Object()
        ' with at least CountValue elements; a non-array fills only item 0 and leaves the rest
        ' unchanged.
        If Value.GetType().IsArray Then
            Dim V As Object() = CType(Value, Object())
            For I As Integer = 0 To CountValue - 1
                Items(I) = V(I)
            Next
        Else
            Items(0) = Value
        End If
    End Sub

    Public Overrides Function ToString() As String
        Dim S As New StringBuilder()

        S.Append("[")
        For I As Integer = 0 To CountValue - 1
            If I <> 0 Then
                S.Append(":")
            End If
            ' Appending Nothing adds no text, so items "A", Nothing, 3 render as [A::3].
            S.Append(Items(I))
        Next
        S.Append("]")

        Return S.ToString()
    End Function

    Public Function GetItemCount() As Integer
        Return CountValue
    End Function

    Public Function GetItem(ByVal Index As Integer) As Object
        Return Items(Index)
    End Function

    Public Sub SetItem(ByVal Index As Integer, ByVal Value As Object)
        Items(Index) = Value
    End Sub
End Class
End Namespace
