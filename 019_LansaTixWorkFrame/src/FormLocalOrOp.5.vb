' Routes the form's add command, recalculation requests, record fetches and control state changes
' to one of two paths, chosen from RunOptionLocalPiece and from the characters DOPL.碎 returns for
' za, zb or zc. All seven public Recalc methods follow one guard pattern: a RecalcMode check, then
' the flag 嬶, which is set for the duration of the work and cleared in Finally, so a nested Recalc
' call throws. The five record-fetch functions dispatch twice on a kind character, then display
' through 移動コマンド and 夲, and return 0, 1 or 3. SetEnabled and SetVisible apply a change at once, or
' queue a PropertyBlock while 幵 is True; ProcessSetPropertyQuery later drains that queue. The
' Start methods accept calls only while BeginPrgDone is still False.
Partial Public MustInherit Class FormLocalOrOp
    Inherits FormPlatform

    ''' <summary>
    ''' Set to True by StartInOutPresentation; no code in this file sets it back to False.
    ''' </summary>
    Friend 澹 As Boolean



    ''' <summary>
    ''' Returns 0 when nothing changed or the switch was refused. Returns 1 after the 214 shortcut
    ''' or a switch without display. After a successful switch with pb_Display True, it returns the
    ''' result of 現在行レコード取得. pi_OldMode is handed back to SetMode when the chosen path reports
    ''' failure. 嬾 is 1 during the main work and is reset to 0 on both normal exits.
    ''' </summary>
    Private Function 増加コマンド処理(ByVal pi_OldMode As Int32, ByVal pb_Display As Boolean) As Int32

        If Mode = 1 AndAlso Not pb_Display AndAlso Not 娉 Then '表示(Mode=1)時かつ増加起動でない時は何もしない

            Return 0

        ElseIf Mode = 4 AndAlso InitValStatus <> Mode AndAlso 嬾 = 0 AndAlso 譴("AppendC") Then '[お気に入り条件]

            ' This branch runs when Mode is 4, InitValStatus differs from Mode, 嬾 is 0 and
            ' 譴("AppendC") is True. The form is only activated and 0 is returned, before 嬾 or the
            ' mode is touched.
            myForm.Activate()
            Return 0

        End If

        嬾 = 1

        ' In SilentBatch runs this DOPL call pair is skipped. Otherwise any exception it raises is
        ' passed as text to DOPL.睹, and the command carries on.
        If Not SilentBatch Then
            Try
                DOPL.恠(DOPL.窖(myForm))
            Catch ex As Exception
                DOPL.睹(ex.ToString)
            End Try
        End If

        Dim ret As Boolean

        If Mode = 1 AndAlso Not 娉 AndAlso Not pb_Display Then

            ret = True

        Else

            ' DOPL.碎(za, 5) picks the path. 'C' with RunOptionLocalPiece goes through 謇 and reads
            ' 寶. 'L' takes the result of 瘠. Any other value, including 'C' without
            ' RunOptionLocalPiece, counts as success.
            Dim kind As Char = DOPL.碎(za, 5)

            If RunOptionLocalPiece AndAlso kind = "C"c Then

                謇(200, pb_Display)

                ret = 寶

                ' Shortcut case: 寶 is True, 佞 is set, pb_Display is False, and neither DOPL.碎(za,
                ' 13) nor DOPL.碎(zb, 13) is 'L'. Here 屁 must be 214, or 18820 is thrown. With 214,
                ' Mode must already be 1, or 18840 is thrown. Each section with BodyV or EBodyV
                ' above 0 is reset through 赱 or 赳, with 珱 True only around that call. The normal
                ' closing steps then run and 1 is returned.
                If ret AndAlso 佞 AndAlso Not pb_Display AndAlso DOPL.碎(za, 13) <> "L"c AndAlso DOPL.碎(zb, 13) <> "L"c Then

                    If 屁 = 214 Then

                        If Mode <> 1 Then
                            Throw New WorkFrameException("18840,AppendChkManager")
                        End If

                        If BodyV > 0 Then
                            珱 = True
                            赱(True, True)
                            珱 = False
                        End If

                        If EBodyV > 0 Then
                            珱 = True
                            赳(True, True)
                            珱 = False
                        End If

                        庠()
                        嬾 = 0
                        kj()

                        If Mode = 1 Then
                            幺()
                        End If

                        myForm.Activate()
                        Return 1

                    End If

                    Throw New WorkFrameException("18820,AppendChkManager")

                End If

                ' Every other outcome of the local 'C' path, including a False 寶, is accepted only
                ' when 屁 is 106. ret then decides below whether the mode switch is kept or rolled
                ' back.
                If 屁 <> 106 Then
                    Throw New WorkFrameException("18810,AppendChkManager")
                End If

            ElseIf kind = "L"c Then

                ret = 瘠()

            Else

                ret = True

            End If

        End If

        myForm.Activate()

        Dim result As Int32

        ' On success SetMode(1) runs before the display or non-display step. On failure SetMode
        ' receives pi_OldMode and the result is 0.
        If ret Then

            SetMode(1)

            If pb_Display Then

                ' 現在行レコード取得 returns 1 or 3, and that value becomes this command's result; 夲 is
                ' called after it.
                result = 現在行レコード取得()
                夲()

            Else

                跂(False, False)
                ' Without display, 跂 is called with both flags False and the result is fixed at 1.
                result = 1

            End If

        Else

            SetMode(pi_OldMode)
            result = 0

        End If

        庠()

        嬾 = 0

        ' These closing steps match the 214 shortcut: 庠, 嬾 back to 0, kj, then 幺 only if Mode is 1
        ' at this point. So after a rollback to another mode, 幺 is skipped.
        kj()

        If Mode = 1 Then
            幺()
        End If

        Return result

    End Function

#Region " RecalcAll "

    '-------------------------------------------------------------------
    ' 名前 : RecalcAll()
    ' 機能 : ボディとエクストラボディの(再)計算を遂行する
    ' 制限 : なし
    '-------------------------------------------------------------------
    Public Overrides Sub RecalcAll()

        瓲("RecalcAll")

        ' In RecalcMode the call throws unless 娉 is True. When 娉 lets it through and DebugConfig
        ' is set, a warning is still shown through 谺, and the work then continues.
        If Me.RecalcMode Then
            If Not 娉 Then
                Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (RecalcAll)｣")
            End If
            If DebugConfig Then
                谺(myForm, DOPL.膵() + "ローカル側でメソッド RecalcAll が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
            End If
        End If

        ' Re-entry guard: 嬶 is True while any Recalc method in this file is working. A Recalc call
        ' made from inside that work therefore throws its own number: 43910 here, 43920 to 43970
        ' for the others.
        If 嬶 Then
            Throw New WorkFrameException("43910,RecalcAll")
        End If

        嬶 = True
        ' Finally clears 嬶 even when the recalculation throws. Without it, every later Recalc call
        ' would fail the guard above.
        Try
            全体再計算(False, False)
        Finally
            嬶 = False
        End Try

    End Sub

#End Region

#Region " RecalcHd "

    '-------------------------------------------------------------------
    ' 名前 : RecalcHd
    ' 機能 : ヘッダを再計算する
    ' 制限 : RunOptionLocalPiece が True ならローカル部品で直接実行する。
    '       そうでなければ Post によるロジック部への要求を行う。
    '-------------------------------------------------------------------
    Public Overrides Sub RecalcHd()

        瓲("RecalcHd")

        If Me.RecalcMode Then
            If Not 娉 Then
                Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (RecalcHd)｣")
            End If
            If DebugConfig Then
                谺(myForm, DOPL.膵() + "ローカル側でメソッド RecalcHd が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
            End If
        End If

        If 嬶 Then
            Throw New WorkFrameException("43920,RecalcHd")
        End If

        嬶 = True

        Try
            ' DOPL.碎(zc, 1) governs the header. An exact 'R' together with RunOptionLocalPiece
            ' calls 鞫 with 1 and -1. Otherwise the same test on zc.ToUpper sends the call to 珞.
            ' When neither test matches, nothing is recalculated.
            If RunOptionLocalPiece AndAlso DOPL.碎(zc, 1) = "R"c Then

                鞫(1, -1, False)

            ElseIf DOPL.碎(zc.ToUpper, 1) = "R"c Then

                珞()

            End If
        Finally
            嬶 = False
        End Try

    End Sub

#End Region

#Region "RecalcBd"

    '-------------------------------------------------------------------
    ' 名前 : RecalcBd
    ' 機能 : ボディ行(新行を除く) [プロップの座標分] の再計算を行う
    ' 制限 : RunOptionLocalPiece が True ならローカル部品で直接実行する。
    '       そうでなければ Post によるロジック部への要求を行う。
    '-------------------------------------------------------------------
    Public Overrides Sub RecalcBd()

        瓲("RecalcBd")

        If Me.RecalcMode Then
            If Not 娉 Then
                Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (RecalcBd)｣")
            End If
            If DebugConfig Then
                谺(myForm, DOPL.膵() + "ローカル側でメソッド RecalcBd が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
            End If
        End If

        If 嬶 Then
            Throw New WorkFrameException("43930,RecalcBd")
        End If

        嬶 = True
        ' ボディ再計算 is called with pb_Moving False; it chooses its path from DOPL.碎(zc, 3).
        Try
            ボディ再計算(False)
        Finally
            嬶 = False
        End Try

    End Sub

#End Region

#Region " RecalcBdDe() "

    '-------------------------------------------------------------------
    ' 名前 : RecalcBdDe() 
    ' 機能 : ボディ行 De の再計算を行う
    ' 制限 : RunOptionLocalPiece が True ならローカル部品で直接実行する。
    '       そうでなければ Post によるロジック部への要求を行う。
    '-------------------------------------------------------------------
    Public Overrides Sub RecalcBdDe()

        瓲("RecalcBdDe")

        If Me.RecalcMode Then
            If Not 娉 Then
                Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (RecalcBdDe)｣")
            End If
            If DebugConfig Then
                谺(myForm, DOPL.膵() + "ローカル側でメソッド RecalcBdDe が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
            End If
        End If

        If 嬶 Then
            Throw New WorkFrameException("43940,RecalcBdDe")
        End If

        ' Works only when Px is at least BodyPx and below EBodyPx. For example, with BodyPx 10 and
        ' EBodyPx 20, Px 19 is recalculated and Px 20 returns quietly. This exit comes after the 嬶
        ' check but before 嬶 is set, so there is nothing to reset.
        If Me.Px < Me.BodyPx OrElse Me.Px >= Me.EBodyPx Then
            Exit Sub
        End If

        嬶 = True
        Try
            ボディDe再計算(False)
        Finally
            嬶 = False
        End Try

    End Sub

#End Region

#Region " RecalcEd "

    '-------------------------------------------------------------------
    ' 名前 : RecalcEd()
    ' 機能 : Px にあるエキストラボディ行(新行を除く) の再計算を行う
    ' 制限 : RunOptionLocalPiece が True ならローカル部品で直接実行する。
    '       そうでなければ Post によるロジック部への要求を行う。
    '-------------------------------------------------------------------

    Public Overrides Sub RecalcEd()

        瓲("RecalcEd")

        If Me.RecalcMode Then
            If Not 娉 Then
                Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (RecalcEd)｣")
            End If
            If DebugConfig Then
                谺(myForm, DOPL.膵() + "ローカル側でメソッド RecalcEd が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
            End If
        End If

        If 嬶 Then
            Throw New WorkFrameException("43950,RecalcEd")
        End If

        嬶 = True
        ' エキストラボディ再計算 is called with pb_Moving False; it decides from DOPL.碎(zc, 4).
        Try
            エキストラボディ再計算(False)
        Finally
            嬶 = False
        End Try

    End Sub

#End Region

#Region " RecalcEdDe() "

    '-------------------------------------------------------------------
    ' 名前 : RecalcEdDe()
    ' 機能 : ExtraBody の 行 De の再計算を行う。
    '       RunOptionLocalPiece が True ならローカル部品で直接実行する。
    '       そうでなければ Post によるロジック部への要求を行う。
    '-------------------------------------------------------------------
    Public Overrides Sub RecalcEdDe()

        瓲("RecalcEdDe")

        If Me.RecalcMode Then
            If Not 娉 Then
                Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (RecalcEdDe)｣")
            End If
            If DebugConfig Then
                谺(myForm, DOPL.膵() + "ローカル側でメソッド RecalcEdDe が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
            End If
        End If

        If 嬶 Then
            Throw New WorkFrameException("43960,RecalcEdDe")
        End If

        ' The extra body uses the same kind of range: Px must be at least EBodyPx and below
        ' TailPx, or the method returns without work.
        If Me.Px < Me.EBodyPx OrElse Me.Px >= Me.TailPx Then
            Exit Sub
        End If

        嬶 = True
        Try
            エキストラボディDe再計算(False)
        Finally
            嬶 = False
        End Try

    End Sub

#End Region

#Region " RecalcTl "

    '-------------------------------------------------------------------
    ' 名前 : RecalcTl
    ' 機能 : テイルの再計算をおこなう
    ' 制限 : RunOptionLocalPiece が True ならローカル部品で直接実行する。
    '       そうでなければ Post によるロジック部への要求を行う。
    '-------------------------------------------------------------------
    Public Overrides Sub RecalcTl()

        瓲("RecalcTl")

        If Me.RecalcMode Then
            If Not 娉 Then
                Throw New WorkFrameException("｢Recalc (再計算) モードでの呼出し (RecalcTl)｣")
            End If
            If DebugConfig Then
                谺(myForm, DOPL.膵() + "ローカル側でメソッド RecalcTl が Recalc (再計算) モードで呼び出されました。これは違反なので修正が必要です。", MsgBoxStyle.Exclamation, "デバッグ支援情報", Nothing)
            End If
        End If

        If 嬶 Then
            Throw New WorkFrameException("43970,RecalcTl")
        End If

        嬶 = True

        Try
            ' The tail uses DOPL.碎(zc, 2). The local branch calls 鞫 with 4 and -1; otherwise 獺
            ' runs when the upper-cased test matches.
            If RunOptionLocalPiece AndAlso DOPL.碎(zc, 2) = "R"c Then

                鞫(4, -1, False)

            ElseIf DOPL.碎(zc.ToUpper, 2) = "R"c Then

                獺()

            End If
        Finally
            嬶 = False
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' DOPL.碎(zc, 0) governs the full recalculation. 謫 receives both flags, 璢 receives only
    ''' pb_Moving, and 0 is returned when neither test matches.
    ''' </summary>
    Private Function 全体再計算(ByVal pb_Moving As Boolean, ByVal pb_Display As Boolean) As Int32

        If RunOptionLocalPiece AndAlso DOPL.碎(zc, 0) = "R"c Then

            Return 謫(pb_Moving, pb_Display)

        ElseIf DOPL.碎(zc.ToUpper, 0) = "R"c Then

            Return 璢(pb_Moving)

        End If

        Return 0

    End Function

    ''' <summary>
    ''' The local path passes pb_Moving to 鞫 together with 12 and -1. The other path passes it
    ''' through the field 竒, which holds it only around the 珥 call and is then set back to False.
    ''' </summary>
    Private Function ボディ再計算(ByVal pb_Moving As Boolean) As Int32

        If RunOptionLocalPiece AndAlso DOPL.碎(zc, 3) = "R"c Then

            Return 鞫(12, -1, pb_Moving)

        ElseIf DOPL.碎(zc.ToUpper, 3) = "R"c Then

            竒 = pb_Moving

            Dim ret As Int32 = 珥()

            竒 = False

            Return ret

        Else

            Return 0

        End If

    End Function

    Private Function ボディDe再計算(ByVal pb_Moving As Boolean) As Int32

        If RunOptionLocalPiece AndAlso DOPL.碎(zc, 3) = "R"c Then

            ' De is narrowed with CShort before it reaches 鞫 with 2, so a De outside the Int16
            ' range raises OverflowException.
            Return 鞫(2, CShort(De), pb_Moving)

        ElseIf DOPL.碎(zc.ToUpper, 3) = "R"c Then

            竒 = pb_Moving

            Dim ret As Int32 = 豁()

            竒 = False

            Return ret

        Else

            Return 0

        End If

    End Function

    Private Function エキストラボディ再計算(ByVal pb_Moving As Boolean) As Int32

        ' Both extra-body helpers test DOPL.碎(zc, 4). This whole-section call passes 13 and -1 to
        ' 鞫, mirroring the body's 12 and -1.
        If RunOptionLocalPiece AndAlso DOPL.碎(zc, 4) = "R"c Then

            Return 鞫(13, -1, pb_Moving)

        ElseIf DOPL.碎(zc.ToUpper, 4) = "R"c Then

            竒 = pb_Moving

            Dim ret As Int32 = 珎()

            竒 = False

            Return ret

        Else

            Return 0

        End If

    End Function

    Private Function エキストラボディDe再計算(ByVal pb_Moving As Boolean) As Int32

        If RunOptionLocalPiece AndAlso DOPL.碎(zc, 4) = "R"c Then

            ' This is the row-level variant: 鞫 receives 3 and the narrowed De. On the other path,
            ' 谿 runs with 竒 set to pb_Moving around it.
            Return 鞫(3, CShort(De), pb_Moving)

        ElseIf DOPL.碎(zc.ToUpper, 4) = "R"c Then

            竒 = pb_Moving

            Dim ret As Int32 = 谿()

            竒 = False

            Return ret

        Else

            Return 0

        End If

    End Function

#Region " MoveManager "


    ''' <summary>
    ''' The default overload always recalculates. The local 'C' branches of the fetch functions call
    ''' 移動コマンド(False) instead.
    ''' </summary>
    Private Sub 移動コマンド()
        移動コマンド(True)
    End Sub

    ''' <summary>
    ''' Order of steps: scroll counts are adjusted first. Then the optional recalculation runs with
    ''' 畄 and True. Only then are 貶 and 賈 called. A section whose BodyN or EBodyN is 0, or whose
    ''' DspTopDe or DspTopEDe is negative, skips its steps.
    ''' </summary>
    Private Sub 移動コマンド(ByVal pb_Recalc As Boolean)

        If BodyN > 0 Then
            AdjustScrlCount()
        End If
        If EBodyN > 0 Then
            AdjustEScrlCount()
        End If
        If pb_Recalc Then
            全体再計算(畄, True)
        End If
        If BodyN > 0 AndAlso DspTopDe >= 0 Then
            貶(DspTopDe, True)
        End If
        If EBodyN > 0 AndAlso DspTopEDe >= 0 Then
            賈(DspTopEDe, True)
        End If

    End Sub

