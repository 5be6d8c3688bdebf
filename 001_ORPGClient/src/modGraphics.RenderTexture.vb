' Draws map objects (gathered resources, dropped items, water reflections and pre-rendered tileset
' images) onto SFML render windows. Every drawing path ends in RenderTexture or RenderAnimation,
' which build a throwaway Sprite, crop it to a source rectangle, scale it to the requested
' on-screen size and draw it. Map positions are turned into pixels as tile × 32 and then shifted
' by ConvertMapX/ConvertMapY before drawing. Frame choice and sway read shared counters in the
' Timer array (21 for resource shaking, 8 for reflection ripple), and DrawWaterReflection also
' resets Timer(8) when it passes 390.
Option Explicit On
Option Strict On

Imports SFML.Graphics
Imports SFML.System
Imports SFML.Window

Partial Module modGraphics

#Region "Draw Map Objects"

    ''' <summary>
    ''' Draws one resource from the tile it stands on; Data1 gives the resource number and Data2
    ''' gives the image used in shaded mode. State 0 uses the normal image and any other state uses
    ''' the exhausted image. The sprite is centred horizontally on the tile and its bottom edge sits
    ''' on the tile's bottom edge. Example: a tile at (5, 3) with a 64-pixel-high texture gives X =
    ''' 160 − 32 + 16 = 144 and Y = 96 − 64 + 32 = 64.
    ''' </summary>
    Public Sub DrawMapResource(ByVal resIndex As Byte, Optional ByVal resShade As Boolean = False)

        Try
            With MapResource(resIndex)
                Dim resNum As Integer, resourceImage As Integer, resourceMaster As Integer
                Dim shakeTimerE As Long, sRect As Integer, X As Integer, Y As Integer
                Dim multiNum As Integer, tHeight As Integer, resourceState As Byte
                Dim resRand As Boolean = False
                If Not IsValidMapPoint(.X, .Y) Then Exit Sub
                resNum = Map.Tile(.X, .Y).Data1
                If NotValid(resNum, 100) Then Exit Sub
                If Resource(resNum).ResourceImage = 0 Then Exit Sub
                resourceState = MapResource(resIndex).ResourceState
                resourceImage = CInt(IIf(resourceState = 0, Resource(resNum).ResourceImage, Resource(resNum).ExhaustedImage))
                If NotValid(resourceImage, GraphicFiles(10).Max) Then Exit Sub
                ' The source width is set to the texture height, so each frame is read as a square
                ' cut from the left of a strip. A texture exactly as wide as it is tall holds only
                ' one frame, and that is the case that marks a randomly varied resource.
                tHeight = CInt(Tex_Resources(resourceImage).Size.Y) : sRect = tHeight
                If tHeight = Tex_Resources(resourceImage).Size.X Then
                    If Resource(resNum).NormalRandom Then
                        resRand = True
                    End If
                End If
                multiNum = MapResource(resIndex).Frame
                If Resource(resNum).NormalRandom Then
                    ' An exhausted random-variant resource always draws frame 0, whatever frame
                    ' was stored for it.
                    If .ResourceState = 1 Then multiNum = 0
                End If
                X = CInt(.X * 32 - sRect / 2 + 16) : Y = (.Y * 32) - tHeight + 32
                Select Case resShade
                    Case True
                        If Map.Tile(MapResource(resIndex).X, MapResource(resIndex).Y).Data2 > 0 Then
                            RenderTexture(Tex_Resources(Map.Tile(.X, .Y).Data2), ConvertMapX(X), ConvertMapY(Y), 0, 0, sRect, tHeight, sRect, tHeight, dfColor, GameWindow)
                        End If
                    Case Else
                        If Resource(resNum).NormalAnim Then
                            ' Timer(21) is split into 250 ms bands that give shake frames 1 to 5.
                            ' For example, 600 gives frame 3 and anything from 1000 up stays on
                            ' frame 5.
                            shakeTimerE = Timer(21)

                            If shakeTimerE < 250 Then
                                multiNum = 1

                            ElseIf shakeTimerE < 500 Then
                                multiNum = 2

                            ElseIf shakeTimerE < 750 Then
                                multiNum = 3

                            ElseIf shakeTimerE < 1000 Then
                                multiNum = 4

                            Else
                                multiNum = 5
                            End If
                            DrawResource(Resource(resNum).ResourceType, resIndex, resourceImage, X, Y, New Vector2(sRect, tHeight), CByte(multiNum), resRand, resourceState)
                        Else
                            DrawResource(Resource(resNum).ResourceType, resIndex, resourceImage, X, Y, New Vector2(sRect, tHeight), CByte(multiNum), resRand, resourceState)
                            ' A falling resource is drawn a second time from its normal image as a
                            ' 128×128 crop, rotated by FallAngle. A Right fall negates the angle.
                            ' Because pointCenter is set and the texture is 128 wide,
                            ' RenderTexture pivots the crop on its bottom centre.
                            If MapResource(resIndex).FallAngle > 0 Then
                                resourceMaster = Resource(resNum).ResourceImage
                                ' Random variants keep their images one after another starting at
                                ' ResourceImage, so Frame 1 maps to the base image and Frame 3
                                ' maps to base + 2.
                                If resRand Then resourceMaster = CInt(resourceMaster + (MapResource(resIndex).Frame - 1))
                                Select Case MapResource(resIndex).FallDir
                                    Case DirectionType.Left
                                        RenderTexture(Tex_Resources(resourceMaster), ConvertMapX(X) + 64, ConvertMapY(Y) + 128 - 15, 0, -15, 128, 128, 128, 128, dfColor, GameWindow, MapResource(resIndex).FallAngle, True)
                                    Case DirectionType.Right
                                        RenderTexture(Tex_Resources(resourceMaster), ConvertMapX(X) + 64, ConvertMapY(Y) + 128 - 15, 0, -15, 128, 128, 128, 128, dfColor, GameWindow, MapResource(resIndex).FallAngle * -1, True)
                                End Select
                            End If
                        End If
                End Select
            End With
        Catch ex As Exception
            ' Any exception is reported to GetExceptionInfo and swallowed, so the rest of this
            ' resource is not drawn and the caller continues.
            GetExceptionInfo(ex, "", False)
        End Try

    End Sub

    ''' <summary>
    ''' Draws one ground item, bobbing and sliding, with an optional marker animation above it. The
    ''' item appears only when it has no owner, when it belongs to the local player, or when flag 7
    ''' of the map's moral settings is set.
    ''' </summary>
    Public Sub DrawMapItem(ByVal itemId As UShort)
        'Render Item Ground

        Dim pic As Integer
        Dim rec As Rectangle
        Dim renderPos As Vector2 = New Vector2(0, 0)
        Dim centerPos As Vector2 = New Vector2(0, 0)

        Try
            If NotValid(itemId, 255) Then Exit Sub
            With MapItem(itemId)
                If .pIndex = 0 Or (.pIndex > 0 And .pIndex = MyIndex) Or Moral(Map.Moral).bool(7) Then
                    If NotValid(.Item.num, 2000) Then Exit Sub
                    pic = GetItemIcon(.Item.num, .Item.value)
                    If pic <= 0 Or pic > GraphicFiles(8).Max Then Exit Sub
                    If IsNothing(.pos) Then Exit Sub
                    ' Items outside the TileView bounds are skipped before any pixel maths is
                    ' done.
                    If .pos.x < TileView.left Or .pos.x > TileView.right Then Exit Sub
                    If .pos.y < TileView.top Or .pos.y > TileView.bottom Then Exit Sub
                    rec = New Rectangle(0, 0, 32, 32)

                    ' The pixel position is moved by XTmr/YTmr toward X2/Y2 on each axis. When the
                    ' two coordinates are equal, that axis is not moved.
                    renderPos = New Vector2(ConvertMapX(.pos.x * 32), ConvertMapY(.pos.y * 32))
                    If .pos.x > .X2 Then renderPos.x -= CInt(.XTmr)
                    If .pos.x < .X2 Then renderPos.x += CInt(.XTmr)
                    If .pos.y > .Y2 Then renderPos.y -= CInt(.YTmr)
                    If .pos.y < .Y2 Then renderPos.y += CInt(.YTmr)

                    'render newbie info
                    If Player(MyIndex).GetLevel < 3 And Not ServerOption.Demo Then
                        ' Players below level 3 outside demo mode see marker animation 3 over
                        ' every visible item. Otherwise only the item whose number matches
                        ' TrackItem gets animation 4.
                        DrawMapAnimation(3, 0, New Vector2(CInt(renderPos.x - (32 / 2)), renderPos.y - 48), 15)
                    ElseIf modBegginer.TrackItem = MapItem(itemId).Item.num Then
                        DrawMapAnimation(4, 0, New Vector2(CInt((renderPos.x - (32 / 2)) + 2), CInt((renderPos.y - 48) + 4)), 15)
                    End If

                    ' The icon is raised 8 pixels plus the item's Timer value, which makes it bob
                    ' as that value changes.
                    DrawItemIcon(.Item.num, New Vector2(renderPos.x, CInt(renderPos.y - 8 - .Timer)), Item(CInt(.Item.num)).temp.color, pic, Nothing, 0, Flip.Normal, False)
                End If
            End With
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try

    End Sub
