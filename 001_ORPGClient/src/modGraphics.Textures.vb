' Builds the night lighting overlay and loads and draws textures for the client. DrawTexNight
' clears the NightGfx render texture to a dark tint whose alpha depends on the map's day/night
' mode. It then walks the tiles around the view, multiplies light sprites for players,
' projectiles, map light tiles and NPCs into that overlay, and draws NightSprite over the game
' window. The loaders read .DSO files under the graphics folder and turn their contents into
' System.Drawing images. They re-encode those images as PNG in memory, build SFML textures from
' that stream and store them in the module's texture tables. TryLoadTiles only records which
' tileset files exist, while LoadAllTiles and LoadTile fill Tex_Tileset, and the icon helpers map
' item data to source offsets for RenderTexture.
Option Explicit On

Imports System.Drawing.Imaging
Imports System.IO
Imports SFML.Graphics
Imports SFML.System

Partial Module modGraphics


    ''' <summary>
    ''' Draws one frame of the darkness overlay. mapPlayerList holds the player indices to test, and
    ''' each is checked per tile so a light is placed only on the tile where that player stands.
    ''' Errors are reported through GetExceptionInfo rather than thrown.
    ''' </summary>
    Public Sub DrawTexNight(ByVal mapPlayerList As List(Of Integer))

        ' Clone mode and map loading both skip the overlay entirely, so nothing is cleared or
        ' drawn.
        If ServerOption.Clone Then Exit Sub
        If GettingMap Then Exit Sub

        Dim CurrentTexture As Integer
        Dim x As Integer
        Dim y As Integer
        Dim tmpPlayer As Integer
        Dim i As Integer
        Dim tmpDarkness As Integer
        Dim NoLight As Boolean
        Dim tmpX As Double
        Dim tmpY As Double
        Dim LightRadius As Integer
        Dim tmpInt As UInt16
        Dim dLight As Double
        Dim dBlink As Double
        Dim RadOffsetX As Double
        Dim RadOffsetY As Double
        ' [EndIf] is only a True constant; it serves as the "Case True" branch of the DayTime
        ' Select below.
        Dim [EndIf] As Boolean = True
        ' When this Moral flag is set, a player with a running hide timer keeps a visible light
        ' only for staff viewers and fellow party members (see the party check below).
        Dim BlinkLight As Boolean = Moral(Map.Moral).booL(1)
        Dim playerPolyAllowed As Boolean

        Try
            ' CurrentNightAlpha is numeric, so comparing it with Nothing tests for zero; a zero
            ' value is seeded from the map's NightAlpha before it is used as a cap.
            If CurrentNightAlpha = Nothing Then CurrentNightAlpha = Map.NightAlpha

            ' DayNight 2 means no darkness for this map, unless the local player is blind; then
            ' the code continues into the day-cycle branch and blindness forces alpha 255.
            If Map.DayNight = 2 And CPlayer.buffs.blindness = False Then Exit Sub

            ' Mode 1 keeps a fixed alpha and other modes follow the day cycle. For example, at
            ' night with NightAmount 200 and CurrentNightAlpha 150, the darkness is capped at 150.
            ' During the day NightAmount is used directly, and a value of 0 or less skips the
            ' overlay. Blindness overrides every case with 255.
            If Map.DayNight = 1 Then
                tmpDarkness = CInt(CurrentNightAlpha)
                If CPlayer.buffs.blindness = True Then tmpDarkness = 255
            Else
                Select Case DayTime
                    Case False
                        tmpDarkness = CInt(NightAmount)
                        If tmpDarkness >= CurrentNightAlpha Then tmpDarkness = CInt(CurrentNightAlpha)
                        If CPlayer.buffs.blindness = True Then tmpDarkness = 255

                    Case [EndIf]
                        tmpDarkness = CInt(NightAmount)
                        If CPlayer.buffs.blindness = True Then tmpDarkness = 255
                        If tmpDarkness <= 0 Then Exit Sub
                End Select
            End If

            'reset cash
            NightGfx.Clear(ColorRGBA(0, 0, 25, tmpDarkness))

            ' The overlay has been cleared to a dark blue with the chosen alpha, and lights are
            ' now multiplied into it. The loop runs two tiles beyond the left, right and top edges
            ' of the view and three below, so lights centered just off screen still spill into
            ' view.
            For x = TileView.left - 2 To TileView.right + 2
                For y = TileView.top - 2 To TileView.bottom + 3
                    If IsValidMapPoint(x, y) Then
                        i = i + 1
                        If i < 0 Then

                            'weather
                            If MapAnimation(Player(MyIndex).GetMap).WeatherType > 0 Then
                                If WeatherParticle(i).InUse And WeatherParticle(i).alpha >= 125 Then
                                    dLight = 0.3
                                    Dim WS = New Sprite(Tex_UI(156).graphic.texture)
                                    WS.TextureRect = New IntRect(0, 0, CInt(Tex_UI(156).graphic.texture.Size.X), CInt(Tex_UI(156).graphic.texture.Size.Y))
                                    WS.Scale = New Vector2f(CSng((WeatherParticle(i).size + 5) / Tex_UI(156).graphic.texture.Size.X), CSng((WeatherParticle(i).size + 5) / Tex_UI(156).graphic.texture.Size.Y))
                                    WS.Position = New Vector2f(CSng(ConvertMapX(WeatherParticle(i).X) - 0.5), CSng(ConvertMapY(WeatherParticle(i).Y) - 0.5))
                                    WS.Rotation = CSng(WeatherParticle(i).rotation)
                                    NightGfx.Draw(WS, New RenderStates(BlendMode.Multiply))

                                End If
                            End If

                        End If

                        'light
                        If IsValidMapPoint(x, y) Then
                            ' Player lights use texture 157 for sizes and offsets. An
                            ' ArgumentOutOfRangeException from the list lookup is swallowed, which
                            ' drops only the remaining player lights for this tile.
                            Try
                                CurrentTexture = 157
                                If mapPlayerList.Count > 0 Then
                                    For p As Integer = 1 To mapPlayerList.Count
                                        tmpPlayer = mapPlayerList.Item(p - 1)
                                        If CanDrawPlayer(CUShort(tmpPlayer)) Then

                                            'projectile
                                            If Not IsNothing(Player(tmpPlayer).ProjecTil) Then
                                                ' Each player has projectile slots 1 to 5. A slot
                                                ' whose projectile type is marked Light, and which
                                                ' sits on the current tile, gets the unscaled glow
                                                ' texture 158. It is placed 12 pixels right of and 5
                                                ' pixels above the tile origin, less a quarter of
                                                ' the CurrentTexture size.
                                                For k As Integer = 1 To 5
                                                    Try
                                                        If IsNothing(Player(tmpPlayer).ProjecTil(k)) Then Continue For
                                                        With Player(tmpPlayer).ProjecTil(k)
                                                            If Projectil(Player(tmpPlayer).ProjecTil(k).Num).Light Then
                                                                If .X = x And .Y = y Then
                                                                    tmpX = ConvertMapX(x * 32) + 12 - (Tex_UI(CurrentTexture).graphic.texture.Size.X / 4)
                                                                    tmpY = ConvertMapY(y * 32) - 5 - (Tex_UI(CurrentTexture).graphic.texture.Size.Y / 4)
                                                                    Dim SF = New Sprite(Tex_UI(158).graphic.texture) With {
                                                                        .Position = New Vector2f(CSng(tmpX), CSng(tmpY))
                                                                    }
                                                                    NightGfx.Draw(SF, New RenderStates(BlendMode.Multiply))
                                                                End If
                                                            End If
                                                        End With
                                                    Catch ex As NullReferenceException
                                                    End Try
                                                Next
                                            End If


                                            ' playerPolyAllowed is recomputed for each player and
                                            ' ends True only if that player's light may be shown.
                                            ' While the local player is blind, only their own
                                            ' light is kept, unless the Demo option is on.
                                            playerPolyAllowed = False

                                            If CPlayer.buffs.blindness Then
                                                If (tmpPlayer = MyIndex) Or ServerOption.Demo Then playerPolyAllowed = True
                                            Else
                                                playerPolyAllowed = True
                                            End If

                                            If playerPolyAllowed Then
                                                ' Outside Demo, a polymorphed player keeps a light
                                                ' only while CurX/CurY equal their position or they
                                                ' are the current target with MyTargetType 1.
                                                If Player(tmpPlayer).GetPolymorph() > 0 And ServerOption.Demo = False Then
                                                    playerPolyAllowed = (CurX = GetPlayerX(CUShort(tmpPlayer)) And CurY = GetPlayerY(CUShort(tmpPlayer))) OrElse (MyTargetType = 1 And MyTarget = tmpPlayer)
                                                Else
                                                    playerPolyAllowed = True
                                                End If
                                                If playerPolyAllowed Then
                                                    ' With the Moral flag set and a hide timer running,
                                                    ' another player's light is hidden from viewers with
                                                    ' access 0. When a party exists, the light is kept
                                                    ' only if that player is found in its member list.
                                                    If BlinkLight And Player(tmpPlayer).timer.hide > 0 Then
                                                        If tmpPlayer <> MyIndex And GetPlayerAccess(MyIndex) = 0 Then
                                                            If Party.Leader > 0 Then

                                                                For i = 1 To Party.MemberCount
                                                                    If Party.Member(i).index = tmpPlayer Then Exit For
                                                                    If i = Party.MemberCount Then playerPolyAllowed = False
                                                                Next
                                                            Else
                                                                playerPolyAllowed = False
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If

                                            If playerPolyAllowed Then
                                                If x = GetPlayerX(CUShort(tmpPlayer)) And y = GetPlayerY(CUShort(tmpPlayer)) Then
                                                    ' Player light scale grows with luminiscence: 0.5
                                                    ' plus one hundredth per point, so luminiscence 20
                                                    ' gives 0.7.
                                                    dLight = 0.5 + (GetPlayerLuminiscence(tmpPlayer) * 0.01)

                                                    If Not IsNothing(Player(tmpPlayer).Graphics.offset) Then
                                                        ' The sprite is shifted left and up by half its
                                                        ' scaled size, so it centers on the point 16 right
                                                        ' and 2 down of the tile, plus the player's movement
                                                        ' offset. A 256-pixel texture at scale 0.7 is moved
                                                        ' back by 128*0.7 = 89.6 pixels.
                                                        tmpX = (ConvertMapX(x * 32) + (Player(tmpPlayer).Graphics.offset.x) + 16 - (Tex_UI(CurrentTexture).graphic.texture.Size.X / 2) * dLight)
                                                        tmpY = (ConvertMapY(y * 32) + (Player(tmpPlayer).Graphics.offset.y) + 2 - (Tex_UI(CurrentTexture).graphic.texture.Size.Y / 2) * dLight)
                                                    End If

                                                    ' Size times dLight divided by Size reduces to
                                                    ' dLight, so the scale is uniform on both axes.
                                                    RadOffsetX = (Tex_UI(CurrentTexture).graphic.texture.Size.X * dLight / Tex_UI(CurrentTexture).graphic.texture.Size.X)
                                                    RadOffsetY = (Tex_UI(CurrentTexture).graphic.texture.Size.Y * dLight / Tex_UI(CurrentTexture).graphic.texture.Size.Y)
                                                    Dim SF = New Sprite(Tex_UI(CurrentTexture).graphic.texture) With {
                                                    .Position = New Vector2f(CSng(tmpX), CSng(tmpY)),
                                                    .Scale = New Vector2f(CSng(RadOffsetX), CSng(RadOffsetY))
                                            }
                                                    NightGfx.Draw(SF, New RenderStates(BlendMode.Multiply))

                                                End If
                                            End If


                                        End If
                                    Next
                                End If
                            Catch ex As ArgumentOutOfRangeException
                            End Try


                            'Map Lights
                            If x <= Map.MaxX And y <= Map.MaxY Then
                                ' Map.Tile lookups outside the array raise
                                ' IndexOutOfRangeException, which is swallowed so that tile only
                                ' loses its map light.
                                Try
                                    If IsNothing(Map.Tile) = False Then
                                        ' GetMapLightVal gives a Light table index: 0 means no
                                        ' light, 1 to 35 select an entry, and larger values draw
                                        ' nothing.
                                        tmpInt = GetMapLightVal(CShort(x), CShort(y))
                                        If tmpInt > 0 Then
                                            If tmpInt <= 35 Then 'if 36, nothing to draw
                                                CurrentTexture = 156
                                                LightRadius = CInt(tmpInt)

                                                ' With LightRadiant on, the entry's BlinkRatio is
                                                ' added to the scale; otherwise the size comes from
                                                ' Ratio alone.
                                                If LightRadiant Then
                                                    dBlink = Light(LightRadius).BlinkRatio
                                                Else
                                                    dBlink = 0
                                                End If

                                                ' Scale is Ratio percent times 1.45, plus the blink
                                                ' term. Ratio 50 with no blink gives 0.725, so a
                                                ' 256-pixel texture 156 is drawn about 186 pixels
                                                ' wide, centered on the tile center (16,16) through
                                                ' the half-size shift.
                                                dLight = (Light(LightRadius).Ratio / 100 * 1.45) + dBlink
                                                tmpX = (ConvertMapX(x * 32) + 16 - (Tex_UI(CurrentTexture).graphic.texture.Size.X / 2) * dLight)
                                                tmpY = (ConvertMapY(y * 32) + 16 - (Tex_UI(CurrentTexture).graphic.texture.Size.Y / 2) * dLight)

                                                ' A non-empty Data4 string on the tile is parsed as
                                                ' an explicit x/y offset and used instead of the
                                                ' table offset. Only tiles typed Light fall back to
                                                ' the Light entry's OffSet.
                                                If Not String.IsNullOrEmpty(Map.Tile(x, y).Data4) Then
                                                    If Map.Tile(x, y).Data4.Length > 0 Then
                                                        With StringToVectorXY(Map.Tile(x, y).Data4)
                                                            tmpX += .x
                                                            tmpY += .y
                                                        End With
                                                    End If
                                                Else
                                                    If Map.Tile(x, y).Data1 = TileType.Light Then
                                                        tmpX += Light(LightRadius).OffSet.x
                                                        tmpY += Light(LightRadius).OffSet.y
                                                    End If
                                                End If

                                                ' Using disposes only the sprite after the draw; the
                                                ' texture stays in Tex_UI.
                                                Using SF As New Sprite(Tex_UI(CurrentTexture).graphic.texture)
                                                    SF.TextureRect = New IntRect(0, 0, CInt(Tex_UI(CurrentTexture).graphic.texture.Size.X), CInt(Tex_UI(CurrentTexture).graphic.texture.Size.Y))
                                                    SF.Scale = New Vector2f(CSng(Tex_UI(CurrentTexture).graphic.texture.Size.X * dLight / Tex_UI(CurrentTexture).graphic.texture.Size.X), CSng(Tex_UI(CurrentTexture).graphic.texture.Size.Y * dLight / Tex_UI(CurrentTexture).graphic.texture.Size.Y))
                                                    SF.Position = New Vector2f(CSng(tmpX), CSng(tmpY))
                                                    NightGfx.Draw(SF, New RenderStates(BlendMode.Multiply))
                                                End Using
                                            End If
                                        End If
                                    End If
                                Catch ex As IndexOutOfRangeException
                                End Try
                            End If


                            'npc
                            For mapNpcNum = 1 To MapNpc_HighIndex
                                ' Each NPC gets its own Try, so a NullReferenceException from
                                ' missing NPC data skips just that NPC.
                                Try
                                    NoLight = False
                                    With MapNpc(mapNpcNum)
                                        If .Num > 0 Then
                                            If Not IsNothing(MapNpc(mapNpcNum).Pos) Then

                                                If .Num > 0 AndAlso .Pos.X = x AndAlso .Pos.y = y Then

                                                    ' An NPC gets a light only if CanDrawNpc allows it
                                                    ' and its Npc definition has a nonzero Light index.
                                                    ' That index selects a Light entry exactly as for
                                                    ' map lights.
                                                    If CanDrawNpc(.Num) = False Then NoLight = True
                                                    If Npc(.Num).Light = Nothing Then NoLight = True

                                                    If NoLight = False Then

                                                        CurrentTexture = 156
                                                        LightRadius = Npc(.Num).Light

                                                        If LightRadiant Then
                                                            dBlink = Light(LightRadius).BlinkRatio
                                                        Else
                                                            dBlink = 0
                                                        End If

                                                        dLight = (Light(LightRadius).Ratio / 100 * 1.45) + dBlink
                                                        ' Unlike map lights, the NPC's XOffset and YOffset
                                                        ' are added so the light follows its movement
                                                        ' between tiles, and the Light entry's OffSet always
                                                        ' applies.
                                                        tmpX = (ConvertMapX(x * 32) + .XOffset + 16 - (Tex_UI(CurrentTexture).graphic.texture.Size.X / 2) * dLight)
                                                        tmpY = (ConvertMapY(y * 32) + .YOffset + 16 - (Tex_UI(CurrentTexture).graphic.texture.Size.Y / 2) * dLight)
                                                        tmpX += Light(LightRadius).OffSet.x
                                                        tmpY += Light(LightRadius).OffSet.y
                                                        Using SF As New Sprite(Tex_UI(CurrentTexture).graphic.texture)
                                                            SF.TextureRect = New IntRect(0, 0, CInt(Tex_UI(CurrentTexture).graphic.texture.Size.X), CInt(Tex_UI(CurrentTexture).graphic.texture.Size.Y))
                                                            SF.Scale = New Vector2f(CSng(Tex_UI(CurrentTexture).graphic.texture.Size.X * dLight / Tex_UI(CurrentTexture).graphic.texture.Size.X), CSng(Tex_UI(CurrentTexture).graphic.texture.Size.Y * dLight / Tex_UI(CurrentTexture).graphic.texture.Size.Y))
                                                            SF.Position = New Vector2f(CSng(tmpX), CSng(tmpY))
                                                            NightGfx.Draw(SF, New RenderStates(BlendMode.Multiply))
                                                        End Using

                                                    End If

                                                End If

                                                ' NPC projectile slots 1 to 5 are scanned even when
                                                ' the NPC itself has no light, and slots whose
                                                ' number fails NotValid against 100 are skipped.
                                                ' Light-marked projectiles on this tile get glow
                                                ' texture 158, as for players.
                                                For k = 1 To 5
                                                    Try
                                                        If .Num > 0 Then
                                                            If IsNothing(.ProjecTil) Then Continue For
                                                            If NotValid(CInt(.ProjecTil(k).num), 100) Then Continue For
                                                            With .ProjecTil(k)
                                                                If Projectil(.num).Light And .X = x And y = .Y Then
                                                                    tmpX = ConvertMapX(x * 32) + 12 - (Tex_UI(CurrentTexture).graphic.texture.Size.X / 4)
                                                                    tmpY = ConvertMapY(y * 32) - 5 - (Tex_UI(CurrentTexture).graphic.texture.Size.Y / 4)
                                                                    Dim SF = New Sprite(Tex_UI(158).graphic.texture) With {
                                                                        .Position = New Vector2f(CSng(tmpX), CSng(tmpY))
                                                                    }
                                                                    NightGfx.Draw(SF, New RenderStates(BlendMode.Multiply))
                                                                End If
                                                            End With
                                                        End If
                                                    Catch ex As NullReferenceException
                                                    End Try
                                                Next

                                            End If
                                        End If
                                    End With
                                Catch ex As NullReferenceException

                                End Try
                            Next

                        End If

                    End If

                Next
            Next

            ' Display must run after all the light draws and before NightSprite is drawn, so the
            ' render texture's contents are up to date.
            NightGfx.Display()
            GameWindow.Draw(NightSprite)
        Catch ex As Exception
            ' Any other exception is logged and the remaining overlay steps for this frame are
            ' skipped.
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub


    ''' <summary>
    ''' Records which tileset files exist for a tile pair. tileTexture.x names the first set and
    ''' tileTexture.y a second set flagged IsSuperior, each with a base file as layer 0 and a _b
    ''' file as layer 1. No texture is loaded here.
    ''' </summary>
    Public Sub TryLoadTiles(tileTexture As Vector2)

        ' The array is reset to four fresh slots (0 to 3), so entries from an earlier call never
        ' survive; slots whose files are missing keep default values.
        TileToLoad = Nothing
        ReDim TileToLoad(3)
        If File.Exists($"{GetAppPath()}{"\data files\graphics\"}tilesets\{tileTexture.x}.DSO") Then
            TileToLoad(0).TextureNum = CUShort(tileTexture.x)
            TileToLoad(0).Layer = 0
        End If

        If File.Exists($"{GetAppPath()}{"\data files\graphics\"}tilesets\{tileTexture.x}_b.DSO") Then
            TileToLoad(1).TextureNum = CUShort(tileTexture.x)
            TileToLoad(1).Layer = 1
        End If

        If File.Exists($"{GetAppPath()}{"\data files\graphics\"}tilesets\{tileTexture.y}.DSO") Then
            TileToLoad(2).TextureNum = CUShort(tileTexture.y)
            TileToLoad(2).Layer = 0
            TileToLoad(2).IsSuperior = True
        End If

        If File.Exists($"{GetAppPath()}{"\data files\graphics\"}tilesets\{tileTexture.y}_b.DSO") Then
            TileToLoad(3).TextureNum = CUShort(tileTexture.y)
            TileToLoad(3).Layer = 1
            TileToLoad(3).IsSuperior = True
        End If

    End Sub

    ''' <summary>
    ''' Loads the four layer files of one tileset; numbers that fail NotValid against the tileset
    ''' graphic count are ignored.
    ''' </summary>
    Public Sub LoadAllTiles(ByVal tileSprite As UInt16)

        If NotValid(tileSprite, GraphicFiles(1).Max) Then Exit Sub

        For i As Integer = 0 To 3
            LoadTile(tileSprite, CByte(i))
        Next

    End Sub

    ''' <summary>
    ''' Loads one layer of a tileset into Tex_Tileset(tileSprite).TileTexture(Num). Num 0 to 3 picks
    ''' the suffix from tLayer (none, _b, _c or _d), so tileset 12 with Num 1 reads
    ''' tilesets\12_b.DSO.
    ''' </summary>
    Public Sub LoadTile(ByVal tileSprite As Integer, ByVal Num As Byte)

        Dim filename As String
        Dim data As String
        Dim errorSpot As String
        Dim loopLimit As Byte
        Dim tLayer() As String = {Nothing, "_b", "_c", "_d"}

        loopLimit = 0
        filename = ""
        ' errorSpot names the current stage and goes into the logged message, so a failure report
        ' shows whether reading, decoding or conversion broke.
        errorSpot = "Starting Sub"
        ' The loop is a bounded retry: loopLimit counts passes and the check on the 12th pass
        ' exits, so at most 11 attempts are made. It exits at once if the layer index is past the
        ' array, the texture is already loaded, the file is missing, or a texture was built.
        Do
            If loopLimit <= 10 Then
                loopLimit = CByte(loopLimit + 1)
            Else
                Exit Do
            End If

            Try
                If NotValid(tileSprite, GraphicFiles(1).Max) Then
                    Exit Do
                Else
                    ' An already loaded texture is never replaced, so calling this again for the
                    ' same layer does nothing.
                    If Num > UBound(Tex_Tileset(tileSprite).TileTexture) Then Exit Do
                    If IsNothing(Tex_Tileset(tileSprite).TileTexture(Num)) = False Then Exit Do
                End If

                filename = $"{GetAppPath()}{"\data files\graphics\"}tilesets\{tileSprite}{tLayer(Num)}.DSO"

                If FileExist(filename) = False Then
                    Exit Do
                End If

                errorSpot = "Loading File"
                ' The file holds Base64 text; an empty read falls through to the next pass and is
                ' retried until the limit.
                data = ReadFile(filename, True)

                If String.IsNullOrEmpty(data) Then

                Else
                    errorSpot = "Convert string to bytes"
                    ' The decoded bytes go through System.Drawing and are re-saved as PNG, so SFML
                    ' always receives PNG data.
                    Dim imageBytes As Byte() = Convert.FromBase64String(data)

                    errorSpot = "Convert image from file"
                    Dim image As Drawing.Image
                    Using memStream As New MemoryStream(imageBytes, 0, imageBytes.Length)
                        memStream.Write(imageBytes, 0, imageBytes.Length)
                        image = System.Drawing.Image.FromStream(memStream, True)
                        memStream.Dispose()
                    End Using

                    errorSpot = "Convert Image To Texture"
                    If IsNothing(image) Then

                    Else
                        Using memStream As New MemoryStream()
                            image.Save(memStream, Imaging.ImageFormat.Png) '<- saves image as png to memory stream
                            Tex_Tileset(tileSprite).TileTexture(Num) = New Texture(memStream)
                            memStream.Dispose()
                        End Using
                        image.Dispose()

                        ' Success ends the loop; every other path either exits early or retries.
                        Exit Do
                    End If
                End If

            Catch noFile As SFML.LoadingFailedException
                ' SFML load failures are retried while attempts remain.
                If loopLimit <= 10 Then
                    Continue Do
                Else
                    Exit Do
                End If
            Catch ex As Exception
                ' Other exceptions are logged with the file name, the stage and whether
                ' TempTileBitmap is Nothing, then retried under the same limit.
                GetExceptionInfo(ex, $"{filename}({errorSpot}) Bitmap:{IsNothing(TempTileBitmap)}", False)
                If loopLimit <= 10 Then
                    Continue Do
                Else
                    Exit Do
                End If
            End Try
        Loop

    End Sub


    ''' <summary>
    ''' Loads a Texture from Image but doesn't convert it!
    ''' </summary>
    Public Function LoadTextureFromImage(ByVal filePath As String) As Texture

        ' Reads a plain image file (not the Base64 .DSO format), re-encodes it as PNG in memory
        ' and builds the texture from that stream. It returns Nothing when the file is missing or
        ' any step fails, and errors are logged, not thrown.
        LoadTextureFromImage = Nothing

        Try
            If File.Exists(filePath) Then
                ' The decoded bitmap is held in the module-level TempBitmap until the texture is built.
                TempBitmap = DirectCast(Drawing.Bitmap.FromFile(filePath), Drawing.Bitmap)
                Try
                    Using ms As MemoryStream = New MemoryStream()
                        TempBitmap.Save(ms, Imaging.ImageFormat.Png)

                        Dim tmpTexture As Texture = New Texture(ms)

                        Return tmpTexture
                    End Using
                Finally
                    ' Finally disposes the bitmap even on the Return inside the Using, after the
                    ' texture has been created from the stream.
                    TempBitmap.Dispose()
                End Try
            End If
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try

    End Function

    ''' <summary>
    ''' Data is (kind, number, subfolder prefix), and the path is the graphics folder followed by
    ''' Item3 and Item2. A prefix "faces\" with number 7 gives "...\graphics\faces\7.DSO". The file
    ''' text becomes an image through GetImageFromFile, is PNG-encoded and is stored in the table
    ''' chosen by Item1.
    ''' </summary>
    Public Sub LoadTexture(Data As Tuple(Of MyTexture, UShort, String))
        Try
            Dim filePath As String = $"{GetAppPath()}{"\data files\graphics\"}{Data.Item3}{Data.Item2}.DSO"

            ' A missing file leaves the table entry unchanged and logs nothing.
            If File.Exists(filePath) Then
                TempBitmap = DirectCast(GetImageFromFile(ReadFile(filePath, True)), Drawing.Bitmap)

                Using memStream As New MemoryStream()
                    TempBitmap.Save(memStream, ImageFormat.Png) '<- saves image as png to memory stream

                    ' Each call fills one entry; mounts keep separate sprite and hover textures
                    ' under the same number.
                    Select Case Data.Item1
                        Case MyTexture.card
                            Tex_Cards(Data.Item2).texture = New Texture(memStream)
                        Case MyTexture.Fog
                            Tex_Fogs(Data.Item2).texture = New Texture(memStream)
                        Case MyTexture.Faceset
                            Tex_Faceset(Data.Item2).texture = New Texture(memStream)
                        Case MyTexture.Worldmap
                            Tex_Worldmap(Data.Item2) = New Texture(memStream)
                        Case MyTexture.mount
                            Tex_Mount(Data.Item2).sprite = New Texture(memStream)
                        Case MyTexture.mountHover
                            Tex_Mount(Data.Item2).hover = New Texture(memStream)
                        Case MyTexture.Projectil
                    End Select
                    memStream.Dispose()
                End Using

            End If
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Draws the chat input cursor at x, y from Tex_UI(12). It passes 80 or 96 as the horizontal
    ''' source offset depending on whether chatShowLine currently holds "|".
    ''' </summary>
    Public Sub DrawSignal(x As Integer, y As Integer)
        RenderTexture(Tex_UI(12).graphic.texture, x, y, IIf(chatShowLine = "|", 80, 96), 0, 16, 16, 16, 16, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal) 'Draw Chat Cursor

    End Sub

    ''' <summary>
    ''' Draws an item's icon by id. An itemIcon of 0 means the item's own Pic, and the horizontal
    ''' source offset is 32 times the item's Int(16), one 32-pixel column per step. Ids above 2000
    ''' and icons outside the item graphics range draw nothing.
    ''' </summary>
    Public Sub DrawItemIcon(ByVal itemId As UInt16, ByVal itemPos As Vector2, Optional ByVal itemColor As Color? = Nothing, Optional ByVal itemIcon As Integer = 0, Optional ByVal itemSize As Vector2 = Nothing, Optional ByVal itemAngle As Long = 0, Optional ByVal itemFlip As Flip = Flip.Normal, Optional itemSmooth As Boolean = False)

        If IsNothing(itemSize) Then itemSize = New Vector2(32, 32)
        If itemId > 2000 Then Exit Sub

        With Item(itemId)
            If itemIcon = Nothing Then itemIcon = .Pic
            If NotValid(itemIcon, GraphicFiles(8).Max) Then Exit Sub

            Select Case Item(itemId).Type

                Case TypeOfItem.Arrow
                    ' Arrows are built from three draws scaled by wpnMultiShot, the width in
                    ' 32-pixel units (itemSize 64 gives 2). First comes the top part of the arrow
                    ' picture. Next are four copies of the ammo item's icon, found through the
                    ' projectile's Int(3), at x offsets -6, 6, 18 and 30. Last is the lower part
                    ' from source row 14, moved down by 28.
                    Dim wpnMultiShot As Integer = CInt(itemSize.x / 32)
                    'main img
                    itemIcon = Item(Projectil(Item(itemId).ProjecTil).Int(3)).Pic
                    RenderTexture(Tex_Item(.Pic), CInt(itemPos.x), CInt(itemPos.y), 32 * CInt(.Int(16)), 0, CInt(itemSize.x), CLng(itemSize.y / 2 + itemSize.y / 16), 32, 18, itemColor, GameWindow, itemAngle, False, False, 0, itemSmooth, itemFlip) 'Item Image

                    'background icon
                    For i = 0 To 3
                        RenderTexture(Tex_Item(itemIcon), CInt(itemPos.x) + (i * (6 * wpnMultiShot)) - (3 * wpnMultiShot), CInt(itemPos.y) - 1, 32 * Item(Projectil(Item(itemId).ProjecTil).Int(3)).Int(16), 0, CInt(itemSize.x), CLng(itemSize.y / 2 - itemSize.y / 8), 32, 12, itemColor, GameWindow, itemAngle, False, False, 0, itemSmooth, itemFlip) 'Item Icon
                    Next

                    'foreground image
                    RenderTexture(Tex_Item(.Pic), CInt(itemPos.x), CInt(itemPos.y) + (14 * wpnMultiShot), 32 * .Int(16), 14, CInt(itemSize.x), CLng(itemSize.y / 2 + itemSize.y / 16), 32, 18, itemColor, GameWindow, itemAngle, False, False, 0, itemSmooth, itemFlip) 'Item Image
                Case Else
                    ' All other item types draw a single 32x32 source cell scaled to itemSize.
                    RenderTexture(Tex_Item(itemIcon), CInt(itemPos.x), CInt(itemPos.y), 32 * CInt(.Int(16)), 0, CInt(itemSize.x), CInt(itemSize.y), 32, 32, itemColor, GameWindow, itemAngle, False, False, 0, itemSmooth, itemFlip) 'Item Icon
            End Select

        End With
    End Sub

    ''' <summary>
    ''' Overload for callers that already know the icon number and column. itmTexture selects the
    ''' 32-pixel source column, and only the icon index is range-checked.
    ''' </summary>
    Public Sub DrawItemIcon(ByVal itmIcon As UInt16, ByVal itmTexture As Byte, ByVal itmPosition As Vector2, ByVal itmColor As Color,
                            Optional itmSize As Vector2 = Nothing, Optional ByVal itmAngle As Long = 0, Optional itmFlip As Flip = Flip.Normal, Optional ByVal itmSmooth As Boolean = False)

        ' Without a size, the default 32 by 32 is used.
        If IsNothing(itmSize) Then itmSize = New Vector2(32, 32)
        If NotValid(itmIcon, GraphicFiles(8).Max) Then Exit Sub
        RenderTexture(Tex_Item(itmIcon), CInt(itmPosition.x), CInt(itmPosition.y), 32 * CType(itmTexture, Integer), 0, CInt(itmSize.x), CInt(itmSize.y), 32, 32, itmColor, GameWindow, itmAngle, False, False, 0, itmSmooth, itmFlip) 'Item Icon

    End Sub

    Public Sub DrawIcon(Optional ByVal icnTexture As MyTexture = MyTexture.item)

        Select Case icnTexture
            Case MyTexture.item

            Case MyTexture.spell
                Exit Sub
        End Select

    End Sub

End Module
