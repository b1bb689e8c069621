' Covers the payment day item: a check, help and prompt text, and a derived value read from the
' customer master. The help text describes 1 to 30, with 99 for month end. The shown 支払予定日
' calculation treats 99 as the month's last day and caps any other day at the month's length.
Option Strict On
Option Explicit On

Namespace Hanbai.Item
Public Class 支払日
    ''' <summary>
    ''' Holds 30010, the same value as the error constants of the 支払月区分, 数量入力可否区分 and 税期間区分 items.
    ''' </summary>
    Public Const WRONG_支払日 As Integer = 30010

#Region "チェック機能"
    ''' <summary>
    ''' 項目チェック機能です。
    ''' </summary>
    ''' <param name="支払日">チェック対象の値です。</param>
    ''' <returns>正常時は 0、異常時は エラーコードの値を返します。</returns>
    Public Function CheckLC(支払日 As LansaTix.WorkFrame.WrpInteger) As Integer

        If 支払日 Is Nothing Then
            Return 0 ' データ未設定のチェックは,他の必須チェックにより検査されるので
            '       ここでは, OKとしておきます
        End If
        Dim m_支払日 As Integer = 支払日.intValue()
        Return 0

    End Function

#End Region

#Region "支手入力補助機能"
    ''' <summary>
    ''' 支手入力補助機能です。
    ''' </summary>
    ''' <param name="fB">入力支援依頼を行ったフォーム</param>
    ''' <returns>常にTrueを返します。return もしくは polyHelpStack（概要時）されます。</returns>
    Public Function Help(fB As LansaTix.WorkFrame.FormBase) As Boolean
        SyveTec.HelpDialog.SetTitle("項目ヘルプ: 支払日")
        SyveTec.HelpDialog.Clear()
        SyveTec.HelpDialog.AddHeaderParagraph("支払日")
        SyveTec.HelpDialog.AddParagraph("月々の支払日を入力します。")
        SyveTec.HelpDialog.AddParagraph("<Bold>1</Bold>～<Bold>30</Bold> の数値を入力できます。月末日払いの場合、<Bold>99</Bold> を入力します。")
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
        Return "支払日を入力してください。(1～30)"
    End Function
#End Region

#Region "支手アクセス機能"
    ''' <summary>
    ''' 支手アクセス機能です。
    ''' </summary>
    ''' <param name="fB">アクセス機能要求を行ったフォーム</param>
    ''' <param name="得意先コード">得意先コードです。</param>
    ''' <returns>正常時はデータ値、異常時は null を返します。</returns>
    ''' <remarks>得意先コードをキーとして、その得意先コードに対応する支払日を得意先マスタから得ます。</remarks>
    Public Function Derived(fB As LansaTix.WorkFrame.FormBase, 得意先コード As String) As LansaTix.WorkFrame.WrpInteger
        Dim m As Common = DirectCast(fB.getCommon(), Common)
        Dim tbl As Data.得意先マスタ = m.得意先マスタ
        tbl.SetCondition(Data.得意先マスタ.Ci_得意先コード, 得意先コード)
        ' No matching customer gives Nothing, which the 支払予定日 calculation treats as missing input
        ' and answers with Nothing.
        If Not tbl.FetchQuick() Then
            Return Nothing   'not found
        End If
        Return tbl.GetValue(Data.得意先マスタ.Ci_支払日)
    End Function

    Public Interface Common
        ReadOnly Property 得意先マスタ As Data.得意先マスタ
    End Interface
#End Region
End Class
End Namespace
