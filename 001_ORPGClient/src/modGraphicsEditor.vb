' Renders the editor preview boxes: item paperdolls and icons, NPC drops and sprites, resource,
' condition, spell, projectile and quest-face previews, and a scaled-down map with its attribute
' panel. Each routine reads the current values from its editor form, checks the graphic index
' against the matching GraphicFiles maximum, and clears its own render target to the picture box's
' back colour. It then draws one or more textures through RenderTexture or an SFML Sprite and
' calls Display to present the result. A bad index usually clears and presents an empty box rather
' than raising an error. Routines wrapped in an empty Try/Catch silently skip the rest of the
' frame, including Display, if anything throws.
Option Strict Off
Option Explicit On

Imports SFML.Audio
Imports SFML.System
Imports SFML.Window
Imports SFML.Graphics
Imports SlimDX.Direct3D11

Module modGraphicsEditor
#Region "Editor"
    ''' <summary>
    ''' Flag read by EditorNpc_DrawSprite; when True, a translucent red 32x32 square is drawn over
    ''' the NPC preview at (32,32).
    ''' </summary>
    Public editorNpcDrawBlock As Boolean

    ''' <summary>
    ''' Draws a 64x64 preview in the paperdoll box. Mount items use the mount texture tinted by the
    ''' colour parsed from the item's second string entry. Every other item type uses the paperdoll
    ''' graphic in the default colour.
    ''' </summary>
    Public Sub EditorItem_DrawPaperdoll()
        Try
            Dim tempIndex = frmItem.scrlPaperdoll.Value
            ' The colour is parsed on every call, but only the mount branch uses it.
            Dim Color = ConvStringToRGBA(Item(EditorIndex).stringList(1))

            EditorItem_Paperdoll.Clear(frmItem.picPaperdoll.BackColor.ToSFMLColor)
            ' The chosen texture set depends on the item type combo rather than the saved item, so
            ' changing the combo switches the preview immediately.
            Select Case frmItem.cmbType.SelectedIndex
                Case ItemType.Mount
                    If Not NotValid(tempIndex, GraphicFiles(MyTexture.mount).Max) Then
                        RenderTexture(Tex_Mount(tempIndex).sprite, 0, 0, 0, 0, 64, 64, 64, 64, Color, EditorItem_Paperdoll)
                    End If
                Case Else
                    If Not NotValid(tempIndex, GraphicFiles(MyTexture.Paperdoll).Max) Then
                        RenderTexture(PaperDollGFX(tempIndex), 0, 0, 0, 0, 64, 64, 64, 64, dfColor, EditorItem_Paperdoll)
                    End If
            End Select
            ' Display
            EditorItem_Paperdoll.Display()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shows the icon of the item picked in the NPC drop combo over the Tex_UI(171) background. An
    ''' item whose Pic is outside 1..item max leaves just a cleared box.
    ''' </summary>
    Public Sub EditorNpc_DrawItem()
        Try

            Dim tempItem As Integer

            ' exit out early
            If frmNpc.Visible = False Then Exit Sub

            ' find the item
            tempItem = frmNpc.cmbItem.SelectedIndex

            ' The combo index is bounded by the literal 2000 before it is used to index Item.
            If NotValid(tempItem, 2000) Then Exit Sub

            ' blit the surface
            Dim TmpI = Item(tempItem).Pic
            If TmpI < 1 Or TmpI > GraphicFiles(MyTexture.item).Max Then
                EditorNPC_Item.Clear(frmNpc.picNPCDrop.BackColor.ToSFMLColor)
                EditorNPC_Item.Display()
                Exit Sub
            End If
            EditorNPC_Item.Clear(frmNpc.picNPCDrop.BackColor.ToSFMLColor)
            RenderTexture(Tex_UI(171).graphic.texture, 0, 0, 0, 0, Tex_UI(171).graphic.texture.Size.X, Tex_UI(171).graphic.texture.Size.Y, Tex_UI(171).graphic.texture.Size.X, Tex_UI(171).graphic.texture.Size.Y, dfColor, EditorNPC_Item)
            ' The source x picks a 32-pixel frame column from the item's Animation value. For
            ' example, Animation 2 reads from x = 64.
            RenderTexture(Tex_Item(TmpI), 0, 0, 32 * Item(tempItem).Int(ItemInt.Animation), 0, 32, 32, 32, 32, dfColor, EditorNPC_Item)

            EditorNPC_Item.Display()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Previews the NPC sprite chosen on the scroll bar. It draws over the Tex_UI(171) background,
    ''' either as a static frame or through drawNpcIdleAnimation, then adds the optional block
    ''' marker.
    ''' </summary>
    Public Sub EditorNpc_DrawSprite()
        ' exit out early
        If frmNpc.Visible = False Then Exit Sub

        ' Blit out the sprite we're using
        Dim tempRect As Rectangle
        ' tempRect holds the source size and origin; tempRec holds the destination offset inside
        ' the preview box.
        Dim tempRec As Rectangle
        Dim npcNum As Long = frmNpc.scrlSprite.Value
        If npcNum < 1 Or npcNum > GraphicFiles(MyTexture.npc).Max Then
            EditorNPC_Sprite.Clear(frmNpc.picSprite.BackColor.ToSFMLColor)
            EditorNPC_Sprite.Display()
            Exit Sub
        End If

        ' Sprite number 34 takes a 96x96 cell drawn at (2,0). Every other sprite takes a 64x64
        ' cell at (16,16), which centres it in a 96-pixel area.
        If npcNum = 34 Then
            tempRect.Width = 96
            tempRec.Height = 96
            tempRect.Height = 96
            tempRec.Width = 96
            With tempRec
                .y = 0
                .x = 2
            End With
            With tempRect
                .Y = 0
                .X = 0
            End With
        Else
            tempRect.Width = 64
            tempRec.Height = 64
            tempRect.Height = 64
            tempRec.Width = 64
            With tempRec
                .y = 16
                .x = 16
            End With
            With tempRect
                .Y = 0
                .X = 0
            End With
        End If
        ' blt it
        EditorNPC_Sprite.Clear(frmNpc.picSprite.BackColor.ToSFMLColor)
        RenderTexture(Tex_UI(171).graphic.texture, 0, 0, 0, 0, Tex_UI(171).graphic.texture.Size.X, Tex_UI(171).graphic.texture.Size.Y, Tex_UI(171).graphic.texture.Size.X, Tex_UI(171).graphic.texture.Size.Y, dfColor, EditorNPC_Sprite)

        ' The literal text "Animated" in the attack-say box switches the preview to the idle
        ' animation of the NPC being edited (EditorIndex), drawn at the same offset.
        If frmNpc.txtAttackSay.Text = "Animated" Then
            drawNpcIdleAnimation(EditorIndex, New Vector2(tempRec.x, tempRec.y), EditorNPC_Sprite, Nothing)
        Else
            RenderTexture(Tex_Npc(npcNum), tempRec.x, tempRec.y, 0, 0, tempRect.Width, tempRect.Height, tempRect.Width, tempRect.Height, dfColor, EditorNPC_Sprite)
        End If

        'used for the border function
        If editorNpcDrawBlock Then
            ' Alpha 125 keeps the red block square about half transparent, so the sprite stays
            ' visible under it.
            RenderTexture(Tex_White, 32, 32, 0, 0, 32, 32, 32, 32, ColorRGBA(255, 0, 0, 125), EditorNPC_Sprite)
        End If

        EditorNPC_Sprite.Display()
    End Sub

    ''' <summary>
    ''' Draws the item icon chosen on the scroll bar over the Tex_UI(171) background. The icon is
    ''' tinted by the colour typed in the form's colour box, and its frame column is taken from the
    ''' edited item's Animation value.
    ''' </summary>
    Public Sub EditorItem_DrawIcon()
        Dim Color As Color
        Dim picNum As UShort = frmItem.scrlPic.Value
        If NotValid(picNum, GraphicFiles(MyTexture.item).Max) Then
            Editor_ItemSprite.Clear(frmItem.picItem.BackColor.ToSFMLColor)
            Editor_ItemSprite.Display()
            Exit Sub
        End If

        Editor_ItemSprite.Clear(frmItem.picItem.BackColor.ToSFMLColor)
        RenderTexture(Tex_UI(171).graphic.texture, 0, 0, 0, 0, Tex_UI(171).graphic.texture.Size.X, Tex_UI(171).graphic.texture.Size.Y, Tex_UI(171).graphic.texture.Size.X, Tex_UI(171).graphic.texture.Size.Y, dfColor, Editor_ItemSprite)
        Color = ConvStringToRGBA(frmItem.txtColor.Text)
        RenderTexture(Tex_Item(picNum), 0, 0, 32 * Item(EditorIndex).Int(ItemInt.Animation), 0, 32, 32, 32, 32, Color, Editor_ItemSprite)
        Editor_ItemSprite.Display()
    End Sub

#Region "Editor Map Render Functions"
    ''' <summary>
    ''' Fills two preview boxes, one for the normal resource picture and one for the exhausted
    ''' picture. Each is drawn at full texture size at the origin. An invalid first index only
    ''' empties the first box; the second box is still processed.
    ''' </summary>
    Public Sub EditorResource_DrawSprite()
        Dim tmprect As Rectangle
        Dim tmprec As Rectangle
        Dim resourceNum As Long


        resourceNum = frmResource.scrlNormalPic.Value

        If resourceNum < 1 Or resourceNum > GraphicFiles(MyTexture.resource).Max Then
            EditorResource_Resource.Clear(frmResource.picNormalpic.BackColor.ToSFMLColor)
            EditorResource_Resource.Display()
        Else
            ' The source rectangle covers the whole texture, so nothing is cropped and no scaling
            ' is applied.
            tmprect.Y = 0
            tmprect.Height = Tex_Resources(resourceNum).Size.Y
            tmprect.X = 0
            tmprect.Width = Tex_Resources(resourceNum).Size.X

            tmprec.Y = 0
            tmprec.Height = Tex_Resources(resourceNum).Size.Y

            tmprec.X = 0
            tmprec.Width = Tex_Resources(resourceNum).Size.X

            EditorResource_Resource.Clear(frmResource.picNormalpic.BackColor.ToSFMLColor)

            Dim sprite As New Sprite(Tex_Resources(resourceNum))

            sprite.TextureRect = New IntRect(tmprect.X, tmprect.Y, tmprect.Width, tmprect.Height)
            sprite.Position = New Vector2f(tmprec.X, tmprec.Y)

            EditorResource_Resource.Draw(sprite)

            EditorResource_Resource.Display()
        End If

        ' The same steps are repeated for the exhausted-state picture, reusing the rectangles.
        resourceNum = frmResource.scrlExhaustedPic.Value

        If resourceNum < 1 Or resourceNum > GraphicFiles(MyTexture.resource).Max Then
            EditorResource_ExResource.Clear(frmResource.picExhaustedPic.BackColor.ToSFMLColor)
            EditorResource_ExResource.Display()
            Exit Sub
        End If

        tmprect.Y = 0
        tmprect.Height = Tex_Resources(resourceNum).Size.Y
        tmprect.X = 0
        tmprect.Width = Tex_Resources(resourceNum).Size.X

        tmprec.Y = 0
        tmprec.Height = Tex_Resources(resourceNum).Size.Y

        tmprec.X = 0
        tmprec.Width = Tex_Resources(resourceNum).Size.X

        EditorResource_ExResource.Clear(frmResource.picExhaustedPic.BackColor.ToSFMLColor)

        Dim sprite2 As New Sprite(Tex_Resources(resourceNum))

        sprite2.TextureRect = New IntRect(tmprect.X, tmprect.Y, tmprect.Width, tmprect.Height)
        sprite2.Position = New Vector2f(tmprec.X, tmprec.Y)

        EditorResource_ExResource.Draw(sprite2)

        EditorResource_ExResource.Display()

    End Sub