#End Region

#Region " FirstManager "

    ''' <summary>
    ''' Returns 0 when 譴("FirstC") stops the fetch, 3 when the sampled 瓮 is not -1, and 1 otherwise.
    ''' 前行レコード取得 falls back here with pb_CheckCondition False, so that fallback skips the 譴 check.
    ''' </summary>
    Private Function 先頭レコード取得(ByVal pb_CheckCondition As Boolean) As Int32

        Dim kind As Char
        Dim p_ret As Int32

        '[お気に入り条件]

        If pb_CheckCondition AndAlso 譴("FirstC") Then

            Return 0

        End If

        蛬(Mode)

        寇(畄, False, True, False)

        ' DOPL.碎(za, 15) gives the kind. The first Select runs only with RunOptionLocalPiece. The
        ' second runs on every call: for 'L' it passes the result of gl to 孀, and for any kind
        ' other than 'L' or 'C' it zeroes LastDe and LastEDe.
        kind = DOPL.碎(za, 15)

        If RunOptionLocalPiece Then

            Select Case kind

                ' Local 'C' path: 謗 with 900, then LastDe and LastEDe go to 孀 and 孅. If LastDe is
                ' 0 or 佞 is False, 屁 must be 116, and execution continues below. Otherwise 屁 must
                ' be 213; the display is then done here and the function returns early. Any other
                ' 屁 throws.
                Case "C"c

                    謗(900, 畄)

                    孀(LastDe)
                    孅(LastEDe)

                    If LastDe = 0 OrElse Not 佞 Then

                        If 屁 <> 116 Then
                            Throw New WorkFrameException("18720,FirstManager")
                        End If

                    Else

                        If 屁 = 213 Then

                            移動コマンド(False)
                            夲()

                            If 瓮 <> -1 Then
                                Return 3
                            End If

                            Return 1

                        End If

                        Throw New WorkFrameException("18725,FirstManager")

                    End If

                ' Local non-'C' kinds call 謠 first and still pass through the second Select.
                Case Else

                    謠(畄, False)

            End Select

        End If

        Select Case kind

            Case "L"c

                ' 孃 is True only while 孀 consumes the result of gl. An exception here is handed to
                ' k1 with 116 and turned into LastDe and LastEDe of 0 rather than propagated.
                ' 瓠(116) runs after either outcome.
                Try

                    nz(116)
                    孃 = True
                    孀(gl())
                    孃 = False
                    孅(LastEDe)

                Catch ex As Exception  ' エラーにしない

                    孃 = False
                    k1(116, ex)

                    LastDe = 0
                    LastEDe = 0

                End Try

                瓠(116)

            Case "C"c

            Case Else

                LastDe = 0
                LastEDe = 0

        End Select

        ' 瓮 is sampled before the display steps. If the sampled value is not -1, it is written
        ' back after them, replacing anything they stored, and 3 is returned.
        p_ret = 瓮

        ' With LastDe 0, 譴("FirstCm") decides: False calls 跂 with 畄 and False, while True still
        ' runs the full move and display.
        If LastDe = 0 Then '（ボディは先頭の明細が存在しない）
            If Not 譴("FirstCm") Then
                跂(畄, False)
            Else
                移動コマンド()
                夲()
            End If
        Else
            移動コマンド()
            夲()
        End If

        If p_ret <> -1 Then
            瓮 = p_ret
            Return 3
        End If

        Return 1

    End Function

