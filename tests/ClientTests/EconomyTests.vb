Imports Xunit
Imports ORPGClient

''' <summary>
''' The shop, bank and trade jobs through the client's own code: the server's messages go through
''' its dispatch (HandleData), and what the client sends is read back at this end of its connection.
''' </summary>
Public Class EconomyTests
    Implements IClassFixture(Of ServerEnd)

    Private ReadOnly server As ServerEnd
    Private Const Gold As UShort = 1                ' the money: the client keeps item 1 as its skull count
    Private Const Potion As UShort = 8

    Public Sub New(server As ServerEnd)
        Me.server = server
        StartInTheGame()
        MyIndex = 1
        ReDim Tex_UI(233)                          ' the window sprites the bank and trade windows load
        Item(Gold).Name = "Gold"
        Item(Gold).Stackable = True
        ClearItem(0)                               ' no item: the empty store listings read it
    End Sub

    <Fact>
    Public Sub ShopBuyIsPaidFromTheGoldCountAndRefusedWithTooLittle()
        ClearItem(Potion) : ClearItem(Gold) : ClearShop(1)
        Item(Potion).Stackable = True
        Shop(1).TradeItem(1).Item = Potion : Shop(1).TradeItem(1).ItemValue = 1
        Shop(1).TradeItem(1).CostItem = Gold : Shop(1).TradeItem(1).CostValue = 5
        Receive(ServerPackets.SSkulls, BitConverter.GetBytes(12L), BitConverter.GetBytes(0L), False, CByte(0), CByte(0), 0)   ' 12 gold, no bag slot
        InShop = 1 : SelectedShopSlot = 1

        BuyItem(False, 1, 3)                       ' 15 gold: refused by the client itself
        BuyItem(False, 1, 2)

        Dim sent = server.Expect(ClientPackets.CBuyItem)
        Assert.False(sent.ReadBoolean())
        Assert.Equal(1US, sent.ReadUShort())
        Assert.Equal(2, sent.ReadInteger())
        Close_Shop(True)
        Assert.Equal(CLng(ClientPackets.CloseShop), server.NextSent().ReadLong())
        Assert.Equal(0, InShop)
    End Sub

    ''' <summary>In a shop an item's description labels its required level with the shipped texts (59, and 682 for a mastery item), in English and Spanish, without an error.</summary>
    <Fact>
    Public Sub ShopItemDescriptionDrawsTheRequiredLevelLabel()
        LoadShippedTexts()
        Dim errors = IO.Path.Combine(GetAppPath(), "logs", "errors.txt")
        Dim logged = If(IO.File.Exists(errors), IO.File.ReadAllText(errors).Length, 0)
        ClearItem(Potion) : Item(Potion).Type = ItemType.Arrow : Item(Potion).LevelReq = 3    ' a type drawn without a frame sprite
        Dim kept = Options.Lang
        InShop = 1
        Try
            For Each code In {"EN", "ES"}
                Options.Lang = code
                Item(Potion).Rarity = ItemRarity.normal : DrawItemDescription(Potion, 100, 100, 1)
                Item(Potion).Rarity = ItemRarity.mastery : DrawItemDescription(Potion, 100, 100, 1)
            Next
        Finally
            Options.Lang = kept : InShop = 0 : ClearItem(Potion)
        End Try

        Assert.DoesNotContain("DrawItemDescription", If(IO.File.Exists(errors), IO.File.ReadAllText(errors).Substring(logged), ""))
    End Sub

    <Fact>
    Public Sub BankSentByTheServerOpensAndDepositSendsTheBagSlot()
        Receive(ServerPackets.SBank, 0US, 0US, Enumerable.Range(1, 64).SelectMany(Function(i) Slot(0, 0, i)).ToArray())
        Assert.True(InBank)
        Receive(ServerPackets.SPlayerInvUpdate, CByte(3), 4US, 1US, CByte(0), False)
        SelectedInvSlot = 3

        TryDepositItem(False)

        Dim sent = server.NextSent()
        Assert.Equal(CLng(ClientPackets.CDepositItem), sent.ReadLong())
        Assert.Equal(CByte(3), sent.ReadByte())
        Assert.Equal(1L, sent.ReadLong())
        Send_CloseBank()
        Assert.Equal(CLng(ClientPackets.CCloseBank), server.NextSent().ReadLong())
        Receive(ServerPackets.SClose, CUShort(UIEnum.BANK), 0, "")
        Assert.False(InBank)
    End Sub

    <Fact>
    Public Sub TradeAcceptedOnceIsNotSentAgain()
        Player(2).Name = "Byron"
        Receive(ServerPackets.SOpenUI, CUShort(UIEnum.TRADE), 2, "")
        Assert.True(InTrade)
        Assert.Equal("Byron", Tradername)

        AcceptTrade()
        Assert.Equal(CLng(ClientPackets.CAcceptTrade), server.NextSent().ReadLong())
        Receive(ServerPackets.STradeStatus, "Sella", CByte(2))
        AcceptTrade()
        DeclineTrade()

        Assert.Equal(CLng(ClientPackets.CDeclineTrade), server.NextSent().ReadLong())
        Receive(ServerPackets.SClose, CUShort(UIEnum.TRADE), 0, "")
        Assert.False(InTrade)
    End Sub

    <Fact>
    Public Sub TradeRequestGoesOutOnlyWhereTheMapMoralAllowsTrade()
        Map.MaxX = 19 : Map.MaxY = 14 : CurX = 10 : CurY = 6
        Map.Moral = 1 : dialogueIndex = 0 : InTrade = False
        Moral(1).bool(_MapMoralBool.trade) = False
        SendTradeRequest(2)                        ' refused by the client itself
        Moral(1).bool(_MapMoralBool.trade) = True

        SendTradeRequest(2)

        Dim sent = server.NextSent()
        Assert.Equal(CLng(ClientPackets.CTradeRequest), sent.ReadLong())
        Assert.Equal(2US, sent.ReadUShort())
    End Sub

    <Fact>
    Public Sub DoubleClickInTheBagOffersTheItemAndOpensNoGoldPrompt()
        Const Sword As UShort = 3
        ClearItem(Sword)
        Receive(ServerPackets.SSkulls, BitConverter.GetBytes(50L), BitConverter.GetBytes(0L), False, CByte(0), CByte(0), 0)
        Receive(ServerPackets.SPlayerInvUpdate, CByte(3), Sword, 1US, CByte(0), False)
        Receive(ServerPackets.SOpenUI, CUShort(UIEnum.TRADE), 2, "")
        GlobalX = GUIWindow(UIEnum.INVENTORY).X + 13 + 2 * 36 + 1     ' bag slot 3
        GlobalY = GUIWindow(UIEnum.INVENTORY).Y + 39 + 1
        CurrencyMenu = 0 : DragInvSlotNum = 0

        Input_Inventory(MOUSE.Left, 2)             ' the mouse-up of the first click
        Assert.Equal(0, CInt(CurrencyMenu))
        Inventory_DoubleClick()

        Dim sent = server.NextSent()
        Assert.Equal(CLng(ClientPackets.CTradeItem), sent.ReadLong())
        Assert.Equal(CByte(3), sent.ReadByte())
        Assert.Equal(0L, sent.ReadLong())          ' an item that does not stack
        Receive(ServerPackets.SClose, CUShort(UIEnum.TRADE), 0, "")
    End Sub

    ''' <summary>In a trade the gold button offers gold: #64 with the amount; the offers of both sides come back in #56.</summary>
    <Fact>
    Public Sub GoldOfferedInATradeIsSentWithItsAmountAndBothOffersAreShown()
        Receive(ServerPackets.SSkulls, BitConverter.GetBytes(50L), BitConverter.GetBytes(0L), False, CByte(0), CByte(0), 0)
        Receive(ServerPackets.SOpenUI, CUShort(UIEnum.TRADE), 2, "")
        Click(UIEnum.INVENTORY, 5, AddressOf Input_Inventory)     ' the gold button (483)
        textCurrency = "40" : AcceptCurrency()

        Dim sent = server.Expect(ClientPackets.CTradeItem)
        Assert.Equal(CByte(0), sent.ReadByte())
        Assert.Equal(40L, sent.ReadLong())
        Assert.True(sent.ReadBoolean())
        Dim offers As New ByteBuffer
        For i = 1 To 2 * MaxTrade                                 ' no items on either side
            offers.WriteUShort(0) : offers.WriteInteger(0) : offers.WriteByte(0)
        Next
        For Each amount In {40L, 10L, 0L, 0L}                     ' gold (own, the other's), then bronze
            offers.WriteLong(amount)
        Next
        Receive(ServerPackets.STradeUpdate, offers.ToArray())
        Assert.Equal(40L, CLng(tradeYourSkull(0)))
        Assert.Equal(10L, CLng(tradeTheirSkull(0)))
        Receive(ServerPackets.SClose, CUShort(UIEnum.TRADE), 0, "")
    End Sub

    <Fact>
    Public Sub TradeInvitationIsAnsweredWithItsTypeOnEscape()
        dialogueIndex = 0
        Receive(ServerPackets.SPlayerInvite, CByte(3), "Sella")
        Assert.Equal(1, dialogueIndex)
        CurGUI = UIEnum.CUSTOMDIALOGUE

        Input_EscapeKey()

        Dim sent = server.NextSent()
        Assert.Equal(CLng(ClientPackets.ReplyPlayerInvitation), sent.ReadLong())
        Assert.Equal(CByte(3), sent.ReadByte())
        Assert.False(sent.ReadBoolean())
    End Sub

    ''' <summary>The newspaper's daily-check button opens the window; its claim button and close box are clicked where the shipped layout places them. A second claim in a day is refused in words.</summary>
    <Fact>
    Public Sub DailyCheckIsTakenOnceADay()
        LoadShippedTexts()
        DailyCheck(2).num = Potion : DailyCheck(2).value = 2
        MenuGUIs = 11                              ' the game screen
        Click(UIEnum.NEWSPAPER, 5, AddressOf Input_Newspaper)     ' the newspaper's daily-check button
        Dim claim = GetButtonPosition(UIEnum.DAILYCHECK, GUIWindow(UIEnum.DAILYCHECK).button(1))
        Receive(ServerPackets.SDailyCheck, Dates(Date.Today, 1, Date.Today))
        ClickAt(claim.x + 5, claim.y + 5)          ' taken today already: refused by the client itself
        Threading.Thread.Sleep(100)
        Assert.Equal(0, server.Peer.Available)
        Assert.Equal(GetText(461), LogMsg(1).Msg)     ' the refusal's words in the chat
        Assert.NotEmpty(LogMsg(1).Msg)
        Receive(ServerPackets.SDailyCheck, Dates(Date.Today.AddDays(-1), 1, Date.Today.AddDays(-1)))

        ClickAt(claim.x + 5, claim.y + 5)

        Dim sent = server.Expect(ClientPackets.CButton)
        Assert.Equal(CUShort(UIEnum.NEWSPAPER), sent.ReadUShort())
        Assert.Equal(CByte(1), sent.ReadByte())
        Dim window = GetUIPos(UIEnum.DAILYCHECK)
        ClickAt(window.x + GUIWindow(UIEnum.DAILYCHECK).CloseX + 5, window.y + GUIWindow(UIEnum.DAILYCHECK).CloseY + 5)
        Assert.False(GUIWindow(UIEnum.DAILYCHECK).Visible)
    End Sub

    ''' <summary>The mouse on the first reward, in the daily-check window and then in the newspaper, draws its description there (its frame sprite is drawn).</summary>
    <Fact>
    Public Sub MouseOnARewardDrawsItsDescriptionInEachWindow()
        Dim frame As New SFML.Graphics.Texture(300, 436)             ' the description's frame: each draw sets its smoothing off
        Tex_UI(146).graphic.texture = frame
        ClearItem(Potion) : Item(Potion).Type = ItemType.Potion : DailyCheck(1).num = Potion
        Dim level = Player(MyIndex).GetLevel
        Player(MyIndex).SetLevel(10)                                  ' below level 2 a tutorial box stands instead
        MenuGUIs = 11
        Using screen As New PictureBox
            GameWindow = New SFML.Graphics.RenderWindow(screen.Handle)
            Try
                For Each reward In {(UIEnum.DAILYCHECK, 23, 65), (UIEnum.NEWSPAPER, 23, 283)}
                    GUIAction(reward.Item1)
                    frame.Smooth = True
                    Dim window = GetUIPos(reward.Item1)
                    MoveMouseTo(window.x + reward.Item2 + 10, window.y + reward.Item3 + 10)
                    DrawDescription()
                    Assert.False(frame.Smooth, reward.Item1.ToString())
                Next
            Finally
                GUIAction(UIEnum.NEWSPAPER, True) : GUIAction(UIEnum.DAILYCHECK, True)
                GameWindow = Nothing : Tex_UI(146).graphic.texture = Nothing : Player(MyIndex).SetLevel(level)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub NewspaperLinkGoesThroughTheUrlPromptAndAnEmptyEventLinkOpensNothing()
        Newspaper.Url = "http://news.example/a" : Newspaper.EventUrl = ""
        Click(UIEnum.NEWSPAPER, 4, AddressOf Input_Newspaper)     ' the event link: none was sent
        Assert.False(GUIWindow(UIEnum.URL).Visible)

        Click(UIEnum.NEWSPAPER, 2, AddressOf Input_Newspaper)

        Assert.True(GUIWindow(UIEnum.URL).Visible)
        Assert.Equal("http://news.example/a", PromotionURL)
        Click(UIEnum.URL, 2, AddressOf Input_Url)                 ' close: nothing is opened
        Assert.False(GUIWindow(UIEnum.URL).Visible)
        Assert.Null(PromotionURL)
    End Sub

    <Fact>
    Public Sub PlayerStoreItemIsSetWithItsAmountAndPriceAndShownToItsVendor()
        ClearItem(Potion)
        Item(Potion).Stackable = True
        Receive(ServerPackets.SPlayerInvUpdate, CByte(1), Potion, 7US, CByte(0), False)
        ReDim PlayerStoreData(4)                   ' no listings yet, as the join sends them
        UI_PlayerStore.Open(4)
        UI_PlayerStore.Update(MyIndex, "", 0, PlayerStoreData)
        GUIWindow(UIEnum.INVENTORY).Visible = True
        Try
            Input_SellItem(1, True)                              ' the bag slot's amount, then its price
            textCurrency = "3" : AcceptCurrency()
            textCurrency = "5" : AcceptCurrency()

            Dim sent = server.Expect(ClientPackets.CSetPlayerStoreItem)
            Assert.Equal(CByte(0), sent.ReadByte())
            Assert.True(sent.ReadBoolean())
            Assert.Equal(CByte(1), sent.ReadByte())
            Assert.Equal(3US, sent.ReadUShort())
            Assert.Equal(5UI, sent.ReadUInteger())
            Dim slot = GUIWindow(UIEnum.PLAYERSTORE).button(4)
            Assert.True(CanDrawButton(UIEnum.PLAYERSTORE, slot))      ' the vendor sees only the listed slots
            Assert.False(CanDrawButton(UIEnum.PLAYERSTORE, slot + 1))
        Finally
            UI_PlayerStore.Close(True)
            GUIWindow(UIEnum.INVENTORY).Visible = False
            ReDim PlayerStoreData(4)
        End Try
    End Sub

    <Fact>
    Public Sub PlayerStoreFromTheServerSellsTheAmountAskedAndRefusesTooLittleGold()
        ClearItem(Potion)
        Item(Potion).Stackable = True
        Player(2).Name = "Sella"
        Receive(ServerPackets.SSkulls, BitConverter.GetBytes(12L), BitConverter.GetBytes(0L), False, CByte(0), CByte(0), 0)
        Receive(ServerPackets.SOpenPlayerStore, 2US, False, "Potions", 28800, Listing(Potion, 3, 5), Listing(Potion, 1, 500),
                Listing(0, 0, 0), Listing(0, 0, 0), Listing(0, 0, 0))
        Assert.True(GUIWindow(UIEnum.PLAYERSTORE).Visible)
        Assert.Equal("Potions", Player(2).Temp.store.Title)
        Click(UIEnum.PLAYERSTORE, 5, AddressOf InputUI_PlayerStore)   ' 500 gold: refused by the client itself

        Click(UIEnum.PLAYERSTORE, 4, AddressOf InputUI_PlayerStore)
        textCurrency = "2" : AcceptCurrency()

        Dim sent = server.Expect(ClientPackets.CButton)
        Assert.Equal(CUShort(UIEnum.PLAYERSTORE), sent.ReadUShort())
        Assert.Equal(CByte(1), sent.ReadByte())
        Assert.Equal(0, sent.ReadInteger())
        Assert.Equal(2US, sent.ReadUShort())
        Receive(ServerPackets.SClose, CUShort(UIEnum.PLAYERSTORE), 0, "")
        Assert.False(GUIWindow(UIEnum.PLAYERSTORE).Visible)
    End Sub

    <Fact>
    Public Sub PinIsWornOnlyWhenOwnedAndTheServerShowsItOnThePlayer()
        Pins(0).Item = Potion : Pins(1).Item = 3
        Receive(ServerPackets.SPlayerDataType, 1US, CByte(PACKAGE_TYPE.YourPinGD), 0US,
                Enumerable.Range(0, 51).Select(Function(i) CByte(If(i = 0, 1, 0))).SelectMany(Function(v) {v, CByte(0)}).ToArray())
        Try
            UI_Pins.PinSelectedIndex = 2               ' not owned: refused by the client itself
            Click(UIEnum.PINS, 1, AddressOf UI_Pins.Input)
            UI_Pins.PinSelectedIndex = 1
            Click(UIEnum.PINS, 1, AddressOf UI_Pins.Input)

            Dim sent = server.Expect(ClientPackets.CButton)
            Assert.Equal(CUShort(UIEnum.PINS), sent.ReadUShort())
            Assert.Equal(CByte(1), sent.ReadByte())
            Assert.Equal(0, sent.ReadInteger())
            Receive(ServerPackets.SPlayerCurrent, 1US, 1US, 0US, CByte(0))
            Assert.Equal(1, CInt(Player(1).Pin))
        Finally
            UI_Pins.PinSelectedIndex = 0
            Player(1).Pin = 0
        End Try
    End Sub

    ''' <summary>Presses and releases the left button on a window's button slot, as a click does.</summary>
    Private Shared Sub Click(window As UIEnum, slot As Integer, input As Action(Of Byte, Byte))
        GraphicFiles(13).Max = 1                   ' the button sprite the layout uses
        Dim p = GetButtonPosition(window, GUIWindow(window).button(slot))
        GlobalX = p.x + 5
        GlobalY = p.y + 5
        input(1, 1)
        input(1, 2)
    End Sub

    Private Shared Function Listing(num As UShort, value As UShort, price As UInteger) As Byte()
        Dim b As New ByteBuffer
        b.WriteUShort(num)
        If num > 0 Then b.WriteUShort(value) : b.WriteByte(0)
        b.WriteUInteger(price)
        Return b.ToArray()
    End Function

    Private Shared Function Dates(taken As Date, count As Byte, start As Date) As Byte()
        Dim b As New ByteBuffer
        b.WriteDate(taken)
        b.WriteByte(count)
        b.WriteDate(start)
        Return b.ToArray()
    End Function

    Private Shared Function Slot(num As UShort, value As UShort, index As Integer) As Byte()
        Dim b As New ByteBuffer
        b.WriteUShort(num)
        b.WriteUShort(value)
        b.WriteByte(CByte(index))
        Return b.ToArray()
    End Function

End Class
