' A modal dialog asks for a backup encryption passphrase and closes with OK only when the typed
' text passes a check. The caller passes the stored passphrase, a media-side value and a four-part
' license key to the constructor, then reads the accepted text back through GetPassPhrase after
' the dialog returns. OK chooses the media check or the PC check by _isStandAlone, and the PC
' check also accepts a daily password derived from the license key through two native calls. A
' failed check shows a message and keeps the dialog open, while Cancel closes it with
' DialogResult.Cancel.
Imports CommonVB

Public Class dlgInputPassPhrase
    Private _PassPhrase As String = ""
    Private _PassPhraseMedia As String = ""
    ''' <summary>
    ''' Holds the four license key parts; GetOneDayPassword reads only the first character of each
    ''' and gives up when any part is empty.
    ''' </summary>
    Private _LKey() As String = {"", "", "", ""}

    ''' <summary>
    ''' Returns the constructor's value until a check succeeds, then the text the user typed; a
    ''' daily password match leaves it unchanged.
    ''' </summary>
    Friend ReadOnly Property GetPassPhrase() As String
        Get
            Return _PassPhrase
        End Get
    End Property

    Public Sub New(ByVal PassPhrase As String, ByVal PassPhraseMedia As String, ByVal LKey() As String)

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        _PassPhrase = PassPhrase
        _PassPhraseMedia = PassPhraseMedia
        _LKey = LKey

    End Sub

    Private Sub dlgInputPassPhrase_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtPassphrese.Text = ""
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try
            Dim flg As Boolean
            ' When the check fails neither branch closes the form, so the user can retry;
            ' exceptions surface as an error box naming the class and method.
            If _isStandAlone Then
                flg = CheckPasswordMedia()
            Else
                flg = CheckPasswordPC()
            End If
            If flg Then
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()
            End If
            Return
        Catch ex As Exception
            MessageBox.Show(Me, Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name & ":" & Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & ex.Message, "AirBack エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' Function	 : CheckPasswordMedia
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 	入力されたパスワードをチェックする
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Function CheckPasswordMedia() As Boolean
        Try
            ' Only when ChallengePassphrase accepts the typed text against the media value is that
            ' text kept as the result.
            If CommonFunc.ChallengePassphrase(_PassPhraseMedia, txtPassphrese.Text) Then
                _PassPhrase = txtPassphrese.Text
                Return True
            End If
            MessageBox.Show(Me, "暗号パスワードが一致しません。" & vbCrLf & "確認の上、再入力してください。", "AirBack 注意", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        Catch ex As Exception
            MessageBox.Show(Me, Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name & ":" & Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & ex.Message, "AirBack エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' -----------------------------------------------------------------------------
    ''' Function	 : CheckPasswordPC
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 	入力されたパスワードをチェックする
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Function CheckPasswordPC() As Boolean
        Try
            Dim adummy(0) As Char : adummy(0) = vbNullChar
            Dim strPW As String = CommonFunc.DoDecryptPassphrase(_PassPhrase)
            ' Both conditions must hold: the text equals the decrypted stored passphrase and it
            ' passes the media challenge. And evaluates both sides, so ChallengePassphrase runs
            ' even when the first comparison fails.
            If txtPassphrese.Text = strPW And CommonFunc.ChallengePassphrase(_PassPhraseMedia, txtPassphrese.Text) Then
                _PassPhrase = txtPassphrese.Text
                Return True
            Else
                If _isStandAlone = False Then
                    ' An empty daily password means the license key was unusable, so the fallback
                    ' is skipped rather than letting an empty entry match.
                    Dim strPWDay As String = GetOneDayPassword()
                    If strPWDay <> "" Then
                        If txtPassphrese.Text = strPWDay Then
                            Return True
                        End If
                    End If
                End If
            End If
            MessageBox.Show(Me, "暗号パスワードが一致しません。" & vbCrLf & "確認の上、再入力してください。", "AirBack 注意", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        Catch ex As Exception
            MessageBox.Show(Me, Reflection.MethodBase.GetCurrentMethod().ReflectedType.Name & ":" & Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & ex.Message, "AirBack エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    Public Function GetOneDayPassword() As String
        Try
            ' Requires exactly four non-null key parts; any other shape yields an empty string.
            If _LKey Is Nothing OrElse _LKey.Length <> 4 Then Return ""
            If _LKey(0) = "" Or _LKey(1) = "" Or _LKey(2) = "" Or _LKey(3) = "" Then Return ""

            Dim key1() As Byte = System.Text.Encoding.ASCII.GetBytes(_LKey(0))
            Dim key2() As Byte = System.Text.Encoding.ASCII.GetBytes(_LKey(1))
            Dim key3() As Byte = System.Text.Encoding.ASCII.GetBytes(_LKey(2))
            Dim key4() As Byte = System.Text.Encoding.ASCII.GetBytes(_LKey(3))
            ' Passes the first byte of each part's ASCII encoding to the native library to get a
            ' numeric ID.
            Dim lid As UInteger = GetIDFromLicenseKey(key1(0), key2(0), key3(0), key4(0))
            ' psw(10) allocates 11 zero-filled bytes for the native call to write into through a
            ' reference to its first element.
            Dim psw(10) As Byte
            'ライセンスキーから本日のパスワードを取得する
            GetTodaysPassword(lid, psw(0))
            ' Trailing NULs left in the unused part of the buffer are trimmed, so a six-character
            ' password comes back as six characters, not eleven.
            Return System.Text.Encoding.ASCII.GetString(psw).TrimEnd(vbNullChar)
        Catch tex As Exception
        End Try
        ' Any exception, including one from a native call, also ends here with an empty string.
        Return ""
    End Function

    Private Declare Function GetIDFromLicenseKey Lib "AirBackCommons.dll" (ByRef lk1 As Byte, ByRef lk2 As Byte, ByRef lk3 As Byte, ByRef lk4 As Byte) As UInteger
    Private Declare Function GetTodaysPassword Lib "AirBackCommons.dll" (ByVal ID As UInteger, ByRef password As Byte) As Boolean

End Class
