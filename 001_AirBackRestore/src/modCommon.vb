' Shared helpers for the restore tool. AddRestoreList walks a backup folder tree recursively and
' turns each folder and file into a pipe-delimited restore record. ChgRx77SourceType maps a short
' folder code to a source-type enum, and small wrappers read and write INI values through the
' Win32 profile API. DoCheckPassPhrase and GetPassPhraseSF obtain the key material needed to
' restore encrypted data; GetPassPhraseSF decodes a key file kept in the backup and checks it
' against a license read from the current user's registry. Failures are logged through the shared
' _AccessLog, so it must be assigned before any of these methods can hit an error.
Imports CommonVB

Module modCommon
#Region "Win32API"
  ''' <summary>
  ''' Ansi profile APIs; the string reader writes into a caller-sized StringBuilder and cuts off
  ''' values that do not fit.
  ''' </summary>
  Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
  Private Declare Function GetPrivateProfileInt Lib "kernel32" Alias "GetPrivateProfileIntA" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal nDefault As Integer, ByVal lpFileName As String) As Integer
  Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFilename As String) As Boolean
#End Region
#Region "AirBack Commons"
  ''' <summary>
  ''' Each ByRef Byte parameter lets the caller pass element 0 of a byte array, so the native side
  ''' receives a reference into that array rather than a single copied byte.
  ''' </summary>
  <System.Runtime.InteropServices.DllImport("AirBackCommons.dll", EntryPoint:="GetIDFromLicenseKey", CharSet:=System.Runtime.InteropServices.CharSet.Ansi)>
  Private Function GetIDFromLicenseKey(ByRef lk1 As Byte, ByRef lk2 As Byte, ByRef lk3 As Byte, ByRef lk4 As Byte) As System.UInt32
  End Function
