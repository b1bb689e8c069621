' Shows a confirmation dialog for each known message code before data is added, deleted or
' updated, and tells the caller whether to go on. The return value is the only signal: True means
' the user cancelled and the caller must stop, and False means it may go on. Codes that are not
' handled here, and the end-confirmation code on forms other than the application menu, are passed
' to the base Ae_MsgL0 implementation.
Namespace Hanbai
    Friend Class HanbaiMsgLib
        Inherits Ae_MsgL0

        Private Shared NewLine As String = System.Environment.NewLine

        Friend Sub New(ByVal pm_fB As LansaTix.WorkFrame.FormBase)
            MyBase.New(pm_fB)
        End Sub
        ''' <summary>
        ''' ファイル更新時のメッセージを定義します。
        ''' </summary>
        ''' <param name="fB">フォームベース</param>
        ''' <param name="pm_MsgCode">メッセージコード</param>
        ''' <param name="pm_AdditionalMsg">メッセージへの追加文字列</param>
        ''' <returns>True==処理中止メッセージ、False==処理続行メッセージ</returns>

        Friend Overrides Function AE_MsgLibrary(ByVal fB As LansaTix.WorkFrame.FormBase, _
                                                ByVal pm_MsgCode As String, _
                                                ByVal pm_AdditionalMsg As String) As Boolean
            ' Codes are upper-cased before matching, so "append" and "Append" both hit the APPEND
            ' case; a Nothing code would throw a NullReferenceException here.
            Select Case pm_MsgCode.ToUpper
                Case "APPEND"
                    ' 追加行データを確定してデータベースを更新します。
                    If fB.MsgBox(fB.myForm, "データを確定してデータベースに新規登録します。", MsgBoxStyle.Information Or MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, fB.MyTitle) = MsgBoxResult.Ok Then
                        ' そのまま処理を続行（呼び出し元で処理する）
                    Else
                        ' Only Cancel returns early; OK falls out of the Select to the final
                        ' Return False.
                        Return True
                    End If

                Case "APPENDC"
                    ' 追加モードに移行します。
                    If fB.MsgBox(fB.myForm, "追加モードに移行します。", MsgBoxStyle.Information Or MsgBoxStyle.OkCancel, fB.MyTitle) = MsgBoxResult.Ok Then
                        ' 追加モードに移行する
                    Else
                        Return True
                    End If

                Case "DELETECM"
                    ' Unlike APPEND and UPDATE, there is no DefaultButton2 here, so OK is the
                    ' default button even for a delete.
                    If fB.MsgBox(fB.myForm, "表示中のデータをデータベースから削除します。", MsgBoxStyle.Information Or MsgBoxStyle.OkCancel, fB.MyTitle) = MsgBoxResult.Ok Then
                        ' そのまま処理を続行（呼び出し元で処理する)
                    Else
                        Return True
                    End If

                Case "UPDATE"
                    ' データベース更新処理
                    If fB.MsgBox(fB.myForm, "データを確定してデータベースを更新します。", MsgBoxStyle.Information Or MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, fB.MyTitle) = MsgBoxResult.Ok Then
                        ' そのまま処理を続行（呼び出し元で処理する)
                    Else
                        Return True ' 処理中止
                    End If

                Case "ENDCM"
                    ' The form name is lower-cased, so a form named "Fr_AppMenu" also matches;
                    ' that form skips the base end-confirmation and always continues.
                    If fB.myForm.Name.ToLower.StartsWith("fr_appmenu") Then
                        Return False
                    End If
                    Return MyBase.AE_MsgLibrary(fB, pm_MsgCode, pm_AdditionalMsg)

                Case Else
                    Return MyBase.AE_MsgLibrary(fB, pm_MsgCode, pm_AdditionalMsg)

            End Select

            ' Reached only when the user chose OK for APPEND, APPENDC, DELETECM or UPDATE.
            Return False
        End Function


    End Class
End Namespace
