''' <summary>
''' Walks a backup folder tree and builds a flat restore list, and also holds helpers that map
''' folder codes to source types, read INI values through kernel32 and ask for a passphrase.
''' AddRestoreList recurses depth-first and appends one pipe-delimited record per folder and per
''' file. It shares its progress and cancel state with the caller through the ProgressDialog, the
''' ByRef counters and the ByRef list. ChgRx77SourceType maps a folder name to a source type by its
''' position in FIX_DIR, so the array order and the Select cases must stay in step.
''' </summary>
Module modMediaExe

    Enum enmRetMakeList
        OK
        NG
        CANCEL
    End Enum

    ''' <summary>
    ''' ChgRx77SourceType matches by index, so index 0 gives LD, 1 gives NP and so on. Inserting or
    ''' reordering entries silently changes which type a folder name maps to.
    ''' </summary>
    Public FIX_DIR() As String = {"LD", "NP", "MD", "MM", "MP", "DT", "OE", "OL", _
          "TB", "WM", "WL", "BK", "IE", "FF"}

    Public _TmpPath As String = ""
    Public _LogPath As String = ""
    Public _SetPath As String = ""
    Public _TmpFile As String = ""
    Public _RestoreOrDelete As RestoreOrDelete

    ''' <summary>
    ''' Each record is "type|kind|source|destination|flag". Kind is 0 for a folder and 1 for a file,
    ''' and flag is 1 when the original file name was recovered. The result is NG for a missing
    ''' start folder or any exception, and CANCEL after the shared list has been cleared.
    ''' </summary>
    Public Function AddRestoreList(ByVal eRX77SourceType As CommonVB.CommonFunc.enmRX77SourceType, ByVal TargetBaseGen As String, ByVal IsTemporaryFolder As Boolean, _
                                   ByVal StartPathDE As String, ByVal StartPath As String, ByVal ToRestore As String, ByRef lstRestore As List(Of String), _
                                   ByVal pd As ProgressDialog, ByRef cntF As Long, ByRef cntD As Long, ByVal isOnePack As Boolean) As enmRetMakeList
        Try

            Dim dirInfo As New System.IO.DirectoryInfo(CommonVB.CommonFunc.AddFolderSlash(StartPath))
            ' A missing start folder returns NG before anything is added, so the list and counters
            ' stay untouched.
            If Not dirInfo.Exists Then
                Return enmRetMakeList.NG
            End If

            'ディレクトリを作成する
            Dim RestoreNow As String = ""

            ' Chooses which prefix to strip from StartPath. In one-pack mode with a temporary
            ' folder it strips TargetBaseGen, and in every other case StartPathDE. Example:
            ' StartPath "D:\bk\LD\a" with StartPathDE "D:\bk\LD" leaves "\a".
            If isOnePack Then
                If IsTemporaryFolder Then
                    RestoreNow = StartPath.Replace(TargetBaseGen, "")
                Else
                    RestoreNow = StartPath.Replace(StartPathDE, "")
                End If
            Else
                RestoreNow = StartPath.Replace(StartPathDE, "")
            End If

            ' Path.Combine returns its second argument alone when that argument is rooted, and
            ' "\a" is rooted. Without this trim, ToRestore would be dropped, and "\a" becomes "a"
            ' so the result is ToRestore\a.
            If RestoreNow.StartsWith("\") Then
                RestoreNow = RestoreNow.Substring(1, RestoreNow.Length - 1)
            End If

            RestoreNow = System.IO.Path.Combine(ToRestore, RestoreNow)

            ' The folder record is written first, then the whole subtree, and only then this
            ' folder's own files, so a folder always appears before anything inside it.
            lstRestore.Add(eRX77SourceType.ToString & "|0|" & StartPath & "|" & RestoreNow & "|0")
            cntD += 1
            pd.CountUp()
            pd.Message = "リストアリスト作成中... " & pd.Total.ToString

            'サブフォルダを再帰処理する
            For Each sdInfo As System.IO.DirectoryInfo In dirInfo.GetDirectories
                ' On cancel the entire shared list is cleared, including entries added by outer
                ' calls. The outer calls then just pass CANCEL upward.
                If pd.Canceled Then
                    lstRestore.Clear()
                    Return enmRetMakeList.CANCEL
                End If

                ' Only CANCEL from a subfolder stops the walk. An NG from a subfolder is not
                ' checked, and the loop goes on with the next one.
                If AddRestoreList(eRX77SourceType, TargetBaseGen, IsTemporaryFolder, StartPathDE, sdInfo.FullName, ToRestore, lstRestore, pd, cntF, cntD, isOnePack) = enmRetMakeList.CANCEL Then
                    Return enmRetMakeList.CANCEL
                End If
            Next

            ' This one buffer receives the recovered original name and is reused for every file in
            ' this folder.
            Dim sAttribute As New System.Text.StringBuilder("", 512)
            Dim res As Boolean
            Dim CopyToFileName As String
            For Each fiInfo As System.IO.FileInfo In dirInfo.GetFiles
                If pd.Canceled Then
                    lstRestore.Clear()
                    Return enmRetMakeList.CANCEL
                End If

                ' Here the destination folder is built by plain concatenation, not Path.Combine,
                ' so the stripped part keeps its leading backslash. Example: "E:\r" & "\a" gives
                ' "E:\r\a", and the file name is then combined onto that.
                If CommonVB.CommonFunc.RX77GetOriginalFileName(fiInfo.FullName, sAttribute) Then
                    res = True
                    'コピー先のファイル名を作成する
                    If isOnePack Then
                        'コピー先のファイル名 = コピー先のフォルダ名 & 変換前のファイル名
                        CopyToFileName = System.IO.Path.Combine(ToRestore & StartPath.Replace(TargetBaseGen, ""), sAttribute.ToString)
                    Else
                        'コピー先のファイル名 = コピー先のフォルダ名 & 変換前のファイル名
                        CopyToFileName = System.IO.Path.Combine(ToRestore & StartPath.Replace(StartPathDE, ""), sAttribute.ToString)
                    End If
                Else
                    res = False
                    'コピー先のファイル名を作成する
                    If isOnePack Then
                        'コピー先のファイル名 = コピー先のフォルダ名 & 元のファイル名
                        CopyToFileName = System.IO.Path.Combine(ToRestore & StartPath.Replace(TargetBaseGen, ""), fiInfo.Name)
                    Else
                        'コピー先のファイル名 = コピー先のフォルダ名 & 元のファイル名
                        CopyToFileName = System.IO.Path.Combine(ToRestore & StartPath.Replace(StartPathDE, ""), fiInfo.Name)
                    End If
                End If
                ' For LD and NP sources outside a temporary folder, the destination is always
                ' rebuilt from StartPathDE, which overrides the one-pack choice made just above.
                If Not IsTemporaryFolder And (eRX77SourceType = CommonVB.CommonFunc.enmRX77SourceType.LD Or eRX77SourceType = CommonVB.CommonFunc.enmRX77SourceType.NP) Then
                    If res Then
                        'コピー先のファイル名 = コピー先のフォルダ名 & 変換前のファイル名
                        CopyToFileName = System.IO.Path.Combine(ToRestore & StartPath.Replace(StartPathDE, ""), sAttribute.ToString)
                    Else
                        'コピー先のファイル名 = コピー先のフォルダ名 & 元のファイル名
                        CopyToFileName = System.IO.Path.Combine(ToRestore & StartPath.Replace(StartPathDE, ""), fiInfo.Name)
                    End If
                End If

                ' IIf returns Object, so ToString turns the chosen "1" or "0" back into a string
                ' for the concatenation.
                lstRestore.Add(eRX77SourceType.ToString & "|1|" & fiInfo.FullName & "|" & CopyToFileName & "|" & IIf(res, "1", "0").ToString)
                cntF += 1
                pd.CountUp()
                pd.Message = "リストアリスト作成中... " & pd.Total.ToString
            Next

            Return enmRetMakeList.OK

        Catch ex As Exception
            Return enmRetMakeList.NG
        End Try
    End Function

    ''' <summary>
    ''' The match is exact and case-sensitive, and any name not in FIX_DIR, including an empty
    ''' string, gives Other.
    ''' </summary>
    Public Function ChgRx77SourceType(ByVal StrSrc As String) As CommonVB.CommonFunc.enmRX77SourceType
        Select Case StrSrc
            Case FIX_DIR(0)
                Return CommonVB.CommonFunc.enmRX77SourceType.LD
            Case FIX_DIR(1)
                Return CommonVB.CommonFunc.enmRX77SourceType.NP
            Case FIX_DIR(2)
                Return CommonVB.CommonFunc.enmRX77SourceType.MD
            Case FIX_DIR(3)
                Return CommonVB.CommonFunc.enmRX77SourceType.MM
            Case FIX_DIR(4)
                Return CommonVB.CommonFunc.enmRX77SourceType.MP
            Case FIX_DIR(5)
                Return CommonVB.CommonFunc.enmRX77SourceType.DT
            Case FIX_DIR(6)
                Return CommonVB.CommonFunc.enmRX77SourceType.OE
            Case FIX_DIR(7)
                Return CommonVB.CommonFunc.enmRX77SourceType.OL
            Case FIX_DIR(8)
                Return CommonVB.CommonFunc.enmRX77SourceType.TB
            Case FIX_DIR(9)
                Return CommonVB.CommonFunc.enmRX77SourceType.WM
            Case FIX_DIR(10)
                Return CommonVB.CommonFunc.enmRX77SourceType.WL
            Case FIX_DIR(11)
                Return CommonVB.CommonFunc.enmRX77SourceType.BK
            Case FIX_DIR(12)
                Return CommonVB.CommonFunc.enmRX77SourceType.IE
            Case FIX_DIR(13)
                Return CommonVB.CommonFunc.enmRX77SourceType.FF
            Case Else
                Return CommonVB.CommonFunc.enmRX77SourceType.Other
        End Select

    End Function

    Private Declare Ansi Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" ( _
    ByVal lpAppName As String, _
    ByVal lpKeyName As String, _
    ByVal lpDefault As String, _
    ByVal lpReturnedString As System.Text.StringBuilder, _
    ByVal nSize As Integer, _
    ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' A missing file returns "" and ignores DefaultVal. The 1024-character buffer caps the value,
    ''' and longer values come back cut short by the API. Exceptions are rethrown with the method
    ''' name appended.
    ''' </summary>
    Public Function ReadStringFromIni(ByVal IniFile As String, ByVal SectionName As String, ByVal KeyName As String, Optional ByVal DefaultVal As String = "") As String
        Try
            Dim sReturnString As New System.Text.StringBuilder("", 1024)
            If Not IO.File.Exists(IniFile) Then Return ""
            Dim sSize As Integer = sReturnString.Capacity
            ' The API copies the value, or DefaultVal when the key is absent, into the buffer. The
            ' returned length in result is not used.
            Dim result As Integer = GetPrivateProfileString(SectionName, KeyName, DefaultVal, sReturnString, sSize, IniFile)
            Return (sReturnString.ToString)
        Catch ex As Exception
            Throw New ApplicationException(ex.Message & vbCrLf & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Function

    Private Declare Ansi Function GetPrivateProfileInt Lib "kernel32" Alias "GetPrivateProfileIntA" ( _
    ByVal lpAppName As String, _
    ByVal lpKeyName As String, _
    ByVal nDefault As Integer, _
    ByVal lpFileName As String) As Integer


    ''' <summary>
    ''' A missing file returns 0, not DefaultVal. When the file exists, the API itself falls back to
    ''' DefaultVal for an absent key.
    ''' </summary>
    Public Function ReadIntegerFromIni(ByVal IniFile As String, ByVal SectionName As String, ByVal KeyName As String, Optional ByVal DefaultVal As Integer = 0) As Integer
        Try
            If Not IO.File.Exists(IniFile) Then Return 0
            Return GetPrivateProfileInt(SectionName, KeyName, DefaultVal, IniFile)
        Catch ex As Exception
            Throw New ApplicationException(ex.Message & vbCrLf & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' When encryption is off it returns True at once without a dialog and leaves PassPhrase
    ''' unchanged. Otherwise only a Cancel result gives False, and any exception also gives False.
    ''' </summary>
    Public Function DoCheckPassPhrase(ByVal IsEncryption As Boolean, ByVal MediaKey As String, ByRef PassPhrase As String) As Boolean
        Try
            If IsEncryption = False Then Return True
            Dim d As New dlgInputPassPhrase
            d.SetPassPhraseMedia = MediaKey
            Dim res As DialogResult = d.ShowDialog
            ' The passphrase is read before Dispose and is assigned even when the user cancels, so
            ' callers must check the return value before using it.
            PassPhrase = d.GetPassPhrase
            d.Dispose()
            If res = Windows.Forms.DialogResult.Cancel Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

End Module
