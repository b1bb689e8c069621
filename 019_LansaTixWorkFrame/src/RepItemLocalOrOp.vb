''' <summary>
'''   出力項目の属性（フォーマット）を操作対象とする場合の基底クラス。
''' </summary>

Public MustInherit Class RepItemLocalOrOp
    ''' <summary>
    ''' Source and target controls both start as Nothing until assigned.
    ''' </summary>
    Friend source As System.Windows.Controls.Control = Nothing
    Friend target As System.Windows.Controls.Control = Nothing
End Class
