' Event handlers for the restore form's buttons and radio buttons: stepping through backup
' generations, moving up and down the folder lists, checking or unchecking every item, choosing a
' restore destination, and running a restore or a delete. Two list views share the work.
' ListViewRestore2 holds the top-level drive or share entries, and ListViewRestore1 holds files
' and folders below a path kept in lblFolderKeep. The handlers decide which list is active from
' its Visible or Enabled flag. A restore builds an item list from the active view, checks the
' passphrase, confirms with the user, may close and later reopen Edge, and hands the list to a
' RestoreOrDelete instance that is disposed afterwards.
Imports System.IO
Imports AirBackRestore.modCommon
Imports AirBackRestore.ClsSpeedCopy
Imports ReadWriteXML.ReadWriteConfigXML
Imports CommonVB.CommonFunc
Imports System.ServiceProcess
Imports Microsoft.Win32
Imports System.Diagnostics
Imports AccessLog.AccessLog

Partial Public Class frmAirBackRestore
    Inherits Form

#Region "画面制御関数"
    '<summary>
    'Rev/Prevボタンクリック動作
    '</summary>
    Private Sub btnPanel4PrevRev_Click(sender As Object, e As EventArgs) _
        Handles btnPanel4Prev.Click, btnPanel4Rev.Click

        ' Every handler in this file wraps its body in Try and shows any exception in a message
        ' box with the class and method name. A bad label value or a missing setting entry
        ' therefore surfaces as a dialog rather than stopping the form.
        Try
            ' Until the separate settings are loaded, there are no generations to browse, so the
            ' click does nothing.
            If _SettingsSeparate Is Nothing Then
                Return
            End If
            ' Both labels hold integers as text. CInt throws on non-numeric text, and the Catch
            ' below reports it.
            Dim intMin As Integer = CInt(lblMin.Text)
            Dim intCntGen As Integer = CInt(lblCntGen.Text)
            Select Case True
                Case sender Is btnPanel4Prev
                    ' Prev moves one step towards lblMin. Example: lblMin 0 and lblCntGen 2 gives
                    ' 1, and both Prev and Rev stay enabled. A second click gives 0, which is no
                    ' longer above the minimum, so both buttons are disabled. At the minimum, the
                    ' click changes nothing.
                    If intCntGen > intMin Then
                        intCntGen -= 1
                        If Not intCntGen > intMin Then
                            btnPanel4Prev.Enabled = False
                            btnPanel4Rev.Enabled = False
                        End If
                        ' After any step back, a later generation exists again, so Next and For
                        ' are re-enabled.
                        btnPanel4Next.Enabled = True
                        btnPanel4For.Enabled = True
                    End If
                Case sender Is btnPanel4Rev
                    ' Rev jumps straight to generation 0, whatever lblMin holds, and sets the same
                    ' button states as reaching the bottom with Prev.
                    intCntGen = 0
                    btnPanel4Prev.Enabled = False
                    btnPanel4Rev.Enabled = False
                    btnPanel4Next.Enabled = True
                    btnPanel4For.Enabled = True
            End Select
            lblCntGen.Text = intCntGen.ToString
            ' Generation 0 is shown as 最新. Any other count n is shown as "n世代前", so 3 becomes
            ' "3世代前".
            lblGeneration.Text = If(lblCntGen.Text = "0", "最新", lblCntGen.Text & "世代前")
            Dim wNode As TreeNode = Me.TreeViewRestore.SelectedNode
            ' The list is rebuilt for the same tree node so it shows the newly chosen generation.
            ' The -1 and empty string are the same arguments the delete refresh passes.
            DispListViewRestore(wNode, -1, "")
        Catch ex As Exception
            MessageBox.Show(Me, _
                            System.Reflection.MethodInfo.GetCurrentMethod.ReflectedType.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbCrLf & _
                            ex.Message, _
                            "AirBack エラー", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)
        End Try
    End Sub
    '<summary>
    '検索ボタンクリック
    '</summary>
    Private Sub btnPanel4Search_Click(sender As Object, e As EventArgs) Handles btnPanel4Search.Click
        Try
            Dim frm As New frmSearch(Me.ImageListForIcon, _listExt)
            With frm
                ' A standalone setup searches the backup set folder directly. Otherwise the search
                ' is limited to the current user's subfolder, so "D:\Backup" becomes
                ' "D:\Backup\RI\<user name>".
                If _isStandAlone Then
                    .SetBackupPath = cmbSelBackupSet.SelectedItem.ToString
                Else
                    .SetBackupPath = Path.Combine(cmbSelBackupSet.SelectedItem.ToString, "RI", System.Environment.UserName)
                End If
                ' The search form receives the first entry of both the PC settings and the media
                ' settings. If either list is empty, Item(0) throws and the Catch reports it.
                .SetSettingPC = Me._SettingMainPC.tSeparateFile.Item(0)
                .SetSettingMedia = Me._SettingMain.tSeparateFile.Item(0)
                .ShowDialog(Me)
                ' ShowDialog is modal, so Dispose only runs after the search window has closed.
                .Dispose()
            End With
        Catch ex As Exception
            MessageBox.Show(Me, _
                            System.Reflection.MethodInfo.GetCurrentMethod.ReflectedType.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbCrLf & _
                            ex.Message, _
                            "AirBack エラー", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)
        End Try
    End Sub
    '<summary>
    '上のフォルダへボタンクリック
    '</summary>
    Private Sub btnUpperFolder_Click(sender As Object, e As EventArgs) Handles btnUpperFolder.Click
        Try
            If _SettingsSeparate Is Nothing Then
                Return
            End If
            If Me.ListViewRestore2.Visible Then
                Return
            End If

            If Me.ListViewRestore2.Visible AndAlso Me.ListViewRestore2.Items.Count = 0 Then
                Return
            End If
            ' This is the parent of the folder currently listed. The checks below compare it
            ' against the backup root to decide whether going up stays inside the backup.
            Dim wKeepPath As String = Path.GetDirectoryName(Me.lblFolderKeep.Text)
            Dim wNodePath As String = ""
            Dim wType As enmRX77SourceType = 0
            ' The selected tree node's name picks the source type, and that type drives how the
            ' backup root path is built. For the S3 node, the type comes from the hit label
            ' through GetDriveKind instead. When that label is empty, there is nothing to go up
            ' from, so the click ends.
            Select Case Me.TreeViewRestore.SelectedNode.Name
                Case enmBackupKind.Document.ToString : wType = enmRX77SourceType.MyDocument
                Case enmBackupKind.Picture.ToString : wType = enmRX77SourceType.MyPicture
                Case enmBackupKind.Music.ToString : wType = enmRX77SourceType.MyMusic
                Case enmBackupKind.Video.ToString : wType = enmRX77SourceType.Video
                Case enmBackupKind.Folder.ToString : wType = enmRX77SourceType.Folder
                Case enmBackupKind.CLOUD.ToString
                    wType = enmRX77SourceType.CLOUD
                Case enmBackupKind.CIFS.ToString
                    wType = enmRX77SourceType.CIFS
                Case enmBackupKind.FTP.ToString
                    wType = enmRX77SourceType.FTP
                Case enmBackupKind.EXTERNAL.ToString
                    wType = enmRX77SourceType.EXTERAL
                Case enmBackupKind.OTHER.ToString
                    wType = enmRX77SourceType.OTHER
                Case enmBackupKind.SF.ToString
                    wType = enmRX77SourceType.SF
                Case enmBackupKind.S3.ToString
                    If Me.lblHit.Text = "" Then
                        Return
                    End If
                    wType = GetDriveKind(Me.lblHit.Text)
            End Select
            ' The backup root for this source type and backup set, followed by the generation
            ' suffix. Paths of the current generation all start with this string.
            wNodePath = GetTargetBase(wType, Me.cmbSelBackupSet.Items(Me.cmbSelBackupSet.SelectedIndex).ToString, _isStandAlone) & GetGenerationString()
            ' For drive or network sources, a kept folder equal to the root means the user is
            ' already at the top. The view switches back to the drive and share list, clears its
            ' checks and resets the generation controls instead of going higher.
            If (CInt(wType) = CInt(enmRX77SourceType.LOCAL) Or CInt(wType) = CInt(enmRX77SourceType.NETWORK)) AndAlso _
            wNodePath = Me.lblFolderKeep.Text Then
                Me.ListViewRestore1.Enabled = False
                Me.ListViewRestore1.Visible = False
                Me.ListViewRestore2.Enabled = True
                Me.ListViewRestore2.Visible = True
                For Each li As ListViewItem In Me.ListViewRestore2.Items
                    li.Checked = False
                Next
                ResetControlGeneration()
                Return
            End If
            Dim wTargetPath As String = ""
            Select Case wType
                Case enmRX77SourceType.LOCAL
                    ' The drive or share text is turned into a folder name under the root. "C:\"
                    ' (longer than 2 characters) becomes "C\" and "C:" becomes "C". A network path
                    ' "\\server\share" loses its leading backslashes and becomes "server\share".
                    ' The result is appended to the root.
                    If Me.lblHit.Text.Length > 2 Then
                        wTargetPath = Path.Combine(wNodePath, Me.lblHit.Text.Replace(":\", "\"))
                    Else
                        wTargetPath = Path.Combine(wNodePath, Me.lblHit.Text.Replace(":", ""))
                    End If
                Case enmRX77SourceType.NETWORK
                    wTargetPath = Path.Combine(wNodePath, Me.lblHit.Text.Replace("\\", ""))
                ' Other source types have no drive level, so the root itself is the lowest allowed
                ' folder.
                Case Else
                    wTargetPath = wNodePath
            End Select
            ' Written the way the file system gives paths back, as wKeepPath is, so IndexOf below
            ' compares like with like.
            wTargetPath = Path.GetFullPath(wTargetPath)

            ' Both lists are hidden and disabled first. Each branch below then decides which list,
            ' if any, is shown again.
            Me.ListViewRestore1.Enabled = False
            Me.ListViewRestore1.Visible = False
            Me.ListViewRestore2.Enabled = False
            Me.ListViewRestore2.Visible = False
            ' If the parent folder still contains the target root as a substring, moving up stays
            ' inside the backup. lblFolderKeep is cut back by one level and ListViewRestore1 is
            ' refilled for that parent.
            If Not wKeepPath.IndexOf(wTargetPath) < 0 Then
                If CInt(wType) = CInt(enmRX77SourceType.LOCAL) Or CInt(wType) = CInt(enmRX77SourceType.NETWORK) Then
                    If wKeepPath.IndexOf(wTargetPath) < 0 Then
                        DispNodes(GetGenerationString(), Me.TreeViewRestore.Nodes(enmBackupKind.S3.ToString), Me.ListViewRestore2, "")
                    Else
                        Me.lblFolderKeep.Text = Path.GetDirectoryName(Me.lblFolderKeep.Text)
                        DispFileAndFolder(GetGenerationString(), enmBackupKind.S3.ToString, Me.lblFolderKeep.Text, Me.ListViewRestore1, "")
                    End If
                Else
                    Me.lblFolderKeep.Text = Path.GetDirectoryName(Me.lblFolderKeep.Text)
                    DispFileAndFolder(GetGenerationString(), enmBackupKind.S3.ToString, Me.lblFolderKeep.Text, Me.ListViewRestore1, "")
                End If
            Else
                ' Otherwise the parent lies above the root. For drive and network sources, the
                ' generation is reset and re-read from the media settings' backup folder, and the
                ' drive and share list is rebuilt and shown. Other sources just show the unchanged
                ' file list again.
                If CInt(wType) = CInt(enmRX77SourceType.LOCAL) Or CInt(wType) = CInt(enmRX77SourceType.NETWORK) Then
                    ResetControlGeneration()
                    SetBackupGeneration(-1, Me.GetTargetBase(wType, Me._SettingMain.tSeparateFile.Item(0).BackupToFolder, _isStandAlone), "")
                    DispNodes(Me.GetGenerationString, Me.TreeViewRestore.Nodes(enmBackupKind.S3.ToString), Me.ListViewRestore2, "")
                    Me.ListViewRestore2.Enabled = True
                    Me.ListViewRestore2.Visible = True
                Else
                    Me.ListViewRestore1.Enabled = True
                    Me.ListViewRestore1.Visible = True
                End If

                Return
            End If
        Catch ex As Exception
            MessageBox.Show(Me, _
                            System.Reflection.MethodInfo.GetCurrentMethod.ReflectedType.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbCrLf & _
                            ex.Message, _
                            "AirBack エラー", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)
        End Try
    End Sub
    '<summary>
    '下のフォルダへボタンクリック
    '</summary>
    Private Sub btnLowerFolder_Click(sender As Object, e As EventArgs) Handles btnLowerFolder.Click
        Try
            Dim li As ListViewItem = Nothing
            ' The first enabled list wins, with ListViewRestore1 tested first. Only the first
            ' selected item matters, and it is used purely as a check that something is selected.
            Select Case True
                Case Me.ListViewRestore1.Enabled
                    For Each lix As ListViewItem In Me.ListViewRestore1.Items
                        If lix.Selected Then
                            li = lix
                            Exit For
                        End If
                    Next
                    If Not li Is Nothing Then
                        ' Going down reuses the double-click handler, so opening a folder behaves
                        ' the same from the button and from the mouse. Nothing happens when no
                        ' item is selected.
                        ListViewRestore1_DoubleClick(Me, e)  'ダブルクリック呼び出し
                    End If
                Case Me.ListViewRestore2.Enabled
                    For Each lix As ListViewItem In Me.ListViewRestore2.Items
                        If lix.Selected Then
                            li = lix
                            Exit For
                        End If
                    Next
                    If Not li Is Nothing Then
                        ListViewRestore2_DoubleClick(Me, e) 'ダブルクリック呼び出し
                    End If
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, _
                            System.Reflection.MethodInfo.GetCurrentMethod.ReflectedType.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbCrLf & _
                            ex.Message, _
                            "AirBack エラー", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)
        End Try
    End Sub
    '//全てチェック、全チェックはずす
    Private Sub btnSelectAllNone_Click(sender As Object, e As EventArgs) Handles btnSelectAll.Click, btnSelectNone.Click
        Try
            Dim wlv As New ListView
            Dim wAllSelect As Boolean
            Select Case True
                Case sender Is btnSelectAll
                    wAllSelect = True
                Case sender Is btnSelectNone
                    wAllSelect = False
            End Select
            ' The visible list is the target. When ListViewRestore1 is hidden, ListViewRestore2 is
            ' changed, even if it is hidden too.
            If Me.ListViewRestore1.Visible Then
                wlv = Me.ListViewRestore1
            Else
                wlv = Me.ListViewRestore2
            End If
            For Each li As ListViewItem In wlv.Items
                li.Checked = wAllSelect
            Next
        Catch ex As Exception
            MessageBox.Show(Me,
                           System.Reflection.MethodInfo.GetCurrentMethod.ReflectedType.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbCrLf & ex.Message,
                           "AirBack エラー",
                           MessageBoxButtons.OK,
                           MessageBoxIcon.Error)
        End Try
    End Sub
    '//参照選択
    Private Sub rdbRestoreSelect_CheckedChanged(sender As Object, e As EventArgs) Handles rdbRestoreSelect1.CheckedChanged, rdbRestoreSelect2.CheckedChanged
        Try
            Select Case True
                Case sender Is rdbRestoreSelect1
                    ' CheckedChanged fires both for the radio being cleared and for the one being
                    ' set. The Checked test makes each branch act only for the newly selected
                    ' button.
                    If Me.rdbRestoreSelect1.Checked Then
                        ' Option 1 restores to the original location, so the custom folder box and
                        ' its browse button are turned off. Option 2 turns them on.
                        Me.btnRestoreOpenFolder.Enabled = False
                        Me.txtRestoreFolderPath.Enabled = False
                    End If
                Case sender Is rdbRestoreSelect2
                    If Me.rdbRestoreSelect2.Checked Then
                        Me.btnRestoreOpenFolder.Enabled = True
                        Me.txtRestoreFolderPath.Enabled = True
                    End If
            End Select
        Catch ex As Exception
            MessageBox.Show(Me,
                           System.Reflection.MethodInfo.GetCurrentMethod.ReflectedType.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbCrLf & ex.Message,
                           "AirBack エラー",
                           MessageBoxButtons.OK,
                           MessageBoxIcon.Error)
        End Try
    End Sub
    '//リストア先参照
    Private Sub btnRestoreOpenFolder_Click(sender As Object, e As EventArgs) Handles btnRestoreOpenFolder.Click
        Try
            Dim frm As New FolderBrowserDialog
            frm.Description = "リストア先フォルダを指定してください。"
            frm.RootFolder = Environment.SpecialFolder.MyComputer
            If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ' The chosen folder gets a fixed subfolder named "AirBackリストア" plus today's date
                ' in yyyyMMdd form, so each day's restores go to a separate folder. The folder is
                ' only named here, not created.
                Me.txtRestoreFolderPath.Text = Path.Combine(frm.SelectedPath, "AirBackリストア\" & Now.ToString("yyyyMMdd"))
            End If
            frm.Dispose()
        Catch ex As Exception
            MessageBox.Show(Me,
                           System.Reflection.MethodInfo.GetCurrentMethod.ReflectedType.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbCrLf & ex.Message,
                           "AirBack エラー",
                           MessageBoxButtons.OK,
                           MessageBoxIcon.Error)
        End Try
    End Sub
    '<summary>
    '画面終了及びログ表示クリック時処理
    '</summary>
    Private Sub btnEndLog_Click(sender As Object, e As EventArgs) Handles btnEnd.Click, btnLog.Click
        Try
            Select Case True
                Case sender Is btnEnd
                    ' Close raises the form's normal closing events. The Return skips the rest of
                    ' the handler.
                    Me.Close()
                    Return
                Case sender Is btnLog
                    Dim frm As New frmDispLog
                    ' The log viewer is given the _TmpFile path and shown modally. It is disposed
                    ' once it closes.
                    frm.SetCondition(_TmpFile)
                    frm.ShowDialog(Me)
                    frm.Dispose()

                Case Else
                    Return
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.ReflectedType.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbCrLf & ex.Message, "AirBack エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region "実行系"
    '//リストア実行、削除実行
    Private Sub btnDoAction_Click(sender As System.Object, e As System.EventArgs) Handles btnDoRestore.Click, btnDoDelete.Click
        Dim li As New ListView
        Dim wChecked As Boolean
        Try
            ' The visible list supplies the items. If both are visible, ListViewRestore2 wins. If
            ' neither is visible, li stays an empty new ListView, so the check below finds nothing
            ' and shows the warning.
            If Me.ListViewRestore1.Visible Then
                li = Me.ListViewRestore1
            End If
            If Me.ListViewRestore2.Visible Then
                li = Me.ListViewRestore2
            End If
            'リストアのカレントノードがフォルダのときはパスを作成する単独のときとグループのときは差が有る
            wChecked = False
            ' At least one checked item is required for both restore and delete. The loop stops at
            ' the first checked item it finds.
            For Each itm As ListViewItem In li.Items
                If itm.Checked Then
                    wChecked = True
                    Exit For
                End If
            Next
            If Not wChecked Then
                MessageBox.Show(Me,
                                "選択チェックが入っていません。",
                                "AirBack 注意",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Warning)
                Return
            End If
            Select Case True
                Case sender Is btnDoRestore
                    ' Restoring to a custom folder (option 2) needs a destination path before any
                    ' further prompts.
                    If Me.rdbRestoreSelect2.Checked AndAlso Me.txtRestoreFolderPath.Text = "" Then
                        MessageBox.Show(Me,
                                        "任意フォルダが指定されていません。",
                                        "AirBack 注意",
                                        MessageBoxButtons.OK,
                                        MessageBoxIcon.Warning)
                        Return
                    End If

                    '仮パスワード確認
                    Dim wPWord As String = ""
                    ' The SF node skips the passphrase check, and wPWord stays empty for it. For
                    ' other nodes, DoCheckPassPhrase is given the encryption flag, a key and both
                    ' stored passphrases, and a False result aborts the restore. wPWord is then
                    ' passed on to DoAction.
                    If Not Me.TreeViewRestore.SelectedNode.Name = "SF" Then
                        If Not DoCheckPassPhrase(_SettingMain.tSeparateFile.Item(0).IsEncryption, _LKey, _SettingMainPC.tSeparateFile.Item(0).PassPhrase, _SettingMain.tSeparateFile.Item(0).PassPhrase, wPWord) Then
                            Return
                        End If
                    End If


                    'リストア前の事前注意
                    If _
                    MessageBox.Show(Me,
                                  "リストアを実行しますか？",
                                  "AirBack 確認",
                                  MessageBoxButtons.OKCancel,
                                  MessageBoxIcon.Question) = Windows.Forms.DialogResult.Cancel Then
                        Return
                    End If
                    'ソース変数設定
                    Dim Lists As New clsListForRestoreOrDelete
                    ' ret starts as NG, so if neither list is visible the Select below leaves it
                    ' at NG and the restore stops.
                    Dim ret As enmRetMakeList = enmRetMakeList.NG
                    Dim wIsMailClient As Boolean = False
                    ' Size and count are filled while the list is built. They are passed to
                    ' DoAction as the totals of the job.
                    Dim wFileSize As Int64 = 0
                    Dim wFileCount As Int64 = 0
                    Dim wIsMsEdge As Boolean = False
                    Dim wIsFullSF As Boolean = False
                    ' The SF node restores the secret folder (isFullSF of DoAction).
                    If Me.TreeViewRestore.SelectedNode.Name = "SF" Then
                        wIsFullSF = True
                    End If
                    ' ListViewRestore2 is tested first and is the only path that reports mail
                    ' clients and Edge items. ListViewRestore1 leaves both False, so the mail
                    ' warning and the Edge steps follow only from ListViewRestore2.
                    Select Case True
                        Case Me.ListViewRestore2.Visible
                            ret = MakeListOfRestore2(GetGenerationString, _
                                                                            Me.TreeViewRestore.SelectedNode.Name, _
                                                                            Me.rdbRestoreSelect2.Checked, _
                                                                            Me.txtRestoreFolderPath.Text, _
                                                                            Me.ListViewRestore2, _
                                                                            Lists.list, _
                                                                            wFileSize, _
                                                                            wFileCount, _
                                                                            wIsMailClient, _
                                                                            wIsMsEdge)
                        Case Me.ListViewRestore1.Visible
                            ' The file-level list is built relative to the kept folder and the hit
                            ' label. The source type is passed as UNKNOUWN and left for the list
                            ' builder to work out.
                            ret = MakeListOfRestore1(Me.TreeViewRestore.SelectedNode.Name, _
                                                                            Me.rdbRestoreSelect2.Checked, _
                                                                            Me.lblFolderKeep.Text, _
                                                                            Me.txtRestoreFolderPath.Text, _
                                                                            Me.lblHit.Text, _
                                                                            Me.ListViewRestore1, _
                                                                            Lists.list, _
                                                                            wFileSize, _
                                                                            wFileCount, _
                                                                            enmRX77SourceType.UNKNOUWN)
                    End Select
                    ' Both CANCEL and NG end the restore silently. Any message for those cases is
                    ' the list builder's own.
                    If ret = enmRetMakeList.CANCEL Or ret = enmRetMakeList.NG Then
                        Return
                    End If
                    If Lists Is Nothing OrElse Lists.list.Count = 0 Then
                        MessageBox.Show(Me,
                                        "リストアできるものがありません。",
                                        "AirBack 注意",
                                        MessageBoxButtons.OK,
                                        MessageBoxIcon.Warning)
                        Return
                    End If

                    ' A mail client in the list triggers an extra, non-cancellable-restore warning
                    ' only when restoring to the original location. Restores to a custom folder go
                    ' ahead without it.
                    If wIsMailClient AndAlso Me.rdbRestoreSelect1.Checked Then
                        If MessageBox.Show(Me,
                                           "リストア対象にメールクライアントが含まれています。" & vbCrLf & _
                                           "リストアが開始されると途中でキャンセルできません。" & vbCrLf & _
                                           "リストアを続行しますか？",
                                           "AirBack 確認",
                                           MessageBoxButtons.OKCancel,
                                           MessageBoxIcon.Question) = Windows.Forms.DialogResult.Cancel Then
                            Return
                        End If
                    End If
                    '20180223
                    Dim wIsEdgeClosed As Boolean = False
                    Dim wErrMsg As String = ""
                    Dim wExistsEdge As Boolean = False

                    ' Edge handling happens only when the list contains an Edge item. The order
                    ' is: check that Edge exists, check that it is running, get the user's
                    ' consent, close it, then restore. Cancelling the dialog stops before anything
                    ' is restored.
                    If wIsMsEdge Then
                        wExistsEdge = ExistsEdge(wErrMsg)
                    Else
                        wExistsEdge = False
                    End If
                    ' wIsEdgeClosed records that Edge was running before the restore. It is set
                    ' before the dialog, but a cancel returns right away, so it only matters after
                    ' KillEdge has run.
                    If wExistsEdge Then
                        If CheckEdgeProcess() Then
                            wIsEdgeClosed = True
                            Dim dlgKill As New dlgKillEdge
                            Dim result As DialogResult = dlgKill.ShowDialog(Me)
                            dlgKill.Dispose()
                            dlgKill = Nothing
                            If result = Windows.Forms.DialogResult.OK Then
                                KillEdge()
                            Else
                                Return
                            End If
                        End If
                    End If

                    ' A new RestoreOrDelete is created for each run and disposed after DoAction
                    ' returns.
                    _RestoreOrDelete = New RestoreOrDelete
                    ' A standalone setup restores with the media settings. Otherwise the PC
                    ' settings are used. Passing rdbRestoreSelect1.Checked tells DoAction whether
                    ' to restore to the original location. The Edge steps below wait for DoAction
                    ' to return.
                    If _isStandAlone Then
                        Call _RestoreOrDelete.DoAction(RestoreOrDelete.enmActModeUI.Restore, Lists.list, Me, _
                                                       _SettingMain.tSeparateFile.Item(0), _
                                                       wPWord, Me.rdbRestoreSelect1.Checked, False, _
                                                       wIsFullSF, wFileSize, wFileCount, False, False, False, False)
                    Else
                        Call _RestoreOrDelete.DoAction(RestoreOrDelete.enmActModeUI.Restore, Lists.list, Me, _
                                                       _SettingMainPC.tSeparateFile.Item(0), _
                                                       wPWord, Me.rdbRestoreSelect1.Checked, False, _
                                                       wIsFullSF, wFileSize, wFileCount, False, False, False, False)
                    End If
                    ' After an Edge restore, a registry key is removed through
                    ' DeleteRegKeyForEdge. Edge is started again only if this handler closed it,
                    ' so a browser the user had not been running stays closed.
                    If wIsMsEdge Then   '20180502
                        Call DeleteRegKeyForEdge()
                        If wIsEdgeClosed Then    '20180223
                            Call KickEdge()
                        End If
                    End If
                    If Not _RestoreOrDelete Is Nothing Then
                        _RestoreOrDelete.Dispose()
                    End If
                    If Not Lists Is Nothing Then
                        Lists.Dispose()
                    End If
                Case sender Is btnDoDelete

                    'リードオンリーダイアログを表示する
                    Dim dlgReadOnly As New dlgDeleteReadonly

                    Dim wDeleteReadOnly As Boolean = False
                    ' Yes clears read-only attributes during deletion, and Ignore leaves them.
                    ' Cancel ends the delete. Any other result falls through with wDeleteReadOnly
                    ' still False.
                    Select Case dlgReadOnly.ShowDialog
                        Case Windows.Forms.DialogResult.Yes     '読み取り専用を解除する
                            wDeleteReadOnly = True
                        Case Windows.Forms.DialogResult.Ignore  '読み取り専用を解除しない
                            wDeleteReadOnly = False
                        Case Windows.Forms.DialogResult.Cancel  'キャンセル
                            dlgReadOnly.Dispose()
                            Return
                    End Select

                    dlgReadOnly.Dispose()

                    '削除作成
                    Dim Lists As New clsListForRestoreOrDelete
                    Dim ret As enmRetMakeList = enmRetMakeList.NG
                    Dim wFileSize As Int64 = 0
                    Dim wFileCount As Int64 = 0
                    Select Case True
                        Case Me.ListViewRestore2.Visible
                            ' Delete lists are built from the selected tree node and the visible
                            ' list, with the same NG and CANCEL handling as restore.
                            ret = MakeListOfDelete2(Me.TreeViewRestore.SelectedNode, _
                                                    Me.ListViewRestore2, _
                                                    Lists.list, _
                                                    wFileSize, _
                                                    wFileCount)
                        Case Me.ListViewRestore1.Visible
                            ret = MakeListOfDelete1(Me.TreeViewRestore.SelectedNode, _
                                                    Me.ListViewRestore1, _
                                                    Lists.list, _
                                                    wFileSize, _
                                                    wFileCount)
                    End Select
                    If ret = enmRetMakeList.CANCEL Or ret = enmRetMakeList.NG Then
                        Return
                    End If
                    If Lists Is Nothing OrElse Lists.list.Count = 0 Then
                        MessageBox.Show(Me,
                                        "削除できるものがありません。",
                                        "AirBack 注意",
                                        MessageBoxButtons.OK,
                                        MessageBoxIcon.Warning)
                        Return
                    End If
                    _RestoreOrDelete = New RestoreOrDelete
                    ' Delete always uses the media settings, whether or not the setup is
                    ' standalone. It passes an empty passphrase and no secret-folder flag, and
                    ' forwards the read-only choice.
                    Call _RestoreOrDelete.DoAction(RestoreOrDelete.enmActModeUI.Delete, Lists.list, Me, _
                                                   _SettingMain.tSeparateFile.Item(0), "", Me.rdbRestoreSelect1.Checked, False, _
                                                   False, wFileSize, wFileCount, wDeleteReadOnly, False, False, False)
                    If Not _RestoreOrDelete Is Nothing Then
                        _RestoreOrDelete.Dispose()
                    End If
                    If Not Lists Is Nothing Then
                        Lists.Dispose()
                    End If

                    '再表示
                    Select Case True
                        Case Me.ListViewRestore2.Visible
                            Call DispListViewRestore(Me.TreeViewRestore.SelectedNode, -1, "")
                        Case Me.ListViewRestore1.Visible
                            Call DispFileAndFolder(GetGenerationString(), _
                                                   enmBackupKind.S3.ToString, _
                                                   Me.lblFolderKeep.Text, _
                                                   Me.ListViewRestore1, _
                                                   "")
                    End Select
            End Select
            Return
        Catch ex As Exception
            MessageBox.Show(Me, _
                            System.Reflection.MethodInfo.GetCurrentMethod.ReflectedType.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbCrLf & _
                            ex.Message, _
                            "AirBack エラー", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Relaunches Edge by starting explorer.exe with the shell AppsFolder argument below.
    ''' UseShellExecute is off and no window is created.
    ''' </summary>
    Private Function KickEdge() As Boolean
        Try
            Dim psi_kick As New ProcessStartInfo
            '起動するファイルのパスを指定する
            psi_kick.FileName = "explorer.exe"
            psi_kick.RedirectStandardInput = False
            psi_kick.RedirectStandardOutput = False
            psi_kick.UseShellExecute = False
            'ウィンドウを表示しないようにする
            psi_kick.WindowStyle = ProcessWindowStyle.Hidden
            'コンソール・ウィンドウを開かない
            psi_kick.CreateNoWindow = True
            psi_kick.Arguments = "shell:AppsFolder\Microsoft.MicrosoftEdge_8wekyb3d8bbwe!MicrosoftEdge"
            'アプリケーションを起動する
            Dim p_kick As Process = Process.Start(psi_kick)
            ' Waits at most 5 seconds for the explorer.exe process that was started, so the form
            ' is held up for no longer than that. A failure to start is reported in a message box.
            p_kick.WaitForExit(5000)
        Catch ex As Exception
            MessageBox.Show(Me,
                            System.Reflection.MethodInfo.GetCurrentMethod.ReflectedType.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbCrLf & ex.Message,
                            "AirBack エラー",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Reports whether Edge is running. It returns True as soon as at least one process named
    ''' "MicrosoftEdge" exists, and False when none does.
    ''' </summary>
    Private Function CheckEdgeProcess() As Boolean
        Dim rets() As Process = Process.GetProcessesByName("MicrosoftEdge")
        For Each ret As Process In rets
            Try
                Return True
            Catch ex As Exception
                Exit For
            End Try
        Next
        Return False
    End Function


#End Region

End Class
