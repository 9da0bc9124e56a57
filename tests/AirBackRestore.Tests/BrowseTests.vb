Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports CommonVB.CommonFunc

''' <summary>
''' メイン画面の閲覧 (種類、世代、フォルダーの上下、並べ替えと全選択)、ログ、終了と dlgReleaseKey。
''' PC モードで frmStartup と同じ大域変数を置き、メイン画面を専用の UI スレッドで開く。
''' メッセージボックスには UI スレッドのタイマーが answer で答え、その文言を boxes に残す。
''' </summary>
Public Class BrowseTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own directory tree under the temp folder, because xUnit makes a new
    ''' instance of this class for each test and the GUID makes the path unique. Dispose deletes it.
    ''' </summary>
    Private ReadOnly root As String = Path.Combine(Path.GetTempPath(), "ABB_" & Guid.NewGuid.ToString("N"))
    ''' <summary>バックアップセット: &lt;BackupToFolder&gt;/RI/&lt;ユーザー&gt;</summary>
    Private ReadOnly bset As String = Path.Combine(root, "E", "RI", Environment.UserName)
    ''' <summary>
    ''' Each message box is recorded by OnTick in the order it appeared, as "title: text".
    ''' </summary>
    Private ReadOnly boxes As New List(Of String)
    ''' <summary>
    ''' This is the answer OnTick gives to every message box. Run resets it to OK in its Finally
    ''' block.
    ''' </summary>
    Private answer As DialogResult = DialogResult.OK
    ''' <summary>メッセージボックス以外の画面をタイマーのたびに渡す (モーダルの画面を操作する)</summary>
    Private onForm As Action(Of Form)

    Public Sub New()
        ' Under each two-letter code, 00, 01 and 02 are generation folders. MD has three
        ' generations and GC has two, which gives the generation buttons room to step.
        For Each d As String In {"MD/00/写真/sub", "MD/01", "MD/02", "DT/00/a_dir", "MM/00", "MP/00", "MV/00", "TB/00/prof", "GC/00", "GC/01",
                                 "LD/00/D/work/inner", "NP/00/srv/share", "SF/00/secret1", "SF/00/secret2"}
            Directory.CreateDirectory(Path.Combine(bset, d))
        Next
        ' Each file's content is its own relative path, a few dozen bytes. The assertions below
        ' expect the list to show each of these as 1 KB.
        For Each f As String In {"MD/00/report.txt", "MD/00/写真/sub/deep.txt", "MD/01/report.txt", "MD/02/older.txt", "DT/00/b.txt", "DT/00/c.txt",
                                 "MM/00/song.mp3", "MP/00/pic.jpg", "MV/00/mov.mp4", "TB/00/prof/inbox", "GC/00/bm", "GC/01/bm",
                                 "LD/00/D/work/a.txt", "LD/00/D/work/inner/b.txt", "NP/00/srv/share/n.txt", "SF/00/secret1/s.txt"}
            File.WriteAllText(Path.Combine(bset, f), f)
        Next
        Dim setPath As String = Path.Combine(root, "set")
        Directory.CreateDirectory(setPath)
        ' These settings describe one destination, root\E, which is the parent of bset's RI
        ' folder. They list the five folder kinds, then TB, GC and two chosen folders. The tree
        ' order asserted in Browse_EachKindListsItsLatestGeneration follows this order.
        Dim sm As New ReadWriteConfigXML.clsSettingMain
        sm.tSeparateFile.Add(New ReadWriteConfigXML.clsSeparateFile With {.BackupToFolder = Path.Combine(root, "E")})
        Dim ss As New ReadWriteConfigXML.clsSeparateSettings
        For Each k As enmBackupKind In {enmBackupKind.Desktop, enmBackupKind.Document, enmBackupKind.Music, enmBackupKind.Picture, enmBackupKind.Video}
            ss.tSetting.Add(New ReadWriteConfigXML.clsSetting With {.BackupKind = k})
        Next
        ss.tSetting.Add(New ReadWriteConfigXML.clsSetting With {.BackupKind = enmBackupKind.SendBox, .BackupObject = "TB"})
        ss.tSetting.Add(New ReadWriteConfigXML.clsSetting With {.BackupKind = enmBackupKind.InternetFind, .BackupObject = "GC"})
        ss.tSetting.Add(New ReadWriteConfigXML.clsSetting With {.BackupKind = enmBackupKind.選択フォルダ, .BackupObject = "D:\work"})
        ss.tSetting.Add(New ReadWriteConfigXML.clsSetting With {.BackupKind = enmBackupKind.選択フォルダ, .BackupObject = "\\srv\share", .isNetworkDrive = True})
        ' Index 0 writes the single pair. Passing a log of Nothing works here because IsWriteLog
        ' is False.
        Assert.True(New ReadWriteConfigXML(setPath, setPath, ReadWriteConfigXML.enmMode.保存, Nothing).Write(setPath, sm, {ss}, "", False, 0))
        ' frmStartup (PC モード) と同じ。_TmpFile は GetTempFileName と同じく空で置く
        _SetPath = setPath
        _LogPath = root
        _TmpPath = root
        ' The session file starts empty. Exit_AsksThenRenamesSessionLog rewrites it with one line
        ' so the renamed copy can be checked by content.
        _TmpFile = Path.Combine(root, "session.tmp")
        File.WriteAllText(_TmpFile, "")
        _AccessLog = New AccessLog.AccessLog(root)
        _isStandAlone = False
        _LKey = {"KEY1", "KEY2", "KEY3", "KEY4"}
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The recursive delete removes the settings, the backup set, the logs and any renamed
        ' session log together.
        Directory.Delete(root, True)
    End Sub

    ''' <summary>UI スレッドでメイン画面を開いて body を実行し、終わったら (確認に OK で答えて) 閉じる</summary>
    Private Sub Run(body As Action(Of frmAirBackRestore))
        ' The exception from the UI thread is captured here and rethrown on the test thread with
        ' its original stack. That way, a failed Assert inside body fails the test.
        Dim err As ExceptionDispatchInfo = Nothing
        ' Mono はスレッドをまたぐ Post (BackgroundWorker の完了など) と Application.Exit の WM_QUIT を、はじめて
        ' コントロールを作ったスレッドへ送る。それをこのスレッドにし、待つ間も終わった後もメッセージを回す
        Call New Control().Dispose()
        Dim t As New Thread(Sub()
                                ' The timer is created on the UI thread, so Tick runs there and
                                ' can reach forms. It keeps firing inside the modal loops of
                                ' ShowDialog and MessageBox, so it can answer them.
                                Dim timer As New Windows.Forms.Timer With {.Interval = 100}
                                AddHandler timer.Tick, AddressOf OnTick
                                timer.Start()
                                Dim f As New frmAirBackRestore
                                Try
                                    f.Show()
                                    ' Pumping once after Show lets the form's load and shown
                                    ' handlers finish before body looks at it.
                                    Application.DoEvents()
                                    body(f)
                                Catch ex As Exception
                                    err = ExceptionDispatchInfo.Capture(ex)
                                Finally
                                    ' This is reset to OK before Close, so the exit confirmation
                                    ' that closing triggers is accepted even if the test left
                                    ' Cancel set.
                                    answer = DialogResult.OK
                                    If Not f.IsDisposed Then f.Close()
                                    timer.Dispose()
                                End Try
                            End Sub)
        ' WinForms and its dialogs need a single-threaded apartment.
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        ' The test thread keeps pumping its own messages while it waits, because the posts
        ' described above are delivered to it.
        Do
            Application.DoEvents()
        Loop Until t.Join(50)
        Application.DoEvents()
        ' Nothing is thrown when body finished without an exception.
        err?.Throw()
    End Sub

    Private Sub OnTick(sender As Object, e As EventArgs)
        ' The forms are copied to an array first, because answering a box or running onForm can
        ' close forms while the loop is still running.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            ' "MessageBoxForm" and its private field "msgbox_text" are names inside Mono's
            ' MessageBox, so this detection works only under Mono.
            If f.GetType.Name <> "MessageBoxForm" Then
                onForm?.Invoke(f)
            ElseIf f.DialogResult = DialogResult.None Then
                boxes.Add(f.Text & ": " & CStr(f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                f.DialogResult = answer
            End If
        Next
    End Sub

    ''' <summary>
    ''' BindingFlags.NonPublic with Instance also finds protected members inherited from the base
    ''' class. That lets OnMouseDown and OnDoubleClick be found on a ListView as well as the form's
    ''' private methods.
    ''' </summary>
    Private Shared Function CallPrivate(o As Object, name As String, ParamArray args As Object()) As Object
        Return o.GetType.GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(o, args)
    End Function

    Private Shared Sub Pick(f As frmAirBackRestore, node As String)
        ' Only top-level nodes are searched. Single throws when there is no match or more than
        ' one, so a mistyped node name fails the test.
        f.TreeViewRestore.SelectedNode = f.TreeViewRestore.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = node)
        Application.DoEvents()
    End Sub

    Private Shared Function Visible(f As frmAirBackRestore) As ListView
        ' The form shows one of two ListViews at a time, and the visible one holds the current
        ' list.
        Return If(f.ListViewRestore1.Visible, f.ListViewRestore1, f.ListViewRestore2)
    End Function

    ''' <summary>見えている一覧の行 (名前とサイズ)。並びはファイルシステム次第なので名前順</summary>
    Private Shared Function Shown(f As frmAirBackRestore) As String
        ' A folder row has an empty size column, and Trim removes the trailing space it leaves.
        ' With ordinal sorting, "D:\work" comes before "\\srv\share", because 'D' is 0x44 and '\'
        ' is 0x5C.
        Return String.Join("|", Visible(f).Items.Cast(Of ListViewItem).Select(Function(i) (i.Text & " " & If(i.SubItems.Count > 1, i.SubItems(1).Text, "")).Trim).OrderBy(Function(s) s, StringComparer.Ordinal))
    End Function

    ''' <summary>利用者と同じく行をクリックし (MouseDown が位置を覚える)、ダブルクリックするか「下の階層」を押す</summary>
    Private Shared Sub Open(f As frmAirBackRestore, row As String, Optional lower As Boolean = False)
        Dim lv As ListView = Visible(f)
        Dim item As ListViewItem = lv.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = row)
        item.Selected = True
        ' The MouseDown lands at the centre of the row's bounds, so the form's handler records
        ' that row. The double-click or the lower-folder button then acts on it.
        CallPrivate(lv, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, item.Bounds.X + item.Bounds.Width \ 2, item.Bounds.Y + item.Bounds.Height \ 2, 0))
        If lower Then f.btnLowerFolder.PerformClick() Else CallPrivate(lv, "OnDoubleClick", EventArgs.Empty)
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub Browse_EachKindListsItsLatestGeneration()
        Run(Sub(f)
                ' Each top-level node is selected in turn and its list recorded. The expected text
                ' shows only generation 00; for example, ドキュメント lists MD/00's report.txt and 写真,
                ' and not MD/02's older.txt.
                Dim seen As New List(Of String)
                For Each n As TreeNode In f.TreeViewRestore.Nodes
                    Pick(f, n.Text)
                    seen.Add(n.Text & ": " & Shown(f))
                Next
                Assert.Equal({"ドキュメント: report.txt 1 KB|写真", "ミュージック: song.mp3 1 KB", "ピクチャ: pic.jpg 1 KB", "ビデオ: mov.mp4 1 KB",
                              "デスクトップ: a_dir|b.txt 1 KB|c.txt 1 KB", "メール: Thunderbird", "インターネット: Google Chrome",
                              "任意のフォルダ: D:\work|\\srv\share", "シークレットフォルダー: secret1|secret2"}, seen)
                ' 行にはアイコン (フォルダーは 0) と更新日時も出る
                Pick(f, "ドキュメント")
                ' The rows are keyed by name. SubItems(3) is expected to hold the modification
                ' time as short date plus short time.
                Dim rows As Dictionary(Of String, ListViewItem) = f.ListViewRestore1.Items.Cast(Of ListViewItem).ToDictionary(Function(i) i.Text)
                Dim written As Date = File.GetLastWriteTime(Path.Combine(bset, "MD/00/report.txt"))
                Assert.Equal(written.ToShortDateString & " " & written.ToShortTimeString, rows("report.txt").SubItems(3).Text)
                ' Folders are expected to use image 0 and files any image above 0, which Math.Sign
                ' turns into 1.
                Assert.Equal({0, 1}, {rows("写真").ImageIndex, Math.Sign(rows("report.txt").ImageIndex)})
                ' 5 種類のノードはそれぞれ自分のフォルダーを持つ
                Assert.Equal({Environment.SpecialFolder.Personal, Environment.SpecialFolder.MyMusic, Environment.SpecialFolder.MyPictures}.Select(AddressOf Environment.GetFolderPath).Concat(
                             {Path.Combine(Path.GetDirectoryName(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)), "videos"), Environment.GetFolderPath(Environment.SpecialFolder.Desktop)}),
                             f.TreeViewRestore.Nodes.Cast(Of TreeNode).Take(5).Select(Function(n) CStr(n.Tag)))
                ' No message box may appear at any point while browsing.
                Assert.Empty(boxes)
            End Sub)
    End Sub

    <Fact>
    Public Sub Generations_ButtonsStepThroughAndListFollows()
        Run(Sub(f)
                ' The state string is the generation label, the list, and the Rev, Prev, Next and
                ' For buttons written as 1 for enabled and 0 for disabled. For example, "0011" at
                ' the newest generation means only Next and For can be pressed.
                Dim state = Function() f.lblGeneration.Text & " " & Shown(f) & " " & String.Concat({f.btnPanel4Rev, f.btnPanel4Prev, f.btnPanel4Next, f.btnPanel4For}.Select(Function(b) If(b.Enabled, "1", "0")))
                Dim seen As New List(Of String) From {state()}
                ' From 00, Next goes to 01 ("1111"), then For reaches 02, the oldest ("1100").
                ' Prev goes back to 01, and Rev returns to 00.
                For Each b As Button In {f.btnPanel4Next, f.btnPanel4For, f.btnPanel4Prev, f.btnPanel4Rev}
                    b.PerformClick()
                    seen.Add(state())
                Next
                ' メールとインターネットは設定の種類の名前から世代を見る
                Pick(f, "インターネット")
                ' GC has only 00 and 01, so one Next reaches its oldest generation and both
                ' forward buttons turn off ("1100").
                f.btnPanel4Next.PerformClick()
                seen.Add(state())
                Assert.Equal({"最新 report.txt 1 KB|写真 0011", "1世代前 report.txt 1 KB 1111", "2世代前 older.txt 1 KB 1100",
                              "1世代前 report.txt 1 KB 1111", "最新 report.txt 1 KB|写真 0011", "1世代前 Google Chrome 1100"}, seen)
                Assert.Empty(boxes)
            End Sub)
    End Sub

    <Fact>
    Public Sub Folders_OpenAndGoUp()
        Run(Sub(f)
                Dim seen As New List(Of String)
                Dim up As Action = Sub()
                                       f.btnUpperFolder.PerformClick()
                                       seen.Add(Shown(f))
                                   End Sub
                ' A double-click on 写真 shows sub. The lower-folder button on sub shows deep.txt.
                ' Of the three ups that follow, the third stays at the generation root, so the
                ' list repeats.
                Open(f, "写真")
                seen.Add(Shown(f))
                Open(f, "sub", lower:=True)
                seen.Add(Shown(f))
                up() : up() : up()
                Pick(f, "任意のフォルダ")
                ' The row D:\work leads into LD/00/D/work. After inner, the first up returns to
                ' a.txt|inner, and the second returns to the list of chosen folders.
                Open(f, "D:\work")
                seen.Add(Shown(f))
                Open(f, "inner")
                seen.Add(Shown(f))
                up() : up()
                Pick(f, "シークレットフォルダー")
                Open(f, "secret1")
                seen.Add(Shown(f))
                ' 世代の根元では上へ行かず、任意のフォルダは選んだフォルダーの一覧に戻る
                Assert.Equal({"sub", "deep.txt 1 KB", "sub", "report.txt 1 KB|写真", "report.txt 1 KB|写真",
                              "a.txt 1 KB|inner", "b.txt 1 KB", "a.txt 1 KB|inner", "D:\work|\\srv\share", "s.txt 1 KB"}, seen)
                Assert.Empty(boxes)
            End Sub)
    End Sub

    <Fact>
    Public Sub Sort_ByColumn_SelectAllAndNone()
        ' Setting b.txt older than c.txt makes the date order differ from the name order. a_dir
        ' was created by the constructor, so it is the newest of the three.
        File.SetLastWriteTime(Path.Combine(bset, "DT/00/b.txt"), #12/1/2023#)
        File.SetLastWriteTime(Path.Combine(bset, "DT/00/c.txt"), #1/5/2024#)
        Run(Sub(f)
                Pick(f, "デスクトップ")
                Dim lv As ListView = f.ListViewRestore1
                Dim order = Function() String.Join("|", lv.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & If(i.Checked, "+", "")))
                Dim seen As New List(Of String)
                ' The first click on the name column sorts descending (c.txt|b.txt|a_dir) and the
                ' second sorts ascending. The "+" suffix marks a checked row.
                CallPrivate(lv, "OnColumnClick", New ColumnClickEventArgs(0))
                seen.Add(order())
                CallPrivate(lv, "OnColumnClick", New ColumnClickEventArgs(0))
                seen.Add(order())
                f.btnSelectAll.PerformClick()
                seen.Add(order())
                f.btnSelectNone.PerformClick()
                seen.Add(order())
                ' 更新日時の列は日時で (降順)
                CallPrivate(lv, "OnColumnClick", New ColumnClickEventArgs(3))
                ' A descending sort on date puts a_dir (created today) first, then c.txt (2024),
                ' then b.txt (2023).
                seen.Add(order())
                Assert.Equal({"c.txt|b.txt|a_dir", "a_dir|b.txt|c.txt", "a_dir+|b.txt+|c.txt+", "a_dir|b.txt|c.txt", "a_dir|c.txt|b.txt"}, seen)
                Assert.Empty(boxes)
            End Sub)
    End Sub

    <Fact>
    Public Sub Log_ShowsSessionLinesNewestFirstAndSortsByColumn()
        ' この回のログ (_TmpFile) に、リストアと同じ書き方で 3 行
        Dim times As Date() = {#2024-01-05 10:00:00#, #2024-01-05 11:00:00#, #2024-01-05 12:00:00#}
        ' The form's own private WriteLog writes three lines into the session file, with the given
        ' time, level, code and names.
        Using rd As New RestoreOrDelete
            CallPrivate(rd, "WriteLog", _TmpFile, times(0), RestoreOrDelete.enmMessageLevelLog.OK, 0, "a.txt", "x\a.txt")
            CallPrivate(rd, "WriteLog", _TmpFile, times(1), RestoreOrDelete.enmMessageLevelLog.NG, 2, "b.txt", "x\b.txt")
            CallPrivate(rd, "WriteLog", _TmpFile, times(2), RestoreOrDelete.enmMessageLevelLog.INFO, 0, "リストアキャンセル", "")
        End Using
        Dim seen As New List(Of String)
        onForm = Sub(w)
                     Dim d As frmDispLog = TryCast(w, frmDispLog)
                     ' This runs only once, on the log window and after its timer and background
                     ' read have both stopped. seen.Count > 0 keeps later ticks from repeating it.
                     If d Is Nothing OrElse d.tmrKick.Enabled OrElse d.bgwReadFile.IsBusy OrElse seen.Count > 0 Then Return
                     Dim rows = Function() String.Join("|", d.ListViewLog.Items.Cast(Of ListViewItem).Select(Function(i) String.Join(",", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Take(4).Select(Function(s) s.Text))))
                     seen.Add(rows())
                     ' 日時の列: 1 回目は降順、2 回目は昇順
                     CallPrivate(d.ListViewLog, "OnColumnClick", New ColumnClickEventArgs(1))
                     ' Two clicks on the date column turn the newest-first order into
                     ' oldest-first, which is the reverse of the first snapshot.
                     CallPrivate(d.ListViewLog, "OnColumnClick", New ColumnClickEventArgs(1))
                     seen.Add(rows())
                     d.Close()
                 End Sub
        ' The log button opens frmDispLog. The onForm handler above records it and closes it, and
        ' Run then closes the main form.
        Run(Sub(f) f.btnLog.PerformClick())
        Dim t As String() = times.Select(Function(x) x.ToString("yyyy/MM/dd HH:mm:ss")).ToArray()
        ' The expected rows map OK, NG and INFO to 成功, エラー and 情報. They join the source and target
        ' names with " → " when a target is given, and end with the code.
        Dim lines As String() = {"情報," & t(2) & ",リストアキャンセル,0", "エラー," & t(1) & ",b.txt → x\b.txt,2", "成功," & t(0) & ",a.txt → x\a.txt,0"}
        Assert.Equal({String.Join("|", lines), String.Join("|", lines.Reverse())}, seen)
    End Sub

    <Fact>
    Public Sub Exit_AsksThenRenamesSessionLog()
        ' The content is not empty, so the renamed log can be told apart by what it holds.
        File.WriteAllText(_TmpFile, "line" & vbCrLf)
        Run(Sub(f)
                ' With Cancel, the confirmation keeps the form open and the session file in place.
                ' With OK, the form is disposed.
                answer = DialogResult.Cancel
                f.btnEnd.PerformClick()
                Assert.True(f.Visible AndAlso File.Exists(_TmpFile))
                answer = DialogResult.OK
                f.btnEnd.PerformClick()
                Assert.True(f.IsDisposed)
            End Sub)
        ' Single requires exactly one renamed log, named with 14 digits after the underscore.
        Dim kept As String = Directory.GetFiles(root, "AirBackRestore_*.log").Single()
        Assert.Matches("^AirBackRestore_\d{14}\.log$", Path.GetFileName(kept))
        Assert.Equal("line" & vbCrLf, File.ReadAllText(kept))
        Assert.False(File.Exists(_TmpFile))
        ' There are two prompts, not three: after OK the form is already disposed, so Run's
        ' Finally does not close it again.
        Assert.Equal(Enumerable.Repeat("AirBack 確認: AirBack リストア を終了しますか？", 2), boxes)
    End Sub

    ''' <summary>dlgReleaseKey (本体では何も開かない) を開き、password を入れて OK。メッセージが出たらキャンセルで閉じる</summary>
    Private Function ReleaseKey(password As String) As String
        ' n marks how many boxes existed before this dialog, so only a message raised by this
        ' dialog is reported.
        Dim dlg As New dlgReleaseKey
        Dim n As Integer = boxes.Count
        Dim typed As Boolean = False
        onForm = Sub(w)
                     If w IsNot dlg OrElse Not dlg.Visible Then Return
                     If Not typed Then
                         typed = True
                         dlg.txtInpPasswd.Text = password
                         ' BeginInvoke defers the OK click until after this tick returns. A
                         ' message box opened by OK then runs its own loop outside the Tick
                         ' handler.
                         dlg.BeginInvoke(New MethodInvoker(AddressOf dlg.OK_Button.PerformClick))
                     ElseIf boxes.Count > n AndAlso Not Application.OpenForms.Cast(Of Form).Any(Function(x) x.GetType.Name = "MessageBoxForm") Then
                         dlg.Cancel_Button.PerformClick()
                     End If
                 End Sub
        ' ShowDialog runs on the UI thread inside Run's body, and the timer keeps ticking during
        ' its modal loop.
        Dim result As DialogResult = dlg.ShowDialog()
        dlg.Dispose()
        ' For example, the result is "Cancel AirBack 注意: ..." after a rejection, or just "OK" when
        ' no box appeared.
        Return result.ToString & If(boxes.Count > n, " " & boxes.Last, "")
    End Function

    <Fact>
    Public Sub ReleaseKey_TakesOnlyThePasswordWhoseMd5IsInTheRegistry()
        ' This records whether Software\RI already existed, so that Finally removes only what this
        ' test created.
        Dim hadRI As Boolean = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\RI") IsNot Nothing
        Dim seen As New List(Of String)
        Try
            Run(Sub(f)
                    seen.Add(ReleaseKey("pass"))
                    Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\RI\RX77")
                        ' The first call comes before this value exists, so it gets the
                        ' not-registered message. After this, only "pass" matches the stored MD5.
                        key.SetValue("PW", CalcMD5("pass"))
                    End Using
                    seen.Add(ReleaseKey("wrong"))
                    seen.Add(ReleaseKey("pass"))
                End Sub)
        Finally
            ' With False, DeleteSubKeyTree does not throw when the key is missing, for example if
            ' Run failed before creating it.
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(If(hadRI, "Software\RI\RX77", "Software\RI"), False)
        End Try
        Assert.Equal({"Cancel AirBack 注意: セキュリティパスワードが登録されていません。", "Cancel AirBack 注意: セキュリティパスワードが一致しません。", "OK"}, seen)
    End Sub

    ''' <summary>世代フォルダーは 00 (最新) から 99。一番古いもの (一番大きい番号) が lblMax、無ければ表示はそのまま</summary>
    <Fact>
    Public Sub SetBackupGeneration_TakesOldestOf00To99()
        Dim gens As String = Path.Combine(root, "gens")
        ' "100" has three digits and falls outside 00 to 99, so the expected oldest is 07: lblMin
        ' 0, lblMax 7, and buttons "0011".
        For Each d As String In {"00", "07", "100"}
            Directory.CreateDirectory(Path.Combine(gens, d))
        Next
        Using f As New frmAirBackRestore
            CallPrivate(f, "SetBackupGeneration", CInt(enmBackupKind.Document), gens, "")
            Dim state = Function() f.lblMin.Text & " " & f.lblMax.Text & " " & String.Concat({f.btnPanel4Rev, f.btnPanel4Prev, f.btnPanel4Next, f.btnPanel4For}.Select(Function(b) If(b.Enabled, "1", "0")))
            Assert.Equal("0 7 0011", state())
            ' A folder that does not exist is expected to leave the labels and buttons as they
            ' were.
            CallPrivate(f, "SetBackupGeneration", CInt(enmBackupKind.Document), Path.Combine(root, "none"), "")
            Assert.Equal("0 7 0011", state())
        End Using
    End Sub

    ''' <summary>ソースの種類 n は FIX_DIR(n) のフォルダー。PC モードでは RI\ユーザーの下</summary>
    <Fact>
    Public Sub GetTargetBase_PutsEachSourceTypeInItsFixDirFolder()
        Using f As New frmAirBackRestore
            ' With True, source type i is expected at M\<FIX_DIR(i)>\.
            For i As Integer = 0 To FIX_DIR.Length - 1
                Assert.Equal(Path.Combine("M", FIX_DIR(i)) & "\", CallPrivate(f, "GetTargetBase", CType(i, enmRX77SourceType), "M", True))
            Next
            ' With False, the same type moves under M\RI\<user>.
            Assert.Equal(Path.Combine("M", "RI", Environment.UserName, "MD") & "\", CallPrivate(f, "GetTargetBase", enmRX77SourceType.MyDocument, "M", False))
            ' rstSource is expected to give "\" alone, not a path under M.
            Assert.Equal("\", CallPrivate(f, "GetTargetBase", enmRX77SourceType.rstSource, "M", True))
        End Using
    End Sub

End Class
