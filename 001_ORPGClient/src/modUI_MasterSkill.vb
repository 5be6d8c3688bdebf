''' <summary>
''' Draws the master skill window for the spell chosen in MasterSkill and handles its learn button,
''' plus hover descriptions for master skill entries in a shop. DrawUI_Masters lays out three star
''' items, a monster card, the resulting spell icon and the AP cost at fixed offsets from the window
''' origin. IsMasterSkillItem hit-tests boxes in the shop window, and DrawMasterSkillItem uses its
''' result to pick between a star item description and a pair of spell descriptions.
''' Input_MasterSkill checks the learning requirements on the client before sending the button
''' press.
''' </summary>
Module modUI_MasterSkill

    ''' <summary>
    ''' Index into Spell; 0 means nothing is selected, and the draw routine ignores values outside 1
    ''' to 255.
    ''' </summary>
    Public MasterSkill As Integer

    Public Sub DrawUI_Masters(ByVal X As Integer, Y As Integer, ByVal Size As Vector2)
        If MasterSkill = 0 Or MasterSkill > 255 Then Exit Sub
        Dim nWidth As Integer, nHeight As Integer, nX As Integer, nY As Integer
        Dim TextDesc As String

        nWidth = Size.x
        nHeight = Size.y
        nX = X
        nY = Y

        RenderTexture(Tex_UI(GUIWindow(UIEnum.MASTERSKILL).pic).graphic.texture, nX, nY, 0, 0, nWidth, nHeight, nWidth, nHeight, dfColor, GameWindow)
        DrawUITitle(UIEnum.MASTERSKILL, New Vector2(nX, nY), Lang.Custom, , 4)

        With Spell(MasterSkill)
            ' The three stars are consecutive item numbers starting at MasterStar, drawn as a
            ' triangle: the second at top centre, the first and third lower left and lower right.
            For ii As Integer = 1 To 3
                Select Case ii
                    Case 1
                        X = nX + 68
                        Y = nY + 96
                    Case 2
                        X = nX + 113
                        Y = nY + 51
                    Case 3
                        X = nX + 158
                        Y = nY + 96
                End Select
                DrawItemIcon(.Int(MySpellInt.MasterStar) + ii - 1, New Vector2(X, Y))
            Next
            DrawMonsterCardIcon(.Int(MySpellInt.MasterCard), New Vector2(nX + 111, nY + 139))
            DrawSpellIcon(Spell(.Int(MySpellInt.Master)).Icon, New Vector2(nX + 113, nY + 202), , True)

            TextDesc = String.Format("AP: {0}", .Int(MySpellInt.MasterAP))
            ' AlignCenter is given the window's centre x (nX + 130) so the AP text is centred
            ' under the icons.
            DrawFonte(TextDesc, ColorRGBA(90, 20, 77, 255), AlignCenter(TextDesc, nX + 130, 3), nY + 240, , GameWindow, False, 3)
        End With
    End Sub

    ''' <summary>
    ''' Card numbers outside 1 to 255 draw nothing.
    ''' </summary>
    Public Sub DrawMonsterCardIcon(ByVal cardNum As Integer, ByVal Pos As Vector2)
        If cardNum <= 0 Or cardNum > 255 Then Exit Sub
        ' The frame comes from a strip of 36-pixel-wide images indexed from 1, e.g. Icon 3 gives
        ' source x 72. The NPC sprite is then drawn 3 pixels inside it from the card's Offset.
        RenderTexture(Tex_Misc(MiscCache.Cards), Pos.x, Pos.y, 36 * (Card(cardNum).Icon - 1), 0, 36, 48, 36, 48, dfColor, GameWindow)
        RenderTexture(Tex_Npc(Npc(Card(cardNum).Num).Int(MyNpcInt.Sprite)), Pos.x + 3, Pos.y + 3, Card(cardNum).Offset.x, Card(cardNum).Offset.y, 30, 42, 30, 42, dfColor, GameWindow)
    End Sub

    Public Sub DrawMasterSkillItem()
        If Not GUIWindow(UIEnum.SHOP).Visible Then Exit Sub
        If ClickOnGUI <> UIEnum.SHOP Then Exit Sub

        If Not Shop(InShop).Type = ShopType.MasterSkill Then Exit Sub
        If NotValid(SelectedShopSlot, 36) Then Exit Sub
        ' The shop slot's ItemValue is the spell number of the master skill on offer.
        Dim ShopSkillNum As Integer = Shop(InShop).TradeItem(SelectedShopSlot).ItemValue
        Dim tmpX As Integer, tmpY As Integer

        ' Hovering box 1 shows the first star item's description at the cursor. Hovering box 2
        ' shows the offered spell and its Master spell side by side, starting one description
        ' width left of the cursor, 3 pixels apart. All positions are divided by ScreenZoom.
        Select Case IsMasterSkillItem()
            Case 1
                tmpX = GlobalX + 16
                tmpY = GlobalY + 16
                DrawItemDescription(Spell(ShopSkillNum).Int(MySpellInt.MasterStar),
                                    tmpX / ScreenZoom, tmpY / ScreenZoom)
            Case 2
                tmpX = GlobalX + 16 - GUIWindow(UIEnum.GUI_DESCRIPTION).Width
                tmpX /= ScreenZoom : tmpY = (GlobalY + 16) / ScreenZoom

                DrawSpellDesc(ShopSkillNum, tmpX, tmpY)
                DrawSpellDesc(Spell(ShopSkillNum).Int(MySpellInt.Master), tmpX + GUIWindow(UIEnum.GUI_DESCRIPTION).Width + 3, tmpY)
        End Select
    End Sub

    ''' <summary>
    ''' Returns 1 or 2 for the hovered box, or 0. Coordinates are zoomed screen pixels, e.g. at zoom
    ''' 2 box 1 starts at nX + 144 and is 64 pixels square. For i = 3 no case matches, so box 2's
    ''' position is tested again and the result has already been decided.
    ''' </summary>
    Public Function IsMasterSkillItem() As Byte
        Dim X As Integer, Y As Integer
        Dim nX As Integer = GetUIPos(UIEnum.SHOP, False).x - 3 * ScreenZoom
        Dim nY As Integer = GetUIPos(UIEnum.SHOP, False).y + 4 * ScreenZoom

        For i As Byte = 1 To 3
            Select Case i
                Case 1
                    X = nX + 72 * ScreenZoom
                    Y = nY + 202 * ScreenZoom
                Case 2
                    X = nX + 183 * ScreenZoom
                    Y = nY + 202 * ScreenZoom
            End Select

            If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(X, Y), New Vector2(32 * ScreenZoom, 32 * ScreenZoom)) Then
                Return i
            End If
        Next
        Return 0
    End Function

    Public Sub Input_MasterSkill(ByVal myButton As Byte, ByVal Handle As Byte)
        Select Case Handle
                '//////////////////////////////////////
            Case InputType.MouseDown
                ' The button cases are empty, so when HandleMouseDownByWindow returns 0 the event
                ' just ends.
                If HandleMouseDownByWindow(UIEnum.MASTERSKILL) = 0 Then
                    Select Case myButton
                        Case MOUSE.Left
                        Case MOUSE.Right
                    End Select
                    Exit Sub
                End If
                '//////////////////////////////////////
            Case InputType.MouseUp
                If Input_CloseButton(UIEnum.MASTERSKILL, True) Then Exit Sub

                If myButton = MOUSE.Left Then
                    Dim tempButton As Boolean
                    Dim ActionID As UShort
                    Dim Status(2) As Boolean

                    ' Tries button ids 1 to 50 until HandleMouseUpByWindow reports a hit through
                    ' tempButton.
                    For i = 1 To 50
                        ActionID = HandleMouseUpByWindow(UIEnum.MASTERSKILL, i, tempButton)

                        ' The first failed requirement logs a message and exits without sending.
                        ' The requirements are: the Master spell is not already among the 42 known
                        ' spells, the required card has level above 0, achievement points reach
                        ' MasterAP, and all three stars are in the inventory.
                        If ActionID = GUIWindow(UIEnum.MASTERSKILL).button(1) Then
                            For o = 1 To 42
                                If PlayerSpells(o).Spell = Spell(MasterSkill).Int(MySpellInt.Master) Then
                                    CheckLogMsg(GetText(406), getColor.Red)
                                    Exit Sub
                                End If
                            Next
                            If Not PlayerCards(Spell(MasterSkill).Int(MySpellInt.MasterCard)).Level > 0 Then
                                CheckLogMsg(GetText(408, {GetNpcName(Card(Spell(MasterSkill).Int(MySpellInt.MasterCard)).Num)}), getColor.Red)
                                Exit Sub
                            End If

                            If Player(MyIndex).GetAchievementPoints() < Spell(MasterSkill).Int(MySpellInt.MasterAP) Then
                                CheckLogMsg(GetText(409), getColor.Red)
                                Exit Sub
                            End If
                            ' Scans the 49 inventory slots and flags each star found, e.g. with
                            ' MasterStar 100 the items 100, 101 and 102 must each appear in some
                            ' slot.
                            For o = 1 To 49
                                Select Case PlayerInv(o).id
                                    Case Spell(MasterSkill).Int(MySpellInt.MasterStar)
                                        Status(0) = True
                                    Case Spell(MasterSkill).Int(MySpellInt.MasterStar) + 1
                                        Status(1) = True
                                    Case Spell(MasterSkill).Int(MySpellInt.MasterStar) + 2
                                        Status(2) = True
                                End Select
                            Next
                            For o = 0 To UBound(Status)
                                If Status(o) = False Then
                                    CheckLogMsg(GetText(410), getColor.Red)
                                    Exit Sub
                                End If
                            Next
                            ' The request is sent only after every check above has passed.
                            Send_Button(UIEnum.MASTERSKILL, 1)
                        End If
                        If tempButton Then Exit For
                    Next
                ElseIf myButton = MOUSE.Right Then

                End If
                '//////////////////////////////////////
            Case InputType.MouseDoubleClick
        End Select
    End Sub

End Module
