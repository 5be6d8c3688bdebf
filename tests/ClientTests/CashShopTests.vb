Imports Xunit
Imports ORPGClient

''' <summary>
''' The cash shop, coupon and cash inventory jobs through the client's own code: the server's messages
''' go through its dispatch (HandleData), and what the client sends is read back at this end of its
''' connection.
''' </summary>
Public Class CashShopTests
    Implements IClassFixture(Of ServerEnd)

    Private ReadOnly server As ServerEnd
    ''' <summary>
    ''' These are item numbers placed in the cash inventory; the constructor clears both records and
    ''' gives them types 1 and 2.
    ''' </summary>
    Private Const Sword As UShort = 3, Armor As UShort = 4

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this setup runs before every test, while the
    ''' one ServerEnd fixture is shared by all of them.
    ''' </summary>
    Public Sub New(server As ServerEnd)
        Me.server = server
        StartInTheGame()
        MyIndex = 1
        ClearPlayer(1)                                      ' as the player's data (SPlayerData) leaves it
        Player(1).SetName("Sella") : Player(1).SetClass(1)
        ClearItem(0) : ClearItem(Sword) : ClearItem(Armor)
        Item(Sword).Type = 1 : Item(Armor).Type = 2
        MyPlayer.cooldown.inventory.consumable = True
        server.Skip()
    End Sub

    ''' <summary>The cash inventory slot (1-80) or cash equipment slot (1-12) under the cursor.</summary>
    Private Sub PointAt(slot As Integer, Optional equipment As Boolean = False)
        Dim w = GUIWindow(UIEnum.CASHINVENTORY)
        If equipment Then
            ' Equipment cells are 38 pixels each way, three to a row. Slot 7 gives column 0, row
            ' 2, so X is w.X + CashEquipLeft + 1 and Y is w.Y + CashEquipTop + 77.
            GlobalX = w.X + CashEquipLeft + 38 * ((slot - 1) Mod 3) + 1 : GlobalY = w.Y + CashEquipTop + 38 * ((slot - 1) \ 3) + 1
        Else
            ' Inventory cells are 40 wide and 38 high, eight to a row. Slot 3 gives column 2, row
            ' 0, so X is w.X + CashInvLeft + 81; the +1 keeps the point inside the cell.
            GlobalX = w.X + CashInvLeft + 40 * ((slot - 1) Mod 8) + 1 : GlobalY = w.Y + CashInvTop + 38 * ((slot - 1) \ 8) + 1
        End If
    End Sub

    Private Shared Function CashSlot(slot As UShort, num As UShort) As Object()
        ' The message holds the slot, the item, then the eight bytes of a Long that is 1 when an
        ' item is given and 0 when the slot is emptied.
        Return {slot, num, BitConverter.GetBytes(CLng(If(num > 0, 1, 0)))}
    End Function

    <Fact>
    Public Sub CashShopFromTheServerSellsOnlyForEnoughPoints()
        ' The Long 300 is the points price the buy below is checked against; entry 1 holds Armor,
        ' and the zeros after it fill the rest of the message.
        Dim shop As New List(Of Object) From {1US, 1US, "Armor", 1, 1, Armor, BitConverter.GetBytes(1L), BitConverter.GetBytes(300L)}
        shop.AddRange(Enumerable.Repeat(Of Object)(0US, 8))
        shop.AddRange(Enumerable.Repeat(Of Object)(CByte(0), 48))
        shop.AddRange({CByte(0), 0US, CByte(0), "500 points", "4.99", 0US})
        Try
            Receive(ServerPackets.SOpenCashShop, shop.ToArray())
            Assert.True(InCashShop)
            CashCategory = 2 : CashSubCategory = 1            ' Equipments: cash shop 1
            Assert.Equal(Armor, GetCashShopEntry(1).Item)
            ' With 100 coins against a price of 300, the first buy is stopped by the client; after
            ' 500 coins arrive, the same buy goes out as CBuyItem.
            Receive(ServerPackets.Coins, 100)

            BuyItem(True, 1, 1)                             ' 300 points: refused by the client itself
            Assert.Equal(CInt(CouponAlert.NotEnough), UI_Coupon)
            Receive(ServerPackets.Coins, 500)
            BuyItem(True, 1, 1)

            Dim sent = server.Expect(ClientPackets.CBuyItem)
            Assert.True(sent.ReadBoolean())
            Assert.Equal(1US, sent.ReadUShort())
            Assert.Equal(1, sent.ReadInteger())
            SendCashShopUI(False)
            Assert.False(server.Expect(ClientPackets.UICashShop).ReadBoolean())
            Receive(ServerPackets.SClose, CUShort(UIEnum.CASHSHOP), 0, "")
            Assert.False(InCashShop)
        Finally
            ' The shop, coupon and coin values are module state that the other tests see too, so
            ' they are put back whether or not an assertion failed.
            CashCategory = 1 : CashSubCategory = 1 : WaitingCoupon = False : UI_Coupon = 0
            InCashShop = False : CurGUI = 0 : PlayerCoins = 0
            If GUIWindow(UIEnum.CASHSHOP).Visible Then GUIAction(UIEnum.CASHSHOP, False, False)
        End Try
    End Sub

    <Fact>
    Public Sub CouponGoesOutOnlyWithACodeOfSixteenOrSeventeenLetters()
        CashShopPopUpType = 1 : GUIWindow(UIEnum.CASHPOPUP).Visible = True
        Try
            Send_Coupon("ABC")                              ' refused by the client itself
            Assert.Equal(CInt(CouponAlert.Wrong), UI_Coupon)
            WaitingCoupon = False

            ' This code has 16 letters, so unlike ABC it is sent, upper-cased, as the Coupon
            ' message.
            Send_Coupon("welcome0points01")

            Assert.Equal("WELCOME0POINTS01", server.Expect(ClientPackets.Coupon).ReadString())
            Receive(ServerPackets.SCouponReady, CByte(CouponAlert.Completed), 200)
            Assert.Equal(200, UI_CouponValue)
        Finally
            CashShopPopUpType = 0 : GUIWindow(UIEnum.CASHPOPUP).Visible = False
            WaitingCoupon = False : UI_Coupon = 0 : UI_CouponValue = 0
        End Try
    End Sub

    <Fact>
    Public Sub CashItemDoubleClickedIsWornUnlessItsClassMayNot()
        Receive(ServerPackets.SCashInvUpdate, CashSlot(3, Armor))
        Receive(ServerPackets.SCashInvUpdate, CashSlot(4, Sword))
        ' This requirement makes the double click on Armor in slot 3 stop at the client; the Sword
        ' in slot 4 is then used.
        Item(Armor).ClassReq(1) = 1                         ' not for class 1, the player's
        PointAt(3)
        CashInventory_DoubleClick()                         ' refused by the client itself
        PointAt(4)

        CashInventory_DoubleClick()

        Assert.Equal(4US, server.Expect(ClientPackets.UseCashItem).ReadUShort())
        ' Both slots are emptied again so the shared cash inventory holds nothing for the next
        ' test.
        Receive(ServerPackets.SCashInvUpdate, CashSlot(3, 0))
        Receive(ServerPackets.SCashInvUpdate, CashSlot(4, 0))
        MyPlayer.cooldown.inventory.consumable = True
    End Sub

    <Fact>
    Public Sub WornCashItemDoubleClickedIsTakenOff()
        Dim worn As New List(Of Object)
        For i = 1 To 16
            worn.AddRange({0US, 0US, CByte(0)})
            ' Each of the 16 slots has two UShorts and a Byte, and each of the first 12 has one
            ' more UShort. Those 12 are the cash equipment, where slot 7 holds Armor.
            If i < 13 Then worn.Add(If(i = 7, Armor, 0US))
        Next
        Receive(ServerPackets.SPlayerWornEq, worn.ToArray())
        PointAt(8, True)
        CashInventory_DoubleClick()                         ' an empty slot: nothing is sent
        PointAt(7, True)

        CashInventory_DoubleClick()

        Dim sent = server.Expect(ClientPackets.CUnequip)
        Assert.True(sent.ReadBoolean())
        Assert.Equal(CByte(7), sent.ReadByte())
        SetPlayerCashEquipment(MyIndex, 0, 7)
    End Sub

    <Fact>
    Public Sub CashItemDraggedToAnotherSlotSwapsAndNotOntoItself()
        Receive(ServerPackets.SCashInvUpdate, CashSlot(1, Armor))
        PointAt(1)
        ' Argument 1 takes the slot under the cursor, and 2 releases it over the slot the cursor
        ' is on at that moment.
        Input_ShopInventory(MOUSE.Left, 1)
        Input_ShopInventory(MOUSE.Left, 2)                  ' dropped where it was: nothing is sent
        Input_ShopInventory(MOUSE.Left, 1)
        PointAt(3)

        Input_ShopInventory(MOUSE.Left, 2)

        Dim sent = server.Expect(ClientPackets.SwapSlots)
        Assert.Equal(1US, sent.ReadUShort())
        Assert.Equal(3US, sent.ReadUShort())
        Assert.Equal(CByte(UIEnum.CASHINVENTORY), sent.ReadByte())
        Assert.Equal(0, CInt(DragCashInv))
        Receive(ServerPackets.SCashInvUpdate, CashSlot(1, 0))
    End Sub
End Class
