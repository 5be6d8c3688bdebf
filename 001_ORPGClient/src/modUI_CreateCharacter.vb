''' <summary>
''' Draws the character-creation screen and handles clicks on its buttons, with both routines
''' sharing the createChar selection state (sex, class, sprite, hair and hair tint indices). The
''' draw routine first renders the scrolling background and fog, then the selected body sprite and
''' hair preview at class-specific offsets, then the creation panel, class animation, titles, class
''' bars and stat labels. The input routine changes those createChar indices on a left-button
''' release, and the next draw call shows the result. A button acts only if it was marked Pressed on
''' mouse-down and then released with the left button.
''' </summary>
Module modUI_CreateCharacter
    '--------------------------------------------------------------------
    Public Sub DrawUI_CreateCharacter(ByVal X As Integer, ByVal Y As Integer, ByVal Size As Vector2)
        Try
            ' Chuva do fundo
            RenderTexture(Tex_UI(34).graphic.texture, ParallaxX2, 0, 0, 0, ScreenWidth, ScreenHeight, 1024, 640, dfColor, GameWindow, , , , , True)
            RenderTexture(Tex_UI(34).graphic.texture, ParallaxX2 + ScreenWidth, 0, 0, 0, ScreenWidth, ScreenHeight, 1024, 640, dfColor, GameWindow, , , , , True)
            RenderTexture(Tex_UI(32).graphic.texture, 0, 0, 0, 0, ScreenWidth, ScreenHeight, 1024, 640, dfColor, GameWindow, , , , , True) ' Fog

            ' At resolution 0 the preview sprite and hair are drawn in the zoomed view. At other
            ' resolutions they are drawn in whatever view is current until the later SetGameView
            ' call.
            If Options.Resolution = 0 Then SetGameView(True, ScreenZoom)

            Dim tWidth As Integer, tHeight As Integer, Sprite As Integer, Hair As Integer, dX As Integer, dY As Integer

            Dim textureData As Vector2 = New Vector2(0, 0)
            ' The selected hair tint also colours the class overlay textures drawn for classes 4
            ' and 2, not only the hair.
            Dim Tint As SFML.Graphics.Color = createChar.HairTint(createChar.HairTintSelect)
            'sprite
            If createChar.SexSelect = 0 Then
                Sprite = createChar.Sprite(createChar.SpriteSelect).Male
                Sprite = createChar.Sprite(createChar.SpriteSelect).MFace
                Hair = createChar.Hair(createChar.HairSelect).Male
            Else
                Sprite = createChar.Sprite(createChar.SpriteSelect).Female
                Sprite = createChar.Sprite(createChar.SpriteSelect).FFace
                Hair = createChar.Hair(createChar.HairSelect).Female
            End If

            If Sprite > 0 Then
                textureData = New Vector2(Tex_CustomPlayer(Sprite).Size.X, Tex_CustomPlayer(Sprite).Size.Y)
                ' The offsets depend on resolution, and resolution 7 is treated as 6. For example,
                ' resolution 3 gives dY = 110 - 3*18 = 56, resolution 7 gives 110 - 108 = 2, and
                ' resolution 0 uses the fixed -590/-320. The offsets are then passed to
                ' getTextureScreenPosition with ScreenPosition.Center before the draw calls use
                ' them.
                dX = IIf(Options.Resolution = 0, -590, 10)
                dY = IIf(Options.Resolution = 0, -320, 110 - (IIf(Options.Resolution = 7, 6, Options.Resolution) * 18))
                getTextureScreenPosition(ScreenPosition.Center, dX, dY, Tex_CustomPlayer(Sprite).Size)
                ' desenha presets nativos do pokedark
                Select Case createChar.ClassSelect
                    Case 3 ' verif se é mage

                        ' Unlike the other branches, this branch passes a negative source width.
                        RenderTexture(Tex_CustomPlayer(Sprite), dX + 465, dY - 10, 0, 0, -textureData.x, textureData.y, textureData.x, textureData.y, dfColor, GameWindow)


                    Case 4 ' verif se é Warrior

                        RenderTexture(Tex_Misc(14), dX - 90, dY - 5, 0, 0, 468, 574, 468, 574, Tint, GameWindow)
                        RenderTexture(Tex_CustomPlayer(Sprite), dX - 90, dY - 5, 0, 0, textureData.x, textureData.y, textureData.x, textureData.y, dfColor, GameWindow)

                    Case 2 ' verif se é Jorney

                        RenderTexture(Tex_Misc(40), dX - 108, dY + 15, 0, 0, 468, 574, 468, 574, Tint, GameWindow)
                        RenderTexture(Tex_CustomPlayer(Sprite), dX - 108, dY + 15, 0, 0, textureData.x, textureData.y, textureData.x, textureData.y, dfColor, GameWindow)

                        ' For a female character in class 2, this draws the male-face texture from
                        ' source row 400 downward, at 400 pixels lower on screen. Only the part
                        ' below row 400 is laid over the sprite just drawn.
                        If createChar.SexSelect = 1 Then RenderTexture(Tex_CustomPlayer(createChar.Sprite(createChar.SpriteSelect).MFace), dX - 108, dY + 15 + 400, 0, 400, textureData.x, textureData.y - 400, textureData.x, textureData.y - 400, dfColor, GameWindow)

                    Case Else
                        RenderTexture(Tex_CustomPlayer(Sprite), dX - 120, dY, 0, 0, textureData.x, textureData.y, textureData.x, textureData.y, dfColor, GameWindow)

                End Select
            End If

            'hair
            If Not IsNothing(Tex_CustomHair(Hair)) Then
                textureData = New Vector2(Tex_CustomHair(Hair).Size.X, Tex_CustomHair(Hair).Size.Y)
                ' The hair uses its own base X offset (-550 or 50 instead of -590 or 10), while Y
                ' uses the same resolution formula as the sprite. Each class and sex then adds a
                ' small fixed shift.
                dX = IIf(Options.Resolution = 0, -550, 50)
                dY = IIf(Options.Resolution = 0, -320, 110 - (IIf(Options.Resolution = 7, 6, Options.Resolution) * 18))
                getTextureScreenPosition(ScreenPosition.Center, dX, dY, Tex_CustomPlayer(Sprite).Size)
                Select Case createChar.ClassSelect
                    Case Is = 3
                        RenderTexture(Tex_CustomHair(Hair), dX + 44, dY + 38, 0, 0, textureData.x, textureData.y, textureData.x, textureData.y, Tint, GameWindow)
                    Case Is = 4
                        If createChar.SexSelect = SexType.Male Then
                            RenderTexture(Tex_CustomHair(Hair), dX - 34, dY - 19, 0, 0, textureData.x, textureData.y, textureData.x, textureData.y, Tint, GameWindow)
                        Else
                            RenderTexture(Tex_CustomHair(Hair), dX - 34, dY - 21, 0, 0, textureData.x, textureData.y, textureData.x, textureData.y, Tint, GameWindow)
                        End If
                    Case Is = 2
                        If createChar.SexSelect = SexType.Male Then
                            RenderTexture(Tex_CustomHair(Hair), dX - 147, dY + 14, 0, 0, textureData.x, textureData.y, textureData.x, textureData.y, Tint, GameWindow)
                        Else
                            RenderTexture(Tex_CustomHair(Hair), dX - 148, dY + 15, 0, 0, textureData.x, textureData.y, textureData.x, textureData.y, Tint, GameWindow)
                        End If
                    Case Else
                        RenderTexture(Tex_CustomHair(Hair), dX, dY, 0, 0, textureData.x, textureData.y, textureData.x, textureData.y, Tint, GameWindow)
                End Select
            End If

            ' The panel and everything after it are drawn in the zoomed view, whatever the
            ' resolution.
            SetGameView(True, ScreenZoom)

            dX = getScreenPositionX(GUIWINDOW_NEWCHAR)
            dY = getScreenPositionY(GUIWINDOW_NEWCHAR)
            ' In a zoomed window, the screen position is divided by ScreenZoom to get coordinates
            ' inside the zoomed view. For example, 400 with a zoom of 2 becomes 200.
            If GUIWindow(GUIWINDOW_NEWCHAR).Zoom Then
                dX /= ScreenZoom
                dY /= ScreenZoom
            End If
            RenderTexture(Tex_UI(GUIWindow(GUIWINDOW_NEWCHAR).pic).graphic.texture, dX, dY, 0, 0, 174, 191, 174, 191, dfColor, GameWindow)

            DrawButtonByWindow(GUIWINDOW_NEWCHAR)

            tWidth = X
            tHeight = Y

            ' The animation frame index is NewCharacterClass plus NewCharacterTimer. A class click
            ' resets NewCharacterTimer to 1, so the animation restarts from its first frame.
            Dim sW As Integer = Tex_Gifs(NewCharacterClass + NewCharacterTimer).Size.X      'Tex_Gif Select Case
            Dim sH As Integer = Tex_Gifs(NewCharacterClass + NewCharacterTimer).Size.Y

            ' A tinted 250x130 white rectangle is drawn first as the backdrop behind the class
            ' animation. The background panel is drawn after it.
            RenderTexture(Tex_White, tWidth + 18, tHeight + 315, 0, 0, 250, 130, 250, 130, ColorRGBA(230, 167, 115, 255), GameWindow) 'Calc Tex_Gif Select Case
            RenderTexture(Tex_Gifs(NewCharacterClass + NewCharacterTimer), tWidth + 39, tHeight + 310, 0, 0, sW, sH, sW, sH, dfColor, GameWindow) 'Calc Tex_Gif Select Case

            RenderTexture(Tex_UI(GUIWindow(GUIWINDOW_NEWCHARBG).pic).graphic.texture, tWidth, tHeight, 0, 0, GUIWindow(GUIWINDOW_NEWCHARBG).Width, 502, GUIWindow(GUIWINDOW_NEWCHARBG).Width, 502, dfColor, GameWindow)

            RenderTexture(Tex_Misc(CLASS_ICON_POSITION + createChar.ClassSelect), tWidth + 27, tHeight + 318, 0, 0, 15, 15, 15, 15, dfColor, GameWindow)
            ' menuShowLine is appended to the name text as the typing caret, and the text is
            ' centred around tWidth + 149.
            DrawFonte($"{charDialogue}{menuShowLine}", dfColor, AlignCenter(charDialogue, tWidth + 149, 1), tHeight + 43, , GameWindow)
            DrawUITitle(UIEnum.UI_MENU_NEWCHAR, New Vector2(tWidth, tHeight - 1), Lang.newchar_Name)
            DrawUITitle(UIEnum.UI_MENU_NEWCHAR, New Vector2(tWidth, tHeight + 111), Lang.newChar_Appearance)
            DrawUITitle(UIEnum.UI_MENU_NEWCHAR, New Vector2(tWidth, tHeight + 275), Lang.newChar_Info)

            NewCharacterDrawSprite(tWidth, tHeight)
            drawClassBars(createChar.ClassSelect, tWidth, tHeight)

            ' The four stat labels start at tHeight + 427 and are spaced 15 pixels apart.
            DrawFonte($"{GetText(MsgType.stats_Atk)}:", dfColor, tWidth + 28, tHeight + 432 - 5, , GameWindow, , 6)
            DrawFonte($"{GetText(MsgType.stats_Def)}:", dfColor, tWidth + 28, tHeight + 432 - 5 + 15, , GameWindow, , 6)
            DrawFonte($"{GetText(MsgType.stats_Int)}:", dfColor, tWidth + 28, tHeight + 432 - 5 + 30, , GameWindow, , 6)
            DrawFonte($"{GetText(MsgType.stats_Spd)}:", dfColor, tWidth + 28, tHeight + 432 - 5 + 45, , GameWindow, , 6)
            DrawButtonByWindow(GUIWINDOW_NEWCHARBG)
        Catch ex As Exception

        End Try

        ' This runs outside the Try, so the view is reset even when drawing throws and the
        ' exception is swallowed.
        SetGameView(False, ScreenZoom)

    End Sub
    '--------------------------------------------------------------------
    Public Sub Input_MenuCreateCharacter(ByVal buttonNum As Integer, ByVal mouseButton As Byte, ByVal mouseHandle As Byte)
        ' Mouse-down only marks the button Pressed. The action runs on the matching left-button
        ' release.
        Select Case mouseHandle

            Case =ButtonInputState.Down   'MOUSE_DOWN
                If mouseButton = MOUSE.Left Then 'Mouse Left
                    Buttons(buttonNum).state = ButtonInputState.Pressed
                Else

                End If

            Case =ButtonInputState.Up
                If Buttons(buttonNum).state = ButtonInputState.Pressed Then
                    If mouseButton = MOUSE.Left Then 'Mouse Left

                        Select Case buttonNum
                            Case BUTTON_NEWCHARCLASSSELECT To BUTTON_NEWCHARCLASSSELECT + (MAX_CLASSES) - 1
                                Dim index As Byte

                                ' The offset is buttonNum - BUTTON_NEWCHARCLASSSELECT + 1, and
                                ' offsets 2/3 and 4/5 are swapped. For example, the third class
                                ' button (offset 3) selects class index 2.
                                Select Case buttonNum - (BUTTON_NEWCHARCLASSSELECT - 1)
                                    Case 2
                                        index = 3
                                    Case 3
                                        index = 2
                                    Case 4
                                        index = 5
                                    Case 5
                                        index = 4
                                    Case Else
                                        index = buttonNum - (BUTTON_NEWCHARCLASSSELECT - 1)
                                End Select

                                ' Only these four classes can be selected. Any other mapped index
                                ' leaves the current class unchanged.
                                If (index = CLASS_WARRIOR) Or (index = CLASS_MAGE) Or (index = CLASS_JORNEY) Or (index = CLASS_PIRATE) Then
                                    NewCharacterTimer = 1
                                    createChar.ClassSelect = index
                                    LoadCharClass(createChar.ClassSelect)
                                End If

                            ' The loop selects i = buttonNum - BUTTON_NEWCHARHAIRTINT + 1. For
                            ' example, BUTTON_NEWCHARHAIRTINT + 2 selects tint 3. If i would
                            ' exceed the upper bound of HairTint, the selection stays as it was.
                            Case BUTTON_NEWCHARHAIRTINT To BUTTON_NEWCHARHAIRTINT + 9
                                For i = 1 To UBound(createChar.HairTint)
                                    If buttonNum = BUTTON_NEWCHARHAIRTINT - 1 + i Then
                                        createChar.HairTintSelect = i
                                        Exit For
                                    End If
                                Next

                            Case BUTTON_NEWCHARSEXMALE To BUTTON_NEWCHARSEXFEMALE

                                ' The male button gives 0 and the female button gives 1. Sprite
                                ' and hair reset to entry 1 because the indices are read from
                                ' different male and female fields.
                                createChar.SexSelect = buttonNum - BUTTON_NEWCHARSEXMALE
                                createChar.HairSelect = 1
                                createChar.SpriteSelect = 1

                                ' The two sex buttons are treated as adjacent, so clearing the
                                ' neighbour's state leaves only the clicked button marked.
                                If buttonNum > BUTTON_NEWCHARSEXMALE Then
                                    Buttons(buttonNum - 1).state = ButtonInputState.Empty
                                Else
                                    Buttons(buttonNum + 1).state = ButtonInputState.Empty
                                End If
                            Case BUTTON_NEWCHARPIC
                                createChar.SpriteSelect += 1
                                ' The selection wraps to 1, not 0, after the last sprite. The hair
                                ' selection below does the same.
                                If createChar.SpriteSelect > UBound(createChar.Sprite) Then createChar.SpriteSelect = 1

                            Case BUTTON_NEWCHARHAIR
                                createChar.HairSelect += 1
                                If createChar.HairSelect > UBound(createChar.Hair) Then createChar.HairSelect = 1

                            Case BUTTON_NEWCHARCONFIRM
                                ' WaitChar blocks repeated create requests once one has been sent.
                                If Not WaitChar Then MenuState(MenuStateType.CharacterCreate) : WaitChar = True
                            Case BUTTON_NEWCHARBACK
                                If Not WaitChar Then
                                    ' From character select, Back returns to the login window.
                                    ' Otherwise, it closes and drops the socket if one is
                                    ' connected.
                                    If MenuGUIs = InterfaceWindow.UI_Charselect Then
                                        MenuGUIs = InterfaceWindow.UI_Login
                                    Else
                                        If IsConnected() Then
                                            PlayerSocket.Close()
                                            PlayerSocket = Nothing
                                        End If
                                    End If
                                End If
                        End Select
                    Else

                    End If

                End If

        End Select
    End Sub
    '--------------------------------------------------------------------
End Module
