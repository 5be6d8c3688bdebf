''' <summary>
''' Chooses a single guidance target for the local player and stores it in the module's public Track
''' fields. CreateTrack is the entry point. It returns at once when ServerOption.Clone is set and
''' clears the target in demo mode. Otherwise it branches on PlayerVars(30), the race number and the
''' ActualTask of a PlayerQuest slot, and hands later stages to Track_Esia. Both rely on the
''' Track_Follow routines, which turn the current map number, and sometimes the tile position, into
''' a direction, position or NPC target. Most paths end in SetTrack or ClearTrack, and ShowTrackTip
''' works as a one-shot flag that lets a tutorial open at most once before it is reset.
''' </summary>
Module modBegginer
    ''' <summary>
    ''' Within this module only SetTrack and ClearTrack write the Track* fields: Track holds the
    ''' TrackType as a Byte, TrackPoint a point value, TrackX/TrackY a tile, and TrackNpc/TrackItem
    ''' ids. ShowTrackTip is read and cleared here but never set to True in this module.
    ''' </summary>
    Public Track As Byte, ShowTrack As Boolean, ShowTrackTip As Boolean, TrackPoint As Integer, TrackX As Integer, TrackY As Integer, TrackNpc As Integer, TrackItem As Integer
    ''' <summary>
    ''' Reads the PlayerQuest slot that GetPlayerQuestNum returns for 39 and picks a target from its
    ''' ActualTask. When the current task's CurrentCount has reached its Amount, the player is
    ''' usually sent along Track_FollowAdriak. Otherwise the map number chooses a hint. Tasks 4 and
    ''' 5 also consult the slots for 11 and 5.
    ''' </summary>
    Public Sub Track_Esia()
        Dim x1 As Integer
        ' The map is captured once and compared by every branch below, while the Track_Follow
        ' routines (except Track_FollowKloktrad) reread it themselves.
        Dim mapNum = GetPlayer(MyIndex).map

        ' x1 is the slot used by every branch except case 5, which works on the slot for 5 and
        ' only returns to x1 in its Case Else.
        x1 = GetPlayerQuestNum(MyIndex, 39)
        Select Case PlayerQuest(x1).ActualTask
            Case 1
                ' This is the completion test. For example, with an Amount of 5, a CurrentCount of
                ' 5 goes to Track_FollowAdriak, while 4 falls through to the map checks.
                If PlayerQuest(x1).CurrentCount >= Quest(PlayerQuest(x1).QuestNum).Task(PlayerQuest(x1).ActualTask).Amount Then
                    Track_FollowAdriak()
                Else
                    If mapNum = 2 Or mapNum = 3 Or mapNum = 5 Then
                        ' A None type clears the track first, so only TrackNpc 2 and TrackItem 12
                        ' stay set; no marker position is kept.
                        SetTrack(TrackType.None, 0, Nothing, 2, 12)
                    ElseIf mapNum = 1 Then
                        Track_FollowAdriak()
                    ElseIf mapNum = 12 Then
                        Track_FollowKaled()
                    ElseIf mapNum = 6 Then
                        ' Maps 6 and 7 keep item 12 but add a direction with Point 0 or 3. A Point
                        ' of 0 only overwrites TrackPoint when Track is 3 (see SetTrack).
                        SetTrack(TrackType.Direction, 0, Nothing, 0, 12)
                    ElseIf mapNum = 7 Then
                        SetTrack(TrackType.Direction, 3, Nothing, 0, 12)
                    Else
                        ' Track_FollowKaled writes nothing for maps it does not list, so on such
                        ' maps the earlier target remains.
                        Track_FollowKaled()
                    End If
                End If
            Case 2
                ' This is the same completion test, here against the Amount of task 2.
                If PlayerQuest(x1).CurrentCount >= Quest(PlayerQuest(x1).QuestNum).Task(PlayerQuest(x1).ActualTask).Amount Then
                    Track_FollowAdriak()
                Else
                    If mapNum = 1 Then
                        SetTrack(TrackType.Direction, 2)
                    ElseIf mapNum = 2 Or mapNum = 5 Then
                        SetTrack(TrackType.Direction, 1)
                    ElseIf mapNum = 3 Then
                        SetTrack(TrackType.Direction, 3)
                    ElseIf mapNum = 6 Or mapNum = 12 Or mapNum = 7 Then
                        ' Maps 6, 12 and 7 get no marker, only npc 3, because the None type clears
                        ' first.
                        SetTrack(TrackType.None, 0, Nothing, 3)
                    ElseIf mapNum = 14 Then
                        SetTrack(TrackType.Position, 1, New Vector2(15, 15))
                    Else
                        ClearTrack()
                    End If
                End If
            Case 3
                ' Task 3 passes the captured map in, and Track_FollowKloktrad changes nothing on
                ' maps other than 2, 3, 5, 6, 11 and 12.
                Track_FollowKloktrad(mapNum)
            Case 4
                Dim x2 As Integer
                ' x2 is the slot for 11. Maps 40 and 39 read its Status and ActualTask to decide
                ' where to send the player.
                x2 = GetPlayerQuestNum(MyIndex, 11)

                With PlayerQuest(x1)
                    ' Inside the With block the dot members refer to PlayerQuest(x1), so this
                    ' Select reads the same ActualTask that the outer Select matched.
                    Select Case .ActualTask
                        Case 4

                            If .CurrentCount >= Quest(.QuestNum).Task(.ActualTask).Amount Then
                                Track_FollowAdriak()
                            ElseIf .CurrentCount < Quest(.QuestNum).Task(.ActualTask).Amount Then
                                ' Tutorial 10 opens only while ShowTrackTip is still set, no
                                ' tutorial is active (tutorialIndex < 0) and the player has spell
                                ' 21. The flag is cleared at the end of Track_Esia either way.
                                If ShowTrackTip AndAlso tutorialIndex < 0 Then
                                    If playerHasSpell(21) Then
                                        CreateTutorial(10)
                                    End If
                                End If
                                If mapNum = 5 Then
                                    SetTrack(TrackType.Position, 1, New Vector2(12, 39))
                                ElseIf mapNum = 2 Then
                                    SetTrack(TrackType.Direction, 0)
                                ElseIf mapNum = 11 Then
                                    SetTrack(TrackType.Direction, 2)
                                ElseIf mapNum = 40 Then
                                    ' On map 40, Status 0 in the slot for 11 points at npc 50, and
                                    ' any other status points at tile (4, 2).
                                    If PlayerQuest(x2).Status = 0 Then
                                        SetTrack(TrackType.Npc, 1, Nothing, 50)
                                    Else
                                        SetTrack(TrackType.Position, 1, New Vector2(4, 2))
                                    End If
                                ElseIf mapNum = 39 Then
                                    ' On map 39, task 1 of the slot for 11 targets npc 73 and task
                                    ' 2 hints only item 83. Any other task falls back to this
                                    ' quest's own count check.
                                    If PlayerQuest(x2).ActualTask = 1 Then
                                        SetTrack(TrackType.Npc, 1, Nothing, 73)
                                    ElseIf PlayerQuest(x2).ActualTask = 2 Then
                                        SetTrack(TrackType.None, 0, Nothing, 0, 83)
                                    Else
                                        If .CurrentCount < Quest(.QuestNum).Task(.ActualTask).Amount Then
                                            SetTrack(TrackType.None, 0, Nothing, 0, 83)
                                        Else
                                            SetTrack(TrackType.Position, 1, New Vector2(16, 45))
                                        End If
                                    End If
                                Else
                                    ClearTrack()
                                End If
                            Else
                                x1 = GetPlayerQuestNum(MyIndex, 11)
                                If PlayerQuest(x1).Status = 0 Then
                                    If mapNum = 11 Then
                                        SetTrack(TrackType.Direction, 2)
                                    ElseIf mapNum = 5 Then
                                        SetTrack(TrackType.Position, 1, New Vector2(12, 39))
                                    ElseIf mapNum = 40 Then
                                        SetTrack(TrackType.Npc, 1)
                                    Else
                                        ClearTrack()
                                    End If
                                End If
                            End If

                        Case Else

                            If mapNum = 2 Then
                                SetTrack(TrackType.Direction, 0)
                            ElseIf mapNum = 5 Then
                                SetTrack(TrackType.Position, 1, New Vector2(12, 39))
                            ElseIf mapNum = 11 Then
                                SetTrack(TrackType.Direction, 2)
                            ElseIf mapNum = 40 Then
                                SetTrack(TrackType.Npc, 1, Nothing, 50)
                            Else
                                ClearTrack()
                            End If
                    End Select
                End With
            Case 5
                Dim x2 As Integer
                ' Case 5 switches to the slot for 5. While its Status is 0, map 8 targets npc 23
                ' and every other map uses Track_FollowTavenCave.
                x2 = GetPlayerQuestNum(MyIndex, 5)

                With PlayerQuest(x2)
                    If .Status = 0 Then
                        If mapNum = 8 Then
                            SetTrack(TrackType.Npc, 1, Nothing, 23)
                        Else
                            Track_FollowTavenCave()
                        End If
                    Else

                        ' With a nonzero Status, the slot's own ActualTask picks the stage. Tasks
                        ' 1 and 2 differ only in the npc hinted on map 9 (5 versus 6).
                        Select Case .ActualTask
                            Case 1
                                If mapNum = 8 Then
                                    ' On map 8, an unfinished count targets tile (21, 9) and a
                                    ' finished one targets npc 23. Map 9 mirrors this with an
                                    ' npc-only hint and tile (38, 6).
                                    If .CurrentCount < Quest(.QuestNum).Task(.ActualTask).Amount Then
                                        SetTrack(TrackType.Position, 1, New Vector2(21, 9))
                                    Else
                                        SetTrack(TrackType.Npc, 1, Nothing, 23)
                                    End If
                                ElseIf mapNum = 9 Then
                                    If .CurrentCount < Quest(.QuestNum).Task(.ActualTask).Amount Then
                                        SetTrack(TrackType.None, 0, Nothing, 5)
                                    Else
                                        SetTrack(TrackType.Position, 1, New Vector2(38, 6))
                                    End If
                                Else
                                    Track_FollowTavenCave()
                                End If
                            Case 2
                                If mapNum = 8 Then
                                    If .CurrentCount < Quest(.QuestNum).Task(.ActualTask).Amount Then
                                        SetTrack(TrackType.Position, 1, New Vector2(21, 9))
                                    Else
                                        SetTrack(TrackType.Npc, 1, Nothing, 23)
                                    End If
                                ElseIf mapNum = 9 Then
                                    If .CurrentCount < Quest(.QuestNum).Task(.ActualTask).Amount Then
                                        SetTrack(TrackType.None, 0, Nothing, 6)
                                    Else
                                        SetTrack(TrackType.Position, 1, New Vector2(38, 6))
                                    End If
                                Else
                                    Track_FollowTavenCave()
                                End If
                            Case 3
                                ' Task 3 follows Track_FollowBoris on maps 7, 8 and 9. On maps 10
                                ' and 19 the test is HasItem for the task's Item against Amount
                                ' rather than CurrentCount, so the npc 7 / item 29 hint stays
                                ' until enough of the item is held.
                                If mapNum = 7 Or mapNum = 8 Or mapNum = 9 Then
                                    Track_FollowBoris()
                                ElseIf mapNum = 10 Or mapNum = 19 Then
                                    If HasItem(Quest(.QuestNum).Task(.ActualTask).Item, False) < Quest(.QuestNum).Task(.ActualTask).Amount Then
                                        SetTrack(TrackType.None, 0, Nothing, 7, 29)
                                    Else
                                        Track_FollowBoris()
                                    End If
                                Else
                                    ClearTrack()
                                End If
                            Case Else
                                ' Case Else goes back to the x1 slot, so these counts are compared
                                ' with the Amount of that quest's task 5.
                                With PlayerQuest(x1)
                                    ' On map 20, an unfinished count hints npc 26 with item 36. A
                                    ' finished one targets npc 45 with Point 10, the same target
                                    ' Track_FollowAdriak gives for map 20.
                                    If (mapNum = 20) Then
                                        If (.CurrentCount < Quest(.QuestNum).Task(.ActualTask).Amount) Then
                                            SetTrack(TrackType.None, 0, Nothing, 26, 36)
                                        Else
                                            SetTrack(TrackType.Npc, 10, Nothing, 45)
                                        End If
                                    Else
                                        If .CurrentCount < Quest(.QuestNum).Task(.ActualTask).Amount Then
                                            Track_FollowBoris()
                                        Else
                                            Track_FollowAdriak()
                                        End If
                                    End If
                                End With

                        End Select
                    End If
                End With

            Case 6
                ' Task 6 offers tutorial 23 once, clears the flag and then follows
                ' Track_FollowAdriak on every map.
                If ShowTrackTip AndAlso tutorialIndex < 0 Then
                    CreateTutorial(23)
                End If
                ShowTrackTip = False

                Track_FollowAdriak()
            Case 7
                ' Task 7 only marks npc 55 on map 21 and clears the target everywhere else.
                If mapNum = 21 Then
                    SetTrack(TrackType.Npc, 1, Nothing, 55)
                Else
                    ClearTrack()
                End If
            Case Else
                ' For any other task, Status 0 still follows Track_FollowAdriak; otherwise the
                ' marker is cleared.
                If PlayerQuest(x1).Status = 0 Then
                    Track_FollowAdriak()
                Else
                    ClearTrack()
                End If
        End Select
        ' Clearing the flag here ends every tip chance above after one call, even on branches that
        ' offered no tip.
        ShowTrackTip = False
    End Sub
    ''' <summary>
    ''' The body is empty, so a call leaves the current track exactly as it was.
    ''' </summary>
    Public Sub Track_FollowIvania()

    End Sub
    ''' <summary>
    ''' On map 11 the player's tile picks an exit direction or a fixed tile. Maps 13 and 16 get a
    ''' tile and an npc target, and any other map clears the marker.
    ''' </summary>
    Public Sub Track_FollowVicania()
        Dim mapNum = GetPlayer(MyIndex).map
        Select Case mapNum
            Case 11
                ' At (20, 40) both X > 14 and Y > 33 hold, giving direction 2. At (10, 33) the
                ' second test matches and gives direction 0. At (20, 33) neither matches, so the
                ' target becomes tile (43, 26).
                If GetPlayer(MyIndex).Pos.X > 14 And GetPlayer(MyIndex).Pos.Y > 33 Then
                    SetTrack(TrackType.Direction, 2)
                ElseIf GetPlayer(MyIndex).Pos.X <= 14 And GetPlayer(MyIndex).Pos.Y >= 33 Then
                    SetTrack(TrackType.Direction, 0)
                Else
                    SetTrack(TrackType.Position, 1, New Vector2(43, 26))
                End If
            Case 13
                SetTrack(TrackType.Position, 1, New Vector2(16, 15))
            Case 16
                SetTrack(TrackType.Npc, 1, Nothing, 30)
            Case Else
                ClearTrack()
        End Select
    End Sub
    ''' <summary>
    ''' Maps 4, 11 and 13 defer to Track_FollowAdriak. With no Case Else, an unlisted map such as 3
    ''' or 7 leaves whatever target was set before.
    ''' </summary>
    Public Sub Track_FollowKaled()
        Dim mapNum = GetPlayer(MyIndex).map
        Select Case mapNum
            Case 1
                SetTrack(TrackType.Position, 1, New Vector2(37, 29))
            Case 2
                SetTrack(TrackType.Direction, 3)
            Case 4
                Track_FollowAdriak()
            Case 5
                SetTrack(TrackType.Direction, 1)
            Case 6
                SetTrack(TrackType.Direction, 0)
            Case 11
                Track_FollowAdriak()
            Case 13
                Track_FollowAdriak()
            Case 12
                SetTrack(TrackType.Direction, 2)
            Case 14
                SetTrack(TrackType.Npc, 1, Nothing, 29)
            Case 15
                SetTrack(TrackType.Position, 1, New Vector2(16, 15))
            Case 18
                SetTrack(TrackType.Position, 1, New Vector2(16, 15))
        End Select
    End Sub
    ''' <summary>
    ''' This routine has no Case Else, so only maps 2, 6, 7, 9, 10 and 12 change the target; maps 6
    ''' and 12 share direction 2.
    ''' </summary>
    Public Sub Track_FollowTavenCave()
        Dim mapNum = GetPlayer(MyIndex).map
        Select Case mapNum
            Case 2
                SetTrack(TrackType.Direction, 1)
            Case 6
                SetTrack(TrackType.Direction, 2)
            Case 7
                SetTrack(TrackType.Position, 1, New Vector2(22, 19))
            Case 9
                SetTrack(TrackType.Position, 1, New Vector2(38, 6))
            Case 10
                SetTrack(TrackType.Position, 1, New Vector2(9, 37))
            Case 12
                SetTrack(TrackType.Direction, 2)
        End Select
    End Sub
    ''' <summary>
    ''' Map 7 delegates to Track_FollowTavenCave, which gives tile (22, 19). Other unlisted maps
    ''' leave the target unchanged.
    ''' </summary>
    Public Sub Track_FollowBoris()
        Dim mapNum = GetPlayer(MyIndex).map
        Select Case mapNum
            Case 7
                Track_FollowTavenCave()
            Case 8
                SetTrack(TrackType.Position, 1, New Vector2(21, 9))
            Case 9
                SetTrack(TrackType.Position, 1, New Vector2(9, 37))
            Case 10
                ' At (30, 35), X < 35 and Y > 29 both hold, giving direction 3. At (40, 35) the
                ' direction is 0.
                If GetPlayer(MyIndex).Pos.X < 35 And GetPlayer(MyIndex).Pos.Y > 29 Then
                    SetTrack(TrackType.Direction, 3)
                Else
                    SetTrack(TrackType.Direction, 0)
                End If
            Case 19
                ' A positive Point such as 16 is stored in TrackPoint as given, next to npc 37.
                SetTrack(TrackType.Npc, 16, Nothing, 37)
        End Select
    End Sub
    ''' <summary>
    ''' Takes the map number from its caller instead of rereading the player. Unlisted maps leave
    ''' the target unchanged.
    ''' </summary>
    Public Sub Track_FollowKloktrad(ByVal mapNum As Integer)
        Select Case mapNum
            Case 12
                SetTrack(TrackType.Direction, 2)
            Case 2
                SetTrack(TrackType.Direction, 0)
            Case 3
                SetTrack(TrackType.Direction, 3)
            Case 5
                SetTrack(TrackType.Direction, 3)
            Case 6
                SetTrack(TrackType.Direction, 0)
            Case 11
                SetTrack(TrackType.Npc, 15, Nothing, 78)
        End Select
    End Sub
    ''' <summary>
    ''' Every case here, including Case Else, calls SetTrack or ClearTrack, so unlike the other
    ''' Track_Follow routines this one always rewrites the track state.
    ''' </summary>
    Public Sub Track_FollowAdriak()
        Dim mapNum = GetPlayer(MyIndex).map
        Select Case mapNum
            Case 1
                SetTrack(TrackType.Direction, 2)
            Case 2
                SetTrack(TrackType.Direction, 1)
            Case 3
                SetTrack(TrackType.Direction, 3)
            Case 4
                ' On map 4, a player at (20, 30) meets Y < 43 and X <= 28 and gets direction 1. At
                ' (50, 45), X >= 49 gives direction 3. At (35, 45) the target is tile (49, 35).
                If GetPlayer(MyIndex).Pos.Y < 43 And GetPlayer(MyIndex).Pos.X <= 28 Then
                    SetTrack(TrackType.Direction, 1)
                Else
                    If GetPlayer(MyIndex).Pos.X >= 49 Then
                        SetTrack(TrackType.Direction, 3)
                    Else
                        SetTrack(TrackType.Position, 1, New Vector2(49, 35))
                    End If
                End If
            Case 5
                SetTrack(TrackType.Direction, 1)
            Case 6
                SetTrack(TrackType.Direction, 3)
            Case 7
                SetTrack(TrackType.Direction, 3)
            Case 8
                SetTrack(TrackType.Position, 1, New Vector2(15, 15))
            Case 9
                SetTrack(TrackType.Position, 1, New Vector2(38, 6))
            Case 10
                ' On map 10, Y 39 gives direction 1, while Y 40 or more gives tile (9, 37).
                If GetPlayer(MyIndex).Pos.Y < 40 Then
                    SetTrack(TrackType.Direction, 1)
                Else
                    SetTrack(TrackType.Position, 1, New Vector2(9, 37))
                End If
            Case 11
                SetTrack(TrackType.Direction, 2)
            Case 12
                SetTrack(TrackType.Npc, 1, Nothing, 27)
            Case 13
                SetTrack(TrackType.Position, 1, New Vector2(16, 15))
            Case 14
                SetTrack(TrackType.Position, 1, New Vector2(15, 15))
            Case 16
                SetTrack(TrackType.Position, 1, New Vector2(16, 15))
            Case 17
                SetTrack(TrackType.Position, 1, New Vector2(15, 13))
            Case 18
                SetTrack(TrackType.Position, 1, New Vector2(16, 15))
            Case 19
                SetTrack(TrackType.Position, 1, New Vector2(23, 50))
            Case 20
                SetTrack(TrackType.Npc, 10, Nothing, 45)
            Case 39
                SetTrack(TrackType.Position, 1, New Vector2(7, 49))
            Case 40
                SetTrack(TrackType.Position, 1, New Vector2(29, 10))
            Case 44
                SetTrack(TrackType.Position, 1, New Vector2(15, 14))
            Case Else
                ClearTrack()
        End Select
    End Sub
    ''' <summary>
    ''' Top-level choice of target. The order matters: the clone check returns first, demo mode
    ''' always clears, and only then does PlayerVars(30) split the quest-driven paths.
    ''' </summary>
    Public Sub CreateTrack()
        Dim TempIndex As Integer
        Dim mapNum = GetPlayer(MyIndex).map
        Dim lv = Player(MyIndex).GetLevel

        'Exit Track Generator if cloning
        If ServerOption.Clone Then
            Return
        End If

        ' This Select runs on a Boolean: True clears the marker and False runs the quest logic.
        Select Case ServerOption.Demo
            Case True
                ClearTrack()
            Case False
                ' A non-positive PlayerVars(30) runs the quest chains for races 1 and 3, and a
                ' positive value runs the short per-race block in the Else. Races without a branch
                ' fall through to the final check, where a non-positive value only clears the
                ' marker.
                If PlayerVars(30) <= 0 Then
                    Dim ClassName As String = ""
                    If GetPlayerRace(MyIndex, ClassName) = 1 Then
                        ' For race 1, until the slot for 1 reaches Status 2, guidance is only
                        ' given on maps 1, 14, 15 and 18, via Track_FollowKaled.
                        TempIndex = GetPlayerQuestNum(MyIndex, 1)

                        If PlayerQuest(TempIndex).Status <> 2 Then
                            Select Case mapNum
                                Case 1, 14, 15, 18
                                    If ShowTrackTip AndAlso tutorialIndex < 0 Then
                                        CreateTutorial(2)
                                    End If
                                    ShowTrackTip = False

                                    Track_FollowKaled()
                                Case Else
                                    ClearTrack()
                            End Select
                        Else
                            ' After that, the slot for 2 drives the target. Any task outside 1 to
                            ' 5 hands off to Track_FollowKaled while Status is 0, and to
                            ' Track_Esia otherwise.
                            TempIndex = GetPlayerQuestNum(MyIndex, 2)

                            Select Case PlayerQuest(TempIndex).ActualTask
                                Case 1

                                    If mapNum = 1 Then
                                        ' Task 1 tests a fixed count of 3 rather than the task
                                        ' Amount. A CurrentCount of 3 on map 1 targets tile (37,
                                        ' 29), while 2 hints only npc 1.
                                        If PlayerQuest(TempIndex).CurrentCount >= 3 Then
                                            SetTrack(TrackType.Position, 1, New Vector2(37, 29))
                                        Else
                                            SetTrack(TrackType.None, 0, Nothing, 1)
                                        End If
                                    ElseIf mapNum = 14 Then
                                        If PlayerQuest(TempIndex).CurrentCount >= 3 Then
                                            Track_FollowKaled()
                                        Else
                                            SetTrack(TrackType.Position, 1, New Vector2(15, 15))
                                        End If
                                    Else
                                        ClearTrack()
                                    End If
                                Case 2
                                    ' Tasks 2, 3 and 4 each offer a tutorial (7, 5 and 5) once
                                    ' before guiding.
                                    If ShowTrackTip AndAlso tutorialIndex < 0 Then
                                        CreateTutorial(7)
                                    End If
                                    ShowTrackTip = False

                                    If mapNum = 14 Then
                                        ' Here a CurrentCount of 1 or more counts as done. Before
                                        ' that, map 14 targets tile (15, 15) and map 1 targets npc
                                        ' 32 with Point 7.
                                        If PlayerQuest(TempIndex).CurrentCount >= 1 Then
                                            Track_FollowKaled()
                                        Else
                                            SetTrack(TrackType.Position, 1, New Vector2(15, 15))
                                        End If
                                    ElseIf mapNum = 1 Then
                                        If PlayerQuest(TempIndex).CurrentCount >= 1 Then
                                            Track_FollowKaled()
                                        Else
                                            SetTrack(TrackType.Npc, 7, Nothing, 32)
                                        End If
                                    Else
                                        ClearTrack()
                                    End If
                                Case 3
                                    If ShowTrackTip AndAlso tutorialIndex < 0 Then
                                        CreateTutorial(5)
                                    End If
                                    ShowTrackTip = False
                                    ' After the tip, task 3 shows no marker on any map.
                                    ClearTrack()
                                Case 4
                                    If ShowTrackTip AndAlso tutorialIndex < 0 Then
                                        CreateTutorial(5)
                                    End If
                                    ShowTrackTip = False

                                    Track_FollowKaled()
                                Case 5
                                    Track_FollowAdriak()
                                Case Else
                                    If PlayerQuest(TempIndex).Status = 0 Then
                                        Track_FollowKaled()
                                    Else
                                        Track_Esia()
                                    End If
                            End Select
                        End If
                        ' Exit Sub stops the fallback block below from overwriting the race 1
                        ' result.
                        Exit Sub
                    ElseIf GetPlayerRace(MyIndex, ClassName) = 3 Then
                        ' Race 3 takes its slot from GetBasicQuest and compares counts with the
                        ' current task's Amount.
                        TempIndex = GetBasicQuest()
                        Select Case PlayerQuest(TempIndex).ActualTask
                            Case 1
                                If mapNum = 16 Then
                                    SetTrack(TrackType.Position, 1, New Vector2(16, 15))
                                ElseIf mapNum = 13 Then
                                    SetTrack(TrackType.Position, 1, New Vector2(16, 15))
                                ElseIf mapNum = 11 Then
                                    SetTrack(TrackType.Npc, 10, Nothing, 52)
                                Else
                                    ClearTrack()
                                End If
                            Case 2
                                ' Once the task 2 Amount is reached the player follows
                                ' Track_FollowVicania. Before that, map 11 splits on row 33: Y 20
                                ' gives direction 1, and Y 33 or more hints only npc 1.
                                If PlayerQuest(TempIndex).CurrentCount >= Quest(PlayerQuest(TempIndex).QuestNum).Task(PlayerQuest(TempIndex).ActualTask).Amount Then
                                    Track_FollowVicania()
                                Else
                                    If mapNum = 11 Then
                                        If GetPlayer(MyIndex).Pos.Y < 33 Then
                                            SetTrack(TrackType.Direction, 1)
                                        Else
                                            SetTrack(TrackType.None, 0, Nothing, 1)
                                        End If
                                    ElseIf mapNum = 16 Then
                                        SetTrack(TrackType.Position, 1, New Vector2(16, 15))
                                    ElseIf mapNum = 13 Then
                                        SetTrack(TrackType.Position, 1, New Vector2(16, 15))
                                    Else
                                        ClearTrack()
                                    End If
                                End If
                            Case 3
                                If ShowTrackTip AndAlso tutorialIndex < 0 Then
                                    CreateTutorial(7)
                                End If
                                ShowTrackTip = False
                                If PlayerQuest(TempIndex).CurrentCount >= Quest(PlayerQuest(TempIndex).QuestNum).Task(PlayerQuest(TempIndex).ActualTask).Amount Then
                                    Track_FollowVicania()
                                Else
                                    ' Task 3 uses the same row-33 split on map 11, but below it
                                    ' targets npc 32 with Point 11.
                                    If mapNum = 11 Then
                                        If GetPlayer(MyIndex).Pos.Y < 33 Then
                                            SetTrack(TrackType.Direction, 1)
                                        Else
                                            SetTrack(TrackType.Npc, 11, Nothing, 32)
                                        End If
                                    ElseIf mapNum = 16 Then
                                        SetTrack(TrackType.Position, 1, New Vector2(16, 15))
                                    Else
                                        ClearTrack()
                                    End If
                                End If
                            Case 4
                                If PlayerQuest(TempIndex).CurrentCount >= Quest(PlayerQuest(TempIndex).QuestNum).Task(PlayerQuest(TempIndex).ActualTask).Amount Then
                                    Track_FollowVicania()
                                Else
                                    ' The task 4 tip can only open while the count is still short,
                                    ' because the finished path takes the branch above.
                                    If ShowTrackTip AndAlso tutorialIndex < 0 Then
                                        CreateTutorial(5)
                                    End If
                                    ShowTrackTip = False
                                    If mapNum = 16 Then
                                        ClearTrack()
                                    ElseIf mapNum = 11 Then
                                        Track_FollowVicania()
                                    Else
                                        ClearTrack()
                                    End If
                                End If
                            Case 5
                                Track_FollowVicania()
                            Case 6
                                Track_FollowAdriak()
                            Case Else
                                ' Any task value other than 1 to 6 hands over to Track_Esia.
                                Track_Esia()
                        End Select
                        Exit Sub
                    End If
                Else
                    ' With a positive PlayerVars(30), the slot from GetBasicQuest is only
                    ' consulted by race 2.
                    TempIndex = GetBasicQuest()
                    Dim ClassName As String = ""
                    If GetPlayerRace(MyIndex, ClassName) = 1 Then
                        If ShowTrackTip AndAlso tutorialIndex < 0 Then
                            CreateTutorial(0)
                        End If
                        ShowTrackTip = False

                        ' Race 1 always targets npc 25 here, after the one-time tip.
                        SetTrack(TrackType.Npc, 1, Nothing, 25)
                        Exit Sub
                    ElseIf GetPlayerRace(MyIndex, ClassName) = 2 Then
                        ' Race 2 follows the basic quest only when GetBasicQuest returned a
                        ' positive slot.
                        If TempIndex > 0 Then
                            Select Case PlayerQuest(TempIndex).ActualTask
                                Case 1
                                    If mapNum = 4 Then
                                        SetTrack(TrackType.Npc, 15, Nothing, 31)
                                    ElseIf mapNum = 17 Then
                                        SetTrack(TrackType.Position, 1, New Vector2(15, 13))
                                    Else
                                        ClearTrack()
                                    End If
                                Case 2
                                    If mapNum = 4 Then
                                        SetTrack(TrackType.Position, 1, New Vector2(10, 10))
                                    ElseIf mapNum = 17 Then
                                        SetTrack(TrackType.Npc, 1, Nothing, 72)
                                    Else
                                        ClearTrack()
                                    End If
                                Case 3
                                    ' Task 3 again tests a fixed 3. A CurrentCount of 3 on map 4
                                    ' gives tile (10, 10), while 2 on map 4 hints only npc 4.
                                    If PlayerQuest(TempIndex).CurrentCount >= 3 Then
                                        If mapNum = 4 Then
                                            SetTrack(TrackType.Position, 1, New Vector2(10, 10))
                                        ElseIf mapNum = 17 Then
                                            SetTrack(TrackType.Npc, 1, Nothing, 72)
                                        ElseIf mapNum = 44 Then
                                            SetTrack(TrackType.Position, 1, New Vector2(15, 13))
                                        Else
                                            ClearTrack()
                                        End If
                                    Else
                                        If mapNum = 17 Then
                                            SetTrack(TrackType.Position, 1, New Vector2(15, 13))
                                        ElseIf mapNum = 4 Then
                                            SetTrack(TrackType.None, 0, Nothing, 4)
                                        Else
                                            ClearTrack()
                                        End If
                                    End If
                                Case 4
                                    If ShowTrackTip AndAlso tutorialIndex < 0 Then
                                        CreateTutorial(7)
                                    End If
                                    ShowTrackTip = False
                                    If mapNum = 17 Then
                                        ' On map 17, any progress targets npc 72 and none targets
                                        ' tile (15, 13). Map 4 reverses this: no progress targets
                                        ' npc 32 with Point 17, and any progress targets tile (10,
                                        ' 10).
                                        If PlayerQuest(TempIndex).CurrentCount > 0 Then
                                            SetTrack(TrackType.Npc, 1, Nothing, 72)
                                        Else
                                            SetTrack(TrackType.Position, 1, New Vector2(15, 13))
                                        End If
                                    ElseIf mapNum = 4 Then
                                        If PlayerQuest(TempIndex).CurrentCount = 0 Then
                                            SetTrack(TrackType.Npc, 17, Nothing, 32)
                                        Else
                                            SetTrack(TrackType.Position, 1, New Vector2(10, 10))
                                        End If
                                    ElseIf mapNum = 17 Then
                                        If PlayerQuest(TempIndex).CurrentCount > 0 Then
                                            SetTrack(TrackType.Npc, 1, Nothing, 0)
                                        Else
                                            ClearTrack()
                                        End If
                                    ElseIf mapNum = 44 Then
                                        SetTrack(TrackType.Position, 1, New Vector2(15, 13))
                                    Else
                                        ClearTrack()
                                    End If
                                Case 5
                                    If ShowTrackTip AndAlso tutorialIndex < 0 Then
                                        CreateTutorial(5)
                                    End If
                                    ShowTrackTip = False

                                    If mapNum = 4 Then
                                        SetTrack(TrackType.Position, 1, New Vector2(10, 10))
                                    ElseIf mapNum = 17 Then
                                        If PlayerQuest(TempIndex).CurrentCount > 0 Then
                                            SetTrack(TrackType.Npc, 1, Nothing, 72)
                                        Else
                                            ClearTrack()
                                        End If
                                    Else

                                    End If
                                Case 6
                                    Track_FollowAdriak()
                                Case Else
                                    Track_Esia()
                            End Select
                        Else    'Follow Esia
                            ' With no basic quest slot, a positive slot for 40 clears the marker.
                            ' Otherwise the tip is offered and npc 72 becomes the target.
                            If GetPlayerQuestNum(MyIndex, 40) > 0 Then
                                ClearTrack()
                            Else
                                If ShowTrackTip AndAlso tutorialIndex < 0 Then
                                    CreateTutorial(0)
                                End If
                                ShowTrackTip = False

                                SetTrack(TrackType.Npc, 1, Nothing, 72)
                            End If
                        End If
                        Exit Sub
                    ElseIf GetPlayerRace(MyIndex, ClassName) = 3 Then
                        If ShowTrackTip AndAlso tutorialIndex < 0 Then
                            CreateTutorial(0)
                        End If
                        ShowTrackTip = False

                        ' Race 3 always targets npc 30 here, after the one-time tip.
                        SetTrack(TrackType.Npc, 1, Nothing, 30)
                        Exit Sub
                    Else

                    End If
                End If

                'Character has exited Daelin, no more Daelin track is needed
                If PlayerVars(30) > 0 Then
                    ' CompareClass picks by class here. Class 1 targets npc 0 with Point 1 and
                    ' class 2 clears. Class 3 clears once a slot for 8 exists and otherwise
                    ' targets npc 0.
                    If CompareClass(MyIndex, 1) Then
                        SetTrack(TrackType.Npc, 1, Nothing, 0)
                    ElseIf CompareClass(MyIndex, 2) Then
                        TempIndex = GetBasicQuest()
                        ClearTrack()
                    ElseIf CompareClass(MyIndex, 3) Then
                        TempIndex = GetPlayerQuestNum(MyIndex, 8)

                        If TempIndex > 0 Then
                            ClearTrack()
                        Else
                            SetTrack(TrackType.Npc, 1, Nothing, 0)
                        End If

                    Else
                        ClearTrack()
                    End If
                Else
                    ClearTrack()
                End If
        End Select

    End Sub
    ''' <summary>
    ''' Writes the shared fields in a fixed order. A None type first calls ClearTrack, so the point
    ''' and coordinates are zeroed before the npc and item are stored. For example,
    ''' SetTrack(TrackType.None, 0, Nothing, 2, 12) leaves Track None, TrackNpc 2, TrackItem 12 and
    ''' the other fields at zero.
    ''' </summary>
    Public Sub SetTrack(ByVal Type As TrackType, Optional ByVal Point As Integer = 0, Optional ByVal Pos As Vector2 = Nothing, Optional ByVal followNpc As Integer = 0, Optional ByVal followItem As Integer = 0)
        If Type = TrackType.None Then
            ClearTrack()
        End If
        Track = Type
        TrackNpc = followNpc
        TrackItem = followItem
        ' Only a positive Point replaces TrackPoint; a zero Point resets it only when the stored
        ' type is 3. For example, after a call with Point 16, SetTrack(TrackType.Direction, 0)
        ' keeps 16 unless Direction's value is 3.
        If Point > 0 Then
            TrackPoint = Point
        Else
            If Track = 3 Then
                TrackPoint = Point
            End If

        End If
        ' The vector's X and Y are copied into the Integer fields TrackX and TrackY.
        If Not IsNothing(Pos) Then
            TrackX = Pos.X
            TrackY = Pos.Y
        End If

    End Sub
    ''' <summary>
    ''' Resets every field that SetTrack writes: Track, TrackPoint, the coordinates and the npc and
    ''' item ids. ShowTrack and ShowTrackTip are left alone.
    ''' </summary>
    Public Sub ClearTrack()
        Track = 0
        TrackPoint = 0
        ' Assigning Nothing to an Integer stores 0, so the coordinates end up at zero like the
        ' other fields.
        TrackX = Nothing
        TrackY = Nothing
        TrackItem = 0
        TrackNpc = 0
    End Sub
End Module
