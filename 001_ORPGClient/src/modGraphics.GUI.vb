' Builds the in-game overlay each frame on top of the world, using SFML textures drawn through
' RenderTexture and text drawn through DrawFonte. DrawGUI is the entry point: it draws the fixed
' HUD pieces, then walks the open-window stack in UIList from back to front, then adds overlays
' such as the demo screens, the full-screen background popup and the death menu. Because
' everything lands on GameWindow in call order, anything drawn later covers what came before.
' DrawUI_FishList is one of those HUD pieces, called by DrawGUI with the GlobalX/GlobalY position
' when the FishShoal resource is reported valid.
Imports SFML.Graphics
Imports SFML.System
Imports SFML.Window

Partial Module modGraphics

    ''' <summary>
    ''' mapPlayerList is only forwarded to DrawMiniMap. Call order inside this sub is the stacking
    ''' order on screen, so moving a call changes what it overlaps.
    ''' </summary>
    Public Sub DrawGUI(ByVal mapPlayerList As List(Of Integer))
        Dim lowIndex As Long
        Dim x As Integer, y As Integer, x2 As Integer, y2 As Integer, i As Integer

        Try

            ' Clone sessions get no GUI at all; nothing below runs.
            If ServerOption.Clone = True Then Exit Sub

            'Get the actual character coordinates and convert them to another value that will allow us to centralized them.
            x = ConvertMapX(GetPlayerX(MyIndex) * 32)
            y = ConvertMapY(GetPlayerY(MyIndex) * 32)

            'Go to the left, a little bit before the Interface's window in order to place the fad (react depending on the window)
            x2 = getScreenPositionX(39, 0, False)
            y2 = getScreenPositionY(39, 0, False)

            drawDemoQuestUI()

            ' Emoticons are drawn before the menu toggle check, so they stay visible even when
            ' ToggleMentorUI hides the main HUD.
            If ShowEmojis = True Then
                DrawUI_Emoticons()
            End If

            If ToggleMentorUI = True Then
                DrawUI_GameMenu()
                DrawBuffs()
                DrawPartyFaces()
                DrawHotbar()
                DrawUI_HolyRain()

                ' Demo mode hides chat and the minimap but still shows the quest log and class
                ' abilities.
                If Not ServerOption.Demo Then
                    DrawChat()
                    'LegacyUI -Draw MiniMap
                    DrawMiniMap(If(Map.Image >= 85, True, False), mapPlayerList)
                End If

                DrawUI_QuestLog()

                'Draw Classes Habilites ID
                DrawClassHabilities()
            End If

            ' The fish list is placed at the GlobalX/GlobalY coordinates and only appears when
            ' NotValid(FishShoal, 100) returns False.
            If Not NotValid(FishShoal, 100) Then DrawUI_FishList(New Vector2(GlobalX, GlobalY))

            ' Walks UIList from the last used slot down to slot 0, so entries near the start of
            ' the list are drawn last and end up on top of the others.
            For lowIndex = GUIWindowIndex - 1 To 0 Step -1

                ' An index or argument out of range only abandons this one entry; the remaining
                ' windows in the stack are still drawn.
                Try
                    If Not IsNothing(UIList) AndAlso (UIList.Count > 0) Then

                        Dim windowDrawID As UShort = UIList(lowIndex)

                        ' A slot whose window is no longer visible is cleared in the Else branch:
                        ' the window is marked hidden and its slot set to 0.
                        If GUIWindow(windowDrawID).Visible Then

                            'Set the coordinates for the buttons.
                            i = 50

                            ' Zoomed windows switch to their own screen view before drawing; the
                            ' view is switched back after the buttons, whether or not Zoom was
                            ' set.
                            If GUIWindow(windowDrawID).Zoom = True Then SetGameView(True, GetScreenView(windowDrawID))

                            ' Ids not listed here draw no body but still get their buttons and
                            ' close button below; the long list all share the generic DrawUI
                            ' renderer.
                            Select Case windowDrawID
                                Case 20
                                    DrawQuestDialogue()
                                Case 43
                                    drawTopoID()
                                Case 13
                                    DrawUI_Bank()
                                Case 3, 5, 6, 7, 8, 9, 12, 14, 15, 16, 17, 18, 19, 21, 22, 23, 24, 25, 26, 29, 30, 36, 38, 42, 51, 53, 55, 57, 59, 60, 61, 62, 63, 64, 65, 67, 68, 72, 74, 75, 76, 77, 78, 80, 81, 82, 83
                                    DrawUI(windowDrawID)
                            End Select

                            'draw button if needed
                            If Not UIList.Count <= 0 AndAlso Not lowIndex + 1 > UIList.Count Then
                                ' Window 21 gets no window buttons, only the close button if it
                                ' has one. The value 50 in i is handed to DrawButtonByWindow
                                ' unchanged.
                                If Not windowDrawID = 21 Then
                                    DrawButtonByWindow(windowDrawID, i, 255)
                                End If

                                ' The close button is drawn only when both CloseX and CloseY are
                                ' set above 0; a zero in either disables it.
                                If (GUIWindow(windowDrawID).CloseX > 0) And (GUIWindow(windowDrawID).CloseY > 0) Then
                                    drawCloseButton(windowDrawID)
                                End If
                            End If

                            SetGameView(False, GetScreenView(windowDrawID))

                        Else
                            GUIWindow(windowDrawID).Visible = False
                            UIList(lowIndex) = 0
                        End If

                    End If
                Catch ex1 As IndexOutOfRangeException
                Catch ex2 As ArgumentOutOfRangeException
                End Try

            Next lowIndex

            ' PvP, description, cash shop popup and the dragged icon come after the window loop so
            ' they sit above every open window.
            If GUIWindow(41).Visible Then DrawPVP()

            'Call the function DrawDescription that will draw the DESCRIPTION WINDOW
            DrawDescription()

            'Draw Cash Shop PopUpUI
            DrawCashShopPopUpUI()

            'MasterCards
            DrawDragIcon()

            'Newspaper
            If GUIWindow(67).Visible Then
                CheckNewspaperEventDesc()
            End If

            ' Demo overlays depend on DemoQuest.stageClass: 1 draws a two-player class picker, 0
            ' draws in-game hints; any other value draws nothing here.
            If ServerOption.Demo = True Then
                Dim action = DemoQuest.stageClass

                Select Case action
                    Case 1
                        ' Two copies of the same texture are placed one screen width apart
                        ' starting at ParallaxX2, so the strip scrolls without a gap while the
                        ' offset stays within a screen width.
                        RenderTexture(Tex_UI(34).graphic.texture, ParallaxX2, 0, 0, 0, ScreenWidth, ScreenHeight, 1024, 640, dfColor, GameWindow, 0, False, False, 0, True, Flip.Normal)
                        RenderTexture(Tex_UI(34).graphic.texture, ParallaxX2 + ScreenWidth, 0, 0, 0, ScreenWidth, ScreenHeight, 1024, 640, dfColor, GameWindow, 0, False, False, 0, True, Flip.Normal)
                        RenderTexture(Tex_UI(32).graphic.texture, 0, 0, 0, 0, 2355, ScreenHeight, 1024, 640, dfColor, GameWindow, 0, False, False, 0, True, Flip.Normal)

                        ' Each half of the screen gets its own faint dark tint, splitting the
                        ' picker into player 1 (left) and player 2 (right).
                        RenderTexture(Tex_White, 0, 0, 0, 0, CInt(ScreenWidth / 2), ScreenHeight, CInt(ScreenWidth / 2), ScreenHeight, ColorRGBA(0, 0, 0, 20), GameWindow, 0, False, False, 0, False, Flip.Normal)
                        RenderTexture(Tex_White, CInt(ScreenWidth / 2), 0, 0, 0, CInt(ScreenWidth / 2), ScreenHeight, CInt(ScreenWidth / 2), ScreenHeight, ColorRGBA(0, 0, 0, 20), GameWindow, 0, False, False, 0, False, Flip.Normal)

                        'Player 1
                        x = CInt(ScreenWidth / 4)

                        'character base 
                        RenderTexture(Tex_Demo(18 + DemoQuest.POneClass), 158, CInt(ScreenHeight / 2 - Tex_Demo(18 + DemoQuest.POneClass).Size.X * 1.35 / 2), 0, 0, 656, 775, 486, 574, dfColor, GameWindow, 0, False, False, 0, True, Flip.Normal)

                        ' Player 1's panel is centred on x = ScreenWidth / 4; with a 1024 wide
                        ' screen that is 256, and the 500 wide class label is centred by
                        ' subtracting half the texture width.
                        RenderTexture(Tex_Demo(14 + DemoQuest.POneClass), CInt(x - Tex_Demo(14 + DemoQuest.POneClass).Size.X / 2), CInt(ScreenHeight / 2 - 54), 0, 0, 500, 108, 500, 108, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

                        RenderTexture(Tex_UI(22).graphic.texture, CInt(x - 250), 0, 66, 111, 108, 48, 27, 12, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                        RenderTexture(Tex_UI(22).graphic.texture, CInt(x + 140), 0, 179, 111, 108, 48, 27, 12, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

                        ' The up and down arrows stay on screen until this player has confirmed a
                        ' class.
                        If Not DemoQuest.POneSelected Then
                            'Button ( back and forward)
                            RenderTexture(Tex_Demo(2), x - 22, CInt(ScreenHeight / 2 - 64), 0, 0, 48, 30, 48, 30, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                            RenderTexture(Tex_Demo(2), x - 22, CInt(ScreenHeight / 2 + 32), 0, 30, 48, 30, 48, 30, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                        End If

                        'text Box
                        RenderTexture(Tex_UI(72).graphic.texture, CInt(x - 151 * 2), 45, 0, 0, 604, 80, 604, 80, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                        RenderTexture(Tex_UI(72).graphic.texture, CInt(x - 151 * 2), 45 + 56, 0, 100, 604, 104, 604, 104, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

                        ' The description comes from QuestTalk entry 26, language slot 1, indexed
                        ' by the chosen class.
                        DrawFonte(QuestTalk(26).Lang(1).Message(DemoQuest.POneClass), dfColor, 98 * 2, 29 * 2, 0, GameWindow, False, 11, 22, 320, 1)

                        'gif
                        If PlayerNewCharTimer(0) > 0 Then
                            ' The animation frame is PlayerNewCharAnim plus the running timer, so
                            ' the frame advances as the timer changes; nothing is drawn while the
                            ' timer is 0.
                            Dim GifX As Integer = Tex_Gifs(PlayerNewCharAnim(0) + PlayerNewCharTimer(0)).Size.X
                            Dim GifY As Integer = Tex_Gifs(PlayerNewCharAnim(0) + PlayerNewCharTimer(0)).Size.Y

                            RenderTexture(Tex_Gifs(PlayerNewCharAnim(0) + PlayerNewCharTimer(0)), x + 85, 63, 0, 0, GifX, GifY, GifX, GifY, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                        End If

                        'Player 2
                        x = CInt(ScreenWidth / 2 + ScreenWidth / 4)

                        'character base 
                        RenderTexture(Tex_Demo(18 + DemoQuest.PTwoClass), CInt(ScreenWidth / 2 + 158), CInt(ScreenHeight / 2 - Tex_Demo(18 + DemoQuest.PTwoClass).Size.X * 1.35 / 2), 0, 0, 656, 775, 486, 574, dfColor, GameWindow, 0, False, False, 0, True, Flip.Normal)

                        RenderTexture(Tex_Demo(14 + DemoQuest.PTwoClass), CInt(ScreenWidth / 2 + ScreenWidth / 4 - Tex_Demo(14 + DemoQuest.PTwoClass).Size.X / 2), CInt(ScreenHeight / 2 - 54), 0, 0, 500, 108, 500, 108, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

                        RenderTexture(Tex_UI(22).graphic.texture, CInt(x - 250), 0, 66, 111, 108, 48, 27, 12, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                        RenderTexture(Tex_UI(22).graphic.texture, CInt(x + 140), 0, 179, 111, 108, 48, 27, 12, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

                        If Not DemoQuest.PTwoSelected Then
                            'Button ( back and forward)
                            RenderTexture(Tex_Demo(2), x - 22, CInt(ScreenHeight / 2 - 64), 0, 0, 48, 30, 48, 30, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                            RenderTexture(Tex_Demo(2), x - 22, CInt(ScreenHeight / 2 + 32), 0, 30, 48, 30, 48, 30, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                        End If

                        'text Box
                        RenderTexture(Tex_UI(72).graphic.texture, CInt(x - 151 * 2), 45, 0, 0, 604, 80, 604, 80, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                        RenderTexture(Tex_UI(72).graphic.texture, CInt(x - 151 * 2), 45 + 56, 0, 100, 604, 104, 604, 104, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

                        DrawFonte(QuestTalk(26).Lang(1).Message(DemoQuest.PTwoClass), dfColor, x - 285, 29 * 2, 0, GameWindow, False, 11, 25, 320, 1)

                        'gif
                        If PlayerNewCharTimer(1) > 0 Then
                            Dim GifX As Integer = Tex_Gifs(PlayerNewCharAnim(1) + PlayerNewCharTimer(1)).Size.X
                            Dim GifY As Integer = Tex_Gifs(PlayerNewCharAnim(1) + PlayerNewCharTimer(1)).Size.Y

                            RenderTexture(Tex_Gifs(PlayerNewCharAnim(1) + PlayerNewCharTimer(1)), x + 84, 63, 0, 0, GifX, GifY, GifX, GifY, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                        End If

                        'control button
                        Dim Demo As Vector2 = New Vector2(CInt(Tex_Demo(23).Size.X), CInt(Tex_Demo(23).Size.Y))
                        ' The control hint is scaled by 1.5 and centred horizontally by
                        ' subtracting three quarters of its texture width from the middle of the
                        ' screen.
                        RenderTexture(Tex_Demo(23), CInt((ScreenWidth / 2) - (Demo.x * 1.5 / 2)), CInt(ScreenHeight - (Demo.y * 1.5 / 1.35)), 0, 0, Demo.x * 1.5, Demo.y * 1.5, Demo.x, Demo.y, ColorRGBA(255, 255, 255, 250), GameWindow, 0, False, False, 0, True, Flip.Normal)
                    Case 0
                        ' On map 147 one of two full-screen images is shown depending on
                        ' DemoQuest.stageState; the false branch adds a red tint behind its image.
                        If Player(MyIndex).GetMap() = 147 Then
                            If DemoQuest.stageState Then
                                RenderTexture(Tex_Demo(8), 0, 0, 0, 0, ScreenWidth, ScreenHeight, ScreenWidth, ScreenHeight, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                            Else
                                RenderTexture(Tex_White, 0, 0, 0, 0, ScreenWidth, ScreenHeight, ScreenWidth, ScreenHeight, ColorRGBA(255, 0, 0, 60), GameWindow, 0, False, False, 0, False, Flip.Normal)
                                RenderTexture(Tex_Demo(24), 0, 0, 0, 0, ScreenWidth, ScreenHeight, ScreenWidth, ScreenHeight, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                            End If
                        Else
                            'show game time server
                            DrawFonte(formatMinutes(GameTime), dfColor, 6, 1, 0, GameWindow, False, 1, 0, 0, 1)

                            ' On map 87 the hint image is drawn and the whole sub returns, so the
                            ' staff editor, pause menu, background popup, game time, help bubble
                            ' and death menu are not drawn on that map.
                            If Player(MyIndex).GetMap() = 87 Then
                                Dim Demo As Vector2 = New Vector2(CInt(Tex_Demo(5).Size.X), CInt(Tex_Demo(5).Size.Y))
                                RenderTexture(Tex_Demo(5), 0, CInt(ScreenHeight - 230), 0, 0, Demo.x, Demo.y, Demo.x, Demo.y, ColorRGBA(255, 255, 255, 245), GameWindow, 0, False, False, 0, False, Flip.Normal)
                                Exit Sub
                            End If

                            ' GetWarn records which low-health warnings were shown: 0 none, 1 only
                            ' player 1, 2 only player 2, 3 both.
                            Dim GetWarn As Byte = 0

                            'GifShow
                            If DemoQuest.QuestTask <= 2 Then
                                For G As Long = 1 To 2
                                    ' A warning needs the player to be in the game, above 1 HP,
                                    ' and at or below the Percentage(max HP, 45) value.
                                    If IsPlaying(G) AndAlso (GetPlayerVital(G, Vitals.HP) > 1) AndAlso
                                             Percentage(GetPlayerMaxVital(G, Vitals.HP), 45) >= GetPlayerVital(G, Vitals.HP) Then
                                        Select Case G
                                            Case 1
                                                Dim Demo As Vector2 = New Vector2(CInt(Tex_Demo(4).Size.X), CInt(Tex_Demo(4).Size.Y))
                                                RenderTexture(Tex_Demo(4), 0, CInt(ScreenHeight - Demo.y * 1.5 / 1.35), 0, 0, Demo.x * 1.5, Demo.y * 1.5, Demo.x, Demo.y, ColorRGBA(255, 255, 255, 190), GameWindow, 0, False, False, 0, True, Flip.Normal)
                                                GetWarn = 1
                                            Case 2
                                                Dim Demo As Vector2 = New Vector2(CInt(Tex_Demo(4).Size.X), CInt(Tex_Demo(4).Size.Y))
                                                RenderTexture(Tex_Demo(4), CInt(ScreenWidth - Demo.x * 1.5), CInt(ScreenHeight - Demo.y * 1.5 / 1.35), 0, 0, Demo.x * 1.5, Demo.y * 1.5, Demo.x, Demo.y, ColorRGBA(255, 255, 255, 190), GameWindow, 0, False, False, 0, True, Flip.Normal)

                                                If GetWarn > 0 Then
                                                    GetWarn = 3
                                                Else
                                                    GetWarn = 2
                                                End If
                                        End Select
                                    End If
                                Next G

                                ' When both players are warned, the sub returns here, skipping the
                                ' level hints and every overlay after this block.
                                If GetWarn = 3 Then Exit Sub
                            End If

                            ' The level hint for player 1 is held back only when GetWarn is
                            ' exactly 1; if just player 2 was warned, player 1's hint still shows.
                            If Player(1).GetLevel() < 5 And Not GetWarn = 1 Then
                                Dim Demo As Vector2 = New Vector2(CInt(Tex_Demo(14).Size.X), CInt(Tex_Demo(14).Size.Y))
                                RenderTexture(Tex_Demo(14), 0, CInt(ScreenHeight - Demo.y * 1.5 / 1.35), 0, 0, Demo.x * 1.5, Demo.y * 1.5, Demo.x, Demo.y, ColorRGBA(255, 255, 255, 205), GameWindow, 0, False, False, 0, True, Flip.Normal)
                            End If

                            ' Player 2's level hint also requires player 2 to be in the game, and
                            ' is held back when only player 2 was warned.
                            If IsPlaying(2) And Player(2).GetLevel() < 5 And Not GetWarn = 2 Then
                                Dim Demo As Vector2 = New Vector2(CInt(Tex_Demo(14).Size.X), CInt(Tex_Demo(14).Size.Y))
                                RenderTexture(Tex_Demo(14), CInt(ScreenWidth - Demo.x * 1.5), CInt(ScreenHeight - Demo.y * 1.5 / 1.35), 0, 0, Demo.x * 1.5, Demo.y * 1.5, Demo.x, Demo.y, ColorRGBA(255, 255, 255, 205), GameWindow, 0, False, False, 0, True, Flip.Normal)
                            End If

                            ' The demo text box is anchored near the bottom-right corner; the box
                            ' itself is drawn 415 pixels further left of this point.
                            Dim startX As Integer = ScreenWidth - 330
                            Dim startY As Integer = ScreenHeight - 350

                            Dim currentRoom As Integer = Player(MyIndex).GetMap()

                            If DemoQuest.showText Then
                                ' The box texture is stretched by 1.58 horizontally and 1.19
                                ' vertically to fit the text drawn inside it.
                                RenderTexture(Tex_UI(135).graphic.texture, startX - 415, startY + 29, 0, 0, Convert.ToInt64(Tex_UI(135).graphic.texture.Size.X * 1.58), Convert.ToInt64(Tex_UI(135).graphic.texture.Size.Y * 1.19), Tex_UI(135).graphic.texture.Size.X, Tex_UI(135).graphic.texture.Size.Y, ColorRGBA(255, 255, 255, 150), GameWindow, 0, False, False, 0, True, Flip.Normal)
                                DrawFonte(DemoQuest.copyText, dfColor, startX - 400, startY + 34, 0, GameWindow, False, 2, 33, 190, 2.0)
                            End If
                        End If
                End Select

            End If

            DrawStaffEditor()

            'puse menu
            If GUIWindow(54).Visible Then DrawUI_Escape()

            'draw UI Popup - Quest Log
            If UI_Background > 0 Then
                x = 64

                Dim h As Integer = ScreenHeight - (x * 2)

                RenderTexture(Tex_White, 0, 0, 0, 0, ScreenWidth, ScreenHeight, ScreenWidth, ScreenHeight, ColorRGBA(0, 0, 0, 255), GameWindow, 0, False, False, 0, False, Flip.Normal)
                RenderTexture(Tex_UI(UI_Background).graphic.texture, 0, x, 0, 0, ScreenWidth, h, Tex_UI(UI_Background).graphic.texture.Size.X, Tex_UI(UI_Background).graphic.texture.Size.Y, dfColor, GameWindow, 0, False, False, 0, True, Flip.Normal)

                'Text show To close
                DrawFonte(GetText(177, Nothing), IIf(chatShowLine = Nothing, dfColor, getColor.Yellow), 25, ScreenHeight - (28 + 15), 0, GameWindow, False, 2, 0, 0, 1)
            End If

            ' These overlays come after the background popup, so they stay visible above it.
            DrawGameTime()

            If tutorialIndex > -1 Then DrawHelpBubble()

            If GUIWindow(40).Visible Then DrawMenuDeath()

            'Halloween greeting, shown on October nights.
            If (Not ServerOption.Demo And DateAndTime.Now.Month = 10) _
                AndAlso (DayTime = False And NightAmount > 0 And NightAmount < 255) Then

                ' The text's alpha follows NightAmount, so it fades with the night; the condition
                ' excludes both 0 and 255.
                DrawFonte(If(Options.Lang = "ES", "¡Feliz Halloween!", "Happy Halloween!"), ColorRGBA(255, 0, 0, NightAmount), (ScreenWidth / 2) - 70, 80, 0, GameWindow, False, 11, 0, 0, 1)

            End If

        Catch ex As Exception
            ' Any other failure skips the rest of this frame's GUI and is handed to
            ' GetExceptionInfo.
            GetExceptionInfo(ex, "", False)
        End Try

    End Sub
    ''' <summary>
    ''' The header sits 40 pixels above pos, each reward row is 40 pixels high below it, and a 15
    ''' pixel footer closes the list under the last row.
    ''' </summary>
    Public Sub DrawUI_FishList(ByVal pos As Vector2)
        Dim itemPrize As String = Nothing
        Dim tempId As String = Nothing
        ' profCheck(0) reveals item names and icons and profCheck(1) reveals rarity; each depends
        ' on a different equipped slot having Tool 4.
        Dim profCheck(1) As Boolean
        Dim I As Integer
        ' O starts at -1 so the first shown reward gets row 0, right under the header.
        Dim O As SByte = -1

        With Resource(FishShoal)
            profCheck(0) = Item(Player(MyIndex).GetEquipmentId(Equipment.Weapon)).Tool = 4
            profCheck(1) = Item(Player(MyIndex).GetEquipmentId(Equipment.Helmet)).Tool = 4

            itemPrize = GetResourceName(FishShoal)

            'Topico
            RenderTexture(Tex_UI(7).graphic.texture, pos.x, pos.y - 40, 0, 0, 211, 35, 211, 35, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
            ' The shoal name is centred in the 211 wide header: pos.x + 105 minus half the text
            ' width.
            DrawFonte(itemPrize, dfColor, CInt(pos.x + (211 \ 2) - (GetFontWidth(itemPrize, 4) / 2)), pos.y - 28, 0, GameWindow, False, 4, 0, 0, 1)

            ' Reward slots are read from 10 down to 1 and empty ids are skipped, so rows stay
            ' packed without gaps and slot 10 is listed first.
            For I = 10 To 1 Step -1
                If Resource(FishShoal).reward.all(I).id = 0 Then
                Else
                    O += 1
                    'cuadricula
                    RenderTexture(Tex_UI(7).graphic.texture, pos.x, pos.y - 5 + (O * 40), 0, 40, 211, 40, 211, 40, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

                    If profCheck(0) = True Then
                        itemPrize = GetItemName(.reward.all(I).id, 0)
                        DrawItemIcon(.reward.all(I).id, New Vector2(pos.x + 20, pos.y - 1 + (O * 40)), dfColor, 0, Nothing, 0, Flip.Normal, False)
                    Else
                        ' Without the weapon check the reward is masked as "???" with a
                        ' placeholder icon.
                        itemPrize = "???"
                        RenderTexture(Tex_Misc(27), pos.x + 26, pos.y + 6 + (O * 40), 0, 0, 20, 20, 20, 20, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                    End If

                    DrawFonte(itemPrize, ColorRGBA(90, 20, 77, 255), pos.x + 60, pos.y + (O * 40), 0, GameWindow, False, 3, 0, 0, 1)

                    If profCheck(1) = True Then
                        ' Rarity comes from round(100 / chance): chance 2 gives 50, Common; 5
                        ' gives 20, Extremely_Rare; 20 gives 5, Very_Rare; 50 gives 2, falling
                        ' through to Masterful, as does any value above 100.
                        Dim rarityId As Double = Math.Round(100 / .reward.all(I).chance)

                        tempId = If(rarityId >= 30 AndAlso rarityId <= 100, GetEnumName(ItemRarity.Common, GetType(ItemRarity)), If(rarityId >= 10 AndAlso rarityId <= 29, GetEnumName(ItemRarity.Extremely_Rare, GetType(ItemRarity)), If(rarityId >= 3 AndAlso rarityId <= 9, GetEnumName(ItemRarity.Very_Rare, GetType(ItemRarity)), GetEnumName(ItemRarity.Masterful, GetType(ItemRarity)))))
                    Else
                        tempId = "???"
                    End If

                    DrawFonte(tempId, ColorRGBA(90, 20, 77, 255), pos.x + 60, 14 + pos.y + (O * 40), 0, GameWindow, False, 3, 0, 0, 1)

                End If

            Next
            ' The footer is drawn after the last filled row; with no rewards O stays -1 and the
            ' footer sits 7 pixels above pos, directly under the header.
            RenderTexture(Tex_UI(7).graphic.texture, pos.x, pos.y - 7 + ((O + 1) * 40), 0, 79, 211, 15, 211, 15, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

        End With

    End Sub

End Module
