' Base for the key field of a maintenance form, where the form's Mode selects adding a new key (1)
' or picking an existing one (2). It shows a reusable pick-list window under the key control, and
' turns the result of a key lookup into an error code that Response shows as a status message. The
' help text and the first prompt line follow the same mode.
Option Strict Off
Option Explicit On 
Public MustInherit Class MainKeyItem
    Inherits InteractiveItem

#Region "Manifests"
    Public Const ADDING_DATA_ALREADY_EXISTS As Integer = 1
    Public Const SPECIFIED_DATA_NOT_FOUND As Integer = 2
    Public Const SOME_SQL_EXCEPTION As Integer = 999
    ''' <summary>
    ''' A check that ends without error returns msEND; msNEW is the mode in which a new key is
    ''' entered (append).
    ''' </summary>
    Public Const msEND As Integer = 0
    Public Const msNEW As Integer = LansaTix.WorkFrame.FormSuper.MODE_Append
#End Region

#Region "Local Variables"
    ''' <summary>
    ''' Built once by GetSlistWindow on first use and then reused, so its rows are refreshed rather
    ''' than rebuilt.
    ''' </summary>
    Private SlistWindow As AbstractSListBox2
    Protected AppendingHelpMessage() As String
    Protected SelectingHelpMessage() As String
#End Region

#Region "Abstract Methods"
    Protected MustOverride Function GetSlistWindow(ByVal FB As LansaTix.WorkFrame.FormBase) As AbstractSListBox2
#End Region

#Region "Protected Methods"
    ''' <summary>
    ''' SetTargetControl must run before ShowDialog so that the window opens under the control.
    ''' ShowDialog blocks until a click or key sets DialogResult. The caller reads GetSelectedText
    ''' from the window returned here, and that value is Nothing when the user cancels.
    ''' </summary>
    Protected Overridable Function SlistObject(ByVal FB As LansaTix.WorkFrame.FormBase,ByVal CT_商品コード As System.Windows.Forms.Control) As AbstractSListBox2
        ''・行挿入
        ''２）作成済の候補一覧ウインドウのデータ更新処理(UpdateList)を呼び出す。
        ''  ⇒必要ならばリストを再作成する。（初期化直後は生成されていない）
        If SlistWindow Is Nothing Then
            SlistWindow = GetSlistWindow(FB)
        Else
            SlistWindow.UpdateList(FB)
        End If

        ' 候補一覧ウィンドウ表示する。
        SlistWindow.SetTargetControl(CT_商品コード)
        SlistWindow.ShowDialog()

        Return SlistWindow
    End Function

    ''' <summary>
    ''' Turns the result of a key lookup into the check's code: in mode 1 (append) a key that
    ''' exists gives ADDING_DATA_ALREADY_EXISTS, in mode 2 (select) a key that does not gives
    ''' SPECIFIED_DATA_NOT_FOUND; otherwise msEND.
    ''' </summary>
    Protected Function CheckExist(ByVal FB As LansaTix.WorkFrame.FormBase, ByVal Exists As Boolean) As Integer
        Dim Mode As Integer = CType(FB, LansaTix.WorkFrame.FormSuper).Mode
        If Mode = 1 AndAlso Exists Then
            Return ADDING_DATA_ALREADY_EXISTS
        ElseIf Mode = 2 AndAlso Not Exists Then
            Return SPECIFIED_DATA_NOT_FOUND
        End If
        Return msEND
    End Function
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' The result is True for every code, and codes not listed show nothing.
    ''' </summary>
    Public Overridable Function Response(ByVal FB As LansaTix.WorkFrame.FormBase, ByVal Cd_Error As Integer) As Boolean
        '====================================================================
        '最終確定後のレスポンス
        '====================================================================
        Select Case Cd_Error
            Case MainKeyItem.ADDING_DATA_ALREADY_EXISTS
                DisplayMessage(FB, "追加しようとしたデータは既に存在します。")
            Case MainKeyItem.SPECIFIED_DATA_NOT_FOUND
                DisplayMessage(FB, "指定されたデータは見つかりませんでした。")
            Case MainKeyItem.SOME_SQL_EXCEPTION
                DisplayMessage(FB, "データベースアクセス障害が発生しています。")
        End Select
        Response = True
    End Function

    ''' <summary>
    ''' Adding a new key in mode 1 disables the Slist command button when the form has one, so no
    ''' pick list is offered. In every mode except 1, SelectingHelpMessage(0) is returned even when
    ''' no page was shifted, so that array must hold at least one line.
    ''' </summary>
    Public Overrides Function Prompt(ByVal FB As LansaTix.WorkFrame.FormBase) As String
        '====================================================================
        'ヘルプページ追加
        '====================================================================

        Dim form As System.Windows.Forms.Form
        form = CType(FB, LansaTix.WorkFrame.DriverSuper).myForm
        If CType(FB, LansaTix.WorkFrame.FormSuper).Mode = 1 _
        AndAlso TypeOf form Is ICommandForm Then
            Dim myForm As ICommandForm = _
            CType(CType(FB, LansaTix.WorkFrame.DriverSuper).myForm, ICommandForm)
            myForm.GetCommandButton(CommandID.Slist).Enabled = False
        End If
        If CType(FB, LansaTix.WorkFrame.FormSuper).Mode = 1 Then
            HelpWindow.ShiftPage(CType(FB, LansaTix.WorkFrame.DriverSuper).myForm, AppendingHelpMessage)
            Return AppendingHelpMessage(0)
        ElseIf CType(FB, LansaTix.WorkFrame.FormSuper).Mode = 2 Then
            HelpWindow.ShiftPage(CType(FB, LansaTix.WorkFrame.DriverSuper).myForm, SelectingHelpMessage)
        End If
        Return SelectingHelpMessage(0)

    End Function

    ''' <summary>
    ''' The result is True in every mode, and modes other than 1 and 2 show no help.
    ''' </summary>
    Public Overrides Function Help(ByVal FB As LansaTix.WorkFrame.FormBase) As Boolean
        '====================================================================
        'ヘルプメッセージの表示
        '====================================================================
        If CType(FB, LansaTix.WorkFrame.FormSuper).Mode = 1 Then
            HelpWindow.ShowPage(CType(FB, LansaTix.WorkFrame.DriverSuper).myForm, AppendingHelpMessage)
        ElseIf CType(FB, LansaTix.WorkFrame.FormSuper).Mode = 2 Then
            HelpWindow.ShowPage(CType(FB, LansaTix.WorkFrame.DriverSuper).myForm, SelectingHelpMessage)
        End If
        Return True

    End Function
#End Region

End Class
