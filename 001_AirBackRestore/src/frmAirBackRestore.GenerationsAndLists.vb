' Builds the path lists that the form's restore and delete steps work from, and keeps the form's
' backup-generation controls in step with the generation folders on disk. MakeListOfRestore1 turns
' the checked items of a list view into "type|kind|from|to|flag|flag" entries, handing folders to
' AddRestoreList and resolving single files itself. SetBackupGeneration and ResetControlGeneration
' set lblMin, lblMax, lblGeneration and the four navigation buttons; GetGenerationString later
' reads lblGeneration back as a two-digit generation folder name. MakeListOfDelete and
' MakeDeleteItem walk a folder tree into a delete list. All listing methods share one
' ProgressDialog for counting and cancellation.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Text
Imports CommonVB.CommonFunc
Imports AccessLog.AccessLog
Imports ReadWriteXML.ReadWriteConfigXML
Imports System.Windows.Forms

Partial Public Class frmAirBackRestore
    Inherits System.Windows.Forms.Form

    Private Function MakeListOfRestore1(ByVal SelectedName As String,
                                        ByVal IsTemporaryFolder As Boolean,
                                        ByVal FolderFrom As String,
                                        ByVal FolderTo As String,
                                        ByVal FolderLblHit As String,
                                        ByVal ListViewTmp As ListView,
                                        ByRef lstRestore As List(Of String),
                                        ByRef cntF As Long,
                                        ByRef cntD As Long,
                                        Optional ByVal eRX77SourceTypeFolder As enmRX77SourceType = enmRX77SourceType.Invalid) As enmRetMakeList
        ' Set by the Select Case below; when no branch assigns it, it keeps the enum's default
        ' value.
        Dim eRX77SourceType As enmRX77SourceType
        ' Reused for every file to receive the original file name read by RX77GetOriginalFileName.
        Dim sbuf As New System.Text.StringBuilder("", 512)
        Dim pd As New ProgressDialog()

        pd.SetLoop = True
        Try
            ' 戻り値初期化
            lstRestore.Clear()

            ' Restore 変換
            dim myBaseDir as String = ""
            dim myKindDir as String = ""
            Dim bIsSF As Boolean = False
            dim targetFixed as String
            Dim isOriginalFileName As Boolean

            ' Maps the selected kind name to its source type and to myBaseDir, the local folder
            ' that restored files go under; myBaseDir stays "" for 選択フォルダ.
            Select Case SelectedName
                Case enmBackupKind.デスクトップ.ToString()
                    eRX77SourceType = enmRX77SourceType.デスクトップ
                    myBaseDir = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
                    myKindDir = Path.GetFileName(myBaseDir)
                Case enmBackupKind.文書.ToString()
                    eRX77SourceType = enmRX77SourceType.文書
                    myBaseDir = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                    myKindDir = BackupKind(enmBackupKind.文書)
                Case enmBackupKind.音楽.ToString()
                    eRX77SourceType = enmRX77SourceType.音楽
                    myBaseDir = Environment.GetFolderPath(Environment.SpecialFolder.MyMusic)
                    myKindDir = BackupKind(enmBackupKind.音楽)
                Case enmBackupKind.画像.ToString()
                    eRX77SourceType = enmRX77SourceType.写真
                    myBaseDir = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
                    myKindDir = BackupKind(enmBackupKind.画像)
                Case enmBackupKind.動画.ToString()
                    eRX77SourceType = enmRX77SourceType.動画
                    ' Videos are taken as a "videos" folder beside the desktop folder in the user
                    ' profile, not from a special-folder constant.
                    myBaseDir = Path.Combine(Path.GetDirectoryName(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)), "videos")
                    myKindDir = BackupKind(enmBackupKind.動画)
                Case enmBackupKind.その他.ToString()
                    eRX77SourceType = enmRX77SourceType.その他
                    myBaseDir = ""
                    myKindDir = ""
                    ' This kind has no base folder. Its entries carry the secret-folder flag (isSF)
                    ' through the last field.
                    bIsSF = True
                Case enmBackupKind.選択フォルダ.ToString()
                    ' With no type passed in, the backup path itself decides: FolderFrom
                    ' containing "\FIX_DIR(0)\" means a selected local folder, "\FIX_DIR(1)\"
                    ' means a network folder, and anything else leaves the default.
                    If eRX77SourceTypeFolder = enmRX77SourceType.Invalid Then
                        If InStr(FolderFrom, "\" & FIX_DIR(0) & "\") > 0 Then
                            eRX77SourceType = enmRX77SourceType.選択フォルダ
                        Else
                            If InStr(FolderFrom, "\" & FIX_DIR(1) & "\") > 0 Then eRX77SourceType = enmRX77SourceType.ネットワーク
                        End If
                    Else
                        eRX77SourceType = eRX77SourceTypeFolder
                    End If
                ' Execution continues after the message with the default source type.
                Case Else
                    MsgBox("Logical error occurred")
            End Select

            ' Generation root, e.g. the kind's backup base plus "00" for the latest generation or
            ' "02" for two back. This throws when no backup set is selected, and the Catch turns
            ' that into NG.
            targetFixed = Path.Combine(GetTargetBase(eRX77SourceType, cmbSelBackupSet.SelectedItem.ToString(), _isStandAlone), GetGenerationString())

            '   リストア対象フォルダ作成開始
            pd.Title = "リストア一覧の作成中..."
            pd.Show(Me)
            pd.TopMost = True

            ' Only checked items are listed. Cancelling before an item clears the list, but a
            ' CANCEL from AddRestoreList returns with the list left as it was.
            For Each lstItem As ListViewItem In ListViewTmp.Items
                If pd.Canceled = True Then
                    lstRestore.Clear()
                    Return enmRetMakeList.CANCEL
                End If

                If lstItem.Checked = False Then Continue For

                isOriginalFileName = False

                '   リストアするファイル情報セット
                Dim wpFrom As String = ""
                '   TOフォルダにパス連結したフォルダ
                Dim wpTo As String = ""

                wpFrom = Path.Combine(FolderFrom, lstItem.Text)

                ' A folder item is expanded by AddRestoreList from wStartPathDE into wToRestore. A
                ' file item is resolved here and counted in cntF only.
                If Directory.Exists(AddFolderSlash(wpFrom)) = True Then
                    Dim wToRestore As String = ""
                    Dim wStartPathDE As String = ""

                    ' A temporary-folder restore sends everything straight to FolderTo and skips
                    ' the mapping back to the original location.
                    If IsTemporaryFolder = True Then
                        wToRestore = FolderTo
                        wStartPathDE = FolderFrom
                    Else
                        Select Case eRX77SourceType
                            Case enmRX77SourceType.ネットワーク
                                ' E.g. targetFixed "B\00" and FolderFrom "B\00\srv\share" give
                                ' "\\srv\share", a UNC path; the start path becomes
                                ' "B\00\srv\share" after "\\" is collapsed.
                                wToRestore = "\" & FolderFrom.Replace(targetFixed, "")
                                wStartPathDE = targetFixed & wToRestore.Replace("\\", "\")
                            Case enmRX77SourceType.選択フォルダ
                                wToRestore = FolderLblHit
                                ' The drive colon is dropped to find the stored copy: FolderLblHit
                                ' "C:\Data" gives "B\00\C\Data".
                                wStartPathDE = Path.Combine(targetFixed, wToRestore.Replace(":", ""))
                            Case Else
                                ' Strips the generation root from the item's full path, e.g.
                                ' "B\00\Work" leaves "\Work". The leading separator is removed
                                ' next, because Path.Combine would otherwise return the rooted
                                ' "\Work" and ignore myBaseDir.
                                Dim wStr = Path.GetFullPath(wpFrom).Replace(Path.GetFullPath(targetFixed), "")
                                If wStr.StartsWith("\") OrElse wStr.StartsWith(Path.DirectorySeparatorChar) Then wStr = wStr.Remove(0, 1)
                                wToRestore = Path.Combine(myBaseDir, wStr)
                                wStartPathDE = wpFrom
                        End Select
                    End If

                    '   フォルダの場合、リストア対象フォルダ検索処理
                    If AddRestoreList(eRX77SourceType, targetFixed, IsTemporaryFolder, wStartPathDE, wpFrom, wToRestore, lstRestore, pd, cntF, cntD, False, bIsSF) = enmRetMakeList.CANCEL Then
                        Return enmRetMakeList.CANCEL
                    End If
                Else
                    ' ファイルの場合
                    If IsTemporaryFolder = True Then
                        ' File items in a temporary restore keep FolderTo as their target folder.
                        wpTo = FolderTo
                    Else
                        Select Case eRX77SourceType
                            Case enmRX77SourceType.ネットワーク
                                wpTo = "\" & FolderFrom.Replace(targetFixed, "")
                            Case enmRX77SourceType.選択フォルダ
                                wpTo = FolderLblHit
                                ' Overwrites the FolderLblHit value just set. With myBaseDir ""
                                ' this gives e.g. "\C\Data", which the two checks below turn into
                                ' "C:\Data"; a result shorter than two characters makes Substring
                                ' throw, ending in NG.
                                wpTo = Path.Combine(myBaseDir, FolderFrom.Replace(targetFixed, ""))
                                '	先頭の１文字をチェック
                                If wpTo.Substring(0, 1) = "\" Then
                                    ' 先頭が\ ならば文字削除
                                    wpTo = wpTo.Remove(0, 1)
                                End If
                                '	２文字目をチェック
                                If wpTo.Substring(1, 1) = "\" Then
                                    '	２文字目が\ ならば文字を挿入
                                    wpTo = wpTo.Insert(1, ":")
                                End If
                            Case Else
                                ' Same mapping as for folders, but from FolderFrom, because the
                                ' file name is appended afterwards.
                                Dim wStr = Path.GetFullPath(FolderFrom).Replace(Path.GetFullPath(targetFixed), "")
                                If wStr.StartsWith("\") OrElse wStr.StartsWith(Path.DirectorySeparatorChar) Then wStr = wStr.Remove(0, 1)
                                wpTo = Path.Combine(myBaseDir, wStr)
                        End Select
                    End If
                    '   オリジナルファイル名が記載されていれば取得する
                    If File.Exists(wpFrom) = True Then
                        ' When the stored file records its original name, that name replaces the
                        ' list text as the destination file name, and the entry's fourth field is
                        ' flagged "1".
                        If RX77GetOriginalFileName(wpFrom, sbuf) = True Then
                            wpTo = Path.Combine(wpTo, sbuf.ToString)
                            isOriginalFileName = True
                        Else
                            wpTo = Path.Combine(wpTo, lstItem.Text)
                        End If
                    Else
                        ' When the item text is not an existing file, the item's Tag is tried as
                        ' the stored file name. If that also fails, wpTo stays a folder path and
                        ' wpFrom keeps the text-based path.
                        If File.Exists(Path.Combine(FolderFrom, lstItem.Tag.ToString())) = True Then
                            wpFrom = Path.Combine(FolderFrom, lstItem.Tag.ToString())
                            If RX77GetOriginalFileName(wpFrom, sbuf) = True Then
                                wpTo = Path.Combine(wpTo, sbuf.ToString)
                                isOriginalFileName = True
                            Else
                                wpTo = Path.Combine(wpTo, lstItem.Tag.ToString())
                            End If
                        End If
                    End If

                    ' Each entry has the form type|kind|from|to|originalNameFlag|sfFlag. The
                    ' flags are "1" or "0".
                    lstRestore.Add(eRX77SourceType.ToString & "|" & enmRX77SourceKind.ファイル & "|" & wpFrom & "|" & wpTo & "|" &
                                   (IIf(isOriginalFileName = True, "1", "0")).ToString() & "|" & (IIf(bIsSF = True, "1", "0")).ToString())
                    ' Only cntF changes here; cntD is left to AddRestoreList for folder items.
                    cntF += 1
                    pd.CountUp()
                    pd.Message = "リストアリスト作成中... " & pd.Total.ToString()
                End If
            Next

            ' Any exception returns NG, and entries added before it stay in lstRestore.
            Return enmRetMakeList.OK
        Catch ex As Exception
            Return enmRetMakeList.NG
        Finally
            sbuf = Nothing
            ' The progress dialog is closed on every exit, including cancel and error.
            If Not pd Is Nothing Then pd.Close()
        End Try
    End Function

    ''' <summary>
    ''' Returns the index of the first 選択フォルダ setting in the first settings set whose BackupObject
    ''' equals FindStr, or -1 when none matches or an exception occurs; entries before index 5 are
    ''' never examined.
    ''' </summary>
    Private Function GetFolderSettingIndex(ByVal FindStr As String) As Integer
        Try
            Dim idx = 0

            ' An empty argument falls back to the folder shown in lblHit.
            If FindStr = "" Then FindStr = lblHit.Text
            For idx = 5 To _SettingsSeparate(0).tSetting.Count - 1
                If _SettingsSeparate(0).tSetting(idx).BackupKind = enmBackupKind.選択フォルダ Then
                    If _SettingsSeparate(0).tSetting(idx).BackupObject = FindStr Then Return idx
                End If
            Next

            Return -1
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Converts the generation label to its folder name: "最新" gives "00", and "3世代前" becomes "3"
    ''' and then "03". Text that is not numeric after the strip makes CInt throw to the caller.
    ''' </summary>
    Private Function GetGenerationString() As String
        If lblGeneration.Text = "最新" Then
            Return "00"
        Else
            Dim fromStr = lblGeneration.Text.Replace("世代前", "")
            Return (CInt(fromStr)).ToString("00")
        End If
    End Function
    ''' <summary>
    ''' Puts the generation controls in the no-generation state: both bounds -1, counter 0, latest
    ''' selected, all four navigation buttons off.
    ''' </summary>
    Private Sub ResetControlGeneration()
        lblMin.Text = "-1"
        lblCntGen.Text = "0"
        lblMax.Text = "-1"
        lblGeneration.Text = "最新"

        btnPanel4Rev.Enabled = False
        btnPanel4Prev.Enabled = False
        btnPanel4Next.Enabled = False
        btnPanel4For.Enabled = False
    End Sub

    ''' <summary>
    ''' Scans generation folders from 99 down to 00 and records the newest one found in lblMax, with
    ''' lblMin set to 0. It is used for one backup base when selectedKind is at least 0, or across
    ''' every matching setting of the given kind otherwise.
    ''' </summary>
    Private Function SetBackupGeneration(ByVal selectedKind As Integer, ByVal backupBase As String, Optional ByVal kind As String = "") As Boolean
        Try
            Dim idx = 99

            If selectedKind >= 0 Then
                Do
                    ' The first existing folder on the way down is the newest generation, e.g.
                    ' folders 00, 01 and 02 stop the scan at 2, so lblMax becomes "2" and Next and
                    ' For are enabled.
                    If Directory.Exists(Path.Combine(backupBase, idx.ToString("00"))) = True Then
                        '   バックアップ対象のフォルダーが存在する場合
                        lblMin.Text = "0"
                        lblMax.Text = idx.ToString()
                        ' When only "00" exists the buttons keep their previous state, and when no
                        ' folder exists the labels are left unchanged too.
                        If idx > 0 Then
                            btnPanel4Prev.Enabled = False
                            btnPanel4Rev.Enabled = False
                            btnPanel4Next.Enabled = False
                            btnPanel4For.Enabled = False

                            If idx >= 1 Then
                                btnPanel4Next.Enabled = True
                                btnPanel4For.Enabled = True
                            End If
                        End If
                        Exit Do
                    End If
                    idx -= 1
                Loop Until idx < 0
            Else
                ' iIndex0 collects the highest generation over all matching settings; iIndex1
                ' takes it after the loop.
                Dim iIndex0 As Integer = -1
                Dim iIndex1 As Integer = -1
                Dim eRX77SourceType As enmRX77SourceType = enmRX77SourceType.Invalid

                ' 一度も実行されていないプロファイルを選択した場合
                Select Case kind
                    Case "メール"
                        For idx0 = 0 To _SettingsSeparate(0).tSetting.Count - 1
                            If _SettingsSeparate(0).tSetting(idx0).BackupKind = enmBackupKind.メールAirWord _
                                    Or _SettingsSeparate(0).tSetting(idx0).BackupKind = enmBackupKind.メールRemo _
                                    Or _SettingsSeparate(0).tSetting(idx0).BackupKind = enmBackupKind.メールRichInfo _
                                    Or _SettingsSeparate(0).tSetting(idx0).BackupKind = enmBackupKind.メールShunkan _
                                    Or _SettingsSeparate(0).tSetting(idx0).BackupKind = enmBackupKind.メールMoconavi _
                                    Or _SettingsSeparate(0).tSetting(idx0).BackupKind = enmBackupKind.メールGrape Then
                                ' backupBase is overwritten for each mail setting, so the argument
                                ' passed in is not used in this branch.
                                backupBase = GetTargetBase(GetRx77SourceTypeMailorBrowser(_SettingsSeparate(0).tSetting(idx0).BackupKind.ToString()),
                                                            cmbSelBackupSet.SelectedItem.ToString(), _isStandAlone)
                                ' Each setting gets its own downward scan, and iIndex0 only ever
                                ' grows, so the largest generation across mail kinds wins.
                                idx = 99
                                Do
                                    If Directory.Exists(Path.Combine(backupBase, idx.ToString("00"))) = True Then
                                        '   バックアップ対象のフォルダーが存在する場合
                                        If idx > iIndex0 Then iIndex0 = idx
                                        Exit Do
                                    End If
                                    idx -= 1
                                Loop Until idx < 0
                            End If
                        Next

                    Case "インターネット"
                        For idx0 = 0 To _SettingsSeparate(0).tSetting.Count - 1
                            If _SettingsSeparate(0).tSetting(idx0).BackupKind = enmBackupKind.インターネットIE _
                                    Or _SettingsSeparate(0).tSetting(idx0).BackupKind = enmBackupKind.インターネットChrome _
                                    Or _SettingsSeparate(0).tSetting(idx0).BackupKind = enmBackupKind.インターネットFF Then
                                backupBase = GetTargetBase(GetRx77SourceTypeMailorBrowser(_SettingsSeparate(0).tSetting(idx0).BackupKind.ToString()),
                                                           cmbSelBackupSet.SelectedItem.ToString(), _isStandAlone)

                                idx = 99
                                Do
                                    If Directory.Exists(Path.Combine(backupBase, idx.ToString("00"))) = True Then
                                        '   バックアップ対象のフォルダーが存在する場合
                                        If idx > iIndex0 Then iIndex0 = idx
                                        Exit Do
                                    End If
                                    idx -= 1
                                Loop Until idx < 0
                            End If
                        Next

                    ' Each selected-folder setting is scanned under the network base or the local
                    ' selected-folder base, depending on its path.
                    Case "任意のフォルダ"
                        For idx0 = 0 To _SettingsSeparate(0).tSetting.Count - 1
                            If _SettingsSeparate(0).tSetting(idx0).BackupKind = enmBackupKind.選択フォルダ Then
                                '   注）頭が２つの\記号で始まっていればネットワークのフォルダと考える
                                If _SettingsSeparate(0).tSetting(idx0).BackupObject.StartsWith("\\") = True Then
                                    '   ネットワークフォルダ検索処理
                                    backupBase = GetTargetBase(enmRX77SourceType.ネットワーク, cmbSelBackupSet.SelectedItem.ToString(), _isStandAlone)
                                Else
                                    '   選択フォルダ検索処理
                                    backupBase = GetTargetBase(enmRX77SourceType.選択フォルダ, cmbSelBackupSet.SelectedItem.ToString(), _isStandAlone)
                                End If
                                idx = 99
                                Do
                                    If Directory.Exists(Path.Combine(backupBase, idx.ToString("00"))) = True Then
                                        '   バックアップ対象のフォルダーが存在する場合
                                        If idx > iIndex0 Then iIndex0 = idx
                                        Exit Do
                                    End If
                                    idx -= 1
                                Loop Until idx < 0
                            End If
                        Next
                End Select

                If iIndex0 > iIndex1 Then iIndex1 = iIndex0

                ' When nothing was found, the controls keep whatever state they had before the
                ' call.
                If iIndex1 >= 0 Then
                    lblMin.Text = "0"
                    lblMax.Text = iIndex1.ToString()
                    btnPanel4Prev.Enabled = False
                    btnPanel4Rev.Enabled = False
                    btnPanel4Next.Enabled = False
                    btnPanel4For.Enabled = False
                    If iIndex1 >= 1 Then
                        btnPanel4Next.Enabled = True
                        btnPanel4For.Enabled = True
                    End If
                End If
            End If

        Catch ex As Exception
            ' Errors are reported with the class and method name, and the controls stay as far as
            ' they had been set.
            MessageBox.Show(Me, _
                            System.Reflection.MethodBase.GetCurrentMethod.ReflectedType.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name & vbCrLf & _
                            ex.Message, "AirBack エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Lists everything under pathDel and then pathDel itself, so processing the list in order
    ''' empties each folder before it is reached. Entries are "|kind|path" with an empty first
    ''' field.
    ''' </summary>
    Private Function MakeListOfDelete(ByVal pathDel As String, _
                                      ByRef lstDelete As List(Of String), _
                                      ByVal pd As ProgressDialog, _
                                      ByVal frmOwner As Form, _
                                      ByRef cntF As Long, _
                                      ByRef cntD As Long) As enmRetMakeList
        Try
            Dim retMke As enmRetMakeList
            '   削除対象フォルダ検索処理
            retMke = MakeDeleteItem(pathDel, pd, lstDelete, cntF, cntD)
            ' On CANCEL or NG, pathDel itself is not added and the partial list is kept.
            If retMke = enmRetMakeList.CANCEL Then
                '       Cancel
                Return enmRetMakeList.CANCEL
            End If
            If retMke = enmRetMakeList.NG Then
                '       エラー
                Return enmRetMakeList.NG
            End If

            '   フォルダをリストに追加
            lstDelete.Add("|" & enmRX77SourceKind.フォルダ & "|" & pathDel)
            ' The root folder is counted in cntD and in the progress total like any subfolder.
            cntD += 1
            pd.CountUp()
            pd.Message = "削除リスト作成中... " & pd.Total.ToString()

            Return enmRetMakeList.OK

        Catch ex As Exception
            Return enmRetMakeList.NG
        End Try
    End Function
    ''' <summary>
    ''' Recursively appends files first and then each subfolder after its own contents, giving a
    ''' children-before-parent order. E.g. A\x.txt and A\B\y.txt produce A\x.txt, A\B\y.txt, A\B.
    ''' </summary>
    Private Function MakeDeleteItem(ByVal pathRoot As String, _
                                         ByVal pd As ProgressDialog, _
                                         ByRef lstDelete As List(Of String), _
                                         ByRef cntF As Long, _
                                         ByRef cntD As Long) As enmRetMakeList

        Try
            '   前処理 フォルダ内容の確認と表示
            Dim di As New System.IO.DirectoryInfo(AddFolderSlash(pathRoot))

            ' Cancellation is checked before every file and every subfolder, so a cancel stops the
            ' walk at the next entry.
            For Each file As System.IO.FileInfo In di.GetFiles()
                If pd.Canceled = True Then
                    Return enmRetMakeList.CANCEL
                End If
                lstDelete.Add("|" & enmRX77SourceKind.ファイル & "|" & file.FullName)
                cntF += 1
                pd.CountUp()
                pd.Message = "削除リスト作成中... " & pd.Total.ToString()
            Next

            For Each dir As System.IO.DirectoryInfo In di.GetDirectories()
                If pd.Canceled = True Then
                    Return enmRetMakeList.CANCEL
                End If
                '   再帰呼び出し(自身を呼び出し)
                Dim retSub As enmRetMakeList = MakeDeleteItem(dir.FullName, pd, lstDelete, cntF, cntD)
                ' A CANCEL or NG from any depth is passed straight up without adding the current
                ' subfolder.
                If retSub <> enmRetMakeList.OK Then
                    Return retSub
                End If
                '   フォルダをリストに追加
                lstDelete.Add("|" & enmRX77SourceKind.フォルダ & "|" & dir.FullName)
                cntD += 1
                pd.CountUp()
                pd.Message = "削除リスト作成中... " & pd.Total.ToString()
            Next

            Return enmRetMakeList.OK

        Catch ex As Exception
            ' Errors such as access denied on GetFiles end listing at this level with NG, which
            ' nested calls pass on to their caller.
            Return enmRetMakeList.NG
        End Try
    End Function

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Only components created by the designer are disposed, and only on explicit disposal.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally so the base form is disposed even if components.Dispose throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
