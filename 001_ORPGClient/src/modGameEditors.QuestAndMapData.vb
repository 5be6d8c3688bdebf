Option Explicit On
Imports SFML.Graphics
Imports SFML.Window
Imports SFML.Audio
Imports ORPGCore

Partial Module modGameEditors

    ''' <summary>
    ''' Sending and receiving share this sub, so the call order below is the quest packet layout. A
    ''' field added in one place moves every later field for both directions.
    ''' </summary>
    Public Sub QuestData(ByRef Buffer As ByteBuffer, ByVal Num As Integer, Optional ByVal SendPacket As Boolean = False)
        With modQuests.Quest(Num)
            If modQuests.Quest(Num).Name = Nothing Then modQuests.Quest(Num).Name = ""
            If modQuests.Quest(Num).ESName = Nothing Then modQuests.Quest(Num).ESName = ""
            If modQuests.Quest(Num).QuestLog = Nothing Then modQuests.Quest(Num).QuestLog = ""
            CheckPacket(Buffer, .Name, SendPacket)
            CheckPacket(Buffer, .ESName, SendPacket)
            CheckPacket(Buffer, .Repeat, SendPacket)
            CheckPacket(Buffer, .QuestLog, SendPacket)
            CheckPacket(Buffer, .Owner, SendPacket)
            CheckPacket(Buffer, .Type, SendPacket)
            CheckPacket(Buffer, .Status, SendPacket)
            ' There are ten item entries, 1 to 10, and each moves its item, value, task, type and
            ' classes in that order.
            For i As Integer = 1 To 10
                CheckPacket(Buffer, .Item(i).Item, SendPacket)
                CheckPacket(Buffer, .Item(i).Value, SendPacket)
                CheckPacket(Buffer, .Item(i).Task, SendPacket)
                CheckPacket(Buffer, .Item(i).Type, SendPacket)
                CheckPacket(Buffer, .Item(i).Classes, SendPacket)
            Next
            CheckPacket(Buffer, .RequiredLevel, SendPacket)
            CheckPacket(Buffer, .RequiredQuest, SendPacket)
            CheckPacket(Buffer, .RequiredCompleteQuest, SendPacket)
            ' Six required-class entries, 1 to 6, follow the level and quest requirements.
            For i As Integer = 1 To 6
                CheckPacket(Buffer, .RequiredClass(i), SendPacket)
            Next
            For i As Integer = 1 To 10
                ' Each task moves its own fields through its Packet method with the same buffer
                ' and direction, so the task layout sits inside the quest layout here.
                .Task(i).Packet(Buffer, SendPacket)
            Next
            ' There are two story texts, 0 and 1. An empty or Nothing story becomes empty text
            ' before CheckPacket handles it.
            For i As Integer = 0 To 1
                If String.IsNullOrEmpty(.Story(i)) Then .Story(i) = ""
                CheckPacket(Buffer, .Story(i), SendPacket)
            Next
            CheckPacket(Buffer, .Promotion, SendPacket)
            CheckPacket(Buffer, .QuestAtEnd, SendPacket)
            ' Only Bool(0) is moved.
            For i As Integer = 0 To 0
                CheckPacket(Buffer, .Bool(i), SendPacket)
            Next
        End With
    End Sub

    ''' <summary>
    ''' The three names go first, then the command, image and the two flags, and both directions use
    ''' this one order.
    ''' </summary>
    Public Sub EmoticonData(ByRef Buffer As ByteBuffer, Num As Integer, Optional ByVal SendPacket As Boolean = False)
        With modTypes.Emoticons(Num)
            If String.IsNullOrEmpty(.Command) Then .Command = ""
            For i As Integer = 0 To 2
                If String.IsNullOrEmpty(.Name(i)) Then .Name(i) = ""
                CheckPacket(Buffer, .Name(i), SendPacket)
            Next
            CheckPacket(Buffer, .Command, SendPacket)
            CheckPacket(Buffer, .Image, SendPacket)
            CheckPacket(Buffer, .IsDefault, SendPacket)
            CheckPacket(Buffer, .Animated, SendPacket)
        End With
    End Sub

    ''' <summary>
    ''' Moves the map header, then the puzzle and drill rectangles as pairs of corner vectors, then
    ''' per-tile data, and finally 50 NPC slots, the background color and the store flag.
    ''' </summary>
    Public Sub MapData(ByRef Buffer As ByteBuffer, ByVal SendPacket As Boolean)
        Dim CalcPuzzle As Boolean = True
        Dim x As Integer = 0
        Dim y As Integer = 0
        Dim Temp As Vector2 = New Vector2(0, 0)
        With modTypes.Map
            If .ESName = "" Or .ESName = vbNullString Then .ESName = ""
            If .Ambience = "" Or .Ambience = vbNullString Then .Ambience = ""
            ' An empty background color becomes "0" rather than empty text.
            If .BackgroundColor = "" Or .BackgroundColor = vbNullString Then .BackgroundColor = "0"
            CheckPacket(Buffer, .Name, SendPacket)
            CheckPacket(Buffer, .ESName, SendPacket)
            CheckPacket(Buffer, .Revision, SendPacket)
            CheckPacket(Buffer, .Moral, SendPacket)
            CheckPacket(Buffer, .MaxX, SendPacket)
            CheckPacket(Buffer, .MaxY, SendPacket)
            CheckPacket(Buffer, .Region, SendPacket)
            CheckPacket(Buffer, .Image, SendPacket)
            CheckPacket(Buffer, .Up, SendPacket)
            CheckPacket(Buffer, .Down, SendPacket)
            CheckPacket(Buffer, .Left, SendPacket)
            CheckPacket(Buffer, .Right, SendPacket)
            CheckPacket(Buffer, .BootMap, SendPacket)
            CheckPacket(Buffer, .BootX, SendPacket)
            CheckPacket(Buffer, .BootY, SendPacket)
            CheckPacket(Buffer, .Fog, SendPacket)
            CheckPacket(Buffer, .FogOpacity, SendPacket)
            CheckPacket(Buffer, .FogSpeed, SendPacket)
            CheckPacket(Buffer, .tileA, SendPacket)
            CheckPacket(Buffer, .tileB, SendPacket)
            CheckPacket(Buffer, .DayNight, SendPacket)
            CheckPacket(Buffer, .Parallax, SendPacket)
            CheckPacket(Buffer, .ParallaxType, SendPacket)
            CheckPacket(Buffer, .Ambience, SendPacket)
            CheckPacket(Buffer, .NightAlpha, SendPacket)
            CheckPacket(Buffer, .Instance_Max, SendPacket)
            CheckPacket(Buffer, .MapCondition, SendPacket)
            ' When receiving, the same two corner variables are read twice. The first pair becomes
            ' Puzzle and the second becomes Drill, matching the order the sending branch writes
            ' A,B then C,D for each.
            If SendPacket = False Then
                Dim MapTopLeft As New Vector2(0, 0)
                Dim MapBottomRight As New Vector2(0, 0)
                CheckPacket(Buffer, MapTopLeft, SendPacket)
                CheckPacket(Buffer, MapBottomRight, SendPacket)

                .Puzzle = New QuadVector(MapTopLeft.x, MapTopLeft.y, MapBottomRight.x, MapBottomRight.y)
                CheckPacket(Buffer, MapTopLeft, SendPacket)
                CheckPacket(Buffer, MapBottomRight, SendPacket)

                .Drill = New QuadVector(MapTopLeft.x, MapTopLeft.y, MapBottomRight.x, MapBottomRight.y)
            ElseIf SendPacket = CalcPuzzle Then
                CheckPacket(Buffer, New Vector2(.Puzzle.A, .Puzzle.B), SendPacket)
                CheckPacket(Buffer, New Vector2(.Puzzle.C, .Puzzle.D), SendPacket)

                CheckPacket(Buffer, New Vector2(.Drill.A, .Drill.B), SendPacket)
                CheckPacket(Buffer, New Vector2(.Drill.C, .Drill.D), SendPacket)
            End If
            CheckPacket(Buffer, .tileOffset, SendPacket)

            If SendPacket = False Then
                ' The tile grid is resized from the MaxX and MaxY just read, so it holds (MaxX+1)
                ' by (MaxY+1) tiles. For example, MaxX 29 and MaxY 19 give 600 tiles. ReDim
                ' without Preserve discards the old tiles.
                ReDim .Tile(.MaxX, .MaxY)
            End If
            ' The x-outer, y-inner loop order is the wire order for tiles, so sender and receiver
            ' must walk the grid the same way.
            For x = 0 To .MaxX

                For y = 0 To .MaxY

                    If SendPacket = False Then
                        ' Type and DirBlock travel packed in one Vector2, with x holding Type and
                        ' y holding DirBlock.
                        CheckPacket(Buffer, Temp, SendPacket)

                        .Tile(x, y).Type = Temp.x
                        .Tile(x, y).DirBlock = Temp.y

                    ElseIf SendPacket = CalcPuzzle Then
                        CheckPacket(Buffer, New Vector2(.Tile(x, y).Type, .Tile(x, y).DirBlock), SendPacket)
                    End If
                    CheckPacket(Buffer, .Tile(x, y).Topo, SendPacket)

                    ' Data1 to Data4 are on the wire only for these four tile types. Type is
                    ' already set by this point in both directions, so the receiver picks the same
                    ' branch the sender took.
                    Select Case .Tile(x, y).Type
                        Case TileType.Walkable, TileType.Blocked, TileType.Door, TileType.MapItem
                            CheckPacket(Buffer, .Tile(x, y).Data1, SendPacket)
                            CheckPacket(Buffer, .Tile(x, y).Data2, SendPacket)
                            CheckPacket(Buffer, .Tile(x, y).Data3, SendPacket)
                            If .Tile(x, y).Data4 = Nothing Then .Tile(x, y).Data4 = ""
                            CheckPacket(Buffer, .Tile(x, y).Data4, SendPacket)
                    End Select

                    ' DataTopo1 is present only for portal, stairs and ladder topography, after
                    ' Topo has been moved for this tile.
                    Select Case .Tile(x, y).Topo
                        Case TopoType.Portal, TopoType.Stairs, TopoType.Ladder
                            CheckPacket(Buffer, .Tile(x, y).DataTopo1, SendPacket)
                    End Select

                Next
            Next

            ' There are fifty NPC slots, 1 to 50, and they follow the whole tile grid.
            For i As Integer = 1 To 50
                CheckPacket(Buffer, modTypes.Map.Npc(i), SendPacket)
            Next

            ' The background color is sent last but one. Its default of "0" was set before any
            ' field moved.
            CheckPacket(Buffer, modTypes.Map.BackgroundColor, SendPacket)

            CheckPacket(Buffer, modTypes.Map.PlayerStore, SendPacket)
        End With
    End Sub

End Module
