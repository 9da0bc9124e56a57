''' <summary>
''' These tests cover AccessLog line output, ReadWriteConfigXML writing and reading one chosen
''' destination, the independence of CloneCopy results, and reading a missing file. Each test works
''' in its own GUID-named temp folder, created in the constructor and deleted in Dispose. Dest and
''' Item are shorthand for building a destination and a backup item. LogLines reads back the log
''' file that the logger wrote in that folder.
''' </summary>
Public Class LibrariesTests
    Implements IDisposable

    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "LibTests_" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(_dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(_dir, True)
    End Sub

    Private Function LogLines() As String()
        ' The log file is AccessLog_ plus today's date in yyyyMMdd format plus .log, in the folder
        ' given to AccessLog.
        Return File.ReadAllLines(Path.Combine(_dir, "AccessLog_" & Now.ToString("yyyyMMdd") & ".log"))
    End Function

    Private Shared Function Dest(folder As String, enc As Boolean, pass As String) As clsSeparateFile
        Return New clsSeparateFile With {.BackupToFolder = folder, .IsEncryption = enc, .IsCompress = True, .PassPhrase = pass}
    End Function

    Private Shared Function Item(kind As enmBackupKind, obj As String, Optional net As Boolean = False) As clsSetting
        Return New clsSetting With {.BackupKind = kind, .BackupObject = obj, .isNetworkDrive = net}
    End Function

    <Fact>
    Public Sub WriteLog_AppendsOneTabSeparatedLinePerCall()
        Dim log As New AccessLog.AccessLog(_dir)
        ' Each of the two calls must add exactly one line.
        log.WriteLog(AccessLog.AccessLog.enmLogKind.Normal, Now, AccessLog.AccessLog.enmMessageLevel.None, "C", "M", 0, 0, 0, "", "起動", "", "")
        log.WriteLog(AccessLog.AccessLog.enmLogKind.FS003, Now, AccessLog.AccessLog.enmMessageLevel.Warn, "cls", "meth", 1, 2, 3, "E:\bk", "a", "b", "OE")

        Dim lines = LogLines()
        Assert.Equal(2, lines.Length)
        ' The first tab-separated field is not compared. The rest are the kind name, "WRN" for
        ' Warn, and then the arguments in call order.
        Assert.Equal({"FS003", "WRN", "cls", "meth", "1", "2", "3", "E:\bk", "a", "b", "OE"}, lines(1).Split(ControlChars.Tab).Skip(1).ToArray())
        Assert.Contains("起動", lines(0))
    End Sub

    <Fact>
    Public Sub Write_OneDestination_ThenRead_GivesItBack()
        Dim main As New clsSettingMain
        main.tSeparateFile.Add(Dest("E:\AirBackData", False, ""))
        main.tSeparateFile.Add(Dest("F:\AirBackData", True, "pass 1"))
        Dim sep0 As New clsSeparateSettings
        sep0.tSetting.Add(Item(enmBackupKind.デスクトップ, "C:\Users\a\Desktop"))
        Dim sep1 As New clsSeparateSettings
        sep1.tSetting.Add(Item(enmBackupKind.文書, "C:\Users\a\Documents"))
        sep1.tSetting.Add(Item(enmBackupKind.メールAirWord, "TB"))
        sep1.tSetting.Add(Item(enmBackupKind.選択フォルダ, "\\srv\share", True))

        Dim rw As New ReadWriteXML.ReadWriteConfigXML(_dir, _dir, enmMode.保存, New AccessLog.AccessLog(_dir))
        ' The read below is expected to return only the second destination and sep1, so the final
        ' arguments, True and 1, limit the write to that one destination.
        Assert.True(rw.Write(_dir, main, {sep0, sep1}, "", True, 1))

        Dim mainR As New clsSettingMain
        Dim sepR() As clsSeparateSettings = Nothing
        Dim errMsg As String = ""
        Assert.True(rw.Read(_dir, mainR, sepR, errMsg, True))

        Dim f = Assert.Single(mainR.tSeparateFile)
        ' The passphrase comes back as the plain "pass 1" that was written.
        Assert.Equal({"F:\AirBackData", "True", "True", "pass 1"}, {f.BackupToFolder, f.IsEncryption.ToString, f.IsCompress.ToString, f.PassPhrase})
        ' Kind, object and network flag are joined with "|" so that each item is compared as one
        ' string.
        Assert.Equal(sep1.tSetting.Select(Function(s) s.BackupKind & "|" & s.BackupObject & "|" & s.isNetworkDrive),
                     Assert.Single(sepR).tSetting.Select(Function(s) s.BackupKind & "|" & s.BackupObject & "|" & s.isNetworkDrive))
    End Sub

    <Fact>
    Public Sub CloneCopy_IsIndependentOfTheOriginal()
        Dim main As New clsSettingMain
        main.tSeparateFile.Add(Dest("E:\x", False, ""))
        Dim sep As New clsSeparateSettings
        sep.tSetting.Add(Item(enmBackupKind.選択フォルダ, "D:\work"))

        Dim mainC = main.CloneCopy
        Dim sepC = sep.CloneCopy
        ' Changing an element and then clearing the clone's list must leave both the original list
        ' and its element untouched.
        mainC.tSeparateFile(0).BackupToFolder = "F:\y"
        mainC.tSeparateFile.Clear()
        sepC.tSetting(0).BackupObject = "D:\other"

        Assert.Equal("E:\x", Assert.Single(main.tSeparateFile).BackupToFolder)
        Assert.Equal("D:\work", sep.tSetting(0).BackupObject)
    End Sub

    <Fact>
    Public Sub Read_MissingFile_ReturnsFalseWithMessageAndLogs()
        Dim rw As New ReadWriteXML.ReadWriteConfigXML(_dir, _dir, enmMode.保存, New AccessLog.AccessLog(_dir))
        Dim sepR() As clsSeparateSettings = Nothing
        Dim errMsg As String = ""
        ' The folder "none" does not exist. The message must name AirBack.xml, and the log must
        ' hold exactly one line that names it.
        Assert.False(rw.Read(Path.Combine(_dir, "none"), New clsSettingMain, sepR, errMsg, True))
        Assert.Contains("AirBack.xml", errMsg)
        Assert.Contains("AirBack.xml", Assert.Single(LogLines()))
    End Sub

End Class
