''' <summary>
''' These xUnit tests check shared helpers: ListViewItemComparer ordering by kind and direction, the
''' drive list singleton, the folder slash helper, unit conversion, passphrase challenge codes, MD5,
''' backup kind names, mail and browser code lookup, and drive icon choice. Each test builds its own
''' inputs and shares no state with the others. The Row helper builds a one-cell ListViewItem whose
''' first subitem carries a separate name, so the comparer can be given a text and a name that
''' disagree.
''' </summary>
Public Class CommonVBTests

    ''' <summary>
    ''' The name is set on SubItems(0), the same cell as the text. In the Name case of the theory,
    ''' the text "z" sorts before "a" only by name ("a" before "b"), so that case requires ordering
    ''' by the name.
    ''' </summary>
    Private Shared Function Row(text As String, Optional name As String = "") As ListViewItem
        Dim li As New ListViewItem(text)
        li.SubItems(0).Name = name
        Return li
    End Function

    <Fact>
    Public Sub ListViewItemComparer_SortsSizeColumnByNumber()
        ' A plain text sort would give "10 KB", "100 KB", "9 KB", so the expected order shows that
        ' the Size kind compares the numbers.
        Dim rows As New ArrayList From {Row("10 KB"), Row("9 KB"), Row("100 KB")}
        rows.Sort(New ListViewItemComparer(0, SortOrder.Ascending, ListViewItemComparer.enmSortItem.Size))
        Assert.Equal({"9 KB", "10 KB", "100 KB"}, rows.Cast(Of ListViewItem).Select(Function(li) li.Text))
    End Sub

    <Theory>
    <InlineData(ListViewItemComparer.enmSortItem.Name, "a", "z", "b", "a")>
    <InlineData(ListViewItemComparer.enmSortItem.Size, "", "9 KB", "", "10 KB")>
    <InlineData(ListViewItemComparer.enmSortItem.Numeric, "", "9", "", "10")>
    <InlineData(ListViewItemComparer.enmSortItem.DateTime, "", "2023/12/31 23:59", "", "2024/01/01 00:00")>
    <InlineData(ListViewItemComparer.enmSortItem.DateTime, "", "2024/01/05 9:07:00", "", "2024/01/05 10:00:00")>
    <InlineData(ListViewItemComparer.enmSortItem.Other, "", "abc", "", "abd")>
    Public Sub ListViewItemComparer_OrdersEachKindBothWays(kind As ListViewItemComparer.enmSortItem, xName As String, x As String, yName As String, y As String)
        ' For every kind, ascending must give a negative result, descending a positive one and
        ' None zero. In the second DateTime row the text "10:00" sorts before "9:07", so that row
        ' needs a time comparison.
        Assert.True(New ListViewItemComparer(0, SortOrder.Ascending, kind).Compare(Row(x, xName), Row(y, yName)) < 0)
        Assert.True(New ListViewItemComparer(0, SortOrder.Descending, kind).Compare(Row(x, xName), Row(y, yName)) > 0)
        Assert.Equal(0, New ListViewItemComparer(0, SortOrder.None, kind).Compare(Row(x, xName), Row(y, yName)))
    End Sub

    <Fact>
    Public Sub ListViewItemComparer_RowThatIsNoListViewItem_Throws()
        ' Compare takes Object arguments, and two strings are expected to raise
        ' ApplicationException instead of being compared as text.
        Assert.Throws(Of ApplicationException)(Function() New ListViewItemComparer(0, SortOrder.Ascending).Compare("a", "b"))
    End Sub

    <Fact>
    Public Sub SingletonDrives_ListsReadyDrives_AndRefreshReadsThemAgain()
        Dim drives = SingletonDrives.GetInstance()
        Dim before = drives.DriveNames.Cast(Of String).ToList()
        ' The root of the temp folder's drive, for example "C:\", must be in the list.
        Assert.Contains(Path.GetPathRoot(Path.GetTempPath()), before)

        drives.doRefresh()

        ' After doRefresh the list must match the earlier one in content and in order.
        Assert.Equal(before, drives.DriveNames.Cast(Of String))
    End Sub

    <Fact>
    Public Sub AddFolderSlash_AddsOneTrailingBackslash()
        Assert.Equal("C:\a\", AddFolderSlash("C:\a"))
        Assert.Equal("C:\a\", AddFolderSlash("C:\a\"))
    End Sub

    <Fact>
    Public Sub CnvUnit_GivesEachNumberInTheUnit_KilobytesRoundedUp()
        ' 1 byte gives 1 KB and 1025 gives 2 KB, so any remainder rounds up. 0 stays 0 KB and 1024
        ' is exactly 1 KB.
        Assert.Equal({"1 KB", "2 KB"}, CnvUnit(enmCalUnitType.Kbyte, 1, 1025))
        Assert.Equal({"0 KB", "1 KB"}, CnvUnit(enmCalUnitType.Kbyte, 0, 1024))
        Assert.Equal("999 B", CnvUnit(enmCalUnitType.B, 999, 999)(0))
    End Sub

    <Fact>
    Public Sub ChallengePassphrase_AcceptsTheRightPassphraseOnly()
        ' The code depends on the passphrase and on all four key parts: changing only D4 to D5
        ' must give a different code.
        Dim code = ChallengeCode("pass 1", {"A1", "B2", "C3", "D4"})
        Assert.True(ChallengePassphrase(code, "pass 1"))
        Assert.False(ChallengePassphrase(code, "pass 2"))
        Assert.NotEqual(code, ChallengeCode("pass 1", {"A1", "B2", "C3", "D5"}))
        ' 設定に平文で保存したパスフレーズ
        Assert.True(ChallengePassphrase("pass 1", "pass 1"))
        Assert.False(ChallengePassphrase("pass 1", "pass"))
        Assert.Equal("pass 1", DoDecryptPassphrase("pass 1"))
    End Sub

    <Fact>
    Public Sub CalcMD5_IsLowerCaseHex()
        ' This is the MD5 of "abc" as 32 lowercase hex digits.
        Assert.Equal("900150983cd24fb0d6963f7d28e17f72", CalcMD5("abc"))
    End Sub

    <Fact>
    Public Sub BackupKind_NamesTheFiveFolders_ByNumberAndByKind()
        ' Numbers 0 to 4 map in this order: desktop first, then document, music, pictures and
        ' videos.
        Assert.Equal({"デスクトップ", "ドキュメント", "ミュージック", "ピクチャ", "ビデオ"}, Enumerable.Range(0, 5).Select(Function(i) BackupKind(i)))
        Assert.Equal("ドキュメント", BackupKind(enmBackupKind.Document))
        Assert.Equal("デスクトップ", BackupKind(enmBackupKind.Desktop))
        ' ツリーのノードのキーはそれぞれ別で、シークレットフォルダーは"SF"
        Dim keys = {enmBackupKind.Document, enmBackupKind.Music, enmBackupKind.Pictures, enmBackupKind.Videos, enmBackupKind.Desktop, enmBackupKind.ArbitraryFolder, enmBackupKind.SF}.Select(Function(k) k.ToString)
        ' The seven enum names used as keys must all differ.
        Assert.Equal(7, keys.Distinct.Count)
        Assert.Equal("SF", enmBackupKind.SF.ToString)
    End Sub

    <Fact>
    Public Sub MailAndBrowser_KindNameAndFolderCode_GiveTheSameSource()
        ' The two-letter folder code and the enum name of a kind map to the same source. An
        ' unknown code such as "ZZ" falls back to rstSource.
        Assert.Equal(enmRX77SourceType.rstOE, GetRx77SourceTypeMailorBrowser("OE"))
        Assert.Equal(enmRX77SourceType.rstOE, GetRx77SourceTypeMailorBrowser(enmBackupKind.メールAirWord.ToString))
        Assert.Equal(enmRX77SourceType.rstGC, GetRx77SourceTypeMailorBrowser(enmBackupKind.インターネットChrome.ToString))
        Assert.Equal(enmRX77SourceType.rstSource, GetRx77SourceTypeMailorBrowser("ZZ"))

        ' index is passed by reference: "EG" sets it to 9, and the unknown "ZZ" returns the code
        ' itself and leaves index at 9.
        Dim index As Integer = -1
        Assert.Equal("Microsoft Edge", GetMailerBrowerName("EG", index))
        Assert.Equal(9, index)
        Assert.Equal("ZZ", GetMailerBrowerName("ZZ", index))
        Assert.Equal(9, index)
    End Sub

    <Fact>
    Public Sub MediaType_PicksTheIconOfTheDrive()
        ' The DriveType value less one is passed in: network gives icon 2, removable 1 and fixed
        ' 0.
        Assert.Equal(2, ChgEnumMediaType(GetEnumMediaType(DriveType.Network - 1)))
        Assert.Equal(1, ChgEnumMediaType(GetEnumMediaType(DriveType.Removable - 1)))
        Assert.Equal(0, ChgEnumMediaType(GetEnumMediaType(DriveType.Fixed - 1)))
    End Sub

End Class
