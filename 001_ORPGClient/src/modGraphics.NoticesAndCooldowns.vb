' Draws several screen overlays (a dimmed notice dialog, the death window, NPC projectiles, a
' cooldown strip over the player and a tracking arrow) and saves screenshots of the game window.
' Each routine reads shared globals such as GUIWindow layouts, texture tables, the tick counter
' and player state, and renders into GameWindow. DrawNPCProjectil both moves and draws a
' projectile each call, and removes it through ClearNPCProjectil once it leaves its range or the
' map, hits a blocking tile or reaches a living player. DrawMenuDeath brackets its drawing between
' SetGameView(True) and SetGameView(False).
Imports dso_client_lib
Imports SFML.Graphics
Imports SFML.System
Imports SlimDX
Imports Steamworks
Imports ORPGClient.modEnumerations
Imports ORPGClient.modLanguage
Imports ORPGClient.modTypes
Imports ORPGClient.modGlobals
Imports ORPGClient.modColor
Imports ORPGClient.modTexture
Imports ORPGClient.modDataBase
Imports ORPGClient.modGameLogic
Imports ORPGClient.modMap
Imports ORPGClient.modGeneral
Imports ORPGClient.modUI_Game
Imports ORPGClient.modUI_Chat
Imports ORPGClient.modFiles


Partial Module modGraphics

