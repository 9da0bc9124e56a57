''' <summary>
''' These tests write settings through ReadWriteSettingFiles and read them back. Each test gets a
''' fresh GUID-named temp folder, made in the constructor and deleted recursively in Dispose, and
''' _rw reads and writes there. NewMain builds common settings with one encrypted, compressed
''' destination. NewSeparate builds medium settings with the four built-in kinds plus one
''' folder-instruction entry. Dump flattens a typSetting into one string, so a single equality
''' compares every field in order.
''' </summary>
Public Class ReadWriteSettingFilesTests
    Implements IDisposable

    ''' <summary>
    ''' A GUID in the name keeps each test instance's folder separate.
    ''' </summary>
    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "RWSF_" & Guid.NewGuid.ToString("N"))
    Private ReadOnly _rw As ReadWriteSettingFiles.ReadWriteSettingFiles

    Public Sub New()
        ' typSettingMain.Initialize は除外フォルダに %windir% を入れる(Windows では常にある)
        If Environment.GetEnvironmentVariable("windir") Is Nothing Then Environment.SetEnvironmentVariable("windir", "C:\Windows")
        Directory.CreateDirectory(_dir)
        _rw = New ReadWriteSettingFiles.ReadWriteSettingFiles(_dir, _dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(_dir, True)
    End Sub

    Private Function NewMain() As typSettingMain
        Dim m As New typSettingMain
        m.Initialize()
        Dim f As New typSeparateFile
        f.Initialize()
        f.IsEncryption = True
        f.PassPhrase = "pass 1"
        f.IsCompress = True
        f.FileName = "media1.cfg"
        f.BackupToFolder = _dir
        f.Nickname = "nick"
        ' A CRLF inside the comment checks that a multi-line value survives the round trip.
        f.Comment = "a" & vbCrLf & "b"
        m.AddSeparateFile(f)
        Return m
    End Function

    Private Shared Function NewSeparate() As typSeparateSettings
        Dim s As New typSeparateSettings
        s.Initialize()
        s.FileName = "media1.cfg"
        s.TotalUpdate = 4
        s.SepareteUpdate = 2
        s.MediaType = enmMediaType.Network
        For i As Integer = 0 To 3
            ' Each entry is copied out, changed and stored back, so the change reaches the array
            ' whatever kind of type the element is.
            Dim t = s.tSetting(i)
            t.BackupObject = New List(Of String) From {"D:\obj" & i}
            ' 曜日の指定が無くても予定の種類は残る
            t.SchduleMode = i
            s.tSetting(i) = t
        Next
        Dim d = s.tSetting(enmBackupKind.Instant)
        d.IsDoAct = True
        d.BackupSpeed = 5
        d.AutoCompleter = 1
        d.TimeStampFAT = 0
        d.BackupKindFolder = CType(3, enmBackupKindFolder)
        d.SaveGeneration = 9
        d.DeleteMode = 1
        d.SecurityMode = True
        d.RejectFolder.Add("D:\obj0\tmp")
        d.RejectFile.Add("x.log")
        d.SchduleMode = 2
        ' Day 1 gets two times and day 3 one time. Dump joins each day with "," and the days with
        ' "/", so both the times and the day each belongs to are compared.
        d.DayOfWeek(1).AddRange({"10:00", "12:00"})
        d.DayOfWeek(3).Add("9:30")
        s.tSetting(enmBackupKind.Instant) = d
        Dim m = s.tSetting(enmBackupKind.Mailer)
        m.IsDoAct = True
        m.BackupObject.AddRange({"OE", "TB"})
        m.IsNotRejectTrash.AddRange({True, False})
        m.BackupKindMailer = CType(2, enmBackupKindMailer)
        m.BackupInterval = 5
        m.SaveGeneration = 4
        s.tSetting(enmBackupKind.Mailer) = m
        Dim b = s.tSetting(enmBackupKind.Browser)
        b.BackupObject.AddRange({"IE", "FF"})
        b.BackupKindBrowser = CType(1, enmBackupKindInternet)
        b.BackupInterval = 6
        b.DeleteMode = 1
        s.tSetting(enmBackupKind.Browser) = b
        Dim f As New typSetting
        f.Initialize(enmBackupKind.FolderInstruction)
        f.IsDoAct = True
        f.BackupObject.Add("E:\pics")
        f.SaveGeneration = 7
        f.RejectFolder.Add("E:\pics\x")
        f.RejectFile.Add("y.tmp")
        f.DayOfWeek(6).Add("23:00")
        ' AddSetting appends a fifth entry, so the round trip also covers entries beyond the four
        ' built-in kinds.
        s.AddSetting(f)
        Return s
    End Function

    Private Shared Function Dump(t As typSetting) As String
        ' Lists are comma-joined and enums are cast to Integer, so each field's value and position
        ' decide equality.
        Return String.Join(";", {t.BackupKind, t.IsDoAct, String.Join(",", t.BackupObject), t.BackupSpeed, t.AutoCompleter, t.TimeStampFAT,
                                 String.Join(",", t.IsNotRejectTrash), String.Join(",", t.RejectFolder), String.Join(",", t.RejectFile),
                                 CInt(t.BackupKindFolder), CInt(t.BackupKindMailer), CInt(t.BackupKindBrowser), t.BackupInterval,
                                 t.SaveGeneration, t.DeleteMode, t.SchduleMode, String.Join("/", t.DayOfWeek.Select(Function(x) String.Join(",", x))), t.SecurityMode})
    End Function

    <Fact>
    Public Sub Write_ThenRead_GivesBackCommonAndMediumSettings()
        Dim m = NewMain()
        m.IsRejectHideFile = True
        m.IsUpdateProg = False
        m.IsOneGeneration = True
        m.LogPath = "D:\log"
        m.SaveLogInterval = 7
        m.RejectExtName = New List(Of String) From {"*.tmp", "*.bak"}
        m.RelationExt = ".xyz"
        m.AddRejectFolder(Path.GetTempPath())
        m.RejectFileName.Add("thumbs.db")
        Dim s = NewSeparate()
        ' まだ無いフォルダーへ書く
        Dim dir As String = Path.Combine(_dir, "settings")

        Assert.True(_rw.Write(dir, True, m, {s}))
        Dim m2 As typSettingMain = Nothing
        Dim s2() As typSeparateSettings = Nothing
        Assert.True(_rw.Read(dir, True, m2, s2))

        Assert.Equal({"True", "False", "True", "D:\log", "7", "*.tmp,*.bak", ".xyz"},
                     {m2.IsRejectHideFile.ToString, m2.IsUpdateProg.ToString, m2.IsOneGeneration.ToString, m2.LogPath, m2.SaveLogInterval.ToString, String.Join(",", m2.RejectExtName), m2.RelationExt})
        ' The added temp path is expected back in lower case.
        Assert.Contains(Path.GetTempPath().ToLower, m2.RejectFolderName)
        Assert.Equal({"thumbs.db"}, m2.RejectFileName)
        Dim f = Assert.Single(m2.tSeparateFile)
        Assert.Equal({"True", "pass 1", "True", "media1.cfg", _dir, "nick", "a" & vbCrLf & "b"},
                     {f.IsEncryption.ToString, f.PassPhrase, f.IsCompress.ToString, f.FileName, f.BackupToFolder, f.Nickname, f.Comment})
        Dim r = Assert.Single(s2)
        Assert.Equal({"4", "2", "Network"}, {r.TotalUpdate.ToString, r.SepareteUpdate.ToString, r.MediaType.ToString})
        ' Every entry, including the appended fifth, must match in the same order.
        Assert.Equal(s.tSetting.Select(Function(t) Dump(t)), r.tSetting.Select(Function(t) Dump(t)))
    End Sub

    <Fact>
    Public Sub AddExtName_AddsEachFixedPatternOnce()
        Dim m = NewMain()
        m.RejectExtName = New List(Of String) From {"*.LDB"}

        _rw.AddExtName(m)

        ' The existing "*.LDB" stays first and the fixed patterns follow in a set order, with no
        ' entry appearing twice.
        Assert.Equal({"*.LDB", "*.lnk", "~$*.*", "~*.tmp", "*.laccdb", "*.part", "~lock.*.od?#", "~tmp*.*", "ppt*.tmp"}, m.RejectExtName)
    End Sub

    <Fact>
    Public Sub WriteMediaSettings_WritesCommonAndMediumFileUnderTheUserFolder()
        Dim m = NewMain()
        _rw.LicenceKey = {"A1", "B2", "C3", "D4"}
        ' 前に失敗して残った、長い同名の一時ファイル
        File.WriteAllText(Path.Combine(Path.GetTempPath(), "media1.cfg"), String.Concat(Enumerable.Repeat("stale" & vbCrLf, 1000)))

        Assert.True(_rw.WriteMediaSettings(0, m, {NewSeparate()}, "RI", "user1"))

        Dim userDir = Path.Combine(Path.Combine(_dir, "RI"), "user1")
        Assert.DoesNotContain("stale", File.ReadAllText(Path.Combine(userDir, "media1.cfg")))
        Dim m2 As typSettingMain = Nothing
        Dim s2() As typSeparateSettings = Nothing
        Assert.True(_rw.Read(userDir, True, m2, s2))
        ' 媒体の common.cfg にはパスフレーズではなく、そのチャレンジコードが入る
        Dim code = Assert.Single(m2.tSeparateFile).PassPhrase
        Assert.True(ChallengePassphrase(code, "pass 1"))
        Assert.False(ChallengePassphrase(code, "pass 2"))
        Assert.Equal({"OE", "TB"}, Assert.Single(s2).tSetting(enmBackupKind.Mailer).BackupObject)
    End Sub

    <Fact>
    Public Sub LicenceKey_IgnoresAnIncompleteKey()
        _rw.LicenceKey = {"A1", "B2", "C3", "D4"}
        ' A key with an empty part and a three-part key must both be ignored, so the check below
        ' expects a code made from A1..D4.
        _rw.LicenceKey = {"X1", "", "X3", "X4"}
        _rw.LicenceKey = {"X1", "X2", "X3"}

        Assert.True(_rw.WriteMediaSettings(0, NewMain(), {NewSeparate()}, "RI", "user1"))

        Dim m2 As typSettingMain = Nothing
        ' Passing False with Nothing for the medium array reads only the common settings.
        Assert.True(_rw.Read(Path.Combine(Path.Combine(_dir, "RI"), "user1"), False, m2, Nothing))
        Assert.Equal(ChallengeCode("pass 1", {"A1", "B2", "C3", "D4"}), m2.tSeparateFile(0).PassPhrase)
    End Sub

    <Fact>
    Public Sub Read_FolderWithoutCommonCfg_ReturnsFalse()
        ' The fresh test folder is empty, so there is no common.cfg and Read returns False even
        ' with Nothing for both outputs.
        Assert.False(_rw.Read(_dir, True, Nothing, Nothing))
    End Sub

End Class
