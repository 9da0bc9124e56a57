''' <summary>起動 (スタンドアロン): 媒体の RI\&lt;ツール&gt; から起動すると横のバックアップセットと最新世代が出る</summary>
Public Class StartTest

    ''' <summary>
    ''' The test copies its own output folder into RI\AirBackRestore on a temporary medium and
    ''' builds a backup set, Set1, beside it. It then runs the copied test assembly under mono from
    ''' that folder and compares the captured standard output line by line.
    ''' </summary>
    <Fact>
    Public Sub StandAlone_ListsSetAndLatestGenerationOfFirstNode()
        ' A GUID in the folder name keeps runs apart, and the Finally block removes the whole tree
        ' even when an assert fails.
        Dim media As String = Path.Combine(Path.GetTempPath(), "ABR_" & Guid.NewGuid.ToString("N"))
        Dim tool As String = Path.Combine(media, "RI", "AirBackRestore")
        Dim backupSet As String = Path.Combine(media, "RI", "Set1")
        Try
            Directory.CreateDirectory(tool)
            ' CodeBase is a URI, so LocalPath turns it into a file path before the folder is
            ' taken.
            Dim bin As String = Path.GetDirectoryName(New Uri(GetType(StartTest).Assembly.CodeBase).LocalPath)
            For Each f As String In Directory.GetFiles(bin)
                File.Copy(f, Path.Combine(tool, Path.GetFileName(f)))
            Next
            ' セット: AirBack.xml、ドキュメント (MD) の世代 00 (最新) と 01、シークレットフォルダー (SF)
            Directory.CreateDirectory(Path.Combine(backupSet, "MD", "00", "写真"))
            ' Generation 00 holds one subfolder and one file, and the expected last line is
            ' exactly "写真|report.txt", so generation 01's old.txt must not be listed.
            File.WriteAllText(Path.Combine(backupSet, "MD", "00", "report.txt"), "new")
            Directory.CreateDirectory(Path.Combine(backupSet, "MD", "01"))
            File.WriteAllText(Path.Combine(backupSet, "MD", "01", "old.txt"), "old")
            Directory.CreateDirectory(Path.Combine(backupSet, "SF"))
            Dim main As New ReadWriteConfigXML.clsSettingMain
            main.tSeparateFile.Add(New ReadWriteConfigXML.clsSeparateFile With {.BackupToFolder = backupSet})
            ' One destination points at the set itself, and Write must report success before the
            ' child process starts.
            Assert.True(New ReadWriteConfigXML(backupSet, backupSet, ReadWriteConfigXML.enmMode.保存, Nothing).Write(backupSet, main, {New ReadWriteConfigXML.clsSeparateSettings}, "", False, 0))

            Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(tool, "AirBackRestore.Tests.dll") & """") With {
                .WorkingDirectory = tool, .UseShellExecute = False, .RedirectStandardOutput = True}
            Dim shown As String
            Using p As Process = Process.Start(psi)
                ' Reading standard output asynchronously before waiting keeps the child from
                ' blocking on a full pipe. The wait is capped at 120000 ms, two minutes, after
                ' which the process is killed.
                Dim out As Task(Of String) = p.StandardOutput.ReadToEndAsync()
                If Not p.WaitForExit(120000) Then p.Kill()
                shown = out.Result
            End Using

            ' The expected output is the title with a three-part version, then the set path, the
            ' nine kind names, the kind shown, and the latest generation's entries. CRLF is turned
            ' into LF so either line ending matches.
            Assert.Equal(String.Join(vbLf,
                                     "AirBack リストア   Version " & GetType(AirBackRestore.frmAirBackRestore).Assembly.GetName.Version.ToString(3),
                                     backupSet,
                                     "ドキュメント|ミュージック|ピクチャ|ビデオ|デスクトップ|メール|インターネット|任意のフォルダ|シークレットフォルダー",
                                     "ドキュメント",
                                     "写真|report.txt") & vbLf, shown.Replace(vbCrLf, vbLf))
        Finally
            Directory.Delete(media, True)
        End Try
    End Sub

End Class
