' Keeps fixed-length text files as in-memory tables sorted by key, with one simple transaction
' that covers every connected table. Connect reads a file line by line, checks each line's width
' and that keys strictly rise, and builds a doubly linked list of rows. The Select, Read, Insert,
' Update and Delete methods walk that list, passing each row through the shared Record buffer so
' that the subclass's GetUniqueKey, Serialize and DeSerialize can read or fill its own fields.
' TranStart must come before any change; TranCommit rewrites only the changed files, and TranAbort
' reloads them. The subclasses only define field widths, positions and keys.
Imports System.IO
Imports LansaTix.WorkFrame
Imports Jutyu.SyveTec.DBMS

Namespace SyveTec.DBMS
    ''' <summary>固定長テキストファイルを表として扱う基底クラス</summary>
    Public MustInherit Class TextDBMS
        ''' <summary>
        ''' Working buffer shared by Serialize, DeSerialize and GetUniqueKey. The search and change
        ''' methods overwrite it with each row they examine, so after a call it holds whichever row
        ''' the scan stopped on.
        ''' </summary>
        Protected Record As String
        Private RecordLength As Integer
        ''' <summary>
        ''' One-based position of the row last found by a Select method; ReadSequential does not
        ''' update it.
        ''' </summary>
        Public RecordNumber As Integer
        Private Filename As String
        Private ConnectedFlag As Boolean
        Private ReadWriteFlag As Boolean
        ''' <summary>
        ''' Position for ReadSequential; Nothing means the next read starts at the first row.
        ''' </summary>
        Private Cursor As RowData
        Private TranMode As Boolean
        ''' <summary>
        ''' Link in the shared list of connected tables headed by ConnectedReadWriteFirst; Connect
        ''' puts the newest table at the head.
        ''' </summary>
        Private nextTable As TextDBMS
        Private Shared ExceptionOfFileOpen As Exception
        Private RowFirst As RowData
        Private RowLast As RowData
        ''' <summary>
        ''' Row count, kept in step by AppendRowHelper, InsertPrevRowHelper, DeleteRowHelper and
        ''' ClearRow. SelectLast and SelectPrev use it as the last row's position.
        ''' </summary>
        Public RecordCount As Integer

        ''' <summary>表形式データをレコード文字列に変換する</summary>
        Protected MustOverride Sub Serialize()
        ''' <summary>レコード文字列を表形式データに変換する</summary>
        Protected MustOverride Sub DeSerialize()
        ''' <summary>レコードのユニークキーを取得する</summary>
        Public MustOverride Function GetUniqueKey() As String

        ''' <summary>
        ''' These members are Shared, so one transaction state, one list of connected tables and one
        ''' encoding serve every table subclass in the process.
        ''' </summary>
        Private Shared TranStarted As Boolean = False
        Private Shared ConnectedReadWriteFirst As TextDBMS = Nothing
        ''' <summary>
        ''' Code page 932 is used for both reading and writing, so files are written back in the
        ''' encoding they were read in; the reader may still switch encodings when it finds a byte
        ''' order mark.
        ''' </summary>
        Private Shared Encoding As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
        Private Shared OpenedInputFileFirst As OpenedInputFile = Nothing
        Private Shared OpenedOutputFileFirst As OpenedOutputFile = Nothing

        ''' <summary>コンストラクタ:</summary>
        Public Sub New(ByVal pm_Filename As String, ByVal pm_RecordLength As Integer)
            Filename = pm_Filename
            RecordLength = pm_RecordLength
        End Sub

        Public Overridable Function GetBodyDetailCount() As Integer
            Return 0
        End Function

        Public Overridable Function GetEBodyDetailCount() As Integer
            Return 0
        End Function

        ''' <summary>ファイルを読み込んで表に接続する</summary>
        Public Function Connect() As Integer
            ' Connecting twice would insert the same table into the shared list twice, so it is
            ' refused.
            If ConnectedFlag Then Throw New WorkFrameException("｢重複コネクト (Connect)｣")
            ConnectedFlag = True
            ReadWriteFlag = False
            nextTable = ConnectedReadWriteFirst
            ' Only tables already in this list when TranStart runs get TranMode; a table connected
            ' later stays unable to change data until the next TranStart.
            ConnectedReadWriteFirst = Me
            ' Returns 1 when the file cannot be opened. The table is still marked connected, with
            ' an empty row list, because ConnectHelper clears rows before opening.
            Return ConnectHelper()
        End Function

        ''' <summary>表の接続を解除する</summary>
        Public Sub Disconnect()
            If ConnectedFlag Then
                Dim wk_Table As TextDBMS
                ' Unlinks this table from the singly linked list: either move the head, or walk
                ' from the head to the table just before this one. The walk ends because a
                ' connected table is always in the list.
                If ConnectedReadWriteFirst Is Me Then
                    ConnectedReadWriteFirst = nextTable
                Else
                    wk_Table = ConnectedReadWriteFirst
                    Do While wk_Table.nextTable IsNot Me
                        wk_Table = wk_Table.nextTable
                    Loop
                    wk_Table.nextTable = nextTable
                End If
                ClearRow()
                ReadWriteFlag = False
                ConnectedFlag = False
            Else
                Throw New WorkFrameException("｢未コネクト (Disconnect)｣")
            End If
        End Sub

        Public Sub SetCursorForAllRecords()
            Cursor = Nothing
        End Sub

        ''' <summary>
        ''' Returns 0 and loads the next row into the fields, or -1 when the table is empty or the
        ''' cursor already sits on the last row. Call SetCursorForAllRecords to start again from the
        ''' first row.
        ''' </summary>
        Public Function ReadSequential() As Integer
            If Cursor Is Nothing Then
                If RowFirst Is Nothing Then Return -1
                Cursor = RowFirst
            Else
                If Cursor Is RowLast OrElse Cursor.nextRow Is Nothing Then Return -1
                Cursor = Cursor.nextRow
            End If
            Record = Cursor.RowElements
            DeSerialize()
            Return 0
        End Function

        ''' <summary>
        ''' Linear scan for an exact key. Returns 0 with the fields loaded and RecordNumber set, 100
        ''' for an empty table, and 101 when no key matches.
        ''' </summary>
        Public Function SelectEqual(ByVal pm_KeyString As String) As Integer
            Dim wk_Number As Integer
            Dim wk_Row As RowData
            If RowFirst Is Nothing Then
                Return 100
            Else
                wk_Row = RowFirst
                wk_Number = 0
                Do While wk_Row IsNot Nothing
                    wk_Number += 1
                    Record = wk_Row.RowElements
                    If GetUniqueKey() = pm_KeyString Then
                        DeSerialize()
                        RecordNumber = wk_Number
                        Return 0
                    End If
                    wk_Row = wk_Row.nextRow
                Loop
                Return 101
            End If
        End Function

        ''' <summary>
        ''' Rows are kept in ascending key order, so the first row whose key compares greater is the
        ''' nearest following key. Example: keys A001 and A003 with argument A002 give A003,
        ''' RecordNumber 2. Returns 102 when no key is greater.
        ''' </summary>
        Public Function SelectNext(ByVal pm_KeyString As String) As Integer
            Dim wk_Number As Integer
            Dim wk_Row As RowData
            If RowFirst Is Nothing Then
                Return 100
            Else
                wk_Row = RowFirst
                wk_Number = 0
                Do While wk_Row IsNot Nothing
                    wk_Number += 1
                    Record = wk_Row.RowElements
                    ' String.CompareTo compares with the current culture, the same comparison
                    ' ConnectHelper used to check the file's order.
                    If GetUniqueKey().CompareTo(pm_KeyString) > 0 Then
                        DeSerialize()
                        RecordNumber = wk_Number
                        Return 0
                    End If
                    wk_Row = wk_Row.nextRow
                Loop
                Return 102
            End If
        End Function

        ''' <summary>
        ''' Scans backward from the last row for the nearest key that compares smaller, counting
        ''' positions down from RecordCount. Returns 103 when none exists.
        ''' </summary>
        Public Function SelectPrev(ByVal pm_KeyString As String) As Integer
            Dim wk_Number As Integer
            Dim wk_Row As RowData
            If RowLast Is Nothing Then
                Return 100
            Else
                wk_Row = RowLast
                wk_Number = RecordCount
                Do While wk_Row IsNot Nothing
                    Record = wk_Row.RowElements
                    If GetUniqueKey().CompareTo(pm_KeyString) < 0 Then
                        DeSerialize()
                        RecordNumber = wk_Number
                        Return 0
                    End If
                    wk_Number -= 1
                    wk_Row = wk_Row.prevRow
                Loop
                Return 103
            End If
        End Function

        ''' <summary>
        ''' Returns 100 for an empty table; otherwise it loads the first row and sets RecordNumber
        ''' to 1.
        ''' </summary>
        Public Function SelectFirst() As Integer
            If RowFirst Is Nothing Then
                Return 100
            Else
                Record = RowFirst.RowElements
                DeSerialize()
                RecordNumber = 1
                Return 0
            End If
        End Function

        Public Function SelectLast() As Integer
            If RowLast Is Nothing Then
                Return 100
            Else
                Record = RowLast.RowElements
                DeSerialize()
                RecordNumber = RecordCount
                Return 0
            End If
        End Function

        ''' <summary>
        ''' Serialize pads the fields and builds Record, and the new row is created from that Record
        ''' before the scan overwrites it. Returns 112 on a duplicate key. Otherwise it inserts
        ''' before the first greater key, or appends at the end, which keeps the list sorted. Throws
        ''' if TranStart has not given this table TranMode.
        ''' </summary>
        Public Function InsertRecord() As Integer
            Dim wk_Key As String
            Dim wk_NewRow, wk_Row As RowData
            If TranMode Then
                Serialize()
                wk_NewRow = New RowData(Record)
                wk_Key = GetUniqueKey()
                wk_Row = RowFirst
                Do While wk_Row IsNot Nothing
                    Record = wk_Row.RowElements
                    ' The equality test must come before the greater-than test, or a duplicate key
                    ' would be inserted beside its twin.
                    If GetUniqueKey() = wk_Key Then Return 112
                    If GetUniqueKey().CompareTo(wk_Key) > 0 Then
                        InsertPrevRowHelper(wk_Row, wk_NewRow)
                        ' ReadWriteFlag marks the table as changed, so TranCommit writes it or
                        ' TranAbort reloads it.
                        ReadWriteFlag = True
                        Return 0
                    End If
                    wk_Row = wk_Row.nextRow
                Loop
                AppendRowHelper(wk_NewRow)
                ReadWriteFlag = True
                Return 0
            Else
                Throw New WorkFrameException("｢まだ TranStart が呼び出されていないか、ReadOnly として Connect されている (InsertRecord)｣")
            End If
        End Function

        ''' <summary>
        ''' Replaces the row whose key equals pm_KeyString with the current fields. Returns 111 when
        ''' the fields' own key differs from pm_KeyString, which prevents an update from moving a
        ''' row to another key and breaking the sort order. Returns 100 for an empty table and 101
        ''' for a missing key.
        ''' </summary>
        Public Function UpdateRecord(ByVal pm_KeyString As String) As Integer
            If TranMode Then
                Dim wk_Row As RowData
                If RowFirst Is Nothing Then
                    Return 100
                Else
                    wk_Row = RowFirst
                    Serialize()
                    ' Serialize runs here so that GetUniqueKey reads the key from the padded
                    ' fields, not from whatever row Record last held.
                    If Not GetUniqueKey().Equals(pm_KeyString) Then
                        Return 111
                    Else
                        Do While wk_Row IsNot Nothing
                            Record = wk_Row.RowElements
                            If GetUniqueKey() = pm_KeyString Then
                                ' The scan replaced Record with the stored row, so Serialize
                                ' rebuilds Record from the fields, which still hold the new
                                ' values, before storing it.
                                Serialize()
                                wk_Row.RowElements = Record
                                ReadWriteFlag = True
                                Return 0
                            End If
                            wk_Row = wk_Row.nextRow
                        Loop
                        Return 101
                    End If
                End If
            Else
                Throw New WorkFrameException("｢まだ TranStart が呼び出されていないか、ReadOnly として Connect されている (UpdateRecord)｣")
            End If
        End Function

        ''' <summary>
        ''' Unlinks the row with the matching key. Returns 0, or 100 for an empty table and 101 when
        ''' the key is not found. Only the key is needed; the fields are not read.
        ''' </summary>
        Public Function DeleteRecord(ByVal pm_KeyString As String) As Integer
            If TranMode Then
                Dim wk_Row As RowData
                If RowFirst Is Nothing Then
                    Return 100
                Else
                    wk_Row = RowFirst
                    Do While wk_Row IsNot Nothing
                        Record = wk_Row.RowElements
                        If GetUniqueKey() = pm_KeyString Then
                            DeleteRowHelper(wk_Row)
                            ReadWriteFlag = True
                            Return 0
                        End If
                        wk_Row = wk_Row.nextRow
                    Loop
                    Return 101
                End If
            Else
                Throw New WorkFrameException("｢まだ TranStart が呼び出されていないか、ReadOnly として Connect されている (DeleteRecord)｣")
            End If
        End Function

        ''' <summary>トランザクションを開始する</summary>
        Public Shared Sub TranStart()
            ' Gives TranMode to every table connected at this moment. Calling it twice without a
            ' commit or abort in between throws.
            Dim wk_Table As TextDBMS
            If TranStarted Then Throw New WorkFrameException("｢すでに TranStart が呼び出されている (TranStart)｣")
            wk_Table = ConnectedReadWriteFirst
            Do While wk_Table IsNot Nothing
                wk_Table.TranMode = True
                wk_Table = wk_Table.nextTable
            Loop
            TranStarted = True
        End Sub

        ''' <summary>変更された表をファイルに書き出す</summary>
        Public Shared Sub TranCommit()
            Dim wk_Table As TextDBMS
            If TranStarted Then
                wk_Table = ConnectedReadWriteFirst
                Do While wk_Table IsNot Nothing
                    ' Only tables changed since TranStart are rewritten. Every table leaves
                    ' TranMode.
                    wk_Table.TranMode = False
                    ' Each changed table's file is rewritten with FileMode.Create, so the file
                    ' becomes an exact copy of the row list. If a file cannot be opened, the
                    ' exception leaves the later tables unvisited and TranStarted still True.
                    If wk_Table.ReadWriteFlag Then
                        wk_Table.ReadWriteFlag = False
                        If wk_Table.CommitHelper() <> 0 Then Throw New WorkFrameException("｢データの一貫性が損なわれた (TranCommit)｣")
                    End If
                    wk_Table = wk_Table.nextTable
                Loop
                TranStarted = False
            Else
                Throw New WorkFrameException("｢まだ TranStart が呼び出されていない (TranCommit)｣")
            End If
        End Sub

        ''' <summary>変更された表をファイルから読み直す</summary>
        Public Shared Sub TranAbort()
            Dim wk_Table As TextDBMS
            If TranStarted Then
                wk_Table = ConnectedReadWriteFirst
                Do While wk_Table IsNot Nothing
                    wk_Table.TranMode = False
                    If wk_Table.ReadWriteFlag Then
                        wk_Table.ReadWriteFlag = False
                        ' Discards the changes by reloading the file through ConnectHelper. Tables
                        ' left unchanged keep their rows in memory.
                        If wk_Table.ConnectHelper() <> 0 Then Throw New WorkFrameException("｢データの一貫性が損なわれた (TranAbort)｣")
                    End If
                    wk_Table = wk_Table.nextTable
                Loop
                TranStarted = False
            Else
                Throw New WorkFrameException("｢まだ TranStart が呼び出されていない (TranAbort)｣")
            End If
        End Sub

        ''' <summary>指定の桁数に右詰めする</summary>
        Public Shared Function AlignRight(ByVal pm_String As String, ByVal pm_Length As Integer) As String
            ' Prefixing pm_Length spaces makes the string at least pm_Length long before
            ' FormSuper.RightWid cuts it. A Nothing field joins as an empty string in VB
            ' concatenation, so it becomes pure padding.
            Return FormSuper.RightWid(Space(pm_Length) & pm_String, pm_Length)
        End Function

        ''' <summary>指定の桁数に左詰めする</summary>
        Public Shared Function AlignLeft(ByVal pm_String As String, ByVal pm_Length As Integer) As String
            ' Left-aligned counterpart: spaces are appended, then FormSuper.LeftWid cuts the
            ' result to pm_Length.
            Return FormSuper.LeftWid(pm_String & Space(pm_Length), pm_Length)
        End Function

        ''' <summary>
        ''' Rebuilds the row list from the file. Each line must have the width RecordLength as
        ''' measured by FormSuper.LenWid, and its key must be strictly greater than the previous
        ''' key. Any violation closes the file and throws, which leaves the rows read so far in
        ''' memory. Returns 1 if the file cannot be opened.
        ''' </summary>
        Private Function ConnectHelper() As Integer
            ClearRow()
            Dim wk_File As OpenedInputFile = FileInputOpen(Filename, FileMode.Open)
            Dim wk_PrevKey, wk_Key As String
            Dim wk_Row As RowData
            If wk_File Is Nothing Then
                Return 1
            Else
                wk_PrevKey = Nothing
                ' EOF and LineInput must be used together; LineInput alone cannot tell when the
                ' buffered text runs out.
                Do While Not EOF(wk_File)
                    Record = LineInput(wk_File)
                    If FormSuper.LenWid(Record) <> RecordLength Then
                        FileInputClose(wk_File)
                        Throw New WorkFrameException("｢データのレコード長に関する誤り (ConnectHelper)｣")
                    End If
                    wk_Key = GetUniqueKey()
                    If wk_PrevKey IsNot Nothing Then
                        If wk_Key.Equals(wk_PrevKey) Then
                            FileInputClose(wk_File)
                            Throw New WorkFrameException("｢データのユニークキーの値が重複 (ConnectHelper)｣")
                        End If
                        If wk_Key.CompareTo(wk_PrevKey) < 0 Then
                            FileInputClose(wk_File)
                            Throw New WorkFrameException("｢データがキーの順にソートされていない (ConnectHelper)｣")
                        End If
                    End If
                    wk_PrevKey = wk_Key
                    wk_Row = New RowData(Record)
                    AppendRowHelper(wk_Row)
                Loop
                FileInputClose(wk_File)
                Return 0
            End If
        End Function

        ''' <summary>
        ''' Writes every row, one per line, through StreamWriter.WriteLine. Returns -1 when the file
        ''' cannot be opened for writing.
        ''' </summary>
        Private Function CommitHelper() As Integer
            Dim wk_File As OpenedOutputFile = FileOutputOpen(Filename, FileMode.Create)
            Dim wk_Row As RowData
            If wk_File Is Nothing Then
                Return -1
            Else
                wk_Row = RowFirst
                Do While wk_Row IsNot Nothing
                    Record = wk_Row.RowElements
                    PrintLine(wk_File, Record)
                    wk_Row = wk_Row.nextRow
                Loop
                FileOutputClose(wk_File)
                Return 0
            End If
        End Function

        Private Shared Function FileInputOpen(ByVal pm_FileName As String, ByVal pm_FileMode As FileMode) As OpenedInputFile
            Dim wk_Result As OpenedInputFile
            Dim wk_File As New OpenedInputFile(pm_FileName, pm_FileMode)
            Try
                ' FileShare.Read lets other readers open the file but not writers while it is
                ' loading. An open failure is caught and stored in ExceptionOfFileOpen, and the
                ' caller receives Nothing, which it turns into a return code.
                wk_File.OpenedStream = File.Open(pm_FileName, pm_FileMode, FileAccess.Read, FileShare.Read)
                wk_File.OpenedStreamReader = New StreamReader(wk_File.OpenedStream, Encoding, True)
                ' Each open file is pushed onto a shared singly linked list; FileInputClose
                ' unlinks it.
                wk_File.nextMyObj = OpenedInputFileFirst
                OpenedInputFileFirst = wk_File
                wk_Result = wk_File
            Catch ex As Exception
                ExceptionOfFileOpen = ex
                wk_Result = Nothing
            End Try
            Return wk_Result
        End Function

        ''' <summary>
        ''' Convenience overloads that fill in FileMode.Create and the class encoding.
        ''' </summary>
        Private Shared Function FileOutputOpen(ByVal pm_FileName As String) As OpenedOutputFile
            Return FileOutputOpen(pm_FileName, FileMode.Create, Encoding)
        End Function

        Private Shared Function FileOutputOpen(ByVal pm_FileName As String, ByVal pm_FileMode As FileMode) As OpenedOutputFile
            Return FileOutputOpen(pm_FileName, pm_FileMode, Encoding)
        End Function

        Private Shared Function FileOutputOpen(ByVal pm_FileName As String, ByVal pm_FileMode As FileMode, ByVal pm_Encoding As System.Text.Encoding) As OpenedOutputFile
            Dim wk_Result As OpenedOutputFile
            Dim wk_File As New OpenedOutputFile(pm_FileName, pm_FileMode)
            Try
                wk_File.OpenedStream = File.Open(pm_FileName, pm_FileMode, FileAccess.Write, FileShare.Write)
                If pm_FileMode.Equals(FileMode.Append) Then
                    wk_File.OpenedStreamWriter = New StreamWriter(wk_File.OpenedStream, pm_Encoding)
                Else
                    wk_File.OpenedStreamWriter = New StreamWriter(wk_File.OpenedStream, pm_Encoding)
                End If
                wk_File.nextMyObj = OpenedOutputFileFirst
                OpenedOutputFileFirst = wk_File
                wk_Result = wk_File
            Catch ex As Exception
                ExceptionOfFileOpen = ex
                wk_Result = Nothing
            End Try
            Return wk_Result
        End Function

        ''' <summary>
        ''' Closes the reader before its stream, then unlinks the entry from the shared list by
        ''' moving the head or walking to the entry just before it.
        ''' </summary>
        Private Shared Sub FileInputClose(ByVal pm_OpenedInputFile As OpenedInputFile)
            pm_OpenedInputFile.OpenedStreamReader.Close()
            pm_OpenedInputFile.OpenedStream.Close()
            Dim wk_File As OpenedInputFile
            If OpenedInputFileFirst Is pm_OpenedInputFile Then
                OpenedInputFileFirst = pm_OpenedInputFile.nextMyObj
            Else
                wk_File = OpenedInputFileFirst
                Do While wk_File.nextMyObj IsNot pm_OpenedInputFile
                    wk_File = wk_File.nextMyObj
                Loop
                wk_File.nextMyObj = pm_OpenedInputFile.nextMyObj
            End If
        End Sub

        Private Shared Sub FileOutputClose(ByVal pm_OpenedOutputFile As OpenedOutputFile)
            pm_OpenedOutputFile.OpenedStreamWriter.Close()
            pm_OpenedOutputFile.OpenedStream.Close()
            Dim wk_File As OpenedOutputFile
            If OpenedOutputFileFirst Is pm_OpenedOutputFile Then
                OpenedOutputFileFirst = pm_OpenedOutputFile.nextMyObj
            Else
                wk_File = OpenedOutputFileFirst
                Do While wk_File.nextMyObj IsNot pm_OpenedOutputFile
                    wk_File = wk_File.nextMyObj
                Loop
                wk_File.nextMyObj = pm_OpenedOutputFile.nextMyObj
            End If
        End Sub

        ''' <summary>
        ''' An empty file, or one with no stream, is at end at once. While the reader has not yet
        ''' consumed the whole stream, OpenedStreamLastLines is Nothing and reading goes on. After
        ''' that, the end is reached once the leftover text is used up.
        ''' </summary>
        Private Shared Function EOF(ByVal pm_OpenedInputFile As OpenedInputFile) As Boolean
            If pm_OpenedInputFile.OpenedStream Is Nothing OrElse pm_OpenedInputFile.OpenedStream.Length = 0 Then
                Return True
            Else
                If pm_OpenedInputFile.OpenedStreamLastLines Is Nothing Then
                    Return False
                Else
                    If pm_OpenedInputFile.OpenedStreamLastLines.Length > 0 Then
                        Return False
                    Else
                        Return True
                    End If
                End If
            End If
        End Function

        ''' <summary>
        ''' StreamReader fills its buffer ahead, so the stream's Position reaches Length before
        ''' every line has been returned. At that moment the remaining buffered text is taken with
        ''' ReadToEnd, one trailing line break is removed so that no empty record follows, and later
        ''' calls split that text by hand.
        ''' </summary>
        Private Shared Function LineInput(ByVal pm_OpenedInputFile As OpenedInputFile) As String
            Dim wk_Line, wk_Rest, wk_Lines As String
            Dim wk_CrLf, wk_Lf As Integer
            If pm_OpenedInputFile.OpenedStreamLastLines Is Nothing Then
                wk_Line = pm_OpenedInputFile.OpenedStreamReader.ReadLine()
                If pm_OpenedInputFile.OpenedStream.Position >= pm_OpenedInputFile.OpenedStream.Length Then
                    wk_Rest = pm_OpenedInputFile.OpenedStreamReader.ReadToEnd()
                    If wk_Rest.EndsWith(vbCrLf) Then
                        ' Example: a small file holding A, B and C, each ending in CrLf. The first
                        ' call returns A and stores "B" CrLf "C". The next call finds CrLf at 2
                        ' and Lf at 3, stores "C" and returns B. The call after that finds no Lf,
                        ' stores an empty string and returns C, so EOF becomes True.
                        pm_OpenedInputFile.OpenedStreamLastLines = Left(wk_Rest, wk_Rest.Length - 2)
                    Else
                        If wk_Rest.EndsWith(vbLf) Then
                            pm_OpenedInputFile.OpenedStreamLastLines = Left(wk_Rest, wk_Rest.Length - 1)
                        Else
                            pm_OpenedInputFile.OpenedStreamLastLines = wk_Rest
                        End If
                    End If
                End If
                Return wk_Line
            Else
                If pm_OpenedInputFile.OpenedStreamLastLines.Length > 0 Then
                    wk_Lines = pm_OpenedInputFile.OpenedStreamLastLines
                    wk_CrLf = InStr(wk_Lines, vbCrLf, CompareMethod.Binary)
                    wk_Lf = InStr(wk_Lines, vbLf, CompareMethod.Binary)
                    ' InStr finds the Lf that belongs to a CrLf one position after it. So CrLf
                    ' comes first only when it is the earlier break; a lone Lf earlier in the text
                    ' makes wk_Lf smaller and takes the Lf branch.
                    If wk_CrLf > 0 AndAlso wk_CrLf < wk_Lf Then
                        pm_OpenedInputFile.OpenedStreamLastLines = Mid(wk_Lines, wk_CrLf + 2)
                        Return Left(wk_Lines, wk_CrLf - 1)
                    Else
                        If wk_Lf > 0 Then
                            pm_OpenedInputFile.OpenedStreamLastLines = Mid(wk_Lines, wk_Lf + 1)
                            Return Left(wk_Lines, wk_Lf - 1)
                        Else
                            pm_OpenedInputFile.OpenedStreamLastLines = String.Empty
                            Return wk_Lines
                        End If
                    End If
                Else
                    ' Reached only when a caller reads past the end without checking EOF.
                    Throw New WorkFrameException("｢あり得ない状態 (LineInput)｣")
                End If
            End If
        End Function

        Private Shared Sub PrintLine(ByVal pm_OpenedOutputFile As OpenedOutputFile, ByVal pm_String As String)
            pm_OpenedOutputFile.OpenedStreamWriter.WriteLine(pm_String)
        End Sub

        ''' <summary>
        ''' Empties the row list and count. This is used before reloading and on Disconnect.
        ''' </summary>
        Private Sub ClearRow()
            RowFirst = Nothing
            RowLast = Nothing
            RecordCount = 0
        End Sub

        ''' <summary>
        ''' Appends at the tail. On the first row RowFirst and RowLast become the same node.
        ''' </summary>
        Private Sub AppendRowHelper(ByVal pm_row As RowData)
            If RowFirst Is Nothing Then
                RowFirst = pm_row
            Else
                pm_row.prevRow = RowLast
                RowLast.nextRow = pm_row
            End If
            RowLast = pm_row
            RecordCount += 1
        End Sub

        ''' <summary>
        ''' Links pm_NewRow just before the existing pm_row, moving RowFirst when pm_row was the
        ''' head. RowLast never changes, because the new row always has a successor.
        ''' </summary>
        Private Sub InsertPrevRowHelper(ByVal pm_row As RowData, ByVal pm_NewRow As RowData)
            If pm_row.prevRow Is Nothing Then
                RowFirst = pm_NewRow
            Else
                pm_row.prevRow.nextRow = pm_NewRow
                pm_NewRow.prevRow = pm_row.prevRow
            End If
            pm_NewRow.nextRow = pm_row
            pm_row.prevRow = pm_NewRow
            RecordCount += 1
        End Sub

        ''' <summary>
        ''' Four cases: the only row empties the list; the tail moves RowLast back; the head moves
        ''' RowFirst forward; a middle row is bridged by its neighbours.
        ''' </summary>
        Private Sub DeleteRowHelper(ByVal pm_row As RowData)
            If pm_row.nextRow Is Nothing Then
                If pm_row.prevRow Is Nothing Then
                    RowFirst = Nothing
                Else
                    ' pm_row has no successor here, so it is RowLast, and RowLast.prevRow is the
                    ' same node as pm_row.prevRow.
                    RowLast.prevRow.nextRow = Nothing
                End If
                RowLast = pm_row.prevRow
            Else
                If pm_row.prevRow Is Nothing Then
                    RowFirst = pm_row.nextRow
                Else
                    pm_row.prevRow.nextRow = pm_row.nextRow
                End If
                pm_row.nextRow.prevRow = pm_row.prevRow
            End If
            RecordCount -= 1
        End Sub

        ''' <summary>読み込み用に開いたファイル</summary>
        Private Class OpenedInputFile
            ''' <summary>
            ''' Link in the shared list of open input files.
            ''' </summary>
            Friend nextMyObj As OpenedInputFile = Nothing
            Private ReadOnly OpenedInputFileName As String
            Friend ReadOnly OpenedInputFileMode As FileMode
            Friend OpenedStream As Stream
            Friend OpenedStreamReader As StreamReader
            ''' <summary>
            ''' Remaining text after the reader has consumed the whole stream: Nothing before that
            ''' point, then the unread lines, and finally an empty string.
            ''' </summary>
            Friend OpenedStreamLastLines As String = Nothing
            Friend Sub New(ByVal pm_OpenedInputFileName As String, ByVal pm_OpenedInputFileMode As FileMode)
                OpenedInputFileName = pm_OpenedInputFileName
                OpenedInputFileMode = pm_OpenedInputFileMode
            End Sub
        End Class

        ''' <summary>書き出し用に開いたファイル</summary>
        Private Class OpenedOutputFile
            Friend nextMyObj As OpenedOutputFile = Nothing
            Private ReadOnly OpenedOutputFileName As String
            Friend ReadOnly OpenedOutputFileMode As FileMode
            Friend OpenedStream As Stream
            Friend OpenedStreamWriter As StreamWriter
            Friend Sub New(ByVal pm_OpenedOutputFileName As String, ByVal pm_OpenedOutputFileMode As FileMode)
                OpenedOutputFileName = pm_OpenedOutputFileName
                OpenedOutputFileMode = pm_OpenedOutputFileMode
            End Sub
        End Class

        ''' <summary>表の1行</summary>
        Private Class RowData
            ''' <summary>
            ''' Previous and next links of the doubly linked row list; RowElements holds the whole
            ''' fixed-length line.
            ''' </summary>
            Friend nextRow As RowData = Nothing
            Friend prevRow As RowData = Nothing
            Friend RowElements As String
            Friend Sub New(ByVal pm_RowElements As String)
                nextRow = Nothing
                RowElements = pm_RowElements
            End Sub
        End Class
    End Class
End Namespace

''' <summary>発注元ファイル（ACTIVEマスタ）の表形式 VO（バリューオブジェクト）</summary>
Friend Class 発注元Table : Inherits TextDBMS
    ''' <summary>発注元コード（主キー）</summary>
    Friend 発注元コード As String
    ''' <summary>発注元名称</summary>
    Friend 発注元名称 As String
    ''' <summary>発注元種別</summary>
    Friend 発注元種別 As String
    ''' <summary>レコード長（Byte）</summary>
    Private Const RecordLength As Integer = 31
    ''' <summary>コンストラクタ:</summary>
    Friend Sub New(ByVal pm_Filename As String)
        ' A width of 31 makes ConnectHelper reject any line whose LenWid differs.
        MyBase.New(pm_Filename, RecordLength)
    End Sub
    ''' <summary>表形式データをレコード文字列に変換する</summary>
    Protected Overrides Sub Serialize()
        発注元コード = AlignLeft(発注元コード, 6)
        発注元名称 = AlignLeft(発注元名称, 24)
        発注元種別 = AlignLeft(発注元種別, 1)
        ' Widths 6, 24 and 1 add up to RecordLength 31. DeSerialize reads the same fields at
        ' positions 1, 7 and 31, and the key is the first 6 columns.
        Record = 発注元コード & 発注元名称 & 発注元種別
    End Sub
    ''' <summary>レコード文字列を表形式データに変換する</summary>
    Protected Overrides Sub DeSerialize()
        発注元コード = FormSuper.MidWid(Record, 1, 6)
        発注元名称 = FormSuper.MidWid(Record, 7, 24)
        発注元種別 = FormSuper.MidWid(Record, RecordLength, 1)
    End Sub
    ''' <summary>レコードのユニークキーを取得する</summary>
    ''' <returns>レコードのユニークキー</returns>
    Public Overrides Function GetUniqueKey() As String
        ' 発注元ファイル（ACTIVEマスタ）の主キーの発注元コードを返す。
        Return FormSuper.MidWid(Record, 1, 6)
    End Function
End Class
''' <summary>受注Table </summary> 
Friend Class 受注Table : Inherits TextDBMS
    ''' <summary>受注コード（主キー）</summary>
    Friend 受注コード As String
    ''' <summary>項目（明細数）</summary>
    Friend 明細数 As String
    ''' <summary>受注日付</summary>
    Friend 受注日付 As String
    '''	<summary>発注元コード</summary>
    Friend 発注元コード As String
    '''	<summary>注釈</summary>
    Friend 注釈 As String
    ''' <summary>レコード長（Byte）</summary>
    Private Const RecordLength As Integer = 75
    ''' <summary>コンストラクタ:</summary>
    Friend Sub New(ByVal pm_Filename As String)
        ' Lines in this file must measure 75 wide.
        MyBase.New(pm_Filename, RecordLength)
    End Sub
    ''' <summary>表形式データをレコード文字列に変換する</summary>
    Protected Overrides Sub Serialize()
        受注コード = AlignLeft(受注コード, 6)
        明細数 = AlignRight(明細数, 3)
        受注日付 = AlignLeft(受注日付, 10)
        発注元コード = AlignLeft(発注元コード, 6)
        注釈 = AlignLeft(注釈, 50)
        ' Widths 6, 3, 10, 6 and 50 add up to 75, with start positions 1, 7, 10, 20 and 26 in
        ' DeSerialize. The count field is right-aligned, and the others are left-aligned.
        Record = 受注コード & 明細数 & 受注日付 & 発注元コード & 注釈
    End Sub
    ''' <summary>レコード文字列を表形式データに変換する</summary>
    Protected Overrides Sub DeSerialize()
        受注コード = FormSuper.MidWid(Record, 1, 6)
        明細数 = FormSuper.MidWid(Record, 7, 3)
        受注日付 = FormSuper.MidWid(Record, 10, 10)
        発注元コード = FormSuper.MidWid(Record, 20, 6)
        注釈 = FormSuper.MidWid(Record, 26, 50)
    End Sub
    ''' <summary>レコードのユニークキーを取得する</summary>
    ''' <returns>レコードのユニークキー</returns>
    Public Overrides Function GetUniqueKey() As String
        ' 受注ファイル（ACTIVEマスタ）の主キーの受注コードを返す。
        Return FormSuper.MidWid(Record, 1, 6)
    End Function
End Class

''' <summary>受注明細Table </summary> 
Friend Class 受注明細Table : Inherits TextDBMS
    ''' <summary>受注コード（主キー）</summary>
    Friend 受注コード As String
    ''' <summary>項目（明細番号）</summary>
    Friend 明細番号 As String
    '''	<summary>商品コード</summary>
    Friend 商品コード As String
    '''	<summary>商品単価</summary>
    Friend 商品単価 As String
    '''	<summary>受注個数</summary>
    Friend 受注個数 As String
    '''	<summary>受注金額</summary>
    Friend 受注金額 As String
    ''' <summary>レコード長（Byte）</summary>
    Private Const RecordLength As Integer = 37
    ''' <summary>コンストラクタ:</summary>
    Friend Sub New(ByVal pm_Filename As String)
        ' Lines in this file must measure 37 wide.
        MyBase.New(pm_Filename, RecordLength)
    End Sub
    ''' <summary>表形式データをレコード文字列に変換する</summary>
    Protected Overrides Sub Serialize()
        受注コード = AlignLeft(受注コード, 6)
        明細番号 = AlignRight(明細番号, 3)
        商品コード = AlignLeft(商品コード, 8)
        商品単価 = AlignRight(商品単価, 6)
        受注個数 = AlignRight(受注個数, 4)
        受注金額 = AlignRight(受注金額, 10)
        ' Widths 6, 3, 8, 6, 4 and 10 add up to 37, with start positions 1, 7, 10, 18, 24 and 28.
        ' The numeric fields are right-aligned. The key joins the first two fields into 9 columns,
        ' so rows sort by order code first and then by the padded detail number.
        Record = 受注コード & 明細番号 & 商品コード & 商品単価 & 受注個数 & 受注金額
    End Sub
    ''' <summary>レコード文字列を表形式データに変換する</summary>
    Protected Overrides Sub DeSerialize()
        受注コード = FormSuper.MidWid(Record, 1, 6)
        明細番号 = FormSuper.MidWid(Record, 7, 3)
        商品コード = FormSuper.MidWid(Record, 10, 8)
        商品単価 = FormSuper.MidWid(Record, 18, 6)
        受注個数 = FormSuper.MidWid(Record, 24, 4)
        受注金額 = FormSuper.MidWid(Record, 28, 10)
    End Sub
    ''' <summary>レコードのユニークキーを取得する</summary>
    ''' <returns>レコードのユニークキー</returns>
    Public Overrides Function GetUniqueKey() As String
        ' 受注明細ファイル（ACTIVEマスタ）の主キーは受注コードと明細番号を返す。
        Return FormSuper.MidWid(Record, 1, 6) & FormSuper.MidWid(Record, 7, 3)
    End Function