#End Region


    ''' <summary>
    ''' Shared sprite drawer. dX/dY and Width/Height choose the source rectangle, and sWidth/sHeight
    ''' give the drawn size; the scale is the drawn size divided by the source size, so Width 32
    ''' with sWidth 64 draws at double size. A negative sWidth or sHeight with a positive source
    ''' size mirrors the image. Rotation is in degrees and mode chooses the blend mode.
    ''' </summary>
    Public Sub RenderTexture(cTexture As Texture, X As Long, Y As Long, Optional dX As Long = 0, Optional dY As Long = 0, Optional sWidth As Long = 0, Optional sHeight As Long = 0, Optional Width As Long = 0, Optional Height As Long = 0, Optional Colour As Color? = Nothing, Optional Window As RenderWindow = Nothing, Optional ByVal Rotation As Long = 0, Optional ByVal pointCenter As Boolean = False, Optional ByVal border As Boolean = False, Optional ByVal mode As Integer = 0, Optional ByVal Smoth As Boolean = False, Optional FlipTexture As Flip = Flip.Normal)
        If IsNothing(cTexture) Then Exit Sub
        ' Without a colour the texture is drawn untinted, and without a window on the game window.
        If Window Is Nothing Then Window = GameWindow
        ' While the Clone option is on and the player is in game, nothing is drawn.
        If ServerOption.Clone And InGame Then Exit Sub

        ' Border mode tints the sprite green, grows it by 4 pixels each way and moves it up-left,
        ' so a second draw can appear as an outline behind the normal one.
        If border Then
            Colour = ColorRGBA(0, 255, 150, 255)
            sWidth += 4
            sHeight += 4
            X -= 2
            Y -= 1
        End If

        ' Flipping turns the source rectangle into one with a negative size that starts at its far
        ' edge, which SFML reads backwards. The drawn size is negated as well, so the scale stays
        ' positive and only the mirroring changes. The caller's dX or dY on that axis is replaced
        ' by Width or Height.
        Select Case FlipTexture
            Case Flip.Horizontal
                dX = Width
                Width *= -1

                sWidth *= -1

            Case Flip.Vertical
                dY = Height
                Height *= -1

                sHeight *= -1

        End Select

        Dim sprite As Sprite = New Sprite(cTexture)
        ' Smooth is set on the texture itself, not on the sprite, so the setting also applies to
        ' later draws of the same texture.
        sprite.Texture.Smooth = Smoth

        If pointCenter Then
            sprite.Origin = New Vector2f(CSng(Width / 2), CSng(Height / 2))
            ' A 128-wide texture gets its origin at the bottom centre rather than the middle,
            ' which is the pivot DrawMapResource relies on for falling resources.
            If cTexture.Size.X = 128 Then sprite.Origin = New Vector2f(CSng(Width / 2), CSng(Height))
        End If

        sprite.Position = New Vector2f(X, Y)
        sprite.Color = New Color(If(Colour, dfColor))
        sprite.TextureRect = New IntRect(CInt(dX), CInt(dY), CInt(Width), CInt(Height))
        sprite.Scale = New Vector2f(CSng(sWidth / Width), CSng(sHeight / Height))
        sprite.Rotation = CSng(Rotation)

        ' Only modes 0 to 4 draw anything; any other value skips the draw.
        Select Case mode
            Case 0
                Window.Draw(sprite)
            Case 1
                Window.Draw(sprite, New RenderStates(BlendMode.Add))
            Case 2
                Window.Draw(sprite, New RenderStates(BlendMode.Multiply))
            Case 3
                Window.Draw(sprite, New RenderStates(BlendMode.None))
            Case 4
                Window.Draw(sprite, New RenderStates(BlendMode.Alpha))
        End Select
        sprite.Dispose()
    End Sub

    ''' <summary>
    ''' Draws a sprite after moving the window's view so its top-left corner is at Resize, at the
    ''' window's own size. The view stays in place after this returns, so later draws to the same
    ''' window are shifted by it too.
    ''' </summary>
    Public Sub RenderTextureView(TextureRec As Texture, pos As Vector2, dX As Long, dY As Long, sWidth As Long, sHeight As Long, Width As Long, Height As Long, Colour As Color, Window As RenderWindow, Resize As Vector2f, Optional ByVal Rotation As Long = 0, Optional ByVal pointCenter As Boolean = False)
        Dim sprite As Sprite = New Sprite(TextureRec)
        Dim Rectangl As FloatRect

        If pointCenter Then
            sprite.Origin = New Vector2f(CSng(Width / 2), CSng(Height / 2))
        End If

        With sprite
            .Position = New Vector2f(pos.x, pos.y)
            .Color = New Color(Colour)
            .TextureRect = New IntRect(CInt(dX), CInt(dY), CInt(Width), CInt(Height))
            .Scale = New Vector2f(CSng(sWidth / Width), CSng(sHeight / Height))
            .Rotation = CSng(Rotation)
        End With

        Rectangl = New FloatRect(Resize, New Vector2f(Window.Size.X, Window.Size.Y))
        Window.SetView(New View(Rectangl))

        Window.Draw(sprite)
    End Sub

    ''' <summary>
    ''' Draws an animation strip onto the window that convertWindow picks for the Window number. The
    ''' source x offset is the frame width times a frame index worked out from update in 50-unit
    ''' steps.
    ''' </summary>
    Public Sub RenderAnimation(TextureRec As Texture, X As Long, Y As Long, dX As Long, dY As Long, sWidth As Long, sHeight As Long, Width As Long, Height As Long, Colour As Color, Optional ByVal Rotation As Long = 0, Optional ByVal Window As Byte = 0, Optional ByVal pointCenter As Boolean = False, Optional ByVal border As Boolean = False, Optional ByVal update As Long = 0)
        If ServerOption.Clone And InGame Then Exit Sub
        If border Then
            Colour = ColorRGBA(0, 255, 150, 255)
            sWidth += 4
            sHeight += 4
            X -= 2
            Y -= 1
        End If

        Dim sprite As Sprite = New Sprite(TextureRec)
        Dim i As Integer
        Dim tempTiming As Long

        If pointCenter Then
            sprite.Origin = New Vector2f(CSng(Width / 2), CSng(Height / 2))
        End If

        sprite.Position = New Vector2f(CSng(X), CSng(Y))
        sprite.Color = New Color(Colour)


        sprite.Scale = New Vector2f(CSng(sWidth / Width), CSng(sHeight / Height))


        tempTiming = update
        ' Picks frame i when update falls in [50(i-1), 50i) and multiplies dX by i once. Example:
        ' update 120 gives dX * 3. Update from 0 to 49 keeps dX, and update of 350 or more also
        ' leaves it unchanged.
        For i = 0 To 7
            If tempTiming < 50 * i And tempTiming >= (50 * i - 50) Then
                dX = dX * i
            End If
        Next

        sprite.TextureRect = New IntRect(CInt(dX), CInt(dY), CInt(Width), CInt(Height))

        sprite.Rotation = CSng(Rotation)

        convertWindow(Window).Draw(sprite)
        sprite.Dispose()
    End Sub
    ''' <summary>
    ''' Maps a window number to a render target. Numbers 2 to 10 select editor preview windows; 0, 1
    ''' and any other value fall back to the game window.
    ''' </summary>
    Public Function convertWindow(num As Integer) As RenderWindow
        Select Case num
            Case 2
                Return EditorAnimation_Anim1
            Case 3
                Return EditorAnimation_Anim2
            Case 4
                Return EditorFrames_Frames
            Case 5
                Return EditorGUI_GUI
            Case 6
                Return EditorNPC_Sprite
            Case 7
                Return EditorNPC_Item
            Case 8
                Return EditorNPC_DeathAnimation
            Case 9
                Return EditorMap_Screen
            Case 10
                Return EditorMap_Atributes
            Case Else
                Return GameWindow
        End Select
    End Function
    ''' <summary>
    ''' Draws a faint, upside-down copy of a living player's body, hair and equipment 100 pixels
    ''' below their position. The negative drawn height mirrors each layer vertically. Directions 2
    ''' and 3 also mirror horizontally, force the sprite-sheet row to 128 or 64, and shift right by
    ''' 64 pixels to make up for the flip.
    ''' </summary>
    Public Sub DrawWaterReflection(ByVal playerIndex As Integer, ByVal x2 As Long, ByVal y2 As Long, ByVal rec As Rectangle, ByVal Sprite As Integer)

        Try

            Dim yHeight As Integer
            Dim sWidth As Integer
            Dim deltatime As Integer
            Dim spriteOffsetX As Integer

            Dim colour As Color
            Dim hairSprite As Integer

            If Not Player(playerIndex).IsAlive Then Exit Sub

            Select Case GetPlayer(CUShort(playerIndex)).dir
                Case 0, 1
                    yHeight = -rec.Height
                    sWidth = rec.Width
                Case 2
                    rec.Y = 128
                    yHeight = -rec.Height
                    sWidth = -rec.Width
                    spriteOffsetX = 64
                Case 3
                    rec.Y = 64
                    yHeight = -rec.Height
                    sWidth = -rec.Width
                    spriteOffsetX = 64
            End Select

            hairSprite = Player(playerIndex).GetHair
            ' Hair keeps the player's hair colour but at alpha 90, so the reflection stays
            ' see-through.
            colour = ColorRGBA(Player(playerIndex).GetHairColor.R, Player(playerIndex).GetHairColor.G, Player(playerIndex).GetHairColor.B, 90)

            If hairSprite < 0 Then hairSprite = 1

            ' Timer(8) drives a ripple that widens or narrows the source crop in 50 ms steps: 0,
            ' −2, −4, −2, 0, +2, +4. For example, 170 gives −4, so a 32-wide frame is read as 28
            ' pixels and stretched back to the drawn width. From 400 up the value stays at 0.
            If Timer(8) < 100 Then
                deltatime = 0
            ElseIf Timer(8) < 150 And Timer(8) >= 100 Then
                deltatime = -2
            ElseIf Timer(8) < 200 And Timer(8) >= 150 Then
                deltatime = -4
            ElseIf Timer(8) < 250 And Timer(8) >= 200 Then
                deltatime = -2
            ElseIf Timer(8) < 300 And Timer(8) >= 250 Then
                deltatime = 0
            ElseIf Timer(8) < 350 And Timer(8) >= 300 Then
                deltatime = 2
            ElseIf Timer(8) < 400 And Timer(8) >= 350 Then
                deltatime = 4
            End If

            ' A moving player gets no ripple.
            If Player(playerIndex).Moving Then deltatime = 0

            ' PaperdollList gives, for each facing, the order of the 16 equipment layers. The body
            ' and hair are drawn when the loop reaches the body's position in that order, so
            ' layers listed earlier end up underneath them.
            For i = 1 To 16

                Dim itemnum As UShort = GetPaperdollItem(CUShort(playerIndex), CType(PaperdollList(GetPlayer(CUShort(playerIndex)).dir).Item(i), Equipment), False)

                If PaperdollList(GetPlayer(CUShort(playerIndex)).dir).Body = i Then
                    RenderTexture(Tex_Player(Sprite).body, ConvertMapX(CInt(x2)) + spriteOffsetX, ConvertMapY(CInt(y2)) + 100, rec.X, rec.Y, sWidth, yHeight, rec.Width + deltatime, rec.Height, ColorRGBA(255, 255, 255, 55), GameWindow, , , , 1)

                    ' Hair is drawn only if CanDrawHair allows it for the player's class and the
                    ' isHair flag of the equipped helmet item.
                    If CanDrawHair(Player(playerIndex).GetClass, Convert.ToBoolean(Item(GetPaperdollItem(CUShort(playerIndex), Equipment.Helmet, False)).isHair)) Then
                        RenderTexture(Tex_Hair(hairSprite), ConvertMapX(CInt(x2)) + spriteOffsetX, ConvertMapY(CInt(y2)) + 100, rec.X, rec.Y, sWidth, yHeight, rec.Width + deltatime, rec.Height, colour, GameWindow)
                    End If

                End If

                If Item(CInt(itemnum)).Paperdoll.sprite > 0 Then
                    RenderTexture(PaperDollGFX(CInt(Item(CInt(itemnum)).Paperdoll.sprite)), ConvertMapX(CInt(x2)) + spriteOffsetX, ConvertMapY(CInt(y2)) + 100, rec.X, rec.Y, sWidth, yHeight, rec.Width + deltatime, rec.Height, ColorRGBA(255, 255, 255, 65), GameWindow)
                End If

            Next

            ' Resetting at 390 restarts the ripple cycle. Every player reflection drawn in a frame
            ' shares this one counter.
            If Timer(8) >= 390 Then
                Timer(8) = 0
            End If

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try

    End Sub

    ''' <summary>
    ''' Draws a tileset image that is stored as up to four equal textures laid out in a 2×2 grid.
    ''' Each piece is offset by the size of the first texture and by the map's tileOffset. Positions
    ''' are worked out only for indices 0 to 3.
    ''' </summary>
    Public Sub Draw_TilesetTexture(ByVal tileSprite As UShort)
        Dim screenSize As Vector2, renderPos As Vector2

        Try
            If IsNothing(Tex_Tileset(tileSprite).TileTexture) Then Exit Sub
            If IsNothing(Tex_Tileset(tileSprite).TileTexture(0)) Then Exit Sub
            screenSize = New Vector2(CInt(Tex_Tileset(tileSprite).TileTexture(0).Size.X), CInt(Tex_Tileset(tileSprite).TileTexture(0).Size.Y))
            For i = 0 To UBound(Tex_Tileset(tileSprite).TileTexture)
                Select Case i
                    Case 0
                        renderPos = New Vector2(ConvertMapX(0) + Map.tileOffset.x, ConvertMapY(0) + Map.tileOffset.y)
                    Case 1
                        renderPos = New Vector2(screenSize.x + ConvertMapX(0) + Map.tileOffset.x, ConvertMapY(0) + Map.tileOffset.y)
                    Case 2
                        renderPos = New Vector2(ConvertMapX(0) + Map.tileOffset.x, screenSize.y + ConvertMapY(0) + Map.tileOffset.y)
                    Case 3
                        renderPos = New Vector2(screenSize.x + ConvertMapX(0) + Map.tileOffset.x, screenSize.y + ConvertMapY(0) + Map.tileOffset.y)
                End Select
                RenderTexture(Tex_Tileset(tileSprite).TileTexture(i), CInt(renderPos.x), CInt(renderPos.y), 0, 0, CInt(screenSize.x), CInt(screenSize.y), CInt(screenSize.x), CInt(screenSize.y), dfColor, GameWindow)
            Next

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

End Module
