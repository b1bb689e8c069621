Imports SyveTec

Namespace Global.Hanbai
Friend Class HanbaiMsgLib : Inherits Ae_MsgL0

    Shared NewLine As String = System.Environment.NewLine

    Friend Sub New(ByVal pm_fB As LansaTix.WorkFrame.FormBase)
        MyBase.New(pm_fB)
    End Sub

    Friend Overrides Sub AE_StartUp(ByVal fB As LansaTix.WorkFrame.FormBase)
        ServerURL = SyveTec.ServerInfo.GetRemotingServerURL
        ' With no configured URL, a local test address is used, so startup never continues with an
        ' empty URL.
        If ServerURL Is Nothing OrElse ServerURL.Length = 0 Then
            'テスト用の初期値を入力
            ServerURL = "http://localhost:8080/REMOTING"
        End If

        '通信に使用するコンポーネントの配置先アセンブリの指定
        Ae_MsgL0.CommunicatorAssemblyName = "LansaTix.Remoting"
        Dim DIApp As SyveTec.DataInputApp = CType(fB.myFormHook, DataInputApp)
        ' The URL is set on both the shared field and DataInputApp before base startup runs, so
        ' both hold the same address from the start.
        DIApp.SetServerURL(Ae_MsgL0.ServerURL)

        MyBase.AE_StartUp(fB)
    End Sub

    Friend Overrides Function AE_Log(ByVal fB As LansaTix.WorkFrame.FormBase, ByVal pm_LogCode As Integer _
                                     , ByVal pm_ex As System.Exception, ByVal pm_LogMsg As String) As Integer
        'Webサーバに接続できないなどHTTPプロトコル上の例外が発生した際に、httpエラーの詳細を表示します。
        '正常動作時や、他の種類の例外が発生したときは、全てAe_MsgL0のメッセージ表示機能を使用します。
        If TypeOf pm_ex Is System.Net.WebException Then

            Dim mg_sbMsg As New System.Text.StringBuilder

            Dim mg_curException As Exception = pm_ex
            ' Walks the InnerException chain from outermost to innermost, so the first line is the
            ' exception that was caught.
            While Not mg_curException Is Nothing


                mg_sbMsg.Append(mg_curException.GetType.FullName).Append(NewLine)
                mg_sbMsg.Append(" 「").Append(mg_curException.Message).Append("」").Append(NewLine)

                mg_curException = mg_curException.InnerException
            End While


            Dim httpEx As Net.WebException = CType(pm_ex, Net.WebException)
            mg_sbMsg.Append(NewLine)
            ' This is the configured URL. The responding server's URI is added below, and it can
            ' differ after a redirect.
            mg_sbMsg.Append("接続先のURL: ").Append(ServerURL).Append(NewLine)

            ' Response is Nothing when no reply arrived, for example on a refused connection. Then
            ' only the exception chain and the configured URL are shown.
            Dim res As Net.WebResponse = httpEx.Response
            If Not res Is Nothing Then
                If Not res.ResponseUri Is Nothing Then
                    mg_sbMsg.Append("応答サーバ: ").Append(res.ResponseUri.AbsoluteUri).Append(NewLine)
                End If
                If TypeOf res Is Net.HttpWebResponse Then
                    Dim httpRes As Net.HttpWebResponse = CType(res, Net.HttpWebResponse)
                    ' CInt gives the numeric code, for example 404, instead of the enum name.
                    mg_sbMsg.Append("HTTP ステータス: ").Append(CInt(httpRes.StatusCode)).Append(NewLine)
                End If
                If Not res.Headers Is Nothing Then
                    Dim msg_hKey, mg_hVal As String
                    For Each msg_hKey In res.Headers.AllKeys
                        mg_hVal = res.Headers.Item(msg_hKey)
                        mg_sbMsg.Append(msg_hKey).Append(": ").Append(mg_hVal).Append(NewLine)
                    Next
                End If
            End If

            CType(fB, LansaTix.WorkFrame.FormPlatform).ShowException("Webサーバ通信時にエラー発生", mg_sbMsg.ToString)

            '補足：発生した例外ハンドラ内部で例外が発生すると、呼び出し元スタック＝例外発生時のコンテキストが失われます。

            Return 0
        End If

        Return MyBase.AE_Log(fB, pm_LogCode, pm_ex, pm_LogMsg)
    End Function

    ''' <summary>
    ''' Returns True only when the user did not choose OK on one of the four prompts. False comes
    ''' back after OK, or for ENDCM on the menu form, or from the base for every other code.
    ''' </summary>
    Friend Overrides Function AE_MsgLibrary(ByVal fB As LansaTix.WorkFrame.FormBase, ByVal pm_MsgCode As String, ByVal pm_AdditionalMsg As String) As Boolean
        ' Codes match case-insensitively. pm_MsgCode must not be Nothing, or ToUpper throws.
        Dim mg_MsgCodeUPPER As String = pm_MsgCode.ToUpper
        Select Case mg_MsgCodeUPPER
            Case "APPEND"
                ' APPEND, UPDATE and DELETECM add DefaultButton2, so Enter picks Cancel and a slip is not
                ' saved or deleted by accident. APPENDC leaves OK as the default.
                If CType(fB, LansaTix.WorkFrame.FormLocalOrOp).MsgBox(CType(fB, LansaTix.WorkFrame.DriverSuper).myForm _
                        , "データを確定してデータベースに新規登録します。", MsgBoxStyle.OkCancel Or _
                        MsgBoxStyle.Information Or MsgBoxStyle.DefaultButton2, CType(fB, LansaTix.WorkFrame.FormSuper).MyTitle) _
                        <> MsgBoxResult.Ok Then
                    Return True
                End If
            Case "APPENDC"
                If CType(fB, LansaTix.WorkFrame.FormLocalOrOp).MsgBox(CType(fB, LansaTix.WorkFrame.DriverSuper).myForm _
                        , "追加モードに移行します。", MsgBoxStyle.OkCancel Or _
                        MsgBoxStyle.Information, CType(fB, LansaTix.WorkFrame.FormSuper).MyTitle) _
                        <> MsgBoxResult.Ok Then
                    Return True
                End If
            Case "DELETECM"
                If CType(fB, LansaTix.WorkFrame.FormLocalOrOp).MsgBox(CType(fB, LansaTix.WorkFrame.DriverSuper).myForm _
                        , "表示中のデータをデータベースから削除します。", MsgBoxStyle.OkCancel Or _
                        MsgBoxStyle.Information Or MsgBoxStyle.DefaultButton2, CType(fB, LansaTix.WorkFrame.FormSuper).MyTitle) _
                        <> MsgBoxResult.Ok Then
                    Return True
                End If
            Case "UPDATE"
                If CType(fB, LansaTix.WorkFrame.FormLocalOrOp).MsgBox(CType(fB, LansaTix.WorkFrame.DriverSuper).myForm _
                        , "データを確定してデータベースを更新します。", MsgBoxStyle.OkCancel Or _
                        MsgBoxStyle.Information Or MsgBoxStyle.DefaultButton2, CType(fB, LansaTix.WorkFrame.FormSuper).MyTitle) _
                        <> MsgBoxResult.Ok Then
                    Return True
                End If
            Case Else
                ' ENDCM on a form whose name starts with fr_appmenu, in any case, returns False
                ' without showing the base message. Every other code goes to the base library.
                If mg_MsgCodeUPPER.Equals("ENDCM") AndAlso CType(fB, LansaTix.WorkFrame.DriverSuper).myForm.Name.ToLower.StartsWith("fr_appmenu") Then
                    Return False
                End If
                Return MyBase.AE_MsgLibrary(fB, pm_MsgCode, pm_AdditionalMsg)
        End Select

        Return False
    End Function

End Class
End Namespace