#End Region

    ''' <summary>
    ''' Builds the condition icon preview. It draws a white checkerboard, then one cell of a
    ''' resource, misc or NPC texture chosen by cmbTexture, then optionally a faceset. The id range
    ''' check happens before drawing, so an out-of-range id leaves the method before the faceset and
    ''' Display steps.
    ''' </summary>
    Public Sub draw_EditorConditions()
        Dim id As Decimal = frmEditor_Condition.numTexture.Value
        Dim faceID As Integer = CInt(frmEditor_Condition.numFaceset.Value)
        Editor_ConditionIcon.Clear(frmEditor_Condition.picTexture.BackColor.ToSFMLColor)
        If id > 0 Then
            Dim tex As Texture, tempPos As Vector2, defaultWidth As Integer, defaultHeight As Integer, tempSize As Vector2
            ' Index 1 selects a resource texture (32x32 cell at 32,32) and index 2 a misc texture
            ' (96x96 cell at 0,0). Any other index selects an NPC texture (64x64 cell at 16,16).
            Select Case frmEditor_Condition.cmbTexture.SelectedIndex
                Case 1
                    If id > GraphicFiles(MyTexture.resource).Max Or id < 0 Then Exit Sub
                    tex = Tex_Resources(CInt(id))
                    tempPos = New Vector2(32, 32)

                    defaultWidth = 32
                    defaultHeight = 32
                Case 2
                    If id > GraphicFiles(MyTexture.Misc).Max Or id < 0 Then Exit Sub
                    tex = Tex_Misc(CInt(id))
                    tempPos = New Vector2(0, 0)
                    defaultWidth = 96
                    defaultHeight = 96
                Case Else
                    If id > GraphicFiles(MyTexture.npc).Max Or id < 0 Then Exit Sub
                    tex = Tex_Npc(CInt(id))
                    tempPos = New Vector2(16, 16)
                    defaultWidth = 64
                    defaultHeight = 64
            End Select

            ' Non-zero width or height boxes override the per-type cell size.
            If frmEditor_Condition.numWidth.Value > 0 Then defaultWidth = CInt(frmEditor_Condition.numWidth.Value)
            If CBool(frmEditor_Condition.numHeight.Value) Then defaultHeight = CInt(frmEditor_Condition.numHeight.Value)
            ' tempSize is used as a cell index, not a size: the source origin becomes cell width ×
            ' PosX and cell height × PosY. For example, an NPC cell of 64x64 with PosX 2 and PosY
            ' 1 reads from (128,64).
            tempSize = New Vector2(CInt(frmEditor_Condition.numPosX.Value), CInt(frmEditor_Condition.numPosY.Value))

            ' This loop lays five white 32x32 squares as a checkerboard over 96x96. Pass 0 draws
            ' (0,0) and (0,64), pass 1 draws (32,32), and pass 2 draws (64,0) and (64,64).
            For i As Integer = 0 To 2
                If i Mod 2 = 0 Then
                    RenderTexture(Tex_White, 0 + i * 32, 0, 0, 0, 32, 32, 32, 32, dfColor, Editor_ConditionIcon, 0, False, False, 0)
                End If

                If i Mod 2 = 1 Then
                    RenderTexture(Tex_White, 0 + i * 32, 32, 0, 0, 32, 32, 32, 32, dfColor, Editor_ConditionIcon, 0, False, False, 0)
                End If

                If i Mod 2 = 0 Then
                    RenderTexture(Tex_White, 0 + i * 32, 64, 0, 0, 32, 32, 32, 32, dfColor, Editor_ConditionIcon, 0, False, False, 0)
                End If
            Next
            RenderTexture(tex, tempPos.x, tempPos.y, defaultWidth * tempSize.x, defaultHeight * tempSize.y, defaultWidth, defaultHeight, defaultWidth, defaultHeight, dfColor, Editor_ConditionIcon, Nothing, Nothing, Nothing, Nothing, 0, Flip.Normal)
        End If

        ' The faceset is drawn even when the texture id is 0, at (0,60) and sized 128x128.
        If faceID > 0 And faceID <= GraphicFiles(MyTexture.Faceset).Max Then
            DrawFaceset(faceID, New Vector2(0, 60), Editor_ConditionIcon, New Vector2(128, 128))
        End If

        Editor_ConditionIcon.Display()
    End Sub

    ''' <summary>
    ''' Maps an index 0..12 to a named colour and writes its display name through the ByRef Name.
    ''' Any other index gives an empty name and the default colour, so callers can loop until the
    ''' name comes back empty.
    ''' </summary>
    Public Function getColorsByNum(ID As Integer, Optional ByRef Name As String = "") As Color
        Select Case ID
            Case 0
                Name = "Red"
                Return getColor.Red
            Case 1
                Name = "Blue"
                Return getColor.Blue
            Case 2
                Name = "Green"
                Return getColor.Green
            Case 3
                Name = "Black"
                Return getColor.Black
            Case 4
                Name = "Yellow"
                Return getColor.Yellow
            Case 5
                Name = "Orange"
                Return getColor.Orange
            Case 6
                Name = "Aquamarine"
                Return getColor.Aquamarine
            Case 7
                Name = "Brown"
                Return getColor.Brown
            Case 8
                Name = "Cyan"
                Return getColor.Cyan
            Case 9
                Name = "SkyBlue"
                Return getColor.SkyBlue
            Case 10
                Name = "Gray"
                Return getColor.Gray
            Case 11
                Name = "Magenta"
                Return getColor.Magenta
            Case 12
                Name = "Pink"
                Return getColor.Pink
        End Select
        Name = ""
        Return dfColor
    End Function

    ''' <summary>
    ''' Renders the spell preview. It draws the Tex_UI(149) panel with the spell icon and name, MP
    ''' text, and, when a frame set is chosen, an animated preview to the right of the panel. The
    ''' animation is driven by the shared Timer(TimerType.Sprite) counter.
    ''' </summary>
    Public Sub EditorSpell_BltIcon()
        Dim x As Integer, str As String, TmpII As Integer, rec As TextureBox
        ' Both sprite numbers default to 1; the ClassReq switch below overrides them per class,
        ' and Warrior keeps the defaults.
        Dim MaleSprite As Integer = 1, FemaleSprite As Integer = 1

        TmpII = frmSpell.scrlIcon.Value

        If TmpII < 1 Or TmpII > GraphicFiles(MyTexture.spell).Max Then
            EditorSpell_Icon.Clear(frmSpell.picSprite.BackColor.ToSFMLColor)
            EditorSpell_Icon.Display()
            Exit Sub
        End If

        rec.pos = New Vector2(0, 0)
        rec.Width = Tex_UI(149).graphic.texture.Size.X
        rec.Height = Tex_UI(149).graphic.texture.Size.Y
        EditorSpell_Icon.Clear(frmSpell.picSprite.BackColor.ToSFMLColor)
        RenderTexture(Tex_UI(149).graphic.texture, 0, 0, 0, 0, rec.Width, rec.Height, rec.Width, rec.Height, dfColor, EditorSpell_Icon)

        If TmpII > 0 Then
            ' The icon sits at offset (6,26) inside the panel, and the name text at (7,2).
            RenderTexture(Tex_SpellIcon(TmpII), rec.pos.x + 6, rec.pos.y + 26, 0, 0, 64, 64, 32, 32, dfColor, EditorSpell_Icon)
        End If

        DrawFonte(Spell(EditorIndex).Name, dfColor, rec.pos.x + 7, rec.pos.y + 2, 0, EditorSpell_Icon)
        ' From here rec.pos points just past the panel's right edge, so the animation is drawn
        ' beside it at y = 0.
        rec.pos = New Vector2(rec.pos.x + rec.Width, rec.pos.y)

        Dim frame As Byte = Spell(EditorIndex).Frame
        Select Case Spell(EditorIndex).ClassReq
            Case 0 '/Mage
                FemaleSprite = 21
            Case ClassType.Cleric
                MaleSprite = 3
                FemaleSprite = 66
            Case ClassType.Rogue
                FemaleSprite = 101
            Case ClassType.Warrior
            Case ClassType.Ancient
                MaleSprite = 2
                FemaleSprite = 79
        End Select

        ' Two value slots are drawn at x = i*93-66, which gives 27 and 120, at y 183. Slot 1's
        ' string stays empty after the reset, so it prints the "0" default; slot 2 prints MPCost
        ' as an unsigned number.
        For i As Integer = 1 To 2
            str = ""

            If i = 1 And Len(str) > 0 Then
                str = CStr(CUInt(Spell(EditorIndex).MPCost))
            End If

            If i = 2 Then
                str = CStr(CUInt(Spell(EditorIndex).MPCost))
            End If

            If str = "" Then str = "0"
            DrawFonte(str, dfColor, i * 93 - 66, rec.pos.y + 183, 0, EditorSpell_Icon)
        Next

        ' Each call adds 5 to the sprite timer and resets it to 0 once it reaches Timer4, so the
        ' animation speed depends on how often this routine is called.
        If frame > 0 Then
            Timer(TimerType.Sprite) += 5

            With Frames(frame)
                If Timer(TimerType.Sprite) >= .Timer4 Then
                    Timer(TimerType.Sprite) = 0
                End If
                ' Pass 0 draws the body from Tex_Player(MaleSprite).body, and pass 1 overlays
                ' PaperDollGFX(FemaleSprite) at the same spot.
                For I = 0 To 1
                    Dim tex As Texture, gender As Integer
                    If I = 0 Then
                        gender = MaleSprite
                    Else
                        gender = FemaleSprite
                    End If
                    If I = 0 Then
                        tex = Tex_Player(gender).body
                    Else
                        tex = PaperDollGFX(gender)
                    End If
                    ' The timer picks one of four phases: [0,Timer1), [Timer1,Timer2),
                    ' [Timer2,Timer3) and [Timer3,Timer4). For example, with timers 20/40/60/80, a
                    ' counter of 45 draws phase 3. The column comes from FrameN and the row from
                    ' LeftN, both times 64. The overlay uses PFrameN unless it is 0.
                    If Timer(TimerType.Sprite) < .Timer1 Then
                        If I = 0 Or .PFrame1 = 0 Then
                            RenderTexture(tex, rec.pos.x, 0, 64 * .Frame1, 64 * .Left1, 64, 64, 64, 64, dfColor, EditorSpell_Icon)
                        Else
                            RenderTexture(tex, rec.pos.x, 0, 64 * .PFrame1, 64 * .Left1, 64, 64, 64, 64, dfColor, EditorSpell_Icon)
                        End If
                    End If

                    If Timer(TimerType.Sprite) < .Timer2 AndAlso Timer(TimerType.Sprite) >= .Timer1 Then
                        If I = 0 Or .PFrame2 = 0 Then
                            RenderTexture(tex, rec.pos.x, 0, 64 * .Frame2, 64 * .Left2, 64, 64, 64, 64, dfColor, EditorSpell_Icon)
                        Else
                            RenderTexture(tex, rec.pos.x, 0, 64 * .PFrame2, 64 * .Left2, 64, 64, 64, 64, dfColor, EditorSpell_Icon)
                        End If
                    End If

                    If Timer(TimerType.Sprite) < .Timer3 AndAlso Timer(TimerType.Sprite) >= .Timer2 Then
                        If I = 0 Or .PFrame3 = 0 Then
                            RenderTexture(tex, rec.pos.x, 0, 64 * .Frame3, 64 * .Left3, 64, 64, 64, 64, dfColor, EditorSpell_Icon)
                        Else
                            RenderTexture(tex, rec.pos.x, 0, 64 * .PFrame3, 64 * .Left3, 64, 64, 64, 64, dfColor, EditorSpell_Icon)
                        End If
                    End If

                    If Timer(TimerType.Sprite) < .Timer4 AndAlso Timer(TimerType.Sprite) >= .Timer3 Then
                        If I = 0 Or .PFrame4 = 0 Then
                            RenderTexture(tex, rec.pos.x, 0, 64 * .Frame4, 64 * .Left4, 64, 64, 64, 64, dfColor, EditorSpell_Icon)
                        Else
                            RenderTexture(tex, rec.pos.x, 0, 64 * .PFrame4, 64 * .Left4, 64, 64, 64, 64, dfColor, EditorSpell_Icon)
                        End If
                    End If
                Next
            End With
        End If

        EditorSpell_Icon.Display()
    End Sub

    Public Sub EditorMap_DrawMapItem()
        Dim tmprect As Rectangle
        Dim tmprec As Rectangle

        Dim type As UShort

        If type < 1 Or type > GraphicFiles(MyTexture.item).Max Then Exit Sub

        tmprect.Y = 0
        tmprect.Height = 32
        tmprect.X = 0
        tmprect.Width = 32

        tmprec.Y = 0
        tmprec.Height = 32
        tmprec.X = 0
        tmprec.Width = 32
        Dim sprite As New Sprite(Tex_Item(type))

        sprite.TextureRect = New IntRect(tmprect.X, tmprect.Y, tmprect.Width, tmprect.Height)
        sprite.Position = New Vector2f(tmprec.X, tmprec.Y)

        EditorMap_Item.Draw(sprite)
    End Sub

    ''' <summary>
    ''' Previews the chosen projectile as a single 32x32 cell. Textures wider than 32 pixels
    ''' alternate between their first and second cell.
    ''' </summary>
    Public Sub EditorProjectil_DrawProjectil()
        Try

            Dim tempIndex As UShort
            Dim ticks As Long = Timer(TimerType.Projectile)
            ' The frame follows the chat caret string: 0 while it equals "|" and 1 otherwise, so
            ' the projectile preview toggles at the same rate.
            Dim frame As Byte = IIf(chatShowLine = "|", 0, 1) 'False/True

            tempIndex = frmProjectile.scrlProjectilPic.Value

            EditorProjectil_Projectil.Clear(frmProjectile.picProjectil.BackColor.ToSFMLColor)
            If Not NotValid(tempIndex, GraphicFiles(MyTexture.Projectil).Max) Then
                RenderTexture(Tex_Projectil(tempIndex), 0, 0, IIf(Tex_Projectil(tempIndex).Size.X > 32, 32 * frame, 0), 0, 32, 32, 32, 32, dfColor, EditorProjectil_Projectil)
            End If

            EditorProjectil_Projectil.Display()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Shows up to 25 facesets from language 1 of the selected quest dialogue, laid out in rows of
    ''' nine. The preview is left empty when the first faceset id is out of range.
    ''' </summary>
    Public Sub EditorQuest_DrawFace()
        Dim sRect As Rectangle
        Dim dRect As Rectangle
        Dim g As System.Drawing.Graphics
        Dim sprite(25) As Integer, ph As Integer, devider As Integer, subdevider As Integer

        g = frmEditor_QuestTalk.picFace.CreateGraphics

        Try

            Dim Dialogue = frmEditor_QuestTalk.cmbDialogue.SelectedIndex

            If Dialogue < 0 Then Exit Sub

            ' Slot 0 of the local array is never filled; only slots 1..25 are copied and read.
            For i = 1 To 25
                sprite(i) = QuestTalk(Dialogue).Lang(1).Sprite(i)
            Next

            If sprite(1) < 1 Or sprite(1) > GraphicFiles(MyTexture.Faceset).Max Then
                EditorQuestTalk_Face.Clear(frmEditor_QuestTalk.picFace.BackColor.ToSFMLColor)
                EditorQuestTalk_Face.Display()
                Exit Sub
            End If

            sRect.Y = 0
            sRect.Height = 250
            sRect.X = 0
            sRect.Width = 250

            dRect.Y = 0
            dRect.Height = 250
            dRect.X = 0
            dRect.Width = 250

            EditorQuestTalk_Face.Clear(frmEditor_QuestTalk.picFace.BackColor.ToSFMLColor)

            ' Ids of 0 or below, or above the faceset max, are skipped, leaving a gap in the grid.
            For i = 1 To 25
                If sprite(i) > 0 Then
                    If i > 1 Then devider = 50
                    If Not sprite(i) > GraphicFiles(MyTexture.Faceset).Max Then
                        If i > 10 Then subdevider = 50 Else subdevider = 0
                        ph = 90 * ((i - 1) \ 9) - 15
                        ' The grid is 46 pixels wide and 90 pixels tall per cell, starting at
                        ' (-20,-15). For example, i = 11 is column 1 of row 1, which gives
                        ' (26,75). Each face is drawn at 98x116, so neighbours overlap.
                        DrawFaceset(sprite(i), New Vector2(46 * ((i - 1) Mod 9) - 20, 90 * ((i - 1) \ 9) - 15), EditorQuestTalk_Face, New Vector2(98, 116))
                    End If
                End If
            Next

            EditorQuestTalk_Face.Display()
        Catch ex As Exception
        Finally
            ' The form Graphics object is released in Finally, so it is freed even after an early
            ' Exit Sub.
            g.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Draws the map overview at 8 pixels per tile. It draws the map's two tilesets scaled to a
    ''' quarter, coloured 9x9 markers for special tile types, direction-block dots, key numbers, and
    ''' finally a yellow marker for the local player.
    ''' </summary>
    Public Sub DrawEditorMap_Screen()
        Dim x As Integer, y As Integer
        Dim g As System.Drawing.Graphics

        g = frmMap.picMapScreen.CreateGraphics()
        Dim tile(1) As Integer

        Try
            Dim str As String
            Dim color As SFML.Graphics.Color

            EditorMap_Screen.Clear(frmMap.picMapScreen.BackColor.ToSFMLColor)

            ' Re-draw the map
            For i = 0 To 1
                tile(0) = Map.tileA
                tile(1) = Map.tileB

                If Not NotValid(tile(i), GraphicFiles(MyTexture.Tileset).Max) Then

                    ' Each tileset texture is placed in a two-column grid at a quarter of its
                    ' size. For example, piece j = 3 lands at column 1, row 1. The whole layer is
                    ' shifted by 9 pixels for every 32 pixels of the map's tile offset.
                    For j = 0 To UBound(Tex_Tileset(tile(i)).TileTexture)
                        If Not IsNothing(Tex_Tileset(tile(i)).TileTexture(j)) Then

                            Dim size As New Vector2(Tex_Tileset(tile(i)).TileTexture(j).Size.X, Tex_Tileset(tile(i)).TileTexture(j).Size.Y)
                            Dim pos As New Vector2(size.x / 4 * (j Mod 2), size.y / 4 * (j \ 2))

                            RenderTexture(Tex_Tileset(tile(i)).TileTexture(j), pos.x + 9 * (Map.tileOffset.x / 32), pos.y + 9 * (Map.tileOffset.y / 32), 0, 0, size.x / 4, size.y / 4, size.x, size.y, dfColor, EditorMap_Screen)
                        End If
                    Next
                End If
            Next

            For x = 0 To Map.MaxX
                For y = 0 To Map.MaxY
                    With Map.Tile(x, y)
                        Dim newX As Integer = x * 8
                        Dim newY As Integer = y * 8
                        str = ""
                        ' A direction block adds a 3x3 blue dot near the tile's top, even for tile
                        ' types that get no coloured marker.
                        If .DirBlock > 0 Then RenderTexture(Tex_White, newX + 3, newY, 0, 0, 3, 3, 3, 3, ColorRGBA(0, 0, 255, 255), EditorMap_Screen)
                        Select Case .Type
                            Case TileType.Blocked
                                color = ColorRGBA(255, 0, 0, 255)
                            Case TileType.Key
                                color = ColorRGBA(255, 255, 255, 255)
                                If Map.Tile(x, y).Data1 > 0 Then str = Map.Tile(x, y).Data1.ToString
                            Case TileType.Warp
                                color = ColorRGBA(0, 0, 255, 255)
                            Case TileType.Resource
                                color = ColorRGBA(0, 255, 0, 255)
                            Case TileType.Door
                                color = getColor.Brown
                            Case Else
                                ' Tile types without a colour case skip the marker and key text
                                ' entirely.
                                Continue For
                        End Select
                        ' Markers are 9 pixels wide on an 8-pixel grid, so adjacent markers
                        ' overlap by one pixel.
                        RenderTexture(Tex_White, newX, newY, 0, 0, 9, 9, 9, 9, color, EditorMap_Screen)
                        If Not String.IsNullOrEmpty(str) Then DrawFonte(str, dfColor, newX, newY - 4, 0, EditorMap_Screen)
                    End With

                Next
            Next

            ' The player marker is drawn last so it sits above all tile markers.
            RenderTexture(Tex_White, GetPlayerX(MyIndex) * 8, GetPlayerY(MyIndex) * 8, 0, 0, 9, 9, 9, 9, ColorRGBA(255, 255, 0, 255), EditorMap_Screen)
            EditorMap_Screen.Display()
        Catch ex As Exception
        Finally
            g.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Redraws the attribute preview on a white background. The blocked option shows nothing. The
    ''' light option draws Tex_UI(156) tinted black and scaled to the box width, plus Tex_UI(2) at
    ''' (32,32).
    ''' </summary>
    Public Sub DrawEditorMap_Atributes()
        Dim g As System.Drawing.Graphics

        g = frmMap.picAtributes.CreateGraphics()

        EditorMap_Atributes.Clear(System.Drawing.Color.White.ToSFMLColor)
        Dim multie As Double
        With frmMap

            If .optBlocked.Checked Then
            ElseIf .optLight.Checked Then
                RenderTexture(Tex_White, GetPlayerX(MyIndex) * 8, GetPlayerY(MyIndex) * 8, 0, 0, 9, 9, 9, 9, dfColor, EditorMap_Screen)
                Dim idx = 156
                ' The light fills the preview box, centred on the tile drawn at (32, 32).
                multie = .picAtributes.Width / Tex_UI(idx).graphic.texture.Size.X
                ' For example, a 96-pixel-wide box and a 192-pixel texture give multie 0.5, so the
                ' texture is drawn at 96 pixels wide with the height halved to match.
                Dim width As Integer = Tex_UI(idx).graphic.texture.Size.X * multie
                Dim height As Integer = Tex_UI(idx).graphic.texture.Size.Y * multie
                RenderTexture(Tex_UI(idx).graphic.texture, 0, 0, 0, 0, width, height, Tex_UI(idx).graphic.texture.Size.X, Tex_UI(idx).graphic.texture.Size.Y, ColorRGBA(0, 0, 0, 255), EditorMap_Atributes)
                RenderTexture(Tex_UI(2).graphic.texture, 32, 32, 0, 0, 32, 32, 32, 32, dfColor, EditorMap_Atributes)
            End If
        End With
        EditorMap_Atributes.Display()
        g.Dispose()
    End Sub

    ''' <summary>
    ''' Converts an editor x position by removing the tile view's left edge (8 pixels per tile) and
    ''' the camera offset. For example, X 200 with TileView.left 10 and Camera.Left 5 gives 200-80-5
    ''' = 115.
    ''' </summary>
    Public Function ConvertMapEditorX(ByVal X As Long) As Long
        ConvertMapEditorX = X - (TileView.left * 8) - Camera.Left
    End Function

    ''' <summary>
    ''' Same conversion for y, using TileView.top and Camera.Top.
    ''' </summary>
    Public Function ConvertMapEditorY(ByVal Y As Long) As Long
        ConvertMapEditorY = Y - (TileView.top * 8) - Camera.Top
    End Function
#End Region
End Module
