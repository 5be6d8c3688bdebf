' A stand-in for the game server the client connects to. That server is not part of this project.
' It keeps accounts and characters in its store folder and takes a character into the game on a
' small map. It frames and encodes messages exactly as the client does, because the client's
' ByteBuffer.vb and message enums are linked in. It prints every message it receives with its
' decoded fields, and the messages it sends. It answers the login, account, character, join, ping,
' movement, chat and logout messages from what the client sent and what the store holds. Every
' other message is only printed. It listens on 127.0.0.1 only.

Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Class Session
    Public ReadOnly Client As TcpClient
    Public ReadOnly Stream As NetworkStream
    Public Account As Account
    ' The slot a new character goes into (CRequestNewChar).
    Public NewCharSlot As Integer
    ' The character in play: its slot and player index (0 = none).
    Public Slot As Integer
    Public Index As Integer
    Public InGame As Boolean

    Public Sub New(client As TcpClient)
        Me.Client = client
        Stream = client.GetStream()
    End Sub

    Public ReadOnly Property Character As Character
        Get
            If Account Is Nothing OrElse Slot = 0 Then Return Nothing
            Return Account.Characters(Slot - 1)
        End Get
    End Property
End Class

Partial Public Class GameServer

    ' The client's MAX_PLAYERS.
    Private Const MaxPlayers As Integer = 250
    ' Tile types that carry Data1-4 in the map data (TileType Walkable, Blocked, MapItem, Door) and
    ' topo types that carry DataTopo1 (TopoType Portal, Stairs, Ladder).
    Private Shared ReadOnly DataTiles As Integer() = {0, 1, 3, 8}
    Private Shared ReadOnly DataTopos As Integer() = {4, 5, 6}
    Private Const TileBlocked As Integer = 1
    Private Const White As String = "255;255;255;255;"

    Public ReadOnly Store As Store
    Private ReadOnly Sessions As New List(Of Session)
    Private ReadOnly Gate As New Object
    Private Listener As TcpListener

    Public Sub New(folder As String)
        Store = New Store(folder)
    End Sub

    ''' <summary>Listens on 127.0.0.1:port (0 picks a free one) and returns the port.</summary>
    Public Function Start(port As Integer) As Integer
        Listener = New TcpListener(IPAddress.Loopback, port)
        Listener.Start()
        Dim accept As New Thread(AddressOf AcceptLoop) With {.IsBackground = True}
        accept.Start()
        Return CType(Listener.LocalEndpoint, IPEndPoint).Port
    End Function

    Private Sub AcceptLoop()
        Do
            Dim client As TcpClient
            Try
                client = Listener.AcceptTcpClient()
            Catch ex As Exception
                Return ' stopped
            End Try
            Dim reader As New Thread(Sub() Serve(New Session(client))) With {.IsBackground = True}
            reader.Start()
        Loop
    End Sub

    ''' <summary>Each frame is an I64 body length and the body; the body starts with the I64 message number.</summary>
    Private Sub Serve(s As Session)
        Console.WriteLine("connected: {0}", s.Client.Client.RemoteEndPoint)
        SyncLock Gate
            Sessions.Add(s)
        End SyncLock
        Try
            Using s.Client
                Do
                    Dim head = ReadExact(s.Stream, 8)
                    If head Is Nothing Then Exit Do
                    Dim length = BitConverter.ToInt64(head, 0)
                    If length < 8 OrElse length > 16 * 1024 * 1024 Then
                        Console.WriteLine("bad frame length {0}, closing", length)
                        Exit Do
                    End If
                    Dim body = ReadExact(s.Stream, CInt(length))
                    If body Is Nothing Then Exit Do
                    Handle(s, body)
                Loop
            End Using
        Catch ex As IOException
        Catch ex As ObjectDisposedException
        End Try
        SyncLock Gate
            Leave(s)
            Sessions.Remove(s)
        End SyncLock
        Console.WriteLine("disconnected")
    End Sub

    Private Shared Function ReadExact(stream As Stream, count As Integer) As Byte()
        Dim data(count - 1) As Byte
        Dim got = 0
        While got < count
            Dim n = stream.Read(data, got, count - got)
            If n <= 0 Then Return Nothing
            got += n
        End While
        Return data
    End Function

    Private Sub Handle(s As Session, body As Byte())
        Dim m As Message
        Using buffer As New ByteBuffer
            buffer.WriteBytes(body)
            m = Decode(CInt(buffer.ReadLong()), buffer)
        End Using
        Console.WriteLine(m.Line.ToString())
        If Not m.Complete Then Return
        SyncLock Gate
            Try
                Select Case m.Number
                    Case 1 : OnRegister(s, m)           ' CRegister
                    Case 2 : OnLogin(s, m)              ' CLogin
                    Case 3 : OnAddChar(s, m)            ' CAddChar
                    Case 4, 66 : SendClasses(s) : OnUseChar(s, m) : SendBelongings(s) : SkillsEnter(s) : TutorialJoin(s) : CashEnter(s) : QuestsJoin(s)   ' CUseChar (empty sender), CRequestUseChar (first the classes, which the class window at SLoginOk reads; then the recipes and combo; on its way in; the points and cash inventory)
                    Case 5 : If Not IsMuted(s) Then OnSay(s, m)   ' CSayMsg (not while muted)
                    Case 9 : OnMove(s, m)               ' CPlayerMove
                    Case 11 : If Not LoadArrows(s, m) Then OnUseItem(s, m)   ' CUseItem (arrows: loaded; other items: used)
                    Case 10 : OnDir(s, m)               ' CPlayerDir
                    Case 13 : OnHotkeys(s, m)           ' CHotkeys
                    Case 18 : OnChangePassword(s, m)    ' ChangePassword
                    Case 20 : OnRevision(s, m)          ' CClientRevision
                    Case 22 : OnNeedMap(s, m) : EconomyEnter(s) : WorldEnter(s) : SocialEnter(s) : TutorialEnter(s) : ForgeEnter(s) : MasterEnter(s) : QuestsEnter(s)   ' CNeedMap (then the shops and shopkeepers, the map's NPC records, the game NPCs; the entry's announcement and tutorial; the forge shop and smith, the master shop and master; the quest givers, last: their spawn gives the highest map NPC slot)
                    Case 24 : OnDropToGround(s, m)      ' CMapDropItem (OnDropItem, then onto the ground)
                    Case 12 : OnAttack(s)               ' CAttack
                    Case 14 : OnPlayerInfo(s, m)        ' CPlayerInfoRequest (/info)
                    Case 19 : OnMegaphone(s, m)         ' UseMegaphone
                    Case 23 : OnMapGetItem(s)           ' CMapGetItem
                    Case 39 : OnPlayerCommand(s, m)     ' PlayerCommand
                    Case 69 : OnDefensa(s, m)           ' CDefensa
                    Case 81 : OnProjectile(s, m)        ' CProjectilAttack
                    Case 89 : OnDeathType(s, m)         ' CDeathType
                    Case 96 : OnChoice(s, m) : QuestChoice(s, m)   ' CSendChoice (the talk; a quest giver's offer)
                    Case 97 : OnInteraction(s, m)       ' CSendInteraction
                    Case 42 : OnCastSpell(s, m) : MountCast(s, m)   ' CCastSpell (a mount spell: riding)
                    Case 117 : OnCancelAction(s)        ' CancelAction (off the mount)
                    Case 91 : OnDig(s, m)               ' CDig
                    Case 6 : OnProfessionEnd(s, m)      ' ProfessionEnd
                    Case 74 : OnSelected(s, m)           ' CSelected (the class window's choice)
                    Case 44 : OnSwapSlots(s, m) : OnCashSwap(s, m) : OnMasterSwap(s, m)   ' SwapSlots (the inventory, spells; the cash inventory; the master cards)
                    Case 47 : OnUnequip(s, m) : OnCashUnequip(s, m)   ' CUnequip (worn; worn from the cash inventory)
                    Case 49 : OnTrainStat(s, m)         ' CTrainStat
                    Case 71 : OnHotbarChange(s, m)      ' CHotbarChange
                    Case 46 : Send(s, 38)               ' CCheckPing -> SSendPing
                    Case 67 : OnNewChar(s, m)           ' CRequestNewChar
                    Case 68 : OnDelChar(s, m)           ' CRequestDelChar
                    Case 75 : OnWhisper(s, m)           ' CWhisper
                    Case 15 : OnWarpMeTo(s, m)          ' CWarpMeTo
                    Case 16 : OnWarpToMe(s, m)          ' CWarpToMe
                    Case 17 : OnAdminTask(s, m)         ' AdminTask
                    Case 21 : OnMapData(s, m)           ' CMapData
                    Case 25 : OnMapRespawn(s)           ' CMapRespawn
                    Case 26 : OnReport(s, m)            ' ReportPlayer
                    Case 107 : OnGetPlayerInfo(s, m)    ' GetPlayerInfo
                    Case 120 : OnFriendGift(s, m)       ' CFriendSelectionFromPrompt
                    Case 30 : OnSaveRecord(s, m, "Item")        ' CSaveItem
                    Case 31 : OnSaveRecord(s, m, "Npc")         ' CSaveNpc
                    Case 32 : OnSaveRecord(s, m, "Shop")        ' CSaveShop
                    Case 33 : OnSaveRecord(s, m, "Spell")       ' CSaveSpell
                    Case 40 : OnModeration(s, m) : OnSocialButton(s, m) : OnNewspaperButton(s, m) : OnStoreButton(s, m) : OnPinButton(s, m) : OnMasterButton(s, m) : OnHunterButton(s, m)   ' CButton (the moderation panel's; the party window's, the games'; the newspaper's; the player store's, the pins'; the master skill's, the Hunter's)
                    Case 45 : OnSaveRecord(s, m, "Resource")    ' CSaveResource
                    Case 48 : OnSpawnItem(s, m)         ' CSpawnItem
                    Case 50 : OnSaveRecord(s, m, "Animation")   ' CSaveAnimation
                    Case 51 : OnLevelUp(s)              ' CRequestLevelUp
                    Case 60 : OnAdminWarp(s, m)         ' CAdminWarp
                    Case 73 : OnSaveRecord(s, m, "Quest")       ' CSaveQuest
                    Case 80 : OnSaveRecord(s, m, "Projectile")  ' CSaveProjectil
                    Case 82 : OnSaveRecord(s, m, "Moral")       ' CSaveMoral
                    Case 83 : OnRequestEditor(s, m)     ' CRequestEditor
                    Case 84 : OnSaveRecord(s, m, "Card")        ' CSaveCard
                    Case 85 : OnRequestData(s, m)       ' CRequestData
                    Case 86 : OnSaveRecord(s, m, "Crafting")    ' CSaveCrafting
                    Case 93 : OnSaveRecord(s, m, "MapTopo")     ' CSaveMapTopo
                    Case 95 : OnSaveRecord(s, m, "Condition")   ' CSaveCondition
                    Case 98 : OnGetAdminInfo(s, m)      ' CGetAdminInfo
                    Case 100 : OnSaveConditionVars(s, m)        ' CSaveConditionVar
                    Case 101 : OnSaveRecord(s, m, "Puzzle")     ' CSavePuzzle
                    Case 37 : OnSearch(s, m) : OnEconomySearch(s, m) : SocialSearch(s, m) : QuestSearch(s, m) : ForgeSearch(s, m) : MasterSearch(s, m)   ' CSearch (a target; a shopkeeper or banker; a game NPC; the smith; the master)
                    Case 52 : OnSetStoreItem(s, m)      ' CSetPlayerStoreItem
                    Case 53 : OnCloseShop(s) : ForgeClose(s)   ' CloseShop (a shop; the forge, the master shop)
                    Case 54 : If CBool(m("cash")) Then OnCashBuy(s, m) Else If Not OnForgeBuy(s, m) AndAlso Not OnMasterBuy(s, m) Then OnBuyItem(s, m)   ' CBuyItem (the cash shop's; the forge shop's, the master shop's; a shop's)
                    Case 55 : OnSellItem(s, m)          ' CSellItem
                    Case 57 : OnDeposit(s, m)           ' CDepositItem
                    Case 58 : OnWithdraw(s, m)          ' CWithdrawItem
                    Case 59 : OnCloseBank(s)            ' CCloseBank
                    Case 61 : OnTradeRequest(s, m)      ' CTradeRequest
                    Case 62 : OnAcceptTrade(s)          ' CAcceptTrade
                    Case 63 : OnDeclineTrade(s)         ' CDeclineTrade
                    Case 64 : OnTradeItem(s, m)         ' CTradeItem
                    Case 76 : OnPartyRequest(s, m)      ' CPartyRequest
                    Case 77 : OnBuddyReply(s, m) : OnInvitationReply(s, m)   ' ReplyPlayerInvitation (a friend request; trade, party)
                    Case 109 : OnBuddies(s, m)          ' UIBuddies
                    Case 114 : OnSelectMinigame(s, m)   ' SelectMinigames
                    Case 103 : OnLoginBack(s)           ' LoginBack
                    Case 105 : OnLogOut(s)              ' LogOut
                    Case 106 : OnUseCashItem(s, m)      ' UseCashItem
                    Case 111 : OnCoupon(s, m)           ' Coupon
                    Case 112 : OnCashShop(s, m)         ' UICashShop
                    Case 118 : OnResetPassword(s, m)    ' CResetPassword
                    Case 113 : OnFavAwards(s, m)        ' FavAwards
                    Case 119 : OnGetUsername(s, m)      ' CGetUsername
                    Case 87 : OnCrafting(s, m)          ' CSendCrafting
                    Case 102 : OnSaveCombo(s, m)        ' CSaveCombo
                    Case 116 : OnForgeAction(s, m)      ' ForgeAction
                End Select
            Catch ex As Exception
                Console.WriteLine("  not answered: {0}", ex.Message)
            End Try
        End SyncLock
    End Sub

