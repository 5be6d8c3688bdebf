Imports Xunit
Imports ORPGClient

''' <summary>
''' The server-saved editors through the client's own code: a record is written by the client's
''' XxxData sub as its save message carries it, and what the server sends back goes through the
''' client's dispatch (HandleData) into its update handlers.
''' </summary>
Public Class AdminTests

    Public Sub New()
        InitRedim()
        InitMessages()
    End Sub

    ''' <summary>The highest projectile (100) and recipe (255) numbers the editors save are kept when they come back.</summary>
    <Fact>
    Public Sub LastProjectileAndRecipeNumbersAreKept()
        Dim projectile As New ByteBuffer
        projectile.WriteString("Arrow")
        For Each v In {5US, 2US}                      ' damage, picture
            projectile.WriteUShort(v)
        Next
        projectile.WriteByte(6)                       ' range
        projectile.WriteUShort(3) : projectile.WriteUShort(0) : projectile.WriteBoolean(False)
        For i = 0 To 4
            projectile.WriteInteger(0)
        Next
        Dim recipe As New ByteBuffer
        recipe.WriteString("Nails") : recipe.WriteString("Iron into nails")
        For i = 1 To 3
            recipe.WriteUShort(6) : recipe.WriteInteger(2)
        Next
        recipe.WriteUShort(8) : recipe.WriteInteger(10)

        Receive(ServerPackets.SUpdateProjectil, CUShort(MAX_PROJECTILES), projectile.ToArray())
        Receive(ServerPackets.SUpdateCrafting, CUShort(MAX_CRAFTING), recipe.ToArray())

        Assert.Equal("Arrow", Projectil(MAX_PROJECTILES).Name)
        Assert.Equal("Nails", Crafting(MAX_CRAFTING).Name)
        Assert.Equal(10, Crafting(MAX_CRAFTING).RewardVal)
    End Sub

    ''' <summary>An effect (animation) the editor saves comes back into a cleared record, as in the game data at the join.</summary>
    <Fact>
    Public Sub SavedAnimationIsReadIntoAClearedRecord()
        ClearAnimation(3)
        Animation(3).Name = "Spark"
        Animation(3).layer(1).color = "255;0;0;255;"
        Dim record As Byte()
        Using b As New ByteBuffer
            AnimationData(b, 3, True)                 ' what CSaveAnimation carries after the id
            record = b.ToArray()
        End Using
        ClearAnimation(3)

        Receive(ServerPackets.SUpdateAnimation, 3, record)

        Assert.Equal("Spark", Animation(3).Name)
        Assert.Equal("255;0;0;255;", Animation(3).layer(1).color)
    End Sub

    ''' <summary>
    ''' The staff editors are made with the record that another editor left in EditorIndex: under Mono their designers'
    ''' slot bars change value while the form is made, and the bars' handlers must not read that record then.
    ''' </summary>
    <Fact>
    Public Sub EditorsAreMadeAfterAnotherEditorLeftItsIndex()
        EditorIndex = 5
        ClearCrafting(5) : ClearMapTopo(5) : ClearResource(5)
        Crafting(5).ItemReq(1) = 7                    ' the recipe and topo combos hold 3 entries until the editor fills them
        MapTopo(5).Item(1) = 7
        Resource(5).reward.all(1).id = MAX_ITEMS + 1
        Dim editors As System.Windows.Forms.Form() = {New frmEditor_Crafting, New frmEditor_MapTopo, New frmResource, New frmNpc, New frmEditor_UI, New frmEditor_Lights, New frmEditor_MapAnimation}
        For Each made In editors
            made.Dispose()
        Next
    End Sub

    ''' <summary>The map editor sends only the tiles that are not plain floor, each with its place and type, and a warp with its place to go.</summary>
    <Fact>
    Public Sub MapEditorSendsItsChangedTiles()
        MyIndex = 1
        Player(MyIndex).SetMap(4)
        ClearMap()
        Map.Name = "Meadow"
        Map.MaxX = 2
        Map.MaxY = 2
        ReDim Map.Tile(2, 2)
        Map.Tile(1, 2).Type = TileType.Warp
        Map.Tile(1, 2).Data1 = 2
        Map.Tile(1, 2).Data3 = 5

        Using b As New ByteBuffer
            b.WriteBytes(ServerMapData())
            Assert.Equal(4, b.ReadUShort())
            Assert.Equal("Meadow", b.ReadString())
            b.ReadString()
            For i = 1 To 2                            ' size
                b.ReadByte()
            Next
            b.ReadBytes(4 * 12 + 2 + 4 * 5 + 2)       ' revision .. parallax type
            b.ReadString()                            ' ambience
            b.ReadBytes(4 * 3 + 8 * 5)                ' night, instances, condition, puzzle, drill, offset
            Assert.Equal(1, b.ReadInteger())          ' one tile
            Dim place = b.ReadVector2()
            Assert.Equal(1, CInt(place.x))
            Assert.Equal(2, CInt(place.y))
            b.ReadByte()                              ' direction block
            Assert.Equal(CInt(TileType.Warp), CInt(b.ReadByte()))
            Assert.Equal({2, 0, 5}, {b.ReadInteger(), b.ReadInteger(), b.ReadInteger()})
        End Using
    End Sub
