' Routes framework events for a form to overridable hook functions and wraps each hook call in a
' common guard. Most driver methods first return early or give a fixed result when 痙 is set. They
' then test one character of a code string such as za, zb or zl at a fixed position, open a
' bracket with nz or 疥 under a numeric point, call the hook, and close the bracket with 畴, 疉 or
' ResetForbiddenCursor under the same point. An exception from a hook goes to k1 with that point,
' which either defers to the base class or builds a message and prepends it to
' CentralHookException, while the driver falls back to a fixed result. Several drivers follow the
' hook with mode changes through SetMode and 屮 and record a point in 崋.
Option Strict Off

''' <summary>
''' Overrides many FormLocal drivers. The overrides that test IsCentralFormBase pass the call to the
''' base implementation when it is False and run the central hooks below only when it is True.
''' </summary>
Public MustInherit Class DriverCentral : Inherits FormLocal

    ' CentralHookException
    ' セントラル側のフックメソッドの中で
    ' 例外が発生すると
    ' 外側で捕らえた後に
    ' 一旦メッセージ表示する必要があるので
    ' ここに追加メッセージ（簡略型でないメッセージ）を蓄積しておくことにした。
    Protected CentralHookException As String = String.Empty

    Protected Sub New(ByVal a_forBase As FormBase, _
                ByVal a_formMain As Form, _
                ByVal a_container As System.ComponentModel.IContainer, _
                ByVal a_registeredFrame As Control, _
                ByVal a_unregisteredFrame As Control, _
                ByVal a_verticalScrollBar As VScrollBar, _
                ByVal a_horizontalScrollBar As VScrollBar)
        ' Passes every argument through unchanged. The only field this class declares is
        ' CentralHookException.
        MyBase.New(a_forBase, a_formMain, a_container, _
         a_registeredFrame, a_unregisteredFrame, _
         a_verticalScrollBar, a_horizontalScrollBar)
    End Sub

    '-----
    Protected Overridable Function t2(ByVal ppvp As Boolean) As Boolean
        ' Default for the hook that setInProcess runs: it returns False and does nothing else, and
        ' setInProcess discards the result anyway.
        Dim pvr_Exit As Boolean = False
        Return pvr_Exit
    End Function

    '-----
    Protected Overridable Function z1() As Boolean
        ' The defaults z1, z2, h5, jf, je and h4 return True, which is the same value their
        ' drivers in 盡, 譚 and 譫 store after an exception.
        Dim pvr_Exit As Boolean = True
        Return pvr_Exit
    End Function

    '-----
    Protected Overridable Function z2() As Boolean
        Dim pvr_Exit As Boolean = True
        Return pvr_Exit
    End Function

    '-----
    Protected Overridable Function h5() As Boolean
        Dim pvr_Exit As Boolean = True
        Return pvr_Exit
    End Function

    '-----
    Protected Overridable Function jf() As Boolean
        Dim pvr_Exit As Boolean = True
        Return pvr_Exit
    End Function

    '-----
    Protected Overridable Function je() As Boolean
        Dim pvr_Exit As Boolean = True
        Return pvr_Exit
    End Function

    '-----
    Protected Overridable Function h4() As Boolean
        Dim pvr_Exit As Boolean = True
        Return pvr_Exit
    End Function

    '-----
    Protected Overridable Function h3() As Boolean
        ' Returns True, whereas 譟 stores False in WorkBool when an override of this hook throws.
        Dim pvr_Exit As Boolean = True
        Return pvr_Exit
    End Function

    '-----
    Protected Overridable Function h1(ByVal a_evtName As String) As Boolean
        ' Receives 爻 from 盒, which returns whatever this gives. The default ignores the event name
        ' and returns True.
        Dim pvr_Exit As Boolean = True
        Return pvr_Exit
    End Function

    '-----
    Protected Overridable Function h2(ByVal a_args As Object) As Object
        ' In this class this is called only from 譯, for a negative ordinal and type 'C'. When not
        ' overridden it throws; 譯 catches that, passes it to k1 under point 142 and returns
        ' Nothing.
        If DebugConfig Then
            System.Console.WriteLine(DOPL.舂() + _
             "画面対応の invokeCentral の呼び出しに対応する Central フックメソッドが見つかりません。")
        End If
        Throw New WorkFrameException("｢Central フックメソッドが見つかりません (invokeCentral)｣")
    End Function

    '-----
    Protected Friend Overridable Function jb(ByVal a_args As Object) As Object
        ' Called from 譯 after the ordinal has been copied into Qx, which is why the debug text can
        ' look up the item name with getRI(Qx). The exception thrown here is caught there under
        ' point 37.
        If DebugConfig Then
            System.Console.WriteLine(DOPL.舂() + _
             "項目 '" + getRI(Qx).RepItemName + _
             "' に関する invokeCentral の呼び出しに対応する Central フックメソッドが見つかりません。")
        End If
        Throw New WorkFrameException("｢Central フックメソッドが見つかりません (invokeCentral)｣")
    End Function

    '----------
    Protected Overrides Sub k1(ByVal a_mthPoint As Integer, ByVal ex As Exception)
        ' Outside a central form base the whole handling belongs to the base class; the rest of
        ' this method runs only for central forms.
        If Not IsCentralFormBase() Then MyBase.k1(a_mthPoint, ex) : Exit Sub
        If TypeOf ex Is WorkFrameException Then
            ' Any WorkFrameException while 痙 is set, or one whose message equals exactly
            ' "EmergencyExit", is absorbed with a fixed note and no stack trace or console output.
            If 痙 OrElse ex.Message.Equals("EmergencyExit") Then
                ' Notes are stacked newest first. With an existing text "A", the result is the
                ' note, two DOPL.脣 separators, then "A".
                If CentralHookException Is Nothing OrElse CentralHookException.Length = 0 Then
                    CentralHookException = "EmergencyExit がセントラル側で発せられました。"
                Else
                    CentralHookException = "EmergencyExit がセントラル側で発せられました。" + _
                     DOPL.脣 + DOPL.脣 + CentralHookException
                End If
                Exit Sub
            End If
        End If
        ' The heading begins with DOPL.誥 of the point in parentheses. ComLib.艨, 艫 and 艪 decide
        ' which wording follows, and if none of them matches, the heading keeps only that prefix.
        Dim str As String = "(" + DOPL.誥(a_mthPoint) + _
         ")セントラル側の"
        If ComLib.艨(a_mthPoint) Then
            str += "画面対応のフックメソッド ｢" + MainForm + _
             " の " + ComLib.舮(a_mthPoint) + "｣ の中で次の例外が発生しました。"
        ElseIf ComLib.艫(a_mthPoint) Then
            ' With Px of 0 or more, the heading also names the item found through GetQxFromPx and
            ' getRI. With a negative Px, only the method name from ComLib.舮 appears.
            If Px >= 0 Then
                str += "項目対応のフックメソッド ｢" + MainForm + _
                 " の " + getRI(GetQxFromPx(Px)).RepItemName + _
                 " の " + ComLib.舮(a_mthPoint) + _
                 "｣ の中で次の例外が発生しました。"
            Else
                str += "項目対応のフックメソッド ｢" + ComLib.舮(a_mthPoint) + _
                 "｣ の中で次の例外が発生しました。"
            End If
        ElseIf ComLib.艪(a_mthPoint) Then
            str += "複数の項目に関係する処理 " + _
             ComLib.舮(a_mthPoint) + " の中で次の例外が発生しました。"
        End If
        ' 瓊 receives the full text. Only when it returns 0 is the same report also written to the
        ' console, in three parts.
        If 瓊(1, ex, _
         str + DOPL.脣 + ex.Message + DOPL.脣 + DOPL.StackTraceOf(ex)) = 0 Then
            Console.WriteLine(str)
            Console.WriteLine(ex.Message)
            Console.WriteLine(DOPL.StackTraceOf(ex))
        End If
        ' The stored text gets the message and the stack trace, each after two DOPL.脣. It is then
        ' placed in front of any earlier text, so several failures in one pass are all kept.
        str += DOPL.脣 + DOPL.脣 + ex.Message
        str += DOPL.脣 + DOPL.脣 + DOPL.StackTraceOf(ex)
        If CentralHookException Is Nothing OrElse CentralHookException.Length = 0 Then
            CentralHookException = str
        Else
            CentralHookException = str + DOPL.脣 + DOPL.脣 + CentralHookException
        End If
    End Sub

    '/*
    ' * t2 check2 '<-Central.check2
    ' *
    ' */
    Friend Sub setInProcess(ByVal ppvp As Boolean)
        ' Runs t2 only when position 45 of za holds 'C'. Any other character skips the hook
        ' silently instead of throwing.
        If 痙 Then Exit Sub
        If DOPL.祕(za, 45) = "C"c Then
            Try
                ' The bracket opens with nz and closes with 畴, both under point 146, and k1 gets
                ' the same point so its heading describes this hook.
                nz(146)
                t2(ppvp)
            Catch ex As Exception
                k1(146, ex)
            End Try
            畴(146)
        End If
    End Sub

    '/*
    ' * DerivedRelLclDriver20 derivedRelLcl
    ' *
    ' */
    Friend Sub 盧()
        If 痙 Then Exit Sub
        ' Only an exact 'D' in zl at Qx proceeds. Anything else throws 74530 outside the Try, so
        ' that error reaches the caller instead of k1.
        If DOPL.祕(zl, Qx) = "D"c Then
            Try
                疥(202)
                ' Px is remembered so that a change made during iu(3) can be detected. A changed
                ' Px throws 6010 inside the Try, which k1 then records under point 202.
                Dim pvvp_d1 As Integer = Px
                InDriver = True
                iu(3)
                InDriver = False
                If Px <> pvvp_d1 Then
                    Throw New WorkFrameException("6010,DerivedRelCheckDriver55")
                End If
            Catch ex As Exception
                k1(202, ex)
            End Try
            畴(202)
        Else
            Throw New WorkFrameException("74530,DerivedRelCheckDriver55")
        End If
    End Sub

    '/*
    ' * DerivedRelCheckDriver4<-DerivedRelCheckDriver3<-DerivedRelCheckDriver2<-DerivedRelCheckDriver1
    ' *
    ' */
    Friend Overrides Sub 踈()
        If Not IsCentralFormBase() Then MyBase.踈() : Exit Sub
        ' pvvp_ok is False only when both 孀 and 畛 are set. It is computed before the 痙 test but
        ' used only in the initial-value branch.
        Dim pvvp_ok As Boolean = Not (孀 AndAlso 畛)
        If 痙 Then Exit Sub
        ' Nothing happens unless RunOptionInitValue is set, pvvp_ok holds and the zl character at
        ' Qx is anything but '-'. 疼 stays True for the whole bracket and is cleared after 畴.
        If RunOptionInitValue Then
            If pvvp_ok AndAlso DOPL.祕(zl, Qx) <> "-"c Then
                疼 = True
                Try
                    疥(202)
                    ' As in 盧, a changed Px after iu(3) throws 6040 inside the Try, and k1 records
                    ' it under point 202.
                    Dim pvvp_d1 As Integer = Px
                    ' DerivedByInitVal and 瘡 are True only around iu(3), and both are set back
                    ' afterwards, also when it throws.
                    DerivedByInitVal = True
                    InDriver = True
                    iu(3)
                    InDriver = False
                    DerivedByInitVal = False
                    If Px <> pvvp_d1 Then
                        Throw New WorkFrameException("6040,DerivedRelCheckDriver44")
                    End If
                Catch ex As Exception
                    InDriver = False
                    DerivedByInitVal = False
                    k1(202, ex)
                End Try
                畴(202)
                疼 = False
            End If
        End If
    End Sub

    '/*
    ' * RelCheckDriver RelCheck
    ' *
    ' */
    Friend Sub 盥()
        If 痙 Then Exit Sub
        ' zl is upper-cased before the lookup, so a lower-case 'd' also passes here, unlike 盧,
        ' which needs 'D' exactly. iu is called with 1, and InDriver is left untouched.
        If DOPL.祕(zl.ToUpper, Qx) = "D"c Then
            Try
                疥(202)
                Dim pvvp_d1 As Integer = Px
                iu(1)
                If Px <> pvvp_d1 Then
                    Throw New WorkFrameException("6020,RelCheckDriver")
                End If
            Catch ex As Exception
                k1(202, ex)
            End Try
            畴(202)
        Else
            Throw New WorkFrameException("74535,RelCheckDriver")
        End If
    End Sub

    '/*
    ' * b1 build
    ' *
    ' */
    Friend Sub 盡()
        If 痙 Then Exit Sub
        ' Two independent stages: position 37 of za gates z1 under point 138, and position 32 of
        ' zb gates z2 under point 33. A character other than 'C' skips its stage without an error.
        If DOPL.祕(za, 37) = "C"c Then
            Try
                nz(138)
                ' WorkBool holds the result of the last stage that ran, so with both stages
                ' enabled the z1 result is overwritten by z2's. An exception in either stage sets
                ' it to True.
                WorkBool = z1()
            Catch ex As Exception
                k1(138, ex)
                WorkBool = True
            End Try
            ' Both stages close with ResetForbiddenCursor rather than 畴 or 疉.
            ResetForbiddenCursor(138)
        End If
        ' 痙 is tested again, so if it became set during the first stage the second stage is
        ' skipped.
        If 痙 Then Exit Sub
        If DOPL.祕(zb, 32) = "C"c Then
            Try
                疥(33)
                WorkBool = z2()
            Catch ex As Exception
                k1(33, ex)
                WorkBool = True
            End Try
            ResetForbiddenCursor(33)
        End If
    End Sub

    '/*
    ' * DerivedRelCoveredClearNextDriver
    ' * DerivedRelCoveredClearNextDriver2
    ' * DerivedRelCoveredClearNextDriver3
    ' * DerivedRelCoveredClearNextDriver4
    ' * DerivedRelCoveredClearNextDriver5
    ' */
    Friend Sub 盞(ByVal a_credited As Boolean, ByVal a_distinct As Boolean)

        ' No code-string test here: unless 痙 is set, it runs 屮 with the two flags followed by
        ' False and True, bracketed under point 214.
        If 痙 Then Exit Sub

        疂 = 疔

        ' 疂 receives 疔 before the Try. In this class each block that does so closes with 疉, and
        ' the other blocks close with 畴 or ResetForbiddenCursor.
        Try
            疥(214)
            屮(a_credited, a_distinct, False, True)
        Catch ex As Exception
            k1(214, ex)
        End Try

        疉(214)

    End Sub

    '/*
    ' * c1 check1
    ' *
    ' */
    Friend Function 盒() As Boolean
        ' Returns True both when 痙 is set and when h1 throws; otherwise it returns the hook's own
        ' result. 疝 and h1 both receive 爻, and the bracket closes with 畴(109).
        Dim pvr_Exit As Boolean
        If 痙 Then
            pvr_Exit = True
        Else
            Try
                疝(爻)
                pvr_Exit = h1(爻)
            Catch ex As Exception
                k1(109, ex)
                pvr_Exit = True
            End Try
            畴(109)
        End If
        盒 = pvr_Exit
    End Function

    '/*
    ' * MasterDriver master
    ' *
    ' */
    Friend Sub 盖()
        If 痙 Then Exit Sub
        ' Requires 'M' in zv at Qx. The hook j1 runs under point 8, and any other character throws
        ' 74560 to the caller.
        If DOPL.祕(zv, Qx) = "M"c Then
            疂 = 疔
            Try
                疥(8)
                j1()
            Catch ex As Exception
                k1(8, ex)
            End Try
            疉(8)
        Else
            Throw New WorkFrameException("74560,MasterDriver")
        End If
    End Sub

    '/*
    ' * PromptDriver prompt
    ' *
    ' */
    Friend Overrides Function 讙() As String
        ' Returns Nothing when 痙 is set or when ix throws, so callers must accept Nothing as well
        ' as whatever string ix gives. A character other than 'P' in z8 at Qx throws 74580.
        If Not IsCentralFormBase() Then Return MyBase.讙()
        Dim pvr_RCFunction As String
        If 痙 Then
            pvr_RCFunction = Nothing
        ElseIf DOPL.祕(z8, Qx) = "P"c Then
            疂 = 疔
            Try
                疥(4)
                pvr_RCFunction = ix()
            Catch ex As Exception
                k1(4, ex)
                pvr_RCFunction = Nothing
            End Try
            疉(4)
        Else
            Throw New WorkFrameException("74580,PromptDriver")
        End If
        讙 = pvr_RCFunction
    End Function

    '/*
    ' * HelpDriver help
    ' *
    ' */
    Friend Overrides Sub 讒()
        ' Same shape as 盖, with zq, 'H' and point 5. The hook j3 returns no value here, so there
        ' is no fallback value.
        If Not IsCentralFormBase() Then MyBase.讒() : Exit Sub
        If 痙 Then Exit Sub
        If DOPL.祕(zq, Qx) = "H"c Then
            疂 = 疔
            Try
                疥(5)
                j3()
            Catch ex As Exception
                k1(5, ex)
            End Try
            疉(5)
        Else
            Throw New WorkFrameException("74550,HelpDriver")
        End If
    End Sub

    '/*
    ' * UnpromptDriver unprompt
    ' *
    ' */
    Friend Overrides Function 谺(ByVal bli As Integer, ByVal row As Integer) As String
        ' bli, not Qx, selects the character of zz, and row is only passed on to iz. A 'U' is
        ' required, and Nothing is returned when 痙 is set or on an exception.
        If Not IsCentralFormBase() Then Return MyBase.谺(bli, row)
        Dim pvr_RCFunction As String
        If 痙 Then
            pvr_RCFunction = Nothing
        ElseIf DOPL.祕(zz, bli) = "U"c Then
            疂 = 疔
            Try
                疥(16)
                pvr_RCFunction = iz(row)
            Catch ex As Exception
                k1(16, ex)
                pvr_RCFunction = Nothing
            End Try
            疉(16)
        Else
            Throw New WorkFrameException("74610,UnpromptDriver")
        End If
        谺 = pvr_RCFunction
    End Function

    '/*
    ' * c2 check2
    ' *
    ' */
    Friend Overrides Sub 譫()
        ' Two stages, gated by position 34 of zb and position 39 of za. Neither stage throws on
        ' another character, so when both are skipped and 痙 is clear, WorkBool keeps the value it
        ' had before.
        If 痙 Then
            WorkBool = True
        ElseIf DOPL.祕(zb, 34) = "C"c Then
            Try
                疥(35)
                WorkBool = je()
            Catch ex As Exception
                k1(35, ex)
                WorkBool = True
            End Try
            畴(35)
        End If
        If 痙 Then
            WorkBool = True
        ElseIf DOPL.祕(za, 39) = "C"c Then
            Try
                ' The second stage opens with nz(140) while the first opens with 疥(35), and each
                ' closes with 畴 under its own point.
                nz(140)
                WorkBool = h4()
            Catch ex As Exception
                k1(140, ex)
                WorkBool = True
            End Try
            畴(140)
        End If
    End Sub

    '/*
    ' * RelInfDriver RelInf
    ' *
    ' */
    Friend Overrides Sub 讚()
        If Not IsCentralFormBase() Then MyBase.讚() : Exit Sub
        If 痙 Then Exit Sub
        ' Requires 'R' in zt at Qx. This driver does not copy 疔 into 疂, and it closes with 畴(7).
        If DOPL.祕(zt, Qx) = "R"c Then
            Try
                疥(7)
                j2()
            Catch ex As Exception
                k1(7, ex)
            End Try
            畴(7)
        Else
            Throw New WorkFrameException("74590,RelInfDriver")
        End If
    End Sub

    '/*
    ' * k2 clear2
    ' *
    ' */
    Friend Overrides Sub 譚()
        ' Same two-stage form as 譫, but each stage copies 疔 into 疂 and closes with 疉: position 38
        ' of za with h5 under 139, then position 33 of zb with jf under 34.
        If 痙 Then
            WorkBool = True
        ElseIf DOPL.祕(za, 38) = "C"c Then
            疂 = 疔
            Try
                nz(139)
                WorkBool = h5()
            Catch ex As Exception
                k1(139, ex)
                WorkBool = True
            End Try
            疉(139)
        End If
        If 痙 Then
            WorkBool = True
        ElseIf DOPL.祕(zb, 33) = "C"c Then
            疂 = 疔
            Try
                疥(34)
                WorkBool = jf()
            Catch ex As Exception
                k1(34, ex)
                WorkBool = True
            End Try
            疉(34)
        End If
    End Sub

    '/*
    ' * b2 build2
    ' * b3 build3
    ' *
    ' */
    Friend Sub 盍()
        If Not 痙 Then
            ' Either 'C' or 'M' at position 10 of zb runs iy under point 11. The result of iy is
            ' not kept, so WorkBool is set only by the second stage, from gw under point 115, when
            ' position 14 of za is 'C'.
            Select Case DOPL.祕(zb, 10)
                Case "C"c, "M"c
                    疂 = 疔
                    Try
                        疥(11)
                        iy()
                    Catch ex As Exception
                        k1(11, ex)
                    End Try
                    疉(11)
            End Select
        End If


        If 痙 Then
            WorkBool = True
        ElseIf DOPL.祕(za, 14) = "C"c Then
            疂 = 疔
            Try
                nz(115)
                WorkBool = gw()
            Catch ex As Exception
                k1(115, ex)
                WorkBool = True
            End Try
            疉(115)
        End If
    End Sub

    '/*
    ' * CurrentDriver Current
    ' *
    ' */
    Friend Sub 盂()
        ' Unless 痙 is set, the first stage runs 屮 with 犹 under point 214 before the code string is
        ' examined. A missing 'C' at position 19 of za therefore throws 74770 only after that work
        ' is done.
        If Not 痙 Then
            疂 = 疔
            Try
                疥(214)
                屮(犹, False, True, True)
            Catch ex As Exception
                k1(214, ex)
            End Try
            疉(214)
        End If
        ' When 痙 is set, LastDe and LastEDe are zeroed; the same two fields are also zeroed after
        ' an exception.
        If 痙 Then
            LastDe = 0
            LastEDe = 0
        ElseIf DOPL.祕(za, 19) = "C"c Then
            ' 寳 is True only while 將 processes the hook result, and it is cleared in the Catch
            ' too, so an exception from gh or 將 cannot leave it set. 尅 then receives LastEDe.
            Try
                nz(120)
                寳 = True
                將(gh())
                寳 = False
                尅(LastEDe)
            Catch ex As Exception
                寳 = False
                k1(120, ex)
                LastDe = 0
                LastEDe = 0
            End Try
            畴(120)
        Else
            Throw New WorkFrameException("74770,CurrentDriver")
        End If
    End Sub

    '/*
    ' * FirstDriver First
    ' *
    ' */
    Friend Sub 皺()
        ' Same sequence as 盂, with position 15 of za, gl under point 116 and error 74810.
        If Not 痙 Then
            疂 = 疔
            Try
                疥(214)
                屮(犹, False, True, True)
            Catch ex As Exception
                k1(214, ex)
            End Try
            疉(214)
        End If
        If 痙 Then
            LastDe = 0
            LastEDe = 0
        ElseIf DOPL.祕(za, 15) = "C"c Then
            Try
                nz(116)
                寳 = True
                將(gl())
                寳 = False
                尅(LastEDe)
            Catch ex As Exception
                寳 = False
                k1(116, ex)
                LastDe = 0
                LastEDe = 0
            End Try
            畴(116)
        Else
            Throw New WorkFrameException("74810,FirstDriver")
        End If
    End Sub

    '/*
    ' * LastDriver Last
    ' *
    ' */
    Friend Sub 鰕()
        ' Same sequence as 盂, with position 16 of za, gr under point 117 and error 74840.
        If Not 痙 Then
            疂 = 疔
            Try
                疥(214)
                屮(犹, False, True, True)
            Catch ex As Exception
                k1(214, ex)
            End Try
            疉(214)
        End If
        If 痙 Then
            LastDe = 0
            LastEDe = 0
        ElseIf DOPL.祕(za, 16) = "C"c Then
            Try
                nz(117)
                寳 = True
                將(gr())
                寳 = False
                尅(LastEDe)
            Catch ex As Exception
                寳 = False
                k1(117, ex)
                LastDe = 0
                LastEDe = 0
            End Try
            畴(117)
        Else
            Throw New WorkFrameException("74840,LastDriver")
        End If
    End Sub

    '/*
    ' * NextDriver Next
    ' *
    ' */
    Friend Sub 鯰()
        ' Same sequence as 盂, with position 17 of za, gs under point 118 and error 74850.
        If Not 痙 Then
            疂 = 疔
            Try
                疥(214)
                屮(犹, False, True, True)
            Catch ex As Exception
                k1(214, ex)
            End Try
            疉(214)
        End If
        If 痙 Then
            LastDe = 0
            LastEDe = 0
        ElseIf DOPL.祕(za, 17) = "C"c Then
            Try
                nz(118)
                寳 = True
                將(gs())
                寳 = False
                尅(LastEDe)
            Catch ex As Exception
                寳 = False
                k1(118, ex)
                LastDe = 0
                LastEDe = 0
            End Try
            畴(118)
        Else
            Throw New WorkFrameException("74850,NextDriver")
        End If
    End Sub

    '/*
    ' * PrevDriver Prev
    ' *
    ' */
    Friend Sub 鯱()
        ' Same sequence as 盂, with position 18 of za, gt under point 119 and error 74860.
        If Not 痙 Then
            疂 = 疔
            Try
                疥(214)
                屮(犹, False, True, True)
            Catch ex As Exception
                k1(214, ex)
            End Try
            疉(214)
        End If
        If 痙 Then
            LastDe = 0
            LastEDe = 0
        ElseIf DOPL.祕(za, 18) = "C"c Then
            Try
                nz(119)
                寳 = True
                將(gt())
                寳 = False
                尅(LastEDe)
            Catch ex As Exception
                寳 = False
                k1(119, ex)
                LastDe = 0
                LastEDe = 0
            End Try
            畴(119)
        Else
            Throw New WorkFrameException("74860,PrevDriver")
        End If
    End Sub

    '/*
    ' * VisibleChangedDriver visibleChanged
    ' *
    ' */
    Friend Overrides Sub 讌(ByVal visible As Boolean)
        ' WorkBool becomes True when 痙 is set but False when jg throws; otherwise it holds jg's
        ' result for the new visibility. A 'C' at position 46 of za is required.
        If Not IsCentralFormBase() Then MyBase.讌(visible) : Exit Sub
        If 痙 Then
            WorkBool = True
        ElseIf DOPL.祕(za, 46) = "C"c Then
            Try
                nz(147)
                WorkBool = jg(visible)
            Catch ex As Exception
                k1(147, ex)
                WorkBool = False
            End Try
            畴(147)
        Else
            Throw New WorkFrameException("74980,VisibleChangedDriver")
        End If
    End Sub

    '/*
    ' * HideInvokedBLclDriver hIdE
    ' *
    ' */
    Friend Overrides Sub 譟()
        ' This override has no IsCentralFormBase test, so it always takes the central path. A 'C'
        ' at position 40 of za gates h3 under point 141, and an exception yields False.
        If 痙 Then
            WorkBool = True
        ElseIf DOPL.祕(za, 40) = "C"c Then
            Try
                nz(141)
                WorkBool = h3()
            Catch ex As Exception
                k1(141, ex)
                WorkBool = False
            End Try
            畴(141)
        Else
            Throw New WorkFrameException("74985,HideInvokedBLclDriver")
        End If
    End Sub

    '/*
    ' * ActivatedDriver activated
    ' *
    ' */
    Friend Overrides Sub 讎()
        ' Same shape as 讌, with position 43 of za, gb and point 144. WorkBool is True when 痙 is
        ' set and False on an exception.
        If Not IsCentralFormBase() Then MyBase.讎() : Exit Sub
        If 痙 Then
            WorkBool = True
        ElseIf DOPL.祕(za, 43) = "C"c Then
            Try
                nz(144)
                WorkBool = gb()
            Catch ex As Exception
                k1(144, ex)
                WorkBool = False
            End Try
            畴(144)
        Else
            Throw New WorkFrameException("74990,ActivatedDriver")
        End If
    End Sub

    '/*
    ' * AppendDriver11 append11
    ' *
    ' */
    Friend Function 鯲() As Integer
        ' Returns 0 when 痙 is set or on an exception; otherwise it returns gf's result, gated by
        ' position 6 of za under point 107.
        Dim pvr_RCFunction As Integer
        If 痙 Then
            pvr_RCFunction = 0
        ElseIf DOPL.祕(za, 6) = "C"c Then
            疂 = 疔
            Try
                nz(107)
                pvr_RCFunction = gf()
            Catch ex As Exception
                k1(107, ex)
                pvr_RCFunction = 0
            End Try
            疉(107)
        Else
            Throw New WorkFrameException("74750,AppendDriver")
        End If
        鯲 = pvr_RCFunction
    End Function

    '*
    ' * AppendChkDriver appendChk
    ' */
    Friend Function 鰺(ByVal FromChk As Boolean, ByVal lowBits As Byte) As Boolean
        ' Position 5 of za gates gg under point 106. The result is True when 痙 is set or on an
        ' exception.
        Dim pvr_RCFunction As Boolean
        If 痙 Then
            pvr_RCFunction = True
        ElseIf DOPL.祕(za, 5) = "C"c Then
            疂 = 疔
            Try
                nz(106)
                pvr_RCFunction = gg()
            Catch ex As Exception
                k1(106, ex)
                pvr_RCFunction = True
            End Try
            疉(106)
        Else
            Throw New WorkFrameException("74760,AppendChkDriver")
        End If
        ' The follow-up runs only with 痙 clear, a True result, 嫩 set, FromChk False and no 'L' at
        ' position 13 of za or zb. It switches to mode 1, runs 盞 and records 214 in 崋. Example: if
        ' gg returns False, 崋 becomes 106 and the mode is untouched.
        If 痙 OrElse Not pvr_RCFunction OrElse Not 嫩 OrElse FromChk OrElse DOPL.祕(za, 13) = "L"c OrElse DOPL.祕(zb, 13) = "L"c Then
            崋 = 106
        Else
            SetMode(1)
            盞(False, False)
            崋 = 214
        End If
        鰺 = pvr_RCFunction
    End Function

    '/*
    ' * DeleteDriver delete
    ' *
    ' */
    Friend Function 鯡() As Integer
        ' Returns 0 when 痙 is set or on an exception. A 'C' at position 11 of za is required, and
        ' this block closes with 畴(112) without touching 疂.
        Dim pvr_RCFunction As Integer
        If 痙 Then
            pvr_RCFunction = 0
        ElseIf DOPL.祕(za, 11) = "C"c Then
            Try
                nz(112)
                pvr_RCFunction = gi()
            Catch ex As Exception
                k1(112, ex)
                pvr_RCFunction = 0
            End Try
            畴(112)
        Else
            Throw New WorkFrameException("74780,DeleteDriver")
        End If
        鯡 = pvr_RCFunction
    End Function

    '/*
    ' * DeleteDRDriver deleteDR
    ' *
    ' */
    Friend Function 鯔() As Boolean
        ' Position 26 of za gates gj under point 127. The result is True when 痙 is set or on an
        ' exception.
        Dim pvr_RCFunction As Boolean
        If 痙 Then
            pvr_RCFunction = True
        ElseIf DOPL.祕(za, 26) = "C"c Then
            疂 = 疔
            Try
                nz(127)
                pvr_RCFunction = gj()
            Catch ex As Exception
                k1(127, ex)
                pvr_RCFunction = True
            End Try
            疉(127)
        Else
            Throw New WorkFrameException("74790,DeleteDRDriver")
        End If
        鯔 = pvr_RCFunction
    End Function

    '/*
    ' * EachItemDriver eachItem
    ' *
    ' */
    Friend Overrides Sub 讓()
        ' Requires 'C' at position 31 of za. WorkBool is True when 痙 is set or on an exception,
        ' and otherwise holds gk's result.
        If Not IsCentralFormBase() Then MyBase.讓() : Exit Sub
        If 痙 Then
            WorkBool = True
        ElseIf DOPL.祕(za, 31) = "C"c Then
            疂 = 疔
            Try
                nz(132)
                WorkBool = gk()
            Catch ex As Exception
                k1(132, ex)
                WorkBool = True
            End Try
            疉(132)
        Else
            Throw New WorkFrameException("74800,EachItemDriver")
        End If
    End Sub

    '*
    ' * IndicateDriver11 indicate11
    ' */
    Friend Function 鯤(ByVal bypassed As Boolean) As Boolean
        寶 = 3
        ' 寶 is set to 3 before anything else, even when 痙 is set, and the follow-up passes that
        ' value to SetMode.
        Dim pvr_RCFunction As Boolean
        If 痙 Then
            pvr_RCFunction = True
        ElseIf DOPL.祕(za, 3) = "C"c Then
            疂 = 疔
            Try
                nz(104)
                pvr_RCFunction = gn()
            Catch ex As Exception
                k1(104, ex)
                pvr_RCFunction = True
            End Try
            疉(104)
        Else
            Throw New WorkFrameException("74820,IndicateDriver11")
        End If
        ' Example: if every condition holds and SetMode(3) leaves Mode at 3, 崋 is not assigned
        ' here at all. If Mode ends up different, or any condition fails, 崋 becomes 104.
        If 痙 OrElse Not pvr_RCFunction OrElse Not 嫩 OrElse bypassed OrElse DOPL.祕(za, 19) <> "C"c OrElse DOPL.祕(za, 13) = "L"c OrElse DOPL.祕(zb, 13) = "L"c Then
            崋 = 104
        Else
            SetMode(寶)
            If Me.Mode <> 寶 Then
                崋 = 104
            End If
        End If
        鯤 = pvr_RCFunction
    End Function

    '/*
    ' * IndicateDriver22 indicate22
    ' *
    ' */
    Friend Sub 鯢()
        ' 屮 runs with 痞 rather than 犹, under point 214, before the code string is checked.
        If 痙 Then Exit Sub
        疂 = 疔
        Try
            疥(214)
            屮(痞, False, True, True)
        Catch ex As Exception
            k1(214, ex)
        End Try
        疉(214)
        ' When 痙 is set, the empty branch leaves LastDe and LastEDe as they are, unlike 盂; the
        ' exception path still zeroes them.
        If 痙 Then
        ElseIf DOPL.祕(za, 19) = "C"c Then
            Try
                nz(120)
                寳 = True
                將(gh())
                寳 = False
                尅(LastEDe)
            Catch ex As Exception
                寳 = False
                k1(120, ex)
                LastDe = 0
                LastEDe = 0
            End Try
            畴(120)
        Else
            Throw New WorkFrameException("73770,IndicateDriver22")
        End If
    End Sub

    '*
    ' * IndicateForceDriver indicateForce
    ' */
    Friend Function 鯣() As Boolean
        寶 = 3
        ' Runs the same gn hook as 鯤 under point 104 and sets 寶 to 3, but has no follow-up, so 崋
        ' and the mode are left alone.
        Dim retcode As Boolean
        If 痙 Then
            retcode = True
        ElseIf DOPL.祕(za, 3) = "C"c Then
            疂 = 疔
            Try
                nz(104)
                retcode = gn()
            Catch ex As Exception
                k1(104, ex)
                retcode = True
            End Try
            疉(104)
        Else
            Throw New WorkFrameException("74820,IndicateForceDriver")
        End If
        鯣 = retcode
    End Function

    '/*
    ' * IndicateExecDriver indicateExec
    ' *
    ' */
    Friend Function 鯒() As Integer
        ' The result is 15 when 痙 is set or on an exception. Position 23 of za gates gp under
        ' point 124.
        Dim pvr_RCFunction As Integer
        If 痙 Then
            pvr_RCFunction = 15
        ElseIf DOPL.祕(za, 23) = "C"c Then
            疂 = 疔
            Try
                nz(124)
                pvr_RCFunction = gp()
            Catch ex As Exception
                k1(124, ex)
                pvr_RCFunction = 15
            End Try
            疉(124)
        Else
            Throw New WorkFrameException("74835,IndicateExecDriver")
        End If
        鯒 = pvr_RCFunction
    End Function

    '/*
    ' * SelectDriver11 select11
    ' *
    ' */
    Friend Function 鯑() As Integer
        ' 2 is the fallback both when 痙 is set and on an exception. Position 2 of za gates gu
        ' under point 103.
        Dim pvr_RCFunction As Integer
        If 痙 Then
            pvr_RCFunction = 2
        ElseIf DOPL.祕(za, 2) = "C"c Then
            疂 = 疔
            Try
                nz(103)
                pvr_RCFunction = gu()
            Catch ex As Exception
                k1(103, ex)
                pvr_RCFunction = 2
            End Try
            疉(103)
        Else
            Throw New WorkFrameException("74870,SelectDriver")
        End If
        鯑 = pvr_RCFunction
    End Function

    '/*
    ' * SelectExecDriver selectExec
    ' *
    ' */
    Friend Function 鯏() As Integer
        ' Same fallback of 2. Position 24 of za gates gv under point 125.
        Dim pvr_RCFunction As Integer
        If 痙 Then
            pvr_RCFunction = 2
        ElseIf DOPL.祕(za, 24) = "C"c Then
            疂 = 疔
            Try
                nz(125)
                pvr_RCFunction = gv()
            Catch ex As Exception
                k1(125, ex)
                pvr_RCFunction = 2
            End Try
            疉(125)
        Else
            Throw New WorkFrameException("74880,SelectExecDriver")
        End If
        鯏 = pvr_RCFunction
    End Function

    '/*
    ' * UpdateDriver update
    ' *
    ' */
    Friend Function 鯆() As Integer
        ' Returns 0 when 痙 is set or on an exception. Position 4 of za gates gy under point 105.
        Dim pvr_RCFunction As Integer
        If 痙 Then
            pvr_RCFunction = 0
        ElseIf DOPL.祕(za, 4) = "C"c Then
            疂 = 疔
            Try
                nz(105)
                pvr_RCFunction = gy()
            Catch ex As Exception
                k1(105, ex)
                pvr_RCFunction = 0
            End Try
            疉(105)
        Else
            Throw New WorkFrameException("74890,UpdateDriver")
        End If
        鯆 = pvr_RCFunction
    End Function

    '*
    ' * UpdateAppendChkDriver11 updateAppendChk11
    ' */
    Friend Function 鮹() As Integer
        ' Shares the gy hook and point 105 with 鯆 but adds a second gate. Failing that gate throws
        ' 74891, separate from 74892 for a missing 'C' at position 4.
        Dim pvr_RCFunction As Integer
        If 痙 Then
            pvr_RCFunction = 0
        ElseIf DOPL.祕(za, 4) = "C"c Then
            Dim pvp_ap As Char = DOPL.祕(za, 5)
            Dim pvp_az As Char = DOPL.祕(za, 14)
            Dim pvp_bz As Char = DOPL.祕(zb, 10)
            ' All of these must hold: 嫩 set, 'C' at position 5 of za, '-' at position 14 of za and
            ' at position 10 of zb, Mode equal to 4 and 寶 equal to 0.
            If (嫩 AndAlso pvp_ap = "C"c) AndAlso pvp_az = "-"c AndAlso pvp_bz = "-"c AndAlso (Me.Mode = 4 AndAlso 寶 = 0) Then
                疂 = 疔
                Try
                    nz(105)
                    pvr_RCFunction = gy()
                Catch ex As Exception
                    k1(105, ex)
                    pvr_RCFunction = 0
                End Try
                疉(105)
            Else
                Throw New WorkFrameException("74891,UpdateAppendChkDriver11")
            End If
        Else
            Throw New WorkFrameException("74892,UpdateAppendChkDriver11")
        End If
        ' AndAlso binds tighter than OrElse, so this reads 痙 OrElse (0 <= result AndAlso result <
        ' 5). Example: a result of 3 stores 105 in 崋, while 7 or -1 leaves 崋 unchanged; with 痙 set
        ' the result is 0 and 105 is stored.
        If 痙 OrElse 0 <= pvr_RCFunction AndAlso pvr_RCFunction < 5 Then
            崋 = 105
        End If
        鮹 = pvr_RCFunction
    End Function


    '*
    ' * UpdateAppendChkDriver22 updateAppendChk22
    ' */
    Friend Function 鯊() As Boolean
        寶 = 1
        ' 寶 is 1 only while the hook runs and is set back to 0 afterwards, because exceptions are
        ' caught inside.
        Dim pvr_RCFunction As Boolean
        If 痙 Then
            pvr_RCFunction = True
        ElseIf DOPL.祕(za, 5) = "C"c Then
            疂 = 疔
            Try
                nz(106)
                pvr_RCFunction = gg()
            Catch ex As Exception
                k1(106, ex)
                pvr_RCFunction = True
            End Try
            疉(106)
        Else
            Throw New WorkFrameException("74894,UpdateAppendChkDriver22")
        End If
        寶 = 0
        ' Unlike 鰺, this follow-up needs neither 嫩 nor a bypass flag. It calls 屮 directly, outside
        ' any Try or 疥 bracket, so an exception from 屮 reaches the caller.
        If 痙 OrElse Not pvr_RCFunction OrElse DOPL.祕(za, 13) = "L"c OrElse DOPL.祕(zb, 13) = "L"c Then
            崋 = 106
        Else
            SetMode(1)
            屮(False, False, False, True)
            pvr_RCFunction = True
            崋 = 214
        End If
        鯊 = pvr_RCFunction
    End Function

    '/*
    ' * UpdateChkDriver11 updateChk11
    ' *
    ' */
    Friend Function 闖(ByVal bypassed As Boolean) As Boolean
        寶 = 4
        ' 寶 is set to 4 before anything else, and position 20 of za gates gz under point 121. The
        ' result is True when 痙 is set or on an exception.
        Dim pvr_RCFunction As Boolean
        If 痙 Then
            pvr_RCFunction = True
        ElseIf DOPL.祕(za, 20) = "C"c Then
            疂 = 疔
            Try
                nz(121)
                pvr_RCFunction = gz()
            Catch ex As Exception
                k1(121, ex)
                pvr_RCFunction = True
            End Try
            疉(121)
        Else
            Throw New WorkFrameException("74900,UpdateChkDriver11")
        End If
        ' The follow-up needs za to have "C" at position 19, no "L" at position 13 of za or zb, 嫩
        ' set, bypassed False and a True result from the hook.
        If 痙 OrElse Not pvr_RCFunction OrElse Not 嫩 OrElse bypassed OrElse DOPL.祕(za, 19) <> "C"c OrElse DOPL.祕(za, 13) = "L"c OrElse DOPL.祕(zb, 13) = "L"c Then
            崋 = 121
        Else
            ' Only if Mode does not become 4 is 崋 set to 121. Both returns give the hook's result.
            SetMode(寶)
            If Me.Mode <> 寶 Then
                崋 = 121
                Return pvr_RCFunction
            End If
        End If
        Return pvr_RCFunction
    End Function

    '/*
    ' * UpdateChkDriver22 updateChk22
    ' *
    ' */
    Friend Sub 闔()
        ' Same sequence as 盂, including position 19, gh and point 120; only the error text, 72770,
        ' differs.
        If Not 痙 Then
            疂 = 疔
            Try
                疥(214)
                屮(犹, False, True, True)
            Catch ex As Exception
                k1(214, ex)
            End Try
            疉(214)
        End If
        If 痙 Then
            LastDe = 0
            LastEDe = 0
        ElseIf DOPL.祕(za, 19) = "C"c Then
            Try
                nz(120)
                寳 = True
                將(gh())
                寳 = False
                尅(LastEDe)
            Catch ex As Exception
                寳 = False
                k1(120, ex)
                LastDe = 0
                LastEDe = 0
            End Try
            畴(120)
        Else
            Throw New WorkFrameException("72770,UpdateChkDriver22")
        End If
    End Sub

    '-----
    Friend Overrides Function 譯(ByVal a_ofType As Char, ByVal a_args As Object, _
                                 ByVal a_userDrvOrdinal As Integer) As Object

        ' A negative ordinal selects the form-level hook h2, and any other value selects the item
        ' hook jb. Both paths return Nothing when 痙 is set or on an exception.
        Dim pvr_RCFunction As Object

        ' userDrvOrdinal < 0 の場合
        ' セントラル側のフックメソッドを呼び出す

        If a_userDrvOrdinal < 0 Then
            ' Example: an ordinal of -1 with type 'C' calls h2 under point 142, while -1 with any
            ' other type throws at once, outside the Try.
            If 痙 Then
                pvr_RCFunction = Nothing
            ElseIf a_ofType = "C"c Then
                疂 = 疔
                Try
                    nz(142)
                    瘠 = True
                    pvr_RCFunction = h2(a_args)
                    瘠 = False
                Catch ex As Exception
                    k1(142, ex)
                    pvr_RCFunction = Nothing
                    瘠 = False
                End Try
                疉(142)
            Else
                Throw New WorkFrameException( _
                 "｢存在しない画面フックメソッド Central の呼び出し (invokeCentral)｣")
            End If
        Else

            ' それ以外の場合は、項目対応のイベントドライバを呼び出す

            Qx = a_userDrvOrdinal
            ' Qx has already been overwritten with the ordinal even when 痙 is set, and it is not
            ' restored afterwards. jb reads Qx, so that assignment must come first.
            If 痙 Then
                pvr_RCFunction = Nothing
            Else
                疂 = 疔
                ' 瘠 is True only while jb runs and is cleared in the Catch as well. No code-string
                ' test gates this branch.
                Try
                    疥(37)
                    瘠 = True
                    pvr_RCFunction = jb(a_args)
                    瘠 = False
                Catch exx As Exception
                    k1(37, exx)
                    pvr_RCFunction = Nothing
                    瘠 = False
                End Try
                疉(37)
            End If
        End If

        譯 = pvr_RCFunction
    End Function

    '*-----
    Friend Overrides Sub 讖(ByVal a_index As Integer)
        ' Requires 'G' at a_index in z7, but the hook it receives Qx, not a_index. Any other
        ' character throws 74555.
        If Not IsCentralFormBase() Then MyBase.讖(a_index) : Exit Sub
        If 痙 Then
            Exit Sub
        End If
        If DOPL.祕(z7, a_index) = "G"c Then
            Try
                疥(17)
                it(Qx)
            Catch ex As Exception
                k1(17, ex)
            End Try
            畴(17)
        Else
            Throw New WorkFrameException( _
             "74555,GetEventItemDriver")
        End If
    End Sub

    '-----
    Friend Function getRowsForTransit() As Integer
        ' Saves 疔 before calling 甍(痞) and restores it afterwards unless the saved value was -1, in
        ' which case whatever 甍 left stays. 崋 becomes 213 whenever 甍 returns normally.
        Dim pvvp_ci As Integer = 疔
        getRowsForTransit = 甍(痞)
        If pvvp_ci <> -1 Then
            疔 = pvvp_ci
        End If
        崋 = 213
    End Function

End Class
