' Provides level-0 message services for a FormBase screen: brush colours, numeric codes for
' commands, business exceptions and logging, per-character key-in checks by class code, MessageBox
' wrappers, and a library that turns a message code into a dialog or status-line text. One
' instance is built per form. AE_KeyInOkChar, AE_MsgLibrary, AE_Log and AE_Exit take the form as
' an argument rather than reading the stored field. AE_MsgLibrary answers the caller with a
' Boolean, True mostly when the user did not confirm with OK, and draws on AE_Beep, the form's
' MessageBoxShow and StatusOut, and the error-status colour. Most members are Overridable, so a
' derived class can replace one message or check, and the shared Get*V helpers turn a Nothing
' reference into 0, False or an empty string.
Imports SWF = System.Windows.Forms

Imports LansaTix.WorkFrame

Imports System.Windows

''' <summary>
''' アプリケーション・メッセージ・パッケージ　レベル０
''' </summary>
''' <remarks>
''' 具体的なメッセージを文字列として指定するサブルーチンや関数は、
''' すべてこのパッケージのサブルーチンとして定義されます。
''' </remarks>
Class Ae_MsgL0

    ''' <summary>フォームオブジェクト　参照変数</summary>
    ''' <remarks></remarks>
    Friend ReadOnly fB As FormBase

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="pm_fB">親フォーム</param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal pm_fB As FormBase)

        ' The field is ReadOnly, so it can only be set here. Methods below that take their own fB
        ' parameter shadow this field, so inside them every reference to fB means the argument.
        fB = pm_fB          '親フォームを設定

    End Sub

    '======================================================================
    '表示モードに関するもの
    '
    '処理中表示データの色指定を表示モード別に列挙
    '======================================================================

    ''' <summary>最も明るい表示状態の色</summary>
    ''' <remarks></remarks>
    Friend ReadOnly COLOR_BrightON As Media.SolidColorBrush = Media.Brushes.Yellow

    ''' <summary>不完結表示データ用色</summary>
    ''' <remarks></remarks>
    Friend ReadOnly COLOR_Incomplete As Media.SolidColorBrush = Media.Brushes.Teal

    ''' <summary>チェックエラー</summary>
    ''' <remarks></remarks>
    Friend ReadOnly COLOR_CheckError As Media.SolidColorBrush = Media.Brushes.Red

    ''' <summary>関連チェック要</summary>
    ''' <remarks></remarks>
    Friend ReadOnly COLOR_RelCheck As Media.SolidColorBrush = Media.Brushes.Magenta

    ''' <summary>適正チェック済</summary>
    ''' <remarks></remarks>
    Friend ReadOnly COLOR_Checked As Media.SolidColorBrush = Media.Brushes.Black

    ''' <summary>各項目のインジケーター</summary>
    ''' <remarks></remarks>
    Friend ReadOnly COLOR_Indicator As Media.SolidColorBrush = Media.Brushes.White

    ''' <summary>各項目の背景色</summary>
    ''' <remarks></remarks>
    Friend ReadOnly COLOR_NormalBack As Media.SolidColorBrush = Media.Brushes.White

    ''' <summary>入力を促す場合状態表示の色</summary>
    ''' <remarks></remarks>
    Friend ReadOnly COLOR_PromptStatus As Media.SolidColorBrush = Media.Brushes.Blue

    ''' <summary>エラーの場合状態表示の色</summary>
    ''' <remarks></remarks>
    Friend ReadOnly COLOR_ErrorStatus As Media.SolidColorBrush = Media.Brushes.Red

    '======================================================================
    '機能コマンドキーの種類を示すコード
    '======================================================================

    ''' <summary>データ行の追加</summary>
    ''' <remarks></remarks>
    Friend Const COMMAND_AppendC As Integer = 1

    ''' <summary>データの発行</summary>
    ''' <remarks></remarks>
    Friend Const COMMAND_AppendChk As Integer = 1
    ''' <summary>
    ''' Command codes are plain Integers, not an enum. Their values are not contiguous, and they are
    ''' listed by name rather than by value, so check existing numbers before adding a new code.
    ''' </summary>
    Friend Const COMMAND_Cancel As Integer = 2
    Friend Const COMMAND_ClearDe As Integer = 4
    Friend Const COMMAND_ClearItm As Integer = 5

    ''' <summary>前行データコピー</summary>
    ''' <remarks></remarks>
    Friend Const COMMAND_Copy As Integer = 6

    ''' <summary>前行データコピー</summary>
    ''' <remarks></remarks>
    Friend Const COMMAND_CopyDe As Integer = 7

    ''' <summary>切り取り</summary>
    ''' <remarks></remarks>
    Friend Const COMMAND_Cut As Integer = 10
    ''' <summary>
    ''' DeleteCm (12), DeleteDe (13) and DeleteDR (14) are separate codes. A handler that switches
    ''' on the code must list each one it supports.
    ''' </summary>
    Friend Const COMMAND_DeleteCm As Integer = 12

    ''' <summary>データ行の削除</summary>
    ''' <remarks></remarks>
    Friend Const COMMAND_DeleteDe As Integer = 13

    ''' <summary>データの削除</summary>
    ''' <remarks></remarks>
    Friend Const COMMAND_DeleteDR As Integer = 14
    ''' <summary>
    ''' EndCm (16) and Exit (19) are distinct values even though both relate to ending. Code that
    ''' tests for one does not catch the other.
    ''' </summary>
    Friend Const COMMAND_EndCm As Integer = 16
    Friend Const COMMAND_Execute As Integer = 18

    ''' <summary>終了する</summary>
    ''' <remarks></remarks>
    Friend Const COMMAND_Exit As Integer = 19
    ''' <summary>
    ''' First (20) pairs with Last (27), and Prev (34) with NextCm (29). Record-navigation handlers
    ''' compare against these exact numbers.
    ''' </summary>
    Friend Const COMMAND_First As Integer = 20
    Friend Const COMMAND_Hardcopy As Integer = 22

    ''' <summary>ヘルプ画面の表示</summary>
    ''' <remarks></remarks>
    Friend Const COMMAND_Help As Integer = 23
    ''' <summary>
    ''' Indicate (24) is the command counterpart of the "INDICATE" message code in AE_MsgLibrary.
    ''' The link between the two is by convention only, since nothing here maps one to the other.
    ''' </summary>
    Friend Const COMMAND_Indicate As Integer = 24

    ''' <summary>データ行の挿入</summary>
    ''' <remarks></remarks>
    Friend Const COMMAND_InsertDe As Integer = 25
    ''' <summary>
    ''' Last and Master sit at 27 and 28. Value 26 is not assigned in this list.
    ''' </summary>
    Friend Const COMMAND_Last As Integer = 27
    Friend Const COMMAND_Master As Integer = 28
    Friend Const COMMAND_NextCm As Integer = 29
    ''' <summary>
    ''' NextItem (30) and PrevItem (35) move between items, while NextCm and Prev move between
    ''' records.
    ''' </summary>
    Friend Const COMMAND_NextItem As Integer = 30

    ''' <summary>貼り付け</summary>
    ''' <remarks></remarks>
    Friend Const COMMAND_Paste As Integer = 33
    ''' <summary>
    ''' Prev has no "Cm" suffix, unlike NextCm. Use the names exactly as declared.
    ''' </summary>
    Friend Const COMMAND_Prev As Integer = 34
    Friend Const COMMAND_PrevItem As Integer = 35
    Friend Const COMMAND_RelInf As Integer = 37
    ''' <summary>
    ''' The three resize codes take 51 to 53, which is above the Search and Select codes declared
    ''' after them at 38 and 39.
    ''' </summary>
    Friend Const COMMAND_ResizeLarger As Integer = 51

    ''' <summary>画面の元の大きさ</summary>
    ''' <remarks></remarks>
    Friend Const COMMAND_ResizeNormal As Integer = 52

    ''' <summary>画面の縮小</summary>
    ''' <remarks></remarks>
    Friend Const COMMAND_ResizeSmaller As Integer = 53
    ''' <summary>
    ''' SearchCm (38) and SelectCm (39) come after the resize block in the source but have lower
    ''' values.
    ''' </summary>
    Friend Const COMMAND_SearchCm As Integer = 38
    Friend Const COMMAND_SelectCm As Integer = 39

    ''' <summary>選択項目のリストアップ</summary>
    ''' <remarks></remarks>
    Friend Const COMMAND_SList As Integer = 42

    ''' <summary>データ行の削除の取消し</summary>
    ''' <remarks></remarks>
    Friend Const COMMAND_UndoDe As Integer = 43
    ''' <summary>
    ''' UndoItem (44) undoes an item-level change, beside UndoDe (43) for a data row.
    ''' </summary>
    Friend Const COMMAND_UndoItem As Integer = 44
    ''' <summary>
    ''' UpdateC and UpdateChk both equal 45, and AppendC and AppendChk both equal 1. Either name of
    ''' a pair selects the same command in any comparison.
    ''' </summary>
    Friend Const COMMAND_UpdateC As Integer = 45

    ''' <summary>データの更新</summary>
    ''' <remarks></remarks>
    Friend Const COMMAND_UpdateChk As Integer = 45

    ''' <summary>
    ''' The item clipboard codes 47 to 49 and SelectCl at 50 are separate from Copy (6), Cut (10)
    ''' and Paste (33). A handler must treat the two groups independently.
    ''' </summary>
    Friend Const COMMAND_ItemCopy As Integer = 47
    Friend Const COMMAND_ItemCut As Integer = 48
    Friend Const COMMAND_ItemPaste As Integer = 49
    Friend Const COMMAND_SelectCl As Integer = 50

    '======================================================================
    '業務例外の種類を示すコード
    '======================================================================

    ''' <summary>センター・システム呼び出し時の例外</summary>
    ''' <remarks></remarks>
    Friend Const EXCEPTION_HookMethodCentral As Integer = 1

    ''' <summary>ローカルＯＰ単独実行不能、
    ''' またはオンライン・プロキシー・パッケージ・システムの例外</summary>
    ''' <remarks></remarks>
    Friend Const EXCEPTION_ThisSystemLocalOrOp As Integer = 2

    ''' <summary>センターＯＰ単独実行不能、
    ''' またはセンター・アクティブ・アプリケーション・システムの例外</summary>
    ''' <remarks></remarks>
    Friend Const EXCEPTION_ThisSystemCentral As Integer = 3

    ''' <summary>ローカルまたはオンライン・プロキシー・パッケージ・システムでの
    ''' スキップ指定された例外</summary>
    ''' <remarks></remarks>
    Friend Const EXCEPTION_HookMethodLocalOrOpSkipable As Integer = 4

    ''' <summary>センターまたはイン・メモリ・データベースでの
    ''' スキップ指定された例外</summary>
    ''' <remarks></remarks>
    Friend Const EXCEPTION_HookMethodCentralSkipable As Integer = 5

