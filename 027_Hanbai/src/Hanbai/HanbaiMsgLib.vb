' Overrides the framework's message handling for this project. AE_MsgLibrary turns a message code
' into one of three things: a confirmation dialog, a warning dialog or a status-line message.
' Codes it does not list go to the base class. AE_MsgBox stands in for the VB MsgBox call. It
' unpacks a combined MsgBoxStyle value into the separate button, icon, default-button and option
' values a WPF MessageBox takes, shows the box over fB.myForm, and converts the WPF result back to
' MsgBoxResult.
Imports System.Windows.Forms
Imports LansaTix.WorkFrame

Namespace Hanbai
''' <summary>
''' MsgLib モジュールはプロジェクト固有のメッセージを処理するためにオーバーライドします。
''' </summary>
Friend Class HanbaiMsgLib
    Inherits Ae_MsgL0

    Private Shared NewLine As String = System.Environment.NewLine

    '''=========================================================================================
    ''' <summary>このクラスのコンストラクタ。</summary>
    ''' <param name="pm_fB">この MsgLib の属する FormBase オブジェクト</param>
    '''=========================================================================================
    Friend Sub New(ByVal pm_fB As FormBase)
        MyBase.New(pm_fB)
    End Sub

    '''=========================================================================================
    ''' <summary>
    ''' メッセージ表示処理をサブクラスで実行するために用意されています。</summary>
    ''' <param name="fB">制御元のフォームの FormBase を渡します。</param>
    ''' <param name="pm_MsgCode">プロジェクト内で表示メッセージを管理するためのキーを文字列で指定します。</param>
    ''' <param name="pm_AdditionalMsg">MsgBox などでメッセージを動的に変化させたい時に使います。</param>
    ''' <returns>メッセージ表示処理で実際に処理をした場合はTrue、それ以外の場合は Falseが返ります。</returns>
    '''=========================================================================================
    Friend Overrides Function AE_MsgLibrary(ByVal fB As FormBase _
                                          , ByVal pm_MsgCode As String _
                                          , ByVal pm_AdditionalMsg As String) As Boolean

        ' Codes are compared upper-cased, so "append" and "APPEND" reach the same case, and the
        ' code must not be Nothing. In the confirmation cases, True is returned directly only when
        ' the user leaves the dialog without choosing OK. When OK is chosen, and in every
        ' informational case, control falls through to Return False.
        Select Case pm_MsgCode.ToUpper
            Case "APPEND"
                ' DefaultButton2 preselects Cancel, so pressing Enter alone does not commit the
                ' new record.
                If fB.MsgBox(fB.myWin32Window, "データを確定してデータベースに新規登録します。", MsgBoxStyle.OkCancel + MsgBoxStyle.Information + MsgBoxStyle.DefaultButton2, fB.MyTitle) <> MsgBoxResult.Ok Then
                    Return True
                End If

            Case "APPENDC"
                If fB.MsgBox(fB.myWin32Window, "追加モードに移行します。(一部のデータを入力していても､ なかったものとみなされます。)", MsgBoxStyle.OkCancel + MsgBoxStyle.Information, fB.MyTitle) <> MsgBoxResult.Ok Then
                    Return True
                End If

            Case "DELETECM"
                If fB.MsgBox(fB.myWin32Window, "表示中のデータをデータベースから削除します。", MsgBoxStyle.OkCancel + MsgBoxStyle.Information, fB.MyTitle) <> MsgBoxResult.Ok Then
                    Return True
                End If

            Case "UPDATE"
                ' As with APPEND, Cancel is preselected before the update is committed.
                If fB.MsgBox(fB.myWin32Window, "データを確定してデータベースを更新します。", MsgBoxStyle.OkCancel + MsgBoxStyle.Information + MsgBoxStyle.DefaultButton2, fB.MyTitle) <> MsgBoxResult.Ok Then
                    Return True
                End If

            Case "ENDCM"
                ' The form name is compared lower-cased. Forms whose name starts with fr_appmenu
                ' skip the end confirmation and get False, while every other form gets the base
                ' class's ENDCM handling and result.
                If fB.myForm.Name.ToLower.StartsWith("fr_appmenu") Then
                    Return False
                End If
                Return MyBase.AE_MsgLibrary(fB, pm_MsgCode, pm_AdditionalMsg)

            Case "COMPLETEC"
                ' This case only informs, with OK as the sole button, so the result is not
                ' examined and the case ends in Return False.
                AE_Beep()
                Dim msg As String = "入力の必要な項目が残っています。" & vbNewLine _
                                  & "または､ エラーの項目か入力途中の項目が残っています。" & vbNewLine _
                                  & "入力を完結させてください。"
                fB.MessageBoxShow(fB.myForm, msg, fB.MyTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            Case "CURSOR"
                Dim msg As String = _
                  "この上に空白の明細行があるので､ ここにデータを入力することはできません。" & vbNewLine _
                & "カーソルを元の位置に戻します。"
                fB.MessageBoxShow(fB.myForm, msg, fB.MyTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            Case "ENDCK"
                ' A CloseCode of 11 suppresses the warning and yields False. Any other code asks
                ' the user, and Cancel returns True.
                If fB.CloseCode <> 11 Then
                    If fB.MessageBoxShow(fB.myForm, "終了すると､ 入力途中のデータが有効になりません。", fB.MyTitle, MessageBoxButtons.OKCancel, MessageBoxIcon.Error) <> System.Windows.Forms.DialogResult.OK Then
                        Return True
                    End If
                End If

            Case "HEADCOMPLETEC"
                AE_Beep()
                ' This message goes to the status line in COLOR_ErrorStatus instead of a dialog.
                ' There is nothing to confirm, so False follows.
                fB.StatusOut("ヘッド部の入力を完結させてください。", COLOR_ErrorStatus)

            Case "INACTIVEDE"
                Dim msg = "ここにデータを入力することはできません。" & vbNewLine _
                        & "矢印キー､ またはマウス､ シフト + Tab キーでカーソルを上に移動してください。"
                fB.MessageBoxShow(fB.myForm, msg, fB.MyTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            Case "INDICATE"
                If fB.MessageBoxShow(fB.myForm, "表示モードに変更してよいですか？ (一部のデータを入力していても､ なかったものとみなされます。)", fB.MyTitle, MessageBoxButtons.OKCancel, MessageBoxIcon.Information) <> System.Windows.Forms.DialogResult.OK Then
                    Return True
                End If

            Case "OUTPUTONLY"
                Dim msg = "この項目は出力専用ですから､ データを入力することはできません。" & vbNewLine _
                        & "矢印キー､ またはマウス､ Tab キーでカーソルを移動してください。"
                fB.MessageBoxShow(fB.myForm, msg, fB.MyTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            Case "PRECHECK1"
                ' PRECHECK1 and PRECHECK2 also write only to the status line and end in False.
                fB.StatusOut("この項目には入力が必要です。", COLOR_ErrorStatus)

            Case "PRECHECK2"
                fB.StatusOut("この項目には左端から右端まで文字を入力してください。", COLOR_ErrorStatus)

            Case "SELECTCM"
                If fB.MessageBoxShow(fB.myForm, "選択モードに変更してよいですか？ (一部のデータを入力していても､ なかったものとみなされます。)", fB.MyTitle, MessageBoxButtons.OKCancel, MessageBoxIcon.Information) <> System.Windows.Forms.DialogResult.OK Then
                    Return True
                End If

            Case "UPDATE2"
                ' Unlike the other MessageBoxShow confirmations, this one passes Button2, so
                ' Cancel is preselected when nothing has been entered.
                If fB.MessageBoxShow(fB.myForm, "何も入力されていませんが､ 伝票を更新しますか？", fB.MyTitle, MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> System.Windows.Forms.DialogResult.OK Then
                    Return True
                End If

            Case "UPDATEC"
                If fB.MessageBoxShow(fB.myForm, "更新モードに変更してよいですか？ (一部のデータを入力していても､ なかったものとみなされます。)", fB.MyTitle, MessageBoxButtons.OKCancel, MessageBoxIcon.Information) <> System.Windows.Forms.DialogResult.OK Then
                    Return True
                End If
            Case Else
                ' Unlisted codes return whatever the base class's handling returns.
                Return MyBase.AE_MsgLibrary(fB, pm_MsgCode, pm_AdditionalMsg)

        End Select
        Return False

    End Function

    '''=========================================================================================
    ''' <summary>
    ''' MsgBox関数の代わりに使用する関数。関数プロトタイプは MsgBox関数と互換です｡</summary>
    ''' <param name="pm_owner">オーナーウインドウを識別する System.Windows.Forms.IWin32Window型のオブジェクト。</param>
    ''' <param name="ps_Message">メッセージ文字列。MsgBoxの上部に表示されます。</param>
    ''' <param name="pm_MsgStyle">ボタン、ウインドウタイトルのスタイル指定値の合計値。下記、定数シンボルのORで指定します。</param>
    ''' <param name="ps_MsgTitle">メッセージボックスのウインドウタイトル文字列。</param>
    '''=========================================================================================
    Friend Overrides Function AE_MsgBox(ByVal pm_owner As System.Windows.Forms.IWin32Window _
                                      , ByVal ps_Message As String _
                                      , ByVal pm_MsgStyle As MsgBoxStyle _
                                      , ByVal ps_MsgTitle As String _
                                      , ByVal pm_auxiliary As Object) As MsgBoxResult

        Dim button As System.Windows.MessageBoxButton
        Dim defaultButton As System.Windows.MessageBoxResult
        Dim icon As System.Windows.MessageBoxImage
        Dim options As System.Windows.MessageBoxOptions

        ' The masks split the packed style value. Bits 0-3 choose the buttons, bits 4-7 the icon,
        ' bits 8-10 the default button, and bits 11-29 are passed on unchanged as options.
        Const msgbox_button_mask As Integer = &HF
        Const msgbox_icon_mask As Integer = &HF0
        Const msgbox_defaultbtn_mask As Integer = &H700
        Const msgbox_options As Integer = &H3FFFF800

        Dim i As Integer
        Dim style As Integer = pm_MsgStyle

        ' These casts rely on MsgBoxStyle numbers matching the WPF enum values. For example,
        ' OkCancel + Information + DefaultButton2 = &H141 gives button 1 (OKCancel), icon &H40
        ' (Information) and i = &H100.
        button = CType(style And msgbox_button_mask, System.Windows.MessageBoxButton)
        icon = CType(style And msgbox_icon_mask, System.Windows.MessageBoxImage)
        i = style And msgbox_defaultbtn_mask
        options = CType(style And msgbox_options, System.Windows.MessageBoxOptions)
        ' OK is the fallback default. It is replaced only for OKCancel, YesNo and YesNoCancel, and
        ' only when i names a button in that set. Continuing the example, OKCancel with i = &H100
        ' selects Cancel, whereas OKCancel with &H200 keeps OK.
        defaultButton = System.Windows.MessageBoxResult.OK
        If button = System.Windows.MessageBoxButton.OKCancel Then
            If i = &H100 Then
                defaultButton = System.Windows.MessageBoxResult.Cancel
            End If
        ElseIf button = System.Windows.MessageBoxButton.YesNo Then
            If i = 0 Then
                defaultButton = System.Windows.MessageBoxResult.Yes
            ElseIf i = &H100 Then
                defaultButton = System.Windows.MessageBoxResult.No
            End If
        ElseIf button = System.Windows.MessageBoxButton.YesNoCancel Then
            If i = 0 Then
                defaultButton = System.Windows.MessageBoxResult.Yes
            ElseIf i = &H100 Then
                defaultButton = System.Windows.MessageBoxResult.No
            ElseIf i = &H200 Then
                defaultButton = System.Windows.MessageBoxResult.Cancel
            End If
        End If
        ' The cast back works because MsgBoxResult uses the same numbers for OK, Cancel, Yes and
        ' No (1, 2, 6, 7).
        Return CType(Windows.MessageBox.Show(fB.myForm, ps_Message, ps_MsgTitle, button, icon, defaultButton, options), MsgBoxResult)


    End Function

End Class
End Namespace
