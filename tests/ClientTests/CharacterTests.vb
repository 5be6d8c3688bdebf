Imports Xunit
Imports ORPGClient

''' <summary>
''' The inventory, character window and spell jobs through the client's own code: the server's
''' messages go through its dispatch (HandleData), the windows get the mouse at their slots, and
''' what the client sends is read back at this end of its connection.
''' </summary>
Public Class CharacterTests
    Implements IClassFixture(Of ServerEnd)

    Private ReadOnly server As ServerEnd
    Private Const Potion As UShort = 1
    Private Const Sword As UShort = 3

    Public Sub New(server As ServerEnd)
        Me.server = server
        StartInTheGame()
        MyIndex = 1
        ClearPlayer(MyIndex)                                     ' as the player's data (SPlayerData) leaves it
        CurrencyMenu = 0
    End Sub

    ''' <summary>
    ''' The item records (written by the client's own ItemData, as the item editor saves them) and
    ''' the bag arrive in SItemData and SPlayerDataType; the bag then holds them.
    ''' </summary>
    <Fact>
    Public Sub ItemRecordsAndBagFromTheServerFillTheInventory()
        GiveBag()

        Assert.Equal("Red Potion", Item(Potion).Name)
        Assert.Equal(30, Item(Potion).VitalMode(0))
        Assert.Equal(Potion, PlayerInv(1).id)
        Assert.Equal(5US, PlayerInv(1).value)
        Assert.Equal(Sword, PlayerInv(2).id)
    End Sub

    ''' <summary>Dragging bag slot 1 onto slot 9 sends the swap of the inventory (5); a drop on its own slot sends nothing.</summary>
    <Fact>
    Public Sub DraggingOneBagSlotOntoAnotherSendsTheSwap()
        GiveBag()
        GUIWindow(UIEnum.INVENTORY).Visible = True

        MouseAt(InvSlot(1)) : Input_Inventory(MOUSE.Left, InputTypes.MouseDown)
        Input_Inventory(MOUSE.Left, InputTypes.MouseUp)          ' back on its own slot
        MouseAt(InvSlot(1)) : Input_Inventory(MOUSE.Left, InputTypes.MouseDown)
        MouseAt(InvSlot(9)) : Input_Inventory(MOUSE.Left, InputTypes.MouseUp)

        Dim sent = server.NextSent()
        Assert.Equal(CLng(ClientPackets.SwapSlots), sent.ReadLong())
        Assert.Equal(1, CInt(sent.ReadUShort()))
        Assert.Equal(9, CInt(sent.ReadUShort()))
        Assert.Equal(CByte(UIEnum.INVENTORY), sent.ReadByte())
    End Sub

    ''' <summary>
    ''' A stat button of the character window opens the amount dialog; an empty amount (0) sends
    ''' nothing, and 2 of the 3 points sends the training of that stat.
    ''' </summary>
    <Fact>
    Public Sub StatPointsGoThroughTheAmountDialog()
        Receive(ServerPackets.SPlayerStats, CUShort(MyIndex), 2US, 5US, 8US, 4US, 8US, 3US, 3US)
        GUIWindow(UIEnum.CHARACTER).Visible = True
        GraphicFiles(13).Max = 1                                 ' the button sprite start-up finds
        Dim button = GUIWindow(UIEnum.CHARACTER).button(2)                  ' button 50: the second stat
        MouseAt(New Vector2(GUIWindow(UIEnum.CHARACTER).X + Buttons(button).X + 5, GUIWindow(UIEnum.CHARACTER).Y + Buttons(button).Y + 5))
        Input_Character(MOUSE.Left, InputTypes.MouseDown)
        Input_Character(MOUSE.Left, InputTypes.MouseUp)
        Assert.Equal(9, CInt(CurrencyMenu))

        textCurrency = ""
        AcceptCurrency()                                         ' 0: refused here
        CurrencyMenu = 9
        textCurrency = "2"
        AcceptCurrency()

        Dim sent = server.NextSent()
        Assert.Equal(CLng(ClientPackets.CTrainStat), sent.ReadLong())
        Assert.Equal(CByte(GetStatType(1)), sent.ReadByte())
        Assert.True(sent.ReadBoolean())
        Assert.Equal(2, sent.ReadInteger())
    End Sub

    ''' <summary>The worn sword (SPlayerWornEq) is taken off by a double click on its slot.</summary>
    <Fact>
    Public Sub DoubleClickOnAWornItemSendsTheUnequip()
        GiveBag()
        Dim worn As New ByteBuffer
        For i = 1 To 16
            worn.WriteUShort(If(i = Equipment.Weapon, Sword, 0US))
            worn.WriteUShort(If(i = Equipment.Weapon, 1US, 0US))
            worn.WriteByte(0)
            If i < 13 Then worn.WriteUShort(0)
        Next
        Receive(ServerPackets.SPlayerWornEq, worn.ToArray())
        Dim w = GUIWindow(UIEnum.CHARACTER)
        MouseAt(New Vector2(w.X + 122 + 36 + 5, w.Y + 95 + 36 + 5))   ' slot 6, the weapon

        Character_DoubleClick()

        Dim sent = server.NextSent()
        Assert.Equal(CLng(ClientPackets.CUnequip), sent.ReadLong())
        Assert.False(sent.ReadBoolean())
        Assert.Equal(CByte(Equipment.Weapon), sent.ReadByte())
    End Sub

    ''' <summary>The server's cooldown for a cast (SCooldown, in seconds) holds the spell slot until it has run out.</summary>
    <Fact>
    Public Sub CooldownFromTheServerHoldsTheSpellSlotForItsSeconds()
        GraphicFiles(MyTexture.spell).Max = 1                    ' the spell icon start-up finds
        PlayerSpells(1).Spell = 1
        Try
            Receive(ServerPackets.SCooldown, CByte(1), 1US, 3US, False)
            Dim start = SpellCD(1).CDTimer + Ping

            SpellLogic(start + 2999)
            Assert.True(SpellCD(1).CDTimer > 0)
            SpellLogic(start + 3001)
            Assert.Equal(0, CInt(SpellCD(1).CDTimer))
        Finally
            GraphicFiles(MyTexture.spell).Max = 0
            PlayerSpells(1).Spell = 0
        End Try
    End Sub

    ''' <summary>
    ''' An inventory slot dropped on the hotbar's second row (entry 5 of page 1) sends #71 with entry 4;
    ''' a release that is on no page button leaves the page as it is.
    ''' </summary>
    <Fact>
    Public Sub DraggingABagSlotOntoTheHotbarSendsTheChange()
        GiveBag()
        GUIWindow(UIEnum.INVENTORY).Visible = True
        CPlayer.hotbar.selected = 0

        MouseAt(InvSlot(1)) : Input_Inventory(MOUSE.Left, InputTypes.MouseDown)
        Dim bar = GetUIPos(UIEnum.HOTBAR, False)
        MouseAt(New Vector2(bar.x + 4 + 5, bar.y + 54 + 5))
        Input_Hotbar(MOUSE.Left, 2)

        Dim sent = server.Expect(ClientPackets.CHotbarChange)
        Assert.Equal(4, CInt(sent.ReadSByte()))
        Assert.Equal(1, CInt(sent.ReadByte()))
        Assert.Equal(1, CInt(sent.ReadUShort()))
        Assert.Equal(0, CInt(CPlayer.hotbar.selected))
    End Sub

    ''' <summary>The HP potion key uses the first bag slot holding a consumable (type 17) that heals HP.</summary>
    <Fact>
    Public Sub HpPotionKeyUsesTheFirstHealingConsumable()
        GiveBag()
        MyPlayer.cooldown.inventory.consumable = True

        UseConsumable(Vitals.HP)

        Dim sent = server.Expect(ClientPackets.CUseItem)
        Assert.Equal(1, CInt(sent.ReadByte()))
    End Sub

    ''' <summary>
    ''' Info in the right-click menu of another player asks the server for that player's profile (#107);
    ''' the answer (#130) opens the profile.
    ''' </summary>
    <Fact>
    Public Sub PlayerMenuInfoOpensTheChosenPlayersProfile()
        ClearPlayer(2) : Player(2).Name = "Byron" : Player(2).Pos = New Vector2(10, 7)
        If Player_HighIndex < 2 Then Player_HighIndex = 2
        RightPlayer_SelectedPlayer = "Byron"
        GraphicFiles(13).Max = 1
        GUIWindow(UIEnum.RIGHTPLAYER).X = 100 : GUIWindow(UIEnum.RIGHTPLAYER).Y = 100
        Dim info = GetButtonPosition(UIEnum.RIGHTPLAYER, GUIWindow(UIEnum.RIGHTPLAYER).button(1))
        MouseAt(New Vector2(info.x + 5, info.y + 5))

        Input_RightPlayer(MOUSE.Left, 1)
        Input_RightPlayer(MOUSE.Left, 2)

        Dim sent = server.Expect(ClientPackets.GetPlayerInfo)
        Assert.Equal(2, CInt(sent.ReadUShort()))
        Assert.Equal(10, CInt(sent.ReadByte()))
        Assert.Equal(7, CInt(sent.ReadByte()))

        Dim known = Classes, answer As New List(Of Object) From {2US}
        For i = 0 To 6 : answer.Add(0US) : answer.Add("") : Next
        answer.Add(False)
        Classes = New ClassRec(1) {} : Classes(1).Sprite = {New ClassSpriteRec} : Classes(1).Hair = {New ClassSpriteRec}
        Player(2).SetClass(1)                                    ' a class without sprites, as SClassesData leaves it
        ReDim Tex_UI(233)                                        ' the profile loads its window sprite (178)
        Try
            Receive(ServerPackets.SPlayerInfoGet, answer.ToArray())
            Assert.True(GUIWindow(UIEnum.PLAYERINFO).Visible)
        Finally
            Classes = known : GUIWindow(UIEnum.PLAYERINFO).Visible = False
        End Try
    End Sub

    ''' <summary>
    ''' A gift (script 5) opens the friend prompt and is not used; OK before a friend is picked sends
    ''' nothing; with the friend's name clicked, OK sends #120 with that friend and the bag slot.
    ''' </summary>
    <Fact>
    Public Sub GiftGoesToTheFriendPickedInThePrompt()
        Dim screen As New PressedScreen
        GameWindow = New SFML.Graphics.RenderWindow(screen.Handle)
        ClearItem(7) : Item(7).Type = ItemType.Scripted : Item(7).scriptnum = 5
        Moral(Map.Moral).bool(_MapMoralBool._canUseItem) = True
        MyPlayer.cooldown.inventory.consumable = True
        CPlayer.friends.allFriends(1).name = "Byron" : CPlayer.friends.allFriends(1).Class = 1
        GraphicFiles(13).Max = 1
        Try
            Assert.False(CanUseItem(7, 7))
            Dim w = GetUIPos(UIEnum.FRIENDSELECTIONPROMPT), ok = Buttons(GUIWindow(UIEnum.FRIENDSELECTIONPROMPT).button(1))
            For Each pick In {False, True}
                If pick Then                                     ' the first friend's name
                    curCursor = New GCursor(w.x + 25, w.y + 43 + 5, 0, 0)
                    MouseAt(New Vector2(curCursor.x, curCursor.y)) : screen.Press()
                End If
                MouseAt(New Vector2(w.x + ok.X + 5, w.y + ok.Y + 5))
                GUI_MouseDown(UIEnum.FRIENDSELECTIONPROMPT, MOUSE.Left)
                screen.Press()
            Next

            Dim sent = server.NextSent()
            Assert.Equal(CLng(ClientPackets.CFriendSelectionFromPrompt), sent.ReadLong())
            Assert.Equal("Byron", sent.ReadString())
            Assert.Equal(7, CInt(sent.ReadUShort()))
            Assert.False(GUIWindow(UIEnum.FRIENDSELECTIONPROMPT).Visible)
        Finally
            CloseUI(UIEnum.FRIENDSELECTIONPROMPT)
            Moral(Map.Moral).bool(_MapMoralBool._canUseItem) = False
            CPlayer.friends.allFriends(1) = Nothing : ClearItem(7)
            GameWindow = Nothing
        End Try
    End Sub

    ''' <summary>The game screen: a press on it reaches the SFML window's handlers.</summary>
    Private Class PressedScreen
        Inherits System.Windows.Forms.Control
        Public Sub Press()
            OnMouseDown(New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 1, 0, 0, 0))
            GameWindow.DispatchEvents()
        End Sub
    End Class

    ''' <summary>Potion (stackable, 30 HP) and sword records, then bag slot 1: 5 potions, slot 2: the sword.</summary>
    Private Shared Sub GiveBag()
        ClearItem(Potion) : ClearItem(Sword)
        Item(Potion).Name = "Red Potion" : Item(Potion).Type = ItemType.Potion : Item(Potion).Stackable = True : Item(Potion).VitalMode(0) = 30
        Item(Sword).Name = "Wooden Sword" : Item(Sword).Type = ItemType.Weapon
        Dim records As New ByteBuffer
        records.WriteUShort(2)
        For Each id In {Potion, Sword}
            records.WriteUShort(id)
            ItemData(records, id, True)
        Next
        records.WriteUShort(0)                                   ' random items
        For i = 1 To 28 : records.WriteUShort(0) : records.WriteUShort(0) : Next
        ClearItem(Potion) : ClearItem(Sword)
        Receive(ServerPackets.SItemData, Compress(records.ToArray()))

        Dim bag As New ByteBuffer
        bag.WriteUShort(CUShort(MyIndex)) : bag.WriteByte(PACKAGE_TYPE.YourSaveGD) : bag.WriteUShort(0)
        For i = 1 To 49
            Dim id = If(i = 1, Potion, If(i = 2, Sword, 0US))
            bag.WriteUShort(id)
            If id > 0 Then bag.WriteUShort(If(i = 1, 5US, 1US)) : bag.WriteByte(0)
        Next
        bag.WriteLong(0) : bag.WriteLong(0)
        Receive(ServerPackets.SPlayerDataType, bag.ToArray())
    End Sub

    Private Shared Function InvSlot(n As Integer) As Vector2
        With GUIWindow(UIEnum.INVENTORY)
            Return New Vector2(.X + 13 + 36 * ((n - 1) Mod 7) + 5, .Y + 39 + 36 * ((n - 1) \ 7) + 5)
        End With
    End Function

    Private Shared Sub MouseAt(p As Vector2)
        GlobalX = p.x
        GlobalY = p.y
    End Sub

End Class
