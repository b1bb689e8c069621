' Covers the payment month division item, whose values 1, 2 and 3 mean this month, next month and
' the month after. CheckLC accepts only those three values and returns WRONG_支払月区分 otherwise,
' which Response shows as a red status message. SList offers the same choices in a dialog, Help
' lists them, and Derived reads the customer's value from the shared customer master. The shown
' 支払予定日 calculation shifts the slip month by this value, or by one less when the slip day is
' before the closing day.
Option Strict On
Option Explicit On

Namespace Hanbai.Item
Public Class 支払月区分
    ''' <summary>
    ''' Holds 30010, the same value as the other items' error constants, so each class's Response
    ''' matches any of them.
    ''' </summary>
    Public Const WRONG_支払月区分 As Integer = 30010

#Region "項目チェック機能"
    ''' <summary>
    ''' 項目チェック機能です。
    ''' </summary>
    ''' <param name="支払月区分">チェック対象の値です。</param>
    ''' <returns>正常時は 0、異常時は エラーコード の値を返します。</returns>
    ''' <remarks>支払月区分 は 1～3のいずれかである必要があります。</remarks>
    Public Function CheckLC(支払月区分 As LansaTix.WorkFrame.WrpInteger) As Integer

        If 支払月区分 Is Nothing Then
            Return 0 ' データ未設定のチェックは,他の必須チェックにより検査されるので
            '       ここでは, OKとしておきます
        End If
        Dim m_区分 As Integer = 支払月区分.intValue()
        ' The empty Case arms for 1, 2 and 3 just leave the Select and reach Return 0; for
        ' example, 0 or 4 returns 30010.
        Select Case m_区分
            Case 1
            Case 2
            Case 3
            Case Else
                Return WRONG_支払月区分
        End Select

        Return 0

    End Function
#End Region

#Region "支手エラーハンドリング"
    ''' <summary>
    ''' 支手エラーハンドリング機能です。
    ''' </summary>
    ''' <param name="fB">エラーハンドリング機能の依頼を行ったフォーム</param>
    ''' <param name="Cd_Error">エラーコード</param>
    ''' <returns>常にTrueを返します。</returns>
    Public Function Response(fB As LansaTix.WorkFrame.FormBase,
            Cd_Error As Integer) As Boolean

        ' Any other code produces no message; the result is True either way.
        Select Case Cd_Error
            Case WRONG_支払月区分
                fB.StatusOut("入力された値は正しくありません。", System.Windows.Media.Brushes.Red)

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
    ''' <param name="Ct_支払月区分">この項目に対応するフォーム上のコントロールです。</param>
    ''' <returns>確定された支払月区分を返します。</returns>
    Public Function SList(fB As LansaTix.WorkFrame.FormBase,
            Ct_支払月区分 As System.Windows.Controls.Control) As LansaTix.WorkFrame.WrpInteger

        ' 支払月区分を選択する Selectable List Dialog を作成します。
        Dim m_Di As New SyveTec.SList.SimpleSListBox(fB, "支払月区分", 10, 3)

        ' データを作成します。
        Dim m_Mdl As New Serializables.SList.SimpleSListModel
        ' The keys are the Integers CheckLC accepts, so any choice from this list passes the
        ' check.
        m_Mdl.AddItem(1, "1 当月")
        m_Mdl.AddItem(2, "2 翌月")
        m_Mdl.AddItem(3, "3 翌々月")

        ' SListBoxを初期化(SListデータを設定)します。
        m_Di.SetItems(m_Mdl)

        ' 戻り値を設定するコントロールを設定します。
        ' (選択した時、その結果がこのコントロールに設定されます)
        m_Di.SetTargetControl(Ct_支払月区分)

        ' 親ウィンドウを、呼び出したフォームに設定します。
        m_Di.Owner = fB.myForm

        ' Dialogを表示します。
        Dim m_rslt As Boolean? = m_Di.ShowDialog()
        If m_rslt IsNot Nothing AndAlso m_rslt = True Then
            ' 項目選択された場合、選択されたキーを得ます。
            Dim m_sel As Integer = CInt(m_Di.GetSelectedKey())

            ' 選択されたキーを返します。
            Return LansaTix.WorkFrame.WrpInteger.valueOf(m_sel)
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
        SyveTec.HelpDialog.SetTitle("項目ヘルプ: 支払月区分")
        SyveTec.HelpDialog.Clear()
        SyveTec.HelpDialog.AddHeaderParagraph("支払月区分")
        SyveTec.HelpDialog.AddParagraph("支払月区分を入力します。下記のいずれかを指定します。")
        SyveTec.HelpDialog.StartList()
        SyveTec.HelpDialog.AddListItem("<Bold>1</Bold> 当月")
        SyveTec.HelpDialog.AddListItem("<Bold>2</Bold> 翌月")
        SyveTec.HelpDialog.AddListItem("<Bold>3</Bold> 翌々月")
        SyveTec.HelpDialog.EndList()
        SyveTec.HelpDialog.ShowHelp(fB)
        Return True
    End Function
#End Region

#Region "支手プロンプト機能"
    ''' <summary>
    ''' 支手プロンプト機能です。
    ''' </summary>
    ''' <param name="fB">プロンプト機能要求を行ったフォーム</param>
    ''' <returns>表示する文字列を返します。</returns>
    Public Function Prompt(fB As LansaTix.WorkFrame.FormBase) As String
        Return "支払月区分を入力してください。"
    End Function
#End Region

#Region "支手アクセス機能"
    ''' <summary>
    ''' 支手アクセス機能です。
    ''' </summary>
    ''' <param name="fB">アクセス機能要求を行ったフォーム</param>
    ''' <param name="得意先コード">得意先コードです。</param>
    ''' <returns>正常時はデータ値、異常時は null を返します。</returns>
    ''' <remarks>得意先コードをキーとして、その得意先コードに対応する支払月区分を得意先マスタから得ます。</remarks>
    Public Function Derived(fB As LansaTix.WorkFrame.FormBase, 得意先コード As String) As LansaTix.WorkFrame.WrpInteger
        Dim m As Common = DirectCast(fB.getCommon(), Common)
        Dim tbl As Data.得意先マスタ = m.得意先マスタ
        tbl.SetCondition(Data.得意先マスタ.Ci_得意先コード, 得意先コード)
        ' An unknown customer gives Nothing, which CheckLC accepts and the payment date
        ' calculation treats as missing.
        If Not tbl.FetchQuick() Then
            Return Nothing   'not found
        End If
        Return tbl.GetValue(Data.得意先マスタ.Ci_支払月区分)
    End Function

    Public Interface Common
        ReadOnly Property 得意先マスタ As Data.得意先マスタ
    End Interface
#End Region


End Class

End Namespace
