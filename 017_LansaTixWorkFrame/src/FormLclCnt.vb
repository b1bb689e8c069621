Imports System.IO
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
''' <summary>
''' Holds per-screen state exchanged with the peer and the binary encoding it travels in. Serialize
''' and DeSerialize must walk the shared fields in the same order, and SerializeDerivedHead,
''' SerializeDerivedTail and DeSerializeDerived let subclasses add their own bytes around that
''' common block. The encoding helpers switch on S_UsIntPlusMinus between compact variable-length
''' integers and fixed-width values, so both ends must use the same setting.
''' </summary>
Public MustInherit Class FormLclCnt
    Inherits FormSuper

#Region "   Data Items used by FormLocalControl"

    'タブページ間でデータ受渡しをする変数
    '---------------------------------------------------------
    Friend 遇視_タブ間データ受渡し0文字列 As String
    Friend 遇視_タブ間データ受渡し1数値 As Integer
    Friend 遇視_タブ間データ受渡し2文字列 As String
    Friend 遇視_タブ間データ受渡し3数値 As Integer
    Friend 遇視_タブ間データ受渡し4文字列 As String
    Friend 遇視_タブ間データ受渡し5フラグ As Boolean
    Friend 遇視_タブ間データ受渡し6フラグ As Integer
    Friend 遇視_タブ間データ受渡し7データ As Object
    Friend 遇視_タブ間データ受渡し8データ As Object


#End Region

#Region "   Data Items used by FormModalLocalControl"

    'モード
    '---------------------------------------------------------
    ''' <summary>
    ''' 初期状態
    ''' </summary>
    ''' <remarks>
    ''' サブ業務開始時の状態
    ''' </remarks>
    Private Const 未選択モード As Integer = -1
    ''' <summary>
    ''' 記入状態
    ''' </summary>
    ''' <remarks>
    ''' データの入力、変更が可能な状態
    ''' </remarks>
    Friend Const 記入モード As Short = 1
    ''' <summary>
    ''' 更新状態
    ''' </summary>
    ''' <remarks>
    ''' データの更新をするためのチェック中の状態
    ''' </remarks>
    Friend Const 更新モード As Short = 4
    ''' <summary>
    ''' 参照状態
    ''' </summary>
    ''' <remarks>
    ''' 更新の結果参照する状態
    ''' </remarks>
    Friend Const 参照モード As Short = 3

    'リソース上定義したFormLocalControl用解説(業務の特性)
    ''' <summary>
    ''' ページ／前ページ
    ''' </summary>
    Friend Const 型式_登録済モード As Short = 10

    ''' <summary>
    ''' ページ／次ページ
    ''' </summary>
    Friend Const 型式_未登録モード As Short = 11

    'リソース上定義したFormLocalControl用解説(操作)
    ''' <summary>
    ''' ステップ１
    ''' </summary>
    Friend Const 区分_業務分割オン As Short = 20

    ''' <summary>
    ''' ステップ２
    ''' </summary>
    Friend Const 区分_業務分割オフ As Short = 21

    ' モード／未定義
    '---------------------------------------------------------
    Friend Const 未定義 As Short = -1

    Friend 直前モード As Short  'PreviousMode

    ' カーソル位置
    '---------------------------------------------------------
    Friend カーソル位置 As Integer    'CursorPosition

    'チェック目的(次の操作目的を求めるため)
    '---------------------------------------------------------
    Friend チェック種別 As Short   'CheckKind

    'チェックオペレーションフラグ
    '---------------------------------------------------------
    Friend 行数変更あり As Boolean    'CheckOpOccur

    '遷移方向(Caption遷移シーケンス)
    '---------------------------------------------------------
    Friend 集約区分 As String   'ChangeDirction

#End Region


#Region " OutPiece データ部の項目 "

    'サブ業務のノード指定
    Friend OneBlock指定中のノード As Object

    '網掛の指示
    Friend 網掛指示名 As String
    Friend 網掛対象キー As String

    '定義検証時の終了情報
    Friend 終了コード As Integer
    Friend 終了遷移先 As String

    Friend OneBlock指定中の網掛オプション As Byte                'ActiveBlockOption

    ''' <summary>
    ''' ブロック指定に使用する戻りブロック
    ''' </summary>
    ''' <remarks>
    ''' セットする値は"明細設定 戻りブロック01"～"明細設定 戻りブロック16"または、which_block＝?の"?"
    ''' </remarks>
    Friend OneBlock指定中の戻りブロックno As Short

    '表示モードで呼ばれる場合の呼元の記入モードフラグ
    '---------------------------------------------------------
    Friend 呼元が記入_Lcl As Boolean


#End Region


#Region " 連番／時系列表示機能     Objects "

    ' 一覧表示の状態
    Friend 直前の先頭行_Lcl As Short
    Friend 直前の選択行数_Lcl As Integer     'PrevFocusRow  Approval機能以外でも利用中

    Friend OneBlock指定中のAlternateRowNodeKey As String                '-ActiveBlockNodeKey

#End Region

#Region "参照モードでオーケーだけの画面に関する処理"
    'バイト配列をそのまま送る場合に長さへ加算する値
    Private m_bytes_offset As Integer

    '数値を可変長で送受信するかどうか
    Friend S_UsIntPlusMinus As Boolean

    ''' <summary>
    ''' Lookup table for the packed decimal form: GetHalfByte turns a character into a nibble
    ''' through it, and ReadWrpDecimal turns nibbles 0 to 10 back into characters. Nibble 11 ends a
    ''' value as positive and nibble 12 ends it as negative.
    ''' </summary>
    Private Const moon_MODE_CHECK As String = "0123456789.+-"

    ''' <summary>
    ''' WriteBoolean writes these bytes for False and True; ReadBoolean treats any byte other than
    ''' HALFBYTE_0 as True.
    ''' </summary>
    Private Const HALFBYTE_0 As Byte = &H0
    Private Const HALFBYTE_NUMBER As Byte = &H1

    ''' <summary>
    ''' Counts the nodes appended to the m_boolean_list chain so that DeSerializeFlag can size its
    ''' result array; it is reset to 0 whenever the chain is handed off or cleared.
    ''' </summary>
    Private m_boolean_preparation_index As Integer
    ''' <summary>
    ''' Head and tail of the flag chain built by SerializeFlag(Boolean) or DeSerializeFlag; keeping
    ''' the tail lets each append link the new node directly without walking the chain.
    ''' </summary>
    Private m_boolean_list As BooleanList
    Private m_last_boolean As BooleanList
    ''' <summary>
    ''' Cursor into the chain last written by SerializeFlag(BinaryWriter); each typed Serialize
    ''' overload consumes one node to decide whether its value is written.
    ''' </summary>
    Private m_current_boolean As BooleanList


#End Region

#Region " Derived Serialize Functions "

    'サブクラス（業務固有）側でバイナリシリアライズ（共通部分の前）
    Friend MustOverride Sub SerializeDerivedHead(ByVal pm_RequestCode As Byte, ByVal p_Ms As BinaryWriter)

    'サブクラス（業務固有）側でバイナリシリアライズ（共通部分の後）
    Friend MustOverride Sub SerializeDerivedTail(ByVal pm_RequestCode As Byte, ByVal p_Ms As BinaryWriter)

    'サブクラス（業務固有）側でバイナリデシリアライズ
    Friend MustOverride Sub DeSerializeDerived(ByVal pm_RequestCode As Byte, ByVal pm_Br As BinaryReader, ByVal pm_Ms As MemoryStream)

    ''' <summary>
    ''' Shared by all instances; when True, Serialize and DeSerialize pass a label and the value of
    ''' most fields to DOPL.斟.
    ''' </summary>
    Friend Shared TraceLog As Boolean = False

#End Region