#End Region

#Region " NextManager "

    ''' <summary>
    ''' Same structure as 先頭レコード取得, with DOPL.碎(za, 17), 謗 with 1400, 屁 118 and gs on the 'L' path.
    ''' It differs in the fallback below.
    ''' </summary>
    Private Function 次行レコード取得(ByVal pb_CheckCondition As Boolean) As Int32

        Dim kind As Char
        Dim p_ret As Int32

        '[お気に入り条件]

        If pb_CheckCondition AndAlso 譴("NextC") Then

            Return 0

        End If

        蛬(Mode)

        寇(畄, False, True, False)

        kind = DOPL.碎(za, 17)

        If RunOptionLocalPiece Then

            Select Case kind

                Case "C"c

                    謗(1400, 畄)

                    孀(LastDe)
                    孅(LastEDe)

                    If LastDe = 0 OrElse Not 佞 Then

                        If 屁 <> 118 Then
                            Throw New WorkFrameException("18730,NextCmManager")
                        End If

                    Else

                        If 屁 = 213 Then

                            移動コマンド(False)
                            夲()

                            If 瓮 <> -1 Then
                                Return 3
                            End If

                            Return 1

                        End If

                        Throw New WorkFrameException("18735,NextCmManager")

                    End If

                Case Else

                    謠(畄, False)

            End Select

        End If

        Select Case kind

            Case "L"c

                Try

                    ' An exception from gs goes to k1 with 118 and leaves LastDe and LastEDe at 0.
                    nz(118)
                    孃 = True
                    孀(gs())
                    孃 = False
                    孅(LastEDe)

                Catch ex As Exception '　エラーにしない

                    孃 = False
                    k1(118, ex)

                    LastDe = 0
                    LastEDe = 0

                End Try

                瓠(118)

            Case "C"c

            Case Else

                LastDe = 0
                LastEDe = 0

        End Select

        p_ret = 瓮

        If LastDe = 0 Then '（ボディは次の明細が存在しない）
            If Not 譴("NextCm") Then
                ' With LastDe 0 and 譴("NextCm") False, the call turns into a last-record fetch
                ' without its condition check. That result, 1 or 3, is returned directly, and the
                ' 瓮 restore below is skipped.
                Return 終端レコード取得(False)
            Else
                移動コマンド()
                夲()
            End If
        Else
            移動コマンド()
            夲()
        End If

        If p_ret <> -1 Then
            瓮 = p_ret
            Return 3
        End If

        Return 1

    End Function

