' Client-side handlers for server packets about players, creatures, map items and maps. Each
' handler copies its byte array into a ByteBuffer and compares the leading packet ID with the
' expected ServerPackets value, leaving without changes on a mismatch. It then reads fields in the
' exact order the server wrote them and stores them in the Player, MapNpc, MapItem and map
' globals, so adding or moving a field on one side means changing both. A map change takes two
' packets: the check-map handler either records a fade transition in MapChanging or calls
' LoadMapData directly, and the map-data handler clears per-map state, parses the map under
' MapLock and rebuilds fog, night and parallax. Each handler catches its own exceptions and either
' shows them in a message box or passes them to GetExceptionInfo.
Option Explicit On

Imports System.Reflection
Imports SFML.System

Partial Module modHandleData

#Region "Packet Recieve"

    ''' <summary>
    ''' Reads a player slot, six stat values (indexes 1 to 6) and the unspent stat points, in that
    ''' order.
    ''' </summary>
    Private Sub Packet_PlayerStats(ByVal data() As Byte)
        Dim playerNum As UShort
        Dim n As Integer

        Try
            ' Read the data
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                ' Check Packet
                If buffer.ReadLong() <> ServerPackets.SPlayerStats Then Exit Sub

                playerNum = CUShort(buffer.ReadUShort())

                For n = 1 To 6
                    SetPlayerStat(playerNum, n, buffer.ReadUShort())
                Next

                Player(playerNum).SetStatPoints(CUShort(buffer.ReadUShort()))
            End Using

        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try

        ' This runs after the Try block, so it is reached on success or after a caught exception,
        ' but not when the packet ID check leaves early.
        LoadingStrings = "load player-Stats"
    End Sub

    ''' <summary>
    ''' Applies a full player record: identity, appearance, position, equipment, vitals, stats and
    ''' many status fields. The readNewInfo flag controls whether the local player's position is
    ''' overwritten and whether available quests are recomputed.
    ''' </summary>
    Private Sub Packet_PlayerData(ByVal data() As Byte)
        Dim pos As Vector2 = New Vector2(0, 0)
        Dim n As Integer
        Dim playerNum As UShort
        Dim readNewInfo As Boolean
        Dim i As Integer
        Dim time As Integer

        Try
            LoadingStrings = "load player-Data"
            ' Read the data
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                ' Check Packet
                If buffer.ReadLong() <> ServerPackets.SPlayerData Then Exit Sub

                playerNum = CUShort(buffer.ReadUShort())
                readNewInfo = buffer.ReadBoolean

                ' Nothing for a UShort is zero, so this rejects player slot 0 before any field
                ' after the flag is read.
                If playerNum = Nothing Then
                    AddTextToFile("Not Loaded Character " & playerNum, "\logs\errors.txt")
                    Exit Sub
                End If

                ' Level and map are captured before the record overwrites them. The saved level
                ' tells whether this slot had any data before this packet.
                Dim levelTemp As UShort = Player(playerNum).GetLevel
                Dim mapTemp As Integer = Player(playerNum).Map

                Player(playerNum).SetName(buffer.ReadString())
                Player(playerNum).SetLevel(buffer.ReadUShort())
                Player(playerNum).MasteryLevel = buffer.ReadUShort()
                Player(playerNum).SetSex(buffer.ReadByte())
                Player(playerNum).SetType(buffer.ReadByte())
                Player(playerNum).SetStatPoints(buffer.ReadUShort())
                Player(playerNum).SetSprite(buffer.ReadUShort())
                Player(playerNum).SetPolymorph(buffer.ReadUShort())
                Player(playerNum).SetMap(buffer.ReadUShort())
                pos.x = buffer.ReadUShort()
                pos.y = buffer.ReadUShort()
                Dim Dir As Byte = buffer.ReadByte()
                ' In VB, And binds tighter than Or, so the position is applied when the old level
                ' was zero, or when this is the local player and readNewInfo is False. In every
                ' other case the three values are still read, which keeps the buffer aligned, but
                ' they are discarded.
                If levelTemp = Nothing Or playerNum = MyIndex And readNewInfo = False Then
                    SetPlayerX(playerNum, pos.x)
                    SetPlayerY(playerNum, pos.y)
                    Player(playerNum).SetDir(Dir)
                End If
                Player(playerNum).SetAccess(buffer.ReadByte)
                Player(playerNum).Achievement.Points = buffer.ReadUShort()
                Player(playerNum).SetHair(buffer.ReadUShort())
                Player(playerNum).SetHairColor(ConvStringToRGBA(buffer.ReadString))
                ' Equipment uses 16 slots and cash equipment 12. PlayerEquipData is given the
                ' buffer, so it has to consume that slot's fields itself.
                For i = 1 To 16
                    PlayerEquipData(buffer, playerNum, i, False)
                Next
                For i = 1 To 12
                    SetPlayerCashEquipment(playerNum, buffer.ReadUShort(), i)
                Next
                ' Each vital is sent as its maximum followed by its current value. The maximum is
                ' stored first, which can matter if SetPlayerVital checks against it.
                For n = 1 To 3
                    Player(playerNum).MaxVital(n) = buffer.ReadLong
                    SetPlayerVital(playerNum, n, buffer.ReadLong())
                Next
                For n = 1 To 6
                    SetPlayerStat(playerNum, n, buffer.ReadUShort())
                Next

                Player(playerNum).SetClass(buffer.ReadByte())
                Player(playerNum).Language = buffer.ReadByte()
                Player(playerNum).Death = buffer.ReadBoolean()
                Player(playerNum).CurCard = buffer.ReadUShort()
                Player(playerNum).AmountOfCrafting = buffer.ReadUShort()
                Player(playerNum).AmountOfQuests = buffer.ReadUShort()
                Player(playerNum).pComboCount = buffer.ReadByte()
                Player(playerNum).MagicShield.status = buffer.ReadBoolean()
                Player(playerNum).MagicShield.HP = buffer.ReadUShort()
                Player(playerNum).Honor = buffer.ReadUShort()
                Player(playerNum).HonorDate = buffer.ReadDate
                Player(playerNum).Temp.Mount = buffer.ReadUShort()
                Player(playerNum).DamageSkin = buffer.ReadByte()
                Player(playerNum).ProjectilSkin = buffer.ReadUShort()
                Player(playerNum).moleSprite = buffer.ReadUShort()
                Player(playerNum).Pin = buffer.ReadUShort()
                Player(playerNum).Temp.store.Title = buffer.ReadString()

                ' A non-empty store title switches the store on. An empty title leaves Status as
                ' it was.
                If Not String.IsNullOrEmpty(Player(playerNum).Temp.store.Title) Then
                    Player(playerNum).Temp.store.Status = True
                End If

                ' The hide time arrives in seconds and becomes an absolute tick deadline in
                ' milliseconds. For example, 5 at tick 100000 gives 105000. Zero or a negative
                ' value clears the timer.
                time = buffer.ReadInteger()

                If time > 0 Then
                    Player(playerNum).Timer.Hide = GetTickCount() + time * 1000
                Else
                    Player(playerNum).Timer.Hide = 0
                End If

                Player(playerNum).Temp.Invisible = buffer.ReadBoolean()
            End Using

            ' Only the local player's record marks the player data as received and triggers the
            ' follow-up work.
            If playerNum = MyIndex Then
                ReceivePlayerData = True

                If readNewInfo = True Then
                    ' Quest availability is recomputed from the new level, class, quest count and
                    ' current map region only when the server flags new info.
                    UpdateAvailableQuests(Player(playerNum).GetLevel(), Player(MyIndex).GetClass(), GetPlayer(MyIndex).AmountOfQuests, Map.Region)
                End If

                ' check for buffs
                For n = 1 To 15
                    ' Active buffs held in PlayerBuffs (slots 1 to 15, with Type greater than
                    ' zero) are applied again to the freshly loaded player.
                    If PlayerBuffs(n).Type > 0 Then SetPlayerBuff(playerNum, PlayerBuffs(n).Type, True)
                Next
            End If
            LoadingStrings = "load player-Data"


        Catch ex As Exception
            Dim exc = GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Moves a player one step. It also optionally applies a puzzle cube move, then sets up the
    ''' pixel offsets used to animate the step.
    ''' </summary>
    Private Sub Packet_PlayerMove(ByVal data() As Byte)
        Dim playerNum As Integer
        Dim movement As Integer
        Dim dir As Byte
        Dim Pid As Integer
        Dim pPos As Vector2
        Dim Tid As Vector2
        Dim Pos As Vector2

        pPos = New Vector2(0, 0)
        Tid = New Vector2(0, 0)
        Pos = New Vector2(0, 0)

        Try
            Using buffer As New ByteBuffer

                ' Read the data
                buffer.WriteBytes(data)

                ' Check Packet
                If buffer.ReadLong() <> ServerPackets.SPlayerMove Then Exit Sub

                playerNum = buffer.ReadUShort()
                pPos = New Vector2(buffer.ReadByte(), buffer.ReadByte())
                dir = buffer.ReadByte()
                Pid = buffer.ReadUShort()

                ' A nonzero puzzle ID means a puzzle block moved with this step. A nonzero first
                ' value then brings the target tile, the source tile and the source cube's image,
                ' move and switch fields, read in that order.
                If Pid > 0 Then
                    CheckPacket(buffer, Tid.x, False)
                    If Tid.x > 0 Then
                        CheckPacket(buffer, Tid, False)
                        CheckPacket(buffer, Pos, False)
                        With PlayPuzzle(Pid).Data
                            CheckPacket(buffer, .Cube(Pos.x, Pos.y).Image, False)
                            CheckPacket(buffer, .Cube(Pos.x, Pos.y).Move, False)
                            CheckPacket(buffer, .Cube(Pos.x, Pos.y).Switch, False)

                            ' The target cube is reset to its default value before it is tagged
                            ' with the moving player's number.
                            .Cube(Tid.x, Tid.y) = Nothing
                            .Cube(Tid.x, Tid.y).isPlayerMove = playerNum
                        End With
                    End If
                End If
            End Using

            MapLoadStatus = "Jugador mueve"
            ' The logical position is set first. The offset below then places the drawn sprite one
            ' tile away, on the side opposite the direction of travel. For example, an Up move
            ' gets Offset.y = PIC_Y, one tile below the new cell.
            SetPlayerPosition(playerNum, pPos, dir)

            ' Start moving the player
            Player(playerNum).Graphics.Offset = New Vector2
            Player(playerNum).Moving = True

            ' Set the direction to move in
            Select Case dir
                Case DirectionType.Up
                    Player(playerNum).Graphics.Offset.y = PIC_Y

                Case DirectionType.Down
                    Player(playerNum).Graphics.Offset.y = PIC_Y * -1

                Case DirectionType.Left
                    Player(playerNum).Graphics.Offset.x = PIC_X

                Case DirectionType.Right
                    Player(playerNum).Graphics.Offset.x = PIC_X * -1
            End Select

            Player(playerNum).Graphics.BoxOffset = New Vector2(0, 0)
            ' The box offset is chosen from the player's stored Dir rather than the packet's dir
            ' byte. The two can differ if SetPlayerPosition stores something else.
            movement = GetPlayer(playerNum).Dir
            Select Case movement
                Case DirectionType.Up
                    Player(playerNum).GetBoxOffset.y = PIC_Y

                Case DirectionType.Down
                    Player(playerNum).GetBoxOffset.y = PIC_Y * -1

                Case DirectionType.Left
                    Player(playerNum).GetBoxOffset.x = PIC_X

                Case DirectionType.Right
                    Player(playerNum).GetBoxOffset.x = PIC_X * -1
            End Select

            Player(playerNum).equipment.idle.Start()

        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Moves a creature to a new tile, optionally updates one of its Tile entries, and starts the
    ''' step animation with the same one-tile offset scheme used for players.
    ''' </summary>
    Private Sub Packet_NpcMove(ByVal data() As Byte)
        Dim npcNum As Long
        Dim movement As Long
        Dim dir As Byte
        Dim n As Integer
        Dim pos As Vector2 = New Vector2(0, 0)

        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                ' Check Packet
                If buffer.ReadLong() <> ServerPackets.SNpcMove Then Exit Sub

                npcNum = buffer.ReadByte()
                n = buffer.ReadUShort()
                pos = New Vector2(buffer.ReadUShort(), buffer.ReadUShort())

                ' The first byte becomes the creature's direction. The second byte is not a
                ' direction: when nonzero, it indexes MapNpc(npcNum).Tile and brings a type, a
                ' position and a timer for that entry.
                movement = buffer.ReadByte()
                dir = buffer.ReadByte()

                If dir > 0 Then
                    With MapNpc(npcNum).Tile(dir)
                        .Type = buffer.ReadByte()
                        .Pos = New Vector2(buffer.ReadUShort(), buffer.ReadUShort())
                        .Timer = buffer.ReadInteger()
                        ' The entry starts fully opaque. Its frame count comes from its type.
                        .Alpha = 255
                        .maxFrame = GetProjectileMaxFrame(.Type)
                    End With
                End If
            End Using

            With MapNpc(npcNum)

                .Pos = pos
                ' The minimap uses a scale of 5, so tile (4, 7) is drawn at (20, 35).
                MiniMapNPC(npcNum).X = pos.x * 5
                MiniMapNPC(npcNum).Y = pos.y * 5

                ' Set the direction to move in
                .Dir = movement
                ' Offsets are zeroed before one axis is set. This keeps a leftover offset from the
                ' previous step from leaking into the perpendicular axis.
                .XOffset = 0
                .YOffset = 0

                ' Start moving the Npc
                .Moving = 1

                ' Set the direction to move in
                Select Case .Dir
                    Case DirectionType.Up
                        .YOffset = PIC_Y

                    Case DirectionType.Down
                        .YOffset = PIC_Y * -1

                    Case DirectionType.Left
                        .XOffset = PIC_X

                    Case DirectionType.Right
                        .XOffset = PIC_X * -1
                End Select

            End With

        Catch ex As Exception
            Dim exc = GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Turns a player to face a new direction and snaps it onto its tile by clearing the offset and
    ''' the moving flag, which cancels any step animation in progress.
    ''' </summary>
    Private Sub Packet_PlayerDir(ByVal data() As Byte)
        Dim playerNum As UShort
        Dim dir As Byte

        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                ' Check Packet
                If buffer.ReadLong() <> ServerPackets.SPlayerDir Then Exit Sub

                playerNum = CUShort(buffer.ReadUShort())
                dir = buffer.ReadByte()
            End Using

            Player(playerNum).SetDir(dir)
            Player(playerNum).Graphics.Offset = New Vector2(0, 0)
            Player(playerNum).Moving = False

        Catch ex As Exception
            Dim exc = GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Turns a creature. When the boolean is set, an exact position follows and is applied too. The
    ''' offsets and moving flag are always cleared.
    ''' </summary>
    Private Sub Packet_NpcDir(ByVal data() As Byte)
        Dim npcNum As Byte
        Dim dir As Byte

        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                ' Check Packet
                If buffer.ReadLong() <> ServerPackets.SNpcDir Then Exit Sub

                npcNum = buffer.ReadByte()
                dir = buffer.ReadByte()

                If buffer.ReadBoolean Then
                    MapNpc(npcNum).Pos.x = buffer.ReadUShort
                    MapNpc(npcNum).Pos.y = buffer.ReadUShort
                End If
            End Using

            With MapNpc(npcNum)
                .Dir = dir
                .XOffset = 0
                .YOffset = 0
                .Moving = 0
            End With

        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Forces the local player to a server-given tile and direction. Coordinates are bytes here, so
    ''' they range from 0 to 255.
    ''' </summary>
    Private Sub Packet_PlayerXY(ByVal data() As Byte)

        Try
            Dim x As Byte
            Dim y As Byte
            Dim dir As Byte

            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                ' Check Packet
                If buffer.ReadLong() <> ServerPackets.SPlayerXY Then Exit Sub

                x = buffer.ReadByte
                y = buffer.ReadByte
                dir = buffer.ReadByte
            End Using

            SetPlayerPosition(MyIndex, New Vector2(x, y), dir)

            ' Stop player from moving
            StopPlayer(MyIndex)

        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Starts a player's attack animation and plays the attack sound at the player's position.
    ''' </summary>
    Private Sub Packet_Attack(ByVal data() As Byte)
        Dim n As UShort
        Dim n2 As Byte
        Dim attack As String = ""

        Try
            ' Read the data
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                ' Check Packet
                If buffer.ReadLong() <> ServerPackets.SAttack Then Exit Sub

                n = buffer.ReadUShort()

                n2 = buffer.ReadByte()
                attack = buffer.ReadString()
            End Using

            ' Set player to attacking

            With Player(n)
                .Attacking = n2
                .Timer.Attacking = GetTickCount()

                ' The sound file name is built from the received string; for example, "slash"
                ' plays "slash.wav". It uses the slot after MapSoundCount.
                CreateMapSound(MapSoundCount + 1, $"{attack}.wav", .Pos.x, .Pos.y, 0, 0, False, True)

                .equipment.idle.Start()
            End With


        Catch ex As Exception
            Dim exc = GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Starts a creature's attack. The creature number, HP and HP target are present in the packet
    ''' only when the creature index is above zero.
    ''' </summary>
    Private Sub Packet_NpcAttack(ByVal data() As Byte)
        Dim n As Integer
        Dim n2 As Byte
        Dim sound As Boolean

        Try
            ' Read the data
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                ' Check Packet
                If buffer.ReadLong() <> ServerPackets.SNpcAttack Then Exit Sub

                n = buffer.ReadUShort
                n2 = buffer.ReadByte

                sound = buffer.ReadBoolean
                If n > 0 Then
                    MapNpc(n).Num = buffer.ReadUShort()
                    MapNpc(n).Vital(Vitals.HP) = buffer.ReadLong()
                    MapNpc(n).HPSetTo = buffer.ReadLong()
                End If
            End Using

            With MapNpc(n)
                .Attacking = 1
                .AttackTimer = GetTickCount()
                .AttackNum = n2

                If sound Then
                    PlaySound(Npc(.Num).AttackSound)
                End If
            End With

        Catch ex As Exception
            Dim exc = GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the server's announcement of the map to enter. It either queues a faded transition
    ''' or loads the map data at once.
    ''' </summary>
    Private Sub Packet_CheckMap(ByVal data() As Byte)
        Dim mapNum As Integer
        Dim revision As Integer
        Dim tileA As Integer
        Dim tileB As Integer
        Dim mapnumtemp As Integer

        Try
            MapLoadStatus = "CheckMapStart"
            ' mapnumtemp stays 0 when the player has no map yet. On the first load it then differs
            ' from any real map number.
            If Player(MyIndex).Map > 0 Then
                mapnumtemp = Player(MyIndex).Map
            End If
            ' Read the data
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                ' Check Packet
                If buffer.ReadLong() <> ServerPackets.SCheckForMap Then Exit Sub

                mapNum = buffer.ReadUShort()
                revision = buffer.ReadUShort()
                tileA = buffer.ReadUShort()
                tileB = buffer.ReadUShort()
            End Using

            ' GettingMap is set before either branch, so it is already True while the map is being
            ' fetched or transitioned.
            GettingMap = True

            MapLoadStatus = "CheckingMap"

            ' A transition is used only when the game is running and the map actually changes.
            ' Re-sending the current map, or arriving before the game has started, goes straight
            ' to LoadMapData.
            If GameStarted() And mapnumtemp <> mapNum Then
                FadeOut = True
                AtenuarType = 1
                MontoAtenuar = 150

                MapChanging.Active = True
                MapChanging.newTexture = New Vector2(tileA, tileB)

                ' The outgoing map's textures, fog, sunlight and parallax are copied from Map now.
                ' Map is replaced once the new map data is loaded, so these values would be lost
                ' otherwise.
                MapChanging.Texture = New Vector2(Map.tileA, Map.tileB)
                ' x holds the old map number and y holds the new one.
                MapChanging.Map = New Vector2(mapnumtemp, mapNum)

                MapChanging.Revision = revision

                ' A transition starting at night begins at alpha 125. Otherwise it starts at 0.
                If CurrentNightAlpha > 0 Then
                    MapChanging.Alpha = 125
                Else
                    MapChanging.Alpha = 0
                End If

                MapChanging.Fog = Map.Fog
                MapChanging.FogAlpha = Map.FogOpacity
                MapChanging.FogSpeed = Map.FogSpeed

                MapChanging.SunLight = MapRegion(Map.Region).Sunlight

                MapChanging.ParallaxNum = Map.Parallax
                MapChanging.ParallaxType = Map.ParallaxType
            Else
                MapChanging.Active = False
                LoadMapData(New Vector2(tileA, tileB), mapnumtemp, mapNum, revision)
            End If

        Catch ex As Exception
            Dim exc = GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the current map with data from the server. It clears per-map client state, parses
    ''' the map and cache data, rebuilds visual settings and calls MapDone.
    ''' </summary>
    Private Sub Packet_MapData(ByVal data() As Byte)
        Dim i As Integer
        Dim MapNum As Integer
        Dim use As Boolean

        Try
            MapLoadStatus = "Load"

            ' Read the data
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                ' Check Packet
                If buffer.ReadLong() <> ServerPackets.SMapData Then Exit Sub

                ' buffer.Count minus 8 bytes are copied back into data, so they can be parsed by a
                ' second buffer after the old map state has been cleared.
                data = buffer.ReadBytes(buffer.Count - 8)
            End Using

            MapLoadStatus = "Data"
            ClearMapItems()
            ClearMapNpcs()

            ' The target, spell-cast and warp state belongs to the old map and is reset before the
            ' new map is parsed.
            MyTarget = 0
            MyTargetType = 0

            CastNow = False
            SpellCasting = False
            playerWarp = False

            ' Clears every number slot that DrawNumber draws.
            For i = 1 To UBound(Number)
                ClearNumber(i, False)
            Next

            ' Chat bubbles 1 to chatBubbleIndex are cleared and the index is reset to zero, so new
            ' bubbles start from the first slot.
            If chatBubbleIndex > 0 Then
                For i = 1 To chatBubbleIndex
                    ClearChatBubble(i, True)
                Next
                chatBubbleIndex = 0
            End If

            MapLoadStatus = "Buffer"
            Using buffer As New ByteBuffer

                buffer.WriteBytes(data)

                ' MapDatas is False while the map is being parsed and becomes True again only
                ' after the parse and save steps succeed.
                MapDatas = False
                CheckPacket(buffer, use, False)

                ' MapLock is held across both parses, so code that locks on the same object never
                ' sees a partly written map. Map data is present only when the leading flag is
                ' set. Cache data is always read.
                SyncLock MapLock
                    If use Then
                        CheckPacket(buffer, MapNum, False)
                        MapData(buffer, False)
                    End If
                    MapCacheData(buffer, False)
                End SyncLock
            End Using

            MapLoadStatus = "After Buffer"

            ' The minimap texture is marked as default and reloaded so that it reflects the new
            ' map.
            Tex_UI(GetMiniMap).Default = True
            LoadUITexture(GetMiniMap)

            ' The map is saved locally only when full map data was sent and the server is not in
            ' demo mode.
            If use And ServerOption.Demo = False Then
                SaveMap(MapNum)
            End If
            CheckMapEditor()

            MapDatas = True

            CurrentFog = 0
            CurrentFogSpeed = 0
            CurrentFogOpacity = 0
            CurrentNightAlpha = 0

            If GUIWindow(UIEnum.RIGHTPLAYER).Visible = True Then
                GUIAction(UIEnum.RIGHTPLAYER, True, False)
            End If

            If GUIWindow(UIEnum.WORLDMAP).Visible = True Then
                GUIAction(UIEnum.WORLDMAP, True, False)
            End If

            ' Clearing the primary and secondary direction flags stops a key held during loading
            ' from moving the player on the new map.
            DirUp = False
            DirDown = False
            DirLeft = False
            DirRight = False

            SecDirUp = False
            SecDirDown = False
            SecDirLeft = False
            SecDirRight = False

            ' The map's own night alpha takes precedence, and the region's value is the fallback.
            ' For example, map 0 with region 80 gives 80. When both are zero, the value stays at
            ' the 0 set above.
            If Map.NightAlpha > 0 Then
                CurrentNightAlpha = Map.NightAlpha
            Else
                If MapRegion(Map.Region).Night.Alpha > 0 Then
                    CurrentNightAlpha = MapRegion(Map.Region).Night.Alpha
                End If
            End If


            ' Fog follows the same precedence: a nonzero map fog wins, then a nonzero region fog
            ' sprite, and otherwise fog stays off.
            If Map.Fog > 0 Then
                CurrentFog = Map.Fog
                CurrentFogSpeed = Map.FogSpeed
                CurrentFogOpacity = Map.FogOpacity
            Else
                If MapRegion(Map.Region).fog.Sprite > 0 Then
                    CurrentFog = MapRegion(Map.Region).fog.Sprite
                    CurrentFogSpeed = MapRegion(Map.Region).fog.Speed
                    CurrentFogOpacity = MapRegion(Map.Region).fog.Alpha
                End If
            End If

            CurrentParallax = Map.Parallax
            CurrentParallaxType = Map.ParallaxType

            MapLoadStatus = "Antes Done"
            MapDone()
            MapLoadStatus = "Despues Done"
        Catch ex As Exception
            Dim exc = GetExceptionInfo(ex, "", False)
            ' A failed load clears GettingMap and re-enables movement so the client is not left
            ' waiting for a map.
            GettingMap = False
            CanMoveNow = True
        End Try
    End Sub

    ''' <summary>
    ''' Removes a map item. When another player picked it up, the item and that player's pixel
    ''' position are recorded first, for pickup display.
    ''' </summary>
    Private Sub Packet_MapItemData(ByVal data() As Byte)
        Dim n As UShort
        Dim playerNum As UShort

        Try
            ' Read the data
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                ' Check Packet
                If buffer.ReadLong() <> ServerPackets.SMapItemData Then Exit Sub

                n = CUShort(buffer.ReadUShort())
                playerNum = CUShort(buffer.ReadUShort())
            End Using

            ' Slot 0 and the local player are excluded.
            If playerNum <> MyIndex Then
                If playerNum > 0 Then
                    ' These reads have to come before ClearMapItem below, which resets slot n.
                    Player(playerNum).Temp.PickUp.Item.Num = MapItem(n).Item.num
                    Player(playerNum).Temp.PickUp.Item.Value = MapItem(n).Item.value
                    Player(playerNum).Temp.PickUp.Pos = New Vector2(ConvertMapX(GetPlayerX(playerNum) * PIC_X), ConvertMapY(GetPlayerY(playerNum) * PIC_Y))
                End If
            End If

            ClearMapItem(n, False)

        Catch ex As Exception
            Dim exc = GetExceptionInfo(ex, MethodBase.GetCurrentMethod.Name, False)
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes all 50 creature slots at once. Each record holds a number, a position, a
    ''' direction, HP and an HP target, and the minimap marker is updated for every slot.
    ''' </summary>
    Private Sub Packet_MapNPCData(ByVal data() As Byte)
        Dim i As Integer

        Try
            ' Read the data
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                ' Check Packet
                If buffer.ReadLong() <> ServerPackets.SMapNpcData Then Exit Sub

                For i = 1 To 50
                    With MapNpc(i)
                        .Num = CUShort(buffer.ReadUShort())
                        .Pos = New Vector2(buffer.ReadUShort(), buffer.ReadUShort())

                        .Dir = buffer.ReadByte()

                        .Vital(Vitals.HP) = buffer.ReadLong()
                        .HPSetTo = buffer.ReadLong()

                        ' The minimap scale is 5, as in the creature move handler, so tile (10, 3)
                        ' becomes (50, 15).
                        MiniMapNPC(i).X = .Pos.x * 5
                        MiniMapNPC(i).Y = .Pos.y * 5
                    End With
                Next
            End Using

        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Receives an achievement's name and description from the server.
    ''' </summary>
    Private Sub Packet_SteamAchievement(ByVal data() As Byte)

        Try
            Dim name As String
            Dim description As String

            ' Read the data
            Using buffer = New ByteBuffer

                buffer.WriteBytes(data)

                ' Check Packet
                If buffer.ReadLong() <> ServerPackets.SSteamAchievement Then Exit Sub

                name = buffer.ReadString()
                description = buffer.ReadString()
            End Using

            ' GiveAchievement runs on its own thread with the pair passed as a tuple, so the
            ' packet handler does not wait for it.
            Dim starAchievements As New Threading.Thread(AddressOf GiveAchievement)
            StartThread(starAchievements, New Tuple(Of String, String)(name, description))

        Catch ex As Exception
            Dim exc = GetExceptionInfo(ex, "", False)
        End Try
    End Sub
#End Region

End Module
