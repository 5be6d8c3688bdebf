' Part of the stand-in for the game server: what the player owns and the in-game jobs on it
' (inventory, equipment, stat points, hotbar, spell casting). The records come from the store:
'   items.json      the item records the client's ItemData reads (by field name; a missing field is 0)
'   spells.json     the spell records the client's SpellData reads
'   morals.json     the map morals (what may be done on a map): names of the flags that hold
'   character.json  what a character starts with: inventory, spells by class, stat points
' A character's belongings are kept in accounts.json with the character.

Imports System.IO
Imports System.IO.Compression
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class Character
    ' Inventory slots 1 to 49 (entry 0 unused); Nothing until the character first joins.
    Public Property Inventory As InvSlot()
    ' Spell slots 1 to 42 (entry 0 unused): spell numbers.
    Public Property Spells As Integer()
    ' The 64 hotbar entries.
    Public Property Hotbar As HotbarSlot()
End Class

Public Class InvSlot
    Public Property Num As Integer
    Public Property Value As Integer
End Class

Public Class HotbarSlot
    ' 0 none, 1 an item, 2 a spell (the client's HotbarSlotType); Slot is the item or spell number.
    Public Property Type As Integer
    Public Property Slot As Integer
End Class

Public Class CharacterStart
    Public Property Inventory As New List(Of InvSlot)
    ' Spell numbers by class number.
    Public Property Spells As New Dictionary(Of Integer, List(Of Integer))
    Public Property StatPoints As Integer
End Class

Public Class ItemStore
    ' Each record has its "Id" and the fields of ItemLayout.
    Public Property Items As New List(Of JObject)
    ' The 28 daily-check rewards (item, value) sent with the items.
    Public Property DailyCheck As New List(Of InvSlot)
End Class

