Namespace Hanbai.Data
''' <summary>
''' Describes the 従業員マスタ table as three columns: an integer code, a name and a kana name. Initialize
''' sets up the per-column arrays that the inherited RDBTable uses, and the constructor only passes
''' the connection to the base class.
''' </summary>
Public Class 従業員マスタ
    Inherits SyveTec.Data.RDBTable
    ''' <summary>
    ''' Both numeric arguments equal this column's position in ColumnIdArray.
    ''' </summary>
    Public Shared Ci_従業員コード As New SyveTec.Data.ColumnIdInteger(0, 0, "従業員コード")
    Public Shared Ci_従業員氏名 As New SyveTec.Data.ColumnIdString(1, 1, "従業員氏名")
    Public Shared Ci_従業員氏名カナ As New SyveTec.Data.ColumnIdString(2, 2, "従業員氏名カナ")
    ''' <summary>
    ''' Upper bound 2 gives one slot per identifier. The integer code in column 0 is the only key.
    ''' </summary>
    Protected Overrides Sub Initialize()
        MaxRows = 0
        ColumnData = New Object(2) {}
        ColumnSave = New Object(2) {}
        ColumnCondition = New Object(2) {}
        ColumnFormat = New String(2) {}
        ' Empty arrays mean this table declares no selection or sequence keys.
        SelectionKeyIndexes = New Integer() {}
        SequenceKeyIndexes = New Integer() {}
        PrimaryKeyIndexes = New Integer() {0}
        ' Must stay in the order 0, 1, 2 so that each entry's position matches the indexes its
        ' ColumnId was built with.
        ColumnIdArray = New SyveTec.Data.ColumnId() {Ci_従業員コード, Ci_従業員氏名, Ci_従業員氏名カナ}
        TableName = "従業員マスタ"
    End Sub

    Public Sub New(ByVal Conn As SyveTec.Data.RDBConnection)
        MyBase.New(Conn)
    End Sub
End Class
End Namespace
