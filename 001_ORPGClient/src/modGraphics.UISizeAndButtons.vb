' Computes the on-screen size of a UI window and draws the buttons of one window, including their
' hover and pressed states, captions and per-window extras. GetUISize scales a window's stored
' width and height by GetScreenView when the window is zoomed, and overrides the size for the chat
' and buy/sell shop windows. DrawButtonByWindow walks the window's button id list, renders each
' button's normal, hover or clicked texture with its caption, then adds window-specific overlays
' such as hotkey labels, class names, rank icons and joystick icons. Both routines read shared
' globals (GUIWindow, Buttons, Shop, InShop, the mouse position and textures), and
' DrawButtonByWindow also writes CursorAnim and TermsOfServiceColor as side effects.
Option Explicit On
Imports SFML.Graphics

Partial Module modGraphics

    ''' <summary>
    ''' Returns the width (X) and height (Y) in pixels, or a zero vector when uiNum is rejected or
    ''' any step throws.
    ''' </summary>
    Public Function GetUISize(ByVal uiNum As Object) As Vector2
        Try

            ' uiNum is checked by NotValid against 84 before it is used to index GUIWindow, and a
            ' rejected value gives a zero size.
            If NotValid(uiNum, 84) Then
                Return New Vector2(0, 0)
            End If

            Dim uiWindow = GUIWindow(uiNum)
            Dim _Size As Vector2

            ' Zoomed windows scale both sides by the same view factor, and CInt rounds the result
            ' to whole pixels; for example, a width of 200 at a factor of 1.5 becomes 300.
            If uiWindow.Zoom Then
                _Size = New Vector2(CInt(((uiWindow.Width * GetScreenView(uiNum)))), CInt(((uiWindow.Height * GetScreenView(uiNum)))))
            Else
                _Size = New Vector2(uiWindow.Width, uiWindow.Height)
            End If

            Select Case uiNum

                Case UIEnum.CHAT
                    Dim newHeight As Integer = _Size.Y

                    ' The chat height depends only on the line count and the font height, not on
                    ' the stored window height; for example, 10 lines with a "W" height of 12
                    ' gives 34 + 10 * (12 + 6) + 4 = 218.
                    newHeight = 34 + (MAX_CHATLINES * (GetTextHeight("W", GetChatFontSize(), 1) + 6) + 4)

                    ' At resolution settings below 7 the width is a screen position minus 8
                    ' percent of ScreenWidth; otherwise the scaled window width is kept. IIf
                    ' evaluates both branches, so both are computed every time.
                    Return New Vector2(CInt(IIf(Options.Resolution < 7, getScreenPositionX(2, 0, True) - Percentage(ScreenWidth, 8), _Size.X)), newHeight)

                Case UIEnum.SHOP
                    ' Shop(InShop) is read only when the shop window is being measured; if InShop
                    ' is out of range, the exception is caught below and a zero size is returned.
                    Select Case Shop(InShop).Type
                        Case ShopType.BUY, ShopType.SELL
                            If uiWindow.Zoom Then
                                ' Buy and sell shops take their size from the small inventory-shop
                                ' texture rather than from the window record, scaled by the same
                                ' view factor when zoomed.
                                Return New Vector2(CInt(((Tex_UI(UITexture.GUI_INVENTORY_SHOP_SMALL).graphic.texture.Size.X * GetScreenView(uiNum)))), CInt(((Tex_UI(UITexture.GUI_INVENTORY_SHOP_SMALL).graphic.texture.Size.Y * GetScreenView(uiNum)))))
                            Else
                                Return New Vector2(Tex_UI(UITexture.GUI_INVENTORY_SHOP_SMALL).graphic.texture.Size.X, Tex_UI(UITexture.GUI_INVENTORY_SHOP_SMALL).graphic.texture.Size.Y)
                            End If

                        Case Else
                            Return _Size
                    End Select
                ' Inventory currently uses the same size as the default path.
                Case UIEnum.INVENTORY
                    Return _Size
            End Select

            Return _Size
        Catch ex As Exception

            ' Errors are logged and then fall through to the zero vector, so callers cannot tell a
            ' failure apart from an invalid uiNum.
            GetExceptionInfo(ex, "", False)
        End Try

        Return New Vector2(0, 0)
    End Function

    ''' <summary>
    ''' Draws up to maxButtons buttons of one window, in list order, for the current frame; a
    ''' forceTransparency other than 255 overrides the alpha of the tint used for every button.
    ''' </summary>
    Public Sub DrawButtonByWindow(ByVal GUI_WINDOW As Integer, Optional ByVal maxButtons As Integer = 50, Optional ByVal forceTransparency As Byte = 255)
        Dim Button As Long, X As Long, Y As Long, W As Long, H As Long, DrawX As Long, DrawY As Long, sString As String, buttonText As String, state As Integer, ButtonFont As Integer, normal As Boolean, ButtonPic As Integer
        Dim tint As Color = dfColor
        ' The cursor is reset on every call, so a hover detected by an earlier call in the same
        ' frame is cleared unless this call also finds one.
        CursorAnim = 0 ' 0 = flecha normal
        ' Only IndexOutOfRangeException is caught; it silently ends the loop, and any other
        ' exception propagates to the caller.
        Try
            ' x1 is the slot index within the window's button list, while Button is the global id
            ' stored in that slot; the per-window extras further down switch on x1, not on the id.
            For x1 As Long = 1 To maxButtons
                ' Only slots below UBound are visited, so the slot at the upper bound itself is
                ' never drawn.
                If x1 < UBound(GUIWindow(GUI_WINDOW).Button) Then ' to prevent out of range error
                    ' A slot holding -1 is empty, and a button whose picture number exceeds the
                    ' loaded count of graphic set 13 is skipped entirely.
                    If GUIWindow(GUI_WINDOW).Button(x1) > -1& AndAlso Buttons(GUIWindow(GUI_WINDOW).Button(x1)).PicNum <= GraphicFiles(13).Max Then
                        If CanDrawButton(GUI_WINDOW, GUIWindow(GUI_WINDOW).Button(x1)) Then
                            Button = GUIWindow(GUI_WINDOW).Button(x1)

                            'get hair tint if applicable
                            tint = dfColor
                            'hair gradient color
                            If Button >= 23 And Button <= 32 Then
                                ' Button ids 23 to 32 map to HairTint entries 1 to 10; if the
                                ' array is shorter, Button becomes 0 and the texture and caption
                                ' block below is skipped for that slot.
                                If Not IsNothing(createChar.HairTint) Then
                                    If Button - 22 <= UBound(createChar.HairTint) Then
                                        tint = createChar.HairTint(Button - 22)
                                    Else
                                        Button = 0
                                    End If
                                End If
                            End If

                            ' tint is an SFML Color structure, so changing its alpha affects only
                            ' this local copy.
                            If forceTransparency <> 255 Then tint.A = (forceTransparency)

                            With Buttons(Button)
                                Dim NotDisplaying As Boolean = False
                                ' The position is fetched twice, once for each coordinate, with
                                ' the same arguments.
                                X = GetButtonPosition(GUI_WINDOW, Button, False).X
                                Y = GetButtonPosition(GUI_WINDOW, Button, False).Y
                                W = .Width
                                H = .Height
                                ' ButtonPic can differ from .PicNum: the cash shop replaces it
                                ' with a category icon below.
                                ButtonPic = .PicNum
                                normal = False

                                Select Case GUI_WINDOW
                                    Case UIEnum.CASHSHOP
                                        'Exceptions
                                        If Button <> 140 And Button < 171 Then ' Lo siento, pero el pug.
                                            ' In the cash shop, ids above 129 plus the category's
                                            ' MaxSub count are hidden, except id 140 and ids of
                                            ' 171 and above; for example, with MaxSub 3, ids 130
                                            ' to 132 stay visible and 133 to 139 are hidden.
                                            If Button > 129 + Category(CashCategory).MaxSub Then
                                                NotDisplaying = True
                                            End If
                                        End If
                                        If Button >= 130 AndAlso Button <= 139 Then
                                            ' Ids 130 to 139 map to sub-categories 1 to 10 of the
                                            ' current cash category, whose icon replaces the
                                            ' button picture.
                                            ButtonPic = CashShop(Category(CashCategory).SubCategory(Button - 129)).Icon
                                        End If
                                End Select
                                ' Texture and caption are drawn only for a real id, a visible
                                ' button and a picture within range; the per-window extras after
                                ' End With still run even when this block is skipped.
                                If Button > 0 AndAlso NotDisplaying = False AndAlso ButtonPic > 0 AndAlso ButtonPic <= GraphicFiles(13).Max Then
                                    Dim flipMode As Flip
                                    ' The drawn size comes from the texture, which overwrites the
                                    ' Width and Height taken from the button record.
                                    W = Tex_Buttons(ButtonPic).Size.X
                                    H = Tex_Buttons(ButtonPic).Size.Y
                                    ' If both flags are set, the horizontal flip wins.
                                    flipMode = IIf(.FlipHorizontal, Flip.Horizontal, IIf(.flipV, Flip.Vertical, Flip.Normal))
                                    Select Case .state
                                        ' Only the clicked state sets normal, which later pushes
                                        ' the caption down a pixel or two to look pressed; clicked
                                        ' and disabled share the same texture set.
                                        Case 2 'clicked
                                            normal = True
                                            RenderTexture(Tex_Buttons_C(ButtonPic), X, Y, 0, 0, W, H, W, H, tint, GameWindow, 0, False, False, 0, False, flipMode)
                                        Case 3 'disabled
                                            RenderTexture(Tex_Buttons_C(ButtonPic), X, Y, 0, 0, W, H, W, H, tint, GameWindow, 0, False, False, 0, False, flipMode)
                                        Case Else
                                            Dim onButton As Boolean
                                            If InGame Then
                                                ' In game, a hover counts only when the mouse is
                                                ' inside the box and this window is the one in
                                                ' ClickOnGUI, or when the window is the menu
                                                ' background or the game menu, which are always
                                                ' allowed.
                                                onButton = IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(X, Y), New Vector2(W, H), GUIWindow(GUI_WINDOW).Zoom) AndAlso ((ClickOnGUI = GUI_WINDOW OrElse GUI_WINDOW = UIEnum.MENU_BG) OrElse GUI_WINDOW = UIEnum.GUI_GAMEMENU)
                                            Else
                                                Dim eventGUi = New clsMenuUI(MenuGUIs)
                                                ' Outside the game, the hit box comes from
                                                ' clsMenuUI's position for this id, with the size
                                                ' scaled by ScreenZoom and the zoom flag turned off.
                                                onButton = IsTriggerBox(New Vector2(GlobalX, GlobalY), eventGUi.GetPos(Button), New Vector2(W * ScreenZoom, H * ScreenZoom), False)
                                            End If
                                            If onButton Then
                                                RenderTexture(Tex_Buttons_H(ButtonPic), X, Y, 0, 0, W, H, W, H, tint, GameWindow, 0, False, False, 0, False, flipMode)
                                                CursorAnim = 1 ' turn into a glove when cursor is on button
                                            Else
                                                RenderTexture(Tex_Buttons(ButtonPic), X, Y, 0, 0, W, H, W, H, tint, GameWindow, 0, False, False, 0, False, flipMode)
                                            End If
                                    End Select

                                    ' the text
                                    If .Name <> Nothing Then
                                        ButtonFont = getButtonFontType(.Name)
                                        ' For fonts other than the four listed, the pressed offset
                                        ' is cancelled unless the picture is 70, so a pressed
                                        ' DFBPix8 caption moves down 2 pixels only on picture 70.
                                        If ButtonFont <> FontType.TeamSpeak10 And ButtonFont <> FontType.Prog_6 And ButtonFont <> FontType.Aerial08 And ButtonFont <> FontType.TeamSpeak8 Then
                                            If ButtonPic <> 70 Then
                                                normal = False
                                            End If
                                        End If
                                        ' If the font is rejected by NotValid against 20, Return
                                        ' leaves the whole sub, so no later button of this window
                                        ' is drawn this frame.
                                        If NotValid(ButtonFont, 20) Then
                                            Return
                                        End If ' Valid font type?

                                        'hack to support dynamic button message
                                        Select Case Button
                                            ' These cases compare the current id with ids taken
                                            ' from other windows' lists, and the first matching
                                            ' case supplies the caption.
                                            Case GUIWindow(UIEnum.CASHPOPUP).button(1)
                                                If CashShopPopUpType = 1 Then
                                                    buttonText = getButtonName("Canjear") 'Canjear
                                                ElseIf CashShopPopUpType = 3 Then
                                                    buttonText = getButtonName("Comprar") 'Comprar
                                                Else
                                                    buttonText = getButtonName(.Name)
                                                End If
                                            Case GUIWindow(UIEnum.SHOP).button(1)
                                                If Shop(InShop).PriceItem = 1251 Then
                                                    buttonText = getButtonName("Canjear") 'Canjear
                                                Else
                                                    buttonText = getButtonName(.Name)
                                                End If
                                            Case GUIWindow(UIEnum.SHOP).button(2)
                                                If Shop(InShop).Type = ShopType.Forge Then
                                                    buttonText = getButtonName("Forjar") 'Forjar
                                                Else
                                                    buttonText = getButtonName(.Name)
                                                End If
                                            ' This is a numeric range of ids, inclusive, between
                                            ' the ids stored in slots 4 and 8 of the player-store
                                            ' window, not a range of slot numbers.
                                            Case GUIWindow(UIEnum.PLAYERSTORE).button(4) To GUIWindow(UIEnum.PLAYERSTORE).button(8)
                                                If PlayerStore.Vendor = MyIndex Then
                                                    buttonText = getButtonName("Quitar") 'Borrar
                                                Else
                                                    buttonText = getButtonName(.Name) 'Comprar
                                                End If
                                            Case Else
                                                buttonText = getButtonName(.Name)
                                        End Select

                                        ' Every caption is centered on X + W / 2 + 1 by
                                        ' AlignCenter. The vertical base is Y + H / 2 - (sprite
                                        ' height / 4 - font height); for example, with H = 20, a
                                        ' 64-pixel sprite and a font height of 8, the base is Y +
                                        ' 10 - 8 = Y + 2.
                                        Select Case ButtonFont
                                            Case FontType.Aerial08
                                                ' This font adds a further 10 pixels, plus 1 more
                                                ' when pressed.
                                                DrawFonte(buttonText, ColorRGBA(255, 255, 164, 255), AlignCenter(buttonText, X + (W / 2) + 1, ButtonFont), Y + (H / 2 - (Tex_Fonts(FontData(ButtonFont).Sprite).Size.Y / 4 - FontData(ButtonFont).Height)) + 10 + IIf(normal, 1, 0), 0, GameWindow, False, ButtonFont, 0, 0, 1.0F)
                                            Case FontType.DFBPix8
                                                If ButtonPic = 70 Then
                                                    ' Picture 70 gets its own tan color and sits one
                                                    ' pixel higher than the general formula, before the
                                                    ' 2-pixel pressed offset.
                                                    DrawFonte(buttonText, ColorRGBA(179, 144, 102, 255), AlignCenter(buttonText, X + (W / 2) + 1, ButtonFont), Y + (H / 2 - (Tex_Fonts(FontData(ButtonFont).Sprite).Size.Y / 4 - FontData(ButtonFont).Height) - 1) + IIf(normal, 2, 0), 0, GameWindow, False, ButtonFont, 0, 0, 1.0F)
                                                Else
                                                    DrawFonte(buttonText, IIf(ButtonFont = 6, dfColor, ColorRGBA(90, 20, 77, 255)), AlignCenter(buttonText, X + (W / 2) + 1, ButtonFont), Y + (H / 2 - (Tex_Fonts(FontData(ButtonFont).Sprite).Size.Y / 4 - FontData(ButtonFont).Height)) + IIf(normal, 2, 0), 0, GameWindow, False, ButtonFont, 0, 0, 1.0F)
                                                End If

                                            Case FontType.Prog_6, FontType.TeamSpeak8, FontType.TeamSpeak10
                                                If ButtonPic = 90 Then
                                                    ' On picture 90 both branches of the IIf add 2, so
                                                    ' the caption sits 2 pixels lower whether or not the
                                                    ' button is pressed.
                                                    DrawFonte(buttonText, dfColor, AlignCenter(buttonText, X + (W / 2) + 1, ButtonFont), Y + (H / 2 - (Tex_Fonts(FontData(ButtonFont).Sprite).Size.Y / 4 - FontData(ButtonFont).Height)) + IIf(normal, 2, 2), 0, GameWindow, False, ButtonFont, 0, 0, 1.0F)
                                                Else
                                                    DrawFonte(buttonText, dfColor, AlignCenter(buttonText, X + (W / 2) + 1, ButtonFont), Y + (H / 2 - (Tex_Fonts(FontData(ButtonFont).Sprite).Size.Y / 4 - FontData(ButtonFont).Height)) + IIf(normal, 2, 0), 0, GameWindow, False, ButtonFont, 0, 0, 1.0F)
                                                End If

                                            Case FontType.Tahoma7
                                                ' Tahoma7 captions get no pressed offset, and CInt
                                                ' rounds the computed Y.
                                                DrawFonte(buttonText, dfColor, AlignCenter(buttonText, X + (W / 2) + 1, ButtonFont), CInt(Y + (H / 2 - (Tex_Fonts(FontData(ButtonFont).Sprite).Size.Y / 4 - FontData(ButtonFont).Height))), 0, GameWindow, False, ButtonFont, 0, 0, 1.0F)
                                            Case Else
                                                DrawFonte(buttonText, IIf(ButtonFont = 6, dfColor, ColorRGBA(90, 20, 77, 255)), AlignCenter(buttonText, X + (W / 2) + 1, ButtonFont), Y + (H / 2 - (Tex_Fonts(FontData(ButtonFont).Sprite).Size.Y / 4 - FontData(ButtonFont).Height)) + IIf(normal, 2, 0), 0, GameWindow, False, ButtonFont, 0, 0, 1.0F)
                                        End Select

                                    End If
                                End If
                            End With

                            ' Hotbar
                            If GUI_WINDOW = UIEnum.GUI_BARS Then
                                ' Hotbar slots 1 to 4, 7 and 8 show the key bound to their panel;
                                ' slots 2 to 4 also draw a notification marker at the top right
                                ' when their signal flag is set.
                                Select Case x1
                                    Case 1
                                        sString = GetKeyName(HotbarKeys.UI13)
                                    Case 2
                                        sString = GetKeyName(HotbarKeys.UI8)
                                        If signalCard Then DrawSignal(X + 24, Y - 1)
                                    Case 3
                                        sString = GetKeyName(HotbarKeys.UI9)
                                        If signalCraft Then DrawSignal(X + 24, Y - 1)
                                    Case 4
                                        sString = GetKeyName(HotbarKeys.UI10)
                                        If signalAchievement Then DrawSignal(X + 24, Y - 1)
                                    Case 7, 8
                                        sString = GetKeyName(HotbarKeys.UI15)
                                    Case Else
                                        sString = ""
                                End Select
                                ' The key label is drawn with font 5 at the button's top-left
                                ' corner, 19 pixels down; an empty string is drawn for the other
                                ' slots.
                                DrawFonte(sString, dfColor, X, Y + 19, 0, GameWindow, False, 5, 0, 0, 1.0F)

                                ' Character summoning
                            ElseIf GUI_WINDOW = UIEnum.CHARACTER AndAlso ButtonPic > 0 Then
                                ' state is a source x offset into 32-pixel-wide frames of the misc
                                ' texture: slot 1 uses frame 3 or 1 depending on CreditsPause,
                                ' slot 2 uses frame 2 and slot 3 uses frame 0. Other slots keep
                                ' the value left by earlier code, because state is not reset
                                ' before this block.
                                Select Case x1
                                    Case 1
                                        state = IIf(CreditsPause, 96, 32)
                                    Case 2
                                        state = 64
                                    Case 3
                                        state = 0
                                End Select
                                ' The frame is drawn 2 pixels up and left of the button, and drops
                                ' 2 pixels while the button is clicked.
                                RenderTexture(Tex_Misc(28), X - 2, Y - 2 + IIf(Buttons(Button).state = 2, 2, 0), state, 0, 32, 32, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)


                                ' Class names
                            ElseIf GUI_WINDOW = UIEnum.SELECTCLASS Then
                                ' Slot 4 and slots beyond 5 get no class label.
                                Select Case x1
                                    Case 1
                                        sString = GetClassName(ClassType.Warrior)
                                    Case 2
                                        sString = GetClassName(ClassType.Archer) 'Ranger
                                    Case 3
                                        sString = GetClassName(ClassType.Mage)
                                    Case 5
                                        sString = GetClassName(ClassType.Knight)
                                    Case Else
                                        sString = Nothing
                                End Select

                                If Not IsNothing(sString) Then
                                    ' The label is drawn 45 pixels below the button, 2 pixels to
                                    ' the left.
                                    DrawFonte(sString, dfColor, X - 2, Y + 45, 0, GameWindow, False, 5, 0, 0, 1.0F)
                                End If

                            ElseIf GUI_WINDOW = UIEnum.REGISTER Then 'Hyperlink //Hipervinculo
                                ' Button 247 only sets TermsOfServiceColor here and draws nothing.
                                ' The hover test uses the raw record position and size without
                                ' zoom, and switches between dfColor and opaque black.
                                If Button = 247& Then
                                    If GlobalX >= X And GlobalX <= X + W And GlobalY >= Y And GlobalY <= Y + H Then
                                        TermsOfServiceColor = dfColor
                                    Else
                                        TermsOfServiceColor = ColorRGBA(0, 0, 0, 255)
                                    End If
                                End If
                            ElseIf GUI_WINDOW = UIEnum.RANK Then
                                ' Here state is a 1-based frame number in the 17-pixel skill icon
                                ' strip, and 0 means no icon; on tabs other than 1 and 2, slots 5
                                ' to 8 show nothing.
                                Select Case x1
                                    Case 1 ' HP
                                        state = 21
                                    Case 2 'MP
                                        state = 19
                                    Case 3 '+
                                        state = 9
                                    Case 4
                                        state = 10
                                    Case 5
                                        If RankSubTab = 1 Then
                                            state = 8
                                        ElseIf RankSubTab = 2 Then
                                            state = 5
                                        Else
                                            state = 0
                                        End If
                                    Case 6
                                        If RankSubTab = 1 Then
                                            state = 16
                                        ElseIf RankSubTab = 2 Then
                                            state = 3
                                        Else
                                            state = 0
                                        End If
                                    Case 7
                                        If RankSubTab = 1 Then
                                            state = 18
                                        ElseIf RankSubTab = 2 Then
                                            state = 10
                                        Else
                                            state = 0
                                        End If
                                    Case 8
                                        If RankSubTab = 1 Then
                                            state = 17
                                        ElseIf RankSubTab = 2 Then
                                            state = 20
                                        Else
                                            state = 0
                                        End If
                                    Case 9 '+
                                        If RankSubTab = 1 Then
                                            state = 0
                                            ' On sub-tab 1, slots 9 and 10 draw frames 0 and 2 of
                                            ' the reset-points icon instead of a skill icon.
                                            RenderTexture(Tex_Misc(Icons.ResetPoints), X - 3, Y - 4, 0, 0, 32, 32, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                                        Else
                                            state = 0
                                        End If
                                    Case 10
                                        If RankSubTab = 1 Then
                                            state = 0
                                            RenderTexture(Tex_Misc(Icons.ResetPoints), X - 4, Y - 5, 2 * 32, 0, 32, 32, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                                        Else
                                            state = 0
                                        End If
                                    Case Else ' gray other
                                        state = 0
                                End Select

                                If state > 0 Then
                                    ' The source x is (state - 1) * 17, so state 21 reads from x =
                                    ' 340; horizontally flipped buttons move the icon 7 pixels to
                                    ' the left.
                                    RenderTexture(Tex_Misc(Icons.Skills), IIf(Buttons(Button).FlipHorizontal, X + 11 - 7, X + 11), Y + 4, (state - 1) * 17, 0, 17, 17, 17, 17, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                                End If
                            ElseIf GUI_WINDOW = UIEnum.JOYSTICK Then
                                ' The tint set here replaces the hair and transparency tint
                                ' computed earlier for this button.
                                state = 0
                                Select Case x1
                                    Case 1 To 4
                                        ' Slots map to hotkey indices in four groups: slots 1 to 4
                                        ' use 48 to 51, 5 to 8 use 54 to 57, 9 to 12 use 58 to 61,
                                        ' and 13 to 14 use 52 to 53. The same index drives the
                                        ' icon, the pressed check and the TempKey check.
                                        state = GetJoystickIcon(PlayerHotkeys(47 + x1).KeyCode)
                                        tint = IIf(JoystickButton(47 + x1), ColorRGBA(255, 0, 0, 200), dfColor)
                                        If 47 + x1 = TempKey Then
                                            ' A match with TempKey turns the icon yellow,
                                            ' overriding the red used while the joystick button is
                                            ' held.
                                            tint = ColorRGBA(255, 255, 0, 200)
                                        End If
                                    Case 5 To 8
                                        state = GetJoystickIcon(PlayerHotkeys(53 + (x1 - 4)).KeyCode)
                                        tint = IIf(JoystickButton(53 + (x1 - 4)), ColorRGBA(255, 0, 0, 200), dfColor)
                                        If 53 + (x1 - 4) = TempKey Then
                                            tint = ColorRGBA(255, 255, 0, 200)
                                        End If
                                    Case 9 To 12
                                        state = GetJoystickIcon(PlayerHotkeys(57 + (x1 - 8)).KeyCode)
                                        tint = IIf(JoystickButton(57 + (x1 - 8)), ColorRGBA(255, 0, 0, 200), dfColor)
                                        If 57 + (x1 - 8) = TempKey Then
                                            tint = ColorRGBA(255, 255, 0, 200)
                                        End If
                                    Case 13 To 14
                                        state = GetJoystickIcon(PlayerHotkeys(51 + (x1 - 12)).KeyCode)
                                        tint = IIf(JoystickButton(51 + (x1 - 12)), ColorRGBA(255, 0, 0, 200), dfColor)
                                        If 51 + (x1 - 12) = TempKey Then
                                            tint = ColorRGBA(255, 255, 0, 200)
                                        End If
                                    Case Else ' gray other
                                End Select

                                If state > 0 Then
                                    ' Icons are 34-pixel frames at x = 34 * state, so a state of 0
                                    ' from GetJoystickIcon draws nothing.
                                    RenderTexture(Tex_Misc(Icons.Forms), X, Y, 34 * state, 0, 34, 34, 34, 34, tint, GameWindow, 0, False, False, 0, False, Flip.Normal)
                                End If

                                ' Menu assets
                            ElseIf GUI_WINDOW = UIEnum.GUI_GAMEMENU Then
                                ' Game menu slots 1 to 8 show their panel keys. The markers flag
                                ' new skills, unspent stat points of the local player and the
                                ' quest book signal.
                                Select Case x1
                                    Case 1
                                        sString = GetKeyName(HotbarKeys.UI1)
                                    Case 2
                                        sString = GetKeyName(HotbarKeys.UI2)
                                        If signalSkill Then DrawSignal(X + 18, Y - 1)
                                    Case 3
                                        sString = GetKeyName(HotbarKeys.UI3)
                                        If Player(MyIndex).GetStatPoints > 0 Then DrawSignal(X + 18, Y - 1)
                                    Case 4
                                        sString = GetKeyName(HotbarKeys.UI4)
                                    Case 5
                                        sString = GetKeyName(HotbarKeys.UI5)
                                    Case 6
                                        sString = GetKeyName(HotbarKeys.UI6)
                                        If UI_QuestBook.Signal Then DrawSignal(X + 18, Y - 1)
                                    Case 7
                                        sString = GetKeyName(HotbarKeys.UI7)
                                    Case 8
                                        sString = GetKeyName(HotbarKeys.UI11)
                                    Case Else
                                        sString = ""
                                End Select
                                ' normal was reset to False at the start of this slot and set only
                                ' by the clicked branch, so the label drops one pixel only while
                                ' this button is clicked.
                                DrawFonte(sString, dfColor, X + 2, Y + 16 + IIf(normal, 1, 0), 0, GameWindow, False, 1, 0, 0, 1.0F)

                                '<<< CashCategory
                            ElseIf GUI_WINDOW = UIEnum.CASHSHOP Then
                                ' In cash category 1, id 130 also gets frame 1 (x = 32) of misc
                                ' texture 36, drawn one pixel left and two pixels above the
                                ' button.
                                If CashCategory = 1 And Button = 130 Then ' Styles / Estilos
                                    RenderTexture(Tex_Misc(36), X - 1, Y - 2 + IIf(normal, 1, 0), 32, 0, 32, 32, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                                End If
                            End If
                        End If
                    End If
                End If
            Next

        Catch ex As System.IndexOutOfRangeException
            ' reached the limit of buttons containing in UI. USED TO DRAW ONLY 50 BUTTONS.
        End Try

    End Sub

End Module
