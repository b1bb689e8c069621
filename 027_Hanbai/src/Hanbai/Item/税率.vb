' Covers the tax rate item: a help dialog and prompt, creation of the tax rate master table, and a
' derived rate. OpenALcl builds the table on the shared connection and stores it in the form's
' shared object. Derived then keys that table on 税率コード and returns its 税率 column, or Nothing when
' no row matches.
Option Strict On
Option Explicit On

Namespace Hanbai.Item
Public Class 税率

#Region "支手入力補助機能"
    ''' <summary>
    ''' 支手入力補助機能です。
    ''' </summary>
    ''' <param name="fB">入力支援依頼を行ったフォーム</param>
    ''' <returns>常にTrueを返します。return もしくは polyHelpStack（概要時）されます。</returns>
    Public Function Help(fB As LansaTix.WorkFrame.FormBase) As Boolean
        SyveTec.HelpDialog.SetTitle("項目ヘルプ: 税率")
        SyveTec.HelpDialog.Clear()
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
        Return ""
    End Function
#End Region

#Region "ジャーナル開始・終了処理"
    ''' <summary>
    ''' ジャーナル開始処理です。
    ''' </summary>
    ''' <param name="fB">依頼元フォーム</param>
    Public Function OpenALcl(fB As LansaTix.WorkFrame.FormBase) As Boolean

        Dim m As Common = DirectCast(fB.getCommon(), Common)

        ' 税率マスタ表を作成します。
        m.税率マスタ = New Data.税率マスタ(m.Connection)

        ' Always returns True; calling it again replaces the table held by the shared object with
        ' a new instance.
        Return True
    End Function

    ''' <summary>
    ''' Has a setter so OpenALcl can install the table; the connection used to build it comes from
    ''' the same object.
    ''' </summary>
    Public Interface Common
        Property 税率マスタ As Data.税率マスタ
        ReadOnly Property Connection As SyveTec.Data.RDBConnection
    End Interface

#End Region

#Region "支手アクセス機能"
    ''' <summary>
    ''' 支手アクセス機能です。
    ''' </summary>
    ''' <param name="fB">アクセス機能要求を行ったフォーム</param>
    ''' <param name="税率コード">税率コードです。</param>
    ''' <param name="商品コード">商品コードです。</param>
    ''' <returns>
    ''' 正常時はデータ値、異常時は null を返します。
    ''' </returns>
    Public Function Derived(fB As LansaTix.WorkFrame.FormBase, 税率コード As LansaTix.WorkFrame.WrpInteger, 商品コード As String) As LansaTix.WorkFrame.WrpDecimal

        Dim m As Common = DirectCast(fB.getCommon(), Common)

        ' The table read here is the one OpenALcl stored in the shared object, so that call must
        ' come first.
        Dim tbl As Data.税率マスタ = m.税率マスタ
        ' The lookup condition uses only 税率コード, and FetchQuick must follow it for the fetch to use
        ' this code.
        tbl.SetCondition(Data.税率マスタ.Ci_税率コード, 税率コード)
        If Not tbl.FetchQuick Then
            Return Nothing
        End If

        Return tbl.GetValue(Data.税率マスタ.Ci_税率)

    End Function

#End Region

End Class
End Namespace
