''' <summary>
''' Holds the state shared by several per-field screen components (order code, order business,
''' product code, price, name, order date, orderer code and name) and hands each of them a view
''' through its own Common interface, some read-write, some write-only or read-only. Three fields
''' live in the Serializables.JutyuCoherentArea; their setters raise an _Incoherent flag when the
''' value changes. Serialize writes the flags and then the three values into a MemoryStream, and
''' DeSerialize reads the flags back and assigns only the values whose flag is set. The record
''' fields are kept only in this object and are not written to the stream.
''' </summary>
Friend Class Jutyu2LclCommon
    Inherits LansaTix.WorkFrame.CommonBase
    Implements 受注コード.Common, 受注業務.Common, 商品コード.Common, 商品単価.Common, 商品名称.Common, 受注日付.Common, _
               発注元コード.Common, 発注元名称.Common

    ''' <summary>
    ''' The passed area is used directly, so the caller and this object share the same instance.
    ''' </summary>
    Friend Sub New(ByVal pm_ca As Serializables.JutyuCoherentArea)
        ca = pm_ca
    End Sub

#Region "Coherent領域"
    Friend ca As Serializables.JutyuCoherentArea

    Friend Function Serialize(ByVal pm_fB As LansaTix.WorkFrame.FormBase) As System.IO.MemoryStream

        Dim ObjStream As New System.IO.MemoryStream
        Dim bnryWrt As New System.IO.BinaryWriter(ObjStream)
        ' The flag, SerializeFlag and Serialize calls follow the order key, add-mode, date, which
        ' DeSerialize reads as coherent(0), (1) and (2). Changing the order here requires the same
        ' change there.
        Dim fLcl As LansaTix.WorkFrame.FormLclCnt = pm_fB

        '○Serialize項目に非整合発生の判断設定

        ca.画面データキー_Incoherent = fLcl.SerializeFlag(ca.画面データキー_Incoherent)
        ca.追加モードに移行直後_Incoherent = fLcl.SerializeFlag(ca.追加モードに移行直後_Incoherent)
        ca.有効日付_Incoherent = fLcl.SerializeFlag(ca.有効日付_Incoherent)

        '○整合性を持っているフラグの記録

        fLcl.SerializeFlag(bnryWrt)

        '○非整合を起こす可能性のある項目のSerialize

        fLcl.Serialize(bnryWrt, ca.画面データキー)
        fLcl.Serialize(bnryWrt, ca.追加モードに移行直後)

        fLcl.Serialize(bnryWrt, ca.有効日付)

        Return ObjStream

    End Function

    Friend Sub DeSerialize(ByVal pm_ObjStream As System.IO.MemoryStream _
                   , ByVal pm_fB As LansaTix.WorkFrame.FormBase)

        Dim strmRdr As New System.IO.BinaryReader(pm_ObjStream)
        ' Creating an empty area lets DeSerialize work even when the constructor received Nothing.
        If (ca Is Nothing) Then
            ca = New Serializables.JutyuCoherentArea
        End If

        Dim fLcl As LansaTix.WorkFrame.FormLclCnt = pm_fB
        Dim coherent() As Boolean = fLcl.DeSerializeFlag(strmRdr)

        ' A value is read from the stream only when its flag is set. Otherwise the value already
        ' in ca is kept.
        If (coherent(0)) Then ca.画面データキー = fLcl.DeSerializeString(strmRdr)
        If (coherent(1)) Then ca.追加モードに移行直後 = fLcl.DeSerializeBoolean(strmRdr)
        If (coherent(2)) Then ca.有効日付 = fLcl.DeSerializeDate(strmRdr)

    End Sub
    Friend Property 画面データキー() As String Implements 受注業務.Common.画面データキー
        Get
            Return ca.画面データキー
        End Get
        Set(ByVal value As String)
            ' Converting Nothing to String.Empty means a stored key is never Nothing after a set.
            If value Is Nothing Then
                value = String.Empty
            End If
            ' The flag is only ever raised here, never cleared. Stored "A" then set "B" sets it
            ' True, and setting "A" again leaves it True.
            If (Not (ca.画面データキー.Equals(value))) Then
                ca.画面データキー_Incoherent = True
            End If
            ca.画面データキー = value
        End Set
    End Property
    ''' <summary>
    ''' Write-only copy of the setter for the 受注コード interface with the same logic, so a change to
    ''' one setter must be repeated in the other.
    ''' </summary>
    Private WriteOnly Property 画面データキー_Implements() As String _
    Implements 受注コード.Common.画面データキー
        Set(ByVal value As String)
            If value Is Nothing Then
                value = String.Empty
            End If
            If (Not (ca.画面データキー.Equals(value))) Then
                ca.画面データキー_Incoherent = True
            End If
            ca.画面データキー = value
        End Set
    End Property

    ''' <summary>
    ''' Same change-flag rule as the key: assigning the current value leaves 追加モードに移行直後_Incoherent
    ''' unchanged.
    ''' </summary>
    Friend Property 追加モードに移行直後() As Boolean Implements 受注日付.Common.追加モードに移行直後
        Get
            Return ca.追加モードに移行直後
        End Get
        Set(ByVal value As Boolean)
            If (Not ca.追加モードに移行直後 = value) Then
                ca.追加モードに移行直後_Incoherent = True
            End If
            ca.追加モードに移行直後 = value
        End Set
    End Property

    ''' <summary>
    ''' No setter exists, so this class changes the date only in DeSerialize.
    ''' </summary>
    Private ReadOnly Property 有効日付() As Date _
    Implements 受注日付.Common.有効日付
        Get
            Return ca.有効日付
        End Get
    End Property
#End Region

#Region "Maintenanceformの呼び出しに伴う情報"
    ''' <summary>
    ''' The format is written through 受注コード.Common and read through 受注業務.Common.
    ''' </summary>
    Private pv_画面キー項目フォーマット As String
    Private ReadOnly Property 画面キー項目フォーマット() As String _
    Implements 受注業務.Common.画面キー項目フォーマット
        Get
            Return pv_画面キー項目フォーマット
        End Get
    End Property
    Private WriteOnly Property 画面キー項目フォーマット_Implements() As String _
    Implements 受注コード.Common.画面キー項目フォーマット
        Set(ByVal value As String)
            pv_画面キー項目フォーマット = value
        End Set
    End Property
#End Region

#Region "CtrlBreak,DB常駐で業務毎に自由に使用できるレコード情報"
    Private pv_受注レコード As 受注Table
    Friend Property 受注レコード() As 受注Table Implements 受注業務.Common.受注レコード
        Get
            Return pv_受注レコード
        End Get
        Set(ByVal value As 受注Table)
            pv_受注レコード = value
        End Set
    End Property
    Private ReadOnly Property 受注レコード_Implements() As 受注Table _
    Implements 受注コード.Common.受注レコード
        Get
            Return pv_受注レコード
        End Get
    End Property
    Private pv_受注明細レコード As 受注明細Table
    Friend Property 受注明細レコード() As 受注明細Table Implements 受注業務.Common.受注明細レコード
        Get
            Return pv_受注明細レコード
        End Get
        Set(ByVal value As 受注明細Table)
            pv_受注明細レコード = value
        End Set
    End Property
    Private pv_商品レコード As 商品Table
    Friend Property 商品レコード() As 商品Table Implements 商品コード.Common.商品レコード
        Get
            Return pv_商品レコード
        End Get
        Set(ByVal value As 商品Table)
            pv_商品レコード = value
        End Set
    End Property
    ''' <summary>
    ''' Shares pv_商品レコード with 商品レコード, giving the price and name components read access to the record
    ''' the product code component sets.
    ''' </summary>
    Friend ReadOnly Property 商品レコードReadOnly() As 商品Table _
    Implements 商品単価.Common.商品レコード, 商品名称.Common.商品レコード
        Get
            Return pv_商品レコード
        End Get
    End Property
    Private pv_発注元レコード As 発注元Table
    Friend Property 発注元レコード() As 発注元Table Implements 発注元コード.Common.発注元レコード
        Get
            Return pv_発注元レコード
        End Get
        Set(ByVal value As 発注元Table)
            pv_発注元レコード = value
        End Set
    End Property
    ''' <summary>
    ''' Shares pv_発注元レコード with 発注元レコード, read-only for the order business and orderer name
    ''' components.
    ''' </summary>
    Friend ReadOnly Property 発注元レコードReadOnly() As 発注元Table _
    Implements 受注業務.Common.発注元レコード, 発注元名称.Common.発注元レコード
        Get
            Return pv_発注元レコード
        End Get
    End Property
#End Region

End Class
