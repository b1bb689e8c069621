' Holds the shared client-side services for the order-entry forms. It checks each keystroke
' against an input class code and maps message codes to confirmation dialogs or status-line
' errors. It also opens a .NET Remoting channel to a central server and exchanges byte arrays with
' it, retrying and asking for credentials when authentication fails. AE_StartUp must run before
' AE_DoUpDownBytes, because it reads the configuration and fills the Shared comm proxy that the
' transfer uses. Child forms reuse the parent's proxy through FormLocal.baseComm. AE_Login and
' AE_LoginSuccessed share loginedCredential, so after the first successful call the login dialog
' is not shown again.
Imports System.Runtime.InteropServices
Imports System.Text

Imports LansaTix.WorkFrame

#Region "Ae_MsgL0 クラス"
''' <summary>
''' Each instance keeps one FormBase in fB, but most methods take their own fB parameter, which
''' hides the field inside them, so the form a method works on is the argument and not the field.
''' </summary>
Friend Class Ae_MsgL0

    ' *** フィールド *** 

    Friend ReadOnly fB As FormBase

    ''' <summary>
    ''' Fixed colours for field and status-line states; within this class only COLOR_ErrorStatus is
    ''' used, passed to fB.StatusOut for the PRECHECK and HEADCOMPLETEC messages.
    ''' </summary>
    Friend ReadOnly COLOR_BrightON As Color = Color.Yellow
    Friend ReadOnly COLOR_Incomplete As Color = Color.Teal
    Friend ReadOnly COLOR_CheckError As Color = Color.Red
    Friend ReadOnly COLOR_RelCheck As Color = Color.Magenta
    Friend ReadOnly COLOR_Checked As Color = Color.Black
    Friend ReadOnly COLOR_Indicator As Color = Color.White
    Friend ReadOnly COLOR_NormalBack As Color = Color.White
    Friend ReadOnly COLOR_PromptStatus As Color = Color.Blue
    Friend ReadOnly COLOR_ErrorStatus As Color = Color.Red

    ''' <summary>
    ''' Command codes are plain integers, and some names share a value: AppendC and AppendChk are
    ''' both 1, and UpdateC and UpdateChk are both 45, so code that compares against these values
    ''' cannot tell the two names of a pair apart.
    ''' </summary>
    Friend Const COMMAND_AppendC As Integer = 1
    Friend Const COMMAND_AppendChk As Integer = 1
    Friend Const COMMAND_Cancel As Integer = 2
    Friend Const COMMAND_ClearDe As Integer = 4
    Friend Const COMMAND_ClearItm As Integer = 5
    Friend Const COMMAND_Copy As Integer = 6
    Friend Const COMMAND_CopyDe As Integer = 7
    Friend Const COMMAND_Cut As Integer = 10
    Friend Const COMMAND_DeleteCm As Integer = 12
    Friend Const COMMAND_DeleteDe As Integer = 13
    Friend Const COMMAND_DeleteDR As Integer = 14
    Friend Const COMMAND_EndCm As Integer = 16
    Friend Const COMMAND_Execute As Integer = 18
    Friend Const COMMAND_Exit As Integer = 19
    Friend Const COMMAND_First As Integer = 20
    Friend Const COMMAND_Hardcopy As Integer = 22
    Friend Const COMMAND_Help As Integer = 23
    Friend Const COMMAND_Indicate As Integer = 24
    Friend Const COMMAND_InsertDe As Integer = 25
    Friend Const COMMAND_Last As Integer = 27
    Friend Const COMMAND_Master As Integer = 28
    Friend Const COMMAND_NextCm As Integer = 29
    Friend Const COMMAND_NextItem As Integer = 30
    Friend Const COMMAND_Paste As Integer = 33
    Friend Const COMMAND_Prev As Integer = 34
    Friend Const COMMAND_PrevItem As Integer = 35
    Friend Const COMMAND_RelInf As Integer = 37
    Friend Const COMMAND_SearchCm As Integer = 38
    Friend Const COMMAND_SelectCm As Integer = 39
    Friend Const COMMAND_SList As Integer = 42
    Friend Const COMMAND_UndoDe As Integer = 43
    Friend Const COMMAND_UndoItem As Integer = 44
    Friend Const COMMAND_UpdateC As Integer = 45
    Friend Const COMMAND_UpdateChk As Integer = 45
    Friend Const COMMAND_ItemCopy As Integer = 47
    Friend Const COMMAND_ItemCut As Integer = 48
    Friend Const COMMAND_ItemPaste As Integer = 49
    Friend Const COMMAND_SelectCl As Integer = 50
    ''' <summary>
    ''' Exception category codes passed to AE_Log as pm_LogCode; within this class only
    ''' EXCEPTION_ThisSystemLocalOrOp is passed.
    ''' </summary>
    Friend Const EXCEPTION_HookMethodCentral As Integer = 1
    Friend Const EXCEPTION_ThisSystemLocalOrOp As Integer = 2
    Friend Const EXCEPTION_ThisSystemCentral As Integer = 3
    Friend Const EXCEPTION_HookMethodLocalOrOpSkipable As Integer = 4
    Friend Const EXCEPTION_HookMethodCentralSkipable As Integer = 5
    ''' <summary>
    ''' Possible results of AE_Log; callers here show an error to the user only when AE_Log returns
    ''' LOG_Standard.
    ''' </summary>
    Friend Const LOG_Standard As Integer = 0
    Friend Const LOG_ExceptionSkip As Integer = 1
    Friend Const LOG_ExceptionExit As Integer = 2

    ''' <summary>
    ''' Code page 932 (Shift_JIS) is used only to count bytes per character: a character that
    ''' encodes to 1 byte counts as half-width (ASCII, half-width katakana), and one that encodes to
    ''' 2 bytes counts as full-width; for example "A" gives 1 and "あ" gives 2.
    ''' </summary>
    Friend ReadOnly ShiftJisEncoding As Encoding = Encoding.GetEncoding(932)

    ''' <summary>
    ''' Control characters that AE_KeyInOkChar compares against; ch_Empty, the NUL character, is
    ''' also the input class that forbids all input.
    ''' </summary>
    Friend ReadOnly ch_Empty As Char = ControlChars.NullChar
    Friend ReadOnly ch_Return As Char = ControlChars.Cr
    Friend ReadOnly ch_Back As Char = ControlChars.Back
    Friend ReadOnly ch_Escape As Char = ChrW(27)

    ' *** Message Box ***

    Protected Const HeaderMessage As String = "CentralMain などのサーバを立ち上げてから､ 再度､ 起動し直してください。"

    ' ＊＊＊ 認証関連 ＊＊＊

    Friend EnsureSecurity As Boolean = False
    ''' <summary>
    ''' When True the remoting channel uses the process's default credentials and no login dialog is
    ''' shown; AE_Configuration may override it from the "UseDefaultCredentials" setting.
    ''' </summary>
    Friend UseDefaultCredentials As Boolean = True
    ''' <summary>
    ''' Upper bound on the number of failed attempts in AE_DoUpDownBytes; AE_Configuration replaces
    ''' it only with a positive integer from the "MaxRetryCount" setting.
    ''' </summary>
    Friend maxRetryCount As Integer = 3
    ''' <summary>
    ''' Credential that last completed a server call; while it is Nothing, AE_Login shows the login
    ''' form, and once set, AE_Login copies it instead.
    ''' </summary>
    Protected loginedCredential As System.Net.NetworkCredential = Nothing

    ' **********
    ' **** メンバ変数 ****
    ' **********

    Friend Shared comm As LansaTix.Remoting.Communicator

    ' ********** 
    ' **** 外部宣言関数 ****
    ' ********** 

