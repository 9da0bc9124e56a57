''' <summary>
''' Two handlers set DialogResult to OK or Cancel and then close the form; they carry no Handles
''' clause, so this class attaches them to nothing.
''' </summary>
Public Class dlgWait

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        'フォームを閉じます。
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        'フォームを閉じます。
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

End Class
