Imports System.IO
Imports System.Windows.Forms
Imports CommonVB
Imports CommonVB.CommonFunc

''' <summary>
'''AirBack 設定ファイル読込み/書込みモジュール
''' </summary>
''' -----------------------------------------------------------------------------
Public Class ReadWriteSettingFiles

#Region "変数と定数の定義"
    ''' <summary>
    ''' Accepts a licence key only when the array has at least four elements and none of the first
    ''' four is an empty string; otherwise the assignment is silently ignored and the previous key
    ''' stays. The stored key is read only by WriteMediaSettings, which passes it to ChallengeCode
    ''' when it builds the F record. Example: {"a","b","c"} and {"a","","c","d"} are both dropped,
    ''' while {"a","b","c","d","e"} is stored whole.
    ''' </summary>
    Public WriteOnly Property LicenceKey() As String()
        Set(ByVal value As String())
            If value Is Nothing Then Exit Property

            If value.Length < 4 Then
                Exit Property
            End If

            ' Or evaluates all four comparisons, which is harmless here because the length check
            ' above guarantees that indices 0 to 3 exist.
            If value(0) = "" Or value(1) = "" Or value(2) = "" Or value(3) = "" Then
                Exit Property
            End If

            ' The caller's array reference itself is kept, so later changes the caller makes to
            ' that array reach the key used by the next write.
            _LicenceKey = value
        End Set
    End Property
    ''' <summary>
    ''' Holds four empty strings until a valid key is set; WriteMediaSettings passes whatever is
    ''' here to ChallengeCode.
    ''' </summary>
    Private _LicenceKey() As String = {"", "", "", ""}
    'ヘッダー、区切り文字定数
    Private Const CHAR_HEAD As String = "#"
    ''' <summary>
    ''' Field separator of every record in both file kinds; the Write* helpers append it after each
    ''' field and then strip a trailing one, and the Analyze* helpers split on it.
    ''' </summary>
    Private Const CHAR_LIMIT_1 As String = "|"
    ''' <summary>
    ''' Separates the day index from its entries inside one DS field, as in 3/a,b.
    ''' </summary>
    Private Const CHAR_LIMIT_2 As String = "/"
    ''' <summary>
    ''' Separates list items inside one field: the reject patterns of the C record and the entries
    ''' of one day in a DS record.
    ''' </summary>
    Private Const CHAR_LIMIT_3 As String = ","

    '固定登録の拡張子
    Private Shared _RejectFiles() As String = { _
            "*.lnk", _
            "~$*.*", _
            "~*.tmp", _
            "*.laccdb", "*.ldb", _
            "*.part", _
            "~lock.*.od?#", _
            "~tmp*.*", "ppt*.tmp"}

    ''' <summary>
    ''' Shared, so the value from the most recent constructor call is visible to
    ''' typSettingMain.Initialize, which adds it to the default rejected folders when it is not
    ''' empty.
    ''' </summary>
    Private Shared _SetPath As String = ""
    ''' <summary>
    ''' Same role as _SetPath for the log folder: lowercased by the constructor and added by
    ''' typSettingMain.Initialize when not empty.
    ''' </summary>
    Private Shared _LogPath As String = ""
#End Region

#Region "コンストラクタ・デストラクタ関連定義"
    '-----------------------------------------------------------------------------
    '　メソッド：コンストラクタ
    '-----------------------------------------------------------------------------
    '　機能：コンストラクタ
    '　引数：SetPath     I   設定ファイルの保存先パス
    '　　　：LogPath     I   ログファイルの保存先パス
    '　戻値：なし
    '-----------------------------------------------------------------------------
    Public Sub New(ByVal SetPath As String, ByVal LogPath As String)
        ' Lowercasing keeps these paths in the same case as the other default rejected folders,
        ' which AnalyzeM_E and AddRejectFolder compare in lower case. Both arguments must be
        ' non-Nothing, since ToLower is called on them, and the values overwrite those of any
        ' earlier instance.
        _SetPath = SetPath.ToLower
        _LogPath = LogPath.ToLower
    End Sub
#End Region

#Region "メソッド(Public,Friend)"
    '-----------------------------------------------------------------------------
    '　メソッド：AddExtName
    '-----------------------------------------------------------------------------
    '　機能：固定登録の拡張子を追加する
    '　引数：SettingM    I   設定オブジェクト(Main)
    '　戻値：常にFalse(戻値は設定しない)
    '-----------------------------------------------------------------------------
    Public Function AddExtName(ByRef SettingM As typSettingMain) As Boolean
        ' Appends each fixed pattern from _RejectFiles that is not yet in SettingM.RejectExtName,
        ' comparing case-insensitively, so existing entries keep their order and only missing
        ' patterns are added at the end in their fixed order. Example: with {"*.LNK"} alone,
        ' "*.lnk" is found and skipped and the other patterns are appended unchanged. The function
        ' never assigns its result, so it returns False; callers read the updated list, not the
        ' return value. RejectExtName must already exist, as after Initialize.
        Try
            Dim iFixed As Integer
            Dim iSetting As Integer

            '固定登録のファイル名発見ループ
            For iFixed = 0 To _RejectFiles.Length - 1
                '設定中の固定登録の設定発見ループ
                For iSetting = 0 To SettingM.RejectExtName.Count - 1
                    '固定登録と設定に登録されている拡張子を比較
                    If _RejectFiles(iFixed).ToLower = SettingM.RejectExtName(iSetting).ToLower Then
                        ' Leaves the inner loop and continues with the next fixed pattern,
                        ' skipping the Add below.
                        GoTo NextStep
                    End If
                Next

                '見つからない場合は、新規に登録をする
                SettingM.RejectExtName.Add(_RejectFiles(iFixed))
NextStep:
            Next

        Catch ex As Exception
            ' Wraps any failure with the method name appended to the message; the original
            ' exception is not attached as the inner exception, so only its message reaches the
            ' caller.
            Throw New ApplicationException(ex.Message & ControlChars.CrLf & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    '-----------------------------------------------------------------------------
    '　メソッド：WriteMediaSettings
    '-----------------------------------------------------------------------------
    '　機能：メディア分割設定ファイルを書き込む
    '　引数：Index       I   媒体通番
    '　　：SettingM      I   設定オブジェクト(Main)
    '　　：SettingS      I   設定オブジェクト(Separate)
    '　　：FolderRI      I   復元情報を格納するフォルダ名
    '　　：UserName      I   復元情報を格納するフォルダに作成するユーザーフォルダ
    '　　：isWriteOnlyMain  I  common.cfgのみに書込みを行う場合True (Optional Default=False)
    '　　：msgErr        O   メッセージ
    '　戻値：True        O   正常に書き込んだ場合 True
    '-----------------------------------------------------------------------------
    Public Function WriteMediaSettings(ByVal index As Integer, _
                                       ByVal SettingM As typSettingMain, _
                                       ByRef SettingS() As typSeparateSettings, _
                                       ByVal FolderRI As String, _
                                       ByVal UserName As String, _
                                       Optional ByVal isWriteOnlyMain As Boolean = False, _
                                       Optional ByRef msgErr As String = "") As Boolean

        ' One writer variable serves both files in turn; the Finally block closes whichever writer
        ' is still referenced when the method leaves.
        Dim sw As StreamWriter = Nothing
        Dim ToPathMedia As String = ""
        Dim tempFile As String = ""
        Dim StrLine As String = ""
        Dim ToPath As String = ""

' Both retry dialogs jump back here, which restarts the whole method: the drive check, the folder
' creation and both temp-file writes run again from the start.
Retry:
        Try
            ' index must be valid both in SettingM.tSeparateFile and in SettingS, since the same
            ' number selects the medium's F data and its separate settings.
            With SettingM.tSeparateFile(index)
                ToPathMedia = IO.Path.Combine(.BackupToFolder, FolderRI)

                ' Path.GetPathRoot of a relative destination is an empty string, which DriveInfo
                ' rejects with an exception that lands in the Catch block and its retry dialog.
                Dim dri As DriveInfo = New DriveInfo(Path.GetPathRoot(ToPathMedia))

                ' A drive that is not ready gets a retry/cancel warning; Retry checks again from
                ' the top and Cancel returns False before any file is touched.
                If dri.IsReady = False Then
                    Select Case MessageBox.Show( _
                            Path.GetPathRoot(ToPathMedia) & "ドライブの使用準備ができていません。" & _
                            ControlChars.CrLf & _
                            "再試行する場合はドライブ接続を確認してから、" & ControlChars.CrLf & _
                            "[再試行]をクリックしてください。", _
                            "AirBack 警告", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)

                        Case Windows.Forms.DialogResult.Retry
                            GoTo Retry
                        Case Windows.Forms.DialogResult.Cancel
                            Return False
                    End Select
                End If

                ' ToPath also feeds the error dialog, so until a temp file is opened a failure
                ' reports the user folder.
                ToPath = IO.Path.Combine(ToPathMedia, UserName)
                If Not IO.Directory.Exists(CommonFunc.AddFolderSlash(ToPath)) Then
                    ToPath = IO.Path.Combine(ToPathMedia, UserName)
                    IO.Directory.CreateDirectory(CommonFunc.AddFolderSlash(ToPath))
                End If

                If (isWriteOnlyMain) Then
                    'まず、common.cfgの書込みを行う
                End If

                ' Both files are built in the user temp folder and copied over the destination
                ' only after being closed, so the destination is replaced only by a fully written
                ' file.
                Dim tempFolder As String = IO.Path.GetTempPath()
                tempFile = IO.Path.Combine(tempFolder, "common.cfg")
                ' From here on ToPath names the temp file, so the error dialog shows the file
                ' being written.
                ToPath = tempFile
                sw = New StreamWriter(IO.File.Create(tempFile), System.Text.Encoding.UTF8)
                ' The C and E records are written exactly as by Write, but instead of
                ' WriteRecordM_F only this one medium's F record follows.
                WriteRecordM_C(sw, SettingM)
                WriteRecordM_E(sw, SettingM)

                'AirBackバージョン, リストア済情報書き込み
                With SettingM.tSeparateFile(index)
                    ' Same column order as WriteRecordM_F and AnalyzeM_F, except that the
                    ' passphrase column holds ChallengeCode of the decrypted passphrase and the
                    ' licence key instead of the stored PassPhrase. Line breaks in the comment
                    ' become the RS character so the record stays on one line; AnalyzeM_F turns
                    ' them back into CrLf.
                    StrLine = "F|" & ChgBoolToBin(.IsEncryption) & "|" & _
                              CommonFunc.ChallengeCode(CommonFunc.DoDecryptPassphrase(.PassPhrase), Me._LicenceKey) & "|" & _
                              ChgBoolToBin(.IsCompress) & "|" & _
                              .FileName & "|" & _
                              .BackupToFolder & "|" & _
                              .Nickname & "|" & _
                              .Comment.Replace(ControlChars.CrLf, Chr(&H1E)) 'コメント内の改行は文字(RS = &H1E = 30)に変換
                End With

                ' Closing before the copy flushes the buffered text and releases the file; Finally
                ' may close the same writer again, which StreamWriter allows.
                sw.WriteLine(StrLine)
                sw.Close()
                sw.Dispose()

                ' Overwrites any existing common.cfg in the user folder; the temp file is removed
                ' right after.
                IO.File.Copy(ToPath, IO.Path.Combine(ToPathMedia, IO.Path.Combine(UserName, "common.cfg")), True)
                IO.File.Delete(ToPath)

                'common.cfgの書込みのみの場合
                If (isWriteOnlyMain) Then
                    ' With isWriteOnlyMain the medium file is neither written nor replaced.
                    Return True
                End If

                ' The medium file takes the FileName from the medium's F data, the same name Read
                ' later looks up next to common.cfg.
                tempFile = IO.Path.Combine(tempFolder, SettingM.tSeparateFile(index).FileName)
                ToPath = tempFile
                sw = New StreamWriter(IO.File.Create(tempFile), System.Text.Encoding.UTF8)
                WriteS_I(sw, SettingS(index))

                '<各媒体の設定内容を書き込む>
                '  ※バックアップする設定の場合書きこむ。
                '•	バックアップするが書かれていない場合は、その媒体のファイルは作成してはならない。
                '•	ドキュメント保存先が空の場合は、バックアップしない。
                If WriteS_Common(sw, enmBackupKind.Instant, SettingS(index).tSetting(enmBackupKind.Instant)) Then
                    WriteS_DF(sw, enmBackupKind.Instant, SettingS(index).tSetting(enmBackupKind.Instant))
                    WriteS_RD(sw, enmBackupKind.Instant, SettingS(index).tSetting(enmBackupKind.Instant))
                    WriteS_RF(sw, enmBackupKind.Instant, SettingS(index).tSetting(enmBackupKind.Instant))
                    WriteS_DS(sw, enmBackupKind.Instant, SettingS(index).tSetting(enmBackupKind.Instant))
                End If

                If WriteS_Common(sw, enmBackupKind.EveryWeek, SettingS(index).tSetting(enmBackupKind.EveryWeek)) Then
                    WriteS_DF(sw, enmBackupKind.EveryWeek, SettingS(index).tSetting(enmBackupKind.EveryWeek))
                    WriteS_RD(sw, enmBackupKind.EveryWeek, SettingS(index).tSetting(enmBackupKind.EveryWeek))
                    WriteS_RF(sw, enmBackupKind.EveryWeek, SettingS(index).tSetting(enmBackupKind.EveryWeek))
                    WriteS_DS(sw, enmBackupKind.EveryWeek, SettingS(index).tSetting(enmBackupKind.EveryWeek))
                End If

                If WriteS_Common(sw, enmBackupKind.Regularly, SettingS(index).tSetting(enmBackupKind.Regularly)) Then
                    WriteS_DF(sw, enmBackupKind.Regularly, SettingS(index).tSetting(enmBackupKind.Regularly))
                    WriteS_RD(sw, enmBackupKind.Regularly, SettingS(index).tSetting(enmBackupKind.Regularly))
                    WriteS_RF(sw, enmBackupKind.Regularly, SettingS(index).tSetting(enmBackupKind.Regularly))
                    WriteS_DS(sw, enmBackupKind.Regularly, SettingS(index).tSetting(enmBackupKind.Regularly))
                End If

                If WriteS_Common(sw, enmBackupKind.Timer, SettingS(index).tSetting(enmBackupKind.Timer)) Then
                    WriteS_DF(sw, enmBackupKind.Timer, SettingS(index).tSetting(enmBackupKind.Timer))
                    WriteS_RD(sw, enmBackupKind.Timer, SettingS(index).tSetting(enmBackupKind.Timer))
                    WriteS_RF(sw, enmBackupKind.Timer, SettingS(index).tSetting(enmBackupKind.Timer))
                    WriteS_DS(sw, enmBackupKind.Timer, SettingS(index).tSetting(enmBackupKind.Timer))
                End If

                ' Mail settings use SM with DM and DS only; no DF, RD or RF records are written
                ' for this kind.
                If WriteS_SM(sw, enmBackupKind.Mailer, SettingS(index).tSetting(enmBackupKind.Mailer)) Then
                    WriteS_DM(sw, enmBackupKind.Mailer, SettingS(index).tSetting(enmBackupKind.Mailer))
                    WriteS_DS(sw, enmBackupKind.Mailer, SettingS(index).tSetting(enmBackupKind.Mailer))
                End If

                ' Browser settings use SB with DB and DS, parallel to the mail block.
                If WriteS_SB(sw, enmBackupKind.Browser, SettingS(index).tSetting(enmBackupKind.Browser)) Then
                    WriteS_DB(sw, enmBackupKind.Browser, SettingS(index).tSetting(enmBackupKind.Browser))
                    WriteS_DS(sw, enmBackupKind.Browser, SettingS(index).tSetting(enmBackupKind.Browser))
                End If

                ' Every FolderInstruction entry gets its own SF block in list order; Read rebuilds
                ' them in the same order, appending each SF and pairing the following DF, RD and
                ' RF with it through its counter.
                For Each tSetting As typSetting In SettingS(index).tSetting
                    If tSetting.BackupKind = enmBackupKind.FolderInstruction Then
                        If WriteS_Common(sw, enmBackupKind.FolderInstruction, tSetting) Then
                            WriteS_DF(sw, enmBackupKind.FolderInstruction, tSetting)
                            WriteS_RD(sw, enmBackupKind.FolderInstruction, tSetting)
                            WriteS_RF(sw, enmBackupKind.FolderInstruction, tSetting)
                            WriteS_DS(sw, enmBackupKind.FolderInstruction, tSetting)
                        End If
                    End If
                Next

                ' Closed before copying so the content is flushed and the temp file can be copied
                ' and deleted.
                sw.Close()
                sw.Dispose()

                IO.File.Copy(ToPath, IO.Path.Combine(IO.Path.Combine(ToPathMedia, UserName), SettingM.tSeparateFile(index).FileName), True)
                IO.File.Delete(ToPath)

                Return True
            End With

        Catch ex As Exception
            ' The message goes back to the caller through msgErr, and the dialog names ToPath,
            ' which is the user folder or a temp file depending on how far the method got.
            msgErr = ex.Message
            If MessageBox.Show( _
                                   "'" & ToPath & "'が存在しないか、アクセスできないために" & _
                                   "変更できません。" & ControlChars.CrLf & _
                                   "再試行する場合はドライブ接続を確認してから、" & ControlChars.CrLf & _
                                   "[再試行]をクリックしてください。", _
                                   "AirBack 警告", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Retry Then
                'Retry
                GoTo Retry
            End If

            Return False
        Finally
            ' Also runs before the jump back to Retry and on every return, so a writer left open
            ' by a failed attempt is released.
            If sw Is Nothing = False Then
                sw.Close()
                sw.Dispose()
            End If
        End Try
    End Function

    '-----------------------------------------------------------------------------
    '　メソッド：Read
    '-----------------------------------------------------------------------------
    '　機能：設定ファイルを読み込む
    '　引数：SettingPath    I   設定ファイルのパス
    '　　　：IsReadSeparate I   分割設定ファイルを読込む場合 True
    '　　　：tSettingMain   O   Mainの設定
    '　　　：tSettingsSeparate() O  Separateの設定
    '　戻値：True        O   全ての処理が終了した場合 True
    '-----------------------------------------------------------------------------
    Public Function Read(ByVal SettingPath As String, ByVal IsReadSeparate As Boolean, _
                        ByRef tSettingMain As typSettingMain, ByRef tSettingsSeparate() As typSeparateSettings) As Boolean
        ' Reused for common.cfg and then for each medium file; the Finally block disposes
        ' whichever reader is still referenced.
        Dim SR As StreamReader = Nothing
        Dim LineTemp As String
        Dim LineSplit() As String

        '分割媒体の読込中に、手動復元の開始があった場合に、手動復元用のデータが入る。
        Dim tTempMain As typSettingMain
        ' The results are built in these locals and handed to the ByRef outputs only after each
        ' part has been parsed, so a missing common.cfg leaves both outputs as the caller passed
        ' them.
        Dim tTempSeparate() As typSeparateSettings

        Try
            ' Initialize supplies the defaults, so records from the file are applied on top of
            ' them: E records add to the default rejected paths, while a C record with a non-empty
            ' pattern field replaces the default pattern list.
            tTempMain = New typSettingMain
            tTempMain.Initialize()

            '共通設定の読込み
            If IO.File.Exists(IO.Path.Combine(SettingPath, "common.cfg")) = False Then
                ' Returns False without touching either output when SettingPath holds no
                ' common.cfg.
                Return False
            End If
            SR = New StreamReader(IO.Path.Combine(SettingPath, "common.cfg"), System.Text.Encoding.UTF8)

            While SR.EndOfStream = False
                LineTemp = SR.ReadLine

                ' Lines starting with "#" are treated as comments and skipped.
                If LineTemp.Substring(0, 1) = CHAR_HEAD Then GoTo NextLine

                ' Only the first character selects the parser; lines with any other first
                ' character are ignored.
                Select Case LineTemp.Substring(0, 1)
                    Case "C" '   全体設定
                        AnalyzeM_C(LineTemp, tTempMain)
                    Case "E" '   アクセス拒否設定(実行直後の)場合の設定
                        AnalyzeM_E(LineTemp, tTempMain)
                    Case "F" '   分割媒体ごとの設定
                        ' Each F line appends one medium, so the order of F lines fixes the medium
                        ' indices used below and by WriteMediaSettings.
                        AnalyzeM_F(LineTemp, tTempMain)
                End Select

NextLine:
            End While
            SR.Close()
            SR.Dispose()

            ' The main settings are handed out before the medium files are read, so the caller
            ' already has them when IsReadSeparate is False or a later medium file fails to parse.
            tSettingMain = tTempMain

            ' Without IsReadSeparate no medium file is opened and tSettingsSeparate keeps its
            ' incoming value.
            If IsReadSeparate = False Then
                Return True
            End If

            '分割設定の読込み
            Dim isInit As Boolean = True
            ' isInit turns False when an SF line names no backup object (AnalyzeS_Common sets it
            ' through its ByRef parameter) and True again at the next SF line; while it is False,
            ' DF, RD, RF and DS lines are skipped. iCount is the FolderInstruction counter that
            ' AnalyzeS_DF raises before use, so starting at -1 makes the first SF block's DF land
            ' on offset 0.
            Dim iCount As Integer = 0
            Dim iFMB As Integer = 0

            tTempSeparate = Nothing

            ' One result slot per F record, in the same order, grown by one with ReDim Preserve on
            ' each pass; example: three F records give indices 0 to 2 matching
            ' tTempMain.tSeparateFile.
            For iFMB = 0 To tTempMain.tSeparateFile.Count - 1
                ' The counter restarts for each medium file, so each file's FolderInstruction
                ' entries are counted from offset 0 again.
                iCount = -1

                If tTempSeparate Is Nothing Then
                    ReDim tTempSeparate(0)
                Else
                    ReDim Preserve tTempSeparate(tTempSeparate.Length)
                End If
                ' The new slot gets the six default kinds before its file is opened, so a medium
                ' whose file is missing still yields a default entry rather than an empty one.
                tTempSeparate(UBound(tTempSeparate)).Initialize()

                ' A missing medium file is not an error; the slot keeps its defaults and its
                ' FileName stays empty.
                If IO.File.Exists(IO.Path.Combine(SettingPath, tTempMain.tSeparateFile(iFMB).FileName)) = False Then Continue For

                SR = New StreamReader(IO.Path.Combine(SettingPath, tTempMain.tSeparateFile(iFMB).FileName), System.Text.Encoding.UTF8)

                ' Remembers the kind of the most recent S line, so the D and R lines after it are
                ' attached to that kind.
                Dim enmFMB As CommonFunc.enmBackupKind

                While SR.EndOfStream = False
                    LineTemp = SR.ReadLine

                    ' Blank lines are skipped here before the first character is examined.
                    If LineTemp = "" Then GoTo INextLine

                    If LineTemp.Substring(0, 1) = CHAR_HEAD Then GoTo INextLine

                    ' The tag is the whole first field, so the two-letter tags below are matched
                    ' exactly.
                    LineSplit = Split(LineTemp, CHAR_LIMIT_1)

                    Select Case LineSplit(0)
                        Case "I"
                            '分割の設定
                            AnalyzeS_I(LineTemp, tTempMain.tSeparateFile(iFMB).FileName, tTempSeparate(iFMB))
                        Case "SD"
                            ' SD, SE, SG and SP share one parser and differ only in the kind,
                            ' which becomes the slot index.
                            enmFMB = CommonFunc.enmBackupKind.Instant
                            AnalyzeS_Common(LineTemp, enmFMB, tTempSeparate(iFMB))
                        Case "SE"
                            enmFMB = CommonFunc.enmBackupKind.EveryWeek
                            AnalyzeS_Common(LineTemp, enmFMB, tTempSeparate(iFMB))
                        Case "SG"
                            enmFMB = CommonFunc.enmBackupKind.Regularly
                            AnalyzeS_Common(LineTemp, enmFMB, tTempSeparate(iFMB))
                        Case "SP"
                            enmFMB = CommonFunc.enmBackupKind.Timer
                            AnalyzeS_Common(LineTemp, enmFMB, tTempSeparate(iFMB))
                        Case "SM"
                            ' SM and SB share a parser that also reads the per-object trash flag
                            ' for mail and the fixed token list for browser.
                            enmFMB = CommonFunc.enmBackupKind.Mailer
                            AnalyzeS_SMSB(LineTemp, enmFMB, tTempSeparate(iFMB))
                        Case "SB"
                            enmFMB = CommonFunc.enmBackupKind.Browser
                            AnalyzeS_SMSB(LineTemp, enmFMB, tTempSeparate(iFMB))
                        Case "SF"
                            ' Every SF line resets isInit before parsing; AnalyzeS_Common may then
                            ' set it back to False when the line names no backup object.
                            isInit = True
                            enmFMB = CommonFunc.enmBackupKind.FolderInstruction
                            AnalyzeS_Common(LineTemp, enmFMB, tTempSeparate(iFMB), isInit)
                        ' DF is applied to the kind of the last S line; for FolderInstruction it
                        ' also advances iCount.
                        Case "DF"
                            '保存設定等の場合で共通の場合
                            If isInit = True Then AnalyzeS_DF(LineTemp, enmFMB, tTempSeparate(iFMB), iCount)
                        ' DM is accepted only after an SM line, so it can only change the Mailer
                        ' slot.
                        Case "DM"
                            '保存設定等の場合でメールの場合
                            If enmFMB = enmBackupKind.Mailer Then AnalyzeS_DM(LineTemp, enmFMB, tTempSeparate(iFMB))
                        ' DB is accepted only after an SB line, so it can only change the Browser
                        ' slot.
                        Case "DB"
                            '保存設定等の場合でブラウザの場合
                            If enmFMB = enmBackupKind.Browser Then AnalyzeS_DB(LineTemp, enmFMB, tTempSeparate(iFMB))
                        ' RD and RF share one parser, which itself ignores them for Mailer and
                        ' Browser.
                        Case "RD", "RF"
                            '拒否フォルダ/拒否ファイルの場合
                            If isInit = True Then AnalyzeS_RDRF(LineTemp, enmFMB, tTempSeparate(iFMB), iCount)
                        ' DS goes to the kind of the last S line, and for FolderInstruction to the
                        ' last entry in the list.
                        Case "DS"
                            '保存設定等の場合で、詳細設定がある場合
                            If isInit = True Then AnalyzeS_DS(LineTemp, enmFMB, tTempSeparate(iFMB))
                    End Select

INextLine:
                End While
                SR.Close()
                SR.Dispose()
            Next
            ' With no F records the loop never runs and tSettingsSeparate receives Nothing.
            tSettingsSeparate = tTempSeparate


            Return True

        Catch ex As Exception
            ' Parse failures, such as a non-numeric field reaching CInt inside a helper, surface
            ' here as an ApplicationException whose message ends with the method names of both
            ' levels.
            Throw New ApplicationException(ex.Message & ControlChars.CrLf & Reflection.MethodBase.GetCurrentMethod.Name)
        Finally
            ' A reader left open by a failed parse is closed here, so the file is not kept locked.
            If SR IsNot Nothing Then SR.Dispose()
        End Try
    End Function

    '-----------------------------------------------------------------------------
    '　メソッド：Write
    '-----------------------------------------------------------------------------
    '　機能：設定ファイルを書き込む
    '　引数：SettingPath    I   設定ファイルのパス
    '　　　：IsWriteSeparate   I   True:分割設定ファイルも書込む
    '　　　：tSettingMain   I   Mainの設定
    '　　　：tSettingsSeparate() I  Separateの設定
    '　　　：IndexTabOfBackupFrom(Optional Default=-1)
    '　　　　               I  上級者モードで書込む時の Tab番号 -1:共通設定
    '　戻値：True        O   正常終了
    '-----------------------------------------------------------------------------
    Public Function Write(ByVal SettingPath As String, ByVal IsWriteSeparate As Boolean, _
                          ByVal tSettingMain As typSettingMain, ByVal tSettingsSeparate() As typSeparateSettings, _
                          Optional ByVal IndexTabOfBackupFrom As Integer = -1) As Boolean
        ' One writer variable serves every temp file in turn; the Finally block disposes the last
        ' one still referenced.
        Dim ws As StreamWriter = Nothing
        Dim tempFiles() As String
        Dim lastIndex As Integer
        Dim firstIndex As Integer

        Try
            '書込み先フォルダがなければ、フォルダの作成
            If Directory.Exists(SettingPath) = False Then
                ' Creates the settings folder, including missing parent folders, before anything
                ' is written.
                Directory.CreateDirectory(CommonFunc.AddFolderSlash(SettingPath))
            End If

            ' With IsWriteSeparate False only common.cfg is rewritten and all medium files stay as
            ' they are.
            If IsWriteSeparate = False Then GoTo WriteS

            ' Returns False before anything is written, common.cfg included, when separate writing
            ' is requested without settings.
            If tSettingsSeparate Is Nothing Then Return False

            '設定ファイル ReDim
            ReDim tempFiles(tSettingsSeparate.Length - 1)

            ' tempFiles holds one temp file per medium index. Slots outside firstIndex..lastIndex stay
            ' Nothing and the copy loop skips them, so the files of other media are left as they
            ' are. Example: with three media and IndexTabOfBackupFrom 1, only
            ' tSettingsSeparate(1).FileName is written. The index must be below
            ' tSettingsSeparate.Length.
            If IndexTabOfBackupFrom >= 0 Then
                firstIndex = IndexTabOfBackupFrom
                lastIndex = IndexTabOfBackupFrom
            Else
                firstIndex = 0
                lastIndex = tSettingsSeparate.Length - 1
            End If

            For iMedia As Integer = firstIndex To lastIndex
                ' An entry whose FileName is Nothing or empty produces no file and leaves its
                ' tempFiles slot Nothing.
                If tSettingsSeparate(iMedia).FileName Is Nothing = False Then
                    If tSettingsSeparate(iMedia).FileName = "" Then GoTo NextWrite


                    ' GetTempFileName creates a new empty file with a unique name, so OpenWrite
                    ' starts on an empty file and no old content can remain at its end.
                    tempFiles(iMedia) = My.Computer.FileSystem.GetTempFileName()
                    ws = New StreamWriter(IO.File.OpenWrite(tempFiles(iMedia)), System.Text.Encoding.UTF8)

                    '分割媒体の設定
                    WriteS_I(ws, tSettingsSeparate(iMedia))

                    '各分割媒体の設定の書き込み
                    If WriteS_Common(ws, enmBackupKind.Instant, tSettingsSeparate(iMedia).tSetting(enmBackupKind.Instant)) Then
                        WriteS_DF(ws, enmBackupKind.Instant, tSettingsSeparate(iMedia).tSetting(enmBackupKind.Instant))
                        WriteS_RD(ws, enmBackupKind.Instant, tSettingsSeparate(iMedia).tSetting(enmBackupKind.Instant))
                        WriteS_RF(ws, enmBackupKind.Instant, tSettingsSeparate(iMedia).tSetting(enmBackupKind.Instant))
                        WriteS_DS(ws, enmBackupKind.Instant, tSettingsSeparate(iMedia).tSetting(enmBackupKind.Instant))
                    End If

                    If WriteS_Common(ws, enmBackupKind.EveryWeek, tSettingsSeparate(iMedia).tSetting(enmBackupKind.EveryWeek)) Then
                        WriteS_DF(ws, enmBackupKind.EveryWeek, tSettingsSeparate(iMedia).tSetting(enmBackupKind.EveryWeek))
                        WriteS_RD(ws, enmBackupKind.EveryWeek, tSettingsSeparate(iMedia).tSetting(enmBackupKind.EveryWeek))
                        WriteS_RF(ws, enmBackupKind.EveryWeek, tSettingsSeparate(iMedia).tSetting(enmBackupKind.EveryWeek))
                        WriteS_DS(ws, enmBackupKind.EveryWeek, tSettingsSeparate(iMedia).tSetting(enmBackupKind.EveryWeek))
                    End If

                    If WriteS_Common(ws, enmBackupKind.Regularly, tSettingsSeparate(iMedia).tSetting(enmBackupKind.Regularly)) Then
                        WriteS_DF(ws, enmBackupKind.Regularly, tSettingsSeparate(iMedia).tSetting(enmBackupKind.Regularly))
                        WriteS_RD(ws, enmBackupKind.Regularly, tSettingsSeparate(iMedia).tSetting(enmBackupKind.Regularly))
                        WriteS_RF(ws, enmBackupKind.Regularly, tSettingsSeparate(iMedia).tSetting(enmBackupKind.Regularly))
                        WriteS_DS(ws, enmBackupKind.Regularly, tSettingsSeparate(iMedia).tSetting(enmBackupKind.Regularly))
                    End If

                    If WriteS_Common(ws, enmBackupKind.Timer, tSettingsSeparate(iMedia).tSetting(enmBackupKind.Timer)) Then
                        WriteS_DF(ws, enmBackupKind.Timer, tSettingsSeparate(iMedia).tSetting(enmBackupKind.Timer))
                        WriteS_RD(ws, enmBackupKind.Timer, tSettingsSeparate(iMedia).tSetting(enmBackupKind.Timer))
                        WriteS_RF(ws, enmBackupKind.Timer, tSettingsSeparate(iMedia).tSetting(enmBackupKind.Timer))
                        WriteS_DS(ws, enmBackupKind.Timer, tSettingsSeparate(iMedia).tSetting(enmBackupKind.Timer))
                    End If

                    ' The mail and browser blocks carry no DF, RD or RF records, matching what
                    ' Read accepts for these kinds.
                    If WriteS_SM(ws, enmBackupKind.Mailer, tSettingsSeparate(iMedia).tSetting(enmBackupKind.Mailer)) Then
                        WriteS_DM(ws, enmBackupKind.Mailer, tSettingsSeparate(iMedia).tSetting(enmBackupKind.Mailer))
                        WriteS_DS(ws, enmBackupKind.Mailer, tSettingsSeparate(iMedia).tSetting(enmBackupKind.Mailer))
                    End If
                    If WriteS_SB(ws, enmBackupKind.Browser, tSettingsSeparate(iMedia).tSetting(enmBackupKind.Browser)) Then
                        WriteS_DB(ws, enmBackupKind.Browser, tSettingsSeparate(iMedia).tSetting(enmBackupKind.Browser))
                        WriteS_DS(ws, enmBackupKind.Browser, tSettingsSeparate(iMedia).tSetting(enmBackupKind.Browser))
                    End If

                    ' Walks the whole list but writes only FolderInstruction entries, chosen by
                    ' their BackupKind field.
                    For Each tSetting As typSetting In tSettingsSeparate(iMedia).tSetting
                        If tSetting.BackupKind = enmBackupKind.FolderInstruction Then
                            If WriteS_Common(ws, enmBackupKind.FolderInstruction, tSetting) Then
                                WriteS_DF(ws, enmBackupKind.FolderInstruction, tSetting)
                                WriteS_RD(ws, enmBackupKind.FolderInstruction, tSetting)
                                WriteS_RF(ws, enmBackupKind.FolderInstruction, tSetting)
                                WriteS_DS(ws, enmBackupKind.FolderInstruction, tSetting)
                            End If
                        End If
                    Next
                    ' Closed before the copy pass below so every temp file is complete and
                    ' released.
                    ws.Close()
                    ws.Dispose()
                End If
NextWrite:
            Next

            ' Copying starts only after every selected medium file has been written, so an
            ' exception while building any of them leaves all existing medium files unchanged.
            For iMedia As Integer = 0 To tempFiles.Length - 1
                If tempFiles(iMedia) Is Nothing = False Then
                    If tempFiles(iMedia) = "" Then GoTo NextWrite2
                    ' Overwrites the medium file in SettingPath named after the entry's FileName,
                    ' then deletes the temp file.
                    IO.File.Copy(tempFiles(iMedia), IO.Path.Combine(SettingPath, tSettingsSeparate(iMedia).FileName), True)
                    IO.File.Delete(tempFiles(iMedia))
                End If
NextWrite2:
            Next

WriteS:
            '共通設定の書込み
            Dim setFile As String = My.Computer.FileSystem.GetTempFileName

            ' common.cfg is always rewritten last, after the medium files, whichever path led
            ' here.
            ws = New StreamWriter(IO.File.OpenWrite(setFile), System.Text.Encoding.UTF8)

            WriteRecordM_C(ws, tSettingMain)
            WriteRecordM_E(ws, tSettingMain)
            ' Unlike WriteMediaSettings, all F records are written here, each with the PassPhrase
            ' as stored.
            WriteRecordM_F(ws, tSettingMain)

            ws.Close()
            ws.Dispose()

            ' Overwrites common.cfg in SettingPath and removes the temp file.
            IO.File.Copy(setFile, Path.Combine(SettingPath, "common.cfg"), True)
            IO.File.Delete(setFile)

            Return True
        Catch ex As Exception
            Throw New ApplicationException(ex.Message & ControlChars.CrLf & Reflection.MethodBase.GetCurrentMethod.Name)
        Finally
            ' A writer left open by a failed record writer is closed here.
            If ws IsNot Nothing Then ws.Dispose()
        End Try
    End Function
#End Region

#Region "頭初文字読み込み解析"
    '-----------------------------------------------------------------------------
    '　メソッド：AnalyzeM_C
    '-----------------------------------------------------------------------------
    '　機能：設定ファイル(common.cfg)を解析する。この場合、頭文字はCでCommon情報を指す
    '　引数：strAnalyze     I   解析する文字列
    '　　　：tReadMain      O   読込んだ設定
    '　戻値：なし
    '-----------------------------------------------------------------------------
    Private Sub AnalyzeM_C(ByVal strAnalyze As String, ByRef tReadMain As typSettingMain)
        ' Parses "C|hide|update|onegen|logpath|interval|patterns|relext"; a line with fewer than
        ' eight fields is ignored and leaves the defaults. Example:
        ' "C|0|1|0|d:\log|30|*.lnk,*.tmp|.abk" gives IsRejectHideFile True, IsUpdateProg False,
        ' IsOneGeneration False, SaveLogInterval 30 and the two patterns.
        Try
            Dim AnalyzedLine() As String

            AnalyzedLine = Split(strAnalyze, CHAR_LIMIT_1)

            If AnalyzedLine.Length < 8 Then
                Exit Sub
            End If

            ' The first two flags are stored inverted, mirroring WriteRecordM_C; since
            ' ChgBinToBool gives False for anything but "1", any other text here yields True.
            tReadMain.IsRejectHideFile = Not (ChgBinToBool(AnalyzedLine(1)))
            tReadMain.IsUpdateProg = Not (ChgBinToBool(AnalyzedLine(2)))
            tReadMain.IsOneGeneration = ChgBinToBool(AnalyzedLine(3))
            tReadMain.LogPath = AnalyzedLine(4)
            ' CInt throws on a non-numeric interval, which the Catch turns into an
            ' ApplicationException.
            tReadMain.SaveLogInterval = CInt(AnalyzedLine(5))

            ' An empty pattern field keeps the default list from Initialize instead of clearing
            ' it.
            If AnalyzedLine(6) = "" Then GoTo NextLine

            Dim strExt() As String

            ' Each comma-separated item is trimmed but not lowercased; example: "*.lnk, *.tmp"
            ' gives "*.lnk" and "*.tmp".
            strExt = Split(AnalyzedLine(6), CHAR_LIMIT_3)

            ' A non-empty field replaces the whole list, so default patterns missing from the file
            ' are dropped; AddExtName can add them back.
            tReadMain.RejectExtName.Clear()

            If strExt Is Nothing Then GoTo NextLine

            For i As Integer = 0 To UBound(strExt)
                tReadMain.RejectExtName.Add(strExt(i).Trim)
            Next
NextLine:

            ' RelationExt is taken as written, even when empty.
            tReadMain.RelationExt = AnalyzedLine(7)

        Catch ex As Exception
            Throw New ApplicationException(ex.Message & ControlChars.CrLf & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    '-----------------------------------------------------------------------------
    '　メソッド：AnalyzeM_E
    '-----------------------------------------------------------------------------
    '　機能：設定ファイル(common.cfg)を解析する。この場合、頭文字はEで再アクセス情報を指す
    '　引数：strAnalyze     I   解析する文字列
    '　　　：tReadMain      O   読込んだ設定
    '　戻値：なし
    '-----------------------------------------------------------------------------
    Private Sub AnalyzeM_E(ByVal strAnalyze As String, ByRef tReadMain As typSettingMain)
        ' Parses "E|path" and adds one rejected path; fields after the second are ignored.
        ' Example: "E|C:\Data" adds "c:\data" to RejectFolderName, and "E|thumbs.db" adds
        ' "thumbs.db" to RejectFileName.
        Try
            Dim AnalyzedLine() As String
            Dim RejectFolderName As String
            Dim RejectFileName As String

            AnalyzedLine = Split(strAnalyze, CHAR_LIMIT_1)

            If AnalyzedLine.Length < 2 Then
                Exit Sub
            End If

            '同じフォルダ名/ファイル名が登録されている場合は、再登録は行わない
            For Each RejectFolderName In tReadMain.RejectFolderName
                ' A path already present in either list, compared in lower case, is not added
                ' again; this also covers the defaults from Initialize.
                If RejectFolderName.ToLower = AnalyzedLine(1).ToLower Then
                    Exit Sub
                End If
            Next

            For Each RejectFileName In tReadMain.RejectFileName
                If RejectFileName.ToLower = AnalyzedLine(1).ToLower Then
                    Exit Sub
                End If
            Next

            ' A path with a root, such as "c:\x" or "\x", counts as a folder and one without a
            ' root as a file name; both are stored lowercased.
            If Path.GetPathRoot(AnalyzedLine(1)) <> "" Then
                tReadMain.RejectFolderName.Add(AnalyzedLine(1).ToLower)
            Else
                tReadMain.RejectFileName.Add(AnalyzedLine(1).ToLower)
            End If
        Catch ex As Exception
            Throw New ApplicationException(ex.Message & ControlChars.CrLf & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    '-----------------------------------------------------------------------------
    '　メソッド：AnalyzeM_F
    '-----------------------------------------------------------------------------
    '　機能：設定ファイル(common.cfg)を解析する。この場合、頭文字はFで分割媒体の設定値
    '　引数：strAnalyze     I   解析する文字列
    '　　　：tReadMain      O   読込んだ設定
    '　戻値：なし
    '-----------------------------------------------------------------------------
    Private Sub AnalyzeM_F(ByVal strAnalyze As String, ByRef tReadMain As typSettingMain)
        ' Parses "F|enc|pass|comp|file|folder|nick|comment" into one medium; a line with fewer
        ' than eight fields adds no medium, so no medium file is read for it. Every field of the
        ' new structure is set here, so it is appended without calling Initialize, and PassPhrase
        ' is kept exactly as stored in the file.
        Try
            Dim AnalyzedLine() As String

            AnalyzedLine = Split(strAnalyze, CHAR_LIMIT_1)

            If AnalyzedLine.Length < 8 Then
                Exit Sub
            End If

            With tReadMain
                Dim tSeparateFile As typSeparateFile

                tSeparateFile.IsEncryption = ChgBinToBool(AnalyzedLine(1))
                tSeparateFile.PassPhrase = AnalyzedLine(2)
                tSeparateFile.IsCompress = ChgBinToBool(AnalyzedLine(3))
                tSeparateFile.FileName = AnalyzedLine(4)
                tSeparateFile.BackupToFolder = AnalyzedLine(5)
                tSeparateFile.Nickname = AnalyzedLine(6)
                ' RS characters written by WriteRecordM_F or WriteMediaSettings turn back into
                ' line breaks.
                tSeparateFile.Comment = AnalyzedLine(7).Replace(Chr(&H1E), ControlChars.CrLf) 'ControlChars.CrLfに変換

                ' Appending keeps file order, which fixes each medium's index.
                tReadMain.AddSeparateFile(tSeparateFile)
            End With
        Catch ex As Exception
            Throw New ApplicationException(ex.Message & ControlChars.CrLf & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
#End Region

#Region "書き込み関連"
    '-----------------------------------------------------------------------------
    '　メソッド：WriteRecordM_C
    '-----------------------------------------------------------------------------
    '　機能：設定ファイル(common.cfg)の共通設定部を書き込む
    '　引数：sw      I   setingをwirteするStreamWriter
    '　　　：tSettingMain      I   設定内容
    '　戻値：なし
    '-----------------------------------------------------------------------------
    Private Sub WriteRecordM_C(ByVal sw As StreamWriter, ByVal tSettingMain As typSettingMain)
        ' Writes "C|hide|update|onegen|logpath|interval|patterns|relext", the layout AnalyzeM_C
        ' reads. Example: IsRejectHideFile True, IsUpdateProg True, IsOneGeneration False, LogPath
        ' "d:\log", interval 30, patterns {"*.lnk","*.part"} and ".abk" give
        ' "C|0|0|0|d:\log|30|*.lnk,*.part|.abk".
        Try
            Dim StrLine As String = ""
            Dim tmpExt As String

            StrLine = ""

            '共通設定
            StrLine = "C|"
            ' Inverted flags: True is written "0" and False "1", and AnalyzeM_C inverts them back.
            StrLine &= ChgBoolToBin(Not (tSettingMain.IsRejectHideFile)) & "|"
            StrLine &= ChgBoolToBin(Not (tSettingMain.IsUpdateProg)) & "|"
            StrLine &= ChgBoolToBin(tSettingMain.IsOneGeneration) & "|"
            StrLine &= tSettingMain.LogPath & "|"
            StrLine &= tSettingMain.SaveLogInterval.ToString() & "|"

            '拒否拡張子
            tmpExt = ""
            ' Builds "a,b,c," and drops the last comma below; an empty list gives an empty field,
            ' which AnalyzeM_C reads as keeping the defaults.
            For i As Integer = 0 To tSettingMain.RejectExtName.Count - 1
                tmpExt &= tSettingMain.RejectExtName(i) & CHAR_LIMIT_3
            Next

            If tmpExt.Length <> 0 Then
                If tmpExt.Substring(tmpExt.Length - 1, 1) = CHAR_LIMIT_3 Then
                    tmpExt = tmpExt.Substring(0, tmpExt.Length - 1)
                End If
            End If

            StrLine &= tmpExt & "|"

            '使用者復元時の関連付ける拡張子(デフォルト値は .abk)
            StrLine &= tSettingMain.RelationExt

            ' RelationExt is the last field, so no trailing "|" is added.
            sw.WriteLine(StrLine)
        Catch ex As Exception
            Throw New ApplicationException(ex.Message & ControlChars.CrLf & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    '-----------------------------------------------------------------------------
    '　メソッド：WriteRecordM_E
    '-----------------------------------------------------------------------------
    '　機能：設定ファイル(common.cfg)の読込時アクセス拒否設定部を書き込む
    '　引数：sw      I   setingをwirteするStreamWriter
    '　　　：tSettingMain      I   設定内容
    '　戻値：なし
    '-----------------------------------------------------------------------------
    Private Sub WriteRecordM_E(ByVal sw As StreamWriter, ByVal tSettingMain As typSettingMain)
        ' Writes one "E|path" line per rejected folder and then per rejected file, lowercased, and
        ' nothing when both lists are empty. On reading, AnalyzeM_E sorts each path by whether it
        ' has a root, not by the list it came from.
        Try
            Dim StrLine As String

            If tSettingMain.RejectFolderName.Count = 0 AndAlso tSettingMain.RejectFileName.Count = 0 Then Exit Sub

            StrLine = ""
            For Each RejectFolderName As String In tSettingMain.RejectFolderName
                StrLine = "E|" & RejectFolderName.ToLower
                sw.WriteLine(StrLine)
            Next

            '再度アクセス拒否ファイル設定
            For Each FileName As String In tSettingMain.RejectFileName
                StrLine = "E|" & FileName.ToLower
                sw.WriteLine(StrLine)
            Next
        Catch ex As Exception
            Throw New ApplicationException(ex.Message & ControlChars.CrLf & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    '-----------------------------------------------------------------------------
    '　メソッド：WriteRecordM_F
    '-----------------------------------------------------------------------------
    '　機能：設定ファイル(common.cfg)の分割媒体名設定部を書き込む
    '　引数：sw      I   setingをwirteするStreamWriter
    '　　　：tSettingMain      I   設定内容
    '　戻値：なし
    '-----------------------------------------------------------------------------
    Private Sub WriteRecordM_F(ByVal sw As StreamWriter, ByVal tSettingMain As typSettingMain)
        ' Writes one F record per medium in list order with the PassPhrase as stored, so Read
        ' rebuilds the same indices; a Nothing list writes no F lines.
        Try
            Dim StrLine As String

            If tSettingMain.tSeparateFile Is Nothing Then Exit Sub

            StrLine = ""

            For iSeparate As Integer = 0 To tSettingMain.tSeparateFile.Count - 1
                With tSettingMain.tSeparateFile(iSeparate)
                    ' Line breaks in the comment become RS so each medium stays on one line;
                    ' example: "a", CrLf, "b" is written as "a", RS, "b".
                    StrLine = "F|" & ChgBoolToBin(.IsEncryption) & "|" & .PassPhrase & "|" & ChgBoolToBin(.IsCompress) & "|" & .FileName & "|" & .BackupToFolder & "|" & .Nickname & "|" & .Comment.Replace(ControlChars.CrLf, Chr(&H1E))
                End With
                sw.WriteLine(StrLine)
            Next
        Catch ex As Exception
            Throw New ApplicationException(ex.Message & ControlChars.CrLf & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    '-----------------------------------------------------------------------------
    '　メソッド：WriteS_I
    '-----------------------------------------------------------------------------
    '　機能：設定ファイルの基本情報を書き込む
    '　引数：sw      I   setingをwirteするStreamWriter
    '　　　：tSettingsSeparate      I   設定内容
    '-----------------------------------------------------------------------------
    Private Sub WriteS_I(ByVal sw As StreamWriter, ByVal tSettingsSeparate As typSeparateSettings)
        ' Writes "I|version|TotalUpdate|SepareteUpdate|mediatype", the five fields AnalyzeS_I
        ' needs.
        Try
            Dim strLine As String

            strLine = "I|"
            '書込み時にはバージョンを変更する
            Dim ver As FileVersionInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location)
            strLine &= ver.FileVersion.ToString & "|"

            strLine &= tSettingsSeparate.TotalUpdate.ToString & "|"
            strLine &= tSettingsSeparate.SepareteUpdate.ToString & "|"
            ' MediaType is written as its numeric enum value.
            strLine &= DumpMediaType(tSettingsSeparate.MediaType)
            sw.WriteLine(strLine)
        Catch ex As Exception
            Throw New ApplicationException(ex.Message & ControlChars.CrLf & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    '-----------------------------------------------------------------------------
    '　メソッド：WriteS_Common
    '-----------------------------------------------------------------------------
    '　機能：設定ファイル(媒体別バックアップ情報)を書き込む
    '　戻値：True    常にTrue
    '-----------------------------------------------------------------------------
    Private Function WriteS_Common(ByVal sw As StreamWriter, ByVal enmFMB As CommonFunc.enmBackupKind, ByVal tSetting As typSetting) As Boolean
        ' Writes "tag|active|objects...|speed|auto|timestamp" for the four fixed folder kinds and
        ' FolderInstruction; Mailer and Browser have their own writers. Example: Instant, active,
        ' object "d:\docs", speed 3, AutoCompleter 2 and TimeStampFAT 1 give "SD|1|d:\docs|3|2|1".
        ' AnalyzeS_Common reads the object from field 2 and the three numbers from fields 3 to 5.
        ' It always returns True, so callers always write the following D and R records.
        Try
            Dim strLine As String
            Dim tmp As String

            strLine = ""
            Select Case enmFMB
                Case enmBackupKind.Instant
                    strLine = "SD|" & IIf(tSetting.IsDoAct, "1", "0").ToString & "|"
                Case enmBackupKind.EveryWeek
                    strLine = "SE|" & IIf(tSetting.IsDoAct, "1", "0").ToString & "|"
                Case enmBackupKind.Regularly
                    strLine = "SG|" & IIf(tSetting.IsDoAct, "1", "0").ToString & "|"
                Case enmBackupKind.Timer
                    strLine = "SP|" & IIf(tSetting.IsDoAct, "1", "0").ToString & "|"
                Case enmBackupKind.FolderInstruction
                    strLine = "SF|" & IIf(tSetting.IsDoAct, "1", "0").ToString & "|"
            End Select

            ' Each backup object gets its own field, in list order.
            For Each tmp In tSetting.BackupObject
                strLine &= tmp & "|"
            Next

            strLine &= tSetting.BackupSpeed.ToString & "|"

            strLine &= tSetting.AutoCompleter.ToString & "|"

            strLine &= tSetting.TimeStampFAT.ToString & "|"

            '最後の文字が|の場合は、それを除く
            If strLine.Substring(strLine.Length - 1, 1) = CHAR_LIMIT_1 Then strLine = strLine.Substring(0, strLine.Length - 1)

            sw.WriteLine(strLine)

            Return True
        Catch ex As Exception
            Throw New ApplicationException(ex.Message & ControlChars.CrLf & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    '-----------------------------------------------------------------------------
    '　メソッド：WriteS_SM
    '-----------------------------------------------------------------------------
    '　機能：設定ファイル(メール)を書き込む
    '　戻値：True    常にTrue
    '-----------------------------------------------------------------------------
    Private Function WriteS_SM(ByVal sw As StreamWriter, ByVal enmFMB As CommonFunc.enmBackupKind, ByVal tSetting As typSetting) As Boolean
        ' Writes "SM|active|name:flag...|speed|auto|timestamp"; each object's flag is "0" when its
        ' IsNotRejectTrash entry is True and "1" when False, the mapping AnalyzeS_SMSB reverses.
        ' Example: object "acct" with flag False, speed 3, AutoCompleter 2 and TimeStampFAT 1 give
        ' "SM|1|acct:1|3|2|1". IsNotRejectTrash needs at least as many entries as BackupObject,
        ' otherwise the index throws and the Catch wraps it.
        Try
            Dim strLine As String
            Dim tmp As String
            Dim iCount As Integer

            strLine = "SM|"

            strLine &= IIf(tSetting.IsDoAct, "1", "0").ToString & "|"

            iCount = 0
            For Each tmp In tSetting.BackupObject
                If tSetting.IsNotRejectTrash(iCount) Then
                    strLine &= tmp & ":0|"
                Else
                    strLine &= tmp & ":1|"
                End If
                iCount += 1
            Next

            strLine &= tSetting.BackupSpeed.ToString & "|"

            strLine &= tSetting.AutoCompleter.ToString & "|"

            strLine &= tSetting.TimeStampFAT.ToString & "|"

            '最後の文字が|の場合は、それを除く
            If strLine.Substring(strLine.Length - 1, 1) = CHAR_LIMIT_1 Then strLine = strLine.Substring(0, strLine.Length - 1)

            sw.WriteLine(strLine)

            Return True
        Catch ex As Exception
            Throw New ApplicationException(ex.Message & ControlChars.CrLf & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    '-----------------------------------------------------------------------------
    '　メソッド：WriteS_SB
    '-----------------------------------------------------------------------------
    '　機能：設定ファイル(ブラウザ)を書き込む
    '　戻値：True       常にTrue
    '-----------------------------------------------------------------------------
    Private Function WriteS_SB(ByVal sw As StreamWriter, ByVal enmFMB As CommonFunc.enmBackupKind, ByVal tSetting As typSetting) As Boolean
        ' Writes "SB|active|objects...|speed|auto|timestamp" without flags; AnalyzeS_SMSB reads
        ' back only objects spelled exactly IE or FF, and the first other field ends its object
        ' list.
        Try
            Dim strLine As String
            Dim tmp As String

            strLine = "SB|"

            strLine &= IIf(tSetting.IsDoAct, "1", "0").ToString & "|"

            For Each tmp In tSetting.BackupObject
                strLine &= tmp & "|"
            Next
            strLine &= tSetting.BackupSpeed.ToString & "|"

            strLine &= tSetting.AutoCompleter.ToString & "|"

            strLine &= tSetting.TimeStampFAT.ToString & "|"

            '最後の文字が|の場合は、それを除く
            If strLine.Substring(strLine.Length - 1, 1) = CHAR_LIMIT_1 Then strLine = strLine.Substring(0, strLine.Length - 1)

            sw.WriteLine(strLine)

            Return True
        Catch ex As Exception
            Throw New ApplicationException(ex.Message & ControlChars.CrLf & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    '-----------------------------------------------------------------------------
    '　メソッド：WriteS_DF
    '-----------------------------------------------------------------------------
    '　機能：設定ファイル(フォルダの保存設定)を書き込む
    '-----------------------------------------------------------------------------
    Private Sub WriteS_DF(ByVal sw As StreamWriter, ByVal enmFMB As CommonFunc.enmBackupKind, ByVal tSetting As typSetting)
        ' Writes "DF|kind|generations|deletemode|security" for the folder kinds; the kind enum
        ' becomes its number and SecurityMode "1" or "0". With the Initialize defaults the line is
        ' "DF|<kind number>|3|0|0". AnalyzeS_DF needs all five fields.
        Try
            Dim strLine As String

            strLine = "DF|"

            strLine &= DumpKindFolder(tSetting.BackupKindFolder) & "|"
            strLine &= tSetting.SaveGeneration.ToString & "|"
            strLine &= tSetting.DeleteMode.ToString & "|"
            strLine &= ChgBoolToBin(tSetting.SecurityMode) & "|"

            '最後の文字が|の場合は、それを除く
            If strLine.Substring(strLine.Length - 1, 1) = CHAR_LIMIT_1 Then strLine = strLine.Substring(0, strLine.Length - 1)

            sw.WriteLine(strLine)
        Catch ex As Exception
            Throw New ApplicationException(ex.Message & ControlChars.CrLf & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    '-----------------------------------------------------------------------------
    '　メソッド：WriteS_DM
    '-----------------------------------------------------------------------------
    '　機能：設定ファイル(Mail)を書き込む
    '-----------------------------------------------------------------------------
    Private Sub WriteS_DM(ByVal sw As StreamWriter, ByVal enmFMB As CommonFunc.enmBackupKind, ByVal tSetting As typSetting)
        ' Writes "DM|kind|interval|generations|deletemode"; unlike DF, BackupInterval comes second
        ' and there is no security field. AnalyzeS_DM reads the same order, and with the defaults
        ' the line is "DM|<kind number>|3|3|0".
        Try
            Dim strLine As String

            strLine = "DM|"

            strLine &= DumpKindMailer(tSetting.BackupKindMailer) & "|"
            strLine &= tSetting.BackupInterval.ToString & "|"
            strLine &= tSetting.SaveGeneration.ToString & "|"
            strLine &= tSetting.DeleteMode.ToString & "|"

            '最後の文字が|の場合は、それを除く
            If strLine.Substring(strLine.Length - 1, 1) = CHAR_LIMIT_1 Then strLine = strLine.Substring(0, strLine.Length - 1)

            sw.WriteLine(strLine)
        Catch ex As Exception
            Throw New ApplicationException(ex.Message & ControlChars.CrLf & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    '-----------------------------------------------------------------------------
    '　メソッド：WriteS_DB
    '-----------------------------------------------------------------------------
    '　機能：設定ファイル(ブラウザの保存設定)を書き込む
    '-----------------------------------------------------------------------------
    Private Sub WriteS_DB(ByVal sw As StreamWriter, ByVal enmFMB As CommonFunc.enmBackupKind, ByVal tSetting As typSetting)
        ' Same layout as DM for the browser kind, read back by AnalyzeS_DB.
        Try
            Dim strLine As String

            strLine = "DB|"

            strLine &= DumpKindBrowser(tSetting.BackupKindBrowser) & "|"
            strLine &= tSetting.BackupInterval.ToString & "|"
            strLine &= tSetting.SaveGeneration.ToString & "|"
            strLine &= tSetting.DeleteMode.ToString & "|"

            '最後の文字が|の場合は、それを除く
            If strLine.Substring(strLine.Length - 1, 1) = CHAR_LIMIT_1 Then strLine = strLine.Substring(0, strLine.Length - 1)

            sw.WriteLine(strLine)
        Catch ex As Exception
            Throw New ApplicationException(ex.Message & ControlChars.CrLf & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    '-----------------------------------------------------------------------------
    '　メソッド：WriteS_RD
    '-----------------------------------------------------------------------------
    '　機能：設定ファイル(フォルダ拒否)を書き込む
    '-----------------------------------------------------------------------------
    Private Sub WriteS_RD(ByVal sw As StreamWriter, ByVal enmFMB As CommonFunc.enmBackupKind, ByVal tSetting As typSetting)
        ' Writes every rejected folder as its own field; example: {"a","b"} gives "RD|a|b". An
        ' empty list writes no line at all, so on reading the slot keeps the RejectFolder that
        ' typSetting.Initialize set up for that kind.
        Try
            Dim StrLine As String
            Dim RejectFolder As String

            StrLine = ""
            If tSetting.RejectFolder.Count = 0 Then Exit Sub

            StrLine = "RD|"
            For Each RejectFolder In tSetting.RejectFolder
                StrLine &= RejectFolder & CHAR_LIMIT_1
            Next

            '最後の文字が|の場合は、それを除く
            If StrLine.Substring(StrLine.Length - 1, 1) = CHAR_LIMIT_1 Then StrLine = StrLine.Substring(0, StrLine.Length - 1)

            sw.WriteLine(StrLine)
        Catch ex As Exception
            Throw New ApplicationException(ex.Message & ControlChars.CrLf & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    '-----------------------------------------------------------------------------
    '　メソッド：WriteS_RF
    '-----------------------------------------------------------------------------
    '　機能：設定ファイル(ファイル拒否)を書き込む
    '-----------------------------------------------------------------------------
    Private Sub WriteS_RF(ByVal sw As StreamWriter, ByVal enmFMB As CommonFunc.enmBackupKind, ByVal tSetting As typSetting)
        ' Same as WriteS_RD for rejected files; an empty list writes no RF line, and AnalyzeS_RDRF
        ' drops blank fields when reading.
        Try
            Dim StrLine As String
            Dim RejectFile As String

            StrLine = ""

            If tSetting.RejectFile.Count = 0 Then Exit Sub

            StrLine = "RF|"
            For Each RejectFile In tSetting.RejectFile
                StrLine &= RejectFile & CHAR_LIMIT_1
            Next

            '最後の文字が|の場合は、それを除く
            If StrLine.Substring(StrLine.Length - 1, 1) = CHAR_LIMIT_1 Then StrLine = StrLine.Substring(0, StrLine.Length - 1)

            sw.WriteLine(StrLine)
        Catch ex As Exception
            Throw New ApplicationException(ex.Message & ControlChars.CrLf & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    '-----------------------------------------------------------------------------
    '　メソッド：WriteS_DS
    '-----------------------------------------------------------------------------
    '　機能：設定ファイル(スケジュール詳細設定)を書き込む
    '-----------------------------------------------------------------------------
    Private Sub WriteS_DS(ByVal sw As StreamWriter, ByVal enmFMB As CommonFunc.enmBackupKind, ByVal tSetting As typSetting)
        ' Writes "DS|mode" followed by one "day/entry,entry" field for each day that has entries,
        ' using the array index as the day number. Example: mode 1, day 1 {"x"} and day 3
        ' {"a","b"} give "DS|1|1/x|3/a,b"; with no entries the line is just "DS|1". DayOfWeek must
        ' not be Nothing, which typSetting.Initialize provides.
        Try
            Dim StrLine As String
            Dim DayOfWeek() As List(Of String) = Nothing
            Dim DayOfWeekS As String

            StrLine = "DS|"

            StrLine &= tSetting.SchduleMode.ToString & "|"

            DayOfWeek = tSetting.DayOfWeek

            For i As Integer = 0 To DayOfWeek.Length - 1
                If DayOfWeek(i).Count <> 0 Then
                    StrLine &= i.ToString & "/"
                    For Each DayOfWeekS In DayOfWeek(i)
                        StrLine &= DayOfWeekS & ","

                    Next

                    '最後の文字が,の場合は、それを|に置き換える
                    If StrLine.Substring(StrLine.Length - 1, 1) = CHAR_LIMIT_3 Then
                        ' The day's trailing comma becomes "|" so the next day starts a new field;
                        ' the last "|" is stripped after the loop.
                        StrLine = StrLine.Substring(0, StrLine.Length - 1)
                        StrLine &= CHAR_LIMIT_1
                    End If
                End If
            Next

            '最後の文字が|の場合は、それを除く
            If StrLine.Substring(StrLine.Length - 1, 1) = CHAR_LIMIT_1 Then StrLine = StrLine.Substring(0, StrLine.Length - 1)

            sw.WriteLine(StrLine)
        Catch ex As Exception
            Throw New ApplicationException(ex.Message & ControlChars.CrLf & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
#End Region

#Region "変換関連"
    '-----------------------------------------------------------------------------
    '　メソッド：ChgBinToBool
    '-----------------------------------------------------------------------------
    '　機能：受け取った文字列をBoolean型に変換する
    '　戻値：True        I   受け取った文字列が"1"の場合はTrue, 文字列が"0"の場合はA  Falseを返す
    '-----------------------------------------------------------------------------
    Private Function ChgBinToBool(ByVal strTmp As String) As Boolean
        ' Only "1", after trimming, gives True; "0", any other text and Nothing (whose Trim throws
        ' and is caught) all give False.
        Try
            Select Case strTmp.Trim
                Case "0"
                    Return False
                Case "1"
                    Return True
                Case Else
                    Return False
            End Select
        Catch ex As Exception
            Return False
        End Try
    End Function

    '-----------------------------------------------------------------------------
    '　メソッド：ChgBoolToBin
    '-----------------------------------------------------------------------------
    '　機能：受け取ったBoolean型の値を文字列に変換する
    '　戻値：True        O   Booleanの値が、Trueであれば"1"を False であれば"0"を返す
    '-----------------------------------------------------------------------------
    Private Function ChgBoolToBin(ByVal IsValue As Boolean) As String
        ' Returns "1" for True and "0" for False, the counterpart of ChgBinToBool.
        Try
            If IsValue = False Then
                Return "0"
            ElseIf IsValue = True Then
                Return "1"
            Else
                Return "0"
            End If
        Catch ex As Exception
            Return "0"
        End Try
    End Function

    '-----------------------------------------------------------------------------
    '　メソッド：DumpKindFolder
    '-----------------------------------------------------------------------------
    '　機能：フォルダのバックアップ種類を数値に変換する
    '　戻値：Integer     O   種類の値
    '-----------------------------------------------------------------------------
    Private Function DumpKindFolder(ByVal e As CommonFunc.enmBackupKindFolder) As Integer
        ' Returns the enum's underlying number, which DF stores and GetEnumBackupKindFolder maps
        ' back when reading.
        Return e
    End Function

    '-----------------------------------------------------------------------------
    '　メソッド：DumpKindMailer
    '-----------------------------------------------------------------------------
    '　機能：メールのバックアップ種類を数値に変換する
    '　戻値：Integer     O   種類の値
    '-----------------------------------------------------------------------------
    Private Function DumpKindMailer(ByVal e As CommonFunc.enmBackupKindMailer) As Integer
        ' The number written into DM, mapped back by GetEnumBackupKindMailer.
        Return e
    End Function

    '-----------------------------------------------------------------------------
    '　メソッド：DumpKindBrowser
    '-----------------------------------------------------------------------------
    '　機能：ブラウザのバックアップ種類を数値に変換する
    '　戻値：Integer     O   種類の値
    '-----------------------------------------------------------------------------
    Private Function DumpKindBrowser(ByVal e As CommonFunc.enmBackupKindInternet) As Integer
        ' The number written into DB, mapped back by GetEnumBackupKindInternet.
        Return e
    End Function

    Private Function DumpMediaType(ByVal e As CommonFunc.enmMediaType) As Integer
        Return e
    End Function
#End Region

#Region "読込み関連"
    '-----------------------------------------------------------------------------
    '　メソッド：AnalyzeS_I
    '-----------------------------------------------------------------------------
    '　機能：設定ファイル(Separate)を解析する。
    '　引数：strAnalyze     I   解析する文字列
    '　　　：tReadSeparate  O   読込んだ設定
    '　戻値：なし
    '-----------------------------------------------------------------------------
    Private Sub AnalyzeS_I(ByVal strAnalyze As String, ByVal FileName As String, ByRef tReadSeparate As typSeparateSettings)
        ' Parses "I|version|total|separate|mediatype"; with fewer than five fields nothing
        ' changes. The FileName argument, taken from the medium's F record, is stored so that
        ' Write later writes the file under the same name.
        Try
            Dim AnalyzedLine() As String
            AnalyzedLine = Split(strAnalyze, CHAR_LIMIT_1)

            If AnalyzedLine.Length < 5 Then
                Exit Sub
            End If

            tReadSeparate.FileName = FileName
            ' Keeps the version found in the file; WriteS_I replaces it with the running version
            ' on the next write.
            tReadSeparate.FileVersion = AnalyzedLine(1)
            ' CInt throws on non-numeric counters, which ends Read with an ApplicationException.
            tReadSeparate.TotalUpdate = CInt(AnalyzedLine(2))
            tReadSeparate.SepareteUpdate = CInt(AnalyzedLine(3))


            tReadSeparate.MediaType = CommonFunc.GetEnumMediaType(CInt(AnalyzedLine(4)))

        Catch ex As Exception
            Throw New ApplicationException(ex.Message & ControlChars.CrLf & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    '-----------------------------------------------------------------------------
    '　メソッド：AnalyzeS_Common
    '-----------------------------------------------------------------------------
    '　機能：設定ファイルの各媒体ごとの設定を読込む
    '　　　：strAnalyze     I   解析する文字
    '　　　：enmFMB         I   読込む媒体の種類
    '　　　：tReadSeparate  O   読込んだ設定
    '　　　：isExists       I/O バックアップするデータがあるかを返す
    '　　　　　　　　　　　　　True:バックアップするデータがある
    '　　　　　　　　　　　　　False:バックアップするデータがない場合
    '-----------------------------------------------------------------------------
    Private Sub AnalyzeS_Common(ByVal strAnalyze As String, ByVal enmFMB As CommonFunc.enmBackupKind, _
                                ByRef tReadSeparate As typSeparateSettings, _
                                Optional ByRef isExists As Boolean = True)
        ' Parses "tag|active|object|speed|auto|timestamp" into a fresh typSetting for enmFMB;
        ' lines with fewer than three fields are ignored. Missing trailing numbers keep the
        ' Initialize defaults, except that a missing timestamp is set to No. Example:
        ' "SD|1|d:\docs|4" gives IsDoAct True, the one object "d:\docs", BackupSpeed 4,
        ' AutoCompleter 2 and TimeStampFAT No.
        Try
            Dim AnalyzedLine() As String
            AnalyzedLine = Split(strAnalyze, CHAR_LIMIT_1)

            If AnalyzedLine.Length < 3 Then
                Exit Sub
            End If

            '上級者の場合でバックアップするデータが無い場合は何もしない
            If enmFMB = enmBackupKind.FolderInstruction Then
                ' An SF line with a blank object adds no entry and reports False through isExists,
                ' which makes Read skip the DF, RD, RF and DS lines that follow it.
                If AnalyzedLine(2).Trim() = "" Then
                    isExists = False
                    Exit Sub
                End If
            End If

            Dim tSetting As typSetting
            ' Starting from Initialize means values not carried by this line, such as the reject
            ' lists and schedule, return to defaults; the D and R lines that follow fill them in,
            ' which is why an S line must come before them.
            tSetting = New typSetting
            tSetting.Initialize(enmFMB)

            ' Only "1" activates the setting.
            If AnalyzedLine(1) = "1" Then
                tSetting.IsDoAct = True
            Else
                tSetting.IsDoAct = False
            End If

            '対象の設定の種類
            tSetting.BackupObject.Add(AnalyzedLine(2))
            If AnalyzedLine.Length > 3 Then
                ' CUShort throws on negative or non-numeric text, and the Catch wraps it.
                tSetting.BackupSpeed = CUShort(AnalyzedLine(3))
            End If
            If AnalyzedLine.Length > 4 Then
                tSetting.AutoCompleter = CUShort(AnalyzedLine(4))
            End If
            If AnalyzedLine.Length > 5 Then
                tSetting.TimeStampFAT = CUShort(AnalyzedLine(5))
            Else
                tSetting.TimeStampFAT = CommonFunc.enmTimeStampFAT.No
            End If

            '上級者の媒体の場合は、Listにaddする。
            If enmFMB = enmBackupKind.FolderInstruction Then
                ' FolderInstruction entries are appended, so they follow the six fixed kinds in
                ' file order.
                tReadSeparate.tSetting.Add(tSetting)
            Else
                ' Fixed kinds replace their whole slot; clearing and re-adding leaves exactly the
                ' one object from field 2.
                tReadSeparate.tSetting(enmFMB) = tSetting.CloneCopy()
                '初期値をDeleteしてから、先頭の設定をAdd
                tReadSeparate.tSetting(enmFMB).BackupObject.Clear()
                tReadSeparate.tSetting(enmFMB).BackupObject.Add(AnalyzedLine(2))
            End If
        Catch ex As Exception
            Throw New ApplicationException(ex.Message & ControlChars.CrLf & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    '-----------------------------------------------------------------------------
    '　メソッド：AnalyzeS_RDRF
    '-----------------------------------------------------------------------------
    '　機能：設定ファイル(Separateの RD/RFの拒否フォルダー情報)を読み込む
    '　　　：strAnalyze     I   解析する文字
    '　　　：enmFMB         I   読込む媒体の種類
    '　　　：tReadSeparate  O   読込んだ設定
    '　　　：cntDF          I   現在の通算通番
    '-----------------------------------------------------------------------------
    Private Sub AnalyzeS_RDRF(ByVal strAnalyze As String, ByVal enmFMB As CommonFunc.enmBackupKind, ByRef tReadSeparate As typSeparateSettings, ByVal cntDF As Integer)
        ' Parses "RD|path|path..." or "RF|...", replacing the slot's whole reject list with the
        ' non-blank fields; example: "RD|a||b" gives {"a","b"}. Lines for Mailer and Browser, and
        ' lines with no path field, are ignored.
        Try
            Dim index As Integer
            Dim AnalyzedLine() As String

            If enmFMB = enmBackupKind.Mailer Or enmFMB = enmBackupKind.Browser Then
                Exit Sub
            End If

            AnalyzedLine = Split(strAnalyze, CHAR_LIMIT_1)

            If AnalyzedLine.Length < 2 Then Exit Sub

            '拒否フォルダの場合
            Select Case enmFMB
                Case enmBackupKind.Instant, enmBackupKind.EveryWeek, enmBackupKind.Regularly, enmBackupKind.Timer
                    ' Fixed kinds use their enum value as the slot index.
                    index = enmFMB
                Case enmBackupKind.FolderInstruction
                    ' A FolderInstruction line before any DF of the same file is ignored;
                    ' otherwise it goes to FolderInstruction + cntDF, the same slot the preceding
                    ' DF updated.
                    If cntDF < 0 Then Exit Sub
                    index = enmFMB + cntDF
            End Select

            Dim i As Integer
            Select Case AnalyzedLine(0)
                Case "RD"
                    tReadSeparate.tSetting(index).RejectFolder.Clear()
                    For i = 1 To AnalyzedLine.Length - 1
                        If AnalyzedLine(i).Trim <> "" Then
                            tReadSeparate.tSetting(index).RejectFolder.Add(AnalyzedLine(i))
                        End If
                    Next
                Case "RF"
                    tReadSeparate.tSetting(index).RejectFile.Clear()
                    For i = 1 To AnalyzedLine.Length - 1
                        If AnalyzedLine(i).Trim <> "" Then
                            tReadSeparate.tSetting(index).RejectFile.Add(AnalyzedLine(i))
                        End If
                    Next
            End Select
        Catch ex As Exception
            Throw New ApplicationException(ex.Message & ControlChars.CrLf & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    '-----------------------------------------------------------------------------
    '　メソッド：AnalyzeS_SMSB
    '-----------------------------------------------------------------------------
    '　機能：設定ファイル(Separateの SM(メール)/SB(ブラウザ)のバックアップ情報)を読み込む
    '　　　：strAnalyze     I   解析する文字
    '　　　：enmFMB         I   読込む媒体の種類
    '　　　：tReadSeparate  O   読込んだ設定
    '-----------------------------------------------------------------------------
    Private Sub AnalyzeS_SMSB(ByVal strAnalyze As String, ByVal enmFMB As CommonFunc.enmBackupKind, _
                              ByRef tReadSeparate As typSeparateSettings)
        ' Rebuilds the mail or browser slot from "tag|active|objects...|speed|auto|timestamp": the
        ' existing slot is cloned, its object and trash-flag lists are cleared, objects are read
        ' from field 2 onward, and the first field that is not an object marks where the three
        ' numbers start. Other values of the slot are kept.
        Try
            Dim iCount As Integer
            Dim AnalyzedLine() As String
            Dim tSetting As typSetting
            Dim MailerSplit() As String

            AnalyzedLine = Split(strAnalyze, CHAR_LIMIT_1)

            tSetting = New typSetting
            tSetting.Initialize(enmFMB)

            '初期値(既定)の値をコピー
            tSetting = tReadSeparate.tSetting(enmFMB).CloneCopy

            ' Only "1" makes the setting active.
            If AnalyzedLine(1) = "1" Then
                tSetting.IsDoAct = True
            Else
                tSetting.IsDoAct = False
            End If

            '初期値をDeleteしてから
            tSetting.BackupObject.Clear()
            tSetting.IsNotRejectTrash.Clear()

            Select Case enmFMB
                Case enmBackupKind.Mailer
                    MailerSplit = Nothing

                    ' A mail object must contain ":" after at least one character; the loop stops
                    ' at an empty field or the first field without one, leaving iCount on that
                    ' field. Example: "SM|1|acct:1|3|2|1" stops at "3" with iCount 3, so speed 3,
                    ' AutoCompleter 2 and TimeStampFAT 1 follow.
                    For iCount = 2 To AnalyzedLine.Length - 1
                        If AnalyzedLine(iCount) = "" Then
                            Exit For
                        End If
                        If AnalyzedLine(iCount).IndexOf(":") <= 0 Then Exit For
                        MailerSplit = Split(AnalyzedLine(iCount), ":")
                        tSetting.BackupObject.Add(MailerSplit(0))

                        ' ":1" stores False in IsNotRejectTrash and any other flag stores True,
                        ' the reverse of WriteS_SM.
                        If MailerSplit(1) = "1" Then
                            tSetting.IsNotRejectTrash.Add(False)
                        Else
                            tSetting.IsNotRejectTrash.Add(True)
                        End If
                    Next
                    ' Speed and AutoCompleter are read only when two fields remain from iCount;
                    ' when the loop ran to the end, iCount equals the field count and the defaults
                    ' stay. Example: "SM|1|acct:1" keeps them.
                    If (AnalyzedLine.Length - 2) >= iCount Then
                        ' The field text converts implicitly to the numeric field; non-numeric
                        ' text throws and the Catch wraps it.
                        tSetting.BackupSpeed = AnalyzedLine(iCount)
                        tSetting.AutoCompleter = AnalyzedLine(iCount + 1)
                    End If
                    If (AnalyzedLine.Length - 3) >= iCount Then
                        ' A non-numeric timestamp field falls back to No instead of throwing.
                        If IsNumeric(AnalyzedLine(iCount + 2)) Then
                            tSetting.TimeStampFAT = AnalyzedLine(iCount + 2)
                        Else
                            tSetting.TimeStampFAT = CommonFunc.enmTimeStampFAT.No
                        End If
                    End If
                Case enmBackupKind.Browser
                    ' Only the exact tokens IE and FF are taken as browser objects; the first
                    ' other field ends the list and starts the numbers.
                    For iCount = 2 To AnalyzedLine.Length - 1
                        If AnalyzedLine(iCount) = "" Then
                            Exit For
                        ElseIf AnalyzedLine(iCount) <> "IE" And AnalyzedLine(iCount) <> "FF" Then
                            Exit For
                        Else
                            tSetting.BackupObject.Add(AnalyzedLine(iCount))
                        End If
                    Next
                    If (AnalyzedLine.Length - 2) >= iCount Then
                        tSetting.BackupSpeed = AnalyzedLine(iCount)
                        tSetting.AutoCompleter = AnalyzedLine(iCount + 1)
                    End If
                    If (AnalyzedLine.Length - 3) >= iCount Then
                        If IsNumeric(AnalyzedLine(iCount + 2)) Then
                            tSetting.TimeStampFAT = AnalyzedLine(iCount + 2)
                        Else
                            tSetting.TimeStampFAT = CommonFunc.enmTimeStampFAT.No
                        End If
                    End If
            End Select

            ' The rebuilt setting replaces the slot of this kind, which Read then refines with DM
            ' or DB and DS lines.
            tReadSeparate.tSetting(enmFMB) = tSetting.CloneCopy()

        Catch ex As Exception
            Throw New ApplicationException(ex.Message & ControlChars.CrLf & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    '-----------------------------------------------------------------------------
    '　メソッド：AnalyzeS_DF
    '-----------------------------------------------------------------------------
    '　機能：設定ファイル(フォルダの保存設定)を読み込む
    '-----------------------------------------------------------------------------
    Private Sub AnalyzeS_DF(ByVal strAnalyze As String, ByVal enmFMB As CommonFunc.enmBackupKind, _
                            ByRef tReadSeparate As typSeparateSettings, ByRef cntDF As Integer)
        ' Parses "DF|kind|generations|deletemode|security" into an existing slot, changing only
        ' these four values; lines with fewer than five fields are ignored. For FolderInstruction
        ' the ByRef counter, Read's iCount, is raised first, so the first DF of a file goes to
        ' offset 0 after the FolderInstruction position and the second to offset 1. The targeted
        ' slot must exist, or the index throws.
        Try
            Dim AnalyzedLine() As String
            'Mainコピー用にTemp定義
            Dim tTemp As typSetting

            AnalyzedLine = Split(strAnalyze, CHAR_LIMIT_1)

            If AnalyzedLine.Length < 5 Then
                Exit Sub
            End If

            tTemp = New typSetting
            tTemp.Initialize(enmFMB)

            If enmFMB = enmBackupKind.FolderInstruction Then
                cntDF += 1
                tTemp = tReadSeparate.tSetting(enmBackupKind.FolderInstruction + cntDF).CloneCopy()
            Else
                tTemp = tReadSeparate.tSetting(enmFMB).CloneCopy()
            End If

            ' The number written by DumpKindFolder is mapped back to the enum.
            tTemp.BackupKindFolder = CommonFunc.GetEnumBackupKindFolder(CInt(AnalyzedLine(1)))
            ' The numeric fields take the field text through implicit conversion, which throws on
            ' non-numeric text.
            tTemp.SaveGeneration = AnalyzedLine(2)
            tTemp.DeleteMode = AnalyzedLine(3)
            ' Only "1" turns SecurityMode on.
            tTemp.SecurityMode = ChgBinToBool(AnalyzedLine(4))

            If enmFMB = enmBackupKind.FolderInstruction Then
                tReadSeparate.tSetting(enmBackupKind.FolderInstruction + cntDF) = tTemp.CloneCopy
            Else
                tReadSeparate.tSetting(enmFMB) = tTemp.CloneCopy
            End If
        Catch ex As Exception
            Throw New ApplicationException(ex.Message & ControlChars.CrLf & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    '-----------------------------------------------------------------------------
    '　メソッド：AnalyzeS_DM
    '-----------------------------------------------------------------------------
    '　機能：設定ファイル(メールの保存設定)を読み込む
    '-----------------------------------------------------------------------------
    Private Sub AnalyzeS_DM(ByVal strAnalyze As String, ByVal enmFMB As CommonFunc.enmBackupKind, ByRef tReadSeparate As typSeparateSettings)
        ' Parses "DM|kind|interval|generations|deletemode" into the Mailer slot and keeps its
        ' other values; fewer than five fields are ignored. Example: "DM|2|5|3|0" maps kind number
        ' 2 through GetEnumBackupKindMailer and sets interval 5, 3 generations and delete mode 0.
        Try
            Dim AnalyzedLine() As String
            Dim tTemp As typSetting                      'Mainコピー用にTemp定義

            AnalyzedLine = Split(strAnalyze, CHAR_LIMIT_1)

            If AnalyzedLine.Length < 5 Then
                Exit Sub
            End If

            tTemp = New typSetting
            tTemp.Initialize(enmFMB)
            tTemp = tReadSeparate.tSetting(enmFMB).CloneCopy()
            tTemp.BackupKindMailer = CommonFunc.GetEnumBackupKindMailer(CInt(AnalyzedLine(1)))
            tTemp.BackupInterval = AnalyzedLine(2)
            tTemp.SaveGeneration = AnalyzedLine(3)
            tTemp.DeleteMode = AnalyzedLine(4)

            tReadSeparate.tSetting(enmFMB) = tTemp.CloneCopy
        Catch ex As Exception
            Throw New ApplicationException(ex.Message & ControlChars.CrLf & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    '-----------------------------------------------------------------------------
    '　メソッド：AnalyzeS_DB
    '-----------------------------------------------------------------------------
    '　機能：設定ファイル(ブラウザの保存設定)を読み込む
    '-----------------------------------------------------------------------------
    Private Sub AnalyzeS_DB(ByVal strAnalyze As String, ByVal enmFMB As CommonFunc.enmBackupKind, ByRef tReadSeparate As typSeparateSettings)
        ' Same layout as DM, applied to the Browser slot; the kind number is mapped back with
        ' GetEnumBackupKindInternet.
        Try
            Dim AnalyzedLine() As String
            Dim tTemp As typSetting                      'Mainコピー用にTemp定義

            AnalyzedLine = Split(strAnalyze, CHAR_LIMIT_1)

            If AnalyzedLine.Length < 5 Then
                Exit Sub
            End If

            tTemp = New typSetting
            tTemp.Initialize(enmFMB)
            tTemp = tReadSeparate.tSetting(enmFMB).CloneCopy()

            tTemp.BackupKindBrowser = CommonFunc.GetEnumBackupKindInternet(CInt(AnalyzedLine(1)))
            tTemp.BackupInterval = AnalyzedLine(2)
            tTemp.SaveGeneration = AnalyzedLine(3)
            tTemp.DeleteMode = AnalyzedLine(4)

            tReadSeparate.tSetting(enmFMB) = tTemp.CloneCopy
        Catch ex As Exception
            Throw New ApplicationException(ex.Message & ControlChars.CrLf & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    '-----------------------------------------------------------------------------
    '　メソッド：AnalyzeS_DS
    '-----------------------------------------------------------------------------
    '　機能：設定ファイル(スケジュール詳細設定)を読み込む
    '-----------------------------------------------------------------------------
    Private Sub AnalyzeS_DS(ByVal strAnalyze As String, ByVal enmFMB As CommonFunc.enmBackupKind, ByRef tReadSeparate As typSeparateSettings)
        ' Parses "DS|mode|day/entries..." into a new seven-day array that replaces the slot's
        ' DayOfWeek, so days missing from the line end up empty. Example: "DS|1|1/x|3/a,b" gives
        ' mode 1, day 1 {"x"}, day 3 {"a","b"} and every other day empty.
        Try
            Dim AnalyzedLine() As String
            Dim DayList() As List(Of String)
            Dim iCount As Integer
            Dim iDay As Integer
            Dim SplitLine() As String
            Dim SplitDay() As String
            Dim tTemp As typSetting

            AnalyzedLine = Split(strAnalyze, CHAR_LIMIT_1)

            ' "DS|mode" without day entries still carries the mode.
            If AnalyzedLine.Length < 2 Then
                Exit Sub
            End If

            tTemp = New typSetting
            tTemp.Initialize(enmFMB)

            '上級者の場合
            If enmFMB = enmBackupKind.FolderInstruction Then
                ' For FolderInstruction the last entry of the list is updated, which is the entry
                ' appended by the most recent SF line.
                tTemp = tReadSeparate.tSetting(tReadSeparate.tSetting.Count - 1).CloneCopy()
            Else
                tTemp = tReadSeparate.tSetting(enmFMB).CloneCopy()
            End If

            ReDim DayList(6)
            For iCount = 0 To UBound(DayList)
                DayList(iCount) = New List(Of String)
            Next
            ' The mode converts implicitly from text and throws if it is not numeric.
            tTemp.SchduleMode = AnalyzedLine(1)

            ' Each field is day/entries: 1/a,b adds a and b to DayList(1). An empty field ends
            ' the list.
            For iCount = 2 To AnalyzedLine.Length - 1
                If AnalyzedLine(iCount) = "" Then
                    Exit For
                End If
                SplitLine = Split(AnalyzedLine(iCount), CHAR_LIMIT_2)

                If SplitLine Is Nothing Then
                    Exit For
                End If

                ' The day index is CInt of the text before "/", which throws if that text is not
                ' numeric.
                iDay = CInt(SplitLine(0))

                If iDay > DayList.Length Then
                    Exit For
                End If

                SplitDay = Split(SplitLine(1), CHAR_LIMIT_3)
                If SplitDay Is Nothing Then
                    Exit For
                End If

                ' Entries are added in written order, without trimming or removing duplicates.
                For iCount2 As Integer = 0 To SplitDay.Length - 1
                    DayList(iDay).Add(SplitDay(iCount2))
                Next
            Next

            ' The local array is stored here, and CloneCopy then copies each day into new lists
            ' when the slot is replaced.
            tTemp.DayOfWeek = DayList

            Select Case enmFMB
                Case enmBackupKind.FolderInstruction
                    tReadSeparate.tSetting(tReadSeparate.tSetting.Count - 1) = tTemp.CloneCopy
                Case Else
                    tReadSeparate.tSetting(enmFMB) = tTemp.CloneCopy
            End Select
        Catch ex As Exception
            Throw New ApplicationException(ex.Message & ControlChars.CrLf & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
#End Region

#Region "設定構造体"
    '-----------------------------------------------------------------------------
    '　構造体：typSettingMain
    '-----------------------------------------------------------------------------
    '　機能：設定内容を管理する
    '-----------------------------------------------------------------------------
    Public Structure typSettingMain
        ''' <summary>
        ''' Stored inverted in the C record; default False.
        ''' </summary>
        Public IsRejectHideFile As Boolean
        ''' <summary>
        ''' Also stored inverted in the C record; default True.
        ''' </summary>
        Public IsUpdateProg As Boolean
        ''' <summary>
        ''' Stored as "1" or "0" without inversion.
        ''' </summary>
        Public IsOneGeneration As Boolean
        ''' <summary>
        ''' Written as the fifth C field; it is separate from the constructor's log path, which only
        ''' feeds the default rejected folders.
        ''' </summary>
        Public LogPath As String

        ''' <summary>
        ''' Default 30; written as a decimal number.
        ''' </summary>
        Public SaveLogInterval As Integer

        ''' <summary>
        ''' Default ".abk"; the last C field.
        ''' </summary>
        Public RelationExt As String

        ''' <summary>
        ''' Reject patterns such as "*.lnk", written comma-joined in the C record; Initialize seeds
        ''' the fixed list lowercased.
        ''' </summary>
        Public RejectExtName As List(Of String)
        ''' <summary>
        ''' Lowercased rooted paths written as E records; Initialize seeds system, program and
        ''' settings folders.
        ''' </summary>
        Public RejectFolderName As List(Of String)
        ''' <summary>
        ''' Lowercased names without a root, also written as E records.
        ''' </summary>
        Public RejectFileName As List(Of String)
        ''' <summary>
        ''' One entry per medium; its position is the medium index used by WriteMediaSettings, Read
        ''' and the separate settings array.
        ''' </summary>
        Public tSeparateFile As List(Of typSeparateFile)

        '-----------------------------------------------------------------------------
        '　メソッド：Initialize
        '-----------------------------------------------------------------------------
        '　機能：初期値の設定
        '　引数：なし
        '　戻値：なし
        '-----------------------------------------------------------------------------
        Public Sub Initialize()
            ' A structure created with New has all reference fields Nothing, so Initialize must
            ' run before use; each call creates fresh lists and discards earlier contents.
            Me.IsRejectHideFile = False
            Me.IsUpdateProg = True
            Me.IsOneGeneration = False
            Me.LogPath = ""

            Me.SaveLogInterval = 30

            Me.RelationExt = ".abk"

            Me.RejectExtName = New List(Of String)
            Me.RejectFolderName = New List(Of String)
            Me.RejectFileName = New List(Of String)
            Me.tSeparateFile = New List(Of typSeparateFile)

            ' Default folders are lowercased so the duplicate checks in AnalyzeM_E and
            ' AddRejectFolder, which compare in lower case, match them.
            Me.RejectFolderName.Add(System.Environment.GetEnvironmentVariable("windir").ToLower)
            Me.RejectFolderName.Add(System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles).ToLower)
            If CommonFunc.Is64bitOS Then
                ' Removes " (x86)" so that, when ProgramFiles resolves to the x86 folder, the
                ' other program folder is rejected too; example: "c:\program files (x86)" becomes
                ' "c:\program files".
                Me.RejectFolderName.Add(System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles).ToLower.Replace(" (x86)", ""))
            End If
            ' A fixed restore folder on the desktop is rejected as well, lowercased like the
            ' others.
            Me.RejectFolderName.Add(System.IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory).ToLower, "AirBackリストア".ToLower))

            ' The constructor's paths are included only when a constructor has run with non-empty
            ' paths, since both shared fields start empty.
            If _SetPath <> "" Then
                Me.RejectFolderName.Add(_SetPath)
            End If

            If _LogPath <> "" Then
                Me.RejectFolderName.Add(_LogPath)
            End If

            ' Seeds the fixed patterns in lower case; AddExtName can later restore any of them
            ' missing from a loaded list.
            For i As Integer = 0 To _RejectFiles.Length - 1
                Me.RejectExtName.Add(_RejectFiles(i).ToLower)
            Next

        End Sub

        ''' <summary>
        ''' Adds a path only if its lowercased form is not already present, and stores it
        ''' lowercased; example: with "c:\temp" listed, "C:\Temp" is ignored. path must not be
        ''' Nothing.
        ''' </summary>
        Public Sub AddRejectFolder(ByVal path As String)
            For i As Integer = 0 To Me.RejectFolderName.Count - 1
                If Me.RejectFolderName(i) = path.ToLower() Then Exit Sub
            Next
            Me.RejectFolderName.Add(path.ToLower)
        End Sub

        '-----------------------------------------------------------------------------
        '　メソッド：CloneCopy
        '-----------------------------------------------------------------------------
        '　機能：今の構造体のコピーを作る。
        '　引数：なし
        '　戻値：tSettingMain    O   今の設定をクローンして返す
        '-----------------------------------------------------------------------------
        Public Function CloneCopy() As typSettingMain
            ' Produces a copy with its own lists: Initialize creates new lists, which are cleared
            ' of defaults and refilled from this instance. tSeparateFile elements are structures
            ' of strings and flags, so the copied entries are independent values.
            Dim CopyVal As New typSettingMain

            CopyVal.Initialize()      '事前初期化

            CopyVal.IsRejectHideFile = Me.IsRejectHideFile
            CopyVal.IsUpdateProg = Me.IsUpdateProg
            CopyVal.IsOneGeneration = Me.IsOneGeneration
            CopyVal.LogPath = Me.LogPath

            CopyVal.SaveLogInterval = Me.SaveLogInterval

            CopyVal.RelationExt = Me.RelationExt

            CopyVal.RejectExtName.Clear()
            CopyVal.RejectFolderName.Clear()
            CopyVal.RejectFileName.Clear()
            CopyVal.tSeparateFile.Clear()

            CopyVal.RejectExtName.InsertRange(0, Me.RejectExtName)
            CopyVal.RejectFolderName.InsertRange(0, Me.RejectFolderName)
            CopyVal.RejectFileName.InsertRange(0, Me.RejectFileName)
            CopyVal.tSeparateFile.InsertRange(0, Me.tSeparateFile)

            Return (CopyVal)
        End Function

        '-----------------------------------------------------------------------------
        '　メソッド：AddSeparateFile
        '-----------------------------------------------------------------------------
        '　機能：Add an item to the tSeparateFile().
        '　引数：tPara      I   Add them to tSeparateFile() as an element.
        '　戻値：なし
        '-----------------------------------------------------------------------------
        Public Sub AddSeparateFile(ByVal tPara As typSeparateFile)
            ' Appended last, so the new medium gets the highest index.
            Me.tSeparateFile.Add(tPara)
        End Sub

        '-----------------------------------------------------------------------------
        '　メソッド：DelSeparateFile
        '-----------------------------------------------------------------------------
        '　機能：Delete the specified element from the tSeparateFile().
        '　引数：Index      I 　The index of the element that you want to delete.
        '　戻値：なし
        '-----------------------------------------------------------------------------
        Public Sub DelSeparateFile(ByVal Index As Integer)
            ' Later media move down by one, shifting the indices that WriteMediaSettings and the
            ' separate settings array use; an index outside the list throws.
            Me.tSeparateFile.RemoveAt(Index)
        End Sub
    End Structure

    '-----------------------------------------------------------------------------
    '　構造体：typSeparateFile
    '-----------------------------------------------------------------------------
    '　機能：設定内容を管理する
    '-----------------------------------------------------------------------------
    Public Structure typSeparateFile
        ''' <summary>
        ''' Written as "1" or "0" in the F record.
        ''' </summary>
        Public IsEncryption As Boolean
        ''' <summary>
        ''' Kept as stored in the file; WriteMediaSettings passes it through DoDecryptPassphrase
        ''' before building its challenge code, while Write stores it unchanged.
        ''' </summary>
        Public PassPhrase As String
        Public IsCompress As Boolean

        ''' <summary>
        ''' Name of this medium's separate settings file, looked up next to common.cfg by Read.
        ''' </summary>
        Public FileName As String
        ''' <summary>
        ''' Folder on the medium where WriteMediaSettings places its copies.
        ''' </summary>
        Public BackupToFolder As String
        Public Nickname As String
        ''' <summary>
        ''' May contain line breaks, which are stored as RS characters in the F record.
        ''' </summary>
        Public Comment As String

        '-----------------------------------------------------------------------------
        '　メソッド：Initialize
        '-----------------------------------------------------------------------------
        '　機能：初期値の設定
        '　引数：なし
        '　戻値：なし
        '-----------------------------------------------------------------------------
        Public Sub Initialize()
            ' Sets every field to its empty value; AnalyzeM_F assigns all fields itself instead of
            ' calling this.
            Me.IsEncryption = False
            Me.PassPhrase = ""
            Me.IsCompress = False

            Me.FileName = ""
            Me.BackupToFolder = ""
            Me.Nickname = ""
            Me.Comment = ""
        End Sub

        '-----------------------------------------------------------------------------
        '　メソッド：CloneCopy
        '-----------------------------------------------------------------------------
        '　機能：今の構造体のコピーを作る。
        '　引数：なし
        '　戻値：tSettingSeparate           O   今の設定をクローンして返す
        '-----------------------------------------------------------------------------
        Public Function CloneCopy() As typSeparateFile
            ' Copies every field; since the fields are strings and flags, the copy shares nothing
            ' mutable with the original.
            Dim CopyVal As New typSeparateFile

            CopyVal.Initialize()      '事前初期化

            CopyVal.IsEncryption = Me.IsEncryption
            CopyVal.PassPhrase = Me.PassPhrase
            CopyVal.IsCompress = Me.IsCompress
            CopyVal.FileName = Me.FileName
            CopyVal.BackupToFolder = Me.BackupToFolder
            CopyVal.Nickname = Me.Nickname
            CopyVal.Comment = Me.Comment

            Return (CopyVal)
        End Function

    End Structure

    '-----------------------------------------------------------------------------
    '　構造体：typSeparateSettings
    '-----------------------------------------------------------------------------
    '　機能：設定内容を管理する
    '-----------------------------------------------------------------------------
    Public Structure typSeparateSettings
        ''' <summary>
        ''' Set from the F record by AnalyzeS_I and used by Write as the target file name; an empty
        ''' or Nothing name makes Write skip the medium.
        ''' </summary>
        Public FileName As String
        Public FileVersion As String
        Public TotalUpdate As Integer
        Public SepareteUpdate As Integer
        Public MediaType As CommonFunc.enmMediaType

        ''' <summary>
        ''' Slots 0 to 5 hold the fixed kinds in the order Initialize adds them and are reached by
        ''' their enum values; FolderInstruction entries follow in file order.
        ''' </summary>
        Public tSetting As List(Of typSetting)

        '-----------------------------------------------------------------------------
        '　メソッド：Initialize
        '-----------------------------------------------------------------------------
        '　機能：初期値の設定
        '　引数：なし
        '　戻値：なし
        '-----------------------------------------------------------------------------
        Public Sub Initialize()
            ' One local is reused; each Initialize call gives it new lists, so the entries already
            ' added keep their own lists.
            Dim InitialVal As New typSetting

            Me.FileName = ""

            '初期値設定
            '   バージョン
            Dim ver As FileVersionInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location)
            ' The same value WriteS_I writes.
            Me.FileVersion = ver.FileVersion.ToString

            '   更新回数
            Me.TotalUpdate = 0
            Me.SepareteUpdate = 0

            Me.MediaType = CommonFunc.enmMediaType.Other

            '標準設定
            Me.tSetting = New List(Of typSetting)

            ' Default objects: Instant the desktop, EveryWeek the Personal folder, Regularly Music
            ' and Timer Pictures; Mailer and Browser start without objects, and every kind starts
            ' inactive because typSetting.Initialize sets IsDoAct False.
            InitialVal.Initialize(enmBackupKind.Instant)
            InitialVal.BackupObject.Add(System.Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory))
            Me.tSetting.Add(InitialVal)

            InitialVal.Initialize(enmBackupKind.EveryWeek)
            InitialVal.BackupObject.Add(System.Environment.GetFolderPath(Environment.SpecialFolder.Personal))
            Me.tSetting.Add(InitialVal)

            InitialVal.Initialize(enmBackupKind.Regularly)
            InitialVal.BackupObject.Add(System.Environment.GetFolderPath(Environment.SpecialFolder.MyMusic))
            Me.tSetting.Add(InitialVal)

            InitialVal.Initialize(enmBackupKind.Timer)
            InitialVal.BackupObject.Add(System.Environment.GetFolderPath(Environment.SpecialFolder.MyPictures))
            Me.tSetting.Add(InitialVal)

            InitialVal.Initialize(enmBackupKind.Mailer)
            Me.tSetting.Add(InitialVal)

            InitialVal.Initialize(enmBackupKind.Browser)
            Me.tSetting.Add(InitialVal)
        End Sub

        '-----------------------------------------------------------------------------
        '　メソッド：CloneCopy
        '-----------------------------------------------------------------------------
        '　機能：今の構造体のコピーを作る。
        '　引数：なし
        '　戻値：tSettingSeparate           O   今の設定をクローンして返す
        '-----------------------------------------------------------------------------
        Public Function CloneCopy() As typSeparateSettings
            ' Initialize first builds six defaults, which are cleared and replaced by this
            ' instance's entries. Because typSetting holds list references, InsertRange copies
            ' each entry's fields but the copied entries point at the same inner lists as the
            ' original.
            Dim CopyVal As New typSeparateSettings

            CopyVal.Initialize()      '事前初期化

            CopyVal.FileName = Me.FileName
            CopyVal.FileVersion = Me.FileVersion

            CopyVal.TotalUpdate = Me.TotalUpdate
            CopyVal.SepareteUpdate = Me.SepareteUpdate

            CopyVal.MediaType = Me.MediaType

            CopyVal.tSetting.Clear()
            CopyVal.tSetting.InsertRange(0, Me.tSetting)

            Return (CopyVal)
        End Function

        '-----------------------------------------------------------------------------
        '　メソッド：AddSetting
        '-----------------------------------------------------------------------------
        '　機能：Add an item to the tSetting().
        '　引数：tPara      I 　Add them to tSetting() as an element.
        '　戻値：なし
        '-----------------------------------------------------------------------------
        Public Sub AddSetting(ByVal tPara As typSetting)
            ' Appended after the fixed kinds, the position FolderInstruction entries take.
            Me.tSetting.Add(tPara)
        End Sub

        '-----------------------------------------------------------------------------
        '　メソッド：DelSetting
        '-----------------------------------------------------------------------------
        '　機能：Delete the specified element from the Setting().
        '　引数：Index      I 　The index of the element that you want to delete.
        '　戻値：なし
        '-----------------------------------------------------------------------------
        Public Sub DelSetting(ByVal Index As Integer)
            ' Removing one of the six fixed entries shifts the slots that the writers and readers
            ' reach by enum value.
            Me.tSetting.RemoveAt(Index)
        End Sub

    End Structure

    ''' <summary>
    ''' Settings of one backup kind for one medium; the fixed kinds and FolderInstruction entries
    ''' share this shape, and each record writer and parser touches only its own subset of fields.
    ''' </summary>
    Public Structure typSetting
        ''' <summary>
        ''' Set by Initialize; Write and WriteMediaSettings pick FolderInstruction entries by this
        ''' field.
        ''' </summary>
        Public BackupKind As CommonFunc.enmBackupKind
        ''' <summary>
        ''' Written as "1" or "0" in the second field of the S record.
        ''' </summary>
        Public IsDoAct As Boolean
        ''' <summary>
        ''' Each item is its own field of the S record; mail items carry a ":flag" suffix there, and
        ''' browser items are read back only when spelled IE or FF.
        ''' </summary>
        Public BackupObject As List(Of String)
        Public BackupSpeed As UInt16
        Public AutoCompleter As UInt16
        Public TimeStampFAT As UInt16
        ''' <summary>
        ''' Parallel to BackupObject for mail, one flag per object: True is written ":0" and False
        ''' ":1".
        ''' </summary>
        Public IsNotRejectTrash As List(Of Boolean)

        ''' <summary>
        ''' Written as an RD record; an empty list writes none.
        ''' </summary>
        Public RejectFolder As List(Of String)
        ''' <summary>
        ''' Written as an RF record; an empty list writes none.
        ''' </summary>
        Public RejectFile As List(Of String)

        ''' <summary>
        ''' Written as a number in DF.
        ''' </summary>
        Public BackupKindFolder As CommonFunc.enmBackupKindFolder
        ''' <summary>
        ''' Written as a number in DM.
        ''' </summary>
        Public BackupKindMailer As CommonFunc.enmBackupKindMailer
        ''' <summary>
        ''' Written as a number in DB.
        ''' </summary>
        Public BackupKindBrowser As CommonFunc.enmBackupKindInternet

        ''' <summary>
        ''' Written in DM and DB only; default 3.
        ''' </summary>
        Public BackupInterval As Integer
        ''' <summary>
        ''' Shared by DF, DM and DB; default 3.
        ''' </summary>
        Public SaveGeneration As Integer
        ''' <summary>
        ''' Shared by DF, DM and DB; default 0.
        ''' </summary>
        Public DeleteMode As UInt16
        ''' <summary>
        ''' First field of the DS record.
        ''' </summary>
        Public SchduleMode As Integer
        ''' <summary>
        ''' Seven lists, index 0 to 6, each index written as the day number before "/" in DS.
        ''' </summary>
        Public DayOfWeek() As List(Of String)

        ''' <summary>
        ''' Last DF field, "1" or "0".
        ''' </summary>
        Public SecurityMode As Boolean

        '-----------------------------------------------------------------------------
        '　メソッド：Initialize
        '-----------------------------------------------------------------------------
        '　機能：初期値の設定
        '　引数：enmBackupKind      I   媒体の種類
        '　戻値：なし
        '-----------------------------------------------------------------------------
        Public Sub Initialize(ByVal eBackupKind As CommonFunc.enmBackupKind)
            ' Creates new lists for every list field, so after this call the instance shares no
            ' list with any earlier copy of itself.
            Me.BackupKind = eBackupKind
            Me.IsDoAct = False
            Me.BackupObject = New List(Of String)
            ' Defaults are speed 3, AutoCompleter 2 and TimeStampFAT Yes; AnalyzeS_Common
            ' overrides the timestamp with No when the S line lacks it.
            Me.BackupSpeed = 3
            Me.AutoCompleter = 2
            Me.TimeStampFAT = CommonFunc.enmTimeStampFAT.Yes
            Me.IsNotRejectTrash = New List(Of Boolean)
            Me.RejectFolder = New List(Of String)
            Me.RejectFile = New List(Of String)

            Me.BackupKindFolder = CommonFunc.enmBackupKindFolder.Along
            Me.BackupKindMailer = CommonFunc.enmBackupKindMailer.Along
            Me.BackupKindBrowser = CommonFunc.enmBackupKindInternet.Along

            Me.BackupInterval = 3
            Me.SaveGeneration = 3
            Me.DeleteMode = 0
            Me.SchduleMode = 0
            ' ReDim with 6 gives seven elements, indices 0 to 6, each filled with an empty list.
            ReDim Me.DayOfWeek(6)
            For i As Integer = 0 To Me.DayOfWeek.Length - 1
                Me.DayOfWeek(i) = New List(Of String)
            Next

            Me.SecurityMode = False

            ' Only EveryWeek gets OS-dependent rejected folders: for enmOsKind.MyFlich the Music
            ' and Pictures folders, for XP the Pictures folder, and for any other OS value none.
            If eBackupKind <> enmBackupKind.EveryWeek Then Exit Sub

            Select Case CommonFunc.GetOsVersion()
                Case CommonFunc.enmOsKind.MyFlich
                    Me.RejectFolder.Clear()
                    Me.RejectFolder.Add(System.Environment.GetFolderPath(Environment.SpecialFolder.MyMusic))
                    Me.RejectFolder.Add(System.Environment.GetFolderPath(Environment.SpecialFolder.MyPictures))
                Case CommonFunc.enmOsKind.XP
                    Me.RejectFolder.Clear()
                    Me.RejectFolder.Add(System.Environment.GetFolderPath(Environment.SpecialFolder.MyPictures))
            End Select

        End Sub

        '-----------------------------------------------------------------------------
        '　メソッド：CloneCopy
        '-----------------------------------------------------------------------------
        '　機能：今の構造体のコピーを作る。
        '　引数：なし
        '　戻値：tSettingSeparate           O   今の設定をクローンして返す
        '-----------------------------------------------------------------------------
        Public Function CloneCopy() As typSetting
            ' Produces a copy with its own lists: Initialize creates fresh lists, which are
            ' cleared (EveryWeek may have received default rejected folders) and refilled from
            ' this instance. Example: copying an EveryWeek setting whose RejectFolder is empty
            ' keeps it empty instead of picking up the defaults.
            Dim CopyVal As New typSetting
            Dim i As Integer

            '事前初期化
            CopyVal.Initialize(Me.BackupKind)

            CopyVal.BackupKind = Me.BackupKind
            CopyVal.IsDoAct = Me.IsDoAct
            CopyVal.BackupObject.Clear()
            CopyVal.BackupSpeed = Me.BackupSpeed
            CopyVal.AutoCompleter = Me.AutoCompleter
            CopyVal.TimeStampFAT = Me.TimeStampFAT
            CopyVal.IsNotRejectTrash.Clear()
            CopyVal.RejectFolder.Clear()
            CopyVal.RejectFile.Clear()

            CopyVal.BackupObject.InsertRange(0, Me.BackupObject)
            CopyVal.IsNotRejectTrash.InsertRange(0, Me.IsNotRejectTrash)
            CopyVal.RejectFolder.InsertRange(0, Me.RejectFolder)
            CopyVal.RejectFile.InsertRange(0, Me.RejectFile)

            CopyVal.BackupKindFolder = Me.BackupKindFolder
            CopyVal.BackupKindMailer = Me.BackupKindMailer
            CopyVal.BackupKindBrowser = Me.BackupKindBrowser

            CopyVal.BackupInterval = Me.BackupInterval
            CopyVal.SaveGeneration = Me.SaveGeneration
            CopyVal.DeleteMode = Me.DeleteMode
            CopyVal.SchduleMode = Me.SchduleMode

            ' Copies each day into the clone's own seven lists; this instance's DayOfWeek must
            ' have no more than seven entries.
            For i = 0 To UBound(Me.DayOfWeek)
                CopyVal.DayOfWeek(i).Clear()
                CopyVal.DayOfWeek(i).InsertRange(0, Me.DayOfWeek(i))
            Next
            CopyVal.SecurityMode = Me.SecurityMode

            Return (CopyVal)
        End Function

        '-----------------------------------------------------------------------------
        '　メソッド：SetDoAct
        '-----------------------------------------------------------------------------
        '　機能：Set the IsDoAct.
        '　引数：value      I   Set the IsDoAct.
        '　戻値：なし
        '-----------------------------------------------------------------------------
        Public Sub SetDoAct(ByVal value As Boolean)
            ' Because typSetting is a structure, calling this on a value read through a List
            ' indexer changes only the returned copy; the result must be stored back into the
            ' list.
            Me.IsDoAct = value
        End Sub

        '-----------------------------------------------------------------------------
        '　メソッド：SetBackupSpeed
        '-----------------------------------------------------------------------------
        '　機能：Set the BackupSpeed.
        '　引数：value      I   Set the BackupSpeed.
        '　戻値：なし
        '-----------------------------------------------------------------------------
        Public Sub SetBackupSpeed(ByVal value As UInt16)
            ' Same structure-copy rule as SetDoAct applies to this setter.
            Me.BackupSpeed = value
        End Sub

        '-----------------------------------------------------------------------------
        '　メソッド：SetAutoCompleter
        '-----------------------------------------------------------------------------
        '　機能：Set the AutoCompleter.
        '　引数：value      I   Set the AutoCompleter.
        '　戻値：なし
        '-----------------------------------------------------------------------------
        Public Sub SetAutoCompleter(ByVal value As UInt16)
            Me.AutoCompleter = value
        End Sub

        '-----------------------------------------------------------------------------
        '　メソッド：SetTimeStampFAT
        '-----------------------------------------------------------------------------
        '　機能：Set the TimeStampFAT.
        '　引数：value      I   Set the TimeStampFAT.
        '　戻値：なし
        '-----------------------------------------------------------------------------
        Public Sub SetTimeStampFAT(ByVal value As Boolean)
            ' Maps True to enmTimeStampFAT.Yes and False to No, the values the S records carry as
            ' numbers.
            If value = True Then
                Me.TimeStampFAT = CommonFunc.enmTimeStampFAT.Yes
            Else
                Me.TimeStampFAT = CommonFunc.enmTimeStampFAT.No
            End If
        End Sub

    End Structure
#End Region

End Class
