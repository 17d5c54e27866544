' Draws a left/right level meter for a BASS stream handle: a timer polls the channel level and
' sets the widths of two labels inside two panels in proportion to it. Settings arrive through a
' PropertyProxy. SetProxy copies the current values and subscribes, and ProxyPropertyChanged
' applies later changes on this control's thread. Colours are crossed: the proxy's BackColor
' becomes the bars' text colour, and its ForeColor fills the bars. Turning MeterEnabled off stops
' the timer and empties both bars.
Imports Un4seen.Bass
Imports Un4seen.Bass.AddOn.Mix
Imports System.ComponentModel


Friend Class LRMeterControl
    Inherits UserControl

#Region "Local Property Variables"
    Private BassStreamValue As Integer
#End Region

    ''' <summary>
    ''' Packed 32-bit level from BASS_ChannelGetLevel: left channel in the low word, right channel
    ''' in the high word.
    ''' </summary>
    Private Level As Integer

    Private Sub LRMeterControl_Load(sender As Object, e As EventArgs) Handles Me.Load
        Un4seen.Bass.BassNet.Registration("support@vendor.example", "YOUR-BASS-REGISTRATION-KEY")
    End Sub


    ''' <summary>
    ''' The styles give double-buffered user painting, so the bar widths that change on every tick
    ''' redraw without flicker.
    ''' </summary>
    Public Sub New()

    ' This call is required by the designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
        Me.SetStyle(System.Windows.Forms.ControlStyles.UserPaint Or _
               System.Windows.Forms.ControlStyles.OptimizedDoubleBuffer Or _
                System.Windows.Forms.ControlStyles.AllPaintingInWmPaint Or _
               System.Windows.Forms.ControlStyles.CacheText, True)
    End Sub


    Public Property MeterEnabled As Boolean
        Get
            Return LRMeterTimer.Enabled
        End Get
        Set(value As Boolean)

            ' The getter reads the timer's Enabled state, so this property always reports whether
            ' polling is really running.
            If value Then
                LRMeterTimer.Start()
            Else
                LRMeterTimer.Stop()
                ZeroMeters()
            End If

            OnPropertyChanged("MeterEnabled")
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

    Public Property RefreshInterval As Integer
        Get
            Return LRMeterTimer.Interval
        End Get
        Set(value As Integer)

            ' The WinForms Timer throws ArgumentOutOfRangeException for values below 1, so the
            ' proxy's RefreshInterval must be at least 1 before SetProxy runs.
            LRMeterTimer.Interval = value

            OnPropertyChanged("RefreshInterval")
        End Set
    End Property

    Private proxy As PropertyProxy

    Public Sub SetProxy(proxy As PropertyProxy)

        Me.proxy = proxy

        ' Subscribes first, then copies every current value. MeterEnabled is copied last, so the
        ' timer starts only after the stream handle and interval are in place.
        AddHandler proxy.PropertyChanged, AddressOf ProxyPropertyChanged

        Me.BackColor = proxy.BackColor
        Me.ForeColor = proxy.ForeColor
        ' ProxyPropertyChanged crosses the colours onto the bars. A colour not yet set (empty) leaves
        ' the designer's bar colours.
        If Not proxy.BackColor.IsEmpty Then ProxyPropertyChanged(proxy, New PropertyChangedEventArgs(PropertyProxy.PROPERTY_BACKCOLOR))
        If Not proxy.ForeColor.IsEmpty Then ProxyPropertyChanged(proxy, New PropertyChangedEventArgs(PropertyProxy.PROPERTY_FORECOLOR))
        Me.Font = proxy.Font
        Me.BassStream = proxy.BassStream
        Me.RefreshInterval = proxy.RefreshInterval
        Me.MeterEnabled = proxy.MeterEnabled
    End Sub

    Private Function ProxyPropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        If Me.InvokeRequired Then
            ' Marshals onto the thread that owns this control and reruns the handler there.
            Me.Invoke(Function() ProxyPropertyChanged(sender, e))
        Else

            Select Case e.PropertyName
                Case "BackColor"
                    Me.BackColor = proxy.BackColor
                    Me.lblLeftMeter.ForeColor = proxy.BackColor
                    Me.lblRightMeter.ForeColor = proxy.BackColor

                Case "ForeColor"
                    Me.ForeColor = proxy.ForeColor
                    Me.lblLeftMeter.BackColor = proxy.ForeColor
                    Me.lblRightMeter.BackColor = proxy.ForeColor

                Case "Font"
                    Me.Font = proxy.Font

                Case "Size"
                    Me.Size = proxy.Size

                Case "MeterEnabled"
                    MeterEnabled = proxy.MeterEnabled

                Case "BassStream"
                    BassStream = proxy.BassStream

                Case "RefreshInterval"
                    RefreshInterval = proxy.RefreshInterval

            End Select
        End If

        Return Nothing
    End Function

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs)

    Private Sub OnPropertyChanged(ByVal propertyName As String)

        Select Case propertyName
            Case "Font"
            Case "Size"
        End Select

        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    Private Sub ZeroMeters()
        lblLeftMeter.Width = 0
        lblRightMeter.Width = 0
    End Sub

    Private Sub LRMeterTimer_Tick(sender As Object, e As EventArgs) Handles LRMeterTimer.Tick
        ''--- Get the PCM level ---
        If BassStream = 0 Then
            lblLeftMeter.Width = 0
            lblRightMeter.Width = 0
        Else
            ' A zero stream handle skips this branch, so BASS is only asked about a non-zero
            ' handle.
            Level = Bass.BASS_ChannelGetLevel(BassStreamValue)
            ' -1 is the error value (the stream is not playing or was freed): show no level.
            If Level = -1 Then Level = 0

            ' 32768 is full scale for a 16-bit level, so a full level fills the panel. Example: a
            ' low word of 16384 with a 200-pixel panel gives 16384 / 32768 × 200 = 100 pixels. Int
            ' truncates fractions.
            lblLeftMeter.Width = Int(Utils.LowWord32(Level) / 32768 * panelLeftMeter.Width)
            lblRightMeter.Width = Int(Utils.HighWord32(Level) / 32768 * panelRightMeter.Width)
        End If

        ' Refresh repaints immediately instead of waiting for the next queued paint.
        lblLeftMeter.Refresh()
        lblRightMeter.Refresh()
    End Sub

    Private Sub panelLeftMeter_Resize(sender As Object, e As EventArgs) Handles panelLeftMeter.Resize
        ' Keeps the bar left-aligned with a 2-pixel margin top and bottom, so only its width shows
        ' the level.
        lblLeftMeter.Top = 2
        lblLeftMeter.Left = 0
        lblLeftMeter.Height = panelLeftMeter.Height - 4
    End Sub

    Private Sub panelRightMeter_Resize(sender As Object, e As EventArgs) Handles panelRightMeter.Resize
        lblRightMeter.Top = 2
        lblRightMeter.Left = 0
        lblRightMeter.Height = panelRightMeter.Height - 4
    End Sub
End Class
