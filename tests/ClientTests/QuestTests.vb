Imports Xunit
Imports ORPGClient

''' <summary>
''' The quest dialogue, quest log, quest book and ranking jobs through the client's own code: the
''' server's messages go through its dispatch (HandleData), and what the client sends is read back
''' at this end of its connection.
''' </summary>
Public Class QuestTests
    Implements IClassFixture(Of ServerEnd)

    Private ReadOnly server As ServerEnd

    Public Sub New(server As ServerEnd)
        Me.server = server
        StartInTheGame()
        MyIndex = 1
        ReDim Tex_UI(233)                          ' no window sprites: the minimap is off
        ClearNpc(0)                                ' the quests' owner (none) gives the log's icon
        Player(1).SetName("Quill")
        CharData(SelectedChar).Name = "Quill"
        ClearQuest(1)
        Quest(1).Name = "A word with the old man"
        Quest(1).Type = QuestType.story
        Quest(1).Task(1).order = QuestTaskType.talk
        Quest(1).Task(1).Amount = 1
        QuestLog = Nothing
        IO.Directory.CreateDirectory(IO.Path.Combine(GetAppPath(), "data files"))    ' the client's folder holds it
        saveOptionsQuestLog(True)                  ' a blank questlog.json (the test host's is shared)
        loadOptionsQuestLog()
        server.Skip()
    End Sub

    ''' <summary>The giver's yes/no offer answered yes carries the quest; the quest the server then sends is tracked in questlog.json.</summary>
    <Fact>
    Public Sub OfferTakenThroughTheDialogueIsTrackedInQuestlogJson()
        Receive(ServerPackets.SSendChoice, False, CByte(6), False, 1S, 45S, 0US, "Will you take it?")
        Choice.myChoice = 1
        Send_Choice()
        Dim sent = server.Expect(ClientPackets.CSendChoice)
        sent.ReadBoolean()
        Assert.Equal(CByte(1), sent.ReadByte())
        Assert.Equal(CByte(6), sent.ReadByte())
        Assert.Equal(1US, sent.ReadUShort())
        Receive(ServerPackets.SClearChoice)

        Receive(ServerPackets.SPlayerQuest, 0US, 1US, 1US, False, 1US, CByte(1), CByte(1), 0)

        Assert.Equal(New Integer() {1}, QuestLog.ToArray())
        Assert.Equal(1, SavedQuestList()(1))
    End Sub

    ''' <summary>The local character's tracked quests as questlog.json holds them.</summary>
    Private Shared Function SavedQuestList() As Integer()
        Return Newtonsoft.Json.JsonConvert.DeserializeObject(Of OptionsQuestLogRec)(IO.File.ReadAllText(Application.StartupPath & "\data files\questlog.json")).Player(playerQuestLogTemp).QuestList
    End Function

    ''' <summary>
    ''' A story quest can't be taken off the log below level 10 (its remove box is refused); from level 10 the box takes
    ''' it off, and questlog.json, which held it, no longer does, though it was the last one tracked.
    ''' </summary>
    <Fact>
    Public Sub StoryQuestLeavesTheLogOnlyFromLevelTenAndIsNoLongerSaved()
        Receive(ServerPackets.SPlayerQuest, 0US, 0US, 1US, 1US, CByte(1), CByte(1), 0)
        QuestLog = New List(Of Integer) From {1}
        OptionsQuestLog.Player(playerQuestLogTemp).QuestList(1) = 1
        saveOptionsQuestLog(False)
        Dim pos = GetUIPos(UIEnum.QUESTLOG)
        GlobalX = CInt(pos.x) + 2 : GlobalY = CInt(pos.y - If(CanShowMinimap(), 0, 133) * ScreenZoom + (32 - 12) * ScreenZoom) + 2

        Assert.True(Input_QuestLogMenu(1, 1))

        Assert.Equal(New Integer() {1}, QuestLog.ToArray())
        Player(1).SetLevel(10)
        Assert.True(Input_QuestLogMenu(1, 1))
        Assert.Empty(QuestLog)
        Assert.Equal(0, SavedQuestList()(1))
    End Sub

    ''' <summary>A double click on a quest in the book's in-progress tab takes it off the log and out of questlog.json.</summary>
    <Fact>
    Public Sub BookDoubleClickUntracksAnInProgressQuest()
        Receive(ServerPackets.SPlayerQuest, 0US, 0US, 1US, 1US, CByte(1), CByte(1), 0)
        QuestLog = New List(Of Integer) From {1}
        OptionsQuestLog.Player(playerQuestLogTemp).QuestList(1) = 1
        saveOptionsQuestLog(False)
        QuestTabSelected = 1
        LoadShippedFontData()                                    ' the names' widths
        Try
            Dim pos = GetUIPos(UIEnum.QUESTBOOK)
            GlobalX = CInt(pos.x + 22 * ScreenZoom) : GlobalY = CInt(pos.y + (47 + 18) * ScreenZoom) + 2

            UI_QuestBook.MouseInput(MOUSE.Left, InputTypes.DoubleClick)

            Assert.Empty(QuestLog)
            Assert.Equal(0, SavedQuestList()(1))
        Finally
            QuestTabSelected = 0
            FontData(1).Font = New Byte(255) {}
        End Try
    End Sub

    ''' <summary>A press on the quest book's completed tab (227) shows the completed quests.</summary>
    <Fact>
    Public Sub BookCompletedTabShowsTheCompletedQuests()
        GraphicFiles(13).Max = 1                   ' the button sprite the layout uses
        Dim tab = GetButtonPosition(UIEnum.QUESTBOOK, 227)
        GlobalX = tab.x + 5 : GlobalY = tab.y + 5

        UI_QuestBook.MouseInput(MOUSE.Left, InputTypes.MouseDown)
        UI_QuestBook.MouseInput(MOUSE.Left, InputTypes.MouseUp)

        Assert.Equal(2, CInt(QuestTabSelected))
        QuestTabSelected = 0
    End Sub

    ''' <summary>A press on the ranking window's Quest tab (233) shows the quest ranking.</summary>
    <Fact>
    Public Sub RankingQuestTabShowsTheQuestRanking()
        GraphicFiles(13).Max = 1
        RankTab = MyRankType.Level : RankSubTab = 2              ' as opening the window leaves them
        Dim tab = GetButtonPosition(UIEnum.RANK, 233)
        GlobalX = tab.x + 5 : GlobalY = tab.y + 5

        Input_Rank(MOUSE.Left, InputTypes.MouseDown)
        Input_Rank(MOUSE.Left, InputTypes.MouseUp)

        Assert.Equal(MyRankType.Quest, CType(RankTab, MyRankType))
        RankTab = MyRankType.Level
    End Sub

    ''' <summary>The level ranking the server sends fills the ranking window's Level tab.</summary>
    <Fact>
    Public Sub LevelRankingFillsTheLevelTab()
        Dim rows = Enumerable.Range(1, 10).SelectMany(Function(i) RankRow(If(i = 1, "Rook", ""), If(i = 1, 3, 0))).ToArray()
        Receive(ServerPackets.SPlayerRank, CByte(0), False, False, -1S, rows)

        Assert.Equal("Rook", PlayerRank.Rank(0).Players(1).Name)
        Assert.Equal(3, PlayerRank.Rank(0).Players(1).IntValue)
    End Sub

    ''' <summary>The event ranking the server sends opens the event window with its list.</summary>
    <Fact>
    Public Sub EventRankingOpensTheEventWindow()
        Using b As New ByteBuffer
            b.WriteByte(1) : b.WriteInteger(0) : b.WriteString("Spring quests")
            For i = 1 To 10
                b.WriteString(If(i = 1, "Quill", "")) : b.WriteByte(2) : b.WriteUShort(1) : b.WriteLong(If(i = 1, 2, 0))
            Next
            Receive(ServerPackets.SEventRank, b.ToArray())
        End Using
        Try
            Assert.True(GUIWindow(UIEnum.EVENTS).Visible)
            Assert.Equal("Quill", Events.Players(1).name)
            Assert.Equal(2L, Events.Players(1).score)
        Finally
            GUIWindow(UIEnum.EVENTS).Visible = False
        End Try
    End Sub

    Private Shared Function RankRow(name As String, level As Integer) As Byte()
        Using b As New ByteBuffer
            b.WriteString(name)
            For e = 0 To 16
                b.WriteUShort(0) : b.WriteString("")
            Next
            b.WriteUShort(CUShort(level)) : b.WriteByte(2) : b.WriteUShort(1) : b.WriteString("") : b.WriteUShort(5)
            b.WriteInteger(level) : b.WriteLong(0)
            Return b.ToArray()
        End Using
    End Function
End Class
