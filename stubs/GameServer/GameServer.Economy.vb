' Part of the stand-in for the game server: the economy and social jobs (NPC shop, bank, trade,
' party). It is not a game server: it keeps what each job's own code needs in the store folder and
' answers from the request and that store.
'   economy.json   the shopkeeper NPCs (by field name, in the layout of the client's NpcData), where
'                  they stand and what they open (a shop or the bank), the shops, and StartGold
'   newspaper.json the newspaper poll's votes (character name -> option 1-4), written by the server
' Player stores are kept while their vendor is in the game; pins with the character (economy.json StartPins).
' The money is item 1 (Gold) and item 150 (bronze): the client keeps them as two counts
' (PlayerCalaveras), not in the bag; they are kept with the character as Skulls and sent in SSkulls.
' The items and the bag are those of GameServer.Character.vb (items.json, the character's
' Inventory); the bank is kept with the character in accounts.json.

Imports System.IO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class EconomyData
    ' NPC records by field name (NpcLayout); those not given are 0 or "".
    Public Property Npcs As New List(Of JObject)
    Public Property Shops As New List(Of ShopInfo)
    ' NPCs standing on a map: map, map NPC slot, NPC, position, and the shop or the bank it opens.
    Public Property Keepers As New List(Of KeeperInfo)
    ' The gold (item 1) a character has on its first time in the game.
    Public Property StartGold As Long
    ' The pins (0-based, gamedata.json Pins) a character owns on its first time in the game.
    Public Property StartPins As New List(Of Integer)
End Class

Public Class ShopInfo
    Public Property Id As Integer
    Public Property Name As String = ""
    ' Percent of an item's price paid when the player sells to this shop (0 = it buys nothing).
    Public Property BuyRate As Integer
    Public Property Type As Integer
    Public Property PriceItem As Integer
    ' Slots 1 to 36 in order.
    Public Property Trade As New List(Of ShopTradeInfo)
End Class

Public Class ShopTradeInfo
    Public Property Item As Integer
    Public Property ItemValue As Integer = 1
    Public Property CostItem As Integer
    Public Property CostValue As Integer
End Class

Public Class KeeperInfo
    Public Property Map As Integer
    Public Property Slot As Integer
    Public Property Npc As Integer
    Public Property X As Integer
    Public Property Y As Integer
    Public Property Shop As Integer
    Public Property Bank As Boolean
End Class

Partial Public Class Character
    ' Bank slots 1 to 64 (entry 0 unused); Nothing until the character first opens the bank.
    Public Property Bank As InvSlot()
    ' The money: item 1 (Gold) and item 150; Nothing until first used (then StartGold).
    Public Property Skulls As Long()
    ' The daily check: rewards taken in this run of 28 days, the day the run began, the last day one was taken.
    Public Property DailyCount As Integer
    Public Property DailyStart As Date
    Public Property DailyLast As Date
    ' The pins owned (0-based; Nothing until first used, then StartPins) and the one worn (1-based, 0 none).
    Public Property Pins As List(Of Integer)
    Public Property Pin As Integer
End Class

