''' <summary>
''' Holds a list of strings that other code fills and reads through the Friend field. Clear empties
''' the list in place, and Dispose drops the reference.
''' </summary>
Public Class clsListForRestoreOrDelete
    Implements IDisposable

    Friend list As List(Of String)

    Private disposedValue As Boolean = False        ' 重複する呼び出しを検出するには

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then

            End If

            ' After disposal the field is Nothing, so Clear and any use of the list must not
            ' follow Dispose.
            Me.list = Nothing
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
    Public Sub New()
        list = New List(Of String)

    End Sub
    Friend Sub Clear()
        list.Clear()
    End Sub

End Class
