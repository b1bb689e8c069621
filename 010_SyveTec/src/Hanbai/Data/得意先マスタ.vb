' Describes the customer master table as sixteen non-repeated columns: string name, kana name,
' postal and contact fields, an integer staff code, a string rank, and integer codes for tax and
' payment settings. Initialize sizes every per-column buffer to sixteen slots and makes the
' customer code the sole primary key.
Namespace Hanbai.Data
Public Class 得意先マスタ
    Inherits SyveTec.Data.RDBTable
    Public Shared Ci_得意先コード As New SyveTec.Data.ColumnIdString(0, 0, "得意先コード")
    Public Shared Ci_得意先名称 As New SyveTec.Data.ColumnIdString(1, 1, "得意先名称")
    Public Shared Ci_得意先名称カナ As New SyveTec.Data.ColumnIdString(2, 2, "得意先名称カナ")
    Public Shared Ci_郵便番号 As New SyveTec.Data.ColumnIdString(3, 3, "郵便番号")
    Public Shared Ci_住所1 As New SyveTec.Data.ColumnIdString(4, 4, "住所1")
    Public Shared Ci_住所2 As New SyveTec.Data.ColumnIdString(5, 5, "住所2")
    Public Shared Ci_電話番号 As New SyveTec.Data.ColumnIdString(6, 6, "電話番号")
    Public Shared Ci_FAX番号 As New SyveTec.Data.ColumnIdString(7, 7, "FAX番号")
    Public Shared Ci_担当者コード As New SyveTec.Data.ColumnIdInteger(8, 8, "担当者コード")
    Public Shared Ci_ランク As New SyveTec.Data.ColumnIdString(9, 9, "ランク")
    Public Shared Ci_税期間区分 As New SyveTec.Data.ColumnIdInteger(10, 10, "税期間区分")
    Public Shared Ci_税端数桁区分 As New SyveTec.Data.ColumnIdInteger(11, 11, "税端数桁区分")
    Public Shared Ci_税端数処理区分 As New SyveTec.Data.ColumnIdInteger(12, 12, "税端数処理区分")
    Public Shared Ci_締日 As New SyveTec.Data.ColumnIdInteger(13, 13, "締日")
    Public Shared Ci_支払月区分 As New SyveTec.Data.ColumnIdInteger(14, 14, "支払月区分")
    Public Shared Ci_支払日 As New SyveTec.Data.ColumnIdInteger(15, 15, "支払日")
    Protected Overrides Sub Initialize()
        MaxRows = 0
        ' Upper bound 15 gives sixteen slots, matching the sixteen descriptors whose indexes run 0
        ' to 15.
        ColumnData = New Object(15) {}
        ColumnSave = New Object(15) {}
        ColumnCondition = New Object(15) {}
        ColumnFormat = New String(15) {}
        SelectionKeyIndexes = New Integer() {}
        SequenceKeyIndexes = New Integer() {}
        PrimaryKeyIndexes = New Integer() {0}
        ' Listed in index order, 0 through 15, the same order as the shared fields above.
        ColumnIdArray = New SyveTec.Data.ColumnId() {Ci_得意先コード, Ci_得意先名称, Ci_得意先名称カナ, Ci_郵便番号, Ci_住所1, Ci_住所2, Ci_電話番号, Ci_FAX番号, Ci_担当者コード, Ci_ランク, Ci_税期間区分, Ci_税端数桁区分, Ci_税端数処理区分, Ci_締日, Ci_支払月区分, Ci_支払日}
        TableName = "得意先マスタ"
    End Sub

    Public Sub New(ByVal Conn As SyveTec.Data.RDBConnection)
        MyBase.New(Conn)
    End Sub
End Class
End Namespace
