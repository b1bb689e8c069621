''' <summary>
''' Turns a zero-based index into a one-based detail number, returned wrapped in a WrpInteger.
''' </summary>
Friend Class 明細番号
    '----------------------------------------------------------------------------------------------------
    '                   初期値（現地用／中央局用）
    '----------------------------------------------------------------------------------------------------
    Friend Function 初期値双方( _
            ByVal De_Index As Integer _
        ) As LansaTix.WorkFrame.WrpInteger
        ' Index 0 yields 1 and index 4 yields 5.
        Return New LansaTix.WorkFrame.WrpInteger(De_Index + 1)
    End Function
End Class
