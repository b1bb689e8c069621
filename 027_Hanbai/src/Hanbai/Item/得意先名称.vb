' Supplies the customer name item's help, prompt and derived value. Derived keys the shared
' customer master table on 得意先コード and returns the matched row's 得意先名称 column, or Nothing when no
' row matches.
Option Strict On
Option Explicit On

Namespace Hanbai.Item
Public Class 得意先名称
#Region "支手入力補助機能"
    ''' <summary>
    ''' 支手入力補助機能です。
    ''' </summary>
    ''' <param name="fB">入力支援依頼を行ったフォーム</param>
    ''' <returns>常にTrueを返します。return もしくは polyHelpStack（概要時）されます。</returns>
    Public Function Help(fB As LansaTix.WorkFrame.FormBase) As Boolean
        SyveTec.HelpDialog.SetTitle("項目ヘルプ: 得意先名称")
        SyveTec.HelpDialog.Clear()
        SyveTec.HelpDialog.AddHeaderParagraph("得意先名称")
        SyveTec.HelpDialog.AddParagraph("得意先名を、漢字（ひらがな・カタカナ等）で入力して下さい。")
        SyveTec.HelpDialog.AddParagraph("入力可能文字数は、全角文字で20字です。")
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
        Return "得意先名称を入力してください。"
    End Function
#End Region

#Region "支手アクセス機能"
    ''' <summary>
    ''' 支手アクセス機能です。
    ''' </summary>
    ''' <param name="fB">アクセス機能要求を行ったフォーム</param>
    ''' <param name="得意先コード">得意先コードです。</param>
    ''' <returns>正常時はデータ値、異常時は null を返します。</returns>
    ''' <remarks>得意先コードをキーとして、その得意先コードに対応する得意先名称を得意先マスタから得ます。</remarks>
    Public Function Derived(fB As LansaTix.WorkFrame.FormBase, 得意先コード As String) As String
        ' The table read here is the instance that 得意先コード.OpenALcl stores in the shared object;
        ' this Common exposes it read-only.
        Dim m As Common = DirectCast(fB.getCommon(), Common)
        Dim tbl As Data.得意先マスタ = m.得意先マスタ
        tbl.SetCondition(Data.得意先マスタ.Ci_得意先コード, 得意先コード)
        ' A missing customer yields Nothing rather than an empty string.
        If Not tbl.FetchQuick() Then
            Return Nothing   'not found
        End If
        Return tbl.GetValue(Data.得意先マスタ.Ci_得意先名称)
    End Function

    Public Interface Common
        ReadOnly Property 得意先マスタ As Data.得意先マスタ
    End Interface
#End Region

End Class
End Namespace
