' Holds the shared data and transfer logic for the product-master maintenance screen. Each of the
' two Common classes keeps one product master and one tax-rate master. ShoMasterMnt.Common can
' write both masters, while the item interfaces can only read them. OpenALcl creates both masters
' on the form's Common object and makes the product master the main table. TransferToDB and
' TransferFromDB then copy eight product fields between the form and that master, and the
' product-code check validates the code format for new entries and runs an existence check through
' the same master.
Option Strict Off
Option Explicit On 
Imports System
Imports LansaTix

''' <summary>
''' Backs the writable and read-only properties with the same field, so a master assigned through
''' 商品マスタ is the one every item interface later reads.
''' </summary>
Class ShoMasterMntJcCommon
  Inherits WorkFrame.CommonBase
  Implements Hanbai.Item.単位.Common
  Implements Hanbai.Item.商品コード.Common
  Implements Hanbai.Item.商品名称.Common
  Implements Hanbai.Item.数量入力可否区分.Common
  Implements Hanbai.Item.税率コード.Common
  Implements ShoMasterMnt.Common
  Implements ShoMasterMnt_商品コード.Common
  Implements Hanbai.Item.税率名称.Common
  ''' <summary>
  ''' Only hands the form to the base constructor, so both masters stay Nothing until they are
  ''' assigned, as OpenALcl does.
  ''' </summary>
  Friend Sub New(ByVal pm_fB As WorkFrame.FormBase)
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
  ''' Returns the same reference as 商品マスタ, so item interfaces can read the master but cannot replace
  ''' it.
  ''' </summary>
  Friend ReadOnly Property 商品マスタReadOnly() As Hanbai.商品マスタ Implements Hanbai.Item.単位.Common.商品マスタ, Hanbai.Item.数量入力可否区分.Common.商品マスタ, ShoMasterMnt_商品コード.Common.商品マスタ, Hanbai.Item.商品コード.Common.商品マスタ, Hanbai.Item.商品名称.Common.商品マスタ, Hanbai.Item.税率コード.Common.商品マスタ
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
  ''' Tax-rate counterpart of 商品マスタReadOnly, sharing pv_税率マスタ with the writable 税率マスタ.
  ''' </summary>
  Friend ReadOnly Property 税率マスタReadOnly() As Hanbai.税率マスタ Implements Hanbai.Item.税率コード.Common.税率マスタ, Hanbai.Item.税率名称.Common.税率マスタ
  Get
    Return pv_税率マスタ
  End Get
  End Property
  Private pv_税率マスタ As Hanbai.税率マスタ
End Class

Partial Class ShoMasterMntLclCommon
  Inherits WorkFrame.CommonBase
  Implements Hanbai.Item.単位.Common
  Implements Hanbai.Item.商品コード.Common
  Implements Hanbai.Item.商品名称.Common
  Implements Hanbai.Item.数量入力可否区分.Common
  Implements Hanbai.Item.税率コード.Common
  Implements ShoMasterMnt.Common
  Implements ShoMasterMnt_商品コード.Common
  Implements Hanbai.Item.税率名称.Common
  Friend Property 商品マスタ() As Hanbai.商品マスタ Implements ShoMasterMnt.Common.商品マスタ
  Get
    Return pv_商品マスタ
  End Get
  Set(ByVal value As Hanbai.商品マスタ)
    pv_商品マスタ = value
  End Set
  End Property
  Friend ReadOnly Property 商品マスタReadOnly() As Hanbai.商品マスタ Implements Hanbai.Item.単位.Common.商品マスタ, Hanbai.Item.数量入力可否区分.Common.商品マスタ, ShoMasterMnt_商品コード.Common.商品マスタ, Hanbai.Item.商品コード.Common.商品マスタ, Hanbai.Item.商品名称.Common.商品マスタ, Hanbai.Item.税率コード.Common.商品マスタ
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
  ''' The interface order differs from the Jc class, but the effect is the same: both tax items read
  ''' pv_税率マスタ.
  ''' </summary>
  Friend ReadOnly Property 税率マスタReadOnly() As Hanbai.税率マスタ Implements Hanbai.Item.税率名称.Common.税率マスタ, Hanbai.Item.税率コード.Common.税率マスタ
  Get
    Return pv_税率マスタ
  End Get
  End Property
  Private pv_税率マスタ As Hanbai.税率マスタ
