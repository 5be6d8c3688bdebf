' Drives the local player's walking tile by tile, smooths player and NPC steps each frame, and
' supplies small client helpers for logging, bounds checks, floating text and bit flags. Each
' tick, CheckMovement asks IsTryingToMove and CanMove. CanMove turns the player, refuses blocked
' tiles and sends edge-of-map moves; when it allows a step, CheckMovement sends the move, shifts
' the tile coordinate at once and sets a 32-pixel offset. ProcessMovement then reduces that offset
' frame by frame using elapsedTime until it reaches zero and clears Moving, which lets CanMove
' permit the next step. Caught exceptions go to GetExceptionInfo, which appends them to an error
' log.
Imports ASFW
Imports ASFW.Shared
Imports SFML.Graphics
Imports System.Text

Partial Module modGameLogic

    ''' <summary>
    ''' Starts at most one tile step per call. The coordinate jumps to the target tile immediately,
    ''' and the pixel offset is set to a full tile (32) pointing back toward the old tile. The
    ''' sprite is therefore drawn where it was and slides forward as ProcessMovement shrinks the
    ''' offset to zero. Direction 0 decreases Y, 1 increases Y, 2 decreases X and 3 increases X.
    ''' </summary>
    Public Sub CheckMovement()

        Try

            ' A running stun timer or a nonzero drill depth freezes all movement handling,
            ' including the stop branch further down.
            If Timer(tmr.Stun) > 0 Or drillDepth > 0 Then Exit Sub

            If IsTryingToMove() Then
                If CanMove() Then
                    If Player(MyIndex).MagicShield.status = True Then Exit Sub

                    If Not CPlayer.CanWalk() Then Exit Sub

                    ' Moving is set before the move is sent; CanMove refuses while it is True, so
                    ' a second step cannot start until ProcessMovement finishes this one.
                    ' walkDelta stamps the start so ProcessMovement can store how long the tile
                    ' took in TilePerSpeed.
                    Player(MyIndex).Moving = True
                    Player(MyIndex).graphics.offset.x = 0
                    Player(MyIndex).graphics.offset.y = 0
                    Player(MyIndex).Alpha = 0
                    walkDelta = GetTickCount()

                    Select Case GetPlayer(MyIndex).dir
                        Case 0

                            ' The move is reported to the server before the local coordinates
                            ' change; if it cannot be sent, the step is abandoned here with the
                            ' position untouched.
                            If Not TrySendPlayerMove(False) Then
                                Exit Sub
                            End If

                            Player(MyIndex).graphics.offset.y = 32
                            ' ProcessBlockMove receives the tile being left, because the
                            ' coordinate only changes on the next line.
                            ProcessBlockMove(MyIndex, New Vector2(GetPlayerX(MyIndex), GetPlayerY(MyIndex)), GetPlayer(MyIndex).dir)
                            SetPlayerY(MyIndex, GetPlayerY(MyIndex) - 1)

                        Case 1

                            If Not TrySendPlayerMove(False) Then
                                Exit Sub
                            End If

                            Player(MyIndex).graphics.offset.y = -32
                            ProcessBlockMove(MyIndex, New Vector2(GetPlayerX(MyIndex), GetPlayerY(MyIndex)), GetPlayer(MyIndex).dir)
                            SetPlayerY(MyIndex, GetPlayerY(MyIndex) + 1)
                        Case 2

                            If Not TrySendPlayerMove(False) Then
                                Exit Sub
                            End If

                            Player(MyIndex).graphics.offset.x = 32
                            ProcessBlockMove(MyIndex, New Vector2(GetPlayerX(MyIndex), GetPlayerY(MyIndex)), GetPlayer(MyIndex).dir)
                            SetPlayerX(MyIndex, GetPlayerX(MyIndex) - 1)
                        Case 3

                            If Not TrySendPlayerMove(False) Then
                                Exit Sub
                            End If

                            Player(MyIndex).graphics.offset.x = -32
                            ProcessBlockMove(MyIndex, New Vector2(GetPlayerX(MyIndex), GetPlayerY(MyIndex)), GetPlayer(MyIndex).dir)
                            SetPlayerX(MyIndex, GetPlayerX(MyIndex) + 1)
                    End Select
                    '////////////////////////////////////////////////////////////////////////////////////////////////////
                    '// Trap projectile proximity
                    If MapNpc_HighIndex > 0 Then

                        ' Runs after the coordinate update, so trap tiles are compared against the
                        ' tile just entered. For each map NPC whose Npc entry has a nonzero
                        ' Int(15), up to 40 tile slots are scanned. An occupied slot whose
                        ' projectile has Int(1) = 15 and sits on the player's tile sets
                        ' PlayerWalkDelay to Damage * 100; damage 3 gives 300, which
                        ' ProcessMovement turns into 0.3 pixel less progress per frame. Exit For
                        ' leaves only the slot loop, so a later NPC can overwrite the delay.
                        For I As Integer = 1 To MapNpc_HighIndex

                            If Npc(MapNpc(I).Num).Int(15) = 0 Then Continue For

                            For t As Integer = 1 To 40

                                With MapNpc(I).Tile(t)

                                    If .Type = 0 Then Continue For
                                    If Projectil(.Type).Int(1) <> 15 Then Continue For

                                    If .Pos.x = GetPlayerX(MyIndex) And .Pos.y = GetPlayerY(MyIndex) Then
                                        PlayerWalkDelay = (Projectil(.Type).Damage * 100)
                                        Exit For
                                    End If

                                End With

                            Next
                        Next
                    End If
                    '\\ Trap projectile proximity
                    '////////////////////////////////////////////////////////////////////////////////////////////////////

                    ' We should move Player and some action get Blocked !!!! because emo kid made his script not working correctly we using protouction there ...
                    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////
                    If Player(MyIndex).graphics.offset.x = 0 And Player(MyIndex).graphics.offset.y = 0 Then

                        ' Both offsets are still zero only when none of the four direction cases
                        ' ran. In that case a Bound tile under the player sets GettingMap, which
                        ' makes IsTryingToMove return False while it stays set.
                        If Map.Tile(GetPlayerX(MyIndex), GetPlayerY(MyIndex)).Type = TileType.Bound Then
                            GettingMap = True
                            MapLoadStatus = "TruePlayerTile"
                        End If

                    End If
                    '\\ We should move Player and some action get Blocked !!!! because emo kid made his script not working correctly we using protouction there ...
                    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////
                Else

                    ' Stop us from moving
                    Player(MyIndex).DrillMod = Nothing
                    ' Reached whenever a move key is held but CanMove refuses, including when
                    ' CanMove found drill mode active. Holding a direction therefore resets the
                    ' drill state and marks its direction as -1.
                    Player(MyIndex).DrillMod.DirStar = -1
                End If

            End If

        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try

    End Sub

    ''' <summary>
    ''' True only when a direction flag is set and neither a map load (GettingMap) nor the drill
    ''' toggle is in progress; those two checks take priority over the keys.
    ''' </summary>
    Public Function IsTryingToMove() As Boolean
        IsTryingToMove = False

        If GettingMap Then Exit Function

        If getDrillOn Then Exit Function

        If DirUp Or DirDown Or DirLeft Or DirRight Then
            IsTryingToMove = True
        End If

        IsTryingToMove = IsTryingToMove
    End Function

    ''' <summary>
    ''' Converts a screen pixel Y to a map tile row by integer division by 32, after adding the
    ''' camera top and one tile. Example: Y = 70, Camera.Top = 10 and TileView.top = 5 give (70 + 32
    ''' + 10) \ 32 = 3, so row 8.
    ''' </summary>
    Public Function PixelToPosY(Y As Long) As Long
        Return TileView.top + (Y + 32 + Camera.Top) \ 32
    End Function

    Public Function CanInteract() As Boolean

        Try
            ' Clone mode, or any of the listed GUI windows being visible, blocks interaction.
            ' CanMove calls this, so the same windows also stop walking. If reading the windows
            ' throws, the error is logged and False is returned.
            If ServerOption.Clone Then Return False

            If GUIWindow(82).Visible Or GUIWindow(54).Visible Or GUIWindow(14).Visible Or GUIWindow(63).Visible Or GUIWindow(59).Visible Or GUIWindow(83).Visible Then Return False

            Return True

        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Returns True unless walking UIList or the window table throws; in that case the exception is
    ''' logged and False is returned. The visibility tests do not change the result.
    ''' </summary>
    Public Function CanMoveOrAttack() As Boolean
        'Window OPEN Check
        Try
            If Not IsNothing(UIList) Then
                If UIList.Count > 0 Then
                    For I As Long = 0 To GUIWindowIndex
                        If GUIWindow(UIList(I)).Visible Then
                        End If
                    Next
                End If
            End If

            If GUIWindow(82).Visible Then
            End If

            Return True
        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Runs a chain of guards in a fixed order, each returning False: invalid tile, warp in
    ''' progress, busy, another player's vendor store, blocked interaction, a step still animating,
    ''' the 125 ms walk cooldown, spell casting, magic shield, stun or stop, drill mode, tiredness
    ''' and the demo stage restriction. Only after these are the direction keys read. Each pressed
    ''' key turns the player first, so a refused step can still change facing.
    ''' </summary>
    Public Function CanMove() As Boolean

        Try

            Dim dirByte As Byte
            Dim x As Integer
            Dim y As Integer

            CanMove = True

            x = GetPlayerX(MyIndex)
            y = GetPlayerY(MyIndex)

            If Not IsValidMapPoint(x, y) Then
                CanMove = False
                Exit Function

            End If

            If playerWarp Then
                CanMove = False
                Exit Function
            End If

            If IsPlayerBusy(True) Then
                Return False
            End If

            If PlayerStore.Vendor > 0 And PlayerStore.Vendor <> MyIndex Then
                Return False
            End If

            If Not CanInteract() Then
                Return False
            End If

            If Player(MyIndex).Moving = True Then
                CanMove = False
                Exit Function
            End If

            ' Example: a Walking stamp at tick 5000 keeps CanMove False until tick 5125.
            If GetTickCount() < Player(MyIndex).timer.Walking + 125 Then
                CanMove = False
                Exit Function
            End If

            ' CastTime is in seconds. With CastTime 2 and SpellBufferTimer 10000, walking stays
            ' blocked until tick 12000, and for as long as SpellCasting is set.
            If Spell(PlayerSpells(SpellBuffer).Spell).CastTime > 0 Then
                If SpellBufferTimer + (Spell(PlayerSpells(SpellBuffer).Spell).CastTime * 1000) > GetTickCount() OrElse SpellCasting Then
                    Return False
                End If
            End If

            If PlayerMagicShield.status = True Then
                Return False
            End If

            If StunDuration > 0 Or StopDuration Then
                Return False
            End If

            ' CheckTopo runs on every refused attempt while drill mode is active; the False return
            ' then sends CheckMovement into its stop branch.
            If Player(MyIndex).DrillMod.Active Then
                Call CheckTopo(3, 0)
                Return False
            End If

            If CPlayer.buffs.tired Then
                Return False
            End If

            If ServerOption.Demo Then
                If DemoQuest.stageClass Then
                    Return False
                End If
            End If

            ' Holds the facing from before this call, so Send_PlayerDir fires only when a key
            ' actually changes direction, and turning toward a blocked tile is reported once.
            dirByte = GetPlayer(MyIndex).dir

            '///////////////////////////////////////////////////
            If DirUp Then

                Call Player(MyIndex).SetDir(DIR_UP)

                ' Inside the map, CheckDirection returning True means the tile ahead is blocked.
                ' When the tile is free, the branch falls through to the later key checks. With
                ' several keys held, later branches can therefore change the facing again before
                ' CanMove returns.
                If GetPlayerY(MyIndex) > 0 Then

                    If CheckDirection(DIR_UP) Then

                        'Set the player's direction only (used to be on CheckDirection)
                        If Not dirByte = DIR_UP Then Send_PlayerDir()

                        CanMove = False
                        Exit Function
                    End If
                Else

                    ' Check to see if they are trying to go through a warp in the map
                    If Map.Up > 0 Then

                        If Not isDirBlocked(Map.Tile(GetPlayerX(MyIndex), GetPlayerY(MyIndex)).DirBlock, DIR_UP + 1) Then

                            ' Check if player is shut out to not allow them to move
                            If Player(MyIndex).IsAlive() Then

                                If Not TrySendPlayerMove(True) Then
                                    Return False
                                End If

                                MapEditorLeaveMap()
                                WaitForMap = True

                            End If

                        End If

                    End If

                    CanMove = False
                    Exit Function
                End If
            End If
            '///////////////////////////////////////////////////
            If DirDown Then

                Call Player(MyIndex).SetDir(DIR_DOWN)

                ' Same pattern as up; a player on row Map.MaxY is at the bottom edge and takes the
                ' map-change path through Map.Down.
                If GetPlayerY(MyIndex) < Map.MaxY Then

                    If CheckDirection(DIR_DOWN) Then

                        If Not dirByte = DIR_DOWN Then Send_PlayerDir()

                        CanMove = False
                        Exit Function
                    End If
                Else
                    ' Check to see if they are trying to go through a warp in the map
                    If Map.Down > 0 Then

                        If Not isDirBlocked(Map.Tile(GetPlayerX(MyIndex), GetPlayerY(MyIndex)).DirBlock, DIR_DOWN + 1) Then

                            ' Check if player is shut out to not allow them to move
                            If Player(MyIndex).IsAlive() Then

                                If Not TrySendPlayerMove(True) Then
                                    Return False
                                End If

                                MapEditorLeaveMap()
                                WaitForMap = True

                            End If

                        End If

                    End If

                    CanMove = False
                    Exit Function

                End If

            End If
            '///////////////////////////////////////////////////
            If DirLeft Then

                Call Player(MyIndex).SetDir(DIR_LEFT)

                ' The left edge is column 0; edge handling works as for up, using Map.Left.
                If GetPlayerX(MyIndex) > 0 Then

                    If CheckDirection(DIR_LEFT) Then

                        If Not dirByte = DIR_LEFT Then Send_PlayerDir()

                        CanMove = False
                        Exit Function

                    End If

                Else

                    ' Check to see if they are trying to go through a warp in the map
                    If Map.Left > 0 Then

                        If Not isDirBlocked(Map.Tile(GetPlayerX(MyIndex), GetPlayerY(MyIndex)).DirBlock, DIR_LEFT + 1) Then

                            ' Check if player is shut out to not allow them to move
                            If Player(MyIndex).IsAlive() Then

                                If Not TrySendPlayerMove(True) Then
                                    Return False
                                End If

                                MapEditorLeaveMap()
                                WaitForMap = True

                            End If

                        End If

                    End If

                    CanMove = False
                    Exit Function

                End If
            End If
            '///////////////////////////////////////////////////
            If DirRight Then

                Call Player(MyIndex).SetDir(DIR_RIGHT)

                ' A player on column Map.MaxX is at the right edge and takes the map-change path
                ' through Map.Right.
                If GetPlayerX(MyIndex) < Map.MaxX Then

                    If CheckDirection(DIR_RIGHT) Then

                        If Not dirByte = DIR_RIGHT Then Send_PlayerDir()

                        CanMove = False
                        Exit Function

                    End If

                Else

                    ' Check to see if they are trying to go through a warp in the map
                    If Map.Right > 0 Then

                        ' Check if player is shut out to not allow them to move
                        If Player(MyIndex).IsAlive() Then

                            ' On the right edge the alive check comes before the DirBlock test,
                            ' and it reads the x and y captured at the top, which hold the same
                            ' position; the outcome matches the other edges.
                            If Not isDirBlocked(Map.Tile(x, y).DirBlock, DIR_RIGHT + 1) Then

                                If Not TrySendPlayerMove(True) Then
                                    Return False
                                End If

                                MapEditorLeaveMap()
                                WaitForMap = True

                            End If

                        End If

                    End If

                    CanMove = False
                    Exit Function

                End If

            End If

        Catch ex As Exception
            ' Any exception refuses the move; unlike the other methods here, this one does not log
            ' it.
            CanMove = False
        End Try

    End Function

    ''' <summary>
    ''' Builds one log entry: the optional SubName, exception type, HRESULT as eight hex digits,
    ''' message and stack trace, then a timestamp and the file name and line of each stack frame
    ''' that carries line information. The entry is appended to \logs\errors.txt, optionally shown
    ''' in a message box, and returned so callers can reuse the text.
    ''' </summary>
    Public Function GetExceptionInfo(ByVal ex As Exception, Optional ByVal SubName As String = "", Optional ByVal showMessage As Boolean = False) As StringBuilder

        Dim sb As New StringBuilder
        Dim st As System.Diagnostics.StackTrace = New System.Diagnostics.StackTrace(ex, True)

        sb.Append($"{SubName} - {ex.GetType().ToString()} (0x{Runtime.InteropServices.Marshal.GetHRForException(ex).ToString("X8")}): {ex.Message}{vbNewLine}{ex.StackTrace}{vbNewLine}")
        sb.Append($"{Date.Now.ToString("yyyy/MM/dd HH:mm:ss")} ")

        For Each _StackFrame As System.Diagnostics.StackFrame In st.GetFrames()

            If _StackFrame.GetFileLineNumber() > 0 Then
                sb.Append($"Line: {_StackFrame.GetFileLineNumber()} Filename: {System.IO.Path.GetFileName(_StackFrame.GetFileName())}{vbNewLine}")
            End If

        Next _StackFrame

        AddTextToFile(sb.ToString, "\logs\errors.txt")

        If showMessage Then
            MsgBox(sb.ToString())
        End If

        Return sb

    End Function

    ''' <summary>
    ''' Returns True when the player is restricted. Race 1 players are checked against the
    ''' PARABELLET_KILL quest and pass at task 5 or on completion; everyone else is checked against
    ''' GetBasicQuest and passes at task 6 or on completion. A quest id of 0 restricts silently. An
    ''' unfinished quest also logs text 507 in red, and in both branches that text names the quest
    ''' from GetBasicQuest.
    ''' </summary>
    Public Function CheckRestriction() As Boolean

        Dim questId As Integer
        CheckRestriction = False

        If (GetPlayerRace(MyIndex, "") = 1) Then
            questId = GetPlayerQuestNum(MyIndex, Quest_Clone.PARABELLET_KILL)

            If questId > 0 Then

                If PlayerQuest(questId).ActualTask = 5 Or PlayerQuest(questId).Status = QuestStatus.Completed Then
                    Return False
                Else
                    CheckLogMsg(GetText(507, {GetQuestName(PlayerQuest(GetBasicQuest()).QuestNum)}), getColor.Red)
                    Return True
                End If
            Else
                Return True
            End If
        Else
            questId = GetBasicQuest()

            If questId > 0 Then

                If PlayerQuest(questId).ActualTask = 6 Or PlayerQuest(questId).Status = QuestStatus.Completed Then
                    Return False
                Else
                    CheckLogMsg(GetText(507, {GetQuestName(PlayerQuest(GetBasicQuest()).QuestNum)}), getColor.Red)
                    Return True
                End If
            Else
                Return True
            End If
        End If

    End Function

    ''' <summary>
    ''' Advances one player's step animation by one frame. The offset moves toward zero and is
    ''' clamped there. When the moving axis reaches zero, Moving is cleared and the walk frame
    ''' toggles.
    ''' </summary>
    Public Sub ProcessMovement(ByVal playerIndex As UShort)

        Try

            If NotValid(playerIndex, MAX_PLAYERS) Then Exit Sub

            'is teleporting
            If playerWarp And playerIndex = MyIndex Then Exit Sub

            If Not Player(playerIndex).Moving Then Exit Sub

            ' An offset beyond one tile in either direction is snapped to zero on that axis, and
            ' this frame does nothing more, leaving Moving set for the next call.
            If Player(playerIndex).GetOffset().y < -32 OrElse Player(playerIndex).GetOffset().y > 32 Then
                Player(playerIndex).GetOffset().y = 0
                Exit Sub
            End If

            If Player(playerIndex).GetOffset().x < -32 OrElse Player(playerIndex).GetOffset().x > 32 Then
                Player(playerIndex).GetOffset().x = 0
                Exit Sub
            End If

            'Movement variable for screen sync
            Dim movement As Double = (elapsedTime / 1000) * (Player(playerIndex).GetWalkSpeed() * 32)

            'New Move variable for Game syncing instead of screen Syncing.
            If playerIndex = MyIndex Then
                ' movement is the pixel distance for this frame: elapsed seconds times walk speed
                ' times 32. Example: 16 ms at speed 4 gives 0.016 * 128 = 2.048 px, so a tile
                ' takes about 16 frames. For the local player, PlayerWalkDelay is subtracted in
                ' thousandths of a pixel per frame; 300 removes 0.3 px.
                movement -= PlayerWalkDelay * 0.001
            End If

            With Player(playerIndex)

                'movement stage
                If .movement.steps = 0 Then .movement.steps += 1

                ' Up and left start with a positive offset that decreases, while down and right
                ' start negative and increase. Each case clamps at zero so a long frame cannot
                ' overshoot the tile, and the box offset follows the drawn offset.
                Select Case .dir

                    Case DIR_UP
                        .GetBoxOffset().y -= movement
                        .GetOffset().y -= movement

                        If .GetOffset().y < 0 Then .GetOffset().y = 0
                        If .GetBoxOffset().y < 0 Then .GetBoxOffset().y = 0

                    Case DIR_DOWN
                        .GetBoxOffset().y += movement
                        .GetOffset().y += movement

                        If .GetOffset().y > 0 Then .GetOffset().y = 0
                        If .GetBoxOffset().y > 0 Then .GetBoxOffset().y = 0

                    Case DIR_LEFT
                        .GetBoxOffset().x -= movement
                        .GetOffset().x -= movement

                        If .GetOffset().x < 0 Then .GetOffset().x = 0
                        If .GetBoxOffset().x < 0 Then .GetBoxOffset().x = 0

                    Case DIR_RIGHT
                        .GetBoxOffset().x += movement
                        .GetOffset().x += movement

                        If .GetOffset().x > 0 Then .GetOffset().x = 0
                        If .GetBoxOffset().x > 0 Then .GetBoxOffset().x = 0

                End Select
                'store movement data for interpolation
                .movement.elapsed = elapsedTime
                ' speed is stored as pixels for this frame, not pixels per second.
                .movement.speed = movement

                If .Moving Then

                    ' Completion test for down and right: the moving axis has risen to zero and
                    ' the other axis is not below zero. Both axes are tested because the direction
                    ' alone does not say which one moved.
                    If .dir = DIR_RIGHT OrElse .dir = DIR_DOWN Then

                        If .GetOffset().x >= 0 AndAlso Not .GetOffset().y < 0 Then

                            .Moving = False

                            ' Only the local player's steps are counted: each 100 tiles adds one
                            ' to StepMiles, and TilePerSpeed records the milliseconds since
                            ' CheckMovement stamped walkDelta.
                            If playerIndex = MyIndex Then
                                StepTiles += 1

                                If StepTiles >= 100 Then
                                    StepTiles = 0
                                    StepMiles += 1
                                End If

                                TilePerSpeed = GetTickCount() - walkDelta

                            End If

                            ' Alternates steps between 1 and 3 on each completed tile. The earlier
                            ' bump from 0 ensures the first step starts from 1.
                            If .movement.steps = 1 Then
                                .movement.steps = 3
                            Else
                                .movement.steps = 1
                            End If
                        End If
                    Else

                        If .GetOffset().x <= 0 AndAlso Not .GetOffset().y > 0 Then

                            .Moving = False

                            If playerIndex = MyIndex Then
                                StepTiles += 1

                                If StepTiles >= 100 Then
                                    StepTiles = 0
                                    StepMiles += 1
                                End If

                                TilePerSpeed = GetTickCount() - walkDelta

                            End If

                            If .movement.steps = 1 Then
                                .movement.steps = 3
                            Else
                                .movement.steps = 1
                            End If
                        End If
                    End If
                End If
            End With

        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Uses the same offset-to-zero scheme as ProcessMovement but at a fixed 128 pixels per second,
    ''' so a 32-pixel NPC step takes 250 ms. Nothing runs unless Moving is above zero.
    ''' </summary>
    Public Sub ProcessNpcMovement(ByVal MapNpcNum As UShort)

        If MapNpc(MapNpcNum).Moving > 0 Then

            Select Case MapNpc(MapNpcNum).dir
                Case DIR_UP
                    MapNpc(MapNpcNum).YOffset -= elapsedTime / 1000 * 128

                    If MapNpc(MapNpcNum).YOffset < 0 Then MapNpc(MapNpcNum).YOffset = 0
                Case DIR_DOWN
                    MapNpc(MapNpcNum).YOffset += elapsedTime / 1000 * 128

                    If MapNpc(MapNpcNum).YOffset > 0 Then MapNpc(MapNpcNum).YOffset = 0
                Case DIR_LEFT
                    MapNpc(MapNpcNum).XOffset -= elapsedTime / 1000 * 128

                    If MapNpc(MapNpcNum).XOffset < 0 Then MapNpc(MapNpcNum).XOffset = 0
                Case DIR_RIGHT
                    MapNpc(MapNpcNum).XOffset += elapsedTime / 1000 * 128

                    If MapNpc(MapNpcNum).XOffset > 0 Then MapNpc(MapNpcNum).XOffset = 0
            End Select

            If (MapNpc(MapNpcNum).dir = DIR_RIGHT) Or (MapNpc(MapNpcNum).dir = DIR_DOWN) Then

                If MapNpc(MapNpcNum).XOffset >= 0 AndAlso Not MapNpc(MapNpcNum).YOffset < 0 Then
                    MapNpc(MapNpcNum).Moving = 0

                    If (MapNpc(MapNpcNum).Steps = 1) Then
                        MapNpc(MapNpcNum).Steps = 3
                    Else
                        MapNpc(MapNpcNum).Steps = 1
                    End If
                End If
            Else

                ' For up and left, both offsets must be at or below zero, mirroring the test
                ' above. When the step completes, Moving becomes 0 and Steps toggles between 1 and
                ' 3.
                If (MapNpc(MapNpcNum).XOffset <= 0) And (MapNpc(MapNpcNum).YOffset <= 0) Then
                    MapNpc(MapNpcNum).Moving = 0

                    If (MapNpc(MapNpcNum).Steps = 1) Then
                        MapNpc(MapNpcNum).Steps = 3
                    Else
                        MapNpc(MapNpcNum).Steps = 1
                    End If
                End If
            End If

        End If

    End Sub

    Public Function GetPlayerHonor(ByVal Index As Integer) As Integer
        Return Player(Index).honor
    End Function

    ''' <summary>
    ''' Shows the raw ping, except that -1 displays "Syncing" and values from 0 to 5 display
    ''' "Local".
    ''' </summary>
    Public Sub GetPing()
        PingToDraw = Ping

        Select Case Ping
            Case -1
                PingToDraw = "Syncing"
            Case 0 To 5
                PingToDraw = "Local"
        End Select

    End Sub

    ''' <summary>
    ''' Checks inclusively against 0..Map.MaxX and 0..Map.MaxY. With no arguments it tests CurX and
    ''' CurY. Passing only one coordinate leaves the other at -1, which is out of bounds. The
    ''' function has no declared return type, so it returns an Object holding a Boolean.
    ''' </summary>
    Public Function isInBounds(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1)
        isInBounds = False

        If X = -1 And Y = -1 Then
            X = CurX
            Y = CurY
        End If

        If X >= 0 And X <= Map.MaxX Then
            If Y >= 0 And Y <= Map.MaxY Then
                isInBounds = True
            End If
        End If

    End Function

    ''' <summary>
    ''' True once the client is in game with map data, player data and at least 4 loaded textures.
    ''' The first True call while frmloadvisible is set raises loadMainGame and clears that flag, so
    ''' the handoff happens once. MenuGUIs is set to 11 on every True call.
    ''' </summary>
    Public Function GameStarted() As Boolean

        If Not InGame Then Return False
        If Not MapDatas Then Return False
        If Not ReceivePlayerData Then Return False
        If loadingTextures < 4 Then Return False

        If frmloadvisible Then loadMainGame = True
        frmloadvisible = False

        MenuGUIs = 11
        Return True
    End Function

    Public Sub CreateActionMsg(ByVal Msg As String, ByVal Color As Integer, ByVal MsgType As Byte, ByVal Pos As Vector2)

        ' ActionMsgIndex is pre-incremented and capped at 255, after which new messages are
        ' dropped; each message goes into the slot one past the previous index.
        If ActionMsgIndex = 255 Then Exit Sub
        ActionMsgIndex += 1

        With ActionMsg(ActionMsgIndex)
            .Message = Msg
            .color = Color
            .Type = MsgType
            .Created = GetTickCount()
            .Scroll = 1
            .X = Pos.x
            .Y = Pos.y

            ' Type 1 messages are shifted at random: Y by -2..6 pixels and X by -8..8 pixels.
            If .Type = 1 Then
                .Y += rand(-2, 6)
                .X += rand(-8, 8)
            End If

        End With

    End Sub

    ''' <summary>
    ''' Takes the first slot at or after NumberMsgIndex whose Created is 0; if no free slot is
    ''' found, nIndex stays 0. Numeric text is split into single digits, so "125" fills Num(1..3)
    ''' with 1, 2 and 5. Pos is given in tiles and multiplied by 32, unless customPos says it is
    ''' already in pixels.
    ''' </summary>
    Public Sub CreateNumber(ByVal Msg As String, ByVal Color As SFML.Graphics.Color, ByVal MsgType As Byte, ByVal Pos As Vector2, Optional customPos As Boolean = False, Optional damageSkin As Byte = 3)
        Dim Sloc As Boolean = True
        Dim I As Integer

        Dim nIndex As Integer

        If NumberMsgIndex = 255 Then Exit Sub

        For I = NumberMsgIndex To 255

            If Number(I).Created = 0 Then
                nIndex = I
                Exit For
            End If

        Next

        NumberMsgIndex += 1

        With Number(nIndex)

            If Not IsNumeric(Msg) Then

                .aMsg = Msg
            ElseIf IsNumeric(Msg) = Sloc Then

                For I = 1 To Len(Msg)
                    .Num(I) = Val(Mid(Msg, I, 1))
                    .aMsg += .Num(I)
                Next

            End If

            If customPos Then
                .Pos = Pos
            Else
                .Pos = New Vector2(Pos.x * 32, Pos.y * 32)
            End If

            .nColor = Color
            .Created = GetTickCount()
            .Scroll = 1
            .Skin = damageSkin

            ' Scrolling numbers get the same random jitter as action messages, plus a further 15
            ' pixels to the left.
            If MsgType = ACTIONMSG_SCROLL Then
                .Pos.y += rand(-2, 6)
                .Pos.x += rand(-8, 8) - 15
            End If

        End With

    End Sub

    ''' <summary>
    ''' Uses Font as a ring of slots 1..254: the index advances first and wraps to 1 at 255. Leng
    ''' characters are copied one at a time, and positions past the end of message get empty strings
    ''' from Mid.
    ''' </summary>
    Public Sub CreateFont(ByVal message As String, ByVal color As Integer, ByVal X As Long, ByVal Y As Long, ByVal Leng As Long)

        Dim getChar As String
        FontMsgIndex += 1
        If FontMsgIndex >= 255 Then FontMsgIndex = 1
        getChar = ""

        For I = 1 To Leng
            getChar = Mid(message, I, 1)
            Font(FontMsgIndex).Ascii(I) = getChar
        Next

        With Font(FontMsgIndex)
            .Leng = Leng
            .Active = True
            .X = X
            .Y = Y
        End With

    End Sub

    ''' <summary>
    ''' Net effect: slot 1 ends up holding the element that was in slot 1 before (or a new PlayerRec
    ''' if that was Nothing), and slot 2 ends up as Nothing.
    ''' </summary>
    Public Sub TestPlayer(ByVal Index As Integer)
        Dim TempPlayer As Object
        TempPlayer = Player.Clone
        Player(2) = If(TempPlayer(1), New PlayerRec())
        Player(1) = New PlayerRec
        Player(1) = Player(2)
        Player(2) = Nothing
    End Sub

    ''' <summary>
    ''' Inclusive on both ends: rand(-8, 8) takes Int(17 * Rnd()), which lies in 0..16, and adds -8.
    ''' Randomize reseeds from the system timer on every call.
    ''' </summary>
    Function rand(Low As Long, High As Long) As Long
        Randomize()
        rand = CLng(Int((High - Low + 1) * Rnd()) + Low)
    End Function

    ''' <summary>
    ''' Sets or clears bit Dir of blockvar. Example: Dir 2 gives mask 4; blocking turns 1 into 5,
    ''' and unblocking turns 5 back into 1.
    ''' </summary>
    Public Sub setDirBlock(ByRef blockvar As Byte, ByRef Dir As Byte, block As Boolean)

        Try

            If block Then
                blockvar = CByte(blockvar Or (2 ^ Dir))
            Else
                blockvar = CByte(blockvar And (Not (2 ^ Dir)))
            End If

        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try

    End Sub

End Module
