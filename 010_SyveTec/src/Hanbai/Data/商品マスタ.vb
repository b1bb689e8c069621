' Maps the product master table onto RDBTable. Nine shared column descriptors give each column its
' index and name. Initialize sizes the per-column buffers, names the table and makes the product
' code at index 0 the sole primary key. MaxRows 0, the empty selection and sequence keys and the
' use of only non-repeated descriptors mean no column repeats per row.
Namespace Hanbai.Data
Public Class 商品マスタ
    Inherits SyveTec.Data.RDBTable
    Public Shared Ci_商品コード As New SyveTec.Data.ColumnIdString(0, 0, "商品コード")
    Public Shared Ci_商品名称 As New SyveTec.Data.ColumnIdString(1, 1, "商品名称")
    Public Shared Ci_単位 As New SyveTec.Data.ColumnIdString(2, 2, "単位")
    Public Shared Ci_税率コード As New SyveTec.Data.ColumnIdInteger(3, 3, "税率コード")
    Public Shared Ci_数量入力可否区分 As New SyveTec.Data.ColumnIdInteger(4, 4, "数量入力可否区分")
    Public Shared Ci_符号区分 As New SyveTec.Data.ColumnIdInteger(5, 5, "符号区分")
    Public Shared Ci_単価A As New SyveTec.Data.ColumnIdDecimal(6, 6, "単価A")
    Public Shared Ci_単価B As New SyveTec.Data.ColumnIdDecimal(7, 7, "単価B")
    Public Shared Ci_単価C As New SyveTec.Data.ColumnIdDecimal(8, 8, "単価C")
    Protected Overrides Sub Initialize()
        MaxRows = 0
        ' Upper bound 8 gives nine slots, one per entry of ColumnIdArray, so adding a column means
        ' raising all four bounds together.
        ColumnData = New Object(8) {}
        ColumnSave = New Object(8) {}
        ColumnCondition = New Object(8) {}
        ColumnFormat = New String(8) {}
        SelectionKeyIndexes = New Integer() {}
        SequenceKeyIndexes = New Integer() {}
        PrimaryKeyIndexes = New Integer() {0}
        ColumnIdArray = New SyveTec.Data.ColumnId() {Ci_商品コード, Ci_商品名称, Ci_単位, Ci_税率コード, Ci_数量入力可否区分, Ci_符号区分, Ci_単価A, Ci_単価B, Ci_単価C}
        TableName = "商品マスタ"
    End Sub

    Public Sub New(ByVal Conn As SyveTec.Data.RDBConnection)
        MyBase.New(Conn)
    End Sub
End Class
End Namespace
