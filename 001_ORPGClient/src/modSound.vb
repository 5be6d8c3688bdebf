' Plays background music through IrrKlang and sound effects both through IrrKlang (PlaySound) and
' through SFML Sound objects kept one per slot in the Sound array (PlaySound2). Music files are
' read as Base64 text, decoded, registered as an IrrKlang stream source and played into
' MusicPlayer. The decoded bytes are cached by name in MyMusic, so later plays skip the file.
' PlayMusic records tracks in oldMusic and newMusic, and MusicLoop uses newMusic with the fade
' flags to swap tracks. CacheMapSound turns Sound tiles into MapSounds entries, which SoundLoop
' times, ranges and plays.
Imports System.IO
Imports IrrKlang
Imports SFML.Audio
Imports SFML.System
Imports SFML.Window

Module modSound
    ''' <summary>
    ''' Lowercased, this is the only name PlayMusic lets through when the same track is requested
    ''' again while no player exists.
    ''' </summary>
    Public Const MENU_MUSIC As String = "bgm_darkstory.ASM"
    Public Const CASH_MUSIC As String = "bgm_tiendaFantasma.ASM"

    ''' <summary>
    ''' Sets the music volume on every call and then advances a track swap. When either fade flag is
    ''' set, the swap to newMusic happens once the player's volume is at or below 0.01.
    ''' </summary>
    Public Sub MusicLoop()
        Dim musicName As String,
            musicData As Byte(),
            soundLength As Long,
            currentSound As Long
        Try
            If GettingMap Then
                Exit Sub
            End If

            If Options.Music = False And InGame = True Then Exit Sub

            If IsNothing(MusicPlayer) Then Exit Sub
            If Map.Region > UBound(MapRegion) Then Exit Sub

            ' IrrKlang positions are in milliseconds; storing the quotient in a Long rounds it to
            ' whole seconds, so 175400 ms becomes 175.
            currentSound = MusicPlayer.PlayPosition / 1000
            soundLength = MusicPlayer.PlayLength / 1000

            '// Turn the music down
            If Not InCashShop And
            (
                InStr(MapRegion(Map.Region).name(0), "Hogar") > 0 OrElse
                    MapRegion(Map.Region).music.inn
                    ) Then
                ' Home or inn regions cap the volume at 0.2 outside the cash shop. An option of 80
                ' gives 0.2, while 15 leaves the volume as it was, since 0.15 is already under the
                ' cap.
                If (Options.MVolume / 100) > 0.2 Then
                    MusicPlayer.Volume = 0.2
                End If
            Else

                ' Everywhere else the volume follows the option. It runs before the fade logic on
                ' each call and is written only when it differs.
                If MusicPlayer.Volume <> Options.MVolume / 100 Then
                    MusicPlayer.Volume = Options.MVolume / 100
                End If

            End If

            If Not musicFadeOut And Not musicFadeIn Then
                If Not MusicPlayer.Paused Then
                    If MapRegion(Map.Region).music.loopeable Then

                    Else

                        If currentSound + 6 >= soundLength Then

                        Else

                        End If

                    End If
                End If
            Else
                ' The flags are tested in order. A set musicFadeOut is only cleared on this call,
                ' a volume at or below 0.01 triggers the swap, and only otherwise is an active
                ' fade-in checked for its end.
                If musicFadeOut Then
                    'The fade out already began.
                    musicFadeOut = False
                ElseIf MusicPlayer.Volume <= 0.01 Then
                    MusicPlayer.Paused = True

                    '// Add the music name
                    If FileExist(GetAppPath() & "\data Files\music\" & newMusic) Then
                        musicName = GetAppPath() & "\data Files\music\" & newMusic
                        Dim CheckedMusicIndex As Byte = CheckForMusic(newMusic)

                        ' An index above 0 means the decoded bytes are already cached. Otherwise
                        ' the file is decoded and then cached through the True argument.
                        If CheckedMusicIndex > 0 Then
                            PlayMusicFromString(MyMusic(CheckedMusicIndex).File, MyMusic(CheckedMusicIndex).Name)
                        Else
                            musicData = Convert.FromBase64String(ReadFile(musicName, False))
                            PlayMusicFromString(musicData, newMusic, True)
                        End If

                        ' The new track starts quiet with fade-in set; the fade-in ends once the
                        ' volume exceeds 0.4.
                        MusicPlayer.Volume = 0.05
                        musicFadeOut = False
                        musicFadeIn = True
                    End If

                ElseIf musicFadeIn Then
                    '// Turn up the music volumen
                    If MusicPlayer.Volume > 0.4 Then
                        musicFadeIn = False
                    End If
                End If
            End If

        Catch ex As IndexOutOfRangeException
            MsgBox(GetExceptionInfo(ex))
        Catch ex As Exception
            GetExceptionInfo(ex, Reflection.MethodBase.GetCurrentMethod().Name, True)
        End Try
    End Sub

#Region "Map Sound"

    ''' <summary>
    ''' Rebuilds the map sound list from zero. Tiles are scanned with x outer and y inner, and each
    ''' qualifying Sound tile takes the next slot, because CreateMapSound raises MapSoundCount.
    ''' Tiles at (2,5) and (3,1) become slots 1 and 2, and each tile's Data1 is used as its tick
    ''' period.
    ''' </summary>
    Public Sub CacheMapSound()
        MapSoundCount = 0

        For x = 0 To Map.MaxX
            For y = 0 To Map.MaxY

                With Map.Tile(x, y)

                    Select Case .Type
                        Case TileType.Sound

                            'Notice: this metod wait a integer par that represent the sound number in the map for later cast the clsSound to associate with the sound that comes from the file
                            If .Data4 <> Nothing Or .Data4 <> "" Then
                                Dim nextSound As Integer = MapSoundCount + 1
                                CreateMapSound(nextSound, .Data4, x, y, .Data1, 0, False, False)
                            End If

                    End Select

                End With

            Next y
        Next x

    End Sub

    ''' <summary>
    ''' Fills one MapSounds slot and counts it; the timers decide when SoundLoop first fires. With
    ''' Tick 100 and delayTime 30, timer starts at 70 and delay at 30. Both must reach getTick, so
    ''' it fires after 70 calls. With no delay, both start at 100 and it fires on the first call.
    ''' </summary>
    Public Sub CreateMapSound(SoundNum As Integer, SoundHandle As String, X As Integer, Y As Integer, Optional Tick As Long = 0, Optional delayTime As Long = 0, Optional Loopeable As Boolean = False, Optional Destroy As Boolean = False)

        If SoundNum > MapSounds.Length - 1 Then Exit Sub

        With MapSounds(SoundNum)
            .SoundHandle = SoundHandle
            .pos = New Vector2(X, Y)
            .getTick = Tick

            If delayTime > 0 Then
                .timer = Tick - delayTime
            Else
                .timer = Tick
                delayTime = .timer
            End If

            ' Repeat 0 marks the entry active for SoundLoop, and SoundIndex 0 means no SFML slot
            ' is playing it yet.
            .Repeat = 0
            .SoundIndex = 0
            .isLoop = Loopeable
            .Destroy = Destroy
            .delay = delayTime
        End With

        MapSoundCount += 1

    End Sub

    ''' <summary>
    ''' Resets the slot to its default and lowers the count, but only while the count is above zero.
    ''' Slot numbers past the array are ignored.
    ''' </summary>
    Public Sub ClearMapSound(SoundNum As Integer)

        If SoundNum > MapSounds.Length - 1 Then Exit Sub

        If MapSoundCount > 0 Then
            MapSounds(SoundNum) = Nothing
            MapSoundCount -= 1
        End If

    End Sub

    ''' <summary>
    ''' Turns the local player's distance from the sound into a 0-100 level: 120 minus 10 per tile,
    ''' clamped. Distance 3 gives 90, distance 0 clamps to 100, and 12 or more gives 0. A sound
    ''' outside the visible tile rectangle, or any error, gives 0.
    ''' </summary>
    Public Function CanMapSound(index As Integer) As Long
        Try
            With MapSounds(index)

                If IsNothing(MapSounds(index).pos) Then Exit Function

                Dim maxSoundLengthDist As Long = 120
                Dim X As Integer
                Dim Y As Integer

                X = MapSounds(index).pos.x
                Y = MapSounds(index).pos.y

                'On the visible area
                If IsValidMapPoint(X, Y) Then
                    If X >= TileView.Left And X <= TileView.Right Then
                        If Y >= TileView.Top And Y <= TileView.Bottom Then
                            Dim distance As Long = SoundInRange(GetPlayerX(MyIndex), GetPlayerY(MyIndex), X, Y)

                            CanMapSound = maxSoundLengthDist - (distance * 10)
                            If CanMapSound < 0 Then CanMapSound = 0
                            If CanMapSound > 100 Then CanMapSound = 100

                            Exit Function
                        End If
                    End If
                End If
            End With

        Catch
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Gives the Euclidean tile distance rounded to a whole number: (0,0) to (3,4) is 5, and (0,0)
    ''' to (1,1) is 1.41, which becomes 1.
    ''' </summary>
    Function SoundInRange(x1 As Long, y1 As Long, x2 As Long, y2 As Long) As Long
        SoundInRange = Convert.ToInt64(Math.Sqrt(Math.Pow(x1 - x2, 2) + Math.Pow(y1 - y2, 2)))
    End Function

#End Region

#Region "Sound"

    '// Return (Sonido)
    Public Function PlaySound2(fileName As String) As UShort
        ' Plays a sound effect in a free SFML slot and returns that slot (1 to 255), which
        ' SoundLoop keeps so it can stop the sound later.
        Try
            If InCashShop And fileName <> "ui_3.wav" Then Return Nothing
            If ServerOption.Clone Then Return Nothing
            If Trim(fileName) = "None" Or fileName Is Nothing Then Return Nothing

            '// Check Sound Path from file
            If Options.Sound = False Or FileExist(Application.StartupPath & "\data Files\sound\" & fileName) = False Then Exit Function
            ' Only names containing ".wav" are played. A played sound returns the slot used, and
            ' every other path returns 0.
            If Not fileName.Contains(".wav") Then Return Nothing

            Dim Sonido As UShort,
                SoundIndex As UShort

            ' Takes the first slot that is empty or stopped: with slots 1-3 playing and slot 4
            ' stopped, slot 4 is chosen. Slot 0 is never used, so 0 can signal failure. If slot
            ' 255 is busy too, the function gives up.
            For Sonido = 1 To Byte.MaxValue

                If Sound(Sonido) Is Nothing Then
                    SoundIndex = Sonido
                    Exit For
                End If

                If Sound(Sonido).Status = SoundStatus.Stopped Then
                    SoundIndex = Sonido
                    Exit For
                End If

                '// No more available
                If Sonido = Byte.MaxValue Then Exit Function
            Next

            '// Make it here
            Dim buffer As SoundBuffer
            Dim soundVolume As Single
            ' Convert.ToInt64 rounds away any fraction before the value is used as SFML's 0-100
            ' volume.
            soundVolume = Convert.ToInt64(modGlobals.soundVolume)

            ' Remembering the shield's slot lets SoundLoop spare it when it stops other looping
            ' sounds.
            If fileName = "shield01.wav" Then shieldSound = SoundIndex

            '// If the other sound wasn´t used before or not is using now
            If Sound(SoundIndex) Is Nothing Then
                Try
                    '//Create Sound 
                    Sound(SoundIndex) = New Sound
                    Sound(SoundIndex).SoundBuffer = New SoundBuffer(GetAppPath() & "\data Files\sound\" & fileName)

                    If shieldSound > 0 And fileName = "shield01.wav" Then Sound(SoundIndex).Loop = True

                    Sound(SoundIndex).Volume = soundVolume
                    Sound(SoundIndex).Play()
                Catch ex As AccessViolationException

                    TurnSettings("Sound", False)
                    Options.Sound = False
                    PlaySound2 = 0

                    Exit Function
                End Try

            Else

                '// The sound exist, reload the buffer
                Sound(SoundIndex).Stop()
                ' A slot holding a finished sound is stopped and reused with a fresh buffer
                ' instead of a new Sound.
                buffer = New SoundBuffer(Application.StartupPath & "\data Files\sound\" & fileName)
                Sound(SoundIndex).SoundBuffer = buffer
                Sound(SoundIndex).Play()
                Sound(SoundIndex).Volume = soundVolume

            End If

            Return SoundIndex

        Catch ex As Exception
            GetExceptionInfo(ex)
            Return Nothing
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Plays a sound once on the IrrKlang sound engine without tracking a slot; ClearSoundEngine is
    ''' what stops these sounds.
    ''' </summary>
    Public Sub PlaySound(soundName As String)
        Try
            '// Create path 
            Dim fileName As String = GetAppPath() & "\data Files\sound\" & soundName

            If Options.Sound = False Or ServerOption.Clone Then Exit Sub
            If String.IsNullOrEmpty(soundName) Then Exit Sub

            '// Check Sound Path from file
            If Not File.Exists(fileName) Then Exit Sub

            ' Sets the engine-wide volume before each play, mapping 0-100 to IrrKlang's 0-1 range
            ' (70 becomes 0.7). This affects every sound on that engine.
            MySoundEngine.SoundVolume = soundVolume * 0.01

            '// Play
            MySoundEngine.Play2D(fileName)

        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Reproduce las bandas sonoras del destino
    ''' </summary>
    ''' <param name="filename">El nombre del archivo (debe estar en el folder de bandas sonoras)</param>
    ''' <remarks>
    ''' Utiliza IrrKlang 
    ''' </remarks>
    Public Sub PlayMusic(filename As String, Optional Volumen As Single = 0.9)
        '// Create path 
        Dim fileName2 As String = GetAppPath() & "\data Files\music\" & filename

        ' Starts, resumes or switches the background track and finally records the name in
        ' oldMusic. Music off, clone mode, a null name or an .ogg name exit early. A file that
        ' does not exist stops any current player instead.
        Try
            If Options.Music = False Then Exit Sub
            If ServerOption.Clone Then Exit Sub

            If IsNothing(filename) Then Exit Sub
            '//Actualizamos las regiones
            LoadMapRegion(filename)

            If Options.Music = False And Not IsNothing(MusicPlayer) Then
                MusicPlayer.Stop()
                Exit Sub
            End If

            '//Indico la musica que se va a reproducir
            If filename.Contains(".ogg") Then Exit Sub

            Dim CheckedMusicIndex As Byte
            Dim musicData As Byte()
            If FileExist(fileName2) Then

                ' For the same track again, only the menu track continues when no player exists,
                ' and a paused player is simply resumed.
                If oldMusic = filename Then

                    '// IF the player press the menu key again from the options
                    If IsNothing(MusicPlayer) Then

                        Select Case filename.ToLower
                            Case Is = "bgm_darkstory.asm"
                            Case Else
                                Exit Sub
                        End Select
                    Else

                        '// Make it work playloop the music
                        If MusicPlayer.Paused Then
                            MusicPlayer.Paused = False
                            Exit Sub
                        End If

                        ' VB compares a number with Nothing as a test for 0, so a track at
                        ' position 0 is nudged to 1 ms.
                        If MusicPlayer.PlayPosition = Nothing Then
                            MusicPlayer.PlayPosition = 1
                        End If

                    End If

                End If

                '// Should compare with names for not allowing repeat songs from the lastInsertion
                CheckedMusicIndex = CheckForMusic(filename)

                If CheckedMusicIndex > UBound(MyMusic) Then Exit Sub

                ' With no player yet, the track is played from the cache or decoded from the file.
                ' Unlike the branches below, the decoded bytes are not added to the cache here.
                If IsNothing(MusicPlayer) Then
                    If CheckedMusicIndex > 0 Then
                        'Play music from memory
                        PlayMusicFromString(MyMusic(CheckedMusicIndex).File, MyMusic(CheckedMusicIndex).Name)
                    Else
                        'Not load from memory them read the file :'v
                        musicData = Convert.FromBase64String(ReadFile(fileName2))
                        PlayMusicFromString(musicData, filename)
                    End If

                    MusicPlayer.Volume = Options.MVolume / 100
                Else

                    If Not MusicPlayer.Paused Then
                        ' newMusic is the track MusicLoop loads when it performs a fade swap.
                        newMusic = filename
                        ' A running player is restarted only for a different track or for one at
                        ' position 0; the same track already playing is left alone.
                        If oldMusic <> filename Or MusicPlayer.PlayPosition = 0 Then
                            MusicPlayer.Stop()

                            If CheckedMusicIndex > 0 Then
                                'Play music from memory
                                PlayMusicFromString(MyMusic(CheckedMusicIndex).File, MyMusic(CheckedMusicIndex).Name)
                            Else
                                'Not load from memory them read the file :'v
                                Dim dataString As String = ReadFile(fileName2)
                                musicData = Convert.FromBase64String(dataString)
                                PlayMusicFromString(musicData, filename, True)
                            End If

                            MusicPlayer.Volume = Options.MVolume / 100
                        End If

                    Else
                        ' A paused player resumes when the same track is requested; any other
                        ' track stops it and starts the new one.
                        If oldMusic = filename Then

                            MusicPlayer.Paused = False

                        Else

                            MusicPlayer.Stop()

                            If CheckedMusicIndex > 0 Then
                                'Play music from memory
                                PlayMusicFromString(MyMusic(CheckedMusicIndex).File, MyMusic(CheckedMusicIndex).Name)
                            Else
                                'Not load from memory them read the file :'v
                                musicData = Convert.FromBase64String(ReadFile(fileName2))
                                PlayMusicFromString(musicData, filename, True)
                            End If

                            MusicPlayer.Volume = Options.MVolume / 100

                        End If

                    End If
                End If

                oldMusic = filename

            Else
                If Not IsNothing(MusicPlayer) Then
                    MusicPlayer.Stop()
                End If

            End If

        Catch ex As IndexOutOfRangeException

            '//Error Falta la musica
            GetExceptionInfo(ex)

        Catch ex As Exception
            GetExceptionInfo(ex, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' Wraps the bytes in a stream and registers it with the music engine under fileName. It then
    ''' plays that source by name into MusicPlayer, looping by default. The bytes are cached if
    ''' requested, and the stream and source are then disposed.
    ''' </summary>
    Public Sub PlayMusicFromString(fileBytes() As Byte, fileName As String, Optional fileAddMusic As Boolean = False, Optional fileLoop As Boolean = True)
        Dim soundSource As ISoundSource

        Using MyStream As Stream = GetMusicFromBytes(fileBytes)

            soundSource = MyMusicEngine.AddSoundSourceFromIOStream(MyStream, fileName)
            MusicPlayer = MyMusicEngine.Play2D(fileName, fileLoop)

            If fileAddMusic Then
                AddMyMusic(fileName, fileBytes)

            End If

            '//Kill the stream
            MyStream.Dispose()
            MyStream.Close()

            '//Kill the source
            If Not IsNothing(soundSource) Then soundSource.Dispose()

        End Using
    End Sub

    ''' <summary>
    ''' Stores the track in the first slot from 1 whose Name is empty; slot 0 is never used. When
    ''' every slot is taken, the track is not cached, and duplicate names are not checked.
    ''' </summary>
    Public Sub AddMyMusic(musicName As String, musicBytes() As Byte)
        Dim lastInsertion As Integer = UBound(MyMusic)

        For i = 1 To lastInsertion
            If MyMusic(i).Name = Nothing Then
                MyMusic(i).Name = musicName
                MyMusic(i).File = musicBytes
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns the first slot from 1 whose Name matches, or 0 when none does. An upper bound above
    ''' 255 does not fit the Byte and lands in the handler, which also gives 0.
    ''' </summary>
    Public Function CheckForMusic(filename As String) As Byte
        Try
            Dim lastInsertion As Byte = UBound(MyMusic)

            For i As Byte = 1 To lastInsertion
                Dim songExist = MyMusic(i).Name = filename

                If songExist = True Then
                    CheckForMusic = i
                    Exit Function
                End If
            Next

        Catch ex As Exception
            GetExceptionInfo(ex, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Function

    ''' <summary>
    ''' Besides stopping the player, this drops the whole music cache and recreates it with bounds 0
    ''' to 5, leaving room for five tracks.
    ''' </summary>
    Public Sub StopMusic()
        Try
            If Not IsNothing(MusicPlayer) Then
                MusicPlayer.Stop()
                MusicPlayer = Nothing
            End If

            MyMusic = Nothing
            ReDim MyMusic(5)

        Catch ex As Exception
            GetExceptionInfo(ex, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' Stops, disposes and empties the slot, which PlaySound2 then treats as free. Indexes past the
    ''' array and empty slots are ignored.
    ''' </summary>
    Public Sub StopSound(index As UShort)
        Try
            If index > UBound(Sound) Then Exit Sub
            If IsNothing(Sound(index)) Then Exit Sub

            '// Dispose the sound that finish his animation
            Sound(index).Stop()
            Sound(index).Dispose()
            Sound(index) = Nothing

        Catch ex As Exception
            GetExceptionInfo(ex, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' Stops and drops the player like StopMusic, but keeps the MyMusic cache.
    ''' </summary>
    Public Sub DestroyMusic()
        Try
            If IsNothing(MusicPlayer) Then Exit Sub

            MusicPlayer.Stop()
            MusicPlayer = Nothing

        Catch ex As Exception
            GetExceptionInfo(ex, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' Disposes and clears every slot from 1 up; slot 0 is skipped, as PlaySound2 never fills it.
    ''' </summary>
    Public Sub StopAllSound()
        Dim i As Integer

        Try
            If IsNothing(Sound) Then
                Exit Sub
            End If

            For i = 1 To UBound(Sound)

                If IsNothing(Sound(i)) Then
                    Continue For
                End If

                Sound(i).Dispose()
                Sound(i) = Nothing
            Next i

        Catch ex As Exception
            GetExceptionInfo(ex, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' Advances each active map sound by one tick per call. When both counters reach getTick, a
    ''' sound in range toggles. Without an SFML slot it starts through PlaySound2; with one it is
    ''' stopped and then either removed (Destroy) or reset so it starts again on the next trigger.
    ''' The counters are then rebased, so with getTick 5 the next trigger comes 5 calls later.
    ''' </summary>
    Public Sub SoundLoop()
        Dim mapSoundRange As Long

        Try
            If ServerOption.Clone Then Exit Sub

            '// Tocamos las bandas sonoras
            '//IF there is any sound in the current map
            If MapSoundCount > 0 Then
                If Not Options.Sound Then Exit Sub

                For i = 1 To MapSoundCount
                    With MapSounds(i)

                        '// If the sound isn´t a loop
                        If .Repeat >= 0 Then
                            .timer += 1
                            .delay += 1

                            If .timer >= .getTick And .delay >= .getTick Then
                                mapSoundRange = CanMapSound(i)

                                ' A looping sound already flagged Playing keeps running; every
                                ' other sound goes through the start/stop toggle.
                                If mapSoundRange > 0 Then

                                    '// if there isn't any loop stopped
                                    If .isLoop And .Playing Then

                                    Else

                                        '// When the sound is playing again recover from inactivity
                                        If .SoundIndex = 0 Then
                                            .SoundIndex = PlaySound2(.SoundHandle)
                                            ' Without a fixed period, the period becomes the
                                            ' clip's length in seconds plus 2, read from the
                                            ' buffer of the slot just played.
                                            If .getTick = 0 Then
                                                If .SoundIndex > 0 Then
                                                    '//Extend the time for accomplish the animation
                                                    .getTick = Sound(.SoundIndex).SoundBuffer.Duration.AsSeconds + 2
                                                End If
                                            End If

                                            '//Set that this sound is being played
                                            .Playing = True
                                        Else
                                            If .Destroy Then
                                                StopSound(.SoundIndex)
                                                ClearMapSound(i)
                                            Else
                                                StopSound(.SoundIndex)
                                                .SoundIndex = 0
                                            End If
                                        End If

                                        '// Repetitions from the .wav file
                                        If .Repeat > 0 Then
                                            .Repeat -= 1
                                            If .Repeat = 0 Then .Repeat = -1
                                        End If

                                    End If

                                Else
                                    ' Out of range, the sound is stopped and removed from the list
                                    ' whatever its Destroy setting.
                                    StopSound(.SoundIndex)
                                    ClearMapSound(i)
                                End If

                                .delay = .timer
                                .timer = 0

                            End If

                        End If

                    End With
                Next

            Else

                ' With no map sounds, any looping SFML sound left over is stopped, except the
                ' shield sound's slot.
                For i As UShort = 1 To UBound(Sound)

                    If Not IsNothing(Sound(i)) Then
                        If Sound(i).Loop And Not (i = shieldSound) Then
                            StopSound(i)
                        End If
                    End If

                Next i

            End If
        Catch e As Exception
            GetExceptionInfo(e, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Stops and disposes the current IrrKlang sound engine, if any, and creates a new one for
    ''' PlaySound to use.
    ''' </summary>
    Public Sub ClearSoundEngine()
        If Not IsNothing(MySoundEngine) Then MySoundEngine.StopAllSounds() : MySoundEngine.Dispose()
        MySoundEngine = New ISoundEngine()
    End Sub

#End Region

End Module
