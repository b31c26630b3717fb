' Stands in for pocketWorks.dev.Audio (Recorder, Player, SoundFormats), the handheld's voice
' recorder and player. Microphone and speaker are devices: the Recorder writes a PCM WAV of silence
' of the recorded length, the Player plays for the length of the WAV without a sound.

Namespace pocketWorks.dev.Audio

    Public Enum SoundFormats
        ''' <summary>PCM, 8 bits, mono, 8000 samples a second.</summary>
        PCM8_W08_K08
    End Enum

    ''' <summary>
    ''' RecordFor records until the given seconds are over or Stop is called, then writes the WAV at
    ''' the stream's position (the stream stays open) and raises DoneRecording on the UI thread.
    ''' </summary>
    Public Class Recorder

        Public Event DoneRecording As EventHandler

        Private mTarget As IO.Stream
        Private mSeconds As Integer
        Private mWatch As Stopwatch
        Private mTimer As System.Windows.Forms.Timer

        Public ReadOnly Property Recording() As Boolean
            Get
                Return mTarget IsNot Nothing
            End Get
        End Property

        Public Sub RecordFor(ByVal target As IO.Stream, ByVal seconds As Integer, ByVal format As SoundFormats)
            If Me.Recording Then Exit Sub
            mTarget = target
            mSeconds = Math.Max(0, seconds)
            mWatch = Stopwatch.StartNew()
            mTimer = New System.Windows.Forms.Timer
            mTimer.Interval = Math.Max(1, mSeconds * 1000)
            AddHandler mTimer.Tick, AddressOf Done
            mTimer.Start()
        End Sub

        Public Sub [Stop]()
            If Me.Recording Then Done(Me, EventArgs.Empty)
        End Sub

        Private Sub Done(ByVal sender As Object, ByVal e As EventArgs)
            mTimer.Dispose()
            Dim target As IO.Stream = mTarget
            mTarget = Nothing
            ' 8000 one-byte samples a second; an even count needs no pad byte.
            Dim samples As Integer = CInt(Math.Min(mWatch.Elapsed.TotalSeconds, mSeconds) * 4000) * 2
            Try
                Dim writer As New IO.BinaryWriter(target)
                writer.Write(Text.Encoding.ASCII.GetBytes("RIFF"))
                writer.Write(36 + samples)
                writer.Write(Text.Encoding.ASCII.GetBytes("WAVEfmt "))
                writer.Write(16)
                writer.Write(CShort(1))     ' PCM
                writer.Write(CShort(1))     ' mono
                writer.Write(8000)          ' samples a second
                writer.Write(8000)          ' bytes a second
                writer.Write(CShort(1))     ' bytes a sample
                writer.Write(CShort(8))     ' bits a sample
                writer.Write(Text.Encoding.ASCII.GetBytes("data"))
                writer.Write(samples)
                Dim silence(samples - 1) As Byte
                For i As Integer = 0 To samples - 1
                    silence(i) = 128
                Next
                writer.Write(silence)
                ' Not closed: that would close the caller's stream.
                writer.Flush()
            Catch ex As Exception
            End Try
            RaiseEvent DoneRecording(Me, EventArgs.Empty)
        End Sub

    End Class

    ''' <summary>
    ''' Play / PlayMem read the WAV from the start of the stream (its position is kept, the stream
    ''' stays open), are Playing for its length and then raise DonePlaying on the UI thread; Stop ends
    ''' it at once and raises DonePlaying. Data that is no WAV ends at once.
    ''' </summary>
    Public Class Player

        Public Event DonePlaying(ByVal sender As Object, ByVal wParam As IntPtr, ByVal lParam As IntPtr)

        Private mTimer As System.Windows.Forms.Timer

        Public ReadOnly Property Playing() As Boolean
            Get
                Return mTimer IsNot Nothing
            End Get
        End Property

        Public Sub PlayMem(ByVal source As IO.Stream)
            Me.Play(source)
        End Sub

        Public Sub Play(ByVal source As IO.Stream)
            If Me.Playing Then Me.Stop()
            mTimer = New System.Windows.Forms.Timer
            mTimer.Interval = Math.Max(1, WaveMilliseconds(source))
            AddHandler mTimer.Tick, AddressOf Done
            mTimer.Start()
        End Sub

        Public Sub [Stop]()
            If Me.Playing Then Done(Me, EventArgs.Empty)
        End Sub

        Private Sub Done(ByVal sender As Object, ByVal e As EventArgs)
            mTimer.Dispose()
            mTimer = Nothing
            RaiseEvent DonePlaying(Me, IntPtr.Zero, IntPtr.Zero)
        End Sub

        ''' <summary>
        ''' Length of the RIFF/WAVE data in milliseconds, 0 when it is none.
        ''' </summary>
        Private Shared Function WaveMilliseconds(ByVal source As IO.Stream) As Integer
            Dim position As Long = 0
            Try
                position = source.Position
                source.Position = 0
                Dim reader As New IO.BinaryReader(source)
                If Text.Encoding.ASCII.GetString(reader.ReadBytes(4)) <> "RIFF" Then Return 0
                reader.ReadInt32()
                If Text.Encoding.ASCII.GetString(reader.ReadBytes(4)) <> "WAVE" Then Return 0
                Dim bytesPerSecond As Integer = 0
                Do While source.Position + 8 <= source.Length
                    Dim id As String = Text.Encoding.ASCII.GetString(reader.ReadBytes(4))
                    Dim size As Long = reader.ReadUInt32()
                    If id = "data" AndAlso bytesPerSecond > 0 Then
                        Return CInt(Math.Min(size, source.Length - source.Position) * 1000 \ bytesPerSecond)
                    End If
                    If id = "fmt " Then
                        reader.ReadInt32()
                        bytesPerSecond = reader.ReadInt32()
                        size -= 8
                    End If
                    source.Position += size + (size Mod 2)
                Loop
                Return 0
            Catch ex As Exception
                Return 0
            Finally
                Try
                    source.Position = position
                Catch ex As Exception
                End Try
            End Try
        End Function

    End Class

End Namespace