Partial Public Class Store
    Public Function LoadItems() As ItemStore
        Return JsonConvert.DeserializeObject(Of ItemStore)(File.ReadAllText(Path.Combine(Folder, "items.json")))
    End Function

    Public Function LoadSpells() As List(Of JObject)
        Return JsonConvert.DeserializeObject(Of List(Of JObject))(File.ReadAllText(Path.Combine(Folder, "spells.json")))
    End Function

    ''' <summary>The map morals: "Flags" lists the _MapMoralBool names that hold.</summary>
    Public Function LoadMorals() As List(Of JObject)
        Return JsonConvert.DeserializeObject(Of List(Of JObject))(File.ReadAllText(Path.Combine(Folder, "morals.json")))
    End Function

    Public Function LoadStart() As CharacterStart
        Return JsonConvert.DeserializeObject(Of CharacterStart)(File.ReadAllText(Path.Combine(Folder, "character.json")))
    End Function
End Class

Partial Public Class GameServer

    ' The field order and wire types of the client's ItemData and SpellData (modGameEditors), in
    ' the types of its ItemRec and SpellRec: "N*T name" repeats, "(T,T) name" is a group.
    Private Const ItemLayout As String = "Str Name; 7*U16 AddStat; U16 Animation; B BindType; 3*I32 VitalMode; 6*B ClassReq; " &
        "U16 Data1; I32 Data2; B Tool; U16 LevelReq; B AccessReq; U16 PaperdollSprite; V2 PaperdollOffset; U16 Pic; I32 Price; " &
        "I32 SpecialPrice; B Rarity; I64 Speed; 7*U16 StatReq; B Type; Str Desc; Bool Stackable; I32 Overol; B PaperWidth; " &
        "U16 Projectile; I32 MType; U16 HPBonus; U16 MPBonus; U16 WarpMap; B WarpX; B WarpY; I32 IsHair; I32 Amount; U16 Recipe; " &
        "21*I32 Int; 2*Bool Bool; 4*U16 UInt16; 2*Str StringList; 3*U16 ExtraStat; 4*(U16,B) Element; 5*I16 Attribute; " &
        "I32 Revision; U16 ScriptNum; Bool Percentage"
    Private Const SpellLayout As String = "B AccessReq; B AoE; U16 CastAnim; U16 CastTime; U16 CDTime; B ClassReq; B Dir; U16 Duration; " &
        "U16 Icon; U16 Interval; Bool IsAoE; U16 LevelReq; U16 Map; U16 MPCost; Str Name; Str ESName; Str Desc; B Range; " &
        "U16 SpellAnim; U16 StunDuration; B Type; I32 Vital; B X; B Y; B BuffType; B Frame; U16 NextRank; I32 NextUses; " &
        "B MaxMob; B Stat; B Cases; Bool ElementBased; Bool ClassBasic; Bool CastWalking; U16 HPCost; 14*I32 Int; 4*Bool Bool"
    Private Const MoralLayout As String = "Str Name; 26*Bool Bool; 2*I32 Int; Bool Warp; Bool CanCastBuff"
    Private Shared ReadOnly FieldSpec As New Regex("^(?:(?<n>\d+)\*)?(?<type>\([^)]*\)|\w+)\s+(?<name>\w+)$")

    ' Item types 1 to 16 (ITEM_TYPE_*) are worn in these Equipment slots; 17 is a consumable.
    Private Shared ReadOnly EquipSlotOfType As Integer() = {0, 6, 7, 3, 11, 2, 12, 10, 1, 4, 9, 5, 13, 14, 16, 15, 8}
    Private Const TypeConsume As Integer = 17
    Private Const TypeSpell As Integer = 20
    Private Const InventoryWindow As Integer = 5     ' UIEnum.INVENTORY, the swap type of the inventory
    Private Const SpellsWindow As Integer = 6        ' UIEnum.SPELLS

#Region "Records"

    ''' <summary>Writes the record's fields in the layout's order; a missing field goes out as 0 or "".</summary>
    Private Shared Sub WriteRecord(b As ByteBuffer, layout As String, record As JObject)
        For Each part In layout.Split(";"c)
            Dim f = FieldSpec.Match(part.Trim())
            Dim token = record(f.Groups("name").Value)
            If f.Groups("n").Success Then
                For i = 0 To CInt(f.Groups("n").Value) - 1
                    WriteField(b, f.Groups("type").Value, Entry(token, i))
                Next
            Else
                WriteField(b, f.Groups("type").Value, token)
            End If
        Next
    End Sub

    Private Shared Function Entry(token As JToken, i As Integer) As JToken
        If TypeOf token Is JArray AndAlso i < CType(token, JArray).Count Then Return token(i)
        Return Nothing
    End Function

    Private Shared Sub WriteField(b As ByteBuffer, type As String, token As JToken)
        If type.StartsWith("(") Then
            Dim parts = type.Trim("("c, ")"c).Split(","c)
            For j = 0 To parts.Length - 1
                WriteField(b, parts(j).Trim(), Entry(token, j))
            Next
            Return
        End If
        If token IsNot Nothing AndAlso token.Type = JTokenType.Null Then token = Nothing
        Dim number = If(token Is Nothing OrElse type = "Str" OrElse type = "V2", 0L,
                        If(token.Type = JTokenType.Boolean, If(token.Value(Of Boolean)(), 1L, 0L), token.ToObject(Of Long)()))
        Select Case type
            Case "B" : b.WriteByte(CByte(number))
            Case "Bool" : b.WriteBoolean(number <> 0)
            Case "I16" : b.WriteShort(CShort(number))
            Case "U16" : b.WriteUShort(CUShort(number))
            Case "I32" : b.WriteInteger(CInt(number))
            Case "I64" : b.WriteLong(number)
            Case "Str" : b.WriteString(If(token Is Nothing, "", token.ToString()))
            Case "V2" : b.WriteVector2(New Vector2(If(Entry(token, 0)?.ToObject(Of Integer)(), 0), If(Entry(token, 1)?.ToObject(Of Integer)(), 0)))
        End Select
    End Sub

    Private Function FindItem(num As Integer) As JObject
        Return Store.LoadItems().Items.FirstOrDefault(Function(r) r.Value(Of Integer)("Id") = num)
    End Function

    Private Function FindSpell(num As Integer) As JObject
        Return Store.LoadSpells().FirstOrDefault(Function(r) r.Value(Of Integer)("Id") = num)
    End Function

    Private Shared Function Field(record As JObject, name As String, Optional index As Integer = -1) As Integer
        If record Is Nothing Then Return 0
        Dim token = If(index < 0, record(name), Entry(record(name), index))
        Return If(token Is Nothing OrElse token.Type = JTokenType.Null, 0, token.ToObject(Of Integer)())
    End Function

#End Region

