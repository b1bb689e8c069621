' Stores key/text pairs in two parallel arrays that grow by doubling. AddItem writes both arrays
' at the same index, so position i names one item in each, and readers fetch items back by that
' position.
Namespace Serializables.SList
<Serializable()>
Public Class SimpleSListModel
    Private Const INITIAL_CAPACITY As Integer = 100

    Public currentCapacity As Integer = INITIAL_CAPACITY
    Public currentSize As Integer
    Public TextArray(INITIAL_CAPACITY - 1) As String
    Public KeyArray(INITIAL_CAPACITY - 1) As Object
    Public Sub AddItem(ByVal KeyItem As Object, ByVal TextItem As String)

        ' When full, capacity doubles before the store. For example, the 101st add grows 100 slots
        ' to 200 and copies the first 100 pairs across.
        If currentSize >= currentCapacity Then
            Dim newCapacity = currentCapacity * 2
            Dim newTextArray(newCapacity - 1) As String
            Dim newKeyArray(newCapacity - 1) As Object
            For index = 0 To currentSize - 1
                newTextArray(index) = TextArray(index)
                newKeyArray(index) = KeyArray(index)
            Next
            currentCapacity = newCapacity
            TextArray = newTextArray
            KeyArray = newKeyArray
        End If


        TextArray(currentSize) = TextItem
        KeyArray(currentSize) = KeyItem
        currentSize += 1

    End Sub
    '通過データの承諾    KeyItem
    Public Function GetKey(ByVal Index As Integer) As Object
        ' Out-of-range indexes, including -1 for no selection, return Nothing instead of throwing.
        If Index < 0 OrElse Index >= currentSize Then
            Return Nothing
        End If
        Return KeyArray(Index)
    End Function
    '表示データの承諾    TextItem
    Public Function GetText(ByVal Index As Integer) As String
        If Index < 0 OrElse Index >= currentSize Then
            Return Nothing
        End If
        Return TextArray(Index)
    End Function

    Public Function GetItemCount() As Integer
        Return currentSize
    End Function
End Class
End Namespace
