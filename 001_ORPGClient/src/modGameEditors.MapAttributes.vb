' Draws editor overlays for the map editor and the GUI window editor. DrawMapAttributes walks the
' visible tile range and, depending on which layer tab is selected, either hands each valid tile
' to DrawAttribute or paints a topography tint itself. DrawAttribute takes its values either from
' a map tile or, when a nonzero Type is passed, from the pending MapEditorData at a position given
' by the caller, so one routine serves both placed attributes and a preview. drawGUIPic clears the
' UI editor surface, redraws the selected window and its buttons from GUIWindow and Buttons, and
' scales everything down when zoom display is checked. It ends by calling Display so the frame
' appears.
Partial Module modGameEditors

#Region "Map Editor Functions"
    Public Sub DrawAttribute(Pos As Vector2, Optional ByVal Type As Byte = 0)
        Dim x As Integer, y As Integer, Data1 As Integer, Data2 As Integer, Data3 As Integer, Data4 As String
        ' A nonzero Type marks a preview call: Pos is used as a screen position exactly as given,
        ' and the data fields come from MapEditorData instead of a tile.
        If Type > 0 Then
            x = Pos.x
            y = Pos.y
            Data1 = MapEditorData.Data1
            Data2 = MapEditorData.Data2
            Data3 = MapEditorData.Data3
            Data4 = MapEditorData.Data4
        Else
            ' Don't render anything if we're off the map (if applicable)
            If Pos.y > Map.MaxY Then Exit Sub

            With Map.Tile(Pos.x, Pos.y)
                ' Tile coordinates become pixels at 32 per tile before ConvertMapX and ConvertMapY
                ' shift them; for example, tile (3,5) starts from (96,160).
                x = ConvertMapX(Pos.x * 32)
                y = ConvertMapY(Pos.y * 32)
                Type = .Type
                Data1 = .Data1
                Data2 = .Data2
                Data3 = .Data3
                Data4 = .Data4
            End With
        End If

        ' Most cases lay a 32x32 white texture tinted at alpha 70 over the tile and then put a
        ' short label offset inside it, while a few draw only the label. Types not listed here
        ' draw nothing.
        Select Case Type
            Case TileType.Blocked
                RenderTexture(Tex_White, x, y, 0, 0, 32, 32, 32, 32, ColorRGBA(255, 0, 0, 70), GameWindow)
                DrawFonte("B", getColor.Red, x + 12, y + 8, 0, GameWindow)
            Case TileType.Warp
                RenderTexture(Tex_White, x, y, 0, 0, 32, 32, 32, 32, ColorRGBA(103, 236, 241, 70), GameWindow)
                DrawFonte("W", getColor.SkyBlue, x + 11, y + 8, 0, GameWindow)
            Case TileType.Item
                RenderTexture(Tex_White, x, y, 0, 0, 32, 32, 32, 32, ColorRGBA(30, 120, 20, 70), GameWindow)
                ' Data1 picks the item icon and Data2 is shown as "x" plus the amount, so 5 reads
                ' x5. Item numbers outside 1 to 2000 get only the green tint.
                If Data1 > 0 And Data1 <= 2000 Then
                    DrawItemIcon(Data1, New Vector2(x, y))
                    DrawFonte("x" & Data2, dfColor, x + 5, y + 16, 0, GameWindow)
                End If
            Case TileType.NPCAvoid
                RenderTexture(Tex_White, x, y, 0, 0, 32, 32, 32, 32, ColorRGBA(getColor.Brown.R, getColor.Brown.G, getColor.Brown.B, 70), GameWindow)
                DrawFonte("NPC", getColor.Brown, x + 3, y + 8, Len("NPC"), GameWindow)
            Case TileType.Key
                RenderTexture(Tex_White, x, y, 0, 0, 32, 32, 32, 32, ColorRGBA(0, 50, 255, 70), GameWindow)
                ' Data1 picks the icon and Data2 is written over it as plain text.
                DrawItemIcon(Data1, New Vector2(x, y))
                DrawText(1, Data2.ToString, New Vector2(x, y), SFML.Graphics.Color.White, GameWindow)
            Case TileType.KeyOpen
                DrawText(1, "O", New Vector2(x, y), SFML.Graphics.Color.White, GameWindow)
            Case TileType.Resource
                RenderTexture(Tex_White, x, y, 0, 0, 32, 32, 32, 32, ColorRGBA(255, 164, 0, 70), GameWindow)
                ' The icon is drawn only when Data1 is within 1 to 100 and that resource's image
                ' index is within the loaded resource graphics count. The "O" and Data2 labels are
                ' drawn either way.
                If Data1 > 0 And Data1 <= 100 Then
                    If Resource(Data1).ResourceImage > 0 And Resource(Data1).ResourceImage <= GraphicFiles(10).Max Then
                        DrawResourceIcon(Data1, New Vector2(x, y))
                    End If
                End If
                DrawFonte("O", getColor.Orange, x + 11, y + 8, 0, GameWindow)
                DrawFonte(Data2, getColor.Orange, x + 11, y + 15, 0, GameWindow)
            Case TileType.Door
                RenderTexture(Tex_White, x, y, 0, 0, 32, 32, 32, 32, ColorRGBA(73, 109, 142, 70), GameWindow)
                DrawFonte(Data1, ColorRGBA(73, 109, 142, 255), x + 12, y + 8, 0, GameWindow)
            Case TileType.NPCSpawn
                RenderTexture(Tex_White, x, y, 0, 0, 32, 32, 32, 32, ColorRGBA(255, 255, 255, 70), GameWindow)
                ' Data1 is a map NPC slot from 1 to 50, and Map.Npc turns it into the NPC number
                ' whose sprite is looked up. Slots outside that range draw only the white tint.
                If Data1 > 0 And Data1 <= 50 Then
                    With Npc(Map.Npc(Data1))
                        Dim sprite As Integer = .int(MyNpcInt.Sprite)
                        ' Only render npc image if it exists
                        If sprite > 0 And sprite <= GraphicFiles(4).Max Then
                            ' Different directions have different sprites on the sheet
                            Select Case Data2
                                ' Source y steps by 64 per direction: down 16, left 80, right 144,
                                ' up 208, with x fixed at 16. This takes a 32x32 cut from that
                                ' direction's row. Any other Data2 value draws no sprite.
                                Case DIR_DOWN
                                    RenderTexture(Tex_Npc(sprite), x, y, 16, 16, 32, 32, 32, 32, dfColor, GameWindow)
                                Case DIR_UP
                                    RenderTexture(Tex_Npc(sprite), x, y, 16, 208, 32, 32, 32, 32, dfColor, GameWindow)
                                Case DIR_RIGHT
                                    RenderTexture(Tex_Npc(sprite), x, y, 16, 144, 32, 32, 32, 32, dfColor, GameWindow)
                                Case DIR_LEFT
                                    RenderTexture(Tex_Npc(sprite), x, y, 16, 80, 32, 32, 32, 32, dfColor, GameWindow)
                            End Select
                        End If
                    End With
                    ' The slot number label is drawn whenever the slot is in range, even when no
                    ' sprite was rendered.
                    DrawFonte("#" & Data1, dfColor, x + 2, y + 17, 0, GameWindow)
                End If
            Case TileType.ShopNPC
                DrawFonte("S", ColorRGBA(0, 35, 225, 200), x + 12, y + 8, 0, GameWindow)
            Case TileType.Bank
                DrawText(1, "B", New Vector2(x, y), SFML.Graphics.Color.Blue, GameWindow)
            Case TileType.Heal
                RenderTexture(Tex_White, x, y, 0, 0, 32, 32, 32, 32, ColorRGBA(10, 200, 10, 70), GameWindow)
                DrawFonte("H", getColor.Green, x + 12, y + 8, 0, GameWindow)
            Case TileType.Trap
                DrawFonte("T", SFML.Graphics.Color.Red, x + 12, y + 8, 0, GameWindow)
            Case TileType.Slide
                DrawFonte("SD", SFML.Graphics.Color.Cyan, x + 12, y + 8, 0, GameWindow)
            Case TileType.Board
                RenderTexture(Tex_White, x, y, 0, 0, 32, 32, 32, 32, ColorRGBA(124, 85, 70, 70), GameWindow)
                DrawFonte("E", getColor.Brown, x + 12, y + 8, 0, GameWindow)
            Case TileType.Light
                DrawFonte("LIGHT" & Data1, dfColor, x, y, 0, GameWindow)
            Case TileType.Scripted
                RenderTexture(Tex_White, x, y, 0, 0, 32, 32, 32, 32, ColorRGBA(0, 0, 200, 70), GameWindow)
                DrawFonte("S↓" & Data4, getColor.Aquamarine, x + 12, y + 8, 0, GameWindow, False, 1, 9)
            Case TileType.Effect
                RenderTexture(Tex_White, x, y, 0, 0, 32, 32, 32, 32, ColorRGBA(getColor.Pink.R, getColor.Pink.G, getColor.Pink.B, 70), GameWindow)
                DrawFonte("OBJ", getColor.Pink, x + 2, y + 2, 3, GameWindow)
                ' Data2 above zero shows TRUE and anything else shows FALSE. The x offsets of -1
                ' and -4 pull the wider word further left.
                If Data2 > 0 Then
                    DrawFonte("TRUE", getColor.Pink, x - 1, y + 12, Len("TRUE"), GameWindow)
                Else
                    DrawFonte("FALSE", getColor.Pink, x - 4, y + 12, Len("FALSE"), GameWindow)
                End If
            Case TileType.ClientWarp
                RenderTexture(Tex_White, x, y, 0, 0, 32, 32, 32, 32, ColorRGBA(0, 0, 255, 70), GameWindow)
                DrawFonte("CR", getColor.Blue, x + 12, y + 8, 0, GameWindow)
            Case TileType.CMD
                RenderTexture(Tex_White, x, y, 0, 0, 32, 32, 32, 32, ColorRGBA(100, 100, 0, 70), GameWindow)
                DrawFonte(Data4, getColor.Aquamarine, x + 12, y + 8, 0, GameWindow, False, 1, 9)
            Case TileType.Synced
                ' A Data1 of 0 gives a green tint and an "O", and any other value gives red and an
                ' "X". IIf evaluates both branches before choosing.
                RenderTexture(Tex_White, x, y, 0, 0, 32, 32, 32, 32, IIf(Data1 = 0, ColorRGBA(0, 255, 0, 70), ColorRGBA(255, 0, 0, 70)), GameWindow)
                DrawFonte(IIf(Data1 = 0, "O", "X"), IIf(Data1 = 0, getColor.Green, getColor.Red), x + 12, y + 8, 0, GameWindow)
            Case TileType.Pvp
                RenderTexture(Tex_White, x, y, 0, 0, 32, 32, 32, 32, ColorRGBA(255, 0, 0, 70), GameWindow)
                DrawFonte("PVP", getColor.Yellow, x + 12, y + 8, 0, GameWindow)
        End Select
    End Sub

    ''' <summary>
    ''' Tab index 1 draws attributes through DrawAttribute, tab 0 draws topography, and any other
    ''' tab draws nothing. Both loops cover the TileView bounds inclusively and skip points that
    ''' IsValidMapPoint rejects.
    ''' </summary>
    Public Sub DrawMapAttributes()
        Dim x As Integer, y As Integer, tx As Integer, ty As Integer

        If My.Forms.frmMap.tabLayers.SelectedIndex = 1 Then
            For x = TileView.left To TileView.right
                For y = TileView.top To TileView.bottom
                    'get x/y Position
                    If IsValidMapPoint(x, y) Then
                        ' Leaving Type at its default makes DrawAttribute read this tile and
                        ' convert the tile coordinates to pixels itself.
                        DrawAttribute(New Vector2(x, y))
                    End If
                Next
            Next

        'topography layer
        ElseIf My.Forms.frmMap.tabLayers.SelectedIndex = 0 Then
            For x = TileView.left To TileView.right
                For y = TileView.top To TileView.bottom
                    'get x/y Position
                    If IsValidMapPoint(x, y) Then
                        With Map.Tile(x, y)
                            tX = modMap.ConvertMapX(x * 32)
                            tY = modMap.ConvertMapY(y * 32)

                            ' A Topo of 0 means no topography and is skipped. Values other than
                            ' the three handled cases draw nothing.
                            If .Topo > 0 Then

                                Select Case .Topo
                                    Case TOPO_TYPE_DRILL
                                        RenderTexture(Tex_White, tX, tY, 0, 0, 32, 32, 32, 32, ColorRGBA(255, 255, 0, 70), GameWindow)
                                        ' The drill overlay shows the first item of the MapTopo
                                        ' entry chosen by DataTopo1, drawn 16 pixels up and left
                                        ' of the tile corner. An item number of 0 draws no icon.
                                        Dim Item As Integer = MapTopo(.DataTopo1).Item(1)
                                        If Item > 0 Then
                                            DrawItemIcon(Item, New Vector2(tX - 16, tY - 16))
                                        End If
                                    Case TOPO_TYPE_WATER
                                        RenderTexture(Tex_White, tX, tY, 0, 0, 32, 32, 32, 32, ColorRGBA(150, 255, 255, 70), GameWindow)
                                        ' Water labels the tile with "W" followed by its DataTopo1
                                        ' value.
                                        DrawFonte("W" & Map.Tile(x, y).DataTopo1, dfColor, tX + 7, tY + 8, 0, GameWindow)
                                    Case TOPO_TYPE_COLOR
                                        ' Color tints the tile with whatever getColorsByNum
                                        ' returns for DataTopo1 and adds no label.
                                        RenderTexture(Tex_White, tX, tY, 0, 0, 32, 32, 32, 32, getColorsByNum(.DataTopo1), GameWindow)
                                End Select
                            End If
                        End With
                    End If
                Next y
            Next x
        End If
    End Sub
#End Region

#Region "GUI Editor Functions"
    ''' <summary>
    ''' Screen positions and drawn sizes are divided by scale while source sizes stay full, so at
    ''' scale 1.6 a window at x 320 and width 160 is drawn at x 200 with width 100.
    ''' </summary>
    Public Sub drawGUIPic()
        Dim xOffset As Integer, yOffset As Integer, pic As Integer
        Dim Width As Long, Height As Long
        Dim Index As Long
        Dim x As Integer
        Dim i As Long
        Dim scale As Single = 1

        ' clear the editor gui
        EditorGUI_GUI.Clear(ToSFMLColor(My.Forms.frmEditor_UI.picButtons.BackColor))

        ' Checking zoom display shrinks the whole preview, since every position and drawn size is
        ' divided by 1.6.
        If My.Forms.frmEditor_UI.chkDisplayZoom.Checked = True Then
            scale = 1.6
        End If

        ' Window geometry and the picture come from GUIWindow(EditorIndex). The button slots
        ' further down come from the window chosen in lstIndex.
        With GUIWindow(EditorIndex)
            ' set co-ordinates
            xOffset = getScreenPositionX(EditorIndex, 0) / scale
            yOffset = getScreenPositionY(EditorIndex, 0) / scale
            pic = .pic
            Width = .Width
            Height = .Height

            ' render background
            RenderTexture(Tex_UI(GUIWindowProperty.Stretch).graphic.texture, 0, 0, 0, 0, ScreenWidth / scale, ScreenHeight / scale, Tex_UI(GUIWindowProperty.Stretch).graphic.texture.Size.X, Tex_UI(GUIWindowProperty.Stretch).graphic.texture.Size.Y, dfColor, EditorGUI_GUI)

            ' draw window
            RenderTexture(Tex_White, xOffset, yOffset, 0, 0, Width / scale, Height / scale, Width, Height, ColorRGBA(100, 0, 0, 130), EditorGUI_GUI)

            ' draw moving image
            RenderTexture(Tex_White, getScreenPositionX(EditorIndex, .defaultScreenPosition) / scale, getScreenPositionY(EditorIndex, .defaultScreenPosition) / scale, 0, 0, Width / scale, Height / scale, Width, Height, ColorRGBA(0, 0, 0, 130), EditorGUI_GUI)

            ' draw static image
            If pic > 0 Then
                ' The window's own picture is drawn over the red rectangle at the same spot. A pic
                ' of 0 leaves only the two tinted rectangles.
                RenderTexture(Tex_UI(pic).graphic.texture, xOffset, yOffset, 0, 0, Width / scale, Height / scale, Width, Height, dfColor, EditorGUI_GUI)
            End If

            ' The list position is zero-based, so one is added to get the GUIWindow index.
            Index = My.Forms.frmEditor_UI.lstIndex.SelectedIndex + 1

            ' draw buttons
            For x = 1 To 50
                ' A slot of -1 fails the first test, and AndAlso stops Buttons from being indexed
                ' with it. A slot of 0 is skipped just below, so only positive button numbers
                ' whose picture fits the loaded button graphics are drawn, over 50 slots.
                If GUIWindow(Index).button(x) > -1 AndAlso Buttons(GUIWindow(Index).button(x)).PicNum <= GraphicFiles(MyTexture.Button).Max Then
                    i = GUIWindow(Index).button(x)
                    If i = 0 Then
                        Continue For
                    End If
                    With Buttons(i)
                        ' set co-ordinates
                        xOffset = (getScreenPositionX(EditorIndex, 0) + .X) / scale
                        yOffset = (getScreenPositionY(EditorIndex, 0) + .Y) / scale
                        Width = .Width
                        Height = .Height

                        ' render normal button
                        RenderTexture(Tex_Buttons(Buttons(i).PicNum), xOffset, yOffset, 0, 0, Width / scale, Height / scale, Width, Height, dfColor, EditorGUI_GUI)

                        ' check for text
                        If .Name <> vbNullString Then
                            ' align
                            Dim text As String = GetButtonName(.Name)
                            ' The label is centred on the button's midpoint plus one pixel. Its
                            ' vertical position is half the button height, shifted by a quarter of
                            ' the font sheet height less 9.
                            DrawFonte(text, dfColor, AlignCenter(text, xOffset + Width / 2 + 1, FontsProperty.MainFont), yOffset + ((Height / 2) - ((Tex_Fonts(FontData(FontsProperty.MainFont).Sprite).Size.Y / 4) - 9)), 0, EditorGUI_GUI, False, FontsProperty.MainFont)
                        End If

                        ' A translucent black layer darkens the button, and its number is written
                        ' 5 pixels above its top edge so buttons can be told apart.
                        RenderTexture(Tex_White, xOffset, yOffset, 0, 0, Width / scale, Height / scale, Width, Height, ColorRGBA(0, 0, 0, 100), EditorGUI_GUI)
                        DrawFonte(i, dfColor, xOffset, yOffset - 5, 0, EditorGUI_GUI)
                    End With
                End If
            Next
        End With

        ' Nothing drawn since the Clear call shows on the editor surface until Display presents
        ' it.
        EditorGUI_GUI.Display()
    End Sub
#End Region

End Module
