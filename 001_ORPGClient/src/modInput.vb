' Routes keyboard, mouse and double-click input to the game's windows and to the map, and edits
' the text fields that typing feeds. Open windows form a shared stack: UIList holds window ids
' with entry 0 at the front, GUIWindowIndex counts the entries, and CurGUI names the focused one.
' GUIAction and RemoveWindowList keep the list and the count in step. A press marks a button state
' 2, through HandleMouseDownByWindow or the generic scan in GUI_MouseDown. The release path acts
' only on a button still in state 2, and ResetClickedButtons then restores every button's resting
' state. Key handling branches on MenuGUIs: value 11 is the in-game path and the other values
' serve the menu screens.
Imports SFML.Graphics
Imports SFML.System

Module modInput

    ''' <summary>
    ''' Set to 1 by HandleMouseDown and to 0 by HandleMouseUp, so it reads 1 only while a mouse
    ''' button is held.
    ''' </summary>
    Public mouseState2 As Byte
    ''' <summary>
    ''' Holds the window id last passed to GUI_MouseDown; it is written before dispatch and again
    ''' after it.
    ''' </summary>
    Public mouseState As UIEnum
    ''' <summary>
    ''' Name of the player last right-clicked on the map, captured by HandleMouseDown just before
    ''' the RIGHTPLAYER window is opened.
    ''' </summary>
    Public RightPlayer_SelectedPlayer As String
    ''' <summary>
    ''' Result of IsPlayerBlocked for RightPlayer_SelectedPlayer, computed once at right-click time
    ''' and not refreshed while the popup stays open.
    ''' </summary>
    Public RightPlayer_IsBlocked As Boolean

    ''' <summary>
    ''' Returns False and leaves the stack alone when the window is already hidden. Otherwise it
    ''' asks GUIAction for a plain close (Close True, KeyEsc False). GUIAction can still refuse, for
    ''' example while a dialog or the cash shop holds focus, so True means a close was requested,
    ''' not that it took place.
    ''' </summary>
    Public Function CloseUI(ByVal uiIndex As UIEnum) As Boolean
        '// ¿La UI está cerrada?
        If Not GUIWindow(uiIndex).Visible Then Return False

        '// Cerramos la UI
        GUIAction(uiIndex, True, False)
        Return True
    End Function

    ''' <summary>
    ''' Takes a position in UIList, not a window id. It hides the window stored there, then removes
    ''' that entry or, for the last one, starts a fresh list. Example: UIList {7, 12} and uiSlot 1
    ''' hides window 12 and leaves {7} with GUIWindowIndex 1. CurGUI is not touched, so callers must
    ''' move focus themselves.
    ''' </summary>
    Public Sub RemoveWindowList(ByVal uiSlot As Byte)
        Try
            '// ¿Existe la UI?
            If IsNothing(UIList) Then Exit Sub

            ' Hiding comes before the list edit so that both branches below leave the window
            ' invisible.
            GUIWindow(UIList(uiSlot)).Visible = False

            '// ¿Hay más de una UI?
            If UIList.Count > 1 Then
                '// Removemos la UI
                UIList.RemoveAt(uiSlot)
                GUIWindowIndex -= 1
            Else
                '// Limpiamos la lista
                UIList = New List(Of Integer)()
                GUIWindowIndex = 0
            End If
        Catch ex As Exception
            ' An out-of-range uiSlot or similar error is logged and swallowed, and any state
            ' changed before the failure stays as it is.
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub
    Public Sub AddWindowToList()

    End Sub
    ''' <summary>
    ''' Toggles a window. Opening a window that is already listed closes it, and opening an unlisted
    ''' one pushes it to the front of UIList. With Close True, the window is removed, or with KeyEsc
    ''' the front window is removed whatever UIIndex is. Every change keeps GUIWindowIndex equal to
    ''' UIList.Count.
    ''' </summary>
    Public Sub GUIAction(ByVal UIIndex As UIEnum, Optional ByVal Close As Boolean = False, Optional ByVal KeyEsc As Boolean = False)
        ' Always True. It is used below as the Case value when selecting on Close.
        Dim escape As Boolean = True
        Dim i As Integer, x As Integer
        Dim indexes() As Integer

        Try
            '// Chequeo que no cierre una UI que exista previamente abierta
            If UIIndex > 0 AndAlso Not KeyEsc AndAlso Close AndAlso Not GUIWindow(UIIndex).Visible Then Exit Sub

            ' While a dialog or the cash shop is focused and visible, every close request is
            ' refused. With the cash shop focused, only the cash popup or the cash shop itself may
            ' be toggled.
            Select Case CurGUI
                Case UIEnum.DIALOG,
                     UIEnum.CASHSHOP
                    '// ¿La UI se está cerrando?
                    If Close And GUIWindow(CurGUI).Visible Then Exit Sub

                    '// ¿Estamos intentando abrir algo mientras abrimos la cashshop?
                    If CurGUI = UIEnum.CASHSHOP AndAlso
                        UIIndex <> UIEnum.CASHPOPUP AndAlso
                        UIIndex <> UIEnum.CASHSHOP Then Exit Sub
            End Select

            ' Inside the cash shop nothing can be closed through here, and the cash popup is the
            ' only window that can be opened.
            If InCashShop Then
                '// ¿Estamos cerrando la UI?
                If Close Then Exit Sub

                '// ¿Estamos abriendo cashshop popup?
                If UIIndex <> UIEnum.CASHPOPUP Then Exit Sub
            End If

            '// ¿La UI es el CHAT?
            If UIIndex = UIEnum.CHAT Then Exit Sub

            If Not Close Then
                '// Requisitos
                Select Case UIIndex
                    Case UIEnum.BESTIARY
                        ' The bestiary opens only once the player's first card has a non-zero
                        ' level.
                        If PlayerCards(1).Level = 0 Then Exit Sub
                    Case UIEnum.NEWSPAPER
                        ' The first opening seeds the featured player and rank from rand. Once
                        ' selPlayer is non-zero the block is skipped, so later openings keep the
                        ' same choice.
                        If Newspaper.selPlayer = 0 Then
                            Newspaper.selPlayer = rand(1, 10)
                            Newspaper.selRank = rand(0, 11)

                            ' A drawn rank of 4 is mapped to 0, so 4 is never stored.
                            If Newspaper.selRank = 4 Then Newspaper.selRank = 0
                        End If
                    Case UIEnum.CRAFT
                        ' Defaults the recipe selection to 1 and recomputes the requirements on
                        ' every opening, so the window never shows stale data.
                        If CraftingSelectedIndex = 0 Then CraftingSelectedIndex = 1
                        updateCraftingRequirements()
                    Case UIEnum.QUESTBOOK
                        ' Only runs while nothing is selected. The first entry of tab 1 is
                        ' preselected when the basic quest's ActualTask is 3, and the list is
                        ' refreshed either way.
                        If QuestSelectedIndex = 0 Then
                            If PlayerQuest(GetBasicQuest).ActualTask = 3 Then
                                QuestTabSelected = 1
                                QuestSelectedIndex = 1
                            End If

                            UI_QuestBook.UpdateList()
                        End If
                    Case UIEnum.RANK
                        ' Forces sub-tab 2 when no main tab is chosen, then reinitialises the rank
                        ' window on every opening.
                        If RankTab = 0 Then RankSubTab = 2
                        initUI(UIEnum.RANK, -1)
                End Select

                ' The list is walked front to back. If UIIndex is found, the call becomes a close.
                ' If not, every entry is copied into indexes so the order can be rebuilt with the
                ' new window in front.
                If GUIWindowIndex > 0 Then
                    '// Buscamos si la UI está entre las escondidas
                    For i = 0 To GUIWindowIndex - 1
                        '// ¿Esta UI ya está levantada?
                        If UIList(i) = UIIndex Then
                            '// Cerramos la UI
                            GUIWindow(UIIndex).Visible = False
                            ' This is the toggle-off path: the listed window is hidden, its entry
                            ' removed and the count lowered before returning.
                            UIList.RemoveAt(i)
                            GUIWindowIndex -= 1

                            '// ¿Tenemos más de 1 UI?
                            If UIList.Count > 0 AndAlso CurGUI = UIIndex Then
                                '// Movemos la UI
                                CurGUI = UIList(0)
                            Else
                                '// Quitamos la UI
                                If CurGUI = UIEnum.CASHSHOP Then
                                    CurGUI = 0
                                End If
                            End If

                            '// ¿Estamos cerrando la última UI?
                            If GUIWindowIndex = 0 And mouseClicked Then mouseClicked = False

                            ' Returns here so that the special-window flag resets below run only
                            ' for real openings.
                            Exit Sub
                        End If

                        ' ReDim Preserve(i) gives length i + 1, so after the loop indexes mirrors
                        ' UIList entry for entry.
                        ReDim Preserve indexes(i)

                        indexes(i) = UIList(i)
                    Next

                    '// ¿Esta UI no está listada? la agregamos a la princpial (arriba de linea)
                    If indexes.Length > 1 Then
                        UIList.Clear()
                        UIList = New List(Of Integer)
                        ' Example: UIList {3, 7} opening 9 becomes {9, 3, 7}, and focus moves to
                        ' 9.
                        UIList.Add(UIIndex)

                        For i = 0 To indexes.Length - 1
                            UIList.Add(indexes(i))
                        Next

                        CurGUI = UIIndex
                    Else
                        '// Hay una sola UI. La querramos abajo
                        UIList.Add(UIIndex)
                        x = UIList(0)
                        UIList.Item(0) = UIIndex
                        UIList.Item(GUIWindowIndex) = x
                    End If

                    GUIWindow(UIIndex).Visible = True
                    ' Visibility and the count are updated only after the list edit, so the count
                    ' matches the list once the call ends.
                    GUIWindowIndex += 1
                Else
                    ' With no windows open, a fresh one-entry list is built. CurGUI is not set
                    ' here either.
                    UIList = New List(Of Integer)
                    UIList.Add(UIIndex)
                    GUIWindow(UIIndex).Visible = True
                    GUIWindowIndex += 1
                End If

                '// ¿UI especial?
                Select Case UIIndex
                    Case UIEnum.SPELLS : signalSkill = False
                    Case UIEnum.CRAFT : signalCraft = False
                    Case UIEnum.QUESTBOOK : UI_QuestBook.Signal = False
                    Case UIEnum.BESTIARY : signalCard = False
                    Case UIEnum.ACHIEVEMENTS : signalAchievement = False
                    Case UIEnum.BUDDIES : UI_Buddies.Signal = False
                End Select
            Else
                Select Case Close

                    ' Because escape is True, this Case matches whenever Close is True, which is
                    ' every call that reaches this Else branch.
                    Case escape
                        If IsNothing(UIList) Then Exit Sub

                        '// ¿La lista contiene UI'S?
                        If UIList.Count = 0 Then Exit Sub

                        ' A dialog at the front blocks every close request, including Esc.
                        If UIList(0) = UIEnum.DIALOG Then Exit Sub

                        ' With KeyEsc the front window is the one removed, unless its Escape flag
                        ' is True, in which case it stays open.
                        If KeyEsc Then
                            '// ¿La UI está avilitada para poder ser cerrada con la tecla ESC?
                            If GUIWindow(UIList(0)).Escape Then Exit Sub

                            '// Cerramos la primer UI
                            RemoveWindowList(0)
                        Else
                            '// ¿No hay más UI
                            For i = 0 To GUIWindowIndex - 1
                                '// ¿Esta UI ya está levantada?
                                If UIList(i) = UIIndex Then
                                    '// Removemos la UI
                                    RemoveWindowList(i)
                                    Exit For
                                End If
                            Next
                        End If

                        '// UI especial
                        Select Case UIIndex
                            Case UIEnum.CURRENCY : UI_Currency.Close()
                            ' Closing the key-binding window also ends key-capture mode. Otherwise
                            ' HandleKeyDown would keep sending every key to KeysGUIPress.
                            Case UIEnum.KEYBOARD : If IsAdjustingKey Then IsAdjustingKey = False
                            Case UIEnum.INVENTORY,
                                 UIEnum.SHOP,
                                 UIEnum.TRADE,
                                 UIEnum.PLAYERSTORE
                                ' Closing an inventory, shop, trade or player-store window clears
                                ' the enhancement slot and also removes the currency window if it
                                ' is listed, since it belongs to those windows.
                                enhanceSlot = 0

                                For i = 0 To GUIWindowIndex - 1
                                    If UIList(i) = UIEnum.CURRENCY Then
                                        RemoveWindowList(i)
                                        UI_Currency.Close()
                                        Exit For
                                    End If
                                Next
                        End Select

                        '// ¿Estamos cerrando la última UI?
                        If GUIWindowIndex = 0 And mouseClicked Then mouseClicked = False
                End Select
            End If

            ' After either path, closing the focused window clears focus. Openings have Close
            ' False, so this line does nothing for them.
            If Close And CurGUI = UIIndex Then CurGUI = 0
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Sends a press to the window's own handler with action code 1. HandleMouseUp sends code 2 for
    ''' a release and HandleGUIDoubleClick code 3 for a double click. Windows without a handler go
    ''' to the generic scan in Case Else, which marks the button under the cursor as pressed.
    ''' </summary>
    Public Sub GUI_MouseDown(ByVal GUI As Integer, ByVal Button As Byte)
        mouseState = GUI
        Select Case GUI
            Case UIEnum.CASHPOPUP : Input_CashShopPopUp(Button, 1)
            Case UIEnum.WORLDMAP : Input_WorldMap(Button, 1)
            Case UIEnum.PARTY : Input_Party(Button, 1)
            Case UIEnum.CRAFT : Input_Crafting(Button, 1)
            Case UIEnum.INVENTORY : Input_Inventory(Button, 1)
            Case UIEnum.BANK : Input_Bank(Button, 1)
            Case UIEnum.COMBO : Input_Combo(Button, 1)
            Case UIEnum.CASHSHOP : Input_CashShop(Button, 1)
            Case 35, 50, 58 : Input_ClassHab(Button, 1)
            Case UIEnum.CHARACTER : Input_Character(Button, 1)
            Case UIEnum.QUESTBOOK : UI_QuestBook.MouseInput(Button, 1, False)
            Case UIEnum.SPELLS : Input_Spell(Button, 1)
            Case UIEnum.HELP : Input_Help(Button, 1)
            Case UIEnum.PLAYERINFO : Input_PlayerInfo(Button, 1)
            Case UIEnum.BUDDIES : UI_Buddies.MouseInput(Button, 1, False)
            Case UIEnum.BESTIARY : Input_Card(Button, 1)
            ' The death window uses the shared HandleMouseDownByWindow scan.
            Case UIEnum.GUI_DEATH : DeathMenu_MouseDown()
            Case UIEnum.SHOP : Input_Shop(Button, 1)
            Case UIEnum.RANK : Input_Rank(Button, 1)
            Case UIEnum.ACHIEVEMENTS : Input_Achievement(Button, 1)
            ' EVENTS has no press handler and also skips the generic button scan, so a press
            ' on it changes nothing.
            Case UIEnum.EVENTS
            Case UIEnum.CASHINVENTORY : Input_ShopInventory(Button, 1)
            Case UIEnum.ESCAPEMENU : Input_EscapeMenu(Button, 1)
            Case UIEnum.RIGHTPLAYER : Input_RightPlayer(Button, 1)
            Case UIEnum.MASTER : Input_Master(Button, 1)
            Case 62 : Input_Url(Button, 1)
            Case UIEnum.FORGE : Input_Forge(Button, 1)
            Case UIEnum.MASTERSKILL : Input_MasterSkill(Button, 1)
            Case UIEnum.TRADE : Input_Trade(Button, 1)
            Case UIEnum.JOYSTICK : Input_Joystick(Button, 1)
            Case UIEnum.NEWSPAPER : Input_Newspaper(Button, 1)
            Case UIEnum.MEGAPHONE : Input_Megaphone(Button, 1)
            Case UIEnum.ELEMENTS : Input_Elements(Button, 1)
            Case UIEnum.BACKGROUND : Input_Background(Button, 1)
            Case UIEnum.PROFESSION : Input_Profession(Button, 1)
            Case 3 : Input_KeySetting(Button, 1)
            Case 74 : Input_HolyRainOwner(Button, 1)
            Case 75 : Input_Arrows(Button, 1)
            Case UIEnum.OPTIONS : Input_Options(Button, 1)
            Case UIEnum.PINS : UI_Pins.Input(Button, 1)
            Case UIEnum.CONTENTGUIDE : Input_ContentGuide(Button, 1)
            Case UIEnum.PLAYERSTORE : InputUI_PlayerStore(Button, 1)
            Case UIEnum.DUNGEON : inputUI_Dungeon(Button, 1)
            Case UIEnum.STRENGTHGAME : interfaceStrengthGameInstance.MouseDown(Button)
            Case UIEnum.SPINNERWHEEL : interfaceSpinnerWheelInstance.MouseDown(Button)
            Case Else

                ' Generic scan of button slots 1 to 50. Unlike HandleMouseDownByWindow, an empty
                ' (-1) slot is skipped rather than ending the scan, and only ids whose PicNum
                ' falls within GraphicFiles(13).Max are tested.
                Dim i As Integer
                For i = 1 To 50
                    With GUIWindow(GUI)
                        If .button(i) > -1 And Buttons(.button(i)).PicNum <= GraphicFiles(13).Max Then
                            Dim buttonId As Integer = .button(i)
                            Dim X As Integer, Y As Integer
                            ' Only the position depends on the window's Zoom flag. The hit size
                            ' below is always multiplied by ScreenZoom.
                            If .Zoom Then
                                X = GetButtonPosition(GUI, buttonId, False).X * ScreenZoom
                                Y = GetButtonPosition(GUI, buttonId, False).Y * ScreenZoom
                            Else
                                X = GetButtonPosition(GUI, buttonId, False).X
                                Y = GetButtonPosition(GUI, buttonId, False).Y
                            End If
                            If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(X, Y), New Vector2(Buttons(buttonId).Width * ScreenZoom, Buttons(buttonId).Height * ScreenZoom), False) Then
                                ' A window with the Press flag gives the button state 3 and stops.
                                ' Otherwise the button gets state 2 and the scan goes on, so
                                ' overlapping buttons can all end up in state 2.
                                If GUIWindow(GUI).Press Then
                                    Buttons(buttonId).state = 3
                                    Exit Sub
                                Else
                                    Buttons(buttonId).state = 2
                                End If

                            End If
                        End If
                    End With
                Next i
        End Select

        mouseState = GUI
    End Sub

    ''' <summary>
    ''' The in-game path (MenuGUIs 11) runs these steps in order: key capture, demo timers, staff
    ''' and debug keys, the hotkey table, the pick-up key repeat, text-editing keys, and finally
    ''' hotbar slot keys 8 to 23. An earlier Exit Sub skips every later step. Every other MenuGUIs
    ''' value is handled by the menu branch at the end.
    ''' </summary>
    Public Sub HandleKeyDown(ByVal Keys As Keys)
        Try
            Dim KeyCode As Keys = Keys
            ' The raw key is also stored in the global es before any filtering.
            es = Keys ' Asignamos la tecla a la variable global
            Select Case MenuGUIs
                Case 11 ' Juego
                    '// Key Layout
                    If IsAdjustingKey Then
                        If GUIWindow(UIEnum.KEYBOARD).Visible Then
                            KeysGUIPress(KeyCode)
                        End If
                        Exit Sub
                    End If

                    '// Joystick
                    If IsAdjustingJoystick Then IsAdjustingJoystick = False

                    '// ¿Modo demo?
                    If ServerOption.Demo Then
                        Select Case KeyCode
                            ' Each press adds 10. When the next value would go above 250 it resets
                            ' instead: for example, time1 at 245 would become 255, so it is set to
                            ' 180.
                            Case Keys.Left : time1 = IIf(time1 + 10 > 250, 180, time1 + 10)
                            Case Keys.Up : time2 = IIf(time2 + 10 > 250, 150, time2 + 10)
                            Case Keys.Down : time3 = IIf(time3 + 10 > 250, 180, time3 + 10)
                        End Select
                    End If

                    '// Comandos
                    Select Case KeyCode
                        Case Keys.Insert
                            '// ¿Staff?
                            If GetPlayerAccess(MyIndex) Then
                                If GetPlayerAccess(MyIndex) = AccessLevel.Creator Then
                                    If Not frmEditor_Admin.Visible Then
                                        frmEditor_Admin.Show()
                                        AdminInfo.Update = True
                                    Else
                                        frmEditor_Admin.Close()
                                    End If
                                Else
                                    If Not frmEditor_Moderation.Visible Then
                                        frmEditor_Moderation.Show()
                                    Else
                                        frmEditor_Moderation.Close()
                                    End If
                                End If
                            End If
                            ' Insert always ends the handler, so it can never trigger a hotkey or
                            ' text action below.
                            Exit Sub
                        Case Keys.ShiftKey
                            ShiftDown = True
                        Case Keys.F10
                            If Not inString() And Not NotAdmin() Then
                                For i = 1 To 3
                                    ' The loop index is compared against PlayerRace values, so
                                    ' those enum values decide which head texture feeds each of
                                    ' the three passes. Case Else picks texture 3 or 5 by the
                                    ' player's sex.
                                    Select Case i
                                        Case PlayerRace.Fox
                                            SetPaperdollOffset(Tex_Player(1).head, i)
                                        Case PlayerRace.Noxus
                                            SetPaperdollOffset(Tex_Player(2).head, i)
                                        Case Else
                                            SetPaperdollOffset(Tex_Player(IIf(Player(MyIndex).GetSex() = SexType.Male, 3, 5)).head, i)
                                    End Select
                                Next

                                ' The offsets are saved and the chat cleared only after all three
                                ' passes.
                                File_PaperdollOffset(True)

                                ClearChat()
                            End If
                        Case Keys.F11
                            ' Admins toggle ToggleUI; non-admins who are mentors toggle
                            ' ToggleMentorUI instead.
                            If Not NotAdmin() Then
                                ToggleUI = Not ToggleUI
                            Else
                                If Player(MyIndex).IsMentor() Then
                                    ToggleMentorUI = Not ToggleMentorUI
                                End If
                            End If
                    End Select

                    ' Select Case runs only the first matching Case. If two hotkeys share a key,
                    ' the earlier entry wins, and a hotkey bound to Back never fires because
                    ' Keys.Back is matched first.
                    Select Case KeyCode
                        ' With the cash popup open, Back ends the whole handler here, so the
                        ' text-editing Back below does not run.
                        Case Keys.Back : If GUIWindow(UIEnum.CASHPOPUP).Visible Then Exit Sub
                        ' Movement hotkeys are ignored while the on-screen joystick is shown and
                        ' active, so the two input sources do not both drive the player.
                        Case PlayerHotkeys(HotbarKeys.Down).KeyCode : If Not (GUIWindow(UIEnum.JOYSTICK).Visible And Options.MyJoystick.Active) Then modUI_Joystick.KeyAction(HotbarKeys.Down, False, True)
                        Case PlayerHotkeys(HotbarKeys.Up).KeyCode : If Not (GUIWindow(UIEnum.JOYSTICK).Visible And Options.MyJoystick.Active) Then modUI_Joystick.KeyAction(HotbarKeys.Up, False, True)
                        Case PlayerHotkeys(HotbarKeys.Left).KeyCode : If Not (GUIWindow(UIEnum.JOYSTICK).Visible And Options.MyJoystick.Active) Then modUI_Joystick.KeyAction(HotbarKeys.Left, False, True)
                        Case PlayerHotkeys(HotbarKeys.Right).KeyCode : If Not (GUIWindow(UIEnum.JOYSTICK).Visible And Options.MyJoystick.Active) Then modUI_Joystick.KeyAction(HotbarKeys.Right, False, True)
                        Case PlayerHotkeys(HotbarKeys.LeftControl_Hp).KeyCode : modUI_Joystick.KeyAction(HotbarKeys.ControlHP, False, True)
                        Case PlayerHotkeys(HotbarKeys.LeftControl_Mp).KeyCode : modUI_Joystick.KeyAction(HotbarKeys.ControlMP, False, True)
                        Case PlayerHotkeys(HotbarKeys.LctrlKey).KeyCode : modUI_Joystick.KeyAction(HotbarKeys.Action, False, True)
                            'Menus / GUI
                        Case PlayerHotkeys(HotbarKeys.Inventory).KeyCode : If Not inString() Then GUIAction(UIEnum.INVENTORY)
                        Case PlayerHotkeys(HotbarKeys.Spells).KeyCode : If Not inString() Then GUIAction(UIEnum.SPELLS)
                        Case PlayerHotkeys(HotbarKeys.Character).KeyCode : If Not inString() Then GUIAction(UIEnum.CHARACTER)
                        Case PlayerHotkeys(HotbarKeys.Shop).KeyCode : If Not inString() Then Call SendCashShopUI(True)
                        Case PlayerHotkeys(HotbarKeys.Party).KeyCode : If Not inString() Then GUIAction(UIEnum.PARTY)
                        Case PlayerHotkeys(HotbarKeys.Quest).KeyCode : If Not inString() Then GUIAction(UIEnum.QUESTBOOK)
                        Case PlayerHotkeys(HotbarKeys.Settings).KeyCode : If Not inString() Then GUIAction(UIEnum.OPTIONS)
                        Case PlayerHotkeys(HotbarKeys.Bestiary).KeyCode : If Not inString() Then GUIAction(UIEnum.BESTIARY)
                        Case PlayerHotkeys(HotbarKeys.Craft).KeyCode : If Not inString() Then GUIAction(UIEnum.CRAFT)
                        ' The Pressed latch makes the emoji toggle fire once per press. Held-key
                        ' repeats do nothing while the latch is set.
                        Case PlayerHotkeys(HotbarKeys.Emoji).KeyCode : If Not inString() And Not PlayerHotkeys(HotbarKeys.Emoji).Pressed Then ShowEmojis = Not ShowEmojis : PlayerHotkeys(HotbarKeys.Emoji).Pressed = True
                        Case PlayerHotkeys(HotbarKeys.Achievements).KeyCode : If Not inString() Then GUIAction(UIEnum.ACHIEVEMENTS)
                        Case PlayerHotkeys(HotbarKeys.ShopInventory).KeyCode : If Not inString() Then GUIAction(UIEnum.CASHINVENTORY)
                        Case PlayerHotkeys(HotbarKeys.Newspaper).KeyCode
                            If Not inString() Then
                                ' If the newspaper cover is not loaded yet, a thread downloads it
                                ' from Newspaper.Cover.Url. The window opens right away without
                                ' waiting for the download.
                                If IsNothing(Newspaper.Cover.Texture) Then
                                    Dim fanArtThread As New Threading.Thread(AddressOf Download_FanArt)
                                    Call StartThread(fanArtThread, Newspaper.Cover.Url)
                                End If

                                GUIAction(UIEnum.NEWSPAPER)
                            End If
                        ' The world map key works when the map window is already visible (to
                        ' toggle it) or when the current map belongs to a world above 0.
                        Case PlayerHotkeys(HotbarKeys.Map).KeyCode : If Not inString() Then If GUIWindow(UIEnum.WORLDMAP).Visible Or MapAnimation(Player(MyIndex).GetMap()).World > 0 Then OpenWorldmap(World(MapAnimation(Player(MyIndex).GetMap()).World).Sprite)
                        Case PlayerHotkeys(HotbarKeys.OnlinesPlayer).KeyCode : If Not inString() Then GUIAction(UIEnum.BUDDIES)
                        Case PlayerHotkeys(HotbarKeys.Professions).KeyCode : If Not inString() Then GUIAction(UIEnum.PROFESSION)
                        Case PlayerHotkeys(HotbarKeys.WikiHelp).KeyCode
                            If Not inString() Then
                                ' The content guide is initialised on every press, even when the
                                ' help window is the one shown.
                                initUI(UIEnum.CONTENTGUIDE, -1)

                                If IsInEsia() Then
                                    GUIAction(UIEnum.CONTENTGUIDE)
                                Else
                                    GUIAction(UIEnum.HELP)
                                End If
                            End If
                            'Acciones
                        Case PlayerHotkeys(HotbarKeys.ImmunitySkill).KeyCode
                            If Not inString() Then
                                ' The class decides which skill window this key toggles. Warriors
                                ' get the master window, and classes not listed get nothing.
                                Select Case Player(MyIndex).GetClass()
                                    Case ClassType.Master : GUIAction(UIEnum.COMBO)
                                    Case ClassType.Warrior : GUIAction(UIEnum.MASTER)
                                    Case ClassType.Enchanter : GUIAction(UIEnum.ELEMENTS)
                                    Case ClassType.Ranger : GUIAction(UIEnum.ARROWS)
                                End Select
                            End If
                        Case PlayerHotkeys(HotbarKeys.Screenshot).KeyCode : TakeScreenshot()
                        Case PlayerHotkeys(HotbarKeys.SwitchSolar).KeyCode
                            If Not OnChat Then
                                Select Case Player(MyIndex).GetClass()
                                    ' For Master, the switch needs a non-demo server and level 5
                                    ' or higher. CanChangeSolar then allows one switch until its
                                    ' guard is cleared.
                                    Case ClassType.Master : If Not ServerOption.Demo Then If Player(MyIndex).GetLevel() >= 5 Then CanChangeSolar()
                                    Case ClassType.Enchanter : SwitchElement()
                                    Case ClassType.Ranger
                                        ' Ranger cycles Selected 0, 1, 2, 0. Any value above 1
                                        ' wraps to 0; for example 1 becomes 2 and 2 becomes 0.
                                        If Selected > 1 Then Selected = 0 Else Selected += 1
                                        SaveSelected = True
                                    Case ClassType.Warrior
                                End Select
                            End If
                        Case PlayerHotkeys(HotbarKeys.LockTarget).KeyCode
                            ' Target cycling runs once per press because of the latch, and only
                            ' while the player is alive.
                            If Not inString() And Not PlayerHotkeys(HotbarKeys.LockTarget).Pressed And Player(MyIndex).IsAlive() Then
                                ' A current target at or beyond MapNpc_HighIndex is reset to 0 so
                                ' the search starts over from the lowest index.
                                If Not MyTargetSelected < MapNpc_HighIndex Then MyTargetSelected = 0
                                Dim i As Integer, x As Integer = 0
                                For i = 1 To MapNpc_HighIndex
                                    With Npc(MapNpc(i).Num)
                                        If isInScreen(MapNpc(i).Pos, 0) Then
                                            ' An NPC qualifies when it is on screen, within range
                                            ' 5, not friendly, and not hidden (guards count even
                                            ' when hidden).
                                            If IsInRange(5, Player(MyIndex).Pos.X, Player(MyIndex).Pos.Y, MapNpc(i).Pos.X, MapNpc(i).Pos.Y) And Not .behaviour = NpcRec.NpcBehaviour.friendly Then
                                                If Not .bool(NpcBool.Hide) Or .bool(NpcBool.Guard) Then
                                                    ' The first qualifying NPC with a higher index than
                                                    ' the current target wins. If none exists, x keeps
                                                    ' the lowest qualifying index, so the cycle wraps.
                                                    ' Example: qualifying 2, 5 and 8 with current 5
                                                    ' picks 8; with current 8 and HighIndex 10 it picks
                                                    ' 2.
                                                    If i > MyTargetSelected Then
                                                        x = i
                                                        Exit For
                                                    Else
                                                        If x = 0 Then x = i
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End With
                                Next

                                If x > 0 Then
                                    MyTargetSelected = x
                                    PlayerSearch(MapNpc(x).Pos, x, 2, False)
                                End If

                                PlayerHotkeys(HotbarKeys.LockTarget).Pressed = True
                            End If
                        ' Turn-around is latched like the other one-shot hotkeys, so holding the
                        ' key rotates only once.
                        Case PlayerHotkeys(HotbarKeys.MoveBack).KeyCode : If Not inString() And Not PlayerHotkeys(HotbarKeys.MoveBack).Pressed Then TurnAround() : PlayerHotkeys(HotbarKeys.MoveBack).Pressed = True
                        Case Keys.F5
                            ' F5 reloads the map region, redoes the paperdoll order and clears
                            ' sounds, but only for creators on a non-demo server.
                            If Not ServerOption.Demo And GetPlayerAccess(MyIndex) = AccessLevel.Creator Then
                                LoadMapRegion("")
                                setPaperdollOrder()
                                ClearSoundEngine()
                            End If
                        Case Keys.F6
                            If ServerOption.Demo Then
                                ' Demo only: DemoCards counts down one per press, and 0 wraps back
                                ' to 36.
                                If DemoCards = 0 Then
                                    DemoCards = 36
                                Else
                                    DemoCards -= 1
                                End If
                            End If
                        Case Keys.Escape
                            ' Input_EscapeKey returns True when Esc closed something; the handler
                            ' then stops. False lets the remaining steps run.
                            If Input_EscapeKey() Then Exit Sub
                        Case Else
                            If Not inString() Then

                                If Keys = Keys.Z Then
                                    If GetPlayerAccess(MyIndex) = AccessLevel.Creator Then
                                        ' Creator-only Z: when the region music has an end point
                                        ' and a player exists, the region is reloaded and playback
                                        ' jumps 6000 units before that end point.
                                        If MapRegion(Map.Region).music.EndPoint > 0 Then
                                            If Not IsNothing(MusicPlayer) Then
                                                LoadMapRegion("")
                                                MusicPlayer.PlayPosition = MapRegion(Map.Region).music.EndPoint - 6000
                                            End If
                                        End If

                                        ' In demo mode, Z also warps to map 0 and resets the demo
                                        ' stage with both potion counts at 100 and classes 1 and
                                        ' 3.
                                        If ServerOption.Demo Then
                                            Call SendWarpMap(0)
                                            DemoQuest.stageClass = True
                                            DemoQuest.POnePotion = 100
                                            DemoQuest.PTwoPotion = 100
                                            DemoQuest.POneClass = 1
                                            DemoQuest.PTwoClass = 3
                                            DemoQuest.POneSelected = False
                                            DemoQuest.PTwoSelected = False
                                        End If
                                    End If
                                Else
                                    ' Demo keys on a non-clone client. The number-pad keys send
                                    ' demo values 0, 1 and 2, but only while Player(2) has level
                                    ' 0.
                                    If ServerOption.Demo And Not ServerOption.Clone Then
                                        If Keys = Keys.NumPad8 Then
                                            If Player(2).GetLevel() = 0 Then SendDemoValue(0, 0, 0)
                                        ElseIf Keys = Keys.NumPad2 Then
                                            If Player(2).GetLevel() = 0 Then SendDemoValue(1, 0, 0)
                                        ElseIf Keys = Keys.NumPad5 Then
                                            If Player(2).GetLevel() = 0 Then SendDemoValue(2, 0, 0)
                                        ElseIf Keys = Keys.F2 Then
                                            ' F2 lowers the stage time by 15 only when the result
                                            ' stays above 0: 20 becomes 5, but 15 stays 15.
                                            If DemoQuest.stageTime - 15 > 0 Then
                                                DemoQuest.stageTime -= 15
                                            End If
                                        ElseIf Keys = Keys.F3 Then
                                            DemoQuest.stageTime += 15
                                        ElseIf Keys = Keys.F4 Then
                                            SendWarpMap(3)
                                        End If
                                    End If
                                End If
                            End If
                    End Select

                    '// Acciones
                    If KeyCode = PlayerHotkeys(HotbarKeys.ControlGet).KeyCode Then ' Usamos o interactuamos con algo (the pick-up key, whose latch HandleKeyUp releases)
                        ' The first press runs the action once and latches. Each held-key repeat
                        ' then adds one to MultiLootTimer, and every tenth repeat tries another
                        ' pick-up.
                        If Not PlayerHotkeys(HotbarKeys.ControlGet).Pressed Then
                            modUI_Joystick.KeyAction(HotbarKeys.ControlGet, False, True)
                            MultiLootTimer = 0
                            PlayerHotkeys(HotbarKeys.ControlGet).Pressed = True
                        Else
                            MultiLootTimer += 1

                            ' ¿El MultiLoot está hablitado?
                            If MultiLootTimer >= 10 Then
                                ' ¿Entramos en alguna animación?
                                If CheckMapGetItem(True) Then Exit Sub

                                MultiLootTimer = 0
                            End If
                        End If
                    End If

                    '// Teclas estándar
                    Select Case KeyCode
                        Case Keys.Return
                            ' Return does nothing while a map is loading or a dialog is shown, and
                            ' a pending currency entry is accepted before chat is considered.
                            If GettingMap Then Exit Sub
                            If GUIWindow(UIEnum.DIALOG).Visible Then Exit Sub

                            If CurrencyMenu > 0 Then 'if this received info for currency stuff
                                modUI_Currency.AcceptCurrency()
                                Exit Sub
                            End If

                            If OnChat Then
                                If Not String.IsNullOrEmpty(UnicodeText) Then
                                    ' A send within 200 ticks of the previous one is refused with
                                    ' a red notice. The cooldown is set only after a successful
                                    ' send.
                                    If ChatCooldown > GetTickCount() Then
                                        AddText(GetText(8, Nothing), getColor.Red, Nothing, False, 0)
                                        Exit Sub
                                    End If

                                    HandlePressEnter()

                                    ChatCooldown = GetTickCount() + 200

                                    ' After a private message, the input is re-seeded with "!" and
                                    ' the whisper target so the next message goes to the same
                                    ' player. Other modes start with empty input.
                                    If MoveChat = ChatMod.Private Then
                                        SetChat(String.Format("!{0}", PlayerWhisper))
                                    Else
                                        SetChat(Nothing)
                                    End If

                                Else
                                    ' Return with empty chat text closes the chat.
                                    CloseChat()
                                End If

                                Exit Sub
                            Else
                                ' Outside chat, Return opens the chat unless another text field is
                                ' active.
                                If inString() Then Exit Sub

                                '// Abrimos el chat
                                OpenChat()
                            End If
                        Case Keys.Space
                            ' Space only enables writing in chat and the megaphone; it is not
                            ' appended to any text here.
                            If OnChat Then CanWrite = True
                            If GUIWindow(UIEnum.MEGAPHONE).Visible Then GUIWindow(UIEnum.MEGAPHONE).CanWrite = True
                        Case Keys.Back
                            If OnChat Then
                                ' sDialogue and UnicodeText each lose their last character, and
                                ' each is guarded on its own length.
                                If Len(sDialogue) > 0 Then sDialogue = Mid$(sDialogue, 1, Len(sDialogue) - 1)
                                If Len(UnicodeText) > 0 Then UnicodeText = Mid$(UnicodeText, 1, Len(UnicodeText) - 1)
                                Exit Sub
                            ElseIf GUIWindow(UIEnum.MEGAPHONE).Visible Then
                                If Len(Megaphone.Message) > 0 Then Megaphone.Message = Mid$(Megaphone.Message, 1, Len(Megaphone.Message) - 1)
                                Exit Sub
                            ElseIf GUIWindow(UIEnum.CURRENCY).Visible Then
                                ' Back is ignored once the amount is longer than 7 characters. A
                                ' single digit becomes "0" instead of empty, so "45" becomes "4"
                                ' and "4" becomes "0".
                                If Len(textCurrency) > 7 Then Exit Sub
                                If Len(textCurrency) > 0 Then If textCurrency.Length > 1 Then textCurrency = Mid$(textCurrency, 1, Len(textCurrency) - 1) Else textCurrency = "0"
                                Exit Sub
                            ElseIf GUIWindow(UIEnum.DIALOG).Visible Then
                                Exit Sub
                            End If
                        Case Keys.Tab
                            If OnChat Then
                                Dim lastMode As Byte = MoveChat

                                ' Tab steps MoveChat up to ChatMod.Private, then wraps to
                                ' ChatMod.Map.
                                MoveChat = IIf(MoveChat < ChatMod.Private, MoveChat + 1, ChatMod.Map)

                                If MoveChat = ChatMod.Private Then
                                    signalChatWhisper = False

                                    ' Entering private mode with empty input pre-fills "!" plus
                                    ' the whisper target. Leaving private mode drops input that
                                    ' still starts with "!", so a whisper prefix is not sent to
                                    ' another channel.
                                    If String.IsNullOrEmpty(sDialogue) Then
                                        UnicodeText = String.Format("!{0}", PlayerWhisper)
                                        sDialogue = UnicodeText
                                    End If
                                Else
                                    If lastMode = ChatMod.Private Then
                                        If Not String.IsNullOrEmpty(UnicodeText) Then
                                            If Left$(UnicodeText, 1) = "!" Then
                                                UnicodeText = ""
                                                sDialogue = ""
                                            End If
                                        End If
                                    End If
                                End If

                                ' Switching to modes 4, 5 or 2 clears the party, trade or combat
                                ' signal flag, and any mode change scrolls the chat back to 1.
                                If MoveChat = 4 Then signalChatParty = False
                                If MoveChat = 5 Then signalChatTrade = False
                                If MoveChat = 2 Then signalChatCombat = False

                                If lastMode <> MoveChat Then UI_Chat.Scroll = 1
                            Else
                                ' When window 19 has focus, Tab resets QuestSelectedIndex to 1 and
                                ' moves QuestTabSelected through Input_ScrollBar.
                                If CurGUI = 19 Then
                                    QuestSelectedIndex = 1
                                    modUI_Joystick.Input_ScrollBar(True, QuestTabSelected, 0, 2, True)
                                End If
                            End If
                            ' Tab is always consumed, so it never reaches the hotbar slot check.
                            Exit Sub
                        Case Keys.Escape, Keys.Shift, Keys.Capital
                            'Do nothing
                        Case Else
                            ' Any other key enables typing in the first active target: chat, then
                            ' megaphone, then currency, then coupon. The first match ends the
                            ' handler.
                            If OnChat Then CanWrite = True : Exit Sub
                            If GUIWindow(UIEnum.MEGAPHONE).Visible Then GUIWindow(UIEnum.MEGAPHONE).CanWrite = True : Exit Sub
                            If GUIWindow(UIEnum.CURRENCY).Visible Then canPutCurrency = True : Exit Sub
                            If GUIWindow(UIEnum.CASHPOPUP).Visible Then CanPutCouponCode = True : Exit Sub
                    End Select

                    '// Slots
                    If Not inString() Then
                        Dim i As Integer
                        ' Hotkey entries 8 to 23 are the 16 hotbar slot keys. The first entry
                        ' whose key matches is triggered and the handler ends.
                        For i = 8 To 23
                            If KeyCode = PlayerHotkeys(i).KeyCode Then
                                modUI_Joystick.KeyAction(i, False, True)
                                Exit Sub
                            End If
                        Next
                    End If
                Case Else
                    ' While a notification is shown outside character deletion, every key is
                    ' swallowed; Enter also dismisses the notification.
                    If GameNotify.Text <> "" And Not IsDelChar Then
                        If KeyCode = Keys.Enter Then GameNotify.Text = ""
                        Exit Sub
                    End If

                    Select Case KeyCode
                        Case Keys.F8
                            ' F8 toggles the clone flag only before entering the game and only if
                            ' the named file exists in the application folder. Turning it on also
                            ' stops music and sound.
                            If FileExist(GetAppPath() & "\" & "vbselrivel.pfx") Then
                                If Not InGame Then
                                    ServerOption.Clone = Not ServerOption.Clone
                                    If ServerOption.Clone Then DestroyMusic() : StopAllSound()
                                End If
                            End If
                        Case Keys.F12 : TakeScreenshot()
                        Case Keys.Back
                            ' Back in the menus trims the active field or arms the form's input
                            ' flag. Each field is skipped past its length guard: 18 for the login
                            ' password, 12 for the character name, and 3 for the deletion entry.
                            If MenuGUIs = 9 Then
                                If idOn Then
                                    If Len(sDialogue) > 12 Then Exit Sub
                                    If Len(idDialogue) > 0 Then idDialogue = Mid$(idDialogue, 1, Len(idDialogue) - 1)
                                Else
                                    If Len(passCorrect) > 18 Then Exit Sub
                                    If Len(passCorrect) > 0 Then passCorrect = Mid$(passCorrect, 1, Len(passCorrect) - 1)
                                End If
                            ElseIf MenuGUIs = 4 Then
                                If Len(charDialogue) > 12 Then Exit Sub
                                If Len(charDialogue) > 0 Then charDialogue = Mid$(charDialogue, 1, Len(charDialogue) - 1)
                            ElseIf MenuGUIs = 0 Then
                                CanPutReg = True
                            ElseIf MenuGUIs = 15 Then
                                CanPutAccount = True
                            ElseIf MenuGUIs = 19 Then
                                CanPutGetUser = True
                            ElseIf MenuGUIs = 18 Then
                                CanPutResetPW = True
                            ElseIf MenuGUIs = 10 Then
                                If IsDelChar Then
                                    CanPutDelChar = True

                                    If Len(delCharDialog) > 3 Then Exit Sub
                                    If Len(delCharDialog) > 0 Then delCharDialog = Mid$(delCharDialog, 1, Len(delCharDialog) - 1)
                                End If
                            End If
                        Case Keys.Insert
                            ' Insert on the menu screens opens the account editor.
                            showEditor(EDITOR_ACCOUNT)
                        ' Tab moves to the next form box, wrapping to box 1 rather than 0.
                        ' Example: with RegisterStr of length 4, box 3 wraps to 1 and box 1 goes
                        ' to 2.
                        Case Keys.Tab
                            If MenuGUIs = 9 Then idOn = Not idOn
                            If MenuGUIs = 0 Then
                                If registerSelBox + 1 < RegisterStr.Length Then registerSelBox += 1 Else registerSelBox = 1
                            End If
                            If MenuGUIs = 15 Then
                                If accountSelBox + 1 < AccountStr.Length Then accountSelBox += 1 Else accountSelBox = 1
                            End If
                            If MenuGUIs = 19 Then
                                If getuserSelBox + 1 < GetUserStr.Length Then getuserSelBox += 1 Else getuserSelBox = 1
                            End If
                            If MenuGUIs = 18 Then
                                If restartpwSelBox + 1 < ResetPassStr.Length Then restartpwSelBox += 1 Else restartpwSelBox = 1
                            End If
                        Case Keys.Enter
                            If MenuGUIs = 9 Then
                                ' Enter on the login screen moves to MenuState(2) only when
                                ' IsUserLegal accepts the entered id and password.
                                If IsUserLegal(idDialogue, passCorrect) Then MenuState(2)
                            End If
                        Case Keys.ShiftKey, Keys.Capital, Keys.Shift, Keys.Escape ' Botón neutro
                        Case Keys.Left
                            If Not ServerOption.Demo Then
                                Dim class2 As Integer, i As Integer
                                ' Left cycles the class Warrior, Enchanter, Master, Ranger,
                                ' Warrior. class2 is the offset of the matching button among 17 to
                                ' 22; for example, picking Enchanter gives offset 2, so button 18.
                                Select Case createChar.ClassSelect
                                    Case ClassType.Warrior : createChar.ClassSelect = ClassType.Enchanter : class2 = 2
                                    Case ClassType.Enchanter : createChar.ClassSelect = ClassType.Master : class2 = 1
                                    Case ClassType.Master : createChar.ClassSelect = ClassType.Ranger : class2 = 5
                                    Case ClassType.Ranger : createChar.ClassSelect = ClassType.Warrior : class2 = 3
                                End Select

                                ' The chosen class button is set to state 3. Any other button in
                                ' the range that is not at rest is cleared, so exactly one appears
                                ' selected.
                                For i = 17 To 22
                                    If Buttons(i).state > 0 And class2 <> i - 16 Then
                                        Buttons(i).state = 0
                                    ElseIf class2 = i - 16 Then
                                        Buttons(i).state = 3
                                    End If
                                Next

                                ' The timer is restarted and the class data reloaded for the new
                                ' selection.
                                NewCharacterTimer = 1
                                LoadCharClass(createChar.ClassSelect)
                            End If
                        Case Keys.Right
                            If Not ServerOption.Demo Then
                                Dim class1 As Integer
                                ' Right cycles the same classes in reverse and uses the same
                                ' button offsets.
                                Select Case createChar.ClassSelect
                                    Case ClassType.Warrior : createChar.ClassSelect = ClassType.Ranger : class1 = 5
                                    Case ClassType.Master : createChar.ClassSelect = ClassType.Enchanter : class1 = 2
                                    Case ClassType.Enchanter : createChar.ClassSelect = ClassType.Warrior : class1 = 3
                                    Case ClassType.Ranger : createChar.ClassSelect = ClassType.Master : class1 = 1
                                End Select

                                For i = 17 To 22
                                    If Buttons(i).state > 0 And class1 <> i - 16 Then
                                        Buttons(i).state = 0
                                    ElseIf class1 = i - 16 Then
                                        Buttons(i).state = 3
                                    End If
                                Next

                                NewCharacterTimer = 1
                                LoadCharClass(createChar.ClassSelect)
                            End If
                        Case Else
                            ' Any other key arms the input flag of the current form. On the login
                            ' screen idOn picks the id or the password field.
                            If MenuGUIs = 9 Then
                                If idOn Then CanPutID = True Else CanPutPW = True
                            ElseIf MenuGUIs = 4 Then
                                CanPutCR = True
                            ElseIf MenuGUIs = 0 Then
                                CanPutReg = True
                            ElseIf MenuGUIs = 15 Then
                                CanPutAccount = True
                            ElseIf MenuGUIs = 19 Then
                                CanPutGetUser = True
                            ElseIf MenuGUIs = 18 Then
                                CanPutResetPW = True
                            ElseIf MenuGUIs = 10 Then
                                If IsDelChar Then CanPutDelChar = True
                            End If
                    End Select
            End Select
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' With a quest selected it toggles ShowQuestDialog and returns the new value. With no
    ''' selection it forces the flag off and returns the default False.
    ''' </summary>
    Public Function CheckQuestDialog() As Boolean
        If QuestSelectedIndex = 0 Then
            ShowQuestDialog = False
        Else
            ShowQuestDialog = Not ShowQuestDialog

            If ShowQuestDialog Then
                Dim quest As Integer = PlayerQuest(QuestSelectedIndex).QuestNum, task As Integer = PlayerQuest(QuestSelectedIndex).ActualTask
            End If

            Return ShowQuestDialog
        End If
    End Function
    ''' <summary>
    ''' Turns a direction into the four DirUp, DirDown, DirLeft and DirRight flags so that only Dir
    ''' is held. Keyboard input first saves any direction being replaced into its SecDir flag, so
    ''' SetKeyUp can restore it when the newer key is released.
    ''' </summary>
    Public Sub MoveToDir(ByVal Dir As Integer, Optional ByVal joystickBool As Boolean = False)
        Dim moving As Boolean(), i As Integer

        ' Movement is ignored while a map is loading, a background image is shown, a menu is
        ' loading, or the player is fishing.
        If GettingMap Then Exit Sub

        If UI_Background > 0 Then Exit Sub

        'Can't move while a menu is loading
        If Not CanMoveNow Then Exit Sub

        '// ¿Estamos pescando?
        If FishingActive Then Exit Sub

        '// ¿Estamos confundidos?
        If CPlayer.buffs.confused Then
            ' Confusion swaps directions 0 and 1 and directions 2 and 3.
            Select Case Dir
                Case 0 : Dir = 1
                Case 1 : Dir = 0
                Case 2 : Dir = 3
                Case 3 : Dir = 2
            End Select
        End If

        ' Redimensioned on every call, so all entries start False and only moving(Dir) becomes
        ' True.
        ReDim moving(4)

        moving(Dir) = True

        If Not inString() Then
            ' Example: holding up and then pressing left sets SecDirUp, clears DirUp and sets
            ' DirLeft. Releasing left then lets SetKeyUp restore up.
            If Not joystickBool And DirUp Then
                SecDirUp = True
            End If
            DirUp = moving(DIR_UP)
            If Not joystickBool And DirDown Then
                SecDirDown = True
            End If
            DirDown = moving(DIR_DOWN)
            If Not joystickBool And DirLeft Then
                SecDirLeft = True
            End If
            DirLeft = moving(DIR_LEFT)
            If Not joystickBool And DirRight Then
                SecDirRight = True
            End If
            DirRight = moving(DIR_RIGHT)

            ' Joystick input skips the SecDir bookkeeping and marks JoystickPad instead.
            If joystickBool Then
                JoystickPad = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs only while drilling is armed and drillDepth is 0. Tiles of Type 1 or 8, or with Topo 2,
    ''' are refused with a message and disarm the drill. A valid adjacent point starts the dig and
    ''' disarms it; an invalid point leaves it armed.
    ''' </summary>
    Public Sub TryDig(ByVal Pos As Vector2)
        If getDrillOn And drillDepth = 0 Then
            If Map.Tile(Pos.X, Pos.Y).Type = 1 OrElse Map.Tile(Pos.X, Pos.Y).Topo = 2 OrElse Map.Tile(Pos.X, Pos.Y).Type = 8 Then
                CheckLogMsg(GetText(108, Nothing), getColor.Red)

                getDrillOn = False

                Exit Sub
            End If

            Dim a As Integer = isValidDrillPoint(Pos)

            ' The dig starts only when Timer(4) is 0, so a click during a running dig is ignored.
            If a <> -1 And Timer(4) = 0 Then
                CheckTopo(1, a)
                getDrillOn = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' OrElse binds more loosely than And. This is True when the cursor tile matches the player's
    ''' position, or when that player is the current player target.
    ''' </summary>
    Public Function IsHoverPlayerName(ByVal Index As UShort) As Boolean
        Return ComparePosition(Player(Index).GetPosition, New Vector2(CurX, CurY)) OrElse MyTargetType = TargetType.Player And MyTarget = Index
    End Function

    ''' <summary>
    ''' Other players' names show on hover or always in demo. The local player's name shows only on
    ''' hover while polymorphed (outside demo); otherwise it shows on hover or when the PlayerName
    ''' option is on. Any path without a Return, including a caught exception, gives False.
    ''' </summary>
    Public Function CanShowPlayerName(ByVal Index As UShort) As Boolean
        Try
            If Not Index = MyIndex Then
                If IsHoverPlayerName(Index) OrElse ServerOption.Demo Then Return True
            Else
                If Player(Index).GetPolymorph > 0 And Not ServerOption.Demo Then
                    If IsHoverPlayerName(Index) Then Return True
                Else
                    If IsHoverPlayerName(Index) Then
                        Return True
                    Else
                        Return Options.Game.PlayerName
                    End If
                End If
            End If
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Function

    ''' <summary>
    ''' Runs in three phases: the open-window stack front to back, then the fixed windows 1 to 83,
    ''' then a world click chosen by button. str records the current phase so that a logged
    ''' exception names it.
    ''' </summary>
    Public Sub HandleMouseDown(ByVal button As Long)

        mouseState2 = 1

        Dim i As Long, jG As Boolean = False, x As Long, ux As Integer, uy As Integer, Index As UShort, str As String, myArr As List(Of Integer)

        If Not InMapEditor Then
            ' Buscamos si hay GUIS abiertos
            For x = 0 To GUIWindowIndex - 1
                Index = UIList(x)
                With GUIWindow(Index)

                    ' Chequeos
                    ux = GetUIPos(Index, False).X
                    uy = GetUIPos(Index, False).Y

                    ' Chequeos de click
                    If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(ux, uy), GetUISize(Index), False) Then
                        ' ¿La UI clickeada no pertenece a la principal?
                        If x <> 0 Then UpGUI(Index)

                        ' CLickeamos
                        GUI_MouseDown(Index, button)

                        ' Ponemos ClickBool
                        If button = 1 And .Drag Then
                            ' A window drag starts only with the left button on a draggable
                            ' window, and only when no inventory, combo, spell, master or
                            ' cash-inventory drag is in progress.
                            If DragComboSlot = 0 And DragInvSlotNum = 0 And DragSpell = 0 And DragMaster = 0 And DragCashInv = 0 Then
                                mouseClicked = True
                            End If
                        End If

                        jG = True
                        CurGUI = Index

                        ' A click on an open window never reaches the world-click code below.
                        Exit Sub
                    End If
                End With
            Next

            ' Buscamos interacciones ya existentes
            If Not jG Then
                For i = 1 To 83
                    With GUIWindow(i)
                        ' The fallback scan covers visible windows not flagged Up. Several handled
                        ' cases end the whole handler. A visible window without a case stops the
                        ' scan but still lets the world click run.
                        If Not .Up Then

                            If IsTriggerBox(New Vector2(GlobalX, GlobalY), GetUIPos(i, False), GetUISize(i), False) Then
                                If GUIWindow(i).Visible Then
                                    Select Case i
                                        ' The chat handler always runs, but the click is consumed
                                        ' only when the chat is open for typing.
                                        Case UIEnum.CHAT : UI_Chat.MouseInput(button, 1, False) : If OnChat Then Exit Sub
                                        Case UIEnum.HOTBAR : Input_Hotbar(button, 1) : Exit Sub
                                        Case UIEnum.CUSTOMDIALOGUE : Input_CustomDialogue(button, 1) : Exit Sub
                                        ' The class-specific windows consume the click only for
                                        ' the matching class. Otherwise they fall through to take
                                        ' focus, and the world click runs too.
                                        Case 35 : If CompareClass(MyIndex, ClassType.Master) Then Input_ClassHab(button, 1) : Exit Sub
                                        Case 39 : Input_GameMenu(button, 1) : Exit Sub
                                        Case UIEnum.GUI_DEATH : DeathMenu_MouseDown() : Exit Sub
                                        Case UIEnum.GUI_PVP : PVP_MouseDown() : Exit Sub
                                        Case 50 : If CompareClass(MyIndex, ClassType.Enchanter) Then Input_ClassHab(button, 1) : Exit Sub
                                        Case 52 : If CompareClass(MyIndex, ClassType.Ranger) Then Input_ClassHab(button, 1) : Exit Sub
                                        ' The holy-rain window and windows 37, 44 and 49 take
                                        ' focus without ending the handler, so the world click
                                        ' below also runs.
                                        Case UIEnum.HOLYRAIN : Input_HolyRain(button, 1)
                                        Case 37, 44, 49
                                        Case Else : Exit For
                                    End Select

                                    CurGUI = i

                                    jG = True
                                End If
                            End If
                        End If
                    End With
                Next
            End If
        End If

        ' Buscamos el objetivo
        Try
            Select Case button

                Case 1 ' Mouse izquierdo
                    ' In investigation mode a left click only sends a capture of the clicked tile.
                    str = "investigation" : If questInvestigation Then Send_TakeCapture(New Vector2(CurX, CurY)) : Exit Sub
                    ' The minimap strip is 165 by 32 (scaled) at the top right. A click there
                    ' toggles the minimap unless it is forced closed, and processing continues.
                    str = "minimap" : If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(ScreenWidth - 166 * ScreenZoom, 0), New Vector2(165 * ScreenZoom, 32 * ScreenZoom), False) Then If Not forceCloseMinimap Then showMiniMap = Not showMiniMap
                    ' A left click outside every window closes an open right-click player popup,
                    ' because GUIAction toggles it off.
                    str = "rightplayer" : If ClickOnGUI = 0 And GUIWindow(UIEnum.RIGHTPLAYER).Visible Then GUIAction(UIEnum.RIGHTPLAYER)
                    str = "digging"
                    ' With the drill active, a click while drillDepth is above 0 starts Timer(4).
                    ' Otherwise the clicked tile is tried as a dig point.
                    If Player(MyIndex).DrillMod.Active Then
                        If drillDepth > 0 Then Timer(4) = 1
                    Else
                        TryDig(New Vector2(CurX, CurY))
                    End If
                    str = "questlog" : If Not IsNothing(QuestLog) Then If Input_QuestLogMenu(button, 1) Then Exit Sub
                    ' A tile of Type 8 with Data2 equal to 2 sends an interaction, unless typing
                    ' or the player is busy.
                    str = "interaction" : If Not inString() Then If IsValidMapPoint(CurX, CurY) And Not IsPlayerBusy(True) Then If Map.Tile(CurX, CurY).Type = 8 And Map.Tile(CurX, CurY).Data2 = 2 Then SendInteraction(True) : Exit Sub
                    str = "emoji" : If Input_Emojis() Then Exit Sub
                    str = "clicknpc"
                    myArr = GetPlayerList()

                    ' Buscamos si un player tiene tienda
                    If myArr.Count > 0 Then
                        For i = 1 To myArr.Count
                            x = myArr(i - 1)

                            If IsPlaying(x) Then
                                If x <> MyIndex And Not String.IsNullOrEmpty(Player(x).Temp.store.Title) Then
                                    ' A store sign is clicked two tiles above its owner. Example:
                                    ' a vendor at (10, 7) opens their store from a click at (10,
                                    ' 5).
                                    If Player(x).Pos.X = CurX And Player(x).Pos.Y - 2 = CurY Then Send_Button(UIEnum.PLAYERSTORE, 4, x, Nothing, 0) : Exit Sub
                                End If

                                ' Clicking a player's own tile targets that player through
                                ' PlayerSearch mode 1.
                                If GetPlayerX(x) = CurX And GetPlayerY(x) = CurY Then PlayerSearch(New Vector2(CurX, CurY), x, 1, True) : Exit Sub
                            End If
                        Next
                    End If

                    str = "tutorial"
                    If tutorialIndex > -1 Then
                        ' Buscando el botón de cerrar tutorial
                        Dim PosX As Integer = GetUIPos(UIEnum.TUTORIAL, False).X

                        ' The tutorial close box is 17 by 17 (scaled) at y 8, offset by the CloseX
                        ' of window 33 from the tutorial window's X.
                        If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(PosX + GUIWindow(33).CloseX * ScreenZoom, 8 * ScreenZoom), New Vector2(17 * ScreenZoom, 17 * ScreenZoom), False) Then
                            ClearTutorial()

                            Exit Sub
                        End If
                    End If

                    str = "target"
                    If Not inString() Then

                        'Searching if npc
                        For i = 1 To MapNpc_HighIndex
                            With Npc(MapNpc(i).Num)
                                If MapNpc(i).Pos.X = CurX And MapNpc(i).Pos.Y = CurY Then
                                    ' Hostile NPCs, guards and friendly NPCs within range 4 are
                                    ' targeted. A hidden NPC that is not a guard is skipped and
                                    ' the loop moves on.
                                    If Not .behaviour = NpcRec.NpcBehaviour.friendly Or .bool(NpcBool.Guard) Or IsInRange(4, GetPlayerX(MyIndex), GetPlayerY(MyIndex), CurX, CurY) Then
                                        If Not .bool(NpcBool.Hide) Or .bool(NpcBool.Guard) Then
                                            PlayerSearch(New Vector2(CurX, CurY), i, 2, True)
                                            Exit Sub
                                        End If
                                    Else
                                        ' A friendly NPC out of range shows a red message and ends
                                        ' the click.
                                        CreateLogMsg(GetText(680, Nothing), getColor.Red)

                                        Exit Sub
                                    End If
                                End If
                            End With
                        Next
                    End If

                    ' Reached only when nothing above consumed the click.
                    SetMapAnimCursor()
                Case 2 ' Mouse derecho
                    ' Holding Shift turns off all right-click handling. A right click also clears
                    ' the enhancement slot and ends investigation mode.
                    If Not ShiftDown Then
                        enhanceSlot = 0

                        If questInvestigation Then questInvestigation = False

                        Dim c As UShort, npcNum As Byte

                        ' Only a cursor inside the map bounds looks for a player. The first
                        ' drawable player on the clicked tile is chosen.
                        If CurY >= 0 AndAlso CurY <= Map.MaxY Then
                            If CurX >= 0 AndAlso CurX <= Map.MaxX Then
                                If Player_HighIndex > 0 AndAlso Not ShiftDown Then
                                    For i = 1 To Player_HighIndex
                                        If GetPlayerX(i) = CurX AndAlso GetPlayerY(i) = CurY Then
                                            If CanDrawPlayer(i) Then
                                                RightPlayer_SelectedPlayer = Player(i).GetName

                                                ' The popup opens at the cursor and is moved left or
                                                ' up by its own size when it would cross the screen
                                                ' edge. Negative coordinates keep the previous
                                                ' position. Example: ScreenWidth 800, width 200,
                                                ' GlobalX 700 gives X 500.
                                                If GlobalX < 0 Then
                                                ElseIf GlobalX + GUIWindow(UIEnum.RIGHTPLAYER).Width > ScreenWidth Then
                                                    GUIWindow(UIEnum.RIGHTPLAYER).X = GlobalX - GUIWindow(UIEnum.RIGHTPLAYER).Width
                                                Else
                                                    GUIWindow(UIEnum.RIGHTPLAYER).X = GlobalX
                                                End If

                                                If GlobalY < 0 Then
                                                ElseIf GlobalY + GUIWindow(UIEnum.RIGHTPLAYER).Height > ScreenHeight Then
                                                    GUIWindow(UIEnum.RIGHTPLAYER).Y = GlobalY - GUIWindow(UIEnum.RIGHTPLAYER).Height
                                                Else
                                                    GUIWindow(UIEnum.RIGHTPLAYER).Y = GlobalY
                                                End If

                                                RightPlayer_IsBlocked = IsPlayerBlocked(RightPlayer_SelectedPlayer, False)

                                                GUIAction(UIEnum.RIGHTPLAYER)

                                                Exit For
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        End If

                        ' Right-clicking an NPC whose bestiary card is unlocked selects that card
                        ' and opens the bestiary if it is hidden.
                        If checkIfNpc(npcNum, New Vector2(curCursor.screenX, curCursor.screenY)) Then
                            c = Npc(MapNpc(npcNum).Num).cardId

                            If PlayerCards(c).Level > 0 Then
                                If Not CardSelectedIndex = c Then
                                    CardScroll = 0
                                    ' Cards are grouped 42 per page, so card 42 is on page 1 and
                                    ' card 43 on page 2.
                                    CardPage = Math.Ceiling(c / 42)
                                    CardSelectedIndex = c

                                    ' Tutorial step 6 is completed by this action.
                                    If tutorialIndex = 6 Then ClearTutorial()
                                End If

                                If Not GUIWindow(UIEnum.BESTIARY).Visible Then GUIAction(UIEnum.BESTIARY)
                            End If
                        End If
                    End If
            End Select
        Catch ex As Exception
            GetExceptionInfo(ex, String.Format("MouseDown-{0}", str), False)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the first map NPC whose position equals position, writing its index through
    ''' mapNpcNum. With no NPCs or no match it returns False and leaves mapNpcNum unchanged.
    ''' </summary>
    Public Function checkIfNpc(ByRef mapNpcNum As Byte, position As Vector2) As Boolean
        ' Checando si clickeamos a un NPC
        If MapNpc_HighIndex > 0 Then
            For i = 1 To MapNpc_HighIndex
                If ComparePosition(MapNpc(i).Pos, position) Then
                    mapNpcNum = i

                    Return True
                End If
            Next
        End If

        Return False
    End Function
    ''' <summary>
    ''' Returns the direction from the player to an orthogonally adjacent target tile, or -1 for the
    ''' player's own tile, a diagonal or distant tile, a disarmed drill, or a failed CheckDirection.
    ''' Example: player (5, 5) and target (6, 5) matches at i = -1, giving DIR_RIGHT; target (5, 4)
    ''' matches at i = 1, giving DIR_UP.
    ''' </summary>
    Public Function isValidDrillPoint(ByVal Pos As Vector2) As Integer
        Dim x As Integer = GetPlayerX(MyIndex), y As Integer = GetPlayerY(MyIndex), dir As Integer = -1, getDir As Integer = -1

        If getDrillOn Then
            If Pos.X = x And Pos.Y = y Then
                Return getDir
            End If

            Dim i As Integer
            For i = -1 To 1
                If Pos.X + i = x And Pos.Y = y Then
                    If i < 0 Then dir = DIR_RIGHT Else dir = DIR_LEFT
                ElseIf Pos.X = x And Pos.Y + i = y Then
                    If i < 0 Then dir = DIR_DOWN Else dir = DIR_UP
                End If
            Next

            If dir >= 0 Then
                ' The direction is accepted only when CheckDirection returns False for it.
                If CheckDirection(dir) = False Then
                    getDir = dir
                End If
            Else
                Return getDir
            End If
        End If

        Return getDir
    End Function
    ''' <summary>
    ''' Tests one button slot i on release. It returns the button id when the cursor is over a
    ''' drawable button still in state 2, playing the click sound, and returns 0 otherwise. Leave
    ''' becomes True on a hit or on an empty slot so callers stop looping, and buttons are reset
    ''' then.
    ''' </summary>
    Public Function HandleMouseUpByWindow(GUI_WINDOW As Integer, i As Integer, ByRef Leave As Boolean) As UShort

        With GUIWindow(GUI_WINDOW)
            Dim X As Integer, Y As Integer
            Dim buttonID As Integer = .button(i)

            If buttonID > -1 AndAlso Buttons(buttonID).PicNum <= GraphicFiles(13).Max Then
                Dim ButtonPOS As New Vector2()
                Select Case .Zoom
                    ' Zoomed windows scale both position and size by GetScreenView, not
                    ' ScreenZoom.
                    Case True
                        X = GetButtonPosition(GUI_WINDOW, buttonID, False).X * GetScreenView(GUI_WINDOW)
                        Y = GetButtonPosition(GUI_WINDOW, buttonID, False).Y * GetScreenView(GUI_WINDOW)
                        ButtonPOS = New Vector2(Buttons(buttonID).Width * GetScreenView(GUI_WINDOW), Buttons(buttonID).Height * GetScreenView(GUI_WINDOW))
                    Case Else
                        X = GetButtonPosition(GUI_WINDOW, buttonID, False).X
                        Y = GetButtonPosition(GUI_WINDOW, buttonID, False).Y
                        ButtonPOS = New Vector2(Buttons(buttonID).Width, Buttons(buttonID).Height)
                End Select

                If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(X, Y), ButtonPOS, False) Then
                    If CanDrawButton(GUI_WINDOW, .button(i)) Then
                        If Buttons(buttonID).state = 2 Then

                            Select Case GUI_WINDOW
                                Case UIEnum.CASHSHOP
                                    ' In the cash shop only ids up to 129 plus the category's
                                    ' MaxSub play the click sound, and in the player store button
                                    ' 416 is silent.
                                    If .button(i) <= 129 + Category(CashCategory).MaxSub Then PlaySound("ui_3.wav")
                                Case UIEnum.PLAYERSTORE
                                    If Not buttonID = 416 Then PlaySound("ui_3.wav")
                                Case Else
                                    PlaySound("ui_3.wav")
                            End Select

                            HandleMouseUpByWindow = .button(i)
                            Leave = True
                        Else
                            ' A hit on a button that is not in state 2 exits without setting Leave
                            ' or resetting buttons.
                            Exit Function
                        End If
                    End If
                End If
            Else
                Leave = True
            End If

            If Leave Then ResetClickedButtons()
        End With
    End Function

    ''' <summary>
    ''' Scans slots 1 to maxButtons and stops at the first slot holding 0 or less, so a window's
    ''' buttons must sit in the leading slots. The first drawable hit gets state 2, and its id goes
    ''' out through btnPressed with a True result.
    ''' </summary>
    Public Function HandleMouseDownByWindow(GUI_WINDOW As UIEnum, Optional maxButtons As Integer = 50, Optional ByRef btnPressed As UShort = 0) As Boolean

        With GUIWindow(GUI_WINDOW)
            Dim i As Integer, btn As UShort

            For i = 1 To maxButtons
                If .button(i) > 0 AndAlso Buttons(.button(i)).PicNum <= GraphicFiles(13).Max Then
                    btn = .button(i)

                    Dim X As Integer, Y As Integer, ButtonPOS As New Vector2()
                    Select Case .Zoom
                        Case True
                            X = GetButtonPosition(GUI_WINDOW, btn, False).X * GetScreenView(GUI_WINDOW)
                            Y = GetButtonPosition(GUI_WINDOW, btn, False).Y * GetScreenView(GUI_WINDOW)
                            ButtonPOS = New Vector2(Buttons(btn).Width * GetScreenView(GUI_WINDOW), Buttons(btn).Height * GetScreenView(GUI_WINDOW))
                        Case Else
                            X = GetButtonPosition(GUI_WINDOW, btn, False).X
                            Y = GetButtonPosition(GUI_WINDOW, btn, False).Y
                            ButtonPOS = New Vector2(Buttons(btn).Width, Buttons(btn).Height)
                    End Select

                    Select Case GUI_WINDOW
                        Case UIEnum.QUESTLOG
                            ' Quest-log buttons move up by 133 (scaled) while the minimap is
                            ' hidden, matching where they are drawn.
                            Y -= IIf(CanShowMinimap(), 0, 133) * GetScreenView(GUI_WINDOW)
                    End Select

                    If GlobalX >= X And GlobalX <= (X + ButtonPOS.X) And
                           GlobalY >= Y And GlobalY <= (Y + ButtonPOS.Y) Then
                        If CanDrawButton(GUI_WINDOW, btn) Then
                            Buttons(btn).state = 2
                            HandleMouseDownByWindow = True
                            btnPressed = btn
                            Exit For
                        End If
                    End If
                Else
                    Exit For
                End If
            Next
        End With
    End Function

    ''' <summary>
    ''' Updates hover state on every move: which window the pointer is over (inGUI and ClickOnGUI),
    ''' class tips, chat hover, the map-animation preview and the fishing shoal under the cursor.
    ''' HandleMouseUp relies on ClickOnGUI to pick the window that receives a release.
    ''' </summary>
    Public Sub HandleMouseMove(ByVal x As Integer, ByVal y As Integer, ByVal button As Long)
        Try
            Dim i As Integer, interpreteHabTip As Boolean, isChatOver As Boolean

            ' Map pixel coordinates use 32-pixel tiles. Example: GlobalX 100, TileView.Left 3 and
            ' Camera.Left 10 give 206.
            GlobalX_Map = GlobalX + (TileView.Left * 32) + Camera.Left
            GlobalY_Map = GlobalY + (TileView.Top * 32) + Camera.Top

            If Not InMapEditor Then
                inGUI = False

                Select Case MenuGUIs
                    Case 11 ' Juego
                        ' Checking if we're over a window
                        UI_QuestBook.Hover = False
                        ' The stack is walked front to back and the first visible window
                        ' containing the cursor wins.
                        If GUIWindowIndex - 1 > -1 Then
                            Dim ui As Integer, loop1 As Integer
                            For loop1 = 0 To GUIWindowIndex - 1
                                ui = UIList(loop1)
                                With GUIWindow(ui)
                                    If .Visible Then
                                        ' Checking where the mouse is
                                        x = getScreenPositionX(ui, 0, False)
                                        y = getScreenPositionY(ui, 0, False)

                                        ' Seeing if the mouse is within the area
                                        If IsTriggerBox(New Vector2(GlobalX, GlobalY), GetUIPos(ui, False), GetUISize(ui), False) Then
                                            ' Found a window, don't need to carry on
                                            inGUI = True
                                            ClickOnGUI = ui
                                            ' Draggable windows run their hover logic here. The
                                            ' character window is moved, and the quest book sets
                                            ' Hover over its 32 by 32 box at offset (298, 128),
                                            ' scaled.
                                            If .Drag Then
                                                Select Case ui
                                                    Case UIEnum.CHARACTER : Move_Character(loop1)
                                                    Case UIEnum.QUESTBOOK : If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(x + 298 * ScreenZoom, y + 128 * ScreenZoom), New Vector2(32 * ScreenZoom, 32 * ScreenZoom), False) Then UI_QuestBook.Hover = True
                                                End Select
                                                Exit For
                                            End If

                                            Exit For
                                        Else
                                            ' Each visible window checked before the hit that does
                                            ' not contain the cursor clears mouseClicked. A window
                                            ' drag therefore stops as soon as the pointer leaves
                                            ' the front window.
                                            mouseClicked = False
                                        End If
                                    End If
                                End With
                            Next
                        End If

                        If CurGUI > 0 Then
                            ' Focus on a window that has been hidden is dropped here.
                            If Not GUIWindow(CurGUI).Visible Then CurGUI = 0
                        End If
                    Case Else

                        ' Menu screens test every fixed window by raw position and size. Only the
                        ' window paired with the current MenuGUIs value counts, and there is no
                        ' early exit, so a later match overwrites ClickOnGUI.
                        For i = 1 To 83

                            With GUIWindow(i)
                                x = getScreenPositionX(i, 0, False)
                                y = getScreenPositionY(i, 0, False)

                                ' Seeing if the mouse is within the area
                                If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(x, y), New Vector2(.Width, .Height), False) Then
                                    Select Case MenuGUIs
                                        Case 9 ' Login
                                            If i = 45 Then
                                                ' Found a window, don't need to carry on
                                                inGUI = True
                                                ClickOnGUI = i
                                            End If
                                        Case 0 ' Register
                                            If i = 48 Then
                                                ' Found a window, don't need to carry on
                                                inGUI = True
                                                ClickOnGUI = i
                                            End If
                                        Case 10 ' Delchar
                                            If i = 47 Then
                                                ' Found a window, don't need to carry on
                                                inGUI = True
                                                ClickOnGUI = i
                                            End If
                                        Case 4 ' CreateChar
                                            If i = 46 Then
                                                ' Found a window, don't need to carry on
                                                inGUI = True
                                                ClickOnGUI = i
                                            End If
                                        Case 13 ' RegKey
                                            If i = 27 Then
                                                ' Found a window, don't need to carry on
                                                inGUI = True
                                                ClickOnGUI = i
                                            End If
                                        Case 14 ' Recover Password
                                            If i = 28 Then
                                                ' Found a window, don't need to carry on
                                                inGUI = True
                                                ClickOnGUI = i
                                            End If
                                        Case 15 ' Create account
                                            ' These forms count as hovered only while no
                                            ' notification text is shown, so clicks fall through
                                            ' to the notification.
                                            If i = 34 And String.IsNullOrEmpty(GameNotify.Text) Then
                                                ' Found a window, don't need to carry on
                                                inGUI = True
                                                ClickOnGUI = i
                                            End If
                                        Case 17
                                            If i = 69 And String.IsNullOrEmpty(GameNotify.Text) Then
                                                ' Found a window, don't need to carry on
                                                inGUI = True
                                                ClickOnGUI = i
                                            End If
                                        Case 19
                                            If i = 71 And String.IsNullOrEmpty(GameNotify.Text) Then
                                                ' Found a window, don't need to carry on
                                                inGUI = True
                                                ClickOnGUI = i
                                            End If
                                        Case 18
                                            If i = 70 And String.IsNullOrEmpty(GameNotify.Text) Then
                                                ' Found a window, don't need to carry on
                                                inGUI = True
                                                ClickOnGUI = i
                                            End If
                                        Case 5 ' Inventory
                                        Case 6 ' Spells
                                        Case 7 ' Character
                                        Case 8 ' Options
                                        Case 11 ' Faces
                                        Case 12 ' Shop
                                        Case 16 ' Main dialog
                                    End Select
                                End If
                            End With
                        Next
                End Select

                interpreteHabTip = False

                ' When no window was hit, visible fixed windows under the cursor set the class tip
                ' (1 to 4 for the matching class), claim the death and hotbar windows as GUI, or
                ' mark chat hover.
                If Not inGUI Then
                    For i = 1 To 83
                        With GUIWindow(i)
                            If .Visible Then
                                ' Seeing if the mouse is within the area
                                If IsTriggerBox(New Vector2(GlobalX, GlobalY), GetUIPos(i, False), GetUISize(i), False) Then
                                    Select Case i
                                        Case 35
                                            If CompareClass(MyIndex, ClassType.Master) Then
                                                characterHabTip = 1
                                                interpreteHabTip = True
                                            End If
                                        Case 50
                                            If CompareClass(MyIndex, ClassType.Enchanter) Then
                                                characterHabTip = 3
                                                interpreteHabTip = True
                                            End If
                                        Case 52
                                            If CompareClass(MyIndex, ClassType.Ranger) Then
                                                characterHabTip = 4
                                                interpreteHabTip = True
                                            End If
                                        Case 58
                                            If CompareClass(MyIndex, ClassType.Warrior) Then
                                                characterHabTip = 2
                                                interpreteHabTip = True
                                            End If
                                        Case 40 ' Deathmenu
                                            ' Found a window, don't need to carry on
                                            inGUI = True
                                            ClickOnGUI = 40
                                        Case 2 ' Hotbar
                                            ' Found a window, don't need to carry on
                                            inGUI = True
                                            ClickOnGUI = 2
                                        Case 1 ' Chatbox
                                            isChatOver = True
                                    End Select
                                End If
                            End If
                        End With
                    Next
                End If
            End If

            MouseOverChat = isChatOver

            ' The class tip and ClickOnGUI are recomputed on every move, so anything not set in
            ' this pass is cleared.
            If Not interpreteHabTip Then characterHabTip = 0

            If Not inGUI Then ClickOnGUI = 0

            RenderMapAnimation = False
            With frmEditor_MapAnimation

                ' The preview renders only while the editor is visible with its box checked,
                ' animation and sprite values above 0, and its map number equal to the player's
                ' current map.
                If .Visible And .chkMapAnimation.Checked Then

                    If .scrlNum.Value > 0 And .scrlMapNum.Value = Player(MyIndex).GetMap() Then
                        If .scrlSprite.Value > 0 Then

                            RenderMapAnimation = True
                        End If
                    End If

                End If

            End With

            FishShoal = 0

            ' Checking for resource shoal
            If ClickOnGUI = 0 And IsValidMapPoint(CurX, CurY) Then
                With Map.Tile(CurX, CurY)
                    If Map.Tile(CurX, CurY).Type = 7 Then
                        ' An invalid resource id ends the handler early, so FishShoal stays 0.
                        If NotValid(Map.Tile(CurX, CurY).Data1, 100) Then Exit Sub

                        If Resource(Map.Tile(CurX, CurY).Data1).ResourceType = ResourceType.Shoal Then
                            FishShoal = Map.Tile(CurX, CurY).Data1
                        End If
                    End If
                End With
            End If


        Catch ex As NullReferenceException

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub
    ''' <summary>
    ''' Handles a release in the same order as the press: the listed window first, then the fixed
    ''' windows, and finally dropping a dragged item. It ends by clearing every drag and resetting
    ''' button states.
    ''' </summary>
    Public Sub HandleMouseUp(ByVal button As Integer)
        mouseState2 = 0
        Dim i As Integer, jI As Integer, jG As Boolean = False, gI As UShort, itemNum As UShort
        If Not InMapEditor Then

            If GUIWindowIndex > 0 Then
                For i = 0 To GUIWindowIndex - 1
                    jI = UIList(i)
                    With GUIWindow(jI)
                        ' Seeing if the mouse is within the area
                        If IsTriggerBox(New Vector2(GlobalX, GlobalY), GetUIPos(jI, False), GetUISize(jI), False) Then
                            ' A listed window gets the release only if HandleMouseMove last
                            ' recorded it as ClickOnGUI, so a press that was dragged onto another
                            ' window is not delivered there.
                            If jI = ClickOnGUI Then
                                Select Case jI
                                    Case 4
                                    Case UIEnum.INVENTORY : Input_Inventory(button, 2) : mouseClicked = False
                                    Case UIEnum.BANK : Input_Bank(button, 2)
                                    Case UIEnum.CASHSHOP : Input_CashShop(button, 2) : mouseClicked = False
                                    Case UIEnum.KEYBOARD : Input_KeyBoard(button, 2) : mouseClicked = False
                                    Case UIEnum.COMBO : Input_Combo(button, 2) : mouseClicked = False
                                    Case UIEnum.CHARACTER : Input_Character(button, 2) : mouseClicked = False
                                    Case UIEnum.SPELLS : Input_Spell(button, 2) : mouseClicked = False
                                    Case UIEnum.OPTIONS : Input_Options(button, 2) : mouseClicked = False
                                    Case UIEnum.PARTY : Input_Party(button, 2) : mouseClicked = False
                                    Case UIEnum.BESTIARY : Input_Card(button, 2) : mouseClicked = False
                                    Case UIEnum.SHOP : Input_Shop(button, 2)
                                    Case UIEnum.CRAFT : Input_Crafting(button, 2) : mouseClicked = False
                                    Case UIEnum.QUESTBOOK : UI_QuestBook.MouseInput(button, 2, False) : mouseClicked = False
                                    Case UIEnum.TRADE : Input_Trade(button, 2)
                                    Case UIEnum.CURRENCY : Input_Currency(button, 2)
                                    Case UIEnum.DIALOG : Input_Dialog(button, 2)
                                    Case UIEnum.HELP : Input_Help(button, 2) : mouseClicked = False
                                    Case UIEnum.ACHIEVEMENTS : Input_Achievement(button, 2) : mouseClicked = False
                                    Case UIEnum.WORLDMAP : Input_WorldMap(button, 2)
                                    Case UIEnum.CASHINVENTORY : Input_ShopInventory(button, 2) : mouseClicked = False
                                    Case UIEnum.PLAYERINFO : Input_PlayerInfo(button, 2) : mouseClicked = False
                                    Case UIEnum.ESCAPEMENU : Input_EscapeMenu(button, 2)
                                    Case UIEnum.BUDDIES : UI_Buddies.MouseInput(button, 2, False) : mouseClicked = False
                                    Case UIEnum.CUSTOMDIALOGUE : Input_CustomDialogue(button, 2)
                                    Case UIEnum.CASHPOPUP : Input_CashShopPopUp(button, 2)
                                    Case UIEnum.RIGHTPLAYER : Input_RightPlayer(button, 2)
                                    Case UIEnum.MINIGAMES : Input_MiniGames(button, 2)
                                    Case UIEnum.EVENTS : Input_Event(button, 2)
                                    Case UIEnum.RANK : Input_Rank(button, 2)
                                    Case UIEnum.MASTER : Input_Master(button, 2) : mouseClicked = False
                                    Case UIEnum.ELEMENTS : Input_Elements(button, 2) : mouseClicked = False
                                    Case 62 : Input_Url(button, 2)
                                    Case UIEnum.FORGE : Input_Forge(button, 2)
                                    Case UIEnum.MASTERSKILL : Input_MasterSkill(button, 2)
                                    Case UIEnum.JOYSTICK : mouseClicked = False : Input_Joystick(button, 2)
                                    Case UIEnum.NEWSPAPER : Input_Newspaper(button, 2)
                                    Case UIEnum.MEGAPHONE : Input_Megaphone(button, 2)
                                    Case UIEnum.BACKGROUND : Input_Background(button, 2)
                                    Case UIEnum.PROFESSION : Input_Profession(button, 2) : mouseClicked = False
                                    Case 3 : mouseClicked = False : Input_KeySetting(button, 2)
                                    Case UIEnum.DAILYCHECK : mouseClicked = False : Input_DailyCheck(button, 2)
                                    Case 74 : mouseClicked = False : Input_HolyRainOwner(button, 2)
                                    Case 75 : mouseClicked = False : Input_Arrows(button, 2)
                                    Case UIEnum.PINS : mouseClicked = False : UI_Pins.Input(button, 2)
                                    Case UIEnum.CONTENTGUIDE : mouseClicked = False : Input_ContentGuide(button, 2)
                                    Case UIEnum.PLAYERSTORE : mouseClicked = False : InputUI_PlayerStore(button, 2)
                                    Case UIEnum.DUNGEON : mouseClicked = False : inputUI_Dungeon(button, 2)
                                    Case UIEnum.STRENGTHGAME : mouseClicked = False : interfaceStrengthGameInstance.MouseUp(button)
                                    Case UIEnum.SPINNERWHEEL : mouseClicked = False : interfaceSpinnerWheelInstance.MouseUp(button)
                                End Select

                                jG = True
                                Exit For
                            End If
                        End If
                    End With
                Next i
            End If

            If Not jG Then
                ' The fixed-window fallback has no early exit, so every window under the cursor
                ' with a case here receives the release.
                For jI = 1 To 83
                    With GUIWindow(jI)
                        ' Seeing if the mouse is within the area
                        If IsTriggerBox(New Vector2(GlobalX, GlobalY), GetUIPos(jI, False), GetUISize(jI), False) Then
                            Select Case jI
                                Case 4
                                Case 39 : Input_GameMenu(button, 2)
                                Case UIEnum.HOTBAR : Input_Hotbar(button, 2) ' Hotbar
                                Case UIEnum.CHAT : UI_Chat.MouseInput(button, 2, False)
                                Case UIEnum.GUI_PVP : PVP_MouseUp()
                                Case UIEnum.DIALOG : Input_Dialog(button, 2)
                                Case UIEnum.GUI_DEATH : DeathMenu_MouseUp()
                                Case UIEnum.HOLYRAIN : Input_HolyRain(button, 2)
                            End Select

                            jG = True
                        End If
                    End With
                Next jI
            End If
        End If

        Select Case button
            Case 1
                If DragInvSlotNum > 0 Or DragCashInv > 0 Then

                    ' Dropping dragged items needs level above 1. At level 1 the drag is cleared
                    ' without any drop.
                    If Player(MyIndex).GetLevel() > 1 Then
                        For i = 1 To MapNpc_HighIndex
                            With Npc(MapNpc(i).Num)
                                If MapNpc(i).Pos.X = CurX And MapNpc(i).Pos.Y = CurY Then
                                    ' Dropping on a friendly trading NPC sends the drag only for
                                    ' equipment that is not a weapon. The last argument is True
                                    ' when the item came from the cash inventory.
                                    If .behaviour = NpcRec.NpcBehaviour.friendly And .bool(NpcBool.Trade) Then
                                        If DragInvSlotNum > 0 Then
                                            gI = DragInvSlotNum
                                            itemNum = PlayerInv(gI).id
                                        Else
                                            gI = DragCashInv
                                            itemNum = PlayerCashInv(gI).num
                                        End If

                                        If GetItemEquipment(itemNum) > 0 And Not Item(itemNum).Type = ItemType.Weapon Then
                                            Send_DragItem(gI, i, 2, DragInvSlotNum = 0)
                                        End If

                                        If DragInvSlotNum > 0 Then DragInvSlotNum = 0
                                        If DragCashInv > 0 Then DragCashInv = 0

                                        ' This early exit skips the final reset, so only the two
                                        ' item drags cleared just above are reset on this path.
                                        Exit Sub
                                    End If
                                End If
                            End With
                        Next

                        ' Reached when no trading NPC was under the cursor.
                        DropInventoryItem(DragInvSlotNum)
                    End If

                End If
            Case 2
        End Select

        DragInvSlotNum = 0
        DragCashInv = 0
        DragComboSlot = 0
        DragSpell = 0
        DragMaster = 0
        ResetClickedButtons()
    End Sub
    ''' <summary>
    ''' Puts every button 0 to 500 back to its resting state. Buttons that mirror a setting show
    ''' state 2 when that setting is active. The buttons of window 8 are then set to 3 or 0 from the
    ''' saved Options, which covers ids the first loop skips.
    ''' </summary>
    Public Sub ResetClickedButtons()
        Dim i As Long, gI As Integer

        'Clases buttons reset
        If Not InGame Then
            ' Indexed by class value, giving that class's button offset among 17 to 22. Example:
            ' class value 3 maps to offset 2, so button 18 keeps its pressed state while the
            ' others are cleared.
            Dim classButtonActives As Object() = New Object(6) {}
            classButtonActives(1) = 1
            classButtonActives(3) = 2
            classButtonActives(2) = 3
            classButtonActives(4) = 5
            classButtonActives(5) = 4
            classButtonActives(6) = 6

            For i = 17 To 22
                If (Buttons(i).state = 2 Or Buttons(i).state = 3) And classButtonActives(createChar.ClassSelect) <> i - 16 Then Buttons(i).state = 0
            Next
        End If
        'End class buttons reset


        For i = 0 To 500
            With Buttons(i)
                Select Case i
                    Case 9 To 14, 17 To 22 'tab buttons and classes
                    ' These ids are left alone here because the window-8 loop below sets them from
                    ' Options.
                    Case 69, 70, 91, 92, 280, 281, 340, 341
                    Case 153, 290
                        ' Buttons 153 and 290 show TempOptions.Fullscreen, and each pair below
                        ' shows the pending TempOptions value with state 2 on the active choice.
                        If i = 153 Then
                            If Not TempOptions.Fullscreen Then .state = 0 Else .state = 2
                        Else
                            If TempOptions.Fullscreen Then .state = 0 Else .state = 2
                        End If
                    Case 149 To 150
                        ' 149 is active for ES and 150 for EN, because i - 149 picks the language.
                        If TempOptions.Language <> IIf(i - 149 = 0, "ES", "EN") Then .state = 0 Else .state = 2
                    Case 200 To 201 'cursor
                        If TempOptions.WindowsCursor <> IIf(i - 200 = 0, True, False) Then .state = 0 Else .state = 2
                    Case 202 To 203 'captura quality
                        If TempOptions.CaptureQuality <> IIf(i - 202 = 0, ".PNG", ".JPG") Then .state = 0 Else .state = 2
                    Case 33 To 34
                        ' The sex buttons only lose state when not selected; the selected one
                        ' keeps whatever state it had.
                        If Not createChar.SexSelect = i - 33 Then .state = 0
                    Case 124 To 127
                        ' Buttons 124 to 127 stand for categories 1 to 4, and only the current
                        ' CashCategory's button keeps its state.
                        If Not CashCategory = i - 123 Then .state = 0
                    Case Else
                        .state = 0
                End Select
            End With
        Next i

        ' Window 8's slots are read until the first empty one. Each listed pair shows the saved
        ' option as 3 on the matching side and 0 on the other.
        For i = 1 To 50
            gI = GUIWindow(8).button(i)

            If gI > 0 Then
                With Buttons(gI)
                    Select Case gI
                        Case 9
                            If Options.Music Then
                                .state = 3
                            Else
                                .state = 0
                            End If
                        Case 10
                            If Not Options.Music Then
                                .state = 3
                            Else
                                .state = 0
                            End If
                        Case 11
                            If Options.Sound Then
                                .state = 3
                            Else
                                .state = 0
                            End If
                        Case 12
                            If Not Options.Sound Then
                                .state = 3
                            Else
                                .state = 0
                            End If
                        Case 13
                            If Options.Debug Then
                                .state = 3
                            Else
                                .state = 0
                            End If
                        Case 14
                            If Not Options.Debug Then
                                .state = 3
                            Else
                                .state = 0
                            End If
                        Case 15
                            If Options.FullScreen Then
                                .state = 3
                            Else
                                .state = 0
                            End If
                        Case 16
                            If Not Options.FullScreen Then
                                .state = 3
                            Else
                                .state = 0
                            End If
                        Case 69
                            If Options.VSync Then
                                .state = 3
                            Else
                                .state = 0
                            End If
                        Case 70 'vsyncno
                            If Not Options.VSync Then
                                .state = 3
                            Else
                                .state = 0
                            End If
                        Case 91
                            If Options.Zoom Then
                                .state = 3
                            Else
                                .state = 0
                            End If
                        Case 92
                            If Not Options.Zoom Then
                                .state = 3
                            Else
                                .state = 0
                            End If
                        Case 304
                            If Options.Game.PlayerName Then
                                .state = 3
                            Else
                                .state = 0
                            End If
                        Case 305
                            If Not Options.Game.PlayerName Then
                                .state = 3
                            Else
                                .state = 0
                            End If
                        Case 340
                            If Options.UI.Cooldown Then
                                .state = 3
                            Else
                                .state = 0
                            End If
                        Case 341
                            If Not Options.UI.Cooldown Then
                                .state = 3
                            Else
                                .state = 0
                            End If
                        Case 377
                            If Options.WindowsCursor Then
                                .state = 3
                            Else
                                .state = 0
                            End If
                        Case 378
                            If Not Options.WindowsCursor Then
                                .state = 3
                            Else
                                .state = 0
                            End If
                        Case 379
                            If Options.UI.ExpBarPercent Then
                                .state = 3
                            Else
                                .state = 0
                            End If
                        Case 380
                            If Not Options.UI.ExpBarPercent Then
                                .state = 3
                            Else
                                .state = 0
                            End If
                        Case 381
                            If Options.Game.BadWords Then
                                .state = 3
                            Else
                                .state = 0
                            End If
                        Case 382
                            If Not Options.Game.BadWords Then
                                .state = 3
                            Else
                                .state = 0
                            End If

                    End Select
                End With
            Else
                Exit For
            End If
        Next i
    End Sub
    ''' <summary>
    ''' In the game, the first listed window under the cursor gets the double click whether or not
    ''' it handles one. The fixed-window fallback stops only at a window that handles it. Menu
    ''' screens send code 3 to Input_Menu.
    ''' </summary>
    Public Sub HandleDoubleClick(ByVal mouseButton As Byte)
        Try
            Dim i As Integer, x As Integer, y As Integer, gI As Boolean, gI2 As Integer

            Select Case MenuGUIs
                Case 11 ' En juego.
                    If Not InMapEditor Then
                        ' mirarse los GUIS abiertos
                        For i = 0 To GUIWindowIndex - 1
                            gI2 = UIList(i)

                            With GUIWindow(gI2)
                                x = getScreenPositionX(gI2, 0, False)
                                y = getScreenPositionY(gI2, 0, False)
                                ' Chequeo si está en el area
                                If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(x, y), GetUISize(gI2), False) Then
                                    ' Se encontró una ventana
                                    gI = True
                                    HandleGUIDoubleClick(gI2, mouseButton)
                                    Exit For
                                End If
                            End With
                        Next

                        If Not gI Then

                            For i = 1 To 83
                                With GUIWindow(i)
                                    ' Chequeando hacia donde está el mouse
                                    If Not .Visible Then Continue For

                                    x = getScreenPositionX(i, 0, False)
                                    y = getScreenPositionY(i, 0, False)

                                    ' Si está dentro del área correcta
                                    If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(x, y), GetUISize(i), False) Then
                                        If HandleGUIDoubleClick(i, mouseButton) Then gI = True : Exit For

                                    End If
                                End With
                            Next

                        End If
                    End If
                Case Else
                    Input_Menu(mouseButton, 3)
            End Select
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False for windows without double-click handling, so the caller can keep scanning.
    ''' The inventory reacts only to button 1, but still returns True for other buttons.
    ''' </summary>
    Public Function HandleGUIDoubleClick(ByVal i As Long, ByVal buttonType As Byte) As Boolean
        Select Case i
            Case UIEnum.INVENTORY : If buttonType = 1 Then Inventory_DoubleClick()
            Case UIEnum.CHARACTER : Input_Character(buttonType, 3)
            Case UIEnum.SPELLS : Input_Spell(buttonType, 3)
            Case UIEnum.SHOP : Input_Shop(buttonType, 3)
            Case UIEnum.COMBO : Input_Combo(buttonType, 3)
            Case UIEnum.QUESTBOOK : UI_QuestBook.MouseInput(buttonType, 3, False)
            Case UIEnum.CASHINVENTORY : CashInventory_DoubleClick()
            Case UIEnum.BANK : Input_Bank(buttonType, 3)
            Case 35, 50, 52, 58 : Input_ClassHab(buttonType, 3)
            Case UIEnum.PLAYERSTORE : InputUI_PlayerStore(buttonType, 3)

            Case Else : Return False
        End Select

        Return True
    End Function

    ''' <summary>
    ''' Toggles Selected between 0 and 1 (any non-zero value becomes 0), sends it, then sets
    ''' ChangeSolar so further calls do nothing while that flag stays True.
    ''' </summary>
    Public Sub CanChangeSolar()
        If ChangeSolar Then Exit Sub

        If Selected > 0 Then
            Selected = 0
        Else
            Selected = 1
        End If

        Send_Selected(Selected)

        ChangeSolar = True
    End Sub

    Public Sub DeathMenu_MouseDown()
        HandleMouseDownByWindow(UIEnum.GUI_DEATH)
    End Sub
    ''' <summary>
    ''' Tests each slot until HandleMouseUpByWindow reports it stopped. Releasing the button in slot
    ''' 1 requests the hospital death option.
    ''' </summary>
    Public Sub DeathMenu_MouseUp()
        Dim i As Long, pressed As Boolean
        For i = 1 To 50
            Dim id As UShort = HandleMouseUpByWindow(UIEnum.GUI_DEATH, i, pressed)

            If id = GUIWindow(UIEnum.GUI_DEATH).button(1) Then SendDeathType(DeathType.Hospital)


            If pressed Then Exit For
        Next
    End Sub

    ''' <summary>
    ''' PVP buttons 62 to 64 are placed relative to the PVP window without zoom scaling. A press
    ''' changes only an idle button (state 0) to 2.
    ''' </summary>
    Public Sub PVP_MouseDown()
        For i = 62 To 64
            Dim pButtonLeft As Integer = GUIWindow(UIEnum.GUI_PVP).X + Buttons(i).X
            Dim pButtonTop As Integer = GUIWindow(UIEnum.GUI_PVP).Y + Buttons(i).Y

            If GlobalX >= pButtonLeft And GlobalX <= pButtonLeft + Buttons(i).Width And GlobalY >= pButtonTop And GlobalY <= pButtonTop + Buttons(i).Height Then
                If Buttons(i).state = 0 Then Buttons(i).state = 2
            End If
        Next
    End Sub
    Public Sub PVP_MouseUp()
        For i = 62 To 64

            Dim pButtonLeft As Integer = GUIWindow(UIEnum.GUI_PVP).X + Buttons(i).X
            Dim pButtonTop As Integer = GUIWindow(UIEnum.GUI_PVP).Y + Buttons(i).Y

            If GlobalX >= pButtonLeft And GlobalX <= pButtonLeft + Buttons(i).Width And GlobalY >= pButtonTop And GlobalY <= pButtonTop + Buttons(i).Height Then
                ' A button sends its request only if it was pressed first. 62 and 63 send types 2
                ' and 3 for the rival; 64 sends type 4 for the other side.
                If Buttons(i).state = 2 Then 'Button was clicked
                    Select Case i
                        Case 62
                            If ImRival Then SendPVP(playerRival, 2)
                        Case 63
                            If ImRival Then SendPVP(playerRival, 3)
                        Case 64
                            If Not ImRival Then SendPVP(playerRival, 4)
                    End Select

                    PlaySound("ui_3.wav")
                End If

            End If
        Next

        ' Buttons are reset even when nothing was hit, so a press dragged off a button is
        ' cancelled.
        ResetClickedButtons()
    End Sub

    ''' <summary>
    ''' Accepts ASCII codes for A to Z, a to z, 0 to 9, underscore and space. For example 65 passes
    ''' and 45 fails.
    ''' </summary>
    Public Function isNameLegal(ByVal sInput As Integer) As Boolean
        If ((sInput >= 65) AndAlso (sInput <= 90)) OrElse ((sInput >= 97) AndAlso (sInput <= 122)) OrElse (sInput = 95) OrElse (sInput = 32) OrElse ((sInput >= 48) AndAlso (sInput <= 57)) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Handles Esc in priority order and returns True when it closed something. It returns False
    ''' only when no window is open, after opening the escape menu, so HandleKeyDown then goes on.
    ''' </summary>
    Public Function Input_EscapeKey() As Boolean

        '// Borramos la imagen de FONDO
        If UI_Background > 0 Then
            UI_Background = 0
            Return True
        End If

        '// Inspects
        If ShowInspectPlayer Then
            ShowInspectPlayer = False
            Return True
        End If

        '// ¿Estoy escribiendo en el CHAT?
        If OnChat Then CloseChat() : Return True

        '// ¿Existe una UI y hay una UI o más?
        If Not IsNothing(UIList) AndAlso UIList.Count > 0 AndAlso GUIWindowIndex > 0 Then
            '// ¿En la CASHIHOP?
            If InCashShop And (CurGUI = UIEnum.CASHSHOP Or UIList(0) = UIEnum.CASHSHOP) Then
                '// ¿Está abierto el CUPON?
                If WaitingCoupon And UI_Coupon > 0 Then
                    WaitingCoupon = False
                    UI_Coupon = 0
                    UI_CouponValue = 0
                Else
                    SendCashShopUI(False)
                    CashShopPopUpType = CashShopPopUpTypeS.Disable

                    If GUIWindow(UIEnum.CASHPOPUP).Visible Then GUIAction(UIEnum.CASHPOPUP)
                End If

                Return True
            ElseIf GUIWindow(UIEnum.CURRENCY).Visible Then
                UI_Currency.Close()
                Return True
            ElseIf InShop > 0 AndAlso (CurGUI = UIEnum.SHOP Or UIList(0) = UIEnum.SHOP) Then
                If GUIWindow(UIEnum.FORGE).Visible And UIList(0) = UIEnum.FORGE Then
                    Close_Forge(False, True)
                ElseIf MasterSkill > 0 And GUIWindow(UIEnum.MASTERSKILL).Visible And UIList(0) = UIEnum.MASTERSKILL Then
                    Send_Button(UIEnum.MASTERSKILL, 0, 0, Nothing, 0)
                Else
                    Close_Shop(True)
                End If

                Return True
            ElseIf modUI_Forge.InForge > 0 AndAlso (CurGUI = UIEnum.FORGE Or UIList(0) = UIEnum.FORGE) Then
                Close_Forge(False, True)
                Return True
            ElseIf InBank AndAlso (CurGUI = UIEnum.BANK Or UIList(0) = UIEnum.BANK) Then
                Send_CloseBank()
                Return True
            ElseIf InTrade AndAlso (CurGUI = UIEnum.TRADE Or UIList(0) = UIEnum.TRADE) Then
                DeclineTrade()
                Return True
            ElseIf MasterSkill > 0 AndAlso (CurGUI = UIEnum.MASTERSKILL Or UIList(0) = UIEnum.MASTERSKILL) Then
                Send_Button(UIEnum.MASTERSKILL, 0, 0, Nothing, 0)
                Return True
            ElseIf CurGUI = UIEnum.NEWSPAPER Or UIList(0) = UIEnum.NEWSPAPER Then
                GUIAction(UIEnum.NEWSPAPER, True, True)
                Return True
            ElseIf dialogueIndex > 0 And (CurGUI = 16 Or UIList(0) = 16) Then
                ' dialogueIndex 1, 3 and 4 decline with replies 3, 1 and 2 respectively before the
                ' dialogue window closes.
                Select Case dialogueIndex
                    Case 1 : SendReplyPlayerInvitation(3, False)
                    Case 3 : SendReplyPlayerInvitation(1, False)
                    Case 4 : SendReplyPlayerInvitation(2, False)
                End Select

                dialogueIndex = 0

                If GUIWindow(UIEnum.CUSTOMDIALOGUE).Visible Then GUIAction(UIEnum.CUSTOMDIALOGUE, True)

                Return True
            ElseIf PlayerStore.Vendor > 0 AndAlso (CurGUI = UIEnum.PLAYERSTORE Or UIList(0) = UIEnum.PLAYERSTORE) Then
                Input_CloseButton(UIEnum.PLAYERSTORE, True)

                ' A vendor with an inactive store closes it locally; otherwise the close is sent
                ' to the server.
                If PlayerStore.Vendor = MyIndex And Not PlayerStore.Status Then
                    UI_PlayerStore.Close(True)
                Else
                    Send_Button(UIEnum.PLAYERSTORE, 0, 0, Nothing, 0)
                End If

                Return True

            End If

            '// UI más alta
            If GUIWindow(UIEnum.ESCAPEMENU).Visible Then
                GUIAction(UIEnum.ESCAPEMENU, True, True)
            Else
                ' Passing 0 with KeyEsc removes whichever window is at the front of the stack.
                GUIAction(0, True, True)
            End If

        Else
            GUIAction(UIEnum.ESCAPEMENU)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Tests the window's 17 by 17 close box, scaled when the window zooms, and runs that window's
    ''' close action on a hit. A CloseX or CloseY of 0 means the window has no box and gives False.
    ''' With triggerBox False the test is skipped and the window closes unconditionally.
    ''' </summary>
    Public Function Input_CloseButton(ByVal uiNum As UIEnum, Optional ByVal triggerBox As Boolean = True) As Boolean
        Dim loc As New Vector2(0, 0), height As Integer, width As Integer
        With GUIWindow(uiNum)
            If triggerBox Then
                If .CloseX = 0 Or .CloseY = 0 Then Return False

                If .Zoom Then
                    loc.X = GetUIPos(uiNum, False).X + (.CloseX * ScreenZoom)
                    loc.Y = GetUIPos(uiNum, False).Y + (.CloseY * ScreenZoom)
                Else
                    ' Both branches give the same offset, because IIf picks 1 when Zoom is False.
                    loc.X = GetUIPos(uiNum, False).X + (.CloseX * IIf(.Zoom, ScreenZoom, 1))
                    loc.Y = GetUIPos(uiNum, False).Y + (.CloseY * IIf(.Zoom, ScreenZoom, 1))
                End If

                height = 17
                width = 17

                If IsTriggerBox(New Vector2(GlobalX, GlobalY), loc, New Vector2(height * IIf(.Zoom, ScreenZoom, 1), width * IIf(.Zoom, ScreenZoom, 1)), False) = False Then Return False
            End If

            Select Case uiNum
                Case UIEnum.BANK : Send_CloseBank()
                Case UIEnum.BACKGROUND : modUI_Background.BackgroundBox = 0 : CloseUI(UIEnum.BACKGROUND)
                ' Closing the key or joystick binding windows ends capture mode and sends the
                ' hotkeys so the new bindings are kept.
                Case UIEnum.KEYBOARD : IsAdjustingKey = False : TempKey = 0 : CloseUI(UIEnum.KEYBOARD) : Send_Hotkeys()
                Case UIEnum.JOYSTICK : IsAdjustingJoystick = False : IsAdjustingKey = False : TempKey = 0 : CloseUI(UIEnum.JOYSTICK) : Send_Hotkeys()
                Case UIEnum.PLAYERINFO : ClearPlayerInfo() : CloseUI(UIEnum.PLAYERINFO)
                Case UIEnum.MASTERSKILL : Send_Button(UIEnum.MASTERSKILL, 0, 0, Nothing, 0)
                Case UIEnum.PLAYERSTORE
                    If PlayerStore.Vendor = MyIndex And Not PlayerStore.Status Then
                        UI_PlayerStore.Close(True)
                    Else
                        Send_Button(UIEnum.PLAYERSTORE, 0, 0, Nothing, 0)
                    End If

                Case Else : CloseUI(uiNum)
            End Select
        End With

        Return True
    End Function
    ''' <summary>
    ''' Reads the message at line Y from both language slots. English uses the second slot unless it
    ''' is empty, "Vacio." or "0"; anything else uses the first. A negative Y means no line and
    ''' returns Nothing.
    ''' </summary>
    Public Function GetQuestTalk(ByVal dialogQuest As Vector2) As String

        Dim lang(2) As String

        ' ¿El salto de línea es -1?
        If dialogQuest.Y < 0 Then Return Nothing

        For i = 0 To 1
            lang(i) = QuestTalk(dialogQuest.X).Lang(i + 1).Message(dialogQuest.Y)
        Next

        Select Case Options.Lang
            Case "EN"

                If Not lang(1) = "" AndAlso Not lang(1) = "Vacio." AndAlso Not lang(1) = "0" Then Return lang(1)
        End Select

        Return lang(0)
    End Function
    ''' <summary>
    ''' Picks the story, start quote or end quote by dialogType, then applies the same language
    ''' fallback as GetQuestTalk except that "0" counts as real text. Any other dialogType leaves
    ''' both entries Nothing.
    ''' </summary>
    Public Function GetQuestQuote(ByVal dialogQuest As Vector2, dialogType As MyDialogType) As String
        Dim lang(2) As String
        For i = 0 To 1
            Select Case dialogType
                Case MyDialogType.Custom : lang(i) = Quest(dialogQuest.X).Story(i)
                Case MyDialogType.endQuestTask : lang(i) = Quest(dialogQuest.X).Task(dialogQuest.Y).StartQuote(i)
                Case MyDialogType.QuestAlready : lang(i) = Quest(dialogQuest.X).Task(dialogQuest.Y).EndQuote(i)
            End Select
        Next i

        Select Case Options.Lang
            Case "EN"
                If Not lang(1) = "" AndAlso Not lang(1) = "Vacio." Then Return lang(1)
        End Select

        Return lang(0)
    End Function
    ''' <summary>
    ''' Expands the @ placeholders in a text. Any failure returns Nothing instead of the partly
    ''' replaced text.
    ''' </summary>
    Public Function ReplaceTags(ByVal text As String, Optional plyQuest As Tuple(Of UShort, Byte) = Nothing) As String
        Try
            If IsNothing(text) Then Return Nothing

            ' A text that starts a quest reference (the marker followed by a digit) is replaced
            ' whole by the quest line, so that line's own placeholders are expanded below too.
            If text.Contains("@dialogue") And "@dialogue".Length < text.Length Then
                If IsNumeric(text.Chars("@dialogue".Length)) Then

                    text = GetQuestTalk(StringToVectorXY(text.Replace("@dialogue", "")))

                End If
            End If

            'Reemplazar numbers.
            text = ConvClassString(text)
            text = ConvRandomString(text)

            Dim playerLang As MyLanguage = GetClientLanguage, conText As String, spellText As String

            ' The class picks the weapon text and the spell name that replaces the fixed spell
            ' name in the text.
            With Player(MyIndex)
                Select Case .GetClass()
                    Case ClassType.Master
                        conText = GetText(269, Nothing)
                        spellText = GetSpellName(2)
                    Case ClassType.Enchanter
                        conText = GetText(271, Nothing)
                        spellText = GetSpellName(24)
                    Case ClassType.Ranger
                        conText = GetText(270, Nothing)
                        spellText = GetSpellName(14)
                    Case Else
                        conText = GetText(272, Nothing)
                        spellText = GetSpellName(22)
                End Select

                text = text.Replace("@nombre", .GetName)
                text = text.Replace("@nivel", .GetLevel())
                text = text.Replace("@clase", GetClassName(.GetClass()))
                text = text.Replace("@raza", GetRaceName(GetPlayerRace(MyIndex, "")))
                text = text.Replace("@arma", conText)
                ' Month text ids run from 746 for month 1 to 757 for month 12.
                text = text.Replace("@mes", GetText(746 + (Newspaper.ServerMonth - 1), Nothing))
                text = text.Replace("@globalvar", ServerGlobalVar.ToString)
                text = text.Replace("@stars", PlayerStars.ToString)

                'Condicion de padre 
                Select Case GetPlayerRace(MyIndex, "")
                    Case PlayerRace.Fox
                        text = text.Replace("@padre", "Dream Seldom")
                        text = text.Replace("@familia", "Dream Seldom")
                    Case PlayerRace.Noxus
                        text = text.Replace("@padre", "Fox")
                        text = text.Replace("@familia", "Fox")
                    Case Else
                        text = text.Replace("@padre", "Jakuro")
                        text = text.Replace("@familia", "Jakuro")
                End Select

                text = text.Replace("@buenas", IIf(DayTime, GetText(711, Nothing), GetText(712, Nothing)))
                ' Gendered placeholders use Spanish word endings or localized text ids chosen by
                ' the player's sex.
                text = text.Replace("@oa", IIf(.GetSex() = SexType.Male, "o", "a"))
                text = text.Replace("@elyla", IIf(.GetSex() = SexType.Male, "el", "la"))
                text = text.Replace("@ununa", IIf(.GetSex() = SexType.Male, "Un", "Una"))
                text = text.Replace("@hijo", IIf(.GetSex() = SexType.Male, GetText(713, Nothing), GetText(714, Nothing)))
                text = text.Replace("@reyyreyna", IIf(playerLang = MyLanguage.ES, IIf(.GetSex() = SexType.Male, "rey", "reyna"), IIf(.GetSex() = SexType.Male, "king", "queen")))

                ' These descriptions are chosen by client language, and the longer tags are
                ' replaced before the shorter ones that share their start.
                text = text.Replace("@polymorph", IIf(playerLang = MyLanguage.ES, "Esta pócima te convertirá en un", "This potion will turn you into a"))
                text = text.Replace("@dig", IIf(playerLang = MyLanguage.ES, "Extraida de los cimientos del subsuelo del", "Extracted From the deep subsoil of"))
                text = text.Replace("@drop", IIf(playerLang = MyLanguage.ES, "Botín de", "Dropped by"))
                text = text.Replace("@arrowpack", IIf(playerLang = MyLanguage.ES, "Haz doble clic para obtener", "Double-click to obtain"))
                text = text.Replace("@mount", IIf(playerLang = MyLanguage.ES, "Esta skin requiere una", "This skin requires a"))
                text = text.Replace("@nomount", IIf(playerLang = MyLanguage.ES, "Esta skin requiere una montura de cualquier tipo", "This skin requires a mount of any type"))
                text = text.Replace("@patreon", IIf(playerLang = MyLanguage.ES, "Item exclusivo para Patrons, ¡Gracias por tu apoyo!", "Exclusive item for the Patrons, Thanks for your support!"))
                text = text.Replace("@enhancement", IIf(playerLang = MyLanguage.ES, "Arrastra esta piedra sobre un equipamiento con ranuras disponibles para mejorar sus estadísticas", "Drag this stone over equipment with available slots to improve its stats"))

                text = text.Replace("Slash Wave", String.Format("[{0}]", spellText))

                ' Quest placeholders are filled only when a quest id (Item1) and task index
                ' (Item2) are given.
                If Not IsNothing(plyQuest) Then
                    With Quest(plyQuest.Item1)
                        text = text.Replace("@owner", GetNpcName(.Owner))
                        text = text.Replace("@npc", GetNpcName(.Task(plyQuest.Item2).npc))
                        text = text.Replace("@item", GetItemName(.Task(plyQuest.Item2).Item, 0))
                        text = text.Replace("@amount", .Task(plyQuest.Item2).Amount)
                        text = text.Replace("@resource", GetNpcName(.Task(plyQuest.Item2).Resource))
                    End With
                End If

                Return text
            End With
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns a string of Text's length filled with charToReplace's character, for example "hello"
    ''' and "*" give "*****". Convert.ToChar throws unless charToReplace has exactly one character.
    ''' </summary>
    Public Function ReplaceChar(ByVal Text As String, ByVal charToReplace As String)
        If IsNothing(Text) Or IsNothing(charToReplace) Then Return Nothing

        Return New String(Convert.ToChar(charToReplace), Text.Length)
    End Function

#Region "ExtraCode"

    ''' <summary>
    ''' Rotates the facing clockwise (up to right to down to left) and sends it. Nothing happens
    ''' while drilling is not allowed, while fishing or moving, when the sprite is between tiles, or
    ''' inside a shop, bank or cash shop.
    ''' </summary>
    Public Sub TurnAround()
        Try
            If Not canDrill Then Exit Sub

            If Player(MyIndex).IsFishing > 0 Then Exit Sub

            If Player(MyIndex).Moving Then Exit Sub

            If Not Player(MyIndex).graphics.offset.x = 0 Or Not Player(MyIndex).graphics.offset.y = 0 Then Exit Sub

            If InShop Or InBank Or InCashShop Then Exit Sub

            Select Case GetPlayer(MyIndex).dir
                Case DIR_UP : Player(MyIndex).SetDir(DIR_RIGHT)
                Case DIR_DOWN : Player(MyIndex).SetDir(DIR_LEFT)
                Case DIR_LEFT : Player(MyIndex).SetDir(DIR_UP)
                Case DIR_RIGHT : Player(MyIndex).SetDir(DIR_DOWN)
            End Select

            Send_PlayerDir()
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub
#End Region

