Partial Module modGraphics

    ''' <summary>
    ''' Draws one in-game frame, the counterpart of Render_Menu: the map and everything on it in
    ''' the GameZoom view from the ground up (parallax, lower tileset, events, resources, items,
    ''' low animations, NPCs, players, projectiles, upper tileset, high animations, weather, fog,
    ''' night), then names and floating text, then the interface in the plain view, the fade
    ''' effects and the cursor.
    ''' </summary>
    Public Sub Render_Game()
        ' Outside the game this returns before touching the window, so nothing here clears or
        ' presents a frame in that state.
        If Not InGame Then Exit Sub

        Try
            ' Pending window events are dispatched once per frame, before anything is drawn.
            GameWindow.DispatchEvents()
            GameWindow.Clear(SFML.Graphics.Color.Black)

            ' The map's player list is fetched once and shared by the player, projectile, night,
            ' name, bar and GUI passes, so every pass works on the same set of players this frame.
            Dim mapPlayerList As List(Of Integer) = GetPlayerList()

            ' The zoomed view is set only for map-space drawing. It is switched back after the
            ' locked block, so interface passes use the plain view.
            SetGameView(True, GameZoom)
            ' The lock is held for every pass that reads map state. Inside it, passes run back to
            ' front, and each later pass paints over the earlier ones.
            SyncLock MapLock
                Draw_Parallax(CurrentParallaxType, CurrentParallax)
                DrawMapTileset(Map.tileA)

                If Not IsNothing(Map.Temp.Events) Then
                    ' The count is capped at the array's upper bound, so a larger EventCount
                    ' cannot index past the array. For example, a count of 12 with events up to 10
                    ' draws 1 to 10. Slot 0 is never drawn.
                    For i As Integer = 1 To Math.Min(Map.Temp.EventCount, UBound(Map.Temp.Events))
                        DrawMapEvents(i)
                    Next
                End If

                ' Only tiles inside TileView are scanned. IsValidMapPoint skips view cells that
                ' fall outside the map before Map.Tile is read.
                For x As Integer = TileView.left To TileView.right
                    For y As Integer = TileView.top To TileView.bottom
                        If IsValidMapPoint(x, y) AndAlso Map.Tile(x, y).Type = TileType.Environment Then drawEnvinroment(Map.Tile(x, y).Data1, x, y)
                    Next
                Next

                If Not IsNothing(MapResource) Then
                    For i As Integer = 1 To Math.Min(Resource_Index, UBound(MapResource))
                        DrawMapResource(i)
                    Next
                End If
                ' This loop has no upper-bound cap, but DrawMapItem itself returns for ids over
                ' 255.
                For i As Integer = 1 To MapItems_HighIndex
                    DrawMapItem(i)
                Next
                For i As Integer = 1 To UBound(Steps)
                    DrawSteps(i)
                Next
                ' Animations have two layers. Layer 0 is drawn here, below NPCs and players, and
                ' layer 1 is drawn after the upper tileset.
                For i As Integer = 1 To AnimationIndex
                    DrawAnimation(i, 0)
                Next

                ' A Num of 0 marks an empty NPC slot, which gets no sprite here and no name later.
                For i As Integer = 1 To MapNpc_HighIndex
                    If MapNpc(i).Num > 0 Then DrawNpc(i)
                Next
                For Each i As Integer In mapPlayerList
                    If CanDrawPlayer(i) Then DrawPlayer(i)
                Next
                Draw_Drill()

                For Each i As Integer In mapPlayerList
                    If IsNothing(Player(i).ProjecTil) Then Continue For
                    ' Player projectiles are limited to slots 1 to 5 even if the array is longer.
                    ' NPC projectiles below use the whole array.
                    For p As Integer = 1 To Math.Min(5, UBound(Player(i).ProjecTil))
                        If Player(i).ProjecTil(p).Num > 0 Then DrawProjectil(i, p)
                    Next
                Next
                For i As Integer = 1 To MapNpc_HighIndex
                    If IsNothing(MapNpc(i).ProjecTil) Then Continue For
                    For p As Integer = 1 To UBound(MapNpc(i).ProjecTil)
                        If MapNpc(i).ProjecTil(p).num > 0 Then DrawNPCProjectil(i, p)
                    Next
                Next

                ' The upper tileset follows every actor and projectile, so those pass behind its
                ' tiles.
                DrawMapTilesetB(Map.tileB)
                For i As Integer = 1 To AnimationIndex
                    DrawAnimation(i, 1)
                Next

                ' Weather, fog and night are drawn over the whole map scene. The night pass also
                ' receives the player list.
                DrawWeather()
                DrawFog(Map.Fog, Map.FogOpacity, False)
                DrawTexNight(mapPlayerList)

                ' Editor overlays come after the night layer, so they are not darkened by it.
                If InMapEditor Then
                    DrawMapAttributes()
                    drawDirOutline()
                    DrawTileOutline()
                End If

                ' Names, bubbles, numbers and action messages are still drawn in the zoomed map
                ' view, above weather and night.
                For i As Integer = 1 To MapNpc_HighIndex
                    If MapNpc(i).Num > 0 Then DrawNpcName(i)
                Next
                For Each i As Integer In mapPlayerList
                    If CanDrawPlayer(i) Then
                        DrawPlayerName(i)
                        DrawPickUpAnimation(i)
                    End If
                Next
                For i As Integer = 1 To UBound(chatBubble)
                    If chatBubble(i).Active Then DrawChatBubble(i)
                Next
                For i As Integer = 1 To UBound(Number)
                    DrawNumber(i)
                Next
                For i As Integer = 1 To ActionMsgIndex
                    DrawActionMsg(i)
                Next
            End SyncLock
            ' From here on, positions are plain screen coordinates.
            SetGameView(False, GameZoom)

            DrawCritical()
            DrawBars(mapPlayerList)
            DrawBossBar()
            DrawPlayerCooldown()
            DrawGUI(mapPlayerList)
            For i As Integer = 1 To UBound(TaskMsg)
                DrawTaskMsg(i)
            Next
            For i As Integer = 1 To Math.Min(LogMsg_HighIndex, UBound(LogMsg))
                DrawLogMsg(i)
            Next
            For i As Integer = 1 To Math.Min(RightLog_HighIndex, UBound(RightLog))
                DrawRightLog(i)
            Next
            DrawServerAnnouncement()
            DrawGameInfo()
            ' The notification is drawn only while it has text.
            If Not String.IsNullOrEmpty(GameNotify.Text) Then DrawGameNotify()

            ' Effects follow the interface so a fade covers it; Display must stay last.
            Render_Effects()
            DrawCursor()

            GameWindow.Display()

        Catch ex As Exception
            ' Any exception in a pass skips the rest of the frame, including Display. The next
            ' call starts over with Clear.
            GetExceptionInfo(ex, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Draws the shadow of a body sprite: the same frame in translucent black, turned by angle
    ''' degrees. target 1 is a player sprite and 2 an NPC sprite, as in DrawSprite3; pos is in map
    ''' pixels and index is the player or map NPC being drawn.
    ''' </summary>
    Public Sub DrawShadow(ByVal target As Integer, ByVal sprite As Integer, ByVal index As Integer, ByVal pos As Vector2, ByVal rec As Rectangle, ByVal angle As Integer)
        Dim tex As SFML.Graphics.Texture
        ' The target selects both the texture table and its range check. Any target other than 1
        ' or 2 draws nothing.
        Select Case target
            Case 1
                If NotValid(sprite, GraphicFiles(MyTexture.Player).Max) Then Exit Sub
                tex = Tex_Player(sprite).body
            Case 2
                If NotValid(sprite, GraphicFiles(MyTexture.npc).Max) Then Exit Sub
                tex = Tex_Npc(sprite)
            Case Else
                Exit Sub
        End Select
        If IsNothing(tex) Then Exit Sub
        ' Source and destination sizes are equal, so the scale is 1. Black at alpha 100 gives the
        ' shadow tint. No centre point is passed, so the angle rotates the shadow about its
        ' top-left corner.
        RenderTexture(tex, ConvertMapX(pos.x), ConvertMapY(pos.y), rec.X, rec.Y, rec.Width, rec.Height, rec.Width, rec.Height, ColorRGBA(0, 0, 0, 100), GameWindow, angle)
    End Sub

    ''' <summary>
    ''' Draws the cash shop pop-up window (UIEnum.CASHPOPUP) over every other window while it is
    ''' open: CashShopPopUpType 1 shows the coupon code being typed, 2 the item about to be bought
    ''' (slot CashShopPopUpSlot of the open category, read as Input_CashShopPopUp buys it) and 3 the
    ''' selected game card. Its buttons are drawn again on top of the body.
    ''' </summary>
    Public Sub DrawCashShopPopUpUI()
        ' While hidden, this also skips the view reset at the end.
        If Not GUIWindow(UIEnum.CASHPOPUP).Visible Then Exit Sub

        Try
            Dim x As Integer = getScreenPositionX(UIEnum.CASHPOPUP, 0, False)
            Dim y As Integer = getScreenPositionY(UIEnum.CASHPOPUP, 0, False)
            Dim width As Integer = GUIWindow(UIEnum.CASHPOPUP).Width
            Dim height As Integer = GUIWindow(UIEnum.CASHPOPUP).Height
            ' Every text line is centred on this x through AlignCenter.
            Dim centerX As Integer = x + width \ 2

            ' Only windows flagged Zoom switch to their own scaled view. The reset after the Try
            ' restores the view in either case.
            If GUIWindow(UIEnum.CASHPOPUP).Zoom Then SetGameView(True, GetScreenView(UIEnum.CASHPOPUP))

            RenderTexture(Tex_UI(GUIWindow(UIEnum.CASHPOPUP).pic).graphic.texture, x, y, 0, 0, width, height, width, height, dfColor, GameWindow)
            DrawUITitle(UIEnum.CASHPOPUP, New Vector2(x, y - 11))

            Select Case CashShopPopUpType
                Case 1
                    ' A null code is shown as empty. AlignCenter measures only the code, so
                    ' appending chatShowLine does not shift the centred position.
                    Dim code As String = If(CashShopPopUpCode, "")
                    DrawFonte(code & chatShowLine, dfColor, AlignCenter(code, centerX, 1), y + 40, 0, GameWindow, False, 1)
                Case 2
                    If CashShopPopUpSlot > 0 Then
                        Dim shopCategory As Integer, shopSlot As Integer
                        ' Category 1, sub-category 1 reads the zero-based HotItem list, whose
                        ' entries name the real shop category and slot. For example, slot 3 reads
                        ' HotItem(2). Other categories map through the Category table and use the
                        ' slot directly.
                        If CashCategory = 1 And CashSubCategory = 1 Then
                            shopCategory = HotItem(CashShopPopUpSlot - 1).Category
                            shopSlot = HotItem(CashShopPopUpSlot - 1).SubCategory
                        Else
                            shopCategory = Category(CashCategory).SubCategory(CashSubCategory)
                            shopSlot = CashShopPopUpSlot
                        End If
                        With CashShop(shopCategory).Slot(shopSlot)
                            Dim itemName As String = GetItemName(.Item, 0)
                            ' A value of 5, for example, shows as the item name followed by " x5".
                            If .Value > 1 Then itemName &= " x" & .Value
                            DrawItemIcon(.Item, New Vector2(centerX - 16, y + 32), dfColor)
                            DrawFonte(itemName, dfColor, AlignCenter(itemName, centerX, 1), y + 70, 0, GameWindow, False, 1)
                            DrawFonte(CStr(.Price), getColor.Yellow, AlignCenter(CStr(.Price), centerX, 1), y + 86, 0, GameWindow, False, 1)
                        End With
                    End If
                Case 3
                    Dim cardName As String = "", cardPrice As String = ""
                    If IsSteam Then
                        ' The Steam list is checked against Count, while the server list is
                        ' checked against UBound. An index out of range leaves both strings empty,
                        ' so blank lines are drawn.
                        If Not IsNothing(GameCardSteam) AndAlso CashShopPopUpCard < GameCardSteam.Count Then
                            cardName = GameCardSteam(CashShopPopUpCard).name
                            cardPrice = CStr(GameCardSteam(CashShopPopUpCard).price)
                        End If
                    ElseIf Not IsNothing(ServerOption.Promotion.GameCard) AndAlso CashShopPopUpCard <= UBound(ServerOption.Promotion.GameCard) Then
                        cardName = ServerOption.Promotion.GameCard(CashShopPopUpCard).name
                        cardPrice = ServerOption.Promotion.GameCard(CashShopPopUpCard).price
                    End If
                    DrawFonte(cardName, dfColor, AlignCenter(cardName, centerX, 1), y + 40, 0, GameWindow, False, 1)
                    DrawFonte(cardPrice, getColor.Yellow, AlignCenter(cardPrice, centerX, 1), y + 56, 0, GameWindow, False, 1)
            End Select

            ' Buttons are drawn after the body so they sit on top. The close button appears only
            ' when both CloseX and CloseY are positive.
            DrawButtonByWindow(UIEnum.CASHPOPUP)
            If GUIWindow(UIEnum.CASHPOPUP).CloseX > 0 And GUIWindow(UIEnum.CASHPOPUP).CloseY > 0 Then drawCloseButton(UIEnum.CASHPOPUP)
        Catch ex As Exception
            GetExceptionInfo(ex, NameOf(DrawCashShopPopUpUI), False)
        End Try

        ' This sits outside the Try, so the view is reset even after an error or when Zoom was not
        ' set.
        SetGameView(False, GetScreenView(UIEnum.CASHPOPUP))
    End Sub

End Module
