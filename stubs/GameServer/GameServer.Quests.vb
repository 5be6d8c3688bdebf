' Part of the stand-in for the game server: quests, the quest givers and the rankings. It is not a
' game server: it keeps what the client's quest book, quest log, NPC dialogue and ranking windows
' need, and answers from the request and the store.
'   quests.json   Npcs: the quest givers' NPC records (by field name, the layout of the client's
'                 NpcData); Givers: where they stand (map, map NPC slot, NPC, x, y) and the quests
'                 they hand out, in order; Quests: the quest records (the fields of the client's
'                 QuestRec and TaskRec the quests use, the rest go out as 0); Event: the event whose
'                 ranking counts the listed quests each character completed.
'   accounts.json each character's Quests (quest, status 1 started / 2 completed, task, count).
' The level and quest rankings are built from the characters of all accounts.

Imports System.IO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class QuestStore
    Public Property Npcs As New List(Of JObject)
    Public Property Givers As New List(Of QuestGiver)
    Public Property Quests As New List(Of QuestInfo)
    Public Property [Event] As New QuestEvent
End Class

Public Class QuestGiver
    Public Property Map As Integer
    Public Property Slot As Integer
    Public Property Npc As Integer
    Public Property X As Integer
    Public Property Y As Integer
    Public Property Quests As New List(Of Integer)
End Class

Public Class QuestInfo
    Public Property Id As Integer
    Public Property Name As String = ""
    Public Property QuestLog As String = ""
    Public Property Owner As Integer
    Public Property Type As Integer
    Public Property RequiredLevel As Integer
    Public Property Tasks As New List(Of QuestTaskInfo)
End Class

Public Class QuestTaskInfo
    ' The client's QuestTaskType (3 = talk to Npc).
    Public Property Order As Integer
    Public Property Npc As Integer
    Public Property Amount As Integer = 1
    Public Property TaskLog As String = ""
    Public Property RewardEXP As Long
End Class

Public Class QuestEvent
    Public Property Name As String() = {"", "", ""}
    Public Property Quests As New List(Of Integer)
End Class

Public Class QuestProgress
    Public Property Quest As Integer
    Public Property Status As Integer
    Public Property Task As Integer = 1
    Public Property Count As Integer
End Class

Partial Public Class Character
    Public Property Quests As New List(Of QuestProgress)
End Class

Partial Public Class GameServer

    Private QuestData As QuestStore

    Private Function QuestsOf() As QuestStore
        If QuestData Is Nothing Then
            Dim file = Path.Combine(Store.Folder, "quests.json")
            QuestData = If(IO.File.Exists(file), JsonConvert.DeserializeObject(Of QuestStore)(IO.File.ReadAllText(file)), New QuestStore)
        End If
        Return QuestData
    End Function

    Private Function QuestById(id As Integer) As QuestInfo
        Return QuestsOf().Quests.FirstOrDefault(Function(q) q.Id = id)
    End Function

    ''' <summary>On joining (the quest records came with SGameData): the character's quests (SPlayerQuest, whole list) and the rankings.</summary>
    Private Sub QuestsJoin(s As Session)
        Dim c = s.Character
        If c Is Nothing OrElse s.Index = 0 Then Return
        Send(s, 64, Sub(b)
                        b.WriteUShort(CUShort(If(Store.LoadMap(c.Map)?.Region, 0)))
                        b.WriteUShort(0)                      ' the whole list
                        b.WriteUShort(CUShort(c.Quests.Count))
                        For Each p In c.Quests
                            b.WriteUShort(CUShort(p.Quest))
                            b.WriteByte(CByte(p.Status))
                            b.WriteByte(CByte(p.Task))
                            b.WriteInteger(p.Count)
                        Next
                    End Sub)
        SendRank(s, 0)
        SendRank(s, 8)
    End Sub

    ''' <summary>The quests of quests.json but those the quest editor kept with their number, which go beside them.</summary>
    Private Function ShippedQuests() As List(Of QuestInfo)
        Return QuestsOf().Quests.Where(Function(x) Not Records.Kind("Quest").ContainsKey(x.Id)).ToList()
    End Function

    ''' <summary>SUpdateQuest for each of ShippedQuests.</summary>
    Private Sub SendShippedQuests(s As Session)
        For Each q In ShippedQuests()
            Send(s, 63, Sub(b)
                            b.WriteInteger(q.Id)
                            WriteQuest(b, q)
                        End Sub)
        Next
    End Sub

    ''' <summary>The client's QuestData layout: only the fields the quests use are taken from the store.</summary>
    Private Shared Sub WriteQuest(b As ByteBuffer, q As QuestInfo)
        b.WriteString(q.Name) : b.WriteString("") : b.WriteBoolean(False) : b.WriteString(q.QuestLog)
        b.WriteUShort(CUShort(q.Owner)) : b.WriteByte(CByte(q.Type)) : b.WriteBoolean(True)
        For i = 1 To 10                                   ' reward items: item, value, task, type, classes
            b.WriteUShort(0) : b.WriteUShort(0) : b.WriteByte(0) : b.WriteByte(0) : b.WriteByte(0)
        Next
        b.WriteUShort(CUShort(q.RequiredLevel)) : b.WriteUShort(0) : b.WriteBoolean(False)
        For i = 1 To 6
            b.WriteByte(0)                                ' any class
        Next
        For i = 1 To 10                                   ' TaskRec.Packet
            Dim t = If(i <= q.Tasks.Count, q.Tasks(i - 1), New QuestTaskInfo With {.Amount = 0})
            b.WriteULong(CULng(t.Amount)) : b.WriteUShort(0) : b.WriteUShort(0) : b.WriteUShort(CUShort(t.Npc)) : b.WriteUShort(0)
            b.WriteByte(CByte(t.Order)) : b.WriteBoolean(i = q.Tasks.Count) : b.WriteBoolean(i = q.Tasks.Count)
            b.WriteUShort(0) : b.WriteUShort(0) : b.WriteString(t.TaskLog) : b.WriteLong(t.RewardEXP)
            For k = 1 To 7                                ' 3 spell rewards, spell use, tutorial, recipe, variable
                b.WriteUShort(0)
            Next
            b.WriteLong(0) : b.WriteUShort(0) : b.WriteVector2(New Vector2(0, 0)) : b.WriteBoolean(False) : b.WriteByte(0)
            For k = 0 To 1                                ' start quote, end quote, sprite
                b.WriteString("") : b.WriteString("") : b.WriteUShort(0)
            Next
            For k = 1 To 3
                b.WriteInteger(0)
            Next
            b.WriteUShort(0) : b.WriteVector2(New Vector2(0, 0))   ' warp reward
        Next
        b.WriteString("") : b.WriteString("") : b.WriteByte(0) : b.WriteUShort(0) : b.WriteBoolean(False)
    End Sub

    ''' <summary>SPlayerQuest for one of the character's quests (slot = its place in the list, from 1).</summary>
    Private Sub SendPlayerQuest(s As Session, c As Character, p As QuestProgress)
        Send(s, 64, Sub(b)
                        b.WriteUShort(CUShort(If(Store.LoadMap(c.Map)?.Region, 0)))
                        b.WriteUShort(CUShort(c.Quests.IndexOf(p) + 1))
                        b.WriteUShort(CUShort(c.Quests.Count))
                        b.WriteBoolean(False)
                        b.WriteUShort(CUShort(p.Quest))
                        b.WriteByte(CByte(p.Status))
                        b.WriteByte(CByte(p.Task))
                        b.WriteInteger(p.Count)
                    End Sub)
    End Sub

    ''' <summary>After the map: the quest givers standing on it (SUpdateNpc, SSpawnNpc), as the shopkeepers are sent.</summary>
    Private Sub QuestsEnter(s As Session)
        Dim c = InGameCharacter(s)
        If c Is Nothing Then Return
        For Each g In QuestsOf().Givers.Where(Function(x) x.Map = c.Map)
            Dim npc = If(QuestsOf().Npcs.FirstOrDefault(Function(n) n.Value(Of Integer)("Id") = g.Npc), New JObject)
            SpawnMapNpc(s, g.Slot, g.Npc, g.X, g.Y, npc, g.Slot)   ' the highest map NPC slot: the givers come last
        Next
    End Sub

    ''' <summary>
    ''' CSearch on an NPC: talking to the NPC of a started quest's talk task counts it; talking to a
    ''' quest giver finishes a quest of hers whose task is done, or offers her next quest (yes/no).
    ''' </summary>
    Private Sub QuestSearch(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        If c Is Nothing OrElse CInt(m("type")) <> 2 Then Return
        Dim g = QuestsOf().Givers.FirstOrDefault(Function(x) x.Map = c.Map AndAlso x.Slot = CInt(m("target")))
        Dim slot = 0
        Dim spoken = If(g IsNot Nothing, g.Npc, If(NpcAt(c.Map, CInt(m("x")), CInt(m("y")), slot)?.Num, 0))
        For Each p In c.Quests.Where(Function(x) x.Status = 1)
            Dim t = QuestById(p.Quest).Tasks(p.Task - 1)
            If t.Order = 3 AndAlso t.Npc = spoken AndAlso p.Count < t.Amount Then
                p.Count += 1
                Console.WriteLine("  {0}: task of quest {1} done ({2}/{3})", c.Name, p.Quest, p.Count, t.Amount)
                SendPlayerQuest(s, c, p)
            End If
        Next
        If g Is Nothing Then Store.SaveAccounts() : Return
        Dim done = c.Quests.FirstOrDefault(Function(x) x.Status = 1 AndAlso g.Quests.Contains(x.Quest) AndAlso x.Count >= QuestById(x.Quest).Tasks(x.Task - 1).Amount)
        If done IsNot Nothing Then
            FinishQuest(s, c, done)
            Return
        End If
        Dim started = c.Quests.FirstOrDefault(Function(x) x.Status = 1 AndAlso g.Quests.Contains(x.Quest))
        Dim nextId = g.Quests.FirstOrDefault(Function(id) Not c.Quests.Any(Function(x) x.Quest = id))
        If started IsNot Nothing Then
            SendQuestChoice(s, 0, QuestById(started.Quest).Tasks(started.Task - 1).TaskLog & " first.", 0)
        ElseIf nextId = 0 Then
            SendQuestChoice(s, 0, "I have nothing more for you.", 0)
        ElseIf c.Level < QuestById(nextId).RequiredLevel Then
            SendQuestChoice(s, 0, $"Come back at level {QuestById(nextId).RequiredLevel}.", 0)
        Else
            SendQuestChoice(s, 6, $"{QuestById(nextId).QuestLog} Will you take on ""{QuestById(nextId).Name}""?", nextId)
        End If
    End Sub

    ''' <summary>SSendChoice: a message (0) or a yes/no question (6) whose answer carries the quest (the line's x).</summary>
    Private Sub SendQuestChoice(s As Session, type As Integer, text As String, quest As Integer)
        Send(s, 102, Sub(b)
                         b.WriteBoolean(False) : b.WriteByte(CByte(type)) : b.WriteBoolean(False)
                         b.WriteShort(CShort(quest)) : b.WriteShort(0) : b.WriteUShort(0) : b.WriteString(text)
                     End Sub)
    End Sub

    ''' <summary>CSendChoice: yes to a giver's offer takes the quest (SPlayerQuest); the talk itself is ended by OnChoice.</summary>
    Private Sub QuestChoice(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        Dim q = QuestById(CInt(m("lineX")))
        If c Is Nothing OrElse q Is Nothing OrElse CInt(m("dialogType")) <> 6 OrElse CInt(m("choice")) <> 1 Then Return
        If c.Quests.Any(Function(x) x.Quest = q.Id) OrElse c.Level < q.RequiredLevel Then Return
        Dim p As New QuestProgress With {.Quest = q.Id, .Status = 1}
        c.Quests.Add(p)
        Store.SaveAccounts()
        Console.WriteLine("  {0} takes quest {1} ""{2}""", c.Name, q.Id, q.Name)
        SendPlayerQuest(s, c, p)
    End Sub

    ''' <summary>The quest is completed: its experience (SPlayerEXP), SPlayerQuest, the rankings to everyone in the game and, for an event quest, the event ranking.</summary>
    Private Sub FinishQuest(s As Session, c As Character, p As QuestProgress)
        Dim q = QuestById(p.Quest)
        p.Status = 2
        c.Exp += q.Tasks.Sum(Function(t) t.RewardEXP)
        Store.SaveAccounts()
        Console.WriteLine("  {0} completes quest {1} ""{2}""", c.Name, q.Id, q.Name)
        SendPlayerQuest(s, c, p)
        SendQuestChoice(s, 0, $"Well done: ""{q.Name}"" is complete.", 0)
        For Each o In InGameSessions()
            SendRank(o, 0)
            SendRank(o, 8)
        Next
        If QuestsOf().Event.Quests.Contains(q.Id) Then SendEventRank(s)
    End Sub

    Private Function AllCharacters() As List(Of Character)
        Return Store.Accounts.SelectMany(Function(a) a.Characters).Where(Function(x) x IsNot Nothing).ToList()
    End Function

    ''' <summary>SPlayerRank of one kind (0 level: by level and experience; 8 quest: by quests completed), the first ten characters of all accounts.</summary>
    Private Sub SendRank(s As Session, kind As Integer)
        Dim ranked = If(kind = 0, AllCharacters().OrderByDescending(Function(x) x.Level).ThenByDescending(Function(x) x.Exp),
                        AllCharacters().OrderByDescending(Function(x) x.Quests.Where(Function(p) p.Status = 2).Count())).Take(10).ToList()
        Send(s, 116, Sub(b)
                         b.WriteByte(CByte(kind)) : b.WriteBoolean(False) : b.WriteBoolean(False) : b.WriteShort(-1)
                         For i = 0 To 9
                             Dim x = If(i < ranked.Count, ranked(i), New Character With {.Name = "", .Level = 0})
                             b.WriteString(x.Name)
                             For e = 0 To 16                  ' paperdoll: the worn items
                                 b.WriteUShort(CUShort(If(e > 0, x.Equipment(e - 1), 0))) : b.WriteString("")
                             Next
                             b.WriteUShort(CUShort(x.Level)) : b.WriteByte(CByte(x.ClassNum)) : b.WriteUShort(CUShort(x.Hair))
                             b.WriteString(x.HairTint) : b.WriteUShort(CUShort(x.Sprite))
                             b.WriteInteger(If(kind = 0, x.Level, x.Quests.Where(Function(p) p.Status = 2).Count())) : b.WriteLong(x.Exp)
                         Next
                     End Sub)
    End Sub

    ''' <summary>SEventRank: the event's name and its first ten characters by event quests completed.</summary>
    Private Sub SendEventRank(s As Session)
        Dim ev = QuestsOf().Event
        Dim score As Func(Of Character, Integer) = Function(x) x.Quests.Where(Function(p) p.Status = 2 AndAlso ev.Quests.Contains(p.Quest)).Count()
        Dim ranked = AllCharacters().Where(Function(x) score(x) > 0).OrderByDescending(score).Take(10).ToList()
        Send(s, 118, Sub(b)
                         b.WriteByte(1)                       ' the event's list (8 rows shown)
                         b.WriteInteger(ev.Name.Length - 1) : b.WriteStringArray(ev.Name)
                         For i = 0 To 9
                             Dim x = If(i < ranked.Count, ranked(i), Nothing)
                             b.WriteString(If(x?.Name, "")) : b.WriteByte(CByte(If(x?.ClassNum, 0)))
                             b.WriteUShort(CUShort(If(x?.Level, 0))) : b.WriteLong(If(x Is Nothing, 0, score(x)))
                         Next
                     End Sub)
    End Sub

End Class
