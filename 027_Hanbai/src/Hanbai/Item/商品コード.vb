' Holds the rules for the 商品コード item, backed by the 商品マスタ table through the form's Common object.
' OpenALcl has to run first to create the 商品マスタ accessor that Check queries. Check then returns 0
' when a row with the entered code exists and CODE_NOT_FOUND otherwise, and Response shows the
' matching status. SList requests an "SLIST" model through invokeCentral, and Central builds that
' model from every code and name in the table.
Imports LansaTix.WorkFrame
Namespace Hanbai.Item
Public Class 商品コード
    ''' <summary>商品マスタから読み出しができなかった場合</summary>
    Public Const CODE_NOT_FOUND As Integer = 1000

    '----------------------------------------------------------------------------
    ' ユーザー設定エリア
    ' エラーメッセージは以下に設定します｡
    '----------------------------------------------------------------------------
    Public Function Response(ByVal fB As FormBase, ByVal Cd_Error As Integer) As Boolean
        Select Case Cd_Error
            Case CODE_NOT_FOUND
                fB.StatusOut("商品コードが見つかりませんでした。", System.Windows.Media.Brushes.Red)
        End Select
        Return True

    End Function
    '----------------------------------------------------------------------------
    ' ユーザー設定エリア
    ' ドロップダウンListに出すアイテムを作成します｡ 
    '----------------------------------------------------------------------------
    Public Function SList(ByVal fB As FormBase, _
                      ByVal iB_商品コード As ItemBase, _
                      ByVal Ct_商品コード As System.Windows.Controls.Control) As String
        Dim 商品コードSlist As New SyveTec.SList.SimpleSListBox(fB, "商品コード", 40, 10)
        ' The invokeCentral result is cast straight to SimpleSListModel, so whatever answers
        ' "SLIST" has to return that type or Nothing.
        Dim 商品コードListモデル As Serializables.SList.SimpleSListModel = CType(iB_商品コード.invokeCentral("SLIST"), Serializables.SList.SimpleSListModel)
        商品コードSlist.SetItems(商品コードListモデル)
        商品コードSlist.SetTargetControl(Ct_商品コード)
        商品コードSlist.Owner = fB.myForm

        If True = 商品コードSlist.ShowDialog Then
            Dim key As Object = 商品コードSlist.GetSelectedKey
            ' A dialog confirmed without a selected key returns Nothing, the same as a cancel.
            If key Is Nothing Then
                Return Nothing
            Else
                Return CStr(key)
            End If
        Else
            Return Nothing
        End If
    End Function
    Public Function Help(ByVal fB As FormBase) As Boolean
        SyveTec.HelpDialog.SetTitle("項目ヘルプ: 商品コード")
        SyveTec.HelpDialog.Clear()
        SyveTec.HelpDialog.AddHeaderParagraph("商品コード")
        SyveTec.HelpDialog.AddParagraph("販売した商品のコードを入力します。")
        SyveTec.HelpDialog.AddParagraph("コードがわからない時は、［<Bold>候補</Bold>］ボタンをクリックして一覧を表示してから選択して下さい。")
        SyveTec.HelpDialog.ShowHelp(fB)
        Return True
    End Function

    Public Function Prompt(ByVal fB As FormBase) As String
        Return "商品コードを入力してください。"
    End Function
    Public Function Check(ByVal fB As FormBase, ByVal 商品コード As String) As Integer
        ' fB.getCommon has to return an object implementing Common, or CType throws. Its 商品マスタ has
        ' to be set by OpenALcl beforehand.
        Dim Ha As Common = CType(fB.getCommon, Common)
        Ha.商品マスタ.SetCondition(Data.商品マスタ.Ci_商品コード, 商品コード)
        ' A True result from FetchQuick means a row matches the condition, so the code counts as
        ' valid.
        If Ha.商品マスタ.FetchQuick Then Return 0
        Return CODE_NOT_FOUND
    End Function
    Public Function Central(ByVal fB As FormBase, ByVal Rm_Object As Object) As Object
        Dim Rl_Command As String = CStr(Rm_Object)

        Dim Ha As Common = CType(fB.getCommon, Common)

        ' Equals is case-sensitive, so only the exact command "SLIST" builds the list, and any
        ' other command returns Nothing.
        If Rl_Command.Equals("SLIST") Then
            Dim RlSql As String = "SELECT 商品コード,商品名称 FROM 商品マスタ"
            Dim RlQ As SyveTec.Data.RDBRowSet = Ha.Connection.ExecuteQuery(RlSql)
            Dim rc As New Serializables.SList.SimpleSListModel
            While RlQ.FetchNext
                Dim Rl_Key As String = RlQ.GetString(0)
                ' Each entry is keyed on the code and shows the code and name separated by a
                ' space. For example, code A1 with name Pen displays as "A1 Pen".
                Dim Rl_Disp As String = String.Concat(Rl_Key, " ", RlQ.GetString(1))
                rc.AddItem(Rl_Key, Rl_Disp)
            End While
            RlQ.Close()
            Return rc
        End If
        Return Nothing
    End Function

    Public Function OpenALcl(ByVal fB As FormBase) As Boolean
        Dim Ha As Common = CType(fB.getCommon, Common)

        Ha.商品マスタ = New Data.商品マスタ(Ha.Connection)

        Return True
    End Function

    ''' <summary>
    ''' This is the contract for the object that fB.getCommon returns. It supplies the connection
    ''' and holds the 商品マスタ accessor, which OpenALcl assigns and Check reuses.
    ''' </summary>
    Public Interface Common
        Property 商品マスタ As Data.商品マスタ
        ReadOnly Property Connection As SyveTec.Data.RDBConnection
    End Interface

End Class
End Namespace
