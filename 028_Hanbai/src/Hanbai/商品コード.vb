Imports SyveTec

Namespace Hanbai.Item
Public Class 単位 : Inherits SyveTec.InteractiveItem
    Public Function Open(ByVal FB As LansaTix.WorkFrame.FormBase) As Boolean

        HelpSentence = New String(1) {"単位を入力して下さい。", _
                "計数単位の名称を入力して下さい。全角文字で２文字、いわゆる半角文字で 4 文字まで入力できます。"}

        Return True
    End Function
End Class

Public Class 商品コード : Inherits SyveTec.InteractiveItem
    Public Const SHO_CODE_NOT_FOUND As Integer = 1020

    Public Function Response(ByVal FB As LansaTix.WorkFrame.FormBase, ByVal Cd_Error As Integer) As Boolean
        Select Case Cd_Error
            Case SHO_CODE_NOT_FOUND
                DisplayMessage(FB, "商品コードが見つかりませんでした。")
        End Select

        Return True
    End Function

    ' スモールリストオブジェクトへの参照をメンバとする
    Private SlistWindow As 商品コードSlist
    ' 呼び出し用メソッド
    Public Function Slist(ByVal FB As LansaTix.WorkFrame.FormBase, ByVal CT_商品コード As System.Windows.Forms.Control _
        ) As String
        ' The first call builds the list. Later calls refresh it with UpdateList, so codes added
        ' since the last call appear.
        If SlistWindow Is Nothing Then
            SlistWindow = New 商品コードSlist(FB)
        Else
            SlistWindow.UpdateList(FB)
        End If

        SlistWindow.SetTargetControl(CT_商品コード)
        SlistWindow.ShowDialog()

        Return SlistWindow.GetSelectedValue
    End Function
    Public Function Open(ByVal FB As LansaTix.WorkFrame.FormBase) As Boolean

        HelpSentence = New String(2) {"商品コードを入力して下さい。", "販売した商品のコードを入力します。", _
            "コードがわからない時は、［ 候補 ］ボタンをクリックして一覧を表示してから選択して下さい。"}

        Return True
    End Function

End Class

Public Class 商品名称 : Inherits SyveTec.InteractiveItem
    Public Function Open(ByVal FB As LansaTix.WorkFrame.FormBase) As Boolean

        HelpSentence = New String(1) {"商品名称を入力して下さい。", _
            "商品の名称を入力して下さい。いわゆる全角文字で 15 文字まで入力できます。"}

        Return True
    End Function

End Class

End Namespace
