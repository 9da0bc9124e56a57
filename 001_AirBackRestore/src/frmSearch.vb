' Search-and-restore dialog over a backup folder tree. The search button checks an optional
' modification-date range and a colon-separated keyword list. SearchAndDisp then walks the tree
' recursively through SearchFile and adds each matching file or folder as a result row through
' DispListViewItem. Each row stores a Tag of source-type number, a pipe and the full path, plus
' sub-items for root label, size, time and generation. MakeListOfRestore reads these back and
' expands selected folders with ReSearchFolderAndFile into pipe-delimited job lines, which the
' restore and delete buttons hand to RestoreOrDelete.DoAction. SetBackupPath and the two settings
' objects must be set before the form loads, and the cancel button and the search loops share
' _isSearchCanceled.
Imports System.Text.RegularExpressions

Public Class frmSearch
    ''' <summary>
    ''' Root folder that SearchAndDisp walks. Load also copies it into txtSearchPath, and the path
    ''' arithmetic in SearchFile, DispListViewItem and MakeListOfRestore assumes both hold the same
    ''' text.
    ''' </summary>
    Private _SetBackupPath As String = ""
    ''' <summary>
    ''' Text the designer put in the keyword box, captured at Load. A keyword equal to it counts as
    ''' no keyword at all, both in the empty-condition check and when building search terms.
    ''' </summary>
    Private _SaveHint As String = ""
    ''' <summary>
    ''' Stays False until Load has run, so TextChanged events raised while the form initialises do
    ''' not change the keyword colour.
    ''' </summary>
    Private _IsLoaded As Boolean = False
    ''' <summary>
    ''' Media-side settings. Its encryption flag and passphrase go into the passphrase check before
    ''' a restore, and delete hands this object to DoAction. If the setter is never called, the
    ''' instance made by this initializer stays in use.
    ''' </summary>
    Private _tSeparateMedia As New ReadWriteXML.ReadWriteConfigXML.clsSeparateFile
    ''' <summary>
    ''' PC-side settings. Its passphrase goes into the passphrase check, and restore hands this
    ''' object to DoAction.
    ''' </summary>
    Private _tSeparatePC As New ReadWriteXML.ReadWriteConfigXML.clsSeparateFile
    ''' <summary>
    ''' Last sort direction chosen by a column click. It is one value for all columns, not one per
    ''' column.
    ''' </summary>
    Private _ListViewSortOrder As SortOrder = SortOrder.None
    ''' <summary>
    ''' Icons for the result rows. DispListViewItem uses index 0 for folders and index 1 for files
    ''' whose extension is not in _listExt.
    ''' </summary>
    Private _ImageListForIcon As ImageList = Nothing
    ''' <summary>
    ''' Extensions in icon order: the position of a file's extension in this list is used directly
    ''' as its image index.
    ''' </summary>
    Private _listExt As List(Of String) = Nothing
    ''' <summary>
    ''' Set by the cancel button, cleared when each search starts, and polled before every file and
    ''' subfolder. The click can be handled mid-search only because DispListViewItem pumps messages.
    ''' </summary>
    Private _isSearchCanceled As Boolean = False
    '
    Sub New(iconList As ImageList, listExt As List(Of String))
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        _ImageListForIcon = iconList
        ' Both arguments are only stored here. The image list is attached to the result view at
        ' Load, and the extension list is read for every file row added.
        _listExt = listExt
    End Sub


    ''' <summary>
    ''' 開始パス
    ''' </summary>
    ''' <remarks></remarks>
    Friend WriteOnly Property SetBackupPath() As String
        Set(ByVal value As String)
            ' Must be assigned before the form loads, because Load copies it into txtSearchPath
            ' once and does not read it again.
            _SetBackupPath = value
        End Set
    End Property


    ''' <summary>
    ''' メディア設定
    ''' </summary>
    ''' <remarks></remarks>
    Friend WriteOnly Property SetSettingMedia() As ReadWriteXML.ReadWriteConfigXML.clsSeparateFile
        Set(ByVal value As ReadWriteXML.ReadWriteConfigXML.clsSeparateFile)
            ' Replaces the object created by the field initializer. The passphrase check reads its
            ' encryption flag and passphrase.
            _tSeparateMedia = value
        End Set
    End Property
    ''' <summary>
    ''' PC設定
    ''' </summary>
    ''' <remarks></remarks>
    Friend WriteOnly Property SetSettingPC() As ReadWriteXML.ReadWriteConfigXML.clsSeparateFile
        Set(ByVal value As ReadWriteXML.ReadWriteConfigXML.clsSeparateFile)
            ' Replaces the object created by the field initializer. Its passphrase goes into the
            ' check, and the object itself is passed to DoAction on restore.
            _tSeparatePC = value
        End Set
    End Property

    ''' <summary>
    ''' ロード時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmSearch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            '---------------------------------------------
            'イメージリスト
            '---------------------------------------------
            ListViewResult.SmallImageList = _ImageListForIcon


            ' Date boxes start empty, so the range check finds no bounds until the user types
            ' some.
            txtYearS.Text = ""
            txtYearE.Text = ""
            txtMonthS.Text = ""
            txtMonthE.Text = ""
            txtDayS.Text = ""
            txtDayE.Text = ""

            ' Must be read before _IsLoaded becomes True. Any designer text in the keyword box
            ' becomes the hint that later comparisons treat as empty input.
            _SaveHint = Me.txtFreeWord.Text
            '
            txtSearchPath.Text = _SetBackupPath
            '
            _IsLoaded = True

            ' Default restore target: a folder named AirBackリストア with a yyyyMMdd subfolder under
            ' the desktop. btnRestoreOpenFolder builds the same layout under a folder the user
            ' picks.
            txtRestoreFolderPath.Text = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), "AirBackリストア\" & Now.ToString("yyyyMMdd"))

            ' Re-fits both split containers for the current screen scaling after the designer
            ' layout has been applied.
            CommonVB.CommonFunc.ReadjustSplitContainerForDpi(SplitContainer1)
            CommonVB.CommonFunc.ReadjustSplitContainerForDpi(SplitContainer2)
        Catch ex As Exception
            ' Errors are shown as a dialog whose first line is the class and method name found by
            ' reflection. The other event handlers use the same pattern.
            MessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & ex.Message, "AirBack エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' フリーワードでダメな文字が入力された場合
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtFreeWord_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFreeWord.KeyPress
        Try
            ' Backspace, '*' (wildcard) and ':' (term separator) pass through at once. On Windows
            ' both '*' and ':' are in GetInvalidFileNameChars, so without these exits the loop
            ' below would block them.
            Select Case e.KeyChar
                Case vbBack : Exit Sub
            End Select
            If (e.KeyChar = "*"c) Then Exit Sub
            If (e.KeyChar = ":"c) Then Exit Sub
            ' Key combinations with Control pass untouched, so shortcuts such as copy and paste
            ' keep working in the box.
            If (Control.ModifierKeys And Keys.Control) = Keys.Control Then Exit Sub
            '
            Dim sDat = System.IO.Path.GetInvalidFileNameChars()
            ' Any remaining character that is not allowed in a file name is swallowed by setting
            ' Handled, so it never reaches the text.
            For ii As Integer = 0 To sDat.Length - 1
                If e.KeyChar = sDat(ii) Then e.Handled = True
            Next
        Catch ex As Exception
            MessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & ex.Message, "AirBack エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' フリーワードの文字が変化した場合
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtFreeWord_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFreeWord.TextChanged
        Try
            ' Changes made before Load completes, including the designer assigning the hint text,
            ' are ignored.
            If _IsLoaded = False Then Exit Sub
            '-------------------------------------------------
            'ヒントと違う文字列である場合、黒にする
            '-------------------------------------------------
            If Not txtFreeWord.Text = _SaveHint Then txtFreeWord.ForeColor = Color.Black
        Catch ex As Exception
            MessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & ex.Message, "AirBack エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' 検索実行ボタンを押下した場合
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDoSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDoSearch.Click
        ' The inner Try reports errors. The outer Finally re-enables the controls and resets the
        ' cursor on every path, including the early Exit Sub after a failed check.
        Try
            Try
                '-------------------------------------------------------------------------------------------
                '
                '更新日付の整合性チェック
                '
                '-------------------------------------------------------------------------------------------
                If Me.chkboxIncludeUpdate.Checked = True Then
                    '-------------------------------------------------
                    'どちらかが入力されている場合
                    '-------------------------------------------------
                    If Me.txtYearS.Text <> "" Or Me.txtMonthS.Text <> "" Or Me.txtDayS.Text <> "" Then
                        'どちらかに問題がある場合
                        If Not IsDate(Me.txtYearS.Text & "/" & Me.txtMonthS.Text & "/" & Me.txtDayS.Text) Then
                            ' The three start boxes are joined as Y/M/D and tested with IsDate. A
                            ' partly filled start, such as a year alone giving 'yyyy//', fails
                            ' here and the focus goes back to the year box.
                            MessageBox.Show(Me, "検索入力日付を確認してください。", "AirBack 注意", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Me.txtYearS.Focus()
                            Exit Sub
                        End If
                    End If
                    '-------------------------------------------------
                    'どちらかが入力されている場合
                    '-------------------------------------------------
                    If Me.txtYearE.Text <> "" Or Me.txtMonthE.Text <> "" Or Me.txtDayE.Text <> "" Then
                        'どちらかに問題がある場合
                        If Not IsDate(Me.txtYearE.Text & "/" & Me.txtMonthE.Text & "/" & Me.txtDayE.Text) Then
                            ' Same rule for the end boxes, checked independently, so a start with
                            ' no end (or the reverse) is allowed.
                            MessageBox.Show(Me, "検索入力日付を確認してください。", "AirBack 注意", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Me.txtYearE.Focus()
                            Exit Sub
                        End If
                    End If
                    '-------------------------------------------------------------------------------------------
                    '
                    '指定日付の大小関係
                    '
                    '-------------------------------------------------------------------------------------------
                    If (Me.txtYearS.Text <> "" And Me.txtMonthS.Text <> "" And Me.txtDayS.Text <> "") And _
                        (Me.txtYearE.Text <> "" And Me.txtMonthE.Text <> "" And Me.txtDayE.Text <> "") Then
                        '両方が入力されている場合にチェック
                        If CDate(Me.txtYearS.Text & "/" & Me.txtMonthS.Text & "/" & Me.txtDayS.Text) _
                            > _
                           CDate(Me.txtYearE.Text & "/" & Me.txtMonthE.Text & "/" & Me.txtDayE.Text) Then
                            ' The order check runs only when all six boxes are filled. With one
                            ' side left empty, the range is open on that side and nothing is
                            ' compared.
                            MessageBox.Show(Me, "入力日付の大小関係を確認してください。", "AirBack 注意", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Me.txtYearS.Focus()
                            Exit Sub
                        End If
                    End If
                End If


                '-------------------------------------------------------------------------------------------
                '
                '何もしなくて良い場合
                '
                '-------------------------------------------------------------------------------------------
                If chkboxIncludeUpdate.Checked = False Then
                    ' Without date filtering a keyword is required, so blank or hint-only text
                    ' stops here. With date filtering on, an empty keyword becomes '*' below and
                    ' matches everything in the date range.
                    If Me.txtFreeWord.Text.Trim = "" Or Me.txtFreeWord.Text = _SaveHint Then
                        MessageBox.Show(Me, "検索条件が入力されていません。", "AirBack 注意", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                End If
                ' Cleared before each run so that a cancel from the previous search does not stop
                ' this one at once.
                _isSearchCanceled = False
                Me.Cursor = Cursors.WaitCursor
                ' Disables every action control except cancel while the search runs on the UI
                ' thread.
                EnabledControls(False)
                '-------------------------------------------------------------------------------------------
                '
                '検索
                '
                '-------------------------------------------------------------------------------------------
                Dim MyStrDiv() As String = Split(Me.txtFreeWord.Text.Trim, ":")

                ' Splitting on ':' gives one term per keyword, for example 'report:xls' gives
                ' 'report' and 'xls'. Each term runs a full tree walk that appends to the same
                ' list, so a path matching both terms appears twice.
                If MyStrDiv Is Nothing Then
                    Exit Sub
                End If
                If MyStrDiv.Length = 0 Then
                    Exit Sub
                End If
                '
                If MyStrDiv.Length = 1 Then
                    ' A single empty or hint-only term is replaced by '*'. The pattern code turns
                    ' that into '.*', which matches every path, leaving only the date range to
                    ' filter.
                    If _
                        MyStrDiv(0) = "" Or _
                        MyStrDiv(0) = _SaveHint Then
                        MyStrDiv(0) = "*"
                    End If
                End If
                '
                If Me.chkboxIncludeUpdate.Checked = True Then
                    '期間指定がある場合
                    SearchAndDisp(Me.txtYearS.Text & Me.txtMonthS.Text & Me.txtDayS.Text, Me.txtYearE.Text & Me.txtMonthE.Text & Me.txtDayE.Text, MyStrDiv)
                    '
                Else
                    '
                    SearchAndDisp("", "", MyStrDiv)
                    '
                End If
                ' The cursor is reset before the dialog. A cancelled search always reports
                ' cancellation, even if some rows were already added.
                Me.Cursor = Cursors.Default
                If _isSearchCanceled Then
                    MessageBox.Show(Me, "検索を中止しました。", "AirBack 情報", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    If Me.ListViewResult.Items.Count = 0 Then
                        MessageBox.Show(Me, "検索結果がゼロ件です。", "AirBack 情報", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        MessageBox.Show(Me, "検索が終了しました。", "AirBack 情報", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & ex.Message, "AirBack エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Finally
            EnabledControls(True)
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Only raises the flag. The search loops notice it at their next file or subfolder and unwind
    ''' without error.
    ''' </summary>
    Private Sub btnCancelSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelSearch.Click
        _isSearchCanceled = True
    End Sub

    ''' <summary>
    ''' Switches all action buttons together, with cancel always in the opposite state, so only
    ''' cancel is usable during a search.
    ''' </summary>
    Private Sub EnabledControls(ByVal isEnabled As Boolean)
        btnDoSearch.Enabled = isEnabled
        btnCancelSearch.Enabled = Not isEnabled

        Me.btnRestoreOpenFolder.Enabled = isEnabled
        Me.btnDelete.Enabled = isEnabled
        Me.btnDoRestore.Enabled = isEnabled
        Me.btnClose.Enabled = isEnabled

        '#12145 対応 Start
        '往復する
        Me.chkboxIncludeUpdate.Enabled = isEnabled
        ' The date boxes first follow the overall state. When enabling, they are then narrowed to
        ' the checkbox state, so they stay disabled after a search if date filtering is off.
        Me.txtYearS.Enabled = isEnabled
        Me.txtMonthS.Enabled = isEnabled
        Me.txtDayS.Enabled = isEnabled
        Me.txtYearE.Enabled = isEnabled
        Me.txtMonthE.Enabled = isEnabled
        Me.txtDayE.Enabled = isEnabled
        '再度設定
        Me.txtYearS.Enabled = isEnabled
        Me.txtMonthS.Enabled = isEnabled
        Me.txtDayS.Enabled = isEnabled
        Me.txtYearE.Enabled = isEnabled
        Me.txtMonthE.Enabled = isEnabled
        Me.txtDayE.Enabled = isEnabled
        '一旦設定
        If Me.chkboxIncludeUpdate.Enabled Then
            'オンのまま行くには、チェックの状態でEnabledを設定する必要がある
            Me.txtYearS.Enabled = Me.chkboxIncludeUpdate.Checked
            Me.txtMonthS.Enabled = Me.chkboxIncludeUpdate.Checked
            Me.txtDayS.Enabled = Me.chkboxIncludeUpdate.Checked
            Me.txtYearE.Enabled = Me.chkboxIncludeUpdate.Checked
            Me.txtMonthE.Enabled = Me.chkboxIncludeUpdate.Checked
            Me.txtDayE.Enabled = Me.chkboxIncludeUpdate.Checked
        End If
        '#12145 対応 End
    End Sub

    ''' <summary>
    ''' リストアを実行します。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDoRestore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDoRestore.Click
        Try
            Try
                '------------------------------------------------------------------------
                'コピーする場合、任意フォルダが空だった場合
                '------------------------------------------------------------------------
                If Me.rdbRestoreSelect2.Checked = True AndAlso Me.txtRestoreFolderPath.Text = "" Then
                    MessageBox.Show(Me, "任意フォルダが指定されていません。", "AirBack 注意", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                ' Rows to act on are the selected rows, in list order.
                Dim lstListViewCopySources As New List(Of ListViewItem)
                Dim bIsNeedPassPhrase As Boolean = False
                ' One selected row whose root column does not start with the secret-folder label
                ' is enough to require the passphrase check. If only secret-folder rows are
                ' selected, the check is skipped.
                For Each refItem As ListViewItem In Me.ListViewResult.Items
                    If refItem.Selected = False Then
                        Continue For
                    End If
                    lstListViewCopySources.Add(refItem)
                    '
                    If Not refItem.SubItems(1).Text.StartsWith("シークレットフォルダー") Then
                        bIsNeedPassPhrase = True
                    End If
                Next
                '---------------------------------------------------
                'なにも選択されていない場合
                '---------------------------------------------------
                If lstListViewCopySources.Count = 0 Then
                    MessageBox.Show(Me, "リストア対象の行を選択してください。", "AirBack 注意", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                '---------------------------------------------------
                'PassPhraseが必要かチェック
                '---------------------------------------------------
                Dim PassPhrase As String = ""
                ' The check receives the media encryption flag, the key held in modCommon and both
                ' stored passphrases. The PassPhrase local is passed in and later forwarded to
                ' DoAction, and a False result aborts the restore before any confirmation.
                If bIsNeedPassPhrase = True Then
                    Dim bRtn As Boolean = modCommon.DoCheckPassPhrase(_tSeparateMedia.IsEncryption, _
                                                         modCommon._LKey, _
                                                         _tSeparatePC.PassPhrase, _
                                                         _tSeparateMedia.PassPhrase, _
                                                         PassPhrase)
                    If bRtn = False Then
                        Exit Sub
                    End If
                End If

                ' Cancelling the confirmation leaves everything unchanged. Controls are disabled
                ' only after the user confirms.
                If MessageBox.Show(Me, "リストアを実行しますか？", "AirBack 確認", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Cancel Then Exit Sub
                '---------------------------------------------------
                'クラス準備
                '強制はStopを無視する
                '---------------------------------------------------
                EnabledControls(False)
                'すげ替える
                Dim lstForRestore As New clsListForRestoreOrDelete
                ' These counters are passed ByRef. MakeListOfRestore adds one for each listed file
                ' or folder, recursed entries included, and DoAction receives the totals.
                Dim cntFiles As Long = 0
                Dim cntFolders As Long = 0
                ' Turns the selected rows into job lines, with each selected folder expanded to
                ' its full contents.
                lstForRestore.list = MakeListOfRestore(lstListViewCopySources, cntFiles, cntFolders)
                ' With nothing to act on, the method reports and exits here. Controls come back
                ' through Finally.
                If lstForRestore Is Nothing OrElse lstForRestore.list.Count = 0 Then
                    MessageBox.Show(Me, "リストアできるものがありません。", "AirBack 注意", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                'クラス準備
                _RestoreOrDelete = New RestoreOrDelete
                'リストア実行               '戻り値は今は無視する
                _RestoreOrDelete.DoAction(RestoreOrDelete.enmActModeUI.Restore, _
                                                  lstForRestore.list, _
                                                  Me, _
                                                  _tSeparatePC, _
                                                  PassPhrase, _
                                                  Me.rdbRestoreSelect1.Checked, _
                                                  False, _
                                                  False, _
                                                  cntFiles, _
                                                  cntFolders, _
                                                  False, _
                                                  False, _
                                                  False, _
                                                  False)
                ' The worker and the list are disposed once DoAction returns, whatever it
                ' returned.
                If Not _RestoreOrDelete Is Nothing Then
                    _RestoreOrDelete.Dispose()
                End If
                If Not lstForRestore Is Nothing Then
                    lstForRestore.Dispose()
                End If
            Catch ex As Exception
                MessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & ex.Message, "AirBack エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Finally
            EnabledControls(True)
        End Try
    End Sub


    ''' <summary>
    ''' 削除
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Try
            Try
                ' Delete works only on the selected rows, and unlike restore it asks for no
                ' passphrase.
                Dim lstListViewCopySources As New List(Of ListViewItem)
                '
                For Each refItem As ListViewItem In Me.ListViewResult.Items
                    If refItem.Selected = False Then
                        Continue For
                    End If
                    lstListViewCopySources.Add(refItem)
                Next
                '
                If lstListViewCopySources.Count = 0 Then
                    MessageBox.Show(Me, "削除対象の行を選択してください。", "AirBack 注意", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                'すげ替え
                If MessageBox.Show(Me, "削除を実行しますか？", "AirBack 確認", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Cancel Then Exit Sub
                '
                EnabledControls(False)
                'すげ替える
                Dim lstForDelete As New clsListForRestoreOrDelete
                Dim cntFiles As Long = 0
                Dim cntFolders As Long = 0
                ' Delete uses the same list builder as restore. The restore-target radio and
                ' folder box still determine the destination field of each line.
                lstForDelete.list = MakeListOfRestore(lstListViewCopySources, cntFiles, cntFolders)
                lstForDelete.list.Reverse() 'フォルダはその中身を消した後に消す（MakeListOfRestoreはフォルダを中身より前に並べる）
                If lstForDelete Is Nothing OrElse lstForDelete.list.Count = 0 Then
                    MessageBox.Show(Me, "削除できるものがありません。", "AirBack 注意", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Me.Enabled = True
                    Exit Sub
                End If
                'クラス準備
                _RestoreOrDelete = New RestoreOrDelete
                '削除対象あり
                Dim bExistsDelete As Boolean
                ' Delete passes the media settings and an empty passphrase, while restore passes
                ' the PC settings. The Boolean result decides whether rows leave the list.
                bExistsDelete = _RestoreOrDelete.DoAction(RestoreOrDelete.enmActModeUI.Delete, _
                                                          lstForDelete.list, _
                                                          Me, _
                                                          _tSeparateMedia, _
                                                          "", _
                                                          Me.rdbRestoreSelect1.Checked, _
                                                          False, _
                                                          False, _
                                                          cntFiles, _
                                                          cntFolders, _
                                                          False, _
                                                          False, _
                                                          False, _
                                                          False)
                If Not _RestoreOrDelete Is Nothing Then
                    _RestoreOrDelete.Dispose()
                End If
                If Not lstForDelete Is Nothing Then
                    lstForDelete.Dispose()
                End If
                ' If DoAction reports nothing deleted, the result list is left as it was.
                If bExistsDelete = False Then
                    Exit Sub
                End If
                '削除された行を一覧から除く
                For Each refItem As ListViewItem In Me.ListViewResult.Items
                    ' Rows still selected are the ones whose paths went into the delete list.
                    If refItem.Selected = False Then
                        Continue For
                    End If
                    refItem.Remove()
                Next
            Catch ex As Exception
                MessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & ex.Message, "AirBack エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Finally
            EnabledControls(True)
        End Try
    End Sub

    ''' <summary>
    ''' リストア対象のファイルパスの情報を取得する
    ''' </summary>
    ''' <param name="SelectedListViewItems">選択されたListViewItem配列</param>
    ''' <param name="cntF">検索されたファイル数</param>
    ''' <param name="cntD">検索されたフォルダ数</param>
    ''' <returns>パス一覧</returns>
    ''' <remarks></remarks>
    Private Function MakeListOfRestore(ByVal SelectedListViewItems As List(Of ListViewItem), ByRef cntF As Long, ByRef cntD As Long) As List(Of String)
        Try
            ' Each job line has six pipe-separated fields: source type name, 0 for folder or 1 for
            ' file, source path, destination path, a literal 0, and 1 when the source lies under
            ' <search path>\SF or 0 otherwise.
            Dim retList As New List(Of String)
            '---------------------------------------------------------
            'ListView上のファイルパス一覧の取得開始
            '---------------------------------------------------------
            Dim RestoreFolder As String = ""

            ' With the second radio, the chosen folder is the destination root. Otherwise
            ' RestoreFolder stays empty, and Path.Combine returns just the relative part, so
            ' Combine('', 'a.txt') gives 'a.txt'.
            If Me.rdbRestoreSelect2.Checked Then
                RestoreFolder = Me.txtRestoreFolderPath.Text
            End If

            ' Prefix tested with StartsWith to set the last field of each line. This is a plain
            ' text comparison, so case and separators must match.
            Dim backupPath As String = IO.Path.Combine(Me.txtSearchPath.Text, "SF")

            For Each lvItem As ListViewItem In SelectedListViewItems
                ' Tag layout written by DispListViewItem: items(0) is the enum value as a number
                ' and items(1) is the full path. CType turns the number back into the enum, and
                ' ToString writes its name into the line.
                Dim items As String() = Split(lvItem.Tag.ToString, "|")
                Dim eRX77SourceType As CommonVB.CommonFunc.enmRX77SourceType = CType(items(0), CommonVB.CommonFunc.enmRX77SourceType)
                ' Column 4 holds the generation, shown blank when it was '00'. Blank is mapped
                ' back to '00' here.
                Dim Generation As String = lvItem.SubItems(4).Text
                If Generation = "" Then
                    Generation = "00"
                End If
                Dim Name As String = lvItem.SubItems(0).Text
                Dim FullName As String = items(1)
                Dim Folder As String = IO.Path.GetDirectoryName(FullName)
                ' Column 2 (size) is blank only for folder rows. This is how folders are told
                ' apart from files here.
                Dim Sz As String = lvItem.SubItems(2).Text
                '----------------------------------------------------------
                'フォルダ
                '----------------------------------------------------------
                If Sz = "" Then
                    'フォルダの場合
                    If FullName.StartsWith(backupPath) Then
                        retList.Add(eRX77SourceType.ToString & "|" & 0 & "|" & IO.Path.Combine(Folder, Name) & "|" & IO.Path.Combine(RestoreFolder, Name) & "|0|1") '0:フォルダ、1項目追加（SFからTMPへのコピーは必ず行われる）
                    Else
                        retList.Add(eRX77SourceType.ToString & "|" & 0 & "|" & IO.Path.Combine(Folder, Name) & "|" & IO.Path.Combine(RestoreFolder, Name) & "|0|0") '0:フォルダ、0項目追加しない
                    End If
                    ' The folder counts once itself. Its contents are then listed with the
                    ' folder's parent as base, so destination paths start with the folder's own
                    ' name.
                    cntD += 1
                    '定義ファイルのRestoreFolderをRestoreFolderに置き換えつつ、検索
                    ReSearchFolderAndFile(eRX77SourceType, Folder, RestoreFolder, IO.Path.Combine(Folder, Name), retList, cntF, cntD)
                    '----------------------------------------------------------
                    'ファイル
                    '----------------------------------------------------------
                Else
                    If FullName.StartsWith(backupPath) Then
                        retList.Add(eRX77SourceType.ToString & "|" & 1 & "|" & FullName & "|" & IO.Path.Combine(RestoreFolder, Name) & "|0|1") '1:ファイル、1項目追加（SFからTMPへのコピーは必ず行われる）
                    Else
                        retList.Add(eRX77SourceType.ToString & "|" & 1 & "|" & FullName & "|" & IO.Path.Combine(RestoreFolder, Name) & "|0|0") '1:ファイル、0項目追加しない
                    End If
                    cntF += 1
                End If
            Next
            ' Entries appear in the order of the selected rows, each folder followed by everything
            ' below it.
            Return retList
        Catch ex As Exception
            ' Errors are rethrown with the method name attached, and the calling button handler
            ' shows them.
            Throw New ApplicationException(ex.Message & vbCrLf & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' 指定されたフォルダに入っているファイル、フォルダをリストに追加する（再帰）
    ''' </summary>
    ''' <param name="eRX77SourceType"></param>
    ''' <param name="BackupFolder"></param>
    ''' <param name="ToRestore"></param>
    ''' <param name="StartPath"></param>
    ''' <param name="lstTmp"></param>
    ''' <param name="cntF"></param>
    ''' <param name="cntD"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ReSearchFolderAndFile(eRX77SourceType As CommonVB.CommonFunc.enmRX77SourceType, ByVal BackupFolder As String, ByVal ToRestore As String, ByVal StartPath As String, ByRef lstTmp As List(Of String), ByRef cntF As Long, ByRef cntD As Long) As Boolean
        Try
            ' The files of a folder are listed before its subfolders, and each subfolder is listed
            ' before its own contents through recursion, so a parent always comes before its
            ' children.
            Dim fld As New System.IO.DirectoryInfo(CommonVB.CommonFunc.AddFolderSlash(StartPath))
            '
            '引き渡しデータの配列定義
            Dim backuppath As String = System.IO.Path.Combine(Me.txtSearchPath.Text, "SF")
            '取得した、ファイルアイテムに対する処理
            For Each fs As System.IO.FileInfo In fld.GetFiles()
                ' The destination is the path with 'BackupFolder\' removed. With BackupFolder
                ' C:\B\X and file C:\B\X\Docs\a.txt, the rest is Docs\a.txt, combined with
                ' ToRestore.
                If fs.FullName.StartsWith(backuppath) Then
                    lstTmp.Add(eRX77SourceType.ToString & "|" & 1 & "|" & fs.FullName & "|" & IO.Path.Combine(ToRestore, fs.FullName.Replace(BackupFolder & IO.Path.DirectorySeparatorChar, "")) & "|0|1") '1:ファイル、1項目追加（SFからTMPへのコピーは必ず行われる）
                Else
                    lstTmp.Add(eRX77SourceType.ToString & "|" & 1 & "|" & fs.FullName & "|" & IO.Path.Combine(ToRestore, fs.FullName.Replace(BackupFolder & IO.Path.DirectorySeparatorChar, "")) & "|0|0") '1:ファイル、0項目追加しない
                End If
                ' Counts are shared ByRef across the whole recursion, so they total every level.
                cntF += 1
            Next
            '取得した、フォルダアイテムに対する処理
            For Each dr As System.IO.DirectoryInfo In fld.GetDirectories()
                If dr.FullName.StartsWith(backuppath) Then
                    lstTmp.Add(eRX77SourceType.ToString & "|" & 0 & "|" & dr.FullName & "|" & IO.Path.Combine(ToRestore, dr.FullName.Replace(BackupFolder & IO.Path.DirectorySeparatorChar, "")) & "|0|1") '0:フォルダ、1項目追加（SFからTMPへのコピーは必ず行われる）
                Else
                    lstTmp.Add(eRX77SourceType.ToString & "|" & 0 & "|" & dr.FullName & "|" & IO.Path.Combine(ToRestore, dr.FullName.Replace(BackupFolder & IO.Path.DirectorySeparatorChar, "")) & "|0|0") '0:フォルダ、0項目追加しない
                End If
                cntD += 1
                '再帰
                ReSearchFolderAndFile(eRX77SourceType, BackupFolder, ToRestore, dr.FullName, lstTmp, cntF, cntD)
            Next
            ' True is the only value returned. Failures surface as exceptions instead.
            Return True
        Catch ex As Exception
            Throw New ApplicationException(ex.Message & vbCrLf & System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

    ''' <summary>
    ''' 検索・表示を同時に行う
    ''' </summary>
    ''' <param name="findStart">開始日付（yyyyMMdd）</param>
    ''' <param name="findEnd">終了日付（yyyyMMdd）</param>
    ''' <param name="StrDiv">フリーワード</param>
    ''' <remarks></remarks>
    Private Sub SearchAndDisp(ByVal findStart As String, ByVal findEnd As String, Optional ByVal StrDiv() As String = Nothing)
        Try

            '情報が取れない場合
            If Not System.IO.Directory.Exists(CommonVB.CommonFunc.AddFolderSlash(Me._SetBackupPath)) = True Then
                ' A missing root ends the search without clearing the list, so earlier results
                ' stay visible.
                Exit Sub
            End If
            ' リストビュークリア
            Me.ListViewResult.Items.Clear()
            '
            For ii As Integer = 0 To StrDiv.Length - 1
                ' Blank terms, such as the middle one in 'a::b', are skipped.
                If Not StrDiv(ii).Trim = "" Then
                    SearchFile(Me._SetBackupPath, findStart, findEnd, StrDiv(ii).Trim)
                    ' A cancel stops the remaining terms as well as the current walk.
                    If _isSearchCanceled Then
                        Exit For
                    End If
                End If
            Next

        Catch ex As Exception
            ' Rethrown with the method name attached, so btnDoSearch_Click reports it.
            Throw New ApplicationException(ex.Message & vbCrLf & System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' 検索・表示を同時に行う再帰ルーチン
    ''' </summary>
    ''' <param name="SearchPath">開始パス名（BackupFolder）</param>
    ''' <param name="findStart">開始日付（yyyyMMdd）</param>
    ''' <param name="findEnd">終了日付（yyyyMMdd）</param>
    ''' <param name="StrDiv">フリーワード</param>
    ''' <remarks></remarks>
    Private Sub SearchFile(ByVal SearchPath As String, ByVal findStart As String, ByVal findEnd As String, ByVal StrDiv As String)
        ' setBackupPath below is a Static local, initialised only on the first call on this form
        ' instance. Recursive calls strip it from their paths to get the part below the root, so
        ' root C:\B and path C:\B\XX\03 give '\XX\03'.
        Try
            'Backupパスの長さ
            '###注意
            Static setBackupPath As String = SearchPath
            Dim backuppath_step As String = ""
            'Backupパスより戻った、部分パス
            Dim folder As String = ""
            'RX77元の種類を表すパス
            Dim RX77Dir As String = ""
            'オブジェクト・パス定義
            Dim RX77SourceType As CommonVB.CommonFunc.enmRX77SourceType = CommonVB.CommonFunc.enmRX77SourceType.ACT仕掛中
            Dim fs As System.IO.FileInfo = Nothing
            Dim LastFolder As String = ""
            Dim bIsTop As Boolean = False
            Dim bIsInRange As Boolean = False
            Dim files_date As String = ""
            Dim bIsMatched As Boolean = False
            Dim strPattern As String = ""
            ' An empty remainder means the root itself. Its files are not listed, and only its
            ' subfolders are searched.
            LastFolder = SearchPath.Replace(setBackupPath, "")
            If LastFolder = "" Then
                'トップフォルダでは、「仕掛中」しかないのでそれを記入
                bIsTop = True
            Else
                ' The SF folder's own files are not listed, but the jump still searches its
                ' subfolders.
                If LastFolder = IO.Path.DirectorySeparatorChar & "SF" Then
                    GoTo SearchSubFolders
                End If
                Dim s() As String = System.IO.Directory.GetFiles(SearchPath & "\")
                For ii As Integer = 0 To s.Length - 1
                    ' Checked before each file, so a cancel takes effect between files.
                    If _isSearchCanceled Then
                        Exit Sub
                    End If
                    fs = New System.IO.FileInfo(s(ii))
                    ' For a relative path such as '\XX\03\a.txt', characters 1-2 give the
                    ' source-type code 'XX' and characters 4-5 give the generation '03'. A file
                    ' therefore needs at least two folder levels above it below the root.
                    backuppath_step = fs.FullName.Replace(setBackupPath, "")
                    'BackUpFolderフォルダ直下の種類を求める
                    RX77Dir = backuppath_step.Substring(1, 2)
                    '世代を求める
                    folder = backuppath_step.Substring(4, 2)
                    'RX77Dir列挙型を求める
                    RX77SourceType = modCommon.ChgRx77SourceType(RX77Dir)
                    '検索した日数はどうか
                    bIsMatched = False
                    bIsInRange = False
                    ' The date as yyyyMMdd text. Because the width is fixed, comparing strings
                    ' orders them the same way as the dates.
                    files_date = fs.LastWriteTime.ToString("yyyyMMdd")
                    '検索語句の記号をエスケープし、「*」をワイルドカードにする
                    strPattern = StrDiv.ToLower
                    ' Worked example: keyword 'A*b.txt' is lower-cased to 'a*b.txt'. Regex.Escape
                    ' gives 'a\*b\.txt', and replacing '\*' yields 'a.*b\.txt'. Wrapped in '^.*(
                    ' ... ).*$', it matches any lower-cased full path containing that sequence.
                    strPattern = Regex.Escape(strPattern)
                    strPattern = strPattern.Replace("\*", ".*")
                    'RegEx使用
                    '文字列だけの判定の場合OK
                    If Regex.IsMatch(fs.FullName.ToLower(), "^.*(" & strPattern & ").*$") Then
                        bIsMatched = True
                    End If
                    '文字列一致の場合の再判定
                    If bIsMatched = True Then
                        ' An empty bound is open on its side, and both bounds empty pass every
                        ' date. Both ends are inclusive, so a file written on the end date still
                        ' matches.
                        If (findStart = "" And findEnd = "") = True Then
                            bIsInRange = True
                        Else
                            If (findStart <> "" And findEnd = "") = True Then
                                If findStart <= files_date Then bIsInRange = True
                            Else
                                If (findStart = "" And findEnd <> "") = True Then
                                    If files_date <= findEnd Then bIsInRange = True
                                Else
                                    If (findStart <> "" And findEnd <> "") = True Then
                                        If findStart <= files_date And files_date <= findEnd Then bIsInRange = True
                                    End If
                                End If
                            End If
                        End If
                        If bIsInRange Then
                            ' A file row gets its directory, its size in bytes and a yyyy/MM/dd
                            ' HH:mm time. DispListViewItem re-formats that time with seconds,
                            ' which then show as zero.
                            DispListViewItem(fs.Name, System.IO.Path.GetDirectoryName(fs.FullName), fs.Length, fs.LastWriteTime.ToString("yyyy/MM/dd HH:mm"), folder, RX77SourceType)
                        End If
                    End If
                Next
            End If
SearchSubFolders:
            'BackupFolder下のフルパス（固定フォルダ名付き）
            Dim dr As New System.IO.DirectoryInfo(CommonVB.CommonFunc.AddFolderSlash(SearchPath))
            Dim TargetPath As String = ""
            '再帰呼び出し
            If dr.GetDirectories().Length = 0 Then
                ' A folder with no subfolders ends the recursion here.
                Exit Sub
            End If
            For Each subFolder As System.IO.DirectoryInfo In dr.GetDirectories()
                If _isSearchCanceled Then
                    Exit Sub
                End If
                ' At the root, the TMP and RM folders are skipped entirely, contents included.
                ' Elsewhere, folders with those names are searched as usual.
                If bIsTop Then
                    '除外する一時フォルダ(TMP、RM)
                    If subFolder.Name = "TMP" Or subFolder.Name = "RM" Then Continue For
                End If

                ' The subfolder path relative to the root, with '\' separators and in upper case.
                ' C:\B\xx\03 becomes 'XX\03', ready to compare with the FIX_DIR entries.
                TargetPath = subFolder.FullName.Replace(IO.Path.DirectorySeparatorChar, "\"c).Replace(CommonVB.CommonFunc.AddFolderSlash(setBackupPath.Replace(IO.Path.DirectorySeparatorChar, "\"c)), "").ToUpper
                '
                For ii As Integer = 0 To modCommon.FIX_DIR.Length - 1
                    ' For FIX_DIR entries 0 to 6 and 17, a folder equal to the entry, or to the
                    ' entry plus one two-digit subfolder, is not listed itself. NextFolder still
                    ' recurses into it.
                    If 0 <= ii And ii <= 6 Or ii = 17 Then
                        '固定フォルダ名
                        If TargetPath = modCommon.FIX_DIR(ii) Then
                            GoTo NextFolder
                        End If
                        If System.Text.RegularExpressions.Regex.IsMatch(TargetPath, "^" & modCommon.FIX_DIR(ii) & "\\[0-9][0-9]$") Then
                            GoTo NextFolder
                        End If
                    End If
                Next
                '---------------------------------------------------------
                '検索文字列
                bIsMatched = False
                strPattern = StrDiv.ToLower
                strPattern = Regex.Escape(strPattern)
                strPattern = strPattern.Replace("\*", ".*")
                'RegEx使用
                '文字列だけの判定の場合OK
                If Regex.IsMatch(TargetPath.ToLower(), "^.*(" & strPattern & ").*$") Then
                    bIsMatched = True
                End If
                '文字列一致の場合の再判定
                If bIsMatched = True Then
                    backuppath_step = subFolder.FullName.Replace(setBackupPath, "")
                    RX77Dir = backuppath_step.Substring(1, 2)
                    ' A folder one level below the root, such as '\XX', is shorter than six
                    ' characters and gets no generation.
                    If backuppath_step.Length < 6 Then
                        folder = ""
                    Else
                        folder = backuppath_step.Substring(4, 2)
                    End If
                    'Rx77Dir列挙型を求める
                    RX77SourceType = modCommon.ChgRx77SourceType(RX77Dir)

                    bIsInRange = False
                    ' Same inclusive, open-ended range rule as for files, applied to the folder's
                    ' own last write time.
                    files_date = subFolder.LastWriteTime.ToString("yyyyMMdd")
                    If (findStart = "" And findEnd = "") = True Then
                        bIsInRange = True
                    Else
                        If (findStart <> "" And findEnd = "") = True Then
                            If findStart <= files_date Then bIsInRange = True
                        Else
                            If (findStart = "" And findEnd <> "") = True Then
                                If files_date <= findEnd Then bIsInRange = True
                            Else
                                If (findStart <> "" And findEnd <> "") = True Then
                                    If findStart <= files_date And files_date <= findEnd Then bIsInRange = True
                                End If
                            End If
                        End If
                    End If
                    If bIsInRange Then
                        ' Size -1 marks a folder. The time is passed as the default DateTime text
                        ' and parsed back in DispListViewItem.
                        DispListViewItem(subFolder.Name, System.IO.Path.GetDirectoryName(subFolder.FullName), -1, subFolder.LastWriteTime.ToString, folder, RX77SourceType)
                    End If
                End If
' Every subfolder that reaches this point is searched recursively, whether it matched or not.
NextFolder:
                '再帰
                SearchFile(subFolder.FullName, findStart, findEnd, StrDiv)
            Next
        Catch ex As Exception
            ' Errors from any depth are rethrown with the method name and pass up through each
            ' recursion level.
            Throw New ApplicationException(ex.Message & vbCrLf & System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' フォルダ、ファイルの内容は1行
    ''' </summary>
    ''' <param name="nameObj">名称</param>
    ''' <param name="pathFolder">フォルダ名（名称のフルパス）</param>
    ''' <param name="length">long=-1:フォルダ</param>
    ''' <param name="updateTime">更新日時</param>
    ''' <param name="generation">世代</param>
    ''' <param name="eRX77SourceType">WC,ACT,etc.</param>
    ''' <returns>True:成功</returns>
    ''' <remarks></remarks>
    Private Function DispListViewItem(ByVal nameObj As String, ByVal pathFolder As String, ByVal length As Long, ByVal updateTime As String, ByVal generation As String, ByVal eRX77SourceType As CommonVB.CommonFunc.enmRX77SourceType) As Boolean
        Try
            Dim newRootFolder As String = ""
            ' Rows are keyed by their 1-based position. The image index passed to Add is replaced
            ' a few lines below.
            Dim nextCount As Integer = Me.ListViewResult.Items.Count
            Me.ListViewResult.Items.Add((nextCount + 1).ToString, nameObj, nextCount)
            '
            Dim idx As Integer
            ' Folders always get image 0. Files get their extension's position in _listExt,
            ' matched exactly and including the leading dot that GetExtension returns, and image 1
            ' when it is not found.
            If length < 0 Then
                'Folder
                idx = 0
            Else
                'File
                idx = _listExt.IndexOf(System.IO.Path.GetExtension(nameObj))
                If idx < 0 Then
                    idx = 1
                End If
            End If
            ' The Tag written next, '<enum number>|<full path>', is the string MakeListOfRestore
            ' splits on '|'.
            ListViewResult.Items(ListViewResult.Items.Count - 1).ImageIndex = idx
            '
            ListViewResult.Items(ListViewResult.Items.Count - 1).Tag = CInt(eRX77SourceType).ToString & "|" & IO.Path.Combine(pathFolder, nameObj)
            '
            newRootFolder = pathFolder.Replace(Me.txtSearchPath.Text, "")
            ' A folder below the search path, such as '\XX\03', gives the two-character code 'XX'
            ' that selects the root label. Rows directly in the search path keep an empty code and
            ' fall to Case Else.
            If newRootFolder <> "" Then newRootFolder = newRootFolder.Substring(1, 2)
            ' 下の比較は区切りを "\" で組むので、検索パスより下の区切り (Mono の FullName では "/") を "\" にそろえる
            pathFolder = Me.txtSearchPath.Text & pathFolder.Substring(Me.txtSearchPath.Text.Length).Replace(IO.Path.DirectorySeparatorChar, "\"c)
            ' For FIX_DIR 0 and 1, the column shows the path below '<code>\<generation>\'. For 2
            ' to 6 and 17, a label replaces the '<code>\<generation>' prefix. Any other code shows
            ' the full folder path.
            Select Case newRootFolder
                Case modCommon.FIX_DIR(0), modCommon.FIX_DIR(1)
                    '--------------------------------------
                    'WCとACTの場合
                    '--------------------------------------
                    newRootFolder = pathFolder.Replace(Me.txtSearchPath.Text & "\" & newRootFolder & "\" & generation & "\", "")
                Case modCommon.FIX_DIR(6)
                    newRootFolder = CommonVB.CommonFunc.BackupKind(0) & pathFolder.Replace(Me.txtSearchPath.Text & "\" & newRootFolder & "\" & generation, "")
                Case modCommon.FIX_DIR(2)
                    newRootFolder = CommonVB.CommonFunc.BackupKind(1) & pathFolder.Replace(Me.txtSearchPath.Text & "\" & newRootFolder & "\" & generation, "")
                Case modCommon.FIX_DIR(3)
                    newRootFolder = CommonVB.CommonFunc.BackupKind(2) & pathFolder.Replace(Me.txtSearchPath.Text & "\" & newRootFolder & "\" & generation, "")
                Case modCommon.FIX_DIR(4)
                    newRootFolder = CommonVB.CommonFunc.BackupKind(3) & pathFolder.Replace(Me.txtSearchPath.Text & "\" & newRootFolder & "\" & generation, "")
                Case modCommon.FIX_DIR(5)
                    newRootFolder = CommonVB.CommonFunc.BackupKind(4) & pathFolder.Replace(Me.txtSearchPath.Text & "\" & newRootFolder & "\" & generation, "")
                ' Rows under FIX_DIR(17) start with this label. btnDoRestore_Click checks that
                ' prefix to decide whether a passphrase is needed.
                Case modCommon.FIX_DIR(17)
                    newRootFolder = "シークレットフォルダー" & pathFolder.Replace(Me.txtSearchPath.Text & "\" & newRootFolder & "\" & generation, "")
                Case Else
                    newRootFolder = pathFolder
            End Select
            'Rootフォルダ
            ListViewResult.Items(ListViewResult.Items.Count - 1).SubItems.Add(newRootFolder)
            ' Folders, marked by length -1, leave the size column blank, and MakeListOfRestore
            ' relies on that. Files show the first string CnvUnit returns.
            If length <> -1 Then
                '----------------------------------------------------------------------------------------------------------
                'Ap.換算されたサイズを求める
                '----------------------------------------------------------------------------------------------------------
                'サイズ関連を求めるRoutine
                Dim s() As String = CommonVB.CommonFunc.CnvUnit(CommonVB.CommonFunc.enmCalUnitType.B, CULng(length), CULng(length))
                'サイズ
                ListViewResult.Items(ListViewResult.Items.Count - 1).SubItems.Add(s(0))
            Else
                ListViewResult.Items(ListViewResult.Items.Count - 1).SubItems.Add("")
            End If
            '更新日時
            If IsDate(updateTime) = True Then
                ' Shown as yyyy/MM/dd H:mm:ss. Text that IsDate rejects leaves the column blank.
                ListViewResult.Items(ListViewResult.Items.Count - 1).SubItems.Add(CDate(updateTime).ToString("yyyy/MM/dd H:mm:ss"))
            Else
                '更新日時
                ListViewResult.Items(ListViewResult.Items.Count - 1).SubItems.Add("")
            End If

            '----------------------------------------------------------------------------------------------------------
            'Ap.世代を求める
            '----------------------------------------------------------------------------------------------------------
            Select Case generation
                ' Generation '00' is shown blank, and MakeListOfRestore turns blank back into
                ' '00'.
                Case "00"
                    ListViewResult.Items(ListViewResult.Items.Count - 1).SubItems.Add("")
                Case Else
                    ListViewResult.Items(ListViewResult.Items.Count - 1).SubItems.Add(generation)
            End Select
            '
            Me.ListViewResult.EnsureVisible(Me.ListViewResult.Items.Count - 1)

            ' Lets the form repaint and handle the cancel click between rows, since the search
            ' runs on the UI thread.
            Application.DoEvents()
            Return True
        Catch ex As Exception
            ' Any failure while adding a row is reported only as False, and the search does not
            ' check the result.
            Return False
        End Try
    End Function

    Private Sub txtFreeWord_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtFreeWord.MouseClick
        Try
            ' The box is cleared only when it holds exactly this literal text. Any other content
            ' is kept.
            If Me.txtFreeWord.Text = "ここに検索キーワードを入力してください" Then
                Me.txtFreeWord.Text = Me.txtFreeWord.Text.Replace("ここに検索キーワードを入力してください", "")
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Closing is disabled during a search through EnabledControls, so the form cannot close
        ' mid-walk from this button.
        Me.Close()
    End Sub

    Private Sub rdbRestoreSelect_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
                            rdbRestoreSelect1.CheckedChanged, _
                            rdbRestoreSelect2.CheckedChanged
        Try

            ' Only the radio that became checked acts, and the event for the one being unchecked
            ' changes nothing. Option 1 disables the folder box and browse button, and option 2
            ' enables them.
            Select Case True
                Case sender Is Me.rdbRestoreSelect1
                    '---------------------------------------------
                    'ON/OFF
                    '---------------------------------------------
                    If Me.rdbRestoreSelect1.Checked Then
                        Me.btnRestoreOpenFolder.Enabled = False
                        Me.txtRestoreFolderPath.Enabled = False
                    End If
                    '
                Case sender Is Me.rdbRestoreSelect2
                    '---------------------------------------------
                    'ON/OFF
                    '---------------------------------------------
                    If Me.rdbRestoreSelect2.Checked Then
                        Me.btnRestoreOpenFolder.Enabled = True
                        Me.txtRestoreFolderPath.Enabled = True
                    End If
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & ex.Message, "AirBack エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' フォルダ参照ボタン押下時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnRestoreOpenFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestoreOpenFolder.Click
        Try
            Dim fdl As New FolderBrowserDialog
            fdl.Description = "任意のフォルダを指定してください。"
            fdl.RootFolder = Environment.SpecialFolder.MyComputer
            ' Cancel keeps the previous path. On OK, the chosen folder gets the same
            ' AirBackリストア\yyyyMMdd suffix as the Load default.
            If fdl.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                txtRestoreFolderPath.Text = System.IO.Path.Combine(fdl.SelectedPath, "AirBackリストア\" & Now.ToString("yyyyMMdd"))
            End If
            ' The dialog is disposed only when no exception is thrown before this point.
            fdl.Dispose()
        Catch ex As Exception
            MessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & ex.Message, "AirBack エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' ListViewのコラムがクリックされた場合
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ListViewResult_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListViewResult.ColumnClick
        Try
            '--------------------------------------------------------------------------
            '降順、昇順を決定する
            '--------------------------------------------------------------------------
            Select Case _ListViewSortOrder
                ' The first click sorts in descending order, and later clicks alternate. The
                ' direction is shared by all columns, so clicking a different column also flips
                ' it.
                Case SortOrder.None : _ListViewSortOrder = SortOrder.Descending
                Case SortOrder.Ascending : _ListViewSortOrder = SortOrder.Descending
                Case SortOrder.Descending : _ListViewSortOrder = SortOrder.Ascending
            End Select
            '--------------------------------------------------------------------------
            'ソート順の問題で、0の場合、Ascending、
            '--------------------------------------------------------------------------
            Dim SortMode As CommonVB.ListViewItemComparer.enmSortItem = CommonVB.ListViewItemComparer.enmSortItem.Other
            ' Columns 0, 2 and 3 get name, size and date-time comparison. Columns 1 and 4 use the
            ' comparer's Other mode.
            Select Case e.Column
                Case 0 : SortMode = CommonVB.ListViewItemComparer.enmSortItem.Name
                Case 2 : SortMode = CommonVB.ListViewItemComparer.enmSortItem.Size
                Case 3 : SortMode = CommonVB.ListViewItemComparer.enmSortItem.DateTime
            End Select
            ' Assigning the comparer sorts the rows at once. Clearing it right after keeps that
            ' order without leaving the comparer attached for later changes to the list.
            Me.ListViewResult.ListViewItemSorter = New CommonVB.ListViewItemComparer(e.Column, _ListViewSortOrder, SortMode)
            Me.ListViewResult.ListViewItemSorter = Nothing
        Catch ex As Exception
            MessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & ex.Message, "AirBack エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub chkboxIncludeUpdate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkboxIncludeUpdate.CheckedChanged
        ' The date boxes and their separator labels follow the checkbox. EnabledControls applies
        ' the same rule again after each search.
        Dim bFlg As Boolean = Me.chkboxIncludeUpdate.Checked
        Me.txtYearS.Enabled = bFlg
        Me.txtYearE.Enabled = bFlg
        Me.txtMonthS.Enabled = bFlg
        Me.txtMonthE.Enabled = bFlg
        Me.txtDayS.Enabled = bFlg
        Me.txtDayE.Enabled = bFlg
        '固定記号
        Me.lblFixSlash1.Enabled = bFlg
        Me.lblFixSlash2.Enabled = bFlg
        Me.lblFixSlash3.Enabled = bFlg
        Me.lblFixSlash4.Enabled = bFlg
        Me.lblFixFromTo.Enabled = bFlg
    End Sub

    Private Sub txtUpdate_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtYearE.KeyPress, txtYearS.KeyPress, txtMonthE.KeyPress, txtMonthS.KeyPress, txtDayE.KeyPress, txtDayS.KeyPress
        ' Only digits and backspace are accepted. Every other key press is swallowed.
        If ((e.KeyChar < "0"c Or e.KeyChar > "9"c) And e.KeyChar <> vbBack) Then e.Handled = True
    End Sub

    Private Sub txtUpdate_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtYearE.LostFocus, txtYearS.LostFocus, txtMonthE.LostFocus, txtMonthS.LostFocus, txtDayE.LostFocus, txtDayS.LostFocus
        Dim s As String = CType(sender, TextBox).Text
        ' A blank box is left as it is, so an empty side of the range stays empty.
        If s.Trim = "" Then Exit Sub
        '
        Select Case True
            Case sender Is txtYearS Or sender Is txtYearE
                ' Years are padded to four digits and months and days to two, so '7' becomes
                ' '0007' or '07'. The joined start and end values are then eight-digit yyyyMMdd
                ' strings that compare correctly as text.
                CType(sender, TextBox).Text = CInt(s).ToString("0000")
            Case Else
                CType(sender, TextBox).Text = CInt(s).ToString("00")
        End Select
    End Sub

End Class
