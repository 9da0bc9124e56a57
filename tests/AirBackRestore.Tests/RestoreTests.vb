''' <summary>
''' リストアと削除 (メイン画面)。PC モードで frmStartup と同じ大域変数を置いてメイン画面を開き、ボタンを押す。
''' 出たダイアログはタイマーが順に答え、その文言を記録する。バックアップは暗号化・圧縮あり (パスフレーズ secret)。
''' </summary>
Public Class RestoreTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets a new GUID-named folder under the temp path that holds every file it touches.
    ''' xUnit builds a fresh instance per test, so no two tests share this tree, and Dispose deletes
    ''' it.
    ''' </summary>
    Private ReadOnly root As String = Path.Combine(Path.GetTempPath(), "ABR_" & Guid.NewGuid.ToString("N"))
    ''' <summary>
    ''' Saved as BackupToFolder in the settings file; the backup set the screens read lies below it
    ''' as RI\&lt;user name&gt;.
    ''' </summary>
    Private ReadOnly dest As String = Path.Combine(root, "E")
    ''' <summary>バックアップセット: &lt;BackupToFolder&gt;\RI\&lt;ユーザー&gt;</summary>
    Private ReadOnly bset As String = Path.Combine(dest, "RI", Environment.UserName)
    ''' <summary>任意のフォルダの元の場所</summary>
    Private ReadOnly orig As String = Path.Combine(root, "orig", "work")
    ''' <summary>
    ''' Target for restores to a chosen folder; it is not created here, so a test that needs it to
    ''' exist beforehand creates it itself.
    ''' </summary>
    Private ReadOnly outDir As String = Path.Combine(root, "out")
    ''' <summary>
    ''' Set by Open and disposed in Dispose; it stays Nothing in tests that call the restore code
    ''' directly.
    ''' </summary>
    Private main As frmAirBackRestore
    ''' <summary>Act の設定の暗号化</summary>
    Private isEncryption As Boolean

    ''' <summary>
    ''' Saves a settings file into root\set with one backup destination (encrypted, compressed,
    ''' passphrase "secret") and seven backup kinds. It then sets the module-level paths, access log
    ''' and key list that the main screen reads when it opens.
    ''' </summary>
    Public Sub New()
        Dim setPath As String = Path.Combine(root, "set")
        Directory.CreateDirectory(setPath)
        Dim sm As New ReadWriteConfigXML.clsSettingMain
        sm.tSeparateFile.Add(New ReadWriteConfigXML.clsSeparateFile With {.BackupToFolder = dest, .IsEncryption = True, .IsCompress = True, .PassPhrase = "secret"})
        Dim ss As New ReadWriteConfigXML.clsSeparateSettings
        ' 0～4 はデスクトップ～ビデオ (Desktop = 7 ～ Video = 11)、5 から Thunderbird と任意のフォルダ
        ss.tSetting.AddRange(Enumerable.Range(7, 5).Select(Function(k) New ReadWriteConfigXML.clsSetting With {.BackupKind = CType(k, CommonVB.CommonFunc.enmBackupKind)}))
        ' Index 5 is the mail setting; its backup object "TB" is the folder name used under the
        ' backup set in the mail tests.
        ss.tSetting.Add(New ReadWriteConfigXML.clsSetting With {.BackupKind = CommonVB.CommonFunc.enmBackupKind.SendBox, .BackupObject = "TB"})
        ' Index 6 is the arbitrary folder, recorded by its full original path, which is also the
        ' text of its row in the list.
        ss.tSetting.Add(New ReadWriteConfigXML.clsSetting With {.BackupKind = CommonVB.CommonFunc.enmBackupKind.選択フォルダ, .BackupObject = orig})
        ' Write must report success, so a failed save stops the test here rather than surfacing
        ' later as unrelated assertion failures.
        Assert.True(New ReadWriteConfigXML(setPath, setPath, ReadWriteConfigXML.enmMode.保存, Nothing).Write(setPath, sm, {ss}, "", False, 0))
        ' frmStartup (PC モード) と同じ
        _SetPath = setPath
        _LogPath = Path.Combine(root, "log")
        _TmpPath = Path.Combine(root, "tmp")
        _TmpFile = Path.Combine(root, "session.log")
        ' Both folders are created before AccessLog is built over the log folder; Status and the
        ' session-log checks read what is written there and at _TmpFile.
        Directory.CreateDirectory(_LogPath)
        Directory.CreateDirectory(_TmpPath)
        _AccessLog = New AccessLog.AccessLog(_LogPath)
        _isStandAlone = False
        ' Passed on to the passphrase dialog, as the first restore test does with
        ' dlgInputPassPhrase.
        _LKey = {"KEY1", "KEY2", "KEY3", "KEY4"}
    End Sub

    ''' <summary>
    ''' main is Nothing when a test never called Open, hence the null-conditional call; the form is
    ''' disposed before the whole temp tree is deleted recursively.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        main?.Dispose()
        Directory.Delete(root, True)
    End Sub

    ''' <summary>stubs/AirBackCommons/README.md の形式: original があれば見出し行、gzip、key があれば XOR</summary>
    Private Shared Sub Backup(file As String, original As String, body As String, Optional key As String = "secret")
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        Dim ms As New MemoryStream
        ' leaveOpen True keeps ms usable after the Using block. Disposing the GZipStream writes
        ' the last block and trailer, so ToArray must come after End Using.
        Using gz As New IO.Compression.GZipStream(ms, IO.Compression.CompressionMode.Compress, True)
            Dim b() As Byte = Text.Encoding.UTF8.GetBytes(body)
            gz.Write(b, 0, b.Length)
        End Using
        Dim data() As Byte = ms.ToArray()
        ' A key of Nothing leaves the gzip data unXORed; the secret folder tests without a key
        ' file build their backups this way.
        If key IsNot Nothing Then
            ' Repeating the key 16 times gives at least 16 bytes for any non-empty key, and only
            ' the first 16 are used in turn. "secret" gives "secretsecretsecr", so byte 17 is
            ' XORed with k(1), the byte of "e".
            Dim k() As Byte = Text.Encoding.UTF8.GetBytes(String.Concat(Enumerable.Repeat(key, 16)))
            For i As Integer = 0 To data.Length - 1
                data(i) = data(i) Xor k(i Mod 16)
            Next
        End If
        ' No header bytes at all when original is Nothing, so the file starts directly with the
        ' XORed gzip data.
        Dim head() As Byte = If(original Is Nothing, {}, Text.Encoding.UTF8.GetBytes("RX77 " & original & vbLf))
        IO.File.WriteAllBytes(file, head.Concat(data).ToArray())
    End Sub

    ''' <summary>メイン画面を開き、ツリーのノード (表示名) を選ぶ</summary>
    Private Sub Open(node As String, ParamArray ticks() As String)
        main = New frmAirBackRestore
        main.Show()
        ' First throws when no top-level node has that display text.
        main.TreeViewRestore.SelectedNode = main.TreeViewRestore.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = node)
        For Each i As ListViewItem In If(main.ListViewRestore1.Visible, main.ListViewRestore1, main.ListViewRestore2).Items
            ' Every row not named in ticks is unchecked, so the checked set is exactly the given
            ' names.
            i.Checked = ticks.Contains(i.Text)
        Next
    End Sub

    ''' <summary>
    ''' Walks the control tree depth-first, yielding each parent before its children, so labels,
    ''' text boxes and buttons nested in panels of a dialog are found.
    ''' </summary>
    Private Shared Iterator Function All(c As Control) As IEnumerable(Of Control)
        For Each x As Control In c.Controls
            Yield x
            For Each y As Control In All(x)
                Yield y
            Next
        Next
    End Function

    ''' <summary>
    ''' act (ボタンを押すなど) を行い、開いたダイアログに answers の順で答える (ボタンの文言、"=文字列" は入力して OK、
    ''' メッセージボックスは DialogResult の名前)。答えが尽きたら Cancel。出たダイアログの文言を返す。
    ''' </summary>
    Private Shared Function Press(act As Action, ParamArray answers() As String) As List(Of String)
        ' Gets one "title: text" entry per answered dialog, in the order the dialogs appeared.
        Dim seen As New List(Of String)
        Dim queue As New Queue(Of String)(answers)
        ' Set between queuing an answer and running it, so a tick that fires before the
        ' BeginInvoke runs does not queue a second answer for the same form.
        Dim busy As Boolean = False
        ' A WinForms timer ticks on the UI thread and keeps ticking inside a modal dialog's
        ' message loop, which lets it answer the dialogs act is blocked on.
        Using t As New Windows.Forms.Timer With {.Interval = 200}
            AddHandler t.Tick,
                Sub()
                    If busy Then Return
                    Dim f As Form
                    Try
                        ' LastOrDefault takes the most recently opened modal form that is still
                        ' visible and has no result yet; the progress dialog is excluded so
                        ' answers go only to prompts.
                        f = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Modal AndAlso x.Visible AndAlso x.DialogResult = DialogResult.None AndAlso x.Name <> "dlgProgress")
                    Catch ex As InvalidOperationException
                        Return
                    End Try
                    If f Is Nothing Then Return
                    busy = True
                    ' The answer runs through BeginInvoke, so the tick handler returns before a
                    ' button click that may open the next dialog.
                    f.BeginInvoke(New Action(
                        Sub()
                            busy = False
                            ' When the answers run out, "Cancel" is used; for ordinary dialogs it
                            ' reaches the Cancel fallback at the end.
                            Dim a As String = If(queue.Count > 0, queue.Dequeue(), "Cancel")
                            Dim r As DialogResult
                            ' A message box appears as a form whose type is named MessageBoxForm;
                            ' its text is held in the private field msgbox_text and is read by
                            ' reflection.
                            If f.GetType.Name = "MessageBoxForm" Then
                                seen.Add(f.Text & ": " & CStr(f.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                                ' The answer is parsed as a DialogResult name, so "OK" gives
                                ' DialogResult.OK; anything else, such as a button caption, gives
                                ' Cancel.
                                f.DialogResult = If([Enum].TryParse(a, r), r, DialogResult.Cancel)
                                Return
                            End If
                            ' Other dialogs are described by their visible controls named lbl...,
                            ' ordered top to bottom and then left to right, joined with spaces.
                            ' This yields "...処理結果: 3 2 3 2 0 0"; a dialog without such labels
                            ' gives its title, a colon and a trailing space.
                            seen.Add(f.Text & ": " & String.Join(" ", All(f).Where(Function(c) c.Name.StartsWith("lbl") AndAlso c.Visible).OrderBy(Function(c) c.Top).ThenBy(Function(c) c.Left).Select(Function(c) c.Text)))
                            ' An answer of "=text" types text into the first TextBox found in the
                            ' walk and then clicks the button captioned OK.
                            If a.StartsWith("=") Then
                                All(f).OfType(Of TextBox).First().Text = a.Substring(1)
                                a = "OK"
                            End If
                            ' 答えのボタンが無い (思わぬ画面) なら閉じる
                            Dim b As Button = All(f).OfType(Of Button).FirstOrDefault(Function(x) x.Text = a)
                            ' An answer with no matching button closes the dialog with Cancel, so
                            ' the test continues and the mismatch shows up in the assertions.
                            If b Is Nothing Then f.DialogResult = DialogResult.Cancel Else b.PerformClick()
                        End Sub))
                End Sub
            t.Start()
            ' act blocks until every dialog it opens is closed. Starting the timer first lets
            ' those dialogs be answered, and the Using block stops the timer before the next
            ' Press.
            act()
        End Using
        ' Any answer left unused means an expected dialog never appeared.
        Assert.Empty(queue)
        Return seen
    End Function

    ''' <summary>リストアの件数ファイル (ログのパスの rt_yyyyMMdd.status)</summary>
    Private Function Status() As String
        Return File.ReadAllText(Path.Combine(_LogPath, "rt_" & Now.ToString("yyyyMMdd") & ".status"))
    End Function

    ''' <summary>RestoreOrDelete.DoAction を設定 (暗号化なし・圧縮あり) で直接呼ぶ</summary>
    Private Function Act(mode As RestoreOrDelete.enmActModeUI, list As String(), cntF As Long, cntD As Long, isFullSF As Boolean, isDelReadOnly As Boolean, ParamArray answers() As String) As List(Of String)
        Using f As New Form
            f.Show()
            Dim sep As New ReadWriteConfigXML.clsSeparateFile With {.BackupToFolder = dest, .IsEncryption = isEncryption, .IsCompress = True, .PassPhrase = "secret"}
            Return Press(Sub() Assert.True(New RestoreOrDelete().DoAction(mode, list.ToList(), f, sep, "", False, False, isFullSF, cntF, cntD, isDelReadOnly)), answers)
        End Using
    End Function

    ''' <summary>フォームの非公開の一覧作成 (MakeListOf...) を呼び、各行の種別・パス (正規化)・フラグを返す</summary>
    Private Function Make(name As String, ParamArray args() As Object) As String()
        GetType(frmAirBackRestore).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(main, args)
        Return CType(args.First(Function(a) TypeOf a Is List(Of String)), List(Of String)).Select(
            Function(l) String.Join("|", l.Split("|"c).Skip(1).Select(Function(x) If(x.Contains("/") OrElse x.Contains("\"), Path.GetFullPath(x).TrimEnd("/"c), x)))).ToArray()
    End Function

    <Fact>
    Public Sub Restore_ToChosenFolder_AfterPassphrase_RestoresLayoutOriginalNamesLogAndStatus()
        Backup(Path.Combine(bset, "MD", "00", "写真", "0001"), "旅行.txt", "trip")
        Backup(Path.Combine(bset, "MD", "00", "写真", "2019", "0002"), "海.txt", "sea")
        Backup(Path.Combine(bset, "MD", "00", "0003"), "report.txt", "new report")
        ' Ticking 写真 and 0003 selects three files and the two folders 写真 and 写真\2019.
        Open("ドキュメント", "写真", "0003")
        ' The restore folder defaults to AirBackリストア\<today> on the desktop.
        Assert.Equal(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), "AirBackリストア\" & Now.ToString("yyyyMMdd")), main.txtRestoreFolderPath.Text)
        main.txtRestoreFolderPath.Text = outDir
        ' ライセンスの一日パスワードは出ない (スタンドインのライセンス関数は無い)
        Assert.Equal("", New dlgInputPassPhrase("secret", "secret", _LKey).GetOneDayPassword())

        ' The answers run in order. "=wrong" types a bad passphrase and clicks OK, and "OK"
        ' dismisses the mismatch notice. "=secret" enters the right passphrase, "OK" accepts the
        ' confirmation and the last "OK" closes the result dialog.
        Dim seen As List(Of String) = Press(AddressOf main.btnDoRestore.PerformClick, "=wrong", "OK", "=secret", "OK", "OK")

        Assert.Equal({"暗号パスワードの入力: ",
                      "AirBack 注意: 暗号パスワードが一致しません。" & vbCrLf & "確認の上、再入力してください。",
                      "暗号パスワードの入力: ",
                      "AirBack 確認: リストアを実行しますか？",
                      "AirBack リストア リストア処理結果: 3 2 3 2 0 0"}, seen)
        ' Each file takes the name from its header and the folder layout from its backup path
        ' below the generation folder 00.
        Assert.Equal("trip", File.ReadAllText(Path.Combine(outDir, "写真", "旅行.txt")))
        Assert.Equal("sea", File.ReadAllText(Path.Combine(outDir, "写真", "2019", "海.txt")))
        Assert.Equal("new report", File.ReadAllText(Path.Combine(outDir, "report.txt")))
        Dim lines() As String = File.ReadAllLines(_TmpFile)
        ' The three files, the two folders and the closing summary line each end in tab, 1, tab,
        ' 0, which makes six.
        Assert.Equal(6, lines.Count(Function(l) l.EndsWith(vbTab & "1" & vbTab & "0")))
        Assert.EndsWith("ファイル成功数:3 ファイル失敗数:0 フォルダ成功数:2 フォルダ失敗数:0" & vbTab & vbTab & "1" & vbTab & "0", lines.Last())
        ' 5 matches the three files plus the two folders, counted alike as in the later LD=1,1 and
        ' MD=1,0 checks.
        Assert.Contains("MD=5,0", Status())
    End Sub

    <Fact>
    Public Sub Restore_ToOriginalPlace_AsksOverwrite_SkipAllKeepsExistingFile()
        ' Trimming a leading "/" from orig keeps Path.Combine from returning orig alone, so the
        ' copy of the original folder sits below the generation folder.
        Dim bk As String = Path.Combine(bset, "LD", "00", orig.TrimStart("/"c))
        Backup(Path.Combine(bk, "0001"), "a.txt", "new a")
        Backup(Path.Combine(bk, "sub", "0002"), "b.txt", "new b")
        Directory.CreateDirectory(orig)
        ' An existing a.txt at the original place brings up the overwrite prompt.
        File.WriteAllText(Path.Combine(orig, "a.txt"), "old a")
        Open("任意のフォルダ", orig)
        ' Switches the target from the chosen folder to the original location.
        main.rdbRestoreSelect1.Checked = True

        ' "すべてスキップ" clicks that button in the overwrite dialog, so a.txt keeps its old content
        ' while b.txt, which did not exist there, is restored.
        Dim seen As List(Of String) = Press(AddressOf main.btnDoRestore.PerformClick, "=secret", "OK", "すべてスキップ", "OK")

        Assert.Equal({"暗号パスワードの入力: ",
                      "AirBack 確認: リストアを実行しますか？",
                      "ファイル上書きの確認: 同じ名前のファイルが既にあります。上書きしますか？ a.txt",
                      "AirBack リストア リストア処理結果: 2 2 1 2 0 0"}, seen)
        Assert.Equal("old a", File.ReadAllText(Path.Combine(orig, "a.txt")))
        Assert.Equal("new b", File.ReadAllText(Path.Combine(orig, "sub", "b.txt")))
        ' 断ったファイルは種別の集計では失敗
        Assert.Contains("LD=3,1", Status())
    End Sub

    <Fact>
    Public Sub Restore_MailClientInPlace_AsksFirst_GoesThroughMailer()
        ' With no header, the file keeps its backup name, Inbox.
        Backup(Path.Combine(bset, "TB", "00", "Mail", "Inbox"), Nothing, "mail")
        Open("メール", "Thunderbird")
        main.rdbRestoreSelect1.Checked = True

        ' After the normal confirmation, a second confirmation about the mail client appears, and
        ' it also gets OK.
        Dim seen As List(Of String) = Press(AddressOf main.btnDoRestore.PerformClick, "=secret", "OK", "OK", "OK")

        Assert.Equal({"暗号パスワードの入力: ",
                      "AirBack 確認: リストアを実行しますか？",
                      "AirBack 確認: リストア対象にメールクライアントが含まれています。" & vbCrLf & "リストアが開始されると途中でキャンセルできません。" & vbCrLf & "リストアを続行しますか？",
                      "AirBack リストア リストア処理結果: 0 1 0 1 0 0"}, seen)
        ' The in-place mail restore writes below _TmpPath.
        Assert.Equal("mail", File.ReadAllText(Path.Combine(_TmpPath, "ThunderBird", "Mail", "Inbox")))
        Assert.Contains("TB=1,0", Status())
    End Sub

    <Fact>
    Public Sub Restore_WarnsWithoutTickOrPath()
        Backup(Path.Combine(bset, "MD", "00", "0003"), "report.txt", "r")
        ' No name is given, so every row is unchecked and this warning comes before any other
        ' dialog.
        Open("ドキュメント")
        Assert.Equal({"AirBack 注意: 選択チェックが入っていません。"}, Press(AddressOf main.btnDoRestore.PerformClick, "OK"))
        main.ListViewRestore1.Items(0).Checked = True
        ' With a row ticked, an empty restore folder gives the second warning instead.
        main.txtRestoreFolderPath.Text = ""
        Assert.Equal({"AirBack 注意: 任意フォルダが指定されていません。"}, Press(AddressOf main.btnDoRestore.PerformClick, "OK"))
    End Sub

    <Fact>
    Public Sub Delete_AfterReadonlyDialog_DeletesTickedAndShowsListAgain()
        Backup(Path.Combine(bset, "MD", "00", "写真", "0001"), "旅行.txt", "trip")
        Backup(Path.Combine(bset, "MD", "00", "写真", "2019", "0002"), "海.txt", "sea")
        Backup(Path.Combine(bset, "MD", "00", "0003"), "report.txt", "r")
        Backup(Path.Combine(bset, "MD", "00", "0004"), "keep.txt", "k")
        ' 0001 is read-only, yet it is deleted once the confirmation is answered with the button
        ' はい.
        File.SetAttributes(Path.Combine(bset, "MD", "00", "写真", "0001"), FileAttributes.ReadOnly)
        Open("ドキュメント", "写真", "0003")

        Dim seen As List(Of String) = Press(AddressOf main.btnDoDelete.PerformClick, "はい", "OK")

        Assert.Equal({"フォルダ/ファイル削除の確認: 選択されたものを削除します。",
                      "AirBack リストア 削除処理結果: 3 2 3 2 0 0"}, seen)
        ' Only the unticked 0004 is left in the generation folder.
        Assert.Equal({"0004"}, Directory.GetFileSystemEntries(Path.Combine(bset, "MD", "00")).Select(AddressOf Path.GetFileName))
        ' The list shown after the deletion matches what is left on disk.
        Assert.Equal({"0004"}, main.ListViewRestore1.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
    End Sub

    <Fact>
    Public Sub Restore_SecretFolderRow_ToChosenFolderWithTheSecretFoldersKey()
        ' 鍵ファイルが無いので警告の後、空の鍵 (XOR なし) で戻る。SF の印が無ければパスフレーズの鍵で壊れる
        Backup(Path.Combine(bset, "SF", "00", "secret1", "0001"), "s.txt", "secret file", Nothing)
        ' This node's rows are in ListViewRestore2, which Open ticks because it is the visible
        ' list.
        Open("シークレットフォルダー", "secret1")
        main.txtRestoreFolderPath.Text = outDir

        ' No passphrase prompt comes for this row; the three answers cover the confirmation, the
        ' missing-key warning and the result.
        Dim seen As List(Of String) = Press(AddressOf main.btnDoRestore.PerformClick, "OK", "OK", "OK")

        Assert.Equal({"AirBack 確認: リストアを実行しますか？",
                      "AirBack 警告: 暗号鍵情報が無いので、リストアできません。",
                      "AirBack リストア リストア処理結果: 1 1 1 1 0 0"}, seen)
        Assert.Equal("secret file", File.ReadAllText(Path.Combine(outDir, "secret1", "s.txt")))
    End Sub

    <Fact>
    Public Sub Delete_SecretFolderRow_RemovesItsFolderWithContents()
        ' secret1 holds a subfolder with a file. Deleting its row removes the whole folder, while
        ' secret2 stays.
        Backup(Path.Combine(bset, "SF", "00", "secret1", "sub", "0001"), "s.txt", "s", Nothing)
        Backup(Path.Combine(bset, "SF", "00", "secret2", "0002"), "t.txt", "t", Nothing)
        Open("シークレットフォルダー", "secret1")

        Dim seen As List(Of String) = Press(AddressOf main.btnDoDelete.PerformClick, "はい", "OK")

        Assert.Equal({"フォルダ/ファイル削除の確認: 選択されたものを削除します。",
                      "AirBack リストア 削除処理結果: 1 2 1 2 0 0"}, seen)
        Assert.Equal({"secret2"}, Directory.GetDirectories(Path.Combine(bset, "SF", "00")).Select(AddressOf Path.GetFileName))
        Assert.Equal({"secret2"}, main.ListViewRestore2.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
    End Sub

    <Fact>
    Public Sub AddRestoreList_EntriesPerFolderAndFile_NgForMissingStart()
        Dim bk As String = Path.Combine(root, "bk")
        Backup(Path.Combine(bk, "F", "x"), "X.txt", "x")
        Backup(Path.Combine(bk, "F", "G", "y"), Nothing, "y")
        Dim lst As New List(Of String)
        Dim cntF, cntD As Long
        Dim pd As New ProgressDialog
        ' A start folder that does not exist gives NG and adds nothing to the list.
        Assert.Equal(enmRetMakeList.NG, AddRestoreList(CommonVB.CommonFunc.enmRX77SourceType.rstSF, bk, True, bk, Path.Combine(bk, "none"), outDir, lst, pd, cntF, cntD, False, True))
        Assert.Empty(lst)

        ' Entries come in the order F, F\G, F\G\y, F\x: a folder, then its subfolder with that
        ' subfolder's files, then its own files. The fifth field is 1 only where a header gave the
        ' original name.
        Assert.Equal(enmRetMakeList.OK, AddRestoreList(CommonVB.CommonFunc.enmRX77SourceType.rstSF, bk, True, bk, Path.Combine(bk, "F"), outDir, lst, pd, cntF, cntD, False, True))

        Dim t As String = CommonVB.CommonFunc.enmRX77SourceType.rstSF.ToString
        Assert.Equal({$"{t}|0|{bk}/F|{outDir}/F|0|1", $"{t}|0|{bk}/F/G|{outDir}/F/G|0|1", $"{t}|1|{bk}/F/G/y|{outDir}/F/G/y|0|1", $"{t}|1|{bk}/F/x|{outDir}/F/X.txt|1|1"},
                     lst.Select(Function(l) String.Join("|", l.Split("|"c).Select(Function(x) If(x.Contains("/"), Path.GetFullPath(x), x)))))
        ' Two files (x, y) and two folders (F, G) are counted.
        Assert.Equal({2L, 2L}, {cntF, cntD})
        ' 表示しなかった進行状況ダイアログも破棄できる
        pd.Dispose()
    End Sub

    <Fact>
    Public Sub MakeListOfRestore1_ToOriginalPlace_UnderTheUsersFolder()
        Backup(Path.Combine(bset, "MD", "00", "写真", "2019", "0002"), "海.txt", "sea")
        Backup(Path.Combine(bset, "MD", "00", "0003"), "report.txt", "r")
        Open("ドキュメント", "写真", "0003")
        Dim docs As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        ' rows re-runs the private list builder against the current tree node and list, so the
        ' second call sees the lower level opened below.
        Dim rows = Function() Make("MakeListOfRestore1", main.TreeViewRestore.SelectedNode.Name, False, main.lblFolderKeep.Text, "", "", main.ListViewRestore1, New List(Of String), 0L, 0L, CommonVB.CommonFunc.enmRX77SourceType.UNKNOUWN)

        ' Restoring to the original place maps the generation folder MD\00 onto the user's
        ' Documents folder, keeping the subfolders and the header names.
        Assert.Equal({$"0|{bset}/MD/00/写真|{docs}/写真|0|0", $"0|{bset}/MD/00/写真/2019|{docs}/写真/2019|0|0",
                      $"1|{bset}/MD/00/写真/2019/0002|{docs}/写真/2019/海.txt|1|0", $"1|{bset}/MD/00/0003|{docs}/report.txt|1|0"}, rows())
        ' 写真 をダブルクリックして開いた下の階層 (lblFolderKeep はファイルシステムの返すパス) からも元の場所へ
        Backup(Path.Combine(bset, "MD", "00", "写真", "0001"), "旅行.txt", "trip")
        Dim it As ListViewItem = main.ListViewRestore1.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "写真")
        ' The private _ListViewHitPoint is set two pixels inside the 写真 row, where a double-click
        ' would land, before btnLowerFolder is pressed.
        GetType(frmAirBackRestore).GetField("_ListViewHitPoint", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(main, New Drawing.Point(it.Bounds.X + 2, it.Bounds.Y + 2))
        it.Selected = True
        main.btnLowerFolder.PerformClick()
        For Each i As ListViewItem In main.ListViewRestore1.Items
            i.Checked = True
        Next
        ' From the lower level, destinations still resolve to Documents\写真, and 0001, backed up
        ' just before, now appears.
        Assert.Equal({$"0|{bset}/MD/00/写真/2019|{docs}/写真/2019|0|0", $"1|{bset}/MD/00/写真/2019/0002|{docs}/写真/2019/海.txt|1|0", $"1|{bset}/MD/00/写真/0001|{docs}/写真/旅行.txt|1|0"}, rows())
    End Sub

    <Fact>
    Public Sub MailRow_RestoreListForChosenFolder_DeleteListEndsWithGeneration()
        Backup(Path.Combine(bset, "TB", "00", "Mail", "Inbox"), Nothing, "mail")
        Open("メール", "Thunderbird")
        Dim gen As String = Path.Combine(bset, "TB", "00")

        ' For a chosen folder, the mail generation folder maps to a folder named after the mail
        ' client below outDir, with its subfolders and files beneath it.
        Assert.Equal({$"0|{gen}|{outDir}/Thunderbird|0|0", $"0|{gen}/Mail|{outDir}/Thunderbird/Mail|0|0", $"1|{gen}/Mail/Inbox|{outDir}/Thunderbird/Mail/Inbox|0|0"},
                     Make("MakeListOfRestore2", "00", "メール", True, outDir, main.ListViewRestore2, New List(Of String), 0L, 0L, False, False))
        ' The delete list runs the other way: files before their folders and the generation folder
        ' last, so each folder is already empty when reached. GoDelete shows that a folder with
        ' contents is not removed.
        Assert.Equal({$"1|{gen}/Mail/Inbox", $"0|{gen}/Mail", $"0|{gen}"},
                     Make("MakeListOfDelete2", main.TreeViewRestore.SelectedNode, main.ListViewRestore2, New List(Of String), 0L, 0L))
    End Sub

    <Fact>
    Public Sub GoRestore_OptionBitsFromEntryAndSetting_CountsPerKindAndErrors()
        Dim bk As String = Path.Combine(root, "bk")
        ' No key is needed because isEncryption is False here, so Act passes an unencrypted
        ' setting.
        Backup(Path.Combine(bk, "0001"), "a.txt", "a", Nothing)
        Dim ld As String = CommonVB.CommonFunc.enmRX77SourceType.LocalData.ToString
        Dim md As String = CommonVB.CommonFunc.enmRX77SourceType.Memo.ToString

        ' 暗号化なし・圧縮あり: 見出しフラグ 1 で &H6。無いファイルは失敗 (errno 2)、フォルダは作る
        Dim seen As List(Of String) = Act(RestoreOrDelete.enmActModeUI.Restore,
                                          {$"{ld}|1|{bk}/0001|{outDir}/a.txt|1|0", $"{ld}|1|{bk}/none|{outDir}/b.txt|0|0", $"{md}|0|{bk}|{outDir}/d|0|0"}, 2, 1, False, False, "OK")

        Assert.Equal({"AirBack リストア リストア処理結果: 2 1 1 1 1 0"}, seen)
        Assert.Equal("a", File.ReadAllText(Path.Combine(outDir, "a.txt")))
        Assert.True(Directory.Exists(Path.Combine(outDir, "d")))
        Assert.Contains(File.ReadAllLines(_TmpFile), Function(l) l.EndsWith($"{bk}/none{vbTab}{outDir}/b.txt{vbTab}2{vbTab}2"))
        ' LD has one success and one failure (the missing file); MD counts the created folder.
        Assert.Contains("LD=1,1", Status())
        Assert.Contains("MD=1,0", Status())
    End Sub

    <Fact>
    Public Sub GoRestore_EntryNeitherFolderNorFile_SecretKeyOnlyWhenFlagged()
        Dim bk As String = Path.Combine(root, "bk")
        ' The default key "secret" matches the passphrase Act passes once isEncryption is True.
        Backup(Path.Combine(bk, "0001"), Nothing, "other")
        Directory.CreateDirectory(outDir)
        Dim ld As String = CommonVB.CommonFunc.enmRX77SourceType.LocalData.ToString
        isEncryption = True

        ' 種別 2 は元の場所に戻すのでなければファイルと同じく戻す。シークレットの印が 0 ならパスフレーズの鍵
        Assert.Equal({"AirBack リストア リストア処理結果: 1 0 1 0 0 0"},
                     Act(RestoreOrDelete.enmActModeUI.Restore, {$"{ld}|2|{bk}/0001|{outDir}/o.txt|0|0"}, 1, 0, False, False, "OK"))
        Assert.Equal("other", File.ReadAllText(Path.Combine(outDir, "o.txt")))
    End Sub

    <Fact>
    Public Sub GoRestore_SecretFolder_KeyFileAndLicenceRefused()
        Dim bk As String = Path.Combine(root, "bk")
        ' シークレットフォルダーの鍵 (鍵ファイルの 11～18 文字目) で暗号化したファイル
        Backup(Path.Combine(bk, "0001"), "s.txt", "secret file", "12345678")
        Dim sf As String = CommonVB.CommonFunc.enmRX77SourceType.StickyFold.ToString
        Dim entry() As String = {$"{sf}|1|{bk}/0001|{outDir}/s.txt|1|1"}
        Dim keyFile As String = Path.Combine(bset, "SF", "SF.dat")

        Dim ng As String = "AirBack リストア リストア処理結果: 1 0 0 0 1 0"
        Directory.CreateDirectory(Path.GetDirectoryName(keyFile))
        ' The key file holds the hex digits of the string's ASCII bytes, two per byte.
        File.WriteAllText(keyFile, String.Concat(Text.Encoding.ASCII.GetBytes("ABCDEFGHIJ12345678VWXYZ").Select(Function(b) b.ToString("X2"))))
        ' Two answers: one for the warning and one for the result dialog.
        Assert.Equal({"AirBack 警告: シークレットフォルダーがインストールされていないので" & vbCrLf & "リストアできません。", ng},
                     Act(RestoreOrDelete.enmActModeUI.Restore, entry, 1, 0, True, False, "OK", "OK"))
        ' ライセンスがあってもスタンドインのライセンス関数は無いので通らない (黙って拒む)
        Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\RI\SecretFolder\1.0").SetValue("License", "AAAA-BBBB-CCCC-DDDD")
        Try
            ' Only the result dialog appears this time, with the same failed counts.
            Assert.Equal({ng}, Act(RestoreOrDelete.enmActModeUI.Restore, entry, 1, 0, True, False, "OK"))
        Finally
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\RI\SecretFolder")
            If Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\RI").SubKeyCount = 0 Then Microsoft.Win32.Registry.CurrentUser.DeleteSubKey("Software\RI")
        End Try
        ' Neither attempt writes the file.
        Assert.False(File.Exists(Path.Combine(outDir, "s.txt")))
    End Sub

    <Fact>
    Public Sub GoDelete_ReadonlyKeptUnlessAllowed_FolderWithContentsFails()
        Dim bk As String = Path.Combine(root, "bk")
        Directory.CreateDirectory(Path.Combine(bk, "rodir"))
        Directory.CreateDirectory(Path.Combine(bk, "full"))
        File.WriteAllText(Path.Combine(bk, "full", "f"), "f")
        File.WriteAllText(Path.Combine(bk, "ro"), "r")
        File.WriteAllText(Path.Combine(bk, "plain"), "p")
        File.SetAttributes(Path.Combine(bk, "ro"), FileAttributes.ReadOnly)
        File.SetAttributes(Path.Combine(bk, "rodir"), FileAttributes.ReadOnly)

        ' 読み取り専用は残して数えない。中身のあるフォルダは消えず失敗
        Assert.Equal({"AirBack リストア 削除処理結果: 2 2 1 0 0 1"},
                     Act(RestoreOrDelete.enmActModeUI.Delete, {$"|1|{bk}/ro", $"|1|{bk}/plain", $"|0|{bk}/rodir", $"|0|{bk}/full"}, 2, 2, False, False, "OK"))
        Assert.Equal({"full", "ro", "rodir"}, Directory.GetFileSystemEntries(bk).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n))

        Assert.Equal({"AirBack リストア 削除処理結果: 1 1 1 1 0 0"},
                     Act(RestoreOrDelete.enmActModeUI.Delete, {$"|1|{bk}/ro", $"|0|{bk}/rodir"}, 1, 1, False, True, "OK"))
        Assert.Equal({"full"}, Directory.GetFileSystemEntries(bk).Select(AddressOf Path.GetFileName))
    End Sub

End Class
