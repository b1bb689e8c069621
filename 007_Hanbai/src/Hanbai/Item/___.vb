' Defines two coded input items for consumption-tax rounding: the rounding method (1 truncate, 2
' round half up, 3 round up) and the position rounding works at (1, 10 or 100 yen). It also
' defines, for each item, a class that turns a code into its display label. Each item class runs
' the same cycle. CheckLC validates a code and returns 0 or the class's own error number, Response
' shows the matching message, Slist lets the user pick from a fixed list, and Open fills the help
' text. Derived reads the customer's stored value, and the form's common object must implement the
' item's nested Common interface for that to work.
Option Strict Off
Option Explicit On

Imports System
Imports SyveTec
Imports LansaTix.WorkFrame
Imports System.Windows.Forms

Namespace Hanbai.Item
'****************************************************************************************************
'*  ZFDS税区分項目
'****************************************************************************************************
Public Class 税端数処理区分
    Inherits InteractiveItem

#Region "ローカル集合項目宣言"
    ''' <summary>
    ''' Code values for the rounding method; CheckLC accepts only these three, and the Slist entries
    ''' and help text show the same numbers.
    ''' </summary>
    Public Const 切り捨て As Integer = 1
    Public Const 四捨五入 As Integer = 2
    Public Const 切り上げ As Integer = 3
#End Region

#Region "ローカルエラー番号定数宣言"
    ''' <summary>
    ''' Returned by CheckLC for an unknown code and matched in Response to choose the message.
    ''' </summary>
    Public Const WRONG_TAX_HASU_SHORI As Integer = 10030
#End Region

#Region "ローカル変数宣言"
    ''' <summary>
    ''' Created on the first Slist call and reused afterwards, so the three entries are added only
    ''' once per item instance.
    ''' </summary>
    Private SlistWindow As FixedSListBox2
#End Region

#Region "コード値のチェック"
    '***************************************************************************************************
    ' * コード値のチェック
    ' ***************************************************************************************************/
    Public Function CheckLC(ByVal 税端数処理区分 As WrpInteger) As Integer

        ' A missing value counts as valid; only a present value outside 1 to 3 is rejected, so an
        ' empty entry passes this check.
        If 税端数処理区分 Is Nothing Then
            Return 0
        End If

        If 税端数処理区分.IntegerV = 切り捨て OrElse _
          税端数処理区分.IntegerV = 四捨五入 OrElse _
          税端数処理区分.IntegerV = 切り上げ Then
            Return 0
        End If
        ' Example: a value of 0 or 4 reaches this line and yields 10030.
        Return WRONG_TAX_HASU_SHORI
    End Function
#End Region

#Region "エラー応答メソッド"
    '***************************************************************************************************
    ' *	エラー応答メソッドの定義
    ' ***************************************************************************************************/
    Public Overloads Function Response(ByVal FB As FormBase, ByVal Cd_Error As Integer) As Boolean
        ' Error numbers other than this item's own show no message, yet the method still returns
        ' True.
        Select Case Cd_Error
            Case WRONG_TAX_HASU_SHORI
                DisplayMessage(FB, "消費税端数処理区分が正しくありません。")
        End Select
        Return True
    End Function
#End Region

#Region "Slistメソッドの定義"
    Public Function Slist(ByVal FB As FormBase, ByVal CT_税端数処理区分 As Control) As WrpInteger
        If SlistWindow Is Nothing Then
            SlistWindow = New FixedSListBox2(FB, "端数処理", 4, 3)
            SlistWindow.AddItem("1 切り捨て")
            SlistWindow.AddItem("2 四捨五入")
            SlistWindow.AddItem("3 切り上げ")
        End If

        ' The target is set on every call, so the reused window is tied to the control passed this
        ' time rather than the one from the first call.
        SlistWindow.SetTargetControl(CT_税端数処理区分)
        SlistWindow.ShowDialog()

        Return SlistWindow.GetSelectedAsInteger(1)

    End Function
#End Region


#Region "Open/Closeメソッドの定義"
    '***************************************************************************************************
    ' * OPENメソッドの定義
    ' ***************************************************************************************************/
    Public Overloads Function Open(ByVal FB As FormBase) As Boolean

        ' VB array sizes give the upper index, so New String(5) holds six lines, one per
        ' initializer, including the blank spacer line.
        HelpSentence = New String(5) { _
                "消費税端数処理区分を入力して下さい。", _
                "消費税計算するときの端数処理方法を指定します。", _
                "", _
                "    * 1 : 切り捨て", _
                "    * 2 : 四捨五入", _
                "    * 3 : 切り上げ "}
        Return True
    End Function
#End Region

    ''' <summary>
    ''' The 税端数処理区分 stored on the customer, or Nothing when the code matches no customer.
    ''' </summary>
    Public Function Derived(ByVal FB As LansaTix.WorkFrame.FormBase, ByVal 得意先コード As String) As WrpInteger
        ' The cast fails at run time unless the form's common object implements this class's
        ' nested Common interface; each item class declares its own interface, so the object must
        ' implement every one it is used with.
        Dim commonS As Common = CType(FB.getCommon, Common)
        If commonS.得意先マスタ.FetchQuick(得意先コード) = False Then
            ' Data is read only after FetchQuick reports success; an unknown customer code gives
            ' Nothing.
            Return Nothing
        End If
        Return commonS.得意先マスタ.Data.Get税端数処理区分
    End Function

    Public Interface Common
        ReadOnly Property 得意先マスタ() As 得意先マスタ
    End Interface

End Class

