''' <summary>
''' Shows confirmation prompts for a form's database actions by overriding the base message library.
''' For the append, add-mode, delete and update codes it shows an OK/Cancel box and returns True
''' unless the user picks OK, in which case it returns False. The end code returns False on menu
''' forms, and any other code goes to the base class.
''' </summary>
Friend Class HanbaiMsgLib
    Inherits Ae_MsgL0

    Private Shared NewLine As String = System.Environment.NewLine

    Friend Sub New(ByVal pm_fB As LansaTix.WorkFrame.FormBase)
        MyBase.New(pm_fB)

    End Sub

    Friend Overrides Function AE_MsgLibrary(ByVal fB As LansaTix.WorkFrame.FormBase, _
                                   ByVal pm_MsgCode As String, _
                                   ByVal pm_AdditionalMsg As String) As Boolean
        ' pm_MsgCode must not be Nothing, because ToUpper is called on it; upper-casing makes the
        ' match case-insensitive, so "append" selects the same branch as "APPEND".
        Select Case pm_MsgCode.ToUpper
            Case "APPEND"  ' データをデータベースに新規登録。
                ' The form is cast to FormLocalOrOp to reach its MsgBox, so any other FormBase
                ' type throws InvalidCastException here.
                If CType(fB, LansaTix.WorkFrame.FormLocalOrOp).MsgBox(fB.myForm, _
                                   "データを確定してデータベースに新規登録します。" _
                                  , MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Information Or MsgBoxStyle.OkCancel _
                                  , fB.MyTitle) <> MsgBoxResult.Ok Then

                    ' Any result other than OK, such as Cancel or closing the box, returns True;
                    ' OK falls through to the final Return False.
                    Return True
                End If
            Case "APPENDC"   ' 同上
                ' Unlike the other three prompts, this one has no DefaultButton2, so OK keeps the
                ' initial focus.
                If CType(fB, LansaTix.WorkFrame.FormLocalOrOp).MsgBox(fB.myForm, _
                                   "追加モードに移行します。" _
                                  , MsgBoxStyle.Information Or MsgBoxStyle.OkCancel _
                                  , fB.MyTitle) <> MsgBoxResult.Ok Then

                    Return True
                End If
            Case "DELETECM"   ' データをデータベースから削除。
                ' DefaultButton2 puts the focus on Cancel, as for insert and update.
                If CType(fB, LansaTix.WorkFrame.FormLocalOrOp).MsgBox(fB.myForm, _
                                 "表示中のデータをデータベースから削除します。" _
                                , MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Information Or MsgBoxStyle.OkCancel _
                                , fB.MyTitle) <> MsgBoxResult.Ok Then
                    Return True
                End If
            Case "UPDATE"   ' データベースを更新。
                If CType(fB, LansaTix.WorkFrame.FormLocalOrOp).MsgBox(fB.myForm, _
                                 "データを確定してデータベースを更新します。" _
                                , MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Information Or MsgBoxStyle.OkCancel _
                                , fB.MyTitle) <> MsgBoxResult.Ok Then
                    Return True
                End If
            Case "ENDCM"
                ' The form name is lower-cased first, so a form named "Fr_AppMenu01" also returns
                ' False without reaching the base-class handling.
                If fB.myForm.Name.ToLower.StartsWith("fr_appmenu") Then
                    Return False
                End If
                Return MyBase.AE_MsgLibrary(fB, pm_MsgCode, pm_AdditionalMsg)

            Case Else
                Return MyBase.AE_MsgLibrary(fB, pm_MsgCode, pm_AdditionalMsg)
        End Select
        ' Reached only after the user pressed OK in one of the four prompt cases.
        Return False

    End Function

End Class
