' Part of the stand-in for the game server: the staff side. A character's access level is the
' Access field of its slot in accounts.json (set by hand; 4 = admin, the level the client's admin
' panel and editors ask for). For staff it answers the editor requests (#83 with the records of
' that editor and #76), keeps each record an editor saves, sends it back to every player in the
' game as the client's update handler reads it, and serves the kept records again when a player
' joins (in #58, or #93/#107 for map topos and condition variables). Items, spells and morals are
' kept in items.json, spells.json and morals.json, where the in-game jobs read them; the other
' records in records.json, as the bytes the client's XxxData sub wrote.
' It keeps a map the map editor sends (#21) in maps/map{n}.json with the next revision. It also
' carries out the admin panel's and the moderation panel's tasks on the players in the game.

Imports System.IO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

''' <summary>records.json: the editors' records (by kind, then id, as the bytes the client's XxxData sub wrote), the condition variables, the player reports and the OX questions.</summary>
Public Class RecordStore
    Public Property Records As New Dictionary(Of String, SortedDictionary(Of Integer, Byte()))
    Public Property ConditionVars As String() = Enumerable.Repeat("", 100).ToArray()
    Public Property Reports As New List(Of String)
    Public Property OXQuestions As New List(Of String)
    ' Where a jailed player is sent.
    Public Property Jail As New StartPoint With {.Map = 1, .X = 1, .Y = 1}

    <JsonIgnore> Public File As String

    Public Shared Function Load(folder As String) As RecordStore
        Dim name = Path.Combine(folder, "records.json")
        Dim r = If(IO.File.Exists(name), JsonConvert.DeserializeObject(Of RecordStore)(IO.File.ReadAllText(name)), New RecordStore)
        r.File = name
        Return r
    End Function

    Public Sub Save()
        IO.File.WriteAllText(File, JsonConvert.SerializeObject(Me, Formatting.Indented))
    End Sub

    Public Function Kind(name As String) As SortedDictionary(Of Integer, Byte())
        Dim list As SortedDictionary(Of Integer, Byte()) = Nothing
        If Not Records.TryGetValue(name, list) Then
            list = New SortedDictionary(Of Integer, Byte())
            Records(name) = list
        End If
        Return list
    End Function
End Class

Partial Public Class GameServer

    ' The client's PLAYER_ADMIN: the panel's tasks and the editors ask for this access or more.
    Private Const AdminAccess As Integer = 4
    ' The client's PLAYER_MOD: from this access on (below 4) Insert opens the moderation panel, with
    ' its reports, go to, bring, jail and mute, and the chat takes /info, /warpmeto and /tptome.
    Private Const ModAccess As Integer = 1

    ''' <summary>One editor's records: its editor number, the message that saves one and the one that sends one back.</summary>
    Private Class RecordKind
        Public Name As String
        Public Editor As Integer
        Public SaveMessage As Integer
        Public UpdateMessage As Integer
        Public Sub New(name As String, editor As Integer, save As Integer, update As Integer)
            Me.Name = name : Me.Editor = editor : SaveMessage = save : UpdateMessage = update
        End Sub
    End Class

    Private Shared ReadOnly Kinds As RecordKind() = {
        New RecordKind("Item", 1, 30, 28), New RecordKind("Npc", 2, 31, 31), New RecordKind("Spell", 3, 33, 33),
        New RecordKind("Shop", 4, 32, 32), New RecordKind("Resource", 5, 45, 37), New RecordKind("Animation", 6, 50, 42),
        New RecordKind("Quest", 7, 73, 63), New RecordKind("Projectile", 8, 80, 73), New RecordKind("Moral", 9, 82, 74),
        New RecordKind("Card", 11, 84, 77), New RecordKind("Crafting", 13, 86, 79), New RecordKind("MapTopo", 14, 93, 93),
        New RecordKind("Condition", 16, 95, 95), New RecordKind("Puzzle", 21, 101, 110)}

    ' The record lists of SGameData, in its order; conditions follow after the marker 4.
    Private Shared ReadOnly GameDataKinds As String() = {"Puzzle", "Animation", "Npc", "Shop", "Spell", "Resource", "Moral", "Projectile", "Card", "Crafting", "Quest"}

    Private _records As RecordStore
    Private ReadOnly Muted As New Dictionary(Of String, Date)(StringComparer.OrdinalIgnoreCase)
    Private DayTime As Boolean = True

    Public ReadOnly Property Records As RecordStore
        Get
            If _records Is Nothing Then _records = RecordStore.Load(Store.Folder)
            Return _records
        End Get
    End Property

    Private Shared Function KindOf(name As String) As RecordKind
        Return Kinds.First(Function(k) k.Name = name)
    End Function

    Private Function InGameSessions() As List(Of Session)
        Return Sessions.Where(Function(x) x.InGame AndAlso x.Character IsNot Nothing).ToList()
    End Function

    ''' <summary>Staff only (admins, or from the given access on): other players get a notice and nothing is done.</summary>
    Private Function IsStaff(s As Session, Optional access As Integer = AdminAccess) As Boolean
        If s.Character IsNot Nothing AndAlso s.Character.Access >= access Then Return True
        Console.WriteLine("  refused: {0} is not staff", If(s.Character?.Name, "(nobody)"))
        Tell(s, "You need to be a high enough staff member to do this!")
        Return False
    End Function

#Region "Editors"

    ''' <summary>CRequestEditor: the editor's records as update messages, then SEditor with its number.</summary>
    Private Sub OnRequestEditor(s As Session, m As Message)
        If Not IsStaff(s) Then Return
        Dim editor = CInt(m("editor"))
        SendClasses(s)                                ' the editors list the classes (e.g. the item's class requirement)
        SendRecordsOf(s, editor)
        Send(s, 76, Sub(b) b.WriteUShort(CUShort(editor)))
    End Sub

    ''' <summary>CRequestData (an editor closed without saving): its records again, with those the join and the map entry send from the data files.</summary>
    Private Sub OnRequestData(s As Session, m As Message)
        Dim editor = CInt(m("type"))
        If editor = 4 Then
            SendShops(s)                              ' AllShops holds the kept shops in place of the shipped ones
            Return
        End If
        SendRecordsOf(s, editor)
        Select Case editor
            Case 2 : SendShippedNpcs(s)
            Case 7 : SendShippedQuests(s)
            Case 11 : SendCards(s, LoadSkills())
            Case 13 : SendRecipes(s, LoadSkills())
        End Select
    End Sub

    Private Sub SendRecordsOf(s As Session, editor As Integer)
        Dim kind = Kinds.FirstOrDefault(Function(k) k.Editor = editor)
        If kind Is Nothing Then Return
        For Each r In KeptRecords(kind.Name)
            SendUpdate(s, kind, r.Key, r.Value)
        Next
        If editor = 16 Then SendConditionVars(s)
    End Sub

    ''' <summary>A save message: the record is kept as its bytes and sent back to every player in the game.</summary>
    Private Sub OnSaveRecord(s As Session, m As Message, name As String)
        If Not IsStaff(s) Then Return
        Dim kind = KindOf(name)
        Dim id = CInt(m("id"))
        Dim data = RecordBytes(name, m)
        If JsonLayout(name) IsNot Nothing Then
            KeepJsonRecord(name, id, data)
        Else
            Records.Kind(name)(id) = data
            Records.Save()
        End If
        Console.WriteLine("  kept {0} {1} ({2} bytes)", name, id, data.Length)
        For Each o In InGameSessions()
            SendUpdate(o, kind, id, data)
        Next
    End Sub

    ''' <summary>
    ''' The record as the client's XxxData sub reads it. Most save messages carry exactly that; the
    ''' projectile and the map topo messages carry their fields one by one, so the stand-in writes
    ''' them in the layout it sends back (ProjectileData; the map topo entry of SMapTopoData).
    ''' </summary>
    Private Shared Function RecordBytes(name As String, m As Message) As Byte()
        Using b As New ByteBuffer
            Select Case name
                Case "Projectile"
                    b.WriteString(CStr(m("name")))
                    b.WriteInteger(CInt(m("damage")))
                    b.WriteUShort(CUShort(m("pic")))
                    b.WriteByte(CByte(m("range")))
                    b.WriteUShort(CUShort(m("speed")))
                    b.WriteUShort(CUShort(m("animation")))
                    b.WriteBoolean(CBool(m("light")))
                    For Each v In CType(m("int"), List(Of Object))
                        b.WriteInteger(CInt(v))
                    Next
                Case "MapTopo"
                    b.WriteString(CStr(m("name")))
                    b.WriteInteger(CInt(m("depth")))
                    For Each v As List(Of Object) In CType(m("items"), List(Of Object))
                        b.WriteInteger(CInt(v(0)))
                        b.WriteInteger(CInt(v(1)))
                        b.WriteInteger(CInt(v(2)))
                    Next
                Case Else
                    Return CType(m(name.ToLower()), Byte())
            End Select
            Return b.ToArray()
        End Using
    End Function

    ''' <summary>The record's update message, as the client's handler reads it.</summary>
    Private Sub SendUpdate(s As Session, kind As RecordKind, id As Integer, data As Byte())
        Send(s, kind.UpdateMessage, Sub(b)
                                        Select Case kind.Name
                                            Case "Item"
                                                b.WriteUShort(CUShort(id))
                                                b.WriteBytes(data)
                                            Case "Projectile"
                                                WriteProjectileUpdate(b, id, data)
                                            Case "Crafting"
                                                WriteCraftingUpdate(b, id, data)
                                            Case "MapTopo"
                                                b.WriteBoolean(True)      ' one entry
                                                b.WriteInteger(id)
                                                b.WriteBytes(data)
                                            Case Else
                                                b.WriteInteger(id)
                                                b.WriteBytes(data)
                                        End Select
                                    End Sub)
    End Sub

    ''' <summary>SUpdateProjectil reads U16 id, name, U16 damage, U16 pic, B range, U16 speed, U16 animation, light, 5 I32.</summary>
    Private Shared Sub WriteProjectileUpdate(b As ByteBuffer, id As Integer, data As Byte())
        Using r As New ByteBuffer
            r.WriteBytes(data)
            b.WriteUShort(CUShort(id))
            b.WriteString(r.ReadString())
            b.WriteUShort(CUShort(r.ReadInteger() And &HFFFF))
            b.WriteShort(r.ReadUShort())
            b.WriteByte(r.ReadByte())
            b.WriteShort(r.ReadUShort())
            b.WriteShort(r.ReadUShort())
            b.WriteBoolean(r.ReadBoolean())
            For i = 0 To 4
                b.WriteInteger(r.ReadInteger())
            Next
        End Using
    End Sub

    ''' <summary>CraftingData sends U16 amounts; SUpdateCrafting reads U16 id, the names, then I32 amounts.</summary>
    Private Shared Sub WriteCraftingUpdate(b As ByteBuffer, id As Integer, data As Byte())
        Using r As New ByteBuffer
            r.WriteBytes(data)
            b.WriteUShort(CUShort(id))
            b.WriteString(r.ReadString())
            b.WriteString(r.ReadString())
            For i = 0 To 3                            ' three requirements, then the reward
                b.WriteShort(r.ReadUShort())
                b.WriteInteger(CInt(r.ReadUShort()) And &HFFFF)
            Next
        End Using
    End Sub

    ''' <summary>CSaveConditionVar: the 100 names, kept and sent to every player (SSendConditionVar).</summary>
    Private Sub OnSaveConditionVars(s As Session, m As Message)
        If Not IsStaff(s) Then Return
        Records.ConditionVars = CType(m("vars"), List(Of Object)).Select(Function(v) CStr(v)).ToArray()
        Records.Save()
        Console.WriteLine("  kept the condition variables ({0} named)", Records.ConditionVars.Count(Function(v) v <> ""))
        For Each o In InGameSessions()
            SendConditionVars(o)
        Next
    End Sub

    Private Sub SendConditionVars(s As Session)
        Send(s, 107, Sub(b)
                         For i = 0 To 99
                             b.WriteString(At(Records.ConditionVars, i))
                         Next
                     End Sub)
    End Sub

    ''' <summary>The record lists of SGameData (puzzles .. quests, then the conditions behind the marker 4).</summary>
    Private Sub WriteGameDataRecords(b As ByteBuffer)
        For Each name In GameDataKinds
            If JsonLayout(name) IsNot Nothing Then
                b.WriteUShort(0)                      ' spells and morals: sent on their own at the join (SendBelongings)
            Else
                WriteRecordList(b, name)
            End If
        Next
        If Records.Kind("Condition").Count > 0 Then
            b.WriteByte(4)
            WriteRecordList(b, "Condition")
        Else
            b.WriteByte(0)
        End If
    End Sub

    Private Sub WriteRecordList(b As ByteBuffer, name As String)
        Dim list = Records.Kind(name)
        Dim shipped = If(name = "Quest", ShippedQuests(), New List(Of QuestInfo))   ' quests.json's, which the client counts here
        b.WriteUShort(CUShort(list.Count + shipped.Count))
        For Each r In list
            b.WriteUShort(CUShort(r.Key))
            b.WriteBytes(r.Value)
        Next
        For Each q In shipped
            b.WriteUShort(CUShort(q.Id))
            WriteQuest(b, q)
        Next
    End Sub

    ''' <summary>At the join: the kept map topos (SMapTopoData, all 50), condition variables and, for staff, the admin lists (#104, which the editors list). Items, spells and morals go with SendBelongings.</summary>
    Private Sub SendJoinRecords(s As Session)
        Dim topos = Records.Kind("MapTopo")
        If topos.Count > 0 Then
            Send(s, 93, Sub(b)
                            b.WriteBoolean(False)     ' all 50
                            For i = 1 To 50
                                b.WriteInteger(i)
                                If topos.ContainsKey(i) Then b.WriteBytes(topos(i)) Else b.WriteString("")
                            Next
                        End Sub)
        End If
        If Records.ConditionVars.Any(Function(v) v <> "") Then SendConditionVars(s)
        If s.Character IsNot Nothing AndAlso s.Character.Access >= AdminAccess Then
            For info = 0 To 4                         ' staff: the admin lists the editors fill their lists from
                SendAdminInfo(s, info)
            Next
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Items, spells and morals are kept where the in-game jobs read them (items.json, spells.json,
    ''' morals.json; GameServer.Character.vb), by field name in the layout of the client's XxxData.
    ''' </summary>
    Private Shared Function JsonLayout(name As String) As String
        Select Case name
            Case "Item" : Return ItemLayout
            Case "Spell" : Return SpellLayout
            Case "Moral" : Return MoralLayout
        End Select
        Return Nothing
    End Function

    ''' <summary>The kept records of a kind, by id, as the bytes the client's XxxData sub reads.</summary>
    Private Function KeptRecords(name As String) As SortedDictionary(Of Integer, Byte())
        Dim layout = JsonLayout(name)
        If layout Is Nothing Then Return Records.Kind(name)
        Dim list As New SortedDictionary(Of Integer, Byte())
        For Each r In JsonRecords(name)
            If name = "Moral" Then r("Bool") = New JArray(Enumerable.Range(0, 26).Select(Function(i) If(r("Flags")?.ToObject(Of List(Of String))(), New List(Of String)).Contains([Enum].GetName(GetType(_MapMoralBool), i))))
            Using b As New ByteBuffer
                WriteRecord(b, layout, r)
                list(r.Value(Of Integer)("Id")) = b.ToArray()
            End Using
        Next
        Return list
    End Function

    Private Function JsonRecords(name As String) As List(Of JObject)
        Select Case name
            Case "Item" : Return Store.LoadItems().Items
            Case "Spell" : Return Store.LoadSpells()
            Case Else : Return Store.LoadMorals()
        End Select
    End Function

    ''' <summary>The record read by field name and put in place of the one with its id (or added).</summary>
    Private Sub KeepJsonRecord(name As String, id As Integer, data As Byte())
        Dim record As New JObject From {{"Id", id}}
        Using r As New ByteBuffer
            r.WriteBytes(data)
            For Each part In JsonLayout(name).Split(";"c)
                Dim f = FieldSpec.Match(part.Trim())
                If f.Groups("n").Success Then
                    record(f.Groups("name").Value) = New JArray(Enumerable.Range(0, CInt(f.Groups("n").Value)).Select(Function(i) ReadField(r, f.Groups("type").Value)).ToArray())
                Else
                    record(f.Groups("name").Value) = ReadField(r, f.Groups("type").Value)
                End If
            Next
        End Using
        If name = "Moral" Then
            Dim flags = CType(record("Bool"), JArray)
            record("Flags") = New JArray(Enumerable.Range(0, 26).Where(Function(i) flags(i).Value(Of Boolean)()).Select(Function(i) [Enum].GetName(GetType(_MapMoralBool), i)).ToArray())
            record.Remove("Bool")
        End If
        Dim file = Path.Combine(Store.Folder, name.ToLower() & "s.json")
        If name = "Item" Then
            Dim items = Store.LoadItems()
            items.Items.RemoveAll(Function(x) x.Value(Of Integer)("Id") = id)
            items.Items.Add(record)
            items.Items.Sort(Function(a, b) a.Value(Of Integer)("Id").CompareTo(b.Value(Of Integer)("Id")))
            IO.File.WriteAllText(file, JsonConvert.SerializeObject(items, Formatting.Indented))
        Else
            Dim list = JsonRecords(name)
            list.RemoveAll(Function(x) x.Value(Of Integer)("Id") = id)
            list.Add(record)
            list.Sort(Function(a, b) a.Value(Of Integer)("Id").CompareTo(b.Value(Of Integer)("Id")))
            IO.File.WriteAllText(file, JsonConvert.SerializeObject(list, Formatting.Indented))
        End If
    End Sub

    Private Shared Function ReadField(r As ByteBuffer, type As String) As JToken
        If type.StartsWith("(") Then Return New JArray(type.Trim("("c, ")"c).Split(","c).Select(Function(p) ReadField(r, p.Trim())).ToArray())
        Select Case type
            Case "B" : Return CInt(r.ReadByte())
            Case "Bool" : Return r.ReadBoolean()
            Case "I16" : Return CInt(r.ReadShort())
            Case "U16" : Return CInt(r.ReadUShort()) And &HFFFF
            Case "I32" : Return r.ReadInteger()
            Case "I64" : Return r.ReadLong()
            Case "Str" : Return r.ReadString()
            Case "V2"
                Dim v = r.ReadVector2()
                Return New JArray(CInt(v.x), CInt(v.y))
        End Select
        Throw New ArgumentException("unknown field type " & type)
    End Function

#Region "Map editor"

    ''' <summary>
    ''' CMapData (the client's ServerMapData): the map is kept with the next revision, and every
    ''' player on it gets it back (SMapData with the map and an empty map cache).
    ''' </summary>
    Private Sub OnMapData(s As Session, m As Message)
        If Not IsStaff(s) Then Return
        Dim map As MapInfo
        Dim number As Integer
        Using r As New ByteBuffer
            r.WriteBytes(CType(m("map"), Byte()))
            number = CInt(r.ReadUShort()) And &HFFFF
            map = ReadEditorMap(r)
        End Using
        Dim old = Store.LoadMap(number)
        ' The client keeps Data1-4 only of the DataTiles types, so a warp or other tile it got from
        ' the map comes back with them empty: that tile keeps the store's data, if the type is the same.
        For x = 0 To map.MaxX
            For y = 0 To map.MaxY
                Dim t = map.TileAt(x, y), was = If(old?.TileAt(x, y), New TileInfo)
                If Not DataTiles.Contains(t.Type) AndAlso t.Type = was.Type AndAlso t.Data1 = 0 AndAlso t.Data2 = 0 AndAlso t.Data3 = 0 AndAlso t.Data4 = "" Then
                    t.Data1 = was.Data1 : t.Data2 = was.Data2 : t.Data3 = was.Data3 : t.Data4 = was.Data4
                End If
            Next
        Next
        map.Revision = Math.Max(map.Revision, If(old Is Nothing, 0, old.Revision)) + 1
        Directory.CreateDirectory(Path.Combine(Store.Folder, "maps"))
        File.WriteAllText(Path.Combine(Store.Folder, "maps", $"map{number}.json"), JsonConvert.SerializeObject(map, Formatting.Indented))
        Console.WriteLine("  kept map {0} ""{1}"" revision {2}", number, map.Name, map.Revision)
        For Each o In InGameSessions().Where(Function(x) x.Character.Map = number)
            Send(o, 20, Sub(b)
                            b.WriteBoolean(True)
                            b.WriteInteger(number)
                            WriteMap(b, map)
                            WriteEmptyMapCache(b)
                        End Sub)
        Next
    End Sub

    Private Shared Sub WriteEmptyMapCache(b As ByteBuffer)
        b.WriteByte(0)                                ' map NPCs
        b.WriteByte(0)                                ' map items
        b.WriteInteger(0)                             ' resources
        b.WriteUShort(0)                              ' event count
        b.WriteBoolean(False)                         ' travel
        b.WriteUShort(0)                              ' events
        b.WriteInteger(0)                             ' traps
    End Sub

    ''' <summary>The map in ServerMapData's order (after the map number). Only the tiles listed are set.</summary>
    Private Shared Function ReadEditorMap(r As ByteBuffer) As MapInfo
        Dim map As New MapInfo
        With map
            .Name = r.ReadString()
            .ESName = r.ReadString()
            .MaxX = r.ReadByte()
            .MaxY = r.ReadByte()
            .Revision = r.ReadInteger()
            .Region = r.ReadInteger()
            .Image = r.ReadInteger()
            .Moral = r.ReadInteger()
            .Up = r.ReadInteger()
            .Down = r.ReadInteger()
            .Left = r.ReadInteger()
            .Right = r.ReadInteger()
            .BootMap = r.ReadInteger()
            .BootX = r.ReadInteger()
            .BootY = r.ReadInteger()
            .Fog = r.ReadInteger()
            .FogOpacity = r.ReadByte()
            .FogSpeed = r.ReadInteger()
            .TileA = r.ReadInteger()
            .TileB = r.ReadInteger()
            .DayNight = r.ReadInteger()
            .Parallax = r.ReadInteger()
            .ParallaxType = r.ReadByte()
            .Ambience = r.ReadString()
            .NightAlpha = r.ReadInteger()
            .InstanceMax = r.ReadInteger()
            .MapCondition = r.ReadInteger()
            r.ReadVector2()                           ' puzzle area: not kept by the stand-in
            r.ReadVector2()
            Dim drillA = r.ReadVector2(), drillB = r.ReadVector2(), offset = r.ReadVector2()
            .Drill = {CInt(drillA.x), CInt(drillA.y), CInt(drillB.x), CInt(drillB.y)}
            .TileOffset = {CInt(offset.x), CInt(offset.y)}
            .Tile = New TileInfo(.MaxX)() {}
            For x = 0 To .MaxX
                .Tile(x) = New TileInfo(.MaxY) {}
            Next
            Dim count = r.ReadInteger()
            For i = 1 To count
                Dim pos = r.ReadVector2()
                Dim t As New TileInfo With {.DirBlock = r.ReadByte(), .Type = r.ReadByte()}
                If Not {0, 1, 4, 11}.Contains(t.Type) Then
                    t.Data1 = r.ReadInteger()
                    t.Data2 = r.ReadInteger()
                    t.Data3 = r.ReadInteger()
                    t.Data4 = r.ReadString()
                End If
                t.Topo = r.ReadInteger()
                If t.Topo > 0 Then t.DataTopo1 = r.ReadInteger()
                If pos.x <= .MaxX AndAlso pos.y <= .MaxY Then .Tile(CInt(pos.x))(CInt(pos.y)) = t
            Next
            For i = 0 To 49
                .Npc(i) = r.ReadInteger()
            Next
            .BackgroundColor = r.ReadString()
            .PlayerStore = r.ReadBoolean()
        End With
        Return map
    End Function

