' Builds and rebuilds a WPF context menu from caption strings, binds designer controls into the 鐺
' slot array, and maps item indices to those slots with bounds checks. nq creates the menu, every
' item and the 鐺 array; the SetContextMenuCaption overloads later replace captions and rebuild the
' menu, and the thirteen-argument one needs 皈 or baseFB.皃 to be set first. ControlSetup stores
' each control at its pm_Tx slot, which 岶, nm, le, lf and the focus helpers then read.
' DisableObjectsInForm and EnableObjectsInForm must alternate, sharing 砿 as the record of what was
' disabled. The remaining handlers forward button clicks and menu shortcuts, and keep IME
' composition text and caret state across start, update and commit events.
Option Strict On
Option Explicit On 

Imports System.Runtime.InteropServices
#If TARGET_FRAMEWORK_IS_4 Then
Imports System.Windows.Threading
#End If
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Automation.Provider
Imports System.Windows.Automation.Peers

Partial Public MustInherit Class FormPlatform
    Inherits DriverLocalOrOp

    ''' <summary>
    ''' DisableObjectsInForm gives this TextBox the focus, and 合 skips it, so it is the one element
    ''' of the walk that is neither disabled nor recorded.
    ''' </summary>
    Friend 潦 As TextBox
    ''' <summary>
    ''' Created once in nq; both SetContextMenuCaption overloads clear its items and refill them
    ''' with the item objects below.
    ''' </summary>
    Private 蚋 As ContextMenu
    ''' <summary>
    ''' Item fields are replaced by new MenuItem objects on every ten-argument SetContextMenuCaption
    ''' call, so handlers attached to earlier objects do not pile up on the new ones.
    ''' </summary>
    Private 蚌 As MenuItem
    Private 蚶 As MenuItem
    Private 蚯 As MenuItem
    Private 蛄 As MenuItem
    Private 蛆 As MenuItem
    Private 蚰 As MenuItem
    Private 蛉 As MenuItem
    Private 蠣 As MenuItem
    Private 蚫 As MenuItem
    ''' <summary>
    ''' 蛔 comes before the 蛩 entry; 蛞 comes before the three extra entries 蛬, 権 and 牽.
    ''' </summary>
    Private 蛔 As Separator
    Private 蛞 As Separator
    Private 蛩 As MenuItem
    Private 蛬 As MenuItem
    Private 権 As MenuItem
    Private 牽 As MenuItem
    '------------------------------------------------------------------
    '*  SetContextMenuCaption
    '------------------------------------------------------------------
    Public Sub SetContextMenuCaption(ByVal ItemHelp As String, ByVal SList As String,
        ByVal RelInf As String, ByVal Master As String,
        ByVal ItemCopy As String, ByVal ItemCut As String, ByVal ItemPaste As String,
        ByVal ItemClear As String, ByVal ItemUndo As String, ByVal Esc As String)

        浩 = True

        ' A null or empty argument keeps the previously stored caption. The item below is still
        ' built with that old header, but it is not added to the menu.
        If ItemHelp IsNot Nothing AndAlso ItemHelp.Length > 0 Then
            港 = ItemHelp
        End If
        If SList IsNot Nothing AndAlso SList.Length > 0 Then
            溝 = SList
        End If
        If RelInf IsNot Nothing AndAlso RelInf.Length > 0 Then
            甲 = RelInf
        End If
        If Master IsNot Nothing AndAlso Master.Length > 0 Then
            皇 = Master
        End If


        If ItemCopy IsNot Nothing AndAlso ItemCopy.Length > 0 Then
            硬 = ItemCopy
        End If
        If ItemCut IsNot Nothing AndAlso ItemCut.Length > 0 Then
            稿 = ItemCut
        End If
        If ItemPaste IsNot Nothing AndAlso ItemPaste.Length > 0 Then
            糠 = ItemPaste
        End If
        If ItemClear IsNot Nothing AndAlso ItemClear.Length > 0 Then
            紅 = ItemClear
        End If
        If ItemUndo IsNot Nothing AndAlso ItemUndo.Length > 0 Then
            紘 = ItemUndo
        End If
        If Esc IsNot Nothing AndAlso Esc.Length > 0 Then
            行 = Esc
        End If

        蛆 = New MenuItem()
        蛆.Header = 硬
        蚰 = New MenuItem()
        蚰.Header = 稿
        蛉 = New MenuItem()
        蛉.Header = 糠
        蠣 = New MenuItem()
        蠣.Header = 紅
        蚫 = New MenuItem()
        蚫.Header = 紘

        蚌 = New MenuItem()
        蚌.Header = 港
        蚶 = New MenuItem()
        蚶.Header = 溝
        蚯 = New MenuItem()
        蚯.Header = 甲
        蛄 = New MenuItem()
        蛄.Header = 皇
        蛔 = New Separator()
        蛩 = New MenuItem()
        蛩.Header = 行
        蛞 = New Separator()
        蛬 = New MenuItem()
        蛬.Header = 衡
        権 = New MenuItem()
        権.Header = 講
        牽 = New MenuItem()
        牽.Header = 貢

        蚋.Items.Clear()
        購 = False

        ' Items are added in this fixed order, and only for non-empty arguments. Each one gets 湖
        ' as its Click handler, so 湖 has to tell the items apart by sender.
        If ItemHelp IsNot Nothing AndAlso ItemHelp.Length > 0 Then
            DOPL.站(蚋, 蚌)
            AddHandler 蚌.Click, AddressOf 湖
        End If
        If SList IsNot Nothing AndAlso SList.Length > 0 Then
            DOPL.站(蚋, 蚶)
            AddHandler 蚶.Click, AddressOf 湖
        End If
        If RelInf IsNot Nothing AndAlso RelInf.Length > 0 Then
            DOPL.站(蚋, 蚯)
            AddHandler 蚯.Click, AddressOf 湖
        End If
        If Master IsNot Nothing AndAlso Master.Length > 0 Then
            DOPL.站(蚋, 蛄)
            AddHandler 蛄.Click, AddressOf 湖
        End If

        If ItemCopy IsNot Nothing AndAlso ItemCopy.Length > 0 Then
            DOPL.站(蚋, 蛆)
            AddHandler 蛆.Click, AddressOf 湖
        End If
        If ItemCut IsNot Nothing AndAlso ItemCut.Length > 0 Then
            DOPL.站(蚋, 蚰)
            AddHandler 蚰.Click, AddressOf 湖
        End If
        If ItemPaste IsNot Nothing AndAlso ItemPaste.Length > 0 Then
            DOPL.站(蚋, 蛉)
            AddHandler 蛉.Click, AddressOf 湖
        End If
        If ItemClear IsNot Nothing AndAlso ItemClear.Length > 0 Then
            DOPL.站(蚋, 蠣)
            AddHandler 蠣.Click, AddressOf 湖
        End If
        If ItemUndo IsNot Nothing AndAlso ItemUndo.Length > 0 Then
            DOPL.站(蚋, 蚫)
            AddHandler 蚫.Click, AddressOf 湖
        End If
        ' The 蛩 entry gets its separator first. Unlike the other entries, no Click handler is
        ' attached to it here.
        If Esc IsNot Nothing AndAlso Esc.Length > 0 Then
            DOPL.站(蚋, 蛔)
            DOPL.站(蚋, 蛩)
        End If


    End Sub

    '------------------------------------------------------------------
    '*  SetContextMenuCaption
    '------------------------------------------------------------------
    Public Sub SetContextMenuCaption(ByVal ItemHelp As String, ByVal SList As String,
        ByVal RelInf As String, ByVal Master As String,
        ByVal ItemCopy As String, ByVal ItemCut As String, ByVal ItemPaste As String,
        ByVal ItemClear As String, ByVal ItemUndo As String, ByVal Esc As String,
        ByVal Copy As String, ByVal Cut As String, ByVal Paste As String)

        ' Precondition: either 皈 or baseFB.皃 must be True. The empty branches simply fall through,
        ' and otherwise the call fails before any caption changes.
        If 皈 Then
        ElseIf baseFB.皃 Then
        Else
            Throw New WorkFrameException("｢このメソッド呼出しの前にメソッド SetContextMenuExtension を呼び出すことが必要です (SetContextMenuCaption)｣")
        End If

        ' These three captions must be stored before the call below, because that overload builds
        ' the 蛬, 権 and 牽 headers from 衡, 講 and 貢.
        If Copy IsNot Nothing AndAlso Copy.Length > 0 Then
            衡 = Copy
        End If
        If Cut IsNot Nothing AndAlso Cut.Length > 0 Then
            講 = Cut
        End If
        If Paste IsNot Nothing AndAlso Paste.Length > 0 Then
            貢 = Paste
        End If

        ' Rebuilds the base entries, which also clears the items and resets 購 to False. Because of
        ' that, the block that follows appends the extras again.
        SetContextMenuCaption(ItemHelp, SList, RelInf, Master, ItemCopy, ItemCut, ItemPaste, ItemClear, ItemUndo, Esc)

        ' The separator and the three extra items are appended only while 購 is False. The
        ' ten-argument overload resets it when it clears the items, so this block runs once per rebuild.
        If 購 = False Then
            購 = True
            ' The separator is appended even when Copy, Cut and Paste are all empty, which leaves
            ' a trailing separator.
            DOPL.站(蚋, 蛞)
            If Copy IsNot Nothing AndAlso Copy.Length > 0 Then
                DOPL.站(蚋, 蛬)
                AddHandler 蛬.Click, AddressOf 湖
            End If
            If Cut IsNot Nothing AndAlso Cut.Length > 0 Then
                DOPL.站(蚋, 権)
                AddHandler 権.Click, AddressOf 湖
            End If
            If Paste IsNot Nothing AndAlso Paste.Length > 0 Then
                DOPL.站(蚋, 牽)
                AddHandler 牽.Click, AddressOf 湖
            End If
        End If
    End Sub

    '------------------------------------------------------------------
    '*  SetupMyContextMenu
    '------------------------------------------------------------------
    Protected Sub nq()
        蚋 = New ContextMenu()

        蚌 = New MenuItem()
        蚌.Header = 港
        蚶 = New MenuItem()
        蚶.Header = 溝
        蚯 = New MenuItem()
        蚯.Header = 甲
        蛄 = New MenuItem()
        蛄.Header = 皇
        蛆 = New MenuItem()
        蛆.Header = 硬
        蚰 = New MenuItem()
        蚰.Header = 稿
        蛉 = New MenuItem()
        蛉.Header = 糠
        蠣 = New MenuItem()
        蠣.Header = 紅
        蚫 = New MenuItem()
        蚫.Header = 紘
        蛔 = New Separator()
        蛩 = New MenuItem()
        蛩.Header = 行
        蛞 = New Separator()
        蛬 = New MenuItem()
        蛬.Header = 衡
        権 = New MenuItem()
        権.Header = 講
        牽 = New MenuItem()
        牽.Header = 貢

        ' Unlike SetContextMenuCaption, all eleven base entries are added unconditionally, even
        ' those whose caption fields are still Nothing, and no Click handlers are attached here.
        DOPL.站(蚋, 蚌)
        DOPL.站(蚋, 蚶)
        DOPL.站(蚋, 蚯)
        DOPL.站(蚋, 蛄)
        DOPL.站(蚋, 蛆)
        DOPL.站(蚋, 蚰)
        DOPL.站(蚋, 蛉)
        DOPL.站(蚋, 蠣)
        DOPL.站(蚋, 蚫)
        DOPL.站(蚋, 蛔)
        DOPL.站(蚋, 蛩)

        ' The extra entries are added only when the extension flags are set. Setting 購 here stops
        ' a later rebuild from adding them twice until the next clear.
        If 皈 OrElse baseFB.皃 Then
            If 購 = False Then
                購 = True
                DOPL.站(蚋, 蛞)
                DOPL.站(蚋, 蛬)
                DOPL.站(蚋, 権)
                DOPL.站(蚋, 牽)
            End If
        End If

        鐺 = New Control(ControlsC - 1) {}
        孵 = True
    End Sub

    ''' <summary>
    ''' Calls DOPL.稙 on 證() with True, records the argument in 痣, sets 痍 to 10000, and then moves
    ''' focus to 證().
    ''' </summary>
    Friend Overrides Sub 譖(ByVal 塞 As Integer)
        DOPL.稙(證(), True)
        痣 = 塞
        痍 = 10000
        ' A failure to focus is logged through DOPL.睹 and swallowed, so the caller is never
        ' interrupted.
        Try
            Dim pmFocused As Boolean = 證().Focus()
        Catch pEx As Exception
            DOPL.睹(pEx.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' An index outside 鐺 or an empty slot raises an exception, which is caught, logged and
    ''' otherwise ignored.
    ''' </summary>
    Friend Overrides Sub 譎(ByVal 塞 As Integer)
        Try
            鐺(塞).Focus()
        Catch pEx As Exception
            DOPL.睹(pEx.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the raw slot after a bounds check against ControlsC. The slot can be Nothing if
    ''' ControlSetup has not filled it yet.
    ''' </summary>
    Friend Function 岶(ByVal 塞 As Integer) As System.Windows.Controls.Control
        If 塞 >= 0 AndAlso 塞 < ControlsC Then
        Else
            Throw New WorkFrameException("85390,getCt")
        End If
        Dim Ct As System.Windows.Controls.Control = 鐺(塞)
        Return Ct
    End Function
    ''' <summary>
    ''' Same lookup as 岶; only the error code in the exception differs.
    ''' </summary>
    Protected Friend Function nm(ByVal 塞 As Integer) As System.Windows.Controls.Control
        If 塞 >= 0 AndAlso 塞 < ControlsC Then
        Else
            Throw New WorkFrameException("85392,nm")
        End If
        Dim Ct As System.Windows.Controls.Control = 鐺(塞)
        Return Ct
    End Function
    ''' <summary>
    ''' Both le overloads resolve the slot through lg, so the offset rules and range check there
    ''' apply.
    ''' </summary>
    Protected Friend Function le(ByVal 塞 As Integer) As System.Windows.Controls.Control
        Dim Ct As System.Windows.Controls.Control = 鐺(lg(塞))
        Return Ct
    End Function
    Protected Friend Function le(ByVal 妻 As Integer, ByVal 宰 As Integer) As System.Windows.Controls.Control
        Dim Ct As System.Windows.Controls.Control = 鐺(lg(妻, 宰))
        Return Ct
    End Function
    ''' <summary>
    ''' Both lf overloads resolve the slot through lh, which uses the EBodyN/TopEDe pair instead of
    ''' BodyN/TopDe.
    ''' </summary>
    Protected Friend Function lf(ByVal 塞 As Integer) As System.Windows.Controls.Control
        Dim Ct As System.Windows.Controls.Control = 鐺(lh(塞))
        Return Ct
    End Function
    Protected Friend Function lf(ByVal 妻 As Integer, ByVal 宰 As Integer) As System.Windows.Controls.Control
        Dim Ct As System.Windows.Controls.Control = 鐺(lh(妻, 宰))
        Return Ct
    End Function
    ''' <summary>
    ''' When De2 is -1 the index is used unchanged. Otherwise it is shifted by BodyN*(De-TopDe):
    ''' with 塞=2, BodyN=5, De=7 and TopDe=4 the result is 2+5*3=17, which must then be below
    ''' ControlsC or the call throws.
    ''' </summary>
    Protected Friend Function lg(ByVal 塞 As Integer) As Integer
        Dim Cx As Integer
        If De2 = -1 Then
            Cx = 塞
        Else
            Cx = 塞 + BodyN * (De - TopDe)
        End If
        If Cx >= 0 AndAlso Cx < ControlsC Then
        Else
            Throw New WorkFrameException("85396,lg")
        End If
        Return Cx
    End Function
    ''' <summary>
    ''' Same as the single-argument form, except that the caller supplies the multiplier directly:
    ''' 宰=2, 彩=3, BodyN=5 gives 17.
    ''' </summary>
    Protected Friend Function lg(ByVal 宰 As Integer, ByVal 彩 As Integer) As Integer
        Dim Cx As Integer
        If De2 = -1 Then
            Cx = 宰
        Else
            Cx = 宰 + BodyN * 彩
        End If
        If Cx >= 0 AndAlso Cx < ControlsC Then
        Else
            Throw New WorkFrameException("85397,lg")
        End If
        Return Cx
    End Function
    ''' <summary>
    ''' Offset by EBodyN*(De-TopEDe) rather than the BodyN pair. For example, 塞=1, EBodyN=4, De=6
    ''' and TopEDe=5 gives 5.
    ''' </summary>
    Protected Friend Function lh(ByVal 塞 As Integer) As Integer
        Dim Cx As Integer
        If De2 = -1 Then
            Cx = 塞
        Else
            Cx = 塞 + EBodyN * (De - TopEDe)
        End If
        If Cx >= 0 AndAlso Cx < ControlsC Then
        Else
            Throw New WorkFrameException("85398,lh")
        End If
        Return Cx
    End Function
    Protected Friend Function lh(ByVal 宰 As Integer, ByVal 彩 As Integer) As Integer
        Dim Cx As Integer
        If De2 = -1 Then
            Cx = 宰
        Else
            Cx = 宰 + EBodyN * 彩
        End If
        If Cx >= 0 AndAlso Cx < ControlsC Then
        Else
            Throw New WorkFrameException("85399,lh")
        End If
        Return Cx
    End Function
    'コントロールへのデータセット
    Friend Overrides Sub 贍(ByVal 塞 As Integer, ByVal 妻 As Integer, ByVal 宰 As Integer)
        ' A negative start or end returns silently. A start above the end just skips the loop.
        If 塞 >= 0 AndAlso 妻 >= 0 Then
        Else
            Exit Sub
        End If
        For i10 As Integer = 塞 To 妻
            ' Indices in the half-open ranges [鐐, EBodyTx) and [鐇, TailTx) are passed over.
            If i10 >= 鐐 AndAlso i10 < EBodyTx Then Continue For
            If i10 >= 鐇 AndAlso i10 < TailTx Then Continue For
            ' The loop index is mapped through 鍖 to the item index used by nb. The loop index
            ' itself is what goes to 嵒 and 巉.
            Dim Cx As Integer = 鍖(i10)
            Dim itm As ItemBase = nb(Cx)
            ' Mode 1 calls 咀 and mode 2 calls 呶 on the item first. Mode 3, or any other value,
            ' does no extra call.
            Select Case 宰
                Case 1 : itm.咀()
                Case 2 : itm.呶()
                Case 3
            End Select
            ' Type 79 is the code ControlSetup expects for a Label, so labels get no state update.
            If itm.TypeA = 79 Then Continue For
            ' Types 82/114 (RadioButton in ControlSetup) get False for 嵒 and 咢 for 巉. Type 75
            ' (CheckBox) gets only 巉. Every other type gets 嵒 with 咢 AndAlso 咐.
            If itm.TypeA = 82 OrElse itm.TypeA = 114 Then
                嵒(i10, False)
                巉(i10, itm.咢())
            ElseIf itm.TypeA = 75 Then
                巉(i10, itm.咢())
            Else
                嵒(i10, itm.咢() AndAlso itm.咐())
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns Nothing in every path. The Disposed flag makes a second call do nothing.
    ''' </summary>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Function Dispose(ByVal pm_disposing As Boolean) As FormBase
        If Disposed Then
        Else
            ' A forced garbage collection happens only for FormBaseId -1.
            If FormBaseId = -1 Then
                GC.Collect()
            End If
            Disposed = True
            ' Releases the Win32 IMM input context for the window handle 校, but only when 錏 is set
            ' and a context was obtained.
            If 錏 AndAlso Not hIMC = 0 Then
                DOPL.ImmReleaseContext(校, hIMC)
            End If
            ' pmDone decides whether 斈 runs at the end. Some local-piece branches leave it False.
            Dim pmDone As Boolean = False
            ' The first branch covers 鏈 = -1 or FormBaseId = -1. Any other form takes the shorter
            ' path below.
            If 鏈 = -1 OrElse FormBaseId = -1 Then
                ' Runs the ForAi21 sequence only when 姙 is set and DOPL.礪 and DOPL.硴(夾, 6) both
                ' yield "1"c.
                If 姙 AndAlso DOPL.礪(夾) = "1"c AndAlso DOPL.硴(夾, 6) = "1"c Then
                    ForAi21.猴 = DOPL.諠(" "c, 10)
                    ForAi21.猊 = ForAi21.狒()
                    ForAi21.猖 = ForAi21.狎(ForAi21.猴, ForAi21.猊, ForAi21.狡)
                    ForAi21.狢(ForAi21.猖, ForAi21.猴)
                End If
                ' In local-piece mode, 峭 or 畸 leaves pmDone False. If baseFB.岻 is set and baseFB.妛
                ' is not, baseFB.謖(4500) runs. Otherwise only 岔 is set.
                If Me.RunOptionLocalPiece Then
                    If 峭 Then
                    ElseIf 畸 Then
                    ElseIf baseFB.岻 AndAlso baseFB.妛 = False Then
                        baseFB.謖(4500)
                        pmDone = True
                    Else
                        岔 = True
                    End If
                Else
                    pmDone = True
                End If
                ' DOPL.繻 runs only for FormBaseId -1, after the branch above.
                If FormBaseId = -1 Then
                    DOPL.繻()
                End If
            Else
                ' For other forms in local-piece mode, 謚(4400) runs before 賤. pmDone is set
                ' between the two calls.
                If Me.RunOptionLocalPiece Then
                    謚(4400)
                    pmDone = True
                    賤()
                Else
                    pmDone = True
                End If
            End If
            If pmDone Then
                斈()
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' OrElse binds looser than AndAlso, so Left is chosen when 喩=0 or when (娉 and 喃=1). With 喩=1,
    ''' 娉 True and 喃=1 the result is Left, not Right. Any 喩 other than 0 or 1 that misses the 娉 case
    ''' throws.
    ''' </summary>
    Private Function 郊(ByVal 塞 As Integer) As System.Windows.HorizontalAlignment
        Dim itm As ItemBase = nb(塞)
        If itm.喩 = 0 OrElse 娉 AndAlso itm.喃 = 1 Then
            Return HorizontalAlignment.Left
        ElseIf itm.喩 = 1 Then
            Return HorizontalAlignment.Right
        Else
            Throw New WorkFrameException("59110,getAlign")
        End If
    End Function
    ''' <summary>
    ''' Applies the same Left/Right rule as 郊, combined with the current vertical value. Only
    ''' Bottom, Center and Top are handled; Stretch, or an unmatched horizontal case, ends in the
    ''' 59120 exception.
    ''' </summary>
    Private Sub 酵(ByVal 塞 As Integer, ByVal 妻 As ContentControl,
        ByVal 宰 As HorizontalAlignment, ByVal 彩 As VerticalAlignment)
        Dim itm As ItemBase = nb(塞)
        If 彩 = VerticalAlignment.Bottom Then
            If itm.喩 = 0 OrElse 娉 AndAlso itm.喃 = 1 Then
                妻.VerticalContentAlignment = VerticalAlignment.Bottom
                妻.HorizontalContentAlignment = HorizontalAlignment.Left
                Exit Sub
            ElseIf itm.喩 = 1 Then
                妻.VerticalContentAlignment = VerticalAlignment.Bottom
                妻.HorizontalContentAlignment = HorizontalAlignment.Right
                Exit Sub
            End If
        ElseIf 彩 = VerticalAlignment.Center Then
            If itm.喩 = 0 OrElse 娉 AndAlso itm.喃 = 1 Then
                妻.VerticalContentAlignment = VerticalAlignment.Center
                妻.HorizontalContentAlignment = HorizontalAlignment.Left
                Exit Sub
            ElseIf itm.喩 = 1 Then
                妻.VerticalContentAlignment = VerticalAlignment.Center
                妻.HorizontalContentAlignment = HorizontalAlignment.Right
                Exit Sub
            End If
        ElseIf 彩 = VerticalAlignment.Top Then
            If itm.喩 = 0 OrElse 娉 AndAlso itm.喃 = 1 Then
                妻.VerticalContentAlignment = VerticalAlignment.Top
                妻.HorizontalContentAlignment = HorizontalAlignment.Left
                Exit Sub
            ElseIf itm.喩 = 1 Then
                妻.VerticalContentAlignment = VerticalAlignment.Top
                妻.HorizontalContentAlignment = HorizontalAlignment.Right
                Exit Sub
            End If
        End If
        Throw New WorkFrameException("59120,setAlign")
    End Sub

    ''' <summary>
    ''' Binds a designer control to slot pm_Tx of 鐺, while the item is looked up at 鍖(pm_Tx). A type
    ''' mismatch when pm_De is 0 only reports through 貳; the control is still stored.
    ''' </summary>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Sub ControlSetup(ByVal pm_control As Control, ByVal pm_Tx As Integer, ByVal pm_De As Integer)
        孳("ControlSetup")
        瓲("ControlSetup")
        Dim Cx As Integer = 鍖(pm_Tx)
        Dim itm As ItemBase = nb(Cx)
        ' CheckBox and RadioButton are tested in separate branches, so each control falls into
        ' exactly one of them; any other type ends in the 91110 exception.
        If TypeOf pm_control Is TextBox Then
            If pm_De = 0 AndAlso itm.TypeA <> 67 Then
                貳("コントロール " & DOPL.竓(pm_control) & " の種類が変更されたので､ プログラムの再合成とビルドが必要です。")
            End If
            Dim tx As TextBox = CType(pm_control, TextBox)

            DOPL.祚(tx, pm_Tx)

            Dim pc As TextBox = CType(pm_control, TextBox)
            pc.HorizontalContentAlignment = 郊(Cx)
            ' The text box's 卅 code must be 76, 85 or 45, and each picks a different DOPL value
            ' for 巍. Any other code throws after the alignment is already set but before the slot
            ' is filled.
            Select Case getRI(GetQxFromPx(Cx)).卅
                Case 76 : 巍(pc, DOPL.罎)
                Case 85 : 巍(pc, DOPL.罐)
                Case 45 : 巍(pc, DOPL.网)
                Case Else : Throw New WorkFrameException("22810,ControlSetup")
            End Select
            鐺(pm_Tx) = tx
            ' Only text boxes are also registered with their item through 嗟.
            itm.嗟(tx)
        ElseIf TypeOf pm_control Is Label Then
            If pm_De = 0 AndAlso itm.TypeA <> 79 Then
                貳("コントロール " & DOPL.竓(pm_control) & " の種類が変更されたので､ プログラムの再合成とビルドが必要です。")
            End If
            Dim lb As Label = CType(pm_control, Label)
            酵(Cx, lb, lb.HorizontalContentAlignment, lb.VerticalContentAlignment)
            DOPL.祚(lb, pm_Tx)
            鐺(pm_Tx) = lb
        ElseIf TypeOf pm_control Is ListBox Then
            If pm_De = 0 AndAlso itm.TypeA <> 76 Then
                貳("コントロール " & DOPL.竓(pm_control) & " の種類が変更されたので､ プログラムの再合成とビルドが必要です。")
            End If
            Dim lsb As ListBox = CType(pm_control, ListBox)
            DOPL.祚(lsb, pm_Tx)
            鐺(pm_Tx) = lsb
        ElseIf TypeOf pm_control Is ComboBox Then
            ' When DOPL.礫 is true the item is expected to be type 67, otherwise 73. The check runs
            ' only for pm_De 0.
            If pm_De = 0 Then
                If DOPL.礫(CType(pm_control, ComboBox)) Then
                    If itm.TypeA <> 67 Then
                        貳("コントロール " & DOPL.竓(pm_control) & " の種類またはプロパティが変更されたので､ プログラムの再合成とビルドが必要です。")
                    End If
                ElseIf Not DOPL.礫(CType(pm_control, ComboBox)) Then
                    If itm.TypeA <> 73 Then
                        貳("コントロール " & DOPL.竓(pm_control) & " の種類またはプロパティが変更されたので､ プログラムの再合成とビルドが必要です。")
                    End If
                Else
                    貳("コントロール " & DOPL.竓(pm_control) & " のプロパティ DropDownStyle の値 Simple はサポートされていないものなので､ これを変更してからプログラムの再合成を行うことが必要です。")
                End If
            End If
            Dim cmb As ComboBox = CType(pm_control, ComboBox)
            DOPL.祚(cmb, pm_Tx)
            ' When DOPL.礫 is true, DOPL.祚 is also applied to the part that DOPL.閻 returns, not
            ' just to the combo box.
            If DOPL.礫(cmb) Then
                DOPL.祚(DOPL.閻(cmb), pm_Tx)
            End If
            鐺(pm_Tx) = cmb
        ElseIf TypeOf pm_control Is CheckBox Then
            Dim cb As CheckBox = CType(pm_control, CheckBox)
            ' Any of 功, 効 or 勾 requires type 75. A check box matching none of them gets the
            ' FlatStyle message instead.
            If pm_De = 0 Then
                If 功(cb) Then
                    If itm.TypeA <> 75 Then
                        貳("コントロール " & DOPL.竓(cb) & " の種類またはプロパティが変更されたので､ プログラムの再合成とビルドが必要です。")
                    End If
                ElseIf 効(cb) Then
                    If itm.TypeA <> 75 Then
                        貳("コントロール " & DOPL.竓(cb) & " の種類またはプロパティが変更されたので､ プログラムの再合成とビルドが必要です。")
                    End If
                ElseIf 勾(cb) Then
                    If itm.TypeA <> 75 Then
                        貳("コントロール " & DOPL.竓(cb) & " の種類またはプロパティが変更されたので､ プログラムの再合成とビルドが必要です。")
                    End If
                Else
                    貳("コントロール " & DOPL.竓(cb) & " のプロパティ FlatStyle の値 System はサポートされていないものなので､ これを変更してからプログラムの再合成を行うことが必要です。")
                End If
            End If
            DOPL.祚(cb, pm_Tx)
            鐺(pm_Tx) = cb
        ElseIf TypeOf pm_control Is RadioButton Then
            ' A radio button is accepted with either type code 82 or 114, the same pair 贍 handles.
            If pm_De = 0 AndAlso itm.TypeA <> 82 AndAlso itm.TypeA <> 114 Then
                貳("コントロール " & DOPL.竓(pm_control) & " の種類が変更されたので､ プログラムの再合成とビルドが必要です。")
            End If
            Dim rbt As RadioButton = CType(pm_control, RadioButton)
            DOPL.祚(rbt, pm_Tx)
            鐺(pm_Tx) = rbt
        Else
            Throw New WorkFrameException("91110,ControlSetup")
        End If
    End Sub
    ''' <summary>
    ''' Attaches the caption label and button to the RepItem for pm_Qx, replacing any earlier ones.
    ''' </summary>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Sub CaptionSetup(ByVal pm_Qx As Integer, ByVal pm_label As Control, ByVal pm_button As Control)
        Dim RI As RepItem = getRI(pm_Qx)
        RI.區 = pm_label
        RI.匸 = pm_button
    End Sub

    ''' <summary>
    ''' A non-positive 妻 returns 0. When 奐 is set and the string is empty, 妻 comes back unclamped.
    ''' Otherwise 妻 is clamped to the length (9 with length 4 gives 4), then raised by one if DOPL.硴
    ''' at the next position gives a backslash, and lowered by one if it gives a comma at the
    ''' current position.
    ''' </summary>
    Friend Function 岑(ByVal 塞 As String, ByVal 妻 As Integer) As Integer
        Dim tx As Integer = 妻
        If tx <= 0 Then Return 0
        If 奐 AndAlso 塞.Length = 0 Then Return tx
        If tx > 塞.Length Then tx = 塞.Length
        If DOPL.硴(塞, tx + 1) = "\"c Then tx += 1
        If DOPL.硴(塞, tx) = ","c Then tx -= 1
        Return tx
    End Function

    Private Sub 鉱()

    End Sub

    '指示コントロールの使用禁止
    Public Sub DisableObjectsInForm(ByVal pm_exclude As Object)
        ' Wraps a single exclusion in an array so both overloads share one path.
        Me.DisableObjectsInForm(New Object() {pm_exclude})
    End Sub
    ''' <summary>
    ''' 砿 being non-Nothing marks an open disable, so EnableObjectsInForm must run between two
    ''' calls.
    ''' </summary>
    Public Sub DisableObjectsInForm(ByVal pm_excludes As Object())
        If 砿 Is Nothing Then
        Else
            Throw New WorkFrameException("｢DisableObjectsInForm が続けて呼び出されました (DisableObjectsInForm)｣")
        End If
        項 = Px
        鋼 = New DOPL.ListWrapper()
        閤 = New DOPL.ListWrapper()
        降 = New DOPL.ListWrapper()
        ' Exclusions are validated before 砿 is created. If validation throws, 砿 stays Nothing and
        ' the call can be retried.
        For Each pmObject As Object In pm_excludes
            香(pmObject)
        Next
        砿 = New DOPL.ListWrapper
        潦.Focus()
        合(myForm)
    End Sub
    ''' <summary>
    ''' 鋼 holds excluded buttons and 閤 excluded menu items. 合 compares against both by reference.
    ''' </summary>
    Private 鋼 As DOPL.ListWrapper
    Private 閤 As DOPL.ListWrapper
    Private 降 As DOPL.ListWrapper
    ''' <summary>
    ''' Buttons must also pass the name check in 高. Menu items are accepted as they are. Any other
    ''' type clears 鋼 and throws.
    ''' </summary>
    Private Sub 香(ByVal 塞 As Object)
        If TypeOf 塞 Is Button AndAlso 高(CType(塞, Control)) Then
            鋼.Add(塞)
        ElseIf TypeOf 塞 Is MenuItem Then
            閤.Add(塞)
        Else
            剛()
            Throw 劫(塞)
        End If
    End Sub
    ''' <summary>
    ''' Only True or an exception comes out. A name that starts with "cm_" or "cs_" in any letter
    ''' case passes, e.g. "CM_Save".
    ''' </summary>
    Private Function 高(ByVal 塞 As Control) As Boolean
        Dim strName As String = DOPL.竓(塞)
        If strName IsNot Nothing Then
            Dim strNameLower As String = strName.ToLower()
            If strNameLower.StartsWith("cm_") OrElse strNameLower.StartsWith("cs_") Then
                Return True
            End If
        End If
        剛()
        Throw 号(strName)
    End Function
    Private Sub 剛()
        鋼 = Nothing
    End Sub
    Private Function 劫(ByVal 塞 As Object) As WorkFrameException
        Dim myType As String = 塞.GetType().FullName
        Return New WorkFrameException("｢除外する指示コントロールのパラメタとして指定できない型 (" & myType & ") のオブジェクトです (DisableObjectsInForm)｣")
    End Function
    Private Function 号(ByVal 塞 As String) As WorkFrameException
        Return New WorkFrameException("｢除外する指示コントロールのパラメタとして使用できない名前 (" & 塞 & ") のコントロールが指定されました (DisableObjectsInForm)｣")
    End Function
    ''' <summary>
    ''' An excluded object returns False. That value then travels up and keeps its ancestors
    ''' enabled.
    ''' </summary>
    Private Function 合(ByVal 塞 As Object) As Boolean
        For Each pmObj As Object In 鋼
            If pmObj Is 塞 Then
                Return False
            End If
        Next
        For Each pmObj As Object In 閤
            If pmObj Is 塞 Then
                Return False
            End If
        Next
        Dim pmRet As Boolean = True
        ' The logical children are visited first; "And" rather than "AndAlso" visits every child,
        ' and an excluded one below keeps this element and its ancestors enabled.
        If TypeOf 塞 Is DependencyObject Then
            For Each pmChild As Object In LogicalTreeHelper.GetChildren(CType(塞, DependencyObject))
                pmRet = 合(pmChild) And pmRet
            Next
        End If
        ' myForm is never disabled itself, and only UIElements are recorded, each one before it is
        ' disabled, so EnableObjectsInForm can restore it.
        If 塞 Is 潦 Then
        ElseIf pmRet AndAlso 塞 IsNot myForm AndAlso TypeOf 塞 Is System.Windows.UIElement Then
            Dim eControl As System.Windows.UIElement = CType(塞, System.Windows.UIElement)
            Dim pmUser As New ControlEnabled(eControl)
            砿.Add(pmUser)
            DOPL.諄(eControl, False)
        End If
        Return pmRet
    End Function
    Private Function 拷(ByVal 妻 As Control) As Boolean
        Dim AControl As Boolean = False
        Return AControl
    End Function
    Private Function 濠(ByVal 宰 As Control) As Boolean
        Dim AControl As Boolean = False
        Return AControl
    End Function
    ''' <summary>
    ''' Holds ControlEnabled records in the order elements were disabled. It is Nothing whenever no
    ''' disable is open.
    ''' </summary>
    Private 砿 As DOPL.ListWrapper = Nothing
    ''' <summary>
    ''' Px captured by DisableObjectsInForm. A value of 0 or more makes EnableObjectsInForm refocus
    ''' that item.
    ''' </summary>
    Private 項 As Integer
    ''' <summary>
    ''' Fails unless DisableObjectsInForm opened a record list.
    ''' </summary>
    Public Sub EnableObjectsInForm()
        If 砿 Is Nothing Then
            Throw New WorkFrameException("｢DisableObjectsInForm が呼び出された後でないと使えません (EnableObjectsInForm)｣")
        End If
        ' Each recorded element is restored through 屶 in the order it was disabled. Clearing 砿
        ' afterwards lets DisableObjectsInForm run again.
        For iPointer As Integer = 0 To 砿.稷() - 1
            CType(砿.窘(iPointer), ControlEnabled).屶()
        Next
        砿 = Nothing
        ' Focus goes back to the control at slot 贄(項), the index captured when the form was
        ' disabled.
        If 項 >= 0 Then
            鐺(贄(項)).Focus()
        End If
    End Sub

    'ボタンクリック
    Public Sub PerformClick(ByVal pm_button As Button)
        ' Clicks only when DOPL.竊 and DOPL.窰 both hold for the button; otherwise it returns
        ' quietly.
        If DOPL.竊(pm_button) AndAlso DOPL.窰(pm_button) Then
        Else
            Exit Sub
        End If
        ' Invokes the button through its UI Automation peer, which raises Click as a user press
        ' would, instead of calling the handler directly.
        Dim peerButton As AutomationPeer = UIElementAutomationPeer.CreatePeerForElement(pm_button)
        Dim iP As IInvokeProvider = CType(peerButton.GetPattern(PatternInterface.Invoke), IInvokeProvider)
        If iP IsNot Nothing Then
            iP.Invoke()
        End If
    End Sub

    ''' <summary>
    ''' Marks every command it handles as executable.
    ''' </summary>
    Protected Sub CanCommandExecute(ByVal 塞 As Object, ByVal 妻 As System.Windows.Input.CanExecuteRoutedEventArgs)
        妻.CanExecute = True
    End Sub

    'メニュー ショートカットの実行
    Protected Sub ProcessMenuShortcut(ByVal 塞 As System.Windows.Input.KeyEventArgs)
        ' The effective key is worked out first. During IME composition (麹 True) the ImeProcessed
        ' placeholder is kept, and Alt combinations arrive as Key.System with the real key in
        ' SystemKey.
        Dim mods As System.Windows.Input.ModifierKeys = 塞.KeyboardDevice.Modifiers
        Dim strokeKey As System.Windows.Input.Key = 塞.Key
        If strokeKey = Key.ImeProcessed AndAlso 麹 = False Then
            strokeKey = 塞.ImeProcessedKey
        End If
        If 塞.Key = Key.System Then
            strokeKey = 塞.SystemKey
        End If
        ' A lone modifier press never matches a shortcut, so it returns before the search.
        If strokeKey = Key.LeftShift OrElse strokeKey = Key.RightShift Then
            Exit Sub
        End If
        If strokeKey = Key.LeftCtrl OrElse strokeKey = Key.RightCtrl Then
            Exit Sub
        End If
        If strokeKey = Key.LeftAlt OrElse strokeKey = Key.RightAlt Then
            Exit Sub
        End If
        ' The first pair matching key and modifiers wins. The event is marked handled even when
        ' its menu item is disabled, so a disabled shortcut is swallowed rather than passed on.
        For iMenuEntry As Integer = 0 To 元.稷 - 1
            Dim pmPair As MenuShortcutPair = CType(元.窘(iMenuEntry), MenuShortcutPair)
            If pmPair.刮(strokeKey, mods) Then
                Dim pmMenuItem As MenuItem = pmPair.刪()
                If pmMenuItem.IsEnabled Then
                    ko(pmMenuItem)
                End If
                塞.Handled = True
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' 現 counts 轟 entries; 轟 passes the count from before each entry to 五.
    ''' </summary>
    Private 現 As Integer
    Friend 麼 As Integer
    Private 瑚 As Boolean
    Friend 峭 As Boolean
    Protected hIMC As Integer
    Private 校 As IntPtr
    Protected EditText As Boolean
    Private 浩 As Boolean
    Private 港 As String
    Private 溝 As String
    Private 甲 As String
    Private 皇 As String
    Private 硬 As String
    Private 稿 As String
    Private 糠 As String
    Private 紅 As String
    Private 紘 As String
    Private 行 As String
    Private 衡 As String
    Private 講 As String
    Private 貢 As String
    Private 購 As Boolean
    Friend 岻 As Boolean
    Friend 妛 As Boolean
    Friend 岔 As Boolean
    Public Disposed As Boolean
    Private 麹 As Boolean
    Private 克 As Integer
    Private 刻 As String
    Private 告 As Integer
    Private 国 As Boolean
    ''' <summary>
    ''' Shared across all instances: while True, 轟 does nothing on any form.
    ''' </summary>
    Private Shared 絃 As Boolean
    Private 元 As DOPL.ListWrapper
    ''' <summary>
    ''' 五 receives the pre-increment count and runs whether or not 檎 threw, because the exception is
    ''' caught by ni first.
    ''' </summary>
    Private Sub 轟(ByVal 塞 As Object, ByVal 妻 As EventArgs)
        If 絃 Then
        Else
            Dim pmCurrent As Integer = 現 : 現 += 1
            Try
                瑚 = True
                檎(塞, 妻)
            Catch pmEx As Exception
                ni(pmEx)
            End Try
            五(pmCurrent)
        End If
    End Sub
