''' <summary>
''' Draws the key-setting window and resets the player's bindings held in the shared PlayerHotkeys
''' table. DrawUI_KeySetting renders the background, title and four text blocks at fixed offsets
''' from X and Y. On a left mouse-up, Input_KeySetting asks HandleMouseUpByWindow which window
''' button was hit. Either layout button rewrites the keyboard bindings through SetHotbarKeys, sends
''' them with Send_Hotkeys and then calls GUIAction for the window. SetJoystickKeys only fills
''' gamepad slots that are still empty, and SetHotbarKeys calls it only when isJoystick is True.
''' </summary>
Module modUI_KeySetting

    Public Sub DrawUI_KeySetting(ByVal X As Integer, Y As Integer, ByVal Size As Vector2)
        ' The background is drawn first, so the title and every text block drawn after it appear
        ' on top of it.
        RenderTexture(Tex_UI(GUIWindow(UIEnum.KEYSETTING).pic).graphic.texture, X, Y, 0, 0, Size.x, Size.y, Size.x, Size.y, dfColor, GameWindow)
        DrawUITitle(UIEnum.KEYSETTING, New Vector2(X, Y), Lang.Custom, , 4)

        ' Only this heading is centred, through AlignCenter around X + 172, and it uses its own
        ' colour; the other three texts start at X + 120 in dfColor.
        DrawFonte(GetText(572), ColorRGBA(90, 20, 77, 255), AlignCenter(GetText(572), X + 172, 3), Y + 46, , GameWindow, False, 3)
        DrawFonte(GetText(575), dfColor, X + 120, Y + 88, , GameWindow, False, 9, 17, 170)
        ' A one-pixel-high, 61-wide rule at Y + 105 sits 17 pixels below text 575 at Y + 88,
        ' separating it from text 573.
        RenderTexture(Tex_White, X + 117, Y + 105, 0, 0, 61, 1, 61, 1, ColorRGBA(54, 26, 22, 255), GameWindow)
        DrawFonte(GetText(573), dfColor, X + 120, Y + 114, , GameWindow, False, 9, 17, 165)

        DrawFonte(GetText(576), dfColor, X + 120, Y + 203, , GameWindow, False, 9, 17, 170)
        ' Same pattern for the second block: an 84-wide rule at Y + 220, 17 pixels below text 576
        ' at Y + 203.
        RenderTexture(Tex_White, X + 117, Y + 220, 0, 0, 84, 1, 84, 1, ColorRGBA(54, 26, 22, 255), GameWindow)
        DrawFonte(GetText(574), dfColor, X + 120, Y + 230, , GameWindow, False, 9, 17, 165)
    End Sub

    ''' <summary>
    ''' Fills only gamepad slots whose KeyCode is 0. Bindings the player already set are kept.
    ''' </summary>
    Public Sub SetJoystickKeys()
        ' Each slot is checked on its own line, so a partly filled gamepad table keeps its set
        ' slots and only the zero ones change.
        If PlayerHotkeys(E.Keys.JoystickRB).KeyCode = 0 Then PlayerHotkeys(E.Keys.JoystickRB).KeyCode = JoystickType.JoystickRB
        If PlayerHotkeys(E.Keys.JoystickB).KeyCode = 0 Then PlayerHotkeys(E.Keys.JoystickB).KeyCode = JoystickType.JoystickB
        If PlayerHotkeys(E.Keys.JoystickA).KeyCode = 0 Then PlayerHotkeys(E.Keys.JoystickA).KeyCode = JoystickType.JoystickA
        If PlayerHotkeys(E.Keys.JoystickX).KeyCode = 0 Then PlayerHotkeys(E.Keys.JoystickX).KeyCode = JoystickType.JoystickX

        If PlayerHotkeys(E.Keys.JoystickSelect).KeyCode = 0 Then PlayerHotkeys(E.Keys.JoystickSelect).KeyCode = JoystickType.Select
        If PlayerHotkeys(E.Keys.JoystickLB).KeyCode = 0 Then PlayerHotkeys(E.Keys.JoystickLB).KeyCode = JoystickType.JoystickLB
        If PlayerHotkeys(E.Keys.JoystickLT).KeyCode = 0 Then PlayerHotkeys(E.Keys.JoystickLT).KeyCode = JoystickType.JoystickLT
        If PlayerHotkeys(E.Keys.JoystickRT).KeyCode = 0 Then PlayerHotkeys(E.Keys.JoystickRT).KeyCode = JoystickType.JoystickRT

        If PlayerHotkeys(E.Keys.JoystickL3).KeyCode = 0 Then PlayerHotkeys(E.Keys.JoystickL3).KeyCode = JoystickType.L3
        If PlayerHotkeys(E.Keys.JoystickR3).KeyCode = 0 Then PlayerHotkeys(E.Keys.JoystickR3).KeyCode = JoystickType.R3

        If PlayerHotkeys(E.Keys.JoystickUp).KeyCode = 0 Then PlayerHotkeys(E.Keys.JoystickUp).KeyCode = JoystickType.JoystickUp
        If PlayerHotkeys(E.Keys.JoystickDown).KeyCode = 0 Then PlayerHotkeys(E.Keys.JoystickDown).KeyCode = JoystickType.JoystickDown
        If PlayerHotkeys(E.Keys.JoystickLeft).KeyCode = 0 Then PlayerHotkeys(E.Keys.JoystickLeft).KeyCode = JoystickType.JoystickLeft
        If PlayerHotkeys(E.Keys.JoystickRight).KeyCode = 0 Then PlayerHotkeys(E.Keys.JoystickRight).KeyCode = JoystickType.JoystickRight
    End Sub

    ''' <summary>
    ''' Overwrites every keyboard binding listed here. isDefault True gives the arrow-key layout.
    ''' False gives the other layout, where movement uses raw codes 87, 83, 65 and 68. The default
    ''' layout gives those same codes to toggleWater, toggleDarkness, toggleShadows and toggleFog,
    ''' and the alternate layout moves those toggles to 49..56.
    ''' </summary>
    Public Sub SetHotbarKeys(ByVal isDefault As Boolean, Optional ByVal isJoystick As Boolean = False)
        ' One counter serves all three loops below; each loop resets it to 1.
        Dim i As Integer
        ' IIf evaluates both branches and returns Object, which is converted to the KeyCode type
        ' on assignment. For example, isDefault False gives Up 87, Down 83, Left 65 and Right 68.
        PlayerHotkeys(E.Keys.Up).KeyCode = IIf(isDefault, System.Windows.Forms.Keys.Up, 87)
        PlayerHotkeys(E.Keys.Down).KeyCode = IIf(isDefault, System.Windows.Forms.Keys.Down, 83)
        PlayerHotkeys(E.Keys.Left).KeyCode = IIf(isDefault, System.Windows.Forms.Keys.Left, 65)
        PlayerHotkeys(E.Keys.Right).KeyCode = IIf(isDefault, System.Windows.Forms.Keys.Right, 68)
        PlayerHotkeys(E.Keys.Slot).KeyCode = System.Windows.Forms.Keys.ControlKey
        ' Target gets Tab here, and Screenshot also gets Tab below, in both layouts.
        PlayerHotkeys(E.Keys.Target).KeyCode = System.Windows.Forms.Keys.Tab
        PlayerHotkeys(E.Keys.PickUp).KeyCode = System.Windows.Forms.Keys.Space
        PlayerHotkeys(E.Keys.Run).KeyCode = System.Windows.Forms.Keys.ShiftKey

        PlayerHotkeys(E.Keys.Delete).KeyCode = System.Windows.Forms.Keys.Delete
        PlayerHotkeys(E.Keys.Pause).KeyCode = System.Windows.Forms.Keys.End
        PlayerHotkeys(E.Keys.Resume).KeyCode = System.Windows.Forms.Keys.Home
        ' CancelBuff is X in the default layout and R in the alternate one; the keys on the lines
        ' around it are the same in both layouts.
        PlayerHotkeys(E.Keys.CancelBuff).KeyCode = IIf(isDefault, System.Windows.Forms.Keys.X, System.Windows.Forms.Keys.R)
        PlayerHotkeys(E.Keys.Screenshot).KeyCode = System.Windows.Forms.Keys.Tab
        PlayerHotkeys(E.Keys.ShortcutsUI).KeyCode = System.Windows.Forms.Keys.F12

        If isDefault Then
            ' In the default layout each of these eight toggles gets its own fixed code, set slot
            ' by slot rather than in a loop.
            PlayerHotkeys(E.Keys.togglePacketLoss).KeyCode = 81
            PlayerHotkeys(E.Keys.toggleWater).KeyCode = 87
            PlayerHotkeys(E.Keys.toggleWeather).KeyCode = 69
            PlayerHotkeys(E.Keys.toggleUI).KeyCode = 82
            PlayerHotkeys(E.Keys.toggleShadows).KeyCode = 65
            PlayerHotkeys(E.Keys.toggleDarkness).KeyCode = 83
            PlayerHotkeys(E.Keys.toggleFog).KeyCode = 68
            PlayerHotkeys(E.Keys.toggleSFX).KeyCode = 70

            ' Indexing by offset assumes E.Keys has eight consecutive slots starting at
            ' togglePanorama. The loop below assumes the same from togglePacketLoss.
            For i = 1 To 8
                ' i = 1..8 gives codes 49..56.
                PlayerHotkeys(E.Keys.togglePanorama + (i - 1)).KeyCode = 48 + i
            Next
        Else
            ' The alternate layout fills eight slots in a row from togglePacketLoss with 49..56.
            ' For example, i = 3 writes code 51 to togglePacketLoss + 2.
            For i = 1 To 8
                PlayerHotkeys(E.Keys.togglePacketLoss + (i - 1)).KeyCode = 48 + i
            Next

            ' The panorama block then takes the range 112..119 instead of the 49..56 it gets in
            ' the default layout. For example, i = 1 writes 112 to togglePanorama.
            For i = 1 To 8
                ' i = 1..8 gives codes 112..119.
                PlayerHotkeys(E.Keys.togglePanorama + (i - 1)).KeyCode = 111 + i
            Next
        End If

        ' The panel keys from here to UI_Friends are the same in both layouts.
        PlayerHotkeys(E.Keys.UI_Inventory).KeyCode = 73
        PlayerHotkeys(E.Keys.UI_Skills).KeyCode = 75
        PlayerHotkeys(E.Keys.UI_Pets).KeyCode = 85
        PlayerHotkeys(E.Keys.UI_Guilds).KeyCode = 71
        PlayerHotkeys(E.Keys.UI_Stats).KeyCode = 80
        PlayerHotkeys(E.Keys.UI_Quests).KeyCode = 76
        PlayerHotkeys(E.Keys.UI_Options).KeyCode = 79
        PlayerHotkeys(E.Keys.UI_SocketMount).KeyCode = 66
        PlayerHotkeys(E.Keys.UI_Achievements).KeyCode = 89
        PlayerHotkeys(E.Keys.UI_Close).KeyCode = 86
        PlayerHotkeys(E.Keys.UI_Titles).KeyCode = 67
        PlayerHotkeys(E.Keys.UI_Guis).KeyCode = 78
        PlayerHotkeys(E.Keys.UI_Friends).KeyCode = 77
        ' Only FaceLeft depends on the layout: 90 by default, Keys.F in the alternate one. The
        ' three slots after it get T, H and J either way.
        PlayerHotkeys(E.Keys.FaceLeft).KeyCode = IIf(isDefault, 90, System.Windows.Forms.Keys.F)
        ' Assumes the three E.Keys slots after FaceLeft are contiguous with it.
        PlayerHotkeys(E.Keys.FaceLeft + 1).KeyCode = System.Windows.Forms.Keys.T
        PlayerHotkeys(E.Keys.FaceLeft + 2).KeyCode = System.Windows.Forms.Keys.H
        PlayerHotkeys(E.Keys.FaceLeft + 3).KeyCode = System.Windows.Forms.Keys.J

        ' Unlike the keyboard bindings above, joystick defaults never replace an existing binding.
        If isJoystick Then
            SetJoystickKeys()
        End If
    End Sub

    ''' <summary>
    ''' On mouse up, button(1) applies the alternate layout and button(2) the default one. Each then
    ''' calls Send_Hotkeys after SetHotbarKeys, so the new bindings are what gets sent.
    ''' </summary>
    Public Sub Input_KeySetting(ByVal myButton As Byte, ByVal Handle As Byte)
        ' Only MouseDown and MouseUp are handled; any other Handle value leaves the sub without
        ' doing anything.
        Select Case Handle
                '//////////////////////////////////////
            Case InputType.MouseDown
                ' On a 0 result the left and right branches do nothing and the sub returns at
                ' once; a nonzero result also falls through to the end.
                If HandleMouseDownByWindow(UIEnum.KEYSETTING) = 0 Then
                    Select Case myButton
                        Case MOUSE.Left
                            If Handle = InputType.MouseDown Then
                            End If
                        Case MOUSE.Right
                    End Select
                    Exit Sub
                End If
                '//////////////////////////////////////
            Case InputType.MouseUp
                ' Only the left button acts on release; the right-button branch is empty.
                If myButton = MOUSE.Left Then
                    Dim tempButton As Boolean
                    Dim ActionID As UShort

                    ' The loop counter is declared by the For statement itself. tempButton and
                    ' ActionID are declared before the loop, so they keep their values from one
                    ' iteration to the next.
                    For i = 1 To 50
                        ActionID = HandleMouseUpByWindow(UIEnum.KEYSETTING, i, tempButton)

                        ' The check runs on every iteration, so a match acts at that index. It
                        ' does not end the loop; only tempButton does.
                        If ActionID = GUIWindow(UIEnum.KEYSETTING).button(1) Then
                            ' isJoystick is left False, so neither button touches gamepad slots.
                            SetHotbarKeys(False)
                            Send_Hotkeys()
                            ' GUIAction runs after the bindings are sent, and it runs once per
                            ' matching iteration.
                            GUIAction(UIEnum.KEYSETTING)
                        ElseIf ActionID = GUIWindow(UIEnum.KEYSETTING).button(2) Then
                            SetHotbarKeys(True)
                            Send_Hotkeys()
                            GUIAction(UIEnum.KEYSETTING)
                        End If

                        ' Scans button indices 1..50 and stops early only when tempButton comes
                        ' back True.
                        If tempButton Then Exit For
                    Next
                ElseIf myButton = MOUSE.Right Then

                End If
        End Select
    End Sub

End Module