#Region "Joining"

    ''' <summary>
    ''' After the join sequence: the item and spell records, then the player's inventory, worn
    ''' equipment, spells and hotbar. A character's first join gives it the store's start set.
    ''' </summary>
    Private Sub SendBelongings(s As Session)
        Dim c = s.Character
        If c Is Nothing OrElse s.Index = 0 OrElse s.InGame Then Return
        If c.Inventory Is Nothing Then
            Dim start = Store.LoadStart()
            c.Inventory = Enumerable.Range(0, 50).Select(Function(i) New InvSlot).ToArray()
            For i = 0 To Math.Min(start.Inventory.Count, 49) - 1
                c.Inventory(i + 1) = start.Inventory(i)
            Next
            c.Spells = New Integer(42) {}
            Dim classSpells As List(Of Integer) = Nothing
            If start.Spells.TryGetValue(c.ClassNum, classSpells) Then
                For i = 0 To Math.Min(classSpells.Count, 42) - 1
                    c.Spells(i + 1) = classSpells(i)
                Next
            End If
            c.StatPoints += start.StatPoints
            Store.SaveAccounts()
        End If
        If c.Spells Is Nothing Then c.Spells = New Integer(42) {}
        If c.Hotbar Is Nothing Then c.Hotbar = Enumerable.Range(0, 64).Select(Function(i) New HotbarSlot).ToArray()

        ' The map moral decides whether items may be used and spells cast (SUpdateMoral).
        For Each r In Store.LoadMorals()
            Dim flags = If(r("Flags")?.ToObject(Of List(Of String))(), New List(Of String))
            r("Bool") = New JArray(Enumerable.Range(0, 26).Select(Function(i) flags.Contains([Enum].GetName(GetType(_MapMoralBool), i))))
            Send(s, 74, Sub(b)
                            b.WriteInteger(r.Value(Of Integer)("Id"))
                            WriteRecord(b, MoralLayout, r)
                        End Sub)
        Next
        Dim items = Store.LoadItems()
        SendZipped(s, 158, Sub(b)                         ' SItemData
                               b.WriteUShort(items.Items.Count)
                               For Each r In items.Items
                                   b.WriteUShort(r.Value(Of Integer)("Id"))
                                   WriteRecord(b, ItemLayout, r)
                               Next
                               b.WriteUShort(0)           ' random (gift box) items
                               For i = 0 To 27
                                   Dim d = If(i < items.DailyCheck.Count, items.DailyCheck(i), New InvSlot)
                                   b.WriteUShort(d.Num)
                                   b.WriteUShort(d.Value)
                               Next
                           End Sub)
        For Each r In Store.LoadSpells()
            Send(s, 33, Sub(b)                            ' SUpdateSpell
                            b.WriteInteger(r.Value(Of Integer)("Id"))
                            WriteRecord(b, SpellLayout, r)
                        End Sub)
        Next
        SendInventory(s)
        SendWornEquipment(s)
        SendSpells(s, 0)
        SendHotbar(s)
        SendStats(s)
    End Sub

    Private Sub SendZipped(s As Session, number As Integer, fields As Action(Of ByteBuffer))
        Dim block As Byte()
        Using b As New ByteBuffer
            fields(b)
            block = b.ToArray()
        End Using
        Using packed As New MemoryStream
            Using zip As New GZipStream(packed, CompressionMode.Compress)
                zip.Write(block, 0, block.Length)
            End Using
            Dim bytes = packed.ToArray()
            Send(s, number, Sub(b) b.WriteBytes(bytes))
        End Using
    End Sub

#End Region

