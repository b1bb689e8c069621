' Covers the quantity input flag item, where 1 means quantity can be entered (可) and 2 means it
' cannot (否). CheckLC accepts only 1 or 2 and otherwise returns WRONG_数量入力可否区分, which Response
' reports as a red status message. SList offers both choices in a dialog and Help lists them.
' Derived reads the flag for a product from the product master held by the form's shared object.
Option Strict On
Option Explicit On

Namespace Hanbai.Item
Public Class 数量入力可否区分
    ''' <summary>
    ''' Holds 30010, the same value as the other items' error constants, so a Response here also
    ''' matches their codes.
    ''' </summary>
    Public Const WRONG_数量入力可否区分 As Integer = 30010

#Region "項目チェック機能"
    ''' <summary>
    ''' 項目チェック機能です。
    ''' </summary>
    ''' <param name="数量入力可否区分">チェック対象の値です。</param>
    ''' <returns>正常時は 0、異常時は エラーコード の値を返します。</returns>
    ''' <remarks>数量入力可否区分 は 1または2である必要があります。</remarks>
    Public Function CheckLC(数量入力可否区分 As LansaTix.WorkFrame.WrpInteger) As Integer

        If 数量入力可否区分 Is Nothing Then
            Return 0 ' データ未設定のチェックは,他の必須チェックにより検査されるので
            '       ここでは, OKとしておきます
        End If
        Dim m_区分 As Integer = 数量入力可否区分.intValue()
        ' Values 1 and 2 pass through empty Case arms to Return 0; for example, 0 or 3 returns
        ' 30010.
        Select Case m_区分
            Case 1
            Case 2
            Case Else
                Return WRONG_数量入力可否区分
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

        ' Any other code produces no message, and True is returned regardless.
        Select Case Cd_Error
            Case WRONG_数量入力可否区分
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
    ''' <param name="Ct_数量入力可否区分">この項目に対応するフォーム上のコントロールです。</param>
    ''' <returns>確定された数量入力可否区分を返します。</returns>
    Public Function SList(fB As LansaTix.WorkFrame.FormBase,
            Ct_数量入力可否区分 As System.Windows.Controls.Control) As LansaTix.WorkFrame.WrpInteger

        ' 数量入力可否区分を選択する Selectable List Dialog を作成します。
        Dim m_Di As New SyveTec.SList.SimpleSListBox(fB, "数量入力可否区分", 5, 2)

        ' データを作成します。
        Dim m_Mdl As New Serializables.SList.SimpleSListModel
        ' The keys 1 and 2 are exactly the values CheckLC accepts, so a selection from this list
        ' always passes the check.
        m_Mdl.AddItem(1, "1 可")
        m_Mdl.AddItem(2, "2 否")

        ' SListBoxを初期化(SListデータを設定)します。
        m_Di.SetItems(m_Mdl)

        ' 戻り値を設定するコントロールを設定します。
        ' (選択した時、その結果がこのコントロールに設定されます)
        m_Di.SetTargetControl(Ct_数量入力可否区分)

        ' 親ウィンドウを、呼び出したフォームに設定します。
        m_Di.Owner = fB.myForm

        ' Dialogを表示します。
        Dim m_rslt As Boolean? = m_Di.ShowDialog()
        If m_rslt IsNot Nothing AndAlso m_rslt = True Then
            ' 項目選択された場合、選択されたキーを得ます。
            Dim m_sel As Integer = CInt(m_Di.GetSelectedKey())

            ' 選択されたキーを返します。
            Return New LansaTix.WorkFrame.WrpInteger(m_sel)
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
    ''' <returns>常にTrueを返します。return またはpolyHelpStack（概要時）されます。</returns>
    Public Function Help(fB As LansaTix.WorkFrame.FormBase) As Boolean
        SyveTec.HelpDialog.SetTitle("項目ヘルプ: 数量入力可否区分")
        SyveTec.HelpDialog.Clear()
        SyveTec.HelpDialog.AddHeaderParagraph("数量入力可否区分")
        SyveTec.HelpDialog.AddParagraph("数量を入力可能な項目かどうかの区分を入力します。")
        SyveTec.HelpDialog.StartList()
        SyveTec.HelpDialog.AddListItem("<Bold>1</Bold> 可 (数えることができる)")
        SyveTec.HelpDialog.AddListItem("<Bold>2</Bold> 否 (数えることはできない)")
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
        Return "数量入力可否区分を入力してください。(1=可, 2=否)"
    End Function
#End Region


#Region "支手アクセス機能"
    ''' <summary>
    ''' 支手アクセス機能です。
    ''' </summary>
    ''' <param name="fB">アクセス機能要求を行ったフォーム</param>
    ''' <param name="商品コード">商品コードです。</param>
    ''' <returns>正常時はデータ値、異常時は null を返します。</returns>
    ''' <remarks>商品コードをキーとして、その商品コードに対応する数量入力可否区分を商品マスタから得ます。</remarks>
    Public Function Derived(fB As LansaTix.WorkFrame.FormBase, 商品コード As String) As LansaTix.WorkFrame.WrpInteger
        Dim m As Common = DirectCast(fB.getCommon(), Common)
        Dim tbl As Data.商品マスタ = m.商品マスタ
        ' The product master is shared through Common, so this overwrites any condition set by
        ' another item, as in 売上単価.Derived.
        tbl.SetCondition(Data.商品マスタ.Ci_商品コード, 商品コード)
        ' No matching product gives Nothing, which CheckLC treats as OK.
        If Not tbl.FetchQuick() Then
            Return Nothing   'not found
        End If
        Return tbl.GetValue(Data.商品マスタ.Ci_数量入力可否区分)
    End Function

    Public Interface Common
        ReadOnly Property 商品マスタ As Data.商品マスタ
    End Interface
#End Region

End Class
End Namespace