#Region " Constructors & Destructors "

    ''' <summary>
    ''' <para>ローカル／サブ業務画面の実体</para>
    ''' </summary>
    ''' <param name="p_baseFB">サブ業務の操作をするためのＩＤを引数としてクラスへ渡す</param>
    ''' <remarks></remarks>
    Protected Sub New(ByVal p_baseFB As FormBase, ByVal p_form As Form)
        MyBase.New(p_baseFB, p_form)

        'CursorPosition
        Me.カーソル位置 = -1

        ' Empty rather than Nothing, because for request code 63 Serialize passes this to
        ' WriteUsStrng, which throws 43310 on Nothing.
        Me.終了遷移先 = String.Empty
        Me.OneBlock指定中の網掛オプション = 127
        Me.OneBlock指定中の戻りブロックno = -1

        ' 2^28: SerializeLocalObject adds this to the length of a raw byte array so
        ' DeSerializeLocalObject can tell it from a formatted payload, whose prefix must stay
        ' below it. For example, a 10-byte array is prefixed with 268435466. The sum must stay
        ' below 2^29, or WriteUsInt29 throws 43220.
        Me.m_bytes_offset = 268435456
        ' The compact variable-length integers and packed decimals are the default; False switches
        ' to fixed-width Int16 and Int32 values and to decimals sent as strings, and both ends
        ' must agree.
        Me.S_UsIntPlusMinus = True

        ' No flag chain is queued at the start, and m_current_boolean is Nothing, so the typed
        ' Serialize overloads write every value until SerializeFlag(BinaryWriter) has run.
        m_boolean_preparation_index = 0

        m_boolean_list = Nothing
        m_last_boolean = Nothing
        m_current_boolean = Nothing

    End Sub

#End Region

#Region " Binary-Serialize & Deserialize Functions "

    ''' <summary>
    ''' クライアント／サーバー間で受け渡し中のオブジェクトをバイナリ文字列へ変換する
    ''' </summary>
    ''' <param name="pm_RequestCode">処理要求コード</param>
    ''' <param name="p_Ms">バイナリストリーム</param>
    Friend Sub Serialize(ByVal pm_RequestCode As Byte, ByVal p_Ms As BinaryWriter)

        ' The request code goes out first as a single byte below 128 and steers every branch
        ' below. DeSerialize starts reading at the focus row, so this byte, the subclass head and
        ' FormBaseId are not read there.
        WriteUsInt7(p_Ms, pm_RequestCode)
        If TraceLog Then
            DOPL.斟("  RequestCode=" & DOPL.冩(CInt(pm_RequestCode)))
        End If

        'サブクラス（業務固有）側でバイナリシリアライズ
        Me.SerializeDerivedHead(pm_RequestCode, p_Ms)

        '**********************************************************************
        '* １．帳票[common_]の共通機能による解析の対象外となる%VPWF()定数の入力 *
        '**********************************************************************

        'InfBodyをバイナリシリアライズする。
        'InfBodyの項目の順序は、FormSuperクラスのSerialize関数を参照。

        If pm_RequestCode <> 61 Then

            ' Request code 61 skips this whole section and goes straight to the common part. Code
            ' 63 writes the shading name and key, then only FormBaseId, and skips the per-field
            ' body.
            If pm_RequestCode = 63 Then
                If Me.RunOptionLocalPiece Then
                    WriteUsStrng(p_Ms, Me.網掛指示名)
                    WriteUsStrng(p_Ms, Me.網掛対象キー)
                Else
                    ' Code 63 is accepted only when RunOptionLocalPiece is set; otherwise 83820 is
                    ' thrown after the request code and the subclass head have already been
                    ' written.
                    Throw New WorkFrameException("83820,SerializeLclCnt")
                End If
            End If

            'lc-formbase-id
            WriteUsInt29(p_Ms, Me.FormBaseId + 1)
            If TraceLog Then
                DOPL.斟("  FormBaseId=" & DOPL.冩(Me.FormBaseId))
            End If

            ' Values that can be -1 are written plus one throughout, so the unsigned encodings see
            ' 0 for "none", and DeSerialize subtracts the one again. For example, Px = -1 goes out
            ' as the single byte 0.
            If pm_RequestCode <> 63 Then

                'Focusing.Row
                WriteUsInt29(p_Ms, Me.Px + 1)

                'Focusing.Col
                WriteUsInt29(p_Ms, Me.模 + 1)
                If TraceLog Then
                    DOPL.斟("  FocusedIndex=" & DOPL.冩(Me.模))
                End If

                'CurrentMode
                WriteUsInt7(p_Ms, CByte(Me.Mode))
                If TraceLog Then
                    DOPL.斟("  CurrentMode=" & DOPL.冩(Me.Mode))
                End If

                'Info
                WriteUsInt15(p_Ms, Me.巖)
                If TraceLog Then
                    DOPL.斟("  AfterInformation=" & DOPL.冩(CInt(Me.巖)))
                End If

                'ConsolOption
                If (Me.巖 And 144) <> 0 Then
                    ' 瀝 is present only when 巖 has bit 16 or bit 128 set (144 = 128 + 16).
                    ' DeSerialize applies the same test to the 巖 value it has just read, so this
                    ' byte appears on both sides or on neither.
                    WriteUsInt7(p_Ms, CByte(Me.瀝))
                    If TraceLog Then
                        DOPL.斟("  ChOprtMode=" & DOPL.冩(Me.瀝))
                    End If
                End If

                'recalcDoCheckPX
                WriteUsInt29(p_Ms, Me.嚮 + 1)
                ' 嚮 uses the plus-one offset, whereas 嗟, written next, can have either sign and
                ' therefore goes through the zigzag form of WriteUsIntPlusMinus.
                If TraceLog Then
                    DOPL.斟("  RecalcDoCheckPx=" & DOPL.冩(Me.嚮))
                End If

                'recalcDoCheckCode
                WriteUsIntPlusMinus(p_Ms, Me.嗟)
                If TraceLog Then
                    DOPL.斟("  RecalcDoCheckErrorCode=" & DOPL.冩(Me.嗟))
                End If

                'BodyFilled
                WriteUsInt15(p_Ms, CShort(Me.LastDe + 1))
                ' After the plus-one offset, LastDe and LastEDe must fit 0 to 32767 for
                ' WriteUsInt15, so the row counts can run from -1 to 32766.
                If TraceLog Then
                    DOPL.斟("  bodyFilledRows=" & DOPL.冩(Me.LastDe))
                End If

                'EBodyFilled
                WriteUsInt15(p_Ms, CShort(Me.LastEDe + 1))
                If TraceLog Then
                    DOPL.斟("  ebodyFilledRows=" & DOPL.冩(Me.LastEDe))
                End If

                'ExecMode
                Dim intregVal As Integer
                ' Two flags are packed into one byte: 2 for ExplicitExec and 1 for 濬, so both set
                ' gives 3. DeSerialize splits the byte again with >= 2 and Mod 2.
                intregVal = 0
                If Me.ExplicitExec Then
                    intregVal = intregVal + 2
                End If
                If Me.濬 Then
                    intregVal = intregVal + 1
                End If
                WriteUsInt7(p_Ms, CByte(intregVal))

                '↓再表示後最初にタブアクティブにする帳票シーケンス
                'ActiveBlockNodeNo
                WriteUsInt15(p_Ms, CShort(Me.ActiveBlockNo + 1))

                '↓再表示後に出力のキャプションに関する情報
                'Caption
                If (Me.Caption Is Nothing OrElse Me.Caption.Length = 0) Then
                    ' WriteUsStrng throws on Nothing, so a missing caption is sent as an empty
                    ' string, and DeSerialize always gets a string back.
                    WriteUsStrng(p_Ms, String.Empty)
                Else
                    WriteUsStrng(p_Ms, Me.Caption)
                End If

                'CloseCode
                WriteUsInt15(p_Ms, CShort(Me.CloseCode + 1))

                ' 蓆 and 葆 use the same plus-one offset as CloseCode, so -1 fits the 15-bit form.
                Me.WriteUsInt15(p_Ms, CShort(Me.蓆 + 1))

                'prtcode
                Me.WriteUsInt15(p_Ms, CShort(Me.葆 + 1))

                ' The same Nothing-to-empty guard as for Caption is applied here.
                If (Me.DerivedOrigin Is Nothing OrElse Me.DerivedOrigin.Length = 0) Then
                    WriteUsStrng(p_Ms, String.Empty)
                Else
                    WriteUsStrng(p_Ms, Me.DerivedOrigin)
                End If

                'メッセージ関連
                If Me.鋪 Then
                    ' The message is sent only while 鋪 is set, and 鋪 is then cleared so the
                    ' message goes out once. A blank 箆 is sent as an empty string alone. A
                    ' non-blank one is followed by three Int16 values derived from 平 and by the 墳
                    ' flag, matching the length test that DeSerialize makes.
                    If (Me.箆 Is Nothing OrElse Me.箆.Trim.Length = 0) Then
                        WriteUsStrng(p_Ms, String.Empty)
                    Else
                        WriteUsStrng(p_Ms, Me.箆)
                        WriteInt16(p_Ms, CShort(DOPL.慚(Me.平)))
                        WriteInt16(p_Ms, CShort(DOPL.慇(Me.平)))
                        WriteInt16(p_Ms, CShort(DOPL.悵(Me.平)))
                        WriteBoolean(p_Ms, Me.墳)
                    End If
                    Me.鋪 = False
                Else
                    WriteUsStrng(p_Ms, String.Empty)
                End If
                '↓InfBodyの要素のバイナリシリアライズ
                Dim blnIncoherent As Boolean = True
                ' By default each item's Incoherent flag is cleared once the item is written. In
                ' RecalcMode or DerivedByInitVal with request code 92, 93, 95 or 96, the flags are
                ' kept, so those items are written again by the next Serialize.
                If Me.RecalcMode OrElse Me.DerivedByInitVal Then
                    Select Case pm_RequestCode
                        Case 92, 93, 95, 96
                            blnIncoherent = False
                    End Select
                End If
                Dim i As Integer = 0
                ' Only items marked Incoherent are written. DeSerialize reads an index before
                ' handing each entry to 糟, so the output of 像 has to begin with the item's index
                ' plus one.
                While i < Me.PrpC
                    Dim oneItem As ItemBase = Me.nb(i)

                    'Incoherent
                    If oneItem.Incoherent Then
                        If blnIncoherent Then
                            oneItem.Incoherent = False
                        End If
                        oneItem.像(p_Ms)
                    End If
                    i = i + 1
                End While

                'IMEMode
                WriteUsInt29(p_Ms, 0)
                ' The 0 just written ends the item list, because DeSerialize reads it as index -1.
                ' Each item with 鮎 set then adds its CpPx+1 and the byte from 偉, and 鮎 is cleared;
                ' a second 0 ends this list.
                i = 0
                While i < Me.PrpC
                    Dim oneItem As ItemBase = Me.nb(i)
                    If oneItem.鮎 Then
                        WriteUsInt29(p_Ms, oneItem.CpPx + 1)
                        WriteUsInt7(p_Ms, oneItem.偉)
                        oneItem.鮎 = False
                    End If
                    i = i + 1
                End While
                WriteUsInt29(p_Ms, 0)
            End If

        End If

        ' Code 63 ends its section with the exit code, offset by one, followed by the exit
        ' destination.
        If pm_RequestCode = 63 Then
            WriteUsInt29(p_Ms, Me.終了コード + 1)
            WriteUsStrng(p_Ms, Me.終了遷移先)
        End If

        '**************************************************************
        '* ２．帳票[common_]の共通機能による解析の対象である共有データ *
        '**************************************************************

        '共通部分
        If Me.getCommon() Is Nothing Then
            ' A length of zero tells the reader that no common part follows.
            WriteInt32(p_Ms, 0)
        Else

            Dim msCommon As MemoryStream
            ' k4 may return Nothing even when getCommon does not; that case is also sent as length
            ' 0.
            msCommon = Me.k4()

            If msCommon Is Nothing Then
                WriteInt32(p_Ms, 0)
            Else
                ' The length comes from DOPL.拵 on the buffer and the bytes come from ToArray.
                ' DeSerialize reads the Int32 and then exactly that many bytes, so the two values
                ' must agree.
                WriteInt32(p_Ms, CInt(DOPL.拵(msCommon)))
                p_Ms.Write(msCommon.ToArray)
                msCommon.Close()
            End If
        End If

        ' The subclass tail follows the common part; on the reading side DeSerializeDerived is
        ' called last, after the common part has been consumed.
        Me.SerializeDerivedTail(pm_RequestCode, p_Ms)

    End Sub

    ''' <summary>
    ''' バイナリシリアライズ関数にて変換したバイナリ文字列を復元する
    ''' </summary>
    ''' <param name="pm_RequestCode">処理要求コード</param>
    ''' <param name="pm_Ms">バイナリ情報</param>
    ''' <param name="pm_Br">バイナリストリーム</param>
    ''' <remarks></remarks>
    Friend Sub DeSerialize(ByVal pm_RequestCode As Byte, ByVal pm_Ms As MemoryStream, ByVal pm_Br As BinaryReader)

        '**********************************************************************
        '* １．帳票[common_]の共通機能による解析の対象外となる%VPWF()定数の入力 *
        '**********************************************************************


        'InfBodyをバイナリデシリアライズする。
        'InfBodyの項目の順序は、FormSuperクラスのSerialize関数を参照。

        If pm_RequestCode <> 63 Then

            'Focusing.Row
            Me.Px = Me.ReadUsInt29(pm_Br) - 1

            'Focusing.Col
            Me.模 = Me.ReadUsInt29(pm_Br) - 1
            If TraceLog Then
                DOPL.斟("  FocusedIndex=" & DOPL.冩(Me.模))
            End If
            ' The focus column must be -1 (none) or an item index below PrpC; otherwise 88816 or
            ' 88824 is thrown and the rest of the stream is left unread.
            If Me.模 < -1 Then
                Throw New WorkFrameException("88816,DeSerializeLclCnt")
            End If
            If Me.模 >= Me.PrpC Then
                Throw New WorkFrameException("88824,DeSerializeLclCnt")
            End If

            'CurrentMode
            Dim oneWork As Integer
            oneWork = Me.ReadUsInt7(pm_Br)
            ' For response codes 88, 89 and 90 the peer may not change the mode; a different value
            ' raises 88823.
            Select Case Me.baseFB.RequestResponseCode
                Case 88, 89, 90
                    If Me.Mode <> oneWork Then '変更あり
                        Throw New WorkFrameException("88823,DeSerializeLclCnt")
                    End If
            End Select
            Me.SetMode(oneWork)
            If TraceLog Then
                DOPL.斟("  CurrentMode=" & DOPL.冩(Me.Mode))
            End If
            ' Modes 1 to 4 are accepted, which covers 記入モード, 参照モード and 更新モード; 未選択モード (-1) is
            ' rejected with 88825.
            If Me.Mode < 1 OrElse Me.Mode > 4 Then
                Throw New WorkFrameException("88825,DeSerializeLclCnt")
            End If

            'Info
            Me.巖 = Me.ReadUsInt15(pm_Br)
            If TraceLog Then
                DOPL.斟("  AfterInformation=" & DOPL.冩(CInt(Me.巖)))
            End If

            'ConsolOption
            If (Me.巖 And 144) <> 0 Then
                ' This byte is read under the same 144 mask as on the writing side, using the 巖
                ' value just read, so the optional byte stays aligned.
                Me.瀝 = Me.ReadUsInt7(pm_Br)
                If TraceLog Then
                    DOPL.斟("  ChOprtMode=" & DOPL.冩(Me.瀝))
                End If

            End If

            'recalcDoCheckPX
            Me.嚮 = Me.ReadUsInt29(pm_Br) - 1
            If TraceLog Then
                DOPL.斟("  RecalcDoCheckPx=" & DOPL.冩(Me.嚮))
            End If

            'recalcDoCheckCode
            Me.嗟 = Me.ReadUsIntPlusMinus(pm_Br)
            If TraceLog Then
                DOPL.斟("  RecalcDoCheckErrorCode=" & DOPL.冩(Me.嗟))
            End If

            'BodyFilled
            Me.牀(Me.ReadUsInt15(pm_Br) - 1)
            If TraceLog Then
                DOPL.斟("  bodyFilledRows=" & DOPL.冩(Me.LastDe))
            End If

            'EBodyFilled
            Me.燧(Me.ReadUsInt15(pm_Br) - 1)
            If TraceLog Then
                DOPL.斟("  ebodyFilledRows=" & DOPL.冩(Me.LastEDe))
            End If

            'ExecMode
            Dim intregVal As Integer
            ' This reverses the packing in Serialize: 3 sets ExplicitExec and 濬 both True, 2 sets
            ' only ExplicitExec, and 1 sets only 濬.
            intregVal = Me.ReadUsInt7(pm_Br)
            Me.ExplicitExec = intregVal >= 2
            Me.濬 = intregVal Mod 2 = 1

            '↓再表示後最初にタブアクティブにする帳票シーケンス
            Me.ActiveBlockNo = Me.ReadUsInt15(pm_Br) - 1

            '↓再表示後に出力のキャプションに関する情報
            Me.Caption = Me.ReadString(pm_Br)

            ' CloseCode, 蓆 and 葆 come back with the one that Serialize added subtracted again, so
            ' a 0 on the wire becomes -1.
            Me.CloseCode = Me.ReadUsInt15(pm_Br) - 1

            Me.蓆 = Me.ReadUsInt15(pm_Br) - 1

            'prtcode
            Me.葆 = Me.ReadUsInt15(pm_Br) - 1

            Me.DerivedOrigin = Me.ReadString(pm_Br)

            'メッセージ関連
            Dim p_str As String = Me.ReadString(pm_Br)

            'item_nodeのセット
            If p_str.Length > 0 Then
                ' A non-empty message string is always followed by the three Int16 codes and the
                ' flag, and DOPL.憊 rebuilds 平 from the codes. When RunOptionLocalPiece is set, the
                ' message is also passed to StatusOut and 囿 is called with 512.
                Me.箆 = p_str
                Dim code1 As Integer = Me.ReadInt16(pm_Br)
                Dim code2 As Integer = Me.ReadInt16(pm_Br)
                Dim code3 As Integer = Me.ReadInt16(pm_Br)
                Me.平 = DOPL.憊(code1, code2, code3)
                Me.墳 = ReadBoolean(pm_Br)
                If Me.RunOptionLocalPiece Then
                    Me.StatusOut(Me.箆, Me.平, Me.墳)
                    Me.囿(512)
                End If
            End If


            '↓InfBodyの要素のバイナリデシリアライズ
            Dim oneLastDe As Integer = Me.LastDe
            Dim oneLastEDe As Integer = Me.LastEDe
            ' Item entries are read until an index of -1 (a raw 0). Each index must lie within nb,
            ' and 糟 consumes that item's own bytes. With RunOptionLocalPiece set, each item is
            ' also passed to nl.
            Dim itm_i As Integer = Me.ReadUsInt29(pm_Br) - 1
            While itm_i <> -1
                Dim oneItem As ItemBase = Me.nb(itm_i)
                oneItem.糟(pm_Br)
                If Me.RunOptionLocalPiece Then
                    Me.nl(oneItem)
                End If
                itm_i = Me.ReadUsInt29(pm_Br) - 1
            End While

            'IMEMode
            itm_i = Me.ReadUsInt29(pm_Br) - 1
            While itm_i <> -1
                Dim oneItem As ItemBase = Me.nb(itm_i)
                oneItem.SetCLs(Me.ReadUsInt7(pm_Br))
                oneItem.鮎 = False
                itm_i = Me.ReadUsInt29(pm_Br) - 1
            End While
            Me.LastDe = oneLastDe
            Me.LastEDe = oneLastEDe
        End If

        '**************************************************************
        '* ２．帳票[common_]の共通機能による解析の対象である共有データ *
        '**************************************************************

        '共通部分
        If pm_RequestCode <> 63 Then
            ' A zero length means there is no common part; otherwise exactly that many bytes are
            ' taken and handed to k5.
            Dim DerivedLength As Integer = Me.ReadInt32(pm_Br)
            If DerivedLength <> 0 Then
                Dim msCommon As MemoryStream

                Dim posInitStream As Long
                ' The offset from DOPL.搦 is taken before the common bytes are read. A new
                ' MemoryStream starts that offset plus DerivedLength into the original buffer,
                ' holds the remaining length, and replaces pm_Ms and pm_Br, so DeSerializeDerived
                ' reads just past the common part. The caller's own variables still refer to the
                ' original stream and reader.
                posInitStream = DOPL.搦(pm_Ms)

                msCommon = New MemoryStream(pm_Br.ReadBytes(DerivedLength))

                Me.k5(msCommon)

                pm_Ms = New MemoryStream(pm_Ms.ToArray, CInt(posInitStream + DerivedLength), CInt(DOPL.撼(pm_Ms)) - CInt(posInitStream) - DerivedLength)
                pm_Br = New BinaryReader(pm_Ms)
            End If

        End If

        'サブクラス（業務固有）側でバイナリデシリアライズ
        Me.DeSerializeDerived(pm_RequestCode, pm_Br, pm_Ms)
    End Sub

#End Region

#Region "   Binary-Serialize Functions (Local As Read and Write Operations)"

    ''' <summary>
    ''' Writes an object as a length prefix followed by a payload. Nothing becomes a prefix of 0,
    ''' and a Byte() is written raw with its length plus m_bytes_offset. Any other object is put
    ''' into a buffer by Serializer.詬 when 仂 is set, by SoapFormatter when 侘 is set, and otherwise
    ''' by BinaryFormatter; the value of DOPL.拵 for that buffer is the prefix.
    ''' </summary>
    Friend Sub SerializeLocalObject(ByVal p_Bw As BinaryWriter, ByVal p_value As Object)
        If p_value Is Nothing Then
            WriteUsInt29(p_Bw, 0)
            Exit Sub
        ElseIf TypeOf p_value Is Byte() Then
            Dim value_Bytes As Byte() = CType(p_value, Byte())
            'データの大きさ＋オフセット
            WriteUsInt29(p_Bw, m_bytes_offset + value_Bytes.Length)
            p_Bw.Write(value_Bytes)
            Exit Sub
        End If

        Dim m_Ms As New MemoryStream(1024)

        ' 仂 and 侘 must hold the same values when DeSerializeLocalObject runs, because it picks the
        ' decoder by the same tests.
        If 仂 Then
            Dim m_Bw As New BinaryWriter(m_Ms)
            Serializer.詬(m_Bw, p_value)
        Else
            If 侘 Then
                Dim SoapF As New SoapFormatter
                SoapF.Serialize(m_Ms, p_value)
            Else
                Dim BinaryF As New BinaryFormatter
                BinaryF.Serialize(m_Ms, p_value)
            End If
        End If

        WriteUsInt29(p_Bw, CInt(DOPL.拵(m_Ms)))
        p_Bw.Write(m_Ms.ToArray)
        m_Ms.Close()

    End Sub

    ''' <summary>
    ''' Reverses SerializeLocalObject by the size of the prefix: 0 gives Nothing, m_bytes_offset or
    ''' more gives a byte array of prefix minus offset bytes, and anything smaller is that many
    ''' bytes decoded the way the writer chose. Both formatter paths use PeerTypeBinder, so only the
    ''' types it admits can be rebuilt.
    ''' </summary>
    Friend Function DeSerializeLocalObject(ByVal p_Br As BinaryReader) As Object
        Dim return_Obj As Object
        Dim length As Integer = ReadUsInt29(p_Br)
        If length = 0 Then
            return_Obj = Nothing
        ElseIf length >= m_bytes_offset Then
            Dim buf_Ms As New MemoryStream(p_Br.ReadBytes(length - m_bytes_offset))
            return_Obj = buf_Ms.ToArray
        Else
            Dim m_Ms As New MemoryStream(p_Br.ReadBytes(length))

            If 仂 Then
                return_Obj = Serializer.觸(New BinaryReader(m_Ms))
            Else
                If 侘 Then
                    Dim SoapF As New SoapFormatter With {.Binder = New PeerTypeBinder}
                    return_Obj = SoapF.Deserialize(m_Ms)
                Else
                    Dim BinaryF As New BinaryFormatter With {.Binder = New PeerTypeBinder}
                    return_Obj = BinaryF.Deserialize(m_Ms)
                End If
            End If
        End If
        Return return_Obj

    End Function

    '   Write Operation
    Friend Sub WriteUsInt29(ByVal p_Bw As BinaryWriter, ByVal p_Val As Integer)
        ' In variable-length form each byte carries 7 bits, lowest first, with 128 added while
        ' more bytes follow; after three such bytes a fourth carries the remaining 8 bits, giving
        ' 7+7+7+8 = 29 bits. For example, 300 is written as 172 (44+128) and then 2. Values
        ' outside 0 to 2^29-1 raise 43220; otherwise a plain Int32 is written.
        If Me.S_UsIntPlusMinus Then
            If p_Val >= 536870912 OrElse
             p_Val < 0 Then
                Throw New WorkFrameException("43220,WriteUsInt29")
            End If
            Dim bCount As Integer
            For bCount = 0 To 2
                If p_Val < 128 Then
                    WriteByte(p_Bw, CByte(p_Val Mod 128))
                    Exit Sub
                End If
                WriteByte(p_Bw, CByte(p_Val Mod 128 + 128))
                p_Val = p_Val \ 128
            Next bCount

            ' This is reached only for values of 2^21 or more; the range check keeps the remaining
            ' high bits below 256.
            WriteByte(p_Bw, CByte(p_Val Mod 256))
        Else
            WriteInt32(p_Bw, p_Val)
        End If

    End Sub

    ''' <summary>
    ''' The same scheme uses at most two bytes: a value below 128 is one byte; otherwise the low 7
    ''' bits plus 128 are followed by the high part. For example, 200 becomes 200 (72+128) and then
    ''' 1. Negative values raise 43230.
    ''' </summary>
    Friend Sub WriteUsInt15(ByVal p_Bw As BinaryWriter, ByVal p_Val As Short)
        If Me.S_UsIntPlusMinus Then
            Dim work_Val As Integer
            work_Val = p_Val
            If work_Val >= 32768 OrElse
             work_Val < 0 Then
                Throw New WorkFrameException("43230,WriteUsInt15")
            End If
            If work_Val < 128 Then
                WriteByte(p_Bw, CByte(work_Val Mod 128))
            Else
                WriteByte(p_Bw, CByte(work_Val Mod 128 + 128))
                work_Val = work_Val \ 128
                WriteByte(p_Bw, CByte(work_Val Mod 256))
            End If
        Else
            WriteInt16(p_Bw, p_Val)
        End If

    End Sub

    ''' <summary>
    ''' The sign is first folded into the lowest bit: n &gt;= 0 becomes 2n and n &lt; 0 becomes
    ''' -2n-1, so 3 becomes 6 and -3 becomes 5. The result is then sent 7 bits at a time, with up to
    ''' four continuation bytes and a fifth final byte. Long arithmetic keeps Integer.MinValue from
    ''' overflowing.
    ''' </summary>
    Friend Sub WriteUsIntPlusMinus(ByVal p_Bw As BinaryWriter, ByVal p_Val As Integer)
        If Me.S_UsIntPlusMinus Then
            Dim bCount As Integer
            Dim work_Val As Long
            If p_Val >= 0 Then
                work_Val = 2L * p_Val
            Else
                work_Val = -2L * p_Val
                work_Val = work_Val - 1
            End If

            For bCount = 0 To 3
                If work_Val < 128 Then
                    WriteByte(p_Bw, CByte(work_Val Mod 128))
                    Exit Sub
                End If
                WriteByte(p_Bw, CByte(work_Val Mod 128 + 128))
                work_Val = work_Val \ 128
            Next bCount

            WriteByte(p_Bw, CByte(work_Val Mod 256))
        Else
            WriteInt32(p_Bw, p_Val)
        End If

    End Sub

    ''' <summary>
    ''' Packs a WrpDecimal as nibbles, two per byte and high nibble first, turning each character of
    ''' its text into a nibble through GetHalfByte. The sign ends the value as the terminator the
    ''' reader stops on. Nothing is written as the single byte 176, whose high nibble 11 makes
    ''' ReadWrpDecimal stop with an empty buffer and return Nothing.
    ''' </summary>
    Friend Sub WriteWrpDecimal(ByVal p_Bw As BinaryWriter, ByVal p_Val As Object)
        Dim syousuu As String
        If Me.S_UsIntPlusMinus Then
            If p_Val Is Nothing Then
                WriteByte(p_Bw, 176)
                Exit Sub
            End If

            syousuu = CType(p_Val, WrpDecimal).toString()

            If syousuu Is Nothing OrElse syousuu.Length = 0 Then
                Throw New WorkFrameException("43240,WriteWrpDecimal")
            End If

            ' A leading sign is moved to the end, and text without a sign gets a trailing +, so
            ' the sign nibble is always the last one written.
            If syousuu.StartsWith("+") Then
                syousuu = DOPL.假(syousuu, 2) & "+"
            ElseIf syousuu.StartsWith("-") Then
                syousuu = DOPL.假(syousuu, 2) & "-"
            Else
                syousuu = syousuu & "+"
            End If

            Dim I_mxHaBy As Integer
            Dim count As Integer
            I_mxHaBy = syousuu.Length
            count = 0
            While count < I_mxHaBy
                Dim after_byte As Integer
                after_byte = 16 * GetHalfByte(syousuu.Chars(count))
                ' With an odd character count, the last byte holds only the terminator in its high
                ' nibble and zero in its low nibble; the reader stops at the terminator and never
                ' examines that low nibble.
                If count + 1 >= I_mxHaBy Then
                    WriteByte(p_Bw, CByte(after_byte))
                    Exit Sub
                End If
                after_byte = after_byte + GetHalfByte(syousuu.Chars(count + 1))
                WriteByte(p_Bw, CByte(after_byte))
                count = count + 2
            End While
        Else
            ' Fixed-width mode sends the text instead, with Nothing sent as an empty string, which
            ' ReadWrpDecimal turns back into Nothing.
            If p_Val Is Nothing Then
                syousuu = String.Empty
            Else
                syousuu = CType(p_Val, WrpDecimal).toString()
                If syousuu Is Nothing OrElse syousuu.Length = 0 Then
                    Throw New WorkFrameException("43250,WriteWrpDecimal")
                End If
            End If
            WriteUsStrng(p_Bw, syousuu)
        End If

    End Sub

    ''' <summary>
    ''' When DOPL.馬 returns 0 or less for the character, 43245 is raised; otherwise the nibble is
    ''' that result minus one, so only the characters of moon_MODE_CHECK can be packed.
    ''' </summary>
    Private Function GetHalfByte(ByVal pm_char As Char) As Integer
        Dim number As Integer
        number = DOPL.馬(moon_MODE_CHECK, String.Empty & pm_char)

        If number > 0 Then
            Return number - 1
        End If
        Throw New WorkFrameException("43245,GetHalfByte")

    End Function


    '   Read Operation
    Friend Function ReadUsInt29(ByVal p_Br As BinaryReader) As Integer
        ' Reads up to three 7-bit groups while the high bit is set, then a fourth full byte
        ' weighted 2^21, mirroring WriteUsInt29. For example, 172 followed by 2 gives 44 + 128*2 =
        ' 300. A result outside 0 to 2^29-1 raises 43270.
        If Me.S_UsIntPlusMinus Then
            Dim work_Val As Integer
            Dim xint As Integer
            Dim xbyte As Integer
            work_Val = 0
            xint = 1
            While xint <= 16384
                xbyte = ReadByte(p_Br)
                If xbyte >= 0 AndAlso xbyte < 128 Then
                    Return work_Val + xint * xbyte
                End If
                If xbyte < 0 Then
                    xbyte = 128 + xbyte
                ElseIf xbyte >= 128 Then
                    xbyte = xbyte - 128
                End If
                work_Val = work_Val + xint * xbyte
                xint = xint * 128
            End While

            xbyte = ReadByte(p_Br)
            If xbyte < 0 Then
                xbyte = xbyte + 256
            End If

            work_Val = work_Val + 2097152 * xbyte

            If work_Val >= 536870912 OrElse
             work_Val < 0 Then
                Throw New WorkFrameException("43270,ReadUsInt29")
            End If

            Return work_Val
        Else
            Return ReadInt32(p_Br)
        End If

    End Function

    Friend Function ReadUsInt15(ByVal p_Br As BinaryReader) As Short
        ' This reverses WriteUsInt15: a byte below 128 is the value itself; otherwise the value is
        ' its low 7 bits plus 128 times the next byte, so 200 followed by 1 gives 72 + 128 = 200.
        ' A result of 32768 or more raises 43280.
        If Me.S_UsIntPlusMinus Then
            Dim number As Integer
            Dim short_number As Integer
            short_number = 0
            number = ReadByte(p_Br)

            If number >= 0 AndAlso number < 128 Then
                Return CShort(number)
            End If
            If number < 0 Then
                number = 128 + number
            ElseIf number >= 128 Then
                number = number - 128
            End If

            short_number = number

            number = ReadByte(p_Br)

            If number < 0 Then
                number = number + 256
            End If

            short_number = short_number + 128 * number

            If short_number >= 32768 OrElse
             short_number < 0 Then
                Throw New WorkFrameException("43280,ReadUsInt15")
            End If

            Return CShort(short_number)
        Else
            Return ReadInt16(p_Br)
        End If

    End Function

    Friend Function ReadUsIntPlusMinus(ByVal p_Br As BinaryReader) As Integer
        ' Collects up to five 7-bit groups as WriteUsIntPlusMinus wrote them, then unfolds the
        ' sign: an even v gives v/2 and an odd v gives (-1-v)/2, so 5 gives -3 and 6 gives 3.
        If Me.S_UsIntPlusMinus Then
            Dim work_Val As Long
            Dim long_number As Long
            Dim xint As Long
            work_Val = 0
            xint = 1
            While xint <= 268435456
                long_number = ReadByte(p_Br)
                If long_number >= 0 AndAlso long_number < 128 Then
                    work_Val = work_Val + xint * long_number
                    Exit While
                End If
                If long_number < 0 Then
                    long_number = 128 + long_number
                ElseIf long_number >= 128 Then
                    long_number = long_number - 128
                End If
                work_Val = work_Val + xint * long_number
                xint = xint * 128
            End While

            If work_Val Mod 2 = 0 Then
                Return CInt(work_Val \ 2)
            End If
            Return CInt((-1 - work_Val) \ 2)

        Else
            Return ReadInt32(p_Br)
        End If

    End Function

    Friend Function ReadWrpDecimal(ByVal p_Br As BinaryReader) As WrpDecimal
        ' Reads nibbles high first and turns 0 to 10 back into characters of moon_MODE_CHECK.
        ' Nibble 11 ends a positive value and 12 a negative one, which gets a leading -; nibbles
        ' 13 to 15 raise 43290 or 43295. An empty result, such as from the single byte 176,
        ' returns Nothing.
        If Me.S_UsIntPlusMinus Then

            ' 取り込みデータ用
            Dim balloon As System.Text.StringBuilder
            balloon = New System.Text.StringBuilder(40)


            Dim nen As Boolean
            nen = True
            ' 入力済み部構成確認
            Dim work_byte_2, work_byte_2f As Integer
            While True
                work_byte_2f = ReadByte(p_Br)
                If work_byte_2f < 0 Then
                    work_byte_2f = 256 + work_byte_2f
                ElseIf work_byte_2f >= 128 Then
                End If

                work_byte_2 = work_byte_2f \ 16
                If work_byte_2 <= 10 Then
                    balloon.Append(DOPL.假(moon_MODE_CHECK, work_byte_2 + 1, 1))
                ElseIf work_byte_2 = 11 Then
                    Exit While
                ElseIf work_byte_2 = 12 Then
                    nen = False
                    Exit While
                Else
                    Throw New WorkFrameException("43290,ReadWrpDecimal")
                End If
                work_byte_2 = work_byte_2f Mod 16
                If work_byte_2 <= 10 Then
                    balloon.Append(DOPL.假(moon_MODE_CHECK, work_byte_2 + 1, 1))
                ElseIf work_byte_2 = 11 Then
                    Exit While
                ElseIf work_byte_2 = 12 Then
                    nen = False
                    Exit While
                Else
                    Throw New WorkFrameException("43295,ReadWrpDecimal")
                End If
            End While
            Dim DSPbuf As String
            DSPbuf = balloon.ToString

            If DSPbuf.Equals(String.Empty) Then
                Return Nothing
            End If

            If nen Then
                Return New WrpDecimal(DSPbuf)
            End If

            Return New WrpDecimal("-" & DSPbuf)

        Else
            Dim DspBuf As String
            ' In fixed-width mode the string is first filtered by EdBuf; when nothing usable is
            ' left, Nothing is returned.
            DspBuf = EdBuf(ReadString(p_Br))
            If DspBuf.Length > 0 Then
                Return New WrpDecimal(DspBuf)
            End If
            Return Nothing

        End If

    End Function

    ''' <summary>
    ''' Keeps the characters DOPL.沾 accepts and dots, plus a minus sign only when nothing has been
    ''' kept before it, and drops every other character. Nothing as input gives Nothing, and input
    ''' with nothing kept gives an empty string.
    ''' </summary>
    Private Shared Function EdBuf(ByVal pm_buf As String) As String
        If pm_buf Is Nothing Then
            Return Nothing
        End If

        ' 文字列長さ
        Dim w_len As Integer

        Dim workBuffer As String

        ' 文字列長さ
        w_len = pm_buf.Length

        Dim count As Integer
        ' VB array bounds give this w_len+1 slots, which is enough because at most one character
        ' is kept per input character.
        Dim DSPbuf(w_len) As Char
        count = 0
        Dim spsp As Boolean
        spsp = False
        For i As Integer = 0 To w_len - 1
            ' 半角数字であるかどうかチェック
            Dim oneChar As Char = pm_buf.Chars(i)
            If DOPL.沾(oneChar) OrElse oneChar = "."c Then
                DSPbuf(count) = oneChar
                count = count + 1
                spsp = True
            ElseIf oneChar = "-"c AndAlso spsp = False Then
                DSPbuf(count) = oneChar
                count = count + 1
                spsp = True
            End If
        Next

        If count = 0 Then
            Return String.Empty
        End If

        workBuffer = New String(DSPbuf, 0, count)
        Return workBuffer
    End Function
    ''' <summary>
    ''' Reads a single byte that must be below 128, else 43260 is raised; this is the 7-bit form
    ''' used for the request code, the mode and the flag bytes.
    ''' </summary>
    Friend Function ReadUsInt7(ByVal p_Br As BinaryReader) As Byte

        Dim work As Byte
        work = ReadByte(p_Br)
        If work >= 128 OrElse
         work < 0 Then
            Throw New WorkFrameException("43260,ReadUsInt7")
        End If
        Return work

    End Function

    ''' <summary>
    ''' Values of 128 and above are rejected with 43210, so the ExecMode byte and the flag bytes
    ''' must stay within 0 to 127.
    ''' </summary>
    Friend Sub WriteUsInt7(ByVal p_Bw As BinaryWriter, ByVal p_Val As Byte)
        If p_Val >= 128 OrElse
         p_Val < 0 Then
            Throw New WorkFrameException("43210,WriteUsInt7")
        End If
        WriteByte(p_Bw, p_Val)

    End Sub

    ''' <summary>
    ''' Picks one of the two bytes by the flag; WriteBoolean uses it to write 1 for True and 0 for
    ''' False.
    ''' </summary>
    Private Function GetHalfByte0(ByVal pm_num As Boolean, ByVal pm_true_halfbyte As Byte, ByVal pm_false_halfbyte As Byte) As Byte
        If pm_num Then
            Return pm_true_halfbyte
        End If
        Return pm_false_halfbyte

    End Function

    ''' <summary>
    ''' Every primitive writer and reader below goes through Serializer when 仂 is set and directly
    ''' through the BinaryWriter or BinaryReader otherwise, so 仂 must match on both ends.
    ''' </summary>
    Friend Sub WriteBoolean(ByVal p_Bw As BinaryWriter, ByVal p_Val As Boolean)
        If 仂 Then
            Serializer.跣(p_Bw, GetHalfByte0(p_Val, HALFBYTE_NUMBER, HALFBYTE_0))
        Else
            p_Bw.Write(GetHalfByte0(p_Val, HALFBYTE_NUMBER, HALFBYTE_0))
        End If
    End Sub

    Friend Sub WriteByte(ByVal p_Bw As BinaryWriter, ByVal p_Val As Byte)
        If 仂 Then
            Serializer.跣(p_Bw, p_Val)
        Else
            p_Bw.Write(p_Val)
        End If
    End Sub

    Friend Sub WriteInt16(ByVal p_Bw As BinaryWriter, ByVal p_Val As Short)
        If 仂 Then
            Serializer.跣(p_Bw, p_Val)
        Else
            p_Bw.Write(p_Val)
        End If
    End Sub

    Friend Sub WriteInt32(ByVal p_Bw As BinaryWriter, ByVal p_Val As Integer)
        If 仂 Then
            Serializer.跣(p_Bw, p_Val)
        Else
            p_Bw.Write(p_Val)
        End If
    End Sub

    Friend Sub WriteInt64(ByVal p_Bw As BinaryWriter, ByVal p_Val As Long)
        If 仂 Then
            Serializer.跣(p_Bw, p_Val)
        Else
            p_Bw.Write(p_Val)
        End If
    End Sub

    ''' <summary>
    ''' Nothing is rejected with 43310, so callers pass String.Empty for missing text.
    ''' </summary>
    Friend Sub WriteUsStrng(ByVal p_Bw As BinaryWriter, ByVal p_Val As String)
        If p_Val Is Nothing Then
            Throw New WorkFrameException("43310,WriteStreamString")
        End If
        If 仂 Then
            Serializer.跣(p_Bw, p_Val)
        Else
            p_Bw.Write(p_Val)
        End If
    End Sub

    '   Read Operation
    Friend Function ReadBoolean(ByVal p_Br As BinaryReader) As Boolean
        If 仂 Then
            Return Serializer.慘(p_Br) <> HALFBYTE_0
        Else
            Return p_Br.ReadByte <> HALFBYTE_0
        End If
    End Function

    Friend Function ReadByte(ByVal p_Br As BinaryReader) As Byte
        If 仂 Then
            Return Serializer.慘(p_Br)
        Else
            Return p_Br.ReadByte
        End If
    End Function

    Friend Function ReadInt16(ByVal p_Br As BinaryReader) As Short
        If 仂 Then
            Return Serializer.愍(p_Br)
        Else
            Return p_Br.ReadInt16
        End If
    End Function

    Friend Function ReadInt32(ByVal p_Br As BinaryReader) As Integer
        If 仂 Then
            Return Serializer.悽(p_Br)
        Else
            Return p_Br.ReadInt32
        End If
    End Function

    Friend Function ReadInt64(ByVal p_Br As BinaryReader) As Long
        If 仂 Then
            Return Serializer.惧(p_Br)
        Else
            Return p_Br.ReadInt64
        End If
    End Function

    Friend Function ReadString(ByVal p_Br As BinaryReader) As String
        If 仂 Then
            Return Serializer.恁(p_Br)
        Else
            Return p_Br.ReadString
        End If
    End Function

