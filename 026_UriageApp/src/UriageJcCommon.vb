''' <summary>
''' UriageJcCommon keeps one database connection and five table objects in private fields, and
''' publishes each field through more than one interface. Uriage.Common gets read-write properties,
''' which Uriage.OpenALcl uses to store the objects it creates. 売上伝票番号.Common and the Hanbai item
''' interfaces get read-only properties over the same fields, so an object stored once is seen by
''' all the item code that reads it. Nothing here creates the objects, so each property is Nothing
''' until its setter has run.
''' </summary>
Friend Class UriageJcCommon
	Inherits LansaTix.WorkFrame.CommonBase
	Implements Uriage.Common
	Implements 売上伝票番号.Common
	Implements Hanbai.Item.単位.Common
	Implements Hanbai.Item.商品コード.Common
	Implements Hanbai.Item.商品名称.Common
	Implements Hanbai.Item.数量入力可否区分.Common
	Implements Hanbai.Item.税率コード.Common
	Implements 売上単価.Common
	Implements Hanbai.Item.ランク.Common
	Implements Hanbai.Item.得意先コード.Common
	Implements Hanbai.Item.得意先名称.Common
	Implements Hanbai.Item.支払日.Common
	Implements Hanbai.Item.支払月区分.Common
	Implements Hanbai.Item.税期間区分.Common
	Implements Hanbai.Item.税端数処理区分.Common
	Implements Hanbai.Item.税端数桁区分.Common
	Implements Hanbai.Item.締日.Common
	Implements Hanbai.Item.税率.Common
	Implements Hanbai.Item.税率名称.Common

	''' <summary>
	''' These backing fields are shared by the read-write and read-only properties, and only the
	''' setters below assign them.
	''' </summary>
	Private pv_Connection As SyveTec.RDBConnection
	Private pv_商品マスタ As Hanbai.商品マスタ
	Private pv_売上伝票 As Hanbai.売上伝票
	Private pv_売上明細 As Hanbai.売上明細
	Private pv_得意先マスタ As Hanbai.得意先マスタ
	Private pv_税率マスタ As Hanbai.税率マスタ

'Constructor
	Friend Sub New(ByVal pm_fB As LansaTix.WorkFrame.FormBase)
		MyBase.New(pm_fB)
	End Sub

'Property Connection(RDBConnection)
	Friend Property Connection() As SyveTec.RDBConnection Implements Uriage.Common.Connection
		Get
			Return pv_Connection
		End Get
		Set(ByVal value As SyveTec.RDBConnection)
			pv_Connection = value
		End Set
	End Property

	''' <summary>
	''' As a private explicit implementation, this property is reachable only through 売上伝票番号.Common
	''' and is read-only there, so the slip-number item cannot replace the connection.
	''' </summary>
	Private ReadOnly Property 売上伝票番号_Connection() As SyveTec.RDBConnection Implements 売上伝票番号.Common.Connection
		Get
			Return pv_Connection
		End Get
	End Property

'Property 商品マスタ(DView)
	Friend Property 商品マスタ() As Hanbai.商品マスタ Implements Uriage.Common.商品マスタ
		Get
			Return pv_商品マスタ
		End Get
		Set(ByVal value As Hanbai.商品マスタ)
			pv_商品マスタ = value
		End Set
	End Property

	''' <summary>
	''' One read-only property answers the 商品マスタ member of six interfaces at once, so every
	''' product-related item reads the same table object.
	''' </summary>
	Friend ReadOnly Property 商品マスタReadOnly() As Hanbai.商品マスタ Implements Hanbai.Item.単位.Common.商品マスタ, Hanbai.Item.商品コード.Common.商品マスタ, Hanbai.Item.商品名称.Common.商品マスタ, Hanbai.Item.数量入力可否区分.Common.商品マスタ, Hanbai.Item.税率コード.Common.商品マスタ, 売上単価.Common.商品マスタ
		Get
			Return pv_商品マスタ
		End Get
	End Property

'Property 売上伝票(DTable)
	Friend Property 売上伝票() As Hanbai.売上伝票 Implements Uriage.Common.売上伝票
		Get
			Return pv_売上伝票
		End Get
		Set(ByVal value As Hanbai.売上伝票)
			pv_売上伝票 = value
		End Set
	End Property

	Private ReadOnly Property 売上伝票番号_売上伝票() As Hanbai.売上伝票 Implements 売上伝票番号.Common.売上伝票
		Get
			Return pv_売上伝票
		End Get
	End Property

'Property 売上明細(DTable)
	Friend Property 売上明細() As Hanbai.売上明細 Implements Uriage.Common.売上明細
		Get
			Return pv_売上明細
		End Get
		Set(ByVal value As Hanbai.売上明細)
			pv_売上明細 = value
		End Set
	End Property

	Private ReadOnly Property 売上伝票番号_売上明細() As Hanbai.売上明細 Implements 売上伝票番号.Common.売上明細
		Get
			Return pv_売上明細
		End Get
	End Property

'Property 得意先マスタ(DView)
	Friend Property 得意先マスタ() As Hanbai.得意先マスタ Implements Uriage.Common.得意先マスタ
		Get
			Return pv_得意先マスタ
		End Get
		Set(ByVal value As Hanbai.得意先マスタ)
			pv_得意先マスタ = value
		End Set
	End Property

	''' <summary>
	''' The nine customer-related item interfaces share this single getter over pv_得意先マスタ.
	''' </summary>
	Friend ReadOnly Property 得意先マスタReadOnly() As Hanbai.得意先マスタ Implements Hanbai.Item.ランク.Common.得意先マスタ, Hanbai.Item.得意先コード.Common.得意先マスタ, Hanbai.Item.得意先名称.Common.得意先マスタ, Hanbai.Item.支払日.Common.得意先マスタ, Hanbai.Item.支払月区分.Common.得意先マスタ, Hanbai.Item.税期間区分.Common.得意先マスタ, Hanbai.Item.税端数処理区分.Common.得意先マスタ, Hanbai.Item.税端数桁区分.Common.得意先マスタ, Hanbai.Item.締日.Common.得意先マスタ
		Get
			Return pv_得意先マスタ
		End Get
	End Property

'Property 税率マスタ(DView)
	Friend Property 税率マスタ() As Hanbai.税率マスタ Implements Uriage.Common.税率マスタ
		Get
			Return pv_税率マスタ
		End Get
		Set(ByVal value As Hanbai.税率マスタ)
			pv_税率マスタ = value
		End Set
	End Property

	''' <summary>
	''' The three tax-rate item interfaces read the one pv_税率マスタ object through this getter.
	''' </summary>
	Friend ReadOnly Property 税率マスタReadOnly() As Hanbai.税率マスタ Implements Hanbai.Item.税率.Common.税率マスタ, Hanbai.Item.税率コード.Common.税率マスタ, Hanbai.Item.税率名称.Common.税率マスタ
		Get
			Return pv_税率マスタ
		End Get
	End Property

End Class
