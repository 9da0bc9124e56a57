' Handles the restore form's backup-set loading and browsing, and can stop a named browser process
' and clear one of its registry subtrees. DispTreeNode builds the root category nodes, and the
' list-view handlers compare their Name or Text against fixed values. GetFolderRI fills
' cmbSelBackupSet, either from sibling set folders next to a stand-alone exe or from the main
' settings file, using ReadConfig and MakeSettingForBackupTo. MouseDown stores the click point in
' _ListViewHitPoint for both DoubleClick handlers and may set lblFolderKeep, which
' ListViewRestore1_DoubleClick uses as its base path. ExistsEdge shares the _outputStd and
' _outputErr fields with the two Shared output handlers.
Imports System.IO
Imports CommonVB
Imports ReadWriteXML

Partial Public Class frmAirBackRestore
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stops every process with the given image name. CloseMainWindow, Kill and Close each have
    ''' their own Try, so a failure in one step still lets the others run and the loop moves on to
    ''' the next process.
    ''' </summary>
    Private Function KillEdge() As Boolean
        Dim ar() As Process
        ar = Process.GetProcessesByName("MicrosoftEdge")
        For Each p As Process In ar
            Try
                p.CloseMainWindow()
            Catch ex As Exception
            End Try
            Try
                p.Kill()
            Catch ex As Exception
            End Try
            Try
                ' Close frees this Process object's handle and resources whether or not Kill
                ' succeeded.
                p.Close()
            Catch ex As Exception
            End Try
        Next
        ' Waits one second so the killed processes have time to exit before the caller goes on.
        Threading.Thread.Sleep(1000)
    End Function

    ''' <summary>
    ''' Returns True only when tasklist exits with code 0, writes nothing to stderr, and its
    ''' captured stdout contains the image name, compared in lower case. Any exception gives False.
    ''' </summary>
    Private Function ExistsEdge(Optional ByRef errMsg As String = "") As Boolean
        Dim BackDir As String = ""
        ' Clears the error text before the run, so an error line from an earlier call cannot make
        ' this call fail.
        _outputErr = ""
        Try
            BackDir = CurDir()
            ' Runs the command from the system drive. The Finally block puts the working directory
            ' back even if an exception occurs.
            ChDir(Environment.ExpandEnvironmentVariables("%SystemDrive%"))
            Dim proc As New Process
            proc.StartInfo.UseShellExecute = False
            proc.StartInfo.RedirectStandardOutput = True
            proc.StartInfo.RedirectStandardError = True
            ' The handlers are Shared, so they can only write to Shared fields. This is why the
            ' results come back through _outputStd and _outputErr and not through locals.
            AddHandler proc.OutputDataReceived, AddressOf p_OutputDataReceived
            AddHandler proc.ErrorDataReceived, AddressOf p_ErrorDataReceived
            proc.StartInfo.FileName = Environment.GetEnvironmentVariable("ComSpec")
            proc.StartInfo.RedirectStandardInput = False
            proc.StartInfo.CreateNoWindow = True
            proc.StartInfo.Arguments = "/c tasklist /FI ""IMAGENAME eq MicrosoftEdge.exe"""
            proc.Start()
            proc.BeginOutputReadLine()
            proc.BeginErrorReadLine()
            ' WaitForExit with no timeout also waits for the async stdout and stderr reads to
            ' reach end of stream, so both fields are complete when the checks below run.
            proc.WaitForExit()
            If proc.ExitCode <> 0 Then
                proc.Close()
                Return False
            End If
            proc.Close()
            ' Any stderr line counts as failure and is passed back to the caller through errMsg.
            If _outputErr <> "" Then
                errMsg = _outputErr
                Return False
            End If
            ' _outputStd holds only the last non-empty-event line, because each handler call
            ' overwrites it. The test therefore searches that line only.
            If _outputStd.ToLower.IndexOf("microsoftedge.exe") >= 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        Finally
            ' BackDir stays "" if CurDir threw, and then there is nothing to restore.
            If BackDir <> "" Then
                ChDir(BackDir)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Keeps only the last stderr line. A Nothing Data, which marks end of stream, is ignored so it
    ''' does not erase the text already stored.
    ''' </summary>
    Private Shared Sub p_ErrorDataReceived(ByVal sender As Object,
        ByVal e As DataReceivedEventArgs)
        If e.Data Is Nothing = False Then
            _outputErr = e.Data
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the error handler: each stdout line replaces the previous one, and a Nothing
    ''' Data at end of stream is skipped.
    ''' </summary>
    Private Shared Sub p_OutputDataReceived(ByVal sender As Object,
        ByVal e As DataReceivedEventArgs)
        If e.Data Is Nothing = False Then
            _outputStd = e.Data
        End If
    End Sub

    ''' <summary>
    ''' Opens the per-user container key with write access. A missing key returns True because there
    ''' is nothing to remove.
    ''' </summary>
    Private Function DeleteRegKeyForEdge() As Boolean
        Try
            Dim regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Classes\Local Settings\Software\Microsoft\Windows\CurrentVersion\AppContainer\Storage\microsoft.microsoftedge_8wekyb3d8bbwe\MicrosoftEdge", True)
            If regKey Is Nothing Then
                Return True
            End If
            ' A failure to delete the FavOrder subtree is swallowed. For example, DeleteSubKeyTree
            ' throws when the subkey does not exist, and the method still returns True.
            Try
                regKey.DeleteSubKeyTree("FavOrder")
            Catch ex As Exception
            End Try
            regKey.Close()
            Return True
        Catch ex As Exception
            MessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & ex.Message, "AirBack エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    Private Sub ListViewRestore1_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles ListViewRestore1.ColumnClick
        Try
            ' Toggles the sort direction on each header click. The first click after None gives
            ' Descending. The direction is shared by all columns, so clicking another column flips
            ' it too.
            Select Case _ListViewSortOrder
                Case SortOrder.None
                    _ListViewSortOrder = SortOrder.Descending
                Case SortOrder.Ascending
                    _ListViewSortOrder = SortOrder.Descending
                Case SortOrder.Descending
                    _ListViewSortOrder = SortOrder.Ascending
            End Select
            ' Column 0 sorts as text, column 1 by size, column 3 as a date, and any other column
            ' uses Other.
            Dim ColumnType As ListViewItemComparer.enmSortItem = ListViewItemComparer.enmSortItem.Other
            Select Case e.Column
                Case 0
                    ColumnType = ListViewItemComparer.enmSortItem.Name
                Case 1
                    ColumnType = ListViewItemComparer.enmSortItem.Size
                Case 3
                    ColumnType = ListViewItemComparer.enmSortItem.DateTime
            End Select
            ' Assigning a sorter sorts the items right away. Clearing it on the next line keeps
            ' that order but stops the list from re-sorting items that are added later.
            ListViewRestore1.ListViewItemSorter = New ListViewItemComparer(e.Column, _ListViewSortOrder, ColumnType)
            ListViewRestore1.ListViewItemSorter = Nothing
        Catch ex As Exception
            MessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & ex.Message, "AirBack エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' DoubleClick events carry no coordinates, so this handler saves the mouse-down point for both
    ''' DoubleClick handlers to hit-test against.
    ''' </summary>
    Private Sub ListViewRestore_MouseDown(sender As Object, e As MouseEventArgs) Handles ListViewRestore2.MouseDown, ListViewRestore1.MouseDown
        Try
            If Me.TreeViewRestore.Nodes.Count = 0 Then
                Return
            End If
            _ListViewHitPoint = New Point(e.X, e.Y)
            ' Only for ListViewRestore2 under the ArbitraryFolder node: lblFolderKeep becomes the
            ' backup base for the clicked item's drive kind and the selected set, plus the
            ' generation string.
            If sender Is ListViewRestore2 And TreeViewRestore.SelectedNode.Name = CommonVB.CommonFunc.enmBackupKind.ArbitraryFolder.ToString Then
                Dim hit As Windows.Forms.ListViewHitTestInfo = Me.ListViewRestore2.HitTest(_ListViewHitPoint)
                If hit.Item Is Nothing Then
                    Return
                End If
                ' Items without a Tag are not backup entries, so lblFolderKeep keeps its current
                ' value.
                If ListViewRestore2.Items(hit.Item.Index).Tag Is Nothing Then
                    Return
                End If
                Dim sType As CommonVB.CommonFunc.enmRX77SourceType = GetDriveKind(ListViewRestore2.Items(hit.Item.Index).Text)
                lblFolderKeep.Text = GetTargetBase(sType, cmbSelBackupSet.Items(cmbSelBackupSet.SelectedIndex).ToString, False) & GetGenerationString()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & ex.Message, "AirBack エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ListViewRestore1_DoubleClick(sender As Object, e As EventArgs) Handles ListViewRestore1.DoubleClick
        Try
            Dim Hit As Windows.Forms.ListViewHitTestInfo = Me.ListViewRestore1.HitTest(_ListViewHitPoint)
            ' Uses the point stored by MouseDown. If that point hits no item, Hit.Item is Nothing
            ' and the error ends in the Catch block.
            If Me.ListViewRestore1.Items(Hit.Item.Index).Tag Is Nothing Then
                Return
            End If
            'ファイルならば再表示しない
            Dim targetFolder As String = Path.Combine(lblFolderKeep.Text, ListViewRestore1.Items(Hit.Item.Index).Tag.ToString)
            ' The Tag is a path relative to lblFolderKeep. If it resolves to a file, nothing more
            ' happens. If it resolves to a folder, the list shows that folder's contents.
            If File.Exists(targetFolder) Then
                Return
            End If
            'フォルダーを選択する
            DispFileAndFolder(GetGenerationString(), CommonVB.CommonFunc.enmBackupKind.ArbitraryFolder.ToString, ListViewRestore1.Items(Hit.Item.Index).Tag.ToString, ListViewRestore1, "")
        Catch ex As Exception
            MessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & ex.Message, "AirBack エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Double-clicking an entry in the right list opens it in ListViewRestore1, then hides and
    ''' disables ListViewRestore2.
    ''' </summary>
    Private Sub ListViewRestore2_DoubleClick(sender As Object, e As EventArgs) Handles ListViewRestore2.DoubleClick
        Try
            Dim Hit As Windows.Forms.ListViewHitTestInfo = Me.ListViewRestore2.HitTest(_ListViewHitPoint)
            ' These names are the keys DispTreeNode gives the mail and internet nodes, and
            ' double-click does nothing for them.
            If TreeViewRestore.SelectedNode.Name = "メール" Or TreeViewRestore.SelectedNode.Name = "インターネット" Then
                Return
            End If
            If Me.ListViewRestore2.Items(Hit.Item.Index).Tag Is Nothing Then
                Return
            End If
            ' Compares the node Text, not its Name. The chosen item text is saved in the node's
            ' Tag, which DispTreeNode sets to "" for the arbitrary-folder node.
            If TreeViewRestore.SelectedNode.Text = "任意のフォルダ" Or TreeViewRestore.SelectedNode.Text = "シークレットフォルダー" Then
                '選択された任意のフォルダを格納する
                TreeViewRestore.SelectedNode.Tag = Hit.Item.Text
            End If
            Dim tmpString As String = Hit.Item.Text
            ' Removes one trailing backslash before showing the path. For example, "D:\Data\"
            ' becomes "D:\Data" and "C:\" becomes "C:".
            If tmpString.Substring(tmpString.Length - 1, 1) = "\" Then
                Me.lblHit.Text = tmpString.Remove(tmpString.Length - 1, 1)
            Else
                Me.lblHit.Text = tmpString
            End If
            'フォルダーを選択する
            DispFileAndFolder(GetGenerationString(), CommonVB.CommonFunc.enmBackupKind.ArbitraryFolder.ToString, ListViewRestore2.Items(Hit.Item.Index).Tag.ToString, ListViewRestore1, "")
            '右側のリストビューを非表示にする
            Me.ListViewRestore2.Visible = False
            Me.ListViewRestore2.Enabled = False
        Catch ex As Exception
            MessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & ex.Message, "AirBack エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Fills cmbSelBackupSet and loads the settings. It returns False when the stand-alone layout
    ''' is not met, no set is found, or an error occurs.
    ''' </summary>
    Private Function GetFolderRI() As Boolean
        Try
            Me.cmbSelBackupSet.Items.Clear()
            Dim exeName As String = ""
            Dim toolFolder As String = ""
            Dim riFolder As String = ""
            If modCommon._isStandAlone Then
                exeName = Application.ExecutablePath
                toolFolder = Path.GetDirectoryName(exeName)
                riFolder = Path.GetDirectoryName(toolFolder)
                ' Stand-alone mode expects the exe in <media>\RI\<set>\, e.g.
                ' E:\RI\<set>\AirBack.exe gives toolFolder = E:\RI\<set> and riFolder = E:\RI.
                ' The name test ignores case.
                If Path.GetFileName(riFolder).ToLower <> "RI".ToLower Then
                    Return False
                End If
                Dim riDir As DirectoryInfo = _
                    New DirectoryInfo(CommonVB.CommonFunc.AddFolderSlash(riFolder))
                ' Lists each sibling set folder under RI that contains AirBack.xml. The exe's own
                ' folder is skipped by the empty Then branch.
                For Each setDir As DirectoryInfo In riDir.GetDirectories
                    If setDir.FullName = toolFolder Then
                    Else
                        If Not File.Exists(Path.Combine(setDir.FullName, "AirBack.xml")) Then
                            Continue For
                        End If
                        Me.cmbSelBackupSet.Items.Add(setDir.FullName)
                    End If
                Next
                If Me.cmbSelBackupSet.Items.Count = 0 Then
                    Return False
                End If
                Me.cmbSelBackupSet.SelectedIndex = 0
                ' Loads the first set's settings using the selected folder path. _SettingMainPC
                ' keeps a separate clone of the result.
                Call ReadConfig(Me.cmbSelBackupSet.Text, _SettingMain, _SettingsSeparate)
                _SettingMainPC = _SettingMain.CloneCopy
            Else
                '------------------------------------------------------------------------
                'AirBack設定ファイルを読込む
                ReadConfig(modCommon._SetPath, _SettingMain, _SettingsSeparate)
                ' ReadConfig's Boolean result is not checked here. The decision rests on the two
                ' fields instead.
                If _SettingMain Is Nothing Or _SettingsSeparate Is Nothing Then
                    Return False
                End If
                '------------------------------------------------------------------------
                'フォルダがない場合は作成する
                MakeSettingForBackupTo()
                'バックアップ先のフォルダ一覧を作成する 
                For cnt As Integer = 0 To _SettingMain.tSeparateFile.Count - 1
                    ' Each combo entry is a BackupToFolder from the settings, in the same order as
                    ' tSeparateFile.
                    Me.cmbSelBackupSet.Items.Add(_SettingMain.tSeparateFile(cnt).BackupToFolder)
                Next
                If cmbSelBackupSet.Items.Count > 0 Then
                    cmbSelBackupSet.SelectedIndex = 0
                End If
            End If
            ' Selects the first root node, if one exists, so the handlers that read SelectedNode
            ' have a node to work with.
            If Me.TreeViewRestore.Nodes.Count > 0 Then
                'ツリーの根元はアクセスできないので初期選択として選択しておく
                Me.TreeViewRestore.SelectedNode = Me.TreeViewRestore.Nodes(0)
            End If
            Return True
        Catch ex As Exception
            MessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & ex.Message, "AirBack エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' For each backup destination, ensures &lt;BackupToFolder&gt;\RI\&lt;UserName&gt; exists. It
    ''' then calls Write with that entry's index cnt, unless AirBack.xml is already present, so
    ''' existing per-destination files are left alone.
    ''' </summary>
    Private Function MakeSettingForBackupTo() As Boolean
        Try
            Dim ReadWriteXMLObj As ReadWriteConfigXML
            ReadWriteXMLObj = New ReadWriteConfigXML(modCommon._SetPath, modCommon._LogPath, ReadWriteXML.ReadWriteConfigXML.enmMode.保存, modCommon._AccessLog)
            Dim SettingMain As ReadWriteConfigXML.clsSettingMain = New ReadWriteConfigXML.clsSettingMain
            Dim SettingsSeparate() As ReadWriteConfigXML.clsSeparateSettings = Nothing
            Dim errMsg As String = ""
            ' Reads its own copy of the settings from _SetPath and does not use the form's fields,
            ' so it can be called before or after ReadConfig.
            If ReadWriteXMLObj.Read(modCommon._SetPath, SettingMain, SettingsSeparate, errMsg, True) = False Then
                MessageBox.Show(Me, "設定ファイルの読込みに失敗しました。" & vbCrLf & errMsg, "AirBack エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
            'バックアップ先のフォルダ一覧を作成する
            Dim subFolder As String = ""
            Dim SettingFile As String = ""
            For cnt As Integer = 0 To SettingMain.tSeparateFile.Count - 1
                subFolder = SettingMain.tSeparateFile(cnt).BackupToFolder & "\RI\" & Environment.UserName
                If Directory.Exists(subFolder) = False Then
                    Directory.CreateDirectory(subFolder)
                End If
                SettingFile = Path.Combine(subFolder, "AirBack.xml")
                If System.IO.File.Exists(SettingFile) Then
                    Continue For
                End If
                ReadWriteXMLObj.Write(subFolder, SettingMain, SettingsSeparate, errMsg, True, cnt)
            Next
            Return True
        Catch ex As Exception
            MessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & ex.Message, "AirBack エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads into temporary objects and copies them into the ByRef arguments only after a
    ''' successful read. If the read fails, the caller's variables keep their values.
    ''' </summary>
    Private Function ReadConfig(ByVal SetPath As String, _
                                ByRef SettingMain As ReadWriteConfigXML.clsSettingMain, _
                                ByRef SettingsSeparate() As ReadWriteConfigXML.clsSeparateSettings) As Boolean
        Try
            Dim ReadWriteXMLObj As ReadWriteConfigXML
            ReadWriteXMLObj = New ReadWriteConfigXML(SetPath, modCommon._LogPath, ReadWriteXML.ReadWriteConfigXML.enmMode.保存, modCommon._AccessLog)
            Dim SettingMain_TMP As ReadWriteConfigXML.clsSettingMain = New ReadWriteConfigXML.clsSettingMain
            Dim SettingsSeparate_TMP() As ReadWriteConfigXML.clsSeparateSettings = Nothing
            Dim errMsg As String = ""
            If ReadWriteXMLObj.Read(SetPath, SettingMain_TMP, SettingsSeparate_TMP, errMsg, True) = False Then
                MessageBox.Show(Me, "設定ファイルの読込みに失敗しました。" & vbCrLf & errMsg, "AirBack エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
            ' Sizes the output array to match what was read. Zero entries gives ReDim(-1), which
            ' is an empty array.
            ReDim SettingsSeparate(SettingsSeparate_TMP.Length - 1)
            SettingMain = SettingMain_TMP.CloneCopy
            For cnt As Integer = 0 To SettingsSeparate_TMP.Length - 1
                SettingsSeparate(cnt) = SettingsSeparate_TMP(cnt).CloneCopy
            Next
            Return True
        Catch ex As Exception
            MessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & ex.Message, "AirBack エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Like ReadConfig, but keeps only the settings entries whose BackupToFolder equals backupTo,
    ''' ignoring case.
    ''' </summary>
    Private Function ReadConfigOnlyOne(ByVal SetPath As String, _
                                       ByVal backupTo As String, _
                                       ByRef SettingMain As ReadWriteConfigXML.clsSettingMain, _
                                       ByRef SettingsSeparate() As ReadWriteConfigXML.clsSeparateSettings) As Boolean
        Try
            Dim ReadWriteXMLObj As ReadWriteConfigXML
            ReadWriteXMLObj = New ReadWriteConfigXML(SetPath, modCommon._LogPath, ReadWriteXML.ReadWriteConfigXML.enmMode.保存, modCommon._AccessLog)
            Dim SettingMain_TMP As ReadWriteConfigXML.clsSettingMain = New ReadWriteConfigXML.clsSettingMain
            Dim SettingsSeparate_TMP() As ReadWriteConfigXML.clsSeparateSettings = Nothing
            Dim errMsg As String = ""
            If ReadWriteXMLObj.Read(SetPath, SettingMain_TMP, SettingsSeparate_TMP, errMsg, True) = False Then
                MessageBox.Show(Me, "設定ファイルの読込みに失敗しました。" & vbCrLf & errMsg, "AirBack エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
            Dim DelList As New List(Of Integer)
            Dim idx As Integer
            For idx = 0 To SettingMain_TMP.tSeparateFile.Count - 1
                ' If several entries match, each match re-creates the one-element array, so the
                ' last match ends up in SettingsSeparate(0). If none match, SettingsSeparate is
                ' left as passed in.
                If backupTo.ToLower = SettingMain_TMP.tSeparateFile(idx).BackupToFolder.ToLower Then
                    ReDim SettingsSeparate(0)
                    SettingsSeparate(0) = SettingsSeparate_TMP(idx).CloneCopy
                Else
                    DelList.Add(idx)
                End If
            Next
            ' Removes entries from the highest index down so the indices still to be removed stay
            ' valid. For example, with three entries and a match at index 1, DelList is {0, 2}:
            ' index 2 is removed first, then index 0.
            For cnt As Integer = DelList.Count - 1 To 0 Step -1
                SettingMain_TMP.tSeparateFile.RemoveAt(DelList(cnt))
            Next
            SettingMain = SettingMain_TMP.CloneCopy
            Return True
        Catch ex As Exception
            MessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & ex.Message, "AirBack エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Scans configPath line by line for the first line starting with "F" and splits it on "|". For
    ''' "F|a|b|c|d", challengecode becomes "b" and the method returns "d".
    ''' </summary>
    Private Function GetIndivualFileNameOnMedia(ByVal configPath As String, Optional ByRef challengecode As String = "") As String
        Dim sr As StreamReader = Nothing
        Try
            Dim str As String
            Dim sAry() As String = Nothing
            sr = New StreamReader(configPath, System.Text.Encoding.UTF8)
            Do While sr.EndOfStream = False
                str = sr.ReadLine
                If str.Length > 0 AndAlso str.Substring(0, 1) = "F" Then
                    sAry = str.Split("|"c)
                    Exit Do
                End If
            Loop
            sr.Close()
            sr.Dispose()
            ' No "F" line, or fewer than five fields, returns "" and leaves challengecode
            ' unchanged.
            If sAry Is Nothing Then
                Return ""
            ElseIf sAry.Length < 5 Then
                Return ""
            Else
                challengecode = sAry(2)
                Return sAry(4)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & ex.Message, "AirBack エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' The reader is disposed here only when the exception happened before the normal Close
            ' and Dispose calls were reached.
            If sr Is Nothing Then
            Else
                sr.Dispose()
            End If
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Builds the eight root nodes. The Name keys set here, such as the enum names, "メール" and
    ''' "インターネット", are the values the list-view handlers compare against. Image indexes run from 1
    ''' to 8.
    ''' </summary>
    Private Sub DispTreeNode()
        Try
            TreeViewRestore.Nodes.Clear()

            With Me.TreeViewRestore
                .Nodes.Add(CommonVB.CommonFunc.enmBackupKind.Document.ToString, CommonVB.CommonFunc.BackupKind(CommonVB.CommonFunc.enmBackupKind.Document))
                .Nodes(.Nodes.Count - 1).ImageIndex = 1
                .Nodes(.Nodes.Count - 1).SelectedImageIndex = 1
                .Nodes(.Nodes.Count - 1).Tag = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                .Nodes.Add(CommonVB.CommonFunc.enmBackupKind.Music.ToString, CommonVB.CommonFunc.BackupKind(CommonVB.CommonFunc.enmBackupKind.Music))
                .Nodes(.Nodes.Count - 1).ImageIndex = 2
                .Nodes(.Nodes.Count - 1).SelectedImageIndex = 2
                .Nodes(.Nodes.Count - 1).Tag = Environment.GetFolderPath(Environment.SpecialFolder.MyMusic)
                .Nodes.Add(CommonVB.CommonFunc.enmBackupKind.Pictures.ToString, CommonVB.CommonFunc.BackupKind(CommonVB.CommonFunc.enmBackupKind.Pictures))
                .Nodes(.Nodes.Count - 1).ImageIndex = 3
                .Nodes(.Nodes.Count - 1).SelectedImageIndex = 3
                .Nodes(.Nodes.Count - 1).Tag = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
                .Nodes.Add(CommonVB.CommonFunc.enmBackupKind.Videos.ToString, CommonVB.CommonFunc.BackupKind(CommonVB.CommonFunc.enmBackupKind.Videos))
                .Nodes(.Nodes.Count - 1).ImageIndex = 4
                .Nodes(.Nodes.Count - 1).SelectedImageIndex = 4
                .Nodes(.Nodes.Count - 1).Tag = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)), "videos")
                .Nodes.Add(CommonVB.CommonFunc.enmBackupKind.Desktop.ToString, CommonVB.CommonFunc.BackupKind(CommonVB.CommonFunc.enmBackupKind.Desktop))
                .Nodes(.Nodes.Count - 1).ImageIndex = 5
                .Nodes(.Nodes.Count - 1).SelectedImageIndex = 5
                .Nodes(.Nodes.Count - 1).Tag = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                .Nodes.Add("メール", "メール")
                .Nodes(.Nodes.Count - 1).ImageIndex = 6
                .Nodes(.Nodes.Count - 1).SelectedImageIndex = 6
                ' The mail, internet and arbitrary-folder nodes have no local folder, so their Tag
                ' starts as "". ListViewRestore2_DoubleClick later fills in the arbitrary-folder
                ' Tag.
                .Nodes(.Nodes.Count - 1).Tag = ""
                .Nodes.Add("インターネット", "インターネット")
                .Nodes(.Nodes.Count - 1).ImageIndex = 7
                .Nodes(.Nodes.Count - 1).SelectedImageIndex = 7
                .Nodes(.Nodes.Count - 1).Tag = ""
                ' The Text "任意のフォルダ" must match the Text test in ListViewRestore2_DoubleClick, and
                ' the Name must match the ArbitraryFolder test in the MouseDown handler.
                .Nodes.Add(CommonVB.CommonFunc.enmBackupKind.ArbitraryFolder.ToString, "任意のフォルダ")
                .Nodes(.Nodes.Count - 1).ImageIndex = 8
                .Nodes(.Nodes.Count - 1).SelectedImageIndex = 8
                .Nodes(.Nodes.Count - 1).Tag = ""
            End With
        Catch ex As Exception
            MessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & ex.Message, "AirBack エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
