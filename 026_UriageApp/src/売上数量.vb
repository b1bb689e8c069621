''' <summary>
''' Only its help text is its own; the rest comes from InteractiveItem.
''' </summary>
Public Class 売上数量
    Inherits SyveTec.InteractiveItem

    Public Function Open(ByVal FB As LansaTix.WorkFrame.FormBase) As Boolean
        Me.HelpSentence = New String() {"売上数量を入力して下さい。", _
                                        "売上単価と掛け合わせた値が売上金額になります。"}
        Return True
    End Function

End Class
