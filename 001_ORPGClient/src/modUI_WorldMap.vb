' Draws the world-map window and opens it on request. DrawUI_Worldmap picks a world from the
' player's current map, paints a background, then the window frame and title. It then centres that
' world's map image in a 750x550 area and lays a grid of map cells over it. Each cell gets an icon
' showing locks, party members or the player's own position. A tooltip follows for the cell under
' the cursor. OpenWorldmap loads the world texture on first use before showing the window, and
' GetMapName and GetMapAcronym split a map name around its bracketed part.
Imports ORPGCore
Imports ORPGCore.modColor
Imports ORPGCore.modConstants
Imports ORPGCore.modDatabase
Imports ORPGCore.modEnumerations
Imports ORPGCore.modGlobals
Imports ORPGCore.modGraphics
Imports ORPGCore.modTypes
Imports ORPGCore.modLanguage

Module modUI_WorldMap

    Public Sub DrawUI_Worldmap(ByVal X As Integer, ByVal Y As Integer, ByVal Size As Vector2)
        Dim windowWidth, windowHeight, mapNum, mapCount As Integer
        Dim sizef, wPos, sizeb As Vector2
        Dim x1, y1, hoverIndex, loop1 As Integer
        ' Both arrays are filled from index 1 upward by partyCount, one entry per party member
        ' found on the hovered map, so index 0 stays unused.
        Dim sWho() As String = New String(MAX_PLAYERS) {}
        Dim sClass() As Byte = New Byte(MAX_PLAYERS) {}
        Dim partyCount As Byte
        Dim Sprite As Integer
        Dim Mapname As String
        Dim CurMapPos As Vector2
        Dim Smiley As Byte

        ' The world index comes from the animation record of the map the player stands on; it
        ' drives both the background choice and which World entry is drawn.
        loop1 = MapAnimation(Player(MyIndex).GetMap).World
        windowWidth = Size.x
        windowHeight = Size.y
        wPos = New Vector2(X, Y)
        CurMapPos = New Vector2(GlobalX, GlobalY)
        ' Worlds 1 and 4 get the parallax texture and 2, 3 and 6 get flat fills. Any other value,
        ' including 0, gets a dark fill plus the NoLand message.
        Select Case loop1

            Case 1

                RenderTexture(Tex_Parallax(1), wPos.X + 15, wPos.Y + 44, 0, 0, 750, 550, 1632, 1632, dfColor, GameWindow)

            Case 2

                RenderTexture(Tex_White, wPos.X + 15, wPos.Y + 44, 0, 0, 750, 550, 1632, 1632, ColorRGBA(33, 27, 28, 255), GameWindow)

            Case 3
                RenderTexture(Tex_White, wPos.X + 15, wPos.Y + 44, 0, 0, 750, 550, 1632, 1632, ColorRGBA(18, 15, 15, 255), GameWindow)

            Case 4
                RenderTexture(Tex_Parallax(1), wPos.X + 15, wPos.Y + 44, 0, 0, 750, 550, 1632, 1632, dfColor, GameWindow)

            Case 6
                RenderTexture(Tex_White, wPos.X + 15, wPos.Y + 44, 0, 0, 750, 550, 1632, 1632, ColorRGBA(33, 27, 28, 255), GameWindow)

            Case Else
                RenderTexture(Tex_White, wPos.X + 15, wPos.Y + 44, 0, 0, 750, 550, 1632, 1632, ColorRGBA(33, 27, 28, 255), GameWindow)
                DrawFonte(GetText(TextID.NoLand), dfColor, wPos.X + 280, wPos.Y + 300, 0, GameWindow)

        End Select


        ' The frame and title are drawn over the background before the range check below, so an
        ' out-of-range world still shows an empty, titled window.
        RenderTexture(Tex_UI(GUIWindow(UIEnum.WORLDMAP).Pic).graphic.texture, wPos.X, wPos.Y, 0, 0, windowWidth, windowHeight, windowWidth, windowHeight, dfColor, GameWindow)
        DrawUITitle(UIEnum.WORLDMAP, wPos)
        ' Only world indices 1 to 30 carry a grid; anything else stops after the frame.
        If loop1 = 0 Or loop1 > 30 Then Exit Sub
        Sprite = World(loop1).Sprite
        If Sprite = 0 Then
            Exit Sub
        End If
        mapCount = World(loop1).Files * World(loop1).Column
        sizeb = New Vector2(World(loop1).sizeX, World(loop1).sizeY)
        ' Centres the grid in the 750x550 area whose centre is at wPos + (390, 319). With Files =
        ' 4 and sizeX = 100 the grid is 400 wide, so its left edge is wPos.X + 390 - 200 = wPos.X
        ' + 190.
        sizef = New Vector2(wPos.X + 15 + 375 - sizeb.X * World(loop1).Files / 2, wPos.Y + 44 + 275 - sizeb.Y * World(loop1).Column / 2)
        If NotValid(Sprite, GraphicFiles(30).Max) Then Exit Sub

        If IsNothing(Tex_Worldmap(Sprite)) Then Exit Sub
        RenderTexture(Tex_Worldmap(Sprite), sizef.X + World(loop1).offsetX, sizef.Y + World(loop1).offsetY, 0, 0, Tex_Worldmap(Sprite).Size.X, Tex_Worldmap(Sprite).Size.Y, Tex_Worldmap(Sprite).Size.X, Tex_Worldmap(Sprite).Size.Y, dfColor, GameWindow, 0, False, False, 0, True)

        ' Picks the Spanish map name when the client language is ES, otherwise the default name.
        Mapname = If(GetClientLanguage() = MyLanguage.ES, Map.ESName, Map.Name)
        ' The acronym starts with a space, so it reads as a suffix to the region name.
        DrawFonte(MapRegion(Map.Region).Name(GetClientLanguage()) & GetMapAcronym(Map.Name), dfColor, wPos.X + 30, wPos.Y + 53, 0, GameWindow)

        DrawFonte(GetMapName(Mapname), dfColor, wPos.X + 30, wPos.Y + 72, 0, GameWindow)

        For i = 1 To mapCount
            mapNum = World(loop1).Map(i).Num

            Smiley = 2
            ' Files is the number of cells per row. For cell i = 6 with Files = 4, row = 5 \ 4 = 1
            ' and column = 5 Mod 4 = 1.
            y1 = sizef.Y + (sizeb.Y * ((i - 1) \ World(loop1).Files))
            x1 = sizef.X + (sizeb.X * ((i - 1) Mod World(loop1).Files))


            ' Party and own-position markers apply only to map numbers 1 to 300. Cells outside
            ' that range keep Smiley = 2.
            If mapNum > 0 And mapNum <= 300 Then


                ' Smiley selects a 16-pixel frame in Tex_UI(12) at x = 16 * Smiley. 2 is the
                ' default, 4 means another party member is on that map, and 0 means the player's
                ' own map. The own-map check runs last, so it overrides 4.
                If Party.Leader > 0 Then

                    For playerid = 1 To Party.MemberCount
                        If Not Party.Member(playerid).index = MyIndex Then

                            If Party.Member(playerid).Map = mapNum Then
                                Smiley = 4
                                Exit For
                            End If

                        End If
                    Next
                End If

                If Player(MyIndex).GetMap = mapNum Then
                    RenderTexture(Tex_White, x1, y1, 0, 0, sizeb.X, sizeb.Y, sizeb.X, sizeb.Y, ColorRGBA(0, 0, 0, 100), GameWindow)
                    Smiley = 0
                End If
            End If


            ' A nonzero Status draws the Tex_Misc(37) icon instead of any marker, and the hover
            ' test below is skipped for that cell.
            If World(loop1).Map(i).Status > 0 Then
                RenderTexture(Tex_Misc(37), x1 + sizeb.X / 2 - 12, y1 + sizeb.Y / 2 - 16, 0, 0, 23, 33, 23, 33, dfColor, GameWindow)
            Else
                If mapNum > 0 Then
                    If Smiley > 0 Then
                        RenderTexture(Tex_UI(12).graphic.texture, x1 + sizeb.X / 2 - 8, y1 + sizeb.Y / 2 - 8, 16 * Smiley, 0, 16, 16, 16, 16, dfColor, GameWindow)
                    Else
                        ' On the player's own cell the marker is the player's class icon from
                        ' Tex_Misc(2 + class) instead of a smiley frame.
                        RenderTexture(Tex_Misc(2 + Player(MyIndex).GetClass), x1 + sizeb.X / 2 - 8, y1 + sizeb.Y / 2 - 8, 0, 0, 15, 15, 15, 15, dfColor, GameWindow)
                    End If
                End If
            End If

            If mapNum > 0 Then
                ' The hover test uses the mouse position against the 16x16 icon box centred in the
                ' cell. When several cells match, the last one in grid order wins.
                If World(loop1).Map(i).Status = 0 And IsTriggerBox(CurMapPos, New Vector2(x1 + sizeb.X / 2 - 8, y1 + sizeb.Y / 2 - 8), New Vector2(16, 16)) Then
                    If Smiley = 4 Then
                        For playerid = 1 To Party.MemberCount
                            If Not Party.Member(playerid).index = MyIndex Then


                                If Party.Member(playerid).Map = mapNum Then
                                    partyCount += 1
                                    sClass(partyCount) = Party.Member(playerid).Classes
                                    sWho(partyCount) = Party.Member(playerid).Name


                                End If

                            End If
                        Next
                    End If
                    hoverIndex = i
                End If
            End If

            If Not NotAdmin() Then
                If frmEditor_World.Visible Then
                    ' The editor combo box is zero-based while cells count from 1, hence i - 1.
                    If frmEditor_World.cmbSelect.SelectedIndex = i - 1 Then
                        RenderTexture(Tex_White, x1, y1, 0, 0, sizeb.X, sizeb.Y, sizeb.X, sizeb.Y, ColorRGBA(0, 0, 0, 100), GameWindow)
                    End If
                End If
            End If

        Next

        If hoverIndex > 0 Then
            ' Recomputes the hovered cell's icon corner, i.e. the cell origin plus half the cell
            ' size minus 8.
            y1 = sizef.Y + (sizeb.Y * ((hoverIndex - 1) \ World(loop1).Files) + sizeb.Y / 2 - 8)
            x1 = sizef.X + (sizeb.X * ((hoverIndex - 1) Mod World(loop1).Files) + sizeb.X / 2 - 8)
            Mapname = GetMapName(MapList(World(loop1).Map(hoverIndex).Num).Name(GetClientLanguage()))

            If partyCount > 0 Then
                ' Each party panel is 34 pixels higher than the previous one, starting 34 above
                ' the 48-high name panel. Entry 1 sits lowest.
                For i = partyCount To 1 Step -1
                    X = x1 - 75.5 + 5
                    Y = y1 - 48 - (i * 34)

                    RenderTexture(Tex_UI(67).graphic.texture, X, Y, 0, 0, 151, 33, 151, 33, dfColor, GameWindow)
                    RenderTexture(Tex_Misc(2 + sClass(i)), X + 6, Y + 9, 0, 0, 15, 15, 15, 15, dfColor, GameWindow)
                    DrawFonte(sWho(i), dfColor, AlignCenter(sWho(i), X + 80, 1), Y + 7, 0, GameWindow, False, 1, Nothing, Nothing, Ratio:=1)
                Next
            End If

            ' The 151-wide panel starts 70.5 left of the icon corner, which puts its midpoint 3
            ' pixels left of the cell centre. Its 48-high part is taken from y = 36 in the
            ' texture.
            RenderTexture(Tex_UI(67).graphic.texture, x1 - 75.5 + 5, y1 - 48, 0, 36, 151, 48, 151, 48, dfColor, GameWindow)
            DrawFonte(Mapname, dfColor, AlignCenter(Mapname, x1 - 75.5 + 5 + 78, 1), y1 - 41, 0, GameWindow, False, 1, Nothing, Nothing, Ratio:=1)
        End If

    End Sub

    Sub OpenWorldmap(Sprite As UShort)

        ' Nothing happens for a sprite outside the worldmap graphic range.
        If NotValid(Sprite, GraphicFiles(30).Max) Then Exit Sub
        ' Loads the texture from GUI\worldmap\ only on first use, so repeated opens reuse it. The
        ' draw routine still checks for Nothing because it reads its sprite from World, not from
        ' this argument.
        If IsNothing(Tex_Worldmap(Sprite)) Then LoadTexture(New Tuple(Of MyTexture, UShort, String)(MyTexture.Worldmap, Sprite, "GUI\worldmap\"))
        Call GUIAction(UIEnum.WORLDMAP, False)

    End Sub

    Public Function GetMapName(Name As String) As String

        ' Returns vbNullString for null or empty input.
        If String.IsNullOrEmpty(Name) Then Return vbNullString
        Dim open = InStr(Name, "[")
        Dim close = InStr(Name, "]")
        If close > Name.Length Then Return vbNullString

        ' Only the first bracket pair is removed, using InStr's 1-based positions. For "[AB]
        ' Forest", open = 1 and close = 4, so Remove(0, 4) leaves " Forest".
        If open > 0 And close > 0 Then
            Name = Name.Remove(open - 1, close - open + 1)
        End If

        Return Name
    End Function

    Public Function GetMapAcronym(Name As String) As String
        ' Bracket positions are read from the current Map.Name, and the only caller passes
        ' Map.Name itself.
        Dim Num = InStr(Map.Name, "[")
        Dim Num2 = InStr(Map.Name, "]")
        If Num > 0 AndAlso Num2 > 0 Then
            ' Keeps the first Num2 characters, which ends at the "]". For "[AB] Forest", Num2 = 4
            ' keeps "[AB]", and stripping both brackets gives " AB".
            GetMapAcronym = " " & Name.Remove(Num2, Name.Length - Num2)

            GetMapAcronym = GetMapAcronym.Replace("[", "")
            GetMapAcronym = GetMapAcronym.Replace("]", "")
        Else
            GetMapAcronym = ""
        End If

        Return GetMapAcronym
    End Function

    Public Sub IsWorldMap()
        Dim i, x, y As Integer

        Dim wNum As Integer = 1

        Dim wPos As Vector2 = New Vector2(getScreenPositionX(22), getScreenPositionY(22))
        Dim sizef As Vector2 = New Vector2(wPos.X + 15 + 375 - World(wNum).sizeX * World(wNum).Files / 2, wPos.Y + 44 + 275 - World(wNum).sizeY * World(wNum).Column / 2)
        Dim mapCount As Integer = World(wNum).Files * World(wNum).Column
        For loop1 = 1 To mapCount
            y = World(wNum).Map(loop1).Num

            If y > 0 And y <= 300 Then
                x = wPos.Y + (World(wNum).sizeY * ((loop1 - 1) \ World(wNum).Files))
                i = wPos.X + (World(wNum).sizeX * ((loop1 - 1) Mod World(wNum).Files))

                If Player(MyIndex).GetMap = y Then
                Else
                    If World(wNum).Map(loop1).Status > 0 Then
                    End If

                End If

            End If

        Next

    End Sub

    Public Sub Input_WorldMap(ByVal MyButton As Byte, ByVal Handle As Byte)

        Select Case Handle
            Case 1 ' renderhandle

                Dim EnumID As Integer = UIEnum.WORLDMAP
                Dim controlhandle = 50
                Dim controlvalue As UShort = 0
                ' Clicks go first to the window's generic control handling with control handle 50.
                ' Only when that declines does MyButton reach the click cases.
                If Not HandleMouseDownByWindow(EnumID, controlhandle, controlvalue) Then
                    Select Case MyButton
                        Case 1 ' click
                        Case 2 ' double click
                    End Select
                End If

            Case 2 ' closebutton
                ' Closes the world-map window through the shared close-button handler.
                If Input_CloseButton(UIEnum.WORLDMAP, True) = True Then Exit Sub
        End Select

    End Sub


End Module
