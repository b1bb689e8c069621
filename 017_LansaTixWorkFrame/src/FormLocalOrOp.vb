' Manages the local-operation layer of a FormPlatform form: it builds a bit mask of the
' input-assist actions that are possible right now, writes item values into their controls, and
' maintains the detail rows of a body section and an extension (E) body section. Two index spaces
' are in play: item indexes (Px, BodyPx, EBodyPx, TailPx, with BodyV and EBodyV items per row) and
' control indexes (Tx, BodyTx, EBodyTx, TailTx, with BodyN and EBodyN controls per row), and 徇
' converts the first into the second. Row maintenance is built on 頃, which copies one row over the
' current row De. 港 uses it bottom-up to open a gap and 魂 uses it top-down to close one. 椌 chains
' 告, 魂, 港 and 項 to move a row, with 呷 as the holding area, and the section to work on is chosen
' from Tx. Most row steps set 枕 and 幅 around the copying and end by calling 倣.
Imports System.Windows.Forms

Partial Public MustInherit Class FormLocalOrOp
Inherits FormPlatform

    Private Const 権 As Short = -1 'F20対応 20080101


    '(100116)ブロック指定での明細行削除対応
    Public UndoDeNo As Int32
    Public UndoEDeNo As Int32

    '(100116)ブロック指定での明細行削除対応
    Public UndoDeOp As Int32 = 0
    Public UndoEDeOp As Int32 = 0
    ''' <summary>
    ''' With 顕, mu offers undo only if row UndoDeNo / UndoEDeNo is blank by 糊 / 呉 and not past the
    ''' last row. With 限 the allowed row limit depends on whether 蓆 / 葆 is negative.
    ''' </summary>
    Private Const 顕 As Int32 = 1      '削除取り消し
    Private Const 限 As Int32 = 2      '削除によるＵｎｄｏ

    '(100203)ブロック指定での明細行削除対応
    Friend 椰 As Int32 = 0        'DeUpMemory
    Friend 椚 As Int32 = 0        'EDeUpMemory
    Friend 檮 As Int32 = 0

    Public ServerCheck As Int32 = 0

    Private 簑 As Int32 = 0

    Private 簟 As Int32 = 0

    Public BodyBlockNo As Int32

    Public EBodyBlockNo As Int32

    'PageUpDown
    Public PageUpDownObject As Int32

    Private 鸛 As Int32 = 3

    ''' <summary>
    ''' CLOSE_* values are Int32 so that three outcomes (-1, 1, 0) can be returned. BEGINPRG_* and
    ''' OPEN_* are Boolean allow/deny pairs.
    ''' </summary>
    Public Const BEGINPRG_Allow As Boolean = True
    Public Const BEGINPRG_Deny As Boolean = False
    Public Const CLOSE_Allow As Int32 = -1
    Public Const CLOSE_Hide As Int32 = 1
    Public Const CLOSE_Deny As Int32 = 0
    Public Const OPEN_Allow As Boolean = True
    Public Const OPEN_Deny As Boolean = False

    Protected Friend SilentBatch As Boolean

    ''' <summary>
    ''' Passes every argument straight to the FormPlatform constructor; no state of this class is
    ''' set here.
    ''' </summary>
    Protected Sub New(ByVal baseForm As FormBase, ByVal ownerForm As System.Windows.Forms.Form, ByVal container As System.ComponentModel.IContainer, ByVal ctlFirst As System.Windows.Forms.Control, ByVal ctlSecond As System.Windows.Forms.Control, ByVal vScrollBody As System.Windows.Forms.VScrollBar, ByVal vScrollEBody As System.Windows.Forms.VScrollBar)
        MyBase.New(baseForm, ownerForm, container, ctlFirst, ctlSecond, vScrollBody, vScrollEBody)
    End Sub

    ''' <summary>
    '''   入力補助ライン共通処理
    ''' </summary>
    ''' <returns>入力補助の各状態を表すビットフラグ</returns>
    Protected Function mu() As Int32
        ' Each constant is a distinct power of two, and each is added to F at most once, so the +=
        ' steps below act as a bitwise OR and callers can test bits one by one. For example, if
        ' only NORMAL_F and TEXT_F apply, mu returns 3.
        Const NORMAL_F As Int32 = &H1            '1:編集状態
        Const TEXT_F As Int32 = &H2              '2:テキスト状態
        Const TEXT_CutPastF As Int32 = &H4       '4:テキスト準備
        Const TEXT_BackSkipF As Int32 = &H8      '8
        Const NUM_CutF As Int32 = &H10           '16
        Const NUM_PasteF As Int32 = &H20         '32
        Const In_UpF As Int32 = &H40             '64:行コピーＵｐ
        Const In_DownF As Int32 = &H80           '128:行コピーＤｏｗｎ
        Const In_DelF As Int32 = &H100           '256:行削除
        Const UNDO_F As Int32 = &H200            '512
        Const In_PasteF As Int32 = &H400         '1024
        Const NAME_F As Int32 = &H800            '2048
        Const TEXT_CopyF As Int32 = &H1000       '4096:テキストコピー準備
        Const TEXT_DeOnF As Int32 = &H2000       '8192
        Const COMBO_LIST_ON_F As Int32 = &H4000  '16384
        Const TEXT_CUT_ON_F As Int32 = &H8000    '32768
        Const TEXT_PASTE_ON_F As Int32 = &H10000 '65536

        Dim F As Int32 = 0

        ' NORMAL_F depends only on Mode, so it is set even when no control has focus.
        Dim NCheck As Boolean = Mode >= 3

        If NCheck Then
            F += NORMAL_F
        End If

        Dim TCheck_Text As Boolean = False
        Dim TCheck_CutPast As Boolean = False
        Dim TCheck_BackSkip As Boolean = False
        Dim TCheck_NumCut As Boolean = False
        Dim TCheck_NumPaste As Boolean = False
        Dim TCheck_Named As Boolean = False
        Dim TCheck_Copy As Boolean = False
        Dim TCheck_DeOn As Boolean = False


        ' All TCheck_* flags below stay False unless 遣 is set and Tx is a valid control index (0
        ' to ControlsC - 1).
        If 遣 AndAlso 0 <= Tx AndAlso Tx < ControlsC Then            'コントロールにフォーカスが当たっている時

            ' Item attributes come from nb(Px), while the text being tested comes from 篆(Tx). Px
            ' and Tx are used side by side for the same focused field.
            Dim obI As ItemBase = nb(Px)
            Dim sAx As String = 篆(Tx)

            ' Any non-blank text (after Trim) sets NAME_F. TEXT_F needs either 勳, or obI.鼠()
            ' together with a positive 緇(Tx).
            If Not sAx Is Nothing AndAlso sAx.Trim.Length <> 0 Then
                If 勳 Then
                    TCheck_Text = True
                ElseIf obI.鼠() Then
                    If 緇(Tx) > 0 Then
                        TCheck_Text = True
                    End If
                End If
                TCheck_Named = True
            End If

            ' Cut, paste and copy readiness requires three things: the control from
            ' FormPlatform.箝(myForm) is a TextBoxBase, obI.半(Mode) holds, and FormSuper.様 accepts
            ' the item's 餓 for ActiveBlockNo.
            If TypeOf FormPlatform.箝(myForm) Is System.Windows.Forms.TextBoxBase AndAlso
               obI.半(Mode) AndAlso
               FormSuper.様(obI.餓, ActiveBlockNo) Then

                If Not sAx Is Nothing AndAlso sAx.Trim.Length <> 0 Then

                    ' With 勳, copy and cut/paste are both offered. Otherwise both require Not
                    ' obI.款, and cut/paste also needs 緇(Tx) > 0.
                    If 勳 Then
                        TCheck_CutPast = True
                        TCheck_Copy = True
                    ElseIf Not obI.款 Then
                        If 緇(Tx) > 0 AndAlso Not obI.款 Then
                            TCheck_CutPast = True
                        End If
                        TCheck_Copy = True
                    End If
                End If

                ' BackSkip and DeOn are always set together here, and they do not depend on the
                ' text being non-blank.
                If DOPL.粽() Then

                    If 勳 Then
                        TCheck_BackSkip = True
                        TCheck_DeOn = True
                    ElseIf Not obI.款 Then
                        TCheck_DeOn = True
                        TCheck_BackSkip = True
                    End If
                End If
            End If


            ' NUM_CutF is withheld for items whose StatusC is 8.
            If obI.溌(Mode) AndAlso
               FormSuper.様(obI.餓, ActiveBlockNo) AndAlso
                obI.StatusC <> 8 Then
                TCheck_NumCut = True
            End If

            If obI.溌(Mode) AndAlso
                FormSuper.様(obI.餓, ActiveBlockNo) Then

                ' NUM_PasteF is offered outright for StatusC 0 to 2. For higher StatusC it needs a
                ' non-zero ExStatus and 猫(cuVal, exVal) returning False.
                If obI.StatusC <= 2 Then
                    TCheck_NumPaste = True

                ElseIf obI.ExStatus <> 0 Then

                    If Not obI.猫(obI.cuVal, obI.exVal) Then        'データが変更されている
                        TCheck_NumPaste = True
                    End If

                End If
            End If

        End If

        If TCheck_Text Then        'テキスト状態

            F += TEXT_F
        End If

        If TCheck_CutPast Then     'テキスト準備状態

            F += TEXT_CutPastF
        End If

        If TCheck_BackSkip Then

            F += TEXT_BackSkipF
        End If

        If TCheck_NumCut Then

            F += NUM_CutF
        End If

        If TCheck_NumPaste Then

            F += NUM_PasteF
        End If

        If TCheck_Named Then

            F += NAME_F
        End If

        If TCheck_Copy Then        'テキストコピー準備状態

            F += TEXT_CopyF
        End If

        If TCheck_DeOn Then

            F += TEXT_DeOnF
        End If

        Dim NCheck_Help_Down As Boolean = False
        Dim NCheck_Help_Up As Boolean = False
        Dim NCheck_Help_Del As Boolean = False

        ' The focused row is (Tx - BodyTx) \ BodyN + TopDe, using integer division. Example:
        ' BodyTx 10, BodyN 4, Tx 17, TopDe 5 gives 7 \ 4 + 5 = 6, and copy-down is offered only if
        ' 6 < LastDe.
        If BodyN > 0 Then                        'ボディ部が定義されている時

            If 遣 AndAlso Tx >= BodyTx AndAlso Tx < EBodyTx Then    'フォーカスがボディ部にある時

                ' Mode 3 is excluded from every row operation, even though it does set NORMAL_F.
                If Mode <> 3 Then

                    ' Copy-up needs a row above, so it is withheld when De is 0.
                    If De <> 0 Then
                        NCheck_Help_Up = True           '行コピーＵｐ
                    End If

                    If ((Tx - BodyTx) \ BodyN + TopDe) < LastDe Then
                        NCheck_Help_Down = True         '行コピーＤｏｗｎ

                        ' The Tx range test repeats the outer one, so only 糊(De) decides here.
                        ' Deleting is offered only for a non-blank row that has a following row.
                        If Tx >= BodyTx AndAlso Tx < EBodyTx AndAlso Not 糊(De) Then

                            '(100116)ブロック指定での明細行削除対応
                            NCheck_Help_Del = True      '行削除

                        End If

                    End If

                End If

            End If
        End If

        ' Mirrors the body logic using EBodyTx to TailTx, EBodyN, TopEDe, LastEDe and 呉. The two
        ' Tx ranges do not overlap, so only one section can set the row flags for a given Tx.
        If EBodyN > 0 Then   'エクステンションボディ部が定義されている時

            If 遣 AndAlso Tx >= EBodyTx AndAlso Tx < TailTx Then    'フォーカスがエクステンションボディ部にある時

                If Mode <> 3 Then
                    If De <> 0 Then
                        NCheck_Help_Up = True           '行コピーＵｐ
                    End If

                    If ((Tx - EBodyTx) \ EBodyN + TopEDe) < LastEDe Then '次行が存在する時
                        NCheck_Help_Down = True         '行コピーＤｏｗｎ

                        If Tx >= EBodyTx AndAlso Tx < TailTx AndAlso Not 呉(De) Then

                            '(100116)ブロック指定での明細行削除対応
                            NCheck_Help_Del = True      '行削除

                        End If

                    End If
                End If


            End If
        End If


        If NCheck_Help_Up Then          '行コピーＵｐ

            F += In_UpF

        End If

        If NCheck_Help_Down Then        '行コピーＤｏｗｎ

            F += In_DownF

        End If

        If NCheck_Help_Del Then         '行削除

            '(100116)ブロック指定での明細行削除対応
            F += In_DelF

        End If

        '(100116)ブロック指定での明細行削除対応
        Dim TCheck_UndoDel As Boolean = False


        ' For 限 the limit tightens when 蓆 is non-negative. Example: with LastDe 5 and UndoDeNo 5,
        ' undo is offered only while 蓆 < 0.
        If BodyN > 0 Then
            If Mode <> 3 Then
                If UndoDeOp = 顕 Then
                    If 糊(UndoDeNo) Then
                        If UndoDeNo <= LastDe Then
                            TCheck_UndoDel = True
                        End If
                    End If
                ElseIf UndoDeOp = 限 Then
                    If 蓆 >= 0 Then
                        If UndoDeNo < LastDe Then
                            TCheck_UndoDel = True
                        End If
                    Else
                        If UndoDeNo <= LastDe Then
                            TCheck_UndoDel = True
                        End If
                    End If
                End If
            End If
        End If

        ' The E body check mirrors the body check with 葆 and LastEDe. Either section alone is
        ' enough to set the single UNDO_F bit.
        If EBodyN > 0 Then
            If Mode <> 3 Then
                If UndoEDeOp = 顕 Then
                    If 呉(UndoEDeNo) Then
                        If UndoEDeNo <= LastEDe Then
                            TCheck_UndoDel = True
                        End If
                    End If
                ElseIf UndoEDeOp = 限 Then
                    If 葆 >= 0 Then
                        If UndoEDeNo < LastEDe Then
                            TCheck_UndoDel = True
                        End If
                    Else
                        If UndoEDeNo <= LastEDe Then
                            TCheck_UndoDel = True
                        End If
                    End If
                End If
            End If
        End If

        If TCheck_UndoDel Then
            F += UNDO_F
        End If

        Dim TCHeck_InPaste As Boolean = False


        ' Paste-in is considered when 勳 is set or Mode is not 3, through one of two item checks, 半
        ' or (with 勳) 販.
        If 遣 AndAlso Tx >= 0 AndAlso Tx < ControlsC Then      'コントロールにフォーカスが当たっている時

            If 勳 OrElse (Mode <> 3) Then

                Dim obI As ItemBase = nb(Px)
                If obI.半(Mode) AndAlso FormSuper.様(obI.餓, ActiveBlockNo) Then

                    ' AndAlso makes sure Px >= 0 before 有(Px) is used. The flag needs the
                    ' character that DOPL.君 takes from b4 at that position to be "S".
                    TCHeck_InPaste = (Px >= 0) AndAlso (DOPL.君(b4, 有(Px)) = "S"c)

                ElseIf 勳 AndAlso obI.販(Mode) AndAlso FormSuper.様(obI.餓, ActiveBlockNo) Then

                    TCHeck_InPaste = (Px >= 0) AndAlso (DOPL.君(b4, 有(Px)) = "S"c)

                Else
                    TCHeck_InPaste = False

                End If
            End If

        End If

        If TCHeck_InPaste Then
            F += In_PasteF
        End If

        Dim TCheck_ComboListON As Boolean = False
        Dim TCheck_TextCutON As Boolean = False
        Dim TCheck_TextPasteON As Boolean = False

        ' These three flags do not depend on focus. Each compares the character at 有(Px) in a
        ' different upper-cased string (bq, br, bt) with its own letter.
        TCheck_ComboListON = (Px >= 0 AndAlso DOPL.君(bq.ToUpper, 有(Px)) = "H"c)
        If TCheck_ComboListON Then
            F += COMBO_LIST_ON_F
        End If

        TCheck_TextCutON = (Px >= 0 AndAlso DOPL.君(br.ToUpper, 有(Px)) = "M"c)
        If TCheck_TextCutON Then
            F += TEXT_CUT_ON_F
        End If

        TCheck_TextPasteON = (Px >= 0 AndAlso DOPL.君(bt.ToUpper, 有(Px)) = "R"c)
        If TCheck_TextPasteON Then
            F += TEXT_PASTE_ON_F
        End If

        Return F
    End Function

    ''' <summary>
    '''   フォーカスのあるコントロールについて、更新準備完了とみなせる場合に
    '''   値を再設定して呼出側に制御を返すためのユーティリティメソッド
    ''' </summary>
    ''' <returns>フォーカスが再設定された時にTrue</returns>
    Protected Function tk(ByVal sS As Boolean) As Boolean

        ' Two paths. If the focused control is 晨, the method can start the timer but always
        ' returns False. If it is the control for Tx, the value is re-applied and True is returned
        ' even after an exception.
        If 遲 Then

            Dim ctlC As Control = FormPlatform.箝(myForm)

            ' Only with 鄂, sS, 鰡 and Mode 3 all true. Even then, 嶂("IndicateE") returning True
            ' stops the method before 舷 and the timer are touched.
            If ctlC Is 晨 Then

                If 鄂 Then

                    If sS Then

                        If 鰡 Then

                            If Mode = 3 Then

                                If 嶂("IndicateE") Then

                                    Return False
                                End If

                                舷 = 9
                                ' Sequence: 舷 is assigned first, then 栽 is called with myTimer and
                                ' 10, then 鎖 with myTimer. The Mode 3 branch further down repeats
                                ' the same three steps.
                                Call FormPlatform.栽(myTimer, 10)
                                Call FormPlatform.鎖(myTimer)
                            End If

                        End If
                    End If

                End If

            ElseIf 0 <= Tx AndAlso Tx < ControlsC Then

                ' Returns True only when the control found for Tx is the same instance as the
                ' focused control. A mismatch falls through to False.
                Dim ctlNew As Control = 跪(Tx)
                If ctlNew Is ctlC Then

                    Try

                        Dim objP As ItemBase = nb(Px)    '属性クラス

                        If 紂(ctlNew, sS, objP) Then

                            If TypeOf ctlNew Is System.Windows.Forms.ComboBox Then

                                Dim cmbC As System.Windows.Forms.ComboBox = CType(ctlNew, System.Windows.Forms.ComboBox)

                                ' When 鬲 accepts the combo box, 旧 is set to 2 before 血 re-reads
                                ' the combo, so 血 runs with that state in place.
                                If FormPlatform.鬲(cmbC) Then
                                    objP.旧 = 2
                                    objP.血(cmbC, False)
                                End If
                            End If

                            ' Case for unchanged text on a blank row. Unless StatusC is 8, if the
                            ' text (normalized by 邇) equals 貝 and the row is blank, 蛟 runs and
                            ' then either the value is re-applied through 鐇 or WorkBool takes the
                            ' result of 娥().
                            If DOPL.邇(objP.TpStr) = DOPL.邇(objP.貝) AndAlso objP.StatusC <> 8 Then

                                ' The section is chosen by the item index Px here, not by Tx, and
                                ' blankness is checked with 糊 or 呉 on the current row De.
                                If (Px >= BodyPx AndAlso Px < EBodyPx AndAlso 糊(De)) OrElse (Px >= EBodyPx AndAlso Px < TailPx AndAlso 呉(De)) Then

                                    '(100116)ブロック指定での明細行削除対応

                                    蛟(True, False)

                                    If 們 Then

                                        ' 鐇 forwards to 災 with update flag True, so the value read
                                        ' back from the control is stored through the same path as
                                        ' user input.
                                        Dim vA As Object = objP.赱(篆(徇(Px)))
                                        objP.棡 = objP.梃
                                        鐇(Px, vA, True)
                                    Else
                                        WorkBool = 娥()

                                    End If

                                    ' Exit Try skips the Mode 3 / re-apply branch below, but the
                                    ' method still reaches Return True.
                                    Exit Try
                                End If

                            End If

                            ' In Mode 3 the timer is started only for a control that 嬶 reports as
                            ' not yet updated. Outside Mode 3 the control text is converted by 赱
                            ' and stored through 鐇.
                            If Mode = 3 Then
                                If Not 嬶(Tx) AndAlso 鰡 Then  'フォーカスが当たっているコントロールが未更新である時

                                    If 嶂("IndicateE") Then

                                        Return False
                                    End If

                                    舷 = 9
                                    Call FormPlatform.栽(myTimer, 10)
                                    Call FormPlatform.鎖(myTimer)
                                End If
                            Else

                                Dim str_var As Object = objP.赱(篆(Tx))
                                objP.棡 = objP.梃
                                鐇(Px, str_var, True)

                            End If

                        End If

                    Catch eX As Exception

                        ' The exception goes to ni and is not rethrown, so the caller still sees
                        ' True.
                        ni(eX)
                    End Try

                    Return True            'このメソッドはフォーカスが再設定された時にのみTrueを返す

                End If
            End If

        End If

        Return False

    End Function

    ''' <summary>
    ''' Startup sequence. Returns Nothing on success, or a message string when the append path
    ''' (AppType "E"/"EU") gets 0 from 餘, or when the other path gets 0 from 鞨. Each step has to run
    ''' after the one before it.
    ''' </summary>
    Friend Overrides Function 鰕() As String

        Call 卜(0)

        Call 瑙()

        Dim ch1 As Char = DOPL.君(ba, 38)
        Dim ch2 As Char = DOPL.君(bb, 33)
        ' The extra startup call runs when either flag character differs from "-".
        ' RunOptionLocalPiece picks between 听(1500) and 孃().
        If ch1 <> "-"c OrElse ch2 <> "-"c Then

            If RunOptionLocalPiece Then
                Call 听(1500)
            Else
                Call 孃()
            End If
        End If

        ' "L" at position 21 of ba sets HalfOperable instead of Operable. Both later branches
        ' still set Operable and, for "L", call 狄 first.
        If DOPL.君(ba, 21) = "L"c Then

            HalfOperable = True
        Else
            Operable = True
        End If

        ' String.Equals is an exact, case-sensitive match, so "e" or "Eu" take the Select path.
        If Me.AppType.Equals("E") OrElse Me.AppType.Equals("EU") Then
            If 餘(1, False) = 0 Then

                Return "｢" & "起動時の異常 (フックメソッド AppendChk が追加モードへの移行を拒否)" & "｣"
            End If

            If DOPL.君(ba, 21) = "L"c Then

                Call 狄()
            End If

            Operable = True
            SetCursor(1)

        Else
            ' The mode returned by 鞨 is reused as the cursor argument, so SetCursor gets the mode
            ' actually entered rather than the requested Mode.
            Dim m As Int32 = 鞨(Mode, False, False)
            If m = 0 Then

                Return "｢" & "起動時の異常 (フックメソッド Select またはその延長上で､ モードの変更を拒否)" & "｣"
            End If

            If DOPL.君(ba, 21) = "L"c Then

                Call 狄()
            End If

            Operable = True
            SetCursor(m)
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Refreshes the control for an item. Nothing happens if 徇 finds no control. Cursor state is
    ''' saved around 圭 and put back only when 莚 is set, the control has focus, and its state equals
    ''' DriverSuper.厦.
    ''' </summary>
    Protected Friend Overrides Sub nl(ByVal objP As ItemBase)

        Dim registedPx As Int32 = 徇(objP.CpPx)

        If registedPx >= 0 Then

            槹(objP.CpPx, objP.TpStr, objP.TypeA, False)

            If 們 Then

                objP.鍬()
            End If

            ' -1 means no cursor state needs restoring after 圭.
            Dim cursorBackTx As Int32 = -1

            If 莚 AndAlso registedPx = Tx Then

                If 愎(registedPx).Equals(DriverSuper.厦) Then

                    cursorBackTx = registedPx
                End If

            End If

            objP.圭(GetCLs(objP.CpPx), registedPx)

            If cursorBackTx <> -1 Then

                饐(cursorBackTx, DriverSuper.厦)
            End If

        End If
    End Sub

    ''' <summary>
    '''   コントロールにデータを設定する内部処理
    ''' </summary>
    ''' <param name="prpIndex">データ項目のインデックス</param>
    ''' <param name="sValue">設定する値</param>
    ''' <param name="itemType">項目の種類</param>
    ''' <param name="followUp">参照行の補正を行う時にTrue</param>
    Friend Sub 槹(ByVal prpIndex As System.Int32, ByVal sValue As String, ByVal itemType As Int32, ByVal followUp As Boolean)

        ' If 徇 finds no control, the call returns silently without even the range check. The
        ' prpIndex range (0 to PrpC - 1) is validated only after a control is found.
        Dim scrlPx As Int32 = 徇(prpIndex)

        If scrlPx >= 0 Then

            If prpIndex < 0 OrElse prpIndex >= PrpC Then
                Throw New WorkFrameException("73420,SetCt")
            End If

            ' 枕 is saved so the caller's value is put back once the Select finishes.
            Dim Bkup As Boolean = 枕

            枕 = True '実装行へのアクセスであることを指定

            Select Case itemType

                ' vvDe is read by 粹 before 皿 writes the new value, and is passed to 持 afterwards
                ' only when it is non-negative.
                Case 67, 86

                    Dim vvDe As Int32 = 粹(scrlPx)
                    皿(scrlPx, sValue)
                    If vvDe >= 0 Then 持(scrlPx, vvDe)

                ' For this type the value is written only when the control is a Label. Any other
                ' control is left unchanged.
                Case 79

                    '読取専用（ラベル）項目のとき
                    If TypeOf 銕(scrlPx) Is System.Windows.Forms.Label Then
                        皿(scrlPx, sValue)
                    End If

                Case 82, 114

                    ' Walks back from prpIndex to the nearest item whose TypeA is 82 and maps that
                    ' item to a control. Example: TypeA 82 at 12 and 114 at 13 and 14 with
                    ' prpIndex 14 gives fPtr 12. There is no lower bound, so an 82 item has to
                    ' come before.
                    Dim fPtr As Int32 = prpIndex

                    Do Until nb(fPtr).TypeA = 82

                        fPtr -= 1   'ラジオボタンのグループコントロールのインデックスに変換

                    Loop

                    scrlPx = 徇(fPtr)

                    ' Group members are the consecutive controls from scrlPx whose 鼾 value, run
                    ' through DOPL.齊, equals their offset (0, 1, 2, …). The first mismatch ends
                    ' the group. Blank input clears every member.
                    If sValue Is Nothing OrElse sValue.Trim.Length = 0 Then

                        Dim upperName As String = 鼾(scrlPx).ToUpper

                        Dim intN As Int32
                        For intN = 0 To ControlsC - scrlPx - 1

                            If DOPL.齊(鼾(scrlPx + intN)) <> intN Then

                                Exit For
                            End If

                            餉(scrlPx + intN, False)
                            士(scrlPx + intN, False)

                        Next

                    Else

                        ' Non-blank input must pass DOPL.樶. DOPL.椣 then gives the member offset to
                        ' check.
                        If Not DOPL.樶(sValue.Trim) Then

                            Throw New WorkFrameException("｢" & "ラジオボタン項目 (" & 溜(譚(scrlPx)).杤 & ") に異常値 (" & sValue.Trim & ") が設定されました" & "｣")
                        End If

                        Dim mask As Boolean = False

                        Dim rIndex As Int32 = DOPL.椣(sValue.Trim)

                        Dim intN As Int32

                        For intN = 0 To ControlsC - scrlPx - 1

                            If DOPL.齊(鼾(scrlPx + intN)) <> intN Then

                                Exit For
                            End If

                            ' Every member is written, with only offset rIndex set True. Example:
                            ' a 3-member group (offsets 0 to 2) with rIndex 4 clears all three,
                            ' leaves mask False, and throws after the controls are already
                            ' cleared.
                            If rIndex = intN Then
                                mask = True
                                餉(scrlPx + intN, True)
                            Else
                                餉(scrlPx + intN, False)
                            End If

                            士(scrlPx + intN, False)

                        Next

                        If Not mask Then

                            Throw New WorkFrameException("｢" & "ラジオボタン項目 (" & 溜(譚(scrlPx)).杤 & ") に異常値 (" & sValue.Trim & ") が設定されました" & "｣")
                        End If

                    End If

                ' Nothing, a blank trimmed value, or a value that DOPL.軟 reduces to an empty
                ' string gives Unchecked. Anything else gives Checked.
                Case 75

                    Dim vA As String = If(sValue Is Nothing, Nothing, sValue.Trim)

                    If vA Is Nothing OrElse vA.Length = 0 OrElse DOPL.軟(vA).Length = 0 Then

                        竟(scrlPx, CheckState.Unchecked)
                    Else
                        竟(scrlPx, CheckState.Checked)
                    End If

                ' Other types look up the trimmed value among the 恪(scrlPx) entries returned by 訃,
                ' comparing exactly and case-sensitively with both sides trimmed. The first match
                ' is selected, and no match falls back to -1 as a blank value does.
                Case Else

                    If sValue Is Nothing OrElse sValue.Trim.Length = 0 Then
                        種(scrlPx, -1)  'ブランクを選択
                    Else
                        Dim errF As Boolean = True
                        Dim intN As Int32
                        For intN = 0 To 恪(scrlPx) - 1
                            If 訃(scrlPx, intN).Trim.Equals(sValue.Trim) Then

                                種(scrlPx, intN)
                                errF = False
                                Exit For
                            End If
                        Next

                        If errF Then
                            種(scrlPx, -1)  'ブランクを選択
                        End If
                    End If

            End Select

            枕 = Bkup
            ' The row comes from the item index: (prpIndex - BodyPx) \ BodyV. Example: BodyPx 20,
            ' BodyV 5, prpIndex 37 gives 17 \ 5 = 3. The section is chosen by the control index
            ' scrlPx.
            If followUp Then

                Dim rowInd As Int32

                If BodyTx <= scrlPx AndAlso scrlPx < EBodyTx Then       'コントロールがボディにある時

                    rowInd = (prpIndex - BodyPx) \ BodyV
                    ' If the row being written is the one 蓆 points at, 蓆 is cleared. Otherwise,
                    ' only when 蓆 < 0 and 竝() holds, writing at row LastDe extends the row count
                    ' to rowInd + 1, and a row past LastDe throws.
                    If 蓆 = rowInd Then                  '指定されたデータ項目の行を参照中である
                        蓆 = -1
                        Call AdjustScrlCount()                      'ボディの参照行数を補正
                    Else
                        If 蓆 < 0 AndAlso 竝() Then

                            If rowInd > LastDe Then

                                Throw New WorkFrameException("73430,SetCt")
                            End If
                            If rowInd >= LastDe Then
                                牀(rowInd + 1)
                                Call AdjustScrlCount()          'ボディの参照行数を補正
                                ' With 逹 set, the E body row count is raised to match, so both
                                ' sections keep the same number of rows.
                                If 逹 Then

                                    燧(rowInd + 1)
                                    Call AdjustEScrlCount()
                                End If
                            End If
                        End If
                    End If
                ElseIf EBodyTx <= scrlPx AndAlso scrlPx < TailTx Then     'コントロールがEボディにある時

                    ' The E body mirrors the body case: row (prpIndex - EBodyPx) \ EBodyV, with 葆,
                    ' LastEDe and 穃. 逹 pulls the body count along.
                    rowInd = (prpIndex - EBodyPx) \ EBodyV
                    If 葆 = rowInd Then               '指定されたデータ項目の行を参照中である
                        葆 = -1
                        Call AdjustEScrlCount()         'Ｅボディの参照行数を補正
                    Else
                        If 葆 < 0 AndAlso 穃() Then

                            If rowInd > LastEDe Then

                                Throw New WorkFrameException("73440,SetCt")
                            End If
                            If rowInd >= LastEDe Then
                                燧(rowInd + 1)
                                Call AdjustEScrlCount() 'Ｅボディの参照行数を補正
                                If 逹 Then

                                    牀(rowInd + 1)
                                    Call AdjustScrlCount()
                                End If
                            End If
                        End If
                    End If
                End If

            End If

        End If

    End Sub
    ''' <summary>
    ''' Applies the same row-count follow-up as 槹 to the current row De. The section comes from Tx,
    ''' and the error codes differ from 槹's.
    ''' </summary>
    Friend Sub 槝()

        If Tx >= BodyTx AndAlso Tx < EBodyTx Then  'ボディコントロール

            '指定されたデータ項目の行を参照中である
            If 蓆 = De Then
                蓆 = -1
                Call AdjustScrlCount()          'ボディの参照行数を補正
            Else
                If 蓆 < 0 AndAlso 竝() Then
                    If De > LastDe Then

                        Throw New WorkFrameException("71610,ChangeHelper")
                    End If
                    If De >= LastDe Then
                        牀(De + 1)
                        Call AdjustScrlCount()              'ボディの参照行数を補正
                        If 逹 Then

                            燧(De + 1)
                            Call AdjustEScrlCount()
                        End If
                    End If
                End If
            End If
        ElseIf Tx >= EBodyTx AndAlso Tx < TailTx Then 'Eボディコントロール

            '指定されたデータ項目の行を参照中である
            If 葆 = De Then
                葆 = -1
                Call AdjustEScrlCount()             'Ｅボディの参照行数を補正
            Else
                If 葆 < 0 AndAlso 穃() Then

                    If De > LastEDe Then

                        Throw New WorkFrameException("71620,ChangeHelper")
                    End If
                    If De >= LastEDe Then
                        燧(De + 1)
                        Call AdjustEScrlCount()             'Ｅボディの参照行数を補正
                        If 逹 Then

                            牀(De + 1)
                            Call AdjustScrlCount()
                        End If
                    End If
                End If
            End If

        End If

    End Sub
    '*************************************************************************************************************************
    '  Public Override Sub EmergencyExit
    '　　　　異常終了処理
    '*************************************************************************************************************************
    Public Overrides Sub EmergencyExit()

        餅("EmergencyExit")
        ' 彎, and 呻 when RunOptionLocalPiece is set, run only when baseFB exists and its 醂 is True.
        ' nn() runs in every case.
        If Not baseFB Is Nothing Then
            If baseFB.醂 Then
                Call 彎()
                If RunOptionLocalPiece Then Call baseFB.呻(4500S)
            End If
        End If
        Call nn()
    End Sub


    '-------------------------------------------------------------------------------------------------
    '   明細空行判定メソッド
    '-------------------------------------------------------------------------------------------------
    Private Function 糊(ByVal rowInd As Int32) As Boolean

        ' Rows below 椰 or above MaxDe are reported as not blank. Row items start at BodyPx + BodyV
        ' * rowInd, for example BodyPx 20, BodyV 5, row 2 gives items 30 to 34.
        If rowInd < 椰 OrElse rowInd > MaxDe Then

            Return False
        End If

        Dim blockPX As Int32 = BodyPx + BodyV * rowInd

        For valC As Int32 = 0 To BodyV - 1 Step 1

            Dim objI As ItemBase = nb(valC + blockPX)          '属性を格納するオブジェクト

            If Not (DOPL.邇(objI.TpStr).Equals(DOPL.邇(objI.貝))) AndAlso
                objI.StatusC <= 6 Then

                Return (False)
                '項目の値が既定値でない項目がある明細行
            ElseIf objI.StatusC = 1 Then

                If objI.TpStr IsNot Nothing AndAlso DOPL.邇(objI.TpStr).Length <> 0 Then
                    Return (False)
                End If
            ElseIf objI.StatusC <= 5 OrElse objI.StatusC <= 6 AndAlso Not objI.南(objI.cuVal) Then

                Return (False)
            End If

        Next valC

        '-----------------------------------
        '項目の値や状態が全て既定値である
        '-----------------------------------
        Return True

    End Function
    Private Function 呉(ByVal rowInd As Int32) As Boolean

        ' Uses the E body bounds: 椚 to MaxEDe, with row items starting at EBodyPx + EBodyV *
        ' rowInd.
        If rowInd < 椚 OrElse rowInd > MaxEDe Then

            Return (False)
        End If

        Dim blockPX As Int32 = EBodyPx + EBodyV * rowInd

        For valC As Int32 = 0 To EBodyV - 1

            Dim objI As ItemBase = nb(valC + blockPX)              '属性を格納するオブジェクト

            ' As in 糊, an item that differs from 貝 makes the row non-blank only while its
            ' StatusC is 6 or below.
            If Not (DOPL.邇(objI.TpStr).Equals(DOPL.邇(objI.貝))) AndAlso
                objI.StatusC <= 6 Then

                Return (False)
                '項目の値が既定値でない項目がある明細行
            ElseIf objI.StatusC = 1 Then

                If objI.TpStr IsNot Nothing AndAlso DOPL.邇(objI.TpStr).Length <> 0 Then

                    Return (False)
                End If
            ElseIf objI.StatusC <= 5 OrElse objI.StatusC <= 6 AndAlso Not objI.南(objI.cuVal) Then

                Return (False)
            End If

        Next valC

        '-----------------------------------
        '項目の値や状態が全て既定値である
        '-----------------------------------
        Return True

    End Function

    ''' <summary>
    ''' Returns the first blank row from 椰 to LastDe - 1, skipping exceptRow, or -1 if there is
    ''' none. Row LastDe itself is never returned, and -1 as exceptRow skips nothing.
    ''' </summary>
    Private Function 后(ByVal exceptRow As Int32) As Int32

        For rowIndex As Int32 = 椰 To (LastDe - 1) Step 1
            If 糊(rowIndex) Then
                If rowIndex <> exceptRow Then

                    Return rowIndex
                End If
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' E body counterpart of 后, scanning 椚 to LastEDe - 1 with 呉.
    ''' </summary>
    Private Function 恒(ByVal exceptRow As Int32) As Int32

        For rowIndex As Int32 = 椚 To (LastEDe - 1) Step 1
            If 呉(rowIndex) Then
                If rowIndex <> exceptRow Then

                    Return rowIndex
                End If
            End If
        Next

        Return -1

    End Function
    ''' <summary>
    ''' Public entry point. All work happens in 椌.
    ''' </summary>
    Public Sub ExchangeDe(ByVal pm_SourceDe As Int32, ByVal pm_TargetDe As Int32)
        椌(pm_SourceDe, pm_TargetDe)
    End Sub
    ''' <summary>
    ''' Moves a row. 告 captures sourceRow into 呷 before 魂 shifts rows over it, 港 then opens a gap at
    ''' targetRow, and 項 writes 呷 into it. targetRow therefore counts rows after sourceRow has been
    ''' removed.
    ''' </summary>
    Friend Sub 椌(ByVal sourceRow As Int32, ByVal targetRow As Int32)

        餅("ExchangeDeHelper")

        ' 鸚() is called first whenever 霊 is False.
        If Not 霊 Then 鸚()

        告(sourceRow)
        魂(sourceRow)
        港(targetRow)
        項(targetRow)

    End Sub
    ''' <summary>
    '''   明細行挿入時専用、指定行以降を下方へ移動
    ''' </summary>
    ''' <param name="rowInd">空き行を作る位置を表す行番号</param>
    Private Sub 港(ByVal rowInd As Int32)

        ' Reads as (Tx in body range) OrElse (EBodyN = 0), so a form with no E body always works
        ' on the body. The insert fails once LastDe is already past MaxDe.
        If Tx >= BodyTx AndAlso Tx < EBodyTx OrElse EBodyN = 0 Then

            If LastDe > MaxDe Then

                Throw New WorkFrameException("75910,DeDownHelper")
            End If
            望(LastDe)

            枕 = True

            幅 = True
            ' Starting from the row 望(LastDe) leaves in De, each pass copies the row above into De
            ' with 頃(-1), then calls 卜(De - 1). The loop relies on that call to lower De. Copying
            ' bottom-up means no row is overwritten before it has been copied.
            Do While De > rowInd
                頃(-1)
                卜(De - 1)
            Loop

            幅 = False

            卜(rowInd)
            累 = True
            累 = False
            ' LastDe grows only after the copies, so 頃 never reads past the old last row during
            ' the loop.
            LastDe += 1 '最下行を更新
            Call AdjustScrlCount()

            枕 = False

            Call 倣()

        End If

        ' The E body mirrors the body with LastEDe, MaxEDe and AdjustEScrlCount. When BodyN is 0,
        ' this block runs whatever Tx is.
        If Tx >= EBodyTx AndAlso Tx < TailTx OrElse BodyN = 0 Then

            If LastEDe > MaxEDe Then

                Throw New WorkFrameException("75920,DeDownHelper")
            End If

            望(LastEDe)

            枕 = True
            幅 = True
            Do While De > rowInd
                頃(-1)
                卜(De - 1)
            Loop

            幅 = False

            卜(rowInd)

            累 = True
            累 = False

            LastEDe += 1 '最下行を更新
            Call AdjustEScrlCount()

            枕 = False

            Call 倣()

        End If

    End Sub

    ''' <summary>
    '''   個々の行をペイントバッファに転送するヘルパーメソッド
    ''' </summary>
    ''' <param name="rowInd">表示更新対象行番号</param>
    Private Sub 項(ByVal rowInd As Int32)
        ' Writes the 呷 entries back into row rowInd. The body uses 呷(vC) and the E body uses
        ' 呷(BodyV + vC), the same layout 告 fills.
        Call 邦()

        枕 = True                      '実装行へのアクセスであることを指定

        If Tx >= BodyTx AndAlso Tx < EBodyTx OrElse EBodyN = 0 Then


            Dim blockPX As Int32 = BodyPx + BodyV * rowInd
            Dim valPX As Int32

            'データ項目操作処理
            幅 = True

            Dim vC As Int32
            For vC = 0 To BodyV - 1
                valPX = blockPX + vC
                ' 幅 is turned off before the last item of the row is processed, so only that item
                ' is handled with 幅 False.
                If vC + 1 = BodyV Then 幅 = False
                ' When 駆 returns True, the item is skipped entirely: no status check and no 死
                ' call.
                If nb(valPX).駆(呷(vC), valPX) Then
                    Continue For
                End If
                ' For StatusC outside 1 to 5, the stored StatusC must equal 含, otherwise the work
                ' stops with an exception.
                If 呷(vC).StatusC < 1 OrElse 呷(vC).StatusC >= 6 Then
                    If 呷(vC).StatusC <> 呷(vC).含 Then

                        Throw New WorkFrameException("21,StatusF")
                    End If
                End If

                ' Recomputed from the current row for each item. Example: De 3, BodyV 5, EBodyV 2
                ' gives PxDe 15 and PxEDe 6.
                PxDe = BodyV * De
                PxEDe = EBodyV * De

                死(valPX, 呷(vC).含)

            Next vC


            幅 = False
        End If

        If Tx >= EBodyTx AndAlso Tx < TailTx OrElse BodyN = 0 Then


            Dim blockPX As Int32 = EBodyPx + EBodyV * rowInd
            Dim valPX As Int32

            'データ項目操作処理
            幅 = True
            For vC As Int32 = 0 To EBodyV - 1


                valPX = blockPX + vC
                If vC + 1 = EBodyV Then 幅 = False
                If nb(valPX).駆(呷(BodyV + vC), valPX) Then
                    Continue For
                End If
                If 呷(BodyV + vC).StatusC < 1 OrElse 呷(BodyV + vC).StatusC >= 6 Then
                    If 呷(BodyV + vC).StatusC <> 呷(BodyV + vC).含 Then

                        Throw New WorkFrameException("31,StatusF")
                    End If
                End If

                PxDe = BodyV * De
                PxEDe = EBodyV * De

                死(valPX, 呷(BodyV + vC).含)

            Next vC
            幅 = False
        End If

        枕 = False

        Call 倣()

    End Sub

    Private Sub 告(ByVal rowInd As Int32)

        ' Hands each item of row rowInd to 衿 together with the 呷 slot at the matching position
        ' (body vC, E body BodyV + vC), the layout 項 later reads.
        If Tx >= BodyTx AndAlso Tx < EBodyTx OrElse EBodyN = 0 Then

            'データ項目操作処理

            Dim blockPX As Int32 = BodyPx + BodyV * rowInd
            Dim vC As Int32
            For vC = 0 To BodyV - 1
                nb(blockPX + vC).衿(呷(vC))
            Next vC

        End If

        If Tx >= EBodyTx AndAlso Tx < TailTx OrElse BodyN = 0 Then

            'データ項目操作処理

            Dim blockPX As Int32 = EBodyPx + EBodyV * rowInd
            Dim vC As Int32
            For vC = 0 To EBodyV - 1
                nb(blockPX + vC).衿(呷(BodyV + vC))
            Next vC

        End If

    End Sub

    ''' <summary>
    ''' Copies row De + offset over row De. Example: offset 1, De 2, BodyPx 20, BodyV 5 gives
    ''' blockPX 30 and valPX 35, so items 35 to 39 go to 30 to 34.
    ''' </summary>
    Private Sub 頃(ByVal offset As Int32)

        Call 邦()

        If Tx >= BodyTx AndAlso Tx < EBodyTx OrElse EBodyN = 0 Then

            'データ項目操作処理

            Dim blockPX As Int32 = BodyPx + BodyV * De
            Dim valPX As Int32 = blockPX + offset * BodyV
            Dim valC As Int32 = 0
            Do While valC < BodyV

                Dim objDst As ItemBase = nb(blockPX + valC)      'スライドを受ける方の転送先
                Dim objSrc As ItemBase = nb(valPX + valC)        'スライドを行う側の転送元 (同じ桁数)
                Dim ctlIndex As Int32 = 徇(blockPX + valC)

                ' Full state is copied unless the source has StatusC 8 and both 南(cuVal) and 椪()
                ' are False. In that case only 畢 is copied and 死 applies the source's 含, after the
                ' same status check as 項.
                If objSrc.StatusC <> 8 OrElse objSrc.南(objSrc.cuVal) OrElse objSrc.椪() Then

                    objDst.cuVal = objSrc.cuVal                   'スライド
                    objDst.Incoherent = True
                    objDst.exVal = objSrc.exVal                   'スライド
                    objDst.棡 = objSrc.棡                         'スライド
                    objDst.StatusC = objSrc.StatusC               'スライド
                    objDst.含 = objSrc.含                         'スライド
                    objDst.畢 = objSrc.畢                         'スライド
                    objDst.TpStr = objSrc.TpStr
                    objDst.獲 = objSrc.獲                         'スライド
                    objDst.Modified = objSrc.Modified             'スライド
                    objDst.Incoherent = True
                    ' The control side is refreshed only when the destination item has a control.
                    ' The data fields have already been copied either way.
                    If ctlIndex >= 0 Then

                        Call 麹(ctlIndex, objSrc)
                        Call 釛(ctlIndex, ctlIndex, 0)

                        objDst.圭(GetCLs(blockPX + valC), ctlIndex)

                    End If

                Else

                    If objSrc.StatusC < 1 OrElse objSrc.StatusC >= 6 Then
                        If objSrc.StatusC <> objSrc.含 Then

                            Throw New WorkFrameException("22,StatusF")
                        End If
                    End If

                    objDst.畢 = objSrc.畢                         'スライド

                    PxDe = BodyV * De
                    PxEDe = EBodyV * De

                    死(blockPX + valC, objSrc.含)

                End If

                'フォント情報を転写
                If ctlIndex >= 0 Then

                    objDst.鵜 = objSrc.鵜                 'スライド
                    Call 贖(ctlIndex, ctlIndex)       'フォントスタイル変更　（項目単位で行う)
                End If

                valC += 1

            Loop

        End If

        If Tx >= EBodyTx AndAlso Tx < TailTx OrElse BodyN = 0 Then

            'データ項目操作処理

            Dim blockPX As Int32 = EBodyPx + EBodyV * De
            Dim valPX As Int32 = blockPX + offset * EBodyV
            Dim valC As Int32 = 0
            Do While valC < EBodyV

                Dim objDst As ItemBase = nb(blockPX + valC)          'スライドを受ける方の転送先
                Dim objSrc As ItemBase = nb(valPX + valC)            'スライドを行う側の転送元 (同じ桁数)
                Dim ctlIndex As Int32 = 徇(blockPX + valC)

                If objSrc.StatusC <> 8 OrElse objSrc.南(objSrc.cuVal) OrElse objSrc.椪() Then

                    objDst.cuVal = objSrc.cuVal                         'スライド
                    objDst.Incoherent = True
                    objDst.exVal = objSrc.exVal                         'スライド
                    objDst.棡 = objSrc.棡                               'スライド
                    objDst.StatusC = objSrc.StatusC                     'スライド
                    objDst.含 = objSrc.含                               'スライド
                    objDst.畢 = objSrc.畢                               'スライド
                    objDst.TpStr = objSrc.TpStr
                    objDst.獲 = objSrc.獲                               'スライド
                    objDst.Modified = objSrc.Modified                   'スライド
                    objDst.Incoherent = True
                    If ctlIndex >= 0 Then

                        Call 麹(ctlIndex, objSrc)
                        Call 釛(ctlIndex, ctlIndex, 0)

                        objDst.圭(GetCLs(blockPX + valC), ctlIndex)

                    End If

                Else

                    If objSrc.StatusC < 1 OrElse objSrc.StatusC >= 6 Then
                        If objSrc.StatusC <> objSrc.含 Then

                            Throw New WorkFrameException("32,StatusF")
                        End If
                    End If

                    objDst.畢 = objSrc.畢                         'スライド
                    PxDe = BodyV * De
                    PxEDe = EBodyV * De

                    死(blockPX + valC, objSrc.含)

                End If

                'フォント情報を転写
                If ctlIndex >= 0 Then

                    objDst.鵜 = objSrc.鵜                             'スライド
                    Call 贖(ctlIndex, ctlIndex)           'フォントスタイル変更　（項目単位で行う)
                End If

                valC += 1
            Loop

        End If

        Call 倣()


    End Sub

    ''' <summary>
    ''' Deletes row rowInd by copying each following row up one place until De passes LastDe or
    ''' MaxDe.
    ''' </summary>
    Private Sub 魂(ByVal rowInd As Int32)

        '******************************************************************************************
        '*    Purpose:       行削除（行詰め上げ）サブルーチン
        '*    Input:         削除対象行番号
        '******************************************************************************************

        Call 望(rowInd)

        枕 = True

        If Tx >= BodyTx AndAlso Tx < EBodyTx OrElse EBodyN = 0 Then

            幅 = True
            Do While De <= LastDe AndAlso De <= MaxDe

                ' At the last possible row there is nothing below to copy, so 苡 is called instead
                ' and De is put back to MaxDe for the following 卜(De + 1).
                If De = MaxDe Then

                    Call 苡(2, 0S)  '１スクロールアップ
                    De = MaxDe

                Else
                    頃(1)
                End If

                卜(De + 1)

            Loop

            幅 = False

            卜(rowInd)

            累 = True
            累 = False

            ' LastDe never goes below 0, so deleting from a single-row body leaves LastDe at 0.
            If LastDe > 0 Then

                LastDe -= 1
                Call AdjustScrlCount()
            End If

            ' Keeps the lower bound 椰 from staying above the current row after the delete.
            If De < 椰 Then
                椰 -= 1
            End If

        End If

        If Tx >= EBodyTx AndAlso Tx < TailTx OrElse BodyN = 0 Then

            幅 = True
            Do While De <= LastEDe AndAlso De <= MaxEDe

                If De = MaxEDe Then

                    Call 茵(2, 0S)    '１スクロールアップ
                    De = MaxEDe

                Else
                    頃(1)
                End If

                卜(De + 1)

            Loop

            幅 = False

            卜(rowInd)

            累 = True
            累 = False

            If LastEDe > 0 Then

                LastEDe -= 1
                Call AdjustEScrlCount()
            End If

            If De < 椚 Then
                椚 -= 1
            End If

        End If

        枕 = False

        Call 倣()

    End Sub

    ''' <summary>
    ''' When 醢 is set, removes at most one blank row per section on each call, the first one 后 or 恒
    ''' finds, and clears 蓆 or 葆 afterwards.
    ''' </summary>
    Private Sub 座()

        If 醢 Then

            If BodyN > 0 Then

                Dim emptyRow As Int32 = Me.后(-1)
                If emptyRow >= 0 Then

                    魂(emptyRow)
                    蓆 = -1
                End If

            End If

            If EBodyN > 0 Then

                Dim emptyERow As Int32 = 恒(-1)
                If emptyERow >= 0 Then

                    魂(emptyERow)
                    葆 = -1
                End If

            End If

        End If


    End Sub

    ''' <summary>
    ''' 所定の項目の値を再計算する
    ''' </summary>
    ''' <param name="prpIndex">データ項目のインデックス</param>
    ''' <param name="sD">設定する値</param>
    ''' <param name="pU">更新指定</param>
    Friend Overrides Sub 鐇(ByVal prpIndex As Int32, ByVal sD As System.Object, ByVal pU As Boolean)
        災(prpIndex, sD, 6, pU, True, False)
    End Sub

End Class
