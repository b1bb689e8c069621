' Implements the local-form side of FormLocalOrOp's recalculation, record-navigation, closing,
' display-effect setup, message-box, process-lookup and enable/visible APIs. Each public Recalc
' method checks RecalcMode and the shared now_recalc_AllHdBdEd flag, then routes through a private
' dispatcher that compares DOPL.祕(zc, n) with "R". If RunOptionLocalPiece is set and that test
' matches, it calls 謦; if the upper-cased zc matches, it calls the matching Recalc...Call routine.
' The private navigation managers test DOPL.祕(za, n) for "C" (linked branch) or "L" (local hook),
' redisplay, and return 0, 1 or 3. The Start... methods throw once BeginPrgDone is True, and
' SetEnabled/SetVisible either wrap the change in a PropertyBlock for 埖 or apply it directly,
' depending on 濔.
Imports LansaTix.Controls

Partial Public MustInherit Class FormLocalOrOp
    Inherits FormPlatform


#Region "ローカル専用かオペ画面も使用するか"

    '本宣言クラスは、ローカル専用のフォームにも、様々な機能を提供するため、
    'オペ画面も使用するかの FormSuper 用のプロパティやメソッドの宣言も行っておく。


    ''' <exclude/>
    ''' <summary>
    '''   オーバーラップで突き合わされているカレント行を色分けするかの内部変数 (FormLocalOrOp だけでの値) (v10.6対応)</summary>
    Friend now_Indicate As Boolean
    ''' <summary> Recalc 系メソッドの再入防止 (RecalcAll ～ RecalcTl で共有) </summary>
    Friend now_recalc_AllHdBdEd As Boolean
    ''' <summary> FirstC フック (gl) の呼出し中 </summary>
    Friend now_FC As Boolean
    ''' <summary> 順送り制御の結果 (Central と共有) </summary>
    Friend I_TransitCntSaver As Boolean
    ''' <summary> セントラル側主導機能 (応答 92～96) の処理中 </summary>
    Friend 嶮 As Boolean
    ''' <summary> 直前に Enter 処理をしたときのモード </summary>
    Friend 已 As Integer
    Friend 濺 As Boolean
    Friend 皎 As Boolean
    Friend 癸 As Boolean
    ''' <summary> 起動処理 (豺) の完了 </summary>
    Friend 銷 As Boolean
    Friend 鈩 As Boolean
    Friend LaterUpdateNoSet As Boolean
    Friend ClctImagLink As Boolean

#End Region


    '===================================================================================================


    Public Overrides Sub RecalcAll()

        ' The method name is handed to 疚 before any check, as the other Recalc, Start and
        ' message-box entries here also do.
        Call 疚("RecalcAll")

        ' RecalcMode True with 孀 False aborts with an exception. With 孀 True the recalculation
        ' still goes ahead, and when DebugConfig is True a warning dialog is raised through 豁
        ' first, so the debug message does not stop the call.
        If Me.RecalcMode = True Then                                                '再計算モードならば
            If 孀 = False Then                                         'RecalcMode をこの場で初めて呼んだのなら
                Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (RecalcAll)｣")
            Else
                If Me.DebugConfig = True Then
                    Call 豁(myForm, _
                        DOPL.舂() _
                        & "ローカル側でメソッド RecalcAll が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", _
                        MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
                End If
            End If
        End If

        ' Each Recalc method carries its own numeric code in the message, so the thrown text shows
        ' which entry was re-entered.
        If now_recalc_AllHdBdEd = True Then Throw New WorkFrameException("43910,RecalcAll")

        ' DspHdTl is called with False for both flags and its Integer result is discarded, so the
        ' 0 it yields when neither zc test matches has no effect here.
        now_recalc_AllHdBdEd = True
        Call DspHdTl(False, False)
        now_recalc_AllHdBdEd = False

    End Sub


    Public Overrides Sub RecalcHd()

        Call 疚("RecalcHd")

        If Me.RecalcMode = True Then                                                '再計算モードならば
            If 孀 = False Then                                         'RecalcMode をこの場で初めて呼んだのなら
                Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (RecalcHd)｣")
            Else
                If Me.DebugConfig = True Then
                    Call 豁(myForm, _
                        DOPL.舂() _
                        & "ローカル側でメソッド RecalcHd が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", _
                        MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
                End If
            End If
        End If

        If now_recalc_AllHdBdEd = True Then Throw New WorkFrameException("43920,RecalcHd")

        now_recalc_AllHdBdEd = True
        ' The linked test passes zc unchanged while the fallback passes zc.ToUpper(), so the same
        ' zc can fail the first test and still pass the second. Argument 1 and the code 1 for 謦
        ' are used for the header side.
        If RunOptionLocalPiece = True _
        AndAlso DOPL.祕(zc, 1) = "R"c Then   'ローカルオペ連係ならば
            Call 謦(1, -1, False)

        Else
            If DOPL.祕(zc.ToUpper(), 1) = "R"c Then  'オペプロならば
                Call RecalcBaseInitCall()

            End If
        End If

        now_recalc_AllHdBdEd = False

    End Sub


    ''' <summary>
    ''' Body counterpart of RecalcHd: the reentry flag brackets 顕(False), which selects between 謦
    ''' code 12 and RecalcBaseCall.
    ''' </summary>
    Public Overrides Sub RecalcBd()

        Call 疚("RecalcBd")

        If Me.RecalcMode = True Then                                                '再計算モードならば
            If 孀 = False Then                                         'RecalcMode をこの場で初めて呼んだのなら
                Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (RecalcBd)｣")
            Else
                If Me.DebugConfig = True Then
                    Call 豁(myForm, _
                        DOPL.舂() _
                        & "ローカル側でメソッド RecalcBd が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", _
                        MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
                End If
            End If
        End If

        If now_recalc_AllHdBdEd = True Then Throw New WorkFrameException("43930,RecalcBd")

        now_recalc_AllHdBdEd = True
        Call 顕(False)
        now_recalc_AllHdBdEd = False

    End Sub


    Public Overrides Sub RecalcBdDe()

        Call 疚("RecalcBdDe")

        If Me.RecalcMode = True Then                                                'すでに再計算モードならば

            If 孀 = False Then                                         'RecalcMode をこの場で初めて呼んだのなら
                Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (RecalcBdDe)｣")
            Else
                If Me.DebugConfig = True Then
                    Call 豁(myForm, _
                        DOPL.舂() _
                        & "ローカル側でメソッド RecalcBdDe が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", _
                        MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
                End If
            End If
        End If

        If now_recalc_AllHdBdEd = True Then Throw New WorkFrameException("43940,RecalcBdDe")

        ' The cursor must lie in the half-open range [BodyPx, EBodyPx); otherwise the method
        ' returns silently without touching the flag. For example, with BodyPx 10 and EBodyPx 20,
        ' Px 19 recalculates and Px 20 is skipped.
        If Me.Px < Me.BodyPx _
        OrElse Me.Px >= Me.EBodyPx Then                                         '本体部のカーソルでなければ

            GoTo Point1
        End If

        now_recalc_AllHdBdEd = True
        ' 験 passes De through CShort in linked mode, so a De outside the Short range raises
        ' OverflowException from the conversion.
        Call 験(False)
        now_recalc_AllHdBdEd = False

Point1:
    End Sub


    ''' <summary>
    ''' EBody counterpart of RecalcBd, routed through 鹸, which uses argument 4 of zc and 謦 code 13
    ''' or RecalcEBaseCall.
    ''' </summary>
    Public Overrides Sub RecalcEd()

        Call 疚("RecalcEd")

        If Me.RecalcMode = True Then                                                '再計算モードならば
            If 孀 = False Then                                         'RecalcMode をこの場で初めて呼んだのなら
                Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (RecalcEd)｣")
            Else
                If Me.DebugConfig = True Then
                    Call 豁(myForm, _
                        DOPL.舂() _
                        & "ローカル側でメソッド RecalcEd が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", _
                        MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
                End If
            End If
        End If

        If now_recalc_AllHdBdEd = True Then Throw New WorkFrameException("43950,RecalcEd")

        now_recalc_AllHdBdEd = True
        Call 鹸(False)
        now_recalc_AllHdBdEd = False

    End Sub


    Public Overrides Sub RecalcEdDe()

        Call 疚("RecalcEdDe")

        If Me.RecalcMode = True Then                                                '再計算モードならば
            If 孀 = False Then                                         'RecalcMode をこの場で初めて呼んだのなら
                Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (RecalcEdDe)｣")
            Else
                If Me.DebugConfig = True Then
                    Call 豁(myForm, _
                        DOPL.舂() _
                        & "ローカル側でメソッド RecalcEdDe が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", _
                        MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
                End If
            End If
        End If

        If now_recalc_AllHdBdEd = True Then Throw New WorkFrameException("43960,RecalcEdDe")

        ' Same range rule as RecalcBdDe but over [EBodyPx, TailPx). For example, with EBodyPx 20
        ' and TailPx 25, Px 24 recalculates and Px 25 returns silently.
        If Me.Px < Me.EBodyPx _
        OrElse Me.Px >= Me.TailPx Then                                          'EBody行でなければ

            GoTo Point1
        End If

        now_recalc_AllHdBdEd = True
        Call 元(False)
        now_recalc_AllHdBdEd = False

Point1:
    End Sub


    Public Overrides Sub RecalcTl()

        Call 疚("RecalcTl")

        If Me.RecalcMode = True Then                                                '再計算モードならば
            If 孀 = False Then                                         'RecalcMode をこの場で初めて呼んだのなら
                Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (RecalcTl)｣")
            Else
                If Me.DebugConfig = True Then
                    Call 豁(myForm, _
                        DOPL.舂() _
                        & "ローカル側でメソッド RecalcTl が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", _
                        MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
                End If
            End If
        End If

        If now_recalc_AllHdBdEd = True Then Throw New WorkFrameException("43970,RecalcTl")

        now_recalc_AllHdBdEd = True
        ' Tail side: argument 2 of zc, 謦 code 4 in linked mode, RecalcEndCall in the fallback.
        If RunOptionLocalPiece = True _
        AndAlso DOPL.祕(zc, 2) = "R"c Then   'ローカルオペ連係ならば
            Call 謦(4, -1, False)

        Else
            If DOPL.祕(zc.ToUpper(), 2) = "R"c Then  'オペプロならば
                Call RecalcEndCall()

            End If
        End If

        now_recalc_AllHdBdEd = False

    End Sub


    ''' <summary>
    ''' Shared by RecalcAll and AdjustScrlDsp. It returns 謾's result in linked mode and 甍's result
    ''' in the fallback; pm_HdTl reaches only 謾. When neither "R" test matches, the function ends
    ''' without Return and yields the Integer default 0.
    ''' </summary>
    Private Function DspHdTl(ByVal pm_GetProp As Boolean, ByVal pm_HdTl As Boolean) As Integer

        If RunOptionLocalPiece = True _
        AndAlso DOPL.祕(zc, 0) = "R"c Then   'ローカルオペ連係ならば
            Return 謾(pm_GetProp, pm_HdTl)

        Else
            If DOPL.祕(zc.ToUpper(), 0) = "R"c Then  'オペプロならば
                Return 甍(pm_GetProp)

            End If
        End If

    End Function


    ''' <summary>
    ''' All four private Recalc dispatchers (顕, 験, 鹸, 元) share one shape: a linked test on the raw
    ''' zc, then a fallback on zc.ToUpper() with the same argument, otherwise the default 0.
    ''' </summary>
    Private Function 顕(ByVal pm_FromTo As Boolean) As Integer

        If RunOptionLocalPiece = True _
        AndAlso DOPL.祕(zc, 3) = "R"c Then   'ローカルオペ連係ならば
            Return 謦(12, -1, pm_FromTo)

        Else
            If DOPL.祕(zc.ToUpper(), 3) = "R"c Then  'オペプロならば
                婉 = pm_FromTo         'FromTo フラグの設定
                ' 婉 is set to pm_FromTo just before RecalcBaseCall and reset to False right after,
                ' so the routine sees the FromTo state only for the length of this call.
                Dim ir_Fl As Integer = RecalcBaseCall()   'ボディ部の表示ルーチン
                婉 = False             'FromTo フラグのクリア

                Return ir_Fl
            End If
        End If

    End Function


    Private Function 験(ByVal pm_FromTo As Boolean) As Integer

        If RunOptionLocalPiece = True _
        AndAlso DOPL.祕(zc, 3) = "R"c Then   'ローカルオペ連係ならば
            ' De is sent as a Short together with code 2, unlike 顕, which sends -1.
            Return 謦(2, CShort(De), pm_FromTo)

        Else
            If DOPL.祕(zc.ToUpper(), 3) = "R"c Then  'オペプロならば
                婉 = pm_FromTo         'FromTo フラグの設定
                Dim ir_Fl As Integer = RecalcBdDeCall()   'ボディ部の表示ルーチン
                婉 = False             'FromTo フラグのクリア

                Return ir_Fl
            End If
        End If

    End Function


    Private Function 鹸(ByVal pm_FromTo As Boolean) As Integer

        If RunOptionLocalPiece = True _
        AndAlso DOPL.祕(zc, 4) = "R"c Then   'ローカルオペ連係ならば
            ' Uses argument 4 of zc, which 元 shares, with code 13 and -1 in linked mode.
            Return 謦(13, -1, pm_FromTo)

        Else
            If DOPL.祕(zc.ToUpper(), 4) = "R"c Then  'オペプロならば
                婉 = pm_FromTo         'FromTo フラグの設定
                Dim ir_Fl As Integer = RecalcEBaseCall()   'EBody部の表示ルーチン
                婉 = False             'FromTo フラグのクリア

                Return ir_Fl
            End If
        End If

    End Function


    Private Function 元(ByVal pm_FromTo As Boolean) As Integer

        If RunOptionLocalPiece = True _
        AndAlso DOPL.祕(zc, 4) = "R"c Then   'ローカルオペ連係ならば
            ' Passes the current De with code 3, mirroring 験 for the EBody side.
            Return 謦(3, CShort(De), pm_FromTo)

        Else
            If DOPL.祕(zc.ToUpper(), 4) = "R"c Then  'オペプロならば
                婉 = pm_FromTo         'FromTo フラグの設定
                Dim ir_Fl As Integer = RecalcEdDeCall()   'EBody部の表示ルーチン
                婉 = False             'FromTo フラグのクリア

                Return ir_Fl
            End If
        End If

    End Function


    Private Sub AdjustScrlDsp()

        ' The parameterless form is the full redisplay, including header and tail; the linked
        ' "213" paths call the Boolean form with False to skip them.
        Call AdjustScrlDsp(True)

    End Sub


    ''' <summary>
    ''' Order matters: the scroll counts are re-adjusted first, then header and tail are drawn, and
    ''' only then are body and EBody redrawn from DspTopDe and DspTopEDe. A negative top index skips
    ''' that redraw; for example, BodyN 3 with DspTopDe -1 adjusts counts but does not call 貶.
    ''' </summary>
    Private Sub AdjustScrlDsp(ByVal pm_GetProp As Boolean)

        If Me.BodyN > 0 Then Call AdjustScrlCount()    'ボディ部が存在するならば スクロールカウントの再調整

        If Me.EBodyN > 0 Then Call AdjustEScrlCount()  'EBodyが存在するならば     スクロールカウントの再調整

        If pm_GetProp = True Then Call DspHdTl(痞, True)   'ヘッダとテールを表示

        If Me.BodyN > 0 _
        AndAlso Me.DspTopDe >= 0 Then Call 貶(DspTopDe, True) 'DspBodyDe に相当する処理

        If Me.EBodyN > 0 _
        AndAlso Me.DspTopEDe >= 0 Then Call 賈(DspTopEDe, True)  'DspEBodyDe に相当する処理

    End Sub


    ''' <summary>
    ''' Returns 0 when called with pm_FromTo True and 譽("FirstC") reports True. Otherwise it returns
    ''' 3 when 疔 is not -1 after redisplay and 1 when it is.
    ''' </summary>
    Private Function 幻(ByVal pm_FromTo As Boolean) As Integer

        Dim ch As Char                              'FirstC が有効か?

        If pm_FromTo = True Then
            If 譽("FirstC") = True Then Return 0 '初段を抑止するモードならば無視する
        End If

        Call 蛩(Me.Mode)
        Call 屮(痞, False, True, False)

        ' The returned character picks the route: "C" takes the linked branch if
        ' RunOptionLocalPiece is set, "L" calls the local hook gl, and anything else zeroes LastDe
        ' and LastEDe.
        ch = DOPL.祕(za, 15)                             'FirstC が有効か?

        ' With RunOptionLocalPiece False, "C" skips the linked block entirely and later hits the
        ' empty ElseIf, so LastDe and LastEDe keep whatever they held before.
        If RunOptionLocalPiece = True Then                 'ローカルかつ
            If ch = "C"c Then                     'FirstC

                Call 謠(900, 痞)                      '順送りロック制御
                Call 將(Me.LastDe)                            '連係用の ブラインド・フロント・グローバルバッファの設定
                Call 尅(Me.LastEDe)                          '連係用の ブラインド・フロント・グローバルバッファの設定

                ' In the failure case 崋 must equal 116, otherwise "18720" is thrown, and execution
                ' then falls through to the common redisplay below. In the success case 崋 must
                ' equal 213, which redisplays without header and tail and returns at once.
                If Me.LastDe = 0 _
                OrElse I_TransitCntSaver = False Then
                    If 崋 <> 116 Then Throw New WorkFrameException("18720,FirstManager")

                Else                            'プログラムフロント及び順送り制御の結果が真ならば
                    If 崋 = 213 Then

                        Call AdjustScrlDsp(False)   'ヘッダとテールは表示しない
                        Call 娚()            '項目チェインのセット、前後移動色分け、ステータスメッセージ
                        If 疔 <> -1 Then Return 3   '再表示を完遂してのリターン
                        Return 1

                    Else
                        Throw New WorkFrameException("18725,FirstManager")
                    End If
                End If

            Else                                '違うならば、
                ' In local mode, a setting other than "C" runs 謳 before the "L" test below.
                Call 謳(痞, False) 'push操作しない順送りの構造チェック
            End If
        End If

        If ch = "L"c Then         'FirstC がローカルならば

            Try
                ' The same code 116 goes to nz before the hook, to k1 if the hook throws, and to 畴
                ' after the Try block, which runs whether or not the hook failed.
                Call nz(116)

                now_FC = True                                           'FirstC でコール中フラグの設定
                Call 將(gl())                                 '連係用の ブラインド・フロント・グローバルバッファの設定
                now_FC = False                                          'FirstC でコール中フラグのクリア

                Call 尅(Me.LastEDe)

            Catch e As Exception

                ' Zeroing both values after a failure sends the redisplay below down the LastDe =
                ' 0 path.
                now_FC = False                                          'FirstC でコール中フラグのクリア
                Call k1(116, e)
                Me.LastDe = 0                                           'フロント戻り値を 0 にする
                Me.LastEDe = 0                                          'フロント戻り値を 0 にする

            End Try
            Call 畴(116)

        ElseIf ch = "C"c Then 'ローカルではないならば

        Else
            Me.LastDe = 0
            Me.LastEDe = 0
        End If

        ' 疔 is captured before redisplay and written back after it. For example, 疔 = 4 is restored
        ' to 4 and 3 is returned; 疔 = -1 gives 1.
        Dim irSAVEDeTP As Integer = 疔           'ローカル FirstC の初期カーソル


        ' With LastDe 0 and 譽("FirstCm") False, 跂 performs the redisplay; in every other case the
        ' full AdjustScrlDsp with header and tail runs, followed by 娚.
        If Me.LastDe = 0 Then               'フロント戻り値が 0 ならば

            If 譽("FirstCm") = False Then
                Call 跂(痞, False)              '再表示処理

            Else
                Call AdjustScrlDsp()        'カレントはあるはずなので、Body をする。
                Call 娚()            '項目チェインのセット、前後移動色分け、ステータスメッセージ

            End If
        Else
            Call AdjustScrlDsp()        'カレントはあるはずなので、Body をする。
            Call 娚()            '項目チェインのセット、前後移動色分け、ステータスメッセージ

        End If
        If irSAVEDeTP <> -1 Then                    '再表示を完遂してのリターン
            疔 = irSAVEDeTP
            Return 3

        Else
            Return 1
        End If

    End Function


    ''' <summary>
    ''' Same flow as 幻 with argument 17 of za, 謠 code 1400, expected 崋 118 and the hook gs. The
    ''' difference is what happens when nothing is found.
    ''' </summary>
    Private Function 源(ByVal pm_FromTo As Boolean) As Integer

        Dim ch As Char                              'NextC が有効か?

        If pm_FromTo = True Then
            If 譽("NextC") = True Then Return 0 '初段を抑止するモードならば無視する
        End If

        Call 蛩(Me.Mode)
        Call 屮(痞, False, True, False)

        ch = DOPL.祕(za, 17)                             'NextC が有効か?

        If RunOptionLocalPiece = True Then                 'ローカルかつ
            If ch = "C"c Then                     'NextC

                Call 謠(1400, 痞)                      '順送りロック制御
                Call 將(Me.LastDe)                            '連係用の ブラインド・フロント・グローバルバッファの設定
                Call 尅(Me.LastEDe)                          '連係用の ブラインド・フロント・グローバルバッファの設定

                If Me.LastDe = 0 _
                OrElse I_TransitCntSaver = False Then
                    ' A 崋 value of 213 here still throws "18730", unlike the Current manager 弦,
                    ' which tolerates it.
                    If 崋 <> 118 Then Throw New WorkFrameException("18730,NextCmManager")

                Else                            'プログラムフロント及び順送り制御の結果が真ならば
                    If 崋 = 213 Then

                        Call AdjustScrlDsp(False)   'ヘッダとテールは表示しない
                        Call 娚()            '項目チェインのセット、前後移動色分け、ステータスメッセージ
                        If 疔 <> -1 Then Return 3   '再表示を完遂してのリターン
                        Return 1

                    Else
                        Throw New WorkFrameException("18735,NextCmManager")
                    End If
                End If

            Else
                Call 謳(痞, False) 'push操作しない順送りの構造チェック
            End If
        End If

        If ch = "L"c Then             'NextC がローカルならば

            Try
                Call nz(118)

                now_FC = True                                           'NextC でコール中フラグの設定
                Call 將(gs())                                 '連係用の ブラインド・フロント・グローバルバッファの設定
                now_FC = False                                          'NextC でコール中フラグのクリア

                Call 尅(Me.LastEDe)

            Catch e As Exception

                ' Unlike 幻, this Catch block does not clear now_FC.
                Call k1(118, e)
                Me.LastDe = 0                                           'フロント戻り値を 0 にする
                Me.LastEDe = 0                                          'フロント戻り値を 0 にする

            End Try
            Call 畴(118)

        ElseIf ch = "C"c Then 'ローカルではないならば

        Else
            Me.LastDe = 0
            Me.LastEDe = 0
        End If

        ' Saved 疔 value, used as in 幻 to choose between 3 and 1 and to restore 疔.
        Dim lb_EVersion As Integer = 疔

        If Me.LastDe = 0 Then               'フロント戻り値が 0 ならば

            If 譽("NextCm") = False Then
                ' With LastDe 0 and 譽("NextCm") False, control passes to the LastC manager
                ' 減(False) and its result is returned unchanged, so this method's 疔 restore is
                ' skipped. Passing False makes 減 bypass its own 譽("LastC") check.
                Return 減(False)

            Else
                Call AdjustScrlDsp()        'カレントはあるはずなので、Body をする。
                Call 娚()            '項目チェインのセット、前後移動色分け、ステータスメッセージ

            End If
        Else
            Call AdjustScrlDsp()        'カレントはあるはずなので、Body をする。
            Call 娚()            '項目チェインのセット、前後移動色分け、ステータスメッセージ

        End If
        If lb_EVersion <> -1 Then                    '再表示を完遂してのリターン
            疔 = lb_EVersion
            Return 3
        Else
            Return 1
        End If

    End Function


    ''' <summary>
    ''' Current-record manager: takes no pm_FromTo, so it never returns 0 and has no 譽 suppression
    ''' check, and it does not call 蛩. It uses argument 19 of za, 謠 code 500, expected 崋 120 and the
    ''' hook gh.
    ''' </summary>
    Private Function 弦() As Integer

        Dim ch As Char                              'CurrentC が有効か?

        Call 屮(痞, False, True, False)                'ヘッダの文字列を取得

        ch = DOPL.祕(za, 19)                             'CurrentC が有効か?

        If RunOptionLocalPiece = True Then                 'ローカルかつ

            If ch = "C"c Then                     'CurrentC

                Call 謠(500, 痞)                      '順送りロック制御
                Call 將(Me.LastDe)                            '連係用の ブラインド・フロント・グローバルバッファの設定
                Call 尅(Me.LastEDe)                          '連係用の ブラインド・フロント・グローバルバッファの設定

                If Me.LastDe = 0 _
                OrElse I_TransitCntSaver = False Then

                    ' The failure path accepts either 120 or 213. For example, LastDe 0 with 崋 213
                    ' raises nothing and continues to the redisplay, where the empty "C" ElseIf
                    ' leaves LastDe at 0.
                    If 崋 <> 120 Then
                        If 崋 <> 213 Then _
                        Throw New WorkFrameException("18740,CurrentManager")
                    End If

                Else                            'プログラムフロント及び順送り制御の結果が真ならば
                    If 崋 = 213 Then

                        Call AdjustScrlDsp(False)   'ヘッダとテールは表示しない
                        Call 娚()            '項目チェインのセット、前後移動色分け、ステータスメッセージ
                        If 疔 <> -1 Then Return 3   '再表示を完遂してのリターン
                        Return 1

                    Else
                        Throw New WorkFrameException("18745,CurrentManager")

                    End If
                End If

            Else
                Call 謳(痞, False) 'push操作しない順送りの構造チェック
            End If
        End If

        If ch = "L"c Then             'CurrentC がローカルならば

            Try
                Call nz(120)

                now_FC = True                                           'CurrentC でコール中フラグの設定
                Call 將(gh())                                 '連係用の ブラインド・フロント・グローバルバッファの設定
                now_FC = False                                          'CurrentC でコール中フラグのクリア

                Call 尅(Me.LastEDe)

            Catch e As Exception

                Call k1(120, e)
                Me.LastDe = 0                                           'フロント戻り値を 0 にする
                Me.LastEDe = 0                                          'フロント戻り値を 0 にする

            End Try
            Call 畴(120)

        ElseIf ch = "C"c Then 'ローカルではないならば

        Else
            Me.LastDe = 0
            Me.LastEDe = 0
        End If

        Dim irSAVEDeTP As Integer = 疔                      '挿し込み版 20030220

        If Me.LastDe = 0 Then               'フロント戻り値が 0 ならば

            ' The key checked here is "Current", not a name ending in "Cm" as in the other
            ' managers.
            If 譽("Current") = False Then
                Call 跂(痞, False)              '再表示処理

            Else
                Call AdjustScrlDsp()        'カレントはあるはずなので、Body をする。
                Call 娚()            '項目チェインのセット、前後移動色分け、ステータスメッセージ

            End If
        Else
            Call AdjustScrlDsp()        'カレントはあるはずなので、Body をする。
            Call 娚()            '項目チェインのセット、前後移動色分け、ステータスメッセージ

        End If
        ' Same 3-or-1 convention and 疔 restore as the other managers.
        If irSAVEDeTP <> -1 Then                    '再表示を完遂してのリターン
            疔 = irSAVEDeTP
            Return 3                                '挿し込み版 20030220
        Else
            Return 1
        End If

    End Function


    '''<exclude/>
    Friend Overrides Sub 豬(ByVal pm_e As FormClosingEventArgs)
        'OnClose と OnClosed を包含するコードセグメント

        '***************************************************************************************************************
        '********** OnClose フック区間 *********************************************************************************
        '***************************************************************************************************************
        If CloseCode <> 29 Then
            ' This whole block is skipped when CloseCode is 29. Otherwise the key checked depends
            ' on Mode: "EndCk" when Mode differs from InitValStatus, "EndCm" when it equals it.
            If Me.Mode <> InitValStatus Then                       '追加または更新の場合

                If 譽("EndCk") = True Then                          'そのオーバーライドルーチンが実装されていれば

                    ' When the key reports True, the closing is marked through ClosingStatus (if
                    ' event arguments were supplied) and DialogResult is reset to None. The Exit
                    ' Sub then keeps 謇 from running.
                    If Not (pm_e Is Nothing) Then Call FormPlatform.ClosingStatus(pm_e, True)

                    myForm.DialogResult = DialogResult.None
                    Exit Sub
                End If

            Else
                If 譽("EndCm") = True Then                          'そのオーバーライドルーチンが実装されていれば

                    If Not (pm_e Is Nothing) Then Call FormPlatform.ClosingStatus(pm_e, True)

                    myForm.DialogResult = DialogResult.None
                    Exit Sub
                End If

            End If
        End If
        ' 謇 runs only when both 閭 and 閨 are False, and it receives the same event arguments
        ' (possibly Nothing).
        If 閭 = False _
        AndAlso 閨 = False Then Call 謇(pm_e, False)
        '***************************************************************************************************************

    End Sub


    ''' <summary>
    ''' Previous-record manager: argument 18 of za, 謠 code 1600, expected 崋 119 and the hook gt,
    ''' with the same 0/1/3 results as 幻.
    ''' </summary>
    Private Function 厳(ByVal pm_FromTo As Boolean) As Integer

        Dim ch As Char                              'PrevC が有効か?

        If pm_FromTo = True Then
            If 譽("PrevC") = True Then Return 0 '初段を抑止するモードならば無視する
        End If

        Call 蛩(Me.Mode)
        Call 屮(痞, False, True, False)

        ch = DOPL.祕(za, 18)                             'PrevC が有効か?

        If RunOptionLocalPiece = True Then                 'ローカルかつ

            If ch = "C"c Then                     'PrevC

                Call 謠(1600, 痞)                      '順送りロック制御
                Call 將(Me.LastDe)                            '連係用の ブラインド・フロント・グローバルバッファの設定
                Call 尅(Me.LastEDe)                          '連係用の ブラインド・フロント・グローバルバッファの設定

                If Me.LastDe = 0 _
                OrElse I_TransitCntSaver = False Then

                    If 崋 <> 119 Then Throw New WorkFrameException("18750,PrevManager")

                Else                            'プログラムフロント及び順送り制御の結果が真ならば
                    If 崋 = 213 Then

                        Call AdjustScrlDsp(False)   'ヘッダとテールは表示しない
                        Call 娚()            '項目チェインのセット、前後移動色分け、ステータスメッセージ
                        If 疔 <> -1 Then Return 3   '再表示を完遂してのリターン
                        Return 1

                    Else
                        Throw New WorkFrameException("18755,PrevManager")

                    End If
                End If

            Else
                Call 謳(痞, False) 'push操作しない順送りの構造チェック
            End If
        End If

        If ch = "L"c Then             'PrevC がローカルならば

            Try
                Call nz(119)

                now_FC = True                                           'PrevC でコール中フラグの設定
                Call 將(gt())                                 '連係用の ブラインド・フロント・グローバルバッファの設定
                now_FC = False                                          'PrevC でコール中フラグのクリア

                Call 尅(Me.LastEDe)

            Catch e As Exception

                Call k1(119, e)
                Me.LastDe = 0                                           'フロント戻り値を 0 にする
                Me.LastEDe = 0                                          'フロント戻り値を 0 にする

            End Try
            Call 畴(119)

        ElseIf ch = "C"c Then 'ローカルではないならば

        Else
            Me.LastDe = 0
            Me.LastEDe = 0
        End If

        Dim lb_EVersion As Integer = 疔

        If Me.LastDe = 0 Then               'フロント戻り値が 0 ならば

            If 譽("PrevCm") = False Then
                ' With LastDe 0 and 譽("PrevCm") False, the FirstC manager 幻(False) takes over and
                ' its value is returned as is, skipping its 譽("FirstC") check.
                Return 幻(False)

            Else
                Call AdjustScrlDsp()        'カレントはあるはずなので、Body をする。
                Call 娚()            '項目チェインのセット、前後移動色分け、ステータスメッセージ

            End If
        Else
            Call AdjustScrlDsp()        'カレントはあるはずなので、Body をする。
            Call 娚()            '項目チェインのセット、前後移動色分け、ステータスメッセージ

        End If
        If lb_EVersion <> -1 Then                    '再表示を完遂してのリターン
            疔 = lb_EVersion
            Return 3
        Else
            Return 1
        End If

    End Function


    ''' <summary>
    ''' Last-record manager: argument 16 of za, 謠 code 1300, expected 崋 117 and the hook gr. It is
    ''' also the fallback target of 源.
    ''' </summary>
    Private Function 減(ByVal pm_FromTo As Boolean) As Integer

        Dim ch As Char                              'LastC が有効か?

        If pm_FromTo = True Then
            If 譽("LastC") = True Then Return 0 '初段を抑止するモードならば無視する
        End If

        Call 蛩(Me.Mode)
        Call 屮(痞, False, True, False)

        ch = DOPL.祕(za, 16)                             'LastC が有効か?

        If RunOptionLocalPiece = True Then                 'ローカルかつ
            If ch = "C"c Then                     'LastC

                Call 謠(1300, 痞)                      '順送りロック制御
                Call 將(Me.LastDe)                            '連係用の ブラインド・フロント・グローバルバッファの設定
                Call 尅(Me.LastEDe)                          '連係用の ブラインド・フロント・グローバルバッファの設定
                If Me.LastDe = 0 _
                OrElse I_TransitCntSaver = False Then
                    If 崋 <> 117 Then
                        Throw New WorkFrameException("18760,LastManager")
                    End If

                Else                            'プログラムフロント及び順送り制御の結果が真ならば
                    If 崋 = 213 Then

                        Call AdjustScrlDsp(False)   'ヘッダとテールは表示しない
                        Call 娚()            '項目チェインのセット、前後移動色分け、ステータスメッセージ
                        If 疔 <> -1 Then Return 3   '再表示を完遂してのリターン
                        Return 1

                    Else
                        Throw New WorkFrameException("18765,LastManager")
                    End If
                End If

            Else                                '違うならば、
                Call 謳(痞, False) 'push操作しない順送りの構造チェック
            End If
        End If

        If ch = "L"c Then             'LastC がローカルならば

            Try
                Call nz(117)

                now_FC = True                                           'LastC でコール中フラグの設定
                Call 將(gr())                                 '連係用の ブラインド・フロント・グローバルバッファの設定
                now_FC = False                                          'LastC でコール中フラグのクリア

                Call 尅(Me.LastEDe)

            Catch e As Exception

                Call k1(117, e)
                Me.LastDe = 0                                           'フロント戻り値を 0 にする
                Me.LastEDe = 0                                          'フロント戻り値を 0 にする

            End Try
            Call 畴(117)

        ElseIf ch = "C"c Then 'ローカルではないならば

        Else
            Me.LastDe = 0
            Me.LastEDe = 0
        End If

        ' Same 疔 save and restore as 幻; a value of -1 produces return 1.
        Dim irSaveEx_Y As Integer = 疔                      '復元用に残しておく

        If Me.LastDe = 0 Then               'フロント戻り値が 0 ならば

            If 譽("LastCm") = False Then
                ' Like 幻 and 弦, this manager redisplays through 跂 instead of passing control to
                ' another manager.
                Call 跂(痞, False)              '再表示処理

            Else
                Call AdjustScrlDsp()        'カレントはあるはずなので、Body をする。
                Call 娚()            '項目チェインのセット、前後移動色分け、ステータスメッセージ

            End If
        Else
            Call AdjustScrlDsp()        'カレントはあるはずなので、Body をする。
            Call 娚()            '項目チェインのセット、前後移動色分け、ステータスメッセージ

        End If
        If irSaveEx_Y <> -1 Then                    '再表示を完遂してのリターン

            疔 = irSaveEx_Y
            Return 3

        Else
            Return 1
        End If

    End Function


#Region "表示効果の開始メソッド"

    ''' <summary>
    ''' The three-colour form reuses the same indicate, must-input and may-input colours for both
    ''' the 11 and 22 sets.
    ''' </summary>
    Public Sub StartInOutPresentation(ByVal pm_ColorIndicate As Color, _
                                      ByVal pm_ColorMustInput As Color, _
                                      ByVal pm_ColorMayInput As Color)

        Call StartInOutPresentation(pm_ColorIndicate, pm_ColorMustInput, pm_ColorMayInput, _
                                    pm_ColorIndicate, pm_ColorMustInput, pm_ColorMayInput)
    End Sub


    Public Sub StartInOutPresentation(ByVal pm_ColorIndicate11 As Color, _
                                      ByVal pm_ColorMustInput11 As Color, _
                                      ByVal pm_ColorMayInput11 As Color, _
                                      ByVal pm_ColorIndicate22 As Color, _
                                      ByVal pm_ColorMustInput22 As Color, _
                                      ByVal pm_ColorMayInput22 As Color)

        Call 疚("StartInOutPresentation")

        ' Every Start... method throws once BeginPrgDone is True, so they take effect only while
        ' the form is still being prepared.
        If Me.BeginPrgDone = True Then
            Throw New WorkFrameException("｢BeginPrg フックメソッドの中からしか呼び出せません (StartInOutPresentation)｣")
        End If

        now_Indicate = True
        ColorIndicate11 = pm_ColorIndicate11
        ColorMustInput11 = pm_ColorMustInput11
        ColorMayInput11 = pm_ColorMayInput11
        ColorIndicate22 = pm_ColorIndicate22
        ColorMustInput22 = pm_ColorMustInput22
        ColorMayInput22 = pm_ColorMayInput22

        ' Each index from 0 to ControlsC - 1 is mapped through 鑷 and nb to an ItemBase whose 囈
        ' receives the same index; with ControlsC 0 the loop does not run.
        For i As Integer = 0 To ControlsC - 1
            Dim lb_Item As ItemBase = nb(鑷(i))
            Call lb_Item.囈(i)
        Next
    End Sub


    ''' <summary>
    ''' The four-colour form stores only back colours and sets now_BrightForeColor to False, so any
    ''' fore colours stored earlier are left in place but flagged off.
    ''' </summary>
    Public Sub StartBrightCaption(ByVal pm_BackColorNormalLabel As Color, _
                                  ByVal pm_BackColorBrightLabel As Color, _
                                  ByVal pm_BackColorNormalButton As Color, _
                                  ByVal pm_BackColorBrightButton As Color)

        Call 疚("StartBrightCaption")

        If Me.BeginPrgDone = True Then
            Throw New WorkFrameException("｢BeginPrg フックメソッドの中からしか呼び出せません (StartBrightCaption)｣")
        End If

        now_BrightCaption = True
        m_BackColorNormalLabel = pm_BackColorNormalLabel
        m_BackColorBrightLabel = pm_BackColorBrightLabel
        m_BackColorNormalButton = pm_BackColorNormalButton
        m_BackColorBrightButton = pm_BackColorBrightButton
        now_BrightForeColor = False
    End Sub


    ''' <summary>
    ''' The eight-colour form sets now_BrightForeColor to True along with the four fore colours, so
    ''' a later call to the four-colour form turns them off again.
    ''' </summary>
    Public Sub StartBrightCaption(ByVal pm_BackColorNormalLabel As Color, _
                                  ByVal pm_BackColorBrightLabel As Color, _
                                  ByVal pm_BackColorNormalButton As Color, _
                                  ByVal pm_BackColorBrightButton As Color, _
                                  ByVal pm_ForeColorNormalLabel As Color, _
                                  ByVal pm_ForeColorBrightLabel As Color, _
                                  ByVal pm_ForeColorNormalButton As Color, _
                                  ByVal pm_ForeColorBrightButton As Color)

        Call 疚("StartBrightCaption")

        If Me.BeginPrgDone = True Then
            Throw New WorkFrameException("｢BeginPrg フックメソッドの中からしか呼び出せません (StartBrightCaption)｣")
        End If

        now_BrightCaption = True
        m_BackColorNormalLabel = pm_BackColorNormalLabel
        m_BackColorBrightLabel = pm_BackColorBrightLabel
        m_BackColorNormalButton = pm_BackColorNormalButton
        m_BackColorBrightButton = pm_BackColorBrightButton
        now_BrightForeColor = True
        m_ForeColorNormalLabel = pm_ForeColorNormalLabel
        m_ForeColorBrightLabel = pm_ForeColorBrightLabel
        m_ForeColorNormalButton = pm_ForeColorNormalButton
        m_ForeColorBrightButton = pm_ForeColorBrightButton
    End Sub


    Public Sub StartFadeinFadeout()

        Call 疚("StartFadeinFadeout")

        If Me.BeginPrgDone = True Then
            Throw New WorkFrameException("｢BeginPrg フックメソッドの中からしか呼び出せません (StartFadeinFadeout)｣")
        End If

        ' In plain mode this method changes nothing. Otherwise the form starts fully transparent
        ' and IsAnimated is set.
        If DOPL.IsPlainMode() = False Then
            myForm.Opacity = 0
            IsAnimated = True
        End If
    End Sub


    Public Sub StartInputAssist()

        Call 疚("StartInputAssist")

        If Me.BeginPrgDone = True Then
            Throw New WorkFrameException("｢BeginPrg フックメソッドの中からしか呼び出せません (StartInputAssist)｣")
        End If

        ' In plain mode InputAssistEnabled is left as it was.
        If DOPL.IsPlainMode() = False Then
            InputAssistEnabled = True
        End If
    End Sub

#End Region


#Region "MsgBox メソッド"

    Public Function MsgBox(ByVal pm_owner As IWin32Window, _
                            ByVal ps_Message As String, _
                            ByVal pm_MsgStyle As MsgBoxStyle, _
                            ByVal ps_MsgTitle As String) As MsgBoxResult

        Call 疚("MsgBox")

        ' Nothing is passed as the last argument of 豁; the MsgBoxResult is returned without
        ' change.
        Return 豁(pm_owner, ps_Message, pm_MsgStyle, ps_MsgTitle, Nothing)
    End Function


#End Region

#Region "MessageBoxShow メソッド"

    Public Function MessageBoxShow(ByVal pm_owner As IWin32Window, _
                                    ByVal ps_Message As String _
                                    ) As DialogResult

        Call 疚("MessageBoxShow")

        ' The title comes from MyTitle. Each MessageBoxShow overload goes through MsgBox, so 疚 is
        ' called first with "MessageBoxShow" and then with "MsgBox".
        Return MsgBox(pm_owner, _
                        ps_Message, _
                         MsgBoxStyle.OkOnly, _
                         MyTitle)
    End Function

    Public Function MessageBoxShow(ByVal pm_owner As IWin32Window, _
                                    ByVal ps_Message As String, _
                                    ByVal ps_MsgTitle As String) As DialogResult

        Call 疚("MessageBoxShow")

        Return MsgBox(pm_owner, _
                        ps_Message, _
                         MsgBoxStyle.OkOnly, _
                         ps_MsgTitle)
    End Function


    Public Function MessageBoxShow(ByVal pm_owner As IWin32Window, _
                                    ByVal ps_Message As String, _
                                    ByVal ps_MsgTitle As String, _
                                    ByVal pm_Buttons As System.Windows.Forms.MessageBoxButtons _
                                   ) As DialogResult

        Call 疚("MessageBoxShow")

        ' The MessageBoxButtons value is passed where MsgBoxStyle is expected, and the
        ' MsgBoxResult is converted back to DialogResult on return.
        Return MsgBox(pm_owner, _
                        ps_Message, _
                        pm_Buttons, _
                        ps_MsgTitle)

    End Function

    Public Function MessageBoxShow(ByVal pm_owner As IWin32Window, _
                                    ByVal ps_Message As String, _
                                    ByVal ps_MsgTitle As String, _
                                    ByVal pm_Buttons As System.Windows.Forms.MessageBoxButtons, _
                                    ByVal pm_Icon As System.Windows.Forms.MessageBoxIcon) As DialogResult

        Call 疚("MessageBoxShow")

        ' Buttons, icon, default button and options are added into one combined style value. Each
        ' enum contributes its own flag value, so the order of the sum does not matter.
        Return MsgBox(pm_owner, _
                        ps_Message, _
                        pm_Buttons + pm_Icon, _
                        ps_MsgTitle)
    End Function


    Public Function MessageBoxShow(ByVal pm_owner As IWin32Window, _
                                    ByVal ps_Message As String, _
                                    ByVal ps_MsgTitle As String, _
                                    ByVal pm_Buttons As System.Windows.Forms.MessageBoxButtons, _
                                    ByVal pm_Icon As System.Windows.Forms.MessageBoxIcon, _
                                    ByVal pm_DefaultButton As System.Windows.Forms.MessageBoxDefaultButton _
                                    ) As DialogResult

        Call 疚("MessageBoxShow")

        Return MsgBox(pm_owner, _
                        ps_Message, _
                        pm_Buttons + pm_Icon + pm_DefaultButton, _
                        ps_MsgTitle)
    End Function


    Public Function MessageBoxShow(ByVal pm_owner As IWin32Window, _
                                    ByVal ps_Message As String, _
                                    ByVal ps_MsgTitle As String, _
                                    ByVal pm_Buttons As System.Windows.Forms.MessageBoxButtons, _
                                    ByVal pm_Icon As System.Windows.Forms.MessageBoxIcon, _
                                    ByVal pm_DefaultButton As System.Windows.Forms.MessageBoxDefaultButton, _
                                    ByVal pm_Option As System.Windows.Forms.MessageBoxOptions _
                                    ) As DialogResult

        Call 疚("MessageBoxShow")

        Return MsgBox(pm_owner, _
                        ps_Message, _
                        pm_Buttons + pm_Icon + pm_DefaultButton + pm_Option, _
                        ps_MsgTitle)
    End Function

#End Region

#Region "System.Diagnostics.Process メソッド"

    ''' <summary>
    ''' Wraps DOPL.GetProcessesSafe. A Nothing result shows an explanatory message but is still
    ''' returned, so callers must check for Nothing themselves.
    ''' </summary>
    Public Function GetProcesses(ByVal ps_ExeName As String) As Process()

        Dim CProcessPool As System.Diagnostics.Process() = _
        DOPL.GetProcessesSafe(ps_ExeName)

        If CProcessPool Is Nothing Then

            ' The message lines are joined with DOPL.脣 and shown through ShowException under the
            ' caption "動作環境の不具合"; no exception is raised to the caller.
            Dim lp_msg As String = "Process クラスに関する例外が発生しました"
            lp_msg &= DOPL.脣
            lp_msg &= DOPL.脣
            lp_msg &= "もしも､ 動作環境が Windows 2000 にサービスパック (SP3 またはこれ以降) を適用したものならば､ "
            lp_msg &= DOPL.脣
            lp_msg &= "Windows 2000 の ｢パフォーマンスデータの収集｣ に関する障害が原因していると思われます。"

            lp_msg &= DOPL.脣
            lp_msg &= DOPL.脣
            lp_msg &= "なお､ マイクロソフト社は ｢パフォーマンスデータの収集｣ に関する障害だと説明していますが､ "
            lp_msg &= DOPL.脣
            lp_msg &= "これは .NET の Process クラスの利用が阻害される影響の大きな障害です。"
            lp_msg &= DOPL.脣
            lp_msg &= DOPL.脣
            lp_msg &= "下記を参照の上､ この障害に対する ●パッチを適用し､ かつ ●レジストリの修正をしてください。"
            lp_msg &= DOPL.脣
            lp_msg &= DOPL.脣
            lp_msg &= "http://support.microsoft.com/default.aspx?scid=kb;ja;JP436445"

            Call ShowException("動作環境の不具合", lp_msg)
        End If

        Return CProcessPool
    End Function

#End Region

#Region "コントロール等の使用可否制御メソッド"

#Region "オーバーライドメソッドの定標"

    ''' <summary>
    ''' A Nothing control is rejected before 濔 is read.
    ''' </summary>
    Public Overloads Sub SetEnabled(ByVal pm_control As System.Windows.Forms.Control, _
                                    ByVal pm_Enabled As Boolean)

        If pm_control Is Nothing Then

            Throw New WorkFrameException("｢パラメタのコントロールが指定されていません (SetEnabled)｣")
        End If

        ' When 濔 is True, the control, the requested value and the code 16 are packed into a
        ' PropertyBlock and passed to 埖; otherwise DOPL.SetEnabled applies the value immediately.
        ' SetVisible uses the same pattern with code 32.
        If Me.濔 = True Then

            Dim lp_PropBlock As PropertyBlock = _
            New PropertyBlock(pm_control, _
                                pm_Enabled, _
                               CByte(16))

            Call 埖(lp_PropBlock)
        Else
            Call DOPL.SetEnabled(pm_control, pm_Enabled)

        End If
    End Sub

    ''' <summary>
    ''' MenuItem form: the same null check and 濔 routing as the Control overload.
    ''' </summary>
    Public Overloads Sub SetEnabled(ByVal pm_control As MenuItem, _
                                    ByVal pm_Enabled As Boolean)

        If pm_control Is Nothing Then

            Throw New WorkFrameException("｢パラメタの MenuItem が指定されていません (SetEnabled)｣")
        End If

        If Me.濔 = True Then

            Dim lp_PropBlock As PropertyBlock = _
            New PropertyBlock(pm_control, _
                                pm_Enabled, _
                               CByte(16))

            Call 埖(lp_PropBlock)
        Else
            Call DOPL.SetEnabled(pm_control, pm_Enabled)

        End If
    End Sub

    Public Overloads Sub SetEnabled(ByVal pm_control As ToolStripItem, _
                                    ByVal pm_Enabled As Boolean)

        If pm_control Is Nothing Then

            Throw New WorkFrameException("｢パラメタの ToolStripItem が指定されていません (SetEnabled)｣")
        End If

        If Me.濔 = True Then

            Dim lp_PropBlock As PropertyBlock = _
            New PropertyBlock(pm_control, _
                                pm_Enabled, _
                               CByte(16))

            Call 埖(lp_PropBlock)
        Else
            ' For a ToolStripItem in direct mode, Enabled is assigned on the item itself rather
            ' than through DOPL.
            pm_control.Enabled = pm_Enabled

        End If
    End Sub


    Public Overloads Sub SetEnabled(ByVal ps_ControlName As String, _
                            ByVal pm_Enabled As Boolean)
        If ps_ControlName Is Nothing _
        OrElse ps_ControlName.Length = 0 Then

            Throw New WorkFrameException("｢パラメタのコントロール名が指定されていません (SetEnabled)｣")
        End If

        ' An exact-name match from 灑 is handled once. Otherwise the search moves to the names
        ' built from ps_ControlName, "_" and DOPL.誥(i), starting at i = 0.
        Dim lo_Ctrls As Object = 灑(ps_ControlName)

        Dim lo_Ctrl As Object, i As Integer = 0
        Dim ls_Control As String = ps_ControlName & "_" & DOPL.誥(i)

        If lo_Ctrls Is Nothing Then
            lo_Ctrl = 灑(ls_Control)
        Else
            lo_Ctrl = lo_Ctrls
        End If

        ' If neither the plain name nor the first suffixed name resolves, the method throws before
        ' changing anything.
        If lo_Ctrl Is Nothing Then

            Throw New WorkFrameException("｢パラメタのコントロール '" & ps_ControlName & "' が見つかりません (SetEnabled)｣")
        End If

        ' The loop handles the current object, then looks up the next suffix. For example, with no
        ' exact match it processes the objects for i = 0, 1, 2 and stops at the first i for which
        ' 灑 returns Nothing.
        Do Until lo_Ctrl Is Nothing

            If Me.濔 = True Then

                Dim lp_PropBlock As PropertyBlock = _
                New PropertyBlock(lo_Ctrl, _
                                    pm_Enabled, _
                                    CByte(16))

                Call 埖(lp_PropBlock)
            Else
                ' In direct mode, objects that are not a Control, MenuItem or ToolStripItem are
                ' passed over without an error.
                If TypeOf lo_Ctrl Is Control Then
                    Call DOPL.SetEnabled(DirectCast(lo_Ctrl, Control), pm_Enabled)

                ElseIf TypeOf lo_Ctrl Is System.Windows.Forms.MenuItem Then
                    Call DOPL.SetEnabled(DirectCast(lo_Ctrl, System.Windows.Forms.MenuItem), pm_Enabled)

                ElseIf TypeOf lo_Ctrl Is ToolStripItem Then
                    DirectCast(lo_Ctrl, ToolStripItem).Enabled = pm_Enabled
                End If
            End If

            If lo_Ctrls Is Nothing Then
                i += 1
                ls_Control = ps_ControlName & "_" & DOPL.誥(i)

                lo_Ctrl = 灑(ls_Control)
            Else
                lo_Ctrl = Nothing
            End If
        Loop

    End Sub


    ''' <summary>
    ''' Visibility counterpart of SetEnabled, using code 32 in the PropertyBlock and DOPL.SetVisible
    ''' in direct mode.
    ''' </summary>
    Public Overloads Sub SetVisible(ByVal pm_control As Control, _
                                    ByVal pm_Visible As Boolean)
        If pm_control Is Nothing Then

            Throw New WorkFrameException("｢パラメタのコントロールが指定されていません (SetVisible)｣")
        End If

        If Me.濔 = True Then

            Dim lp_PropBlock As PropertyBlock = _
            New PropertyBlock(pm_control, _
                                pm_Visible, _
                               CByte(32))

            Call 埖(lp_PropBlock)
        Else
            Call DOPL.SetVisible(pm_control, pm_Visible)

        End If
    End Sub

    ''' <summary>
    ''' MenuItem form: the same null check and 濔 routing as the Control overload.
    ''' </summary>
    Public Overloads Sub SetVisible(ByVal pm_control As MenuItem, _
                                    ByVal pm_Visible As Boolean)
        If pm_control Is Nothing Then

            Throw New WorkFrameException("｢パラメタの MenuItem が指定されていません (SetVisible)｣")
        End If

        If Me.濔 = True Then

            Dim lp_PropBlock As PropertyBlock = _
            New PropertyBlock(pm_control, _
                                pm_Visible, _
                               CByte(32))

            Call 埖(lp_PropBlock)
        Else
            Call DOPL.SetVisible(pm_control, pm_Visible)

        End If
    End Sub

    Public Overloads Sub SetVisible(ByVal pm_control As ToolStripItem, _
                                    ByVal pm_Visible As Boolean)
        If pm_control Is Nothing Then

            Throw New WorkFrameException("｢パラメタの ToolStripItem が指定されていません (SetVisible)｣")
        End If

        If Me.濔 = True Then

            Dim lp_PropBlock As PropertyBlock = _
            New PropertyBlock(pm_control, _
                                pm_Visible, _
                               CByte(32))

            Call 埖(lp_PropBlock)
        Else
            ' For a ToolStripItem in direct mode, Visible is assigned on the item itself rather
            ' than through DOPL.
            pm_control.Visible = pm_Visible

        End If
    End Sub

#End Region

#End Region

End Class
