' Closing-day item built on the base day item. Open supplies help text asking for days 1 to 30,
' with 99 meaning month-end closing, and Derived reads the closing day stored on the customer.
Imports System
Imports SyveTec
Imports LansaTix.WorkFrame

Namespace Hanbai.Item
Public Class 締日
    Inherits SyveTec.Hinichi


#Region "ヘルプメッセージ"
    Public Overloads Function Open(ByVal FB As FormBase) As Boolean

        HelpSentence = New String(2) {"締日を入力して下さい。", _
                                      "請求締日を入力します。1 ～ 30 の日で指定して下さい。", _
                                      "但し、末日締の場合、99 を入力して下さい。"}

        Return True
    End Function
#End Region

    ''' <summary>
    ''' The 締日 stored on the customer, or Nothing when the code matches no customer.
    ''' </summary>
    Public Function Derived(ByVal FB As LansaTix.WorkFrame.FormBase, ByVal 得意先コード As String) As WrpInteger
        ' The form's common object must implement the nested Common interface or this cast fails;
        ' an unknown customer code returns Nothing.
        Dim commonS As Common = CType(FB.getCommon, Common)
        If commonS.得意先マスタ.FetchQuick(得意先コード) = False Then
            Return Nothing
        End If
        Return commonS.得意先マスタ.Data.Get締日
    End Function

    Public Interface Common
        ReadOnly Property 得意先マスタ() As 得意先マスタ
    End Interface

End Class

End Namespace