#End Region

    ' 相手から受け取ったオブジェクトに復元を許す型: 基本型 (String, Decimal, Date を含む) と Object、
    ' それらの配列、フレームワークの型、およびフレームワークを参照する業務アセンブリの型
    Private Class PeerTypeBinder
        Inherits System.Runtime.Serialization.SerializationBinder

        ''' <summary>
        ''' Resolves the requested type by its assembly-qualified name without throwing. A type that
        ''' cannot be found, or that IsAdmitted refuses, ends deserialization with a
        ''' WorkFrameException naming the type.
        ''' </summary>
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            Dim found As Type = Type.GetType(typeName & ", " & assemblyName, False)
            If found Is Nothing OrElse Not IsAdmitted(found) Then
                Throw New WorkFrameException("｢オブジェクト通信中に復元できない型 '" & typeName & "' を受信｣")
            End If
            Return found
        End Function

        ''' <summary>
        ''' Arrays are judged by their element type, recursively for nested arrays. Object and every
        ''' type whose TypeCode is not Object are admitted, which covers primitives, String,
        ''' Decimal, DateTime, and enums through their underlying type. Any other type must come
        ''' from this framework's assembly or from one that references an assembly with the
        ''' framework's simple name.
        ''' </summary>
        Private Shared Function IsAdmitted(ByVal pm_Type As Type) As Boolean
            If pm_Type.IsArray Then Return IsAdmitted(pm_Type.GetElementType())
            If pm_Type Is GetType(Object) OrElse Type.GetTypeCode(pm_Type) <> TypeCode.Object Then Return True
            Dim frameworkName As String = GetType(FormLclCnt).Assembly.GetName().Name
            Return pm_Type.Assembly Is GetType(FormLclCnt).Assembly OrElse
                Array.Exists(pm_Type.Assembly.GetReferencedAssemblies(), Function(pm_Name) pm_Name.Name = frameworkName)
        End Function
    End Class