#Region "Sending"

    Private Sub Send(s As Session, number As Integer, Optional fields As Action(Of ByteBuffer) = Nothing)
        Dim body As Byte()
        Using b As New ByteBuffer
            b.WriteLong(number)
            If fields IsNot Nothing Then fields(b)
            body = b.ToArray()
        End Using
        Using frame As New ByteBuffer
            frame.WriteLong(body.Length)
            frame.WriteBytes(body)
            Dim data = frame.ToArray()
            Try
                s.Stream.Write(data, 0, data.Length)
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is ObjectDisposedException
                Console.WriteLine("  -> #{0} not sent: that client is gone", number)   ' it dropped its connection meanwhile
                Return
            End Try
        End Using
        Console.WriteLine("  -> #{0} {1} ({2} bytes)", number, [Enum].GetName(GetType(ServerPackets), number), body.Length)
    End Sub

    ''' <summary>SAlertMsg: an error is a message box, otherwise a notice on the menu.</summary>
    Private Sub Alert(s As Session, text As String, Optional isError As Boolean = False, Optional closeGame As Boolean = False)
        Send(s, 1, Sub(b)
                       b.WriteString(text)
                       b.WriteBoolean(isError)
                       b.WriteShort(-1)       ' no language text: show this one
                       b.WriteBoolean(closeGame)
                       b.WriteSByte(-1)       ' no text arguments
                   End Sub)
    End Sub

    ''' <summary>SClose for the account forms: the client shows the text and goes to the account panel.</summary>
    Private Sub AccountAnswer(s As Session, form As UIEnum, text As String)
        Send(s, 55, Sub(b)
                        b.WriteUShort(form)
                        b.WriteInteger(0)     ' no language text: show this one
                        b.WriteString(text)
                    End Sub)
    End Sub

    Private Shared Sub WriteDouble(b As ByteBuffer, value As Double)
        b.WriteBytes(BitConverter.GetBytes(value))
    End Sub

    Private Shared Function At(Of T)(values As T(), i As Integer) As T
        If values Is Nothing OrElse i >= values.Length Then Return Nothing
        Return values(i)
    End Function

