' Holds the rules for the 伝票区分 item. CheckLC validates a code against six accepted values and
' returns an error number, and Response turns that number into a red status message. SList offers
' the same six codes in a pick list, while Help and Prompt supply the item's help page and prompt
' text. The codes and their names appear in CheckLC, SList, Help and 伝票区分名称.DerivedLC, so a new
' code has to be added in all four places.
Option Strict On
Option Explicit On
Imports LansaTix.WorkFrame
Namespace Hanbai.Item
Public Class 伝票区分
    ''' <summary>
    ''' This is the error number CheckLC returns and Response recognises, and 0 means no error.
    ''' </summary>
    Public Const WRONG_伝票区分 As Integer = 30010

    Public Function CheckLC(ByVal 伝票区分 As WrpInteger) As Integer
        ' A missing value is not rejected here and passes as 0.
        If 伝票区分 Is Nothing Then Return 0

        Select Case 伝票区分.intValue
            ' Accepted codes fall out of the Select and reach Return 0. For example, 14 or 0
            ' returns 30010.
            Case 11, 12, 13, 21, 22, 23
            Case Else : Return WRONG_伝票区分
        End Select

        Return 0

    End Function

    Public Function Response(ByVal fB As FormBase, ByVal Cd_Error As Integer) As Boolean
        Select Case Cd_Error
            Case WRONG_伝票区分
                ' Any other error number is ignored, and True is returned either way.
                fB.StatusOut("入力された値は正しくありません。", System.Windows.Media.Brushes.Red)
        End Select

        Return True

    End Function
    '----------------------------------------------------------------------------
    ' ユーザー設定エリア
    ' ドロップダウンListに出すアイテムを作成します｡ 
    '----------------------------------------------------------------------------
    Public Function SList(ByVal fB As FormBase, ByVal Ct_伝票区分 As System.Windows.Controls.Control) As WrpInteger
        Dim 伝票区分Slist As New SyveTec.SList.SimpleSListBox(fB, "伝票区分", 12, 6)
        Dim model As New Serializables.SList.SimpleSListModel
        model.AddItem(11, "売上")
        model.AddItem(12, "返品")
        model.AddItem(13, "値引")
        model.AddItem(21, "現金売上")
        model.AddItem(22, "現金返品")
        model.AddItem(23, "現金値引")
        伝票区分Slist.SetItems(model)
        伝票区分Slist.SetTargetControl(Ct_伝票区分)
        伝票区分Slist.Owner = fB.myForm
        ' A cancelled dialog returns Nothing. A selection is returned as its key converted to
        ' Integer and wrapped in a WrpInteger.
        If True = 伝票区分Slist.ShowDialog Then
            Dim key As Integer = CType(伝票区分Slist.GetSelectedKey, Integer)
            Return WrpInteger.valueOf(key)
        End If
        Return Nothing
    End Function
    '----------------------------------------------------------------------------
    ' ユーザー設定エリア
    ' フィールドヘルプのメッセージは以下に設定します｡
    '----------------------------------------------------------------------------
    Public Function Help(ByVal fB As FormBase) As Boolean
        SyveTec.HelpDialog.SetTitle("項目ヘルプ: 伝票区分")
        ' The dialog is cleared before paragraphs and the list are added, so content from an
        ' earlier help page does not carry over.
        SyveTec.HelpDialog.Clear()
        SyveTec.HelpDialog.AddHeaderParagraph("伝票区分")
        SyveTec.HelpDialog.AddParagraph("入力中伝票の取引区分を入力します。")
        SyveTec.HelpDialog.AddParagraph("区分は以下の通りです。［<Bold>候補</Bold>］ボタンをクリックして一覧を表示してから選択することもできます。")
        SyveTec.HelpDialog.StartList()
        SyveTec.HelpDialog.AddListItem("<Bold>11</Bold> 売上")
        SyveTec.HelpDialog.AddListItem("<Bold>12</Bold> 返品")
        SyveTec.HelpDialog.AddListItem("<Bold>13</Bold> 値引")
        SyveTec.HelpDialog.AddListItem("<Bold>21</Bold> 現金売上")
        SyveTec.HelpDialog.AddListItem("<Bold>22</Bold> 現金返品")
        SyveTec.HelpDialog.AddListItem("<Bold>23</Bold> 現金値引")
        SyveTec.HelpDialog.EndList()

        SyveTec.HelpDialog.ShowHelp(fB)
        Return True
    End Function
    '----------------------------------------------------------------------------
    ' ユーザー設定エリア
    ' View 内のプロンプト エリアに表示されるメッセージを設定します｡
    '----------------------------------------------------------------------------
    Public Function Prompt(ByVal fB As FormBase) As String
        Return "伝票区分を入力してください。"
    End Function

End Class
End Namespace
