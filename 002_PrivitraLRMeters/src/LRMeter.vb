' Public control that stores its settings in a shared PropertyProxy and hosts the real meter,
' which reads them from there. On Load, if BeginInit/EndInit recorded design mode, it builds an
' LRMeterControl in the same process and adds it as a child. Otherwise a new thread creates a
' HostForm, captures its window handle, signals waitEvent, and then runs that form's message loop,
' while the calling thread waits and then re-parents the form's window into this control with
' Win32 SetParent. From then on, each setter and each SizeChanged writes only to the proxy, and
' the hosted side marshals the change onto its own thread.
Imports System.Threading
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Public Class LRMeter
    Implements ISupportInitialize


    ''' <summary>
    ''' Win32 call that makes the hosted form's window a child of this control's window, so the form
    ''' draws inside this control even though another thread pumps its messages.
    ''' </summary>
    <DllImportAttribute("user32", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function SetParent(ByVal hWndChild As System.IntPtr, ByVal hWndNewParent As IntPtr) As IntPtr
    End Function
    Private HostedControl As Control = Nothing
    ''' <summary>
    ''' Read on the creating thread in CreateLRMeter before the signal, so the UI thread never has
    ''' to touch the hosted form's Handle across threads.
    ''' </summary>
    Private hostedControlHandle As IntPtr = IntPtr.Zero
    Private proxy As New PropertyProxy()
    ''' <summary>
    ''' Starts unsignalled, so CreateLRMeterControl blocks until CreateLRMeter calls Set.
    ''' </summary>
    Private waitEvent As New AutoResetEvent(False)
    Private isDesignMode As Boolean = False


#Region "Local Properties"
    Private RefreshIntervalValue As Integer
    Private BassStreamValue As Integer
    Private MeterEnabledValue As Boolean

    Private sizeValue As Drawing.Size

    Public Overrides Property BackColor As System.Drawing.Color
        Get
            Return MyBase.BackColor
        End Get
        Set(value As System.Drawing.Color)
            MyBase.BackColor = value

            OnPropertyChanged("BackColor")
        End Set
    End Property

    Public Overrides Property ForeColor As System.Drawing.Color
        Get
            Return MyBase.ForeColor
        End Get
        Set(value As System.Drawing.Color)
            MyBase.ForeColor = value

            OnPropertyChanged("ForeColor")
        End Set
    End Property

    Public Overrides Property Font As System.Drawing.Font
        Get
            Return MyBase.Font
        End Get
        Set(value As System.Drawing.Font)
            MyBase.Font = value

            OnPropertyChanged("Font")
        End Set
    End Property

    Public Property RefreshInterval As Integer
        Get
            Return RefreshIntervalValue
        End Get
        Set(value As Integer)
            RefreshIntervalValue = value

            OnPropertyChanged("RefreshInterval")
        End Set
    End Property

    Public Property BassStream As Integer
        Get
            Return BassStreamValue
        End Get
        Set(value As Integer)
            BassStreamValue = value

            OnPropertyChanged("BassStream")
        End Set
    End Property

    Public Property MeterEnabled As Boolean
        Get
            Return MeterEnabledValue
        End Get
        Set(value As Boolean)
            MeterEnabledValue = value

            OnPropertyChanged("MeterEnabled")
        End Set
    End Property

    ''' <summary>
    ''' Shadows, not Overrides, so only calls made through an LRMeter-typed reference reach
    ''' OnPropertyChanged. Resizes made any other way still reach the proxy through
    ''' LRMeter_SizeChanged.
    ''' </summary>
    Public Shadows Property Size As System.Drawing.Size
        Get
            Return MyBase.Size
        End Get
        Set(value As System.Drawing.Size)
            MyBase.Size = value

            OnPropertyChanged("Size")
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Copies the named value into the proxy, whose setter raises its own event for the hosted
    ''' side. A name that matches no case does nothing.
    ''' </summary>
    Private Sub OnPropertyChanged(ByVal propertyName As String)
        Select Case propertyName
            Case "BackColor"
                proxy.BackColor = BackColor
            Case "ForeColor"
                proxy.ForeColor = ForeColor
            Case "Font"
                proxy.Font = Font
            Case "RefreshInterval"
                proxy.RefreshInterval = RefreshInterval
            Case "BassStream"
                proxy.BassStream = BassStream
            Case "MeterEnabled"
                proxy.MeterEnabled = MeterEnabled
            Case "Size"
                proxy.Size = Size
        End Select
    End Sub

    ''' <summary>
    ''' The flag is captured here and in EndInit. If neither runs, it stays False and
    ''' CreateLRMeterControl takes the threaded run-time path.
    ''' </summary>
    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        isDesignMode = Me.DesignMode
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
        isDesignMode = Me.DesignMode
    End Sub

    Private Function IsDesignTime() As Boolean
        Return isDesignMode
    End Function

    Private Sub CreateLRMeterControl()
        If IsDesignTime() Then
            Dim lrMeterControl As LRMeterControl = New LRMeterControl()
            lrMeterControl.SetProxy(proxy)
            HostedControl = lrMeterControl
        Else
            ' The thread runs CreateLRMeter and then stays in Application.Run, so it lives as long
            ' as the hosted form.
            Dim objThread As New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf CreateLRMeter))
            objThread.Start()
            ' SetControlParent needs HostedControl and its handle, which are only valid after
            ' CreateLRMeter signals.
            waitEvent.WaitOne()
        End If
    End Sub

    Private Sub CreateLRMeter()
        ' A 1×1 form at 0,0 is shown so its window exists before it is re-parented.
        Dim lrMeterHostForm As HostForm = New HostForm()
        lrMeterHostForm.Top = 0
        lrMeterHostForm.Left = 0
        lrMeterHostForm.Width = 1
        lrMeterHostForm.Height = 1
        lrMeterHostForm.Show()
        HostedControl = lrMeterHostForm
        Me.hostedControlHandle = Me.HostedControl.Handle
        ' Subscribes before the signal, so the form already listens when SetControlParent pushes
        ' proxy.Size.
        lrMeterHostForm.SetProxy(proxy)
        waitEvent.Set()
        ' Blocks this thread in the form's message loop until the form closes.
        Application.Run(lrMeterHostForm)
    End Sub

    Private Sub SetControlParent()
        ' A Form comes only from the run-time path and is attached by window handle. The
        ' design-time control is added as an ordinary child at 0,0.
        If TypeOf (HostedControl) Is Form Then
            SetParent(Me.hostedControlHandle, Me.Handle)
        Else
            HostedControl.Top = 0
            HostedControl.Left = 0
            Me.Controls.Add(HostedControl)
        End If
        ' Pushes the current size at once, so the hosted side matches this control without waiting
        ' for a resize.
        proxy.Size = Me.Size
    End Sub

    Private Sub LRMeter_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' CreateLRMeterControl must finish first, because SetControlParent reads HostedControl and
        ' its handle.
        CreateLRMeterControl()
        SetControlParent()
    End Sub

    Private Sub LRMeter_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        proxy.Size = Me.Size
    End Sub
End Class
