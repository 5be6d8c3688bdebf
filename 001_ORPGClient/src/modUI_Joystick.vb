''' <summary>
''' Draws the joystick settings window, turns mouse clicks on it into controller selection, enable
''' toggling and key rebinding, and turns keyboard or polled controller input into player actions.
''' HandleJoystickDown polls the connected controller and passes every button's current state to
''' KeyAction. KeyAction uses JoystickButton to detect press and release edges, then translates the
''' joystick key through PlayerHotkeys to a game action. DrawUI_Joystick and Input_Joystick share a
''' 26-cell, 10-column grid at a 38-pixel pitch: one draws it and the other hit-tests it, so a
''' layout change must be made in both. A pressed cell goes to KeysGUIPress2, which assigns it to
''' the hotkey slot in TempKey while a rebind is in progress. Options.MyJoystick.Active gates
''' polling and the controller arrows, and Save_Options runs after the toggle, after an automatic
''' disable and after each rebind.
''' </summary>
Module modUI_Joystick

    ''' <summary>
    ''' Last reported down state of each joystick key, indexed by its HotbarKeys value (0 to 63).
    ''' KeyAction compares against it to tell a fresh press or release from a held button.
    ''' </summary>
    Public JoystickButton(63) As Boolean

    ''' <summary>
    ''' TrySearchJoystick counts consecutive polls that found no connected controller, and
    ''' HandleJoystickDown turns joystick support off once it reaches 3. JoystickPad gates
    ''' KeyAction's handling of joystick direction releases, which clears it.
    ''' </summary>
    Public TrySearchJoystick As Byte, JoystickPad As Boolean

    Public Sub DrawUI_Joystick(X As Integer, Y As Integer, Size As Vector2)

        Dim w As Integer = Size.x
        Dim h As Integer = Size.y

        ' GUI
        RenderTexture(Tex_UI(GUIWindow(UIEnum.JOYSTICK).pic).graphic.texture, X, Y, 0, 0, w, h, w, h, dfColor, GameWindow)

        DrawUITitle(UIEnum.JOYSTICK, New Vector2(X, Y), Lang.Custom, Nothing, 4)

        ' The label is drawn to the right of button 268's position, and the check mark below is
        ' drawn on that same spot only while joystick support is enabled.
        DrawFonte(GetText(619), dfColor, X + Buttons(268).X + 23, Y + Buttons(268).Y - 2)

        If Options.MyJoystick.Active Then
            RenderTexture(Tex_UI(12).graphic.texture, X + Buttons(268).X - 1, Y + Buttons(268).Y - 1, 0, 0, 16, 16, 16, 16, dfColor, GameWindow)

        End If

        ' The device name and its picture appear only when a controller is connected (IDJoystick
        ' above -1) and support is enabled; otherwise fallback text and picture row 0 are shown.
        Select Case JOYSTICK.IDJoystick > -1 And Options.MyJoystick.Active
            Case True
                DrawText(1, RTrim(JOYSTICK.Name), New Vector2(FontAlignCenter(RTrim(JOYSTICK.Name), X + 205, 13, 1), Y + 44), ColorRGBA(0, 0, 0, 255), GameWindow, 0, 0, 13)

                Dim Conj As Byte

                ' Picks the row of the controller picture sheet (64 pixels per row). Names
                ' containing "xbox" give 2, "ps4" or "ps3" give 1, and anything else gives 3; the
                ' name is lower-cased first, so a name with "PS4" gives source Y 64.
                If InStr(JOYSTICK.Name.ToLower, "xbox") > 0 Then Conj = 2 Else If InStr(JOYSTICK.Name.ToLower, "ps4") > 0 Or InStr(JOYSTICK.Name.ToLower, "ps3") Then Conj = 1 Else Conj = 3

                RenderTexture(Tex_UI(123).graphic.texture, X + 158, Y + 58, 0, 64 * Conj, 95, 64, 95, 64, dfColor, GameWindow)

            Case False
                DrawText(1, GetText(620), New Vector2(FontAlignCenter(GetText(620), X + 205, 13, 1), Y + 44), ColorRGBA(0, 0, 0, 255), GameWindow, 0, 0, 13)
                RenderTexture(Tex_UI(123).graphic.texture, X + 158, Y + 58, 0, 0, 95, 64, 95, 64, dfColor, GameWindow)

        End Select

        DrawFonte(GetText(621), ColorRGBA(90, 20, 77, 255), X + 24, Y + 328, 0, GameWindow, , 3, 11, 340)

        Dim lineY As Integer, virtualX As Integer

        ' Draws 26 cells, 10 per row, at a 38-pixel pitch (a 34-pixel icon plus a 4-pixel gap).
        ' For example, i = 11 gives row 1, column 0, so that cell sits at X + 17, Y + 398.
        For i = 1 To 26

            lineY = Y + 360 + 38 * ((i - 1) \ 10)
            virtualX = X + 17 + 38 * ((i - 1) Mod 10)


            ' Cell index i - 1 is passed as a HotbarKeys value, and its icon number picks a
            ' 34-pixel column of the sheet.
            RenderTexture(Tex_Misc(38), virtualX, lineY, 34 * (GetJoystickIcon(i - 1)), 0, 34, 34, 34, 34, dfColor, GameWindow)

            If Not IsAdjustingJoystick Then

                ' A half-transparent black overlay dims the grid whenever no joystick rebind is in
                ' progress.
                RenderTexture(Tex_Misc(38), virtualX, lineY, 0, 0, 34, 34, 34, 34, ColorRGBA(0, 0, 0, 125), GameWindow)

            End If
        Next

    End Sub

#Region "Functions"

    ''' <summary>
    ''' Maps a HotbarKeys value to a column of the joystick icon sheet. Hotbar1 to Hotbar16 use Keys
    ''' - 7, the same offset KeyAction subtracts before SendHotBarKeyDown. ControlMap and unlisted
    ''' values return 0, which Input_Joystick treats as a cell that cannot be chosen.
    ''' </summary>
    Public Function GetJoystickIcon(Keys As HotbarKeys)
        Select Case Keys
            Case HotbarKeys.Up
                Return 14
            Case HotbarKeys.Down
                Return 18
            Case HotbarKeys.Left
                Return 17
            Case HotbarKeys.Right
                Return 19
            Case HotbarKeys.Action
                Return 20
            Case HotbarKeys.ControlMap
                Return 0
            Case HotbarKeys.ControlGet
                Return 16
            Case HotbarKeys.Hotbar1 To HotbarKeys.Hotbar16
                Return Keys - 7
            Case HotbarKeys.ControlHP
                Return 13
            Case HotbarKeys.ControlMP
                Return 15
            Case Else
                Return 0
        End Select

    End Function
