Option Explicit On
Option Strict On

Imports LansaTix.WorkFrame

''' <summary>
''' The staff master's business object: 従業員マスタ is its main table, and its fields move between
''' the table and the screen's three items (TanMasterMntFormBase.ii_...).
''' </summary>
Public Class TanMasterMnt
    Inherits Hanbai.HanbaiDataInputApp

    Public Interface Common
        Property 従業員マスタ() As Hanbai.従業員マスタ
    End Interface

    Public Overrides Function OpenALcl(ByVal fb As FormBase) As Boolean
        MyBase.OpenALcl(fb)
        Dim appcmn As Common = CType(fb.getCommon(), Common)
        appcmn.従業員マスタ = New Hanbai.従業員マスタ(Me)
        Me.MainTable = appcmn.従業員マスタ
        Return True
    End Function

    ''' <summary>
    ''' These fields must match those in TransferFromDB.
    ''' </summary>
    Protected Overrides Sub TransferToDB(ByVal fB As FormBase)
        Dim obj As Hanbai.従業員マスタ = CType(fB.getCommon(), Common).従業員マスタ
        obj.Data.Set従業員コード(fB.getValue(TanMasterMntFormBase.ii_従業員コード))
        obj.Data.Set従業員氏名(fB.getValue(TanMasterMntFormBase.ii_従業員氏名))
        obj.Data.Set従業員氏名カナ(fB.getValue(TanMasterMntFormBase.ii_従業員氏名カナ))
    End Sub

    Protected Overrides Function TransferFromDB(ByVal fB As FormBase) As Integer
        Dim obj As Hanbai.従業員マスタ = CType(fB.getCommon(), Common).従業員マスタ
        fB.setValue(TanMasterMntFormBase.ii_従業員コード, obj.Data.Get従業員コード)
        fB.setValue(TanMasterMntFormBase.ii_従業員氏名, obj.Data.Get従業員氏名)
        fB.setValue(TanMasterMntFormBase.ii_従業員氏名カナ, obj.Data.Get従業員氏名カナ)
        Return BOTTOM
    End Function

    ''' <summary>
    ''' The staff list (従業員コードSList.UpdateList asks for it by this key); any other request
    ''' returns Nothing.
    ''' </summary>
    Public Function Central(ByVal FB As FormBase, ByVal RM_Object As Object) As Object
        If TypeOf RM_Object Is String AndAlso CStr(RM_Object).Equals("従業員コード_SList") Then
            Return Hanbai.従業員コードSListModel.CreateModel(GetConnection())
        End If
        Return Nothing
    End Function

End Class

''' <summary>
''' The staff code, the key of 従業員マスタ (4 digits, 9999 at most, as the item's definition
''' sets): in append mode a code that exists, in select mode one that does not, is an error.
''' </summary>
Public Class TanMasterMnt_従業員コード
    Inherits SyveTec.MainKeyItem

    Public Interface Common
        ReadOnly Property 従業員マスタ() As Hanbai.従業員マスタ
    End Interface

    Public Function TanMasterMnt_従業員コード_Check(ByVal FB As FormBase, ByVal 従業員コード As WrpInteger) As Integer
        ' An empty code ends the check at once, with no lookup.
        If 従業員コード Is Nothing Then
            Return msEND
        End If
        Try
            Return CheckExist(FB, CType(FB.getCommon(), Common).従業員マスタ.FetchQuick(従業員コード))
        Catch exc As Exception
            Console.WriteLine(exc.ToString)
            Return SOME_SQL_EXCEPTION
        End Try
    End Function

    Public Function TanMasterMnt_従業員コード_Open(ByVal FB As FormBase) As Boolean
        AppendingHelpMessage = New String() { _
            "従業員コードを入力して下さい。", _
            "現在追加モードです。", _
            "新しい従業員コードを入力して下さい。既に存在するデータと重複するコードを入力するとエラーになります。", _
            "コードは数字 4 桁までです。（例： 1001 ）"}
        SelectingHelpMessage = New String() { _
            "従業員コードを入力して下さい。", _
            "現在選択モードです。", _
            "従業員コードを入力すると、該当するコードのデータを表示し、内容を編集することができるようになります。"}
        Return True
    End Function

    Public Function TanMasterMnt_従業員コード_Slist(ByVal FB As FormBase, ByVal CT_従業員コード As System.Windows.Forms.Control) As WrpInteger
        Return CType(MyBase.SlistObject(FB, CT_従業員コード), Hanbai.従業員コードSList).GetSelectedValue()
    End Function

    Protected Overrides Function GetSlistWindow(ByVal FB As FormBase) As SyveTec.AbstractSListBox2
        Return New Hanbai.従業員コードSList(FB)
    End Function

End Class