''' <summary>
''' Maps a method code to its label; codes outside 1 to 3 give an empty string rather than an error.
''' </summary>
Public Class 税端数処理区分名称
#Region "集合項目名称の取得"
    Public Function DerivedLC(ByVal 税端数処理区分 As Integer) As String

        Select Case 税端数処理区分
            ' The full Global path is needed because the parameter has the same name as the class
            ' and hides it inside this method.
            Case Global.Hanbai.Item.税端数処理区分.切り捨て
                Return "切り捨て"
            Case Global.Hanbai.Item.税端数処理区分.四捨五入
                Return "四捨五入"
            Case Global.Hanbai.Item.税端数処理区分.切り上げ
                Return "切り上げ"
            Case Else
                Return String.Empty
        End Select
    End Function
#End Region
End Class

'****************************************************************************************************
'*  ZFDS税区分項目
'****************************************************************************************************
Public Class 税端数桁区分
    Inherits InteractiveItem

#Region "ローカル集合項目宣言"
    ''' <summary>
    ''' Rounding positions: 1 works on amounts below 1 yen, 2 below 10 yen and 3 below 100 yen, as
    ''' the pick list and help text describe.
    ''' </summary>
    Public Const 一円単位 As Integer = 1
    Public Const 十円単位 As Integer = 2
    Public Const 百円単位 As Integer = 3
#End Region

#Region "ローカルエラー番号定数宣言"
    Public Const WRONG_TAX_HASU_KETA As Integer = 10020
#End Region

#Region "ローカル変数宣言"
    Private SlistWindow As FixedSListBox2
#End Region

#Region "コード値のチェック"
    '***************************************************************************************************
    ' * コード値のチェック
    ' ***************************************************************************************************/
    Public Function CheckLC(ByVal 税端数桁区分 As WrpInteger) As Integer

        ' As with the method item, Nothing passes; only a present code outside 1 to 3 returns
        ' 10020.
        If 税端数桁区分 Is Nothing Then
            Return 0
        End If

        If 税端数桁区分.IntegerV = 一円単位 OrElse _
          税端数桁区分.IntegerV = 十円単位 OrElse _
          税端数桁区分.IntegerV = 百円単位 Then
            Return 0
        End If
        Return WRONG_TAX_HASU_KETA
    End Function
#End Region

#Region "エラー応答メソッド"
    '***************************************************************************************************
    ' *	エラー応答メソッドの定義
    ' ***************************************************************************************************/
    Public Overloads Function Response(ByVal FB As FormBase, ByVal Cd_Error As Integer) As Boolean
        Select Case Cd_Error
            Case WRONG_TAX_HASU_KETA
                DisplayMessage(FB, "消費税端数処理桁が正しくありません。")
        End Select
        Return True
    End Function
#End Region

#Region "Slistメソッドの定義"
    Public Function Slist(ByVal FB As FormBase, ByVal CT_税端数桁区分 As Control) As WrpInteger
        If SlistWindow Is Nothing Then
            SlistWindow = New FixedSListBox2(FB, "端数桁", 4, 3)
            ' Entry text is built from the constants, so the displayed numbers follow any change
            ' to their values.
            SlistWindow.AddItem(一円単位.ToString & " 1円未満")
            SlistWindow.AddItem(十円単位.ToString & " 10円未満")
            SlistWindow.AddItem(百円単位.ToString & " 100円未満")
        End If

        SlistWindow.SetTargetControl(CT_税端数桁区分)
        ' The form is passed as the dialog owner, which requires FB to be a DriverSuper; any other
        ' FormBase makes the DirectCast throw.
        SlistWindow.ShowDialog(DirectCast(FB, DriverSuper).myForm)

        Return SlistWindow.GetSelectedAsInteger(1)

    End Function
#End Region


#Region "Open/Closeメソッドの定義"
    '***************************************************************************************************
    ' * OPENメソッドの定義
    ' ***************************************************************************************************/
    Public Overloads Function Open(ByVal FB As FormBase) As Boolean

        HelpSentence = New String(5) { _
                "消費税端数桁区分を入力して下さい。", _
                "消費税計算するときに端数を丸める桁位置を指定します。", _
                "", _
                "    * " & 一円単位.ToString & " : 1円未満", _
                "    * " & 十円単位.ToString & " : 10円未満", _
                "    * " & 百円単位.ToString & " : 100円未満 "}
        Return True
    End Function
#End Region

    ''' <summary>
    ''' The 税端数桁区分 stored on the customer, or Nothing when the code matches no customer.
    ''' </summary>
    Public Function Derived(ByVal FB As LansaTix.WorkFrame.FormBase, ByVal 得意先コード As String) As WrpInteger
        ' Same lookup as the method item, but it returns the customer's stored rounding-position
        ' code.
        Dim commonS As Common = CType(FB.getCommon, Common)
        If commonS.得意先マスタ.FetchQuick(得意先コード) = False Then
            Return Nothing
        End If
        Return commonS.得意先マスタ.Data.Get税端数桁区分
    End Function

    Public Interface Common
        ReadOnly Property 得意先マスタ() As 得意先マスタ
    End Interface

End Class

''' <summary>
''' The labels name units (1円単位), while the pick list and help text phrase the same codes as amounts
''' below a unit (1円未満).
''' </summary>
Public Class 税端数桁区分名称
#Region "集合項目名称の取得"
    Public Function DerivedLC(ByVal 税端数桁区分 As Integer) As String

        Select Case 税端数桁区分
            Case Global.Hanbai.Item.税端数桁区分.一円単位
                Return "1円単位"
            Case Global.Hanbai.Item.税端数桁区分.十円単位
                Return "10円単位"
            Case Global.Hanbai.Item.税端数桁区分.百円単位
                Return "100円単位"
            Case Else
                Return String.Empty
        End Select
    End Function
#End Region

End Class
End Namespace
