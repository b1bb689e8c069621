Namespace Serializables
''' <summary>
''' The values Jutyu's local and central halves keep in step (Jutyu2LclCommon serializes each one
''' with its _Incoherent flag).
''' </summary>
<Serializable()>
Public Class JutyuCoherentArea
    Public 画面データキー As String = String.Empty
    Public 画面データキー_Incoherent As Boolean
    Public 追加モードに移行直後 As Boolean
    Public 追加モードに移行直後_Incoherent As Boolean
    Public 有効日付 As Date
    Public 有効日付_Incoherent As Boolean
End Class

''' <summary>
''' The order list (受注コード, 受注日付, 発注元名称 per order) the central half sends for the
''' 受注コード selection list. The Serializer builds it with New() and fills the public fields.
''' </summary>
<Serializable()>
Public Class JutyuCd
    Public レコード数 As Integer
    Public 受注コード() As String
    Public 受注日付() As String
    Public 発注元名称() As String
    Public Sub New()
    End Sub
    Public Sub New(ByVal pm_レコード数 As Integer)
        レコード数 = pm_レコード数
        ReDim 受注コード(pm_レコード数 - 1), 受注日付(pm_レコード数 - 1), 発注元名称(pm_レコード数 - 1)
    End Sub
End Class

''' <summary>The ordering-party list (発注元マスタ Hatmt.txt) for the 発注元コード selection list.</summary>
<Serializable()>
Public Class HatmtCd
    Public レコード数 As Integer
    Public 発注元コード() As String
    Public 発注元名称() As String
    Public 発注元種別() As String
    Public Sub New()
    End Sub
    Public Sub New(ByVal pm_レコード数 As Integer)
        レコード数 = pm_レコード数
        ReDim 発注元コード(pm_レコード数 - 1), 発注元名称(pm_レコード数 - 1), 発注元種別(pm_レコード数 - 1)
    End Sub
End Class

''' <summary>The product list (商品マスタ Syohn.txt) for the 商品コード selection list.</summary>
<Serializable()>
Public Class SyohnCd
    Public レコード数 As Integer
    Public 商品コード() As String
    Public 商品名称() As String
    Public 商品単価() As String
    Public Sub New()
    End Sub
    Public Sub New(ByVal pm_レコード数 As Integer)
        レコード数 = pm_レコード数
        ReDim 商品コード(pm_レコード数 - 1), 商品名称(pm_レコード数 - 1), 商品単価(pm_レコード数 - 1)
    End Sub
End Class
End Namespace
