' Restores or deletes the items of a pipe-separated work list while a progress dialog is shown,
' then reports how many files and folders succeeded or failed. DoAction writes a marker file in
' the per-user STATUS folder, runs GoRestore or GoDelete, removes the marker files and shows a
' result dialog. GoRestore handles each entry in turn: it builds a 16-byte key and an option bit
' mask, then creates a folder, restores one file through RX77Restore, or passes a whole mail or
' bookmark store to RX77mailerRestore, and it asks before overwriting. Every outcome is appended
' to the tab-separated log named by _TmpFile and to the shared access log, and per-kind totals are
' merged into a daily rt_yyyyMMdd.status INI file. The _pd field holds the one progress dialog
' shared by the loop, the copy callback and the overwrite prompt, and the prompt may replace it
' with a new instance.
Imports System.IO
Imports System.Runtime.InteropServices
Imports CommonVB
Imports CommonVB.CommonFunc

''' <summary>
''' Keeps no work state between runs: every DoAction call starts its own counters, and only _pd is
''' shared among the methods of one run.
''' </summary>
Public Class RestoreOrDelete
    Implements IDisposable

    '------------------------------------
    ' Field variables
    '------------------------------------

    Private _RstReady As Boolean = False
    ''' <summary>
    ''' Starts at -1 and changes only through SetRstResult.
    ''' </summary>
    Private _RstResult As Integer = -1

    ''' <summary>
    ''' Set by Dispose(Boolean), so a second Dispose call does nothing more.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ''' <summary>
    ''' The progress dialog of the current run. GoRestore and GoDelete create it, ProgressRoutine
    ''' reads its Canceled flag from inside the native copy, ConfirmOverWrite may replace it with a
    ''' new instance, and the Finally blocks close whichever instance it holds at the end.
    ''' </summary>
    Private _pd As ProgressDialog = Nothing


    '------------------------------------
    ' Enum
    '------------------------------------
    Enum enmActModeUI
        Restore
        Delete
    End Enum

    ''' <summary>
    ''' Answer from the overwrite prompt. YES and ALL both let the current file be restored, and ALL
    ''' and ALLNO also last for the rest of the list through the flags ConfirmOverWrite sets. CANCEL
    ''' ends GoRestore at once.
    ''' </summary>
    Private Enum enmDlgRet
        YES
        ALL
        NO
        ALLNO
        CANCEL
    End Enum

    ''' <summary>
    ''' Written into the log as its integer value, so INFO, OK and NG appear as 0, 1 and 2.
    ''' </summary>
    Public Enum enmMessageLevelLog
        INFO
        OK
        NG
    End Enum

    '------------------------------------
    ' Structure
    '------------------------------------
    Private Structure typCount
        ''' <summary>
        ''' Success and failure tallies for one source kind. The status file stores them as the text
        ''' "OK,NG".
        ''' </summary>
        Dim OK As Integer
        Dim NG As Integer
    End Structure

    Private Structure typRestoreCount
        ''' <summary>
        ''' One tally per source kind. WriteStatusFile stores each one under an INI key equal to the
        ''' field name, such as DT or SF, so a renamed field also needs its key string and its
        ''' CountUpRestore case changed.
        ''' </summary>
        Dim DT As typCount      ' Databaseのカウント
        Dim MD As typCount      ' Memoのカウント
        Dim MM As typCount      ' Scheduleのカウント
        Dim MP As typCount      ' Map/NaviCustomのカウント
        Dim MV As typCount      ' Movie Userのカウント
        Dim OE As typCount      ' Outlook Expressのカウント
        Dim OL As typCount      ' Outlookのカウント
        Dim TB As typCount      ' Thunderbirdのカウント
        Dim WM As typCount      ' Windows Mailのカウント
        Dim WL As typCount      ' Windows Live Mailのカウント
        Dim BK As typCount      ' Becky!のカウント
        Dim IE As typCount      ' IEのカウント・お気に入り
        Dim FF As typCount      ' Firefoxのカウント・ブックマーク
        Dim GC As typCount      ' Google Chromeのカウント・ブックマーク
        Dim EG As typCount      ' Edgeのカウント・ブックマーク
        Dim SF As typCount      ' Stickyフォルダのカウント
        Dim LD As typCount      ' Local Dataのカウント
        Dim NP As typCount      ' Not Pathのカウント
    End Structure

    ''' <summary>
    ''' Settings block passed by reference to RX77mailerRestore. A VB Structure is laid out
    ''' sequentially, so the order and types of these fields form the native layout and must not be
    ''' rearranged. The strings marshal as platform strings, in line with the Auto character set of
    ''' that import.
    ''' </summary>
    Private Structure typOption
        <MarshalAs(UnmanagedType.LPTStr)> Dim szTemporaryFolder As String            'None
        <MarshalAs(UnmanagedType.LPTStr)> Dim szMediabaseFolder As String            'None
        <MarshalAs(UnmanagedType.LPTStr)> Dim szTargetTempFile As String             'None
        <MarshalAs(UnmanagedType.LPTStr)> Dim szMessageCaption As String             'None
        <MarshalAs(UnmanagedType.LPTStr)> Dim szIncludeFiles As String               'Subset
        <MarshalAs(UnmanagedType.LPTStr)> Dim szExcludeFiles As String               'Subset
        <MarshalAs(UnmanagedType.LPTStr)> Dim szIncludeFolders As String             'Subset
        <MarshalAs(UnmanagedType.LPTStr)> Dim szExcludeFolders As String             'Subset
        <MarshalAs(UnmanagedType.LPTStr)> Dim szLogFolder As String
        Dim nIncludeFileAttributes As Integer           'Subset/WildCard
        Dim nExcludeFileAttributes As Integer           'Subset/WildCard
        Dim nIncludeFolderAttributes As Integer         'Subset
        Dim nExcludeFolderAttributes As Integer         'Subset
        Dim nGeneration As Integer
        Dim isShutdownBackup As Boolean                 'None

        ''' <summary>
        ''' Sets every string to an empty string and every number and flag to zero or False, so no
        ''' string field reaches the native side as a null pointer. GoRestore calls it right after
        ''' declaring the structure and then fills only the temporary folder, the log folder and the
        ''' caption.
        ''' </summary>
        Public Sub initialize()
            szTemporaryFolder = ""
            szMediabaseFolder = ""
            szTargetTempFile = ""
            szMessageCaption = ""
            szIncludeFiles = ""
            szExcludeFiles = ""
            szIncludeFolders = ""
            szExcludeFolders = ""
            szLogFolder = ""
            nIncludeFileAttributes = 0
            nExcludeFileAttributes = 0
            nIncludeFolderAttributes = 0
            nExcludeFolderAttributes = 0
            nGeneration = 0
            isShutdownBackup = False
        End Sub
    End Structure

    '------------------------------------
    ' Property
    '------------------------------------
    Public WriteOnly Property SetRstReady() As Boolean
        Set(ByVal value As Boolean)
            _RstReady = value
        End Set
    End Property

    Public WriteOnly Property SetRstResult() As Integer
        Set(ByVal value As Integer)
            _RstResult = value
        End Set
    End Property

    '------------------------------------
    ' Methods
    '------------------------------------
    ' ■メールリストAPI宣言.
    <DllImport("AirBackMailerDll.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Shared Function RX77mailerRestore(ByVal nMailerType As Integer, _
                                                  <MarshalAs(UnmanagedType.LPTStr)> ByVal lpBackPath As String, _
                                                  ByVal dwRX77Flags As Integer, _
                                                  ByVal Key() As Byte, _
                                                  ByVal lpCA As CALLBACK_STATUS, _
                                                  ByVal lpData As Integer, _
                                                  ByVal isUpdate As Boolean, _
                                                  <MarshalAs(UnmanagedType.Struct)> ByRef tOption As typOption, _
                                                  <MarshalAs(UnmanagedType.LPTStr)> ByVal lpLstRestore As String) As Integer
    End Function

    ''' <summary>
    ''' Restores one backup file to a destination path. The parameter list follows the Win32
    ''' CopyFileEx shape (progress routine, cancel pointer, copy flags) and adds the RX77 option
    ''' bits and a 16-byte key. GoRestore passes 0 for lpData, pbCancel and dwCopyFlags, so
    ''' cancellation reaches the native side only through the return value of the progress routine.
    ''' </summary>
    <DllImport("AirBackCommons.dll", CharSet:=CharSet.Unicode)> _
    Private Shared Function RX77Restore(ByVal lpExistingFileName As String, _
                                        ByVal lpNewFileName As String, _
                                        ByVal LPPROGRESS_ROUTINE As Rx77ProgressRoutine, _
                                        ByVal lpData As Integer, _
                                        ByVal pbCancel As Integer, _
                                        ByVal dwCopyFlags As Integer, _
                                        ByVal dwRX77Flags As Integer, _
                                        ByVal key() As Byte) As Boolean
    End Function

    <DllImport("AirBackCommons.dll", CharSet:=CharSet.Ansi)> _
    Private Shared Function GetIDFromLicenseKey(ByRef lk1 As Byte, _
                                                ByRef lk2 As Byte, _
                                                ByRef lk3 As Byte, _
                                                ByRef lk4 As Byte) As UInt32
    End Function

    ''' <summary>
    ''' Supplies the numeric error code written to both logs after a failed step.
    ''' </summary>
    <DllImport("kernel32.dll", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> _
    Private Shared Function GetLastError() As Integer
    End Function

    ''' <summary>
    ''' Status callback type for RX77mailerRestore. GoRestore passes Nothing for it.
    ''' </summary>
    Private Delegate Function CALLBACK_STATUS(ByVal TotalFileSize As Long, _
                                               ByVal TotalBytesTransferred As Long, _
                                               ByVal szSourceFile As IntPtr, _
                                               ByVal szDestinationFile As IntPtr, _
                                               ByVal lpData As Integer) As Integer

    ''' <summary>
    ''' Matches the parameter list of the Win32 copy progress routine. ProgressRoutine is the method
    ''' bound to it.
    ''' </summary>
    Private Delegate Function Rx77ProgressRoutine(ByVal totalFileSize As Long, _
                                                  ByVal totalBytesTransferred As Long, _
                                                  ByVal streamSize As Long, _
                                                  ByVal streamBytesTransferred As Long, _
                                                  ByVal streamNumber As Integer, _
                                                  ByVal callBackReason As Integer, _
                                                  ByVal sourceHandle As IntPtr, _
                                                  ByVal destinationHandle As IntPtr, _
                                                  ByVal lpData As Integer) As Integer

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Releases nothing besides setting disposedValue. The progress dialog is closed by the Finally
    ''' blocks of GoRestore and GoDelete, not here.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' Tells the runtime not to run a finalizer for this instance once Dispose has been called
        ' explicitly.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>
    ''' 処理
    ''' </summary>
    ''' <param name="eActMode">エンム情報</param>
    ''' <param name="lstActions">実行するファイルリスト</param>
    ''' <param name="ParentForm">親フォーム</param>
    ''' <param name="SettingM">設定クラス</param>
    ''' <param name="passPhraseInput"></param>
    ''' <param name="IsNotFreePath"></param>
    ''' <param name="isDispEasyResult"></param>
    ''' <param name="isFullSF"></param>
    ''' <param name="cntF"></param>
    ''' <param name="cntD"></param>
    ''' <param name="isDelReadOnly"></param>
    ''' <param name="isCanceled"></param>
    ''' <param name="isDelOneFolder"></param>
    ''' <returns></returns>
    ''' <remarks>ファイルリストに沿って処理を実行する</remarks>
    Public Function DoAction(ByVal eActMode As enmActModeUI, _
                             ByVal lstActions As List(Of String), _
                             ByVal ParentForm As Form, _
                             ByVal SettingM As ReadWriteXML.ReadWriteConfigXML.clsSeparateFile, _
                             ByVal passPhraseInput As String, _
                             ByVal IsNotFreePath As Boolean, _
                             ByVal isDispEasyResult As Boolean, _
                             ByVal isFullSF As Boolean, _
                             ByVal cntF As Long, _
                             ByVal cntD As Long, _
                             Optional ByVal isDelReadOnly As Boolean = False, _
                             Optional ByVal isWithChangedSetting As Boolean = False, _
                             Optional ByRef isCanceled As Boolean = False, _
                             Optional ByVal isDelOneFolder As Boolean = False) As Boolean
        ' The four counters start at zero, and GoRestore or GoDelete fill them by reference. The
        ' Boolean results of those two methods are not examined, so DoAction returns True whenever
        ' no exception escapes, even after a cancelled or partly failed run.
        Try
            Dim cntOkF As Long = 0
            Dim cntNgF As Long = 0
            Dim cntOkD As Long = 0
            Dim cntNgD As Long = 0

            Select Case eActMode
                Case enmActModeUI.Restore
                    ' The marker is written before any restore work and removed by
                    ' DelRestoreStatusFile afterwards. A .restore file therefore exists in the
                    ' STATUS folder while a restore runs, and it remains if DelRestoreStatusFile
                    ' is never reached.
                    MakeRestoreStatusFile()

                    ' In stand-alone mode the phrase typed by the user is used. Otherwise the
                    ' phrase stored in the settings object is passed, and GoRestore decrypts it
                    ' into the key instead of deriving one.
                    If _isStandAlone = True Then
                        GoRestore(lstActions, ParentForm, passPhraseInput, SettingM.IsEncryption, SettingM.IsCompress, SettingM.BackupToFolder, IsNotFreePath, isFullSF, cntOkF, cntNgF, cntOkD, cntNgD)
                    Else
                        GoRestore(lstActions, ParentForm, SettingM.PassPhrase, SettingM.IsEncryption, SettingM.IsCompress, SettingM.BackupToFolder, IsNotFreePath, isFullSF, cntOkF, cntNgF, cntOkD, cntNgD)
                    End If

                Case enmActModeUI.Delete
                    GoDelete(lstActions, ParentForm, cntOkF, cntNgF, cntOkD, cntNgD, isDelReadOnly, isCanceled, isDelOneFolder)

            End Select

            ' Runs after GoRestore whether that run succeeded, was cancelled or returned False,
            ' because GoRestore catches its own exceptions.
            If eActMode = enmActModeUI.Restore Then
                DelRestoreStatusFile()
            End If

            ' Delete with isDispEasyResult shows only a short message box. Every other
            ' combination, including each restore, shows dlgResult with the caller's expected
            ' totals cntF and cntD beside the success and failure counts just gathered.
            If eActMode = enmActModeUI.Delete And isDispEasyResult = True Then
                ' 結果ダイアログを表示しない場合
                MessageBox.Show("削除しました。", "AirBack 情報", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Else
                ' 結果情報の表示
                Dim dlgRst As New dlgResult(eActMode, cntF, cntOkF, cntNgF, cntD, cntOkD, cntNgD)
                ' Passing ParentForm makes the result dialog modal to the caller's form.
                dlgRst.ShowDialog(ParentForm)
            End If

            Return True

        Catch ex As Exception
            ' ログ書き込み
            _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.FS003, Now(), AccessLog.AccessLog.enmMessageLevel.ERR, _
                                System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name, _
                                System.Reflection.MethodBase.GetCurrentMethod().Name, 0, 0, 0, "", ex.Message, "", "")

            Return False
        End Try
    End Function

    ''' <summary>
    ''' リストアの終了状況ステータスファイルの作成
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MakeRestoreStatusFile()
        ' The file name is the current time formatted as yyyyMMddHHmmss followed by .restore, and
        ' the content is a single space, because only the file's presence matters. If the STATUS
        ' folder does not exist, the StreamWriter constructor throws; the error is logged and the
        ' restore goes ahead anyway.
        Try
            Dim sdir As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\RI\AirBack\" & _
                                 Environment.UserName & "\STATUS"
            Dim sfileRestore As String = Path.Combine(sdir, Now.ToString("yyyyMMddHHmmss") & ".restore")
            Dim sw As New IO.StreamWriter(sfileRestore, False, System.Text.Encoding.UTF8)
            sw.Write(" ")
            sw.Close()
            sw.Dispose()
        Catch ex As Exception
            ' ログ書き込み
            _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.FS003, Now(), AccessLog.AccessLog.enmMessageLevel.ERR, _
                                System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name, _
                                System.Reflection.MethodBase.GetCurrentMethod().Name, 0, 0, 0, "", ex.Message, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' リストアの終了状況ステータスファイルの削除
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DelRestoreStatusFile()
        Try
            Dim sdir As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\RI\AirBack\" & _
                                 Environment.UserName & "\STATUS"

            ' Removes every .restore file in the folder, not only the one written for this run.
            ' The name is lowered before the extension is compared, so .RESTORE matches too. A
            ' missing folder makes GetFiles throw, and that error is logged and otherwise ignored.
            Dim DrI As New IO.DirectoryInfo(AddFolderSlash(sdir))
            For Each fi As IO.FileInfo In DrI.GetFiles
                If Path.GetExtension(fi.Name.ToLower) = ".restore" Then
                    IO.File.Delete(fi.FullName)
                End If
            Next

        Catch ex As Exception
            ' ログ書き込み
            _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.FS003, Now(), AccessLog.AccessLog.enmMessageLevel.ERR, _
                                System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name, _
                                System.Reflection.MethodBase.GetCurrentMethod().Name, 0, 0, 0, "", ex.Message, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' コールバック処理
    ''' </summary>
    ''' <param name="totalFileSize">合計のファイルサイズ</param>
    ''' <param name="totalBytesTransferred">合計のバイトされた数</param>
    ''' <param name="streamSize">ストリームのファイルサイズ</param>
    ''' <param name="streamBytesTransferred">ストリームのバイトされた数</param>
    ''' <param name="streamNumber">ストリームの数</param>
    ''' <param name="callbackReason">コールバックの原因</param>
    ''' <param name="sourceHandle">元のファイルのハンドル</param>
    ''' <param name="destinationHandle">宛先のファイルのハンドル</param>
    ''' <param name="lpData">任意の32ビット値データ</param>
    ''' <returns>COPY_FILE_XXX : 処理の継続・キャンセル</returns>
    ''' <remarks>リストア処理の呼び出し時に登録する関数</remarks>
    Private Function ProgressRoutine(ByVal totalFileSize As Long, _
                                    ByVal totalBytesTransferred As Long, _
                                    ByVal streamSize As Long, _
                                    ByVal streamBytesTransferred As Long, _
                                    ByVal streamNumber As Integer, _
                                    ByVal callBackReason As Integer, _
                                    ByVal sourceHandle As IntPtr, _
                                    ByVal destinationHandle As IntPtr, _
                                    ByVal lpData As Integer) As Integer
        ' Called by the native copy for each progress notification. It returns 1 once the user has
        ' cancelled and 0 otherwise, which are the cancel and continue codes of a Win32 copy
        ' progress routine, and it ignores the other arguments. After ConfirmOverWrite has
        ' replaced _pd, the flag of the new dialog is the one read.
        If _pd.Canceled = True Then
            Return 1
        End If

        Return 0
    End Function

    ''' <summary>
    ''' リストア処理
    ''' </summary>
    ''' <param name="lstRestore">実行するファイルリスト</param>
    ''' <param name="ParentForm">親フォーム</param>
    ''' <param name="PassPhrase">暗号化キー</param>
    ''' <param name="isEncryption">暗号化フラグ</param>
    ''' <param name="isCompress">圧縮フラグ</param>
    ''' <param name="FolderBackupTo">バックアップ出力先</param>
    ''' <param name="isNotFreePath">フォルダ指定かどうか</param>
    ''' <param name="isFullSF">付箋フォルダーの暗号化の有無</param>
    ''' <param name="cntOkF">ファイルの成功数</param>
    ''' <param name="cntNgF">ファイルの失敗数</param>
    ''' <param name="cntOkD">フォルダの成功数</param>
    ''' <param name="cntNgD">フォルダの失敗数</param>
    ''' <returns>True:正常　False:異常終了</returns>
    ''' <remarks>リストに沿ってリストア処理を実施</remarks>
    Private Function GoRestore(ByVal lstRestore As List(Of String), ByVal ParentForm As Form, ByVal PassPhrase As String, _
                               ByVal isEncryption As Boolean, ByVal isCompress As Boolean, ByVal FolderBackupTo As String, _
                               ByVal isNotFreePath As Boolean, ByVal isFullSF As Boolean, _
                               ByRef cntOkF As Long, ByRef cntNgF As Long, ByRef cntOkD As Long, ByRef cntNgD As Long) As Boolean
        ' A local structure, so every counter starts at zero. CountUpRestore fills it entry by
        ' entry, and WriteStatusFile merges it into the daily status file.
        Dim tRestoreCount As typRestoreCount
        ' The delegate is kept in a local for the whole loop so it stays reachable while native
        ' code may call it. A delegate created inline in each call could be collected by the
        ' garbage collector in the middle of a copy.
        Dim newCallback As Rx77ProgressRoutine = New Rx77ProgressRoutine(AddressOf Me.ProgressRoutine)

        Try
            ' ConfirmOverWrite sets the two overwrite flags, and they stay set for the rest of the
            ' list; once either is True, no further prompt appears. RX77SetFileAttributes records
            ' whether the current destination is read-only, so that flag can be cleared before the
            ' restore writes.
            Dim RX77OverwriteAll As Boolean = False
            Dim RX77NoOverwriteAll As Boolean = False
            Dim RX77SetFileAttributes As Boolean = False
            ' Both keys are 16 bytes. RX77key serves ordinary entries, and RX77key_SF serves only
            ' entries whose sixth field is 1.
            Dim RX77key(15) As Byte
            Dim RX77key_SF(15) As Byte
            Dim OldKindBackup As String = ""
            Dim cntRestore As Integer = 0

            If _isStandAlone = True Then
                '暗号化キー
                '暗号化を使用していない場合でも一応セットはしておく
                GetCryptKey(enmRX77KeyType.enmRX77LicenseKey, PassPhrase, RX77key(0))
            Else
                ' In networked mode the preallocated array is thrown away and replaced by whatever
                ' array DoDecryptPassphrase2 returns for the stored phrase.
                RX77key = Nothing
                RX77key = DoDecryptPassphrase2(PassPhrase)
            End If
            ' The sticky-folder key depends on isFullSF and the backup destination, and it is
            ' prepared once for the whole list.
            GetPassPhraseSF(isFullSF, FolderBackupTo, RX77key_SF)

            ' The bar counts entries, so Maximum is the list length and each completed entry moves
            ' it on by one.
            _pd = New ProgressDialog
            _pd.Title = "リストア進捗状況"
            _pd.Minimum = 0
            _pd.Maximum = lstRestore.Count
            _pd.Value = 0
            _pd.Show(ParentForm)             ' 親フォームを指定
            _pd.TopMost = True
            _pd.Message = "リストア中です..."

            Do
                ' The way out of the loop, reached once every entry has been handled. An empty
                ' list reaches it at once and still writes an OK summary with four zeros and a
                ' status-file update.
                If Not (cntRestore < lstRestore.Count) Then
                    If cntNgF = 0 And cntNgD = 0 Then
                        ' 成功
                        WriteLog(_TmpFile, Now(), enmMessageLevelLog.OK, 0, EditSuccessString(cntOkF, cntNgF, cntOkD, cntNgD))
                    Else
                        ' 失敗
                        WriteLog(_TmpFile, Now(), enmMessageLevelLog.NG, 0, EditSuccessString(cntOkF, cntNgF, cntOkD, cntNgD))
                    End If

                    ' ログ書き込み 終了
                    _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.FS003, Now(), AccessLog.AccessLog.enmMessageLevel.INF, _
                                        System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name, _
                                        System.Reflection.MethodBase.GetCurrentMethod().Name, 0, 0, 0, _
                                        FolderBackupTo, _
                                        EditSuccessString(cntOkF, cntNgF, cntOkD, cntNgD), " ", OldKindBackup)
                    Exit Do
                End If

                ' ダイアログ表示判定
                Dim eRestoreType As CommonFunc.enmRestoreType

                ' RestoreFileResult starts True and stays True for folder entries and for in-place
                ' mailer restores; for the mailer restores, RestoreFileError carries the outcome
                ' instead.
                Dim RestoreFileResult As Boolean = True
                Dim RestoreFileError As Integer = 0

                ' メール種別を設定
                Dim RX77BackupType As Integer = -1
                ' Each entry has the form kind|type|source|destination|sticky, with an optional
                ' sixth field. An entry with fewer than five fields makes the strBackup(4) test
                ' below throw, which ends the whole run through the outer Catch.
                Dim strBackup() As String = lstRestore.Item(cntRestore).Split("|".ToCharArray())

                ' Only the mail-client kinds and Firefox bookmarks get a positive type code for
                ' the mailer library. Every other kind keeps -1.
                Select Case strBackup(0)
                    Case CommonFunc.enmRX77SourceType.OutlookExpress.ToString  'Outlook Express
                        RX77BackupType = 1

                    Case CommonFunc.enmRX77SourceType.Becky.ToString       'Becky
                        RX77BackupType = 2

                    Case CommonFunc.enmRX77SourceType.Outlook.ToString     'Outlook
                        RX77BackupType = 3

                    Case CommonFunc.enmRX77SourceType.WinMail.ToString     'Windows Mail
                        RX77BackupType = 4

                    Case CommonFunc.enmRX77SourceType.FirefoxBM.ToString   'Firefox ブックマーク
                        RX77BackupType = 5

                    Case CommonFunc.enmRX77SourceType.ThunderBird.ToString 'Thunderbird
                        RX77BackupType = 6

                    Case CommonFunc.enmRX77SourceType.WinLiveMail.ToString 'Windows Live Mail
                        RX77BackupType = 7
                End Select

                ' リストアTypeがFavorite/Boookmaekrのときかつ、リストアがフォルダ指定のとき
                ' or その他の場合 ・・・ ProgressDialogの表示を切り替える
                '  フォルダ指定のとき・・・取り消し不能
                '  その他            ・・・取り消し可能

                If RX77BackupType > 0 AndAlso isNotFreePath = True Then
                    _pd.DisableCancel = True
                End If

                ' リストア種別が違う場合
                If OldKindBackup <> "" Then
                    If OldKindBackup <> strBackup(0) Then
                        If cntNgF = 0 And cntNgD = 0 Then
                            ' 成功
                            WriteLog(_TmpFile, Now(), enmMessageLevelLog.OK, 0, EditSuccessString(cntOkF, cntNgF, cntOkD, cntNgD))
                        Else
                            ' 失敗
                            WriteLog(_TmpFile, Now(), enmMessageLevelLog.NG, 0, EditSuccessString(cntOkF, cntNgF, cntOkD, cntNgD))
                        End If

                        ' ログ書き込み 終了
                        _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.FS003, Now(), AccessLog.AccessLog.enmMessageLevel.INF, _
                                            System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name, _
                                            System.Reflection.MethodBase.GetCurrentMethod().Name, 0, 0, 0, _
                                            FolderBackupTo, _
                                            EditSuccessString(cntOkF, cntNgF, cntOkD, cntNgD), "", OldKindBackup)
                    End If
                End If

                ' Checked before each entry. A cancel here writes the cancellation and summary
                ' lines plus the status file, then returns True. OldKindBackup still names the
                ' previous entry's kind, so it is empty when the first entry is the one cancelled.
                If _pd.Canceled = True Then
                    ' ログ書き込み
                    WriteLog(_TmpFile, Now(), enmMessageLevelLog.INFO, 0, "リストアキャンセル", EditSuccessString(cntOkF, cntNgF, cntOkD, cntNgD))

                    ' ログ書き込み
                    _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.BS001, Now(), AccessLog.AccessLog.enmMessageLevel.INF, _
                                        System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name, _
                                        System.Reflection.MethodBase.GetCurrentMethod().Name, 3, 0, 0, FolderBackupTo, "リストアキャンセル", _
                                        EditSuccessString(cntOkF, cntNgF, cntOkD, cntNgD), strBackup(0))
                    ' ログ書き込み
                    _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.FS003, Now(), AccessLog.AccessLog.enmMessageLevel.INF, _
                                        System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name, _
                                        System.Reflection.MethodBase.GetCurrentMethod().Name, 0, 0, 0, FolderBackupTo, _
                                        EditSuccessString(cntOkF, cntNgF, cntOkD, cntNgD), " ", OldKindBackup)

                    ' カウントの取得処理
                    WriteStatusFile(tRestoreCount, FolderBackupTo)

                    Return True
                End If

                ' Bit 1 means encryption, bit 2 compression and bit 4 sticky encryption. For
                ' example, a five-field entry with isEncryption True, isCompress True and a sticky
                ' field of 1 gives 1 Or 2 Or 4 = 7, and a six-field entry ending in 1 sets bit 1
                ' even when isEncryption is False.
                Dim RX77Option As Integer = 0
                If strBackup.Length() = 6 AndAlso strBackup(5) = "1" Then
                    'ファイル A の暗号化が有効で、リストア単位がファイルだったら
                    RX77Option = &H1            '1ビット目：暗号化を使用する。
                Else
                    If isEncryption = True Then
                        'ファイル A の暗号化が有効の時
                        RX77Option = &H1            '1ビット目：暗号化を使用する。
                    End If
                End If
                If isCompress = True Then
                    '圧縮が有効の時
                    RX77Option = RX77Option Or &H2  '2ビット目：圧縮を使用する。
                End If
                If strBackup(4) = "1" Then
                    '付箋の時 Map Sticky
                    RX77Option = RX77Option Or &H4  '3ビット目：Sticky 暗号化を使用する。
                End If

                ' フォルダor ファイルを判定
                eRestoreType = CheckFolderOrFile(strBackup(1))

                ' The type field picks the branch. Folder creates the destination folder, File
                ' restores one file, and anything else is either restored like a file or handed to
                ' the mailer library, depending on isNotFreePath.
                Select Case eRestoreType
                    Case CommonFunc.enmRestoreType.Folder                   ' フォルダ
                        ' An existing destination folder counts as a success with no work done, so
                        ' restoring the same list again does not turn folder entries into
                        ' failures.
                        If Directory.Exists(AddFolderSlash(strBackup(3))) = True Then
                            ' 成功
                            WriteLog(_TmpFile, Now(), enmMessageLevelLog.OK, 0, strBackup(2), strBackup(3))
                            ' ログ書き込み
                            _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.FS003, Now(), AccessLog.AccessLog.enmMessageLevel.INF, _
                                              System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name, _
                                              System.Reflection.MethodBase.GetCurrentMethod().Name, 1, 0, 0, _
                                              FolderBackupTo, strBackup(2), strBackup(3), strBackup(0))

                            ' カウントの取得処理
                            cntOkD += 1

                        Else
                            ' CreateDirectory also creates any missing parent folders. A failure
                            ' here affects only this entry and is counted in cntNgD.
                            Try
                                ' フォルダ作成
                                Directory.CreateDirectory(AddFolderSlash(strBackup(3)))

                                ' 成功
                                WriteLog(_TmpFile, Now(), enmMessageLevelLog.OK, 0, strBackup(2), strBackup(3))
                                ' ログ書き込み
                                _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.FS003, Now(), AccessLog.AccessLog.enmMessageLevel.INF, _
                                                      System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name, _
                                                      System.Reflection.MethodBase.GetCurrentMethod().Name, 1, 0, 0, _
                                                      FolderBackupTo, strBackup(2), strBackup(3), strBackup(0))

                                ' カウントの取得処理
                                cntOkD += 1

                            Catch ex As Exception
                                ' 失敗
                                WriteLog(_TmpFile, Now(), enmMessageLevelLog.NG, GetLastError, strBackup(2), strBackup(3))
                                ' ログ書き込み
                                _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.FS003, Now(), AccessLog.AccessLog.enmMessageLevel.ERR, _
                                                      System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name, _
                                                      System.Reflection.MethodBase.GetCurrentMethod().Name, 1, 0, 0, _
                                                      FolderBackupTo, strBackup(2), strBackup(3), strBackup(0))

                                ' カウントの取得処理
                                cntNgD += 1
                            End Try
                        End If

                    Case CommonFunc.enmRestoreType.File                     ' ファイル
                        ' ファイル名が規定サイズより大きい場合
                        If strBackup(3).Length > 260 Then
                            ' Destinations longer than 260 characters, the classic MAX_PATH limit,
                            ' are rejected before any file work and counted as file failures.
                            RestoreFileResult = False
                            ' 失敗
                            WriteLog(_TmpFile, Now(), enmMessageLevelLog.NG, 0, strBackup(3), "リストア先パス名の長さが長すぎるためにリストアできません。")
                            ' ログ書き込み
                            _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.FS003, Now(), AccessLog.AccessLog.enmMessageLevel.ERR, _
                                                  System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name, _
                                                  System.Reflection.MethodBase.GetCurrentMethod().Name, 2, 0, 0, _
                                                  FolderBackupTo, "リストア先パス名の長さが長すぎるためにリストアできません。", strBackup(3), strBackup(0))

                            ' カウントの取得処理
                            cntNgF += 1
                        Else
                            ' 別のファイル名で保存が選択された時にフォルダーが存在しない時に作る
                            If Directory.Exists(AddFolderSlash(Path.GetDirectoryName(strBackup(3)))) = False Then
                                ' Path.GetDirectoryName gives the parent folder of the destination
                                ' file. Creating it lets a restore to a new name land in a folder
                                ' that did not exist before. A failure here throws to the outer
                                ' Catch and ends the run.
                                Directory.CreateDirectory(AddFolderSlash(Path.GetDirectoryName(strBackup(3))))
                            End If

                            Dim dlgRet As enmDlgRet = enmDlgRet.YES
                            Dim ExistsFile As Boolean = False
                            ExistsFile = File.Exists(strBackup(3))

                            ' Reset for every file entry, then set only when the existing
                            ' destination carries the read-only attribute.
                            RX77SetFileAttributes = False
                            If ExistsFile = True Then
                                If (File.GetAttributes(strBackup(3)) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                                    RX77SetFileAttributes = True
                                End If
                            End If

                            ' The prompt appears only for an existing destination while neither
                            ' all-flag is set. With OverwriteAll already set, dlgRet stays YES;
                            ' with NoOverwriteAll set, the YES branch below refuses the file.
                            If (RX77OverwriteAll = False And RX77NoOverwriteAll = False) AndAlso ExistsFile = True Then
                                ' ConfirmOverWrite receives _pd by reference and may put a new
                                ' dialog into it, so every later use of _pd in this method refers
                                ' to that replacement.
                                dlgRet = ConfirmOverWrite(RX77OverwriteAll, RX77NoOverwriteAll, RX77SetFileAttributes, strBackup(3), ParentForm, _pd)
                            End If

                            Select Case dlgRet
                                Case enmDlgRet.YES, enmDlgRet.ALL
                                    ' Leaving the Select here skips logging and counting for this
                                    ' entry. The Canceled check after CountUpRestore then ends the
                                    ' loop.
                                    If _pd.Canceled = True Then
                                        Exit Select
                                    End If

                                    ' An existing file under NoOverwriteAll is skipped.
                                    ' RestoreFileResult becomes False, which CountUpRestore
                                    ' records as a failure for the kind, while cntNgF stays the
                                    ' same.
                                    If ExistsFile = True And RX77NoOverwriteAll = True Then
                                        RestoreFileResult = False
                                    Else
                                        ' Clearing the read-only flag lets the native restore
                                        ' replace the file. File.Exists guards the SetAttributes
                                        ' call, which throws for a missing file.
                                        If RX77SetFileAttributes = True AndAlso IO.File.Exists(strBackup(3)) = True Then
                                            IO.File.SetAttributes(strBackup(3), FileAttributes.Normal)
                                        End If

                                        'ファイルのリストア
                                        If strBackup.Length() = 6 AndAlso strBackup(5) = "1" Then
                                            'ファイル A の暗号化が有効で、リストア単位がファイルだったら
                                            RestoreFileResult = RX77Restore(strBackup(2), strBackup(3), newCallback, 0, 0, 0, RX77Option, RX77key_SF)
                                        Else
                                            ' Ordinary entries use RX77key. The callback lets the
                                            ' dialog's Cancel button stop a long copy, and the
                                            ' Canceled check that follows then skips logging and
                                            ' counting.
                                            RestoreFileResult = RX77Restore(strBackup(2), strBackup(3), newCallback, 0, 0, 0, RX77Option, RX77key)
                                        End If

                                        If _pd.Canceled = True Then
                                            Exit Select
                                        End If

                                        ' Success and failure are written to both logs with the
                                        ' source and destination paths, and a failure also records
                                        ' GetLastError.
                                        If RestoreFileResult = True Then
                                            ' カウントの取得処理
                                            ' 成功
                                            WriteLog(_TmpFile, Now(), enmMessageLevelLog.OK, 0, strBackup(2), strBackup(3))
                                            ' ログ書き込み
                                            _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.FS003, Now(), AccessLog.AccessLog.enmMessageLevel.INF, _
                                                                  System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name, _
                                                                  System.Reflection.MethodBase.GetCurrentMethod().Name, 1, 0, 0, _
                                                                  FolderBackupTo, strBackup(2), strBackup(3), strBackup(0))

                                            cntOkF += 1
                                        Else
                                            ' カウントの取得処理
                                            ' 失敗
                                            WriteLog(_TmpFile, Now(), enmMessageLevelLog.NG, GetLastError(), strBackup(2), strBackup(3))
                                            ' ログ書き込み
                                            _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.FS003, Now(), AccessLog.AccessLog.enmMessageLevel.ERR, _
                                                                  System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name, _
                                                                  System.Reflection.MethodBase.GetCurrentMethod().Name, 1, 0, 0, _
                                                                  FolderBackupTo, strBackup(2), strBackup(3), strBackup(0))

                                            cntNgF += 1
                                        End If
                                    End If

                                ' Declining one file marks only this entry as not restored. No
                                ' file counter changes, and the loop moves on to the next entry.
                                Case enmDlgRet.NO
                                    RestoreFileResult = False

                                Case enmDlgRet.ALLNO
                                    RestoreFileResult = False

                                ' Cancel in the prompt ends the whole restore at once. No summary
                                ' line or status-file update is written on this path, and the
                                ' Finally block closes the dialog.
                                Case enmDlgRet.CANCEL
                                    Return True
                            End Select
                        End If

                    Case Else
                        ' Entries of an unrecognised type are restored like files when
                        ' isNotFreePath is False, but without the path-length check or the
                        ' parent-folder creation that the File branch performs.
                        If isNotFreePath = False Then
                            Dim dlgRet As enmDlgRet = enmDlgRet.YES
                            Dim ExistsFile As Boolean = False
                            ExistsFile = File.Exists(strBackup(3))

                            If (RX77OverwriteAll = False And RX77NoOverwriteAll = False) AndAlso ExistsFile = True Then
                                dlgRet = ConfirmOverWrite(RX77OverwriteAll, RX77NoOverwriteAll, RX77SetFileAttributes, strBackup(3), ParentForm, _pd)
                            End If

                            Select Case dlgRet
                                Case enmDlgRet.YES, enmDlgRet.ALL
                                    If _pd.Canceled = True Then
                                        Exit Select
                                    End If

                                    If ExistsFile = True And RX77NoOverwriteAll = True Then
                                        RestoreFileResult = False
                                    Else
                                        If RX77SetFileAttributes = True AndAlso IO.File.Exists(strBackup(3)) = True Then
                                            IO.File.SetAttributes(strBackup(3), FileAttributes.Normal)
                                        End If

                                        'ファイルのリストア
                                        If strBackup.Length() = 6 AndAlso strBackup(5) = "1" Then
                                            'ファイル A の暗号化が有効で、リストア単位がファイルだったら
                                            RestoreFileResult = RX77Restore(strBackup(2), strBackup(3), newCallback, 0, 0, 0, RX77Option, RX77key_SF)
                                        Else
                                            RestoreFileResult = RX77Restore(strBackup(2), strBackup(3), newCallback, 0, 0, 0, RX77Option, RX77key)
                                        End If

                                        If _pd.Canceled = True Then
                                            Exit Select
                                        End If

                                        If RestoreFileResult = True Then
                                            ' カウントの取得処理
                                            ' 成功
                                            WriteLog(_TmpFile, Now(), enmMessageLevelLog.OK, 0, strBackup(2), strBackup(3))
                                            ' ログ書き込み
                                            _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.FS003, Now(), AccessLog.AccessLog.enmMessageLevel.INF, _
                                                                  System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name, _
                                                                  System.Reflection.MethodBase.GetCurrentMethod().Name, 1, 0, 0, _
                                                                  FolderBackupTo, strBackup(2), strBackup(3), strBackup(0))

                                            cntOkF += 1
                                        Else
                                            ' カウントの取得処理
                                            ' 失敗
                                            WriteLog(_TmpFile, Now(), enmMessageLevelLog.NG, GetLastError(), strBackup(2), strBackup(3))
                                            ' ログ書き込み
                                            _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.FS003, Now(), AccessLog.AccessLog.enmMessageLevel.ERR, _
                                                                  System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name, _
                                                                  System.Reflection.MethodBase.GetCurrentMethod().Name, 1, 0, 0, _
                                                                  FolderBackupTo, strBackup(2), strBackup(3), strBackup(0))

                                            cntNgF += 1
                                        End If
                                    End If

                                Case enmDlgRet.NO
                                    RestoreFileResult = False

                                Case enmDlgRet.ALLNO
                                    RestoreFileResult = False

                                Case enmDlgRet.CANCEL
                                    Return True
                            End Select
                        Else
                            ' プログレスダイアログのTopMostを非表示
                            _pd.TopMost = False

                            ' 設定ファイルの構造体を作成
                            Dim RX77mailerOption As typOption = Nothing
                            ' Assigning Nothing gives a zeroed structure, and initialize then
                            ' turns its strings into empty strings before three of them are
                            ' filled.
                            RX77mailerOption.initialize()

                            ' 一時Folderをデフォルトの場所に変更
                            If _TmpPath = "" Then
                                _TmpPath = System.IO.Path.GetTempPath()
                            End If

                            RX77mailerOption.szTemporaryFolder = _TmpPath    ' 任意の作業用フォルダを指定
                            RX77mailerOption.szLogFolder = _LogPath

                            RX77mailerOption.szMessageCaption = "メールリストア"

                            Dim mailerCallback As CALLBACK_STATUS = Nothing
                            ' GetTempFileName creates an empty file with a unique name and passes
                            ' it as the list file. ConvertFileListToLog copies that file's lines
                            ' into the access log, and the file is deleted afterwards.
                            Dim lstFileName As String = System.IO.Path.GetTempFileName()
                            ' Called with isUpdate True and no status callback. A return of 0
                            ' means success and any other value means failure. The whole store
                            ' counts as one folder item in cntOkD or cntNgD, and the same return
                            ' value decides the per-kind tally through CountUpMail.
                            RestoreFileError = RX77mailerRestore(RX77BackupType, strBackup(2), RX77Option, RX77key, mailerCallback, 0, True, RX77mailerOption, lstFileName)
                            If RestoreFileError = 0 Then
                                ' 成功
                                WriteLog(_TmpFile, Now(), enmMessageLevelLog.OK, 0, strBackup(2), strBackup(3))
                                ' ログ書き込み
                                _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.FS003, Now(), AccessLog.AccessLog.enmMessageLevel.INF, _
                                                      System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name, _
                                                      System.Reflection.MethodBase.GetCurrentMethod().Name, 1, 0, 0, _
                                                      FolderBackupTo, strBackup(2), strBackup(3), strBackup(0))

                                cntOkD += 1
                            Else
                                ' 失敗
                                WriteLog(_TmpFile, Now(), enmMessageLevelLog.NG, GetLastError(), strBackup(2), strBackup(3))
                                ' ログ書き込み
                                _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.FS003, Now(), AccessLog.AccessLog.enmMessageLevel.ERR, _
                                                      System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name, _
                                                      System.Reflection.MethodBase.GetCurrentMethod().Name, 1, 0, 0, _
                                                      FolderBackupTo, strBackup(2), strBackup(3), strBackup(0))

                                cntNgD += 1
                            End If

                            ' Runs whatever the mailer returned, so any lines it wrote are logged
                            ' after a failure as well.
                            ConvertFileListToLog(lstFileName, _AccessLog, FolderBackupTo, strBackup(0))

                            ' ファイルを削除
                            System.IO.File.Delete(lstFileName)

                            ' プログレスダイアログのTopMostを表示
                            _pd.TopMost = True
                        End If
                End Select

                'カウントアップ処理
                CountUpRestore(strBackup(0), eRestoreType, isNotFreePath, RestoreFileResult, RestoreFileError, tRestoreCount)

                ' Checked after counting, so an entry interrupted by cancel is still tallied in
                ' the status file before the loop ends. The progress bar does not advance for that
                ' entry.
                If _pd.Canceled = True Then
                    Exit Do
                End If
                ' プログレスダイアログのTopMostを表示
                _pd.TopMost = True

                ' The message is built from the dialog's Value after CountUp. With ten entries it
                ' reads 3/10件 リストア完了... once Value is 3.
                _pd.CountUp()
                _pd.Message = _pd.Value.ToString() & "/" & lstRestore.Count.ToString & "件 リストア完了..."

                ' 種別の更新
                OldKindBackup = strBackup(0)

                ' The index advances only here, so every path that stays in the loop reaches this
                ' point once per entry.
                cntRestore += 1
            Loop

            ' カウントの取得処理
            WriteStatusFile(tRestoreCount, FolderBackupTo)

            ' Reached after the list ends normally or after a cancel detected following an entry.
            Return True

        Catch ex As Exception
            ' ログ書き込み
            _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.FS003, Now(), AccessLog.AccessLog.enmMessageLevel.ERR, _
                                System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name, _
                                System.Reflection.MethodBase.GetCurrentMethod().Name, 0, 0, 0, _
                                FolderBackupTo, EditSuccessString(cntOkF, cntNgF, cntOkD, cntNgD), " ", "")
            ' Any exception ends the whole run here, for example a short entry or a throwing
            ' CreateDirectory in the File branch. The status file is not updated on this path.
            Return False

        Finally
            ' Closes whichever dialog _pd holds at this point, which is the replacement if a
            ' prompt was shown.
            If _pd IsNot Nothing Then
                _pd.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' file名を読み込んでAccessLogファイルへ上書きする
    ''' </summary>
    ''' <param name="tmpFileMailer"></param>
    ''' <param name="AccessLog"></param>
    ''' <param name="FolderBackupTo"></param>
    ''' <param name="kindMailer"></param>
    ''' <returns>True:正常終了 False:異常終了</returns>
    ''' <remarks></remarks>
    Private Function ConvertFileListToLog(ByVal tmpFileMailer As String, ByVal AccessLog As Global.AccessLog.AccessLog, _
                                          ByVal FolderBackupTo As String, ByVal kindMailer As String) As Boolean
        ' Reads the mailer's list file as UTF-8 and writes one access-log entry for each non-empty
        ' line. The lines are tab-separated: the second and third fields go in as text and the
        ' fifth is parsed as the integer error code. A missing file counts as success.
        Dim enc As System.Text.Encoding = System.Text.Encoding.UTF8
        Dim fs As System.IO.FileStream = Nothing
        Try
            If System.IO.File.Exists(tmpFileMailer) = False Then
                Return True
            End If

            ' ファイル読み込み開始
            fs = New System.IO.FileStream(tmpFileMailer, IO.FileMode.Open, _
                                          IO.FileAccess.Read, IO.FileShare.ReadWrite)
            ' FileShare.ReadWrite lets the file be opened even while another handle still has it
            ' open for writing.
            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(fs, enc)
            Dim LineTxt As String = ""
            Do While sr.EndOfStream = False
                LineTxt = sr.ReadLine
                If LineTxt = "" Then
                    ' 何もしない
                Else
                    ' A line with fewer than five fields, or with a fifth field that is not a
                    ' number, throws. The Catch logs the error and returns False, and the
                    ' remaining lines are not copied.
                    Dim strLine() As String = LineTxt.Split(vbTab.ToCharArray())
                    AccessLog.WriteLog(Global.AccessLog.AccessLog.enmLogKind.FS003, Now(), Global.AccessLog.AccessLog.enmMessageLevel.INF, _
                                       System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name, _
                                       System.Reflection.MethodBase.GetCurrentMethod().Name, 0, 0, _
                                       CInt(strLine(4)), FolderBackupTo, strLine(1), strLine(2), kindMailer)
                End If
            Loop

            Return True

        Catch ex As Exception
            ' ログ書き込み
            _AccessLog.WriteLog(Global.AccessLog.AccessLog.enmLogKind.FS003, Now(), Global.AccessLog.AccessLog.enmMessageLevel.ERR, _
                                System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name, _
                                System.Reflection.MethodBase.GetCurrentMethod().Name, 0, 0, 0, "", ex.Message, "", "")
            Return False

        Finally
            ' リソース開放
            If fs IsNot Nothing Then
                ' Closing the FileStream releases the file the StreamReader was reading, so the
                ' File.Delete call in GoRestore can remove it.
                fs.Close()
                fs.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' 成功文字列の編集を行う
    ''' </summary>
    ''' <param name="cntOkF">ファイルの成功数</param>
    ''' <param name="cntNgF">ファイルの失敗数</param>
    ''' <param name="cntOkD">フォルダの成功数</param>
    ''' <param name="cntNgD">フォルダの失敗数</param>
    ''' <returns>編集文字列</returns>
    ''' <remarks></remarks>
    Private Function EditSuccessString(ByVal cntOkF As Long, ByVal cntNgF As Long, ByVal cntOkD As Long, ByVal cntNgD As Long) As String
        ' For example, counts of 3, 1, 2 and 0 give ファイル成功数:3 ファイル失敗数:1 フォルダ成功数:2 フォルダ失敗数:0.
        Return "ファイル成功数:" & cntOkF.ToString & " ファイル失敗数:" & cntNgF.ToString & " " & _
                                    "フォルダ成功数:" & cntOkD.ToString & " フォルダ失敗数:" & cntNgD.ToString
    End Function

    ''' <summary>
    ''' Iniファイルの読込処理
    ''' </summary>
    ''' <param name="FileName">Iniファイルのフルパス</param>
    ''' <param name="SectionName">セクション名</param>
    ''' <param name="KeyName">キー名称</param>
    ''' <param name="IsExists">ファイルの有無</param>
    ''' <param name="tCount">成功・エラーのカウントバンク</param>
    ''' <remarks></remarks>
    Private Sub AddIniFileValue(ByVal FileName As String, ByVal SectionName As String, ByVal KeyName As String, ByRef IsExists As Boolean, ByRef tCount As typCount)
        ' Adds a stored OK,NG pair to tCount. A stored value of 4,1 with tCount at 2 successes and
        ' 0 failures leaves 6 and 1. An empty value sets IsExists to False. A value with one field
        ' sets it to True but adds nothing. Non-numeric fields make CInt throw to the caller.
        Dim TmpString As String = ReadStringFromIni(FileName, SectionName, KeyName, "")

        If TmpString = "" Then
            ' データ無し
            IsExists = False
        Else
            ' データ有り
            IsExists = True
            Dim TmpArray() As String = TmpString.Split(","c)

            If TmpArray Is Nothing OrElse TmpArray.Length < 2 Then
                Return
            End If

            tCount.OK += CInt(TmpArray(0))
            tCount.NG += CInt(TmpArray(1))
        End If
    End Sub

    ''' <summary>
    ''' Iniファイルの書き込み
    ''' </summary>
    ''' <param name="FileName">ファイル名</param>
    ''' <param name="SectionName">セクション名</param>
    ''' <param name="KeyName">キー名称</param>
    ''' <param name="IsExists">有無</param>
    ''' <param name="tCount">カウントクラス</param>
    ''' <remarks></remarks>
    Private Sub WriteIniFileValue(ByVal FileName As String, ByVal SectionName As String, ByVal KeyName As String, ByVal IsExists As Boolean, ByVal tCount As typCount)
        ' A key is written when it already existed or when something was counted. Keys that were
        ' never seen stay out of the file, and existing keys are rewritten with their merged
        ' value.
        If IsExists = False And tCount.OK = 0 And tCount.NG = 0 Then
            Return
        End If

        ' Always written as OK,NG, the format that AddIniFileValue reads back.
        Dim strValue As String = tCount.OK.ToString & "," & tCount.NG.ToString
        WriteToIni(FileName, SectionName, KeyName, strValue)
    End Sub

    ''' <summary>
    ''' カウントの取得処理
    ''' </summary>
    ''' <param name="FolderBackupTo">バックアップ出力先URL</param>
    ''' <remarks></remarks>
    Private Sub WriteStatusFile(ByVal tRestoreCount As typRestoreCount, ByVal FolderBackupTo As String)
        ' One status file per day, named rt_ plus the date as yyyyMMdd, with one INI section per
        ' backup destination. tRestoreCount arrives as a copy, so the sums built here leave the
        ' caller's counters unchanged. All reads come before any write, so a malformed stored
        ' value throws before anything is written.
        Try
            Dim sFileName As String = Path.Combine(_LogPath, "rt_" & _
                                                             Now.ToString("yyyyMMdd") & ".status")

            ' IsExists(i) belongs to the i-th key in the fixed order below, so the read list and
            ' the write list must keep the same order.
            Dim IsExists(17) As Boolean

            ' Without an existing file every IsExists stays False, so only kinds with a nonzero
            ' count are written.
            If File.Exists(sFileName) = True Then
                AddIniFileValue(sFileName, FolderBackupTo, "DT", IsExists(0), tRestoreCount.DT)
                AddIniFileValue(sFileName, FolderBackupTo, "MD", IsExists(1), tRestoreCount.MD)
                AddIniFileValue(sFileName, FolderBackupTo, "MM", IsExists(2), tRestoreCount.MM)
                AddIniFileValue(sFileName, FolderBackupTo, "MP", IsExists(3), tRestoreCount.MP)
                AddIniFileValue(sFileName, FolderBackupTo, "MV", IsExists(4), tRestoreCount.MV)
                AddIniFileValue(sFileName, FolderBackupTo, "IE", IsExists(5), tRestoreCount.IE)
                AddIniFileValue(sFileName, FolderBackupTo, "OE", IsExists(6), tRestoreCount.OE)
                AddIniFileValue(sFileName, FolderBackupTo, "BK", IsExists(7), tRestoreCount.BK)                ' Becky!対応
                AddIniFileValue(sFileName, FolderBackupTo, "OL", IsExists(8), tRestoreCount.OL)
                AddIniFileValue(sFileName, FolderBackupTo, "WM", IsExists(9), tRestoreCount.WM)
                AddIniFileValue(sFileName, FolderBackupTo, "FF", IsExists(10), tRestoreCount.FF)
                AddIniFileValue(sFileName, FolderBackupTo, "TB", IsExists(11), tRestoreCount.TB)
                AddIniFileValue(sFileName, FolderBackupTo, "WL", IsExists(12), tRestoreCount.WL)
                AddIniFileValue(sFileName, FolderBackupTo, "GC", IsExists(13), tRestoreCount.GC)
                AddIniFileValue(sFileName, FolderBackupTo, "EG", IsExists(14), tRestoreCount.EG)
                AddIniFileValue(sFileName, FolderBackupTo, "SF", IsExists(15), tRestoreCount.SF)
                AddIniFileValue(sFileName, FolderBackupTo, "LD", IsExists(16), tRestoreCount.LD)
                AddIniFileValue(sFileName, FolderBackupTo, "NP", IsExists(17), tRestoreCount.NP)
            End If

            ' 書き込み
            WriteIniFileValue(sFileName, FolderBackupTo, "DT", IsExists(0), tRestoreCount.DT)
            WriteIniFileValue(sFileName, FolderBackupTo, "MD", IsExists(1), tRestoreCount.MD)
            WriteIniFileValue(sFileName, FolderBackupTo, "MM", IsExists(2), tRestoreCount.MM)
            WriteIniFileValue(sFileName, FolderBackupTo, "MP", IsExists(3), tRestoreCount.MP)
            WriteIniFileValue(sFileName, FolderBackupTo, "MV", IsExists(4), tRestoreCount.MV)
            WriteIniFileValue(sFileName, FolderBackupTo, "IE", IsExists(5), tRestoreCount.IE)
            WriteIniFileValue(sFileName, FolderBackupTo, "OE", IsExists(6), tRestoreCount.OE)
            WriteIniFileValue(sFileName, FolderBackupTo, "BK", IsExists(7), tRestoreCount.BK)                  ' Becky!対応
            WriteIniFileValue(sFileName, FolderBackupTo, "OL", IsExists(8), tRestoreCount.OL)
            WriteIniFileValue(sFileName, FolderBackupTo, "WM", IsExists(9), tRestoreCount.WM)
            WriteIniFileValue(sFileName, FolderBackupTo, "FF", IsExists(10), tRestoreCount.FF)
            WriteIniFileValue(sFileName, FolderBackupTo, "TB", IsExists(11), tRestoreCount.TB)
            WriteIniFileValue(sFileName, FolderBackupTo, "WL", IsExists(12), tRestoreCount.WL)
            WriteIniFileValue(sFileName, FolderBackupTo, "GC", IsExists(13), tRestoreCount.GC)
            WriteIniFileValue(sFileName, FolderBackupTo, "EG", IsExists(14), tRestoreCount.EG)
            WriteIniFileValue(sFileName, FolderBackupTo, "SF", IsExists(15), tRestoreCount.SF)
            WriteIniFileValue(sFileName, FolderBackupTo, "LD", IsExists(16), tRestoreCount.LD)
            WriteIniFileValue(sFileName, FolderBackupTo, "NP", IsExists(17), tRestoreCount.NP)

        Catch ex As Exception
            ' ログ書き込み
            _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.FS003, Now(), AccessLog.AccessLog.enmMessageLevel.ERR, _
                                System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name, _
                                System.Reflection.MethodBase.GetCurrentMethod().Name, 0, 0, 0, "", ex.Message, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' カウントの取得処理
    ''' </summary>
    ''' <param name="IsSuccess">成功ならTrue</param>
    ''' <param name="tCount">カウントクラス</param>
    ''' <remarks>ファイルの成功・失敗のカウントアップを行う</remarks>
    Private Sub CountUpFile(ByVal IsSuccess As Boolean, ByRef tCount As typCount)
        ' One call adds exactly one to OK or to NG.
        If IsSuccess = True Then
            tCount.OK += 1
        Else
            tCount.NG += 1
        End If
    End Sub

    ''' <summary>
    ''' カウントの取得処理
    ''' </summary>
    ''' <param name="IsSuccess">成功ならTrue</param>
    ''' <param name="lnSuccess">成功・失敗時の戻り値に沿ったlong情報</param>
    ''' <param name="IsNotFreePath">フォルダ指定時ならTrue</param>
    ''' <param name="tCount">カウントクラス</param>
    ''' <remarks>メールの成功・失敗のカウントアップを行う</remarks>
    Private Sub CountUpMail(ByVal IsSuccess As Boolean, ByVal lnSuccess As Long, _
                             ByVal IsNotFreePath As Boolean, ByRef tCount As typCount)
        ' For entries restored in place, the native return code decides: 0 counts as OK and
        ' anything else as NG. Otherwise the Boolean result is used. For example, a mailer return
        ' of 3 with IsSuccess still True counts as NG.
        If IsNotFreePath = True Then
            '１或いは0
            If lnSuccess = 0 Then
                tCount.OK += 1
            Else
                tCount.NG += 1
            End If
        Else
            If IsSuccess = True Then
                tCount.OK += 1
            Else
                tCount.NG += 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' カウントの取得処理
    ''' </summary>
    ''' <param name="BackupKind">バックアップ種字列</param>
    ''' <param name="eRestoreType">フォルダタイプ</param>
    ''' <param name="IsNotFreePath">フォルダ指定時はTrue</param>
    ''' <param name="IsSuccess">成功時はTrue</param>
    ''' <param name="lnSuccess">成功・失敗時の戻り値</param>
    ''' <param name="tRestoreCount">カウントクラス</param>
    ''' <remarks>リストアカウントの処理</remarks>
    Private Sub CountUpRestore(ByVal BackupKind As String, ByVal eRestoreType As CommonFunc.enmRestoreType, _
                               ByVal IsNotFreePath As Boolean, ByVal IsSuccess As Boolean, ByVal lnSuccess As Long, _
                               ByRef tRestoreCount As typRestoreCount)
        Try
            ' Compares the entry's kind text with each enum name, and a kind not listed changes no
            ' counter. The mail clients, the browser bookmark kinds and StickyFold go through
            ' CountUpMail; Database, Memo, Schedule, Map, Movie, IEFav, LocalData and NotPath go
            ' through CountUpFile.
            Select Case BackupKind
                Case CommonFunc.enmRX77SourceType.Database.ToString    'Database
                    CountUpFile(IsSuccess, tRestoreCount.DT)

                Case CommonFunc.enmRX77SourceType.Memo.ToString        'Memo
                    CountUpFile(IsSuccess, tRestoreCount.MD)

                Case CommonFunc.enmRX77SourceType.Schedule.ToString    'Schedule
                    CountUpFile(IsSuccess, tRestoreCount.MM)

                Case CommonFunc.enmRX77SourceType.Map.ToString         'Map / NaviCustom
                    CountUpFile(IsSuccess, tRestoreCount.MP)

                Case CommonFunc.enmRX77SourceType.Movie.ToString       'Movie
                    CountUpFile(IsSuccess, tRestoreCount.MV)

                Case CommonFunc.enmRX77SourceType.IEFav.ToString       'IE
                    CountUpFile(IsSuccess, tRestoreCount.IE)

                Case CommonFunc.enmRX77SourceType.OutlookExpress.ToString  'Outlook Express
                    CountUpMail(IsSuccess, lnSuccess, IsNotFreePath, tRestoreCount.OE)

                Case CommonFunc.enmRX77SourceType.Becky.ToString      'Becky! 
                    CountUpMail(IsSuccess, lnSuccess, IsNotFreePath, tRestoreCount.BK)

                Case CommonFunc.enmRX77SourceType.Outlook.ToString     'Outlook
                    CountUpMail(IsSuccess, lnSuccess, IsNotFreePath, tRestoreCount.OL)

                Case CommonFunc.enmRX77SourceType.WinMail.ToString     'Windows Mail
                    CountUpMail(IsSuccess, lnSuccess, IsNotFreePath, tRestoreCount.WM)

                Case CommonFunc.enmRX77SourceType.FirefoxBM.ToString   'Firefox ブックマーク
                    CountUpMail(IsSuccess, lnSuccess, IsNotFreePath, tRestoreCount.FF)

                Case CommonFunc.enmRX77SourceType.ThunderBird.ToString 'Thunderbird
                    CountUpMail(IsSuccess, lnSuccess, IsNotFreePath, tRestoreCount.TB)

                Case CommonFunc.enmRX77SourceType.WinLiveMail.ToString 'Windows Live Mail
                    CountUpMail(IsSuccess, lnSuccess, IsNotFreePath, tRestoreCount.WL)

                Case CommonFunc.enmRX77SourceType.GoogleCrome.ToString 'GoogleChrome
                    CountUpMail(IsSuccess, lnSuccess, IsNotFreePath, tRestoreCount.GC)

                Case CommonFunc.enmRX77SourceType.Edge.ToString        'Edge
                    CountUpMail(IsSuccess, lnSuccess, IsNotFreePath, tRestoreCount.EG)

                Case CommonFunc.enmRX77SourceType.StickyFold.ToString        'StickyFolder
                    CountUpMail(IsSuccess, lnSuccess, IsNotFreePath, tRestoreCount.SF)

                Case CommonFunc.enmRX77SourceType.LocalData.ToString        'Local Data
                    CountUpFile(IsSuccess, tRestoreCount.LD)

                Case CommonFunc.enmRX77SourceType.NotPath.ToString        'Not Path
                    CountUpFile(IsSuccess, tRestoreCount.NP)

            End Select
        Catch ex As Exception
            ' ログ書き込み
            _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.FS003, Now(), AccessLog.AccessLog.enmMessageLevel.ERR, _
                                System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name, _
                                System.Reflection.MethodBase.GetCurrentMethod().Name, 0, 0, 0, "", ex.Message, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' 上書き確認
    ''' </summary>
    ''' <param name="isOverWrite">単純上書き</param>
    ''' <param name="isAllNo">すべて上書きしない</param>
    ''' <param name="isReadonly"></param>
    ''' <param name="FileName">ファイル名</param>
    ''' <param name="ParentForm">親フォーム</param>
    ''' <param name="pd">プログレスダイアログ</param>
    ''' <returns>選択したdialog結果</returns>
    ''' <remarks></remarks>
    Private Function ConfirmOverWrite(ByRef isOverWrite As Boolean, ByRef isAllNo As Boolean, ByVal isReadonly As Boolean, ByVal FileName As String, ByVal ParentForm As Form, ByRef pd As ProgressDialog) As enmDlgRet
        ' If anything throws, the error is logged and the function ends without a Return, so the
        ' caller receives the default enum value, YES.
        Try
            ' Closes the progress dialog while the modal overwrite prompt is open, then builds a
            ' new dialog with the same range and value and hands it back through pd. If pd is
            ' Nothing, the saved range and value stay at zero.
            Dim myMin, myMax, myValue As Integer

            If pd IsNot Nothing Then
                myMin = pd.Minimum
                myMax = pd.Maximum
                myValue = pd.Value

                pd.Close()
            End If

            Dim dlgRet As enmDlgRet = enmDlgRet.YES
            ' The prompt is placed at the former location of the closed progress dialog.
            Dim dlgOvW As New dlgOverWrite(isReadonly, Path.GetFileName(FileName), pd.Location)
            dlgOvW.Location = pd.Location
            isReadonly = False
            ' Both all-flags are cleared before the prompt. Only the OK (apply to all) answer sets
            ' isOverWrite, and only the Ignore (skip all) answer sets isAllNo.
            isOverWrite = False
            isAllNo = False

            ' Any result other than the five listed leaves dlgRet at YES.
            Select Case dlgOvW.ShowDialog
                Case DialogResult.Yes
                    dlgRet = enmDlgRet.YES
                Case DialogResult.OK
                    isOverWrite = True
                    dlgRet = enmDlgRet.ALL
                Case DialogResult.No
                    dlgRet = enmDlgRet.NO
                Case DialogResult.Ignore
                    isAllNo = True
                    dlgRet = enmDlgRet.ALLNO
                Case DialogResult.Cancel
                    dlgRet = enmDlgRet.CANCEL
            End Select

            dlgOvW.Dispose()

            ' The new dialog gets its title, range, value, TopMost state and message restored.
            pd = New ProgressDialog
            pd.Title = "リストア進捗状況"
            pd.Minimum = myMin
            pd.Maximum = myMax
            pd.Value = myValue
            pd.Show(ParentForm)             ' 親フォームを指定
            pd.TopMost = True
            pd.Message = "リストア中です"

            Return dlgRet

        Catch ex As Exception
            ' ログ書き込み
            _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.FS003, Now(), AccessLog.AccessLog.enmMessageLevel.ERR, _
                                System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name, _
                                System.Reflection.MethodBase.GetCurrentMethod().Name, 0, 0, 0, "", ex.Message, "", "")
        End Try
    End Function

    ''' <summary>
    ''' 削除処理
    ''' </summary>
    ''' <param name="lstDelete">削除するファイルリスト</param>
    ''' <param name="ParentForm">親フォーム</param>
    ''' <returns>True:正常 False:異常</returns>
    ''' <remarks></remarks>
    Private Function GoDelete(ByVal lstDelete As List(Of String), _
                              ByVal ParentForm As Form, _
                              ByRef cntOkF As Long, ByRef cntNgF As Long, ByRef cntOkD As Long, ByRef cntNgD As Long, _
                              Optional ByVal isDelReadOnly As Boolean = False, Optional ByRef isCanceled As Boolean = False, _
                              Optional ByVal isDelOneFolder As Boolean = False) As Boolean
        ' Deletes the files and folders of a pipe-separated list while showing progress. Each
        ' entry is split on |; its second field, parsed as an integer, selects file or folder
        ' handling, and its third field is the path. Attribute changes and deletions are retried
        ' up to ten times, with 100 ms pauses after failures.
        Try
            _pd = New ProgressDialog
            _pd.Title = "削除進捗状況"
            _pd.Minimum = 0
            _pd.Maximum = lstDelete.Count
            _pd.Value = 0
            _pd.Show(ParentForm)            ' 親フォームを指定
            _pd.TopMost = True
            _pd.Message = "削除中です"

            For i As Integer = 0 To lstDelete.Count - 1
                ' A cancel ends the run with True after a single INFO line. The counters keep what
                ' was done so far.
                If _pd.Canceled = True Then
                    ' ログ書き込み
                    WriteLog(_TmpFile, Now(), enmMessageLevelLog.INFO, 0, "リストアキャンセル", EditSuccessString(cntOkF, cntNgF, cntOkD, cntNgD))
                    Return True
                End If

                Dim str() As String = Split(lstDelete(i), "|")
                Dim fa As IO.FileAttributes
                Dim b As Boolean = False

                ' A non-numeric type field makes CInt throw outside the inner Try, which ends the
                ' whole run through the outer Catch. A value that matches neither case skips the
                ' entry without counting it.
                Select Case CInt(str(1))
                    Case CommonFunc.enmRestoreType.File
                        Try
                            ' A path that no longer exists counts as a failure, not as already
                            ' deleted.
                            If File.Exists(str(2)) = False Then
                                '失敗
                                WriteLog(_TmpFile, Now(), enmMessageLevelLog.NG, GetLastError(), str(2), "")
                                cntNgF += 1
                                Continue For
                            End If

                            fa = IO.File.GetAttributes(str(2))

                            ' Read-only files are deleted only when isDelReadOnly allows their
                            ' flag to be cleared. Otherwise the entry is passed over without
                            ' changing any counter.
                            If (fa And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                                If isDelReadOnly = True Then
                                    'フラグをはずす
                                    b = False
                                    ' Up to ten attempts, each setting Normal and reading the
                                    ' attributes back. An exception sleeps 100 ms before the next
                                    ' attempt, and the tenth exception is logged as a warning. The
                                    ' worst case is nine sleeps, about 0.9 s per file.
                                    For cnt As Integer = 1 To 10
                                        Try
                                            System.IO.File.SetAttributes(str(2), FileAttributes.Normal)
                                            fa = IO.File.GetAttributes(str(2))
                                            If (fa And FileAttributes.ReadOnly) <> FileAttributes.ReadOnly Then
                                                b = True
                                                Exit For
                                            End If
                                        Catch ex As Exception
                                            If cnt >= 10 Then
                                                ' ログ書き込み
                                                _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.BS001, Now(), AccessLog.AccessLog.enmMessageLevel.WRN, _
                                                                    System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name, _
                                                                    System.Reflection.MethodBase.GetCurrentMethod().Name & "(file)", 0, 0, GetLastError, str(2), "", " ", "")
                                            Else
                                                System.Threading.Thread.Sleep(100)
                                            End If
                                        End Try
                                    Next

                                    If b = False Then
                                        '失敗
                                        WriteLog(_TmpFile, Now(), enmMessageLevelLog.NG, GetLastError(), str(2), "")
                                        cntNgF += 1
                                        Continue For
                                    End If
                                Else
                                    '問答無用で失敗
                                    Continue For
                                End If
                            End If

                            ' The same ten-try pattern applies to the delete. A Delete that
                            ' returns without error while the file still exists goes straight to
                            ' the next attempt without sleeping. Success is counted only once the
                            ' file is confirmed gone.
                            For cnt As Integer = 1 To 10
                                Try
                                    File.Delete(str(2))

                                    If File.Exists(str(2)) = False Then
                                        '成功
                                        WriteLog(_TmpFile, Now(), enmMessageLevelLog.OK, GetLastError(), str(2), "")
                                        cntOkF += 1
                                        Exit For
                                    End If
                                Catch ex As Exception
                                    If cnt >= 10 Then
                                        ' ログ書き込み
                                        _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.BS001, Now(), AccessLog.AccessLog.enmMessageLevel.WRN, _
                                                            System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name, _
                                                            System.Reflection.MethodBase.GetCurrentMethod().Name & "(file)", 0, 0, GetLastError, str(2), "", " ", "")
                                    Else
                                        System.Threading.Thread.Sleep(100)
                                    End If
                                End Try
                            Next

                            ' After all attempts, the file's presence means failure. If it is
                            ' gone, the success was already counted inside the loop.
                            If File.Exists(str(2)) = True Then
                                '失敗
                                WriteLog(_TmpFile, Now(), enmMessageLevelLog.NG, GetLastError(), str(2), "")
                                cntNgF += 1
                                Continue For
                            End If

                        Catch ex As Exception
                            ' ログ書き込み
                            _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.BS001, Now(), AccessLog.AccessLog.enmMessageLevel.WRN, _
                                                System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name, _
                                                System.Reflection.MethodBase.GetCurrentMethod().Name & "(File)", 0, 0, GetLastError, str(2), "", " ", "")
                            ' Exceptions outside the retry loops count as one failure, for example
                            ' reading the attributes of a file that vanished.
                            cntNgF += 1
                        End Try

                    Case CommonFunc.enmRestoreType.Folder
                        Try
                            If Directory.Exists(AddFolderSlash(str(2))) = False Then
                                '失敗
                                WriteLog(_TmpFile, Now(), enmMessageLevelLog.NG, GetLastError(), str(2), "")
                                cntNgD += 1
                                Continue For
                            End If

                            ' File.GetAttributes and File.SetAttributes also accept a folder path.
                            fa = IO.File.GetAttributes(AddFolderSlash(str(2)))

                            If (fa And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                                If isDelReadOnly = True Then
                                    'フラグをはずす
                                    b = False
                                    For cnt As Integer = 1 To 10
                                        Try
                                            System.IO.File.SetAttributes(AddFolderSlash(str(2)), FileAttributes.Normal)
                                            fa = IO.File.GetAttributes(AddFolderSlash(str(2)))
                                            If (fa And FileAttributes.ReadOnly) <> FileAttributes.ReadOnly Then
                                                b = True
                                                Exit For
                                            End If
                                        Catch ex As Exception
                                            If cnt >= 10 Then
                                                ' ログ書き込み
                                                _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.BS001, Now(), AccessLog.AccessLog.enmMessageLevel.WRN, _
                                                                    System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name, _
                                                                    System.Reflection.MethodBase.GetCurrentMethod().Name & "(folder)", 0, 0, GetLastError, str(2), "", " ", "")
                                            Else
                                                System.Threading.Thread.Sleep(100)
                                            End If
                                        End Try
                                    Next

                                    ' A folder whose read-only flag could not be cleared counts as
                                    ' a failure and writes no line to the log.
                                    If b = False Then
                                        '失敗
                                        cntNgD += 1
                                        Continue For
                                    End If
                                Else
                                    '問答無用で失敗
                                    Continue For
                                End If
                            End If

                            For cnt As Integer = 1 To 10
                                Try
                                    ' With isDelOneFolder, DeleteDirectory removes the folder and
                                    ' everything in it permanently. Otherwise Directory.Delete
                                    ' removes only an empty folder and throws for one with
                                    ' contents. A non-empty folder without isDelOneFolder
                                    ' therefore throws ten times, sleeps nine times and ends as a
                                    ' failure.
                                    If isDelOneFolder = True Then
                                        DeleteDirectory(str(2))
                                    Else
                                        Directory.Delete(AddFolderSlash(str(2)))
                                    End If

                                    If Directory.Exists(AddFolderSlash(str(2))) = False Then
                                        '成功
                                        WriteLog(_TmpFile, Now(), enmMessageLevelLog.OK, GetLastError(), str(2), "")
                                        cntOkD += 1
                                        Exit For
                                    End If
                                Catch ex As Exception
                                    If cnt >= 10 Then
                                        ' ログ書き込み
                                        _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.BS001, Now(), AccessLog.AccessLog.enmMessageLevel.WRN, _
                                                            System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name, _
                                                            System.Reflection.MethodBase.GetCurrentMethod().Name & "(folder)", 0, 0, GetLastError, str(2), "", " ", "")
                                    Else
                                        System.Threading.Thread.Sleep(100)
                                    End If
                                End Try
                            Next

                            If Directory.Exists(AddFolderSlash(str(2))) = True Then
                                '失敗
                                WriteLog(_TmpFile, Now(), enmMessageLevelLog.NG, GetLastError(), str(2), "")
                                cntNgD += 1
                                Continue For
                            End If

                        Catch ex As Exception
                            ' ログ書き込み
                            _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.BS001, Now(), AccessLog.AccessLog.enmMessageLevel.WRN, _
                                                System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name, _
                                                System.Reflection.MethodBase.GetCurrentMethod().Name & "(Folder)", 0, 0, GetLastError, str(2), "", " ", "")
                            cntNgD += 1
                        End Try
                End Select

                ' Value is set from the loop index, not incremented. Entries left through Continue
                ' For skip this update, and the bar catches up when the next entry completes: if
                ' entry 4 is skipped, Value jumps from 3 to 5.
                _pd.TopMost = True
                _pd.Value = i + 1
                _pd.Message = (i + 1).ToString & "/" & lstDelete.Count.ToString & "件 削除完了..."

            Next

            Return True

        Catch ex As Exception
            ' ログ書き込み
            _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.FS003, Now(), AccessLog.AccessLog.enmMessageLevel.ERR, _
                                System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name, _
                                System.Reflection.MethodBase.GetCurrentMethod().Name, 0, 0, 0, "", ex.Message, "", "")
            Return False

        Finally
            ' Closes the dialog on every exit path, including the cancel return and the failures.
            If _pd IsNot Nothing Then
                _pd.Close()
            End If
        End Try
    End Function

    ''' <summary>フォルダの削除を行う</summary>
    ''' <param name="dir">対象のフォルダ</param>
    Private Sub DeleteDirectory(ByVal dir As String)
        ' 指定されたフォルダを削除する
        ' エラーのときのみダイアログを表示し、ごみ箱に入れず完全に削除、ユーザーがキャンセルしたときは何もしない
        My.Computer.FileSystem.DeleteDirectory(AddFolderSlash(dir), _
                        FileIO.UIOption.OnlyErrorDialogs, _
                        FileIO.RecycleOption.DeletePermanently, _
                        FileIO.UICancelOption.DoNothing)
    End Sub

    ''' <summary>
    ''' フォルダー if ファイル判定
    ''' </summary>
    ''' <param name="StrSplit">分割した文字列</param>
    ''' <returns>フォルダ種別</returns>
    ''' <remarks></remarks>
    Private Function CheckFolderOrFile(ByVal StrSplit As String) As CommonFunc.enmRestoreType
        ' Compares the text field with the decimal form of each enum value, so leading zeros or
        ' spaces make an entry NotPath. Any other text, including an empty string, also gives
        ' NotPath.
        Select Case StrSplit
            Case CInt(CommonFunc.enmRestoreType.Folder).ToString
                Return CommonFunc.enmRestoreType.Folder
            Case CInt(CommonFunc.enmRestoreType.File).ToString
                Return CommonFunc.enmRestoreType.File
            Case Else
                Return CommonFunc.enmRestoreType.NotPath
        End Select
    End Function

    ''' <summary>
    ''' ファイルへ書き込み
    ''' </summary>
    ''' <param name="TmpFile">一時ファイル名</param>
    ''' <param name="DateEvent">イベント発生日時</param>
    ''' <param name="MessageLevel">イベント</param>
    ''' <param name="ErrCode">エラーコード</param>
    ''' <param name="OtherSrc">ソース</param>
    ''' <param name="OtherDst">出力先</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function WriteLog(ByVal TmpFile As String, ByVal DateEvent As DateTime, ByVal MessageLevel As enmMessageLevelLog, ByVal ErrCode As Integer, _
                              Optional ByVal OtherSrc As String = "", Optional ByVal OtherDst As String = "") As Boolean

        ' Appends one line of five tab-separated fields: the time as yyyy/MM/dd HH:mm:ss, the
        ' source, the destination, the level number and the error code. An OK entry passed error
        ' code 5 is written with level 1 and code 0. A failure to open or write is reported to the
        ' access log and returns False, which the callers in this class do not check.
        Dim enc As System.Text.Encoding = System.Text.Encoding.UTF8
        Dim fs As System.IO.FileStream = Nothing

        Try
            ' ファイル書き込み開始
            fs = New System.IO.FileStream(TmpFile, IO.FileMode.Append, _
                                                IO.FileAccess.Write, IO.FileShare.ReadWrite)
            Dim sw As New System.IO.StreamWriter(fs, enc)
            Dim writeline As String = ""

            ' INFO and OK lines always carry 0, so only NG lines show an error code.
            If (MessageLevel = enmMessageLevelLog.OK Or MessageLevel = enmMessageLevelLog.INFO) Then
                ErrCode = 0
            End If
            writeline = DateEvent.ToString("yyyy/MM/dd HH:mm:ss") & vbTab & _
                        OtherSrc & vbTab & OtherDst & vbTab & _
                        CInt(MessageLevel).ToString & vbTab & ErrCode.ToString

            ' CRLF on every platform: frmDispLog reads the lines back by CRLF.
            sw.Write(writeline & vbCrLf)

            ' リソース開放
            sw.Close()
            sw.Dispose()

            Return True

        Catch ex As Exception
            ' ログ書き込み
            _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.FS003, Now(), AccessLog.AccessLog.enmMessageLevel.ERR, _
                                System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name, _
                                System.Reflection.MethodBase.GetCurrentMethod().Name, 0, 0, 0, "", ex.Message, "", "")

            Return False

        Finally
            ' リソース開放
            If fs IsNot Nothing Then
                ' Closing the writer has already closed fs on the normal path. This covers the
                ' failure paths, where the writer may never have been created.
                fs.Close()
                fs.Dispose()
            End If
        End Try
    End Function

End Class
