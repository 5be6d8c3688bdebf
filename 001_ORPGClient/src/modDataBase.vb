' Loads and saves client data (options, maps, lights, map animations, fonts, frames and UI
' layouts), resets game records to freshly allocated defaults, and turns image files into
' textures. It also works out combat numbers for players (effective stats, element values,
' critical damage and chance, buff bonuses) from the shared Player, Item and PlayerBuffs arrays,
' and builds the map region table of names, music, fog and night settings. The binary loaders read
' fields in a fixed order that must match the matching save routine field by field. The Clear
' routines must run before a record's arrays are indexed, because resetting a record leaves those
' arrays unallocated. Map entry runs through LoadMapData, which clears state, compares the local
' map revision with the expected one and tells the server whether it must send the map.
Imports System.ComponentModel
Imports System.IO
Imports System.IO.Compression
Imports System.Runtime.InteropServices
Imports System.Text
Imports newJson = Newtonsoft.Json
Imports SFML.Audio
Imports SFML.Graphics
Imports irrKlang

''' <summary>
''' Being a Module, every member is shared and can be called without qualification, so the loaders,
''' getters and clear routines below act on one set of module-level arrays.
''' </summary>
Module modDataBase
    ''' <summary>
    ''' Single shared instance of MapChangingRec; being a structure, copying it into a local gives
    ''' an independent copy, so changes must be made on MapChanging itself to be seen by other code.
    ''' </summary>
    Public MapChanging As MapChangingRec
    ''' <summary>
    ''' Value-type record of the settings that describe a map switch: Vector2 pairs for texture and
    ''' map, bytes for alpha, fog and parallax type, and integers for revision, fog and parallax
    ''' numbers.
    ''' </summary>
    Public Structure MapChangingRec
        Public Active As Boolean, SunLight As Boolean
        Public Texture As Vector2, newTexture As Vector2, Map As Vector2
        Public Alpha As Byte, Fog As Byte, ParallaxType As Byte
        Public Revision As Integer, FogAlpha As Integer, FogSpeed As Integer, ParallaxNum As Integer, EarthType As Integer
    End Structure

    ''' <summary>
    ''' Region ids index MapRegion in LoadMapRegion; the numbering skips 63, which that method fills
    ''' through a numeric case, and Count is one past the highest id.
    ''' </summary>
    Public Enum _MapRegion As Integer
        seldomValley = 0
        masterGumby = 1
        moleRefuge = 2
        gardhamCamp = 3
        klokdumTown = 4
        darkStory = 5
        tavenCave = 6
        halloweenTower = 7
        christmas = 8
        none = 9
        noMusic = 10
        inSeldom = 11
        inKlokdum = 12
        inGardham = 13
        esiaCity = 14
        esiaValley = 15
        blufanForest = 16
        terionCity = 17
        rokkunMountain = 18
        lardumSwamp = 19
        arkanosHawk = 20
        inTerion = 21
        esiaBeach = 22
        gaiaCave = 23
        inEsia = 24
        chavinColliseum = 25
        premiumShop = 26
        hawksTemple = 27
        goldumForest = 28
        goblinHut = 29
        hollorumRuins = 30
        krombieIsland = 31
        inGoldum = 32
        kingMorburn = 33
        goldumMine = 34
        goldumTown = 35
        esiaArchipielago = 36
        rokkunCave = 37
        dreggardf = 38
        esiaTavern = 39
        esiaCemetery = 40
        eventOX = 41
        esiaTheHut = 42
        eventFestival = 43
        blufanTown = 44
        eventDojo = 45
        seldomCity = 46
        esiaMine = 47
        terionPrison = 48
        geliaIsland = 49
        inGeliaIsland = 50
        fungrim = 51
        bongrim = 52
        lich = 53
        eventSoccerField = 54
        mephus = 55
        esiaGumyland = 56
        inBlufan = 57
        blufanCavern = 58
        esiaGovernorOffice = 59
        esiaOniniIsland = 60
        eventZone = 61
        buflora = 62
        ''' <summary>
        ''' Numbering resumes at 64 here, so a loop over all region numbers still meets 63 with no
        ''' named member.
        ''' </summary>
        dungeonNefKhara = 64
        anubis = 65
        witchHouse = 66
        dungeonToysFactory = 67
        toysFactoryBasement = 68
        theHutInn = 69
        jarjacha = 70
        ''' <summary>
        ''' Count (71) equals the highest id plus one, matching the 0 To 70 loop in LoadMapRegion,
        ''' so loops up to Count - 1 cover every region including the unnamed 63.
        ''' </summary>
        Count = 71
    End Enum

    ''' <summary>
    ''' Loads options from config.json, or fills a complete default set and saves it when the file
    ''' is missing or Load_Options reports failure; then applies fullscreen and hotbar bindings and
    ''' loads the connection settings. Any exception is passed to GetExceptionInfo and the steps
    ''' after the failing one are skipped.
    ''' </summary>
    Public Sub Load_GameOptions()
        Dim filePath As String = $"{GetAppPath()}\data files\config.json"
        Try
            ' AndAlso keeps Load_Options from running when the file is absent;
            ' CheckClientSettingVersion runs only after a successful load.
            If FileExist(filePath) AndAlso Load_Options() Then
                CheckClientSettingVersion()
            Else

                ' Default set used on first start or when the config cannot be loaded;
                ' Save_Options at the end writes it out, so the next start takes the load branch.
                With Options
                    .Username = Nothing
                    .Music = True
                    .Sound = True
                    .VSync = True
                    .FullScreen = False
                    .Debug = True
                    .CheckLang = False
                    .WindowsCursor = True
                    .UI.ExpBarPercent = True
                    .SaveID = False
                    .Zoom = True
                    .Lang = "EN"
                    .Resolution = 6
                    .Launcher = 2
                    .SVolume = 60
                    .MVolume = 50
                    .ScreenShotFormat = ".PNG"
                    .window.fpsLimit = 1
                    .Game.PlayerName = True
                    .UI.BigEmoticon = True
                    .UI.Cooldown = True
                    .MyJoystick.Active = False
                    .MyJoystick.Analog = False
                    .MyJoystick.ID = 0
                    ' soundVolume is synced from SVolume only on this default path; on the load
                    ' path it keeps whatever value it had.
                    soundVolume = .SVolume
                    .Graphics.pickupAnimation = True
                    Save_Options()
                End With
            End If
            ' Runs after both branches, so either the loaded or the default value reaches the
            ' global flag.
            FullScreen = Options.FullScreen
            ' The joystick flag is passed so the hotbar keys follow the controller setting,
            ' whichever branch supplied it.
            SetHotbarKeys(False, Options.MyJoystick.Active)

            ' LOADING CONNECTION CONFIG
            Connection.Port = 7000
            ' Built-in port and address are set first and serve as fallbacks that Load_Connection
            ' may overwrite.
            Connection.IP = "203.0.113.10"
            Load_Connection()
            ' Only the exact string localhost sets the flag; a numeric loopback address leaves
            ' IsLocalHost as it was, and nothing here sets it back to False.
            If Connection.IP = "localhost" Then IsLocalHost = True
        Catch ex As Exception
            Call GetExceptionInfo(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reads a text file line by line and rejoins the lines with vbNewLine after every one,
    ''' including the last, so a file with lines a and b yields a, newline, b, newline. An empty
    ''' file gives an empty builder; any read error, such as a missing file, returns Nothing instead
    ''' of throwing.
    ''' </summary>
    Public Function GetTextFile(ByVal filePath As String) As StringBuilder
        Try
            Dim lineText As New StringBuilder
            For Each line In File.ReadLines(filePath)
                lineText.Append($"{line}{vbNewLine}")
            Next line
            GetTextFile = lineText
        Catch
            GetTextFile = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the item number in a cash equipment slot; when the player is not playing or the slot
    ''' is None the function exits before assigning, so the result is 0.
    ''' </summary>
    Public Function GetPlayerCashEquipment(ByVal index As UShort, ByVal EquipmentSlot As CashEquipment) As UShort
        If Not IsPlaying(index) Then Exit Function
        If EquipmentSlot = CashEquipment.None Then Exit Function
        ' Indexes CashEquipment directly, so the array must already be allocated; ClearPlayer
        ' sizes it 0 To 16.
        GetPlayerCashEquipment = Player(index).CashEquipment(EquipmentSlot).num
    End Function

    ''' <summary>
    ''' Writes an item number into a cash slot, ignoring player indices and slots NotValid rejects
    ''' against MAX_PLAYERS and 12. For the Ring slot the idle paperdoll sprite is also copied from
    ''' the item, so Item(itemId) must be loaded before this call.
    ''' </summary>
    Public Sub SetPlayerCashEquipment(ByVal playerIndex As UShort, ByVal itemId As UShort, ByVal equipSlot As CashEquipment)
        If NotValid(playerIndex, MAX_PLAYERS) Or NotValid(equipSlot, 12) Then Exit Sub
        Player(playerIndex).CashEquipment(equipSlot).num = itemId
        If equipSlot = CashEquipment.Ring Then Player(playerIndex).equipment.idle.sprite = Item(itemId).Paperdoll.sprite
    End Sub

    ''' <summary>
    ''' Resets one player record and reallocates every array it owns, because assigning Nothing
    ''' leaves them unallocated and later code indexes them without checks. equipment.normal gets 17
    ''' entries (0 To 16) but only 1 To 16 receive an upgrade array (0 To 5), so slot 0 keeps none.
    ''' </summary>
    Public Sub ClearPlayer(ByVal playerIndex As UShort)
        Player(playerIndex) = Nothing
        With Player(playerIndex)
            .SetName("")
            ReDim .equipment.normal(16)
            For i = 1 To 16
                ReDim .equipment.normal(i).enhancement.upgrade(5)
            Next
            ReDim .CashEquipment(16)
            ReDim .stats.all(6)
            ReDim .vital(3)
            ReDim .MaxVital(3)
            ReDim .ProjecTil(5)
            ReDim .ElementSelect(4)
            ' Pos and the offsets are reference-type vectors (GetPlayerX tests Pos with
            ' IsNothing), so they are constructed here to keep later reads of x and y from hitting
            ' Nothing.
            .Pos = New Vector2(0, 0)
            .graphics.offset = New Vector2(0, 0)
            .ScreenPos = New Vector2(0, 0)
            .graphics.boxOffset = New Vector2(0, 0)
        End With
        ' The minimap marker for this index is zeroed as well, so a reused index does not keep the
        ' previous occupant's coordinates.
        MiniMapPlayer(playerIndex).X = 0
        MiniMapPlayer(playerIndex).Y = 0
    End Sub

    ''' <summary>
    ''' Zeroes minimap NPC markers 0 To 50, one more slot than ClearMapNpcs touches (1 To 50).
    ''' </summary>
    Public Sub ClearMiniMap()
        For i = 0 To 50
            MiniMapNPC(i).X = 0
            MiniMapNPC(i).Y = 0
        Next
    End Sub

    ''' <summary>
    ''' Fully resets map item slots 1 To 255; slot 0 is not touched.
    ''' </summary>
    Public Sub ClearMapItems()
        For i = 1 To 255
            ClearMapItem(i, False)
        Next
    End Sub

    ''' <summary>
    ''' With onlyCache False the whole record is replaced and Stat reallocated as 0 To 5; with True
    ''' the item keeps its identity and only Timer, Jump, XTmr, YTmr and Up are zeroed.
    ''' </summary>
    Public Sub ClearMapItem(ByVal Index As Integer, Optional ByVal onlyCache As Boolean = False)
        With MapItem(Index)
            Select Case onlyCache
                Case False
                    MapItem(Index) = Nothing
                    ReDim MapItem(Index).Stat(5)
                Case True
                    .Timer = 0
                    .Jump = 0
                    .XTmr = 0
                    .YTmr = 0
                    .Up = False
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Resets map NPC slots 1 To 50 through ClearMapNpc; slot 0 keeps its contents.
    ''' </summary>
    Public Sub ClearMapNpcs()
        For i = 1 To 50
            ClearMapNpc(i)
        Next
    End Sub

    ''' <summary>
    ''' Clears one tile entry of a map NPC, then gives it a new zero Pos, because the reset leaves
    ''' Pos as Nothing.
    ''' </summary>
    Public Sub ClearMapNpcTile(ByVal mapNpcNum As Integer, ByVal tileNum As Integer)
        MapNpc(mapNpcNum).Tile(tileNum) = Nothing
        MapNpc(mapNpcNum).Tile(tileNum).Pos = New Vector2(0, 0)
    End Sub

    ''' <summary>
    ''' Resets a map NPC and reallocates ProjecTil (0 To 5), buffs.all (0 To 5), Vital (0 To 3) and
    ''' Tile (0 To 40), each tile with its own zero Pos, so drawing and movement code can index them
    ''' without null checks. Pos and AutoTarget also get new zero vectors.
    ''' </summary>
    Public Sub ClearMapNpc(ByVal Index As Integer)
        MapNpc(Index) = Nothing
        ReDim MapNpc(Index).ProjecTil(5)
        ReDim MapNpc(Index).buffs.all(5)
        ReDim MapNpc(Index).Vital(3)
        ReDim MapNpc(Index).Tile(40)
        For i = 0 To 40
            MapNpc(Index).Tile(i).Pos = New Vector2(0, 0)
        Next
        MapNpc(Index).Pos = New Vector2(0, 0)
        MapNpc(Index).AutoTarget = New Vector2(0, 0)
    End Sub

    ''' <summary>
    ''' Blocks until FileName can be opened for reading, retrying immediately on each failure
    ''' without any pause, so it waits out another process that still holds the file. A missing file
    ''' shows a message and returns at once; a file that never becomes openable keeps the loop
    ''' running.
    ''' </summary>
    Public Sub WaitingForFile(ByVal FileName As String)
        Dim waiting As Boolean = True
        If File.Exists(FileName) Then
            While waiting
                Try
                    Dim fileId As Integer = FreeFile()
                    ' The open-and-close pair is only a probe; no data is read here.
                    FileOpen(fileId, FileName, OpenMode.Binary, OpenAccess.Read)
                    FileClose(fileId)
                    waiting = False
                Catch ex As Exception
                    waiting = True
                End Try
            End While
        Else
            MsgBox(FileName & " don't exist")
        End If
    End Sub

    ''' <summary>
    ''' Sizes the texture array of one tileset slot: slot 0 for the base layer, slot 1 when
    ''' tileSuperior is True (Convert.ToByte turns True into 1). The number of texture entries
    ''' follows the highest lettered variant file found: with _d present TileTexture is 0 To 3, with
    ''' _c highest 0 To 2, with _b highest 0 To 1, otherwise a single entry.
    ''' </summary>
    Public Sub RedimTileTexture(ByVal tileNum As UShort, Optional ByVal tileSuperior As Boolean = False)
        If NotValid(tileNum, GraphicFiles(MyTexture.Tileset).Max) Then Exit Sub
        ' ReDim Preserve keeps the other slot's contents while resizing; a call with tileSuperior
        ' False after one with True shrinks the array back to one slot and drops slot 1.
        ReDim Preserve Tex_Tileset(Convert.ToByte(tileSuperior))
        ' Checks run from _d downward, so the first hit decides the size; a lone _d file still
        ' yields four entries even if _b and _c are absent.
        If File.Exists($"{GetAppPath()}{GraphicsDir}{LoadGraphicPath(MyTexture.Tileset, tileNum)}_d.DSO") Then
            ReDim Tex_Tileset(Convert.ToByte(tileSuperior)).TileTexture(3)
        ElseIf File.Exists($"{GetAppPath()}{GraphicsDir}{LoadGraphicPath(MyTexture.Tileset, tileNum)}_c.DSO") Then
            ReDim Tex_Tileset(Convert.ToByte(tileSuperior)).TileTexture(2)
        ElseIf File.Exists($"{GetAppPath()}{GraphicsDir}{LoadGraphicPath(MyTexture.Tileset, tileNum)}_b.DSO") Then
            ReDim Tex_Tileset(Convert.ToByte(tileSuperior)).TileTexture(1)
        Else
            ReDim Tex_Tileset(Convert.ToByte(tileSuperior)).TileTexture(0)
        End If
    End Sub

    ''' <summary>
    ''' Prepares the client for the map it is moving to: clears old map state when the map changes,
    ''' loads tiles for tileTexture.x, and reuses the local map file when its revision equals
    ''' mapRevision. The outcome goes to the server through Send_NeedMap so it knows whether to send
    ''' map data. Returns True boxed as Object on success and False after reporting an exception.
    ''' </summary>
    Public Function LoadMapData(ByVal tileTexture As Vector2, ByVal oldMap As Integer, ByVal newMap As Integer, ByVal mapRevision As Integer) As Object
        Try
            ' Reloads of the same map keep the current map data; oldMap 0 means there is no
            ' previous map to clear.
            If oldMap > 0 And Not newMap = oldMap Then ClearMap()
            ' Temporary map state is cleared on every call, even when the map stays the same.
            ClearMapTemp()
            ' Tile loading errors are swallowed so a bad tileset does not stop the map handshake
            ' that follows.
            Try
                If tileTexture.x > 0 Then LoadAllTiles(tileTexture.x)
            Catch ex As Exception
            End Try
            ' needMap starts True and only a matching revision clears it, so a missing file or a
            ' mismatch both ask the server for the map.
            Dim needMap As Boolean = True
            Map.ID = newMap
            If FileExist(GetMapPath(newMap)) Then
                ' When oldMap equals newMap the file is not reread and the revision compared below
                ' is the one already held in Map.
                If Not oldMap = newMap Then Load_Map(newMap)
                ' Example: the local file has revision 4 and the server expects 4, so needMap
                ' becomes False and MapDatas True; if the server expects 5, the map is requested.
                ' A failed Load_Map leaves revision 0, which matches only an expected revision of
                ' 0.
                If Map.Revision = mapRevision Then
                    needMap = False
                    MapDatas = True
                    CheckMapEditor()
                End If
            End If
            ' Map-specific tutorials: map 12 shows tutorial 23 only while some quest slot holds
            ' quest 39 at task 6; maps 155 to 157 always show tutorial 22.
            Select Case newMap
                Case 12
                    For i = 1 To 255
                        ' Scans quest slots 1 To 255 and stops at the first match, so the tutorial
                        ' is created at most once per call.
                        If PlayerQuest(i).QuestNum = 39 And PlayerQuest(i).ActualTask = 6 Then
                            CreateTutorial(23)
                            Exit For
                        End If
                    Next
                Case 155 To 157
                    CreateTutorial(22)
            End Select
            ' Fonts are reinitialised and the status text set before replying, so the server reply
            ' is the last step on success.
            Init_Fonts()
            MapLoadStatus = "Mapa Verificado"
            Send_NeedMap(needMap)
            LoadMapData = True
        Catch ex As Exception
            Call GetExceptionInfo(ex)
            LoadMapData = False
        End Try
    End Function

    ''' <summary>
    ''' Reads a map file in binary mode, one field at a time; the order and declared types here
    ''' define the layout and must match what wrote the file, or every later field is misread. Tiles
    ''' are read column by column, x outer and y inner. Any read error closes the file and sets
    ''' Revision to 0. CacheMapSound runs on both outcomes.
    ''' </summary>
    Public Sub Load_Map(ByVal mapNum As UShort)
        Dim fileId As Integer
        Dim fileName As String = $"{GetAppPath()}\data files\maps\map{mapNum}.map"
        ' The old map is cleared before reading, so a failed read leaves a cleared map rather than
        ' the previous one.
        ClearMap()
        ' Waits until the file can be opened, so a map still being written is not read half done.
        WaitingForFile(fileName)
        Try
            fileId = FreeFile()
            FileOpen(fileId, fileName, OpenMode.Binary, OpenAccess.Read)
            FileGetObject(fileId, Map.Name)
            FileGetObject(fileId, Map.ESName)
            FileGetObject(fileId, Map.Region)
            FileGetObject(fileId, Map.Image)
            FileGetObject(fileId, Map.Revision)
            FileGetObject(fileId, Map.Moral)
            FileGetObject(fileId, Map.Up)
            FileGetObject(fileId, Map.Down)
            FileGetObject(fileId, Map.Left)
            FileGetObject(fileId, Map.Right)
            FileGetObject(fileId, Map.BootMap)
            FileGetObject(fileId, Map.BootX)
            FileGetObject(fileId, Map.BootY)
            ' MaxX and MaxY are inclusive upper bounds: a 20 by 15 map stores 19 and 14, and 20 ×
            ' 15 tile records follow.
            FileGetObject(fileId, Map.MaxX)
            FileGetObject(fileId, Map.MaxY)
            ReDim Map.Tile(Map.MaxX, Map.MaxY)
            For x As Integer = 0 To Map.MaxX
                For y As Integer = 0 To Map.MaxY
                    ' Eight values per tile in this fixed order; tile records are read back to
                    ' back with no separator.
                    FileGetObject(fileId, Map.Tile(x, y).Data1)
                    FileGetObject(fileId, Map.Tile(x, y).Data2)
                    FileGetObject(fileId, Map.Tile(x, y).Data3)
                    FileGetObject(fileId, Map.Tile(x, y).Data4)
                    FileGetObject(fileId, Map.Tile(x, y).DirBlock)
                    FileGetObject(fileId, Map.Tile(x, y).Type)
                    FileGetObject(fileId, Map.Tile(x, y).Topo)
                    FileGetObject(fileId, Map.Tile(x, y).DataTopo1)
                    ' Each tile of type 15 takes the first free environment timer slot (1 To 32,
                    ' free meaning tmr = 0) and gets a tmr from rand(1, 3); tmr 1, 2 and 3 give
                    ' rnd 250, 450 and 650. Once all 32 slots are taken, further type-15 tiles get
                    ' no timer.
                    If Map.Tile(x, y).Type = 15 Then
                        For i = 1 To 32
                            If tmrEnvinroment(i).tmr = 0 Then
                                tmrEnvinroment(i).X = x
                                tmrEnvinroment(i).Y = y
                                tmrEnvinroment(i).tmr = rand(1, 3)
                                Select Case tmrEnvinroment(i).tmr
                                    Case 1 : tmrEnvinroment(i).rnd = 250
                                    Case 2 : tmrEnvinroment(i).rnd = 450
                                    Case 3 : tmrEnvinroment(i).rnd = 650
                                End Select
                                Exit For
                            End If
                        Next
                    End If
                Next
            Next
            ' Records the first free timer slot after all tiles are placed; when every slot is
            ' taken, tmrEnvinromentIndex keeps its previous value.
            For i = 1 To 32
                If tmrEnvinroment(i).tmr = 0 Then
                    tmrEnvinromentIndex = i
                    Exit For
                End If
            Next
            ' Fifty NPC ids fill slots 1 To 50, the same range ClearMapNpcs resets.
            For i = 1 To 50
                FileGetObject(fileId, Map.Npc(i))
            Next
            ' Map-wide settings follow the NPC list; a new field has to be added at the same
            ' position in both this reader and the writer.
            FileGetObject(fileId, Map.Fog)
            FileGetObject(fileId, Map.FogOpacity)
            FileGetObject(fileId, Map.FogSpeed)
            FileGetObject(fileId, Map.tileA)
            FileGetObject(fileId, Map.tileB)
            FileGetObject(fileId, Map.DayNight)
            FileGetObject(fileId, Map.Parallax)
            FileGetObject(fileId, Map.ParallaxType)
            FileGetObject(fileId, Map.Ambience)
            FileGetObject(fileId, Map.NightAlpha)
            FileGetObject(fileId, Map.Instance_Max)
            FileGetObject(fileId, Map.MapCondition)
            FileGetObject(fileId, Map.Puzzle.A)
            FileGetObject(fileId, Map.Puzzle.B)
            FileGetObject(fileId, Map.Puzzle.C)
            FileGetObject(fileId, Map.Puzzle.D)
            FileGetObject(fileId, Map.Drill.A)
            FileGetObject(fileId, Map.Drill.B)
            FileGetObject(fileId, Map.Drill.C)
            FileGetObject(fileId, Map.Drill.D)
            FileGetObject(fileId, Map.tileOffset.x)
            FileGetObject(fileId, Map.tileOffset.y)
            FileGetObject(fileId, Map.BackgroundColor)
            FileGetObject(fileId, Map.PlayerStore)
            FileClose(fileId)
        Catch ex As Exception
            ' Closing on the error path releases the file number; Revision 0 makes the revision
            ' test in LoadMapData fail unless the expected revision is 0.
            FileClose(fileId)
            Map.Revision = 0
        End Try
        ' Map sounds are cached after the file is closed, whether or not the read succeeded.
        CacheMapSound()
    End Sub

    '///////////////////
    '// Extra Slot Item
    'Quando a acontece eventos no servidor, manda o index do array conforme joga no chat.
    'Para juntar com o nome para facilitar a escrita, aqui torna facil juntar o index com o valor
    'correto do item. Exceto itens de dropar que naturalmente foi criado para salvar como quantas
    'unidades daquele item existe.

    'Usado ate agora para:
    '   - Calaveras

    Public Function GetCalaverasType(ByVal itemId As UShort) As Byte

        ' Maps item 1 to the normal skull counter and item 150 to the bronze one; every other id
        ' returns Byte.MaxValue, which HasItem uses as the sign of a normal item.
        Select Case itemId
            Case 1, 150
                ' IIf returns Object; the chosen enum value is converted back to Byte on
                ' assignment.
                GetCalaverasType = IIf(itemId = 1, MySkulls.Normal, MySkulls.Bronze)
                Exit Function
        End Select

        GetCalaverasType = Byte.MaxValue
    End Function

    ' Gets the amount of a specific item the player has in inventory
    Public Function HasItem(ByVal itemId As UShort, ByVal Optional isCash As Boolean = False) As Long
        ' Counts an item held by the local player. With isCash it scans 400 cash slots; otherwise
        ' skull items read their counter and other items scan inventory slots 1 To 49. Stackable
        ' items sum their amounts, so slots with 20 and 5 give 25; a non-stackable item returns 1
        ' at its first match. Ids outside 1 To 2000 return 0.
        Dim C As Integer
        Dim value As Long
        Dim calavId As Long
        Try
            'Security system
            If Not itemId > 0 Or Not itemId <= 2000 Then Exit Function

            'For inventory and money
            If isCash Then
                ' GetCashInvItem packs the item id in x and the amount in y.
                For C = 1 To 400
                    If GetCashInvItem(C).x = itemId Then
                        If Item(itemId).Stackable Then
                            value = value + GetCashInvItem(C).y
                        Else
                            HasItem = 1
                            Exit Function
                        End If
                    End If
                Next
                'Administrative fake Stacking
                If value > 0 Then
                    HasItem = value
                    Exit Function
                Else
                    HasItem = 0
                End If
            Else
                ' calavId is a skull kind or Byte.MaxValue; the sentinel sends normal items on to
                ' the inventory scan.
                calavId = GetCalaverasType(itemId)
                If calavId <> Byte.MaxValue Then
                    'Give the object the skull quantity in bar
                    HasItem = PlayerCalaveras(calavId)
                Else
                    ' Only slots 1 To 49 are counted; stackable matches add GetInvItemValue, the
                    ' stored amount.
                    For C = 1 To 49
                        If GetInvItemNum(C) = itemId Then
                            If Item(itemId).Stackable Then
                                value = value + GetInvItemValue(C)
                            Else
                                HasItem = 1
                                Exit Function
                            End If
                        End If
                    Next
                    'Administrative fake Stacking
                    If value > 0 Then
                        HasItem = value
                        Exit Function
                    Else
                        HasItem = 0
                    End If
                End If
            End If
        Catch ex As Exception
            ' After an exception the error is reported and the function returns whatever HasItem
            ' held, which is 0 unless it was set before the failure.
            GetExceptionInfo(ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns the race label in Spanish when the client language is ES and in English otherwise;
    ''' race numbers other than 1 to 3 give vbNullString.
    ''' </summary>
    Public Function GetRaceName(ByVal RaceNum As Integer) As String
        GetRaceName = vbNullString
        Select Case RaceNum
            Case 1 : GetRaceName = IIf(modLanguage.GetClientLanguage = modLanguage.MyLanguage.ES, "Humano", "Human")
            Case 2 : GetRaceName = IIf(modLanguage.GetClientLanguage = modLanguage.MyLanguage.ES, "Lobo", "Wolf")
            Case 3 : GetRaceName = IIf(modLanguage.GetClientLanguage = modLanguage.MyLanguage.ES, "Zorro", "Fox")
        End Select
    End Function

    ''' <summary>
    ''' Derives race from class: classes 1 and 3 give race 1, 2 and 5 give 2, 4 and 6 give 3. Any
    ''' other class returns 0 and leaves getName as passed in. getName always receives the Spanish
    ''' label, unlike GetRaceName, which follows the client language.
    ''' </summary>
    Public Function GetPlayerRace(ByVal playerIndex As Integer, Optional ByRef getName As String = "") As Integer
        Dim sType As Integer
        'IsInClass
        Select Case Player(playerIndex).GetClass
            Case 1, 3
                getName = "Humano"
                sType = 1
            Case 2, 5
                getName = "Lobo"
                sType = 2
            Case 4, 6
                getName = "Zorro"
                sType = 3
        End Select
        GetPlayerRace = sType
    End Function

    ' :::::::::::::::::::::::::::::::
    Public Function GetPlayerCrafting(ByVal CraftingNum As UShort) As UShort
        ' :::::::::::::::::::::::::::::::
        GetPlayerCrafting = PlayerCraft(CraftingNum).active
    End Function

    ''' <summary>
    ''' Attack speed comes from the equipped weapon's Speed field; with no weapon (id 0) the
    ''' function falls back to 1000.
    ''' </summary>
    Public Function GetPlayerAttackSpeed(ByVal playerIndex As UShort) As Long
        Dim weaponSlot As UShort
        weaponSlot = Player(playerIndex).GetEquipmentId(Equipment.Weapon)
        If weaponSlot > 0 Then
            GetPlayerAttackSpeed = Item(weaponSlot).Speed
        Else
            GetPlayerAttackSpeed = 1000
        End If
    End Function

    ' :::::::::::::::::
    ' :: Sprite Dir ::
    ' :::::::::::::::::
    Public Function GetSpriteDir(ByVal Dir As Byte) As Byte
        ' Shifts a direction code by one step: 0 gives 1, 1 gives 2, 2 gives 3 and 3 wraps to 0.
        ' Any other input matches no case and returns 0.
        Select Case Dir
            Case 0 : GetSpriteDir = 1
            Case 1 : GetSpriteDir = 2
            Case 2 : GetSpriteDir = 3
            Case 3 : GetSpriteDir = 0
        End Select
    End Function

    ''' <summary>
    ''' Element chance for the local player, capped at 50. The base is the square root of the Spirit
    ''' share from GetStatPercent times a per-element factor: 40 percent Spirit with Fire gives
    ''' sqrt(420) ≈ 20.5, stored as 20 in the Integer result. Buff bonus and each equipped item's
    ''' ElementChance are then added. Elements without a case start from 0.
    ''' </summary>
    Public Function GetPlayerElementChance(ByVal ElementNum As Elements) As Integer
        Try
            ' Ids past Elements.Count - 1 return 0 before any stat lookups.
            If NotValid(ElementNum, Elements.Count - 1) Then
                Return 0
            End If

            ' The share is always taken for MyIndex, and it is held in a Byte, so GetStatPercent
            ' must return a value from 0 to 255.
            Dim SpiritPercent As Byte = GetStatPercent(MyIndex, Stats.Spirit)
            Select Case ElementNum
                Case Elements.Fire : GetPlayerElementChance = Math.Sqrt(SpiritPercent * 10.5)
                Case Elements.Ice : GetPlayerElementChance = Math.Sqrt(SpiritPercent * 17.5)
                Case Elements.Nature : GetPlayerElementChance = Math.Sqrt(SpiritPercent * 15)
                Case Elements.Electricity : GetPlayerElementChance = Math.Sqrt(SpiritPercent * 7.5)
            End Select
            ' GetBuffBonus counts buffs only for MyIndex, which is also the player this function
            ' works on.
            GetPlayerElementChance += GetBuffBonus(MyIndex, BuffType.elementChance)
            'Getting Element bonus in player equipped items
            For i = 1 To 16
                ' Empty slots give id 0, so Item(0) must exist with an ElementChance array sized
                ' by ClearItem for this loop to run without an exception.
                If Item(Player(MyIndex).GetEquipmentId(i)).ElementChance(ElementNum) > 0 Then
                    GetPlayerElementChance += Item(Player(MyIndex).GetEquipmentId(i)).ElementChance(ElementNum)
                End If
            Next
            ' The cap applies after all additions, so a base of 30 plus 25 from items still
            ' returns 50.
            If GetPlayerElementChance > 50 Then GetPlayerElementChance = 50
        Catch ex As Exception
            Call GetExceptionInfo(ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Element value for any playing player. Electricity scales sqrt(Spirit × 25) by 1 + level ×
    ''' 0.115, Nature uses sqrt(Spirit × 6) with the same level factor, other elements sqrt(Spirit ×
    ''' 25) with 1 + level × 0.1. Example: Spirit 16 at level 10 with Electricity gives 20 × 2.15 =
    ''' 43. Equipped item values and matching blessing buffs are then added.
    ''' </summary>
    Public Function GetPlayerElement(ByVal playerIndex As Integer, ByVal ElementNum As Elements) As Integer
        Try

            If Not IsPlaying(playerIndex) Then
                Return 0
            End If

            ' None and ids past the last element return 0, so only real elements reach the
            ' formulas.
            If ElementNum = Elements.None OrElse ElementNum > Elements.Count - 1 Then
                Return 0
            End If

            Select Case ElementNum
                Case Elements.Electricity
                    GetPlayerElement = Math.Sqrt(GetPlayerStat(playerIndex, Stats.Spirit) * 25) * (1.0 + Player(playerIndex).GetLevel() * 0.115)
                Case Elements.Nature
                    GetPlayerElement = Math.Sqrt(GetPlayerStat(playerIndex, Stats.Spirit) * 6) * (1.0 + Player(playerIndex).GetLevel() * 0.115)
                Case Else
                    GetPlayerElement = Math.Sqrt(GetPlayerStat(playerIndex, Stats.Spirit) * 25) * (1.0 + Player(playerIndex).GetLevel() * 0.1)
            End Select

            Dim equipmentIndex As UShort
            ' The loop variable is typed as Equipment so it passes straight to GetEquipmentId.
            For i As Equipment = 1 To 16
                equipmentIndex = Player(playerIndex).GetEquipmentId(i)
                If Item(equipmentIndex).Element(ElementNum) > 0 Then
                    GetPlayerElement += Item(equipmentIndex).Element(ElementNum)
                End If
            Next

            'Adding Buff element boosts what player is wearing
            For i = 1 To 15
                ' PlayerBuffs holds the local player's buffs, so blessing bonuses are added
                ' whichever playerIndex was asked for; each blessing adds its spell's Vital only
                ' when Selected equals the element.
                If PlayerBuffs(i).spellId > 0 Then
                    If Spell(PlayerBuffs(i).spellId).BuffType = BuffType.blessing Then
                        If Selected = ElementNum Then GetPlayerElement += Spell(PlayerBuffs(i).spellId).Vital
                    End If
                End If
            Next
        Catch ex As Exception
            Call GetExceptionInfo(ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Counts calendar days inclusively: the same date gives 1, and a BDate one day after ADate
    ''' gives 2. A BDate one day before ADate gives 0, and earlier dates go negative.
    ''' </summary>
    Public Function GetDayDifference(ByVal ADate As Date, ByVal BDate As Date) As Integer
        If IsNothing(ADate) OrElse IsNothing(BDate) Then Return 0

        ' DateDiff counts day boundaries crossed as a Long; the value is narrowed to Integer on
        ' return.
        Dim DaysBetween As Long = DateDiff(DateInterval.Day, ADate, BDate)

        Return DaysBetween + 1
    End Function

    ''' <summary>
    ''' Critical damage: magical damage from GetPlayerDamage, with the selected arrow's projectile
    ''' damage passed in for the local class-4 player, scaled by 1 + floor(sqrt(Agility)) × 0.025,
    ''' then equipment Critical values and critical-damage buffs are added. Example: Agility 100
    ''' gives factor 1.25. Index 0, indices past Player_HighIndex and class 3 return 0.
    ''' </summary>
    Public Function GetPlayerCritical(ByVal Index As Integer) As Integer
        Try
            'NPC Does not get the critital hit bonus
            If Index = 0 Or Index > Player_HighIndex Then
                Return 0
            End If

            ' Class 3 gets no critical damage; GetPlayerCriticalChance returns 0 for the same
            ' class.
            If CompareClass(Index, 3) Then
                Return 0
            End If

            Dim value As Integer
            ' The arrow bonus applies only to the local player because the arrow is chosen by
            ' Selected.
            If Index = MyIndex And CompareClass(Index, 4) Then
                value = Projectil(Item(PlayerClasses.Hunter.Arrow(Selected).Num).ProjecTil).Damage
            End If

            ' Agility is read from the player given by Index.
            Dim agili As UInteger = GetPlayerStat(Index, Stats.Agility)
            ' Int floors the root before scaling, so Agility 99 gives 9 × 0.025 and only Agility
            ' 100 reaches 10 × 0.025.
            GetPlayerCritical = GetPlayerDamage(Index, DamageType.Magical, value) * (1.0 + Int(Math.Sqrt(agili)) * 0.025)
            For i = 1 To 16
                If Item(Player(Index).GetEquipmentId(i)).Int(MyItemInt.Critical) > 0 Then
                    GetPlayerCritical += Item(Player(Index).GetEquipmentId(i)).Int(MyItemInt.Critical)
                End If
            Next
            'Adding Buff critical damage boosts what player is wearing
            GetPlayerCritical += GetBuffBonus(Index, BuffType.criticalDamage)
        Catch ex As Exception
            Call GetExceptionInfo(ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Critical chance is sqrt(Agility × 15) plus critical buffs: Agility 60 gives sqrt(900) = 30.
    ''' It uses the same early returns as GetPlayerCritical and has no upper cap.
    ''' </summary>
    Public Function GetPlayerCriticalChance(ByVal Index As Integer) As Integer
        Try
            If Index = 0 Or Index > Player_HighIndex Then
                Return 0
            End If

            'If class hinata, drunk hit do not make critical
            If CompareClass(Index, 3) Then
                Return 0
            End If

            ' 15I is an Integer literal; the root is rounded to Integer on assignment.
            GetPlayerCriticalChance = (Math.Sqrt(GetPlayerStat(Index, Stats.Agility) * 15I))
            'Adding Buff critical boosts what player is wearing
            GetPlayerCriticalChance += GetBuffBonus(Index, BuffType.critical)
        Catch ex As Exception
            Call GetExceptionInfo(ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Sums the Vital of active buffs (Timer &gt; 0) of the requested type across PlayerBuffs slots
    ''' 1 To 15. Buff data exists only for the local player, so any other Index returns 0. POISON
    ''' buffs match the filter but add nothing.
    ''' </summary>
    Public Function GetBuffBonus(ByVal Index As Integer, ByVal Buff As BuffType) As Integer
        Try
            If Index <> MyIndex Then Return 0

            For i = 1 To 15
                If PlayerBuffs(i).Timer > 0 And PlayerBuffs(i).Type = Buff Then
                    Select Case Buff
                        Case BuffType.POISON
                            'Types with needs 3 itens
                        Case Else
                            'Types with needs 2 itens
                            GetBuffBonus += PlayerBuffs(i).Vital
                    End Select
                End If
            Next
        Catch ex As Exception
            Call GetExceptionInfo(ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Effective stat: the base value from stats.all plus, unless OnlyStats, each equipped item's
    ''' Add_Stat and, for items with an Enhancement value, the stored upgrade bonus. LessEquip
    ''' leaves one slot out so a caller can compare stats without that item. Example: base 10, an
    ''' item adding 4 with an upgrade of 2 gives 16, or 10 with that slot left out.
    ''' </summary>
    Public Function GetPlayerStat(ByVal playerIndex As Integer, ByVal Stat As Stats, Optional ByVal LessEquip As Equipment = Equipment.None, Optional OnlyStats As Boolean = False) As Integer
        Try

            If Not IsPlaying(playerIndex) Then
                Return 0
            End If

            ' Stat indexes stats.all directly, so it must stay within the 0 To 6 array ClearPlayer
            ' allocates.
            GetPlayerStat = Player(playerIndex).stats.all(Stat)

            If Not OnlyStats Then
                'Amount that item adds or substracts to your character
                For i As Integer = 1 To 16
                    With Player(playerIndex).equipment.normal(i)
                        ' Slot ids of 0 or less are empty and skipped.
                        If .id <= 0 Then Continue For
                        If LessEquip <> Equipment.None And LessEquip = i Then Continue For    'Avisamos se queremos sacar o equipo que esta usando tu ataque para comparar
                        If Item(.id).Add_Stat(Stat) > 0 Then GetPlayerStat += Item(.id).Add_Stat(Stat) 'Fragmentos de item
                        ' upgrade is zero-based (0 To 5) while stat ids start at 1, hence Stat -
                        ' 1; IsNothing skips slots whose upgrade array was never allocated.
                        If Not IsNothing(.enhancement.upgrade) And Item(.id).Int(MyItemInt.Enhancement) > 0 Then GetPlayerStat += .enhancement.upgrade(Stat - 1) 'Upgrade ocasionador de enhance te da mais boost
                    End With
                Next
            End If

        Catch ex As NullReferenceException
            ' A null reference ends the function with whatever partial sum had been reached.
            Exit Function
        End Try
    End Function

    '/////////////////
    '/// Stat Percent
    Public Function GetStatPercent(ByVal Index As Integer, ByVal Stat As Stats) As Object
        ' Share of one stat in the sum of stats 1, 2, 3, 5 and 6 as a 0 to 100 value; stat 4 is
        ' left out of the total. Example: total 200 and Spirit 50 give (150 × 100) / 200 = 75, and
        ' 100 - 75 = 25. A player who is not playing gets a Byte 0; the Object return type means
        ' callers convert the value.
        Dim exp As Integer
        Dim expp As Integer
        Dim num As Integer
        Dim Total As Integer
        'Is player Playing?
        If Not IsPlaying(Index) Then
            Return CByte(0)
        End If
        'Add num
        For i = 1 To 6
            If i <> 4 Then Total = Total + GetPlayerStat(Index, i)
        Next
        'Total - Exp (Spirit - Exp /Spirit * 100)
        exp = Total - GetPlayerStat(Index, Stat)
        expp = exp * 100
        ' The / operator divides in floating point and the Integer assignment rounds half to even,
        ' so 33.5 becomes 34.
        num = expp / Total
        'return num
        GetStatPercent = 100 - num
    End Function


#Region "Get Player ..."

    ''' <summary>
    ''' Tile X of a player; indices outside 1 To MAX_PLAYERS or an unset Pos return 0.
    ''' </summary>
    Public Function GetPlayerX(ByVal playerIndex As UShort) As Integer
        Try
            If playerIndex > MAX_PLAYERS Or playerIndex <= 0 Then
                Return 0
            End If

            If IsNothing(Player(playerIndex).Pos) Then
                Return 0
            End If

            GetPlayerX = Player(playerIndex).Pos.x
        Catch ex As System.NullReferenceException
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Tile Y of a player; unlike GetPlayerX this checks IsPlaying, so a valid index that is not
    ''' playing gives 0 here while GetPlayerX may still return its X.
    ''' </summary>
    Public Function GetPlayerY(ByVal playerIndex As UShort) As Integer
        Try
            If Not IsPlaying(playerIndex) Then
                Return 0
            End If

            If IsNothing(Player(playerIndex).Pos) Then
                Exit Function
            End If

            GetPlayerY = Player(playerIndex).Pos.y
        Catch ex As System.NullReferenceException
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Pixel X for drawing: tile X × 32 plus the walk offset, minus half the amount by which one
    ''' frame (texture width / 21) exceeds 32. Example: a 1344-pixel texture has 64-pixel frames,
    ''' shifting 16, so tile 5 with no offset draws at 144. Bad indices, a missing texture or any
    ''' exception return 0.
    ''' </summary>
    Public Function GetPlayerScreenX(ByVal Index As Integer, ByVal MyTex As Texture) As Integer

        Dim x As Integer

        If Index > MAX_PLAYERS Or Index <= 0 Then
            Exit Function
        End If
        Try
            If IsNothing(MyTex) Then Exit Function
            ' CInt rounds the fractional centring: a 1000-pixel texture gives (47.6 - 32) / 2 ≈
            ' 7.8, so tile 5 draws at 152.
            x = CInt(GetPlayerX(Index) * 32 + Player(Index).GetOffset.x - ((MyTex.Size.X / 21 - 32) / 2))
        Catch ex As System.Exception
            Exit Function
        End Try
        GetPlayerScreenX = x
    End Function

    ''' <summary>
    ''' Pixel Y: tile Y × 32 plus the walk offset, raised by the amount one frame (texture height /
    ''' 4) exceeds 32. Example: a 256-pixel tall texture has 64-pixel rows, so tile 5 draws at 160 -
    ''' 32 = 128. Textures 32 pixels tall or less get no shift.
    ''' </summary>
    Public Function GetPlayerScreenY(ByVal Index As Integer, ByVal MyTex As Texture) As Integer

        Dim y As Integer

        If Index > MAX_PLAYERS Or Index <= 0 Then
            Exit Function
        End If
        Try
            If IsNothing(MyTex) Then Exit Function
            If MyTex.Size.Y > 32 Then
                y = CInt(GetPlayerY(Index) * 32 + Player(Index).GetOffset.y - ((MyTex.Size.Y / 4 - 32)))
            Else
                y = GetPlayerY(Index) * 32 + Player(Index).GetOffset.y
            End If
            GetPlayerScreenY = y
        Catch e As Exception
            GetPlayerScreenY = 0
        End Try
    End Function

    ''' <summary>
    ''' Only the upper bound is checked, so index 0 reads Player(0).
    ''' </summary>
    Public Function GetPlayerAccess(ByVal Index As Integer) As Byte
        If Index > MAX_PLAYERS Then
            Exit Function
        End If

        GetPlayerAccess = Player(Index).access
    End Function

    ''' <summary>
    ''' Reads the local spell slot table with no bounds check; an out-of-range slot throws.
    ''' </summary>
    Public Function GetPlayerSpell(ByVal splSlot As Byte) As UShort
        GetPlayerSpell = PlayerSpells(splSlot).Spell
    End Function

    ''' <summary>
    ''' Reads the card table with no bounds check; the caller keeps Slot in range.
    ''' </summary>
    Public Function GetPlayerCardLevel(ByVal Slot As Integer) As Integer
        GetPlayerCardLevel = PlayerCards(Slot).Level
    End Function

#End Region

#Region "Clear ..."

    ''' <summary>
    ''' Replaces an item definition with a new ItemRec and sizes its arrays: stat arrays 0 To 6 so
    ''' stat ids 1 To 6 index directly, element arrays by Elements.Count, and the string, UInt16 and
    ''' extra-stat arrays from GetEnumMax of their enums. Code such as GetPlayerElementChance reads
    ''' these arrays for Item(0), so the clear must run before those lookups.
    ''' </summary>
    Public Sub ClearItem(ByVal itemId As UShort)

        Item(itemId) = Nothing
        Item(itemId) = New ItemRec
        With Item(itemId)
            ReDim .Add_Stat(6)
            ReDim .Stat_Req(6)
            ReDim .ClassReq(6)
            ReDim .Element(Elements.Count - 1)
            ReDim .ElementChance(Elements.Count - 1)
            ReDim .VitalMode(2)
            ReDim .Int(20)
            ReDim .Bool(1)
            ReDim .stringList(GetEnumMax(Of ItemString))
            ReDim .UInt16(GetEnumMax(Of MyItemUInt16))
            ReDim .extraStat(GetEnumMax(Of _ItemExtraStat))

            .Name = ""
            .Desc = vbNullString

        End With

    End Sub

    ' [[[[[[[[[[[[[[[ Clear Resource Changed Action ]]]]]]]]]]]]]]]]
    Public Sub ClearChanged_Resource()

        ' The loop needs Resource_Changed to exist with at least 101 entries; afterwards the ReDim
        ' leaves it as exactly 0 To 100, all False, whatever size it had before.
        For i = 1 To 100
            Resource_Changed(i) = False
        Next

        ReDim Resource_Changed(100)

    End Sub
    ' :::::::::::::::::::::::::
    ' :: Clear Resource Type ::
    ' :::::::::::::::::::::::::
    Public Sub ClearResource(ByVal resourceId As UShort)

        ' New resource with 11 reward entries (0 To 10) and Int 0 To 4; names are set to Nothing
        ' rather than empty strings.
        Resource(resourceId) = Nothing
        Resource(resourceId) = New ResourceRec
        With Resource(resourceId)

            ' Clear Empty Name
            .Name = Nothing
            .SuccessMessage = Nothing

            ' Resource Reward
            ReDim .reward.all(10)
            ReDim .Int(4)

        End With

    End Sub

    ' :::::::::::::::::::::::
    ' :: Clear All Resource ::
    ' :::::::::::::::::::::::
    Public Sub ClearResources()

        ' Clears resource definitions 0 To 100, so the Resource array needs at least 101 entries.
        Dim i As Integer

        For i = 0 To 100
            ClearResource(i)
        Next

    End Sub

    ''' <summary>
    ''' Clears NPC definitions 0 To 500, so the Npc array needs at least 501 entries.
    ''' </summary>
    Public Sub ClearNpcs()

        Dim i As Integer
        For i = 0 To 500
            ClearNpc(i)
        Next

    End Sub

    ''' <summary>
    ''' New NPC definition with drop tables 0 To 16, spells 0 To 255, bool 0 To 28, int 0 To 23 and
    ''' single-entry Weakthan and Vec; Offset and Vec(0) get constructed zero vectors.
    ''' </summary>
    Public Sub ClearNpc(ByVal _npc As UShort)
        Npc(_npc) = New NpcRec
        Npc(_npc).name = "" : Npc(_npc).AttackSay = ""
        ReDim Npc(_npc).DropChance(16)
        ReDim Npc(_npc).DropItem(16)
        ReDim Npc(_npc).DropItemValue(16)
        ReDim Npc(_npc).Spell(255)
        ReDim Npc(_npc).element(Elements.Count - 1)
        ReDim Npc(_npc).bool(28)
        ReDim Npc(_npc).int(23)
        ReDim Npc(_npc).QuestList(5)
        ReDim Npc(_npc).ScriptList(5)
        ReDim Npc(_npc).Weakthan(0)
        Npc(_npc).Offset = New Vector2(0, 0)
        ReDim Npc(_npc).Vec(0)
        For i = 0 To 0
            Npc(_npc).Vec(i) = New Vector2(0, 0)
        Next
    End Sub

    ' :::::::::::::::::::::
    ' :: Clear Puzzle ::
    ' :::::::::::::::::::::
    Public Sub ClearPuzzle(ByVal Index As Integer)
        ' A new puzzle record with zero vectors and a 4 by 4 Cube grid (0 To 3 on both axes).
        Puzzle(Index) = New PuzzleRec
        Puzzle(Index).Name = ""
        Puzzle(Index).Point = New Vector2(0, 0)
        Puzzle(Index).Size = New Vector2(0, 0)
        Puzzle(Index).SwitchPos = New Vector2(0, 0)
        ReDim Puzzle(Index).Cube(3, 3)
    End Sub

    ' :::::::::::::::::::::
    ' :: Clear Animation ::
    ' :::::::::::::::::::::
    Public Sub ClearAnimation(ByVal Index As UShort)
        ' Two layers (0 To 1), each given a zero offset and an empty colour string.
        Dim i As Integer

        Animation(Index) = Nothing
        With Animation(Index)
            .Name = ""
            .Sound = ""
            ReDim .layer(1)
            For i = 0 To UBound(.layer)
                .layer(i).offset = New Vector2(0, 0)
                .layer(i).color = ""
            Next
        End With

    End Sub

    ' :::::::::::::::::::::
    ' :: Clear Spell
    ' :::::::::::::::::::::
    Public Sub ClearAllSpell()
        ' Clears spells 0 To 255.
        Dim i As Integer
        For i = 0 To 255
            ClearSpell(i)
        Next
    End Sub
    ''' <summary>
    ''' New spell with Int 0 To 13 and Bool 0 To 3.
    ''' </summary>
    Public Sub ClearSpell(ByVal Index As Integer)
        Spell(Index) = Nothing
        Spell(Index) = New SpellRec
        With Spell(Index)
            .Name = ""
            ReDim .Int(13)
            ReDim .Bool(3)
        End With
    End Sub

    ' Shop Cleanups
    Public Sub ClearShop(ByVal Index As Integer)
        ' New shop with TradeItem 0 To 36.
        Shop(Index) = Nothing
        Shop(Index) = New ShopRec
        Shop(Index).Name = ""
        ReDim Shop(Index).TradeItem(36)
    End Sub
    ''' <summary>
    ''' Clears shops 0 To 255.
    ''' </summary>
    Public Sub ClearAllShop()
        Dim i As Integer
        For i = 0 To 255
            ClearShop(i)
        Next
    End Sub
    ''' <summary>
    ''' Animation instance with two entries (0 To 1) in each parallel array, one per layer, matching
    ''' the two layers ClearAnimation allocates.
    ''' </summary>
    Public Sub ClearAnimInstance(ByVal Index As UShort)
        AnimInstance(Index) = Nothing
        With AnimInstance(Index)
            .MasterPos = New Vector2(0, 0)
            ReDim .Used(1)
            ReDim .Timer(1)
            ReDim .FrameIndex(1)
            ReDim .LoopIndex(1)
            ReDim .layer(1)
            ReDim .tempColor(1)
        End With
    End Sub
#End Region


#Region "Compress ..."
    ''' <summary>
    ''' GZip-compresses a byte array in memory. ms.ToArray is read after gs.Close because closing
    ''' the GZip stream writes the final block and trailer into ms; reading earlier would miss them.
    ''' MemoryStream.ToArray still works after the stream is closed.
    ''' </summary>
    Public Function Compress(ByVal b As Byte()) As Byte()
        Dim ms As New MemoryStream
        Dim gs As New GZipStream(ms, CompressionMode.Compress)
        gs.Write(b, 0, b.Length)
        gs.Flush()
        gs.Close()
        Compress = ms.ToArray
        gs.Close()
        gs.Dispose()
        ms.Close()
        ms.Dispose()
    End Function

    ''' <summary>
    ''' Inflates GZip data using its trailer, whose last four bytes hold the uncompressed length
    ''' modulo 2^32 in little-endian order, to size the output buffer before decoding. Input shorter
    ''' than four bytes fails at the Position assignment.
    ''' </summary>
    Public Function Decompress(ByVal Bytes As Byte()) As Byte()
        Dim mstream As New MemoryStream(Bytes)
        Dim gstream As New GZipStream(mstream, CompressionMode.Decompress)


        Dim tmp As Int32    '4 bytes, last 4 bytes of compressed file

        Dim tmpB(3) As Byte '4 bytes
        ' Reads the length field from the end, then rewinds so the GZip stream decodes from the
        ' header.
        mstream.Position = mstream.Length - 4
        mstream.Read(tmpB, 0, 4)
        mstream.Position = 0
        ' BitConverter uses the machine byte order, which matches the little-endian trailer on
        ' little-endian hosts; lengths of 2 GB or more come out negative as an Int32.
        tmp = BitConverter.ToInt32(tmpB, 0)     'les than 4Gb of size
        ' The extra 100 bytes leave room for the last 100-byte read request: a 250-byte payload
        ' gets a buffer of 0 To 350, reads land at offsets 0, 100 and 200, and the last returns
        ' 50.
        Dim data(tmp + 100) As Byte


        Dim BytesCount As Integer = 0
        Dim ReadLength As Integer = 0
        While True
            ' Each call asks for up to 100 bytes at the current offset; a return of 0 marks the
            ' end of the data.
            BytesCount = gstream.Read(data, ReadLength, 100)
            If (BytesCount = 0) Then Exit While
            ReadLength += BytesCount
        End While
        gstream.Close()
        gstream.Dispose()
        mstream.Close()
        mstream.Dispose()


        ' Copies exactly the bytes produced, dropping the slack, so the result length equals the
        ' decoded size.
        Dim d2(ReadLength - 1) As Byte
        Array.ConstrainedCopy(data, 0, d2, 0, ReadLength)
        Decompress = d2
    End Function
#End Region

#Region "Check Directories ..."

    ''' <summary>
    ''' Creates the client's data folder tree under the startup path when folders are missing. Dir
    ''' with the Directory attribute returns the matched name when the path exists and an empty
    ''' string otherwise, so each check compares that name in lower case with the expected folder
    ''' name.
    ''' </summary>
    Public Sub CheckDirectories()

        ' Media
        If LCase(Dir(Application.StartupPath & ("\data files"), FileAttribute.Directory)) <> "data files" Then
            MkDir(Application.StartupPath & "\data files")
        End If
        If LCase(Dir(Application.StartupPath & ("\data files\fonts"), FileAttribute.Directory)) <> "fonts" Then
            MkDir(Application.StartupPath & "\data files\fonts")
        End If
        If LCase(Dir(Application.StartupPath & ("\data files\graphics"), FileAttribute.Directory)) <> "graphics" Then
            MkDir(Application.StartupPath & "\data files\graphics")
        End If
        If LCase(Dir(Application.StartupPath & "\data files\maps", FileAttribute.Directory)) <> "maps" Then
            MkDir(Application.StartupPath & "\data files\maps")
        End If
        If LCase(Dir(Application.StartupPath & ("\data files\music"), FileAttribute.Directory)) <> "music" Then
            MkDir(Application.StartupPath & "\data files\music")
        End If
        If LCase(Dir(Application.StartupPath & "\data files\sound", FileAttribute.Directory)) <> "sound" Then
            MkDir(Application.StartupPath & "\data files\sound")
        End If

        ' Graphics
        If LCase(Dir(Application.StartupPath & ("\data files\graphics\animations"), FileAttribute.Directory)) <> "animations" Then
            MkDir(Application.StartupPath & "\data files\graphics\animations")
        End If
        If LCase(Dir(Application.StartupPath & "\data files\graphics\sprites", FileAttribute.Directory)) <> "sprites" Then
            MkDir(Application.StartupPath & "\data files\graphics\sprites")
        End If
        If LCase(Dir(Application.StartupPath & "\data files\graphics\gui", FileAttribute.Directory)) <> "gui" Then
            MkDir(Application.StartupPath & "\data files\graphics\gui")
        End If
        If LCase(Dir(Application.StartupPath & "\data files\graphics\icons", FileAttribute.Directory)) <> "icons" Then
            MkDir(Application.StartupPath & "\data files\graphics\icons")
        End If
        If LCase(Dir(Application.StartupPath & "\data files\graphics\sprites\paperdolls", FileAttribute.Directory)) <> "paperdolls" Then
            MkDir(Application.StartupPath & "\data files\graphics\sprites\paperdolls")
        End If

        ' New
        If LCase(Dir($"{Application.StartupPath}\data files\graphics\resources", FileAttribute.Directory)) <> "resources" Then
            MkDir($"{Application.StartupPath}\data files\graphics\resources")
        End If
        If LCase(Dir($"{Application.StartupPath}\data files\graphics\spellicons", FileAttribute.Directory)) <> "spellicons" Then
            MkDir($"{Application.StartupPath}\data files\graphics\spellicons")
        End If

        ' Tileset Dir
        If LCase(Dir(Application.StartupPath & "\data files\graphics\tilesets", FileAttribute.Directory)) <> "tilesets" Then
            MkDir(Application.StartupPath & "\data files\graphics\tilesets")
        End If
        ' UI Button
        If LCase(Dir(Application.StartupPath & "\data files\graphics\gui\buttons", FileAttribute.Directory)) <> "buttons" Then
            MkDir(Application.StartupPath & "\data files\graphics\gui\buttons")
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Moves Width one step toward MaxWidth: the step is 10 percent of the remaining gap and at
    ''' least 1. Example: Width 0 and MaxWidth 100 give 10, then 19, then 27; from 95 the step of
    ''' 0.5 rounds to 0 and is raised to 1. Equal values leave Width unchanged. MaxWidth is ByRef
    ''' but only read.
    ''' </summary>
    Sub SetBarWidth(ByRef MaxWidth As Long, ByRef Width As Long)
        Dim tmpWidth As Long

        If MaxWidth < Width Then
            ' The division yields a Double that is rounded when stored in the Long.
            tmpWidth = (Width - MaxWidth) / 100 * 10
            If tmpWidth < 1 Then tmpWidth = 1
            Width = Width - tmpWidth
        ElseIf MaxWidth > Width Then
            tmpWidth = (MaxWidth - Width) / 100 * 10
            If tmpWidth < 1 Then tmpWidth = 1
            Width = Width + tmpWidth
        End If
    End Sub

    'Pequeno fix
    Public Sub ClearProjectil(ByVal projectileId As UShort, ByVal playerProjectile As Byte)
        ' projectileId selects the player whose projectile slot playerProjectile is reset; a
        ' player without an allocated ProjecTil array is left alone.
        If IsNothing(Player(projectileId).ProjecTil) Then Exit Sub
        Player(projectileId).ProjecTil(playerProjectile) = Nothing
    End Sub

#Region " Clear Data "

    ''' <summary>
    ''' New condition with 151 lines (0 To 150), each holding Var and VarType arrays 0 To 5, a
    ''' single Bool entry and zero sprite frame and offset vectors.
    ''' </summary>
    Public Sub ClearCondition(ByVal conditionId As UShort)
        Condition(conditionId) = Nothing
        Condition(conditionId) = New ConditionRec
        With Condition(conditionId)
            ReDim .Line(0 To 150)
            ReDim .Bool(0)
            For N = 0 To 150
                ReDim .Line(N).Var(5)
                ReDim .Line(N).VarType(5)
            Next
            .Sprite.MyFrame = New Vector2(0, 0)
            .Sprite.Offset = New Vector2(0, 0)
        End With
    End Sub

    ''' <summary>
    ''' Item, ItemVal and Luck are parallel arrays of 11 entries each (0 To 10), so entry n of each
    ''' belongs together.
    ''' </summary>
    Public Sub ClearMapTopo(ByVal Index As Long)
        MapTopo(Index) = Nothing
        MapTopo(Index) = New MapTopoRec
        ReDim MapTopo(Index).Item(10)
        ReDim MapTopo(Index).ItemVal(10)
        ReDim MapTopo(Index).Luck(10)
    End Sub

    ' :::::::::::::::::
    ' :: Clear Projectile ::
    ' :::::::::::::::::
    Public Sub ClearProjectile(ByVal projectileId As Long)
        ' Projectile definition with Int 0 To 4; this is separate from ClearProjectil, which
        ' resets one slot on a player.
        Projectil(projectileId) = Nothing
        Projectil(projectileId) = New ProjectilRec
        ReDim Projectil(projectileId).Int(4)
    End Sub
#End Region

    ' :::::::::::::::::::
    ' :: Clear Windows ::
    ' :::::::::::::::::::
    Public Sub clearGUI(ByVal Index As Long)
        ' Resets the window record and the button record at the same index; Resized gets a zero
        ' vector.
        GUIWindow(Index) = Nothing
        GUIWindow(Index) = New GUIWindowRec
        With GUIWindow(Index)
            .Resized = New Vector2(0, 0)
        End With

        Buttons(Index) = Nothing
        Buttons(Index) = New ButtonRec
    End Sub

    ''' <summary>
    ''' XORs each character code with 111; applying it twice returns the input, so one function both
    ''' encodes and decodes. Example: A (65) becomes a full stop (46) and back. A Nothing input
    ''' fails inside the Try and returns Nothing.
    ''' </summary>
    Public Function XOREncDec(ByVal textToEncrypt As String) As String
        Try
            Dim sb As New StringBuilder(textToEncrypt)
            Dim key As Integer = 111
            Dim result As New StringBuilder(textToEncrypt.Length)
            Dim letter As Char
            For i As Integer = 0 To textToEncrypt.Length - 1
                letter = sb(i)
                ' Asc gives the character code and Chr turns the XOR result back into a character.
                letter = Chr(Asc(letter) Xor key)
                result.Append(letter)
            Next
            XOREncDec = result.ToString()
        Catch ex As Exception
            Call GetExceptionInfo(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Downloads Url as text and returns it as Object. On a WebException, when the .pfx file exists
    ''' in the app folder it returns 1 for version checks and False otherwise; without that file it
    ''' stops the connect timer, shows a message, calls DestroyGame and returns Nothing. Other
    ''' exception types are not caught here, and the WebClient is disposed in Finally on every path.
    ''' </summary>
    Public Function LoadFromWeb(ByVal Url As String, Optional ByVal isVersion As Boolean = False) As Object
        Dim wClient As New System.Net.WebClient()
        Dim pfx As String = $"{GetAppPath()}\vbdarkstory.pfx"
        Try
            Using data As New StreamReader(wClient.OpenRead(Url))
                LoadFromWeb = data.ReadToEnd
            End Using
        Catch ex As System.Net.WebException
            If FileExist(pfx) Then
                If isVersion Then
                    Return 1
                End If
                Return False
            End If

            frmMainGame.tmrConnect.Enabled = False
            MsgBox("Necesitas una conexion a internet para poder jugar DarkStory")
            DestroyGame()

            Return Nothing
        Finally
            wClient.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Ends every running process named Launcher so its executable can be replaced, then starts an
    ''' asynchronous download into the app folder; the method returns before the download finishes
    ''' and OnDownloadComplete runs afterwards.
    ''' </summary>
    Public Sub DownloadLauncher()
        Dim Client As New System.Net.WebClient
        Dim Url As String = "https://game-updates.example/downloads/update/Launcher.exe"

        Dim proc As Process() = Process.GetProcessesByName("Launcher")
        For Each p As Process In proc
            p.Kill()
        Next

        ' The handler is attached before the download starts, so a quick completion still reaches
        ' it.
        AddHandler Client.DownloadFileCompleted, AddressOf OnDownloadComplete
        Client.DownloadFileAsync(
            New Uri(Url),
            $"{GetAppPath()}\Launcher.exe")

    End Sub

    ''' <summary>
    ''' Runs when the async download ends; sets Options.Launcher to 2, the same value
    ''' Load_GameOptions writes as a default, and saves. A failure while saving stops the connect
    ''' timer and shuts the game down.
    ''' </summary>
    Private Sub OnDownloadComplete(sender As Object, e As AsyncCompletedEventArgs)
        Try
            Options.Launcher = 2
            Save_Options()
        Catch ex As Exception
            frmMainGame.tmrConnect.Enabled = False
            DestroyGame()
        End Try
    End Sub
#Region " Focus Using "

    ''' <summary>
    ''' Resets only the listed motion and launch fields of one NPC projectile to their defaults;
    ''' other fields keep their values. The ProjecTil array must already exist, which ClearMapNpc
    ''' sets up as 0 To 5.
    ''' </summary>
    Public Sub ClearNPCProjectil(ByVal mapNpcNum As Integer, ByVal npcProjectil As Integer)
        With MapNpc(mapNpcNum).ProjecTil(npcProjectil)
            .num = Nothing
            .TravelTime = Nothing
            .Direction = Nothing
            .X = Nothing
            .Y = Nothing
            .stateX = Nothing
            .stateY = Nothing
            .Launched = Nothing
        End With
    End Sub

    ''' <summary>
    ''' New quest with 11 items and tasks (0 To 10), RequiredClass 0 To 6 and two story strings.
    ''' Each task gets its own SpellReward (0 To 2), two start and end quotes set to empty strings,
    ''' two sprites and Int 0 To 3.
    ''' </summary>
    Public Sub ClearQuest(ByVal Index As UShort)
        Quest(Index) = Nothing
        Quest(Index) = New QuestRec
        With Quest(Index)
            ReDim .Item(10)
            ReDim .RequiredClass(6)
            ReDim .Task(10)
            ReDim .Story(1)
            For N = 0 To 1
                .Story(N) = ""
            Next N
            For N = 0 To 10
                ReDim .Task(N).SpellReward(2)
                ReDim .Task(N).StartQuote(1)
                ReDim .Task(N).EndQuote(1)
                ReDim .Task(N).Sprite(1)
                ReDim .Task(N).Int(3)
                For Z = 0 To 1
                    .Task(N).StartQuote(Z) = ""
                    .Task(N).EndQuote(Z) = ""
                Next Z
            Next N
            ReDim .Bool(0)
            .Name = ""
            .QuestLog = ""
        End With
    End Sub

    ''' <summary>
    ''' New moral record with bool 0 To 25 and int sized from GetEnumMax(Of _MapMoralBool).
    ''' </summary>
    Public Sub ClearMoral(ByVal index As UShort)
        Moral(index) = Nothing
        Moral(index) = New MoralRec
        With Moral(index)
            ReDim .bool(25)
            ReDim .int(GetEnumMax(Of _MapMoralBool))
        End With
    End Sub

    ''' <summary>
    ''' Clears frames 0 To 255; LoadFrames later fills 1 To 255.
    ''' </summary>
    Public Sub ClearFrames()
        Dim i As Long
        For i = 0 To 255
            ClearFrame(i)
        Next
    End Sub

    Public Sub ClearFrame(ByVal Index As Integer)
        Frames(Index) = Nothing
        Frames(Index) = New FramesRec
    End Sub

    ''' <summary>
    ''' ItemReq and ItemVal are parallel arrays of four entries (0 To 3).
    ''' </summary>
    Public Sub ClearCrafting(ByVal Index As Integer)
        Crafting(Index) = Nothing
        Crafting(Index) = New CraftingRec
        With Crafting(Index)
            ReDim .ItemReq(3)
            ReDim .ItemVal(3)
        End With
    End Sub

    ''' <summary>
    ''' Clears map animation sets 0 To 300; the loaders use 1 To 300.
    ''' </summary>
    Public Sub ClearMapAnimations()
        Dim i As Integer
        For i = 0 To 300
            ClearMapAnimation(i)
        Next
    End Sub

    ''' <summary>
    ''' Each set gets 26 entries (0 To 25) with zero CustomSize; the file format stores entries 1 To
    ''' 25 only, so entry 0 is never loaded or saved.
    ''' </summary>
    Public Sub ClearMapAnimation(ByVal Index As Integer)
        MapAnimation(Index) = Nothing
        MapAnimation(Index) = New MapAnimationRec
        With MapAnimation(Index)
            ReDim .Anim(25)
            For z = 0 To 25
                .Anim(z).CustomSize = New Vector2(0, 0)
            Next z
        End With
    End Sub

#End Region

#Region "File Patch"
    ''' <summary>
    ''' Loads window layouts from gui.cfg as JSON, creating an empty file first when it is missing.
    ''' Errors are reported, and GUIWindow keeps its previous value when LoadJSON throws, because
    ''' the assignment never happens.
    ''' </summary>
    Public Sub File_LoadUI()
        Try

            Dim filePath As String = $"{GetAppPath()}\data files\data\interface\gui.cfg"
            ' Dispose releases the stream File.Create returns, so the file is not held open when
            ' it is read next.
            If Not System.IO.File.Exists(path:=filePath) Then System.IO.File.Create(filePath).Dispose()
            GUIWindow = LoadJSON(Of GUIWindowRec())(filePath)
        Catch ex As Exception
            Call GetExceptionInfo(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes GUIWindow back to the same gui.cfg path File_LoadUI reads.
    ''' </summary>
    Public Sub File_SaveUI()
        Try
            Dim filePath As String = $"{GetAppPath()}\data files\data\interface\gui.cfg"
            If Not System.IO.File.Exists(path:=filePath) Then System.IO.File.Create(filePath).Dispose()
            SaveJSON(filePath, GUIWindow)
        Catch ex As Exception
            Call GetExceptionInfo(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as File_LoadUI for button layouts in button.cfg.
    ''' </summary>
    Public Sub File_LoadButton()
        Try
            Dim filePath As String = $"{GetAppPath()}\data files\data\interface\button.cfg"
            If Not System.IO.File.Exists(path:=filePath) Then System.IO.File.Create(filePath).Dispose()
            Buttons = LoadJSON(Of ButtonRec())(filePath)
        Catch ex As Exception
            Call GetExceptionInfo(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes Buttons to the button.cfg path File_LoadButton reads.
    ''' </summary>
    Public Sub File_SaveButton()
        Try
            Dim filePath As String = $"{GetAppPath()}\data files\data\interface\button.cfg"
            If Not System.IO.File.Exists(path:=filePath) Then System.IO.File.Create(filePath).Dispose()
            SaveJSON(filePath, Buttons)
        Catch ex As Exception
            Call GetExceptionInfo(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reads 35 light entries (1 To 35) in the order SaveLight writes them: name, offset x, offset
    ''' y, colour as a string, ratio and blink ratio. When the file is missing, SaveLight first
    ''' writes the current entries so the read has a file to open.
    ''' </summary>
    Public Sub LoadLight()
        Dim i As Int32
        Dim FileName As String
        Dim Str As String = vbNullString
        Try
            FileName = $"{GetAppPath()}\data files\data\lights.efx"
            Dim FileID As Integer

            If Not FileExist(FileName) Then SaveLight()

            FileID = FreeFile()
            FileOpen(FileID, FileName, OpenMode.Binary, OpenAccess.Read)

            For i = 1 To 35
                FileGetObject(FileID, Light(i).Name)
                ' OffSet is constructed before reading because x and y are read into it; without
                ' it the read would hit Nothing.
                Light(i).OffSet = New Vector2(0, 0)
                FileGetObject(FileID, Light(i).OffSet.x)
                FileGetObject(FileID, Light(i).OffSet.y)
                FileGetObject(FileID, Str)
                ' The colour is stored as text and converted with ConvStringToRGBA, the
                ' counterpart of ConvRGBAToString in SaveLight.
                Light(i).Color = ConvStringToRGBA(Str)
                FileGetObject(FileID, Light(i).Ratio)
                FileGetObject(FileID, Light(i).BlinkRatio)
            Next

            FileClose(FileID)
        Catch ex As Exception
            Call GetExceptionInfo(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the 35 lights in LoadLight's field order. The path is built from
    ''' Application.StartupPath while LoadLight uses GetAppPath; both must point to the same folder
    ''' for a saved file to be read back.
    ''' </summary>
    Public Sub SaveLight()
        Dim FileName As String = $"{Application.StartupPath}\data files\data\lights.efx"

        Dim FileID As Integer = FreeFile()
        Try

            FileOpen(FileID, FileName, OpenMode.Binary, OpenAccess.Write)

            For i = 1 To 35
                FilePutObject(FileID, Light(i).Name)
                FilePutObject(FileID, Light(i).OffSet.x)
                FilePutObject(FileID, Light(i).OffSet.y)
                FilePutObject(FileID, ConvRGBAToString(Light(i).Color))
                FilePutObject(FileID, Light(i).Ratio)
                FilePutObject(FileID, Light(i).BlinkRatio)
            Next

            FileClose(FileID)
        Catch ex As Exception
            Call GetExceptionInfo(ex)
        End Try
    End Sub

    ' :::::::::::::::::::
    ' :: Load Map Anim ::
    ' :::::::::::::::::::
    Public Sub LoadMapAnimation()
        ' For each map 1 To 300 reads map{i}.dat: 25 animation entries of 12 fields each, then the
        ' weather and earth fields and World. A missing file is written from the current in-memory
        ' set by SaveMapAnimation instead of being read. The field order must match
        ' SaveMapAnimation exactly.
        Dim i As Integer
        Dim X As Long
        Dim FileName As String
        For i = 1 To 300
            FileName = $"{Application.StartupPath}\data files\data\animations\map{i}.dat"
            Dim FileID As Integer

            ' FreeFile only returns the next unused file number, so taking one on the save path
            ' costs nothing.
            FileID = FreeFile()

            If Not FileExist(FileName) Then
                SaveMapAnimation(i)
            Else

                FileOpen(FileID, FileName, OpenMode.Binary, OpenAccess.Read)

                For X = 1 To 25
                    FileGetObject(FileID, MapAnimation(i).Anim(X).Sprite)
                    FileGetObject(FileID, MapAnimation(i).Anim(X).X)
                    FileGetObject(FileID, MapAnimation(i).Anim(X).Y)
                    FileGetObject(FileID, MapAnimation(i).Anim(X).Size)
                    FileGetObject(FileID, MapAnimation(i).Anim(X).Frames)
                    FileGetObject(FileID, MapAnimation(i).Anim(X).Layer)
                    FileGetObject(FileID, MapAnimation(i).Anim(X).Looop)
                    FileGetObject(FileID, MapAnimation(i).Anim(X).XOffset)
                    FileGetObject(FileID, MapAnimation(i).Anim(X).YOffset)
                    FileGetObject(FileID, MapAnimation(i).Anim(X).Transport)
                    FileGetObject(FileID, MapAnimation(i).Anim(X).CustomSize.x)
                    FileGetObject(FileID, MapAnimation(i).Anim(X).CustomSize.y)
                Next
                FileGetObject(FileID, MapAnimation(i).WeatherRate)
                FileGetObject(FileID, MapAnimation(i).WeatherSpeed)
                FileGetObject(FileID, MapAnimation(i).WeatherType)
                FileGetObject(FileID, MapAnimation(i).EarthType)
                FileGetObject(FileID, MapAnimation(i).EarthSprite1)
                FileGetObject(FileID, MapAnimation(i).EarthSprite2)
                FileGetObject(FileID, MapAnimation(i).EarthSprite3)
                FileGetObject(FileID, MapAnimation(i).World)

                FileClose(FileID)
            End If

        Next i
    End Sub

    ' :::::::::::::::::::
    ' :: Save Map Anim ::
    ' :::::::::::::::::::
    Public Sub SaveAllMapAnimation()
        ' Writes all 300 map animation files from memory.
        Dim i As Integer
        For i = 1 To 300
            SaveMapAnimation(i)
        Next
    End Sub

    ''' <summary>
    ''' Writes one map's animation file in the exact order LoadMapAnimation reads it; there is no
    ''' error handling, so a failure reaches the caller.
    ''' </summary>
    Public Sub SaveMapAnimation(ByVal Num As Integer)
        Dim FileName As String
        Dim X As Long

        FileName = $"{Application.StartupPath}\data files\data\animations\map{Num}.dat"
        Dim FileID As Integer

        FileID = FreeFile()

        FileOpen(FileID, FileName, OpenMode.Binary, OpenAccess.Write)

        For X = 1 To 25
            FilePutObject(FileID, MapAnimation(Num).Anim(X).Sprite)
            FilePutObject(FileID, MapAnimation(Num).Anim(X).X)
            FilePutObject(FileID, MapAnimation(Num).Anim(X).Y)
            FilePutObject(FileID, MapAnimation(Num).Anim(X).Size)
            FilePutObject(FileID, MapAnimation(Num).Anim(X).Frames)
            FilePutObject(FileID, MapAnimation(Num).Anim(X).Layer)
            FilePutObject(FileID, MapAnimation(Num).Anim(X).Looop)
            FilePutObject(FileID, MapAnimation(Num).Anim(X).XOffset)
            FilePutObject(FileID, MapAnimation(Num).Anim(X).YOffset)
            FilePutObject(FileID, MapAnimation(Num).Anim(X).Transport)
            FilePutObject(FileID, MapAnimation(Num).Anim(X).CustomSize.x)
            FilePutObject(FileID, MapAnimation(Num).Anim(X).CustomSize.y)
        Next
        FilePutObject(FileID, MapAnimation(Num).WeatherRate)
        FilePutObject(FileID, MapAnimation(Num).WeatherSpeed)
        FilePutObject(FileID, MapAnimation(Num).WeatherType)
        FilePutObject(FileID, MapAnimation(Num).EarthType)
        FilePutObject(FileID, MapAnimation(Num).EarthSprite1)
        FilePutObject(FileID, MapAnimation(Num).EarthSprite2)
        FilePutObject(FileID, MapAnimation(Num).EarthSprite3)
        FilePutObject(FileID, MapAnimation(Num).World)

        FileClose(FileID)

    End Sub

    ' :::::::::::::::::
    ' :: Load Font Custom ::
    ' :::::::::::::::::
    Public Sub LoadFileFont()
        ' Reads 20 fonts (1 To 20): name, sprite, separation, 256 glyph entries (0 To 255) and
        ' height, in SaveFileFont's order. A missing file is first written from the current
        ' FontData.
        Try
            If Not FileExist($"{GetAppPath()}\data files\data\fonts\font.dat") Then SaveFileFont()

            Dim I As Integer, J As Integer
            Dim fileName As String = $"{GetAppPath()}\data files\data\fonts\font.dat"
            Dim fileId As Integer = FreeFile()
            FileOpen(fileId, fileName, OpenMode.Binary, OpenAccess.Read)

            For I = 1 To 20
                FileGetObject(fileId, FontData(I).Name)
                FileGetObject(fileId, FontData(I).Sprite)
                FileGetObject(fileId, FontData(I).Separation)
                For J = 0 To 255
                    FileGetObject(fileId, FontData(I).Font(J))
                Next
                FileGetObject(fileId, FontData(I).Height)
            Next

            FileClose(fileId)
        Catch ex As Exception
            Call GetExceptionInfo(ex)
        End Try
    End Sub


    ' :::::::::::::::::
    ' :: Save Font Custom ::
    ' :::::::::::::::::
    Public Sub SaveFileFont()
        ' Writes FontData in the order LoadFileFont reads. There is no error handling here, so an
        ' open or write failure reaches the caller; when called from LoadFileFont it is caught and
        ' reported there.
        Dim filename As String = $"{GetAppPath()}\data files\data\fonts\font.dat"

        Dim fileId As Integer = FreeFile()
        FileOpen(fileId, filename, OpenMode.Binary, OpenAccess.Write)
        For i = 1 To 20
            FilePutObject(fileId, FontData(i).Name)
            FilePutObject(fileId, FontData(i).Sprite)
            FilePutObject(fileId, FontData(i).Separation)
            For j = 0 To 255
                FilePutObject(fileId, FontData(i).Font(j))
            Next
            FilePutObject(fileId, FontData(i).Height)
        Next

        FileClose(fileId)
    End Sub


    ' :::::::::::::::
    ' :: Load Frames ::
    ' :::::::::::::::
    Public Sub LoadFrames()
        ' CheckFrames runs first, then frame1.dat to frame255.dat are each opened and read in the
        ' order SaveFrames writes. There is no per-file error handling, so any failure reaches the
        ' caller.
        Dim FileName As String
        Dim FileID As Integer
        Dim i As Integer
        CheckFrames()

        For i = 1 To 255
            FileName = Application.StartupPath & "\data files\data\frames\frame" & i & ".dat"

            FileID = FreeFile()
            FileOpen(FileID, FileName, OpenMode.Binary, OpenAccess.Read)
            'Carga las frames
            FileGetObject(FileID, Frames(i).Name)
            FileGetObject(FileID, Frames(i).Pic)
            FileGetObject(FileID, Frames(i).PaperCheck)
            FileGetObject(FileID, Frames(i).Frame1)
            FileGetObject(FileID, Frames(i).Frame2)
            FileGetObject(FileID, Frames(i).Frame3)
            FileGetObject(FileID, Frames(i).Frame4)
            FileGetObject(FileID, Frames(i).Timer1)
            FileGetObject(FileID, Frames(i).Timer2)
            FileGetObject(FileID, Frames(i).Timer3)
            FileGetObject(FileID, Frames(i).Timer4)
            FileGetObject(FileID, Frames(i).PFrame1)
            FileGetObject(FileID, Frames(i).PFrame2)
            FileGetObject(FileID, Frames(i).PFrame3)
            FileGetObject(FileID, Frames(i).PFrame4)
            FileGetObject(FileID, Frames(i).Paperdoll)
            FileGetObject(FileID, Frames(i).Left1)
            FileGetObject(FileID, Frames(i).Left2)
            FileGetObject(FileID, Frames(i).Left3)
            FileGetObject(FileID, Frames(i).Left4)
            FileGetObject(FileID, Frames(i).KillPaperdoll)
            FileClose(FileID)
        Next i
    End Sub

    ''' <summary>
    ''' Writes one frame record in LoadFrames' field order, overwriting frame{FrameNum}.dat.
    ''' </summary>
    Public Sub SaveFrames(ByVal FrameNum As Integer)
        Dim FileName As String
        Dim FileID As Integer

        FileName = Application.StartupPath & "\data files\data\frames\frame" & FrameNum & ".dat"
        FileID = FreeFile()
        FileOpen(FileID, FileName, OpenMode.Binary, OpenAccess.Write)

        FilePutObject(FileID, Frames(FrameNum).Name)
        FilePutObject(FileID, Frames(FrameNum).Pic)
        FilePutObject(FileID, Frames(FrameNum).PaperCheck)
        FilePutObject(FileID, Frames(FrameNum).Frame1)
        FilePutObject(FileID, Frames(FrameNum).Frame2)
        FilePutObject(FileID, Frames(FrameNum).Frame3)
        FilePutObject(FileID, Frames(FrameNum).Frame4)
        FilePutObject(FileID, Frames(FrameNum).Timer1)
        FilePutObject(FileID, Frames(FrameNum).Timer2)
        FilePutObject(FileID, Frames(FrameNum).Timer3)
        FilePutObject(FileID, Frames(FrameNum).Timer4)
        FilePutObject(FileID, Frames(FrameNum).PFrame1)
        FilePutObject(FileID, Frames(FrameNum).PFrame2)
        FilePutObject(FileID, Frames(FrameNum).PFrame3)
        FilePutObject(FileID, Frames(FrameNum).PFrame4)
        FilePutObject(FileID, Frames(FrameNum).Paperdoll)
        FilePutObject(FileID, Frames(FrameNum).Left1)
        FilePutObject(FileID, Frames(FrameNum).Left2)
        FilePutObject(FileID, Frames(FrameNum).Left3)
        FilePutObject(FileID, Frames(FrameNum).Left4)
        FilePutObject(FileID, Frames(FrameNum).KillPaperdoll)
        FileClose(FileID)
    End Sub

#End Region

    ' :::::::::::::::::::::
    ' :: Load New Char
    ' :::::::::::::::::::::
    Public Sub LoadCharClass(ByVal Selected As Integer)
        ' Builds the character creation choices for class Selected: non-premium, named sprite,
        ' hair and hair tint entries are copied into compact arrays numbered from 1. Example: if
        ' sprites 1 and 3 qualify and 2 is premium, createChar.Sprite gets entries 1 and 2.
        ' Selections reset to 1; class 0 or a class past Max_Classes leaves createChar unchanged.
        If Selected = 0 Or Selected > Max_Classes Then Exit Sub

        ' The lists start at Nothing so ReDim Preserve builds them from scratch; a category with
        ' no qualifying entry stays Nothing.
        createChar.Sprite = Nothing
        createChar.Hair = Nothing
        createChar.HairTint = Nothing
        Dim i As Integer, a As Integer, b As Integer, c As Integer
        ' Load Sprites
        For i = 1 To UBound(Classes(Selected).Sprite)
            If Classes(Selected).Sprite(i).Premium = False And Classes(Selected).Sprite(i).Name <> vbNullString Then
                a = a + 1
                ' Preserve keeps entries already copied while the array grows by one; entry 0
                ' stays unused.
                ReDim Preserve createChar.Sprite(a)
                createChar.Sprite(a).Male = Classes(Selected).Sprite(i).Male
                createChar.Sprite(a).Female = Classes(Selected).Sprite(i).Female
                createChar.Sprite(a).MFace = Classes(Selected).Sprite(i).MFace
                createChar.Sprite(a).FFace = Classes(Selected).Sprite(i).FFace
            End If
        Next i
        For i = 1 To UBound(Classes(Selected).Hair)
            If Classes(Selected).Hair(i).Premium = False And Classes(Selected).Hair(i).Name <> vbNullString Then
                b = b + 1
                ReDim Preserve createChar.Hair(b)
                createChar.Hair(b).Male = Classes(Selected).Hair(i).Male
                createChar.Hair(b).Female = Classes(Selected).Hair(i).Female
            End If
        Next i
        For i = 1 To UBound(Classes(Selected).HairTint)
            If Classes(Selected).HairTint(i).Premium = False And Classes(Selected).HairTint(i).Name <> vbNullString Then
                c = c + 1
                ReDim Preserve createChar.HairTint(c)
                createChar.HairTint(c) = Classes(Selected).HairTint(i).Color
            End If
        Next i
        createChar.HairTintSelect = 1
        createChar.SpriteSelect = 1
        createChar.HairSelect = 1
    End Sub


    ''' <summary>
    ''' Loads demo images 1 To Max into Tex_Demo, reallocating the array first so earlier textures
    ''' are dropped. Each file goes through GetImageFromFile, is re-encoded as PNG in memory and
    ''' handed to an SFML Texture, the pattern every loader below repeats.
    ''' </summary>
    Public Sub LoadDemoTextures()
        Try
            ReDim Tex_Demo(GraphicFiles(MyTexture.demo).Max)
            ' General
            Dim i As Integer
            Dim filePath As String
            Dim image As Drawing.Bitmap
            For i = 1 To GraphicFiles(MyTexture.demo).Max
                filePath = $"{GetAppPath()}{GraphicsDir}GUI\demo\{i}.DSO"
                image = GetImageFromFile(ReadFile(filePath))

                Dim memoryFileStream As New MemoryStream()
                image.Save(memoryFileStream, Imaging.ImageFormat.Png)
                Tex_Demo(i) = New Texture(memoryFileStream)
                memoryFileStream.Dispose()
            Next
        Catch ex As Exception
            Call GetExceptionInfo(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Loads GIF textures only where the file exists and no texture is cached yet, so repeat calls
    ''' add only missing ones.
    ''' </summary>
    Public Sub LoadGifsTextures()
        Try
            Dim i As Integer
            Dim filePath As String
            Dim image As Drawing.Bitmap
            For i = 1 To GraphicFiles(MyTexture.Gif).Max
                filePath = $"{GetAppPath()}{GraphicsDir}GUI\gif\{i}.DSO"
                If System.IO.File.Exists(filePath) Then
                    If IsNothing(Tex_Gifs(i)) Then
                        image = GetImageFromFile(ReadFile(filePath))
                        Dim memoryFileStream As New MemoryStream()
                        image.Save(memoryFileStream, Imaging.ImageFormat.Png)
                        Tex_Gifs(i) = New Texture(memoryFileStream)
                        memoryFileStream.Dispose()
                    End If
                End If
            Next
        Catch ex As Exception
            Call GetExceptionInfo(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Loads misc textures 1 To Max with no existence check and no Try block, so an exception ends
    ''' the loop and reaches the caller.
    ''' </summary>
    Public Sub InitMisc()
        Dim i As Integer
        Dim image As Drawing.Bitmap
        Dim data As String = vbNullString
        Dim fileName As String = vbNullString
        For i = 1 To GraphicFiles(MyTexture.Misc).Max
            data = Nothing
            fileName = Application.StartupPath & "\data files\graphics\misc\" & i & ".DSO"
            data = ReadFile(fileName)
            image = GetImageFromFile(data)
            Dim memoryFileStream As New MemoryStream()
            image.Save(memoryFileStream, Imaging.ImageFormat.Png)
            Tex_Misc(i) = New Texture(memoryFileStream)
            memoryFileStream.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' Loads one item icon on demand and caches it, so later calls for the same number do nothing.
    ''' Only numbers above the icon Max are rejected. The decode goes through the shared TempBitmap.
    ''' </summary>
    Public Sub loadItemTexture(ByVal textureNum As UShort)
        If textureNum > GraphicFiles(MyTexture.item).Max Then Exit Sub
        If IsNothing(Tex_Item(textureNum)) Then
            Dim data As String
            Dim fileName As String

            data = vbNullString
            fileName = $"{Application.StartupPath}\data files\graphics\icons\{textureNum}.DSO"
            data = ReadFile(fileName)

            TempBitmap = GetImageFromFile(data)
            Dim memoryFileStream As New MemoryStream()

            TempBitmap.Save(memoryFileStream, Imaging.ImageFormat.Png)
            Tex_Item(textureNum) = New Texture(memoryFileStream)
            memoryFileStream.Dispose()

        End If
    End Sub

    ' :::::::::::::::::::::::::::::
    ' :: Initialize Mount Graphics ::
    ' :::::::::::::::::::::::::::::
    Public Sub init_Mounts()

        ' Loads each mount's base sprite and its _h hover variant; # in the pattern is replaced by
        ' the number, so mount 5 uses 5.DSO and 5_h.DSO. Missing files are skipped and leave their
        ' slot as it was.
        Dim PicFileName As String, image As Drawing.Bitmap
        Dim filename(1) As String
        Try

            filename = {"#", "#_h"}

            For j = 0 To UBound(filename)
                For i = 1 To GraphicFiles(MyTexture.mount).Max
                    PicFileName = $"{Application.StartupPath}{GraphicsDir}sprites\sprite_mount\{filename(j).Replace("#", i)}.DSO"

                    If Not System.IO.File.Exists(path:=PicFileName) Then Continue For

                    Using memoryFileStream As New MemoryStream
                        image = GetImageFromFile(ReadFile(PicFileName))
                        image.Save(memoryFileStream, Imaging.ImageFormat.Png)
                        Select Case filename(j)
                            Case "#" : Tex_Mount(i).sprite = New Texture(memoryFileStream)
                            Case Else : Tex_Mount(i).hover = New Texture(memoryFileStream)
                        End Select
                        memoryFileStream.Dispose()
                    End Using
                Next i
            Next j
        Catch ex As Exception
            Call GetExceptionInfo(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Loads player body and _head textures for numbers 1 To the Player max, then _b portraits into
    ''' Tex_CustomPlayer using the PlayerPortrait max. Missing files are skipped, so gaps keep any
    ''' earlier texture.
    ''' </summary>
    Public Sub InitPlayers()

        ' Character
        Dim PicFileName As String, image As Drawing.Bitmap
        Dim filename(1) As String
        Try

            filename(0) = ""
            filename(1) = "_head"

            ' Load Characters
            For j = 0 To UBound(filename)
                For i = 1 To GraphicFiles(MyTexture.Player).Max
                    PicFileName = $"{Application.StartupPath}{GraphicsDir}sprites\sprite_player\{i}{filename(j)}.DSO"

                    If Not System.IO.File.Exists(path:=PicFileName) Then Continue For

                    Using memoryFileStream As New MemoryStream
                        image = GetImageFromFile(ReadFile(PicFileName))
                        image.Save(memoryFileStream, Imaging.ImageFormat.Png)
                        Select Case filename(j)
                            Case ""
                                Tex_Player(i).body = New Texture(memoryFileStream)
                            Case Else
                                Tex_Player(i).head = New Texture(memoryFileStream)
                        End Select
                        memoryFileStream.Dispose()
                    End Using
                Next i
            Next j
            For i = 1 To GraphicFiles(MyTexture.PlayerPortrait).Max
                PicFileName = $"{Application.StartupPath}{GraphicsDir}sprites\sprite_player\{i}_b.DSO"

                If Not System.IO.File.Exists(path:=PicFileName) Then Continue For

                Using memoryFileStream As New MemoryStream
                    image = GetImageFromFile(ReadFile(PicFileName))
                    image.Save(memoryFileStream, Imaging.ImageFormat.Png)
                    Tex_CustomPlayer(i) = New Texture(memoryFileStream)
                    memoryFileStream.Dispose()
                End Using
            Next i

        Catch ex As Exception
            Call GetExceptionInfo(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Loads base and _b hair textures, skipping numbers already cached and files that are missing.
    ''' loadingTextures is incremented after the Try block, so it counts the call even when loading
    ''' fails.
    ''' </summary>
    Public Sub initHairs()
        'Hairs
        Dim PicFileName As String
        Dim image As Drawing.Bitmap
        Dim filename(1) As String
        Dim i As Integer
        Try
            filename(0) = ""
            filename(1) = "_b"

            For i = 1 To GraphicFiles(MyTexture.hair).Max
                For j = 0 To 1
                    PicFileName = $"{GetAppPath()}{GraphicsDir}sprites\sprite_hair\{i}{filename(j)}.DSO"
                    ' check we've got the file, then load it and render it
                    If j = 0 Then
                        ' Continue For here skips only this variant, not the whole hair number.
                        If Not IsNothing(Tex_Hair(i)) Then Continue For
                    Else
                        If Not IsNothing(Tex_CustomHair(i)) Then Continue For
                    End If
                    If FileExist(PicFileName) Then
                        image = GetImageFromFile(ReadFile(PicFileName))
                        Dim memoryFileStream As New MemoryStream()
                        image.Save(memoryFileStream, Imaging.ImageFormat.Png)

                        If j = 0 Then
                            ' Regular hair
                            Tex_Hair(i) = New Texture(memoryFileStream)
                        Else
                            ' Custom hair file
                            Tex_CustomHair(i) = New Texture(memoryFileStream)
                        End If
                        memoryFileStream.Dispose()
                    End If
                Next
            Next

        Catch ex As Exception
            Call GetExceptionInfo(ex)
        End Try
        loadingTextures = loadingTextures + 1
    End Sub

    ' :::::::::::::::::::::
    ' :: Buttons Textures ::
    ' :::::::::::::::::::::
    Public Sub initButtons()
        ' Buttons
        Dim i As Integer, dirSuffix As String() = {"", "_h", "_c"}
        ' Loads three textures per button, with suffixes none, _h and _c for default, hovering and
        ' current. n indexes dirSuffix directly, so TextureButtonType must run default, hovering,
        ' current as 0, 1, 2. Files are read without an existence check.
        Dim n As Integer
        For n = TextureButtonType.default To TextureButtonType.current
            For i = 1 To GraphicFiles(MyTexture.Button).Max
                Dim myTextures As Texture() = {Tex_Buttons(i), Tex_Buttons_H(i), Tex_Buttons_C(i)}
                Dim fileData As String = Nothing
                ' The suffix comes from n, so each pass of the outer loop fills one of the three
                ' texture arrays for every button.
                Dim fileName As String = $"{GetAppPath()}{GraphicsDir}GUI\buttons\{i}{dirSuffix((n))}.DSO"
                fileData = ReadFile(fileName)
                TempBitmap = GetImageFromFile(fileData)
                Dim memoryFileStream As New MemoryStream()

                TempBitmap.Save(memoryFileStream, Imaging.ImageFormat.Png)

                Select Case n
                    Case TextureButtonType.default
                        Tex_Buttons(i) = New Texture(memoryFileStream)
                    Case TextureButtonType.hovering
                        Tex_Buttons_H(i) = New Texture(memoryFileStream)
                    Case TextureButtonType.current
                        Tex_Buttons_C(i) = New Texture(memoryFileStream)
                End Select

                memoryFileStream.Dispose()
            Next
        Next
    End Sub
    'Refaz com bitMap to evitar a criacao de um novo arquivo
    Public Function BitMapToTexture(ByRef _texture As Texture, ByVal _textureFile As String) As Boolean
        ' Builds a texture from the string GetImageFromFile accepts, which other loaders take from
        ' ReadFile, via an in-memory PNG, and stores it in the ByRef _texture before returning
        ' True. An empty string returns False without touching _texture; errors are reported and
        ' return False.
        Try
            If String.IsNullOrEmpty(_textureFile) Then
                Return False
            End If
            Using bitmapOriginal As New Bitmap(GetImageFromFile(_textureFile))
                Using msLogo As New IO.MemoryStream()
                    bitmapOriginal.Save(msLogo, Imaging.ImageFormat.Png)
                    _texture = New Texture(msLogo)
                End Using
                bitmapOriginal.Dispose()

            End Using
            Return True
        Catch ex As Exception
            Call GetExceptionInfo(ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Fills MapRegion 0 To 70 with each region's Spanish label in name(0) and English label in
    ''' name(1), its music file, loop settings, fog and night alpha. Fields a case does not assign
    ''' keep whatever MapRegion held. It ends by copying the current map's night alpha, so
    ''' Map.Region must be valid and MapRegion must have 71 entries.
    ''' </summary>
    Public Sub LoadMapRegion(ByVal filename As String)
        Dim i As Integer

        For i = 0 To 70
            Select Case i
                Case _MapRegion.seldomValley
                    MapRegion(i).name(0) = "Valle Seldom"
                    MapRegion(i).name(1) = "Seldom Valley"
                    MapRegion(i).music.name = "bgm_valleseldom.ASM"
                    MapRegion(i).music.loopeable = True
                    ' StartPoint and EndPoint are set together with loopeable True in most
                    ' regions; a few regions set loopeable False without points, and witchHouse
                    ' sets points with loopeable False.
                    MapRegion(i).music.StartPoint = 11700
                    MapRegion(i).music.EndPoint = 130940
                    MapRegion(i).fog.Sprite = 1
                    MapRegion(i).fog.Speed = 235
                    MapRegion(i).fog.Alpha = 235
                    MapRegion(i).Sunlight = True
                    MapRegion(i).Night.Alpha = 160
                Case _MapRegion.masterGumby
                    MapRegion(i).name(0) = "Zona de Jefe"
                    MapRegion(i).name(1) = "Boss Zone"
                    MapRegion(i).music.name = "bgm_masterGumby.ASM"
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 1850
                    MapRegion(i).music.EndPoint = 129520
                    MapRegion(i).fog.Sprite = 23
                    MapRegion(i).fog.Speed = 210
                    MapRegion(i).fog.Alpha = 225
                    MapRegion(i).Night.Alpha = 160
                Case _MapRegion.moleRefuge
                    MapRegion(i).name(0) = "Refugio de los Topos"
                    MapRegion(i).name(1) = "Mole's Refuge"
                    MapRegion(i).music.name = "bgm_refugiotopos.ASM"
                    MapRegion(i).music.loopeable = False
                    MapRegion(i).fog.Sprite = 11
                    MapRegion(i).fog.Alpha = 225
                    MapRegion(i).fog.Speed = 150
                    MapRegion(i).Night.Alpha = 130
                Case _MapRegion.gardhamCamp
                    MapRegion(i).name(0) = "Gardham"
                    MapRegion(i).name(1) = "Gardham"
                    MapRegion(i).music.name = "bgm_campamentoGardham.ASM"
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 1220
                    MapRegion(i).music.EndPoint = 135570
                    MapRegion(i).fog.Sprite = 1
                    MapRegion(i).fog.Speed = 220
                    MapRegion(i).fog.Alpha = 235
                    MapRegion(i).Night.Alpha = 200
                Case _MapRegion.klokdumTown
                    MapRegion(i).name(0) = "Bosque Klokdum"
                    MapRegion(i).name(1) = "Klokdum Forest"
                    MapRegion(i).music.name = "bgm_ciudadKlokdum.ASM"
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 19660
                    MapRegion(i).music.EndPoint = 107300
                    MapRegion(i).fog.Sprite = 1
                    MapRegion(i).fog.Speed = 235
                    MapRegion(i).fog.Alpha = 235
                    MapRegion(i).Sunlight = True
                    MapRegion(i).Night.Alpha = 160
                Case _MapRegion.darkStory
                    MapRegion(i).name(0) = "DarkStory"
                    MapRegion(i).name(1) = "DarkStory"
                    MapRegion(i).music.name = "bgm_darkstory.ASM"
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 5010
                    MapRegion(i).music.EndPoint = 101870
                Case _MapRegion.tavenCave
                    MapRegion(i).name(0) = "Cueva Taven"
                    MapRegion(i).name(1) = "Taven Cave"
                    MapRegion(i).music.name = "bgm_cuevaTaven.ASM"
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 6350
                    MapRegion(i).music.EndPoint = 170540
                    MapRegion(i).fog.Sprite = 23
                    MapRegion(i).fog.Speed = 210
                    MapRegion(i).fog.Alpha = 225
                    MapRegion(i).Night.Alpha = 160
                Case _MapRegion.halloweenTower
                    MapRegion(i).name(0) = "Halloween"
                    MapRegion(i).name(1) = "Halloween"
                    MapRegion(i).music.name = "bgm_torreHalloween.ASM"
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 4480
                    MapRegion(i).music.EndPoint = 259840
                Case _MapRegion.christmas
                    MapRegion(i).name(0) = "Snowylandia"
                    MapRegion(i).name(1) = "Snowyland"
                    MapRegion(i).music.name = "bgm_navidad.ASM"
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 34490
                    MapRegion(i).music.EndPoint = 162400
                    MapRegion(i).fog.Sprite = 1
                    MapRegion(i).fog.Speed = 220
                    MapRegion(i).fog.Alpha = 235
                    MapRegion(i).Night.Alpha = 200
                ' Only the labels are set here; music and fog keep their previous values.
                Case _MapRegion.none
                    MapRegion(i).name(0) = "Ninguno"
                    MapRegion(i).name(1) = "Nothing"
                ' An empty music name marks this region as silent.
                Case _MapRegion.noMusic
                    MapRegion(i).name(0) = "Sin música"
                    MapRegion(i).name(1) = "No Music"
                    MapRegion(i).music.name = ""
                Case _MapRegion.inSeldom
                    MapRegion(i).name(0) = "Hogar en Seldom"
                    MapRegion(i).name(1) = "Seldom Indoor"
                    MapRegion(i).music.name = "bgm_aldeaSeldom.ASM"
                Case _MapRegion.inKlokdum
                    MapRegion(i).name(0) = "Hogar en Klokdum"
                    MapRegion(i).name(1) = "Klokdum Indoor"
                    MapRegion(i).music.name = "bgm_ciudadKlokdum.ASM"
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 19660
                    MapRegion(i).music.EndPoint = 107300
                Case _MapRegion.inGardham
                    MapRegion(i).name(0) = "Hogar en Gardham"
                    MapRegion(i).name(1) = "Gardham Indoor"
                    MapRegion(i).music.name = "bgm_campamentoGardham.ASM"
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 1220
                    MapRegion(i).music.EndPoint = 135570
                Case _MapRegion.esiaCity
                    MapRegion(i).name(0) = "Ciudad Esia"
                    MapRegion(i).name(1) = "Esia City"
                    MapRegion(i).music.name = "bgm_ciudadEsia.ASM"
                    MapRegion(i).fog.Sprite = 1
                    MapRegion(i).fog.Speed = 235
                    MapRegion(i).fog.Alpha = 235
                    MapRegion(i).Sunlight = True
                    MapRegion(i).Night.Alpha = 160
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 3820
                    MapRegion(i).music.EndPoint = 154160
                Case _MapRegion.esiaValley
                    MapRegion(i).name(0) = "Valle Esia"
                    MapRegion(i).name(1) = "Esia Valley"
                    MapRegion(i).music.name = "bgm_valleEsia.ASM"
                    MapRegion(i).Sunlight = True
                    MapRegion(i).fog.Sprite = 21
                    MapRegion(i).fog.Speed = 200
                    MapRegion(i).fog.Alpha = 225
                    MapRegion(i).Night.Alpha = 210
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 5180
                    MapRegion(i).music.EndPoint = 192590
                Case _MapRegion.blufanForest
                    MapRegion(i).name(0) = "Bosque Blufan"
                    MapRegion(i).name(1) = "Blufan Forest"
                    MapRegion(i).music.name = "bgm_bosqueBlufan.ASM"
                    MapRegion(i).fog.Sprite = 3
                    MapRegion(i).fog.Alpha = 230
                    MapRegion(i).fog.Speed = 200
                    MapRegion(i).Sunlight = False
                    MapRegion(i).Night.Alpha = 180
                    MapRegion(i).music.loopeable = False
                Case _MapRegion.terionCity
                    MapRegion(i).name(0) = "Ciudad Terion"
                    MapRegion(i).name(1) = "Terion City"
                    MapRegion(i).Sunlight = True
                    MapRegion(i).fog.Sprite = 6
                    MapRegion(i).fog.Speed = 200
                    MapRegion(i).fog.Alpha = 220
                    MapRegion(i).Night.Alpha = 160
                    MapRegion(i).music.name = "bgm_ciudadTerion.ASM"
                Case _MapRegion.rokkunMountain
                    MapRegion(i).name(0) = "Montaña Rokkun"
                    MapRegion(i).name(1) = "Rokkun Mountain"
                    MapRegion(i).music.name = "bgm_montanaRokkun.ASM"
                    MapRegion(i).fog.Sprite = 5
                    MapRegion(i).fog.Alpha = 225
                    MapRegion(i).fog.Speed = 190
                    MapRegion(i).Night.Alpha = 150
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 29630
                    MapRegion(i).music.EndPoint = 108710
                Case _MapRegion.lardumSwamp
                    MapRegion(i).name(0) = "Pantano Lardum"
                    MapRegion(i).name(1) = "Lardum Swamp"
                    MapRegion(i).music.name = "bgm_pantanoLardum.ASM"
                    MapRegion(i).fog.Sprite = 1
                    MapRegion(i).fog.Alpha = 230
                    MapRegion(i).fog.Speed = 230
                    MapRegion(i).Night.Alpha = 150
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 4220
                    MapRegion(i).music.EndPoint = 96440
                Case _MapRegion.arkanosHawk
                    MapRegion(i).name(0) = "Halcón Heráldico"
                    MapRegion(i).name(1) = "Heraldic Hawk"
                    MapRegion(i).music.name = "bgm_arkanos.ASM"
                    MapRegion(i).Sunlight = False
                    MapRegion(i).music.loopeable = False
                Case _MapRegion.inTerion
                    MapRegion(i).name(0) = "Hogar en Terion"
                    MapRegion(i).name(1) = "Terion Indoor"
                    MapRegion(i).music.name = "bgm_ciudadTerion.ASM"
                    MapRegion(i).Sunlight = False
                Case _MapRegion.esiaBeach
                    MapRegion(i).name(0) = "Playa de Esia"
                    MapRegion(i).name(1) = "Esia Beach"
                    MapRegion(i).music.name = "bgm_playasEsia.ASM"
                    MapRegion(i).Sunlight = True
                    MapRegion(i).Night.Alpha = 150
                    MapRegion(i).fog.Sprite = 1
                    MapRegion(i).fog.Speed = 104
                    MapRegion(i).fog.Alpha = 235
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 2100
                    MapRegion(i).music.EndPoint = 150090
                Case _MapRegion.gaiaCave
                    MapRegion(i).name(0) = "Cueva Gaia"
                    MapRegion(i).name(1) = "Gaia Cave"
                    MapRegion(i).music.name = "bgm_cuevaGaia.ASM"
                    MapRegion(i).fog.Sprite = 23
                    MapRegion(i).fog.Speed = 210
                    MapRegion(i).fog.Alpha = 225
                    MapRegion(i).Night.Alpha = 160
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 6000
                    MapRegion(i).music.EndPoint = 125940
                Case _MapRegion.inEsia
                    MapRegion(i).name(0) = "Hogar en Esia"
                    MapRegion(i).name(1) = "Esia Indoor"
                    MapRegion(i).music.name = "bgm_ciudadEsia.ASM"
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 5350
                    MapRegion(i).music.EndPoint = 192730
                Case _MapRegion.chavinColliseum
                    MapRegion(i).name(0) = "Coliseo Chavín"
                    MapRegion(i).name(1) = "Chavin Coliseum"
                    MapRegion(i).music.name = "bgm_coliseoChavin.ASM"
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 2890
                    MapRegion(i).music.EndPoint = 118120
                Case _MapRegion.premiumShop
                    MapRegion(i).name(0) = "Tienda del Fantasma"
                    MapRegion(i).name(1) = "Ghost Shop"
                    MapRegion(i).music.name = "bgm_tiendaFantasma.ASM"
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 3290
                    MapRegion(i).music.EndPoint = 88160
                Case _MapRegion.hawksTemple
                    MapRegion(i).name(0) = "Templo de los Halcones"
                    MapRegion(i).name(1) = "Temple Of Hawks"
                    MapRegion(i).music.name = "bgm_temploHalcones.ASM"
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 2720
                    MapRegion(i).music.EndPoint = 117130
                Case _MapRegion.goldumForest
                    MapRegion(i).name(0) = "Bosque Goldum"
                    MapRegion(i).name(1) = "Goldum Forest"
                    MapRegion(i).music.name = "bgm_bosquegoldum.ASM"
                    MapRegion(i).music.loopeable = False
                    MapRegion(i).fog.Sprite = 12
                    MapRegion(i).fog.Alpha = 200
                    MapRegion(i).fog.Speed = 180
                    MapRegion(i).Night.Alpha = 160
                Case _MapRegion.goblinHut
                    MapRegion(i).name(0) = "Cabaña del Goblin"
                    MapRegion(i).name(1) = "Goblin Hut"
                    MapRegion(i).music.name = "bgm_tresGoblins.ASM"
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 13400
                    MapRegion(i).music.EndPoint = 117340
                    MapRegion(i).Night.Alpha = 40
                Case _MapRegion.hollorumRuins
                    MapRegion(i).name(0) = "Ruinas de Hollorum"
                    MapRegion(i).name(1) = "Ruins Of Hollorum"
                    ' vbNullString here and the empty string in noMusic compare equal to an empty
                    ' string in Visual Basic.
                    MapRegion(i).music.name = vbNullString
                    MapRegion(i).Night.Alpha = 40
                Case _MapRegion.krombieIsland
                    MapRegion(i).name(0) = "Isla de los Krombie"
                    MapRegion(i).name(1) = "Krombies' Island"
                    MapRegion(i).music.name = "bgm_islaKrobis.ASM"
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 2000
                    MapRegion(i).music.EndPoint = 69710
                Case _MapRegion.inGoldum
                    MapRegion(i).name(0) = "Hogar en Goldum"
                    MapRegion(i).name(1) = "Goldum Indoor"
                    MapRegion(i).music.name = "bgm_ciudadGoldum.ASM"
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 3540
                    MapRegion(i).music.EndPoint = 68520
                Case _MapRegion.kingMorburn
                    MapRegion(i).name(0) = "Rey Morburn"
                    MapRegion(i).name(1) = "Rey Morburn"
                    MapRegion(i).music.name = "bgm_reyMorburn.ASM"
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 6050
                    MapRegion(i).music.EndPoint = 115340
                Case _MapRegion.goldumMine
                    MapRegion(i).name(0) = "Mina de Goldum"
                    MapRegion(i).name(1) = "Goldum Mine"
                    MapRegion(i).music.name = "bgm_refugiotopos.ASM"
                    MapRegion(i).music.loopeable = False
                    MapRegion(i).fog.Sprite = 11
                    MapRegion(i).fog.Alpha = 225
                    MapRegion(i).fog.Speed = 150
                    MapRegion(i).Night.Alpha = 130
                Case _MapRegion.goldumTown
                    MapRegion(i).name(0) = "Pueblo Goldum"
                    MapRegion(i).name(1) = "Goldum Town"
                    MapRegion(i).music.name = "bgm_ciudadGoldum.ASM"
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 3540
                    MapRegion(i).music.EndPoint = 68520
                    MapRegion(i).fog.Sprite = 12
                    MapRegion(i).fog.Alpha = 200
                    MapRegion(i).fog.Speed = 180
                    MapRegion(i).Night.Alpha = 160
                Case _MapRegion.esiaArchipielago
                    MapRegion(i).name(0) = "Archipielago Dorado"
                    MapRegion(i).name(1) = "Golden Archipelago"
                    MapRegion(i).music.name = "bgm_archipielagoEsia.ASM"
                    MapRegion(i).Sunlight = True
                    MapRegion(i).Night.Alpha = 150
                    MapRegion(i).fog.Sprite = 1
                    MapRegion(i).fog.Speed = 104
                    MapRegion(i).fog.Alpha = 235
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 3240
                    MapRegion(i).music.EndPoint = 140310
                Case _MapRegion.rokkunCave
                    MapRegion(i).name(0) = "Cueva Rokkun"
                    MapRegion(i).name(1) = "Rokkun Cave"
                    MapRegion(i).Night.Alpha = 210
                    MapRegion(i).music.name = "bgm_cuevaRokkun.ASM"
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 9800
                    MapRegion(i).music.EndPoint = 135750
                Case _MapRegion.dreggardf
                    MapRegion(i).name(0) = "Dreggardf"
                    MapRegion(i).name(1) = "Dreggardf"
                    MapRegion(i).music.name = "bgm_duendeDreggardf.ASM"
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 12860
                    MapRegion(i).music.EndPoint = 108960
                Case _MapRegion.esiaTavern
                    MapRegion(i).name(0) = "Taberna de Esia"
                    MapRegion(i).name(1) = "Esia's Tavern"
                    MapRegion(i).Night.Alpha = 150
                    MapRegion(i).music.name = "bgm_tabernaEsia.ASM"
                Case _MapRegion.esiaCemetery
                    MapRegion(i).name(0) = "Cementerio de Esia"
                    MapRegion(i).name(1) = "Esia's Cemetery"
                    MapRegion(i).music.name = "bgm_cementerioDraconicos.ASM"
                    MapRegion(i).fog.Sprite = 23
                    MapRegion(i).fog.Speed = 210
                    MapRegion(i).fog.Alpha = 225
                    MapRegion(i).Night.Alpha = 160
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 5410
                    MapRegion(i).music.EndPoint = 154780
                Case _MapRegion.eventOX
                    MapRegion(i).name(0) = "Zona de Preguntas"
                    MapRegion(i).name(1) = "O/X Zone"
                    MapRegion(i).music.name = "bgm_evento.ASM"
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 6590
                    MapRegion(i).music.EndPoint = 85090
                Case _MapRegion.esiaTheHut
                    MapRegion(i).name(0) = "Cabaña de Esia"
                    MapRegion(i).name(1) = "Esia's Hut"
                    MapRegion(i).music.name = "bgm_laCabana.ASM"
                    MapRegion(i).fog.Sprite = 23
                    MapRegion(i).fog.Speed = 210
                    MapRegion(i).fog.Alpha = 225
                    MapRegion(i).Night.Alpha = 150
                Case _MapRegion.eventFestival
                    MapRegion(i).name(0) = "Festival"
                    MapRegion(i).name(1) = "Festival"
                    MapRegion(i).music.name = "bgm_cuevataven.ASM"
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 8810
                    MapRegion(i).music.EndPoint = 173000
                    MapRegion(i).fog.Sprite = 13
                    MapRegion(i).fog.Speed = 150
                    MapRegion(i).fog.Alpha = 200
                    MapRegion(i).Sunlight = True
                Case _MapRegion.blufanTown
                    MapRegion(i).name(0) = "Ciudad Blufan"
                    MapRegion(i).name(1) = "Blufan Town"
                    MapRegion(i).music.name = "bgm_ciudadBlufan.ASM"
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 1500
                    MapRegion(i).music.EndPoint = 121380
                    MapRegion(i).fog.Sprite = 3
                    MapRegion(i).fog.Alpha = 230
                    MapRegion(i).fog.Speed = 200
                    MapRegion(i).Sunlight = False
                    MapRegion(i).Night.Alpha = 210
                Case _MapRegion.eventDojo
                    MapRegion(i).name(0) = "Arena del Jefe"
                    MapRegion(i).name(1) = "Boss Arena"
                    MapRegion(i).music.name = "bgm_coliseoChavin.ASM"
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 2890
                    MapRegion(i).music.EndPoint = 118120
                Case _MapRegion.seldomCity
                    MapRegion(i).name(0) = "Ciudad Seldom"
                    MapRegion(i).name(1) = "Seldom City"
                    MapRegion(i).music.name = "bgm_aldeaSeldom.ASM"
                    MapRegion(i).music.loopeable = False
                    MapRegion(i).fog.Sprite = 1
                    MapRegion(i).fog.Speed = 235
                    MapRegion(i).fog.Alpha = 235
                    MapRegion(i).Sunlight = True
                    MapRegion(i).Night.Alpha = 160
                Case _MapRegion.esiaMine
                    MapRegion(i).name(0) = "Minas de Esia"
                    MapRegion(i).name(1) = "Esia Mines"
                    MapRegion(i).music.name = "bgm_refugiotopos.ASM"
                    MapRegion(i).music.loopeable = False
                    MapRegion(i).fog.Sprite = 11
                    MapRegion(i).fog.Alpha = 225
                    MapRegion(i).fog.Speed = 150
                    MapRegion(i).Night.Alpha = 130
                Case _MapRegion.terionPrison
                    MapRegion(i).name(0) = "Prisión Terion"
                    MapRegion(i).name(1) = "Terion Prison"
                    MapRegion(i).music.name = "bgm_prisionTerion.ASM"
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 6980
                    MapRegion(i).music.EndPoint = 139490
                    MapRegion(i).fog.Sprite = 11
                    MapRegion(i).fog.Alpha = 225
                    MapRegion(i).fog.Speed = 150
                    MapRegion(i).Night.Alpha = 180
                Case _MapRegion.geliaIsland
                    MapRegion(i).name(0) = "Isla Gelia"
                    MapRegion(i).name(1) = "Gelia Island"
                    MapRegion(i).music.name = "bgm_masterGumby.ASM"
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 1220
                    MapRegion(i).music.EndPoint = 135570
                    MapRegion(i).fog.Sprite = 1
                    MapRegion(i).fog.Speed = 220
                    MapRegion(i).fog.Alpha = 235
                    MapRegion(i).Sunlight = False
                    MapRegion(i).Night.Alpha = 200
                Case _MapRegion.inGeliaIsland
                    MapRegion(i).name(0) = "Interior Isla Gelia"
                    MapRegion(i).name(1) = "Gelia Island Inn"
                    MapRegion(i).music.name = "bgm_campamentoGardham.ASM"
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 1220
                    MapRegion(i).music.EndPoint = 135570
                Case _MapRegion.fungrim
                    MapRegion(i).name(0) = "Fungrim"
                    MapRegion(i).name(1) = "Fungrim"
                    MapRegion(i).music.name = "bgm_bongrim.ASM"
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 9380
                    MapRegion(i).music.EndPoint = 79820
                    MapRegion(i).fog.Sprite = 23
                    MapRegion(i).fog.Speed = 210
                    MapRegion(i).fog.Alpha = 225
                    MapRegion(i).Night.Alpha = 160
                Case _MapRegion.bongrim
                    MapRegion(i).name(0) = "Bongrim"
                    MapRegion(i).name(1) = "Bongrim"
                    MapRegion(i).music.name = "bgm_bongrim.ASM"
                    MapRegion(i).fog.Sprite = 23
                    MapRegion(i).fog.Speed = 210
                    MapRegion(i).fog.Alpha = 225
                    MapRegion(i).Night.Alpha = 160
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 9380
                    MapRegion(i).music.EndPoint = 79820
                Case _MapRegion.lich
                    MapRegion(i).name(0) = "Lich"
                    MapRegion(i).name(1) = "Lich"
                    MapRegion(i).music.name = "bgm_lich.ASM"
                    MapRegion(i).fog.Sprite = 23
                    MapRegion(i).fog.Speed = 210
                    MapRegion(i).fog.Alpha = 225
                    MapRegion(i).Night.Alpha = 160
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 8630
                    MapRegion(i).music.EndPoint = 152580
                Case _MapRegion.eventSoccerField
                    MapRegion(i).name(0) = "Campeonato Dragoniano"
                    MapRegion(i).name(1) = "Dragonia Championship"
                    MapRegion(i).Sunlight = True
                    MapRegion(i).fog.Sprite = 21
                    MapRegion(i).fog.Speed = 200
                    MapRegion(i).fog.Alpha = 225
                    MapRegion(i).Night.Alpha = 160
                    MapRegion(i).music.name = "bgm_coliseoChavin.ASM"
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 2890
                    MapRegion(i).music.EndPoint = 118120
                Case _MapRegion.mephus
                    MapRegion(i).name(0) = "Mephus"
                    MapRegion(i).name(1) = "Mephus"
                    MapRegion(i).music.name = "bgm_mephus.ASM"
                    MapRegion(i).fog.Sprite = 23
                    MapRegion(i).fog.Speed = 210
                    MapRegion(i).fog.Alpha = 225
                    MapRegion(i).Night.Alpha = 160
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 1680
                    MapRegion(i).music.EndPoint = 98110
                Case _MapRegion.esiaGumyland
                    MapRegion(i).name(0) = "Gumilandia"
                    MapRegion(i).name(1) = "Gumyland"
                    MapRegion(i).music.name = "bgm_gumyland.ASM"
                    MapRegion(i).Sunlight = True
                    MapRegion(i).fog.Sprite = 21
                    MapRegion(i).fog.Speed = 200
                    MapRegion(i).fog.Alpha = 225
                    MapRegion(i).Night.Alpha = 160
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 4810
                    MapRegion(i).music.EndPoint = 180020
                Case _MapRegion.inBlufan
                    MapRegion(i).name(0) = "Hogar en Blufan"
                    MapRegion(i).name(1) = "Blufan Indoor"
                    MapRegion(i).music.name = "bgm_ciudadBlufan.ASM"
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 3250
                    MapRegion(i).music.EndPoint = 121660
                Case _MapRegion.blufanCavern
                    MapRegion(i).name(0) = "Caverna Blufan"
                    MapRegion(i).name(1) = "Blufan Cavern"
                    MapRegion(i).music.name = "bgm_cavernasBlufan.ASM"
                    MapRegion(i).fog.Sprite = 20
                    MapRegion(i).fog.Speed = 200
                    MapRegion(i).fog.Alpha = 210
                    MapRegion(i).Night.Alpha = 180
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 6000
                    MapRegion(i).music.EndPoint = 135190
                Case _MapRegion.esiaGovernorOffice
                    MapRegion(i).name(0) = "Despacho del Gobernador"
                    MapRegion(i).name(1) = "Governor's Office"
                    MapRegion(i).music.name = "bgm_despachoGobernador.ASM"
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 4120
                    MapRegion(i).music.EndPoint = 144040
                Case _MapRegion.esiaOniniIsland
                    MapRegion(i).name(0) = "Isla Onini"
                    MapRegion(i).name(1) = "Oninis' Island"
                    MapRegion(i).music.name = "bgm_islaOninis.ASM"
                    MapRegion(i).Sunlight = True
                    MapRegion(i).Night.Alpha = 150
                    MapRegion(i).fog.Sprite = 1
                    MapRegion(i).fog.Speed = 104
                    MapRegion(i).fog.Alpha = 235
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 2870
                    MapRegion(i).music.EndPoint = 192430
                Case _MapRegion.eventZone
                    MapRegion(i).name(0) = "Zona de Evento"
                    MapRegion(i).name(1) = "Event Zone"
                    MapRegion(i).music.name = "bgm_evento.ASM"
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 6590
                    MapRegion(i).music.EndPoint = 85090
                Case _MapRegion.buflora
                    MapRegion(i).name(0) = "Buflora"
                    MapRegion(i).name(1) = "Buflora"
                    MapRegion(i).music.name = "bgm_Buflora.ASM"
                ' 63 has no _MapRegion member, so the literal covers it: empty labels and the same
                ' music file as jarjacha, with no loop settings.
                Case 63
                    MapRegion(i).name(0) = ""
                    MapRegion(i).name(1) = ""
                    MapRegion(i).music.name = "bgm_jarjacha.ASM"
                Case _MapRegion.dungeonNefKhara
                    MapRegion(i).name(0) = "Nef Khara"
                    MapRegion(i).name(1) = "Nef Khara"
                    MapRegion(i).music.name = "bgm_coliseoChavin.ASM"
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 2890
                    MapRegion(i).music.EndPoint = 118120
                    MapRegion(i).fog.Sprite = 8
                    MapRegion(i).fog.Speed = 160
                    MapRegion(i).fog.Alpha = 150
                    MapRegion(i).Night.Alpha = 155
                Case _MapRegion.anubis
                    MapRegion(i).name(0) = "Anubis"
                    MapRegion(i).name(1) = "Anubis"
                    MapRegion(i).music.name = "bgm_mephus.ASM"
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 1680
                    MapRegion(i).music.EndPoint = 98110
                    MapRegion(i).fog.Sprite = 8
                    MapRegion(i).fog.Speed = 160
                    MapRegion(i).fog.Alpha = 150
                    MapRegion(i).Night.Alpha = 155
                Case _MapRegion.witchHouse
                    MapRegion(i).name(0) = "Casa de la Bruja"
                    MapRegion(i).name(1) = "Witch's House"
                    MapRegion(i).music.name = "bgm_casaBruja.ASM"
                    MapRegion(i).music.loopeable = False
                    MapRegion(i).music.StartPoint = 1130
                    MapRegion(i).music.EndPoint = 130130
                    MapRegion(i).fog.Sprite = 14
                    MapRegion(i).fog.Speed = 180
                    MapRegion(i).fog.Alpha = 245
                    MapRegion(i).Night.Alpha = 155
                Case _MapRegion.dungeonToysFactory
                    MapRegion(i).name(0) = "Fábrica de Juguetes"
                    MapRegion(i).name(1) = "Toys' Factory"
                    MapRegion(i).music.name = "bgm_fabricaNavidad.ASM"
                    MapRegion(i).music.loopeable = False
                    MapRegion(i).music.StartPoint = 4800
                    MapRegion(i).music.EndPoint = 87110
                    MapRegion(i).fog.Sprite = 17
                    MapRegion(i).fog.Speed = 225
                    MapRegion(i).fog.Alpha = 210
                    MapRegion(i).Night.Alpha = 200
                Case _MapRegion.toysFactoryBasement
                    MapRegion(i).name(0) = "Fábrica de Juguetes"
                    MapRegion(i).name(1) = "Toys' Factory"
                    MapRegion(i).music.name = "bgm_fabricaNavidad.ASM"
                    MapRegion(i).music.loopeable = False
                    MapRegion(i).music.StartPoint = 4800
                    MapRegion(i).music.EndPoint = 87110
                    MapRegion(i).fog.Sprite = 17
                    MapRegion(i).fog.Speed = 225
                    MapRegion(i).fog.Alpha = 210
                    MapRegion(i).Night.Alpha = 200
                Case _MapRegion.theHutInn
                    MapRegion(i).name(0) = "Valle Esia"
                    MapRegion(i).name(1) = "Esia Valley"
                    MapRegion(i).fog.Sprite = 23
                    MapRegion(i).fog.Speed = 210
                    MapRegion(i).fog.Alpha = 225
                    MapRegion(i).Night.Alpha = 150
                    MapRegion(i).music.name = "bgm_valleEsia.ASM"
                    ' theHutInn is the only region in this table that sets music.inn.
                    MapRegion(i).music.inn = True
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 5180
                    MapRegion(i).music.EndPoint = 192590
                Case _MapRegion.jarjacha
                    MapRegion(i).name(0) = "Jarjacha"
                    MapRegion(i).name(1) = "Jarjacha"
                    MapRegion(i).music.name = "bgm_jarjacha.ASM"
                    MapRegion(i).fog.Sprite = 20
                    MapRegion(i).fog.Speed = 200
                    MapRegion(i).fog.Alpha = 210
                    MapRegion(i).Night.Alpha = 180
                    MapRegion(i).music.loopeable = True
                    MapRegion(i).music.StartPoint = 2610
                    MapRegion(i).music.EndPoint = 108660
            End Select

        Next

        ' Runs after the table is filled, so the current map's night alpha reflects these values;
        ' a region with no Night.Alpha assignment gives whatever it held before.
        Map.NightAlpha = MapRegion(Map.Region).Night.Alpha

    End Sub

    ''' <summary>
    ''' Returns the response body of a GET on Url as text, or Nothing on a WebException; other
    ''' exception types reach the caller.
    ''' </summary>
    Function ReadPlainGetAPI(ByVal Url As String) As Object
        Dim wClient As New System.Net.WebClient()
        Try
            Using data As New StreamReader(wClient.OpenRead(Url))
                ReadPlainGetAPI = data.ReadToEnd
            End Using
            wClient.Dispose()
        Catch ex As System.Net.WebException
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Queries the game-card API with the entry chosen by Value.Item1 and the (Item2, Item3) pair,
    ''' logs the attempt and reacts to the exact message text. A decline sets UI_Coupon 9;
    ''' completion with resultado 2 also sets 9, while other completed results report order id and
    ''' result to the server. A database failure reports (0, 0, True), an initialisation failure
    ''' sets 12 and any other message clears WaitingCoupon.
    ''' </summary>
    Sub GetGameCard(Value As Tuple(Of Byte, Integer, String))
        Dim gvc = New clsGameCard
        Dim register As clsAPIResponse = gvc.getApiResponse(GameCardSteam(Value.Item1), New Tuple(Of Integer, String)(Value.Item2, Value.Item3))
        ' Logged before the outcome is handled, so every attempt leaves a line with its order id
        ' and message in players.txt.
        AddTextToFile($"Steam Try #{register.ordenid}: {register.mensaje}", "\logs\players.txt")
        Select Case register.mensaje
            Case "User declined transaction"
                UI_Coupon = 9
            Case "Transaction Complete"
                If register.resultado = 2 Then
                    UI_Coupon = 9
                    ' Exit Select ends the case here, so a result of 2 is never reported to the
                    ' server.
                    Exit Select
                End If
                Send_SteamTransaction(register.ordenid, register.resultado)
            Case "Transaction could not be saved in our database"
                Send_SteamTransaction(0, 0, True)
            Case "Transaction could not be initialized"
                UI_Coupon = 12
            Case Else
                WaitingCoupon = False
        End Select
    End Sub

    ''' <summary>
    ''' Encodes as UTF-16 little-endian, two bytes per character, so AB gives 4 bytes.
    ''' </summary>
    Public Function UnicodeStringToBytes(ByVal str As String) As Byte()
        Return System.Text.Encoding.Unicode.GetBytes(str)
    End Function

#Region "OffSet"

    ''' <summary>
    ''' Saves or loads paperdoll offsets as JSON in paperdoll.dso. Saving creates the file first
    ''' when it is missing; loading returns at once when the file is missing and leaves
    ''' PaperdollSprite as it was.
    ''' </summary>
    Public Sub File_PaperdollOffset(ByVal Save As Boolean)
        Try
            Dim Filename As String = $"{GetAppPath()}\data files\data\paperdoll.dso"
            Select Case Save
                Case True
                    If Not FileExist(Filename) Then System.IO.File.Create(Filename).Dispose()
                    SaveJSON(Filename, PaperdollSprite)
                Case Else
                    If Not FileExist(Filename) Then Exit Sub
                    PaperdollSprite = LoadJSON(Of PaperdollSpriteRec())(Filename)
                    ' ReDim Preserve forces four entries (0 To 3): a longer list is cut off and a
                    ' shorter one is padded with default records.
                    ReDim Preserve PaperdollSprite(3)
            End Select
        Catch ex As newJson.JsonSerializationException
            ' Only JSON serialization errors are caught; any other exception, such as an I/O
            ' failure, reaches the caller.
            GetExceptionInfo(ex, CStr(True))
        End Try
    End Sub

#End Region

End Module