#Region "定数定義 - ログコードの定義"

    ''' <summary>標準的なログコード</summary>
    ''' <remarks></remarks>
    Friend Const LOG_Standard As Integer = 0

    ''' <summary>標準的なログコード</summary>
    ''' <remarks></remarks>
    Friend Const LOG_ExceptionSkip As Integer = 1

    ''' <summary>標準的なログコード</summary>
    ''' <remarks></remarks>
    Friend Const LOG_ExceptionExit As Integer = 2

#End Region

    ''' <summary>Shift JIS の日本語エンコーディング</summary>
    ''' <remarks></remarks>
    Friend ReadOnly ShiftJisEncoding As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)

    ''' <summary>キーインチェック対象外の文字</summary>
    ''' <remarks></remarks>
    Friend ReadOnly ch_Empty As Char = ChrW(0)        '空文字

    ''' <summary>キーインチェック対象外の文字</summary>
    ''' <remarks></remarks>
    Friend ReadOnly ch_Return As Char = ChrW(&HD)    'ACCEPT

    ''' <summary>キーインチェック対象外の文字</summary>
    ''' <remarks></remarks>
    Friend ReadOnly ch_Back As Char = ChrW(&H8)    'BACKSPACE

    ''' <summary>キーインチェック対象外の文字</summary>
    ''' <remarks></remarks>
    Friend ReadOnly ch_Escape As Char = ChrW(&H1B)           'ESCAPE

    ''' <summary>
    ''' This text is passed as the header to fB.ShowException for the "CENTRALLOAD" and
    ''' "CENTRALFORMLOAD" codes in AE_MsgLibrary. Being Protected, a derived class can use it in its
    ''' own overrides.
    ''' </summary>
    Protected Const HeaderMessage As String = "CentralMain などのサーバを立ち上げてから､" & _
                          " 再度､ 起動し直してください。"

    ''' <summary>
    ''' ビープ音 API
    ''' </summary>
    ''' <remarks></remarks>
    <System.Runtime.InteropServices.DllImport("user32", exactspelling:=True, setlasterror:=True)> _
    Private Shared Function MessageBeep(ByVal wType As Integer) As Integer
    End Function

    ''' <summary>
    ''' ビープ音を鳴らす
    ''' </summary>
    ''' <remarks></remarks>
    <Security.SecurityCritical()> _
    Friend Overridable Sub AE_Beep()

        'ビープ音を鳴らす
        MessageBeep(-1)

    End Sub

    ''' <summary>
    ''' アプリケーション・シークレット・ログ
    ''' </summary>
    ''' <param name="pm_LogCode">ログコード</param>
    ''' <param name="pm_ex">例外オブジェクト</param>
    ''' <remarks></remarks>
    Friend Overridable Function AE_Log(ByVal fB As FormBase, ByVal pm_LogCode As Integer, ByVal pm_ex As System.Exception, ByVal ps_LogMsg As String) As Integer

        ' The base version returns 0 whatever its arguments. Being Overridable, a derived message
        ' class can supply the real logging and its own return value.
        Return 0

    End Function

    ''' <summary>
    ''' キーインチェック
    ''' </summary>
    ''' <param name="pm_Char">チェックする文字</param>
    ''' <param name="pm_KeyInOkClass">キーインOKクラス</param>
    ''' <remarks>
    ''' 
    ''' キーインOKクラス一覧
    '''   0～3 = 半角数字
    ''' 
    '''   A = 利用者ID用 ⇒ A-Z,a-z,0-9,-
    '''   B = データ名用 ⇒ A-Z,a-z,0-9,_, 全角文字(2バイト)
    '''   C = 符号付き数字 ⇒ 0-9,+,-,., 空白
    '''   D = 制御文字, 空白以外の1バイト文字
    '''   E = 半角ｶﾅ, 半角数字, 空白
    '''   F = 顧客コード, 納品書№, 項目コード用 ⇒ 半角A-Z,0-9,-, 空白
    '''   G = 半角A-Z,0-9, 空白
    '''   H = 制御文字以外の1バイト文字
    '''   K = 半角ｶﾅ, 半角数字, 空白
    '''   L = DB列名用 ⇒ 半角a-z,0-9,-
    '''   M = 全角文字(2バイト), 空白
    '''   N = ACCEPT, BACKSPACE, ESCAPE以外全て
    '''   S = 制御文字, 空白以外の1バイト文字
    '''   T = 半角 0～9,-
    '''   U = 大文字 (A-Z,0-9,-)
    '''   V = ACCEPT, BACKSPACE, ESCAPE以外全て
    '''   W = 年号⇒半角M,T,S,H,m,t,s,h,数字,明,大,昭,平
    '''   Z = 半角0～9、空白
    ''' 　- = 何もチェックしない
    ''' 
    ''' </remarks>
    Friend Overridable Function AE_KeyInOkChar(ByVal fB As FormBase, ByVal pm_Char As Char, ByVal pm_KeyInOkClass As Short) As Boolean

        'キーインOKクラスの文字で、チェックしたい文字が合致する場合 True を返す

        Select Case ChrW(pm_KeyInOkClass)
            ' The Short is turned into a character with ChrW, so the caller passes the character
            ' code of the class letter; for example, 65 selects class "A". A code of 0 maps to
            ' ch_Empty and always rejects.
            Case ch_Empty
                '空文字
                Return False

            ' Classes "0" to "3" share a single digit test, so any of the four accepts exactly "0"
            ' to "9". For example, "5" gives True and "a" falls through to False.
            Case "0"c, "1"c, "2"c, "3"c
                '半角数字
                If pm_Char >= "0"c _
                    AndAlso pm_Char <= "9"c Then Return True

            ' Ranges are compared by character code, so "A" to "Z" means only the half-width ASCII
            ' letters. Full-width "Ａ" is outside the range.
            Case "A"c
                '利用者ID用 ⇒ A-Z,a-z,0-9,-
                If pm_Char >= "A"c _
                    AndAlso pm_Char <= "Z"c Then Return True
                ' Lower-case letters are accepted here, unlike classes F, G and U, which test
                ' upper case only.
                If pm_Char >= "a"c _
                    AndAlso pm_Char <= "z"c Then Return True
                ' Digits are accepted as well, so a user ID such as "ab-12" passes character by
                ' character.
                If pm_Char >= "0"c _
                    AndAlso pm_Char <= "9"c Then Return True
                ' The hyphen is the only symbol class A allows. Underscore and space fall through
                ' to False.
                If pm_Char = "-"c Then Return True

            ' Class B accepts ASCII letters, digits and underscore first, then anything that needs
            ' two bytes in Shift JIS.
            Case "B"c
                'データ名用 ⇒ A-Z,a-z,0-9,_, 全角文字(2バイト)
                If pm_Char >= "A"c _
                    AndAlso pm_Char <= "Z"c Then Return True
                ' The lower-case range is tested separately because "a" to "z" does not follow "Z"
                ' directly in character codes.
                If pm_Char >= "a"c _
                    AndAlso pm_Char <= "z"c Then Return True
                If pm_Char >= "0"c _
                    AndAlso pm_Char <= "9"c Then Return True
                ' Underscore is allowed for data names, but a hyphen is not, which is the opposite
                ' of class A.
                If pm_Char = "_"c Then Return True
                ' Encoding.GetByteCount is called with a one-element Char array so the byte count
                ' covers just this character.
                Dim charBuff As Char() = {pm_Char}
                ' In code page 932, a character such as "あ" or full-width "Ａ" encodes to 2 bytes
                ' and is accepted. ASCII and half-width katakana such as "ｱ" encode to 1 byte and
                ' are not accepted here.
                If ShiftJisEncoding. _
                    GetByteCount(charBuff) = 2 Then Return True

            ' String.IndexOf with a Char does an ordinal search, so only these exact characters
            ' pass: digits, plus, minus, period and space. A full-width "＋" returns -1 and is
            ' rejected.
            Case "C"c
                '符号付き数字
                If "0123456789+-. ".IndexOf(pm_Char) >= 0 Then Return True

            ' Class D accepts a character that is one byte in Shift JIS and is not carriage
            ' return, backspace or space.
            Case "D"c
                '制御文字, 空白以外の1バイト文字
                Dim charBuff As Char() = {pm_Char}
                ' For example, "a" and half-width "ｱ" are one byte each and pass. " " is one byte
                ' but excluded, and "あ" is two bytes and fails the first test.
                If ShiftJisEncoding.GetByteCount(charBuff) = 1 _
                    AndAlso pm_Char <> Me.ch_Return _
                    AndAlso pm_Char <> Me.ch_Back _
                    AndAlso pm_Char <> " "c Then Return True

            ' Classes E and K run identical tests: half-width katakana, half-width digits and the
            ' space.
            Case "E"c
                '半角ｶﾅ
                '半角数字, 空白
                If pm_Char >= ChrW(&HFF61) _
                    AndAlso pm_Char <= ChrW(&HFF9F) Then Return True

                ' Only ASCII digits pass. Full-width "１" is outside the range.
                If pm_Char >= "0"c _
                    AndAlso pm_Char <= "9"c Then Return True
                ' A space is accepted, so a padded kana field can be keyed without rejection.
                If pm_Char = " "c Then Return True

            ' Classes F and G differ only in the hyphen: F accepts it, G does not. Both reject
            ' lower case.
            Case "F"c
                '顧客コード, 納品書№, 項目コード用 ⇒ 半角A-Z,0-9,-, 空白
                If pm_Char >= "A"c _
                    AndAlso pm_Char <= "Z"c Then Return True

                ' This is the same ASCII digit range as the other classes.
                If pm_Char >= "0"c _
                    AndAlso pm_Char <= "9"c Then Return True

                ' For example, a code "AB-01" passes every character under F.
                If pm_Char = "-"c Then Return True
                ' The space is allowed so that codes can be padded.
                If pm_Char = " "c Then Return True

            ' Class G accepts only upper-case ASCII letters, digits and space, so "AB 01" passes
            ' and "AB-01" fails at "-".
            Case "G"c
                '半角A-Z,0-9, 空白
                If pm_Char >= "A"c _
                    AndAlso pm_Char <= "Z"c Then Return True

                ' Digits are accepted alongside the upper-case letters.
                If pm_Char >= "0"c _
                    AndAlso pm_Char <= "9"c Then Return True

                ' The space is the only non-alphanumeric character allowed in class G.
                If pm_Char = " "c Then Return True

            ' Class H uses the same one-byte test as D but keeps the space, so " " passes here
            ' while it fails under D and S.
            Case "H"c
                '制御文字以外の1バイト文字
                Dim charBuff As Char() = {pm_Char}
                ' Carriage return and backspace are excluded, while escape is not listed. Escape
                ' is one byte and therefore accepted by this test.
                If ShiftJisEncoding.GetByteCount(charBuff) = 1 _
                    AndAlso pm_Char <> Me.ch_Return _
                    AndAlso pm_Char <> Me.ch_Back Then Return True

            ' ChrW(&H4B) is "K"; this class runs the same tests as E above.
            Case ChrW(&H4B) '"K"
                '半角ｶﾅ
                '半角数字, 空白
                If pm_Char >= ChrW(&HFF61) _
                    AndAlso pm_Char <= ChrW(&HFF9F) Then Return True

                ' Only half-width digits are accepted by this test.
                If pm_Char >= "0"c _
                    AndAlso pm_Char <= "9"c Then Return True

                ' The space is accepted as in class E.
                If pm_Char = " "c Then Return True

            ' Class L is the mirror of U: lower case instead of upper case, with digits and
            ' hyphen. For example, "col-1" passes and "Col-1" fails at "C".
            Case "L"c
                'DB列名用 ⇒ 半角a-z,0-9,-
                If pm_Char >= "a"c _
                    AndAlso pm_Char <= "z"c Then Return True

                ' Digits are accepted in column names.
                If pm_Char >= "0"c _
                    AndAlso pm_Char <= "9"c Then Return True

                ' The hyphen is the only symbol allowed. Underscore is rejected.
                If pm_Char = "-"c Then Return True

            ' Class M relies on FormSuper.LenWid for the character's width instead of the Shift
            ' JIS byte count used by classes B, D, H and S. It accepts when that width is 2.
            Case "M"c
                '全角文字(2バイト), 空白
                If FormSuper.LenWid(pm_Char.ToString) = 2 Then Return True

                ' An ASCII space is accepted in addition to the width-2 characters.
                If pm_Char = " "c Then Return True

            ' Classes N and V run identical tests. They accept every character except carriage
            ' return, backspace and escape, so letters, kana, symbols and other control characters
            ' all pass.
            Case "N"c
                'ACCEPT, BACKSPACE, ESCAPE以外全て
                If pm_Char <> Me.ch_Return _
                    AndAlso pm_Char <> Me.ch_Back _
                    AndAlso pm_Char <> Me.ch_Escape Then Return True

            ' Class S repeats class D's three exclusions and one-byte test exactly.
            Case "S"c
                '制御文字, 空白以外の1バイト文字
                Dim charBuff As Char() = {pm_Char}
                ' For example, "#" gives True, while " ", carriage return, backspace and "漢" give
                ' False.
                If ShiftJisEncoding.GetByteCount(charBuff) = 1 _
                    AndAlso pm_Char <> Me.ch_Return _
                    AndAlso pm_Char <> Me.ch_Back _
                    AndAlso pm_Char <> " "c Then Return True

            ' Class T accepts only digits and the hyphen, by ordinal search. The space is
            ' rejected, unlike class Z.
            Case "T"c
                '半角 0～9,-
                If "0123456789-".IndexOf(pm_Char) >= 0 Then Return True

            ' Class U accepts upper-case letters, digits and hyphen. Lower case falls through to
            ' False.
            Case "U"c
                '大文字 (A-Z,0-9,-)
                If pm_Char >= "A"c _
                    AndAlso pm_Char <= "Z"c Then Return True
                ' The digit range matches the other classes.
                If pm_Char >= "0"c _
                    AndAlso pm_Char <= "9"c Then Return True
                ' The hyphen completes class U.
                If pm_Char = "-"c Then Return True

            ' Class V runs the same three exclusions as N.
            Case "V"c
                'ACCEPT, BACKSPACE, ESCAPE以外全て
                If pm_Char <> Me.ch_Return _
                    AndAlso pm_Char <> Me.ch_Back _
                    AndAlso pm_Char <> Me.ch_Escape Then Return True

            ' Class W accepts half-width era initials in both cases, digits, and four full-width
            ' era kanji.
            Case "W"c
                '年号
                '半角M,T,S,H,m,t,s,h,数字,明,大,昭,平
                If "MTSHmtsh".IndexOf(pm_Char) >= 0 Then Return True
                ' The kanji are matched one character at a time, so "昭" passes. A two-character
                ' era name is checked one character per call.
                If "0123456789明大昭平".IndexOf(pm_Char) >= 0 _
                    Then Return True

            ' Class Z accepts half-width digits and space, by ordinal search.
            Case "Z"c
                '半角0～9、空白
                If "0123456789 ".IndexOf(pm_Char) >= 0 Then Return True

            Case "-"c
                '何もチェックしない
            Case Else
        End Select

        ' Reached for any class code without a Case, and whenever none of the selected case's
        ' tests returned True.
        Return False

    End Function

