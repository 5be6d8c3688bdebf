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

    <Fact>
    Public Sub DailyCheckIsTakenOnceADay()
        DailyCheck(2).num = Potion : DailyCheck(2).value = 2
        Receive(ServerPackets.SDailyCheck, Dates(Date.Today, 1, Date.Today))
        TryDailyCheck()                            ' taken today already: refused by the client itself
        Threading.Thread.Sleep(100)
        Assert.Equal(0, server.Peer.Available)
        Receive(ServerPackets.SDailyCheck, Dates(Date.Today.AddDays(-1), 1, Date.Today.AddDays(-1)))

        TryDailyCheck()

        Dim sent = server.Expect(ClientPackets.CButton)
        Assert.Equal(CUShort(UIEnum.NEWSPAPER), sent.ReadUShort())
        Assert.Equal(CByte(1), sent.ReadByte())
    End Sub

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
