Imports System.IO
Imports System.Windows.Forms
Imports Xunit
Imports ORPGClient

''' <summary>
''' The in-game windows that work on the client's own side (options, key settings), clicked at the
''' positions their layout gives, through the client's own input code.
''' </summary>
Public Class LocalWindowsTests
    Implements IClassFixture(Of ServerEnd)

    Private ReadOnly server As ServerEnd

    Public Sub New(server As ServerEnd)
        Me.server = server
        StartInTheGame()
        GraphicFiles(13).Max = 1              ' the button sprite the layout uses
        MyIndex = 1
        InGame = True
        MenuGUIs = 11
        OnChat = False
        server.Skip()
    End Sub

    ''' <summary>Presses and releases the left button on a button of a window, as a click does.</summary>
    Private Shared Sub Click(window As UIEnum, button As Integer, input As Action(Of Byte, Byte))
        Dim p = GetButtonPosition(window, button)
        GlobalX = p.x + 5
        GlobalY = p.y + 5
        input(1, 1)
        input(1, 2)
    End Sub

    Private Shared Sub FromEscapeMenu(slot As Integer)
        Input_EscapeKey()
        Click(UIEnum.ESCAPEMENU, GUIWindow(UIEnum.ESCAPEMENU).button(slot), AddressOf Input_EscapeMenu)
    End Sub

    <Fact>
    Public Sub OptionsMusicOffIsSavedToConfigAndReadAtTheNextStart()
        Dim config = Path.Combine(GetAppPath(), "data files", "config.json")
        Dim kept As Byte() = If(File.Exists(config), File.ReadAllBytes(config), Nothing)
        Dim zoom = (ScreenZoom, GameZoom)                       ' the read options set the zoom too
        Try
            Options.Music = True
            FromEscapeMenu(2)                                    ' Options
            Assert.True(GUIWindow(UIEnum.OPTIONS).Visible)
            Click(UIEnum.OPTIONS, 10, AddressOf Input_Options)    ' music off
            Assert.False(Options.Music)

            Options.Music = True                                 ' the next start reads the file
            Assert.True(Load_Options())
            Assert.False(Options.Music)
        Finally
            GUIAction(UIEnum.OPTIONS, True)
            If kept Is Nothing Then File.Delete(config) Else File.WriteAllBytes(config, kept)
            ScreenZoom = zoom.Item1 : GameZoom = zoom.Item2
        End Try
    End Sub

    <Fact>
    Public Sub KeyboardWindowRebindsAKeyRefusesEnterAndSendsTheKeysOnClose()
        Dim keyCodes = Path.Combine(GetAppPath(), "data files", "KeyCode.ini")   ' the keys that may be bound
        Directory.CreateDirectory(Path.GetDirectoryName(keyCodes))
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data files", "KeyCode.ini"), keyCodes, True)
        SetHotbarKeys(True)
        FromEscapeMenu(3)                                        ' keyboard
        Assert.True(GUIWindow(UIEnum.KEYBOARD).Visible)
        Click(UIEnum.KEYBOARD, GUIWindow(UIEnum.KEYBOARD).button(1), AddressOf Input_KeyBoard)   ' hotbar key 1
        HandleKeyDown(Keys.Enter)                                ' refused: still waiting for a key
        Assert.True(IsAdjustingKey)
        HandleKeyDown(Keys.Q)
        Assert.False(IsAdjustingKey)
        Assert.Equal(CInt(Keys.Q), PlayerHotkeys(HotbarKeys.Bar1).KeyCode)

        Input_CloseButton(UIEnum.KEYBOARD, False)                ' the window's close box
        Dim sent = server.Expect(ClientPackets.CHotkeys)
        For i = 0 To HotbarKeys.Bar1 - 1
            sent.ReadInteger()
        Next
        Assert.Equal(CInt(Keys.Q), sent.ReadInteger())
        Assert.False(GUIWindow(UIEnum.KEYBOARD).Visible)
    End Sub

    <Fact>
    Public Sub HelpFromTheEscapeMenuStartsATopicsTutorialButNotALockedTopic()
        Dim cfg = Path.Combine(GetAppPath(), "data files", "data", "language", "help.cfg")
        Directory.CreateDirectory(Path.GetDirectoryName(cfg))
        Dim kept As Byte() = If(File.Exists(cfg), File.ReadAllBytes(cfg), Nothing)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data files", "data", "language", "help.cfg"), cfg, True)
        LoadHelp()                                               ' the shipped topics
        If kept Is Nothing Then File.Delete(cfg) Else File.WriteAllBytes(cfg, kept)
        ReDim FontData(1).Font(255)                              ' the first start's font: no widths
        ReDim Tex_UI(255)
        Player(1).SetLevel(1)
        tutorialIndex = -1
        FromEscapeMenu(1)                                        ' help
        Assert.True(GUIWindow(UIEnum.HELP).Visible)
        Dim row = GetUIPos(UIEnum.HELP)
        ClickAt(row.x + 19, row.y + 20 + 5 * 18)                 ' topic 5 "Tractor": from level 5
        Assert.Equal(-1, tutorialIndex)
        ClickAt(row.x + 19, row.y + 20 + 1 * 18)                 ' topic 1 "Welcome"
        Assert.Equal(0, tutorialIndex)
        Assert.Equal("Welcome", modUI_Help.Help(tutorialIndex).Name(MyLanguage.EN))
        tutorialIndex = -1
        GUIAction(UIEnum.HELP, True)
    End Sub
    <Fact>
    Public Sub MinimapStripTogglesTheMapButNotOnAMapWithoutImage()
        showMiniMap = True
        forceCloseMinimap = False                                ' the map has an image
        ClickAt(ScreenWidth - 160, 10)
        Assert.False(showMiniMap)
        ClickAt(ScreenWidth - 160, 10)
        Assert.True(showMiniMap)
        forceCloseMinimap = True                                 ' image 0
        ClickAt(ScreenWidth - 160, 10)
        Assert.True(showMiniMap)
        forceCloseMinimap = False
    End Sub
    <Fact>
    Public Sub JoystickWindowFromOptionsTurnsSupportOnAndSavesIt()
        Dim config = Path.Combine(GetAppPath(), "data files", "config.json")
        Dim kept As Byte() = If(File.Exists(config), File.ReadAllBytes(config), Nothing)
        Dim keys = PlayerHotkeys.Select(Function(k) k.KeyCode).ToArray()
        Dim zoom = (ScreenZoom, GameZoom)                       ' the read options set the zoom too
        Try
            Options.MyJoystick.Active = False
            GUIAction(UIEnum.OPTIONS)
            Click(UIEnum.OPTIONS, 252, AddressOf Input_Options)       ' joystick
            Assert.True(GUIWindow(UIEnum.JOYSTICK).Visible)
            Click(UIEnum.JOYSTICK, 268, AddressOf Input_Joystick)     ' controller support
            Assert.True(Options.MyJoystick.Active, "clicked")
            Options.MyJoystick.Active = False
            Assert.True(Load_Options())
            Assert.True(Options.MyJoystick.Active, "X")
        Finally
            Options.MyJoystick.Active = False
            For i = 0 To keys.Length - 1 : PlayerHotkeys(i).KeyCode = keys(i) : Next
            GUIAction(UIEnum.JOYSTICK, True)
            ScreenZoom = zoom.Item1 : GameZoom = zoom.Item2
            If kept Is Nothing Then File.Delete(config) Else File.WriteAllBytes(config, kept)
        End Try
    End Sub
    <Fact>
    Public Sub InventoryMapButtonOpensTheWorldMapOnlyOnAMapInAWorld()
        Dim kept = (GraphicFiles(30).Max, MapAnimation(1).World, World(1).Sprite)
        Try
            Player(MyIndex).SetMap(1)
            GraphicFiles(30).Max = 1
            ReDim Tex_Worldmap(1)
            World(1).Sprite = 1
            MapAnimation(1).World = 0                                 ' a map in no world
            Click(UIEnum.INVENTORY, 46, AddressOf Input_Inventory)
            Assert.False(GUIWindow(UIEnum.WORLDMAP).Visible)
            MapAnimation(1).World = 1
            Click(UIEnum.INVENTORY, 46, AddressOf Input_Inventory)
            Assert.True(GUIWindow(UIEnum.WORLDMAP).Visible)
        Finally
            GUIAction(UIEnum.WORLDMAP, True)
            GraphicFiles(30).Max = kept.Item1 : MapAnimation(1).World = kept.Item2 : World(1).Sprite = kept.Item3
        End Try
    End Sub
    <Fact>
    Public Sub WikiHelpKeyOpensHelpWithoutQuest39AndTheContentGuideWithIt()
        Dim key = PlayerHotkeys(HotbarKeys.WikiHelp).KeyCode
        Try
            PlayerHotkeys(HotbarKeys.WikiHelp).KeyCode = Keys.F7       ' unbound by default
            Receive(ServerPackets.SPlayerQuest, 0US, 0US, 0US)          ' no quests
            HandleKeyDown(Keys.F7)
            Assert.True(GUIWindow(UIEnum.HELP).Visible)
            Assert.False(GUIWindow(UIEnum.CONTENTGUIDE).Visible)
            GUIAction(UIEnum.HELP, True)
            Receive(ServerPackets.SPlayerQuest, 0US, 0US, 1US, 39US, CByte(2), CByte(1), 0)   ' quest 39 done
            HandleKeyDown(Keys.F7)
            Assert.True(GUIWindow(UIEnum.CONTENTGUIDE).Visible)
        Finally
            PlayerHotkeys(HotbarKeys.WikiHelp).KeyCode = key
            GUIAction(UIEnum.HELP, True) : GUIAction(UIEnum.CONTENTGUIDE, True)
            Receive(ServerPackets.SPlayerQuest, 0US, 0US, 0US)
        End Try
    End Sub

    ''' <summary>At 1024x768 and at 960x640 the content guide is centred once, and its close box there closes it.</summary>
    <Fact>
    Public Sub ContentGuideCloseBoxClosesItAtEachResolution()
        Dim kept = (ScreenWidth, ScreenHeight)
        ReDim Tex_UI(233) : GraphicFiles(MyTexture.UI).Max = 233
        Try
            For Each size In {(1024, 768), (960, 640)}
                ScreenWidth = size.Item1 : ScreenHeight = size.Item2
                InitialiseGUI(True)                                     ' as a change of resolution places the windows
                GUIAction(UIEnum.CONTENTGUIDE)
                ClickAt(ScreenWidth \ 2 - 240 + 458 + 5, ScreenHeight \ 2 - 240 + 4 + 5)
                Assert.False(GUIWindow(UIEnum.CONTENTGUIDE).Visible, size.ToString())
            Next
        Finally
            GUIAction(UIEnum.CONTENTGUIDE, True)
            ScreenWidth = kept.Item1 : ScreenHeight = kept.Item2
            GraphicFiles(MyTexture.UI).Max = 0
        End Try
    End Sub

    ''' <summary>
    ''' The mouse on a stat row of the character window picks that row's tip (strength, and the last combat row), and
    ''' the strength tip draws with the shipped texts; on the quest book's hover box the mouse sets the hover.
    ''' </summary>
    <Fact>
    Public Sub CharacterStatRowsPickTheirTipAndTheQuestBookBoxIsHovered()
        LoadShippedTexts()
        Dim classes = Max_Classes
        Max_Classes = 6                                                ' as SClassesData leaves it
        ReDim Tex_UI(233) : Tex_UI(20).graphic.texture = New SFML.Graphics.Texture(96, 32)   ' the tip's box
        Dim screen As New PictureBox
        GameWindow = New SFML.Graphics.RenderWindow(screen.Handle)
        Try
            GUIAction(UIEnum.CHARACTER)
            Dim sheet = GetUIPos(UIEnum.CHARACTER)
            For Each row In {(17, 150, 241 + 5 * 22 + 5), (2, 20, 110 + 2 * 18 + 5)}
                MoveMouseTo(sheet.x + row.Item2, sheet.y + row.Item3)
                Assert.Equal(row.Item1, CInt(characterStatsTip))
            Next
            drawStatsTips()
            GUIAction(UIEnum.CHARACTER, True)
            GUIAction(UIEnum.QUESTBOOK)
            Dim book = GetUIPos(UIEnum.QUESTBOOK)
            MoveMouseTo(book.x + 298 + 5, book.y + 128 + 5)
            Assert.True(UI_QuestBook.Hover)
        Finally
            GUIAction(UIEnum.CHARACTER, True) : GUIAction(UIEnum.QUESTBOOK, True)
            Max_Classes = classes : GameWindow = Nothing : screen.Dispose()
        End Try
    End Sub
End Class
