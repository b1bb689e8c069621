Public NotInheritable Class RepItem
    Friend 項目名 As String
    Friend 項目属性 As Integer
    Friend 桁数 As Short
    Friend 開始位置 As Short
    Friend Const TYPE_CHR As Short = 88 ' X
    Friend Const TYPE_NUM As Short = 70 ' F
    Friend Const TYPE_I As Short = 73 ' I
    Friend Const TYPE_N As Short = 78 ' N
    Friend 項目型 As Short
    Friend Const TYPE_DATE As Short = 76 ' L
    Friend Const TYPE_LIST As Short = 85 ' U
    Friend Const ATTR_NONE As Short = 45 ' -
    Friend 属性 As Short
    Friend Function 項目名取得() As String
        項目名取得 = ComLib.胛(項目名)
    End Function
End Class
