' Describes the sales detail table, where one slip number (selection key, index 0) heads up to 20
' lines ordered by line number, and slip number plus line number form the primary key.
Namespace Hanbai.Data
Public Class 売上明細
    Inherits SyveTec.Data.RDBTable
    Public Shared Ci_売上伝票番号 As New SyveTec.Data.ColumnIdInteger(0, 0, "売上伝票番号")
    Public Shared Ci_行番号 As New SyveTec.Data.ColumnIdIntegerRep(1, 1, "行番号")
    Public Shared Ci_商品コード As New SyveTec.Data.ColumnIdStringRep(2, 21, "商品コード")
    Public Shared Ci_売上数量 As New SyveTec.Data.ColumnIdDecimalRep(3, 41, "売上数量")
    Public Shared Ci_売上単価 As New SyveTec.Data.ColumnIdDecimalRep(4, 61, "売上単価")
    Public Shared Ci_売上金額 As New SyveTec.Data.ColumnIdDecimalRep(5, 81, "売上金額")
    Protected Overrides Sub Initialize()
        MaxRows = 20
        ' Index 0 plus five blocks of 20 give 101 slots; row 3 of 売上数量 maps to 41 + 3 = 44.
        ColumnData = New Object(100) {}
        ColumnSave = New Object(100) {}
        ' Conditions and formats stay per column (six slots), not per repeated data slot.
        ColumnCondition = New Object(5) {}
        ColumnFormat = New String(5) {}
        SelectionKeyIndexes = New Integer() {0}
        SequenceKeyIndexes = New Integer() {1}
        PrimaryKeyIndexes = New Integer() {0, 1}
        ColumnIdArray = New SyveTec.Data.ColumnId() {Ci_売上伝票番号, Ci_行番号, Ci_商品コード, Ci_売上数量, Ci_売上単価, Ci_売上金額}
        TableName = "売上明細"
    End Sub

    Public Sub New(ByVal Conn As SyveTec.Data.RDBConnection)
        MyBase.New(Conn)
    End Sub
End Class
End Namespace
