' Supplies the 売上数量 item's help dialog and prompt text, with no check or derived value. Help shows
' the dialog and always returns True, and Prompt returns a fixed string whatever form is passed.
Option Strict On
Option Explicit On

Namespace Hanbai.Item
Public Class 売上数量

#Region "支手入力補助機能"
    ''' <summary>
    ''' 支手入力補助機能です。
    ''' </summary>
    ''' <param name="fB">入力支援依頼を行ったフォーム</param>
    ''' <returns>常にTrueを返します。return もしくは polyHelpStack（概要時）されます。</returns>
    Public Function Help(fB As LansaTix.WorkFrame.FormBase) As Boolean
        SyveTec.HelpDialog.SetTitle("項目ヘルプ: 売上数量")
        SyveTec.HelpDialog.Clear()
        SyveTec.HelpDialog.AddHeaderParagraph("売上数量")
        SyveTec.HelpDialog.AddParagraph("売上計上する数量を入力します。")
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
        Return "売上数量を入力してください。"
    End Function
#End Region
End Class
End Namespace
