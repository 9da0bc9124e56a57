''' <summary>
''' 上書き確認ダイアログ。Yes:このファイルを上書き、OK:すべて上書き、No:このファイルをスキップ、
''' Ignore:既存のファイルをすべてスキップ、Cancel:中止。
''' </summary>
Public Class dlgOverWrite

    Public Sub New(ByVal isReadonly As Boolean, ByVal fileName As String, ByVal location As Point)

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.lblFileName.Text = fileName
        ' The read-only label shows only when isReadonly is True, and stays hidden otherwise.
        Me.lblReadonly.Visible = isReadonly
        Me.Location = location
    End Sub

End Class
