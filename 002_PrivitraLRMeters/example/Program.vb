Imports Un4seen.Bass

''' <summary>
''' The host's part: a BASS stream from the WAV file named on the command line, played while a form
''' shows it in an LRMeter set up as a designer would. No file, or a missing one, gives stream 0 and
''' empty bars.
''' </summary>
Module Program
    Sub Main(ByVal args As String())
        Bass.BASS_Init(-1, 44100, BASSInit.BASS_DEVICE_DEFAULT, IntPtr.Zero)
        Dim stream = If(args.Length > 0, Bass.BASS_StreamCreateFile(args(0), 0, 0, BASSFlag.BASS_DEFAULT), 0)

        Dim form As New Form With {.Text = "LRMeter example", .ClientSize = New Size(270, 60)}
        Dim meter As New Privitra.LRMeters.LRMeter()
        CType(meter, System.ComponentModel.ISupportInitialize).BeginInit()
        meter.Location = New Point(10, 10)
        meter.Size = New Size(250, 40)
        meter.BackColor = Color.Black
        meter.ForeColor = Color.Lime
        meter.RefreshInterval = 30
        meter.BassStream = stream
        meter.MeterEnabled = True
        form.Controls.Add(meter)
        CType(meter, System.ComponentModel.ISupportInitialize).EndInit()

        Bass.BASS_ChannelPlay(stream, False)
        Application.Run(form)
        ' The meter's own thread never leaves its message loop under Mono, so the process ends here.
        End
    End Sub
End Module