''' <summary>What a player has open: a shop, the bank, a trade, a party.</summary>
Public Class EconomyState
    Public Shop As Integer
    Public InBank As Boolean
    ' Invitations the player got (type 1 party, 3 trade) and from whom.
    Public Invites As New Dictionary(Of Integer, Session)
    Public TradeWith As Session
    ' Offers: bag slot (Num) and amount (Value), in the order they were put up.
    Public Offer As New List(Of InvSlot)
    ' The gold and bronze offered (CTradeItem with skull set, by its count 0 or 1).
    Public OfferSkulls As Long() = {0L, 0L}
    Public TradeReady As Boolean
    Public Party As List(Of Session)
    ' The player store: its five listings (item, amount, price in gold), its title once opened, and
    ' the store this player is looking at.
    Public Listing As InvSlot() = Enumerable.Range(0, 5).Select(Function(i) New InvSlot).ToArray()
    Public Price As Integer() = New Integer(4) {}
    Public StoreTitle As String = ""
    Public StoreOpened As Date
    Public Visiting As Session
End Class

Partial Public Class GameServer

    Private Const MaxTrade As Integer = 12
    ' The field order and wire types of the client's NpcData (NpcRec), in the notation of ItemLayout.
    Private Const NpcLayout As String =
        "Str AttackSay; B Behaviour; 16*(U16,U16,U16) Drop; B Category; Str Name; B Range; U16 RequireVar; Str AttackSound; " &
        "U16 Light; U16 CardDrop; U16 CardId; 10*U16 Spell; 4*I16 Element; 28*Bool Bool; 23*I32 Int; V2 Vec; 6*U16 Quest; " &
        "(U16,U16) WeakThan; V2 Offset; U16 RequireNpc; Bool LockDirectional; B CanAvoidDebuff; U16 LocationMap"

    Private ReadOnly Economy As New Dictionary(Of Session, EconomyState)

#Region "Store"

    Private Function LoadEconomy() As EconomyData
        Dim file = Path.Combine(Store.Folder, "economy.json")
        If Not IO.File.Exists(file) Then Return New EconomyData
        Return JsonConvert.DeserializeObject(Of EconomyData)(IO.File.ReadAllText(file))
    End Function

    Private Function StateOf(s As Session) As EconomyState
        Dim e As EconomyState = Nothing
        If Not Economy.TryGetValue(s, e) Then
            e = New EconomyState
            Economy(s) = e
        End If
        Return e
    End Function

    Private Function Stacks(num As Integer) As Boolean
        Dim item = FindItem(num)
        Return item IsNot Nothing AndAlso item.Value(Of Boolean)("Stackable")
    End Function

    Private Shared Function BankOf(c As Character) As InvSlot()
        If c.Bank Is Nothing Then c.Bank = Enumerable.Range(0, 65).Select(Function(i) New InvSlot).ToArray()
        Return c.Bank
    End Function

#End Region

#Region "Entering a map"

    ''' <summary>After the map: every shop (AllShops), and the shopkeepers standing on it (SUpdateNpc, SSpawnNpc).</summary>
    Private Sub EconomyEnter(s As Session)
        Dim c = s.Character
        If c Is Nothing OrElse Not s.InGame Then Return
        Dim data = LoadEconomy()
        SendShops(s)
        For Each vendor In OnMap(c.Map).Where(Function(o) o IsNot s AndAlso StateOf(o).StoreTitle <> "")
            SendStoreStatus(vendor, s)                ' the player stores open on this map
        Next
        SendPins(s)
        If c.Pin > 0 Then SendPinWorn(s)
        Dim keepers = data.Keepers.Where(Function(k) k.Map = c.Map).ToList()
        For Each k In keepers
            Dim npc = If(data.Npcs.FirstOrDefault(Function(n) n.Value(Of Integer)("Id") = k.Npc), New JObject)
            SpawnMapNpc(s, k.Slot, k.Npc, k.X, k.Y, npc, keepers.Max(Function(o) o.Slot))
        Next
    End Sub

    Private Sub SendShops(s As Session)
        For Each shop In AllShops()
            Send(s, 32, Sub(b)                        ' SUpdateShop
                            b.WriteInteger(shop.Key)
                            b.WriteBytes(shop.Value)
                        End Sub)
        Next
    End Sub

    ''' <summary>
    ''' A map NPC standing at its slot: SUpdateNpc with its record, then SSpawnNpc (facing down, no target or vitals, no
    ''' spawn animation) with the highest map NPC slot the client is to keep.
    ''' </summary>
    Private Sub SpawnMapNpc(s As Session, slot As Integer, num As Integer, x As Integer, y As Integer, npc As JObject, highestSlot As Integer)
        SendNpcRecord(s, num, npc)
        Send(s, 29, Sub(b)                           ' SSpawnNpc
                        For Each v In {slot, num, x, y}
                            b.WriteUShort(CUShort(v))
                        Next
                        b.WriteByte(1)                ' facing down
                        For i = 0 To 3                ' the target, HP, MP, SP
                            b.WriteLong(0)
                        Next
                        b.WriteByte(CByte(highestSlot))
                        b.WriteBoolean(False)         ' no spawn animation
                    End Sub)
    End Sub

    Private Sub SendNpcRecord(s As Session, num As Integer, npc As JObject)
        Send(s, 31, Sub(b)                           ' SUpdateNpc
                        b.WriteInteger(num)
                        WriteNpcRecord(b, num, npc)
                    End Sub)
    End Sub

    ''' <summary>Every NPC of the data files (SUpdateNpc) but those the NPC editor kept with their number, which go beside them.</summary>
    Private Sub SendShippedNpcs(s As Session)
        Dim skills = LoadSkills()
        For Each npc In World().Npcs.Concat(LoadEconomy().Npcs).Concat(Social().Npcs).Concat(QuestsOf().Npcs).Concat({skills.SmithNpc, skills.MasterNpc})
            Dim num = npc.Value(Of Integer)("Id")
            If Not Records.Kind("Npc").ContainsKey(num) Then SendNpcRecord(s, num, npc)
        Next
    End Sub

    ''' <summary>The NPC's record for SUpdateNpc: the one the NPC editor kept with its number (as AllShops does for shops), or else the given one.</summary>
    Private Sub WriteNpcRecord(b As ByteBuffer, num As Integer, npc As JObject)
        Dim kept As Byte() = Nothing
        If Records.Kind("Npc").TryGetValue(num, kept) Then b.WriteBytes(kept) Else WriteRecord(b, NpcLayout, npc)
    End Sub

    Private Shared Sub WriteShop(b As ByteBuffer, shop As ShopInfo)
        b.WriteInteger(shop.Id)
        b.WriteString(shop.Name)
        b.WriteByte(shop.BuyRate)
        b.WriteUShort(shop.PriceItem)
        b.WriteByte(0)                                ' order
        b.WriteByte(shop.Type)
        b.WriteUShort(0)                              ' picture
        For i = 0 To 35
            Dim t = If(i < shop.Trade.Count, shop.Trade(i), New ShopTradeInfo With {.ItemValue = 0})
            b.WriteUShort(t.CostItem)
            b.WriteUInteger(t.CostValue)
            b.WriteUShort(t.Item)
            b.WriteUInteger(t.ItemValue)
            b.WriteLong(0)                            ' required global variable
        Next
    End Sub

#End Region

#Region "Bag"

    ''' <summary>The count the item's money is kept in (0 for item 1, 1 for item 150), -1 for other items.</summary>
    Private Shared Function SkullKind(num As Integer) As Integer
        Return If(num = 1, 0, If(num = 150, 1, -1))
    End Function

    Private Function SkullsOf(c As Character) As Long()
        If c.Skulls Is Nothing Then c.Skulls = {LoadEconomy().StartGold, 0L}
        Return c.Skulls
    End Function

    ''' <summary>SSkulls: both counts; amount > 0 is told in the chat as got.</summary>
    Private Sub SendSkulls(s As Session, Optional kind As Integer = 0, Optional amount As Integer = 0)
        Dim skulls = SkullsOf(s.Character)
        Send(s, 9, Sub(b)
                       b.WriteLong(skulls(0))
                       b.WriteLong(skulls(1))
                       b.WriteBoolean(False)
                       b.WriteByte(If(amount > 0, 3, 0))   ' LogEnum: Chat, None
                       b.WriteByte(kind)
                       b.WriteInteger(amount)
                   End Sub)
    End Sub

    ''' <summary>What PutInBag changed: its bag slot (SPlayerInvUpdate), or the money counts for 50.</summary>
    Private Sub SendPut(s As Session, slot As Integer)
        If slot = 50 Then SendSkulls(s) Else If slot > 0 Then SendInvSlot(s, slot)
    End Sub

    Private Function Held(c As Character, num As Integer) As Long
        If SkullKind(num) >= 0 Then Return SkullsOf(c)(SkullKind(num))
        Return c.Inventory.Skip(1).Where(Function(x) x.Num = num).Sum(Function(x) CLng(Math.Max(x.Value, 1)))
    End Function

    ''' <summary>Takes amount of the item from the bag, first slot first; returns the slots changed.</summary>
    Private Function TakeFromBag(c As Character, num As Integer, amount As Long) As List(Of Integer)
        Dim changed As New List(Of Integer)
        If SkullKind(num) >= 0 Then
            SkullsOf(c)(SkullKind(num)) -= amount
            Return changed
        End If
        For slot = 1 To 49
            If amount <= 0 Then Exit For
            Dim x = c.Inventory(slot)
            If x.Num <> num Then Continue For
            Dim take = Math.Min(amount, CLng(Math.Max(x.Value, 1)))
            x.Value -= CInt(take)
            amount -= take
            If x.Value <= 0 Then c.Inventory(slot) = New InvSlot
            changed.Add(slot)
        Next
        Return changed
    End Function

    ''' <summary>
    ''' Puts the item in the bag: onto a stack of it, else into the wanted slot if it is free, else
    ''' the first free slot. 0 when the bag is full; 50 for money (kept as its count).
    ''' </summary>
    Private Function PutInBag(c As Character, num As Integer, value As Integer, Optional wanted As Integer = 0) As Integer
        If SkullKind(num) >= 0 Then
            SkullsOf(c)(SkullKind(num)) += value
            Return 50
        End If
        Dim slot = 0
        If Stacks(num) Then slot = Enumerable.Range(1, 49).FirstOrDefault(Function(i) c.Inventory(i).Num = num)
        If slot = 0 AndAlso wanted >= 1 AndAlso wanted <= 49 AndAlso c.Inventory(wanted).Num = 0 Then slot = wanted
        If slot = 0 Then slot = Enumerable.Range(1, 49).FirstOrDefault(Function(i) c.Inventory(i).Num = 0)
        If slot = 0 Then Return 0
        If c.Inventory(slot).Num = num Then c.Inventory(slot).Value += value Else c.Inventory(slot) = New InvSlot With {.Num = num, .Value = value}
        Return slot
    End Function

    ''' <summary>Takes up to amount from one slot (all of it for an item that does not stack); returns what was taken.</summary>
    Private Function TakeFromSlot(slots As InvSlot(), slot As Integer, amount As Long) As Integer
        Dim x = slots(slot)
        Dim taken = If(Stacks(x.Num), CInt(Math.Min(amount, x.Value)), x.Value)
        x.Value -= taken
        If x.Value <= 0 OrElse Not Stacks(x.Num) Then slots(slot) = New InvSlot
        Return taken
    End Function

#End Region

#Region "NPC shop and bank"

    ''' <summary>CSearch on a map NPC: a shopkeeper opens his shop (SOpenShop), a banker the bank (SBank).</summary>
    Private Sub OnEconomySearch(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        If c Is Nothing OrElse CInt(m("type")) <> 2 Then Return
        Dim data = LoadEconomy()
        Dim k = data.Keepers.FirstOrDefault(Function(x) x.Map = c.Map AndAlso x.Slot = CInt(m("target")))
        If k Is Nothing Then Return
        Dim e = StateOf(s)
        If k.Bank Then
            e.InBank = True
            Dim bank = BankOf(c)
            Send(s, 52, Sub(b)                        ' SBank: 0 = all slots
                            b.WriteUShort(0)
                            b.WriteUShort(0)          ' no extra bank slots
                            For slot = 1 To 64
                                WriteBankSlot(b, bank, slot)
                            Next
                        End Sub)
        ElseIf data.Shops.Any(Function(x) x.Id = k.Shop) Then
            e.Shop = k.Shop
            Send(s, 48, Sub(b)                        ' SOpenShop
                            b.WriteUShort(k.Shop)
                            b.WriteUShort(0)          ' no mastery reward
                            b.WriteUShort(0)
                        End Sub)
        End If
    End Sub

    Private Shared Sub WriteBankSlot(b As ByteBuffer, bank As InvSlot(), slot As Integer)
        b.WriteUShort(bank(slot).Num)
        b.WriteUShort(bank(slot).Value)
        b.WriteByte(slot)
    End Sub

    ''' <summary>CBuyItem: the cost is taken from the bag and the item put in it; a refusal is told in the chat.</summary>
    Private Sub OnBuyItem(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        If c Is Nothing Then Return
        Dim shop = LoadEconomy().Shops.FirstOrDefault(Function(x) x.Id = StateOf(s).Shop)
        Dim slot = CInt(m("shopSlot"))
        Dim quantity = CInt(m("quantity"))
        If CBool(m("cash")) OrElse shop Is Nothing OrElse slot < 1 OrElse slot > shop.Trade.Count OrElse quantity < 1 Then
            Tell(s, "There is nothing to buy there.")
            Return
        End If
        Dim t = shop.Trade(slot - 1)
        Dim cost = CLng(t.CostValue) * quantity
        If Held(c, t.CostItem) < cost Then
            Tell(s, $"You need {cost} {FindItem(t.CostItem)?.Value(Of String)("Name")} for that.")
            Return
        End If
        Dim changed = TakeFromBag(c, t.CostItem, cost)
        Dim got = PutInBag(c, t.Item, t.ItemValue * quantity, CInt(m("freeSlot")))
        If got = 0 Then
            Tell(s, "Your inventory is full.")
            PutInBag(c, t.CostItem, CInt(cost))
        Else
            changed.Add(got)
            Console.WriteLine("  {0} bought {1} x{2} for {3}", c.Name, FindItem(t.Item)?.Value(Of String)("Name"), t.ItemValue * quantity, cost)
        End If
        Store.SaveAccounts()
        For Each x In changed.Distinct().Where(Function(i) i < 50)
            SendInvSlot(s, x)
        Next
        If SkullKind(t.CostItem) >= 0 OrElse got = 50 Then SendSkulls(s)
    End Sub

    ''' <summary>CSellItem: the shop pays the item's price times its buy rate (percent), in its price item.</summary>
    Private Sub OnSellItem(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        If c Is Nothing Then Return
        Dim shop = LoadEconomy().Shops.FirstOrDefault(Function(x) x.Id = StateOf(s).Shop)
        Dim slot = CInt(m("invSlot"))
        If shop Is Nothing OrElse slot < 1 OrElse slot > 49 OrElse c.Inventory(slot).Num = 0 Then Return
        Dim num = c.Inventory(slot).Num
        Dim sold = TakeFromSlot(c.Inventory, slot, CLng(m("amount")))
        Dim price = CLng(Field(FindItem(num), "Price")) * sold * shop.BuyRate \ 100
        Dim paid = If(price > 0, PutInBag(c, shop.PriceItem, CInt(price)), 0)
        Console.WriteLine("  {0} sold {1} x{2} for {3}", c.Name, FindItem(num)?.Value(Of String)("Name"), sold, price)
        Store.SaveAccounts()
        SendInvSlot(s, slot)
        If paid = 50 Then SendSkulls(s, SkullKind(shop.PriceItem), CInt(price)) Else If paid > 0 Then SendInvSlot(s, paid)
    End Sub

    Private Sub OnCloseShop(s As Session)
        StateOf(s).Shop = 0
    End Sub

    ''' <summary>CDepositItem: from the bag into the bank (onto a stack of it or the first free bank slot).</summary>
    Private Sub OnDeposit(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        If c Is Nothing OrElse Not StateOf(s).InBank OrElse CBool(m("cash")) Then Return
        Dim bank = BankOf(c)
        Dim slot = CInt(m("invSlot"))
        If slot < 1 OrElse slot > 49 OrElse c.Inventory(slot).Num = 0 OrElse CLng(m("amount")) < 1 Then Return
        Dim num = c.Inventory(slot).Num
        Dim bankSlot = If(Stacks(num), Enumerable.Range(1, 64).FirstOrDefault(Function(i) bank(i).Num = num), 0)
        If bankSlot = 0 Then bankSlot = Enumerable.Range(1, 64).FirstOrDefault(Function(i) bank(i).Num = 0)
        If bankSlot = 0 Then
            Tell(s, "Your bank is full.")
            Return
        End If
        Dim amount = TakeFromSlot(c.Inventory, slot, CLng(m("amount")))
        If bank(bankSlot).Num = num Then bank(bankSlot).Value += amount Else bank(bankSlot) = New InvSlot With {.Num = num, .Value = amount}
        Store.SaveAccounts()
        SendBankSlot(s, bank, bankSlot)
        SendInvSlot(s, slot)
    End Sub

    ''' <summary>CWithdrawItem: from the bank into the bag.</summary>
    Private Sub OnWithdraw(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        If c Is Nothing OrElse Not StateOf(s).InBank Then Return
        Dim bank = BankOf(c)
        Dim bankSlot = CInt(m("bankSlot"))
        If bankSlot < 1 OrElse bankSlot > 64 OrElse bank(bankSlot).Num = 0 OrElse CLng(m("amount")) < 1 Then Return
        Dim num = bank(bankSlot).Num
        Dim amount = If(Stacks(num), CInt(Math.Min(CLng(m("amount")), bank(bankSlot).Value)), bank(bankSlot).Value)
        Dim slot = PutInBag(c, num, amount)
        If slot = 0 Then
            Tell(s, "Your inventory is full.")
            Return
        End If
        TakeFromSlot(bank, bankSlot, amount)
        Store.SaveAccounts()
        SendBankSlot(s, bank, bankSlot)
        SendInvSlot(s, slot)
    End Sub

    Private Sub SendBankSlot(s As Session, bank As InvSlot(), bankSlot As Integer)
        Send(s, 52, Sub(b)                            ' SBank: one slot
                        b.WriteUShort(bankSlot)
                        b.WriteUShort(0)
                        WriteBankSlot(b, bank, bankSlot)
                    End Sub)
    End Sub

    ''' <summary>CCloseBank: SClose for the bank window.</summary>
    Private Sub OnCloseBank(s As Session)
        StateOf(s).InBank = False
        CloseWindow(s, UIEnum.BANK)
    End Sub

    Private Sub CloseWindow(s As Session, window As UIEnum, Optional textId As Integer = 0, Optional text As String = "")
        Send(s, 55, Sub(b)                            ' SClose
                        b.WriteUShort(window)
                        b.WriteInteger(textId)
                        b.WriteString(text)
                    End Sub)
    End Sub

#End Region

#Region "Newspaper and daily check"

    ''' <summary>
    ''' CButton on the newspaper: 1 takes today's daily-check reward (items.json DailyCheck, one a
    ''' day, 28 in a run), answered with SDailyCheck and the bag slot; 2 is a poll vote (intValue 1-4).
    ''' </summary>
    Private Sub OnNewspaperButton(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        If c Is Nothing OrElse CInt(m("interface")) <> UIEnum.NEWSPAPER Then Return
        Select Case CInt(m("button"))
            Case 1
                If c.DailyCount >= 28 OrElse (c.DailyCount > 0 AndAlso c.DailyStart.AddDays(28) <= Date.Today) Then c.DailyCount = 0
                If c.DailyCount > 0 AndAlso c.DailyLast = Date.Today Then
                    Tell(s, "You have taken today's reward already.")
                    Return
                End If
                Dim reward = Store.LoadItems().DailyCheck.ElementAtOrDefault(c.DailyCount)
                If reward Is Nothing OrElse reward.Num = 0 Then
                    Tell(s, "There is no reward for today.")
                    Return
                End If
                Dim slot = PutInBag(c, reward.Num, reward.Value)
                If slot = 0 Then
                    Tell(s, "Your inventory is full.")
                    Return
                End If
                If c.DailyCount = 0 Then c.DailyStart = Date.Today
                c.DailyCount += 1
                c.DailyLast = Date.Today
                Store.SaveAccounts()
                Console.WriteLine("  {0} took daily reward {1}: {2} x{3}", c.Name, c.DailyCount, FindItem(reward.Num)?.Value(Of String)("Name"), reward.Value)
                Send(s, ServerPackets.SDailyCheck, Sub(b)
                                                       b.WriteDate(c.DailyLast)
                                                       b.WriteByte(c.DailyCount)
                                                       b.WriteDate(c.DailyStart)
                                                   End Sub)
                If slot = 50 Then SendSkulls(s, SkullKind(reward.Num), reward.Value) Else SendInvSlot(s, slot)
            Case 2
                Dim poll = Store.LoadGameData().Newspaper.Poll
                Dim choice = CInt(m("intValue"))
                If choice < 1 OrElse choice > 4 OrElse String.IsNullOrEmpty(At(poll, choice - 1)) Then Return
                Dim file = Path.Combine(Store.Folder, "newspaper.json")
                Dim votes = If(IO.File.Exists(file), JsonConvert.DeserializeObject(Of Dictionary(Of String, Integer))(IO.File.ReadAllText(file)), New Dictionary(Of String, Integer))
                votes(c.Name) = choice
                IO.File.WriteAllText(file, JsonConvert.SerializeObject(votes, Formatting.Indented))
                Console.WriteLine("  {0} voted for {1}", c.Name, poll(choice - 1))
                Tell(s, $"Your vote for {poll(choice - 1)} is counted ({votes.Values.Where(Function(v) v = choice).Count()} so far).")
        End Select
    End Sub

#End Region

#Region "Invitations, trade and party"

    Private Function PlayerAt(index As Integer) As Session
        Return Sessions.FirstOrDefault(Function(o) o.InGame AndAlso o.Index = index AndAlso index > 0)
    End Function

    ''' <summary>SPlayerInvite (1 party, 2 buddy, 3 trade) to the target, kept for its reply.</summary>
    Private Sub Invite(s As Session, target As Session, type As Integer)
        If InGameCharacter(s) Is Nothing Then Return
        If target Is Nothing OrElse target Is s Then
            Tell(s, "That player is not in the game.")
            Return
        End If
        StateOf(target).Invites(type) = s
        Send(target, 67, Sub(b)
                             b.WriteByte(type)
                             b.WriteString(s.Character.Name)
                         End Sub)
    End Sub

    Private Sub OnTradeRequest(s As Session, m As Message)
        If StateOf(s).TradeWith IsNot Nothing Then Return
        Invite(s, PlayerAt(CInt(m("target"))), 3)
    End Sub

    Private Sub OnPartyRequest(s As Session, m As Message)
        Invite(s, PlayerAt(CInt(m("target"))), 1)
    End Sub

    ''' <summary>ReplyPlayerInvitation: an accepted trade opens the trade window on both sides, a party takes the player in.</summary>
    Private Sub OnInvitationReply(s As Session, m As Message)
        Dim type = CInt(m("type"))
        Dim e = StateOf(s)
        Dim from As Session = Nothing
        If Not e.Invites.TryGetValue(type, from) Then Return
        e.Invites.Remove(type)
        If Not from.InGame OrElse from.Character Is Nothing Then Return
        If Not CBool(m("accept")) Then
            Tell(from, $"{s.Character.Name} said no.")
            Return
        End If
        Select Case type
            Case 3
                For Each pair In {(s, from), (from, s)}
                    Dim x = StateOf(pair.Item1)
                    x.TradeWith = pair.Item2 : x.Offer.Clear() : x.TradeReady = False
                    Send(pair.Item1, 124, Sub(b)      ' SOpenUI: the trade window, with that player
                                              b.WriteUShort(UIEnum.TRADE)
                                              b.WriteInteger(pair.Item2.Index)
                                              b.WriteString("")
                                          End Sub)
                Next
            Case 1
                Dim party = If(StateOf(from).Party, New List(Of Session) From {from})
                If party.Count >= 4 Then
                    Tell(s, "That party is full.")
                    Return
                End If
                If Not party.Contains(s) Then party.Add(s)
                For Each member In party
                    StateOf(member).Party = party
                Next
                SendParty(party)
        End Select
    End Sub

    ''' <summary>CTradeItem: the offer (gold or bronze: up to the count held) is shown to both (STradeUpdate).</summary>
    Private Sub OnTradeItem(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        Dim e = StateOf(s)
        If c Is Nothing OrElse e.TradeWith Is Nothing OrElse e.TradeReady Then Return
        Dim slot = CInt(m("invSlot"))
        If CBool(m("skull")) AndAlso slot <= 1 Then
            e.OfferSkulls(slot) = Math.Max(0, Math.Min(CLng(m("amount")), SkullsOf(c)(slot)))
            SendTrade(s)
            SendTrade(e.TradeWith)
            Return
        End If
        If CBool(m("skull")) OrElse slot < 1 OrElse slot > 49 OrElse c.Inventory(slot).Num = 0 OrElse e.Offer.Count >= MaxTrade Then Return
        Dim amount = CInt(Math.Max(1, Math.Min(CLng(m("amount")), Math.Max(c.Inventory(slot).Value, 1))))
        e.Offer.RemoveAll(Function(o) o.Num = slot)
        e.Offer.Add(New InvSlot With {.Num = slot, .Value = amount})
        SendTrade(s)
        SendTrade(e.TradeWith)
    End Sub

    ''' <summary>STradeUpdate: the own offer by bag slot, the other's by item (as the client reads them).</summary>
    Private Sub SendTrade(s As Session)
        Dim mine = StateOf(s).Offer
        Dim other = StateOf(s).TradeWith
        Dim theirs = StateOf(other).Offer
        Dim theirBag = other.Character.Inventory
        Send(s, 56, Sub(b)
                        For i = 0 To MaxTrade - 1
                            Dim o = If(i < mine.Count, mine(i), New InvSlot)
                            b.WriteUShort(o.Num)
                            b.WriteInteger(o.Value)
                            b.WriteByte(o.Num)
                            Dim t = If(i < theirs.Count, theirs(i), New InvSlot)
                            b.WriteUShort(If(t.Num > 0, theirBag(t.Num).Num, 0))
                            b.WriteInteger(t.Value)
                            b.WriteByte(t.Num)
                        Next
                        For i = 0 To 1                ' gold, then bronze: own offer, the other's
                            b.WriteLong(StateOf(s).OfferSkulls(i))
                            b.WriteLong(StateOf(other).OfferSkulls(i))
                        Next
                    End Sub)
    End Sub

    ''' <summary>The client's trade fee (GetTradeFee): 1 % from 5,000 gold, 2 % from 20,000, 3 % from 50,000, 4 % from 100,000.</summary>
    Private Shared Function TradeFee(amount As Long) As Long
        Return CLng(amount * {5000L, 20000L, 50000L, 100000L}.Count(Function(x) amount >= x) / 100)
    End Function

    ''' <summary>CAcceptTrade: STradeStatus to both; when both accepted, the offers change bags.</summary>
    Private Sub OnAcceptTrade(s As Session)
        Dim e = StateOf(s)
        Dim other = e.TradeWith
        If other Is Nothing Then Return
        e.TradeReady = True
        Send(s, 57, Sub(b)
                        b.WriteString(s.Character.Name)
                        b.WriteByte(2)                ' this player is ready
                    End Sub)
        Send(other, 57, Sub(b)
                            b.WriteString(s.Character.Name)
                            b.WriteByte(1)            ' the other side is ready
                        End Sub)
        If Not StateOf(other).TradeReady Then Return
        Dim moved As New List(Of (Character, InvSlot))
        For Each pair In {(s, other), (other, s)}
            Dim bag = pair.Item1.Character.Inventory
            For Each o In StateOf(pair.Item1).Offer
                If bag(o.Num).Num = 0 Then Continue For
                Dim num = bag(o.Num).Num
                moved.Add((pair.Item2.Character, New InvSlot With {.Num = num, .Value = TakeFromSlot(bag, o.Num, o.Value)}))
            Next
            For k = 0 To 1                    ' money: the other gets it less the fee the trade window shows
                Dim given = Math.Min(StateOf(pair.Item1).OfferSkulls(k), SkullsOf(pair.Item1.Character)(k))
                If given <= 0 Then Continue For
                SkullsOf(pair.Item1.Character)(k) -= given
                moved.Add((pair.Item2.Character, New InvSlot With {.Num = If(k = 0, 1, 150), .Value = CInt(given - TradeFee(given))}))
            Next
        Next
        For Each item In moved
            PutInBag(item.Item1, item.Item2.Num, item.Item2.Value)
        Next
        Store.SaveAccounts()
        Console.WriteLine("  trade done: {0} <-> {1}, {2} item(s) moved", s.Character.Name, other.Character.Name, moved.Count)
        For Each x In {s, other}
            EndTrade(x)
            For slot = 1 To 49
                SendInvSlot(x, slot)
            Next
            SendSkulls(x)
        Next
    End Sub

    ''' <summary>CDeclineTrade: the trade window closes on both sides.</summary>
    Private Sub OnDeclineTrade(s As Session)
        Dim other = StateOf(s).TradeWith
        EndTrade(s)
        If other IsNot Nothing Then
            EndTrade(other)
            Tell(other, $"{s.Character.Name} declined the trade.")
        End If
    End Sub

    Private Sub EndTrade(s As Session)
        Dim e = StateOf(s)
        If e.TradeWith Is Nothing Then Return
        e.TradeWith = Nothing
        e.Offer.Clear()
        e.OfferSkulls = {0L, 0L}
        e.TradeReady = False
        CloseWindow(s, UIEnum.TRADE)
    End Sub

    ''' <summary>SPartyUpdate to each member: leader, members with vitals and looks.</summary>
    Private Sub SendParty(party As List(Of Session))
        For Each member In party
            Send(member, 68, Sub(b)
                                 b.WriteBoolean(True)
                                 b.WriteUShort(party(0).Index)
                                 b.WriteByte(0)      ' type
                                 b.WriteUShort(party.Max(Function(x) x.Character.Level))
                                 b.WriteByte(party.Count)
                                 For Each x In party
                                     Dim c = x.Character
                                     b.WriteUShort(x.Index)
                                     For i = 0 To 2
                                         b.WriteLong(At(c.MaxVitals, i))
                                         b.WriteLong(At(c.Vitals, i))
                                     Next
                                     b.WriteString(c.Name)
                                     b.WriteUShort(c.Map)
                                     b.WriteByte(c.ClassNum)
                                     b.WriteUShort(c.Level)
                                     b.WriteUShort(c.Sprite)
                                     b.WriteUShort(c.Hair)
                                     b.WriteString(c.HairTint)
                                     b.WriteUShort(0) ' helmet, mask
                                     b.WriteUShort(0)
                                 Next
                                 b.WriteBoolean(False) ' items not shared
                             End Sub)
        Next
    End Sub

    ''' <summary>Leaving the party: SPartyUpdate False to the one who left, the new list to the rest.</summary>
    Private Sub LeaveParty(s As Session)
        Dim party = StateOf(s).Party
        If party Is Nothing Then Return
        party.Remove(s)
        StateOf(s).Party = Nothing
        Send(s, 68, Sub(b) b.WriteBoolean(False))
        If party.Count = 1 Then
            StateOf(party(0)).Party = Nothing
            Send(party(0), 68, Sub(b) b.WriteBoolean(False))
        ElseIf party.Count > 1 Then
            SendParty(party)
        End If
    End Sub

    ''' <summary>A trade, party or player store ends when the player leaves the game; the store's listings go back into the bag.</summary>
    Private Sub EconomyLeave(s As Session)
        If Not Economy.ContainsKey(s) Then Return
        OnDeclineTrade(s)
        LeaveParty(s)
        If StateOf(s).StoreTitle <> "" Then CloseStore(s)
        For Each x In StateOf(s).Listing.Where(Function(l) l.Num > 0)
            PutInBag(s.Character, x.Num, x.Value)
        Next
        Economy.Remove(s)
    End Sub

#End Region

#Region "Pins"

    ''' <summary>The pins the character owns (0-based pin numbers), StartPins until the first change.</summary>
    Private Function PinsOf(c As Character) As List(Of Integer)
        If c.Pins Is Nothing Then c.Pins = New List(Of Integer)(LoadEconomy().StartPins)
        Return c.Pins
    End Function

    ''' <summary>SPlayerDataType YourPinGD: all 51 pins, owned or not.</summary>
    Private Sub SendPins(s As Session)
        Dim owned = PinsOf(s.Character)
        SendDataType(s, 7, Sub(b)
                               For i = 0 To 50
                                   b.WriteBoolean(owned.Contains(i))
                               Next
                           End Sub)
    End Sub

    ''' <summary>SPlayerCurrent: the player's worn pin (1-based, 0 none), to everyone on the map.</summary>
    Private Sub SendPinWorn(s As Session)
        For Each o In OnMap(s.Character.Map)
            Send(o, ServerPackets.SPlayerCurrent, Sub(b)
                                                      b.WriteUShort(s.Index)
                                                      b.WriteUShort(s.Character.Pin)
                                                      b.WriteUShort(0)      ' projectile skin
                                                      b.WriteByte(0)        ' damage skin
                                                  End Sub)
        Next
    End Sub

    ''' <summary>CButton on the pins window: 1 wears pin intValue (0-based), 2 throws it away; a pin not owned gets a notice.</summary>
    Private Sub OnPinButton(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        If c Is Nothing OrElse CInt(m("interface")) <> UIEnum.PINS Then Return
        Dim pin = CInt(m("intValue"))
        If Not PinsOf(c).Contains(pin) Then
            Tell(s, "You don't have that pin.")
            Return
        End If
        Select Case CInt(m("button"))
            Case 1
                c.Pin = pin + 1
                Console.WriteLine("  {0} wears pin {1}", c.Name, c.Pin)
                SendPinWorn(s)
            Case 2
                PinsOf(c).Remove(pin)
                Console.WriteLine("  {0} threw pin {1} away", c.Name, pin + 1)
                SendPins(s)
                If c.Pin = pin + 1 Then c.Pin = 0 : SendPinWorn(s)
        End Select
        Store.SaveAccounts()
    End Sub

#End Region

#Region "Player store"

    ''' <summary>
    ''' CSetPlayerStoreItem: add puts amount of the bag slot up in store slot 0-4 at the price (the
    ''' item leaves the bag), otherwise the listing goes back into the bag. SPlayerDataType YourStoreGD.
    ''' </summary>
    Private Sub OnSetStoreItem(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        Dim e = StateOf(s)
        Dim slot = CInt(m("slot"))
        If c Is Nothing OrElse slot < 0 OrElse slot > 4 OrElse e.StoreTitle <> "" Then Return
        If CBool(m("add")) Then
            Dim invSlot = CInt(m("invSlot"))
            Dim amount = CInt(m("amount"))
            If invSlot < 1 OrElse invSlot > 49 OrElse c.Inventory(invSlot).Num = 0 OrElse e.Listing(slot).Num > 0 OrElse
               (Stacks(c.Inventory(invSlot).Num) AndAlso (amount < 1 OrElse amount > c.Inventory(invSlot).Value)) Then
                Tell(s, "You can't put that up for sale.")
            Else
                Dim num = c.Inventory(invSlot).Num
                e.Listing(slot) = New InvSlot With {.Num = num, .Value = TakeFromSlot(c.Inventory, invSlot, amount)}
                e.Price(slot) = CInt(m("price"))
                SendInvSlot(s, invSlot)
            End If
        ElseIf e.Listing(slot).Num > 0 Then
            SendPut(s, PutInBag(c, e.Listing(slot).Num, e.Listing(slot).Value))
            e.Listing(slot) = New InvSlot
            e.Price(slot) = 0
        End If
        SendDataType(s, 8, Sub(b) WriteListings(b, e))
    End Sub

    Private Shared Sub WriteListings(b As ByteBuffer, e As EconomyState)
        For i = 0 To 4
            b.WriteUShort(e.Listing(i).Num)
            If e.Listing(i).Num > 0 Then
                b.WriteUShort(e.Listing(i).Value)
                b.WriteByte(0)
            End If
            b.WriteUInteger(CUInt(e.Price(i)))
        Next
    End Sub

    ''' <summary>SPlayerStatus (a store's title, and its vendor or 0 when closed) to everyone on the map, or to one player.</summary>
    Private Sub SendStoreStatus(s As Session, Optional only As Session = Nothing)
        For Each o In If(only Is Nothing, OnMap(s.Character.Map), {only}.ToList())
            Send(o, ServerPackets.SPlayerStatus, Sub(b)
                                                     b.WriteUShort(s.Index)
                                                     b.WriteUShort(0)       ' fishing
                                                     b.WriteByte(0)         ' damage skin
                                                     b.WriteUShort(0)       ' projectile skin
                                                     b.WriteUShort(0)       ' mole sprite
                                                     b.WriteUShort(If(Mounted.ContainsKey(s), Mounted(s), 0))   ' the mount ridden
                                                     b.WriteBoolean(False)  ' invisible
                                                     b.WriteUShort(If(StateOf(s).StoreTitle <> "", s.Index, 0))
                                                     b.WriteString(StateOf(s).StoreTitle)
                                                 End Sub)
        Next
    End Sub

    ''' <summary>SOpenPlayerStore: the vendor's store, its title, seconds left and listings; update only refreshes an open window.</summary>
    Private Sub SendStore(s As Session, vendor As Session, update As Boolean)
        Dim e = StateOf(vendor)
        Send(s, ServerPackets.SOpenPlayerStore, Sub(b)
                                                    b.WriteUShort(vendor.Index)
                                                    b.WriteBoolean(update)
                                                    b.WriteString(e.StoreTitle)
                                                    b.WriteInteger(28800 - CInt((Date.Now - e.StoreOpened).TotalSeconds))
                                                    WriteListings(b, e)
                                                End Sub)
    End Sub

    Private Sub CloseStore(s As Session)
        StateOf(s).StoreTitle = ""
        SendStoreStatus(s)
        For Each o In Economy.Where(Function(kv) kv.Value.Visiting Is s).Select(Function(kv) kv.Key).ToList()
            StateOf(o).Visiting = Nothing
            CloseWindow(o, UIEnum.PLAYERSTORE)
        Next
    End Sub

    ''' <summary>
    ''' CButton on the player store: 1 opens one's own store under the title (a store needs a listing
    ''' and a map that allows stores); 4 looks at the store of player intValue; 1 or 2 from a visitor
    ''' buys ushValue (at least 1) of listing intValue; 0 closes one's store, or leaves the one looked at.
    ''' </summary>
    Private Sub OnStoreButton(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        If c Is Nothing OrElse CInt(m("interface")) <> UIEnum.PLAYERSTORE Then Return
        Dim e = StateOf(s)
        Dim button = CInt(m("button"))
        If e.Visiting IsNot Nothing AndAlso (button = 1 OrElse button = 2) Then
            BuyFromStore(s, e.Visiting, CInt(m("intValue")), Math.Max(CInt(m("ushValue")), 1))
        ElseIf button = 1 Then
            If Not Store.LoadMap(c.Map).PlayerStore OrElse e.Listing.All(Function(l) l.Num = 0) OrElse e.StoreTitle <> "" Then
                Tell(s, "You can't open a store here.")
                Return
            End If
            e.StoreTitle = If(String.IsNullOrWhiteSpace(CStr(m("strValue"))), c.Name & "'s store", CStr(m("strValue")))
            e.StoreOpened = Date.Now
            Console.WriteLine("  {0} opened the store '{1}'", c.Name, e.StoreTitle)
            SendStoreStatus(s)
        ElseIf button = 4 Then
            Dim vendor = PlayerAt(CInt(m("intValue")))
            If vendor Is Nothing OrElse StateOf(vendor).StoreTitle = "" Then
                Tell(s, "That store is closed.")
                Return
            End If
            e.Visiting = vendor
            SendStore(s, vendor, False)
        ElseIf button = 0 Then
            If e.StoreTitle <> "" Then CloseStore(s)
            e.Visiting = Nothing
            CloseWindow(s, UIEnum.PLAYERSTORE)
        End If
    End Sub

    ''' <summary>The buyer pays price x amount in gold to the vendor and gets the items; both get their bag and gold, the buyer the store again.</summary>
    Private Sub BuyFromStore(s As Session, vendor As Session, slot As Integer, amount As Integer)
        Dim v = StateOf(vendor)
        If slot < 0 OrElse slot > 4 OrElse v.Listing(slot).Num = 0 OrElse v.StoreTitle = "" Then Return
        Dim x = v.Listing(slot)
        If Not Stacks(x.Num) Then amount = x.Value
        Dim cost = CLng(v.Price(slot)) * amount
        If amount > x.Value Then
            Tell(s, "The store has only " & x.Value & ".")
        ElseIf SkullsOf(s.Character)(0) < cost Then
            Tell(s, "You need " & cost & " Gold.")
        Else
            Dim put = PutInBag(s.Character, x.Num, amount)
            If put = 0 Then
                Tell(s, "Your inventory is full.")
                Return
            End If
            SkullsOf(s.Character)(0) -= cost
            SkullsOf(vendor.Character)(0) += cost
            x.Value -= amount
            If x.Value <= 0 Then v.Listing(slot) = New InvSlot : v.Price(slot) = 0
            Store.SaveAccounts()
            Console.WriteLine("  {0} bought {1} x{2} from {3}'s store for {4}", s.Character.Name, FindItem(x.Num)?.Value(Of String)("Name"), amount, vendor.Character.Name, cost)
            SendPut(s, put)
            SendSkulls(s)
            SendSkulls(vendor, 0, CInt(cost))
            SendDataType(vendor, 8, Sub(b) WriteListings(b, v))
        End If
        SendStore(s, vendor, True)
    End Sub

#End Region

End Class
