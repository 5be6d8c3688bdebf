' Stand-in for irrKlang.NET (namespace IrrKlang), the music and sound engine: nothing is heard.
' Sounds keep the volume, position and pause state they are given; positions are in milliseconds.

Namespace IrrKlang

    Public Class ISoundEngine
        Implements IDisposable

        Private ReadOnly sourceNames As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

        Public Property SoundVolume As Single = 1

        ''' <summary>
        ''' Registers the stream's sound under soundName; Nothing when that name is already taken.
        ''' </summary>
        Public Function AddSoundSourceFromIOStream(stream As IO.Stream, soundName As String) As ISoundSource
            If Not sourceNames.Add(soundName) Then Return Nothing
            Return New ISoundSource()
        End Function

        Public Function Play2D(soundFilename As String) As ISound
            Return Play2D(soundFilename, False)
        End Function

        ''' <summary>
        ''' Plays a registered source or a file on disk; Nothing when the name is neither.
        ''' </summary>
        Public Function Play2D(soundFilename As String, playLooped As Boolean) As ISound
            If Not sourceNames.Contains(soundFilename) AndAlso Not IO.File.Exists(soundFilename) Then Return Nothing
            Return New ISound()
        End Function

        Public Sub StopAllSounds()
            ' Nothing is playing to stop.
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            sourceNames.Clear()
        End Sub
    End Class

    Public Class ISoundSource
        Implements IDisposable

        Public Sub Dispose() Implements IDisposable.Dispose
            ' The source stays registered with its engine, as the wrapper holds nothing itself.
        End Sub
    End Class

    Public Class ISound
        Public Property Volume As Single = 1
        Public Property Paused As Boolean
        ''' <summary>Milliseconds; it moves only when set, since nothing plays.</summary>
        Public Property PlayPosition As UInteger
        ''' <summary>Milliseconds; 0, as no sound is decoded.</summary>
        Public ReadOnly Property PlayLength As UInteger

        Public Sub [Stop]()
            ' Nothing is playing to stop.
        End Sub
    End Class

End Namespace