End Class

''' <summary>商品Table </summary> 
Friend Class 商品Table : Inherits TextDBMS
    ''' <summary>商品コード（主キー）</summary>
    Friend 商品コード As String
    ''' <summary>商品名称</summary>
    Friend 商品名称 As String
    '''	<summary>商品単価</summary>
    Friend 商品単価 As String
    ''' <summary>レコード長（Byte）</summary>
    Private Const RecordLength As Integer = 34
    ''' <summary>コンストラクタ:</summary>
    Friend Sub New(ByVal pm_Filename As String)
        ' Lines in this file must measure 34 wide.
        MyBase.New(pm_Filename, RecordLength)
    End Sub
    ''' <summary>表形式データをレコード文字列に変換する</summary>
    Protected Overrides Sub Serialize()
        商品コード = AlignLeft(商品コード, 8)
        商品名称 = AlignLeft(商品名称, 20)
        商品単価 = AlignRight(商品単価, 6)
        ' Widths 8, 20 and 6 add up to 34, with start positions 1, 9 and 29. The key is the first
        ' 8 columns, the product code.
        Record = 商品コード & 商品名称 & 商品単価
    End Sub
    ''' <summary>レコード文字列を表形式データに変換する</summary>
    Protected Overrides Sub DeSerialize()
        商品コード = FormSuper.MidWid(Record, 1, 8)
        商品名称 = FormSuper.MidWid(Record, 9, 20)
        商品単価 = FormSuper.MidWid(Record, 29, 6)
    End Sub
    ''' <summary>レコードのユニークキーを取得する</summary>
    ''' <returns>レコードのユニークキー</returns>
    Public Overrides Function GetUniqueKey() As String
        ' 商品ファイル（ACTIVEマスタ）の主キーは商品コードを返す。
        Return FormSuper.MidWid(Record, 1, 8)
    End Function
End Class
