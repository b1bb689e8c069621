' Gives each entry row's line-number item its starting value by turning the row's zero-based index
' into a one-based number, so index 0 gives 1.
Namespace Hanbai.Item
    Public Class 行番号

        ''' <summary>
        ''' 行番号項目の初期値の計算式です。
        ''' </summary>
        Public Function InitValLC(ByVal De_Index As Integer) As Integer
            Return De_Index + 1
        End Function
    End Class
End Namespace