#Region "従来の旧サブルーチンを使うための準備"
    '===========================================================
    '従来の旧サブルーチンを使うために必要な関数たち
    '===========================================================

#Region "旧AE_MsgBox"

    ''' <summary>
    ''' メッセージボックスの表示
    ''' </summary>
    ''' <remarks></remarks>
    Friend Overridable Function AE_MsgBox(ByVal ps_Message As String) As MsgBoxResult

        ' With no style, MessageBox.Show shows only an OK button. The DialogResult is cast to
        ' MsgBoxResult, whose member values match, so OK converts to MsgBoxResult.OK.
        Return CType(SWF.MessageBox.Show(ps_Message), MsgBoxResult)

    End Function

    ''' <summary>
    ''' メッセージボックスの表示
    ''' </summary>
    ''' <remarks></remarks>
    Friend Overridable Function AE_MsgBox(ByVal ps_Message As String, _
                                          ByVal pm_MsgStyle As MsgBoxStyle) As MsgBoxResult
        ' The style is copied to an Integer so that its bit fields can be masked apart for the
        ' separate Windows Forms enums.
        Dim MonitorBuff As Integer

        ' MsgBoxStyle packs buttons, icon, default button and options into one value, and the
        ' masks below split it.
        MonitorBuff = CType(pm_MsgStyle, Integer)

        ' For example, MsgBoxStyle.YesNo Or Question Or DefaultButton2 is 292. Masking gives 4 for
        ' YesNo buttons, 32 for the Question icon, 256 for Button2 and 0 for options. The caption
        ' is vbNullString because this overload takes no title.
        Return CType(SWF.MessageBox.Show(ps_Message, vbNullString, _
                        CType(MonitorBuff And &HF, SWF.MessageBoxButtons), _
                        CType(MonitorBuff And &HF0, SWF.MessageBoxIcon), _
                        CType(MonitorBuff And &H700, _
                              SWF.MessageBoxDefaultButton), _
                        CType(MonitorBuff And &H3FFFF800, _
                              SWF.MessageBoxOptions)) _
                    , MsgBoxResult)

    End Function

    ''' <summary>
    ''' メッセージボックスの表示
    ''' </summary>
    ''' <remarks></remarks>
    Friend Overridable Function AE_MsgBox(ByVal ps_Message As String, _
                                          ByVal pm_MsgStyle As MsgBoxStyle, _
                                          ByVal ps_MsgTitle As String) As MsgBoxResult

        ' This works like the two-argument overload, but the caller's title is used as the
        ' caption.
        Dim MonitorBuff As Integer

        ' The same bit-field split as the overload above.
        MonitorBuff = CType(pm_MsgStyle, Integer)

        ' The returned DialogResult is cast back to MsgBoxResult, so a Yes click returns
        ' MsgBoxResult.Yes.
        Return CType(SWF.MessageBox.Show(ps_Message, ps_MsgTitle, _
                        CType(MonitorBuff And &HF, SWF.MessageBoxButtons), _
                        CType(MonitorBuff And &HF0, SWF.MessageBoxIcon), _
                        CType(MonitorBuff And &H700, _
                              SWF.MessageBoxDefaultButton), _
                        CType(MonitorBuff And &H3FFFF800, _
                              SWF.MessageBoxOptions)) _
                    , MsgBoxResult)

    End Function

    ''' <summary>
    ''' メッセージボックスの表示
    ''' </summary>
    ''' <remarks></remarks>
    Friend Overridable Function AE_MsgBox(ByVal pm_owner As SWF.IWin32Window, _
                                          ByVal ps_Message As String, _
                                          ByVal pm_MsgStyle As MsgBoxStyle, _
                                          ByVal ps_MsgTitle As String) As MsgBoxResult

        ' This overload adds an owner window, so the box is shown relative to that window.
        Dim MonitorBuff As Integer

        ' The same bit-field split as the overloads above.
        MonitorBuff = CType(pm_MsgStyle, Integer)

        ' The owner is passed as the first argument of MessageBox.Show, followed by the split
        ' style values.
        Return CType(SWF.MessageBox.Show(pm_owner, ps_Message, ps_MsgTitle, _
                        CType(MonitorBuff And &HF, SWF.MessageBoxButtons), _
                        CType(MonitorBuff And &HF0, SWF.MessageBoxIcon), _
                        CType(MonitorBuff And &H700, _
                              SWF.MessageBoxDefaultButton), _
                        CType(MonitorBuff And &H3FFFF800, _
                              SWF.MessageBoxOptions)) _
                    , MsgBoxResult)

    End Function

    ''' <summary>
    ''' メッセージボックスの表示
    ''' </summary>
    ''' <remarks>
    ''' この関数はObject型の第５引数がありますが、
    ''' 現在使用されていないので第５引数を指定してもしなくても同じ結果になります。
    ''' </remarks>
    Friend Overridable Function AE_MsgBox(ByVal pm_owner As SWF.IWin32Window, _
                                          ByVal ps_Message As String, _
                                          ByVal pm_MsgStyle As MsgBoxStyle, _
                                          ByVal ps_MsgTitle As String, _
                                          ByVal pm_auxiliary As Object) As MsgBoxResult

        ' The body is identical to the four-argument owner overload.
        Dim MonitorBuff As Integer

        ' The same bit-field split as the overloads above.
        MonitorBuff = CType(pm_MsgStyle, Integer)

        ' pm_auxiliary is not among the arguments passed on.
        Return CType(SWF.MessageBox.Show(pm_owner, ps_Message, ps_MsgTitle, _
                        CType(MonitorBuff And &HF, SWF.MessageBoxButtons), _
                        CType(MonitorBuff And &HF0, SWF.MessageBoxIcon), _
                        CType(MonitorBuff And &H700, _
                              SWF.MessageBoxDefaultButton), _
                        CType(MonitorBuff And &H3FFFF800, _
                              SWF.MessageBoxOptions)) _
                    , MsgBoxResult)

    End Function

    ''' <summary>
    ''' メッセージボックスの表示 (WPF)
    ''' </summary>
    ''' <remarks>
    ''' 第８引数は現在使用されていません。
    ''' </remarks>
    Friend Overridable Function AE_MsgBox(ByVal pm_owner As System.Windows.Window, _
                                          ByVal ps_message As String, _
                                          ByVal pm_button As MessageBoxButton, _
                                          ByVal pm_image As MessageBoxImage, _
                                          ByVal pm_default As MessageBoxResult, _
                                          ByVal pm_options As System.Windows.MessageBoxOptions, _
                                          ByVal ps_MsgTitle As String, _
                                          ByVal pm_auxiliary As Object) As MessageBoxResult

        ' This WPF overload passes its enums straight to System.Windows.MessageBox without any bit
        ' masking. It returns the WPF MessageBoxResult unchanged, not a MsgBoxResult.
        Return System.Windows.MessageBox.Show(pm_owner, ps_message, ps_MsgTitle, _
                    pm_button, pm_image, pm_default, pm_options)

    End Function

#End Region

#End Region

    ''' <summary>
    ''' アプリケーション・メッセージ・ライブラリー
    ''' </summary>
    ''' <param name="ps_MsgCode">メッセージコード</param>
    ''' <param name="ps_AdditionalMsg">追加メッセージ</param>
    ''' <remarks></remarks>
    Friend Overridable Function AE_MsgLibrary(ByVal fB As FormBase, _
                        ByVal ps_MsgCode As String, _
                        ByVal ps_AdditionalMsg As String) As Boolean

        ' Msg is filled only by cases that build multi-line text with vbCrLf before showing it.
        Dim Msg As String

        ' The code is upper-cased before matching, so "appendc" selects "APPENDC". ps_MsgCode must
        ' not be Nothing, because calling ToUpper on Nothing throws.
        Select Case ps_MsgCode.ToUpper
            ' Confirmation cases return True when the user does not press OK. Message-only cases
            ' and confirmations answered with OK end at the final Return False.
            Case "APPEND"
                ' When ExplicitExec is True, the confirmation is skipped and the method returns
                ' False.
                If fB.ExplicitExec = False Then

                    ' Button2 is the default, so Cancel is pre-selected for OKCancel, and pressing
                    ' Enter returns True.
                    If fB.MessageBoxShow(fB.myForm, "伝票を発行します。", _
                            fB.MyTitle, MessageBoxButtons.OKCancel, _
                            MessageBoxIcon.Information, _
                            MessageBoxDefaultButton.Button2) _
                                <> DialogResult.OK Then Return True

                End If

            ' This is an OK/Cancel prompt with OK as the default button, unlike APPEND.
            Case "APPENDC"
                If fB.MessageBoxShow(fB.myForm, _
                    "データエントリに変更してよいですか？ " & _
                    "(一部のデータをインプットしていても､ " & _
                    "なかったものとみなされます。)", _
                        fB.MyTitle, MessageBoxButtons.OKCancel, _
                    MessageBoxIcon.Information) _
                        <> DialogResult.OK Then Return True

            ' Cancelling this prompt returns True, and OK falls through to False.
            Case "CANCEL"
                If fB.MessageBoxShow(fB.myForm, _
                    "当初の画面データ復元の指示によって､ " & _
                    "この画面データに関する変更はなかったと" & _
                    "みなされて､ 当初の状態に戻ります。", _
                    fB.MyTitle, MessageBoxButtons.OKCancel, _
                    MessageBoxIcon.Information) _
                        <> DialogResult.OK Then Return True

            ' This is informational only: an OK-only dialog whose result is ignored, so the method
            ' returns False.
            Case "CLEARDE"
                fB.MessageBoxShow(fB.myForm, _
                    "ボディ部または拡張ボディ部に挿入されている" & _
                    "初期化された明細行を削除してから､" & _
                    " この操作を行ってください。", _
                        fB.MyTitle, MessageBoxButtons.OK, _
                        MessageBoxIcon.Exclamation)

            ' This beeps before the dialog, so the user hears the warning even before the box
            ' appears.
            Case "COMPLETEC"
                AE_Beep()
                Msg = "インプットの必要な項目が残っています。"
                ' The message is built as three lines joined with vbCrLf.
                Msg &= vbCrLf & "または､ エラーの項目かインプット" & _
                       "途中の項目が残っています。"
                ' The final line completes the text that is shown in the dialog below.
                Msg &= vbCrLf & "インプットを完結させてください。"
                ' The dialog result is ignored, so this case returns False.
                fB.MessageBoxShow(fB.myForm, Msg, fB.MyTitle, _
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            ' Two codes share one message, and both return False.
            Case "COPYDE", "COPYITEM"
                fB.MessageBoxShow(fB.myForm, _
                    "コピーすべき前行のデータが存在しません。", _
                    fB.MyTitle, MessageBoxButtons.OK, _
                    MessageBoxIcon.Exclamation)

            ' Unlike the other prompts, CURRENT returns True in most paths: always when LastEDe is
            ' not 0, and when LastEDe is 0 only if the user presses OK. It returns False only when
            ' LastEDe is 0 and the user cancels.
            Case "CURRENT"
                ' For example, with LastEDe = 0 and Cancel pressed, the method returns False. With
                ' LastEDe = 5, it returns True without any dialog.
                If fB.LastEDe = 0 Then
                    ' The comparison here is = OK, the reverse of the <> OK test used in the other
                    ' prompts.
                    If fB.MessageBoxShow(fB.myForm, _
                            "データが存在しません。", _
                            fB.MyTitle, MessageBoxButtons.OKCancel, _
                            MessageBoxIcon.Information _
                        ) = DialogResult.OK Then Return True
                Else
                    ' With LastEDe non-zero, True is returned without any dialog.
                    Return True
                End If

            ' The message is built on two lines and shown as an OK-only warning.
            Case "CURSOR"
                Msg = "この上に空白の明細行があるので､" & _
                      " ここにデータをインプットする" & _
                      "ことはできません。"

                ' The second line is appended after a line break.
                Msg &= vbCrLf & "カーソルを元の位置に戻します。"
                ' The result is ignored, so the method returns False.
                fB.MessageBoxShow(fB.myForm, Msg, _
                    fB.MyTitle, MessageBoxButtons.OK, _
                    MessageBoxIcon.Exclamation)

            ' This is a delete confirmation. Anything other than OK returns True.
            Case "DELETECM"
                If fB.MessageBoxShow(fB.myForm, _
                    "伝票を削除します。", _
                        fB.MyTitle, MessageBoxButtons.OKCancel, _
                        MessageBoxIcon.Information _
                    ) <> DialogResult.OK Then Return True


            ' ENDCK and ENDCM both skip their prompt when CloseCode is 11 and then return False.
            Case "ENDCK"
                ' For any other CloseCode, the Stop-icon prompt decides the result.
                If fB.CloseCode <> 11 Then
                    ' Anything but OK returns True.
                    If fB.MessageBoxShow(fB.myForm, _
                        "終了すると､ インプット途中のデータが" & _
                        "有効になりません。", _
                        fB.MyTitle, MessageBoxButtons.OKCancel, _
                        MessageBoxIcon.Stop _
                        ) <> DialogResult.OK Then Return True
                End If

            ' This uses the same CloseCode gate as ENDCK, with a shorter message and an
            ' Exclamation icon.
            Case "ENDCM"
                ' When CloseCode is 11, no prompt is shown and False is returned.
                If fB.CloseCode <> 11 Then
                    ' Anything but OK returns True.
                    If fB.MessageBoxShow(fB.myForm, "終了します。", _
                        fB.MyTitle, MessageBoxButtons.OKCancel, _
                        MessageBoxIcon.Exclamation _
                        ) <> DialogResult.OK Then Return True
                End If

            ' FIRSTC, LASTC, NEXTC and PREVC are OK/Cancel navigation prompts. Their "…CM"
            ' partners are OK-only notices that always return False.
            Case "FIRSTC"
                If fB.MessageBoxShow(fB.myForm, _
                    "先頭のレコードに移ります。", _
                    fB.MyTitle, MessageBoxButtons.OKCancel, _
                    MessageBoxIcon.Information _
                    ) <> DialogResult.OK Then Return True

            ' This is the notice when no data exists, and it returns False.
            Case "FIRSTCM"
                fB.MessageBoxShow(fB.myForm, _
                    "データが存在しません。", _
                    fB.MyTitle, MessageBoxButtons.OK, _
                    MessageBoxIcon.Exclamation)

            ' Anything but OK returns True before printing would proceed.
            Case "HARDCOPY"
                If fB.MessageBoxShow(fB.myForm, _
                    "画面のハードコピーを印刷します。", _
                    fB.MyTitle, MessageBoxButtons.OKCancel, _
                    MessageBoxIcon.Information _
                    ) <> DialogResult.OK Then Return True

            ' This reads fB.ExceptionOfPrintForm.Message, so that exception must be set on the
            ' form before the code is requested; Nothing there would throw.
            Case "HARDCOPYERROR"
                fB.MessageBoxShow(fB.myForm, _
                    "印刷の準備がなされていません。(" & _
                    fB.ExceptionOfPrintForm.Message & ")", _
                        fB.MyTitle, MessageBoxButtons.OK, _
                        MessageBoxIcon.Stop)

            ' This reports on the status line instead of a dialog: it beeps, then writes red text
            ' using COLOR_ErrorStatus.
            Case "HEADCOMPLETEC"
                AE_Beep()
                ' StatusOut receives the text and the error brush, and the method returns False.
                fB.StatusOut( _
                "ヘッド部のインプットを完結させてください。", _
                    COLOR_ErrorStatus)

            ' The message is built in two parts and shown in an OK-only dialog.
            Case "INACTIVEDE"
                Msg = "ここにデータをインプットする" & _
                      "ことはできません。"
                ' The line break separates the reason from the instruction.
                Msg &= vbCrLf & "矢印キー､ またはマウス､" & _
                      " シフト + Tab キーでカーソルを上に移動" & _
                      "してください。"
                ' The result is ignored, and the method returns False.
                fB.MessageBoxShow(fB.myForm, Msg, _
                    fB.MyTitle, MessageBoxButtons.OK, _
                    MessageBoxIcon.Exclamation)

            ' This is a mode-change confirmation. Anything but OK returns True.
            Case "INDICATE"
                If fB.MessageBoxShow(fB.myForm, _
                    "表示モードに変更してよいですか？ " & _
                    "(一部のデータをインプットしていても､ " & _
                    "なかったものとみなされます。)", _
                        fB.MyTitle, MessageBoxButtons.OKCancel, _
                        MessageBoxIcon.Information _
                    ) <> DialogResult.OK Then Return True

            ' Button2 (Cancel) is the default, so Enter keeps the display open by returning True.
            Case "INDICATEE"
                If fB.MessageBoxShow(fB.myForm, _
                    "この表示を終えてよいですか？", _
                    fB.MyTitle, MessageBoxButtons.OKCancel, _
                    MessageBoxIcon.Information, _
                    MessageBoxDefaultButton.Button2 _
                    ) <> DialogResult.OK Then Return True

            ' This is an OK-only notice, and the method returns False.
            Case "INSERTDE"
                fB.MessageBoxShow(fB.myForm, _
                    "ボディ部または拡張ボディ部に余裕がない" & _
                    "ために､ この操作はできません。", _
                    fB.MyTitle, MessageBoxButtons.OK, _
                    MessageBoxIcon.Exclamation)

            ' Anything but OK returns True.
            Case "LASTC"
                If fB.MessageBoxShow(fB.myForm, _
                    "最終のレコードに移ります。", _
                    fB.MyTitle, MessageBoxButtons.OKCancel, _
                    MessageBoxIcon.Information _
                    ) <> DialogResult.OK Then Return True

            ' This is an OK-only notice, and the method returns False.
            Case "LASTCM"
                fB.MessageBoxShow(fB.myForm, _
                    "データが存在しません。", _
                    fB.MyTitle, MessageBoxButtons.OK, _
                    MessageBoxIcon.Exclamation)

            ' Anything but OK returns True.
            Case "NEXTC"
                If fB.MessageBoxShow(fB.myForm, _
                    "次のレコードに移ります。", _
                    fB.MyTitle, MessageBoxButtons.OKCancel, _
                    MessageBoxIcon.Information _
                    ) <> DialogResult.OK Then Return True

            ' This is an OK-only notice, and the method returns False.
            Case "NEXTCM"
                fB.MessageBoxShow(fB.myForm, _
                    "この後ろにデータはありません。", _
                    fB.MyTitle, MessageBoxButtons.OK, _
                    MessageBoxIcon.Exclamation)

            ' The message is built on two lines and shown in an OK-only dialog.
            Case "OUTPUTONLY"
                Msg = "この項目は出力専用ですから､ データを" & _
                    "インプットすることはできません。"
                ' The line break separates the reason from the navigation hint.
                Msg &= vbCrLf & "矢印キー､ またはマウス､ " & _
                       "Tab キーでカーソルを移動してください。"
                ' The result is ignored, and the method returns False.
                fB.MessageBoxShow(fB.myForm, Msg, _
                    fB.MyTitle, MessageBoxButtons.OK, _
                    MessageBoxIcon.Exclamation)

            ' PRECHECK1 and PRECHECK2 write to the status line in COLOR_ErrorStatus without a beep
            ' or a dialog.
            Case "PRECHECK1"
                fB.StatusOut( _
                    "この項目にはインプットが必要です。", _
                    COLOR_ErrorStatus)

            ' The status-line text here asks for input filling the whole field from left to right.
            Case "PRECHECK2"
                fB.StatusOut( _
                    "この項目には左端から右端まで" & _
                    "文字をインプットしてください。", _
                    COLOR_ErrorStatus)

            ' Anything but OK returns True.
            Case "PREVC"
                If fB.MessageBoxShow(fB.myForm, _
                    "一つ前のレコードに移ります。", _
                    fB.MyTitle, MessageBoxButtons.OKCancel, _
                    MessageBoxIcon.Information _
                    ) <> DialogResult.OK Then Return True

            ' This is an OK-only notice, and the method returns False.
            Case "PREVCM"
                fB.MessageBoxShow(fB.myForm, _
                    "この前にデータはありません。", _
                    fB.MyTitle, MessageBoxButtons.OK, _
                    MessageBoxIcon.Exclamation)

            ' The error count comes from fB.ErrorC at the moment of the call.
            Case "RECALC"
                Msg = "ヘッド部またはテール部の項目を変更した" & _
                      "ため､ ボディ部または拡張ボディ部の" & _
                      "項目に "
                ' For example, ErrorC = 3 produces "…項目に 3 個のエラーが検出されました。".
                Msg &= fB.ErrorC.ToString & " 個のエラーが検出されました。"
                ' The final line asks the user to move to the error item and correct it.
                Msg &= vbCrLf & "カーソルをエラーの項目に移動" & _
                      "して修正してください。"
                ' The result is ignored, and the method returns False.
                fB.MessageBoxShow(fB.myForm, Msg, _
                    fB.MyTitle, MessageBoxButtons.OK, _
                    MessageBoxIcon.Exclamation)

            ' The dialog is suppressed while fB.RecalcMode is True, and both paths return False.
            Case "RELCHECK"
                ' This single-line If continues across the lines below, so the whole
                ' MessageBoxShow call is its body.
                If fB.RecalcMode = False Then _
                    fB.MessageBoxShow(fB.myForm, _
                        "この項目より先にデータエラーの" & _
                        "項目を修正してください。", _
                        fB.MyTitle, MessageBoxButtons.OK, _
                        MessageBoxIcon.Exclamation)

            ' This is a mode-change confirmation. Anything but OK returns True.
            Case "SELECTCM"
                If fB.MessageBoxShow(fB.myForm, _
                    "選択モードに変更してよいですか？ " & _
                    "(一部のデータをインプットしていても､ " & _
                    "なかったものとみなされます。)", _
                        fB.MyTitle, MessageBoxButtons.OKCancel, _
                        MessageBoxIcon.Information _
                    ) <> DialogResult.OK Then Return True

            ' No action is taken, so this code returns False without showing anything.
            Case "SELECTE"

            ' This follows the same pattern as APPEND: ExplicitExec True skips the prompt, and
            ' Cancel is the default.
            Case "UPDATE"
                ' When ExplicitExec is True, no prompt is shown and False is returned.
                If fB.ExplicitExec = False Then

                    ' Anything but OK returns True.
                    If fB.MessageBoxShow(fB.myForm, "伝票を更新します。", _
                            fB.MyTitle, MessageBoxButtons.OKCancel, _
                            MessageBoxIcon.Information, _
                            MessageBoxDefaultButton.Button2 _
                            ) <> DialogResult.OK Then Return True

                End If

            ' This uses a Question icon with Cancel as the default. Anything but OK returns True.
            Case "UPDATE2"
                If fB.MessageBoxShow(fB.myForm, _
                    "何もインプットされていません" & _
                    "が､ 伝票を更新しますか？", _
                    fB.MyTitle, MessageBoxButtons.OKCancel, _
                    MessageBoxIcon.Question, _
                    MessageBoxDefaultButton.Button2 _
                    ) <> DialogResult.OK Then Return True

            ' This is a mode-change confirmation. Anything but OK returns True.
            Case "UPDATEC"
                If fB.MessageBoxShow(fB.myForm, _
                    "更新モードに変更してよいですか？ (一部のデータを" & _
                    "インプットしていても､ なかったものとみなされます。" & _
                    ")", fB.MyTitle, MessageBoxButtons.OKCancel, _
                    MessageBoxIcon.Information _
                    ) <> DialogResult.OK Then Return True

            ' This is an OK-only Stop notice, and the method returns False.
            Case "VERSIONERROR"
                fB.MessageBoxShow(fB.myForm, _
                    "バージョンレベルなどが異なるので､ プログラムの" & _
                    "再合成､ またはフレームワークの参照に関する設定の" & _
                    "変更が必要です。", _
                    fB.MyTitle, MessageBoxButtons.OK, MessageBoxIcon.Stop)


                'アプリケーションのプロジェクトから送られてくる例外文字の表示
            Case "CENTRALLOAD"  'セントラル操作の時
                ' Only these two cases use ps_AdditionalMsg. The code is passed as the caller
                ' wrote it, not upper-cased, together with HeaderMessage.
                fB.ShowException(ps_MsgCode, ps_AdditionalMsg, HeaderMessage)

            Case "CENTRALFORMLOAD"  'セントラル操作にて、フォームのロードに関する例外
                ' This uses the same call as CENTRALLOAD, and fB.ShowException decides how the
                ' text is presented.
                fB.ShowException(ps_MsgCode, ps_AdditionalMsg, HeaderMessage)

            ' An unrecognised code is not an error to the caller: it shows a warning naming the
            ' code and returns False.
            Case Else
                ' The first line of the warning is built here.
                Msg = "アプリケーション開発時に実施した" & _
                      "メッセージの変更に問題があります。"
                ' The code is inserted in its original case.
                Msg &= vbCrLf & "メッセージコード (" & _
                       ps_MsgCode & ") の受け口のプログラムが" & _
                       "ありません。"
                ' The result is ignored, and the method returns False.
                fB.MessageBoxShow(fB.myForm, Msg, _
                    fB.MyTitle, MessageBoxButtons.OK, _
                    MessageBoxIcon.Exclamation)

        End Select

        ' This is reached by every case that did not return True: notices, status-line messages,
        ' confirmations answered with OK, and unknown codes.
        Return False

    End Function

    ''' <summary>プログラムを終了する</summary>
    Friend Overridable Sub AE_Exit(ByVal fB As FormBase)

        'フォームをフェードアウトさせる
        CType(fB, DriverLocalOrOp).Fadeout()

        ' Disposal comes after the fade-out call so that the fade runs while the form still
        ' exists.
        fB.Dispose(True)

        ' This asks the WPF application to shut down with exit code 0.
        ' System.Windows.Application.Current must be non-Nothing for this call to succeed.
        System.Windows.Application.Current.Shutdown(0) '戻り値 ErrorLevel 0

        ' Environment.Exit ends the process at once with code 0, so code after the call to AE_Exit
        ' never runs.
        Environment.Exit(0)

    End Sub

    ''' <summary>
    ''' WrpIntegerオブジェクトが有効な値を持っている場合、
    ''' WrpIntegerオブジェクトの値を返します。
    '''
    ''' 参照先オブジェクトが、無効な値を持っている場合、
    ''' 0 を返します。
    ''' </summary>
    ''' <param name="pm_wrpInteger"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function GetIntegerV(ByVal pm_wrpInteger As WrpInteger) As Integer
        ' Only a Nothing reference maps to 0. Any existing object's intValue() result is returned
        ' as it is.
        If pm_wrpInteger Is Nothing Then
            Return 0
        Else
            ' The wrapper's own accessor supplies the value.
            Return pm_wrpInteger.intValue()
        End If
    End Function

    ''' <summary>
    ''' WrpDecimalオブジェクトが有効な値を持っている場合、
    ''' WrpDecimalオブジェクトの値を返します。
    '''
    ''' 参照先オブジェクトが、無効な値を持っている場合、
    ''' 0 を返します。
    ''' </summary>
    ''' <param name="pm_wrpDecimal"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDecimalV(ByVal pm_wrpDecimal As WrpDecimal) As Decimal
        ' Only a Nothing reference maps to 0D. Otherwise DecimalV is returned unchanged.
        If pm_wrpDecimal Is Nothing Then
            Return CDec(0)
        Else
            ' The wrapper's DecimalV property supplies the value.
            Return pm_wrpDecimal.DecimalV
        End If
    End Function

    ''' <summary>
    ''' Stringオブジェクトが有効な値を持っている場合、
    ''' Stringオブジェクトの値を返します。
    '''
    ''' 参照先オブジェクトが、無効な値を持っている場合、
    ''' 空文字("") を返します。
    ''' </summary>
    ''' <param name="ps_String"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function GetStringV(ByVal ps_String As String) As String
        ' Only Nothing is replaced. An existing empty or blank string is returned unchanged.
        If ps_String Is Nothing Then
            ' String.Empty is returned so callers can use string members on the result without a
            ' null check.
            Return String.Empty
        Else
            Return ps_String
        End If
    End Function

    ''' <summary>
    ''' WrpBooleanオブジェクトが有効な値を持っている場合、
    ''' WrpBooleanオブジェクトの値を返します。
    '''
    ''' 参照先オブジェクトが、無効な値を持っている場合、
    ''' False を返します。
    ''' </summary>
    ''' <param name="pm_wrpBoolean"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function GetBooleanV(ByVal pm_wrpBoolean As WrpBoolean) As Boolean
        ' Only a Nothing reference maps to False. Otherwise booleanValue() decides the result.
        If pm_wrpBoolean Is Nothing Then
            Return CBool(False)
        Else
            ' The wrapper's own accessor supplies the value.
            Return pm_wrpBoolean.booleanValue()
        End If
    End Function

End Class
