' Handles the customer code item: validation against the customer master, an error message for
' failed lookups, a selectable list of all customers, help and prompt text, and creation of the
' customer master table. OpenALcl builds the table on the shared connection and stores it in the
' form's shared object. Check, and the Derived methods of the other customer-based items, then
' reuse that same instance. Check returns CODE_NOT_FOUND, which Response turns into a red status
' message. SList requests list data with "SLIST", the request string Central answers by querying
' codes and names.
Option Strict On
Option Explicit On

Namespace Hanbai.Item
Public Class 得意先コード
    ''' <summary>
    ''' Returned by Check when no customer row matches; Response reacts only to this value.
    ''' </summary>
    Public Const CODE_NOT_FOUND As Integer = 1000

#Region "支手エラーハンドリング"
    ''' <summary>
    ''' 支手エラーハンドリング機能です。
    ''' </summary>
    ''' <param name="fB">エラーハンドリング機能の依頼を行ったフォーム</param>
    ''' <param name="Cd_Error">エラーコード</param>
    ''' <returns>常にTrueを返します。</returns>
    Public Function Response(fB As LansaTix.WorkFrame.FormBase,
            Cd_Error As Integer) As Boolean

        ' Any code other than CODE_NOT_FOUND produces no message, and the method still returns
        ' True.
        Select Case Cd_Error
            Case CODE_NOT_FOUND
                fB.StatusOut("得意先コードが見つかりませんでした。", System.Windows.Media.Brushes.Red)

        End Select

        ' return または polyHelpStack されます。
        Return True
    End Function
#End Region

#Region "支手選択機能"
    ''' <summary>
    ''' 支手選択機能です。
    ''' </summary>
    ''' <param name="fB">選択機能の依頼を行ったフォーム</param>
    ''' <param name="iB_得意先コード">得意先コードを表す項目バインダです。</param>
    ''' <param name="Ct_得意先コード">この項目に対応するフォーム上のコントロールです。</param>
    ''' <returns>正常終了した場合、確定された得意先コードを返します。異常時は Nothing を返します。</returns>
    Public Function SList(fB As LansaTix.WorkFrame.FormBase,
            iB_得意先コード As LansaTix.WorkFrame.ItemBase,
            Ct_得意先コード As System.Windows.Controls.Control) As String

        ' 得意先コードを選択する Selectable List Dialog を作成します。
        Dim m_Di As New SyveTec.SList.SimpleSListBox(fB, "得意先コード", 40, 8)

        ' 中央処理問い合わせ機能を使って、選択可能な得意先コード一覧を得ます。
        Dim m_Mdl As Serializables.SList.SimpleSListModel = DirectCast(
            iB_得意先コード.invokeCentral("SLIST"), Serializables.SList.SimpleSListModel)

        ' SListBoxを初期化(SListデータを設定)します。
        m_Di.SetItems(m_Mdl)

        ' 戻り値を設定するコントロールを設定します。
        ' (選択した時、その結果がこのコントロールに設定されます)
        m_Di.SetTargetControl(Ct_得意先コード)

        ' 親ウィンドウを、呼び出したフォームに設定します。
        m_Di.Owner = fB.myForm

        ' Dialogを表示します。
        Dim m_rslt As Boolean? = m_Di.ShowDialog()
        ' Only a value of True counts as a confirmed choice; False and Nothing both fall through
        ' to the final Return Nothing.
        If m_rslt IsNot Nothing AndAlso m_rslt = True Then
            ' 項目選択された場合、選択されたキーを得ます。
            Dim m_sel As Object = m_Di.GetSelectedKey()
            ' A confirmed dialog with no selected key still yields Nothing rather than an empty
            ' string.
            If m_sel Is Nothing Then Return Nothing

            ' 選択されたキーをStringに変換して返します。
            Return CStr(m_sel)
        End If

        ' ESCか閉じるボタンでDialogを閉じた場合はここに来ます。
        Return Nothing

    End Function
#End Region

#Region "支手入力補助機能"
    ''' <summary>
    ''' 支手入力補助機能です。
    ''' </summary>
    ''' <param name="fB">入力支援依頼を行ったフォーム</param>
    ''' <returns>常にTrueを返します。return もしくは polyHelpStack（概要時）されます。</returns>
    Public Function Help(fB As LansaTix.WorkFrame.FormBase) As Boolean
        SyveTec.HelpDialog.SetTitle("項目ヘルプ: 得意先コード")
        SyveTec.HelpDialog.Clear()
        SyveTec.HelpDialog.AddHeaderParagraph("得意先コード")
        SyveTec.HelpDialog.AddParagraph("入力中伝票の得意先コードを入力します。")
        SyveTec.HelpDialog.AddParagraph("コードがわからない時は、［<Bold>候補</Bold>］ボタンをクリックして一覧を表示してから選択して下さい。")
        SyveTec.HelpDialog.ShowHelp(fB)
        Return True
    End Function
#End Region

#Region "支手プロンプト機能"
    ''' <summary>
    ''' 支手プロンプト機能です。
    ''' </summary>
    ''' <param name="fB">プロンプト機能要求を行ったフォーム</param>
    ''' <returns>表示する文字列を返します。return もしくは polyHelpStack（概要時）されます。</returns>
    Public Function Prompt(fB As LansaTix.WorkFrame.FormBase) As String
        Return "得意先コードを入力してください。"
    End Function
