' Relays a local form's requests to the central side and services the callbacks central sends back
' before its final answer. The entry points store their arguments in shared fields, set 館 where
' the code needs it, and call ToCentral with a request code. ToCentral serializes the request
' through 往, sends the bytes with the subclass's k7 and reads the reply code. Replies 92 to 96
' make the form run a dialog, popup, hook, screen send or value-status update locally, then answer
' with 82 to 86 over k7 again, looping until another code arrives. 痂 and 畧 write per-code
' payloads, 瘴 reads reply payloads into the same shared fields, and the entry points then return
' those fields.
Imports LansaTix.Controls

''' <summary>
''' Subclasses supply the k7 transport; the constructor takes the communication object and 橲 from
''' the parent form base.
''' </summary>
Public MustInherit Class FormLocal
    Inherits FormOnePiece

    ''' <summary>
    ''' Declared without a type, so it holds an Object; it is copied from the parent's
    ''' baseFB.baseComm and stays unset when no parent is passed.
    ''' </summary>
    Public baseComm

    ''' <summary>
    ''' These three are written only for request code 61, by 畧, after nv stores its arguments here.
    ''' </summary>
    Friend ss_Close_bkNm As String
    Friend ss_Close_csNm As String
    Friend ss_Close_Ky As String
    ''' <summary>
    ''' Starts at -1; 畧 writes it only when it is zero or more, and 瘴 refreshes it from a reply and
    ''' rejects negative values there.
    ''' </summary>
    Friend 橲 As Integer = -1

    ''' <summary>
    ''' Reply text for requests 63 and 61, read in ToCentral and returned by nu and nv.
    ''' </summary>
    Dim msgText As String

    ''' <summary>
    ''' Filled by 瘴 for reply 95 and passed to 睥 when ToCentral handles that reply.
    ''' </summary>
    Dim screenFlag As Boolean

    ''' <summary>
    ''' Set by 瘴 for reply 96: the bunch picks the update branch in ToCentral (2, 3, 12 or 13), and
    ''' the row goes to 鑞 or 鐔 for bunches 2 and 3.
    ''' </summary>
    Dim valueStatusBunch As Byte
    Dim valueStatusRow As Integer

    ''' <summary>
    ''' Set by 唹 so that the next 91 reply parsed by 瘴 also reads 埔; cleared when that happens.
    ''' </summary>
    Dim pendingUserErr As Boolean = False

    ''' <summary>
    ''' Transport: takes the whole serialized request or callback answer and returns the response
    ''' bytes; ToCentral calls it once per loop pass.
    ''' </summary>
    Protected MustOverride Function k7(ByVal 港 As Byte()) As Byte()

    ''' <summary>
    ''' 港 may be Nothing; then baseComm stays unset and 橲 keeps its -1 default.
    ''' </summary>
    Protected Sub New(ByVal 港 As FormBase, ByVal 項 As System.Windows.Forms.Form, ByVal 告 As System.ComponentModel.IContainer, ByVal 頃 As System.Windows.Forms.Control, ByVal 魂 As System.Windows.Forms.Control, ByVal 座 As System.Windows.Forms.VScrollBar, ByVal 災 As System.Windows.Forms.VScrollBar)
        MyBase.New(港, 項, 告, 頃, 魂, 座, 災)
        If 港 Is Nothing = False Then
            baseComm = 港.baseFB.baseComm
            橲 = 港.橲
        End If
    End Sub
    ''' <summary>
    ''' Sends one request and keeps exchanging messages until central answers with something other
    ''' than a callback code (92 to 96). Does nothing when Prohibited is set.
    ''' </summary>
    Private Sub ToCentral(ByVal 港 As Byte)
        If Me.Prohibited = True Then
            Exit Sub
        End If
        ' Saved so they can be put back after the loop; meanwhile Me is the current form base for
        ' the whole exchange.
        Dim SaveCurrentFormBaseId As Integer, SaveCurrentFormBase As FormBase
        SaveCurrentFormBaseId = baseFB.CurrentFormBaseId
        SaveCurrentFormBase = baseFB.CurrentFormBase
        baseFB.CurrentFormBaseId = Me.FormBaseId
        baseFB.CurrentFormBase = Me
        ' This method sets 哺 and 吽 while a local hook, dialog or popup runs inside the loop, so a
        ' request issued from such code is rejected here.
        If 哺 OrElse 吽 = True Then
            Throw New WorkFrameException("｢Local 処理中に Central 呼び出し (invokeCentral)｣")
        End If
        ' Cleared here and set again only by a 92 to 96 reply, which every callback branch below
        ' requires before answering.
        baseFB.CentralLeadResponse = False
        ' Codes 19 and above are sent as they are; lower codes get 館 added, so 听 sends 400 + 11 =
        ' 411, and np through 莟 sends 4600 + 13 = 4613.
        If 港 >= 19 Then
            baseFB.RequestResponseCode = 港
        Else
            baseFB.RequestResponseCode = 港 + 館
        End If
        ' When DOPL.君(ba, 44) returns "L", t1(False) runs before the request goes out; exceptions
        ' from it are passed to k1 with 145 and not rethrown here.
        If DOPL.君(Me.ba, 44) = "L"c Then
            Try
                nz(145)
                t1(False)
            Catch ee As System.Exception
                k1(145, ee)
            End Try
            慢(145)
        End If
        ' セリアライズ
        Dim ms As New System.IO.MemoryStream(1024)
        Dim sw As New System.IO.BinaryWriter(ms)
        往(港, sw)
        If Me.ShowTransferDataSize Then
            理("■■ 転送バイト数 (上り) : " & DOPL.冩(DOPL.拵(ms)))
        End If
        ' Closing the writer also closes ms, but MemoryStream.ToArray still returns the written
        ' bytes afterwards.
        sw.Close()
        Dim rc As Byte
        Dim br As System.IO.BinaryReader
        ' A pass sends the current buffer, reads one reply and, for callback codes 92 to 96,
        ' builds the answer in a new ms for the next pass.
        Do
            ' ソアリアライズ
            Dim received() As Byte
            received = k7(ms.ToArray())
            ms.Close()
            ' While 康 or 伍 holds, a reply moves 檮 from 1 to 2 with a nested request through
            ' 听(400), and from 2 to 3 with baseFB.呻(4500); at 3 nn() runs.
            If Me.康 OrElse _
                Me.伍 Then
                Select Case Me.檮
                    Case 1
                        Me.檮 = 2
                        听((400))
                    Case 2
                        Me.檮 = 3
                        baseFB.呻((4500))
                    Case 3
                        Me.nn()
                End Select
            End If

            Dim s As New System.IO.MemoryStream(received)
            br = New System.IO.BinaryReader(s)
            ' The reply code is read before any payload and also becomes the form base's current
            ' request/response code.
            rc = 芭(br)
            baseFB.RequestResponseCode = rc
            ' Codes 92 to 96 are callbacks and mark the response as central-led; 88, 89 and 90
            ' reset the mode through SetMode and 睥 before any payload is read.
            Select Case rc
                Case 92, 93, 94, 95, 96     ' セントラルリードリスポンス
                    baseFB.CentralLeadResponse = True
                Case 91
                    baseFB.CentralLeadResponse = False
                Case 90
                    baseFB.CentralLeadResponse = False
                    Me.SetMode(1)
                    睥(False, False, False)
                Case 89
                    baseFB.CentralLeadResponse = False
                    Me.SetMode(3)
                    睥(仗, False, True)
                Case 88
                    baseFB.CentralLeadResponse = False
                    Me.SetMode(4)
                    睥(仗, False, True)
                Case 99
                Case Else
                    Throw New WorkFrameException("58474,ToCentralToGetResponse") 'Central 側から逆制御されるメソッドコードが違う。
            End Select
            ' Same hook as before sending, now with t1(True) after a reply has arrived.
            If DOPL.君(Me.ba, 44) = "L"c Then
                Try
                    nz(145)
                    t1(True)
                Catch ee As System.Exception
                    k1(145, ee)
                End Try
                慢(145)
            End If
            ' For request 63 only a 91 reply is accepted and its payload is just the message; an
            ' empty message sets baseFB.醂.
            If 港 = 63 Then    '特殊ケース
                If rc <> 91 Then
                    Throw New WorkFrameException("58475,ToCentralToGetResponse") 'リスポンスコードが 91 でない
                End If
                msgText = 洒(br)    ' MsgText
                If msgText Is Nothing OrElse msgText.Length = 0 Then
                    baseFB.醂 = True
                End If
            ElseIf 港 = 61 AndAlso rc = 99 Then    '特殊ケース
                msgText = 洒(br)    ' MsgText
                baseFB.隨 = True
            Else


                ' General path: 99 reads nothing here, while 88 to 96 read a text; an empty text
                ' is the normal case, a non-empty one ends the form or reports a central
                ' exception.
                Select Case rc
                    Case 99
                    Case 88, 89, 90, 91, 92, 93, 94, 95, 96

                        baseFB.醂 = True
                        Dim ThrWrd As String = 洒(br) ' thrWord
                        If ThrWrd Is Nothing = False AndAlso ThrWrd.Length <> 0 Then
                            ' A text for which DOPL.馬 gives a positive result for "EmergencyExit"
                            ' ends processing: one integer is read, 燕 handles the rest, then nn()
                            ' runs after 呻(4500), with 61 skipping 呻 and codes other than 61 and
                            ' 63 calling 彎 first.
                            If DOPL.馬(ThrWrd, "EmergencyExit") > 0 Then
                                Dim InternalValueCount As Integer

                                InternalValueCount = 反(br) - 1
                                燕(rc, s, br)


                                Select Case 港
                                    Case 61
                                    Case 63
                                        baseFB.呻((4500))
                                    Case Else
                                        彎()
                                        baseFB.呻((4500))
                                End Select
                                Me.nn()
                            Else
                                ' Any other text is shown in ExceptionForm; a text starting with
                                ' "(" carries an error number in front.
                                Dim f As ExceptionForm
                                f = New ExceptionForm(Me)
                                If ThrWrd.StartsWith("(") Then
                                    Dim I As Integer
                                    Dim DlgRes As System.Windows.Forms.DialogResult
                                    Dim ErrNo As String = String.Empty

                                    ' ErrNo is cut from ThrWrd with DOPL.假 up to the position
                                    ' DOPL.馬 gives for ")", and ThrWrd keeps the rest; without
                                    ' that position ErrNo stays empty.
                                    I = DOPL.馬(ThrWrd, ")")
                                    If I > 0 Then
                                        ErrNo = DOPL.假(ThrWrd, 2, I - 2)
                                        ThrWrd = DOPL.假(ThrWrd, I + 1)
                                    End If
                                    削(f, "例外発生 - " & Me.MyTitle)
                                    讃(f.眺, "処置のされていない例外がセントラル側で発生しました。")
                                    讃(f.朕, ThrWrd)
                                    DlgRes = System.Windows.Forms.DialogResult.None
                                    ' 渚(5, ...) decides how the dialog is resolved: 0 shows it
                                    ' modally, 1 counts as OK and 2 as Abort without showing it.
                                    Select Case 渚(5, Nothing, ThrWrd)
                                        Case 0
                                            Me.ModalFlag = True
                                            DlgRes = f.ShowDialog(Me.myForm)
                                            Me.ModalFlag = False
                                        Case 1
                                            DlgRes = System.Windows.Forms.DialogResult.OK
                                        Case 2
                                            DlgRes = System.Windows.Forms.DialogResult.Abort
                                    End Select
                                    f.Dispose()
                                    f = Nothing
                                    ' Only Abort has an effect: unless ErrNo matches DOPL.冩(140)
                                    ' or DOPL.冩(35), the form is ended through 彎, 呻(4500) and
                                    ' nn().
                                    If DlgRes = System.Windows.Forms.DialogResult.Abort Then
                                        If ErrNo.Equals(DOPL.冩(140)) OrElse _
                                            ErrNo.Equals(DOPL.冩(35)) Then
                                            '何もしない
                                        Else
                                            彎()
                                            baseFB.呻((4500))
                                            Me.nn()
                                        End If
                                    End If
                                Else
                                    捻(f.喋, False)
                                    讃(f.知, "停止(&Q)")
                                    削(f, "")
                                    讃(f.眺, "セントラル側で異常状態が発生しました。調査のためにご連絡をお願いいたします。")
                                    讃(f.朕, ThrWrd)
                                    If 渚(3, Nothing, ThrWrd) = 0 Then
                                        Me.ModalFlag = True
                                        f.ShowDialog(Me.myForm)
                                        Me.ModalFlag = False
                                    End If
                                    f.Dispose()
                                    f = Nothing
                                    baseFB.呻((4500))
                                    Me.nn()
                                End If
                            End If
                        Else
                            ' An empty text in a reply to request 61 sets baseFB.郛.
                            If 港 = 61 Then '特殊ケース
                                baseFB.郛 = True
                            End If
                        End If
                    Case Else
                        Throw New WorkFrameException("58485,ToCentralToGetResponse")
                End Select

                Dim wc As Integer
                ' The reply names its target form base as the id plus one; only replies 88 to 96
                ' for this form pass, so a 99 reaching this point raises 58495.
                wc = 反(br) - 1     ' FormBaseId
                Select Case rc
                    Case 88, 89, 90, 91, 92, 93, 94, 95, 96
                        If wc <> Me.FormBaseId Then
                            Throw New WorkFrameException("58493,ToCentralToGetResponse") 'バック初回以降、対象となる Local クラスでない
                        End If
                    Case Else
                        Throw New WorkFrameException("58495,ToCentralToGetResponse") '予期しない defSwCode 84～96
                End Select


                燕(rc, s, br)

                ' Recompute the current row from Px: outside the body and extra-body areas De and
                ' the offsets are reset, inside them 卜 gets the row index, e.g. BodyPx 100, BodyV
                ' 20 and Px 145 give (145 - 100) \ 20 = 2; Px at or past PrpC leaves them
                ' unchanged.
                If Me.Px = -1 Then
                    Me.De = 0 : Me.De2 = -1 : Me.PxDe = 0 : Me.PxEDe = 0
                Else
                    If Me.Px < Me.BodyPx Then
                        Me.De = 0 : Me.De2 = -1 : Me.PxDe = 0 : Me.PxEDe = 0
                    ElseIf Me.Px < Me.EBodyPx Then
                        Me.卜((Me.Px - Me.BodyPx) \ Me.BodyV)
                    ElseIf Me.Px < Me.TailPx Then
                        Me.卜((Me.Px - Me.EBodyPx) \ Me.EBodyV)
                    ElseIf Me.Px < Me.PrpC Then
                        Me.De = 0 : Me.De2 = -1 : PxDe = 0 : PxEDe = 0
                    End If
                End If
                Qx = 有(Px)
            End If
            ' Closing br also closes s.
            br.Close()
            Dim brk As Boolean = False
            ' Callback codes run local work, set the answer code to rc minus 10 (82 to 86), check
            ' that the reply was central-led and write the answer into a fresh ms for the next
            ' pass; any other code ends the loop.
            Select Case rc
                Case 92 ' FormBase.speakStartDialog
                    ' ModalFlag and 吽 bracket the dialog, so a request from inside it throws at
                    ' the top of ToCentral; 凱 holds the result sent back with 82.
                    Me.ModalFlag = True
                    吽 = True
                    凱 = CInt(猾(Me.myForm, 轄, 確, 馨))
                    吽 = False
                    Me.ModalFlag = False
                    baseFB.RequestResponseCode = 82
                    If baseFB.CentralLeadResponse = False Then
                        Throw New WorkFrameException("58511,ToCentralToGetResponse") 'セントラル側でリプライ応答していない
                    End If
                    If DOPL.君(ba, 44) = "L"c Then
                        Try
                            nz(145)
                            t1(False)
                        Catch ee As System.Exception
                            k1(145, ee)
                        End Try
                        慢(145)
                    End If

                    ms = New System.IO.MemoryStream(1024)
                    sw = New System.IO.BinaryWriter(ms)
                    往(82, sw)
                    sw.Close()
                Case 93 ' FormBase.popup_Response
                    ' Same pattern as 92 with 嶂(駕); 貨 goes back with 83.
                    Me.ModalFlag = True
                    吽 = True
                    貨 = 嶂(駕)
                    吽 = False
                    Me.ModalFlag = False
                    baseFB.RequestResponseCode = 83
                    If baseFB.CentralLeadResponse = False Then
                        Throw New WorkFrameException("58512,ToCentralToGetResponse") 'セントラル側でリプライ応答していない
                    End If
                    If DOPL.君(ba, 44) = "L"c Then
                        Try
                            nz(145)
                            t1(False)
                        Catch ee As System.Exception
                            k1(145, ee)
                        End Try
                        慢(145)
                    End If
                    ms = New System.IO.MemoryStream(1024)
                    sw = New System.IO.BinaryWriter(ms)
                    往(83, sw)
                    sw.Close()
                Case 94 'FormLocal.hookFromCentral
                    ' 倍数を元の De の状態に戻す
                    Qx = 有(河)
                    ' Offsets follow the row count De, e.g. De 3 with BodyV 20 gives PxDe 60.
                    PxDe = BodyV * De ' 行数分移動
                    PxEDe = EBodyV * De ' 行数分移動
                    If Qx < 0 Then
                        If DOPL.君(Me.ba, 42) = "L"c Then
                            Try
                                nz(143)
                                哺 = True
                                億 = h6(何)
                                哺 = False

                            Catch ee As System.Exception
                                k1(143, ee)
                                億 = Nothing
                                哺 = False
                            End Try
                            命(143)
                        Else
                            Throw New WorkFrameException("｢存在しない画面フックメソッド Local の呼び出し (invokeLocal)｣")
                        End If
                    Else
                        Try
                            柚(38)
                            哺 = True
                            億 = jd(何)
                            哺 = False
                        Catch ee As System.Exception
                            k1(38, ee)
                            億 = Nothing
                            哺 = False
                        End Try
                        命(38)
                    End If
                    baseFB.RequestResponseCode = 84
                    If baseFB.CentralLeadResponse = False Then
                        Throw New WorkFrameException("58513,ToCentralToGetResponse") 'セントラル側でリプライ応答していない
                    End If
                    If DOPL.君(ba, 44) = "L"c Then
                        Try
                            nz(145)
                            t1(False)
                        Catch ee As System.Exception
                            k1(145, ee)
                        End Try
                        慢(145)
                    End If
                    ms = New System.IO.MemoryStream(1024)
                    sw = New System.IO.BinaryWriter(ms)
                    往(84, sw)
                    sw.Close()
                Case 95 'FormLocal.send_Screen
                    Qx = 有(Px)
                    PxDe = BodyV * De ' 行数分移動
                    PxEDe = EBodyV * De ' 行数分移動
                    睥(screenFlag, False, False)
                    baseFB.RequestResponseCode = 85
                    If baseFB.CentralLeadResponse = False Then
                        Throw New WorkFrameException("58514,ToCentralToGetResponse") 'セントラル側でリプライ応答していない
                    End If
                    If DOPL.君(ba, 44) = "L"c Then
                        Try
                            nz(145)
                            t1(False)
                        Catch ee As System.Exception
                            k1(145, ee)
                        End Try
                        慢(145)
                    End If
                    ms = New System.IO.MemoryStream(1024)
                    sw = New System.IO.BinaryWriter(ms)
                    往(85, sw)
                    sw.Close()
                Case 96 'FormLocal.recordValueStatus
                    ' 倍数を元の De の状態に戻す
                    Qx = 有(Px)
                    PxDe = BodyV * De ' 行数分移動
                    PxEDe = EBodyV * De ' 行数分移動
                    ' Bunches 2 and 3 update the single row valueStatusRow and reset
                    ' InitValStatus; 12 and 13 refresh the body or extra-body area as a whole,
                    ' with 枕 set during 釶 or 鉐; other values only get the 86 answer.
                    Select Case valueStatusBunch
                        Case 2
                            If Px < BodyPx AndAlso Px >= EBodyPx Then
                                'エラー
                                Throw New WorkFrameException("58496,ToCentralToGetResponse")
                            End If
                            鑞(valueStatusRow, 0)
                            InitValStatus = 0
                        Case 3
                            If Px < EBodyPx AndAlso Px >= TailPx Then
                                'エラー
                                Throw New WorkFrameException("58497,ToCentralToGetResponse")
                            End If
                            鐔(valueStatusRow, 0)
                            InitValStatus = 0
                        Case 12
                            鯲()
                            贖(BodyTx, EBodyTx)
                            胥(0, False)
                            枕 = True
                            釶(True, True)
                            枕 = False
                        Case 13
                            闌()
                            贖(EBodyTx, TailTx)
                            膂(0, False)
                            枕 = True
                            鉐(True, True)
                            枕 = False
                    End Select
                    baseFB.RequestResponseCode = 86
                    If baseFB.CentralLeadResponse = False Then
                        Throw New WorkFrameException("58515,ToCentralToGetResponse") 'セントラル側でリプライ応答していない
                    End If
                    If DOPL.君(ba, 44) = "L"c Then
                        Try
                            nz(145)
                            t1(False)
                        Catch ee As System.Exception
                            k1(145, ee)
                        End Try
                        慢(145)
                    End If
                    ms = New System.IO.MemoryStream(1024)
                    sw = New System.IO.BinaryWriter(ms)
                    往(86, sw)
                    sw.Close()
                Case Else
                    brk = True
            End Select
            If brk Then Exit Do
        Loop
        ' The current form base must still be this one after all nested calls; only then is the
        ' saved pair restored.
        If baseFB.CurrentFormBaseId <> FormBaseId Then
            Throw New WorkFrameException("58499,ToCentralToGetResponse")
        End If
        baseFB.CurrentFormBaseId = SaveCurrentFormBaseId
        baseFB.CurrentFormBase = SaveCurrentFormBase
    End Sub
    ''' <summary>
    ''' Sends request 63 with the three arguments in shared fields; 63 is 19 or more, so 館 is not
    ''' added to the code. Returns the reply message and sets 皰 when it is Nothing or empty.
    ''' </summary>
    Protected Function nu(ByVal 港 As String, ByVal 項 As Integer, ByVal 告 As String) As String
        館 = 300
        絈 = String.Empty
        硎 = 港
        琩 = 項
        澵 = 告
        ToCentral(63)
        If msgText Is Nothing OrElse msgText.Length = 0 Then
            皰 = True
        End If
        nu = msgText
    End Function
    ''' <summary>
    ''' Stores the three names that 畧 writes for request 61 and returns msgText, which only a 99
    ''' reply refreshes; 皰 is set when it is Nothing or empty.
    ''' </summary>
    Protected Function nv(ByVal 港 As String, ByVal 項 As String, ByVal 告 As String) As String
        館 = 300
        ss_Close_bkNm = 港
        ss_Close_csNm = 項
        Me.ss_Close_Ky = 告
        ToCentral(61)
        If msgText Is Nothing OrElse msgText.Length = 0 Then
            皰 = True
        End If
        Return msgText
    End Function
    ''' <summary>
    ''' Goes through 莟 with 館 4600, so WriteMethodCode writes 46 for code 13.
    ''' </summary>
    Protected Sub np(ByVal 港 As Integer)    '戻り値なし
        Me.莟(4600, CShort(港), 澂)
    End Sub
    ''' <summary>
    ''' Code 11 with 館 as given; WriteMethodCode requires 館 to be a multiple of 100.
    ''' </summary>
    Friend Overrides Sub 听(ByVal 港 As Short)
        館 = 港
        Me.ToCentral(11)
    End Sub
    ''' <summary>
    ''' Flags pendingUserErr so 瘴 reads 埔 from the 91 reply; returns 耄, which 瘴 fills only when its
    ''' result selector is 1.
    ''' </summary>
    Friend Overrides Function 唹(ByVal 港 As Short, ByVal 項 As Short, ByVal 告 As String) As Integer
        Me.pendingUserErr = True
        館 = 港
        鋻 = 項
        鄧 = 告
        Me.ToCentral(12)
        Return 耄
    End Function
    ''' <summary>
    ''' Request 16 writes the method code, then 隆, 晳 and 揵 in that order (see 痂).
    ''' </summary>
    Friend Overrides Function 堊(ByVal 港 As Short, ByVal 項 As Integer, ByVal 告 As Boolean, ByVal 頃 As Short) As Integer
        館 = 港
        隆 = 項
        晳 = 告
        揵 = 頃
        Me.ToCentral(16)
        Return 耄
    End Function
    Friend Overrides Function 莟(ByVal 港 As Short, ByVal 項 As Short, ByVal 告 As Boolean) As Integer
        館 = 港
        鋻 = 項
        鉑 = 告
        Me.ToCentral(13)
        Return 耄
    End Function
    Friend Overrides Function 菫(ByVal 港 As Short, ByVal 項 As Integer) As Integer
        館 = 港
        隆 = 項
        Me.ToCentral(17)
        Return 耄
    End Function
    Friend Overrides Sub 卅(ByVal 港 As Short, ByVal 項 As Boolean)
        館 = 港
        鉑 = 項
        Me.ToCentral(14)
    End Sub
    ''' <summary>
    ''' Sends the same code 14 as 卅; the two differ only in the 館 passed in.
    ''' </summary>
    Friend Overrides Sub 喟(ByVal 港 As Short, ByVal 項 As Boolean)
        館 = 港
        鉑 = 項
        Me.ToCentral(14)
    End Sub
    Friend Overrides Function 埀(ByVal 港 As Short, ByVal 項 As Short, ByVal 告 As Object) As Object
        館 = 港
        鋻 = 項
        諸 = 告
        Me.ToCentral(15)
        Return 繻
    End Function
    Friend Overrides Sub 厮(ByVal 港 As Short)
        館 = 港
        Me.ToCentral(64)
    End Sub
    Friend Overrides Sub 呻(ByVal 港 As Short)
        ' 逵 lets only the first call send request 62; this file never clears it.
        If Me.逵 = False Then
            Me.逵 = True
            館 = 港
            Me.ToCentral(62)
        End If
    End Sub

    ''' <summary>
    ''' Packs the two flags into 鋻: 港 adds 2 and 項 adds 1, so (True, False) sends 2 and (True, True)
    ''' sends 3.
    ''' </summary>
    Friend Overrides Sub 嗤(ByVal 港 As Boolean, ByVal 項 As Boolean)
        Dim n As Integer
        If 港 Then
            n = 2
        Else
            n = 0
        End If
        If 項 Then
            n = n + 1
        End If
        鋻 = CShort(n)
        Me.ToCentral(71)
    End Sub
    ''' <summary>
    ''' Codes 71 to 74 are 19 or above, so 館 is not added and 痂 writes no method code for them.
    ''' </summary>
    Friend Overrides Function 囂(ByVal 港 As Byte, ByVal 項 As Short, ByVal 告 As Boolean, ByVal 頃 As Short, ByVal 魂 As Integer) As Integer
        泚 = 港
        楨 = 項
        晳 = 告
        揵 = 頃
        彧 = 魂
        Me.ToCentral(72)
        Return 耄
    End Function
    Friend Overrides Function 墹(ByVal 港 As Boolean) As Integer
        鉑 = 港
        Me.ToCentral(73)
        Return 耄
    End Function
    Friend Overrides Function 圈(ByVal 港 As Byte, ByVal 項 As Short) As Integer
        泚 = 港
        楨 = 項
        Me.ToCentral(74)
        Return 耄
    End Function
    ''' <summary>
    ''' Returns 罧, which 瘴 sets when the result selector is 3.
    ''' </summary>
    Protected Function nw(ByVal 港 As String) As Boolean
        寘 = 港
        Me.ToCentral(66)
        Return 罧
    End Function
    ''' <summary>
    ''' Reads the payload of reply 港 from 項 into shared fields; 告 is the stream behind 項, checked
    ''' with DOPL.搦 and DOPL.撼 at the end.
    ''' </summary>
    Friend Overrides Sub 瘴(ByVal 港 As Byte, ByVal 項 As System.IO.BinaryReader, ByVal 告 As System.IO.MemoryStream)
        Select Case 港
            Case 88, 89, 90, 91
                聢 = CType(発(項) - 1, Short)   ' 呼出メソッドの特定
                Select Case 聢
                    Case 1   ' 戻り値あり
                        耄 = 駁(項)
                    Case 4   ' 戻り値あり
                        羮 = 淇(項)
                    Case 10  ' 戻り値あり
                        纜 = 洒(項)
                    Case 11
                        纜 = Nothing
                        'hook で戻り値を null が許されるメソッドについて
                    Case 3   ' 戻り値あり
                        罧 = 蹼(項)
                    Case 21
                        繻 = Nothing
                    Case 20
                        繻 = 仡(項)
                    Case -1
                    Case 0, 2, 5, 7, 8, 9, 12, 14, 15, 16, 17, 18, 19
                        Throw New WorkFrameException("72885,DeSerializePostHelper") ' 予期しない naiyou
                    Case Else
                        Throw New WorkFrameException("72885,DeSerializePostHelper") ' 予期しない naiyou
                End Select
            ' Arguments for the 92 dialog callback, consumed by 猾 in ToCentral.
            Case 92
                轄 = 洒(項)
                確 = 反(項)
                馨 = 洒(項)
            Case 93
                駕 = 洒(項)
            Case 94
                河 = 反(項) - 1
                何 = 仡(項)

            Case 95
                screenFlag = 蹼(項)
            Case 96
                valueStatusBunch = 芭(項)
                ' Unlike the other integers here, the row is kept without subtracting 1.
                valueStatusRow = 反(項)

            Case Else
                Throw New WorkFrameException("72887,DeSerializePostHelper") ' 予期しない methodCode
        End Select
        ' Extra value only for the first 91 reply after 唹.
        If Me.pendingUserErr = True AndAlso 港 = 91 Then
            Me.pendingUserErr = False
            埔 = 仡(項)
        End If

        萠 = 発(項)

        ' When DOPL.搦 and DOPL.撼 of the stream differ, one more value is read into 橲 and must not
        ' be negative; afterwards they must be equal, else 72889 is raised.
        If DOPL.搦(告) <> DOPL.撼(告) Then
            橲 = 渭(項)
            If 橲 < 0 Then
                Throw New WorkFrameException("72888,DeSerializePostHelper")
            End If
        End If
        If DOPL.搦(告) <> DOPL.撼(告) Then _
            Throw New WorkFrameException("72889,DeSerializePostHelper")
    End Sub
    ''' <summary>
    ''' Writes the trailing part of a request: the three close names for 61, otherwise the parent's
    ''' 橲 if not negative, else this form's, else nothing.
    ''' </summary>
    Friend Overrides Sub 畧(ByVal 港 As Byte, ByVal 項 As System.IO.BinaryWriter)
        If 港 = 61 Then
            Me.躱(項, ss_Close_bkNm)
            Me.躱(項, ss_Close_csNm)
            Me.躱(項, ss_Close_Ky)
        ElseIf Me.parentFB IsNot Nothing AndAlso Me.parentFB.橲 >= 0 Then
            Me.迯(項, Me.parentFB.橲)
        ElseIf 橲 >= 0 Then
            Me.迯(項, 橲)
        End If
    End Sub

    ''' <summary>
    ''' Writes the code-specific payload: 11 to 17, 62 and 64 start with the method code from 館, 82
    ''' to 86 answer callbacks and start with 康 OrElse 伍, 61 and 63 write nothing here, and any
    ''' unlisted code throws 76897.
    ''' </summary>
    Friend Overrides Sub 痂(ByVal 港 As Byte, ByVal 項 As System.IO.BinaryWriter)
        Select Case 港
            Case 61
            Case 63
            Case 62
                Me.WriteMethodCode(項)
            Case 64
                Me.WriteMethodCode(項)
            Case 11
                Me.WriteMethodCode(項)
            Case 12
                Me.WriteMethodCode(項)
                Me.鈍(項, 鋻)
                If 鄧 Is Nothing Then
                    Me.躱(項, String.Empty)
                Else
                    Me.躱(項, 鄧)
                End If
            Case 16
                Me.WriteMethodCode(項)
                Me.庇(項, 隆)
                Me.熱(項, 晳)
                Me.鈍(項, 揵)
            Case 13
                Me.WriteMethodCode(項)
                Me.鈍(項, 鋻)
                Me.熱(項, 鉑)
            Case 17
                Me.WriteMethodCode(項)
                Me.庇(項, 隆)
            Case 14
                Me.WriteMethodCode(項)
                Me.熱(項, 鉑)
            Case 15
                Me.WriteMethodCode(項)
                Me.鈍(項, 鋻)
                Me.偰(項, 諸)
            Case 71
                Me.鈍(項, 鋻)
            Case 72
                Me.脳(項, 泚)
                Me.鈍(項, 楨)
                Me.熱(項, 晳)
                Me.鈍(項, 揵)
                Me.筆(項, 彧)
            Case 73
                Me.熱(項, 鉑)
            Case 74
                Me.脳(項, 泚)
                Me.鈍(項, 楨)
                Me.熱(項, 晳)
                Me.鈍(項, 揵)
                ' Trace output only when FormLclCnt.匇 is set; it does not change what is written.
                If FormLclCnt.匇 Then
                    DOPL.斟("  recalcingBunch=" & DOPL.冩(CInt(泚)))
                End If
                If FormLclCnt.匇 Then
                    DOPL.斟("  *(lineno)=" & DOPL.冩(CInt(楨)))
                End If
            Case 66
                Me.躱(項, 寘)
            Case 82
                Me.熱(項, 康 OrElse 伍)
                Me.筆(項, 凱)
            Case 83
                Me.熱(項, 康 OrElse 伍)
                Me.熱(項, 貨)
            Case 84
                Me.熱(項, 康 OrElse 伍)
                Me.偰(項, 億)
            Case 85
                Me.熱(項, 康 OrElse 伍)
            Case 86
                Me.熱(項, 康 OrElse 伍)
            Case 18, 20, 21, 22, 23, 24, 25, 26, 27, _
                 28, 29, 30, 31, 32, 33, 34, 35, 36, 37, _
                 38, 39, 40, 41, 42, 43, 44, 45, 46, 47, _
                 48, 49, 50, 51, 52, 53, 54, 55, 56, 57, _
                 58, 59, 60, 65, 67, 69, 70, 75, _
                 77, 78, 79, 80, 81
                Throw New WorkFrameException("76897,SerializePostHelper")
            Case Else
                Throw New WorkFrameException("76897,SerializePostHelper")
        End Select
    End Sub
    ''' <summary>
    ''' 館 must be a multiple of 100 and is written divided by 100, e.g. 400 gives 4 while 4650
    ''' throws 71810.
    ''' </summary>
    Private Sub WriteMethodCode(ByVal 港 As System.IO.BinaryWriter)
        If Me.館 Mod 100 <> 0 Then
            Throw New WorkFrameException("71810,WriteMethodCode")
        End If
        Me.被(港, CShort(Me.館 \ 100))
    End Sub
End Class
