' Handles local-versus-remote behaviour for a form: copying initial values into controls, click
' forwarding, the closing sequence, bulk input enabling for list blocks, and a dispatcher that
' maps operation ids to actions. 謇 decides a close result in 閠, then hides the form and either
' calls 豸 or closes it. 豸 reads 閠 and updates the 閭/閨 flags, so it must run after 閠 is set. mv
' reads shared cursor state (Px, Tx, Mode, TopDe/LastDe and the block offsets) to choose each
' action. Most hooks run between matching 疥/nz and 畴/疉 calls, and their errors are routed to k1.
Option Strict Off
Option Explicit On

Partial Public MustInherit Class FormLocalOrOp
    Inherits FormPlatform

#Region "変数類宣言"

#End Region

#Region "Assimilation-MSG"

    ''' <summary>
    ''' コントロール値入力タイミング前処理
    ''' </summary>
    ''' <param name="px"></param>
    ''' <param name="opKind"></param>
    ''' <remarks></remarks>
    Friend Overrides Sub 讀(ByVal px As Integer, ByVal opKind As Short)
        ' qx is the logical row for px; tx holds the value from 贄, and a negative tx is treated as
        ' having no control.
        Dim qx As Integer           '論理行No
        Dim tx As Integer
        Dim tagText As String       'InitVal-Tag 属性値
        Dim item As ItemBase        '対象の項目

        qx = GetQxFromPx(px)

        '初期値Tag転記の場合､ 初期値Tagをコントロールに転記

        If OptBit08 Then
            ' The tag-copy path runs only when OptBit08 is set and qx is past the end of zp or zp
            ' holds '-' at qx; otherwise control falls through to the plain path at the end.
            If qx >= zp.Length OrElse DOPL.祕(zp, qx) = "-"c Then
                ' qx is banded by block. Rows below BodyPx+BodyV pass to 贄 unchanged. EBody rows
                ' are rebased onto EBodyPx, and rows up to 瘴 are rebased onto TailPx. Example:
                ' BodyPx=3, BodyV=4, EBodyV=2, EBodyPx=10, qx=8 gives 8-3-4+10=11.
                If qx < 0 Then
                    Throw New WorkFrameException("88970,InitValTagOrNullHelper")
                ElseIf qx < BodyPx Then
                    ' The header band and the body band both pass qx through unchanged; only the
                    ' later bands need rebasing.
                    tx = 贄(qx)
                ElseIf qx < BodyPx + BodyV Then
                    tx = 贄(qx)
                ElseIf qx < BodyPx + BodyV + EBodyV Then
                    tx = 贄(qx - BodyPx - BodyV + EBodyPx)
                ElseIf qx < 瘴 Then
                    tx = 贄(qx - BodyPx - BodyV - EBodyV + TailPx)
                Else
                    ' qx at or beyond 瘴 has no band and is rejected.
                    Throw New WorkFrameException("88980,InitValTagOrNullHelper")
                End If

                tagText = String.Empty
                ' A missing control or a Nothing Tag both become an empty string, so 踵 never
                ' receives Nothing here.
                If tx < 0 OrElse 闌(tx).Tag Is Nothing Then
                    tagText = String.Empty
                Else
                    tagText = CStr(闌(tx).Tag)
                End If
                item = nb(px)
                ' The value from 踵 for the tag text goes to n4 with opKind, and Return skips the
                ' plain path below.
                n4(px, item.踵(tagText), opKind)
                Return
            End If
        End If

        '引数への初期値の転記
        item = nb(px)
        ' Plain path: Nothing is passed as the value, with the same opKind.
        item.哘(Nothing, opKind)

    End Sub
#End Region

