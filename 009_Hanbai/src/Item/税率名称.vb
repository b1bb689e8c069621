' Handles the tax-name field: it sets the help text and derives the display name by looking the
' tax code up in the form's tax-rate master.
Namespace Item
    Public Class 税率名称
        Inherits SyveTec.InteractiveItem

        Public Function Open(ByVal FB As LansaTix.WorkFrame.FormBase) As Boolean
            Me.HelpSentence = New String() {"消費税名を入力して下さい。", _
                        "消費税の内容と税率を説明する表示名を入力します。"}
            Return True
        End Function

        Public Function Derived(ByVal fb As LansaTix.WorkFrame.FormBase, _
                                ByVal 税率コード As LansaTix.WorkFrame.WrpInteger) As String
            Dim commonS As Common = CType(fb.getCommon, Common)
            ' An empty code, or one the master cannot fetch, yields Nothing, so no name is shown.
            If 税率コード Is Nothing Then
                Return Nothing
            End If
            If commonS.税率マスタ.FetchQuick(税率コード) = False Then
                Return Nothing
            End If
            Return commonS.税率マスタ.Data.Get税率名称
        End Function

        Public Interface Common
            ReadOnly Property 税率マスタ() As 税率マスタ
        End Interface
    End Class
End Namespace
