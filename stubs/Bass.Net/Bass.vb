' Stand-in for BASS and BASS.NET (Un4seen.Bass), which no registry here serves: only the members
' that PrivitraLRMeters and its example call. It plays nothing aloud. A stream is a 16-bit PCM WAV
' file read into memory, and its level is measured from the samples at the playing position, the
' time since BASS_ChannelPlay.
Imports System.IO
Imports System.Text

''' <summary>
''' The licence call. This stand-in accepts no key: nothing ever counts as registered.
''' </summary>
Public NotInheritable Class BassNet
    Public Shared Sub Registration(ByVal eMail As String, ByVal registrationKey As String)
    End Sub
End Class

<Flags>
Public Enum BASSInit
    BASS_DEVICE_DEFAULT = 0
End Enum

<Flags>
Public Enum BASSFlag
    BASS_DEFAULT = 0
End Enum

Public NotInheritable Class Bass
    Private Class Channel
        Public Channels As Integer
        Public Frequency As Integer
        ''' <summary>Interleaved samples, left first.</summary>
        Public Samples As Short()
        ''' <summary>Nothing until the channel is played.</summary>
        Public Clock As Stopwatch
    End Class

    Private Shared ReadOnly channels As New Dictionary(Of Integer, Channel)

    Public Shared Function BASS_Init(ByVal device As Integer, ByVal freq As Integer, ByVal flags As BASSInit, ByVal win As IntPtr) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Reads the WAV file from offset, length bytes of it (0: to its end). Returns the new handle,
    ''' or 0 when the file is missing or not 16-bit PCM WAV, mono or stereo.
    ''' </summary>
    Public Shared Function BASS_StreamCreateFile(ByVal file As String, ByVal offset As Long, ByVal length As Long, ByVal flags As BASSFlag) As Integer
        Dim format = 0, channelCount = 0, frequency = 0, bits = 0
        Try
            Dim data = IO.File.ReadAllBytes(file)
            If length = 0 Then length = data.Length - offset
            Using reader As New BinaryReader(New MemoryStream(data, CInt(offset), CInt(length)))
                If Encoding.ASCII.GetString(reader.ReadBytes(4)) <> "RIFF" Then Return 0
                reader.ReadInt32()
                If Encoding.ASCII.GetString(reader.ReadBytes(4)) <> "WAVE" Then Return 0
                Do
                    Dim id = Encoding.ASCII.GetString(reader.ReadBytes(4))
                    Dim size = reader.ReadInt32()
                    If id = "fmt " Then
                        format = reader.ReadInt16()
                        channelCount = reader.ReadInt16()
                        frequency = reader.ReadInt32()
                        reader.ReadBytes(6)
                        bits = reader.ReadInt16()
                        reader.ReadBytes(size - 16 + (size And 1))
                    ElseIf id = "data" Then
                        If format <> 1 OrElse bits <> 16 OrElse channelCount < 1 OrElse channelCount > 2 Then Return 0
                        Dim bytes = reader.ReadBytes(size)
                        Dim samples(bytes.Length \ 2 - 1) As Short
                        Buffer.BlockCopy(bytes, 0, samples, 0, samples.Length * 2)
                        SyncLock channels
                            Dim handle = channels.Count + 1
                            channels(handle) = New Channel With {.Channels = channelCount, .Frequency = frequency, .Samples = samples}
                            Return handle
                        End SyncLock
                    Else
                        ' Chunks are padded to an even size.
                        reader.ReadBytes(size + (size And 1))
                    End If
                Loop
            End Using
        Catch ex As IOException
            Return 0
        Catch ex As ArgumentException
            Return 0
        End Try
    End Function

    Public Shared Function BASS_ChannelPlay(ByVal handle As Integer, ByVal restart As Boolean) As Boolean
        SyncLock channels
            Dim channel As Channel = Nothing
            If Not channels.TryGetValue(handle, channel) Then Return False
            If restart OrElse channel.Clock Is Nothing Then channel.Clock = Stopwatch.StartNew()
            Return True
        End SyncLock
    End Function

    ''' <summary>
    ''' The peak of each channel over the last 20 ms before the playing position, 0 to 32768: left
    ''' in the low word, right in the high word (mono: the same in both). -1, the error value, for an
    ''' unknown handle or a channel that is not playing: before play and after the end.
    ''' </summary>
    Public Shared Function BASS_ChannelGetLevel(ByVal handle As Integer) As Integer
        Dim channel As Channel = Nothing
        SyncLock channels
            If Not channels.TryGetValue(handle, channel) Then Return -1
        End SyncLock
        If channel.Clock Is Nothing Then Return -1
        Dim frames = channel.Samples.Length \ channel.Channels
        Dim position = CLng(channel.Clock.Elapsed.TotalSeconds * channel.Frequency)
        If position >= frames Then Return -1
        Dim left = 0, right = 0
        For frame = Math.Max(0, position - channel.Frequency \ 50) To position
            left = Math.Max(left, Math.Abs(CInt(channel.Samples(frame * channel.Channels))))
            right = Math.Max(right, Math.Abs(CInt(channel.Samples(frame * channel.Channels + channel.Channels - 1))))
        Next
        Return left Or (right << 16)
    End Function
End Class

Public NotInheritable Class Utils
    Public Shared Function LowWord32(ByVal dWord As Integer) As Integer
        Return dWord And &HFFFF
    End Function

    Public Shared Function HighWord32(ByVal dWord As Integer) As Integer
        Return (dWord >> 16) And &HFFFF
    End Function
End Class
