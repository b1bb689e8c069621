' Routes calls into overridable local hooks and moves the input cursor on a form laid out as a
' head, two scrolling row blocks and a tail. Most wrappers run one hook between numbered calls
' such as 柚/慢 or nz/命 and send any exception, with the same number, to k1. Unless 康 or 伍 is set,
' k1 words a report and ShowExceptionDialog decides whether the form stops; the wrapper then
' leaves a fallback answer in WorkBool or its return value. Cursor code works in Tx values: 謐
' turns one into the position used with nb, adding the block's scroll offset, and 徇 turns it back.
' The walkers 嬶, 嫋, 壥, 塹 and 埒 step through Tx, scroll blocks with 胥 and 膂, test candidates with 屎
' and hand the winner to 寫, which checks it before passing it to 夲, while outcomes without a move
' go through 岶; kz fills the option flags that, with Mode, CursorSet and 潼, steer these paths.
Imports System.ComponentModel

''' <summary>
''' Subclasses supply the MustOverride members and may override the Overridable hooks, whose
''' defaults here do nothing or return a fixed value; the Friend wrappers below call the hooks and
''' absorb their exceptions.
''' </summary>
Public MustInherit Class DriverLocalOrOp
    Inherits FormLclCnt

    ''' <summary>
    ''' Tx boundaries in ascending order: head controls are 0 to BodyTx - 1, the first block BodyTx
    ''' to EBodyTx - 1, the second block EBodyTx to TailTx - 1 and the tail TailTx to ControlsC - 1.
    ''' 譚, 謐 and 徇 pick the region by comparing against these in this order.
    ''' </summary>
    Public BodyTx As Integer
    Public EBodyTx As Integer
    Public TailTx As Integer
    ''' <summary>
    ''' BodyN and EBodyN are the controls per displayed row of each block; the walkers treat a block
    ''' whose count is 0 as absent and only divide or take Mod by it after a BodyN &gt; 0 or EBodyN
    ''' &gt; 0 test or inside the block's Tx range.
    ''' </summary>
    Public HeadN As Integer
    Public TailN As Integer
    Public BodyN As Integer
    Public EBodyN As Integer
    Public ControlsC As Integer
    ''' <summary>
    ''' Data row shown in the top displayed row of each block: 謐 adds it and 徇 subtracts it, so
    ''' scrolling with 胥 or 膂 changes which position a given Tx stands for.
    ''' </summary>
    Public TopDe As Integer = 0
    Public TopEDe As Integer = 0
    ''' <summary>
    ''' When above 0, 嬶 and 嫋 move through the first block in chunks of (BodyN * (MaxDspC + 1)) \ (材
    ''' + 1) controls at row starts; 歳 does the same for the second block.
    ''' </summary>
    Friend 材 As Integer = 0
    Friend 歳 As Integer = 0
    Public PartialDisplayMode As Boolean = False
    ''' <summary>
    ''' -1 means there is no current control; the checks below treat any negative Tx that way.
    ''' </summary>
    Public Tx As Integer = -1
    Friend 裟 As Integer
    ''' <summary>
    ''' Target of SetCursor(CURSOR_ExTx); 夬 also compares it with BodyTx.
    ''' </summary>
    Public ExTx As Integer
    ''' <summary>
    ''' Target of SetCursor with code 赧.
    ''' </summary>
    Friend 紺 As Integer
    ''' <summary>
    ''' The walkers use 込 as the Tx just past the first block's displayed controls: 込 - BodyN starts
    ''' its bottom displayed row, reaching 込 triggers a scroll, and 埒 jumps from 込 straight to
    ''' EBodyTx.
    ''' </summary>
    Friend 込 As Integer
    ''' <summary>
    ''' Plays the role of 込 for the second block, paired with EBodyN, TopEDe and TailTx.
    ''' </summary>
    Friend 克 As Integer
    Protected AppType As String = String.Empty
    ''' <summary>
    ''' Per-item character maps read with DOPL.君: b3 at Qx decides whether 猩 calls ia, b5 at Qx
    ''' gates 疥, and an "n" in b6 for the current item lets 寫 ask 甌 for a redirect.
    ''' NormarizeItemMapHelper passes all four through 竚.
    ''' </summary>
    Protected b3 As String = String.Empty
    Protected b4 As String = String.Empty
    Protected b5 As String = String.Empty
    Protected b6 As String = String.Empty
    ''' <summary>
    ''' True only while ShowExceptionDialog has the exception form open modally.
    ''' </summary>
    Public ModalFlag As Boolean
    ''' <summary>
    ''' 嶂 resets this to -1 before each kc call.
    ''' </summary>
    Friend 肱 As Integer = -1
    ''' <summary>
    ''' Holds the last result of ki from 狄's loop.
    ''' </summary>
    Friend 洪 As Integer
    ''' <summary>
    ''' While 康 or 伍 is True, k1 reports nothing and 彎 does not close the form.
    ''' </summary>
    Friend 康 As Boolean = False
    Friend 乞 As Boolean = False
    Friend 伍 As Boolean = False
    Friend 湖 As Integer

    ''' <summary>
    ''' Codes accepted by SetCursor(pm_Cursor); 言 and 賚 are accepted and do nothing, and any value
    ''' not handled there throws 95820.
    ''' </summary>
    Public Const CURSOR_IncompletePx As Integer = -2
    Friend Const 言 As Integer = -1
    Public Const CURSOR_CurrentPosition As Integer = 0
    Public Const CURSOR_InitialPosition As Integer = 1
    Friend Const 鍵 As Integer = 2
    Friend Const 跫 As Integer = 3
    Public Const CURSOR_Next As Integer = 4
    Public Const CURSOR_Prev As Integer = 5
    Public Const CURSOR_ExTx As Integer = 10
    Friend Const 赧 As Integer = 11
    Friend Const 賚 As Integer = 100

    ''' <summary>
    ''' Re-entry guard for ki, True only while mw runs.
    ''' </summary>
    Protected Executing As Boolean = False

    Friend Const 貎 As Boolean = True
    Friend Const 豁 As Boolean = False

    ''' <summary>
    ''' Option flags filled from successive bits of KeysBit2 by kz. 廴 set turns off the ByPassed
    ''' look-ahead in the walkers, 鈿 clear makes every cursor move in Mode 3 send 10000 to 岶
    ''' instead, 逹 changes how 嵜 scrolls the second block, 膊 enables the two-way retry in 娥 and 鶤
    ''' gates 夬.
    ''' </summary>
    Friend 廴 As Boolean
    Friend 鷯 As Boolean
    Friend 鶤 As Boolean
    Friend 鳫 As Boolean
    Friend 鰡 As Boolean
    Friend 鈿 As Boolean
    Friend 釼 As Boolean
    Friend 醢 As Boolean
    Friend 鄂 As Boolean
    Friend 遲 As Boolean
    Friend 逹 As Boolean
    Friend 覡 As Boolean
    Friend 蚓 As Boolean
    Friend 蘊 As Boolean
    Friend 藪 As Boolean
    Friend 蓖 As Boolean
    Friend 萬 As Boolean
    Friend 莽 As Boolean
    Friend 菴 As Boolean
    Friend 莚 As Boolean
    Friend 茉 As Boolean
    Friend 芻 As Boolean
    Friend 舂 As Boolean
    Friend 臂 As Boolean
    Friend 膊 As Boolean
    Friend 肬 As Boolean
    Friend 聨 As Boolean
    Friend 耋 As Boolean
    Friend 羶 As Boolean
    Friend 罸 As Boolean
    ''' <summary>
    ''' Set by kz to 1 when 逹 is True and 0 otherwise.
    ''' </summary>
    Friend 缸 As Integer
    ''' <summary>
    ''' Copy of 們 taken in kz.
    ''' </summary>
    Friend 纃 As Boolean

    ''' <summary>
    ''' Read through 竝 and 穃, which report False in Mode 3 whatever these hold; a False answer makes
    ''' 秕 or 祟 return 1.
    ''' </summary>
    Public DeAppendable As Boolean = True
    Public EDeAppendable As Boolean = True
    ''' <summary>
    ''' One-shot switch: when True, the next 寫 uses its argument without asking 甌 for a redirect,
    ''' and 寫 clears it on every call.
    ''' </summary>
    Friend 牆 As Boolean

    ''' <summary>
    ''' Direction 娥 uses for a delayed move; curset resets it to DIRECTION_Next and SetCursor sets
    ''' DIRECTION_Prev before moving back from types 82, 114 and 75.
    ''' </summary>
    Public CursorDirection As Integer = 1
    Public Const DIRECTION_ByMouse As Integer = 0
    Public Const DIRECTION_Next As Integer = 1
    Public Const DIRECTION_Prev As Integer = 2
    Public Const DIRECTION_Down As Integer = 3
    Public Const DIRECTION_Up As Integer = 4

    Friend Const 燵 As Integer = 10000
    Friend Const 熏 As Integer = -1
    Friend Const 瀘 As Integer = 10000

    ''' <summary>
    ''' 岶 resets this to -1 when it receives -1 outside Mode 3 while the control from 箝 and 娑 lead
    ''' to the same 籖 object.
    ''' </summary>
    Public ActivatedCursorPosition As Integer = -1
    Friend 濔 As Integer
    ''' <summary>
    ''' Selects the action in 娥: 2 first, 3 last, 4 up, 5 down, 6 next, 7 previous, 10 the two-way
    ''' retry when 膊 is set, anything else the CursorDirection path. 嬶 also applies its 材/歳 chunking
    ''' only when this is 6.
    ''' </summary>
    Friend 潼 As Integer = 0
    ''' <summary>
    ''' Raised only around 娥's up and down cases and their fallbacks.
    ''' </summary>
    Friend 幔 As Boolean
    ''' <summary>
    ''' Cleared by curset and by 娥 whenever it switches back to DIRECTION_Next.
    ''' </summary>
    Friend 巛 As Boolean = False
    ''' <summary>
    ''' While True, CursorSetCurrent, 岶 and the final 夲 call in 寫 do nothing, so the cursor stays
    ''' where it is.
    ''' </summary>
    Public CursorSet As Boolean = False
    ''' <summary>
    ''' Last Tx that 寫 handed to 夲.
    ''' </summary>
    Friend 嶇 As Integer = 10000

    ' *--------------*
    ' * Inner Events *
    ' *--------------*
    Friend MustOverride Sub 勹( _
        ByVal e As CancelEventArgs, ByVal CallByOp As Boolean)

    ''' <summary>
    ''' Run only through ki, which refuses re-entry.
    ''' </summary>
    Protected MustOverride Function mw() As Integer
    ''' <summary>
    ''' Called through 硼, which turns an exception into False.
    ''' </summary>
    Protected MustOverride Function ka(ByVal KeyChar As Char, ByVal ShiftState As Short) As Boolean

    ''' <summary>
    ''' Called through 嶂, which clears 肱 first.
    ''' </summary>
    Protected MustOverride Function kc(ByVal FuncName As String) As Boolean

    ''' <summary>
    ''' Called by nn; if it throws, nn never returns.
    ''' </summary>
    Protected MustOverride Sub ke()

    ''' <summary>
    ''' Every walker accepts a Tx only when 壤 returns True for it, through 屎, LastValidCursor,
    ''' isvalidcursor, CursorSetCurrent and 寫.
    ''' </summary>
    Friend MustOverride Function 壤(ByVal TxA As Integer) As Boolean
    ''' <summary>
    ''' 寫 calls this with the final Tx when it differs from Tx and CursorSet is False.
    ''' </summary>
    Friend MustOverride Sub 夲(ByVal TxA As Integer)
    ''' <summary>
    ''' Its result is compared with FormPlatform.箝(myForm) through 籖 in curset and 岶, and passed to
    ''' FormPlatform.詩 in 寫.
    ''' </summary>
    Friend MustOverride Function 娑() As TextBox
    ''' <summary>
    ''' 岶 forwards its argument here, including -1 and 10000.
    ''' </summary>
    Friend MustOverride Sub 媽(ByVal TxA As Integer)

    Protected Sub New(ByVal BaseForm As FormBase, ByVal TargetForm As Form)
        MyBase.New(BaseForm, TargetForm)
    End Sub

    ''' <summary>
    ''' Each of the four item maps is replaced by its 竚 result.
    ''' </summary>
    Protected Overrides Sub NormarizeItemMapHelper()
        b3 = 竚(b3)
        b4 = 竚(b4)
        b5 = 竚(b5)
        b6 = 竚(b6)
    End Sub

    ''' <summary>
    ''' Calls 餅 first, then reports True only when Tx and Px are both non-negative and
    ''' nb(Px).StatusC is 1; any other status gives False.
    ''' </summary>
    Public Function IsCurrentItemIncomplete() As Boolean
        餅("IsCurrentItemIncomplete")
        If Tx < 0 OrElse Px < 0 OrElse nb(Px).StatusC <> 1 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Same test for a given pair; only ItemTx is range-checked, so ItemPx must already be a valid
    ''' index for nb.
    ''' </summary>
    Friend Function IsCurrentItemIncomplete(ByVal ItemTx As Integer, ByVal ItemPx As Integer) As Boolean
        If ItemTx < 0 OrElse nb(ItemPx).StatusC <> 1 Then
            Return False
        End If
        Return True
    End Function

    ' *-----------------------*
    ' * Overridable Functions *
    ' *-----------------------*

    Protected Overridable Function kg( _
        ByVal Owner As IWin32Window, ByVal sMSG As String, _
        ByVal MsgStyle As MsgBoxStyle, ByVal Title As String) As MsgBoxResult

        ' Default shows nothing and answers Ok; 猾 calls this and supplies Ok again if it throws.
        Return MsgBoxResult.Ok
    End Function

    ''' <summary>
    ''' Runs mw at most once at a time: a nested call while Executing is True returns 0 without
    ''' calling mw. Finally clears the flag even when mw throws, and that exception still reaches
    ''' the caller.
    ''' </summary>
    Protected Overridable Function ki() As Integer
        Dim Ret As Integer = 0
        If Not Executing Then
            Executing = True
            Try
                Ret = mw()
            Finally
                Executing = False
            End Try
        End If
        Return Ret
    End Function

    ''' <summary>
    ''' Called by 畩 only when character 32 of ba is "L".
    ''' </summary>
    Protected Overridable Sub g3(ByVal e As KeyEventArgs)
    End Sub

    ''' <summary>
    ''' Called by 瑙, wrapped when character 0 of ba is "L" and directly otherwise.
    ''' </summary>
    Protected Overridable Function g4() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Receives a CharCode that 疥 has already moved into 0 to 65535.
    ''' </summary>
    Protected Overridable Sub i6(ByVal CharCode As Integer, ByVal ShiftState As Char)
    End Sub

    ''' <summary>
    ''' Called by 畩 for every key event, before g3.
    ''' </summary>
    Protected Overridable Sub i7(ByVal e As KeyEventArgs)
    End Sub

    ''' <summary>
    ''' Redirect hook for 寫 through 甌: -1 keeps the requested Tx, -2 cancels the move, and any other
    ''' value becomes the target, still subject to 寫's checks.
    ''' </summary>
    Protected Overridable Function i8(ByVal Mode As Integer) As Integer
        Return -1
    End Function

    ''' <summary>
    ''' Called by 瑙 when character 0 of bb is "L"; its answer replaces g4's in WorkBool.
    ''' </summary>
    Protected Overridable Function i9() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Called by 猩 only when b3 holds "s" at Qx.
    ''' </summary>
    Protected Overridable Function ia() As Boolean
        Return False
    End Function

    Protected Overridable Sub jl(ByVal e As KeyEventArgs)
    End Sub

    Protected Overridable Function kh() As Boolean
        Return True
    End Function

    Protected Overridable Sub kj()
    End Sub

    ''' <summary>
    ''' 鑪 calls this with the function name upper-cased.
    ''' </summary>
    Protected Overridable Sub km(ByVal FuncName As String)
    End Sub

    ''' <summary>
    ''' Called by 鐓 after 弥("Some*MenuItem").
    ''' </summary>
    Protected Overridable Sub ko(ByVal MI As MenuItem)
    End Sub

    ''' <summary>
    ''' Called by 鎬, whose result is False if this throws.
    ''' </summary>
    Protected Overridable Function kp(ByVal HColor As Integer, ByVal PFKey As Integer) As Boolean
        Return False
    End Function

    Protected Overridable Sub kq()
    End Sub

    ' *** Support Installing Libraries ***

    Protected Overridable Function t1(ByVal op_Mode As Boolean) As Boolean
        Return False
    End Function

    ' *** For InvokeLocal ***

    Protected Overridable Function h6(ByVal pm_Inst As Object) As Object
        ' Default reports a missing hook: it beeps, shows a debug message through 猾 only when
        ' DebugConfig is set, and always throws WorkFrameException, so a form that relies on this
        ' invokeLocal path must override it.
        Beep()
        If DebugConfig Then
            猾(CType(myForm, IWin32Window), _
                "■ デバッグ支援情報: " & _
                "画面対応の invokeLocal の呼び出しに対応する Local フックメソッドが見つかりません。", _
                MsgBoxStyle.Exclamation, "デバッグ支援情報")
        End If
        Throw New WorkFrameException( _
            "｢Local フックメソッドが見つかりません (invokeLocal)｣")
    End Function

    ' *** For DataTransfer ***

    Protected Overridable Function i3(ByVal pm_Node As Integer, ByVal pm_Inst As Object) As Boolean
        ' Called by 珎 with CheckCode and 埔 while 嚶 is raised.
        Return True
    End Function

    Protected Overridable Function i4() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Called by 皴, which stores the answer in WorkBool.
    ''' </summary>
    Protected Overridable Function i5() As Boolean
        Return False
    End Function

    Protected Overridable Sub bu(ByVal pm_Node As Integer, ByVal pm_Inst As Object)
    End Sub

    ''' <summary>
    ''' Called by 瘢, which returns Nothing if this throws.
    ''' </summary>
    Protected Overridable Function ij() As Object
        Return Nothing
    End Function

    ' *------------------------*
    ' * Inner Events (hook)    *
    ' *------------------------*

    Protected Overridable Function g1(ByVal ActivateFileLink As Integer) As Boolean
        Return True
    End Function

    Protected Overridable Function g2() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Called by 矍 when character 34 of ba is "L".
    ''' </summary>
    Protected Overridable Function g5() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Called by 睿 when character 33 of ba is "L".
    ''' </summary>
    Protected Overridable Function g6() As Boolean
        Return True
    End Function

    Protected Overridable Function g7() As Boolean
        Return True
    End Function

    Protected Overridable Function g8() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Called by 眇; both its default here and 眇's fallbacks are False.
    ''' </summary>
    Protected Overridable Function g9() As Boolean
        Return False
    End Function

    Protected Overridable Function ga() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Loop condition for 狄: while this returns True, 狄 keeps calling ki, so the default False
    ''' means the loop body never runs.
    ''' </summary>
    Protected Overridable Function gd() As Boolean
        Return False
    End Function

    Protected Overridable Function ge() As Integer
        Return -1
    End Function

    Protected Overridable Function h7() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Item-level counterpart of h6: the debug message names 溜(Qx).杤 and the call always ends in
    ''' WorkFrameException.
    ''' </summary>
    Protected Friend Overridable Function jd(ByVal op_Value As Object) As Object

        Beep()
        If DebugConfig Then
            Me.猾(CType(myForm, IWin32Window), _
                "■ デバッグ支援情報: " & _
                "項目 '" & 溜(Qx).杤 & "' に関する invokeLocal の呼び出しに対応する Local フックメソッドが見つかりません。", _
                MsgBoxStyle.Exclamation, "デバッグ支援情報")
        End If

        Throw New WorkFrameException( _
            "｢Local フックメソッドが見つかりません (invokeLocal)｣")

    End Function

    ' === Function Code ===

    Friend Overridable Sub 卅(ByVal AF As Short, ByVal RestoringFlag As Boolean)
    End Sub

    Friend Overridable Sub 厮(ByVal AF As Short)
    End Sub

    Friend Overridable Sub 听(ByVal SF As Short)
    End Sub

    Friend Overridable Sub 呻(ByVal TF As Short)
    End Sub

    Friend Overridable Function 唹(ByVal SOF As Short, ByVal TOF As Short, ByVal Specific As String) As Integer
        Return 0
    End Function

    Friend Overridable Sub 喟(ByVal DemandFrom As Short, ByVal DemandTo As Boolean)
    End Sub

    Friend Overridable Sub 嗤(ByVal op_CodeA As Boolean, ByVal op_CodeC As Boolean)
    End Sub

    Friend Overridable Function 囂(ByVal Context As Byte, ByVal _
        FKey As Short, ByVal KeyON As Boolean, ByVal _
        ShiftState As Short, ByVal CharCode As Integer) As Integer
        Return 0
    End Function

    Friend Overridable Function 圈(ByVal Mode As Byte, ByVal PFKey As Short) As Integer
        Return 0
    End Function

    Friend Overridable Function 埀(ByVal SF As Short, ByVal OFS As Short, ByVal Inst As Object) As Object
        Return Nothing
    End Function

    Friend Overridable Function 堊(ByVal OA As Short, ByVal RF As Integer, ByVal PermitIncompl As Boolean, ByVal CF As Short) As Integer
        Return 0
    End Function

    Friend Overridable Function 墹(ByVal NoCheck As Boolean) As Integer
        Return 0
    End Function

    ' === Calculator Assistance ===
    Friend Function 譚(ByVal TxA As Integer) As Integer
        ' Maps a Tx to a position in the first row of its block, ignoring both the row and TopDe:
        ' BodyTx 3, BodyN 4, BodyPx 3 and TxA 9 give offset 6, column 2, position 5. Second-block
        ' columns follow BodyPx + BodyV and tail controls follow both strides; a negative TxA
        ' comes back unchanged and one at or past ControlsC gives -1.
        If TxA < BodyTx Then
            Return TxA
        ElseIf TxA < EBodyTx Then
            Dim OffSet As Integer = TxA - BodyTx
            Return BodyPx + (OffSet Mod BodyN)
        ElseIf TxA < TailTx Then
            Dim OffSet As Integer = TxA - EBodyTx
            Return BodyPx + BodyV + (OffSet Mod EBodyN)
        ElseIf TxA < ControlsC Then
            Return BodyPx + BodyV + EBodyV + TxA - TailTx
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Converts a Tx to the position used with nb, taking scrolling into account: column = offset
    ''' Mod BodyN, row = offset \ BodyN + TopDe, result = BodyPx + column + row * BodyV. With BodyTx
    ''' 3, BodyN 4, BodyV 5, BodyPx 3, TopDe 2 and TxA 9 the offset is 6, column 2, row 3, result
    ''' 20.
    ''' </summary>
    Friend Function 謐(ByVal TxA As Integer) As Integer
        Dim BodyRelativeOffSet As Integer
        Dim Row As Integer

        ' An out-of-range Tx throws instead of returning -1, so callers that may hold -1 or
        ' ControlsC test the range before calling.
        If (TxA < 0) OrElse (TxA >= ControlsC) Then
            Throw New WorkFrameException("81210,GetPxFromTx")
        End If

        If TxA < BodyTx Then
            Return TxA
        ElseIf TxA < EBodyTx Then
            BodyRelativeOffSet = TxA - BodyTx
            Return BodyPx + (BodyRelativeOffSet Mod BodyN) + _
                ((BodyRelativeOffSet \ BodyN) + TopDe) * BodyV
        ElseIf TxA < TailTx Then
            BodyRelativeOffSet = TxA - EBodyTx
            Return EBodyPx + (BodyRelativeOffSet Mod EBodyN) + _
                ((BodyRelativeOffSet \ EBodyN) + TopEDe) * EBodyV
        Else
            ' Tail controls keep their order after TailPx; a result at or past PrpC throws 81211.
            Row = TxA - TailTx + TailPx
            If Row >= PrpC Then
                Throw New WorkFrameException("81211,GetPxFromTx")
            Else
                Return Row
            End If
        End If

    End Function

    ''' <summary>
    ''' Inverse of 謐, giving -1 for a position that has no control: slots whose column is BodyN or
    ''' more inside the BodyV stride, rows scrolled out of view, and positions past the tail.
    ''' Continuing the 謐 example, 20 gives offset 17, column 17 Mod 5 = 2, row 17 \ 5 - 2 = 1, so Tx
    ''' 3 + 2 + 1 * 4 = 9.
    ''' </summary>
    Friend Function 徇(ByVal PxA As Integer) As Integer
        Dim BodyRelativeOffSet As Integer
        Dim Row As Integer
        ' A position before BodyPx maps to itself only when it is also below BodyTx; otherwise it
        ' falls through to -1.
        If PxA < BodyPx Then
            If PxA < BodyTx Then
                Return PxA
            End If
        ElseIf PxA < EBodyPx Then
            BodyRelativeOffSet = PxA - BodyPx
            If (BodyRelativeOffSet Mod BodyV) < BodyN Then
                Row = (BodyRelativeOffSet \ BodyV) - TopDe
                ' Displayed rows from 0 through MaxDsp inclusive are accepted.
                If (Row >= 0) AndAlso (Row <= MaxDsp) Then
                    Return BodyTx + (BodyRelativeOffSet Mod BodyV) + Row * BodyN
                End If
            End If
        ElseIf PxA < TailPx Then
            BodyRelativeOffSet = PxA - EBodyPx
            If (BodyRelativeOffSet Mod EBodyV) < EBodyN Then
                Row = (BodyRelativeOffSet \ EBodyV) - TopEDe
                If (Row >= 0) AndAlso (Row <= MaxEDsp) Then
                    Return EBodyTx + (BodyRelativeOffSet Mod EBodyV) + Row * EBodyN
                End If
            End If
        Else
            Row = PxA - TailPx + TailTx
            If Row < ControlsC Then
                Return Row
            End If
        End If
        Return -1
    End Function

    ' *** Cursor Internal ***

    Protected Overrides Sub k1(ByVal ErrorCode As Integer, ByVal e As Exception)
        ' Nothing is reported while 康 or 伍 is set. ComLib.裾, 誓 and 整 sort ErrorCode into
        ' form-level, item-level and multi-item hooks, each message naming ComLib.石(ErrorCode); a
        ' code matching none of them keeps only the local-side prefix, if any, before the
        ' exception text.
        If 康 OrElse 伍 Then Return
        Dim Status As String = String.Empty
        If RunOptionLocalPiece Then Status = "ローカル側の"
        If ComLib.裾(ErrorCode) Then
            Status &= "画面対応のフックメソッド ｢" & MainForm & " の " & _
                ComLib.石(ErrorCode) & "｣ の中で次の例外が発生しました。"
        ElseIf ComLib.誓(ErrorCode) Then
            ' The item name is included only when Px is non-negative, since it is looked up
            ' through 有(Px).
            If Px >= 0 Then
                Status &= "項目対応のフックメソッド ｢" & MainForm & " の " & _
                    溜(有(Px)).杤 & " の " & ComLib.石(ErrorCode) & _
                    "｣ の中で次の例外が発生しました。"
            Else
                Status &= "項目対応のフックメソッド ｢" & _
                    ComLib.石(ErrorCode) & "｣ の中で次の例外が発生しました。"
            End If
        ElseIf ComLib.整(ErrorCode) Then
            Status &= "複数の項目に関係する処理 " & _
                ComLib.石(ErrorCode) & " の中で次の例外が発生しました。"
        End If
        ' The exception message and then DOPL.懣(e) follow, each after two DOPL.楚.
        Status &= DOPL.楚 & DOPL.楚 & e.Message
        Status &= DOPL.楚 & DOPL.楚 & DOPL.懣(e)
        ShowExceptionDialog(e, Status)
    End Sub

    ''' <summary>
    ''' Shows ExceptionForm for a hook failure and decides whether the form stops. In the general
    ''' path 渚 picks the outcome: 0 shows the dialog modally with ModalFlag raised, 1 carries on as
    ''' OK, and 2 or any other value aborts without a dialog.
    ''' </summary>
    Private Sub ShowExceptionDialog(ByVal e As Exception, ByVal ErrorMessage As String)
        Dim Result As DialogResult
        Dim ef As ExceptionForm = New ExceptionForm(CType(CObj(Me), FormBase))

        ' -- 登録画面 --
        Dim FN As String = Me.MainFormFile.ToUpper()
        ' Only the two named main-form files with one of the listed titles get the stop-only
        ' dialog: 喋 is passed False and 知 gets the stop caption; every other case jumps straight
        ' to NoMode.
        If FN.Equals("FR_SUMMARY.VB") OrElse Me.MainFormFile.ToUpper().Equals("FR_FUNCKEYDEF.VB") Then
            If MyTitle.StartsWith("MANDALA.net") OrElse MyTitle.Equals("ｅｅｅ.net") Then
            ElseIf MyTitle.StartsWith("各画面のファンクションキー") Then
            Else
                GoTo NoMode
            End If
            FormPlatform.捻(ef.喋, False)
            FormPlatform.讃(ef.知, "停止(&Q)")
            FormPlatform.削(ef, "")
            If RunOptionLocalPiece Then
                FormPlatform.讃(ef.眺, "ローカル側で異常状態が発生しました。調査のためにご連絡をお願いいたします。")
            Else
                FormPlatform.讃(ef.眺, "異常状態が発生しました。調査のためにご連絡をお願いいたします。")
            End If
            FormPlatform.讃(ef.朕, ErrorMessage)
            ' In this path 渚 is called with 2 and the dialog appears only for a 0 result;
            ' afterwards the form is disposed, a local piece calls baseFB.呻(4500), and nn runs.
            If 渚(2, e, ErrorMessage) = 0 Then
                ModalFlag = True
                ef.ShowDialog(CType(myForm, IWin32Window))
                ModalFlag = False
            End If
            ef.Dispose()
            ef = Nothing
            If RunOptionLocalPiece Then baseFB.呻(4500)
            nn()
        End If

' General dialog, with 渚 called with 4.
NoMode:
        FormPlatform.削(ef, "例外発生 - " & MyTitle)
        If RunOptionLocalPiece Then
            FormPlatform.讃(ef.眺, "処置のされていない例外がローカル側で発生しました。")
        Else
            FormPlatform.讃(ef.眺, "処置のされていない例外が発生しました。")
        End If
        FormPlatform.讃(ef.朕, ErrorMessage)
        Select Case 渚(4, e, ErrorMessage)
            Case 0
                ModalFlag = True
                Result = ef.ShowDialog(CType(myForm, IWin32Window))
                ModalFlag = False
            Case 1
                Result = DialogResult.OK
            Case 2
                Result = DialogResult.Abort
            Case Else
                Result = DialogResult.Abort
        End Select
        ef.Dispose()
        ef = Nothing
        ' Abort closes the form through 彎 (CloseCode 12), then a local piece calls baseFB.呻(4500)
        ' before nn; an OK result leaves the form running.
        If Result = DialogResult.Abort Then
            彎()
            If RunOptionLocalPiece Then baseFB.呻(4500)
            nn()
        End If
    End Sub

    ' *** Accessory Functions ***

    ' *** Preventing To Make Fatal Error when Error Occurs in Local Event  ***
    Protected Friend Sub nn()
        ' Calls ke between 柚(209) and 妙(209). If ke throws, control never leaves the Catch: every
        ' three seconds the error is shown again with a note that the program could not be stopped
        ' and must be ended by hand, and a failure of the message box itself is passed to DOPL.斟
        ' before the next round.
        With Me
            Me.柚(209)
            Try
                ke()
            Catch ex As Exception
                Dim ErrMsg As String = ex.Message & DOPL.楚 & DOPL.懣(ex)
                Do
                    Try
                        ErrMsg &= DOPL.楚 & "このプログラムを AE_Exit によって停止させようとしましたが､ 停止させることができません。"
                        ErrMsg &= DOPL.楚 & "タスクマネージャなどを用いて､ 手動でプログラムを停止させてください。"
                        CType(CObj(Me), FormBase).MessageBoxShow(CType(myForm, IWin32Window), ErrMsg, "異常状態 - " & MyTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        System.Threading.Thread.Sleep(3000)
                    Catch ex2 As Exception
                        DOPL.斟(ex2.ToString())
                    End Try
                Loop
            End Try
            Me.妙(209)
        End With
    End Sub

    ''' <summary>
    ''' Closes the form through 勹 with no event args and CloseCode 12, unless 康 or 伍 is set.
    ''' </summary>
    Friend Sub 彎()
        If Not 康 AndAlso Not 伍 Then
            CloseCode = 12
            Me.勹(Nothing, True)
        End If
    End Sub

    ' --- キーの通路を定義 ---
    Protected Overrides Sub kz(ByVal KeysBit1 As Integer, ByVal KeysBit2 As Integer, ByVal KeysBit3 As Integer, ByVal KeysBit4 As Integer)
        ' After the base class handles all four words, KeysBit2 is read least significant bit
        ' first: each flag takes the low bit and the word is then halved. For KeysBit2 = 19
        ' (binary 10011), 廴, 鷯 and 鈿 are True and every later flag False; the bit order differs
        ' from the declaration order.
        MyBase.kz(KeysBit1, KeysBit2, KeysBit3, KeysBit4)
        廴 = (KeysBit2 Mod 2 = 1)
        ' The test relies on KeysBit2 being non-negative: for a negative word Mod 2 gives 0 or -1
        ' and \ 2 keeps it negative, so every flag would read False.
        KeysBit2 = KeysBit2 \ 2
        鷯 = (KeysBit2 Mod 2 = 1)
        KeysBit2 = KeysBit2 \ 2
        鳫 = (KeysBit2 Mod 2 = 1)
        KeysBit2 = KeysBit2 \ 2
        鰡 = (KeysBit2 Mod 2 = 1)
        KeysBit2 = KeysBit2 \ 2
        鈿 = (KeysBit2 Mod 2 = 1)

        KeysBit2 = KeysBit2 \ 2
        萬 = (KeysBit2 Mod 2 = 1)

        KeysBit2 = KeysBit2 \ 2
        釼 = (KeysBit2 Mod 2 = 1)

        KeysBit2 = KeysBit2 \ 2
        聨 = (KeysBit2 Mod 2 = 1)

        KeysBit2 = KeysBit2 \ 2
        醢 = (KeysBit2 Mod 2 = 1)

        KeysBit2 = KeysBit2 \ 2
        耋 = (KeysBit2 Mod 2 = 1)

        KeysBit2 = KeysBit2 \ 2
        羶 = (KeysBit2 Mod 2 = 1)

        KeysBit2 = KeysBit2 \ 2
        鶤 = (KeysBit2 Mod 2 = 1)

        KeysBit2 = KeysBit2 \ 2
        鄂 = (KeysBit2 Mod 2 = 1)

        KeysBit2 = KeysBit2 \ 2
        遲 = (KeysBit2 Mod 2 = 1)

        KeysBit2 = KeysBit2 \ 2
        逹 = (KeysBit2 Mod 2 = 1)

        KeysBit2 = KeysBit2 \ 2
        覡 = (KeysBit2 Mod 2 = 1)

        KeysBit2 = KeysBit2 \ 2
        蚓 = (KeysBit2 Mod 2 = 1)

        KeysBit2 = KeysBit2 \ 2
        蘊 = (KeysBit2 Mod 2 = 1)

        KeysBit2 = KeysBit2 \ 2
        藪 = (KeysBit2 Mod 2 = 1)

        KeysBit2 = KeysBit2 \ 2
        蓖 = (KeysBit2 Mod 2 = 1)

        KeysBit2 = KeysBit2 \ 2
        莽 = (KeysBit2 Mod 2 = 1)

        KeysBit2 = KeysBit2 \ 2
        菴 = (KeysBit2 Mod 2 = 1)

        KeysBit2 = KeysBit2 \ 2
        莚 = (KeysBit2 Mod 2 = 1)

        KeysBit2 = KeysBit2 \ 2
        舂 = (KeysBit2 Mod 2 = 1)

        KeysBit2 = KeysBit2 \ 2
        臂 = (KeysBit2 Mod 2 = 1)

        KeysBit2 = KeysBit2 \ 2
        芻 = (KeysBit2 Mod 2 = 1)

        KeysBit2 = KeysBit2 \ 2
        茉 = (KeysBit2 Mod 2 = 1)

        KeysBit2 = KeysBit2 \ 2
        罸 = (KeysBit2 Mod 2 = 1)

        KeysBit2 = KeysBit2 \ 2
        膊 = (KeysBit2 Mod 2 = 1)

        ' Two halvings in a row: bit 29 is passed over and 肬 takes bit 30.
        KeysBit2 = KeysBit2 \ 2
        KeysBit2 = KeysBit2 \ 2
        肬 = (KeysBit2 Mod 2 = 1)

        ' 纃 copies 們 and 缸 mirrors 逹 as 1 or 0.
        If 們 Then
            Me.纃 = True
        Else
            Me.纃 = False
        End If
        If 逹 Then
            Me.缸 = 1
        Else
            Me.缸 = 0
        End If

    End Sub

    ''' <summary>
    ''' Appending rows to the first block is reported as impossible in Mode 3 and otherwise follows
    ''' DeAppendable.
    ''' </summary>
    Friend Function 竝() As Boolean
        If Me.Mode = 3 Then Return False

        Return DeAppendable
    End Function

    Friend Function 穃() As Boolean
        If Me.Mode = 3 Then Return False

        Return EDeAppendable
    End Function

    ''' <summary>
    ''' Returns 1 when the first block exists and either 蓆 is non-negative or appending is not
    ''' allowed, else 0. The walkers subtract this from LastDe, so with 1 the row at LastDe counts
    ''' as past the end: with LastDe 4 only data rows 0 to 3 can take the cursor.
    ''' </summary>
    Friend Function 秕() As Integer
        If BodyN > 0 Then
            If Me.蓆 >= 0 OrElse Me.竝() = False Then Return 1
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Second-block counterpart of 秕, subtracted from LastEDe by the walkers.
    ''' </summary>
    Friend Function 祟() As Integer
        If EBodyN > 0 Then
            If Me.葆 >= 0 OrElse Me.穃() = False Then
                Return 1
            End If
        End If
        Return 0
    End Function

    ' *** Cursor New Synchronization ***

    Friend Overrides Sub 幢(ByVal CursorHold As Boolean)
        ' Runs jg only when character 46 of ba is "L", between nz(147) and 慢(147); WorkBool gets
        ' its answer, False if jg throws, and True when the hook is not selected.
        If DOPL.君(ba, 46) = "L"c Then
            Try
                Me.nz(147)
                WorkBool = Me.jg(CursorHold)
            Catch ex As Exception
                Me.k1(147, ex)
                WorkBool = False
            End Try
            Me.慢(147)
        Else
            WorkBool = True
        End If
    End Sub

    Friend Overrides Sub 澎()
        ' Same pattern as 幢 for gb, selected by character 43 of ba and numbered 144.
        If DOPL.君(ba, 43) = "L"c Then
            Try
                Me.nz(144)
                WorkBool = Me.gb()
            Catch ex As Exception
                Me.k1(144, ex)
                WorkBool = False
            End Try
            Me.慢(144)
        Else
            WorkBool = True
        End If
    End Sub

    ''' <summary>
    ''' Wraps ka between 柚(210) and 慢(210); a throwing hook is reported with code 210 and counts as
    ''' False.
    ''' </summary>
    Friend Function 硼(ByVal KeyCode As Char, ByVal ShiftState As Short) As Boolean
        Dim ret As Boolean
        Try
            Me.柚(210)
            ret = Me.ka(KeyCode, ShiftState)
        Catch ex As Exception
            Me.k1(210, ex)
            ret = False
        End Try
        Me.慢(210)
        Return ret
    End Function

    ''' <summary>
    ''' A throwing kg is reported with code 211, answered as Ok and clears 吽.
    ''' </summary>
    Friend Overrides Function 猾(ByVal Owner As IWin32Window, ByVal sMSG As String, ByVal MsgStyle As MsgBoxStyle, ByVal Title As String) As MsgBoxResult
        Dim ret As MsgBoxResult
        Try
            Me.柚(211)
            ret = Me.kg(Owner, sMSG, MsgStyle, Title)
        Catch ex As Exception
            Me.k1(211, ex)
            ret = MsgBoxResult.Ok
            Me.吽 = False
        End Try
        Me.慢(211)
        Return ret
    End Function

    ' *** DoFunc ***

    Friend Overrides Function 嶂(ByVal FuncName As String) As Boolean
        肱 = -1
        ' kc's answer is returned, False if it throws.
        Dim ret As Boolean
        Try
            Me.柚(212)
            ret = Me.kc(FuncName)
        Catch ex As Exception
            Me.k1(212, ex)
            ret = False
        End Try
        Me.慢(212)
        Return ret
    End Function

    ''' <summary>
    ''' g5 runs only when character 34 of ba is "L" and is closed with 命(135); a throw gives False,
    ''' an unselected hook True.
    ''' </summary>
    Friend Sub 矍()
        If DOPL.君(ba, 34) = "L"c Then
            Try
                Me.nz(135)
                WorkBool = Me.g5()
            Catch ex As Exception
                Me.k1(135, ex)
                WorkBool = False
            End Try
            Me.命(135)
        Else
            WorkBool = True
        End If
    End Sub

    ''' <summary>
    ''' Same as 矍 for g6, character 33 and code 134.
    ''' </summary>
    Friend Sub 睿()
        If DOPL.君(ba, 33) = "L"c Then
            Try
                Me.nz(134)
                WorkBool = Me.g6()
            Catch ex As Exception
                Me.k1(134, ex)
                WorkBool = False
            End Try
            Me.命(134)
        Else
            WorkBool = True
        End If
    End Sub

    ''' <summary>
    ''' Unlike 矍 and 睿, the answer is False both when g9 throws and when character 25 of ba is not
    ''' "L".
    ''' </summary>
    Friend Sub 眇()
        If DOPL.君(ba, 25) = "L"c Then
            Try
                Me.nz(126)
                WorkBool = Me.g9()
            Catch ex As Exception
                Me.k1(126, ex)
                WorkBool = False
            End Try
            Me.命(126)
        Else
            WorkBool = False
        End If
    End Sub

    ''' <summary>
    ''' Runs iu(3) when 兔 is set, else iu(2), with 嗄 raised during the call. Px must come back
    ''' unchanged: a different value throws 6150 inside the Try, so it is reported through k1 with
    ''' code 202 just like a hook failure.
    ''' </summary>
    Friend Sub 鯱()

        Try
            Me.柚(202)
            Dim OrgPx As Integer = Me.Px
            Me.嗄 = True
            If Me.兔 Then Me.iu(3) Else Me.iu(2)
            Me.嗄 = False
            If Me.Px <> OrgPx Then
                Throw New WorkFrameException("6150,DerivedPx")
            End If
        Catch ex As Exception
            Me.k1(202, ex)
        End Try
        Me.慢(202)

    End Sub

    ''' <summary>
    ''' Same check as 鯱 with DerivedByInitVal also raised and iu(3) always used; a moved Px reports
    ''' 6160.
    ''' </summary>
    Friend Sub 闕()

        Try
            Me.柚(202)
            Dim OrgPx As Integer = Me.Px
            Me.DerivedByInitVal = True
            Me.嗄 = True
            Me.iu(3)
            Me.嗄 = False
            Me.DerivedByInitVal = False
            If Me.Px <> OrgPx Then
                Throw New WorkFrameException("6160,DerivedPx")
            End If
        Catch ex As Exception
            Me.k1(202, ex)
        End Try
        Me.慢(202)

    End Sub

    ' *** Funcs for VB_Source ***

    Friend Sub 鑪(ByVal FuncName As String)
        ' Passes ComLib.胛(FuncName) to 弥, then calls km with the upper-cased name; failures use
        ' code 109 and no closing call follows.
        Try
            Me.弥(ComLib.胛(FuncName))
            Me.km(FuncName.ToUpper())
        Catch ex As Exception
            Me.k1(109, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as 鑪 with the fixed label "Some*MenuItem" and ko.
    ''' </summary>
    Friend Sub 鐓(ByVal We_mi As MenuItem)
        Try
            Me.弥("Some*MenuItem")
            Me.ko(We_mi)
        Catch ex As Exception
            Me.k1(109, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The function name doubles as its result and is set False first, so a throw from 弥 or kp
    ''' leaves False.
    ''' </summary>
    Friend Function 鎬(ByVal HColor As Integer, ByVal PFKey As Integer) As Boolean
        鎬 = False
        Try
            Me.弥("Some*FuncKey")
            鎬 = Me.kp(HColor, PFKey)
        Catch ex As Exception
            Me.k1(109, ex)
        End Try
    End Function

    ''' <summary>
    ''' A throwing it(ArgQ) is reported with code 17 and WorkBool becomes True.
    ''' </summary>
    Friend Overrides Sub 熄(ByVal ArgQ As Integer)
        Try
            Me.柚(17)
            WorkBool = Me.it(ArgQ)
        Catch ex As Exception
            Me.k1(17, ex)
            WorkBool = True
        End Try
    End Sub

    ' *** Data Transfer ***
    Friend Sub 皴()
        ' WorkBool gets i5's answer, False if it throws.
        Try
            Me.柚(20)
            WorkBool = Me.i5()
        Catch ex As Exception
            Me.k1(20, ex)
            WorkBool = False
        End Try
    End Sub

    ''' <summary>
    ''' gg runs between nz(106) and 命(106); a throw gives True.
    ''' </summary>
    Friend Function 癬() As Boolean
        Dim ret As Boolean
        Try
            Me.nz(106)
            ret = Me.gg()
        Catch ex As Exception
            Me.k1(106, ex)
            ret = True
        End Try
        Me.命(106)
        Return ret
    End Function

    ''' <summary>
    ''' 模 is noted before ij runs: if it is unchanged afterwards the call is closed with 慢(6),
    ''' otherwise with 命(6). A throw returns Nothing.
    ''' </summary>
    Friend Function 瘢() As Object
        Dim ret As Object
        Dim FailureA As Integer = Me.模
        Try
            Me.柚(6)
            ret = Me.ij()
        Catch ex As Exception
            Me.k1(6, ex)
            ret = Nothing
        End Try
        If FailureA = Me.模 Then
            Me.慢(6)
        Else
            Me.命(6)
        End If
        Return ret
    End Function

    ' *** User Defined Function Execute By Local ***
    Friend Overrides Sub 瀰()
        ' gk runs when character 31 of ba is "L"; both a throw and an unselected hook give True.
        If DOPL.君(ba, 31) = "L"c Then
            Try
                Me.nz(132)
                WorkBool = Me.gk()
            Catch ex As Exception
                Me.k1(132, ex)
                WorkBool = True
            End Try
            Me.慢(132)
        Else
            WorkBool = True
        End If
    End Sub

    ' *** Scan ***
    Friend Sub 疥(ByVal CharCode As Integer, ByVal ShiftState As Char)
        ' Runs only when b5 holds "F" at Qx.
        If DOPL.君(b5, Qx) = "F"c Then
            Try
                Me.柚(22)
                ' Moves a negative code into the unsigned 16-bit range: -1 becomes 65535 and
                ' -32768 becomes 32768.
                If CharCode < 0 Then CharCode += 65536
                Me.i6(CharCode, ShiftState)
            Catch ex As Exception
                Me.k1(22, ex)
            End Try
            Me.命(22)
        End If
    End Sub

    ''' <summary>
    ''' i7 always runs first; g3 follows only when character 32 of ba is "L". The hooks are reported
    ''' separately (21 and 133), so a throw from i7 does not stop g3.
    ''' </summary>
    Friend Sub 畩(ByVal e As KeyEventArgs)
        Try
            Me.柚(21)
            Me.i7(e)
        Catch ex As Exception
            Me.k1(21, ex)
        End Try
        Me.命(21)

        If DOPL.君(ba, 32) = "L"c Then
            Try
                Me.nz(133)
                Me.g3(e)
            Catch ex As Exception
                Me.k1(133, ex)
            End Try
            Me.命(133)
        Else
            WorkBool = True
        End If
    End Sub

    ' *** Menu Controlling ***
    Friend Function 甌(ByVal Mode As Integer) As Integer
        ' Runs i8 for 寫's redirect; a throw returns -2, which makes 寫 abandon the move.
        Dim ret As Integer
        Try
            Me.柚(15)
            ret = Me.i8(Mode)

        Catch ex As Exception
            Me.k1(15, ex)
            ret = -2

        End Try
        Me.命(15)
        Return ret
    End Function

    ''' <summary>
    ''' When character 0 of ba is "L", g4 runs wrapped with True on failure; otherwise g4 is called
    ''' directly, outside any Try. When character 0 of bb is "L", i9 then runs and its answer
    ''' replaces g4's in WorkBool.
    ''' </summary>
    Friend Sub 瑙()
        If DOPL.君(ba, 0) = "L"c Then
            Try
                Me.nz(101)
                WorkBool = Me.g4()
            Catch ex As Exception
                Me.k1(101, ex)
                WorkBool = True
            End Try
            Me.命(101)
        Else
            WorkBool = Me.g4()
        End If

        If DOPL.君(bb, 0) = "L"c Then
            Try
                Me.柚(1)
                WorkBool = Me.i9()
            Catch ex As Exception
                Me.k1(1, ex)
                WorkBool = True
            End Try
            Me.命(1)
        End If
    End Sub

    ''' <summary>
    ''' A throwing ix yields ItemBase.PROMPT_NoValue.
    ''' </summary>
    Friend Overrides Function 燹() As String
        Dim ret As String
        Try
            Me.柚(4)
            ret = Me.ix()
        Catch ex As Exception
            Me.k1(4, ex)
            ret = ItemBase.PROMPT_NoValue
        End Try
        Me.慢(4)
        Return ret
    End Function

    ''' <summary>
    ''' j2 runs between 柚(7) and 慢(7); a throw is only reported.
    ''' </summary>
    Friend Overrides Sub 牘()
        Try
            Me.柚(7)
            Me.j2()
        Catch ex As Exception
            Me.k1(7, ex)
        End Try
        Me.慢(7)
    End Sub

    ' === Selector ===
    Friend Sub 珎()
        ' Runs only when bw holds "R" at Qx, with 嚶 raised while i3 receives CheckCode and 埔; a
        ' throw gives True.
        If DOPL.君(bw, Qx) = "R"c Then
            Try
                Me.柚(39)
                Me.嚶 = True
                WorkBool = Me.i3(CheckCode, Me.埔)
                Me.嚶 = False
            Catch ex As Exception
                Me.k1(39, ex)
                WorkBool = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' iz receives only flag; a throw returns Nothing.
    ''' </summary>
    Friend Overrides Function 狒(ByVal ArgPx As Integer, ByVal flag As Integer) As String
        Dim ret As String
        Try
            Me.柚(16)
            ret = Me.iz(flag)
        Catch ex As Exception
            Me.k1(16, ex)
            ret = Nothing
        End Try
        Me.慢(16)
        Return ret
    End Function

    ' *** Clear ***

    Friend Overrides Sub 濱()
        ' j3 runs between 柚(5) and 命(5); a throw is only reported.
        Try
            Me.柚(5)
            Me.j3()
        Catch ex As Exception
            Me.k1(5, ex)
        End Try
        Me.命(5)
    End Sub

    ''' <summary>
    ''' Returns ia's answer only when b3 holds "s" at Qx; any other character, and a throw, give
    ''' False.
    ''' </summary>
    Friend Function 猩() As Boolean
        Dim ret As Boolean = False
        Select Case DOPL.君(b3, Qx)
            Case "s"c
                Try
                    Me.柚(3)
                    ret = ia()
                Catch ex As Exception
                    Me.k1(3, ex)
                    ret = False
                End Try
                Me.慢(3)
        End Select
        Return ret
    End Function

    ' *** Cursor New Synchronization  ***

    Friend Sub 狄()
        ' Keeps calling ki while gd returns True and stores each result in 洪; the loop ends only
        ' when gd returns False or something throws, which is reported with code 122.
        Try
            Me.nz(122)

            Do While gd()
                Me.洪 = Me.ki()
            Loop

        Catch ex As Exception
            Me.k1(122, ex)
        End Try
        Me.命(122)
    End Sub

    ' *** Cursor Setting ***
    Public Sub SetCursor(ByVal pm_Cursor As Integer)

        ' Does nothing when 們 is set and FormPlatform.髱(myForm) is False; the overload and curset
        ' start with the same guard.
        If 們 AndAlso Not FormPlatform.髱(myForm) Then Return

        Select Case pm_Cursor
            ' With 猯 at -1 the current cursor is re-applied. Otherwise the type of item 猯 decides:
            ' types 82, 114 and 75 move back from Tx, and any other item is targeted directly, its
            ' block scrolled first when its row is out of view.
            Case CURSOR_IncompletePx
                If 猯 = -1 Then
                    CursorSetCurrent()
                Else
                    Dim typex As Short = nb(猯).TypeA
                    Select Case typex
                        Case 82, 114
                            CursorDirection = DIRECTION_Prev
                            WorkBool = Me.嫋(Me.Tx)
                        Case 75
                            CursorDirection = DIRECTION_Prev
                            WorkBool = Me.嫋(Me.Tx)
                        Case Else
                            Dim NewTx As Integer
                            ' When 徇 gives -1, the row (猯 - BodyPx) \ BodyV is brought into view
                            ' with 胥, or the matching row with 膂, and the Tx is recomputed; 猯 23
                            ' with BodyPx 3 and BodyV 5 gives row 4. A position in neither block
                            ' throws 95810.
                            NewTx = Me.徇(猯)
                            If NewTx >= 0 Then
                                Me.寫(NewTx)
                            ElseIf (BodyN > 0) AndAlso (猯 < EBodyPx) Then
                                Me.胥((猯 - BodyPx) \ BodyV, False)
                                Me.寫(Me.徇(猯))
                            ElseIf (EBodyN > 0) AndAlso (猯 >= EBodyPx) Then
                                Me.膂((猯 - EBodyPx) \ EBodyV, False)
                                Me.寫(Me.徇(猯))
                            Else
                                Throw New WorkFrameException("95810,SetCursor")
                            End If
                    End Select
                End If
            ' A negative Px or Tx sends -1 to 岶; types 82 and 114 move back from Tx, and any other
            ' type keeps Tx when 壤 accepts it or falls back to curset.
            Case CURSOR_CurrentPosition
                If Me.Px < 0 Then
                    Me.岶(-1)
                    Return
                End If
                Dim Pvb As ItemBase = Me.nb(Me.Px)
                If Me.Tx < 0 Then
                    Me.岶(-1)
                    Return
                End If
                Select Case Pvb.TypeA
                    Case 82, 114
                        CursorDirection = DIRECTION_Prev
                        WorkBool = Me.嫋(Me.Tx)
                    Case Else
                        CursorSetCurrent()
                End Select
            Case CURSOR_InitialPosition
                curset()
            Case 鍵
                Me.岶(-1)
            Case CURSOR_Next
                嬶(Tx)
            Case CURSOR_Prev
                嫋(Tx)
            Case CURSOR_ExTx
                Me.寫(Me.ExTx)
            Case 赧
                Me.寫(Me.紺)
            ' Consumes 模: the cursor goes to its control and 模 is reset to -1; with 模 already at
            ' -1 nothing happens.
            Case 跫
                If (Me.模) <> -1 Then
                    Me.寫(Me.徇(Me.模))
                    Me.模 = -1
                End If
            ' 言 and 賚 are accepted and do nothing.
            Case 言, 賚
            Case Else
                Throw New WorkFrameException("95820,SetCursor")
        End Select
    End Sub

    ''' <summary>
    ''' Moves from a given Tx; only CURSOR_Next and CURSOR_Prev are accepted and others throw 95830.
    ''' Returns False without moving when the 們/髱 guard applies.
    ''' </summary>
    Public Function SetCursor(ByVal pm_Cursor As Integer, ByVal pm_Tx As Integer) As Boolean
        If 們 AndAlso Not FormPlatform.髱(myForm) Then
            Return False
        End If

        Select Case pm_Cursor
            Case CURSOR_Next
                Return 嬶(pm_Tx)
            Case CURSOR_Prev
                Return 嫋(pm_Tx)
            Case Else
                Throw New WorkFrameException("95830,SetCursor")
        End Select
    End Function

    ' --- CursorSet ---
    Private Sub curset()

        ' Initial placement, used by SetCursor(CURSOR_InitialPosition) and by CursorSetCurrent
        ' when the current control cannot keep the cursor.
        If 們 AndAlso Not FormPlatform.髱(myForm) Then Return

        ' Direction resets to next and 巛 is cleared; in Mode 3 without 鈿, 岶 gets -1.
        Me.CursorDirection = DIRECTION_Next
        Me.巛 = False
        If Not Me.鈿 AndAlso Me.Mode = 3 Then
            Me.岶(-1)
            Return
        End If
        ' With no current control, 岶 gets 10000 unless the control from FormPlatform.箝 and 娑 lead
        ' to the same 籖 object, in which case 嬶 searches forward from -1.
        If Me.Tx < 0 Then
            If FormPlatform.箝(myForm) Is Nothing Then
                Me.岶(10000)
            Else
                If FormPlatform.籖(FormPlatform.箝(myForm)) IsNot FormPlatform.籖(Me.娑()) Then
                    Me.岶(10000)
                Else
                    WorkBool = Me.嬶(-1)
                End If
            End If
            Return
        End If

        ' With a current control, 嵜 picks the preferred item, and 10000 goes to 岶 when it finds
        ' none.
        If Not Me.嵜() Then
            Me.岶(10000)
        End If
    End Sub

    ''' <summary>
    ''' Finds the control that should get the cursor. When 們 is set, the first StatusC 2 item in
    ''' each block's used rows is scrolled into view first. Every Tx is then scanned in order for an
    ''' item with StatusC 2 to 5 and TypeA 67, 73, 75 or 86 that 溌(Mode) and FormSuper.様 accept;
    ''' StatusC 2 beats the first such candidate.
    ''' </summary>
    Friend Function 嵜() As Boolean
        ' 1000 marks that no first-block row was found; the second-block pass compares its row
        ' against it.
        Dim P As Integer = 1000
        Dim ArgPx As Integer, Counter As Integer

        If 們 AndAlso Me.BodyN > 0 Then
            ' Covers rows 0 to LastDe - 1: BodyPx 3, BodyV 5 and LastDe 4 scan positions 3 to 22.
            For ArgPx = Me.BodyPx To Me.BodyPx + Me.BodyV * Me.LastDe - 1
                If Me.nb(ArgPx).StatusC = 2 Then
                    P = (ArgPx - Me.BodyPx) \ Me.BodyV
                    ' The row is scrolled to when it is beyond MaxDspC or above TopDe.
                    If P > Me.MaxDspC Then
                        Me.胥(P, False)
                    ElseIf P < Me.TopDe Then
                        Me.胥(P, False)
                    End If
                    Exit For
                End If
            Next
        End If

        If 們 AndAlso Me.EBodyN > 0 Then
            For ArgPx = Me.EBodyPx To Me.EBodyPx + Me.EBodyV * Me.LastEDe - 1
                If Me.nb(ArgPx).StatusC = 2 Then
                    Dim EDeNum As Integer = (ArgPx - Me.EBodyPx) \ Me.EBodyV
                    ' With 逹 set the second block is scrolled with 胥, the first block's scroller,
                    ' and a row number not less than P ends the pass without scrolling.
                    If Me.逹 Then
                        If EDeNum >= P Then
                            Exit For
                        ElseIf EDeNum > Me.MaxEDspC OrElse P <> 1000 Then
                            Me.胥(EDeNum, False)
                        ElseIf EDeNum < Me.TopDe Then
                            Me.胥(EDeNum, False)
                        End If
                    Else
                        If EDeNum > Me.MaxEDspC Then
                            Me.膂(EDeNum, False)
                        ElseIf EDeNum < Me.TopEDe Then
                            Me.膂(EDeNum, False)
                        End If
                    End If
                    Exit For
                End If
            Next
        End If

        Dim Statefound As Boolean = False
        Dim CursorFound As Integer = -1
        For Counter = 0 To Me.ControlsC - 1
            ArgPx = Me.謐(Counter)
            Dim IA As ItemBase = Me.nb(ArgPx)
            ' When 們 is set and DOPL.謹(流) is "1", items outside ActiveBlockNo are skipped.
            If 們 AndAlso DOPL.謹(流) = "1"c AndAlso IA.餓 <> Me.ActiveBlockNo Then
                Continue For
            End If

            If IA.StatusC >= 2 AndAlso IA.StatusC <= 5 Then
                Select Case IA.TypeA
                    Case 67, 73, 75, 86
                    Case Else
                        Continue For
                End Select
                If IA.溌(Me.Mode) AndAlso FormSuper.様(IA.餓, Me.ActiveBlockNo) Then
                    ' Priority in this mode: the first StatusC 2 item whose 含 is not 2 is taken at
                    ' once; failing that the first StatusC 2 item with 含 2, failing that the first
                    ' candidate. Candidates at Tx 4 (StatusC 3), 7 (StatusC 2, 含 2) and 9 (StatusC
                    ' 2, 含 1) end at 9; without 9 they end at 7.
                    If 們 AndAlso DOPL.謹(流) = "1"c Then
                        If (IA.StatusC < 1) OrElse (IA.StatusC >= 6) Then
                            If IA.StatusC <> IA.含 Then
                                Throw New WorkFrameException("55,StatusF")
                            End If
                        End If
                        If (IA.StatusC = 2) AndAlso (IA.含 <> 2) Then
                            Me.寫(Counter)
                            Return True
                        End If
                        If Not Statefound AndAlso IA.StatusC = 2 AndAlso _
                            IA.含 = 2 Then
                            Statefound = True
                            CursorFound = Counter
                        ElseIf Not Statefound AndAlso CursorFound = -1 Then
                            CursorFound = Counter
                        End If
                    Else
                        ' Otherwise the first StatusC 2 item is taken at once, else the first
                        ' candidate in Tx order.
                        If IA.StatusC = 2 Then
                            Me.寫(Counter)
                            Return True
                        End If
                        If CursorFound = -1 Then
                            CursorFound = Counter
                        End If
                    End If
                End If
            End If
        Next

        If CursorFound >= 0 Then
            Me.寫(CursorFound)
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Keeps the current control when it is in range and 壤 accepts it, else places the cursor
    ''' afresh through curset; does nothing while CursorSet is True.
    ''' </summary>
    Private Sub CursorSetCurrent()
        If CursorSet Then Return

        If Tx >= 0 AndAlso Tx < ControlsC AndAlso Me.壤(Tx) Then
            Me.岶(Tx)
        Else
            curset()
        End If
    End Sub

    ''' <summary>
    ''' Final step for outcomes that do not move to a new Tx: forwards TxA to 媽 unless CursorSet is
    ''' True. For -1 outside Mode 3, when 箝(myForm) and 娑 lead to the same 籖 object,
    ''' ActivatedCursorPosition is reset first.
    ''' </summary>
    Friend Sub 岶(ByVal TxA As Integer)
        If Me.CursorSet Then Return
        If FormPlatform.箝(myForm) IsNot Nothing Then
            If FormPlatform.籖(FormPlatform.箝(myForm)) Is FormPlatform.籖(Me.娑()) Then
                If TxA = -1 AndAlso Me.Mode <> 3 Then Me.ActivatedCursorPosition = -1
            End If
        End If
        Me.媽(TxA)
    End Sub

    ''' <summary>
    ''' Candidate test used by every walker: TxA -2 always passes, item types 79, 82 and 114 never
    ''' do, and every other type, 75 included, passes exactly when 壤(TxA) returns True.
    ''' </summary>
    Friend Function 屎(ByVal ieped As Integer, ByVal TxA As Integer) As Boolean
        If TxA = -2 Then Return True
        If (ieped = 79) OrElse _
           (ieped = 82) OrElse _
           (ieped = 114) Then
            Return False
        ElseIf ieped = 75 Then
            If Me.壤(TxA) Then
                Return True
            Else
                Return False
            End If
        ElseIf Me.壤(TxA) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Reports whether any item enterable by 販(Mode) lies after StartTx. The first pass steps
    ''' iDirect positions at a time up to TailPx (1 for every item, BodyV or EBodyV to look straight
    ''' down a column); the second walks the tail one by one. Types 82 and 114 are passed over, and
    ''' a type 75 item answers with 壤(StartTx), not its own Tx. Callers pass a positive iDirect (1,
    ''' BodyV or EBodyV).
    ''' </summary>
    Private Function LastValidCursor(ByVal StartTx As Integer, ByVal iDirect As Integer) As Boolean
        Dim curp As Integer
        ' -1 means search from the first position; StartTx becomes 0 so the later 壤 and tail tests
        ' use a valid Tx.
        If StartTx = -1 Then
            StartTx = 0
            curp = 0
        Else
            curp = 謐(StartTx) + iDirect
        End If
        While curp < TailPx
            Dim IA As ItemBase = nb(curp)
            If IA.販(Me.Mode) Then
                If (IA.TypeA = 82) OrElse (IA.TypeA = 114) Then
                ElseIf IA.TypeA = 75 Then
                    If Me.壤(StartTx) Then Return True
                Else
                    Return True
                End If
            End If
            curp += iDirect
        End While
        ' A start before the tail scans the whole tail; a start inside the tail resumes just after
        ' its own position.
        If StartTx < TailTx Then
            curp = TailPx
        Else
            curp = 謐(StartTx) + 1
        End If
        While curp < PrpC
            Dim IA As ItemBase = nb(curp)
            If IA.販(Me.Mode) Then
                If (IA.TypeA = 82) OrElse (IA.TypeA = 114) Then
                ElseIf IA.TypeA = 75 Then
                    If Me.壤(StartTx) Then Return True
                    ' In the tail a type 75 item ends the search either way.
                    Return False
                Else
                    Return True
                End If
            End If
            curp += 1
        End While
        Return False
    End Function

    ''' <summary>
    ''' Returns the position of the first item from StartTx in direction iDirect that could take the
    ''' cursor, or PrpC forward and -1 backward when there is none. The walkers keep it in ByPassed
    ''' and compare it with BodyPx, EBodyPx or TailPx to learn whether a block still holds a
    ''' candidate. Types 79, 82 and 114 are passed over, type 75 counts when 壤(StartTx) is True, and
    ''' others when 販(Mode) holds and, with 們 set, the item is in ActiveBlockNo.
    ''' </summary>
    Private Function isvalidcursor(ByVal StartTx As Integer, ByVal iDirect As Integer) As Integer
        Dim CurPx As Integer
        If iDirect >= 0 Then
            ' A StartTx at or past ControlsC gives PrpC without scanning.
            If StartTx < ControlsC Then
                ' A negative start scans from position 0; iDirect 0 examines only 謐(StartTx)
                ' itself.
                If StartTx < 0 Then CurPx = 0 Else CurPx = 謐(StartTx) + iDirect
                While CurPx < PrpC
                    Dim IA As ItemBase = nb(CurPx)
                    If (IA.TypeA = 79) OrElse (IA.TypeA = 82) OrElse _
                       (IA.TypeA = 114) Then
                    ElseIf IA.TypeA = 75 Then
                        If Me.壤(StartTx) Then Return CurPx
                    ElseIf IA.販(Me.Mode) Then
                        If 們 Then
                            If IA.餓 = Me.ActiveBlockNo Then Return CurPx
                        Else
                            Return CurPx
                        End If
                    End If

                    CurPx += iDirect
                    If iDirect = 0 Then Exit While
                End While
            End If
            Return PrpC
        Else
            ' Backward: a negative StartTx gives -1, and one at or past ControlsC starts from the
            ' last position, PrpC - 1.
            If StartTx >= 0 Then
                If StartTx < ControlsC Then
                    CurPx = 謐(StartTx) + iDirect
                Else
                    CurPx = PrpC - 1
                End If
                While CurPx >= 0
                    Dim IA As ItemBase = nb(CurPx)
                    If (IA.TypeA = 79) OrElse (IA.TypeA = 82) OrElse _
                       (IA.TypeA = 114) Then
                    ElseIf IA.TypeA = 75 Then
                        If Me.壤(StartTx) Then Return CurPx
                    ElseIf IA.販(Me.Mode) Then
                        If 們 Then
                            If IA.餓 = Me.ActiveBlockNo Then Return CurPx
                        Else
                            Return CurPx
                        End If
                    End If
                    CurPx += iDirect
                End While
            End If
            Return -1
        End If
    End Function

    ' --- for all ---
    Friend Sub 寫(ByVal TxA As Integer)
        ' Moves the cursor to TxA or to a redirect target after checking that the target is in
        ' range, on a used row, enterable by 販(Mode) and accepted by 壤; a failed row or item check
        ' puts TxA back as the target.
        Dim PasTx As Integer
        Dim z As Integer

        ' *** Multi-Windowing Case ***
        Dim TxT As Integer
        ' Unless 牆 asks to skip it, a current control whose item has "n" in b6 lets 甌 (hook i8)
        ' choose the target.
        If Me.牆 Then
            TxT = TxA
        Else
            If Me.Tx >= 0 AndAlso Me.Tx < Me.ControlsC Then
                Dim wChar As Char = DOPL.君(Me.b6, Me.有(Me.謐(Me.Tx)))
                If wChar = "n"c Then
                    TxT = Me.甌(Me.Tx)
                Else
                    TxT = TxA
                End If
            Else
                TxT = TxA
            End If
        End If
        ' The skip lasts one call.
        Me.牆 = False

        ' -2 cancels the move and -1 keeps TxA.
        If TxT = -2 Then Return
        If TxT = -1 Then
            TxT = TxA
        End If
        ' A target outside 0 to ControlsC - 1 goes to 岶 as -1.
        If TxT < 0 OrElse TxT >= ControlsC Then
            Me.岶(-1)
            Return
        End If

        ' --- CursorSet 位置補正 ---
        PasTx = Me.謐(TxT)
        ' Head and tail targets need no row check. In a block the data row z includes the scroll
        ' offset, and a row past LastDe restores TxA: BodyPx 3, BodyV 5 and PasTx 28 give z 5,
        ' beyond a LastDe of 4.
        If PasTx < BodyPx Then
        ElseIf PasTx < EBodyPx Then
            z = (PasTx - BodyPx) \ BodyV
            If z > LastDe Then
                TxT = TxA
            End If
        ElseIf PasTx < TailPx Then
            z = (PasTx - EBodyPx) \ EBodyV
            If z > LastEDe Then
                TxT = TxA
            End If
        End If

        ' The item at PasTx must be enterable in the current Mode and 壤 must accept TxT.
        If Not Me.nb(PasTx).販(Me.Mode) Then
            TxT = TxA
        Else
            If Not Me.壤(TxT) Then
                TxT = TxA
            End If
        End If

        ' Staying on the current control only re-applies it through 岶; a change calls
        ' FormPlatform.詩 on 娑() with False, then, unless CursorSet is True, records the target in
        ' 嶇 and passes it to 夲.
        If TxT = Me.Tx Then
            Me.岶(TxT)
        Else
            FormPlatform.詩(Me.娑(), False)
            If Not CursorSet Then
                Me.嶇 = TxT
                Me.夲(TxT)
            End If
        End If
    End Sub

    ' ========================================
    ' --- CursorNext ---
    ' ========================================

    Friend Function 嬶(ByVal StartTx As Integer) As Boolean  ' -1 for New

        餅("CursorNext")

        ' Forward walk to the next control that passes 屎, starting after StartTx. Each round
        ' advances one Tx; at 込 or 克 it scrolls the block one row and retries the bottom row, and
        ' it leaves a block for the next region once the data row passes LastDe minus 秕, or
        ' LastEDe minus 祟. Returns False when nothing enterable lies ahead.
        Dim m_Checking As Integer
        Dim ArbBodyLastDe As Integer = 秕()
        Dim ByPassed As Integer
        Dim ArbEBodyLastDe As Integer = 祟()

        ' In Mode 3 without 鈿 the move becomes 岶(10000) and is reported as done.
        If Not Me.鈿 AndAlso Me.Mode = 3 Then
            Me.岶(10000)
            Return True
        End If

        m_Checking = StartTx
        ' With any block present, LastValidCursor ends the search early when nothing enterable
        ' lies after StartTx.
        If Me.BodyN > 0 OrElse Me.EBodyN > 0 Then
            If Not Me.LastValidCursor(m_Checking, 1) Then
                Return False
            End If
        End If
        ByPassed = 0
        ' ByPassed holds the first candidate position ahead unless 廴 turns the look-ahead off; it
        ' is refreshed on reaching each block's first Tx.
        If Not Me.廴 Then ByPassed = Me.isvalidcursor(m_Checking, 1)
        Do While m_Checking < Me.ControlsC
            ' Without blocks this is the only advance per round.
            If Me.BodyN = 0 AndAlso Me.EBodyN = 0 Then m_Checking += 1
            ' --- Body ---
            If Me.BodyN > 0 Then
                m_Checking += 1
                ' Chunking when 潼 is 6: at each row start after the first, the walk skips to the
                ' next chunk. BodyN 4, MaxDspC 5 and 材 2 give (4 * 6) \ 3 = 8, so landing on
                ' BodyTx + 4 adds 4 more and continues at BodyTx + 8. A jump past EBodyTx returns
                ' True without moving.
                If (Me.材 > 0) AndAlso (((m_Checking - Me.BodyTx) Mod Me.BodyN) = 0) AndAlso _
                    (m_Checking > Me.BodyTx) AndAlso (Me.潼 = 6) Then
                    If m_Checking + ((Me.BodyN * (Me.MaxDspC + 1)) \ (Me.材 + 1)) > Me.EBodyTx Then Return True
                    m_Checking += ((Me.BodyN * (Me.MaxDspC + 1)) \ (Me.材 + 1)) - Me.BodyN
                End If
                If Not Me.廴 AndAlso (m_Checking = Me.BodyTx) Then ByPassed = Me.isvalidcursor(m_Checking, 1)
                ' Scrolls only when a candidate still lies in the block (or 廴 is set) and TopDe is
                ' below MaxDe - MaxDspC. If the next row would pass the data limit the walk goes
                ' to EBodyTx; otherwise 胥 scrolls one row and m_Checking drops back BodyN to the
                ' first control of the bottom row, which now shows the next data row. A scroll
                ' that leaves TopDe unchanged exits the block.
                If m_Checking = Me.込 Then ' End-Of-Col
                    If Me.廴 OrElse ByPassed < Me.EBodyPx Then
                        If Me.TopDe < Me.MaxDe - Me.MaxDspC Then
                            If (m_Checking - Me.BodyTx) \ Me.BodyN + Me.TopDe > Me.LastDe - ArbBodyLastDe Then
                                m_Checking = Me.EBodyTx
                            Else
                                Dim buf As Integer = Me.TopDe
                                Me.胥(Me.TopDe + 1, False)
                                If Me.TopDe = buf + 1 Then
                                    m_Checking -= Me.BodyN
                                Else
                                    m_Checking = Me.EBodyTx
                                End If
                            End If
                        End If
                    End If
                End If
                ' Any first-block Tx on a data row past LastDe minus ArbBodyLastDe sends the walk
                ' to EBodyTx.
                If m_Checking >= Me.BodyTx AndAlso m_Checking < Me.EBodyTx Then
                    If (m_Checking - Me.BodyTx) \ Me.BodyN + Me.TopDe > Me.LastDe - ArbBodyLastDe Then
                        m_Checking = Me.EBodyTx
                    End If
                End If
            End If

            If Me.EBodyN > 0 Then
                ' When the first block exists it has already advanced m_Checking this round.
                If Me.BodyN = 0 Then m_Checking += 1
                ' Same chunking with 歳 for the second block; a jump past TailTx returns True
                ' without moving.
                If (Me.歳 > 0) AndAlso (((m_Checking - Me.EBodyTx) Mod Me.EBodyN) = 0) AndAlso _
                    (m_Checking > Me.EBodyTx) AndAlso (Me.潼 = 6) Then
                    If m_Checking + ((Me.EBodyN * (Me.MaxEDspC + 1)) \ (Me.歳 + 1)) > Me.TailTx Then Return True
                    m_Checking += ((Me.EBodyN * (Me.MaxEDspC + 1)) \ (Me.歳 + 1)) - Me.EBodyN
                End If
                If Not Me.廴 AndAlso (m_Checking = Me.EBodyTx) Then ByPassed = Me.isvalidcursor(m_Checking, 1)
                ' Mirrors the first block's scroll with 膂, TopEDe and MaxEDe - MaxEDspC, exiting
                ' to TailTx.
                If m_Checking = Me.克 Then ' End-Of-Col
                    If Me.廴 OrElse ByPassed < Me.TailPx Then
                        If Me.TopEDe < Me.MaxEDe - Me.MaxEDspC Then
                            If (m_Checking - Me.EBodyTx) \ Me.EBodyN + Me.TopEDe > Me.LastEDe - ArbEBodyLastDe Then
                                m_Checking = Me.TailTx
                            Else
                                Dim buf As Integer = Me.TopEDe
                                Me.膂(Me.TopEDe + 1, False)
                                If Me.TopEDe = buf + 1 Then
                                    m_Checking -= Me.EBodyN
                                Else
                                    m_Checking = Me.TailTx
                                End If
                            End If
                        End If
                    End If
                End If
                If m_Checking >= Me.EBodyTx AndAlso m_Checking < Me.TailTx Then
                    If (m_Checking - Me.EBodyTx) \ Me.EBodyN + Me.TopEDe > Me.LastEDe - ArbEBodyLastDe Then
                        m_Checking = Me.TailTx
                    End If
                End If
            End If
            ' m_Checking may have reached ControlsC by now, and 謐 throws for it, so the range is
            ' tested first.
            If m_Checking < Me.ControlsC AndAlso Me.屎(Me.nb(Me.謐(m_Checking)).TypeA, m_Checking) Then
                Me.寫(m_Checking)
                Return True
            End If
        Loop
        Return False
    End Function

    ' ========================================
    ' --- CursorPrev ---
    ' ========================================

    Friend Function 嫋(ByVal StartTx As Integer) As Boolean
        ' Backward walk to the previous control that passes 屎. Each round handles the second block
        ' before the first, and the first block's section adds back the second's step before
        ' taking its own, so a Tx outside both blocks moves back one per round. Entering a block
        ' from below starts at the first column of its lowest used row and scans each row left to
        ' right, moving and scrolling upward after each row, so the cursor lands on the leftmost
        ' enterable control of the lowest row.
        Dim m_Checking As Integer, ArbBodyLastDe As Integer = 秕(), _
            ByPassed As Integer, ArbEBodyLastDe As Integer = 祟()

        ' In Mode 3 without 鈿 the move becomes 岶(10000) and is reported as done.
        If Not Me.鈿 AndAlso Me.Mode = 3 Then
            Me.岶(10000)
            Return True
        End If

        m_Checking = StartTx
        ByPassed = 0
        ' Backward look-ahead: a ByPassed at or past EBodyPx or BodyPx tells the entry tests that
        ' the block holds a candidate.
        If Not Me.廴 Then ByPassed = Me.isvalidcursor(m_Checking, -1)
        Do While m_Checking >= 0
            ' Without blocks this is the only step back per round.
            If Me.BodyN = 0 AndAlso Me.EBodyN = 0 Then m_Checking -= 1

            ' --- EBODY ---
            If Me.EBodyN > 0 Then
                If m_Checking = Me.TailTx Then
                    If Me.廴 OrElse ByPassed >= Me.EBodyPx Then
                        ' Starts at the first column of the bottom displayed row, capped at the
                        ' last data row allowed: EBodyTx 20, EBodyN 3, LastEDe 2, ArbEBodyLastDe 0
                        ' and TopEDe 0 cap it at 26.
                        m_Checking = (Me.克 - Me.EBodyN)
                        Dim LimitTx As Integer = Me.EBodyTx + (Me.LastEDe - ArbEBodyLastDe - Me.TopEDe) * Me.EBodyN
                        If LimitTx < m_Checking Then m_Checking = LimitTx
                        If m_Checking >= Me.EBodyTx Then
                            Do
                                If 屎(Me.nb(Me.謐(m_Checking)).TypeA, m_Checking) Then
                                    Me.寫(m_Checking)
                                    Return True
                                Else
                                    m_Checking += 1
                                    ' Past the end of a row, subtracting two row widths lands on
                                    ' the start of the row above: with EBodyTx 20 and EBodyN 3, 28
                                    ' + 1 = 29 becomes 23.
                                    If (m_Checking - Me.EBodyTx) Mod Me.EBodyN = 0 Then m_Checking = m_Checking - (Me.EBodyN * 2)
                                    ' Above the top row the block scrolls up one row when TopEDe
                                    ' allows, and the scan stays on the top row.
                                    If m_Checking < Me.EBodyTx AndAlso Me.TopEDe > 0 Then
                                        Me.膂(Me.TopEDe - 1, False)
                                        m_Checking += Me.EBodyN
                                    End If
                                    If m_Checking < Me.EBodyTx Then Exit Do
                                End If
                            Loop
                        End If
                        ' With no match the walk continues from 込 - 1, the last displayed control
                        ' of the first block, skipping the chunk step below.
                        m_Checking = Me.込 - 1
                        GoTo EBodyLabel
                    End If
                End If
                ' Backward chunking with 歳; a jump before EBodyTx returns True without moving, and
                ' 潼 is not consulted here.
                If Me.歳 > 0 AndAlso (m_Checking - Me.EBodyTx) Mod Me.EBodyN = 0 AndAlso (m_Checking >= Me.EBodyTx) Then
                    If m_Checking - (Me.EBodyN * (Me.MaxEDspC + 1)) \ (Me.歳 + 1) < Me.EBodyTx Then Return True
                    m_Checking += Me.EBodyN - ((Me.EBodyN * (Me.MaxEDspC + 1)) \ (Me.歳 + 1))
                End If
                m_Checking -= 1
EBodyLabel:
                ' Stepping above the second block's top row scrolls it up one row when it holds a
                ' candidate (or 廴 is set), leaving m_Checking on the last control of the top row.
                If m_Checking = Me.EBodyTx - 1 AndAlso Me.TopEDe > 0 Then
                    If (Me.廴 OrElse ByPassed >= Me.EBodyPx) Then
                        Me.膂(Me.TopEDe - 1, False)
                        m_Checking += Me.EBodyN
                    End If
                End If
            End If

            ' --- BODY ---
            If Me.BodyN > 0 Then
                ' Adds back the second block's step so this section takes its own.
                If Me.EBodyN > 0 Then m_Checking += 1
                ' Entering the first block from below works as for the second block, with 込,
                ' LastDe, 秕, TopDe and 胥.
                If m_Checking = Me.EBodyTx Then
                    If (Me.廴 OrElse ByPassed >= Me.BodyPx) Then
                        m_Checking = (Me.込 - Me.BodyN)
                        Dim LimitTx As Integer = Me.BodyTx + (Me.LastDe - ArbBodyLastDe - Me.TopDe) * Me.BodyN
                        If LimitTx < m_Checking Then
                            m_Checking = LimitTx
                        End If
                        If m_Checking >= Me.BodyTx Then
                            Do
                                If 屎(Me.nb(Me.謐(m_Checking)).TypeA, m_Checking) Then
                                    Me.寫(m_Checking)
                                    Return True
                                Else
                                    m_Checking += 1
                                    If (m_Checking - Me.BodyTx) Mod Me.BodyN = 0 Then
                                        m_Checking = m_Checking - (Me.BodyN * 2)
                                    End If
                                    If (m_Checking < Me.BodyTx) AndAlso (Me.TopDe > 0) Then
                                        Me.胥(Me.TopDe - 1, False)
                                        m_Checking += Me.BodyN
                                    End If
                                    If (m_Checking < Me.BodyTx) Then Exit Do
                                End If
                            Loop
                        End If
                        m_Checking = Me.BodyTx - 1
                        GoTo BodyLabel
                    End If
                End If
                If (Me.材 > 0) AndAlso ((m_Checking - Me.BodyTx) Mod Me.BodyN = 0) AndAlso (m_Checking >= Me.BodyTx) Then
                    If (m_Checking - ((Me.BodyN * (Me.MaxDspC + 1)) \ (Me.材 + 1))) < Me.BodyTx Then Return True
                    m_Checking += Me.BodyN - ((Me.BodyN * (Me.MaxDspC + 1)) \ (Me.材 + 1))
                End If
                m_Checking -= 1
BodyLabel:
                ' Stepping above the first block's top row scrolls it up one row when it holds a
                ' candidate, leaving m_Checking on the last control of the top row.
                If m_Checking = (Me.BodyTx - 1) AndAlso Me.TopDe > 0 Then
                    If (Me.廴 OrElse ByPassed >= Me.BodyPx) Then
                        Me.胥(Me.TopDe - 1, False)
                        m_Checking += Me.BodyN
                    End If
                End If
            End If
            ' m_Checking can fall below 0, and 謐 throws for it, so the range is tested first.
            If m_Checking >= 0 AndAlso 屎(Me.nb(Me.謐(m_Checking)).TypeA, m_Checking) Then
                Me.寫(m_Checking)
                Return True
            End If
        Loop
        Return False
    End Function

    ' === VbKeyUp ===
    Friend Function 娥() As Boolean
        ' Applies the pending action chosen by 潼 and reports whether it was handled. Codes 2 to 7
        ' pick first, last, up, down, next and previous, each with a fallback to the first or last
        ' control and 岶(-1) when both fail; these cases always return True.
        Dim gao As Boolean = True
        Select Case 潼
            Case 2
                If Not 嬶(-1) Then
                    Me.岶(-1)
                End If
                Return True
            Case 3
                If Not 嫋(ControlsC) Then
                    Me.岶(-1)
                End If
                Return True
            ' 幔 is raised only around the up or down attempt and its fallback.
            Case 4
                幔 = True
                If Not 塹(Tx) AndAlso Not 嬶(-1) Then
                    Me.岶(-1)
                End If
                幔 = False
                Return True
            Case 5
                幔 = True
                If Not 壥(Tx) AndAlso Not 嫋(ControlsC) Then
                    Me.岶(-1)
                End If
                幔 = False
                Return True
            Case 6
                If Not 嬶(Tx) AndAlso Not 嫋(ControlsC) Then
                    Me.岶(-1)
                End If
                Return True
            Case 7
                If Not 嫋(Tx) AndAlso Not 嬶(-1) Then
                    Me.岶(-1)
                End If
                Return True
            Case Else
                ' With 膊 set and 潼 equal to CURSOR_ExTx, the move in CursorDirection is tried
                ' first and the opposite one second. CursorDirection ends as the direction that
                ' worked or, when neither did, as the direction tried first (DIRECTION_Next for a
                ' mouse start), and the result is False.
                If Me.膊 AndAlso 潼 = CURSOR_ExTx Then
                    Select Case CursorDirection
                        Case DIRECTION_ByMouse, DIRECTION_Next
                            If 嬶(Tx) Then
                                CursorDirection = DIRECTION_Next
                                Return True
                            Else
                                CursorDirection = DIRECTION_Prev
                                If 嫋(Tx) Then
                                    CursorDirection = DIRECTION_Prev
                                    Return True
                                Else
                                    CursorDirection = DIRECTION_Next
                                    巛 = False
                                    Return False
                                End If
                            End If
                        Case DIRECTION_Prev
                            If 嫋(Tx) Then
                                CursorDirection = DIRECTION_Prev
                                Return True
                            Else
                                CursorDirection = DIRECTION_Next
                                巛 = False
                                If 嬶(Tx) Then
                                    CursorDirection = DIRECTION_Next
                                    巛 = False
                                    Return True
                                Else
                                    CursorDirection = DIRECTION_Prev
                                    Return False
                                End If
                            End If
                        Case DIRECTION_Down
                            If 壥(Tx) Then
                                CursorDirection = DIRECTION_Down
                                Return True
                            Else
                                CursorDirection = DIRECTION_Up
                                If 塹(Tx) Then
                                    CursorDirection = DIRECTION_Up
                                    Return True
                                Else
                                    CursorDirection = DIRECTION_Down
                                    Return False
                                End If
                            End If
                        Case DIRECTION_Up
                            If 塹(Tx) Then
                                CursorDirection = DIRECTION_Up
                                Return True
                            Else
                                CursorDirection = DIRECTION_Down
                                If 壥(Tx) Then
                                    CursorDirection = DIRECTION_Down
                                    Return True
                                Else
                                    CursorDirection = DIRECTION_Up
                                    Return False
                                End If
                            End If
                        Case Else
                            Throw New WorkFrameException("95290,CursorSetDelayed")
                    End Select
                End If

                ' Otherwise the move follows CursorDirection with wrap-arounds: a failed next goes
                ' to the first control when 潼 is 1, and a failed previous goes to the first
                ' control when 潼 is 0 and to the last when 潼 is 1. For these two directions
                ' CursorDirection is put back afterwards.
                gao = True
                Dim tempo As Integer
                Select Case CursorDirection
                    Case DIRECTION_ByMouse, DIRECTION_Next
                        tempo = CursorDirection
                        gao = 嬶(Tx)
                        If 潼 = 1 AndAlso Not gao Then
                            gao = 嬶(-1)
                        End If
                        CursorDirection = tempo

                    Case DIRECTION_Prev
                        tempo = CursorDirection
                        gao = 嫋(Tx)
                        If 潼 = 0 AndAlso Not gao Then
                            gao = 嬶(-1)
                        End If
                        If 潼 = 1 AndAlso Not gao Then
                            gao = 嫋(ControlsC)
                        End If
                        CursorDirection = tempo

                    Case DIRECTION_Down
                        gao = 壥(Tx)

                    Case DIRECTION_Up
                        gao = 塹(Tx)

                    Case Else
                        gao = False
                End Select
                ' On failure, a current control that 壤 no longer accepts is released with 岶(-1)
                ' and the call counts as handled; with no current control, or 們 set and 潼 0, False
                ' is returned as is.
                If gao Then
                    Return True
                Else
                    If Tx < 0 OrElse (們 AndAlso 潼 = 0) Then
                        Return gao
                    End If
                    If Not Me.壤(Tx) Then
                        Me.岶(-1)
                        Return True
                    Else
                        Return gao
                    End If
                End If
        End Select
    End Function

    ''' <summary>
    ''' True only when 鶤 is set, ExTx lies in the head (0 to BodyTx - 1) and the current Tx is at or
    ''' past BodyTx.
    ''' </summary>
    Friend Function 夬() As Boolean
        If Not 鶤 Then
            Return False
        End If
        If (ExTx < BodyTx) AndAlso (ExTx >= 0) AndAlso (Tx >= 0) Then
            If Tx >= BodyTx Then
                Return True
            End If
        End If
        Return False
    End Function

    ' === CursorGo_Down ===
    Friend Function 壥(ByVal StartTx As Integer) As Boolean
        ' Downward move: from the head it enters the first block, inside a block it goes to the
        ' same column one row down, scrolling on the bottom displayed row, and it leaves for the
        ' next region when no row below can take the cursor. Outside the blocks it steps one Tx
        ' forward.
        Dim m_Checking As Integer
        If Not Me.鈿 AndAlso Me.Mode = 3 Then
            Me.岶(10000)
            Return True
        End If

        Dim ArbBodyLastDe As Integer = 秕(), _
            ByPassed As Integer, _
            ArbEBodyLastDe As Integer = 祟()

        ByPassed = 0
        If Not Me.廴 Then
            m_Checking = StartTx
            ByPassed = Me.isvalidcursor(m_Checking, 1)
        Else
            m_Checking = StartTx
        End If

        Do While m_Checking < ControlsC
            If Me.BodyN = 0 AndAlso Me.EBodyN = 0 Then m_Checking += 1
            Dim buf As Integer
            If Me.BodyN > 0 Then
                ' Outside the first block, and not on its entry point BodyTx - 1, this section
                ' steps one Tx; for Tx at or past EBodyTx the second-block section takes that step
                ' back.
                If m_Checking < Me.BodyTx - 1 OrElse m_Checking >= Me.EBodyTx Then
                    m_Checking += 1
                ElseIf m_Checking = Me.BodyTx - 1 Then
                    If Not Me.廴 AndAlso ByPassed >= Me.EBodyPx Then
                        m_Checking = Me.EBodyTx
                    Else
                        If Me.LastValidCursor(m_Checking, 1) Then
                            Do
                                m_Checking += 1
                                If ((m_Checking - Me.BodyTx) \ Me.BodyN + Me.TopDe > Me.LastDe - ArbBodyLastDe) Then
                                    Exit Do
                                End If
                                Dim idh As ItemBase = Me.nb(Me.謐(m_Checking))
                                If Me.屎(idh.TypeA, m_Checking) Then
                                    Me.寫(m_Checking)
                                    Return True
                                End If
                                ' At the last displayed control, scroll down one row when the item
                                ' is in ActiveBlockNo (or 們 is clear) and TopDe can grow; stepping
                                ' back BodyN re-scans the bottom row.
                                If m_Checking = (Me.込 - 1) Then
                                    If (Not 們 OrElse (idh.餓 = Me.ActiveBlockNo)) AndAlso _
                                        Me.TopDe < Me.MaxDe - Me.MaxDspC Then
                                        buf = Me.TopDe
                                        Me.胥(Me.TopDe + 1, False)
                                        If Me.TopDe = buf + 1 Then
                                            m_Checking -= Me.BodyN
                                        End If
                                    End If
                                End If
                                If m_Checking >= Me.込 - 1 Then Exit Do
                            Loop
                        End If
                        m_Checking = Me.EBodyTx
                    End If
                ElseIf (m_Checking + Me.BodyN) < Me.込 Then
                    m_Checking += Me.BodyN
                    If (m_Checking - Me.BodyTx) \ Me.BodyN + Me.TopDe > Me.LastDe - ArbBodyLastDe Then
                        m_Checking = Me.EBodyTx
                    End If
                ElseIf Me.TopDe < Me.MaxDe - Me.MaxDspC Then
                    If (Not Me.廴 AndAlso Me.isvalidcursor(m_Checking, Me.BodyV) >= Me.EBodyPx) Then
                        m_Checking = Me.EBodyTx
                    ElseIf Me.LastValidCursor(m_Checking, Me.BodyV) Then
                        m_Checking += Me.BodyN
                        If (m_Checking - Me.BodyTx) \ Me.BodyN + Me.TopDe > Me.LastDe - ArbBodyLastDe Then
                            m_Checking = Me.EBodyTx
                        Else
                            buf = Me.TopDe
                            Me.胥(Me.TopDe + 1, False)
                            If Me.TopDe = buf + 1 Then
                                m_Checking -= Me.BodyN
                            Else
                                m_Checking = Me.EBodyTx
                            End If
                        End If
                    Else
                        m_Checking = Me.EBodyTx
                    End If
                Else
                    m_Checking = Me.EBodyTx
                End If
            End If
            If Me.EBodyN > 0 Then
                ' When the first block exists, step back one so a walk that just left it sits on
                ' EBodyTx - 1, the second block's entry point, with ByPassed refreshed from there;
                ' for any other Tx the next test adds the step back.
                If Me.BodyN > 0 Then
                    m_Checking -= 1
                    If Not Me.廴 Then
                        ByPassed = Me.isvalidcursor(m_Checking, 1)
                    End If
                End If
                If m_Checking < Me.EBodyTx - 1 OrElse m_Checking >= Me.TailTx Then
                    m_Checking += 1
                ElseIf m_Checking = Me.EBodyTx - 1 Then
                    If ByPassed >= Me.TailPx Then
                        m_Checking = Me.TailTx
                    Else
                        If Me.LastValidCursor(m_Checking, 1) Then
                            Do
                                m_Checking += 1
                                If ((m_Checking - Me.EBodyTx) \ Me.EBodyN + Me.TopEDe > Me.LastEDe - ArbEBodyLastDe) Then
                                    Exit Do
                                End If
                                Dim IDH As ItemBase = Me.nb(Me.謐(m_Checking))
                                If Me.屎(IDH.TypeA, m_Checking) Then
                                    Me.寫(m_Checking)
                                    Return True
                                End If
                                If m_Checking = (Me.克 - 1) Then
                                    If (Not 們 OrElse (IDH.餓 = Me.ActiveBlockNo)) AndAlso _
                                        Me.TopEDe < Me.MaxEDe - Me.MaxEDspC Then
                                        buf = Me.TopEDe
                                        Me.膂(Me.TopEDe + 1, False)
                                        If Me.TopEDe = buf + 1 Then
                                            m_Checking -= Me.EBodyN
                                        End If
                                    End If
                                End If
                                If m_Checking >= Me.克 - 1 Then Exit Do
                            Loop
                        End If
                        m_Checking = Me.TailTx
                    End If
                ElseIf (m_Checking + Me.EBodyN) < Me.克 Then
                    m_Checking += Me.EBodyN
                    If (m_Checking - Me.EBodyTx) \ Me.EBodyN + Me.TopEDe > Me.LastEDe - ArbEBodyLastDe Then
                        m_Checking = Me.TailTx
                    End If
                ElseIf Me.TopEDe < Me.MaxEDe - Me.MaxEDspC Then
                    If (Not Me.廴 AndAlso Me.isvalidcursor(m_Checking, Me.EBodyV) >= Me.TailPx) Then
                        m_Checking = Me.TailTx
                    ElseIf Me.LastValidCursor(m_Checking, Me.EBodyV) Then
                        m_Checking += Me.EBodyN
                        If (m_Checking - Me.EBodyTx) \ Me.EBodyN + Me.TopEDe > Me.LastEDe - ArbEBodyLastDe Then
                            m_Checking = Me.TailTx
                        Else
                            buf = Me.TopEDe
                            Me.膂(Me.TopEDe + 1, False)
                            If Me.TopEDe = buf + 1 Then
                                m_Checking -= Me.EBodyN
                            Else
                                m_Checking = Me.TailTx
                            End If
                        End If
                    Else
                        m_Checking = Me.TailTx
                    End If
                Else
                    m_Checking = Me.TailTx
                End If
            End If
            ' m_Checking may have reached ControlsC, and 謐 throws for it, so the range is tested
            ' first.
            If m_Checking < Me.ControlsC AndAlso 屎(Me.nb(Me.謐(m_Checking)).TypeA, m_Checking) Then
                Me.寫(m_Checking)
                Return True
            End If
        Loop
        Return False
    End Function

    ' === CursorGo_Up ===
    Friend Function 塹(ByVal StartTx As Integer) As Boolean
        ' Upward move, the mirror of 壥 with the second block handled first. Entering a block from
        ' below starts at the first column of its lowest used row and scans rows left to right
        ' upward; inside a block it goes one row up in the same column, scrolls up from the top
        ' row when a candidate lies above, and otherwise leaves for the region above.
        Dim ArbBodyLastDe As Integer
        If Not Me.鈿 AndAlso Me.Mode = 3 Then
            Me.岶(10000)
            Return True
        End If

        ArbBodyLastDe = 秕()
        Dim m_Checking As Integer
        Dim ArbEBodyLastDe As Integer = 祟()
        m_Checking = StartTx
        Dim InsertTx As Integer
        Dim ByPassed As Integer = 0
        If Not Me.廴 Then ByPassed = Me.isvalidcursor(m_Checking, -1)

        Do While m_Checking >= 0
            If Me.BodyN = 0 AndAlso Me.EBodyN = 0 Then m_Checking -= 1
            If Me.EBodyN > 0 Then
                ' Outside the second block this steps back one; the first-block section adds it
                ' back when that block exists.
                If m_Checking < Me.EBodyTx OrElse m_Checking > Me.TailTx Then
                    m_Checking -= 1
                ElseIf m_Checking = Me.TailTx Then
                    ' From just below the block with no candidate inside, go to EBodyTx - 1.
                    If Not Me.廴 AndAlso ByPassed < Me.EBodyPx Then
                        m_Checking = Me.EBodyTx - 1
                    Else
                        m_Checking = (Me.克 - Me.EBodyN)
                        ' InsertTx caps the start at the last data row: EBodyTx 20, EBodyN 3,
                        ' LastEDe 1, ArbEBodyLastDe 0 and TopEDe 0 give 23.
                        InsertTx = Me.EBodyTx + (Me.LastEDe - ArbEBodyLastDe - Me.TopEDe) * Me.EBodyN
                        If InsertTx < m_Checking Then m_Checking = InsertTx
                        Do While m_Checking >= Me.EBodyTx
                            If 屎(Me.nb(Me.謐(m_Checking)).TypeA, m_Checking) Then
                                Me.寫(m_Checking)
                                Return True
                            End If
                            m_Checking += 1
                            If (m_Checking - Me.EBodyTx) Mod Me.EBodyN = 0 Then m_Checking = m_Checking - (Me.EBodyN * 2)
                            If (m_Checking < Me.EBodyTx) AndAlso (Me.TopEDe > 0) Then
                                Me.膂(Me.TopEDe - 1, False)
                                m_Checking += Me.EBodyN
                            End If
                        Loop
                        m_Checking = Me.EBodyTx - 1
                    End If
                ElseIf (m_Checking - Me.EBodyN >= Me.EBodyTx) Then
                    m_Checking -= Me.EBodyN
                ElseIf Not Me.廴 AndAlso Me.isvalidcursor(m_Checking, Me.EBodyV * -1) < Me.EBodyPx Then
                    m_Checking = Me.EBodyTx - 1
                ElseIf Me.TopEDe > 0 Then
                    Me.膂(Me.TopEDe - 1, False)
                Else
                    m_Checking = Me.EBodyTx - 1
                End If
            End If

            If Me.BodyN > 0 Then
                ' Adds back the second block's step and refreshes ByPassed for the first block.
                If Me.EBodyN > 0 Then
                    m_Checking += 1
                    If Not Me.廴 Then ByPassed = Me.isvalidcursor(m_Checking, -1)
                End If
                If (m_Checking < Me.BodyTx) OrElse (m_Checking > Me.EBodyTx) Then
                    m_Checking -= 1
                ElseIf m_Checking = Me.EBodyTx Then
                    If Not Me.廴 AndAlso ByPassed < Me.BodyPx Then
                        m_Checking = (Me.BodyTx - 1)
                    Else
                        m_Checking = (Me.込 - Me.BodyN)
                        InsertTx = Me.BodyTx + (Me.LastDe - ArbBodyLastDe - Me.TopDe) * Me.BodyN
                        If InsertTx < m_Checking Then m_Checking = InsertTx
                        Do While m_Checking >= Me.BodyTx
                            If 屎(Me.nb(Me.謐(m_Checking)).TypeA, m_Checking) Then
                                Me.寫(m_Checking)
                                Return True
                            End If
                            m_Checking += 1
                            If (m_Checking - Me.BodyTx) Mod Me.BodyN = 0 Then m_Checking = m_Checking - (Me.BodyN * 2)
                            If (m_Checking < Me.BodyTx) AndAlso (Me.TopDe > 0) Then
                                Me.胥(Me.TopDe - 1, False)
                                m_Checking += Me.BodyN
                            End If
                        Loop
                        m_Checking = Me.BodyTx - 1
                    End If
                ElseIf (m_Checking - Me.BodyN >= Me.BodyTx) Then
                    m_Checking -= Me.BodyN
                ElseIf Not Me.廴 AndAlso Me.isvalidcursor(m_Checking, Me.BodyV * -1) < Me.BodyPx Then
                    m_Checking = Me.BodyTx - 1
                ElseIf Me.TopDe > 0 Then
                    Me.胥(Me.TopDe - 1, False)
                Else
                    m_Checking = Me.BodyTx - 1
                End If
            End If

            ' m_Checking can fall below 0, and 謐 throws for it, so the range is tested first.
            If m_Checking >= 0 AndAlso 屎(Me.nb(Me.謐(m_Checking)).TypeA, m_Checking) Then
                Me.寫(m_Checking)
                Return True
            End If
        Loop
        Return False
    End Function

    ''' <summary>
    ''' Places the cursor on the first control that passes 屎, scanning Tx upward and jumping from 込
    ''' to EBodyTx and from 克 to TailTx; 岶(-1) is used when none qualifies, and in Mode 3 without 鈿
    ''' 岶 gets 10000 instead.
    ''' </summary>
    Friend Sub 埒()
        If Me.Mode = 3 AndAlso Not Me.鈿 Then
            Me.岶(10000)
            Return
        End If
        Dim m_Checking As Integer = -1
        Do While m_Checking < Me.ControlsC - 1
            m_Checking += 1
            If Me.BodyN > 0 AndAlso m_Checking = Me.込 Then
                m_Checking = Me.EBodyTx
            End If
            If Me.EBodyN > 0 AndAlso m_Checking = Me.克 Then
                m_Checking = Me.TailTx
            End If
            If m_Checking < Me.ControlsC AndAlso 屎(Me.nb(Me.謐(m_Checking)).TypeA, m_Checking) Then
                Me.寫(m_Checking)
                Return
            End If
        Loop
        Me.岶(-1)
    End Sub

    Private Shared Function ToDirection(ByVal Value As Integer) As Integer
        Select Case Value
            Case 3
                Return 1
            Case 4
                Return 2
            Case Else : Return Value
        End Select
    End Function
End Class
