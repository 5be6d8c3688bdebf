' Client game-loop helpers for chat bubbles, hotbar hit-testing, a single-instance dialogue,
' projectile launching, tile passability, range checks and auto-aiming. AddChatBubble keeps one
' bubble per target by reusing a matching slot of the fixed chatBubble array, and otherwise takes
' the next slot of the rotating chatBubbleIndex. CheckProjectilLaunch allows a shot only after
' weapon cooldown, MP and arrow checks pass; it then calls Send_ProjectilAttack and stamps the
' attack and spell-cooldown timers. ShootIA picks a firing direction by scanning straight lines
' from the local player, first at players when the map's Moral flag allows it and then at NPCs,
' and relies on BlockFree to stop each line at blocking tiles. Both shooting routines read and
' write shared globals such as Selected, PlayerClasses.Hunter and MyTarget, and report failures
' through GetExceptionInfo.
Option Explicit On
Option Infer Off

Imports ORPGCore
Imports ORPGCore.Modules
Imports ORPGCore.Modules.Account
Imports ORPGCore.Modules.Admin
Imports ORPGCore.Modules.Commands
Imports ORPGCore.Modules.Game
Imports ORPGCore.Modules.Networking
Imports ORPGCore.Modules.Time

Partial Module modGameLogic
    '////////////////////
    '//Game Loop Logic//
    '////////////////////

    '////////////////////////////////////////////////////////////////
    '//    XOR File Encrypto
    '////////////////////////////////////////////////////////////////
    Public Function XOREncDecs(ByVal textToEncrypt As String, ByVal key As Integer) As String
        ' Each character code is XORed with key and the result appended, so the output is as long
        ' as the input and applying the same key a second time restores the text, since XOR undoes
        ' itself. sb only serves indexed reads of a copy of the input, and ans is sized up front
        ' to that same length.
        Dim sb As New Text.StringBuilder(textToEncrypt)
        Dim ans As New Text.StringBuilder(textToEncrypt.Length)
        Dim i As Integer

        For i = 0 To textToEncrypt.Length - 1

            Dim c As Char
            c = sb.Chars(i)

            ' Asc gives the character code and Chr turns the XORed code back into a character;
            ' with key 1, 'A' (65) becomes '@' (64), and '@' with key 1 gives 'A' back.
            c = Chr(Asc(c) Xor key)

            ans.Append(c)
        Next
        XOREncDecs = ans.ToString
    End Function

    ''' <summary>
    ''' Fills one slot of chatBubble (indices 1 to MAX_BYTE) and marks it active with a fresh timer;
    ''' duration, defaulting to 5, is stored beside that timer stamp. A bubble for the same target
    ''' type and target replaces the existing one instead of taking a new slot, so each target holds
    ''' at most one bubble placed by this routine.
    ''' </summary>
    Public Sub AddChatBubble(ByVal target As UShort, ByVal type As Byte, ByVal msg As String, ByVal Colour As SFML.Graphics.Color, ByVal pos As Vector2, Optional duration As Integer = 5)
        Dim i As Long
        Dim InUse As Long

        ' The rotating slot index advances first and wraps back to 1 when NotValid rejects it
        ' against MAX_BYTE, so new bubbles cycle through the array and overwrite the oldest slot.
        chatBubbleIndex += 1
        If NotValid(chatBubbleIndex, MAX_BYTE) Then chatBubbleIndex = 1

        InUse = chatBubbleIndex

        ' The scan matches on TargetType and Target only, not on Active, so a slot left over from
        ' an expired bubble of the same target is also reused. The first match in index order
        ' wins.
        For i = 1 To MAX_BYTE
            If chatBubble(i).TargetType = type Then
                If chatBubble(i).Target = target Then
                    ' Reusing a matched slot undoes the advance made above, so the rotation does
                    ' not skip a slot. Example: index 3 advances to 4, a match sits in slot 7, the
                    ' index drops back to 3 and slot 7 is rewritten. When the advance had wrapped
                    ' to 1 it stays at 1.
                    If chatBubbleIndex > 1 Then chatBubbleIndex -= 1
                    InUse = i
                    Exit For
                End If
            End If
        Next

        With chatBubble(InUse)
            .TargetType = type
            .Target = target
            ' tName is refreshed only for player targets; other target types keep whatever name
            ' the slot held before.
            If .TargetType = TARGET_TYPE_PLAYER Then .tName = Player(.Target).GetName()
            .Msg = msg
            .duration = duration
            .Colour = Colour
            ' Timer records when the bubble was placed, so replacing an existing bubble restarts
            ' its time.
            .Timer = GetTickCount()
            .Active = True
            .pos = pos
        End With
    End Sub

    ''' <summary>
    ''' Hit-tests the point GlobalX, GlobalY against the 16 hotbar cells and returns a zero-based
    ''' slot index that includes the current hotbar page, or -1 when no cell is hit or an exception
    ''' occurs.
    ''' </summary>
    Public Function IsHotbarSlot(x As Single, y As Single) As SByte
        Dim ox As Long
        Dim oy As Long
        Dim X2 As Single
        Dim Y2 As Single
        Dim i As Long

        Try
            IsHotbarSlot = 0

            ' Cell positions are offsets from the hotbar's UI origin, scaled by ScreenZoom so the
            ' hit boxes follow the zoomed layout.
            ox = GetUIPos(UIEnum.HOTBAR, False).x
            oy = GetUIPos(UIEnum.HOTBAR, False).y

            ' Cells sit on a 34-unit pitch in two 4-by-2 blocks: slots 1-4 and 5-8 are the left
            ' block's top and bottom rows at x offsets 4 to 106, slots 9-12 and 13-16 the right
            ' block's rows at x offsets 213 to 315, with rows at y 19 and 54. Example for i = 6 at
            ' zoom 1: 5*34 - 132 = 38 across and 54 down, directly below slot 2 at 4 + 34 = 38.
            For i = 1 To 16
                Select Case i
                    Case 1 To 4
                        X2 = ox + ((i - 1) * (34 * ScreenZoom)) + (4 * ScreenZoom)
                        Y2 = oy + (19 * ScreenZoom)
                    Case 5 To 8
                        X2 = ox + ((i - 1) * (34 * ScreenZoom)) - (132 * ScreenZoom)
                        Y2 = oy + (54 * ScreenZoom)
                    Case 9 To 12
                        X2 = ox + ((i - 1) * (34 * ScreenZoom)) - (59 * ScreenZoom)
                        Y2 = oy + (19 * ScreenZoom)
                    Case 13 To 16
                        X2 = ox + ((i - 1) * (34 * ScreenZoom)) - (195 * ScreenZoom)
                        Y2 = oy + (54 * ScreenZoom)
                End Select

                ' Each cell's hit box is 32 by 32 scaled units, leaving a 2-unit gap between
                ' neighbours that counts as no hit.
                If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(CInt(X2), CInt(Y2)), New Vector2(CInt(32 * ScreenZoom), CInt(32 * ScreenZoom)), False) Then
                    Dim x2get As Integer

                    ' The condition reduces to selected greater than 0, so the page offset is
                    ' selected times 16. Example: selected = 1 and the sixth cell hit returns 16 +
                    ' 6 - 1 = 21; on page 0 the same cell returns 5.
                    If ((CPlayer.hotbar.selected + 1) > 1) Then
                        x2get = (((CPlayer.hotbar.selected + 1) - 1) * 16)
                    Else
                        x2get = 0
                    End If

                    Return x2get + i - 1
                End If
            Next
        Catch ex As Exception
            ' Exceptions are logged and fall through to the -1 result below.
            GetExceptionInfo(ex, "", False)
        End Try

        IsHotbarSlot = -1
    End Function

    ''' <summary>
    ''' Opens the custom dialogue only when none is pending: while dialogueIndex is above 0 the call
    ''' returns without touching it, so a later dialogue is accepted only after dialogueIndex has
    ''' been set back to 0 or below.
    ''' </summary>
    Public Sub Dialogue(ByVal diTitle As String, ByVal diText As String, ByVal diIndex As Long, Optional ByVal isYesNo As Boolean = False)
        If dialogueIndex > 0 Then
            Exit Sub
        End If
        ' dialogueIndex is stored before the caption and GUIAction, so a second call made while
        ' this one is shown is rejected by the check above.
        dialogueIndex = diIndex

        Dialogue_TextCaption = diText
        GUIAction(UIEnum.CUSTOMDIALOGUE, False, False)
    End Sub

    ''' <summary>
    ''' Validates and sends a projectile attack for hotbar spell Slot, using the arrow stack chosen
    ''' by Selected. Every early Exit Sub leaves ProjectilLaunch as it was, while reaching the end
    ''' of the Try clears it whether or not a shot was sent.
    ''' </summary>
    Public Sub CheckProjectilLaunch(ByVal ArrowType As Byte, Slot As Byte)
        Try
            ' Selected indexes PlayerClasses.Hunter.Arrow further down, so only values up to 2
            ' continue.
            If Selected > 2 Then Exit Sub
            Dim targetDirs As Byte
            Dim wpnNum As Integer
            Dim speed As Long
            Dim gTimer As Long = GetTickCount()

            wpnNum = Player(MyIndex).GetEquipmentId(Equipment.Weapon)

            ' A weapon with Tool 2 needs a projectile item number to fire; other tool types pass
            ' this check.
            If Item(wpnNum).Tool = 2 Then
                If Item(wpnNum).ProjecTil = 0 Then Exit Sub
            End If

            ' While a buffered spell is being cast, only spells flagged ClassBasic may launch.
            If (SpellBuffer > 0 And SpellCasting = True) Then
                If (Spell(PlayerSpells(Slot).Spell).ClassBasic = False) Then Exit Sub
            End If

            If wpnNum > 0 Then
                ' speed is the tick at which the weapon is ready again: its Speed added to the
                ' last attack stamp. Example: Speed 800 and a last attack at tick 10000 allow the
                ' shot once GetTickCount exceeds 10800; earlier calls skip the launch without a
                ' message.
                speed = Item(wpnNum).Speed + Player(MyIndex).timer.attacking
            Else
                ' With no weapon equipped, log text 40 is shown in red and the launch is aborted.
                CheckLogMsg(GetText(40, Nothing), getColor.Red)
                Exit Sub
            End If

            If speed < gTimer Then
                ' The direction passed to Send_ProjectilAttack is read from
                ' PlayerClasses.Hunter.targetDir, not computed here.
                targetDirs = PlayerClasses.Hunter.targetDir

                ' Not enough MP for the slot's spell aborts with text 22.
                If GetPlayerVital(MyIndex, Vitals.MP) < GetSpellMPCost(MyIndex, PlayerSpells(Slot).Spell) Then
                    CheckLogMsg(GetText(22, Nothing), getColor.SkyBlue)
                    Exit Sub
                End If

                ' Arrow count is enforced only when CheckGrass is False and the server is not in
                ' demo mode; otherwise the shot goes out regardless of the stack. The selected
                ' stack must hold at least the spell's Int(6) value.
                If CheckGrass() = False Then
                    If ServerOption.Demo = False Then
                        If PlayerClasses.Hunter.Arrow(Selected).Value < Spell(PlayerSpells(Slot).Spell).Int(6) Then
                            CheckLogMsg(GetText(21, Nothing), getColor.Red)
                            Exit Sub
                        End If
                    End If
                End If

                Send_ProjectilAttack(targetDirs, Slot)
                PlaySound("arrow01.wav")

                ' Tool 6 sets the Attacking value to 14, any other tool to 5.
                Select Case Item(Player(MyIndex).GetEquipmentId(Equipment.Weapon)).Tool
                    Case 6
                        Player(MyIndex).Attacking = 14
                    Case Else
                        Player(MyIndex).Attacking = 5
                End Select

                ' Stamping the attack timer restarts the weapon cooldown tested above.
                Player(MyIndex).timer.attacking = GetTickCount()
                ' The spell cooldown start is moved back by Ping ticks, so the shown cooldown
                ' begins earlier by the measured latency. Tool 4 weapons then swap the cooldown
                ' icon for icon 75.
                SpellCD(Slot).CDTimer = GetTickCount() - Ping
                SpellCD(Slot).Icon = Spell(PlayerSpells(Slot).Spell).Icon
                If Item(Player(MyIndex).GetEquipmentId(Equipment.Weapon)).Tool = 4 Then
                    SpellCD(Slot).Icon = 75
                End If
            End If
            ProjectilLaunch = False
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Reports whether tile Pos lets ShootIA's line scans continue. Coordinates outside 0..MaxX or
    ''' 0..MaxY are blocked, and both bounds are inclusive.
    ''' </summary>
    Public Function BlockFree(ByVal Pos As Vector2) As Boolean
        Try
            If Pos.x < 0 Or Pos.x > Map.MaxX Then Return False
            If Pos.y < 0 Or Pos.y > Map.MaxY Then Return False
            With Map.Tile(Pos.x, Pos.y)
                ' Types 1 and 2 always block, type 8 blocks only while Condition(Data1).Bool(0) is
                ' True, and type 7 blocks unless its resource is a Gather resource. Every other
                ' type is free.
                Select Case .Type
                    Case 1, 2, 8
                        If .Type = 8 Then
                            If Condition(.Data1).Bool(0) Then Return False
                        Else
                            Return False
                        End If
                    Case 7
                        If Not Resource(.Data1).ResourceType = ResourceType.Gather Then Return False
                End Select
            End With
        Catch ex As Exception
            ' After a logged exception the tile counts as free, because execution continues to
            ' Return True.
            GetExceptionInfo(ex, "", False)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Range 0 means unlimited and returns True before any maths. Otherwise the Euclidean distance
    ''' is stored in a Long, which rounds it to a whole number before the comparison.
    ''' </summary>
    Public Function IsInRange(ByVal Range As Long, ByVal x1 As Long, ByVal y1 As Long, ByVal x2 As Long, ByVal y2 As Long) As Boolean
        Dim x As Long

        If Range = 0 Then
            Return True
        End If

        IsInRange = False
        ' Example: (0,0) to (3,4) gives 5, in range for Range 5; (0,0) to (1,1) gives 1.414,
        ' rounded to 1, so it is in range for Range 1. Halfway values round to the even neighbour,
        ' as Visual Basic conversion to Long does.
        x = System.Math.Sqrt(((x1 - x2) ^ 2) + ((y1 - y2) ^ 2))

        If (x <= Range) Then
            IsInRange = True
        End If
    End Function

    ''' <summary>
    ''' Chooses a direction to shoot and returns 0 to 3 in the order Up, Down, Left, Right used by
    ''' the Case comments, or 4 when no direction is chosen. NpcIndex is passed ByRef and carries
    ''' the chosen player or map NPC index back to the caller, or 0. Players are considered before
    ''' NPCs, and within each group the current target comes before the nearest aligned one.
    ''' </summary>
    Public Function ShootIA(Optional ByVal customRange As Integer = 0, Optional ByRef NpcIndex As Integer = 0) As Byte
        Try
            Dim n As Byte
            Dim x As Integer
            Dim Y As Integer
            Dim i As Integer
            Dim b As Integer
            Dim tilePos As Integer
            Dim targetNum As Integer
            Dim weaponSlot As Integer
            Dim LowestMin As Integer
            Dim LowestTarget As Integer
            Dim LowestType As Byte
            Dim targetLloop As Boolean
            Dim attackFound As Boolean
            Dim TargetX As Long
            Dim UsingMap As Boolean
            Dim MapList As New List(Of Integer)

            ' 4 is the default result; each Exit Function reached before another value is assigned
            ' returns it.
            ShootIA = 4
            x = GetPlayerX(MyIndex)
            Y = GetPlayerY(MyIndex)

            weaponSlot = Player(MyIndex).GetEquipmentId(Equipment.Weapon)
            LowestMin = 0
            LowestTarget = 0

            ' Moral(Map.Moral).Bool(1) decides whether other players may be aimed at on this map.
            UsingMap = Moral(Map.Moral).Bool(1)

            ' TargetX is the scan length in tiles. With no weapon it stays 0 and the whole search
            ' is skipped, returning 4 and leaving NpcIndex as passed in.
            If weaponSlot > 0 Then
                If UsingMap Then TargetX = Projectil(3).Range

                ' On a projectile weapon, a non-empty selected arrow stack sets the range from its
                ' own projectile; otherwise customRange is used, and without one the call gives up
                ' with 4.
                If Item(weaponSlot).ProjecTil > 0 And PlayerClasses.Hunter.Arrow(Selected).Value > 0 Then
                    TargetX = Projectil(Item(PlayerClasses.Hunter.Arrow(Selected).Num).ProjecTil).Range
                Else
                    If customRange > 0 Then
                        TargetX = customRange
                    Else
                        NpcIndex = 0
                        ShootIA = 4
                        Exit Function '' Not our weapon type
                    End If
                End If
            End If

            If TargetX > 0 Then
                ' With a resource index set and CheckGrass True, the result is simply the
                ' direction the player faces.
                If Resource_Index > 0 Then
                    If CheckGrass() Then
                        NpcIndex = 0
                        ShootIA = GetPlayer(MyIndex).dir
                        Exit Function
                    End If
                End If

                ' The player search runs only on maps that allow it and only when the player is
                ' not standing on a SafeStep tile.
                If UsingMap And Not Map.Tile(GetPlayerX(MyIndex), GetPlayerY(MyIndex)).Type = Tile_Type.SafeStep Then
                    'Aim for player first
                    MapList = GetPlayerList()

                    ' targetType is 1 while players are searched and becomes 2 before the NPC
                    ' search.
                    PlayerClasses.Hunter.targetType = 1

                    ' Targeting oneself ends the search with 4.
                    If MyTargetType = TARGET_TYPE_PLAYER And MyTarget = MyIndex Then
                        NpcIndex = 0
                        ShootIA = 4
                        Exit Function
                    End If

                    ' First pass: walk the facing line from the player's own tile out to TargetX
                    ' tiles, TargetX + 1 tiles in all, letting CheckShoot in mode 3 test each tile
                    ' against MapList. On success Exit Function returns the current result, 4,
                    ' with NpcIndex as CheckShoot leaves it.
                    If GetPlayer(MyIndex).dir = DirectionType.Up Then
                        For tilePos = Y To Y - TargetX Step -1
                            If CheckShoot(GetPlayer(MyIndex).dir, 3, TargetX, tilePos, NpcIndex, False, MapList) Then
                                Exit Function '' We're shooting someone
                            End If
                        Next
                    ElseIf GetPlayer(MyIndex).dir = DirectionType.Down Then
                        For tilePos = Y To Y + TargetX Step 1
                            If CheckShoot(GetPlayer(MyIndex).dir, 3, TargetX, tilePos, NpcIndex, False, MapList) Then
                                Exit Function '' We're shooting someone
                            End If
                        Next
                    ElseIf GetPlayer(MyIndex).dir = DirectionType.Left Then
                        For tilePos = x To x - TargetX Step -1
                            If CheckShoot(GetPlayer(MyIndex).dir, 3, TargetX, tilePos, NpcIndex, False, MapList) Then
                                Exit Function '' We're shooting someone
                            End If
                        Next
                    ElseIf GetPlayer(MyIndex).dir = DirectionType.Right Then
                        For tilePos = x To x + TargetX Step 1
                            If CheckShoot(GetPlayer(MyIndex).dir, 3, TargetX, tilePos, NpcIndex, False, MapList) Then
                                Exit Function '' We're shooting someone
                            End If
                        Next
                    End If

                    ' Second pass: for a living current player target, try each of the four
                    ' directions in turn, but only along an axis it shares with the player: same
                    ' column for Up and Down, same row for Left and Right. CheckShoot mode 4
                    ' either confirms a tile, returning that direction, or sets attackFound to
                    ' give up on that direction.
                    If MyTarget > 0 AndAlso MyTargetType = TARGET_TYPE_PLAYER Then
                        i = MyTarget '' Set i for compatibility only

                        If IsPlaying(i) Then
                            If Player(i).IsAlive() Then
                                '' It's always some boolean pattern, but I can't be bothered to work it out <_<
                                For b = 0 To 3
                                    ' attackFound is reset for each direction, so an obstacle met
                                    ' in one direction does not abort the next.
                                    attackFound = False

                                    Select Case b
                                        Case 0
                                            If GetPlayerX(i) = x Then
                                                For tilePos = Y To Y - TargetX Step -1
                                                    If CheckShoot(DirectionType.Up, 4, TargetX, tilePos, NpcIndex, attackFound, Nothing) Then
                                                        Return DirectionType.Up '' Good, attack this dir
                                                    ElseIf attackFound Then
                                                        Exit For '' Obstacle found, move on to next check (No point continuing)
                                                    End If
                                                Next
                                            End If
                                        Case 1
                                            If GetPlayerX(i) = x Then
                                                For tilePos = Y To Y + TargetX Step 1
                                                    If CheckShoot(DirectionType.Down, 4, TargetX, tilePos, NpcIndex, attackFound, Nothing) Then
                                                        Return DirectionType.Down '' Good, attack this dir
                                                    ElseIf attackFound Then
                                                        Exit For '' Obstacle found, move on to next check
                                                    End If
                                                Next
                                            End If
                                        Case 2
                                            If GetPlayerY(i) = Y Then
                                                For tilePos = x To x - TargetX Step -1
                                                    If CheckShoot(DirectionType.Left, 4, TargetX, tilePos, NpcIndex, attackFound, Nothing) Then
                                                        Return DirectionType.Left '' Good, attack this dir
                                                    ElseIf attackFound Then
                                                        Exit For '' Obstacle found, move on to next check
                                                    End If
                                                Next
                                            End If
                                        Case 3
                                            If GetPlayerY(i) = Y Then
                                                For tilePos = x To x + TargetX Step 1
                                                    If CheckShoot(DirectionType.Right, 4, TargetX, tilePos, NpcIndex, attackFound, Nothing) Then
                                                        Return DirectionType.Right '' Good, attack this dir
                                                    ElseIf attackFound Then
                                                        Exit For '' Obstacle found, move on to next check
                                                    End If
                                                Next
                                            End If
                                    End Select

                                Next

                            End If
                        End If
                    End If

                    '' If this fails, go for next best target
                    For n = 0 To 3 '' Players and NPC's can be in any of these 4 directions
                        ' Third pass, nearest player: for direction n, every other living, visible
                        ' player aligned on that axis is reached by walking outward from the
                        ' player's tile until a blocked tile stops the walk. The distance at which
                        ' the walk meets the player is compared against LowestMin, where 0 means
                        ' nothing found yet.
                        If MapList.Count > 0 Then
                            For p As Integer = 1 To MapList.Count
                                i = MapList.Item(p - 1)

                                If i <> MyIndex Then
                                    If IsPlaying(i) Then
                                        If Player(i).IsAlive() Then
                                            If Not IsPlayerHidden(i) Then
                                                Select Case n
                                                    Case 0 '' Up

                                                        If GetPlayerX(i) = x Then
                                                            For tilePos = Y To Y - TargetX Step -1
                                                                ' BlockFree is checked before the match test, so a
                                                                ' player standing on a blocking tile is never
                                                                ' chosen, and anything beyond the first blocking
                                                                ' tile is out of reach.
                                                                If Not BlockFree(New Vector2(GetPlayerX(i), tilePos)) Then Exit For

                                                                If tilePos = GetPlayerY(i) Then
                                                                    If (Y - tilePos) < LowestMin OrElse LowestMin = 0 Then
                                                                        LowestMin = (Y - tilePos)
                                                                        LowestTarget = i
                                                                        LowestType = n
                                                                        ' A target 0 or 1 tile away cannot be beaten and is
                                                                        ' returned at once.
                                                                        If LowestMin <= 1 Then
                                                                            NpcIndex = i
                                                                            Return LowestType
                                                                        End If
                                                                    End If
                                                                End If
                                                            Next
                                                        End If
                                                    Case 1 '' Down

                                                        If GetPlayerX(i) = x Then
                                                            For tilePos = Y To Y + TargetX Step 1
                                                                If Not BlockFree(New Vector2(GetPlayerX(i), tilePos)) Then Exit For

                                                                If tilePos = GetPlayerY(i) Then
                                                                    If (tilePos - Y) < LowestMin OrElse LowestMin = 0 Then
                                                                        LowestMin = (tilePos - Y)
                                                                        LowestTarget = i
                                                                        LowestType = n
                                                                        If LowestMin <= 1 Then
                                                                            NpcIndex = i
                                                                            Return LowestType
                                                                        End If
                                                                    End If
                                                                End If
                                                            Next
                                                        End If
                                                    Case 2 '' Left

                                                        If GetPlayerY(i) = Y Then
                                                            For tilePos = x To x - TargetX Step -1
                                                                If Not BlockFree(New Vector2(tilePos, GetPlayerY(i))) Then Exit For

                                                                If tilePos = GetPlayerX(i) Then
                                                                    If (x - tilePos) < LowestMin OrElse LowestMin = 0 Then
                                                                        LowestMin = (x - tilePos)
                                                                        LowestTarget = i
                                                                        LowestType = n
                                                                        If LowestMin <= 1 Then
                                                                            NpcIndex = i
                                                                            Return LowestType
                                                                        End If
                                                                    End If
                                                                End If
                                                            Next
                                                        End If
                                                    Case 3 '' Right

                                                        If GetPlayerY(i) = Y Then
                                                            For tilePos = x To x + TargetX Step 1
                                                                If Not BlockFree(New Vector2(tilePos, GetPlayerY(i))) Then Exit For

                                                                If tilePos = GetPlayerX(i) Then
                                                                    If (tilePos - x) < LowestMin OrElse LowestMin = 0 Then
                                                                        LowestMin = (tilePos - x)
                                                                        LowestTarget = i
                                                                        LowestType = n
                                                                        If LowestMin <= 1 Then
                                                                            NpcIndex = i
                                                                            Return LowestType
                                                                        End If
                                                                    End If
                                                                End If
                                                            Next
                                                        End If
                                                End Select
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        End If

                        ' The best candidate is returned at the end of each direction, so
                        ' direction order outranks distance: a player 5 tiles Up wins over one 2
                        ' tiles Left because the Up pass finishes first. Since any candidate
                        ' returns here, LowestMin is still 0 when the NPC search starts.
                        If LowestMin > 0 AndAlso LowestTarget > 0 Then
                            NpcIndex = LowestTarget
                            ShootIA = LowestType
                            Exit Function
                        End If
                    Next
                End If

                If MyTarget > 0 And MyTargetType = TARGET_TYPE_NPC Then
                    targetLloop = True
                End If

                ' From here only map NPCs are searched, with the same three passes: facing line,
                ' current target, then nearest.
                PlayerClasses.Hunter.targetType = 2

                targetNum = NpcIndex

                ' Facing line with CheckShoot mode 1: on success the function returns 4, and when
                ' CheckShoot also set attackFound the NPC index is cleared.
                If GetPlayer(MyIndex).dir = DirectionType.Up Then
                    For tilePos = Y To Y - TargetX Step -1
                        If CheckShoot(GetPlayer(MyIndex).dir, 1, TargetX, tilePos, NpcIndex, attackFound, Nothing) Then
                            If attackFound Then
                                NpcIndex = 0
                            End If
                            Exit Function
                        End If
                    Next
                ElseIf GetPlayer(MyIndex).dir = DirectionType.Down Then
                    For tilePos = Y To Y + TargetX Step 1
                        If CheckShoot(GetPlayer(MyIndex).dir, 1, TargetX, tilePos, NpcIndex, attackFound, Nothing) Then
                            If attackFound Then
                                NpcIndex = 0
                            End If
                            Exit Function
                        End If
                    Next
                ElseIf GetPlayer(MyIndex).dir = DirectionType.Left Then
                    For tilePos = x To x - TargetX Step -1
                        If CheckShoot(GetPlayer(MyIndex).dir, 1, TargetX, tilePos, NpcIndex, attackFound, Nothing) Then
                            If attackFound Then
                                NpcIndex = 0
                            End If
                            Exit Function
                        End If
                    Next
                ElseIf GetPlayer(MyIndex).dir = DirectionType.Right Then
                    For tilePos = x To x + TargetX Step 1
                        If CheckShoot(GetPlayer(MyIndex).dir, 1, TargetX, tilePos, NpcIndex, attackFound, Nothing) Then
                            If attackFound Then
                                NpcIndex = 0
                            End If
                            Exit Function
                        End If
                    Next
                End If

                ' Current NPC target pass, only for visible NPCs whose Behaviour is 0, 1 or 5;
                ' other behaviours are not aimed at here or in the nearest pass below. CheckShoot
                ' mode 2 tests each aligned direction.
                If MyTargetType = TARGET_TYPE_NPC And MyTarget > 0 Then
                    '' Set i for compatibility only
                    i = MyTarget
                    If MapNpc(i).Num > 0 And IsNpcVisible(MapNpc(i).Num) Then
                        Select Case Npc(MapNpc(i).Num).Behaviour
                            Case 0, 1, 5
                                '' It's always some boolean pattern, but I can't be bothered to work it out <_<
                                For b = 0 To 3
                                    attackFound = False

                                    Select Case b
                                        Case 0
                                            If MapNpc(i).Pos.x = x Then
                                                For tilePos = Y To Y - TargetX Step -1
                                                    If CheckShoot(DirectionType.Up, 2, TargetX, tilePos, NpcIndex, attackFound, Nothing) Then
                                                        Return DirectionType.Up '' Good, attack this dir
                                                    ElseIf attackFound Then
                                                        Exit For '' Obstacle found, move on to next check (No point continuing)
                                                    End If
                                                Next
                                            End If
                                        Case 1
                                            If MapNpc(i).Pos.x = x Then
                                                For tilePos = Y To Y + TargetX Step 1
                                                    If CheckShoot(DirectionType.Down, 2, TargetX, tilePos, NpcIndex, attackFound, Nothing) Then
                                                        Return DirectionType.Down '' Good, attack this dir
                                                    ElseIf attackFound Then
                                                        Exit For '' Obstacle found, move on to next check
                                                    End If
                                                Next
                                            End If
                                        Case 2
                                            If MapNpc(i).Pos.y = Y Then
                                                For tilePos = x To x - TargetX Step -1
                                                    If CheckShoot(DirectionType.Left, 2, TargetX, tilePos, NpcIndex, attackFound, Nothing) Then
                                                        Return DirectionType.Left '' Good, attack this dir
                                                    ElseIf attackFound Then
                                                        Exit For '' Obstacle found, move on to next check
                                                    End If
                                                Next
                                            End If
                                        Case 3
                                            If MapNpc(i).Pos.y = Y Then
                                                For tilePos = x To x + TargetX Step 1
                                                    If CheckShoot(DirectionType.Right, 2, TargetX, tilePos, NpcIndex, attackFound, Nothing) Then
                                                        Return DirectionType.Right '' Good, attack this dir
                                                    ElseIf attackFound Then
                                                        Exit For '' Obstacle found, move on to next check
                                                    End If
                                                Next
                                            End If
                                    End Select

                                Next
                        End Select
                    End If
                End If

                '' If this fails, go for next best target
                For n = 0 To 3 '' Players and NPC's can be in any of these 4 directions
                    ' Nearest-NPC pass over slots 1 to MapNpc_HighIndex, using the same walk and
                    ' early return as the player pass; an NPC on a blocking tile or behind one is
                    ' skipped. The strict comparison keeps the lower slot on equal distance.
                    ' Example: NPCs 3 and 4 tiles Down in the player's column give Down with the
                    ' nearer one.
                    For i = 1 To MapNpc_HighIndex
                        If MapNpc(i).Num > 0 And IsNpcVisible(MapNpc(i).Num) Then
                            Select Case Npc(MapNpc(i).Num).Behaviour
                                Case 0, 1, 5
                                    Select Case n
                                        Case 0 '' Up

                                            If MapNpc(i).Pos.x = x Then
                                                For tilePos = Y To Y - TargetX Step -1
                                                    If Not BlockFree(New Vector2(MapNpc(i).Pos.x, tilePos)) Then Exit For
                                                    If tilePos = MapNpc(i).Pos.y Then
                                                        If (Y - tilePos) < LowestMin OrElse LowestMin = 0 Then
                                                            LowestMin = (Y - tilePos)
                                                            LowestTarget = i
                                                            LowestType = n
                                                            If LowestMin <= 1 Then
                                                                NpcIndex = i
                                                                Return LowestType
                                                            End If
                                                        End If
                                                    End If
                                                Next
                                            End If

                                        Case 1 '' Down

                                            If MapNpc(i).Pos.x = x Then
                                                For tilePos = Y To Y + TargetX Step 1
                                                    If Not BlockFree(New Vector2(MapNpc(i).Pos.x, tilePos)) Then Exit For
                                                    If tilePos = MapNpc(i).Pos.y Then
                                                        If (tilePos - Y) < LowestMin OrElse LowestMin = 0 Then
                                                            LowestMin = (tilePos - Y)
                                                            LowestTarget = i
                                                            LowestType = n
                                                            If LowestMin <= 1 Then
                                                                NpcIndex = i
                                                                Return LowestType
                                                            End If
                                                        End If
                                                    End If
                                                Next
                                            End If

                                        Case 2 '' Left

                                            If MapNpc(i).Pos.y = Y Then
                                                For tilePos = x To x - TargetX Step -1
                                                    If Not BlockFree(New Vector2(tilePos, MapNpc(i).Pos.y)) Then Exit For
                                                    If tilePos = MapNpc(i).Pos.x Then
                                                        If (x - tilePos) < LowestMin OrElse LowestMin = 0 Then
                                                            LowestMin = (x - tilePos)
                                                            LowestTarget = i
                                                            LowestType = n
                                                            If LowestMin <= 1 Then
                                                                NpcIndex = i
                                                                Return LowestType
                                                            End If
                                                        End If
                                                    End If
                                                Next
                                            End If

                                        Case 3 '' Right

                                            If MapNpc(i).Pos.y = Y Then
                                                For tilePos = x To x + TargetX Step 1
                                                    If Not BlockFree(New Vector2(tilePos, MapNpc(i).Pos.y)) Then Exit For
                                                    If tilePos = MapNpc(i).Pos.x Then
                                                        If (tilePos - x) < LowestMin OrElse LowestMin = 0 Then
                                                            LowestMin = (tilePos - x)
                                                            LowestTarget = i
                                                            LowestType = n
                                                            If LowestMin <= 1 Then
                                                                NpcIndex = i
                                                                Return LowestType
                                                            End If
                                                        End If
                                                    End If
                                                Next
                                            End If

                                    End Select
                            End Select
                        End If
                    Next

                    ' As in the player pass, the first direction holding any reachable NPC decides
                    ' the result.
                    If LowestMin > 0 AndAlso LowestTarget > 0 Then
                        NpcIndex = LowestTarget
                        ShootIA = LowestType
                        Exit Function
                    End If
                Next

                ' Nothing was found: NpcIndex is cleared and the function returns 4.
                NpcIndex = 0
            End If
        Catch ex As NullReferenceException
        Catch ex As Exception
            ' A NullReferenceException ends the search without logging, and other exceptions are
            ' logged; both return the value the result holds at that moment, which is 4, and
            ' NpcIndex may already have been changed by a CheckShoot call.
            GetExceptionInfo(ex, "", False)
        End Try
    End Function

    ''' <summary>
    ''' Maps colour numbers 0 to 15 to names in the classic 16-colour text-mode palette order, 16 to
    ''' Transparent, and any other value to the text Null.
    ''' </summary>
    Public Function GetColorString(ByVal color As Long) As String
        Select Case color
            Case 0
                GetColorString = "Black"
            Case 1
                GetColorString = "Blue"
            Case 2
                GetColorString = "Green"
            Case 3
                GetColorString = "Cyan"
            Case 4
                GetColorString = "Red"
            Case 5
                GetColorString = "Magenta"
            Case 6
                GetColorString = "Brown"
            Case 7
                GetColorString = "Grey"
            Case 8
                GetColorString = "Dark Grey"
            Case 9
                GetColorString = "Bright Blue"
            Case 10
                GetColorString = "Bright Green"
            Case 11
                GetColorString = "Bright Cyan"
            Case 12
                GetColorString = "Bright Red"
            Case 13
                GetColorString = "Pink"
            Case 14
                GetColorString = "Yellow"
            Case 15
                GetColorString = "White"
            Case 16
                GetColorString = "Transparent"
            Case Else
                GetColorString = "Null"
        End Select
        GetColorString = GetColorString
    End Function

End Module
