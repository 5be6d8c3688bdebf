' Part of the stand-in for the game server: the social jobs (the party window and commands, the
' friend list, the game NPCs that open the strength game, the spinner wheel and the dungeon list).
' It is not a game server: it keeps what each job's own code needs in the store folder and answers
' from the request and that store. The party itself, the invitations and their replies are those
' of GameServer.Economy.vb; the block lists are World's (world.json).
'   social.json   Friends: each character's friends (name, since); Npcs: NPC records by field name
'                 (the layout of the client's NpcData); Games: where those NPCs stand (map, map NPC
'                 slot, NPC, x, y) and the window they open (UIEnum number); Wheel: the prizes of
'                 the spinner wheel (item, amount), one for each of its stops.

Imports System.IO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class SocialData
    Public Property Friends As New Dictionary(Of String, List(Of FriendInfo))(StringComparer.OrdinalIgnoreCase)
    Public Property Npcs As New List(Of JObject)
    Public Property Games As New List(Of GameSpot)
    Public Property Wheel As New List(Of InvSlot)
End Class

Public Class FriendInfo
    Public Property Name As String = ""
    Public Property Since As String = ""
End Class

Public Class GameSpot
    Public Property Map As Integer
    Public Property Slot As Integer
    Public Property Npc As Integer
    Public Property X As Integer
    Public Property Y As Integer
    Public Property Window As Integer
End Class

Partial Public Class GameServer

    Private Const MaxFriends As Integer = 50
    Private SocialStore As SocialData
    ' The player each player targeted last (CSearch type 1): the party window's kick button acts on it.
    Private ReadOnly Targets As New Dictionary(Of Session, Integer)
    ' The wheel stop each player's spin will land on.
    Private ReadOnly Spins As New Dictionary(Of Session, Integer)
    ' The character each connection's friend list was sent for, until it leaves the game.
    Private ReadOnly Listed As New Dictionary(Of Session, String)

    Private Function Social() As SocialData
        If SocialStore Is Nothing Then
            Dim file = Path.Combine(Store.Folder, "social.json")
            SocialStore = If(IO.File.Exists(file), JsonConvert.DeserializeObject(Of SocialData)(IO.File.ReadAllText(file)), New SocialData)
            SocialStore.Friends = New Dictionary(Of String, List(Of FriendInfo))(SocialStore.Friends, StringComparer.OrdinalIgnoreCase)
        End If
        Return SocialStore
    End Function

    Private Sub SaveSocial()
        File.WriteAllText(Path.Combine(Store.Folder, "social.json"), JsonConvert.SerializeObject(Social(), Formatting.Indented))
    End Sub

    Private Function FriendsOf(name As String) As List(Of FriendInfo)
        Dim list As List(Of FriendInfo) = Nothing
        If Not Social().Friends.TryGetValue(name, list) Then
            list = New List(Of FriendInfo)
            Social().Friends(name) = list
        End If
        Return list
    End Function

    Private Function Online(name As String) As Session
        Return Sessions.FirstOrDefault(Function(o) o.InGame AndAlso o.Character IsNot Nothing AndAlso
                                           String.Equals(o.Character.Name, name, StringComparison.OrdinalIgnoreCase))
    End Function

#Region "Entering the game and a map"

    ''' <summary>On joining (its first map): the friend list to the player, and its online mark to the friends in the game.</summary>
    Private Sub SocialJoin(s As Session)
        Dim name As String = Nothing
        If Listed.TryGetValue(s, name) AndAlso name = s.Character.Name Then Return
        Listed(s) = s.Character.Name
        SendBuddies(s)
        TellFriends(s)
    End Sub

    ''' <summary>Its online mark (their friend list again) to the players in the game who have it among their friends; on joining and on leaving.</summary>
    Private Sub TellFriends(s As Session)
        For Each o In Sessions.Where(Function(x) x IsNot s AndAlso x.InGame AndAlso x.Character IsNot Nothing).ToList()
            If FriendsOf(o.Character.Name).Any(Function(f) String.Equals(f.Name, s.Character.Name, StringComparison.OrdinalIgnoreCase)) Then SendBuddies(o)
        Next
    End Sub

    ''' <summary>After the map: the game NPCs standing on it (SUpdateNpc, SSpawnNpc), as the shopkeepers are sent.</summary>
    Private Sub SocialEnter(s As Session)
        Dim c = InGameCharacter(s)
        If c Is Nothing Then Return
        SocialJoin(s)
        Dim spots = Social().Games.Where(Function(g) g.Map = c.Map).ToList()
        For Each g In spots
            Dim npc = If(Social().Npcs.FirstOrDefault(Function(n) n.Value(Of Integer)("Id") = g.Npc), New JObject)
            SpawnMapNpc(s, g.Slot, g.Npc, g.X, g.Y, npc, spots.Max(Function(o) o.Slot))
        Next
    End Sub

#End Region

#Region "Party"

    ''' <summary>CSearch: a player clicked (type 1) is kept as the target; anything else clears it. A game NPC opens its window.</summary>
    Private Sub SocialSearch(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        If c Is Nothing Then Return
        Dim type = CInt(m("type")), target = CInt(m("target"))
        If type = 1 Then Targets(s) = target Else Targets.Remove(s)
        If type <> 2 Then Return
        Dim g = Social().Games.FirstOrDefault(Function(x) x.Map = c.Map AndAlso x.Slot = target)
        If g Is Nothing Then Return
        Dim value = ""
        If g.Window = UIEnum.SPINNERWHEEL Then
            If Social().Wheel.Count = 0 Then Return
            Spins(s) = New Random().Next(Social().Wheel.Count)
            ' The wheel stops at rotation value * 5 (0-72 of its 360): the stop's share of the turn.
            value = CStr(CInt(Spins(s) * 72 / Social().Wheel.Count))
        End If
        Send(s, 124, Sub(b)                           ' SOpenUI
                         b.WriteUShort(g.Window)
                         b.WriteInteger(0)
                         b.WriteString(value)
                     End Sub)
    End Sub

    ''' <summary>/createparty, /kickparty name, /leaderparty name.</summary>
    Private Sub OnPartyCommand(s As Session, cmd As String, arg As String)
        Dim c = InGameCharacter(s)
        If c Is Nothing Then Return
        Dim party = StateOf(s).Party
        If cmd = "/createparty" Then
            If party IsNot Nothing Then
                Tell(s, "You are already in a party.")
                Return
            End If
            party = New List(Of Session) From {s}
            StateOf(s).Party = party
            SendParty(party)
            Return
        End If
        If party Is Nothing OrElse party(0) IsNot s Then
            Tell(s, "Only the party leader can do that.")
            Return
        End If
        Dim member = party.FirstOrDefault(Function(x) x IsNot s AndAlso String.Equals(x.Character.Name, arg, StringComparison.OrdinalIgnoreCase))
        If member Is Nothing Then
            Tell(s, $"{cmd} (name of a party member)")
            Return
        End If
        If cmd = "/kickparty" Then
            KickFromParty(s, member)
        Else
            party.Remove(member)
            party.Insert(0, member)
            SendParty(party)
        End If
    End Sub

    Private Sub KickFromParty(leader As Session, member As Session)
        LeaveParty(member)
        Tell(member, $"{leader.Character.Name} removed you from the party.")
    End Sub

    ''' <summary>CButton: the party window (0 leave, 3 kick the target), the strength game's and the wheel's results.</summary>
    Private Sub OnSocialButton(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        If c Is Nothing Then Return
        Dim button = CInt(m("button"))
        Select Case CInt(m("interface"))
            Case UIEnum.PARTY
                Dim party = StateOf(s).Party
                If party Is Nothing Then Return
                If button = 0 Then
                    LeaveParty(s)
                ElseIf button = 3 Then
                    Dim target = 0
                    Dim member = If(Targets.TryGetValue(s, target), party.FirstOrDefault(Function(x) x.Index = target AndAlso x IsNot s), Nothing)
                    If party(0) IsNot s OrElse member Is Nothing Then
                        Tell(s, "Target a member of your party to remove them.")
                        Return
                    End If
                    KickFromParty(s, member)
                End If
            Case UIEnum.STRENGTHGAME
                ' The client sends its score (0-200) once the game ends.
                Dim score = CInt(m("intValue"))
                Console.WriteLine("  {0}'s strength score: {1}", c.Name, score)
                Tell(s, $"Strength game: {score} points.")
            Case UIEnum.SPINNERWHEEL
                Dim landed = 0
                If Not Spins.TryGetValue(s, landed) Then Return
                Spins.Remove(s)
                Dim prize = Social().Wheel(landed)
                Dim slot = PutInBag(c, prize.Num, Math.Max(prize.Value, 1))
                If slot = 0 Then
                    Tell(s, "Your bag is full: the prize is lost.")
                    Return
                End If
                Store.SaveAccounts()
                Tell(s, $"The wheel gives you {FindItem(prize.Num)?.Value(Of String)("Name")} x{Math.Max(prize.Value, 1)}.")
                SendPut(s, slot)
        End Select
    End Sub

#End Region

#Region "Friends"

    ''' <summary>UIBuddies: 1 add (by name, the other player is asked), 0 delete, 2 find, 3 party invitation (by list slot).</summary>
    Private Sub OnBuddies(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        If c Is Nothing Then Return
        Dim mine = FriendsOf(c.Name)
        Dim action = CInt(m("action"))
        If action = 1 Then
            Dim name = CStr(m("name")).Trim()
            Dim known = Store.FindCharacter(name)
            If known Is Nothing Then
                Tell(s, $"There is no player {name}.")
            ElseIf mine.Any(Function(f) String.Equals(f.Name, known.Name, StringComparison.OrdinalIgnoreCase)) Then
                Tell(s, $"{known.Name} is already your friend.")
            ElseIf mine.Count >= MaxFriends Then
                Tell(s, "Your friend list is full.")
            ElseIf Online(known.Name) Is Nothing Then
                Tell(s, $"{known.Name} is not in the game.")
            Else
                Invite(s, Online(known.Name), 2)
            End If
            Return
        End If
        Dim index = CInt(m("index"))
        If index < 1 OrElse index > mine.Count Then
            Tell(s, "Choose a friend from your list.")
            Return
        End If
        Dim pick = mine(index - 1)
        Select Case action
            Case 0
                mine.RemoveAt(index - 1)
                SaveSocial()
                SendBuddies(s)
                Send(s, 133, Sub(b)                   ' SPlayerBuddiesAction 0: clears the slot the list no longer fills
                                 b.WriteByte(0)
                                 b.WriteByte(CByte(mine.Count + 1))
                             End Sub)
            Case 2
                Dim o = Online(pick.Name)
                If o Is Nothing Then
                    Tell(s, $"{pick.Name} is not in the game.")
                Else
                    Tell(s, $"{o.Character.Name} is on map {o.Character.Map} ({o.Character.X},{o.Character.Y}).")
                End If
            Case 3
                Invite(s, Online(pick.Name), 1)
        End Select
    End Sub

    ''' <summary>ReplyPlayerInvitation to a friend request (type 2): accepted, each goes on the other's list. Runs before the invitation is dropped.</summary>
    Private Sub OnBuddyReply(s As Session, m As Message)
        Dim from As Session = Nothing
        If CInt(m("type")) <> 2 OrElse Not CBool(m("accept")) OrElse Not StateOf(s).Invites.TryGetValue(2, from) Then Return
        If InGameCharacter(s) Is Nothing OrElse InGameCharacter(from) Is Nothing Then Return
        For Each pair In {(s, from), (from, s)}
            Dim list = FriendsOf(pair.Item1.Character.Name)
            If list.Count < MaxFriends AndAlso Not list.Any(Function(f) String.Equals(f.Name, pair.Item2.Character.Name, StringComparison.OrdinalIgnoreCase)) Then
                list.Add(New FriendInfo With {.Name = pair.Item2.Character.Name, .Since = Date.Today.ToString("yyyy-MM-dd")})
            End If
        Next
        SaveSocial()
        SendBuddies(s)
        SendBuddies(from)
    End Sub

    ''' <summary>SPlayerBuddies: entries 0-50 (0 unused), each friend's looks and online mark, and the block list beside it.</summary>
    Private Sub SendBuddies(s As Session)
        Dim c = s.Character
        Dim mine = FriendsOf(c.Name)
        Dim blocked As List(Of String) = Nothing
        If Not World().BlockLists.TryGetValue(c.Name, blocked) Then blocked = New List(Of String)
        Send(s, 132, Sub(b)
                         For i = 0 To MaxFriends
                             Dim f = If(i >= 1 AndAlso i <= mine.Count, mine(i - 1), Nothing)
                             Dim o = If(f Is Nothing, Nothing, Store.FindCharacter(f.Name))
                             b.WriteString(If(o Is Nothing, "", o.Name))
                             If o IsNot Nothing Then
                                 b.WriteString(f.Since)
                                 b.WriteByte(o.ClassNum)
                                 b.WriteByte(o.Sex)
                                 b.WriteUShort(o.Sprite)
                                 b.WriteUShort(o.Hair)
                                 b.WriteString(o.HairTint)
                                 b.WriteBoolean(Online(o.Name) IsNot Nothing)
                                 For p = 1 To Equipment.count - 1   ' the client's aPaperdoll_Count
                                     b.WriteUShort(0)  ' no paperdoll sprites kept
                                     b.WriteString(White)
                                 Next
                             End If
                             b.WriteString(If(i >= 1 AndAlso i <= blocked.Count, blocked(i - 1), ""))
                         Next
                     End Sub)
    End Sub

#End Region

#Region "Mini-games"

    Private Shared ReadOnly MinigameNames As String() = {"", "mini-game 1", "mini-game 2", "mini-game 3", "mini-game 4", "mini-game 5", "mini-game 6", "", "Toys' Factory", "Nef Khara", "World Boss"}

    ''' <summary>SelectMinigames: the stand-in has no mini-game or dungeon maps; it says which was chosen.</summary>
    Private Sub OnSelectMinigame(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        If c Is Nothing Then Return
        Dim game = CInt(m("minigame")), menu = CInt(m("menu"))
        Dim name = If(game < MinigameNames.Length AndAlso MinigameNames(game) <> "", MinigameNames(game), $"mini-game {game}")
        Console.WriteLine("  {0} chose {1} (list {2})", c.Name, name, menu)
        Tell(s, $"{name}: there is no room open for it on this server.")
    End Sub

#End Region

End Class
