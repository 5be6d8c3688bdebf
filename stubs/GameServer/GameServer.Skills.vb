' Part of the stand-in for the game server: the skill jobs (crafting, the Knight's spell combos,
' the achievements and their favourites, the profession upgrades, the forge; the bestiary, the
' master skills, the Hunter's quiver and the Stalker's master cards).
' It is not a game server: it keeps what each job's own code needs and answers from the request
' and the store.
'   skills.json   the crafting recipes (by field name, as the client's SUpdateCrafting reads them),
'                 the recipes every character knows, and the spells of the combo grid by class;
'                 the achievements (awards) and the levels every character holds of them; the
'                 points each profession starts with (the upgrades themselves: gamedata.json); the forge recipes,
'                 the forge shop and the smith who opens it; the monster cards of the bestiary and the
'                 levels every character holds of them; the master shop and its keeper; the master cards a
'                 character starts with; the Mage's elements and the Knight's two solar values
' A recipe kept by the crafting editor (records.json) stands before the one of skills.json.
' What a character learnt or chose is kept with it in accounts.json.

Imports System.IO
Imports Newtonsoft.Json

Public Class SkillData
    Public Property Recipes As New List(Of RecipeInfo)
    ' Recipe numbers every character knows.
    Public Property Crafts As New List(Of Integer)
    ' The spells of the combo grid (up to 18), by class number.
    Public Property ComboSpells As New Dictionary(Of Integer, List(Of Integer))
    ' The achievements (SAwards) and those every character holds (SPlayerUpdateAchievement).
    Public Property Awards As New List(Of AwardInfo)
    Public Property Achieved As New List(Of AchievedInfo)
    ' The upgrade points each of the six professions starts with.
    Public Property ProfessionPoints As Integer = 1
    ' The forge recipes, the forge shop (type 2: each trade item of ItemValue n forges recipe n) and
    ' the smith who opens it (map, map NPC slot, NPC, place) with his NPC record by field name.
    Public Property Forges As New List(Of ForgeInfo)
    Public Property ForgeShop As ShopInfo
    Public Property Smith As KeeperInfo
    Public Property SmithNpc As New Newtonsoft.Json.Linq.JObject
    ' The monster cards (SUpdateCard) and the level every character holds of each, by card number.
    Public Property Cards As New List(Of CardInfo)
    Public Property CardLevels As New Dictionary(Of Integer, Integer)
    ' The master shop (type 3: each trade item's ItemValue is a master spell) and its keeper.
    Public Property MasterShop As ShopInfo
    Public Property Master As KeeperInfo
    Public Property MasterNpc As New Newtonsoft.Json.Linq.JObject
    ' The master cards (card items, slots 1 to 30) a character starts with.
    Public Property MasterCards As New List(Of Integer)
    ' The Mage's elements (number and icon) and the Knight's two solar values every character holds.
    Public Property Elements As New List(Of ElementInfo)
    Public Property Solar As Integer() = New Integer(1) {}
End Class

Public Class ElementInfo
    Public Property Num As Integer
    Public Property Icon As Integer
End Class

Public Class CardInfo
    Public Property Id As Integer
    Public Property Name As String = ""
    Public Property Desc As String = ""
    ' The card's NPC, sprite, card picture, portrait offset and element icon.
    Public Property Npc As Integer
    Public Property Sprite As Integer
    Public Property Card As Integer
    Public Property OffsetX As Integer
    Public Property OffsetY As Integer
    Public Property Icon As Integer = 1
End Class

Public Class ForgeInfo
    Public Property Id As Integer
    Public Property Name As String = ""
    Public Property Reward As Integer
    Public Property RewardVal As Integer = 1
    ' Paid in the first money count (item 1).
    Public Property Cost As Integer
    ' Up to ten ingredients and how many of each.
    Public Property ItemReq As New List(Of Integer)
    Public Property ItemVal As New List(Of Integer)
End Class

