' Holds one shared 従業員マスタ reference, writable through two interfaces and read-only through three
' others, so all five interfaces see the same object.
Option Explicit On
Option Strict On

Imports Hanbai

Friend Class TanMasterMntCommon
    Inherits LansaTix.WorkFrame.CommonBase
    Implements TanMasterMnt.Common
    Implements TanMasterMnt_従業員コード.Common
    Implements Item.従業員コード.Common
    Implements Item.従業員氏名.Common
    Implements Item.従業員氏名カナ.Common
    Private pv_従業員マスタ As Hanbai.従業員マスタ
    ''' <summary>
    ''' The form argument is not kept, so 従業員マスタ stays Nothing until the writable property is set.
    ''' </summary>
    Friend Sub New(ByVal pm_fB As LansaTix.WorkFrame.FormBase)
    End Sub
    Friend Property 従業員マスタ() As Hanbai.従業員マスタ Implements TanMasterMnt.Common.従業員マスタ, Item.従業員氏名カナ.Common.従業員マスタ
        Get
            Return pv_従業員マスタ
        End Get
        Set(ByVal value As Hanbai.従業員マスタ)
            pv_従業員マスタ = value
        End Set
    End Property
    Friend ReadOnly Property 従業員マスタReadOnly() As Hanbai.従業員マスタ Implements TanMasterMnt_従業員コード.Common.従業員マスタ, Item.従業員氏名.Common.従業員マスタ, Item.従業員コード.Common.従業員マスタ
        Get
            Return pv_従業員マスタ
        End Get
    End Property
End Class
