' ItemLocalOrOp is an abstract item that edits a text control's value as keys are entered,
' recolours the item's display cell from its status and colour class, and copies its state to and
' from another ItemBase. 血 does the main work. It reads the control text, cleans it by
' KeyInOkClass, and fits it to the MaxLength width: 堪 = 0 pads and cuts on the right, 堪 = 1 on the
' left. It then writes TpStr, StatusC = 1 and the control, and returns whether the field is
' complete. 旧, held in ItemPlatform, picks the first-entry or re-entry path. 駆 and 衿 copy largely
' the same fields in opposite directions.
Option Strict On
Public MustInherit Class ItemLocalOrOp : Inherits ItemPlatform
    ''' <summary>
    ''' The NEXTCTRL_ values are negative integers. The BEGINPRG, SKIP, OPEN and CLOSE pairs, and 曾
    ''' and 懸 below, are names for True and False. SLIST_NoValue is Nothing.
    ''' </summary>
    Public Const NEXTCTRL_Next As Integer = -1
    Public Const NEXTCTRL_Current As Integer = -2
    Public Const BEGINPRG_Allow As Boolean = True
    Public Const BEGINPRG_Deny As Boolean = False
    Public Const SKIP_True As Boolean = True
    Public Const SKIP_False As Boolean = False
    Public Const OPEN_Allow As Boolean = True
    Public Const OPEN_Deny As Boolean = False
    Public Const CLOSE_Allow As Boolean = True
    Public Const CLOSE_Deny As Boolean = False
    Public Const SLIST_NoValue As Object = Nothing
    Friend Const 曾 As Boolean = True
    Friend Const 懸 As Boolean = False

    Friend Sub New(ByVal form As FormBase)
        MyBase.New(form)
    End Sub
    ''' <summary>
    ''' True only when TypeA is "C" or "V". 血 and 畦 use this to decide whether the text and cursor
    ''' are written back to the control.
    ''' </summary>
    Friend Function 鼠() As Boolean
        With Me
            If Me.TypeA = Asc("C") Then
                Return True
            ElseIf Me.TypeA = Asc("V") Then
                Return True
            End If
            Return False
        End With
    End Function

    ''' <summary>
    ''' Returns True when the edited value should auto-advance to the next field. bReplace matters
    ''' only when 旧 = 0. Every path ends at End_Sub, which stores the value in 喜.徑 and TpStr, sets
    ''' StatusC to 1 and updates the control's colour.
    ''' </summary>
    Friend Function 血(ByVal ctl As Control, ByVal bReplace As Boolean) As Boolean
        Dim px1 As Integer = 0
        Dim px As Integer = 0
        Dim px2 As Integer
        With Me
            .涵()
            Dim str_set As String
            Dim str_disp As String
            Dim iMode As Integer
            Dim iColor As Integer
            Dim bReturn As Boolean   '離脱標識
            Dim bError As Boolean = False     '最大入力桁数を越えました。
            Dim bEnter As Boolean = False    '項目は終了した
            Dim iLen2 As Integer
            Dim str_Editing As String
            Dim iLenM As Integer
            Dim str_WK As String
            Dim iOldPx1 As Integer
            Dim iFig As Integer

            ' str_set keeps the control text as read, so End_Sub can compare against it. iLenM is
            ' its width, where full-width characters count 2 and half-width count 1.
            str_set = FormPlatform.簣(ctl)
            str_disp = str_set
            iLenM = FormSuper.LenWid(str_disp)
            ' iMode is later checked against FormPlatform.籖(ctl) and against the range 0 to
            ' 喜.ControlsC - 1, and throws WorkFrameException on a mismatch.
            iMode = 喜.Tx
            iColor = 喜.扨
            bReturn = False
            iLen2 = 0
            str_Editing = String.Empty
            px2 = 0
            iFig = 0
            If .旧 = 0 Then
                '初めての入力操作
                If bReplace Then
                    '置換
                    '前桁に入力があったとき後ろを詰める
                    px1 = FormPlatform.絎(ctl)
                    Dim iI As Integer
                    iI = 1
                    ' Removes every character that 喜.硼 rejects for KeyInOkClass. iI is not
                    ' advanced after a removal, because the next character now sits at iI.
                    Do While (iI <= str_disp.Length)
                        If (喜.硼(DOPL.型(str_disp, iI), KeyInOkClass) = False) Then
                            Dim iWid As Integer
                            iWid = FormSuper.LenWid(DOPL.假(str_disp, iI, 1))
                            str_disp = DOPL.麦(str_disp, (iI - 1)) & DOPL.假(str_disp, (iI + 1))
                            ' Only removals left of the cursor move it. The cursor moves back
                            ' by one character.
                            If (px1 > iI) Then
                                px1 = px1 - 1
                            End If
                        Else
                            iI = iI + 1
                        End If
                    Loop
                    ' 位置移動
                    iI = 1
                    ' For KeyInOkClass "N", each ideographic space (U+3000) becomes two ASCII
                    ' spaces, so the width stays the same. iI skips the inserted pair. The cursor
                    ' moves right by one if it was past the split. Example: "a" U+3000 "b" with
                    ' px1 = 3 becomes "a  b" with px1 = 4.
                    Do While (iI <= str_disp.Length)
                        If (DOPL.型(str_disp, iI) = ChrW(12288)) AndAlso (KeyInOkClass = Asc("N")) Then
                            str_disp = DOPL.麦(str_disp, (iI - 1)) & ChrW(32) & ChrW(32) & DOPL.假(str_disp, (iI + 1))
                            If px1 > iI Then
                                px1 = px1 + 1
                            End If
                            iI = iI + 1
                        End If
                        iI = iI + 1
                    Loop
                    If .MaxLength > 0 Then
                        str_disp = FormSuper.LeftWid(str_disp, .MaxLength)
                    End If
                    px1 = px1 - 1
                Else
                    ' The text differs from the stored TpStr. the_Hacked stays True unless the
                    ' loop below finds something to correct. When it stays True, the text is
                    ' accepted as typed, with the control's own cursor, and control jumps to
                    ' Try_Ok.
                    If (str_disp.Equals(.TpStr) = False) Then
                        Dim the_Hacked As Boolean = True
                        If iMode <> FormPlatform.籖(ctl) Then
                            Throw New WorkFrameException("｢項目 (" & 喜.溜(喜.譚(iMode)).杤 & ") の値が不正な手段で変更された痕跡が見つかりました｣")
                        End If
                        ' For "N", only the first U+3000 is split, and px1 is left just after it.
                        ' For "M" and "V" any text is accepted. For other classes, the first
                        ' position whose character has width 2 makes a beep, sets bError and takes
                        ' the character from TpStr at that position.
                        If KeyInOkClass = Asc("N") Then
                            For px1 = 1 To str_disp.Length
                                If (KeyInOkClass = Asc("N")) AndAlso (DOPL.型(str_disp, px1) = ChrW(12288)) Then
                                    str_disp = DOPL.麦(str_disp, (px1 - 1)) & ChrW(32) & ChrW(32) & DOPL.假(str_disp, (px1 + 1))
                                    px1 = px1 + 1
                                    the_Hacked = False : Exit For
                                End If
                            Next
                            If the_Hacked = True Then
                                px1 = FormPlatform.絎(ctl)
                                .TpStr = str_disp
                                GoTo Try_Ok
                            End If
                        Else
                            If KeyInOkClass = Asc("M") OrElse KeyInOkClass = Asc("V") Then
                                px1 = FormPlatform.絎(ctl)
                                .TpStr = str_disp
                                GoTo Try_Ok
                            Else
                                For px1 = 1 To str_disp.Length
                                    If FormSuper.LenWid(DOPL.醗(str_disp, px1)) = 2 Then
                                        Call 喜.Beep() : bError = True
                                        str_disp = DOPL.麦(str_disp, (px1 - 1)) & DOPL.醗(.TpStr, px1) & DOPL.假(str_disp, (px1 + 1))
                                        px1 = px1 - 1
                                        the_Hacked = False : Exit For
                                    End If
                                Next
                                If the_Hacked = True Then
                                    px1 = FormPlatform.絎(ctl)
                                    .TpStr = str_disp
                                    GoTo Try_Ok
                                End If
                            End If
                        End If
                        ' Reached only after a correction. TpStr and the control both get the
                        ' corrected text, with the cursor at px1.
                        .TpStr = str_disp
                        Call 喜.肯(ctl, str_disp, px1)
                    Else
                        px1 = FormPlatform.絎(ctl)
                    End If
Try_Ok:
                    Call 喜.爵(ctl, iColor)
                End If
            Else
                '再入力操作
                If KeyInOkClass = Asc("M") Then
                    Dim iU As Integer
                    px1 = FormPlatform.絎(ctl)
                    str_Editing = String.Empty
                    For iU = 1 To DOPL.邇(str_disp).Length
                        If DOPL.型(str_disp, iU) = " "c Then
                            str_Editing = str_Editing & ChrW(12288)
                        Else
                            str_Editing = str_Editing & DOPL.醗(str_disp, iU)
                        End If
                    Next
                    If iLenM >= FormSuper.LenWid(str_Editing) Then
                        str_disp = str_Editing & DOPL.儖(" "c, iLenM - FormSuper.LenWid(str_Editing))
                    Else
                        str_disp = FormSuper.MidWid(str_Editing, 1, iLenM)
                    End If
                    .TpStr = str_disp
                    Call 喜.肯(ctl, str_disp, px1)
                End If
                If iMode >= 0 AndAlso iMode < 喜.ControlsC Then
                Else
                    Throw New WorkFrameException("93920,AfterChange")
                End If
                ' iFig is bit 0 of AutoEnter, and is set only for classes other than M, N, V and
                ' K. Example: AutoEnter = 513 gives iFig 1; AutoEnter = 512 gives iFig 0. Only
                ' iFig = 1 allows the auto-advance checks below.
                If KeyInOkClass <> Asc("M") AndAlso KeyInOkClass <> Asc("N") AndAlso KeyInOkClass <> Asc("V") AndAlso KeyInOkClass <> Asc("K") Then
                    iFig = (AutoEnter And 1)  '柱数または、チェックによる文字数制限で、自動入力の場合は、bEnterがtrueになり、次の項目へ移動する。
                Else
                    iFig = 0
                End If
                ' "I" items stop here. bEnter follows iFig, and all trimming and padding is
                ' skipped.
                If .TypeA = Asc("I") Then
                    bEnter = (iFig = 1)
                    bReturn = True
                    GoTo End_Sub
                End If
                iLenM = FormSuper.LenWid(str_disp) ' 全角２　半角１に
                px2 = FormPlatform.絎(ctl)
                px1 = px2
                ' px is the width limit. When it is 0, both trimming blocks after return_point are
                ' skipped.
                px = MaxLength

                ' 旧 = 1 pads the text out to px: on the right when 堪 = 0, otherwise on the left,
                ' with the cursor shifted by the pad. Example: px = 5, width 2, 堪 = 1 gives three
                ' leading spaces and px1 + 3. bReturn then sends control straight to End_Sub.
                If .旧 = 1 Then
                    'Beginでクリアされた最初の1字目が入ったとき
                    .旧 = 0 ' 最初の入力処理が終了したことを表す
                    If px > 0 Then ' ＪＩＳ項目の文字数
                        If 堪 = 0 Then ' １桁目から始まる場合
                            str_disp = str_disp & DOPL.儖(ChrW(32), px - iLenM)
                        Else
                            str_disp = DOPL.儖(ChrW(32), px - iLenM) & str_disp
                            If str_disp.EndsWith("\") AndAlso FormatChr.StartsWith("\\") Then
                                str_disp = DOPL.儖(" "c, px)
                            End If
                            px1 = px1 + (px - iLenM)
                        End If
                    End If
                    bReturn = True 'retに抜ける
                End If
                If bReturn Then GoTo return_point
                '  以下は再入力
                .旧 = 0
                ' Re-entry requires FormPlatform.骰(ctl) or 喜.勳 to be True, otherwise
                ' WorkFrameException is thrown.
                If FormPlatform.骰(ctl) OrElse 喜.勳 Then
                Else
                    Throw New WorkFrameException("93930,AfterChange")
                End If
                ' 再入力時の削除操作
                Dim bNoDelete As Boolean = True
                If px > 0 Then  'ＪＩＳ項目の文字数が１以上の場合
                    iOldPx1 = str_disp.Length
                    ' When 款 is False, the value is passed through 赱 and 賺, and the trimmed width
                    ' is measured as iLen2. If iLen2 exceeds px, the key is refused with a beep
                    ' and the text is rebuilt around px1. For 栢 = 14 with no "-", the limit is px
                    ' - 1. bNoDelete = False then blocks the U+3000 split below.
                    If 款 = False Then    ' デリートキーで文字列を詰める
                        Dim obj As Object
                        obj = .赱(str_disp)
                        str_Editing = CStr(.賺(obj))
                        iLen2 = FormSuper.LenWid(str_Editing.Trim)

                        If iLen2 > px OrElse (iLen2 > (px - 1) AndAlso 栢 = 14 AndAlso DOPL.馬(str_Editing, "-") = 0) Then
                            'キーカットする
                            Call 喜.Beep()
                            If px1 > 0 AndAlso (px1 + 1) <= iOldPx1 Then
                                If DOPL.型(.TpStr, px1) = "."c Then
                                    str_disp = DOPL.麦(str_disp, (px1 - 1)) & "." & DOPL.假(str_disp, (px1 + 1), iOldPx1 - px1)
                                Else
                                    str_disp = DOPL.麦(str_disp, (px1 - 1)) & DOPL.假(str_disp, (px1 + 1), iOldPx1 - px1)
                                End If
                            ElseIf px1 > 0 AndAlso px1 = iOldPx1 Then
                                str_disp = DOPL.麦(str_disp, (px1 - 1))
                            End If
                            bNoDelete = False
                        End If
                    Else    ' BSキーで入力位置を詰める
                        ' When 款 is True, the text is rebuilt around px1 only while iColor is 0.
                        If iColor = 0 Then
                            If px1 > 0 AndAlso (px1 + 1) <= iOldPx1 Then
                                str_disp = DOPL.麦(str_disp, (px1 - 1)) & DOPL.假(str_disp, (px1 + 1), iOldPx1 - px1)
                            ElseIf px1 > 0 AndAlso px1 = iOldPx1 Then
                                str_disp = DOPL.麦(str_disp, (px1 - 1))
                            End If
                        End If
                    End If

                End If
                ' If the cursor now lands on U+3000 (not for "M" or "V", and only when nothing was
                ' cut), that character is split into two spaces. The cursor then sits after the
                ' first of the two.
                If bNoDelete AndAlso px1 > 0 AndAlso KeyInOkClass <> Asc("M") AndAlso KeyInOkClass <> Asc("V") AndAlso DOPL.型(str_disp, px1) = ChrW(12288) Then   ' 入力位置を全角文字の全角空白の次に入れる
                    str_disp = DOPL.麦(str_disp, (px1 - 1)) & ChrW(32) & ChrW(32) & DOPL.假(str_disp, (px1 + 1))
                    px1 = px1 + 1
                End If
            End If
return_point:
            If (bReturn) Then GoTo End_Sub
            ' 堪 = 0 overflow. While the width exceeds px, a trailing space is dropped silently.
            ' Otherwise there is a beep, bError is set, and text is removed at px1 if text follows
            ' the cursor and iColor = 0, or else at the end. The result is then padded on the
            ' right to exactly px.
            If px > 0 AndAlso 堪 = 0 Then   ' 端数処理
                Do While FormSuper.LenWid(str_disp) > px
                    If (str_disp.EndsWith(" ") = False) Then
                        Call 喜.Beep()
                        bError = True
                        Dim str_nx As String = DOPL.假(str_disp, (px1 + 1))
                        If iColor = 0 AndAlso CStr(str_nx) IsNot Nothing AndAlso CStr(str_nx).Length <> 0 Then
                            str_disp = DOPL.麦(str_disp, (px1 - 1)) & DOPL.假(str_disp, (px1 + 1))
                        Else
                            str_disp = DOPL.麦(str_disp, (str_disp.Length - 1))
                        End If
                    Else
                        str_disp = DOPL.麦(str_disp, (str_disp.Length - 1))
                    End If
                Loop
                iLenM = FormSuper.LenWid(str_disp)
                If iLenM < px Then
                    str_disp = str_disp & DOPL.儖(ChrW(32), px - iLenM)
                End If
                Dim iLax As Integer = str_disp.Length
                ' Moves px1 forward past characters that are neither spaces nor accepted by 喜.硼.
                ' bNx then scans on from px1 to the first space, or to the end.
                While px1 < iLax
                    Dim c As Char = DOPL.型(str_disp, (px1 + 1))
                    If (c = ChrW(32)) OrElse (喜.硼(c, KeyInOkClass)) Then
                        Exit While
                    Else
                        px1 = px1 + 1
                    End If
                End While
                Dim bNx As Integer = px1
                While bNx < iLax
                    Dim c As Char = DOPL.型(str_disp, (bNx + 1))
                    If c = ChrW(32) Then Exit While
                    bNx = bNx + 1
                End While
                ' Auto-advance happens only with iFig = 1 and no error. The text must be filled to
                ' px up to the cursor, or up to bNx when iColor = 0 and 款 is False. Classes "1",
                ' "2" and "3" instead need that many trimmed width units, and for "2" and "3" also
                ' px2 of at least the same number. Example: class "2", "12   " and px2 = 2
                ' advance.
                If iFig = 1 Then
                    If Not bError Then
                        If iColor = 0 AndAlso FormSuper.LenWid(DOPL.麦(str_disp, bNx)) >= px AndAlso 款 = False Then
                            bEnter = True
                        End If
                        If FormSuper.LenWid(DOPL.麦(str_disp, px1)) >= px Then
                            bEnter = True
                        End If

                        iLenM = FormSuper.LenWid(str_disp.Trim)
                        If KeyInOkClass = Asc("1") Then
                            If iLenM >= 1 Then
                                bEnter = True
                            End If
                        End If
                        If KeyInOkClass = Asc("2") Then
                            If iLenM >= 2 AndAlso px2 >= 2 Then
                                bEnter = True
                            End If
                        End If
                        If KeyInOkClass = Asc("3") Then
                            If iLenM >= 3 AndAlso px2 >= 3 Then
                                bEnter = True
                            End If
                        End If
                    End If
                End If
            ElseIf px > 0 AndAlso 堪 = 1 Then
                Do While (px1 > 0) AndAlso (FormSuper.LenWid(str_disp) > px)
                    If (DOPL.謹(str_disp) <> ChrW(32)) Then
                        Call 喜.Beep()
                        bError = True
                        Dim str_nx As String = DOPL.假(str_disp, (px1 + 1))
                        If iColor = 0 AndAlso CStr(str_nx) IsNot Nothing AndAlso CStr(str_nx).Length <> 0 Then
                            str_disp = DOPL.麦(str_disp, (px1 - 1)) & DOPL.假(str_disp, (px1 + 1))
                        Else
                            str_disp = DOPL.麦(str_disp, (str_disp.Length - 1))
                        End If
                    Else
                        str_disp = DOPL.博(str_disp, (str_disp.Length - 1))
                    End If
                    px1 = px1 - 1
                Loop
                Dim J2 As Integer = px - FormSuper.LenWid(DOPL.邇(str_disp))
                If J2 > 0 Then
                    str_disp = DOPL.儖(" "c, J2) & str_disp
                    px1 = px1 + J2
                End If
                Dim i_find As Boolean = True
                Dim iLax As Integer = str_disp.Length
                ' i_find stays True only if the scan reaches the end without meeting a space or an
                ' accepted character. When 喜.們 and .樌() are both True, "." (ChrW(46)) does not
                ' stop the scan.
                While px1 < iLax
                    Dim c As Char = DOPL.型(str_disp, (px1 + 1))
                    If 喜.們 AndAlso .樌() Then
                        If (c = ChrW(32)) OrElse (喜.硼(c, KeyInOkClass) AndAlso c <> ChrW(46)) Then
                            i_find = False : Exit While
                        Else
                            px1 = px1 + 1
                        End If
                    Else
                        If (c = ChrW(32)) OrElse (喜.硼(c, KeyInOkClass)) Then
                            i_find = False : Exit While
                        Else
                            px1 = px1 + 1
                        End If
                    End If
                End While
                ' Right-aligned auto-advance. A non-space first character means the field is full.
                ' Otherwise the checks below compare digit counts, decimal-point positions and the
                ' format.
                If i_find AndAlso iFig = 1 AndAlso Not bError Then
                    If DOPL.謹(str_disp) <> ChrW(32) Then
                        bEnter = True
                    Else
                        If DOPL.謹(str_Editing) <> ChrW(32) Then
                            If Not 喜.勳 OrElse DOPL.謹(FormatChr) <> "0"c Then
                                If DOPL.馬(FormatChr, ".") = 0 Then
                                    bEnter = True : GoTo End_Sub
                                End If
                            End If
                        End If
                        If 款 = False Then
                            ' With a decimal point, the field advances only when "." is at the
                            ' same position in str_disp and str_Editing. Without one, it advances
                            ' unless 喜.勳 is set. For 栢 = 14 with px = 2, control text " -" or "
                            ' -" does not advance.
                            If iLen2 >= px OrElse (iLen2 >= (px - 1) AndAlso 栢 = 14 AndAlso DOPL.馬(str_Editing, "-") = 0) Then
                                If px > 0 Then
                                    If DOPL.馬(str_Editing, ".") > 0 Then  '小数点あり
                                        If DOPL.馬(str_disp, ".") = DOPL.馬(str_Editing, ".") Then
                                            bEnter = True
                                        End If
                                    Else '小数点なし
                                        If 喜.勳 Then
                                        Else
                                            If 栢 <> 14 OrElse px <> 2 Then
                                            Else
                                                If FormPlatform.簣(ctl).Equals(" -") OrElse FormPlatform.簣(ctl).Equals("  -") Then
                                                    GoTo End_Sub
                                                End If
                                            End If
                                            bEnter = True
                                        End If
                                    End If
                                    GoTo End_Sub
                                End If
                            End If
                        End If
                        ' フォーマットを見て次に進む
                        If DOPL.馬(FormatChr, ".") > 0 Then ' 小数点あり
                            Dim Ax As Integer = DOPL.馬(FormatChr, ";")
                            Dim str_form As String
                            If Ax = 0 Then
                                str_form = FormatChr
                            Else
                                str_form = DOPL.麦(FormatChr, (Ax - 1))
                            End If
                            Ax = DOPL.馬(str_form, ".")
                            If Ax > 0 Then    ' 小数点あり
                                Dim fg2 As Integer = str_form.Length - Ax
                                Ax = DOPL.馬(str_disp, ".")
                                If Ax > 0 Then ' 小数点あり
                                    If fg2 = (str_disp.Length - Ax) Then
                                        bEnter = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
' All paths meet here. For "V" items, the text is kept unformatted only when there is no format, 栢
' is not 3 and .樌() is False. Every other case is re-rendered through 賺.
End_Sub:
            喜.徑 = .赱(str_disp)    '入力された値
            '  自動連結のチェックをしないのは既存の印字データから入力した時
            '   入力されたデータは、格納形式になっている
            If KeyInOkClass = Asc("V") Then
                If (FormatChr Is Nothing) OrElse (FormatChr.Length = 0) Then
                    If (.栢 <> 3) AndAlso Not .樌() Then
                        str_WK = str_disp
                    Else
                        str_WK = CStr(.賺(CObj(喜.na(str_disp)), 0, False))
                    End If
                Else
                    str_WK = CStr(.賺(CObj(喜.na(str_disp)), 0, False))
                End If
            Else
                str_WK = CStr(.賺(喜.徑, CInt(.梃), False))
            End If
            ' A rendered value wider than a positive px beeps and is cut: on the left side when 堪
            ' = 0, on the right side otherwise.
            If (FormSuper.LenWid(str_WK) > px) AndAlso (Not (px <= 0)) Then
                Call 喜.Beep()
                If 堪 = 0 Then
                    str_WK = FormSuper.LeftWid(str_WK, px)
                Else
                    str_WK = FormSuper.RightWid(str_WK, px)
                End If
            End If
            ' For "C" and "V" items, left-aligned cursors move by the length change caused by
            ' rendering, clamped at 0, before the text is written to the control.
            If .鼠 Then
                If 堪 = 0 Then
                    px1 = CInt(px1 + (DOPL.邇(str_WK).Length - DOPL.邇(str_disp).Length))
                    If px1 < 0 Then px1 = 0
                End If
                If (str_WK.Equals(str_set) = False) Then
                    str_set = str_WK
                End If
                Call 喜.肯(ctl, str_set, px1)
            End If
            .TpStr = str_WK
            .StatusC = 1
            Call FormPlatform.隴(ctl, 喜.撈(1))
            If .鼠 OrElse .TypeA = Asc("I") OrElse .TypeA = Asc("K") Then
                Call FormPlatform.駑(ctl, 喜.枯)
            End If
            Call 喜.槝()
            Return bEnter
        End With
    End Function

    ''' <summary>
    ''' Places the cursor after entry, for "C" and "V" items only. In mode 3 without 喜.勳 it goes to
    ''' 0. It goes to the end of the text when not replacing, 款 is False and either SelValid is set
    ''' or 菴 is set with 堪 = 0. It also goes to the end for right-aligned 樌 items under option "sdy"
    ''' and for classes "1" to "3". Otherwise it uses 喜.扨.
    ''' </summary>
    Friend Sub 畦(ByVal ctl As Control, ByVal bReplace As Boolean)
        With Me
            If (.鼠) Then
                If (喜.Mode = 3 AndAlso 喜.勳 = False) Then    ' 普通モードで絶対処理でない時
                    Call 喜.爵(ctl, 0)
                Else
                    If (bReplace = False AndAlso (喜.SelValid OrElse (喜.菴 AndAlso .堪 = 0))) AndAlso (.款 = False) Then  'フォーマット制限文字数の場合も
                        Call 喜.爵(ctl, FormPlatform.簣(ctl).Length)
                    Else
                        If .樌() AndAlso .堪 = 1 AndAlso 喜.RunOptionSpecSubID.Equals("sdy") Then
                            Call 喜.爵(ctl, FormPlatform.簣(ctl).Length)
                        Else
                            If .KeyInOkClass = Asc("1") Then
                                Call 喜.爵(ctl, FormPlatform.簣(ctl).Length)
                            ElseIf .KeyInOkClass = Asc("2") Then
                                Call 喜.爵(ctl, FormPlatform.簣(ctl).Length)
                            ElseIf .KeyInOkClass = Asc("3") Then
                                Call 喜.爵(ctl, FormPlatform.簣(ctl).Length)
                            Else
                                Call 喜.爵(ctl, 喜.扨) '    restoreCursorSet
                            End If
                        End If
                    End If
                End If
            End If
        End With
    End Sub


    ''' <summary>
    ''' A negative display position from 喜.徇 means the item has no cell to repaint.
    ''' </summary>
    Friend Overrides Sub 廾(ByVal iCls As Integer)
        Dim iDPos As Integer = 喜.徇(CpPx)
        If iDPos >= 0 Then
            圭(iCls, iDPos)  'faceを書き換える
        End If
    End Sub


    ''' <summary>
    ''' When 喜.釼 is False, colour class 0 is used instead of iCls.
    ''' </summary>
    Friend Sub 圭(ByVal iCls As Integer, ByVal iDPos As Integer)
        If (喜.釼 = True) Then
            SetColorHelper(iCls, iDPos)
        Else
            SetColorHelper(0, iDPos)
        End If
    End Sub

    ''' <summary>
    ''' The tens digit of iCls picks ForeColors and the units digit picks BackColors. Example: iCls
    ''' = 23 gives ForeColors(2) and BackColors(3). "O" items are coloured here and return. "C", "I"
    ''' and "K" go on to the status switch. Any other type is left unchanged.
    ''' </summary>
    Private Sub SetColorHelper(ByVal iCls As Integer, ByVal iDPos As Integer)
        Dim カマ As String
        If (Me.TypeA = Asc("C")) OrElse (Me.TypeA = Asc("I")) OrElse (Me.TypeA = Asc("K")) Then

        ElseIf (Me.TypeA = Asc("O")) AndAlso (喜.禄 = True) Then
            Call 喜.陜(iDPos, 喜.ForeColors(iCls \ 10))
            If 喜.纃 Then
                Call 喜.饐(iDPos, DriverSuper.冦)
            ElseIf Not 販(喜.Mode) AndAlso Not DriverSuper.冦.Equals(DriverSuper.兢) AndAlso (iCls Mod 10) = 0 Then
                Call 喜.饐(iDPos, DriverSuper.冦)
            Else
                Call 喜.饐(iDPos, 喜.BackColors(iCls Mod 10))
            End If
            Exit Sub
        Else
            Exit Sub
        End If
        With Me
            ' For statuses 2 to 5, a blank cell (or 纃, or a "K" item at status 2) takes the status
            ' colour as background. Otherwise the status colour is used for the text. Statuses 0
            ' and 1 leave the colours alone. Any status outside 0 to 8 throws.
            Select Case .StatusC
                Case 2
                    カマ = 喜.篆(iDPos).Trim
                    If カマ Is Nothing OrElse カマ.Length = 0 OrElse 喜.纃 OrElse (Me.TypeA = Asc("K")) Then ' チェック状態はＫ項目でも白文字反転にする。
                        Call 喜.陜(iDPos, 喜.ForeColors(iCls \ 10))
                        Call 喜.饐(iDPos, 喜.撈(CInt(.StatusC)))
                    Else
                        Call 喜.陜(iDPos, 喜.撈(CInt(.StatusC)))
                        Call 喜.饐(iDPos, 喜.BackColors(iCls Mod 10))
                    End If
                Case 3, 4, 5
                    カマ = 喜.篆(iDPos).Trim
                    If カマ Is Nothing OrElse カマ.Length = 0 OrElse 喜.纃 Then
                        Call 喜.陜(iDPos, 喜.ForeColors(iCls \ 10))
                        Call 喜.饐(iDPos, 喜.撈(CInt(.StatusC)))
                    Else
                        Call 喜.陜(iDPos, 喜.撈(CInt(.StatusC)))
                        Call 喜.饐(iDPos, 喜.BackColors(iCls Mod 10))
                    End If
                Case 6, 7, 8
                    Call 喜.陜(iDPos, 喜.ForeColors(iCls \ 10))
                    If 販(喜.Mode) OrElse DriverSuper.冦.Equals(DriverSuper.兢) OrElse (iCls Mod 10) <> 0 Then
                        Call 喜.饐(iDPos, 喜.BackColors(iCls Mod 10))
                    Else
                        ' Under 喜.們, a yellow class background stays yellow instead of becoming
                        ' DriverSuper.冦.
                        If 喜.們 AndAlso 喜.BackColors(iCls Mod 10).Equals(System.Drawing.Color.Yellow) Then
                            Call 喜.饐(iDPos, System.Drawing.Color.Yellow)
                        Else
                            Call 喜.饐(iDPos, DriverSuper.冦)
                        End If
                    End If
                Case 0, 1

                Case Else
                    Throw New WorkFrameException("94110,SetColorHelper")
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Unlike 圭, this applies the class colours directly, whatever the status. "O" items are
    ''' skipped while 喜.禄 is False.
    ''' </summary>
    Friend Overrides Sub 豼(ByVal iCls As Integer)
        Dim iDPos As Integer = 喜.徇(CpPx)
        If Me.TypeA = Asc("O") AndAlso (喜.禄 = False) Then
            Exit Sub
        End If
        If iDPos >= 0 AndAlso 喜.myForm IsNot Nothing Then
            Call 喜.饐(iDPos, 喜.BackColors(iCls Mod 10))
            Call 喜.陜(iDPos, 喜.ForeColors(iCls \ 10))
        End If
    End Sub
    ''' <summary>
    ''' Redraws the cell from TpStr and refreshes the flags. Under 喜.們, with 流 starting "1", a class
    ''' whose units digit is 9 is reset to 0 before recolouring.
    ''' </summary>
    Friend Overrides Sub 彑()
        Dim iDPos As Integer = 喜.徇(CpPx)
        If iDPos >= 0 Then
            喜.槹(CpPx, Me.TpStr, Me.TypeA, False)
            鍬()
            If 喜.們 AndAlso DOPL.謹(喜.流) = "1"c AndAlso 喜.GetCLs(CpPx) Mod 10 = 9 Then
                喜.SetCLs(CpPx, 0)
            End If
            Call 圭(喜.GetCLs(CpPx), iDPos)  'faceを書き換える
        End If
    End Sub

    ''' <summary>
    ''' Same redraw as 彑, but without recolouring, and skipped for "V" items.
    ''' </summary>
    Friend Overrides Sub 徙()
        If Me.TypeA <> Asc("V") Then
            喜.槹(CpPx, Me.TpStr, Me.TypeA, False)
            鍬()
        End If
    End Sub

    Friend Overrides Sub 謠()
        Dim iDPos As Integer = 喜.徇(CpPx)
        If iDPos >= 0 Then
            If Me.TypeA = Asc("O") Then
            ElseIf Me.TypeA = Asc("R") OrElse Me.TypeA = Asc("r") Then
                喜.霓(iDPos, 販(喜.Mode))
            ElseIf Me.TypeA = Asc("K") Then
                喜.霓(iDPos, 販(喜.Mode))
            Else
                喜.士(iDPos, 販(喜.Mode) AndAlso FormSuper.様(餓, 喜.ActiveBlockNo))
            End If
        End If
    End Sub

    ''' <summary>
    ''' 譟 and 豈 set and read 旧, the entry-phase value that 血 branches on.
    ''' </summary>
    Friend Overrides Sub 譟(ByVal iValue As Short)
        Me.旧 = iValue
    End Sub
    Friend Overrides Function 豈() As Short
        Return Me.旧
    End Function

    ''' <summary>
    ''' Acts only under 喜.們. "O" items, and every type other than "R", "r" and "K", get 喜.江 with
    ''' AutoEnter bit 512. This happens only when character 8 of 流 is "1" and CpPx lies in [BodyPx,
    ''' TailPx). Types other than "O" also get 喜.士 first.
    ''' </summary>
    Friend Sub 鍬()
        Dim iDPos As Integer
        If (喜.們) Then
            iDPos = 喜.徇(CpPx)
            If 0 <= iDPos Then
                Select Case Me.TypeA
                    Case Asc("O")
                        If (DOPL.型(喜.流, 8) = "1"c) AndAlso (喜.BodyPx <= Me.CpPx) AndAlso (Me.CpPx < 喜.TailPx) Then
                            Call 喜.江(iDPos, ((Me.AutoEnter And 512) = 512))
                        End If
                    Case Asc("R"), Asc("r"), Asc("K")

                    Case Else
                        Call 喜.士(iDPos, 販(喜.Mode) AndAlso FormSuper.様(餓, 喜.ActiveBlockNo))
                        If (DOPL.型(喜.流, 8) = "1"c) AndAlso (喜.BodyPx <= Me.CpPx) AndAlso (Me.CpPx < 喜.TailPx) Then
                            Call 喜.江(iDPos, ((Me.AutoEnter And 512) = 512))
                        End If
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Takes state from item. 畢, and 鵜 when a cell exists, are copied first. A status-8 item that
    ''' fails both 南(cuVal) and 椪() then returns False with the rest uncopied. Incoherent is forced
    ''' to True. The cell recolours only when both statuses are at most 5.
    ''' </summary>
    Friend Function 駆(ByVal item As ItemBase, ByVal iPx As Integer) As Boolean
        Me.畢 = item.畢
        Dim iDPos As Integer = 喜.徇(iPx)
        If iDPos >= 0 Then
            Me.鵜 = item.鵜
            喜.贖(iDPos, iDPos)
        End If
        If (item.StatusC = 8 AndAlso item.南(item.cuVal) = False AndAlso item.椪() = False) Then
            Return False
        End If
        Me.棡 = item.棡
        Me.cuVal = item.cuVal
        Me.Incoherent = True
        Me.浬 = item.浬
        Me.TpStr = item.TpStr
        Me.貝 = item.貝
        Me.莫 = item.莫
        Me.Modified = item.Modified
        Me.Incoherent = True
        Me.MaxLength = item.MaxLength
        Me.AutoEnter = item.AutoEnter
        Me.KeyInOkClass = item.KeyInOkClass
        Me.款 = item.款
        Me.堪 = item.堪
        Me.栢 = item.栢
        Me.StatusC = item.StatusC
        Me.含 = item.含
        Me.ExStatus = item.ExStatus
        Me.旧 = item.旧
        Me.exVal = item.exVal
        Me.褐 = item.褐
        Me.獲 = item.獲
        Me.FormatChr = item.FormatChr
        Me.餓 = item.餓

        If (iDPos >= 0) Then
            喜.麹(iDPos, item)
            喜.釛(iDPos, iDPos, 0)
        End If
        If (Me.StatusC <= 5) AndAlso (item.StatusC <= 5) Then 廾(喜.GetCLs(iPx))
        Return True
    End Function
    ''' <summary>
    ''' Reverse of 駆. It copies Incoherent as it is and copies 鵜 unconditionally.
    ''' </summary>
    Friend Sub 衿(ByVal item As ItemBase)
        'cloneItem
        item.棡 = Me.棡
        item.cuVal = Me.cuVal
        item.浬 = Me.浬
        item.TpStr = Me.TpStr
        item.貝 = Me.貝
        item.莫 = Me.莫
        item.Modified = Me.Modified
        item.Incoherent = Me.Incoherent
        item.畢 = Me.畢
        item.MaxLength = Me.MaxLength
        item.AutoEnter = Me.AutoEnter
        item.KeyInOkClass = Me.KeyInOkClass
        item.款 = Me.款
        item.堪 = Me.堪
        item.栢 = Me.栢
        item.StatusC = Me.StatusC
        item.含 = Me.含
        item.ExStatus = Me.ExStatus
        item.旧 = Me.旧
        item.鵜 = Me.鵜
        item.exVal = Me.exVal
        item.褐 = Me.褐
        item.獲 = Me.獲
        item.FormatChr = Me.FormatChr
        item.餓 = Me.餓
    End Sub
    Public Function invokeCentral(ByVal pm_Object As Object) As Object
        喜.餅("invokeCentral")
        Return 喜.枉(pm_Object, CpPx)
    End Function
End Class
