' Draws the client's screen effects and its pre-game menu with SFML: a timer-driven screen shake,
' a critical-hit flash, parallax backgrounds, a fade overlay that also finishes pending map loads,
' the menu screens and animation frames. Render_Menu is the per-frame entry while not in game. It
' clears the window, draws the background, the active menu panel and the footer, then calls
' Render_Effects so the fade covers them, and draws the cursor before presenting. DoEarthQuake and
' DrawCritical share the tmr.Critical timer and showEarthQuake: the first writes QuakeX/QuakeY and
' may reset the timer, and the second reads the same timer to pick a frame and clears the critical
' state when it is done.
#If CLIENT_DB_TOOL = 0 Then
Imports SFML.Graphics
Imports SFML.Window
Imports SFML.System
Imports SFML.Audio
#End If

Partial Module modGraphics


#Region "Opengl Map"

    ''' <summary>
    ''' Execute efeito de tremor de terreno com efeitos visuais
    ''' </summary>
    ''' 
    Public Sub DoEarthQuake()

        ' Every 20 timer units the offset flips between a 2-pixel horizontal and a 2-pixel
        ' vertical nudge. From 140 to 159 no branch in either chain matches, so the last values
        ' (X=2) stay.
        If Timer(tmr.Critical) < 20 Then
            QuakeY = 0
            QuakeX = 2

        ElseIf Timer(tmr.Critical) < 40 And Timer(tmr.Critical) >= 20 Then
            QuakeY = 2
            QuakeX = 0

        ElseIf Timer(tmr.Critical) < 60 And Timer(tmr.Critical) >= 40 Then
            QuakeY = 0
            QuakeX = 2

        ElseIf Timer(tmr.Critical) < 80 And Timer(tmr.Critical) >= 60 Then
            QuakeY = 2
            QuakeX = 0

        ElseIf Timer(tmr.Critical) < 100 And Timer(tmr.Critical) >= 80 Then
            QuakeY = 0
            QuakeX = 2

        ElseIf Timer(tmr.Critical) < 120 And Timer(tmr.Critical) >= 100 Then
            QuakeY = 2
            QuakeX = 0

        ElseIf Timer(tmr.Critical) < 140 And Timer(tmr.Critical) >= 120 Then
            QuakeY = 0
            QuakeX = 2

        ElseIf Timer(tmr.Critical) >= 160 And showEarthQuake < 2 Then
            QuakeY = 0
            QuakeX = 0
            Timer(tmr.Critical) = 0
            showEarthQuake = 0

        End If

        ' Runs after the first chain on the possibly reset timer, and a reset timer of 0 matches
        ' nothing here. Example: timer 175 with showEarthQuake 2 skips the reset above and lands
        ' here, giving Y=2, X=0. With showEarthQuake 1, the timer was already reset to 0 above.
        If Timer(tmr.Critical) < 180 And Timer(tmr.Critical) >= 160 Then
            QuakeY = 2
            QuakeX = 0

        ElseIf Timer(tmr.Critical) < 200 And Timer(tmr.Critical) >= 180 Then
            QuakeY = 0
            QuakeX = 2

        ElseIf Timer(tmr.Critical) < 220 And Timer(tmr.Critical) >= 200 Then
            QuakeY = 2
            QuakeX = 0

        ElseIf Timer(tmr.Critical) < 240 And Timer(tmr.Critical) >= 220 Then
            QuakeY = 0
            QuakeX = 2

        ElseIf Timer(tmr.Critical) < 260 And Timer(tmr.Critical) >= 240 Then
            QuakeY = 2
            QuakeX = 0

        ElseIf Timer(tmr.Critical) < 280 And Timer(tmr.Critical) >= 260 Then
            QuakeY = 0
            QuakeX = 2

        ElseIf Timer(tmr.Critical) < 300 And Timer(tmr.Critical) >= 280 Then
            QuakeY = 2
            QuakeX = 0

        ElseIf Timer(tmr.Critical) >= 320 And showEarthQuake < 3 Then
            QuakeY = 0
            QuakeX = 0
            Timer(tmr.Critical) = 0
            showEarthQuake = 0

        End If

    End Sub


