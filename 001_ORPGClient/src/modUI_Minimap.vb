' Draws the minimap panel and keeps its view window centred on the local player. `UpdateMiniMap`
' turns the player's tile and pixel offset into `MiniMapView` tile bounds and `MiniMapCamera`
' offsets. `DrawMiniMap` reads those bounds when it places the map. In the newer mode (`Old` =
' False), it draws one cell of a regional image atlas chosen by `GetMiniMap`. Over that it draws
' NPC markers, a night tint and player icons. In the older mode it paints a coloured square for
' each tile and skips the markers.
Imports SFML.Graphics
Imports SFML.System
Imports SFML.Window
Imports ORPGCore.Enumerations

Module modUI_Minimap
    ''' <summary>
    ''' The game view is switched to the minimap view before the `Try`, and the `Finally` switches
    ''' it back. Every early `Return` inside therefore still restores the view.
    ''' </summary>
    Public Sub DrawMiniMap(Old As Boolean, mapPlayerList As List(Of Integer))
        Dim X As Integer, Y As Integer, i As Integer
        Dim mapX As Integer, mapY As Integer
        Dim zoomScale As Byte
        Dim TileX As Long, TileY As Long
        Dim onlyMe As Boolean = False
        SetGameView(True, GetScreenView(UIEnum.MINIMAP))
        Try
            ' Clone servers draw no minimap. The `Finally` still resets the view.
            If ServerOption.Clone Then Return
            zoomScale = 5

            If Map.MaxX = 50 Then
                onlyMe = True
            End If

            i = Player(MyIndex).GetMap()

            mapX = Map.MaxX
            mapY = Map.MaxY

            Dim xOffset As Long, yOffset As Long
            Dim Map_tileOffset As Vector2
            Dim tX As Integer, tY As Integer
            Dim ShowHideFeature As Boolean = Moral(Map.Moral).bool(1)

            ' `mapX` and `mapY` are reused as the panel's screen position. When the window is
            ' zoomed, that position is divided by `ScreenZoom`.
            If GUIWindow(UIEnum.MINIMAP).Zoom Then
                mapX = CInt(GetUIPos(UIEnum.MINIMAP).x / ScreenZoom)
                mapY = CInt(GetUIPos(UIEnum.MINIMAP).y / ScreenZoom)
            Else
                mapX = GetUIPos(UIEnum.MINIMAP).x
                mapY = GetUIPos(UIEnum.MINIMAP).y
            End If

            ' If `CanShowMinimap` is false, only a 32 px strip of the frame is drawn, which leaves
            ' room for the map name.
            Dim Height As Integer = If(CanShowMinimap(), 165, 32)
            RenderTexture(Tex_UI(GUIWindow(UIEnum.MINIMAP).pic).graphic.texture, mapX, mapY, 0, 0, 165, Height, 165, Height, ColorRGBA(255, 255, 255, 220), GameWindow, EAlignment.TopLeft, False, False)

            Select Case Old
                Case False
                    Dim Name As String = If(GetClientLanguage() = MyLanguage.ES, Map.ESName, Map.Name)
                    Map_tileOffset = Map.tileOffset.Copy()

                    'MiniMap Offset Calculation
                    zoomScale = 5


                    ' Because `zoomScale` is 5, the `MiniMapView` terms cancel out and `xOffset`
                    ' is `mapX` + 3. Likewise `yOffset` is `mapY` + 33.
                    xOffset = mapX + (MiniMapView.left * 5) - (MiniMapView.left * zoomScale) + 3
                    yOffset = mapY + (MiniMapView.top * 5) - (MiniMapView.top * zoomScale) + 33

                    'MiniMap Textures Rendering
                    If Not String.IsNullOrEmpty(Name) Then
                        ' Long names are cut to 28 characters and "..." is added. A 30-character
                        ' name becomes its first 28 characters plus "...".
                        If Name.Length > 28 Then Name = Name.Remove(28, Name.Length - 28) & "..."
                        DrawText(FontEnum.Georgia_16px_Bold, MapRegion(Map.Region).name(GetClientLanguage()) & GetMapAcronym(Name), New Vector2(mapX + 5, 3), dfColor, GameWindow, 0)
                        DrawText(FontEnum.Georgia_16px_Bold, GetMapName(Name), New Vector2(mapX + 5, 15), dfColor, GameWindow, 0)
                    End If

                    'Map Texture generation
                    If Not CanShowMinimap() Then Return
                    X = Tex_UI(25).graphic.texture.Size.X
                    Height = Tex_UI(25).graphic.texture.Size.Y

                    ' `Map.Image` selects a cell in an atlas laid out 8 cells wide, each 160×128.
                    ' For example, Image 10 gives `TileY` = 9\8 = 1 and `TileX` = 9 Mod 8 = 1, so
                    ' the source starts at (160,128).
                    tX = Map.Image
                    TileY = (tX - 1) \ 8
                    TileX = (tX - 1) Mod 8
                    RenderTexture(Tex_UI(GetMiniMap()).graphic.texture, xOffset, yOffset, 160 * TileX, 128 * TileY, 159, 128, 160, 128, dfColor, GameWindow)


                Case True
                    zoomScale = 5

                    xOffset = mapX + (MiniMapView.left * 5) - (MiniMapView.left * zoomScale) + 5
                    yOffset = mapY + (MiniMapView.top * 5) - (MiniMapView.top * zoomScale) + 35

                    If Not Map.Name = "" Or Not Map.Name = Nothing Then
                        DrawText(FontEnum.Georgia_16px_Bold, MapRegion(Map.Region).name(GetClientLanguage()) & GetMapAcronym(Map.Name), New Vector2(mapX + 5, 4), dfColor, GameWindow, 0)
                        DrawText(FontEnum.Georgia_16px_Bold, GetMapName(Map.Name), New Vector2(mapX + 5, 16), dfColor, GameWindow, 0)

                    End If

                    ' Draws a translucent white background the size of the whole view grid, with
                    ' each tile `zoomScale` pixels wide.
                    RenderTexture(Tex_White, xOffset, yOffset, 0, 0, (MAX_MINIMAPX * zoomScale), (MAX_MINIMAPY * zoomScale), 32, 32, ColorRGBA(255, 255, 255, 120), GameWindow, EAlignment.TopLeft, False, False)

                    Try
                        For x = MiniMapView.left To MiniMapView.right
                            For y = MiniMapView.top To MiniMapView.bottom
                                ' `tX` and `tY` are zero or negative, so `TileX` = `xOffset` + (x
                                ' − left) × 5. The third column from the left is drawn at
                                ' `xOffset` + 15.
                                tX = MiniMapView.left - x
                                tY = MiniMapView.top - y

                                TileX = xOffset - (tX * zoomScale)
                                TileY = yOffset - (tY * zoomScale)

                                Try
                                    ' The view can reach past the map's edge on small maps. Those
                                    ' cells are skipped, as are any that throw an index error
                                    ' below.
                                    If y > Map.MaxY Then Continue For
                                    If x > Map.MaxX Then Continue For
                                    If Map.Tile(x, y).Type > 0 Then
                                        Select Case Map.Tile(x, y).Type
                                            Case TileType.Blocked, TileType.Waypoint
                                                RenderTexture(Tex_White, TileX, TileY, 0, 0, zoomScale, zoomScale, zoomScale, zoomScale, ColorRGBA(255, 0, 0, 255), GameWindow, EAlignment.TopLeft, False, False)
                                            Case TileType.ItemSpawn
                                                RenderTexture(Tex_White, TileX, TileY, 0, 0, 3, 3, 3, 3, ColorRGBA(75, 0, 155, 50), GameWindow, EAlignment.TopLeft, False, False)
                                            Case TileType.NPC_Spawn
                                                RenderTexture(Tex_White, TileX, TileY, 0, 0, 4, 4, 4, 4, ColorRGBA(0, 155, 0, 50), GameWindow, EAlignment.TopLeft, False, False)
                                            Case TileType.Platform
                                                RenderTexture(Tex_White, TileX, TileY, 0, 0, 4, 4, 4, 4, ColorRGBA(255, 125, 0, 50), GameWindow, EAlignment.TopLeft, False, False)
                                        End Select
                                    ElseIf Map.Tile(x, y).DirBlock > 0 Then
                                    End If

                                    'Draw Top map
                                    If Map.Tile(x, y).Topo = 3 Then
                                        RenderTexture(Tex_White, TileX, TileY, 0, 0, zoomScale, zoomScale, zoomScale, zoomScale, modGraphicsEditor.getColorsByNum(Map.Tile(x, y).DataTopo1), GameWindow, EAlignment.TopLeft, False, False)
                                    ElseIf Map.Tile(x, y).Topo = 2 Then
                                        RenderTexture(Tex_White, TileX, TileY, 0, 0, zoomScale, zoomScale, zoomScale, zoomScale, getColor.SkyBlue, GameWindow, EAlignment.TopLeft, False, False)
                                    End If
                                Catch ex As IndexOutOfRangeException
                                    Continue For
                                End Try

                            Next
                        Next
                    Catch ex As Exception
                    End Try


            End Select
            ' NPC markers, the night tint and player icons appear only in the atlas mode.
            ' `Map_tileOffset` is also set only in that branch.
            If Old Then Return

            'MapNpcs
            For i = 1 To MapNpc_HighIndex
                Try
                    With MapNpc(i)
                        If (.Num > 0) Then

                            If IsNpcVisible(.Num) Then
                                ' On maps wider than the view, tiles are spaced 3.1 px across and
                                ' 2.48 px down. On smaller maps they are spaced 5.1 × 5.35. Pixel
                                ' offsets are divided by 32 to get fractions of a tile, so markers
                                ' move smoothly. The map's tile offset is subtracted at the same
                                ' scale.
                                If Map.MaxX > MAX_MINIMAPX Then
                                    TileX = xOffset + (.Pos.x * 3.1) + .XOffset / 32 - (Map_tileOffset.x / 32 * 3.1)
                                    TileY = yOffset + (.Pos.y * 2.48) + .YOffset / 32 - (Map_tileOffset.y / 32 * 2.48)
                                Else
                                    TileX = xOffset + ((.Pos.x * 5.1) + .XOffset / 32) - (Map_tileOffset.x / 32 * 5.1)
                                    TileY = yOffset + ((.Pos.y * 5.35) + .YOffset / 32) - (Map_tileOffset.y / 32 * 5.35)
                                End If

                                Select Case Npc(.Num).behaviour
                                    ' Friendly NPCs and shopkeepers get no dot, though a quest
                                    ' icon can still appear below.
                                    Case NpcRec.NpcBehaviour.Friendly, NpcRec.NpcBehaviour.Shopkeeper

                                    Case NpcRec.NpcBehaviour.QuestFriendly, NpcRec.NpcBehaviour.Healer
                                        ' Quest givers and healers are drawn as a black 5×5 square
                                        ' with a red 3×3 centre, but only when their tile lies
                                        ' inside the minimap.
                                        If isInMiniMap(.Pos) Then
                                            RenderTexture(Tex_White, TileX, TileY, 0, 0, 5, 5, 5, 5, ColorRGBA(0, 0, 0, 255), GameWindow, EAlignment.TopLeft, False, False)
                                            RenderTexture(Tex_White, TileX + 1, TileY + 1, 0, 0, 3, 3, 3, 3, ColorRGBA(255, 0, 0, 255), GameWindow, EAlignment.TopLeft, False, False)
                                        End If
                                    Case NpcRec.NpcBehaviour.Guard
                                        If .Num > 0 Then
                                            RenderTexture(Tex_White, TileX - 3, TileY - 3, 0, 0, 5, 7, 5, 7, ColorRGBA(0, 0, 0, 255), GameWindow, EAlignment.TopLeft, False, False)
                                            RenderTexture(Tex_White, TileX - 2, TileY - 2, 0, 0, 3, 5, 3, 5, ColorRGBA(0, 255, 0, 255), GameWindow, EAlignment.TopLeft, False, False)
                                        End If

                                End Select

                                ' Picks a 16 px column in the `Tex_UI(12)` icon strip. For
                                ' example, questIcon 3 gives Y = 8, so the source x is 128.
                                ' Unlisted values give 0, which means no icon is drawn.
                                Select Case MapNpc(i).questIcon
                                    Case 2
                                        Y = 7
                                    Case 4
                                        Y = 6
                                    Case 3
                                        Y = 8
                                    Case 5
                                        Y = 9
                                    Case 6
                                        Y = 13
                                    Case 7
                                        Y = 14
                                    Case 8
                                        Y = 10
                                    Case 9
                                        Y = 11
                                    Case Else
                                        Y = 0
                                End Select

                                If Y > 0 Then RenderTexture(Tex_UI(12).graphic.texture, TileX - 4, TileY - 11, 16 * Y, 0, 16, 16, 16, 16, dfColor, GameWindow)
                            End If
                        End If
                    End With
                Catch ex As NullReferenceException
                    ' An NPC slot that throws a null reference is skipped, and the other NPCs are
                    ' still drawn.
                    Continue For
                End Try
            Next

            ' DayNight 1 keeps the night tint at least 170 alpha. When the current alpha is 200 or
            ' more, that value is used instead. DayNight 2 has no tint. Otherwise the smaller of
            ' `NightAmount` and `CurrentNightAlpha` is used: 150 and 90 give 90.
            If Map.DayNight = 1 Then
                i = If(CurrentNightAlpha < 200, 170, CurrentNightAlpha)
            ElseIf Map.DayNight = 2 Then
                i = 0
            Else
                i = NightAmount
                If Not i < CurrentNightAlpha Then
                    i = CurrentNightAlpha
                End If
            End If
            ' The tint is drawn after the NPC markers, so it darkens them. Player icons drawn
            ' after it stay untinted.
            RenderTexture(Tex_White, xOffset, yOffset, 0, 0, 159, 128, 159, 128, ColorRGBA(0, 0, 25, i), GameWindow, EAlignment.TopLeft, False, False)

            'MapPlayers
            Try
                If mapPlayerList.Count > 0 Then
                    For n As Integer = 1 To mapPlayerList.Count
                        ' `mapPlayerList` is zero-based while `n` starts at 1.
                        i = mapPlayerList(n - 1)
                        Dim isMinimapHide As Boolean = False
                        If Not CanDrawPlayer(i) Then Continue For

                        'Check if "i" Hide is active
                        If Not i = MyIndex And Not CPlayer.buffs.blindness Or i = MyIndex Then
                            'Check if "i" Cloak/Shadow tool if yes make it invisible when is not "My Index" 
                            If ShowHideFeature And Player(i).timer.hide Then
                                ' Players hiding on a map where the hide feature applies are left
                                ' out, except for the viewer themself and viewers above `Player`
                                ' access.
                                If Not i = MyIndex And GetPlayerAccess(MyIndex) = AccessLevel.Player Then isMinimapHide = True
                            End If

                            If Map.MaxX > MAX_MINIMAPX Then
                                TileX = xOffset + ((GetPlayerX(i) * 3.1) + Player(i).graphics.offset.x / 32) - (Map_tileOffset.x / 32 * 3.1)
                                TileY = yOffset + ((GetPlayerY(i) * 2.48) + Player(i).graphics.offset.y / 32) - (Map_tileOffset.y / 32 * 2.48)
                            Else
                                TileX = xOffset + ((GetPlayerX(i) * 5) + Player(i).graphics.offset.x / 32) - (Map_tileOffset.x / 32 * 5)
                                TileY = yOffset + ((GetPlayerY(i) * 5.35) + Player(i).graphics.offset.y / 32) - (Map_tileOffset.y / 32 * 5.35)
                            End If

                            'Draw Leader/Myself Index
                            If MyIndex = i Then
                                RenderTexture(Tex_UI(119).graphic.texture, TileX - 2, TileY - 9, 0, 0, 9, 6, 11, 7, ColorRGBA(0, 255, 0, 255), GameWindow, EAlignment.TopLeft, False, False)
                            ElseIf Party.Leader > 0 Then
                                For partyP = 1 To Party.MemberCount
                                    If Party.Member(partyP).index = i Then
                                        RenderTexture(Tex_UI(119).graphic.texture, TileX - 2, TileY - 9, 0, 0, 9, 6, 11, 7, ColorRGBA(255, 255, 0, 255), GameWindow, EAlignment.TopLeft, False, False)
                                        ' Party members are always shown, even when hiding, with a
                                        ' yellow marker. The local player's marker is green.
                                        isMinimapHide = False
                                        Exit For
                                    End If
                                Next
                            End If

                            ' The class icon is 15×15 and centred on the marker position by the −5
                            ' offset.
                            If Not isMinimapHide Then RenderTexture(Tex_Misc(2 + Player(i).GetClass()), TileX - 5, TileY - 5, 0, 0, 15, 15, 15, 15, dfColor, GameWindow, EAlignment.TopLeft, False, False)
                        End If
                    Next
                End If
            Catch ex As ArgumentOutOfRangeException
            Catch iex As IndexOutOfRangeException

            End Try

            ' The server clock is drawn last, placed relative to the panel.
            Draw_ServerHour(mapX, mapY)
        Catch ex As Exception
            GetExceptionInfo(ex)
        Finally
            SetGameView(False, GetScreenView(UIEnum.MINIMAP))
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes the tile window (`MiniMapView`) and the pixel camera (`MiniMapCamera`) around the
    ''' local player. `DrawMiniMap` reads both. In demo mode nothing is updated, so the previous
    ''' values remain.
    ''' </summary>
    Public Sub UpdateMiniMap()
        Dim TileX As Integer, TileY As Integer
        Dim StartX As Integer, StartY As Integer, endX As Integer, endY As Integer
        Dim startoffsetX As Integer, startOffsetY As Integer
        Try
            If ServerOption.Demo Then Return
            Dim TMP_MAX_MINIMAPX As Integer, TMP_MAX_MINIMAPY As Integer
            ' The window is one tile wider than `MAX_MINIMAPX` unless the map is smaller than
            ' that. The same rule applies vertically.
            If MAX_MINIMAPX + 1 > Map.MaxX Then
                TMP_MAX_MINIMAPX = MAX_MINIMAPX
            Else
                TMP_MAX_MINIMAPX = MAX_MINIMAPX + 1
            End If

            If MAX_MINIMAPY + 1 > Map.MaxY Then
                TMP_MAX_MINIMAPY = MAX_MINIMAPY
            Else
                TMP_MAX_MINIMAPY = MAX_MINIMAPY + 1
            End If


            ' Centres the window on the player. For example, with a window 21 wide, a player at
            ' x=5 gives a start of 5 − 10 − 1 = −6, which the next check clamps to 0.
            StartX = GetPlayerX(MyIndex) - (TMP_MAX_MINIMAPX \ 2) - 1
            StartY = GetPlayerY(MyIndex) - (TMP_MAX_MINIMAPY \ 2) - 1

            ' Check to see if we are to start scrolling the map
            If StartX < 0 Then
                startoffsetX = 0
                ' When the start lands exactly one tile before the map edge, the player's positive
                ' pixel offset is turned into a tile offset. `CInt` rounds it.
                If StartX = -1 And Player(MyIndex).graphics.offset.x > 0 Then
                    startoffsetX = CInt(Player(MyIndex).graphics.offset.x / 32)
                End If
                StartX = 0
            End If

            If StartY < 0 Then
                startOffsetY = 0
                If StartY = -1 And Player(MyIndex).graphics.offset.y > 0 Then
                    startOffsetY = CInt(Player(MyIndex).graphics.offset.y / 32)
                End If
                StartY = 0
            End If

            ' Figure out the endX and endoffsetY
            endX = StartX + (MAX_MINIMAPX - 1)
            endY = StartY + (MAX_MINIMAPY - 1)

            ' Make sure the ends aren't off the map
            If endX > Map.MaxX Then
                ' Past the far edge the camera offset becomes 5, or 5 plus the player's negative
                ' pixel offset in tiles when the end overshoots by exactly one tile. The window is
                ' then pinned to the last `MAX_MINIMAPX` tiles.
                startoffsetX = 5

                If endX = Map.MaxX + 1 And Player(MyIndex).graphics.offset.x < 0 Then
                    startoffsetX = CInt((Player(MyIndex).graphics.offset.x / 32) + 5)
                End If

                endX = Map.MaxX
                StartX = (endX - MAX_MINIMAPX) + 1
            End If

            If endY > Map.MaxY Then
                startOffsetY = 5
                If endY = Map.MaxY + 1 And Player(MyIndex).graphics.offset.y < 0 Then

                    startOffsetY = CInt((Player(MyIndex).graphics.offset.y / 32) + 5)
                End If

                endY = Map.MaxY
                StartY = (endY - MAX_MINIMAPY) + 1
            End If

            With MiniMapView
                .top = StartY
                .bottom = endY
                .left = StartX
                .right = endX

                ' When the map is narrower than the view, pinning to the far edge can make the
                ' start negative, so the start is clamped to 0 here.
                If .top < 0 Then .top = 0
                If .left < 0 Then .left = 0
            End With

            With MiniMapCamera
                .Y = startOffsetY
                ' The camera's width and height are the screen size plus the start offset, so its
                ' far edges move along with it.
                .Height = ScreenY + .Y
                .X = startoffsetX
                .Width = ScreenX + .X
            End With

        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the `Tex_UI` index of the atlas for the current map region. Regions not listed
    ''' return 0. Regions 8, 9, 54 and 61 all share index 217.
    ''' </summary>
    Public Function GetMiniMap() As UShort
        Select Case Map.Region
            Case 0, 1, 2, 3, 4, 6, 11, 12, 13, 46
                Return 208
            Case 14, 15, 18, 19, 22, 30, 31, 56
                Return 209
            Case 23, 24, 27, 40, 42, 52, 69
                Return 210
            Case 28, 35, 36
                Return 211
            Case 32
                Return 212
            Case 7, 49, 50
                Return 215
            Case 8, 9, 54
                Return 217
            Case 38, 67
                Return 228
            Case 37
                Return 216
            Case 16, 44
                Return 222
            Case 17, 21, 48
                Return 206
            Case 58, 70
                Return 29
            Case 61
                Return 217
            Case 64, 65
                Return 46
        End Select

        Return 0
    End Function


End Module
