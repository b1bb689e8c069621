''' <summary>
''' Supplies the orderer name from the orderer record exposed by the form's common object, or an
''' empty string when no code is entered. The name comes from the record's current position rather
''' than a fresh lookup.
''' </summary>
Friend Class 発注元名称
    '----------------------------------------------------------------------------------------------------
    '                   派生値
    '----------------------------------------------------------------------------------------------------
    Friend Function 派生値(ByVal fB As LansaTix.WorkFrame.FormBase, ByVal 発注元コード As String) As String
        If 発注元コード = String.Empty Then
            Return String.Empty
        End If
        Dim saCommon As Common
        saCommon = CType(fB.getCommon, Common)
        Return saCommon.発注元レコード.発注元名称
    End Function

    Friend Interface Common
        ReadOnly Property 発注元レコード() As 発注元Table
    End Interface
End Class
