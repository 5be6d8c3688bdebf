Partial Module modGameEditors

#Region "Map Editor Actions"

    ''' <summary>
    ''' Opens the map editor on the current map (Editor is already EDITOR_MAP), with the
    ''' attribute tools reset to "Blocked".
    ''' </summary>
    Public Sub MapEditorInit()
        InMapEditor = True
        frmMap.Show()
        frmMap.optBlocked.Checked = True
        ClearAttributeDialogue("Blocked")
    End Sub

    ''' <summary>
    ''' Sends the edited map to the server (Send_MapData, ServerMapData layout) and closes the
    ''' editor; the server answers with the saved map.
    ''' </summary>
    Public Sub MapEditorSend()
        Send_MapData()
        CheckMapEditor()
        Editor = 0
    End Sub

    ''' <summary>
    ''' Drops the edits by reading back map{n}.map, the copy of the last map the server sent
    ''' (SaveMap), and closes the editor.
    ''' </summary>
    Public Sub MapEditorCancel()
        Dim mapNum As Integer = Player(MyIndex).GetMap()
        If FileExist(GetMapPath(mapNum)) Then Load_Map(mapNum)
        CheckMapEditor()
        Editor = 0
        ToggleUI = True
    End Sub

    ''' <summary>
    ''' Walking off the edge of the map while editing it: the edits are sent or dropped first.
    ''' </summary>
    Public Sub MapEditorLeaveMap()
        If Not InMapEditor Then Exit Sub
        If MsgBox("¿Quieres guardar los cambios del mapa?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            MapEditorSend()
        Else
            MapEditorCancel()
        End If
    End Sub

    ''' <summary>
    ''' A left click on the tile picture selects the 32 x 32 tile under the cursor.
    ''' </summary>
    Public Sub MapEditorChooseTile(ByVal button As MouseButtons, ByVal x As Integer, ByVal y As Integer)
        If button <> MouseButtons.Left Then Exit Sub
        EditorTileX = x \ 32
        EditorTileY = y \ 32
        EditorTileWidth = 1
        EditorTileHeight = 1
    End Sub

    Public Sub MapEditorClearAttribs()
        For x As Integer = 0 To Map.MaxX
            For y As Integer = 0 To Map.MaxY
                With Map.Tile(x, y)
                    .Type = 0
                    .Data1 = 0
                    .Data2 = 0
                    .Data3 = 0
                    .Data4 = ""
                End With
            Next
        Next
    End Sub

    Public Sub MapEditorClearTopos()
        For x As Integer = 0 To Map.MaxX
            For y As Integer = 0 To Map.MaxY
                Map.Tile(x, y).Topo = 0
                Map.Tile(x, y).DataTopo1 = 0
            Next
        Next
    End Sub

    ''' <summary>
    ''' Edits the tile under the cursor (CurX, CurY) on the layer tab shown in frmMap. Left sets and
    ''' right clears: attributes take the checked option and MapEditorData (with the eyedropper on,
    ''' a click copies the tile's values into MapEditorData instead); terrain takes the checked
    ''' topography and its value; on the Block tab a click on one of the four arrows (x, y are
    ''' pixels on the game screen) turns that direction's block on or off, and dragging does nothing.
    ''' </summary>
    Public Sub MapEditorMouseDown(ByVal button As MouseButtons, ByVal x As Integer, ByVal y As Integer, Optional ByVal movedMouse As Boolean = False)
        If Not InMapEditor Then Exit Sub
        If Not IsValidMapPoint(CurX, CurY) Then Exit Sub

        With Map.Tile(CurX, CurY)
            Select Case frmMap.tabLayers.SelectedIndex
                Case MapLayer.Attributes
                    If EyeDroper Then
                        MapEditorData.Data1 = .Data1
                        MapEditorData.Data2 = .Data2
                        MapEditorData.Data3 = .Data3
                        MapEditorData.Data4 = .Data4
                        EyeDroper = False
                    ElseIf button = MouseButtons.Left Then
                        Dim attr As Byte = MapEditorAttribute()
                        If attr = 0 Then Exit Sub
                        .Type = attr
                        .Data1 = MapEditorData.Data1
                        .Data2 = MapEditorData.Data2
                        .Data3 = MapEditorData.Data3
                        .Data4 = MapEditorData.Data4
                    ElseIf button = MouseButtons.Right Then
                        .Type = 0
                        .Data1 = 0
                        .Data2 = 0
                        .Data3 = 0
                        .Data4 = ""
                    End If

                Case MapLayer.Terrain
                    If button = MouseButtons.Left Then
                        If frmMap.optTopo.Checked Then
                            .Topo = TOPO_TYPE_DRILL
                            .DataTopo1 = EditorTopoReward
                        ElseIf frmMap.optWater.Checked Then
                            .Topo = TOPO_TYPE_WATER
                            .DataTopo1 = EditorWaterType
                        ElseIf frmMap.optColor.Checked Then
                            .Topo = TOPO_TYPE_COLOR
                            .DataTopo1 = EditorColorType
                        End If
                    ElseIf button = MouseButtons.Right Then
                        .Topo = 0
                        .DataTopo1 = 0
                    End If

                Case MapLayer.Directions
                    If movedMouse Then Exit Sub
                    ' Same pixel-to-tile mapping as the cursor in frmMainGame, kept inside the tile.
                    Dim tileX As Integer = ((x + Camera.Left * GameZoom) Mod (32 * GameZoom)) \ GameZoom
                    Dim tileY As Integer = ((y + Camera.Top * GameZoom) Mod (32 * GameZoom)) \ GameZoom
                    For i As Byte = 1 To 4
                        If tileX >= DirArrowX(i) And tileX < DirArrowX(i) + 8 And tileY >= DirArrowY(i) And tileY < DirArrowY(i) + 8 Then
                            setDirBlock(.DirBlock, i, Not isDirBlocked(.DirBlock, i))
                            Exit For
                        End If
                    Next
            End Select
        End With
    End Sub

    ''' <summary>
    ''' The tile type of the attribute option checked in frmMap, in the order DrawTileOutline
    ''' reads them; 0 when none applies.
    ''' </summary>
    Private Function MapEditorAttribute() As Byte
        With frmMap
            Select Case True
                Case .optBlocked.Checked : Return TileType.Blocked
                Case .optWarp.Checked : Return TileType.Warp
                Case .optItem.Checked : Return TileType.Item
                Case .optNPCAvoid.Checked : Return TileType.NPCAvoid
                Case .optKey.Checked : Return TileType.Key
                Case .optKeyOpen.Checked : Return TileType.KeyOpen
                Case .optResource.Checked : Return TileType.ResourceTile
                Case .optCondition.Checked : Return TileType.Condition
                Case .optNPCSpawn.Checked : Return TileType.NPCSpawn
                Case .optShop.Checked : Return TileType.Shop
                Case .optBank.Checked : Return TileType.Bank
                Case .optHeal.Checked : Return TileType.Heal
                Case .optTrap.Checked : Return TileType.Trap
                Case .optSlide.Checked : Return TileType.Slide
                Case .optEnvinroment.Checked : Return TileType.Environment
                Case .optLight.Checked : Return TileType.Light
                Case .optSound.Checked : Return TileType.Sound
                Case .optRestriction.Checked : Return TileType.Restrict
                Case .optDialogue.Checked : Return TileType.Dialogue
                Case .optOX.Checked : Return TileType.OX
                Case .optPvPFree.Checked : Return TileType.PvPFree
            End Select
        End With
        Return 0
    End Function

    ''' <summary>
    ''' Closes the map topo editor without saving: local edits are dropped and fresh data is asked
    ''' for, as SaveEditorData does for every editor on cancel.
    ''' </summary>
    Public Sub MapTopoEditorCancel()
        SaveEditorData(EDITOR_MAPTOPO, False)
    End Sub

#End Region

End Module