#End Region

#Region "Admin panel and moderation"

    Private Function FindPlayer(name As String) As Session
        Return InGameSessions().FirstOrDefault(Function(x) String.Equals(x.Character.Name, Trim(name), StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>The named player in the game, or a notice to the admin and Nothing.</summary>
    Private Function Target(s As Session, name As String) As Session
        Dim t = FindPlayer(name)
        If t Is Nothing Then Tell(s, $"{Trim(name)} is not in the game.")
        Return t
    End Function

    ''' <summary>AdminTask (the client's AdminTask enum): B task; I32 var1; Str var2.</summary>
    Private Sub OnAdminTask(s As Session, m As Message)
        If Not IsStaff(s, If({6, 9, 10, 11, 12}.Contains(CInt(m("task"))), ModAccess, AdminAccess)) Then Return
        Dim c = s.Character
        Dim var1 = CInt(m("var1"))
        Dim var2 = CStr(m("var2"))
        Dim t As Session
        Select Case CInt(m("task"))
            Case 0                                    ' WarpTo: the map, same place
                Warp(s, var1, c.X, c.Y)
            Case 1                                    ' Shop: the shop at that place in the panel's list (named shops)
                OpenShop(s, var1)
            Case 2                                    ' Heal
                t = Target(s, var2)
                If t Is Nothing Then Return
                For i = 0 To 2
                    t.Character.Vitals(i) = t.Character.MaxVitals(i)
                Next
                SendVitals(t)
                SendDeath(t, False)
            Case 3                                    ' Kill
                t = Target(s, var2)
                If t Is Nothing Then Return
                t.Character.Vitals(0) = 0
                SendVitals(t)
                SendDeath(t, True)
            Case 4                                    ' Earthquake on the admin's map
                For Each o In InGameSessions().Where(Function(x) x.Character.Map = c.Map)
                    Send(o, 117, Sub(b) b.WriteByte(1))
                Next
            Case 5                                    ' WarpMap: map and "x,y"
                Dim xy = var2.Split(New Char() {","c, " "c, ";"c}, StringSplitOptions.RemoveEmptyEntries)
                Dim x, y As Integer
                If xy.Length <> 2 OrElse Not Integer.TryParse(xy(0), x) OrElse Not Integer.TryParse(xy(1), y) Then
                    Tell(s, $"The position ""{var2}"" is not x,y.")
                    Return
                End If
                Warp(s, var1, x, y)
            Case 6, 9                                 ' Mute (minutes, 5 when none), Jail (hours)
                t = Target(s, var2)
                If t Is Nothing Then Return
                If CInt(m("task")) = 6 Then
                    Dim minutes = If(var1 > 0, var1, 5)
                    Muted(t.Character.Name) = Date.Now.AddMinutes(minutes)
                    Tell(t, $"You are muted for {minutes} minutes.")
                    Tell(s, $"{t.Character.Name} is muted for {minutes} minutes.")
                Else
                    Warp(t, Records.Jail.Map, Records.Jail.X, Records.Jail.Y)
                    Tell(t, $"You are jailed for {var1} hours.")
                    Tell(s, $"{t.Character.Name} is jailed for {var1} hours.")
                End If
            Case 7                                    ' Time: day and night swap for everyone
                DayTime = Not DayTime
                For Each o In InGameSessions()
                    Send(o, 65, Sub(b)
                                    b.WriteBoolean(DayTime)
                                    b.WriteString(Date.Now.ToString())
                                End Sub)
                Next
            Case 8                                    ' CloneEvent: condition var1 copied into number var2
                Dim into As Integer
                Dim from As Byte() = Nothing
                If Not Integer.TryParse(var2, into) OrElse Not Records.Kind("Condition").TryGetValue(var1, from) Then
                    Tell(s, $"Condition {var1} can't be cloned into ""{var2}"".")
                    Return
                End If
                Records.Kind("Condition")(into) = from
                Records.Save()
                Console.WriteLine("  kept Condition {0} (a clone of {1})", into, var1)
                For Each o In InGameSessions()
                    SendUpdate(o, KindOf("Condition"), into, from)
                Next
            Case 10                                   ' GoTo: the admin goes to the player
                t = Target(s, var2)
                If t IsNot Nothing Then Warp(s, t.Character.Map, t.Character.X, t.Character.Y)
            Case 11                                   ' Bring: the player comes to the admin
                t = Target(s, var2)
                If t IsNot Nothing Then Warp(t, c.Map, c.X, c.Y)
            Case 12                                   ' remove_Item: the player's inventory slot var1 is emptied
                t = Target(s, var2)
                If t Is Nothing OrElse t.Character.Inventory Is Nothing OrElse var1 < 1 OrElse var1 > 49 Then Return
                t.Character.Inventory(var1) = New InvSlot
                Store.SaveAccounts()
                SendInvSlot(t, var1)
        End Select
    End Sub

    Private Sub OnWarpMeTo(s As Session, m As Message)
        If Not IsStaff(s, ModAccess) Then Return
        Dim t = Target(s, CStr(m("name")))
        If t IsNot Nothing Then Warp(s, t.Character.Map, t.Character.X, t.Character.Y)
    End Sub

    Private Sub OnWarpToMe(s As Session, m As Message)
        If Not IsStaff(s, ModAccess) Then Return
        Dim t = Target(s, CStr(m("name")))
        If t IsNot Nothing Then Warp(t, s.Character.Map, s.Character.X, s.Character.Y)
    End Sub

    ''' <summary>CAdminWarp (shift + right click on the map): to that tile of the same map.</summary>
    Private Sub OnAdminWarp(s As Session, m As Message)
        If Not IsStaff(s) Then Return
        Warp(s, s.Character.Map, CInt(m("x")), CInt(m("y")))
    End Sub

    ''' <summary>
    ''' On the same map the player and everyone there get the new place (SPlayerXYMap). To another
    ''' map: the map check; the client asks for the map (CNeedMap) once its fade ends, and the
    ''' player's data with the new place follow the map (OnNeedMap).
    ''' </summary>
    Private Sub Warp(s As Session, mapNum As Integer, x As Integer, y As Integer)
        Dim c = s.Character
        Dim map = Store.LoadMap(mapNum)
        If map Is Nothing OrElse x < 0 OrElse y < 0 OrElse x > map.MaxX OrElse y > map.MaxY Then
            Tell(s, $"There is no place {x},{y} on map {mapNum}.")
            Return
        End If
        Dim sameMap = c.Map = mapNum
        c.Map = mapNum
        c.X = x
        c.Y = y
        Store.SaveAccounts()
        Console.WriteLine("  {0} warped to map {1} ({2},{3})", c.Name, mapNum, x, y)
        If sameMap Then
            For Each o In InGameSessions().Where(Function(p) p.Character.Map = mapNum)
                Send(o, 71, Sub(b)
                                b.WriteUShort(CUShort(s.Index))
                                b.WriteByte(CByte(c.Dir))
                                b.WriteByte(CByte(x))
                                b.WriteByte(CByte(y))
                            End Sub)
            Next
        Else
            SendCheckForMap(s, mapNum, map)
        End If
    End Sub

    Private Sub SendDeath(t As Session, dead As Boolean)
        For Each o In InGameSessions().Where(Function(p) p.Character.Map = t.Character.Map)
            Send(o, 81, Sub(b)
                            b.WriteUShort(CUShort(t.Index))
                            b.WriteBoolean(dead)
                        End Sub)
        Next
    End Sub

    ''' <summary>
    ''' Every shop by number, as the client holds them: those of economy.json, the forge and master
    ''' shops of skills.json, and the shop editor's records in place of those with their number.
    ''' </summary>
    Private Function AllShops() As SortedDictionary(Of Integer, Byte())
        Dim shops As New SortedDictionary(Of Integer, Byte())
        Dim skills = LoadSkills()
        For Each e In LoadEconomy().Shops.Concat({skills.ForgeShop, skills.MasterShop}).Where(Function(x) x IsNot Nothing)
            Using b As New ByteBuffer
                WriteShop(b, e)
                shops(e.Id) = b.ToArray().Skip(4).ToArray()   ' the record after its I32 number
            End Using
        Next
        For Each r In Records.Kind("Shop")
            shops(r.Key) = r.Value
        Next
        Return shops
    End Function

    ''' <summary>
    ''' SOpenShop for the shop at that place of the panel's list (1 = the first shop with a name, by
    ''' number, of AllShops). The stand-in keeps no haircut colours, sprites or forge
    ''' recipes: those shop types get white, sprite 0 and empty recipes for their items.
    ''' </summary>
    Private Sub OpenShop(s As Session, place As Integer)
        Dim named = AllShops().Where(Function(r) RecordName(r.Value) <> "").ToList()
        If place < 1 OrElse place > named.Count Then
            Tell(s, "Choose a shop in the list.")
            Return
        End If
        Dim shop = named(place - 1)
        StateOf(s).Shop = shop.Key                    ' buying and selling go to this shop
        Console.WriteLine("  {0} opens shop {1} ""{2}""", s.Character.Name, shop.Key, RecordName(shop.Value))
        Send(s, 48, Sub(b)
                        b.WriteUShort(CUShort(shop.Key))
                        b.WriteUShort(0)              ' mastery: none
                        b.WriteUShort(0)
                        Using r As New ByteBuffer
                            r.WriteBytes(shop.Value)
                            r.ReadString()
                            r.ReadByte()              ' buy rate, price item, order
                            r.ReadUShort()
                            r.ReadByte()
                            Dim type = r.ReadByte()
                            r.ReadUShort()            ' picture
                            For i = 1 To 36
                                r.ReadUShort()        ' cost item and value, item and value, required variable
                                r.ReadUInteger()
                                Dim item = CInt(r.ReadUShort()) And &HFFFF
                                Dim value = r.ReadUInteger()
                                r.ReadLong()
                                If (type = 1 OrElse type = 4) AndAlso item = 0 Then Exit For
                                If type = 1 Then b.WriteString(White)
                                If type = 4 Then b.WriteUShort(0)
                                If type = 2 AndAlso value > 0 Then
                                    b.WriteString("")
                                    b.WriteUShort(0)
                                    b.WriteLong(0)
                                    b.WriteInteger(0)
                                    For n = 1 To 10
                                        b.WriteUShort(0)
                                        b.WriteInteger(0)
                                    Next
                                End If
                            Next
                        End Using
                    End Sub)
    End Sub

    Private Shared Function RecordName(data As Byte()) As String
        Using r As New ByteBuffer
            r.WriteBytes(data)
            Return r.ReadString()
        End Using
    End Function

    ''' <summary>CSpawnItem: the item lies under the admin, for everyone on the map (SSpawnItem).</summary>
    Private Sub OnSpawnItem(s As Session, m As Message)
        If Not IsStaff(s) Then Return
        Dim item = CInt(m("item"))
        If Not KeptRecords("Item").ContainsKey(item) Then
            Tell(s, $"There is no item {item}.")
            Return
        End If
        Dim c = s.Character
        Dim slot = 1 + SpawnedItems.Where(Function(i) i.Map = c.Map).Count()
        SpawnedItems.Add(New StartPoint With {.Map = c.Map, .X = c.X, .Y = c.Y})
        Console.WriteLine("  item {0} x{1} lies on map {2} ({3},{4}), slot {5}", item, m("amount"), c.Map, c.X, c.Y, slot)
        For Each o In InGameSessions().Where(Function(p) p.Character.Map = c.Map)
            Send(o, 27, Sub(b)
                            b.WriteByte(CByte(Math.Min(slot, 255)))   ' high index
                            b.WriteByte(CByte(Math.Min(slot, 255)))
                            b.WriteUShort(CUShort(item))
                            b.WriteUShort(CUShort(s.Index))
                            b.WriteInteger(CInt(m("amount")))
                            b.WriteUShort(CUShort(c.X))
                            b.WriteUShort(CUShort(c.Y))
                        End Sub)
        Next
    End Sub

    Private ReadOnly SpawnedItems As New List(Of StartPoint)

    ''' <summary>CRequestLevelUp: one level more (SPlayerEXP, and the player's data for the level shown).</summary>
    Private Sub OnLevelUp(s As Session)
        If Not IsStaff(s) Then Return
        Dim c = s.Character
        c.Level += 1
        c.Exp = 0
        Store.SaveAccounts()
        Console.WriteLine("  {0} is level {1}", c.Name, c.Level)
        Dim perLevel = Store.LoadGameData().ExpPerLevel
        Send(s, 40, Sub(b)
                        b.WriteUShort(CUShort(c.Level))
                        b.WriteULong(CULng(c.Exp))
                        b.WriteULong(CULng(c.Level * perLevel))
                    End Sub)
        SendPlayerData(s, c)
    End Sub

    ''' <summary>CMapRespawn: the map's NPCs and items again, as the store has them (none), for everyone on the map.</summary>
    Private Sub OnMapRespawn(s As Session)
        If Not IsStaff(s) Then Return
        Dim mapNum = s.Character.Map
        SpawnedItems.RemoveAll(Function(i) i.Map = mapNum)
        For Each o In InGameSessions().Where(Function(p) p.Character.Map = mapNum)
            Send(o, 20, Sub(b)
                            b.WriteBoolean(False)
                            WriteEmptyMapCache(b)
                        End Sub)
        Next
        Tell(s, $"Map {mapNum} respawned.")
    End Sub

    ''' <summary>CGetAdminInfo: SGetAdminInfo with the list asked for (ADMIN_SWITCH).</summary>
    Private Sub OnGetAdminInfo(s As Session, m As Message)
        If Not IsStaff(s) Then Return
        SendAdminInfo(s, CInt(m("info")))
    End Sub

    Private Sub SendAdminInfo(s As Session, info As Integer)
        Dim players = InGameSessions()
        Send(s, 104, Sub(b)
                         b.WriteByte(CByte(info))
                         Select Case info
                             Case 0                   ' maps 1-300: name, players on it
                                 For i = 1 To 300
                                     Dim map = Store.LoadMap(i)
                                     b.WriteString(If(map Is Nothing, "", map.Name))
                                     b.WriteUShort(CUShort(players.Where(Function(p) p.Character.Map = i).Count()))
                                 Next
                             Case 1                   ' puzzles 1-50
                                 Dim puzzles = Records.Kind("Puzzle")
                                 For i = 1 To 50
                                     b.WriteString(If(puzzles.ContainsKey(i), RecordName(puzzles(i)), ""))
                                 Next
                             Case 2                   ' party quests: none kept
                                 For i = 1 To 10
                                     b.WriteString("")
                                 Next
                             Case 3                   ' elements: none kept
                                 b.WriteByte(0)
                             Case 4                   ' experience to each level
                                 Dim perLevel = Store.LoadGameData().ExpPerLevel
                                 b.WriteUShort(100)
                                 For i = 1 To 100
                                     b.WriteLong(i * perLevel)
                                 Next
                         End Select
                     End Sub)
    End Sub

    ''' <summary>ReportPlayer: kept for the moderation panel.</summary>
    Private Sub OnReport(s As Session, m As Message)
        Records.Reports.Add($"{If(s.Character?.Name, "?")} reports {m("name")}: {m("report")}")
        Records.Save()
    End Sub

    ''' <summary>CButton on the moderation panel: 0 the reports, 1 drop one, 2 the OX questions (GetModInfo).</summary>
    Private Sub OnModeration(s As Session, m As Message)
        If CInt(m("interface")) <> UIEnum.MODERATION OrElse Not IsStaff(s, ModAccess) Then Return
        Select Case CInt(m("button"))
            Case 1
                Dim i = CInt(m("intValue"))
                If i >= 0 AndAlso i < Records.Reports.Count Then
                    Records.Reports.RemoveAt(i)
                    Records.Save()
                End If
                SendReports(s)
            Case 0
                SendReports(s)
            Case 2
                Send(s, 148, Sub(b)
                                 b.WriteByte(1)       ' MODINFO.OXGame
                                 b.WriteByte(CByte(Records.OXQuestions.Count))
                                 For Each q In Records.OXQuestions
                                     b.WriteString(q)
                                 Next
                             End Sub)
        End Select
    End Sub

    ''' <summary>The client reads reports 0 .. count, so an empty one ends the list.</summary>
    Private Sub SendReports(s As Session)
        Send(s, 148, Sub(b)
                         b.WriteByte(0)               ' MODINFO.Reports
                         b.WriteInteger(Records.Reports.Count)
                         If Records.Reports.Count > 0 Then
                             For Each r In Records.Reports
                                 b.WriteString(r)
                             Next
                             b.WriteString("")
                         End If
                     End Sub)
    End Sub

    ''' <summary>A muted player's chat is dropped until the time runs out.</summary>
    Private Function IsMuted(s As Session) As Boolean
        Dim until As Date
        If s.Character Is Nothing OrElse Not Muted.TryGetValue(s.Character.Name, until) OrElse until < Date.Now Then Return False
        Tell(s, "You are muted.")
        Return True
    End Function

#End Region

End Class
