Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports Un4seen.Bass
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The tests run one at a time, as the assembly attribute above sets. Each test plays its own
''' streams, built from temporary WAV files, and stream handles pile up in Bass's shared table,
''' because nothing removes them.
''' </summary>
Public Class LRMeterTests

    ''' <summary>
    ''' Pumps this thread's messages until the condition holds or two seconds pass.
    ''' </summary>
    Private Shared Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        Dim clock = Stopwatch.StartNew()
        ' DoEvents lets the meter's timer ticks and any marshalled calls run on this thread. When
        ' time runs out, the False return makes Assert.True fail instead of hanging the run.
        Do Until condition()
            If clock.ElapsedMilliseconds > 2000 Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Two seconds of stereo 16-bit PCM at 8000 Hz, each channel at a constant level.
    ''' </summary>
    Private Shared Function WriteWav(ByVal left As Short, ByVal right As Short) As String
        Dim path = IO.Path.GetTempFileName()
        Dim frames = 16000
        Using writer As New BinaryWriter(File.Create(path))
            writer.Write(Text.Encoding.ASCII.GetBytes("RIFF"))
            ' The RIFF size counts every byte after this field. That is 4 for "WAVE", 24 for the
            ' fmt chunk and 8 for the data header, which is 36, plus 16000 frames × 4 bytes =
            ' 64036.
            writer.Write(36 + frames * 4)
            writer.Write(Text.Encoding.ASCII.GetBytes("WAVEfmt "))
            writer.Write(16)
            ' The fields are PCM format 1, 2 channels, 8000 Hz, and a byte rate of 8000 × 2
            ' channels × 2 bytes = 32000. The next line gives a block align of 4 bytes per frame
            ' and 16 bits per sample.
            writer.Write(CShort(1)) : writer.Write(CShort(2)) : writer.Write(8000) : writer.Write(32000)
            writer.Write(CShort(4)) : writer.Write(CShort(16))
            writer.Write(Text.Encoding.ASCII.GetBytes("data"))
            writer.Write(frames * 4)
            For frame = 1 To frames
                writer.Write(left) : writer.Write(right)
            Next
        End Using
        Return path
    End Function

    ''' <summary>
    ''' Shows a form holding the meter, set up as a designer would, and returns what the meter
    ''' created at Load: the hosted form at run time, the meter control at design time.
    ''' </summary>
    Private Shared Function ShowMeter(ByVal form As Form, ByVal meter As LRMeter) As Control
        CType(meter, ISupportInitialize).BeginInit()
        meter.Location = New Point(10, 20)
        meter.Size = New Size(250, 40)
        meter.RefreshInterval = 30
        meter.MeterEnabled = True
        form.Controls.Add(meter)
        CType(meter, ISupportInitialize).EndInit()
        form.Show()
        ' This reads a private field by name, so renaming HostedControl in LRMeter breaks every
        ' caller.
        Return GetType(LRMeter).GetField("HostedControl", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(meter)
    End Function

    <Fact>
    Public Sub LevelsBecomeBarWidths()
        Dim wav = WriteWav(16384, 8192)
        Dim stream = Bass.BASS_StreamCreateFile(wav, 0, 0, BASSFlag.BASS_DEFAULT)
        Bass.BASS_ChannelPlay(stream, False)
        Using form As New Form()
            Dim meter As New LRMeterControl With {.Size = New Size(200, 40)}
            form.Controls.Add(meter)
            form.Show()
            Dim proxy As New PropertyProxy With {.RefreshInterval = 10, .BassStream = stream, .MeterEnabled = True}
            meter.SetProxy(proxy)
            ' The samples never change, so the 20 ms peak equals the written value. The left bar
            ' fills 16384/32768, half its panel, and the right bar a quarter, cut down to whole
            ' pixels by Int.
            Dim leftWidth = Int(16384 / 32768 * meter.panelLeftMeter.Width)
            Dim rightWidth = Int(8192 / 32768 * meter.panelRightMeter.Width)
            Dim bars = Function() meter.lblLeftMeter.Width = leftWidth AndAlso meter.lblRightMeter.Width = rightWidth
            Dim empty = Function() meter.lblLeftMeter.Width = 0 AndAlso meter.lblRightMeter.Width = 0

            Assert.True(WaitFor(bars))
            ' Handles start at 1, so 0 is unknown and yields the level call's error value, -1.
            proxy.BassStream = 0
            Assert.True(WaitFor(empty))
            proxy.BassStream = stream
            Assert.True(WaitFor(bars))
            ' A stream not playing gives the level call's error value, -1.
            proxy.BassStream = Bass.BASS_StreamCreateFile(wav, 0, 0, BASSFlag.BASS_DEFAULT)
            Assert.True(WaitFor(empty))
            ' With the timer stopped, the bars keep what the last tick drew, which is empty here.
            proxy.MeterEnabled = False
            Assert.False(meter.LRMeterTimer.Enabled)
            Assert.True(empty())
        End Using
    End Sub

    <Fact>
    Public Sub HostedMeterRunsOnItsOwnThreadInsideTheControl()
        Using form As New Form With {.StartPosition = FormStartPosition.Manual, .Location = New Point(40, 30)}
            Dim meter As New LRMeter()
            Dim host As HostForm = ShowMeter(form, meter)
            Try
                ' The host form belongs to another thread, so its bounds must be read through
                ' Invoke.
                Dim hosted = Function() host.Invoke(New Func(Of Rectangle)(Function() host.RectangleToScreen(host.LRMeter.Bounds)))
                Dim inside = Function() hosted() = meter.RectangleToScreen(meter.ClientRectangle)

                ' InvokeRequired is true only when the hosted form's handle was made on a thread
                ' other than the test's.
                Assert.True(host.InvokeRequired)
                Assert.True(WaitFor(inside))
                ' The resize reaches the other thread later, so the check waits instead of
                ' asserting at once.
                meter.Size = New Size(300, 50)
                Assert.True(WaitFor(inside))
            Finally
                ' Closing through Invoke, inside Finally, ends the hosted form on its own thread
                ' even when an assertion fails.
                host.Invoke(New MethodInvoker(AddressOf host.Close))
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub SettingsReachTheHostedMeterWithColoursCrossed()
        Using form As New Form()
            Dim meter As New LRMeter()
            Dim host As HostForm = ShowMeter(form, meter)
            Try
                meter.ForeColor = Color.Red
                meter.BackColor = Color.Yellow
                meter.MeterEnabled = False
                Dim control = host.LRMeter
                Dim seen = host.Invoke(New Func(Of Object())(Function() New Object() {
                    control.lblLeftMeter.BackColor, control.lblRightMeter.ForeColor, control.BackColor, control.MeterEnabled}))

                ' The meter's ForeColor shows up as the left label's BackColor, and its BackColor
                ' as the right label's ForeColor and the control's BackColor.
                Assert.Equal(New Object() {Color.Red, Color.Yellow, Color.Yellow, False}, seen)
            Finally
                host.Invoke(New MethodInvoker(AddressOf host.Close))
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Stands in for the designer that sites the control.
    ''' </summary>
    Private Class DesignerSite
        Implements ISite
        Public ReadOnly Property Component As IComponent Implements ISite.Component
        Public ReadOnly Property Container As IContainer Implements ISite.Container
        ''' <summary>
        ''' DesignMode is the only member carrying data here. GetService returns Nothing for every
        ''' type, and Component and Container stay Nothing.
        ''' </summary>
        Public ReadOnly Property DesignMode As Boolean = True Implements ISite.DesignMode
        Public Property Name As String Implements ISite.Name

        Public Function GetService(ByVal serviceType As Type) As Object Implements IServiceProvider.GetService
            Return Nothing
        End Function
    End Class

    <Fact>
    Public Sub DesignerSitedMeterHoldsTheControlAsAChild()
        Using form As New Form()
            ' The site is set before ShowMeter, so the meter is already sited when it loads.
            Dim meter As New LRMeter With {.Site = New DesignerSite()}
            Dim child As LRMeterControl = ShowMeter(form, meter)

            ' In design mode the returned control must be the meter's one and only child.
            Assert.Same(child, Assert.Single(meter.Controls.Cast(Of Control)))
            meter.ForeColor = Color.Red
            meter.Size = New Size(300, 50)
            ' These checks run without WaitFor, so in design mode the colour and size must reach
            ' the child at once.
            Assert.Equal(Color.Red, child.lblLeftMeter.BackColor)
            Assert.Equal(meter.Size, child.Size)
        End Using
    End Sub
End Class
