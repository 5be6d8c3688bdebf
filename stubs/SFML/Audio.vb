' Stand-in for SFML.Net's audio module (SFML.Audio): nothing is heard. A sound counts as playing
' from Play until its buffer's length has passed (or Stop), and a buffer takes its length from the
' header of a WAV file.
Imports SFML.System

Namespace SFML.Audio

    Public Enum SoundStatus
        Stopped
        Playing
    End Enum

    Public Class SoundBuffer
        Inherits ObjectBase

        Public ReadOnly Property Duration As Time

        ''' <summary>
        ''' Throws LoadingFailedException for a missing file. A file that isn't a readable WAV gets
        ''' a zero length.
        ''' </summary>
        Public Sub New(filename As String)
            If Not IO.File.Exists(filename) Then Throw New LoadingFailedException("sound " & filename)
            Duration = New Time(WavSeconds(IO.File.ReadAllBytes(filename)))
        End Sub

        ''' <summary>
        ''' Data chunk size over the format chunk's byte rate; 0 when the chunks aren't found.
        ''' </summary>
        Private Shared Function WavSeconds(data As Byte()) As Double
            If data.Length < 12 OrElse Text.Encoding.ASCII.GetString(data, 0, 4) <> "RIFF" OrElse Text.Encoding.ASCII.GetString(data, 8, 4) <> "WAVE" Then Return 0
            Dim byteRate As UInteger
            Dim pos = 12
            Do While pos + 8 <= data.Length
                Dim id = Text.Encoding.ASCII.GetString(data, pos, 4)
                Dim size = BitConverter.ToUInt32(data, pos + 4)
                If id = "fmt " AndAlso pos + 16 <= data.Length Then byteRate = BitConverter.ToUInt32(data, pos + 16)
                If id = "data" Then Return If(byteRate > 0, size / byteRate, 0)
                pos += 8 + CInt(size) + CInt(size Mod 2)
            Loop
            Return 0
        End Function
    End Class

    Public Class Sound
        Inherits ObjectBase

        Private ReadOnly clock As New Stopwatch()

        Public Property SoundBuffer As SoundBuffer
        Public Property [Loop] As Boolean
        Public Property Volume As Single = 100

        Public Sub Play()
            clock.Restart()
        End Sub

        Public Sub [Stop]()
            clock.Reset()
        End Sub

        Public ReadOnly Property Status As SoundStatus
            Get
                If Not clock.IsRunning OrElse SoundBuffer Is Nothing Then Return SoundStatus.Stopped
                If Not [Loop] AndAlso clock.Elapsed.TotalSeconds >= SoundBuffer.Duration.AsSeconds() Then Return SoundStatus.Stopped
                Return SoundStatus.Playing
            End Get
        End Property
    End Class

End Namespace
