' Draws NPC, resource and defense-effect sprites onto the game window, turning world pixel
' positions into screen positions with ConvertMapX and ConvertMapY before each RenderTexture call.
' DrawNpc is the main path: it validates a map NPC, picks a frame from attack timing, walk offsets
' or SetAnim, then sizes and places the sprite by the NPC's AttackSay style before drawing shadow,
' marker, body and trap overlays. DrawNpcAttackAnim and drawNpcIdleAnimation supply frames and
' idle drawing, and SetAnim turns an entry of the shared Timer array into a frame number.
' DrawNpcAttackAnim resets Timer(tmr.Sprites), which drawNpcIdleAnimation also samples, so the two
' animations are coupled through that entry.
Option Explicit On

Partial Module modGraphics

    'defense animation
    ''' <summary>
    ''' Draws the defense up effect, animated if option is true
    ''' </summary>
    ''' <param name="Index">player index</param>
    ''' <param name="X">x position (absolute ex: np.top)</param>
    ''' <param name="Y">y position (absolute)</param>
    ''' <param name="opt">animated (true) or static (false) effect</param>
    Public Sub DrawAnimDefensa(ByVal Index As UShort, ByVal X As Long, ByVal Y As Long, ByVal opt As Boolean)
        ' The index is only checked against MAX_PLAYERS here; X and Y are world pixels, so the
        ' 192x192 effect drawn 64 up and left of them reaches 64 pixels past each side of a
        ' 64-pixel box that starts at X,Y.
        If NotValid(Index, MAX_PLAYERS) Then Exit Sub
        Select Case opt
            Case False
                RenderTexture(Tex_UI(17).graphic.texture, ConvertMapX(X) - 64, ConvertMapY(Y) - 64, 0, 0, 64 * 3, 64 * 3, 64 * 3, 64 * 3, dfColor, GameWindow)
            Case True
                ' DefAnimTimer is only read and wrapped here. At exactly 500 it is not reset and
                ' the >= 500 branch draws texture 15; at 501 it becomes 0 and the < 100 branch
                ' draws texture 14.
                If DefAnimTimer > 500 Then DefAnimTimer = 0
                ' Texture 16 is always drawn first as the base layer, and the timer bands below
                ' add one overlay on top of it.
                RenderTexture(Tex_UI(16).graphic.texture, ConvertMapX(X) - 64, ConvertMapY(Y) - 64, 0, 0, 64 * 3, 64 * 3, 64 * 3, 64 * 3, dfColor, GameWindow)
                If DefAnimTimer < 100 Then
                    RenderTexture(Tex_UI(14).graphic.texture, ConvertMapX(X) - 64, ConvertMapY(Y) - 64, 0, 0, 64 * 3, 64 * 3, 64 * 3, 64 * 3, dfColor, GameWindow)
                End If
                If DefAnimTimer < 150 And DefAnimTimer >= 100 Then
                    RenderTexture(Tex_UI(15).graphic.texture, ConvertMapX(X) - 64, ConvertMapY(Y) - 64, 0, 0, 64 * 3, 64 * 3, 64 * 3, 64 * 3, dfColor, GameWindow)
                End If
                If DefAnimTimer < 200 And DefAnimTimer >= 150 Then
                    RenderTexture(Tex_UI(16).graphic.texture, ConvertMapX(X) - 64, ConvertMapY(Y) - 64, 0, 0, 64 * 3, 64 * 3, 64 * 3, 64 * 3, dfColor, GameWindow)
                End If
                ' From 350 to 499 no band matches, so only the base layer is visible during that
                ' span.
                If DefAnimTimer < 350 And DefAnimTimer >= 200 Then
                    RenderTexture(Tex_UI(14).graphic.texture, ConvertMapX(X) - 64, ConvertMapY(Y) - 64, 0, 0, 64 * 3, 64 * 3, 64 * 3, 64 * 3, dfColor, GameWindow)
                End If
                If DefAnimTimer >= 500 Then
                    RenderTexture(Tex_UI(15).graphic.texture, ConvertMapX(X) - 64, ConvertMapY(Y) - 64, 0, 0, 64 * 3, 64 * 3, 64 * 3, 64 * 3, dfColor, GameWindow)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Returns the 1-based band i for which Mutiplier*(i-1) &lt;= Timer &lt; Mutiplier*i, and 0 if
    ''' the timer is negative or at least Mutiplier*Max. With Mutiplier 100 and Max 2, a timer of 50
    ''' gives 1, 150 gives 2 and 250 gives 0.
    ''' </summary>
    Public Function SetAnim(ByVal TimerNum As tmr, ByVal Mutiplier As Integer, ByVal Max As Integer)
        SetAnim = 0
        If Timer(TimerNum) < Mutiplier Then SetAnim = 0
        For i = 1 To Max
            If Timer(TimerNum) < Mutiplier * i Then
                ' This lower-bound test keeps a value from matching a later band once an earlier
                ' one failed, so exactly one band can match.
                If Not Timer(TimerNum) < Mutiplier * (i - 1) Then
                    SetAnim = i
                    Exit For
                End If
            End If
        Next i
        Return SetAnim
    End Function

    ''' <summary>
    ''' Anim is ByRef, so any timer value that matches no band leaves the caller's frame as it was.
    ''' The function does nothing unless the NPC is attacking.
    ''' </summary>
    Public Sub DrawNpcAttackAnim(ByVal mapNpcNum As Byte, ByRef Anim As Byte)
        With MapNpc(mapNpcNum)
            If .Attacking <= 0 Then Exit Sub
            Select Case .AttackNum
                Case 0
                    ' AttackNum 0 to 3 each use three sprite columns (4-6, 7-9, 10-12, 13-15) in
                    ' bands of 10 AnimTimer units. From 30 to 40 no frame is set, and above 40 the
                    ' NPC's AnimTimer is restarted at 0.
                    If .AnimTimer < 10 Then Anim = 4
                    If .AnimTimer < 20 And .AnimTimer >= 10 Then Anim = 5
                    If .AnimTimer < 30 And .AnimTimer >= 20 Then Anim = 6
                    If .AnimTimer > 40 Then .AnimTimer = 0
                Case 1
                    If .AnimTimer < 10 Then Anim = 7
                    If .AnimTimer < 20 And .AnimTimer >= 10 Then Anim = 8
                    If .AnimTimer < 30 And .AnimTimer >= 20 Then Anim = 9
                    If .AnimTimer > 40 Then .AnimTimer = 0
                Case 2
                    If .AnimTimer < 10 Then Anim = 10
                    If .AnimTimer < 20 And .AnimTimer >= 10 Then Anim = 11
                    If .AnimTimer < 30 And .AnimTimer >= 20 Then Anim = 12
                    If .AnimTimer > 40 Then .AnimTimer = 0
                Case 3
                    If .AnimTimer < 10 Then Anim = 13
                    If .AnimTimer < 20 And .AnimTimer >= 10 Then Anim = 14
                    If .AnimTimer < 30 And .AnimTimer >= 20 Then Anim = 15
                    If .AnimTimer > 40 Then .AnimTimer = 0
                Case 4
                    ' Cases 4 and 5 read the shared global timers rather than the NPC's own
                    ' AnimTimer. Bands are 0-149, 150-349 and 350-449, 450-549 sets nothing, and
                    ' from 550 frame 2 is shown.
                    If Timer(tmr.Sprites) < 150 Then Anim = 7
                    If Timer(tmr.Sprites) < 350 And Timer(tmr.Sprites) >= 150 Then Anim = 8
                    If Timer(tmr.Sprites) < 450 And Timer(tmr.Sprites) >= 350 Then Anim = 9
                    If Timer(tmr.Sprites) >= 550 Then Anim = 2
                    ' Resetting Timer(tmr.Sprites) also restarts the idle frame cycle that
                    ' drawNpcIdleAnimation reads through SetAnim for every NPC.
                    If Timer(tmr.Sprites) > 550 Then Timer(tmr.Sprites) = 0
                Case 5
                    If Timer(tmr.pTimer) < 150 Then Anim = 10
                    If Timer(tmr.pTimer) < 350 And Timer(tmr.pTimer) >= 150 Then Anim = 11
                    If Timer(tmr.pTimer) < 450 And Timer(tmr.pTimer) >= 350 Then Anim = 12
                    If Timer(tmr.pTimer) >= 550 Then Anim = 2
                    If Timer(tmr.pTimer) > 550 Then Timer(tmr.pTimer) = 0
            End Select
        End With
    End Sub

    ''' <summary>
    ''' position is already in screen space. When npcPaperdoll is given, the NPC is built from
    ''' layered paperdoll textures instead of a single tinted shadow plus body.
    ''' </summary>
    Public Sub drawNpcIdleAnimation(ByVal npcnum As UShort, position As Vector2, _RenderWindow As SFML.Graphics.RenderWindow, Optional npcPaperdoll As UShort() = Nothing)
        Dim srcYframe As Integer, ImgIndex As UShort, paperdollY As Integer
        With Npc(npcnum)
            ImgIndex = .int(1)
            Select Case .bool(4)
                Case True
                    ' With 100 units per band and Max 2, the frame is 0, 1 or 2, and it is used as
                    ' the 64-pixel column of the source sheet.
                    srcYframe = SetAnim(tmr.npcLoop, 100, 2)
                    If Not Npc(npcnum).bool(26) Then
                        ' The shadow copy sits 23 pixels right and 8 up, with a dark translucent
                        ' tint. Setting bool(26) on the NPC suppresses it.
                        RenderTexture(Tex_Npc(ImgIndex), position.x + 15 + 8, position.y - 8, 64 * srcYframe, 0, 64, 64, 64, 64, ColorRGBA(60, 0, 0, 50), _RenderWindow, 20)
                    End If
                    RenderTexture(Tex_Npc(ImgIndex), position.x, position.y, 64 * srcYframe, 0, 64, 64, 64, 64, dfColor, _RenderWindow)
                Case False
                    srcYframe = SetAnim(tmr.Sprites, 100, 2)
                    If Not npcPaperdoll Is Nothing Then
                        ' The 16 slots are drawn in PaperdollList(1) order. The body is drawn when
                        ' the slot number equals PaperdollList(1).Body, so earlier layers end up
                        ' under the body and later ones over it.
                        For i = 1 To 16
                            paperdollY = npcPaperdoll(PaperdollList(1).Item(i))
                            If PaperdollList(1).Body = i Then
                                RenderTexture(Tex_Npc(ImgIndex), position.x, position.y, 64 * srcYframe, 0, 64, 64, 64, 64, dfColor, _RenderWindow)
                            End If
                            If paperdollY > 0 Then
                                ' A paperdoll texture exactly 128 pixels wide is sampled from its
                                ' second 64-pixel row, and any other width from the first row.
                                If PaperDollGFX(paperdollY).Size.X / 64 = 2 Then
                                    RenderTexture(PaperDollGFX(paperdollY), position.x, position.y, 0, 64, 64, 64, 64, 64, dfColor, _RenderWindow)
                                Else
                                    RenderTexture(PaperDollGFX(paperdollY), position.x, position.y, 0, 0, 64, 64, 64, 64, dfColor, _RenderWindow)
                                End If
                            End If
                        Next
                    Else
                        If Not Npc(npcnum).bool(26) Then
                            RenderTexture(Tex_Npc(ImgIndex), position.x + 15 + 8, position.y - 8, 64 * srcYframe, 0, 64, 64, 64, 64, ColorRGBA(60, 0, 0, 50), _RenderWindow, 20)
                        End If
                        ' NPC 301 always shows its first frame. The first size pair grows with
                        ' ServerGlobalVar: at 10000 the factor is 1 + 0.4, so 64 becomes 89.6,
                        ' while the second pair stays 64.
                        If npcnum = 301 Then
                            RenderTexture(Tex_Npc(ImgIndex), position.x, position.y, 0, 0, 64 * (1 + (ServerGlobalVar * 0.00004)), 64 * (1 + (ServerGlobalVar * 0.00004)), 64, 64, dfColor, _RenderWindow)
                        Else
                            RenderTexture(Tex_Npc(ImgIndex), position.x, position.y, 64 * srcYframe, 0, 64, 64, 64, 64, dfColor, _RenderWindow)
                        End If
                    End If
            End Select
        End With
    End Sub

    Public Sub DrawNpc(ByVal mapNpcNum As Byte)
        Dim Anim As Byte
        Dim npcTL As Rectangle
        Dim NPCAutoSize As Rectangle
        Dim npcNum As Integer, Sprite As Integer
        Dim NPCWidth As Integer
        Dim NPCHeight As Integer
        Dim dir As Byte
        Dim npcAttackSpeed As Long
        Dim npcImg As Integer
        Dim spriteState As CharacterSprite.SpriteStateRec
        Try
            ' Map NPC slots are checked against 50 and NPC numbers against 500, and off-screen
            ' NPCs outside TileView exit before any texture work.
            If NotValid(mapNpcNum, 50) Then Exit Sub
            If NotValid(MapNpc(mapNpcNum).Num, 500) Then Exit Sub
            ' Check if NPC is visible
            If MapNpc(mapNpcNum).Pos.x < TileView.left Or MapNpc(mapNpcNum).Pos.x > TileView.right Then Exit Sub
            If MapNpc(mapNpcNum).Pos.y < TileView.top Or MapNpc(mapNpcNum).Pos.y > TileView.bottom Then Exit Sub

            npcNum = MapNpc(mapNpcNum).Num
            npcImg = Npc(npcNum).int(1)
            Dim playerWproj As UShort = Player(MyIndex).GetEquipmentId(Equipment.Weapon)

            If NotValid(npcImg, GraphicFiles(4).Max) Then Exit Sub
            If Not CanDrawNpc(npcNum) Then Exit Sub

            ' The attack cycle is fixed at 1000 ms. For the first 500 ms after AttackTimer the
            ' attack frames are used, and after 1000 ms the attack state is cleared below.
            npcAttackSpeed = 1000

            ' Reset frame
            If ((MapNpc(mapNpcNum).AttackTimer + (npcAttackSpeed / 2)) > GetTickCount()) Then
                DrawNpcAttackAnim(mapNpcNum, Anim)
            Else
                ' A walk frame is only taken from Steps once the offset toward the destination
                ' tile is past 8 pixels. Otherwise Anim stays 0, the standing frame.
                Select Case MapNpc(mapNpcNum).dir
                    Case DirectionType.Up
                        If (MapNpc(mapNpcNum).YOffset > 8) Then Anim = MapNpc(mapNpcNum).Steps
                    Case DirectionType.Down
                        If (MapNpc(mapNpcNum).YOffset < -8) Then Anim = MapNpc(mapNpcNum).Steps
                    Case DirectionType.Left
                        If (MapNpc(mapNpcNum).XOffset > 8) Then Anim = MapNpc(mapNpcNum).Steps
                    Case DirectionType.Right
                        If (MapNpc(mapNpcNum).XOffset < -8) Then Anim = MapNpc(mapNpcNum).Steps
                End Select
            End If

            ' Check for attacking animation
            If MapNpc(mapNpcNum).AttackTimer + npcAttackSpeed < GetTickCount() Then
                ' This clearing comes after the frame choice, so the attack frame chosen above
                ' still shows on the tick the attack ends.
                MapNpc(mapNpcNum).Attacking = 0
                MapNpc(mapNpcNum).AttackTimer = 0&
            End If

            ' dir is the sprite-sheet row: down 0, left 1, right 2, up 3.
            Select Case MapNpc(mapNpcNum).dir
                Case DirectionType.Up
                    dir = 3
                Case DirectionType.Right
                    dir = 2
                Case DirectionType.Down
                    dir = 0
                Case DirectionType.Left
                    dir = 1
            End Select

            ' AttackSay is used here as the drawing style of the NPC, not as speech text.
            Select Case Npc(npcNum).AttackSay
                Case "Animated"
                    'Center Sprite
                    If npcNum = 301 Then
                        'Do this NPC larger than others
                        NPCWidth = MapNpc(mapNpcNum).Pos.x * 32 + MapNpc(mapNpcNum).XOffset - ((64 * (1 + (ServerGlobalVar * 0.00004))) - 32) / 2
                    Else
                        ' The "Animated" sheet has three columns, so a 192-wide texture gives a
                        ' 64-pixel frame and shifts the NPC (64-32)/2 = 16 pixels left to centre
                        ' it on its 32-pixel tile.
                        NPCWidth = MapNpc(mapNpcNum).Pos.x * 32 + MapNpc(mapNpcNum).XOffset - (((Tex_Npc(npcImg).Size.X) / 3) - 32) / 2
                    End If
                    'Offsets
                    If npcNum = 301 Then
                        '~~~~~Healing Pool offsets~~~~~~~~~~~
                        NPCHeight = MapNpc(mapNpcNum).Pos.y * 32 + MapNpc(mapNpcNum).YOffset - (32 * 1.5 * (1 + (ServerGlobalVar * 0.00004)))
                    Else
                        NPCHeight = MapNpc(mapNpcNum).Pos.y * 32 + MapNpc(mapNpcNum).YOffset - 32
                    End If
                Case "Walkers"  'Walker style
                    ' "Walkers" sheets are 4x4: the column comes from Anim and the row from dir,
                    ' each a quarter of the texture size.
                    npcTL = New Rectangle(Anim * (Tex_Npc(npcImg).Size.X / 4), dir * (Tex_Npc(npcImg).Size.Y / 4), Tex_Npc(npcImg).Size.X / 4, Tex_Npc(npcImg).Size.Y / 4)
                    'Center Sprite
                    NPCWidth = MapNpc(mapNpcNum).Pos.x * 32 + MapNpc(mapNpcNum).XOffset - (((Tex_Npc(npcImg).Size.X) / 4) - 32) / 2
                    'Offsets
                    If (Tex_Npc(npcImg).Size.Y / 4) > 32 Then
                        ' Frames taller than one tile are raised by the extra height, so a
                        ' 64-pixel frame is lifted 32 pixels and its bottom rests on the tile.
                        NPCHeight = MapNpc(mapNpcNum).Pos.y * 32 + MapNpc(mapNpcNum).YOffset - (((Tex_Npc(npcImg).Size.Y) / 4) - 32)
                    Else
                        NPCHeight = MapNpc(mapNpcNum).Pos.y * 32 + MapNpc(mapNpcNum).YOffset
                    End If

                Case Else '"Simple Walking"  'new sprite calc
                    '~~~~~~~~~~~ variables for custom sprite sizes
                    Dim customSpriteFrame As Integer
                    Dim customSpriteSize As Vector2
                    Dim npcRenderWidth As Integer
                    Dim npcRenderHeight As Integer

                    ' The frame size is the first of 64, 96 or 128 that divides the texture width
                    ' evenly. For example, a 192-wide texture gives 64 and a 96-wide one gives 96.
                    ' If none divides it, Sprite stays 0 until the height check below.
                    customSpriteFrame = 2
                    Do Until customSpriteFrame > 4
                        If (Tex_Npc(npcImg).Size.X / (32 * customSpriteFrame)) = Int((Tex_Npc(npcImg).Size.X / (32 * customSpriteFrame))) Then
                            Sprite = 32 * customSpriteFrame
                            Exit Do
                        End If
                        customSpriteFrame += 1
                    Loop
                    'this is to make it default to the simple style above if it does not come up as a perfect square sprite acording to our frame method.
                    If Sprite < (Tex_Npc(npcImg).Size.Y / 4) Then
                        ' A quarter of the height wins if it is larger, so a 128x384 texture uses
                        ' 96 rather than 64.
                        Sprite = (Tex_Npc(npcImg).Size.Y / 4)
                    End If

                    ' Animation frames
                    If (Npc(npcNum).bool(4) = True) Then
                        ' Flying NPCs (bool(4)) ignore the walk and attack frames and cycle
                        ' columns 0 to 3 in 50-unit bands of their own timer.
                        Anim = SetAnim(tmr.npcFlyAnim, 50, 3)
                    End If

                    ' customSpriteSize holds the column and row counts, so the texture size
                    ' divided by it gives back one frame's pixel size.
                    customSpriteSize = New Vector2((Tex_Npc(npcImg).Size.X / Sprite), (Tex_Npc(npcImg).Size.Y / Sprite))
                    npcTL = New Rectangle(Anim * ((Tex_Npc(npcImg).Size.X) / customSpriteSize.x), dir * ((Tex_Npc(npcImg).Size.Y) / customSpriteSize.y), (Tex_Npc(npcImg).Size.X) / customSpriteSize.x, (Tex_Npc(npcImg).Size.Y) / customSpriteSize.y)

                    'Center Sprite
                    If Npc(npcNum).int(21) > 0 Then
                        ' int(21) is a percentage enlargement. At 50 a 64-pixel frame becomes 96
                        ' wide, and the NPC shifts (96-32)/2 = 32 pixels left.
                        npcRenderWidth = (Tex_Npc(npcImg).Size.X / customSpriteSize.x) * Convert.ToDouble(1 + Npc(npcNum).int(21) * 0.01)
                        NPCWidth = MapNpc(mapNpcNum).Pos.x * 32 + MapNpc(mapNpcNum).XOffset - ((npcRenderWidth) - 32) / 2
                    Else
                        npcRenderWidth = (Tex_Npc(npcImg).Size.X / customSpriteSize.x)
                        NPCWidth = MapNpc(mapNpcNum).Pos.x * 32 + MapNpc(mapNpcNum).XOffset - ((npcRenderWidth) - 32) / 2
                    End If

                    'Offsets
                    If (Tex_Npc(npcImg).Size.Y / customSpriteSize.y) > 32 Then
                        NPCHeight = MapNpc(mapNpcNum).Pos.y * 32 + MapNpc(mapNpcNum).YOffset - (((Tex_Npc(npcImg).Size.Y / customSpriteSize.y)) - 32)
                    Else
                        NPCHeight = MapNpc(mapNpcNum).Pos.y * 32 + MapNpc(mapNpcNum).YOffset
                    End If
                    ' With enlargement the lift is the height minus (40 + int(21)/10 rounded
                    ' down): at 50 a 96-pixel frame is raised 96 - 45 = 51 pixels. Without it, the
                    ' frame is lifted by its height minus 32.
                    If Npc(npcNum).int(21) > 0 Then
                        npcRenderHeight = (Tex_Npc(npcImg).Size.Y / customSpriteSize.y) * Convert.ToDouble(1 + Npc(npcNum).int(21) * 0.01)
                        NPCHeight = MapNpc(mapNpcNum).Pos.y * 32 + MapNpc(mapNpcNum).YOffset - (npcRenderHeight - (32 + (Int(Npc(npcNum).int(21) * 0.1) + 8)))
                    Else
                        npcRenderHeight = (Tex_Npc(npcImg).Size.Y / customSpriteSize.y)
                        NPCHeight = MapNpc(mapNpcNum).Pos.y * 32 + MapNpc(mapNpcNum).YOffset - (npcRenderHeight - 32)
                    End If
            End Select

            ' Per-NPC offsets are added after every style's centring, so they shift the final
            ' world position equally in all styles.
            NPCWidth += Npc(npcNum).offset.x
            NPCHeight += Npc(npcNum).offset.y

            If PlayerClasses.Hunter.Target = mapNpcNum Then
                ' Only the NPC that PlayerClasses.Hunter.Target names keeps its world pixel
                ' position in AutoTarget; every other drawn NPC is set to (0,0).
                MapNpc(mapNpcNum).AutoTarget = New Vector2(NPCWidth, NPCHeight)
            Else : MapNpc(mapNpcNum).AutoTarget = New Vector2(0, 0)
            End If

            Select Case Npc(npcNum).AttackSay
                Case "Animated"
                    ' Only the "Animated" style is drawn through the idle routine, using screen
                    ' coordinates and the map NPC's paperdoll.
                    drawNpcIdleAnimation(npcNum, New Vector2(ConvertMapX(NPCWidth), ConvertMapY(NPCHeight)), GameWindow, MapNpc(mapNpcNum).Paperdoll)
            End Select
            NPCAutoSize = New Rectangle(NPCWidth, NPCHeight, Tex_Npc(npcImg).Size.X / 4, Tex_Npc(npcImg).Size.Y / 4)

            If Npc(npcNum).bool(26) = False Then
                Select Case MapNpc(mapNpcNum).dir
                    Case DirectionType.Up
                        ' Each facing gets its own shadow offset and final number, and bool(26)
                        ' disables the shadow.
                        DrawShadow(2, npcImg, mapNpcNum, New Vector2(NPCWidth - 4, NPCHeight + 3), npcTL, 15)
                    Case DirectionType.Right
                        DrawShadow(2, npcImg, mapNpcNum, New Vector2(NPCWidth - 43, NPCHeight + 15), npcTL, -10)
                    Case DirectionType.Down
                        DrawShadow(2, npcImg, mapNpcNum, New Vector2(NPCWidth - 3, NPCHeight + 1), npcTL, 20)
                    Case DirectionType.Left
                        DrawShadow(2, npcImg, mapNpcNum, New Vector2(NPCWidth - 8, NPCHeight + 5), npcTL, 10)
                End Select

                ' NPC 36 moves down only after its shadow has been placed, so the sprite shifts
                ' while the shadow does not.
                If MapNpc(mapNpcNum).Num = 36 Then NPCHeight += 17
            End If

            ' The red marker needs all of these: NPC without bool(3), a player of class Begger
            ' holding a tool-3 weapon, behaviour 0 or 1, a living player within range 3 of the
            ' NPC's tile, and no mount.
            If (Not Npc(MapNpc(mapNpcNum).Num).bool(3)) And Player(MyIndex).GetClass = ClassEnum.Begger And Item(playerWproj).Tool = 3 Then
                If (Npc(MapNpc(mapNpcNum).Num).behaviour = 0) Or (Npc(MapNpc(mapNpcNum).Num).behaviour = 1) Then
                    If Player(MyIndex).IsAlive And IsInRange(3, GetPlayerX(MyIndex), GetPlayerY(MyIndex), MapNpc(mapNpcNum).Pos.x, MapNpc(mapNpcNum).Pos.y) Then
                        If Player(MyIndex).Temp.Mount = 0 Then
                            ' The marker is placed from the NPC's tile and movement offset, not
                            ' from the centred sprite position, so size and style offsets do not
                            ' move it.
                            RenderTexture(Tex_Misc(23), ConvertMapX(MapNpc(mapNpcNum).Pos.x * 32) + MapNpc(mapNpcNum).XOffset + 1, ConvertMapY(MapNpc(mapNpcNum).Pos.y * 32) + MapNpc(mapNpcNum).YOffset - 4, 0, 0, 7 * 4, 7 * 4, 7 * 4, 7 * 4, ColorRGBA(255, 0, 0, 120), GameWindow)
                        End If
                    End If
                End If
            End If

            ' The body is drawn after the shadow and marker so it is layered over them. MapNpc
            ' Offset.Y lifts only this sprite, not the position stored in AutoTarget.
            DrawSprite3(2, mapNpcNum, npcImg, New Vector2(NPCWidth, NPCHeight - MapNpc(mapNpcNum).Offset.Y), npcTL, spriteState, False, 0)

            If MapNpc(mapNpcNum).Trapped.Duration > GetTickCount Then
                'trap sprite offset
                If MapNpc(mapNpcNum).Trapped.Sprite > 0 And MapNpc(mapNpcNum).Trapped.Sprite <= GraphicFiles(MyTexture.Projectil).Max Then
                    ' While the trap lasts, its second 32-pixel column is drawn 16 right and 28
                    ' down from the NPC's drawing position.
                    RenderTexture(Tex_Projectil(MapNpc(mapNpcNum).Trapped.Sprite), ConvertMapX(NPCWidth) + 16, ConvertMapY(NPCHeight) + 28, 32, 0, 32, 32, 32, 32, dfColor, GameWindow)
                End If
            End If

        Catch ex As NullReferenceException

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' dX and dY are world pixels. Frame picks a column inside one texture, or with multiSprite a
    ''' separate texture counted from Sprite.
    ''' </summary>
    Public Sub DrawResource(ByVal resType As Byte, ByVal ResourceIndex As Integer, ByVal Sprite As Integer, ByVal dX As Long, ByVal dY As Long, ByVal resSize As Vector2, ByVal Frame As Byte, Optional ByVal multiSprite As Boolean = False, Optional ByVal resState As Byte = 0)
        Dim newx As Integer, newy As Integer
        Try
            If NotValid(Sprite, GraphicFiles(MyTexture.resource).Max) Then Exit Sub
            newx = ConvertMapX(dX)
            newy = ConvertMapY(dY)

            Dim width As Integer = resSize.x
            Dim height As Integer = resSize.y
            Dim finalColor As SFML.Graphics.Color = dfColor

            ' Negative sizes exit before any drawing. Zero passes this check.
            If width < 0 Or height < 0 Then Exit Sub

            With MapResource(ResourceIndex)
                If multiSprite Then
                    ' With multiSprite, Sprite 10 and Frame 3 use texture 12 at column 0. Sprite
                    ' is checked again because this shift can pass the texture count.
                    If Frame > 0 Then Sprite = (Sprite + (Frame - 1))
                    Frame = 0
                End If
                If NotValid(Sprite, GraphicFiles(MyTexture.resource).Max) Then Exit Sub
                If resType = ResourceTypeEnum.tree Then
                    ' A tree in the player's column and one to three tiles below the player, in
                    ' state 0, is drawn at alpha 115, so the player standing behind it stays
                    ' visible.
                    If .X = GetPlayerX(MyIndex) And .Y > GetPlayerY(MyIndex) Then
                        If resState = 0 Then
                            If (.Y - GetPlayerY(MyIndex)) <= 3 Then
                                finalColor = ColorRGBA(255, 255, 255, 115)
                            End If
                        End If
                    End If
                End If

                ' While HitWood is 1 or 2 the resource is drawn 64 right and 128 down, with
                ' HitWood passed as a signed value: positive when FallDir is 2 and negative
                ' otherwise.
                If .HitWood > 0 AndAlso .HitWood < 3 Then
                    ' Frame 0 or 1 samples column 0, and higher frames sample width*(Frame-1), so
                    ' a 64-wide Frame 3 starts at x 128.
                    RenderTexture(Tex_Resources(Sprite), newx + 64, newy + 128, If(Frame > 1, width * (Frame - 1), 0), 0, width, height, width, height, finalColor, GameWindow, If(.FallDir = 2, .HitWood, .HitWood * -1), True)
                Else
                    RenderTexture(Tex_Resources(Sprite), newx, newy, If(Frame > 1, width * (Frame - 1), 0), 0, width, height, width, height, finalColor, GameWindow)
                End If
            End With

        Catch ex As Exception
            ' Errors are passed to GetExceptionInfo and the resource is not drawn for this call.
            GetExceptionInfo(ex, False, False)
        End Try

    End Sub


End Module
