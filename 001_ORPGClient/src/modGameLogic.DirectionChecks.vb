Partial Module modGameLogic

    ''' <summary>
    ''' True when the local player cannot step one tile in dir (DIR_UP to DIR_RIGHT): the side of
    ''' the current tile is blocked (DirBlock bit dir + 1, as the map-edge checks in CanMove read
    ''' it), or the next tile is off the map, blocked, a resource that cannot be walked through, a
    ''' condition tile marked blocked, or holds a visible NPC, or another player on a map whose
    ''' moral sets canPlayerBlock.
    ''' </summary>
    Public Function CheckDirection(ByVal dir As Byte) As Boolean
        Dim x As Integer = GetPlayerX(MyIndex), y As Integer = GetPlayerY(MyIndex)

        If isDirBlocked(Map.Tile(x, y).DirBlock, CByte(dir + 1)) Then Return True

        Select Case dir
            Case DIR_UP : y -= 1
            Case DIR_DOWN : y += 1
            Case DIR_LEFT : x -= 1
            Case DIR_RIGHT : x += 1
        End Select
        If Not IsValidMapPoint(x, y) Then Return True

        With Map.Tile(x, y)
            Select Case .Type
                Case TileType.Blocked : Return True
                Case TileType.Resource : If Not Resource(.Data1).Walkthrough Then Return True
                Case TileType.Condition : If Condition(.Data1).Bool(0) Then Return True
            End Select
        End With

        For i As Integer = 1 To MapNpc_HighIndex
            If MapNpc(i).Num > 0 AndAlso IsNpcVisible(MapNpc(i).Num) AndAlso ComparePosition(MapNpc(i).Pos, New Vector2(x, y)) Then Return True
        Next

        If Moral(Map.Moral).Bool(_MapMoralBool.canPlayerBlock) Then
            For i As Integer = 1 To Player_HighIndex
                If i <> MyIndex AndAlso IsPlaying(i) AndAlso Player(i).GetMap = Player(MyIndex).GetMap AndAlso GetPlayerX(i) = x AndAlso GetPlayerY(i) = y Then Return True
            Next
        End If

        Return False
    End Function

    ''' <summary>
    ''' True when the tile the local player faces holds a standing map resource of Grass type;
    ''' shooting at it needs no arrow and no target.
    ''' </summary>
    Public Function CheckGrass() As Boolean
        Dim pos As Vector2 = Player(MyIndex).GetPosition()

        SetRealDirection(GetPlayer(MyIndex).dir, pos.x, pos.y)
        If Map.Tile(pos.x, pos.y).Type <> TileType.Resource Then Return False
        For i As Integer = 1 To Resource_Index
            If MapResource(i).X = pos.x AndAlso MapResource(i).Y = pos.y AndAlso MapResource(i).ResourceState = ResourceState.Alive Then
                Return Resource(Map.Tile(pos.x, pos.y).Data1).ResourceType = ResourceType.Grass
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Looks at one tile of a shot line for ShootIA: the tile tilePos along dir from the shooter
    ''' (a row for Up/Down, a column for Left/Right). When any tile from the shooter's own up to
    ''' that one fails BlockFree, attackFound is raised and the result is False. Otherwise it is
    ''' True when the tile holds what mode looks for, whose index goes to NpcIndex: 1 any visible
    ''' NPC (one with a behaviour other than 0, 1 or 5 also raises attackFound, as it shields the
    ''' line), 2 the targeted NPC (MyTarget), 3 a living, unhidden player of MapList other than the
    ''' shooter, 4 the targeted player. TargetX is the range the caller walks.
    ''' </summary>
    Public Function CheckShoot(ByVal dir As Byte, ByVal mode As Byte, ByVal TargetX As Long, ByVal tilePos As Integer, ByRef NpcIndex As Integer, ByRef attackFound As Boolean, ByVal MapList As List(Of Integer)) As Boolean
        Dim x As Integer = GetPlayerX(MyIndex), y As Integer = GetPlayerY(MyIndex)
        Dim vertical As Boolean = (dir = DirectionType.Up Or dir = DirectionType.Down)
        Dim origin As Integer = If(vertical, y, x)
        Dim tile As Vector2 = Nothing

        For p As Integer = origin To tilePos Step If(tilePos < origin, -1, 1)
            tile = If(vertical, New Vector2(x, p), New Vector2(p, y))
            If Not BlockFree(tile) Then
                attackFound = True
                Return False
            End If
        Next

        Select Case mode
            Case 1
                For i As Integer = 1 To MapNpc_HighIndex
                    If MapNpc(i).Num > 0 AndAlso IsNpcVisible(MapNpc(i).Num) AndAlso ComparePosition(MapNpc(i).Pos, tile) Then
                        NpcIndex = i
                        Select Case Npc(MapNpc(i).Num).Behaviour
                            Case 0, 1, 5 : attackFound = False
                            Case Else : attackFound = True
                        End Select
                        Return True
                    End If
                Next
            Case 2
                If ComparePosition(MapNpc(MyTarget).Pos, tile) Then
                    NpcIndex = MyTarget
                    Return True
                End If
            Case 3
                For Each i As Integer In MapList
                    If i <> MyIndex AndAlso IsPlaying(i) AndAlso Player(i).IsAlive() AndAlso Not IsPlayerHidden(i) AndAlso GetPlayerX(i) = tile.x AndAlso GetPlayerY(i) = tile.y Then
                        NpcIndex = i
                        Return True
                    End If
                Next
            Case 4
                If GetPlayerX(MyTarget) = tile.x AndAlso GetPlayerY(MyTarget) = tile.y Then
                    NpcIndex = MyTarget
                    Return True
                End If
        End Select

        Return False
    End Function

End Module
