' Holds one copy of each meter setting and raises PropertyChanged with the setting's name after
' every write, even when the value is unchanged. LRMeter writes into it, while LRMeterControl and
' HostForm listen. It is the only link between the control the designer places and a meter that
' may run on another thread. The event fires on the writing thread, so each listener marshals onto
' its own thread.
Imports System.ComponentModel

Friend Class PropertyProxy
    ''' <summary>
    ''' Listeners compare e.PropertyName against these literal texts in Select Case, so a renamed
    ''' constant stops that setting from reaching them.
    ''' </summary>
    Friend Const PROPERTY_BACKCOLOR As String = "BackColor"
    Friend Const PROPERTY_FORECOLOR As String = "ForeColor"
    Friend Const PROPERTY_FONT As String = "Font"
    Friend Const PROPERTY_REFRESHINTERVAL As String = "RefreshInterval"
    Friend Const PROPERTY_BASSSTREAM As String = "BassStream"
    Friend Const PROPERTY_METERENABLED As String = "MeterEnabled"
    Friend Const PROPERTY_SIZE As String = "Size"

    ''' <summary>
    ''' Until first set, the colours are Color.Empty, the font is Nothing, and the numbers are 0.
    ''' LRMeterControl.SetProxy relies on the empty colours to keep its designer bar colours.
    ''' </summary>
    Private backColorValue As Color
    Private foreColorValue As Color
    Private fontValue As Font
    Private RefreshIntervalValue As Integer
    Private BassStreamValue As Integer
    Private MeterEnabledValue As Boolean
    Private sizeValue As Drawing.Size

    Friend Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs)

    Friend Property BackColor As System.Drawing.Color
        Get
            Return backColorValue
        End Get
        Set(value As System.Drawing.Color)
            backColorValue = value

            OnPropertyChanged(PropertyProxy.PROPERTY_BACKCOLOR)
        End Set
    End Property

    Friend Property ForeColor As System.Drawing.Color
        Get
            Return foreColorValue
        End Get
        Set(value As System.Drawing.Color)
            foreColorValue = value

            OnPropertyChanged(PropertyProxy.PROPERTY_FORECOLOR)
        End Set
    End Property

    Friend Property Font As System.Drawing.Font
        Get
            Return fontValue
        End Get
        Set(value As System.Drawing.Font)
            fontValue = value

            OnPropertyChanged(PropertyProxy.PROPERTY_FONT)
        End Set
    End Property

    Friend Property RefreshInterval As Integer
        Get
            Return RefreshIntervalValue
        End Get
        Set(value As Integer)
            RefreshIntervalValue = value

            OnPropertyChanged(PropertyProxy.PROPERTY_REFRESHINTERVAL)
        End Set
    End Property

    Friend Property BassStream As Integer
        Get
            Return BassStreamValue
        End Get
        Set(value As Integer)
            BassStreamValue = value

            OnPropertyChanged(PropertyProxy.PROPERTY_BASSSTREAM)
        End Set
    End Property

    Friend Property MeterEnabled As Boolean
        Get
            Return MeterEnabledValue
        End Get
        Set(value As Boolean)
            MeterEnabledValue = value

            OnPropertyChanged(PropertyProxy.PROPERTY_METERENABLED)
        End Set
    End Property

    Friend Property Size As System.Drawing.Size
        Get
            Return sizeValue
        End Get
        Set(value As System.Drawing.Size)
            sizeValue = value

            OnPropertyChanged(PropertyProxy.PROPERTY_SIZE)
        End Set
    End Property

    ''' <summary>
    ''' Raised synchronously, so each handler runs before the setter returns.
    ''' </summary>
    Private Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
End Class