#Region "Messages to the player"

    ''' <summary>SPlayerDataType YourSaveGD: the 49 inventory slots and the two skull counts.</summary>
    Private Sub SendInventory(s As Session)
        Dim c = s.Character
        SendDataType(s, 2, Sub(b)
                               For i = 1 To 49
                                   Dim slot = c.Inventory(i)
                                   b.WriteUShort(slot.Num)
                                   If slot.Num > 0 Then
                                       b.WriteUShort(slot.Value)
                                       b.WriteByte(0)         ' no enhancement (the store's items have no upgrade slots)
                                   End If
                               Next
                               b.WriteLong(SkullsOf(c)(0))    ' skulls (gold, item 1), bronze skulls (GameServer.Economy.vb)
                               b.WriteLong(SkullsOf(c)(1))
                           End Sub)
    End Sub

    ''' <summary>SPlayerDataType YourLocalGD: the 64 hotbar entries.</summary>
    Private Sub SendHotbar(s As Session)
        SendDataType(s, 1, Sub(b)
                               For Each h In s.Character.Hotbar
                                   b.WriteByte(h.Type)
                                   If h.Type > 0 Then b.WriteUShort(h.Slot)
                               Next
                           End Sub)
    End Sub

    Private Sub SendDataType(s As Session, type As Integer, fields As Action(Of ByteBuffer))
        Send(s, 83, Sub(b)
                        b.WriteUShort(s.Index)
                        b.WriteByte(type)
                        b.WriteUShort(0)                      ' all entries
                        fields(b)
                    End Sub)
    End Sub

    ''' <summary>SPlayerInvUpdate: one inventory slot.</summary>
    Private Sub SendInvSlot(s As Session, slot As Integer)
        Dim inv = s.Character.Inventory(slot)
        Send(s, 5, Sub(b)
                       b.WriteByte(slot)
                       b.WriteUShort(inv.Num)
                       If inv.Num > 0 Then
                           b.WriteUShort(inv.Value)
                           b.WriteByte(0)
                       End If
                       b.WriteBoolean(False)                  ' no pick-up animation
                   End Sub)
    End Sub

    ''' <summary>SPlayerWornEq: the 16 equipment slots (id, value, no enhancement), cash slots after 1 to 12.</summary>
    Private Sub SendWornEquipment(s As Session)
        Dim c = s.Character
        Send(s, 6, Sub(b)
                       For i = 1 To 16
                           b.WriteUShort(At(c.Equipment, i - 1))
                           b.WriteUShort(If(At(c.Equipment, i - 1) > 0, 1, 0))
                           b.WriteByte(0)
                           If i < 13 Then b.WriteUShort(At(c.CashEquipment, i - 1))
                       Next
                   End Sub)
    End Sub

    ''' <summary>SSpells: the 42 spell slots; announce names a newly learnt spell (0 = none).</summary>
    Private Sub SendSpells(s As Session, announce As Integer)
        Send(s, 34, Sub(b)
                        b.WriteBoolean(False)
                        b.WriteUShort(announce)
                        For i = 1 To 42
                            b.WriteUShort(s.Character.Spells(i))
                            b.WriteUInteger(0)                ' uses
                            b.WriteBoolean(False)             ' not mastered
                        Next
                    End Sub)
    End Sub

    Private Sub SendStats(s As Session)
        Dim c = s.Character
        Send(s, 10, Sub(b)                                    ' SPlayerStats
                        b.WriteUShort(s.Index)
                        For i = 0 To 5
                            b.WriteUShort(At(c.Stats, i))
                        Next
                        b.WriteUShort(c.StatPoints)
                    End Sub)
    End Sub

    ''' <summary>SGlobalMsg to the player's chat.</summary>
    Private Sub Tell(s As Session, text As String)
        Send(s, 24, Sub(b)
                        b.WriteByte(0)
                        b.WriteShort(-1)
                        b.WriteString(text)
                        b.WriteString(White)
                    End Sub)
    End Sub

#End Region

