Option Explicit On 
Option Strict On

Imports SyveTec
Imports LansaTix.WorkFrame

Namespace TokMasterMntApp
    Friend Class TokMasterMntLclCommon
        Inherits CommonBase

        Friend Sub New(ByVal pm_fB As FormBase)
            MyBase.New(pm_fB)
        End Sub

    End Class

    Public Class TokMasterMnt
        Inherits Hanbai.HanbaiDataInputApp

        Public Function TokMasterMnt_従業員コード_Master(ByVal FB As FormBase) As Boolean
            ' Opens the employee master screen by its name. True is returned whatever the launch
            ' does.
            ExecuteFile(FB, "TanMasterMnt")
            Return True
        End Function

    End Class

    Public Class TokMasterMnt_得意先コード
        Inherits MainKeyItem

        Public Function TokMasterMnt_得意先コード_Response(ByVal FB As FormBase, ByVal Cd_Error As Integer) As Boolean
            Dim ii As Integer
            ii = Cd_Error
            ' Only the format error code gets the field-specific message, after which True is
            ' returned. Every other code goes to the base handler, and its result is returned.
            If ii = TOKCODE_FORMAT_ERROR Then
                Me.DisplayMessage(FB, "得意先コードは英字 1桁 + 数字 7桁で構成して下さい。")
            Else
                Return MyBase.Response(FB, Cd_Error)
            End If
            Return True
        End Function
        Public Const TOKCODE_FORMAT_ERROR As Integer = 10110

        Public Function TokMasterMnt_得意先コード_Slist(ByVal FB As FormBase, ByVal 得意先コード As String, ByVal ct_得意先コード As Control) As String
            Dim sl As AbstractSListBox2
            sl = MyBase.SlistObject(FB, ct_得意先コード)
            Return sl.GetSelectedAsString(8)
        End Function
        Public Function TokMasterMnt_得意先コード_Open(ByVal FB As FormBase) As Boolean
            ' Add and select modes each get their own help lines. The add text gives the code rule
            ' with an example.
            Me.AppendingHelpMessage = New String() { _
                    "得意先コードを入力して下さい。", _
                    "現在追加モードです。", _
                    "新しい得意先コードを入力して下さい。", _
                    "既に存在するデータと重複するコードを入力するとエラーになります。", _
                    "コードは英字 1 桁 + 数字 7 桁の組み合わせにしてください。（例： S0000001 ）"}
            Me.SelectingHelpMessage = New String() { _
                "得意先コードを入力して下さい。", _
                "現在選択モードです。", _
                "得意先コードを入力すると、該当するコードのデータを表示し、内容を編集することができるようになります。"}
            Return True
        End Function
        Public Function TokMasterMnt_得意先コード_Help(ByVal FB As FormBase) As Boolean
            Return MyBase.Help(FB)
        End Function
        Public Function TokMasterMnt_得意先コード_Prompt(ByVal fb As FormBase) As String
            Return MyBase.Prompt(fb)
        End Function

        ''' <summary>
        ''' Supplies the customer lookup list window for this key field.
        ''' </summary>
        Protected Overrides Function GetSlistWindow(ByVal FB As FormBase) As AbstractSListBox2
            Return New Hanbai.得意先コードSlist(FB)
        End Function

    End Class

End Namespace