#End Region

#Region " CurrentManager "

    Private Function 現在行レコード取得() As Int32

        ' Unlike the other fetches, this one has no condition check and no 蛬 call. It uses
        ' DOPL.碎(za, 19), 謗 with 500, 屁 120 and gh. 増加コマンド処理 calls it after a successful switch
        ' with display.
        Dim kind As Char
        Dim p_ret As Int32

        寇(畄, False, True, False)

        kind = DOPL.碎(za, 19)

        If RunOptionLocalPiece Then

            Select Case kind

                Case "C"c

                    謗(500, 畄)

                    孀(LastDe)
                    孅(LastEDe)

                    If LastDe = 0 OrElse Not 佞 Then

                        ' Here 213 is also accepted when LastDe is 0 or 佞 is False. In that case
                        ' the function carries on to the display steps instead of returning early.
                        If 屁 <> 120 AndAlso 屁 <> 213 Then
                            Throw New WorkFrameException("18740,CurrentManager")
                        End If

                    Else

                        If 屁 = 213 Then

                            移動コマンド(False)
                            夲()

                            If 瓮 <> -1 Then
                                Return 3
                            End If

                            Return 1

                        End If

                        Throw New WorkFrameException("18745,CurrentManager")

                    End If

                Case Else

                    謠(畄, False)

            End Select

        End If

        Select Case kind

            Case "L"c

                Try

                    nz(120)
                    孃 = True
                    孀(gh())
                    孃 = False
                    孅(LastEDe)

                Catch ex As Exception  ' エラーにしない

                    孃 = False
                    k1(120, ex)

                    LastDe = 0
                    LastEDe = 0

                End Try

                瓠(120)

            Case "C"c

            Case Else

                LastDe = 0
                LastEDe = 0

        End Select

        p_ret = 瓮

        If LastDe = 0 Then '（ボディは現在行の明細が存在しない）
            If Not 譴("Current") Then
                跂(畄, False)
            Else
                移動コマンド()
                夲()
            End If
        Else
            移動コマンド()
            夲()
        End If

        If p_ret <> -1 Then
            瓮 = p_ret
            Return 3
        End If

        Return 1

    End Function

