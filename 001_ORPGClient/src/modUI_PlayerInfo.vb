' Holds the data for the window that inspects another player, and draws and handles that window.
' GetPlayerInfo copies a player on the local player's map from the Player array into PlayerInfo.
' DrawUI_PlayerInfo and DrawPlayerIllustration then draw only from PlayerInfo and PlayerInfoExtra.
' PlayerInfoInv is set by Input_PlayerInfo and chooses normal (0) or cash (1) equipment, both for
' drawing slots and for hover tests in DrawPlayerInfoItemDesc. When no slot is hovered,
' CanPlayerSet hit-tests the favourite award icons for a tooltip; ClearPlayerInfo resets all of
' this state.
Imports SFML.Graphics

Module modUI_PlayerInfo
    ''' <summary>
    ''' GetPlayerInfo sizes the arrays: equipment 0 to 16 and CashEquip 0 to 12 (both used from 1),
    ''' Stats 0 to 6, FavAwards 0 to 6 and Vital 0 to 3.
    ''' </summary>
    Structure PlayerInfoRec
        Dim name As String
        Dim level As Integer
        Dim Honor As Integer
        Dim Classes As Integer
        Dim Attack As Integer
        Dim Defense As Integer
        Dim Sprite As Integer
        Dim Hair As Integer
        Dim Index As Integer
        Dim Stats() As Integer
        Dim Vital() As Integer
        Dim Sex As Byte
        ''' <summary>
        ''' Tint applied to the hair textures and to the class back layers drawn behind the face in
        ''' DrawPlayerIllustration.
        ''' </summary>
        Dim HairTint As Color
        Dim equipment() As clsItem.InventorySlot
        Dim CashEquip() As clsItem.InvItemRec
        ''' <summary>
        ''' GetPlayerInfo fills this by matching Sprite and Hair against the class tables.
        ''' DrawPlayerIllustration replaces the hair for classes 1 to 4 and skips the face when
        ''' Sprite is 0.
        ''' </summary>
        Dim Face As IllustrationRec
        Dim FavAwards() As FavAwardsRec
        ''' <summary>
        ''' stats set to False makes attack, defense and the stat wheel show "?". debug opens the
        ''' side panel, but only when Options.Debug is also on.
        ''' </summary>
        Dim settings As PlayerInfoSettings
        ''' <summary>
        ''' When above zero, the window draws Tex_Npc of this number instead of the composed
        ''' character.
        ''' </summary>
        Dim Polymorph As Integer
        ''' <summary>
        ''' 1-based: drawing reads Pins(Pin - 1), and 0 means no pin is shown.
        ''' </summary>
        Dim Pin As Integer

        Structure PlayerInfoSettings
            Dim stats As Boolean
            Dim debug As Boolean
        End Structure
    End Structure

    Structure FavAwardsRec
        Dim Num As Integer
        ''' <summary>
        ''' Shown as-is in the award tooltip next to the icon.
        ''' </summary>
        Dim GetDate As String
    End Structure

    Structure IllustrationRec
        Dim Sprite As Integer
        Dim Hair As Integer
    End Structure

    ''' <summary>
    ''' Read only by the debug panel. ClearPlayerInfo sizes inv 0 to 49 (the panel reads 1 to 49)
    ''' and profession 0 to 5.
    ''' </summary>
    Structure PlayerInfoExtraRec
        Dim inv() As clsItem.InvItemRec

        Structure PlayerInfoProfession
            Dim level As Byte
            Dim points As Byte
            Dim exp As UInteger
            Dim earned As UInteger
            ''' <summary>
            ''' Shown in the debug text as "Times: times / earned".
            ''' </summary>
            Dim times As Long
        End Structure

        Dim profession() As PlayerInfoProfession
    End Structure

    Public PlayerInfo As PlayerInfoRec
    Public PlayerInfoExtra As PlayerInfoExtraRec

    ''' <summary>
    ''' 0 selects normal equipment and 1 selects cash equipment. It is passed as PlayerInfoInv + 1,
    ''' giving type 1 or 2, to DrawEquipmentSlots and IsPlayerInfoItem.
    ''' </summary>
    Private PlayerInfoInv As Byte
    ''' <summary>
    ''' Unscaled slot grid origin inside the window. IsPlayerInfoItem multiplies these by ScreenZoom
    ''' for hit tests.
    ''' </summary>
    Public Const PlayerInfoEqTop As Long = 88
    Public Const PlayerInfoEqLeft As Long = 101
    ''' <summary>
    ''' Gap between 32-pixel slots, so the slot pitch is 36 unscaled pixels.
    ''' </summary>
    Public Const PlayerInfoEqOffsetX As Long = 4
    Public Const PlayerInfoEqOffsetY As Long = 4

    '###################################################################################################################################
    '##                                                   User Interface Player Info                                                  ##
    '###################################################################################################################################
    Public Sub DrawUI_PlayerInfo(ByVal X As Integer, ByVal Y As Integer, ByVal Size As Vector2)
        ' Size sets the drawn area of the background texture. sWidth is reused later as the window
        ' width for the debug panel.
        Dim sWidth As Integer = Size.x
        Dim sHeight As Integer = Size.y

        Try
            ' The illustration is drawn before the background texture, so where the two overlap
            ' the window art lies on top.
            DrawPlayerIllustration(New Vector2(X, Y))
            RenderTexture(Tex_UI(GUIWindow(UIEnum.PLAYERINFO).pic).graphic.texture, X, Y, 0, 0, sWidth, sHeight, sWidth, sHeight, dfColor)

            DrawUITitle(UIEnum.PLAYERINFO, New Vector2(X, Y), Lang.Custom)

            ' The class icon is Tex_Misc at 2 plus the class number, 15x15.
            RenderTexture(Tex_Misc(2 + PlayerInfo.Classes), X + 15, Y + 65, 0, 0, 15, 15, 15, 15, dfColor)

            ' The prefix is "Nv." for a Spanish client and "Lv." otherwise, e.g. "Lv.12 - name",
            ' centred on X + 131.
            Dim String1 As String = String.Format("{0}{1} - {2}", IIf(GetClientLanguage() = MyLanguage.ES, "Nv.", "Lv."), PlayerInfo.level, PlayerInfo.name)
            DrawFonte(String1, dfColor, AlignCenter(String1, X + 131, 1), Y + 63, 0, GameWindow)

            Dim buffer As String
            ' A polymorphed player is drawn as the NPC sprite in a 64x64 box in place of the
            ' paperdoll.
            If PlayerInfo.Polymorph > 0 Then
                RenderTexture(Tex_Npc(PlayerInfo.Polymorph), X + 23, Y + 86, 0, 0, 64, 64, 64, 64, dfColor)
            Else
                With PlayerInfo
                    NewDrawPlayerCharacter(New Vector2(X + 23, Y + 86), .Sprite, .Classes, .Hair, .HairTint, .equipment.Clone, .CashEquip.Clone, EquipmentType.freemium, 0)
                End With
            End If

            If PlayerInfo.Pin > 0 Then
                ' The pin icon is drawn at 26x26 over the character with alpha 225.
                DrawItemIcon(Pins(PlayerInfo.Pin - 1).Item, New Vector2(X + 71, Y + 128), ColorRGBA(255, 255, 255, 225), Nothing, New Vector2(26, 26), , , True)
            End If

            ' The second vector picks the slot set: 1 for normal, 2 for cash. This is the same
            ' value IsPlayerInfoItem gets for hover tests.
            DrawEquipmentSlots(PlayerInfo, New Vector2(1, PlayerInfoInv + 1), New Vector2(X - 20, Y + 14))

            Dim offSetX As Integer = X + 32
            Dim offSet As Integer = Y + 158

            ' The value column is right-aligned at offSetX + 64, about 19 pixels per row. The rows
            ' are HP, attack, defense, a fixed "100" and honor.
            DrawFonte(PlayerInfo.Vital(Vitals.HP).ToString, dfColor, rightAlign(PlayerInfo.Vital(Vitals.HP).ToString, offSetX + 64, 1), offSet)

            ' With stats hidden, "?" takes the place of the number.
            buffer = IIf(PlayerInfo.settings.stats, PlayerInfo.Attack.ToString, "?")
            DrawFonte(buffer, dfColor, rightAlign(buffer, offSetX + 64, 1), offSet + 19)

            buffer = IIf(PlayerInfo.settings.stats, PlayerInfo.Defense.ToString, "?")
            DrawFonte(buffer, dfColor, rightAlign(buffer, offSetX + 64, 1), offSet + 37)

            buffer = "100"
            DrawFonte(buffer, dfColor, rightAlign(buffer, offSetX + 65, 1), offSet + 56)

            DrawFonte(PlayerInfo.Honor.ToString, dfColor, rightAlign(PlayerInfo.Honor.ToString, offSetX + 51, 1), offSet + 75)

            DrawFonte(GetText(125), dfColor, AlignCenter(GetText(125), X + 73, 1), Y + 257)
            ' Sums stats 1, 2, 3, 5 and 6, the same five the wheel draws. Each bar is sized as a
            ' share of this total.
            Dim totalStats As Integer = 0
            For i As Integer = 1 To 6
                If i <> 4 Then
                    totalStats += PlayerInfo.Stats(i)
                End If
            Next

            Dim index As Integer
            ' Places five stat icons: i 1 to 3 in a column at X + 72, and i 5 and 6 left and right
            ' of the middle row. index picks the 17-pixel icon column, so i = 3 shows icon 4 and i
            ' = 6 shows icon 3. No case matches i = 4.
            For i As Integer = 1 To 6
                Dim statColor As Color = dfColor
                Select Case i
                    Case 1
                        offSetX = X + 72
                        offSet = Y + 297

                        statColor = ColorRGBA(202, 0, 0, 255)
                        index = 1
                    Case 2
                        offSetX = X + 72
                        offSet = Y + 331

                        statColor = ColorRGBA(157, 144, 146, 255)
                        index = 2
                    Case 3
                        offSetX = X + 72
                        offSet = Y + 365

                        statColor = ColorRGBA(0, 126, 255, 255)
                        index = 4
                    Case 5
                        offSetX = X + 38
                        offSet = Y + 331

                        statColor = ColorRGBA(228, 151, 40, 255)
                        index = 5
                    Case 6
                        offSetX = X + 106
                        offSet = Y + 331

                        statColor = ColorRGBA(55, 166, 91, 255)
                        index = 3
                End Select

                If i <> 4 Then
                    If PlayerInfo.settings.stats Then
                        Dim name As String = PlayerInfo.Stats(i).ToString
                        ' The two divisions by 28 cancel, leaving Stats(i) / totalStats * 28. E.g.
                        ' a stat of 20 out of a total of 80 gives 0.25 * 28 = 7 pixels, rounded on
                        ' assignment to Integer.
                        Dim uvY As Integer = (PlayerInfo.Stats(i) / 28 / (totalStats / 28)) * 28

                        ' The bar's y is the bottom of a 28-pixel box (offSet + 15). uvY and its
                        ' negative are passed as the two heights, so the bar size follows the
                        ' stat's share.
                        RenderTexture(Tex_Misc(23), offSetX - 16, offSet - 13 + 28, 0, 0, 28, -uvY, 28, uvY, statColor)
                        ' Icon source x is (index - 1) * 17 in the Tex_Misc(24) strip.
                        RenderTexture(Tex_Misc(24), offSetX - 11, offSet - 11, 0 + (index - 1) * 17, 0, 17, 17, 17, 17, dfColor)
                        DrawFonte(name, dfColor, AlignCenter(name, offSetX + 2, 1), offSet)
                    Else
                        RenderTexture(Tex_Misc(24), offSetX - 11, offSet - 11, 0 + (index - 1) * 17, 0, 17, 17, 17, 17, dfColor)
                        DrawFonte("?", dfColor, AlignCenter("?", offSetX + 1, 1), offSet)
                    End If
                End If
            Next

            ' The award grid origin. CanPlayerSet must use the same 150 and 288 offsets, scaled,
            ' for its hit tests.
            offSetX = X + 150
            offSet = Y + 288

            DrawFonte(GetText(126), dfColor, AlignCenter(GetText(126), X + 189, 1), Y + 257)

            ' Seven slots in rows of 2, 3 and 2, 39 pixels apart. The middle row is shifted left
            ' 19 pixels and 28 lower; the last row is shifted right 1 pixel and 56 lower. E.g.
            ' slot 3 is at 150 + 39 - 19 = X + 170, Y + 316.
            For slotFav = 0 To 6
                If PlayerInfo.FavAwards(slotFav).Num > 0 Then
                    Select Case slotFav
                        Case 0, 1
                            ' Every favourite shows the icon of its award's first level.
                            RenderTexture(Tex_Awards(Awards(PlayerInfo.FavAwards(slotFav).Num).Level(1).Icon), offSetX + slotFav * 39, offSet, 0, 0, 32, 32, 32, 32, dfColor)
                        Case 2, 3, 4
                            RenderTexture(Tex_Awards(Awards(PlayerInfo.FavAwards(slotFav).Num).Level(1).Icon), offSetX + (slotFav - 2) * 39 - 19, offSet + 28, 0, 0, 32, 32, 32, 32, dfColor)
                        Case 5, 6
                            RenderTexture(Tex_Awards(Awards(PlayerInfo.FavAwards(slotFav).Num).Level(1).Icon), offSetX + (slotFav - 5) * 39 + 1, offSet + 56, 0, 0, 32, 32, 32, 32, dfColor)
                    End Select
                End If
            Next

            If PlayerInfo.settings.debug Then
                ' Exit Sub only skips the debug panel, because it is the last section drawn.
                If Not Options.Debug Then Exit Sub

                ' The panel starts 5 pixels right of the real window width and is 300 pixels wide.
                sWidth = GUIWindow(UIEnum.PLAYERINFO).Width

                RenderTexture(Tex_White, X + (sWidth + 5), Y + 16, 0, 0, 300, GUIWindow(UIEnum.PLAYERINFO).Height, 300, GUIWindow(UIEnum.PLAYERINFO).Height, ColorRGBA(213, 165, 117, 255))

                Dim dx As Integer
                Dim dy As Integer

                ' 49 cells, 7 per row with a 36-pixel pitch. E.g. i = 9 is column 1, row 1, so dx
                ' = X + sWidth + 66 and dy = Y + 140.
                For i As Integer = 1 To 49
                    dx = X + (sWidth + 30) + (36 * ((i - 1) Mod 7))
                    dy = Y + 104 + (36 * ((i - 1) \ 7))

                    RenderTexture(Tex_UI(18).graphic.texture, dx, dy, 0, 0, 32, 32, 32, 32, dfColor)

                    If PlayerInfoExtra.inv(i).num > 0 Then
                        DrawItemIcon(PlayerInfoExtra.inv(i).num, New Vector2(dx, dy), dfColor, , , , , False)
                        ' A stack count is drawn only when it is above zero.
                        If PlayerInfoExtra.inv(i).value > 0 Then
                            DrawFonte(PlayerInfoExtra.inv(i).value.ToString, dfColor, dx + 1, dy + 21)
                        End If
                    End If
                Next

                ' Six profession rows, 13 pixels apart. Professions at level 0 leave their row
                ' empty.
                For i As Integer = 0 To 5
                    With PlayerInfoExtra.profession(i)
                        If .level > 0 Then
                            Dim buff As String = String.Format("[{0}] {1} Lv: {2} Times: {3} / {4}", .points, GetEnumName(i, GetType(enumProfession)), .level, .times, .earned)
                            DrawFonte(buff, dfColor, X + sWidth + 14, Y + 19 + (i * 13), 0, GameWindow)
                        End If

                    End With

                Next
            End If
        Catch ex As Exception
            ' Any exception is reported and ends this frame's drawing of the window at the failing
            ' step.
            GetExceptionInfo(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Draws a portrait panel at X + 253, Y + 43 from Pos: a 141x348 backdrop, the class face
    ''' image, then the hair, each cropped and offset per class.
    ''' </summary>
    Public Sub DrawPlayerIllustration(ByVal Pos As Vector2)
        Try
            Dim X = Pos.x
            Dim Y = Pos.y

            ' Fixed True here, so every IIf(hideDecoration, n, 0) below subtracts n and crops the
            ' images.
            Dim hideDecoration As Boolean = True

            Dim spriteSize As New Vector2(0, 0)

            ' Both start from PlayerInfo.Face. hair is then overridden for classes 1 to 4.
            Dim face As UInt16 = PlayerInfo.Face.Sprite
            Dim hair As UInt16 = PlayerInfo.Face.Hair
            Dim hairTint As Color = PlayerInfo.HairTint

            'Retangulo da imagem do personagem
            RenderTexture(Tex_White, X + 253, Y + 43, 0, 0, 141, 348, 141, 348, ColorRGBA(213, 165, 117, 255))

            ' From here the face offsets are relative to Pos + (112, 30).
            X += 112
            Y += 30

            ' Classes 1 to 4 use a fixed hair chosen by sex: Sex 0 takes the first number, any
            ' other value the second. E.g. class 3 gives 9 or 22. Other classes keep Face.Hair.
            Select Case PlayerInfo.Classes
                Case 1
                    hair = IIf(PlayerInfo.Sex = 0, 1, 20)
                Case 3
                    hair = IIf(PlayerInfo.Sex = 0, 9, 22)
                Case 4
                    hair = IIf(PlayerInfo.Sex = 0, 38, 54)
                Case 2
                    hair = IIf(PlayerInfo.Sex = 0, 29, 46)
            End Select

            'Personagem


            If face > 0 Then
                ' The texture size less 15 pixels of height, then cropped per class. E.g. a
                ' 500x600 face in class 3 becomes 268x385.
                spriteSize = New Vector2(Tex_CustomPlayer(face).Size.X, Tex_CustomPlayer(face).Size.Y - 15)

                Select Case PlayerInfo.Classes
                    Case 3
                        spriteSize.y -= IIf(hideDecoration, 200, 0)
                        spriteSize.x -= IIf(hideDecoration, 232, 0)
                        RenderTexture(Tex_CustomPlayer(face), X - 56, Y - 40, 0, 0, spriteSize.x, spriteSize.y, spriteSize.x, spriteSize.y, dfColor)
                    Case 4
                        spriteSize.y -= IIf(hideDecoration, 190, 0)
                        spriteSize.x -= IIf(hideDecoration, 150, 0)
                        ' Classes 4 and 2 first draw a back layer (Tex_Misc 14 or 40), tinted with
                        ' hairTint, behind the face.
                        RenderTexture(Tex_Misc(14), X - 35, Y - 12, 0, 0, 468 - IIf(hideDecoration, 150, 0), 574, 468 - IIf(hideDecoration, 150, 0), 574, hairTint)
                        RenderTexture(Tex_CustomPlayer(face), X - 35, Y - 11, 0, 0, spriteSize.x, spriteSize.y, spriteSize.x, spriteSize.y, dfColor)
                    Case 2
                        spriteSize.y -= IIf(hideDecoration, 215, 0)
                        spriteSize.x -= IIf(hideDecoration, 200, 0)
                        RenderTexture(Tex_Misc(40), X - 85, Y - 24, 0, 0, 468 - IIf(hideDecoration, 100, 0), 574 - IIf(hideDecoration, 100, 0), 468 - IIf(hideDecoration, 100, 0), 574 - IIf(hideDecoration, 100, 0), hairTint)
                        RenderTexture(Tex_CustomPlayer(face), X - 85, Y - 24, 0, 0, spriteSize.x, spriteSize.y, spriteSize.x, spriteSize.y, dfColor)
                    Case Else
                        spriteSize.y -= IIf(hideDecoration, 200, 0)
                        spriteSize.x -= IIf(hideDecoration, 115, 0)

                        RenderTexture(Tex_CustomPlayer(face), X - 65, Y, 0, 0, spriteSize.x, spriteSize.y, spriteSize.x, spriteSize.y, dfColor)
                End Select
            End If

            ' Hair offsets are relative to Pos + (302, 42).
            X += 190
            Y += 12

            'Cabello
            If Not IsNothing(Tex_CustomHair(hair)) Then
                ' Hair is drawn only when its texture is loaded, at full height, with a per-class
                ' width crop.
                spriteSize = New Vector2(Tex_CustomHair(hair).Size.X, Tex_CustomHair(hair).Size.Y)

                Select Case PlayerInfo.Classes
                    Case 3
                        ' Class 3 hair is mirrored horizontally, then Tex_Misc(13) is drawn over
                        ' it untinted.
                        RenderTexture(Tex_CustomHair(hair), X - 90, Y - 4, 0, 0, spriteSize.x, spriteSize.y, spriteSize.x, spriteSize.y, hairTint, , , , , , , Flip.Horizontal)
                        RenderTexture(Tex_Misc(13), X - 110, Y - 19, 0, 0, 222, 124, 222, 124, dfColor)

                    Case 4
                        ' Class 4 hair sits 36 pixels up for Sex 0 and 39 otherwise, with 30
                        ' pixels cut from its width.
                        RenderTexture(Tex_CustomHair(hair), X - 129, Y - IIf(PlayerInfo.Sex = 0, 36, 39), 0, 0, spriteSize.x - IIf(hideDecoration, 30, 0), spriteSize.y, spriteSize.x - IIf(hideDecoration, 30, 0), spriteSize.y, hairTint)
                    Case 2
                        RenderTexture(Tex_CustomHair(hair), X - 275, Y - 36, 0, 0, spriteSize.x - 200, spriteSize.y, spriteSize.x - 200, spriteSize.y, hairTint)
                    Case Else
                        RenderTexture(Tex_CustomHair(hair), X - 95, Y - 12, 0, 0, spriteSize.x - 34, spriteSize.y, spriteSize.x - 34, spriteSize.y, hairTint)
                End Select
            End If
        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the item number to draw in paperdoll draw slot Slot, or 0. freemium reads the live
    ''' player when playerIndex &gt; 0, otherwise the passed arrays. free reads _equipment directly.
    ''' Any other type reads the cash arrays.
    ''' </summary>
    Public Function NewGetCharacterBy(ByVal Slot As Byte, ByVal _equipmentType As EquipmentType, ByVal _equipment As clsItem.InventorySlot(), ByVal _cashEquipment As clsItem.InvItemRec(), Optional ByVal playerIndex As UInt16 = 0) As UInt16
        ' Maps the draw slot to an equipment index through paperdoll list 1. The cash branch
        ' replaces it with its own mapping.
        Dim num As UInt16 = PaperdollList(1).Item(Slot)

        ' items
        If _equipmentType = EquipmentType.freemium Then
            If playerIndex > 0 Then
                Return GetPaperdollItem(playerIndex, num)
            Else
                Return NewGetPaperdollPlayerInfo(_equipment, _cashEquipment, num)
            End If
        ElseIf _equipmentType = EquipmentType.free Then
            If num = Equipment.None Then
                Return 0
            Else
                Return _equipment(num).id
            End If
        Else
            'cash items
            If Slot >= 13 Then
                ' Cash paperdoll slots stop at 12, so slot 13 and above yield nothing before
                ' CashPaperdollOrder is read.
                Return 0
            Else
                ' Maps the draw slot to a cash equipment index. CashEquipment.None means that slot
                ' shows no cash item.
                num = CashPaperdollOrder(Slot)

                If num = CashEquipment.None Then
                    Return 0
                Else
                    Return _cashEquipment(num).num
                End If

            End If
        End If
    End Function

    ''' <summary>
    ''' Copies the local player's inventory slot into an InvItemRec. Returns Nothing when not
    ''' playing, when the slot is out of range, or on an exception.
    ''' </summary>
    Public Function GetPlayerInvItem(ByVal invSlot As Byte) As clsItem.InvItemRec
        Try
            If Not IsPlaying(MyIndex) Then
                GetPlayerInvItem = Nothing
                Exit Function
            End If

            ' Valid slots are 1 to 49.
            If invSlot = 0 Or invSlot > 49 Then
                GetPlayerInvItem = Nothing
                Exit Function
            End If

            With PlayerInv(invSlot)
                ' The result is cleared, then stat gets six bytes (0 to 5) even when there are no
                ' enhancements, so callers can index it.
                GetPlayerInvItem = Nothing
                GetPlayerInvItem.stat = New Byte(5) {}
                GetPlayerInvItem.num = .id
                GetPlayerInvItem.value = .value
                ' slot carries the enhancement count, and the upgrades are copied only when it is
                ' above zero.
                GetPlayerInvItem.slot = .enhancement.count
                If .enhancement.count > 0 Then
                    For i As Integer = 0 To 5
                        GetPlayerInvItem.stat(i) = .enhancement.upgrade(i)
                    Next
                End If
            End With
        Catch ex As Exception
            ' The False argument is passed to GetExceptionInfo, and Nothing is returned.
            GetExceptionInfo(ex, False)
            GetPlayerInvItem = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Draws a tooltip for the hovered equipment slot, or falls back to the award tooltip. It does
    ''' nothing unless the window is visible, is the window under ClickOnGUI, and holds a loaded
    ''' player.
    ''' </summary>
    Public Sub DrawPlayerInfoItemDesc()
        If Not GUIWindow(UIEnum.PLAYERINFO).Visible Then Exit Sub
        If ClickOnGUI <> UIEnum.PLAYERINFO Then Exit Sub
        If PlayerInfo.Index = 0 Then Exit Sub

        Dim id As UShort

        ' Returns the 1-based slot under the mouse for the current set, or 0.
        Dim itemNum As Byte = IsPlayerInfoItem(PlayerInfo.Index, GlobalX, GlobalY, PlayerInfoInv + 1)

        If itemNum > 0 Then
            If PlayerInfoInv > 0 Then
                ' In cash mode the item number comes from CashEquip; otherwise it comes from the
                ' normal equipment id.
                id = PlayerInfo.CashEquip(itemNum).num
            Else
                id = PlayerInfo.equipment(itemNum).id
            End If

            ' Adding 16 and dividing by ScreenZoom puts the tooltip 16 screen pixels from the
            ' cursor, in unscaled coordinates.
            DrawItemDescription(id, (GlobalX + 16) / ScreenZoom, (GlobalY + 16) / ScreenZoom, 0, PlayerInfo.equipment(itemNum).enhancement.count, PlayerInfo.equipment(itemNum).enhancement.upgrade)
        Else
            ' No equipment slot is hovered, so check the award icons instead.
            CanPlayerSet()
        End If
    End Sub

    ''' <summary>
    ''' Shows a tooltip for the favourite award under the cursor. Hit tests run in screen pixels
    ''' scaled by ScreenZoom; the tooltip is drawn in unscaled pixels.
    ''' </summary>
    Public Sub CanPlayerSet()
        ' These mirror the 150 and 288 award grid origin in DrawUI_PlayerInfo, scaled to screen
        ' pixels.
        Dim offSetXXX As Integer = GetUIPos(UIEnum.PLAYERINFO).x + (150 * ScreenZoom)
        Dim offSetYYY As Integer = GetUIPos(UIEnum.PLAYERINFO).y + (288 * ScreenZoom)

        ' The tooltip position: cursor plus 16, divided by ScreenZoom.
        Dim tOffSetX As Integer = (GlobalX + 16) / ScreenZoom
        Dim tOffSetY As Integer = (GlobalY + 16) / ScreenZoom

        Dim award As Integer
        Dim data As String = ""

        ' Only filled slots are tested, and the first hit wins through Exit For.
        For slotFav = 0 To 6
            If PlayerInfo.FavAwards(slotFav).Num > 0 Then
                Select Case slotFav
                    Case 0, 1
                        If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(offSetXXX + (slotFav * (39 * ScreenZoom)), offSetYYY), New Vector2(32 * ScreenZoom, 32 * ScreenZoom), False) Then
                            award = PlayerInfo.FavAwards(slotFav).Num
                            data = PlayerInfo.FavAwards(slotFav).GetDate
                            Exit For
                        End If
                    Case 2, 3, 4
                        ' E.g. at zoom 1, slot 4 tests x = base + 2 * 39 - 19 = base + 59 and y =
                        ' base + 28, matching the drawn icon.
                        If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(offSetXXX + ((slotFav - 2) * (39 * ScreenZoom) - 19 * ScreenZoom), offSetYYY + (28 * ScreenZoom)), New Vector2(32 * ScreenZoom, 32 * ScreenZoom), False) Then
                            award = PlayerInfo.FavAwards(slotFav).Num
                            data = PlayerInfo.FavAwards(slotFav).GetDate
                            Exit For
                        End If
                    Case 5, 6
                        If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(offSetXXX + ((slotFav - 5) * (39 * ScreenZoom) + 1), offSetYYY + (56 * ScreenZoom)), New Vector2(32 * ScreenZoom, 32 * ScreenZoom), False) Then
                            award = PlayerInfo.FavAwards(slotFav).Num
                            data = PlayerInfo.FavAwards(slotFav).GetDate
                            Exit For
                        End If
                End Select
            End If
        Next

        ' award stays 0 when no icon is hovered, so nothing is drawn.
        If award > 0 Then
            RenderTexture(Tex_UI(54).graphic.texture, tOffSetX, tOffSetY, 0, 0, 195, 98, 195, 98, dfColor)
            DrawFonte(GetAwardName(award), dfColor, tOffSetX + 8, tOffSetY + 3, , GameWindow, , FontType.Bold)
            RenderTexture(Tex_Awards(Awards(award).Level(1).Icon), tOffSetX + 9, tOffSetY + 27, 0, 0, 64, 64, 32, 32, dfColor)
            ' The description starts at 97, just under the 98-pixel header box.
            DrawDesc(GetAwardDesc(Awards(award).Desc), New Vector2(tOffSetX, tOffSetY + 97))
            DrawFonte(data, dfColor, tOffSetX + 80, tOffSetY + 25, , GameWindow, , FontType.Bold)
        End If
    End Sub

    ''' <summary>
    ''' Returns the slot (1-based) whose 32-pixel box contains X, Y, or 0 when the loop finds none.
    ''' Type 1 checks 16 normal slots in 4 columns; any other type checks 12 cash slots in 3
    ''' columns. Coordinates are screen pixels scaled by ScreenZoom.
    ''' </summary>
    Function IsPlayerInfoItem(ByVal Index As Integer, ByVal X As Single, ByVal Y As Single, Optional ByVal EquipmentType As Byte = 1) As Byte
        Dim eqFind As Boolean
        Dim eqOffset As Vector2 = New Vector2(0, 0)
        Dim i As Integer

        For i = 1 To IIf(EquipmentType = 1, 16, 12)
            Select Case EquipmentType
                Case 1
                    ' eqFind marks slots to skip: an id of 0 or less, or above 2000.
                    If Player(Index).GetEquipmentId(i) <= 0 OrElse Player(Index).GetEquipmentId(i) > 2000 Then eqFind = True

                    ' E.g. at zoom 1, i = 6 is column 1, row 1, so x = ui.x + 1 + 101 + 36 = ui.x
                    ' + 138 and y = ui.y + 21 + 88 + 36 = ui.y + 145.
                    eqOffset.x = (GetUIPos(UIEnum.PLAYERINFO).x) + (1 * ScreenZoom) + (PlayerInfoEqLeft * ScreenZoom) + ((PlayerInfoEqOffsetX * ScreenZoom) + (32 * ScreenZoom)) * ((i - 1) Mod 4)
                    eqOffset.y = (GetUIPos(UIEnum.PLAYERINFO).y) + (21 * ScreenZoom) + (PlayerInfoEqTop * ScreenZoom) + ((PlayerInfoEqOffsetY * ScreenZoom) + (32 * ScreenZoom)) * ((i - 1) \ 4)
                Case Else
                    If GetPlayerCashEquipment(Index, i) <= 0 OrElse GetPlayerCashEquipment(Index, i) > 2000 Then eqFind = True


                    ' The cash grid starts 137 unscaled pixels from the window's left edge and 116
                    ' from its top.
                    Dim RepaintTopSecondLine = 137
                    If i >= CashEquipment.Glove AndAlso i <= CashEquipment.Ring Then
                        eqOffset.x = (GetUIPos(UIEnum.PLAYERINFO).x) + (1 * ScreenZoom) + (RepaintTopSecondLine * ScreenZoom) + ((PlayerInfoEqOffsetX * ScreenZoom) + (32 * ScreenZoom)) * ((i - 1) Mod 3)
                        eqOffset.y = (GetUIPos(UIEnum.PLAYERINFO).y) + (21 * ScreenZoom) + (95 * ScreenZoom) + ((PlayerInfoEqOffsetY * ScreenZoom) + (32 * ScreenZoom)) * ((i - 1) \ 3)
                    Else
                        eqOffset.x = (GetUIPos(UIEnum.PLAYERINFO).x) + (1 * ScreenZoom) + (RepaintTopSecondLine * ScreenZoom) + ((PlayerInfoEqOffsetX * ScreenZoom) + (32 * ScreenZoom)) * ((i - 1) Mod 3)
                        eqOffset.y = (GetUIPos(UIEnum.PLAYERINFO).y) + (21 * ScreenZoom) + (95 * ScreenZoom) + ((PlayerInfoEqOffsetY * ScreenZoom) + (32 * ScreenZoom)) * ((i - 1) \ 3)
                    End If
            End Select

            If Not eqFind Then
                If IsTriggerBox(New Vector2(X, Y), eqOffset, New Vector2(32 * ScreenZoom, 32 * ScreenZoom), False) Then Return i
            End If

            ' Reset so the next slot is judged on its own item.
            eqFind = False
        Next
    End Function

    ''' <summary>
    ''' Resets the inspected player, switches back to normal equipment and gives the debug panel its
    ''' array sizes.
    ''' </summary>
    Sub ClearPlayerInfo()
        ' Assigning Nothing to the structure resets every field, arrays included, to its default.
        PlayerInfo = Nothing
        PlayerInfoInv = 0
        PlayerInfo.name = ""
        PlayerInfoExtra = Nothing
        ' Sizes 0 to 5 and 0 to 49 cover the loops in the debug panel.
        PlayerInfoExtra.profession = New PlayerInfoExtraRec.PlayerInfoProfession(5) {}
        PlayerInfoExtra.inv = New clsItem.InvItemRec(49) {}
    End Sub

    ''' <summary>
    ''' Fills PlayerInfo for playerIndex. Returns True on success and False when the player is not
    ''' playing, is on another map, or an exception occurs. data and strData supply the seven
    ''' favourite award numbers and their dates.
    ''' </summary>
    Function GetPlayerInfo(ByVal playerIndex As UInt16, ByVal data() As Integer, ByVal strData() As String, Optional ByVal showStats As Boolean = False) As Object
        Try
            ' ReDim without Preserve discards previous contents, so these arrays are emptied even
            ' when the function then returns False.
            ReDim PlayerInfo.equipment(16)
            ReDim PlayerInfo.CashEquip(12)
            ReDim PlayerInfo.Stats(6)
            ReDim PlayerInfo.FavAwards(6)
            ReDim PlayerInfo.Vital(3)

            ' Gives each of the 17 slots an upgrade array of 0 to 5, so the copy below can index
            ' it.
            For i As Integer = 0 To 16
                ReDim PlayerInfo.equipment(i).enhancement.upgrade(5)
            Next i

            ' Only players on the local player's map can be inspected.
            If Not IsPlaying(playerIndex) Then Return False
            If Not GetPlayer(playerIndex).map = GetPlayer(MyIndex).map Then Return False

            With PlayerInfo
                .name = Player(playerIndex).GetName
                .level = Player(playerIndex).GetLevel
                .Classes = Player(playerIndex).GetClass
                .Hair = Player(playerIndex).GetHair
                .HairTint = Player(playerIndex).GetHairColor
                .Sprite = Player(playerIndex).GetSprite
                .Index = playerIndex
                .Honor = GetPlayerHonor(playerIndex)
                .Sex = Player(playerIndex).GetSex
                .Polymorph = Player(playerIndex).GetPolymorph
                .Pin = GetPlayer(playerIndex).Pin

                ' Vital is sized 0 to 3, enough for Vitals.HP through Vitals.SP.
                For v As Vitals = Vitals.HP To Vitals.SP
                    .Vital(v) = GetPlayerMaxVital(playerIndex, v)
                Next

                ' Copies the 16 normal slots field by field, upgrades included, rather than
                ' holding the player's own arrays.
                For i As Integer = 1 To 16
                    .equipment(i).id = Player(playerIndex).equipment.normal(i).id
                    .equipment(i).enhancement.count = Player(playerIndex).equipment.normal(i).enhancement.count
                    For v As Integer = 0 To 5
                        .equipment(i).enhancement.upgrade(v) = Player(playerIndex).equipment.normal(i).enhancement.upgrade(v)
                    Next
                Next

                For i As Integer = 1 To 12
                    .CashEquip(i).num = GetPlayerCashEquipment(playerIndex, i)
                Next

                ' Attack, Defense and Stats are fetched only when shown. Stats was zeroed above;
                ' Attack and Defense keep their old values but are drawn as "?".
                .settings.stats = showStats
                If .settings.stats Then
                    .Attack = GetPlayerDamage(playerIndex)
                    .Defense = GetPlayerDefense(playerIndex, Defense.Phisic)

                    For i As Integer = 1 To 6
                        .Stats(i) = GetPlayerStat(playerIndex, i)
                    Next
                End If

                ' Finds the first class sprite entry equal to the player's sprite for their sex
                ' and takes its face image. If nothing matches, Face.Sprite keeps its previous
                ' value.
                For i = 1 To UBound(Classes(.Classes).Sprite)
                    Select Case Player(playerIndex).GetSex
                        Case SexType.Male
                            If Classes(.Classes).Sprite(i).Male = .Sprite Then
                                .Face.Sprite = Classes(.Classes).Sprite(i).MFace
                                Exit For
                            End If
                        Case SexType.Female
                            If Classes(.Classes).Sprite(i).Female = .Sprite Then
                                .Face.Sprite = Classes(.Classes).Sprite(i).FFace
                                Exit For
                            End If
                    End Select
                Next


                ' On a match, the stored value is the matched number itself, so Face.Hair ends
                ' equal to .Hair.
                For i = 1 To UBound(Classes(.Classes).Hair)
                    Select Case Player(playerIndex).GetSex
                        Case SexType.Male
                            If Classes(.Classes).Hair(i).Male = .Hair Then
                                .Face.Hair = Classes(.Classes).Hair(i).Male
                                Exit For
                            End If
                        Case SexType.Female
                            If Classes(.Classes).Hair(i).Female = .Hair Then
                                .Face.Hair = Classes(.Classes).Hair(i).Female
                                Exit For
                            End If
                    End Select
                Next

                ' data and strData need entries 0 to 6. A shorter array throws, and the Catch
                ' returns False.
                For i As Integer = 0 To 6
                    .FavAwards(i).Num = data(i)
                    .FavAwards(i).GetDate = strData(i)
                Next
            End With

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Handle 2 with the left button is processed through HandleMouseUpByWindow. The close button
    ''' is checked first. Then buttons switch between normal (1) and cash (2) equipment, or send an
    ''' honor update for the inspected player (3).
    ''' </summary>
    Public Sub Input_PlayerInfo(ByVal myButton As Byte, ByVal Handle As Byte)
        Dim close As Boolean

        Select Case Handle
            Case 2
                If myButton = Mouse.Left Then
                    If Input_CloseButton(UIEnum.PLAYERINFO) Then Exit Sub

                    ' Tests up to 50 window elements and stops once HandleMouseUpByWindow sets
                    ' close.
                    For i As Integer = 1 To 50
                        Select Case HandleMouseUpByWindow(UIEnum.PLAYERINFO, i, close)
                            Case GUIWindow(UIEnum.PLAYERINFO).button(1)
                                PlayerInfoInv = 0
                            Case GUIWindow(UIEnum.PLAYERINFO).button(2)
                                PlayerInfoInv = 1
                            Case GUIWindow(UIEnum.PLAYERINFO).button(3)
                                Send_UpdatePlayerHonor(PlayerInfo.Index, True)
                        End Select

                        If close Then
                            Exit For
                        End If
                    Next
                ElseIf myButton = Mouse.Right Then

                End If

            Case 1, 3
                ' Handles 1 and 3 go through HandleMouseDownByWindow with 50 as its second
                ' argument.
                If HandleMouseDownByWindow(UIEnum.PLAYERINFO, 50) Then

                End If

                If myButton = Mouse.Left Then
                ElseIf myButton = Mouse.Right Then

                End If

        End Select
    End Sub
End Module
