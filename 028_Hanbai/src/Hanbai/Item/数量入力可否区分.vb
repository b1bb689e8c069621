' Checks and helps enter a code that says whether a quantity may be entered, where 1 means allowed
' and 2 means not allowed. CheckLC turns the entered value into an error code, and Response shows
' the message for that code, so Response is meant to receive what CheckLC returned. Slist offers
' the two choices in a pick list and returns the chosen code. Open fills the help text shown for
' the field.
Imports SyveTec
Imports LansaTix.WorkFrame
Namespace Hanbai.Item

    Public Class 数量入力可否区分
        Inherits SyveTec.InteractiveItem

        ' 概要: 数量入力可否区分は、一旦、1:可、2:否、とする。
        '       名称を入力する項目で 可/否と表示する。
        '-------------------------------------------------------------------------------
        ' 2000.05.22  VS2005 コメント追加。

        Public Const WRONG_COUNTABLE As Integer = 30010
        Public Const 可 As Integer = 1
        Public Const 否 As Integer = 2

        ''' <summary>
        ''' Created on the first Slist call and then kept, so its two entries are added only once
        ''' however often the list is opened.
        ''' </summary>
        Private SlistWindow As SyveTec.FixedSListBox2

#Region "数量入力可否区分の項目自動処理"
        Public Function CheckLC(ByVal 数量入力可否区分 As LansaTix.WorkFrame.WrpInteger) As Integer
            ' An empty field passes with 0, meaning no error, so a missing value is not reported
            ' by this check.
            If 数量入力可否区分 Is Nothing Then Return 0
            'ローカルチェック項目
            Select Case 数量入力可否区分.IntegerV
                ' These literals equal 可 and 否; any other value, for example 3 or 0, falls to Case
                ' Else and yields WRONG_COUNTABLE.
                Case 1, 2
                    Return 0
                Case Else
                    Return WRONG_COUNTABLE
            End Select
        End Function

        Public Function Response(ByVal FB As FormBase, ByVal Cd_Error As Integer) As Boolean

            Select Case Cd_Error
                Case WRONG_COUNTABLE
                    Me.DisplayMessage(FB, "数量入力可否は " & 1.ToString & "（可）か " & 2.ToString & "（否)を指定してください。")
            End Select

            ' Returns True for every code, and codes it does not know show no message.
            Return True
        End Function

#End Region
#Region "表示灯の menber"


        Public Function Slist(ByVal FB As FormBase, ByVal CT_数量入力可否区分 As System.Windows.Forms.Control) As WrpInteger

            If SlistWindow Is Nothing Then
                SlistWindow = New SyveTec.FixedSListBox2(FB, "可否", 2, 2)
                SlistWindow.AddItem(1.ToString & " 可")
                SlistWindow.AddItem(2.ToString & " 否")
            End If
            SlistWindow.SetTargetControl(CT_数量入力可否区分)
            SlistWindow.ShowDialog(FB.myForm)
            Return SlistWindow.GetSelectedAsInteger(1)

        End Function


        Public Function Open(ByVal FB As FormBase) As Boolean
            Me.HelpSentence = New String() {"数量入力可否を入力して下さい。", _
                                            "売上時に数量を指定して金額を算出するタイプの商品であるかどうかを指定します。", _
                                            " * " & 1.ToString & " : 可（数量を入力できる）", _
                                            " * " & 2.ToString & " : 否（数量を入力しない） " _
                                            }
            Return True
        End Function

#End Region

    End Class

End Namespace
