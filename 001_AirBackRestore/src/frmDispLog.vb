''' <summary>
''' Shows a tab-separated log file in a ListView, newest entries first, reading it backwards in
''' batches on a background worker so that large files fill in step by step. SetCondition supplies
''' the path before the form loads, and Load arms a one-shot timer whose tick clears the list and
''' starts the worker. The worker calls ReadLogVarReverse again and again; it scans bytes from the
''' end toward the start, splits each CRLF-ended line into a record and reports the offset where the
''' next batch must resume. Each batch goes to DispLog, which passes records one at a time through a
''' shared field to SetRowData on the UI thread via Invoke. Closing the form cancels the worker and
''' pumps messages until it stops.
''' </summary>
Public Class frmDispLog
#Region "ログファイル読込関連"
    'ログファイル読込関連
    Private Const CR As Integer = 13
    ''' <summary>
    ''' CR and LF are matched against single bytes; in UTF-8 no byte of a multibyte character is
    ''' below 0x80, so matching byte by byte never splits a character.
    ''' </summary>
    Private Const LF As Integer = 10
    ''' <summary>
    ''' Open attempts in ReadLogVarReverse; with the 50 ms pause between them, a locked file gets
    ''' about half a second before the read fails.
    ''' </summary>
    Private Const MAX_RETRY As Integer = 10
    ''' <summary>
    ''' Lines per batch: each ReadLogVarReverse call stops after this many complete lines.
    ''' </summary>
    Private Const ONE_READ As Integer = 500
    ''' <summary>
    ''' One parsed line holding the first five tab-separated fields in file order, each trimmed; a
    ''' record whose evtTime is Nothing is an unfilled slot and is not displayed.
    ''' </summary>
    Private Structure typLogRecord
        Public evtTime As String
        Public src As String
        Public dst As String
        Public result As String
        Public lastError As String
    End Structure
    Dim _logFileName As String
    ''' <summary>
    ''' Handoff slot between the worker thread and SetRowData; it works because Invoke blocks until
    ''' SetRowData has added the row, so the next record cannot overwrite it first.
    ''' </summary>
    Dim _tLogBuffVar As typLogRecord
#End Region
#Region "ListView操作関連"
    'ListView操作関連
    Dim _ListViewSortOrder As System.Windows.Forms.SortOrder = System.Windows.Forms.SortOrder.None
#End Region

    ''' <summary>
    ''' Must be called before the form is shown, since the timer started in Load begins reading this
    ''' path on its first tick.
    ''' </summary>
    Friend Sub SetCondition( _
        ByVal logFileName As String)
        _logFileName = logFileName
    End Sub

    Private Sub frmDispLog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Needed for the CancelAsync issued in FormClosing, which throws when cancellation is
            ' not supported.
            Me.bgwReadFile.WorkerSupportsCancellation = True

            ' Reading starts from the timer's first tick, after Load has returned, not from Load
            ' itself.
            tmrKick.Enabled = True

        Catch ex As Exception
            MessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.ReflectedType.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbCrLf & ex.Message, "AirBack エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
        End Try
    End Sub
#Region "画面操作関連"
    Private Sub frmDispLog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            ' The worker adds rows through Invoke, which waits on this UI thread, so blocking here
            ' with Sleep alone would stall both threads; DoEvents keeps those calls running until
            ' the worker sees the cancel flag and ends.
            If Me.bgwReadFile.IsBusy Then
                Me.bgwReadFile.CancelAsync()
                While True
                    Application.DoEvents()
                    Threading.Thread.Sleep(100)
                    If Me.bgwReadFile.IsBusy = False Then Exit While
                End While
            End If

        Catch ex As Exception
        Finally
        End Try
    End Sub

    Private Sub tmrKick_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrKick.Tick
        ' Disabled first so the timer fires only once and the worker is not started twice.
        Me.tmrKick.Enabled = False
        Me.ListViewLog.Items.Clear()
        Me.bgwReadFile.RunWorkerAsync()
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub ListViewLog_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListViewLog.ColumnClick
        Try
            ' A single order is shared by all columns: the first click on any column sorts
            ' descending and each later click flips the order, even on a different column.
            Select Case Me._ListViewSortOrder
                Case System.Windows.Forms.SortOrder.None
                    Me._ListViewSortOrder = Windows.Forms.SortOrder.Descending
                Case System.Windows.Forms.SortOrder.Ascending
                    Me._ListViewSortOrder = Windows.Forms.SortOrder.Descending
                Case System.Windows.Forms.SortOrder.Descending
                    Me._ListViewSortOrder = Windows.Forms.SortOrder.Ascending
            End Select
            Dim SortItem As CommonVB.ListViewItemComparer.enmSortItem
            Select Case e.Column
                Case 0
                    SortItem = CommonVB.ListViewItemComparer.enmSortItem.Other
                Case 1
                    SortItem = CommonVB.ListViewItemComparer.enmSortItem.DateTime
                ' Columns after the second use the Other kind with their own column index.
                Case Else
                    SortItem = CommonVB.ListViewItemComparer.enmSortItem.Other
            End Select
            ' Assigning a comparer makes the ListView sort at once; clearing it straight after
            ' leaves the rows in that order with no comparer applied to rows added later.
            Me.ListViewLog.ListViewItemSorter = New CommonVB.ListViewItemComparer(e.Column, Me._ListViewSortOrder, SortItem)
            Me.ListViewLog.ListViewItemSorter = Nothing

        Catch ex As Exception
            MessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.ReflectedType.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbCrLf & ex.Message, "AirBack エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
        End Try
    End Sub
#End Region

#Region "ログファイル読込関連"
    'ログファイル読込関連
    Private Sub bgwReadFile_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgwReadFile.DoWork
        Try
            ' A ReadStart of 0 makes ReadLogVarReverse start at the end of the file; afterwards
            ' ReadLast holds the first byte of the oldest line read, so each batch continues just
            ' before the previous one.
            Dim ReadStart As Long = 0
            Dim ReadLast As Long = 0
            While (True)
                ' Cancellation is seen only here, between batches, so a close waits for at most
                ' one batch.
                If Me.bgwReadFile.CancellationPending Then
                    e.Cancel = True
                    Exit Sub
                End If
                Dim logData() As typLogRecord = Nothing
                ' False means the file is missing, three bytes or smaller, or the seek failed;
                ' reading then stops.
                If Me.ReadLogVarReverse(Me._logFileName, _
                                 ONE_READ, _
                                 ReadStart, _
                                 ReadLast, _
                                 logData) = False Then
                    Exit While
                End If
                If Not logData Is Nothing Then
                    If logData.Length > 0 Then
                        Me.DispLog(logData)
                    End If
                End If
                ' ReadLast is negative once the scan reached byte 0, meaning the whole file has
                ' been shown.
                If ReadLast < 0 Then Exit While
                ReadStart = ReadLast
            End While
        Catch ex As Exception
            Throw New System.ApplicationException(ex.Message & vbCrLf & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Reads at most MaxRead complete lines backwards from ReadStart, returning them newest first
    ''' in tBuff and, through ReadLast, the first byte of the oldest line read, or -1 at file start.
    ''' Returns True with tBuff unchanged when no line was collected.
    ''' </summary>
    Private Function ReadLogVarReverse( _
        ByVal logFileName As String, _
        ByVal MaxRead As UInteger, _
        ByVal ReadStart As Long, _
        ByRef ReadLast As Long, _
        ByRef tBuff() As typLogRecord _
        ) As Boolean
        Dim EncodingObj As System.Text.Encoding = System.Text.Encoding.UTF8
        Dim fs As System.IO.FileStream = Nothing
        Try
            Dim count As Integer = 0
            Do
                Try
                    ' A missing file returns False at once; only an IOException, such as a sharing
                    ' conflict, leads to a retry.
                    If System.IO.File.Exists(logFileName) = False Then
                        Return False
                    End If
                    ' FileShare.ReadWrite lets the file open while another process still has it
                    ' open for writing.
                    fs = New System.IO.FileStream(logFileName _
                        , System.IO.FileMode.Open _
                        , System.IO.FileAccess.Read _
                        , System.IO.FileShare.ReadWrite)
                    Exit Do
                Catch ioe As System.IO.IOException
                    count = count + 1
                    ' count reaches MAX_RETRY on the tenth failure, so there are ten attempts in
                    ' total.
                    If count < MAX_RETRY Then
                        System.Threading.Thread.Sleep(50)
                        Continue Do
                    Else
                        Throw New System.ApplicationException(System.Reflection.MethodInfo.GetCurrentMethod.Name & ":ファイルオープンリトライ回数オーバー")
                    End If
                Catch ex As Exception
                    Throw New System.ApplicationException(ex.Message)
                Finally
                End Try
            Loop

            ' The early False return below still closes the stream in Finally.
            Dim readFileInfo As New System.IO.FileInfo(logFileName)
            '３バイト以下ならサーチされない
            If readFileInfo.Length <= 3 Then
                Return False
            End If

            Dim int64Pos As Int64 = 0
            Try
                If ReadStart = 0 Then
                    int64Pos = fs.Seek(0, IO.SeekOrigin.End)
                Else
                    int64Pos = fs.Seek(ReadStart, IO.SeekOrigin.Begin)
                End If
            Catch ex As Exception
                Return False
            End Try

            ' Scan state: CurPtr is the offset of the CR ending the line being collected, LastPtr
            ' that of the CR ending the line before it, LastChar remembers an LF, and getLine
            ' tells whether CurPtr is set.
            Dim lineCount As Integer = 0
            Dim tmpB(0) As Byte
            ' Each line, including its CR LF, is read into this 4096-byte buffer.
            Dim tmpB4096(4095) As Byte
            Dim CurPtr As Long = 0
            Dim LastPtr As Long = 0

            Dim LastChar As Byte
            Dim getLine As Boolean = False
            Dim oneLine As String = ""
            Dim chrZero(0) As Char
            Dim tStrA As New List(Of String)
            Dim tStrS() As String = Nothing
            chrZero(0) = vbNullChar

            Do While True
                '読み取り位置を un-read する
                int64Pos = fs.Seek(-1, IO.SeekOrigin.Current)
                '１バイト読み取り
                fs.Read(tmpB, 0, 1)
                '１バイト読み込みでは１バイト進むので、読み取り位置を転記
                int64Pos = fs.Seek(-1, IO.SeekOrigin.Current)
                ' Each step seeks back one byte, reads it and seeks back again, so int64Pos is the
                ' offset of the byte in tmpB(0) and the stream stays on it.
                Select Case tmpB(0)
                    Case CR
                        ' Going backwards, an LF then a CR form one CRLF pair; the first pair only
                        ' sets CurPtr, the next closes the line. Example: for "ab\r\ncd\r\n" the
                        ' CR at 6 sets CurPtr, the CR at 2 sets LastPtr, four bytes are read from
                        ' offset 4 ("cd" plus CR LF), and ReadLast becomes 4.
                        If LastChar = LF Then
                            If getLine = True Then
                                lineCount = lineCount + 1
                                LastPtr = int64Pos
                                '１行分の位置に移動
                                fs.Seek(2, IO.SeekOrigin.Current)
                                '文字列用buffをクリア
                                tmpB4096 = New Byte(4095) {}
                                '文字列を読み込む
                                fs.Read(tmpB4096, 0, CurPtr - LastPtr)
                                '文字列をリストへ追加
                                tStrA.Add(EncodingObj.GetString(tmpB4096).TrimEnd(chrZero))
                                '次の行を読み取るために、１行分の位置に戻る
                                int64Pos = fs.Seek(-1 * (CurPtr - LastPtr), IO.SeekOrigin.Current)
                                ' Updated after every line, so a stop at MaxRead resumes at the
                                ' start of this line.
                                ReadLast = int64Pos
                                ' Clearing both makes the CRLF at LastPtr, met again on the next
                                ' steps, become the CurPtr of the next line.
                                LastChar = 0
                                getLine = False
                            Else
                                CurPtr = int64Pos
                                getLine = True
                            End If
                        End If
                    ' Kept for the next CR; other bytes in between do not clear it.
                    Case LF
                        LastChar = tmpB(0)
                    Case Else
                        'ファイル先頭まで遡ったよう
                        If int64Pos <= 0 Then
                            ' At offset 0 the first line is read from the file start up to the CR
                            ' at CurPtr; a fresh zeroed buffer means the NULs trimmed after
                            ' decoding are only the unused tail.
                            tmpB4096 = New Byte(4095) {}
                            fs.Read(tmpB4096, 0, CurPtr)
                            tStrA.Add(EncodingObj.GetString(tmpB4096).TrimEnd(chrZero))
                            ' -1 tells DoWork there is nothing left to read.
                            ReadLast = -1
                            Exit Do
                        End If
                End Select
                ' Checked after each byte, so the batch ends right after its MaxRead-th line.
                If lineCount >= MaxRead Then
                    Exit Do
                End If
            Loop
            'ログを最後まで読んだけどタイプがちがうよう
            If tStrA.Count = 0 Then Return True
            ' One slot per line; lines with fewer than five fields are skipped without advancing
            ' tBuffPtr, so spare slots at the end keep evtTime as Nothing, which DispLog ignores.
            ReDim tBuff(tStrA.Count - 1)
            Dim tBuffPtr As Integer = 0
            For Each oneRecord As String In tStrA
                ' Trim also removes the CR LF still attached to the last field.
                tStrS = oneRecord.Split(CChar(vbTab))
                If tStrS.Length < 5 Then Continue For
                With tBuff(tBuffPtr)
                    .evtTime = tStrS(0).Trim
                    .src = tStrS(1).Trim
                    .dst = tStrS(2).Trim
                    .result = tStrS(3).Trim
                    .lastError = tStrS(4).Trim
                End With
                tBuffPtr = tBuffPtr + 1
            Next
            Return True
        Catch ex As Exception
            Throw New System.ApplicationException(ex.Message & vbCrLf & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        Finally
            If fs Is Nothing = False Then
                fs.Close()
                fs.Dispose()
            End If
        End Try
    End Function

#End Region

#Region "画面操作関連"
    ''' <summary>
    ''' Runs on the worker thread; each ListView change goes through Invoke, which waits for the UI
    ''' thread, with layout suspended around the batch. Rows are added in array order, so each batch
    ''' lists its newest line first and older batches follow below.
    ''' </summary>
    Private Function DispLog( _
        ByVal tLogBuff() As typLogRecord _
        ) As Boolean
        Try
            Me.ListViewLog.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf Me.SuspendListView))
            For ptr As Integer = 0 To tLogBuff.Length - 1
                If Not tLogBuff(ptr).evtTime Is Nothing Then
                    Me._tLogBuffVar = tLogBuff(ptr)
                    Me.ListViewLog.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf Me.SetRowData))
                End If
            Next
            Me.ListViewLog.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf Me.ResumeListView))

            Return True
        Catch ex As Exception
            Throw New System.ApplicationException(ex.Message & vbCrLf & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        Finally
        End Try
    End Function

    Private Sub SuspendListView()
        Me.ListViewLog.SuspendLayout()
    End Sub
    Private Sub ResumeListView()
        Me.ListViewLog.ResumeLayout()
    End Sub

    Private Sub SetRowData()
        Dim tIndex As Int32
        Try
            With Me.ListViewLog
                tIndex = .Items.Count
                .Items.Add(ChgMsgLevelToString(Me._tLogBuffVar.result, Me._tLogBuffVar.lastError))
                ' The icon follows the result level only, while the first column shows エラー for any
                ' non-zero code, so a row can pair エラー text with icon 0. result must be numeric or
                ' CInt throws.
                Select Case CInt(Me._tLogBuffVar.result)
                    Case RestoreOrDelete.enmMessageLevelLog.INFO, RestoreOrDelete.enmMessageLevelLog.OK
                        .Items(tIndex).ImageIndex = 0
                    Case Else
                        .Items(tIndex).ImageIndex = 2
                End Select
                .Items(tIndex).SubItems.Add(Me._tLogBuffVar.evtTime)  '日時
                If Me._tLogBuffVar.dst.Trim = "" Then
                    .Items(tIndex).SubItems.Add(Me._tLogBuffVar.src)  '内容
                Else
                    .Items(tIndex).SubItems.Add(Me._tLogBuffVar.src & " → " & Me._tLogBuffVar.dst)  '内容
                End If
                .Items(tIndex).SubItems.Add(Me._tLogBuffVar.lastError.ToString)
                ' A non-zero code adds a fifth cell with its system message; other rows have four.
                If Not Me._tLogBuffVar.lastError = "0" Then
                    .Items(tIndex).SubItems.Add(GetCodeToMsgFromOS(Me._tLogBuffVar.lastError))
                End If
                ' Tag keeps the position at which the row was added, which stays with the row
                ' after sorting.
                .Items(tIndex).Tag = tIndex.ToString()
            End With
        Catch ex As Exception
            Throw New System.ApplicationException(ex.Message & vbCrLf & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Returns "" for a non-numeric code; otherwise asks Windows for the system text of that code,
    ''' with inserts ignored so %1-style placeholders come back literally, and language 0 so the
    ''' system picks the language.
    ''' </summary>
    Public Function GetCodeToMsgFromOS(ByVal ErrorCode As String) As String
        Try
            If Not (IsNumeric(ErrorCode)) Then Return ""
            Dim strBuff As New System.Text.StringBuilder(255)
            Dim tFlag As Integer = FormatMessageOptions.FromSystem Or FormatMessageOptions.IgnoreInserts
            FormatMessage(tFlag, Nothing, CInt(ErrorCode), 0, strBuff, strBuff.Capacity, Nothing)
            Return strBuff.ToString
        Catch ex As Exception
            Throw New System.ApplicationException(ex.Message & vbCrLf & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Values are the Win32 FORMAT_MESSAGE flags; only FromSystem and IgnoreInserts are used.
    ''' </summary>
    <Flags()> _
    Private Enum FormatMessageOptions
        MaxWidthMask = &HFF
        AllocateBuffer = &H100
        IgnoreInserts = &H200
        FromString = &H400
        FromHModule = &H800
        FromSystem = &H1000
        ArgumentArray = &H2000
    End Enum
    ''' <summary>
    ''' Binds the ANSI variant, so the StringBuilder is marshalled as ANSI text.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("Kernel32.dll", EntryPoint:="FormatMessageA", ExactSpelling:=True, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True)> _
    Private Shared Function FormatMessage( _
        ByVal dwFlags As FormatMessageOptions, _
        ByRef lpSource As IntPtr, _
        ByVal dwMessageId As Integer, _
        ByVal dwLanguageId As Integer, _
        ByVal lpBuffer As System.Text.StringBuilder, _
        ByVal nSize As Integer, _
        ByRef Arguments As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' An error code other than "" or "0" overrides the level; otherwise "0", "1" and "2" give
    ''' information, success and failure, and any other level gives "". Example: level "1" with code
    ''' "0" gives 成功, with code "5" gives エラー.
    ''' </summary>
    Private Function ChgMsgLevelToString( _
        ByVal MessageLevel As String, _
        Optional ByVal ErrorCode As String = "" _
        ) As String
        If ErrorCode <> "" AndAlso ErrorCode <> "0" Then
            Return "エラー"
        End If
        Select Case MessageLevel
            Case "0"
                Return "情報"
            Case "1"
                Return "成功"
            Case "2"
                Return "失敗"
        End Select
        Return ""
    End Function

#End Region

End Class