#Region "Assimilation-Event"

    ''' <summary>
    ''' クリックプロシージャ共通
    ''' </summary>
    ''' <param name="cursorPos">クリック時のカーソル位置</param>
    ''' <remarks></remarks>
    Friend Overrides Sub 賣(ByVal cursorPos As Byte)
        ' Forwarding happens only for a local piece; otherwise a click does nothing here.
        If RunOptionLocalPiece Then
            鞫(cursorPos, -1, False, 0, 0)
        Else
        End If
    End Sub

    ''' <summary>
    ''' クリック時の自動処理　内部から外部への接触
    ''' </summary>
    ''' <param name="clickPx">クリック時のカーソル位置</param>
    ''' <param name="clickKind"></param>
    ''' <remarks></remarks>
    Friend Overrides Sub 賚(ByVal clickPx As Integer, ByVal clickKind As Short)
        屐(clickPx, clickKind)
        ' 屐 always runs first, whatever the run option; then a local piece forwards kind 2 with
        ' De, clickKind and clickPx. CShort raises OverflowException if De is outside the Short
        ' range.
        If RunOptionLocalPiece Then
            '（インプリメンテーション固定処理）リモート側へ処理の転送
            鞫(2, CShort(De), True, clickKind, clickPx)
        Else
        End If
    End Sub

    ''' <summary>
    ''' ダブルクリック時の自動処理　内部から外部への接触
    ''' </summary>
    ''' <param name="clickPx"></param>
    ''' <param name="clickKind"></param>
    ''' <remarks></remarks>
    Friend Overrides Sub 賽(ByVal clickPx As Integer, ByVal clickKind As Short)
        屓(clickPx, clickKind)
        ' Same as single click, but 屓 runs first and the forwarded kind is 3.
        If RunOptionLocalPiece Then
            '（インプリメンテーション固定処理）リモート側へ処理の転送
            鞫(3, CShort(De), True, clickKind, clickPx)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Form View 自己終結 必ずコールされる - 点検処理実施しない
    ''' </summary>
    ''' <param name="e">[IN/OUT]終結理由</param>
    ''' <param name="isLocal">[IN]LOCAL起動のOp = TRUE / Remote 起動の Op = FALSE</param>
    ''' <remarks>literal オーバライド</remarks>
    Friend Overrides Sub 謇(ByVal e As FormClosingEventArgs, _
                            ByVal isLocal As Boolean)

        '（インプリメンテーション固定処理）
        '現在の入力項目を設定する必要がある場合


        If RunOptionLocalPiece Then
            '（インプリメンテーション固定処理）


            If 嶽 OrElse 瘟 Then
                '（インプリメンテーション固定処理）


                If Not 閭 AndAlso Not 閨 Then
                    焜 = 1 '< Close コマンドにて自己終結開始 >
                End If
            Else
                謖(400)


            End If

        Else
            譫()

        End If

        瘻()

        ' The change check runs between 疥(12) and 畴(12). If it throws, the error is reported
        ' through k1 and WorkBool is set to False, so 畴(12) still runs.
        Try
            疥(12)      '処理単位サブ区分

            '変更ﾁｪｯｸ
            WorkBool = i4()

        Catch ex As Exception
            ' The error is logged under the same sub-unit code that 疥 opened.
            k1(12, ex)
            WorkBool = False
        End Try

        畴(12)      '処理単位サブ区分

        'ｷｬﾝｾﾙｰﾎﾞﾀﾝ押下時の問合せあり
        If DOPL.祕(za, 9) = "L"c Then
            ' When character 9 of za is 'L', ge() supplies the close result in 閠. An exception
            ' from ge() gives -1, the same value as when no query is made.
            Try
                nz(110)
                閠 = ge()
            Catch ex As Exception
                k1(110, ex)
                閠 = -1
            End Try

            ' A CLOSE_Deny result leaves state for 畴(110); any other result resets the forbidden
            ' cursor instead.
            If 閠 = CLOSE_Deny Then
                畴(110)
            Else
                ResetForbiddenCursor(110)
            End If
        Else
            閠 = -1
            ' With no cancel query configured, 閠 is -1, which the steps below treat like an
            ' accepted close.
            ResetForbiddenCursor(110)
        End If

        ' A zero 閠 means the close should be refused. A local close cannot be refused, so 閠 is
        ' forced to 1, with a debug message when DebugConfig is set and CloseCode is 11.
        If 閠 = 0 Then

            If isLocal Then
                If DebugConfig AndAlso CloseCode = 11 Then
                    '' Debug 支援メッセージ出力
                    豁(myForm, _
                       DOPL.舂() & "画面対応 (" & MainForm & ") の Close の戻り値が CLOSE_Deny ですが､ フォームは Closed 状態なので Close を拒否することはできません。", _
                       MsgBoxStyle.Exclamation, _
                       "デバッグ支援情報", _
                       Nothing _
                      )
                End If
                閠 = 1
            Else
                ' e is Nothing when the sequence is started from code rather than from a
                ' FormClosing event; then there is nothing to cancel.
                If e IsNot Nothing Then
                    FormPlatform.ClosingStatus(e, True) 'Closeを中止する
                End If
            End If
        End If


        ' When 閠 is still 0 (a refused remote close), none of the steps below run and the form
        ' stays shown.
        If 閠 = 0 Then

        Else

            ' For forms with a FormBaseId, -1 becomes 1. Such forms then take the flag-clearing
            ' branch of 豸 instead of the dispose branch.
            If FormBaseId <> -1 AndAlso 閠 = -1 Then
                閠 = 1
            End If

            ' This runs only when 嫐 is set and characters 1 and 5 of 婬 are both '1'. The text of
            ' MainFormObj from position 4 onward must also match ParentWindowName.
            If 嫐 AndAlso DOPL.祟(婬) = "1"c AndAlso DOPL.祓(婬, 5) = "1"c Then
                If DOPL.諠(MainFormObj, 4).Equals(ForAi21.ParentWindowName) Then
                    ' The form's size and position are copied into ForAi21, together with a
                    ' 10-space rectangle string and the parent handle. These go to 珞, and its
                    ' result is passed to CheckResult.
                    ForAi21.ParentWidth = FormPlatform.澣(myForm)
                    ForAi21.ParentHeight = FormPlatform.潛(myForm)
                    ForAi21.ParentLeft = FormPlatform.潯(myForm)
                    ForAi21.ParentTop = FormPlatform.濆(myForm)
                    ForAi21.Create_Bright_Rectangle_X = DOPL.諢(" "c, 10)
                    ForAi21.ParentHandle = ForAi21.GetParentWindowHandle()
                    ForAi21.Create_Bright_Result = ForAi21.珞(ForAi21.Create_Bright_Rectangle_X, ForAi21.ParentHandle, ForAi21.ParentWidth, ForAi21.ParentHeight, ForAi21.ParentLeft, ForAi21.ParentTop)
                    ForAi21.CheckResult(ForAi21.Create_Bright_Result, ForAi21.Create_Bright_Rectangle_X)

                End If
            End If

            ' The form is faded and hidden before any Close or 豸 call, as the existing comment
            ' requires.
            Fadeout()
            myForm.Hide() '必ず最初にコールする
            ' A local close accepts only CloseCode 11 or 12; any other code throws.
            If isLocal Then
                ' Code 11 finishes in 豸 with the 閠 computed above.
                If CloseCode = 11 Then
                    豸()

                ElseIf CloseCode = 12 Then
                    閠 = -1
                    閭 = True
                    閧 = True
                    ' Code 12 forces the dispose branch (閠=-1) and sets both flags before closing
                    ' the form.
                    myForm.Close()
                Else
                    Throw New WorkFrameException("35310,ClosingHelper")
                End If
            Else
                ' A remote close without an event closes the form directly, after setting both
                ' flags.
                If e Is Nothing Then
                    閭 = True
                    閧 = True
                    myForm.Close()
                Else
                    ' 閭 is left unchanged when 閠 is 1; 閧 is always set.
                    If 閠 <> 1 Then
                        閭 = True 'フォーム終結処理指示
                    End If
                    閧 = True
                    ' ClosingStatus(e, False) is applied only when the event carries a real close
                    ' reason.
                    If e.CloseReason <> System.Windows.Forms.CloseReason.None Then
                        FormPlatform.ClosingStatus(e, False)
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Form View 自己終結 ﾌﾗｸﾞ初期化 必ずコールされる
    ''' </summary>
    ''' <remarks>literal オーバライド</remarks>
    Friend Overrides Sub 豸()
        ' Only 閠 values 1 and -1 act here; 0 or any other value leaves every flag untouched.
        Select Case 閠
            Case 1
                ' 閭 is cleared so the form stays usable.
                If 閭 Then
                    閭 = False 'フォーム終結処理指示 - クリア
                End If

                ' A result of 1 after 閨 has already been set (the -1 branch ran before) is treated
                ' as an error.
                If 閨 Then  'Closedプロセス完了
                    Throw New WorkFrameException("35360,ClosedHelper")
                End If

            ' 閨 is set before Dispose, so a later call with 閠=1 raises the error above.
            Case -1
                閨 = True  'Closedプロセス発生

                Me.Dispose(True)
                ' Inside this branch 閠 is -1, so the test always passes. nn() then runs only when
                ' neither 嶽 nor 瘟 is set.
                If 閠 = -1 OrElse FormBaseId = -1 Then
                    If 嶽 OrElse 瘟 Then
                    Else
                        nn()
                    End If
                End If

        End Select

    End Sub


#End Region

#Region "Assimilation-Function"
    ''' <summary>
    ''' DeList の入力可否の一括制御
    ''' </summary>
    ''' <param name="topPx">表示行始点</param>
    ''' <param name="block">2=Body,3=EBody</param>
    ''' <param name="inOkKind">0=NOP</param>
    ''' <remarks></remarks>
    Friend Overrides Sub 贔(ByVal topPx As Integer, ByVal block As Byte, ByVal inOkKind As Integer)
        Dim tx As Integer
        Dim px As Integer
        Dim endPx As Integer
        Dim item As ItemBase


        ' With inOkKind 0 the per-item loop is skipped, but the control pass below still runs with
        ' 0.
        If inOkKind <> 0 Then
            px = topPx
            ' The item range is [topPx, topPx+BodyV) for block 2 and [topPx, topPx+EBodyV) for
            ' block 3. Example: topPx=10 and BodyV=3 visit items 10, 11 and 12.
            Select Case block
                Case 2  'BODY
                    endPx = topPx + BodyV
                Case 3
                    endPx = topPx + EBodyV
                Case Else
                    Throw New WorkFrameException("17190,PerformSetDeInO")
            End Select
            Do While px < endPx
                item = nb(px)
                ' Kind 1 calls 啣 and kind 2 calls 啌. Kind 3 and any other value leave the item
                ' unchanged.
                Select Case inOkKind
                    Case 3
                        '何もしない
                    Case 1
                        item.啣()
                    Case 2
                        item.啌()
                    Case Else
                        '何もしない
                End Select
                px += 1
            Loop
        End If

        ' The control range starts at the tx that 贄 gives for topPx and spans BodyN or EBodyN
        ' controls. A negative tx skips both the control pass and the hook.
        tx = 贄(topPx)
        If tx >= 0 Then
            ' The block is checked again here because the first check runs only when inOkKind is
            ' non-zero.
            Select Case block
                Case 2 'BODY
                    贍(tx, tx + BodyN - 1, inOkKind)

                Case 3
                    贍(tx, tx + EBodyN - 1, inOkKind)

                Case Else
                    Throw New WorkFrameException("17190,PerformSetDeInO")
            End Select

            ' When character 22 of za is 'L', hook 123 (h7) runs between nz and 疉. A failure is
            ' logged and WorkBool is set to False.
            If DOPL.祕(za, 22) = "L"c Then
                疂 = 疔
                Try
                    nz(123)
                    WorkBool = h7()
                Catch ex As Exception
                    k1(123, ex)
                    WorkBool = False
                End Try
                疉(123)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rel Info 設定
    ''' </summary>
    ''' <param name="item"></param>
    ''' <remarks></remarks>
    Friend Overrides Sub 贖(ByVal item As ItemBase)

        Dim tx As Integer
        Dim kind As Short

        ' Items whose CpPx has no control are skipped.
        tx = 贄(item.CpPx)
        If tx < 0 Then
            Return
        End If


        ' A tx in the gap after the body block or the gap after the EBody block is ignored.
        If tx >= BodyEndTx AndAlso tx < EBodyTx Then
            Return
        ElseIf tx >= EBodyEndTx AndAlso tx < TailTx Then
            Return
        Else
            kind = item.TypeA
            ' Only TypeA codes 79, 67 and 86 reach 巵; every other type returns. The first two
            ' branches are empty on purpose so that they fall through.
            If kind = 79 OrElse kind = 67 Then    '"O" / "C"
            ElseIf kind = 86 Then
            Else
                Return
            End If
        End If
        巵(tx, (item.AutoEnter And 256) = 256)

    End Sub


    ''' <summary>
    ''' [非公開] Body 行内に ItemType='Q' の項目が含まれる場合のフック Response or フック Check 関数呼出当該文書
    ''' </summary>
    ''' <param name="px">op index</param>
    ''' <remarks></remarks>
    Friend Overrides Sub 赧(ByVal px As Integer)
        Dim tx As Integer
        ' Work happens only when px has no control (tx < 0), meaning its row is not on screen.
        tx = 贄(px)
        If tx < 0 Then
            ' Body rows are numbered from BodyPx in steps of BodyV. Example: BodyPx=5, BodyV=3,
            ' px=12 gives (12-5)\3 = 2. EBody rows are numbered the same way from EBodyPx.
            If BodyN > 0 AndAlso px < EBodyPx Then
                貶((px - BodyPx) \ BodyV, False)

            ElseIf EBodyN > 0 AndAlso px >= EBodyPx Then
                賈((px - EBodyPx) \ EBodyV, False)

            End If
        End If
    End Sub

    ''' <summary>
    ''' [非公開] Response(Check) 関数からコール口 ChOprtLater() が呼ばれたときの処理
    ''' </summary>
    ''' <remarks></remarks>
    Friend Overrides Sub 赭()
        ' Outside DebugConfig this call does nothing. With 孀 set, the message also lists the
        ' Derived hooks as valid callers.
        If DebugConfig Then
            If 孀 Then
                '' Debug 支援メッセージ出力
                豁(myForm, _
                   DOPL.舂() & "メソッド ChOprtLater は､ フックメソッド Response または Check 類または RelCheck 類または Derived 類の中でないと有効に機能しません。", _
                   MsgBoxStyle.Exclamation, _
                   "デバッグ支援情報", _
                   Nothing _
                  )
            Else
                '' Debug 支援メッセージ出力
                豁(myForm, _
                   DOPL.舂() & "メソッド ChOprtLater は､ フックメソッド Response または Check 類または RelCheck 類の中でないと有効に機能しません。", _
                   MsgBoxStyle.Exclamation, _
                   "デバッグ支援情報", _
                   Nothing _
                  )
            End If
        End If
    End Sub

    Friend Overrides Sub 趁()
        ' With 嫐 set, block 1 is made active and every control from 0 to ControlsC-1 is passed to
        ' 贍 with kind 0. In both branches 嶐 ends at -1.
        If 嫐 Then
            kl(5)
            ActiveBlockNo = 1
            贍(0, ControlsC - 1, 0)
            嶐 = -1
        ElseIf 鍮 Then

            嶐 = -1
        End If
    End Sub

    ''' <summary>
    ''' Text item 初期化処理
    ''' </summary>
    ''' <param name="position">byte</param>
    ''' <remarks></remarks>
    Friend Overrides Sub 贐(ByVal position As Byte)
        ' Position 1 covers the controls before BodyTx, and position 4 covers TailTx up to the
        ' last control. Body and EBody controls are never touched here.
        Select Case position
            Case 1
                '* IN Body item
                贍(0, BodyTx - 1, 0)

            Case 4
                '* IN Footer item
                贍(TailTx, ControlsC - 1, 0)

            Case Else
                ' Any other position is rejected.
                Throw New WorkFrameException("85710,ReInitializeTabStopLocalOrOp")
        End Select
    End Sub

    ''' <summary>
    ''' 操作 ID に応じた処理の実行
    ''' </summary>
    ''' <param name="opId">OpId</param>
    ''' <returns>処理結果</returns>
    ''' <remarks></remarks>
    Protected Overrides Function mv(ByVal opId As Integer) As Integer
        ' The function name mv is the return variable, so a branch that assigns nothing returns 0.
        ' Many cases first call 趾 unless 嫦 is set.
        Dim ctl As Control
        Dim opResult As Integer
        Dim ctlText As String
        Select Case opId

            Case 1 '* F1 Operation
                If Not 嫦 Then
                    趾()
                End If
                ' F1 beeps in Mode 1 unless 孀 is set; otherwise the result of 鍵 is returned.
                If Mode = 1 AndAlso Not 孀 Then
                    Beep()
                    mv = 0
                Else
                    mv = 鍵(Mode, False)
                End If

            Case 2 '* F2 Operation
                ' F2 beeps when 嫐 is unset and InitValStatus already equals Mode. It also returns
                ' 0 when 譽 reports "Cancel".
                If Not 嫐 AndAlso InitValStatus = Mode Then
                    Beep()
                    mv = 0
                ElseIf 譽("Cancel") Then
                    mv = 0
                Else
                    If Not 嫦 Then
                        趾()
                    End If
                    ' Mode 1 also clears all status, Mode 4 delegates to 弦, and every other mode
                    ' returns 1.
                    If Mode = 1 Then
                        Me.跂(False, False)
                        StatusClear(DriverSuper.STATUSCLEAR_AllClear)
                        opResult = 1
                    ElseIf Mode = 2 Then
                        Me.跂(False, False)
                        opResult = 1
                    ElseIf Mode = 4 Then
                        opResult = 弦()
                    Else
                        opResult = 1
                    End If
                    mv = opResult
                End If

            Case 3 '* F3 CUT End
                ' CloseCode is set before 豬 runs the close, so the closing code can read it.
                CloseCode = 39
                豬(Nothing)
                mv = 0

            Case 4 '* F4 BodyScrUp
                ' An incomplete current item is completed before the row test, so scrolling sees
                ' committed input.
                If IsCurrentItemIncomplete() Then
                    MakeCurrentItemComplete()
                End If

                If 跫() Then
                    ' The current row index is (Tx - BodyTx) \ BodyN + TopDe. Example: BodyTx=20,
                    ' BodyN=5, Tx=32, TopDe=3 gives 12\5+3 = 5. Action needs 5 < LastDe and 墫(De)
                    ' false; otherwise mv stays 0.
                    If (Tx - BodyTx) \ BodyN + TopDe < LastDe AndAlso Not 墫(De) Then
                        献()
                        mv = 1
                    Else
                        '何もしない
                    End If
                ElseIf 跣() Then
                    ' The EBody block uses the same formula with its own offsets, TopEDe and
                    ' LastEDe, gated by 墟.
                    If (Tx - EBodyTx) \ EBodyN + TopEDe < LastEDe AndAlso Not 墟(De) Then
                        献()
                        mv = 1
                    Else
                        '何もしない
                    End If
                Else
                    ' A cursor that is in neither block gets a beep.
                    Beep()
                    mv = 0
                End If

            Case 5 '* F5 BodyPf
                If Not 嫦 Then
                    趾()
                End If
                研(False, False)
                mv = 0
            ' Copying needs a TextBoxBase with non-empty text. A failed copy is passed to 碪 and
            ' not rethrown.
            Case 6 '* F6 ClipCopy
                ctl = DOPL.龝(myForm)
                If TypeOf ctl Is TextBoxBase Then
                    Dim copySource As TextBoxBase = CType(ctl, TextBoxBase)
                    ctlText = DOPL.諍(ctl)
                    If DOPL.禹(ctlText).Length <> 0 Then
                        Try
                            DOPL.謌(copySource)
                        Catch ex As Exception
                            DOPL.碪(ex.ToString)
                        End Try
                    Else
                        Beep()
                    End If
                Else
                End If
                mv = 0

            Case 7 '* F7 BodyScrDown
                If IsCurrentItemIncomplete() Then
                    MakeCurrentItemComplete()
                End If
                If Not 嫦 Then
                    趾()
                End If
                If 跫() Then
                    ' The test is <= here, unlike F4's <, so the last data row can scroll down.
                    If (Tx - BodyTx) \ BodyN + TopDe <= LastDe Then
                        跪()
                        Me.SetCursor(0)
                        mv = 1
                    End If
                ElseIf 跣() Then
                    If (Tx - EBodyTx) \ EBodyN + TopEDe <= LastEDe Then
                        跪()
                        Me.SetCursor(0)
                        mv = 1
                    End If
                Else
                    Beep()
                    mv = 0
                End If

            Case 8 '* F8 BodyAutoFix
                ' F8 uses the same <= row test. After 絹 it re-applies the current item to its
                ' control when both indices are valid.
                If 跫() Then
                    If (Tx - BodyTx) \ BodyN + TopDe <= LastDe Then
                        絹()
                        If Px >= 0 AndAlso Tx >= 0 Then
                            嵳(nb(Px), 闌(Tx))
                        End If
                        mv = 1
                    End If
                ElseIf 跣() Then
                    If (Tx - EBodyTx) \ EBodyN + TopEDe <= LastEDe Then
                        絹()
                        If Px >= 0 AndAlso Tx >= 0 Then
                            嵳(nb(Px), 闌(Tx))
                        End If
                        mv = 1
                    End If
                Else
                    Beep()
                    mv = 0
                End If

            Case 9 '* F9 HEADER Pf
                kq()
                mv = 0

            ' Paste also needs 啖 and 啜 to be true and 嚊 to be false; 孀 overrides the 嚊 check.
            Case 10  '* S-F1 ClipPaste
                If Not 嫦 Then
                    趾()
                End If
                ctl = DOPL.龝(myForm)
                If TypeOf ctl Is TextBoxBase Then
                    Dim pasteTarget As TextBoxBase = CType(ctl, TextBoxBase)
                    ctlText = DOPL.諍(ctl)
                    If DOPL.禹(ctlText).Length <> 0 Then
                        With nb(Px)
                            If .啖() AndAlso .啜() AndAlso (Not .嚊 OrElse 孀) Then
                                Try
                                    Dim cursorPos As Integer
                                    cursorPos = DOPL.繝(pasteTarget)
                                    ' With a positive cursorPos, the text is rebuilt from the part
                                    ' before 繖 and the part from 繖+cursorPos+1. If that leaves the
                                    ' text empty, 研 runs.
                                    If cursorPos > 0 Then
                                        DOPL.謌(pasteTarget)
                                        鑼(pasteTarget, _
                                           DOPL.秬(DOPL.諍(ctl), DOPL.繖(pasteTarget)) & _
                                           DOPL.諠(DOPL.諍(ctl), DOPL.繖(pasteTarget) + cursorPos + 1) _
                                          )
                                        If DOPL.諍(ctl) Is Nothing OrElse DOPL.禹(DOPL.諍(ctl)).Length = 0 Then
                                            研(False, False)
                                        End If
                                    Else
                                    End If
                                Catch ex As Exception
                                    DOPL.碪(ex.ToString)
                                End Try
                            Else
                                Beep()
                            End If
                        End With
                    Else
                        Beep()
                    End If
                Else
                End If
                ' The cursor is reset even when the paste was refused.
                Me.SetCursor(0)
                mv = 0

            Case 11 '* S-F2 HeaderScroll
                kq()
                mv = 0

            Case 12 '* S-F3 ClipChange
                If Not 嫦 Then
                    趾()
                End If
                ' S-F3 is available only in Mode 4 and above.
                If Mode < 4 Then
                    Beep()
                    mv = 0
                Else
                    mv = 賢()
                End If


            Case 13 '* S-F4 BodyScrUpQuick
                ' S-F4 completes the current item first, but S-F7 below does not. Both use the
                ' strict < LastDe test and always return 0.
                If IsCurrentItemIncomplete() Then
                    MakeCurrentItemComplete()
                End If
                If Not 嫦 Then
                    趾()
                End If
                If 跫() Then
                    If (Tx - BodyTx) \ BodyN + TopDe < LastDe Then
                        跌()
                    End If
                ElseIf 跣() Then
                    If (Tx - EBodyTx) \ EBodyN + TopEDe < LastEDe Then
                        跌()
                    End If
                Else
                    Beep()
                End If
                mv = 0

            Case 14 '* S-F7 BodyScrDownQuick
                If Not 嫦 Then
                    趾()
                End If
                If 跫() Then
                    If (Tx - BodyTx) \ BodyN + TopDe < LastDe Then
                        牽()
                    End If
                ElseIf 跣() Then
                    If (Tx - EBodyTx) \ EBodyN + TopEDe < LastEDe Then
                        牽()
                    End If
                Else
                    Beep()
                End If
                mv = 0

            Case 15 '* S-F9 BodyPf
                kq()
                mv = 0
            Case 16 '* A-F1 CUT MSG
                ' Closes with CloseCode 1, through the same 豬 path as F3.
                CloseCode = 1
                豬(Nothing)
                mv = 0

            Case 17 '* A-F3 RET
                ' RET needs valid Px and Tx, and an item where 囹 is true and 嚊 is false.
                If Px >= 0 AndAlso Tx >= 0 Then
                    Dim cur As ItemBase = nb(Px)
                    If cur.囹() AndAlso Not cur.嚊 Then
                        疇 = True

                        ' TpStr keeps its text up to 潘(Tx). The rest becomes padding of the same
                        ' display width, so the field width is unchanged.
                        cur.TpStr = DOPL.秬(cur.TpStr, 潘(Tx)) & 堡(LenWid(DOPL.諠(cur.TpStr, 潘(Tx) + 1)))

                        cur.喀()

                        ' The item must still own Px after 喀; a mismatch throws. 疇 stays set while
                        ' 煥 and 廂 run.
                        If cur.CpPx <> Px Then
                            Throw New WorkFrameException("72802,mv")
                        Else
                            煥(cur, True)
                        End If
                        廂(Tx, 灣(1))

                        疇 = False

                        cur.咼()

                    End If
                End If
                ' In Mode 3 the cursor stays where it is.
                If Mode <> 3 Then
                    CursorDirection = 1
                    癶 = False
                    WorkBool = CursorNext(Tx)
                End If
                mv = 0

            Case 18 '* A-F4 If defined Response
                '* フック：Response
                opResult = mw()

                ' The Response result from mw is kept. When character 21 of za is 'L', transaction
                ' reloads run while gd() is true, and each pass replaces opResult with ki().
                Executing = False
                If DOPL.祕(za, 21) = "L"c Then
                    疂 = 疔
                    Try
                        nz(122)

                        ' Operation is disabled during reloads. It is restored to True after the
                        ' block, even when an exception was logged.
                        Operable = False

                        Do While gd()       'transaction 再読込要求された

                            opResult = ki()
                        Loop

                    Catch ex As Exception
                        k1(122, ex)

                    End Try
                    疉(122)
                End If
                Operable = True

                mv = opResult

            Case 19  '* A-F9 CANCEL MSG
                ' The form is only hidden here; no CloseCode is set.
                Fadeout()
                myForm.Hide() '必ず最初にコールする
                mv = 0

            Case 20 '* F10 WorkExchange
                If Not 嫦 Then
                    趾()
                End If
                ' F10 is available only in Mode 3 and above.
                If Mode >= 3 Then
                    mv = 幻(True)
                Else
                    Beep()
                    mv = 0
                End If


            Case 21 '* A-F12 CLOSE
                ' Closes with CloseCode 19.
                CloseCode = 19
                豬(Nothing)
                mv = 0

            Case 22 '* S-F8 PrintCopy
                ' When 譽 reports "Hardcopy", nothing is printed. Otherwise the wait cursor is
                ' restored in Finally whatever happens.
                If 譽("Hardcopy") Then
                    mv = 0
                Else
                    Try
                        myForm.Cursor = Cursors.WaitCursor

                        テンキーのtrigger()


                    Catch ex As Exception
                        DOPL.碪(ex.ToString)
                    Finally
                        myForm.Cursor = Cursors.Default
                    End Try

                    mv = 0
                End If

            Case 23 '* HelpGuide
                ' Qx is found from Tx, and PxDe/PxEDe are set from De before the hook. Character
                ' Qx of zq chooses the action: 'H' with a local piece calls 謖(2500), 'h' calls 讒,
                ' and any other character does nothing.
                Qx = 鑽(Tx)
                PxDe = BodyV * De
                PxEDe = EBodyV * De
                Select Case DOPL.祕(zq, Qx)
                    Case "H"c
                        If RunOptionLocalPiece Then
                            謖(2500)
                        End If

                    Case "h"c
                        讒()
                End Select

                mv = 0

            Case 24 '* ContinueSearch
                If Not 嫦 Then
                    趾()
                End If
                ' ContinueSearch works only in Mode 4.
                If Mode <> 4 Then
                    Beep()
                    mv = 0
                Else
                    mv = 蛔(Mode, 0, True)
                End If

            Case 25 '* FieldSearch
                If IsCurrentItemIncomplete() Then
                    MakeCurrentItemComplete()
                End If

                If Not 嫦 Then
                    趾()
                End If
                ' When the row test passes, 跛's result is kept and Exit Select skips the mv = 0
                ' below.
                If 跫() Then
                    If (Tx - BodyTx) \ BodyN + TopDe < LastDe Then
                        mv = 跛()
                        Exit Select
                    End If
                ElseIf 跣() Then
                    If (Tx - EBodyTx) \ EBodyN + TopEDe < LastEDe Then
                        mv = 跛()
                        Exit Select
                    End If
                Else
                    Beep()
                End If
                mv = 0

            Case 47 '* ClipCut
                ' Unlike copy, cut does not check the control type before reading its text.
                ctl = DOPL.龝(myForm)
                ctlText = DOPL.諍(ctl)
                If DOPL.禹(ctlText).Length <> 0 Then
                    Try
                        DOPL.諛(ctl)
                    Catch ex As Exception
                        DOPL.碪(ex.ToString)
                    End Try
                    ' After a cut, the current item is re-applied to its control when both indices
                    ' are valid.
                    If Px >= 0 AndAlso Tx >= 0 Then
                        嵳(nb(Px), 闌(Tx))
                    End If
                Else
                    Beep()
                End If
                mv = 0
            Case 48 '* MultiINPF
                If Not 嫦 Then
                    趾()
                End If
                ctl = DOPL.龝(myForm)
                If TypeOf ctl Is TextBoxBase Then
                    ctlText = DOPL.諍(ctl)
                    If DOPL.禹(ctlText).Length <> 0 Then
                        With nb(Px)
                            ' Same checks as paste, but 孀 does not override 嚊 here. 諛 is followed
                            ' by 研, and any error is logged only.
                            If .啖() AndAlso .啜() AndAlso Not .嚊 Then
                                Try
                                    DOPL.諛(ctl)
                                    研(False, False)
                                Catch ex As Exception
                                    DOPL.碪(ex.ToString)
                                End Try
                            Else
                                Beep()
                            End If
                        End With
                    Else
                        Beep()
                    End If
                Else
                End If
                Me.SetCursor(0)
                mv = 0
            Case 49 '* MultiINKEY
                ctl = DOPL.龝(myForm)
                If TypeOf ctl Is TextBoxBase Then
                    Dim keyTarget As TextBoxBase = CType(ctl, TextBoxBase)
                    ' A key target whose index is ControlsC or above gets the text directly.
                    ' Otherwise the item found through 鑷 handles it with 嚶.
                    If DOPL.canPaste() Then
                        With nb(Px)
                            If .啖() AndAlso .啜() Then
                                Dim keyCtlIndex As Integer
                                keyCtlIndex = DOPL.稾(keyTarget)
                                If keyCtlIndex >= ControlsC Then
                                    FormPlatform.貭(keyTarget, DOPL.矍())
                                Else
                                    nb(鑷(keyCtlIndex)).嚶(keyTarget)
                                End If
                            End If
                        End With
                    End If
                End If
                mv = 0

            Case 26
                mv = mw()
            Case 27
                If Not 嫦 Then
                    趾()
                End If
                ' Mode 3 and above delegate to 減.
                If Mode >= 3 Then
                    mv = 減(True)
                Else
                    Beep()
                    mv = 0
                End If

            Case 28 '* PrevDataDisplay
                Qx = 鑽(Tx)
                PxDe = BodyV * De
                PxEDe = EBodyV * De
                ' Same dispatch as HelpGuide, using zv: 'M' calls 謖(2800) with a local piece, and
                ' 'm' runs hook 8 (j1) between 疥 and 疉.
                Select Case DOPL.祕(zv, Qx)
                    Case "M"c
                        If RunOptionLocalPiece Then
                            謖(2800)
                        End If

                    Case "m"c
                        '* PrevDataDisplay
                        疂 = 疔
                        Try
                            疥(8)

                            j1()

                        Catch ex As Exception
                            k1(8, ex)

                        End Try
                        疉(8)
                End Select

                mv = 0
            Case 29 'calc
                If Not 嫦 Then
                    趾()
                End If
                ' Mode 3 and above delegate to 源.
                If Mode >= 3 Then
                    mv = 源(True)
                Else
                    Beep()
                    mv = 0
                End If

            Case 30 '* CursorNext
                ' Cursor forward is suppressed in Mode 3, like RET.
                If Mode <> 3 Then
                    CursorDirection = 1

                    癶 = False

                    WorkBool = CursorNext(Tx)
                End If
                mv = 0
            Case 31 'next focus
                CursorDirection = 1
                癶 = False
                閼 = 県(Tx)
                ' A negative target from 県 means no move.
                If 閼 >= 0 Then
                    WorkBool = CursorNext(閼)
                End If
                mv = 0
            Case 32 'print
                kq()
                mv = 0

            Case 33 'codeconversion KeyInOkClass
                ctl = DOPL.龝(myForm)
                ' Code conversion applies only to a TextBox. With 孀 set it behaves like
                ' MultiINKEY.
                If TypeOf ctl Is TextBox Then
                    Dim codeTarget As TextBox = CType(ctl, TextBox)
                    '* 該当項目の状態チェック
                    Dim curItem As ItemBase = nb(Px)
                    If curItem.啖() AndAlso curItem.啜() AndAlso DOPL.canPaste() Then
                        Dim ctlIndex As Integer
                        Dim itemIndex As Integer
                        ctlIndex = DOPL.稾(codeTarget)
                        itemIndex = 鑷(ctlIndex)
                        If 孀 Then
                            If ctlIndex >= ControlsC Then
                                FormPlatform.貭(codeTarget, DOPL.矍())
                            Else
                                nb(itemIndex).嚶(codeTarget)
                            End If
                        Else
                            Dim keyCodes As String
                            Dim selLength As Integer
                            Dim tmptp As String
                            Dim keyChar As Char
                            Dim fieldWidth As Integer
                            Dim textWid As Integer

                            keyCodes = DOPL.矍()
                            selLength = FormPlatform.潦(codeTarget)
                            ' With no selection length, or a control beyond ControlsC, the raw
                            ' codes are inserted unchanged.
                            If selLength = 0 OrElse ctlIndex >= ControlsC Then
                                FormPlatform.貭(codeTarget, keyCodes)
                            Else
                                tmptp = keyCodes
                                keyCodes = String.Empty

                                '* 入力コードの点検と抽出
                                Do While tmptp IsNot Nothing AndAlso tmptp.Length <> 0
                                    ' Every character must pass 錮 for the item's KeyInOkClass. The
                                    ' first rejected one beeps and returns 0 at once, skipping
                                    ' Return mv. ChrW(0) characters are dropped.
                                    keyChar = DOPL.祟(tmptp)
                                    If Not 錮(keyChar, nb(itemIndex).KeyInOkClass) Then
                                        Beep()
                                        Return 0
                                    End If
                                    If keyChar <> ChrW(0) Then
                                        keyCodes = keyCodes & CStr(keyChar)
                                    End If
                                    tmptp = DOPL.諠(tmptp, 2)
                                Loop

                                ' The field width is the selection length minus 4. Example: a
                                ' length of 10 gives a width of 6.
                                fieldWidth = selLength - 4

                                ' Right-aligned text keeps the rightmost part and pads on the
                                ' left; other alignments keep the leftmost part and pad on the
                                ' right. Example: "12" at width 6 becomes four spaces then "12". 嚴
                                ' is set to 2 in both cases.
                                If FormPlatform.潭(codeTarget) = HorizontalAlignment.Right Then
                                    tmptp = RightWid(keyCodes, fieldWidth)
                                    textWid = LenWid(tmptp)
                                    If textWid < fieldWidth Then
                                        tmptp = 堡(fieldWidth - textWid) & tmptp
                                    End If
                                    nb(鑷(ctlIndex)).嚴 = 2
                                    鑼(codeTarget, tmptp)
                                    幃(codeTarget, fieldWidth, 濮)
                                Else
                                    tmptp = LeftWid(keyCodes, fieldWidth)
                                    textWid = LenWid(tmptp)
                                    If textWid < fieldWidth Then
                                        tmptp = tmptp & 堡(fieldWidth - textWid)
                                    End If
                                    nb(鑷(ctlIndex)).嚴 = 2
                                    鑼(codeTarget, tmptp)
                                End If

                            End If

                        End If

                    End If
                End If
                mv = 0

            Case 34 '* InputScreen
                If Not 嫦 Then
                    趾()
                End If
                ' Mode 3 and above delegate to 厳.
                If Mode >= 3 Then
                    mv = 厳(True)
                Else
                    Beep()
                    mv = 0
                End If

            Case 35 '* CursorBwd
                ' Cursor backward is suppressed in Mode 3.
                If Mode <> 3 Then
                    CursorDirection = 2

                    WorkBool = CursorPrev(Tx)
                End If
                mv = 0
            Case 36 'cursormove
                CursorDirection = 2

                閼 = 肩(Tx)
                ' The move starts one before the target from 肩, so CursorNext lands on the target
                ' itself.
                If 閼 >= 0 Then WorkBool = CursorNext(閼 - 1)
                mv = 0
            Case 37 '* SelectionView
                Qx = 鑽(Tx)
                PxDe = BodyV * De
                PxEDe = EBodyV * De
                ' Same dispatch using zt: 'R' calls 謖(3100) with a local piece, and 'r' calls 讚.
                Select Case DOPL.祕(zt, Qx)
                    Case "R"c
                        If RunOptionLocalPiece Then
                            謖(3100)
                        End If

                    Case "r"c
                        讚()

                End Select
                mv = 0
            Case 38
                ' Only Mode 2 runs the Response hook here.
                If Mode = 2 Then
                    mv = mw()
                Else
                    Beep()
                    mv = 0
                End If
            Case 50 'release/reinit
                If Not 嫦 Then
                    趾()
                End If
                ' Both reinit cases beep in Mode 2. They differ only in the second argument passed
                ' to 軒.
                If Mode = 2 Then
                    Beep()
                    mv = 0
                Else
                    mv = 軒(Mode, False, True)

                End If
            Case 39 'special release/reinit
                If Not 嫦 Then
                    趾()
                End If
                If Mode = 2 Then
                    Beep()
                    mv = 0
                Else
                    mv = 軒(Mode, True, True)
                End If

            Case 40 '* F11 画面終端 - ShutDown
                ' ShutDown closes with CloseCode 29. Case 41 reuses code 39, the same as F3.
                CloseCode = 29
                豬(Nothing)
                mv = 0
            Case 41 '* Not Exists
                CloseCode = 39
                豬(Nothing)
                mv = 0
            Case 42
                Qx = 鑽(Tx)
                PxDe = BodyV * De
                PxEDe = EBodyV * De

                ' 謙 runs only when a current item exists.
                If Px >= 0 Then
                    謙()
                End If
                mv = 0
            Case 43
                If Not 嫦 Then
                    趾()
                End If
                ' 跋 runs when either 跟 or 跼 is true; otherwise there is a beep.
                If 跟() Then
                    跋()
                ElseIf 跼() Then
                    跋()
                Else
                    Beep()
                End If
                mv = 0

            Case 44
                硯()
                mv = 0
            Case 45 '* CopyCtrlData
                If Not 嫦 Then
                    趾()
                End If
                ' CopyCtrlData works only in Mode 3.
                If Mode = 3 Then
                    mv = 蛬(Mode, 0, True)
                Else
                    Beep()
                    mv = 0
                End If
            Case 46 '* HackSelectionView
                kq()
                mv = 0

            Case Else
                ' An unknown opId is treated as an error instead of being ignored.
                Throw New WorkFrameException("72810,mv")
        End Select
        Return mv
    End Function

#End Region

End Class
