Option Explicit On
Option Strict On

Imports System.IO
Imports System.Text
Imports System.ComponentModel
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization.Formatters.Soap

Partial Public MustInherit Class FormLclCnt
    Inherits FormSuper

    Friend 默 As String
    Friend 獏 As Int32
    Friend 獎 As String
    Friend 猾 As Object
    Friend 猥 As Int32
    Friend 猩 As String
    Friend 猯 As Boolean
    Friend 猴 As Int32
    Friend 猝 As Object
    Friend 猖 As Object
    ''' <summary>
    ''' Set once, the first time 猊 sends the watch-alive interval, so that interval goes out at most
    ''' once per instance.
    ''' </summary>
    Private watchAliveInitialized As Boolean
    Friend watchAliveFlag As Boolean

    ''' <summary>
    ''' SetWatchAliveInterval keeps this between 0 and 1440, so the CShort conversion in 猊 always
    ''' fits the 15-bit writer.
    ''' </summary>
    Protected watchAliveInterval As Int32

    ''' <summary>
    ''' 猊 writes one of these codes as the very first byte, and only in local-piece mode. Dual is
    ''' chosen when 嬌 is set, SOAP when 嬋 is set and Binary otherwise. 爰 and 爬 test the flags in the
    ''' same order.
    ''' </summary>
    Public Const FORMATTER_Binary As Byte = 1
    Public Const FORMATTER_SOAP As Byte = 2
    Public Const FORMATTER_Dual As Byte = 3

    ''' <summary>
    ''' The hex literal is typed Int32, so this constant holds -1.
    ''' </summary>
    Private Const NO_VALUE As Int32 = &HFFFFFFFF

    Friend Const CODE_01 As Short = 1
    Friend Const CODE_04 As Short = 4
    Friend Const CODE_03 As Short = 3
    Friend Const CODE_10 As Short = 10
    Friend Const CODE_11 As Short = 11
    Friend Const CODE_20 As Short = 20
    Friend Const CODE_21 As Short = 21
    Friend Const CODE_NONE As Short = -1

    Friend 狆 As Short
    Friend 狃 As Int32
    Friend 犲 As Short
    Friend 犹 As Boolean
    Friend 犧 As Boolean
    Friend 犢 As String
    Friend 犖 As Object
    Friend 犒 As Boolean
    Friend 犇 As Short
    Friend 犁 As Short
    ''' <summary>
    ''' 猊 writes both keys only for request &amp;H3F and only in local-piece mode; in any other mode
    ''' that request throws.
    ''' </summary>
    Friend PieceKey1 As String
    Friend PieceKey2 As String
    ''' <summary>
    ''' For request &amp;H3F, 猊 appends PieceNo plus one and then PieceName. PieceName starts empty
    ''' because WriteStreamString throws on Nothing.
    ''' </summary>
    Friend PieceNo As Int32
    Friend PieceName As String = String.Empty
    Friend 牋 As Byte = 127
    Friend 牆 As Short = -1 ' 0 is meaningful default process category number!
    Friend 牀 As Boolean
    Friend 爿 As Short
    Friend 爼 As Int32
    Friend 爻 As String

    ''' <summary>
    ''' Length bias that marks a raw byte array in 爰 and 爬. An array of n bytes gets the prefix n +
    ''' 268435456, which still fits under the 29-bit limit of 536870912. A serialized object's
    ''' length must stay below this value, since 爬 reads any prefix at or above it as a raw array.
    ''' </summary>
    Private ByteArrayOffset As Integer = &H10000000

    Friend Const LclCntEnabled As Boolean = True

    ''' <summary>
    ''' A character's position here is its 4-bit code in the packed decimal format: '0' to '9' give
    ''' 0 to 9, '.' gives 10, '+' gives 11 and '-' gives 12. Codes 11 and 12 also serve as the end
    ''' mark that tells 燵 the sign.
    ''' </summary>
    Private Const HalfByteChars As String = "0123456789.+-"

    Private Const FLAG_OFF As Byte = 0
    Private Const FLAG_ON As Byte = 1

    ''' <summary>
    ''' Singly linked queue of flags that SerializeFlag(Boolean) and DeSerializeFlag append to.
    ''' flagCount lets DeSerializeFlag size its result. flagCursor is a separate pointer that the
    ''' Serialize overloads walk after SerializeFlag(BinaryWriter) has packed the queue.
    ''' </summary>
    Private flagCount As Integer = 0
    Private flagHead As BooleanList = Nothing
    Private flagTail As BooleanList = Nothing
    Private flagCursor As BooleanList = Nothing

    ''' <summary>
    ''' Hooks for derived forms. 猊 calls 豎 right after its header and 豐 as its last step. 猗 hands 豕
    ''' a reader placed just past the common block, so a subclass must read its data back in the
    ''' order it wrote it.
    ''' </summary>
    Friend MustOverride Sub 豎(requestCode As Byte, writer As BinaryWriter)
    Friend MustOverride Sub 豐(requestCode As Byte, writer As BinaryWriter)
    Friend MustOverride Sub 豕(requestCode As Byte, reader As BinaryReader, msgStream As MemoryStream)

    ''' <summary>
    ''' Shared, so one switch turns on the extra DOPL.碪 calls in 猊 and 猗 for every form at once.
    ''' </summary>
    Friend Shared 論理ラインの実行を1行ずつ詳細に表示する As Boolean = False 'ﾃﾞﾊﾞｯｸﾞ用スイッチ

    '/// <summary>
    '/// コンストラクタ
    '/// </summary>
    '/// <param name="parentLGC">親Logic</param>
    '/// <param name="parentFORM">親Form</param>
    Protected Sub New(parentLGC As FormBase, parentFORM As System.Windows.Forms.Form)
        MyBase.New(parentLGC, parentFORM)
        ' The watch-alive interval starts at 0 and is not yet sent; 猊 sends it only after
        ' InitializeWatchAlive has had a chance to change it.
        watchAliveInitialized = False
        Me.watchAliveFlag = False
        Me.watchAliveInterval = 0
        狃 = -1 'FormLclcnt中にてより値が設定されるため-1にてinitialize
    End Sub

    ''' <summary>
    ''' Writes one request message in this order: formatter byte (local-piece mode only), request
    ''' code, a one-time watch-alive interval, the 豎 block, form state, piece data, the common block
    ''' and the 豐 block. Fields that can be -1 are written plus one, because the unsigned writers
    ''' reject negatives; the reading side, as in 猗, subtracts one again. For example, a FormBaseId
    ''' of -1 goes out as 0.
    ''' </summary>
    Friend Sub 猊(requestCode As Byte, callCode As Byte, writer As BinaryWriter)
        ' The formatter code and the request code both pass through 燬, so each must be below 128.
        If RunOptionLocalPiece Then
            If 嬌 Then
                燬(writer, FORMATTER_Dual)
            ElseIf 嬋 Then
                燬(writer, FORMATTER_SOAP)
            Else
                燬(writer, FORMATTER_Binary)
            End If
        End If
        燬(writer, requestCode)

        If 論理ラインの実行を1行ずつ詳細に表示する Then
            DOPL.碪("  RequestCode=" + DOPL.誥(CInt(requestCode)))
        End If

        ' The interval goes out only on the first call that has callCode &H41, outside local-piece
        ' mode and while 孀 is not set. InitializeWatchAlive runs first, so an override can set
        ' watchAliveInterval before it is written. The flag keeps later calls from repeating it.
        If Not 孀 AndAlso Not RunOptionLocalPiece AndAlso callCode = &H41 AndAlso Not Me.watchAliveInitialized Then
            Me.watchAliveInitialized = True
            Me.InitializeWatchAlive()
            WriteUsInt15(writer, CShort(Me.watchAliveInterval))
        End If

        豎(requestCode, writer)

        If requestCode <> &H3D Then
            If requestCode = &H3F Then
                ' Request &H3F is accepted only in local-piece mode; otherwise it throws after the
                ' 豎 block has been written.
                If RunOptionLocalPiece Then
                    WriteStreamString(writer, PieceKey1)
                    WriteStreamString(writer, PieceKey2)
                Else
                    Throw New WorkFrameException("83820,SerializeLclCnt")
                End If
            End If
            ' The form id goes out for every request except &H3D, including &H3F.
            WriteUsInt29(writer, FormBaseId + 1)
            If 論理ラインの実行を1行ずつ詳細に表示する Then
                DOPL.碪("  FormBaseId=" + DOPL.誥(FormBaseId))
            End If

            ' Everything from here to the second zero terminator is read back by 猗 in exactly this
            ' order, so a field added here needs the matching read there.
            If requestCode <> &H3F Then
                'POINT 20070427 Piece関連
                '以下の2件を追加
                WriteUsInt29(writer, Px + 1)
                WriteUsInt29(writer, 疔 + 1)
                If 論理ラインの実行を1行ずつ詳細に表示する Then
                    DOPL.碪("  FocusedIndex=" + DOPL.誥(疔))
                End If

                燬(writer, CByte(Mode))
                If 論理ラインの実行を1行ずつ詳細に表示する Then
                    DOPL.碪("  CurrentMode=" + DOPL.誥(Mode))
                End If

                WriteUsInt15(writer, 寞)
                If 論理ラインの実行を1行ずつ詳細に表示する Then
                    DOPL.碪("  AfterInformation=" + DOPL.誥(CInt(寞)))
                End If

                ' 寶 is sent only when 寞 has bit &H10 or &H80 set, the same test 猗 makes before
                ' reading it. For example, 寞 = &H90 sends it and 寞 = &H20 does not.
                If ((寞 And (&H10 Or &H80)) <> 0) Then
                    燬(writer, CByte(寶))
                    If 論理ラインの実行を1行ずつ詳細に表示する Then
                        DOPL.碪("  ChOprtMode=" + DOPL.誥(寶))
                    End If
                End If

                ' 學 uses the plus-one trick. 孵 goes through 爐 instead, whose zigzag form accepts
                ' any Int32, including values below -1.
                WriteUsInt29(writer, 學 + 1)
                If 論理ラインの実行を1行ずつ詳細に表示する Then
                    DOPL.碪("  RecalcDoCheckPx=" + DOPL.誥(學))
                End If

                爐(writer, 孵)
                If 論理ラインの実行を1行ずつ詳細に表示する Then
                    DOPL.碪("  RecalcDoCheckErrorCode=" + DOPL.誥(孵))
                End If

                ' Both row values travel as UsInt15 plus one, so each must lie between -1 and
                ' 32766.
                WriteUsInt15(writer, CShort(LastDe + 1))
                If 論理ラインの実行を1行ずつ詳細に表示する Then
                    DOPL.碪("  bodyFilledRows=" + DOPL.誥(LastDe))
                End If

                WriteUsInt15(writer, CShort(LastEDe + 1))
                If 論理ラインの実行を1行ずつ詳細に表示する Then
                    DOPL.碪("  ebodyFilledRows=" + DOPL.誥(LastEDe))
                End If

                ' Packs two flags into one byte: 2 for ExplicitExec and 1 for 寰, so both set gives
                ' 3. 猗 unpacks them with execFlags >= 2 and execFlags Mod 2.
                Dim execFlags As Integer = 0
                If Me.ExplicitExec Then
                    execFlags += 2
                End If
                If 寰 Then
                    execFlags += 1
                End If
                燬(writer, CByte(execFlags))
                WriteUsInt15(writer, CShort(ActiveBlockNo + 1))
                WriteUsInt29(writer, ErrorC + 1)

                ' WriteStreamString throws on Nothing, so a missing caption is sent as an empty
                ' string and 猗 stores an empty Caption.
                If Caption Is Nothing OrElse Caption.Length = 0 Then
                    WriteStreamString(writer, String.Empty)
                Else
                    WriteStreamString(writer, Caption)
                End If

                ' CloseCode, 崗 and 崕 also go out as 15-bit values plus one, so each must lie
                ' between -1 and 32766.
                WriteUsInt15(writer, CShort(CloseCode + 1))
                WriteUsInt15(writer, CShort(崗 + 1))
                WriteUsInt15(writer, CShort(崕 + 1))

                If DerivedOrigin Is Nothing OrElse DerivedOrigin.Length = 0 Then
                    WriteStreamString(writer, String.Empty)
                Else
                    WriteStreamString(writer, DerivedOrigin)
                End If

                ' The status is sent once. When it is pending and 畤 passes the DOPL.禹 length
                ' check, the text is followed by three color shorts and a Boolean. Otherwise only
                ' an empty string goes out, which 猗 takes to mean that no color data follows.
                ' StatusPending is cleared either way.
                If StatusPending Then
                    If 畤 Is Nothing OrElse DOPL.禹(畤).Length = 0 Then
                        WriteStreamString(writer, String.Empty)
                    Else
                        If Not IsCentralFormBase() Then
                            畆 = True
                        End If
                        WriteStreamString(writer, 畤)
                        燔(writer, CShort(DOPL.硅(畩)))
                        燔(writer, CShort(DOPL.礪(畩)))
                        燔(writer, CShort(DOPL.砠(畩)))
                        燠(writer, 畚)
                    End If
                    Me.StatusPending = False
                Else
                    WriteStreamString(writer, String.Empty)
                End If

                ' Normally the Incoherent marks are cleared as the items are written, so each
                ' change is sent once. In RecalcMode or DerivedByInitVal, the four listed request
                ' codes keep the marks, so the same items are written again with the next request.
                Dim resetIncoherent As Boolean = True
                If Me.RecalcMode OrElse Me.DerivedByInitVal Then
                    Select Case requestCode
                        Case &H5C, &H5D, &H5F, &H60 'Actuate = CmdInitDataForm, CmdSelectRowset, CmdInitEditRowset ,CmdExecuteEditRowset
                            resetIncoherent = False
                    End Select
                End If

                Dim index As Integer
                ' Each incoherent item writes its own entry through item.垠. The zero at the end
                ' closes the list, and 猗 keeps reading entries until it meets that zero.
                For index = 0 To Me.PrpC - 1
                    Dim item As ItemBase = Me.nb(index)
                    If item.Incoherent Then
                        If resetIncoherent Then
                            item.Incoherent = False
                        End If
                        item.垠(writer)
                    End If
                Next index

                WriteUsInt29(writer, 0)

                ' Second list: for each item marked 嗷, its CpPx plus one and its Palettes value,
                ' after which the mark is cleared. 猗 applies these through SetCLs. Palettes goes
                ' through 燬, so it must be below 128.
                For index = 0 To Me.PrpC - 1
                    Dim changedItem As ItemBase = Me.nb(index)
                    If changedItem.嗷 Then
                        WriteUsInt29(writer, changedItem.CpPx + 1)
                        燬(writer, changedItem.Palettes)
                        changedItem.嗷 = False
                    End If
                Next index

                WriteUsInt29(writer, 0)
            End If
        End If

        ' The piece number and name follow for &H3F only, whether or not the state block was sent.
        If requestCode = &H3F Then
            WriteUsInt29(writer, PieceNo + 1)
            WriteStreamString(writer, PieceName)
        End If

        ' Common block: a 4-byte length, then the bytes of the stream returned by k4, which is
        ' closed after copying. Length 0 is written when getCommon() or k4 gives Nothing, and 猗
        ' then reads nothing further for this block.
        If Me.getCommon() Is Nothing Then
            WriteStreamInteger(writer, 0)
        Else
            Dim commonStream As MemoryStream = Me.k4()
            If commonStream Is Nothing Then
                WriteStreamInteger(writer, 0)
            Else
                WriteStreamInteger(writer, CInt(DOPL.硼(commonStream)))
                writer.Write(commonStream.ToArray())
                commonStream.Close()
            End If
        End If

        豐(requestCode, writer)
    End Sub


    ''' <summary>
    ''' Reads back, in the same order, the fields that 猊 writes after the form id. It then reads the
    ''' two item lists and the common block, and finally passes the reader to 豕. Request &amp;H3F
    ''' skips both the state and the common block.
    ''' </summary>
    Friend Sub 猗(requestCode As Byte, callCode As Byte, msgStream As MemoryStream, reader As BinaryReader)
        If requestCode <> &H3F Then
            'POINT 20070427 Piece関連
            '以下の2件を追加
            Me.Px = ReadUsInt29(reader) - 1
            Me.疔 = ReadUsInt29(reader) - 1
            If 論理ラインの実行を1行ずつ詳細に表示する Then
                DOPL.碪("  FocusedIndex=" + DOPL.誥(疔))
            End If

            ' Only -1 through PrpC - 1 is accepted; anything else throws.
            If Me.疔 < -1 Then
                Throw New WorkFrameException("88816,DeSerializeLclCnt")
            End If

            If Me.疔 >= Me.PrpC Then
                Throw New WorkFrameException("88824,DeSerializeLclCnt")
            End If

            Dim newMode As Integer = 燧(reader)
            ' For response codes &H58, &H59 and &H5A the mode may not change; a different mode
            ' throws before SetMode is reached.
            Select Case Me.baseFB.RequestResponseCode
                Case &H58, &H59, &H5A
                    If Me.Mode <> newMode Then
                        Throw New WorkFrameException("88823,DeSerializeLclCnt")
                    End If
            End Select
            ' oldMode stays 0 when the mode is unchanged; valid modes run from 1 to 4, so 0 can
            ' mean "no change". After a change, items whose Modified equals the old mode move to
            ' the new one. For example, going from Mode 2 to newMode 3 turns an item with Modified
            ' = 2 into 3.
            Dim oldMode As Integer = 0
            If newMode <> Me.Mode Then
                oldMode = Me.Mode
            End If
            Me.SetMode(newMode)

            If 論理ラインの実行を1行ずつ詳細に表示する Then
                DOPL.碪("  CurrentMode=" + DOPL.誥(Mode))
            End If

            ' Mode must be 1 to 4. The check follows SetMode, so on failure the rejected value is
            ' already stored in Mode.
            If Me.Mode < &H1 OrElse Me.Mode > &H4 Then
                Throw New WorkFrameException("88825,DeSerializeLclCnt")
            End If
            If oldMode <> 0 Then 'Modeと引数Modeが異なる場合の処理
                Dim index As Integer
                For index = 0 To Me.PrpC - 1
                    Dim item As ItemBase = Me.nb(index)
                    If item.Modified = oldMode Then
                        item.Modified = CShort(newMode)
                    End If
                Next index
            End If

            Me.寞 = ReadUsInt15(reader)
            If 論理ラインの実行を1行ずつ詳細に表示する Then
                DOPL.碪("  AfterInformation=" + DOPL.誥(CInt(寞)))
            End If

            ' Same bit test as in 猊, so 寶 is read exactly when it was written.
            If ((寞 And (&H10 Or &H80)) <> 0) Then
                Me.寶 = 燧(reader)
                If 論理ラインの実行を1行ずつ詳細に表示する Then
                    DOPL.碪("  ChOprtMode=" + DOPL.誥(寶))
                End If
            End If

            Me.學 = ReadUsInt29(reader) - 1
            If 論理ラインの実行を1行ずつ詳細に表示する Then
                DOPL.碪("  RecalcDoCheckPx=" + DOPL.誥(學))
            End If
            Me.孵 = 燼(reader)
            If 論理ラインの実行を1行ずつ詳細に表示する Then
                DOPL.碪("  RecalcDoCheckErrorCode=" + DOPL.誥(孵))
            End If

            Me.將(ReadUsInt15(reader) - 1)
            If 論理ラインの実行を1行ずつ詳細に表示する Then
                DOPL.碪("  bodyFilledRows=" + DOPL.誥(LastDe))
            End If

            Me.尅(ReadUsInt15(reader) - 1)
            If 論理ラインの実行を1行ずつ詳細に表示する Then
                DOPL.碪("  ebodyFilledRows=" + DOPL.誥(LastEDe))
            End If

            ' Reverses the packing in 猊: 3 sets both flags, 2 sets only ExplicitExec and 1 sets
            ' only 寰.
            Dim execFlags As Integer = 燧(reader)
            Me.ExplicitExec = (execFlags >= 2)
            Me.寰 = (execFlags Mod 2 = 1)

            Me.ActiveBlockNo = ReadUsInt15(reader) - 1
            Me.ErrorC = ReadUsInt29(reader) - 1
            Me.Caption = 熄(reader)
            Me.CloseCode = ReadUsInt15(reader) - 1
            Me.崗 = ReadUsInt15(reader) - 1
            Me.崕 = ReadUsInt15(reader) - 1
            Me.DerivedOrigin = 熄(reader)

            ' 論理にて色および網掛け修飾の設定を行っていない場合は何もしない
            Dim statusText As String = 熄(reader)
            ' The color fields are read only when the text is non-empty, matching the rule in 猊.
            ' In local-piece mode, StatusOut is also called with the received values, followed by
            ' 斈 with 512.
            If statusText.Length > 0 Then
                Me.畤 = statusText
                Dim red As Integer = ReadStreamShort(reader)
                Dim green As Integer = ReadStreamShort(reader)
                Dim blue As Integer = ReadStreamShort(reader)
                Me.畩 = DOPL.纐(red, green, blue)
                Me.畚 = ReadStreamBoolean(reader)

                If Me.RunOptionLocalPiece Then
                    'ステータスセット
                    Me.StatusOut(Me.畤, Me.畩, Me.畚)

                    'ステータスリセット
                    Me.斈(512)
                End If
            End If

            ' LastDe and LastEDe were just set from the message. They are saved here and restored
            ' after both item lists, so whatever 垓, 貮, SetCLs or NotifyStatusChanged do to them
            ' leaves the received values in place.
            Dim savedLastDe As Int32 = Me.LastDe
            Dim savedLastEDe As Int32 = Me.LastEDe

            ' Item entries continue until the index is -1, which is the zero terminator minus one.
            ' Each index selects the item through nb, and that item's 垓 reads the rest of the
            ' entry. In local-piece mode, 貮 is then called with the item.
            Dim itemIndex As Integer = ReadUsInt29(reader) - 1
            Do Until itemIndex = -1
                Dim item As ItemBase = Me.nb(itemIndex)
                item.垓(reader)
                If Me.RunOptionLocalPiece Then
                    Me.貮(item)
                End If
                itemIndex = ReadUsInt29(reader) - 1
            Loop

            ' Palette list: an index plus one and a 7-bit value per entry, ending at its own zero.
            ' Each item receives its value through SetCLs and then gets NotifyStatusChanged.
            itemIndex = ReadUsInt29(reader) - 1
            Do Until itemIndex = -1
                Dim item As ItemBase = Me.nb(itemIndex)
                item.SetCLs(燧(reader))
                item.NotifyStatusChanged()
                itemIndex = ReadUsInt29(reader) - 1
            Loop

            Me.LastDe = savedLastDe
            Me.LastEDe = savedLastEDe
        End If

        ' The common block is read only for requests other than &H3F.
        If requestCode <> &H3F Then
            Dim commonLength As Integer = ReadStreamInteger(reader)
            If commonLength <> 0 Then
                ' After k5 receives the common bytes, a new stream is built over what follows, and
                ' its reader is what 豕 gets. For example, if DOPL.碚 gives 100, commonLength is 20
                ' and DOPL.碌 gives 150, the new stream holds bytes 120 to 149.
                Dim position As Long = DOPL.碚(msgStream)
                Dim commonStream As MemoryStream = New MemoryStream(reader.ReadBytes(commonLength))
                Me.k5(commonStream)
                msgStream = New MemoryStream(msgStream.ToArray(), CInt(position + commonLength), CInt(DOPL.碌(msgStream)) - CInt(position) - commonLength)
                reader = New BinaryReader(msgStream)
            End If
        End If

        豕(requestCode, reader, msgStream)
    End Sub


    ' 以下全てSerialize機能を実現させるためのprivate関数群
    Friend Sub 爰(writer As BinaryWriter, value As Object)
        ' Object encoding: a UsInt29 prefix of 0 for Nothing; for a Byte array, n +
        ' ByteArrayOffset followed by the raw bytes; otherwise the serialized length followed by
        ' the serialized bytes. A 10-byte array gets the prefix 268435466.
        If value Is Nothing Then
            WriteUsInt29(writer, 0)
        ElseIf TypeOf value Is Byte() Then
            Dim bytes() As Byte = CType(value, Byte())
            WriteUsInt29(writer, ByteArrayOffset + bytes.Length)
            writer.Write(bytes)
        Else
            ' 1024 is only the initial capacity; the stream grows as needed. 爬 must choose the
            ' same serializer, so 嬌 and 嬋 must match on both sides.
            Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream(1024)
            If 嬌 Then
                Dim objectWriter As System.IO.BinaryWriter = New System.IO.BinaryWriter(ms)
                Serializer.叟(objectWriter, value)
            ElseIf 嬋 Then
                Dim soap As SoapFormatter = New SoapFormatter()
                soap.Serialize(ms, value, Nothing)
            Else
                Dim formatter As BinaryFormatter = New BinaryFormatter()
                formatter.Serialize(ms, value, Nothing)
            End If
            WriteUsInt29(writer, CInt(DOPL.硼(ms)))
            writer.Write(ms.ToArray())
            ms.Close()
        End If
    End Sub

    Friend Function 爬(reader As BinaryReader) As Object
        ' Reverses 爰. A prefix of 0 gives Nothing, and a prefix at or above ByteArrayOffset gives
        ' a Byte array of prefix minus offset bytes. Anything else is deserialized with the
        ' serializer chosen by the same flags. The SOAP and binary formatters bind types through
        ' PeerTypeBinder, so a stream that names a type it refuses throws WorkFrameException.
        Dim result As Object
        Dim length As Integer = ReadUsInt29(reader)
        If length = 0 Then
            result = Nothing
        ElseIf length >= ByteArrayOffset Then
            Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream(reader.ReadBytes(length - ByteArrayOffset))
            result = ms.ToArray()
        Else
            Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream(reader.ReadBytes(length))
            If 嬌 Then
                result = Serializer.曼(New System.IO.BinaryReader(ms))
            ElseIf 嬋 Then
                Dim soap As SoapFormatter = New SoapFormatter() With {.Binder = New PeerTypeBinder()}
                result = soap.Deserialize(ms, Nothing)
            Else
                Dim formatter As BinaryFormatter = New BinaryFormatter() With {.Binder = New PeerTypeBinder()}
                result = formatter.Deserialize(ms, Nothing)
            End If
        End If
        Return result
    End Function

    ' unsigned integer 29bit を書き込む
    Friend Sub WriteUsInt29(writer As BinaryWriter, value As Int32)
        ' Only values from 0 to 536870911 are accepted. Up to three 7-bit groups go out lowest
        ' first, each with the high bit set when more follow; a fourth byte, if needed, carries
        ' the remaining 8 bits whole. Example: 300 = 2 × 128 + 44 gives 172 (44 + 128), then 2.
        If value >= 536870912 OrElse value < 0 Then
            Throw New WorkFrameException("43220,WriteUsInt29")
        End If

        Dim index As Integer
        For index = 0 To 3 - 1
            If value < 128 Then
                WriteStreamByte(writer, CByte(value Mod 128))
                Exit Sub
            End If
            WriteStreamByte(writer, CByte((value Mod 128) + 128))
            value = (value \ 128)
        Next index
        ' Reached only when the value was at least 2097152 (128 cubed). After three divisions by
        ' 128 the remainder is below 256.
        WriteStreamByte(writer, CByte(value Mod 256))
    End Sub

    ' unsigned integer 15bit を書き込む
    Friend Sub WriteUsInt15(writer As BinaryWriter, value As Short)
        Dim work As Int32 = value
        ' One byte for 0 to 127, otherwise two: the low 7 bits with the high bit set, then the
        ' rest. Example: 200 gives 200 (72 + 128), then 1.
        If work >= 32768 OrElse work < 0 Then
            Throw New WorkFrameException("43230,WriteUsInt15")
        End If

        If work < 128 Then
            WriteStreamByte(writer, CByte(work Mod 128))
        Else
            WriteStreamByte(writer, CByte((work Mod 128) + 128))
            work = (work \ 128)
            WriteStreamByte(writer, CByte(work Mod 256))
        End If
    End Sub

    ' Int32eger32bit を書き込む
    Friend Sub 爐(writer As BinaryWriter, value As Int32)
        ' Zigzag mapping that keeps small negatives short: n ≥ 0 becomes 2n and n < 0 becomes -2n
        ' - 1, so 3 becomes 6 and -3 becomes 5. The work is done in Int64 because doubling an
        ' Int32 can overflow. Up to four 7-bit groups follow, then a final full byte.
        Dim work As Int64
        If value >= 0 Then
            work = (2L * value)
        Else
            work = (-2L * value)
            work -= 1L
        End If

        Dim index As Integer
        For index = 0 To 4 - 1
            If work < 128L Then
                WriteStreamByte(writer, CByte(work Mod 128L))
                Exit Sub
            End If
            WriteStreamByte(writer, CByte((work Mod 128L) + 128L))
            work = (work \ 128L)
        Next index
        WriteStreamByte(writer, CByte(work Mod 256L))
    End Sub


    ' WrpDecimal を書き込む
    Friend Sub 爍(writer As BinaryWriter, value As Object)
        ' Nothing is written as the single byte &HB0. Its high nibble 11 ends the number at once,
        ' so 燵 finds no digits and returns Nothing.
        If value Is Nothing Then
            WriteStreamByte(writer, &HB0)
        Else
            Dim text As String = CType(value, WrpDecimal).toString()

            If text Is Nothing OrElse text.Length = 0 Then
                Throw New WorkFrameException("43240,WriteWrpDecimal")
            End If

            ' A trailing '+' or '-' is appended according to the leading sign, with '+' when there
            ' is none. That last character becomes the end nibble, 11 or 12.
            If text.StartsWith("+") Then
                text = DOPL.諠(text, 2) + "+"
            ElseIf text.StartsWith("-") Then
                text = DOPL.諠(text, 2) + "-"
            Else
                text += "+"
            End If
            Dim length As Integer = text.Length
            Dim index As Integer
            ' Two characters go into each byte, high nibble first; an odd count leaves the end
            ' nibble in the high half with 0 below it. Example: "12.5" becomes "12.5+" and is
            ' written as &H12, &HA5, &HB0. Any character outside HalfByteChars makes GetHalfByte
            ' throw.
            For index = 0 To length - 1 Step 2
                Dim packed As Integer = (16 * GetHalfByte(text.Chars(index)))
                If index + 1 >= length Then
                    WriteStreamByte(writer, CByte(packed))
                    Exit For
                End If
                packed += GetHalfByte(text.Chars(index + 1))
                WriteStreamByte(writer, CByte(packed))
            Next index
        End If
    End Sub

    Private Function GetHalfByte(ch As Char) As Integer
        ' The position from DOPL.秕 is treated as one-based, with 0 or less meaning not found.
        ' Subtracting one gives the nibble, so '0' gives 0 and '-' gives 12.
        Dim position As Integer = DOPL.秕(HalfByteChars, String.Empty & ch)
        If position > 0 Then
            Return position - 1
        Else
            Throw New WorkFrameException("43245,GetHalfByte")
        End If
    End Function


    ' unsigned integer 29bit を読み込む
    Friend Function ReadUsInt29(reader As BinaryReader) As Int32
        ' Mirror of WriteUsInt29. Up to three bytes are read at weights 1, 128 and 16384, stopping
        ' at the first byte below 128; a fourth byte is taken whole at weight 2097152. Example:
        ' 172, 2 gives 44 + 2 × 128 = 300.
        Dim total As Integer = 0
        Dim factor As Integer = 1
        Dim part As Integer
        Do While factor <= 16384
            part = ReadStreamByte(reader)
            If part >= 0 AndAlso part < 128 Then
                Return total + (factor * part)
            End If
            If part < 0 Then
                part = (128 + part)
            ElseIf part >= 128 Then
                part = (part - 128)
            End If
            total += (factor * part)
            factor *= 128
        Loop
        part = ReadStreamByte(reader)
        If part < 0 Then
            part = (part + 256)
        End If
        total += (2097152 * part)
        If total >= 536870912 OrElse total < 0 Then
            Throw New WorkFrameException("43270,ReadUsInt29")
        End If
        Return total
    End Function

    ' 2byte unsigned integer 15bit を読み込む
    Friend Function ReadUsInt15(reader As BinaryReader) As Short
        ' A first byte below 128 is the whole value. Otherwise its low 7 bits are added to 128
        ' times the next byte; for example, 200, 1 gives 72 + 128 = 200.
        Dim total As Integer = 0
        Dim part As Integer = ReadStreamByte(reader)
        If part >= 0 AndAlso part < 128 Then
            Return CShort(part)
        End If
        If part < 0 Then
            part = (128 + part)
        ElseIf part >= 128 Then
            part = (part - 128)
        End If
        total = part
        part = ReadStreamByte(reader)
        If part < 0 Then
            part = (part + 256)
        End If
        total += (128 * part)
        If total >= 32768 OrElse total < 0 Then
            Throw New WorkFrameException("43280,ReadUsInt15")
        End If
        Return CShort(total)
    End Function

    ' Int32eger32bit を読み込む
    Friend Function 燼(reader As BinaryReader) As Int32
        ' Reads up to five 7-bit groups, at weights 1 through 128 to the fourth, until a byte
        ' below 128. It then undoes the zigzag mapping of 爐: even totals are halved and odd totals
        ' become (-1 - total) \ 2, so 6 gives 3 and 5 gives -3.
        Dim total As Long = 0
        Dim factor As Long = 1
        Do While factor <= 268435456L
            Dim part As Long = ReadStreamByte(reader)
            If part >= 0 AndAlso part < 128 Then
                total += factor * part
                Exit Do
            End If

            If part < 0 Then
                part = (128 + part)
            ElseIf part >= 128 Then
                part = (part - 128)
            End If

            total += factor * part
            factor *= 128
        Loop

        If (total Mod 2) = 0 Then
            Return CInt(total \ 2)
        Else
            Return CInt((-1L - total) \ 2)
        End If
    End Function

    ' WrpDecimal を読み込む
    Friend Function 燵(reader As BinaryReader) As WrpDecimal
        ' Reads bytes two nibbles at a time, high nibble first. Nibbles 0 to 10 append a digit or
        ' '.', 11 ends a positive number, 12 ends a negative one, and anything else throws.
        ' Example: &H12, &HA5, &HB0 gives "12.5".
        Dim digits As StringBuilder = New StringBuilder(40)

        Dim positive As Boolean
        positive = True

        Do
            Dim packed As Integer = ReadStreamByte(reader)
            If packed < 0 Then
                packed = (&H100 + packed)
            End If
            Dim halfByte As Integer = packed \ 16
            If halfByte <= 10 Then
                digits.Append(DOPL.諠(HalfByteChars, (halfByte + 1), 1))
            Else
                If halfByte = &HB Then
                    Exit Do
                End If

                If halfByte = &HC Then
                    positive = False
                    Exit Do
                End If

                Throw New WorkFrameException("43290,ReadWrpDecimal")
            End If

            halfByte = packed Mod 16
            If halfByte <= 10 Then
                digits.Append(DOPL.諠(HalfByteChars, (halfByte + 1), 1))
            Else
                If halfByte = &HB Then
                    Exit Do
                End If

                If halfByte = &HC Then
                    positive = False
                    Exit Do
                End If
                Throw New WorkFrameException("43295,ReadWrpDecimal")
            End If
        Loop

        Dim text As String = digits.ToString
        ' An end mark before any digit, as in the &HB0 that 爍 writes for Nothing, yields Nothing
        ' here.
        If text.Length = 0 Then
            Return Nothing
        End If
        If positive Then
            Return New WrpDecimal(text)
        End If
        Return New WrpDecimal("-" + text)
    End Function

    ''' <summary>
    ''' Keeps the characters that DOPL.IsDigitChar accepts plus '.', and a '-' only when it comes
    ''' before any kept character. Taking 0 to 9 as digits, "-1,234.5" gives "-1234.5" and "12-3"
    ''' gives "123". Nothing gives Nothing, and input with no kept characters gives an empty string.
    ''' </summary>
    Private Shared Function ExtractNumeric(source As String) As String
        If source Is Nothing Then
            Return Nothing
        End If

        Dim length As Integer = source.Length
        Dim buffer(length) As Char
        Dim count As Integer = 0
        Dim started As Boolean = False
        Dim index As Integer
        For index = 0 To length - 1
            Dim ch As Char = source.Chars(index)
            If DOPL.IsDigitChar(ch) OrElse ch = "."c Then
                buffer(count) = ch
                count += 1
                started = True
            ElseIf ch = "-"c AndAlso Not started Then
                buffer(count) = ch
                count += 1
                started = True
            End If
        Next index
        If count = 0 Then
            Return String.Empty
        Else
            Dim result As String = New String(buffer, 0, count)
            Return result
        End If
    End Function

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Sub SetWatchAliveInterval(pm_interval As Int32)
        ' Values outside 0 to 1440 are ignored without error, leaving the previous interval in
        ' place.
        If pm_interval < 0 OrElse pm_interval > 1440 Then
            Exit Sub
        End If
        Me.watchAliveInterval = pm_interval
    End Sub

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Function GetWatchAliveInterval() As Int32
        Return Me.watchAliveInterval
    End Function

    ''' <summary>
    ''' Empty by default. 猊 calls it once, just before writing watchAliveInterval, so an override is
    ''' the place to set the interval.
    ''' </summary>
    Protected Overridable Sub InitializeWatchAlive()
    End Sub

    ''' <summary>
    ''' Entry point for derived forms over 爬, so it reads the encoding that 爰 and
    ''' Serialize(BinaryWriter, Object) write.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Protected Function DeSerializeObject(reader As BinaryReader) As Object
        Return 爬(reader)
    End Function

    <EditorBrowsable(EditorBrowsableState.Never)>
    Protected Sub Serialize(writer As BinaryWriter, value As Object)
        爰(writer, value)
    End Sub


    ' unsigned integer 7bit を読み込む
    Friend Function 燧(reader As BinaryReader) As Byte
        ' Rejects any byte of 128 or more, the counterpart of the check in 燬.
        Dim value As Byte = ReadStreamByte(reader)
        If value >= &H80 OrElse value < 0 Then
            Throw New WorkFrameException("43260,ReadUsInt7")
        End If
        Return value
    End Function

    ' unsigned integer 7bit を書き込む
    Friend Sub 燬(writer As BinaryWriter, value As Byte)
        ' Every 7-bit field passes through here, so request codes, modes, palette values and
        ' packed flag bytes must all be below 128.
        If value >= &H80 OrElse value < 0 Then
            Throw New WorkFrameException("43210,WriteUsInt7")
        End If
        WriteStreamByte(writer, value)
    End Sub

    Private Function ChooseByte(condition As Boolean, trueValue As Byte, falseValue As Byte) As Byte
        If condition Then
            Return trueValue
        Else
            Return falseValue
        End If
    End Function

    ' Boolean を書き込む
    Friend Sub 燠(writer As BinaryWriter, value As Boolean)
        ' A Boolean goes out as a single byte, 1 or 0; ReadStreamBoolean treats any nonzero byte
        ' as True.
        If 嬌 Then
            Serializer.write(writer, ChooseByte(value, CType(1, Byte), CType(0, Byte)))
        Else
            writer.Write(ChooseByte(value, CType(1, Byte), CType(0, Byte)))
        End If
    End Sub

    ' 1byte を書き込む
    Friend Sub WriteStreamByte(writer As BinaryWriter, value As Byte)
        ' Each primitive writer and reader in this class goes through Serializer when 嬌 is set and
        ' through the plain BinaryWriter or BinaryReader otherwise. The writing and reading sides
        ' must therefore agree on that setting.
        If 嬌 Then
            Serializer.write(writer, value)
        Else
            writer.Write(value)
        End If
    End Sub

    ' 2byte を書き込む
    Friend Sub 燔(writer As BinaryWriter, value As Short)
        If 嬌 Then
            Serializer.write(writer, value)
        Else
            writer.Write(value)
        End If
    End Sub

    ' 4byte を書き込む
    Friend Sub WriteStreamInteger(writer As BinaryWriter, value As Int32)
        If 嬌 Then
            Serializer.write(writer, value)
        Else
            writer.Write(value)
        End If
    End Sub

    Friend Sub WriteStreamLong(writer As BinaryWriter, value As Long)
        If 嬌 Then
            Serializer.write(writer, value)
        Else
            writer.Write(value)
        End If
    End Sub

    '/// <summary>
    '/// string を書き込む
    '/// </summary>
    '/// <param name="writer"></param>
    '/// <param name="data"></param>
    '/// <exception cref="WorkFrameException" />
    Friend Sub WriteStreamString(writer As BinaryWriter, data As String)
        ' Nothing throws, which is why callers in this class pass String.Empty instead. In the
        ' plain path, BinaryWriter.Write(String) adds its own length prefix.
        If data Is Nothing Then
            Throw New WorkFrameException("43310,WriteStreamString")
        End If
        If 嬌 Then
            Serializer.write(writer, data)
        Else
            writer.Write(data)
        End If
    End Sub

    '/// <summary>
    '/// boolean を読み込む
    '/// </summary>
    '/// <param name="reader"></param>
    '/// <returns></returns>
    Friend Function ReadStreamBoolean(reader As BinaryReader) As Boolean
        If 嬌 Then
            Return (Not (Serializer.readByte(reader) = 0))
        End If
        Return (Not (reader.ReadByte = 0))
    End Function

    '/// <summary>
    '/// byte を読み込む
    '/// </summary>
    '/// <param name="reader"></param>
    '/// <returns></returns>
    Friend Function ReadStreamByte(reader As BinaryReader) As Byte
        If 嬌 Then
            Return Serializer.readByte(reader)
        End If
        Return reader.ReadByte
    End Function

    '/// <summary>
    '/// short を読み込む
    '/// </summary>
    '/// <param name="reader"></param>
    '/// <returns></returns>
    Friend Function ReadStreamShort(reader As BinaryReader) As Short
        If 嬌 Then
            Return Serializer.叨(reader)
        End If
        Return reader.ReadInt16
    End Function

    '/// <summary>
    '/// Int32eger を読み込む
    '/// </summary>
    '/// <param name="reader"></param>
    '/// <returns></returns>
    Friend Function ReadStreamInteger(reader As BinaryReader) As Int32
        If 嬌 Then
            Return Serializer.readInteger(reader)
        End If
        Return reader.ReadInt32
    End Function

    '/// <summary>
    '/// Int64 を読み込む
    '/// </summary>
    '/// <param name="reader"></param>
    '/// <returns></returns>
    Friend Function ReadStreamLong(reader As BinaryReader) As Long
        If 嬌 Then
            Return Serializer.燮(reader)
        End If
        Return reader.ReadInt64
    End Function

    '/// <summary>
    '/// string を読み込む
    '/// </summary>
    '/// <param name="reader"></param>
    '/// <returns></returns>
    Friend Function 熄(reader As BinaryReader) As String
        If 嬌 Then
            Return Serializer.readString(reader)
        End If
        ' BinaryReader.ReadString reads the length-prefixed form that BinaryWriter.Write(String)
        ' produces.
        Return reader.ReadString
    End Function

    '/// <summary>
    '/// マルチパートブーリアンのシリアライズを行う(第1パート)。
    '/// </summary>
    '/// <param name="pm_Incoherent">シリアライズする値</param>
    '/// <returns>戻り値は使用せず</returns>
    '/// <remarks>
    '/// ・引数がTrueの場合、対応する引数の値は"1"となる
    '/// 　引数がFalseの場合、対応する引数の値は"0"となる
    '/// </remarks>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Function SerializeFlag(pm_Incoherent As Boolean) As Boolean
        ' Queues one flag per field before the fields are written, in the same order the Serialize
        ' overloads will later be called. The Boolean result is always False.
        Dim node As New BooleanList(pm_Incoherent)

        flagCount += 1

        If flagHead Is Nothing Then
            flagHead = node
        Else
            flagTail.NextNode = node
        End If

        flagTail = node

        Return False
    End Function

    '/// <summary>
    '/// マルチパートブーリアンのシリアライズを行う(第2パート)。
    '/// </summary>
    '/// <param name="pm_writer">FormLclCntクラスのシリアライズストリーム</param>
    '/// <remarks>
    '/// ・マルチパートブーリアンのシリアライズストリームへの書き込みを行う
    '/// </remarks>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Sub SerializeFlag(pm_writer As BinaryWriter)
        ' Packs the queue six flags to a byte, lowest bit first, and adds 64 when more flags
        ' follow. Positions past the end are filled with 1, so readers see them as True. Example:
        ' True, False, True gives 1 + 4 + 8 + 16 + 32 = 61, and seven False flags give 64, then
        ' 62. An empty queue writes nothing.
        Dim node As BooleanList = flagHead
        Do Until node Is Nothing
            Dim bits As Int32 = 0
            Dim bit As Integer = 1
            Do While bit <= 32
                If node Is Nothing OrElse node.Value Then
                    bits += bit
                End If

                bit *= 2
                If node IsNot Nothing Then
                    node = node.NextNode
                End If
            Loop
            If node Is Nothing Then
                燬(pm_writer, CByte(bits))
                Exit Do
            Else
                燬(pm_writer, CByte(bits + 64))
            End If
        Loop

        ' The packed queue becomes the cursor for the Serialize overloads, and a fresh empty queue
        ' starts for the next round.
        flagCursor = flagHead
        flagCount = 0
        flagHead = Nothing
        flagTail = Nothing
    End Sub

    '/// <summary>
    '/// マルチパートブーリアンのデシリアライズを行う。
    '/// </summary>
    '/// <param name="pm_reader">FormLclCntクラスのデシリアライズストリーム</param>
    '/// <remarks>
    '/// ・マルチパートブーリアンのデシリアライズストリームからの読み込みを行う
    '/// </remarks>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Function DeSerializeFlag(pm_reader As BinaryReader) As Boolean()
        ' Reads flag bytes until one is below 64, taking six flags from each, so the result
        ' includes the padding and its length is a multiple of six. For example, byte 61 gives
        ' True, False, True, True, True, True. The 64 bit itself never becomes a flag, and
        ' flagCursor is not touched.
        Do
            Dim packed As Byte = 燧(pm_reader)
            Dim bits As Int32 = packed

            Dim index As Integer
            For index = 0 To 6 - 1
                Dim node As BooleanList = New BooleanList(((bits Mod 2) = 1))

                flagCount += 1

                If flagHead Is Nothing Then
                    flagHead = node
                Else
                    flagTail.NextNode = node
                End If

                flagTail = node
                bits \= 2
            Next index
            If packed < 64 Then
                Exit Do
            End If
        Loop

        Dim flags() As Boolean = New Boolean(flagCount - 1) {}
        Dim position As Integer = 0
        Dim current As BooleanList
        current = flagHead
        Do Until current Is Nothing
            flags(position) = current.Value
            position += 1
            current = current.NextNode
        Loop

        flagCount = 0
        flagHead = Nothing
        flagTail = Nothing
        Return flags
    End Function

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Sub Serialize(pm_writer As BinaryWriter, ps_DateTime As DateTime)
        ' Each Serialize overload writes its value only when there is no cursor or the current
        ' flag is True, and then steps the cursor. Once past the last flag the cursor is Nothing,
        ' so every later value is written. Dates go out as yyyy/MM/dd text, so the time of day is
        ' lost.
        If flagCursor Is Nothing OrElse flagCursor.Value Then
            WriteStreamString(pm_writer, DOPL.FormatDate(ps_DateTime, "yyyy/MM/dd"))
        End If
        If flagCursor IsNot Nothing Then
            flagCursor = flagCursor.NextNode
        End If
    End Sub

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Sub Serialize(pm_writer As BinaryWriter, ps_String As String)
        ' A Nothing string is sent as empty, since WriteStreamString throws on Nothing.
        If flagCursor Is Nothing OrElse flagCursor.Value Then
            If ps_String Is Nothing Then
                WriteStreamString(pm_writer, String.Empty)
            Else
                WriteStreamString(pm_writer, ps_String)
            End If
        End If
        If flagCursor IsNot Nothing Then
            flagCursor = flagCursor.NextNode
        End If
    End Sub

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Sub Serialize(pm_writer As BinaryWriter, pm_Boolean As Boolean)
        If flagCursor Is Nothing OrElse flagCursor.Value Then
            燠(pm_writer, pm_Boolean)
        End If
        If flagCursor IsNot Nothing Then
            flagCursor = flagCursor.NextNode
        End If
    End Sub

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Sub Serialize(pm_writer As BinaryWriter, pm_Long As Long)
        If flagCursor Is Nothing OrElse flagCursor.Value Then
            WriteStreamLong(pm_writer, pm_Long)
        End If
        If flagCursor IsNot Nothing Then
            flagCursor = flagCursor.NextNode
        End If
    End Sub


    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Sub Serialize(pm_writer As BinaryWriter, pm_Integer As Int32)
        If flagCursor Is Nothing OrElse flagCursor.Value Then
            WriteStreamInteger(pm_writer, pm_Integer)
        End If
        If flagCursor IsNot Nothing Then
            flagCursor = flagCursor.NextNode
        End If
    End Sub

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Sub Serialize(pm_writer As BinaryWriter, pm_Short As Short)
        If flagCursor Is Nothing OrElse flagCursor.Value Then
            燔(pm_writer, pm_Short)
        End If
        If flagCursor IsNot Nothing Then
            flagCursor = flagCursor.NextNode
        End If
    End Sub

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Sub Serialize(pm_writer As BinaryWriter, pm_Byte As Byte)
        If flagCursor Is Nothing OrElse flagCursor.Value Then
            WriteStreamByte(pm_writer, pm_Byte)
        End If
        If flagCursor IsNot Nothing Then
            flagCursor = flagCursor.NextNode
        End If
    End Sub

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Sub Serialize(pm_writer As BinaryWriter, pm_Decimal As Decimal)
        If flagCursor Is Nothing OrElse flagCursor.Value Then
            ' The Decimal goes out as its ToString text and comes back through Decimal.Parse in
            ' DeSerializeDecimal.
            WriteStreamString(pm_writer, pm_Decimal.ToString())
        End If
        If flagCursor IsNot Nothing Then
            flagCursor = flagCursor.NextNode
        End If
    End Sub


    ''' <summary>
    ''' The DeSerialize functions always read. Skipping a value whose flag was False is up to the
    ''' caller, using the array returned by DeSerializeFlag.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Function DeSerializeDecimal(pm_reader As BinaryReader) As Decimal
        Return Decimal.Parse(熄(pm_reader))
    End Function

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Function DeSerializeDate(pm_reader As BinaryReader) As DateTime
        Return DOPL.ToDate(熄(pm_reader))
    End Function

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Function DeSerializeString(pm_reader As BinaryReader) As String
        Return 熄(pm_reader)
    End Function

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Function DeSerializeBoolean(pm_reader As BinaryReader) As Boolean
        Return ReadStreamBoolean(pm_reader)
    End Function

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Function DeSerializeLong(pm_reader As BinaryReader) As Long
        Return ReadStreamLong(pm_reader)
    End Function

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Function DeSerializeInteger(pm_reader As BinaryReader) As Int32
        Return ReadStreamInteger(pm_reader)
    End Function

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Function DeSerializeShort(pm_reader As BinaryReader) As Short
        Return ReadStreamShort(pm_reader)
    End Function

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Function DeSerializeByte(pm_reader As BinaryReader) As Byte
        Return ReadStreamByte(pm_reader)
    End Function

    ' 共通設定ファイル(app.config)からキーを指定して文字列を取得する
    Public Shared Function GetAppSetting(ps_Key As String) As String
        ' Returns Nothing when the key is absent from appSettings.
        Return System.Configuration.ConfigurationManager.AppSettings(ps_Key)
    End Function

    ' 相手から受け取ったオブジェクトに復元を許す型: 基本型 (String, Decimal, Date を含む) と Object、
    ' それらの配列、フレームワークの型、およびフレームワークを参照する業務アセンブリの型
    Private Class PeerTypeBinder
        Inherits System.Runtime.Serialization.SerializationBinder

        Public Overrides Function BindToType(assemblyName As String, typeName As String) As Type
            ' The name is resolved with throwOnError set to False, so an unknown type and a
            ' refused type both end in the same WorkFrameException naming typeName.
            Dim found As Type = Type.GetType(typeName & ", " & assemblyName, False)
            If found Is Nothing OrElse Not IsAdmitted(found) Then
                Throw New WorkFrameException("｢オブジェクト通信中に復元できない型 '" & typeName & "' を受信｣")
            End If
            Return found
        End Function

        Private Shared Function IsAdmitted(candidate As Type) As Boolean
            ' Arrays are judged by their element type, recursively, so Integer()() passes just as
            ' Integer does. Type.GetTypeCode gives an enum the code of its underlying type, so
            ' every enum also passes here.
            If candidate.IsArray Then Return IsAdmitted(candidate.GetElementType())
            If candidate Is GetType(Object) OrElse Type.GetTypeCode(candidate) <> TypeCode.Object Then Return True
            ' Any other type passes only if it is defined in this class's assembly, or in an
            ' assembly that references this one by simple name; the match uses the name alone.
            Dim frameworkName As String = GetType(FormLclCnt).Assembly.GetName().Name
            Return candidate.Assembly Is GetType(FormLclCnt).Assembly OrElse
                Array.Exists(candidate.Assembly.GetReferencedAssemblies(), Function(name) name.Name = frameworkName)
        End Function
    End Class

    ''' <summary>
    ''' Node of the flag queue: Value holds the flag and NextNode links to the next entry, with
    ''' Nothing at the tail.
    ''' </summary>
    Private Class BooleanList
        Friend NextNode As BooleanList = Nothing
        Friend Value As Boolean

        Friend Sub New(initialValue As Boolean)
            NextNode = Nothing
            Value = initialValue
        End Sub
    End Class

End Class
