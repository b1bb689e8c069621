' Describes the tax rate table as three non-repeated columns, an integer code, a string name and a
' decimal rate, keyed by the code alone; the code column shares its name and integer type with
' 税率コード in 商品マスタ.
Namespace Hanbai.Data
Public Class 税率マスタ
    Inherits SyveTec.Data.RDBTable
    Public Shared Ci_税率コード As New SyveTec.Data.ColumnIdInteger(0, 0, "税率コード")
    Public Shared Ci_税率名称 As New SyveTec.Data.ColumnIdString(1, 1, "税率名称")
    Public Shared Ci_税率 As New SyveTec.Data.ColumnIdDecimal(2, 2, "税率")
    Protected Overrides Sub Initialize()
        MaxRows = 0
        ColumnData = New Object(2) {}
        ColumnSave = New Object(2) {}
        ColumnCondition = New Object(2) {}
        ColumnFormat = New String(2) {}
        SelectionKeyIndexes = New Integer() {}
        SequenceKeyIndexes = New Integer() {}
        PrimaryKeyIndexes = New Integer() {0}
        ColumnIdArray = New SyveTec.Data.ColumnId() {Ci_税率コード, Ci_税率名称, Ci_税率}
        TableName = "税率マスタ"
    End Sub

    Public Sub New(ByVal Conn As SyveTec.Data.RDBConnection)
        MyBase.New(Conn)
    End Sub
End Class
End Namespace
