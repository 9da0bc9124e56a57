''' <summary>
''' Shows the outcome of a restore or delete run as six counts: files and folders, each with total,
''' succeeded and failed. The constructor stores the mode and counts after InitializeComponent. The
''' Load handler later reads those stored values to set the title and labels, so every value must
''' come in through the constructor. The OK button only closes the form.
''' </summary>
Public Class dlgResult
#Region "プロパティ"
    Private _eActMode As RestoreOrDelete.enmActModeUI

    ''' <summary>処理対象ファイル数</summary>
    Private _cntSumF As Long = 0

    ''' <summary>成功ﾌｧｲﾙ数</summary>
    Private _cntOkF As Long = 0

    ''' <summary>失敗ファイル数</summary>
    Private _cntNgF As Long = 0

    ''' <summary>処理対象フォルダ数</summary>
    Private _cntSumD As Long = 0

    ''' <summary>成功フォルダ数</summary>
    Private _cntOkD As Long = 0

    ''' <summary>失敗フォルダ数</summary>
    Private _cntNgD As Long = 0
#End Region

#Region "初期化処理"
    ''' <summary>コンストラクタ</summary>
    Public Sub New(ByVal eActMode As RestoreOrDelete.enmActModeUI, _
                    ByVal cntSumF As Long, ByVal cntOkF As Long, ByVal cntNgF As Long, _
                    ByVal cntSumD As Long, ByVal cntOkD As Long, ByVal cntNgD As Long)

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me._eActMode = eActMode
        '処理結果数の設定
        Me._cntSumF = cntSumF
        Me._cntOkF = cntOkF
        Me._cntNgF = cntNgF
        Me._cntSumD = cntSumD
        Me._cntOkD = cntOkD
        Me._cntNgD = cntNgD
    End Sub

    ''' <summary>読込処理</summary>
    Private Sub dlgResult_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Appends a restore or delete caption to the designer title; any other mode value leaves
        ' the title unchanged.
        Select Case Me._eActMode
            Case RestoreOrDelete.enmActModeUI.Restore
                Me.Text = Me.Text & " リストア処理結果"
            Case RestoreOrDelete.enmActModeUI.Delete
                Me.Text = Me.Text & " 削除処理結果"
        End Select

        ' Each count is shown exactly as passed, and nothing checks that succeeded plus failed
        ' equals the total.
        Me.lblSumF.Text = Me._cntSumF.ToString
        Me.lblOkF.Text = Me._cntOkF.ToString
        Me.lblNgF.Text = Me._cntNgF.ToString

        Me.lblSumD.Text = Me._cntSumD.ToString
        Me.lblOkD.Text = Me._cntOkD.ToString
        Me.lblNgD.Text = Me._cntNgD.ToString

    End Sub

#End Region
   
#Region "OKボタン"
    ''' <summary>OKボタンの押下処理</summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Closes the form without setting a DialogResult value.
        Me.Close()
    End Sub
#End Region

End Class