#End Region

    ''' <summary>
    ''' CloseCode 29 skips both 譴 checks. Otherwise 譴("EndCk") is asked when InitValStatus differs
    ''' from Mode, and 譴("EndCm") when it equals Mode. A True answer passes pm_e and True to
    ''' FormPlatform.廈, but only when pm_e is not Nothing, and ends the method. 謌 runs only when 鐔
    ''' and 鏤 are both False, and it receives pm_e even when that is Nothing.
    ''' </summary>
    Friend Overrides Sub 豬(ByVal pm_e As System.ComponentModel.CancelEventArgs)

        '[お気に入り条件]

        If CloseCode = 29 Then

        ElseIf InitValStatus <> Mode Then

            If 譴("EndCk") Then
                If pm_e IsNot Nothing Then
                    FormPlatform.廈(pm_e, True)
                End If
                Exit Sub
            End If

        ElseIf 譴("EndCm") Then

            If pm_e IsNot Nothing Then
                FormPlatform.廈(pm_e, True)
            End If
            Exit Sub

        End If

        If 鐔 = False AndAlso 鏤 = False Then

            謌(pm_e, False)

        End If

    End Sub

#Region " PrevManager "

    '-------------------------------------------------------------------
    ' 名前 : PrevManager
    ' 機能 : 前行を取得し、表示する
    '-------------------------------------------------------------------

    Private Function 前行レコード取得(ByVal pb_CheckCondition As Boolean) As Int32

        ' This fetch uses DOPL.碎(za, 18), 謗 with 1600, 屁 119, and gt on the 'L' path.
        Dim kind As Char
        Dim p_ret As Int32

        '[お気に入り条件]

        If pb_CheckCondition AndAlso 譴("PrevC") Then

            Return 0

        End If

        蛬(Mode)

        寇(畄, False, True, False)

        kind = DOPL.碎(za, 18)

        If RunOptionLocalPiece Then

            Select Case kind

                Case "C"c

                    謗(1600, 畄)

                    孀(LastDe)
                    孅(LastEDe)

                    If LastDe = 0 OrElse Not 佞 Then

                        If 屁 <> 119 Then
                            Throw New WorkFrameException("18750,PrevManager")
                        End If

                    Else

                        If 屁 = 213 Then

                            移動コマンド(False)
                            夲()

                            If 瓮 <> -1 Then
                                Return 3
                            End If

                            Return 1

                        End If

                        Throw New WorkFrameException("18755,PrevManager")

                    End If

                Case Else

                    謠(畄, False)

            End Select

        End If

        Select Case kind

            Case "L"c

                Try

                    nz(119)
                    孃 = True
                    孀(gt())
                    孃 = False
                    孅(LastEDe)

                Catch ex As Exception  '　エラーにしない

                    孃 = False
                    k1(119, ex)

                    LastDe = 0
                    LastEDe = 0

                End Try

                瓠(119)

            Case "C"c

            Case Else

                LastDe = 0
                LastEDe = 0

        End Select

        p_ret = 瓮

        If LastDe = 0 Then '（ボディは前の明細が存在しない）
            If Not 譴("PrevCm") Then
                ' With LastDe 0 and 譴("PrevCm") False, the first-record fetch runs without its
                ' condition check, and its result is returned unchanged.
                Return 先頭レコード取得(False)
            Else
                移動コマンド()
                夲()
            End If
        Else
            移動コマンド()
            夲()
        End If

        If p_ret <> -1 Then
            瓮 = p_ret
            Return 3
        End If

        Return 1

    End Function

