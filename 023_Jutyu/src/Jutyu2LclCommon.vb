' Keeps the order-entry state that the forms share: a screen data key, a flag for having just
' switched into add mode, and an effective date. The state lives in one JutyuCoherentArea rather
' than in form fields. Each property setter marks its value as incoherent when the stored value
' changes. Serialize turns those marks and the values into a stream through the FormLclCnt
' helpers. DeSerialize reads them back in the same order, so the two methods must change together.
Imports Jutyu.SyveTec.SListBases
Imports System.IO
Imports LansaTix.WorkFrame
Imports LansaTix.Remoting

Class Jutyu2LclCommon
    Inherits CommonBase
    Implements 受注業務.Common, 受注日付.Common
    '--------------------------------------------------------------------------------------------フォーム間で共通に使う変数
    'Remoting した場合にオブジェクトの実体が一時的に開放され変数の内容が失われてしまうのでこのクラスで定義する。
    'その一方で、良く見通しが立った設計を行えば、原理的にグローバル変数を持たせないことも可能な筈ではある。

    Friend ca As Serializables.JutyuCoherentArea
    ''' <summary>
    ''' Adopts the caller's area without copying it; DeSerialize can later replace or create it.
    ''' </summary>
    Friend Sub New(pm_ca As Serializables.JutyuCoherentArea)
        ca = pm_ca
    End Sub
    Friend Function Serialize(pm_fB As FormBase) As MemoryStream
        Dim ObjStream As New MemoryStream()
        Dim br As New BinaryWriter(ObjStream)

        '全体がインコヒーレント 
        ca.画面データキー_Incoherent = CType(pm_fB, FormLclCnt).SerializeFlag(ca.画面データキー_Incoherent)
        ca.追加モードに移行直後_Incoherent = CType(pm_fB, FormLclCnt).SerializeFlag(ca.追加モードに移行直後_Incoherent)
        ca.有効日付_Incoherent = CType(pm_fB, FormLclCnt).SerializeFlag(ca.有効日付_Incoherent)

        ' The flag block is written ahead of the three values, because DeSerialize reads the flags
        ' first and uses them to decide which values follow.
        CType(pm_fB, FormLclCnt).SerializeFlag(br)

        ' Write order is key, add-mode flag, date, matching indices 0, 1 and 2 in DeSerialize.
        CType(pm_fB, FormLclCnt).Serialize(br, ca.画面データキー)
        CType(pm_fB, FormLclCnt).Serialize(br, ca.追加モードに移行直後)
        CType(pm_fB, FormLclCnt).Serialize(br, ca.有効日付)

        Return ObjStream
    End Function
    Friend Sub DeSerialize(pm_ObjStream As MemoryStream, pm_fB As FormBase)
        Dim br As New BinaryReader(pm_ObjStream)
        ' Creates the area when the instance was built with Nothing, so the reads below have
        ' somewhere to store values.
        If ca Is Nothing Then
            ca = New Serializables.JutyuCoherentArea
        End If
        Dim CompFlg As Boolean() = CType(pm_fB, FormLclCnt).DeSerializeFlag(br)

        ' Each value is read only when its flag is set; a field whose flag is clear keeps its
        ' current value.
        If CompFlg(0) Then ca.画面データキー = CType(pm_fB, FormLclCnt).DeSerializeString(br)
        If CompFlg(1) Then ca.追加モードに移行直後 = CType(pm_fB, FormLclCnt).DeSerializeBoolean(br)
        If CompFlg(2) Then ca.有効日付 = CType(pm_fB, FormLclCnt).DeSerializeDate(br)
    End Sub

#Region "以降は、既存のグローバル変数を読み替えざるを得ない"
    Friend Property 画面データキー() As String Implements 受注業務.Common.画面データキー
        Get
            Return ca.画面データキー
        End Get
        Set(value As String)
            ' Nothing is stored as an empty string. The flag is raised only on a real change, so
            ' assigning the same key again leaves it as it was.
            If value Is Nothing Then value = String.Empty
            If Not ca.画面データキー.Equals(value) Then
                ca.画面データキー_Incoherent = True
            End If
            ca.画面データキー = value
        End Set
    End Property
    Friend Property 追加モードに移行直後() As Boolean Implements 受注日付.Common.追加モードに移行直後, 受注業務.Common.追加モードに移行直後
        Get
            Return ca.追加モードに移行直後
        End Get
        Set(value As Boolean)
            If ca.追加モードに移行直後 <> value Then
                ca.追加モードに移行直後_Incoherent = True
            End If
            ca.追加モードに移行直後 = value
        End Set
    End Property

    ''' <summary>
    ''' The effective date is read-only through the 受注日付 interface and write-only through 受注業務; both
    ''' use the same field.
    ''' </summary>
    Private ReadOnly Property 受注日付_有効日付() As Date Implements 受注日付.Common.有効日付
        Get
            Return ca.有効日付
        End Get
    End Property
    Private WriteOnly Property 受注業務_有効日付() As Date Implements 受注業務.Common.有効日付
        Set(value As Date)
            If ca.有効日付 <> value Then
                ca.有効日付_Incoherent = True
            End If
            ca.有効日付 = value
        End Set
    End Property

#End Region
End Class
