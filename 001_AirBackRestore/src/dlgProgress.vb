''' <summary>
''' 進行状況ダイアログ。ProgressDialog が別スレッドで表示し、btnCancel・ProgressBar1・lblMsg を操作する。
''' </summary>
Public Class dlgProgress

End Class
