''' <summary>
''' Runs a progress dialog on its own STA background thread, so the caller can keep working and push
''' updates to it. Show starts that thread and blocks until the form first activates. From then on,
''' each property setter stores its value in a field and uses form.Invoke to run a small Set routine
''' on the dialog thread, which copies the field into the control. The Cancel button and the
''' window's close box only set a canceled flag that the caller polls. The window actually closes
''' only through Close, and Dispose then waits for the thread to finish.
''' </summary>
Public Class ProgressDialog
    Implements IDisposable

    ''' <summary>
    ''' Reads and writes the cancel flag under canceledSyncObject.
    ''' </summary>
    Private Property GetCanceled As Boolean
        Get
            SyncLock canceledSyncObject
                Return _canceled
            End SyncLock
        End Get
        Set(ByVal value As Boolean)
            SyncLock canceledSyncObject
                _canceled = value
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' Setting loop mode also forces _maximum to 1000, which the Value setter uses as its wrap
    ''' point. It does not update a dialog already on screen, and the bar style changes only in Run
    ''' or Refresh.
    ''' </summary>
    Public WriteOnly Property SetLoop() As Boolean
        Set(ByVal value As Boolean)
            _modeLoop = value
            If _modeLoop Then
                _maximum = 1000
            End If
        End Set
    End Property

    Public WriteOnly Property DisableCancel() As Boolean
        Set(ByVal value As Boolean)
            If value Then
                ' Hides and disables Cancel on the dialog thread. Form is dereferenced directly,
                ' so Show must have been called first.
                form.Invoke(New MethodInvoker(AddressOf SetBtnCancelMode))
            End If
        End Set
    End Property

    Public ReadOnly Property Location() As Point
        Get
            ' Reads form directly, so this needs Show first.
            Return form.Location
        End Get
    End Property

    Public WriteOnly Property TopMost() As Boolean
        Set(ByVal value As Boolean)
            _topmost = value
            ' Before Show the value is only stored in the field.
            If Not form Is Nothing Then
                form.Invoke(New MethodInvoker(AddressOf SetTopMost))
            End If
        End Set
    End Property

    Public Property Title() As String
        Get
            Return _title
        End Get
        Set(ByVal value As String)
            _title = value
            If Not form Is Nothing Then
                form.Invoke(New MethodInvoker(AddressOf SetTitle))
            End If
        End Set
    End Property

    Public Property Minimum() As Integer
        Get
            Return _minimum
        End Get
        Set(ByVal value As Integer)
            _minimum = value
            If Not form Is Nothing Then
                form.Invoke(New MethodInvoker(AddressOf SetProgressMinimum))
            End If
        End Set
    End Property

    Public Property Maximum() As Integer
        Get
            Return _maximum
        End Get
        Set(ByVal value As Integer)
            _maximum = value
            If Not form Is Nothing Then
                form.Invoke(New MethodInvoker(AddressOf SetProgressMaximum))
            End If
        End Set
    End Property

    Public Property Value() As Integer
        Get
            Return _value
        End Get
        Set(ByVal value As Integer)
            _value = value
            ' Total takes the raw value here, so it does not wrap the way _value can.
            _total = value

            If Not form Is Nothing Then
                ' In loop mode the bar rewinds at the maximum. With the 1000 set by SetLoop, Value
                ' = 1000 shows 0, while Total still reports 1000.
                If _modeLoop Then
                    If value >= _maximum Then
                        _value = 0
                    End If
                End If
                form.Invoke(New MethodInvoker(AddressOf SetProgressValue))
            End If
        End Set
    End Property

    Public ReadOnly Property Total() As Integer
        Get
            Return _total
        End Get
    End Property

    ''' <summary>
    ''' Re-applies the bar style to match the current loop mode, for when SetLoop changes after the
    ''' dialog is shown.
    ''' </summary>
    Public Sub Refresh()
        If _modeLoop Then
            form.Invoke(New MethodInvoker(AddressOf SetStyleMarquee))
        Else
            form.Invoke(New MethodInvoker(AddressOf SetStyleBlocks))
        End If
    End Sub

    Public Sub CountUp()
        _value += 1
        _total += 1

        ' In loop mode CountUp only advances the counters and leaves the marquee bar alone.
        If _modeLoop Then
            Return
        End If

        If Not form Is Nothing Then
            If _modeLoop Then
                If (Value >= _maximum) Then
                    _value = 0
                    System.Windows.Forms.Application.DoEvents()
                End If
            End If
            form.Invoke(New MethodInvoker(AddressOf SetProgressValue))
        End If
    End Sub

    Public Property Message() As String
        Get
            Return _message
        End Get
        Set(ByVal value As String)
            _message = value
            If Not form Is Nothing Then
                form.Invoke(New MethodInvoker(AddressOf SetMessage))
            End If
        End Set
    End Property

    Public ReadOnly Property Canceled() As Boolean
        Get
            Return _canceled
        End Get
    End Property

    Public Sub Show(ByVal owner As System.Windows.Forms.Form)
        ' Each instance can be shown only once; a second call throws.
        If showed Then
            Throw New Exception("ダイアログは一度表示されています。")
        End If
        showed = True

        ' Clears any cancel left over from before Show.
        _canceled = False

        startEvent = New System.Threading.ManualResetEvent(False)

        ownerForm = owner

        thread = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf Me.Run))
        thread.IsBackground = True
        ' WinForms forms need an STA thread. IsBackground means this thread does not keep the
        ' process alive.
        thread.SetApartmentState(System.Threading.ApartmentState.STA)
        thread.Start()

        ' Waits for form_Activated, so that form exists and has a handle before any setter calls
        ' Invoke on it.
        startEvent.WaitOne()
    End Sub

    Public Sub Show()
        Show(Nothing)
    End Sub

    ''' <summary>
    ''' Runs on the dialog thread. It builds the form from the current fields, so settings made
    ''' before Show appear, then stays in ShowDialog's message loop until the form closes.
    ''' </summary>
    Private Sub Run()
        form = New dlgProgress()
        form.Text = _title
        AddHandler form.btnCancel.Click, AddressOf btnCancel_Click
        AddHandler form.Closing, AddressOf Me.form_Closing
        AddHandler form.Activated, AddressOf Me.form_Activated
        form.ProgressBar1.Minimum = _minimum
        form.ProgressBar1.Maximum = _maximum
        form.ProgressBar1.Value = _value
        If _modeLoop Then
            form.ProgressBar1.Style = ProgressBarStyle.Marquee
        Else
            form.ProgressBar1.Style = ProgressBarStyle.Blocks
        End If

        If Not ownerForm Is Nothing Then
            form.StartPosition = FormStartPosition.Manual
            ' Centres the dialog on the owner. For example, an owner at Left 100 with Width 800
            ' and a dialog 300 wide gives 100 + (500 \ 2) = 350.
            form.Left = ownerForm.Left + (ownerForm.Width - form.Width) \ 2
            form.Top = ownerForm.Top + (ownerForm.Height - form.Height) \ 2
        End If

        form.ShowDialog()
        form.Dispose()
    End Sub

    Public Sub Close()
        ' Setting closing first lets form_Closing allow this close instead of turning it into a
        ' cancel.
        closing = True
        form.Invoke(New MethodInvoker(AddressOf form.Close))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Without Show there is no form. After Close, Run disposes the form once ShowDialog
        ' returns, so this only waits for that.
        If form Is Nothing Then Return
        If closing Then
            thread.Join()
        Else
            ' Without Close, the form is disposed on its own thread, because controls must be
            ' touched from the thread that created them.
            form.Invoke(New MethodInvoker(AddressOf form.Dispose))
        End If
    End Sub

    ''' <summary>
    ''' Each Set routine below runs on the dialog thread through Invoke. It copies one field into
    ''' the control, and skips the copy once the form is disposed.
    ''' </summary>
    Private Sub SetStyleMarquee()

        If Not form Is Nothing And Not form.IsDisposed Then
            form.ProgressBar1.Style = ProgressBarStyle.Marquee
        End If

    End Sub

    Private Sub SetStyleBlocks()

        If Not form Is Nothing And Not form.IsDisposed Then
            form.ProgressBar1.Style = ProgressBarStyle.Blocks
        End If

    End Sub

    Private Sub SetProgressValue()

        If Not form Is Nothing And Not form.IsDisposed Then
            form.ProgressBar1.Value = _value
        End If

    End Sub

    Private Sub SetMessage()
        If Not form Is Nothing And Not form.IsDisposed Then
            form.lblMsg.Text = _message
        End If

    End Sub

    Private Sub SetBtnCancelMode()

        If Not form Is Nothing And Not form.IsDisposed Then
            form.btnCancel.Enabled = False
            form.btnCancel.Visible = False
        End If

    End Sub

    Private Sub SetTopMost()

        If Not form Is Nothing And Not form.IsDisposed Then
            form.TopMost = _topmost
        End If
    End Sub

    Private Sub SetTitle()
        If Not form Is Nothing And Not form.IsDisposed Then
            form.Text = _title
        End If

    End Sub

    Private Sub SetProgressMaximum()

        If Not form Is Nothing And Not form.IsDisposed Then
            form.ProgressBar1.Maximum = _maximum
        End If

    End Sub

    Private Sub SetProgressMinimum()

        If Not form Is Nothing And Not form.IsDisposed Then
            form.ProgressBar1.Minimum = _minimum
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Only raises the flag; the caller must poll Canceled and then call Close.
        _canceled = True
    End Sub

    ''' <summary>
    ''' A close the user starts, such as the title-bar button, is refused and recorded as a cancel.
    ''' </summary>
    Private Sub form_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        If Not closing Then
            e.Cancel = True
            _canceled = True
        End If
    End Sub

    Private Sub form_Activated(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The handler unhooks itself, so later reactivations do not signal again; Set releases the
        ' waiting Show.
        RemoveHandler form.Activated, AddressOf Me.form_Activated
        startEvent.Set()
    End Sub

    Private _canceled As Boolean = False
    Private _modeLoop As Boolean = False
    ''' <summary>
    ''' Lock object used only by GetCanceled.
    ''' </summary>
    Private ReadOnly canceledSyncObject As New Object
    Private form As dlgProgress
    Private startEvent As System.Threading.ManualResetEvent
    Private showed As Boolean = False
    ''' <summary>
    ''' True once Close has run; form_Closing and Dispose both check it.
    ''' </summary>
    Private closing As Boolean = False
    Private ownerForm As System.Windows.Forms.Form

    Private thread As System.Threading.Thread
    Private _title As String = "進行状況"
    Private _minimum As Integer = 0
    ''' <summary>
    ''' Defaults to 100; SetLoop raises it to 1000.
    ''' </summary>
    Private _maximum As Integer = 100
    Private _value As Integer = 0
    ''' <summary>
    ''' Running count from the Value setter and CountUp, never wrapped in loop mode.
    ''' </summary>
    Private _total As Integer = 0
    Private _topmost As Boolean = True
    Private _message As String = ""
End Class