#End Region

#Region " LastManager "

    '-------------------------------------------------------------------
    ' 名前 : LastManager
    ' 機能 : 最終行を取得し、表示する
    '-------------------------------------------------------------------

    Private Function 終端レコード取得(ByVal pb_CheckCondition As Boolean) As Int32

        ' This fetch uses DOPL.碎(za, 16), 謗 with 1300, 屁 117 and gr. With LastDe 0 and 譴("LastCm")
        ' False it calls 跂 instead of falling back to another fetch.
        Dim kind As Char
        Dim p_ret As Int32

        '[お気に入り条件]

        If pb_CheckCondition AndAlso 譴("LastC") Then

            Return 0

        End If

        蛬(Mode)

        寇(畄, False, True, False)

        kind = DOPL.碎(za, 16)

        If RunOptionLocalPiece Then

            Select Case kind

                Case "C"c

                    謗(1300, 畄)

                    孀(LastDe)
                    孅(LastEDe)

                    If LastDe = 0 OrElse Not 佞 Then

                        If 屁 <> 117 Then
                            Throw New WorkFrameException("18760,LastManager")
                        End If

                    Else

                        If 屁 = 213 Then

                            移動コマンド(False)
                            夲()

                            If 瓮 <> -1 Then
                                Return 3
                            End If

                            Return 1

                        End If

                        Throw New WorkFrameException("18765,LastManager")

                    End If

                Case Else

                    謠(畄, False)

            End Select

        End If

        Select Case kind

            Case "L"c

                Try

                    nz(117)
                    孃 = True
                    孀(gr())
                    孃 = False
                    孅(LastEDe)

                Catch ex As Exception '　エラーにしない

                    孃 = False
                    k1(117, ex)

                    LastDe = 0
                    LastEDe = 0

                End Try

                瓠(117)

            Case "C"c

            Case Else

                LastDe = 0
                LastEDe = 0

        End Select

        p_ret = 瓮

        If LastDe = 0 Then '（ボディは最終の明細が存在しない）
            If Not 譴("LastCm") Then
                跂(畄, False)
            Else
                移動コマンド()
                夲()
            End If
        Else
            移動コマンド()
            夲()
        End If

        If p_ret <> -1 Then
            瓮 = p_ret
            Return 3
        End If

        Return 1

    End Function

