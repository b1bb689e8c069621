''' <summary>
''' Holds the two master records a form works on, an employee master and a customer master, each in
''' a private field. A read-write property under TokMasterMnt.Common sets and reads each field. A
''' set of read-only properties hands that same field to each per-item interface the class
''' implements. Because every item view reads the one field, whatever is assigned through the
''' read-write property is what all of those items then see.
''' </summary>
Friend Class TokMasterMntCommon
    Inherits LansaTix.WorkFrame.CommonBase
    Implements Hanbai.Item.従業員コード.Common
    Implements Hanbai.Item.従業員氏名.Common
    Implements TokMasterMnt.Common
    Implements Hanbai.Item.ランク.Common
    Implements Hanbai.Item.得意先コード.Common
    Implements Hanbai.Item.得意先名称.Common
    Implements Hanbai.Item.得意先名称カナ.Common
    Implements Hanbai.Item.支払日.Common
    Implements Hanbai.Item.支払月区分.Common
    Implements Hanbai.Item.税期間区分.Common
    Implements Hanbai.Item.税端数処理区分.Common
    Implements Hanbai.Item.税端数桁区分.Common
    Implements Hanbai.Item.締日.Common
    Implements TokMasterMnt_得意先コード.Common

    Friend Sub New(ByVal pm_fB As LansaTix.WorkFrame.FormBase)
        ' The form object goes straight to the base class; this class keeps no reference of its
        ' own to it.
        MyBase.New(pm_fB)
    End Sub

#Region "従業員マスタ"
    ''' <summary>
    ''' This is the only setter for the employee record. The item-facing properties below are
    ''' getters only, so the record must be assigned here for the code and name items to see it.
    ''' </summary>
    Friend Property 従業員マスタ() As Hanbai.従業員マスタ Implements TokMasterMnt.Common.従業員マスタ
        Get
            Return pv_従業員マスタ
        End Get
        Set(ByVal Value As Hanbai.従業員マスタ)
            pv_従業員マスタ = Value
        End Set
    End Property
    ''' <summary>
    ''' The interface implementations read through this property, so none of them can replace the
    ''' record.
    ''' </summary>
    Friend ReadOnly Property 従業員マスタReadOnly() As Hanbai.従業員マスタ
        Get
            Return pv_従業員マスタ
        End Get
    End Property
    ''' <summary>
    ''' Both item interfaces declare a member with the same name, so each implementation needs its
    ''' own property name. The numeric suffix only keeps them apart, and all of them return the same
    ''' field.
    ''' </summary>
    Public ReadOnly Property 従業員マスタ_Item_DataCommon() As Hanbai.従業員マスタ Implements Hanbai.Item.従業員コード.Common.従業員マスタ
        Get
            Return 従業員マスタReadOnly
        End Get
    End Property
    Public ReadOnly Property 従業員マスタ_Item_DataCommon1() As Hanbai.従業員マスタ Implements Hanbai.Item.従業員氏名.Common.従業員マスタ
        Get
            Return 従業員マスタReadOnly
        End Get
    End Property
    Private pv_従業員マスタ As Hanbai.従業員マスタ
#End Region

#Region "得意先マスタ"
    ''' <summary>
    ''' This follows the employee region's pattern: this setter is the only way to replace the
    ''' customer record shared by the eleven item interfaces below.
    ''' </summary>
    Friend Property 得意先マスタ() As Hanbai.得意先マスタ Implements TokMasterMnt.Common.得意先マスタ
        Get
            Return pv_得意先マスタ
        End Get
        Set(ByVal Value As Hanbai.得意先マスタ)
            pv_得意先マスタ = Value
        End Set
    End Property
    Friend ReadOnly Property 得意先マスタReadOnly() As Hanbai.得意先マスタ
        Get
            Return pv_得意先マスタ
        End Get
    End Property
    Public ReadOnly Property 得意先マスタ_Item_DataCommon() As Hanbai.得意先マスタ Implements Hanbai.Item.ランク.Common.得意先マスタ
        Get
            Return 得意先マスタReadOnly
        End Get
    End Property
    Public ReadOnly Property 得意先マスタ_Item_DataCommon1() As Hanbai.得意先マスタ Implements Hanbai.Item.得意先コード.Common.得意先マスタ
        Get
            Return 得意先マスタReadOnly
        End Get
    End Property
    Public ReadOnly Property 得意先マスタ_Item_DataCommon2() As Hanbai.得意先マスタ Implements Hanbai.Item.得意先名称.Common.得意先マスタ
        Get
            Return 得意先マスタReadOnly
        End Get
    End Property
    Public ReadOnly Property 得意先マスタ_Item_DataCommon3() As Hanbai.得意先マスタ Implements Hanbai.Item.得意先名称カナ.Common.得意先マスタ
        Get
            Return 得意先マスタReadOnly
        End Get
    End Property
    Public ReadOnly Property 得意先マスタ_Item_DataCommon4() As Hanbai.得意先マスタ Implements Hanbai.Item.支払日.Common.得意先マスタ
        Get
            Return 得意先マスタReadOnly
        End Get
    End Property
    Public ReadOnly Property 得意先マスタ_Item_DataCommon5() As Hanbai.得意先マスタ Implements Hanbai.Item.支払月区分.Common.得意先マスタ
        Get
            Return 得意先マスタReadOnly
        End Get
    End Property
    Public ReadOnly Property 得意先マスタ_Item_DataCommon6() As Hanbai.得意先マスタ Implements Hanbai.Item.税期間区分.Common.得意先マスタ
        Get
            Return 得意先マスタReadOnly
        End Get
    End Property
    Public ReadOnly Property 得意先マスタ_Item_DataCommon7() As Hanbai.得意先マスタ Implements Hanbai.Item.税端数処理区分.Common.得意先マスタ
        Get
            Return 得意先マスタReadOnly
        End Get
    End Property
    Public ReadOnly Property 得意先マスタ_Item_DataCommon8() As Hanbai.得意先マスタ Implements Hanbai.Item.税端数桁区分.Common.得意先マスタ
        Get
            Return 得意先マスタReadOnly
        End Get
    End Property
    Public ReadOnly Property 得意先マスタ_Item_DataCommon9() As Hanbai.得意先マスタ Implements Hanbai.Item.締日.Common.得意先マスタ
        Get
            Return 得意先マスタReadOnly
        End Get
    End Property
    ''' <summary>
    ''' This implements the customer-code interface from the TokMasterMnt side rather than the
    ''' shared Hanbai.Item one, yet it returns the same field as the others.
    ''' </summary>
    Public ReadOnly Property 得意先マスタ_Item_DataCommon10() As Hanbai.得意先マスタ Implements TokMasterMnt_得意先コード.Common.得意先マスタ
        Get
            Return 得意先マスタReadOnly
        End Get
    End Property
    ''' <summary>
    ''' The main property's getter reads this field, and every item property above reads it through
    ''' 得意先マスタReadOnly. Only the main property's setter writes it.
    ''' </summary>
    Private pv_得意先マスタ As Hanbai.得意先マスタ
#End Region

End Class
