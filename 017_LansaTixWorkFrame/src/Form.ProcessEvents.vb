' Applies a value to a form item and runs the follow-up steps that the item and the current state
' call for. 災 picks one of two paths by the item's type characters: a string-encoded call to 唹, or
' 稷, whose result must match CheckCode. It then hands off to 鴆, which runs steps selected by bits
' of 巖 in a fixed order. Qx, PxDe and PxEDe are recomputed from the item position before table
' lookups, 瀝 holds a pending action that 察 consumes, and 湖 carries a close result from 勹 to 闖.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Soap
Imports LansaTix.Controls8
Imports LansaTix.Controls8.InStr
Imports LansaTix.Controls8.InSv8

Partial Public MustInherit Class FormLocalOrOp

    Inherits FormPlatform

    ''' <summary>
    ''' Same value as the 湖 result that 勹 treats as a refusal to close.
    ''' </summary>
    Public Const CLOSE_Deny As Integer = 0

    ''' <summary>
    ''' Outside RecalcMode, a guarded call raises 憚 on entry and lowers it on exit. A second guarded
    ''' entry while 憚 is up throws, and so does an exit that finds it already lowered.
    ''' </summary>
    Private Sub 災(ByVal ItemPx As Integer, ByVal Value As Object, ByVal Index As Short, ByVal MoveCursor As Boolean, ByVal Guarded As Boolean, ByVal Nested As Boolean)

        If Guarded And Not RecalcMode Then
            If 憚 Then
                Throw New WorkFrameException("71745,CheckManager22")
            Else
                憚 = True
            End If
        End If

        ' Qx, PxDe and PxEDe must be fresh before the DOPL.君 lookups below, which index the type
        ' tables at Qx.
        Dim xx As ItemBase = nb(ItemPx)
        Qx = 有(ItemPx)
        PxDe = BodyV * De
        PxEDe = EBodyV * De

        Dim TypeStr As Char = DOPL.君(bn, Qx)

        ' An '=' type character is rejected before the path is chosen.
        If TypeStr = "="c Then
            Throw New WorkFrameException("71746,CheckManager22")
        End If

        ' The local path needs RunOptionLocalPiece plus at least one of: a central type per 財, bk
        ' not '-', or bg or bl equal to 'D'. Because AndAlso short-circuits, 財 (which throws on
        ' unlisted characters) is consulted only when the local option is on.
        If RunOptionLocalPiece AndAlso
           (財(TypeStr) OrElse
            DOPL.君(bk, Qx) <> "-"c OrElse
            DOPL.君(bg, Qx) = "D"c OrElse
            DOPL.君(bl, Qx) = "D"c) Then

            巖 = 0
            幗 = xx.獲

            ' The value is turned into text by item kind. Nothing becomes empty, integers go
            ' through DOPL.冩, decimals through toString, booleans become "1" or "0", and 椪 items
            ' send the fixed word "Object". Anything else is cast to String, so a non-string value
            ' fails the cast.
            Dim WorkStr As String
            If Value Is Nothing Then
                WorkStr = String.Empty
            ElseIf xx.權 Then
                WorkStr = DOPL.冩(CType(Value, WrpInteger).intValue)
                ' Integer and decimal items with 栢 equal to 1 throw after the conversion.
                If xx.栢 = 1 Then
                    Throw New WorkFrameException("71705,CheckManager22")
                End If
            ElseIf xx.槊 Then
                WorkStr = CType(Value, WrpDecimal).toString
                If xx.栢 = 1 Then
                    Throw New WorkFrameException("71706,CheckManager22")
                End If
            ElseIf xx.楙 Then
                If CType(Value, WrpBoolean).booleanValue Then
                    WorkStr = "1"
                Else
                    WorkStr = "0"
                End If
            ElseIf xx.椪 Then
                WorkStr = "Object"
            Else
                WorkStr = CType(Value, String)
            End If

            ' Flags ride in the index. Guarded adds &H2000 and nested adds &H1000; for example,
            ' Index 5 with both set becomes &H3005 (12293).
            Dim Index1 As Short = Index
            If Guarded Then
                Index1 += &H2000S
            End If
            If Nested Then
                Index1 += &H1000S
            End If

            ' 巖 was zeroed above, so 鴆 later tests whatever bits it holds after this call.
            Dim Ret As Integer = 唹(2300, Index1, WorkStr)
            CheckCode = Ret

        Else

            ' On the other path, 稷's result must equal the CheckCode already held; a mismatch
            ' throws. 巖 is not reset on this path.
            Dim Ret As Integer = 稷(ItemPx, Value, Index, Guarded, Nested)
            If CheckCode <> Ret Then
                Throw New WorkFrameException("71710,CheckManager22")
            End If

        End If

        鴆(ItemPx, xx, MoveCursor)

        If Guarded And Not RecalcMode Then
            If Not 憚 Then
                Throw New WorkFrameException("71747,CheckManager22")
            Else
                憚 = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Classifies a type character: C, B, R, K, P and H count as central; r, k, c, b and '-' do
    ''' not; any other character throws.
    ''' </summary>
    Private Function 財(ByVal TypeChar As Char) As Boolean

        Select Case TypeChar
            Case "C"c, "B"c, "R"c, "K"c, "P"c, "H"c
                Return True
            Case "r"c, "k"c, "c"c, "b"c
                Return False
            Case "-"c
                Return False
            Case Else
                Throw New WorkFrameException("71750,IsCentralCheck")
        End Select

    End Function

    ''' <summary>
    ''' Runs the follow-up steps in this order by bits of 巖: &amp;H1, &amp;H8, &amp;H200, &amp;H2,
    ''' &amp;H4, &amp;H20, &amp;H400, then the 珎/bu hook, &amp;H100, &amp;H40, &amp;H10, &amp;H80,
    ''' and finally 蚩 for a nonzero CheckCode. The order matters because &amp;H400 sets
    ''' SuccessRelCall, which &amp;H10 and &amp;H80 read.
    ''' </summary>
    Friend Overrides Sub 鴆(ByVal ItemPx As Integer, ByVal Item As ItemBase, ByVal MoveCursor As Boolean)

        Dim ClientIndex As Integer = 徇(ItemPx)

        If 巖 And &H1 Then
            If MoveCursor Then
                ' A cursor move requires the item's client index to equal 裟; otherwise it throws.
                If 裟 <> ClientIndex Then
                    Throw New WorkFrameException("71741,CheckManager22")
                End If
                Select Case 潼
                    Case MouseInterval.PRE_Yardstick, MouseInterval.POST_Yardstick
                        ' マウス情報なし
                    Case Else
                        If 壥(ClientIndex) Then
                            If 夬() Then
                                Dim NextCursor As Integer = ki()
                                ' With 模 at -1 the cursor goes to the index from ki(); otherwise
                                ' it goes to index 3.
                                If 模 = -1 Then
                                    SetCursor(NextCursor)
                                Else
                                    SetCursor(3)
                                End If
                            End If
                        ElseIf Not 鶤 OrElse Tx < BodyTx Then
                            Dim NextCursor As Integer = ki()
                            If 模 = -1 Then
                                SetCursor(NextCursor)
                            Else
                                SetCursor(3)
                            End If
                        End If
                End Select
            End If
        End If

        If 巖 And &H8 Then

            ' A CLs value ending in digit 9 (for example 19 or 29, since Mod 10 gives 9) is reset
            ' to 0, but only with 們, a leading '1' in 流, 釼 set and not RecalcMode.
            If (們 AndAlso DOPL.謹(流) = "1"c) AndAlso
               釼 AndAlso
               GetCLs(ItemPx) Mod 10 = 9 AndAlso
               Not RecalcMode Then

                SetCLs(ItemPx, 0)

            End If

            ' Unlike the &H4 and &H20 steps, this step checks the 裟 match and always calls 鰤 after
            ' 圭.
            If 裟 <> ClientIndex Then
                Throw New WorkFrameException("71761,CheckManager22")
            End If

            If ClientIndex >= 0 Then
                Item.圭(GetCLs(ItemPx), ClientIndex)
            End If

            鰤(Item, 銕(ClientIndex))

        End If

        If 巖 And &H200 Then
            ' A K-type item whose AutoEnter bit &H1 is clear gets a red status clear; every other
            ' item gets the full clear.
            If Item.TypeA = AscW("K"c) AndAlso (Item.AutoEnter And &H1I) <> &H1I Then
                StatusClear(System.Drawing.Color.Red)
            Else
                StatusClear(DriverSuper.STATUSCLEAR_AllClear)
            End If
        End If

        If 巖 And &H2 Then
            ' 枕 is forced True around 槹 and 鍬, then put back to its earlier value.
            Dim StackSave As Boolean = 枕
            枕 = True
            槹(ItemPx, Item.TpStr, Item.TypeA, False)
            Item.鍬()
            枕 = StackSave
        End If

        If 巖 And &H4 Then
            ' The same CLs reset as in &H8, but here 圭 runs only inside the 們/流 condition.
            If 們 AndAlso DOPL.謹(流) = "1"c Then
                If 釼 AndAlso GetCLs(ItemPx) Mod 10 = 9 AndAlso Not RecalcMode Then
                    SetCLs(ItemPx, 0)
                End If
                If ClientIndex >= 0 Then
                    Item.圭(GetCLs(ItemPx), ClientIndex)
                End If
            End If
        End If

        If 巖 And &H20 Then
            ' Here 圭 runs whatever the 們/流 condition gives.
            If 們 AndAlso DOPL.謹(流) = "1"c Then
                If 釼 AndAlso GetCLs(ItemPx) Mod 10 = 9 AndAlso Not RecalcMode Then
                    SetCLs(ItemPx, 0)
                End If
            End If
            If ClientIndex >= 0 Then
                Item.圭(GetCLs(ItemPx), ClientIndex)
            End If
        End If

        Dim SuccessRelCall As Boolean = False
        ' When the RelCheck hook runs, 嵜's result decides whether the &H10 and &H80 steps skip
        ' their cursor moves.
        If 巖 And &H400 Then
            WorkBool = 嶂("RelCheck")
            SuccessRelCall = 嵜()
        End If

        ' Recomputed again so the bm lookup below indexes at ItemPx's position after the steps
        ' above.
        Qx = 有(ItemPx)
        PxDe = BodyV * De
        PxEDe = EBodyV * De

        If Not RecalcMode Then
            珎()
            ' When bm at Qx is 'd', bu receives CheckCode inside the 柚(43) bracket. An exception
            ' goes to k1(43) and is not rethrown.
            If DOPL.君(bm, Qx) = "d"c Then
                Try
                    柚(43)
                    Call bu(CheckCode, 埔)
                Catch ex As Exception
                    k1(43, ex)
                End Try
            End If
        End If

        If 巖 And &H100 Then
            蚩(嚮, 嗟)
        End If

        If 巖 And &H40 Then
            傘(ClientIndex, Item)
        End If

        ' 察 first applies any pending 瀝 action. If RelCheck did not succeed and CursorDirection is
        ' 1, the cursor advances to ki() when 模 is -1; otherwise 鴈(39) runs. In other directions,
        ' 模 at -1 calls only 娥().
        If 巖 And &H10 Then
            察()
            If MoveCursor Then
                If Not SuccessRelCall Then
                    If CursorDirection = 1 AndAlso Not 娥() Then
                        If Not 鶤 OrElse Tx < BodyTx Then
                            Dim NextCursor As Integer = ki()
                            If 模 = -1 Then
                                SetCursor(NextCursor)
                            Else
                                鴈(39)
                            End If
                        End If
                    ElseIf CursorDirection = 1 AndAlso 夬() Then
                        Dim NextCursor As Integer = ki()
                        If 模 = -1 Then
                            SetCursor(NextCursor)
                        Else
                            鴈(39)
                        End If
                    ElseIf CursorDirection = 1 Then
                        If 模 <> -1 Then
                            鴈(39)
                        End If
                    ElseIf 模 = -1 Then
                        WorkBool = 娥()
                    Else
                        鴈(39)
                    End If
                End If
            End If
        End If

        ' Like &H10, but it also requires the 裟 match and calls 嵜 again; it only moves the cursor
        ' when that call returns False.
        If 巖 And &H80 Then
            察()
            If MoveCursor Then
                If Not SuccessRelCall Then
                    If 裟 <> ClientIndex Then
                        Throw New WorkFrameException("71743,CheckManager22")
                    End If
                    If Not 嵜() Then
                        If CursorDirection = 1 AndAlso Not 娥() Then
                            If Not 鶤 OrElse Tx < BodyTx Then
                                SetCursor(ki)
                            End If
                        ElseIf CursorDirection = 1 AndAlso 夬() Then
                            SetCursor(ki)
                        End If
                    End If
                End If
            End If
        End If

        ' 蚩 throws on a zero code, so it is called only for a nonzero CheckCode. 瀝 is cleared so
        ' the next event starts with no pending action.
        If CheckCode <> 0 Then
            蚩(ItemPx, CheckCode)
        End If

        瀝 = 0

    End Sub

    ''' <summary>
    ''' Calls 鸚 unless 霊 is set, then dispatches on the pending 瀝 code. Codes 1, 15, 2, 25, 3 and 4
    ''' store a result in 洪; 16 calls 鶲; any other value does nothing. Code 1 is skipped when Mode
    ''' is already 1, and 瀝 is always cleared.
    ''' </summary>
    Private Sub 察()

        If Not 霊 Then
            鸚()
        End If

        Select Case 瀝
            Case 1
                If Mode <> 1 Then
                    洪 = 餘(Mode, False)
                End If
            Case 15
                洪 = 餘(Mode, True)
            Case 16
                鶲(仗, False)
            Case 2
                洪 = 鞨(Mode, True, True)
            Case 25
                洪 = 鞨(Mode, False, True)
            Case 3
                洪 = 諮(Mode, 0, True)
            Case 4
                洪 = 実(Mode, 0, True)
        End Select

        瀝 = 0

    End Sub

    ''' <summary>
    ''' After 廾 and 傘 refresh the item, a positive code runs the g1 hook inside the nz/慢(102)
    ''' bracket when ba position 1 is 'L'. A failure is logged and yields False. A negative code
    ''' runs the hook named "PreCheck" plus its magnitude, so -7 becomes "PreCheck" &amp; 冩(7). Zero
    ''' throws.
    ''' </summary>
    Friend Overrides Sub 蚩(ByVal ItemPx As Integer, ByVal Code As Integer)

        Dim Item As ItemBase = nb(ItemPx)
        Item.廾(GetCLs(ItemPx))
        傘(徇(ItemPx), Item)

        If Code > 0 Then
            If DOPL.君(ba, 1) = "L"c Then
                Try
                    nz(102)
                    WorkBool = g1(Code)
                Catch ex As Exception
                    k1(102, ex)
                    WorkBool = False
                End Try
                慢(102)
            Else
                WorkBool = True
            End If
        ElseIf Code < 0 Then
            WorkBool = 嶂("PreCheck" & DOPL.冩(-Code))
        Else
            Throw New WorkFrameException("71795,CheckError")
        End If

    End Sub

    Private Sub 傘(ByVal ClientIdx As Integer, ByVal Item As ItemBase)

        ' Does nothing for items without a client index or without 鼠.
        If ClientIdx >= 0 AndAlso Item.鼠 Then

            If SelValid AndAlso Not Item.款 Then
                持(ClientIdx, 0)
                赦(ClientIdx, 篆(ClientIdx).Length)
            Else
                ' Scans backward from position 粹 through 1-based characters of the control text
                ' for the last one that 硼 accepts for KeyInOkClass. For example, with 粹 at 3 it
                ' tests characters 3, 2 and 1 and calls 持 at the first match. If none match, only
                ' 赦 runs.
                Dim i As Integer = 粹(ClientIdx)
                While i > 0
                    i -= 1
                    If 硼(DOPL.型(篆(ClientIdx), i + 1), Item.KeyInOkClass) Then
                        持(ClientIdx, i)
                        赦(ClientIdx, 扨)
                        Exit Sub
                    End If
                End While
                赦(ClientIdx, 扨)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Applies the value to the current Px without moving the cursor, then runs 鯱 with 累 raised
    ''' only for its duration.
    ''' </summary>
    Private Sub 餐(ByVal Value As Object, ByVal Index As Short, ByVal Guarded As Boolean, ByVal Nested As Boolean)

        災(Px, Value, Index, False, Guarded, Nested)

        累 = True
        鯱()
        累 = False

    End Sub

    Friend Overrides Sub 鶲(ByVal Flag1 As Boolean, ByVal Flag2 As Boolean)

        睥(Flag1, Flag2, False)

        ' 睥 always runs; 嗤 also runs when the local option is on.
        If RunOptionLocalPiece Then
            嗤(Flag1, Flag2)
        End If

    End Sub

    ''' <summary>
    ''' Clears item ItemPx. The client control first gets 釛 with 0 over just its own index.
    ''' </summary>
    Private Sub 死(ByVal ItemPx As Integer, ByVal Index As Short)

        Qx = 有(ItemPx)
        PxDe = BodyV * De
        PxEDe = EBodyV * De

        Dim ClientIndex As Integer = 徇(ItemPx)
        If ClientIndex >= 0 Then
            釛(ClientIndex, ClientIndex, 0)
        End If

        Dim TypeA As Char = DOPL.君(bp, Qx)
        Dim TypeS As Char = DOPL.君(bl, Qx)
        ' The check counts as pending unless both 勳 and 幅 are set.
        Dim CheckPending As Boolean = Not (勳 AndAlso 幅)

        ' Type I, or a pending check on a D-type item, goes through 堊 with code 2600 when the
        ' local option is on. Otherwise the item is cleared with 杜, marked Incoherent, and 闕 runs
        ' under 累 when 俤 is set and the type in bl is not '-'.
        If RunOptionLocalPiece AndAlso
           (TypeA = "I"c OrElse CheckPending AndAlso TypeS = "D"c) Then

            堊(2600, ItemPx, False, Index)

        Else

            杜(nb(ItemPx), Index)
            nb(ItemPx).Incoherent = True

            If 俤 AndAlso
               CheckPending AndAlso TypeS <> "-"c Then

                累 = True
                闕()
                累 = False

            End If

        End If

    End Sub

    Friend Overrides Sub 已(ByVal ItemPx As Integer, ByVal Index As Short)

        Dim Px0 As Integer = 有(ItemPx)
        Dim ClientIndex As Integer

        ' With 聨 set and no usable bp entry, the control is located by area. Positions before the
        ' extended body map directly. The extended body is shifted onto EBodyPx and the tail onto
        ' TailPx; for example, Px0 = BodyPx + BodyV + 2 maps to 徇(EBodyPx + 2). Negative positions
        ' or positions at or past 坏 throw.
        If 聨 Then
            If Px0 >= bp.Length OrElse DOPL.君(bp, Px0) = "-"c Then
                If Px0 < 0 Then
                    Throw New WorkFrameException("88970,InitValTagOrNullHelper")
                ElseIf Px0 < BodyPx Then
                    ClientIndex = 徇(Px0)
                ElseIf Px0 < BodyPx + BodyV Then
                    ClientIndex = 徇(Px0)
                ElseIf Px0 < BodyPx + BodyV + EBodyV Then
                    ClientIndex = 徇(Px0 - BodyPx - BodyV + EBodyPx)
                ElseIf Px0 < 坏 Then
                    ClientIndex = 徇(Px0 - BodyPx - BodyV - EBodyV + TailPx)
                Else
                    Throw New WorkFrameException("88980,InitValTagOrNullHelper")
                End If

                Dim TagStr As String = String.Empty
                ' A missing control or a Nothing Tag yields an empty string, which 赱 converts
                ' before n4 applies it.
                If ClientIndex < 0 OrElse 銕(ClientIndex).Tag Is Nothing Then
                    TagStr = String.Empty
                Else
                    TagStr = CType(銕(ClientIndex).Tag, String)
                End If

                Dim Item As ItemBase = nb(ItemPx)
                n4(Item, Item.赱(TagStr), Index)
                Exit Sub

            End If
        End If

        ' Every other case passes Nothing to the item's own 淮.
        With nb(ItemPx)
            .淮(Nothing, Index)
        End With

    End Sub

    Friend Overrides Sub 與(ByVal Block As Byte)

        If RunOptionLocalPiece Then
            囂(Block, -1, False, 0, 0)
        End If

    End Sub

    ''' <summary>
    ''' 鑞 always runs; 囂 runs with code 2 and CShort(De) only when the local option is on.
    ''' </summary>
    Friend Overrides Sub 苡(ByVal ItemPx As Integer, ByVal Index As Short)

        鑞(ItemPx, Index)

        If RunOptionLocalPiece Then
            囂(2, CShort(De), True, Index, ItemPx)
        End If

    End Sub

    ''' <summary>
    ''' Mirrors 苡, with 鐔 and code 3.
    ''' </summary>
    Friend Overrides Sub 茵(ByVal ItemPx As Integer, ByVal Index As Short)

        鐔(ItemPx, Index)

        If RunOptionLocalPiece Then
            囂(3, CShort(De), True, Index, ItemPx)
        End If

    End Sub

    ''' <summary>
    ''' In local mode, 哺 or 吽 sets 檮 to 1 unless 康 or 伍 is already set; otherwise 听(400) runs.
    ''' Outside local mode 寶 runs. The i4 hook then runs inside the 柚/慢(12) bracket.
    ''' </summary>
    Friend Overrides Sub 勹(ByVal e As CancelEventArgs, ByVal Closed As Boolean)

        If RunOptionLocalPiece Then
            If 哺 OrElse 吽 Then
                If Not 康 AndAlso Not 伍 Then
                    檮 = 1
                End If
            Else
                听(400)
            End If
        Else
            寶()
        End If

        Try
            柚(12)
            WorkBool = i4()
        Catch ex As Exception
            k1(12, ex)
            WorkBool = False
        End Try
        慢(12)

        ' A 湖 of 0 refuses the close. A failed hook or an absent ba position 9 hook yields -1, and
        ' -1 and 0 end with different calls (妙 or 慢).
        If DOPL.君(ba, 9) = "L"c Then
            Try
                nz(110)
                湖 = ge()
            Catch ex As Exception
                k1(110, ex)
                湖 = -1
            End Try
            If 湖 = 0 Then
                慢(110)
            Else
                妙(110)
            End If
        Else
            湖 = -1
            妙(110)
        End If

        If 湖 = 0 Then

            ' An already closed form cannot refuse, so 湖 is forced to 1, with a debug message when
            ' CloseCode is 11. Otherwise e goes to 搓 with True.
            If Closed Then
                If DebugConfig AndAlso
                   CloseCode = 11 Then
                    猾(myForm, _
                       "■ デバッグ支援情報: 画面対応 (" & MainForm & ") の Close の戻り値が CLOSE_Deny ですが､ フォームは Closed 状態なので Close を拒否することはできません。", _
                       MsgBoxStyle.Exclamation, _
                       "デバッグ支援情報")
                End If
                湖 = 1
            Else
                If e IsNot Nothing Then
                    FormPlatform.搓(e, True)
                End If
            End If

        End If

        If 湖 <> 0 Then

            ' With a FormBaseId set, -1 is turned into 1, which changes the path 闖 takes.
            If FormBaseId <> -1 AndAlso 湖 = -1 Then
                湖 = 1
            End If

            ' Runs only when 流 has '1' at positions 1 and 5 and item 4 of MainFormObj equals
            ' ForAi21.堆. The four values are read from myForm before Hide.
            If 們 AndAlso DOPL.謹(流) = "1"c AndAlso DOPL.型(流, 5) = "1"c AndAlso DOPL.假(MainFormObj, 4).Equals(ForAi21.堆) Then
                ForAi21.俗 = FormPlatform.詢(myForm)
                ForAi21.増 = FormPlatform.袁(myForm)
                ForAi21.総 = FormPlatform.蠖(myForm)
                ForAi21.僧 = FormPlatform.惆(myForm)
                ForAi21.樽 = DOPL.儖(" "c, 10)
                ForAi21.多 = ForAi21.稽()
                ForAi21.貸 = ForAi21.駈(ForAi21.樽, ForAi21.多, ForAi21.俗, ForAi21.増, ForAi21.総, ForAi21.僧)
                ForAi21.訣(ForAi21.貸, ForAi21.樽)
            End If

            myForm.Hide()

            ' For a closed form, CloseCode 11 goes straight to 闖 and 12 closes again with 湖 at -1;
            ' any other code throws. Without event args the form is closed directly. With event
            ' args, e goes to 搓 with False, and 康 is set unless 湖 is 1.
            If Closed Then
                If CloseCode = 11 Then
                    闖()
                ElseIf CloseCode = 12 Then
                    湖 = -1
                    康 = True
                    乞 = True
                    myForm.Close()
                Else
                    Throw New WorkFrameException("35310,ClosingHelper")
                End If
            ElseIf e Is Nothing Then
                康 = True
                乞 = True
                myForm.Close()
            Else
                If 湖 <> 1 Then
                    康 = True
                End If
                乞 = True
                FormPlatform.搓(e, False)
            End If

        End If

    End Sub

    ''' <summary>
    ''' A result of 1 clears 康 and throws if 伍 is already set. A result of -1 sets 伍, disposes, and
    ''' calls nn unless 哺 or 吽 is set.
    ''' </summary>
    Friend Overrides Sub 闖()

        Select Case 湖
            Case 1
                If 康 Then
                    康 = False
                End If
                If 伍 Then
                    Throw New WorkFrameException("35360,ClosedHelper")
                End If
            Case -1
                伍 = True
                Dispose(True)
                If 湖 = -1 OrElse FormBaseId = -1 Then
                    If Not 哺 AndAlso Not 吽 Then
                        nn()
                    End If
                End If
        End Select

    End Sub

    Friend Overrides Sub 覦(ByVal ItemPx As Integer, ByVal Area As Byte, ByVal Value As Integer)

        ' Only controls with a client index are affected. The optional h7 hook runs inside the
        ' nz/命(123) bracket first.
        Dim ClientIndex As Integer = 徇(ItemPx)

        If ClientIndex >= 0 Then

            If DOPL.君(ba, 22) = "L"c Then
                Try
                    nz(123)
                    WorkBool = h7()
                Catch ex As Exception
                    k1(123, ex)
                    WorkBool = False
                End Try
                命(123)
            End If

            ' Area 2 sets 釛 over BodyN consecutive indexes from ClientIndex (index 10 with BodyN 4
            ' covers 10 to 13), and area 3 covers EBodyN indexes. Other areas throw.
            Select Case Area
                Case 2
                    釛(ClientIndex, ClientIndex + BodyN - 1, Value)
                Case 3
                    釛(ClientIndex, ClientIndex + EBodyN - 1, Value)
                Case Else
                    Throw New WorkFrameException("17190,PerformSetDeInO")
            End Select

        End If

    End Sub

    Friend Overrides Sub 遏(ByVal Item As ItemBase)

        Dim ClientIndex As Integer = 徇(Item.CpPx)
        ' Items with no client index, or inside [込, EBodyTx) or [克, TailTx), are skipped. O, C and
        ' V types pass AutoEnter bit &H100 to 江.
        If ClientIndex < 0 OrElse
           (ClientIndex >= 込 AndAlso ClientIndex < EBodyTx) OrElse
           (ClientIndex >= 克 AndAlso ClientIndex < TailTx) Then
        ElseIf Item.TypeA = AscW("O"c) OrElse
               Item.TypeA = AscW("C"c) OrElse
               Item.TypeA = AscW("V"c) Then

            江(ClientIndex, (Item.AutoEnter And &H100I) = &H100I)
        End If

    End Sub

    Friend Overrides Sub 遽(ByVal ItemPx As Integer)

        Dim ClientIndex As Integer = 徇(ItemPx)
        ' Items without a client index are resolved to a row instead. For example, BodyPx 20,
        ' BodyV 5 and ItemPx 32 give body row (32 - 20) \ 5 = 2 for 胥; extended-body items use
        ' EBodyPx and EBodyV with 膂.
        If ClientIndex >= 0 Then
        ElseIf BodyN > 0 AndAlso ItemPx < EBodyPx Then
            胥((ItemPx - BodyPx) \ BodyV, False)
        ElseIf EBodyN > 0 AndAlso ItemPx >= EBodyPx Then
            膂((ItemPx - EBodyPx) \ EBodyV, False)
        End If

    End Sub

    Friend Overrides Sub 鄙(ByVal Item As ItemBase)

        Dim ClientIndex As Integer = 徇(Item.CpPx)
        If ClientIndex < 0 Then
        Else

            ' Both 士 and 霓 get 販(Mode) combined with 様 for the active block; L, O and o types are
            ' left unchanged.
            Select Case Item.TypeA
                Case AscW("C"c), AscW("I"c), AscW("V"c)
                    士(ClientIndex, Item.販(Mode) AndAlso 様(Item.餓, ActiveBlockNo))
                Case AscW("K"c), AscW("R"c), AscW("r"c)
                    霓(ClientIndex, Item.販(Mode) AndAlso 様(Item.餓, ActiveBlockNo))
                Case AscW("L"c), AscW("O"c)
                Case AscW("o"c)
            End Select

        End If

    End Sub

    Friend Overrides Sub 醯()

        ' Only in DebugConfig, shows a warning that ChOprtLater works only inside listed hooks;
        ' with 勳 set, Derived hooks are added to the list.
        If DebugConfig Then
            If 勳 Then
                猾(myForm, _
                   "■ デバッグ支援情報: メソッド ChOprtLater は､ フックメソッド Response または Check 類または RelCheck 類または Derived 類の中でないと有効に機能しません。", _
                   MsgBoxStyle.Exclamation, _
                   "デバッグ支援情報")
            Else
                猾(myForm, _
                   "■ デバッグ支援情報: メソッド ChOprtLater は､ フックメソッド Response または Check 類または RelCheck 類の中でないと有効に機能しません。", _
                   MsgBoxStyle.Exclamation, _
                   "デバッグ支援情報")
            End If
        End If

    End Sub

    Friend Overrides Sub 鱇()

        ' With 們 set, 釛 is reset to 0 across all ControlsC controls, ActiveBlockNo goes back to 1,
        ' and 譛 is set to -1.
        If 們 Then
            kl(5)
            ActiveBlockNo = 1
            釛(0, ControlsC - 1, 0)
            譛 = -1
        End If

    End Sub

    Friend Overrides Sub 薜(ByVal Area As Byte)

        ' Area 1 resets indexes 0 to BodyTx - 1, area 4 resets TailTx to ControlsC - 1, and any
        ' other area throws.
        Select Case Area
            Case 1
                釛(0, BodyTx - 1, 0)
            Case 4
                釛(TailTx, ControlsC - 1, 0)
            Case Else
                Throw New WorkFrameException("85710,ReInitializeTabStopLocalOrOp")
        End Select

    End Sub

End Class
