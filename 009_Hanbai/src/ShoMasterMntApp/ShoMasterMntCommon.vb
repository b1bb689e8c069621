' Shares one 商品マスタ and one 税率マスタ between the maintenance screen and its item interfaces. Each
' master has a read-write property for ShoMasterMnt.Common and a read-only property mapped to
' several item interfaces, both backed by one field, so readers see the instance last set, or
' Nothing before any set.
Imports Hanbai
Namespace Global.ShoMasterMntApp
Friend Class ShoMasterMntCommon
    Inherits LansaTix.WorkFrame.CommonBase
    Implements Hanbai.Item.単位.Common
    Implements Hanbai.Item.商品コード.Common
    Implements Hanbai.Item.商品名称.Common
    Implements Hanbai.Item.数量入力可否区分.Common
    Implements Hanbai.Item.税率コード.Common
    Implements Hanbai.Item.税率名称.Common
    Implements ShoMasterMnt.Common
    Implements ShoMasterMnt_商品コード.Common

    ''' <summary>
    ''' Neither master is assigned here.
    ''' </summary>
    Friend Sub New(ByVal pm_fB As LansaTix.WorkFrame.FormBase)
        MyBase.New(pm_fB)
    End Sub

    Friend Property 商品マスタ() As Hanbai.商品マスタ Implements ShoMasterMnt.Common.商品マスタ

        Get
            Return pv_商品マスタ
        End Get

        Set(ByVal value As Hanbai.商品マスタ)
            pv_商品マスタ = value
        End Set

    End Property

    ''' <summary>
    ''' Item interfaces get no setter, so only ShoMasterMnt.Common can replace the instance they
    ''' read.
    ''' </summary>
    Friend ReadOnly Property 商品マスタReadOnly() As Hanbai.商品マスタ Implements Hanbai.Item.単位.Common.商品マスタ, _
        Hanbai.Item.商品コード.Common.商品マスタ, Hanbai.Item.商品名称.Common.商品マスタ, _
        Hanbai.Item.数量入力可否区分.Common.商品マスタ, Hanbai.Item.税率コード.Common.商品マスタ, _
        ShoMasterMnt_商品コード.Common.商品マスタ

        Get
            Return pv_商品マスタ
        End Get

    End Property

    Private pv_商品マスタ As Hanbai.商品マスタ

    Friend Property 税率マスタ() As Hanbai.税率マスタ Implements ShoMasterMnt.Common.税率マスタ

        Get
            Return pv_税率マスタ
        End Get

        Set(ByVal value As Hanbai.税率マスタ)
            pv_税率マスタ = value
        End Set

    End Property

    ''' <summary>
    ''' Same pattern, serving the 税率コード and 税率名称 item interfaces.
    ''' </summary>
    Friend ReadOnly Property 税率マスタReadOnly() As Hanbai.税率マスタ Implements Hanbai.Item.税率コード.Common.税率マスタ, _
        Hanbai.Item.税率名称.Common.税率マスタ

        Get
            Return pv_税率マスタ
        End Get

    End Property

    Private pv_税率マスタ As Hanbai.税率マスタ

End Class
End Namespace
