' Draws the map layers for the SFML game window: the tileset layer with an optional background
' fill, demo-map mount scenes, puzzle cubes, map events with name labels, drill markers around the
' player, animated environment sprites and the boss health bar. UpdateCamera turns the local
' player's tile position and walking offset into the visible tile range in TileView and the pixel
' shift in Camera, and clamps both at the map edges. The draw routines place their sprites through
' ConvertMapX and ConvertMapY from map pixel positions, where a tile is 32 pixels. Most routines
' catch exceptions and pass them to GetExceptionInfo, so one failed draw does not stop the frame.
Option Explicit On
Imports SFML.Graphics
Imports SFML.System
Imports SFML.Window
Partial Module modGraphics

    Public Sub DrawMapTileset(ByVal tileSprite As Integer)
        Try

            ' In clone mode nothing is drawn, not even the background or the puzzles.
            If ServerOption.Clone = True Then Return
            If NotValid(tileSprite, GraphicFiles(MyTexture.Tileset).Max) Then Exit Sub
            ' Drawing needs the first texture slot of the chosen tileset to be loaded; if it is
            ' not, the routine exits quietly.
            If IsNothing(Tex_Tileset(tileSprite).TileTexture(0)) Then Exit Sub

            Dim x2 As Integer
            Dim Y2 As Integer
            Dim spriteNum As Integer
            Dim PuzzleRender As Integer
            Dim MoveX As UShort
            ' An empty or "0" colour string means no fill. Any other value is used only if it
            ' contains ";"; it is then converted by ConvStringToRGBA and tints the white texture
            ' across the whole screen before the tileset is drawn over it.
            Select Case Map.BackgroundColor
                Case String.Empty, "0", vbNullString
                Case Else
                    If InStr(Map.BackgroundColor, ";") > 0 Then
                        RenderTexture(Tex_White,
                                                      0, 0, 0, 0,
                                                      ScreenWidth, ScreenHeight,
                                                      ScreenWidth, ScreenHeight, ConvStringToRGBA(Map.BackgroundColor), GameWindow)
                    End If
            End Select

            Draw_TilesetTexture(tileSprite)
            ' This extra 96x128 overlay is drawn only on map 90 while PlayerVars(57) is set. Its
            ' pixel position 480,192 is tile (15,6).
            If (Player(MyIndex).GetMap = 90 And PlayerVars(57)) Then RenderTexture(Tex_Misc(44), ConvertMapX(480), ConvertMapY(192), 0, 0, 96, 128, 96, 128, dfColor, GameWindow)

            ' The demo scene on map 147 handles players 1 and 2 only. Each playing one is drawn as
            ' a mount shadow, then the rider's body, hair and paperdoll layers, then the mount
            ' again on top.
            If ServerOption.Demo And Player(MyIndex).GetMap = 147 Then
                For i = 1 To 2
                    If IsPlaying(i) Then
                        Dim MountY As UShort
                        Dim MountX As Integer
                        Dim x3 As UShort
                        ' Player 1 sits 45 pixels further left at y 132, and player 2 sits at x 0,
                        ' y 155. DemoMountX moves both riders sideways together.
                        MountX = IIf(i = 1, -45, 0)
                        MountY = IIf(i = 1, 132, 155)
                        ' The shadow pass takes frame column 64*DemoMountAnim from row 128 and
                        ' tints it black at alpha 100, 9 pixels left of the mount.
                        RenderTexture(Tex_Mount(1).sprite, MountX + DemoMountX - 9, MountY, 64 * DemoMountAnim, 128, 64, 64, 64, 64, ColorRGBA(0, 0, 0, 100), GameWindow, -5, False)
                        ' The rider moves 2 pixels down on animation frames 0 and 2, so it bobs in
                        ' step with the mount.
                        RenderTexture(Tex_Player(Player(i).GetSprite).body, MountX + DemoMountX, MountY + IIf(DemoMountAnim = 0 Or DemoMountAnim = 2, 2, 0), 0, 128, 64, 64, 64, 64, dfColor, GameWindow)
                        If DemoQuest.stageState = False Then DrawEmojiIcon(1, MountX + DemoMountX + 22, MountY - 8)

                        For k = 1 To 16
                            ' A cash item in a slot takes priority over the regular equipment in
                            ' that slot; the regular item is used only when the cash value is 0.
                            If GetPlayerCashEquipment(i, GetCashEquip(k)) > 0 Then
                                x3 = GetPlayerCashEquipment(i, GetCashEquip(k))
                            Else
                                x3 = Player(i).GetEquipmentId(k)
                            End If
                            If k = 1 Then
                                ' Hair is drawn once, on the first slot pass, so every paperdoll
                                ' layer lands above it. CanDrawHair decides from the class and the
                                ' helmet's hair flag.
                                If CanDrawHair(Player(i).GetClass, Convert.ToBoolean(Item(GetPaperdollItem(i, Equipment.Helmet)).isHair)) Then RenderTexture(Tex_Hair(Player(i).GetHair), MountX + DemoMountX, MountY + IIf(DemoMountAnim = 0 Or DemoMountAnim = 2, 2, 0), 0, 128, 64, 64, 64, 64, Player(i).GetHairColor(), GameWindow)
                            End If
                            If Item(x3).Paperdoll.sprite > 0 Then RenderTexture(PaperDollGFX(Item(x3).Paperdoll.sprite), MountX + DemoMountX, MountY + IIf(DemoMountAnim = 0 Or DemoMountAnim = 2, 2, 0), 0, 128, 64, 64, 64, 64, dfColor, GameWindow)
                        Next k
                        RenderTexture(Tex_Mount(1).sprite, MountX + DemoMountX, MountY, 64 * DemoMountAnim, 128, 64, 64, 64, 64, dfColor, GameWindow)
                    End If
                Next
            End If
            If ServerOption.Demo = True Then drawDemoFinish()
            ' Every puzzle switch and cube uses the Tex_Misc(2) strip. The frame column is
            ' Image*32, or SwitchImage*32 for a switch.
            PuzzleRender = 1
            spriteNum = 2
            If Map.Puzzle.Count > 0 Then
                For i = 1 To Map.Puzzle.Count
                    ' Map.Puzzle.Index maps the map's local puzzle order to a slot in PlayPuzzle.
                    PuzzleRender = Map.Puzzle.Index(i)
                    With PlayPuzzle(PuzzleRender).Data
                        Dim PuzzlePos As Vector2
                        Dim PuzzleSize As Vector2
                        Dim PuzzleSwitch As Vector2
                        PuzzlePos = New Vector2(.Point.x, .Point.y)
                        PuzzleSize = New Vector2(.Size.x, .Size.y)
                        PuzzleSwitch = New Vector2(.SwitchPos.x, .SwitchPos.y)

                        ' A switch is drawn only when its puzzle status is nonzero and it has a
                        ' switch image.
                        If PlayPuzzle(PuzzleRender).Status > 0 And .SwitchImage > 0 Then
                            RenderTexture(Tex_Misc(spriteNum),
                                                              ConvertMapX(PuzzleSwitch.x * 32), ConvertMapY(PuzzleSwitch.y * 32), .SwitchImage * 32, 0, 32, 32, 32, 32, dfColor, GameWindow)
                        End If
                        ' Cube grid indices start at 1, so cube (r, r2) sits on tile (Point.x + r
                        ' - 1, Point.y + r2 - 1). For example, Point (5,3) and cube (2,1) give
                        ' tile (6,3), which is pixel (192,96) before conversion.
                        For r = 1 To .Size.x
                            For r2 = 1 To .Size.y
                                With .Cube(r, r2)
                                    MoveX = .isPlayerMove
                                    Select Case PlayPuzzle(PuzzleRender).Status
                                        ' Status 1 draws every cube, including those with Image 0
                                        ' (frame column 0). Status 0 draws only cubes whose Image
                                        ' is above 0. Any other status draws no cubes.
                                        Case 1
                                            RenderTexture(Tex_Misc(spriteNum),
                                                        ConvertMapX((PuzzlePos.x + r - 1) * 32),
                                                                    ConvertMapY((PuzzlePos.y + r2 - 1) * 32),
                                                                    .Image * 32, 0, 32, 32, 32, 32, dfColor, GameWindow)
                                        Case 0
                                            If .Image > 0 Then
                                                ' For a movable cube, isPlayerMove holds the index
                                                ' of the pushing player. That player's tile and
                                                ' direction go to SetRealDirection, and the result
                                                ' is then made puzzle-local so it can be compared
                                                ' with this cube's cell.
                                                If (.Move And MoveX > 0) Then
                                                    x2 = GetPlayerX(MoveX)
                                                    Y2 = GetPlayerY(MoveX)
                                                    SetRealDirection(GetPlayer(.isPlayerMove).dir, x2, Y2)
                                                    x2 -= (PuzzlePos.x - 1)
                                                    Y2 -= (PuzzlePos.y - 1)
                                                    ' When the computed cell is this cube, the cube is
                                                    ' drawn with the pusher's walk offset so it slides
                                                    ' with them.
                                                    If x2 = r And Y2 = r2 Then
                                                        Dim PuzzleX As Integer
                                                        Dim PuzzleY As Integer
                                                        PuzzleX = PuzzlePos.x + x2 - 1
                                                        PuzzleY = PuzzlePos.y + Y2 - 1
                                                        SetRealDirection(GetPlayer(MoveX).dir, PuzzleX, PuzzleY)
                                                        RenderTexture(Tex_Misc(spriteNum),
                                                                        ConvertMapX((PuzzlePos.x + r - 1) * 32) + Player(.isPlayerMove).graphics.offset.x,
                                                                        ConvertMapY((PuzzlePos.y + r2 - 1) * 32) + Player(.isPlayerMove).graphics.offset.y,
                                                                        .Image * 32, 0, 32, 32, 32, 32, dfColor, GameWindow)
                                                    Else
                                                        ' Otherwise the push link is cleared during drawing,
                                                        ' so this render pass changes puzzle state, and the
                                                        ' cube is drawn at rest.
                                                        .isPlayerMove = NO
                                                        RenderTexture(Tex_Misc(spriteNum),
                                                                      ConvertMapX((PuzzlePos.x + r - 1) * 32),
                                                                    ConvertMapY((PuzzlePos.y + r2 - 1) * 32),
                                                                    .Image * 32, 0, 32, 32, 32, 32, dfColor, GameWindow)
                                                    End If
                                                Else
                                                    RenderTexture(Tex_Misc(spriteNum),
                                                                 ConvertMapX((PuzzlePos.x + r - 1) * 32),
                                                                            ConvertMapY((PuzzlePos.y + r2 - 1) * 32),
                                                                            .Image * 32, 0, 32, 32, 32, 32, dfColor, GameWindow)
                                                End If
                                            End If
                                    End Select
                                End With

                            Next
                        Next

                    End With

                Next
            End If

        Catch ex As Exception
            ' The error is logged and the rest of the frame carries on.
            GetExceptionInfo(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Draws only the tileset layer, without the background, demo or puzzle layers. The guard
    ''' checks that the texture array exists and that its upper bound reaches the index, not whether
    ''' the slot is loaded.
    ''' </summary>
    Public Sub DrawMapTilesetB(ByVal tileSprite As Integer)
        Try

            If NotValid(tileSprite, GraphicFiles(MyTexture.Tileset).Max) Then Exit Sub
            If IsNothing(Tex_Tileset) Then Exit Sub
            If UBound(Tex_Tileset) < tileSprite Then Exit Sub

            Draw_TilesetTexture(tileSprite)

        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Light tiles keep their light value in Data1. Resource tiles read Int(4) of the resource
    ''' whose number is in Data1. Other tile types return NO. A point off the map skips the block
    ''' and returns the UShort default, and any exception returns NO.
    ''' </summary>
    Public Function GetMapLightVal(ByVal x As Short, ByVal y As Short) As UShort
        Try
            If IsValidMapPoint(x, y) Then
                With Map.Tile(x, y)
                    Select Case .Type
                        Case TileType.Light
                            Return .Data1
                        Case TileType.Resource
                            Return Resource(.Data1).Int(4)
                        Case Else
                            Return NO
                    End Select
                End With
            End If
        Catch

            Return NO
        End Try
    End Function
    ''' <summary>
    ''' Records the text state in AnimatedText(Index) and draws .Text, not MyText; MyText is only
    ''' stored into CacheText. The x position is shifted by .Timer, which is read here but not
    ''' advanced.
    ''' </summary>
    Public Sub DrawMoveText(ByVal Index As Integer, ByVal MyText As String, ByVal Pos As Vector2, ByVal WidthLimith As Integer, ByVal Speed As Integer, ByVal Color As Color, ByVal GoLeft As Boolean)
        Dim GoRight As Boolean
        Dim DX_Text, DY_Text, line_w As Integer
        GoRight = True
        If IsNothing(Pos) Then Exit Sub
        With AnimatedText(Index)
            .InUse = True
            line_w = GetFontWidth(.Text)
            .CacheText = MyText
            .GoLeft = GoLeft
            .GetPos = New Vector2(Pos.x, Pos.y)

            DY_Text = Pos.y

            .Speed = Speed

            ' With GoLeft False the text moves right, and with GoLeft True (the GoRight case) it
            ' moves left. For example, Pos.x 100 with Timer 30 gives 130 or 70.
            Select Case .GoLeft
                Case False
                    DX_Text = Pos.x + .Timer
                Case GoRight
                    DX_Text = Pos.x - .Timer
            End Select

            DrawFonte(.Text, Color, DX_Text, DY_Text)

        End With

    End Sub

    ''' <summary>
    ''' Both bounds are inclusive, so valid points run from 0 to MaxX and from 0 to MaxY.
    ''' </summary>
    Public Function IsValidMapPoint(ByVal X As Integer, ByVal Y As Integer) As Boolean
        IsValidMapPoint = True
        If (X < 0) Or (X > Map.MaxX) Then IsValidMapPoint = False
        If (Y < 0) Or (Y > Map.MaxY) Then IsValidMapPoint = False
    End Function
    Public Sub UpdateCamera()
        Dim offsetX As Integer
        Dim offsetY As Integer
        Dim top As Integer
        Dim left As Integer
        Dim right As Integer
        Dim bottom As Integer

        Try
            ' The camera is frozen while a map is loading.
            If GettingMap Then Exit Sub
            If Not IsNothing(Player(MyIndex).graphics.offset) Then
                ' The pixel shift starts as the player's walk offset plus 32, one tile of margin
                ' for the extra column drawn on each side.
                offsetX = ((Player(MyIndex).graphics.offset.x) + 32)
                offsetY = ((Player(MyIndex).graphics.offset.y) + 32)
            End If
            If IsNothing(GetPlayer(MyIndex).Pos) Then Exit Sub
            ' The view starts half a screen of tiles before the player, minus one margin tile. For
            ' example, if MAX_MAPX were 20 and the player were at x 15, left = 15 - 10 - 1 = 4,
            ' and right below would be 4 + 22 = 26.
            left = Player(MyIndex).GetX - (MAX_MAPX + 1) \ 2 - 1
            top = Player(MyIndex).GetY - (MAX_MAPY + 1) \ 2 - 1

            ' At the left edge the view stops scrolling and the shift drops to 0. When the window
            ' overshoots by exactly one tile, a positive walk offset is kept so stepping away from
            ' the edge stays smooth.
            If (left < 0) Then
                offsetX = 0

                If (left = -1) Then
                    If (Player(MyIndex).graphics.offset.x > 0) Then offsetX = Player(MyIndex).graphics.offset.x
                End If

                left = 0
            End If

            If (top < 0) Then
                offsetY = 0

                If (top = -1) Then
                    If (Player(MyIndex).graphics.offset.y > 0) Then offsetY = Player(MyIndex).graphics.offset.y
                End If

                top = 0
            End If

            ' The window spans MAX_MAPX + 2 tiles, including one margin tile on each side; bottom
            ' follows the same rule.
            right = left + (MAX_MAPX + 2)
            bottom = top + (MAX_MAPY + 2)

            ' At the right edge the shift is pinned at 32 and left is recomputed from the clamped
            ' right, so the window keeps its width. On a one-tile overshoot, a negative walk
            ' offset plus 32 is used instead.
            If (right > Map.MaxX) Then
                offsetX = 32

                If (right = Map.MaxX + 1) Then
                    If (Player(MyIndex).graphics.offset.x < 0) Then offsetX = Player(MyIndex).graphics.offset.x + 32
                End If

                right = Map.MaxX
                left = right - MAX_MAPX - 1
            End If

            ' The bottom edge mirrors the right-edge clamp, using Map.MaxY and MAX_MAPY.
            If (bottom > Map.MaxY) Then
                offsetY = 32

                If (bottom = Map.MaxY + 1) Then
                    If (Player(MyIndex).graphics.offset.y < 0) Then offsetY = Player(MyIndex).graphics.offset.y + 32
                End If

                bottom = Map.MaxY
                top = bottom - MAX_MAPY - 1
            End If

            With TileView
                .top = top
                .bottom = bottom
                .left = left
                .right = right
            End With

            ' Quake shake is added after clamping, so the screen still shakes at the map edges.
            ' Height and Width hold far-edge coordinates (ScreenY + Y, ScreenX + X), not sizes.
            With Camera
                .Y = offsetY + QuakeY
                .Height = ScreenY + .Y
                .X = offsetX + QuakeX
                .Width = ScreenX + .X
            End With


            ' The minimap is refreshed on every camera update.
            UpdateMiniMap()

        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Draws the health bar of the boss in view
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DrawBossBar()
        Dim I As Integer
        Dim DrawX As Integer
        Dim DrawY As Integer
        Dim a As Integer
        Dim Target As UShort
        Dim c As String
        Dim nTarget As Byte
        Try


            If Not ToggleUI Then Exit Sub
            ' In demo zoom mode a half-size view doubles the bar's scale. The full-screen view is
            ' set again on both normal exit paths.
            If Options.Zoom And ServerOption.Demo Then GameWindow.SetView(New View(New FloatRect(0, 0, ScreenWidth / 2, ScreenHeight / 2)))
            ' nTarget keeps the last boss found with HP above 0 and a set HP maximum. The scan
            ' stops early at the player's current NPC target, or at a boss within range 6 of the
            ' player. If no boss qualifies, nTarget stays 0 and MapNpc(0) is checked next.
            For I = 1 To MapNpc_HighIndex
                With MapNpc(I)
                    Target = .Num
                    If NotValid(Target, 500) Then GoTo NextLoop
                    If Npc(Target).bool(Npcbool.Boss) Then
                        If (.Vital(1) > 0 And .HPSetTo > 0) Then
                            nTarget = I
                            If (MyTargetType = TargetType.Npc And MyTarget = I) Or IsInRange(6, GetPlayerX(MyIndex), GetPlayerY(MyIndex), .Pos.x, .Pos.y) Then
                                Exit For
                            End If
                        End If
                    End If
NextLoop:
                End With
            Next
            With MapNpc(nTarget)
                Target = .Num
                If NotValid(Target, 500) Then
                    GameWindow.SetView(New View(New FloatRect(0, 0, ScreenWidth, ScreenHeight)))
                    Exit Sub
                End If
                If Npc(Target).bool(Npcbool.Boss) Then
                    If (.Vital(1) > 0 And .HPSetTo > 0) Then
                        If Options.Zoom And ServerOption.Demo Then
                            ' The bar is centred at ScreenWidth/4 under the half-size zoom view,
                            ' otherwise at ScreenWidth/2, then moved 16 pixels right.
                            DrawX = CInt(ScreenWidth / 4 - Tex_Bars(3).Size.X / 2 + 16)
                        Else
                            DrawX = CInt(ScreenWidth / 2 - Tex_Bars(3).Size.X / 2 + 16)
                        End If
                        ' The bar sits at y 72, or at y 52 when zoom is on.
                        DrawY = 72 - (IIf(Options.Zoom, 20, 0))

                        RenderTexture(Tex_Bars(3), DrawX, DrawY, 0, 0, Tex_Bars(3).Size.X, Tex_Bars(3).Size.Y, Tex_Bars(3).Size.X, Tex_Bars(3).Size.Y)

                        ' The divisions by the bar width cancel, so the fill width equals
                        ' Vital/HPSetTo times the bar width. For example, 300 of 1200 HP on a
                        ' 200-pixel bar fills 50 pixels.
                        a = ((.Vital(1) / Tex_Bars(3).Size.X) / (.HPSetTo / Tex_Bars(3).Size.X)) * Tex_Bars(3).Size.X
                        RenderTexture(Tex_Bars(4), DrawX, DrawY, 0, 0, a, Tex_Bars(3).Size.Y, a, Tex_Bars(3).Size.Y)

                        c = String.Format("{0}/{1}", .Vital(1), .HPSetTo)
                        ' The "current/max" text is centred across the bar in the small font, 3
                        ' pixels below its top.
                        DrawFonte(c, dfColor, CInt((DrawX + Tex_Bars(3).Size.X / 2) - GetFontWidth(c, 3) / 2), DrawY + 3, font:=FontSmall)

                        ' When the NPC has a nonzero int(16), the level-1 icon of that award is
                        ' drawn 34 pixels left of the bar.
                        If Npc(Target).int(16) > 0 Then
                            RenderTexture(Tex_Awards(Awards(Npc(MapNpc(nTarget).Num).int(16)).Level(1).Icon), DrawX - 34, DrawY - 5, 0, 0, 32, 32, 32, 32)
                        End If
                    End If
                End If
            End With
            GameWindow.SetView(New View(New FloatRect(0, 0, ScreenWidth, ScreenHeight)))

        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try
    End Sub

    Public Sub DrawMapEvents(ByVal Index As Integer)
        Dim spriteNum As Texture
        Dim size As Vector2
        Dim HasSprite As UShort

        HasSprite = Map.Temp.Events(Index).Sprite
        ' An event with sprite 0 has no graphic and is not drawn.
        If HasSprite = 0 Then Exit Sub
        With Map.Temp.Events(Index)

            ' Mode 0 draws from the NPC sheets in 64x64 frames. Resources use 64x64 frames with
            ' their index checked against the resource count. Emotions use Tex_Misc in 96x96
            ' frames. Any other mode is skipped. A nonzero event Width or Height replaces the
            ' frame size.
            Select Case .Mode
                Case 0
                    spriteNum = Tex_Npc(HasSprite)
                    size = New Vector2(64, 64)
                Case Mode.Resource
                    If HasSprite > GraphicFiles(MyTexture.resource).Max Then Exit Sub
                    spriteNum = Tex_Resources(HasSprite)
                    size = New Vector2(64, 64)
                Case Mode.Emotion
                    spriteNum = Tex_Misc(HasSprite)
                    size = New Vector2(96, 96)
                Case Else
                    Exit Sub
            End Select
            If .Width > NO Then size.x = .Width
            If .Height > NO Then size.y = .Height
            ' The full texture size is passed as Size, but drawSpriteInGame places and cuts the
            ' sprite from Resize only.
            drawSpriteInGame(Index, spriteNum, .myFrame, .Pos, New Vector2(spriteNum.Size.X, spriteNum.Size.Y), size)
        End With
    End Sub


    Public Sub drawSpriteInGame(ByVal EvIndex As Integer, ByVal tempTexture As Texture, ByVal FramePos As Vector2, ByVal Position As Vector2, ByVal Size As Vector2, ByVal Resize As Vector2)
        Dim DrawX As Integer
        Dim DrawY As Integer
        Dim PicX As Integer
        Dim PicY As Integer

        PicX = Resize.x
        PicY = Resize.y

        ' Centres the frame on the tile centre, tile*32 + 16 - frame/2. For example, tile x 10
        ' with a 64-pixel frame gives 320 + 16 - 32 = 304 before ConvertMapX.
        DrawX = ConvertMapX((Position.x * 32) - (PicX / 2) + 16)
        DrawY = ConvertMapY((Position.y * 32) - (PicY / 2) + 16)

        Select Case Map.Temp.Events(EvIndex).Mode
            Case Mode.Npc
                ' The source rectangle is FramePos times the frame size, and the event's pixel
                ' offset is added on screen.
                RenderTexture(tempTexture, DrawX + Map.Temp.Events(EvIndex).Offset.x, DrawY + Map.Temp.Events(EvIndex).Offset.y, FramePos.x * PicX, FramePos.y * PicY, PicX, PicY, PicX, PicY, dfColor, GameWindow)

            Case Mode.Resource
                ' Resources ignore the event offset. They are moved left by a quarter frame and
                ' down by FramePos.y - 15.
                RenderTexture(tempTexture, CLng((DrawX - (PicX / 4))), DrawY + (FramePos.y - 15), (PicX * FramePos.x), (PicY * FramePos.y), PicX, PicY, PicX, PicY, dfColor, GameWindow)

            Case Mode.Emotion
                RenderTexture(tempTexture, DrawX + Map.Temp.Events(EvIndex).Offset.x, DrawY + Map.Temp.Events(EvIndex).Offset.y, PicX * FramePos.x, PicY * FramePos.y, PicX, PicY, PicX, PicY, dfColor, GameWindow)
        End Select

        ' A name is drawn only for indices above NO. It is centred on DrawX + 32 and placed 16
        ' pixels above the sprite.
        If EvIndex > NO Then
            Dim T_Text As String
            T_Text = Map.Temp.Events(EvIndex).Name
            If T_Text <> String.Empty Then
                DrawFonte(Map.Temp.Events(EvIndex).Name, dfColor, AlignCenter(T_Text, DrawX + 32 + Map.Temp.Events(EvIndex).Offset.x), CInt((DrawY - 16) + Map.Temp.Events(EvIndex).Offset.y))
            End If
        End If
    End Sub

    Public Sub Draw_Drill()
        Dim ndrillAnimation As Integer
        Dim drillAnimation As Integer
        Dim drill As Boolean
        Dim nAnimation As Boolean
        Dim X5 As Integer, Y5 As Integer, offsetX As Integer, offsetY As Integer
        Dim Col As Color = ColorRGBA(255, 255, 255, 225)
        Const IMG_DRILL As Integer = 174
        drill = True
        Try
            ' One marker is drawn in each of the four tiles next to the player: 0 above, 1 below,
            ' 2 left, 3 right. Each follows the player's walk offset.
            If getDrillOn = True Then
                X5 = GetPlayerX(MyIndex)
                Y5 = GetPlayerY(MyIndex)
                offsetX = Player(MyIndex).graphics.offset.x
                offsetY = Player(MyIndex).graphics.offset.y
                If getDrillOn = True And canDrill = True Then
                    For iDir As Integer = 0 To 3
                        ' When CheckDirection is False, frame column 64 marks the DrillMod.DirStar
                        ' direction and column 32 the others. A set ndrillAnim shrinks the marker
                        ' by 4, to a 30-pixel destination shifted by 4/3. When CheckDirection is
                        ' True, column 0 is drawn at full size.
                        nAnimation = CheckDirection(iDir)
                        drillAnimation = NO
                        If nAnimation = False Then
                            Select Case ndrillAnim
                                Case False
                                    ndrillAnimation = 0
                                ' drill is always True here, so this case matches a set
                                ' ndrillAnim.
                                Case drill
                                    ndrillAnimation = 4
                            End Select

                            If iDir = Player(MyIndex).DrillMod.DirStar Then
                                drillAnimation = 64
                            Else
                                drillAnimation = 32
                            End If
                        Else
                            ndrillAnimation = 0
                        End If
                        Select Case iDir
                            Case 0
                                RenderTexture(Tex_UI(IMG_DRILL).graphic.texture, ConvertMapX(X5 * 32) + offsetX + (ndrillAnimation / 3), ConvertMapY((Y5 - 1) * 32) + offsetY + (ndrillAnimation / 3), drillAnimation, 0, 32 - (ndrillAnimation / 2), 32 - (ndrillAnimation / 2), 32, 32, Col)
                            Case 1
                                RenderTexture(Tex_UI(IMG_DRILL).graphic.texture, ConvertMapX(X5 * 32) + offsetX + (ndrillAnimation / 3), ConvertMapY((Y5 + 1) * 32) + offsetY + (ndrillAnimation / 3), drillAnimation, 0, 32 - (ndrillAnimation / 2), 32 - (ndrillAnimation / 2), 32, 32, Col)
                            Case 2
                                RenderTexture(Tex_UI(IMG_DRILL).graphic.texture, ConvertMapX((X5 - 1) * 32) + offsetX + (ndrillAnimation / 3), ConvertMapY(Y5 * 32) + offsetY + (ndrillAnimation / 3), drillAnimation, 0, 32 - (ndrillAnimation / 2), 32 - (ndrillAnimation / 2), 32, 32, Col)
                            Case 3
                                RenderTexture(Tex_UI(IMG_DRILL).graphic.texture, ConvertMapX((X5 + 1) * 32) + offsetX + (ndrillAnimation / 3), ConvertMapY(Y5 * 32) + offsetY + (ndrillAnimation / 3), drillAnimation, 0, 32 - (ndrillAnimation / 2), 32 - (ndrillAnimation / 2), 32, 32, Col)
                        End Select
                    Next iDir
                End If
            End If
        Catch ex As NullReferenceException

        End Try
    End Sub

    Public Sub drawEnvinroment(ByVal Sprite As Integer, ByVal X As Integer, ByVal Y As Integer)
        Dim tmr As Long
        Try


            ' Sprite 0 and indices beyond the map-animation count are not drawn.
            If Sprite = 0 Or Sprite > GraphicFiles(MyTexture.MapAnimation).Max Then Exit Sub

            ' The timer entry whose tile matches gives the animation update value. When it reaches
            ' 500 plus its own rnd, the entry is reset to 0, but this frame still uses the value
            ' read before the reset. With no match, tmr stays 0.
            For Z = 1 To tmrEnvinromentIndex
                If X = tmrEnvinroment(Z).X And Y = tmrEnvinroment(Z).Y Then
                    tmr = tmrEnvinroment(Z).tmr
                    If tmr >= (500 + tmrEnvinroment(Z).rnd) Then
                        tmrEnvinroment(Z).tmr = 0
                    End If
                End If
            Next
            ' The 160x192 frame is anchored so that the tile lies 64 pixels in from its left edge
            ' and 96 pixels down from its top.
            X = ConvertMapX(X * 32) - 64
            Y = ConvertMapY(Y * 32) - 96
            RenderAnimation(Tex_MapAnim(Sprite), X, Y, 160, 0, 160, 192, 160, 192, dfColor, update:=tmr)
        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try
    End Sub

End Module
