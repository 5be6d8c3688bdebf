Imports Xunit
Imports ORPGClient

''' <summary>
''' The crafting, spell combo, achievement and profession jobs through the client's own code: the server's messages go
''' through its dispatch (HandleData), the windows get the mouse at their slots and buttons, and
''' what the client sends is read back at this end of its connection.
''' </summary>
Public Class SkillTests
    Implements IClassFixture(Of ServerEnd)

    Private ReadOnly server As ServerEnd
    Private Const Ore As UShort = 6
    Private Const Sword As UShort = 3

    Public Sub New(server As ServerEnd)
        Me.server = server
        StartInTheGame()
        MyIndex = 1
        GraphicFiles(13).Max = 1                                 ' the button sprite start-up finds
        CurrencyMenu = 0
    End Sub

    ''' <summary>
    ''' A known recipe (SUpdateCrafting, SPlayerCrafting) of three ores: with two in the bag the
    ''' craft button sends nothing; with three it sends the craft of that recipe, once.
    ''' </summary>
    <Fact>
    Public Sub CraftButtonSendsTheSelectedRecipeOnlyWithTheIngredients()
        ClearItem(Ore) : ClearItem(Sword)
        Item(Ore).Stackable = True
        Receive(ServerPackets.SUpdateCrafting, 1US, "Wooden Sword", "", Ore, 3, 0US, 0, 0US, 0, Sword, 1)
        Receive(ServerPackets.SPlayerCrafting, 1US, 1US, True)
        Receive(ServerPackets.SPlayerInvUpdate, CByte(4), Ore, 2US, CByte(0), False)
        GUIWindow(UIEnum.CRAFT).Visible = True
        MouseAt(GUIWindow(UIEnum.CRAFT).X + 14 + 5, GUIWindow(UIEnum.CRAFT).Y + 42 + 5)   ' the first recipe
        Input_Crafting(MOUSE.Left, InputTypes.MouseDown)
        Assert.Equal(1, CraftingSelectedIndex)

        ClickButton(UIEnum.CRAFT, 1)                             ' two ores: refused here
        Receive(ServerPackets.SPlayerInvUpdate, CByte(4), Ore, 3US, CByte(0), False)
        ClickButton(UIEnum.CRAFT, 1)

        Dim sent = server.NextSent()
        Assert.Equal(CLng(ClientPackets.CSendCrafting), sent.ReadLong())
        Assert.Equal(1US, sent.ReadUShort())
        Assert.Equal(1US, sent.ReadUShort())
        Threading.Thread.Sleep(100)
        Assert.Equal(0, server.Peer.Available)                   ' the refused craft sent nothing
        GUIWindow(UIEnum.CRAFT).Visible = False
    End Sub

    ''' <summary>
    ''' The combo (SCombo) saved unchanged sends nothing; a grid spell dragged onto the second
    ''' combo slot and saved sends the three spells.
    ''' </summary>
    <Fact>
    Public Sub ComboDraggedFromTheGridIsSaved()
        Receive(ServerPackets.SCombo, CByte(3), Enumerable.Range(0, 18).SelectMany(Function(i) BitConverter.GetBytes(CUShort(If(i < 3, 3 - i, 0)))).ToArray(), 3US, 2US, 1US)
        Dim w = GUIWindow(UIEnum.COMBO)
        GUIWindow(UIEnum.COMBO).Visible = True

        ClickButton(UIEnum.COMBO, 1)                             ' nothing changed: nothing sent
        MouseAt(w.X + 19 + 5, w.Y + 179 + 5)                     ' grid slot 1 (spell 3)
        Input_Combo(MOUSE.Left, InputTypes.MouseDown)
        MouseAt(w.X + 59 + 2 * 36 + 5, w.Y + 67 + 5)             ' combo slot 2
        Input_Combo(MOUSE.Left, InputTypes.MouseUp)
        ClickButton(UIEnum.COMBO, 1)

        Dim sent = server.NextSent()
        Assert.Equal(CLng(ClientPackets.CSaveCombo), sent.ReadLong())
        Assert.Equal(New UShort() {3, 3, 1}, New UShort() {sent.ReadUShort(), sent.ReadUShort(), sent.ReadUShort()})
        GUIWindow(UIEnum.COMBO).Visible = False
    End Sub

    ''' <summary>
    ''' Two achievements (SAwards), the first completed and the second at level 1 of 2
    ''' (SPlayerUpdateAchievement): clicking the second sends nothing; clicking the first asks to
    ''' add it to the favourites.
    ''' </summary>
    <Fact>
    Public Sub CompletedAchievementClickedBecomesAFavourite()
        Receive(ServerPackets.SAwards, 1US, "First Steps", "", "", False, CByte(0), CByte(1), 1US, 100, CByte(5), 10)
        Receive(ServerPackets.SAwards, 2US, "Hunter", "", "", False, CByte(0), CByte(2), 2US, 10, CByte(5), 10, 3US, 50, CByte(10), 20)
        Receive(ServerPackets.SPlayerUpdateAchievement, 1US, 10US, 1US, 100, "1/12/2026", False)
        Receive(ServerPackets.SPlayerUpdateAchievement, 2US, 10US, 1US, 10, "1/12/2026", False)
        Dim w = GUIWindow(UIEnum.ACHIEVEMENTS)
        GUIWindow(UIEnum.ACHIEVEMENTS).Visible = True

        MouseAt(w.X + 26 + 274 + 5, w.Y + 54 + 5)                ' the second: not completed
        Input_Achievement(MOUSE.Left, InputTypes.MouseDown)
        MouseAt(w.X + 26 + 5, w.Y + 54 + 5)                      ' the first
        Input_Achievement(MOUSE.Left, InputTypes.MouseDown)

        Dim sent = server.NextSent()
        Assert.Equal(CLng(ClientPackets.FavAwards), sent.ReadLong())
        Assert.True(sent.ReadBoolean())
        Assert.Equal(1US, sent.ReadUShort())
        Threading.Thread.Sleep(100)
        Assert.Equal(0, server.Peer.Available)                   ' the second sent nothing
        GUIWindow(UIEnum.ACHIEVEMENTS).Visible = False
        SelectedAwardSlot = 0
    End Sub

    ''' <summary>
    ''' Upgrade 0 of the second profession, max level 1: selected in the profession window and
    ''' trained, it sends CTrainStat of that profession; once the stand-in's SPlayerDataType
    ''' (YourProfessionsGD) puts it at 1 of 1, the same click sends nothing.
    ''' </summary>
    <Fact>
    Public Sub ProfessionUpgradeIsTrainedUpToItsMaxLevel()
        ClearPlayerCache()
        Profession(1).Upgrade(0).MaxLevel = 1
        Receive(ServerPackets.SPlayerDataType, 1US, CByte(PACKAGE_TYPE.YourProfessionsGD), 0US, Professions(0))
        GUIWindow(UIEnum.PROFESSION).Visible = True

        ClickButton(UIEnum.PROFESSION, 3)                        ' button 314: the second profession
        Assert.Equal(CByte(1), SelectedProfession)
        ClickButton(UIEnum.PROFESSION, 1)                        ' button 234: train upgrade 0
        Dim sent = server.NextSent()
        Assert.Equal(CLng(ClientPackets.CTrainStat), sent.ReadLong())
        Assert.Equal(New Object() {CByte(0), False, 1, CByte(1)}, New Object() {sent.ReadByte(), sent.ReadBoolean(), sent.ReadInteger(), sent.ReadByte()})

        Receive(ServerPackets.SPlayerDataType, 1US, CByte(PACKAGE_TYPE.YourProfessionsGD), 0US, Professions(1))
        Assert.Equal(1US, PlayerProfession(1).upgrade(0))
        ClickButton(UIEnum.PROFESSION, 1)                        ' at its max level: nothing sent
        Threading.Thread.Sleep(100)
        Assert.Equal(0, server.Peer.Available)
        GUIWindow(UIEnum.PROFESSION).Visible = False
        SelectedProfession = 0
    End Sub

    ''' <summary>The mouse on an upgrade's icon in the profession window draws its description under the shipped labels (716, 717).</summary>
    <Fact>
    Public Sub ProfessionUpgradeDescriptionDrawsItsLabels()
        LoadShippedTexts()
        Receive(ServerPackets.SPlayerDataType, 1US, CByte(PACKAGE_TYPE.YourProfessionsGD), 0US, Professions(0))
        curCursor = New GCursor(400, 300, 0, 0)                  ' as the game window's mouse move sets it
        Dim kept = Options.Lang
        For Each code In {"EN", "ES"}
            Options.Lang = code
            DrawUpgradeDesc(1)
        Next
        Options.Lang = kept
    End Sub

    ''' <summary>
    ''' A forge shop (type 2) sends its recipe with SOpenShop and the forge opens at it (SOpenUI): with
    ''' three of the four ores the Forge button does not start; with four it does, and the full bar
    ''' sends ForgeAction.
    ''' </summary>
    <Fact>
    Public Sub ForgeStartsOnlyWithTheIngredientsAndSendsTheAction()
        Dim tutorial = PlayerVars(PlayerVariable.Tutorial), shopSlot = SelectedShopSlot
        ClearItem(Ore) : Item(Ore).Stackable = True
        ClearShop(2) : Shop(2).Type = ShopType.Forge : Shop(2).TradeItem(1).Item = 9 : Shop(2).TradeItem(1).ItemValue = 1   ' as SUpdateShop leaves it
        PlayerVars(PlayerVariable.Tutorial) = 1
        Dim recipe As New List(Of Object) From {2US, 0US, 0US, "Wooden Sword", Sword, BitConverter.GetBytes(1L), 0, Ore, 4}
        For i = 2 To 10 : recipe.AddRange({0US, 0}) : Next
        Try
            Receive(ServerPackets.SOpenShop, recipe.ToArray())
            Close_Shop(False)
            Receive(ServerPackets.SOpenUI, CUShort(UIEnum.FORGE), 1, "")
            Assert.Equal(Ore, Forge(1).requirement(1).num)
            Receive(ServerPackets.SPlayerInvUpdate, CByte(4), Ore, 3US, CByte(0), False)
            ClickButton(UIEnum.FORGE, 1)
            Assert.False(ForgeActive)
            Receive(ServerPackets.SPlayerInvUpdate, CByte(4), Ore, 4US, CByte(0), False)
            ClickButton(UIEnum.FORGE, 1)
            Assert.True(ForgeActive)

            ForgeTimer = 30 : Send_ForgeAction()                 ' the game loop's, when the bar is full
            Dim sent = server.Expect(ClientPackets.ForgeAction)
            Assert.Equal(30, CInt(sent.ReadByte()))
        Finally
            Close_Forge(False, True)
            PlayerVars(PlayerVariable.Tutorial) = tutorial : SelectedShopSlot = shopSlot : ClearShop(2)
        End Try
    End Sub

    ''' <summary>
    ''' The bestiary stays shut until the player's first card (SPlayerDataType YourCardGD, all 255
    ''' levels) is held; then it opens on the cards of SUpdateCard, and only a held card is selected.
    ''' </summary>
    <Fact>
    Public Sub BestiaryShowsOnlyTheHeldCards()
        Receive(ServerPackets.SUpdateCard, 1, "Wolf", "", 44, 0, 0, 0, 0, 1)
        Receive(ServerPackets.SUpdateCard, 2, "Training dummy", "", 42, 0, 0, 0, 0, 2)
        Dim levels = New Byte(509) {}
        Try
            Receive(ServerPackets.SPlayerDataType, 1US, CByte(PACKAGE_TYPE.YourCardGD), 0US, levels)
            GUIAction(UIEnum.BESTIARY)                           ' the Bestiary key: no card yet
            Assert.False(GUIWindow(UIEnum.BESTIARY).Visible)
            levels(0) = 1 : levels(508) = 3                      ' card 1 at level 1, card 255 at 3
            Receive(ServerPackets.SPlayerDataType, 1US, CByte(PACKAGE_TYPE.YourCardGD), 0US, levels)
            Assert.Equal(CByte(3), PlayerCards(255).Level)
            GUIAction(UIEnum.BESTIARY)
            Assert.True(GUIWindow(UIEnum.BESTIARY).Visible)

            Dim w = GUIWindow(UIEnum.BESTIARY)
            MouseAt(w.X + 10 + 37 + 5, w.Y + 39 + 5)             ' card 2: not held
            Input_Card(MOUSE.Left, 1)
            Assert.Equal(0, CardSelectedIndex)
            MouseAt(w.X + 10 + 5, w.Y + 39 + 5)                  ' card 1
            Input_Card(MOUSE.Left, 1)
            Assert.Equal(1, CardSelectedIndex)
            Assert.Equal(44, Card(CardSelectedIndex).Num)
        Finally
            GUIAction(UIEnum.BESTIARY, True)
            CardSelectedIndex = 0
            Array.Clear(PlayerCards, 0, PlayerCards.Length)
        End Try
    End Sub

    ''' <summary>
    ''' The master skill window opened by the stand-in (SOpenUI) at a master spell of three star
    ''' items, a held card and 5 points: with a star missing from the bag its learn button sends
    ''' nothing; with the three it sends CButton(MASTERSKILL, 1); SClose shuts the window.
    ''' </summary>
    <Fact>
    Public Sub MasterSkillIsLearntOnlyWithTheThreeStars()
        ClearSpell(10)
        Spell(10).Int(MySpellInt.Master) = 7 : Spell(10).Int(MySpellInt.MasterCard) = 1
        Spell(10).Int(MySpellInt.MasterAP) = 5 : Spell(10).Int(MySpellInt.MasterStar) = 12
        PlayerCards(1).Level = 1
        Receive(ServerPackets.SPlayerUpdateAchievement, 1US, 10US, 1US, 100, "1/12/2026", False)
        Try
            Receive(ServerPackets.SOpenUI, CUShort(UIEnum.MASTERSKILL), 10, "")
            Assert.True(GUIWindow(UIEnum.MASTERSKILL).Visible)
            Receive(ServerPackets.SPlayerInvUpdate, CByte(10), 12US, 1US, CByte(0), False)
            Receive(ServerPackets.SPlayerInvUpdate, CByte(11), 13US, 1US, CByte(0), False)
            ClickButton(UIEnum.MASTERSKILL, 1)                   ' the third star missing: refused
            Receive(ServerPackets.SPlayerInvUpdate, CByte(12), 14US, 1US, CByte(0), False)
            ClickButton(UIEnum.MASTERSKILL, 1)

            Dim sent = server.NextSent()
            Assert.Equal(CLng(ClientPackets.CButton), sent.ReadLong())
            Assert.Equal(New Integer() {UIEnum.MASTERSKILL, 1, 0}, New Integer() {sent.ReadUShort(), sent.ReadByte(), sent.ReadInteger()})
            Threading.Thread.Sleep(100)
            Assert.Equal(0, server.Peer.Available)               ' the refused learn sent nothing
            Receive(ServerPackets.SClose, CUShort(UIEnum.MASTERSKILL), 0, "")
            Assert.False(GUIWindow(UIEnum.MASTERSKILL).Visible)
            Assert.Equal(0, MasterSkill)
        Finally
            If GUIWindow(UIEnum.MASTERSKILL).Visible Then GUIAction(UIEnum.MASTERSKILL, True)
            MasterSkill = 0 : PlayerCards(1).Level = 0 : ClearSpell(10)
            For slot As Byte = 10 To 12 : Receive(ServerPackets.SPlayerInvUpdate, slot, 0US, False) : Next
        End Try
    End Sub

    ''' <summary>
    ''' A Hunter's window (shown by SLoginOk's class byte) with arrows in the first quiver slot
    ''' (SArrow): a right click on the empty second slot sends nothing; on the first it sends
    ''' CButton(HUNTER, 0, slot 0). The click goes through the game's mouse routing.
    ''' </summary>
    <Fact>
    Public Sub HunterQuiverSlotIsTakenOutByARightClick()
        Dim cls = Player(MyIndex).GetClass(), classes = Max_Classes
        Max_Classes = 6                                          ' as SClassesData leaves it
        Dim w = GUIWindow(UIEnum.HUNTER)
        Try
            Receive(ServerPackets.SLoginOk, 1US, CByte(4))
            Assert.True(GUIWindow(UIEnum.HUNTER).Visible)
            Player(MyIndex).SetClass(4)                          ' as SPlayerData leaves it
            Receive(ServerPackets.SArrow, 11US, 30, 0US, 0, 0US, 0, 0US, 0)
            MouseAt(w.X + 11 + 34 + 5, w.Y + 2 + 5)                ' the empty second slot
            HandleMouseDown(2)
            MouseAt(w.X + 11 + 5, w.Y + 2 + 5)                     ' the first
            HandleMouseDown(2)

            Dim sent = server.NextSent()
            Assert.Equal(CLng(ClientPackets.CButton), sent.ReadLong())
            Assert.Equal(New Integer() {UIEnum.HUNTER, 0, 0}, New Integer() {sent.ReadUShort(), sent.ReadByte(), sent.ReadInteger()})
            Threading.Thread.Sleep(100)
            Assert.Equal(0, server.Peer.Available)                 ' the empty slot sent nothing
        Finally
            GUIWindow(UIEnum.HUNTER).Visible = False
            Player(MyIndex).SetClass(cls) : Max_Classes = classes
            Receive(ServerPackets.SArrow, 0US, 0, 0US, 0, 0US, 0, 0US, 0)
        End Try
    End Sub

    ''' <summary>
    ''' The Stalker's master cards (PlayerMaster) in their window: a card of rarity 0 dragged onto
    ''' slot 4 (rarity 1 only) sends nothing; dragged onto slot 2 it sends SwapSlots of the window.
    ''' </summary>
    <Fact>
    Public Sub MasterCardIsSwappedOnlyIntoASlotOfItsRarity()
        ClearItem(20)
        Dim slots = New Byte(59) {}
        slots(0) = 20
        Dim w = GUIWindow(UIEnum.MASTER)
        Try
            Receive(ServerPackets.PlayerMaster, 0US, slots)
            GUIAction(UIEnum.MASTER)                             ' the Stalker's class key
            For Each target In {4, 2}
                MouseAt(w.X + 25 + 5, w.Y + 56 + 5)              ' slot 1
                Input_Master(MOUSE.Left, InputTypes.MouseDown)
                MouseAt(w.X + 25 + 41 * (target - 1) + 5, w.Y + 56 + 5)
                Input_Master(MOUSE.Left, InputTypes.MouseUp)
            Next

            Dim sent = server.NextSent()
            Assert.Equal(CLng(ClientPackets.SwapSlots), sent.ReadLong())
            Assert.Equal(New Integer() {1, 2, UIEnum.MASTER}, New Integer() {sent.ReadUShort(), sent.ReadUShort(), sent.ReadByte()})
            Threading.Thread.Sleep(100)
            Assert.Equal(0, server.Peer.Available)               ' slot 4 refused it
        Finally
            GUIAction(UIEnum.MASTER, True)
            DragMaster = 0
            Array.Clear(PlayerMaster, 0, PlayerMaster.Length)
        End Try
    End Sub

    ''' <summary>
    ''' A Mage's window (shown by SLoginOk's class byte) with two elements (SPlayerElement): a click
    ''' on the third place selects nothing; on the second element it selects it for the game loop's
    ''' CSelected. The clicks go through the game's mouse routing.
    ''' </summary>
    <Fact>
    Public Sub MageElementClickedIsSelectedForTheServer()
        Dim cls = Player(MyIndex).GetClass(), classes = Max_Classes
        Max_Classes = 6                                          ' as SClassesData leaves it
        Dim w = GUIWindow(UIEnum.MAGE)
        Try
            Receive(ServerPackets.SLoginOk, 1US, CByte(3))
            Assert.True(GUIWindow(UIEnum.MAGE).Visible)
            Player(MyIndex).SetClass(3)                          ' as SPlayerData leaves it
            Receive(ServerPackets.SPlayerElement, 0US, CByte(2), 1US, 1US, 2US, 2US)
            Selected = 1
            MouseAt(w.X + 88 + 5, w.Y + 49 + 5)                  ' the third place: no element
            HandleMouseDown(1)
            Assert.False(SaveSelected)
            MouseAt(w.X + 10 + 5, w.Y + 49 + 5)                  ' the second element
            HandleMouseDown(1)
            Assert.Equal(2, CInt(Selected))
            Assert.True(SaveSelected)
        Finally
            GUIWindow(UIEnum.MAGE).Visible = False
            Player(MyIndex).SetClass(cls) : Max_Classes = classes
            Receive(ServerPackets.SPlayerElement, 0US, CByte(0))
            Array.Clear(PlayerElement, 0, PlayerElement.Length)
            Selected = 0 : SaveSelected = False
        End Try
    End Sub

    ''' <summary>
    ''' The Mage's elements window (the class key) with two elements: a click on the third selects
    ''' nothing, on the first it selects it; its close box closes the window.
    ''' </summary>
    <Fact>
    Public Sub ElementsWindowSelectsOnlyAHeldElement()
        Dim w = GUIWindow(UIEnum.ELEMENTS)
        Try
            Receive(ServerPackets.SPlayerElement, 0US, CByte(2), 1US, 1US, 2US, 2US)
            GUIAction(UIEnum.ELEMENTS)
            Selected = 2
            MouseAt(w.X + 26 + 68 + 5, w.Y + 40 + 5)             ' the third
            Input_Elements(MOUSE.Left, InputTypes.MouseDown)
            Assert.Equal(2, CInt(Selected))
            MouseAt(w.X + 26 + 5, w.Y + 40 + 5)                  ' the first
            Input_Elements(MOUSE.Left, InputTypes.MouseDown)
            Assert.Equal(1, CInt(Selected))
            MouseAt(w.X + w.CloseX + 5, w.Y + w.CloseY + 5)
            Input_Elements(MOUSE.Left, InputTypes.MouseUp)
            Assert.False(GUIWindow(UIEnum.ELEMENTS).Visible)
        Finally
            GUIWindow(UIEnum.ELEMENTS).Visible = False
            Receive(ServerPackets.SPlayerElement, 0US, CByte(0))
            Array.Clear(PlayerElement, 0, PlayerElement.Length)
            Selected = 0
        End Try
    End Sub

    ''' <summary>The six professions (level 1, 2 points) with upgrade 0 of the second at upgrade.</summary>
    Private Shared Function Professions(upgrade As UShort) As Byte()
        Dim bytes As New List(Of Byte)
        For i = 0 To 5
            bytes.AddRange(BitConverter.GetBytes(1S))            ' level: a byte goes as two
            bytes.AddRange(BitConverter.GetBytes(0UI))
            bytes.AddRange(BitConverter.GetBytes(2US))
            bytes.AddRange(BitConverter.GetBytes(0UL))
            For u = 0 To 9
                bytes.AddRange(BitConverter.GetBytes(If(i = 1 AndAlso u = 0, upgrade, 0US)))
            Next
        Next
        Return bytes.ToArray()
    End Function

    ''' <summary>Presses and releases the window's button n, through the window's input.</summary>
    Private Shared Sub ClickButton(window As UIEnum, n As Integer)
        Dim b = Buttons(GUIWindow(window).button(n))
        MouseAt(GUIWindow(window).X + b.X + 5, GUIWindow(window).Y + b.Y + 5)
        If window = UIEnum.CRAFT Then
            Input_Crafting(MOUSE.Left, InputTypes.MouseDown) : Input_Crafting(MOUSE.Left, InputTypes.MouseUp)
        ElseIf window = UIEnum.FORGE Then
            Input_Forge(MOUSE.Left, InputTypes.MouseDown) : Input_Forge(MOUSE.Left, InputTypes.MouseUp)
        ElseIf window = UIEnum.PROFESSION Then
            Input_Profession(MOUSE.Left, InputTypes.MouseDown) : Input_Profession(MOUSE.Left, InputTypes.MouseUp)
        ElseIf window = UIEnum.MASTERSKILL Then
            Input_MasterSkill(MOUSE.Left, InputTypes.MouseDown) : Input_MasterSkill(MOUSE.Left, InputTypes.MouseUp)
        Else
            Input_Combo(MOUSE.Left, InputTypes.MouseDown) : Input_Combo(MOUSE.Left, InputTypes.MouseUp)
        End If
    End Sub

    Private Shared Sub MouseAt(x As Integer, y As Integer)
        GlobalX = x
        GlobalY = y
    End Sub

End Class
