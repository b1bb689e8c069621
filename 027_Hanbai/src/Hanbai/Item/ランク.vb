Imports LansaTix.WorkFrame
Namespace Hanbai.Item
''' <summary>
''' Checks that a customer rank is A, B or C, supplies its help and prompt text, turns the rank
''' error code into a status message, and looks the rank up in the customer master.
''' </summary>
Public Class ランク
    ''' <summary>
    ''' Same value as 伝票区分.WRONG_伝票区分. Only this class's Response gives it meaning for this field.
    ''' </summary>
    Public Const WRONG_ランク As Integer = 30010

    Public Function CheckLC(ByVal ランク As String) As Integer
        ' Nothing passes. An empty string is not Nothing, so it fails the A/B/C check.
        If ランク Is Nothing Then Return 0

        ' Only the exact strings "A", "B" and "C" match the empty case and fall through to Return
        ' 0; for example "D" or "AB" returns WRONG_ランク.
        Select Case ランク
            Case "A", "B", "C"
            Case Else : Return WRONG_ランク
        End Select

        Return 0

    End Function

    Public Function Help(ByVal fB As FormBase) As Boolean
        ' Fills the HelpDialog with the rank help, shows it over fB, and always returns True.
        SyveTec.HelpDialog.SetTitle("項目ヘルプ: ランク")
        SyveTec.HelpDialog.Clear()
        SyveTec.HelpDialog.AddHeaderParagraph("ランク")
        SyveTec.HelpDialog.AddParagraph("得意先ランクを入力します。")
        SyveTec.HelpDialog.AddParagraph("最優良ランクを <Bold>A</Bold> とし、以下 <Bold>B</Bold>, <Bold>C</Bold> と続きます。")
        SyveTec.HelpDialog.AddParagraph("A, B, C 以外の値は入力できません。")
        SyveTec.HelpDialog.ShowHelp(fB)
        Return True
    End Function

    Public Function Prompt(ByVal fB As FormBase) As String
        Return "得意先ランクを入力してください。"
    End Function

    Public Function Response(ByVal fB As FormBase, ByVal Cd_Error As Integer) As Boolean
        Select Case Cd_Error
            ' Only WRONG_ランク writes a red status message; any other code, including 0, writes
            ' nothing and still returns True.
            Case WRONG_ランク
                fB.StatusOut("入力された値は正しくありません。", System.Windows.Media.Brushes.Red)
        End Select

        Return True

    End Function

    ''' <summary>得意先コードを手がかりに得意先マスタからランクを求める
    ''' </summary>
    Public Function Derived(ByVal fB As FormBase, ByVal 得意先コード As String) As String
        ' fB.getCommon must implement ランク.Common, or CType throws InvalidCastException.
        Dim Ha As Common = CType(fB.getCommon, Common)
        Dim Tb As Data.得意先マスタ = Ha.得意先マスタ
        Tb.SetCondition(Data.得意先マスタ.Ci_得意先コード, 得意先コード)
        ' When no customer row matches 得意先コード, this returns Nothing; otherwise it returns the
        ' row's rank column.
        If Not Tb.FetchQuick Then Return Nothing
        Return Tb.GetValue(Data.得意先マスタ.Ci_ランク)
    End Function

    Public Interface Common
        ReadOnly Property 得意先マスタ As Data.得意先マスタ
    End Interface

End Class
End Namespace
