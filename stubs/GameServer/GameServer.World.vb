' Part of the stand-in for the game server: the world of the maps and the chat commands. What lies
' on each map comes from the store's world.json (by map number): the NPCs standing there (their
' number, place, hit points and what they say), the items on the ground and the resources. While
' the server runs it keeps what changes: an NPC's hit points, an item picked up or dropped.
' It answers stepping onto a warp tile or over a map's edge, attacking and shooting at an NPC,
' picking up and dropping items, talking to an NPC and choosing in its dialogue, the chat
' commands the client sends (#39), the megaphone, /info, targeting, the death menu, the
' magic shield, riding the worn mount and fishing (world.json Fishing: the spots, Map, X, Y, the Fish
' caught there, its Difficulty in seconds and Speed).

Imports System.IO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class WorldNpc
    Public Property Num As Integer = 1
    Public Property Name As String = ""
    Public Property X As Integer
    Public Property Y As Integer
    Public Property Dir As Integer
    Public Property HP As Long = 1
    ' The hit points it takes from a player who hits it and leaves it standing (0: it never hits back).
    Public Property Damage As Integer
    ' What the NPC asks when spoken to (a yes/no dialogue), and its answers to yes and to no.
    ' Without a question it can't be spoken to.
    Public Property Talk As String = ""
    Public Property Yes As String = ""
    Public Property No As String = ""
End Class

Public Class WorldItem
    Public Property Num As Integer
    Public Property Value As Integer = 1
    Public Property X As Integer
    Public Property Y As Integer
End Class

Public Class WorldResource
    Public Property X As Integer
    Public Property Y As Integer
End Class

Public Class WorldMap
    Public Property Npcs As New List(Of WorldNpc)
    Public Property Items As New List(Of WorldItem)
    Public Property Resources As New List(Of WorldResource)
End Class

''' <summary>world.json: the NPC records (by field name, as the client's NpcData reads them), what lies on each map, and each character's block list.</summary>
Public Class WorldStore
    Public Property Npcs As New List(Of JObject)
    Public Property Maps As New Dictionary(Of Integer, WorldMap)
    Public Property BlockLists As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)
    ' The characters who hid their stats (/showstats).
    Public Property HiddenStats As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    ' The emojis (Id, Name [es, en, pt], Command, Image, IsDefault, Animated), sent in SGameData.
    Public Property Emoticons As New List(Of JObject)
    ' The HP of a new character's mole (the digging helper), and each character's mole HP, written by the server.
    Public Property MoleHP As Integer
    Public Property Moles As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
    Public Property Fishing As New List(Of JObject)
End Class

Partial Public Class GameServer

    Private Const TileWarp As Integer = 2
    Private Const FriendlyNpc As Integer = 2            ' NpcBehaviour.friendly
    Private ReadOnly Started As Date = Date.Now
    ' The maps as they are now (NPC hit points, items on the ground), from world.json when first visited.
    Private ReadOnly LiveMaps As New Dictionary(Of Integer, WorldMap)
    ' The NPC a player is talking to, by session.
    Private ReadOnly Talking As New Dictionary(Of Session, WorldNpc)
    Private WorldData As WorldStore
    ' The mount item a player rides, by session (none: not riding).
    Private ReadOnly Mounted As New Dictionary(Of Session, Integer)
    ' The arrow item a hunter has loaded, by session.
    Private ReadOnly Arrows As New Dictionary(Of Session, Integer)

    Private Function World() As WorldStore
        If WorldData Is Nothing Then
            Dim file = Path.Combine(Store.Folder, "world.json")
            WorldData = If(IO.File.Exists(file), JsonConvert.DeserializeObject(Of WorldStore)(IO.File.ReadAllText(file)), New WorldStore)
        End If
        Return WorldData
    End Function

    Private Sub SaveWorld()
        File.WriteAllText(Path.Combine(Store.Folder, "world.json"), JsonConvert.SerializeObject(World(), Formatting.Indented))
    End Sub

    ''' <summary>The map as it is now; a fresh copy of the store's when revive (the map is sent again).</summary>
    Private Function LiveMap(mapNum As Integer, Optional revive As Boolean = False) As WorldMap
        Dim live As WorldMap = Nothing
        If revive OrElse Not LiveMaps.TryGetValue(mapNum, live) Then
            Dim stored As WorldMap = Nothing
            World().Maps.TryGetValue(mapNum, stored)
            Dim copy = JsonConvert.DeserializeObject(Of WorldMap)(JsonConvert.SerializeObject(If(stored, New WorldMap)))
            ' Items on the ground stay while the server runs; NPCs stand up again.
            If live IsNot Nothing Then copy.Items = live.Items
            live = copy
            LiveMaps(mapNum) = live
        End If
        Return live
    End Function

    Private Function OnMap(mapNum As Integer) As List(Of Session)
        Return Sessions.Where(Function(o) o.InGame AndAlso o.Character IsNot Nothing AndAlso o.Character.Map = mapNum).ToList()
    End Function

#Region "Moving between maps"

    ''' <summary>
    ''' Called by OnMove with the tile the step leads to. A step over the map's edge where the map
    ''' names a neighbour goes to that map, onto the facing edge at the same row or column (its
    ''' boot point when that tile is blocked). A step onto a warp tile goes where the tile says
    ''' (Data1 map, Data2 x, Data3 y). True when the step was taken here.
    ''' </summary>
    Private Function WorldStep(s As Session, c As Character, map As MapInfo, dir As Integer, x As Integer, y As Integer) As Boolean
        If map Is Nothing Then Return False
        If x < 0 OrElse y < 0 OrElse x > map.MaxX OrElse y > map.MaxY Then
            Dim nextNum = {map.Up, map.Down, map.Left, map.Right}(dir)
            Dim nextMap = If(nextNum > 0, Store.LoadMap(nextNum), Nothing)
            If nextMap Is Nothing Then Return False
            Dim nx = If(dir = 2, CInt(nextMap.MaxX), If(dir = 3, 0, Math.Min(x, nextMap.MaxX)))
            Dim ny = If(dir = 0, CInt(nextMap.MaxY), If(dir = 1, 0, Math.Min(y, nextMap.MaxY)))
            If nextMap.TileAt(nx, ny).Type = TileBlocked Then
                nx = nextMap.BootX
                ny = nextMap.BootY
            End If
            c.Dir = dir
            Warp(s, nextNum, nx, ny)
            Return True
        End If
        Dim t = map.TileAt(x, y)
        If t.Type <> TileWarp OrElse Store.LoadMap(t.Data1) Is Nothing Then Return False
        c.Dir = dir
        Warp(s, t.Data1, t.Data2, t.Data3)
        Return True
    End Function

    ''' <summary>The map's NPCs, items on the ground and resources, as the client's MapCacheData reads them (then no events, travel or traps).</summary>
    Private Sub WriteMapCache(b As ByteBuffer, mapNum As Integer)
        Dim live = LiveMap(mapNum, True)
        Dim npcs = live.Npcs.Take(50).ToList()
        b.WriteByte(npcs.Count)
        For Each n In npcs
            b.WriteUShort(If(n.HP > 0, n.Num, 0))
            b.WriteVector2(New Vector2(n.X, n.Y))
            b.WriteByte(n.Dir)
            b.WriteLong(n.HP)                         ' HP, and the HP it is set to
            b.WriteLong(n.HP)
        Next
        Dim items = live.Items.Take(255).ToList()
        b.WriteByte(items.Count)
        For Each i In items
            b.WriteUShort(i.Num)
            b.WriteUShort(i.Value)
            b.WriteByte(0)                            ' slot
            b.WriteVector2(New Vector2(i.X, i.Y))
        Next
        b.WriteInteger(live.Resources.Count)
        For Each r In live.Resources
            b.WriteByte(0)                            ' standing
            b.WriteInteger(r.X)
            b.WriteInteger(r.Y)
            b.WriteByte(0)                            ' shadow
        Next
        b.WriteUShort(0)                              ' event count
        b.WriteBoolean(False)                         ' travel
        b.WriteUShort(0)                              ' events
        b.WriteInteger(0)                             ' traps
    End Sub

    ''' <summary>
    ''' After the map: the records of the NPCs standing on it (SUpdateNpc), for their names and
    ''' behaviour, and the player's magic shield (SDefensa, down), whose HP is the character's max MP.
    ''' </summary>
    Private Sub WorldEnter(s As Session)
        Dim c = s.Character
        If c Is Nothing OrElse Not s.InGame Then Return
        Send(s, 62, Sub(b)
                        b.WriteUShort(s.Index)
                        b.WriteUShort(CInt(Math.Min(At(c.MaxVitals, 1), 65535)))
                        b.WriteBoolean(False)
                    End Sub)
        For Each num In LiveMap(c.Map).Npcs.Select(Function(n) n.Num).Distinct()
            Dim rec = World().Npcs.FirstOrDefault(Function(r) r.Value(Of Integer)("Id") = num)
            If rec Is Nothing Then Continue For
            SendNpcRecord(s, num, rec)
        Next
    End Sub

#End Region

#Region "Items on the ground"

    ''' <summary>SSpawnItem for everyone on the map: the item in that ground slot, or an empty slot (num 0).</summary>
    Private Sub SendGroundSlot(mapNum As Integer, slot As Integer, owner As Integer)
        Dim live = LiveMap(mapNum)
        Dim it = If(slot <= live.Items.Count, live.Items(slot - 1), Nothing)
        For Each o In OnMap(mapNum)
            Send(o, 27, Sub(b)
                            b.WriteByte(live.Items.Count)
                            b.WriteByte(slot)
                            b.WriteUShort(If(it Is Nothing, 0, it.Num))
                            If it IsNot Nothing AndAlso it.Num > 0 Then
                                b.WriteUShort(owner)
                                b.WriteInteger(it.Value)
                                b.WriteUShort(it.X)
                                b.WriteUShort(it.Y)
                            End If
                        End Sub)
        Next
    End Sub

    ''' <summary>CMapGetItem: the item lying under the player goes into the inventory (PutInBag).</summary>
    Private Sub OnMapGetItem(s As Session)
        Dim c = InGameCharacter(s)
        If c Is Nothing Then Return
        Dim live = LiveMap(c.Map)
        Dim slot = live.Items.FindLastIndex(Function(i) i.Num > 0 AndAlso i.X = c.X AndAlso i.Y = c.Y) + 1
        If slot = 0 Then
            Tell(s, "There is nothing here to pick up.")
            Return
        End If
        Dim it = live.Items(slot - 1)
        Dim inv = PutInBag(c, it.Num, it.Value)
        If inv = 0 Then
            Tell(s, "Your inventory is full.")
            Return
        End If
        Console.WriteLine("  {0} picked up item {1} x{2} into slot {3}", c.Name, it.Num, it.Value, inv)
        it.Num = 0
        Store.SaveAccounts()
        SendPut(s, inv)
        SendGroundSlot(c.Map, slot, s.Index)
    End Sub

    ''' <summary>CMapDropItem: what leaves the inventory (OnDropItem) lands on the ground under the player.</summary>
    Private Sub OnDropToGround(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        Dim slot = CInt(m("invSlot"))
        If c Is Nothing OrElse slot < 1 OrElse slot > 49 Then OnDropItem(s, m) : Return
        Dim num = c.Inventory(slot).Num, before = c.Inventory(slot).Value
        OnDropItem(s, m)
        Dim dropped = before - If(c.Inventory(slot).Num = num, c.Inventory(slot).Value, 0)
        If num = 0 OrElse dropped <= 0 Then Return
        Dim live = LiveMap(c.Map)
        Dim free = live.Items.FindIndex(Function(i) i.Num = 0) + 1
        Dim it = New WorldItem With {.Num = num, .Value = dropped, .X = c.X, .Y = c.Y}
        If free = 0 Then
            live.Items.Add(it)
            free = live.Items.Count
        Else
            live.Items(free - 1) = it
        End If
        Console.WriteLine("  item {0} x{1} lies on map {2} ({3},{4}), ground slot {5}", num, dropped, c.Map, c.X, c.Y, free)
        SendGroundSlot(c.Map, free, s.Index)
    End Sub

#End Region

#Region "Fighting"

    ''' <summary>The living NPC standing at that tile of the map, and its map slot (from 1).</summary>
    Private Function NpcAt(mapNum As Integer, x As Integer, y As Integer, ByRef slot As Integer) As WorldNpc
        Dim live = LiveMap(mapNum)
        slot = live.Npcs.FindIndex(Function(n) n.HP > 0 AndAlso n.X = x AndAlso n.Y = y) + 1
        Return If(slot > 0, live.Npcs(slot - 1), Nothing)
    End Function

    Private Shared Function Ahead(c As Character, steps As Integer) As Vector2
        Return New Vector2(c.X + If(c.Dir = 2, -steps, If(c.Dir = 3, steps, 0)), c.Y + If(c.Dir = 0, -steps, If(c.Dir = 1, steps, 0)))
    End Function

    ''' <summary>CAttack: the NPC on the tile the player faces loses 1 + strength hit points.</summary>
    Private Sub OnAttack(s As Session)
        Dim c = InGameCharacter(s)
        If c Is Nothing Then Return
        Dim p = Ahead(c, 1), slot = 0
        Dim npc = NpcAt(c.Map, p.x, p.y, slot)
        If npc Is Nothing AndAlso StartFishing(s, c, p) Then Return
        If npc Is Nothing Then
            Console.WriteLine("  {0} swings at nothing", c.Name)
            Return
        End If
        Hit(s, c, npc, slot)
    End Sub

    ''' <summary>
    ''' CProjectilAttack: one loaded arrow leaves the bag (SPlayerInvUpdate, SArrow), and flies in
    ''' the direction aimed (0-3; 4, no aim: the way the player faces) to the first NPC within 6 tiles.
    ''' </summary>
    Private Sub OnProjectile(s As Session, m As Message)
        Dim c = InGameCharacter(s), loaded = 0
        If c Is Nothing Then Return
        If CInt(m("dir")) < 4 Then c.Dir = CInt(m("dir"))
        Dim slot0 = If(Arrows.TryGetValue(s, loaded), Array.FindIndex(c.Inventory, Function(i) i IsNot Nothing AndAlso i.Num = loaded AndAlso i.Value > 0), -1)
        If slot0 < 1 Then Tell(s, "You have no arrows loaded.") : Return
        c.Inventory(slot0).Value -= 1
        If c.Inventory(slot0).Value = 0 Then c.Inventory(slot0).Num = 0
        Store.SaveAccounts()
        SendInvSlot(s, slot0)
        SendArrows(s, c, loaded)
        Dim map = Store.LoadMap(c.Map)
        For i = 1 To 6
            Dim p = Ahead(c, i), slot = 0
            If map Is Nothing OrElse p.x < 0 OrElse p.y < 0 OrElse p.x > map.MaxX OrElse p.y > map.MaxY OrElse map.TileAt(p.x, p.y).Type = TileBlocked Then Exit For
            Dim npc = NpcAt(c.Map, p.x, p.y, slot)
            If npc IsNot Nothing Then
                Hit(s, c, npc, slot)
                Return
            End If
        Next
        Console.WriteLine("  {0}'s shot hits nothing", c.Name)
    End Sub

    ''' <summary>CUseItem of an arrow (type 22): that kind is loaded, all of it the bag holds (SArrow). False for any other item.</summary>
    Private Function LoadArrows(s As Session, m As Message) As Boolean
        Dim c = InGameCharacter(s), slot = CInt(m("invSlot"))
        If c Is Nothing OrElse slot < 1 OrElse slot > 49 OrElse c.Inventory(slot) Is Nothing OrElse Field(FindItem(c.Inventory(slot).Num), "Type") <> 22 Then Return False
        Arrows(s) = c.Inventory(slot).Num
        SendArrows(s, c, Arrows(s))
        Return True
    End Function

    ''' <summary>SArrow: the four arrow kinds (item, count); kind 0 is the loaded item, counted in the bag.</summary>
    Private Sub SendArrows(s As Session, c As Character, num As Integer)
        Dim count = c.Inventory.Where(Function(i) i IsNot Nothing AndAlso i.Num = num).Sum(Function(i) i.Value)
        Send(s, 89, Sub(b)
                        For i = 0 To 3
                            b.WriteUShort(If(i = 0 AndAlso count > 0, num, 0))
                            b.WriteInteger(If(i = 0, count, 0))
                        Next
                    End Sub)
    End Sub

    ''' <summary>SMapNpcVitals to the map; at 0 hit points SNpcDead instead. An NPC left standing that does damage hits back (PlayerVitals; at 0 HP SPlayerDeath, and the death menu).</summary>
    Private Sub Hit(s As Session, c As Character, npc As WorldNpc, slot As Integer)
        Dim rec = World().Npcs.FirstOrDefault(Function(r) r.Value(Of Integer)("Id") = npc.Num)
        If Field(rec, "Behaviour") = FriendlyNpc Then
            Console.WriteLine("  {0} is friendly and can't be hurt", npc.Name)
            Return
        End If
        Dim damage = 1 + At(c.Stats, 0)
        npc.HP = Math.Max(0, npc.HP - damage)
        Console.WriteLine("  {0} hits {1} (slot {2}) for {3}: {4} HP left", c.Name, npc.Name, slot, damage, npc.HP)
        For Each o In OnMap(c.Map)
            If npc.HP > 0 Then
                Send(o, 44, Sub(b)
                                b.WriteByte(slot)
                                b.WriteBoolean(False)  ' no projectile tiles
                                b.WriteInteger(CInt(npc.HP))
                                b.WriteInteger(0)      ' MP, EXP
                                b.WriteInteger(0)
                                For i = 1 To 5         ' no buffs
                                    b.WriteByte(0)
                                Next
                            End Sub)
            Else
                Send(o, 30, Sub(b)
                                b.WriteByte(slot)
                                b.WriteUShort(npc.Num)
                                b.WriteUShort(0)       ' no kill animation
                                b.WriteByte(npc.X)
                                b.WriteByte(npc.Y)
                                b.WriteUShort(0)       ' no event
                                b.WriteString(c.Name)
                            End Sub)
            End If
        Next
        If npc.HP > 0 AndAlso npc.Damage > 0 AndAlso At(c.Vitals, 0) > 0 Then
            c.Vitals(0) = Math.Max(0, c.Vitals(0) - npc.Damage)
            Console.WriteLine("  {0} hits back for {1}: {2} has {3} HP", npc.Name, npc.Damage, c.Name, c.Vitals(0))
            SendVitals(s)
            If c.Vitals(0) = 0 Then SendDeath(s, True)
        End If
    End Sub

    ''' <summary>CDeathType: the player stands up again with full vitals at the map's boot point.</summary>
    Private Sub OnDeathType(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        If c Is Nothing Then Return
        For i = 0 To 2
            c.Vitals(i) = c.MaxVitals(i)
        Next
        Dim map = Store.LoadMap(c.Map)
        Console.WriteLine("  {0} chose death option {1}", c.Name, m("index"))
        SendDeath(s, False)
        SendVitals(s)
        If map IsNot Nothing Then Warp(s, If(map.BootMap > 0, map.BootMap, c.Map), map.BootX, map.BootY)
    End Sub

    ''' <summary>CDefensa: the shield goes up or down for everyone on the map (SDefensa), with the character's max MP as its HP.</summary>
    Private Sub OnDefensa(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        If c Is Nothing Then Return
        Dim raise = CBool(m("raise"))
        For Each o In OnMap(c.Map)
            Send(o, 62, Sub(b)
                            b.WriteUShort(s.Index)
                            b.WriteUShort(CInt(Math.Min(At(c.MaxVitals, 1), 65535)))
                            b.WriteBoolean(raise)
                        End Sub)
        Next
    End Sub

    ''' <summary>
    ''' CSearch: clicking one of the map's NPCs or a player targets it (STarget); an NPC that talks
    ''' asks its question too. Clicking nothing (type 0) clears the target. Other NPCs are the
    ''' shopkeepers' (OnEconomySearch).
    ''' </summary>
    Private Sub OnSearch(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        If c Is Nothing Then Return
        Dim type = CInt(m("type")), target = CInt(m("target")), slot = 0
        If type = 2 Then
            Dim npc = NpcAt(c.Map, CInt(m("x")), CInt(m("y")), slot)
            If npc Is Nothing Then Return
            If npc.Talk <> "" Then
                Talking(s) = npc
                SendChoice(s, 6, npc.Talk)            ' DIALOG_YESNO_MSG
                Return
            End If
        End If
        If type = 1 AndAlso Not OnMap(c.Map).Any(Function(o) o.Index = target) Then type = 0
        Send(s, 60, Sub(b)
                        b.WriteUShort(If(type = 2, slot, If(type = 1, target, 0)))
                        b.WriteByte(If(type = 2, 2, If(type = 1, 1, 0)))
                    End Sub)
    End Sub

    ''' <summary>CCastSpell of a mount spell (type 20): the player rides the worn mount (SPlayerStatus to the map).</summary>
    Private Sub MountCast(s As Session, m As Message)
        Dim c = InGameCharacter(s), slot = CInt(m("slot"))
        If c Is Nothing OrElse slot < 1 OrElse slot > 42 OrElse Field(FindSpell(c.Spells(slot)), "Type") <> 20 Then Return
        If At(c.Equipment, 15) = 0 Then Tell(s, "You have no mount.") : Return
        Mounted(s) = c.Equipment(15)
        SendStoreStatus(s)
    End Sub

    ''' <summary>CancelAction: a rider gets off (SPlayerStatus with no mount to the map).</summary>
    Private Sub OnCancelAction(s As Session)
        If InGameCharacter(s) Is Nothing OrElse Not Mounted.Remove(s) Then Return
        SendStoreStatus(s)
    End Sub

    ''' <summary>The character's mole HP (world.json's MoleHP until it first digs).</summary>
    Private Function MoleOf(c As Character) As Integer
        Dim hp As Integer
        Return If(World().Moles.TryGetValue(c.Name, hp), hp, World().MoleHP)
    End Function

    ''' <summary>CDig: a start (1) costs the mole 1 HP and the drill runs (STopo 1, with that HP, to the map); an end (2, 3) stops it (STopo).</summary>
    Private Sub OnDig(s As Session, m As Message)
        Dim c = InGameCharacter(s), mode = CInt(m("mode"))
        If c Is Nothing Then Return
        If mode = 1 Then
            If MoleOf(c) = 0 Then Tell(s, "Your mole has no strength left.") : Return
            World().Moles(c.Name) = MoleOf(c) - 1
            SaveWorld()
        End If
        For Each o In OnMap(c.Map)
            Send(o, 94, Sub(b)
                            b.WriteUShort(s.Index)
                            b.WriteByte(mode)
                            b.WriteSByte(CSByte(m("dir")))
                            If mode = 1 Then b.WriteUShort(MoleOf(c))
                        End Sub)
        Next
    End Sub

    ' The fishing spot a player fishes at, by session.
    Private ReadOnly Fishing As New Dictionary(Of Session, JObject)

    ''' <summary>CAttack with a rod (Tool 4) worn, facing a fishing spot: ProfessionStart (the spot's difficulty, fish and speed).</summary>
    Private Function StartFishing(s As Session, c As Character, p As Vector2) As Boolean
        Dim spot = World().Fishing.FirstOrDefault(Function(f) CInt(f("Map")) = c.Map AndAlso CInt(f("X")) = p.x AndAlso CInt(f("Y")) = p.y)
        If spot Is Nothing OrElse Field(FindItem(c.Equipment(EquipSlotOfType(1) - 1)), "Tool") <> 4 Then Return False
        Fishing(s) = spot
        Console.WriteLine("  {0} casts the rod at {1},{2}", c.Name, p.x, p.y)
        Send(s, ServerPackets.ProfessionStart, Sub(b)
                                                   b.WriteByte(0)
                                                   b.WriteInteger(CInt(spot("Difficulty")))
                                                   b.WriteInteger(CInt(spot("Fish")))
                                                   b.WriteInteger(CInt(spot("Speed")))
                                               End Sub)
        Return True
    End Function

    ''' <summary>ProfessionEnd: the time ran out with the fish held (time 0 or less): the fish goes into the bag (#5); ended by misses, it got away (#24).</summary>
    Private Sub OnProfessionEnd(s As Session, m As Message)
        Dim c = InGameCharacter(s), spot As JObject = Nothing
        If c Is Nothing OrElse Not Fishing.TryGetValue(s, spot) Then Return
        Fishing.Remove(s)
        Dim inv = If(CInt(m("time")) <= 0, PutInBag(c, CInt(spot("Fish")), 1), -1)
        If inv <= 0 Then Tell(s, If(inv = 0, "Your inventory is full.", "The fish got away.")) : Return
        Store.SaveAccounts()
        SendPut(s, inv)
    End Sub

#End Region

#Region "Talking"

    ''' <summary>CInteraction: the NPC at the clicked tile (or the one faced) asks its question (SSendChoice, yes/no).</summary>
    Private Sub OnInteraction(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        If c Is Nothing Then Return
        Dim p = If(CBool(m("click")), New Vector2(CInt(m("x")), CInt(m("y"))), Ahead(c, 1)), slot = 0
        Dim npc = NpcAt(c.Map, p.x, p.y, slot)
        If npc Is Nothing OrElse npc.Talk = "" Then
            Console.WriteLine("  nobody to talk to at ({0},{1})", p.x, p.y)
            Return
        End If
        Talking(s) = npc
        SendChoice(s, 6, npc.Talk)                    ' DIALOG_YESNO_MSG
    End Sub

    Private Sub SendChoice(s As Session, type As Integer, text As String)
        Send(s, 102, Sub(b)
                         b.WriteBoolean(False)        ' not a condition
                         b.WriteByte(type)
                         b.WriteBoolean(False)        ' no quest variable
                         b.WriteShort(0)
                         b.WriteShort(0)
                         b.WriteUShort(0)             ' sprite
                         b.WriteString(text)
                     End Sub)
    End Sub

    ''' <summary>CChoice: the NPC answers the choice made (1 yes, 2 no) with a message; choosing in that message ends the talk (SClearChoice).</summary>
    Private Sub OnChoice(s As Session, m As Message)
        Dim npc As WorldNpc = Nothing
        If Not Talking.TryGetValue(s, npc) OrElse CInt(m("dialogType")) <> 6 Then
            Talking.Remove(s)
            Send(s, 103)
            Return
        End If
        Dim answer = If(CInt(m("choice")) = 1, npc.Yes, npc.No)
        Console.WriteLine("  {0} answers choice {1}: {2}", npc.Name, m("choice"), answer)
        If answer = "" Then
            Talking.Remove(s)
            Send(s, 103)
        Else
            SendChoice(s, 0, answer)                  ' DIALOG_MSG
        End If
    End Sub

#End Region

#Region "Chat commands"

    ''' <summary>PlayerCommand: the chat commands the client leaves to the server, and emojis (by their command).</summary>
    Private Sub OnPlayerCommand(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        If c Is Nothing Then Return
        Dim cmd = CStr(m("command")).ToLowerInvariant(), arg = If(CStr(m("variable")), "").Trim()
        Dim blocked As List(Of String) = Nothing
        If Not World().BlockLists.TryGetValue(c.Name, blocked) Then blocked = New List(Of String)
        Dim emo = World().Emoticons.FirstOrDefault(Function(e) e.Value(Of String)("Command") = CStr(m("command")))
        If emo IsNot Nothing Then
            ' A default emoji is everyone's; the player owns no other (SPlayerGameData sends none).
            If Not If(emo.Value(Of Boolean?)("IsDefault"), False) Then Tell(s, "You don't have that emoji.") : Return
            For Each o In OnMap(c.Map)
                Send(o, 150, Sub(b)
                                 b.WriteBoolean(False)
                                 b.WriteUShort(s.Index)
                                 b.WriteUShort(emo.Value(Of Integer)("Id"))
                             End Sub)
            Next
            Return
        End If
        Select Case cmd
            Case "/random" : Tell(s, $"{c.Name} rolls {New Random().Next(1, 101)} (1-100).")
            Case "/uptime"
                Dim up = Date.Now - Started
                Tell(s, $"The server has been up {CInt(Math.Floor(up.TotalHours))} h {up.Minutes} min {up.Seconds} s.")
            Case "/showstats"
                Dim hidden = World().HiddenStats
                If Not hidden.Remove(c.Name) Then hidden.Add(c.Name)
                SaveWorld()
                Tell(s, If(hidden.Contains(c.Name), "Your stats are now hidden from other players.", "Other players can see your stats again."))
            Case "/blocklist" : Tell(s, If(blocked.Count = 0, "Your block list is empty.", "Blocked: " & String.Join(", ", blocked)))
            Case "/block", "/unblock"
                Dim known = Store.FindCharacter(arg)
                If arg = "" OrElse known Is Nothing OrElse String.Equals(arg, c.Name, StringComparison.OrdinalIgnoreCase) Then
                    Tell(s, $"Usage: {cmd} (name of another player)")
                    Return
                End If
                Dim place = blocked.FindIndex(Function(n) String.Equals(n, known.Name, StringComparison.OrdinalIgnoreCase))
                If (cmd = "/block") = (place >= 0) OrElse (cmd = "/block" AndAlso blocked.Count >= 50) Then
                    Tell(s, If(place >= 0, $"{known.Name} is already blocked.", $"{known.Name} is not blocked."))
                    Return
                End If
                Dim index = If(place >= 0, place + 1, blocked.Count + 1)
                If cmd = "/block" Then blocked.Add(known.Name) Else blocked.RemoveAt(place)
                World().BlockLists(c.Name) = blocked
                SaveWorld()
                Send(s, 154, Sub(b)                    ' SBlockList
                                 b.WriteBoolean(cmd = "/block")
                                 b.WriteByte(index)
                                 b.WriteString(If(cmd = "/block", known.Name, ""))
                             End Sub)
            Case "/createparty", "/kickparty", "/leaderparty"
                OnPartyCommand(s, cmd, arg)           ' GameServer.Social.vb
            Case Else : Tell(s, $"{cmd} is not a command.")
        End Select
    End Sub

    ''' <summary>SGameData's emojis: the count, then each one's number and record (as the client's EmoticonData reads it).</summary>
    Private Sub WriteEmoticons(b As ByteBuffer)
        b.WriteUShort(World().Emoticons.Count)
        For Each e In World().Emoticons
            b.WriteUShort(e.Value(Of Integer)("Id"))
            For i = 0 To 2
                b.WriteString(If(e("Name")?(i)?.ToString(), ""))
            Next
            b.WriteString(e.Value(Of String)("Command"))
            b.WriteUShort(Field(e, "Image"))
            b.WriteBoolean(If(e.Value(Of Boolean?)("IsDefault"), False))
            b.WriteBoolean(If(e.Value(Of Boolean?)("Animated"), False))
        Next
    End Sub

    ''' <summary>UseMegaphone: the text goes to everyone in the game.</summary>
    Private Sub OnMegaphone(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        If c Is Nothing Then Return
        Dim text = CStr(m("message"))
        If String.IsNullOrWhiteSpace(text) Then Return
        For Each o In Sessions.Where(Function(x) x.InGame).ToList()
            Tell(o, $"[Megaphone] {c.Name}: {text}")
        Next
    End Sub

    ''' <summary>CPlayerInfoRequest (/info name): staff learn where the player is.</summary>
    Private Sub OnPlayerInfo(s As Session, m As Message)
        If InGameCharacter(s) Is Nothing OrElse Not IsStaff(s, ModAccess) Then Return
        Dim name = CStr(m("name")).Trim()
        Dim t = Sessions.FirstOrDefault(Function(o) o.InGame AndAlso String.Equals(o.Character.Name, name, StringComparison.OrdinalIgnoreCase))
        If t Is Nothing Then
            Tell(s, $"{name} is not in the game.")
        Else
            Dim o = t.Character
            Tell(s, $"{o.Name}: level {o.Level}, map {o.Map} ({o.X},{o.Y}), HP {At(o.Vitals, 0)}/{At(o.MaxVitals, 0)}")
        End If
    End Sub

#End Region

End Class
