' Part of the stand-in for the game server: the skill jobs (crafting, the Knight's spell combos,
' the achievements and their favourites, the profession upgrades).
' It is not a game server: it keeps what each job's own code needs and answers from the request
' and the store.
'   skills.json   the crafting recipes (by field name, as the client's SUpdateCrafting reads them),
'                 the recipes every character knows, and the spells of the combo grid by class;
'                 the achievements (awards) and the levels every character holds of them; the
'                 points each profession starts with (the upgrades themselves: gamedata.json)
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
        For Each r In data.Recipes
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
        Dim points = data.Achieved.Sum(Function(h) data.Awards.Where(Function(a) a.Id = h.Id).SelectMany(Function(a) a.Levels.Take(h.Level)).Sum(Function(l) l.AP))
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
