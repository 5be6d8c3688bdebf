Imports System.IO
Imports Xunit
Imports ORPGClient

''' <summary>
''' What follows the login, through the client's own code: the messages a game server sends go
''' through the client's dispatch (HandleData), and what the client sends is read at the server's end.
''' </summary>
Public Class InGameTests
    Implements IClassFixture(Of ServerEnd)

    Private ReadOnly server As ServerEnd

    Public Sub New(server As ServerEnd)
        Me.server = server
        StartInTheGame()
    End Sub

    ''' <summary>A 20 x 15 map with one blocked tile at (10, 7).</summary>
    Private Shared Sub MakeMap(revision As Integer)
        ClearMap()
        Map.Name = "Test"
        Map.Revision = revision
        Map.MaxX = 19
        Map.MaxY = 14
        ReDim Map.Tile(Map.MaxX, Map.MaxY)
        Map.Tile(10, 7).Type = TileType.Blocked
    End Sub

    <Fact>
    Public Sub JoinSequenceTakesTheClientIntoTheGameOnTheSentMap()
        ClearPlayer(1)
        MakeMap(1)
        Dim mapBytes As New ByteBuffer
        MapData(mapBytes, True)
        MapCacheData(mapBytes, True)
        ClearMap()
        InGame = False

        Receive(ServerPackets.SLoginOk, 1US, CByte(3))
        Receive(ServerPackets.SMapData, True, 1, mapBytes.ToArray())
        Receive(ServerPackets.SJoinGame, 1US)

        Assert.Equal(1, MyIndex)
        Assert.True(InGame)
        Assert.Equal(1, Map.Revision)
        Assert.Equal(TileType.Blocked, CType(Map.Tile(10, 7).Type, TileType))
    End Sub

    <Fact>
    Public Sub WalkingSendsTheStepAndStopsAtABlockedTile()
        MakeMap(1)
        ClearPlayer(1)
        Player(1).SetName("Strider")
        MyIndex = 1
        SelectedChar = 1
        InGame = True
        SetPlayerX(1, 8)
        SetPlayerY(1, 7)

        DirRight = True
        CheckMovement()
        DirRight = False
        Dim move = server.Expect(ClientPackets.CPlayerMove)
        Assert.Equal(CByte(DIR_RIGHT), move.ReadByte())
        move.ReadBoolean()
        Assert.Equal(8, CInt(move.ReadVector2().x))
        Assert.Equal(9, GetPlayerX(1))

        ' The next tile to the right is blocked.
        Assert.True(CheckDirection(DIR_RIGHT))
        Assert.False(CheckDirection(DIR_DOWN))
    End Sub

    <Fact>
    Public Sub ChatLineIsSentAndItsEchoLandsInTheChatBox()
        MyIndex = 1
        InGame = True
        Options.Resolution = 7                ' the default, where the chat box is as wide as its window
        GameFont = {Nothing, New SFML.Graphics.Font(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data files", "calibri.ttf"))}
        UnicodeText = "hello there"
        HandlePressEnter()
        Dim codes = server.Expect(ClientPackets.CSayMsg).ReadString()
        Assert.Equal("hello there", String.Concat(codes.Split(";"c).Where(Function(c) c <> "").Select(Function(c) ChrW(CInt(c)))))

        Receive(ServerPackets.SSayMsg, 1US, "[Map]Strider: ", codes, "255;255;255;255;", True, CByte(0), False)

        Assert.Equal("[Map]Strider: hello there", Chat(1).Text)
    End Sub

    <Fact>
    Public Sub EscapeMenuLogOutButtonSendsTheLogOut()
        MyIndex = 1
        InGame = True
        MenuGUIs = 11
        OnChat = False
        GraphicFiles(13).Max = 1              ' the button sprite the layout uses
        ' Log out is the menu's fourth button (a wrong slot would click another choice).
        Assert.Equal(443, GUIWindow(UIEnum.ESCAPEMENU).button(4))
        Input_EscapeKey()
        Dim logOut = GetButtonPosition(UIEnum.ESCAPEMENU, 443)
        GlobalX = logOut.x + 5
        GlobalY = logOut.y + 5
        Input_EscapeMenu(1, InputTypes.MouseDown)
        Input_EscapeMenu(1, InputTypes.MouseUp)
        server.Expect(ClientPackets.LogOut)
    End Sub

    ''' <summary>Each race's hair is drawn in the game over the shipped paper-doll offsets (paperdoll.dso), read as at the start.</summary>
    <Fact>
    Public Sub HairIsDrawnOverTheShippedPaperdollOffsets()
        Dim data As String = Path.Combine(GetAppPath(), "data files", "data")
        Dim made As Boolean = Not Directory.Exists(Path.GetDirectoryName(data))
        Directory.CreateDirectory(data)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data files", "data", "paperdoll.dso"), Path.Combine(data, "paperdoll.dso"), True)
        File_PaperdollOffset(False)
        File.Delete(Path.Combine(data, "paperdoll.dso"))
        If made Then Directory.Delete(Path.GetDirectoryName(data), True)
        ClearPlayer(1) : ClearItem(0)         ' no mount
        GraphicFiles(MyTexture.hair).Max = 1  ' the hair sprite start-up finds
        ReDim Tex_Hair(1) : ReDim Tex_Misc(20)
        Dim head As New CharacterSprite(1)
        For race As Byte = 1 To 3             ' the first frame: all the 32x32 placeholder body gives
            head.DrawHair(1, race, head.GetCharacterPos(New Vector2(64, 64), New Vector2(0, 0), New Vector2(0, 0)), dfColor, False, 1)
        Next
    End Sub

    ''' <summary>The client as its build leaves it, beside this repository's tests.</summary>
    Private Shared ReadOnly BuiltClient As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "001_ORPGClient", "src", "bin", "Debug", "net48", "data files"))

    ''' <summary>
    ''' With the build's pictures, the client's count reaches the item picture (531), NPC sprite (31), map animation (21)
    ''' and parallax (1) that the newspaper, the NPC dialog and the world map draw; the shipped day names have three letters and the
    ''' newspaper's two-line label (493) has its two lines.
    ''' </summary>
    <Fact>
    Public Sub BuiltPicturesAndShippedTextsReachWhatTheNewspaperDialogAndWorldMapDraw()
        For Each folder In {"icons", "sprites/sprite_npc", "mapanim", "parallax"}
            Dim copy = Path.Combine(GetAppPath(), "data files", "graphics", folder)
            Directory.CreateDirectory(copy)
            For Each file In Directory.GetFiles(Path.Combine(BuiltClient, "graphics", folder))
                IO.File.Copy(file, Path.Combine(copy, Path.GetFileName(file)), True)
            Next
        Next
        Dim counted = {MyTexture.item, MyTexture.npc, MyTexture.MapAnimation, MyTexture.Parallax}, drawn = {531, 31, 21, 1}
        Dim counts = counted.Select(Function(kind) GraphicFiles(kind).Max).ToArray()
        Try
            For i = 0 To 3
                CheckGraphicFiles(counted(i))
                Assert.InRange(GraphicFiles(counted(i)).Max, drawn(i), 2000)
            Next
        Finally
            For i = 0 To 3 : GraphicFiles(counted(i)).Max = counts(i) : Next
        End Try
        LoadShippedTexts()
        Dim kept = Options.Lang
        For Each code In {"EN", "ES"}
            Options.Lang = code
            For day = 395 To 401
                Assert.InRange(GetText(day).Length, 3, 20)
            Next
            Assert.Equal(2, GetText(493).Split(vbLf).Length)
        Next
        Options.Lang = kept
    End Sub

    ''' <summary>
    ''' With the shipped texts, in each language, each class window's tip and a level-1 character's item description (the
    ''' bag's three-line box that stands for it below level 2) draw their words.
    ''' </summary>
    <Fact>
    Public Sub ShippedTextsDrawTheClassTipsAndALevelOneItemDescription()
        LoadShippedTexts() : LoadShippedFontData()
        Dim letters As New SFML.Graphics.Texture(540, 80)              ' one letter sheet for every font: each draw sets its smoothing off
        Dim sheets = GraphicFiles(MyTexture.Font).Max, kept = (Options.Lang, MyIndex, DailyCheck(1).num, Tex_UI, CType(FontData.Clone(), FontDataRec()), MenuGUIs)
        ReDim Tex_UI(233) : Tex_UI(20).graphic.texture = New SFML.Graphics.Texture(96, 32)   ' the boxes' frame
        For i = 0 To UBound(FontData) : FontData(i).Sprite = 1 : Next  ' the shipped widths name no sheet: none is shipped
        GraphicFiles(MyTexture.Font).Max = 1 : Tex_Fonts = {Nothing, letters}
        MenuGUIs = RenderState.InGame : MyIndex = 1 : ClearItem(8) : Item(8).Type = ItemType.Potion : DailyCheck(1).num = 8
        Dim level = Player(MyIndex).GetLevel
        Player(MyIndex).SetLevel(1)
        Using screen As New PictureBox
            GameWindow = New SFML.Graphics.RenderWindow(screen.Handle)
            Try
                GUIAction(UIEnum.DAILYCHECK)
                For Each code In {"EN", "ES"}
                    Options.Lang = code
                    For tip = 1 To 4
                        characterHabTip = tip : letters.Smooth = True
                        drawHabTips()
                        Assert.False(letters.Smooth, $"{code} tip {tip}")
                    Next
                    characterHabTip = 0 : letters.Smooth = True
                    MoveMouseTo(GetUIPos(UIEnum.DAILYCHECK).x + 33, GetUIPos(UIEnum.DAILYCHECK).y + 75)
                    DrawDescription()
                    Assert.False(letters.Smooth, code)
                Next
            Finally
                GUIAction(UIEnum.DAILYCHECK, True) : Player(MyIndex).SetLevel(level)
                GraphicFiles(MyTexture.Font).Max = sheets : Tex_Fonts = Nothing : GameWindow = Nothing
                Options.Lang = kept.Item1 : MyIndex = kept.Item2 : DailyCheck(1).num = kept.Item3 : Tex_UI = kept.Item4 : FontData = kept.Item5 : MenuGUIs = kept.Item6
            End Try
        End Using
    End Sub

    ''' <summary>With the shipped texts, the online count that the server sends at the join is logged in each language with its number filled in.</summary>
    <Fact>
    Public Sub ShippedOnlineCountIsLoggedWithItsNumber()
        LoadShippedTexts()
        Dim kept = Options.Lang, logged As New List(Of String)
        For Each code In {"EN", "ES"}
            Options.Lang = code
            Receive(ServerPackets.PlayerConnected, 3, False)
            logged.Add(LogMsg(1).Msg)
        Next
        Options.Lang = kept
        Assert.Equal({"Players online: 3", "Jugadores conectados: 3"}, logged)
    End Sub

    ''' <summary>With the shipped texts, a party and a friend invitation open the Yes/No box with its title and the inviter's name in its words, in each language.</summary>
    <Fact>
    Public Sub ShippedInvitationBoxesCarryTheirTitleAndTheInvitersName()
        LoadShippedTexts()
        Dim kept = Options.Lang, shown As New List(Of String)
        For Each code In {"EN", "ES"}
            Options.Lang = code
            For Each type As Byte In {1, 2}
                dialogueIndex = 0
                Receive(ServerPackets.SPlayerInvite, type, "Sella")
                shown.Add(GetText(If(dialogueIndex = 3, Lang.titlePartyInvitation, Lang.titleBuddiesInvitation)) & ": " & Dialogue_TextCaption)
                GUIAction(UIEnum.CUSTOMDIALOGUE, True)
            Next
        Next
        dialogueIndex = 0 : Options.Lang = kept
        Assert.Equal({"Party invitation: Sella invites you to join their party.", "Friend request: Sella wants to add you as a friend.",
                      "Invitacion de grupo: Sella te invita a unirte a su grupo.", "Solicitud de amistad: Sella quiere agregarte como amigo."}, shown)
    End Sub
End Class
