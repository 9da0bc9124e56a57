' On load, the form stays hidden, takes its folder paths from a per-user ini file or from
' defaults, reads four launch keys from the command line, opens the access log and then shows the
' main restore form. With fewer than four arguments it runs standalone and quits unless the
' executable sits two folders below one named RI. Startup errors show a warning and end the
' program. KillAndKickAgent launches AirBackAgent.exe only when no process of that name is
' running, and it ignores launch failures.
Imports System.Threading
Imports System.IO
Public Class frmStartup

    Private Sub frmStartup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Me.Visible = False
            '2011/06/12 ロジック改修 START
            Call CommonVB.CommonFunc.RX77Init(0) 'Init関数がスタカスになるため
            '2011/06/12 ロジック改修 END
            Dim basePath As String
            ' The per-user folder, e.g. ...\RI\AirBack\<user name>, is also the default settings
            ' path when no ini file exists.
            basePath = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "RI\AirBack\" + Environment.UserName)
            Dim iniFile As String
            iniFile = System.IO.Path.Combine(basePath, "AirBack.ini")
            If System.IO.File.Exists(iniFile) = True Then
                'パス情報
                _SetPath = ReadStringFromIni(iniFile, "Folder", "Set", "")
                _LogPath = ReadStringFromIni(iniFile, "Folder", "Log", "")
                _TmpPath = ReadStringFromIni(iniFile, "Folder", "Temp", "")
            Else
                _SetPath = basePath
                _LogPath = System.IO.Path.GetTempPath
                _TmpPath = System.IO.Path.GetTempPath
            End If
            ' This creates an empty file in the system temp folder, not in _TmpPath.
            _TmpFile = IO.Path.GetTempFileName

            Dim args As String() = Environment.GetCommandLineArgs()
            ' args(0) is the executable path, so more than 4 elements means at least four real
            ' arguments.
            If args.Length > 4 Then
                _isStandAlone = False
                _LKey(0) = args(1)
                _LKey(1) = args(2)
                _LKey(2) = args(3)
                _LKey(3) = args(4)
            Else
                _isStandAlone = True
                '2011/06/12 ロジック改修 START
                'ローカルテスト用
                Dim execPath As String
                execPath = System.Windows.Forms.Application.ExecutablePath
                execPath = System.IO.Path.GetDirectoryName(execPath)
                ' Two steps up from the exe: C:\RI\bin\x.exe gives C:\RI, whose name must equal
                ' RI, ignoring case.
                execPath = System.IO.Path.GetDirectoryName(execPath)

                If "RI".ToLower <> IO.Path.GetFileName(execPath).ToLower Then
                    MessageBox.Show(Me, "起動できません。", "AirBack 警告", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End
                End If
                '2011/06/12 ロジック改修 END
            End If

            ' The log is created only once _LogPath is settled.
            _AccessLog = New AccessLog.AccessLog(_LogPath)
            _AccessLog.WriteLog(AccessLog.AccessLog.enmLogKind.Normal, Date.Now, AccessLog.AccessLog.enmMessageLevel.None, Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, Reflection.MethodBase.GetCurrentMethod().Name, 0, 0, 0, "", "AirBackRestore起動", "", "")

            frmAirBackRestore.Show()

        Catch ex As Exception
            MessageBox.Show(Me, "起動できません。" & vbCrLf & ex.Message, "AirBack 警告", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End
        End Try
    End Sub

    Public Function KillAndKickAgent() As Boolean

        Try
            Dim checkProcess As System.Diagnostics.Process() = System.Diagnostics.Process.GetProcessesByName("AirBackAgent")
            Dim p As Process
            Dim killFlg As Boolean = False
            ' The loop only tests whether any matching process exists.
            For Each p In checkProcess
                killFlg = True
                Exit For
            Next
            If (killFlg = False) Then
                KickAgent()
            End If
            ' This is reached only without an exception. Otherwise the function returns the
            ' default False.
            KillAndKickAgent = True
        Catch ex As Exception
            '起動できない そのまま続行
        End Try

    End Function

    Private Sub KickAgent()

        Try
            Dim agentPath As String = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "AirBackAgent.exe")
            Dim proc As Process = Process.Start(agentPath)
            Thread.Sleep(1000)
            ' Dispose releases only the handle. The started agent keeps running.
            If proc IsNot Nothing Then proc.Dispose()
        Catch ex As Exception
            '起動できない そのまま続行
        End Try

    End Sub
End Class