End Class

'-----------------------------------------------------------------------------------------------------
Partial Public Class ShoMasterMnt
  Inherits Hanbai.HanbaiDataInputApp

  ''' <summary>
  ''' Creates fresh masters after the base call and returns True whatever the base returned.
  ''' MainTable becomes the same product-master instance that the transfer methods and the code
  ''' check read through Common.
  ''' </summary>
  Public Overrides Function OpenALcl(ByVal fb As WorkFrame.FormBase) As Boolean
    MyBase.OpenALcl(fb)
    ' With Option Strict Off, the conversion to Common happens at run time and throws if the
    ' form's Common object does not implement this interface.
    Dim appcmn As Common = fb.getCommon

    Dim dba As SyveTec.RDBConnection = GetConnection()
    appcmn.商品マスタ = New Hanbai.商品マスタ(Me)
    appcmn.税率マスタ = New Hanbai.税率マスタ(Me)
    Me.MainTable = appcmn.商品マスタ
    Return True
  End Function

  ''' <summary>
  ''' Fills the product master's Data from the form, one setter per ii_ item index. These eight
  ''' items must stay in step with the eight in TransferFromDB.
  ''' </summary>
  Protected Overrides Sub TransferToDB(ByVal fB As WorkFrame.FormBase)
    Dim appcmn As Common = fB.getCommon()

    Dim obj As Hanbai.商品マスタ = appcmn.商品マスタ
    obj.Data.Set商品コード(fB.getValue(ShoMasterMntFormBase.ii_商品コード))
    obj.Data.Set商品名称(fB.getValue(ShoMasterMntFormBase.ii_商品名称))
    obj.Data.Set単位(fB.getValue(ShoMasterMntFormBase.ii_単位))
    obj.Data.Set税率コード(fB.getValue(ShoMasterMntFormBase.ii_税率コード))
    obj.Data.Set数量入力可否区分(fB.getValue(ShoMasterMntFormBase.ii_数量入力可否区分))
    obj.Data.Set単価A(fB.getValue(ShoMasterMntFormBase.ii_単価A))
    obj.Data.Set単価B(fB.getValue(ShoMasterMntFormBase.ii_単価B))
    obj.Data.Set単価C(fB.getValue(ShoMasterMntFormBase.ii_単価C))
  End Sub

  ''' <summary>
  ''' Mirror of TransferToDB that writes the same eight fields back to the form, and it always
  ''' returns BOTTOM.
  ''' </summary>
  Protected Overrides Function TransferFromDB(ByVal fB As WorkFrame.FormBase) As Integer
    Dim appcmn As Common = fB.getCommon()

    Dim obj As Hanbai.商品マスタ = appcmn.商品マスタ
    fb.setValue(ShoMasterMntFormBase.ii_商品コード, obj.Data.Get商品コード)
    fb.setValue(ShoMasterMntFormBase.ii_商品名称, obj.Data.Get商品名称)
    fb.setValue(ShoMasterMntFormBase.ii_単位, obj.Data.Get単位)
    fb.setValue(ShoMasterMntFormBase.ii_税率コード, obj.Data.Get税率コード)
    fb.setValue(ShoMasterMntFormBase.ii_数量入力可否区分, obj.Data.Get数量入力可否区分)
    fb.setValue(ShoMasterMntFormBase.ii_単価A, obj.Data.Get単価A)
    fb.setValue(ShoMasterMntFormBase.ii_単価B, obj.Data.Get単価B)
    fb.setValue(ShoMasterMntFormBase.ii_単価C, obj.Data.Get単価C)
    Return BOTTOM
  End Function

  ''' <summary>
  ''' Resolves selection-list requests by exact, case-sensitive key, and each match builds a model
  ''' on the current connection. Nothing, a non-string value, or any other string returns Nothing.
  ''' </summary>
  Public Function Central(ByVal FB As WorkFrame.FormBase, ByVal RM_Object As Object) As Object
    If RM_Object Is Nothing Then
      Return Nothing
    End If
    If TypeOf RM_Object Is String Then
      Dim buf As String = CType(RM_Object, String)
      If buf.Equals("商品コード_SList") Then
        Return Hanbai.商品コードSlistModel.CreateModel(GetConnection())
      ElseIf buf.Equals("税率コード_SList") Then
        Return Hanbai.税率コードSlistModel.CreateModel(GetConnection())
      End If
    End If
    Return Nothing
  End Function

  ''' <summary>
  ''' Writable view that the two Common classes implement, which lets OpenALcl assign both masters.
  ''' </summary>
  Public Interface Common
    Property 商品マスタ() As Hanbai.商品マスタ
    Property 税率マスタ() As Hanbai.税率マスタ
  End Interface

