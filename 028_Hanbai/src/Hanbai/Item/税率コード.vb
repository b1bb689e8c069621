' Handles entry of a tax code: Response shows the message for TAX_CODE_NOT_FOUND, Slist opens a
' dedicated selection window and returns the picked code, and Open sets the help text. Unlike the
' other coded items, it has no CheckLC of its own.
Imports SyveTec
Imports LansaTix.WorkFrame
Namespace Hanbai.Item

    Public Class 税率コード
        Inherits SyveTec.InteractiveItem

        Public Const TAX_CODE_NOT_FOUND As Integer = 1040
        ''' <summary>
        ''' Kept between Slist calls: constructed on the first one and updated on later ones.
        ''' </summary>
        Private SlistWindow As 税率コードSlist

#Region "ユーザーコントロールの応答処理"
        Public Function Response(ByVal FB As FormBase, ByVal Cd_Error As Integer) As Boolean

            Select Case Cd_Error
                Case TAX_CODE_NOT_FOUND
                    Me.DisplayMessage(FB, "消費税コードが見つかりませんでした。")
            End Select

            ' Always True, whatever the code.
            Return True
        End Function

#End Region
#Region "表示灯の menber"

        '
        ' * <param name="FB">アプリケーションの、フォーム管理オブジェクト。</param>
        ' * <param name="CT_税率コード">表示灯の結果を設定する、TextBoxコントロール。</param>
        ' * <returns>選択された消費税コード値。</returns>
        ' 
        Public Function Slist(ByVal FB As FormBase, ByVal CT_税率コード As System.Windows.Forms.Control) _
                                                                                     As WrpInteger
            If Me.SlistWindow Is Nothing Then
                Me.SlistWindow = New 税率コードSlist(FB)
            Else
                ' A window that already exists is given the current form through UpdateList
                ' instead of being constructed again.
                Me.SlistWindow.UpdateList(FB)
            End If
            Me.SlistWindow.SetTargetControl(CT_税率コード)
            Me.SlistWindow.ShowDialog()
            ' The selected value is cast with CType, so it has to be a WrpInteger or Nothing.
            Return CType(Me.SlistWindow.GetSelectedValue(), WrpInteger)
        End Function

        '
        ' *  モジュール項目説明
        ' * <param name="FB">モジュールを表示するフォーム</param>
        ' * <returns>True 終了。False 項目を抜けない。</returns>
        Public Function Open(ByVal FB As FormBase) As Boolean

            Me.HelpSentence = _
            New String() {"消費税コードを入力して下さい。", _
                          "消費税の扱いを決定するコードを入力します。", _
                          "", _
                          "    * 1 : 外税　5 %", _
                          "    * 2 : 外税　3 %", _
                          "    * 3 : 内税", _
                          "    * 4 : 非課税 " _
            }
            Return True

        End Function
#End Region
    End Class

End Namespace
