''' <summary>
''' AirBack アクセスログ
''' LogPath に 1 日 1 ファイル (AccessLog_yyyyMMdd.log, UTF-8) を作り、WriteLog 1 回につきタブ区切りの 1 行を追記する。
''' 行: 日時 種別 レベル クラス名 メソッド名 数値1 数値2 数値3 文字列1 文字列2 文字列3 文字列4
''' </summary>
Public Class AccessLog

    ''' <summary>ログ種別</summary>
    Public Enum enmLogKind
        ''' <summary>
        ''' The member name, not its number, is written as the second column.
        ''' </summary>
        Normal
        Err
        BS001
        FS003
    End Enum

    ''' <summary>メッセージレベル</summary>
    Public Enum enmMessageLevel
        None
        INF
        WRN
        ''' <summary>
        ''' Warn has the same value as WRN, so either name logs the same level.
        ''' </summary>
        Warn = WRN
        ERR
    End Enum

    ''' <summary>
    ''' The folder is not checked here. If it does not exist, each write fails and the catch below
    ''' discards the error.
    ''' </summary>
    Private _LogPath As String

    Public Sub New(ByVal LogPath As String)
        _LogPath = LogPath
    End Sub

    '-----------------------------------------------------------------------------
    '　機能：ログを 1 行追記する。書けなくても呼出し元の処理は止めない。
    '-----------------------------------------------------------------------------
    Public Sub WriteLog(ByVal LogKind As enmLogKind, ByVal DateEvent As Date, ByVal MessageLevel As enmMessageLevel,
                        ByVal ClassName As String, ByVal MethodName As String,
                        ByVal Num1 As Integer, ByVal Num2 As Integer, ByVal Num3 As Integer,
                        ByVal Str1 As String, ByVal Str2 As String, ByVal Str3 As String, ByVal Str4 As String)
        Try
            ' Each argument becomes text through ToString, and a Nothing string becomes empty. A
            ' tab inside a text argument would split it into extra columns.
            Dim line As String = String.Join(vbTab, DateEvent.ToString("yyyy/MM/dd HH:mm:ss"), LogKind.ToString, MessageLevel.ToString,
                                             ClassName, MethodName, Num1, Num2, Num3, Str1, Str2, Str3, Str4)
            ' The file name comes from DateEvent rather than the current clock, so each event is
            ' filed under its own date. AppendAllText creates the file if it is missing.
            File.AppendAllText(Path.Combine(_LogPath, "AccessLog_" & DateEvent.ToString("yyyyMMdd") & ".log"), line & vbCrLf, System.Text.Encoding.UTF8)
        Catch
        End Try
    End Sub

End Class
