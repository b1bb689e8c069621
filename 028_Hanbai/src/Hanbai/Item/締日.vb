' Closing-day field that takes its behaviour from the inherited date base class. It replaces only
' Open, which sets help text asking for a day from 1 to 30, or 99 for month-end closing.
Imports SyveTec
Namespace Hanbai.Item

    Public Class 締日
        Inherits SyveTec.Hinichi
        '2008/11/06 Namespace SyveTecより 
        ' 概要: 締日項目
        '-------------------------------------------------------------------------------
        ' 2001.05.03  項目定義
        ' 2004.06.12  内容を日付共通関数に移管
        '-------------------------------------------------------------------------------

        Public Overloads Function Open(ByVal FB As LansaTix.WorkFrame.FormBase) As Boolean
            Me.HelpSentence = New String() {"締日を入力して下さい。", _
                                            "請求締日を入力します。1 ～ 30 の日で指定して下さい。", _
                                            "但し、末日締の場合、99 を入力して下さい。"}

            Return True
        End Function

    End Class
End Namespace
