Partial Class frmAirBackRestore
  Inherits System.Windows.Forms.Form

  'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
  'Windows フォーム デザイナを使用して変更できます。   
  'コード エディタを使って変更しないでください。
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAirBackRestore))
    Me.PanelRestore1 = New System.Windows.Forms.Panel()
    Me.btnLog = New GrapeCity.Win.Buttons.GcButton()
    Me.btnEnd = New GrapeCity.Win.Buttons.GcButton()
    Me.lblHit = New System.Windows.Forms.Label()
    Me.lblFolderKeep = New System.Windows.Forms.Label()
    Me.btnDoDelete = New GrapeCity.Win.Buttons.GcButton()
    Me.btnDoRestore = New GrapeCity.Win.Buttons.GcButton()
    Me.grpBoxPanel3Dst = New System.Windows.Forms.GroupBox()
    Me.txtRestoreFolderPath = New System.Windows.Forms.TextBox()
    Me.rdbRestoreSelect2 = New System.Windows.Forms.RadioButton()
    Me.rdbRestoreSelect1 = New System.Windows.Forms.RadioButton()
    Me.btnRestoreOpenFolder = New GrapeCity.Win.Buttons.GcButton()
    Me.grpBoxPanel3Src = New System.Windows.Forms.GroupBox()
    Me.lblCntGen = New System.Windows.Forms.Label()
    Me.lblMax = New System.Windows.Forms.Label()
    Me.lblMin = New System.Windows.Forms.Label()
    Me.btnLowerFolder = New GrapeCity.Win.Buttons.GcButton()
    Me.cmbSelBackupSet = New System.Windows.Forms.ComboBox()
    Me.picIcon = New System.Windows.Forms.PictureBox()
    Me.btnUpperFolder = New GrapeCity.Win.Buttons.GcButton()
    Me.btnSelectNone = New GrapeCity.Win.Buttons.GcButton()
    Me.btnSelectAll = New GrapeCity.Win.Buttons.GcButton()
    Me.ListViewRestore2 = New System.Windows.Forms.ListView()
    Me.ColumnHeader21 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
    Me.lblGeneration = New System.Windows.Forms.Label()
    Me.btnPanel4Rev = New GrapeCity.Win.Buttons.GcButton()
    Me.btnPanel4For = New GrapeCity.Win.Buttons.GcButton()
    Me.lblPanel3Fix1 = New System.Windows.Forms.Label()
    Me.btnPanel4Next = New GrapeCity.Win.Buttons.GcButton()
    Me.btnPanel4Prev = New GrapeCity.Win.Buttons.GcButton()
    Me.btnPanel4Search = New GrapeCity.Win.Buttons.GcButton()
    Me.ListViewRestore1 = New System.Windows.Forms.ListView()
    Me.ColumnHeader11 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
    Me.ColumnHeader12 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
    Me.ColumnHeader13 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
    Me.ColumnHeader14 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
    Me.ImageListForIcon = New System.Windows.Forms.ImageList(Me.components)
    Me.TreeViewRestore = New System.Windows.Forms.TreeView()
    Me.ImageListForTreeView = New System.Windows.Forms.ImageList(Me.components)
    Me.lblPanel3Fix2 = New System.Windows.Forms.Label()
    Me.ImageListForSelect = New System.Windows.Forms.ImageList(Me.components)
    Me.ToolTipUser = New System.Windows.Forms.ToolTip(Me.components)
    Me.ImageListExt = New System.Windows.Forms.ImageList(Me.components)
    Me.PanelRestore1.SuspendLayout
    Me.grpBoxPanel3Dst.SuspendLayout
    Me.grpBoxPanel3Src.SuspendLayout
    CType(Me.picIcon,System.ComponentModel.ISupportInitialize).BeginInit
    Me.SuspendLayout
    '
    'PanelRestore1
    '
    Me.PanelRestore1.BackColor = System.Drawing.Color.FromArgb(CType(CType(237,Byte),Integer), CType(CType(242,Byte),Integer), CType(CType(245,Byte),Integer))
    Me.PanelRestore1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.PanelRestore1.Controls.Add(Me.btnLog)
    Me.PanelRestore1.Controls.Add(Me.btnEnd)
    Me.PanelRestore1.Controls.Add(Me.lblHit)
    Me.PanelRestore1.Controls.Add(Me.lblFolderKeep)
    Me.PanelRestore1.Controls.Add(Me.btnDoDelete)
    Me.PanelRestore1.Controls.Add(Me.btnDoRestore)
    Me.PanelRestore1.Controls.Add(Me.grpBoxPanel3Dst)
    Me.PanelRestore1.Controls.Add(Me.grpBoxPanel3Src)
    Me.PanelRestore1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.PanelRestore1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
    Me.PanelRestore1.Location = New System.Drawing.Point(0, 0)
    Me.PanelRestore1.Name = "PanelRestore1"
    Me.PanelRestore1.Size = New System.Drawing.Size(728, 562)
    Me.PanelRestore1.TabIndex = 80
    '
    'btnLog
    '
    Me.btnLog.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
    Me.btnLog.BackColor = System.Drawing.Color.FromArgb(CType(CType(75,Byte),Integer), CType(CType(129,Byte),Integer), CType(CType(153,Byte),Integer))
    Me.btnLog.Cursor = System.Windows.Forms.Cursors.Hand
    Me.btnLog.DisabledForeColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
    Me.btnLog.FlatAppearance.BorderSize = 0
    Me.btnLog.FlatStyle = GrapeCity.Win.Common.FlatStyleEx.Flat
    Me.btnLog.Font = New System.Drawing.Font("Meiryo UI", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
    Me.btnLog.ForeColor = System.Drawing.Color.White
    Me.btnLog.Location = New System.Drawing.Point(547, 525)
    Me.btnLog.Name = "btnLog"
    Me.btnLog.Size = New System.Drawing.Size(80, 26)
    Me.btnLog.TabIndex = 4
    Me.btnLog.Text = "ログ"
    Me.btnLog.UseVisualStyleBackColor = false
    '
    'btnEnd
    '
    Me.btnEnd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
    Me.btnEnd.BackColor = System.Drawing.Color.FromArgb(CType(CType(75,Byte),Integer), CType(CType(129,Byte),Integer), CType(CType(153,Byte),Integer))
    Me.btnEnd.Cursor = System.Windows.Forms.Cursors.Hand
    Me.btnEnd.DisabledForeColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
    Me.btnEnd.FlatAppearance.BorderSize = 0
    Me.btnEnd.FlatStyle = GrapeCity.Win.Common.FlatStyleEx.Flat
    Me.btnEnd.Font = New System.Drawing.Font("Meiryo UI", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
    Me.btnEnd.ForeColor = System.Drawing.Color.White
    Me.btnEnd.Location = New System.Drawing.Point(633, 525)
    Me.btnEnd.Name = "btnEnd"
    Me.btnEnd.Size = New System.Drawing.Size(80, 26)
    Me.btnEnd.TabIndex = 5
    Me.btnEnd.Text = "終了"
    Me.btnEnd.UseVisualStyleBackColor = false
    '
    'lblHit
    '
    Me.lblHit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
    Me.lblHit.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.lblHit.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
    Me.lblHit.Location = New System.Drawing.Point(4, 537)
    Me.lblHit.Name = "lblHit"
    Me.lblHit.Size = New System.Drawing.Size(270, 20)
    Me.lblHit.TabIndex = 77
    Me.lblHit.Visible = false
    '
    'lblFolderKeep
    '
    Me.lblFolderKeep.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
    Me.lblFolderKeep.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.lblFolderKeep.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
    Me.lblFolderKeep.Location = New System.Drawing.Point(4, 518)
    Me.lblFolderKeep.Name = "lblFolderKeep"
    Me.lblFolderKeep.Size = New System.Drawing.Size(270, 20)
    Me.lblFolderKeep.TabIndex = 76
    Me.lblFolderKeep.Text = "Label1"
    Me.lblFolderKeep.Visible = false
    '
    'btnDoDelete
    '
    Me.btnDoDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
    Me.btnDoDelete.BackColor = System.Drawing.Color.FromArgb(CType(CType(75,Byte),Integer), CType(CType(129,Byte),Integer), CType(CType(153,Byte),Integer))
    Me.btnDoDelete.Cursor = System.Windows.Forms.Cursors.Hand
    Me.btnDoDelete.DisabledForeColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
    Me.btnDoDelete.FlatAppearance.BorderSize = 0
    Me.btnDoDelete.FlatStyle = GrapeCity.Win.Common.FlatStyleEx.Flat
    Me.btnDoDelete.Font = New System.Drawing.Font("Meiryo UI", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
    Me.btnDoDelete.ForeColor = System.Drawing.Color.White
    Me.btnDoDelete.Location = New System.Drawing.Point(461, 525)
    Me.btnDoDelete.Name = "btnDoDelete"
    Me.btnDoDelete.Size = New System.Drawing.Size(80, 26)
    Me.btnDoDelete.TabIndex = 3
    Me.btnDoDelete.Text = "削除"
    Me.btnDoDelete.UseVisualStyleBackColor = false
    '
    'btnDoRestore
    '
    Me.btnDoRestore.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
    Me.btnDoRestore.BackColor = System.Drawing.Color.FromArgb(CType(CType(75,Byte),Integer), CType(CType(129,Byte),Integer), CType(CType(153,Byte),Integer))
    Me.btnDoRestore.Cursor = System.Windows.Forms.Cursors.Hand
    Me.btnDoRestore.DisabledForeColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
    Me.btnDoRestore.FlatAppearance.BorderSize = 0
    Me.btnDoRestore.FlatStyle = GrapeCity.Win.Common.FlatStyleEx.Flat
    Me.btnDoRestore.Font = New System.Drawing.Font("Meiryo UI", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
    Me.btnDoRestore.ForeColor = System.Drawing.Color.White
    Me.btnDoRestore.Location = New System.Drawing.Point(375, 525)
    Me.btnDoRestore.Name = "btnDoRestore"
    Me.btnDoRestore.Size = New System.Drawing.Size(80, 26)
    Me.btnDoRestore.TabIndex = 2
    Me.btnDoRestore.Text = "リストア"
    Me.btnDoRestore.UseVisualStyleBackColor = false
    '
    'grpBoxPanel3Dst
    '
    Me.grpBoxPanel3Dst.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
    Me.grpBoxPanel3Dst.BackColor = System.Drawing.Color.Transparent
    Me.grpBoxPanel3Dst.Controls.Add(Me.txtRestoreFolderPath)
    Me.grpBoxPanel3Dst.Controls.Add(Me.rdbRestoreSelect2)
    Me.grpBoxPanel3Dst.Controls.Add(Me.rdbRestoreSelect1)
    Me.grpBoxPanel3Dst.Controls.Add(Me.btnRestoreOpenFolder)
    Me.grpBoxPanel3Dst.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
    Me.grpBoxPanel3Dst.Location = New System.Drawing.Point(7, 439)
    Me.grpBoxPanel3Dst.Name = "grpBoxPanel3Dst"
    Me.grpBoxPanel3Dst.Size = New System.Drawing.Size(709, 78)
    Me.grpBoxPanel3Dst.TabIndex = 1
    Me.grpBoxPanel3Dst.TabStop = false
    Me.grpBoxPanel3Dst.Text = "リストア先を選択"
    '
    'txtRestoreFolderPath
    '
    Me.txtRestoreFolderPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
    Me.txtRestoreFolderPath.BackColor = System.Drawing.Color.White
    Me.txtRestoreFolderPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.txtRestoreFolderPath.Location = New System.Drawing.Point(15, 44)
    Me.txtRestoreFolderPath.Name = "txtRestoreFolderPath"
    Me.txtRestoreFolderPath.ReadOnly = true
    Me.txtRestoreFolderPath.Size = New System.Drawing.Size(472, 24)
    Me.txtRestoreFolderPath.TabIndex = 2
    Me.txtRestoreFolderPath.TabStop = false
    '
    'rdbRestoreSelect2
    '
    Me.rdbRestoreSelect2.AutoSize = true
    Me.rdbRestoreSelect2.Checked = true
    Me.rdbRestoreSelect2.Font = New System.Drawing.Font("Meiryo UI", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
    Me.rdbRestoreSelect2.Location = New System.Drawing.Point(15, 22)
    Me.rdbRestoreSelect2.Name = "rdbRestoreSelect2"
    Me.rdbRestoreSelect2.Size = New System.Drawing.Size(115, 19)
    Me.rdbRestoreSelect2.TabIndex = 0
    Me.rdbRestoreSelect2.TabStop = true
    Me.rdbRestoreSelect2.Text = "一時フォルダに戻す"
    Me.rdbRestoreSelect2.UseVisualStyleBackColor = true
    '
    'rdbRestoreSelect1
    '
    Me.rdbRestoreSelect1.AutoSize = true
    Me.rdbRestoreSelect1.Font = New System.Drawing.Font("Meiryo UI", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
    Me.rdbRestoreSelect1.Location = New System.Drawing.Point(165, 22)
    Me.rdbRestoreSelect1.Name = "rdbRestoreSelect1"
    Me.rdbRestoreSelect1.Size = New System.Drawing.Size(102, 19)
    Me.rdbRestoreSelect1.TabIndex = 1
    Me.rdbRestoreSelect1.Text = "元の場所に戻す"
    Me.rdbRestoreSelect1.UseVisualStyleBackColor = true
    '
    'btnRestoreOpenFolder
    '
    Me.btnRestoreOpenFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
    Me.btnRestoreOpenFolder.BackColor = System.Drawing.Color.FromArgb(CType(CType(75,Byte),Integer), CType(CType(129,Byte),Integer), CType(CType(153,Byte),Integer))
    Me.btnRestoreOpenFolder.Cursor = System.Windows.Forms.Cursors.Hand
    Me.btnRestoreOpenFolder.DisabledForeColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
    Me.btnRestoreOpenFolder.FlatAppearance.BorderSize = 0
    Me.btnRestoreOpenFolder.FlatStyle = GrapeCity.Win.Common.FlatStyleEx.Flat
    Me.btnRestoreOpenFolder.ForeColor = System.Drawing.Color.White
    Me.btnRestoreOpenFolder.ImageIndex = 1
    Me.btnRestoreOpenFolder.Location = New System.Drawing.Point(493, 44)
    Me.btnRestoreOpenFolder.Name = "btnRestoreOpenFolder"
    Me.btnRestoreOpenFolder.Size = New System.Drawing.Size(67, 26)
    Me.btnRestoreOpenFolder.TabIndex = 3
    Me.btnRestoreOpenFolder.Text = "参照"
    Me.btnRestoreOpenFolder.UseVisualStyleBackColor = false
    '
    'grpBoxPanel3Src
    '
    Me.grpBoxPanel3Src.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
    Me.grpBoxPanel3Src.BackColor = System.Drawing.Color.Transparent
    Me.grpBoxPanel3Src.Controls.Add(Me.lblCntGen)
    Me.grpBoxPanel3Src.Controls.Add(Me.lblMax)
    Me.grpBoxPanel3Src.Controls.Add(Me.lblMin)
    Me.grpBoxPanel3Src.Controls.Add(Me.btnLowerFolder)
    Me.grpBoxPanel3Src.Controls.Add(Me.cmbSelBackupSet)
    Me.grpBoxPanel3Src.Controls.Add(Me.picIcon)
    Me.grpBoxPanel3Src.Controls.Add(Me.btnUpperFolder)
    Me.grpBoxPanel3Src.Controls.Add(Me.btnSelectNone)
    Me.grpBoxPanel3Src.Controls.Add(Me.btnSelectAll)
    Me.grpBoxPanel3Src.Controls.Add(Me.ListViewRestore2)
    Me.grpBoxPanel3Src.Controls.Add(Me.lblGeneration)
    Me.grpBoxPanel3Src.Controls.Add(Me.btnPanel4Rev)
    Me.grpBoxPanel3Src.Controls.Add(Me.btnPanel4For)
    Me.grpBoxPanel3Src.Controls.Add(Me.lblPanel3Fix1)
    Me.grpBoxPanel3Src.Controls.Add(Me.btnPanel4Next)
    Me.grpBoxPanel3Src.Controls.Add(Me.btnPanel4Prev)
    Me.grpBoxPanel3Src.Controls.Add(Me.btnPanel4Search)
    Me.grpBoxPanel3Src.Controls.Add(Me.ListViewRestore1)
    Me.grpBoxPanel3Src.Controls.Add(Me.TreeViewRestore)
    Me.grpBoxPanel3Src.Controls.Add(Me.lblPanel3Fix2)
    Me.grpBoxPanel3Src.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
    Me.grpBoxPanel3Src.Location = New System.Drawing.Point(7, 6)
    Me.grpBoxPanel3Src.Name = "grpBoxPanel3Src"
    Me.grpBoxPanel3Src.Size = New System.Drawing.Size(709, 432)
    Me.grpBoxPanel3Src.TabIndex = 0
    Me.grpBoxPanel3Src.TabStop = false
    Me.grpBoxPanel3Src.Text = "リストアするファイル（フォルダ）を選択"
    '
    'lblCntGen
    '
    Me.lblCntGen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
    Me.lblCntGen.BackColor = System.Drawing.Color.Transparent
    Me.lblCntGen.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.lblCntGen.Location = New System.Drawing.Point(397, 401)
    Me.lblCntGen.Name = "lblCntGen"
    Me.lblCntGen.Size = New System.Drawing.Size(48, 20)
    Me.lblCntGen.TabIndex = 86
    Me.lblCntGen.Text = "0"
    Me.lblCntGen.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    Me.lblCntGen.Visible = false
    '
    'lblMax
    '
    Me.lblMax.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
    Me.lblMax.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.lblMax.Location = New System.Drawing.Point(451, 401)
    Me.lblMax.Name = "lblMax"
    Me.lblMax.Size = New System.Drawing.Size(48, 20)
    Me.lblMax.TabIndex = 85
    Me.lblMax.Text = "-1"
    Me.lblMax.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    Me.lblMax.Visible = false
    '
    'lblMin
    '
    Me.lblMin.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
    Me.lblMin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.lblMin.Location = New System.Drawing.Point(343, 401)
    Me.lblMin.Name = "lblMin"
    Me.lblMin.Size = New System.Drawing.Size(48, 20)
    Me.lblMin.TabIndex = 84
    Me.lblMin.Text = "-1"
    Me.lblMin.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    Me.lblMin.Visible = false
    '
    'btnLowerFolder
    '
    Me.btnLowerFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
    Me.btnLowerFolder.BackColor = System.Drawing.Color.FromArgb(CType(CType(75,Byte),Integer), CType(CType(129,Byte),Integer), CType(CType(153,Byte),Integer))
    Me.btnLowerFolder.Cursor = System.Windows.Forms.Cursors.Hand
    Me.btnLowerFolder.DisabledForeColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
    Me.btnLowerFolder.FlatAppearance.BorderSize = 0
    Me.btnLowerFolder.FlatStyle = GrapeCity.Win.Common.FlatStyleEx.Flat
    Me.btnLowerFolder.Font = New System.Drawing.Font("Meiryo UI", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
    Me.btnLowerFolder.ForeColor = System.Drawing.Color.White
    Me.btnLowerFolder.Image = CType(resources.GetObject("btnLowerFolder.Image"),System.Drawing.Image)
    Me.btnLowerFolder.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.btnLowerFolder.Location = New System.Drawing.Point(157, 398)
    Me.btnLowerFolder.Name = "btnLowerFolder"
    Me.btnLowerFolder.Size = New System.Drawing.Size(100, 26)
    Me.btnLowerFolder.TabIndex = 10
    Me.btnLowerFolder.Text = "下位フォルダ"
    Me.btnLowerFolder.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    Me.btnLowerFolder.UseVisualStyleBackColor = false
    '
    'cmbSelBackupSet
    '
    Me.cmbSelBackupSet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cmbSelBackupSet.FormattingEnabled = true
    Me.cmbSelBackupSet.Location = New System.Drawing.Point(242, 36)
    Me.cmbSelBackupSet.Name = "cmbSelBackupSet"
    Me.cmbSelBackupSet.Size = New System.Drawing.Size(308, 25)
    Me.cmbSelBackupSet.TabIndex = 0
    '
    'picIcon
    '
    Me.picIcon.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
    Me.picIcon.Location = New System.Drawing.Point(195, 21)
    Me.picIcon.Name = "picIcon"
    Me.picIcon.Size = New System.Drawing.Size(40, 40)
    Me.picIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
    Me.picIcon.TabIndex = 77
    Me.picIcon.TabStop = false
    '
    'btnUpperFolder
    '
    Me.btnUpperFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
    Me.btnUpperFolder.BackColor = System.Drawing.Color.FromArgb(CType(CType(75,Byte),Integer), CType(CType(129,Byte),Integer), CType(CType(153,Byte),Integer))
    Me.btnUpperFolder.Cursor = System.Windows.Forms.Cursors.Hand
    Me.btnUpperFolder.DisabledForeColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
    Me.btnUpperFolder.FlatAppearance.BorderSize = 0
    Me.btnUpperFolder.FlatStyle = GrapeCity.Win.Common.FlatStyleEx.Flat
    Me.btnUpperFolder.Font = New System.Drawing.Font("Meiryo UI", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
    Me.btnUpperFolder.ForeColor = System.Drawing.Color.White
    Me.btnUpperFolder.Image = CType(resources.GetObject("btnUpperFolder.Image"),System.Drawing.Image)
    Me.btnUpperFolder.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.btnUpperFolder.Location = New System.Drawing.Point(157, 370)
    Me.btnUpperFolder.Name = "btnUpperFolder"
    Me.btnUpperFolder.Size = New System.Drawing.Size(100, 26)
    Me.btnUpperFolder.TabIndex = 9
    Me.btnUpperFolder.Text = "上位フォルダ"
    Me.btnUpperFolder.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    Me.btnUpperFolder.UseVisualStyleBackColor = false
    '
    'btnSelectNone
    '
    Me.btnSelectNone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
    Me.btnSelectNone.BackColor = System.Drawing.Color.FromArgb(CType(CType(75,Byte),Integer), CType(CType(129,Byte),Integer), CType(CType(153,Byte),Integer))
    Me.btnSelectNone.Cursor = System.Windows.Forms.Cursors.Hand
    Me.btnSelectNone.DisabledForeColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
    Me.btnSelectNone.FlatAppearance.BorderSize = 0
    Me.btnSelectNone.FlatStyle = GrapeCity.Win.Common.FlatStyleEx.Flat
    Me.btnSelectNone.Font = New System.Drawing.Font("Meiryo UI", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
    Me.btnSelectNone.ForeColor = System.Drawing.Color.White
    Me.btnSelectNone.Location = New System.Drawing.Point(263, 398)
    Me.btnSelectNone.Name = "btnSelectNone"
    Me.btnSelectNone.Size = New System.Drawing.Size(72, 26)
    Me.btnSelectNone.TabIndex = 12
    Me.btnSelectNone.Text = "全解除"
    Me.btnSelectNone.UseVisualStyleBackColor = false
    '
    'btnSelectAll
    '
    Me.btnSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
    Me.btnSelectAll.BackColor = System.Drawing.Color.FromArgb(CType(CType(75,Byte),Integer), CType(CType(129,Byte),Integer), CType(CType(153,Byte),Integer))
    Me.btnSelectAll.Cursor = System.Windows.Forms.Cursors.Hand
    Me.btnSelectAll.DisabledForeColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
    Me.btnSelectAll.FlatAppearance.BorderSize = 0
    Me.btnSelectAll.FlatStyle = GrapeCity.Win.Common.FlatStyleEx.Flat
    Me.btnSelectAll.Font = New System.Drawing.Font("Meiryo UI", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
    Me.btnSelectAll.ForeColor = System.Drawing.Color.White
    Me.btnSelectAll.Location = New System.Drawing.Point(263, 370)
    Me.btnSelectAll.Name = "btnSelectAll"
    Me.btnSelectAll.Size = New System.Drawing.Size(72, 26)
    Me.btnSelectAll.TabIndex = 11
    Me.btnSelectAll.Text = "全選択"
    Me.btnSelectAll.UseVisualStyleBackColor = false
    '
    'ListViewRestore2
    '
    Me.ListViewRestore2.Anchor = CType(((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right)),System.Windows.Forms.AnchorStyles)
    Me.ListViewRestore2.CheckBoxes = true
    Me.ListViewRestore2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader21})
    Me.ListViewRestore2.Font = New System.Drawing.Font("Meiryo UI", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
    Me.ListViewRestore2.Location = New System.Drawing.Point(303, 102)
    Me.ListViewRestore2.MultiSelect = false
    Me.ListViewRestore2.Name = "ListViewRestore2"
    Me.ListViewRestore2.Size = New System.Drawing.Size(315, 202)
    Me.ListViewRestore2.TabIndex = 8
    Me.ListViewRestore2.UseCompatibleStateImageBehavior = false
    Me.ListViewRestore2.View = System.Windows.Forms.View.Details
    '
    'ColumnHeader21
    '
    Me.ColumnHeader21.Text = "名前"
    Me.ColumnHeader21.Width = 400
    '
    'lblGeneration
    '
    Me.lblGeneration.BackColor = System.Drawing.Color.LightCyan
    Me.lblGeneration.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.lblGeneration.Font = New System.Drawing.Font("Meiryo UI", 8.25!)
    Me.lblGeneration.ForeColor = System.Drawing.Color.Black
    Me.lblGeneration.Location = New System.Drawing.Point(59, 40)
    Me.lblGeneration.Name = "lblGeneration"
    Me.lblGeneration.Size = New System.Drawing.Size(65, 22)
    Me.lblGeneration.TabIndex = 74
    Me.lblGeneration.Text = "最新"
    Me.lblGeneration.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'btnPanel4Rev
    '
    Me.btnPanel4Rev.BackColor = System.Drawing.Color.FromArgb(CType(CType(75,Byte),Integer), CType(CType(129,Byte),Integer), CType(CType(153,Byte),Integer))
    Me.btnPanel4Rev.Cursor = System.Windows.Forms.Cursors.Hand
    Me.btnPanel4Rev.DisabledForeColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
    Me.btnPanel4Rev.Enabled = false
    Me.btnPanel4Rev.FlatAppearance.BorderSize = 0
    Me.btnPanel4Rev.FlatStyle = GrapeCity.Win.Common.FlatStyleEx.Flat
    Me.btnPanel4Rev.Font = New System.Drawing.Font("MS UI Gothic", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
    Me.btnPanel4Rev.ForeColor = System.Drawing.Color.White
    Me.btnPanel4Rev.Location = New System.Drawing.Point(10, 39)
    Me.btnPanel4Rev.Name = "btnPanel4Rev"
    Me.btnPanel4Rev.Size = New System.Drawing.Size(27, 23)
    Me.btnPanel4Rev.TabIndex = 2
    Me.btnPanel4Rev.Text = "<<"
    Me.btnPanel4Rev.UseVisualStyleBackColor = false
    '
    'btnPanel4For
    '
    Me.btnPanel4For.BackColor = System.Drawing.Color.FromArgb(CType(CType(75,Byte),Integer), CType(CType(129,Byte),Integer), CType(CType(153,Byte),Integer))
    Me.btnPanel4For.Cursor = System.Windows.Forms.Cursors.Hand
    Me.btnPanel4For.DisabledForeColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
    Me.btnPanel4For.FlatAppearance.BorderSize = 0
    Me.btnPanel4For.FlatStyle = GrapeCity.Win.Common.FlatStyleEx.Flat
    Me.btnPanel4For.Font = New System.Drawing.Font("MS UI Gothic", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
    Me.btnPanel4For.ForeColor = System.Drawing.Color.White
    Me.btnPanel4For.Location = New System.Drawing.Point(146, 39)
    Me.btnPanel4For.Name = "btnPanel4For"
    Me.btnPanel4For.Size = New System.Drawing.Size(27, 23)
    Me.btnPanel4For.TabIndex = 5
    Me.btnPanel4For.Text = ">>"
    Me.btnPanel4For.UseVisualStyleBackColor = false
    '
    'lblPanel3Fix1
    '
    Me.lblPanel3Fix1.AutoSize = true
    Me.lblPanel3Fix1.Font = New System.Drawing.Font("Meiryo UI", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
    Me.lblPanel3Fix1.Location = New System.Drawing.Point(13, 20)
    Me.lblPanel3Fix1.Name = "lblPanel3Fix1"
    Me.lblPanel3Fix1.Size = New System.Drawing.Size(112, 15)
    Me.lblPanel3Fix1.TabIndex = 73
    Me.lblPanel3Fix1.Text = "世代を選択して下さい"
    '
    'btnPanel4Next
    '
    Me.btnPanel4Next.BackColor = System.Drawing.Color.FromArgb(CType(CType(75,Byte),Integer), CType(CType(129,Byte),Integer), CType(CType(153,Byte),Integer))
    Me.btnPanel4Next.Cursor = System.Windows.Forms.Cursors.Hand
    Me.btnPanel4Next.DisabledForeColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
    Me.btnPanel4Next.FlatAppearance.BorderSize = 0
    Me.btnPanel4Next.FlatStyle = GrapeCity.Win.Common.FlatStyleEx.Flat
    Me.btnPanel4Next.Font = New System.Drawing.Font("MS UI Gothic", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
    Me.btnPanel4Next.ForeColor = System.Drawing.Color.White
    Me.btnPanel4Next.Location = New System.Drawing.Point(125, 39)
    Me.btnPanel4Next.Name = "btnPanel4Next"
    Me.btnPanel4Next.Size = New System.Drawing.Size(20, 23)
    Me.btnPanel4Next.TabIndex = 4
    Me.btnPanel4Next.Text = ">"
    Me.btnPanel4Next.UseVisualStyleBackColor = false
    '
    'btnPanel4Prev
    '
    Me.btnPanel4Prev.BackColor = System.Drawing.Color.FromArgb(CType(CType(75,Byte),Integer), CType(CType(129,Byte),Integer), CType(CType(153,Byte),Integer))
    Me.btnPanel4Prev.Cursor = System.Windows.Forms.Cursors.Hand
    Me.btnPanel4Prev.DisabledForeColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
    Me.btnPanel4Prev.Enabled = false
    Me.btnPanel4Prev.FlatAppearance.BorderSize = 0
    Me.btnPanel4Prev.FlatStyle = GrapeCity.Win.Common.FlatStyleEx.Flat
    Me.btnPanel4Prev.Font = New System.Drawing.Font("MS UI Gothic", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
    Me.btnPanel4Prev.ForeColor = System.Drawing.Color.White
    Me.btnPanel4Prev.Location = New System.Drawing.Point(38, 39)
    Me.btnPanel4Prev.Name = "btnPanel4Prev"
    Me.btnPanel4Prev.Size = New System.Drawing.Size(20, 23)
    Me.btnPanel4Prev.TabIndex = 3
    Me.btnPanel4Prev.Text = "<"
    Me.btnPanel4Prev.UseVisualStyleBackColor = false
    '
    'btnPanel4Search
    '
    Me.btnPanel4Search.BackColor = System.Drawing.Color.Transparent
    Me.btnPanel4Search.Cursor = System.Windows.Forms.Cursors.Hand
    Me.btnPanel4Search.DisabledForeColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
    Me.btnPanel4Search.Enabled = false
    Me.btnPanel4Search.FlatAppearance.BorderSize = 0
    Me.btnPanel4Search.ForeColor = System.Drawing.Color.White
    Me.btnPanel4Search.Image = CType(resources.GetObject("btnPanel4Search.Image"),System.Drawing.Image)
    Me.btnPanel4Search.Location = New System.Drawing.Point(566, 14)
    Me.btnPanel4Search.Name = "btnPanel4Search"
    Me.btnPanel4Search.Size = New System.Drawing.Size(53, 48)
    Me.btnPanel4Search.TabIndex = 8
    Me.btnPanel4Search.TabStop = false
    Me.btnPanel4Search.TextAlign = System.Drawing.ContentAlignment.BottomCenter
    Me.btnPanel4Search.UseVisualStyleBackColor = false
    '
    'ListViewRestore1
    '
    Me.ListViewRestore1.Anchor = CType(((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right)),System.Windows.Forms.AnchorStyles)
    Me.ListViewRestore1.CheckBoxes = true
    Me.ListViewRestore1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader11, Me.ColumnHeader12, Me.ColumnHeader13, Me.ColumnHeader14})
    Me.ListViewRestore1.Font = New System.Drawing.Font("Meiryo UI", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
    Me.ListViewRestore1.Location = New System.Drawing.Point(157, 65)
    Me.ListViewRestore1.MultiSelect = false
    Me.ListViewRestore1.Name = "ListViewRestore1"
    Me.ListViewRestore1.Size = New System.Drawing.Size(542, 300)
    Me.ListViewRestore1.SmallImageList = Me.ImageListForIcon
    Me.ListViewRestore1.TabIndex = 7
    Me.ListViewRestore1.UseCompatibleStateImageBehavior = false
    Me.ListViewRestore1.View = System.Windows.Forms.View.Details
    '
    'ColumnHeader11
    '
    Me.ColumnHeader11.Text = "名前"
    Me.ColumnHeader11.Width = 180
    '
    'ColumnHeader12
    '
    Me.ColumnHeader12.Text = "サイズ(KB)"
    Me.ColumnHeader12.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    Me.ColumnHeader12.Width = 100
    '
    'ColumnHeader13
    '
    Me.ColumnHeader13.Text = "種類"
    Me.ColumnHeader13.Width = 120
    '
    'ColumnHeader14
    '
    Me.ColumnHeader14.Text = "更新日時"
    Me.ColumnHeader14.Width = 120
    '
    'ImageListForIcon
    '
    Me.ImageListForIcon.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
    Me.ImageListForIcon.ImageSize = New System.Drawing.Size(16, 16)
    Me.ImageListForIcon.TransparentColor = System.Drawing.Color.Transparent
    '
    'TreeViewRestore
    '
    Me.TreeViewRestore.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
    Me.TreeViewRestore.Font = New System.Drawing.Font("Meiryo UI", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
    Me.TreeViewRestore.HideSelection = false
    Me.TreeViewRestore.ImageIndex = 0
    Me.TreeViewRestore.ImageList = Me.ImageListForTreeView
    Me.TreeViewRestore.Location = New System.Drawing.Point(10, 65)
    Me.TreeViewRestore.Name = "TreeViewRestore"
    Me.TreeViewRestore.SelectedImageIndex = 0
    Me.TreeViewRestore.Size = New System.Drawing.Size(146, 300)
    Me.TreeViewRestore.TabIndex = 6
    '
    'ImageListForTreeView
    '
    Me.ImageListForTreeView.ImageStream = CType(resources.GetObject("ImageListForTreeView.ImageStream"),System.Windows.Forms.ImageListStreamer)
    Me.ImageListForTreeView.TransparentColor = System.Drawing.Color.Transparent
    Me.ImageListForTreeView.Images.SetKeyName(0, "LockFolder.ico")
    Me.ImageListForTreeView.Images.SetKeyName(1, "desktop.ico")
    Me.ImageListForTreeView.Images.SetKeyName(2, "document.ico")
    Me.ImageListForTreeView.Images.SetKeyName(3, "music.ico")
    Me.ImageListForTreeView.Images.SetKeyName(4, "picture.ico")
    Me.ImageListForTreeView.Images.SetKeyName(5, "MyVideo.ico")
    Me.ImageListForTreeView.Images.SetKeyName(6, "mail.ico")
    Me.ImageListForTreeView.Images.SetKeyName(7, "internet.ico")
    Me.ImageListForTreeView.Images.SetKeyName(8, "CloseFolder.ico")
    Me.ImageListForTreeView.Images.SetKeyName(9, "OpenFolder.ico")
    Me.ImageListForTreeView.Images.SetKeyName(10, "secretfolder.ico")
    '
    'lblPanel3Fix2
    '
    Me.lblPanel3Fix2.AutoSize = true
    Me.lblPanel3Fix2.Font = New System.Drawing.Font("Meiryo UI", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
    Me.lblPanel3Fix2.Location = New System.Drawing.Point(241, 19)
    Me.lblPanel3Fix2.Name = "lblPanel3Fix2"
    Me.lblPanel3Fix2.Size = New System.Drawing.Size(212, 15)
    Me.lblPanel3Fix2.TabIndex = 51
    Me.lblPanel3Fix2.Text = "下記バックアップ先からリストアを行ないます。"
    '
    'ImageListForSelect
    '
    Me.ImageListForSelect.ImageStream = CType(resources.GetObject("ImageListForSelect.ImageStream"),System.Windows.Forms.ImageListStreamer)
    Me.ImageListForSelect.TransparentColor = System.Drawing.Color.Transparent
    Me.ImageListForSelect.Images.SetKeyName(0, "hdd.ico")
    Me.ImageListForSelect.Images.SetKeyName(1, "usb.ico")
    Me.ImageListForSelect.Images.SetKeyName(2, "network_drive.ico")
    '
    'ToolTipUser
    '
    Me.ToolTipUser.AutomaticDelay = 250
    Me.ToolTipUser.AutoPopDelay = 0
    Me.ToolTipUser.InitialDelay = 200
    Me.ToolTipUser.ReshowDelay = 50
    Me.ToolTipUser.ShowAlways = true
    '
    'ImageListExt
    '
    Me.ImageListExt.ImageStream = CType(resources.GetObject("ImageListExt.ImageStream"),System.Windows.Forms.ImageListStreamer)
    Me.ImageListExt.TransparentColor = System.Drawing.Color.Transparent
    Me.ImageListExt.Images.SetKeyName(0, "CloseFolder.ico")
    Me.ImageListExt.Images.SetKeyName(1, "OpenFolder.ico")
    Me.ImageListExt.Images.SetKeyName(2, "不明なドキュメント.ico")
    '
    'frmAirBackRestore
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(96!, 96!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
    Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(237,Byte),Integer), CType(CType(242,Byte),Integer), CType(CType(245,Byte),Integer))
    Me.ClientSize = New System.Drawing.Size(728, 562)
    Me.Controls.Add(Me.PanelRestore1)
    Me.Font = New System.Drawing.Font("Meiryo UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
    Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
    Me.MaximizeBox = false
    Me.MinimizeBox = false
    Me.MinimumSize = New System.Drawing.Size(740, 600)
    Me.Name = "frmAirBackRestore"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "AirBack リストア"
    Me.PanelRestore1.ResumeLayout(false)
    Me.grpBoxPanel3Dst.ResumeLayout(false)
    Me.grpBoxPanel3Dst.PerformLayout
    Me.grpBoxPanel3Src.ResumeLayout(false)
    Me.grpBoxPanel3Src.PerformLayout
    CType(Me.picIcon,System.ComponentModel.ISupportInitialize).EndInit
    Me.ResumeLayout(false)

End Sub

End Class
