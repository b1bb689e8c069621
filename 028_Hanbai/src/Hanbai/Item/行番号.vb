' Gives a row number field its initial value from a row index.
Imports SyveTec
Namespace Hanbai.Item

    Public Class 行番号

        '-------------------------------------------------------
        '   商品マスタの合計行に自動入力する行番号項目
        '-------------------------------------------------------

        Public Function InitValLC(ByVal de_index As Integer) As Integer

            ' Adds one, so index 0 gives row 1 and index 4 gives 5.
            Return de_index + 1

        End Function

    End Class
End Namespace
