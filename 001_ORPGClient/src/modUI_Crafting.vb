' Draws and handles input for a paged crafting window: a grid of recipe icons, a detail pane for
' the selected recipe with up to three ingredients, its reward and effect lines, and a tooltip for
' whichever detail icon the cursor is over. DrawUI_Crafting and IsCraftSlot share the slot
' geometry constants, so hit-testing lines up with drawing. CraftPage and CraftingSelectedIndex
' are module state that Input_Crafting sets and the drawing routines read.
' updateCraftingRequirements works out, for each active recipe, how many crafts the held items
' allow. DrawUI_Crafting then marks the grid slots whose count is above zero.
Imports ORPGClient.modTypes
Imports SFML.Graphics

Module modUI_Crafting

    ''' <summary>
    ''' Recipe number shown in the detail pane. Input_Crafting sets it only for a clicked slot whose
    ''' recipe GetPlayerCrafting reports as above zero.
    ''' </summary>
    Public CraftingSelectedIndex As Integer
    ''' <summary>
    ''' One-based page number. Input_Crafting's page buttons keep it between 1 and MaxCraftPage.
    ''' </summary>
    Public CraftPage As Byte = 1

    ''' <summary>
    ''' 49 slots fill a 7 by 7 grid. Page p covers recipes (p-1)*49+1 through p*49, so page 2 holds
    ''' recipes 50 to 98.
    ''' </summary>
    Public Const CraftPerPage As Byte = 49
    Public Const CraftTop As Byte = 42
    Public Const CraftLeft As Byte = 14
    ''' <summary>
    ''' Each slot is 32 px wide plus a 2 px gap, so the slot pitch is 34 px on both axes.
    ''' </summary>
    Public Const CraftOffsetY As Byte = 2
    Public Const CraftOffsetX As Byte = 2
    Public Const CraftColumns As Byte = 7
    ''' <summary>
    ''' With 49 slots per page, two pages reach recipe 98.
    ''' </summary>
    Public Const MaxCraftPage As Integer = 2

    ''' <summary>
    ''' Paints in layers: a background fill, the recipe icons, the panel texture over them, and then
    ''' the craftable markers over the panel. After that it draws the detail pane for
    ''' CraftingSelectedIndex and the page and craft counters at the bottom.
    ''' </summary>
    Sub DrawUI_Crafting(X As Integer, Y As Integer, Size As Vector2)
        Dim i As Integer
        Dim x1 As Integer
        Dim y1 As Integer
        Dim itemColor As Color
        Dim cColor As Color
        Dim j As Integer
        ' Effect lines are stored from index 1, so descText holds at most six of them. Index 0 is
        ' unused.
        Dim descText(6) As String
        Dim textNum As Integer
        Dim tMsg As String
        ' Screen positions of slot markers, indexed by recipe number. It is filled in the first
        ' grid pass and read in the second pass, after the panel is drawn.
        Dim craftData(255) As Vector2
        Dim Z As Integer
        Dim L As Integer
        Dim count As Integer
        Dim itemAmount As Integer
        Dim canCraft As Boolean
        Dim reqCount As Byte

        Z = Player(MyIndex).GetLevel

        ' First recipe on the current page, for example 50 on page 2.
        If CraftPage > 1 Then
            i = ((CraftPage - 1) * CraftPerPage) + 1
        Else
            i = 1
        End If

        RenderTexture(Tex_White, X + 16, Y + 32, 32, 0, 270, 270, 270, 270, ColorRGBA(139, 77, 58), GameWindow, 0, False)

        For L = i To CraftPerPage * CraftPage
            If Crafting(L).Reward > 0 Then
                ' x1 holds the vertical coordinate and y1 the horizontal one. For L=60 on page 2,
                ' the slot is 11, giving row 1 and column 3, so y1 = X+14+102 and x1 = Y+42+34.
                x1 = Y + CraftTop + (CraftOffsetY + 32) * (((L - (i - 1)) - 1) \ CraftColumns)
                y1 = X + CraftLeft + (CraftOffsetX + 32) * (((L - (i - 1)) - 1) Mod CraftColumns)
                ' Recipes the player does not have are drawn in translucent white (alpha 100).
                ' Known recipes are drawn in the normal colour.
                itemColor = If(GetPlayerCrafting(L) > 0, dfColor, ColorRGBA(255, 255, 255, 100))

                ' The green highlight is drawn before the icon, so it sits underneath it.
                If CraftingSelectedIndex = L Then
                    RenderTexture(Tex_UI(13).Graphic.Texture, y1, x1, 0, 0, 32, 32, 32, 32, ColorRGBA(0, 120, 0), GameWindow, 0,
                                  False)
                End If

                DrawItemIcon(Crafting(L).Reward, New Vector2(y1, x1), itemColor, 0)

                If GetPlayerCrafting(L) > 0 Then
                    canCraft = False
                    reqCount = 0
                    ' Counts the ingredients held in full, stopping at the first one that falls
                    ' short.
                    For j = 1 To 3
                        If Crafting(L).ItemReq(j) > 0 Then
                            itemAmount = CraftAmount(Crafting(L).ItemReq(j), Crafting(L).ItemVal(j))
                            ' The second argument tells HasItem whether the ingredient is a
                            ' bag-type item.
                            count = HasItem(Crafting(L).ItemReq(j), Item(Crafting(L).ItemReq(j)).Type = ItemType.BAG)

                            If count < itemAmount Then
                                Exit For
                            Else
                                canCraft = True
                                reqCount += 1
                            End If
                        End If
                    Next

                    ' A marker position is stored only when updateCraftingRequirements left a
                    ' positive craft count. The vector is in (x, y) order, unlike x1/y1 above.
                    If PlayerCraft(L).count > 0 Then
                        craftData(L) = New Vector2(X + CraftLeft + (CraftOffsetX + 32) * (((L - (i - 1)) - 1) Mod CraftColumns),
                                           Y + CraftTop + (CraftOffsetY + 32) * (((L - (i - 1)) - 1) \ CraftColumns))
                    End If
                End If

                ' Admin debug overlay. It shows "N" plus the recipe number and the reward item
                ' number over each slot.
                If Not NotAdmin() And Options.Debug Then
                    DrawFonte("N" & L, dfColor, y1 + 9, x1 + 1, 0, GameWindow, False, 8)
                    DrawFonte(Crafting(L).Reward.ToString, dfColor, y1 + 11, x1 + 8, 0, GameWindow, False, 8)
                End If
            End If
        Next

        ' Drawn after the icons, so the panel texture covers them.
        RenderTexture(Tex_UI(GUIWindow(UIEnum.CRAFT).pic).Graphic.Texture, X, Y, 0, 0, Size.x, Size.y, Size.x, Size.y, dfColor,
                      GameWindow) 'Crafting Panel

        DrawUITitle(UIEnum.CRAFT, New Vector2(X, Y), Lang.Custom)


        ' This second pass runs after the panel is drawn, so the markers appear on top of it. Each
        ' marker sits 19 px right and 16 px down inside its slot.
        For L = i To CraftPerPage * CraftPage
            If Not IsNothing(craftData(L)) Then
                DrawSignal(craftData(L).x + 19, craftData(L).y + 16)
            End If
        Next

        L = CraftingSelectedIndex

        ' When the player's level is below the reward's LevelReq, the detail pane is replaced by a
        ' dark overlay with a level message.
        If Not Player(MyIndex).GetLevel < Item(Crafting(L).Reward).LevelReq Then
            If L > 0 Then
                With Crafting(L)
                    ' The reward name is centred on X+365, above the ingredient layout.
                    DrawFonte(GetItemName(Crafting(L).Reward), dfColor, AlignCenter(GetItemName(Crafting(L).Reward), X + 365, 3), Y + 57, 0, GameWindow, False, 3)
                    x1 = X + 298
                    y1 = Y + 75
                    reqCount = 0
                    ' draw ingredients
                    For i = 1 To 3
                        If .ItemReq(i) > 0 Then
                            itemAmount = CraftAmount(.ItemReq(i), .ItemVal(i))
                            count = HasItem(.ItemReq(i), Item(.ItemReq(i)).Type = ItemType.BAG)
                            ' Shows "held/needed". For example, 3/5 is drawn gray and 5/5 green.
                            tMsg = count & "/" & itemAmount
                            If count < itemAmount Then
                                canCraft = False
                            Else
                                canCraft = True
                                reqCount += 1
                            End If
                            Select Case i
                                Case 1
                                    DrawItemIcon(.ItemReq(i), New Vector2(x1 + 51, y1 + 6), dfColor, 0)
                                    DrawFonte(tMsg, If(canCraft, getColor.Green, getColor.Gray), AlignCenter(tMsg, x1 + 70, 8), y1 + 18, 0, GameWindow, False, 8)
                                Case 2
                                    DrawItemIcon(.ItemReq(i), New Vector2(x1 + 7, y1 + 49), dfColor, 0)
                                    DrawFonte(tMsg, If(canCraft, getColor.Green, getColor.Gray), AlignCenter(tMsg, x1 + 26, 8), y1 + 62, 0, GameWindow, False, 8)
                                Case 3
                                    DrawItemIcon(.ItemReq(i), New Vector2(x1 + 95, y1 + 49), dfColor, 0)
                                    DrawFonte(tMsg, If(canCraft, getColor.Green, getColor.Gray), AlignCenter(tMsg, x1 + 114, 8), y1 + 62, 0, GameWindow, False, 8)
                            End Select
                        End If

                    Next
                    'draw reward
                    If .Reward > 0 Then
                        ' The reward icon sits at x1+51, y1+94. The stack size is drawn over it
                        ' only when RewardVal is above zero.
                        DrawItemIcon(.Reward, New Vector2(x1 + 51, y1 + 94), dfColor, 0)
                        If .RewardVal > 0 Then DrawFonte(CStr(.RewardVal), dfColor, x1 + 56, y1 + 106, 0, GameWindow, False, 8)

                        ' descriptions
                        For j = 1 To 6
                            Select Case j
                                Case 1 ' hp gain
                                    If Item(.Reward).VitalMode(0) > 0 Then
                                        textNum = textNum + 1
                                        descText(textNum) = "HP: + " & Item(.Reward).VitalMode(0)
                                    End If
                                Case 2 ' mp gain
                                    If Item(.Reward).VitalMode(1) > 0 Then
                                        textNum = textNum + 1
                                        descText(textNum) = "MP: +" & Item(.Reward).VitalMode(1)
                                    End If
                                Case 3 ' damage
                                    If Item(.Reward).Type = ItemType.WEAPON Then
                                        If Item(.Reward).Data2 > 0 Then
                                            textNum = textNum + 1
                                            ' Shows weapon base damage plus 1.5 times its strength
                                            ' bonus. Data2 10 with Strength 3 gives 14.5, which
                                            ' Math.Round's default to-even rounding turns into 14.
                                            descText(textNum) = "DAMAGE: " & (Math.Round(Item(.Reward).Data2 + (Item(.Reward).Add_Stat(StatType.Strength) * 1.5)))
                                        End If
                                    ElseIf Item(.Reward).Type = ItemType.Spells Then
                                        If Item(.Reward).ProjecTil > 0 Then
                                            textNum = textNum + 1
                                            descText(textNum) = "DAMAGE: " & Projectil(Item(.Reward).ProjecTil).Damage
                                        End If
                                    End If
                                Case 4 ' exp
                                    If Item(.Reward).VitalMode(2) > 0 Then
                                        textNum = textNum + 1
                                        descText(textNum) = "EXP: +" & Item(.Reward).VitalMode(2)
                                    End If
                                Case 5 ' speed
                                    If Item(.Reward).Type = ItemType.WEAPON Then
                                        If Item(.Reward).Data2 > 0 Then
                                            textNum = textNum + 1
                                            ' Speed is stored in milliseconds, so 1500 is shown as
                                            ' "1.5s".
                                            descText(textNum) = "SPEED: " & Item(.Reward).Speed / 1000 & "s"
                                        End If
                                    ElseIf Item(.Reward).Type = ItemType.Spells Then
                                        If Item(.Reward).ProjecTil > 0 Then
                                            textNum = textNum + 1
                                            ' For spells, the value is projectile Range minus
                                            ' Speed/1000. Range 5 with Speed 500 shows 4.5.
                                            descText(textNum) = "SPEED: " & (Projectil(Item(.Reward).ProjecTil).Range - (Projectil(Item(.Reward).ProjecTil).Speed / 1000))
                                        End If
                                    End If
                                Case 6
                                    ' ConsumableMode chooses a timed buff line built from the
                                    ' item's amount and ConsTime in seconds.
                                    If Item(.Reward).Int(ItemInt.ConsumableMode) > 0 Then
                                        Select Case Item(.Reward).Int(ItemInt.ConsumableMode)
                                            Case TypeFunction.CHARACTERHP
                                                textNum = textNum + 1
                                                descText(textNum) = "HP: +" & Item(.Reward).amount & " for " & Item(.Reward).Int(ItemInt.ConsTime) & "s."
                                            Case TypeFunction.CHARACTERMP
                                                textNum = textNum + 1
                                                descText(textNum) = "MP: +" & Item(.Reward).amount & " for " & Item(.Reward).Int(ItemInt.ConsTime) & "s."
                                            Case TypeFunction.STRPRO
                                                textNum = textNum + 1
                                                descText(textNum) = "DEFENSE: +" & Item(.Reward).amount & " for " & Item(.Reward).Int(ItemInt.ConsTime) & "s."
                                            Case TypeFunction.STRDMG, TypeFunction.INTDMG
                                                textNum = textNum + 1
                                                ' INTDMG lines get the "M. " prefix. The colour
                                                ' choice below depends on that prefix.
                                                descText(textNum) = IIf(Item(.Reward).Int(ItemInt.ConsumableMode) = TypeFunction.INTDMG, "M. ", "") & "DAMAGE: +" & Item(.Reward).amount & " for " & Item(.Reward).Int(ItemInt.ConsTime) & "s."
                                            Case TypeFunction.INTPRO
                                                textNum = textNum + 1
                                                descText(textNum) = "M. DEFENSE: +" & Item(.Reward).amount & " for " & Item(.Reward).Int(ItemInt.ConsTime) & "s."
                                            Case TypeFunction.SPEED
                                                textNum = textNum + 1
                                                descText(textNum) = "SPEED: +" & Item(.Reward).amount & " for " & Item(.Reward).Int(ItemInt.ConsTime) & "s."
                                            Case TypeFunction.HEALPOISON
                                                textNum = textNum + 1
                                                descText(textNum) = "Heals poison effects."
                                        End Select
                                    End If
                            End Select
                        Next
                        If textNum > 0 Then
                            For j = 1 To textNum
                                ' "M. DAMAGE:" is tested first because it also contains "DAMAGE:".
                                ' Plain damage is red when MType is 0 and sky blue otherwise.
                                If InStr(descText(j), "M. DAMAGE:") > 0 Then
                                    cColor = getColor.SkyBlue
                                ElseIf InStr(descText(j), "DAMAGE:") > 0 Then
                                    cColor = If(Item(.Reward).MType = 0, getColor.Red, getColor.SkyBlue)
                                Else
                                    cColor = dfColor
                                End If
                                ' Lines are spaced 11 px apart, starting at Y+216 for the first
                                ' line.
                                DrawFonte(descText(j), cColor, X + 290, Y + 205 + (j * 11), 0, GameWindow, False, 3)
                            Next
                        Else
                            ' With no effect lines, the pane shows the item's translated
                            ' description with tags replaced, or "..." when there is none. The
                            ' text is wrapped inside a 130 px wide box.
                            If Not String.IsNullOrEmpty(Item(.Reward).Desc) Then
                                DrawFonte(ReplaceTags(GetTranslatedText(Item(.Reward).Desc)), dfColor, X + 288, Y + 216, 0, GameWindow, False, 3, 17, 130)
                            Else
                                DrawFonte("...", dfColor, X + 288, Y + 216, 0, GameWindow, False, 3, 17, 130)
                            End If
                        End If
                    End If
                End With
            End If
        Else
            RenderTexture(Tex_UI(186).Graphic.Texture, X + 260, Y + 51, 0, 0, 218, 217, 218, 217, ColorRGBA(0, 0, 0, 225),
                          GameWindow)
            ' Localized text formatted with the reward's required level, centred over the overlay.
            tMsg = GetText(509, Item(Crafting(L).Reward).LevelReq)
            DrawFonte(tMsg, dfColor, AlignCenter(tMsg, X + 359, 1), Y + 150, 0, GameWindow, False, 2)
        End If

        DrawFonte(CraftPage.ToString, dfColor, AlignCenter(CraftPage.ToString, X + 135, 1), Y + 284, 0, GameWindow, False, 1)

        ' Crafts the player has out of 255, the same bound as the recipe loop in
        ' updateCraftingRequirements.
        tMsg = String.Format("{0}/{1}", Player(MyIndex).AmountOfCrafting, 255)
        DrawFonte(tMsg, ColorRGBA(90, 20, 77), AlignCenter(tMsg, X + 52, 1), Y + 285, 0, GameWindow, False, 3)

    End Sub

    ''' <summary>
    ''' Runs only while the crafting window is visible and is the window ClickOnGUI refers to. It
    ''' hit-tests the reward icon first and then the three ingredient icons, using the detail-pane
    ''' offsets scaled by ScreenZoom. When several ingredients match, the last match wins. The
    ''' description is drawn 16 px past the cursor, converted back to unscaled coordinates.
    ''' </summary>
    Public Sub DrawCraftingItemDesc()
        Dim x As UShort, y As UShort
        Dim iX As UShort, iY As UShort
        Dim tempItem As UShort
        If Not GUIWindow(UIEnum.CRAFT).Visible Or ClickOnGUI <> UIEnum.CRAFT Then Exit Sub

        x = GUIWindow(UIEnum.CRAFT).X + 298 * ScreenZoom
        y = GUIWindow(UIEnum.CRAFT).Y + 75 * ScreenZoom

        With Crafting(CraftingSelectedIndex)
            If Not Player(MyIndex).GetLevel < Item(Crafting(CraftingSelectedIndex).Reward).LevelReq Then
                If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(Math.Round((x + 51 * ScreenZoom)), Math.Round((y + 94 * ScreenZoom))),
                                        New Vector2(Math.Round(32 * ScreenZoom), Math.Round(32 * ScreenZoom))) Then
                    tempItem = .Reward
                Else
                    For i = 1 To 3
                        If .ItemReq(i) > 0 Then
                            Select Case i
                                Case 1
                                    iX = x + 51 * ScreenZoom
                                    iY = y + 6 * ScreenZoom
                                Case 2
                                    iX = x + 7 * ScreenZoom
                                    iY = y + 49 * ScreenZoom
                                Case 3
                                    iX = x + 95 * ScreenZoom
                                    iY = y + 49 * ScreenZoom
                            End Select

                            If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(iX, iY),
                                            New Vector2(Math.Round(32 * ScreenZoom), Math.Round(32 * ScreenZoom))) Then
                                tempItem = .ItemReq(i)
                            End If
                        End If
                    Next
                End If
            End If
        End With

        ' tempItem stays 0 when nothing is hovered or the level lock applies, so no description is
        ' drawn.
        If tempItem > 0 Then DrawItemDescription(tempItem, (GlobalX + 16) / ScreenZoom, (GlobalY + 16) / ScreenZoom)
    End Sub

    ''' <summary>
    ''' For every active recipe, sets PlayerCraft(i).count to the number of whole crafts the held
    ''' items allow. That is the smallest floor(held / per-craft amount) among the used ingredients.
    ''' With per-craft amounts 2, 1, 3 and holdings 7, 4, 10, this gives min(3, 4, 3) = 3. Only
    ''' three layouts get a count: ingredient 1 alone, ingredients 2 and 3, or all three. Every
    ''' other result sets it to 0.
    ''' </summary>
    Public Sub updateCraftingRequirements()
        Try

            If InGame = False Then Exit Sub 'Problem with lag.

            Dim i As Long
            Dim foundCount As UShort
            Dim amount As UShort
            Dim requirements(3) As UShort


            For i = 1 To 255
                If PlayerCraft(i).active Then
                    With Crafting(i)
                        foundCount = 0
                        ' A fresh array for each recipe, because entries are written only for
                        ' ingredients the recipe uses. Without it, held counts from the previous
                        ' recipe would carry over.
                        requirements = New UShort(3) {}
                        For j As Long = 1 To 3
                            If .ItemReq(j) > 0 Then
                                amount = CraftAmount(.ItemReq(j), .ItemVal(j))
                                requirements(j) = HasItem(.ItemReq(j), Item(.ItemReq(j)).Type = ItemType.BAG)
                                ' A short ingredient is left out of foundCount, so the recipe
                                ' falls to the zero-count branch.
                                If requirements(j) < amount Then Continue For
                                foundCount += 1
                            End If
                        Next

                        If foundCount = 1 And .ItemReq(2) = 0 Then
                            ' Holding 7 with 2 per craft gives Math.Floor(3.5) = 3 crafts.
                            PlayerCraft(i).count = Math.Floor(requirements(1) / CraftAmount(.ItemReq(1), .ItemVal(1)))
                        ElseIf foundCount = 2 And .ItemReq(1) = 0 Then
                            requirements(1) = Math.Floor(requirements(2) / CraftAmount(.ItemReq(2), .ItemVal(2)))
                            requirements(2) = Math.Floor(requirements(3) / CraftAmount(.ItemReq(3), .ItemVal(3)))
                            ' In this layout the results move down a slot: requirements(1) and (2)
                            ' now hold the craft counts for ingredients 2 and 3.
                            PlayerCraft(i).count = IIf(requirements(1) < requirements(2), requirements(1), requirements(2))
                        ElseIf foundCount = 3 Then
                            requirements(1) = Math.Floor(requirements(1) / CraftAmount(.ItemReq(1), .ItemVal(1)))
                            requirements(2) = Math.Floor(requirements(2) / CraftAmount(.ItemReq(2), .ItemVal(2)))
                            requirements(3) = Math.Floor(requirements(3) / CraftAmount(.ItemReq(3), .ItemVal(3)))
                            If requirements(1) < requirements(2) Then
                                PlayerCraft(i).count = IIf(requirements(1) < requirements(3), requirements(1), requirements(3))
                            Else
                                PlayerCraft(i).count = IIf(requirements(2) < requirements(3), requirements(2), requirements(3))
                            End If
                        Else
                            PlayerCraft(i).count = 0
                        End If
                    End With
                End If
            Next

        Catch ex As Exception
            ' Any exception in the scan is reported through GetExceptionInfo and does not
            ' propagate.
            GetExceptionInfo(ex, "")
        End Try
    End Sub

    ' What one craft takes of an ingredient: its ItemVal, or 1 for a non-stackable one with ItemVal 0.
    Private Function CraftAmount(ByVal itemNum As Long, ByVal val As Long) As Long
        ' A stackable ingredient with ItemVal 0 returns 0.
        If Not Item(itemNum).Stackable And val = 0 Then Return 1
        Return val
    End Function

    ''' <summary>
    ''' Returns the recipe number whose slot on the current page contains the point, or 0 if none
    ''' does. It repeats DrawUI_Crafting's row and column maths, scaled by ScreenZoom when the
    ''' window is zoomed. At zoom 2 the pitch becomes 68 px. Slots whose recipe has an empty Name
    ''' are skipped.
    ''' </summary>
    Public Function IsCraftSlot(ByVal X As Integer, ByVal Y As Integer) As Integer
        Dim i As Integer
        Dim x1 As Integer, y1 As Integer
        Dim tempX As Integer, tempY As Integer
        Dim start As Integer

        IsCraftSlot = 0

        tempX = GUIWindow(UIEnum.CRAFT).X
        tempY = GUIWindow(UIEnum.CRAFT).Y

        If CraftPage > 1 Then
            start = ((CraftPage - 1) * CraftPerPage) + 1
        Else
            start = 1
        End If

        For i = start To (CraftPerPage * CraftPage)
            If Not String.IsNullOrEmpty(Crafting(i).Name) Then
                With GUIWindow(UIEnum.CRAFT)
                    ' inventory
                    If .Zoom Then
                        x1 = (.X + CraftLeft * ScreenZoom + (CraftOffsetX * ScreenZoom + 32 * ScreenZoom) * (((i - (start - 1)) - 1) Mod CraftColumns))
                        y1 = .Y + CraftTop * ScreenZoom + (CraftOffsetY * ScreenZoom + 32 * ScreenZoom) * (((i - (start - 1)) - 1) \ CraftColumns)
                    Else
                        x1 = .X + CraftLeft + (CraftOffsetX + 32) * (((i - (start - 1)) - 1) Mod CraftColumns)
                        y1 = .Y + CraftTop + (CraftOffsetY + 32) * (((i - (start - 1)) - 1) \ CraftColumns)
                    End If
                    ' The first slot whose box contains the point is returned.
                    If IsTriggerBox(New Vector2(X, Y), New Vector2(x1, y1), New Vector2(Math.Round(32 * ScreenZoom), Math.Round(32 * ScreenZoom))) Then
                        IsCraftSlot = i
                        Exit Function
                    End If
                End With
            End If
        Next
    End Function

    ''' <summary>
    ''' handle 1 or 3 is a press and handle 2 is a release. Pressing selects a grid slot, and
    ''' releasing drives the close, craft and page buttons.
    ''' </summary>
    Public Sub Input_Crafting(ByVal _button As Byte, ByVal handle As Byte) ' Input for Settings menu
        Dim curCraft As Integer
        Dim clickMouse As Boolean

        Select Case handle
            Case 1, 3
                ' Slot selection happens only when HandleMouseDownByWindow returns False. A click
                ' on an unknown recipe leaves the current selection unchanged.
                If Not HandleMouseDownByWindow(UIEnum.CRAFT, 50) Then
                    Select Case _button
                        Case 1
                            curCraft = IsCraftSlot(GlobalX, GlobalY)
                            If GetPlayerCrafting(curCraft) > 0 Then
                                CraftingSelectedIndex = curCraft
                            End If
                        Case 2
                    End Select
                End If
            Case 2
                If _button = 1 Then
                    ' The close button is checked first. When it handles the click, no other
                    ' button is processed.
                    If Input_CloseButton(UIEnum.CRAFT, True) Then Exit Sub

                    For i As Integer = 1 To 50
                        ' Each window control index is passed to HandleMouseUpByWindow, and its
                        ' result is matched against the three button IDs.
                        Select Case HandleMouseUpByWindow(UIEnum.CRAFT, i, clickMouse)
                            Case GUIWindow(UIEnum.CRAFT).button(1)
                                ' A stackable reward opens the currency dialog to choose a
                                ' quantity. Otherwise a request for one craft is sent. With no
                                ' selection, or when canCraft fails, the player gets a red log
                                ' message.
                                If CraftingSelectedIndex > 0 And canCraft(CraftingSelectedIndex, 1) Then
                                    If Item(Crafting(CraftingSelectedIndex).Reward).Stackable = True Then
                                        UI_Currency.Open(_CurrencyType.craft, CraftingSelectedIndex)
                                    Else
                                        Send_Crafting(CraftingSelectedIndex, 1)
                                    End If
                                Else
                                    CheckLogMsg(GetText(64), getColor.Red)
                                End If
                            Case GUIWindow(UIEnum.CRAFT).button(2)
                                If CraftPage > 1 Then CraftPage = CraftPage - 1
                            Case GUIWindow(UIEnum.CRAFT).button(3)
                                If CraftPage < MaxCraftPage Then CraftPage = CraftPage + 1
                        End Select
                        ' Stops at the first control that reports a click, so one release triggers
                        ' at most one button.
                        If clickMouse Then Exit Sub
                    Next
                ElseIf _button = 2 Then

                End If
        End Select
    End Sub

End Module
