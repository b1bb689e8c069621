' Supplies the 売上金額 item's prompt, help dialog and a derived amount. The amount is computed only
' from its two wrapped arguments, quantity times unit price, with no database or form access.
Option Strict On
Option Explicit On

Namespace Hanbai.Item
Public Class 売上金額
#Region "支手プロンプト機能"
    ''' <summary>
    ''' 支手プロンプト機能です。
    ''' </summary>
    ''' <param name="fB">プロンプト機能要求を行ったフォーム</param>
    ''' <returns>表示する文字列を返します。</returns>
    Public Function Prompt(fB As LansaTix.WorkFrame.FormBase) As String
        Return "売上金額を入力してください。"
    End Function
#End Region

#Region "支手アクセス機能"
    ''' <summary>
    ''' 支手アクセス機能です。
    ''' </summary>
    ''' <param name="売上数量">売上数量です。</param>
    ''' <param name="売上単価">売上単価です。</param>
    ''' <returns>正常時はデータ値、異常時は null を返します。</returns>
    Public Function DerivedLC(
            売上数量 As LansaTix.WorkFrame.WrpDecimal,
            売上単価 As LansaTix.WorkFrame.WrpDecimal) As LansaTix.WorkFrame.WrpDecimal

        ' Either input missing yields Nothing rather than zero, so an amount is derived only once
        ' both quantity and unit price are present.
        If 売上数量 Is Nothing OrElse 売上単価 Is Nothing Then
            Return Nothing   'not found
        End If

        ' Example: quantity 3 and unit price 1200 give a new wrapper holding 3600; no rounding is
        ' applied.
        Return New LansaTix.WorkFrame.WrpDecimal(売上数量.DecimalV * 売上単価.DecimalV)

    End Function

#End Region

#Region "支手入力補助機能"
    ''' <summary>
    ''' 支手入力補助機能です。
    ''' </summary>
    ''' <param name="fB">入力支援依頼を行ったフォーム</param>
    ''' <returns>常にTrueを返します。</returns>
    Public Function Help(fB As LansaTix.WorkFrame.FormBase) As Boolean
        SyveTec.HelpDialog.SetTitle("項目ヘルプ: 売上金額")
        SyveTec.HelpDialog.Clear()
        SyveTec.HelpDialog.AddHeaderParagraph("売上金額")
        SyveTec.HelpDialog.AddParagraph("数量と単価を入力するのではなく、金額を直接指定するタイプの商品です。")
        SyveTec.HelpDialog.AddParagraph("売上金額を入力してください。")
        SyveTec.HelpDialog.ShowHelp(fB)
        Return True
    End Function
#End Region
End Class
End Namespace
