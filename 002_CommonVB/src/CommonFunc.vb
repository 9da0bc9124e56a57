Option Explicit On

''' <summary>
''' リストア・設定ファイル・検索で共通に使う列挙と関数
''' </summary>
Public Class CommonFunc

#Region "列挙"
    ''' <summary>
    ''' バックアップの種類。Instant～Browser(0～5)とFolderInstruction(6)は設定のtSettingの添字。
    ''' 同じ種類を指す名前は同じ値にする。ツリーのキー(X.ToString)と各処理のCaseがそれで一致する。
    ''' </summary>
    Public Enum enmBackupKind
        ''' <summary>
        ''' Values 0 through 5 are consecutive so each kind can be used directly as an array
        ''' position, and inserting a member before Browser would shift every later position.
        ''' </summary>
        Instant = 0
        EveryWeek = 1
        Regularly = 2
        Timer = 3
        Mailer = 4
        Browser = 5
        '選択フォルダ(任意のフォルダ)
        FolderInstruction = 6
        ''' <summary>
        ''' Every name down to S3 equals FolderInstruction (6), so Enum.TryParse of any of them
        ''' gives 6 and a Case on any of them matches the same value.
        ''' </summary>
        ArbitraryFolder = FolderInstruction
        FolderOthers = FolderInstruction
        OtherDrive = FolderInstruction
        選択フォルダ = FolderInstruction
        S3 = FolderInstruction
        'デスクトップ(DT)
        Desktop = 7
        デスクトップ = Desktop
        ''' <summary>
        ''' Each alias in this group equals Desktop (7), so code that selects on MediaMyDoc or
        ''' Folder takes the same branch as Desktop.
        ''' </summary>
        MediaMyDoc = Desktop
        Folder = Desktop
        'ドキュメント(MD)
        Document = 8
        文書 = Document
        Zenlogic = Document
        'ミュージック(MM)
        Music = 9
        音楽 = Music
        'ピクチャ(MP)
        Picture = 10
        Pictures = Picture
        画像 = Picture
        SMARTsync = Picture
        'ビデオ(MV)
        Video = 11
        Videos = Video
        動画 = Video
        a360line = Video
        'シークレットフォルダー(ノードのキーを"SF"と比べるので別名を持たせない)
        SF = 12
        ''' <summary>
        ''' Values 13 to 20 have no aliases, and BackupKind and GetRx77SourceTypeMailorBrowser have
        ''' no case for them.
        ''' </summary>
        ZenlogicMy = 13
        Favoriates = 14
        その他 = 15
        CLOUD = 16
        CIFS = 17
        FTP = 18
        EXTERNAL = 19
        OTHER = 20
        'メール(OE, OL, TB, WM, WL, BK の順)
        MailAddr = 30
        メールAirWord = MailAddr
        MailBox = 31
        メールRemo = MailBox
        SendBox = 32
        メールRichInfo = SendBox
        Sign = 33
        メールShunkan = Sign
        TelBook = 34
        メールMoconavi = TelBook
        TelForwardTo = 35
        メールGrape = TelForwardTo
        'インターネット(IE, GC, FF, EG)
        InternetFavo = 40
        インターネットIE = InternetFavo
        InternetFind = 41
        インターネットChrome = InternetFind
        InternetTFHistory = 42
        インターネットFF = InternetTFHistory
        Cookie = 43
    End Enum

    ''' <summary>
    ''' RX77のソース種類。rstLD～rstSFはFIX_DIRの並び(0～17)。
    ''' 別名はGetTargetBaseの並び、またはその名前が指すフォルダのrstと同じ値にする。
    ''' </summary>
    Public Enum enmRX77SourceType
        ''' <summary>
        ''' GetRx77SourceTypeMailorBrowser returns only rstOE through rstFF, or rstSource for
        ''' anything it does not recognise.
        ''' </summary>
        rstLD = 0
        rstNP = 1
        rstMD = 2
        rstMM = 3
        rstMP = 4
        rstMV = 5
        rstDT = 6
        rstOE = 7
        rstOL = 8
        rstTB = 9
        rstWM = 10
        rstWL = 11
        rstBK = 12
        rstEG = 13
        rstIE = 14
        rstGC = 15
        rstFF = 16
        rstSF = 17
        'FIX_DIRにないコード
        rstSource = 18
        'LD
        Other = rstLD
        ''' <summary>
        ''' Every alias here compares equal to rstLD (0), so a Case on LOCAL, LocalDisk or
        ''' RemovableDisk cannot tell them apart.
        ''' </summary>
        LOCAL = rstLD
        選択フォルダ = rstLD
        LocalData = rstLD
        その他 = rstLD
        RemovableDisk = rstLD
        LocalDisk = rstLD
        'NP
        Network = rstNP
        ネットワーク = rstNP
        NotPath = rstNP
        'MD
        Zenlogic = rstMD
        MyDocument = rstMD
        文書 = rstMD
        Memo = rstMD
        'MM
        Desktop = rstMM
        MyMusic = rstMM
        音楽 = rstMM
        Schedule = rstMM
        'MP
        SmartSync = rstMP
        MyPicture = rstMP
        写真 = rstMP
        Map = rstMP
        'MV
        a360line = rstMV
        Video = rstMV
        動画 = rstMV
        Movie = rstMV
        'DT
        MyDocuments = rstDT
        デスクトップ = rstDT
        Database = rstDT
        Folder = rstDT
        'OE
        OutlookExpress6 = rstOE
        OutlookExpress = rstOE
        'OL
        OutLookExpress5 = rstOL
        Outlook = rstOL
        'TB
        MicrosoftMail = rstTB
        ThunderBird = rstTB
        'WM
        Becky = rstWM
        WinMail = rstWM
        'WL
        Sleipnir = rstWL
        WinLiveMail = rstWL
        'BK
        NetscapeNewsMail = rstBK
        'EG
        MicrosoftEdge = rstEG
        Edge = rstEG
        'IE
        IEFavorites = rstIE
        IEFav = rstIE
        Favorites = rstIE
        'GC
        Chrome = rstGC
        GoogleCrome = rstGC
        'FF
        EudoraMail = rstFF
        FirefoxBM = rstFF
        'SF
        ZenlogicMy = rstSF
        StickyFold = rstSF
        SF = rstSF
        SynchFac = rstSF
        'フォルダを持たないもの
        Invalid = 19
        UNKNOUWN = 20
        ACT仕掛中 = 21
        CLOUD = 22
        CIFS = 23
        FTP = 24
        EXTERAL = 25
    End Enum

    ''' <summary>リストア一覧の種別欄(0:フォルダ、1:ファイル)</summary>
    Public Enum enmRestoreType
        Folder = 0
        File = 1
        NotPath = 2
    End Enum

    Public Enum enmRX77SourceKind
        フォルダ = 0
        ファイル = 1
    End Enum

    ''' <summary>Folderはフォルダ(0)でもファイル(1)でもない値(メーラーの一括リストア)</summary>
    Public Enum enmBackupInkds
        ''' <summary>
        ''' Numbering starts at 1, so an Integer left at its default 0 matches neither File nor
        ''' Folder.
        ''' </summary>
        File = 1
        Folder = 2
    End Enum

    ''' <summary>メディアの種類(DriveType - 1)</summary>
    Public Enum enmMediaType
        ''' <summary>
        ''' For example, DriveType.Removable (2) minus 1 gives Removable (1). Other drive types
        ''' beyond Network become unnamed values through GetEnumMediaType.
        ''' </summary>
        Other = 0
        Removable = 1
        Fixed = 2
        Network = 3
    End Enum

    Public Enum enmBackupKindFolder
        Along = 0
    End Enum

    Public Enum enmBackupKindMailer
        Along = 0
    End Enum

    Public Enum enmBackupKindInternet
        Along = 0
    End Enum

    Public Enum enmTimeStampFAT
        No = 0
        Yes = 1
    End Enum

    ''' <summary>
    ''' GetOsVersion returns only XP or Other, so MyFlich is never produced by the code shown here.
    ''' </summary>
    Public Enum enmOsKind
        Other = 0
        MyFlich = 1
        XP = 2
    End Enum

    Public Enum enmImageList
        'ツリーのシークレットフォルダーの画像は、この次の番号(secretfolder.ico)
        _SIFIconImageIndex = 9
    End Enum

    ''' <summary>
    ''' CnvUnit formats every value other than Kbyte in bytes, including values outside this enum.
    ''' </summary>
    Public Enum enmCalUnitType
        B = 0
        Kbyte = 1
    End Enum

    ''' <summary>
    ''' DoDecryptPassphrase2 passes enmRX77LicenseKey as the keyType to GetCryptKey.
    ''' </summary>
    Public Enum enmRX77KeyType
        enmRX77LicenseKey = 0
        rktSF = 1
    End Enum
#End Region

#Region "構造体"
    ''' <summary>
    ''' Sequential layout with Unicode strings makes the structure match the wide-character form
    ''' that SHGetFileInfoW fills through its ByRef argument. The fixed buffers hold 260 and 80
    ''' characters.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Public Structure SHFILEINFO
        Public hIcon As IntPtr
        Public iIcon As Integer
        Public dwAttributes As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)>
        Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)>
        Public szTypeName As String
    End Structure
#End Region

#Region "外部関数"
    <DllImport("shell32.dll", CharSet:=CharSet.Unicode)>
    Public Shared Function SHGetFileInfoW(ByVal pszPath As String, ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, ByVal cbFileInfo As Integer, ByVal uFlags As Integer) As IntPtr
    End Function

    ''' <summary>
    ''' The call returns 0 on success. lpnLength passes in the buffer size in characters and is
    ''' updated by the call.
    ''' </summary>
    <DllImport("mpr.dll", CharSet:=CharSet.Unicode)>
    Private Shared Function WNetGetConnection(ByVal lpLocalName As String, ByVal lpRemoteName As StringBuilder, ByRef lpnLength As Integer) As Integer
    End Function

    ''' <summary>RX77エンジンの初期化</summary>
    <DllImport("AirBackCommons.dll")>
    Public Shared Sub RX77Init(ByVal mode As Integer)
    End Sub

    ''' <summary>バックアップファイルに元のファイル名があればTrueとその名前を返す</summary>
    <DllImport("AirBackCommons.dll", CharSet:=CharSet.Unicode)>
    Public Shared Function RX77GetOriginalFileName(ByVal lpFileName As String, ByVal lpOriginalName As StringBuilder) As Boolean
    End Function

    ''' <summary>SF.datの暗号鍵情報を復号して、バイト列の先頭(outBuf)から書き込む</summary>
    <DllImport("AirBackCommons.dll", CharSet:=CharSet.Unicode)>
    Public Shared Sub EzCrypt(ByVal lpSource As String, ByRef outBuf As Byte)
    End Sub

    ''' <summary>文字列から16バイトの暗号化キーを作り、バイト列の先頭(outKey)から書き込む</summary>
    <DllImport("AirBackCommons.dll", CharSet:=CharSet.Unicode)>
    Public Shared Sub GetCryptKey(ByVal keyType As enmRX77KeyType, ByVal lpSource As String, ByRef outKey As Byte)
    End Sub
#End Region

#Region "関数"
    ''' <summary>フォルダ名の末尾に\が無ければ付ける</summary>
    Public Shared Function AddFolderSlash(ByVal path As String) As String
        ' An empty path becomes "\", and "C:\a" becomes "C:\a\". A Nothing path throws here.
        If path.EndsWith("\") Then Return path
        Return path & "\"
    End Function

    ''' <summary>
    ''' バイト数を指定の単位の表示文字列にする。引数の数値ごとに1つずつ返す。
    ''' Kbyteは切り上げで "12 KB"、Bは "12,345 B"。
    ''' </summary>
    Public Shared Function CnvUnit(ByVal eUnit As enmCalUnitType, ByVal size1 As ULong, ByVal size2 As ULong) As String()
        ' The two sizes are packed into an array so that one loop fills ret(0) from size1 and
        ' ret(1) from size2.
        Dim sizes() As ULong = {size1, size2}
        Dim ret(sizes.Length - 1) As String
        For i As Integer = 0 To sizes.Length - 1
            Select Case eUnit
                Case enmCalUnitType.Kbyte
                    ' Dividing a ULong by 1024 gives a Double, so Ceiling rounds any partial
                    ' kilobyte up. For example, 1025 bytes becomes 2 KB and 0 bytes becomes "0
                    ' KB".
                    ret(i) = Format(Math.Ceiling(sizes(i) / 1024), "#,##0") & " KB"
                Case Else
                    ' The "#,##0" format uses the current culture's group separator, so 12345
                    ' becomes "12,345 B" with a comma separator.
                    ret(i) = Format(sizes(i), "#,##0") & " B"
            End Select
        Next
        Return ret
    End Function

    ''' <summary>
    ''' フォルダ種類の表示名。frmSearchは0～4(DT, MD, MM, MP, MV)で、ツリーはenmBackupKindで呼ぶ。
    ''' </summary>
    Public Shared Function BackupKind(ByVal kind As Integer) As String
        ' Each Case accepts both the search index and the matching enmBackupKind value, so 2 and 9
        ' both give ミュージック. Any other number, including SF (12), falls through to the empty
        ' string.
        Select Case kind
            Case 0, enmBackupKind.Desktop
                Return "デスクトップ"
            Case 1, enmBackupKind.Document
                Return "ドキュメント"
            Case 2, enmBackupKind.Music
                Return "ミュージック"
            Case 3, enmBackupKind.Picture
                Return "ピクチャ"
            Case 4, enmBackupKind.Video
                Return "ビデオ"
        End Select
        Return ""
    End Function

    Public Shared Function GetEnumMediaType(ByVal value As Integer) As enmMediaType
        ' CType does not check the range, so an integer with no named member is returned as an
        ' unnamed enum value rather than rejected. The same holds for the three GetEnumBackupKind
        ' functions below.
        Return CType(value, enmMediaType)
    End Function

    ''' <summary>メディアの種類からImageListForSelectの番号(0:HDD、1:USB、2:ネットワーク)</summary>
    Public Shared Function ChgEnumMediaType(ByVal eMedia As enmMediaType) As Integer
        ' Fixed and Other both fall through to 0, so they share the HDD image.
        Select Case eMedia
            Case enmMediaType.Removable
                Return 1
            Case enmMediaType.Network
                Return 2
        End Select
        Return 0
    End Function

    Public Shared Function GetEnumBackupKindFolder(ByVal value As Integer) As enmBackupKindFolder
        Return CType(value, enmBackupKindFolder)
    End Function

    Public Shared Function GetEnumBackupKindMailer(ByVal value As Integer) As enmBackupKindMailer
        Return CType(value, enmBackupKindMailer)
    End Function

    Public Shared Function GetEnumBackupKindInternet(ByVal value As Integer) As enmBackupKindInternet
        Return CType(value, enmBackupKindInternet)
    End Function

    Public Shared Function Is64bitOS() As Boolean
        Return Environment.Is64BitOperatingSystem
    End Function

    ''' <summary>Windows XP(NT 5.x)だけを見分ける。それ以外はOther。</summary>
    Public Shared Function GetOsVersion() As enmOsKind
        ' Major version 5 covers NT 5.0, 5.1 and 5.2, so all three are reported as XP.
        If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Environment.OSVersion.Version.Major = 5 Then
            Return enmOsKind.XP
        End If
        Return enmOsKind.Other
    End Function

    ''' <summary>UTF-8の文字列のMD5を小文字の16進32桁で返す</summary>
    Public Shared Function CalcMD5(ByVal str As String) As String
        Using md5 As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
            ' BitConverter.ToString produces pairs joined by dashes, such as "9E-10-…". Removing
            ' the dashes and lowercasing leaves 32 hex characters. A Nothing str throws in
            ' GetBytes.
            Return BitConverter.ToString(md5.ComputeHash(Encoding.UTF8.GetBytes(str))).Replace("-", "").ToLower()
        End Using
    End Function

    ''' <summary>
    ''' パスフレーズとライセンスキーから作るチャレンジコード。
    ''' 前半32桁はライセンスキーのMD5(種)、後半32桁は種とパスフレーズのMD5。
    ''' 種がコードに入っているので、ライセンスキーの無い媒体でもChallengePassphraseで確かめられる。
    ''' </summary>
    Public Shared Function ChallengeCode(ByVal passPhrase As String, ByVal licenceKey() As String) As String
        ' The key parts are joined with "-" before hashing, so {"AAA","BBB"} is hashed as
        ' "AAA-BBB". The 32-character seed followed by the 32-character second hash makes a
        ' 64-character code.
        Dim seed As String = CalcMD5(String.Join("-", licenceKey))
        Return seed & CalcMD5(seed & passPhrase)
    End Function

    ''' <summary>
    ''' 入力したパスフレーズが設定の値と合うか。設定の値はChallengeCodeか、パスフレーズそのもの。
    ''' </summary>
    Public Shared Function ChallengePassphrase(ByVal stored As String, ByVal typed As String) As Boolean
        ' A length of 64 marks the ChallengeCode form. The first 32 characters are reused as the
        ' seed, and the hash of seed plus typed must equal the last 32 characters, so no licence
        ' key is needed to check it.
        If stored.Length = 64 AndAlso stored.Substring(32) = CalcMD5(stored.Substring(0, 32) & typed) Then
            Return True
        End If
        ' Any stored value that fails the check above is compared as plain text. This includes a
        ' 64-character value whose hash did not match.
        Return DoDecryptPassphrase(stored) = typed
    End Function

    ''' <summary>設定に保存したパスフレーズを平文で返す(設定には平文で保存している)</summary>
    Public Shared Function DoDecryptPassphrase(ByVal stored As String) As String
        Return stored
    End Function

    ''' <summary>設定に保存したパスフレーズからGetCryptKeyで作る16バイトの暗号化キー</summary>
    Public Shared Function DoDecryptPassphrase2(ByVal stored As String) As Byte()
        ' key(15) gives 16 elements. The native routine writes 16 bytes starting at the address
        ' passed for key(0), so the array must not be smaller.
        Dim key(15) As Byte
        GetCryptKey(enmRX77KeyType.enmRX77LicenseKey, DoDecryptPassphrase(stored), key(0))
        Return key
    End Function

    ''' <summary>
    ''' メール・ブラウザのフォルダコード(OE, GC, ...)か、その種類の名前(enmBackupKind)からソース種類を返す
    ''' </summary>
    Public Shared Function GetRx77SourceTypeMailorBrowser(ByVal name As String) As enmRX77SourceType
        ' TryParse accepts kind names such as "Cookie" and numeric strings such as "30", and both
        ' are rewritten to folder codes. A folder code such as "OE" is not a member name, so it
        ' fails to parse and is left unchanged.
        Dim kind As enmBackupKind
        If [Enum].TryParse(name, kind) Then
            ' A parsed value that has no Case keeps the original name. For example, "SF" parses to
            ' 12, stays "SF", and finally yields rstSource because the second Select has no "SF".
            Select Case kind
                Case enmBackupKind.MailAddr : name = "OE"
                Case enmBackupKind.MailBox : name = "OL"
                Case enmBackupKind.SendBox : name = "TB"
                Case enmBackupKind.Sign : name = "WM"
                Case enmBackupKind.TelBook : name = "WL"
                Case enmBackupKind.TelForwardTo : name = "BK"
                Case enmBackupKind.InternetFavo : name = "IE"
                Case enmBackupKind.InternetFind : name = "GC"
                Case enmBackupKind.InternetTFHistory : name = "FF"
                Case enmBackupKind.Cookie : name = "EG"
            End Select
        End If
        Select Case name
            Case "OE" : Return enmRX77SourceType.rstOE
            Case "OL" : Return enmRX77SourceType.rstOL
            Case "TB" : Return enmRX77SourceType.rstTB
            Case "WM" : Return enmRX77SourceType.rstWM
            Case "WL" : Return enmRX77SourceType.rstWL
            Case "BK" : Return enmRX77SourceType.rstBK
            Case "EG" : Return enmRX77SourceType.rstEG
            Case "IE" : Return enmRX77SourceType.rstIE
            Case "GC" : Return enmRX77SourceType.rstGC
            Case "FF" : Return enmRX77SourceType.rstFF
        End Select
        ' Unknown codes, kind names without a mapping, and the empty string all end here.
        Return enmRX77SourceType.rstSource
    End Function

    ''' <summary>
    ''' フォルダコードから一覧に出す名前を返し、indexにfrmAirBackRestore.GetEnmRx77SourceTypeの番号を入れる。
    ''' 知らないコードはそのまま返し、indexは変えない。
    ''' </summary>
    Public Shared Function GetMailerBrowerName(ByVal code As String, ByRef index As Integer) As String
        ' The index order differs from the source-type order: FF is 7 and GC is 8 here, while
        ' rstGC comes before rstFF.
        Select Case code
            Case "OE" : index = 0 : Return "Outlook Express"
            Case "OL" : index = 1 : Return "Outlook"
            Case "TB" : index = 2 : Return "Thunderbird"
            Case "WM" : index = 3 : Return "Windows Mail"
            Case "WL" : index = 4 : Return "Windows Live Mail"
            Case "BK" : index = 5 : Return "Becky!"
            Case "IE" : index = 6 : Return "Internet Explorer"
            Case "FF" : index = 7 : Return "Firefox"
            Case "GC" : index = 8 : Return "Google Chrome"
            Case "EG" : index = 9 : Return "Microsoft Edge"
        End Select
        ' index is left untouched here, so the caller must set it beforehand if it reads it after
        ' an unknown code.
        Return code
    End Function

    ''' <summary>ネットワークドライブのパス(Z:\a)をUNC(\\srv\share\a)にする。UNCや割り当ての無いドライブはそのまま。</summary>
    Public Shared Function GetUNCFromFullPath(ByVal fullPath As String) As String
        ' A path that is already UNC needs no lookup.
        If fullPath.StartsWith("\\") Then Return fullPath
        ' The buffer's capacity is passed as its length in characters. The call may shorten the
        ' length to the size it actually used.
        Dim remote As New StringBuilder(512)
        Dim length As Integer = remote.Capacity
        ' Only the drive part, such as "Z:", is looked up. If Z: maps to \\srv\share, "Z:\a"
        ' becomes "\\srv\share\a". A non-zero result, for example on a local drive, leaves the
        ' path unchanged. A path shorter than two characters throws.
        If WNetGetConnection(fullPath.Substring(0, 2), remote, length) = 0 Then
            Return remote.ToString() & fullPath.Substring(2)
        End If
        Return fullPath
    End Function

    ''' <summary>スプリッタの位置を画面のDPIに合わせる(96 DPIでは変えない)</summary>
    Public Shared Sub ReadjustSplitContainerForDpi(ByVal sc As System.Windows.Forms.SplitContainer)
        Using g As System.Drawing.Graphics = sc.CreateGraphics()
            ' The distance is scaled by DpiX/96 and rounded by CInt, so 200 at 144 DPI becomes
            ' 300.
            If g.DpiX <> 96 Then sc.SplitterDistance = CInt(sc.SplitterDistance * g.DpiX / 96)
        End Using
    End Sub
#End Region

End Class
