''' <summary>
''' Validates an entered product unit price and supplies a default price from the product record
''' exposed by the form's common object. 入力チェック rejects a missing or zero price. Outside
''' recalculation mode, it also marks the row as hand-entered when the price differs from the
''' record's price. 派生値 then uses that mark to choose between the record's price and the entered
''' one. Neither method looks up 商品コード itself; both read the record's current fields.
''' </summary>
Friend Class 商品単価
    '----------------------------------------------------------------------------------------------------
    '                   入力チェック
    '----------------------------------------------------------------------------------------------------
    Friend Function 入力チェック( _
            ByVal fB As LansaTix.WorkFrame.FormBase, _
            ByVal 商品単価 As LansaTix.WorkFrame.WrpDecimal, _
            ByVal 商品コード As String, _
            ByVal De_Index As Integer _
        ) As Integer
        ' Nothing and zero both return 500 before the product code is examined, so a blank price
        ' fails even on a row with no product entered.
        If 商品単価 Is Nothing Then
            Return 500
        End If
        If 商品単価.DecimalV = 0D Then
            Return 500
        End If
        Dim saCommon As Common
        saCommon = CType(fB.getCommon, Common)
        If 商品コード = String.Empty Then
            Return 0
        End If
        ' Example: record price 1200. Entering 1200 leaves the flag alone. Entering 1000 outside
        ' recalculation sets ii_手入力 to "1" for row De_Index. In recalculation mode the flag is
        ' never set here.
        If Not (fB.RecalcMode _
                OrElse 商品単価.DecimalV = CType(saCommon.商品レコード.商品単価, Decimal)) Then
            fB.setValue(受注業務FormBase.ii_手入力, De_Index, "1")
        End If
        Return 0
    End Function
    '----------------------------------------------------------------------------------------------------
    '                   派生値
    '----------------------------------------------------------------------------------------------------
    Friend Function 派生値( _
            ByVal fB As LansaTix.WorkFrame.FormBase, _
            ByVal 商品コード As String, _
            ByVal 商品単価 As LansaTix.WorkFrame.WrpDecimal, _
            ByVal 手入力 As String _
        ) As LansaTix.WorkFrame.WrpDecimal
        If 商品コード = String.Empty Then
            Return Nothing
        End If
        ' An empty flag means the price was not overridden, so the record's price is wrapped and
        ' returned. Once the flag holds "1", the entered value passes through unchanged.
        If 手入力 = String.Empty Then
            Dim saCommon As Common
            saCommon = CType(fB.getCommon, Common)
            Return New LansaTix.WorkFrame.WrpDecimal( _
                saCommon.商品レコード.商品単価 _
            )
        End If
        Return 商品単価
    End Function

    ''' <summary>
    ''' The form's common object must implement this interface, or the CType casts in both methods
    ''' fail.
    ''' </summary>
    Friend Interface Common
        ReadOnly Property 商品レコード() As 商品Table
    End Interface
End Class
