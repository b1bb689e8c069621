' Describes the sales slip header table: five non-repeated columns, per-column buffers of five
' slots each (upper bound 4), and the slip number at index 0 as sole primary key. MaxRows 0 and
' the empty selection and sequence keys leave no repeated rows in this table.
Namespace Hanbai.Data
Public Class 売上伝票
    Inherits SyveTec.Data.RDBTable
    Public Shared Ci_売上伝票番号 As New SyveTec.Data.ColumnIdInteger(0, 0, "売上伝票番号")
    Public Shared Ci_伝票日付 As New SyveTec.Data.ColumnIdDate(1, 1, "伝票日付")
    Public Shared Ci_取引区分 As New SyveTec.Data.ColumnIdInteger(2, 2, "取引区分")
    Public Shared Ci_得意先コード As New SyveTec.Data.ColumnIdString(3, 3, "得意先コード")
    Public Shared Ci_摘要 As New SyveTec.Data.ColumnIdString(4, 4, "摘要")
    Protected Overrides Sub Initialize()
        MaxRows = 0
        ColumnData = New Object(4) {}
        ColumnSave = New Object(4) {}
        ColumnCondition = New Object(4) {}
        ColumnFormat = New String(4) {}
        SelectionKeyIndexes = New Integer() {}
        SequenceKeyIndexes = New Integer() {}
        PrimaryKeyIndexes = New Integer() {0}
        ColumnIdArray = New SyveTec.Data.ColumnId() {Ci_売上伝票番号, Ci_伝票日付, Ci_取引区分, Ci_得意先コード, Ci_摘要}
        TableName = "売上伝票"
    End Sub

    Public Sub New(ByVal Conn As SyveTec.Data.RDBConnection)
        MyBase.New(Conn)
    End Sub
End Class
End Namespace
