' Sets only the help text for the tax-name field, asking for a display name that describes the tax
' and its rate.
Imports SyveTec
Imports LansaTix.WorkFrame

Namespace Hanbai.Item

    '*
    '* 消費税率マスタメンテの、消費税名仮想Ruleを提供する。
    Public Class 税率名称
        Inherits SyveTec.InteractiveItem

        Public Function Open(ByVal FB As FormBase) As Boolean
            Me.HelpSentence = _
            New String() {"消費税名を入力して下さい。", _
                          "消費税の内容と税率を説明する表示名を入力します。" _
            }
            Return True
        End Function


    End Class
End Namespace