#Region "フリガナ取得"
    ''' <summary>
    ''' At composition start the current 麼 is saved in 克 and the text and caret are snapshotted, so
    ''' commit can rebuild from them. 麼 and 国 are reset for this composition.
    ''' </summary>
    Private Sub 穀(ByVal 塞 As Object, ByVal 妻 As System.Windows.Input.TextCompositionEventArgs)
        DOPL.睹("EH_CompositionInputStart")
        麹 = True
        furiganaString = 妻.Text
        克 = 麼
        If TypeOf 塞 Is TextBox Then
            Dim txtbox As TextBox = CType(塞, TextBox)
            刻 = txtbox.Text
            告 = txtbox.SelectionStart
        End If
        麼 = 0
        国 = False
    End Sub
    ''' <summary>
    ''' furiganaString is replaced only when 黒 accepts the candidate. 国 records that a non-empty
    ''' composition was seen.
    ''' </summary>
    Private Sub 酷(ByVal 塞 As Object, ByVal 妻 As System.Windows.Input.TextCompositionEventArgs)
        '候補.
        DOPL.睹("フリガナ候補=""" & 妻.TextComposition.CompositionText & """")
        If 黒(妻.TextComposition.CompositionText) Then
            furiganaString = 妻.TextComposition.CompositionText
            DOPL.睹("フリガナ更新!!")
        End If
        If 妻.TextComposition.CompositionText.Length > 0 Then
            国 = True
        End If
    End Sub
    ''' <summary>
    ''' At commit, 麼 is restored from 克 only if a non-empty composition was seen. Text is rebuilt
    ''' only when that value is 1 and the sender is a TextBox.
    ''' </summary>
    Private Sub 鵠(ByVal 塞 As Object, ByVal 妻 As System.Windows.Input.TextCompositionEventArgs)
        'TextInput
        DOPL.睹("EH_CompositionInputCommit : " & 妻.Text)
        麹 = False
        EditText = True
        If 国 Then
            麼 = 克
            If 麼 = 1 AndAlso TypeOf 塞 Is TextBox Then
                Dim 宰 As Integer = 妻.Text.Length

                Dim txtbox As TextBox = CType(塞, TextBox)
                ' With caret 告=3, committed length 2 and a 10-character snapshot, 3+2 is not above
                ' 10, so the snapshot tail from position 6 is kept. With 告=9 the sum 11 exceeds
                ' 10, so the text ends with the committed text.
                If 告 + 宰 > 刻.Length Then
                    txtbox.Text = DOPL.磅(刻, 告) & 妻.Text
                    DOPL.諳(txtbox, txtbox.Text.Length, 麼)
                Else
                    txtbox.Text = DOPL.磅(刻, 告) & 妻.Text & DOPL.謔(刻, 告 + 宰 + 1)
                    DOPL.諳(txtbox, 告 + 宰, 麼)
                End If
            End If
        End If
        国 = False
    End Sub
#End Region
End Class