#Region "   Binary_Serialize FLAG Functions BooleanList"
    ''' <summary>
    ''' A singly linked node holding one flag; chains built from these nodes keep the flags in the
    ''' order they were added.
    ''' </summary>
    Private Class BooleanList
        Friend next_booleanlist As BooleanList = Nothing
        Friend value_boolean As Boolean
        Friend Sub New(ByVal i_flag As Boolean)
            next_booleanlist = Nothing
            value_boolean = i_flag
        End Sub
    End Class

    ''' <summary>
    ''' Queues one flag at the tail of the chain, counts it, and always returns False. All flags
    ''' must be queued before SerializeFlag(BinaryWriter) writes them, and in the same order as the
    ''' later typed Serialize calls.
    ''' </summary>
    Public Function SerializeFlag(ByVal pm_Incoherent As Boolean) As Boolean
        Dim work_boolean_list As BooleanList = New BooleanList(pm_Incoherent)

        m_boolean_preparation_index = m_boolean_preparation_index + 1
        If m_boolean_list Is Nothing Then
            m_boolean_list = work_boolean_list
        Else
            m_last_boolean.next_booleanlist = work_boolean_list
        End If
        m_last_boolean = work_boolean_list
        Return False
    End Function
    ''' <summary>
    ''' Packs the queued flags six to a byte, with the first flag in bit 1, and uses bit 64 to mark
    ''' that another byte follows. Slots past the last flag are filled with 1, so T,F,T gives 1+4
    ''' plus 8+16+32 = 61. With no flags queued nothing is written. The chain then becomes
    ''' m_current_boolean for the typed Serialize overloads, and the queue is reset.
    ''' </summary>
    Public Sub SerializeFlag(ByVal pm_writer As BinaryWriter)
        Dim work_boolean_list As BooleanList = m_boolean_list

        While Not work_boolean_list Is Nothing
            Dim work_num As Integer = 0
            Dim index As Integer = 1
            While index <= 32
                If work_boolean_list Is Nothing OrElse work_boolean_list.value_boolean Then
                    work_num = work_num + index
                End If
                index = 2 * index
                If work_boolean_list IsNot Nothing Then
                    work_boolean_list = work_boolean_list.next_booleanlist
                End If
            End While
            ' When exactly six flags are queued, the chain ends at the group boundary and the byte
            ' goes out without 64.
            If work_boolean_list Is Nothing Then
                Me.WriteUsInt7(pm_writer, CByte(work_num))
                Exit While
            End If
            Me.WriteUsInt7(pm_writer, CByte(work_num + 64))
        End While
        m_current_boolean = m_boolean_list
        m_boolean_preparation_index = 0
        m_boolean_list = Nothing
        m_last_boolean = Nothing
    End Sub

    ''' <summary>
    ''' Reads flag bytes until one is below 64, takes six flags from the low bits of each, and
    ''' returns them in order. Padding slots come back too, so the array length is a multiple of
    ''' six: the 61 from three flags returns T,F,T,T,T,T. The chain and the counter are cleared
    ''' before returning.
    ''' </summary>
    Public Function DeSerializeFlag(ByVal pm_reader As BinaryReader) As Boolean()

        Do
            Dim work_flag As Byte = Me.ReadUsInt7(pm_reader)
            Dim work_num As Integer = work_flag
            Dim index As Integer = 0
            While True
                If index >= 6 Then
                    Exit While
                End If
                Dim work_boolean_list As BooleanList = New BooleanList(work_num Mod 2 = 1)
                m_boolean_preparation_index = m_boolean_preparation_index + 1
                If m_boolean_list Is Nothing Then
                    m_boolean_list = work_boolean_list
                Else
                    m_last_boolean.next_booleanlist = work_boolean_list
                End If
                m_last_boolean = work_boolean_list
                work_num = work_num \ 2
                index = index + 1
            End While

            If work_flag < 64 Then
                Exit Do
            End If
        Loop

        Dim work_boolean() As Boolean
        ReDim work_boolean(m_boolean_preparation_index - 1)
        Dim index_number As Integer = 0
        Dim read_boolean_list As BooleanList = m_boolean_list

        While Not read_boolean_list Is Nothing
            work_boolean(index_number) = read_boolean_list.value_boolean
            index_number = index_number + 1
            read_boolean_list = read_boolean_list.next_booleanlist
        End While
        m_boolean_preparation_index = 0
        m_boolean_list = Nothing
        m_last_boolean = Nothing
        Return work_boolean

    End Function


    ''' <summary>
    ''' Each typed overload consumes one flag from the chain left by SerializeFlag(BinaryWriter),
    ''' and writes its value only if that flag is True or the chain has run out or was never set. A
    ''' Date is written as text with the pattern yyyy/MM/dd.
    ''' </summary>
    Public Sub Serialize(ByVal pm_writer As BinaryWriter, ByVal pm_DateTime As Date)
        If m_current_boolean Is Nothing OrElse m_current_boolean.value_boolean Then
            Me.WriteUsStrng(pm_writer, DOPL.尚(pm_DateTime, "yyyy/MM/dd"))
        End If
        If m_current_boolean IsNot Nothing Then
            m_current_boolean = m_current_boolean.next_booleanlist
        End If
    End Sub
    ''' <summary>
    ''' Nothing is sent as an empty string, so the reader cannot tell the two apart.
    ''' </summary>
    Public Sub Serialize(ByVal pm_writer As BinaryWriter, ByVal pm_String As String)
        If m_current_boolean Is Nothing OrElse m_current_boolean.value_boolean Then
            If pm_String Is Nothing Then
                Me.WriteUsStrng(pm_writer, String.Empty)
            Else
                Me.WriteUsStrng(pm_writer, pm_String)
            End If
        End If
        If m_current_boolean IsNot Nothing Then
            m_current_boolean = m_current_boolean.next_booleanlist
        End If
    End Sub

    Public Sub Serialize(ByVal pm_writer As BinaryWriter, ByVal pm_Boolean As Boolean)
        If m_current_boolean Is Nothing OrElse m_current_boolean.value_boolean Then
            Me.WriteBoolean(pm_writer, pm_Boolean)
        End If
        If m_current_boolean IsNot Nothing Then
            m_current_boolean = m_current_boolean.next_booleanlist
        End If
    End Sub

    Public Sub Serialize(ByVal pm_writer As BinaryWriter, ByVal pm_Long As Long)
        If m_current_boolean Is Nothing OrElse m_current_boolean.value_boolean Then
            Me.WriteInt64(pm_writer, pm_Long)
        End If
        If m_current_boolean IsNot Nothing Then
            m_current_boolean = m_current_boolean.next_booleanlist
        End If
    End Sub

    Public Sub Serialize(ByVal pm_writer As BinaryWriter, ByVal pm_Integer As Integer)
        If m_current_boolean Is Nothing OrElse m_current_boolean.value_boolean Then
            Me.WriteInt32(pm_writer, pm_Integer)
        End If
        If m_current_boolean IsNot Nothing Then
            m_current_boolean = m_current_boolean.next_booleanlist
        End If
    End Sub
    Public Sub Serialize(ByVal pm_writer As BinaryWriter, ByVal pm_Short As Short)
        If m_current_boolean Is Nothing OrElse m_current_boolean.value_boolean Then
            Me.WriteInt16(pm_writer, pm_Short)
        End If
        If m_current_boolean IsNot Nothing Then
            m_current_boolean = m_current_boolean.next_booleanlist
        End If
    End Sub
    Public Sub Serialize(ByVal pm_writer As BinaryWriter, ByVal pm_Byte As Byte)
        If m_current_boolean Is Nothing OrElse m_current_boolean.value_boolean Then
            Me.WriteByte(pm_writer, pm_Byte)
        End If
        If m_current_boolean IsNot Nothing Then
            m_current_boolean = m_current_boolean.next_booleanlist
        End If
    End Sub

    ''' <summary>
    ''' A decimal is sent as its ToString text, which DeSerializeDecimal parses back with
    ''' Decimal.Parse.
    ''' </summary>
    Public Sub Serialize(ByVal pm_writer As BinaryWriter, ByVal pm_Decimal As Decimal)
        If m_current_boolean Is Nothing OrElse m_current_boolean.value_boolean Then
            Me.WriteUsStrng(pm_writer, pm_Decimal.ToString)
        End If
        If m_current_boolean IsNot Nothing Then
            m_current_boolean = m_current_boolean.next_booleanlist
        End If

    End Sub

    ''' <summary>
    ''' The DeSerialize functions read unconditionally; skipping fields whose flag was False is up
    ''' to the caller, using the array from DeSerializeFlag.
    ''' </summary>
    Public Function DeSerializeDecimal(ByVal pm_reader As BinaryReader) As Decimal

        Return Decimal.Parse(Me.ReadString(pm_reader))

    End Function
    Public Function DeSerializeDate(ByVal pm_reader As BinaryReader) As Date

        Return DOPL.槲(Me.ReadString(pm_reader))

    End Function

    Public Function DeSerializeString(ByVal pm_reader As BinaryReader) As String
        Return Me.ReadString(pm_reader)

    End Function
    Public Function DeSerializeBoolean(ByVal pm_reader As BinaryReader) As Boolean
        Return Me.ReadBoolean(pm_reader)

    End Function
    Public Function DeSerializeLong(ByVal pm_reader As BinaryReader) As Long
        Return Me.ReadInt64(pm_reader)

    End Function

    Public Function DeSerializeInteger(ByVal pm_reader As BinaryReader) As Integer
        Return Me.ReadInt32(pm_reader)

    End Function

    Public Function DeSerializeShort(ByVal pm_reader As BinaryReader) As Short
        Return Me.ReadInt16(pm_reader)

    End Function

    Public Function DeSerializeByte(ByVal pm_reader As BinaryReader) As Byte
        Return Me.ReadByte(pm_reader)

    End Function

#End Region

End Class '   FormLocalControl Class


'End Of File
