''' <summary>
''' 本体は Application.ExecutablePath (Mono ではコマンドラインの 0 番) から自分のフォルダーを求める。
''' テストはこの dll を本体と一緒にツールフォルダーへ置き、mono で起動する。ここで本体の exe を別ドメインで
''' 実行し (そのドメインの入口アセンブリと .config は本体のもの)、Probe が開いた画面の中身を標準出力に書く。
''' </summary>
Module Host
    Sub Main()
        ' BaseDirectory is the tool folder, where this dll sits beside AirBackRestore.exe.
        Dim tool As String = AppDomain.CurrentDomain.BaseDirectory
        ' The ApplicationBase is the tool folder, so the new domain loads the exe's references and
        ' this test assembly from there.
        Dim domain As AppDomain = AppDomain.CreateDomain("AirBackRestore", Nothing, New AppDomainSetup With {.ApplicationBase = tool})
        ' Probe is created inside the new domain and reached through a proxy, because it derives
        ' from MarshalByRefObject. Its watcher therefore sees that domain's Application.OpenForms.
        CType(domain.CreateInstanceAndUnwrap(GetType(Probe).Assembly.FullName, GetType(Probe).FullName), Probe).Start()
        ' ExecuteAssembly blocks while the exe runs. The process normally ends earlier, through
        ' Probe's Environment.Exit.
        domain.ExecuteAssembly(Path.Combine(tool, "AirBackRestore.exe"))
    End Sub
End Module

''' <summary>
''' 本体のドメインで画面を見張る。メッセージボックスが出たらその文言を、読込みを終えたメイン画面があれば
''' その中身 (タイトル、コンボ、ツリー、選択ノード、一覧) を書いてプロセスを終える。
''' </summary>
Public Class Probe
    Inherits MarshalByRefObject

    Public Sub Start()
        ' As a background thread, it does not keep the process alive if the exe returns first.
        Dim t As New Thread(AddressOf Watch) With {.IsBackground = True}
        t.Start()
    End Sub

    Private Shared Sub Watch()
        Do
            Thread.Sleep(500)
            Dim forms As Form()
            Try
                ' Reading OpenForms off the UI thread can throw while forms are being opened or
                ' closed. The loop then simply retries 500 ms later.
                forms = Application.OpenForms.Cast(Of Form).ToArray()
            Catch ex As InvalidOperationException
                Continue Do
            End Try
            Dim box As Form = forms.FirstOrDefault(Function(f) f.GetType.Name = "MessageBoxForm")
            ' Any message box counts as failure: its title and text are printed and the process
            ' exits with code 1.
            If box IsNot Nothing Then
                Console.WriteLine("box: " & box.Text & ": " & CStr(box.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)))
                Environment.Exit(1)
            End If
            ' The main form is found by its Name property, not by type.
            Dim main As Form = forms.FirstOrDefault(Function(f) f.Name = "frmAirBackRestore")
            If main Is Nothing Then Continue Do
            ' Invoke runs Snapshot on the form's UI thread. A result of Nothing means loading is
            ' still in progress, so the loop waits another round.
            Dim shown As String = CStr(main.Invoke(New Func(Of String)(Function() Snapshot(main))))
            If shown Is Nothing Then Continue Do
            Console.WriteLine(shown)
            Environment.Exit(0)
        Loop
    End Sub

    ''' <summary>UI スレッドで読む。dlgWait が開いている間はまだ Load の途中</summary>
    Private Shared Function Snapshot(main As Form) As String
        ' The wait dialog being open means Load has not finished, so Nothing is returned.
        If Application.OpenForms("dlgWait") IsNot Nothing Then Return Nothing
        Dim tree As TreeView = CType(main.Controls.Find("TreeViewRestore", True)(0), TreeView)
        Dim combo As ComboBox = CType(main.Controls.Find("cmbSelBackupSet", True)(0), ComboBox)
        Dim list As ListView = CType(main.Controls.Find("ListViewRestore1", True)(0), ListView)
        ' The output is five LF-separated lines: the title, the combo items, the top-level nodes,
        ' the selected node (empty if there is none) and the list's item names, each list joined
        ' with "|".
        Return String.Join(vbLf, main.Text,
                           String.Join("|", combo.Items.Cast(Of Object)),
                           String.Join("|", tree.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text)),
                           tree.SelectedNode?.Text,
                           String.Join("|", list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text)))
    End Function
End Class