#Region "Inventory and character"

    Private Function InGameCharacter(s As Session) As Character
        Dim c = s.Character
        If c Is Nothing OrElse Not s.InGame OrElse c.Inventory Is Nothing Then Return Nothing
        Return c
    End Function

    ''' <summary>
    ''' CUseItem: a consumable heals by its VitalMode (HP, MP) and one is used up; equipment is put
    ''' on (what was worn there goes back to the slot); a spell item teaches its spell (Data1).
    ''' </summary>
    Private Sub OnUseItem(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        If c Is Nothing Then Return
        Dim slot = CInt(m("invSlot"))
        If slot < 1 OrElse slot > 49 OrElse c.Inventory(slot).Num = 0 Then
            Tell(s, $"Inventory slot {slot} is empty.")
            Return
        End If
        Dim inv = c.Inventory(slot)
        Dim item = FindItem(inv.Num)
        Dim type = Field(item, "Type")
        If type >= 1 AndAlso type <= 16 Then
            Dim eq = EquipSlotOfType(type) - 1
            Dim worn = c.Equipment(eq)
            c.Equipment(eq) = inv.Num
            inv.Num = worn
            inv.Value = If(worn > 0, 1, 0)
            SendWornEquipment(s)
        ElseIf type = TypeConsume Then
            For v = 0 To 1
                c.Vitals(v) = Math.Min(c.MaxVitals(v), c.Vitals(v) + Field(item, "VitalMode", v))
            Next
            inv.Value -= 1
            If inv.Value <= 0 Then inv.Num = 0 : inv.Value = 0
            SendVitals(s)
        ElseIf type = TypeSpell Then
            Dim spell = Field(item, "Data1")
            Dim free = Array.IndexOf(c.Spells, 0, 1)
            If c.Spells.Contains(spell) OrElse free < 0 Then
                Tell(s, "That spell can't be learnt.")
                Return
            End If
            c.Spells(free) = spell
            inv.Num = 0 : inv.Value = 0
            SendSpells(s, spell)
        Else
            Tell(s, $"{item?.Value(Of String)("Name")} can't be used.")
            Return
        End If
        Store.SaveAccounts()
        SendInvSlot(s, slot)
    End Sub

    ''' <summary>CSwapSlots of the inventory (type 5) or the spell book (type 6).</summary>
    Private Sub OnSwapSlots(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        If c Is Nothing Then Return
        Dim a = CInt(m("oldSlot")), z = CInt(m("newSlot"))
        Select Case CInt(m("type"))
            Case InventoryWindow
                If a < 1 OrElse a > 49 OrElse z < 1 OrElse z > 49 Then Return
                Dim t = c.Inventory(a)
                c.Inventory(a) = c.Inventory(z)
                c.Inventory(z) = t
                SendInvSlot(s, a)
                SendInvSlot(s, z)
            Case SpellsWindow
                If a < 1 OrElse a > 42 OrElse z < 1 OrElse z > 42 Then Return
                Dim t = c.Spells(a)
                c.Spells(a) = c.Spells(z)
                c.Spells(z) = t
                SendSpells(s, 0)
            Case Else
                Return
        End Select
        Store.SaveAccounts()
    End Sub

    ''' <summary>CMapDropItem: the amount leaves the inventory (1 to what the slot holds).</summary>
    Private Sub OnDropItem(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        If c Is Nothing Then Return
        Dim slot = CInt(m("invSlot"))
        Dim amount = CLng(m("value"))
        If slot < 1 OrElse slot > 49 OrElse c.Inventory(slot).Num = 0 Then Return
        Dim inv = c.Inventory(slot)
        If amount < 1 OrElse amount > inv.Value Then
            Tell(s, $"You can drop 1 to {inv.Value}, not {amount}.")
            Return
        End If
        inv.Value -= CInt(amount)
        If inv.Value = 0 Then inv.Num = 0
        Store.SaveAccounts()
        SendInvSlot(s, slot)
    End Sub

    ''' <summary>CUnequip: the worn item goes to the first free inventory slot.</summary>
    Private Sub OnUnequip(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        If c Is Nothing OrElse CBool(m("cash")) Then Return
        Dim eq = CInt(m("slot"))
        If eq < 1 OrElse eq > 16 OrElse c.Equipment(eq - 1) = 0 Then Return
        Dim free = Enumerable.Range(1, 49).FirstOrDefault(Function(i) c.Inventory(i).Num = 0)
        If free = 0 Then
            Tell(s, "Your inventory is full.")
            Return
        End If
        c.Inventory(free) = New InvSlot With {.Num = c.Equipment(eq - 1), .Value = 1}
        c.Equipment(eq - 1) = 0
        Store.SaveAccounts()
        SendWornEquipment(s)
        SendInvSlot(s, free)
    End Sub

    ''' <summary>CTrainStat of the character: stat 1 to 6 gains the points, up to those left (a profession's: GameServer.Skills.vb).</summary>
    Private Sub OnTrainStat(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        If c Is Nothing Then Return
        If Not CBool(m("isCharacter")) Then OnTrainProfession(s, m) : Return
        Dim stat = CInt(m("stat")), value = CInt(m("value"))
        If stat < 1 OrElse stat > 6 OrElse value < 1 OrElse value > c.StatPoints Then
            Tell(s, $"You have {c.StatPoints} stat points.")
            Return
        End If
        c.Stats(stat - 1) += value
        c.StatPoints -= value
        Store.SaveAccounts()
        SendStats(s)
    End Sub

    ''' <summary>
    ''' CHotbarChange: hotbar entry 0 to 63 takes what an inventory slot (type 1) or spell slot
    ''' (type 2) holds, kept as the item or spell number the client's hotbar reads; type 0 clears it.
    ''' </summary>
    Private Sub OnHotbarChange(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        If c Is Nothing Then Return
        Dim index = CInt(m("index")), type = CInt(m("type")), slot = CInt(m("slot"))
        If index < 0 OrElse index > 63 OrElse type > 2 Then Return
        Dim num = If(type = 1 AndAlso slot >= 1 AndAlso slot <= 49, c.Inventory(slot).Num,
                     If(type = 2 AndAlso slot >= 1 AndAlso slot <= 42, c.Spells(slot), 0))
        If type > 0 AndAlso num = 0 Then
            Tell(s, $"Slot {slot} is empty.")
            Return
        End If
        c.Hotbar(index) = New HotbarSlot With {.Type = type, .Slot = num}
        Store.SaveAccounts()
        SendHotbar(s)
    End Sub

    ''' <summary>
    ''' GetPlayerInfo (the player menu's Info): #130 SPlayerInfoGet with the player's index, the seven
    ''' favourite awards (none kept here) and success; a player no longer in the game is refused.
    ''' </summary>
    Private Sub OnGetPlayerInfo(s As Session, m As Message)
        If InGameCharacter(s) Is Nothing Then Return
        Dim index = CInt(m("index"))
        Dim other = Sessions.FirstOrDefault(Function(o) o.Index = index AndAlso o.InGame AndAlso o.Character IsNot Nothing)
        If other Is Nothing Then
            Tell(s, "That player is not in the game.")
            Return
        End If
        Send(s, 130, Sub(b)
                         b.WriteUShort(index)
                         For i = 0 To 6
                             b.WriteUShort(0)
                             b.WriteString("")
                         Next
                         b.WriteBoolean(True)
                     End Sub)
    End Sub

    ''' <summary>
    ''' CFriendSelectionFromPrompt (a gift item, script 5, sent to a friend picked in the prompt): one
    ''' of the item in the slot goes to that friend's bag (its stack or first free slot); #5 to both.
    ''' </summary>
    Private Sub OnFriendGift(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        If c Is Nothing Then Return
        Dim slot = CInt(m("invSlot")), name = CStr(m("name"))
        If slot < 1 OrElse slot > 49 OrElse c.Inventory(slot).Num = 0 Then
            Tell(s, $"Inventory slot {slot} is empty.")
            Return
        End If
        Dim other = Online(name)
        If Not FriendsOf(c.Name).Any(Function(f) String.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase)) OrElse
           other Is Nothing OrElse InGameCharacter(other) Is Nothing Then
            Tell(s, $"{name} is not a friend in the game.")
            Return
        End If
        Dim inv = c.Inventory(slot), bag = other.Character.Inventory
        Dim stackable = FindItem(inv.Num)?.Value(Of Boolean?)("Stackable")
        Dim target = If(stackable.GetValueOrDefault(), Enumerable.Range(1, 49).FirstOrDefault(Function(i) bag(i).Num = inv.Num), 0)
        If target = 0 Then target = Enumerable.Range(1, 49).FirstOrDefault(Function(i) bag(i).Num = 0)
        If target = 0 Then
            Tell(s, $"{other.Character.Name}'s bag is full.")
            Return
        End If
        bag(target) = New InvSlot With {.Num = inv.Num, .Value = bag(target).Value + 1}
        inv.Value -= 1
        If inv.Value <= 0 Then inv.Num = 0 : inv.Value = 0
        Store.SaveAccounts()
        SendInvSlot(s, slot)
        SendInvSlot(other, target)
        Tell(other, $"{c.Name} sent you a gift.")
    End Sub

#End Region

#Region "Spells"

    ''' <summary>
    ''' CCastSpell: the spell in the slot costs its MP; the client gets its vitals and the
    ''' spell's cooldown (SCooldown). Not enough MP or an empty slot is refused.
    ''' </summary>
    Private Sub OnCastSpell(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        If c Is Nothing Then Return
        Dim slot = CInt(m("slot"))
        Dim spellNum = If(slot >= 1 AndAlso slot <= 42, c.Spells(slot), 0)
        Dim spell = FindSpell(spellNum)
        If spell Is Nothing Then
            Tell(s, $"Spell slot {slot} is empty.")
            Return
        End If
        Dim cost = Field(spell, "MPCost")
        If c.Vitals(1) < cost Then
            Tell(s, $"Not enough MP for {spell.Value(Of String)("Name")}.")
            Return
        End If
        c.Vitals(1) -= cost
        Store.SaveAccounts()
        SendVitals(s)
        Send(s, 45, Sub(b)                                    ' SCooldown
                        b.WriteByte(slot)
                        b.WriteUShort(Field(spell, "Icon"))
                        b.WriteUShort(Field(spell, "CDTime"))
                        b.WriteBoolean(False)                 ' the player's own spell bar
                    End Sub)
    End Sub

#End Region

End Class
