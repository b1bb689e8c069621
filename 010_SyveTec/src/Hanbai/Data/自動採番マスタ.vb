' Describes the automatic numbering table: each row, keyed by an integer 採番コード, holds an integer
' 次番号 and a string 用途. All three columns are non-repeated, and Initialize sizes every buffer to
' three slots.
Namespace Hanbai.Data
Public Class 自動採番マスタ
    Inherits SyveTec.Data.RDBTable
    Public Shared Ci_採番コード As New SyveTec.Data.ColumnIdInteger(0, 0, "採番コード")
    Public Shared Ci_次番号 As New SyveTec.Data.ColumnIdInteger(1, 1, "次番号")
    Public Shared Ci_用途 As New SyveTec.Data.ColumnIdString(2, 2, "用途")
    Protected Overrides Sub Initialize()
        MaxRows = 0
        ColumnData = New Object(2) {}
        ColumnSave = New Object(2) {}
        ColumnCondition = New Object(2) {}
        ColumnFormat = New String(2) {}
        SelectionKeyIndexes = New Integer() {}
        SequenceKeyIndexes = New Integer() {}
        PrimaryKeyIndexes = New Integer() {0}
        ColumnIdArray = New SyveTec.Data.ColumnId() {Ci_採番コード, Ci_次番号, Ci_用途}
        TableName = "自動採番マスタ"
    End Sub

    Public Sub New(ByVal Conn As SyveTec.Data.RDBConnection)
        MyBase.New(Conn)
    End Sub
End Class
End Namespace