#Region "GUI Realms"
    ''' <summary>
    ''' Uses the BUG window's size and screen position for the box and draws a nearly opaque black
    ''' veil over the whole screen first, so the dialog sits on a darkened scene; while
    ''' GameNotify.Waiting is set, pointCount is appended to the message.
    ''' </summary>
    Public Sub DrawGameNotify()
        Dim Width As Integer
        Dim Height As Integer
        Dim X As Integer
        Dim Y As Integer
        Dim text As String

        Width = GUIWindow(UIEnum.BUG).Width
        Height = GUIWindow(UIEnum.BUG).Height

        X = getScreenPositionX(UIEnum.BUG)
        Y = getScreenPositionY(UIEnum.BUG)

        RenderTexture(Tex_White, 0, 0, 0, 0, ScreenWidth, ScreenHeight, ScreenWidth, ScreenHeight, ColorRGBA(0, 0, 0, 230), GameWindow)

        'Render box
        RenderTexture(Tex_UI(GUIWindow(UIEnum.BUG).pic).graphic.texture, X, Y, 0, 0, Width, Height, Width, Height, dfColor, GameWindow)

        'Draw title
        DrawUITitle(UIEnum.BUG, New Vector2(X, Y - 12), Lang.Custom, Nothing, TextAlignment.Center)

        ' Light-brown strip 255x20 at offset (23,28); the message text starts at (30,30), so it
        ' sits inside this strip.
        RenderTexture(Tex_White, X + 23, Y + 28, 0, 0, 255, 20, 255, 20, ColorRGBA(213, 165, 117, 255), GameWindow)
        'Redraw
        text = GameNotify.Text & IIf(GameNotify.Waiting, pointCount, "")

        DrawFonte(text, dfColor, X + 30, Y + 30, Nothing, GameWindow, 0, 5, 16, 210)

        DrawButtonByWindow(UIEnum.BUG)

        'Draw box nome char
        If MenuGUIs = 10 Then
            ' When MenuGUIs is 10, a 40x20 box is drawn and delCharDialog, with menuShowLine
            ' appended, is written in black, centred on X+152.
            RenderTexture(Tex_White, X + 129, Y + 98, 0, 0, 40, 20, 40, 20, dfColor, GameWindow)
            DrawFonte(delCharDialog & menuShowLine, ColorRGBA(0, 0, 0, 255), AlignCenter(delCharDialog, X + 152, 3), Y + 100, Nothing, GameWindow, 0, 3, 16, 210)
        End If
    End Sub

    ''' <summary>
    ''' Returns at once in demo mode, before any view is switched, so skipping the final
    ''' SetGameView(False) leaves nothing to restore.
    ''' </summary>
    Public Sub DrawMenuDeath()
        Try
            If ServerOption.Demo = True Then Exit Sub
            SetGameView(True, GetScreenView(UIEnum.GUI_DEATH))

            Dim Width As Integer
            Dim Height As Integer
            Dim X As Integer
            Dim Y As Integer
            Dim text As String

            Width = GUIWindow(UIEnum.GUI_DEATH).Width
            Height = GUIWindow(UIEnum.GUI_DEATH).Height

            X = GetUIPos(UIEnum.GUI_DEATH).x
            Y = GetUIPos(UIEnum.GUI_DEATH).y

            ' For zoom-scaled windows the stored position is divided by ScreenZoom, e.g. X=400
            ' with zoom 2 is drawn at 200.
            If GUIWindow(UIEnum.GUI_DEATH).Zoom Then
                X = X / ScreenZoom
                Y = Y / ScreenZoom
            End If

            'Render box
            RenderTexture(Tex_UI(76).graphic.texture, X, Y, 0, 0, Width, Height, Width, Height, dfColor, GameWindow)

            ' Draw respawn timer
            If TimeToRespawn > 0 Then
                ' Text 110 receives the remaining respawn count as its only argument; at zero or
                ' below, text 112 is shown instead.
                text = GetText(110, {CStr(TimeToRespawn)})
            Else
                text = GetText(112)
            End If
            DrawFonte(text, dfColor, AlignCenter(text, X + 136, 2), Y + 10, Nothing, GameWindow, 0, 2)

            DrawFonte(GetText(111), dfColor, X + 110, Y + 40, Nothing, GameWindow, 0, 5, 15, 120)

            DrawButtonByWindow(UIEnum.GUI_DEATH)

        Catch ex As Exception
            Call GetExceptionInfo(ex)
        End Try
        ' Sits outside the Try, so the view is switched back on the normal path and also after a
        ' caught exception.
        SetGameView(False, GetScreenView(UIEnum.GUI_DEATH))
    End Sub

#End Region

#Region "Projectil"
    ''' <summary>
    ''' Returns the leading non-empty arguments up to the first empty one, e.g. StrArray(5, "x",
    ''' "y") gives {"x","y"} and Bound is ignored; if A is empty the result is an array of Bound+1
    ''' unset elements.
    ''' </summary>
    Public Function StrArray(ByVal Bound As Integer, Optional ByVal A As String = "", Optional ByVal B As String = "", Optional ByVal C As String = "", Optional ByVal D As String = "") As String()

        Dim V(Bound) As String
        If A <> "" And B = "" Then V = {A}
        If A <> "" And B <> "" And C = "" Then V = {A, B}
        If A <> "" And B <> "" And C <> "" And D = "" Then V = {A, B, C}
        If A <> "" And B <> "" And C <> "" And D <> "" Then V = {A, B, C, D}
        StrArray = V

    End Function

    ''' <summary>
    ''' Advances the projectile by at most one tile per call, then draws it or clears it.
    ''' </summary>
    Public Sub DrawNPCProjectil(ByVal MapNPCNum As Integer, ByVal NPCProjectil As Integer)


        ' NotValid with a limit of 50 screens MapNPCNum before MapNpc is indexed.
        If NotValid(MapNPCNum, 50) Then Exit Sub

        With MapNpc(MapNPCNum).ProjecTil(NPCProjectil)

            Dim ProjectilNum As Long, X As Integer, Y As Integer, rotate As Long, Target As Integer, count As Long


            ProjectilNum = MapNpc(MapNPCNum).ProjecTil(NPCProjectil).num
            Dim Players = GetPlayerList()
            'Move the Projectil
            If MapNPCNum < 1 Or NPCProjectil < 1 Or NPCProjectil > 255 Then Exit Sub

            ' Movement is time-gated: once the tick counter passes TravelTime, the projectile
            ' steps one tile and TravelTime is moved Speed ticks ahead, so Speed is the delay per
            ' tile.
            If GetTickCount() > MapNpc(MapNPCNum).ProjecTil(NPCProjectil).TravelTime Then

                Select Case MapNpc(MapNPCNum).ProjecTil(NPCProjectil).Direction

                    Case DirectionType.UP
                        .Y = .Y - 1

                        ' The range test is an exact match, so the projectile is cleared on its
                        ' Range+1-th step, e.g. stateY 10 and Range 3 moving up: Y goes 9, 8, 7
                        ' and is cleared at 6.
                        If .Y = (.stateY - Projectil(ProjectilNum).Range - 1) Then
                            Call ClearNPCProjectil(MapNPCNum, NPCProjectil)
                            Exit Sub
                        End If

                    Case DirectionType.DOWN
                        .Y = .Y + 1

                        If .Y = (.stateY + Projectil(ProjectilNum).Range + 1) Then
                            Call ClearNPCProjectil(MapNPCNum, NPCProjectil)
                            Exit Sub
                        End If

                    Case DirectionType.RIGHT
                        .X = .X + 1

                        If .X = (.stateX + Projectil(ProjectilNum).Range + 1) Then
                            Call ClearNPCProjectil(MapNPCNum, NPCProjectil)
                            Exit Sub
                        End If

                    Case DirectionType.LEFT
                        .X = .X - 1

                        If .X = (.stateX - Projectil(ProjectilNum).Range - 1) Then
                            Call ClearNPCProjectil(MapNPCNum, NPCProjectil)
                            Exit Sub
                        End If

                End Select

                .TravelTime = GetTickCount() + Projectil(ProjectilNum).Speed
            End If

            ' Set the X & Y
            X = MapNpc(MapNPCNum).ProjecTil(NPCProjectil).X
            Y = MapNpc(MapNPCNum).ProjecTil(NPCProjectil).Y

            'If given a weird Projectil number, clear it and don't bother trying to draw
            Dim pic = Projectil(ProjectilNum).Pic
            ' An out-of-range picture index means nothing can be drawn, so the projectile is
            ' cleared instead.
            If NotValid(pic, GraphicFiles(MyTexture.Projectil).Max) Then
                GoTo clean
            Else
                ' Leaving the map or entering a Block or clothing tile ends the projectile.
                If Not IsValidMapPoint(X, Y) OrElse (Map.Tile(X, Y).Type = TileType.Block Or Map.Tile(X, Y).Type = TileType.clothing) Then
                    GoTo clean
                End If

                ' Reaching the tile of any living player from GetPlayerList also ends it; this
                ' routine only removes it and applies no effect.
                If Players.Count > 0 Then
                    For count = 1 To Players.Count
                        Target = Players(count - 1)
                        If X = modDataBase.GetPlayerX(Target) And Y = modDataBase.GetPlayerY(Target) And Player(Target).IsAlive Then
                            GoTo clean
                        End If
                    Next
                End If

                'Set the rotation varible to 0 in case this isn't a rotational Projectil
                rotate = 0
                ' Each direction pairs a rotation angle with a one-tile shift of the draw
                ' position; only the local X/Y change, not the stored projectile position.
                Select Case MapNpc(MapNPCNum).ProjecTil(NPCProjectil).Direction
                    Case DirectionType.UP
                        X = X + 1
                        Y = Y + 1
                        rotate = 180
                    Case DirectionType.DOWN
                        X = X
                        Y = Y
                        rotate = 0
                    Case DirectionType.RIGHT
                        X = X
                        Y = Y + 1
                        rotate = -90
                    Case DirectionType.LEFT
                        X = X + 1
                        Y = Y
                        rotate = 90

                End Select

                ' Textures wider than 32 px are treated as strips of 32x32 frames chosen by time
                ' since timer: 0-99 → frame at x 0, 100-249 → x 32, 250-349 → x 64, 350-449 → x 32
                ' again. For example, ttimer 300 draws from x 64. All frames are drawn 15 px above
                ' the tile.
                If Tex_Projectil(pic).Size.X > 32 Then

                    Dim ttimer As Long = GetTickCount() - MapNpc(MapNPCNum).ProjecTil(NPCProjectil).timer


                    If ttimer < 100 Then
                        RenderTexture(Tex_Projectil(pic), ConvertMapX(X * 32), ConvertMapY(Y * 32) - 15, 0, 0, 32, 32, 32, 32, dfColor, GameWindow, rotate)
                    End If
                    If ttimer < 250 And ttimer >= 100 Then
                        RenderTexture(Tex_Projectil(pic), ConvertMapX(X * 32), ConvertMapY(Y * 32) - 15, 32, 0, 32, 32, 32, 32, dfColor, GameWindow, rotate)
                    End If
                    If ttimer < 350 And ttimer >= 250 Then
                        RenderTexture(Tex_Projectil(pic), ConvertMapX(X * 32), ConvertMapY(Y * 32) - 15, 64, 0, 32, 32, 32, 32, dfColor, GameWindow, rotate)
                    End If
                    If ttimer < 450 And ttimer >= 350 Then
                        RenderTexture(Tex_Projectil(pic), ConvertMapX(X * 32), ConvertMapY(Y * 32) - 15, 32, 0, 32, 32, 32, 32, dfColor, GameWindow, rotate)
                    End If

                    ' At 450 or more, nothing is drawn on this call and timer is reset to the
                    ' current tick, so the cycle restarts at frame 0.
                    If ttimer >= 450 Then
                        MapNpc(MapNPCNum).ProjecTil(NPCProjectil).timer = 0
                        MapNpc(MapNPCNum).ProjecTil(NPCProjectil).timer = GetTickCount()
                    End If

                Else

                    'Draw Projectil
                    RenderTexture(Tex_Projectil(pic), ConvertMapX(X * 32), ConvertMapY(Y * 32) - 15, 0, 0, 32, 32, 32, 32, dfColor, GameWindow, rotate)
                End If
            End If
        End With

        ' Keeps the normal path from falling into the clean label, which is reached only by GoTo.
        Exit Sub

clean:
        Call ClearNPCProjectil(MapNPCNum, NPCProjectil)

    End Sub

#End Region
    ''' <summary>
    ''' Copies the window into a texture and saves it to the first unused numbered file under the
    ''' app's screenshots folder, trying indexes 0 to 999. For example, if 0 and 1 exist, file 2 is
    ''' written; if all 1000 exist, nothing is saved.
    ''' </summary>
    Public Sub TakeScreenshot()
        Try
            Using image As New Texture(GameWindow.Size.X, GameWindow.Size.Y)
            image.Update(GameWindow)

            ' Under a running Steam client with the EditorMinimap hotkey on F12, it returns
            ' without saving; the Using block still disposes the captured texture.
            If IsSteam And SteamAPI.IsSteamRunning = True Then
                If PlayerHotkeys(UIHotkey.EditorMinimap).KeyCode = Keys.F12 Then Exit Sub
            End If
            Dim path1 As String = String.Format("{0}\screenshots\DarkStory", GetAppPath)

            Dim i As Integer
            While i < 1000
                If Not FileExist((path1 & i & Options.ScreenShotFormat)) Then
                    Using img As SFML.Graphics.Image = image.CopyToImage
                        ' Announces the chosen index with message 622 before the file is written.
                        AddText(GetText(622, {CStr(i)}), getColor.Yellow)
                        img.SaveToFile(path1 & i & Options.ScreenShotFormat)
                        img.Dispose()
                    End Using
                    Exit While
                End If
                i += 1
            End While
            End Using
            Exit Sub

        Catch ex As Exception
            Call GetExceptionInfo(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Draws the GUI_TOPO window background with the fixed label "Mole" at offset (23,45).
    ''' </summary>
    Public Sub drawTopoID()
        Dim w = GUIWindow(UIEnum.GUI_TOPO).Width
        Dim h = GUIWindow(UIEnum.GUI_TOPO).Height
        Dim x As Integer = getScreenPositionX(UIEnum.GUI_TOPO)
        Dim y As Integer = getScreenPositionY(UIEnum.GUI_TOPO)

        RenderTexture(Tex_UI(GUIWindow(UIEnum.GUI_TOPO).pic).graphic.texture, x, y, 0, 0, w, h, w, h, dfColor, GameWindow)

        DrawFonte("Mole", dfColor, x + 23, y + 45, Nothing, GameWindow)
    End Sub

    ''' <summary>
    ''' Skipped for clone servers, when the local player isn't playing, or when the cooldown UI
    ''' option is off. Icons are spaced 16 px apart from X-32, and top counts entries, so an entry
    ''' skipped for being full still uses a slot. Fill height works out to elapsed seconds / CDTime
    ''' * 32, e.g. CDTime 4 with 1 s elapsed gives 8 px of the white overlay on the red base; past
    ''' 32 the entry is skipped.
    ''' </summary>
    Public Sub DrawPlayerCooldown()
        Try
            If ServerOption.Clone = True Then Exit Sub
            If IsPlaying(MyIndex) = False Then Exit Sub
            If Not Options.UI.Cooldown Then Exit Sub

            Dim X As Integer, Y As Integer, top As Integer, temp As String, i As Integer, skillIcon As Integer
            Dim maxWidth As Integer, CDTime As Long, CDTimer As Long, vis As Integer
            Dim Target As Integer
            ' Demo mode only: the loop picks whichever of players 1 and 2 isn't MyIndex, and its
            ' PlayerTwo cooldowns are drawn 112 px above that player.
            If ServerOption.Demo = True And Player(2).GetLevel > 0 Then
                For i = 1 To 2 Step 1
                    If i <> MyIndex Then
                        Target = i
                        Exit For
                    End If
                Next

                X = modDataBase.GetPlayerX(Target) * 32 + Player(Target).GetOffset.x
                Y = modDataBase.GetPlayerY(Target) * 32 + Player(Target).GetOffset.y - 96 - 16

                For i = 1 To 42
                    If PlayerTwo(i).CDTime > 0 And PlayerTwo(i).CDTimer > 0 Then
                        top = top + 1
                        CDTime = PlayerTwo(i).CDTime
                        CDTimer = PlayerTwo(i).CDTimer
                        If CDTime > 0 Then

                            maxWidth = (((((GetTickCount() / 1000) - (CDTimer / 1000))) / (32)) / (CDTime / 32)) * 32
                            If maxWidth > 32 Then Continue For
                            skillIcon = GetSpellIcon(PlayerTwo(i).Icon)
                            vis = 255

                            RenderTexture(Tex_SpellIcon(skillIcon), ConvertMapX(X) - 32 + (top * 16), ConvertMapY(Y) + 16, 0, 0, 32, 32, 32, 32, ColorRGBA(255, 0, 0, vis))
                            RenderTexture(Tex_SpellIcon(skillIcon), ConvertMapX(X) - 32 + (top * 16), ConvertMapY(Y) + 16, 0, 0, 32, 0 + maxWidth, 32, 0 + maxWidth, ColorRGBA(255, 255, 255, vis))
                        End If
                    End If
                Next
            End If
            top = 0

            X = modDataBase.GetPlayerX(MyIndex) * 32 + Player(MyIndex).graphics.offset.x
            Y = modDataBase.GetPlayerY(MyIndex) * 32 + Player(MyIndex).graphics.offset.y - 96 - 16

            For i = 1 To 42
                If PlayerSpells(i).Spell > 0 Then
                    If SpellCD(i).CDTimer > 0 Then

                        top = top + 1
                        ' Projectile spells use weapon speed plus Ping in ms as the cooldown.
                        ' CDTime is a Long, so 600+100 ms becomes 1 while cdSeconds keeps 0.7 for
                        ' the text. The +9 added to maxWidth drops the entry once the real fill
                        ' passes 23 px.
                        If Spell(PlayerSpells(i).Spell).Type = SpellType.AddProjectil Then
                            Dim cdSeconds As Single = ((Item(Player(MyIndex).GetEquipmentId(Equipment.Weapon)).Speed) + (Ping)) / 1000
                            CDTime = ((Item(Player(MyIndex).GetEquipmentId(Equipment.Weapon)).Speed) + (Ping)) / 1000
                            CDTimer = SpellCD(i).CDTimer
                            temp = Format(cdSeconds - ((GetTickCount() - SpellCD(i).CDTimer) / 1000), "##,##0.0")
                        Else
                            CDTime = SpellCD(i).SpellTime
                            CDTimer = SpellCD(i).CDTimer
                            ' Shows whole seconds left, with one decimal under 2: CDTime 10 with
                            ' 8.6 s elapsed shows 2, with 9.1 s shows 0.9.
                            temp = Spell(PlayerSpells(i).Spell).CDTime - Int((GetTickCount() - SpellCD(i).CDTimer) / 1000)
                            If temp < 2 Then
                                temp = Format(Spell(PlayerSpells(i).Spell).CDTime - ((GetTickCount() - SpellCD(i).CDTimer) / 1000), "##,##0.0")
                            End If
                        End If

                        If CDTime > 0 Then
                            maxWidth = (((((GetTickCount() / 1000) - (CDTimer / 1000))) / (32)) / (CDTime / 32)) * 32
                            If Spell(PlayerSpells(i).Spell).Type = SpellType.AddProjectil Then
                                maxWidth = maxWidth + 9
                            End If
                            If maxWidth > 32 Then Continue For
                            skillIcon = GetSpellIcon(SpellCD(i).Icon)
                            Dim ii As Integer, aa As Integer
                            ' For buff spells the alpha switches between 200 and 255 with
                            ' menuShowLine while the matching buff's Timer is 5 or less; with no
                            ' matching buff it stays 255.
                            If Spell(PlayerSpells(i).Spell).Type = SpellType.AddBuff Then
                                For ii = 1 To 15
                                    If PlayerBuffs(ii).spellId = PlayerSpells(i).Spell Then
                                        If PlayerBuffs(ii).Timer > 5 Then
                                            aa = 255
                                        Else
                                            aa = IIf(menuShowLine = "l", 200, 255)
                                        End If
                                        Exit For
                                    End If
                                    aa = 255
                                Next
                            Else
                                aa = 255
                            End If

                            RenderTexture(Tex_SpellIcon(skillIcon), ConvertMapX(X) - 32 + (top * 16), ConvertMapY(Y) + 16, 0, 0, 32, 32, 32, 32, ColorRGBA(255, 0, 0, aa))
                            RenderTexture(Tex_SpellIcon(skillIcon), ConvertMapX(X) - 32 + (top * 16), ConvertMapY(Y) + 16, 0, 0, 32, 0 + maxWidth, 32, 0 + maxWidth, ColorRGBA(255, 255, 255, aa))
                            ' The remaining time is centred under the icon, 16 px below its top.
                            DrawFonte(temp, dfColor, ConvertMapX(X) - 32 + (top * 16) + AlignCenter(temp, 19, 8), ConvertMapY(Y) + 16 + 16, Nothing, GameWindow, 0, 8)
                        End If
                    End If
                End If
            Next
        Catch ex As StackOverflowException
        Catch ex As NullReferenceException
        Catch ex As OverflowException
        End Try
    End Sub

    ''' <summary>
    ''' Draws only while tracking is active: TrackPoint above 0, or Track 3 with TrackPoint 0.
    ''' </summary>
    Public Sub DrawTrack(barSize As Integer)
        Dim a As Integer
        Dim b As Integer
        Dim map_number As Boolean = False

        If TrackPoint > 0 Or (Track = 3 And TrackPoint = 0) Then

            Dim x As Integer = modDataBase.GetPlayerScreenX(MyIndex, Tex_Player(Player(MyIndex).GetSprite).body)
            Dim y As Integer = modDataBase.GetPlayerScreenY(MyIndex, Tex_Player(Player(MyIndex).GetSprite).body) + 20
            ' For directions other than 3, an empty chatShowLine shifts the arrow 2 px along the
            ' axis it points on.
            If Not (TrackPoint = 3) Then
                Select Case GetBasicDirection(TrackPoint)
                    Case DirectionType.UP, DirectionType.DOWN
                        If chatShowLine = vbNullString Then b = 2 Else b = 0
                    Case DirectionType.LEFT, DirectionType.RIGHT
                        If chatShowLine = vbNullString Then a = 2 Else a = 0
                End Select
            End If

            ' The direction also selects the texture column, e.g. direc 2 reads the frame at x 64.
            Dim direc As Integer = GetBasicDirection(TrackPoint)

            If ShowTrack Then
                'Render box
                RenderTexture(Tex_UI(138).graphic.texture,
                                ConvertMapX(x + (15 + a)),
                                ConvertMapY(y + (52 + b)),
                                0 + (32 * direc), 0, 32, 32, 32, 32, dfColor)
            End If
        End If
    End Sub

End Module
