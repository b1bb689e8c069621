' Holds the state that one sales-entry form shares with its item components: a database
' connection, the current product, tax-rate and customer master records, the sales slip and the
' sales line. Each value lives in a single private field. The form assigns it through a read-write
' Friend property, and the item components reach the same field through interface members, most of
' them read-only. Because each pair of properties reads one field, a value the form assigns is
' seen at once by every component that reads it. Nothing is loaded here, so the form must set each
' value before a component reads it.
Namespace UriageEntryApp
    Friend Class UriageEntryCommon
        Inherits LansaTix.WorkFrame.CommonBase
        Implements Hanbai.Item.商品コード.Common
        Implements Hanbai.Item.得意先コード.Common
        Implements Hanbai.Item.税率.Common
        Implements Hanbai.Item.税率コード.Common
        Implements UriageEntrySuper.Common
        Implements UriageEntry_売上伝票番号.Common
        Implements Hanbai.Item.単位.Common
        Implements Hanbai.Item.商品名称.Common
        Implements Hanbai.Item.売上単価.Common
        Implements Hanbai.Item.数量入力可否区分.Common
        Implements Hanbai.Item.ランク.Common
        Implements Hanbai.Item.得意先名称.Common
        Implements Hanbai.Item.支払日.Common
        Implements Hanbai.Item.支払月区分.Common
        Implements Hanbai.Item.税期間区分.Common
        Implements Hanbai.Item.税端数処理区分.Common
        Implements Hanbai.Item.税端数桁区分.Common
        Implements Hanbai.Item.締日.Common

        Private pv_Connection As SyveTec.Data.RDBConnection
        Private pv_商品マスタ As Hanbai.Data.商品マスタ
        Private pv_税率マスタ As Hanbai.Data.税率マスタ
        Private pv_得意先マスタ As Hanbai.Data.得意先マスタ
        Private pv_売上伝票 As Hanbai.Data.売上伝票
        Private pv_売上明細 As Hanbai.Data.売上明細

        ''' <summary>
        ''' Only hands the form to the base class; every field stays Nothing until the form assigns
        ''' it.
        ''' </summary>
        Friend Sub New(ByVal pm_fB As LansaTix.WorkFrame.FormBase)
            MyBase.New(pm_fB)
        End Sub

        ' --------------------------------------------------------
        ' コネクション
        ' --------------------------------------------------------
        Friend Property Connection As SyveTec.Data.RDBConnection
            Get
                Return pv_Connection
            End Get
            Set(ByVal value As SyveTec.Data.RDBConnection)
                pv_Connection = value
            End Set
        End Property

        ''' <summary>
        ''' Read-only view of the same connection for the five item interfaces listed, so those
        ''' components can read it but have no setter to replace it.
        ''' </summary>
        Friend ReadOnly Property ConnectionReadOnly As SyveTec.Data.RDBConnection _
       Implements Hanbai.Item.商品コード.Common.Connection, _
       Hanbai.Item.得意先コード.Common.Connection, Hanbai.Item.税率.Common.Connection, Hanbai.Item.税率コード.Common.Connection, UriageEntry_売上伝票番号.Common.Connection
            Get
                Return pv_Connection
            End Get
        End Property

        ' --------------------------------------------------------
        ' 商品マスタ
        '  商品コード・商品名称・売上単価・全項目
        ' --------------------------------------------------------
        Friend Property 商品マスタ As Hanbai.Data.商品マスタ Implements Hanbai.Item.商品コード.Common.商品マスタ, UriageEntrySuper.Common.商品マスタ
            Get
                Return pv_商品マスタ
            End Get
            Set(ByVal value As Hanbai.Data.商品マスタ)
                pv_商品マスタ = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the same field as 商品マスタ to five further item interfaces, which get only a
        ''' getter.
        ''' </summary>
        Friend ReadOnly Property 商品マスタReadOnly As Hanbai.Data.商品マスタ _
                Implements Hanbai.Item.単位.Common.商品マスタ, Hanbai.Item.商品名称.Common.商品マスタ, Hanbai.Item.売上単価.Common.商品マスタ, Hanbai.Item.数量入力可否区分.Common.商品マスタ, Hanbai.Item.税率コード.Common.商品マスタ
            Get
                Return pv_商品マスタ
            End Get
        End Property

        ' --------------------------------------------------------
        ' 税率マスタ
        ' --------------------------------------------------------
        Friend Property 税率マスタ As Hanbai.Data.税率マスタ Implements Hanbai.Item.税率.Common.税率マスタ, Hanbai.Item.税率コード.Common.税率マスタ
            Get
                Return pv_税率マスタ
            End Get
            Set(ByVal value As Hanbai.Data.税率マスタ)
                pv_税率マスタ = value
            End Set
        End Property

        ' --------------------------------------------------------
        ' 得意先マスタ
        ' --------------------------------------------------------
        Friend Property 得意先マスタ As Hanbai.Data.得意先マスタ
            Get
                Return pv_得意先マスタ
            End Get
            Set(ByVal value As Hanbai.Data.得意先マスタ)
                pv_得意先マスタ = value
            End Set
        End Property

        ''' <summary>
        ''' Serves the customer record to eight item interfaces; it returns Nothing until the form
        ''' assigns 得意先マスタ.
        ''' </summary>
        Friend ReadOnly Property 得意先マスタReadOnly As Hanbai.Data.得意先マスタ _
                    Implements Hanbai.Item.ランク.Common.得意先マスタ, Hanbai.Item.得意先名称.Common.得意先マスタ, _
                    Hanbai.Item.支払日.Common.得意先マスタ, Hanbai.Item.支払月区分.Common.得意先マスタ, _
                    Hanbai.Item.税期間区分.Common.得意先マスタ, Hanbai.Item.税端数処理区分.Common.得意先マスタ, Hanbai.Item.税端数桁区分.Common.得意先マスタ, _
                    Hanbai.Item.締日.Common.得意先マスタ
            Get
                Return pv_得意先マスタ
            End Get
        End Property

        ' --------------------------------------------------------
        ' 伝票データ
        ' --------------------------------------------------------
        Friend Property 売上伝票 As Hanbai.Data.売上伝票
            Get
                Return pv_売上伝票
            End Get
            Set(ByVal value As Hanbai.Data.売上伝票)
                pv_売上伝票 = value
            End Set
        End Property

        ''' <summary>
        ''' Private, so outside this class it is reachable only through the
        ''' UriageEntry_売上伝票番号.Common interface; the slip itself is set through 売上伝票 above.
        ''' </summary>
        Private ReadOnly Property 売上伝票ReadOnly As Hanbai.Data.売上伝票 Implements UriageEntry_売上伝票番号.Common.売上伝票
            Get
                Return pv_売上伝票
            End Get
        End Property

        ' --------------------------------------------------------
        ' 売上明細レコード
        ' --------------------------------------------------------
        Friend Property 売上明細 As Hanbai.Data.売上明細
            Get
                Return pv_売上明細
            End Get
            Set(ByVal value As Hanbai.Data.売上明細)
                pv_売上明細 = value
            End Set
        End Property

    End Class
End Namespace
