Public Class dlgDeleteReadonly
    Private Sub dlgDeleteReadonly_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed

    End Sub

    Private Sub Button_Click(sender As Object, e As EventArgs) Handles btnAll.Click, btnCancel.Click
        ' Confirming returns Yes, not OK, so callers must check for Yes.
        If sender Is Me.btnAll Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Yes
        ElseIf sender Is btnCancel Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        End If

        Me.Close()
    End Sub


End Class
