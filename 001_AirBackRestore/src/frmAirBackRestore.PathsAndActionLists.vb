' Builds the lists of entries that a backup-restore form deletes or restores. GetTargetBase maps a
' source type to its folder under the backup media, and the list builders join that folder with a
' generation name. MakeListOfDelete1, MakeListOfDelete2 and MakeListOfRestore2 each walk the
' checked rows of a ListView while a looping ProgressDialog is open, and they check for cancel
' before each row. They add entries directly, or hand folders to MakeListOfDelete or
' AddRestoreList, which fill the same ByRef list and file and folder counters. They read shared
' form state (labels, cmbSelBackupSet, _isStandAlone, settings) and report OK, CANCEL or NG.
Option Strict Off
Option Explicit On
Imports System.IO
Imports CommonVB
Imports ReadWriteXML
Imports ReadWriteXML.ReadWriteConfigXML
Imports System.Collections.Generic

Partial Public Class frmAirBackRestore
    Inherits System.Windows.Forms.Form

#Region "変数"
#End Region

#Region "フォルダ、ファイル用関数"
    ''' <summary>
    ''' リストア対象のフルパスを返す
    ''' </summary>
    ''' <param name="RX77SourceType"></param>
    ''' <param name="mediaBase"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetTargetBase(ByVal RX77SourceType As CommonFunc.enmRX77SourceType, ByVal mediaBase As String, Optional isStandAlone As Boolean = False) As String
        Dim TargetBase As String = ""

        ' Only non-standalone mode nests the media path under a per-user folder. Standalone mode
        ' uses mediaBase exactly as given.
        If isStandAlone = False Then
            ' For example, mediaBase "E:\Backup" becomes "E:\Backup\RI\" followed by the current
            ' Windows login name.
            mediaBase = Path.Combine(Path.Combine(mediaBase, "RI"), Environment.UserName)
        End If

        ' Each case appends one entry of FIX_DIR to the media path, using indexes 0 through 17 in
        ' the order listed. For Network, mediaBase "M" in standalone mode gives "M\" & FIX_DIR(1)
        ' & "\".
        Select Case RX77SourceType
            Case CommonFunc.enmRX77SourceType.Other
                TargetBase = Path.Combine(mediaBase, FIX_DIR(0))

            Case CommonFunc.enmRX77SourceType.Network
                TargetBase = Path.Combine(mediaBase, FIX_DIR(1))

            Case CommonFunc.enmRX77SourceType.Zenlogic
                TargetBase = Path.Combine(mediaBase, FIX_DIR(2))

            Case CommonFunc.enmRX77SourceType.Desktop
                TargetBase = Path.Combine(mediaBase, FIX_DIR(3))

            Case CommonFunc.enmRX77SourceType.SmartSync
                TargetBase = Path.Combine(mediaBase, FIX_DIR(4))

            Case CommonFunc.enmRX77SourceType.a360line
                TargetBase = Path.Combine(mediaBase, FIX_DIR(5))

            Case CommonFunc.enmRX77SourceType.MyDocuments
                TargetBase = Path.Combine(mediaBase, FIX_DIR(6))

            Case CommonFunc.enmRX77SourceType.OutlookExpress6
                TargetBase = Path.Combine(mediaBase, FIX_DIR(7))

            Case CommonFunc.enmRX77SourceType.OutLookExpress5
                TargetBase = Path.Combine(mediaBase, FIX_DIR(8))

            Case CommonFunc.enmRX77SourceType.MicrosoftMail
                TargetBase = Path.Combine(mediaBase, FIX_DIR(9))

            Case CommonFunc.enmRX77SourceType.Becky
                TargetBase = Path.Combine(mediaBase, FIX_DIR(10))

            Case CommonFunc.enmRX77SourceType.Sleipnir
                TargetBase = Path.Combine(mediaBase, FIX_DIR(11))

            Case CommonFunc.enmRX77SourceType.NetscapeNewsMail
                TargetBase = Path.Combine(mediaBase, FIX_DIR(12))

            Case CommonFunc.enmRX77SourceType.MicrosoftEdge
                TargetBase = Path.Combine(mediaBase, FIX_DIR(13))

            Case CommonFunc.enmRX77SourceType.IEFavorites
                TargetBase = Path.Combine(mediaBase, FIX_DIR(14))

            Case CommonFunc.enmRX77SourceType.Chrome
                TargetBase = Path.Combine(mediaBase, FIX_DIR(15))

            Case CommonFunc.enmRX77SourceType.EudoraMail
                TargetBase = Path.Combine(mediaBase, FIX_DIR(16))

            Case CommonFunc.enmRX77SourceType.ZenlogicMy
                TargetBase = Path.Combine(mediaBase, FIX_DIR(17))

        End Select

        ' The trailing "\" lets callers append the generation string with "&", as
        ' MakeListOfDelete1 does. A source type without a case leaves TargetBase empty, so the
        ' result is just "\".
        Return TargetBase & "\"

    End Function

    ''' <summary>
    '''   数値1～10をenmRX77SourceTypeへ変換
    ''' </summary>
    ''' <param name="index">数値</param>
    ''' <returns>データタイプ</returns>
    ''' <remarks></remarks>
    Private Function GetEnmRx77SourceType(ByVal index As Integer) As CommonFunc.enmRX77SourceType
        ' If no case below matches, this keeps the enum's default (zero) value, which is what gets
        ' returned.
        Dim EnmDataType As CommonFunc.enmRX77SourceType

        ' Indexes 0 through 10 map to the mail, browser and ZenlogicMy types in this fixed order.
        ' Any other index, including negative ones, falls through with no assignment.
        Select Case index
            Case 0
                EnmDataType = CommonFunc.enmRX77SourceType.OutlookExpress6

            Case 1
                EnmDataType = CommonFunc.enmRX77SourceType.OutLookExpress5

            Case 2
                EnmDataType = CommonFunc.enmRX77SourceType.MicrosoftMail

            Case 3
                EnmDataType = CommonFunc.enmRX77SourceType.Becky

            Case 4
                EnmDataType = CommonFunc.enmRX77SourceType.Sleipnir

            Case 5
                EnmDataType = CommonFunc.enmRX77SourceType.NetscapeNewsMail

            Case 6
                EnmDataType = CommonFunc.enmRX77SourceType.IEFavorites

            Case 7
                EnmDataType = CommonFunc.enmRX77SourceType.EudoraMail

            Case 8
                EnmDataType = CommonFunc.enmRX77SourceType.Chrome

            Case 9
                EnmDataType = CommonFunc.enmRX77SourceType.MicrosoftEdge

            Case 10
                EnmDataType = CommonFunc.enmRX77SourceType.ZenlogicMy

        End Select

        Return EnmDataType

    End Function

    ''' <summary>
    ''' ファイル名からメディア種類を取得する
    ''' </summary>
    ''' <param name="StrPath">ファイル名</param>
    ''' <returns>メディア種類</returns>
    ''' <remarks></remarks>
    Public Function GetDriveKind(ByVal StrPath As String) As CommonFunc.enmRX77SourceType

        Try
            ' A UNC path such as "\\host\share\dir" counts as Network. Anything else, such as
            ' "C:\Data" or a relative path, counts as Other.
            If StrPath.StartsWith("\\") = True Then
                GetDriveKind = CommonFunc.enmRX77SourceType.Network

            Else
                GetDriveKind = CommonFunc.enmRX77SourceType.Other
            End If

        Catch ex As Exception
            ' A Nothing path fails at StartsWith and comes back as an ApplicationException whose
            ' message ends with this method's name.
            Throw New ApplicationException(ex.Message & vbCrLf & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function

#End Region

#Region "HDD, ディスク関連"

    ''' <summary>
    ''' 削除一覧を作成
    ''' </summary>
    ''' <param name="SelectedNode">選択されたTreeViewノード</param>
    ''' <param name="lstMake">リストア一覧</param>
    ''' <param name="cntF">リストア対象ファイル数</param>
    ''' <param name="cntD">リストア対象フォルダ数</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function MakeListOfDelete1(ByVal SelectedNode As TreeNode,
                                        ByVal ListViewTmp As ListView,
                                        ByRef lstMake As List(Of String),
                                        ByRef cntF As Long,
                                        ByRef cntD As Long) As enmRetMakeList

        ' A single dialog serves the whole call. It is passed into MakeListOfDelete so that
        ' recursive scanning counts up and checks for cancel on the same window.
        Dim dlg As New ProgressDialog
        dlg.SetLoop = True
        Try
            ' The list is emptied up front, so entries accumulate only from this call. cntF and
            ' cntD are not reset and keep adding to the caller's values.
            lstMake.Clear()

            dlg.Title = "削除一覧の作成中..."
            dlg.Show(Me)
            dlg.TopMost = True

            For Each itm As ListViewItem In ListViewTmp.Items
                ' Cancel is checked once per row before any work. On cancel the partial list is
                ' discarded, and the Finally block still closes the dialog.
                If dlg.Canceled = True Then
                    lstMake.Clear()
                    Return enmRetMakeList.CANCEL
                End If
                '-- 選択
                If itm.Checked = False Then
                    Continue For
                End If

                '-- 種別の決定
                Dim enmType As CommonFunc.enmRX77SourceType = CommonFunc.enmRX77SourceType.Other
                Dim tName As String = ""
                Dim SigTargetFolder As String = ""
                Dim SigTarget As String

                ' The checked node decides the source type. The fixed kinds map one to one, while
                ' OtherDrive classifies the path shown in lblHit as Network or Other. Unmatched
                ' node names keep Other.
                Select Case SelectedNode.Name
                    Case CommonFunc.enmBackupKind.MediaMyDoc.ToString
                        enmType = CommonFunc.enmRX77SourceType.MyDocuments

                    Case CommonFunc.enmBackupKind.Zenlogic.ToString
                        enmType = CommonFunc.enmRX77SourceType.Zenlogic

                    Case CommonFunc.enmBackupKind.Desktop.ToString
                        enmType = CommonFunc.enmRX77SourceType.Desktop

                    Case CommonFunc.enmBackupKind.SMARTsync.ToString
                        enmType = CommonFunc.enmRX77SourceType.SmartSync

                    Case CommonFunc.enmBackupKind.a360line.ToString
                        enmType = CommonFunc.enmRX77SourceType.a360line

                    Case CommonFunc.enmBackupKind.ZenlogicMy.ToString
                        enmType = CommonFunc.enmRX77SourceType.ZenlogicMy

                    Case CommonFunc.enmBackupKind.OtherDrive.ToString
                        enmType = GetDriveKind(lblHit.Text)

                End Select

                ' This is the backup folder of the current generation. GetTargetBase ends with
                ' "\", so the generation string is appended directly.
                SigTarget = GetTargetBase(enmType, _SettingMain.tSeparateFile(0).BackupToFolder, _isStandAlone) & GetGenerationString()

                Select Case SelectedNode.Name
                    Case CommonFunc.enmBackupKind.MediaMyDoc.ToString,
                         CommonFunc.enmBackupKind.Zenlogic.ToString,
                         CommonFunc.enmBackupKind.Desktop.ToString,
                         CommonFunc.enmBackupKind.SMARTsync.ToString,
                         CommonFunc.enmBackupKind.a360line.ToString
                        ' Strips the generation folder from the browsed folder, joins the row
                        ' name, drops colons and then removes one leading "\". For example,
                        ' SigTarget "B\G" and folder "B\G\C:\Docs" with row "a.txt" give
                        ' "\C:\Docs\a.txt", then "C\Docs\a.txt".
                        tName = Path.Combine(lblFolderKeep.Text.Replace(SigTarget, ""), itm.Text).Replace(":", "")
                        ' Substring(0, 1) throws on an empty string. Any such failure ends up as
                        ' NG through the Catch block.
                        If tName.Substring(0, 1) = "\" Then
                            tName = tName.Substring(1, tName.Length - 1)
                        End If

                    Case CommonFunc.enmBackupKind.OtherDrive.ToString

                        If enmType = CommonFunc.enmRX77SourceType.Network Then
                            ' Network names keep their colons and are wrapped in a leading and a
                            ' trailing "\", with no leading separator removed.
                            tName = "\" & Path.Combine(lblFolderKeep.Text.Replace(SigTarget, ""), itm.Text) & "\"
                        Else
                            tName = Path.Combine(lblFolderKeep.Text.Replace(SigTarget, ""), itm.Text).Replace(":", "")
                            If tName.Substring(0, 1) = "\" Then
                                tName = tName.Substring(1, tName.Length - 1)
                            End If
                        End If

                        ' With the first restore option selected, this reads the BackupObject of
                        ' the folder setting found for an empty key in the first separate-settings
                        ' entry.
                        If rdbRestoreSelect1.Checked = True Then
                            Dim idx As Integer = GetFolderSettingIndex("")
                            SigTargetFolder = _SettingsSeparate(0).tSetting(idx).BackupObject.ToString
                        End If

                End Select

                ' The presence of a folder on disk decides the branch. A folder is expanded
                ' recursively, and its entries and counts come from MakeListOfDelete.
                If Directory.Exists(CommonFunc.AddFolderSlash(Path.Combine(lblFolderKeep.Text, itm.Text))) = True Then
                    Dim retMake As enmRetMakeList = MakeListOfDelete(CommonFunc.AddFolderSlash(Path.Combine(lblFolderKeep.Text, itm.Text)), lstMake, dlg, Me, cntF, cntD)
                    ' Any non-OK result from the recursion, CANCEL or NG, discards everything
                    ' gathered so far and is passed back unchanged.
                    If retMake <> enmRetMakeList.OK Then
                        lstMake.Clear()
                        Return retMake
                    End If
                Else
                    If File.Exists(Path.Combine(lblFolderKeep.Text, itm.Text)) = True Then
                        ' Each entry has the form "type|kind|path". The type is the enum member
                        ' name from ToString. The kind is the numeric value of
                        ' enmBackupInkds.File, because & converts an enum through its underlying
                        ' integer.
                        lstMake.Add(enmType.ToString & "|" & CommonFunc.enmBackupInkds.File & "|" & Path.Combine(lblFolderKeep.Text, itm.Text))
                        dlg.CountUp()
                        cntF += 1
                    ElseIf File.Exists(Path.Combine(lblFolderKeep.Text, itm.Tag.ToString)) = True Then
                        lstMake.Add(enmType.ToString & "|" & CommonFunc.enmBackupInkds.File & "|" & Path.Combine(lblFolderKeep.Text, itm.Tag.ToString))
                        dlg.CountUp()
                        cntF += 1
                    End If
                End If

                ' dlg.Total reflects CountUp calls from here and from the recursion. A checked row
                ' that matches neither a folder nor a file adds nothing.
                dlg.Message = "削除リスト作成中... " & dlg.Total.ToString

            Next

            Return enmRetMakeList.OK

        Catch ex As Exception
            ' Any exception, including from GetTargetBase, settings lookups or Substring, is
            ' reported only as NG, and the list keeps whatever was added before.
            Return enmRetMakeList.NG

        Finally
            ' This runs on every exit path, including the Return statements inside the loop, so
            ' the dialog never outlives the call.
            If dlg IsNot Nothing Then dlg.Close()

        End Try

    End Function

    ''' <summary>
    ''' 削除一覧を作成
    ''' </summary>
    ''' <param name="SelectedNode">選択されたTreeViewノード</param>
    ''' <param name="lstMake">リストア一覧</param>
    ''' <param name="cntF">リストア対象ファイル数</param>
    ''' <param name="cntD">リストア対象フォルダ数</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function MakeListOfDelete2(ByVal SelectedNode As TreeNode,
                              ByVal ListViewTmp As ListView,
                              ByRef lstMake As List(Of String),
                              ByRef cntF As Long,
                              ByRef cntD As Long) As enmRetMakeList

        Dim dlg As New ProgressDialog
        dlg.SetLoop = True
        Try
            ' This method does not clear lstMake, so its entries are appended after anything the
            ' caller already put in the list.
            dlg.Title = "削除一覧の作成中..."
            dlg.Show(Me)
            dlg.TopMost = True

            For Each itm As ListViewItem In ListViewTmp.Items
                If dlg.Canceled = True Then
                    lstMake.Clear()
                    Return enmRetMakeList.CANCEL
                End If
                '-- 選択
                If itm.Checked = False Then
                    Continue For
                End If


                '-- 種別の決定
                Dim enmType As CommonFunc.enmRX77SourceType
                Dim SigTarget As String = ""

                ' The list is built only for OtherDrive, secret-folder ("SF") and mailer/browser
                ' rows. The fixed kinds take the first branch.
                Select Case SelectedNode.Name
                    Case CommonFunc.enmBackupKind.MediaMyDoc.ToString,
                         CommonFunc.enmBackupKind.Zenlogic.ToString,
                         CommonFunc.enmBackupKind.SMARTsync.ToString,
                         CommonFunc.enmBackupKind.Desktop.ToString,
                         CommonFunc.enmBackupKind.a360line.ToString,
                         CommonFunc.enmBackupKind.ZenlogicMy.ToString
                        ' For fixed kinds, the first checked row ends the call with OK and adds
                        ' nothing, leaving lstMake as it was.
                        Return enmRetMakeList.OK

                    ' 任意のフォルダとシークレットフォルダーの行は、Tagがそのフォルダ
                    Case CommonFunc.enmBackupKind.OtherDrive.ToString, "SF"
                        ' The row text is the original source path, which decides Network or
                        ' Other, while the Tag holds the actual backup folder to delete.
                        enmType = GetDriveKind(itm.Text)
                        SigTarget = itm.Tag.ToString

                    Case Else
                        ' For mailer/browser rows, the Tag names the program. Its folder is
                        ' located under the backup set picked in cmbSelBackupSet for the current
                        ' generation.
                        enmType = ChgRx77SourceType(itm.Tag.ToString)
                        SigTarget = Path.Combine(GetTargetBase(enmType, cmbSelBackupSet.SelectedItem.ToString, _isStandAlone), GetGenerationString)

                End Select


                ' Only folders that exist are expanded. A checked row whose folder is missing is
                ' skipped without counting, and this method has no single-file case.
                If Directory.Exists(CommonFunc.AddFolderSlash(SigTarget)) = True Then

                    Dim retMake As enmRetMakeList = MakeListOfDelete(CommonFunc.AddFolderSlash(SigTarget), lstMake, dlg, Me, cntF, cntD)
                    If retMake <> enmRetMakeList.OK Then
                        lstMake.Clear()
                        Return retMake
                    End If
                End If

            Next

            Return enmRetMakeList.OK

        Catch ex As Exception
            Return enmRetMakeList.NG

        Finally
            If dlg IsNot Nothing Then dlg.Close()

        End Try

    End Function

    ''' <summary>
    ''' 戻し一覧を作成
    ''' </summary>
    ''' <param name="Generation">世代名</param>
    ''' <param name="IsTemporaryFolder">一時フォルダ使用チェック有無</param>
    ''' <param name="FolderTo">一時フォルダ</param>
    ''' <param name="lstRestore">リストア一覧</param>
    ''' <param name="cntF">リストア対象ファイル数</param>
    ''' <param name="cntD">リストア対象フォルダ数</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function MakeListOfRestore2(ByVal Generation As String, ByVal SelectedName As String, ByVal IsTemporaryFolder As Boolean, ByVal FolderTo As String,
                                        ByVal ListViewTmp As ListView,
                                        ByRef lstRestore As List(Of String),
                                        ByRef cntF As Long,
                                        ByRef cntD As Long,
                                        Optional ByRef isMailer As Boolean = False,
                                        Optional ByRef isMsEdge As Boolean = False) As enmRetMakeList

        Dim dlg As New ProgressDialog
        dlg.SetLoop = True
        Try
            ' Cancel and errors clear this list. The ByRef flags isMailer and isMsEdge are only
            ' ever set to True here and never reset, so their starting values come from the
            ' caller.
            lstRestore.Clear()

            dlg.Title = "リストア一覧の作成中..."
            dlg.Show(Me)
            dlg.TopMost = True

            For Each itm As ListViewItem In ListViewTmp.Items
                If dlg.Canceled = True Then
                    lstRestore.Clear()
                    Return enmRetMakeList.CANCEL
                End If
                '-- 選択
                If itm.Checked = False Then
                    Continue For
                End If
                Select Case SelectedName
                    Case CommonFunc.enmBackupKind.OtherDrive.ToString
                        ' For OtherDrive rows, the row text is the original path. GetDriveKind
                        ' decides whether its backup lives under the Network or the Other folder.
                        Dim enmType As CommonFunc.enmRX77SourceType = GetDriveKind(itm.Text)
                        ' Path.Combine of a base ending in "\" with the generation gives
                        ' "base\gen" with no trailing separator. That is why FileName below starts
                        ' with "\".
                        Dim SigTarget As String = Path.Combine(GetTargetBase(enmType, cmbSelBackupSet.SelectedItem.ToString, _isStandAlone), GetGenerationString)

                        Dim FileName As String = ""

                        '-- リストア先フォルダ
                        If IsTemporaryFolder = False Then
                            ' FolderTo is ByVal, but overwriting it here carries over to later
                            ' rows in this same call, including mailer/browser rows that build
                            ' FolderToFav from it.
                            FolderTo = itm.Text
                        End If

                        FileName = itm.Text
                        Select Case enmType
                            Case CommonFunc.enmRX77SourceType.Other
                                ' A drive path loses its colon and gains a leading "\". For
                                ' example, "C:\Docs" becomes "\C\Docs", so the source is
                                ' "base\gen\C\Docs". Text shorter than two characters throws here,
                                ' giving NG.
                                If FileName.Substring(1, 1) = ":" Then  'SubString  0開始 1開始 1字Byte目を切り出し
                                    FileName = FileName.Replace(":", "")
                                End If
                                FileName = "\" & FileName

                            Case CommonFunc.enmRX77SourceType.Network
                                ' Replace removes every doubled backslash, not just the leading
                                ' pair. For example, "\\host\share" becomes "\host\share".
                                If FileName.StartsWith("\\") = True Then
                                    FileName = FileName.Replace("\\", "\")
                                End If

                        End Select

                        ' The same path is passed as both source arguments. Only a CANCEL result
                        ' stops the loop, and any other result moves on to the next row.
                        If AddRestoreList(enmType,
                                            SigTarget,
                                            IsTemporaryFolder,
                                            SigTarget & FileName,
                                            SigTarget & FileName,
                                            FolderTo,
                                            lstRestore,
                                            dlg,
                                            cntF,
                                            cntD,
                                            True,
                                            False) = enmRetMakeList.CANCEL Then
                            Return enmRetMakeList.CANCEL

                        End If

                    Case CommonFunc.enmBackupKind.MediaMyDoc.ToString,
                         CommonFunc.enmBackupKind.Zenlogic.ToString,
                         CommonFunc.enmBackupKind.Desktop.ToString,
                         CommonFunc.enmBackupKind.SMARTsync.ToString,
                         CommonFunc.enmBackupKind.a360line.ToString,
                         CommonFunc.enmBackupKind.ZenlogicMy.ToString
                        ' Fixed kinds are not handled by this builder. The first checked row of
                        ' such a node ends the call with NG.
                        Return enmRetMakeList.NG

                    Case "SF"
                        ' シークレットフォルダーの行は、Tagがそのフォルダ。SFのコピーは検索画面と同じく常に一時フォルダへ
                        Dim SigTarget As String = Path.Combine(GetTargetBase(CommonFunc.enmRX77SourceType.StickyFold, cmbSelBackupSet.SelectedItem.ToString, _isStandAlone), Generation)
                        ' Secret-folder rows use the Generation argument rather than
                        ' GetGenerationString. They always pass True for the temporary-folder
                        ' flag, and they pass the row's Tag as the source folder.
                        If AddRestoreList(CommonFunc.enmRX77SourceType.StickyFold, SigTarget, True, SigTarget, itm.Tag.ToString, FolderTo, lstRestore, dlg, cntF, cntD, False, True) = enmRetMakeList.CANCEL Then
                            Return enmRetMakeList.CANCEL
                        End If

                    Case Else

                        ' The Tag names the mailer or browser. GetMailerBrowerName turns it into
                        ' the subfolder under FolderTo used as the default destination.
                        Dim enmType As CommonFunc.enmRX77SourceType = ChgRx77SourceType(itm.Tag.ToString)
                        Dim SigTarget As String = Path.Combine(GetTargetBase(enmType, cmbSelBackupSet.SelectedItem.ToString, _isStandAlone), Generation)

                        '-- リストア先フォルダ
                        Dim FolderToFav As String = Path.Combine(FolderTo, CommonFunc.GetMailerBrowerName(itm.Tag.ToString, 0))

                        Select Case enmType
                            Case CommonFunc.enmRX77SourceType.IEFavorites,
                                 CommonFunc.enmRX77SourceType.Chrome,
                                 CommonFunc.enmRX77SourceType.MicrosoftEdge

                                ' Favorites are redirected to the real profile locations only when
                                ' restoring in place. With a temporary folder, they stay under
                                ' FolderTo.
                                If IsTemporaryFolder = False Then
                                    '-- お気に入り
                                    Select Case enmType
                                        Case CommonFunc.enmRX77SourceType.IEFavorites
                                            ' The destination is the parent of the Favorites
                                            ' special folder, not the Favorites folder itself.
                                            FolderToFav = Path.GetDirectoryName(Environment.GetFolderPath(Environment.SpecialFolder.Favorites))
                                        Case CommonFunc.enmRX77SourceType.Chrome
                                            FolderToFav = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\" & FIX_CHROME
                                        Case CommonFunc.enmRX77SourceType.MicrosoftEdge
                                            FolderToFav = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\" & FIX_EDGE
                                            ' Reports to the caller, through the ByRef flag, that
                                            ' an Edge restore into the live profile was listed.
                                            isMsEdge = True
                                    End Select
                                End If
                                '-- お気に入り

                                If enmType = CommonFunc.enmRX77SourceType.Chrome Then
                                    ' Chrome backups keep an app-data subpath, so the source is
                                    ' extended whether or not a temporary folder is used.
                                    SigTarget = SigTarget & "\" & FIX_APPDATA & "\" & FIX_CHROME

                                End If

                                If AddRestoreList(enmType,
                                                    SigTarget,
                                                    IsTemporaryFolder,
                                                    SigTarget,
                                                    SigTarget,
                                                    FolderToFav,
                                                    lstRestore,
                                                    dlg,
                                                    cntF,
                                                    cntD,
                                                    True,
                                                    False) = enmRetMakeList.CANCEL Then
                                    Return enmRetMakeList.CANCEL
                                End If

                            Case Else
                                ' Other mailers are expanded file by file only into a temporary
                                ' folder.
                                If IsTemporaryFolder = True Then

                                    If AddRestoreList(enmType,
                                                        SigTarget,
                                                        IsTemporaryFolder,
                                                        SigTarget,
                                                        SigTarget,
                                                        FolderToFav,
                                                        lstRestore,
                                                        dlg,
                                                        cntF,
                                                        cntD,
                                                        True,
                                                        False) = enmRetMakeList.CANCEL Then
                                        Return enmRetMakeList.CANCEL
                                    End If

                                Else
                                    ' This uses GetGenerationString, not the Generation argument,
                                    ' to locate the mailer's backup folder.
                                    Dim GenerationFolder = Path.Combine(GetTargetBase(enmType, cmbSelBackupSet.SelectedItem.ToString, _isStandAlone), GetGenerationString)

                                    ' Adds one folder entry in the form "type|kind|path||0", with
                                    ' an empty fourth field and a trailing 0. It counts as a
                                    ' single folder, and isMailer signals that a mailer was listed
                                    ' this way.
                                    lstRestore.Add(enmType.ToString & "|" & CommonFunc.enmBackupInkds.Folder & "|" & GenerationFolder & "||0")
                                    cntD += 1
                                    dlg.CountUp()
                                    dlg.Message = "リストアリスト作成中... " & dlg.Total.ToString
                                    isMailer = True
                                End If
                        End Select

                End Select
            Next

            ' OK is returned even when no row was checked, leaving lstRestore empty.
            Return enmRetMakeList.OK

        Catch ex As Exception
            ' Errors return NG without clearing lstRestore, so the caller may still see entries
            ' added before the failure.
            Return enmRetMakeList.NG

        Finally
            If dlg IsNot Nothing Then dlg.Close()

        End Try

    End Function

#End Region

End Class
