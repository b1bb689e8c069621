' Column descriptors pair a column index, a data index and a column name, and the tables hold them
' as shared fields. GetDataIndex turns a column, plus a row for repeated columns, into a slot of
' the table's data array. The base ColumnId ignores the row, while each Rep subclass adds the row
' to its data index, so a repeated column fills a consecutive block of slots. The typed subclasses
' add no state; only their type differs.
Namespace SyveTec.Data
''' <summary>
''' 列指定子
''' </summary>
Public Class ColumnId
    '(***** 利用者が参照できる情報 *****)
    ''' <summary>このオブジェクトの列インデックスを返します。</summary>
    Public ReadOnly ColumnIndex As Integer

    '(***** 利用者が参照しない情報 *****)
    ''' <summary>データインデックスを返します。</summary>
    Protected ReadOnly DataIndex As Integer
    ''' <summary>このオブジェクトが表す列の名前を返します。</summary>
    Public ReadOnly ColumnName As String

    Public Sub New(ByVal CIndex As Integer, ByVal DIndex As Integer, ByVal Name As String)
        DataIndex = DIndex
        ColumnIndex = CIndex
        ColumnName = Name
    End Sub

    ''' <summary>データインデックスを返します。</summary>
    Public Overridable Function GetDataIndex() As Integer
        Return DataIndex
    End Function

    ''' <summary>繰返し列を考慮してデータインデックスを返します。</summary>
    Public Overridable Function GetDataIndex(ByVal Row As Integer) As Integer
        Return DataIndex ' 最大繰返し件数が 0 として扱われる場合のため。
    End Function
End Class

Public Class ColumnIdBoolean
    Inherits ColumnId
    Public Sub New(ByVal CIndex As Integer, ByVal DIndex As Integer, ByVal Name As String)
        ' Hands DIndex to the base's CIndex parameter, so ColumnIndex gets the second argument and
        ' DataIndex the first; every table shown passes equal values to such non-repeated
        ' descriptors.
        MyBase.New(DIndex, CIndex, Name)
    End Sub
End Class

Public Class ColumnIdBooleanRep
    Inherits ColumnIdBoolean

    Public Sub New(ByVal CIndex As Integer, ByVal DIndex As Integer, ByVal Name As String)
        ' Goes through two argument swaps, this one and ColumnIdBoolean's, so ColumnIndex ends up
        ' as CIndex and DataIndex as DIndex.
        MyBase.New(DIndex, CIndex, Name)
    End Sub

    Public Overrides Function GetDataIndex(ByVal Row As Integer) As Integer
        ' Row is added without a bound check: with DataIndex 41 and MaxRows 20, rows 0 to 19 map
        ' to slots 41 to 60, and callers must keep Row below MaxRows to stay inside this column's
        ' block.
        Return DataIndex + Row
    End Function
End Class

Public Class ColumnIdDate
    Inherits ColumnId
    Public Sub New(ByVal CIndex As Integer, ByVal DIndex As Integer, ByVal Name As String)
        MyBase.New(DIndex, CIndex, Name)
    End Sub
End Class

Public Class ColumnIdDateRep
    Inherits ColumnIdDate

    Public Sub New(ByVal CIndex As Integer, ByVal DIndex As Integer, ByVal Name As String)
        MyBase.New(DIndex, CIndex, Name)
    End Sub

    Public Overrides Function GetDataIndex(ByVal Row As Integer) As Integer
        Return DataIndex + Row
    End Function
End Class

Public Class ColumnIdDecimal
    Inherits ColumnId
    Public Sub New(ByVal CIndex As Integer, ByVal DIndex As Integer, ByVal Name As String)
        MyBase.New(DIndex, CIndex, Name)
    End Sub
End Class

Public Class ColumnIdDecimalRep
    Inherits ColumnIdDecimal

    Public Sub New(ByVal CIndex As Integer, ByVal DIndex As Integer, ByVal Name As String)
        MyBase.New(DIndex, CIndex, Name)
    End Sub

    Public Overrides Function GetDataIndex(ByVal Row As Integer) As Integer
        Return DataIndex + Row
    End Function
End Class

Public Class ColumnIdInteger
    Inherits ColumnId
    Public Sub New(ByVal CIndex As Integer, ByVal DIndex As Integer, ByVal Name As String)
        MyBase.New(DIndex, CIndex, Name)
    End Sub
End Class

Public Class ColumnIdIntegerRep
    Inherits ColumnIdInteger

    Public Sub New(ByVal CIndex As Integer, ByVal DIndex As Integer, ByVal Name As String)
        MyBase.New(DIndex, CIndex, Name)
    End Sub

    Public Overrides Function GetDataIndex(ByVal Row As Integer) As Integer
        Return DataIndex + Row
    End Function
End Class

Public Class ColumnIdObject
    Inherits ColumnId
    Public Sub New(ByVal CIndex As Integer, ByVal DIndex As Integer, ByVal Name As String)
        MyBase.New(DIndex, CIndex, Name)
    End Sub
End Class

Public Class ColumnIdObjectRep
    Inherits ColumnIdString

    Public Sub New(ByVal CIndex As Integer, ByVal DIndex As Integer, ByVal Name As String)
        MyBase.New(DIndex, CIndex, Name)
    End Sub

    Public Overrides Function GetDataIndex(ByVal Row As Integer) As Integer
        Return DataIndex + Row
    End Function
End Class

Public Class ColumnIdString
    Inherits ColumnId
    Public Sub New(ByVal CIndex As Integer, ByVal DIndex As Integer, ByVal Name As String)
        MyBase.New(DIndex, CIndex, Name)
    End Sub
End Class

Public Class ColumnIdStringRep
    Inherits ColumnIdString

    Public Sub New(ByVal CIndex As Integer, ByVal DIndex As Integer, ByVal Name As String)
        ' Example: ColumnIdStringRep(2, 21, "商品コード") ends with column index 2 and data slots 21 to
        ' 40.
        MyBase.New(DIndex, CIndex, Name)
    End Sub

    Public Overrides Function GetDataIndex(ByVal Row As Integer) As Integer
        Return DataIndex + Row
    End Function
End Class
End Namespace
