' Shows the hotkey-binding window and lets the player rebind a hotkey slot by clicking it and then
' pressing a key. DrawUI_Keyboard looks up each slot's current key name through GetKeyName, which
' reads the NAMES section of KeyCode.ini, and draws that name over the slot's button.
' Input_KeyBoard turns a mouse-up on a button into a slot index and passes it to KeysGUIClick,
' which records the slot in TempKey and sets IsAdjustingKey. The next key press goes to
' KeysGUIPress, which checks the key against the INIT section, writes it into PlayerHotkeys and
' clears the shared state. Clicking any slot while a rebind is pending only cancels that rebind.
Imports SFML.Graphics
Imports SFML.Window

Module modUI_Keyboard

    ''' <summary>
    ''' Gives the display name of the key bound to one hotkey slot. The slot's numeric KeyCode is
    ''' the lookup key in the NAMES section of KeyCode.ini.
    ''' </summary>
    Public Function GetKeyName(keyNum As HotbarKeys)
        Dim path As String = String.Format("{0}{1}", GetAppPath(), "\data files\KeyCode.ini")

        ' Slots 0 to 63 are the range that KeysGUIPress scans. Any higher slot gets Nothing, and
        ' that value is then drawn as the label.
        If keyNum > 63 Then Return Nothing
        ' Str puts a leading space before a non-negative number, so the INI key has that space.
        ' Every lookup in this module builds its key with Str, so they all use the same form.
        Return ReadINI(path, "NAMES", Str(PlayerHotkeys(keyNum).KeyCode))

    End Function

    Public Sub DrawUI_Keyboard(X As Integer, Y As Integer, Size As Vector2)
        Dim i As Integer
        Dim path As String

        If MouseState2 = 0 Then
            i = 1
        Else
            i = 2
        End If

        Dim key As String
        Dim iX = 0
        Dim iY = 0

        Dim sY = 0

        Dim textColor = Color.Black

        ' render the window
        RenderTexture(Tex_UI(91).graphic.texture, X, Y, 0, 0, Size.X, Size.Y, Size.X, Size.Y, dfColor, GameWindow)
        DrawUITitle(UIEnum.KEYBOARD, New Vector2(X, Y), Lang.Custom)

        'Barras de Teclas:
        DrawFonte("! " & GetText(403), ColorRGBA(90, 20, 77), X + 27, Y + 41, 0, GameWindow, False, 3)

        ' The two bar rows share the base x iX and the top y sY. The second row is drawn 48 pixels
        ' below the first.
        path = String.Format("{0}{1}", GetAppPath(), "\data files\KeyCode.ini")
        iX = X + 24
        iY = Y + 40
        sY = Y + 132

        ' Each slot value v is drawn over Buttons(209 + (v - 8)), so slot 10 sits over button 211.
        ' Slots 8 to 23 are also the ones that window buttons 1 to 16 select in Input_KeyBoard.
        For x1 As HotbarKeys = HotbarKeys.Bar1 To 19
            key = GetKeyName(x1)
            DrawText(1, key, New Vector2(Buttons(209 + (x1 - 8)).X + FontAlignCenter(key, iX + 12, 12, 1) - 20, sY - 1), textColor, GameWindow, , , 12)
        Next

        ' Second bar row: the same button mapping as the first row, one row lower.
        For x2 As HotbarKeys = HotbarKeys.Bar13 To 23
            key = GetKeyName(x2)
            DrawText(1, key, New Vector2(Buttons(209 + (x2 - 8)).X + FontAlignCenter(key, iX + 12, 12, 1) - 20, sY + 48), textColor, GameWindow, , , 12)
        Next

        iX = X + 25 : iY = Y + 90
        sY = Y + 265

        ' Single keys in the row at Y + 265. Each label is centred on its own button's x plus 16,
        ' in window coordinates.
        iX += 8
        key = GetKeyName(HotbarKeys.Up)
        DrawText(1, key, New Vector2(FontAlignCenter(key, X + Buttons(434).X + 18, 12, 1), sY), textColor, GameWindow, , , 12)

        key = GetKeyName(HotbarKeys.Action)
        DrawText(1, key, New Vector2(FontAlignCenter(key, X + Buttons(226).X + 16, 12, 1), sY), textColor, GameWindow, , , 12)

        key = GetKeyName(HotbarKeys.ControlGet)
        DrawText(1, key, New Vector2(FontAlignCenter(key, X + Buttons(225).X + 16, 12, 1), sY), textColor, GameWindow, , , 12)

        key = GetKeyName(HotbarKeys.ControlHP)
        ' Here the 16-pixel offset is added after FontAlignCenter rather than inside it, and the
        ' next line does the same.
        DrawText(1, key, New Vector2(FontAlignCenter(key, X + Buttons(230).X, 12, 1) + 16, sY), textColor, GameWindow, , , 12)

        key = GetKeyName(HotbarKeys.ControlMP)
        DrawText(1, key, New Vector2(FontAlignCenter(key, X + Buttons(231).X, 12, 1) + 16, sY), textColor, GameWindow, , , 12)

        key = GetKeyName(HotbarKeys.Rotate)
        DrawText(1, key, New Vector2(FontAlignCenter(key, X + Buttons(302).X + 16, 12, 1), sY), textColor, GameWindow, , , 12)

        key = GetKeyName(HotbarKeys.Emoji)
        DrawText(1, key, New Vector2(FontAlignCenter(key, X + Buttons(303).X + 16, 12, 1), sY), textColor, GameWindow, , , 12)

        key = GetKeyName(HotbarKeys.Tab)
        DrawText(1, key, New Vector2(FontAlignCenter(key, X + Buttons(301).X + 16, 12, 1), sY), textColor, GameWindow, , , 12)

        key = GetKeyName(HotbarKeys.Screenshot)
        DrawText(1, key, New Vector2(FontAlignCenter(key, X + Buttons(353).X + 16, 12, 1), sY), textColor, GameWindow, , , 12)

        key = GetKeyName(HotbarKeys.Shift)
        DrawText(1, key, New Vector2(FontAlignCenter(key, X + Buttons(406).X + 16, 12, 1), sY), textColor, GameWindow, , , 12)

        iX = X + 25 : iY = Y + 138
        sY = Y + 180

        iX += 12
        ' The arrow keys are drawn at sY + 134, which is Y + 314. The iX steps have no effect on
        ' where they are drawn.
        key = GetKeyName(HotbarKeys.Left)
        DrawText(1, key, New Vector2(FontAlignCenter(key, X + Buttons(435).X + 16, 12, 1), sY + 134), textColor, GameWindow, , , 12)

        iX += 36
        key = GetKeyName(HotbarKeys.Down)
        DrawText(1, key, New Vector2(FontAlignCenter(key, X + Buttons(436).X + 16, 12, 1), sY + 134), textColor, GameWindow, , , 12)

        iX += 36
        key = GetKeyName(HotbarKeys.Right)
        DrawText(1, key, New Vector2(FontAlignCenter(key, X + Buttons(437).X + 16, 12, 1), sY + 134), textColor, GameWindow, , , 12)

        iX = X + 25 : iY = Y + 138
        sY = Y + 399

        ' Slots 28 to 36 map to buttons 292 to 300 (slot 30 uses button 294). They match window
        ' buttons 21 to 29 in Input_KeyBoard.
        For x2 As HotbarKeys = HotbarKeys.UI1 To 36
            key = GetKeyName(x2)
            DrawText(1, key, New Vector2(FontAlignCenter(key, X + Buttons(292 + (x2 - 28)).X, 12, 1) + 16, sY), textColor, GameWindow, , , 12)
        Next

        ' Slots 37 to 39 map to buttons 343 to 345 and are selected by window buttons 33 to 35.
        For x3 As HotbarKeys = HotbarKeys.UI10 To 39
            key = GetKeyName(x3)
            DrawText(1, key, New Vector2(FontAlignCenter(key, X + Buttons(343 + (x3 - 37)).X, 12, 1) + 16, sY), textColor, GameWindow, , , 12)
        Next

        iX = X + 25 : iY = Y + 138
        sY = Y + 448

        ' Slots 40 to 44 map to buttons 346 to 350, in the lower row at Y + 448.
        For x4 As HotbarKeys = HotbarKeys.UI13 To 44
            key = GetKeyName(x4)
            DrawText(1, key, New Vector2(FontAlignCenter(key, X + Buttons(346 + (x4 - 40)).X, 12, 1) + 16, sY), textColor, GameWindow, , , 12)
            ' The UI17 slot also gets a 15×15 icon picked by the player's class (Tex_Misc index 2
            ' plus class). The icon is drawn 10 pixels in from the button's corner.
            If x4 = HotbarKeys.UI17 Then
                RenderTexture(Tex_Misc(2 + Player(MyIndex).GetClass), X + Buttons(346 + (x4 - 40)).X + 10, Y + Buttons(343 + (x4 - 37)).Y + 10, 0, 0, 15, 15, 15, 15, dfColor, GameWindow)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Handle 1 goes to the window's mouse-down handler and does nothing more. Handle 2 runs the
    ''' mouse-up path, where a left-button release on a window button starts or cancels a rebind.
    ''' </summary>
    Public Sub Input_KeyBoard(myButton As Byte, Handle As Byte)
        Dim Dummy As Boolean
        Select Case Handle
            Case 1
                If Not HandleMouseDownByWindow(UIEnum.KEYBOARD, 50) Then
                    Select Case myButton
                        Case 1

                        Case Else

                    End Select
                End If
            Case 2
                ' A click on the close button takes priority, and no slot is processed for it.
                If Input_CloseButton(UIEnum.KEYBOARD, True) = True Then Exit Sub
                If myButton = 1 Then
                    ' Scans buttons 1 to 50. Select Case takes the first case that matches the
                    ' value returned for button i, and the slot index is then worked out from i.
                    For i = 1 To 50
                        Select Case HandleMouseUpByWindow(UIEnum.KEYBOARD, i, Dummy)
                            ' Buttons 1 to 16 give slots 8 to 23 (7 + i), so button 1 gives slot
                            ' 8.
                            Case GUIWindow(UIEnum.KEYBOARD).button(1) To GUIWindow(UIEnum.KEYBOARD).button(16)
                                KeysGUIClick(7 + i)
                            Case GUIWindow(UIEnum.KEYBOARD).button(17)
                                KeysGUIClick(6)
                            Case GUIWindow(UIEnum.KEYBOARD).button(18)
                                KeysGUIClick(4)
                            Case GUIWindow(UIEnum.KEYBOARD).button(19)
                                KeysGUIClick(24)
                            Case GUIWindow(UIEnum.KEYBOARD).button(20)
                                KeysGUIClick(25)
                            ' Buttons 21 to 29 give slots 28 to 36 (28 + (i - 21)), so button 25
                            ' gives slot 32.
                            Case GUIWindow(UIEnum.KEYBOARD).button(21) To GUIWindow(UIEnum.KEYBOARD).button(29)
                                KeysGUIClick(28 + (i - 21))
                            Case GUIWindow(UIEnum.KEYBOARD).button(30)
                                KeysGUIClick(62)
                            Case GUIWindow(UIEnum.KEYBOARD).button(31)
                                KeysGUIClick(26)
                            Case GUIWindow(UIEnum.KEYBOARD).button(32)
                                KeysGUIClick(27)
                            Case GUIWindow(UIEnum.KEYBOARD).button(43)
                                KeysGUIClick(63)
                            ' Buttons 33 to 40 give slots 37 to 44 (37 + (i - 33)). This is the
                            ' same range the UI10 and UI13 draw loops cover.
                            Case GUIWindow(UIEnum.KEYBOARD).button(33) To GUIWindow(UIEnum.KEYBOARD).button(40)
                                KeysGUIClick(37 + (i - 33))
                            ' The close action clears any pending rebind before closing this
                            ' window, so no later key press is taken as a binding.
                            Case GUIWindow(UIEnum.KEYBOARD).button(42)
                                IsAdjustingKey = False
                                TempKey = 0
                                CloseUI(UIEnum.KEYBOARD)
                                GUIAction(UIEnum.KEYSETTING, False)
                            Case GUIWindow(UIEnum.KEYBOARD).button(44)
                                KeysGUIClick(7)
                            ' Buttons 45 to 48 do not map to slots in order: 45 gives slot 0, 46
                            ' gives 2, 47 gives 1 and 48 gives 3.
                            Case GUIWindow(UIEnum.KEYBOARD).button(45) To GUIWindow(UIEnum.KEYBOARD).button(48)
                                Select Case i
                                    Case 45
                                        KeysGUIClick(0) 'Quest
                                    Case 46
                                        KeysGUIClick(2) 'Locate
                                    Case 47
                                        KeysGUIClick(1) 'AutoSearch
                                    Case 48
                                        KeysGUIClick(3) 'Stop Target
                                End Select
                        End Select
                        ' Dummy is never set in this method, so only the mouse-up call can change
                        ' it. Once it is True, the remaining buttons are not checked.
                        If Dummy = True Then Exit For
                    Next
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Starts a rebind of hotkey slot Index, or cancels a rebind that is already pending. Callers
    ''' pass the slot index, which goes into TempKey and is read later by KeysGUIPress.
    ''' </summary>
    Public Sub KeysGUIClick(Index As Integer, Optional joystickBool As Boolean = False)

        ' A second click while either kind of rebind is pending only cancels it: both flags and
        ' TempKey are cleared, and the clicked slot is not selected.
        If IsAdjustingKey = True Or IsAdjustingJoystick = True Then
            If joystickBool = True Then
                IsAdjustingJoystick = False
            End If
            IsAdjustingJoystick = False
            IsAdjustingKey = False
            TempKey = 0
            Exit Sub
        End If
        ' TempKey takes the value through CByte, so anything outside 0 to 255 would overflow. Such
        ' values are dropped here.
        If Index < 0 Or Index > 255 Then
            Exit Sub
        End If

        ' A joystick rebind starts only when the joystick option is active. Otherwise no flag
        ' changes.
        If joystickBool = True Then
            If Not Options.MyJoystick.Active Then
                Exit Sub
            End If
        End If

        ' TempKey 0 is a real slot (the button-45 slot) and is also the value used on reset, so
        ' IsAdjustingKey is what marks a pending rebind.
        IsAdjustingJoystick = joystickBool
        IsAdjustingKey = True
        TempKey = CByte(Index)
    End Sub

    ''' <summary>
    ''' Finishes a pending keyboard rebind with the pressed key code. If no keyboard rebind is
    ''' pending it does nothing, and any exception is passed to GetExceptionInfo.
    ''' </summary>
    Public Sub KeysGUIPress(ByVal keyCode As Integer)
        Dim i As Integer
        Dim tmp As Integer
        Dim exists As Boolean
        Dim e As Byte

        Try

            ' A pending joystick rebind ignores keyboard input and stays pending.
            If IsAdjustingJoystick = True Then
                Exit Sub
            End If


            If IsAdjustingKey = True Then

                ' A key can be bound only when its INIT entry in KeyCode.ini reads as 1. A
                ' rejected key logs an error and leaves the rebind pending, so the player can try
                ' another key.
                If Val(ReadINI(String.Format("{0}\data files\KeyCode.ini", GetAppPath()), "INIT", Str(keyCode))) <> 1 Then
                    CheckLogMsg(GetText(45), getColor.Red)
                    Exit Sub
                End If

                'Special Keys And Standard Machine Keys
                Select Case keyCode
                    ' Enter and Alt are always refused, with the same message.
                    Case Keys.Enter, Keys.Alt
                        CheckLogMsg(GetText(45), getColor.Red)
                        Exit Sub
                End Select

                ' Finds a slot that already uses this key. If several slots use it, the highest
                ' index is kept in e.
                exists = False
                For i = 0 To 63
                    If PlayerHotkeys(i).KeyCode = keyCode Then
                        exists = True
                        e = i
                    End If
                Next i

                ' Guards the PlayerHotkeys index before TempKey is used.
                If TempKey > UBound(PlayerHotkeys) Then Exit Sub

                ' The target slot's old code is saved so the log message can name both the old key
                ' and the new one.
                tmp = PlayerHotkeys(TempKey).KeyCode

                ' When slot e already holds the key, e is first assigned the target's entry, and
                ' then the target's KeyCode is overwritten. If e is the target slot itself, the
                ' net result is the same code as before.
                If exists = True Then
                    PlayerHotkeys(e) = PlayerHotkeys(TempKey)
                    PlayerHotkeys(TempKey).KeyCode = keyCode
                Else
                    PlayerHotkeys(TempKey).KeyCode = keyCode
                End If

                ' Text 44 is filled with the old key name and then the new key name.
                CreateLogMsg(GetText(44, {
                                     ReadINI(String.Format("{0}{1}", GetAppPath(), "\data files\KeyCode.ini"), "NAMES", Str(tmp)),
                                     ReadINI(String.Format("{0}{1}", GetAppPath(), "\data files\KeyCode.ini"), "NAMES", Str(PlayerHotkeys(TempKey).KeyCode))}), dfColor)

                ' Clearing both fields ends the rebind, so later key presses are handled normally.
                TempKey = 0
                IsAdjustingKey = False
            End If

        Catch ex As Exception
            GetExceptionInfo(ex, False)
        End Try
    End Sub

End Module
