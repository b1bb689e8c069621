Imports System
Imports SyveTec
Imports LansaTix.WorkFrame

Namespace Hanbai.Item
Public Class 締日
    Inherits SyveTec.Hinichi


#Region "ヘルプメッセージ"
    ''' <summary>
    ''' Only help text is set; it states 1 to 30, or 99 for month-end closing.
    ''' </summary>
    Public Overloads Function Open(ByVal FB As FormBase) As Boolean

        HelpSentence = New String(2) {"締日を入力して下さい。", _
                                      "請求締日を入力します。1 ～ 30 の日で指定して下さい。", _
                                      "但し、末日締の場合、99 を入力して下さい。"}

        Return True
    End Function
#End Region

End Class

End Namespace
