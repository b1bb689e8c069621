' Supplies the 売上単価 item's help dialog, prompt text and derived default. The derived value comes
' from the product master table held by the form's shared object. That table is keyed on 商品コード,
' and the lookup returns the row's 単価A column, or Nothing when no row matches.
Option Strict On
Option Explicit On

Namespace Hanbai.Item
Public Class 売上単価

#Region "支手入力補助機能"
    ''' <summary>
    ''' 支手入力補助機能です。
    ''' </summary>
    ''' <param name="fB">入力支援依頼を行ったフォーム</param>
    ''' <returns>常にTrueを返します。return もしくは polyHelpStack（概要時）されます。</returns>
    Public Function Help(fB As LansaTix.WorkFrame.FormBase) As Boolean
        ' The title is set first, then the content is cleared and the header and paragraph are
        ' added; ShowHelp is called only after all text is in place.
        SyveTec.HelpDialog.SetTitle("項目ヘルプ: 売上単価")
        SyveTec.HelpDialog.Clear()
        SyveTec.HelpDialog.AddHeaderParagraph("売上単価")
        SyveTec.HelpDialog.AddParagraph("この商品の売上単価を入力します。")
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
        Return "売上単価を入力してください。"
    End Function
#End Region

#Region "支手アクセス機能"

    ''' <summary>
    ''' 支手アクセス機能です。
    ''' </summary>
    ''' <param name="fB">アクセス機能要求を行ったフォーム</param>
    ''' <param name="商品コード">商品コードです。</param>
    ''' <returns>正常時はデータ値、異常時は null を返します。return もしくは polyHelpStack（概要時）されます。</returns>
    ''' <remarks>商品コードを主キーとした商品マスタの対応するレコードの単価A項目の値を返します。</remarks>
    Public Function Derived(
            fB As LansaTix.WorkFrame.FormBase,
            商品コード As String) As LansaTix.WorkFrame.WrpDecimal

        ' DirectCast throws InvalidCastException unless the object from getCommon implements this
        ' class's nested Common; the same object must implement the Common interface of every item
        ' class the form uses.
        Dim m As Common = DirectCast(fB.getCommon(), Common)
        Dim tbl As Data.商品マスタ = m.商品マスタ
        ' The table object is shared through Common, so SetCondition replaces any key another item
        ' set earlier; the condition must be set before FetchQuick for the fetch to use this
        ' product code.
        tbl.SetCondition(Data.商品マスタ.Ci_商品コード, 商品コード)
        If Not tbl.FetchQuick() Then
            Return Nothing   'not found
        End If
        Return tbl.GetValue(Data.商品マスタ.Ci_単価A)

    End Function

    Public Interface Common
        ReadOnly Property 商品マスタ As Data.商品マスタ
    End Interface
#End Region

End Class
End Namespace
