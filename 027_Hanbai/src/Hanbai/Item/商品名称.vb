Imports LansaTix.WorkFrame
Namespace Hanbai.Item
Public Class 商品名称

    ''' <summary>
    ''' Replaces the HelpDialog content with the product-name help, shows it over fB, and returns
    ''' True.
    ''' </summary>
    Public Function Help(ByVal fB As FormBase) As Boolean
        SyveTec.HelpDialog.SetTitle("項目ヘルプ: 商品名称")
        SyveTec.HelpDialog.Clear()
        SyveTec.HelpDialog.AddHeaderParagraph("商品名称")
        SyveTec.HelpDialog.AddParagraph("商品の名称を入力して下さい。全角文字で 15 文字まで入力できます。")
        SyveTec.HelpDialog.ShowHelp(fB)
        Return True
    End Function

    '----------------------------------------------------------------------------
    ' ユーザー設定エリア
    ' View 内のプロンプト エリアに表示されるメッセージを設定します｡
    '----------------------------------------------------------------------------
    Public Function Prompt(ByVal fB As FormBase) As String
        ' Returns fixed text; fB is not used.
        Return "商品名称を入力してください。"
    End Function

    ''' <summary>商品コードを手がかりに商品マスタから商品名称を求める
    ''' </summary>
    ''' <param name="fB">fB</param>
    ''' <param name="商品コード">商品コード</param>
    ''' <returns>商品名称</returns>
    Public Function Derived(ByVal fB As FormBase, ByVal 商品コード As String) As String
        ' Works like 単位.Derived but reads the name column; fB.getCommon must implement
        ' 商品名称.Common, or CType throws.
        Dim Ha As Common = CType(fB.getCommon, Common)
        Dim Tb As Data.商品マスタ = Ha.商品マスタ
        Tb.SetCondition(Data.商品マスタ.Ci_商品コード, 商品コード)
        ' An unmatched code returns Nothing, not an empty name.
        If Not Tb.FetchQuick Then Return Nothing
        Return Tb.GetValue(Data.商品マスタ.Ci_商品名称)
    End Function

    ''' <summary>
    ''' A read-only view of the same table property that 商品コード.Common sets.
    ''' </summary>
    Public Interface Common
        ''' <summary>
        ''' Each Item class declares its own Common, so the form's common object must implement this
        ''' interface separately, even if it already exposes 商品マスタ through 単位.Common.
        ''' </summary>
        ReadOnly Property 商品マスタ As Data.商品マスタ
    End Interface

End Class
End Namespace
