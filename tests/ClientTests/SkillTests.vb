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
        ElseIf window = UIEnum.PROFESSION Then
            Input_Profession(MOUSE.Left, InputTypes.MouseDown) : Input_Profession(MOUSE.Left, InputTypes.MouseUp)
        Else
            Input_Combo(MOUSE.Left, InputTypes.MouseDown) : Input_Combo(MOUSE.Left, InputTypes.MouseUp)
        End If
    End Sub

    Private Shared Sub MouseAt(x As Integer, y As Integer)
        GlobalX = x
        GlobalY = y
    End Sub

End Class
