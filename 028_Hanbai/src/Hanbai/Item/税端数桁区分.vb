' Checks and helps enter the digit at which tax fractions are rounded: 1 for units of 1 yen, 2 for
' 10 yen, 3 for 100 yen. CheckLC gives 0 or WRONG_TAX_HASU_KETA, which Response turns into a
' message. Slist shows a reused three-entry pick list and returns the choice, and Open sets the
' help text. 税端数桁区分名称 maps a code back to a label using the same constants.
Imports SyveTec
Imports LansaTix.WorkFrame
Namespace Hanbai.Item

    Public Class 税端数桁区分
        Inherits SyveTec.InteractiveItem

        ' 概要: 端数桁区分は、一旦、1:1円単位、2:10円単位、3:100円単位、とする。
        '       名称を入力する項目で 1円単位/10円単位/100円単位　と表示する。
        '-------------------------------------------------------------------------------
        ' 2000.05.22  VS2005 コメント追加。

        Public Const WRONG_TAX_HASU_KETA As Integer = 10020
        Public Const 一円単位 As Integer = 1, 十円単位 As Integer = 2, 百円単位 As Integer = 3

        ''' <summary>
        ''' Built on the first Slist call and reused after that, so the entries are not added twice.
        ''' </summary>
        Private SlistWindow As SyveTec.FixedSListBox2

#Region "税端数桁区分の項目自動処理"
        Public Function CheckLC(ByVal 税端数桁区分 As LansaTix.WorkFrame.WrpInteger) As Integer

            ' Nothing passes with 0, so an empty field is not reported here.
            If 税端数桁区分 Is Nothing Then Return 0

            'ローカルチェック項目
            If 税端数桁区分.IntegerV = 一円単位 OrElse _
               税端数桁区分.IntegerV = 十円単位 OrElse _
               税端数桁区分.IntegerV = 百円単位 Then
                Return 0
            Else
                ' For example 0 or 4 matches none of the three constants and ends here.
                Return WRONG_TAX_HASU_KETA
            End If
        End Function

        Public Function Response(ByVal FB As FormBase, ByVal Cd_Error As Integer) As Boolean

            Select Case Cd_Error
                Case WRONG_TAX_HASU_KETA
                    Me.DisplayMessage(FB, "消費税端数処理桁が正しくありません。")
            End Select
            ' Always True; other codes show nothing.
            Return True
        End Function

#End Region
#Region "表示灯の menber"


        Public Function Slist(ByVal FB As FormBase, ByVal CT_税端数桁区分 As System.Windows.Forms.Control) _
                 As WrpInteger
            If SlistWindow Is Nothing Then
                SlistWindow = New SyveTec.FixedSListBox2(FB, "端数桁", 4, 3)
                ' The list and help text word the choices as amounts below 1, 10 and 100 yen,
                ' while 税端数桁区分名称 labels the same codes as units of 1, 10 and 100 yen.
                SlistWindow.AddItem(一円単位.ToString & " 1円未満")
                SlistWindow.AddItem(十円単位.ToString & " 10円未満")
                SlistWindow.AddItem(百円単位.ToString & " 100円未満")
            End If
            SlistWindow.SetTargetControl(CT_税端数桁区分)
            ' The dialog is shown with the form's own window as its owner.
            SlistWindow.ShowDialog(FB.myForm)
            Return SlistWindow.GetSelectedAsInteger(1)
        End Function


        Public Function Open(ByVal FB As FormBase) As Boolean
            Me.HelpSentence = _
                 New String() {"消費税端数桁区分を入力して下さい。", _
                               "消費税計算するときに端数を丸める桁位置を指定します。",
                               "", _
                               "    * " & 一円単位.ToString & " : 1円未満", _
                               "    * " & 十円単位.ToString & " : 10円未満", _
                               "    * " & 百円単位.ToString & " : 100円未満 " _
                 }
            Return True
        End Function

#End Region

    End Class
    '*
    '* 消費税率マスタメンテの消費税端数桁区分しょりRuleは返す。
    Public Class 税端数桁区分名称
        Public Function DerivedLC(ByVal 税端数桁区分 As Integer) As String

            ' For example 2 gives 10円単位, and any code outside 1 to 3 gives an empty string.
            Select Case 税端数桁区分
                Case Hanbai.Item.税端数桁区分.一円単位
                    Return "1円単位"
                Case Hanbai.Item.税端数桁区分.十円単位
                    Return "10円単位"
                Case Hanbai.Item.税端数桁区分.百円単位
                    Return "100円単位"
                Case Else
                    Return String.Empty
            End Select

        End Function
    End Class

End Namespace
