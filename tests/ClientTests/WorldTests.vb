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
        Map.MaxX = 19
        Map.MaxY = 14
        ReDim Map.Tile(Map.MaxX, Map.MaxY)
        ClearPlayer(1)
        SetHotbarKeys(True)
        Player(1).SetName("Strider")
        SelectedChar = 1
        DirUp = False : DirDown = False : DirLeft = False
        Player(1).Moving = False
        Player(1).timer.walking = 0
        SetPlayerX(1, 5)
        SetPlayerY(1, 5)
        server.Skip()
    End Sub

    <Fact>
    Public Sub WarpInTheGameLoadsTheNewMapOnceTheFadeEnds()
        ReceivePlayerData = True
        MapDatas = True
        loadingTextures = 4
        Player(1).SetMap(1)
        Receive(ServerPackets.SCheckForMap, 2US, 1US, 0US, 0US)
        Assert.True(MapChanging.Active)

        ReDim Tex_UI(255)
        MontoAtenuar = 255                    ' the fade has reached black
        Render_Effects()

        ' The new map was taken up (LoadMapData, which then asks the server for it).
        Assert.False(MapChanging.Active)
        Assert.Equal(2, Map.ID)
    End Sub

    <Fact>
    Public Sub StepOverTheEdgeOfAMapWithANeighbourIsSentAndWaitsForTheMap()
        Map.Right = 2
        SetPlayerX(1, 19)
        Player(1).SetDir(DIR_RIGHT)
        DirRight = True
        Assert.False(CanMove())
        DirRight = False
        Dim move = server.Expect(ClientPackets.CPlayerMove)
        Assert.Equal(DIR_RIGHT, CInt(move.ReadByte()))
        Assert.True(move.ReadBoolean())
        Assert.True(WaitForMap)
        WaitForMap = False
    End Sub

    <Fact>
    Public Sub TurnKeyTurnsClockwiseAndSendsTheFacing()
        Player(1).SetDir(DIR_UP)
        HandleKeyDown(PlayerHotkeys(HotbarKeys.Rotate).KeyCode)
        PlayerHotkeys(HotbarKeys.Rotate).Pressed = False
        Assert.Equal(CByte(DIR_RIGHT), server.Expect(ClientPackets.CPlayerDir).ReadByte())
    End Sub

    <Fact>
    Public Sub ServerCommandIsSentAndItsAnswerIsShown()
        UnicodeText = "/random"
        HandlePressEnter()
        Dim command = server.Expect(ClientPackets.PlayerCommand)
        Assert.Equal("/random", command.ReadString())

        Receive(ServerPackets.SGlobalMsg, CByte(0), CShort(-1), "Strider rolls 7 (1-100).", "255;255;255;255;")
        Assert.Contains(Chat, Function(c) c.Text = "Strider rolls 7 (1-100).")
    End Sub

    <Fact>
    Public Sub LocalCommandAnswersInTheChatAndAnUnknownOneIsRefused()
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
        UnicodeText = "!Bob hi there"
        HandlePressEnter()
        Dim whisper = server.Expect(ClientPackets.CWhisper)
        Assert.Equal("Bob", whisper.ReadString())
        Assert.Equal(ChatMod.Whisper, CType(MoveChat, ChatMod))
    End Sub

    <Fact>
    Public Sub PickUpKeyAsksForTheItemUnderThePlayerAndTheServerClearsIt()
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

        Receive(ServerPackets.SSpawnItem, CByte(1), CByte(1), 0US)
        Assert.Equal(0, CInt(MapItem(1).Item.num))
    End Sub

    <Fact>
    Public Sub NpcQuestionIsAnsweredWithTheChosenButton()
        Receive(ServerPackets.SSendChoice, False, CByte(ChoiceEnum.DIALOG_YESNO_MSG), False, 0US, 0US, 0US, "Will you help?")
        Assert.Equal(2, CInt(Choice.Max))
        ChoiceKeySelect = 1
        modUI_Joystick.KeyAction(HotbarKeys.ControlGet)
        Dim answer = server.Expect(ClientPackets.CSendChoice)
        answer.ReadBoolean()
        Assert.Equal(1, CInt(answer.ReadByte()))
        Assert.Equal(CByte(ChoiceEnum.DIALOG_YESNO_MSG), answer.ReadByte())
        Choice = New ChoiceRec
    End Sub

    <Fact>
    Public Sub AttackSendsTheSwingAndTheServerKillsTheNpc()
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

        Receive(ServerPackets.SNpcDead, CByte(1), 42US, 0US, CByte(6), CByte(5), 0US, "Strider")
        Assert.Equal(0, CInt(MapNpc(1).Num))
    End Sub

End Class
