Imports LansaTix.WorkFrame
Namespace Hanbai.Item
Public Class 単位

    ''' <summary>
    ''' Shows the unit help over fB and always returns True; the two-full-width or four-half-width
    ''' limit appears only in the text.
    ''' </summary>
    Public Function Help(ByVal fB As FormBase) As Boolean
        SyveTec.HelpDialog.SetTitle("項目ヘルプ: 単位")
        SyveTec.HelpDialog.Clear()
        SyveTec.HelpDialog.AddHeaderParagraph("単位")
        SyveTec.HelpDialog.AddParagraph("計数単位の名称を入力して下さい。全角文字で２文字、半角文字で 4 文字まで入力できます。")
        SyveTec.HelpDialog.ShowHelp(fB)
        Return True
    End Function

    Public Function Prompt(ByVal fB As FormBase) As String
        Return "単位を入力してください。"
    End Function

    ''' <summary>商品コードを手がかりに商品マスタから単位を求める
    ''' </summary>
    Public Function Derived(ByVal fB As FormBase, ByVal 商品コード As String) As String
        ' fB.getCommon must implement 単位.Common, or CType throws; an unmatched 商品コード returns
        ' Nothing, and a match returns the unit column.
        Dim Ha As Common = CType(fB.getCommon, Common)
        Dim Tb As Data.商品マスタ = Ha.商品マスタ
        Tb.SetCondition(Data.商品マスタ.Ci_商品コード, 商品コード)
        If Not Tb.FetchQuick Then Return Nothing
        Return Tb.GetValue(Data.商品マスタ.Ci_単位)
    End Function

    ''' <summary>
    ''' Gives Derived access to the product master table through the form's common object.
    ''' </summary>
    Public Interface Common
        ReadOnly Property 商品マスタ As Data.商品マスタ
    End Interface

End Class
End Namespace