#End Region
#Region "Input"
    ''' <summary>
    ''' Handle 1 is the press path (HandleMouseDownByWindow) and Handle 2 the release path
    ''' (HandleMouseUpByWindow); only myButton 1 has any behaviour in either path.
    ''' </summary>
    Public Sub Input_Joystick(myButton As Byte, Handle As Byte)
        Select Case Handle

            Case 1
                Dim buttonIndex As UShort
                ' Grid cells are checked only when the press did not land on one of the window's
                ' first 50 buttons.
                If Not HandleMouseDownByWindow(UIEnum.JOYSTICK, 50, buttonIndex) Then
                    Select Case myButton
                        Case 1
                            If Handle = 1 Then

                                Dim lineY As Integer, virtualX As Integer

                                For i = 1 To 26

                                    ' Uses the same grid as DrawUI_Joystick, but in screen
                                    ' coordinates, with every offset and the 38-pixel pitch
                                    ' multiplied by ScreenZoom. At zoom 2, cell 11 starts 796
                                    ' pixels below and 34 pixels right of the window origin.
                                    lineY = GetUIPos(UIEnum.JOYSTICK).y + (360) * ScreenZoom + (4 * ScreenZoom + 34 * ScreenZoom) * ((i - 1) \ 10)
                                    virtualX = GetUIPos(UIEnum.JOYSTICK).x + (17) * ScreenZoom + (4 * ScreenZoom + 34 * ScreenZoom) * ((i - 1) Mod 10)

                                    If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(virtualX, lineY), New Vector2(34 * ScreenZoom, 34 * ScreenZoom)) Then

                                        ' Only the first cell under the cursor is used, and a cell
                                        ' whose icon is 0 is skipped, so only action cells reach
                                        ' KeysGUIPress2.
                                        If GetJoystickIcon(i - 1) > 0 Then
                                            KeysGUIPress2(i - 1)
                                        End If

                                        Exit For
                                    End If

                                Next

                            End If

                        Case 2

                    End Select
                End If

            Case 2


                ' A click on the close button ends all release handling for this event.
                If Input_CloseButton(UIEnum.JOYSTICK, True) Then Return
                Select Case myButton
                    Case 1

                        ' Tests each of the first 50 window buttons; HandleMouseUpByWindow's
                        ' result is matched against the window's button table.
                        For I = 1 To 50

                            Dim isDoubleClick As Boolean

                            Select Case HandleMouseUpByWindow(UIEnum.JOYSTICK, I, isDoubleClick)
                                ' Buttons 1 to 14 forward hotkey slots 48 to 61 to KeysGUIClick,
                                ' the same range KeysGUIPress2 scans for conflicts. Buttons 13 and
                                ' 14 map to 52 and 53, so the slot numbers are not in button
                                ' order.
                                Case GUIWindow(UIEnum.JOYSTICK).button(1)
                                    KeysGUIClick(48, True)
                                Case GUIWindow(UIEnum.JOYSTICK).button(2)
                                    KeysGUIClick(49, True)
                                Case GUIWindow(UIEnum.JOYSTICK).button(3)
                                    KeysGUIClick(50, True)
                                Case GUIWindow(UIEnum.JOYSTICK).button(4)
                                    KeysGUIClick(51, True)
                                Case GUIWindow(UIEnum.JOYSTICK).button(5)
                                    KeysGUIClick(54, True)
                                Case GUIWindow(UIEnum.JOYSTICK).button(6)
                                    KeysGUIClick(55, True)
                                Case GUIWindow(UIEnum.JOYSTICK).button(7)
                                    KeysGUIClick(56, True)
                                Case GUIWindow(UIEnum.JOYSTICK).button(8)
                                    KeysGUIClick(57, True)
                                Case GUIWindow(UIEnum.JOYSTICK).button(9)
                                    KeysGUIClick(58, True)
                                Case GUIWindow(UIEnum.JOYSTICK).button(10)
                                    KeysGUIClick(59, True)
                                Case GUIWindow(UIEnum.JOYSTICK).button(11)
                                    KeysGUIClick(60, True)
                                Case GUIWindow(UIEnum.JOYSTICK).button(12)
                                    KeysGUIClick(61, True)
                                Case GUIWindow(UIEnum.JOYSTICK).button(13)
                                    KeysGUIClick(52, True)
                                Case GUIWindow(UIEnum.JOYSTICK).button(14)
                                    KeysGUIClick(53, True)
                                Case GUIWindow(UIEnum.JOYSTICK).button(15)

                                    ' Return leaves Input_Joystick entirely, so the rest of the
                                    ' button scan is skipped while support is disabled.
                                    If Not Options.MyJoystick.Active Then Return

                                    ' Previous controller: steps IDJoystick down by one, or wraps
                                    ' to the last list entry. When the id already equals Count - 1
                                    ' (a single controller, or -1 with an empty list), nothing is
                                    ' reconnected.
                                    If JOYSTICK.IDJoystick >= 1 Then
                                        JOYSTICK.ConnectJoystick(frmMainGame, JOYSTICK.IDJoystick - 1)
                                    Else
                                        If JOYSTICK.IDJoystick = JOYSTICK.GameControllerList.Count - 1 Then Return
                                        JOYSTICK.ConnectJoystick(frmMainGame, JOYSTICK.GameControllerList.Count - 1)
                                    End If

                                Case GUIWindow(UIEnum.JOYSTICK).button(16)

                                    If Not Options.MyJoystick.Active Then Return


                                    ' Next controller: steps up by one, or wraps to entry 0 unless
                                    ' the id is already 0. For example, with three controllers and
                                    ' id 2, the next click connects id 0.
                                    If JOYSTICK.IDJoystick < JOYSTICK.GameControllerList.Count - 1 Then
                                        JOYSTICK.ConnectJoystick(frmMainGame, JOYSTICK.IDJoystick + 1)
                                    Else
                                        If JOYSTICK.IDJoystick = 0 Then Return
                                        JOYSTICK.ConnectJoystick(frmMainGame, 0)
                                    End If

                                Case GUIWindow(UIEnum.JOYSTICK).button(17)

                                    ' Toggles support. Turning it on rescans controllers (if the
                                    ' joystick object exists) and reapplies the joystick key
                                    ' bindings, and the setting is saved either way.
                                    Options.MyJoystick.Active = Not Options.MyJoystick.Active

                                    If Options.MyJoystick.Active Then
                                        If Not IsNothing(JOYSTICK) Then JOYSTICK.GetJoystickList(frmMainGame)
                                        Call modUI_KeySetting.SetJoystickKeys()
                                    End If

                                    Save_Options()

                            End Select

                            ' A double click stops the scan of the remaining buttons.
                            If isDoubleClick Then Exit For

                        Next

                    Case 2

                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Steps the ByRef Value by one inside Minimum..Maximum. At a bound it wraps to the other end
    ''' when startAgain is True and otherwise stays put. For example, Value 4 with Maximum 4 and
    ''' Increase becomes 1 when wrapping and stays 4 without it.
    ''' </summary>
    Public Sub Input_ScrollBar(Increase As Boolean, ByRef Value As Integer, Minimum As Byte, Maximum As Integer, Optional startAgain As Boolean = True)

        Select Case True
            Case Increase = True
                If Value < Maximum Then Value = Value + 1 Else If startAgain Then Value = Minimum
            Case Increase = False
                If Value > Minimum Then Value = Value - 1 Else If startAgain Then Value = Maximum
        End Select

    End Sub

    ''' <summary>
    ''' Carries out the game action for one key event. Keyboard callers pass the action key
    ''' directly, while joystick callers pass a joystick key with joystickBool set. handleDown True
    ''' runs the press actions and False the release actions.
    ''' </summary>
    Public Sub KeyAction(Key As HotbarKeys, Optional joystickBool As Boolean = False, Optional handleDown As Boolean = True)

        Try
            Dim myVector As New Vector2(GetPlayerX(MyIndex), GetPlayerY(MyIndex))
            Dim MovementStarted As Boolean, MovementEnded As Boolean

            If joystickBool Then

                ' Detects edges against the stored state. MovementStarted is set only on the call
                ' where a button goes from up to down, and MovementEnded only where it goes from
                ' down to up; a held button sets neither, because HandleJoystickDown reports every
                ' button on every poll.
                If Not JoystickButton(Key) And handleDown Then
                    MovementStarted = True
                End If
                If JoystickButton(Key) And Not handleDown Then MovementEnded = True

                JoystickButton(Key) = handleDown

                ' From here on Key holds the mapped action, so both Select blocks below see
                ' actions, not joystick keys.
                Key = PlayerHotkeys(Key).KeyCode

            End If

            If handleDown Then

                ' Direction keys act on every call, including each poll while a joystick direction
                ' is held. Hotbar, ControlGet and demo-selection steps act for joystick input only
                ' on the press edge, while keyboard input always passes that test.
                Select Case Key
                    Case HotbarKeys.Up

                        ' When inString() is True, direction handling is blocked. Otherwise the
                        ' cash shop preview direction comes first, then drilling, then normal
                        ' movement.
                        If Not inString() Then
                            If InCashShop Then
                                CashShopPlayerDir = 0
                            ElseIf getDrillOn Then
                                ' With the drill on, digging is tried only when myVector differs
                                ' from the player's own tile after SetRealDirection.
                                SetRealDirection(0, myVector.x, myVector.y)
                                If myVector.x <> GetPlayerX(MyIndex) Or myVector.y <> GetPlayerY(MyIndex) Then TryDig(myVector)
                            Else
                                MoveToDir(0, joystickBool)
                            End If
                            ' In demo mode, player 1 cycles the class choice 1 to 4 with
                            ' wrap-around: Up steps back and Down steps forward, so Up on class 1
                            ' gives 4.
                            If ServerOption.Demo Then
                                If joystickBool And MovementStarted Or Not joystickBool Then
                                    If MyIndex = 1 Then
                                        If Not DemoQuest.POneSelected Then Input_ScrollBar(False, DemoQuest.POneClass, 1, 4)
                                    End If
                                End If
                            End If
                        End If

                    Case HotbarKeys.Down

                        If Not inString() Then

                            If InCashShop Then
                                CashShopPlayerDir = 1
                            ElseIf getDrillOn Then
                                SetRealDirection(1, myVector.x, myVector.y)
                                If myVector.x <> GetPlayerX(MyIndex) Or myVector.y <> GetPlayerY(MyIndex) Then TryDig(myVector)
                            Else
                                MoveToDir(1, joystickBool)
                            End If
                            If ServerOption.Demo Then
                                If joystickBool And MovementStarted Or Not joystickBool Then
                                    If MyIndex = 1 Then
                                        If Not DemoQuest.POneSelected Then Input_ScrollBar(True, DemoQuest.POneClass, 1, 4)
                                    End If
                                End If
                            End If

                        End If

                    Case HotbarKeys.Left

                        If Not inString() Then
                            If InCashShop Then
                                CashShopPlayerDir = 2
                            ElseIf getDrillOn Then
                                SetRealDirection(2, myVector.x, myVector.y)
                                If myVector.x <> GetPlayerX(MyIndex) Or myVector.y <> GetPlayerY(MyIndex) Then TryDig(myVector)
                            Else
                                MoveToDir(2, joystickBool)
                            End If
                            ' While a choice list is open, Left and Right move ChoiceKeySelect
                            ' between 1 and the last index without wrapping.
                            If Not IsNothing(Choice.ChoiceArray) Then Input_ScrollBar(False, ChoiceKeySelect, 1, UBound(Choice.ChoiceArray), False)

                        End If
                    Case HotbarKeys.Right


                        If Not inString() Then
                            If InCashShop Then
                                CashShopPlayerDir = 3
                            ElseIf getDrillOn Then
                                SetRealDirection(3, myVector.x, myVector.y)
                                If myVector.x <> GetPlayerX(MyIndex) Or myVector.y <> GetPlayerY(MyIndex) Then TryDig(myVector)
                            Else
                                MoveToDir(3, joystickBool)
                            End If
                            If Not IsNothing(Choice.ChoiceArray) Then Input_ScrollBar(True, ChoiceKeySelect, 1, UBound(Choice.ChoiceArray), False)
                        End If

                    Case HotbarKeys.Hotbar1 To HotbarKeys.Hotbar16

                        If joystickBool And MovementStarted Or Not joystickBool Then
                            ' Subtracting 7 turns Hotbar1..Hotbar16 into the slot number, matching
                            ' GetJoystickIcon.
                            SendHotBarKeyDown(Key - 7)
                        End If

                    Case HotbarKeys.Action

                        If Not inString() Then

                            If ServerOption.Demo Then
                                ' While the demo class stage is active, Action only toggles player
                                ' 1's selection and returns before any spell is used.
                                If DemoQuest.stageClass Then
                                    If joystickBool And MovementStarted Or Not joystickBool Then
                                        If MyIndex = 1 Then
                                            DemoQuest.POneSelected = Not DemoQuest.POneSelected
                                        End If
                                    End If
                                    Exit Sub
                                End If
                            End If
                            If Not IsPlayerBusy(True) Or FishingActive Then

                                ' Casts the first of the 43 spell slots (0 to 42) whose spell has
                                ' ClassBasic set. This is allowed when the player is not busy, or
                                ' is fishing.
                                For i As Integer = 0 To 42
                                    If Spell(PlayerSpells(i).Spell).ClassBasic Then
                                        UseSpell(PlayerSpells(i).Spell, i)
                                        Exit For
                                    End If
                                Next
                            End If

                        End If

                    Case HotbarKeys.ControlHP, HotbarKeys.ControlMP

                        ' Key - 23 selects the consumable for ControlHP or ControlMP. There is no
                        ' press-edge check here, so a held joystick button triggers it on every
                        ' poll.
                        If Not inString() Then UseConsumable(Key - 23)

                    Case HotbarKeys.ControlGet

                        If joystickBool And MovementStarted Or Not joystickBool Then
                            If Not inString() Then
                                If CanInteract() Then

                                    ' A valid highlighted choice (1 to the last index) is sent,
                                    ' and the call returns before any drill or pickup step.
                                    If Not IsNothing(Choice.ChoiceArray) Then
                                        If ChoiceKeySelect > 0 And ChoiceKeySelect <= UBound(Choice.ChoiceArray) Then
                                            Choice.myChoice = ChoiceKeySelect
                                            Send_Choice()
                                            Exit Sub
                                        End If
                                    End If

                                    ' In drill mode, the drill timer is set to 1 only when there
                                    ' is depth to dig. Otherwise the rod flag is set and a map
                                    ' item pickup is tried; only if that returns False is an
                                    ' interaction checked at the player's X, Y and GetPosition().
                                    If Player(MyIndex).DrillMod.Active Then
                                        If drillDepth > 0 Then
                                            Timer(tmr.Drill) = 1
                                        End If
                                    Else
                                        FishingRod = True

                                        If (CheckMapGetItem(False)) Then Exit Sub
                                        CheckInteraction(Player(MyIndex).GetX(), Player(MyIndex).GetY(), Player(MyIndex).GetPosition())
                                    End If

                                End If
                            End If
                        End If
                End Select
            Else

                Select Case Key

                    Case HotbarKeys.Up
                        ' Release acts only when JoystickPad is set and this is a real down-to-up
                        ' edge. It clears the direction flag, and also the opposite flag while the
                        ' confused buff is on, then clears JoystickPad so later releases do
                        ' nothing until it is set again.
                        If JoystickPad And MovementEnded Then


                            If DirUp Then DirUp = False
                            If CPlayer.buffs.confused And DirDown Then DirDown = False


                            JoystickPad = False
                        End If
                    Case HotbarKeys.Down

                        If JoystickPad And MovementEnded Then
                            If DirDown Then DirDown = False
                            If CPlayer.buffs.confused And DirUp Then DirUp = False
                            JoystickPad = False
                        End If

                    Case HotbarKeys.Left

                        If JoystickPad And MovementEnded Then
                            If DirLeft Then DirLeft = False
                            If CPlayer.buffs.confused And DirRight Then DirRight = False
                            JoystickPad = False
                        End If

                    Case HotbarKeys.Right

                        If JoystickPad And MovementEnded Then
                            If DirRight Then DirRight = False
                            If CPlayer.buffs.confused And DirLeft Then DirLeft = False
                            JoystickPad = False
                        End If
                End Select
            End If

        Catch ex As Exception
            ' Any exception is logged and the key event is dropped.
            GetExceptionInfo(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Completes a joystick rebind by assigning keyCode (a grid cell index) to the hotkey slot in
    ''' TempKey. It does anything only while both IsAdjustingJoystick and IsAdjustingKey are set.
    ''' </summary>
    Public Sub KeysGUIPress2(keyCode As Integer)
        Try
            If Not IsAdjustingJoystick Then Exit Sub
            If IsAdjustingKey Then

                If (keyCode < 0 And keyCode > 25) Then
                    CheckLogMsg(GetText(45), getColor.Red)
                    Exit Sub
                End If

                Dim isConflict As Boolean
                Dim conflictKeyCount As Byte
                ' Looks for a slot among 48 to 61 that already uses keyCode; if several match, the
                ' last one wins.
                For I = 48 To 61
                    If PlayerHotkeys(I).KeyCode = keyCode Then
                        isConflict = True
                        conflictKeyCount = I
                    End If
                Next

                If TempKey <= UBound(PlayerHotkeys) Then

                    Dim oldKey As Integer = PlayerHotkeys(TempKey).KeyCode

                    ' On a conflict the two slots swap codes. For example, if TempKey 50 holds 3
                    ' and slot 55 holds 7, a keyCode of 7 gives slot 55 the 3 and slot 50 the 7.
                    If isConflict Then
                        PlayerHotkeys(conflictKeyCount).KeyCode = PlayerHotkeys(TempKey).KeyCode
                        PlayerHotkeys(TempKey).KeyCode = keyCode
                    Else
                        PlayerHotkeys(TempKey).KeyCode = keyCode
                    End If

                    ' Logs the old and new key names, saves, and clears all adjusting state. A
                    ' TempKey above the array bound skips all of this and leaves the rebind
                    ' pending.
                    CreateLogMsg(GetText(44, GetEnumName(oldKey, GetType(HotbarKeys)), GetEnumName(PlayerHotkeys(TempKey).KeyCode, GetType(HotbarKeys))), dfColor)

                    Save_Options()
                    TempKey = 0
                    IsAdjustingKey = False
                    IsAdjustingJoystick = False
                End If
            End If

        Catch ex As Exception
            GetExceptionInfo(ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Polls the controller once per call and reports the current state of all 14 inputs to
    ''' KeyAction, which needs both pressed and unpressed states to find edges.
    ''' </summary>
    Public Sub HandleJoystickDown()

        Try
            If Options.MyJoystick.Active Then
                If Not IsNothing(JOYSTICK) Then
                    With JOYSTICK
                        If .IDJoystick > -1 Then
                            TrySearchJoystick = 0
                            .UpdateJoystick()

                            ' With Analog on, directions come from the stick axes: Y below -1 is
                            ' up and above 0 is down, X below -1 is left and above 0 is right.
                            ' With Analog off, they come from the POV hat.
                            KeyAction(HotbarKeys.JoyUp, True, IIf(Options.MyJoystick.Analog, .axis_y < -1, .ArrowIsPresed(clsJoystick.POV_Position.Top)))
                            KeyAction(HotbarKeys.JoyDown, True, IIf(Options.MyJoystick.Analog, .axis_y > 0, .ArrowIsPresed(clsJoystick.POV_Position.Bottom)))
                            KeyAction(HotbarKeys.JoyLeft, True, IIf(Options.MyJoystick.Analog, .axis_x < -1, .ArrowIsPresed(clsJoystick.POV_Position.Left)))
                            KeyAction(HotbarKeys.JoyRight, True, IIf(Options.MyJoystick.Analog, .axis_x > 0, .ArrowIsPresed(clsJoystick.POV_Position.Right)))

                            KeyAction(HotbarKeys.JoyButton1, True, .buttonIsPresed("triangulo"))
                            KeyAction(HotbarKeys.JoyButton2, True, .buttonIsPresed("cuadrado"))
                            KeyAction(HotbarKeys.JoyButton3, True, .buttonIsPresed("circulo"))
                            KeyAction(HotbarKeys.JoyButton4, True, .buttonIsPresed("equis"))

                            KeyAction(HotbarKeys.JoyStart, True, .buttonIsPresed("START"))
                            KeyAction(HotbarKeys.JoySelect, True, .buttonIsPresed("SELECT"))

                            KeyAction(HotbarKeys.JoyL1, True, .buttonIsPresed("L1"))
                            KeyAction(HotbarKeys.JoyL2, True, .buttonIsPresed("L2"))
                            KeyAction(HotbarKeys.JoyR1, True, .buttonIsPresed("R1"))
                            KeyAction(HotbarKeys.JoyR2, True, .buttonIsPresed("R2"))

                        ElseIf TrySearchJoystick >= 3 Then
                            TrySearchJoystick = 0
                            Options.MyJoystick.Active = False
                            Save_Options()
                        Else
                            JOYSTICK.GetJoystickList(frmMainGame)
                            TrySearchJoystick += 1
                        End If
                    End With
                End If
            End If
        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try
    End Sub
#End Region

End Module
