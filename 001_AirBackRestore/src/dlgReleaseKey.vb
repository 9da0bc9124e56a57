Imports CommonVB

''' <summary>
''' Password check dialog that sets DialogResult to OK only when the typed password matches the one
''' stored in the registry, and to Cancel when the user cancels.
''' </summary>
Public Class dlgReleaseKey

    Private Sub dlgReleaseKey_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'インプットパスワードテキストボックス内のテキストをクリアする
        Me.txtInpPasswd.Text = ""
    End Sub

    Private Sub dlgReleaseKey_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim regkey As Microsoft.Win32.RegistryKey
        'スタートアップフォルダ内レジストリ登録文字列用変数を初期化する
        Dim regstr As String = ""

        'AirBackフォルダを開く
        regkey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\RI\RX77", False)
        'AirBackフォルダ内のレジストリ"PW"を参照する
        If Not regkey Is Nothing Then
            ' If the key exists but has no PW value, the default empty string is compared in the
            ' same way as a stored value.
            regstr = regkey.GetValue("PW", "")
            'AirBackフォルダを閉じる
            regkey.Close()
        Else
            'レジストリにセキュリティパスワードが登録されていない場合、
            '警告を発して処理を終了する
            MessageBox.Show(Me, "セキュリティパスワードが登録されていません。", "AirBack 注意", _
                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        'レジストリ内のセキュリティパスワードとパスワード入力欄のパスワードが
        '異なっている場合、警告を発して処理を終了する
        If Not regstr = CommonFunc.CalcMD5(Me.txtInpPasswd.Text) Then
            MessageBox.Show(Me, "セキュリティパスワードが一致しません。", "AirBack 注意", _
                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' Leaving here keeps the dialog open with its result unchanged, so the user can retry
            ' or cancel.
            Exit Sub
        End If

        'OKボタンとして動作させる
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        'キャンセルボタンとして動作させる
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
