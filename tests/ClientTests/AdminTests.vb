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

    ''' <summary>The server's answer to the editor request opens the item editor, and a saved item sent back is the item again.</summary>
    <Fact>
    Public Sub SavedItemComesBackThroughTheUpdateHandler()
        ClearItem(9)
        Item(9).Name = "Iron Sword"
        Item(9).price = 25
        Item(9).stringList(1) = "1;2;3;255;"
        Dim record As Byte()
        Using b As New ByteBuffer
            ItemData(b, 9, True)                     ' what CSaveItem carries after the id
            record = b.ToArray()
        End Using
        ClearItem(9)

        Receive(ServerPackets.SUpdateItem, 9US, record)
        Receive(ServerPackets.SEditor, CUShort(EDITOR_ITEM))

        Assert.Equal("Iron Sword", Item(9).Name)
        Assert.Equal(25, Item(9).price)
        Assert.Equal("1;2;3;255;", Item(9).stringList(1))
        Assert.True(InitItemEditor)
        InitItemEditor = False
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

    ''' <summary>The map editor sends only the tiles that are not plain floor, each with its place and type.</summary>
    <Fact>
    Public Sub MapEditorSendsItsChangedTiles()
        MyIndex = 1
        Player(MyIndex).SetMap(4)
        ClearMap()
        Map.Name = "Meadow"
        Map.MaxX = 2
        Map.MaxY = 2
        ReDim Map.Tile(2, 2)
        Map.Tile(1, 2).Type = 1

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
            Assert.Equal(1, CInt(b.ReadByte()))       ' blocked
        End Using
    End Sub
End Class
