Imports System.IO
Imports Xunit
Imports ORPGClient

''' <summary>
''' The world and chat jobs through the client's own code: the server's messages go through its
''' dispatch (HandleData), the keys through its key handler, and what the client sends is read back
''' at this end of its connection.
''' </summary>
Public Class WorldTests
    Implements IClassFixture(Of ServerEnd)

    Private ReadOnly server As ServerEnd

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this constructor runs before every test. The
    ''' client's state lives in shared globals that outlive a test, and each reset here keeps one
    ''' test's leftovers out of the next.
    ''' </summary>
    Public Sub New(server As ServerEnd)
        Me.server = server
        InitRedim()
        InitMessages()
        MyIndex = 1
        InGame = True
        MenuGUIs = 11
        OnChat = False
        MoveChat = 0
        ClearMap()
        ' The map is 20 by 15 tiles, 0 to 19 and 0 to 14. The edge test needs x = 19 to be the
        ' last column.
        Map.MaxX = 19
        Map.MaxY = 14
        ReDim Map.Tile(Map.MaxX, Map.MaxY)
        ClearPlayer(1)
        SetHotbarKeys(True)
        Player(1).SetName("Strider")
        SelectedChar = 1
        ' The direction flags, the moving flag and the walk timer are cleared so that a step held
        ' over from an earlier test cannot block or start a move.
        DirUp = False : DirDown = False : DirLeft = False
        Player(1).Moving = False
        Player(1).timer.walking = 0
        ' The player stands on tile (5,5). Later tests place things next to it: an NPC at (6,5),
        ' an item at (5,5), and the tile (5,4) above it.
        SetPlayerX(1, 5)
        SetPlayerY(1, 5)
        server.Skip()
    End Sub

    <Fact>
    Public Sub WarpInTheGameLoadsTheNewMapOnceTheFadeEnds()
        ' These flags are set before SCheckForMap so that its handling finds the player data and
        ' map data already in place.
        ReceivePlayerData = True
        MapDatas = True
        loadingTextures = 4
        Player(1).SetMap(1)
        ' The message names map 2. MapChanging.Active shows the switch is only queued and waits
        ' for the fade.
        Receive(ServerPackets.SCheckForMap, 2US, 1US, 0US, 0US)
        Assert.True(MapChanging.Active)

        ' Tex_UI gets 256 entries so Render_Effects has a texture array to index. MontoAtenuar at
        ' 255 is the full fade, the point where the queued map change is carried out.
        ReDim Tex_UI(255)
        MontoAtenuar = 255                    ' the fade has reached black
        Render_Effects()

        ' The new map was taken up (LoadMapData, which then asks the server for it).
        Assert.False(MapChanging.Active)
        Assert.Equal(2, Map.ID)
    End Sub

    <Fact>
    Public Sub StepOverTheEdgeOfAMapWithANeighbourIsSentAndWaitsForTheMap()
        ' Map.Right = 2 gives this map a neighbour on the right. The player is on the last column
        ' and faces right, so the next step leaves the map.
        Map.Right = 2
        SetPlayerX(1, 19)
        Player(1).SetDir(DIR_RIGHT)
        DirRight = True
        ' CanMove refuses the local step. Instead it sends CPlayerMove with the direction and
        ' True, and sets WaitForMap until the neighbour map arrives.
        Assert.False(CanMove())
        DirRight = False
        Dim move = server.Expect(ClientPackets.CPlayerMove)
        Assert.Equal(DIR_RIGHT, CInt(move.ReadByte()))
        Assert.True(move.ReadBoolean())
        Assert.True(WaitForMap)
        ' WaitForMap is shared, so it is cleared here; otherwise the next test's moves would still
        ' be waiting.
        WaitForMap = False
    End Sub

    <Fact>
    Public Sub TurnKeyTurnsClockwiseAndSendsTheFacing()
        Player(1).SetDir(DIR_UP)
        HandleKeyDown(PlayerHotkeys(HotbarKeys.Rotate).KeyCode)
        ' Pressed is cleared after the key so a later press of the Rotate key is not taken as the
        ' same key held down. Starting from up, one turn gives right.
        PlayerHotkeys(HotbarKeys.Rotate).Pressed = False
        Assert.Equal(CByte(DIR_RIGHT), server.Expect(ClientPackets.CPlayerDir).ReadByte())
    End Sub

    <Fact>
    Public Sub ServerCommandIsSentAndItsAnswerIsShown()
        ' Chat input is sent through UnicodeText. A line starting with "/" that the client does
        ' not answer itself goes out as PlayerCommand with the text unchanged, slash included.
        UnicodeText = "/random"
        HandlePressEnter()
        Dim command = server.Expect(ClientPackets.PlayerCommand)
        Assert.Equal("/random", command.ReadString())

        ' SGlobalMsg carries a byte, a short, the text and a colour string. The assertion checks
        ' only that the text reached the Chat list.
        Receive(ServerPackets.SGlobalMsg, CByte(0), CShort(-1), "Strider rolls 7 (1-100).", "255;255;255;255;")
        Assert.Contains(Chat, Function(c) c.Text = "Strider rolls 7 (1-100).")
    End Sub

    <Fact>
    Public Sub LocalCommandAnswersInTheChatAndAnUnknownOneIsRefused()
        ' GameVersion 2 comes back as "Version 2.0". The command is answered in the chat and never
        ' goes to the server.
        GameVersion = 2
        UnicodeText = "/version"
        HandlePressEnter()
        Assert.Contains(Chat, Function(c) c.Text = "Version 2.0")

        ' Nothing goes to the server for an unknown command: the next message sent is the ping.
        UnicodeText = "/nosuchcommand"
        HandlePressEnter()
        SendPing()
        server.Expect(ClientPackets.CCheckPing, ClientPackets.PlayerCommand)
    End Sub

    <Fact>
    Public Sub WhisperSendsTheNameAndTheText()
        ' A leading "!" makes the line a whisper. The name runs up to the first space, so "Bob" is
        ' sent, and the chat mode changes to Whisper.
        UnicodeText = "!Bob hi there"
        HandlePressEnter()
        Dim whisper = server.Expect(ClientPackets.CWhisper)
        Assert.Equal("Bob", whisper.ReadString())
        Assert.Equal(ChatMod.Whisper, CType(MoveChat, ChatMod))
    End Sub

    <Fact>
    Public Sub PickUpKeyAsksForTheItemUnderThePlayerAndTheServerClearsIt()
        ' The pick-up timer and any pending pick-up are cleared so the key is not held back. Map
        ' item slot 1 holds item 6, three of them, on the player's own tile (5,5).
        Player(1).MapGetTimer = 0
        Player(1).Temp.PickUp.Item.num = 0
        MapItems_HighIndex = 1
        MapItem(1).Item.num = 6
        MapItem(1).Item.value = 3
        MapItem(1).pos = New Vector2(5, 5)
        PlayerHotkeys(HotbarKeys.ControlGet).Pressed = False
        HandleKeyDown(PlayerHotkeys(HotbarKeys.ControlGet).KeyCode)
        server.Expect(ClientPackets.CMapGetItem)

        PlayerHotkeys(HotbarKeys.ControlGet).Pressed = False

        ' SSpawnItem with item number 0 is the short form, with no value or position. It empties
        ' map item slot 1; compare the full form in the drop test.
        Receive(ServerPackets.SSpawnItem, CByte(1), CByte(1), 0US)
        Assert.Equal(0, CInt(MapItem(1).Item.num))
    End Sub

    <Fact>
    Public Sub NpcQuestionIsAnsweredWithTheChosenButton()
        ' A yes/no question gives two answers, so Choice.Max is 2. ChoiceKeySelect = 1 chooses the
        ' answer the reply carries back as 1.
        Receive(ServerPackets.SSendChoice, False, CByte(ChoiceEnum.DIALOG_YESNO_MSG), False, 0US, 0US, 0US, "Will you help?")
        Assert.Equal(2, CInt(Choice.Max))
        ChoiceKeySelect = 1
        Dim kept = Tex_UI
        ReDim Tex_UI(233)
        ' The choice drawing runs on its own task with a 5 s limit. If the frame never ends, the
        ' test fails instead of hanging the whole run.
        Dim frame = Task.Run(Sub() DrawUI_Choices(0, 0, Nothing))
        Assert.True(frame.Wait(5000))           ' the chosen answer's highlight, with no map animation loaded, ends the frame
        ' Tex_UI is put back because it is shared with every other test.
        Tex_UI = kept
        ' The ControlGet action confirms the chosen answer. The reply is a flag, the answer index
        ' and the dialogue type.
        modUI_Joystick.KeyAction(HotbarKeys.ControlGet)
        Dim answer = server.Expect(ClientPackets.CSendChoice)
        answer.ReadBoolean()
        Assert.Equal(1, CInt(answer.ReadByte()))
        Assert.Equal(CByte(ChoiceEnum.DIALOG_YESNO_MSG), answer.ReadByte())

        Receive(ServerPackets.SClearChoice)     ' the end of the talk closes the dialogue
        Assert.False(GUIWindow(UIEnum.DIALOG).Visible)
    End Sub

    <Fact>
    Public Sub AttackSendsTheSwingAndTheServerKillsTheNpc()
        ' Item 3 is no tool, and the attack timer is at zero, so CheckAttack swings the weapon.
        ' Map NPC 1 (number 42) stands at (6,5), right next to the player on the side it faces.
        Item(3).Tool = 0
        Player(1).SetClass(2)
        Player(1).equipment.normal(Equipment.Weapon).id = 3
        Player(1).Attacking = 0
        Player(1).timer.attacking = 0
        MapNpc_HighIndex = 1
        MapNpc(1).Num = 42
        MapNpc(1).Pos = New Vector2(6, 5)
        Player(1).SetDir(DIR_RIGHT)
        CheckAttack()
        server.Expect(ClientPackets.CAttack)

        ' SNpcDead names map slot 1, and the handler empties that slot, setting Num to 0.
        Receive(ServerPackets.SNpcDead, CByte(1), 42US, 0US, CByte(6), CByte(5), 0US, "Strider")
        Assert.Equal(0, CInt(MapNpc(1).Num))
    End Sub

    <Fact>
    Public Sub ClickOnAHostileNpcTargetsIt()
        MapNpc_HighIndex = 1
        MapNpc(1).Num = 42
        MapNpc(1).Pos = New Vector2(8, 5)
        ' Behaviour 0 and a fresh 26-entry flag array make NPC 42 count as hostile. With no shop
        ' or bank open, a click on tile (8,5) is taken as a targeting click.
        Npc(42).behaviour = 0
        ReDim Npc(42).bool(25)
        MyTarget = 0
        MyTargetType = 0
        InShop = 0
        InBank = False
        CurX = 8
        CurY = 5
        HandleMouseDown(1)
        Dim search = server.Expect(ClientPackets.CSearch)
        ' CSearch carries the target type 2 and the map slot 1, not the NPC number 42. STarget
        ' then sets MyTarget to that slot.
        Assert.Equal(2, CInt(search.ReadByte()))
        Assert.Equal(1, CInt(search.ReadUShort()))

        Receive(ServerPackets.STarget, 1US, CByte(2))
        Assert.Equal(1, CInt(MyTarget))
    End Sub

    <Fact>
    Public Sub LockTargetKeySearchesTheNearestHostileNpcOnScreen()
        MapNpc_HighIndex = 1
        MapNpc(1).Num = 42
        MapNpc(1).Pos = New Vector2(7, 6)
        Npc(42).behaviour = 0
        ReDim Npc(42).bool(25)
        ' The tile view covers the whole 20 by 15 map, so the NPC at (7,6) is on screen for the
        ' search.
        TileView.right = 19
        TileView.bottom = 14
        MyTarget = 0
        MyTargetType = 0
        PlayerHotkeys(HotbarKeys.LockTarget).Pressed = False
        HandleKeyDown(PlayerHotkeys(HotbarKeys.LockTarget).KeyCode)
        PlayerHotkeys(HotbarKeys.LockTarget).Pressed = False
        Dim search = server.Expect(ClientPackets.CSearch)
        Assert.Equal(2, CInt(search.ReadByte()))
        Assert.Equal(1, CInt(search.ReadUShort()))
    End Sub

    <Fact>
    Public Sub DropFromTheBagIsSentAndLandsUnderThePlayer()
        ' With no bank, shop, trade or amount window open, and a single non-stackable item, the
        ' drop is sent at once.
        InBank = False
        InShop = 0
        InTrade = False
        CurrencyMenu = 0
        Item(3).Stackable = False
        PlayerInv(3).id = 3
        PlayerInv(3).value = 1
        DropInventoryItem(3)
        Dim drop = server.Expect(ClientPackets.CMapDropItem)
        Assert.Equal(3, CInt(drop.ReadUShort()))

        ' This is the full SSpawnItem: item 3, one of it, then an integer, and the tile (5,5) the
        ' player stands on.
        Receive(ServerPackets.SSpawnItem, CByte(1), CByte(1), 3US, 1US, 1, 5US, 5US)
        Assert.Equal(3, CInt(MapItem(1).Item.num))
        Assert.Equal(5, CInt(MapItem(1).pos.x))
    End Sub

    <Fact>
    Public Sub MagicShieldGoesUpOnlyWithTheShieldHpTheServerGave()
        Spell(4).Type = SpellType.Shield
        PlayerSpells(3).Spell = 4
        Player(1).MagicShield.status = False
        ' Both shield records are cleared. Without shield HP from the server, UseSpell sends
        ' nothing, which the ping check then confirms.
        PlayerMagicShield.status = False
        Player(1).MagicShield.HP = 0
        UseSpell(4, 3)                        ' no shield HP yet: nothing is sent
        SendPing()
        server.Expect(ClientPackets.CCheckPing, ClientPackets.CDefensa)

        ' SDefensa gives player 1 a shield of 140 HP, so the same spell now raises it. The same
        ' message, received again while the shield is up, leaves its status False.
        Receive(ServerPackets.SDefensa, 1US, 140US, False)
        UseSpell(4, 3)
        Assert.True(server.Expect(ClientPackets.CDefensa).ReadBoolean())
        Assert.True(Player(1).MagicShield.status)

        Receive(ServerPackets.SDefensa, 1US, 140US, False)
        Assert.False(Player(1).MagicShield.status)
    End Sub

    <Fact>
    Public Sub DeathOpensTheDeathMenuAndItsButtonAsksForTheHospital()
        ' The button and window layout is read from the shipped config files, so the click
        ' position matches a real death-menu button.
        Dim layout As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data files", "data", "interface")
        GUIWindow = LoadJSON(Of GUIWindowRec())(Path.Combine(layout, "gui.cfg"))
        Buttons = LoadJSON(Of ButtonRec())(Path.Combine(layout, "button.cfg"))
        GraphicFiles(13).Max = 1
        Receive(ServerPackets.SPlayerDeath, 1US, True)
        Assert.True(GUIWindow(UIEnum.GUI_DEATH).Visible)

        ' Moral 1 allows respawning. The click lands 5 pixels inside button 1. It is still refused
        ' until TimeToRespawn reaches 0.
        Map.Moral = 1
        Moral(1).bool(_MapMoralBool.canRespawn) = True
        Dim button = GetButtonPosition(UIEnum.GUI_DEATH, GUIWindow(UIEnum.GUI_DEATH).button(1), False)
        GlobalX = button.x + 5
        GlobalY = button.y + 5
        DeathMenu_MouseDown()
        DeathMenu_MouseUp()                   ' refused while the respawn countdown runs
        SendPing()
        server.Expect(ClientPackets.CCheckPing, ClientPackets.CDeathType)

        TimeToRespawn = 0
        DeathMenu_MouseDown()
        DeathMenu_MouseUp()
        Assert.Equal(CByte(DeathType.Hospital), server.Expect(ClientPackets.CDeathType).ReadByte())

        Receive(ServerPackets.SPlayerDeath, 1US, False)
        Assert.False(GUIWindow(UIEnum.GUI_DEATH).Visible)
    End Sub

    <Fact>
    Public Sub MountSpellWhileRidingSendsTheCancelAndTheServerTakesTheMountAway()
        Spell(5).Type = SpellType.Mount
        WaitForMap = False
        ' In SPlayerStatus, the seventh field, 10, is the mount. Using a mount spell while mounted
        ' sends CancelAction, and a status with 0 takes the mount away.
        Receive(ServerPackets.SPlayerStatus, 1US, 0US, CByte(0), 0US, 0US, 10US, False, 0US, "")
        Assert.Equal(10, CInt(Player(1).Temp.Mount))
        UseSpell(5, 4)
        server.Expect(ClientPackets.CancelAction)

        Receive(ServerPackets.SPlayerStatus, 1US, 0US, CByte(0), 0US, 0US, 0US, False, 0US, "")
        Assert.Equal(0, CInt(Player(1).Temp.Mount))
    End Sub

    <Fact>
    Public Sub EmojiClickedInTheWindowIsSentByItsCommandAndShownOverThePlayer()
        GUIWindow = LoadJSON(Of GUIWindowRec())(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data files", "data", "interface", "gui.cfg"))
        Emoticons(1).Command = "/smile" : Emoticons(1).IsDefault = True
        Emoticons(2).Command = "/laugh" : Emoticons(2).IsDefault = True
        ' Emoticon entries and the page are globals, so Finally resets them even when an assertion
        ' fails.
        Try
            EmojiPage = 1
            ShowEmojis = True
            Dim icon = GetEmoticonPosition(2, True)
            GlobalX = icon.x + 5
            GlobalY = icon.y + 5
            ' Input_Emojis returns True for a click on an icon. It sends that icon's command and
            ' closes the window.
            Assert.True(Input_Emojis())
            Assert.Equal("/laugh", server.Expect(ClientPackets.PlayerCommand).ReadString())
            Assert.False(ShowEmojis)

            Receive(ServerPackets.ShowEmoticon, False, 1US, 2US)
            Assert.Equal(2, CInt(Player(1).Emoticon.Num))

            ' Emoticon 201 sits on page 3, the last page, so this click checks the page offset.
            Emoticons(201).Command = "/wave" : Emoticons(201).IsDefault = True
            EmojiPage = 3                                   ' the last page
            ShowEmojis = True
            icon = GetEmoticonPosition(201, True)
            GlobalX = icon.x + 5
            GlobalY = icon.y + 5
            Assert.True(Input_Emojis())
            Assert.Equal("/wave", server.Expect(ClientPackets.PlayerCommand).ReadString())
        Finally
            ShowEmojis = False : EmojiPage = 1
            Emoticons(1).Command = "" : Emoticons(2).Command = "" : Emoticons(201).Command = ""
        End Try
    End Sub

    <Fact>
    Public Sub HunterLoadsTheArrowsOfTheBagAndThenShoots()
        Item(3).Tool = 0
        Item(11).Type = ItemType.Arrow
        ' Class 4 with no arrows loaded uses the bag's arrows. The CUseItem byte is bag slot 9,
        ' where the 20 arrows of item 11 lie.
        Player(1).SetClass(4)
        Player(1).equipment.normal(Equipment.Weapon).id = 3
        Player(1).Attacking = 0
        Player(1).timer.attacking = 0
        PlayerInv(9).id = 11
        PlayerInv(9).value = 20
        PlayerSpells(2).Spell = 3             ' the attack key: the basic attack spell in slot 2
        ReDim Spell(3).Int(20)                ' its arrow cost (Int 6): 0
        Try
            CheckAttack(3, 2)                 ' nothing loaded: the bag's arrows are used
            Assert.Equal(9, CInt(server.Expect(ClientPackets.CUseItem).ReadByte()))

            ' SArrow loads 20 of item 11, so the same attack key now fires CProjectilAttack. The
            ' message in Finally unloads them with zeros.
            Receive(ServerPackets.SArrow, 11US, 20, 0US, 0, 0US, 0, 0US, 0)
            CheckAttack(3, 2)
            server.Expect(ClientPackets.CProjectilAttack)
        Finally
            Receive(ServerPackets.SArrow, 0US, 0, 0US, 0, 0US, 0, 0US, 0)
            PlayerInv(9).id = 0
            PlayerSpells(2).Spell = 0
        End Try
    End Sub

    <Fact>
    Public Sub DrillSpellArmsTheDrillAndAClickBesideThePlayerDigsWhereTheMoralAllows()
        ' The drill spell arms only where the map's moral allows it. Until then, a dig at (6,5)
        ' sends nothing, which the later NextSent proves by reading CDig first.
        Spell(6).Type = SpellType.Topo
        PlayerMole.hp = 3
        canDrill = True                       ' as a map's load leaves it
        Try
            UseSpell(6, 5)                    ' the moral forbids drilling: a red line, not armed
            Assert.False(getDrillOn)
            TryDig(New Vector2(6, 5))

            Moral(Map.Moral).bool(_MapMoralBool.canDrill) = True
            UseSpell(6, 5)
            Assert.True(getDrillOn)
            ' The tile (5,4) is directly above the player, so the dig starts facing up.
            TryDig(New Vector2(5, 4))         ' the tile above the player
            Dim dig = server.NextSent()       ' the first message since: nothing went out before
            Assert.Equal(CLng(ClientPackets.CDig), dig.ReadLong())
            Assert.Equal(CByte(DigStatus.start), dig.ReadByte())
            Assert.Equal(CByte(DIR_UP), dig.ReadByte())
        Finally
            Moral(Map.Moral).bool(_MapMoralBool.canDrill) = False
            getDrillOn = False
            canDrill = True
            PlayerMole.hp = 0
            Spell(6).Type = 0
        End Try
    End Sub

    <Fact>
    Public Sub MegaphoneSendsItsLineOnlyWithAnItemChosen()
        Item(12).Type = ItemType.Item
        Item(12).scriptnum = 2
        PlayerCashInv(1).num = 12
        Megaphone = New MegaphoneRec With {.Message = "hello all", .Type = 2, .cashInvItem = 1}
        Try
            ' Without a bag item chosen, no message goes out. NextSent then reads the megaphone's
            ' type 2 and its line.
            Send_UseMegaphone()               ' no bag item chosen: nothing is sent
            Megaphone.invItem = 1
            Send_UseMegaphone()
            Dim m = server.NextSent()         ' the first message since
            Assert.Equal(CLng(ClientPackets.UseMegaphone), m.ReadLong())
            Assert.Equal(CByte(2), m.ReadByte())
            Assert.Equal("hello all", m.ReadString())
        Finally
            Megaphone = Nothing
            PlayerCashInv(1).num = 0
            Item(12).Type = 0 : Item(12).scriptnum = 0
        End Try
    End Sub

    <Fact>
    Public Sub FishingStartsOnTheServersWordAndEndsWhenTheMissesUseUpTheRod()
        Item(13).Tool = Tool.rod
        ' An amount of 1 on the rod means a single miss ends the fishing. The profession's upgrade
        ' array is created if it is missing, so the start message has one to use.
        Item(13).amount = 1                   ' one miss ends it
        Player(1).equipment.normal(Equipment.Weapon).id = 13
        If PlayerProfession(3).upgrade Is Nothing Then ReDim PlayerProfession(3).upgrade(9)
        Try
            ' ProfessionStart turns fishing on and sets FishingTime to 1000. CheckAttack sends no
            ' swing while fishing is active.
            Receive(ServerPackets.ProfessionStart, CByte(0), 1, 14, 0)
            Assert.True(FishingActive)
            Assert.Equal(1000, FishingTime)
            CheckAttack()                     ' no swing while fishing
            ' FishingPos 100 with no catches counts as a miss. The rod's one allowed miss is used
            ' up, so FishingLogic sends ProfessionEnd with the full 1000 left and switches fishing
            ' off.
            FishingPos = 100 : FishingCount = 0
            FishingLogic()
            Dim fin = server.NextSent()
            Assert.Equal(CLng(ClientPackets.ProfessionEnd), fin.ReadLong())
            fin.ReadInteger() : fin.ReadInteger()
            Assert.Equal(CByte(0), fin.ReadByte())
            Assert.Equal(1000, fin.ReadInteger())  ' time left: the fish got away
            Assert.False(FishingActive)
        Finally
            FishingActive = False
            Item(13).Tool = 0 : Item(13).amount = 0
            Player(1).equipment.normal(Equipment.Weapon).id = 0
        End Try
    End Sub

End Class
