''' <summary>
''' 画面フックプロシージャを実行するドライバーの機能を提供する標準的な形のクラス
''' </summary>
Public MustInherit Class DriverCentral
  Inherits FormLocal

  ''' <summary>
  ''' セントラルフック部で発生した例外を表す文字列
  ''' </summary>
  Protected CentralHookException As String = String.Empty

  ''' <summary>
  ''' 単機能下位ドライバークラスの初期化を行うコンストラクタ
  ''' </summary>
  Protected Sub New(ByVal baseForm As FormBase, ByVal frm As Form, ByVal c As System.ComponentModel.IContainer, _
    ByVal owner As Control, ByVal client As Control, ByVal vscbar As VScrollBar, ByVal hscbar As VScrollBar)
    ' Passes every argument unchanged to the FormLocal constructor. DriverCentral adds no setup of
    ' its own.
    MyBase.New(baseForm, frm, c, owner, client, vscbar, hscbar)
  End Sub

  ''' <summary>
  ''' シーケンス機能を実行する直前に、活性化されているフックメソッドを実行する
  ''' </summary>
  Protected Overridable Function ViewStartHook(ByVal history As Boolean) As Boolean
    ' The default does nothing and returns False. ViewStart discards this return value, so
    ' whatever an override returns has no effect on that path.
    Return False
  End Function

  ''' <summary>
  ''' スーパークラス側の処理を起動する場合 true, 起動しない場合 false を返す
  ''' </summary>
  ''' <remarks>初期値は true (実行)が返されます。任意のタイミングで変更する必要がある場合はオーバーライドして下さい。</remarks>
  Protected Overridable Function UnconstrainedItemsHook() As Boolean
    ' EventHoutouDriver stores this result in WorkBool. When the hook throws, it also sets
    ' WorkBool to True, so a failed override behaves like this default.
    Return True
  End Function

  ''' <summary>
  ''' スーパークラス側のシーケンスを起動する場合 true, 起動しない場合 false を返す
  ''' </summary>
  ''' <remarks>初期値は true (実行)を返します。任意のタイミングで変更する必要がある場合はオーバーライドして下さい。</remarks>
  Protected Overridable Function UnconstrainedCheckHook() As Boolean
    ' EventHoutouDriver calls this through Select_(33) and writes the result to WorkBool. If both
    ' phases there run, this result overwrites the one from UnconstrainedItemsHook.
    Return True
  End Function

  ''' <summary>
  ''' 初始化完了の直後に、スーパークラス側の初始化完了処理を起動する場合 true, 起動しない場合 false を返す
  ''' </summary>
  ''' <remarks>初期値は true (実行)を返します。任意のタイミングで変更する必要がある場合はオーバーライドして下さい。</remarks>
  Protected Overridable Function InitCompleteHook(ByVal itemSeq As String) As Boolean
    ' InitCompDriver returns this value as its own result. When the hook throws, InitCompDriver
    ' uses True, so a failing override acts like this default.
    Return True
  End Function

  ''' <summary>
  ''' 画面対応の invokeCentral の戻り値
  ''' </summary>
  Protected Overridable Function ScreenCentral(ByVal arg As Object) As Object
    ' This runs only when a subclass does not override it. The console line appears only when
    ' DebugConfig is set, but the exception is thrown either way. InvokeCentralDriver catches it,
    ' hands it to PreparePrompt under code 142 and returns Nothing.
    If DebugConfig Then
      Console.WriteLine("■ デバッグ支援情報: 画面対応の invokeCentral の呼び出しに対応する Central フックメソッドが見つかりません。")
    End If
    ' The message is not "EmergencyExit". Unless kan is set, PreparePrompt therefore takes the
    ' ordinary-exception branch and records the full message and stack trace.
    Throw New WorkFrameException("｢Central フックメソッドが見つかりません (invokeCentral)｣")
  End Function

  ''' <summary>
  ''' 項目対応の invokeCentral の戻り値
  ''' </summary>
  Protected Friend Overridable Function ItemCentral(ByVal arg As Object) As Object
    ' The item name is read through GetItem(Qx). InvokeCentralDriver assigns Qx = index before
    ' calling here, so the name is that of the item the call was made for.
    If DebugConfig Then
      Console.WriteLine("■ デバッグ支援情報: 項目 '" & GetItem(Qx).ItemName & "' に関する invokeCentral の呼び出しに対応する Central フックメソッドが見つかりません。")
    End If
    ' InvokeCentralDriver catches this and passes it to PreparePrompt under code 37, then returns
    ' Nothing to its caller.
    Throw New WorkFrameException("｢Central フックメソッドが見つかりません (invokeCentral)｣")
  End Function

  ''' <summary>
  ''' 例外が発生した際の制御機構。
  ''' </summary>
  ''' <param name="fn">例外が発生した機能の機能コード</param>
  Protected Overrides Sub PreparePrompt(ByVal fn As Integer, ByVal ex As System.Exception)
    ' The emergency branch is taken for any WorkFrameException while kan is set, and for a
    ' WorkFrameException whose message is exactly "EmergencyExit" at any time. Every other
    ' exception goes to the else branch, including any non-WorkFrameException raised while kan is
    ' set.
    If TypeOf ex Is WorkFrameException AndAlso (kan OrElse ex.Message.Equals("EmergencyExit")) Then
      '
      ' EmergencyExit 例外の発生(kanセットの有無は問わない)
      '
      If CentralHookException Is Nothing OrElse CentralHookException.Length = 0 Then
        ' CentralHookException accumulates newest-first. When it is Nothing or empty it is simply
        ' replaced. Otherwise the new text goes in front, followed by two DOPL.NewLine and the
        ' older text.
        CentralHookException = "EmergencyExit がセントラル側で発せられました。"
      Else
        CentralHookException = "EmergencyExit がセントラル側で発せられました。" & DOPL.NewLine & DOPL.NewLine & CentralHookException
      End If
    Else
      '
      ' EmergencyExit 以外の例外
      '
      Dim msg As String = "(" & DOPL.FormatFunction(fn) & ")セントラル側の"

      ' The header wording is chosen by the first ComLib test that matches: outer, then central,
      ' then floating. If none of the three matches, msg keeps only the "(function)" prefix.
      ' Screen wording includes MainForm; item wording also includes the item name when Px allows
      ' it.
      If ComLib.IsOuterFunction(fn) Then
        '
        ' 画面対応
        '
        msg &= "画面対応のフックメソッド ｢" & Me.MainForm & " の " &
          ComLib.FunctionName(fn) & "｣ の中で次の例外が発生しました。"
      ElseIf ComLib.IsCentralFunction(fn) Then
        '
        ' 項目対応
        '
        If Px >= 0 Then
          ' 0 <= Px なら、添字が意味ある所を参照している。
          msg &= "項目対応のフックメソッド ｢" & Me.MainForm & " の " & GetItem(ItemIndex(Px)).ItemName & " の " & ComLib.FunctionName(fn) & "｣ の中で次の例外が発生しました。"
        Else
          ' Used when Px is negative, so GetItem(ItemIndex(Px)) is never evaluated and only the
          ' function name identifies the hook.
          msg &= "項目対応のフックメソッド ｢" & ComLib.FunctionName(fn) & "｣ の中で次の例外が発生しました。"
        End If
      ElseIf ComLib.IsFloatingFunction(fn) Then
        ' The multi-item wording names neither the form nor an item, only the function.
        msg &= "複数の項目に関係する処理 " & ComLib.FunctionName(fn) & " の中で次の例外が発生しました。"
      End If

      '
      ' 例外
      '
      If Me.EventLogCall(1, ex, msg & DOPL.NewLine & ex.Message & DOPL.NewLine & DOPL.StackTraceText(ex)) = 0 Then
        ' The console copy is written only when EventLogCall returns 0. Any other return value is
        ' treated as already logged, so nothing is printed. The console receives the same three
        ' parts sent to the log: header, exception message and stack trace.
        Console.WriteLine(msg)
        Console.WriteLine(ex.Message)
        Console.WriteLine(DOPL.StackTraceText(ex))
      End If

      ' After logging, msg is extended with the exception message and stack trace, each separated
      ' by a blank line. This way CentralHookException keeps the full detail and not just the
      ' header.
      msg &= DOPL.NewLine & DOPL.NewLine & ex.Message
      msg &= DOPL.NewLine & DOPL.NewLine & DOPL.StackTraceText(ex)
      ' Uses the same newest-first accumulation as the EmergencyExit branch. For example, after
      ' failures A then B the string reads B's text, a blank line, then A's text.
      If CentralHookException Is Nothing OrElse CentralHookException.Length = 0 Then
        CentralHookException = msg
      Else
        CentralHookException = msg & DOPL.NewLine & DOPL.NewLine & CentralHookException
      End If

    End If
  End Sub

  ''' <summary>
  ''' Runs ViewStartHook only when position 45 of BS_ST is 'C'. Any other character skips silently
  ''' and does not throw. SetFunction, PreparePrompt and Deactivate all use the same code 146.
  ''' </summary>
  Friend Sub ViewStart(ByVal history As Boolean)
    ' The kan test comes first, so nothing runs while kan is set, not even Deactivate.
    If kan Then Exit Sub

    If DOPL.StCk(BS_ST, 45) = "C"c Then
      Try
        ' SetFunction and the hook share one Try. If SetFunction throws, the hook is skipped, but
        ' Deactivate below still runs.
        SetFunction(146) : ViewStartHook(history)
      Catch ex As Exception
        PreparePrompt(146, ex)
      End Try
      ' Runs after success and after a caught failure alike, because PreparePrompt absorbs the
      ' exception.
      Deactivate(146)
    End If

  End Sub

  ''' <summary>
  ''' 誘導配置計算ドライバー
  ''' </summary>
  Friend Sub DerivedRelCheckDriver55()

    ' DerivedRelCheckDriver55 returns at once while kan is set. Otherwise it needs 'D' at position
    ' Qx of BS_DC.
    If kan Then Exit Sub

    ' When the character is not 'D', the WorkFrameException below is raised outside any Try. It
    ' therefore reaches the caller instead of PreparePrompt.
    If DOPL.StCk(BS_DC, Qx) = "D"c Then
      Dim t As Integer
      Try
        Select_(202)
        ' Px is saved before the check. If RunItemCheck(3) leaves Px different, the 6010 exception
        ' is thrown inside the Try and is recorded by PreparePrompt under code 202.
        ' Deactivate(202) still runs afterwards.
        t = Px
        ' The flag is set only around RunItemCheck(3). It is cleared directly after the call on
        ' the normal path.
        calledByDerivedRelChk = True
        RunItemCheck(3)
        calledByDerivedRelChk = False
        If Px <> t Then Throw New WorkFrameException("6010,DerivedRelCheckDriver55")
      Catch ex As Exception
        PreparePrompt(202, ex)
      End Try
      Deactivate(202)
    Else
      Throw New WorkFrameException("74530,DerivedRelCheckDriver55")

    End If
  End Sub

  ''' <summary>
  ''' 初始化完了検査ドライバー
  ''' </summary>
  Friend Sub DerivedRelCheckDriver44()

    ' alw is computed before the kan test. It is False only when Enter and CurItems are both True,
    ' and in that case the whole check is skipped.
    Dim alw As Boolean = Not (Enter AndAlso CurItems)

    If kan Then Exit Sub

    ' Three conditions must hold: reqInitComp, alw, and a character other than '-' at position Qx
    ' of BS_DC. Any other character is accepted here, and a failed condition skips silently
    ' instead of throwing.
    If reqInitComp AndAlso alw AndAlso DOPL.StCk(BS_DC, Qx) <> "-"c Then
      ' ImmInitDer is set before the Try and cleared only after Deactivate(202). It stays True
      ' through PreparePrompt and Deactivate as well.
      ImmInitDer = True
      Try
        Select_(202)
        Dim t As Integer = Px
        ' Both flags bracket RunItemCheck(3). The Catch clears them too, so neither remains True
        ' after the check throws or after the Px test fails.
        DerivedByInitVal = True
        calledByDerivedRelChk = True
        RunItemCheck(3)
        calledByDerivedRelChk = False
        DerivedByInitVal = False
        ' Uses the same Px guard as DerivedRelCheckDriver55, but with code 6040, so the recorded
        ' message tells the two drivers apart.
        If Px <> t Then Throw New WorkFrameException("6040,DerivedRelCheckDriver44")
      Catch ex As Exception
        calledByDerivedRelChk = False
        DerivedByInitVal = False
        PreparePrompt(202, ex)
      End Try
      Deactivate(202)
      ImmInitDer = False
    End If

  End Sub

  ''' <summary>
  ''' 関連チェックドライバー
  ''' </summary>
  Friend Sub RelCheckDriver()

    If kan Then Exit Sub

    ' BS_DC is upper-cased before it is read, so a lowercase 'd' at Qx also passes.
    ' DerivedRelCheckDriver55 compares BS_DC as it stands.
    If DOPL.StCk(BS_DC.ToUpper(), Qx) = "D"c Then
      Dim t As Integer
      Try
        Select_(202)
        t = Px
        ' RunItemCheck(1) runs without calledByDerivedRelChk or DerivedByInitVal set. The same Px
        ' guard applies, with code 6020.
        RunItemCheck(1)
        If Px <> t Then Throw New WorkFrameException("6020,RelCheckDriver")
      Catch ex As Exception
        PreparePrompt(202, ex)
      End Try
      Deactivate(202)
    Else
      ' A character mismatch is thrown to the caller, outside the Try.
      Throw New WorkFrameException("74535,RelCheckDriver")

    End If

  End Sub

  ''' <summary>
  ''' 画面イベント前後処理、無関係項目処理
  ''' </summary>
  Friend Sub EventHoutouDriver()
    ' Two independent phases follow. kan is tested again before the second, so if kan becomes set
    ' during the first phase, the second is skipped.
    If kan Then Exit Sub
    If DOPL.StCk(BS_ST, 37) = "C"c Then
      Try
        SetFunction(138)
        ' When the hook throws, WorkBool is forced to True. When both phases run, only the second
        ' phase's value survives in WorkBool.
        WorkBool = UnconstrainedItemsHook()
      Catch ex As Exception
        PreparePrompt(138, ex)
        WorkBool = True
      End Try
      ' Each phase closes with Finish using the code it opened with: 138 here, 33 below.
      Finish(138)
    End If

    If kan Then Exit Sub
    If DOPL.StCk(BS_LC, 32) = "C"c Then
      Try
        ' This phase reads position 32 of BS_LC and opens with Select_(33), where the first phase
        ' used SetFunction(138).
        Select_(33)
        WorkBool = UnconstrainedCheckHook()
      Catch ex As Exception
        PreparePrompt(33, ex)
        WorkBool = True
      End Try
      Finish(33)
    End If
  End Sub

  ''' <summary>
  ''' 初期化ドライバー
  ''' </summary>
  ''' <param name="history">履歴再生フラグ</param>
  Friend Sub InitDriver(ByVal history As Boolean, ByVal Default_ As Boolean)
    ' InitDriver has no flag check. InitItems runs whenever kan is clear. It passes False as the
    ' third argument, where the navigation drivers pass True.
    If kan Then Exit Sub
    Try
      Select_(214)
      InitItems(history, Default_, False)
    Catch ex As Exception
      PreparePrompt(214, ex)
    End Try
    ' Release(214) runs after both success and a caught failure.
    Release(214)
  End Sub

  ''' <summary>
  ''' 初期化完了ドライバー
  ''' </summary>
  Friend Function InitCompDriver() As Boolean

    ' Returns True while kan is set. This is the same value used when the hook throws, so callers
    ' get True whenever no hook result exists.
    If kan Then Return True

    '  初期化完了
    Try
      ' Prepare(ItemSeq) opens this step and Deactivate(109) closes it. There is no flag check. If
      ' Prepare throws, the hook is skipped and the result is True.
      Prepare(ItemSeq)
      InitCompDriver = InitCompleteHook(ItemSeq)
    Catch ex As Exception
      PreparePrompt(109, ex)
      InitCompDriver = True
    End Try
    Deactivate(109)

  End Function

  '*******************************************************************************************************************
  '    マスター機能ドライバー
  '*******************************************************************************************************************
  ''' <summary>
  ''' マスター機能
  ''' </summary>
  Friend Sub MasterDriver()


    ' MasterDriver needs 'M' at position Qx of BS_IT. Otherwise it throws 74560 to the caller.
    ' MasterHook's work is bracketed by Select_(8) and Release(8).
    If kan Then
      Exit Sub

    ElseIf DOPL.StCk(BS_IT, Qx) = "M"c Then
      Try
        Select_(8) : MasterHook()
      Catch ex As Exception
        PreparePrompt(8, ex)
      End Try

      Release(8)

    Else
      Throw New WorkFrameException("74560,MasterDriver")

    End If
  End Sub

  ''' <summary>
  ''' プロンプト機能ドライバー
  ''' </summary>
  Friend Overrides Function PromptDriver() As String

    ' Returns Nothing while kan is set, but ItemBase.PROMPT_NoValue when the hook throws. Callers
    ' must handle both values.
    If kan Then
      Return Nothing
    ElseIf DOPL.StCk(BS_PT, Qx) = "P"c Then
      Try
        ' Whatever PromptHook returns becomes the driver's result unchanged.
        Select_(4) : PromptDriver = PromptHook()
      Catch ex As Exception
        PreparePrompt(4, ex)
        PromptDriver = ItemBase.PROMPT_NoValue
      End Try
      Release(4)

    Else
      Throw New WorkFrameException("74580,PromptDriver")

    End If

  End Function

  ''' <summary>
  ''' ヘルプ機能ドライバー
  ''' </summary>
  Friend Overrides Sub HelpDriver()
    ' HelpDriver needs 'H' at position Qx of BS_HP. A mismatch throws 74550 outside the Try.
    If kan Then Exit Sub
    If DOPL.StCk(BS_HP, Qx) = "H"c Then
      Try
        Select_(5) : HelpHook()
      Catch ex As Exception
        PreparePrompt(5, ex)
      End Try
      Release(5)
    Else
      Throw New WorkFrameException("74550,HelpDriver")
    End If
  End Sub

  ''' <summary>
  ''' 表示文字列取得機能ドライバー
  ''' </summary>
  Friend Overrides Function UnpromptDriver(ByVal itemIndex As Integer, ByVal fm As Integer) As String
    ' UnpromptDriver reads the BS_UP flag at the itemIndex argument, not at Qx, and passes fm
    ' through to UnpromptHook. It returns Nothing both while kan is set and on failure.
    If kan Then
      UnpromptDriver = Nothing
    ElseIf DOPL.StCk(BS_UP, itemIndex) = "U"c Then
      Try
        Select_(16) : UnpromptDriver = UnpromptHook(fm)
      Catch ex As Exception
        PreparePrompt(16, ex)
        UnpromptDriver = Nothing
      End Try
      Release(16)
    Else
      Throw New WorkFrameException("74610,UnpromptDriver")
    End If
  End Function

  ''' <summary>
  ''' 初期化完了前処理ドライバー
  ''' </summary>
  Friend Overrides Sub PreReadyDriver()

    ' There are two phases: first the item level (BS_LC position 34, Select_(35)), then the screen
    ' level (BS_ST position 39, SetFunction(140)). If neither flag is 'C' and kan is clear,
    ' WorkBool keeps whatever value it had before the call.
    If kan Then
      WorkBool = True
    ElseIf DOPL.StCk(BS_LC, 34) = "C"c Then
      Try
        Select_(35)
        WorkBool = PreReadyHook()
      Catch ex As Exception
        PreparePrompt(35, ex)
        WorkBool = True
      End Try
      Deactivate(35)
    End If

    ' kan is rechecked here, and if it is set WorkBool becomes True. This overwrites any result
    ' from the first phase.
    If kan Then
      WorkBool = True
    ElseIf DOPL.StCk(BS_ST, 39) = "C"c Then
      Try
        SetFunction(140)
        WorkBool = PreReadyScreenHook()
      Catch ex As Exception
        PreparePrompt(140, ex)
        WorkBool = True
      End Try
      Deactivate(140)
    End If

  End Sub

  ''' <summary>
  ''' Relドライバー
  ''' </summary>
  Friend Overrides Sub RelInfDriver()

    ' RelInfDriver needs 'R' at position Qx of BS_LN. Unlike MasterDriver it closes with
    ' Deactivate(7) rather than Release.
    If kan Then
      Exit Sub

    ElseIf DOPL.StCk(BS_LN, Qx) = "R"c Then
      Try
        Select_(7) : RelInfHook()
      Catch ex As Exception
        PreparePrompt(7, ex)
      End Try

      Deactivate(7)

    Else
      Throw New WorkFrameException("74590,RelInfDriver")

    End If

  End Sub

  ''' <summary>
  ''' 初期化完了後処理ドライバー
  ''' </summary>
  Friend Overrides Sub AfterReadyDriver()
    '
    ' 初期化完了後処理
    '
    If kan Then
      ' The order is the reverse of PreReadyDriver: the screen phase (139) runs first and the item
      ' phase (34) second. When both run, WorkBool ends with AfterReadyHook's result.
      WorkBool = True

    ElseIf DOPL.StCk(BS_ST, 38) = "C"c Then
      Try
        SetFunction(139)
        WorkBool = AfterReadyScreenHook()
      Catch ex As Exception
        PreparePrompt(139, ex)
        WorkBool = True
      End Try
      Release(139)
    End If

    If kan Then
      WorkBool = True

    ElseIf DOPL.StCk(BS_LC, 33) = "C"c Then
      Try
        Select_(34)
        WorkBool = AfterReadyHook()
      Catch ex As Exception
        PreparePrompt(34, ex)
        WorkBool = True
      End Try
      Release(34)

    End If
  End Sub

  '*******************************************************************************************************************
  '    スクロール機能ドライバー
  '*******************************************************************************************************************
  ''' <summary>
  ''' スクロール機能
  ''' </summary>
  Friend Sub ScrollDriver()

    ' The first phase accepts either 'C' or 'M' at position 10 of BS_LC. Any other character skips
    ' it without throwing. ScrollHook's return value is not used, and WorkBool is set only by the
    ' second phase.
    If Not kan Then
      Select Case DOPL.StCk(BS_LC, 10)
        Case "C"c, "M"c
          Try
            Select_(11)
            ScrollHook()
          Catch ex As Exception
            PreparePrompt(11, ex)
          End Try
          Release(11)
      End Select
    End If

    ' When kan is set, WorkBool becomes True whether or not the first phase ran.
    If kan Then
      WorkBool = True

    ElseIf DOPL.StCk(BS_ST, 14) = "C"c Then
      Try
        SetFunction(115)
        WorkBool = ScrollScreenHook()
      Catch ex As Exception
        PreparePrompt(115, ex)
        WorkBool = True
      End Try
      Release(115)

    End If

  End Sub

  ''' <summary>
  ''' カレント項目を出す
  ''' </summary>
  Friend Sub CurrentDriver()
    ' InitItems(HistoryMode, False, True) is rerun under code 214 before the item hook is asked.
    ' FirstDriver, LastDriver, NextDriver and PrevDriver follow the same shape, with a different
    ' hook, flag position and code.
    If Not kan Then
      Try
        Select_(214)
        InitItems(HistoryMode, False, True)
      Catch ex As Exception
        PreparePrompt(214, ex)
      End Try
      Release(214)
    End If

    If kan Then
      ' While kan is set, LastDe and LastEDe are reset to 0. These are the same values left after
      ' a failed hook.
      LastDe = 0 : LastEDe = 0
    ElseIf DOPL.StCk(BS_ST, 19) = "C"c Then
      Try
        SetFunction(120)
        ' calledByDriver is True only while SetDriver and the hook run. The Catch clears it too,
        ' so a throwing hook does not leave it set.
        calledByDriver = True
        SetDriver(CurrentItemHook())
        calledByDriver = False
        ' FuzzyByteSet runs only when SetDriver succeeded. It uses LastEDe as it stands after
        ' SetDriver.
        FuzzyByteSet(LastEDe)
      Catch ex As Exception
        calledByDriver = False
        PreparePrompt(120, ex)
        LastDe = 0 : LastEDe = 0
      End Try
      Deactivate(120)
    Else
      ' A flag mismatch throws 74770 to the caller. The InitItems phase above has already run by
      ' then.
      Throw New WorkFrameException("74770,CurrentDriver")
    End If
  End Sub

  ''' <summary>
  ''' 最初の項目を出す
  ''' </summary>
  Friend Sub FirstDriver()
    ' Same sequence as CurrentDriver, with BS_ST position 15, code 116 and FirstItemHook.
    If Not kan Then
      Try
        Select_(214)
        InitItems(HistoryMode, False, True)
      Catch ex As Exception
        PreparePrompt(214, ex)
      End Try
      Release(214)
    End If

    If kan Then
      LastDe = 0 : LastEDe = 0
    ElseIf DOPL.StCk(BS_ST, 15) = "C"c Then
      Try
        SetFunction(116)
        calledByDriver = True
        SetDriver(FirstItemHook())
        calledByDriver = False
        FuzzyByteSet(LastEDe)
      Catch ex As Exception
        calledByDriver = False
        PreparePrompt(116, ex)
        LastDe = 0 : LastEDe = 0
      End Try
      Deactivate(116)
    Else
      Throw New WorkFrameException("74810,FirstDriver")
    End If
  End Sub

  ''' <summary>
  ''' 最後の項目を出す
  ''' </summary>
  Friend Sub LastDriver()
    ' Same sequence as CurrentDriver, with BS_ST position 16, code 117 and LastItemHook.
    If Not kan Then
      Try
        Select_(214)
        InitItems(HistoryMode, False, True)
      Catch ex As Exception
        PreparePrompt(214, ex)
      End Try
      Release(214)
    End If

    If kan Then
      LastDe = 0 : LastEDe = 0
    ElseIf DOPL.StCk(BS_ST, 16) = "C"c Then
      Try
        SetFunction(117)
        calledByDriver = True
        SetDriver(LastItemHook())
        calledByDriver = False
        FuzzyByteSet(LastEDe)
      Catch ex As Exception
        calledByDriver = False
        PreparePrompt(117, ex)
        LastDe = 0 : LastEDe = 0
      End Try
      Deactivate(117)
    Else
      Throw New WorkFrameException("74840,LastDriver")
    End If
  End Sub

  ''' <summary>
  ''' 次の項目を出す
  ''' </summary>
  Friend Sub NextDriver()
    ' Same sequence as CurrentDriver, with BS_ST position 17, code 118 and NextItemHook.
    If Not kan Then
      Try
        Select_(214)
        InitItems(HistoryMode, False, True)
      Catch ex As Exception
        PreparePrompt(214, ex)
      End Try
      Release(214)
    End If

    If kan Then
      LastDe = 0 : LastEDe = 0
    ElseIf DOPL.StCk(BS_ST, 17) = "C"c Then
      Try
        SetFunction(118)
        calledByDriver = True
        SetDriver(NextItemHook())
        calledByDriver = False
        FuzzyByteSet(LastEDe)
      Catch ex As Exception
        calledByDriver = False
        PreparePrompt(118, ex)
        LastDe = 0 : LastEDe = 0
      End Try
      Deactivate(118)
    Else
      Throw New WorkFrameException("74850,NextDriver")
    End If
  End Sub

  ''' <summary>
  ''' 前の項目を出す
  ''' </summary>
  Friend Sub PrevDriver()
    ' Same sequence as CurrentDriver, with BS_ST position 18, code 119 and PreviousItemHook.
    If Not kan Then
      Try
        Select_(214)
        InitItems(HistoryMode, False, True)
      Catch ex As Exception
        PreparePrompt(214, ex)
      End Try
      Release(214)
    End If

    If kan Then
      LastDe = 0 : LastEDe = 0
    ElseIf DOPL.StCk(BS_ST, 18) = "C"c Then
      Try
        SetFunction(119)
        calledByDriver = True
        SetDriver(PreviousItemHook())
        calledByDriver = False
        FuzzyByteSet(LastEDe)
      Catch ex As Exception
        calledByDriver = False
        PreparePrompt(119, ex)
        LastDe = 0 : LastEDe = 0
      End Try
      Deactivate(119)
    Else
      Throw New WorkFrameException("74860,PrevDriver")
    End If
  End Sub

  ''' <summary>
  ''' 非表示属性が変更された後に起動されます
  ''' </summary>
  Friend Overrides Sub VisibleChangedDriver(ByVal visible As Boolean)
    ' WorkBool is True while kan is set but False when the hook throws. Most drivers here use True
    ' in both cases.
    If kan Then
      WorkBool = True
    ElseIf DOPL.StCk(BS_ST, 46) = "C"c Then
      Try
        SetFunction(147)
        WorkBool = VisibleChangedHook(visible)
      Catch ex As Exception
        PreparePrompt(147, ex)
        WorkBool = False
      End Try
      Deactivate(147)
    Else
      Throw New WorkFrameException("74980,VisibleChangedDriver")
    End If
  End Sub

  ''' <summary>
  ''' アクティブ化の際に起動されます
  ''' </summary>
  Friend Overrides Sub ActivatedDriver()
    ' Same split as VisibleChangedDriver: True while kan is set, False after a hook failure.
    If kan Then
      WorkBool = True
    ElseIf DOPL.StCk(BS_ST, 43) = "C"c Then
      Try
        SetFunction(144)
        WorkBool = ActivatedHook()
      Catch ex As Exception
        PreparePrompt(144, ex)
        WorkBool = False
      End Try
      Deactivate(144)
    Else
      Throw New WorkFrameException("74990,ActivatedDriver")
    End If
  End Sub

  '*******************************************************************************************************************
  '    書き込み機能ドライバー
  '*******************************************************************************************************************
  ''' <summary>
  ''' 書き込み機能
  ''' </summary>
  Friend Function AppendDriver() As Integer
    ' Returns 0 both while kan is set and when AppendHook throws.
    If kan Then
      AppendDriver = 0
    ElseIf DOPL.StCk(BS_ST, 6) = "C"c Then
      Try
        SetFunction(107)
        AppendDriver = AppendHook()
      Catch ex As Exception
        PreparePrompt(107, ex)
        AppendDriver = 0
      End Try
      Release(107)
    Else
      Throw New WorkFrameException("74750,AppendDriver")
    End If
  End Function

  ''' <summary>
  ''' 書き込みチェック機能ドライバー
  ''' </summary>
  Friend Function AppendChkDriver(ByVal append As Boolean) As Boolean

    ' The hook's Boolean result is returned and also decides ModeRewrite below. While kan is set
    ' the result is True.
    If kan Then
      AppendChkDriver = True

    ElseIf DOPL.StCk(BS_ST, 5) = "C"c Then
      Try
        SetFunction(106)
        AppendChkDriver = AppendCheckHook()
      Catch ex As Exception
        PreparePrompt(106, ex)
        AppendChkDriver = True
      End Try
      Release(106)

    Else
      Throw New WorkFrameException("74760,AppendChkDriver")

    End If

    ' ModeRewrite becomes 106 if any listed condition holds. Only when the result is True, Hoyu is
    ' set, append is False and neither BS_ST nor BS_LC has 'L' at position 13 does the Else run.
    ' For example, a True result with Hoyu set and append False leads to 214.
    If kan OrElse Not AppendChkDriver OrElse Not Hoyu OrElse append OrElse DOPL.StCk(BS_ST, 13) = "L"c OrElse DOPL.StCk(BS_LC, 13) = "L"c Then
      ModeRewrite = 106
    Else
      ' InitDriver wraps InitItems in its own Select_/Release(214). The same code 214 is then
      ' written to ModeRewrite.
      SetMode(1) : InitDriver(False, False)
      ModeRewrite = 214
    End If

  End Function

  ''' <summary>
  ''' 削除機能ドライバー
  ''' </summary>
  Friend Function DeleteDriver() As Integer

    ' Returns 0 while kan is set and on failure. Unlike AppendDriver, it closes with
    ' Deactivate(112).
    If kan Then
      DeleteDriver = 0

    ElseIf DOPL.StCk(BS_ST, 11) = "C"c Then
      Try
        SetFunction(112)
        DeleteDriver = DeleteHook()
      Catch ex As Exception
        PreparePrompt(112, ex)
        DeleteDriver = 0
      End Try
      Deactivate(112)

    Else
      Throw New WorkFrameException("74780,DeleteDriver")

    End If
  End Function

  ''' <summary>
  ''' 削除チェック機能ドライバー
  ''' </summary>
  Friend Function DeleteChkDriver() As Boolean

    ' Uses BS_ST position 26 and code 127. The result is True while kan is set and when
    ' DeleteCheckHook throws.
    If kan Then
      DeleteChkDriver = True

    ElseIf DOPL.StCk(BS_ST, 26) = "C"c Then
      Try
        SetFunction(127)
        DeleteChkDriver = DeleteCheckHook()
      Catch ex As Exception
        PreparePrompt(127, ex)
        DeleteChkDriver = True
      End Try
      Release(127)

    Else
      Throw New WorkFrameException("74790,DeleteDRDriver")

    End If
  End Function

  ''' <summary>
  ''' Uses BS_ST position 31 and code 132. WorkBool is True while kan is set and on failure. A
  ''' mismatch throws 74800 to the caller.
  ''' </summary>
  Friend Overrides Sub EachItemDriver()

    If kan Then
      WorkBool = True
    ElseIf DOPL.StCk(BS_ST, 31) = "C"c Then
      Try
        SetFunction(132)
        WorkBool = EachItemHook()
      Catch ex As Exception
        PreparePrompt(132, ex)
        WorkBool = True
      End Try
      Release(132)

    Else
      Throw New WorkFrameException("74800,EachItemDriver")

    End If

  End Sub

  '*******************************************************************************************************************
  '    表示属性チェック機能ドライバー
  '*******************************************************************************************************************
  ''' <summary>
  ''' 表示機能の読込専用項目チェック機能ドライバー
  ''' </summary>
  Friend Function IndicReCheckDriver(ByVal edit As Boolean) As Boolean

    ' Mode_ is set to 3 before anything else, even when kan is set or the flag check throws.
    ' SetMode(Mode_) below uses this value.
    Mode_ = 3

    If kan Then
      IndicReCheckDriver = True

    ElseIf DOPL.StCk(BS_ST, 3) = "C"c Then
      Try
        SetFunction(104)
        IndicReCheckDriver = IndicateCheckHook()
      Catch ex As Exception
        PreparePrompt(104, ex)
        IndicReCheckDriver = True
      End Try
      Release(104)

    Else
      Throw New WorkFrameException("74820,IndicateDriver11")

    End If

    ' ModeRewrite becomes 104 if any listed condition holds. The Else also requires 'C' at BS_ST
    ' position 19, the flag CurrentDriver checks.
    If kan OrElse Not IndicReCheckDriver OrElse Not Hoyu OrElse edit OrElse DOPL.StCk(BS_ST, 19) <> "C"c OrElse DOPL.StCk(BS_ST, 13) = "L"c OrElse DOPL.StCk(BS_LC, 13) = "L"c Then
      ModeRewrite = 104
    Else
      SetMode(Mode_)
      ' ModeRewrite is set only when SetMode left Mode different from 3. When Mode did become 3,
      ' this function leaves ModeRewrite unchanged.
      If Mode <> Mode_ Then
        ModeRewrite = 104
      End If
    End If

  End Function

  ''' <summary>
  ''' チェック機能ドライバー
  ''' </summary>
  Friend Sub ChkDriver()
    ' Same as CurrentDriver, except InitItems receives RestoreMode instead of HistoryMode.
    If Not kan Then
      Try
        Select_(214)
        InitItems(RestoreMode, False, True)
      Catch ex As Exception
        PreparePrompt(214, ex)
      End Try
      Release(214)
    End If

    ' While kan is set, the hook phase is skipped and LastDe and LastEDe keep their current
    ' values.
    If kan Then

    ElseIf DOPL.StCk(BS_ST, 19) = "C"c Then
      Try
        SetFunction(120)
        calledByDriver = True
        SetDriver(CurrentItemHook())
        calledByDriver = False
        FuzzyByteSet(LastEDe)
      Catch ex As Exception
        calledByDriver = False
        PreparePrompt(120, ex)
        LastDe = 0 : LastEDe = 0
      End Try
      Deactivate(120)
    Else
      Throw New WorkFrameException("73770,IndicateDriver22")
    End If

  End Sub

  ''' <summary>
  ''' 表示機能の読込専用項目チェック機能ドライバー
  ''' </summary>
  Friend Function IndicForceDriver() As Boolean

    ' Same hook, flag and code as IndicReCheckDriver, and Mode_ is still set to 3. However, no
    ' SetMode or ModeRewrite step follows.
    Mode_ = 3

    If kan Then
      IndicForceDriver = True

    ElseIf DOPL.StCk(BS_ST, 3) = "C"c Then
      Try
        SetFunction(104)
        IndicForceDriver = IndicateCheckHook()
      Catch ex As Exception
        PreparePrompt(104, ex)
        IndicForceDriver = True
      End Try
      Release(104)

    Else
      Throw New WorkFrameException("74820,IndicateForceDriver")

    End If

  End Function

  ''' <summary>
  ''' 表示機能直前処理時、実行する直前にモードを変更する直前変更機能ドライバー
  ''' <br/>----
  ''' ローカルでの初期値は 15 を返します
  ''' </summary>
  Friend Function IndicExecDriver() As Integer

    ' Returns 15 both while kan is set and when IndicateExecHook throws.
    If kan Then
      IndicExecDriver = 15

    ElseIf DOPL.StCk(BS_ST, 23) = "C"c Then
      Try
        SetFunction(124)
        IndicExecDriver = IndicateExecHook()
      Catch ex As Exception
        PreparePrompt(124, ex)
        IndicExecDriver = 15
      End Try
      Release(124)

    Else
      Throw New WorkFrameException("74835,IndicateExecDriver")

    End If

  End Function

  '*******************************************************************************************************************
  '    選択機能ドライバー
  '*******************************************************************************************************************
  ''' <summary>
  ''' 選択機能
  ''' </summary>
  Friend Function SelectDriver() As Integer

    ' Returns 2 both while kan is set and when SelectHook throws.
    If kan Then
      SelectDriver = 2

    ElseIf DOPL.StCk(BS_ST, 2) = "C"c Then
      Try
        SetFunction(103)
        SelectDriver = SelectHook()
      Catch ex As Exception
        PreparePrompt(103, ex)
        SelectDriver = 2
      End Try
      Release(103)

    Else
      Throw New WorkFrameException("74870,SelectDriver")

    End If

  End Function

  ''' <summary>
  ''' 選択実行機能
  ''' </summary>
  Friend Function SelectExecDriver() As Integer

    ' Uses BS_ST position 24 and code 125. Returns 2 while kan is set and on failure, like
    ' SelectDriver.
    If kan Then
      SelectExecDriver = 2

    ElseIf DOPL.StCk(BS_ST, 24) = "C"c Then
      Try
        SetFunction(125)
        SelectExecDriver = SelectExecHook()
      Catch ex As Exception
        PreparePrompt(125, ex)
        SelectExecDriver = 2
      End Try
      Release(125)

    Else
      Throw New WorkFrameException("74880,SelectExecDriver")

    End If

  End Function

  '*******************************************************************************************************************
  '    変更機能ドライバー
  '*******************************************************************************************************************
  ''' <summary>
  ''' 変更機能
  ''' </summary>
  Friend Function UpdateDriver() As Integer

    ' Returns 0 both while kan is set and when UpdateHook throws.
    If kan Then
      UpdateDriver = 0

    ElseIf DOPL.StCk(BS_ST, 4) = "C"c Then
      Try
        SetFunction(105)
        UpdateDriver = UpdateHook()
      Catch ex As Exception
        PreparePrompt(105, ex)
        UpdateDriver = 0
      End Try
      Release(105)

    Else
      Throw New WorkFrameException("74890,UpdateDriver")

    End If
  End Function

  ''' <summary>
  ''' 変更機能
  ''' </summary>
  Friend Function UpdateDriverWithAppendChk() As Integer

    If kan Then
      UpdateDriverWithAppendChk = 0

    ElseIf DOPL.StCk(BS_ST, 4) = "C"c Then

      ' The three extra flags are read up front. The hook runs only when Hoyu is set, BS_ST
      ' position 5 is 'C', BS_ST position 14 is '-', BS_LC position 10 is '-', Mode is 4 and Mode_
      ' is 0.
      Dim appendChk As Char = DOPL.StCk(BS_ST, 5)
      Dim restoreChk As Char = DOPL.StCk(BS_ST, 14)
      Dim scrollChk As Char = DOPL.StCk(BS_LC, 10)
      If Hoyu AndAlso
         appendChk = "C"c AndAlso
         restoreChk = "-"c AndAlso
         scrollChk = "-"c AndAlso
         Mode = 4 AndAlso
         Mode_ = 0 Then
        Try
          SetFunction(105)
          UpdateDriverWithAppendChk = UpdateHook()
        Catch ex As Exception
          PreparePrompt(105, ex)
          UpdateDriverWithAppendChk = 0
        End Try
        Release(105)
      Else
        ' Failing those extra conditions throws 74891 to the caller. A non-'C' at position 4 gives
        ' 74892 below, so the two cases can be told apart.
        Throw New WorkFrameException("74891,UpdateAppendChkDriver11")
      End If

    Else
      Throw New WorkFrameException("74892,UpdateAppendChkDriver11")

    End If

    ' AndAlso binds tighter than OrElse, so this reads kan OrElse (0 to 4). For example, a result
    ' of 3 sets ModeRewrite to 105, while 5 or -1 leaves it untouched.
    If kan OrElse 0 <= UpdateDriverWithAppendChk AndAlso UpdateDriverWithAppendChk <= 4 Then
      ModeRewrite = 105
    End If
  End Function

  ''' <summary>
  ''' 変更機能の直後に書き込みチェック11機能を起動する変更機能＆書き込みチェック機能
  ''' </summary>
  Friend Function UpdateDriverWithAppendChk11() As Boolean

    ' Mode_ is set to 1 for the AppendCheckHook call and reset to 0 after it. That reset matches
    ' the Mode_ = 0 condition in UpdateDriverWithAppendChk.
    Mode_ = 1

    If kan Then
      UpdateDriverWithAppendChk11 = True

    ElseIf DOPL.StCk(BS_ST, 5) = "C"c Then
      Try
        SetFunction(106)
        UpdateDriverWithAppendChk11 = AppendCheckHook()
      Catch ex As Exception
        PreparePrompt(106, ex)
        UpdateDriverWithAppendChk11 = True
      End Try
      Release(106)

    Else
      Throw New WorkFrameException("74894,UpdateAppendChkDriver22")

    End If

    Mode_ = 0

    ' Unlike AppendChkDriver, neither Hoyu nor an append flag is checked here. When the result is
    ' True and no 'L' is at position 13, the Else runs.
    If kan OrElse Not UpdateDriverWithAppendChk11 OrElse DOPL.StCk(BS_ST, 13) = "L"c OrElse DOPL.StCk(BS_LC, 13) = "L"c Then
      ModeRewrite = 106
    Else
      ' InitItems is called directly, without Select_/Release(214) or a Try. The result is then
      ' forced to True and ModeRewrite becomes 214.
      SetMode(1) : InitItems(False, False, False)
      UpdateDriverWithAppendChk11 = True
      ModeRewrite = 214
    End If

  End Function

  ''' <summary>
  ''' 変更チェック機能ドライバー
  ''' </summary>
  Friend Function UpdateChkDriver(ByVal error_ock As Boolean) As Boolean

    ' Mode_ = 4 is the mode SetMode is asked for below if every condition allows it.
    Mode_ = 4

    If kan Then
      UpdateChkDriver = True

    ElseIf DOPL.StCk(BS_ST, 20) = "C"c Then
      Try
        SetFunction(121)
        UpdateChkDriver = UpdateCheckHook()
      Catch ex As Exception
        PreparePrompt(121, ex)
        UpdateChkDriver = True
      End Try
      Release(121)

    Else
      Throw New WorkFrameException("74900,UpdateChkDriver11")

    End If

    ' Same structure as IndicReCheckDriver, with error_ock in place of edit and code 121 in place
    ' of 104.
    If kan OrElse Not UpdateChkDriver OrElse Not Hoyu OrElse error_ock OrElse
       DOPL.StCk(BS_ST, 19) <> "C"c OrElse
       DOPL.StCk(BS_ST, 13) = "L"c OrElse DOPL.StCk(BS_LC, 13) = "L"c Then
      ModeRewrite = 121
    Else
      SetMode(Mode_)
      If Mode <> Mode_ Then
        ModeRewrite = 121
      End If
    End If
  End Function

  ''' <summary>
  ''' 変更機能
  ''' </summary>
  Friend Sub UpdateDriverInit()
    ' Same sequence as CurrentDriver, including BS_ST position 19 and code 120. Only the mismatch
    ' code, 72770, differs.
    If Not kan Then
      Try
        Select_(214)
        InitItems(HistoryMode, False, True)
      Catch ex As Exception
        PreparePrompt(214, ex)
      End Try
      Release(214)
    End If

    If kan Then
      LastDe = 0 : LastEDe = 0
    ElseIf DOPL.StCk(BS_ST, 19) = "C"c Then
      Try
        SetFunction(120)
        calledByDriver = True
        SetDriver(CurrentItemHook())
        calledByDriver = False
        FuzzyByteSet(LastEDe)
      Catch ex As Exception
        calledByDriver = False
        PreparePrompt(120, ex)
        LastDe = 0 : LastEDe = 0
      End Try
      Deactivate(120)

    Else
      Throw New WorkFrameException("72770,UpdateChkDriver22")

    End If
  End Sub

  ''' <summary>
  ''' フック起動機能(invokeCentral)
  ''' </summary>
  Friend Overrides Function InvokeCentralDriver(ByVal mode As Char, _
    ByVal aobj As Object, _
    ByVal index As Integer) As Object
    ' A negative index selects the screen-level Central and skips the Qx assignment. Zero or more
    ' is treated as an item index.
    If index < 0 Then
      '
      ' 画面対応の invokeCentral が発行された
      '
      ' オーバーライドされていなければ例外を発生する。
      '
      If kan Then
        ' While kan is set, both paths return Nothing without calling any hook.
        InvokeCentralDriver = Nothing

      ElseIf mode = "C"c Then
        Try
          SetFunction(142)
          ' SFIC is True only while ScreenCentral runs. It is cleared on both the normal and the
          ' Catch path.
          SFIC = True
          InvokeCentralDriver = ScreenCentral(aobj)
          SFIC = False
        Catch ex As Exception
          PreparePrompt(142, ex)
          InvokeCentralDriver = Nothing
          SFIC = False
        End Try
        Release(142)

      Else
        ' On the screen path, any mode other than 'C' throws to the caller. The item path never
        ' reads mode.
        Throw New WorkFrameException("｢存在しない画面フックメソッド Central の呼び出し (invokeCentral)｣")
      End If
    Else
      '
      ' 項目対応の invokeCentral が発行された
      '
      ' オーバーライドされていなければ例外を発生する。
      '
      Qx = index
      ' Qx has already been set to index, so it keeps the new value even when kan causes an early
      ' return.
      If kan Then
        '
        ' アボート中
        '
        InvokeCentralDriver = Nothing

      Else
        '
        ' 通常処理
        '
        Try
          ' The item path has no flag check. ItemCentral runs under Select_(37) whenever kan is
          ' clear.
          Select_(37)
          SFIC = True
          InvokeCentralDriver = ItemCentral(aobj)
          SFIC = False
        Catch ex As Exception
          PreparePrompt(37, ex)
          InvokeCentralDriver = Nothing
          SFIC = False
        End Try
        Release(37)
      End If
    End If
  End Function

  ''' <summary>
  ''' The mode argument selects the position read in BS_EV. It must be 'G', otherwise 74555 is
  ''' thrown to the caller. FindItem(Qx) runs under code 17.
  ''' </summary>
  Friend Overrides Sub GetEventItemDriver(ByVal mode As Integer)
    If kan Then Exit Sub
    If DOPL.StCk(BS_EV, mode) = "G"c Then
      Try
        Select_(17)
        FindItem(Qx)
      Catch ex As Exception
        PreparePrompt(17, ex)
      End Try
      Deactivate(17)
    Else
      Throw New WorkFrameException("74555,GetEventItemDriver")
    End If
  End Sub

  Friend Function RestoreDriver() As Integer
    ' Ew is saved before RestoreItems and put back afterwards unless it was -1. For example, Ew =
    ' 5 before gives 5 after. If Ew was -1, whatever value Ew holds after RestoreItems stays.
    Dim savedEw As Integer = Ew
    Dim moded As Integer = RestoreItems(RestoreMode)

    If savedEw <> -1 Then
      Ew = savedEw
    End If

    ' ModeRewrite is always 213. There is no kan check or Try here, so an exception from
    ' RestoreItems reaches the caller.
    ModeRewrite = 213
    Return moded
  End Function
End Class
