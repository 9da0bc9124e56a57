' Keeps one shared list of drive root names, built when the single shared instance is created and
' rebuilt by doRefresh. GetDrives fills the list, skipping names starting with A or B, CD-ROM,
' unknown and no-root drives, and drives not ready. DriveNames hands callers a Collection copy.
' The constructor is private, so callers reach the instance through GetInstance.
Option Explicit On

Imports System.IO
Imports Microsoft.VisualBasic

Public Class SingletonDrives

    'Singleton code for Drives
    Shared _singleton As New SingletonDrives
    ''' <summary>
    ''' Stays Nothing until the first GetDrives call creates it; later refreshes reuse the same
    ''' list.
    ''' </summary>
    Shared _drivelist As List(Of String)

    Private Sub New()
        '        Singleton code : not instanceable
        Try
            GetDrives()

        Catch ex As Exception
            Throw New ApplicationException(ex.Message & vbCrLf & _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Shared Function GetInstance() As SingletonDrives
        'Singleton code : not instanceable
        Return _singleton
    End Function
    Sub doRefresh()
        _singleton.GetDrives()
    End Sub

    ''' <summary>
    ''' Callers get a copy, so changes to the returned Collection leave the shared list untouched.
    ''' </summary>
    Function DriveNames() As Collection
        Dim _ret As New Collection
        Dim n As Integer
        For n = 0 To _drivelist.Count - 1
            _ret.Add(_drivelist(n))
        Next
        DriveNames = _ret
    End Function
    Private Sub GetDrives()
        'Get List of Drive Letters
        Dim _D As DriveInfo
        Try
            If _drivelist Is Nothing Then
                _drivelist = New List(Of String)
            Else
                ' Clearing first makes a refresh replace the earlier names instead of appending to
                ' them.
                _drivelist.Clear()
            End If

            ' Get a reference to each drive and add to the list
            Dim DriveLetters() As String = Nothing
            Dim s As DriveInfo
            For Each s In System.IO.DriveInfo.GetDrives
                If DriveLetters Is Nothing Then
                    ReDim DriveLetters(0)
                Else
                    ' Grows the array by one slot; a length of 2 becomes indexes 0 to 2, and the
                    ' new name fills the last slot.
                    ReDim Preserve DriveLetters(DriveLetters.Length)
                End If
                DriveLetters(DriveLetters.Length - 1) = s.Name

            Next
            Dim n As Integer
            For n = 0 To DriveLetters.Length - 1
                _D = New DriveInfo(DriveLetters(n))

                If _D.Name.StartsWith("A") Or _D.Name.StartsWith("B") Then Continue For
                If _D.DriveType = DriveType.CDRom Or _
                    _D.DriveType = DriveType.NoRootDirectory Or _
                    _D.DriveType = DriveType.Unknown Then Continue For

                If _D.RootDirectory Is Nothing Then Continue For

                    If _D.IsReady Then
                        _drivelist.Add(_D.Name)
                    End If

            Next
        Catch ex As Exception
            Throw New ApplicationException(ex.Message & vbCrLf & _
                System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

End Class