#Region "ビープ音関数の外部宣言"
    ''' <summary>
    ''' Win32 MessageBeep; AE_Beep passes -1, which requests the standard simple beep rather than a
    ''' sound tied to a message-box icon.
    ''' </summary>
    Private Declare Function MessageBeep Lib "user32" (ByVal wType As Integer) As Integer
#End Region

    ' ********** 
    ' **** 初期設定文字列 ****
    ' ********** 

    Friend Shared ServerURL As String = "http://localhost:8080/REMOTING"
    ''' <summary>
    ''' Combined with CommunicatorAssemblyName as "type, assembly" to form the assembly-qualified
    ''' name that AE_StartUp resolves with Type.GetType.
    ''' </summary>
    Friend Shared CommunicatorTypeName As String = "LansaTix.Remoting.Communicator"
    Friend Shared CommunicatorAssemblyName As String = "LansaTix.Remoting"

    ' ********** 
    ' **** コンストラクタ ****
    ' ********** 

    Friend Sub New(ByVal pm_fB As FormBase)

        MyBase.New()

        ' ********** 
        ' **** フィールドの設定 ****
        ' ********** 

        fB = pm_fB

    End Sub

    ' ********** 
    ' **** Beep ****
    ' ********** 

    Friend Overridable Sub AE_Beep()

        ' ********** 
        ' **** ビープ音を発生させる ****
        ' ********** 

        MessageBeep(-1)

    End Sub

    ' ********** 
    ' **** ログ ****
    ' ********** 

    Friend Overridable Function AE_Log(ByVal fB As FormBase, _
                              ByVal pm_LogCode As Integer, _
                              ByVal pm_ex As Exception, _
                              ByVal ps_LogMsg As String) As Integer

        ' ********** 
        ' **** ログに情報を残す ****
        ' ********** 

        Return LOG_Standard

    End Function

    Friend Sub AE_Debug(ByVal fB As FormBase, _
                        ByVal ps_DebugMsg As String)

        ' Debug.WriteLine is compiled in only when the DEBUG symbol is defined, so this produces
        ' no output in release builds; the fB argument is not used.
        Debug.WriteLine(ps_DebugMsg)

    End Sub

    ' ********** 
    ' **** キーイン可能な文字かどうか調べる ****
    ' ********** 

    Friend Overridable Function AE_KeyInOkChar(ByVal fB As FormBase, _
                                     ByVal pm_Char As Char, _
                                     ByVal pm_KeyInOkClass As Short) As Boolean

        ' ********** 
        ' **** 引き数の説明 ****
        ' ********** 

        ' pm_Char - 調べるべきキャラクタ。
        ' pm_KeyInOkClass - pm_Char がインプット可能かどうかを指示するクラス。
        '' pm_KeyInOkClass が "0"～"3" の場合、
        '' 半角数字だけがインプット可能｡
        '' pm_KeyInOkClass が "A" の場合、
        '' 半角英数字とハイフンがインプット可能｡
        '' pm_KeyInOkClass が "B" の場合、
        '' 半角英数字とアンダースコアのほかに全角文字もインプット可能｡
        '' pm_KeyInOkClass が "C" の場合、
        '' 数字と符号とピリオドとスペースがインプット可能｡
        '' pm_KeyInOkClass が "D" の場合、
        '' Enter､ バックスペース､ スペース以外の1バイト文字インプット可能｡
        '' pm_KeyInOkClass が "E" の場合、
        '' 半角カナと半角数字とスペースがインプット可能｡
        '' pm_KeyInOkClass が "F" の場合、
        '' 半角数字と英大文字とハイフンとスペースがインプット可能｡
        '' pm_KeyInOkClass が "G" の場合、
        '' 半角数字と英大文字とスペースがインプット可能｡
        '' pm_KeyInOkClass が "H" の場合、
        '' Enter とバックスペース以外の半角文字がインプット可能｡
        '' pm_KeyInOkClass が "K" の場合、
        '' 半角カナと半角数字とスペースがインプット可能｡
        '' pm_KeyInOkClass が "L" の場合、
        '' 半角英小文字と数字とハイフンがインプット可能｡
        '' pm_KeyInOkClass が "M" の場合、
        '' 全角文字とスペースがインプット可能｡
        '' pm_KeyInOkClass が "N" の場合、
        '' バックスペース文字も Enter キー入力も Esc キー入力も無効。
        '' pm_KeyInOkClass が ControlChars.NullChar の場合、
        '' インプット不可｡

        ' ********** 
        ' **** データタイプに応じたキーインの制限を実施 ****
        ' ********** 

        Select Case ChrW(pm_KeyInOkClass)
            ' The class code arrives as a Short and is turned into a character by ChrW, so callers
            ' pass the character code of the class letter; class NUL refuses every character.
            Case ch_Empty ' インプット不可
                Return False

            ' Classes "0" through "3" all accept only the ASCII digits 0–9; full-width digits fail
            ' the range test.
            Case "0"c, "1"c, "2"c, "3"c
                If pm_Char >= "0"c AndAlso pm_Char <= "9"c Then
                    ' 数字である。
                    Return True
                End If

            ' Class "A" accepts ASCII letters of either case, digits and the hyphen, for example
            ' "a", "Z", "7", "-", but not "_" or a space.
            Case "A"c
                If pm_Char >= "A"c AndAlso pm_Char <= "Z"c _
                    OrElse pm_Char >= "a"c AndAlso pm_Char <= "z"c _
                    OrElse pm_Char >= "0"c AndAlso pm_Char <= "9"c Then

                    ' アルファベットまたは数字である。
                    Return True

                ElseIf pm_Char = "-"c Then
                    ' 符号の記入である。
                    Return True
                End If

            ' Class "B" accepts ASCII letters, digits and underscore, plus any character that
            ' takes two bytes in Shift_JIS; "あ" is accepted, but half-width "ｱ" (one byte) and a
            ' space are refused.
            Case "B"c
                If pm_Char >= "A"c AndAlso pm_Char <= "Z"c _
                    OrElse pm_Char >= "a"c AndAlso pm_Char <= "z"c _
                    OrElse pm_Char >= "0"c AndAlso pm_Char <= "9"c _
                    OrElse pm_Char = "_"c Then
                    ' アルファベットまたは数字である。
                    Return True

                ElseIf ShiftJisEncoding.GetByteCount(New Char() {pm_Char}) = 2 Then
                    ' 2 バイト文字である。
                    Return True
                End If

            ' Class "C" allows digits, plus and minus signs, the decimal point and space, by
            ' searching the allowed-character string; IndexOf returns -1 for any other character.
            Case "C"c
                If "0123456789+-. ".IndexOf(pm_Char) >= 0 Then
                    ' 数字である。
                    Return True
                End If

            ' Class "D" accepts any single-byte Shift_JIS character except carriage return,
            ' backspace and space; this is the same test as class "S".
            Case "D"c
                If ShiftJisEncoding.GetByteCount(New Char() {pm_Char}) = 1 _
                        AndAlso pm_Char <> ch_Return _
                        AndAlso pm_Char <> ch_Back _
                        AndAlso pm_Char <> " "c Then
                    '' pm_KeyInOkClass が "D" の場合だと、
                    '' 1バイト文字インプット可能｡
                    Return True
                End If

            ' U+FF61 to U+FF9F is the Unicode half-width katakana block, so class "E" takes
            ' half-width kana, digits and space; class "K" applies exactly the same test.
            Case "E"c
                If pm_Char >= ChrW(&HFF61) AndAlso pm_Char <= ChrW(&HFF9F) _
                        OrElse pm_Char >= "0"c AndAlso pm_Char <= "9"c _
                        OrElse pm_Char = " "c Then

                    ' pm_KeyInOkClass が "E" の場合だと、
                    ' 半角カナ文字および数字である。
                    Return True
                End If

            ' Class "F" accepts only uppercase letters; lowercase "a" is refused, unlike class
            ' "A".
            Case "F"c
                If pm_Char >= "A"c AndAlso pm_Char <= "Z"c _
                        OrElse pm_Char >= "0"c AndAlso pm_Char <= "9"c _
                        OrElse pm_Char = "-"c _
                        OrElse pm_Char = " "c Then
                    '' pm_KeyInOkClass が "F" の場合だと、
                    '' 半角数字と英大文字とハイフンとスペースがインプット可能｡
                    Return True
                End If

            Case "G"c
                If pm_Char >= "A"c AndAlso pm_Char <= "Z"c _
                        OrElse pm_Char >= "0"c AndAlso pm_Char <= "9"c _
                        OrElse pm_Char = " "c Then

                    ' pm_KeyInOkClass が "G" の場合だと、
                    ' 半角数字と英大文字とスペースがインプット可能｡
                    Return True
                End If

            ' Class "H" is class "D" without the space exclusion, so a space is accepted here.
            Case "H"c
                If ShiftJisEncoding.GetByteCount(New Char() {pm_Char}) = 1 _
                        AndAlso pm_Char <> ch_Return _
                        AndAlso pm_Char <> ch_Back Then
                    ' pm_KeyInOkClass が "H" の場合だと、
                    ' 半角文字がインプット可能｡
                    Return True
                End If

            ' Same test as class "E".
            Case "K"c
                If pm_Char >= ChrW(&HFF61) AndAlso pm_Char <= ChrW(&HFF9F) _
                        OrElse pm_Char >= "0"c AndAlso pm_Char <= "9"c _
                        OrElse pm_Char = " "c Then

                    ' pm_KeyInOkClass が "K" の場合だと、
                    ' 半角カナと半角数字とスペースがインプット可能｡
                    Return True
                End If

            ' Class "L" is the lowercase counterpart of class "U": "a" and "-" pass, "A" fails.
            Case "L"c
                If pm_Char >= "a"c AndAlso pm_Char <= "z"c _
                        OrElse pm_Char >= "0"c AndAlso pm_Char <= "9"c _
                        OrElse pm_Char = "-"c Then

                    ' pm_KeyInOkClass が "L" の場合だと、
                    ' 英小文字の半角文字と数字とハイフンのみがインプット可能｡
                    Return True
                End If

            ' Class "M" accepts a character whose width, as FormSuper.LenWid measures it, is 2, or
            ' a half-width space.
            Case "M"c
                If FormSuper.LenWid(pm_Char.ToString()) = 2 _
                        OrElse pm_Char = " "c Then

                    ' pm_KeyInOkClass が "M" の場合だと、
                    ' 全角文字はインプット可能｡
                    Return True
                End If

            ' Class "N" refuses only Enter, backspace and Escape and accepts every other
            ' character, including double-byte ones; class "V" applies the same test.
            Case "N"c
                If pm_Char <> ch_Return _
                        AndAlso pm_Char <> ch_Back _
                        AndAlso pm_Char <> ch_Escape Then

                    ' pm_KeyInOkClass が "N" の場合だと、
                    ' バックスペース文字も Enter キーの入力も許可しない｡
                    Return True
                End If

            ' Same test as class "D": single-byte, and not Enter, backspace or space.
            Case "S"c
                If ShiftJisEncoding.GetByteCount(New Char() {pm_Char}) = 1 _
                        AndAlso pm_Char <> ch_Return _
                        AndAlso pm_Char <> ch_Back _
                        AndAlso pm_Char <> " "c Then

                    ' Enter､ バックスペース､ スペース以外の半角文字がインプット可能｡
                    Return True
                End If

            ' Class "T" accepts digits and the hyphen only.
            Case "T"c
                If "0123456789-".IndexOf(pm_Char) >= 0 Then
                    ' 数字またはハイフンである。
                    Return True
                End If

            ' Class "U" accepts uppercase letters, digits and the hyphen, but not a space, which
            ' is what separates it from class "F".
            Case "U"c
                If pm_Char >= "A"c AndAlso pm_Char <= "Z"c _
                        OrElse pm_Char >= "0"c AndAlso pm_Char <= "9"c _
                        OrElse pm_Char = "-"c Then

                    ' アルファベットの大文字と数字とハイフンが入力可能である。
                    Return True
                End If

            ' Class "V" applies the same test as class "N".
            Case "V"c
                If pm_Char <> ch_Return AndAlso pm_Char <> ch_Back AndAlso pm_Char <> ch_Escape Then
                    Return True
                End If

            ' Class "W" accepts the era initials M, T, S and H in either case, the kanji 明, 大, 昭
            ' and 平, and digits.
            Case "W"c
                If "MTSHmtsh".IndexOf(pm_Char) >= 0 _
                        OrElse "0123456789明大昭平".IndexOf(pm_Char) >= 0 Then
                    ' 元号または数字である。
                    Return True
                End If

            ' Class "Z" accepts digits and space.
            Case "Z"c
                If "0123456789 ".IndexOf(pm_Char) >= 0 Then
                    ' 数字およびスペースである。
                    Return True
                End If

            ' A hyphen class has an empty branch, so like any unlisted class code it reaches the
            ' final Return False.
            Case "-"c

        End Select

        ' 上記のデータタイプ以外の場合はFalse を返す。
        Return False
    End Function


    ' ********** 
    ' **** MsgBox メソッド - 1) ****
    ' ********** 

    Friend Overridable Function AE_MsgBox(ByVal ps_Message As String) As MsgBoxResult
        ' With only a message, MessageBox.Show gives an OK button, no caption and no icon; the
        ' DialogResult is cast to MsgBoxResult, whose numeric values match (OK = 1, Cancel = 2,
        ' and so on).
        AE_MsgBox = CType(MessageBox.Show(ps_Message), MsgBoxResult)
    End Function

    ' ********** 
    ' **** MsgBox メソッド - 2) ****
    ' ********** 

    Friend Overridable Function AE_MsgBox(ByVal ps_Message As String, _
                                ByVal pm_MsgStyle As MsgBoxStyle) As MsgBoxResult
        Dim li_MsgStyle As Integer

        ' The MsgBoxStyle flags are split into WinForms enums by bit mask: &HF gives the buttons,
        ' &HF0 the icon, &H700 the default button and &H3FFFF800 the options; for example YesNo
        ' (4) Or Question (32) Or DefaultButton2 (256) = 292 gives 4 → YesNo, 32 → Question and
        ' 256 → Button2.
        li_MsgStyle = pm_MsgStyle
        ' A Nothing caption shows the dialog without a title.
        Return CType(MessageBox.Show(ps_Message, Nothing, _
            CType(li_MsgStyle And &HF, MessageBoxButtons), _
            CType(li_MsgStyle And &HF0, MessageBoxIcon), _
            CType(li_MsgStyle And &H700, MessageBoxDefaultButton), _
            CType(li_MsgStyle And &H3FFFF800, MessageBoxOptions)), MsgBoxResult)
    End Function

    ' ********** 
    ' **** MsgBox メソッド - 3) ****
    ' ********** 

    Friend Overridable Function AE_MsgBox(ByVal ps_Message As String, _
                                ByVal pm_MsgStyle As MsgBoxStyle, _
                                ByVal ps_MsgTitle As String) As MsgBoxResult
        Dim li_MsgStyle As Integer

        li_MsgStyle = pm_MsgStyle
        ' Same mask split as the two-argument overload, with ps_MsgTitle as the caption.
        Return CType(MessageBox.Show(ps_Message, ps_MsgTitle, _
            CType(li_MsgStyle And &HF, MessageBoxButtons), _
            CType(li_MsgStyle And &HF0, MessageBoxIcon), _
            CType(li_MsgStyle And &H700, MessageBoxDefaultButton), _
            CType(li_MsgStyle And &H3FFFF800, MessageBoxOptions)), MsgBoxResult)
    End Function

    ' ********** 
    ' **** MsgBox メソッド - 4) ****
    ' ********** 

    Friend Overridable Function AE_MsgBox(ByVal pm_owner As IWin32Window, _
                                ByVal ps_Message As String, _
                                ByVal pm_MsgStyle As MsgBoxStyle, _
                                ByVal ps_MsgTitle As String) As MsgBoxResult
        Dim li_MsgStyle As Integer

        li_MsgStyle = pm_MsgStyle
        ' Same mask split, but the dialog is modal to pm_owner.
        Return CType(MessageBox.Show(pm_owner, ps_Message, ps_MsgTitle, _
            CType(li_MsgStyle And &HF, MessageBoxButtons), _
            CType(li_MsgStyle And &HF0, MessageBoxIcon), _
            CType(li_MsgStyle And &H700, MessageBoxDefaultButton), _
            CType(li_MsgStyle And &H3FFFF800, MessageBoxOptions)), MsgBoxResult)
    End Function

    ' ********** 
    ' **** MsgBox メソッド - 5) ****
    ' ********** 

    Friend Overridable Function AE_MsgBox(ByVal pm_owner As IWin32Window, _
                                ByVal ps_Message As String, _
                                ByVal pm_MsgStyle As MsgBoxStyle, _
                                ByVal ps_MsgTitle As String, _
                                ByVal pm_auxiliary As Object) As MsgBoxResult
        Dim li_MsgStyle As Integer

        ' CInt gives the same integer as the implicit conversion in the other overloads, so the
        ' dialog is built exactly as in the four-argument overload.
        li_MsgStyle = CInt(pm_MsgStyle)
        Return CType(MessageBox.Show(pm_owner, ps_Message, ps_MsgTitle, _
            CType(li_MsgStyle And &HF, MessageBoxButtons), _
            CType(li_MsgStyle And &HF0, MessageBoxIcon), _
            CType(li_MsgStyle And &H700, MessageBoxDefaultButton), _
            CType(li_MsgStyle And &H3FFFF800, MessageBoxOptions)), MsgBoxResult)
    End Function

    ' ********** 
    ' **** メッセージライブラリの設定 ****
    ' ********** 

    Friend Overridable Function AE_MsgLibrary(ByVal fB As FormBase, _
                                    ByVal ps_MsgCode As String, _
                                    ByVal ps_AdditionalMsg As String) As Boolean

        ' ********** 
        ' **** ローカル変数 ****
        ' ********** 

        Dim ps_MsgForClass As String

        ' Message codes are matched case-insensitively through ToUpper; ps_MsgCode must not be
        ' Nothing, or the call throws NullReferenceException. The result is True when the user
        ' does not confirm a confirmation dialog (for "CURRENT" the sense is different), and every
        ' other path reaches Return False.
        Select Case ps_MsgCode.ToUpper()
            Case "APPEND"
                ' When fB.ExplicitExec is True the issue confirmation is skipped and the method
                ' returns False; UPDATE follows the same rule.
                If Not fB.ExplicitExec Then

                    ' ********** 
                    ' **** ユーザーへのメッセージを出力 ****
                    ' ********** 

                    If Not fB.MessageBoxShow(fB.myForm, _
                                             "伝票を発行します。", _
                                             fB.MyTitle, _
                                             MessageBoxButtons.OKCancel, _
                                             MessageBoxIcon.Information, _
                                             MessageBoxDefaultButton.Button2) _
                            = DialogResult.OK Then
                        Return True
                    End If

                End If

            ' Confirmation before switching to data entry; any answer other than OK returns True.
            Case "APPENDC"

                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' **** ユーザーの選択に対応 ****
                ' ********** 

                If Not fB.MessageBoxShow(fB.myForm, "データエントリに移行します。", fB.MyTitle, _
                                         MessageBoxButtons.OKCancel, MessageBoxIcon.Information) _
                        = DialogResult.OK Then
                    Return True
                End If

            ' Confirmation that unsaved changes on the screen will be discarded; declining returns
            ' True.
            Case "CANCEL"

                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' ********** 

                If Not fB.MessageBoxShow(fB.myForm, "当初の画面データ復元の指示によって､ この画面データに関する変更はなかったとみなされて､ 当初の状態に戻ります。", _
                                         fB.MyTitle, MessageBoxButtons.OKCancel, _
                                         MessageBoxIcon.Information) = DialogResult.OK Then
                    Return True
                End If

            ' Information-only codes such as this one show an OK dialog and fall through to Return
            ' False.
            Case "CLEARDE"

                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' ********** 

                fB.MessageBoxShow(fB.myForm, _
                                  "ボディ部または拡張ボディ部に挿入されている初期化された明細行を削除してから､ この操作を行ってください。", _
                                  fB.MyTitle, _
                                  MessageBoxButtons.OK, _
                                  MessageBoxIcon.Exclamation)

            ' The beep is sounded before the dialog; three sentences are joined with NewLine into
            ' one message.
            Case "COMPLETEC"

                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' ********** 

                AE_Beep()
                ps_MsgForClass = "インプットの必要な項目が残っています。"
                ps_MsgForClass &= ControlChars.NewLine & _
                                 "または､ エラーの項目かインプット途中の項目が残っています。"
                ps_MsgForClass &= ControlChars.NewLine & _
                                 "インプットを完結させてください。"
                fB.MessageBoxShow(fB.myForm, ps_MsgForClass, fB.MyTitle, _
                                  MessageBoxButtons.OK, _
                                  MessageBoxIcon.Exclamation)

            ' COPYDE and COPYITEM share one case and one message.
            Case "COPYDE", "COPYITEM"

                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' ********** 

                fB.MessageBoxShow(fB.myForm, "コピーすべき前行のデータが存在しません。", fB.MyTitle, _
                                  MessageBoxButtons.OK, _
                                  MessageBoxIcon.Exclamation)

            ' Unlike the other codes, True here means "go on": with data present (LastEDe not 0)
            ' it returns True at once, and with no data it returns True only when the user clicks
            ' OK.
            Case "CURRENT"

                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' **** ユーザーの選択に対応 ****
                ' ********** 

                If fB.LastEDe = 0 Then
                    If fB.MessageBoxShow(fB.myForm, _
                                         "データが存在しません。", fB.MyTitle, _
                                         MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = DialogResult.OK Then
                        Return True
                    End If
                Else
                    Return True
                End If

            ' The two lines are joined with NewLine before the single OK dialog.
            Case "CURSOR"

                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' ********** 

                ps_MsgForClass = "この上に空白の明細行があるので､ ここにデータをインプットすることはできません。"
                ps_MsgForClass &= ControlChars.NewLine & "カーソルを元の位置に戻します。"

                fB.MessageBoxShow(fB.myForm, ps_MsgForClass, fB.MyTitle, _
                                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            Case "DELETECM"

                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' **** ユーザーの選択に対応 ****
                ' ********** 

                If Not fB.MessageBoxShow(fB.myForm, "伝票を削除します。", fB.MyTitle, _
                                         MessageBoxButtons.OKCancel, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = DialogResult.OK Then
                    Return True
                End If

            ' ENDCK and ENDCM skip the dialog and return False when fB.CloseCode is 11; otherwise
            ' declining returns True.
            Case "ENDCK"

                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' **** ユーザーの選択に対応 ****
                ' ********** 

                If fB.CloseCode <> 11 Then
                    ' Shown with the Error icon because data still being entered will not be kept
                    ' on exit.
                    If Not fB.MessageBoxShow(fB.myForm, "終了すると､ インプット途中のデータが有効になりません。", fB.MyTitle, _
                                             MessageBoxButtons.OKCancel, MessageBoxIcon.Error) = DialogResult.OK Then
                        Return True
                    End If
                End If

            ' Same CloseCode 11 test as ENDCK, with a plain exit confirmation.
            Case "ENDCM"

                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' **** ユーザーの選択に対応 ****
                ' ********** 

                If fB.CloseCode <> 11 Then
                    ' Any answer other than OK returns True.
                    If Not fB.MessageBoxShow(fB.myForm, "終了します。", fB.MyTitle, _
                                             MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = DialogResult.OK Then
                        Return True
                    End If
                End If

            Case "FIRSTC"

                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' **** ユーザーの選択に対応 ****
                ' ********** 

                If Not fB.MessageBoxShow(fB.myForm, "先頭のレコードに移ります。", fB.MyTitle, _
                                         MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = DialogResult.OK Then
                    Return True
                End If

            Case "FIRSTCM"

                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' ********** 

                fB.MessageBoxShow(fB.myForm, "データが存在しません。", fB.MyTitle, _
                                  MessageBoxButtons.OK, _
                                  MessageBoxIcon.Exclamation)

            Case "HARDCOPY"

                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' **** ユーザーの選択に対応 ****
                ' ********** 

                If Not fB.MessageBoxShow(fB.myForm, "画面のハードコピーを印刷します。", fB.MyTitle, _
                                         MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = DialogResult.OK Then
                    Return True
                End If

            ' Builds the text from fB.ExceptionOfPrintForm.Message, so that exception must be set
            ' before this code is raised.
            Case "HARDCOPYERROR"

                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' **** 補足情報をユーザーへのメッセージに追加 ****
                ' ********** 

                fB.MessageBoxShow(fB.myForm, "印刷の準備がなされていません。(" & fB.ExceptionOfPrintForm.Message & ")", _
                                  fB.MyTitle, MessageBoxButtons.OK, _
                                  MessageBoxIcon.Error)

            ' Beeps and writes to the status line in COLOR_ErrorStatus rather than opening a
            ' dialog; PRECHECK1 and PRECHECK2 also use the status line.
            Case "HEADCOMPLETEC"

                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' ********** 

                AE_Beep()
                fB.StatusOut("ヘッド部のインプットを完結させてください。", _
                    COLOR_ErrorStatus)

            Case "INACTIVEDE"

                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' ********** 

                ps_MsgForClass = "ここにデータをインプットすることはできません。"
                ps_MsgForClass &= ControlChars.NewLine & _
                                 "矢印キー､ またはマウス､ シフト + Tab キーでカーソルを上に移動してください。"

                fB.MessageBoxShow(fB.myForm, ps_MsgForClass, fB.MyTitle, _
                                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            Case "INDICATE"

                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' **** ユーザーの選択に対応 ****
                ' ********** 

                If Not fB.MessageBoxShow(fB.myForm, "表示モードに変更してよいですか？ (一部のデータをインプットしていても､ なかったものとみなされます。)", fB.MyTitle, _
                                         MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = DialogResult.OK Then
                    Return True
                End If

            Case "INDICATEE"

                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' **** ユーザーの選択に対応 ****
                ' ********** 

                If Not fB.MessageBoxShow(fB.myForm, "この表示を終えてよいですか？", fB.MyTitle, _
                                         MessageBoxButtons.OKCancel, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = DialogResult.OK Then
                    Return True
                End If


            Case "INSERTDE"

                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' ********** 

                fB.MessageBoxShow(fB.myForm, "ボディ部または拡張ボディ部に余裕がないために､ この操作はできません。", fB.MyTitle, _
                                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            Case "LASTC"

                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' **** ユーザーの選択に対応 ****
                ' ********** 

                If Not fB.MessageBoxShow(fB.myForm, "最終のレコードに移ります。", fB.MyTitle, _
                                         MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = DialogResult.OK Then
                    Return True
                End If

            Case "LASTCM"

                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' ********** 

                fB.MessageBoxShow(fB.myForm, "データが存在しません。", fB.MyTitle, _
                                  MessageBoxButtons.OK, _
                                  MessageBoxIcon.Exclamation)


            Case "NEXTC"

                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' **** ユーザーの選択に対応 ****
                ' ********** 

                If Not fB.MessageBoxShow(fB.myForm, "次のレコードに移ります。", fB.MyTitle, _
                                         MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = DialogResult.OK Then
                    Return True
                End If

            Case "NEXTCM"

                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' ********** 

                fB.MessageBoxShow(fB.myForm, "この後ろにデータはありません。", fB.MyTitle, _
                                  MessageBoxButtons.OK, _
                                  MessageBoxIcon.Exclamation)

            Case "OUTPUTONLY"

                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' ********** 

                ps_MsgForClass = "この項目は出力専用ですから､ データをインプットすることはできません。"
                ps_MsgForClass &= ControlChars.NewLine _
                    & "矢印キー､ またはマウス､ Tab キーでカーソルを移動してください。"

                fB.MessageBoxShow(fB.myForm, ps_MsgForClass, fB.MyTitle, _
                                  MessageBoxButtons.OK, _
                                  MessageBoxIcon.Exclamation)

            ' Reported on the status line, so no dialog interrupts entry.
            Case "PRECHECK1"

                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' ********** 

                fB.StatusOut("この項目にはインプットが必要です。", COLOR_ErrorStatus)


            Case "PRECHECK2"

                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' ********** 

                fB.StatusOut("この項目には左端から右端まで文字をインプットしてください。", _
                    COLOR_ErrorStatus)

            Case "PREVC"

                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' **** ユーザーの選択に対応 ****
                ' ********** 

                If Not fB.MessageBoxShow(fB.myForm, "一つ前のレコードに移ります。", fB.MyTitle, _
                                         MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = DialogResult.OK Then
                    Return True
                End If

            Case "PREVCM"

                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' ********** 

                fB.MessageBoxShow(fB.myForm, "この前にデータはありません。", fB.MyTitle, _
                                  MessageBoxButtons.OK, _
                                  MessageBoxIcon.Exclamation)

            Case "RECALC"

                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' **** 補足情報をユーザーへのメッセージに追加 ****
                ' ********** 

                ps_MsgForClass = "ヘッド部またはテール部の項目を変更したため､ ボディ部または拡張ボディ部の項目に "
                ' The count comes from fB.ErrorC; with ErrorC = 3 the sentence reads "... 3
                ' 個のエラーが検出されました。".
                ps_MsgForClass = ps_MsgForClass & fB.ErrorC.ToString() & " 個のエラーが検出されました。"
                ps_MsgForClass &= ControlChars.NewLine & _
                    "カーソルをエラーの項目に移動して修正してください。"

                fB.MessageBoxShow(fB.myForm, ps_MsgForClass, fB.MyTitle, _
                                  MessageBoxButtons.OK, _
                                  MessageBoxIcon.Exclamation)

            ' While fB.RecalcMode is True the message is suppressed entirely.
            Case "RELCHECK"

                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' ********** 

                If Not fB.RecalcMode Then
                    fB.MessageBoxShow(fB.myForm, _
                                      "この項目より先にデータエラーの項目を修正してください。", _
                                      fB.MyTitle, MessageBoxButtons.OK, _
                                      MessageBoxIcon.Exclamation)
                End If

            Case "SELECTCM"

                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' **** ユーザーの選択に対応 ****
                ' ********** 

                If Not fB.MessageBoxShow(fB.myForm, "選択モードに変更してよいですか？ (一部のデータをインプットしていても､ なかったものとみなされます。)", fB.MyTitle, _
                                         MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = DialogResult.OK Then
                    Return True
                End If


            ' Recognised but does nothing; it returns False without reaching the unknown-code
            ' message in Case Else.
            Case "SELECTE"


            Case "UPDATE"

                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' **** ユーザーの選択に対応 ****
                ' ********** 

                If Not fB.ExplicitExec Then
                    If Not fB.MessageBoxShow(fB.myForm, "伝票を更新します。", fB.MyTitle, _
                            MessageBoxButtons.OKCancel, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = DialogResult.OK Then
                        Return True
                    End If
                End If


            ' Asks with the Question icon and Cancel as default (Button2), because nothing has
            ' been entered; declining returns True.
            Case "UPDATE2"
                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' **** ユーザーの選択に対応 ****
                ' ********** 

                If Not fB.MessageBoxShow(fB.myForm, "何もインプットされていませんが､ 伝票を更新しますか？", fB.MyTitle, _
                                         MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.OK Then
                    Return True
                End If

            Case "UPDATEC"

                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' **** ユーザーの選択に対応 ****
                ' ********** 

                If Not fB.MessageBoxShow(fB.myForm, "更新モードに変更してよいですか？ (一部のデータをインプットしていても､ なかったものとみなされます。)", fB.MyTitle, _
                                         MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = DialogResult.OK Then
                    Return True
                End If

            Case "VERSIONERROR"

                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' ********** 

                fB.MessageBoxShow(fB.myForm, "バージョンレベルなどが異なるので､ プログラムの再合成､ またはフレームワークの参照に関する設定の変更が必要です。", _
                        fB.MyTitle, MessageBoxButtons.OK, _
                        MessageBoxIcon.Error)


            ' The two central-load codes are the only ones that use ps_AdditionalMsg; it goes to
            ' fB.ShowException together with the code and HeaderMessage.
            Case "CENTRALLOAD"
                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' ********** 
                fB.ShowException(ps_MsgCode, ps_AdditionalMsg, HeaderMessage)

            Case "CENTRALFORMLOAD"
                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' ********** 

                fB.ShowException(ps_MsgCode, ps_AdditionalMsg, HeaderMessage)

            ' An unknown code is reported with the code quoted in the text, and the method still
            ' returns False.
            Case Else
                ' ********** 
                ' **** ユーザーへのメッセージを出力 ****
                ' ********** 


                ps_MsgForClass = "アプリケーション開発時に実施したメッセージの変更に問題があります。"
                ps_MsgForClass = ps_MsgForClass & ControlChars.NewLine & _
                                "メッセージコード (" & ps_MsgCode & ") の受け口のプログラムがありません。"
                fB.MessageBoxShow(fB.myForm, ps_MsgForClass, fB.MyTitle, _
                                 MessageBoxButtons.OK, _
                                 MessageBoxIcon.Exclamation)

        End Select

        ' Reached by every code that did not return early, including declined-as-False paths such
        ' as skipped dialogs.
        Return False
    End Function


    ' ********** 
    ' **** アプリケーションの終了 ****
    ' ********** 

    Friend Overridable Sub AE_Exit(ByVal fB As FormBase)


        ' ********** 
        ' **** フェードアウトの実施 ****
        ' ********** 

        DirectCast(fB, DriverLocalOrOp).Fadeout()

        ' ********** 
        ' **** アンロードの実施 ****
        ' ********** 

        fB.Dispose(True)

        ' ********** 
        ' **** アプリケーションの終了 ****
        ' ********** 

        Application.Exit()
        ' Application.Exit only asks message loops to close; Environment.Exit(0) then ends the
        ' process at once with exit code 0, so no code after this call runs.
        Environment.Exit(0)

    End Sub

    ' ********** 
    ' **** サーバとのデータ送受信 ****
    ' ********** 

    Friend Overridable Function AE_DoUpDownBytes(ByVal fB As FormBase, _
                                    ByVal pm_Bytes As Byte()) As Byte()

        ' retryWithCredential is True after the login form has been shown; on the next pass it
        ' makes the loop first ask Retry/Cancel before trying again.
        Dim retryWithCredential As Boolean = False
        Dim credential As System.Net.NetworkCredential = Nothing
        ' Counts failed attempts; the loop ends once it reaches maxRetryCount, so with the default
        ' of 3 UpDownBytes is called at most three times.
        Dim retryCount As Integer = 0
        ' Holds the latest failure text; it is appended to the retry prompt and to the final error
        ' dialog.
        Dim message As String = String.Empty

        While True

            Try
                ' Skipped on the first pass; after a login-form failure the user may cancel, which
                ' leaves the loop and reports the error.
                If retryWithCredential Then
                    Dim msg As New StringBuilder("認証に失敗しました。再試行しますか?")
                    If message.Length > 0 Then
                        msg.Append(Environment.NewLine)
                        msg.Append(message)
                    End If
                    Dim result As DialogResult = _
                        fB.MessageBoxShow(msg.ToString(), fB.MyTitle, _
                                          MessageBoxButtons.RetryCancel, MessageBoxIcon.Error)
                    If result = DialogResult.Cancel Then
                        Exit While
                    End If
                End If

                ' Only a secured channel without default credentials sends an explicit user name
                ' and password.
                If EnsureSecurity Then
                    If UseDefaultCredentials Then
                        ' 既定の資格情報を使用する。
                    Else
                        ' A fresh credential is filled on every pass, either from the login form
                        ' or from loginedCredential.
                        credential = New System.Net.NetworkCredential
                        ' AE_Login returns True only when it showed the login form, so a cached
                        ' credential that fails does not trigger the Retry/Cancel prompt.
                        retryWithCredential = AE_Login(fB, credential)
                        ' 認証サーバーには.Passwordプロパティだけでなく.UserNameも渡します。
                        Dim properties As IDictionary = System.Runtime.Remoting.Channels.ChannelServices.GetChannelSinkProperties(comm)
                        If properties Is Nothing Then
                            Throw New WorkFrameException("｢リモートオブジェクトの ChannelSinkProperties が取得できませんでした (Nothing)｣")
                        End If
                        ' The user name and password are written into the channel sink properties
                        ' of the comm proxy, so the next remoting call through comm sends them.
                        properties("username") = credential.UserName
                        properties("password") = credential.Password
                    End If
                End If

                ' comm must have been set by AE_StartUp; on success the loop returns here without
                ' touching retryCount.
                Dim responseBytes As Byte() = comm.UpDownBytes(pm_Bytes)
                ' Remembers the credential that worked, so later calls to AE_Login reuse it
                ' instead of showing the login form.
                If Not UseDefaultCredentials Then
                    AE_LoginSuccessed(fB, credential)
                End If
                Return responseBytes

            Catch ex As System.Security.Authentication.AuthenticationException
                ' Authentication failures always count as a retryable attempt.
                message = ex.ToString()
                ' 再試行に進みます。
            Catch ex As System.Net.WebException
                ' A WebException is retried only when the login form was shown this pass and the
                ' HTTP status is 401 Unauthorized or 403 Forbidden; any other status, or a failure
                ' without an HTTP response, ends the loop.
                message = ex.ToString()
                Dim response As System.Net.HttpWebResponse
                If Not ex.Response Is Nothing AndAlso TypeOf ex.Response Is System.Net.HttpWebResponse Then
                    response = DirectCast(ex.Response, System.Net.HttpWebResponse)
                    If retryWithCredential Then
                        If response.StatusCode = System.Net.HttpStatusCode.Unauthorized _
                                OrElse response.StatusCode = System.Net.HttpStatusCode.Forbidden Then
                            message = "ユーザ認証に成功することができませんでした。" & Environment.NewLine & message
                            ' ユーザ認証に失敗しました。再試行に進みます。
                        Else
                            ' その他の WebException が起こった時は、失敗です。
                            Exit While
                        End If
                    Else
                        Exit While
                    End If
                Else
                    Exit While
                End If
            Catch ex As Exception
                ' Other exceptions end the loop at once; the message is filled from the innermost
                ' exception only when AE_Log returns LOG_Standard.
                If AE_Log(fB, EXCEPTION_ThisSystemLocalOrOp, ex, ex.GetBaseException.Message) = LOG_Standard Then
                    Dim innerEx As Exception = ex.GetBaseException
                    If innerEx Is Nothing Then
                        message = ex.ToString
                    Else
                        message = innerEx.ToString
                    End If
                End If
                Exit While
            End Try

            ' Reached only after a retryable failure: an AuthenticationException, or a 401/403
            ' after a login prompt.
            retryCount += 1
            If retryCount >= maxRetryCount Then
                Exit While
            End If
        End While

        ' Every path that leaves the loop without a response reports the connection failure and
        ' returns Nothing, so callers must check for Nothing.
        fB.ShowException("UpDownBytes", "サーバーコンピュータに接続できませんでした。" & Environment.NewLine & message)
        Return Nothing
    End Function 'UpDownBytes


    ''' <summary>
    ''' Must run before AE_DoUpDownBytes: the root form builds the remoting proxy, and a child form
    ''' takes its parent's.
    ''' </summary>
    Friend Overridable Sub AE_StartUp(ByVal fB As FormBase)
        ' Configuration is loaded first because ServerURL, EnsureSecurity and
        ' UseDefaultCredentials feed the channel that is built below.
        AE_Configuration(fB)
        Dim ls_ExceptionCentralAddress As String = Nothing
        Dim ls_ExceptionCentralMessage As String = Nothing
        ' Only a form with no parentFB creates the channel and proxy; the Else branch reuses the
        ' proxy from FormLocal.baseComm.
        If fB.parentFB Is Nothing Then
            Dim lex As System.Exception = Nothing
            Try
                ' ls_ExceptionCentralAddress is moved forward before each stage, so an error
                ' dialog names the last stage that was reached.
                ls_ExceptionCentralAddress = "Channel のコンストラクト時のエラー。"
                ' useDefaultCredentials is passed to the channel so that it sends the process's
                ' own credentials when that setting is True.
                Dim properties As New System.Collections.Specialized.ListDictionary
                properties.Add("port", 0)
                properties.Add("name", String.Empty)
                properties.Add("useDefaultCredentials", UseDefaultCredentials)
                Dim channel As System.Runtime.Remoting.Channels.IChannel

                If ServerURL.StartsWith("http:") OrElse ServerURL.StartsWith("https:") Then
                    channel = New System.Runtime.Remoting.Channels.Http.HttpClientChannel(properties, Nothing)
                ElseIf ServerURL.StartsWith("tcp:") Then
                    channel = New System.Runtime.Remoting.Channels.Tcp.TcpClientChannel(properties, Nothing)
                Else
                    Throw New WorkFrameException("｢ServerURL の内容が正しくありません (http:, https: または tcp: で始まる文字列にしてください)｣")
                End If
                ls_ExceptionCentralAddress = "通信用の channel 登録時のエラー。"
                Try
                    Dim commType As String = CommunicatorTypeName + ", " + CommunicatorAssemblyName
                    ' Type.GetType returns Nothing when the type or assembly cannot be found,
                    ' which is turned into a WorkFrameException naming the type string.
                    Dim remoteType As Type = Type.GetType(commType)
                    If remoteType Is Nothing Then
                        Throw New WorkFrameException("｢型""" & commType & """が見つからないためサーバへの接続ができませんでした｣")
                    End If
                    Dim clientEntry As System.Runtime.Remoting.WellKnownClientTypeEntry = _
                        System.Runtime.Remoting.RemotingConfiguration.IsWellKnownClientType(remoteType)
                    ' Registration happens only once per application domain; if the type is
                    ' already registered as a well-known client type, the registered name and URL
                    ' are written to the console and the existing registration is kept.
                    If clientEntry Is Nothing Then
                        ' EnsureSecurity is passed as the channel's ensureSecurity flag.
                        System.Runtime.Remoting.Channels.ChannelServices.RegisterChannel(channel, EnsureSecurity)

                        ls_ExceptionCentralAddress = "リモートオブジェクト取得時のエラー。"
                        ' After this registration, New Communicator creates a proxy to ServerURL
                        ' instead of a local object.
                        System.Runtime.Remoting.RemotingConfiguration.RegisterWellKnownClientType(remoteType, ServerURL)
                    Else
                        Console.WriteLine( _
                            "ClientTypeEntry is Registered And Name=""{0}"" Url=""{1}""", _
                            clientEntry.ObjectType.Name, clientEntry.ObjectUrl.ToString() _
                        )
                    End If
                Catch ex As System.Runtime.Remoting.RemotingException
                    ' A channel that is already registered is recognised by comparing the
                    ' exception text with two fixed Japanese messages; any other RemotingException
                    ' is rethrown to the outer handler.
                    If ex.Message.Equals("チャネル 'http' はすでに登録されています。") OrElse _
                            ex.Message.Equals("チャネル 'tcp' はすでに登録されています。") Then
                        ' channel が既に登録済みの場合は、この例外を無視します。
                    Else
                        Throw ex
                    End If
                End Try
                ls_ExceptionCentralAddress = "リモートオブジェクトのコンストラクト時のエラー。"
                ' Stored in the Shared comm field and handed to the form as baseComm, so child
                ' forms and AE_DoUpDownBytes use the same proxy.
                comm = New LansaTix.Remoting.Communicator
                CType(fB, FormLocal).baseComm = comm
                If comm Is Nothing Then
                    ls_ExceptionCentralMessage = "リモートオブジェクトをコンストラクトできません。"
                End If
            Catch ex As Exception
                ' Any failure keeps the exception and its innermost message; a non-empty message
                ' makes the block below report the error.
                lex = ex
                ls_ExceptionCentralMessage = ex.GetBaseException.Message
            End Try
            ' The error is shown only when AE_Log returns LOG_Standard, so an override of AE_Log
            ' can suppress the dialog.
            If Not ls_ExceptionCentralMessage Is Nothing AndAlso ls_ExceptionCentralMessage.Length <> 0 Then
                If AE_Log(fB, EXCEPTION_ThisSystemLocalOrOp, lex, lex.GetBaseException.Message) = LOG_Standard Then
                    CType(fB, FormPlatform).ShowException(ls_ExceptionCentralAddress, ls_ExceptionCentralMessage, HeaderMessage)
                End If
            End If
        Else
            ' Child forms take the proxy that their FormLocal already holds in baseComm.
            comm = CType(DirectCast(fB, FormLocal).baseComm, LansaTix.Remoting.Communicator)
        End If
    End Sub 'AE_StartUp


    ''' <summary>
    ''' Each setting that is absent (Nothing from FormLclCnt.GetAppSetting) leaves the current value
    ''' unchanged.
    ''' </summary>
    Protected Sub AE_Configuration(ByVal fB As FormBase)
        Dim urlConfig As String = FormLclCnt.GetAppSetting("CentralServerURL")
        If Not urlConfig Is Nothing Then
            ' ServerURL is Shared, so this changes the URL for every instance.
            ServerURL = urlConfig
        End If

        Dim ensureSecurityConfig As String = FormLclCnt.GetAppSetting("EnsureSecurity")
        If Not ensureSecurityConfig Is Nothing Then
            ' Compared case-insensitively with "True": "true" gives True, and any other value such
            ' as "yes" or "1" gives False.
            EnsureSecurity = String.Compare(ensureSecurityConfig, "True", True) = 0
        End If

        Dim defaultCredentialsConfig As String = FormLclCnt.GetAppSetting("UseDefaultCredentials")
        If Not defaultCredentialsConfig Is Nothing Then
            UseDefaultCredentials = String.Compare(defaultCredentialsConfig, "True", True) = 0
        End If

        Dim maxRetryCountConfig As String = FormLclCnt.GetAppSetting("MaxRetryCount")
        Dim retryCount As Integer = -1
        ' TryParse fails on Nothing or on non-numeric text, and only a positive result replaces
        ' the default: "5" gives 5, while "0" or "-2" leave it at 3.
        If Integer.TryParse(maxRetryCountConfig, retryCount) Then
            If retryCount > 0 Then
                maxRetryCount = retryCount
            End If
        End If

    End Sub 'AE_Configuration


    ''' <summary>
    ''' Fills the caller's credential in place; the Boolean result becomes retryWithCredential in
    ''' AE_DoUpDownBytes.
    ''' </summary>
    Protected Friend Overridable Function AE_Login(ByVal fB As FormBase, ByVal credential As System.Net.NetworkCredential) As Boolean
        ' Until a server call succeeds, every call shows the login form owned by fB.myForm.
        If loginedCredential Is Nothing Then
            Dim form As LoginForm = LoginForm.Login(fB.myForm)
            If form Is Nothing Then
                CType(fB, FormLocalOrOp).EmergencyExit()
            End If
            credential.UserName = form.UserName
            credential.Password = form.Password

            ' True means the user typed the credential, so a later authentication failure asks
            ' Retry/Cancel.
            Return True
        Else
            credential.UserName = loginedCredential.UserName
            credential.Password = loginedCredential.Password

            ' False means the cached credential was used, so a failure is retried without a
            ' prompt.
            Return False
        End If
    End Function

    ''' <summary>
    ''' Called by AE_DoUpDownBytes after UpDownBytes returns without an exception; it stores the
    ''' credential object itself for later calls to AE_Login.
    ''' </summary>
    Protected Friend Overridable Sub AE_LoginSuccessed(ByVal fB As FormBase, ByVal credential As System.Net.NetworkCredential)
        ' ログインに成功した credential を保持する。
        loginedCredential = credential
    End Sub


    ' ********** 
    ' **** WrpInteger オブジェクトから Integer 値を返す ****
    ' ********** 

    Friend Shared Function GetIntegerV(ByVal pm_wrpInteger As WrpInteger) As Integer
        ' A Nothing wrapper reads as 0.
        If pm_wrpInteger Is Nothing Then
            Return 0
        Else
            Return pm_wrpInteger.intValue()
        End If
    End Function

    ' ********** 
    ' **** WrpDecimal オブジェクトから Decimal 値を返す ****
    ' ********** 

    Friend Shared Function GetDecimalV(ByVal pm_wrpDecimal As WrpDecimal) As Decimal
        ' A Nothing wrapper reads as Decimal.Zero.
        If pm_wrpDecimal Is Nothing Then
            Return Decimal.Zero
        Else
            Return pm_wrpDecimal.DecimalV
        End If
    End Function

    ' ********** 
    ' **** 引き数を String 値に自動変換する ****
    ' ********** 

    Friend Shared Function GetStringV(ByVal ps_String As String) As String
        ' Turns Nothing into String.Empty so callers can use string members without a null check.
        If ps_String Is Nothing Then
            Return String.Empty
        Else
            Return ps_String
        End If
    End Function


    ' ********** 
    ' **** WrpBoolean オブジェクトから Boolean 値を返す ****
    ' ********** 

    Friend Shared Function GetBooleanV(ByVal pm_wrpBoolean As WrpBoolean) As Boolean
        ' A Nothing wrapper reads as False.
        If pm_wrpBoolean Is Nothing Then
            Return False
        Else
            Return pm_wrpBoolean.booleanValue()
        End If
    End Function

End Class
#End Region
