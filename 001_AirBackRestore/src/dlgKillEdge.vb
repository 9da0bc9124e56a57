''' <summary>
''' Counts down from 30 in the title and presses OK by itself once the count passes zero, unless a
''' button closes the dialog first.
''' </summary>
Public Class dlgKillEdge
    Private _count As Integer = 30
    Private _caption As String = ""
    Private Sub dlgKillEdge_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        _caption = Me.Text
        Me.Text = _caption & "[" & _count.ToString & "]"
        tmrKill.Enabled = True
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub tmrKill_Tick(sender As Object, e As EventArgs) Handles tmrKill.Tick
        tmrKill.Enabled = False
        _count = _count - 1
        ' Starting at 30, the 31st tick makes the count -1, so the title shows 30 through 0 before
        ' the automatic OK.
        If _count < 0 Then
            Me.OK_Button.PerformClick()
        Else
            Me.Text = _caption & "[" & _count.ToString & "]"
            tmrKill.Enabled = True
        End If
    End Sub
End Class