''' <summary>A character's profession (0 to 5): level, experience, upgrade points, times, the ten upgrades.</summary>
Public Class ProfessionState
    Public Property Level As Integer = 1
    Public Property Exp As Long
    Public Property Points As Integer
    Public Property Times As Long
    Public Property Upgrades As Integer() = New Integer(9) {}
End Class

Public Class AwardInfo
    Public Property Id As Integer
    Public Property Name As String = ""
    Public Property ESName As String = ""
    Public Property Desc As String = ""
    Public Property Type As Integer
    ' Level 1 .. n: the icon, the count it needs, the achievement points and calaveras it gives.
    Public Property Levels As New List(Of AwardLevel)
End Class

Public Class AwardLevel
    Public Property Icon As Integer
    Public Property Required As Integer
    Public Property AP As Integer
    Public Property Calaveras As Integer
End Class

Public Class AchievedInfo
    Public Property Id As Integer
    Public Property Level As Integer = 1
    Public Property Count As Integer
    Public Property GetDate As String = ""
End Class

Public Class RecipeInfo
    Public Property Id As Integer
    Public Property Name As String = ""
    Public Property Desc As String = ""
    ' The three ingredients and how many of each one craft takes.
    Public Property ItemReq As Integer() = New Integer(2) {}
    Public Property ItemVal As Integer() = New Integer(2) {}
    Public Property Reward As Integer
    Public Property RewardVal As Integer = 1
End Class

Partial Public Class Character
    ' The three spells of the combo (0 = none); Nothing until chosen.
    Public Property Combo As Integer()
    ' The seven favourite achievements (0 = an empty place).
    Public Property FavAwards As Integer() = New Integer(6) {}
    ' The six professions; Nothing until the first join.
    Public Property Professions As List(Of ProfessionState)
    ' The 30 master card slots (card items); Nothing until the first join.
    Public Property MasterCards As Integer()
    ' The class window's choice (CSelected): the Mage's element, the Knight's solar, the Hunter's quiver slot.
    Public Property Selected As Integer
End Class

Partial Public Class GameServer

    Private Function LoadSkills() As SkillData
        Return JsonConvert.DeserializeObject(Of SkillData)(File.ReadAllText(Path.Combine(Store.Folder, "skills.json")))
    End Function

    ''' <summary>At the join: the recipes (SUpdateCrafting), those the player knows (SPlayerCrafting) and the combo (SCombo).</summary>
    Private Sub SkillsEnter(s As Session)
        Dim c = s.Character
        If c Is Nothing OrElse s.Index = 0 Then Return
        Dim data = LoadSkills()
        SendRecipes(s, data)
        For Each id In data.Crafts
            Send(s, 80, Sub(b)
                            b.WriteUShort(id)
                            b.WriteUShort(data.Crafts.Count)
                            b.WriteBoolean(True)
                        End Sub)
        Next
        SendCombo(s, data)
        SendAwards(s, data)
        SendProfessions(s, data)
        SendCards(s, data)
        SendMasterCards(s, data)
        SendClassWindow(s, data)
    End Sub

    Private Sub SendRecipes(s As Session, data As SkillData)
        For Each r In data.Recipes.Where(Function(x) Not Records.Kind("Crafting").ContainsKey(x.Id))   ' the crafting editor's kept ones came with SGameData
            Send(s, 79, Sub(b)
                            b.WriteUShort(r.Id)
                            b.WriteString(r.Name)
                            b.WriteString(r.Desc)
                            For i = 0 To 2
                                b.WriteUShort(r.ItemReq(i))
                                b.WriteInteger(r.ItemVal(i))
                            Next
                            b.WriteUShort(r.Reward)
                            b.WriteInteger(r.RewardVal)
                        End Sub)
        Next
    End Sub

    ''' <summary>SUpdateCard for each card, then SPlayerDataType YourCardGD: the levels of cards 1 to 255.</summary>
    Private Sub SendCards(s As Session, data As SkillData)
        For Each card In data.Cards.Where(Function(x) Not Records.Kind("Card").ContainsKey(x.Id))   ' the card editor's kept ones came with SGameData
            Send(s, 77, Sub(b)
                            b.WriteInteger(card.Id)
                            b.WriteString(card.Name)
                            b.WriteString(card.Desc)
                            b.WriteInteger(card.Npc)
                            b.WriteInteger(card.Sprite)
                            b.WriteInteger(card.Card)
                            b.WriteVector2(New Vector2(card.OffsetX, card.OffsetY))
                            b.WriteInteger(card.Icon)
                        End Sub)
        Next
        SendDataType(s, 3, Sub(b)
                               For i = 1 To 255
                                   b.WriteUShort(If(data.CardLevels.ContainsKey(i), data.CardLevels(i), 0))
                               Next
                           End Sub)
    End Sub

    ''' <summary>A recipe: the crafting editor's (records.json, CraftingData: names, 3 x (U16 item, U16 amount), U16 reward, U16 amount), else skills.json's.</summary>
    Private Function FindRecipe(id As Integer, data As SkillData) As RecipeInfo
        Dim kept As SortedDictionary(Of Integer, Byte()) = Nothing
        If Records.Records.TryGetValue("Crafting", kept) AndAlso kept.ContainsKey(id) Then
            Using r As New ByteBuffer
                r.WriteBytes(kept(id))
                Dim recipe As New RecipeInfo With {.Id = id, .Name = r.ReadString(), .Desc = r.ReadString()}
                For i = 0 To 2
                    recipe.ItemReq(i) = r.ReadUShort()
                    recipe.ItemVal(i) = r.ReadUShort()
                Next
                recipe.Reward = r.ReadUShort()
                recipe.RewardVal = r.ReadUShort()
                Return recipe
            End Using
        End If
        Return data.Recipes.FirstOrDefault(Function(x) x.Id = id)
    End Function

    ''' <summary>
    ''' CSendCrafting: a known recipe made value times takes its ingredients from the bag and puts
    ''' the reward in (#5 for each slot changed); too few ingredients or a full bag: #24.
    ''' </summary>
    Private Sub OnCrafting(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        If c Is Nothing Then Return
        Dim data = LoadSkills()
        Dim id = CInt(m("crafting")), times = Math.Max(CInt(m("value")), 1)
        Dim recipe = FindRecipe(id, data)
        If recipe Is Nothing OrElse Not data.Crafts.Contains(id) OrElse recipe.Reward = 0 Then
            Tell(s, "You don't know that recipe.")
            Return
        End If
        For i = 0 To 2
            If recipe.ItemReq(i) > 0 AndAlso Held(c, recipe.ItemReq(i)) < CLng(Math.Max(recipe.ItemVal(i), 1)) * times Then
                Tell(s, $"You need {Math.Max(recipe.ItemVal(i), 1) * times} of {ItemName(recipe.ItemReq(i))}.")
                Return
            End If
        Next
        Dim reward = Math.Max(recipe.RewardVal, 1) * times
        If Not Stacks(recipe.Reward) AndAlso c.Inventory.Skip(1).Count(Function(x) x.Num = 0) < reward Then
            Tell(s, "Your bag is full.")
            Return
        End If
        Dim changed As New SortedSet(Of Integer)
        For i = 0 To 2
            If recipe.ItemReq(i) > 0 Then changed.UnionWith(TakeFromBag(c, recipe.ItemReq(i), CLng(Math.Max(recipe.ItemVal(i), 1)) * times))
        Next
        If Stacks(recipe.Reward) Then
            changed.Add(PutInBag(c, recipe.Reward, reward))
        Else
            For n = 1 To reward
                changed.Add(PutInBag(c, recipe.Reward, 1))
            Next
        End If
        changed.Remove(0)
        Store.SaveAccounts()
        For Each slot In changed
            SendPut(s, slot)
        Next
        Console.WriteLine("  crafted {0} x {1}", reward, ItemName(recipe.Reward))
    End Sub

    Private Function ItemName(num As Integer) As String
        Dim item = FindItem(num)
        Return If(item Is Nothing, $"item {num}", item.Value(Of String)("Name"))
    End Function

    ''' <summary>SCombo: the combo count, the 18 spells of the class's grid, then the three chosen.</summary>
    Private Sub SendCombo(s As Session, data As SkillData)
        Dim c = s.Character
        Dim grid As List(Of Integer) = Nothing
        If Not data.ComboSpells.TryGetValue(c.ClassNum, grid) Then grid = New List(Of Integer)
        Send(s, 113, Sub(b)
                         b.WriteByte(3)
                         For i = 0 To 17
                             b.WriteUShort(If(i < grid.Count, grid(i), 0))
                         Next
                         For i = 0 To 2
                             b.WriteUShort(If(c.Combo Is Nothing, If(i < grid.Count, grid(i), 0), c.Combo(i)))
                         Next
                     End Sub)
    End Sub

    ''' <summary>CSaveCombo: three spells of the class's grid (or 0) become the combo, sent back (SCombo); another spell: #24.</summary>
    Private Sub OnSaveCombo(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        If c Is Nothing Then Return
        Dim data = LoadSkills()
        Dim grid As List(Of Integer) = Nothing
        If Not data.ComboSpells.TryGetValue(c.ClassNum, grid) Then grid = New List(Of Integer)
        Dim combo = CType(m("combo"), List(Of Object)).Select(Function(v) CInt(v)).ToArray()
        If combo.Any(Function(v) v <> 0 AndAlso Not grid.Contains(v)) Then
            Tell(s, "That spell can't be part of your combo.")
        Else
            c.Combo = combo
            Store.SaveAccounts()
        End If
        SendCombo(s, data)
    End Sub

    ''' <summary>SAwards for each achievement, then SPlayerUpdateAchievement for each one held (the points summed over the levels reached).</summary>
    Private Sub SendAwards(s As Session, data As SkillData)
        For Each a In data.Awards
            Send(s, 122, Sub(b)
                             b.WriteUShort(a.Id)
                             b.WriteString(a.Name)
                             b.WriteString(a.ESName)
                             b.WriteString(a.Desc)
                             b.WriteBoolean(False)
                             b.WriteByte(a.Type)
                             b.WriteByte(a.Levels.Count)
                             For Each l In a.Levels
                                 b.WriteUShort(l.Icon)
                                 b.WriteInteger(l.Required)
                                 b.WriteByte(l.AP)
                                 b.WriteInteger(l.Calaveras)
                             Next
                         End Sub)
        Next
        Dim points = AchievementPoints(data)
        For Each h In data.Achieved
            Send(s, 121, Sub(b)
                             b.WriteUShort(h.Id)
                             b.WriteUShort(points)
                             b.WriteUShort(h.Level)
                             b.WriteInteger(h.Count)
                             b.WriteString(h.GetDate)
                             b.WriteBoolean(False)
                         End Sub)
        Next
    End Sub

    ''' <summary>The achievement points: the AP of the levels reached.</summary>
    Private Shared Function AchievementPoints(data As SkillData) As Integer
        Return data.Achieved.Sum(Function(h) data.Awards.Where(Function(a) a.Id = h.Id).SelectMany(Function(a) a.Levels.Take(h.Level)).Sum(Function(l) l.AP))
    End Function

    ''' <summary>
    ''' CFavAwards: add puts a completed achievement into the first empty of the seven places,
    ''' remove empties its place; SUpdatePlayerProfile with that place and the seven. An achievement
    ''' not completed, already there (or not there to remove) or no place left: #24.
    ''' </summary>
    Private Sub OnFavAwards(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        If c Is Nothing Then Return
        Dim data = LoadSkills()
        Dim award = CInt(m("award")), add = CBool(m("add"))
        If c.FavAwards Is Nothing OrElse c.FavAwards.Length < 7 Then c.FavAwards = New Integer(6) {}
        Dim place = Array.IndexOf(c.FavAwards, If(add, 0, award))
        Dim def = data.Awards.FirstOrDefault(Function(a) a.Id = award)
        Dim held = data.Achieved.FirstOrDefault(Function(h) h.Id = award)
        If award = 0 OrElse place < 0 OrElse (add AndAlso c.FavAwards.Contains(award)) Then
            Tell(s, If(add, "That achievement can't be added to your favourites.", "That achievement isn't among your favourites."))
            Return
        End If
        If add AndAlso (def Is Nothing OrElse held Is Nothing OrElse def.Levels.Count = 0 OrElse held.Level < def.Levels.Count OrElse held.Count < def.Levels.Last().Required) Then
            Tell(s, "Only a completed achievement can be a favourite.")
            Return
        End If
        c.FavAwards(place) = If(add, award, 0)
        Store.SaveAccounts()
        Send(s, 156, Sub(b)
                         b.WriteByte(place)
                         For i = 0 To 6
                             b.WriteUShort(c.FavAwards(i))
                         Next
                     End Sub)
        Console.WriteLine("  favourite achievements: {0}", String.Join(",", c.FavAwards))
    End Sub

#Region "Forge"

    ' The forge recipe each player has open (SOpenUI forge), and who has the forge shop open.
    Private ReadOnly ForgeAt As New Dictionary(Of Session, Integer)
    Private ReadOnly InForgeShop As New HashSet(Of Session)

    ''' <summary>After the map: the smith, when he stands on it (SUpdateNpc, SSpawnNpc); the forge shop goes with every shop (EconomyEnter).</summary>
    Private Sub ForgeEnter(s As Session)
        Dim c = InGameCharacter(s), data = LoadSkills()
        If c Is Nothing OrElse data.ForgeShop Is Nothing Then Return
        If data.Smith IsNot Nothing AndAlso data.Smith.Map = c.Map Then SpawnMapNpc(s, data.Smith.Slot, data.Smith.Npc, data.Smith.X, data.Smith.Y, data.SmithNpc, data.Smith.Slot)
    End Sub

    ''' <summary>CSearch on the smith: SOpenShop of the forge shop, with the recipe of each trade item.</summary>
    Private Sub ForgeSearch(s As Session, m As Message)
        Dim c = InGameCharacter(s), data = LoadSkills(), k = data.Smith
        If c Is Nothing OrElse k Is Nothing OrElse data.ForgeShop Is Nothing OrElse CInt(m("type")) <> 2 OrElse CInt(m("target")) <> k.Slot OrElse c.Map <> k.Map Then Return
        InForgeShop.Add(s)
        Send(s, 48, Sub(b)
                        b.WriteUShort(data.ForgeShop.Id)
                        b.WriteUShort(0)
                        b.WriteUShort(0)
                        For Each t In data.ForgeShop.Trade.Where(Function(x) x.ItemValue > 0)
                            Dim f = If(data.Forges.FirstOrDefault(Function(x) x.Id = t.ItemValue), New ForgeInfo)
                            b.WriteString(f.Name)
                            b.WriteUShort(f.Reward)
                            b.WriteLong(f.RewardVal)
                            b.WriteInteger(f.Cost)
                            For i = 0 To 9
                                b.WriteUShort(If(i < f.ItemReq.Count, f.ItemReq(i), 0))
                                b.WriteInteger(If(i < f.ItemVal.Count, f.ItemVal(i), 0))
                            Next
                        Next
                    End Sub)
    End Sub

    ''' <summary>CBuyItem in the forge shop: SOpenUI opens the forge (window 64) at the slot's recipe. False for another shop.</summary>
    Private Function OnForgeBuy(s As Session, m As Message) As Boolean
        Return OpenFromShop(s, m, InForgeShop, LoadSkills().ForgeShop, UIEnum.FORGE, ForgeAt, "There is nothing to forge there.")
    End Function

    ''' <summary>
    ''' CBuyItem in a shop whose trade items open a window (the forge, the master skill): SOpenUI opens that window at the
    ''' slot's ItemValue, kept as where the player is at. False when the player is not in that shop.
    ''' </summary>
    Private Function OpenFromShop(s As Session, m As Message, inShop As HashSet(Of Session), shop As ShopInfo, window As UIEnum, at As Dictionary(Of Session, Integer), nothingThere As String) As Boolean
        If Not inShop.Contains(s) Then Return False
        Dim trade = shop.Trade, slot = CInt(m("shopSlot"))
        If slot < 1 OrElse slot > trade.Count Then
            Tell(s, nothingThere)
            Return True
        End If
        at(s) = trade(slot - 1).ItemValue
        Send(s, 124, Sub(b)
                         b.WriteUShort(window)
                         b.WriteInteger(at(s))
                         b.WriteString("")
                     End Sub)
        Return True
    End Function

    ''' <summary>CloseShop: the forge shop and the forge, or the master shop, are closed.</summary>
    Private Sub ForgeClose(s As Session)
        InMasterShop.Remove(s)
        InForgeShop.Remove(s)
        ForgeAt.Remove(s)
    End Sub

    ''' <summary>
    ''' ForgeAction (the client's forge bar is full): the open recipe takes its ingredients and cost
    ''' and gives its reward (#5 for each slot changed, SSkulls); too few of them or a full bag: #24.
    ''' </summary>
    Private Sub OnForgeAction(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        Dim f = If(c Is Nothing OrElse Not ForgeAt.ContainsKey(s), Nothing, LoadSkills().Forges.FirstOrDefault(Function(x) x.Id = ForgeAt(s)))
        If f Is Nothing Then
            Tell(s, "No forge is open.")
            Return
        End If
        Dim needs = f.ItemReq.Select(Function(num, i) Tuple.Create(num, CLng(f.ItemVal(i)))).Append(Tuple.Create(1, CLng(f.Cost))).Where(Function(x) x.Item1 > 0 AndAlso x.Item2 > 0).ToList()
        Dim missing = needs.FirstOrDefault(Function(x) Held(c, x.Item1) < x.Item2)
        If missing IsNot Nothing Then
            Tell(s, $"You need {missing.Item2} of {ItemName(missing.Item1)}.")
            Return
        End If
        If Not Stacks(f.Reward) AndAlso Not c.Inventory.Skip(1).Any(Function(x) x.Num = 0) Then
            Tell(s, "Your bag is full.")
            Return
        End If
        Dim changed As New SortedSet(Of Integer)
        For Each x In needs
            changed.UnionWith(TakeFromBag(c, x.Item1, x.Item2))
        Next
        changed.Add(PutInBag(c, f.Reward, f.RewardVal))
        Store.SaveAccounts()
        For Each slot In changed.Where(Function(x) x > 0)
            SendPut(s, slot)
        Next
        SendSkulls(s)
        Console.WriteLine("  forged {0} x {1}", f.RewardVal, ItemName(f.Reward))
    End Sub

#End Region

#Region "Master skills"

    ' The master spell each player has open (SOpenUI master skill), and who has the master shop open.
    Private ReadOnly MasterAt As New Dictionary(Of Session, Integer)
    Private ReadOnly InMasterShop As New HashSet(Of Session)

    ''' <summary>After the map: the master shop's keeper, when he stands on it; the shop goes with every shop (EconomyEnter).</summary>
    Private Sub MasterEnter(s As Session)
        Dim c = InGameCharacter(s), data = LoadSkills()
        If c Is Nothing OrElse data.MasterShop Is Nothing Then Return
        If data.Master IsNot Nothing AndAlso data.Master.Map = c.Map Then SpawnMapNpc(s, data.Master.Slot, data.Master.Npc, data.Master.X, data.Master.Y, data.MasterNpc, data.Master.Slot)
    End Sub

    ''' <summary>CSearch on the master: SOpenShop of the master shop (type 3: no more fields).</summary>
    Private Sub MasterSearch(s As Session, m As Message)
        Dim c = InGameCharacter(s), data = LoadSkills(), k = data.Master
        If c Is Nothing OrElse k Is Nothing OrElse data.MasterShop Is Nothing OrElse CInt(m("type")) <> 2 OrElse CInt(m("target")) <> k.Slot OrElse c.Map <> k.Map Then Return
        InMasterShop.Add(s)
        Send(s, 48, Sub(b)
                        b.WriteUShort(data.MasterShop.Id)
                        b.WriteUShort(0)
                        b.WriteUShort(0)
                    End Sub)
    End Sub

    ''' <summary>CBuyItem in the master shop: SOpenUI opens the master skill window (14) at the slot's master spell. False for another shop.</summary>
    Private Function OnMasterBuy(s As Session, m As Message) As Boolean
        Return OpenFromShop(s, m, InMasterShop, LoadSkills().MasterShop, UIEnum.MASTERSKILL, MasterAt, "There is no master skill there.")
    End Function

    ''' <summary>
    ''' CButton of the master skill window: 1 learns its spell (Int Master) for the three star items
    ''' (Int MasterStar and the next two), with its card held and enough achievement points:
    ''' SSpells, #5 for each slot, SClose; known, or a card, point or star missing: #24. 0 closes
    ''' the window (SClose).
    ''' </summary>
    Private Sub OnMasterButton(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        If c Is Nothing OrElse CInt(m("interface")) <> UIEnum.MASTERSKILL Then Return
        Dim data = LoadSkills()
        If CInt(m("button")) = 0 Then
            CloseMaster(s)
        ElseIf MasterAt.ContainsKey(s) Then
            Dim master = FindSpell(MasterAt(s)), learnt = Field(master, "Int", MySpellInt.Master), star = Field(master, "Int", MySpellInt.MasterStar)
            Dim card = Field(master, "Int", MySpellInt.MasterCard), free = Array.IndexOf(c.Spells, 0, 1)
            Dim missing = Enumerable.Range(star, 3).FirstOrDefault(Function(x) Held(c, x) < 1)
            If learnt = 0 OrElse c.Spells.Contains(learnt) OrElse free < 1 Then
                Tell(s, "You can't learn that spell.")
            ElseIf Not data.CardLevels.ContainsKey(card) OrElse AchievementPoints(data) < Field(master, "Int", MySpellInt.MasterAP) Then
                Tell(s, "You need its card and more achievement points.")
            ElseIf missing > 0 Then
                Tell(s, $"You need {ItemName(missing)}.")
            Else
                Dim changed = Enumerable.Range(star, 3).SelectMany(Function(x) TakeFromBag(c, x, 1)).Distinct().ToList()
                c.Spells(free) = learnt
                Store.SaveAccounts()
                SendSpells(s, learnt)
                changed.ForEach(Sub(x) SendInvSlot(s, x))
                CloseMaster(s)
                Console.WriteLine("  {0} learnt spell {1}", c.Name, learnt)
            End If
        End If
    End Sub

    Private Sub CloseMaster(s As Session)
        MasterAt.Remove(s)
        Send(s, 55, Sub(b)
                        b.WriteUShort(UIEnum.MASTERSKILL)
                        b.WriteInteger(0)
                        b.WriteString("")
                    End Sub)
    End Sub

#End Region

#Region "Class windows"

    ''' <summary>
    ''' CButton of the Hunter's window: 0 takes the arrows of quiver slot intValue out (they stay
    ''' in the bag, no longer loaded): SArrow; a slot without arrows: #24.
    ''' </summary>
    Private Sub OnHunterButton(s As Session, m As Message)
        Dim c = InGameCharacter(s), loaded = 0
        If c Is Nothing OrElse CInt(m("interface")) <> UIEnum.HUNTER OrElse CInt(m("button")) <> 0 Then Return
        If CInt(m("intValue")) <> 0 OrElse Not Arrows.TryGetValue(s, loaded) OrElse loaded = 0 Then
            Tell(s, "There are no arrows in that slot.")
            Return
        End If
        Arrows.Remove(s)
        SendArrows(s, c, 0)
        Console.WriteLine("  {0} took out the {1}", c.Name, ItemName(loaded))
    End Sub

    ''' <summary>PlayerMaster: the 30 master card slots (the card items); master names a card just got (0 = none).</summary>
    Private Sub SendMasterCards(s As Session, data As SkillData)
        Dim c = s.Character
        If c.MasterCards Is Nothing OrElse c.MasterCards.Length < 30 Then c.MasterCards = Enumerable.Range(0, 30).Select(Function(i) If(i < data.MasterCards.Count, data.MasterCards(i), 0)).ToArray()
        Send(s, 143, Sub(b)
                         b.WriteUShort(0)
                         For i = 0 To 29
                             b.WriteUShort(c.MasterCards(i))
                         Next
                     End Sub)
    End Sub

    ''' <summary>SwapSlots of the master card window (type 60): the two slots (1 to 30) change places, PlayerMaster.</summary>
    Private Sub OnMasterSwap(s As Session, m As Message)
        Dim c = InGameCharacter(s), a = CInt(m("oldSlot")), z = CInt(m("newSlot"))
        If c Is Nothing OrElse CInt(m("type")) <> UIEnum.MASTER OrElse c.MasterCards Is Nothing OrElse a < 1 OrElse a > 30 OrElse z < 1 OrElse z > 30 Then Return
        Dim t = c.MasterCards(a - 1)
        c.MasterCards(a - 1) = c.MasterCards(z - 1)
        c.MasterCards(z - 1) = t
        Store.SaveAccounts()
        SendMasterCards(s, LoadSkills())
    End Sub

    ''' <summary>The class window's data: a Mage's elements (SPlayerElement, none just gained), a Knight's two solar values (SSolar).</summary>
    Private Sub SendClassWindow(s As Session, data As SkillData)
        If s.Character.ClassNum = 3 Then
            Send(s, ServerPackets.SPlayerElement, Sub(b)
                                                      b.WriteUShort(0)
                                                      b.WriteByte(CByte(data.Elements.Count))
                                                      For Each e In data.Elements
                                                          b.WriteUShort(e.Num)
                                                          b.WriteUShort(e.Icon)
                                                      Next
                                                  End Sub)
        ElseIf s.Character.ClassNum = 1 Then
            For i = 0 To 1
                Dim n = i
                Send(s, ServerPackets.SSolar, Sub(b)
                                                  b.WriteByte(CByte(n))
                                                  b.WriteUShort(data.Solar(n))
                                              End Sub)
            Next
        End If
    End Sub

    ''' <summary>CSelected: the class window's choice is kept with the character.</summary>
    Private Sub OnSelected(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        If c Is Nothing Then Return
        c.Selected = CInt(m("value"))
        Store.SaveAccounts()
        Console.WriteLine("  {0} selected {1}", c.Name, c.Selected)
    End Sub

#End Region

#Region "Professions"

    ''' <summary>SPlayerDataType YourProfessionsGD: the six professions as the store keeps them.</summary>
    Private Sub SendProfessions(s As Session, data As SkillData)
        Dim c = s.Character
        If c.Professions Is Nothing Then
            c.Professions = Enumerable.Range(0, 6).Select(Function(i) New ProfessionState With {.Points = data.ProfessionPoints}).ToList()
            Store.SaveAccounts()
        End If
        SendDataType(s, 5, Sub(b)
                               For Each p In c.Professions
                                   b.WriteByte(p.Level)
                                   b.WriteUInteger(p.Exp)
                                   b.WriteUShort(p.Points)
                                   b.WriteULong(p.Times)
                                   For u = 0 To 9
                                       b.WriteUShort(p.Upgrades(u))
                                   Next
                               Next
                           End Sub)
    End Sub

    ''' <summary>
    ''' CTrainStat of a profession: the upgrade (0 to 9) of the profession gains value levels, up
    ''' to its MaxLevel (gamedata.json), for as many points; the six professions go back (#83).
    ''' </summary>
    Private Sub OnTrainProfession(s As Session, m As Message)
        Dim c = s.Character
        Dim prof = CInt(m("profession")), upg = CInt(m("stat")), value = CInt(m("value"))
        If c.Professions Is Nothing OrElse prof > 5 OrElse upg > 9 Then Return
        Dim game = Store.LoadGameData()
        Dim info = If(prof < game.Professions.Count AndAlso upg < game.Professions(prof).Upgrades.Count, game.Professions(prof).Upgrades(upg), New ProfessionUpgradeInfo)
        Dim p = c.Professions(prof)
        If value < 1 OrElse p.Upgrades(upg) + value > info.MaxLevel Then
            Tell(s, $"That upgrade is at {p.Upgrades(upg)} of {info.MaxLevel}.")
            Return
        End If
        If value > p.Points Then
            Tell(s, $"You have {p.Points} profession points.")
            Return
        End If
        p.Upgrades(upg) += value
        p.Points -= value
        Store.SaveAccounts()
        SendProfessions(s, LoadSkills())
    End Sub

#End Region

End Class
