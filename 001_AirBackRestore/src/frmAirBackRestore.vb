' Drives the restore window. On load it runs the shell's assoc command to learn the registered
' file extensions, then builds a matching icon list and type-name list before preparing the
' controls and the backup tree. Choosing a backup set reads its configuration into the settings
' fields, adds or removes the secret-folder tree node, and reselects the first node. Selecting a
' node resets the generation controls and refills the restore list, while the next-generation and
' last-generation buttons step a counter kept in labels and refill the list. Closing asks for
' confirmation and renames the working log file with a timestamp.
Imports System.IO
Imports System.Text
Imports System.Diagnostics
Imports System.Runtime.InteropServices
Imports AccessLog.AccessLog
imports ReadWriteXML.ReadWriteConfigXML
Imports CommonVB
Imports CommonVB.CommonFunc
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmAirBackRestore
    Inherits System.Windows.Forms.Form

    '構成情報プロパティ定義
    Private _SettingMainPC As clsSettingMain = Nothing
    ''' <summary>
    ''' In stand-alone mode the PC copy above is a clone of this object; otherwise the PC copy comes
    ''' from _SetPath and this one from the set's RI\&lt;user&gt; folder.
    ''' </summary>
    Private _SettingMain As clsSettingMain = Nothing
    ''' <summary>
    ''' Stays Nothing until a set's configuration is read; the set-change handler and the generation
    ''' buttons stop early while it is Nothing.
    ''' </summary>
    Private _SettingsSeparate As clsSeparateSettings() = Nothing

    Private _ListViewSortOrder As SortOrder = Windows.Forms.SortOrder.None
    Private _ListViewHitPoint As Point

    ''' <summary>
    ''' Position 0 is "&lt;FOLDER&gt;" and position 1 is "&lt;UNKNOWN&gt;". After that comes one
    ''' lowercase extension per assoc line, or an empty string for a line without "=".
    ''' </summary>
    Private _listExt As List(Of String) = Nothing
    ''' <summary>
    ''' Filled by SetIconToImageList, one type name per entry of _listExt, appended in the same
    ''' order as the images in ImageListForIcon.
    ''' </summary>
    Private _listKindName As List(Of String) = Nothing

    Private components As System.ComponentModel.IContainer
    Friend WithEvents PanelRestore1 As System.Windows.Forms.Panel
    Friend WithEvents lblHit As System.Windows.Forms.Label
    Friend WithEvents lblFolderKeep As System.Windows.Forms.Label
    Friend WithEvents btnDoDelete As GrapeCity.Win.Buttons.GcButton
    Friend WithEvents btnDoRestore As GrapeCity.Win.Buttons.GcButton
    Friend WithEvents grpBoxPanel3Dst As System.Windows.Forms.GroupBox
    Friend WithEvents txtRestoreFolderPath As System.Windows.Forms.TextBox
    Friend WithEvents rdbRestoreSelect2 As System.Windows.Forms.RadioButton
    Friend WithEvents rdbRestoreSelect1 As System.Windows.Forms.RadioButton
    Friend WithEvents btnRestoreOpenFolder As GrapeCity.Win.Buttons.GcButton
    Friend WithEvents grpBoxPanel3Src As System.Windows.Forms.GroupBox
    Friend WithEvents picIcon As System.Windows.Forms.PictureBox
    Friend WithEvents btnUpperFolder As GrapeCity.Win.Buttons.GcButton
    Friend WithEvents btnSelectNone As GrapeCity.Win.Buttons.GcButton
    Friend WithEvents btnSelectAll As GrapeCity.Win.Buttons.GcButton
    Friend WithEvents ListViewRestore2 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader21 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblGeneration As System.Windows.Forms.Label
    Friend WithEvents btnPanel4Rev As GrapeCity.Win.Buttons.GcButton
    Friend WithEvents btnPanel4For As GrapeCity.Win.Buttons.GcButton
    Friend WithEvents lblPanel3Fix1 As System.Windows.Forms.Label
    Friend WithEvents btnPanel4Next As GrapeCity.Win.Buttons.GcButton
    Friend WithEvents btnPanel4Prev As GrapeCity.Win.Buttons.GcButton
    Friend WithEvents btnPanel4Search As GrapeCity.Win.Buttons.GcButton
    Friend WithEvents ListViewRestore1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader11 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader12 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader13 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader14 As System.Windows.Forms.ColumnHeader
    Friend WithEvents TreeViewRestore As System.Windows.Forms.TreeView
    Friend WithEvents btnEnd As GrapeCity.Win.Buttons.GcButton
    Friend WithEvents lblPanel3Fix2 As System.Windows.Forms.Label
    Friend WithEvents ImageListForTreeView As System.Windows.Forms.ImageList
    Friend WithEvents ImageListForIcon As System.Windows.Forms.ImageList
    Friend WithEvents cmbSelBackupSet As System.Windows.Forms.ComboBox
    Friend WithEvents ImageListForSelect As System.Windows.Forms.ImageList
    Friend WithEvents btnLog As GrapeCity.Win.Buttons.GcButton
    Friend WithEvents ToolTipUser As System.Windows.Forms.ToolTip
    Friend WithEvents btnLowerFolder As GrapeCity.Win.Buttons.GcButton
    Friend WithEvents lblCntGen As System.Windows.Forms.Label
    Friend WithEvents lblMax As System.Windows.Forms.Label
    Friend WithEvents lblMin As System.Windows.Forms.Label
    Friend WithEvents ImageListExt As System.Windows.Forms.ImageList

    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

    Private Shared _outputErr As String = ""
    Private Shared _outputStd As String = ""

    Sub New()

        ' この呼び出しは、windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub
    ''' <summary>
    ''' Forwards the result code to _RestoreOrDelete; the call is dropped while that object is
    ''' Nothing.
    ''' </summary>
    Sub SetRstResult(ByVal iRet As Integer)
        If _RestoreOrDelete IsNot Nothing Then
            _RestoreOrDelete.SetRstResult = iRet
        End If
    End Sub
    Sub SetRstReady(ByVal IsReady As Boolean)
        If _RestoreOrDelete IsNot Nothing Then
            _RestoreOrDelete.SetRstReady = IsReady
        End If
    End Sub
    Private Sub frmAirBackRestore_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' The wait dialog is shown modelessly, and DoEvents lets it paint before the extension
        ' scan blocks the UI thread. Finally closes it whether loading succeeds or fails.
        Dim frmWait As New dlgWait
        Try
            frmWait.Show()
            Application.DoEvents()

            Dim VERSION As System.Version = My.Application.Info.Version
            Me.Text = Me.Text & "   Version " & VERSION.Major.ToString & "." & VERSION.Minor.ToString & "." & VERSION.Build.ToString
            VERSION = Nothing

            'インストールされているファイル拡張子のアイコンを、イメージリストにセットする
            _listExt = GetFileExtList()
            ' The list must exist before the ByRef call below, because that call appends to it
            ' rather than creating it.
            _listKindName = New List(Of String)
            SetIconToImageList(_listExt, _listKindName)

            'コントロールを初期化

            InitControl()
            DispTreeNode()

            GetFolderRI()

            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            ' The message starts with class and method, e.g.
            ' "frmAirBackRestore:frmAirBackRestore_Load", and is followed by the exception text.
            MessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & ex.Message, "AirBack エラー", _
            MessageBoxButtons.OK, MessageBoxIcon.Stop)
        Finally
            If frmWait IsNot Nothing Then
                frmWait.Close()
                frmWait = Nothing
            End If
        End Try


    End Sub

    Private Sub frmAirBackRestore_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If MessageBox.Show(Me, "AirBack リストア を終了しますか？", "AirBack 確認", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Cancel Then
            e.Cancel = True
        Else
            ' The log stays in the directory of _TmpFile and is renamed with a 14-digit local
            ' timestamp in yyyyMMddHHmmss form.
            Dim DstLogFile As String = Path.Combine(Path.GetDirectoryName(_TmpFile), "AirBackRestore_" & Now.ToString("yyyyMMddHHmmss") & ".log")
            File.Move(_TmpFile, DstLogFile)
        End If
    End Sub

    Private Sub frmAirBackRestore_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            ' Ends the application once this form has closed; any exception is ignored.
            Application.Exit()

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns Nothing if the temp file is missing. Otherwise entries are offset by two from the
    ''' assoc lines, because the folder and unknown markers take positions 0 and 1.
    ''' </summary>
    Private Function GetFileExtList() As List(Of String)
        'ファイル拡張子・拡張子に対するプログラムの関連付けをリストにして返す

        Dim RetList As List(Of String)

        'テンポラリファイル名を取得する
        Dim tempPath As String = System.IO.Path.GetTempFileName()

        ' The output goes to the temp file through cmd's ">" in the argument string, not through
        ' redirected process streams.
        Dim dp As New System.Diagnostics.ProcessStartInfo
        dp.FileName = "cmd.exe"
        dp.RedirectStandardInput = False
        dp.RedirectStandardOutput = False
        dp.UseShellExecute = False
        dp.WindowStyle = ProcessWindowStyle.Hidden
        dp.CreateNoWindow = True


        '//assocコマンドで、拡張子とプログラム関連付けのリスト生成し、テンポラリファイルに出力する
        dp.Arguments = "/C assoc > """ & tempPath & """"
        Dim p As Process = Process.Start(dp)
        ' Waits at most 30 seconds, and the file is read afterwards whether or not assoc has
        ' finished.
        p.WaitForExit(30000)
        p.Dispose()
        If File.Exists(tempPath) = False Then
            Return Nothing
        Else

            Dim listExt As New List(Of String)
            Dim listExtRet As New List(Of String)
            Dim reader As System.IO.StreamReader
            ' The output is read as Shift-JIS, one entry per line until Peek reports the end.
            reader = New StreamReader(tempPath, System.Text.Encoding.GetEncoding("Shift-JIS"))
            While reader.Peek() > -1
                listExt.Add(reader.ReadLine())
            End While
            reader.Close()

            'リストを解析し、拡張子のリストを作成する
            listExtRet.Add("<FOLDER>")
            listExtRet.Add("<UNKNOWN>")
            Dim sRet() As String
            Dim i As Integer
            For i = 0 To listExt.Count - 1
                ' ".TXT=txtfile" splits into two parts, so ".txt" is added. A line without "="
                ' adds an empty string, which keeps every assoc line at its own position.
                sRet = Split(listExt.Item(i), "=")
                If sRet.Length > 1 Then
                    listExtRet.Add(sRet(0).ToLower) '拡張子がキーの場合は登録
                Else
                    listExtRet.Add("") '拡張子キー以外はスキップの印を登録
                End If
            Next i

            '一時ファイル削除
            System.IO.File.Delete(tempPath)
            ' The temp file is deleted only on this path, after it has been read.
            Return listExtRet
        End If

    End Function
    ''' <summary>
    ''' Returns False without touching either list when listExt is Nothing or empty. Otherwise it
    ''' appends one image and one type name per entry of listExt, in its order.
    ''' </summary>
    Private Function SetIconToImageList(ByVal listExt As List(Of String), ByRef listKindName As List(Of String)) As Boolean

        'ファイル拡張子のリストに対応するアイコンをイメージリストにセットする
        If listExt Is Nothing Then Return False
        If listExt.Count = 0 Then Return False
        ' Positions 0 and 1 get fixed images from ImageListExt items 0 and 2, matching the folder
        ' and unknown markers, so the loop skips them.
        ImageListForIcon.Images.Add(ImageListExt.Images.Item(0))
        ImageListForIcon.Images.Add(ImageListExt.Images.Item(2))

        listKindName.Add("ファイル フォルダ－")
        listKindName.Add("不明")
        Dim sfi As SHFILEINFO
        Dim sicon As Icon
        Dim sExt As String
        Dim pszPath As IntPtr
        For i = 0 To listExt.Count - 1
            If i = 0 Or i = 1 Then Continue For
            sfi = New SHFILEINFO
            ' ".txt" becomes "*.txt". An empty placeholder becomes "*", which still gets an image
            ' and a type name so the positions stay aligned.
            sExt = "*" & listExt.Item(i)
            '第一引数にはファイル名を指定する。
            pszPath = SHGetFileInfoW(sExt, 0, sfi, Marshal.SizeOf(sfi), &H511)
            ' A zero return means the shell gave no information, so the unknown image is used. The
            ' type name is then read from the freshly created SHFILEINFO.
            If pszPath.Equals(System.IntPtr.Zero) Then
                ImageListForIcon.Images.Add(ImageListExt.Images.Item(2))
            Else
                sicon = Icon.FromHandle(sfi.hIcon)
                If sicon Is Nothing = False Then
                    ImageListForIcon.Images.Add(sicon)
                Else
                    ImageListForIcon.Images.Add((SystemIcons.Error))
                End If
                ' The image list keeps its own copy, so the shell's icon handle is released here.
                DestroyIcon(sfi.hIcon)
            End If
            listKindName.Add(sfi.szTypeName)
        Next i

        Return True


    End Function
    Private Sub cmbSelBackupSet_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSelBackupSet.SelectedIndexChanged
        Try
            ' Lists, tooltip and settings are cleared first, so a failed read leaves nothing from
            ' the previous set on screen.
            ListViewRestore1.Items.Clear()
            ListViewRestore2.Items.Clear()
            Me.ToolTipUser.SetToolTip(cmbSelBackupSet, "")
            _SettingMain = Nothing
            _SettingsSeparate = Nothing

            ' Both non-stand-alone reads receive _SettingsSeparate: the first with the PC copy
            ' from _SetPath, the second with the user settings from <set>\RI\<user name>.
            If _isStandAlone Then
                Call ReadConfig(cmbSelBackupSet.Text, _SettingMain, _SettingsSeparate)
                _SettingMainPC = _SettingMain.CloneCopy
            Else
                Call ReadConfigOnlyOne(_SetPath, cmbSelBackupSet.Text, _SettingMainPC, _SettingsSeparate)
                Call ReadConfigOnlyOne(cmbSelBackupSet.Text & "\RI\" & Environment.UserName, cmbSelBackupSet.Text, _SettingMain, _SettingsSeparate)
            End If

            Dim SrcFolder As String = ""
            If _isStandAlone Then
                SrcFolder = cmbSelBackupSet.Text
                SrcFolder = Path.Combine(SrcFolder, "SF")
            Else
                SrcFolder = Path.Combine(cmbSelBackupSet.Text, "RI")
                SrcFolder = Path.Combine(SrcFolder, Environment.UserName)
                SrcFolder = Path.Combine(SrcFolder, "SF")
            End If
            ' Only top-level nodes are searched. The SF node is added once while its folder exists
            ' and is removed by key when the folder is gone.
            Dim nodes() As TreeNode = TreeViewRestore.Nodes.Find("SF", False)

            If Directory.Exists(SrcFolder) Then
                If nodes.Length = 0 Then
                    TreeViewRestore.Nodes.Add(CommonVB.CommonFunc.enmBackupKind.SF.ToString, "シークレットフォルダー")
                    TreeViewRestore.Nodes(TreeViewRestore.Nodes.Count - 1).ImageIndex = CommonVB.CommonFunc.enmImageList._SIFIconImageIndex + 1
                    TreeViewRestore.Nodes(TreeViewRestore.Nodes.Count - 1).SelectedImageIndex = CommonVB.CommonFunc.enmImageList._SIFIconImageIndex + 1
                    TreeViewRestore.Nodes(TreeViewRestore.Nodes.Count - 1).Tag = ""
                End If
            Else
                If nodes.Length > 0 Then
                    TreeViewRestore.Nodes.RemoveByKey("SF")
                End If
            End If


            If _SettingsSeparate Is Nothing Then Return
            If TreeViewRestore.Nodes.Count > 0 Then
                ' Clearing the selection first makes AfterSelect fire even when node 0 was already
                ' selected, which refills the list for the new set.
                TreeViewRestore.SelectedNode = Nothing
                TreeViewRestore.SelectedNode = TreeViewRestore.Nodes(0)
            End If

            ' The tooltip shows only the last path part, e.g. "D:\Backup\Set1" shows "Set1".
            Me.ToolTipUser.SetToolTip(cmbSelBackupSet, IO.Path.GetFileName(cmbSelBackupSet.SelectedItem.ToString))

        Catch ex As Exception
            MessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & ex.Message, "AirBack エラー", _
                MessageBoxButtons.OK, MessageBoxIcon.Stop)
        End Try

    End Sub
    Private Sub TreeViewRestore_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewRestore.AfterSelect


        Try
            ' The Tag of the top-level "任意のフォルダ" node is cleared whenever another node is
            ' selected, so its value lasts only while that node stays selected.
            If TreeViewRestore.SelectedNode.Text <> "任意のフォルダ" Then
                For Each node As TreeNode In TreeViewRestore.Nodes()
                    If node.Text = "任意のフォルダ" Then
                        node.Tag = ""
                        Exit For
                    End If
                Next
            End If

            ' Runs before the early return, so the generation controls are reset even when no
            ' settings are loaded.
            Call ResetControlGeneration()

            If _SettingMain Is Nothing Then Return

            Dim gen As Integer = -1
            Dim sTagShort As String = ""

            ' gen starts at -1 and sTagShort starts empty. Both go to DispListViewRestore and then
            ' to SetBackupGeneration along with the node text.
            DispListViewRestore(e.Node, gen, sTagShort)
            SetBackupGeneration(gen, sTagShort, e.Node.Text)
            If e.Node.Text = "メール" Or e.Node.Text = "インターネット" Then
                btnPanel4Search.Enabled = False

            Else
                btnPanel4Search.Enabled = True
            End If

            'シークレットフォルダーが選択された場合、ラジオボタンを操作できないようにする
            If e.Node.Text = "シークレットフォルダー" Then
                rdbRestoreSelect1.Enabled = False
                ' The first restore option is unavailable for secret folders, so a checked first
                ' option moves to the second.
                If rdbRestoreSelect1.Checked Then rdbRestoreSelect2.Checked = True
            Else
                rdbRestoreSelect1.Enabled = True
            End If
            lblGeneration.Text = "最新"

        Catch ex As Exception
            MessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & ex.Message, "AirBack エラー", _
                MessageBoxButtons.OK, MessageBoxIcon.Stop)
        End Try

    End Sub

    ''' <summary>
    ''' Both buttons read the generation from lblCntGen and the limit from lblMax. If either label
    ''' is not numeric, CType raises and the error box is shown.
    ''' </summary>
    Private Sub btnPanel4NextFor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPanel4Next.Click, _
        btnPanel4For.Click
        '世代選択「次」ボタン押下時の動作
        Try

            If _SettingsSeparate Is Nothing Then Return
            Dim cntMax As Integer = CType(lblMax.Text, Integer)
            Dim cnt As Integer = CType(lblCntGen.Text, Integer)

            Select Case True


                Case sender Is btnPanel4Next
                    ' e.g. with max 3, cnt 2 becomes 3 and Next and last are disabled. When cnt is
                    ' already at the limit, nothing changes.
                    If cnt < cntMax Then
                        cnt = cnt + 1
                        If cnt >= cntMax Then
                            btnPanel4Next.Enabled = False
                            btnPanel4For.Enabled = False
                        End If
                        btnPanel4Prev.Enabled = True
                        btnPanel4Rev.Enabled = True
                    End If

                Case sender Is btnPanel4For
                    cnt = cntMax
                    btnPanel4Next.Enabled = False
                    btnPanel4For.Enabled = False
                    btnPanel4Prev.Enabled = True
                    btnPanel4Rev.Enabled = True
            End Select
            lblCntGen.Text = cnt.ToString
            ' 0 shows "最新"; any other n shows n followed by "世代前", e.g. 2 gives "2世代前".
            lblGeneration.Text = If(lblCntGen.Text = "0", "最新", lblCntGen.Text & "世代前")
            '再表示（現在選択されているチェックボックスの状態に基づいて再表示する）

            Dim selectNode As TreeNode = TreeViewRestore.SelectedNode
            Dim gen As Integer = -1
            Dim sTagShort As String = ""
            ' Only the list is refilled here; the gen and sTagShort produced by this call are not
            ' used further.
            DispListViewRestore(selectNode, gen, sTagShort)



        Catch ex As Exception
            MessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & ex.Message, "AirBack エラー", _
                MessageBoxButtons.OK, MessageBoxIcon.Stop)
        End Try

    End Sub


End Class
