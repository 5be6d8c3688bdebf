' Draws the forge window for the recipe that InForge selects and handles its clicks. Forge holds
' recipes at indexes 1 to MaxForge, and InForge picks one; 0 means no forge is open, and drawing,
' hit-testing and closing all stop when it is out of range. Input_Forge checks the cost, a free
' inventory slot and every required item before it sets ForgeActive and zeroes ForgeTimer.
' DrawUI_Forge reads ForgeTimer to size the progress bar, and a forced Close_Forge resets all
' three fields.
Option Explicit On

Module modUI_Forge

    ''' <summary>
    ''' One recipe. Its requirement entries are read at indexes 1 to MaxForgeItems, and each entry's
    ''' value is the quantity drawn and checked for that item.
    ''' </summary>
    Public Structure ForgeRec
        Dim name As String
        Dim cost As Integer
        Dim requirement() As clsItem.InvItemRec
        Dim reward As clsItem.InvItemRec
    End Structure

    Public Const MaxForge As UInt16 = 350
    Public Const MaxForgeItems As Byte = 10
    ''' <summary>
    ''' These are the pixel offsets of the first requirement slot inside the window; each slot is 32
    ''' px plus 7 px of spacing, with ForgeColumns slots per row.
    ''' </summary>
    Public Const ForgeTop As Byte = 41
    Public Const ForgeLeft As Byte = 21
    Public Const ForgeOffsetY As Byte = 7
    Public Const ForgeOffsetX As Byte = 7
    Public Const ForgeColumns As Byte = 5

    Public Forge() As ForgeRec
    Public InForge As Integer
    Public ForgeTimer As Integer
    Public ForgeActive As Boolean

    Public Sub DrawUI_Forge(ByVal X As Integer, ByVal Y As Integer, ByVal Size As Vector2)
        If InForge = 0 Or InForge > MaxForge Then Exit Sub

        RenderTexture(Tex_UI(GUIWindow(UIEnum.FORGE).pic).graphic.texture, X, Y, 0, 0, Size.X, Size.Y, Size.X, Size.Y, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

        DrawUITitle(UIEnum.FORGE, New Vector2(X, Y), GUIWindow(UIEnum.FORGE).UIName, GetItemName(Forge(InForge).reward.num, False), 9)

        If Options.Debug And Not NotAdmin() Then DrawFonte(InForge.ToString(), dfColor, X - 30, Y - 25, 0, GameWindow, False, 1, 0, 0, 1)

        ' render requirements
        Dim iItemRequest As Integer
        Dim iPic As Integer
        Dim iValue As Integer
        For i = 1 To MaxForgeItems
            iItemRequest = Forge(InForge).requirement(i).num
            iValue = Forge(InForge).requirement(i).value
            ' Item numbers outside 1 to 2000, and items without a valid picture, are treated as
            ' empty, so their cell is not drawn.
            If iItemRequest > 0 And iItemRequest <= 2000 Then
                iPic = Item(iItemRequest).Pic
                If iPic > 0 And iPic <= GraphicFiles(MyTexture.item).Max Then
                    ' Cells are 39 px apart (a 32 px slot plus 7 px spacing) in rows of five; for
                    ' i = 7 the row is 6 \ 5 = 1 and the column is 6 Mod 5 = 1, which gives X +
                    ' 60, Y + 80.
                    Dim yOffset As Integer = Y + ForgeTop + (39 * ((i - 1) \ ForgeColumns))
                    Dim xOffset As Integer = X + ForgeLeft + (39 * ((i - 1) Mod ForgeColumns))

                    RenderTexture(Tex_UI(UITexture.slot_item).graphic.texture, xOffset, yOffset, 1 * 32, 0 * 32, 32, 32, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                    DrawItemIcon(iItemRequest, New Vector2(xOffset, yOffset), dfColor, 0, Nothing, 0, Flip.Normal, False)

                    If iValue > 1 Then
                        DrawFonte(iValue, dfColor, xOffset + 1, yOffset + 21, 0, GameWindow, False, 1, 0, 0, 1)
                    End If
                End If
            End If
        Next

        DrawItemIcon(Forge(InForge).reward.num, New Vector2(X + 220, Y + 44), dfColor, 0, New Vector2(64, 64), 0, Flip.Normal, False)
        If Forge(InForge).reward.value > 1 Then DrawFonte(Forge(InForge).reward.value.ToString, dfColor, X + 222, Y + 96, 0, GameWindow, False, 1, 0, 0, 1)

        Dim iX As Integer = X + 217
        Dim iY As Integer = Y + 44
        ' GlobalX/GlobalY are in screen space, so the reward box's position and size are
        ' multiplied by ScreenZoom, unlike the drawing coordinates.
        If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(iX * ScreenZoom, iY * ScreenZoom), New Vector2(64 * ScreenZoom, 64 * ScreenZoom), False) Then
            DrawItemDescription(Forge(InForge).reward.num, X - 195, Y + 11, 0, 0, Nothing)
        End If

        ' forge bar
        If ForgeActive Then
            Dim i As Integer

            i = 190
            ' This works out to ForgeTimer / 30 * 190, so the bar grows linearly to 190 px at
            ' ForgeTimer 30; at 15 it is 95 px. The Double result is rounded when it is assigned
            ' to the Integer.
            i = (((ForgeTimer / i) / (30 / i)) * i)
            RenderTexture(Tex_Bars(textureID.forge_bar), X + 20, Y + 118, 0, 0, i, 14, i, 14, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
        End If
        DrawFonte(Forge(InForge).Cost.ToString(), dfColor, rightAlign(Forge(InForge).Cost.ToString(), X + 288, 1), Y + 116, 0, GameWindow, False, 1, 0, 0, 1)

        ' find out what item we're hoovering
        iValue = CInt(IsForgeSlot(New Vector2(GlobalX, GlobalY), False))
        If iValue > 0 Then
            DrawItemDescription(Forge(InForge).requirement(iValue).num, X - 195, Y + 11, 0, 0, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Hit-tests the requirement grid with the same 39 px cells as DrawUI_Forge, scaled by
    ''' ScreenZoom and offset by the window's screen position. It returns the first slot that
    ''' contains Pos, or 0 when none does or no recipe is open. With emptySlot False, slots without
    ''' a valid item number are skipped.
    ''' </summary>
    Public Function IsForgeSlot(ByVal Pos As Vector2, Optional ByVal emptySlot As Boolean = False) As Long
        If NotValid(InForge, MaxForge) Then Exit Function
        Dim blankCheck As Boolean
        Dim iWindowX As Integer = GetUIPos(UIEnum.FORGE, False).X
        Dim iWindowY As Integer = GetUIPos(UIEnum.FORGE, False).Y

        For i As Byte = 1 To 10
            If Not emptySlot Then
                If Forge(InForge).requirement(i).num = 0 Or Forge(InForge).requirement(i).num > 2000 Then blankCheck = True
            End If

            If Not blankCheck Then
                Dim xOffset As Integer = iWindowX + ForgeLeft * ScreenZoom + (ForgeOffsetX * ScreenZoom + 32 * ScreenZoom) * ((i - 1) Mod ForgeColumns)
                Dim yOffset As Integer = iWindowY + ForgeTop * ScreenZoom + (ForgeOffsetY * ScreenZoom + 32 * ScreenZoom) * ((i - 1) \ ForgeColumns)

                If IsTriggerBox(Pos, New Vector2(xOffset, yOffset), New Vector2(32 * ScreenZoom, 32 * ScreenZoom), False) Then
                    Return i
                End If

            End If
            ' blankCheck has to be cleared on every pass; otherwise one empty slot would hide
            ' every slot after it.
            blankCheck = False
        Next
    End Function

    Public Sub Close_Forge(Optional ForgeBool As Boolean = True, Optional ForceClose As Boolean = False)
        If NotValid(InForge, MaxForge) Then Exit Sub
        If Not GUIWindow(UIEnum.FORGE).Visible Then Exit Sub

        ' Without ForceClose nothing is reset: the call only logs a warning and the window stays
        ' open.
        If Not ForceClose Then
            CheckLogMsg("Cannot close while forging!", getColor.Red)
        Else
            If ForgeActive Then PlaySound("forge_4.wav")

            InForge = 0
            GUIAction(UIEnum.FORGE, True, False)
            ForgeActive = False
            ForgeTimer = 0

            If ForgeBool Then
                ' Send the update
                Send_CloseShop(False, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Counts empty inventory slots. Premium rewards use the 400-slot PlayerCashInv, checked by
    ''' num; others use the 49-slot PlayerInv, checked by id. The return variable starts at 0 and
    ''' grows by one for each empty slot.
    ''' </summary>
    Public Function CheckFreeInvSlotCount(ByVal isPremium As Boolean) As UInt16
        If isPremium Then
            For i = 1 To 400
                If PlayerCashInv(i).num = 0 Then CheckFreeInvSlotCount += 1
            Next
        Else
            For i = 1 To 49
                If PlayerInv(i).id = 0 Then CheckFreeInvSlotCount += 1
            Next
        End If
    End Function

    Public Sub Input_Forge(ByVal _button As Byte, ByVal Handle As Byte)
        Dim bClick As Boolean
        Dim b As Integer
        ' Handle 1 passes mouse-down to HandleMouseDownByWindow, and Handle 2 handles mouse-up on
        ' the window's buttons.
        Select Case Handle
            Case 1
                HandleMouseDownByWindow(UIEnum.FORGE, 50, 0)
            Case 2
                If _button = MOUSE.Left Then
                    If Input_CloseButton(UIEnum.FORGE, True) Then Exit Sub
                    ' Probes button indexes 1 to 50; once HandleMouseUpByWindow sets bClick, the
                    ' scan stops.
                    For i = 1 To 50
                        b = HandleMouseUpByWindow(UIEnum.FORGE, i, bClick)

                        If b = GUIWindow(UIEnum.FORGE).button(1) Then

                            With Forge(InForge)
                                If ForgeTimer > 0 Then Exit Sub

                                ' PlayerCalaveras(0) is compared with the recipe cost; for
                                ' example, a cost of 500 with 499 held stops here and logs a
                                ' message.
                                If .cost > PlayerCalaveras(0) Then
                                    CheckLogMsg(GetText(24, {GetItemName(CursorType.Calaveras, 0)}), getColor.Red)
                                    Exit Sub
                                End If

                                ' check & make sure that we've got room for the reward
                                If CheckFreeInvSlotCount(.reward.IsPremium) = 0 Then
                                    CheckLogMsg(GetText(23, Nothing), getColor.Red)
                                    Exit Sub
                                End If

                                ' check & make sure that we've got every required item
                                For a = 1 To MaxForgeItems
                                    ' Slots with item number 0 are skipped, and every other slot
                                    ' needs HasItem to report at least its value.
                                    If .requirement(a).num > 0 Then
                                        If HasItem(.requirement(a).num, False) < .requirement(a).value Then
                                            PlaySound("forge_4.wav")
                                            CheckLogMsg(GetText(310, Nothing), getColor.Red)
                                            Exit Sub
                                        End If
                                    End If
                                Next

                                ' The forge starts only after all checks pass, and the timer
                                ' restarts at 0 so the bar begins empty.
                                ForgeActive = True
                                ForgeTimer = 0
                            End With

                        ElseIf b = GUIWindow(UIEnum.FORGE).button(2) Then
                            Close_Forge(True, True)
                        End If

                        If bClick Then Exit For
                    Next
                ElseIf _button = MOUSE.Right Then
                End If
        End Select
    End Sub

End Module
