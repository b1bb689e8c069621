' Telephone-number item that only adds help text, noting that the hyphen is the sole allowed
' separator; it does no validation of its own.
Imports System
Imports SyveTec
Imports LansaTix.WorkFrame

Namespace Hanbai.Item
Public Class 電話番号
    Inherits InteractiveItem

#Region "ヘルプメッセージ"
    Public Overloads Function Open(ByVal FB As FormBase) As Boolean

        HelpSentence = New String(2) {"電話番号を入力して下さい。", "電話番号を入力して下さい。", "区切り文字にはハイフン（-）のみ使用できます。"}
        Return True
    End Function
#End Region

End Class
End Namespace