#Region "Text methods"
    ''' <summary>
    ''' Removes the last character in place, and leaves an empty or Nothing string as it is.
    ''' </summary>
    Public Sub BackSpaceText(ByRef Text As String)
        If Len(Text) > 0 Then Text = Mid$(Text, 1, Len(Text) - 1)
    End Sub
    ''' <summary>
    ''' Appends keyChar in place while Text is shorter than maxLength, rejecting special characters
    ''' unless checkSpecial is False. Example: maxLength 3 turns "ab" into "abc" but leaves "abc"
    ''' unchanged.
    ''' </summary>
    Public Sub AddCharToString(ByRef Text As String, keyChar As Char, maxLength As Byte, Optional ByVal checkSpecial As Boolean = True)
        If checkSpecial Then If CheckSpecialChar(keyChar.ToString()) Then Exit Sub

        If Len(Text) < maxLength Then
            Text = Text & keyChar
        End If
    End Sub
#End Region

#Region "Control methods"

    ''' <summary>
    ''' Releasing a direction clears it and its saved flag, then restores every other saved
    ''' direction. Example: up held, then left pressed and released, brings back up.
    ''' </summary>
    Public Sub SetKeyUp(ByVal Dir As Byte)
        Select Case Dir
            Case DIR_UP
                DirUp = False
                SecDirUp = False
                If SecDirDown Then
                    DirDown = True
                    SecDirDown = False
                End If
                If SecDirLeft Then
                    DirLeft = True
                    SecDirLeft = False
                End If
                If SecDirRight Then
                    DirRight = True
                    SecDirRight = False
                End If
            Case DIR_DOWN
                DirDown = False
                SecDirDown = False
                If SecDirUp Then
                    DirUp = True
                    SecDirUp = False
                End If
                If SecDirLeft Then
                    DirLeft = True
                    SecDirLeft = False
                End If
                If SecDirRight Then
                    DirRight = True
                    SecDirRight = False
                End If
            Case DIR_LEFT
                DirLeft = False
                SecDirLeft = False
                If SecDirUp Then
                    DirUp = True
                    SecDirUp = False
                End If
                If SecDirDown Then
                    DirDown = True
                    SecDirDown = False
                End If
                If SecDirRight Then
                    DirRight = True
                    SecDirRight = False
                End If
            Case DIR_RIGHT
                DirRight = False
                SecDirRight = False
                If SecDirUp Then
                    DirUp = True
                    SecDirUp = False
                End If
                If SecDirDown Then
                    DirDown = True
                    SecDirDown = False
                End If
                If SecDirLeft Then
                    DirLeft = True
                    SecDirLeft = False
                End If
        End Select
    End Sub
    ''' <summary>
    ''' The hotbar page adds 16 slots per selected page, so page 1 with key slot 3 uses entry 2 + 16
    ''' = 18.
    ''' </summary>
    Public Sub SendHotBarKeyDown(hotbarSlot As Byte)
        Try

            Dim curHotbarSlot As SByte, curHotbarSection As Integer

            If CPlayer.hotbar.selected + 1 > 1 Then
                curHotbarSection = ((CPlayer.hotbar.selected + 1) - 1) * 16
            Else
                curHotbarSection = 0
            End If

            curHotbarSlot = hotbarSlot - 1 + curHotbarSection

            With CPlayer.hotbar.allHotbar(curHotbarSlot)
                ' While fishing only basic class spells may be used; otherwise a busy player
                ' cannot use the hotbar at all.
                If FishingActive Then
                    If Not Spell(CPlayer.hotbar.allHotbar(curHotbarSlot).slot).ClassBasic Then Exit Sub
                Else
                    If IsPlayerBusy(True) Then Exit Sub
                End If

                If Not Player(MyIndex).IsAlive() Then Exit Sub

                If GUIWindow(UIEnum.COMBO).Visible Then Exit Sub

                If ServerOption.Demo And DemoQuest.stageClass Then Exit Sub

                Select Case CPlayer.hotbar.allHotbar(curHotbarSlot).type
                    Case PlayerLocal.CharHotbar.Hotbar.HotbarSlotType.inventory
                        ' An item slot uses the first inventory slot from 0 to 49 holding that
                        ' item id, and starts its cooldown only if CanUseItem allows the use.
                        For i = 0 To 49
                            If .slot = GetPlayerInvItem(i).num Then
                                If CanUseItem(.slot, i) Then
                                    SendUseItem(i)
                                    MyPlayer.SetCooldown(PlayerInv(i).id)
                                End If

                                Exit For
                            End If

                        Next

                    Case PlayerLocal.CharHotbar.Hotbar.HotbarSlotType.spell
                        ' A spell slot casts the first learned spell among 1 to 42 that matches.
                        For i = 1 To 42
                            If PlayerSpells(i).Spell = .slot Then
                                UseSpell(PlayerSpells(i).Spell, i)
                                Exit For
                            End If
                        Next
                End Select
            End With
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Only shield spells react to release. Letting go of an active shield outside its cooldown
    ''' starts the cooldown, with the timer moved back by Ping, and tells the server to stop the
    ''' shield.
    ''' </summary>
    Public Sub SendHotBarKeyUp(hotbarSlot As Byte)
        Try
            If inString() Then Exit Sub

            Dim curHotbarSlot As SByte, curHotbarSection As Integer, type As PlayerLocal.CharHotbar.Hotbar.HotbarSlotType, spell1 As UShort

            If CPlayer.hotbar.selected + 1 > 1 Then
                curHotbarSection = ((CPlayer.hotbar.selected + 1) - 1) * 16
            Else
                curHotbarSection = 0
            End If

            curHotbarSlot = hotbarSlot - 1 + curHotbarSection

            With CPlayer.hotbar.allHotbar(curHotbarSlot)
                type = .type


                Select Case type
                    Case PlayerLocal.CharHotbar.Hotbar.HotbarSlotType.spell

                        For i = 1 To 42
                            If PlayerSpells(i).Spell = .slot Then
                                spell1 = PlayerSpells(i).Spell
                                Exit For
                            End If
                        Next

                        ' Ids outside 1 to 255, including 0 when no learned spell matched, are
                        ' ignored.
                        If spell1 > 0 And spell1 <= 255 Then
                            Select Case Spell(spell1).Type
                                Case SpellType.Shield
                                    If OnChat Or Not Player(MyIndex).IsAlive() Then Exit Sub
                                    If SpellCD(PlayerMagicShield.Slot).SpellTime > 0 Then Exit Sub

                                    If PlayerMagicShield.status Then
                                        SpellCD(PlayerMagicShield.Slot).Icon = Spell(PlayerSpells(PlayerMagicShield.Slot).Spell).Icon
                                        SpellCD(PlayerMagicShield.Slot).SpellTime = Spell(PlayerSpells(PlayerMagicShield.Slot).Spell).CDTime
                                        SpellCD(PlayerMagicShield.Slot).CDTimer = GetTickCount() - Ping
                                        Send_StopMagicShield()
                                    End If

                            End Select
                        End If
                End Select

            End With
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try

    End Sub

    Public Sub PasteText()

        Try
            Dim text As String

            ' In coupon mode a trimmed clipboard text of up to 17 characters without special
            ' characters is stored in upper case, and nothing else is pasted.
            If CashShopPopUpType = CashShopPopUpTypeS.UseCoupon Then
                text = Trim$(My.Computer.Clipboard.GetText)

                If Not Len(text) > 17 Then
                    If Not CheckSpecialChar(text) Then CashShopPopUpCode = UCase$(text)
                End If

                Exit Sub
            End If

            If OnChat Then
                ' Chat pastes drop line breaks and must fit the store-title limit while that title
                ' is being set, or 80 otherwise. A longer text is ignored rather than cut.
                text = Trim$(My.Computer.Clipboard.GetText).Replace(vbCrLf, "")

                If Len(text) <= IIf(SetPlayerStoreTitle, GetMaxPlayerStoreTitleLength(), CByte(80)) Then
                    sDialogue = text
                    UnicodeText = StringToUnicode(sDialogue)
                End If
            End If

            If CanPutReg Then
                ' Only box 2 of the register form accepts a paste, limited to 50 characters.
                If MenuGUIs = 0 And registerSelBox = 2 Then
                    text = Trim$(My.Computer.Clipboard.GetText)

                    If Not Len(text) > 50 Then
                        RegisterStr(registerSelBox) = Trim$(My.Computer.Clipboard.GetText)
                    End If
                End If
            End If
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try

    End Sub
    ''' <summary>
    ''' Returns the first inventory slot from 1 to 49 holding a potion that restores the given vital
    ''' (in demo any potion counts), or 0 when none matches or an error is logged.
    ''' </summary>
    Public Function GetFirstConsumableOnInventory(ByVal vitalType As Vitals) As Byte
        Try
            For i = 1 To 49
                Dim itemNum As UShort = GetInvItemNum(i)
                If Item(itemNum).Type = ItemType.Potion Then
                    If Item(itemNum).VitalMode(vitalType - 1) > 0 Or ServerOption.Demo Then
                        Return i
                    End If
                End If
            Next
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try

        Return 0
    End Function

    ''' <summary>
    ''' Proceeds only while the consumable cooldown flag is True. It then uses the first matching
    ''' potion and starts that item's cooldown.
    ''' </summary>
    Public Sub UseConsumable(ByVal vitalType As Vitals)
        If Not MyPlayer.cooldown.inventory.consumable Then Exit Sub

        If ServerOption.Demo And DemoQuest.stageClass Then Exit Sub

        Dim invNum As Byte = GetFirstConsumableOnInventory(vitalType)

        If invNum > 0 Then
            SendUseItem(invNum)
            MyPlayer.SetCooldown(PlayerInv(invNum).id)
        End If
    End Sub

#End Region

End Module