#End Region
  ''' <summary>
  ''' Position matters: ChgRx77SourceType maps FIX_DIR(n) to a fixed enum member, so reordering or
  ''' inserting entries changes which source type a code yields.
  ''' </summary>
  Public FIX_DIR() As String = {"LD", _
                                "NP", _
                                "MD", _
                                "MM", _
                                "MP", _
                                "MV", _
                                "DT", _
                                "OE", _
                                "OL", _
                                "TB", _
                                "WM", _
                                "WL", _
                                "BK", _
                                "EG", _
                                "IE", _
                                "GC", _
                                "FF", _
                                "SF"}
  Public FIX_APPDATA As String = "LOCALAPPDATA"
  Public FIX_CHROME As String = "Google\Chrome"
  Public FIX_EDGE As String = "Packages\Microsoft.MicrosoftEdge_8wekyb3d8bbwe\AC\MicrosoftEdge\User\Default"
  ''' <summary>ログ・クラス</summary>
  Public _AccessLog As AccessLog.AccessLog
  ''' <summary>Class to restore or delete</summary>
  Public _RestoreOrDelete As RestoreOrDelete
  ''' <summary>staple for application work area(local)</summary>
  Public _TmpPath As String = ""
  ''' <summary>staple for log file path</summary>
  Public _LogPath As String = ""
  ''' <summary>ini file path</summary>
  Public _SetPath As String = ""
  ''' <summary>temp file path</summary>
  Public _TmpFile As String = ""
  Public _isStandAlone As Boolean = False
  Public _LKey() As String = {"", "", "", ""}
  ''' <summary>
  ''' OK means the walk finished; NG means the start folder was missing or an exception was caught;
  ''' CANCEL means the dialog was cancelled and the shared list was emptied.
  ''' </summary>
  Public Enum enmRetMakeList
    OK
    NG
    CANCEL
  End Enum
  ''' <summary>
  ''' Recursively appends one record for StartPath, then records for all its subfolders (depth
  ''' first), then one per file. Records go into the caller's lstRestore, which is shared by every
  ''' level of the recursion. cntD and cntF are running totals that the caller must initialise.
  ''' </summary>
  Public Function AddRestoreList(ByVal eRX77SourceType As CommonFunc.enmRX77SourceType,
                                 ByVal TargetBaseGen As String,
                                 ByVal IsTemporaryFolder As Boolean,
                                 ByVal StartPathDE As String,
                                 ByVal StartPath As String,
                                 ByVal ToRestore As String,
                                 ByRef lstRestore As List(Of String),
                                 ByVal pd As ProgressDialog,
                                 ByRef cntF As Long,
                                 ByRef cntD As Long,
                                 ByVal isOnePack As Boolean,
                                 ByVal isSF As Boolean) As enmRetMakeList
    Try
      Dim dirTop As New System.IO.DirectoryInfo(CommonFunc.AddFolderSlash(StartPath))
      ' A missing folder yields NG before anything is added or counted.
      If dirTop.Exists = False Then
        Return enmRetMakeList.NG
      End If
      Dim strTmp As String = ""
      ' The backup-side prefix to strip depends on the layout: TargetBaseGen only when isOnePack
      ' and IsTemporaryFolder are both set, otherwise StartPathDE.
      If isOnePack Then
        If IsTemporaryFolder Then
          strTmp = StartPath.Replace(TargetBaseGen, "")
        Else
          strTmp = StartPath.Replace(StartPathDE, "")
        End If
      Else
        strTmp = StartPath.Replace(StartPathDE, "")
      End If
      ' Example: StartPathDE "D:\bk\DE", StartPath "D:\bk\DE\docs" gives "\docs", then "docs", and
      ' Combine with ToRestore "C:\r" gives "C:\r\docs". Without stripping the leading separator,
      ' Combine would treat "\docs" as rooted and discard ToRestore.
      If strTmp.StartsWith("\") OrElse strTmp.StartsWith(System.IO.Path.DirectorySeparatorChar) Then
        strTmp = strTmp.Substring(1, strTmp.Length - 1)
      End If
      strTmp = System.IO.Path.Combine(ToRestore, strTmp)
      ' Folder record: type|0|source|destination|0|SF flag. The second field is 0 for folders and
      ' 1 for files; the fifth field is always 0 for folders.
      lstRestore.Add(eRX77SourceType.ToString & "|" & 0 & "|" & StartPath & "|" & strTmp & "|0|" & IIf(isSF, "1", "0").ToString)
      cntD += 1
      pd.CountUp()
      pd.Message = "リストアリスト作成中... " & pd.Total.ToString
      Dim isRX77 As Boolean
      Dim OriName As System.Text.StringBuilder
      Dim strFN As String
      ' Subfolders are handled before this folder's files, so a parent's file records come after
      ' all records from its subtree.
      For Each dir As System.IO.DirectoryInfo In dirTop.GetDirectories
        If pd.Canceled = True Then
          ' Clearing here discards every record built so far, including those from outer recursion
          ' levels, because the list is shared.
          lstRestore.Clear()
          Return enmRetMakeList.CANCEL
        End If
        ' Only CANCEL is passed upward; a subfolder that returns NG is skipped and the walk goes
        ' on.
        If AddRestoreList(eRX77SourceType,
                          TargetBaseGen,
                          IsTemporaryFolder,
                          StartPathDE,
                          CommonFunc.AddFolderSlash(StartPath) & dir.Name,
                          ToRestore,
                          lstRestore,
                          pd,
                          cntF,
                          cntD,
                          isOnePack,
                          isSF) = enmRetMakeList.CANCEL Then
          ' 発生しない筈だが、念のため
          Return enmRetMakeList.CANCEL
        End If
      Next
      ' One 512-character buffer is reused for every file's original name.
      OriName = New System.Text.StringBuilder("", 512)
      For Each fl As System.IO.FileInfo In dirTop.GetFiles
        If pd.Canceled = True Then
          lstRestore.Clear()
          Return enmRetMakeList.CANCEL
        End If
        ' When the file is recognised, the destination uses the name returned in OriName instead
        ' of the stored file name, and the record is flagged as such.
        If CommonFunc.RX77GetOriginalFileName(fl.FullName, OriName) Then
          isRX77 = True
          If isOnePack Then
            ' ToRestore is concatenated, not combined, with the remaining relative path, which
            ' keeps its leading separator. Example: "C:\r" & "\docs" then Combine with "a.txt"
            ' gives "C:\r\docs\a.txt".
            strFN = System.IO.Path.Combine(ToRestore & StartPath.Replace(TargetBaseGen, ""), OriName.ToString)
          Else
            strFN = System.IO.Path.Combine(ToRestore & StartPath.Replace(StartPathDE, ""), OriName.ToString)
          End If
        Else
          isRX77 = False
          If isOnePack Then
            strFN = System.IO.Path.Combine(ToRestore & StartPath.Replace(TargetBaseGen, ""), fl.Name)
          Else
            strFN = System.IO.Path.Combine(ToRestore & StartPath.Replace(StartPathDE, ""), fl.Name)
          End If
        End If
        ' For the rstLD and rstNP types outside a temporary folder, the destination is always
        ' rebuilt from StartPathDE, overriding the isOnePack choice above.
        If Not IsTemporaryFolder And (eRX77SourceType = CommonFunc.enmRX77SourceType.rstLD Or eRX77SourceType = CommonFunc.enmRX77SourceType.rstNP) Then
          If isRX77 Then
            strFN = System.IO.Path.Combine(ToRestore & StartPath.Replace(StartPathDE, ""), OriName.ToString)
          Else
            strFN = System.IO.Path.Combine(ToRestore & StartPath.Replace(StartPathDE, ""), fl.Name)
          End If
        End If
        ' File record: type|1|full source path|destination|1 if the original name was recovered,
        ' else 0|SF flag.
        lstRestore.Add(eRX77SourceType.ToString & "|" & 1 & "|" & fl.FullName & "|" & strFN & "|" & IIf(isRX77, "1", "0").ToString & "|" & IIf(isSF, "1", "0").ToString)
        cntF += 1
        pd.CountUp()
        pd.Message = "リストアリスト作成中... " & pd.Total.ToString
      Next
      Return enmRetMakeList.OK
    Catch ex As Exception
      ' The list is not cleared here, so the caller sees NG with whatever records were added
      ' before the failure.
      _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.Err, Now, AccessLog.AccessLog.enmMessageLevel.Err, System.Reflection.MethodBase.GetCurrentMethod.ReflectedType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, 0, 0, 0, ex.Message, "", "", "")
      Return enmRetMakeList.NG
    End Try
  End Function
  ''' <summary>
  ''' Maps a code by its position in FIX_DIR. For example "LD" is FIX_DIR(0) and returns rstLD; any
  ''' code not in the array returns rstSource.
  ''' </summary>
  Public Function ChgRx77SourceType(ByVal StrSrc As String) As CommonFunc.enmRX77SourceType
    Select Case StrSrc
      Case FIX_DIR(0)
        Return CommonFunc.enmRX77SourceType.rstLD
      Case FIX_DIR(1)
        Return CommonFunc.enmRX77SourceType.rstNP
      Case FIX_DIR(2)
        Return CommonFunc.enmRX77SourceType.rstMD
      Case FIX_DIR(3)
        Return CommonFunc.enmRX77SourceType.rstMM
      Case FIX_DIR(4)
        Return CommonFunc.enmRX77SourceType.rstMP
      Case FIX_DIR(5)
        Return CommonFunc.enmRX77SourceType.rstMV
      Case FIX_DIR(6)
        Return CommonFunc.enmRX77SourceType.rstDT
      Case FIX_DIR(7)
        Return CommonFunc.enmRX77SourceType.rstOE
      Case FIX_DIR(8)
        Return CommonFunc.enmRX77SourceType.rstOL
      Case FIX_DIR(9)
        Return CommonFunc.enmRX77SourceType.rstTB
      Case FIX_DIR(10)
        Return CommonFunc.enmRX77SourceType.rstWM
      Case FIX_DIR(11)
        Return CommonFunc.enmRX77SourceType.rstWL
      Case FIX_DIR(12)
        Return CommonFunc.enmRX77SourceType.rstBK
      Case FIX_DIR(13)
        Return CommonFunc.enmRX77SourceType.rstEG
      Case FIX_DIR(14)
        Return CommonFunc.enmRX77SourceType.rstIE
      Case FIX_DIR(15)
        Return CommonFunc.enmRX77SourceType.rstGC
      Case FIX_DIR(16)
        Return CommonFunc.enmRX77SourceType.rstFF
      Case FIX_DIR(17)
        Return CommonFunc.enmRX77SourceType.rstSF
    End Select
    Return CommonFunc.enmRX77SourceType.rstSource
  End Function
  Function ReadStringFromIni(ByVal IniFile As String,
                             ByVal SectionName As String,
                             ByVal KeyName As String,
                             Optional ByVal DefaultVal As String = "") As String
    Try
      Dim capacity As Integer
      ' Values longer than the 1024-character buffer are cut short by the API.
      Dim retVal As New System.Text.StringBuilder("", 1024)
      ' When the file is absent this returns an empty string, not DefaultVal; DefaultVal applies
      ' only when the file exists but the key is missing.
      If System.IO.File.Exists(IniFile) = False Then
        Return ""
      End If
      capacity = retVal.Capacity
      GetPrivateProfileString(SectionName, KeyName, DefaultVal, retVal, capacity, IniFile)
      Return retVal.ToString
    Catch ex As Exception
      _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.Err, Now, AccessLog.AccessLog.enmMessageLevel.Err, System.Reflection.MethodBase.GetCurrentMethod.ReflectedType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, 0, 0, 0, ex.Message, "", "", "")
      Return ""
    End Try
  End Function
  Function ReadIntegerFromIni(ByVal IniFile As String,
                              ByVal SectionName As String,
                              ByVal KeyName As String,
                              Optional ByVal DefaultVal As Integer = 0) As Integer
    Try
      ' A missing file returns 0 rather than DefaultVal.
      If System.IO.File.Exists(IniFile) = False Then
        Return 0
      End If
      ' The API parses the value as an integer and returns DefaultVal when the key is absent.
      Return GetPrivateProfileInt(SectionName, KeyName, DefaultVal, IniFile)
    Catch ex As Exception
      _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.Err, Now, AccessLog.AccessLog.enmMessageLevel.Err, System.Reflection.MethodBase.GetCurrentMethod.ReflectedType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, 0, 0, 0, ex.Message, "", "", "")
      Return 0
    End Try
  End Function
  ''' <summary>
  ''' Returns True at once for unencrypted data, leaving PassPhraseGet unchanged; otherwise it shows
  ''' the pass-phrase dialog, seeded with the given phrase, media key and license parts.
  ''' </summary>
  Public Function DoCheckPassPhrase(ByVal IsEncryption As Boolean,
                                    ByVal LKey() As String,
                                    ByVal PassPhrase As String,
                                    ByVal MediaKey As String,
                                    ByRef PassPhraseGet As String) As Boolean
    Try
      If IsEncryption = False Then Return True

      Dim dlg As New dlgInputPassPhrase(PassPhrase, MediaKey, LKey)
      Dim _ans As DialogResult = dlg.ShowDialog()
      ' PassPhraseGet is read before the result is checked, so it is filled even when the user
      ' cancels.
      PassPhraseGet = dlg.GetPassPhrase
      dlg.Dispose()
      ' Only Cancel counts as refusal; any other dialog result returns True.
      If _ans = DialogResult.Cancel Then
        Return False
      End If
      Return True
    Catch ex As Exception
      _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.Err, Now, AccessLog.AccessLog.enmMessageLevel.Err, System.Reflection.MethodBase.GetCurrentMethod.ReflectedType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, 0, 0, 0, ex.Message, "", "", "")
      Return False
    End Try
  End Function
  ''' <summary>
  ''' Builds a 16-byte key from the key file stored under backupTo. Each step that fails returns
  ''' False, and a warning box plus a log entry appear only when isFullSF is set, so partial
  ''' restores fail silently. PassPhraseGet is assigned only on success.
  ''' </summary>
  Public Function GetPassPhraseSF(ByVal isFullSF As Boolean,
                                  ByVal backupTo As String,
                                  ByRef PassPhraseGet() As Byte) As Boolean
    Try
      Dim SfDatPath As String = ""
      ' Resulting path: backupTo\RI\<current user name>\SF\SF.dat.
      SfDatPath = System.IO.Path.Combine(backupTo, "RI")
      SfDatPath = System.IO.Path.Combine(SfDatPath, System.Environment.UserName)
      SfDatPath = System.IO.Path.Combine(SfDatPath, "SF")
      SfDatPath = System.IO.Path.Combine(SfDatPath, "SF.dat")
      If System.IO.File.Exists(SfDatPath) = False Then
        If isFullSF Then
          MessageBox.Show("暗号鍵情報が無いので、リストアできません。",
                          "AirBack 警告",
                          MessageBoxButtons.OK,
                          MessageBoxIcon.Exclamation)
          _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.Err,
                              Now,
                              AccessLog.AccessLog.enmMessageLevel.Warn,
                              System.Reflection.MethodBase.GetCurrentMethod.ReflectedType.Name,
                              System.Reflection.MethodBase.GetCurrentMethod.Name,
                              0,
                              0,
                              0,
                              "暗号鍵情報ファイルが存在しない",
                              "",
                              "",
                              "")
        End If
        Return False
      End If
      Dim fEncoding As System.Text.Encoding = System.Text.Encoding.ASCII
      Dim fFile As System.IO.FileStream = Nothing
      fFile = New System.IO.FileStream(SfDatPath,
                                       IO.FileMode.Open,
                                       IO.FileAccess.Read,
                                       IO.FileShare.ReadWrite)
      Dim fStream As New System.IO.StreamReader(fFile, fEncoding)
      Dim dStr As String = ""
      ' Only the first non-empty line of the file is used; later lines are ignored.
      While fStream.EndOfStream = False
        dStr = fStream.ReadLine()
        If dStr <> "" Then
          Exit While
        End If
      End While
      fStream.Close()
      fFile.Close()
      If dStr = "" Then
        If isFullSF Then
          MessageBox.Show("暗号鍵情報が無いので、リストアできません。",
                          "AirBack 警告",
                          MessageBoxButtons.OK,
                          MessageBoxIcon.Exclamation)
          _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.Err,
                              Now,
                              AccessLog.AccessLog.enmMessageLevel.Warn,
                              System.Reflection.MethodBase.GetCurrentMethod.ReflectedType.Name,
                              System.Reflection.MethodBase.GetCurrentMethod.Name,
                              0,
                              0,
                              0,
                              "ファイル内に暗号鍵情報が無い",
                              "",
                              "",
                              "")
        End If
        Return False
      End If
      ' A VB array bound of dStr.Length gives dStr.Length + 1 bytes. The trailing zero bytes are
      ' trimmed off after decoding.
      Dim WorkEz(dStr.Length) As Byte
      Dim WorkS As String = ""
      CommonFunc.EzCrypt(dStr, WorkEz(0))
      WorkS = System.Text.Encoding.ASCII.GetString(WorkEz).TrimEnd(Chr(0))
      'AirBkアプリ暗号化文字列在るかと長さのチェック
      If WorkS.Length <> 23 And WorkS.Length <> 25 Then '長さ23桁と25桁
        If isFullSF Then
          MessageBox.Show("暗号鍵情報に誤りがあるので、リストアできません。",
                          "AirBack 警告",
                          MessageBoxButtons.OK,
                          MessageBoxIcon.Exclamation)
          _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.Err,
                              Now,
                              AccessLog.AccessLog.enmMessageLevel.Warn,
                              System.Reflection.MethodBase.GetCurrentMethod.ReflectedType.Name,
                              System.Reflection.MethodBase.GetCurrentMethod.Name,
                              0,
                              0,
                              0,
                              "暗号鍵情報に誤りがある",
                              "",
                              "",
                              "")
        End If
        Return False
      End If
      ' Keeps the middle part. A 25-character string loses its first 10 and last 5 characters,
      ' leaving 10; a 23-character one leaves 8.
      WorkS = WorkS.Substring(10, WorkS.Length - 10)
      WorkS = WorkS.Substring(0, WorkS.Length - 5)
      'シークレットフォルダーのライセンス
      Dim SKey() As String = GetLicenceOfSecretFolder()
      ' The registry license must split into exactly four parts; otherwise it is treated as not
      ' installed.
      If SKey Is Nothing OrElse SKey.Length <> 4 Then
        If isFullSF Then
          MessageBox.Show("シークレットフォルダーがインストールされていないので" & vbCrLf & "リストアできません。",
                          "AirBack 警告",
                          MessageBoxButtons.OK,
                          MessageBoxIcon.Exclamation)
          _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.Err,
                              Now,
                              AccessLog.AccessLog.enmMessageLevel.Warn,
                              System.Reflection.MethodBase.GetCurrentMethod.ReflectedType.Name,
                              System.Reflection.MethodBase.GetCurrentMethod.Name,
                              0,
                              0,
                              0,
                              "シークレットフォルダー未インストール",
                              "",
                              "",
                              "")
        End If
        Return False
      End If
      'AirBk暗号化文字列で作成したライセンスコードの総和と長さのチェック
      Dim b1() As Byte = System.Text.Encoding.ASCII.GetBytes(SKey(0))
      Dim b2() As Byte = System.Text.Encoding.ASCII.GetBytes(SKey(1))
      Dim b3() As Byte = System.Text.Encoding.ASCII.GetBytes(SKey(2))
      Dim b4() As Byte = System.Text.Encoding.ASCII.GetBytes(SKey(3))
      ' The native function reads the four parts' ASCII bytes and returns a numeric ID.
      Dim RetInt As UInt32 = GetIDFromLicenseKey(b1(0), b2(0), b3(0), b4(0))
      ' Comparison is numeric through text: "0000012345" converts to 12345 and matches an ID of
      ' 12345. A non-numeric middle part throws on conversion and ends in the catch below.
      If CType(WorkS, UInt64).ToString <> RetInt.ToString Then
        If isFullSF Then
          MessageBox.Show("シークレットフォルダーのライセンスが異なります。" & vbCrLf & "リストアできません。",
                          "AirBack 警告",
                          MessageBoxButtons.OK,
                          MessageBoxIcon.Exclamation)
          _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.Err,
                              Now,
                              AccessLog.AccessLog.enmMessageLevel.Warn,
                              System.Reflection.MethodBase.GetCurrentMethod.ReflectedType.Name,
                              System.Reflection.MethodBase.GetCurrentMethod.Name,
                              0,
                              0,
                              0,
                              "シークレットフォルダーライセンス差異がある",
                              "",
                              "",
                              "")
        End If
        Return False
      End If
      ' Bounds 0 to 15 give the 16 bytes that GetCryptKey writes into, starting at element 0.
      Dim OutBytes(15) As Byte
      CommonFunc.GetCryptKey(CommonFunc.enmRX77KeyType.rktSF, WorkS, OutBytes(0))
      PassPhraseGet = OutBytes
      Return True
    Catch ex As Exception
      _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.Err,
                          Now,
                          AccessLog.AccessLog.enmMessageLevel.Err,
                          System.Reflection.MethodBase.GetCurrentMethod.ReflectedType.Name,
                          System.Reflection.MethodBase.GetCurrentMethod.Name,
                          0,
                          0,
                          0,
                          ex.Message,
                          "",
                          "",
                          "")
      Return False
    End Try
  End Function
  ''' <summary>
  ''' Returns the four dash-separated parts of the License value under the current user's registry
  ''' key, opened read-only. It returns Nothing if the key, the value or the four-part shape is
  ''' missing; errors here are not logged.
  ''' </summary>
  Private Function GetLicenceOfSecretFolder() As String()
    Try
      Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\RI\SecretFolder\1.0", False)
      If key Is Nothing Then
        Return Nothing
      End If
      Dim WorkS As String = ""
      Dim keys() As String
      Try
        ' GetValue returns Nothing for a missing value, so ToString throws, and the inner catch
        ' returns Nothing.
        WorkS = key.GetValue("License").ToString
      Catch ex As Exception
        Return Nothing
      End Try
      ' "A-B-C-D" splits into four parts; "A-B-C" or "A-B-C-D-E" is rejected.
      keys = Split(WorkS, "-")
      If keys Is Nothing OrElse keys.Length <> 4 Then
        Return Nothing
      End If
      Return keys
    Catch ex As Exception
      Return Nothing
    End Try
  End Function
  Function WriteToIni(ByVal IniFile As String, _
                             ByVal SectionName As String, _
                             ByVal KeyName As String, _
                             ByVal value As String) As Boolean
    Try
      ' Returns the API's own success flag, and False on any exception; nothing is logged.
      Return WritePrivateProfileString(SectionName, KeyName, value, IniFile)
    Catch ex As Exception
      Return False
    End Try
  End Function
End Module