#End Region

    ''' <summary>
    ''' Dibuja las opciones de criticos
    ''' </summary>
    ''' 
    Public Sub DrawCritical()

        Dim tempX As Long, tempY As Long

        ' targetX and targetY are the width and height of the Tex_UI(121) region. They are used
        ' both to center it and as source and destination sizes.
        Dim targetX As Long = &H3A6
        Dim targetY As Long = &H301
        Dim targetIndex As Long = criticalTarget
        Dim color As Color = ColorRGBA(&HFF, &HFF, &HFF, 150)

        Select Case criticalType

            Case 1
                ' Centers the image on the target player. Tile times 32 gives map pixels,
                ' ConvertMapX/Y turns them into screen pixels, the walking offset is added, half
                ' the image size is removed and a 15/8 nudge is added.
                tempX = ConvertMapX(Player(targetIndex).Pos.X * 32) + Player(targetIndex).GetOffset.X - targetX / 2 + 15
                tempY = ConvertMapY(Player(targetIndex).Pos.Y * 32) + Player(targetIndex).GetOffset.Y - targetY / 2 + 8

            Case 2

                ' An empty NPC slot (Num 0) gives no position, so the stored criticalX/criticalY
                ' tile is used instead, still with that slot's offsets.
                If MapNpc(targetIndex).Num = 0 Then
                    tempX = ConvertMapX(criticalX * 32) + MapNpc(targetIndex).XOffset - targetX / 2 + 15
                    tempY = ConvertMapY(criticalY * 32) + MapNpc(targetIndex).YOffset - targetY / 2 + 8
                Else
                    tempX = ConvertMapX((MapNpc(targetIndex).Pos.X * 32)) + MapNpc(targetIndex).XOffset - targetX / 2 + 15
                    tempY = ConvertMapY((MapNpc(targetIndex).Pos.Y * 32)) + MapNpc(targetIndex).YOffset - targetY / 2 + 8
                End If

        End Select

        ' The frame is chosen by the shared timer. At 0–29 the image is upright, and only while
        ' showEarthQuake is nonzero. At 30–49 it is rotated 90 degrees, at 50–89 upright, at
        ' 90–119 rotated, and at 120–129 nothing is drawn. Rotated draws are shifted right by the
        ' width less 90 and up by 90.
        If (Timer(tmr.Critical) < 30) And showEarthQuake Then
            RenderTexture(Tex_UI(121).graphic.texture, tempX, tempY, 0, 0, targetX, targetY, targetX, targetY, color, GameWindow)
        ElseIf Timer(tmr.Critical) < 50 And Timer(tmr.Critical) >= 30 Then
            RenderTexture(Tex_UI(121).graphic.texture, tempX + targetX - 90, tempY - 90, 0, 0, targetX, targetY, targetX, targetY, color, GameWindow, 90)
        ElseIf Timer(tmr.Critical) < 90 And Timer(tmr.Critical) >= 50 Then
            RenderTexture(Tex_UI(121).graphic.texture, tempX, tempY, 0, 0, targetX, targetY, targetX, targetY, color, GameWindow)
        ElseIf Timer(tmr.Critical) < 120 And Timer(tmr.Critical) >= 90 Then
            RenderTexture(Tex_UI(121).graphic.texture, tempX + targetX - 90, tempY - 90, 0, 0, targetX, targetY, targetX, targetY, color, GameWindow, 90)

        ElseIf (Timer(tmr.Critical) >= 130) Or (showEarthQuake = 0) Then
            criticalX = 0
            criticalY = 0
            criticalType = 0
            criticalTarget = 0

        End If

    End Sub

    ''' <summary>
    ''' Draws parallax plxNum in one of five layouts picked by plxType, then an optional extra
    ''' sprite picked by earthType. Nothing is drawn when CurrentParallax is off or plxNum exceeds
    ''' the loaded parallax count.
    ''' </summary>
    Public Sub Draw_Parallax(plxType As Byte, plxNum As Integer, Optional earthType As Integer = 0)

        If CurrentParallax = False Then Exit Sub

        If plxNum > GraphicFiles(MyTexture.Parallax).Max Then Exit Sub

        Select Case plxType

            Case 1
                ' Type 1 is a static picture, screen-wide and 640 pixels tall.
                RenderTexture(Tex_Parallax(plxNum), 0, 0, 0, 0, ScreenWidth, 640, ScreenWidth, 640, dfColor, GameWindow)

            Case 2
                ' Type 2 scrolls vertically, with one copy a screen height above ParallaxY so the
                ' two copies tile the screen. For example, ScreenHeight 720 and ParallaxY 200 put
                ' the copies at -520 and 200.
                RenderTexture(Tex_Parallax(plxNum), 0, ParallaxY - ScreenHeight, 0, 0, ScreenWidth, ScreenHeight, ScreenWidth, ScreenHeight, dfColor, GameWindow)
                RenderTexture(Tex_Parallax(plxNum), 0, ParallaxY, 0, 0, ScreenWidth, ScreenHeight, ScreenWidth, ScreenHeight, dfColor, GameWindow)

            Case 3
                ' Type 3 is the horizontal form: ParallaxX -300 on a 1280-wide screen places the
                ' copies at -300 and 980.
                RenderTexture(Tex_Parallax(plxNum), ParallaxX, 0, 0, 0, ScreenWidth, ScreenHeight, ScreenWidth, ScreenHeight, dfColor, GameWindow)
                RenderTexture(Tex_Parallax(plxNum), ParallaxX + ScreenWidth, 0, 0, 0, ScreenWidth, ScreenHeight, ScreenWidth, ScreenHeight, dfColor, GameWindow)

            Case 4
                ' Type 4 anchors the 1632-pixel image to the map's left edge on screen, clamped to
                ' no further right than 0. It draws two copies 36 pixels apart horizontally.
                Dim ypx = ConvertMapX(0)
                If ypx > 0 Then ypx = 0
                RenderTexture(Tex_Parallax(plxNum), ypx - ParallaxX - 18, ConvertMapY(0), 0, 0, 1632, 1632, 1632, 1632, dfColor, GameWindow)
                RenderTexture(Tex_Parallax(plxNum), ypx - ParallaxX + 18, ConvertMapY(0), 0, 0, 1632, 1632, 1632, 1632, dfColor, GameWindow)
            Case 5
                ' Type 5 anchors horizontally to the map and scrolls vertically, with the second
                ' copy 36 pixels right and 640 lower.
                RenderTexture(Tex_Parallax(plxNum), ConvertMapX(0) - ParallaxX - 18, ParallaxY, 0, 0, 1632, 1632, 1632, 1632, dfColor, GameWindow)
                RenderTexture(Tex_Parallax(plxNum), ConvertMapX(0) - ParallaxX + 18, ParallaxY + 640, 0, 0, 1632, 1632, 1632, 1632, dfColor, GameWindow)
        End Select

        Select Case earthType

            Case 1
                ' The extra 281x296 sprite is drawn only when its index lies within the loaded
                ' parallax range. earthType 2 draws nothing.
                If ParallaxEarthSprite > 0 And ParallaxEarthSprite <= GraphicFiles(MyTexture.Parallax).Max Then RenderTexture(Tex_Parallax(ParallaxEarthSprite), ParallaxEarthX, ParallaxEarthY, 0, 0, 281, 296, 281, 296, dfColor, GameWindow)

            Case 2

        End Select

    End Sub

    ''' <summary>
    ''' Renderiza os efeitos.
    ''' </summary>
    ''' 
    Public Sub Render_Effects()

        Try

            ' Fade overlay: a 32x32 UI texture stretched over the whole screen, with MontoAtenuar
            ' as its alpha. A value of 0 skips the overlay and 255 covers the screen fully.
            If MontoAtenuar > 0 Then RenderTexture(Tex_UI(48).graphic.texture, 0, 0, 0, 0, ScreenWidth, ScreenHeight, 32, 32, ColorRGBA(&HFF, &HFF, &HFF, MontoAtenuar), GameWindow)

            ' Fade actions run only once a type-1 fade-out has reached full opacity, so any
            ' loading happens behind a fully covered screen.
            If AtenuarType = 1 And MontoAtenuar = 255 And fadeOut Then
                ' A map change (Packet_CheckMap) loads the new map here whatever the screen, the
                ' game's included; the fade then ends on the next frame.
                Select Case If(MapChanging.Active, -1, MenuGUIs)

                    ' In game, the fade ends only after loadingTextures exceeds 1, and
                    ' MontoAtenuar is kept at 255.
                    Case RenderState.InGame
                        If loadingTextures > 1 Then
                            fadeOut = False
                            AtenuarType = 0
                            MontoAtenuar = 255
                        End If

                    Case Else

                        ' A map change reaches this branch through the -1 selector. The stored
                        ' texture, coordinates and revision go to LoadMapData. Clearing Active and
                        ' WaitForMap afterwards makes the load run once, and the local player's
                        ' DirStar is set to -1.
                        If MapChanging.Active Then
                            With MapChanging
                                LoadMapData(.newTexture, .Map.X, .Map.Y, .Revision)
                                .Active = False
                                Player(MyIndex).DrillMod.DirStar = -1
                                WaitForMap = False
                            End With
                        Else
                            fadeOut = False
                            AtenuarType = 0
                            MontoAtenuar = 255
                        End If
                End Select
            End If

            ' Menu-only screens, drawn above the fade overlay.
            If Not InGame Then

                Try
                    Select Case MenuGUIs

                        Case RenderState.CloseApp

                            RenderTexture(Tex_White, 0, 0, 0, 0, ScreenWidth, ScreenHeight, ScreenWidth, ScreenHeight, ColorRGBA(0, 0, 0, &HFF), GameWindow)

                            ' The 400x400 logo is centered and lowered 10 pixels. When LogoAlpha
                            ' is positive, the logo alpha is 255 minus LogoAlpha (LogoAlpha 55
                            ' gives 200); otherwise the logo is fully opaque.
                            RenderTexture(Tex_UI(114).graphic.texture, CInt(ScreenWidth / 2 - 400 / 2), CInt(ScreenHeight / 2 - 400 / 2 + 10), 0, 0, 400, 400, 400, 400, ColorRGBA(&HFF, &HFF, &HFF, CLng(IIf(LogoAlpha > 0, 255 - LogoAlpha, 255))), GameWindow)

                            ' The caption is centered horizontally less 5 pixels, placed 255
                            ' pixels above center, and shares the logo's alpha.
                            DrawFonte("Developed By", ColorRGBA(&HFF, &HFF, &HFF, CLng(IIf(LogoAlpha > 0, 255 - LogoAlpha, 255))), CInt(((ScreenWidth) / 2) - (GetFontWidth("Developed By", 11) / 2) - 5), CInt(((ScreenHeight) / 2) - 240 - 15), 0, GameWindow, False, 11)

                        Case RenderState.GameLocked

                            ' The loading screen is drawn only while a fade type is active.
                            If AtenuarType <> 0 Then
                                RenderTexture(Tex_White, 0, 0, 0, 0, ScreenWidth, ScreenHeight, ScreenWidth, ScreenHeight, ColorRGBA(0, 0, 0, &HFF), GameWindow)

                                ' Shows a walking NPC sprite near the middle when LoadingMob is a
                                ' loaded NPC graphic. Both axes of its position use a quarter of
                                ' the texture height.
                                If LoadingMob > 0 And LoadingMob <= GraphicFiles(MyTexture.npc).Max Then DrawNpcWalk(LoadingMob, New Vector2(CInt(ScreenX / 2 - Tex_Npc(LoadingMob).Size.Y / 4 + 6), CInt(ScreenY / 2 - Tex_Npc(LoadingMob).Size.Y / 4 - 16)))

                                ' Wraps the WaitForMap timer back to 0 at 350.
                                If Timer(tmr.WaitForMap) >= 350 Then
                                    Timer(tmr.WaitForMap) = 0
                                End If


                                ' Loading text built from text entry 178 with pointCount, drawn
                                ' below center.
                                DrawFonte(GetText(178, pointCount), dfColor, CInt(ScreenX / 2 - 40), CInt(ScreenY / 2 + 64), 0, GameWindow)

                            End If

                    End Select


                Catch ex As Exception
                    ' Failures while drawing these screens are logged with the current menu
                    ' state's name and do not reach the outer handler.
                    GetExceptionInfo(ex, "MenuGUIs " & GetEnumName(MenuGUIs, GetType(modEnumerations.RenderState)))
                End Try

            End If

        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Retorna a resolução correta seguindo as configurações do sistema
    ''' </summary>
    ''' <returns></returns>
    Public Function GetScreenResolution() As Vector2
        ' gdi32.dll is Windows-only; on Linux Mono does not scale the screen bounds by DPI, so
        ' they are the physical desktop size.
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            ' On Unix the bounds are returned directly and no GDI call is made.
            Return New Vector2(Screen.PrimaryScreen.Bounds.Width, Screen.PrimaryScreen.Bounds.Height)
        End If
        ' GDI device caps of the form's display: index 118 fills the width and 117 fills the
        ' height. The result is held in the function-name variable until the final Return.
        Using e As Graphics = frmMainGame.CreateGraphics
            Dim m As IntPtr = e.GetHdc
            GetScreenResolution = New Vector2(GetDeviceCaps(m, 118), GetDeviceCaps(m, 117))
            e.Dispose()
        End Using

        Return GetScreenResolution
    End Function

    ''' <summary>
    ''' Renderiza o menu
    ''' </summary>
    ''' 
    Public Sub Render_Menu()
        ' Runs only while out of game. Each frame ends with the effects and the cursor drawn on
        ' top, then Display presents the frame.
        If InGame Then Exit Sub

        Try
            ' Window events are pumped first, so input and close requests are handled every frame.
            GameWindow.DispatchEvents()

            Dim pX, pY As Integer
            Dim cX, cY As Integer

            Dim array(6) As String
            GameWindow.Clear(Color.Black)

            ' cX and cY are negative offsets that center the 1920x1080 background when the screen
            ' is smaller. For example, 1280x720 gives cX -320 and cY -180, while larger screens
            ' keep 0.
            If ScreenHeight < 1080 Then cY = CInt(ScreenHeight / 2 - 540)
            If ScreenWidth < 1920 Then cX = CInt(ScreenWidth / 2 - 960)
            ' A nonzero Options.Resolution draws each 960x1080 half at natural size. At 0, each
            ' half is stretched to half the screen width and the full height.
            If Options.Resolution > 0 Then
                RenderTexture(Tex_UI(61).graphic.texture, cX, cY, 0, 0, 960, 1080, 960, 1080, dfColor, GameWindow)
                RenderTexture(Tex_UI(62).graphic.texture, cX + 960, cY, 0, 0, 960, 1080, 960, 1080, dfColor, GameWindow)
            Else
                RenderTexture(Tex_UI(61).graphic.texture, cX, cY, 0, 0, CLng(ScreenWidth / 2), ScreenHeight, 960, 1080, dfColor, GameWindow, , , , , True)
                RenderTexture(Tex_UI(62).graphic.texture, CLng(cX + ScreenWidth / 2), cY, 0, 0, CLng(ScreenWidth / 2), ScreenHeight, 960, 1080, dfColor, GameWindow, , , , , True)
            End If

            Dim xy As Vector2

            ' Index maps the menu state to its GUIWindow slot. For zoomed windows the position is
            ' divided by ScreenZoom, and xy passes the window size to the panel routine.
            Dim Index = New clsMenuUI(MenuGUIs).GetNum()
            pX = getScreenPositionX(Index)
            pY = getScreenPositionY(Index)

            With GUIWindow(Index)
                If .Zoom Then
                    pX = CInt(pX / ScreenZoom)
                    pY = CInt(pY / ScreenZoom)
                End If

                xy = New Vector2(.Width, .Height)

            End With

            ' Server, Uploading, GameLocked and CloseApp draw no panel here; the GameLocked and
            ' CloseApp screens come from Render_Effects.
            Select Case MenuGUIs

                Case RenderState.Register
                    DrawUI_Register(pX, pY, xy)

                Case RenderState.Lobby
                    DrawUI_Login(pX, pY, xy)

                Case RenderState.NewChar
                    DrawUI_CreateCharacter(pX, pY, xy)

                Case RenderState.SelChar
                    DrawUI_Characters(pX, pY, xy)

                Case RenderState.Settings
                    DrawUI_Settings(pX, pY, xy)

                Case RenderState.Credits
                    DrawUI_Credits(pX, pY, xy)

                Case RenderState.ChangePassword
                    DrawUI_ChangePassword(pX, pY, xy)

                Case RenderState.Account_Panel
                    DrawUI_Account(pX, pY, xy)

                Case RenderState.GetUsername
                    DrawUI_GetUsername(pX, pY, xy)

                Case RenderState.ResetPassword
                    DrawUI_ResetPassword(pX, pY, xy)

                Case RenderState.Server
                Case RenderState.Uploading
                Case RenderState.GameLocked

                Case RenderState.CloseApp
            End Select

            ' Debug overlay: FPS is always shown. The cursor, IP, zoom and resolution lines appear
            ' only when vbdarkstory.pfx exists in the app folder.
            If Options.Debug Then

                DrawFonte("FPS: " & GameFPS, dfColor, 6, 3, 0, GameWindow)

                If FileExist(GetAppPath() & "\vbdarkstory.pfx") Then
                    DrawFonte("CUR X:" & GlobalX & " Y:" & GlobalY, dfColor, 6, 14, 0, GameWindow)
                    DrawFonte("IP: " & Connection.IP, dfColor, 6, 25, 0, GameWindow)
                    DrawFonte("ZOOM: " & Options.Zoom, dfColor, 6, 36, 0, GameWindow)

                    DrawFonte("RES: " &
                            SystemInformation.ToolWindowCaptionHeight & " W" &
                            myDesktopSize.Width & " H" & myDesktopSize.Height, dfColor, 6, 47, 0, GameWindow)
                End If

            End If

            ' Version text, right-aligned at the top, shown only for a positive GameVersion.
            If GameVersion > 0 Then DrawFonte("Ver. " & GameVersion, getColor.Yellow, ScreenWidth - GetFontWidth("Ver. " & CUInt(GameVersion)), 3, 0, GameWindow)


            If Not (MenuGUIs = RenderState.NewChar) Then

                ' The logo is scaled by 0.8 minus 0.05 per Resolution step: Resolution 0 gives
                ' 391x315 and Resolution 2 gives 342x276. It is hidden during character creation.
                RenderTexture(Tex_UI(69).graphic.texture, 38, 44, 0, 0, CInt(489 * (0.8 - (Options.Resolution * 0.05))), CInt(394 * (0.8 - (Options.Resolution * 0.05))), 489, 394, dfColor, GameWindow, , , , , True)
            End If

            If (MenuGUIs <> RenderState.Credits) Then


                ' Footer bar: the texture slice from x 131 is stretched across the screen width,
                ' then its first 133 pixels are drawn over the left end. The footer is skipped on
                ' the credits screen.
                RenderTexture(Tex_UI(120).graphic.texture, 0, ScreenHeight - Tex_UI(120).graphic.texture.Size.Y, 131, 0, ScreenWidth, 93, 133, 93, dfColor, GameWindow)

                RenderTexture(Tex_UI(120).graphic.texture, 0, ScreenHeight - Tex_UI(120).graphic.texture.Size.Y, 0, 0, 133, 93, 133, 93, dfColor, GameWindow)

                ' Status text is right-aligned 6 pixels from the edge. Offline and Online show
                ' localized text in red and green, and any other value is shown as it stands in
                ' orange.
                Select Case ServerStatus
                    Case "Offline" : DrawFonte(GetText(254), getColor.Red, ScreenWidth - GetFontWidth(GetText(254)) - 6, ScreenHeight - 26, 0, GameWindow)
                    Case "Online" : DrawFonte(GetText(253), getColor.Green, ScreenWidth - GetFontWidth(GetText(253)) - 6, ScreenHeight - 26, 0, GameWindow)
                    Case Else : DrawFonte(ServerStatus, getColor.Orange, ScreenWidth - GetFontWidth(ServerStatus) - 6, ScreenHeight - 26, 0, GameWindow)
                End Select

                DrawFonte(GetText(263), dfColor, 140, ScreenHeight - 26, 0, GameWindow, , 6)

            End If


            If Not String.IsNullOrEmpty(GameNotify.Text) Then
                DrawGameNotify()
            End If

            ' Effects come after the panels so the fade overlays them, and the cursor is drawn
            ' after the fade so it stays visible.
            Render_Effects()
            DrawCursor()

            GameWindow.Display()

        Catch ex As Exception
            GetExceptionInfo(ex, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

#Region "Animation"

    ''' <summary>
    ''' Renderiza uma animação
    ''' </summary>
    ''' <param name="animationInstanceIndex">O index procurado</param>
    ''' <param name="layer">A camada</param>
    Public Sub DrawAnimation(animationInstanceIndex As UShort, layer As Byte)
        ' Frames are 192-pixel squares laid out five per row in the sprite sheet.
        Dim Sprite As Integer
        Dim rec As modTypes.newRECT
        Dim X As Long, Y As Long, MaxFrames As Long, sizeX As Long, sizeY As Long
        Dim lockindex As Long
        Dim destX As Long, destY As Long

        Try

            ' CheckAnimInstance runs before any field is read, and an Animation of 0 means there
            ' is nothing to draw.
            CheckAnimInstance(animationInstanceIndex)

            ' make sure it's not out of bounds
            If AnimInstance(animationInstanceIndex).Animation = 0 Then Exit Sub

            ' get the sprite
            Sprite = Animation(AnimInstance(animationInstanceIndex).Animation).layer(layer).sprite
            If NotValid(Sprite, GraphicFiles(MyTexture.animation).Max) Then Exit Sub

            ' total frame count
            MaxFrames = Animation(AnimInstance(animationInstanceIndex).Animation).layer(layer).frames

            ' get the offset
            Dim XOffset As Long = Animation(AnimInstance(animationInstanceIndex).Animation).layer(layer).offset.X
            Dim YOffset As Long = Animation(AnimInstance(animationInstanceIndex).Animation).layer(layer).offset.Y

            ' total size of one frame
            Dim tempcolor As SFML.Graphics.Color = AnimInstance(animationInstanceIndex).tempColor(layer)
            sizeX = 192
            sizeY = 192

            ' figure out x + y of frame
            rec.top = sizeY * ((AnimInstance(animationInstanceIndex).FrameIndex(layer) - 1) \ 5)
            rec.bottom = rec.top + sizeY
            rec.left = sizeX * ((AnimInstance(animationInstanceIndex).FrameIndex(layer) - 1) Mod 5)
            rec.right = rec.left + sizeX

            ' locked to player?
            If AnimInstance(animationInstanceIndex).LockType > 0 Then
                ' Each target centers the 192 frame on its tile center as tile*32+16-96 (tile 5
                ' gives 80), then adds the target's walk offset and the layer offset.
                If AnimInstance(animationInstanceIndex).LockType = TARGET_TYPE_PLAYER Then
                    ' it's locked to a player, get the target real quick.
                    lockindex = AnimInstance(animationInstanceIndex).lockindex
                    ' A player-locked animation is positioned only when that player is on the
                    ' local player's map.
                    If Player(lockindex).GetMap() = Player(MyIndex).GetMap() Then
                        destX = (GetPlayerX(lockindex) * 32) + 16 - (sizeX / 2) + Player(lockindex).GetOffset.X + XOffset
                        destY = (GetPlayerY(lockindex) * 32) + 16 - (sizeY / 2) + Player(lockindex).GetOffset.Y + YOffset
                    End If

                ElseIf AnimInstance(animationInstanceIndex).LockType = TARGET_TYPE_NPC Then
                    ' it's locked to an npc, get the target real quick.
                    lockindex = AnimInstance(animationInstanceIndex).lockindex

                    ' NPC indexes above 50 draw nothing.
                    If lockindex > 50 Then
                        Exit Sub
                    End If

                    If MapNpc(lockindex).Num > 0 Then
                        Try
                            ' A dead NPC clears the instance, and AnimationIndex is decremented if
                            ' it pointed at this instance. A NullReferenceException during this
                            ' lookup is swallowed, leaving the destination at its current value.
                            If MapNpc(lockindex).Vital(Vitals.HP) > 0 Then
                                If Not IsNothing(MapNpc(lockindex).Pos) Then
                                    destX = (MapNpc(lockindex).Pos.X * 32) + 16 - (sizeX / 2) + MapNpc(lockindex).XOffset + XOffset
                                    destY = (MapNpc(lockindex).Pos.Y * 32) + 16 - (sizeY / 2) + MapNpc(lockindex).YOffset + YOffset
                                End If
                            Else

                                ClearAnimInstance(animationInstanceIndex)
                                If AnimationIndex > 0 And animationInstanceIndex = AnimationIndex Then AnimationIndex -= 1
                                Exit Sub
                            End If
                        Catch ex As NullReferenceException
                        End Try
                    Else
                        ' Empty NPC slot: the instance's own tile is used, with that slot's
                        ' offsets.
                        destX = (AnimInstance(animationInstanceIndex).X * 32) + 16 - (sizeX / 2) + MapNpc(lockindex).XOffset + XOffset
                        destY = (AnimInstance(animationInstanceIndex).Y * 32) + 16 - (sizeY / 2) + MapNpc(lockindex).YOffset + YOffset

                    End If

                End If
            Else
                destX = (AnimInstance(animationInstanceIndex).X * 32) + 16 - (sizeX / 2) + XOffset
                destY = (AnimInstance(animationInstanceIndex).Y * 32) + 16 - (sizeY / 2) + YOffset
            End If

            ' change it to map value
            destX = ConvertMapX(destX)
            destY = ConvertMapY(destY)

            ' The stalker animation is drawn before the frame, so the frame appears above it.
            If AnimInstance(animationInstanceIndex).MasterSprite > 0 Then DrawStalkerAnimation(animationInstanceIndex, New Vector2(destX, destY))

            ' The frame is tinted with the per-layer tempColor of the instance.
            RenderTexture(AnimationsGFX(Sprite), destX, destY, rec.left, rec.top, rec.right - rec.left, rec.bottom - rec.top, rec.right - rec.left, rec.bottom - rec.top, tempcolor, GameWindow)

        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try

    End Sub

#End Region

End Module
