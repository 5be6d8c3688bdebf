''' <summary>
''' Draws the options window and applies the settings its buttons control. Clicks arrive by two
''' routes: Input_Options asks HandleMouseUpByWindow for each of the window's 50 button slots, while
''' Options_MouseUp hit-tests each slot itself against GlobalX/GlobalY. Both map the resulting
''' global button index to TurnSettings, SetScreenZoom, a volume step or a switch to the keyboard or
''' joystick window. TurnSettings writes a flag into Options and sets the states of an on/off button
''' pair. SetScreenZoom sets GameZoom and ScreenZoom and raises DoTheResChange and UpdateScreen.
''' Options_MouseUp saves the options after every pass, while Input_Options saves only once
''' saveChanges comes back True.
''' </summary>
Module modUI_Options
    Public Sub DrawUI_Options(X As Integer, Y As Integer, Size As Vector2)
        With GUIWindow(UIEnum.OPTIONS)
            RenderTexture(Tex_UI(23).graphic.texture, X, Y, 0, 0, Size.X, Size.Y, Size.X, Size.Y, dfColor, GameWindow)
            DrawUITitle(UIEnum.OPTIONS, New Vector2(X, Y), Lang.Custom)

            'KEYBOARD
            DrawFonte(GetText(101), ColorRGBA(90, 20, 77, 255), X + 53, Y + Buttons(83).Y + 2, , GameWindow, , , , , 1.0F)

            'JOYSTICK
            DrawFonte(GetText(100), ColorRGBA(90, 20, 77, 255), X + 53, Y + Buttons(252).Y + 2, , GameWindow, , , , , 1.0F)

            'IG OPTIONS
            DrawFonte(GetText(97), ColorRGBA(90, 20, 77, 255), X + 53, Y + Buttons(13).Y + 2, , GameWindow, , , , , 1.0F)

            'CONTROLS
            DrawFonte(GetText(103), ColorRGBA(90, 20, 77, 255), X + 53, Y + Buttons(280).Y + 2, , GameWindow, , , , , 1.0F)

            'GAMEPLAY
            DrawFonte(GetText(517), ColorRGBA(90, 20, 77, 255), X + 53, Y + Buttons(304).Y + 2, , GameWindow, , , , , 1.0F)

            'INTERFACE
            DrawFonte(GetText(544), ColorRGBA(90, 20, 77, 255), X + 53, Y + Buttons(340).Y + 2, , GameWindow, , , , , 1.0F)

            'SOUND
            DrawFonte(GetText(332), ColorRGBA(90, 20, 77, 255), X + 53, Y + Buttons(377).Y + 2, , GameWindow, , , , , 1.0F)
            ' These two extra sound labels follow the same rule, tracking buttons 380 and 382.
            DrawFonte(GetText(651), ColorRGBA(90, 20, 77, 255), X + 53, Y + Buttons(380).Y + 2, , GameWindow, , , , , 1.0F)
            DrawFonte(GetText(652), ColorRGBA(90, 20, 77, 255), X + 53, Y + Buttons(382).Y + 2, , GameWindow, , , , , 1.0F)

            'GRAPHICS
            DrawFonte(GetText(213), ColorRGBA(90, 20, 77, 255), X + 286, Y + 85, , GameWindow, , , , , 1.0F)
            ' Unlike the labels above, the graphics column uses fixed offsets, so these labels do
            ' not follow their buttons if the layout changes.
            DrawFonte(GetText(98), ColorRGBA(90, 20, 77, 255), X + 286, Y + 136, , GameWindow, , , , , 1.0F)
            DrawFonte(GetText(99), ColorRGBA(90, 20, 77, 255), X + 286, Y + 162, , GameWindow, , , , , 1.0F)
            DrawFonte("Zoom", ColorRGBA(90, 20, 77, 255), X + 286, Y + 187, , GameWindow, , , , , 1.0F)
            DrawFonte("FPS Limit", ColorRGBA(90, 20, 77, 255), X + 286, Y + 213, , GameWindow, , , , , 1.0F)
            ' A 158x17 box starts at X+276; the FPS text is centred on X+357, near the box's
            ' middle.
            RenderTexture(Tex_White, X + 276, Y + 239, 0, 0, 158, 17, 158, 17, ColorRGBA(213, 165, 117, 255), GameWindow)
            Dim sText = String.Format("{0} FPS", Options.GetFPSLimit())
            DrawFonte(sText, ColorRGBA(0, 0, 0, 255), AlignCenter(sText, X + 357), Y + 239, , GameWindow, , , , , 1.0F)

            DrawFonte(GetText(95), ColorRGBA(90, 20, 77, 255), X + 286, Y + 310, , GameWindow, , , , , 1.0F)

            DrawFonte(GetText(96), ColorRGBA(90, 20, 77, 255), X + 286, Y + 359, , GameWindow, , , , , 1.0F)

            Dim tmpX As Integer
            ' SetScreenResolution is used here as a lookup: indexed by Options.Resolution, its X
            ' and Y become the "WxH" text drawn in the box at Y+111.
            sText = String.Format("{0}x{1}", SetScreenResolution(Options.Resolution).X, SetScreenResolution(Options.Resolution).Y)
            RenderTexture(Tex_White, X + 276, Y + 111, 0, 0, 158, 17, 158, 17, ColorRGBA(213, 165, 117, 255), GameWindow)
            DrawFonte(sText, ColorRGBA(0, 0, 0, 255), AlignCenter(sText, X + 357), Y + 111, , GameWindow, , , , , 1.0F)
            ' Pass 0 draws the music bar at Y+335 and pass 1 the sound bar at Y+385, 50 px lower.
            For i = 0 To 1
                ' Dividing by 158 and then by 0.6329113924050633 (100/158) before multiplying by
                ' 158 reduces to volume * 158 / 100. For example, 100 gives the full 158 px and 50
                ' gives 79 px.
                tmpX = CInt(((IIf(i = 0, Options.MVolume, soundVolume) / 158) / 0.6329113924050633) * 158)
                RenderTexture(Tex_White, X + 276, Y + 335 + (i * 50), 0, 0, tmpX, 17, tmpX, 17, ColorRGBA(217, 114, 83, 255), GameWindow)
                ' The number is right-aligned against X+434, which is the bar's right end (276 +
                ' 158).
                DrawFonte(IIf(i = 0, Options.MVolume, soundVolume).ToString, ColorRGBA(0, 0, 0, 255), rightAlign(IIf(i = 0, Options.MVolume, soundVolume).ToString, X + 434), Y + 335 + (i * 50), , GameWindow, , , , , 1.0F)
            Next
        End With
    End Sub

    ''' <summary>
    ''' Only the listed names set btnIndex; any other name leaves it at 0, so the final two lines
    ''' then write Buttons(0) and Buttons(1).
    ''' </summary>
    Public Sub TurnSettings(optName As String, Active As Boolean)
        Dim btnIndex As Integer
        Select Case optName
            Case "Music"
                btnIndex = 9

                ' Options.Music is written before either PlayMusic call. Both branches replay the
                ' current region's track at 0.9, and only the off branch first stops playback and
                ' sets oldMusic to "None".
                Options.Music = Active
                If Active = False Then
                    StopMusic()
                    oldMusic = "None"
                    PlayMusic(MapRegion(Map.Region).music.name, 0.9)
                Else
                    PlayMusic(MapRegion(Map.Region).music.name, 0.9)
                End If
            Case "Sound"
                btnIndex = 11

                Options.Sound = Active
                If Active = False Then
                    ' Stopping starts at index 1, so only Sound(1) through Sound(UBound) are
                    ' stopped before the sound engine is cleared.
                    For i = 1 To UBound(Sound)
                        StopSound(i)
                    Next
                    ClearSoundEngine()
                End If
            Case "Debug"
                btnIndex = 13

                Options.Debug = Active
            Case "FullScreen"
                btnIndex = 15

                ' Turning full screen on when the desktop size differs from the current resolution
                ' searches table entries 0 to 7 for one equal to the desktop size. A match
                ' switches Options.Resolution and re-applies zoom.
                If Active Then
                    With myDesktopSize

                        If .Width <> SetScreenResolution(Options.Resolution).X Or .Height <> SetScreenResolution(Options.Resolution).Y Then
                            Dim G As Integer
                            For G = 0 To 7
                                ' A match is tested before the G = 7 check, so a match at entry 7
                                ' is still taken.
                                If SetScreenResolution(G).X = myDesktopSize.Width And SetScreenResolution(G).Y = myDesktopSize.Height Then
                                    Options.Resolution = G
                                    SetScreenZoom(Options.Zoom)
                                    Exit For
                                ElseIf G = 7 Then
                                    ' If no entry 0 to 7 matches the desktop size, the sub returns
                                    ' here. Options.FullScreen, FullScreen and both button states
                                    ' then stay as they were.
                                    Exit Sub
                                End If
                            Next
                        End If
                    End With
                End If

                ' Both the saved option and the global FullScreen flag change. UpdateScreen asks
                ' the rest of the client to act on the new mode.
                Options.FullScreen = Active
                FullScreen = Active
                UpdateScreen = True
            Case "VSync"
                btnIndex = 69

                Options.VSync = Active
                ' Turning VSync off re-applies the saved FPS limit. Turning it on leaves any
                ' existing framerate limit as set.
                GameWindow.SetVerticalSyncEnabled(Active)
                If Active = False Then GameWindow.SetFramerateLimit(Options.GetFPSLimit())
            Case "BigEmoticon"
                ' From here on, the on button comes from the window's slot table rather than a
                ' fixed index. The state update below still treats btnIndex + 1 as the matching
                ' off button.
                btnIndex = GUIWindow(UIEnum.OPTIONS).button(19)

                Options.UI.BigEmoticon = Active
            Case "PlayerName"
                btnIndex = GUIWindow(UIEnum.OPTIONS).button(23)

                Options.Game.PlayerName = Active
            Case "Cooldown"
                btnIndex = GUIWindow(UIEnum.OPTIONS).button(25)

                Options.UI.Cooldown = Active
            Case "WindowsCursor"
                btnIndex = GUIWindow(UIEnum.OPTIONS).button(27)

                Options.WindowsCursor = Active
                If Active Then
                    LoadGameCursor(Cursors.Default)
                Else
                    ' Turning the Windows cursor off loads blank.ico from the data files graphics
                    ' folder under the application path as the game cursor.
                    LoadGameCursor(New Cursor(String.Format("{0}\data files\graphics\blank.ico", GetAppPath())))
                End If
            Case "ExpBarPercent"
                btnIndex = GUIWindow(UIEnum.OPTIONS).button(29)

                Options.UI.ExpBarPercent = Active
            Case "BadWords"
                btnIndex = GUIWindow(UIEnum.OPTIONS).button(31)

                Options.Game.BadWords = Active
        End Select

        ' The pressed button gets state 2 and its partner 0. For example, Music on gives
        ' Buttons(9) = 2 and Buttons(10) = 0.
        Buttons(btnIndex).state = CByte(IIf(Active, 2, 0))
        Buttons(btnIndex + 1).state = CByte(IIf(Not Active, 2, 0))
    End Sub

    ''' <summary>
    ''' Resolution indices below 6 force zoom on unless forceZoom is True. In both branches, a
    ''' zoomed state shows as Buttons(92) = 2 and Buttons(91) = 0.
    ''' </summary>
    Public Sub SetScreenZoom(isZoom As Boolean, Optional forceZoom As Boolean = False)
        If Options.Resolution < 6 Then
            If forceZoom Then
                ' With forceZoom, isZoom decides GameZoom (2 or 1). The buttons below still show
                ' the zoomed state even when isZoom is False.
                GameZoom = CByte(IIf(isZoom, 2, 1))
                Options.Zoom = isZoom
            Else
                GameZoom = 2
                Options.Zoom = True
            End If

            Buttons(91).state = 0
            Buttons(92).state = 2
        Else
            GameZoom = CByte(IIf(isZoom, 2, 1))
            Options.Zoom = isZoom

            Buttons(91).state = CByte(IIf(Not isZoom, 2, 0))
            Buttons(92).state = CByte(IIf(isZoom, 2, 0))
        End If

        ' ScreenZoom depends only on the resolution index: 2 for index 0, 1 for every other index,
        ' whatever GameZoom is.
        If Options.Resolution = 0 Then
            ScreenZoom = 2
        Else
            ScreenZoom = 1
        End If

        ' Both flags are raised on every call, even when zoom and resolution did not change.
        DoTheResChange = True
        UpdateScreen = True
    End Sub

    ''' <summary>
    ''' Handle 1 passes the press to the window's mouse-down handler. Handle 2 with myButton 1
    ''' processes a release, and any other combination does nothing.
    ''' </summary>
    Public Sub Input_Options(myButton As Byte, Handle As Byte)
        With GUIWindow(UIEnum.OPTIONS)
            Select Case Handle
                Case 1
                    HandleMouseDownByWindow(UIEnum.OPTIONS)
                Case 2
                    If myButton = 1 Then
                        ' The close button is checked first; if it takes the click, no option is
                        ' changed and nothing is saved.
                        If Input_CloseButton(UIEnum.OPTIONS, True) Then Exit Sub

                        Dim saveChanges As Boolean
                        ' saveChanges is declared once and checked after every slot. As soon as it
                        ' is True, the options are saved and the remaining slots are skipped.
                        For slot = 1 To 50
                            ' The returned value is compared against global button indices. Select
                            ' Case runs only the first case that matches, so a slot lookup equal
                            ' to an earlier fixed number goes to the earlier case.
                            Select Case HandleMouseUpByWindow(UIEnum.OPTIONS, slot, saveChanges)
                                Case 9
                                    TurnSettings("Music", True)
                                Case 10
                                    TurnSettings("Music", False)
                                Case 11
                                    TurnSettings("Sound", True)
                                Case 12
                                    TurnSettings("Sound", False)
                                Case 13
                                    TurnSettings("Debug", True)
                                Case 14
                                    TurnSettings("Debug", False)
                                Case 15
                                    TurnSettings("FullScreen", True)
                                Case 16
                                    TurnSettings("FullScreen", False)
                                Case 69
                                    TurnSettings("VSync", True)
                                Case 70
                                    TurnSettings("VSync", False)
                                Case GUIWindow(UIEnum.OPTIONS).button(27)
                                    TurnSettings("WindowsCursor", True)
                                Case GUIWindow(UIEnum.OPTIONS).button(28)
                                    TurnSettings("WindowsCursor", False)
                                Case GUIWindow(UIEnum.OPTIONS).button(29)
                                    TurnSettings("ExpBarPercent", True)
                                Case GUIWindow(UIEnum.OPTIONS).button(30)
                                    TurnSettings("ExpBarPercent", False)
                                Case GUIWindow(UIEnum.OPTIONS).button(31)
                                    TurnSettings("BadWords", True)
                                Case GUIWindow(UIEnum.OPTIONS).button(32)
                                    TurnSettings("BadWords", False)
                                Case 83 'KEYBOARD
                                    CloseUI(UIEnum.OPTIONS)
                                    GUIAction(UIEnum.KEYBOARD)
                                Case 91 'Zoom
                                    SetScreenZoom(True)
                                Case 92 'No Zoom
                                    SetScreenZoom(False)
                                Case 71
                                    ' The sound volume moves one step at a time within 0 to 100,
                                    ' and each change is copied into Options.SVolume.
                                    If soundVolume - 1 >= 0 Then
                                        soundVolume -= 1
                                        Options.SVolume = soundVolume
                                    End If
                                Case 72
                                    If soundVolume + 1 <= 100 Then
                                        soundVolume += 1
                                        Options.SVolume = soundVolume
                                    End If
                                Case 93
                                    ' The music volume is kept within 0 to 100. When a player
                                    ' exists, it gets the value as a fraction, for example 75
                                    ' becomes 0.75; without one, only the option changes.
                                    If Not IsNothing(MusicPlayer) Then
                                        If Options.MVolume - 1 >= 0 Then Options.MVolume -= 1
                                        MusicPlayer.Volume = (Options.MVolume / 100)
                                    Else
                                        If Options.MVolume - 1 >= 0 Then Options.MVolume -= 1
                                    End If
                                Case 94
                                    If Not IsNothing(MusicPlayer) Then
                                        If Options.MVolume + 1 <= 100 Then Options.MVolume += 1
                                        MusicPlayer.Volume = (Options.MVolume / 100)
                                    Else
                                        If Options.MVolume + 1 <= 100 Then Options.MVolume += 1
                                    End If
                                Case 252 'JOYSTICK
                                    CloseUI(UIEnum.OPTIONS)
                                    GUIAction(UIEnum.JOYSTICK)
                                Case GUIWindow(UIEnum.OPTIONS).button(19)
                                    TurnSettings("BigEmoticon", True)
                                Case GUIWindow(UIEnum.OPTIONS).button(20)
                                    TurnSettings("BigEmoticon", False)
                                Case GUIWindow(UIEnum.OPTIONS).button(21)
                                    ' On this path the resolution index may rise to 8, while
                                    ' Options_MouseUp stops at 7 and the full-screen search covers
                                    ' 0 to 7.
                                    If Options.Resolution + 1 <= 8 Then
                                        Options.Resolution += 1
                                        SetScreenZoom(Options.Zoom)
                                    End If
                                Case GUIWindow(UIEnum.OPTIONS).button(22)
                                    If Options.Resolution > 0 Then
                                        Options.Resolution -= 1
                                        SetScreenZoom(Options.Zoom)
                                    End If
                                Case GUIWindow(UIEnum.OPTIONS).button(23)
                                    TurnSettings("PlayerName", True)
                                Case GUIWindow(UIEnum.OPTIONS).button(24)
                                    TurnSettings("PlayerName", False)
                                Case GUIWindow(UIEnum.OPTIONS).button(25)
                                    TurnSettings("Cooldown", True)
                                Case GUIWindow(UIEnum.OPTIONS).button(26)
                                    TurnSettings("Cooldown", False)
                                Case GUIWindow(UIEnum.OPTIONS).button(33)
                                    ' fpsLimit 0 applies a 30 fps limit and fpsLimit 1 applies 60,
                                    ' straight away and whatever the VSync setting. Only this
                                    ' input path handles these two buttons.
                                    Options.window.fpsLimit = 0
                                    GameWindow.SetFramerateLimit(30)

                                Case GUIWindow(UIEnum.OPTIONS).button(34)
                                    Options.window.fpsLimit = 1
                                    GameWindow.SetFramerateLimit(60)

                            End Select

                            If saveChanges Then
                                Save_Options()
                                Exit For
                            End If
                        Next
                    End If
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Options_MouseUp does its own hit test over all 50 slots. It runs the action of every slot
    ''' whose button contains the cursor, plays a click for each hit and then saves the options on
    ''' every call that gets past the close-button check.
    ''' </summary>
    Public Sub Options_MouseUp()
        If Input_CloseButton(UIEnum.OPTIONS, True) Then Exit Sub

        Dim i As Long
        With GUIWindow(UIEnum.OPTIONS)
            For i = 1 To 50
                ' Slots holding -1 are empty and skipped. So are buttons whose PicNum is above the
                ' highest loaded button graphic.
                If .button(i) > -1 AndAlso Buttons(.button(i)).PicNum <= GraphicFiles(MyTexture.Button).Max Then
                    Dim tempIndex = .button(i)

                    ' Button positions are stored relative to the window, so the window's screen
                    ' position is added before testing.
                    Dim X = getScreenPositionX(UIEnum.OPTIONS) + Buttons(tempIndex).X
                    Dim Y = getScreenPositionY(UIEnum.OPTIONS) + Buttons(tempIndex).Y

                    ' Both edges count as inside. For example, a button at X = 100 with width 20
                    ' takes GlobalX from 100 to 120 inclusive.
                    If GlobalX >= X And GlobalX <= X + Buttons(tempIndex).Width Then
                        If GlobalY >= Y And GlobalY <= Y + Buttons(tempIndex).Height Then
                            Select Case tempIndex
                                Case 9
                                    TurnSettings("Music", True)
                                Case 10
                                    TurnSettings("Music", False)
                                Case 11
                                    TurnSettings("Sound", True)
                                Case 12
                                    TurnSettings("Sound", False)
                                Case 13
                                    TurnSettings("Debug", True)
                                Case 14
                                    TurnSettings("Debug", False)
                                Case 15
                                    TurnSettings("FullScreen", True)
                                Case 16
                                    TurnSettings("FullScreen", False)
                                Case 69
                                    TurnSettings("VSync", True)
                                Case 70
                                    TurnSettings("VSync", False)
                                Case .button(27)
                                    TurnSettings("WindowsCursor", True)
                                Case .button(28)
                                    TurnSettings("WindowsCursor", False)
                                Case .button(29)
                                    TurnSettings("ExpBarPercent", True)
                                Case .button(30)
                                    TurnSettings("ExpBarPercent", False)
                                Case .button(31)
                                    TurnSettings("BadWords", True)
                                Case .button(32)
                                    TurnSettings("BadWords", False)
                                Case 83 'KEYBOARD
                                    CloseUI(UIEnum.OPTIONS)
                                    GUIAction(UIEnum.KEYBOARD)
                                Case 91 'Zoom
                                    SetScreenZoom(True)
                                Case 92 'No Zoom
                                    SetScreenZoom(False)
                                Case 71
                                    If soundVolume - 1 >= 0 Then
                                        soundVolume -= 1
                                        Options.SVolume = soundVolume
                                    End If
                                Case 72
                                    If soundVolume + 1 <= 100 Then
                                        soundVolume += 1
                                        Options.SVolume = soundVolume
                                    End If
                                Case 93
                                    If Not IsNothing(MusicPlayer) Then
                                        If Options.MVolume - 1 >= 0 Then Options.MVolume -= 1
                                        MusicPlayer.Volume = (Options.MVolume / 100)
                                    Else
                                        If Options.MVolume - 1 >= 0 Then Options.MVolume -= 1
                                    End If
                                Case 94
                                    If Not IsNothing(MusicPlayer) Then
                                        If Options.MVolume + 1 <= 100 Then Options.MVolume += 1
                                        MusicPlayer.Volume = (Options.MVolume / 100)
                                    Else
                                        If Options.MVolume + 1 <= 100 Then Options.MVolume += 1
                                    End If
                                Case 252 'JOYSTICK
                                    CloseUI(UIEnum.OPTIONS)
                                    GUIAction(UIEnum.JOYSTICK)
                                Case .button(19)
                                    TurnSettings("BigEmoticon", True)
                                Case .button(20)
                                    TurnSettings("BigEmoticon", False)
                                Case .button(21)
                                    ' Here the index stops at 7, the last entry the full-screen
                                    ' search looks at.
                                    If Options.Resolution + 1 <= 7 Then
                                        Options.Resolution += 1
                                        SetScreenZoom(Options.Zoom)
                                    End If
                                Case .button(22)
                                    If Options.Resolution > 0 Then
                                        Options.Resolution -= 1
                                        SetScreenZoom(Options.Zoom)
                                    End If
                                Case .button(23)
                                    TurnSettings("PlayerName", True)
                                Case .button(24)
                                    TurnSettings("PlayerName", False)
                                Case .button(25)
                                    TurnSettings("Cooldown", True)
                                Case .button(26)
                                    TurnSettings("Cooldown", False)
                            End Select

                            ' The click sound plays for any button hit inside the window,
                            ' including buttons that have no case above.
                            PlaySound("ui_3.wav")
                        End If
                    End If
                End If
            Next
        End With

        ' Saving happens even when the release hit no button.
        Save_Options()
    End Sub

End Module
