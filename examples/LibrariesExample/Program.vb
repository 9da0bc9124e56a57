''' <summary>
''' ReadWriteSettingFiles と SingletonDrives の呼び出し例
''' 引数：設定ファイル(common.cfg と媒体ファイル)を書込むフォルダ
''' </summary>
Module Program

    Sub Main(ByVal args() As String)
        Dim SetPath As String = args(0)
        Dim rw As New ReadWriteSettingFiles.ReadWriteSettingFiles(SetPath, SetPath)

        '共通設定と、その媒体(分割ファイル)一つ
        Dim tMain As New typSettingMain
        tMain.Initialize()
        Dim tFile As New typSeparateFile
        tFile.Initialize()
        ' The same file name is copied into tSeparate.FileName below. That links the media entry
        ' in the main settings to its own settings.
        tFile.FileName = "media1.cfg"
        tFile.BackupToFolder = "E:\AirBackData"
        tFile.Nickname = "USB1"
        tMain.AddSeparateFile(tFile)

        '媒体の設定：即時バックアップの対象フォルダを一つ
        Dim tSeparate As New typSeparateSettings
        tSeparate.Initialize()
        tSeparate.FileName = tFile.FileName
        ' Clearing first leaves exactly one folder in the Instant entry, whatever Initialize put
        ' there. Index 0 read back below then refers to D:\work.
        tSeparate.tSetting(enmBackupKind.Instant).BackupObject.Clear()
        tSeparate.tSetting(enmBackupKind.Instant).BackupObject.Add("D:\work")

        ' Only one media was written, so after Read, index 0 of tReadMain.tSeparateFile and of
        ' tReadSeparate refers to it.
        Console.WriteLine("Write: " & rw.Write(SetPath, True, tMain, {tSeparate}).ToString)

        '新しい変数に読み戻す
        Dim tReadMain As typSettingMain = Nothing
        ' Read fills both variables through its ByRef arguments. The lines below then read element
        ' 0 of each.
        Dim tReadSeparate() As typSeparateSettings = Nothing
        Console.WriteLine("Read: " & rw.Read(SetPath, True, tReadMain, tReadSeparate).ToString)
        ' The printed values should match what was written above: USB1, E:\AirBackData and
        ' D:\work.
        Console.WriteLine("媒体: " & tReadMain.tSeparateFile(0).Nickname)
        Console.WriteLine("バックアップ先: " & tReadMain.tSeparateFile(0).BackupToFolder)
        Console.WriteLine("対象: " & tReadSeparate(0).tSetting(enmBackupKind.Instant).BackupObject(0))

        'common.cfg のないフォルダ
        Console.WriteLine("Read (common.cfg なし): " & rw.Read(Path.Combine(SetPath, "none"), True, tReadMain, tReadSeparate).ToString)

        'ドライブ一覧
        For Each DriveName As String In SingletonDrives.GetInstance().DriveNames()
            Console.WriteLine("ドライブ: " & DriveName)
        Next
    End Sub

End Module