#End Region

#Region "支手チェック"
    ''' <summary>
    ''' 支手チェック機能です。
    ''' </summary>
    ''' <param name="fB">チェック機能要求を行ったフォーム</param>
    ''' <returns>正常時は 0、異常時はエラーコードの値を返します。</returns>
    ''' <remarks>得意先マスタに対して、得意先コードをキーとしたアクセスを行い、
    ''' レコードが取得できない場合、エラーとします。</remarks>
    Public Function Check(fB As LansaTix.WorkFrame.FormBase,
            得意先コード As String) As Integer

        ' The customer master instance is read from the shared object, so OpenALcl must already
        ' have assigned it before Check runs.
        Dim m As Common = DirectCast(fB.getCommon(), Common)

        ' 得意先マスタに対してアクセスする。
        m.得意先マスタ.SetCondition(Data.得意先マスタ.Ci_得意先コード, 得意先コード)
        If m.得意先マスタ.FetchQuick() Then
            ' データが読み込めた場合は、得意先コードが存在するのでOK。
            Return 0
        End If

        ' データが読み込めなかったので、得意先マスタには該当レコードがない。
        Return CODE_NOT_FOUND
    End Function
#End Region

#Region "中央処理"
    ''' <summary>
    ''' 中央処理機能です。
    ''' </summary>
    ''' <param name="fB">依頼元フォーム</param>
    ''' <param name="Rm_Object">何を依頼されたかを表すオブジェクトです。</param>
    ''' <returns>要求された処理に対する回答を表す値を返します。</returns>
    Public Function Central(fB As LansaTix.WorkFrame.FormBase, Rm_Object As Object) As Object
        ' The request is compared as a string; any request other than "SLIST" falls through to
        ' return Nothing.
        Dim m_Type As String = CStr(Rm_Object)
        Dim m As Common = DirectCast(fB.getCommon(), Common)

        If m_Type.Equals("SLIST") Then
            ' 得意先コード・得意先名のSELECT文の結果をコードと名前のセットで作成します。
            Dim m_Sql As String = "SELECT 得意先コード,得意先名称 FROM 得意先マスタ"
            Dim m_Rs As SyveTec.Data.RDBRowSet = m.Connection.ExecuteQuery(m_Sql)
            Dim m_Rslt As New Serializables.SList.SimpleSListModel
            While m_Rs.FetchNext()
                Dim m_cd As String = m_Rs.GetString(0)
                Dim m_nm As String = m_Rs.GetString(1)
                ' The key is the bare code, and the display text left-aligns the code in an
                ' 8-character field. For example, code "C01" and name "ABC" give "C01" followed by
                ' five padding spaces, one separator space and "ABC". Longer codes are not cut.
                m_Rslt.AddItem(m_cd, String.Format("{0,-8} {1}", m_cd, m_nm))
            End While
            ' The row set is closed once FetchNext reports no more rows.
            m_Rs.Close()
            ' Select Listを返します。
            Return m_Rslt
        End If

        Return Nothing
    End Function
#End Region

#Region "ジャーナル開始・終了処理"
    ''' <summary>
    ''' ジャーナル開始処理です。
    ''' </summary>
    ''' <param name="fB">依頼元フォーム</param>
    Public Function OpenALcl(fB As LansaTix.WorkFrame.FormBase) As Boolean

        Dim m As Common = DirectCast(fB.getCommon(), Common)

        ' 得意先マスタ表を作成します。
        m.得意先マスタ = New Data.得意先マスタ(m.Connection)

        ' Always returns True; each call stores a new table in the shared object, replacing any
        ' instance held before.
        Return True
    End Function

    ''' <summary>
    ''' Unlike the read-only Common interfaces of the other customer items, this one has a setter so
    ''' OpenALcl can install the table on the shared object.
    ''' </summary>
    Public Interface Common
        Property 得意先マスタ As Data.得意先マスタ
        ReadOnly Property Connection As SyveTec.Data.RDBConnection
    End Interface

#End Region

End Class
End Namespace