End Class

''' <summary>The admin panel's tasks and lists through the client's own code, over the client's connection.</summary>
Public Class AdminPanelTests
    Implements IClassFixture(Of ServerEnd)

    Private ReadOnly server As ServerEnd

    Public Sub New(server As ServerEnd)
        Me.server = server
        InitRedim()
        InitMessages()
        MyIndex = 1
        ClearPlayer(1)
        Player(1).access = 4
        server.Skip()
    End Sub

    ''' <summary>Warp Map sends AdminTask 5 with the map and the place; a map out of 1-300 is refused and nothing is sent.</summary>
    <Fact>
    Public Sub WarpMapSendsTheTaskAndRefusesAMapOutOfRange()
        Dim click = GetType(frmEditor_Admin).GetMethod("btnAdminWarpMap_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Using panel As New frmEditor_Admin
            panel.txtAdminMap.Text = "999"
            click.Invoke(panel, {Nothing, EventArgs.Empty})
            panel.txtAdminMap.Text = "2"
            panel.txtAdminPos.Text = "3,4"
            click.Invoke(panel, {Nothing, EventArgs.Empty})
        End Using

        Dim task = server.NextSent()                 ' the first message sent is the task for map 2
        Assert.Equal(CLng(ClientPackets.AdminTask), task.ReadLong())
        Assert.Equal(5, CInt(task.ReadByte()))
        Assert.Equal(2, task.ReadInteger())
        Assert.Equal("3,4", task.ReadString())
    End Sub

    ''' <summary>The condition editor's Save sends each changed condition, then the 100 condition variables once.</summary>
    <Fact>
    Public Sub ConditionSaveSendsTheChangedConditionThenTheVariables()
        ClearCondition(3)
        Condition(3).Name = "Door opens"
        Condition_Changed(3) = True
        ConditionVars(2) = "DoorOpen"
        SaveEditorData(EDITOR_CONDITION, True)

        Assert.Equal(3, server.Expect(ClientPackets.CSaveCondition).ReadInteger())
        Dim vars = server.Expect(ClientPackets.CSaveConditionVar, ClientPackets.CSaveCondition)
        vars.ReadString()
        Assert.Equal("DoorOpen", vars.ReadString())
        ConditionVars(2) = ""
    End Sub

    ''' <summary>
    ''' Each other server-saved editor's Save sends its changed record. Most come back as sent (the server
    ''' returns the id and the record bytes); the projectile, recipe and drill messages carry the name after the id.
    ''' </summary>
    <Fact>
    Public Sub EachEditorSaveSendsItsChangedRecord()
        ClearNpc(5) : ClearSpell(5) : ClearShop(5) : ClearResource(5) : ClearQuest(5) : ClearMoral(5) : ClearCard(5) : ClearPuzzle(5) : ClearProjectile(5) : ClearCrafting(5) : ClearMapTopo(5)
        Receive(ServerPackets.SUpdateNpc, Saved(EDITOR_NPC, Npc(5).Name, NPC_Changed, ClientPackets.CSaveNpc))
        Receive(ServerPackets.SUpdateSpell, Saved(EDITOR_SPELL, Spell(5).Name, Spell_Changed, ClientPackets.CSaveSpell))
        Receive(ServerPackets.SUpdateShop, Saved(EDITOR_SHOP, Shop(5).Name, Shop_Changed, ClientPackets.CSaveShop))
        Receive(ServerPackets.SUpdateResource, Saved(EDITOR_RESOURCE, Resource(5).Name, Resource_Changed, ClientPackets.CSaveResource))
        Receive(ServerPackets.SUpdateQuest, Saved(EDITOR_QUEST, Quest(5).Name, Quest_Changed, ClientPackets.CSaveQuest))
        Receive(ServerPackets.SUpdateMoral, Saved(EDITOR_MORAL, Moral(5).Name, Moral_Changed, ClientPackets.CSaveMoral))
        Receive(ServerPackets.SUpdateCard, Saved(EDITOR_CARD, Card(5).Name, Card_Changed, ClientPackets.CSaveCard))
        Receive(ServerPackets.SUpdatePuzzle, Saved(EDITOR_PUZZLE, Puzzle(5).Name, Puzzle_Changed, ClientPackets.CSavePuzzle))
        Assert.Equal({"Rec", "Rec", "Rec", "Rec", "Rec", "Rec", "Rec", "Rec"}, {Npc(5).Name, Spell(5).Name, Shop(5).Name, Resource(5).Name, Quest(5).Name, Moral(5).Name, Card(5).Name, Puzzle(5).Name})
        Assert.Equal("Rec", NameAfter(Saved(EDITOR_PROJECTIL, Projectil(5).Name, Projectil_Changed, ClientPackets.CSaveProjectil), 4))
        Assert.Equal("Rec", NameAfter(Saved(EDITOR_CRAFTING, Crafting(5).Name, Crafting_Changed, ClientPackets.CSaveCrafting), 4))
        Assert.Equal("Rec", NameAfter(Saved(EDITOR_MAPTOPO, MapTopo(5).Name, MapTopo_Changed, ClientPackets.CSaveMapTopo), 2))
    End Sub

    ''' <summary>The item editor's Save sends the changed item, and the record sent back (SUpdateItem) is the item again, past its strings.</summary>
    <Fact>
    Public Sub SavedItemComesBackThroughTheUpdateHandler()
        ClearItem(5)
        Item(5).scriptnum = 2
        Dim record = Saved(EDITOR_ITEM, Item(5).Name, Item_Changed, ClientPackets.CSaveItem)
        ClearItem(5)
        Receive(ServerPackets.SUpdateItem, record)
        Assert.Equal("Rec", Item(5).Name)
        Assert.Equal(2, CInt(Item(5).scriptnum))
    End Sub

    ''' <summary>Record 5 named and flagged, the editor's Save run; the name is then cleared and the save message's fields (after its number) returned.</summary>
    Private Function Saved(editor As Byte, ByRef name As String, changed As Boolean(), save As ClientPackets) As Byte()
        name = "Rec"
        changed(5) = True
        SaveEditorData(editor, True)
        name = ""
        Dim sent = server.Expect(save)
        Return sent.ReadBytes(sent.Length)
    End Function

    Private Shared Function NameAfter(fields As Byte(), idSize As Integer) As String
        Using b As New ByteBuffer
            b.WriteBytes(fields)
            b.ReadBytes(idSize)
            Return b.ReadString()
        End Using
    End Function

    ''' <summary>The System tab's Update asks for the map list (#98 with 0), and the answer fills the map names the panel lists.</summary>
    <Fact>
    Public Sub RefreshAsksForTheMapListAndTheAnswerFillsIt()
        Using panel As New frmEditor_Admin
            GetType(frmEditor_Admin).GetMethod("btnRefreshMap_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(panel, {Nothing, EventArgs.Empty})
        End Using
        Assert.Equal(CInt(ADMIN_SWITCH.ADM_MAP), CInt(server.Expect(ClientPackets.CGetAdminInfo).ReadByte()))

        Dim maps As New List(Of Object) From {CByte(ADMIN_SWITCH.ADM_MAP)}
        For i = 1 To 300
            maps.Add(If(i = 2, "East meadow", "")) : maps.Add(0US)
        Next
        Receive(ServerPackets.SGetAdminInfo, maps.ToArray())
        Assert.Equal("East meadow", AdminInfo.Map(2))
        Assert.True(AdminInfo.Update)
    End Sub

    ''' <summary>The moderation panel's report button asks for the reports (#40, moderation, button 0), and the answer (#148) fills the report list.</summary>
    <Fact>
    Public Sub ModerationReportButtonAsksAndTheAnswerFillsTheList()
        Using panel As New frmEditor_Moderation
            GetType(frmEditor_Moderation).GetMethod("btnGetReportList_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(panel, {Nothing, EventArgs.Empty})
        End Using
        Dim ask = server.Expect(ClientPackets.CButton)
        Assert.Equal(CInt(UIEnum.MODERATION), CInt(ask.ReadUShort()))
        Assert.Equal(0, CInt(ask.ReadByte()))

        Receive(ServerPackets.GetModInfo, CByte(MODINFO.Reports), 1, "Rook: bad words", "")
        Assert.Equal("Rook: bad words", ReportedList(0))
        ModerationPanel = False
    End Sub
End Class
