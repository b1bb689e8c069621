' ItemPlatform keeps 旧, the entry-phase value that starts at 0 and is set to 2 by 詰. 詰 rebuilds a
' text control's contents from pending key characters. Right-aligned fields are refilled from the
' right, with reformatting. Other fields are overwritten from the cursor up to the width limit. 欺
' and 記 convert between the 鵜 code and System.Windows.Forms.ImeMode in both directions.
Option Strict On
Public MustInherit Class ItemPlatform : Inherits ItemLclCnt
    Friend Const 粁 As Short = 0
    Friend Const 蕎 As Short = 1
    Friend Const 峡 As Short = 2
    Friend Const 亨 As Short = 3
    Friend 旧 As Short

    Friend Sub New(ByVal form As FormBase)
        MyBase.New(form)
        Me.旧 = 0
    End Sub

    ''' <summary>
    ''' Does nothing unless DOPL.粽() is True. Only characters accepted by 喜.硼 for KeyInOkClass,
    ''' other than ChrW(0), are gathered into st2.
    ''' </summary>
    Friend Sub 詰(ByVal ctl As TextBoxBase)  ' 数値属性の数字データ入力において、中央詰め
        Dim st1 As String
        Dim st2 As String
        Dim tpt As String
        Dim ittp As Integer
        Dim tpx As Integer
        Dim xx As Integer
        If Not DOPL.粽() Then Exit Sub
        st2 = String.Empty
        st1 = DOPL.絲()
        Do While st1 IsNot Nothing AndAlso st1.Length <> 0  'キー入力文字取得
            Dim c As Char = DOPL.謹(st1)
            If 喜.硼(c, KeyInOkClass) AndAlso c <> ChrW(0) Then
                st2 = st2 & CStr(c)
            End If
            st1 = DOPL.假(st1, 2)
        Loop
        ' The width limit ittp is MaxLength, or the width of st2 when MaxLength is 0. If both are
        ' 0, the control is left untouched.
        ittp = MaxLength
        If ittp = 0 Then ittp = FormSuper.LenWid(st2)
        If ittp = 0 Then ' 文字数がfep処理により０になってしまった場合
            Exit Sub
        End If
        ' 堪 = 1: tpx starts at ittp and drops by one until the rendered right part of st2 fits
        ' ittp. So if the format adds separators, fewer input characters are kept. If formatting
        ' throws, the unformatted right part is used. For 栢 = 31 with a format, tpt is not
        ' reassigned.
        If 堪 = 1 Then 'ＪＩＳの文字数制限が有り
            tpx = ittp
            tpt = String.Empty
            Do While (tpx >= 0)
                If Not (FormatChr Is Nothing) AndAlso Not (FormatChr.Length = 0) Then   '初期出力テキストを塗り替えた場合フォーマットを再度当てる
                    Try
                        If 槊() Then ' Decimalで確保された入力数値域
                            tpt = FormBase.FormatAndRound(New WrpDecimal(FormSuper.RightWid(st2, tpx)), FormatChr)
                        ElseIf 權() Then ' Doubleで確保された入力数値域
                            tpt = FormBase.FormatAndRound(DOPL.椣(FormSuper.RightWid(st2, tpx)), FormatChr)  'フォーマット当てる
                        ElseIf 栢 = 1 AndAlso Not (FormatChr Is Nothing) AndAlso FormatChr.Length <> 0 Then
                            tpt = 沮(FormSuper.RightWid(st2, tpx).Trim)
                        Else
                            If 栢 = 31 Then
                            Else
                                tpt = FormSuper.RightWid(st2, tpx)
                            End If
                        End If
                    Catch ex As Exception
                        Call DOPL.斟(ex.ToString())
                        tpt = FormSuper.RightWid(st2, tpx)
                    End Try
                Else
                    tpt = FormSuper.RightWid(st2, tpx)
                End If
                If FormSuper.LenWid(tpt) <= ittp Then
                    Exit Do
                End If
                tpx = tpx - 1
            Loop
            旧 = 2
            FormPlatform.讃(ctl, tpt)
            喜.鹿(ctl, ittp) ' set cursor position for setedCursor函数
            Call 喜.爵(ctl, 喜.扨)
        Else
            ' For 栢 = 3 with a format, the input is cut to the width of FormBase.僅(FormatChr).
            If Not (FormatChr Is Nothing) AndAlso FormatChr.Length <> 0 AndAlso 栢 = 3 Then
                xx = FormSuper.LenWid(FormBase.僅(FormatChr))
                st2 = FormSuper.LeftWid(st2, xx)
            End If
            Dim bID As String
            Dim bOE As String
            Dim st3 As String
            Dim tpx1 As Integer
            bID = String.Empty
            st3 = String.Empty
            ' The text after the cursor is kept in st3 only under 喜.勳 with 栢 1, 5 or 6 and
            ' FormPlatform.緡(ctl) of at least 2. The prefix bOE keeps the text before the cursor
            ' only under 喜.勳.
            If 喜.勳 AndAlso (栢 = 1 OrElse 栢 = 6 OrElse 栢 = 5) Then
                Dim ist As Integer = FormPlatform.緡(ctl)
                If (ist >= 2) Then
                    st3 = DOPL.假(FormPlatform.簣(ctl), FormPlatform.絎(ctl) + ist + 1)
                End If
            Else
                bID = FormPlatform.簣(ctl)
            End If
            If 喜.勳 Then
                bOE = DOPL.麦(FormPlatform.簣(ctl), FormPlatform.絎(ctl))
            Else
                bOE = String.Empty
            End If

            xx = 0
            tpx1 = FormPlatform.絎(ctl) + 1
            ' c starts as ChrW(0), so each pass takes the next character of st2, or a space once
            ' st2 is empty. Width is summed in xx, and the loop stops before exceeding ittp or on
            ' reaching it exactly.
            Do While (tpx1 <= ittp)
                Dim c As Char = ChrW(0)
                If (st2 Is Nothing) OrElse st2.Length = 0 Then
                    c = ChrW(32)
                Else
                    If (c = ChrW(32) OrElse c = ChrW(0)) OrElse (喜.硼(c, KeyInOkClass)) Then
                        c = DOPL.謹(st2)
                        st2 = DOPL.假(st2, 2)
                    End If
                End If
                If c <> ChrW(0) Then
                    xx = xx + FormSuper.LenWid(String.Empty & CStr(c))
                End If
                If xx > ittp Then Exit Do
                If c <> ChrW(0) Then
                    bOE = bOE & CStr(c)
                End If
                If xx = ittp Then Exit Do
                tpx1 = tpx1 + 1
            Loop
            旧 = 2
            ' The result is cut to ittp width. 旧 = 2 is set before the text is replaced.
            FormPlatform.讃(ctl, FormSuper.LeftWid(bOE & st3, ittp))  ' setTextString 関数の意味
            喜.鹿(ctl, 0) ' set cursor position for setedCursor函数
            Call 喜.爵(ctl, 喜.扨)
        End If
    End Sub
    ''' <summary>
    ''' Maps the 鵜 code to an ImeMode. Any code outside the nine listed throws WorkFrameException.
    ''' </summary>
    Friend Function 欺() As System.Windows.Forms.ImeMode
        With Me
            Select Case (.鵜)
                Case Asc("A")
                    Return System.Windows.Forms.ImeMode.AlphaFull
                Case Asc("a")
                    Return System.Windows.Forms.ImeMode.Alpha
                Case Asc("K")
                    Return System.Windows.Forms.ImeMode.Katakana
                Case Asc("k")
                    Return System.Windows.Forms.ImeMode.KatakanaHalf
                Case Asc("H")
                    Return System.Windows.Forms.ImeMode.Hiragana
                Case Asc("D")
                    Return System.Windows.Forms.ImeMode.Disable
                Case Asc("N")
                    Return System.Windows.Forms.ImeMode.NoControl
                Case Asc("O")
                    Return System.Windows.Forms.ImeMode.[On]
                Case Asc("-")
                    Return System.Windows.Forms.ImeMode.Off
                Case Else
                    Throw New WorkFrameException("937380,getImeMode")
            End Select
        End With
    End Function
    ''' <summary>
    ''' Inverse of 欺, so a mode set here maps back to the same ImeMode. Unlisted modes throw.
    ''' </summary>
    Friend Sub 記(ByVal mode As System.Windows.Forms.ImeMode)
        With Me
            Select Case (mode)
                Case System.Windows.Forms.ImeMode.AlphaFull
                    .鵜 = CShort(Asc("A"))
                Case System.Windows.Forms.ImeMode.Alpha
                    .鵜 = CShort(Asc("a"))
                Case System.Windows.Forms.ImeMode.Katakana
                    .鵜 = CShort(Asc("K"))
                Case System.Windows.Forms.ImeMode.KatakanaHalf
                    .鵜 = CShort(Asc("k"))
                Case System.Windows.Forms.ImeMode.Hiragana
                    .鵜 = CShort(Asc("H"))
                Case System.Windows.Forms.ImeMode.Disable
                    .鵜 = CShort(Asc("D"))
                Case System.Windows.Forms.ImeMode.NoControl
                    .鵜 = CShort(Asc("N"))
                Case System.Windows.Forms.ImeMode.[On]
                    .鵜 = CShort(Asc("O"))
                Case System.Windows.Forms.ImeMode.Off
                    .鵜 = CShort(Asc("-"))
                Case Else
                    Throw New WorkFrameException("937390,setImeCode")
            End Select
        End With
    End Sub

End Class
