' Fills the restore screen's two list views from backup folders on disk, based on the node chosen
' in the restore tree. DispListViewRestore is the entry point. It hides both views, then either
' lists a folder's subfolders and files in ListViewRestore1 through DispFileAndFolder and
' AddItemToListView2, or lists backed-up sources in ListViewRestore2 through DispNodes. Paths are
' built from GetTargetBase for the backup set chosen in cmbSelBackupSet plus a generation string.
' The folder being shown is kept in lblFolderKeep, and the resolved base is handed back through
' the ByRef backupBase. InitControl resets the views and the default restore destination, and
' errors are shown in a message box that names the failing method.
Option Strict Off
Option Explicit On
Imports System.IO
Imports CommonVB.CommonFunc
Partial Public Class frmAirBackRestore
    Inherits System.Windows.Forms.Form
#Region "Definitions"


#End Region


#Region "Private Function"

    ''' <summary>
    ''' Picks which list view to fill from the tree node's Name. SelectedKind is set only for the
    ''' six folder kinds in the first case and otherwise keeps the caller's value. backupBase is
    ''' passed on by reference so the callee's resolved base reaches the caller.
    ''' </summary>
    Private Sub DispListViewRestore(ByVal eNode As TreeNode, Optional ByRef SelectedKind As Integer = -1, Optional ByRef backupBase As String = "")
        Try
            ' Both views are hidden and disabled first, so each case shows only the one it turns
            ' back on. In the Case Else branch neither view is shown and both are emptied.
            ListViewRestore1.Visible = False
            ListViewRestore1.Enabled = False
            ListViewRestore2.Visible = False
            ListViewRestore2.Enabled = False
            Select Case eNode.Name

                Case enmBackupKind.Document.ToString, enmBackupKind.Picture.ToString, enmBackupKind.Music.ToString, enmBackupKind.Video.ToString, enmBackupKind.Favoriates.ToString, _
                   enmBackupKind.Folder.ToString
                    ListViewRestore1.Visible = True
                    ListViewRestore1.Enabled = True
                    Dim tmpStr As String = ""
                    ' A node without a Tag is treated as having an empty tag string.
                    If Not eNode.Tag Is Nothing Then tmpStr = eNode.Tag.ToString
                    DispFileAndFolder(GetGenerationString, eNode.Name, tmpStr, ListViewRestore1, backupBase)
                    ' Maps the node name back to its enum value so the caller learns which kind
                    ' was chosen.
                    Select Case eNode.Name
                        Case enmBackupKind.Document.ToString : SelectedKind = enmBackupKind.Document
                        Case enmBackupKind.Picture.ToString : SelectedKind = enmBackupKind.Picture
                        Case enmBackupKind.Music.ToString : SelectedKind = enmBackupKind.Music
                        Case enmBackupKind.Video.ToString : SelectedKind = enmBackupKind.Video
                        Case enmBackupKind.Folder.ToString : SelectedKind = enmBackupKind.Folder
                        Case enmBackupKind.Favoriates.ToString : SelectedKind = enmBackupKind.Favoriates
                    End Select

                ' Mail and browser nodes list their backed-up sources, and the secret folder its
                ' folders, in ListViewRestore2, not a folder's contents.
                Case "メール", "インターネット", "SF"
                    ListViewRestore2.Visible = True
                    ListViewRestore2.Enabled = True
                    DispNodes(GetGenerationString, eNode, ListViewRestore2, backupBase)

                Case enmBackupKind.FolderOthers.ToString
                    ' This test reads the tree's selected node rather than eNode. An empty Tag
                    ' lists the backed-up source folders, and any other Tag lists contents. The
                    ' empty eNodeTag passed below makes DispFileAndFolder build its path from
                    ' lblHit. A selected node with no Tag raises an exception here, which ends in
                    ' the error message box.
                    If TreeViewRestore.SelectedNode.Tag.ToString = "" Then
                        ListViewRestore2.Visible = True
                        ListViewRestore2.Enabled = True
                        DispNodes(GetGenerationString, eNode, ListViewRestore2, backupBase)
                    Else
                        ListViewRestore1.Visible = True
                        ListViewRestore1.Enabled = True
                        DispFileAndFolder(GetGenerationString, eNode.Name, "", ListViewRestore1, backupBase)
                    End If
                Case Else
                    ListViewRestore1.Items.Clear()
                    ListViewRestore2.Items.Clear()
            End Select
        Catch ex As Exception
            ' The message shows the class and method name, then the exception text.
            MessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod.ReflectedType.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name & vbCrLf & ex.Message, "AirBack エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Works in two passes. First, folderList collects the sources whose backup exists for
    ''' NowGeneration. Second, each entry becomes a ListViewItem whose Tag holds the path or source
    ''' name to open next. The six fixed folder kinds exit at once and leave the view unchanged.
    ''' </summary>
    Private Sub DispNodes(ByVal NowGeneration As String, ByVal eNode As TreeNode, ByRef ListviewTmp As ListView, Optional ByRef backupBase As String = "")
        Dim folderList As New List(Of String)
        Try
            Dim BaseFolderName As String = ""
            Dim tmpFileName As String
            Dim sType As CommonVB.CommonFunc.enmRX77SourceType
            Dim searchFolder As String
            Select Case eNode.Name
                Case enmBackupKind.Document.ToString, enmBackupKind.Picture.ToString, enmBackupKind.Music.ToString, enmBackupKind.Video.ToString, enmBackupKind.Folder.ToString,
                     enmBackupKind.Favoriates.ToString
                    Exit Sub
                Case "メール"
                    ' Settings of the first backup set are scanned from index 5, so entries 0 to 4
                    ' are never considered. A mail entry is listed only when its backup folder for
                    ' this generation exists and holds at least one file or folder.
                    For i As Integer = 5 To _SettingsSeparate(0).tSetting.Count - 1
                        If IsMailObject(_SettingsSeparate(0).tSetting(i).BackupKind) = False Then Continue For
                        tmpFileName = _SettingsSeparate(0).tSetting(i).BackupObject
                        sType = CommonVB.CommonFunc.GetRx77SourceTypeMailorBrowser(tmpFileName)
                        searchFolder = GetTargetBase(sType, cmbSelBackupSet.Items(cmbSelBackupSet.SelectedIndex).ToString, _isStandAlone) & NowGeneration
                        Dim directoryInfo1 As New DirectoryInfo(AddFolderSlash(searchFolder))
                        If directoryInfo1.Exists = True Then
                            If directoryInfo1.GetDirectories.Length > 0 Or directoryInfo1.GetFiles.Length > 0 Then
                                folderList.Add(tmpFileName)
                            End If
                        End If
                    Next
                Case "インターネット"

                    ' Uses the same existence and non-empty rule as the mail loop, applied to
                    ' browser entries.
                    For i As Integer = 5 To _SettingsSeparate(0).tSetting.Count - 1
                        If IsInternetObject(_SettingsSeparate(0).tSetting(i).BackupKind) = False Then Continue For
                        tmpFileName = _SettingsSeparate(0).tSetting(i).BackupObject
                        sType = CommonVB.CommonFunc.GetRx77SourceTypeMailorBrowser(tmpFileName)
                        searchFolder = GetTargetBase(sType, cmbSelBackupSet.Items(cmbSelBackupSet.SelectedIndex).ToString, _isStandAlone) & NowGeneration
                        Dim directoryInfo1 As New DirectoryInfo(AddFolderSlash(searchFolder))
                        If directoryInfo1.Exists = True Then
                            If directoryInfo1.GetDirectories.Length > 0 Or directoryInfo1.GetFiles.Length > 0 Then
                                folderList.Add(tmpFileName)
                            End If
                        End If
                    Next

                Case enmBackupKind.FolderOthers.ToString

                    For i As Integer = 5 To _SettingsSeparate(0).tSetting.Count - 1
                        If IsFolderObject(_SettingsSeparate(0).tSetting(i).BackupKind) = False Then Continue For
                        tmpFileName = _SettingsSeparate(0).tSetting(i).BackupObject
                        ' The source type starts from the drive kind of the saved path. A network
                        ' drive switches to the Network type and to the UNC form of the path.
                        Dim SType1 As CommonVB.CommonFunc.enmRX77SourceType = GetDriveKind(tmpFileName)
                        If _SettingsSeparate(0).tSetting(i).isNetworkDrive = True Then
                            SType1 = enmRX77SourceType.Network
                            tmpFileName = CommonVB.CommonFunc.GetUNCFromFullPath(_SettingsSeparate(0).tSetting(i).BackupObject)
                        End If
                        ' Maps a source to its folder under the backup base. For example, local
                        ' "C:\Data\Work" becomes "C\Data\Work", and UNC "\\server\share\dir"
                        ' becomes "server\share\dir". Each is appended after the generation and a
                        ' backslash.
                        Select Case SType1
                            Case enmRX77SourceType.RemovableDisk, enmRX77SourceType.LocalDisk
                                tmpFileName = tmpFileName.Replace(":\", "\")
                            Case enmRX77SourceType.Network
                                tmpFileName = tmpFileName.Replace("\\", "")
                        End Select
                        searchFolder = GetTargetBase(SType1, cmbSelBackupSet.Items(cmbSelBackupSet.SelectedIndex).ToString, _isStandAlone) & NowGeneration & "\" & tmpFileName
                        ' Only sources whose backup folder exists are listed, without the
                        ' emptiness check used for mail. Network entries are listed as "\\" plus
                        ' the stripped path, and others by their saved path.
                        If Directory.Exists(searchFolder) Then
                            If _SettingsSeparate(0).tSetting(i).isNetworkDrive = True Then
                                folderList.Add("\\" & tmpFileName)
                            Else
                                folderList.Add(_SettingsSeparate(0).tSetting(i).BackupObject)
                            End If
                        End If
                    Next

                Case "SF"
                    ' The secret folder lists the folders of its generation folder.
                    searchFolder = GetTargetBase(enmRX77SourceType.SF, cmbSelBackupSet.Items(cmbSelBackupSet.SelectedIndex).ToString, _isStandAlone) & NowGeneration
                    If Directory.Exists(searchFolder) Then
                        For Each folder1 As DirectoryInfo In New DirectoryInfo(AddFolderSlash(searchFolder)).GetDirectories
                            folderList.Add(folder1.Name)
                        Next
                    End If

            End Select
            BaseFolderName = ""
            ListviewTmp.Items.Clear()
            ' In the second pass, each collected name becomes one item in the cleared view.
            For Each tmpFilename1 In folderList
                Dim strBackupBase As String = ""
                Dim rx77Kind As CommonVB.CommonFunc.enmRX77SourceType = enmRX77SourceType.RemovableDisk
                Select Case eNode.Name
                    Case "メール", "インターネット"
                        Dim clientIndex As Integer
                        ' For mail and browser entries, the display text is the client name from
                        ' GetMailerBrowerName. The client index it sets picks the source type used
                        ' for the backup base.
                        BaseFolderName = CommonVB.CommonFunc.GetMailerBrowerName(tmpFilename1, clientIndex)
                        rx77Kind = GetEnmRx77SourceType(clientIndex)
                    Case "SF"
                        BaseFolderName = tmpFilename1
                        rx77Kind = enmRX77SourceType.SynchFac
                    Case enmBackupKind.FolderOthers.ToString
                        BaseFolderName = tmpFilename1
                        ' Other-folder entries take their source type from GetDriveKind of the
                        ' listed name, so a network entry is classified from its "\\"-prefixed
                        ' form.
                        rx77Kind = GetDriveKind(tmpFilename1)
                End Select
                strBackupBase = GetTargetBase(rx77Kind, cmbSelBackupSet.SelectedItem.ToString, _isStandAlone)
                ' This folder is built with GetGenerationString, not the NowGeneration parameter.
                Dim tmpfolderName As String = Path.Combine(strBackupBase, GetGenerationString)
                ' backupBase and lblFolderKeep are overwritten on every pass. After the loop they
                ' hold the values for the last listed source, and with no sources they keep their
                ' previous values.
                backupBase = strBackupBase
                lblFolderKeep.Text = tmpfolderName
                ListviewTmp.Items.Add(BaseFolderName)
                Select Case eNode.Name
                    Case enmBackupKind.FolderOthers.ToString
                        Select Case rx77Kind
                            Case enmRX77SourceType.RemovableDisk, enmRX77SourceType.LocalDisk
                                ' Example Tags under base "B" and generation "G": "C:\Data" gives
                                ' "B\G\C\Data", and "\\server\share" gives "B\G\server\share".
                                ListviewTmp.Items(ListviewTmp.Items.Count - 1).Tag = Path.Combine(tmpfolderName, tmpFilename1.Replace(":", ""))
                            Case enmRX77SourceType.Network
                                ListviewTmp.Items(ListviewTmp.Items.Count - 1).Tag = Path.Combine(tmpfolderName, tmpFilename1.Replace("\\", ""))
                        End Select
                    Case "SF"
                        ListviewTmp.Items(ListviewTmp.Items.Count - 1).Tag = Path.Combine(tmpfolderName, tmpFilename1)
                    Case Else
                        ' Mail and browser items keep the source name itself as their Tag.
                        ListviewTmp.Items(ListviewTmp.Items.Count - 1).Tag = tmpFilename1
                End Select
            Next
        Catch ex As Exception
            MessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod.ReflectedType.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name & vbCrLf & ex.Message, "AirBack エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            folderList = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns True for the six mail-related backup kinds and False for every other kind.
    ''' </summary>
    Private Function IsMailObject(ByVal eKind As enmBackupKind) As Boolean
        If eKind = enmBackupKind.MailAddr Or eKind = enmBackupKind.MailBox Or eKind = enmBackupKind.SendBox Or
            eKind = enmBackupKind.Sign Or eKind = enmBackupKind.TelBook Or eKind = enmBackupKind.TelForwardTo Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True only for the four browser-related backup kinds.
    ''' </summary>
    Private Function IsInternetObject(ByVal eKind As enmBackupKind) As Boolean
        If eKind = enmBackupKind.InternetFavo Or eKind = enmBackupKind.InternetFind Or
            eKind = enmBackupKind.InternetTFHistory Or eKind = enmBackupKind.Cookie Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True only for FolderOthers.
    ''' </summary>
    Private Function IsFolderObject(ByVal eKind As enmBackupKind) As Boolean
        If eKind = enmBackupKind.FolderOthers Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Resolves one backup folder and lists its subfolders and files. For the six fixed kinds the
    ''' folder comes from the node's kind. For an other-folder node with an empty tag it comes from
    ''' lblHit, and otherwise it is eNodeTag itself. Any other node name leaves the path empty, so
    ''' the method stops at the existence check.
    ''' </summary>
    Private Sub DispFileAndFolder(ByVal NowGeneration As String, ByVal eNodeName As String, ByVal eNodeTag As String, ByRef ListViewTmp As ListView, Optional ByRef backupBase As String = "")
        Try
            ' The passed view is emptied and shown before any path is checked, so a missing or
            ' empty folder leaves it blank.
            ListViewTmp.Items.Clear()
            ListViewTmp.Visible = True
            ListViewTmp.Enabled = True
            Dim tmpFolderName As String = ""
            Dim nodeDrive As String = ""
            Dim sType As CommonVB.CommonFunc.enmRX77SourceType = enmRX77SourceType.RemovableDisk
            Select Case eNodeName
                Case enmBackupKind.Document.ToString, enmBackupKind.Picture.ToString, enmBackupKind.Music.ToString, enmBackupKind.Video.ToString, enmBackupKind.Folder.ToString,
                    enmBackupKind.Favoriates.ToString
                    'Search for base folder     
                    Select Case eNodeName
                        Case enmBackupKind.Document.ToString : sType = enmRX77SourceType.MyDocument
                        Case enmBackupKind.Picture.ToString : sType = enmRX77SourceType.MyPicture
                        Case enmBackupKind.Music.ToString : sType = enmRX77SourceType.MyMusic
                        Case enmBackupKind.Video.ToString : sType = enmRX77SourceType.Video
                        Case enmBackupKind.Favoriates.ToString : sType = enmRX77SourceType.Favorites
                        Case enmBackupKind.Folder.ToString : sType = enmRX77SourceType.Folder
                    End Select
                    backupBase = GetTargetBase(sType, cmbSelBackupSet.Items(cmbSelBackupSet.SelectedIndex).ToString, _isStandAlone)

                    tmpFolderName = Path.Combine(backupBase, NowGeneration)

                Case enmBackupKind.FolderOthers.ToString
                    sType = enmRX77SourceType.RemovableDisk
                    If eNodeTag = "" Then
                        ' The backup set here is read from cmbSelBackupSet.Text rather than from
                        ' the selected index.
                        backupBase = GetTargetBase(sType, cmbSelBackupSet.Text, _isStandAlone)
                        Dim FolderTag As String = ""
                        ' For example, lblHit "D:\Photos" becomes "D\Photos", and a bare "D:"
                        ' becomes "D". These match the drive-letter folder layout that DispNodes
                        ' searches.
                        If lblHit.Text.Length > 2 Then
                            FolderTag = lblHit.Text.Replace(":\", "\")
                        Else
                            FolderTag = lblHit.Text.Replace(":", "")
                        End If
                        tmpFolderName = backupBase & NowGeneration & "\" & FolderTag
                    Else
                        tmpFolderName = eNodeTag
                    End If

            End Select
            If Directory.Exists(AddFolderSlash(tmpFolderName)) = False Then
                Exit Sub
            Else
                ' A trailing backslash is dropped so lblFolderKeep shows the path without it.
                If tmpFolderName.EndsWith("\") Then
                    tmpFolderName = tmpFolderName.Remove(tmpFolderName.Length - 1, 1)
                End If
                lblFolderKeep.Text = tmpFolderName

                Dim directoryInfo1 As New DirectoryInfo(AddFolderSlash(tmpFolderName))
                If directoryInfo1.Exists = False Then
                    Exit Sub
                ElseIf directoryInfo1.GetDirectories.Length = 0 And directoryInfo1.GetFiles.Length = 0 Then
                    Exit Sub
                End If

                Dim cntDisp As Integer = 0
                Dim aHandle As New List(Of IntPtr)
                ' The array is sized for every entry found, and unused slots are trimmed after
                ' both loops.
                Dim dispItems(directoryInfo1.GetDirectories.Length + directoryInfo1.GetFiles.Length - 1) As ListViewItem

                Dim cntSkipItems As Integer = 0
                For Each folder1 As DirectoryInfo In directoryInfo1.GetDirectories
                    ' The folder name that InitControl uses for the restore destination is never
                    ' listed. The comparison ignores case.
                    If folder1.Name.ToUpper = "AirBackリストア".ToUpper Then
                        cntSkipItems += 1
                        Continue For
                    End If
                    ' For the picture node, subfolders whose full path equals the user's music or
                    ' pictures folder, or a "videos" folder beside the desktop, are left out.
                    If eNodeName = enmBackupKind.Picture.ToString Then
                        If (folder1.FullName = System.Environment.GetFolderPath(Environment.SpecialFolder.MyMusic)) Or
                            (folder1.FullName = System.Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)) Or
                            (folder1.FullName = Path.Combine(Path.GetDirectoryName(System.Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)), "videos")) Then
                            cntSkipItems += 1
                            Continue For
                        End If
                    End If

                    ' AddItemToListView2 fills dispItems(cntDisp) and advances cntDisp only when
                    ' the path still exists. The Exit For stops filling once the array is full.
                    Dim blnAdd As Boolean = AddItemToListView2(False, folder1.FullName, folder1.LastWriteTime, dispItems, ImageListForIcon, aHandle, cntDisp)
                    If blnAdd = False Then cntSkipItems += 1
                    If cntDisp >= dispItems.Length Then Exit For
                Next
                For Each aFile As FileInfo In directoryInfo1.GetFiles
                    Dim blnAdd As Boolean = AddItemToListView2(False, aFile.FullName, aFile.LastWriteTime, dispItems, ImageListForIcon, aHandle, cntDisp)
                    If blnAdd = False Then cntSkipItems += 1
                    If cntDisp >= dispItems.Length Then Exit For
                Next

                ' Trims the array to the items actually built. With cntDisp at 0 the array becomes
                ' empty, and the view is left untouched.
                If dispItems.Length <> cntDisp Then
                    ReDim Preserve dispItems(cntDisp - 1)
                End If

                If dispItems IsNot Nothing AndAlso dispItems.Length > 0 Then
                    ' The rows are added to ListViewRestore1 in one batch between BeginUpdate and
                    ' EndUpdate, whichever view was passed in.
                    With ListViewRestore1
                        .BeginUpdate()
                        .Items.Clear()
                        .Items.AddRange(dispItems)
                        .EndUpdate()
                    End With
                End If
                dispItems = Nothing

            End If
        Catch ex As Exception
            MessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod.ReflectedType.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name & vbCrLf & ex.Message, "AirBack エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Builds one row for a folder or file at index cntDisp and returns True. If the path no longer
    ''' exists it returns False and leaves the array unchanged. The columns after the name are size,
    ''' type name and last-write time. Failures are rethrown as ApplicationException with this
    ''' method's name, which the caller's handler then shows.
    ''' </summary>
    Private Function AddItemToListView2(ByVal isChecked As Boolean, _
               ByVal FullPath As String, ByVal LastUpdateTime As DateTime, ByRef dispItems() As ListViewItem, ByRef ImageListForIcon As ImageList, _
               ByRef listHandle As List(Of IntPtr), Optional ByRef cntDisp As Integer = 0) As Boolean

        Dim itemText As String
        Dim isFile As Boolean

        Try
            If Directory.Exists(AddFolderSlash(FullPath)) = True Then
                itemText = Path.GetFileName(FullPath)
                isFile = False
            ElseIf File.Exists(FullPath) = True Then
                itemText = Path.GetFileName(FullPath)
                isFile = True
            Else
                Return False
            End If

            dispItems(cntDisp) = New ListViewItem(itemText)

            ' Name holds "1" for a file and "0" for a folder.
            dispItems(cntDisp).Name = IIf(isFile, 1, 0).ToString
            dispItems(cntDisp).Checked = isChecked

            ' A file's icon index is the position of its lowercased extension in _listExt, falling
            ' back to 1 when the extension is unknown. Folders always use 0.
            Dim imageIndex As Integer
            If isFile Then
                Dim ext As String = Path.GetExtension(itemText)
                ' Retrieve an icon that is already member of ImageList
                imageIndex = _listExt.IndexOf(ext.ToLower)
                If imageIndex < 0 Then imageIndex = 1
            Else
                imageIndex = 0
            End If
            dispItems(cntDisp).ImageIndex = imageIndex

            If isFile Then
                Dim tmpFile As New FileInfo(FullPath)
                ' The size column shows the first string CnvUnit returns for the file length in
                ' kilobyte units. Folders get an empty size column and keep their full path in
                ' Tag, while files get no Tag.
                Dim strArrUnitSize() As String = CnvUnit(enmCalUnitType.Kbyte, tmpFile.Length, tmpFile.Length)
                dispItems(cntDisp).SubItems.Add(strArrUnitSize(0))
            Else
                dispItems(cntDisp).SubItems.Add("")
                dispItems(cntDisp).Tag = FullPath
            End If
            ' imageIndex indexes both the icon and the type name, so _listKindName must
            ' have at least as many entries as the icon indexes used.
            dispItems(cntDisp).SubItems.Add(_listKindName(imageIndex))
            ' The date and time use the current culture's short formats.
            dispItems(cntDisp).SubItems.Add(LastUpdateTime.ToShortDateString & " " & LastUpdateTime.ToShortTimeString)
            cntDisp += 1
            Return True
        Catch ex As Exception
            Throw New ApplicationException(ex.Message & vbCrLf & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' Resets the restore screen: clears the backup-set list, disables the four navigation buttons
    ''' and shows an empty ListViewRestore1.
    ''' </summary>
    Private Sub InitControl()
        Try
            cmbSelBackupSet.Items.Clear()
            btnPanel4Rev.Enabled = False
            btnPanel4Prev.Enabled = False
            btnPanel4Next.Enabled = False
            btnPanel4For.Enabled = False

            ' ListViewRestore2 is placed exactly over ListViewRestore1, so toggling Visible in
            ' DispListViewRestore swaps the two in place.
            ListViewRestore2.Size = ListViewRestore1.Size
            ListViewRestore2.Location = ListViewRestore1.Location
            ListViewRestore2.Visible = False
            ListViewRestore2.Enabled = False
            ListViewRestore1.Visible = True
            ListViewRestore1.Enabled = True

            ListViewRestore2.Items.Clear()
            ListViewRestore1.Items.Clear()

            ' The icon reflects the drive of the current directory. A UNC root uses image 2;
            ' otherwise the DriveInfo type minus one is mapped to an image index.
            Dim drive As String = Path.GetPathRoot(Directory.GetCurrentDirectory)
            If drive.StartsWith("\\") Then
                picIcon.Image = ImageListForSelect.Images(2)
            Else
                Dim di As System.IO.DriveInfo = New System.IO.DriveInfo(drive)
                picIcon.Image = ImageListForSelect.Images(ChgEnumMediaType(GetEnumMediaType(di.DriveType - 1)))
            End If

            ' The default destination is a desktop folder, under the name that DispFileAndFolder
            ' skips, with a subfolder named for today's date in yyyyMMdd form.
            txtRestoreFolderPath.Text = Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.DesktopDirectory), "AirBackリストア\" & Now.ToString("yyyyMMdd"))
        Catch ex As Exception
            MessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod.ReflectedType.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name & vbCrLf & ex.Message, "AirBack エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region


End Class