#End Region

    Public Sub StartInOutPresentation _
    (ByVal pm_ColorIndicate As System.Windows.Media.Brush, _
    ByVal pm_ColorMustInput As System.Windows.Media.Brush, _
    ByVal pm_ColorMayInput As System.Windows.Media.Brush)

        ' The three-brush form reuses the same indicate, must-input and may-input brushes for both
        ' the 11 and the 22 set.
        StartInOutPresentation(pm_ColorIndicate, pm_ColorMustInput, pm_ColorMayInput, pm_ColorIndicate, pm_ColorMustInput, pm_ColorMayInput)

    End Sub

    Public Sub StartInOutPresentation _
        (ByVal pm_ColorIndicate11 As System.Windows.Media.Brush, _
         ByVal pm_ColorMustInput11 As System.Windows.Media.Brush, _
         ByVal pm_ColorMayInput11 As System.Windows.Media.Brush, _
         ByVal pm_ColorIndicate22 As System.Windows.Media.Brush, _
         ByVal pm_ColorMustInput22 As System.Windows.Media.Brush, _
         ByVal pm_ColorMayInput22 As System.Windows.Media.Brush)

        瓲("StartInOutPresentation")

        If Me.BeginPrgDone Then
            Throw New WorkFrameException("｢BeginPrg フックメソッドの中からしか呼び出せません (StartInOutPresentation)｣")
        End If

        澹 = True

        ' All six brushes are stored before the loop, so every 嘛 call below comes after the
        ' properties hold their new values.
        Me.ColorIndicate11 = pm_ColorIndicate11
        Me.ColorMustInput11 = pm_ColorMustInput11
        Me.ColorMayInput11 = pm_ColorMayInput11
        Me.ColorIndicate22 = pm_ColorIndicate22
        Me.ColorMustInput22 = pm_ColorMustInput22
        Me.ColorMayInput22 = pm_ColorMayInput22

        ' Each index from 0 to ControlsC - 1 is passed through 鍖 and nb, and the resulting item
        ' receives its own index via 嘛. When ControlsC is 0, the loop does not run.
        For I As Int32 = 0 To ControlsC - 1
            Dim itemBase As ItemBase = nb(鍖(I))
            itemBase.嘛(I)
        Next I

    End Sub

    Public Sub StartBrightCaption _
        (ByVal pm_BackColorNormalLabel As System.Windows.Media.Brush, _
         ByVal pm_BackColorBrightLabel As System.Windows.Media.Brush, _
         ByVal pm_BackColorNormalButton As System.Windows.Media.Brush, _
         ByVal pm_BackColorBrightButton As System.Windows.Media.Brush)

        瓲("StartBrightCaption")

        ' This four-brush form sets 潸 to False and leaves 潺, 澆, 滷 and 漓 as they are. The
        ' eight-brush form below sets 潸 to True and fills them, so 潸 tells which overload ran
        ' last.
        If Me.BeginPrgDone Then
            Throw New WorkFrameException("｢BeginPrg フックメソッドの中からしか呼び出せません (StartBrightCaption)｣")
        End If
        濳 = True
        潛 = pm_BackColorNormalLabel
        潯 = pm_BackColorBrightLabel
        澀 = pm_BackColorNormalButton
        澁 = pm_BackColorBrightButton
        潸 = False

    End Sub

    Public Sub StartBrightCaption _
        (ByVal pm_BackColorNormalLabel As System.Windows.Media.Brush, _
         ByVal pm_BackColorBrightLabel As System.Windows.Media.Brush, _
         ByVal pm_BackColorNormalButton As System.Windows.Media.Brush, _
         ByVal pm_BackColorBrightButton As System.Windows.Media.Brush, _
         ByVal pm_ForeColorNormalLabel As System.Windows.Media.Brush, _
         ByVal pm_ForeColorBrightLabel As System.Windows.Media.Brush, _
         ByVal pm_ForeColorNormalButton As System.Windows.Media.Brush, _
         ByVal pm_ForeColorBrightButton As System.Windows.Media.Brush)

        瓲("StartBrightCaption")

        If Me.BeginPrgDone Then
            Throw New WorkFrameException("｢BeginPrg フックメソッドの中からしか呼び出せません (StartBrightCaption)｣")
        End If
        濳 = True
        潛 = pm_BackColorNormalLabel
        潯 = pm_BackColorBrightLabel
        澀 = pm_BackColorNormalButton
        澁 = pm_BackColorBrightButton
        潸 = True
        潺 = pm_ForeColorNormalLabel
        澆 = pm_ForeColorBrightLabel
        滷 = pm_ForeColorNormalButton
        漓 = pm_ForeColorBrightButton

    End Sub

    Public Sub StartFadeinFadeout()

        瓲("StartFadeinFadeout")

        If Me.BeginPrgDone Then
            Throw New WorkFrameException("｢BeginPrg フックメソッドの中からしか呼び出せません (StartFadeinFadeout)｣")
        End If

        ' Nothing happens when DOPL.腮 returns True. Otherwise myForm.Opacity is set to 0 and 皖 is
        ' set.
        If DOPL.腮() = False Then
            myForm.Opacity = 0
            皖 = True
        End If

    End Sub

    Public Sub SetEnabled(ByVal pm_control As System.Windows.Controls.Control, ByVal pm_Enabled As Boolean)

        If pm_control Is Nothing Then
            Throw New WorkFrameException("｢パラメタのコントロールが指定されていません (SetEnabled)｣")
        End If

        ' While 幵 is True the change is not applied; instead it is queued through 國 as a
        ' PropertyBlock tagged 16, which ProcessSetPropertyQuery later routes to DOPL.諄. Otherwise
        ' DOPL.諄 is called at once.
        If 幵 Then

            Dim block As PropertyBlock = New PropertyBlock(pm_control, pm_Enabled, CByte(16))

            國(block)

        Else

            DOPL.諄(pm_control, pm_Enabled)

        End If

    End Sub

    Public Sub SetEnabled(ByVal pm_control As System.Windows.Controls.MenuItem, ByVal pm_Enabled As Boolean)

        If pm_control Is Nothing Then
            Throw New WorkFrameException("｢パラメタの MenuItem が指定されていません (SetEnabled)｣")
        End If

        ' The MenuItem overload follows the same queue-or-apply rule as the Control overload.
        If 幵 Then

            Dim block As PropertyBlock = New PropertyBlock(pm_control, pm_Enabled, CByte(16))

            國(block)

        Else

            DOPL.諄(pm_control, pm_Enabled)

        End If

    End Sub

    Public Sub SetEnabled(ByVal ps_ControlName As String, ByVal pm_Enabled As Boolean)

        If ps_ControlName Is Nothing OrElse ps_ControlName.Length = 0 Then
            Throw New WorkFrameException("｢パラメタのコントロール名が指定されていません (SetEnabled)｣")
        End If

        ' An exact match for the name affects only that object. Without one, names are built from
        ' the given name, an underscore and DOPL.誥 of 0, 1, 2 and so on. Each object 潭 returns is
        ' changed, until a lookup returns Nothing. For example, no bare match but hits at 0 and 1
        ' changes two objects and stops at 2. No hit for the bare name or for 0 throws.
        Dim object0 As Object = 潭(ps_ControlName)
        Dim object1 As Object
        Dim index As Int32 = 0
        Dim controlName As String = ps_ControlName + "_" + DOPL.誥(index)

        If object0 Is Nothing Then

            object1 = 潭(controlName)

        Else

            object1 = object0

        End If

        If object1 Is Nothing Then
            Throw New WorkFrameException("｢パラメタのコントロール '" + ps_ControlName + "' が見つかりません (SetEnabled)｣")
        End If

        Do While object1 IsNot Nothing

            If 幵 Then

                Dim block As PropertyBlock = New PropertyBlock(object1, pm_Enabled, CByte(16))

                國(block)

            Else
                ' In immediate mode, objects that are neither Control nor MenuItem are skipped
                ' without error, and the loop still moves on to the next name. In queued mode,
                ' every found object is queued whatever its type.
                If TypeOf object1 Is System.Windows.Controls.Control Then
                    DOPL.諄(DirectCast(object1, System.Windows.Controls.Control), pm_Enabled)
                ElseIf TypeOf object1 Is System.Windows.Controls.MenuItem Then
                    DOPL.諄(DirectCast(object1, System.Windows.Controls.MenuItem), pm_Enabled)
                End If
            End If

            If object0 Is Nothing Then

                index += 1
                controlName = ps_ControlName + "_" + DOPL.誥(index)
                object1 = 潭(controlName)

            Else

                object1 = Nothing

            End If

        Loop

    End Sub

    Public Sub SetVisible(ByVal pm_control As System.Windows.Controls.Control, ByVal pm_Visible As Boolean)

        If pm_control Is Nothing Then
            Throw New WorkFrameException("｢パラメタのコントロールが指定されていません (SetVisible)｣")
        End If

        ' SetVisible uses tag 32 and DOPL.諍; otherwise it follows the same immediate-or-queued
        ' rule as SetEnabled.
        If 幵 Then

            Dim block As PropertyBlock = New PropertyBlock(pm_control, pm_Visible, CByte(32))

            國(block)

        Else

            DOPL.諍(pm_control, pm_Visible)

        End If

    End Sub

    Public Sub SetVisible(ByVal pm_control As System.Windows.Controls.MenuItem, ByVal pm_Visible As Boolean)

        If pm_control Is Nothing Then
            Throw New WorkFrameException("｢パラメタの MenuItem が指定されていません (SetVisible)｣")
        End If

        If 幵 Then

            Dim block As PropertyBlock = New PropertyBlock(pm_control, pm_Visible, CByte(32))

            國(block)

        Else

            DOPL.諍(pm_control, pm_Visible)

        End If

    End Sub

    Public Sub SetVisible(ByVal ps_ControlName As String, ByVal pm_Visible As Boolean)

        If ps_ControlName Is Nothing OrElse ps_ControlName.Length = 0 Then
            Throw New WorkFrameException("｢パラメタのコントロール名が指定されていません (SetVisible)｣")
        End If

        ' Name lookup works as in the string SetEnabled: one object for an exact match, otherwise
        ' the underscore series from 0 up to the first gap.
        Dim object0 As Object = 潭(ps_ControlName)
        Dim object1 As Object
        Dim index As Int32 = 0
        Dim controlName As String = ps_ControlName + "_" + DOPL.誥(index)

        If object0 Is Nothing Then

            object1 = 潭(controlName)

        Else

            object1 = object0

        End If

        If object1 Is Nothing Then
            Throw New WorkFrameException("｢パラメタのコントロール '" + ps_ControlName + "' が見つかりません (SetVisible)｣")
        End If

        Do While object1 IsNot Nothing

            If 幵 Then

                Dim block As PropertyBlock = New PropertyBlock(object1, pm_Visible, CByte(32))

                國(block)

            Else
                If TypeOf object1 Is System.Windows.Controls.Control Then
                    DOPL.諍(DirectCast(object1, System.Windows.Controls.Control), pm_Visible)
                ElseIf TypeOf object1 Is System.Windows.Controls.MenuItem Then
                    DOPL.諍(DirectCast(object1, System.Windows.Controls.MenuItem), pm_Visible)
                End If
            End If

            If object0 Is Nothing Then

                index += 1
                controlName = ps_ControlName + "_" + DOPL.誥(index)
                object1 = 潭(controlName)

            Else

                object1 = Nothing

            End If

        Loop

    End Sub

    ''' <summary>
    ''' Drains the queue, calling 圈 until it returns Nothing. The lowest bit of 圀 carries the
    ''' Boolean: an odd value means True and is reduced by 1. So 17 becomes 16 with True (DOPL.諄),
    ''' 33 becomes 32 with True (DOPL.諍), and 32 stays 32 with False. Tags that are not 16 or 32
    ''' after this step are dropped, and so are objects that are neither Control nor MenuItem.
    ''' </summary>
    Friend Sub ProcessSetPropertyQuery()

        Dim block As PropertyBlock

        block = 圈()
        Do While block IsNot Nothing

            Dim prop As Object = block.囿
            Dim prop19 As Byte = block.圀
            Dim pm_locked As Boolean = False
            If (prop19 Mod 2 = 1) Then
                pm_locked = True
                prop19 = CByte(prop19 - 1)
            End If
            If TypeOf prop Is System.Windows.Controls.Control Then
                Select Case prop19
                    Case 16
                        DOPL.諄(DirectCast(prop, System.Windows.Controls.Control), pm_locked)
                    Case 32
                        DOPL.諍(DirectCast(prop, System.Windows.Controls.Control), pm_locked)
                End Select
            ElseIf TypeOf prop Is System.Windows.Controls.MenuItem Then
                Select Case prop19
                    Case 16
                        DOPL.諄(DirectCast(prop, System.Windows.Controls.MenuItem), pm_locked)
                    Case 32
                        DOPL.諍(DirectCast(prop, System.Windows.Controls.MenuItem), pm_locked)
                End Select
            End If


            block = 圈()
        Loop

    End Sub

    ''' <summary>
    ''' pb_Initialize runs AdjustScrlCount, sets 垉 and TopDe to 0, then passes 澑 and the new TopDe
    ''' to FormPlatform.嶝. pb_ResetUndo sets UndoDeOp to 0 and ActiveDe to -1. Either part can run
    ''' alone.
    ''' </summary>
    Friend Overrides Sub 赱(ByVal pb_Initialize As Boolean, ByVal pb_ResetUndo As Boolean)

        If pb_Initialize Then

            AdjustScrlCount()

            垉 = 0

            Me.TopDe = 0
            FormPlatform.嶝(澑, TopDe)

        End If

        If pb_ResetUndo Then

            UndoDeOp = 0

            Me.ActiveDe = -1

        End If

    End Sub

    ''' <summary>
    ''' Extra-body counterpart of 赱, working on AdjustEScrlCount, 坿, TopEDe, 澎, UndoEDeOp and
    ''' ActiveEDe.
    ''' </summary>
    Friend Overrides Sub 赳(ByVal pb_Initialize As Boolean, ByVal pb_ResetUndo As Boolean)

        If pb_Initialize Then

            AdjustEScrlCount()

            坿 = 0

            Me.TopEDe = 0
            FormPlatform.嶝(澎, TopEDe)

        End If

        If pb_ResetUndo Then

            UndoEDeOp = 0

            Me.ActiveEDe = -1

        End If

    End Sub

End Class
