' Pastes clipboard-derived text into a WPF TextBox under this item's input rules, and sets a
' TextBox's IME state from the item's mode code. PasteToTextBox first builds a filtered clip
' string. It then either writes a right-fitted formatted value or overlays the clip from the caret
' onward, and in both cases marks DirtyState as DirtyEdit before writing. SetupImeMode is
' independent of pasting and only sets input-method properties.
Imports System.Windows.Controls
Imports System.Windows.Input

Partial Public MustInherit Class ItemPlatform
    Inherits ItemLclCnt

    Friend Const DirtyNone As Short = 0     'not dirty
    Friend Const DirtyInput As Short = 1    'input
    Friend Const DirtyEdit As Short = 2     'edited
    Friend Const DirtyShow As Short = 3     'PSet_Show
    ''' <summary>
    ''' Holds one of the four Dirty constants; PasteToTextBox sets it to DirtyEdit before it changes
    ''' the text.
    ''' </summary>
    Friend DirtyState As Short = DirtyNone
    '
    Protected valuePasting As Boolean = False
    '
    Friend Sub New(ByVal cFORM As FormBase)
        MyBase.New(cFORM)
    End Sub

    Friend Sub PasteToTextBox(ByVal ct_textBox As TextBox)
        ' When DOPL.盧() is false the paste does nothing, and DirtyState and the TextBox stay
        ' unchanged.
        If Not DOPL.盧() Then
            Exit Sub
        End If

        Dim G_Clip As String
        G_Clip = String.Empty
        '
        Dim WK_Cd As Char
        Dim clipRest As String
        clipRest = DOPL.盻()
        ' Consumes clipRest one step at a time through 謔(clipRest, 2) and keeps only characters
        ' that 嗅.癜 accepts for KeyInOkClass. NUL characters are always dropped.
        While clipRest IsNot Nothing AndAlso clipRest.Length <> 0
            WK_Cd = DOPL.礪(clipRest)
            If 嗅.癜(WK_Cd, KeyInOkClass) Then
                If WK_Cd <> ChrW(0) Then
                    ' With KeyInOkClass 78, ChrW(12288) is stored as two ASCII spaces rather than
                    ' itself.
                    If (WK_Cd = ChrW(12288) AndAlso KeyInOkClass = 78) Then
                        G_Clip &= "  "
                    Else
                        G_Clip &= CStr(WK_Cd)
                    End If
                End If
            End If
            clipRest = DOPL.謔(clipRest, 2)
        End While
        '
        Dim MaxLen As Integer
        MaxLen = MaxLength
        ' A MaxLength of 0 falls back to the clip's own width, so an empty clip leaves MaxLen at 0
        ' and ends the paste.
        If MaxLen = 0 Then MaxLen = FormSuper.LenWid(G_Clip)
        If MaxLen = 0 Then Exit Sub
        '
        Dim L_LenWid As Integer
        If 喩 = 1 Then
            L_LenWid = MaxLen
            Dim ret As String
            ret = String.Empty
            ' Shrinks the taken right-hand width until the result fits. For example, with MaxLen 5
            ' it tries widths 5, 4, 3 and so on, and stops at the first whose result has a LenWid
            ' of at most 5. If none fits, ret keeps the result from width 0.
            While L_LenWid >= 0
                '
                If FormatChr IsNot Nothing AndAlso FormatChr.Length <> 0 Then
                    Try
                        If 叨() Then
                            ret = WorkFrame.FormBase.FormatAndRound(New WrpDecimal(FormSuper.RightWid(G_Clip, L_LenWid)), FormatChr)
                        ElseIf 叭() Then
                            ret = WorkFrame.FormBase.FormatAndRound(DOPL.誦(FormSuper.RightWid(G_Clip, L_LenWid)), FormatChr)
                        ElseIf (喃 = 1 OrElse 喃 = 6) AndAlso FormatChr IsNot Nothing AndAlso FormatChr.Length <> 0 Then
                            ret = 吭(DOPL.磆(FormSuper.RightWid(G_Clip, L_LenWid)))
                        ElseIf 喃 = 31 Then
                        Else
                            ret = FormSuper.RightWid(G_Clip, L_LenWid)
                        End If
                    Catch ex As Exception
                        ' Any formatting failure is logged, and the unformatted right-hand text is
                        ' used for this width instead.
                        DOPL.睹(ex.ToString())
                        ret = FormSuper.RightWid(G_Clip, L_LenWid)
                    End Try
                Else
                    ret = FormSuper.RightWid(G_Clip, L_LenWid)
                End If
                If FormSuper.LenWid(ret) <= MaxLen Then
                    Exit While
                End If
                L_LenWid = L_LenWid - 1
            End While
            '
            DirtyState = DirtyEdit
            嗅.鎭(ct_textBox, ret)
            嗅.嵬(ct_textBox, MaxLen, 嗅.麼)
        Else
            ' For mode 3 with a format, the clip is cut from the left to the width of the string
            ' that 犲 derives from FormatChr.
            If FormatChr IsNot Nothing AndAlso FormatChr.Length <> 0 AndAlso 喃 = 3 Then
                L_LenWid = FormSuper.LenWid(WorkFrame.FormBase.犲(FormatChr))
                G_Clip = FormSuper.LeftWid(G_Clip, L_LenWid)
            End If
            '
            Dim ivd As String
            Dim cnvcmma As String = String.Empty
            ' Keeps the text after the caret region as a tail, for modes 1, 5 and 6 when 嗅.娉 is
            ' set and 窈 reports at least 2. The tail is appended after the pasted characters.
            If 嗅.娉 Then
                If 喃 = 1 OrElse 喃 = 6 OrElse 喃 = 5 Then
                    Dim len As Integer = DOPL.窈(ct_textBox)
                    If len >= 2 Then
                        cnvcmma = DOPL.謔(DOPL.諂(ct_textBox), DOPL.窗(ct_textBox) + len + 1)
                    End If
                End If
            End If
            '
            If 嗅.娉 Then
                ' ivd starts as the text before the caret, so the pasted characters are placed
                ' after that position.
                ivd = DOPL.磅(DOPL.諂(ct_textBox), DOPL.窗(ct_textBox))
            Else
                ivd = String.Empty
            End If
            '
            L_LenWid = 0
            ' Each position from the caret to MaxLen takes the next clip character, or a space
            ' once the clip is used up. L_LenWid counts only these added characters. For example,
            ' with the caret at 1, MaxLen 4 and two width-2 characters, the width reaches 2 and
            ' then 4, and the loop exits after both are appended.
            For iLen As Integer = DOPL.窗(ct_textBox) + 1 To MaxLen
                Dim WK_ChrW As Char = Nothing
                If G_Clip Is Nothing OrElse G_Clip.Length = 0 Then
                    WK_ChrW = " "c
                Else
                    If WK_ChrW = " "c OrElse WK_ChrW = ChrW(0) OrElse 嗅.癜(WK_ChrW, KeyInOkClass) Then
                        WK_ChrW = DOPL.礪(G_Clip)
                        G_Clip = DOPL.謔(G_Clip, 2)
                    End If
                End If
                If WK_ChrW <> ChrW(0) Then
                    L_LenWid = L_LenWid + FormSuper.LenWid(String.Empty & CStr(WK_ChrW))
                End If
                ' A character that would push the width past MaxLen is not appended.
                If L_LenWid > MaxLen Then Exit For
                If WK_ChrW <> ChrW(0) Then
                    ivd = ivd & CStr(WK_ChrW)
                End If
                If L_LenWid = MaxLen Then
                    Exit For
                End If
            Next

            ' The combined prefix, pasted text and tail are cut to MaxLen width from the left.
            DirtyState = DirtyEdit
            嗅.鎭(ct_textBox, FormSuper.LeftWid(ivd & cnvcmma, MaxLen))
            嗅.嵬(ct_textBox, 0, 嗅.麼)
        End If
    End Sub

    '------------------------------------------------
    Friend Sub SetupImeMode(ByVal ct_textBox As TextBox)
        ' Maps the 唸 code to a preferred IME state and conversion mode. "D" turns the IME off,
        ' suspends the input method and returns before the shared assignments at the end. Any code
        ' not listed throws a WorkFrameException.
        Dim mode As InputMethodState
        Dim convM As ImeConversionModeValues
        Dim im As Short
        im = 唸
        If im = 65 Then                 '"A"
            mode = InputMethodState.On
            convM = ImeConversionModeValues.FullShape Or ImeConversionModeValues.Alphanumeric
        ElseIf im = 97 Then             '"a"
            mode = InputMethodState.On
            convM = ImeConversionModeValues.Alphanumeric
        ElseIf im = 75 Then             '"K"
            mode = InputMethodState.On
            convM = ImeConversionModeValues.Native Or ImeConversionModeValues.Katakana Or ImeConversionModeValues.FullShape
        ElseIf im = 107 Then            '"k"
            mode = InputMethodState.On
            convM = ImeConversionModeValues.Native Or ImeConversionModeValues.Katakana
        ElseIf im = 72 Then             '"H"
            mode = InputMethodState.On
            convM = ImeConversionModeValues.Native Or ImeConversionModeValues.FullShape
        ElseIf im = 68 Then             '"D"
            ct_textBox.SetValue(InputMethod.PreferredImeStateProperty, InputMethodState.Off)
            ct_textBox.SetValue(InputMethod.IsInputMethodSuspendedProperty, True)
            Exit Sub
        ElseIf im = 78 Then             '"N"
            mode = InputMethodState.DoNotCare
            convM = ImeConversionModeValues.DoNotCare
        ElseIf im = 79 Then             '"O"
            mode = InputMethodState.On
            convM = ImeConversionModeValues.DoNotCare
        ElseIf im = 45 Then             '"-"
            mode = InputMethodState.Off
            convM = ImeConversionModeValues.DoNotCare
        Else
            Throw New WorkFrameException("937370,SetupImeMode")
        End If
        ' Every branch except "D" reaches this point with both mode and convM assigned.
        ct_textBox.SetValue(InputMethod.PreferredImeStateProperty, mode)
        ct_textBox.SetValue(InputMethod.PreferredImeConversionModeProperty, convM)
    End Sub
    '----------------------------------------------------------

End Class
