''' <summary>
''' 検索画面 (frmSearch): キーワードと期間での検索、入力の誤り、中止、ヒットのリストアと削除。
''' 画面はこのプロセスで本体と同じように作り (modCommon の大域変数は frmStartup と同じ)、出たダイアログには
''' UI スレッドのタイマー (モーダルの間も回る) が答えて、その文言を記録する。
''' </summary>
Public Class SearchTests
    Implements IDisposable

    ''' <summary>
    ''' A new GUID-named root per test instance, so tests never see each other's sets.
    ''' </summary>
    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "ABS_" & Guid.NewGuid.ToString("N"))
    ''' <summary>スタンドアロンのセット (GetFolderRI が入れる FullName)</summary>
    Private ReadOnly _set As String = Path.Combine(_root, "RI", "Set1")
    ''' <summary>
    ''' Filled by Answer during the whole test, one entry per handled dialog.
    ''' </summary>
    Private ReadOnly _seen As New List(Of String)
    Private _passPhrase As String = ""
    ''' <summary>
    ''' Set only by the main-window test; Answer runs it on the search window the main screen opens.
    ''' </summary>
    Private _onSearch As Action(Of frmSearch)
    ''' <summary>
    ''' Enabled as soon as the instance is built, so it answers dialogs from the first action on; it
    ''' ticks on the UI thread, also inside modal loops.
    ''' </summary>
    Private WithEvents _timer As New Windows.Forms.Timer With {.Interval = 50, .Enabled = True}
    ''' <summary>
    ''' Forms already handled, so each dialog is answered once even if it is still visible at the
    ''' next tick.
    ''' </summary>
    Private ReadOnly _done As New HashSet(Of Form)

    ''' <summary>
    ''' Standalone mode, with the log, the temporary folder and the access log all in _root.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(_set)
        _isStandAlone = True
        _LogPath = _root
        _TmpPath = _root
        _TmpFile = Path.Combine(_root, "session.log")
        _AccessLog = New AccessLog.AccessLog(_root)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The timer stops first, so no tick runs while the files are being removed.
        _timer.Dispose()
        Directory.Delete(_root, True)
    End Sub

    ''' <summary>メッセージボックスは確認 (？) に OK、パスフレーズ入力、結果 (ファイル成功/失敗 フォルダ成功/失敗)</summary>
    Private Sub Answer(sender As Object, e As EventArgs) Handles _timer.Tick
        ' Iterates a copy, since answering closes forms and so changes OpenForms.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If Not f.Visible OrElse _done.Contains(f) Then Continue For
            _done.Add(f)
            ' Message boxes record only their text, without the title, and get OK whatever they
            ' ask.
            If f.GetType.Name = "MessageBoxForm" Then
                _seen.Add(CStr(f.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                f.DialogResult = DialogResult.OK
            ElseIf TypeOf f Is dlgInputPassPhrase Then
                _seen.Add("passphrase")
                ' _passPhrase is empty when the search window was opened without one.
                CType(f, dlgInputPassPhrase).txtPassphrese.Text = _passPhrase
                CType(f, dlgInputPassPhrase).OK_Button.PerformClick()
            ElseIf TypeOf f Is dlgResult Then
                Dim d As dlgResult = CType(f, dlgResult)
                ' Records the four count labels as "result files ok/ng folders ok/ng".
                _seen.Add("result " & d.lblOkF.Text & "/" & d.lblNgF.Text & " " & d.lblOkD.Text & "/" & d.lblNgD.Text)
                d.Close()
            ElseIf TypeOf f Is frmSearch AndAlso _onSearch IsNot Nothing Then
                ' タイマーの外で (検索中のメッセージボックスにタイマーが答えられるように)
                f.BeginInvoke(New Action(Sub()
                                             _onSearch(CType(f, frmSearch))
                                             ' The search window is closed once the callback has
                                             ' read it.
                                             f.Close()
                                         End Sub))
            ElseIf f.Modal Then
                _seen.Add(f.Text)                            ' 思わぬダイアログ (上書きの確認など) は記録して取消
                f.DialogResult = DialogResult.Cancel
            Else
                ' Non-modal forms, such as the main screen or a search window with no callback,
                ' are unmarked so they are checked again on later ticks.
                _done.Remove(f)
            End If
        Next
    End Sub

    ''' <summary>バックアップファイル (stubs/AirBackCommons/README.md の形式: 圧縮なし、パスフレーズがあれば XOR)</summary>
    Private Function Put(rel As String, body As String, Optional passPhrase As String = "", Optional time As Date = Nothing) As String
        ' Writes straight under the set, with no header and no compression.
        Dim p As String = Path.Combine(_set, rel)
        Directory.CreateDirectory(Path.GetDirectoryName(p))
        Dim b As Byte() = Text.Encoding.UTF8.GetBytes(body)
        Dim k As Byte() = Text.Encoding.UTF8.GetBytes(passPhrase)
        ' With no passphrase, the upper bound is -1 and the bytes stay as they are. Otherwise byte
        ' i uses key byte i Mod 16 Mod length; for "secret", byte 13 uses k(1), the byte of "e".
        For i As Integer = 0 To If(passPhrase = "", -1, b.Length - 1)
            b(i) = b(i) Xor k(i Mod 16 Mod k.Length)
        Next
        File.WriteAllBytes(p, b)
        ' Nothing means no time was given, so the file keeps its actual write time.
        If time <> Nothing Then File.SetLastWriteTime(p, time)
        ' The full path is returned for later existence checks.
        Return p
    End Function

    ''' <summary>frmAirBackRestore の検索ボタン (スタンドアロン) と同じに作って開く</summary>
    Private Function Open(Optional passPhrase As String = "") As frmSearch
        _passPhrase = passPhrase
        ' Encryption is on only when a passphrase is given, and the same setting serves as both
        ' the PC and the media setting.
        Dim sep As New ReadWriteConfigXML.clsSeparateFile With {.BackupToFolder = _set, .IsEncryption = passPhrase <> "", .PassPhrase = passPhrase}
        Dim f As New frmSearch(New ImageList, New List(Of String)) With {.SetBackupPath = _set, .SetSettingPC = sep, .SetSettingMedia = sep}
        f.Show()
        Return f
    End Function

    ''' <summary>一覧の行 (名前|場所|サイズ|世代)、並べ替えて</summary>
    Private Shared Function Rows(f As frmSearch) As String()
        ' Takes the name, place, size and generation columns; ordinal ordering makes the result
        ' independent of the list's current sort and of culture.
        Return f.ListViewResult.Items.Cast(Of ListViewItem).Select(Function(i) String.Join("|", i.Text, i.SubItems(1).Text, i.SubItems(2).Text, i.SubItems(4).Text)).OrderBy(Function(s) s, StringComparer.Ordinal).ToArray()
    End Function

    Private Shared Sub Search(f As frmSearch, words As String, Optional fromDate As String = Nothing, Optional toDate As String = Nothing)
        f.txtFreeWord.Text = words
        ' The date range is used only when a start date is given; toDate must then be given too,
        ' since both are split into year, month and day boxes.
        f.chkboxIncludeUpdate.Checked = fromDate IsNot Nothing
        If fromDate IsNot Nothing Then
            Dim s() As String = fromDate.Split("/"c), e() As String = toDate.Split("/"c)
            f.txtYearS.Text = s(0) : f.txtMonthS.Text = s(1) : f.txtDayS.Text = s(2)
            f.txtYearE.Text = e(0) : f.txtMonthE.Text = e(1) : f.txtDayE.Text = e(2)
        End If
        f.btnDoSearch.PerformClick()
    End Sub

    Private Shared Sub SelectRows(f As frmSearch, ParamArray names() As String)
        For Each i As ListViewItem In f.ListViewResult.Items
            ' Only rows with an empty generation column are selected, so an older generation of
            ' the same name, such as report.txt in 01, stays unselected.
            i.Selected = names.Contains(i.Text) AndAlso i.SubItems(4).Text = ""
        Next
    End Sub

    <Fact>
    Public Sub Search_ByKeywords_ListsHitsByTypeFolderWithPlaceSizeAndGeneration()
        Put("MD\00\report.txt", "new report", time:=#1/5/2024 10:00:00 AM#)
        Put("MD\01\report.txt", "old")
        Put("MD\00\写真\photo.jpg", "jpg")
        Put("DT\00\memo.txt", "memo", time:=#1/5/2024 9:00:00 AM#)
        Put("LD\00\D\work\report.csv", "csv")
        Put("SF\00\report.sec", "sec")
        Using f As frmSearch = Open()
            ' "*" は任意の文字列、":" で複数語。ファイルはパス全体、フォルダはセットより下のパスで照合し、
            ' 種類と世代のフォルダ (DT, DT\00) は出さない
            Search(f, "REP*T.:写:dt")
            Assert.Equal({"検索が終了しました。"}, _seen)
            ' The 01 copy shows its generation while the newest copy shows none, and 写真 appears as
            ' a folder row with no size.
            Assert.Equal({"memo.txt|デスクトップ|4 B|",
                          "photo.jpg|ドキュメント\写真|3 B|",
                          "report.csv|D\work|3 B|",
                          "report.sec|シークレットフォルダー|3 B|",
                          "report.txt|ドキュメント|10 B|",
                          "report.txt|ドキュメント|3 B|01",
                          "写真|ドキュメント||"}, Rows(f))
            ' サイズの列は大きさ (最初は降順)、更新日時の列は日時 (次は昇順) で並ぶ
            Dim sortBy = Function(column As Integer)
                             ' OnColumnClick is protected, so it is invoked by reflection to act
                             ' as a header click; each call reports the first two rows.
                             GetType(ListView).GetMethod("OnColumnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.ListViewResult, {New ColumnClickEventArgs(column)})
                             Return String.Join("|", f.ListViewResult.Items.Cast(Of ListViewItem).Take(2).Select(Function(i) i.Text))
                         End Function
            ' Sorting by size puts report.txt (10 B) first. Sorting by date then puts memo.txt
            ' (9:00) before report.txt (10:00), both earlier than the files written during the
            ' test.
            Assert.Equal({"report.txt|memo.txt", "memo.txt|report.txt"}, {sortBy(2), sortBy(3)})
        End Using
    End Sub

    <Fact>
    Public Sub Search_ByDateRangeWithoutKeyword_ListsFilesInRangeOnly()
        Put("MD\00\before.txt", "x", time:=#2/29/2024 11:00:00 PM#)
        Put("MD\00\first.txt", "x", time:=#3/1/2024#)
        Put("MD\00\last.txt", "x", time:=#3/31/2024 11:00:00 PM#)
        Put("MD\00\after.txt", "x", time:=#4/1/2024#)
        ' シークレットフォルダーの直下 (鍵ファイル) は一覧に出さない
        Put("SF\SF.dat", "00", time:=#3/15/2024#)
        Using f As frmSearch = Open()
            ' Both end days count in full: first.txt at midnight on 3/1 and last.txt at 23:00 on
            ' 3/31 are included, while the files just outside are not.
            Search(f, "", "2024/03/01", "2024/03/31")
            Assert.Equal({"first.txt|ドキュメント|1 B|", "last.txt|ドキュメント|1 B|"}, Rows(f))
            Assert.Equal({"検索が終了しました。"}, _seen)
        End Using
    End Sub

    <Fact>
    Public Sub Search_RejectsMissingKeywordAndWrongDates_ReportsNoHitsAndCancel()
        Put("MD\00\a.txt", "a")
        Put("MD\00\b.txt", "b")
        Using f As frmSearch = Open()
            f.btnDoSearch.PerformClick()                    ' 説明文のまま、期間なし
            Search(f, "", "2024/03/", "2024/03/31")          ' 日が無い
            Search(f, "", "2024/03/01", "2024/02/30")        ' 無い日
            Search(f, "", "2024/03/31", "2024/03/01")        ' 逆順
            Search(f, "nothing")
            ' 中止ボタン: 最初のヒットの後 (DoEvents) に押される
            f.BeginInvoke(New Action(AddressOf f.btnCancelSearch.PerformClick))
            Search(f, "*.txt")
            Assert.Equal({"検索条件が入力されていません。",
                          "検索入力日付を確認してください。",
                          "検索入力日付を確認してください。",
                          "入力日付の大小関係を確認してください。",
                          "検索結果がゼロ件です。",
                          "検索を中止しました。"}, _seen)
            ' The one hit listed before the cancel stays in the list.
            Assert.Equal(1, f.ListViewResult.Items.Count)
            Assert.True(f.btnDoSearch.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub Search_FromMainWindowInPcMode_SearchesUserSetUnderRI()
        Dim dest As String = Path.Combine(_root, "E")
        Dim userSet As String = Path.Combine(dest, "RI", Environment.UserName)
        Dim setPath As String = Path.Combine(_root, "set")
        Directory.CreateDirectory(setPath)
        Dim sm As New ReadWriteConfigXML.clsSettingMain
        sm.tSeparateFile.Add(New ReadWriteConfigXML.clsSeparateFile With {.BackupToFolder = dest})
        Assert.True(New ReadWriteConfigXML(setPath, setPath, ReadWriteConfigXML.enmMode.保存, Nothing).Write(setPath, sm, {New ReadWriteConfigXML.clsSeparateSettings}, "", False, 0))
        ' The user's set holds a single file in DT\00.
        Directory.CreateDirectory(Path.Combine(userSet, "DT", "00"))
        File.WriteAllText(Path.Combine(userSet, "DT", "00", "memo.txt"), "memo")
        ' frmStartup (PC モード) と同じ
        _SetPath = setPath
        _isStandAlone = False
        _LKey = {"KEY1", "KEY2", "KEY3", "KEY4"}
        Dim shown As String() = Nothing
        ' Set before the click, so Answer runs the search inside the window the main screen opens;
        ' shown captures the search path and rows before that window is closed.
        _onSearch = Sub(f)
                        Search(f, "memo")
                        shown = {f.txtSearchPath.Text}.Concat(Rows(f)).ToArray()
                    End Sub
        Using main As New frmAirBackRestore
            main.Show()
            main.btnPanel4Search.PerformClick()
        End Using
        ' The search path is the user's folder under RI below the saved destination.
        Assert.Equal({userSet, "memo.txt|デスクトップ|4 B|"}, shown)
        Assert.Equal({"検索が終了しました。"}, _seen)
    End Sub

    <Fact>
    Public Sub Restore_FileAndFolderHits_AfterPassPhrase_ToChosenFolder()
        ' Files are XORed with the passphrase, and the passphrase dialog then receives it through
        ' _passPhrase.
        Put("MD\00\report.txt", "new report", "secret")
        Put("MD\00\写真\photo.jpg", "jpg", "secret")
        Put("MD\00\写真\sub\deep.txt", "deep", "secret")
        Dim out As String = Path.Combine(_root, "out")
        Using f As frmSearch = Open("secret")
            Search(f, "report:写真")
            ' Selecting the folder row 写真 brings its whole subtree: three files in all and the
            ' folders 写真 and sub, matching "result 3/0 2/0".
            SelectRows(f, "report.txt", "写真")
            f.txtRestoreFolderPath.Text = out
            f.btnDoRestore.PerformClick()
        End Using
        Assert.Equal({"検索が終了しました。", "passphrase", "リストアを実行しますか？", "result 3/0 2/0"}, _seen)
        Assert.Equal("new report", File.ReadAllText(Path.Combine(out, "report.txt")))
        Assert.Equal("jpg", File.ReadAllText(Path.Combine(out, "写真", "photo.jpg")))
        Assert.Equal("deep", File.ReadAllText(Path.Combine(out, "写真", "sub", "deep.txt")))
    End Sub

    <Fact>
    Public Sub Delete_FileAndFolderHits_RemovesThemAndTheirRows()
        Dim report As String = Put("MD\00\report.txt", "new report")
        Dim older As String = Put("MD\01\report.txt", "old")
        Put("MD\00\写真\photo.jpg", "jpg")
        Using f As frmSearch = Open()
            Search(f, "report:写真")
            SelectRows(f, "report.txt", "写真")
            f.btnDelete.PerformClick()
            ' The selected rows are gone; the 01 report.txt row stays because SelectRows skipped
            ' it.
            Assert.Equal({"photo.jpg|ドキュメント\写真|3 B|", "report.txt|ドキュメント|3 B|01"}, Rows(f))
        End Using
        ' Two files and one folder are reported as deleted.
        Assert.Equal({"検索が終了しました。", "削除を実行しますか？", "result 2/0 1/0"}, _seen)
        Assert.False(File.Exists(report))
        Assert.False(Directory.Exists(Path.Combine(_set, "MD", "00", "写真")))
        ' The older generation is untouched because its row was never selected.
        Assert.True(File.Exists(older))
    End Sub
End Class