#End Region

#Region "Accounts"

    Private Sub OnRevision(s As Session, m As Message)
        Dim wanted = Store.LoadGameData().ClientRevision
        If CInt(m("revision")) <> wanted Then
            Alert(s, $"This server takes client revision {wanted}, not {m("revision")}.", True, True)
        End If
    End Sub

    Private Sub OnRegister(s As Session, m As Message)
        Dim name = CStr(m("name"))
        If Store.Accounts.Any(Function(a) String.Equals(a.Name, name, StringComparison.OrdinalIgnoreCase)) Then
            Alert(s, $"The account name {name} is taken.")
            Return
        End If
        Store.Accounts.Add(New Account With {.Name = name, .Password = CStr(m("password")), .Email = CStr(m("email")),
                                             .Language = CInt(m("language")), .Region = CStr(m("region"))})
        Store.SaveAccounts()
        Alert(s, $"Account {name} created.")
    End Sub

    Private Sub OnLogin(s As Session, m As Message)
        Dim id = CStr(m("username"))
        Dim account = Store.FindAccount(id)
        If account Is Nothing Then
            Alert(s, $"There is no account {id}.")
        ElseIf account.Password <> CStr(m("password")) Then
            Alert(s, "Wrong password.")
        Else
            account.Language = CInt(m("language"))
            account.Region = CStr(m("region"))
            Store.SaveAccounts()
            s.Account = account
            SendCharList(s)
        End If
    End Sub

    Private Sub OnLoginBack(s As Session)
        s.Account = Nothing
        Send(s, 120)                                  ' SLoginBackOK
    End Sub

    Private Sub OnChangePassword(s As Session, m As Message)
        Dim account = Store.FindAccount(CStr(m("username")))
        If account Is Nothing OrElse account.Password <> CStr(m("password")) Then
            AccountAnswer(s, UIEnum.REGISTER, "Wrong account or password; the password is unchanged.")
            Return
        End If
        account.Password = CStr(m("newPassword"))
        Store.SaveAccounts()
        AccountAnswer(s, UIEnum.REGISTER, $"The password of {account.Name} is changed.")
    End Sub

    ''' <summary>Sets a new password. Nothing is mailed: the console shows what the mail would carry.</summary>
    Private Sub OnResetPassword(s As Session, m As Message)
        Dim email = CStr(m("email"))
        Dim account = Store.FindByEmail(email)
        If account Is Nothing Then
            AccountAnswer(s, UIEnum.RESETPASSWORD, $"No account uses {email}.")
            Return
        End If
        account.Password = Guid.NewGuid().ToString("N").Substring(0, 8)
        Store.SaveAccounts()
        Console.WriteLine("  mail to {0}: the new password of {1} is {2}", email, account.Name, account.Password)
        AccountAnswer(s, UIEnum.RESETPASSWORD, $"A new password for {account.Name} was sent to {email}.")
    End Sub

    Private Sub OnGetUsername(s As Session, m As Message)
        Dim email = CStr(m("email"))
        Dim account = Store.FindByEmail(email)
        AccountAnswer(s, UIEnum.GETUSERNAME, If(account Is Nothing, $"No account uses {email}.", $"The account of {email} is {account.Name}."))
    End Sub

#End Region

#Region "Characters"

    ''' <summary>SCharData: the three slots of the account.</summary>
    Private Sub SendCharList(s As Session)
        Send(s, 61, Sub(b)
                        For Each c In s.Account.Characters
                            If c Is Nothing Then
                                b.WriteByte(0)
                                Continue For
                            End If
                            b.WriteByte(1)
                            b.WriteString(c.Name)
                            b.WriteUShort(c.Level)
                            b.WriteByte(c.ClassNum)
                            b.WriteByte(c.Sex)
                            b.WriteUShort(c.Sprite)
                            b.WriteUShort(c.Hair)
                            b.WriteString(c.HairTint)
                            For i = 0 To 15
                                b.WriteUShort(At(c.Equipment, i))
                            Next
                            For i = 0 To 11
                                b.WriteUShort(At(c.CashEquipment, i))
                                b.WriteBoolean(False)  ' not hidden
                            Next
                            b.WriteBoolean(False)      ' hair shown
                        Next
                    End Sub)
    End Sub

    ''' <summary>Remembers the slot and sends the class list (SClassesData) the creation screen reads.</summary>
    Private Sub OnNewChar(s As Session, m As Message)
        If s.Account Is Nothing Then Return
        s.NewCharSlot = CInt(m("slot"))
        SendClasses(s)
    End Sub

    ''' <summary>SClassesData: the classes (also what the editors' class lists show).</summary>
    Private Sub SendClasses(s As Session)
        Dim classes = Store.LoadClasses()
        Send(s, 3, Sub(b)
                       b.WriteByte(classes.Count)
                       For Each c In classes
                           b.WriteString(c.Name)
                           For i = 0 To 5
                               b.WriteByte(At(c.Stat, i))
                           Next
                           For i = 0 To 2
                               b.WriteLong(At(c.Vital, i))
                           Next
                           For Each list In {c.Sprite, c.Hair}
                               b.WriteByte(list.Count)
                               For Each p In list
                                   b.WriteString(p.Name)
                                   b.WriteInteger(p.Male)
                                   b.WriteInteger(p.Female)
                                   b.WriteInteger(p.MFace)
                                   b.WriteInteger(p.FFace)
                                   b.WriteBoolean(p.Premium)
                               Next
                           Next
                           b.WriteByte(c.HairTint.Count)
                           For Each t In c.HairTint
                               b.WriteString(t.Name)
                               b.WriteString(t.Color)
                               b.WriteBoolean(t.Premium)
                           Next
                       Next
                   End Sub)
    End Sub

    ''' <summary>
    ''' The sprite and tint numbers count the class's non-premium entries from 1, as the creation
    ''' screen lists them (LoadCharClass). The hair number is the entry in the class's whole hair list;
    ''' the client sends 0 when it did not find one, and then the first listed hair is taken.
    ''' </summary>
    Private Sub OnAddChar(s As Session, m As Message)
        If s.Account Is Nothing Then Return
        Dim slots = s.Account.Characters
        Dim slot = s.NewCharSlot
        If slot < 1 OrElse slot > 3 OrElse slots(slot - 1) IsNot Nothing Then slot = Array.IndexOf(slots, Nothing) + 1
        Dim name = CStr(m("name")).Trim()
        Dim classes = Store.LoadClasses()
        Dim classNum = CInt(m("class"))
        If slot = 0 Then
            Alert(s, "All three character slots are in use.")
        ElseIf name = "" OrElse Store.FindCharacter(name) IsNot Nothing Then
            Alert(s, $"The name {name} is taken.")
        ElseIf classNum < 1 OrElse classNum > classes.Count Then
            Alert(s, $"There is no class {classNum}.")
        Else
            Dim cls = classes(classNum - 1)
            Dim sex = CInt(m("sex"))
            Dim listed = Function(p As ClassSprite) Not p.Premium AndAlso p.Name <> ""
            Dim sprite = Pick(cls.Sprite.Where(listed).ToList(), CInt(m("sprite")))
            Dim hairNum = CInt(m("hair"))
            Dim hair = If(hairNum >= 1 AndAlso hairNum <= cls.Hair.Count, cls.Hair(hairNum - 1), cls.Hair.FirstOrDefault(listed))
            Dim tint = Pick(cls.HairTint.Where(Function(t) Not t.Premium AndAlso t.Name <> "").ToList(), CInt(m("hairTint")))
            Dim start = Store.LoadGameData().Start
            slots(slot - 1) = New Character With {
                .Name = name, .ClassNum = classNum, .Sex = sex,
                .Sprite = If(sprite Is Nothing, 0, If(sex = 0, sprite.Male, sprite.Female)),
                .Hair = If(hair Is Nothing, 0, If(sex = 0, hair.Male, hair.Female)),
                .HairTint = If(tint Is Nothing, "", tint.Color),
                .Stats = Enumerable.Range(0, 6).Select(Function(i) At(cls.Stat, i)).ToArray(),
                .MaxVitals = Enumerable.Range(0, 3).Select(Function(i) At(cls.Vital, i)).ToArray(),
                .Vitals = Enumerable.Range(0, 3).Select(Function(i) At(cls.Vital, i)).ToArray(),
                .Map = start.Map, .X = start.X, .Y = start.Y, .Dir = start.Dir}
            Store.SaveAccounts()
            SendCharList(s)
            Send(s, 123)                              ' SCharacterConfirm
            Alert(s, $"{name} is created.")          ' also ends the creation screen's wait
        End If
    End Sub

    ''' <summary>The n-th entry (from 1) of the list, or the first when n is out of range.</summary>
    Private Shared Function Pick(Of T As Class)(list As List(Of T), n As Integer) As T
        If n >= 1 AndAlso n <= list.Count Then Return list(n - 1)
        Return list.FirstOrDefault()
    End Function

    Private Sub OnDelChar(s As Session, m As Message)
        If s.Account Is Nothing Then Return
        Dim slot = CInt(m("slot"))
        If slot < 1 OrElse slot > 3 OrElse s.Account.Characters(slot - 1) Is Nothing Then
            Alert(s, $"Slot {slot} has no character.")
            Return
        End If
        s.Account.Characters(slot - 1) = Nothing
        Store.SaveAccounts()
        SendCharList(s)
    End Sub

#End Region

#Region "Joining the game"

    ''' <summary>
    ''' Login OK, game data, high index, the map check (the client answers it with CNeedMap), then
    ''' the player's data, vitals, stats and experience.
    ''' </summary>
    Private Sub OnUseChar(s As Session, m As Message)
        If s.Account Is Nothing OrElse m("slot") Is Nothing OrElse s.Index > 0 Then Return
        Dim slot = CInt(m("slot"))
        If slot < 1 OrElse slot > 3 OrElse s.Account.Characters(slot - 1) Is Nothing Then
            Alert(s, $"Slot {slot} has no character.")
            Return
        End If
        Dim c = s.Account.Characters(slot - 1)
        If Sessions.Any(Function(o) o.Character Is c) Then
            Alert(s, $"{c.Name} is already in the game.")
            Return
        End If
        Dim map = Store.LoadMap(c.Map)
        If map Is Nothing Then
            Alert(s, $"The store has no map {c.Map}.")
            Return
        End If
        Dim index = Enumerable.Range(1, MaxPlayers).FirstOrDefault(Function(i) Not Sessions.Any(Function(o) o.Index = i))
        If index = 0 Then
            Alert(s, "The server is full.")
            Return
        End If
        s.Slot = slot
        s.Index = index
        Dim data = Store.LoadGameData()

        Send(s, 2, Sub(b)                             ' SLoginOk
                       b.WriteUShort(index)
                       b.WriteByte(c.ClassNum)
                   End Sub)
        SendGameData(s, data)
        SendJoinRecords(s)
        Send(s, 59, Sub(b) b.WriteUShort(Sessions.Max(Function(o) o.Index)))   ' SHighIndex
        ' The map check comes before the player's data: the client takes the player's map at that
        ' moment for the map it leaves, and reads its saved copy of the map only when that differs.
        SendCheckForMap(s, c.Map, map)
        SendPlayerData(s, c)
        SendVitals(s)
        SendStats(s)
        Send(s, 40, Sub(b)                            ' SPlayerEXP (no star fields below the client's MAX_LEVELS)
                        b.WriteUShort(c.Level)
                        b.WriteULong(c.Exp)
                        b.WriteULong(c.Level * data.ExpPerLevel)
                    End Sub)
        SendPlayerGameData(s, c, data, map)
    End Sub

    ''' <summary>SCheckForMap: the map the player goes to, its revision and tile sets.</summary>
    Private Sub SendCheckForMap(s As Session, mapNum As Integer, map As MapInfo)
        Send(s, 19, Sub(b)
                        b.WriteUShort(CUShort(mapNum))
                        b.WriteUShort(CUShort(map.Revision))
                        b.WriteUShort(CUShort(map.TileA))
                        b.WriteUShort(CUShort(map.TileB))
                    End Sub)
    End Sub

    ''' <summary>PlayerVitals: the player's own HP and MP.</summary>
    Private Sub SendVitals(s As Session)
        Dim c = s.Character
        Send(s, 7, Sub(b)
                       b.WriteUShort(s.Index)
                       For i = 0 To 1                 ' HP, MP
                           b.WriteLong(At(c.MaxVitals, i))
                           b.WriteLong(At(c.Vitals, i))
                       Next
                       b.WriteUShort(0)               ' magic shield HP
                       b.WriteUShort(0)               ' hub (mole) sprite
                       If c.ClassNum = 3 Then         ' the mage's element: none
                           b.WriteByte(0)
                           b.WriteByte(0)
                       End If
                   End Sub)
    End Sub

    ''' <summary>
    ''' SPlayerData (readNewInfo False, so the position applies): the player's own, or that of the
    ''' player <paramref name="about"/> whose character c is.
    ''' </summary>
    Private Sub SendPlayerData(s As Session, c As Character, Optional about As Session = Nothing)
        If about Is Nothing Then about = s
        Send(s, 11, Sub(b)
                        b.WriteUShort(about.Index)
                        b.WriteBoolean(False)
                        b.WriteString(c.Name)
                        b.WriteUShort(c.Level)
                        b.WriteUShort(0)              ' mastery level
                        b.WriteByte(c.Sex)
                        b.WriteByte(0)                ' type
                        b.WriteUShort(c.StatPoints)
                        b.WriteUShort(c.Sprite)
                        b.WriteUShort(0)              ' polymorph
                        b.WriteUShort(c.Map)
                        b.WriteUShort(c.X)
                        b.WriteUShort(c.Y)
                        b.WriteByte(c.Dir)
                        b.WriteByte(c.Access)
                        b.WriteUShort(0)              ' achievement points
                        b.WriteUShort(c.Hair)
                        b.WriteString(c.HairTint)
                        For i = 0 To 15               ' equipment: id, value, enhancement count
                            b.WriteUShort(At(c.Equipment, i))
                            b.WriteUShort(0)
                            b.WriteByte(0)
                        Next
                        For i = 0 To 11
                            b.WriteUShort(At(c.CashEquipment, i))
                        Next
                        For i = 0 To 2                ' HP, MP, SP
                            b.WriteLong(At(c.MaxVitals, i))
                            b.WriteLong(At(c.Vitals, i))
                        Next
                        For i = 0 To 5
                            b.WriteUShort(At(c.Stats, i))
                        Next
                        b.WriteByte(c.ClassNum)
                        b.WriteByte(about.Account.Language)
                        b.WriteBoolean(False)         ' dead
                        b.WriteUShort(0)              ' card
                        b.WriteUShort(LoadSkills().Crafts.Count)   ' crafting recipes, as SPlayerCrafting counts them
                        b.WriteUShort(c.Quests.Count)                ' quests, as SPlayerQuest counts them
                        b.WriteByte(0)                ' combo
                        b.WriteBoolean(False)         ' magic shield on
                        b.WriteUShort(0)              ' magic shield HP
                        b.WriteUShort(0)              ' honor
                        b.WriteString(c.HonorDate)
                        b.WriteUShort(0)              ' mount
                        b.WriteByte(0)                ' damage skin
                        b.WriteUShort(0)              ' projectile skin
                        b.WriteUShort(0)              ' mole sprite
                        b.WriteUShort(0)              ' pin
                        b.WriteString("")             ' store title
                        b.WriteInteger(0)             ' hidden seconds
                        b.WriteBoolean(False)         ' invisible
                    End Sub)
    End Sub

    ''' <summary>
    ''' SPlayerGameData: the player's key bindings, and the rest of what the player owns. The store
    ''' keeps no coins, hotbar, spells, quests, crafts, cards, emoji, awards, pins, professions,
    ''' inventory or player store, so those go out empty.
    ''' </summary>
    Private Sub SendPlayerGameData(s As Session, c As Character, data As GameData, map As MapInfo)
        Dim keys = If(c.Hotkeys, data.Hotkeys)
        Send(s, 91, Sub(b)
                        b.WriteInteger(0)             ' coins
                        For i = 0 To 63
                            b.WriteInteger(At(keys, i))
                        Next
                        For i = 0 To 63               ' hotbar: no slot type
                            b.WriteByte(0)
                        Next
                        For i = 1 To 42               ' spells: id, cooldown, learned
                            b.WriteUShort(0)
                            b.WriteUInteger(0)
                            b.WriteBoolean(False)
                        Next
                        For i = 1 To 100              ' player variables
                            b.WriteByte(0)
                        Next
                        b.WriteULong(c.Exp)
                        b.WriteLong(c.Level * data.ExpPerLevel)
                        b.WriteUShort(0)              ' quests
                        b.WriteUShort(c.Level)        ' the available quests: level, class, region
                        b.WriteByte(c.ClassNum)
                        b.WriteUShort(map.Region)
                        b.WriteUShort(0)              ' crafts
                        b.WriteUShort(0)              ' cards
                        b.WriteUShort(0)              ' emoji: the last index, then emoji 0 ..
                        b.WriteShort(0)
                        For i = 1 To 255              ' awards: none
                            b.WriteUShort(0)
                        Next
                        b.WriteLong(SkullsOf(c)(0))   ' skulls: gold (item 1), bronze (GameServer.Economy.vb)
                        b.WriteLong(SkullsOf(c)(1))
                        b.WriteUShort(0)              ' pins: the last index, then pin 0 ..
                        b.WriteBoolean(False)
                        For i = 0 To 5                ' professions: level, exp, points, times, 10 upgrades
                            b.WriteByte(1)
                            b.WriteUInteger(0)
                            b.WriteUShort(0)
                            b.WriteULong(0)
                            For u = 0 To 9
                                b.WriteUShort(0)
                            Next
                        Next
                        b.WriteString("")             ' daily check: date, count
                        b.WriteByte(0)
                        b.WriteUShort(0)              ' inventory
                        b.WriteUShort(0)              ' cash inventory
                        b.WriteUShort(0)              ' stars
                        b.WriteByte(0)
                        For i = 0 To 4                ' player store: no item, price
                            b.WriteUShort(0)
                            b.WriteUInteger(0)
                        Next
                        b.WriteUShort(MoleOf(c))      ' mole HP (GameServer.World.vb), mole sprite
                        b.WriteUShort(0)
                        For i = 0 To 5                ' player keys
                            b.WriteUShort(0)
                        Next
                    End Sub)
    End Sub

    ''' <summary>Keeps the key bindings the player saved, for the next time they join.</summary>
    Private Sub OnHotkeys(s As Session, m As Message)
        Dim c = s.Character
        If c Is Nothing Then Return
        c.Hotkeys = CType(m("keys"), List(Of Object)).Select(Function(k) CInt(k)).ToArray()
        Store.SaveAccounts()
    End Sub

    ''' <summary>
    ''' SGameData: after the number, a GZip block. The store holds no records, so each record list
    ''' is empty. The rest comes from gamedata.json.
    ''' </summary>
    Private Sub SendGameData(s As Session, data As GameData)
        Dim block As Byte()
        Using b As New ByteBuffer
            b.WriteBoolean(data.Demo)
            WriteGameDataRecords(b)                   ' puzzles .. quests, conditions: the editors' records (GameServer.Admin.vb)
            WriteEmoticons(b)                         ' emoticons: world.json (GameServer.World.vb)
            Dim pins = Math.Max(data.Pins.Count - 1, 0)
            b.WriteUShort(pins)                       ' the last pin index: pins 0 .. that follow
            For i = 0 To pins
                Dim pin = If(i < data.Pins.Count, data.Pins(i), New PinInfo)
                b.WriteUShort(pin.Item)
                b.WriteString(pin.Desc)
            Next
            For i = 0 To 5                            ' ProfessionData
                Dim p = If(i < data.Professions.Count, data.Professions(i), New ProfessionInfo)
                b.WriteUShort(p.Icon)
                For x = 0 To 9
                    Dim u = If(x < p.Upgrades.Count, p.Upgrades(x), New ProfessionUpgradeInfo)
                    For n = 0 To 2
                        b.WriteString(At(u.Name, n))
                        b.WriteString(At(u.Desc, n))
                        b.WriteString(At(u.Bonus, n))
                        b.WriteByte(u.MaxLevel)
                        b.WriteUShort(u.Icon)
                    Next
                Next
            Next
            With data.Newspaper                       ' NewspaperData
                b.WriteString(.Message)
                b.WriteString(.Url)
                b.WriteString(.Cover)
                b.WriteString(.EventUrl)
                b.WriteString(.Title)
                b.WriteByte(Date.Today.Day)           ' the server's day and month
                b.WriteByte(Date.Today.Month)
                b.WriteString(.PollName)
                For i = 0 To 3
                    b.WriteString(At(.Poll, i))
                Next
            End With
            b.WriteUShort(data.EventItem)
            For i = 0 To 1
                b.WriteDate(At(data.WorldBoss, i))
            Next
            For Each name In [Enum].GetNames(GetType(MyServerMod))
                Dim mode As ServerModInfo = Nothing
                If Not data.ServerMods.TryGetValue(name, mode) Then mode = New ServerModInfo
                WriteDouble(b, mode.Value)
                b.WriteInteger(mode.Minutes)
            Next
            b.WriteInteger(data.GlobalVar)
            b.WriteDate(data.DailyCheck)
            b.WriteBoolean(False)                     ' no world bless
            WriteDouble(b, data.Speed.Normal)
            WriteDouble(b, data.Speed.Buff)
            WriteDouble(b, data.Speed.Mount)
            b.WriteByte(data.SelectMode)
            b.WriteByte(data.Selected)
            block = b.ToArray()
        End Using
        Using packed As New MemoryStream
            Using zip As New GZipStream(packed, CompressionMode.Compress)
                zip.Write(block, 0, block.Length)
            End Using
            Dim bytes = packed.ToArray()
            Send(s, 58, Sub(b) b.WriteBytes(bytes))
        End Using
    End Sub

    ''' <summary>SMapData (the map only when the client asks for it, then the empty map cache), and SJoinGame or, after a warp, the player's data.</summary>
    Private Sub OnNeedMap(s As Session, m As Message)
        Dim c = s.Character
        If c Is Nothing Then Return
        Dim map = Store.LoadMap(c.Map)
        If map Is Nothing Then Return
        Dim use = CBool(m("needMap"))
        Send(s, 20, Sub(b)
                        b.WriteBoolean(use)
                        If use Then
                            b.WriteInteger(c.Map)
                            WriteMap(b, map)
                        End If
                        WriteMapCache(b, c.Map)       ' NPCs, items, resources (GameServer.World.vb)
                    End Sub)
        ' After a warp: the new place only now, as the client draws the old map at the player's
        ' place until its fade ends and it loads the new one.
        If s.InGame Then SendPlayerData(s, c)
        If Not s.InGame Then
            s.InGame = True
            Send(s, 4, Sub(b) b.WriteUShort(Store.LoadGameData().GameMenu))   ' SJoinGame
            Send(s, 146, Sub(b)                       ' PlayerConnected: how many are in the game, without their names
                             b.WriteInteger(Sessions.Where(Function(x) x.InGame).Count())
                             b.WriteBoolean(False)
                         End Sub)
        End If
        ShowPlayers(s)
    End Sub

    ''' <summary>
    ''' The players on the player's map and the player see each other (SPlayerData both ways, and
    ''' the highest index in use); those on other maps and the player let each other go (SPlayerList Quit).
    ''' </summary>
    Private Sub ShowPlayers(s As Session)
        Dim high = Sessions.Max(Function(o) o.Index)
        For Each o In Sessions.Where(Function(x) x IsNot s AndAlso x.InGame AndAlso x.Character IsNot Nothing).ToList()
            If o.Character.Map = s.Character.Map Then
                Send(o, 59, Sub(b) b.WriteUShort(high))  ' SHighIndex
                SendPlayerData(o, s.Character, s)
                SendPlayerData(s, o.Character, o)
            Else
                SendQuit(o, s.Index)
                SendQuit(s, o.Index)
            End If
        Next
    End Sub

    Private Sub SendQuit(s As Session, index As Integer)
        Send(s, ServerPackets.SPlayerList, Sub(b)
                                               b.WriteUShort(index)
                                               b.WriteByte(2)             ' the client's PacketList.Quit
                                           End Sub)
    End Sub

    ''' <summary>The map block as the client's MapData reads it (no puzzle area).</summary>
    Private Shared Sub WriteMap(b As ByteBuffer, map As MapInfo)
        With map
            b.WriteString(.Name)
            b.WriteString(.ESName)
            b.WriteInteger(.Revision)
            b.WriteInteger(.Moral)
            b.WriteByte(.MaxX)
            b.WriteByte(.MaxY)
            For Each v In { .Region, .Image, .Up, .Down, .Left, .Right, .BootMap, .BootX, .BootY, .Fog}
                b.WriteInteger(v)
            Next
            b.WriteByte(.FogOpacity)
            For Each v In { .FogSpeed, .TileA, .TileB, .DayNight, .Parallax}
                b.WriteInteger(v)
            Next
            b.WriteByte(.ParallaxType)
            b.WriteString(.Ambience)
            b.WriteInteger(.NightAlpha)
            b.WriteInteger(.InstanceMax)
            b.WriteInteger(.MapCondition)
            b.WriteVector2(New Vector2(0, 0))         ' puzzle area
            b.WriteVector2(New Vector2(0, 0))
            b.WriteVector2(New Vector2(At(.Drill, 0), At(.Drill, 1)))
            b.WriteVector2(New Vector2(At(.Drill, 2), At(.Drill, 3)))
            b.WriteVector2(New Vector2(At(.TileOffset, 0), At(.TileOffset, 1)))
            For x = 0 To .MaxX
                For y = 0 To .MaxY
                    Dim t = .TileAt(x, y)
                    b.WriteVector2(New Vector2(t.Type, t.DirBlock))
                    b.WriteInteger(t.Topo)
                    If DataTiles.Contains(t.Type) Then
                        b.WriteInteger(t.Data1)
                        b.WriteInteger(t.Data2)
                        b.WriteInteger(t.Data3)
                        b.WriteString(t.Data4)
                    End If
                    If DataTopos.Contains(t.Topo) Then b.WriteInteger(t.DataTopo1)
                Next
            Next
            For i = 0 To 49
                b.WriteInteger(At(.Npc, i))
            Next
            b.WriteString(.BackgroundColor)
            b.WriteBoolean(.PlayerStore)
        End With
    End Sub

    Private Sub OnLogOut(s As Session)
        Leave(s)
        Send(s, 125)                                  ' SLogOutOK
    End Sub

    ''' <summary>Keeps the character as it is and frees the player index.</summary>
    Private Sub Leave(s As Session)
        If s.Index = 0 Then Return
        EconomyLeave(s)
        Listed.Remove(s)                              ' the friend list goes again at the next entry (GameServer.Social.vb)
        s.InGame = False
        TellFriends(s)                                ' its friends in the game now read it Offline
        For Each o In Sessions.Where(Function(x) x IsNot s AndAlso x.InGame).ToList()
            SendQuit(o, s.Index)
        Next
        Store.SaveAccounts()
        s.Index = 0
        s.Slot = 0
    End Sub

#End Region

#Region "In game"

    ''' <summary>
    ''' The position sent is the tile before the step. A step onto a blocked tile or off the map is
    ''' refused with SPlayerXY (the kept position). Otherwise the new position is kept and sent
    ''' with SPlayerMove to the other players on the map (the client moves its own player itself).
    ''' </summary>
    Private Sub OnMove(s As Session, m As Message)
        Dim c = s.Character
        If c Is Nothing OrElse Not s.InGame Then Return
        Dim dir = CInt(m("dir"))
        Dim pos = CType(m("pos"), Vector2)
        Dim x = pos.x + If(dir = 2, -1, If(dir = 3, 1, 0))
        Dim y = pos.y + If(dir = 0, -1, If(dir = 1, 1, 0))
        Dim map = Store.LoadMap(c.Map)
        c.Dir = dir
        If WorldStep(s, c, map, dir, x, y) Then Return  ' a warp tile or over the edge to the next map (GameServer.World.vb)
        If map Is Nothing OrElse x < 0 OrElse y < 0 OrElse x > map.MaxX OrElse y > map.MaxY OrElse map.TileAt(x, y).Type = TileBlocked Then
            Send(s, 16, Sub(b)                        ' SPlayerXY
                            b.WriteByte(c.X)
                            b.WriteByte(c.Y)
                            b.WriteByte(c.Dir)
                        End Sub)
            Return
        End If
        c.X = x
        c.Y = y
        For Each o In OnMap(c.Map).Where(Function(p) p IsNot s)
            Send(o, 12, Sub(b)                        ' SPlayerMove
                        b.WriteUShort(s.Index)
                        b.WriteByte(c.X)
                        b.WriteByte(c.Y)
                        b.WriteByte(c.Dir)
                            b.WriteUShort(0)          ' no puzzle
                        End Sub)
        Next
    End Sub

    Private Sub OnDir(s As Session, m As Message)
        Dim c = s.Character
        If c Is Nothing OrElse Not s.InGame Then Return
        c.Dir = CInt(m("dir"))
        For Each o In OnMap(c.Map)
            Send(o, 14, Sub(b)                        ' SPlayerDir
                            b.WriteUShort(s.Index)
                            b.WriteByte(c.Dir)
                        End Sub)
        Next
    End Sub

    ''' <summary>SSayMsg to everyone in the game (the map channel: on the same map), the text as codes.</summary>
    Private Sub OnSay(s As Session, m As Message)
        Dim c = s.Character
        If c Is Nothing OrElse Not s.InGame Then Return
        Dim channel = CInt(m("channel"))
        Dim header = $"[{[Enum].GetName(GetType(ChatMod), channel)}]{c.Name}: "
        For Each o In Sessions.Where(Function(x) x.InGame AndAlso (channel <> ChatMod.Map OrElse x.Character.Map = c.Map)).ToList()
            SendSay(o, s.Index, header, CStr(m("text")), channel, False)
        Next
    End Sub

    ''' <summary>The whisper goes to the named player and back to the sender, or SGlobalMsg says they are not on.</summary>
    Private Sub OnWhisper(s As Session, m As Message)
        Dim c = s.Character
        If c Is Nothing OrElse Not s.InGame Then Return
        Dim name = CStr(m("name")).Trim()
        Dim target = Sessions.FirstOrDefault(Function(x) x.InGame AndAlso String.Equals(x.Character.Name, name, StringComparison.OrdinalIgnoreCase))
        If target Is Nothing Then
            Tell(s, $"{name} is not in the game.")
            Return
        End If
        SendSay(target, 0, $"@ {c.Name}: ", CStr(m("text")), ChatMod.Whisper, False)
        SendSay(s, 0, $"@ {target.Character.Name}: ", CStr(m("text")), ChatMod.Whisper, True)
    End Sub

    Private Sub SendSay(s As Session, speaker As Integer, header As String, text As String, channel As Integer, whispered As Boolean)
        Send(s, 47, Sub(b)                            ' SSayMsg
                        b.WriteUShort(speaker)        ' bubble over this player (0 = none)
                        b.WriteString(header)
                        b.WriteString(Conv_Uni(text))
                        b.WriteString(White)
                        b.WriteBoolean(True)          ' the text is codes
                        b.WriteByte(channel)
                        b.WriteBoolean(whispered)
                    End Sub)
    End Sub

#End Region

End Class

Module Program

    ''' <summary>GameServer [port] [folder]: the port defaults to 7000, the client's (its connection.json); the folder to data next to the exe.</summary>
    Sub Main(args As String())
        Dim port = 7000
        Dim folder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")
        For Each arg In args
            Dim number As Integer
            If Integer.TryParse(arg, number) Then port = number Else folder = arg
        Next
        Dim server As New GameServer(folder)
        Console.WriteLine("GameServer on 127.0.0.1:{0}, store {1}", server.Start(port), server.Store.Folder)
        Thread.Sleep(Timeout.Infinite)
    End Sub

End Module