End Class

Partial Public Class ShoMasterMnt_商品コード
  Inherits SyveTec.MainKeyItem
  '商品マスタチェック()
  Public Function ShoMasterMnt_商品コード_Check(ByVal FB As WorkFrame.FormBase, ByVal 商品コード As String) As Integer
    Dim appCmn As Common = FB.getCommon()

    Dim obj As Hanbai.商品マスタ = appCmn.商品マスタ

    '・商品コードが未入力なら終了
    If 商品コード.Length = 0 Then
      Return msEND
    End If

    Try
      ' The format is checked only in new mode, so in other modes the code goes straight to the
      ' existence check.
      If FB.Mode = msNEW Then
        Dim ret As Integer = Check商品コードFormat(商品コード)
        If ret <> msEND Then
          Return ret
        End If
      End If
      ' The FetchQuick result is passed to CheckExist, and CheckExist's return value becomes the
      ' result of this check.
      Return CheckExist(FB, obj.FetchQuick(商品コード))
    Catch exc As Exception
      Console.WriteLine(exc.ToString)
      ' Any exception, including one from the lookup, is written to the console and returned as
      ' 999 instead of propagating.
      Return 999
    End Try
  End Function
#Const SU_商品コードFormatCheck = True
#If SU_商品コードFormatCheck Then
  ''' <summary>
  ''' Accepts exactly eight characters: two uppercase letters A–Z followed by six digits 0–9. For
  ''' example, AB123456 passes, Ab123456 fails at index 1, and AB12345 fails on length, each failure
  ''' returning SHOCODE_FORMAT_ERROR.
  ''' </summary>
  Private Function Check商品コードFormat(ByVal 商品コード As String) As Integer
    Dim i1 As Integer
    If 商品コード.Length <> 8 Then
      Return (SHOCODE_FORMAT_ERROR)
    End If
    i1 = 0
    While i1 < 2
      Dim c1 As Char = 商品コード.Chars(i1)
      If (c1 < "A"c) Or ("Z"c < c1) Then
        Return SHOCODE_FORMAT_ERROR
      End If
      i1 = i1 + 1
    End While
    ' i1 carries over as 2 from the letter loop, so this loop checks indexes 2 through 7.
    While i1 < 8
      Dim c1 As Char = 商品コード.Chars(i1)
      If (c1 < "0"c) Or ("9"c < c1) Then
        Return SHOCODE_FORMAT_ERROR
      End If
      i1 = i1 + 1
    End While
    Return (msEND)
  End Function
#End If
  ''' <summary>
  ''' Read-only view used by the code check, letting it look up codes without replacing the master.
  ''' </summary>
  Public Interface Common
    ReadOnly Property 商品マスタ() As Hanbai.商品マスタ
  End Interface
End Class
