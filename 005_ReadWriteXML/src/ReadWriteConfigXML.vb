''' <summary>
''' AirBack 設定ファイル (AirBack.xml) 読込み/書込み
''' ファイルは XmlSerializer で clsAirBack をそのまま保存したもの。
''' SeparateSettings(i) は SettingMain.tSeparateFile(i) (バックアップ先 i) の設定。
''' </summary>
Public Class ReadWriteConfigXML

    ''' <summary>
    ''' Read and Write both build the path as Path.Combine(folder, FILE_NAME), so the folder passed
    ''' to each call picks the file; for example, C:\set gives C:\set\AirBack.xml.
    ''' </summary>
    Private Const FILE_NAME As String = "AirBack.xml"

    Public Enum enmMode
        保存
    End Enum

    ''' <summary>
    ''' Only Failed uses this log, and only when IsWriteLog is True. A caller that passes Nothing
    ''' here must therefore pass IsWriteLog False to every call.
    ''' </summary>
    Private _AccessLog As Global.AccessLog.AccessLog

    '-----------------------------------------------------------------------------
    '　引数：SetPath     I   設定ファイルの保存先パス (Read/Write には改めてパスを渡す)
    '　　　：LogPath     I   ログファイルの保存先パス (ログは objAccessLog に書く)
    '　　　：Mode        I   動作モード
    '　　　：objAccessLog I  エラーを書くログ
    '-----------------------------------------------------------------------------
    Public Sub New(ByVal SetPath As String, ByVal LogPath As String, ByVal Mode As enmMode, ByVal objAccessLog As Global.AccessLog.AccessLog)
        _AccessLog = objAccessLog
    End Sub

    '-----------------------------------------------------------------------------
    '　機能：SetPath\AirBack.xml を読込む
    '　引数：SetPath          I   AirBack.xml のあるフォルダ
    '　　　：SettingMain      O   全体設定
    '　　　：SettingsSeparate O   バックアップ先ごとの設定
    '　　　：errMsg           O   失敗時のメッセージ
    '　　　：IsWriteLog       I   失敗時にログを書く場合 True
    '　戻値：True             O   読込めた場合 True
    '-----------------------------------------------------------------------------
    Public Function Read(ByVal SetPath As String, ByRef SettingMain As clsSettingMain, ByRef SettingsSeparate() As clsSeparateSettings,
                         ByRef errMsg As String, ByVal IsWriteLog As Boolean) As Boolean
        Dim fileName As String = Path.Combine(SetPath, FILE_NAME)
        Try
            ' The XmlRoot attribute on clsAirBack means the file's root element must be AirBack. A
            ' different root, or malformed XML, makes Deserialize throw InvalidOperationException,
            ' which the Catch turns into False.
            Dim xs As New XmlSerializer(GetType(clsAirBack))
            Dim cfg As clsAirBack
            ' A missing folder or file throws here, before anything is assigned. The call then
            ' returns False through Failed.
            Using sr As New StreamReader(fileName, System.Text.Encoding.UTF8)
                cfg = CType(xs.Deserialize(sr), clsAirBack)
            End Using
            ' The ByRef outputs are assigned only after deserialization has succeeded. On any
            ' failure, the caller's SettingMain and SettingsSeparate keep whatever they held
            ' before.
            SettingMain = cfg.SettingMain
            ' The array is returned as read. Position i matches SettingMain.tSeparateFile(i) only
            ' because Write always stores the two as a pair at position 0.
            SettingsSeparate = cfg.SeparateSettings
            Return True
        Catch ex As Exception
            ' GetCurrentMethod.Name here gives "Read", and Failed writes it into the log row.
            Return Failed(fileName, ex, System.Reflection.MethodBase.GetCurrentMethod.Name, IsWriteLog, errMsg)
        End Try
    End Function

    '-----------------------------------------------------------------------------
    '　機能：バックアップ先 Index の設定だけを SetPath\AirBack.xml に書込む
    '　引数：SetPath          I   書込み先フォルダ
    '　　　：SettingMain      I   全体設定
    '　　　：SettingsSeparate I   バックアップ先ごとの設定
    '　　　：errMsg           O   失敗時のメッセージ
    '　　　：IsWriteLog       I   失敗時にログを書く場合 True
    '　　　：Index            I   書込むバックアップ先
    '　戻値：True             O   書込めた場合 True
    '-----------------------------------------------------------------------------
    Public Function Write(ByVal SetPath As String, ByVal SettingMain As clsSettingMain, ByVal SettingsSeparate() As clsSeparateSettings,
                          ByRef errMsg As String, ByVal IsWriteLog As Boolean, ByVal Index As Integer) As Boolean
        Dim fileName As String = Path.Combine(SetPath, FILE_NAME)
        Try
            ' A fresh object is built that holds just the destination at Index. Whatever Index is,
            ' the file gets exactly one tSeparateFile entry and one SeparateSettings element, both
            ' at position 0. For example, writing Index 2 of three destinations stores only the
            ' third, and a later Read returns lists of length 1.
            Dim cfg As New clsAirBack
            cfg.SettingMain = New clsSettingMain
            ' An Index out of range for either collection throws here, before the StreamWriter
            ' opens. In that case the existing file is left as it was.
            cfg.SettingMain.tSeparateFile.Add(SettingMain.tSeparateFile(Index))
            cfg.SeparateSettings = {SettingsSeparate(Index)}
            Dim xs As New XmlSerializer(GetType(clsAirBack))
            ' With append set to False, the file is truncated and overwritten. If Serialize then
            ' throws, the old content is already gone.
            Using sw As New StreamWriter(fileName, False, System.Text.Encoding.UTF8)
                xs.Serialize(sw, cfg)
            End Using
            Return True
        Catch ex As Exception
            Return Failed(fileName, ex, System.Reflection.MethodBase.GetCurrentMethod.Name, IsWriteLog, errMsg)
        End Try
    End Function

    '-----------------------------------------------------------------------------
    '　機能：Read/Write の失敗: errMsg にファイル名と理由を入れ、IsWriteLog ならログに書く
    '　戻値：False
    '-----------------------------------------------------------------------------
    Private Function Failed(ByVal fileName As String, ByVal ex As Exception, ByVal MethodName As String, ByVal IsWriteLog As Boolean, ByRef errMsg As String) As Boolean
        ' errMsg holds the full path, then CRLF, then the exception text, for example
        ' "C:\set\AirBack.xml" followed by the not-found message.
        errMsg = fileName & vbCrLf & ex.Message
        If IsWriteLog Then
            ' The log row records the Err kind, the current time, the ERR level, this class's name
            ' ("ReadWriteConfigXML"), the caller's method name ("Read" or "Write"), three zeros,
            ' the path and the message.
            _AccessLog.WriteLog(Global.AccessLog.AccessLog.enmLogKind.Err, Now, Global.AccessLog.AccessLog.enmMessageLevel.ERR,
                                Me.GetType.Name, MethodName, 0, 0, 0, fileName, ex.Message, "", "")
        End If
        ' Because this always returns False, Read and Write can return its result straight from
        ' their Catch blocks.
        Return False
    End Function

    ''' <summary>AirBack.xml の中身 (ルート要素 AirBack)</summary>
    <XmlRoot("AirBack")>
    Public Class clsAirBack
        ''' <summary>
        ''' These two members are paired by position: SeparateSettings(i) holds the settings for
        ''' SettingMain.tSeparateFile(i).
        ''' </summary>
        Public SettingMain As clsSettingMain
        Public SeparateSettings() As clsSeparateSettings
    End Class

    ''' <summary>全体設定</summary>
    Public Class clsSettingMain
        ''' <summary>バックアップ先の一覧</summary>
        Public tSeparateFile As New List(Of clsSeparateFile)

        ''' <summary>
        ''' Each destination is copied through its own CloneCopy. Editing the copy's list or its
        ''' entries therefore leaves the original untouched.
        ''' </summary>
        Public Function CloneCopy() As clsSettingMain
            Dim CopyVal As New clsSettingMain
            For Each f As clsSeparateFile In Me.tSeparateFile
                CopyVal.tSeparateFile.Add(f.CloneCopy)
            Next
            Return CopyVal
        End Function
    End Class

    ''' <summary>バックアップ先 1 件</summary>
    Public Class clsSeparateFile
        ''' <summary>
        ''' Strings start as "", so an unset value never comes back as Nothing. XmlSerializer either
        ''' writes an empty element or omits a Nothing string, and an omitted element leaves the
        ''' initializer's "" in place.
        ''' </summary>
        Public BackupToFolder As String = ""
        Public IsEncryption As Boolean
        Public IsCompress As Boolean
        ''' <summary>暗号化パスフレーズ (入力されたまま)</summary>
        Public PassPhrase As String = ""

        Public Function CloneCopy() As clsSeparateFile
            ' MemberwiseClone is enough for a full copy here, because every field is a String or a
            ' Boolean and strings are immutable.
            Return CType(Me.MemberwiseClone, clsSeparateFile)
        End Function
    End Class

    ''' <summary>バックアップ先 1 件分の設定</summary>
    Public Class clsSeparateSettings
        ''' <summary>0～4 はフォルダ種別 (デスクトップ、文書、音楽、画像、動画)、5 以降はメール、インターネット、選択フォルダ</summary>
        Public tSetting As New List(Of clsSetting)

        ''' <summary>
        ''' Each clsSetting is cloned in turn, so the copy's list is new and so are its entries.
        ''' </summary>
        Public Function CloneCopy() As clsSeparateSettings
            Dim CopyVal As New clsSeparateSettings
            For Each s As clsSetting In Me.tSetting
                CopyVal.tSetting.Add(s.CloneCopy)
            Next
            Return CopyVal
        End Function
    End Class

    ''' <summary>バックアップ対象 1 件</summary>
    Public Class clsSetting
        ''' <summary>
        ''' XmlSerializer writes this enum by member name. A file that contains a name not in
        ''' enmBackupKind fails to read.
        ''' </summary>
        Public BackupKind As CommonFunc.enmBackupKind
        ''' <summary>フォルダはそのパス、メール・インターネットはフォルダコード (OE, GC など)</summary>
        Public BackupObject As String = ""
        ''' <summary>BackupObject が \\ で始まるネットワークのフォルダなら True</summary>
        Public isNetworkDrive As Boolean

        Public Function CloneCopy() As clsSetting
            ' The fields are an enum, a String and a Boolean, so a shallow copy fully separates
            ' the clone from the original.
            Return CType(Me.MemberwiseClone, clsSetting)
        End Function
    End Class

End Class
